' Sets up an NF-e entry form and handles its buttons. The constructor configures the controls, and
' the handlers validate and save the note, add referenced NF-e keys, open a product editor, import
' an NFe XML file and delete linked coupons. Products are kept in the shared array oProdutos,
' which ListViewProdutos mirrors through AddInListProdutos after each change, renumbering the
' items as it goes. Alterou detects unsaved edits by rebuilding a content string with
' MontaStringConteudo and comparing it with sGuardaDados, and bForcaQAlterou can force a change. A
' successful F12 save takes a new snapshot and clears that flag.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.TOOLS_Class
Imports Auxiliares.Validacoes
Imports Conexao
Imports Conexao.DAO_PDF
Imports Microsoft.VisualBasic
Imports PAF.ECF
Imports System.Data
Imports System.Windows.Forms

Imports System.Security.Cryptography.X509Certificates
Imports System.Servicemodel

Partial Public Class FormNotasAvulsas
    Inherits System.Windows.Forms.Form

    Dim ilastCol As Integer = -1

    Public Sub New()

        ' Essa chamada é exigida pelo designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        Me.KeyPreview = True
        Me.MinimizeBox = True
        Me.MaximizeBox = True
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Notas Avulsas"
        ' The minimum size is taken from the designer size before the window is maximized below,
        ' so the user cannot shrink the form smaller than its layout.
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.ShowInTaskbar = False

        With Me
            For Each oTab As TabPage In .TabControlDadosNFe.TabPages
                oTab.BackColor = SystemColors.Control
            Next
            For Each oTab As TabPage In .TabControlNFe.TabPages
                oTab.BackColor = SystemColors.Control
            Next
            ' With OwnerDrawFixed, tab headers are painted only through the TabControl DrawItem
            ' event, not by the system.
            .TabControlDadosNFe.DrawMode = TabDrawMode.OwnerDrawFixed
            .TabControlNFe.DrawMode = TabDrawMode.OwnerDrawFixed

            .ComboBoxFinalidadeEmissao.DropDownStyle = ComboBoxStyle.DropDownList
            .ComboBoxTipoDocumento.DropDownStyle = ComboBoxStyle.DropDownList
            .ComboBoxUF.DropDownStyle = ComboBoxStyle.DropDownList
            ' The dropdown lists are widened beyond the box width (50 and 100 pixels) so that long
            ' item texts fit without widening the combo itself.
            .ComboBoxFinalidadeEmissao.DropDownWidth = .ComboBoxFinalidadeEmissao.DropDownWidth + 50
            .ComboBoxUF.DropDownWidth = .ComboBoxUF.DropDownWidth + 100
            .TextBoxSerie.MaxLength = 3
            .TextBoxSerie.TextAlign = HorizontalAlignment.Right
            .RichTextBoxinfAdFisco.MaxLength = 2000
            ' The discount starts as zero formatted by FormatDec with 2 decimals, matching the
            ' format used for money values elsewhere on the form.
            .TextBoxDescontoNFe.Text = objAUX.FormatDec("0", 2, True)
            .TextBoxDescontoNFe.MaxLength = 10
            .TextBoxDescontoNFe.TextAlign = HorizontalAlignment.Right
            .TextBoxDocumento.MaxLength = 14
            .TextBoxDocumento.TextAlign = HorizontalAlignment.Left
            .TextBoxIE.MaxLength = 14
            .TextBoxIE.TextAlign = HorizontalAlignment.Left
            .TextBoxCodigo.MaxLength = 15
            .TextBoxCodigo.TextAlign = HorizontalAlignment.Left
            .TextBoxSUFRAMA.MaxLength = 9
            .TextBoxCodigo.TextAlign = HorizontalAlignment.Left

            .TabControlDadosNFe.Anchor = Anchors.Top + Anchors.Bottom + Anchors.Left + Anchors.Right
            .TabControlNFe.Anchor = Anchors.Top + Anchors.Bottom + Anchors.Left + Anchors.Right
            .lblTopLine.Anchor = Anchors.Top + Anchors.Left + Anchors.Right
            .lblLeftLine.Anchor = Anchors.Top + Anchors.Bottom + Anchors.Left
            .lblRightLine.Anchor = Anchors.Top + Anchors.Bottom + Anchors.Right
            .lblMiddleLine.Anchor = Anchors.Bottom + Anchors.Left + Anchors.Right
            .lblBottomLine.Anchor = Anchors.Bottom + Anchors.Left + Anchors.Right

            .LabelTipoDocumento.Anchor = Anchors.Top
            .ComboBoxTipoDocumento.Anchor = Anchors.Top
            .LabelFinalidadeEmissao.Anchor = Anchors.Top + Anchors.Right
            .ComboBoxFinalidadeEmissao.Anchor = Anchors.Top + Anchors.Right
            .TextBoxNatureza.Anchor = Anchors.Top + Anchors.Left + Anchors.Right
            .LabelDescontoNFe.Anchor = Anchors.Top + Anchors.Right
            .TextBoxDescontoNFe.Anchor = Anchors.Top + Anchors.Right

            .ButtonF9.Anchor = Anchors.Bottom
            .ButtonF12.Anchor = Anchors.Bottom
            .CheckBoxAlteraEstoque.Anchor = Anchors.Bottom + Anchors.Right
            .RichTextBoxinfAdFisco.Anchor = Anchors.Top + Anchors.Bottom + Anchors.Left + Anchors.Right

            .ListViewProdutos.Anchor = Anchors.Top + Anchors.Bottom + Anchors.Left + Anchors.Right
            .ListViewNFeReferenciada.Anchor = Anchors.Top + Anchors.Bottom + Anchors.Left + Anchors.Right
            .DataGridViewCV.Anchor = Anchors.Top + Anchors.Bottom + Anchors.Left + Anchors.Right
            .ButtonXML.Anchor = Anchors.Bottom + Anchors.Left

            ' ControlesForm runs after all the properties above are set, so it sees the final
            ' anchors, lengths and styles of every control.
            ControlesForm(.Controls)

            .WindowState = FormWindowState.Maximized

        End With


    End Sub

    ''' <summary>
    ''' Intercepts WM_SYSCOMMAND (&amp;H112) with SC_CLOSE (&amp;HF060), which is the close request
    ''' from the title bar or system menu. That request calls objAUX.MostrarDesktop and is swallowed
    ''' instead of reaching the base handler, so the default close processing does not run.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Windows.Forms.Message)
        Select Case m.Msg
            Case &H112
                If m.WParam.ToInt32 = &HF060 Then
                    objAUX.MostrarDesktop()
                    Exit Sub
                End If
        End Select
        MyBase.WndProc(m)

    End Sub

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' 512 is the Win32 CS_NOCLOSE class style. OR-ing it into the base parameters disables
            ' the Close item and button of the window class while keeping the other styles.
            cp.ClassStyle = cp.ClassStyle Or 512
            Return cp
        End Get
    End Property

    Private Sub ButtonF9_Click(sender As Object, e As EventArgs) Handles ButtonF9.Click

        Sair("N")

    End Sub

    ''' <summary>
    ''' Validates the note, asks for confirmation and saves it. The button is disabled while it
    ''' works, and every exit path turns it back on: the connection failure, the normal end and the
    ''' Catch.
    ''' </summary>
    Private Sub ButtonF12_Click(sender As Object, e As EventArgs) Handles ButtonF12.Click

        Try

            ' Runs only while the button is enabled, so a second click during processing does
            ' nothing.
            If Me.ButtonF12.Enabled Then
                Me.ButtonF12.Enabled = False

                With Me
                    Dim oControlFocus As Control = Nothing
                    ' The focus target defaults to TabControlNFe/TabPageNFe. The serial and nature
                    ' checks leave it there and switch TabControlDadosNFe to TabPageDadosNFe
                    ' themselves, while the recipient and product checks point it at a page of
                    ' TabControlDadosNFe.
                    Dim oFocusTabControl As TabControl = .TabControlNFe
                    Dim oFocusTabPage As Windows.Forms.Control = .TabPageNFe
                    Dim sMsgAlerta As String = ""

                    'VALIDAÇÂO
                    Dim iValue As Integer = -1
                    ' The series must parse as a positive integer, so "0", "-1", "" or "A1" all
                    ' fail.
                    If Not Integer.TryParse(.TextBoxSerie.Text, iValue) OrElse iValue <= 0 Then
                        .TabControlDadosNFe.SelectedTab = .TabPageDadosNFe
                        ' Each failed check appends its message on a new line, so all problems are
                        ' shown together. Only the first failure sets the control to focus. For
                        ' example, series "0" plus an empty recipient name shows two lines and
                        ' focuses TextBoxSerie.
                        sMsgAlerta &= If(sMsgAlerta <> String.Empty, vbNewLine, "") & "Número de Série Inválido"
                        If oControlFocus Is Nothing Then oControlFocus = .TextBoxSerie
                    End If
                    If .TextBoxNatureza.Text = String.Empty Then
                        .TabControlDadosNFe.SelectedTab = .TabPageDadosNFe
                        sMsgAlerta &= If(sMsgAlerta <> String.Empty, vbNewLine, "") & "Descrição da Natureza Inválida"
                        If oControlFocus Is Nothing Then oControlFocus = .TextBoxNatureza
                    End If
                    If .TextBoxDestinatario.Text = String.Empty Then
                        sMsgAlerta &= If(sMsgAlerta <> String.Empty, vbNewLine, "") & "Identifique o Nome do Destinatário"
                        ' In a single-line If, all the colon-separated statements belong to the
                        ' Then part, so tab, page and control are set together only when no
                        ' earlier check has chosen a focus.
                        If oControlFocus Is Nothing Then oFocusTabControl = .TabControlDadosNFe : oFocusTabPage = .TabPageDestinatario : oControlFocus = .TextBoxDestinatario
                    End If
                    If Not ValidarDestinatario() Then
                        sMsgAlerta &= If(sMsgAlerta <> String.Empty, vbNewLine, "") & "Código do Destinatário não Localizado, ou não Informado !"
                        If oControlFocus Is Nothing Then oFocusTabControl = .TabControlDadosNFe : oFocusTabPage = .TabPageDestinatario : oControlFocus = .TextBoxCodigo
                    End If
                    If .TextBoxDocumento.Text = String.Empty Then
                        sMsgAlerta &= If(sMsgAlerta <> String.Empty, vbNewLine, "") & "Identifique o Documento do Destinatário"
                        If oControlFocus Is Nothing Then oFocusTabControl = .TabControlDadosNFe : oFocusTabPage = .TabPageDestinatario : oControlFocus = .TextBoxDocumento
                    End If
                    ' An empty or missing product list is an error, except when the purpose chosen
                    ' in the combo is a complementary or adjustment note. RetString with "-" and 2
                    ' picks the part of the combo text that is converted to enumfinNFe by its
                    ' description.
                    If oProdutos Is Nothing OrElse oProdutos.Count <= 0 Then
                        Dim fin As enumfinNFe = clsEnum.ToEnumFromDescription(Of enumfinNFe)(objSTR.RetString(.ComboBoxFinalidadeEmissao.Text, "-", 2).Trim)

                        If fin <> enumfinNFe.NFeComplementar AndAlso fin <> enumfinNFe.NFeAjuste Then
                            sMsgAlerta &= If(sMsgAlerta <> String.Empty, vbNewLine, "") & "Nenhum Produto Informado"
                            If oControlFocus Is Nothing Then oFocusTabControl = .TabControlDadosNFe : oFocusTabPage = .TabPageProdutos : oControlFocus = .ButtonProduto
                        End If
                    End If

                    'FIM DA VALIDACAO
                    If sMsgAlerta <> String.Empty Then
                        MessageBox.Show(sMsgAlerta, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        If oControlFocus IsNot Nothing Then
                            oFocusTabControl.SelectedTab = oFocusTabPage
                            oControlFocus.Focus()
                        End If
                    ElseIf MessageBox.Show("Esta Operação " & If(.CheckBoxAlteraEstoque.Checked, "", "NÃO ") & "FARÁ Movimentação de Estoque !" & vbNewLine & "Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ' The XML is updated before connecting, and the save below works on
                        ' oNotasAvulsas with the stock flag and a server connection type.
                        AtualizarXML(True, False)

                        If Not Conectar(Me) Then .ButtonF12.Enabled = True : Exit Sub
                        GravaNfeAvulsas(Me, oNotasAvulsas, .CheckBoxAlteraEstoque.Checked, Auxiliar.TipoConexao.Servidor)

                        AlteraEstoque("W")

                        ' After saving, the change flag is cleared and the content snapshot is
                        ' rebuilt, so Alterou returns False until the user edits again.
                        bForcaQAlterou = False
                        sGuardaDados = ""
                        MontaStringConteudo(.Controls, sGuardaDados)
                    End If
                    .ButtonF12.Enabled = True
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro (ButtonF12_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.ButtonF12.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Adds a referenced NF-e chosen in FormNFeChaveXML. When that dialog loaded a source XML, the
    ''' code fills the recipient from its issuer and lets the user pick items from it to append to
    ''' oProdutos.
    ''' </summary>
    Private Sub ButtonIncluirNFeRef_Click(sender As Object, e As EventArgs) Handles ButtonIncluirNFeRef.Click

        Dim frmReferenciada As FormNFeChaveXML
        frmReferenciada = New FormNFeChaveXML
        If frmReferenciada.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            AddInListNFeReferenciada(frmReferenciada.TextBoxChave.Text, frmReferenciada.TEditDataEmissao.Text)
            If frmReferenciada._oXMLOrigem IsNot Nothing AndAlso frmReferenciada._oXMLOrigem.infNFe IsNot Nothing Then
                If frmReferenciada._oXMLOrigem.infNFe.emit IsNot Nothing Then
                    AtualizarTelaDestinatario(frmReferenciada._oXMLOrigem.infNFe.emit)

                    ' The recipient is looked up by the document that AtualizarTelaDestinatario
                    ' has just placed in TextBoxDocumento; a failed lookup only warns and does not
                    ' stop the import.
                    If Not PesquisarDestinatarioByCNPJCPF(TextBoxDocumento.Text) Then
                        MessageBox.Show("Destinatário não Localizado" & vbNewLine & "Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                End If
                If frmReferenciada._oXMLOrigem.infNFe.det IsNot Nothing AndAlso frmReferenciada._oXMLOrigem.infNFe.det.Count > 0 Then
                    ' Builds a picker table: a checkbox column, shown first and editable, plus the
                    ' item sequence, code, EAN and description taken from each det entry, all
                    ' starting unchecked.
                    Dim dtProdutos As New DataTable
                    Dim oColumnsVisible As New List(Of clsColumnsVisible)
                    dtProdutos.Columns.Add("IDE_PRODUTO", GetType(String))
                    dtProdutos.Columns.Add("COD_PRODUTO", GetType(String))
                    dtProdutos.Columns.Add("COD_EAN", GetType(String))
                    dtProdutos.Columns.Add("DSC_PRODUTO", GetType(String))
                    dtProdutos.Columns.Add("CHECKBOX_PRODUTO", GetType(Boolean))
                    For Each prod As NFeSefaz.TNFeInfNFeDet In frmReferenciada._oXMLOrigem.infNFe.det
                        dtProdutos.Rows.Add(prod.nItem.ToString, prod.prod.cProd, prod.prod.cEAN, prod.prod.xProd, False)
                    Next

                    oColumnsVisible = New List(Of clsColumnsVisible)
                    oColumnsVisible.Add(New clsColumnsVisible("CHECKBOX_PRODUTO", "", 30, True))
                    oColumnsVisible.Add(New clsColumnsVisible("IDE_PRODUTO", "Seq", 30, False))
                    oColumnsVisible.Add(New clsColumnsVisible("COD_PRODUTO", "Código", 120, False))
                    oColumnsVisible.Add(New clsColumnsVisible("COD_EAN", "EAN", 120, False))
                    oColumnsVisible.Add(New clsColumnsVisible("DSC_PRODUTO", "Descrição", 250, False))

                    Dim dtProdutosSelected As DataTable = Nothing

                    If Browse(dtProdutos, oColumnsVisible, dtProdutosSelected) Then
                        For Each dtW As DataRow In dtProdutosSelected.Rows
                            ' The selected row is matched back to its det entry by nItem; an entry
                            ' with no match (-1) is skipped.
                            Dim iNItem As Integer = frmReferenciada._oXMLOrigem.infNFe.det.ToList.FindIndex(Function(bw As NFeSefaz.TNFeInfNFeDet) (bw.nItem = dtW("IDE_PRODUTO")))

                            If iNItem >= 0 Then
                                Dim ArraySize As Integer
                                If oProdutos Is Nothing Then
                                    ArraySize = 1
                                Else
                                    ArraySize = oProdutos.Count + 1
                                End If

                                ' oProdutos grows by one slot per selected item. With 2 existing
                                ' products, ArraySize becomes 3, ReDim Preserve gives indexes 0 to
                                ' 2, and the new item goes into index 2. A Nothing array starts at
                                ' a single slot, index 0.
                                ReDim Preserve oProdutos(ArraySize - 1)
                                ArraySize = ArraySize - 1
                                oProdutos(ArraySize) = frmReferenciada._oXMLOrigem.infNFe.det(iNItem)
                                ' Taxes are read into the appended item only when the source
                                ' issuer's UF differs from its recipient's UF and both blocks
                                ' exist.
                                If frmReferenciada._oXMLOrigem.infNFe.emit IsNot Nothing AndAlso frmReferenciada._oXMLOrigem.infNFe.dest IsNot Nothing AndAlso frmReferenciada._oXMLOrigem.infNFe.emit.enderEmit.UF <> frmReferenciada._oXMLOrigem.infNFe.dest.enderDest.UF Then
                                    LerImpostos(frmReferenciada._oXMLOrigem.infNFe, oProdutos(ArraySize))
                                End If
                            End If
                        Next
                        ' The list is redrawn once after all selected items have been appended,
                        ' not per item.
                        AddInListProdutos(oProdutos)
                    End If
                End If
            End If
        End If
        frmReferenciada.Dispose()

    End Sub

    ''' <summary>
    ''' Opens FormNAProdutos to add or change a product. A recipient name and document are required
    ''' first, and a connection must succeed.
    ''' </summary>
    Private Sub ButtonProduto_Click(sender As Object, e As EventArgs) Handles ButtonProduto.Click

        Dim frmProdutos As FormNAProdutos = Nothing

        Try
            If TextBoxDestinatario.Text = String.Empty Then
                MessageBox.Show("Identifique o Destinatário da Nota", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                TabControlDadosNFe.Focus()
                TabControlDadosNFe.SelectedTab = TabPageDestinatario
                TextBoxDestinatario.Focus()
                Exit Sub
            End If
            If TextBoxDocumento.Text = String.Empty Then
                MessageBox.Show("Identifique o Documento do Destinatário", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                TabControlDadosNFe.Focus()
                TabControlDadosNFe.SelectedTab = TabPageDestinatario
                TextBoxDocumento.Focus()
                Exit Sub
            End If
            If Not Conectar(Me) Then Exit Sub


            frmProdutos = New FormNAProdutos
            frmProdutos._oProdutos = oProdutos
            ' When the button caption, with "&" removed and in lower case, reads "alterar" (for
            ' example "&Alterar"), the editor receives the index of the first checked list row;
            ' otherwise it receives -1.
            frmProdutos._iPosProduto = If(ButtonProduto.Text.Replace("&", "").Trim.ToLower = "alterar", (ListViewProdutos.CheckedItems(0).Index), -1)
            frmProdutos._bForcaQAlterou = bForcaQAlterou
            frmProdutos._DocumentoDestino = TextBoxDocumento.Text.Trim
            ' The finality, document type and UF are taken from the selected combo items through
            ' RetString with "-": part 2 gives the finality description, and part 1 gives the
            ' document type code and UF text.
            Dim sdsfin As String = objSTR.RetString(Me.ComboBoxFinalidadeEmissao.Items(Me.ComboBoxFinalidadeEmissao.SelectedIndex).ToString, "-", 2).Trim
            frmProdutos._finNFe = clsEnum.ToEnumFromDescription(Of enumfinNFe)(sdsfin)
            sdsfin = objSTR.RetString(Me.ComboBoxTipoDocumento.Items(Me.ComboBoxTipoDocumento.SelectedIndex).ToString, "-", 1).Trim
            frmProdutos._tpNf = sdsfin
            sdsfin = objSTR.RetString(Me.ComboBoxUF.Items(Me.ComboBoxUF.SelectedIndex).ToString, "-", 1).Trim
            frmProdutos._TUf = clsEnum.ToEnumFromString(Of NFeSefaz.TUf)(sdsfin)

            ' oProdutos is replaced only when the editor returns Yes, but the forced-change flag
            ' is copied back whatever the result, so an edit the editor reports still counts as a
            ' change.
            If frmProdutos.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
                oProdutos = frmProdutos._oProdutos
                AddInListProdutos(oProdutos)
            End If
            bForcaQAlterou = frmProdutos._bForcaQAlterou

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro (ButtonProduto_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' The editor is disposed in Finally so it is released on both success and error.
            ' DoEvents then lets pending UI messages run.
            If frmProdutos IsNot Nothing Then
                frmProdutos.Dispose()
                frmProdutos = Nothing
                Application.DoEvents()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Loads an NFe XML file into the screen. Current edits are replaced, so unsaved changes
    ''' require confirmation, with No as the default.
    ''' </summary>
    Private Sub ButtonXML_Click(sender As Object, e As EventArgs) Handles ButtonXML.Click

        Dim oShowMSG As FrmShowAlert = Nothing

        Try
            If Alterou() Then
                If MessageBox.Show(Me, "Dados Alterados !" & vbNewLine & "Continuar Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If
            Dim ofile As New OpenFileDialog
            With ofile
                .AddExtension = False
                ' File and path existence checks are off, so the dialog can return a name that
                ' does not exist. An empty name ends the load, and a failed read is caught below.
                .CheckFileExists = False
                .CheckPathExists = False
                .Multiselect = False
                .InitialDirectory = sPathXMLSalvos
                .FileName = ""
                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            End With
            If ofile.FileName = String.Empty Then Exit Sub

            IniciaShow(oShowMSG, "Aguarde, Carregando XML !", Me, 0, True)

            ' The screen is cleared before parsing, so a file that fails to read or validate
            ' leaves the form empty.
            LimparTela()

            Dim oXMLOrigem As NFeSefaz.TNFe
            Dim oTools As New clsXMLJSonClass
            Dim StrXML As String = ""
            ' Read errors are swallowed: StrXML stays empty, the "<NFe" test fails, and the user
            ' sees "Erro ao Ler Arquivo XML" instead of the exception.
            Try
                StrXML = oTools.GetTAGFileXMLToString(ofile.FileName, "NFe")
            Catch ex As Exception

            End Try

            If StrXML.IndexOf("<NFe") >= 0 Then
                ' Country names written "Brasil" or "brasil" between tags become "BRASIL" before
                ' deserialization; other spellings are left as they are.
                StrXML = StrXML.Replace(">Brasil<", ">BRASIL<").Replace(">brasil<", ">BRASIL<")
                oXMLOrigem = oTools.GerarXMLToClass01(Of NFeSefaz.TNFe)(StrXML)
                If oXMLOrigem IsNot Nothing Then
                    oProdutos = Nothing
                    ' Products are taken straight from the file's det entries. If there are none,
                    ' AddInListProdutos does nothing, and the list was already emptied by
                    ' LimparTela.
                    oProdutos = oXMLOrigem.infNFe.det
                    AddInListProdutos(oProdutos)
                    AtualizarDadosTela(oXMLOrigem)
                Else
                    MessageBox.Show("Erro ao Validar Arquivo XML", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            Else
                MessageBox.Show("Erro ao Ler Arquivo XML", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro (ButtonXML_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' FechaShow runs on every exit, including the early exits before IniciaShow has set
            ' oShowMSG.
            FechaShow(oShowMSG)
        End Try

    End Sub

    Private Sub DataGridViewCV_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewCV.CellContentClick
        ' Header clicks have index -1 and are ignored. Only clicks on a link-column cell of an
        ' existing row delete that row's coupon, so the grid's new-row placeholder is never
        ' deleted.
        If e IsNot Nothing AndAlso e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 Then
            If DataGridViewCV.Columns(e.ColumnIndex).GetType = GetType(DataGridViewLinkColumn) Then
                If Not DataGridViewCV.Rows(e.RowIndex).IsNewRow Then
                    DeletarCupomVinculado(e.RowIndex)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps lstECFSeries and the items of the "nro_serie" combo column in step by adding the same
    ''' value to both.
    ''' </summary>
    Private Sub AddInCBOList(sDados As String)
        lstECFSeries.Add(sDados)
        DirectCast(DataGridViewCV.Columns("nro_serie"), DataGridViewComboBoxColumn).Items.Add(sDados)
    End Sub

    Private Sub AddInListNFeReferenciada(sDados As String, sDataEmissao As String)
        Dim oListViewItem As New ListViewItem
        Dim iIndex As Integer = -1

        ' FindItemWithText matches the first item whose text starts with the key. A key already
        ' listed has its date updated instead of being added twice.
        If ListViewNFeReferenciada.Items.Count > 0 Then
            oListViewItem = ListViewNFeReferenciada.FindItemWithText(sDados)
            If oListViewItem IsNot Nothing AndAlso oListViewItem.Index >= 0 Then iIndex = oListViewItem.Index
        End If
        If iIndex < 0 Then
            ' New rows are created with two empty cells so that SubItems(1) exists for the issue
            ' date below.
            ListViewNFeReferenciada.Items.Add(New ListViewItem(New String() {"", ""}))
            iIndex = ListViewNFeReferenciada.Items.Count - 1
        End If
        ListViewNFeReferenciada.Items(iIndex).Font = New System.Drawing.Font("Courier New", 10)
        ListViewNFeReferenciada.Items(iIndex).Text = sDados
        ListViewNFeReferenciada.Items(iIndex).SubItems(1).Text = sDataEmissao
    End Sub

    ''' <summary>
    ''' Rewrites ListViewProdutos from the array. Each item's nItem is renumbered in place as a
    ''' three-digit sequence (1 becomes "001"), and a missing vDesc is set to "0". A Nothing array
    ''' leaves the list untouched.
    ''' </summary>
    Private Sub AddInListProdutos(ByRef oXMLDet As NFeSefaz.TNFeInfNFeDet())
        If oXMLDet IsNot Nothing Then
            ListViewProdutos.BeginUpdate()
            Try
                ListViewProdutos.Items.Clear()
                Dim iIndex As Integer = 1
                For Each prod As NFeSefaz.TNFeInfNFeDet In oXMLDet
                    prod.nItem = iIndex.ToString.PadLeft(3, "0")
                    prod.prod.vDesc = If(prod.prod.vDesc, "0")
                    ' The decimal values are converted from "." to "," before FormatDec; for
                    ' example, a vUnCom of "12.5" is passed as "12,5". Unit price, quantity and
                    ' discount use 4 decimals, and the product total uses 2.
                    ListViewProdutos.Items.Add(New ListViewItem(New String() {prod.nItem,
                                                                               prod.prod.cProd,
                                                                               prod.prod.cEAN, prod.prod.xProd,
                                                                               objAUX.FormatDec(prod.prod.vUnCom.Replace(".", ","), 4, True),
                                                                               objAUX.FormatDec(prod.prod.qCom.Replace(".", ","), 4, True),
                                                                               objAUX.FormatDec(prod.prod.vDesc.Replace(".", ","), 4, True),
                                                                               objAUX.FormatDec(prod.prod.vProd.Replace(".", ","), 2, True),
                                                                               prod.prod.NCM,
                                                                               prod.prod.CEST,
                                                                               prod.prod.CFOP,
                                                                               GetCodigoCST(prod.imposto, "ICMS_SN")}))
                    ' iIndex is 1-based for nItem, so the row just added is at iIndex - 1.
                    ListViewProdutos.Items.Item(iIndex - 1).Font = New System.Drawing.Font("Courier New", 10)
                    iIndex += 1
                Next
            Catch ex As Exception
                ' Errors are rethrown with the method name prepended, and EndUpdate in Finally
                ' always runs so the list does not stay frozen.
                Throw New Exception("AddInListProdutos: " & vbNewLine & ex.Message)
            Finally
                ListViewProdutos.EndUpdate()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the current control contents, rebuilt by MontaStringConteudo, differ from
    ''' the sGuardaDados snapshot or when bForcaQAlterou is set. With an unchanged screen and the
    ''' flag cleared, it returns False.
    ''' </summary>
    Private Function Alterou() As Boolean
        Dim bAlterou As Boolean
        Dim sComparaDados As String = ""
        bAlterou = False
        MontaStringConteudo(Controls, sComparaDados)
        bAlterou = If(sGuardaDados <> sComparaDados OrElse bForcaQAlterou = True, True, False)
        Alterou = bAlterou
    End Function

End Class
