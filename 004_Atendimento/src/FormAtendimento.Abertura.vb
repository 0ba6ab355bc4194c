' Startup and saving for the service form. The Load handler reads flags from online.ini and the
' station settings, opens the local database, adapts buttons to the company branch, clears the
' screen and shows FormInfo modally, copying its choices into form fields. It then asks for a
' seller in a loop and reads the quantity and value limits from ellevan.ini. Shown runs after
' Load, checks the connection again and loads the value-change, barcode, stock, discount,
' technical description and loyalty settings. GravaOrcamento builds one batched SQL text on the
' shared _oComandoLocal and runs it in a single call.
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports System.Drawing.Printing
Imports Almevik
Imports Almevik.ProVendas
Imports Integracao
Imports PBM
Imports Almevik.ProIdentificacao
Imports ImpressoraFiscal
Imports clsTEF
Imports Almevik.ProPublicas
Imports PDVVUF
Imports clsBarrasQrCode

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form

#Region " Variaveis Internas "

    'Variaveis Publicas do Obj

#End Region

#Region " Controles "

#End Region

#Region " Metodos Locais "

    ''' <summary>
    ''' strLocal names the current stage so that the Catch message shows where Load failed. The
    ''' Finally block still runs after an early Return or an exception.
    ''' </summary>
    Private Sub FormAtend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim x_form As FormInfo
        Dim strAux As String = New String(String.Empty)
        Dim strAux1 As String = New String(String.Empty)
        Dim RetPadrao As String = New String(String.Empty)
        Dim strAux2 As String = New String(String.Empty)
        Dim strAux3 As String = New String(String.Empty)
        Dim strPesquisa As String = New String(String.Empty)
        Dim strLocal As String = New String(String.Empty)

        Try

            ' Each setting is preset before its read, so the preset acts as the default when the
            ' read leaves the variable unchanged.
            strAux = "N"
            _sAltProdVen = "N"
            objINI.VarIni("Atendimento", "Debug", strAux, CurDir() & "\online.ini", "RW")
            objINI.VarIni("Atendimento", "Altera Produto Vendedor", _sAltProdVen, CurDir() & "\online.ini", "RW")
            ' Debug is on only for "S" in any case; an empty value or any other text turns it off.
            _bDebug = strAux.ToUpper = "S"
            ' An empty value becomes "N" and the result is uppercased, so later checks can compare
            ' against uppercase letters only.
            If _sAltProdVen = String.Empty Then _sAltProdVen = "N"

            _sAltProdVen = _sAltProdVen.ToUpper()

            strPesquisa = "S"
            Configuracao(Nothing, "ORCAMENTO", "PESQUISA ORCAMENTO", strPesquisa, ProPublicas.ConfiguracaoEnum.Estacao, String.Empty, sCodLoja, , "R")
            ' An empty value is treated as "S", so only an explicit non-S value turns quote search
            ' off.
            If strPesquisa = String.Empty Then strPesquisa = "S"
            _bPesquisa = strPesquisa.ToUpper = "S"

            'Versão 3.00 
            If sWinDir = "" Then
                ' sWinDir is filled only when empty. It is joined directly to "ellevan.ini"
                ' further down, so it must end with a path separator.
                objAUX.GetWindowsDir(sWinDir, "")   ' "c:\windows\"
            End If

            Text = "Atendimento - " & _sVersao

            strLocal = "CONECTAR"

            ' Without a local connection, _bFecha is set and Sair is called before any screen
            ' setup or dialog.
            If Not ConectarLocal(_oComandoLocal) Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bFecha = True
                Sair()
                Return
            End If

            strLocal = "RAMO"
            ' Branch "M" shows the Substance button and the PBM controls. Any other branch shows
            ' the Detail button, disables F10 and hides the PBM button.
            If drEmpresa.Item("COD_RAMO").ToString.ToUpper = "M" Then
                SubsDetalheButton.Text = "&Substância"
                SubsDetalheButton.Image = My.Resources.tubo1
                PbmButton.Visible = True
                PbmLabel.Visible = True
                PbmButton.Visible = True
                PbmLabel.Visible = True
            Else
                SubsDetalheButton.Text = "&Detalhe"
                SubsDetalheButton.Image = My.Resources.det1
                F10Button.Enabled = False
                PbmButton.Visible = False
            End If

            strLocal = "TRUNCA"
            ' Truncation is on unless FLG_ARREDONDAMENTO is exactly "S" after trimming and
            ' uppercasing, so an empty flag also truncates.
            _bTrunca = Trim(drEmpresa.Item("FLG_ARREDONDAMENTO").ToString.ToUpper) <> "S"

            strLocal = "LIMPEZA"

            LimpaTela(True, True)

            strLocal = "FORMINFO"

            ' The dialog is modal, so the fields below are read only after it closes. _bF4 follows
            ' the quantity-entry choice. CInt on sImpressao throws for non-numeric text, which the
            ' Catch reports as "(FORMINFO)".
            x_form = New FormInfo()
            x_form.ShowDialog(Me)
            _bCartaoOrcamento = x_form._strInfo.bACartao
            _bEntrega = x_form._strInfo.bEntrega
            _bDigitaQtd = x_form._strInfo.bDigitaQtd
            _bF4 = _bDigitaQtd
            _bIdentificaClien = x_form._strInfo.bIdentifica
            _iColImpressao = CInt(x_form._strInfo.sImpressao)
            _bPagamento = x_form._strInfo.bPagamento
            _bPrazoPagto = x_form._strInfo.bPrzPagamento
            _bPrazoEntrega = x_form._strInfo.bPrzEntrega
            _strInfo = x_form._strInfo

            strLocal = "TERMINAL"
            ' Only the first terminal row is kept. With no rows, or a null array, _drTerminal
            ' keeps whatever it held before.
            If Not (x_form._strInfo.drTerminal Is Nothing) Then
                If x_form._strInfo.drTerminal.Count > 0 Then _drTerminal = x_form._strInfo.drTerminal(0)
            End If

            strLocal = "ATIVA BOTÃO"
            ' Actions stay disabled until a seller is chosen; F3 and F9 are switched off on top of
            ' what AtivaBotoes does.
            AtivaBotoes(False)

            F3Button.Enabled = False
            F9Button.Enabled = False

            strLocal = "VENDEDOR"
            ' AlteraVendedor is asked again until it returns True. If it fails while _bCancelClose
            ' is False, the form is closed and the loop ends. If _bCancelClose is True, the prompt
            ' repeats.
            Do While Not AlteraVendedor(True, 560, drEmpresa.Item("COD_USUARIO").ToString.Trim(), True)
                If Not _bCancelClose Then
                    Sair()
                    Exit Do
                End If
            Loop

            strLocal = "ATEND INI"
            ' The default holds four semicolon-separated values, but only positions 1 and 2 are
            ' used here. For example, "50;abc;100000;1;" gives _dQtdConfig 50, and _dValorConfig
            ' falls back to 1000.
            strAux = "100;1000;100000;1;"
            objINI.VarIni("ATENDIMENTO", "QTDE VALOR TOTAL PESO", strAux, sWinDir & "ellevan.ini", "RW")

            strAux1 = objSTR.RetString(strAux, ";", 1)
            If Not IsNumeric(strAux1) Then strAux1 = "100"
            _dQtdConfig = Convert.ToDecimal(strAux1)

            strAux2 = objSTR.RetString(strAux, ";", 2)
            If Not IsNumeric(strAux2) Then strAux2 = "1000"
            _dValorConfig = Convert.ToDecimal(strAux2)

            ' Focus goes to the sale number box when it is enabled, otherwise to product entry.
            If NroVendaTextBox.Enabled Then
                NroVendaTextBox.Select()
            Else
                ProdutoTextBox.Select()
            End If


        Catch ex As Exception
            MessageBox.Show(Me, "(" & strLocal & ") " & ex.Message, "Erro FormAtend_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The handler is called with Nothing as its event arguments even on failure or early
            ' exit, so it must cope with a null e.
            ProdutoDataGridView_RowsAdded(sender, Nothing)
        End Try
    End Sub

    Private Sub FormAtend_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim bQtdChar As Boolean = False

        Try
            If ProdutoDataGridView.ColumnCount > 0 Then
                Dim iCol As Integer
                If ProdutoDataGridView.Rows.Count > 0 Then
                    For iCol = 0 To ProdutoDataGridView.Rows.Count - 1
                        If ProdutoDataGridView.Rows(iCol).Cells(7).Value = "C" Then
                            bQtdChar = True
                            Exit For
                        End If
                    Next
                End If

                ' The grid is resized and the total labels redrawn only when the grid has columns.
                SizeGrid(ProdutoDataGridView, False)
                LabelTotais()
            End If

            ' Height is compared with the string "700" through implicit conversion. At exactly 700
            ' neither branch runs, so the current logo and label state stays. The visibility
            ' checks stop the controls being reset on every resize step.
            If Me.Size.Height > "700" AndAlso Not LogoPictureBox.Visible Then
                LogoPictureBox.Visible = True
                Label11.Visible = False
            ElseIf Me.Size.Height < "700" AndAlso LogoPictureBox.Visible Then
                LogoPictureBox.Visible = False
                Label11.Visible = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAtend_Resize", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormAtend_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim strAux As String = New String(String.Empty)
        Dim strAux1 As String = New String(String.Empty)
        Dim strAux2 As String = New String(String.Empty)
        Dim strAux3 As String = New String(String.Empty)

        Try

            ' The connection is checked again here, with the same message and shutdown as in Load.
            If Not ConectarLocal(_oComandoLocal) Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bFecha = True
                Sair()
                Return
            End If

            ' Preset to "N". If() guards against a Nothing result before trimming. Value changes
            ' are allowed for "S" or "A".
            _sAlteraValorInf = "N"
            Configuracao(Me, "VALOR", "ALTERACAO DE VALOR", _sAlteraValorInf, ProPublicas.ConfiguracaoEnum.SimNao, String.Empty, sCodLoja, , "RW")
            _sAlteraValorInf = (If(_sAlteraValorInf, "N").ToString.Trim.ToUpper)
            _bAlteracaoValor = _sAlteraValorInf = "S" OrElse _sAlteraValorInf = "A"

            Configuracao(Nothing, "CODIGO DE BARRA", "TIPO DE BARRA", _sBarra, ProPublicas.ConfiguracaoEnum.Estacao, String.Empty, sCodLoja, , "R")

            ' "N" sets _bSemEstoque and "P" sets _bSemEstPsi. Any other value, such as "S", leaves
            ' both False.
            strAux = "N"
            Configuracao(Nothing, "GERAL", "ATENDIMENTO SEM ESTOQUE", strAux, ProPublicas.ConfiguracaoEnum.Estacao, String.Empty, sCodLoja, , "RW")
            _bSemEstoque = strAux.ToUpper = "N"
            _bSemEstPsi = strAux.ToUpper = "P"

            Configuracao(Nothing, "DESCONTO", "Limitador de Desconto Sobre Custo", strAux1, ProPublicas.ConfiguracaoEnum.SimNao, String.Empty, sCodLoja, , "R")
            ' strAux1 still holds its empty initial value, so a setting that is not found leaves
            ' this limit off.
            _bDescCusto = strAux1.ToUpper = "S"

            ' The variable is cleared so that the "S"/"N" read above cannot leak into the margin.
            ' A value that fails TestNumeroInt, for example "abc", gives a margin of 0.
            strAux1 = String.Empty
            Configuracao(Nothing, "DESCONTO", "Margem Sobre Custo", strAux1, ProPublicas.ConfiguracaoEnum.SimNao, String.Empty, sCodLoja, , "R")
            If objAUX.TestNumeroInt(strAux1) Then
                _dDescMargem = Convert.ToDecimal(strAux1)
            Else
                _dDescMargem = 0
            End If

            Configuracao(Nothing, "DESCONTO", "Exeto para Linhas", _sDescLinha, ProPublicas.ConfiguracaoEnum.SimNao, String.Empty, sCodLoja, , "R")

            strAux2 = "N"
            Configuracao(Me, "GERAL", "Descricao Tecnica", strAux2, ProPublicas.ConfiguracaoEnum.SimNao, String.Empty, sCodLoja, , "R")
            _bTecnica = strAux2.ToUpper = "S"

            Configuracao(Nothing, "Fidelidade", "Tipo", _strFidel.sTipo, ProPublicas.ConfiguracaoEnum.SimNao, String.Empty, sCodLoja, , "RW")
            Configuracao(Nothing, "Fidelidade", "Pasta", _strFidel.sPasta, ProPublicas.ConfiguracaoEnum.SimNao, String.Empty, sCodLoja, , "RW")
            ' An empty loyalty folder defaults to BRPOUPA under the current directory, and
            ' AjeitaPath is then applied with "\" as the separator.
            If _strFidel.sPasta = String.Empty Then _strFidel.sPasta = CurDir() & "\BRPOUPA\"
            objAUX.AjeitaPath(_strFidel.sPasta, "\")
            Configuracao(Nothing, "Fidelidade", "CODIGO", _strFidel.sCodigo, ProPublicas.ConfiguracaoEnum.SimNao, String.Empty, sCodLoja, , "RW")
            ' The local address is set before the read so that it is the URL kept when no
            ' configured value replaces it.
            _strFidel.sUrl = ("127.0.0.1:8000")
            Configuracao(Nothing, "Fidelidade", "URL", _strFidel.sUrl, ProPublicas.ConfiguracaoEnum.SimNao, String.Empty, sCodLoja, , "RW")

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAtend_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False without a message when the struct fill or the item update fails, because Exit
    ''' Function leaves the Boolean at its default. Returns False with a message when the batch
    ''' fails. Any exception is rethrown with the message prefixed by "Erro GravaOrcamento".
    ''' </summary>
    Private Function GravaOrcamento(ByVal sStatus As String) As Boolean
        Dim CodBanco As String = New String(String.Empty)
        Dim DtaCheque As String = New String(String.Empty)
        Dim NomeCartao As String = New String(String.Empty)
        Dim strDtaCartao As String = New String(String.Empty)
        Dim NroCartao As String = New String(String.Empty)
        Dim NroAutoriza As String = New String(String.Empty)
        Dim CodCliente As String = New String(String.Empty)
        Dim NroCPFCNPJ As String = New String(String.Empty)

        Try
            Dim bRetorno As Boolean = False

            Dim i As Integer
            Dim iNroPrc As Integer
            Dim iNroDiaPrc As Integer
            Dim dVlrDesconto As Decimal

            Dim Troco As Decimal

            ' Blank discount boxes become "0" so that FormatDec and CDec get a number. The item
            ' discount box is then replaced by the formatted total discount.
            If PerDescTextBox.Text.Trim = String.Empty Then PerDescTextBox.Text = "0"
            If PerDescTotTextBox.Text.Trim = String.Empty Then PerDescTotTextBox.Text = "0"

            PerDescTextBox.Text = objAUX.FormatDec(PerDescTotTextBox.Text, 2, True)

            Dim dPerDescontoTotal As Decimal = CDec(PerDescTotTextBox.Text)

            ' The order matters: _strOrcamento is filled from the screen with sStatus first, then
            ' handed with the grid and the item and PBM structures to AtualizaOrcamento. Nothing
            ' is sent to the database until the single execution at the end.
            If Not AlimentaStructOrcamento(_strOrcamento, sStatus) Then
                Exit Function
            End If

            ' Versão 2.0 - Inserido o parámetro PBM 
            If Not FuncoesClass.AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, -1, _sComanda, String.Empty, False) Then
                Exit Function
            End If

            With _oComandoLocal
                ' CommandText is replaced here, not appended, which drops any earlier text on the
                ' shared command. The four parameters are cleared and re-added, and every
                ' statement appended later shares them.
                .CommandText = ComandoClass.UpdateOrcamentoFinaliza(_strOrcamento)
                .CommandText &= ComandoClass.UpdateEntregas(_strEntrega, _strOrcamento)
                With .Parameters
                    .Clear()
                    .AddWithValue("@NROORCAMENTO", _strOrcamento.sNRO_ORCAMENTO)
                    .AddWithValue("@DTAORCAMENTO", _strOrcamento.sDTA_ORCAMENTO)
                    .AddWithValue("@CODLOJA", _strOrcamento.sCOD_LOJA)
                    .AddWithValue("@NROCOMANDA", _sComanda)
                End With
            End With

            ' Existing payments for the quote are deleted, then each payment row is inserted with
            ' sequence i + 1. Card and cheque details are reset on each pass, so values from one
            ' row do not carry into the next.
            If _dtPagamento.Rows.Count > 0 Then
                With _strOrcamento
                    _oComandoLocal.CommandText &= ComandoClass.DeletaPagto(.sNRO_ORCAMENTO, .sCOD_LOJA, .sDTA_ORCAMENTO)
                End With

                i = 0
                Do While i <= _dtPagamento.Rows.Count - 1

                    NomeCartao = String.Empty
                    strDtaCartao = "19000101"
                    NroCartao = String.Empty
                    NroAutoriza = String.Empty
                    NroCPFCNPJ = String.Empty
                    CodCliente = String.Empty
                    dVlrDesconto = 0
                    iNroPrc = 0
                    iNroDiaPrc = 0

                    ' Change is written only on the first payment. For example, three payments get
                    ' sequences 1, 2 and 3, and only sequence 1 carries _dTroco.
                    If i = 0 Then
                        Troco = _dTroco
                    Else
                        Troco = 0
                    End If

                    With _dtPagamento.Rows(i)
                        ' Code "2" takes its details from the first cheque row only and writes
                        ' COD_BANCO back into this payment row's COD_RELACIONADO. Code "3" takes
                        ' the first card whose COD_CARTAO matches COD_RELACIONADO. Other codes are
                        ' inserted with the defaults set above.
                        Select Case .Item("COD_MEIO_PAGAMENTO")
                            Case "2"
                                If _dtCheque.Rows.Count > 0 Then
                                    .Item("COD_RELACIONADO") = _dtCheque.Rows(0).Item("COD_BANCO")
                                    iNroPrc = _dtCheque.Rows(0).Item("QTD_CHEQUES")
                                    strDtaCartao = _dtCheque.Rows(0).Item("DTA_CHEQUE").ToString
                                    NroCartao = _dtCheque.Rows(0).Item("NRO_AGENCIA").ToString
                                    NroAutoriza = _dtCheque.Rows(0).Item("NRO_CHEQUE").ToString

                                    CodCliente = _dtCheque.Rows(0).Item("COD_CLIENTE").ToString
                                    NroCPFCNPJ = _dtCheque.Rows(0).Item("NRO_CPFCNPJ").ToString
                                End If

                                ' Versão 2.0
                            Case "3"
                                If _dtCartao.Rows.Count > 0 Then
                                    Dim drCartao As DataRow() = _dtCartao.Select("COD_CARTAO = '" & .Item("COD_RELACIONADO") & "'")
                                    If drCartao.Count > 0 Then
                                        NomeCartao = drCartao(0).Item("DSC_CARTAO")
                                        strDtaCartao = drCartao(0).Item("DTA_CARTAO")
                                        NroCartao = drCartao(0).Item("NRO_CARTAO")
                                        NroAutoriza = drCartao(0).Item("NRO_AUTORIZA")
                                        dVlrDesconto = drCartao(0).Item("VLR_DESCONTO")
                                        iNroPrc = drCartao(0).Item("QTD_PARCELA")
                                        iNroDiaPrc = drCartao(0).Item("NRO_DIAPRC")
                                    End If
                                End If
                                ' Versão 2.0
                        End Select

                        'Versão 3.00 trkco
                        _oComandoLocal.CommandText &= ComandoClass.InserirPagto(_strOrcamento.sNRO_ORCAMENTO,
                                                                                _strOrcamento.sCOD_LOJA,
                                                                                _strOrcamento.sDTA_ORCAMENTO,
                                                                                i + 1,
                                                                                .Item("COD_MEIO_PAGAMENTO"),
                                                                                .Item("VLR_PAGAMENTO"),
                                                                                .Item("STS_PAGAMENTO"),
                                                                                .Item("COD_RELACIONADO"),
                                                                                .Item("FLG_RELACIONADO"),
                                                                                dVlrDesconto,
                                                                                NomeCartao,
                                                                                NroCartao,
                                                                                NroAutoriza,
                                                                                strDtaCartao,
                                                                                iNroPrc,
                                                                                iNroDiaPrc,
                                                                                NroCPFCNPJ,
                                                                                CodCliente,
                                                                                Troco
                                                                               )
                    End With
                    ' A manual counter walks the rows, and each pass appends one insert statement
                    ' to the batch.
                    i = i + 1

                Loop
            End If

            'Se Crediario, gera parcelas 
            If _dtCrediario.Rows.Count > 0 Then

                With _strOrcamento
                    _oComandoLocal.CommandText &= ComandoClass.DeletaCrediario(.sNRO_ORCAMENTO, .sCOD_LOJA, .sDTA_ORCAMENTO)
                    With _dtCrediario.Rows(0)
                        _oComandoLocal.CommandText &= ComandoClass.InserirCrediario(_strOrcamento.sNRO_ORCAMENTO,
                                                    _strOrcamento.sCOD_LOJA,
                                                    _strOrcamento.sDTA_ORCAMENTO,
                                                    CInt(.Item("NRO_PARCELA")),
                                                    CDec(.Item("VLR_FINAL")),
                                                    CDec(.Item("VLR_PARCELA")),
                                                    CStr(.Item("DSC_TEXTO")),
                                                    CInt(.Item("NRO_INICIAL")),
                                                    CInt(.Item("QTD_PERIODO")))

                    End With

                End With

            End If

            ' All statements built above run in this one call, so the finalize, delivery, payment
            ' and crediario changes are sent together.
            bRetorno = _oAdo.GenericExecSqlNonQuery(_oComandoLocal,
                                                    False,
                                                    False,
                                                    True, True)

            If Not bRetorno Then
                MessageBox.Show(Me, "Não Foi Possível Gravar Orçamento.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Return bRetorno

        Catch ex As Exception
            ' The caller gets a new exception holding only the prefixed message text.
            Throw New Exception("Erro GravaOrcamento" & ControlChars.NewLine & ex.Message)
        End Try
    End Function


#End Region

End Class
