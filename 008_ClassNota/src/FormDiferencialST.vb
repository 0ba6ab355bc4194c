' Collects the settings for a destination-state ST differential and applies them to a list of
' invoice products. The caller fills strProdutos and sUFDest before showing the form. Load trims
' the state, reads that state's FCP percentage and CFOP from notas.ini, and checks every product
' whose bFlagDiferencialST is set. The products button lets the user uncheck items through a
' checkbox grid. F12 runs GravarDados, which rewrites the checked products, clears the flag on the
' other flagged ones and fills oDiferencalST with per-item and total base, ST and FCP values, then
' closes with OK; F9 closes with No and applies nothing.
Imports Auxiliares
Imports Auxiliares.clsWin32

Public Class FormDiferencialST
    Private Const WM_CHANGEUISTATE As Integer = 295
    Private Const UIS_CLEAR As Integer = 2
    Private Const UISF_HIDEACCEL As Integer = &H2
    Public Const UISF_ACTIVE As Integer = &H4
    ''' <summary>
    ''' Products of the note, read and rewritten in place by GravarDados. It must be set before
    ''' Load, because DadosDefault reads its Count and a Nothing list makes Load show an error and
    ''' cancel.
    ''' </summary>
    Public strProdutos As List(Of NotaProduto) = Nothing
    ''' <summary>
    ''' Created on the first checked product. GravarDados adds to its totals and item list without
    ''' resetting them, so an instance passed in is extended.
    ''' </summary>
    Public oDiferencalST As clsDiferencalST = Nothing
    ''' <summary>
    ''' Destination state. When non-empty it prefixes the INI keys (for example "RJ pFCP") and is
    ''' appended to the title.
    ''' </summary>
    Public sUFDest As String
    Private oMSG As FrmShowAlert = Nothing
    ''' <summary>
    ''' One entry per flagged product with its check state, matched back to products by sequence,
    ''' product code and EAN together.
    ''' </summary>
    Private oProdutosSelecionados As List(Of ProdutosSelecionados)
    ''' <summary>
    ''' False until the first Activated event, so the one-time UI-state setup runs once per Load.
    ''' </summary>
    Private bShow As Boolean
    ''' <summary>
    ''' The current directory is resolved when the form is constructed, not when the file is read.
    ''' </summary>
    Private sININTFG As String = System.IO.Path.Combine(CurDir, "notas.ini")
    Private sNCM As String = ""

    Public Sub New()
        ' Este método é exigido pelo designer do Windows Forms.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        Me.KeyPreview = True
        Me.MinimizeBox = True
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Diferencial ST"
        ' The designer size becomes the smallest size the user can resize to.
        Me.MinimumSize = New System.Drawing.Size(Width, Height)
        Me.ShowInTaskbar = False
        Me.ControlBox = True
        ' With no anchor, the input fields and products button keep their relative place when the
        ' form is resized, while the border labels stretch with their edges and the function
        ' buttons stay at the bottom.
        LabelpICMSIntra.Anchor = System.Windows.Forms.AnchorStyles.None
        EditpICMSIntra.Anchor = System.Windows.Forms.AnchorStyles.None
        LabelpFECP.Anchor = LabelpICMSIntra.Anchor
        EditpFECP.Anchor = EditpICMSIntra.Anchor
        LabelCFOP.Anchor = LabelpICMSIntra.Anchor
        TEditCFOP.Anchor = EditpICMSIntra.Anchor
        ButtonProdutos.Anchor = EditpICMSIntra.Anchor
        lblTopLine.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        lblLeftLine.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Top
        lblRightLine.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom Or AnchorStyles.Top
        lblMiddleLineBottom.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        lblBottomLine.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        Const WM_SYSCOMMAND As Integer = &H112
        Const SC_MINIMIZE As Integer = &HF020&
        Select Case m.Msg
            ' When this form is the last one opened and does not have focus, it takes activation
            ' back before normal handling.
            Case &H47
                'Activate Form 
                If Application.OpenForms(Application.OpenForms.Count - 1).Name = Me.Name AndAlso Me.Focused = False Then
                    Me.Activate()
                    Me.Focus()
                End If
            Case &H112
                ' Minimizing is replaced by showing the desktop. Returning without calling the
                ' base handler keeps the form itself from being minimized.
                If m.WParam.ToInt32 = SC_MINIMIZE Then
                    objAUX.MostrarDesktop()
                    Return
                End If
        End Select
        MyBase.WndProc(m)
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim myCp As CreateParams = MyBase.CreateParams
            myCp.ClassStyle = myCp.ClassStyle Or &H200
            Return myCp
        End Get
    End Property

    Private Sub DadosDefault()
        Try
            Dim sRet As String = "000"
            ' The INI stores the percentage as digits without a separator. sRet starts as "000"
            ' and is read back after the call; a stored 200 parses as 200 and is divided by 100 to
            ' 2 before formatting.
            objINI.VarInis("UF Destino com Diferencial de ST", If(sUFDest <> "", sUFDest & " ", "") & "pFCP", sRet, sININTFG, "RW")
            sRet = If(sRet, "").Trim()
            If sRet <> "" Then
                ' A value that does not parse leaves the field as the designer set it.
                Dim dTemp As Decimal : dTemp = 0 : If Decimal.TryParse(sRet, dTemp) Then EditpFECP.Text = objAUX.FormatDec((dTemp / 100).ToString(), 2, True)
            End If
            sRet = "6404"
            objINI.VarInis("UF Destino com Diferencial de ST", If(sUFDest <> "", sUFDest & " ", "") & "CFOP", sRet, sININTFG, "RW")
            sRet = If(sRet, "").Trim()
            ' "N" means the state has no differential CFOP, so the field is left empty and
            ' GravarDados keeps each product's own CFOP.
            If sRet = "N" Then
                sRet = "" 'Não existe CFOP Diferencial
            End If
            TEditCFOP.Text = sRet
            ' Every flagged product starts checked; only the products button can clear these
            ' checks.
            For iProd As Integer = 0 To strProdutos.Count - 1
                If strProdutos(iProd).bFlagDiferencialST Then
                    oProdutosSelecionados.Add(New ProdutosSelecionados With {
                        .id = strProdutos(iProd).iSeqFis,
                        .CodEAN = strProdutos(iProd).sCodBarra,
                        .CodProduto = strProdutos(iProd).sCodProduto,
                        .DscProduto = strProdutos(iProd).sDscProduto,
                        .ProdutoCheck = True})
                End If
            Next
        Catch ex As Exception
            ' The method name is prefixed so Load's message shows where the failure happened; only
            ' the message text is carried over.
            Throw New Exception("DadosDefault: " & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub FormDiferencialST_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        If bShow = False Then
            bShow = True
            ' Only direct children of the form are visited, so combo boxes and buttons inside
            ' containers are not sent the UI-state message.
            For Each c As Control In Controls
                If TypeOf c Is Windows.Forms.ComboBox OrElse TypeOf c Is Windows.Forms.Button Then
                    SendMessage(c.Handle, 296, MakeParam(UIS_CLEAR, 1), 0)
                End If
            Next
            If Me.ActiveControl IsNot Nothing Then
                Me.ActiveControl.Focus()
                Me.ActiveControl.Select()
            End If
        ElseIf Me.Focused = False AndAlso Me.Visible = True Then
            Me.Activate()
            Me.Focus()
        End If
    End Sub

    Private Sub FormDiferencialST_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        bShow = False
        Try
            oProdutosSelecionados = New List(Of ProdutosSelecionados)
            sUFDest = If(sUFDest, "").Trim()
            If sUFDest <> "" Then Text &= " (" & sUFDest & ")"
            DadosDefault()
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show(Me, "Load: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Setting DialogResult on a modal form closes it, so a failed load ends the dialog as
            ' Cancel.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Try
    End Sub

    Private Sub GravarDados()
        ' The progress message is closed in Finally, on success and on error.
        Auxiliares.Auxiliar.IniciaShow(oMSG, "Gravando Informações da Integração !", Me, 0, True)
        Try
            Dim dTotal As Decimal = 0
            Dim dBaseCalculo As Decimal = 0
            Dim dAliquota As Decimal = 0
            Dim dTotalICMSST As Decimal = 0
            Dim dTotalDif As Decimal = 0
            Dim dSt As Decimal = 0
            Dim dSTAliquota As Decimal = 0
            Dim dMVA As Decimal = 0
            Dim lP As Integer = -1
            Dim pICMSIntra As Decimal = 0
            ' Text that does not parse leaves 0. An intrastate rate of 0 unflags every flagged
            ' product below.
            Decimal.TryParse(EditpICMSIntra.Text, pICMSIntra)
            Dim pFECP As Decimal = 0
            Decimal.TryParse(EditpFECP.Text, pFECP)
            ' Saved only when positive, so clearing the field does not overwrite the stored FCP.
            ' Separators are removed so the INI keeps the digits-only form that DadosDefault
            ' divides by 100.
            If pFECP > 0 Then objINI.VarInis("UF Destino com Diferencial de ST", If(sUFDest <> "", sUFDest & " ", "") & "pFCP", objAUX.FormatDec(pFECP.ToString(), 2, True).Replace(",", "").Replace(".", ""), sININTFG, "W")
            Dim impFECP As Decimal = 0
            For iProd As Integer = 0 To strProdutos.Count - 1
                Dim oProduto As NotaProduto = CType(strProdutos(iProd), NotaProduto)
                ' -1 when the product has no selection entry; unflagged products also get a lookup
                ' but never use it.
                lP = oProdutosSelecionados.FindIndex(Function(oProd) oProd.id = oProduto.iSeqFis AndAlso oProd.CodProduto = oProduto.sCodProduto AndAlso oProd.CodEAN = oProduto.sCodBarra)
                If oProduto.bFlagDiferencialST Then
                    If pICMSIntra > 0 AndAlso lP > -1 AndAlso oProdutosSelecionados(lP).ProdutoCheck Then
                        ' A checked item gets CST 010 and Tributado F, and its situation rate is
                        ' reset to the original rate.
                        oProduto.sCodSituacao = "010"
                        oProduto.sTributado = "F"
                        oProduto.dSituacao = oProduto.dTributacaoOriginal
                        oProduto.dPerSituacao = oProduto.dSituacao
                        If TEditCFOP.Text <> "" Then oProduto.sCfop = TEditCFOP.Text
                        dTotal = oProduto.dBase
                        ' Dividing by the quantity gives a unit base, so a zero dQtde throws. The
                        ' catch below then passes the error on and the dialog is not closed with OK.
                        dBaseCalculo = oProduto.dBaseSt / oProduto.dQtde
                        dMVA = oProduto.dPerMva
                        dAliquota = oProduto.dTributacaoOriginal
                        If oProduto.dPER_REDUCAO > 0 Then
                            ' Example: dBase 100 with dPER_REDUCAO 40 gives a base of 60.
                            dTotal = dTotal - (dTotal * (oProduto.dPER_REDUCAO / 100))
                        End If
                        dTotalICMSST = dTotal * (oProduto.dTributacao / 100)
                        ' The combined rate is intrastate plus FCP, and the value left in dSt
                        ' after the call feeds the new base.
                        Call CalcularVlST(oProduto, dTotal, dTotalICMSST, dBaseCalculo, pICMSIntra + pFECP, dSt, dMVA)
                        impFECP = dTotal * (pFECP / 100)
                        ' Unit base plus ST plus FCP, multiplied back by quantity. With unit base
                        ' 150, dSt 10, impFECP 2 and quantity 2, the result is 324; an 18% rate
                        ' then gives dSt 58.32.
                        dBaseCalculo = Math.Round((dBaseCalculo + dSt + impFECP) * oProduto.dQtde, 2)
                        dSt = dBaseCalculo * (dAliquota / 100)
                        dSTAliquota += dSt
                        ' dSTAliquota keeps the gross value for the totals before it becomes the
                        ' difference against ICMS already charged. Continuing the example, 12 ICMS
                        ' per unit over 2 units gives 58.32 - 24 = 34.32.
                        dSt = Math.Round(Math.Abs(dSt - (dTotalICMSST * oProduto.dQtde)), 2)
                        impFECP = Math.Round(dBaseCalculo * (pFECP / 100), 2)
                        oProduto.dBaseSt = dBaseCalculo
                        dTotalDif += (dTotalICMSST * oProduto.dQtde)
                        If oDiferencalST Is Nothing Then
                            oDiferencalST = New clsDiferencalST
                            oDiferencalST.oProdutos = New List(Of clsDiferencalSTProdutos)
                        End If
                        oDiferencalST.vTotalFCP += impFECP
                        oDiferencalST.vTotalST += dSt
                        oDiferencalST.vTotalBCST += dBaseCalculo
                        oDiferencalST.oProdutos.Add(New clsDiferencalSTProdutos With {
                            .SeqItem = iProd,
                            .CodigoProduto = oProduto.sCodProduto,
                            .CFOP = oProduto.sCfop,
                            .CST = oProduto.sCodSituacao,
                            .Tributado = oProduto.sTributado,
                            .vBCST = dBaseCalculo,
                            .vFCP = impFECP,
                            .vST = dSt,
                            .pST = oProduto.dSituacao})
                    Else
                        ' Flagged items that are unchecked, or every flagged item when the
                        ' intrastate rate is 0, lose the flag and keep their other fields.
                        oProduto.bFlagDiferencialST = False
                    End If
                    ' Writes the object back into the list; only flagged products reach this line.
                    strProdutos(iProd) = oProduto
                End If
            Next
            ' Totals are recomputed from the rounded sum of bases rather than by adding the
            ' per-item rounded values, so they can differ from the item sum by cents. The ST
            ' total uses each item's own rate on its base.
            If oDiferencalST IsNot Nothing AndAlso oDiferencalST.vTotalBCST > 0 Then
                dTotalDif = Math.Round(dTotalDif, 2)
                oDiferencalST.vTotalBCST = Math.Round(oDiferencalST.vTotalBCST, 2)
                oDiferencalST.vTotalST = Math.Round(dSTAliquota, 2)
                oDiferencalST.vTotalST = Math.Round(Math.Abs(oDiferencalST.vTotalST - dTotalDif), 2)
                ' FCP total is the percentage of the rounded base total, not the sum of item FCP
                ' values.
                oDiferencalST.vTotalFCP = Math.Round(oDiferencalST.vTotalBCST * (pFECP / 100), 2)
            End If
        Catch ex As Exception
            Throw New Exception("GravarDados: " & vbCrLf & ex.Message)
        Finally
            Auxiliares.Auxiliar.FechaShowAndNull(oMSG)
        End Try
    End Sub

    Private Sub FormDiferencialST_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                ' Enter keeps its normal action on a button or on an open combo list; elsewhere it
                ' is consumed and moves focus.
                If DirectCast(sender, Form).ActiveControl.GetType() Is GetType(Button) OrElse (DirectCast(sender, Form).ActiveControl.GetType() Is GetType(ComboBox) AndAlso DirectCast(DirectCast(sender, Form).ActiveControl, ComboBox).DroppedDown) Then
                Else
                    e.Handled = True
                    e.SuppressKeyPress = True
                    ' CFOP is the last field, so Enter there goes to the confirm button.
                    If DirectCast(sender, Form).ActiveControl Is TEditCFOP Then
                        F12Button.Select()
                        F12Button.Focus()
                    Else
                        SelectNextControl(Me.ActiveControl, True, True, True, True)
                    End If
                End If
            Case Keys.F9
                ' The click handlers check Enabled, so a key pressed while the buttons are
                ' disabled does nothing.
                F9Button_Click(sender, New System.EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New System.EventArgs)
        End Select
    End Sub

    Private Sub ButtonProdutos_Click(sender As System.Object, e As System.EventArgs) Handles ButtonProdutos.Click
        Try
            Dim oTabela As DataTable = New DataTable
            oTabela.Columns.Add("IDE_PRODUTO", GetType(Integer))
            oTabela.Columns.Add("COD_PRODUTO", GetType(String))
            oTabela.Columns.Add("COD_EAN", GetType(String))
            oTabela.Columns.Add("DSC_PRODUTO", GetType(String))
            oTabela.Columns.Add("CHECKBOX_PRODUTO", GetType(Boolean))
            For Each oProd In oProdutosSelecionados
                oTabela.Rows.Add(oProd.id, oProd.CodProduto, oProd.CodEAN, oProd.DscProduto, oProd.ProdutoCheck)
            Next
            If oTabela.Rows.Count > 0 Then
                Dim lista As List(Of clsColumnsVisible) = New List(Of clsColumnsVisible)
                lista.Add(New clsColumnsVisible("CHECKBOX_PRODUTO", "", 30, True))
                lista.Add(New clsColumnsVisible("IDE_PRODUTO", "Seq", 30, False))
                lista.Add(New clsColumnsVisible("COD_PRODUTO", "Código", 120, False))
                lista.Add(New clsColumnsVisible("COD_EAN", "EAN", 120, False))
                lista.Add(New clsColumnsVisible("DSC_PRODUTO", "Descrição", 250, False))

                Dim frm As FormGridCheckBox = New FormGridCheckBox
                ' The grid gets a copy, so its edits do not reach oTabela.
                frm._objData = oTabela.Copy
                frm._lstColumn = lista
                frm.ShowDialog(Me)
                ' An empty or missing selection keeps the previous checks. Otherwise every check
                ' is cleared first and only the returned rows set their state.
                If frm._dtSel IsNot Nothing AndAlso frm._dtSel.Rows.Count > 0 Then
                    oProdutosSelecionados.ForEach(Sub(oItem As ProdutosSelecionados) oItem.ProdutoCheck = False)
                    For Each oRowSel As DataRow In frm._dtSel.Rows
                        ' Rows are matched on sequence, code and EAN together, the same key
                        ' GravarDados uses.
                        Dim lP As Integer = oProdutosSelecionados.FindIndex(Function(oProd) oProd.id = oRowSel("IDE_PRODUTO") AndAlso oProd.CodProduto = oRowSel("COD_PRODUTO") AndAlso oProd.CodEAN = oRowSel("COD_EAN"))
                        If lP > -1 Then
                            oProdutosSelecionados(lP).ProdutoCheck = oRowSel("CHECKBOX_PRODUTO")
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled = True Then
                ' The buttons are re-enabled only if an error occurs, and setting DialogResult
                ' closes the modal form as No.
                F9Button.Enabled = False
                F12Button.Enabled = False
                Me.DialogResult = System.Windows.Forms.DialogResult.No
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F9Button_Click: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled = True Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                ' GravarDados passes its errors on, so OK is not set after a failed
                ' calculation; the catch below shows the error.
                Call GravarDados()
                ' Reached only after the calculation finishes without error.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path, including success, so the buttons are usable again if the form
            ' stays open.
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub
End Class
