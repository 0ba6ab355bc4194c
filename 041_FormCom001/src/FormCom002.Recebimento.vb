' Imports supplier response files for purchase orders and applies them to the matching orders in
' the database, all inside the Receber method of the FormCom002 form. For each entry it either
' launches an external order program configured for the manufacturer, or optionally fetches the
' file by FTP and reads it line by line. The reading follows a database layout that splits header,
' product, footer and message records, and from these it settles on an order number. It then looks
' up each product in that order, derives served and unserved quantities, runs all product updates
' as one batch, marks the communication as received and creates a follow-up order for shortfalls
' through InsertPedido. It shares _oComando, _oAdo, _drFabricante, _oMsg and the
' PedidosDataGridView row chosen by each entry with the rest of the form.
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports Conexao
Imports System.Windows.Forms
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik
Partial Public Class FormCom002
    Inherits System.Windows.Forms.Form

#Region "Receber"
    ''' <summary>
    ''' Each element of sRecArq is a ';'-separated entry read with objSTR.RetString: piece 1 is the
    ''' file name, piece 2 the PedidosDataGridView row index and piece 3 a fallback order number.
    ''' The result starts False and becomes True once an entry's updates run. A refused CNPJ or
    ''' supplier-code check, a missing identifier or an exception sets it to False, while other
    ''' early exits keep the value already reached. Entries are committed one at a time, so an exit
    ''' leaves earlier entries written.
    ''' </summary>
    Private Function Receber(ByVal sRecArq As String()) As Boolean
        Dim dtLayout As DataTable = New DataTable
        Dim dtPedido As DataTable = New DataTable
        Dim dtFtp As DataTable = New DataTable
        Dim dtLoja As DataTable = New DataTable
        Dim dtProduto As DataTable = New DataTable
        Dim dtFaltaPedido As DataTable = New DataTable
        Dim DrCabe As DataRow()
        Dim DrProd As DataRow()
        Dim drRoda As DataRow()
        Dim drIDE As DataRow()
        Dim oReader As System.IO.StreamReader = Nothing
        Dim sAuxRec As String
        Dim sRegistroId, sNumPed, sPathArq, sCodFab, sFlagGrade As String
        Dim strFile As New String(String.Empty)
        Dim sCmdUpd As New String(String.Empty)
        Dim sPedidoPrg As String = New String(String.Empty)
        Dim sRetorno As String = New String(String.Empty)
        Dim sDescrRegistro As String = New String(String.Empty)
        Dim al As New ArrayList
        Dim faltou As Boolean = False
        Dim aDadosProduto() As DadosProduto
        Dim aDadosCabecalho() As DadosCabecalho
        Dim aDadosRodape() As DadosRodape
        Dim iPosReg, iPosArq As Integer
        Dim dQtd, dQtdAtendida, dQtdNaoAtendida, dTotalAtendidos, dTotalNaoAtendidos As Decimal
        Try
            Receber = False

            ' A modeless alert shows progress; its label is rewritten at each stage, and FechaShow
            ' closes it before each summary and again in Finally.
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Dados do Fornecedor..."
            _oMsg.Show(Me)
            _oMsg.Refresh()


            ' These columns are added by name only, so every value is held as text; that is why
            ' quantities and prices are added below as strings with a dot as decimal separator.
            dtFaltaPedido.Columns.Add("COD_PRODUTO")
            dtFaltaPedido.Columns.Add("QTD_PEDIDO")
            dtFaltaPedido.Columns.Add("DSC_PRODUTO")
            dtFaltaPedido.Columns.Add("VALOR_COMPRA")
            dtFaltaPedido.Columns.Add("QTA_EMBALAGEM")
            '####################
            ' FTP
            '###################
            _oComando.CommandText = CommandComunicacao.FtpFornecedor
            ' The FTP settings are read once for the manufacturer with flag "E", and only the
            ' first row is used for every entry.
            With _oComando.Parameters
                .Clear()
                .AddWithValue("CODFABRICANTE", _drFabricante("COD_FABRICANTE"))
                .AddWithValue("FLAGARQUIVOFTP", "E")
            End With
            _oAdo.GenericReadSql(dtFtp, _oComando, "ftp")
            For i As Integer = 0 To sRecArq.Length - 1

                ' With FTP settings the file sits under DSC_CAMINHO, adjusted by AjeitaPath,
                ' followed by the entry's file name; without them the file name alone is the path.
                If dtFtp.Rows.Count > 0 Then
                    sPathArq = dtFtp.Rows.Item(0).Item("DSC_CAMINHO").ToString
                    objAUX.AjeitaPath(sPathArq)
                    sPathArq = sPathArq & objSTR.RetString(sRecArq(i), ";", 1)
                Else
                    sPathArq = objSTR.RetString(sRecArq(i), ";", 1)

                End If

                ' The row index arrives as text and is converted implicitly; a non-numeric value
                ' throws and ends the whole run through the outer Catch.
                iPosArq = objSTR.RetString(sRecArq(i), ";", 2)
                ' Per-entry state is reset here; otherwise the arrays, counters and shortfall rows
                ' from the previous file would carry into this file's totals and update batch.
                faltou = False
                strFile = String.Empty
                sNumPed = String.Empty
                dtFaltaPedido.Rows.Clear()
                dQtdAtendida = 0
                dQtdNaoAtendida = 0
                dTotalAtendidos = 0
                dTotalNaoAtendidos = 0
                DrCabe = Nothing
                DrProd = Nothing
                drRoda = Nothing
                drIDE = Nothing
                aDadosProduto = Nothing
                aDadosCabecalho = Nothing
                aDadosRodape = Nothing
                iPosReg = 0
                ' Manufacturers flagged "S" use an external order program instead of file
                ' processing; this branch only launches that program and reads no file for the
                ' entry.
                If _drFabricante("FLAG_SISTEMA_PEDIDO").ToString = "S" Then
                    sRetorno = String.Empty
                    If _drFabricante("DSC_PEDIDO_PROGRAMA").ToString <> String.Empty Then
                        sPedidoPrg = _drFabricante("DSC_PEDIDO_PROGRAMA")
                        If System.IO.File.Exists(sPedidoPrg) Then
                            If _drFabricante("DSC_PARAMETRO_RECEBER").ToString <> String.Empty Then
                                sPedidoPrg = sPedidoPrg & " " & _drFabricante("DSC_PARAMETRO_RECEBER")
                            End If
                            ' Shell runs with Wait set to True and no timeout, so the form blocks
                            ' until the external program exits before the next entry starts.
                            Shell(sPedidoPrg, AppWinStyle.NormalFocus, True)
                        Else
                            sRetorno = "Programa " & _drFabricante("DSC_PEDIDO_PROGRAMA").ToString & " Não Localizado !"
                        End If
                    Else
                        sRetorno = "Não Existe Programa Configurado Para Essa Operação !"
                    End If
                    If sRetorno <> String.Empty Then
                        MessageBox.Show(sRetorno, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    'FTP a Partir da Configuração
                    If dtFtp.Rows.Count > 0 Then
                        ' FTP transfer is offered only when the remote file, user and password are
                        ' all filled; otherwise the local path is processed as it stands.
                        If dtFtp.Rows.Item(0).Item("DSC_ARQUIVO_FTP").ToString <> String.Empty _
                       AndAlso dtFtp.Rows.Item(0).Item("DSC_USUARIO").ToString <> String.Empty _
                       AndAlso dtFtp.Rows.Item(0).Item("PWD_ARQUIVO_FTP").ToString <> String.Empty Then

                            If dtFtp.Rows.Item(0).Item("TMP_COMUNICACAO").ToString <> String.Empty Then
                                ' TMP_COMUNICACAO is taken as a wait in milliseconds before the
                                ' server is contacted; a non-integer value throws into the outer
                                ' Catch.
                                Threading.Thread.Sleep(Convert.ToInt32(dtFtp.Rows.Item(0).Item("TMP_COMUNICACAO").ToString))
                            End If


                            If MessageBox.Show("Usar Comunicação Via FTP ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                                = Windows.Forms.DialogResult.Yes Then
                                ' Mode "B" is the transfer whose failure is reported as a download
                                ' not done, and that failure skips to the next entry; FLG_PASSIVE
                                ' "S" turns on passive mode.
                                If Not FtpFile("B", dtFtp.Rows.Item(0).Item("DSC_ARQUIVO_FTP"), _
                                                dtFtp.Rows.Item(0).Item("DSC_USUARIO"), _
                                                dtFtp.Rows.Item(0).Item("PWD_ARQUIVO_FTP"), sPathArq, _
                                                 dtFtp.Rows.Item(0).Item("FLG_PASSIVE") = "S") Then

                                    MessageBox.Show("Download do Arquivo " & System.IO.Path.GetFileName(sPathArq) & " Não Efetuado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Continue For
                                Else
                                    ' The inner Try stops a failure of the "C" call, which is
                                    ' reported as a failed delete, from ending the run, because
                                    ' the file has already been fetched.
                                    Try
                                        If Not FtpFile("C", dtFtp.Rows.Item(0).Item("DSC_ARQUIVO_FTP"), _
                                                    dtFtp.Rows.Item(0).Item("DSC_USUARIO"), _
                                                    dtFtp.Rows.Item(0).Item("PWD_ARQUIVO_FTP"), sPathArq, _
                                                    dtFtp.Rows.Item(0).Item("FLG_PASSIVE") = "S") Then
                                            MessageBox.Show("Não Foi Possível deletar do Arquivo " & System.IO.Path.GetFileName(sPathArq) & " do FTP !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If

                                    Catch ex As Exception
                                        MessageBox.Show(Me, ex.Message, "Erro FTP Delete", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                End If
                            End If
                        End If
                    Else
                        ' No skips this entry. Yes reaches processing only if the file exists
                        ' locally, and the layout check below also needs an FTP row.
                        If MessageBox.Show("Não Existem Dados de FTP Cadastrados. Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then
                            Continue For
                        End If
                    End If
                    '###########################
                    'Processa o Pedidos
                    '##########################
                    If System.IO.File.Exists(sPathArq) Then
                        ' The last write time is shown so the user can tell a stale file from a
                        ' fresh download before confirming.
                        If MessageBox.Show("Confirma Processamento Do Arquivo " & sPathArq & " " & System.IO.File.GetLastWriteTime(sPathArq) & " ?", "Atenção", MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            ' The layout is chosen from the grid row and the FTP configuration's
                            ' IDE_ARQUIVO_FTP. If there are no FTP rows or VerificaLayout returns
                            ' False, the entry ends here with no further message from this method.
                            If dtFtp.Rows.Count > 0 AndAlso VerificaLayout(iPosArq, dtLayout, False, dtFtp.Rows(0).Item("IDE_ARQUIVO_FTP")) Then
                                _oMsg.lblMSG.Text = "Lendo Arquivo Entrada..."
                                _oMsg.Refresh()
                                _oMsg.lblMSG.Refresh()
                                ' Layout rows are split by record type and sorted by QTA_REGISTRO
                                ' before being handed to the matching parser.
                                DrCabe = dtLayout.Select("FLAG_REGISTRO = 'C'", "QTA_REGISTRO")
                                DrProd = dtLayout.Select("FLAG_REGISTRO = 'P'", "QTA_REGISTRO")
                                drRoda = dtLayout.Select("FLAG_REGISTRO = 'R'", "QTA_REGISTRO")
                                ' drIDE holds the layout field that Identificador applies to each
                                ' line to tell its record type.
                                drIDE = dtLayout.Select("DSC_CAMPO = 'IDENTIFICADOR'")
                                If drIDE Is Nothing OrElse drIDE.Length = 0 Then
                                    MessageBox.Show("Não Foi Possível Encontrar Identificador De Registro." & vbCrLf & _
                                                    "Entre Em Contato Com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    ' Without that field no line can be classified, so the whole
                                    ' run stops, not just this entry.
                                    Receber = False
                                    Exit Function
                                End If
                                ' FileMode.Open throws if the file disappeared after the existence
                                ' check, and the outer Catch then ends the run.
                                oReader = New System.IO.StreamReader(New System.IO.FileStream(sPathArq, IO.FileMode.Open))
                                Do While Not oReader.EndOfStream
                                    sAuxRec = oReader.ReadLine
                                    ' iPosReg counts every line read, blank ones included.
                                    iPosReg += 1
                                    'Eliminando Quebra de Linhas e Registro de Fim de Arquivos
                                    If sAuxRec.Trim <> String.Empty Then

                                        ' Buscando Tipo do Registro (Inicio do Registro)
                                        Select Case Identificador(drIDE, sAuxRec)
                                            ' Each parser receives the array for its record type.
                                            ' A False return stops reading the rest of the file,
                                            ' but records already parsed are still applied below.
                                            Case "C"
                                                'Cabeçalho
                                                If Not CabeEntrada(sAuxRec, DrCabe, aDadosCabecalho) Then
                                                    Exit Do
                                                End If
                                            Case "P"

                                                'Corpo
                                                If Not CorpoEntrada(sAuxRec, DrProd, aDadosProduto) Then
                                                    Exit Do
                                                End If

                                            Case "R"
                                                If Not RodapeEntrada(sAuxRec, drRoda, aDadosRodape) Then
                                                    Exit Do
                                                End If
                                            ' Message lines lose their first and last character
                                            ' and build up in sNumPed, which is shown as the
                                            ' reason in the summary; for "MSEM ESTOQUE*",
                                            ' Substring(1, 11) keeps "SEM ESTOQUE". A
                                            ' one-character line gives a negative length and
                                            ' throws into the outer Catch.
                                            Case "M"
                                                ' Registro de Observações (mensagens)
                                                sNumPed &= sAuxRec.Substring(1, sAuxRec.Length() - 2) & vbCrLf

                                        End Select

                                    End If
                                Loop
                                ' The file is released here, before the next entry; Finally only
                                ' reaches the last reader assigned.
                                If Not oReader Is Nothing Then
                                    oReader.Close()
                                End If
                                If Not aDadosCabecalho Is Nothing Then
                                    For j As Integer = 0 To aDadosCabecalho.Length - 1
                                        With aDadosCabecalho(j)
                                            If Not .sNROPEDIDO Is Nothing AndAlso Trim(.sNROPEDIDO) <> String.Empty Then
                                                ' The order number passes through Int64 to drop
                                                ' padding, so " 000123" becomes "123". A non-numeric
                                                ' value throws into the outer Catch, and a later
                                                ' header overwrites an earlier one.
                                                strFile = CStr(Convert.ToInt64(Trim(.sNROPEDIDO)))
                                            End If
                                            If Not .sCNPJ Is Nothing AndAlso Trim(.sCNPJ) <> String.Empty Then
                                                dtLoja = New DataTable
                                                _oComando.CommandText = CommandComunicacao.DadosLojas("B")
                                                _oComando.Parameters.Clear()
                                                _oComando.Parameters.AddWithValue("@NROCNPJ", Trim(.sCNPJ))
                                                If _oAdo.GenericReadSql(dtLoja, _oComando, "Loja") Then
                                                    If dtLoja.Rows.Count > 0 Then

                                                        ' In single-store mode, a CNPJ that belongs to
                                                        ' another store asks for confirmation, and No ends
                                                        ' the whole run.
                                                        If ProPublicas.bMultiloja = False AndAlso _
                                                            dtLoja.Rows(0).Item("COD_LOJA") <> Trim(ProPublicas.sCodLoja) AndAlso _
                                                            MessageBox.Show("Cnpj Diferente do Cadastrado Para a Loja." & vbCrLf & " Continua Mesmo Assim ? ", "Atenção", _
                                                                MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                                            Receber = False
                                                            Exit Function
                                                        End If
                                                    Else
                                                        ' An unknown CNPJ also asks, but No here only leaves
                                                        ' the header loop: the checks on the remaining
                                                        ' headers are skipped and the order is still
                                                        ' processed.
                                                        If MessageBox.Show("CNPJ " & Trim(.sCNPJ) & " Não Localizado Para a Loja." & vbCrLf & _
                                                                           "Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            ' VB compares Nothing as equal to an empty string, so
                                            ' a header without a code skips this check.
                                            If .sCÓDIGO <> String.Empty Then

                                                ' Reads into sRetorno the supplier code stored under
                                                ' the keys "Loja" plus the grid row's store and
                                                ' "CodigoEnv" plus the manufacturer. A mismatch with
                                                ' the file's code asks for confirmation, and No ends
                                                ' the run.
                                                ProPublicas.Configuracao(Me, "Loja" & PedidosDataGridView.Rows(iPosArq).Cells("cod_loja").Value,
                                                                         "CodigoEnv" & _drFabricante("COD_FABRICANTE"), sRetorno,
                                                                         ProPublicas.ConfiguracaoEnum.LerTexto, "", ProPublicas.sCodLoja,
                                                                         TipoConexao.Servidor, "R")
                                                If sRetorno <> Trim(.sCÓDIGO) Then
                                                    If MessageBox.Show("Fornecedor Com Código " & Trim(.sCÓDIGO) & ", Difere do Código Informado " & sRetorno & "." & vbCrLf & "Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No Then
                                                        Receber = False
                                                        Exit Function
                                                    End If
                                                End If

                                            End If

                                        End With

                                    Next
                                End If


                                If Not aDadosRodape Is Nothing Then
                                    ' The footer supplies the order number only when no header
                                    ' gave one or it reduced to "0"; the first non-blank footer
                                    ' value is taken.
                                    If strFile = String.Empty OrElse strFile = "0" Then
                                        For j As Integer = 0 To aDadosRodape.Length - 1
                                            With aDadosRodape(j)
                                                If Not .sNROPEDIDO Is Nothing AndAlso Trim(.sNROPEDIDO) <> String.Empty Then
                                                    strFile = CStr(Convert.ToInt64(Trim(.sNROPEDIDO)))
                                                    Exit For
                                                End If
                                            End With
                                        Next
                                    End If
                                End If
                                ' As a last resort, the third piece of the entry is used.
                                If strFile = String.Empty Then
                                    strFile = objSTR.RetString(sRecArq(i), ";", 3)

                                End If
                                If strFile <> String.Empty Then
                                    ' A file with no product records, or with no order number at
                                    ' all, leads to no update and no message.
                                    If aDadosProduto IsNot Nothing Then
                                        _oComando.CommandText = String.Empty
                                        ' The order is found by the grid row's store, the
                                        ' manufacturer and the resolved number, and only the first
                                        ' row's IDE_PEDIDO is used.
                                        _oComando.CommandText = CommandComunicacao.SelecionaPedido(PedidosDataGridView.Rows(iPosArq).Cells("COD_LOJA").Value, _drFabricante("COD_FABRICANTE"), strFile)
                                        If _oAdo.GenericReadSql(dtPedido, _oComando, "Pedido") AndAlso _
                                                dtPedido.Rows.Count > 0 Then
                                            ' Updates are collected in sCmdUpd and run after the
                                            ' loop, so an exit inside the loop leaves this order
                                            ' unchanged.
                                            sCmdUpd = String.Empty
                                            _oMsg.lblMSG.Text = "Atualizando Produto..."
                                            _oMsg.Refresh()
                                            _oMsg.lblMSG.Refresh()
                                            For k As Integer = 0 To aDadosProduto.Length - 1
                                                With aDadosProduto(k)
                                                    If .sCodProduto Is Nothing Then .sCodProduto = String.Empty
                                                    If .sCodAlternativo Is Nothing Then .sCodAlternativo = String.Empty
                                                    ' A product with neither code cannot be matched, so
                                                    ' the run stops before this order is touched.
                                                    If .sCodProduto = String.Empty AndAlso .sCodAlternativo = String.Empty Then
                                                        MessageBox.Show("Produto Sem Código Alternativo e Código Interno.Verifique Layout de Entrada !",
                                                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                        Exit Function
                                                    End If


                                                    _oComando.CommandText = CommandComunicacao.Pedido_Produto(dtPedido.Rows(0).Item("IDE_PEDIDO"), .sCodProduto, .sCodAlternativo.ToString)
                                                    dtProduto = New DataTable
                                                    Dim bOk As Boolean = False

                                                    ' A match needs a row with QTD above zero; the first
                                                    ' attempt uses the codes as text.
                                                    If _oAdo.GenericReadSql(dtProduto, _oComando, "Produto") AndAlso dtProduto.Rows.Count > 0 AndAlso dtProduto.Rows(0).Item("QTD") > 0 Then
                                                        bOk = True
                                                    Else
                                                        If Not .sCodProduto.Trim = String.Empty Then
                                                            Dim lCodProduto As Long
                                                            Dim bNumerico As Boolean = Long.TryParse(.sCodProduto, lCodProduto)
                                                            ' The retry parses the code as Long, so "000456" is
                                                            ' matched as 456. On success the code is rewritten
                                                            ' to "456", so the update batch uses that form.
                                                            If bNumerico Then _oComando.CommandText = CommandComunicacao.Pedido_Produto(dtPedido.Rows(0).Item("IDE_PEDIDO"), lCodProduto, .sCodAlternativo)
                                                            dtProduto = New DataTable
                                                            If bNumerico AndAlso _oAdo.GenericReadSql(dtProduto, _oComando, "Produto") AndAlso dtProduto.Rows.Count > 0 AndAlso dtProduto.Rows(0).Item("QTD") > 0 Then
                                                                bOk = True
                                                                .sCodProduto = Convert.ToInt64(.sCodProduto)
                                                            ElseIf MessageBox.Show(Me, "Produto de Código " & .sCodProduto & " Não Localizado !" & vbCrLf & "Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                                                Exit Function
                                                            End If
                                                        ElseIf Not .sCodAlternativo.Trim = String.Empty Then
                                                            If MessageBox.Show(Me, " Produto de Código Alternativo " & .sCodAlternativo & " Não Localizado !" & vbCrLf & " Continua Mesmo Assim ?", " Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                                                Exit Function
                                                            End If
                                                        Else
                                                            ' A code made only of spaces passes the earlier
                                                            ' emptiness check and ends up in this branch.
                                                            If MessageBox.Show(Me, "Produto sem Código." & vbCrLf & "Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                                                Exit Function
                                                            End If
                                                        End If

                                                    End If
                                                    If bOk Then
                                                        .dQtdPedido = dtProduto.Rows(0).Item("QTD")
                                                        ' Missing quantities are derived from the ordered
                                                        ' quantity. With 10 ordered, 7 served and 0
                                                        ' unserved, unserved becomes 3. With 10 ordered, 0
                                                        ' served and 4 unserved, served becomes 6. If both
                                                        ' are 0, the result is 0 served and 10 unserved.
                                                        If .dQtdNaoAtendida <= 0 AndAlso .dQtdPedido > 0 Then
                                                            .dQtdNaoAtendida += .dQtdPedido - .dQtdAtendido
                                                        End If
                                                        If .dQtdAtendido = 0 AndAlso .dQtdNaoAtendida > 0 AndAlso .dQtdPedido > 0 Then
                                                            .dQtdAtendido = .dQtdPedido - .dQtdNaoAtendida
                                                        End If
                                                        ' The dTotal values sum units, while dQtdAtendida
                                                        ' and dQtdNaoAtendida count products, so one product
                                                        ' can count toward both.
                                                        dTotalAtendidos += .dQtdAtendido
                                                        dTotalNaoAtendidos += .dQtdNaoAtendida
                                                        If .dQtdAtendido > 0 Then
                                                            dQtdAtendida += 1
                                                        End If
                                                        If .dQtdNaoAtendida > 0 Then
                                                            dQtdNaoAtendida += 1
                                                            ' Each unserved product becomes a shortfall row,
                                                            ' with its unserved quantity as the quantity to
                                                            ' order again.
                                                            dtFaltaPedido.Rows.Add(dtProduto.Rows(0).Item("COD_PRODUTO"), _
                                                                                   .dQtdNaoAtendida.ToString.Replace(",", "."), dtProduto.Rows(0).Item("DSC_PRODUTO"), _
                                                                                   dtProduto.Rows(0).Item("VALOR_COMPRA").ToString.Replace(",", "."), _
                                                                                   dtProduto.Rows(0).Item("QTA_EMBALAGEM").ToString.Replace(",", "."))
                                                        End If

                                                        ' Statements are joined with line breaks and sent as
                                                        ' a single command.
                                                        sCmdUpd = sCmdUpd & CommandComunicacao.Atualiza_Produto(.sCodProduto, dtPedido.Rows(0).Item("IDE_PEDIDO"),
                                                                                                                    .dQtdAtendido, .dQtdNaoAtendida, strFile,
                                                                                                                    .sCodAlternativo, PedidosDataGridView.Rows(iPosArq).Cells("COD_LOJA").Value,
                                                                                                                    _drFabricante("COD_FABRICANTE")) & vbCrLf
                                                    Else
                                                        ' This also appears after any "continue" answer, so
                                                        ' the product is reported and left out.
                                                        MessageBox.Show(Me, "Produto " & .sCodProduto & " Não Localizado no Pedido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    End If

                                                End With

                                            Next
                                            ' An empty batch means no product matched; the run
                                            ' stops and returns the value already reached.
                                            If sCmdUpd = String.Empty Then
                                                MessageBox.Show(Me, "Não Existem Dados de Atualização do Pedido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                Exit Function
                                            Else
                                                _oComando.CommandText = sCmdUpd
                                                If _oAdo.GenericExecSqlNonQuery(_oComando) Then
                                                    With PedidosDataGridView.Rows(iPosArq)
                                                        _oMsg.lblMSG.Text = "Atualizando Pedido..."
                                                        _oMsg.Refresh()
                                                        _oMsg.lblMSG.Refresh()
                                                        'Atualiza Comunicação
                                                        _oComando.CommandText = CommandComunicacao.Atualiza_Comunicação("R", .Cells("COD_LOJA").Value, .Cells("IDE_PEDIDO").Value, .Cells("COD_RELACIONA").Value)
                                                        ' The grid row's communication is marked "R" only
                                                        ' after the product batch succeeds. If this marking
                                                        ' fails, the shortfall step is skipped, but the
                                                        ' summary still shows and the result is True.
                                                        If _oAdo.GenericExecSqlNonQuery(_oComando) Then
                                                            _oMsg.lblMSG.Text = "Verificando Faltas..."
                                                            _oMsg.Refresh()
                                                            _oMsg.lblMSG.Refresh()
                                                            dtPedido = New DataTable
                                                            ' Produto_Falta builds its query from the order id
                                                            ' and the shortfall rows collected so far; each row
                                                            ' it returns is added with QTD_PEDIDA as the
                                                            ' quantity.
                                                            _oComando.CommandText = CommandComunicacao.Produto_Falta(PedidosDataGridView.Rows(iPosArq).Cells("IDE_PEDIDO").Value, dtFaltaPedido)
                                                            If _oAdo.GenericReadSql(dtPedido, _oComando, "Falta") AndAlso dtPedido.Rows.Count > 0 Then
                                                                For j As Integer = 0 To dtPedido.Rows.Count - 1
                                                                    With dtPedido.Rows(j)
                                                                        dtFaltaPedido.Rows.Add(.Item("COD_PRODUTO"), .Item("QTD_PEDIDA").ToString.Replace(",", "."), _
                                                                                               .Item("DSC_PRODUTO"), .Item("VALOR_COMPRA").ToString.Replace(",", "."), .Item("QTA_EMBALAGEM").ToString.Replace(",", "."))
                                                                    End With
                                                                Next
                                                            End If
                                                            ' A follow-up order for the store is created only
                                                            ' when at least one shortfall row exists.
                                                            If dtFaltaPedido.Rows.Count > 0 Then
                                                                InsertPedido(dtFaltaPedido, PedidosDataGridView.Rows(iPosArq).Cells("COD_LOJA").Value)
                                                            End If
                                                        End If

                                                    End With
                                                    FechaShow(_oMsg)
                                                    ' The summary uses the counters reset at the start
                                                    ' of the entry, with the message-record text as the
                                                    ' reason.
                                                    MessageBox.Show("Entrada Do Pedido " & strFile & "." & vbCrLf & "Quantidade De Produto Atendido(s) " & dQtdAtendida & _
                                                     vbCrLf & "Quantidade De Produto Não Atendido(s) " & dQtdNaoAtendida & _
                                                     vbCrLf & "Quantidade De Itens Atendido(s) " & dTotalAtendidos & _
                                                     vbCrLf & "Quantidade De Itens Não Atendido(s) " & dTotalNaoAtendidos & vbCrLf & "Motivo " & sNumPed, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    Receber = True
                                                Else
                                                    ' A failed batch leaves the communication status and
                                                    ' the result unchanged.
                                                    FechaShow(_oMsg)
                                                    MessageBox.Show("Não Foi Possível Finalizar a Entrada dos Produtos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                End If
                                            End If

                                        Else

                                            ' Reached when the order lookup fails or returns no
                                            ' rows.
                                            FechaShow(_oMsg)
                                            MessageBox.Show("Não Foi Possível Encontrar o Número do Pedido " & strFile & " da Loja " & PedidosDataGridView.Rows(iPosArq).Cells("COD_LOJA").Value & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    End If
                                End If


                            End If


                        End If
                    End If

                End If
            Next i

        Catch ex As Exception
            ' Any exception, including the conversion and index errors noted above, ends the whole
            ' loop.
            Receber = False
            MessageBox.Show(ex.Message, "Erro Receber", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every exit, Exit Function included, closing a reader left open by an
            ' exception and the progress alert.
            If oReader IsNot Nothing Then oReader.Close()
            FechaShow(_oMsg)
        End Try

    End Function
#End Region

End Class
