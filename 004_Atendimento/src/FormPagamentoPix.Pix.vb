' Collects the payment for a sale, return or customer settlement, with Pix as one of seven payment
' means. On load, the form maps each payment text box to its payment code, reads flags from
' configuration and the "online.ini" file, and merges credit instalments into the payment table.
' PixPayLoad builds a static Pix BR Code payload field by field with PixGetFormat, then shows it
' as a QR code in a modal dialog. StringPagamento turns the payment rows into one string of insert
' and cash-update commands, and Soma totals the seven text boxes.
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Conexao.GenericCommand
Imports Almevik.ProClass
Imports Almevik.ProPublicas
Imports Almevik.ClassEstrutura
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Partial Public Class FormPagamentoPix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each step expects the one before it: the text-box lists are built before InicializaTela
    ''' runs, and the connection is opened before the credit rows are merged into _dtPagto. Any
    ''' exception is shown in a message box and the form stays open.
    ''' </summary>
    Private Sub FormPagamento_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sDebug As String = String.Empty
        Try
            bShow = False
            bValidandoPagamento = False
            Publicas._bPopKeyAll = True
            ' Pairs each text box with its payment code and screen constant, so later code can
            ' find the payment mean for a given box.
            oTextBoxes2 = New List(Of clsTextBox) From {
                    New clsTextBox With {.oText = DinheiroTextBox, .sMeioPgto = MeioPagamento.Dinheiro, .sPagtoTela = tbDinheiro},
                    New clsTextBox With {.oText = ChequeTextBox, .sMeioPgto = MeioPagamento.Cheque, .sPagtoTela = tbCheque},
                    New clsTextBox With {.oText = CartaoTextBox, .sMeioPgto = MeioPagamento.Cartao, .sPagtoTela = tbCartao},
                    New clsTextBox With {.oText = CartaoOnTextBox, .sMeioPgto = MeioPagamento.TEF, .sPagtoTela = tbCartaoOn},
                    New clsTextBox With {.oText = PrazoTextBox, .sMeioPgto = MeioPagamento.Prazo, .sPagtoTela = tbPrazo},
                    New clsTextBox With {.oText = OutrosTextBox, .sMeioPgto = MeioPagamento.Outros, .sPagtoTela = tbOutros},
                    New clsTextBox With {.oText = PixTextBox, .sMeioPgto = MeioPagamento.Pix, .sPagtoTela = tbPix}}
            oTextBoxes = New List(Of TextBox) From {DinheiroTextBox, ChequeTextBox, CartaoTextBox, CartaoOnTextBox, PrazoTextBox, OutrosTextBox, PixTextBox}

            InicializaTela()

            FuncoesClass._sObservacaoAPrazo = String.Empty
            _bSair = False
            sDebug = "N"
            ' "N" is preset so that debug stays off when the INI key is missing, since the flag is
            ' only on for "S" in any letter case.
            objINI.VarIni("CheckOut", "Debug", sDebug, CurDir() & "\online.ini", "RW")
            _bDebug = CType(sDebug.ToUpper() = "S", Boolean)
            'Grava flag se o cartao sera quitado automaticamente
            Configuracao(Me, "FINANCEIRO", "Cartao Quitado Automaticamente", _sCarAut, ConfiguracaoEnum.Estacao, String.Empty, sCodLoja, TipoConexao.Local)
            ' A blank setting is stored as "N" and any other value is upper-cased, so later
            ' comparisons can use capital letters only.
            If _sCarAut.Trim() = String.Empty Then
                _sCarAut = "N"
            Else
                _sCarAut = _sCarAut.ToUpper()
            End If

            Try
                If _oComando.Connection Is Nothing OrElse _oComando.Connection.state = ConnectionState.Closed Then
                    FuncoesClass.ConectarLocal(_oComando)
                End If
            Catch ex As Exception
                FuncoesClass.ConectarLocal(_oComando)
            End Try

            ' Folds the credit instalments into _dtPagto so that each payment code appears at most
            ' once there.
            If Not oCrediarioAuxiliar Is Nothing AndAlso oCrediarioAuxiliar.Rows.Count > 0 Then

                Dim dtAux As DataTable
                Dim drAux As DataRow = Nothing

                dtAux = oCrediarioAuxiliar.Clone
                dtAux = oCrediarioAuxiliar.Copy
                ' Each pass takes the payment code of the first remaining row, handles it, then
                ' deletes every row with that code. AcceptChanges removes the deleted rows, so the
                ' loop ends when the copy is empty. For example, rows with codes 01, 01, 03 take
                ' two passes.
                Do While dtAux.Rows.Count > 0
                    Dim sMeioPag As String = dtAux.Rows(0)("cod_meio_pagamento").ToString.Trim
                    If _dtPagto IsNot Nothing AndAlso _dtPagto.Rows.Count > 0 Then
                        ' Looks for a payment row that already uses this code. A row is added only
                        ' when none is found.
                        drAux = _dtPagto.Select("COD_MEIO_PAGAMENTO = '" & sMeioPag & "'").FirstOrDefault
                    End If
                    Dim cAux As Decimal
                    If drAux Is Nothing Then
                        ' Sums VLR_PARCELA over all instalments of this code, for example 50 + 50
                        ' = 100. The new row gets status "Q" and the next sequence number,
                        ' Rows.Count + 1.
                        cAux = Convert.ToDecimal(dtAux.Compute("SUM(VLR_PARCELA)", "cod_meio_pagamento = '" & sMeioPag & "'"))
                        _dtPagto.Rows.Add(dtAux.Rows(0)("nro_orcamento"), dtAux.Rows(0)("cod_loja"), dtAux.Rows(0)("dta_orcamento"), _dtPagto.Rows.Count + 1,
                                          sMeioPag, cAux, "Q", "", "", 0, "", "", "", Nothing, dtAux.Rows(0)("qtd_parcelas"), 0, "", "", 0)
                    End If
                    For Each dr As DataRow In dtAux.Select("COD_MEIO_PAGAMENTO = '" & sMeioPag & "'")
                        dr.Delete()
                    Next
                    dtAux.AcceptChanges()
                Loop

            End If

            ' When payments already exist and there is no positive PBM value, the cash box is set
            ' to zero and all seven boxes are locked.
            If _dtPagto.Rows.Count > 0 AndAlso _strPbm.dValorPbm <= 0 Then
                DinheiroTextBox.Text = objAUX.FormatDec("0,00", 2, True)
                DinheiroTextBox.Enabled = False
                ChequeTextBox.Enabled = False
                CartaoTextBox.Enabled = False
                CartaoOnTextBox.Enabled = False
                PrazoTextBox.Enabled = False
                OutrosTextBox.Enabled = False
                PixTextBox.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPagamento_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Formats one EMV-style field: a two-digit id, a two-digit length, then the trimmed value. For
    ''' example, ("53", "986") gives "5303986". PadLeft does not shorten, so a value over 99
    ''' characters would give a three-digit length.
    ''' </summary>
    Private Function PixGetFormat(ByVal sId As String, ByVal sValor As String) As String

        sValor = If(sValor, "").Trim()
        Dim sTexto As String = sId.PadLeft(2, "0"c) & sValor.Count().ToString().PadLeft(2, "0"c) & sValor.Trim()

        Return sTexto

    End Function

    ''' <summary>
    ''' Returns True only when the QR dialog closes with OK, or when no Pix key is found at all.
    ''' Errors are logged to _sLog, shown to the user, and return False.
    ''' </summary>
    Private Function PixPayLoad(ByVal sValor As String) As Boolean
        Dim bResp As Boolean = True
        Try
            Dim sChave As String = ""
            Dim sTitular As String = ""
            Dim sCidade As String = ""
            Dim sPayLoad As String = ""
            Dim sSessao As String = "PIX STATIC"

            Configuracao(Me, sSessao, "Chave", sChave, ConfiguracaoEnum.Empresa, _drCaixa("COD_TERMINAL").Trim(), sCodLoja, TipoConexao.Local, "RW")
            Configuracao(Me, sSessao, "Nome Conta", sTitular, ConfiguracaoEnum.Empresa, _drCaixa("COD_TERMINAL").Trim(), sCodLoja, TipoConexao.Local, "RW")
            Configuracao(Me, sSessao, "Cidade Conta", sCidade, ConfiguracaoEnum.Empresa, _drCaixa("COD_TERMINAL").Trim(), sCodLoja, TipoConexao.Local, "RW")

            ' The key, holder and city are first read from the company configuration for this
            ' terminal. Each value that is still empty falls back to the [Pix] section of
            ' online.ini.
            If sChave = String.Empty Then
                objINI.VarIni("Pix", "Chave", sChave, IO.Path.Combine(CurDir(), "online.ini"), "RW")
            End If
            If sTitular = String.Empty Then
                objINI.VarIni("Pix", "Titular", sTitular, IO.Path.Combine(CurDir(), "online.ini"), "RW")
            End If
            If sCidade = String.Empty Then
                objINI.VarIni("Pix", "Cidade", sCidade, IO.Path.Combine(CurDir(), "online.ini"), "R")
            End If

            ' Nothing values become empty strings here, so the comparisons below cannot fail on
            ' null.
            sChave = If(sChave, "").Trim()
            sTitular = If(sTitular, "").Trim()
            sCidade = If(sCidade, "").Trim()

            ' Without a key no QR code is shown, and the function returns True.
            If sChave <> String.Empty Then

                Using oPix As New FormPixQrCode
                Dim oQRCodeCls As New clsBarrasQrCode.BarrasQrCode

                ' The holder and city fall back a second time, to the company's corporate name and
                ' municipality.
                If sTitular = String.Empty Then
                    sTitular = drEmpresa("DSC_RAZAO_SOCIAL").ToString().Trim()
                End If

                If sCidade = String.Empty Then
                    sCidade = drEmpresa("DSC_MUNICIPIO").ToString().Trim()
                End If

                ' Fields must stay in ascending id order, because the checksum at the end is
                ' computed over the whole string as built.
                sPayLoad = PixGetFormat("00", "01") ' Payload Format Indicator - Fixo valor "01"
                ' Field 26 nests its own sub-fields: the Pix domain identifier, the account key
                ' and a fixed message. Its length prefix counts the full nested text.
                sPayLoad += PixGetFormat("26", PixGetFormat("00", "br.gov.bcb.pix".ToUpper()) & '  BR.GOV.BCB.PIX - Pix
                                                       PixGetFormat("01", sChave) & ' - Chave da conta
                                                       PixGetFormat("02", "SISTEMA WELSAREL"))  ' - Mensagem 99 caracteres
                sPayLoad += PixGetFormat("52", "0000") ' Merchant Category Code - Não informado
                sPayLoad += PixGetFormat("53", "986") ' Transaction Currency - Moeda Fixo valor 986
                ' The amount uses a dot as the decimal mark. For example, "10,50" becomes
                ' "540510.50".
                sPayLoad += PixGetFormat("54", sValor.Replace(",", ".")) ' Transaction Amount - Valor Ex: 10.00
                sPayLoad += PixGetFormat("58", "BR".ToUpper()) ' Merchant Country 2 chars Brazil
                ' Padding to 200 lets Substring(0, 25) work on short names, and Trim then removes
                ' the padding again. For example, "Loja" becomes "LOJA", while a 40-character name
                ' is cut to 25 characters.
                sPayLoad += PixGetFormat("59", objSTR.SemAcento(sTitular).ToUpper().PadRight(200).Substring(0, 25).Trim()) ' Nome da conta 25 caracteres
                sPayLoad += PixGetFormat("60", objSTR.SemAcento(sCidade).ToUpper().PadRight(200).Substring(0, 15).Trim()) ' Cidade Ex: Santos 15 caracteres
                ' Field 62 carries the sale number as a reference, prefixed with "COMPRA".
                sPayLoad += PixGetFormat("62", PixGetFormat("05", "COMPRA" & _strPgto.sNroVenda)) ' ID extra Ex: Nro. Pedido 12345679911 5 caracteres String obrigatorio
                ' The checksum covers the payload plus "6304", the id and length of the checksum
                ' field itself, as the BR Code standard requires.
                sPayLoad += PixGetFormat("63", CRC16(sPayLoad & "6304").ToUpper())

                If sPayLoad <> String.Empty Then
                    oPix.picQrCode.Image = oQRCodeCls.QrCode(sPayLoad, 3)
                    Try
                        ' The dialog's result is the function's result. The image is disposed in
                        ' Finally, so it is released even if the dialog throws.
                        bResp = CType(oPix.ShowDialog(Me) = DialogResult.OK, Boolean)
                    Finally
                        If oPix.picQrCode.Image IsNot Nothing Then oPix.picQrCode.Image.Dispose()
                    End Try
                End If
                End Using

            End If

        Catch ex As Exception
            ' Setting bResp has no effect after Exit Function, but the implicit return value is
            ' still False.
            bResp = False
            _sLog = "PixPayLoad: " & ex.ToString
            MessageBox.Show(Me, "PixPayLoad: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        End Try
        Return bResp
    End Function

    ''' <summary>
    ''' bShow makes the screen refresh run only on the first Shown event. After it, _bPopKeyAll is
    ''' released, having been set True in Load.
    ''' </summary>
    Private Sub FormPagamentoPix_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Not bShow Then
            bShow = True
            AtualizarFPAtendimento()
            Publicas._bPopKeyAll = False
        End If
    End Sub

    ''' <summary>
    ''' Adds the sold items to the card transaction's product list. Cell 14 is used as the quantity,
    ''' and rows with an empty or non-positive quantity, or with "C" in cell 7, are skipped.
    ''' </summary>
    Private Sub ProdutosTEF(ByRef oCRT As clsTEF.clsVenderCartao)
        'Função Criada para adicionar comprovante do produto
        Dim DescontoTotal As Decimal
        For Each oRowProduto As DataGridViewRow In _ProdutoDataGridView.Rows

            If Convert.ToString(oRowProduto.Cells(14).Value) <> String.Empty AndAlso Convert.ToDecimal(oRowProduto.Cells(14).Value) > 0 Then

                If Not oRowProduto.Cells(7).Value.ToString.ToUpper = "C" Then

                    If oRowProduto.Cells(21).Value Is Nothing OrElse Convert.ToString(oRowProduto.Cells(21).Value).Trim = String.Empty Then
                        DescontoTotal = 0.0
                    Else
                        DescontoTotal = Convert.ToDecimal(oRowProduto.Cells(21).Value)
                    End If

                    ' Net value is cell 12 times the quantity, minus cell 21, where an empty cell
                    ' 21 counts as zero. It is rounded to two places. For example, 12.50 × 3 −
                    ' 1.25 = 36.25.
                    DescontoTotal = (Convert.ToDecimal(oRowProduto.Cells(12).Value) * Convert.ToDecimal(oRowProduto.Cells(14).Value)) - DescontoTotal
                    DescontoTotal = Math.Round(DescontoTotal, 2)
                    ' The list is created on first use, so items are appended to any list the
                    ' caller already filled.
                    If oCRT._lstProdutos Is Nothing Then
                        oCRT._lstProdutos = New List(Of clsTEF.clsVenderCartao.Produtos)
                    End If
                    oCRT._lstProdutos.Add(New clsTEF.clsVenderCartao.Produtos With {
                                              .CodProduto = oRowProduto.Cells(2).Value.ToString.Trim,
                                              .DscProduto = oRowProduto.Cells(3).Value.ToString.Trim,
                                              .Quantidade = Convert.ToDecimal(oRowProduto.Cells(14).Value),
                                              .ValorLiquido = DescontoTotal
                                              })
                End If

            End If

        Next
    End Sub

    ''' <summary>
    ''' Builds one string of SQL commands: one insert per payment row, the cash-register update, and
    ''' a change update when needed. If TituloPagamento rejects a row, the result is an empty
    ''' string. Other errors are rethrown with only their message.
    ''' </summary>
    Private Function StringPagamento() As String

        Dim strResp As String
        Dim j As Integer = 0
        Dim strTitulo As String = New String("")
        Dim bSaldoCred As Boolean = False
        Dim bTroco As Boolean = False
        Dim bTrocoOutros As Boolean = False
        Dim dValorBrutoItem As Decimal = 0
        Dim dValorTrocoItem As Decimal = 0
        Dim dVlrTrocoAux As Decimal = 0
        Dim dSobraTroco As Decimal = 0
        Dim sStsCaixa As String = New String("")
        Dim oDadosCaixa As TB_DADOS_CAIXA = Nothing

        strResp = String.Empty
        Try
            bSaldoCred = False

            ZeraValores(oDadosCaixa)
            ' Finds the first payment row that can absorb change. That is an "Outros" row when
            ' FLG_TROCO is "O", or a cash row when it is "D". For "O", the usable amount is the
            ' paid value minus its change.
            For i As Integer = 0 To _dtPagamento.Rows.Count - 1
                If (drEmpresa("FLG_TROCO").ToString() = "O") AndAlso _dtPagamento.Rows(i)("COD_MEIO_PAGAMENTO") = MeioPagamento.Outros Then
                    bTrocoOutros = True
                    dVlrTrocoAux = _dtPagamento.Rows(i)("VLR_PAGAMENTO") - _dtPagamento.Rows(i)("VLR_TROCO")
                    Exit For
                ElseIf drEmpresa("FLG_TROCO").ToString() = "D" AndAlso _dtPagamento.Rows(i)("COD_MEIO_PAGAMENTO") = MeioPagamento.Dinheiro Then
                    bTrocoOutros = True
                    dVlrTrocoAux = _dtPagamento.Rows(i)("VLR_PAGAMENTO")
                    Exit For
                End If
            Next
            bTroco = Not bTrocoOutros
            If Not bTroco Then
                ' Change larger than the absorbing row becomes a separate change entry for the
                ' remainder. For example, change of 30 against 20 in cash with flag "D" leaves
                ' dTroco = 10 and bTroco True.
                If _strPgto.dTroco > dVlrTrocoAux Then
                    dSobraTroco = _strPgto.dTroco - dVlrTrocoAux
                    If dSobraTroco > 0 AndAlso _dtPagamento.Rows.Count > 0 Then
                        _strPgto.dTroco = dSobraTroco
                        bTroco = True
                    End If
                End If
            End If
            For i As Integer = 0 To _dtPagamento.Rows.Count - 1
                With _dtPagamento.Rows(i)
                    j += 1
                    dValorBrutoItem = CType(.Item("VLR_PAGAMENTO"), Decimal)
                    dValorTrocoItem = CType(.Item("VLR_TROCO"), Decimal)

                    ' AndAlso binds tighter than OrElse, so this reads as ("O" and Outros) or ("D"
                    ' and cash). The change is deducted from that row's gross value only when no
                    ' separate change entry is made.
                    If Not bTroco AndAlso ((drEmpresa("FLG_TROCO").ToString() = "O") AndAlso .Item("COD_MEIO_PAGAMENTO") = MeioPagamento.Outros OrElse
                        (drEmpresa("FLG_TROCO").ToString() = "D") AndAlso .Item("COD_MEIO_PAGAMENTO") = MeioPagamento.Dinheiro) Then
                        dValorBrutoItem = dValorBrutoItem - dValorTrocoItem
                    End If

                    ' Type 1 inserts the row with status "D". Type 2 inserts nothing and only
                    ' feeds the settlement totals. Any other type inserts with the row's own
                    ' status and marks the sale "Q".
                    Select Case _strPgto.iTipoOpe
                        Case 1 'Devoluçâo
                            _strPgto.sStatus = "D"
                            strTitulo += ComandoClass.InsertPagamento(_dtPagamento.Rows(i), _strPgto.sStatus, j, dValorBrutoItem)
                            AlimentaCxDevolucao(CType(.Item("COD_MEIO_PAGAMENTO"), String), CType(.Item("VLR_PAGAMENTO"), Decimal), oDadosCaixa)
                        Case 2 'Quitaçâo de cliente
                            _strPgto.sStatus = "QUITACAO"
                            AlimentaCxQuitacao(CType(.Item("COD_MEIO_PAGAMENTO"), String), CType(.Item("VLR_PAGAMENTO"), Decimal), oDadosCaixa)
                        Case Else
                            strTitulo += ComandoClass.InsertPagamento(_dtPagamento.Rows(i), _dtPagamento.Rows(i)("STS_PAGAMENTO"), j, dValorBrutoItem)
                            _strPgto.sStatus = "Q"
                            AlimentaCxVenda(CType(.Item("COD_MEIO_PAGAMENTO"), String), CType(.Item("VLR_PAGAMENTO"), Decimal), oDadosCaixa)
                    End Select

                    ' Exit Try skips everything that follows, so strResp stays empty and the
                    ' caller gets no commands.
                    If Not TituloPagamento(_dtPagamento.Rows(i), strTitulo, j) Then
                        strTitulo = String.Empty
                        Exit Try
                    End If
                    ' The placeholder is filled with the instalment count after each row, so the
                    ' text added so far gets this row's value.
                    strTitulo = strTitulo.Replace("@QTDPARCELAS", _strTitPagamento.iNRO_PARCELA)
                    If Not bSaldoCred AndAlso .Item("STS_PAGAMENTO") = "A" Then
                        bSaldoCred = True
                    End If
                    If _strPgto.iTipoOpe = 2 Then
                        .Item("VLR_PAGAMENTO") = dValorBrutoItem
                    End If
                End With
            Next
            ' A sale counts as "A" when any row has status "A".
            If bSaldoCred AndAlso _strPgto.sStatus = "Q" Then
                _strPgto.sStatus = "A"
            End If
            ' The saved balance is the net value minus the change still given out, using dTroco as
            ' possibly reduced above.
            oDadosCaixa.dVLR_SALDO = (_strPgto.dLiquido - _strPgto.dTroco)
            oDadosCaixa.sCOD_USUARIO_SISTEMA = CType(_drCaixa("COD_USUARIO_SISTEMA"), String)
            oDadosCaixa.sCOD_LOJA = sCodLoja
            If _strPgto.iTipoOpe = 1 Then 'Devolução
                sStsCaixa = "D"
            ElseIf _strPgto.iTipoOpe = 2 Then 'Quitação
                sStsCaixa = "Q"
            Else
                sStsCaixa = "V"
            End If

            ' The caixa status is "D" for a return, "Q" for a settlement and "V" for a sale.
            strTitulo += ComandoClass.UpdateVlrCaixa(oDadosCaixa, sStsCaixa)

            strResp = strTitulo.Replace("@QTDPARCELAS", 0)

            'Troco no DataSet?
            If bTroco Then
                ' The change goes to the "Outros" or cash field, following FLG_TROCO. For a return
                ' it is booked as an entry; otherwise it is booked as an exit.
                _bSaidaTroco = bTroco
                If _strPgto.dTroco > 0 Then

                    If _strPgto.iTipoOpe = 1 Then 'Devolução
                        If drEmpresa("FLG_TROCO").ToString = "O" Then
                            oDadosCaixa.dVLR_OUTROS_ENTRADA = _strPgto.dTroco
                        Else
                            oDadosCaixa.dVLR_DINHEIRO_ENTRADA = _strPgto.dTroco
                        End If
                    Else
                        If drEmpresa("FLG_TROCO").ToString = "O" Then
                            oDadosCaixa.dVLR_OUTROS_SAIDA = _strPgto.dTroco
                        Else
                            oDadosCaixa.dVLR_DINHEIRO_SAIDA = _strPgto.dTroco
                        End If
                    End If
                    ' A second update with status "S" records the change. strResp is rebuilt so
                    ' that it includes this update.
                    strTitulo += ComandoClass.UpdateVlrCaixa(oDadosCaixa, "S")

                    strResp = strTitulo.Replace("@QTDPARCELAS", 0)
                End If
            End If
        Catch ex As Exception
            ' Only the message is kept, so the original stack trace is not carried into the new
            ' exception.
            Throw New Exception("Erro StringPagamento" & vbNewLine & ex.Message)
        End Try
        Return strResp
    End Function

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the seven payment boxes. If any text cannot be converted with the current culture, the
    ''' error is shown and 0 is returned.
    ''' </summary>
    Private Function Soma() As Decimal
        Try
            Return (Convert.ToDecimal(DinheiroTextBox.Text) + Convert.ToDecimal(ChequeTextBox.Text) + Convert.ToDecimal(CartaoTextBox.Text) +
                    Convert.ToDecimal(CartaoOnTextBox.Text) + Convert.ToDecimal(PrazoTextBox.Text) + Convert.ToDecimal(OutrosTextBox.Text) +
                    Convert.ToDecimal(PixTextBox.Text))
        Catch ex As Exception
            Soma = 0.0
            MessageBox.Show(Me, ex.Message, "Erro Soma", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
