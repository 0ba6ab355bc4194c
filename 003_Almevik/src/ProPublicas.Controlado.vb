' Four shared helpers of ProPublicas cover activation, connectivity and product lookup. Pegasenha
' sends the company's registration row to the activation web service, reads two numbers out of the
' control string it returns, and stores them through StringConexao.AtuSenha. Pingar records a ping
' flag in online.ini and reports whether a connection object is open. PsqControlado builds SQL
' listing controlled products for one store, either around a numeric product code or by a
' description prefix. PsqProduto runs up to three product queries while a wait form is shown, and
' lets the user pick a row when several match.
Imports Auxiliares.Publicas
Imports Almevik.Alterar
Imports Conexao
Imports Adm
Imports Auxiliares

Partial Public Class ProPublicas

#Region "WebService Ativação 2.0"
    ''' <summary>
    ''' Returns True only when the final database update reports success; iUser and iDias are reset
    ''' to 0 first, so they stay 0 if the service returns an empty control string.
    ''' </summary>
    Public Shared Function Pegasenha(ByVal drEmpresa As DataRow, ByRef iUser As Integer, ByRef iDias As Integer) As Boolean
        Dim bRet As Boolean = False  'retorno padrão

        Dim oWs As New Senha.WSVRalraro
        Dim pLogin As New Senha.strLogin
        Dim pParam As New Senha.strParametros
        Dim pSenha As New Senha.strSenha
        Dim cmdPubli As New GenericCommand
        Dim sqlPub As New ADOSeven.GenericSql

        objLogERR.LogSimples(">> Pegasenha")
        Try
            iUser = 0
            iDias = 0

            With drEmpresa
                objLogERR.LogSimples(vbTab & ">> strLogin")

                pLogin.sSenha = "<WS_PASSWORD>"   ' Senha de conexão com o Web Service
                pLogin.sUsuario = "<WS_USER>"          ' Usuario de conexao com o Web Service

                ' sCodigo is derived from the store code by GeraCodigo, while sContrato carries
                ' the raw store code.
                pParam.sCodigo = ProPublicas.GeraCodigo(.Item("COD_LOJA").ToString)
                pParam.sBairro = .Item("DSC_BAIRRO").ToString      ' Bairro da Empresa
                pParam.sCEP = .Item("NRO_CEP").ToString       ' Cep da Empresa
                pParam.sCidade = .Item("DSC_MUNICIPIO").ToString      ' Cidade da Empresa
                pParam.sCNPJCPF = .Item("NRO_CNPJ").ToString       ' Cnpj / Cpf da Empresa
                pParam.sContrato = .Item("COD_LOJA").ToString       ' Nome do Contrato da Empresa
                pParam.sEndereco = .Item("DSC_ENDERECO").ToString      ' Endereco da Empresa
                pParam.sEstado = .Item("UF").ToString      ' Estado da Empresa
                pParam.sFantasia = .Item("DSC_FANTASIA").ToString      ' Nome Fantasia da Empresa
                pParam.sInscri = .Item("DSC_INSCRICAO_ESTADUAL").ToString      ' Inscrição Estadual / RG da Empresa
                pParam.sRazaoSocial = .Item("DSC_RAZAO_SOCIAL").ToString      ' Razão Social da Empresa
                pParam.sTelefone = .Item("NRO_TELEFONE").ToString ' Telefone da Empresa
                pParam.sVersao = "VERSÃO 2.0"    ' Número da Versão que está utilizando


                objLogERR.LogSimples(vbTab & ">> wsteste.RetornaSenha")
                pSenha = oWs.RetornaSenha(pLogin, pParam)

                objLogERR.LogSimples(vbTab & "<< wsteste.RetornaSenha")
                ' Any non-empty error code from the service is turned into an exception, so the
                ' update below never runs for a rejected request.
                If pSenha.ttRET.sCodErro <> String.Empty Then
                    Throw New Exception("Codigo: " & pSenha.ttRET.sCodErro & vbCrLf & "Mensagem: " & pSenha.ttRET.sMsgErro)
                End If

                ' The control string is masked in the log, which only records whether it was
                ' present.
                objLogERR.LogSimples(vbTab & ">> Verificar strSenha: " & If(String.IsNullOrEmpty(pSenha.sControleGerado), "", "****"))
                If pSenha.sControleGerado <> String.Empty Then

                    ' Digits are taken from alternating positions. For a control string
                    ' "A1B2C3D4E5", positions 1 and 3 give "1" and "2", so iUser = 12. Positions
                    ' 5, 7 and 9 give "3", "4" and "5", so iDias = 345. A string shorter than 10
                    ' characters, or one with a non-digit in these positions, throws and is
                    ' rethrown by the Catch.
                    iUser = CInt(pSenha.sControleGerado.Substring(1, 1) + pSenha.sControleGerado.Substring(3, 1))
                    iDias = CInt(pSenha.sControleGerado.Substring(5, 1) + pSenha.sControleGerado.Substring(7, 1) + pSenha.sControleGerado.Substring(9, 1))
                End If

                objLogERR.LogSimples(vbTab & ">> Atualizar Dados")
                cmdPubli.Connection = GenericCommand.GenericConnection
                ' The store code written here is sCodLoja from the enclosing scope, not COD_LOJA
                ' from drEmpresa. The values written are the parsed iUser and iDias, or zeros.
                cmdPubli.CommandText = StringConexao.AtuSenha(sCodLoja, iUser, iDias)
                bRet = sqlPub.GenericExecSqlNonQuery(cmdPubli, True, False, True, True)

            End With

        Catch ex As Exception
            objLogERR.LogSimples(vbTab & "<< Pegasenha: " & ex.ToString)
            ' The full exception text is logged on the line above, but the caller receives a new
            ' exception with only the message, prefixed by "Pegasenha".
            Throw New Exception("Pegasenha" & vbCrLf & ex.Message)

        Finally

            ' Runs on success and failure alike, so a failed call logs False here after the error
            ' line.
            objLogERR.LogSimples("<< Pegasenha: " & bRet.ToString)

        End Try

        Return bRet

    End Function
