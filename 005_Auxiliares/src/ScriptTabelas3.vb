' Builds T-SQL text that creates tables, upgrades older copies of some of them, and seeds one
' lookup table. Each table function lists its columns in order as CreateTableDefault entries. It
' passes them to CreateTableDefault.StringCreate along with the table name and a comma-separated
' key column list, or an empty string for no key, and returns the text that call gives back. The
' upgrade functions chain three generators, AltPreencher3, AltAlargar3 and AltChave3, which emit
' blocks guarded by checks on the SQL Server catalog, so the same text can run again on a database
' that was already upgraded. Text from AltPreencher3 passes a @CODLOJA variable to sp_executesql,
' so the batch that runs it must declare one. The functions that build one table's script, one
' table's upgrade or the seed data each catch any exception and return an empty string in its
' place.
Partial Public Class Script

#Region "Tabelas"

    ''' <summary>
    ''' Any failure while building the list or calling StringCreate gives an empty string instead of
    ''' an exception; every table function below repeats this pattern.
    ''' </summary>
    Private Shared Function Modulos() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ListScript.Add(New CreateTableDefault("id_modulo", "int not null"))
            ListScript.Add(New CreateTableDefault("dsc_modulo", "varchar(50)"))

            ' Each column named in the key argument is declared not null above, as in every table
            ' here, because SQL Server will not put a primary key on a nullable column.
            retorno = CreateTableDefault.StringCreate("TB_MODULOS", "ID_MODULO", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Same key name and int type as Modulos but on its own table, so ID_MODULO values from either
    ''' fit an int column that refers to them; the two extra columns are nullable.
    ''' </summary>
    Private Shared Function Modulos_Ixrovel() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' ID_MODULO is referenced by TB_ACESSOS.ID_MODULO and TB_USUARIO_SISTEMA.ID_MODULO_LOGADO (int).
            ListScript.Add(New CreateTableDefault("id_modulo", "int not null"))
            ListScript.Add(New CreateTableDefault("dsc_modulo", "varchar(50)"))
            ListScript.Add(New CreateTableDefault("id_modulo_pai", "int"))
            ListScript.Add(New CreateTableDefault("cod_projeto", "varchar(10)"))

            retorno = CreateTableDefault.StringCreate("TB_MODULOS_IXROVEL", "ID_MODULO", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' The three-character code is the whole key, so each code can appear only once and the
    ''' description is optional.
    ''' </summary>
    Private Shared Function Motivo_Estorno() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' TB_TITULO_FINANCEIRO.COD_MOTIVO_ESTORNO (varchar(3)) references the code.
            ListScript.Add(New CreateTableDefault("cod_motivo_estorno", "varchar(3) not null"))
            ListScript.Add(New CreateTableDefault("dsc_motivo_estorno", "varchar(20)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            retorno = CreateTableDefault.StringCreate("TB_MOTIVO_ESTORNO", "COD_MOTIVO_ESTORNO", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function MovCaixa() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' The cash movements of a sale (the fields of ClassEstrutura.TB_VDA_MOVCAIXA); the
            ' program only clears them by store, sale date or client. No key: AltPrimaryKey drops
            ' the old one and nothing identifies a single row.
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("dta_hra_venda", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_hra_movcaixa", "datetime"))
            ListScript.Add(New CreateTableDefault("nro_movcaixa", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("cod_caixa", "varchar(5)"))
            ListScript.Add(New CreateTableDefault("cod_cliente", "varchar(7)"))
            ListScript.Add(New CreateTableDefault("dsc_movcaixa", "varchar(20)"))
            ListScript.Add(New CreateTableDefault("tipo_movcaixa", "char(1)"))
            ' decimal(12,3) holds up to nine integer digits and three decimals, e.g.
            ' 123456789.999.
            ListScript.Add(New CreateTableDefault("vlr_movcaixa", "decimal(12,3)"))
            ' A decimal(2,0) keeps whole codes only, from -99 to 99.
            ListScript.Add(New CreateTableDefault("cod_meio_pagamento", "decimal(2,0)"))

            retorno = CreateTableDefault.StringCreate("TB_VDA_MOVCAIXA", String.Empty, ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' The key spans three columns, so one movement number can repeat across stores and dates:
    ''' number 10 in one store on two different dates makes two rows.
    ''' </summary>
    Private Shared Function Movimentacao() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' Rows are deleted by store, number and date; the items join on the same three.
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("nro_movimentacao", "varchar(15) not null"))
            ListScript.Add(New CreateTableDefault("dta_movimentacao", "datetime not null"))
            ListScript.Add(New CreateTableDefault("dsc_movimentacao", "varchar(50)"))
            ListScript.Add(New CreateTableDefault("cod_usuario", "varchar(5)"))
            ListScript.Add(New CreateTableDefault("nro_nota", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("dta_hra_nota", "datetime"))
            ListScript.Add(New CreateTableDefault("nro_nfe", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("flg_operacao", "varchar(1)"))
            ' decimal(12,4) allows values up to 99999999.9999.
            ListScript.Add(New CreateTableDefault("vlr_operacao", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("nro_pedido", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("cod_ocorrencia_estoque", "varchar(10)"))
            ' Written as '' when there is no transfer, and joined both with TB_TRANSLOJA and with
            ' TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, so it is text like the latter.
            ListScript.Add(New CreateTableDefault("nro_transloja", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("cod_relacionado", "varchar(7)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            retorno = CreateTableDefault.StringCreate("TB_MOVIMENTACAO", "COD_LOJA, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' The key is text up to 50 characters, not a number, so codes are compared as strings.
    ''' </summary>
    Private Shared Function Municipio() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' Read by the SPED files like TB_CEP, whose columns of the same names it matches.
            ListScript.Add(New CreateTableDefault("cod_municipio", "varchar(50) not null"))
            ListScript.Add(New CreateTableDefault("dsc_municipio", "varchar(100)"))
            ListScript.Add(New CreateTableDefault("uf", "varchar(2)"))

            retorno = CreateTableDefault.StringCreate("TB_MUNICIPIO", "COD_MUNICIPIO", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function NFE() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' The invoice numbers used per store, series and model; NRO_NFE is text that the
            ' numbering converts to INT.
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("nro_serie", "varchar(3) not null"))
            ListScript.Add(New CreateTableDefault("nro_modelo", "varchar(2) not null"))
            ListScript.Add(New CreateTableDefault("nro_nfe", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("sts_nfe", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("cod_usuario_sistema", "varchar(5)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' Because NRO_NFE is in the key, one store, series and model can hold many numbers,
            ' each only once; the same number under another series or model is a separate row.
            retorno = CreateTableDefault.StringCreate("TB_NFE", "COD_LOJA, NRO_SERIE, NRO_MODELO, NRO_NFE", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function NFE_CAD() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' The invoice managers. The screens and the store sync update a row by COD_NFE alone
            ' and rewrite its COD_LOJA, so the code is the whole key.
            ListScript.Add(New CreateTableDefault("cod_nfe", "varchar(1) not null"))
            ' A one-character key allows at most one row per character code, whatever the store
            ' column holds.
            ListScript.Add(New CreateTableDefault("dsc_nfe", "varchar(30)"))
            ListScript.Add(New CreateTableDefault("status_nfe", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("dsc_descricao", "varchar(30)"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            retorno = CreateTableDefault.StringCreate("TB_NFE_CAD", "COD_NFE", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Nota_Geral() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' Only Chave_Estrangeira names this table, through its store key.
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10)"))

            ' As in MovCaixa, String.Empty is passed for the key, so this table's script names no
            ' primary key.
            retorno = CreateTableDefault.StringCreate("TB_NOTA_GERAL", String.Empty, ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function NumeroSeq() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' Same key and NRO_SEQUENCIAL type as AltNumeroSeq rebuilds.
            ListScript.Add(New CreateTableDefault("nro_sequencial", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("cod_tipo_sequencial", "varchar(2) not null"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("cod_terminal", "varchar(2) not null"))
            ' Same varchar(10) as NRO_SEQUENCIAL, so it can hold any value of the main column.
            ListScript.Add(New CreateTableDefault("nro_sequencial_backup", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' The sequence value itself is in the key, so each store, terminal and type can hold
            ' many rows, one per value.
            retorno = CreateTableDefault.StringCreate("TB_NUMERO_SEQ", "NRO_SEQUENCIAL, COD_TIPO_SEQUENCIAL, COD_LOJA, COD_TERMINAL", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Ponto() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' One time card per store, business date and user. The times are the "HH:mm:ss" text
            ' the clock screens write and show.
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("dta_ponto", "datetime not null"))
            ListScript.Add(New CreateTableDefault("cod_usuario_sistema", "varchar(5) not null"))
            ' The pairs are appended interleaved: hra_entrada_1, hra_saida_1, hra_entrada_2, and
            ' so on up to hra_saida_4, eight columns in all. A time such as "23:59:59" is exactly
            ' the eight characters varchar(8) allows.
            For i As Integer = 1 To 4
                ListScript.Add(New CreateTableDefault("hra_entrada_" & i, "varchar(8)"))
                ListScript.Add(New CreateTableDefault("hra_saida_" & i, "varchar(8)"))
            Next
            ' Comes after all eight time columns, so it is the last column of the table.
            ListScript.Add(New CreateTableDefault("dsc_motivo", "varchar(100)"))

            retorno = CreateTableDefault.StringCreate("TB_PONTO", "COD_LOJA, DTA_PONTO, COD_USUARIO_SISTEMA", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Preco() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' Pending price changes, applied and stamped per store, product and validity day.
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("cod_produto", "varchar(14) not null"))
            ListScript.Add(New CreateTableDefault("dta_validade", "datetime not null"))
            ListScript.Add(New CreateTableDefault("dsc_produto", "varchar(50)"))
            ListScript.Add(New CreateTableDefault("qtd_embalagem", "int"))
            ListScript.Add(New CreateTableDefault("vlr_compra", "decimal(12,4)"))
            ' decimal(8,4) allows margins up to 9999.9999, while the two values use decimal(12,4),
            ' up to 99999999.9999.
            ListScript.Add(New CreateTableDefault("per_margem", "decimal(8,4)"))
            ListScript.Add(New CreateTableDefault("vlr_venda", "decimal(12,4)"))
            ListScript.Add(New CreateTableDefault("flg_preco", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("flg_valor", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("cod_usuario", "varchar(5)"))
            ListScript.Add(New CreateTableDefault("dta_atualizacao", "datetime"))

            ' With DTA_VALIDADE in the key, one product in one store can carry several scheduled
            ' prices, one per validity datetime.
            retorno = CreateTableDefault.StringCreate("TB_PRECO", "COD_LOJA, COD_PRODUTO, DTA_VALIDADE", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' One row per store and cod_fabricante; this table declares no price column of its own.
    ''' </summary>
    Private Shared Function Preco_Fornecedor() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
            ListScript.Add(New CreateTableDefault("cod_fabricante", "varchar(7) not null"))
            ListScript.Add(New CreateTableDefault("cod_usuario", "varchar(5)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            retorno = CreateTableDefault.StringCreate("TB_PRECO_FORNECEDOR", "COD_LOJA, COD_FABRICANTE", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Premio() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' TB_PREMIO_LOJA references this pair; the type code is TB_TIPO_PREMIO's varchar(3).
            ListScript.Add(New CreateTableDefault("cod_premio", "varchar(3) not null"))
            ListScript.Add(New CreateTableDefault("cod_tipo_premio", "varchar(3) not null"))

            ' Both columns make up the key and there is no other column, so the table is just the
            ' set of valid pairs.
            retorno = CreateTableDefault.StringCreate("TB_PREMIO", "COD_PREMIO, COD_TIPO_PREMIO", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Premio_Loja() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ListScript.Add(New CreateTableDefault("cod_premio", "varchar(3) not null"))
            ListScript.Add(New CreateTableDefault("cod_tipo_premio", "varchar(3) not null"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))

            ' Extends Premio's pair with the store, so each pair can be assigned to many stores,
            ' each store only once.
            retorno = CreateTableDefault.StringCreate("TB_PREMIO_LOJA", "COD_PREMIO, COD_TIPO_PREMIO, COD_LOJA", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Titulo_Venda() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' Ties a client's title to each sale it covers; NRO_TITULO is the varchar(15) that
            ' AltTituloVenda converts it to, and the key is rebuilt here after that drop.
            ListScript.Add(New CreateTableDefault("nro_titulo", "varchar(15) not null"))
            ListScript.Add(New CreateTableDefault("dta_geracao_titulo", "datetime not null"))
            ListScript.Add(New CreateTableDefault("cod_cliente", "varchar(7) not null"))
            ' cod_consumidor is the only nullable column and the only one left out of the key.
            ListScript.Add(New CreateTableDefault("cod_consumidor", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("nro_venda", "varchar(7) not null"))
            ListScript.Add(New CreateTableDefault("dta_hra_venda", "datetime not null"))
            ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))

            retorno = CreateTableDefault.StringCreate("TB_TITULO_VENDA", "NRO_TITULO, DTA_GERACAO_TITULO, COD_CLIENTE, NRO_VENDA, DTA_HRA_VENDA, COD_LOJA", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Transloja() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' A transfer is inserted without its number and found again by it afterwards.
            ListScript.Add(New CreateTableDefault("nro_transloja", "int identity(1,1) not null"))
            ListScript.Add(New CreateTableDefault("cod_loja_origem", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("cod_loja_destino", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("cod_entregado", "varchar(5)"))
            ListScript.Add(New CreateTableDefault("dsc_observacao", "varchar(100)"))
            ListScript.Add(New CreateTableDefault("flag_transloja", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("dta_pedido", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_atendido", "datetime"))
            ListScript.Add(New CreateTableDefault("dta_recebido", "datetime"))
            ListScript.Add(New CreateTableDefault("cod_usuario_pedido", "varchar(5)"))
            ListScript.Add(New CreateTableDefault("cod_usuario_atendido", "varchar(5)"))
            ListScript.Add(New CreateTableDefault("cod_usuario_recebido", "varchar(5)"))
            ListScript.Add(New CreateTableDefault("ide_nota", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("ide_nota_entrada", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("nro_nfe", "varchar(10)"))

            retorno = CreateTableDefault.StringCreate("TB_TRANSLOJA", "NRO_TRANSLOJA", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Tributacao() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' char(1) like AltTributacao and the referencing COD_TRIBUTACAO columns.
            ListScript.Add(New CreateTableDefault("cod_tributacao", "char(1) not null"))
            ListScript.Add(New CreateTableDefault("dsc_tributacao", "varchar(20)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            retorno = CreateTableDefault.StringCreate("TB_TRIBUTACAO", "COD_TRIBUTACAO", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function UF() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ListScript.Add(New CreateTableDefault("uf", "varchar(2) not null"))
            ListScript.Add(New CreateTableDefault("dsc_uf", "varchar(50)"))
            ListScript.Add(New CreateTableDefault("cod_uf", "varchar(2)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' The two-letter uf is the key; cod_uf is a separate nullable varchar(2) and is not
            ' unique by this script.
            retorno = CreateTableDefault.StringCreate("TB_UF", "UF", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Unidade() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' nvarchar(2) like TB_PRODUTO_BASICO.COD_UNIDADE, which references it.
            ListScript.Add(New CreateTableDefault("cod_unidade", "nvarchar(2) not null"))
            ListScript.Add(New CreateTableDefault("dsc_unidade", "varchar(20)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            retorno = CreateTableDefault.StringCreate("TB_UNIDADE", "COD_UNIDADE", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Unidade_Medida() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ' A plain int key, the shape AltUnidadeMedida converts older tables to.
            ListScript.Add(New CreateTableDefault("cod_unidade_medida", "int not null"))
            ListScript.Add(New CreateTableDefault("dsc_unidade_medida", "varchar(30)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' A single int key with no identity, so the caller supplies every code.
            retorno = CreateTableDefault.StringCreate("TB_UNIDADE_MEDIDA", "COD_UNIDADE_MEDIDA", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Usuario_Sistema() As String
        Dim retorno As String
        Try
            Dim ListScript As New List(Of CreateTableDefault)

            ListScript.Add(New CreateTableDefault("cod_usuario_sistema", "varchar(5) not null"))
            ' Two columns are required: the code, which is the key, and the description, which is
            ' not part of the key.
            ListScript.Add(New CreateTableDefault("dsc_usuario_sistema", "varchar(50) not null"))
            ListScript.Add(New CreateTableDefault("cd_senha", "varchar(20)"))
            ListScript.Add(New CreateTableDefault("cd_mat", "varchar(20)"))
            ListScript.Add(New CreateTableDefault("hr_stamp", "varchar(20)"))
            ListScript.Add(New CreateTableDefault("id_logon", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("id_termcx", "varchar(3)"))
            ListScript.Add(New CreateTableDefault("dt_termcx", "datetime"))
            ' decimal(5,2) allows up to 999.99; lim_desc_digitado below uses the same type.
            ListScript.Add(New CreateTableDefault("pc_cms", "decimal(5,2)"))
            ListScript.Add(New CreateTableDefault("st_reg", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("cod_grupo_comissao", "varchar(2)"))
            ListScript.Add(New CreateTableDefault("email", "varchar(100)"))
            ' No default here: Chave_Estrangeira adds TB_USUARIO_SISTEMA_COD_FABRICANTE_DF.
            ListScript.Add(New CreateTableDefault("cod_fabricante", "varchar(7)"))
            ListScript.Add(New CreateTableDefault("cod_cliente", "varchar(7)"))
            ListScript.Add(New CreateTableDefault("master", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("id_modulo_logado", "int"))
            ListScript.Add(New CreateTableDefault("cod_loja_logado", "varchar(10)"))
            ListScript.Add(New CreateTableDefault("flag_desconto_prazo", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("id_altera_valores", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("flg_entregador", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("flg_controlados_sem_receita", "varchar(1)"))
            ListScript.Add(New CreateTableDefault("nro_cgcpf", "varchar(15)"))
            ListScript.Add(New CreateTableDefault("lim_desc_digitado", "decimal(5,2)"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))
            ' The SNGPC login of a pharmacist and the stores (";"-separated) the pharmacist answers for.
            ListScript.Add(New CreateTableDefault("pwd_sngpc", "varchar(50)"))
            ListScript.Add(New CreateTableDefault("dsc_lojas", "varchar(100)"))

            retorno = CreateTableDefault.StringCreate("TB_USUARIO_SISTEMA", "COD_USUARIO_SISTEMA", ListScript)
        Catch ex As Exception
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    Private Shared Function Usuarios() As String
        ' No part reads or writes a users table other than TB_USUARIO_SISTEMA, which
        ' Usuario_Sistema builds, so there is nothing to build here.
        Return String.Empty
    End Function

#End Region

#Region "Alteracao"

    ''' <summary>
    ''' Returns a parenthesized subquery, not an id, so callers can paste it after OBJECT_ID =. For
    ''' 'TB_KIT' it yields (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_KIT'); for a missing
    ''' table it yields NULL, which matches no column's OBJECT_ID.
    ''' </summary>
    Private Shared Function Tabela3(ByVal sTabela As String) As String
        Return "(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = '" & sTabela & "')"
    End Function

    ''' <summary>
    ''' Makes a column of an older copy present and filled: a missing one is added, NULLs take
    ''' sValor (SQL text that may use @CODLOJA, the store Alteracao receives), and with bNotNull
    ''' it becomes NOT NULL, after dropping the foreign keys on it that Chave_Estrangeira adds
    ''' again. The UPDATE runs through sp_executesql because the column may only exist from the
    ''' ALTER on.
    ''' </summary>
    Private Shared Function AltPreencher3(ByVal sTabela As String, ByVal sColuna As String, ByVal sTipo As String, ByVal sValor As String,
                                          ByVal bNotNull As Boolean, ByVal ParamArray aChavesEstrangeiras() As String) As String
        ' In the update below, quotes in sValor are doubled because the value lands inside an
        ' N'...' literal: "''" becomes "''''", which sp_executesql reads back as the empty string
        ' ''. Inside that literal, @CODLOJA is the VARCHAR(10) parameter, bound to the outer
        ' batch's @CODLOJA.
        Dim sRet As String

        ' The outer IF skips everything when the table does not exist yet. The column is added as
        ' NULL because adding a NOT NULL column without a default fails on a table that has rows;
        ' it is filled and tightened afterwards.
        sRet = " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = '" & sTabela & "') " & vbCrLf &
               " BEGIN " & vbCrLf &
               "     IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = '" & sColuna & "' AND OBJECT_ID = " & Tabela3(sTabela) & ") " & vbCrLf &
               "         ALTER TABLE " & sTabela & " ADD " & sColuna & " " & sTipo & " NULL " & vbCrLf &
               "     IF EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = '" & sColuna & "' AND IS_NULLABLE = 1 AND OBJECT_ID = " & Tabela3(sTabela) & ") " & vbCrLf &
               "     BEGIN " & vbCrLf &
               "         EXEC sp_executesql N'UPDATE " & sTabela & " SET " & sColuna & " = " & sValor.Replace("'", "''") & " WHERE " & sColuna & " IS NULL', N'@CODLOJA VARCHAR(10)', @CODLOJA " & vbCrLf

        ' Once the column is NOT NULL, the IS_NULLABLE = 1 test fails, so reruns skip the update
        ' and the drops. With bNotNull False the column stays nullable, and every run fills any
        ' new NULLs again.
        If bNotNull Then
            ' Each foreign key is dropped only if an object of that name exists, so a name already
            ' gone or given twice is harmless. They go before the ALTER COLUMN because SQL Server
            ' refuses to alter a column that a foreign key uses. An empty ParamArray skips the
            ' loop.
            For Each sChave As String In aChavesEstrangeiras
                sRet &= "         IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = '" & sChave & "') " & vbCrLf &
                        "             ALTER TABLE " & sTabela & " DROP CONSTRAINT " & sChave & vbCrLf
            Next
            ' sTipo is restated so the type stays the same while only nullability changes; it must
            ' match the type the column was added or created with.
            sRet &= "         ALTER TABLE " & sTabela & " ALTER COLUMN " & sColuna & " " & sTipo & " NOT NULL " & vbCrLf
        End If

        ' Closes the IS_NULLABLE block and then the table block; without bNotNull the inner block
        ' holds only the update.
        sRet &= "     END " & vbCrLf &
                " END " & vbCrLf

        Return sRet
    End Function

    ''' <summary>
    ''' Widens a text column that an older copy holds shorter than the table's script declares.
    ''' The column keeps its nullability.
    ''' </summary>
    Private Shared Function AltAlargar3(ByVal sTabela As String, ByVal sColuna As String, ByVal iTamanho As Integer) As String
        ' Both checks read the same catalog row. MAX_LENGTH is in bytes, which equals characters
        ' for varchar: a varchar(1) NRO_CRM has MAX_LENGTH 1, so 1 < 20 widens it. A missing
        ' column or table gives NULL, the comparison is not true, and nothing runs.
        Dim sColunaCatalogo As String = "SYS.COLUMNS WHERE NAME = '" & sColuna & "' AND OBJECT_ID = " & Tabela3(sTabela)

        ' Nullability is read and stated again because an ALTER COLUMN that names none does not
        ' keep the old setting; the new type is always VARCHAR, whatever text type the column had.
        Return " IF (SELECT MAX_LENGTH FROM " & sColunaCatalogo & ") < " & iTamanho & vbCrLf &
               " BEGIN " & vbCrLf &
               "     IF (SELECT IS_NULLABLE FROM " & sColunaCatalogo & ") = 0 " & vbCrLf &
               "         ALTER TABLE " & sTabela & " ALTER COLUMN " & sColuna & " VARCHAR(" & iTamanho & ") NOT NULL " & vbCrLf &
               "     ELSE " & vbCrLf &
               "         ALTER TABLE " & sTabela & " ALTER COLUMN " & sColuna & " VARCHAR(" & iTamanho & ") NULL " & vbCrLf &
               " END " & vbCrLf
    End Function

    ''' <summary>
    ''' Drops the table's key when it is not on exactly the columns of the current key, so that
    ''' the table's block in ScriptGeral adds the current one. A foreign key of sTabelaFk that
    ''' references it goes first; Chave_Estrangeira adds it again.
    ''' </summary>
    Private Shared Function AltChave3(ByVal sTabela As String, ByVal sColunas As String,
                                      Optional ByVal sTabelaFk As String = "", Optional ByVal sChaveFk As String = "") As String
        ' Each name is trimmed and quoted for the IN list: "COD_LOJA, NRO_MOVIMENTACAO,
        ' DTA_MOVIMENTACAO" becomes 'COD_LOJA', 'NRO_MOVIMENTACAO', 'DTA_MOVIMENTACAO', three
        ' entries.
        Dim aColunas() As String = sColunas.Split(","c).Select(Function(c) "'" & c.Trim & "'").ToArray
        ' Counts the columns of the constraint named <table>_PK; a key is recognized only by that
        ' name, so a key with any other name is never dropped here.
        Dim sUso As String = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE WHERE CONSTRAINT_NAME = '" & sTabela & "_PK'"
        Dim sRet As String

        ' The key is dropped when its column count differs or fewer than all listed columns are in
        ' it. For TB_INVENTARIO with an old key on NRO_INVENTARIO alone, count 1 is not 2, so it
        ' is dropped. On NRO_INVENTARIO and COD_LOJA in either order it is kept, since order is
        ' not compared. With no TB_INVENTARIO_PK, nothing runs.
        sRet = " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = '" & sTabela & "_PK') AND " & vbCrLf &
               "    ((" & sUso & ") <> " & aColunas.Length & " OR " & vbCrLf &
               "     (" & sUso & " AND COLUMN_NAME IN (" & String.Join(", ", aColunas) & ")) < " & aColunas.Length & ") " & vbCrLf &
               " BEGIN " & vbCrLf

        ' The referencing foreign key goes first because SQL Server will not drop a primary key
        ' that a foreign key still references. sTabelaFk is used only when sChaveFk is given.
        If sChaveFk <> String.Empty Then
            sRet &= "     IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = '" & sChaveFk & "') " & vbCrLf &
                    "         ALTER TABLE " & sTabelaFk & " DROP CONSTRAINT " & sChaveFk & vbCrLf
        End If

        sRet &= "     ALTER TABLE " & sTabela & " DROP CONSTRAINT " & sTabela & "_PK " & vbCrLf &
                " END " & vbCrLf

        Return sRet
    End Function

    Private Shared Function AltMovimentacao() As String
        Dim sRet As String

        Try
            ' Older movements have no store of their own: they belong to the store being upgraded.
            sRet = AltPreencher3("TB_MOVIMENTACAO", "COD_LOJA", "VARCHAR(10)", "@CODLOJA", True, "TB_MOVIMENTACAO_TB_EMPRESAS_FK")
            ' AltChave3 runs after the fill, so when the old key is dropped every column of the
            ' new key already holds a value and is NOT NULL.
            sRet &= AltChave3("TB_MOVIMENTACAO", "COD_LOJA, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO")
        Catch ex As Exception
            sRet = String.Empty
        End Try

        Return sRet
    End Function

    Private Shared Function AltItensMovimentacao() As String
        Dim sRet As String

        Try
            sRet = AltPreencher3("TB_ITENS_MOVIMENTACAO", "COD_LOJA", "VARCHAR(10)", "@CODLOJA", True, "TB_ITENS_MOVIMENTACAO_TB_EMPRESAS_FK")
            ' Older items get IDE_SEQFIS 0 before the column joins the key; "0" needs no quoting,
            ' since it is numeric SQL text.
            sRet &= AltPreencher3("TB_ITENS_MOVIMENTACAO", "IDE_SEQFIS", "INT", "0", True)
            ' Itens_Movimentacao adds NRO_CRM to older copies as varchar(1), though it creates it
            ' as varchar(20) and CRM numbers are written to it.
            sRet &= AltAlargar3("TB_ITENS_MOVIMENTACAO", "NRO_CRM", 20)
            ' Comes after both fills and the widening, and drops TB_ITENS_CONTROLADO's foreign key
            ' to this table only when the key actually has to go.
            sRet &= AltChave3("TB_ITENS_MOVIMENTACAO", "COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS",
                              "TB_ITENS_CONTROLADO", "TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK")
        Catch ex As Exception
            sRet = String.Empty
        End Try

        Return sRet
    End Function

    Private Shared Function AltInventario() As String
        Dim sRet As String

        Try
            ' Inventario gives an older count without NRO_INVENTARIO the number ''; its products
            ' are tied to that count the same way.
            sRet = AltPreencher3("TB_INVENTARIO", "COD_LOJA", "VARCHAR(10)", "@CODLOJA", True, "TB_INVENTARIO_TB_EMPRESAS_FK")
            ' Here "''" arrives as SQL text for an empty string, so older counts get '' as their
            ' number.
            sRet &= AltPreencher3("TB_INVENTARIO", "NRO_INVENTARIO", "VARCHAR(10)", "''", True)
            sRet &= AltPreencher3("TB_INVENTARIO_PRODUTO", "COD_LOJA", "VARCHAR(10)", "@CODLOJA", True, "TB_INVENTARIO_PRODUTO_TB_INVENTARIO_FK")
            sRet &= AltPreencher3("TB_INVENTARIO_PRODUTO", "NRO_INVENTARIO", "VARCHAR(10)", "''", True, "TB_INVENTARIO_PRODUTO_TB_INVENTARIO_FK")
            ' The same product foreign key is named in three calls. Each drop is guarded by IF
            ' EXISTS, so whichever runs first removes it and the others skip. The parent key is
            ' checked before the child's.
            sRet &= AltChave3("TB_INVENTARIO", "NRO_INVENTARIO, COD_LOJA", "TB_INVENTARIO_PRODUTO", "TB_INVENTARIO_PRODUTO_TB_INVENTARIO_FK")
            sRet &= AltChave3("TB_INVENTARIO_PRODUTO", "NRO_INVENTARIO, COD_LOJA, COD_PRODUTO")
        Catch ex As Exception
            sRet = String.Empty
        End Try

        Return sRet
    End Function

    Private Shared Function AltInterEstadual() As String
        Dim sRet As String

        Try
            ' COD_LOJA stays nullable, but the screens read and change the rates by store, so
            ' older rates without one go to the store being upgraded.
            sRet = AltPreencher3("TB_INTER_ESTADUAL", "COD_LOJA", "VARCHAR(10)", "@CODLOJA", False)
            ' The key is IDE_INTER_ESTADUAL alone; COD_LOJA is not in it, so it can stay nullable
            ' without blocking the key.
            sRet &= AltChave3("TB_INTER_ESTADUAL", "IDE_INTER_ESTADUAL")
        Catch ex As Exception
            sRet = String.Empty
        End Try

        Return sRet
    End Function

    Private Shared Function AltItensReceita() As String
        Dim sRet As String

        Try
            ' No foreign key names are passed here, unlike the movement and inventory tables.
            sRet = AltPreencher3("TB_ITENS_RECEITA", "COD_LOJA", "VARCHAR(10)", "@CODLOJA", True)
            sRet &= AltPreencher3("TB_ITENS_RECEITA", "IDE_SEQFIS", "INT", "0", True)
            ' Itens_Receita adds these to older copies as varchar(20) and varchar(30), though it
            ' creates both as varchar(100).
            sRet &= AltAlargar3("TB_ITENS_RECEITA", "DSC_COMPRADOR", 100)
            sRet &= AltAlargar3("TB_ITENS_RECEITA", "DSC_PACIENTE", 100)
            ' The key uses both filled columns plus four existing ones; a table whose key already
            ' has these six columns is left as it is.
            sRet &= AltChave3("TB_ITENS_RECEITA", "COD_LOJA, COD_PRODUTO, NRO_ORCAMENTO, DTA_ORCAMENTO, IDE_SEQFIS, DTA_RECEITA")
        Catch ex As Exception
            sRet = String.Empty
        End Try

        Return sRet
    End Function

    Private Shared Function AltKit() As String
        Dim sRet As String

        Try
            ' Kits are now kept per store (varchar(4) in Kit); older ones go to this store.
            sRet = AltPreencher3("TB_KIT", "COD_LOJA", "VARCHAR(4)", "@CODLOJA", True)
            ' COD_LOJA joins the key after the fill, so each kit and product pair can repeat once
            ' per store.
            sRet &= AltChave3("TB_KIT", "COD_KIT, COD_PRODUTO, COD_LOJA")
        Catch ex As Exception
            sRet = String.Empty
        End Try

        Return sRet
    End Function

#End Region

#Region "Carga"

    ''' <summary>
    ''' Seeds the document origins the screens select by code: the prescribers' councils that
    ''' the prescription screen filters on (CRM, CRMV, CRO, RMS) and SSP, the issuer it selects
    ''' by default. Each code is inserted only while missing.
    ''' </summary>
    Public Shared Function Alimenta_Origem_Documento() As String
        Dim sRet As String = String.Empty

        Try
            ' Codes and descriptions are pasted straight into SQL literals, so none of them may
            ' contain a single quote.
            Dim aOrigens(,) As String = {{"CRM", "CONSELHO REGIONAL DE MEDICINA"},
                                         {"CRMV", "CONS. REG. DE MED. VETERINARIA"},
                                         {"CRO", "CONS. REGIONAL DE ODONTOLOGIA"},
                                         {"RMS", "REGISTRO MINISTERIO DA SAUDE"},
                                         {"SSP", "SECRET. DE SEGURANCA PUBLICA"}}

            ' GetUpperBound(0) is the last row index, 4 for five rows, so the loop emits five
            ' blocks. Each inserts a code with GETDATE() as its change date only when the code is
            ' absent, so rerunning inserts nothing for codes already present.
            For i As Integer = 0 To aOrigens.GetUpperBound(0)
                sRet &= " IF NOT EXISTS (SELECT COD_ORIGEM_DOCUMENTO FROM TB_ORIGEM_DOCUMENTO WHERE COD_ORIGEM_DOCUMENTO = '" & aOrigens(i, 0) & "') " & vbCrLf &
                        " BEGIN " & vbCrLf &
                        "     INSERT INTO TB_ORIGEM_DOCUMENTO (COD_ORIGEM_DOCUMENTO, DSC_ORIGEM_DOCUMENTO, DTA_ULT_ALTERACAO) " & vbCrLf &
                        "     VALUES ('" & aOrigens(i, 0) & "', '" & aOrigens(i, 1) & "', GETDATE()) " & vbCrLf &
                        " END " & vbCrLf
            Next
        Catch ex As Exception
            ' A failure partway through the loop discards the blocks already built, so the result
            ' is either all five blocks or an empty string.
            sRet = String.Empty
        End Try

        Return sRet
    End Function

#End Region

End Class
