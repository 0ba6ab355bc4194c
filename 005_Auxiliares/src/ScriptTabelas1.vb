' Builds the T-SQL text for a database upgrade, as strings to be run elsewhere. Each table builder
' fills a list of column name and type pairs and passes it, with the table name and a
' comma-separated key, to CreateTableDefault.StringCreate; an empty key means no primary key.
' Digitado and Down also change columns. AltForeignKey drops foreign keys so that primary-key
' drops can follow. Alimenta_Campos and Alimenta_Curva seed rows behind IF NOT EXISTS guards, so
' reruns add only what is missing. Most builders catch their own exceptions and return an empty
' string, so a failing piece adds nothing when the strings are joined.
Partial Public Class Script

#Region "Tabelas"

    ''' <summary>
    ''' Every table builder below has the same shape: a list of column definitions, then one
    ''' StringCreate call under the table's name. Adding or changing a column means editing the
    ''' list, with the type written as SQL Server text.
    ''' </summary>
    Private Shared Function Acessos() As String
        Try
            ' A List keeps the order items are added in, so StringCreate receives the columns in
            ' the order they are written here.
            Dim ListScript As New List(Of CreateTableDefault)

            ' No key: AltPrimaryKey drops TB_ACESSOS_PK on every upgrade. COD_LOJAS and ID_USUARIO
            ' are dropped there too, and ACESSO_TOTAL gets its default from Chave_Estrangeira.
            ListScript.Add(New CreateTableDefault("cod_usuario_sistema", "varchar(5) not null"))
            ListScript.Add(New CreateTableDefault("id_modulo", "int not null"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("acesso_total", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' String.Empty as the second argument means no primary key. The builders below pass a
            ' comma-separated column list there when the table has one.
            Return CreateTableDefault.StringCreate("TB_ACESSOS", String.Empty, ListScript)
        Catch ex As Exception
            ' On any exception this returns an empty string instead of a partial definition, so
            ' the table contributes nothing to the joined script.
            Return String.Empty
        End Try
    End Function

    Private Shared Function Acomp_Produto() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' The group code must match TB_GRUPO_PRODUTO.COD_GRUPO_PRODUTO (nvarchar) for the FK.
            ListScript.Add(New CreateTableDefault("cod_acomp_produto", "varchar(3) not null"))
            ListScript.Add(New CreateTableDefault("dsc_acomp_produto", "varchar(30)"))
            ListScript.Add(New CreateTableDefault("flag_acomp", "varchar(1) not null"))
            ListScript.Add(New CreateTableDefault("cod_grupo_produto", "nvarchar(2) not null"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' The key has three columns, so one accompaniment code can repeat under other flags or
            ' groups. For example, ('001','S','01') and ('001','N','01') are two distinct rows.
            Return CreateTableDefault.StringCreate("TB_ACOMP_PRODUTO", "COD_ACOMP_PRODUTO, FLAG_ACOMP, COD_GRUPO_PRODUTO", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Acompanhamento() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' No key: the program finds a row by comparing every column of it.
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("cod_cliente", "varchar(7)"))
            ListScript.Add(New CreateTableDefault("cod_consumidor", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("dta_acompanhamento", "datetime"))
            ListScript.Add(New CreateTableDefault("status_acompanhamento", "varchar(1)"))
            ' The pressure readings are decimal(6,2), which holds up to 9999.99. The measurements
            ' below are decimal(12,4), up to 99999999.9999 with four decimals.
            ListScript.Add(New CreateTableDefault("nro_pressao_de", "decimal(6,2)"))
            ListScript.Add(New CreateTableDefault("nro_pressao_por", "decimal(6,2)"))
            ListScript.Add(New CreateTableDefault("qtd_glicemia", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("qtd_colesterol", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("qtd_tri", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("qtd_peso", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("qtd_acido", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("nro_hdl", "decimal(6,2)"))
            ListScript.Add(New CreateTableDefault("nro_ldl", "decimal(6,2)"))
            ListScript.Add(New CreateTableDefault("nro_vldl", "decimal(6,2)"))
            ' Each measurement has its own date column beside DTA_ACOMPANHAMENTO, pairing
            ' QTD_GLICEMIA with DTA_GLICEMIA, QTD_PESO with DTA_PESO, and so on.
            ListScript.Add(New CreateTableDefault("dta_tri", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_acido", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_visita", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_pressao", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_glicemia", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_colesterol", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_peso", "datetime"))
            ListScript.Add(New CreateTableDefault("dsc_visita", "varchar(100)"))
            ListScript.Add(New CreateTableDefault("dsc_responsavel", "varchar(50)"))

            ' All columns are nullable and there is no key, so the table itself accepts identical
            ' rows; only the program's full-row comparison tells them apart.
            Return CreateTableDefault.StringCreate("TB_ACOMPANHAMENTO", String.Empty, ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Classificacao() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' No key: AltClassificacao drops TB_CLASSIFICACAO_PK whenever it exists.
            ListScript.Add(New CreateTableDefault("cod_classificacao", "varchar(2) not null"))
            ListScript.Add(New CreateTableDefault("dsc_classificacao", "varchar(20) not null"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            Return CreateTableDefault.StringCreate("TB_CLASSIFICACAO", String.Empty, ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Cli_Obs() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ListScript.Add(New CreateTableDefault("cod_cliente", "varchar(7) not null"))
            ListScript.Add(New CreateTableDefault("cod_tipo_obs", "varchar(2) not null"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("texto", "text"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' The key is client plus observation type, so each client holds at most one TEXT
            ' observation per type. COD_LOJA sits outside the key and may be null.
            Return CreateTableDefault.StringCreate("TB_CLI_OBS", "COD_CLIENTE, COD_TIPO_OBS", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Codigo_Alternativo() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' No key: AltPrimaryKey drops TB_CODIGO_ALTERNATIVO_PK when it holds COD_ALTERNATIVO
            ' or has at most three columns, and the program writes rows under either three or
            ' four of these codes.
            ListScript.Add(New CreateTableDefault("cod_produto", "varchar(14) not null"))
            ListScript.Add(New CreateTableDefault("cod_alternativo", "varchar(20) not null"))
            ListScript.Add(New CreateTableDefault("dsc_alternativo", "varchar(50)"))
            ListScript.Add(New CreateTableDefault("cod_fabricante", "varchar(7)"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("status_alternativo", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' Without a key, the NOT NULL on COD_PRODUTO, COD_ALTERNATIVO and COD_LOJA is the only
            ' rule the table itself enforces.
            Return CreateTableDefault.StringCreate("TB_CODIGO_ALTERNATIVO", String.Empty, ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Cofins() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' Same shape as TB_PIS; TB_OPERACAO_FISCAL (COD_COFINS, FLG_COFINS) references the key.
            ListScript.Add(New CreateTableDefault("cod_cofins", "varchar(2) not null"))
            ' PER_COFINS is decimal(7,4): three integer digits and four decimals, from -999.9999
            ' to 999.9999.
            ListScript.Add(New CreateTableDefault("per_cofins", "decimal(7,4)"))
            ListScript.Add(New CreateTableDefault("flag_cofins", "varchar(2) not null"))
            ListScript.Add(New CreateTableDefault("uf", "varchar(2)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' The key pairs code and flag, so the same COD_COFINS can exist once under each
            ' FLAG_COFINS value. The foreign key in TB_OPERACAO_FISCAL must therefore supply both
            ' columns.
            Return CreateTableDefault.StringCreate("TB_COFINS", "COD_COFINS, FLAG_COFINS", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Comissao() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ListScript.Add(New CreateTableDefault("cod_usuario_sistema", "varchar(5) not null"))
            ListScript.Add(New CreateTableDefault("dta_venda", "datetime not null"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("dta_pagamento", "datetime"))
            ListScript.Add(New CreateTableDefault("ide_mark", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("vlr_venda", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("vlr_desconto", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("vlr_comissao", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("vlr_lucro", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("sts_comissao", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("flg_comissao", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' The key is user, sale date and store. Because DTA_VENDA is datetime, two sales by
            ' one user at one store on the same day still differ whenever their times differ.
            Return CreateTableDefault.StringCreate("TB_COMISSAO", "COD_USUARIO_SISTEMA, DTA_VENDA, COD_LOJA", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Conciliacao_Cartao() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' Only the reconciliation type is known: Chave_Estrangeira links it to
            ' TB_TIPO_CONCILIACAO. No part reads or writes anything else here.
            ListScript.Add(New CreateTableDefault("cod_tipo_conciliacao", "int"))

            ' With one nullable column and an empty key, the table accepts any number of rows,
            ' including duplicates.
            Return CreateTableDefault.StringCreate("TB_CONCILIACAO_CARTOES", String.Empty, ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Configuracao() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' AltConfiguracao rebuilds TB_CONFIGURACAO_PK when it has fewer than these five
            ' columns, and widens DSC_VALOR when it is shorter than 5000.
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("dsc_secao", "varchar(50) not null"))
            ListScript.Add(New CreateTableDefault("dsc_chave", "varchar(100) not null"))
            ListScript.Add(New CreateTableDefault("flg_tipo", "varchar(2) not null"))
            ListScript.Add(New CreateTableDefault("cod_terminal", "varchar(3) not null"))
            ' varchar(5000) stays within SQL Server's 8000-byte limit for a sized varchar.
            ListScript.Add(New CreateTableDefault("dsc_valor", "varchar(5000)"))
            ListScript.Add(New CreateTableDefault("cod_usuario_sistema", "varchar(5)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' A value is found by store, section, key name, type flag and terminal together. The
            ' same section and key can therefore carry a different DSC_VALOR for each terminal of
            ' each store.
            Return CreateTableDefault.StringCreate("TB_CONFIGURACAO", "COD_LOJA, DSC_SECAO, DSC_CHAVE, FLG_TIPO, COD_TERMINAL", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Consulta_Cheque() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ListScript.Add(New CreateTableDefault("cod_consulta_cheque", "varchar(3) not null"))
            ListScript.Add(New CreateTableDefault("dsc_consulta_cheque", "varchar(30)"))
            ListScript.Add(New CreateTableDefault("status_consulta_cheque", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' The store is part of the key, so two stores can each use the same three-character
            ' consultation code with their own description and status.
            Return CreateTableDefault.StringCreate("TB_CONSULTA_CHEQUE", "COD_CONSULTA_CHEQUE, COD_LOJA", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Contato() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' NS_CONTATO is text: the program numbers contacts with ISNUMERIC/CAST over it.
            ListScript.Add(New CreateTableDefault("cod_cliente", "varchar(7) not null"))
            ListScript.Add(New CreateTableDefault("ns_contato", "varchar(3) not null"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("nome_contato", "varchar(100)"))
            ListScript.Add(New CreateTableDefault("dsc_contato", "varchar(50)"))
            ' COD_TIPO_CONTATO is decimal(2,0), so it holds whole numbers from -99 to 99.
            ' DSC_TIPO_CONTATO keeps its description on the same row.
            ListScript.Add(New CreateTableDefault("cod_tipo_contato", "decimal(2,0)"))
            ListScript.Add(New CreateTableDefault("dsc_tipo_contato", "varchar(20)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' Since NS_CONTATO is varchar(3), numbering with ISNUMERIC/CAST reaches at most 999
            ' contacts per client, the largest three-digit text.
            Return CreateTableDefault.StringCreate("TB_CONTATO", "COD_CLIENTE, NS_CONTATO", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' No query of the program reads or writes a TB_DEV table (the returned products live in
    ''' TB_DEV_PROD), so there is nothing to build.
    ''' </summary>
    Private Shared Function DEV() As String
        Return String.Empty
    End Function

    Private Shared Function Deletado() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' A log of deletions for the stores to replay: no key, the same code is logged again on
            ' each deletion. QTD_COMPRE and QTD_PAGUE are dropped by AltDeletado.
            ListScript.Add(New CreateTableDefault("cod_deletado", "varchar(50)"))
            ListScript.Add(New CreateTableDefault("flg_deletado", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("ide_seqfis", "int"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("dsc_deletado", "varchar(200)"))
            ListScript.Add(New CreateTableDefault("cod_auxiliar", "varchar(200)"))
            ListScript.Add(New CreateTableDefault("cod_auxiliar_1", "varchar(50)"))
            ListScript.Add(New CreateTableDefault("dta_deletado", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_down", "datetime"))

            ' An empty key lets the same COD_DELETADO be logged again; a key on it would reject
            ' the second deletion of one code.
            Return CreateTableDefault.StringCreate("TB_DELETADO", String.Empty, ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Detalhe_Fabricante() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ListScript.Add(New CreateTableDefault("cod_fabricante", "varchar(7) not null"))
            ListScript.Add(New CreateTableDefault("dsc_alvara", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("dsc_licenca", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("dsc_autorizacao", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("dsc_representante", "varchar(25)"))
            ListScript.Add(New CreateTableDefault("dsc_responsavel", "varchar(25)"))
            ListScript.Add(New CreateTableDefault("dsc_conselho", "varchar(8)"))
            ListScript.Add(New CreateTableDefault("uf", "varchar(2)"))

            ' The key is the manufacturer alone, so each manufacturer has at most one detail row.
            ' TB_FABRICANTE_TB_DETALHE_FABRICANTE_FK is among the constraints AltForeignKey drops
            ' before PK_TB_FABRICANTE changes.
            Return CreateTableDefault.StringCreate("TB_DETALHE_FABRICANTE", "COD_FABRICANTE", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Dev_Prod() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' The program only clears or recodes a product's rows here, per store.
            ListScript.Add(New CreateTableDefault("cod_produto", "varchar(14)"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))

            ' Neither column is NOT NULL and there is no key, so one product can have many rows
            ' per store.
            Return CreateTableDefault.StringCreate("TB_DEV_PROD", String.Empty, ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The typed-discount limit of each user, TB_USUARIO_SISTEMA.LIM_DESC_DIGITADO, which the sale
    ''' screens read and the store sync writes. Added only when the column is missing.
    ''' </summary>
    Private Shared Function Digitado() As String
        Try
            ' The ALTER runs only when the table exists and the column does not. The text can
            ' therefore run on every upgrade: once LIM_DESC_DIGITADO is present the IF is false
            ' and nothing changes. DECIMAL(5,2) allows up to 999.99.
            Return " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_USUARIO_SISTEMA') AND " & vbCrLf &
                   "    NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'LIM_DESC_DIGITADO' AND " & vbCrLf &
                   "                OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_USUARIO_SISTEMA')) " & vbCrLf &
                   "     ALTER TABLE TB_USUARIO_SISTEMA ADD LIM_DESC_DIGITADO DECIMAL(5,2) " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Down() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' One row per store with the date each group of tables last came down from the
            ' online base. No DTA_ULT_ALTERACAO: the store query joins TB_EMPRESAS with this table
            ' and selects that column unqualified.
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ' 28 group names give 28 datetime columns. Each name is built as "dta_" plus the
            ' lower-cased group, so "PRDBAS" becomes dta_prdbas. A new group is added by appending
            ' its name here.
            For Each sGrupo As String In {"EMPBAS", "TABADM", "TABABC", "TABCTBCO", "TABPARC", "TABDIV", "PRDBAS", "PRDEST",
                                          "ESTOQUE", "FORBAS", "PRDCOD", "PRDKIT", "PRDDET", "PRDREL", "PRDVENC", "PROMOCAO",
                                          "VENCOM", "DBUSER", "VENESTR", "PRDPSI", "CEP", "DBCLILH", "NOTAS", "REDUCAO",
                                          "CLIENTE", "CONFIGURACAO", "IMPOSTO", "FCP"}
                ListScript.Add(New CreateTableDefault("dta_" & sGrupo.ToLower, "datetime"))
            Next
            ' With COD_LOJA, the 28 date columns, FLG_NFE and INF_VERSAO, the definition has 31
            ' columns, and COD_LOJA alone is the key.
            ListScript.Add(New CreateTableDefault("flg_nfe", "varchar(1)"))
            ' The version text 077 writes ("VERSÃO 2.0 01/04/2024") is longer than the 20 first given.
            ListScript.Add(New CreateTableDefault("inf_versao", "varchar(30)"))

            ' The table definition and the INF_VERSAO size change are joined into one string, so
            ' the resize text always comes right after the create text in the script.
            Return CreateTableDefault.StringCreate("TB_DOWN", "COD_LOJA", ListScript) &
                   AlterColumnName.AlterarTamanhoColuna("TB_DOWN", New List(Of AlterColumnName) From {New AlterColumnName("inf_versao", "varchar(30)", "", "", 20, 0)})
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Empresa_Cartao() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' Only the store is known: Chave_Estrangeira links it to TB_EMPRESAS. No part reads or
            ' writes anything else here.
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))

            ' COD_LOJA is nullable and there is no key, so the table can hold many rows per store
            ' or rows with no store.
            Return CreateTableDefault.StringCreate("TB_EMPRESA_CARTAO", String.Empty, ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Encomendas() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ListScript.Add(New CreateTableDefault("cod_produto", "varchar(14) not null"))
            ListScript.Add(New CreateTableDefault("cod_cliente", "varchar(7) not null"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("dta_encomenda", "datetime not null"))
            ListScript.Add(New CreateTableDefault("cod_dependente", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("cod_consumidor", "varchar(15)"))
            ' The three quantities share decimal(12,4), up to 99999999.9999, so ordered, served
            ' and delivered amounts keep the same scale for comparison.
            ListScript.Add(New CreateTableDefault("qtd_encomenda", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("sts_encomenda", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("nro_pedido", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("qtd_atendido", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("dsc_observacao", "varchar(200)"))
            ListScript.Add(New CreateTableDefault("qtd_entrega", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("cod_usuario", "varchar(5)"))
            ListScript.Add(New CreateTableDefault("nro_venda", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("vlr_venda", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("dta_previsto", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_emissao", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_entrega", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_up", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' An order is keyed by product, client, store and DTA_ENCOMENDA. Because that date is
            ' a not-null datetime, a client can order the same product at the same store again at
            ' any later moment.
            Return CreateTableDefault.StringCreate("TB_ENCOMENDAS", "COD_PRODUTO, COD_CLIENTE, COD_LOJA, DTA_ENCOMENDA", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Endereco_Produto() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO (varchar(10)) references this code.
            ListScript.Add(New CreateTableDefault("cod_endereco_produto", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("dsc_endereco_produto", "varchar(50)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            Return CreateTableDefault.StringCreate("TB_ENDERECO_PRODUTO", "COD_ENDERECO_PRODUTO", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Enderecos() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ListScript.Add(New CreateTableDefault("cod_cliente", "varchar(7) not null"))
            ListScript.Add(New CreateTableDefault("cod_tipo_endereco", "decimal(2,0) not null"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))
            ' NRO_CEP is text of eight characters, so leading zeros such as those in 01001000 are
            ' kept.
            ListScript.Add(New CreateTableDefault("nro_cep", "varchar(8)"))
            ListScript.Add(New CreateTableDefault("nome_logradouro", "varchar(50)"))
            ListScript.Add(New CreateTableDefault("nro_imovel", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("compl_logr", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("bairro", "varchar(25)"))
            ListScript.Add(New CreateTableDefault("municipio", "varchar(30)"))
            ListScript.Add(New CreateTableDefault("nro_fone", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' The key is client plus address type, so each client has at most one address of each
            ' type. COD_TIPO_ENDERECO is decimal(2,0), like COD_TIPO_CONTATO in TB_CONTATO.
            Return CreateTableDefault.StringCreate("TB_ENDERECOS", "COD_CLIENTE, COD_TIPO_ENDERECO", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function FCP_UF() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' One rate per product and state, for every store.
            ListScript.Add(New CreateTableDefault("cod_produto", "varchar(14) not null"))
            ListScript.Add(New CreateTableDefault("uf", "varchar(2) not null"))
            ListScript.Add(New CreateTableDefault("per_fcp", "decimal(5,2)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' The key is product and state with no store column, so a second rate for the same
            ' pair is rejected. PER_FCP is decimal(5,2), up to 999.99.
            Return CreateTableDefault.StringCreate("TB_FCP_UF", "COD_PRODUTO, UF", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function Fornecedor_Desconto() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' Rows are inserted without IDE_FORNECEDOR_DESCONTO and later changed or deleted by it.
            ListScript.Add(New CreateTableDefault("ide_fornecedor_desconto", "int identity(1,1) not null"))
            ListScript.Add(New CreateTableDefault("cod_fornecedor", "varchar(7)"))
            ListScript.Add(New CreateTableDefault("cod_fabricante", "varchar(7)"))
            ListScript.Add(New CreateTableDefault("cod_linha_produto", "varchar(2)"))
            ListScript.Add(New CreateTableDefault("cod_atributo_1", "varchar(5)"))
            ' PER_DESCONTO is decimal(5,2), e.g. 12.50 for twelve and a half percent, up to
            ' 999.99.
            ListScript.Add(New CreateTableDefault("per_desconto", "decimal(5,2)"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' The identity column is the whole key, so nothing in the table stops two rows with
            ' the same supplier, manufacturer, line, attribute and store.
            Return CreateTableDefault.StringCreate("TB_FORNECEDOR_DESCONTO", "IDE_FORNECEDOR_DESCONTO", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#End Region

#Region "Alteracao"

    ''' <summary>
    ''' Drops the foreign keys that point at a primary key AltPrimaryKey drops, so that those drops
    ''' can run. Each one is dropped only while that key still exists; Chave_Estrangeira adds them
    ''' again, against the current keys, at the end of ScriptGeral.
    ''' </summary>
    Private Shared Function AltForeignKey() As String
        ' The text grows by one guarded block per row of aChaves. If an exception occurs, the
        ' Catch replaces it with an empty string, so a half-built list of drops is never returned.
        Dim sRet As String = String.Empty

        Try
            ' Key dropped by AltPrimaryKey, table holding the foreign key, foreign key. The two
            ' foreign keys on TB_LINHA_PRODUTO that AltPrimaryKey drops itself are left out.
            Dim aChaves(,) As String = {
                {"TB_COFINS_PK", "TB_OPERACAO_FISCAL", "TB_OPERACAO_FISCAL_TB_COFINS_FK"},
                {"TB_PIS_PK", "TB_OPERACAO_FISCAL", "TB_OPERACAO_FISCAL_TB_PIS_FK"},
                {"PK_TB_MODULOS_IXROVEL", "TB_ACESSOS", "TB_ACESSOS_TB_MODULOS_IXROVEL_FK"},
                {"PK_TB_MODULOS_IXROVEL", "TB_USUARIO_SISTEMA", "TB_USUARIO_SISTEMA_TB_MODULOS_IXROVEL_FK"},
                {"PK_TB_USUARIO_SISTEMA", "TB_ACESSOS", "TB_ACESSOS_TB_USUARIO_SISTEMA_FK"},
                {"PK_TB_USUARIO_SISTEMA_1", "TB_ACESSOS", "TB_ACESSOS_TB_USUARIO_SISTEMA_FK"},
                {"PK_TB_FABRICANTE", "TB_CODIGO_ALTERNATIVO", "TB_CODIGO_ALTERNATIVO_TB_FABRICANTE_FK"},
                {"PK_TB_FABRICANTE", "TB_DETALHE_FABRICANTE", "TB_FABRICANTE_TB_DETALHE_FABRICANTE_FK"},
                {"PK_TB_FABRICANTE", "TB_PRODUTO_BASICO", "TB_FABRICANTE_TB_PRODUTO_BASICO_FK"},
                {"PK_TB_FABRICANTE", "TB_PRODUTO_FORNECEDOR", "TB_PRODUTO_FABRICANTE_TB_FABRICANTE_FK"},
                {"PK_TB_FABRICANTE", "TB_FABRICANTE", "TB_NOTA_GERAL_TB_FABRICANTE_FK"},
                {"PK_TB_FABRICANTE", "TB_FORNECEDOR_DESCONTO", "TB_FORNECEDOR_DESCONTO_TB_FABRICANTE_FK"},
                {"PK_TB_FABRICANTE", "TB_FORNECEDOR_DESCONTO", "TB_FORNECEDOR_DESCONTO_TB_FORNECEDOR_FK"},
                {"PK_TB_GRUPO_COMISSAO", "TB_GRUPO_COMISSAO_LINHA", "TB_GRUPO_COMISSAO_LINHA_TB_GRUPO_COMISSAO_FK"},
                {"PK_TB_GRUPO_COMISSAO", "TB_USUARIO_SISTEMA", "TB_USUARIO_SISTEMA_TB_GRUPO_COMISSAO_FK"},
                {"PK_TB_PRODUTO_BASICO", "TB_PROMO_PRODUTO", "TB_PROMO_PRODUTO_TB_PRODUTO_BASICO_FK"},
                {"PK_TB_PRODUTO_BASICO", "TB_INVENTARIO_PRODUTO", "TB_INVENTARIO_PRODUTO_TB_PRODUTO_BASICO_FK"},
                {"PK_TB_PRODUTO_BASICO", "TB_INFO_ESTOQUE", "TB_INFO_ESTOQUE_TB_PRODUTO_BASICO_FK"},
                {"PK_TB_PRODUTO_BASICO", "TB_PRODUTO_ESTOQUE", "TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK"},
                {"PK_TB_PRODUTO_BASICO", "TB_CONTROLADO", "TB_CONTROLADO_TB_PRODUTO_BASICO_FK"},
                {"PK_TB_PRODUTO_BASICO", "TB_KIT", "TB_KIT_TB_PRODUTO_BASICO_FK"},
                {"PK_TB_PRODUTO_BASICO", "TB_FCP_UF", "TB_FCP_UF_TB_PRODUTO_FK"},
                {"PK_TB_TIPO_CONCILIACAO", "TB_LAYOUT_CONCILIACAO", "TB_LAYOUT_CONCILIACAO_TB_TIPO_CONCILIACAO_FK"},
                {"PK_TB_TIPO_CONCILIACAO", "TB_CONCILIACAO_CARTOES", "TB_CONCILIACAO_CARTOES_TB_TIPO_CONCILIACAO_FK"},
                {"PK_TB_LINHA_PRODUTO", "TB_PRODUTO_BASICO", "TB_LINHA_PRODUTO_TB_PRODUTO_BASICO_FK"},
                {"PK_TB_LINHA_PRODUTO", "TB_LINHA_PROD_BLOQ", "TB_LINHA_PRODUTO_TB_LINHA_PROD_BLOQ_FK"},
                {"PK_TB_LINHA_PRODUTO", "TB_LINHA_BLOQUEADA", "TB_LINHA_BLOQUEADA_TB_LINHA_PRODUTO_FK"},
                {"PK_TB_LINHA_PRODUTO", "TB_GRUPO_COMISSAO_LINHA", "TB_GRUPO_COMISSAO_LINHA_TB_LINHA_PRODUTO_FK"},
                {"PK_TB_LINHA_PRODUTO", "TB_FORNECEDOR_DESCONTO", "TB_FORNECEDOR_DESCONTO_TB_LINHA_PRODUTO_FK"},
                {"PK_TB_MOTIVO_ESTORNO", "TB_TITULO_FINANCEIRO", "TB_TITULO_FINANCEIRO_TB_MOTIVO_ESTORNO_FK"},
                {"PK_TB_PLANO_CONTAS", "TB_DADOS_SANGRIA", "TB_DADOS_SANGRIA_TB_PLANO_CONTAS_FK"},
                {"PK_TB_TIPO_LIVRO", "TB_CONTROLADO", "TB_CONTROLADO_TB_TIPO_LIVRO_FK"},
                {"PK_TB_TIPO_PREMIO", "TB_PREMIO_LOJA", "TB_PREMIO_LOJA_TB_TIPO_PREMIO_FK"},
                {"PK_TB_PREMIO", "TB_PREMIO_LOJA", "TB_PREMIO_LOJA_TB_PREMIO_FK"}}

            ' GetUpperBound(0) is the last row index: 33 for the 34 rows above. Column 0 is only
            ' checked, column 1 is the table altered, and column 2 is both checked and dropped.
            For i As Integer = 0 To aChaves.GetUpperBound(0)
                ' Both names are looked up in SYS.OBJECTS by name alone. Checking the foreign key
                ' as well lets the text run again after its drop. TB_ACESSOS_TB_USUARIO_SISTEMA_FK
                ' appears under two key names; when both keys exist, the first block drops it and
                ' the second finds it gone.
                sRet &= " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = '" & aChaves(i, 0) & "') AND " & vbCrLf &
                        "    EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = '" & aChaves(i, 2) & "') " & vbCrLf &
                        " BEGIN " & vbCrLf &
                        "     ALTER TABLE " & aChaves(i, 1) & " DROP CONSTRAINT " & aChaves(i, 2) & vbCrLf &
                        " END " & vbCrLf
            Next
        Catch ex As Exception
            sRet = String.Empty
        End Try

        Return sRet
    End Function

