' Builds, without running it, a SQL Server script that brings the TB_TITULO_FINANCEIRO table to a
' fixed shape on either a fresh or an existing database. The text has two parts. The first is a
' guarded CREATE TABLE, or, when the table already exists, a chain of per-column IF NOT EXISTS ...
' ALTER TABLE ADD blocks plus a width check on NRO_AUTORIZACAO. The second is a guarded
' primary-key block that follows in both cases. Every statement is conditioned on the system
' catalog, so once the table, its columns, that column's width and the key are in place, running
' the text again changes nothing. The finished string is returned to the caller, or String.Empty
' if building it throws.
Option Strict Off

Imports System.Data.SqlClient

Partial Public Class Script

    ''' <summary>
    ''' Returns T-SQL text rather than executing anything: it opens no connection, so the caller
    ''' decides where and when the script runs. The two sections are joined with no GO separator, so
    ''' the result is a single batch. Table and column existence are tested by name alone through
    ''' SYS.TABLES and SYS.COLUMNS, with no schema filter. A table named TB_TITULO_FINANCEIRO in any
    ''' schema therefore sends execution into the ALTER branch instead of CREATE.
    ''' </summary>
    Private Shared Function Titulo_Financeiro() As String

        ' The whole build sits inside this Try, so any failure while concatenating ends in the
        ' Catch below instead of reaching the caller.
        Try

            ' Accumulates the script in order: the table section is assigned first and fully
            ' closed with its final END, and only then is the key section appended with &=. Every
            ' fragment ends in vbNewLine, often followed by tabs or spaces, and that whitespace is
            ' what keeps adjacent keywords apart. Removing a vbNewLine where nothing else follows
            ' would fuse tokens, for example a type name running straight into END.
            Dim comando As String

            ' When the table is absent, CREATE TABLE defines all columns, with the five later key
            ' columns NOT NULL and no defaults. Otherwise the ELSE branch looks up each column and
            ' adds it if missing. The NOT NULL ones get DEFAULT '', GETDATE() or 1, because SQL
            ' Server rejects adding a NOT NULL column without a default to a table that has rows.
            ' NRO_AUTORIZACAO is also widened: an existing VARCHAR(20) reports MAX_LENGTH 20,
            ' below 50, so it becomes VARCHAR(50); at 50 nothing runs. Any new column must go into
            ' both branches.
            comando = "IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      vbTab & " CREATE TABLE TB_TITULO_FINANCEIRO(" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_TITULO_FINANCEIRO VARCHAR(15) NOT NULL, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  COD_RELACIONADO VARCHAR(10) NOT NULL, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  COD_LOJA VARCHAR(10) NOT NULL, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  DTA_TITULO_FINANCEIRO DATETIME NOT NULL, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  DTA_VENCIMENTO DATETIME, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  DTA_PAGAMENTO DATETIME, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  STS_TITULO_FINANCEIRO VARCHAR(1), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  COD_CAIXA VARCHAR(5), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  DSC_OBSERVACAO VARCHAR(100), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  VLR_PAGAMENTO DECIMAL(12,4), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  VLR_DESCONTO DECIMAL(12,4), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  COD_PLANO_CONTAS VARCHAR(3), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_TITULO_GERADO VARCHAR(15), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  VLR_TITULO DECIMAL(12,4), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  VLR_JUROS DECIMAL(12,4), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  VLR_ACRESCIMO DECIMAL(12,4), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  VLR_ENCARGOS DECIMAL(12,4), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  COD_ESTADO_TITULO CHAR(1), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_TITULO_BANCARIO VARCHAR(15), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_PEDIDO VARCHAR(15), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  VLR_PEDIDO DECIMAL(12,4), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  FLG_DATA_FIXA VARCHAR(1), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  DTA_PAGAMENTO_ANTERIOR DATETIME, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  DTA_EMISSAO DATETIME, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_CGCPF VARCHAR(15), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  COD_BANCO VARCHAR(4), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_DOCUMENTO_PAGO VARCHAR(20), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_PARCELA INT, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_PARCELA_ATUAL INT NOT NULL, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_PERIODO INT, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  FLG_CTA VARCHAR(1), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  FLG_SERVICO VARCHAR(2), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  COD_SALDO VARCHAR(2), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  COD_BAIXA VARCHAR(3), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_PAGAMENTO VARCHAR(7), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  DTA_HRA_MOVIMENTACAO DATETIME, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  IDE_SEQFIS INT, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  FLG_TITULO_FINANCEIRO VARCHAR(2), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_AGENCIA VARCHAR(4), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_CHEQUE VARCHAR(20), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_CONTA VARCHAR(20), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_AUTORIZACAO VARCHAR(50), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_PRACA VARCHAR(3), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  COD_TIPO_DOCUMENTO VARCHAR(5), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_DOCUMENTO VARCHAR(25), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  DDD_TELEFONE VARCHAR(3), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_TELEFONE VARCHAR(15), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  DSC_CARTAO VARCHAR(30), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  NRO_CONTROLE VARCHAR(20), " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  COD_MOTIVO_ESTORNO VARCHAR(3), " & vbNewLine &
                      "              FLG_PAGAMENTO VARCHAR(2), " & vbNewLine &
                      "              FLG_CARTAO VARCHAR(5), " & vbNewLine &
                      "              FLG_REMESSA VARCHAR(2), " & vbNewLine &
                      "              FLG_BOLETO VARCHAR(2)) " & vbNewLine &
                      "END" & vbNewLine &
                      "ELSE" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      vbTab & vbTab & "IF Not EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_PLANO_CONTAS' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD COD_PLANO_CONTAS VARCHAR(3) NULL" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_TITULO_FINANCEIRO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_TITULO_FINANCEIRO VARCHAR(15) NOT NULL DEFAULT ''" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_RELACIONADO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD COD_RELACIONADO VARCHAR(10) NOT NULL DEFAULT ''" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD COD_LOJA VARCHAR(10) NOT NULL DEFAULT ''" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_TITULO_FINANCEIRO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD DTA_TITULO_FINANCEIRO DATETIME NOT NULL DEFAULT GETDATE()" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_VENCIMENTO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD DTA_VENCIMENTO DATETIME" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_PAGAMENTO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD DTA_PAGAMENTO DATETIME" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  " & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_TITULO_FINANCEIRO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD STS_TITULO_FINANCEIRO VARCHAR(1)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CAIXA' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD COD_CAIXA VARCHAR(5)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_OBSERVACAO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD DSC_OBSERVACAO VARCHAR(100)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_PAGAMENTO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD VLR_PAGAMENTO DECIMAL(12,4)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_DESCONTO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD  VLR_DESCONTO DECIMAL(12,4)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_TITULO_GERADO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_TITULO_GERADO VARCHAR(15)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_TITULO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD VLR_TITULO DECIMAL(12,4)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_JUROS' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD VLR_JUROS DECIMAL(12,4)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_ACRESCIMO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD VLR_ACRESCIMO DECIMAL(12,4)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_ENCARGOS' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD VLR_ENCARGOS DECIMAL(12,4)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_ESTADO_TITULO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD COD_ESTADO_TITULO CHAR(1)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_TITULO_BANCARIO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_TITULO_BANCARIO VARCHAR(15)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PEDIDO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_PEDIDO VARCHAR(15)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_PEDIDO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD VLR_PEDIDO DECIMAL(12,4)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_DATA_FIXA' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD FLG_DATA_FIXA VARCHAR(1)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_PAGAMENTO_ANTERIOR' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD DTA_PAGAMENTO_ANTERIOR DATETIME" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_EMISSAO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD DTA_EMISSAO DATETIME" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CGCPF' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_CGCPF VARCHAR(15)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_BANCO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD COD_BANCO VARCHAR(4)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DOCUMENTO_PAGO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_DOCUMENTO_PAGO VARCHAR(20)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PARCELA' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_PARCELA INT" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PARCELA_ATUAL' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_PARCELA_ATUAL INT NOT NULL DEFAULT 1" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PERIODO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_PERIODO INT" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_CTA' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD FLG_CTA VARCHAR(1)" & vbTab & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_PAGAMENTO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD FLG_PAGAMENTO VARCHAR(2)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_SERVICO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD FLG_SERVICO VARCHAR(2)" & vbTab & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_SALDO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD COD_SALDO VARCHAR(2)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_BAIXA' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD COD_BAIXA VARCHAR(3)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PAGAMENTO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_PAGAMENTO VARCHAR(7)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_HRA_MOVIMENTACAO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD DTA_HRA_MOVIMENTACAO DATETIME" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_SEQFIS' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD IDE_SEQFIS INT" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "  " & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_TITULO_FINANCEIRO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD FLG_TITULO_FINANCEIRO VARCHAR(2)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_AGENCIA' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_AGENCIA VARCHAR(4)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CHEQUE' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_CHEQUE VARCHAR(20)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CONTA' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_CONTA VARCHAR(20)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_AUTORIZACAO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD  NRO_AUTORIZACAO VARCHAR(50)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      "      ELSE" & vbNewLine &
                      "      BEGIN" & vbNewLine &
                      "         IF(SELECT  MAX_LENGTH FROM SYS.COLUMNS " & vbNewLine &
                      "            WHERE NAME = 'NRO_AUTORIZACAO' AND OBJECT_ID = " & vbNewLine &
                      "            (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO')) <50" & vbNewLine &
                      " BEGIN" & vbNewLine &
                      " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      " ALTER COLUMN NRO_AUTORIZACAO VARCHAR(50)" & vbNewLine &
                      "         END" & vbNewLine &
                      "      END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PRACA' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_PRACA VARCHAR(3)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_DOCUMENTO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD COD_TIPO_DOCUMENTO VARCHAR(5)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DOCUMENTO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_DOCUMENTO VARCHAR(25)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DDD_TELEFONE' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD DDD_TELEFONE VARCHAR(3)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_TELEFONE' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_TELEFONE VARCHAR(15)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_CARTAO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD DSC_CARTAO VARCHAR(30)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CONTROLE' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD NRO_CONTROLE VARCHAR(20)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_MOTIVO_ESTORNO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD COD_MOTIVO_ESTORNO VARCHAR(3)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_PAGAMENTO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD FLG_PAGAMENTO VARCHAR(2)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_CARTAO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD FLG_CARTAO VARCHAR(5)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_REMESSA' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD FLG_REMESSA VARCHAR(2)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & vbNewLine &
                      vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_BOLETO' AND OBJECT_ID = " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine &
                      vbTab & vbTab & "BEGIN" & vbNewLine &
                      vbTab & vbTab & vbTab & " ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & "ADD FLG_BOLETO VARCHAR(2)" & vbNewLine &
                      vbTab & vbTab & "END" & vbNewLine &
                      vbTab & vbTab & vbNewLine &
                      " END" & vbNewLine

            ' Placed after the table section so it runs whether the table was just created or only
            ' altered, and after the five key columns are guaranteed to exist. All five are NOT
            ' NULL in both branches, which a primary key requires. The guard matches any object
            ' named TB_TITULO_FINANCEIRO_PK in SYS.OBJECTS, so once it exists this block is
            ' skipped. Existing rows must already be distinct across NRO_TITULO_FINANCEIRO,
            ' COD_RELACIONADO, COD_LOJA, DTA_TITULO_FINANCEIRO and NRO_PARCELA_ATUAL, or ADD
            ' CONSTRAINT fails when the script runs. StrDup(16, vbTab) merely indents the column
            ' names with sixteen tabs.
            comando &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TITULO_FINANCEIRO_PK')" & vbNewLine &
                       "BEGIN" & vbNewLine &
                       vbTab & vbTab & "ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine &
                       vbTab & vbTab & vbTab & "ADD CONSTRAINT TB_TITULO_FINANCEIRO_PK PRIMARY KEY (NRO_TITULO_FINANCEIRO," & vbNewLine &
                       StrDup(16, vbTab) & "COD_RELACIONADO," & vbNewLine &
                       StrDup(16, vbTab) & "COD_LOJA," & vbNewLine &
                       StrDup(16, vbTab) & "DTA_TITULO_FINANCEIRO," & vbNewLine &
                       "                                               NRO_PARCELA_ATUAL)" & vbNewLine &
                       "END" & vbNewLine

            ' The returned text ends with vbNewLine after the final END, so a caller can append
            ' further script sections directly without adding its own separator.
            Return comando

        Catch ex As Exception
            ' Any exception is swallowed and turned into an empty string, so the caller receives
            ' neither SQL nor an exception. An empty result is the sole sign that the build
            ' failed, and no error detail is kept.
            Return String.Empty
        End Try

    End Function

End Class
