''' <summary>
''' SQL texts of the store register (FormLojas). Every value goes in as a parameter; the SMTP
''' password placeholder @PWDEMAIL is put in the text by FormLojas itself.
''' </summary>
Public Class CommandLojas

    ''' <summary>
    ''' Rows for the tax regime list. COD_REGIME is the key that TB_EMPRESAS keeps in its COD_REGIME
    ''' column and DSC_REGIME is the text shown. Ordering by the description makes the list
    ''' alphabetical rather than by code.
    ''' </summary>
    Public Shared Function Regime() As String
        Try
            Regime = " SELECT " & vbCrLf & _
                     " COD_REGIME, " & vbCrLf & _
                     " DSC_REGIME " & vbCrLf & _
                     " FROM TB_REGIME " & vbCrLf & _
                     " ORDER BY DSC_REGIME"
        Catch ex As Exception
            ' Building a constant text should not throw, but if it does, the caller gets an empty
            ' command text instead of an exception, so an empty result means there is no statement
            ' to run.
            Regime = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Rows for the business branch list, in the same shape as Regime. COD_RAMO is the value stored
    ''' in TB_EMPRESAS.COD_RAMO, DSC_RAMO is the shown text, and the list is sorted by name.
    ''' </summary>
    Public Shared Function Ramo() As String
        Try
            Ramo = " SELECT " & vbCrLf & _
                   " COD_RAMO, " & vbCrLf & _
                   " DSC_RAMO " & vbCrLf & _
                   " FROM TB_RAMO " & vbCrLf & _
                   " ORDER BY DSC_RAMO"
        Catch ex As Exception
            ' Same fallback as Regime: an empty text rather than an exception.
            Ramo = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' State list. Here the abbreviation itself is the key that TB_EMPRESAS.UF holds, and the rows
    ''' are sorted by that abbreviation, not by DSC_UF.
    ''' </summary>
    Public Shared Function UF() As String
        Try
            UF = " SELECT " & vbCrLf & _
                 " UF, " & vbCrLf & _
                 " DSC_UF " & vbCrLf & _
                 " FROM TB_UF " & vbCrLf & _
                 " ORDER BY UF"
        Catch ex As Exception
            UF = String.Empty
        End Try
    End Function

    ''' <summary>How many stock rows the database holds, as QTD_PRODUTO.</summary>
    Public Shared Function VerProd() As String
        Try
            ' COUNT(*) without GROUP BY always yields exactly one row, with 0 on an empty table,
            ' so the caller can read QTD_PRODUTO without checking for an empty result. The count
            ' spans every store, since there is no COD_LOJA filter.
            VerProd = " SELECT " & vbCrLf & _
                      " COUNT(*) AS QTD_PRODUTO " & vbCrLf & _
                      " FROM TB_PRODUTO_ESTOQUE "
        Catch ex As Exception
            VerProd = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Statement that creates a store row with every register field and program setting, with the
    ''' last-change date stamped by the server.
    ''' </summary>
    Public Shared Function InsertLojas() As String
        Try
            ' Column and value lists pair by position: 65 columns against 64 parameters plus
            ' GETDATE() for DTA_ULT_ALTERACAO. A column added to one list therefore needs its
            ' value at the same place in the other. Each parameter name is its column name with
            ' the underscores removed, so DSC_RAZAO_SOCIAL takes @DSCRAZAOSOCIAL, and every
            ' parameter must be bound on the command or SQL Server rejects the statement.
            InsertLojas = " INSERT INTO TB_EMPRESAS ( " & vbCrLf & _
                          " COD_LOJA, DSC_LOJA, FLAG_EMPRESA, COD_GRUPO, QTD_PARCELAS, " & vbCrLf & _
                          " DSC_RAZAO_SOCIAL, NRO_CNPJ, NRO_IMOVEL, DSC_EMAIL, DSC_FANTASIA, " & vbCrLf & _
                          " DSC_BAIRRO, DSC_ENDERECO, NRO_CEP, DSC_MUNICIPIO, NRO_DDD, " & vbCrLf & _
                          " NRO_TELEFONE, UF, DSC_INSCRICAO_ESTADUAL, SMTP_EMAIL, PWD_EMAIL, " & vbCrLf & _
                          " COD_RAMO, NRO_PORTA, FLG_CODIGO_CLIENTE, FLG_CODIGO_DEPENDENTE, FLG_CODIGO_ORCAMENTO, " & vbCrLf & _
                          " FLG_CODIGO_PRODUTO, FLG_CODIGO_FORNECEDOR, FLG_CADASTRO_PRODUTO, NRO_IP, DSC_USUARIO, " & vbCrLf & _
                          " DSC_BANCO, PWD_BANCO, COD_REGIME, NRO_LICENCA, NRO_FAX, " & vbCrLf & _
                          " DDD_FAX, COD_VERSAO, COD_VERSAO_COFINS, COD_SUFRAMA, COD_ATIVIDADE, " & vbCrLf & _
                          " COD_PERFIL, FLG_FISCAL, FLG_TROCO, FLG_COMPRA_CLIENTE, FLG_SOMA_QUANTIDADE, " & vbCrLf & _
                          " COD_DESCONTO_VENDEDOR, FLG_CONFIRMA_ORCAMENTO, FLG_SOBRE_DESCONTO, IDE_CASAS_QUANTIDADE, IDE_CASAS_VALOR, " & vbCrLf & _
                          " FLG_MARGEM_FIXO, FLG_SEM_ESTOQUE, FLG_ARREDONDAMENTO, FLG_ACRESCIMO, NRO_DIAS_BACKUP, " & vbCrLf & _
                          " NRO_DIAS_ORCAMENTO, PER_MAXIMO_PRECO, FLG_COMISSAO, FLG_QUANTIDADE, FLG_ESTOQUE, " & vbCrLf & _
                          " PER_ACRESCIMO, QTD_DIAS, DSC_MAQUINA, DSC_CONTATO, DTA_ULT_ALTERACAO) " & vbCrLf & _
                          " VALUES ( " & vbCrLf & _
                          " @CODLOJA, @DSCLOJA, @FLAGEMPRESA, @CODGRUPO, @QTDPARCELAS, " & vbCrLf & _
                          " @DSCRAZAOSOCIAL, @NROCNPJ, @NROIMOVEL, @DSCEMAIL, @DSCFANTASIA, " & vbCrLf & _
                          " @DSCBAIRRO, @DSCENDERECO, @NROCEP, @DSCMUNICIPIO, @NRODDD, " & vbCrLf & _
                          " @NROTELEFONE, @UF, @DSCINSCRICAOESTADUAL, @SMTPEMAIL, @PWDEMAIL, " & vbCrLf & _
                          " @CODRAMO, @NROPORTA, @FLGCODIGOCLIENTE, @FLGCODIGODEPENDENTE, @FLGCODIGOORCAMENTO, " & vbCrLf & _
                          " @FLGCODIGOPRODUTO, @FLGCODIGOFORNECEDOR, @FLGCADASTROPRODUTO, @NROIP, @DSCUSUARIO, " & vbCrLf & _
                          " @DSCBANCO, @PWDBANCO, @CODREGIME, @NROLICENCA, @NROFAX, " & vbCrLf & _
                          " @DDDFAX, @CODVERSAO, @CODVERSAOCOFINS, @CODSUFRAMA, @CODATIVIDADE, " & vbCrLf & _
                          " @CODPERFIL, @FLGFISCAL, @FLGTROCO, @FLGCOMPRACLIENTE, @FLGSOMAQUANTIDADE, " & vbCrLf & _
                          " @CODDESCONTOVENDEDOR, @FLGCONFIRMAORCAMENTO, @FLGSOBREDESCONTO, @IDECASASQUANTIDADE, @IDECASASVALOR, " & vbCrLf & _
                          " @FLGMARGEMFIXO, @FLGSEMESTOQUE, @FLGARREDONDAMENTO, @FLGACRESCIMO, @NRODIASBACKUP, " & vbCrLf & _
                          " @NRODIASORCAMENTO, @PERMAXIMOPRECO, @FLGCOMISSAO, @FLGQUANTIDADE, @FLGESTOQUE, " & vbCrLf & _
                          " @PERACRESCIMO, @QTDDIAS, @DSCMAQUINA, @DSCCONTATO, GETDATE()) "
        Catch ex As Exception
            InsertLojas = String.Empty
        End Try
    End Function

    ''' <summary>The fields the screen edits; the settings written by InsertLojas stay as stored.</summary>
    Public Shared Function UpdateLoja() As String
        Try
            ' The parameter names match those of InsertLojas, and because they are named, the SET
            ' order need not follow the insert's column order. COD_LOJA appears only in the WHERE,
            ' so a store's code cannot be changed here, and a code with no row updates nothing
            ' without raising an error. @CODLOJA must still be bound.
            UpdateLoja = " UPDATE TB_EMPRESAS SET " & vbCrLf & _
                         " DSC_LOJA = @DSCLOJA, " & vbCrLf & _
                         " FLAG_EMPRESA = @FLAGEMPRESA, " & vbCrLf & _
                         " COD_GRUPO = @CODGRUPO, " & vbCrLf & _
                         " QTD_PARCELAS = @QTDPARCELAS, " & vbCrLf & _
                         " DSC_RAZAO_SOCIAL = @DSCRAZAOSOCIAL, " & vbCrLf & _
                         " NRO_CNPJ = @NROCNPJ, " & vbCrLf & _
                         " NRO_IMOVEL = @NROIMOVEL, " & vbCrLf & _
                         " DSC_FANTASIA = @DSCFANTASIA, " & vbCrLf & _
                         " DSC_BAIRRO = @DSCBAIRRO, " & vbCrLf & _
                         " DSC_ENDERECO = @DSCENDERECO, " & vbCrLf & _
                         " NRO_CEP = @NROCEP, " & vbCrLf & _
                         " DSC_MUNICIPIO = @DSCMUNICIPIO, " & vbCrLf & _
                         " NRO_DDD = @NRODDD, " & vbCrLf & _
                         " NRO_TELEFONE = @NROTELEFONE, " & vbCrLf & _
                         " UF = @UF, " & vbCrLf & _
                         " DSC_INSCRICAO_ESTADUAL = @DSCINSCRICAOESTADUAL, " & vbCrLf & _
                         " DSC_EMAIL = @DSCEMAIL, " & vbCrLf & _
                         " SMTP_EMAIL = @SMTPEMAIL, " & vbCrLf & _
                         " PWD_EMAIL = @PWDEMAIL, " & vbCrLf & _
                         " NRO_PORTA = @NROPORTA, " & vbCrLf & _
                         " COD_RAMO = @CODRAMO, " & vbCrLf & _
                         " NRO_IP = @NROIP, " & vbCrLf & _
                         " DSC_USUARIO = @DSCUSUARIO, " & vbCrLf & _
                         " DSC_BANCO = @DSCBANCO, " & vbCrLf & _
                         " PWD_BANCO = @PWDBANCO, " & vbCrLf & _
                         " COD_REGIME = @CODREGIME, " & vbCrLf & _
                         " NRO_LICENCA = @NROLICENCA, " & vbCrLf & _
                         " NRO_FAX = @NROFAX, " & vbCrLf & _
                         " DDD_FAX = @DDDFAX, " & vbCrLf & _
                         " COD_VERSAO = @CODVERSAO, " & vbCrLf & _
                         " COD_VERSAO_COFINS = @CODVERSAOCOFINS, " & vbCrLf & _
                         " COD_SUFRAMA = @CODSUFRAMA, " & vbCrLf & _
                         " COD_ATIVIDADE = @CODATIVIDADE, " & vbCrLf & _
                         " COD_PERFIL = @CODPERFIL, " & vbCrLf & _
                         " FLG_FISCAL = @FLGFISCAL, " & vbCrLf & _
                         " DSC_MAQUINA = @DSCMAQUINA, " & vbCrLf & _
                         " DSC_CONTATO = @DSCCONTATO, " & vbCrLf & _
                         " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
                         " WHERE " & vbCrLf & _
                         " COD_LOJA = @CODLOJA"
        Catch ex As Exception
            ' Returned empty on failure, like the other builders.
            UpdateLoja = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Removes the store with what StringConexao.Inicial copies to a new one (stock, fiscal
    ''' operations, controlled products), then its own row.
    ''' </summary>
    Public Shared Function Deleta_Loja() As String
        Try
            ' One batch holds four statements: the stock rows first, then fiscal operations and
            ' controlled products, then the TB_EMPRESAS row last. The sys.tables checks let the
            ' batch run on a database that lacks TB_OPERACAO_FISCAL or TB_CONTROLADO, because a
            ' DELETE inside an IF whose test is false never executes and so raises no
            ' invalid-object error. A single @CODLOJA value serves all four statements.
            Deleta_Loja = " DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @CODLOJA " & vbCrLf & _
                          " IF EXISTS ( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_OPERACAO_FISCAL') " & vbCrLf & _
                          " BEGIN " & vbCrLf & _
                          "       DELETE FROM TB_OPERACAO_FISCAL WHERE COD_LOJA = @CODLOJA " & vbCrLf & _
                          " END " & vbCrLf & _
                          " IF EXISTS ( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO') " & vbCrLf & _
                          " BEGIN " & vbCrLf & _
                          "       DELETE FROM TB_CONTROLADO WHERE COD_LOJA = @CODLOJA " & vbCrLf & _
                          " END " & vbCrLf & _
                          " DELETE FROM TB_EMPRESAS WHERE COD_LOJA = @CODLOJA "
        Catch ex As Exception
            Deleta_Loja = String.Empty
        End Try
    End Function

End Class
