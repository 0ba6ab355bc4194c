' Builds one long T-SQL script for SQL Server that creates or upgrades the database structure, by
' reading the catalog views SYS.TABLES, SYS.COLUMNS and SYS.OBJECTS. ScriptGeral calls many
' private shared builders in a fixed order and concatenates their returned fragments, so the order
' of calls is the order of statements in the final text. The builders shown here follow one of two
' patterns. Some write the SQL by hand: create the table if it is missing, otherwise add each
' missing column, then add a named primary key if none exists. Others describe columns as
' CreateTableDefault items and let CreateTableDefault.StringCreate produce the text.
Partial Public Class Script
    ''' <summary>
    ''' Comandos SQL para criar a estrutura do banco de dados
    ''' </summary>
    ''' <returns>retorna a string que deve ser executada.</returns>
    Public Shared Function ScriptGeral(ByVal bInicio As Boolean) As String
        ' Accumulates every fragment; it is only returned as a whole, so callers never see a
        ' half-built script unless a builder itself returns partial text.
        Dim retorno As String
        ' A single Try covers all the calls, so an exception escaping any builder discards
        ' everything gathered so far (see the Catch below).
        Try
            ' Starts empty so the first += has a String to append to; a declared but unassigned
            ' String is Nothing.
            retorno = String.Empty

            ' Fragments are joined with no separator of their own, so each builder must end its
            ' text with a line break, as the builders shown here do with vbCrLf, or two statements
            ' would run together on one line.
            retorno += Cliente()
            retorno += Tipo_Obs()
            retorno += Cli_Obs()
            retorno += UF()
            retorno += Titulo_Venda()
            retorno += Tipo_Endereco()
            retorno += Tipo_Documento()
            retorno += Tipo_Desconto()
            retorno += Tipo_Contato()
            retorno += Tipo_Cliente()
            ' Criar_Condicao_Cliente and Criar_Risco_Cliente, shown below, go through
            ' CreateTableDefault rather than hand-written SQL. Their position here only decides
            ' where their text lands in the script.
            retorno += Criar_Condicao_Cliente()
            retorno += Criar_Risco_Cliente()

            ' From here the list continues with the remaining table builders. Moving a call
            ' changes only where its text appears, which matters when a later statement needs an
            ' object that an earlier fragment creates.
            retorno += Setor()
            retorno += Promocao()
            retorno += Linha_Produto()
            retorno += Linha_Prod_Bloq()
            retorno += Grupo()
            retorno += Estado_Titulo()
            retorno += Enderecos()
            retorno += Contato()
            retorno += Consumidor_Sec()
            retorno += Consumidor_Princ()
            retorno += Meios_Pagto()
            retorno += Acompanhamento()
            retorno += Quitacao()
            retorno += Acomp_Produto()
            retorno += Apresentacao()
            retorno += Atributo1()
            retorno += Atributo2()
            retorno += Cfop()
            retorno += Cofins()
            retorno += Pis()
            retorno += Classificacao()
            retorno += Cest()
            retorno += Codigo_Alternativo()
            retorno += DEV()
            retorno += Dev_Prod()
            retorno += Detalhe_Fabricante()
            retorno += Empresas()
            retorno += Endereco_Produto()
            retorno += Fabricante()
            retorno += Grupo_Empresa()
            retorno += Grupo_Produto()
            retorno += Inter_Estadual()
            retorno += Kit()
            retorno += Linha_Padrao()
            retorno += Linha_Produto()
            retorno += Lote()
            retorno += Movimentacao()
            retorno += MVA()
            retorno += Nota()
            retorno += Nota_Geral()
            retorno += Ocorrencia()
            retorno += Ocorrencia_Estoque()
            retorno += Padrao_selecao()
            retorno += Pedido()
            retorno += Origem()
            retorno += Pedido_Produto()
            retorno += Pedido_Vencimento()
            retorno += Produto_Basico()
            retorno += Produto_Detalhe()
            retorno += Produto_Estoque()
            retorno += Produto_Fornecedor()
            retorno += Produto_Relaciona()
            retorno += Promocao()
            retorno += Promo_Loja()
            retorno += Promo_Produto()
            retorno += Promo_Linha()
            retorno += Situacao()
            ' Subgrupo_Financeiro, shown below, emits a DROP TABLE, not a CREATE. So at run time
            ' any existing TB_SUBGRUPO_FINANCEIRO is removed at this point in the script.
            retorno += Subgrupo_Financeiro()
            retorno += Grupo_Financeiro()
            retorno += Tipo_Fabricante()
            retorno += Tipo_Ocorrencia()
            retorno += Tipo_Produto()
            retorno += Transloja()
            retorno += Tributacao()
            retorno += UF()
            retorno += Unidade()
            retorno += Unidade_Medida()

            ' &= and += give the same result here because both operands are String; in VB, +
            ' between two Strings concatenates.
            retorno &= Campos()

            retorno &= ArquivoEmail()

            retorno &= ArquivoFtp()

            retorno += ArquivoLayout()

            retorno += Acessos()
            retorno += Cartoes()
            retorno += Metas()
            retorno += Modulos()
            retorno += Modulos_Ixrovel()
            retorno += Tipo_Movcaixa()
            retorno += MovCaixa()
            retorno += Grupo_Comissao()
            retorno += Grupo_Comissao_Linha()
            retorno += Usuario_Sistema()

            retorno += Conciliacao_Cartao()
            retorno += Empresa_Cartao()
            retorno += Layout_Conciliacao()
            retorno += Tipo_Conciliacao()
            retorno += Encomendas()
            retorno += Tipo_Operacao()
            retorno += Operacao_Fiscal()
            retorno += PBM()
            retorno += Gaveta()
            retorno += Consulta_Cheque()
            retorno += NFE_CAD()
            ' TEF, shown below, is self-contained. It creates or patches TB_TEF and its key in one
            ' fragment, with no dependence on earlier fragments.
            retorno += TEF()
            retorno += Tipo_Servico()
            retorno += Milhagem_Premio()
            retorno += Arquivo_Magmetico()
            retorno += Motivo_Estorno()
            retorno += Centro_Custo()
            retorno += Plano_Conta()
            retorno += Tipo_Livro()
            retorno += Via_Aplicacao()
            retorno += Tipo_Sangria()
            retorno += Impressora_Fiscal()
            retorno += Impressora_Cheque()
            retorno += Tipo_Premio()
            retorno += Premio()
            retorno += Premio_Loja()
            retorno += Inventario()
            retorno += Banco()
            retorno += Dados_Banco()


            ' Appended after the long block of table builders above it; as everywhere in this
            ' method, only the emitted order is fixed by this position.
            retorno += Itens_Movimentacao()

            ' From here come more table builders, again concatenated in exactly the order listed.
            retorno += Vendas()
            retorno += Dados_Vendas()
            retorno += Titulo_Financeiro()
            retorno += Info_Estoque()
            retorno += Pagamentos()
            retorno += Deletado()
            retorno += Curvas()
            retorno += Crediario()
            retorno += Crediario_Auxiliar()
            retorno += CEP()
            retorno += Brinde()
            retorno += Brinde_Premio()
            retorno += Comissao()
            retorno += Linha_Bloqueada()
            retorno += Ramo()
            retorno += Etiqueta()
            retorno += Etiqueta_Campos()
            retorno += Receituario()
            retorno += Origem_Documento()
            retorno += Municipio()
            retorno += Caixa()
            retorno += Campanha()
            retorno += Campanha_Atributo()
            retorno += Down()
            retorno += Imposto()
            retorno += Tipo_Deletado()
            retorno += Reducao()
            retorno += Preco_Fornecedor()
            retorno += Plano_Pagamento()
            retorno += Fornecedor_Desconto()
            retorno += Usuarios()
            retorno += Tipo_Plano_Contas()
            retorno += Controle()
            retorno += Itens_Controlado()
            retorno += Itens_Comissão()

            ' The four Orcamento builders are grouped together and placed before the
            ' Itens_Orcamento builders below, so their text precedes the item fragments in the
            ' script.
            retorno += Orcamento()
            retorno += Orcamento_Remoto()
            retorno += Orcamento_Pbm()
            retorno += Orcamento_Pbm_Remoto()

            retorno += Itens_Orcamento()
            retorno += Itens_Orcamento_Remoto()
            retorno += Itens_Receita()

            retorno += Ecf()
            retorno += Dados_Ecf()
            retorno += Tipo_Configuracao()
            retorno += Configuracao()
            retorno += Balanca()
            ' Terminal, shown below, has no Try of its own. An exception while it builds its
            ' string would jump straight to this method's Catch and empty the whole script.
            retorno += Terminal()
            retorno += Dados_Caixa()
            retorno += Regime()
            retorno += Digitado()
            retorno += NFE()

            retorno += Cartao_Orcamento()

            retorno += IXROVEL()
            retorno += CFEC()

            retorno += NumeroSeq()

            retorno += Entregas()
            retorno += Entregas_Remota()
            retorno += Dados_Sangria()
            retorno += Preco()
            retorno += IcmsRelacionado()
            retorno += ICMS()
            retorno += ProdutoFiscalRemoto()
            retorno += Dados_Operacao()

            retorno += Tipo_Terminal()
            retorno += Tipo_Sequencial()

            retorno += Ponto()

            retorno += Criar_ECOMC()
            retorno += Criar_ECOMD()
            retorno += CRIAR_KUIPERECOMMERCE()

            ' Criar_CONTROLAR_EXECUCAO, shown below, also has no Try. Its failures therefore blank
            ' the entire result, not just its own fragment.
            retorno += Criar_CONTROLAR_EXECUCAO()

            retorno += eCommerce_Config()

            retorno += PAF()
            retorno += Tipo_Cupom()
            retorno += Cupom()

            retorno += Tipo_Fidelidade()
            retorno += FCP_UF()


            ' &= and += are interchangeable for these String operands.
            retorno &= Pagto_Orcamento()
            retorno &= Pagto_Orcamento_Remoto()

            retorno += Produto_Auxiliar()
            retorno += Tipo_Frete()

            retorno += Crediario_Orcamento()
            retorno += Plano_Contabeis()


            retorno += Orcamento_Auxiliar()
            retorno += Itens_Auxiliar()

            ' Chave_Estrangeira is appended after every table-building call. Any statement it
            ' emits therefore runs only after all the table fragments above have executed.
            retorno &= Chave_Estrangeira()

            ' The Alimenta_ builders come last, after both the structure fragments and
            ' Chave_Estrangeira, so their statements run against tables that the script has
            ' already created or patched.
            retorno += Alimenta_Usuario()
            retorno += Alimenta_Uf()
            retorno += Alimenta_Regime()
            retorno += Alimenta_Ramo()
            retorno += Alimenta_Tipo_Configuracao()
            retorno += Alimenta_Grupo_Produto()
            retorno += Alimenta_Tipo_Deletado()
            retorno += Alimenta_Tipo_Ocorrencia()

        Catch ex As Exception
            ' Any exception collapses the result to an empty string rather than the text built so
            ' far. A caller cannot tell this apart from a script that is empty for another reason.
            retorno = String.Empty
        End Try
        ' Returns either the full concatenated script or String.Empty.
        Return retorno
    End Function

    ''' <summary>
    ''' Returns a fragment that drops TB_SUBGRUPO_FINANCEIRO when it exists. It creates nothing, so
    ''' after the script runs that table is absent.
    ''' </summary>
    Private Shared Function Subgrupo_Financeiro() As String
        Dim retorno As String
        Try
            ' The IF EXISTS guard on SYS.TABLES lets the fragment run on databases that never had
            ' the table, and lets it run again with no error.
            retorno = "IF  EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_SUBGRUPO_FINANCEIRO')  " & vbCrLf & _
                            "BEGIN " & vbCrLf & _
                            "DROP TABLE TB_SUBGRUPO_FINANCEIRO " & vbCrLf & _
                            "END " & vbCrLf
        Catch ex As Exception
            ' A failure only empties this fragment; ScriptGeral keeps appending the others.
            retorno = String.Empty
        End Try
        Return retorno
    End Function
    ''' <summary>
    ''' Produces an idempotent fragment for TB_TEF in three steps. First, create the table if it is
    ''' missing. Otherwise, add any column that does not yet exist. Finally, add the TB_TEF_PK
    ''' primary key if no object of that name exists. Running it on a new database, an old one or an
    ''' up-to-date one converges on the same columns.
    ''' </summary>
    Private Shared Function TEF() As String
        Dim retorno As String
        Try
            ' Fresh-database branch. COD_LOJA and COD_TEF are NOT NULL because SQL Server refuses
            ' a primary key over nullable columns, and the key is added on exactly these two
            ' columns further down.
            retorno = "IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TEF')" & vbCrLf & _
                "BEGIN" & vbCrLf & _
                vbTab + vbTab + "CREATE TABLE TB_TEF(" & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "COD_LOJA VARCHAR(10) NOT NULL DEFAULT ''," & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "COD_TEF VARCHAR(1) NOT NULL DEFAULT ''," & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "DSC_TEF VARCHAR(30)," & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "STATUS_TEF VARCHAR (1)," & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "DSC_DESCRICAO VARCHAR (30)," & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "DTA_ULT_ALTERACAO DATETIME)" & vbCrLf & _
                "END" + vbCrLf
            ' Upgrade branch, reached only when TB_TEF already exists. Each column is probed in
            ' SYS.COLUMNS filtered by the table's OBJECT_ID, so a column with the same name in
            ' another table does not count. Each missing column is added with the same type as in
            ' CREATE TABLE. The NOT NULL key columns carry DEFAULT '' because SQL Server fills
            ' existing rows from the default when adding a NOT NULL column; without it the ALTER
            ' would fail on a table that already has rows.
            retorno += "ELSE" & vbCrLf & _
                "BEGIN" & vbCrLf & _
                vbTab + vbTab + "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " WHERE NAME = 'COD_LOJA' AND " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TEF'))" & vbCrLf & _
                vbTab + vbTab + "BEGIN" & vbCrLf & _
                vbTab + vbTab + vbTab + "   ALTER TABLE TB_TEF" & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "  ADD COD_LOJA VARCHAR (10) NOT NULL DEFAULT ''" & vbCrLf & _
                vbTab + vbTab + "END" & vbCrLf & _
                vbTab + vbTab + "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " WHERE NAME = 'COD_TEF' AND " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TEF'))" & vbCrLf & _
                vbTab + vbTab + "BEGIN" & vbCrLf & _
                vbTab + vbTab + vbTab + "   ALTER TABLE TB_TEF" & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "  ADD COD_TEF VARCHAR(1) NOT NULL DEFAULT ''" & vbCrLf & _
                vbTab + vbTab + "END" & vbCrLf & _
                vbTab + vbTab + "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " WHERE NAME = 'DSC_TEF' AND " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TEF'))" & vbCrLf & _
                vbTab + vbTab + "BEGIN" & vbCrLf & _
                vbTab + vbTab + vbTab + "   ALTER TABLE TB_TEF" & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "  ADD DSC_TEF VARCHAR(30)" & vbCrLf & _
                vbTab + vbTab + "END" & vbCrLf & _
                vbTab + vbTab + "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " WHERE NAME = 'STATUS_TEF' AND " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TEF'))" & vbCrLf & _
                vbTab + vbTab + "BEGIN" & vbCrLf & _
                vbTab + vbTab + vbTab + "   ALTER TABLE TB_TEF" & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "  ADD STATUS_TEF VARCHAR (1)" & vbCrLf & _
                vbTab + vbTab + "END" & vbCrLf & _
                vbTab + vbTab + "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " WHERE NAME = 'DSC_DESCRICAO' AND " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TEF'))" & vbCrLf & _
                vbTab + vbTab + "BEGIN" & vbCrLf & _
                vbTab + vbTab + vbTab + "   ALTER TABLE TB_TEF" & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "  ADD DSC_DESCRICAO VARCHAR (30)" & vbCrLf & _
                vbTab + vbTab + "END" & vbCrLf & _
                vbTab + vbTab + "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TEF'))" & vbCrLf & _
                vbTab + vbTab + "BEGIN" & vbCrLf & _
                vbTab + vbTab + vbTab + "   ALTER TABLE TB_TEF" & vbCrLf & _
                vbTab + vbTab + vbTab + vbTab + "  ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf & _
                vbTab + vbTab + "END" & vbCrLf & _
                "END" + vbCrLf

            ' Runs after both branches, so the key reaches tables created just now and older
            ' tables alike. It is looked up by the constraint name in SYS.OBJECTS, so re-running
            ' skips it. At run time the existing rows must be unique on the (COD_TEF, COD_LOJA)
            ' pair, or the ALTER fails.
            retorno += "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TEF_PK')" & vbCrLf & _
                            "BEGIN" & vbCrLf & _
                            vbTab + vbTab + "ALTER TABLE TB_TEF" & vbCrLf & _
                            vbTab + vbTab + vbTab + "ADD CONSTRAINT TB_TEF_PK PRIMARY KEY (COD_TEF, COD_LOJA)" & vbCrLf & _
                            "END" + vbCrLf

        Catch ex As Exception
            ' On failure TB_TEF gets no statements at all, and ScriptGeral continues with the next
            ' builder.
            retorno = String.Empty
        End Try
        ' Returns the three concatenated parts, or String.Empty after an exception.
        Return retorno
    End Function

    ''' <summary>
    ''' Describes TB_CONTROLAR_EXECUCAO as a list of CreateTableDefault column items and hands the
    ''' list to CreateTableDefault.StringCreate. Unlike its neighbours it has no Try, so an
    ''' exception here propagates to ScriptGeral and empties the whole script.
    ''' </summary>
    Private Shared Function Criar_CONTROLAR_EXECUCAO() As String
        'Criar tabela TB_CONTROLAR_EXECUCAO
        Dim ListScript As New List(Of CreateTableDefault)
        ' The table name is passed as is to StringCreate.
        Dim sTable As String = "TB_CONTROLAR_EXECUCAO"
        ' A comma-separated column list given to StringCreate as the key. The names must match
        ' columns added below, here cod_loja and cod_metodo, and both are declared not null.
        Dim sPrimaryKey As String = "COD_LOJA, COD_METODO"
        ' Initialised so the += below appends to an empty String instead of Nothing.
        Dim retorno As String = ""

        ' Each item pairs a column name with its type, nullability and default written as raw SQL
        ' text. That text goes into the script without any checking in this method.
        ListScript.Add(New CreateTableDefault("cod_loja", "varchar(10) not null"))
        ListScript.Add(New CreateTableDefault("cod_metodo", "int not null"))
        ListScript.Add(New CreateTableDefault("dsc_metodo", "varchar(50) null"))
        ListScript.Add(New CreateTableDefault("flg_controle", "varchar(250) null"))
        ' num_timeout is the only column here with a default, so inserts that omit it store 10.
        ListScript.Add(New CreateTableDefault("num_timeout", "int not null default(10)"))
        ListScript.Add(New CreateTableDefault("dta_inicio_controle", "datetime null"))

        ' Everything about the produced SQL, including how the key and columns are rendered, is
        ' decided by StringCreate; this method only supplies the table name, key and columns in
        ' order.
        retorno += CreateTableDefault.StringCreate(sTable, sPrimaryKey, ListScript)

        Return retorno
    End Function


    ''' <summary>
    ''' Describes TB_CONDICAO_CLIENTE for CreateTableDefault.StringCreate with a single-column key.
    ''' It wraps the work in Try, so a failure costs only this fragment and ScriptGeral still gets
    ''' the others.
    ''' </summary>
    Private Shared Function Criar_Condicao_Cliente() As String
        Dim retorno As String
        Try

            Dim ListScript As New List(Of CreateTableDefault)
            Dim sTable As String = "TB_CONDICAO_CLIENTE"
            Dim sPrimaryKey As String = "COD_CONDICAO_CLIENTE"

            ' Assigned inside the Try so the += below has a non-Nothing String to extend. The
            ' Catch resets it anyway.
            retorno = ""

            ' The key column is varchar(3), and both it and the description are not null; only
            ' dta_ult_alteracao accepts nulls.
            ListScript.Add(New CreateTableDefault("cod_condicao_cliente", "varchar(3) not null"))
            ListScript.Add(New CreateTableDefault("dsc_condicao_cliente", "varchar(50) not null"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' StringCreate receives the name, the key text and the three items in the order they
            ' were added.
            retorno += CreateTableDefault.StringCreate(sTable, sPrimaryKey, ListScript)
        Catch ex As Exception
            ' An exception yields an empty fragment, which ScriptGeral appends harmlessly.
            retorno = String.Empty
        End Try

        Return retorno
    End Function


    ''' <summary>
    ''' Same pattern as Criar_Condicao_Cliente, for TB_RISCO_CLIENTE: three columns, a single-column
    ''' key, and a failure that empties only this fragment.
    ''' </summary>
    Private Shared Function Criar_Risco_Cliente() As String
        Dim retorno As String

        Try

            Dim ListScript As New List(Of CreateTableDefault)
            Dim sTable As String = "TB_RISCO_CLIENTE"
            Dim sPrimaryKey As String = "COD_RISCO_CLIENTE"

            retorno = ""

            ' The key column here is varchar(2), one character shorter than the condition code in
            ' Criar_Condicao_Cliente.
            ListScript.Add(New CreateTableDefault("cod_risco_cliente", "varchar(2) not null"))
            ListScript.Add(New CreateTableDefault("dsc_risco_cliente", "varchar(50) not null"))
            ListScript.Add(New CreateTableDefault("dta_ult_alteracao", "datetime"))

            ' StringCreate builds the script text from the table name, key and columns.
            retorno += CreateTableDefault.StringCreate(sTable, sPrimaryKey, ListScript)

        Catch ex As Exception
            ' On an exception the fragment is empty, and ScriptGeral keeps going.
            retorno = String.Empty
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Hand-written fragment for TB_TERMINAL in the same create-or-patch-then-key shape as TEF,
    ''' with no Try, so a failure here surfaces in ScriptGeral's Catch.
    ''' </summary>
    Private Shared Function Terminal() As String
        Dim retorno As String
        ' The CREATE branch runs only when the table is missing. Otherwise each column is probed
        ' by name within TB_TERMINAL's OBJECT_ID and added if absent. The checks do not follow
        ' CREATE order; DTA_ULT_ALTERACAO, for example, is checked before IDE_PORTA. ALTER TABLE
        ' ADD appends columns at the end, so an upgraded table can have a different physical
        ' column order from a freshly created one. Columns created with DEFAULT ('N') are re-added
        ' with the same default.
        retorno = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL') " + vbCrLf + _
            " BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + "CREATE TABLE TB_TERMINAL( " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " COD_TERMINAL VARCHAR(2) NOT NULL, " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " COD_LOJA VARCHAR(10) NOT NULL, " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " DSC_TERMINAL VARCHAR(50) NOT NULL, " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " FLG_TIPO_TERMINAL VARCHAR(2), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " FLG_IDENTIFICACAO VARCHAR(2) DEFAULT ('N'), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " FLG_REDUCAO VARCHAR(2) DEFAULT ('N'), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " COD_BALANCA VARCHAR(2), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " COD_TIPO_PORTAB VARCHAR(2), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " IDE_PORTA_BALANCA VARCHAR(2), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " COD_GAVETA VARCHAR(1), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " COD_TIPO_PORTAG VARCHAR(2), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " IDE_PORTA_GAVETA VARCHAR(2), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " COD_IMPRESSORA_CHEQUE VARCHAR(1), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " COD_TIPO_PORTAC VARCHAR(2), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " IDE_PORTA_CHEQUE VARCHAR(2), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " COD_IMPRESSORA_FISCAL VARCHAR(1), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " IDE_PORTA VARCHAR(2), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " COD_TIPO_PORTA VARCHAR(2),  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " FLG_ARQUIVO_TEXTO VARCHAR(2) DEFAULT ('N'), " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " QTD_VIAS_CUPOM INT, " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " DTA_ULT_ALTERACAO DATETIME, " + vbCrLf + _
            "                   NRO_SERIE VARCHAR(3), " + vbCrLf + _
            "                   NRO_MODELO VARCHAR(5), " + vbCrLf + _
            "                   FLG_TIPO VARCHAR(2)) " + vbCrLf + _
            " END " + vbCrLf + _
            " ELSE " + vbCrLf + _
            " BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TERMINAL' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD COD_TERMINAL VARCHAR(2) NOT NULL " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD COD_LOJA VARCHAR(10) NOT NULL " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_TERMINAL' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD DSC_TERMINAL VARCHAR(50) NOT NULL " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_TIPO_TERMINAL' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD FLG_TIPO_TERMINAL VARCHAR(2) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_IDENTIFICACAO' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD FLG_IDENTIFICACAO VARCHAR(2) DEFAULT ('N') " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_REDUCAO' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD FLG_REDUCAO VARCHAR(2) DEFAULT ('N') " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_BALANCA' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD COD_BALANCA VARCHAR(2) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_PORTAB' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD COD_TIPO_PORTAB VARCHAR(2) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_PORTA_BALANCA' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD IDE_PORTA_BALANCA VARCHAR(2) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_GAVETA' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD COD_GAVETA VARCHAR(1) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_PORTAG' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD COD_TIPO_PORTAG VARCHAR(2) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_PORTA_GAVETA' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD IDE_PORTA_GAVETA VARCHAR(2) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_IMPRESSORA_CHEQUE' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD COD_IMPRESSORA_CHEQUE VARCHAR(1) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_PORTAC' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD COD_TIPO_PORTAC VARCHAR(2) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_PORTA_CHEQUE' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD IDE_PORTA_CHEQUE VARCHAR(2) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_IMPRESSORA_FISCAL' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD COD_IMPRESSORA_FISCAL VARCHAR(1) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD DTA_ULT_ALTERACAO DATETIME " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_PORTA' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD IDE_PORTA VARCHAR(2) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            "  " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_PORTA' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD COD_TIPO_PORTA VARCHAR(2) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            "  " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_ARQUIVO_TEXTO' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD FLG_ARQUIVO_TEXTO VARCHAR(2) DEFAULT ('N') " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + " " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_VIAS_CUPOM' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD QTD_VIAS_CUPOM INT " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_SERIE' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD NRO_SERIE VARCHAR(3) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_MODELO' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD NRO_MODELO VARCHAR(5) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " " + vbTab + vbTab + "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_TIPO' AND  " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TERMINAL')) " + vbCrLf + _
            " " + vbTab + vbTab + "BEGIN " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + "ALTER TABLE TB_TERMINAL " + vbCrLf + _
            " " + vbTab + vbTab + vbTab + vbTab + vbTab + "ADD FLG_TIPO VARCHAR(2) " + vbCrLf + _
            " " + vbTab + vbTab + "END " + vbCrLf + _
            " END " + vbCrLf

        ' Adds the composite key on (COD_TERMINAL, COD_LOJA) only when no object named
        ' TB_TERMINAL_PK exists. It sits outside the IF/ELSE, so it covers both new and patched
        ' tables, and a second run skips it.
        retorno += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TERMINAL_PK') " + vbCrLf + _
                    " BEGIN " + vbCrLf + _
                    " " + vbTab + vbTab + "ALTER TABLE TB_TERMINAL  " + vbCrLf + _
                    " " + vbTab + vbTab + vbTab + "ADD CONSTRAINT TB_TERMINAL_PK PRIMARY KEY (COD_TERMINAL, COD_LOJA) " + vbCrLf + _
                    " END " + vbCrLf

        ' Returns the create-or-patch text followed by the key statement.
        Return retorno
    End Function


End Class
