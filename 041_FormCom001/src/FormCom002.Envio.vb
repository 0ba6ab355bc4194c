' Builds the exchange files for the selected orders and sends them or writes them to disk.
' Executar walks the selected grid rows, loads the supplier's output configuration once into a
' table, and fills file-name and content arrays through Produto and Alimenta_Dados. It then hands
' them to Enviar, and afterwards passes the return entries collected in sRecArq to Receber. Enviar
' writes each file, then either runs an external program or uploads the file by FTP, and marks the
' orders as sent in the database. ExecutarPedido only writes one local file, Identificador
' classifies an incoming line by its configured markers, and EnvioWs prepares a JSON web client.
Imports System.IO
Imports System.Text
Imports System.Net
Imports System.Threading
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas

Partial Public Class FormCom002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each sArquivo entry is a file name followed by grid row indices, all separated by
    ''' semicolons, and sConteudo holds the text for the entry at the same index. sRecArq is ByRef,
    ''' so rows added here reach the caller's later Receber call.
    ''' </summary>
    Private Function Enviar(ByVal sArquivo() As String, ByVal sConteudo() As String, ByVal drFtp As DataRow, ByRef sRecArq() As String) As Boolean
        Dim sCaminho As String = New String("")
        Dim sArq As String = New String("")
        Dim sPrg As String = New String("")
        Dim oFile As StreamWriter = Nothing
        Dim iCont As Integer
        Dim bEnviar As Boolean = False
        Try
            ' The result starts as True and only the Catch sets it to False, so a declined prompt
            ' or a failed upload still returns True.
            Enviar = True
            iCont = -1
            ' drFtp is read here before any Nothing check, so the caller must pass a real row. A
            ' trailing backslash is added so file names can be appended, for example "C:\Pedidos"
            ' becomes "C:\Pedidos\", while an empty path stays empty.
            sCaminho = drFtp("DSC_CAMINHO")
            If sCaminho.Length > 0 AndAlso Not (sCaminho.Substring(sCaminho.Length - 1, 1) = "\") Then
                sCaminho &= "\"
            End If
            If Not (Trim(sCaminho) = String.Empty) AndAlso Not (Directory.Exists(sCaminho)) Then
                Directory.CreateDirectory(sCaminho)
            End If
            If Not (sArquivo Is Nothing) Then
                For ii = 0 To sArquivo.Length - 1
                    iCont = -1
                    ' When the manufacturer's FLAG_SISTEMA_PEDIDO is "S", an external program does
                    ' the sending; otherwise the file goes out by FTP.
                    If _drFabricante("FLAG_SISTEMA_PEDIDO").ToString = "S" Then
                        'Se Tiver Programa para Gerar o Arquivo
                        If _drFabricante("DSC_PEDIDO_PROGRAMA").ToString <> String.Empty Then
                            ' sPrg is reset from the row on every entry, so parameters appended
                            ' below do not pile up across files.
                            sPrg = _drFabricante("DSC_PEDIDO_PROGRAMA")
                            If File.Exists(sPrg) Then
                                sArq = sCaminho
                                sArq &= objSTR.RetString(sArquivo(ii), ";", 1)
                                If File.Exists(sArq) Then
                                    File.Delete(sArq)
                                End If
                                ' This branch uses WriteLine, so the file ends with a line break,
                                ' unlike the FTP branch, which uses Write.
                                oFile = New StreamWriter(New FileStream(sArq, FileMode.OpenOrCreate), System.Text.Encoding.Default)
                                oFile.WriteLine(sConteudo(ii))
                                oFile.Close()
                                If _drFabricante("DSC_PARAMETRO_ENVIAR").ToString.Trim <> String.Empty Then
                                    sPrg &= " " & _drFabricante("DSC_PARAMETRO_ENVIAR")
                                End If
                                ' Shell is called with Wait set to True, so the form blocks until
                                ' the external program exits before the orders are marked.
                                Shell(sPrg, vbNormalFocus, True)
                                bEnviar = True
                            Else
                                MessageBox.Show("Não Foi Possível Localizar o Programa " & _drFabricante("DSC_PEDIDO_PROGRAMA").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            MessageBox.Show("Não Existe Programa Configurado Para Essa Operação.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' With no program configured, nothing is marked for this entry.
                            bEnviar = False
                        End If
                    Else
                        sArq = sCaminho
                        sArq &= objSTR.RetString(sArquivo(ii), ";", 1)
                        If File.Exists(sArq) Then
                            File.Delete(sArq)
                        End If
                        ' FileMode.Create truncates any file that survived the delete above.
                        oFile = New StreamWriter(New FileStream(sArq, FileMode.Create), System.Text.Encoding.Default)
                        oFile.Write(sConteudo(ii))
                        oFile.Close()
                        ' The upload needs the FTP address, user and password all non-empty; the
                        ' passive flag is optional and counts as active unless FLG_PASSIVE is "S".
                        If (Not (drFtp Is Nothing)) AndAlso (Not (drFtp("DSC_ARQUIVO_FTP").ToString = String.Empty)) _
                    AndAlso (Not (drFtp("DSC_USUARIO").ToString = String.Empty)) AndAlso (Not (drFtp("PWD_ARQUIVO_FTP").ToString = String.Empty)) Then
                            bEnviar = FtpFile("A", drFtp("DSC_ARQUIVO_FTP"), drFtp("DSC_USUARIO"), drFtp("PWD_ARQUIVO_FTP"), sArq, drFtp("FLG_PASSIVE").ToString = "S")
                            If bEnviar Then MessageBox.Show(Me, "Pedido Enviado, Verifique Situação em Manutenção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf (MessageBox.Show("Não Existem Dados de FTP Cadastrados. Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No) Then
                            bEnviar = False
                        Else
                            ' Nothing was sent: the orders are marked and the file stays in its folder.
                            bEnviar = True
                            sArq = String.Empty
                        End If
                    End If
                    If bEnviar Then
                        ' Every field from position 2 on is read as a grid row index into
                        ' PedidosDataGridView.
                        For ix = 2 To objSTR.Occurs(sArquivo(ii), ";")
                            iCont = CInt(objSTR.RetString(sArquivo(ii), ";", ix))
                            With PedidosDataGridView.Rows.Item(iCont)
                                ' Rows already marked "T" are skipped, so a resend neither updates
                                ' them again nor deletes their file.
                                If .Cells("FLAG_PEDIDO").Value <> "T" Then
                                    _oComando.CommandText = CommandComunicacao.Atualiza_Comunicação("T", .Cells("COD_LOJA").Value, .Cells("IDE_PEDIDO").Value, .Cells("COD_RELACIONA").Value)
                                    ' The local file is deleted only after the database update
                                    ' succeeds, so a failed update keeps the file for another try.
                                    If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                        If File.Exists(sArq) Then
                                            File.Delete(sArq)
                                        End If
                                        ' A positive TMP_COMUNICACAO means the supplier returns a
                                        ' reply, so the row is queued for Receber.
                                        If drFtp("TMP_COMUNICACAO") > 0 Then
                                            AdicionaEntrada(iCont, sRecArq)
                                        End If
                                    End If
                                End If
                            End With
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            Enviar = False
            MessageBox.Show(ex.Message, "Erro Enviar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the writer when an exception struck between opening the file and its normal
            ' Close.
            If Not (oFile Is Nothing) Then
                oFile.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Only TipoWs.CoteFacil has a branch; any other type falls through the Select without action.
    ''' </summary>
    Private Function EnvioWs(iTipo As TipoWs) As Boolean
        Dim iSeguranca As Integer
        Dim wc As New WebClient()
        Dim response As String
        Dim responseData As String
        Dim sEnvio As New StringBuilder


        Dim count As Integer = 0

        Dim bX As Boolean = False
        Try
            Select Case iTipo
                Case TipoWs.CoteFacil
                    ' iSeguranca picks the TLS version: 0 allows 1.0 through 1.2, and 1, 2 and 3
                    ' force a single version. ServicePointManager is process-wide, so this also
                    ' governs every later connection in the program.
                    Select Case iSeguranca
                        Case 0
                            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls
                        Case 1
                            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls
                        Case 2
                            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11
                        Case 3
                            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                        Case Else
                            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls
                    End Select

                    ' Setting the header is retried with 500 ms pauses; the fourth failure, when
                    ' count reaches 4, rethrows.
                    While True
                        Try
                            wc.Headers(HttpRequestHeader.ContentType) = "application/json"
                            Exit While
                        Catch ex As WebException
                            count += 1
                            If count > 3 Then
                                Throw ex
                            End If
                            Thread.Sleep(500)
                        End Try
                    End While
            End Select
        Catch ex As Exception
            ' Every failure surfaces as the same generic message, and the original exception is
            ' not kept.
            Throw New Exception("Erro EnviaWs")
        End Try
    End Function
    ''' <summary>
    ''' Returns "C", "P", "R" or "M", or an empty string when nothing matches. Each configuration
    ''' row slices its field out of sLinha through Formata and compares it with DSC_DESCRICAO, and
    ''' the first row that matches decides, so row order matters.
    ''' </summary>
    Private Function Identificador(ByVal drIde() As DataRow, ByVal sLinha As String) As String
        Dim sCampo As String = New String("")
        Try
            Identificador = String.Empty
            If Not (drIde Is Nothing) AndAlso drIde.Length > 0 Then
                For ii = 0 To drIde.Length - 1
                    sCampo = String.Empty
                    With drIde(ii)
                        ' sEspaco is "N", so the formatted field keeps its padding, and
                        ' DSC_DESCRICAO serves both as the format text and as the literal to
                        ' match.
                        sCampo = Formata(.Item("NUM_INICIO"), .Item("NUM_FINAL"), .Item("NUM_TAMANHO"), .Item("FLAG_COMPLETAR"), .Item("FLAG_ALINHAR"), .Item("QTA_CASAS"), .Item("FLAG_TIPO"), .Item("FLAG_DECIMAL"), .Item("DSC_DESCRICAO"), sLinha, "N")
                        If Trim(.Item("FLAG_CAMPO")) = "EC" OrElse Trim(.Item("FLAG_CAMPO")) = "SC" Then
                            If sCampo <> .Item("DSC_DESCRICAO").ToString Then
                                Continue For
                            Else
                                Identificador = "C"
                                Exit For
                            End If
                        ElseIf Trim(.Item("FLAG_CAMPO")) = "EP" OrElse Trim(.Item("FLAG_CAMPO")) = "SP" Then
                            If sCampo <> .Item("DSC_DESCRICAO").ToString Then
                                Continue For
                            Else
                                Identificador = "P"
                                Exit For
                            End If
                        ElseIf Trim(.Item("FLAG_CAMPO")) = "ER" OrElse Trim(.Item("FLAG_CAMPO")) = "SR" Then
                            If sCampo = .Item("DSC_DESCRICAO").ToString Then
                                Identificador = "R"
                                Exit For
                            End If
                        End If
                    End With
                Next
            End If
            ' The "99" prefix is a fallback used only when no configured row matched; lines
            ' shorter than two characters are not checked.
            If Identificador = String.Empty AndAlso sLinha.Length >= 2 AndAlso sLinha.Substring(0, 2) = "99" Then
                Identificador = "M"
            End If
        Catch ex As Exception
            ' Any error yields an empty result, the same as a line that matched nothing.
            Identificador = String.Empty
            MessageBox.Show(ex.Message, "Erro Identificador", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    Private Sub Executar()
        Dim sProduto As String
        Dim sArquivo() As String
        Dim sConteudo() As String
        Dim sRecArq() As String
        Dim dt As New DataTable
        Try
            If PedidosDataGridView.Rows.Count > 0 Then
                _oMsg.lblMSG.Text = "Aguarde..."
                _oMsg.Show(Me)
                _oMsg.Refresh()
                ' The arrays start as Nothing and are filled by Alimenta_Dados; if they are still
                ' Nothing after the loop, sending is skipped.
                sArquivo = Nothing
                sConteudo = Nothing
                sRecArq = Nothing
                For iRow = 0 To PedidosDataGridView.Rows.Count - 1
                    With PedidosDataGridView.Rows.Item(iRow)
                        _oMsg.lblMSG.Text = " Verificando Pedido " & .Cells("nro_pedido").Value
                        _oMsg.Refresh()
                        _oMsg.lblMSG.Refresh()
                        If .Cells("SEL").Value Then
                            ' "G" marks a generated order that has not yet been sent, and "T" an
                            ' order already sent.
                            If .Cells("FLAG_PEDIDO").Value = "G" Then
                                ' The configuration is loaded only once, for the first selected
                                ' order, so every order in the run uses the same supplier row.
                                If dt.Rows.Count = 0 Then
                                    _oComando.CommandText = CommandComunicacao.FtpFornecedor
                                    With _oComando.Parameters
                                        .Clear()
                                        .AddWithValue("CODFABRICANTE", _drFabricante("COD_FABRICANTE"))
                                        .AddWithValue("FLAGARQUIVOFTP", "S")
                                    End With
                                    _oAdo.GenericReadSql(dt, _oComando, "ftp")
                                End If
                                If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                                    sProduto = Produto(iRow, dt.Rows(0))
                                    Alimenta_Dados(sArquivo, sConteudo, iRow, sProduto)
                                Else
                                    MessageBox.Show(Me, "Fornecedor Sem Configuração de Saida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' Leaving here drops any orders already collected, and nothing
                                    ' is sent; the Finally block still closes the wait form.
                                    Exit Sub
                                End If
                            ElseIf .Cells("FLAG_PEDIDO").Value = "T" Then
                                ' The default button is No, so a stray Enter does not resend.
                                If MessageBox.Show("Confirma Reenvio de Pedido " & .Cells("NRO_PEDIDO").Value & "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                    If dt.Rows.Count = 0 Then
                                        _oComando.CommandText = CommandComunicacao.FtpFornecedor
                                        With _oComando.Parameters
                                            .Clear()
                                            .AddWithValue("CODFABRICANTE", _drFabricante("COD_FABRICANTE"))
                                            .AddWithValue("FLAGARQUIVOFTP", "S")
                                        End With
                                        _oAdo.GenericReadSql(dt, _oComando, "ftp")
                                    End If
                                    If dt.Rows.Count = 0 Then
                                        MessageBox.Show(Me, "Fornecedor Sem Configuração de Saida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                    sProduto = Produto(iRow, dt.Rows(0))
                                    Alimenta_Dados(sArquivo, sConteudo, iRow, sProduto)
                                End If
                                ' The row is queued for Receber even when the resend is declined,
                                ' so its reply is still fetched.
                                AdicionaEntrada(iRow, sRecArq)
                            End If
                        End If
                    End With
                Next
                _oMsg.lblMSG.Text = "Enviando Pedido(s)..."
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()
                ' Reaching Enviar implies that dt was loaded, since Alimenta_Dados only runs after
                ' a configuration row was found.
                If Not (sArquivo Is Nothing) AndAlso sArquivo.Length > 0 Then
                    ' The wait form is closed first because Enviar and Receber show their own
                    ' message boxes.
                    FechaShow(_oMsg)
                    Enviar(sArquivo, sConteudo, dt.Rows(0), sRecArq)
                End If
                ' sRecArq holds the entries queued here for resent orders plus those Enviar added
                ' through its ByRef parameter.
                If Not (sRecArq Is Nothing) AndAlso sRecArq.Length > 0 Then
                    FechaShow(_oMsg)
                    Receber(sRecArq)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Executar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Writes a local order file only: nothing is uploaded and no order is marked as sent.
    ''' </summary>
    Private Sub ExecutarPedido()
        Dim sProduto As String
        Dim sArquivo() As String
        Dim sConteudo() As String
        Dim sCaminho As String
        Dim dt As New DataTable
        Dim bOK As Boolean
        Try
            If PedidosDataGridView.Rows.Count > 0 Then
                _oMsg.lblMSG.Text = "Aguarde..."
                _oMsg.Show(Me)
                _oMsg.Refresh()
                sArquivo = Nothing
                sConteudo = Nothing
                For iRow = 0 To PedidosDataGridView.Rows.Count - 1
                    With PedidosDataGridView.Rows.Item(iRow)
                        _oMsg.lblMSG.Text = " Verificando Pedido " & .Cells("nro_pedido").Value
                        _oMsg.Refresh()
                        _oMsg.lblMSG.Refresh()
                        If .Cells("SEL").Value Then
                            If dt.Rows.Count = 0 Then
                                _oComando.CommandText = CommandComunicacao.FtpFornecedor
                                ' When a _drCoteFacil row exists, its manufacturer code takes
                                ' precedence over _drFabricante for the configuration lookup.
                                If Not (_drCoteFacil Is Nothing) Then
                                    With _oComando.Parameters
                                        .Clear()
                                        .AddWithValue("CODFABRICANTE", _drCoteFacil("COD_FABRICANTE"))
                                        .AddWithValue("FLAGARQUIVOFTP", "S")
                                    End With
                                Else
                                    With _oComando.Parameters
                                        .Clear()
                                        .AddWithValue("CODFABRICANTE", _drFabricante("COD_FABRICANTE"))
                                        .AddWithValue("FLAGARQUIVOFTP", "S")
                                    End With
                                End If
                                _oAdo.GenericReadSql(dt, _oComando, "ftp")
                            End If
                            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                                sProduto = Produto(iRow, dt.Rows(0))
                                ' bOK becomes True only if at least one selected order produced
                                ' product text, which guards against writing an empty file.
                                If sProduto <> String.Empty Then
                                    bOK = True
                                    Alimenta_Dados(sArquivo, sConteudo, iRow, sProduto)
                                End If
                            Else
                                MessageBox.Show(Me, "Fornecedor Sem Configuração de Saida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                        End If
                    End With
                Next
                If bOK Then
                    _oMsg.lblMSG.Text = "Gerando Pedido(s)..."
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()
                    ' The folder is normalised the same way as in Enviar: a trailing backslash is
                    ' added, and the folder is created if it is missing.
                    sCaminho = dt.Rows(0).Item("DSC_CAMINHO")
                    If sCaminho.Length > 0 AndAlso Not (sCaminho.Substring(sCaminho.Length - 1, 1) = "\") Then
                        sCaminho &= "\"
                    End If
                    If Not (Trim(sCaminho) = String.Empty) AndAlso Not (Directory.Exists(sCaminho)) Then
                        Directory.CreateDirectory(sCaminho)
                    End If
                    If Not (sArquivo Is Nothing) Then
                        sProduto = sCaminho
                        ' With no name set in _frmTabela, the file is named from the
                        ' manufacturer's trimmed DSC_FANTASIA, so "ACME " gives "ACME.TXT".
                        If _frmTabela.strInfo.sArquivo = String.Empty Then
                            sProduto &= _drFabricante("DSC_FANTASIA").ToString.Trim & ".TXT"
                        Else
                            sProduto &= _frmTabela.strInfo.sArquivo
                        End If
                        If File.Exists(sProduto) Then
                            File.Delete(sProduto)
                        End If
                        Dim oFile As New StreamWriter(New FileStream(sProduto, FileMode.OpenOrCreate), System.Text.Encoding.Default)
                        ' Only the first content entry is written, whatever the number of selected
                        ' orders.
                        oFile.WriteLine(sConteudo(0))
                        oFile.Close()
                        FechaShow(_oMsg)
                        MessageBox.Show(Me, "Arquivo " & sProduto & " Gerado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        FechaShow(_oMsg)
                        MessageBox.Show(Me, "Não Existe Arquivo Configutado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    FechaShow(_oMsg)
                    MessageBox.Show(Me, "Não Foi Possível Gerar Arquivo !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' FechaShow also runs in Finally, so it can run twice on the error path.
            FechaShow(_oMsg)
            MessageBox.Show(ex.Message, "Erro Executar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try
    End Sub
End Class