#End Region

    ''' <summary>
    ''' oConexao is typed Object, so State is resolved late. Any exception while reading it,
    ''' including a Nothing argument, yields False.
    ''' </summary>
    Public Shared Function Pingar(ByVal oConexao As Object, ByRef sPing As String) As Boolean
        Dim bRet As Boolean = False
        sPing = "S"
        ' The flag "S" goes to the PING/Verifica entry of online.ini in the current directory in
        ' "RW" mode before the connection is checked. sPing is ByRef and is passed to VarIni.
        objINI.VarIni("PING", "Verifica", sPing, CurDir() + "\online.ini", "RW")
        Try

            bRet = (oConexao.State = ConnectionState.Open)

        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' sCodLoja limits both stock and lots to one store. A numeric sProduto selects paging mode,
    ''' any other non-empty text a prefix search, and empty text lists all controlled products of
    ''' the store.
    ''' </summary>
    Public Shared Function PsqControlado(ByRef dtControlados As DataTable, ByRef sCodLoja As String, Optional ByVal sProduto As String = "",
                                         Optional ByVal sStatus As String = "", Optional ByVal bPrimeiro As Boolean = False) As Boolean
        Dim bRet As Boolean
        Dim sb As New Text.StringBuilder
        Dim sc As New Text.StringBuilder
        Dim cmdPubli As New GenericCommand
        Dim sqlPub As New ADOSeven.GenericSql
        Try
            dtControlados = New DataTable

            ' In paging mode the first query is wrapped in a derived table, so it can take the 11
            ' highest codes in descending order and then re-sort them in ascending order.
            If IsNumeric(Trim(sProduto)) Then
                sb.AppendLine("SELECT *")
                sb.AppendLine("FROM (SELECT  TOP 11")
            Else
                sb.AppendLine("SELECT")
            End If

            ' sc gets its SELECT keyword only in paging mode. It is executed only then, and only
            ' when bPrimeiro is False.
            If IsNumeric(Trim(sProduto)) Then sc.AppendLine("SELECT  TOP 10")
            sb.AppendLine("        TB_PRODUTO_BASICO.DSC_PRODUTO,")
            sb.AppendLine("		   TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO,")
            sb.AppendLine("		   TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,")
            sb.AppendLine("		   TB_LOTE.NRO_LOTE,")
            sb.AppendLine("		   TB_PRODUTO_ESTOQUE.STATUS_PRODUTO,")
            sb.AppendLine("		   TB_TIPO_LIVRO.DSC_TIPO_LIVRO,")
            sb.AppendLine("		   TB_FABRICANTE.DSC_FANTASIA,")
            sb.AppendLine("		   TB_CONTROLADO.*")

            sb.AppendLine("FROM	   TB_CONTROLADO,")
            sb.AppendLine("		   TB_PRODUTO_ESTOQUE,")
            sb.AppendLine("		   TB_TIPO_LIVRO,")
            sb.AppendLine("		   TB_PRODUTO_BASICO")
            sb.AppendLine("LEFT JOIN  TB_FABRICANTE")
            sb.AppendLine("ON		TB_FABRICANTE.COD_FABRICANTE		   = TB_PRODUTO_BASICO.COD_FABRICANTE")
            sb.AppendLine("AND		STATUS_FABRICANTE					      = 'A'")
            sb.AppendLine("AND		COD_TIPO_FABRICANTE					   = 'A'")
            sb.AppendLine("LEFT JOIN  TB_LOTE")
            sb.AppendLine("ON		TB_LOTE.COD_PRODUTO		            = TB_PRODUTO_BASICO.COD_PRODUTO")
            sb.AppendLine("AND		TB_LOTE.STATUS_LOTE					   = 'A'")
            ' Every literal put into the SQL has single quotes doubled, so a value such as O'X
            ' becomes 'O''X'.
            sb.AppendLine("AND		TB_LOTE.COD_LOJA                    = '" & Replace(sCodLoja, "'", "''") & "'")
            sb.AppendLine("LEFT JOIN  TB_LINHA_PRODUTO")
            sb.AppendLine("ON		TB_LINHA_PRODUTO.COD_LINHA_PRODUTO	= TB_PRODUTO_BASICO.COD_LINHA_PRODUTO")


            sc.AppendLine("        TB_PRODUTO_BASICO.DSC_PRODUTO,")
            sc.AppendLine("		   TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO,")
            sc.AppendLine("		   TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,")
            sc.AppendLine("		   TB_LOTE.NRO_LOTE,")
            sc.AppendLine("		   TB_PRODUTO_ESTOQUE.STATUS_PRODUTO,")

            sc.AppendLine("		   TB_TIPO_LIVRO.DSC_TIPO_LIVRO,")
            sc.AppendLine("		   TB_FABRICANTE.DSC_FANTASIA,")
            sc.AppendLine("		   TB_CONTROLADO.*")
            sc.AppendLine("FROM	   TB_CONTROLADO,")
            sc.AppendLine("		   TB_PRODUTO_ESTOQUE,")
            sc.AppendLine("		   TB_TIPO_LIVRO,")
            sc.AppendLine("		   TB_PRODUTO_BASICO")
            sc.AppendLine("LEFT JOIN  TB_FABRICANTE")
            sc.AppendLine("ON		TB_FABRICANTE.COD_FABRICANTE		   = TB_PRODUTO_BASICO.COD_FABRICANTE")
            sc.AppendLine("AND		STATUS_FABRICANTE					      = 'A'")
            sc.AppendLine("AND		COD_TIPO_FABRICANTE					   = 'A'")
            sc.AppendLine("LEFT JOIN  TB_LOTE")
            sc.AppendLine("ON		TB_LOTE.COD_PRODUTO		            = TB_PRODUTO_BASICO.COD_PRODUTO")
            sc.AppendLine("AND		TB_LOTE.STATUS_LOTE					   = 'A'")
            sc.AppendLine("AND		TB_LOTE.COD_LOJA                    = '" & Replace(sCodLoja, "'", "''") & "'")
            sc.AppendLine("LEFT JOIN  TB_LINHA_PRODUTO")
            sc.AppendLine("ON		TB_LINHA_PRODUTO.COD_LINHA_PRODUTO	= TB_PRODUTO_BASICO.COD_LINHA_PRODUTO")

            If Not String.IsNullOrEmpty(sProduto) Then
                If IsNumeric(Trim(sProduto)) Then
                    ' With bPrimeiro the first query matches only the exact code. Otherwise it
                    ' takes codes up to and including the given one. For "500" it returns up to 11
                    ' rows with codes <= '500', and sc below returns up to 10 rows with codes >
                    ' '500'. Together they give a window around 500.
                    sb.AppendLine("WHERE	TB_CONTROLADO.COD_PRODUTO " & IIf(bPrimeiro, "= ", "<= ") & "'" & Replace(sProduto, "'", "''") & "'")
                    sc.AppendLine("WHERE	TB_CONTROLADO.COD_PRODUTO > '" & Replace(sProduto, "'", "''") & "'")

                Else
                    sb.AppendLine("WHERE	TB_PRODUTO_BASICO.DSC_PRODUTO LIKE '" & Replace(sProduto, "'", "''") & "%'")
                End If

            End If

            ' Checks whether a product filter already opened the WHERE clause, so the join
            ' condition starts with AND or WHERE. The selected column names contain no "WHERE", so
            ' the check cannot misfire on them.
            If sb.ToString.IndexOf("WHERE") > 0 Then
                sb.AppendLine("AND		TB_PRODUTO_BASICO.COD_PRODUTO  = TB_PRODUTO_ESTOQUE.COD_PRODUTO")
            Else
                sb.AppendLine("WHERE	TB_PRODUTO_BASICO.COD_PRODUTO  = TB_PRODUTO_ESTOQUE.COD_PRODUTO")
            End If
            sb.AppendLine("AND	TB_PRODUTO_ESTOQUE.COD_LOJA          = '" & Replace(sCodLoja, "'", "''") & "'")
            If sc.ToString.IndexOf("WHERE") > 0 Then
                sc.AppendLine("AND		TB_PRODUTO_BASICO.COD_PRODUTO  = TB_PRODUTO_ESTOQUE.COD_PRODUTO")
            Else
                sc.AppendLine("WHERE	TB_PRODUTO_BASICO.COD_PRODUTO  = TB_PRODUTO_ESTOQUE.COD_PRODUTO")
            End If
            sc.AppendLine("AND	TB_PRODUTO_ESTOQUE.COD_LOJA          = '" & Replace(sCodLoja, "'", "''") & "'")
            ' sStatus is trimmed before the test, so a blank status adds no filter. A Nothing
            ' status throws and ends up in the message box below.
            If Not String.IsNullOrEmpty(sStatus.Trim) Then
                sb.AppendLine("AND		TB_CONTROLADO.STS_CONTROLADO   = '" & Replace(sStatus, "'", "''") & "'")
                sc.AppendLine("AND		TB_CONTROLADO.STS_CONTROLADO   = '" & Replace(sStatus, "'", "''") & "'")
            End If

            sb.AppendLine("AND		TB_PRODUTO_ESTOQUE.COD_PRODUTO    = TB_CONTROLADO.COD_PRODUTO")
            sb.AppendLine("AND		TB_TIPO_LIVRO.COD_TIPO_LIVRO      = TB_CONTROLADO.COD_TIPO_LIVRO")

            sc.AppendLine("AND		TB_PRODUTO_ESTOQUE.COD_PRODUTO    = TB_CONTROLADO.COD_PRODUTO")
            sc.AppendLine("AND		TB_TIPO_LIVRO.COD_TIPO_LIVRO      = TB_CONTROLADO.COD_TIPO_LIVRO")
            If IsNumeric(Trim(sProduto)) Then
                sb.AppendLine("ORDER BY COD_PRODUTO DESC) AS TB_QUERY1")
                sb.AppendLine("ORDER BY COD_PRODUTO ASC")
            Else
                sb.AppendLine("ORDER BY DSC_PRODUTO")
            End If

            cmdPubli.CommandText = sb.ToString
            cmdPubli.Connection = GenericCommand.GenericConnection
            ' Both reads target the same DataTable under the table name "Controlados". bRet
            ' reflects the last read performed.
            bRet = sqlPub.GenericReadSql(dtControlados, cmdPubli, "Controlados", Nothing, True)
            If IsNumeric(Trim(sProduto)) And False = bPrimeiro Then
                cmdPubli.CommandText = sc.ToString
                cmdPubli.Connection = GenericCommand.GenericConnection
                bRet = sqlPub.GenericReadSql(dtControlados, cmdPubli, "Controlados", Nothing, True)
            End If

        Catch ex As Exception
            ' Errors are shown to the user instead of being rethrown. The function then returns
            ' whatever bRet held, which is False unless an earlier read succeeded.
            MessageBox.Show(ex.Message, "Erro PsqControlado", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Returns True when a product row was chosen. bEsc reports whether the selection browser was
    ''' escaped, and is read from that form even when it was never shown.
    ''' </summary>
    Public Shared Function PsqProduto(ByVal sProd As String, ByVal sCodFab As String, ByVal sStatus As String, ByVal oComando As GenericCommand, ByRef drProd As DataRow,
                                     ByVal sLoja As String, ByVal iDias As Integer, ByRef bEsc As Boolean,
                                     Optional ByVal bTecnica As Boolean = False, Optional ByVal sTipo As String = "P", Optional ByVal bValor As Boolean = False, Optional ByVal bLote As Boolean = False) As Boolean
        Dim bRet As Boolean
        Dim dtProdutos As New DataTable
        Dim bAchou As Boolean = False
        Dim sqlPub As New ADOSeven.GenericSql
        Dim fWait As New FrmShowAlert
        Dim fSel As New FormbrowsePrd

        Try
            ' Parameters left on the caller's command are cleared, so the text-built queries below
            ' run without stale bindings.
            oComando.Parameters.Clear()

            drProd = Nothing

            fWait = New FrmShowAlert

            fWait.lblMSG.Text = "Aguarde..."
            fWait.Show()
            fWait.lblMSG.Refresh()
            fWait.Refresh()

            ' The first attempt passes False as the third argument and keeps the manufacturer
            ' filter. The retries then widen the search.
            oComando.CommandText = StringConexao.RecProduto(sLoja, sProd, False, sCodFab, String.Empty, sStatus, iDias, False, bLote)

            bAchou = (sqlPub.GenericReadSql(dtProdutos, oComando, "Produto", Nothing, True) AndAlso dtProdutos.Rows.Count > 0)
            ' The second attempt, with the third argument True, runs only when a manufacturer was
            ' given. With an empty sCodFab the search goes straight from the first query to the
            ' third.
            If Not bAchou AndAlso sCodFab <> String.Empty Then
                oComando.CommandText = StringConexao.RecProduto(sLoja, sProd, True, sCodFab, String.Empty, sStatus, iDias, False, bLote)
                bAchou = (sqlPub.GenericReadSql(dtProdutos, oComando, "Produto", Nothing, True) AndAlso dtProdutos.Rows.Count > 0)
            End If

            If Not bAchou Then
                ' The last attempt uses the True flag with no manufacturer, so a product can still
                ' be found when the manufacturer filter excluded it.
                oComando.CommandText = StringConexao.RecProduto(sLoja, sProd, True, "", "", sStatus, iDias, False, bLote)
                bAchou = (sqlPub.GenericReadSql(dtProdutos, oComando, "Produto", Nothing, True) AndAlso dtProdutos.Rows.Count > 0)
            End If
            If bAchou Then
                ' The wait form is closed before a selection browser can open, so it does not sit
                ' over the browser. The Finally block closes it again on every path.
                FechaShow(fWait)

                ' A single match is taken directly. With several matches the user chooses, and
                ' drProd may stay Nothing if no row is picked. With no match, drProd stays Nothing
                ' from the reset above.
                Select Case dtProdutos.Rows.Count
                    Case 1
                        drProd = dtProdutos.Rows(0)   ' somente 1 produto
                    Case Is > 1
                        drProd = fSel.BrowseTable(dtProdutos, "Produtos", sTipo, bValor, False, False, True, True, False, bTecnica)   ' mais de 1 produto - selecionar

                End Select
            End If

            bEsc = fSel._bEsc

            Return Not drProd Is Nothing

        Catch ex As Exception
            ' Any failure, including one from the browser, is rethrown with the prefix "Pesquisa
            ' Produto" and only the original message.
            Throw New Exception("Pesquisa Produto" & vbCrLf & ex.Message)
        Finally
            FechaShow(fWait)
        End Try

    End Function

End Class