#End Region

#Region "Carga"

    ''' <summary>
    ''' Seeds the fields the order-file layouts are built from: the fixed field and, for input (E)
    ''' and output (S) files, each header (C), item (P) and footer (R) field. IDE_CAMPO is the
    ''' value of the field in the enums FormCom002 compares it with (Cabecalho, Corpo_Entrada,
    ''' Corpo_Saida, Rodape_Entrada, Rodape_Saida), whose CAMPO_FIXO is 0. FLAG_TIPO: A date,
    ''' H time, D decimal, N number, S text.
    ''' </summary>
    Public Shared Function Alimenta_Campos() As String
        ' Starts empty, so a failure inside the Try leaves no field blocks at all rather than some
        ' of them.
        Dim sRet As String = String.Empty

        Try
            ' Each entry is "description;type", and its position becomes IDE_CAMPO. Existing rows
            ' are matched only by FLAG_CAMPO and IDE_CAMPO and are never updated, so reordering or
            ' renaming here does not reach databases already seeded. Only entries appended at the
            ' end are added there.
            Dim aCabecalho() As String = {"NÚMERO DA LINHA;N", "CNPJ CLIENTE;S", "DATA DA GERAÇÃO;A", "HORA DO PEDIDO;H",
                                          "NÚMERO DO PEDIDO;S", "CÓDIGO NO FORNECEDOR;S", "PROMOÇÃO TABELA CONDIÇÃO;S",
                                          "PAGAMENTO FATURAMENTO;S", "VENCIMENTO PAGAMENTO;S", "RETIRADA;S",
                                          "ESTADUAL INTERESTADUAL;S", "IDENTIFICADOR;S", "NUMERO PEDIDO FORNECEDOR;S"}
            ' Eleven input item fields, numbered EP 1 to 11.
            Dim aCorpoEntrada() As String = {"NÚMERO DA LINHA;N", "CÓDIGO DO PRODUTO;S", "CÓDIGO ALTERNATIVO;S",
                                             "VALOR UNITARIO;D", "QUANTIDADE PEDIDA;D", "QUANTIDADE ATENDIDA;D",
                                             "IDENTIFICADOR;S", "PERCENTUAL DESCONTO;D", "STATUS PRODUTO;S", "MOTIVO;S",
                                             "QUANTIDADE NÃO ATENDIDA;D"}
            ' Seven output item fields, numbered SP 1 to 7.
            Dim aCorpoSaida() As String = {"NÚMERO DA LINHA;N", "CÓDIGO DO PRODUTO;S", "CÓDIGO ALTERNATIVO;S",
                                           "QUANTIDADE PEDIDA;D", "DESCRICAO PRODUTO;S", "FABRICANTE;S", "IDENTIFICADOR;S"}
            ' Fourteen input footer fields, ER 1 to 14; the output footer below has twelve, SR 1
            ' to 12.
            Dim aRodapeEntrada() As String = {"NUMERO DA LINHA;N", "VALOR BRUTO;D", "QUANTIDADE ITENS PEDIDO;D",
                                              "QUANTIDADE ITENS RECEBIDO;D", "VALOR DO PEDIDO;D", "VALOR RECEBIDO;D",
                                              "VALOR DESCONTO TOTAL;D", "VALOR RETIDO;D", "CODIGO DO MOTIVO;S",
                                              "DESCRIÇAO DO MOTIVO;S", "NUMERO DO PEDIDO;S", "IDENTIFICADOR;S",
                                              "LIMITE DISPONIVEL;D", "QUANTIDADE ITENS NÃO ATENDIDA;D"}
            Dim aRodapeSaida() As String = {"NÚMERO DA LINHA;N", "QUANTIDADE DE PRODUTO;D", "QUANTIDADE ITENS PEDIDO;D",
                                            "QUANTIDADE ITENS RECEBIDO;D", "VALOR DO PEDIDO;D", "VALOR RECEBIDO;D",
                                            "VALOR DESCONTO TOTAL;D", "VALOR RETIDO;D", "CÓDIGO DO MOTIVO;S",
                                            "DESCRIÇÃO DO MOTIVO;S", "NÚMERO DO PEDIDO;S", "IDENTIFICADOR;S"}

            ' The fixed field is written directly because it has no list, and CamposLayout1
            ' numbers from 1 while this field uses 0.
            sRet = CampoLayout1("F", 0, "CAMPO FIXO", "S")
            ' The header list serves both directions: flags EC and SC each produce 13 blocks with
            ' the same descriptions. With the fixed field, the whole text holds 1 + 26 + 11 + 7 +
            ' 14 + 12 = 71 guarded inserts.
            sRet &= CamposLayout1("EC", aCabecalho) & CamposLayout1("SC", aCabecalho)
            sRet &= CamposLayout1("EP", aCorpoEntrada) & CamposLayout1("SP", aCorpoSaida)
            sRet &= CamposLayout1("ER", aRodapeEntrada) & CamposLayout1("SR", aRodapeSaida)
        Catch ex As Exception
            sRet = String.Empty
        End Try

        Return sRet
    End Function

    ''' <summary>
    ''' One block per field of aCampos ("description;type"), numbered from 1 in list order.
    ''' </summary>
    Private Shared Function CamposLayout1(ByVal sFlagCampo As String, ByVal aCampos() As String) As String
        Dim sRet As String = String.Empty

        ' i runs from 0 and IDE_CAMPO from 1. For "NÚMERO DA LINHA;N" at index 0, the call
        ' receives 1, "NÚMERO DA LINHA" and "N". An entry without ";" makes aCampo(1) throw; this
        ' function has no Catch, so Alimenta_Campos's Catch handles it and empties the whole
        ' result.
        For i As Integer = 0 To aCampos.Length - 1
            Dim aCampo() As String = aCampos(i).Split(";"c)
            sRet &= CampoLayout1(sFlagCampo, i + 1, aCampo(0), aCampo(1))
        Next

        Return sRet
    End Function

    ''' <summary>
    ''' Values go into the SQL between single quotes exactly as given, so a description must not
    ''' contain a single quote itself. GETDATE() stamps DTA_ULT_ALTERACAO with the server's time at
    ''' insert.
    ''' </summary>
    Private Shared Function CampoLayout1(ByVal sFlagCampo As String, ByVal iIdeCampo As Integer, ByVal sDscCampo As String, ByVal sFlagTipo As String) As String
        ' COD_CAMPO is an identity, so a field is told apart by its FLAG_CAMPO and IDE_CAMPO.
        Return " IF NOT EXISTS (SELECT COD_CAMPO FROM TB_CAMPOS WHERE FLAG_CAMPO = '" & sFlagCampo & "' AND IDE_CAMPO = " & iIdeCampo & ") " & vbCrLf &
               " BEGIN " & vbCrLf &
               "     INSERT INTO TB_CAMPOS (DSC_CAMPO, FLAG_CAMPO, FLAG_TIPO, IDE_CAMPO, DTA_ULT_ALTERACAO) " & vbCrLf &
               "     VALUES ('" & sDscCampo & "', '" & sFlagCampo & "', '" & sFlagTipo & "', " & iIdeCampo & ", GETDATE()) " & vbCrLf &
               " END " & vbCrLf
    End Function

    ''' <summary>
    ''' Seeds the store's ABC bands A to J by quantity (Q) and by value (V) with 0%. The curve
    ''' screen only updates these rows, and the program takes the first band at 0% as the last one.
    ''' </summary>
    Public Shared Function Alimenta_Curva() As String
        Dim sRet As String = String.Empty

        Try
            ' Two kinds times ten bands give 20 guarded blocks, from Q with A through V with J.
            For Each sIde As String In {"Q", "V"}
                For Each sFlg As String In {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J"}
                    ' @CODLOJA is a T-SQL variable this text never declares, so the batch that
                    ' runs it must declare and set it first. An empty store code fails the <> ''
                    ' test, and so does NULL because the comparison is unknown, so no bands are
                    ' seeded without a store.
                    sRet &= " IF NOT EXISTS (SELECT IDE_ABC FROM TB_CURVAS WHERE IDE_ABC = '" & sIde & "' AND FLG_ABC = '" & sFlg & "' AND COD_LOJA = @CODLOJA) AND @CODLOJA <> '' " & vbCrLf &
                            " BEGIN " & vbCrLf &
                            "     INSERT INTO TB_CURVAS (IDE_ABC, FLG_ABC, PER_ABC, COD_LOJA, DTA_ULT_ALTERACAO) " & vbCrLf &
                            "     VALUES ('" & sIde & "', '" & sFlg & "', 0, @CODLOJA, GETDATE()) " & vbCrLf &
                            " END " & vbCrLf
                Next
            Next
        Catch ex As Exception
            sRet = String.Empty
        End Try

        Return sRet
    End Function

    ''' <summary>
    ''' The CEST codes of each NCM (TB_CLASSIFICACAO), as the NCM import of 036 fills them: a new
    ''' code takes the highest COD_CEST plus one.
    ''' </summary>
    Private Shared Function Cest() As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' COD_CEST is a plain int rather than an identity, so every insert must supply the
            ' code itself.
            ListScript.Add(New CreateTableDefault("cod_cest", "int not null"))
            ListScript.Add(New CreateTableDefault("dsc_cest", "varchar(10) not null"))
            ' COD_CLASSIFICACAO has TB_CLASSIFICACAO's varchar(2) type but is nullable, so a CEST
            ' row can exist with no classification.
            ListScript.Add(New CreateTableDefault("cod_classificacao", "varchar(2)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' COD_CEST alone is the key, so each code appears once across all classifications,
            ' while DSC_CEST may repeat.
            Return CreateTableDefault.StringCreate("TB_CEST", "COD_CEST", ListScript)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#End Region

End Class
