' Produces T-SQL text for a group of tables, for upgrades of their older shapes, and for one empty
' data load, all as strings. Each table function lists its columns as CreateTableDefault entries
' and passes them, with the table name and its key columns, to CriarTabela2. The Alt functions
' build guarded IF EXISTS blocks that read SYS.TABLES, SYS.COLUMNS, SYS.OBJECTS and
' INFORMATION_SCHEMA, so an upgraded table reaches the same columns and key that a new one gets.
' The key list each Alt function gives AltChaveAntiga2 must name the same columns as its table
' function, or a matching key would be dropped or a stale one kept. Blocks built by AltCodLoja2
' only work inside a batch that has declared @CODLOJA.
Partial Public Class Script

#Region "Tabelas"

    ''' <summary>
    ''' Builds the script of one table through CreateTableDefault. Any failure blanks only this
    ''' table's block, as in the sibling table functions.
    ''' </summary>
    Private Shared Function CriarTabela2(ByVal sTable As String, ByVal sPrimaryKey As String, ByVal ListScript As List(Of CreateTableDefault)) As String
        Try
            ' The key reaches StringCreate as one comma-separated text in upper case, while the
            ' column names are given in lower case. The same text is what the table's Alt function
            ' passes to AltChaveAntiga2.
            Return CreateTableDefault.StringCreate(sTable, sPrimaryKey, ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Gaveta() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' TB_TERMINAL.COD_GAVETA (varchar(1)) references this code.
        ListScript.Add(New CreateTableDefault("cod_gavetas", "varchar(1) not null"))
        ListScript.Add(New CreateTableDefault("dsc_gavetas", "varchar(30)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        ' Single-column key. Because cod_gavetas is varchar(1), a drawer code can be only one
        ' character long.
        Return CriarTabela2("TB_GAVETAS", "COD_GAVETAS", ListScript)
    End Function

    Private Shared Function Grupo() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' TB_CLIENTE and TB_CONSUMIDOR_PRINC reference COD_GRUPO as varchar(2).
        ListScript.Add(New CreateTableDefault("cod_grupo", "varchar(2) not null"))
        ListScript.Add(New CreateTableDefault("dsc_grupo", "varchar(40)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        ' One row per group code. The two-character code must keep the same type as the columns
        ' that reference it.
        Return CriarTabela2("TB_GRUPO", "COD_GRUPO", ListScript)
    End Function

    Private Shared Function Grupo_Comissao() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ListScript.Add(New CreateTableDefault("cod_grupo_comissao", "varchar(2) not null"))
        ListScript.Add(New CreateTableDefault("dsc_grupo_comissao", "varchar(50)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        ' The varchar(50) description is the width AltGrupoComissao widens older tables to, so new
        ' and upgraded tables end up alike.
        Return CriarTabela2("TB_GRUPO_COMISSAO", "COD_GRUPO_COMISSAO", ListScript)
    End Function

    Private Shared Function Grupo_Comissao_Linha() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ListScript.Add(New CreateTableDefault("cod_grupo_comissao", "varchar(2) not null"))
        ListScript.Add(New CreateTableDefault("cod_linha_produto", "varchar(2) not null"))
        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
        ' decimal(5,2) holds values up to 999.99, with two decimal places. A rate of 12.5 is
        ' stored as 12.50.
        ListScript.Add(New CreateTableDefault("vl_perc_comissao", "decimal(5,2)"))
        ListScript.Add(New CreateTableDefault("per_limitador", "decimal(5,2)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        ' The same group and line may appear once per store, so ('01', '02', '1') and ('01', '02',
        ' '2') are two rows. This list must stay equal to the one in AltGrupoComissao.
        Return CriarTabela2("TB_GRUPO_COMISSAO_LINHA", "COD_GRUPO_COMISSAO, COD_LINHA_PRODUTO, COD_LOJA", ListScript)
    End Function

    Private Shared Function Grupo_Empresa() As String
        ' No part reads or writes TB_GRUPO_EMPRESA; AltPrimaryKey only drops its old key. With no
        ' column known there is nothing to build.
        Return String.Empty
    End Function

    Private Shared Function Grupo_Financeiro() As String
        ' Financial groups are gone like their subgroups: no part uses TB_GRUPO_FINANCEIRO, and
        ' Subgrupo_Financeiro, called just before, drops the subgroup table the same way.
        Return " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_GRUPO_FINANCEIRO') " & vbCrLf &
               " BEGIN " & vbCrLf &
               "     DROP TABLE TB_GRUPO_FINANCEIRO " & vbCrLf &
               " END " & vbCrLf
    End Function

    Private Shared Function Grupo_Produto() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' nvarchar(2) like the referencing columns of TB_PRODUTO_BASICO and TB_APRESENTACAO.
        ListScript.Add(New CreateTableDefault("cod_grupo_produto", "nvarchar(2) not null"))
        ListScript.Add(New CreateTableDefault("dsc_grupo_produto", "varchar(30)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        Return CriarTabela2("TB_GRUPO_PRODUTO", "COD_GRUPO_PRODUTO", ListScript)
    End Function

    Private Shared Function ICMS() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' One row per year, and NRO_ANO is the whole key. Unlike most sibling tables this one has
        ' no dta_ult_alteracao column, and no Alt function in this class changes it.
        ListScript.Add(New CreateTableDefault("nro_ano", "int not null"))
        ListScript.Add(New CreateTableDefault("per_destino", "decimal(5,2)"))
        ListScript.Add(New CreateTableDefault("per_origem", "decimal(5,2)"))

        Return CriarTabela2("TB_ICMS", "NRO_ANO", ListScript)
    End Function

    Private Shared Function IcmsRelacionado() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' A second origin rate for the same store and UF is a row of its own.
        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
        ListScript.Add(New CreateTableDefault("uf", "varchar(2) not null"))
        ' Not null because it is part of the key. On older tables AltIcmsRelacionado fills missing
        ' values with 0 before the key is rebuilt.
        ListScript.Add(New CreateTableDefault("per_origem", "decimal(5,2) not null"))
        ListScript.Add(New CreateTableDefault("per_destino", "decimal(5,2)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        Return CriarTabela2("TB_ICMS_RELACIONADO", "COD_LOJA, UF, PER_ORIGEM", ListScript)
    End Function

    Private Shared Function Imposto() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' These two types, varchar(20) and varchar(2), are repeated by the If in AltImposto.
        ' Changing one side without the other would give upgraded tables different key types.
        ListScript.Add(New CreateTableDefault("dsc_classificacao", "varchar(20) not null"))
        ListScript.Add(New CreateTableDefault("uf", "varchar(2) not null"))
        ' Every column below the two key columns is nullable, so a rate row needs only its
        ' classification and UF.
        ListScript.Add(New CreateTableDefault("ide_excecao", "int"))
        ListScript.Add(New CreateTableDefault("ide_tabela", "varchar(2)"))
        ListScript.Add(New CreateTableDefault("per_nacional", "decimal(5,2)"))
        ListScript.Add(New CreateTableDefault("per_importado", "decimal(5,2)"))
        ListScript.Add(New CreateTableDefault("per_estadual", "decimal(5,2)"))
        ListScript.Add(New CreateTableDefault("per_municipal", "decimal(5,2)"))
        ListScript.Add(New CreateTableDefault("dta_inicio", "datetime"))
        ListScript.Add(New CreateTableDefault("dta_final", "datetime"))
        ListScript.Add(New CreateTableDefault("ide_versao", "varchar(20)"))
        ListScript.Add(New CreateTableDefault("dsc_fonte", "varchar(50)"))
        ListScript.Add(New CreateTableDefault("dsc_imposto", "varchar(500)"))
        ListScript.Add(New CreateTableDefault("dsc_chave", "varchar(20)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        Return CriarTabela2("TB_IMPOSTO", "DSC_CLASSIFICACAO, UF", ListScript)
    End Function

    Private Shared Function Impressora_Cheque() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' Same shape as TB_IMPRESSORAS_FISCAL. TB_TERMINAL references (COD_IMPRESSORAS_CHEQUE,
        ' COD_LOJA) in this order.
        ListScript.Add(New CreateTableDefault("cod_impressoras_cheque", "varchar(1) not null"))
        ListScript.Add(New CreateTableDefault("dsc_impressoras_cheque", "varchar(30)"))
        ListScript.Add(New CreateTableDefault("dsc_complemento", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("dsc_auxiliar", "varchar(20)"))
        ' cod_loja is in the key, so the same one-character printer code can exist once in each
        ' store.
        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        Return CriarTabela2("TB_IMPRESSORAS_CHEQUE", "COD_IMPRESSORAS_CHEQUE, COD_LOJA", ListScript)
    End Function

    Private Shared Function Info_Estoque() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' The writers match a row on product, store, kind and moment, and shift the moment by
        ' seconds when they insert several rows at once.
        ListScript.Add(New CreateTableDefault("cod_produto", "varchar(14) not null"))
        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
        ListScript.Add(New CreateTableDefault("flg_info_estoque", "varchar(1) not null"))
        ' Part of the key, hence not null. With the shift, two rows written in one pass at
        ' 10:00:00 become 10:00:00 and 10:00:01 and do not collide.
        ListScript.Add(New CreateTableDefault("dta_info_estoque", "datetime not null"))
        ListScript.Add(New CreateTableDefault("flg_movimentacao", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("qta_info_estoque", "decimal(11,3)"))
        ListScript.Add(New CreateTableDefault("flg_status", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("cod_usuario", "varchar(5)"))
        ListScript.Add(New CreateTableDefault("dta_down", "datetime"))
        ListScript.Add(New CreateTableDefault("dsc_maquina", "varchar(100)"))

        Return CriarTabela2("TB_INFO_ESTOQUE", "COD_PRODUTO, COD_LOJA, FLG_INFO_ESTOQUE, DTA_INFO_ESTOQUE", ListScript)
    End Function

    Private Shared Function Itens_Comissão() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
        ListScript.Add(New CreateTableDefault("nro_movimentacao", "varchar(15) not null"))
        ListScript.Add(New CreateTableDefault("dta_movimentacao", "datetime not null"))
        ListScript.Add(New CreateTableDefault("cod_produto", "varchar(14) not null"))
        ' varchar(2) here and in TB_ITENS_CONTROLADO, where the same column is part of the key.
        ListScript.Add(New CreateTableDefault("flg_movimentacao", "varchar(2) not null"))
        ' Key column. Rows that predate it receive 0 from AltItensComissao.
        ListScript.Add(New CreateTableDefault("ide_seqfis", "int not null"))
        ListScript.Add(New CreateTableDefault("flg_produto_quantidade", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("flg_taxa_cartao", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("flg_cartao", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("nro_dias_cartao", "int"))
        ListScript.Add(New CreateTableDefault("cod_responsavel", "varchar(5)"))
        ' decimal(8,4) holds up to 9999.9999 with four decimal places, while per_desconto below is
        ' limited to 999.99.
        ListScript.Add(New CreateTableDefault("per_responsavel", "decimal(8,4)"))
        ListScript.Add(New CreateTableDefault("flg_sobre_promocao", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("dsc_forma_pagto", "varchar(200)"))
        ListScript.Add(New CreateTableDefault("per_margem", "decimal(8,4)"))
        ListScript.Add(New CreateTableDefault("per_desconto", "decimal(5,2)"))
        ListScript.Add(New CreateTableDefault("per_endereco", "decimal(8,4)"))
        ListScript.Add(New CreateTableDefault("sts_comissao", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        ' Six-column key that must stay equal to the list AltItensComissao passes to
        ' AltChaveAntiga2.
        Return CriarTabela2("TB_ITENS_COMISSAO", "COD_LOJA, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_PRODUTO, FLG_MOVIMENTACAO, IDE_SEQFIS", ListScript)
    End Function

    Private Shared Function Itens_Controlado() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' The key is the item of TB_ITENS_MOVIMENTACAO it belongs to; Chave_Estrangeira ties the
        ' six columns to that table, so they keep its types.
        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
        ListScript.Add(New CreateTableDefault("cod_produto", "varchar(14) not null"))
        ListScript.Add(New CreateTableDefault("nro_movimentacao", "varchar(15) not null"))
        ListScript.Add(New CreateTableDefault("flg_movimentacao", "varchar(2) not null"))
        ListScript.Add(New CreateTableDefault("dta_movimentacao", "datetime not null"))
        ListScript.Add(New CreateTableDefault("ide_seqfis", "int not null"))
        ListScript.Add(New CreateTableDefault("cod_ms", "varchar(13)"))
        ListScript.Add(New CreateTableDefault("dta_receita", "datetime"))
        ListScript.Add(New CreateTableDefault("cod_cid", "varchar(10)"))
        ListScript.Add(New CreateTableDefault("cod_tipo_documento", "varchar(10)"))
        ListScript.Add(New CreateTableDefault("cod_orgao", "varchar(10)"))
        ListScript.Add(New CreateTableDefault("dsc_paciente", "varchar(100)"))
        ListScript.Add(New CreateTableDefault("dsc_notificacao", "varchar(20)"))
        ListScript.Add(New CreateTableDefault("nro_documento", "varchar(50)"))
        ListScript.Add(New CreateTableDefault("cod_uf", "varchar(2)"))
        ListScript.Add(New CreateTableDefault("nro_idade", "int"))
        ListScript.Add(New CreateTableDefault("flg_sexo", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("flg_prolongado", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("dsc_observacao", "varchar(100)"))
        ListScript.Add(New CreateTableDefault("dsc_comprador", "varchar(100)"))
        ' decimal(12,4) allows up to 99999999.9999 with four decimal places.
        ListScript.Add(New CreateTableDefault("qtd_receita", "decimal(12,4)"))
        ListScript.Add(New CreateTableDefault("nro_lote", "varchar(20)"))
        ListScript.Add(New CreateTableDefault("nro_cep", "varchar(8)"))
        ListScript.Add(New CreateTableDefault("nome_logradouro", "varchar(50)"))
        ListScript.Add(New CreateTableDefault("nro_imovel", "varchar(10)"))
        ListScript.Add(New CreateTableDefault("bairro", "varchar(25)"))
        ListScript.Add(New CreateTableDefault("municipio", "varchar(30)"))
        ListScript.Add(New CreateTableDefault("nro_fone", "varchar(15)"))

        Return CriarTabela2("TB_ITENS_CONTROLADO", "COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS", ListScript)
    End Function

    Private Shared Function Layout_Conciliacao() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' Only the column that Chave_Estrangeira ties to TB_TIPO_CONCILIACAO is known; no part
        ' reads or writes anything else here.
        ListScript.Add(New CreateTableDefault("cod_tipo_conciliacao", "int not null"))

        ' An empty key text is passed, as it is for TB_LINHA_PADRAO and TB_LOTE.
        Return CriarTabela2("TB_LAYOUT_CONCILIACAO", String.Empty, ListScript)
    End Function

    Private Shared Function Linha_Bloqueada() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ListScript.Add(New CreateTableDefault("cod_cliente", "varchar(7) not null"))
        ListScript.Add(New CreateTableDefault("cod_linha_produto", "varchar(2) not null"))
        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
        ListScript.Add(New CreateTableDefault("sts_linha_bloqueada", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("cod_usuario_sistema", "varchar(5)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        ' One block per client, line and store. TB_LINHA_PROD_BLOQ below keeps the same pair
        ' without the store.
        Return CriarTabela2("TB_LINHA_BLOQUEADA", "COD_CLIENTE, COD_LINHA_PRODUTO, COD_LOJA", ListScript)
    End Function

    Private Shared Function Linha_Padrao() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' No key: AltPrimaryKey drops TB_LINHA_PADRAO_PK on every upgrade.
        ListScript.Add(New CreateTableDefault("cod_selecao", "varchar(5) not null"))
        ListScript.Add(New CreateTableDefault("cod_linha_produto", "varchar(2) not null"))
        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
        ListScript.Add(New CreateTableDefault("cod_fabricante", "varchar(7)"))
        ' numeric(5,0) holds whole numbers only, up to 99999 days.
        ListScript.Add(New CreateTableDefault("nro_dias", "numeric(5,0)"))
        ListScript.Add(New CreateTableDefault("curva_abcq", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("qta_estoque_de", "decimal(11,3)"))
        ListScript.Add(New CreateTableDefault("qta_estoque_ate", "decimal(11,3)"))

        Return CriarTabela2("TB_LINHA_PADRAO", String.Empty, ListScript)
    End Function

    Private Shared Function Linha_Prod_Bloq() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ListScript.Add(New CreateTableDefault("cod_cliente", "varchar(7) not null"))
        ListScript.Add(New CreateTableDefault("cod_linha_produto", "varchar(2) not null"))

        ' Only the two key columns: client and line, with no store and no date.
        Return CriarTabela2("TB_LINHA_PROD_BLOQ", "COD_CLIENTE, COD_LINHA_PRODUTO", ListScript)
    End Function

    Private Shared Function Linha_Produto() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ListScript.Add(New CreateTableDefault("cod_linha_produto", "varchar(2) not null"))
        ListScript.Add(New CreateTableDefault("dsc_linha_produto", "varchar(40)"))
        ' The varchar(40) matches the width AltLinhaProduto widens older tables to.
        ListScript.Add(New CreateTableDefault("flag_desconto", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("per_desconto", "decimal(5,2)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        Return CriarTabela2("TB_LINHA_PRODUTO", "COD_LINHA_PRODUTO", ListScript)
    End Function

    Private Shared Function Lote() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' No key: AltPrimaryKey drops TB_LOTE_PK on every upgrade, and the writers match a lot
        ' on different column sets.
        ListScript.Add(New CreateTableDefault("nro_lote", "varchar(20) not null"))
        ListScript.Add(New CreateTableDefault("cod_produto", "varchar(14) not null"))
        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
        ListScript.Add(New CreateTableDefault("status_lote", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("qta_lote", "decimal(11,3)"))
        ListScript.Add(New CreateTableDefault("qta_entrada", "decimal(11,3)"))
        ListScript.Add(New CreateTableDefault("dta_vencimento", "datetime"))
        ListScript.Add(New CreateTableDefault("dta_fabricacao", "datetime"))
        ListScript.Add(New CreateTableDefault("nro_movimentacao", "varchar(15)"))
        ListScript.Add(New CreateTableDefault("dta_movimentacao", "datetime"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        Return CriarTabela2("TB_LOTE", String.Empty, ListScript)
    End Function

    Private Shared Function MVA() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' TB_OPERACAO_FISCAL references COD_MVA alone. COD_LOJA stays nullable: ObdaLin inserts
        ' MVAs without a store.
        ListScript.Add(New CreateTableDefault("cod_mva", "varchar(7) not null"))
        ListScript.Add(New CreateTableDefault("dsc_mva", "varchar(50)"))
        ListScript.Add(New CreateTableDefault("per_estadual", "decimal(6,2)"))
        ListScript.Add(New CreateTableDefault("per_inter_estadual", "decimal(6,2)"))
        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        Return CriarTabela2("TB_MVA", "COD_MVA", ListScript)
    End Function

    Private Shared Function Meios_Pagto() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' decimal(2,0) like COD_MEIO_PAGAMENTO of the tables that reference it.
        ListScript.Add(New CreateTableDefault("cod_meio_pagto", "decimal(2,0) not null"))
        ListScript.Add(New CreateTableDefault("dsc_meio_pagto", "varchar(30)"))
        ListScript.Add(New CreateTableDefault("flag_faturavel", "varchar(1)"))
        ListScript.Add(New CreateTableDefault("cod_web", "varchar(2)"))

        Return CriarTabela2("TB_MEIOS_PAGTO", "COD_MEIO_PAGTO", ListScript)
    End Function

    Private Shared Function Metas() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' A goal of a product line has COD_USUARIO_SISTEMA '', a goal of a seller has
        ' COD_RELACIONADO '', so both take part in the key.
        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
        ListScript.Add(New CreateTableDefault("cod_usuario_sistema", "varchar(5) not null"))
        ListScript.Add(New CreateTableDefault("cod_relacionado", "varchar(15) not null"))
        ListScript.Add(New CreateTableDefault("flg_tipo_relacionado", "varchar(1) not null"))
        ListScript.Add(New CreateTableDefault("dta_mes", "datetime not null"))
        ListScript.Add(New CreateTableDefault("vlr_meta", "decimal(12,4)"))

        ' This list must stay equal to the one AltMetas passes to AltChaveAntiga2. DTA_MES is a
        ' datetime, so every moment counts as a different key value.
        Return CriarTabela2("TB_METAS", "COD_LOJA, COD_USUARIO_SISTEMA, COD_RELACIONADO, FLG_TIPO_RELACIONADO, DTA_MES", ListScript)
    End Function

    Private Shared Function Milhagem_Premio() As String
        Dim ListScript As New List(Of CreateTableDefault)

        ' Codes of up to three characters; the quantity keeps four decimal places.
        ListScript.Add(New CreateTableDefault("cod_milhagem_premio", "varchar(3) not null"))
        ListScript.Add(New CreateTableDefault("dsc_milhagem_premio", "varchar(30)"))
        ListScript.Add(New CreateTableDefault("qtd_milhagem_premio", "decimal(12,4)"))
        ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

        Return CriarTabela2("TB_MILHAGEM_PREMIO", "COD_MILHAGEM_PREMIO", ListScript)
    End Function

#End Region

#Region "Alteracao"

    ''' <summary>
    ''' Finds the object id by table name alone. When no such table exists the subquery gives NULL,
    ''' and a test of OBJECT_ID = NULL is never true, so any column check built on it is skipped.
    ''' </summary>
    Private Shared Function ObjetoTabela2(ByVal sTabela As String) As String
        Return "(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = '" & sTabela & "')"
    End Function

    ''' <summary>
    ''' Gives an older table a COD_LOJA NOT NULL holding the store code that Alteracao receives in
    ''' @CODLOJA. A foreign key on the column is dropped first; Chave_Estrangeira adds it again.
    ''' The UPDATE runs through sp_executesql because the column may only exist from the ALTER on.
    ''' </summary>
    Private Shared Function AltCodLoja2(ByVal sTabela As String, ByVal sChaveEstrangeira As String) As String
        Dim sRet As String

        ' The column is added nullable first because existing rows have no value for it yet. Once
        ' it is NOT NULL the inner block no longer matches, so running the script again changes
        ' nothing.
        sRet = " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = '" & sTabela & "') " & vbCrLf &
               " BEGIN " & vbCrLf &
               "     IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND OBJECT_ID = " & ObjetoTabela2(sTabela) & ") " & vbCrLf &
               "         ALTER TABLE " & sTabela & " ADD COD_LOJA VARCHAR(10) NULL " & vbCrLf &
               "     IF EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND IS_NULLABLE = 1 AND OBJECT_ID = " & ObjetoTabela2(sTabela) & ") " & vbCrLf &
               "     BEGIN " & vbCrLf

        ' Only when a constraint name is given. SQL Server refuses ALTER COLUMN on a column that a
        ' constraint depends on, and IF EXISTS keeps the drop harmless when the key is already
        ' gone.
        If sChaveEstrangeira <> String.Empty Then
            sRet &= "         IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = '" & sChaveEstrangeira & "') " & vbCrLf &
                    "             ALTER TABLE " & sTabela & " DROP CONSTRAINT " & sChaveEstrangeira & vbCrLf
        End If

        ' If @CODLOJA holds NULL, the UPDATE leaves the NULLs in place and the ALTER to NOT NULL
        ' fails. The caller must supply a store code.
        sRet &= "         EXEC sp_executesql N'UPDATE " & sTabela & " SET COD_LOJA = @CODLOJA WHERE COD_LOJA IS NULL', N'@CODLOJA VARCHAR(10)', @CODLOJA " & vbCrLf &
                "         ALTER TABLE " & sTabela & " ALTER COLUMN COD_LOJA VARCHAR(10) NOT NULL " & vbCrLf &
                "     END " & vbCrLf &
                " END " & vbCrLf

        Return sRet
    End Function

    ''' <summary>
    ''' Makes a key column present and NOT NULL on an older table: a missing one is added with the
    ''' constant sValor for the existing rows, NULLs of a nullable one become sValor.
    ''' </summary>
    Private Shared Function AltColunaChave2(ByVal sTabela As String, ByVal sColuna As String, ByVal sTipo As String, ByVal sValor As String) As String
        ' Adding a NOT NULL column with a DEFAULT fills every existing row with sValor. That
        ' default constraint stays on the table. sTipo must not carry its own NULL or NOT NULL,
        ' since one is appended here.
        Return " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = '" & sTabela & "') " & vbCrLf &
               " BEGIN " & vbCrLf &
               "     IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = '" & sColuna & "' AND OBJECT_ID = " & ObjetoTabela2(sTabela) & ") " & vbCrLf &
               "         ALTER TABLE " & sTabela & " ADD " & sColuna & " " & sTipo & " NOT NULL DEFAULT (" & sValor & ") " & vbCrLf &
               "     ELSE IF EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = '" & sColuna & "' AND IS_NULLABLE = 1 AND OBJECT_ID = " & ObjetoTabela2(sTabela) & ") " & vbCrLf &
               "     BEGIN " & vbCrLf &
               "         EXEC ('UPDATE " & sTabela & " SET " & sColuna & " = " & sValor.Replace("'", "''") & " WHERE " & sColuna & " IS NULL') " & vbCrLf &
               "         ALTER TABLE " & sTabela & " ALTER COLUMN " & sColuna & " " & sTipo & " NOT NULL " & vbCrLf &
               "     END " & vbCrLf &
               " END " & vbCrLf
    End Function

    ''' <summary>
    ''' Drops the table's key when it lacks one of the columns of the current key, so that the
    ''' table's block in ScriptGeral adds the current one.
    ''' </summary>
    Private Shared Function AltChaveAntiga2(ByVal sTabela As String, ByVal sColunas As String) As String
        ' Each name is trimmed and quoted. "COD_LOJA, UF, PER_ORIGEM" becomes 'COD_LOJA', 'UF',
        ' 'PER_ORIGEM', with Length 3.
        Dim aColunas() As String = sColunas.Split(","c).Select(Function(c) "'" & c.Trim & "'").ToArray

        ' Example: an old key on (COD_LOJA, UF) matches 2 of the 3 names, and 2 < 3 drops it; a
        ' key on all three matches 3 and is kept. Only membership is counted, so column order
        ' never triggers a drop. The key must be named table name plus _PK.
        Return " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = '" & sTabela & "_PK') AND " & vbCrLf &
               "    (SELECT COUNT(*) FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE WHERE CONSTRAINT_NAME = '" & sTabela & "_PK' AND " & vbCrLf &
               "            COLUMN_NAME IN (" & String.Join(", ", aColunas) & ")) < " & aColunas.Length & vbCrLf &
               " BEGIN " & vbCrLf &
               "     ALTER TABLE " & sTabela & " DROP CONSTRAINT " & sTabela & "_PK " & vbCrLf &
               " END " & vbCrLf
    End Function

    ''' <summary>
    ''' Widens a text column that is still shorter than the code now writes. The column keeps its
    ''' nullability.
    ''' </summary>
    Private Shared Function AltAlargar2(ByVal sTabela As String, ByVal sColuna As String, ByVal iTamanho As Integer) As String
        ' Shared catalog fragment for both lookups. It selects the column's row of SYS.COLUMNS by
        ' name and by table id.
        Dim sColunaCatalogo As String = "SYS.COLUMNS WHERE NAME = '" & sColuna & "' AND OBJECT_ID = " & ObjetoTabela2(sTabela)

        ' MAX_LENGTH is in bytes, which for varchar equals characters: varchar(30) gives 30, and
        ' 30 < 40 widens. A missing column gives NULL, the comparison is not true, and nothing
        ' runs.
        Return " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = '" & sTabela & "') AND " & vbCrLf &
               "    (SELECT MAX_LENGTH FROM " & sColunaCatalogo & ") < " & iTamanho & vbCrLf &
               " BEGIN " & vbCrLf &
               "     IF (SELECT IS_NULLABLE FROM " & sColunaCatalogo & ") = 0 " & vbCrLf &
               "         ALTER TABLE " & sTabela & " ALTER COLUMN " & sColuna & " VARCHAR(" & iTamanho & ") NOT NULL " & vbCrLf &
               "     ELSE " & vbCrLf &
               "         ALTER TABLE " & sTabela & " ALTER COLUMN " & sColuna & " VARCHAR(" & iTamanho & ") NULL " & vbCrLf &
               " END " & vbCrLf
    End Function

    Private Shared Function AltGrupoComissao() As String
        ' Each block carries its own guards, so the three can run in any state of the table.
        Dim sRet As String = AltAlargar2("TB_GRUPO_COMISSAO", "DSC_GRUPO_COMISSAO", 50)

        ' The commission of a product line is now kept per store.
        sRet &= AltCodLoja2("TB_GRUPO_COMISSAO_LINHA", String.Empty)
        sRet &= AltChaveAntiga2("TB_GRUPO_COMISSAO_LINHA", "COD_GRUPO_COMISSAO, COD_LINHA_PRODUTO, COD_LOJA")

        Return sRet
    End Function

    Private Shared Function AltIcmsRelacionado() As String
        ' The foreign key on COD_LOJA is named so AltCodLoja2 can drop it before altering the
        ' column.
        Dim sRet As String = AltCodLoja2("TB_ICMS_RELACIONADO", "TB_EMPRESAS_TB_ICMS_RELACIONADO_FK")

        ' The origin rate joined the key: a second rate for the same UF is a row of its own.
        sRet &= AltColunaChave2("TB_ICMS_RELACIONADO", "PER_ORIGEM", "DECIMAL(5,2)", "0")
        sRet &= AltChaveAntiga2("TB_ICMS_RELACIONADO", "COD_LOJA, UF, PER_ORIGEM")

        Return sRet
    End Function

    Private Shared Function AltImposto() As String
        Dim sRet As String = String.Empty

        ' Rates are looked up by classification and UF; a row lacking either is never found, so
        ' it is removed before the two columns become the key.
        For Each sColuna As String In {"DSC_CLASSIFICACAO", "UF"}
            ' No table check is needed: when TB_IMPOSTO is absent, ObjetoTabela2 gives NULL and
            ' the IF is false.
            sRet &= " IF EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = '" & sColuna & "' AND IS_NULLABLE = 1 AND " & vbCrLf &
                    "            OBJECT_ID = " & ObjetoTabela2("TB_IMPOSTO") & ") " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "     EXEC ('DELETE TB_IMPOSTO WHERE " & sColuna & " IS NULL') " & vbCrLf &
                    "     ALTER TABLE TB_IMPOSTO ALTER COLUMN " & sColuna & If(sColuna = "UF", " VARCHAR(2)", " VARCHAR(20)") & " NOT NULL " & vbCrLf &
                    " END " & vbCrLf
        Next

        ' Runs after both columns are NOT NULL, so the key recreated with them can be built.
        sRet &= AltChaveAntiga2("TB_IMPOSTO", "DSC_CLASSIFICACAO, UF")

        Return sRet
    End Function

    Private Shared Function AltItensComissao() As String
        ' No constraint name is passed, so no foreign key is dropped before COD_LOJA becomes NOT
        ' NULL.
        Dim sRet As String = AltCodLoja2("TB_ITENS_COMISSAO", String.Empty)

        ' Existing items receive sequence 0. Together with the other five columns this gives the
        ' six-column key.
        sRet &= AltColunaChave2("TB_ITENS_COMISSAO", "IDE_SEQFIS", "INT", "0")
        sRet &= AltChaveAntiga2("TB_ITENS_COMISSAO", "COD_LOJA, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_PRODUTO, FLG_MOVIMENTACAO, IDE_SEQFIS")

        Return sRet
    End Function

    Private Shared Function AltLayout() As String
        ' Layout_Conciliacao builds the only shape of TB_LAYOUT_CONCILIACAO the code knows; no
        ' older one is known to bring up to it.
        Return String.Empty
    End Function

    Private Shared Function AltLinhaPadrao() As String
        ' Only the store column changes. The table has no key, so AltChaveAntiga2 is not called.
        Return AltCodLoja2("TB_LINHA_PADRAO", "TB_LINHA_PADRAO_TB_EMPRESAS_FK")
    End Function

    Private Shared Function AltLinhaProduto() As String
        ' The product line screen accepts descriptions of 40 characters.
        Return AltAlargar2("TB_LINHA_PRODUTO", "DSC_LINHA_PRODUTO", 40)
    End Function

    Private Shared Function AltLote() As String
        ' The named foreign key is dropped first so COD_LOJA can become NOT NULL.
        Dim sRet As String = AltCodLoja2("TB_LOTE", "TB_LOTE_TB_EMPRESAS_FK")

        ' Lot numbers are copied from and to TB_ITENS_MOVIMENTACAO.NRO_LOTE, varchar(20).
        sRet &= AltAlargar2("TB_LOTE", "NRO_LOTE", 20)

        Return sRet
    End Function

    Private Shared Function AltMetas() As String
        Dim sRet As String = AltCodLoja2("TB_METAS", String.Empty)

        ' The reports ask for '' where a goal has no seller or no product line.
        sRet &= AltColunaChave2("TB_METAS", "COD_USUARIO_SISTEMA", "VARCHAR(5)", "''")
        sRet &= AltColunaChave2("TB_METAS", "COD_RELACIONADO", "VARCHAR(15)", "''")
        ' Runs last, after COD_LOJA and both code columns are NOT NULL, because all five are in
        ' the key.
        sRet &= AltChaveAntiga2("TB_METAS", "COD_LOJA, COD_USUARIO_SISTEMA, COD_RELACIONADO, FLG_TIPO_RELACIONADO, DTA_MES")

        Return sRet
    End Function

#End Region

#Region "Carga"

    Public Shared Function Alimenta_Layout_Conciliacao() As String
        ' No part reads a layout row or tests a layout code, and TB_TIPO_CONCILIACAO, which every
        ' row must reference, is seeded by nothing, so there is no constant row to insert.
        Return String.Empty
    End Function

#End Region

End Class
