' Opens a register's cash drawer and normalizes an item's unit value, quantity, total and
' discount. AbreGaveta checks permission 346 for the register's user and may ask for a further
' authorization. It then sends the open command to a fiscal printer, a SAT terminal or an NFC-e
' device, chosen from the fields of the register row. AcertaValoresItem truncates its inputs to
' the configured precision, then derives the total and discount through its ByRef parameters.
Imports Conexao


Partial Public Class FuncoesClass
    Public Shared Sub AbreGaveta(ByVal wTela As IWin32Window, ByVal _drCaixa As DataRow, ByVal _ocomandoLocal As GenericCommand, ByVal sNroVenda As String, ByVal bEcf As Boolean)

        Dim SATTerminal As New ClassSAT.SAT.ImpressoraSat
        Dim sRet As String = String.Empty
        Dim lAutorizado As Boolean = False
        Dim objShow As New Auxiliares.FrmShowAlert
        Try
            lAutorizado = Conexao.Permissao.Autoriza_Modulo_Funcao(346, _drCaixa("COD_USUARIO_SISTEMA"), Almevik.ProPublicas.sCodLoja, _ocomandoLocal.Connection)

            If lAutorizado = False Then
                ' The default button is No, so pressing Enter declines; Autoriza is tried only on
                ' Yes, with the same function code, the sale number and the register's user.
                If MessageBox.Show(wTela, "Usuário Não Autorizado a Abrir Gaveta ." & vbCrLf & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    lAutorizado = FuncoesClass.Autoriza(346, True, _ocomandoLocal, sNroVenda, _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim)
                End If
            End If

            If lAutorizado Then
                Auxiliares.Auxiliar.IniciaShow(objShow, "Abrindo Gaveta", wTela)

                ' Only a drawer description of "IMPRESSORA" (case and surrounding spaces ignored)
                ' leads to a command; any other value just shows and closes the progress alert.
                If _drCaixa.Item("DSC_GAVETAS").ToString.ToUpper.Trim = "IMPRESSORA" Then
                    If bEcf = True Then
                        ' On failure AbrirGaveta returns False and leaves its message in sRet,
                        ' which is shown to the operator.
                        If ImpressoraFiscal.Fiscal.AbrirGaveta(_drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper, sRet) = False Then
                            MessageBox.Show(wTela, sRet, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        ' Without ECF, only a fiscal printer code of "0" goes on; a terminal type
                        ' of "S" picks SAT, and anything else picks NFC-e.
                        If _drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "0" Then

                            If _drCaixa.Item("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then
                                With SATTerminal
                                    .sTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                                    .sPorta = _drCaixa.Item("IDE_PORTA").ToString.Trim
                                    .sPortaCfg = Auxiliares.Publicas.objSTR.RetString(_drCaixa.Item("DSC_AUXILIAR").ToString.Trim, ";", 1) & ";"
                                End With
                                ClassSAT.SAT.AbrirGaveta(wTela, SATTerminal)
                            Else
                                ' The NFC-e path works through shared fields, so they must be set
                                ' before AbrirGaveta is called.
                                ImpressoraFiscal.Nfce.oTela = wTela
                                ImpressoraFiscal.Nfce._sTerminal = _drCaixa.Item("COD_TERMINAL")
                                ImpressoraFiscal.Nfce._sNumSerie = _drCaixa.Item("NRO_SERIE").ToString
                                ImpressoraFiscal.Nfce.AbrirGaveta()
                            End If
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(wTela, ex.Message, "Erro AbreGaveta", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path, including unauthorized and failed ones, so the alert never stays
            ' open.
            Auxiliares.Auxiliar.FechaShow(objShow)
        End Try

    End Sub

    Public Shared Sub AcertaValoresItem(ByRef dVlrUnit As Nullable(Of Decimal), ByRef dQtde As Nullable(Of Decimal), ByRef dVlrTotal As Nullable(Of Decimal),
                                    ByRef dVlrDesc As Nullable(Of Decimal), Optional ByVal sIdArredEmpresa As String = Nothing, Optional sIdArredProduto As String = Nothing)

        If String.IsNullOrEmpty(sIdArredEmpresa) Then
            sIdArredEmpresa = Auxiliares.Publicas.drEmpresa("FLG_ARREDONDAMENTO").ToString
        End If

        ' A non-empty product flag overrides the company flag.
        If String.IsNullOrEmpty(sIdArredProduto) = False Then
            sIdArredEmpresa = sIdArredProduto
        End If

        If dVlrUnit.HasValue Then dVlrUnit = New Nullable(Of Decimal)(Auxiliares.Publicas.objAUX.Trunca(dVlrUnit.Value, Almevik.ProPublicas.iCasasVlr))
        If dQtde.HasValue Then dQtde = New Nullable(Of Decimal)(Auxiliares.Publicas.objAUX.Trunca(dQtde.Value, Almevik.ProPublicas.iCasasQtd))

        If dVlrUnit.HasValue AndAlso dQtde.HasValue Then
            ' Example with at least three value places: 2.345 × 3 = 7.035; "S" rounds to 7.04
            ' (Math.Round on Decimal rounds midpoints to even), and any other flag truncates to
            ' 7.03.
            If sIdArredEmpresa = "S" Then
                dVlrTotal = Math.Round(dVlrUnit.Value * dQtde.Value, 2)
            Else
                dVlrTotal = Auxiliares.Publicas.objAUX.Trunca(dVlrUnit.Value * dQtde.Value, 2)
            End If
        End If

        If dVlrDesc.HasValue AndAlso dQtde.HasValue Then
            ' The discount is per unit, scaled by the absolute quantity, so 0.50 with a quantity
            ' of -3 gives 1.50. It stays unchanged when either the discount or the quantity is
            ' missing.
            dVlrDesc = Auxiliares.Publicas.objAUX.Trunca(dVlrDesc * Math.Abs(dQtde.Value), 2)
        End If
    End Sub
End Class
