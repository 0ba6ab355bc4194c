' Moves a standalone note between this form's fields and an NFeSefaz.TNFe object, in both
' directions. AtualizarDadosTela fills the header fields, the referenced-document list and the ECF
' grid from a loaded TNFe. It then hands the recipient block to AtualizarTelaDestinatario and
' snapshots the screen into sGuardaDados. AtualizarTelaDestinatario fills the recipient fields
' from an emitter, a recipient or a tb_cliente/tb_fabricante DataTable, and records the name in
' sGuardaDestinatario. AtualizarXML builds a fresh TNFe from the fields, list, grid and oProdutos,
' serializes it and writes the file. Both directions share packed text formats: infCpl as
' "discount|flag", dest.xNome as "code - name" with "......" for an empty code, and refNFe items
' as "key|date|".
Imports Auxiliares.Auxiliar
Imports Auxiliares
Imports System.IO
Imports System.Data.SqlClient
Imports TorneRia
Imports ClassNota.NFeSefaz
Imports AlmeVik

Partial Public Class FormNotasAvulsas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only when oDados is exactly a TNFe whose infNFe is set; any other runtime type leaves
    ''' the screen untouched. oDados must not be Nothing, because GetType is called on it before the
    ''' other checks.
    ''' </summary>
    Private Sub AtualizarDadosTela(ByVal oDados As Object)
        Dim nPos As Integer = -1
        Dim nPos2 As Integer = -1
        Dim sTranslate As String

        If oDados.GetType = GetType(NFeSefaz.TNFe) AndAlso CType(oDados, NFeSefaz.TNFe) IsNot Nothing AndAlso CType(oDados, NFeSefaz.TNFe).infNFe IsNot Nothing Then
            With CType(oDados, NFeSefaz.TNFe)
                If .infNFe.ide IsNot Nothing Then

                    TextBoxNatureza.Text = .infNFe.ide.natOp

                    ' The series is copied only when the note has no emitter document or that
                    ' document equals the company's nro_cnpj. A note from another emitter keeps
                    ' the series already on screen.
                    If String.IsNullOrEmpty(.infNFe.emit.Item) OrElse drEmpresa("nro_cnpj").ToString.Trim = .infNFe.emit.Item.Trim Then
                        TextBoxSerie.Text = .infNFe.ide.serie
                    End If

                    If .infNFe.infAdic IsNot Nothing Then
                        RichTextBoxinfAdFisco.Text = .infNFe.infAdic.infAdFisco

                        ' infCpl is read in the "discount|flag" shape written by AtualizarXML. For
                        ' example, "10,00|True" puts "10,00" in the discount box and checks
                        ' Cliente, and any second piece other than "True" unchecks it. Text
                        ' without "|" changes neither control.
                        If .infNFe.infAdic.infCpl <> String.Empty Then
                            sTranslate = .infNFe.infAdic.infCpl
                            If sTranslate.IndexOf("|") >= 0 Then
                                TextBoxDescontoNFe.Text = objSTR.RetString(sTranslate, "|", 1).Trim()
                                RadioButtonCliente.Checked = If(objSTR.RetString(sTranslate, "|", 2) <> "True", False, True)
                            End If
                        End If
                    End If

                    ' tpNF goes to its XML attribute name, then to an Integer, then to a
                    ' Nota.enumtpNf description. The combo text sought is that number, " - ", and
                    ' the description without its first three characters. CInt throws if the
                    ' attribute name is not numeric.
                    sTranslate = clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeIdeTpNF)(.infNFe.ide.tpNF)
                    nPos = CInt(sTranslate)
                    sTranslate = clsEnum.ToDescriptionFromEnum(CType(nPos, Nota.enumtpNf))
                    If sTranslate <> String.Empty Then
                        sTranslate = nPos.ToString & " - " & sTranslate.Substring(3)
                        ' An exact match is required; with no match the first combo item is
                        ' selected instead of leaving the old choice.
                        nPos = Me.ComboBoxTipoDocumento.FindStringExact(sTranslate)
                        If nPos < 0 Then nPos = 0

                        Me.ComboBoxTipoDocumento.SelectedIndex = nPos

                    End If

                    ' Same path as the document type, except the whole description is used, so the
                    ' text sought is "n - " plus the full description.
                    sTranslate = clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TFinNFe)(.infNFe.ide.finNFe)
                    nPos = CInt(sTranslate)
                    sTranslate = clsEnum.ToDescriptionFromEnum(CType(nPos, Nota.enumfinNFe))
                    If sTranslate <> String.Empty Then
                        sTranslate = nPos.ToString & " - " & sTranslate
                        nPos = Me.ComboBoxFinalidadeEmissao.FindStringExact(sTranslate)
                        If nPos < 0 Then nPos = 0

                        Me.ComboBoxFinalidadeEmissao.SelectedIndex = nPos
                    End If

                    ' The list and grid are cleared only when the note carries references; a note
                    ' without NFref keeps whatever the screen already held.
                    If .infNFe.ide.NFref IsNot Nothing AndAlso .infNFe.ide.NFref.Count > 0 Then
                        Me.ListViewNFeReferenciada.Items.Clear()
                        Me.DataGridViewCV.Rows.Clear()

                        For Each oItem As NFeSefaz.TNFeInfNFeIdeNFref In .infNFe.ide.NFref
                            Select Case oItem.ItemElementName
                                Case NFeSefaz.ItemChoiceType1.refECF
                                    ' Each ECF reference is written into the grid's last row.
                                    ' Values go through CurrentCell, BeginEdit and EndEdit so the
                                    ' grid handles them as edits, and the commit is what leaves a
                                    ' fresh last row for the next reference.
                                    nPos2 = Me.DataGridViewCV.Rows.Count - 1
                                    Me.DataGridViewCV.CurrentCell = Me.DataGridViewCV.Rows(nPos2).Cells("nro_coo")
                                    Me.DataGridViewCV.BeginEdit(True)
                                    Me.DataGridViewCV.Rows(nPos2).Cells("nro_coo").Value = CType(oItem.Item, NFeSefaz.TNFeInfNFeIdeNFrefRefECF).nCOO
                                    Me.DataGridViewCV.EndEdit(CType(-1, DataGridViewDataErrorContexts))

                                    ' The model is matched by prefix "attributeName - " in the
                                    ' cell's combo editing control. With no match, index -1 clears
                                    ' the selection.
                                    sTranslate = clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeIdeNFrefRefECFMod)(CType(oItem.Item, NFeSefaz.TNFeInfNFeIdeNFrefRefECF).mod)
                                    Me.DataGridViewCV.CurrentCell = Me.DataGridViewCV.Rows(nPos2).Cells("cb_modelo")
                                    Me.DataGridViewCV.BeginEdit(True)
                                    Dim cboEditingControl As ComboBox = TryCast(Me.DataGridViewCV.EditingControl, ComboBox)
                                    If cboEditingControl IsNot Nothing Then
                                        nPos = cboEditingControl.FindString(sTranslate & " - ")
                                        If nPos < 0 Then nPos = -1
                                        cboEditingControl.SelectedIndex = nPos
                                    End If
                                    Me.DataGridViewCV.EndEdit(CType(-1, DataGridViewDataErrorContexts))


                                    ' An unknown ECF series is added through AddInCBOList first,
                                    ' so the exact-match lookup in the nro_serie combo can find
                                    ' it.
                                    sTranslate = CType(oItem.Item, NFeSefaz.TNFeInfNFeIdeNFrefRefECF).nECF
                                    If Not Me.lstECFSeries.Contains(sTranslate) Then
                                        Me.AddInCBOList(sTranslate)
                                    End If

                                    Me.DataGridViewCV.CurrentCell = Me.DataGridViewCV.Rows(nPos2).Cells("nro_serie")
                                    Me.DataGridViewCV.BeginEdit(True)
                                    cboEditingControl = TryCast(Me.DataGridViewCV.EditingControl, ComboBox)
                                    If cboEditingControl IsNot Nothing Then
                                        nPos = cboEditingControl.FindStringExact(sTranslate)
                                        If nPos < 0 Then nPos = -1
                                        cboEditingControl.SelectedIndex = nPos
                                    End If
                                    Me.DataGridViewCV.EndEdit(CType(-1, DataGridViewDataErrorContexts))

                                Case NFeSefaz.ItemChoiceType1.refNFe
                                    ' The refNFe Item is the "key|date|" string written by
                                    ' AtualizarXML; the date piece goes back through objDATA.SToC,
                                    ' the counterpart of the CToS used on save.
                                    AddInListNFeReferenciada(objSTR.RetString(oItem.Item.ToString, "|", 1), objDATA.SToC(objSTR.RetString(oItem.Item.ToString, "|", 2)))

                            End Select
                        Next
                        ' Resets the current cell after the loop, which expects the grid to have
                        ' at least one row.
                        Me.DataGridViewCV.CurrentCell = Me.DataGridViewCV.Rows(0).Cells(0)
                    End If

                End If

                ' Runs whenever infNFe exists, even if ide was missing, so the recipient is always
                ' refreshed from dest.
                AtualizarTelaDestinatario(.infNFe.dest)

                ' The snapshot is rebuilt only after every field is set, so it reflects the loaded
                ' note and not the previous screen.
                sGuardaDados = ""
                MontaStringConteudo(Me.Controls, sGuardaDados)
            End With

        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the runtime type of oEmitente: a TNFe emitter, a TNFe recipient, or a
    ''' DataTable row. Any other type fills nothing but still records sGuardaDestinatario at the
    ''' end.
    ''' </summary>
    Private Sub AtualizarTelaDestinatario(ByVal oEmitente As Object)
        Dim nPos As Integer = -1
        Dim oRow As DataRow

        If oEmitente.GetType = GetType(NFeSefaz.TNFeInfNFeEmit) Then
            With CType(oEmitente, NFeSefaz.TNFeInfNFeEmit)
                If oEmitente IsNot Nothing Then

                    ' Splits the "code - name" form written on save, and the "......" placeholder
                    ' turns back into an empty code. "123 - X" gives code "123", "...... - X"
                    ' gives code "", and a name without " - " clears the code.
                    If .xNome <> String.Empty AndAlso .xNome.IndexOf(" - ") > -1 Then
                        TextBoxCodigo.Text = objSTR.RetString(.xNome, " - ", 1).Trim()
                        TextBoxDestinatario.Text = objSTR.RetString(.xNome, " - ", 2).Trim()
                        TextBoxCodigo.Text = If(TextBoxCodigo.Text = "......", "", TextBoxCodigo.Text)
                    Else
                        TextBoxDestinatario.Text = .xNome
                        TextBoxCodigo.Text = ""
                    End If

                    TextBoxDocumento.Text = .Item
                    TextBoxIE.Text = .IE
                    ' The emitter block has no e-mail, so the field is cleared. SUFRAMA is not
                    ' touched in this branch.
                    TextBoxEMail.Text = ""
                    TextBoxFone.Text = .enderEmit.fone
                    TextBoxLogradouro.Text = .enderEmit.xLgr
                    TextBoxNumero.Text = .enderEmit.nro
                    TextBoxComplemento.Text = .enderEmit.xCpl
                    TextBoxBairro.Text = .enderEmit.xBairro
                    TextBoxCEP.Text = .enderEmit.CEP
                    TextBoxMunicipio.Text = .enderEmit.xMun

                    ' UF combo items start with "UF - ", so a prefix search is used; with no match
                    ' the current selection stays.
                    nPos = Me.ComboBoxUF.FindString(.enderEmit.UF.ToString & " - ")
                    If nPos >= 0 Then Me.ComboBoxUF.SelectedIndex = nPos

                End If

            End With
        ElseIf oEmitente.GetType = GetType(NFeSefaz.TNFeInfNFeDest) Then
            With CType(oEmitente, NFeSefaz.TNFeInfNFeDest)

                If .xNome <> String.Empty AndAlso .xNome.IndexOf(" - ") > -1 Then
                    TextBoxCodigo.Text = objSTR.RetString(.xNome, " - ", 1).Trim()
                    ' Takes everything after the first " - ", so a name that itself contains " - "
                    ' stays whole: "12 - A - B" gives code "12" and name "A - B".
                    TextBoxDestinatario.Text = .xNome.Substring(.xNome.IndexOf(" - ") + 3).Trim()
                    TextBoxCodigo.Text = If(TextBoxCodigo.Text = "......", "", TextBoxCodigo.Text)
                Else
                    TextBoxDestinatario.Text = .xNome
                    TextBoxCodigo.Text = ""
                End If

                TextBoxDocumento.Text = .Item
                TextBoxIE.Text = .IE
                TextBoxEMail.Text = .email
                TextBoxFone.Text = .enderDest.fone
                TextBoxLogradouro.Text = .enderDest.xLgr
                TextBoxNumero.Text = .enderDest.nro
                TextBoxComplemento.Text = .enderDest.xCpl
                TextBoxBairro.Text = .enderDest.xBairro
                TextBoxCEP.Text = .enderDest.CEP
                TextBoxMunicipio.Text = .enderDest.xMun
                TextBoxSUFRAMA.Text = .ISUF
                nPos = Me.ComboBoxUF.FindString(.enderDest.UF.ToString & " - ")
                If nPos >= 0 Then Me.ComboBoxUF.SelectedIndex = nPos

            End With
        ElseIf oEmitente.GetType = GetType(DataTable) Then
            ' Only the first row is read, so the table needs at least one row. The TableName picks
            ' the column set, and an unrecognised name fills only CEP, SUFRAMA and UF.
            oRow = CType(oEmitente, DataTable).Rows(0)

            TextBoxCEP.Text = oRow("NRO_CEP").ToString
            TextBoxSUFRAMA.Text = oRow("COD_SUFRAMA").ToString
            If oRow("UF").ToString <> String.Empty Then
                nPos = Me.ComboBoxUF.FindString(oRow("UF").ToString & " - ")
                If nPos >= 0 Then Me.ComboBoxUF.SelectedIndex = nPos
            End If

            Select Case CType(oEmitente, DataTable).TableName.ToLower
                Case "tb_cliente"

                    TextBoxCodigo.Text = oRow("COD_CLIENTE").ToString
                    TextBoxEMail.Text = oRow("NOME_CONTATO").ToString

                    ' NOME_CONTATO may hold "contact / e-mail". When "/" appears after the first
                    ' character, the second piece is used only if it has "@" after its first
                    ' character; otherwise the first piece is kept. "Contato / x@y" gives "x@y",
                    ' while "Contato / Setor" gives "Contato".
                    nPos = TextBoxEMail.Text.IndexOf("/")
                    If nPos > 0 Then
                        TextBoxEMail.Text = objSTR.RetString(TextBoxEMail.Text, "/", 2).Trim
                        nPos = TextBoxEMail.Text.IndexOf("@")
                        If nPos <= 0 Then TextBoxEMail.Text = objSTR.RetString(oRow("NOME_CONTATO").ToString, "/", 1).Trim
                    End If

                    ' The DDD is prefixed to NRO_FONE, or to NRO_CELULAR when the landline is
                    ' empty.
                    TextBoxFone.Text = oRow("NRO_DDD").ToString.Trim & If(oRow("NRO_FONE").ToString = String.Empty, oRow("NRO_CELULAR").ToString, oRow("NRO_FONE").ToString)
                    TextBoxNumero.Text = oRow("NRO_IMOVEL").ToString
                    TextBoxBairro.Text = oRow("BAIRRO").ToString
                    TextBoxComplemento.Text = oRow("COMPLEMENTO").ToString
                    TextBoxLogradouro.Text = oRow("NOME_LOGRADOURO").ToString
                    TextBoxMunicipio.Text = oRow("MUNICIPIO").ToString
                    TextBoxIE.Text = oRow("INSC_ESTADUAL").ToString
                    TextBoxDocumento.Text = oRow("CNPJ_CPF").ToString
                    TextBoxDestinatario.Text = oRow("RAZAO_SOCIAL").ToString


                Case "tb_fabricante"
                    TextBoxCodigo.Text = oRow("COD_FABRICANTE").ToString
                    TextBoxEMail.Text = oRow("DSC_EMAIL").ToString
                    ' The mobile number is used only when DDD and landline together are empty; a
                    ' DDD with no number still counts as filled.
                    TextBoxFone.Text = oRow("DDD_TELEFONE").ToString.Trim & oRow("NRO_TELEFONE").ToString

                    If TextBoxFone.Text = String.Empty Then
                        TextBoxFone.Text = oRow("DDD_CELULAR").ToString.Trim & oRow("NRO_CELULAR").ToString
                    End If

                    ' Number and complement are cleared before SeparaLogradouro, so they stay
                    ' empty unless that call sets them from DSC_ENDERECO.
                    TextBoxLogradouro.Text = oRow("DSC_ENDERECO").ToString
                    TextBoxNumero.Text = ""
                    TextBoxComplemento.Text = ""

                    Nota.SeparaLogradouro(TextBoxLogradouro.Text, TextBoxNumero.Text, TextBoxComplemento.Text)

                    TextBoxBairro.Text = oRow("DSC_BAIRRO").ToString
                    TextBoxMunicipio.Text = oRow("DSC_MUNICIPIO").ToString
                    TextBoxIE.Text = oRow("INSCRICAO_ESTADUAL").ToString
                    TextBoxDocumento.Text = oRow("CNPJCPF").ToString
                    TextBoxDestinatario.Text = oRow("DSC_RAZAO").ToString

            End Select

        End If

        ' Recorded on every path, including unmatched types, so it always holds the name currently
        ' on screen.
        Me.sGuardaDestinatario = Me.TextBoxDestinatario.Text

    End Sub

    ''' <summary>
    ''' Returns True when a file was written, or when there is neither a dialog nor a change
    ''' (nothing to save). A cancelled dialog leaves FileName empty, so nothing is written and False
    ''' comes back.
    ''' </summary>
    Private Function AtualizarXML(ByVal bAlterou As Boolean, ByVal bDialog As Boolean) As Boolean
        Dim bResult As Boolean = False
        Dim sFile As String = ""
        Dim sRetorno As String = ""
        Dim nCount As Integer

        Try
            sFile = ""
            sRetorno = ""
            If bDialog Then
                'Exporta para XML e grava
                Dim SaveFileDialog1 As New SaveFileDialog
                With SaveFileDialog1

                    .Filter = "NFe|*.xml"
                    .Title = "Salvar NFe como"

                End With

                ' The dialog result is not checked; cancel is detected only by the empty FileName
                ' below.
                SaveFileDialog1.ShowDialog()
                sFile = SaveFileDialog1.FileName
            Else
                If bAlterou Then
                    sFile = "ultima_nfe_avulsas.xml"
                Else
                    bResult = True
                End If
            End If

            If sFile <> String.Empty Then
                ' Path.Combine returns its second argument when that is rooted, so a full path
                ' from the dialog is kept. The fixed "ultima_nfe_avulsas.xml" lands in
                ' sPathXMLSalvos.
                sFile = System.IO.Path.Combine(sPathXMLSalvos, sFile)

                ' -- Inicio
                Me.oNotasAvulsas = New NFeSefaz.TNFe
                ' The note is rebuilt from scratch on every save, so nothing from a previously
                ' loaded TNFe carries over. Each nested block is created only if the constructor
                ' left it Nothing.
                If Me.oNotasAvulsas.infNFe Is Nothing Then
                    Me.oNotasAvulsas.infNFe = New NFeSefaz.TNFeInfNFe
                End If
                If Me.oNotasAvulsas.infNFe.ide Is Nothing Then
                    Me.oNotasAvulsas.infNFe.ide = New NFeSefaz.TNFeInfNFeIde
                End If
                If Me.oNotasAvulsas.infNFe.emit Is Nothing Then
                    Me.oNotasAvulsas.infNFe.emit = New NFeSefaz.TNFeInfNFeEmit
                End If
                If Me.oNotasAvulsas.infNFe.emit.enderEmit Is Nothing Then
                    Me.oNotasAvulsas.infNFe.emit.enderEmit = New NFeSefaz.TEnderEmi
                End If
                If Me.oNotasAvulsas.infNFe.dest Is Nothing Then
                    Me.oNotasAvulsas.infNFe.dest = New NFeSefaz.TNFeInfNFeDest
                End If
                If Me.oNotasAvulsas.infNFe.dest.enderDest Is Nothing Then
                    Me.oNotasAvulsas.infNFe.dest.enderDest = New NFeSefaz.TEndereco
                End If

                Me.oNotasAvulsas.infNFe.infAdic = New NFeSefaz.TNFeInfNFeInfAdic

                Me.oNotasAvulsas.infNFe.ide.serie = Me.TextBoxSerie.Text
                Me.oNotasAvulsas.infNFe.ide.natOp = Me.TextBoxNatureza.Text

                ' Each line break (CRLF, CR or LF) becomes ". ". For example, "A" CRLF "B" is saved as
                ' "A. B", so line breaks do not come back on load.
                Me.oNotasAvulsas.infNFe.infAdic.infAdFisco = Me.RichTextBoxinfAdFisco.Text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, ". ")
                ' Stored as "discount|True" or "discount|False", the shape AtualizarDadosTela
                ' splits on load.
                Me.oNotasAvulsas.infNFe.infAdic.infCpl = Me.TextBoxDescontoNFe.Text & "|" & Me.RadioButtonCliente.Checked.ToString()

                ' Tipo
                sRetorno = objSTR.RetString(Me.ComboBoxTipoDocumento.Items(Me.ComboBoxTipoDocumento.SelectedIndex).ToString, "-", 1).Trim()
                ' Combo items look like "n - description"; the trimmed text before the first "-"
                ' is the XML attribute name, so "1 - ..." gives "1". A combo with no selection
                ' makes Items(-1) throw.
                Me.oNotasAvulsas.infNFe.ide.tpNF = clsEnum.ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeIdeTpNF)(sRetorno)
                ' Finalidade
                sRetorno = objSTR.RetString(Me.ComboBoxFinalidadeEmissao.Items(Me.ComboBoxFinalidadeEmissao.SelectedIndex).ToString, "-", 1).Trim()
                ' Same pattern as the document type, using the purpose combo.
                Me.oNotasAvulsas.infNFe.ide.finNFe = clsEnum.ToEnumFromXmlAttrName(Of NFeSefaz.TFinNFe)(sRetorno)

                ' An empty code becomes "......", so xNome always carries the " - " separator the
                ' load side splits on: code "" with name "X" is saved as "...... - X".
                Me.oNotasAvulsas.infNFe.dest.xNome = If(Me.TextBoxCodigo.Text.Trim = String.Empty, "......", Me.TextBoxCodigo.Text) & " - " & Me.TextBoxDestinatario.Text
                Me.oNotasAvulsas.infNFe.dest.Item = Me.TextBoxDocumento.Text
                ' The choice rests only on trimmed length: 11 digits give CPF and 14 give CNPJ,
                ' but a punctuated CPF such as "000.000.000-00" is 14 characters and is saved as
                ' CNPJ.
                Me.oNotasAvulsas.infNFe.dest.ItemElementName = If(Me.TextBoxDocumento.Text.Trim.Length > 11, NFeSefaz.ItemChoiceType3.CNPJ, NFeSefaz.ItemChoiceType3.CPF)
                Me.oNotasAvulsas.infNFe.dest.IE = Me.TextBoxIE.Text
                Me.oNotasAvulsas.infNFe.dest.email = Me.TextBoxEMail.Text

                Me.oNotasAvulsas.infNFe.dest.enderDest.fone = Me.TextBoxFone.Text
                Me.oNotasAvulsas.infNFe.dest.enderDest.xLgr = Me.TextBoxLogradouro.Text
                Me.oNotasAvulsas.infNFe.dest.enderDest.nro = Me.TextBoxNumero.Text
                Me.oNotasAvulsas.infNFe.dest.enderDest.xCpl = Me.TextBoxComplemento.Text
                Me.oNotasAvulsas.infNFe.dest.enderDest.xBairro = Me.TextBoxBairro.Text
                Me.oNotasAvulsas.infNFe.dest.enderDest.CEP = Me.TextBoxCEP.Text
                Me.oNotasAvulsas.infNFe.dest.enderDest.xMun = Me.TextBoxMunicipio.Text
                Me.oNotasAvulsas.infNFe.dest.ISUF = Me.TextBoxSUFRAMA.Text

                ' The UF is the text before the first "-" of the selected item, converted by enum
                ' name rather than XML attribute name.
                sRetorno = objSTR.RetString(Me.ComboBoxUF.Items(Me.ComboBoxUF.SelectedIndex).ToString, "-", 1).Trim()
                Me.oNotasAvulsas.infNFe.dest.enderDest.UF = clsEnum.ToEnumFromString(Of NFeSefaz.TUf)(sRetorno)

                ' Each list row with text appends one refNFe, growing the array by one with ReDim
                ' Preserve. The date piece is left empty when the second column is blank, giving
                ' "key||".
                For Each oItemLV As ListViewItem In Me.ListViewNFeReferenciada.Items
                    If oItemLV.Text <> String.Empty Then
                        If Me.oNotasAvulsas.infNFe.ide.NFref Is Nothing Then
                            nCount = 1
                        Else
                            nCount = Me.oNotasAvulsas.infNFe.ide.NFref.Count + 1
                        End If

                        ReDim Preserve Me.oNotasAvulsas.infNFe.ide.NFref(nCount - 1)

                        Me.oNotasAvulsas.infNFe.ide.NFref(nCount - 1) = New NFeSefaz.TNFeInfNFeIdeNFref

                        Me.oNotasAvulsas.infNFe.ide.NFref(nCount - 1).ItemElementName = NFeSefaz.ItemChoiceType1.refNFe
                        Me.oNotasAvulsas.infNFe.ide.NFref(nCount - 1).Item = oItemLV.Text & "|" & If(oItemLV.SubItems(1).Text.Trim <> "", objDATA.CToS(oItemLV.SubItems(1).Text.Trim), "") & "|"

                    End If
                Next

                ' The grid's new-row placeholder is skipped. nCount works as a flag, -1 to skip
                ' and 0 to add, and a row is added when serie, COO or model is non-empty. An empty
                ' cell value compares equal to String.Empty, so untouched cells do not count.
                For Each oRowDG As DataGridViewRow In Me.DataGridViewCV.Rows
                    If Not oRowDG.IsNewRow Then
                        nCount = -1
                        If CBool(oRowDG.Cells("nro_serie").Value <> String.Empty) OrElse CBool(oRowDG.Cells("nro_coo").Value <> String.Empty) OrElse CBool(oRowDG.Cells("cb_modelo").Value <> String.Empty) Then
                            nCount = 0
                        End If

                        If nCount = 0 Then

                            If Me.oNotasAvulsas.infNFe.ide.NFref Is Nothing Then
                                nCount = 1
                            Else
                                nCount = Me.oNotasAvulsas.infNFe.ide.NFref.Count + 1
                            End If

                            ReDim Preserve Me.oNotasAvulsas.infNFe.ide.NFref(nCount - 1)

                            Me.oNotasAvulsas.infNFe.ide.NFref(nCount - 1) = New NFeSefaz.TNFeInfNFeIdeNFref

                            Me.oNotasAvulsas.infNFe.ide.NFref(nCount - 1).ItemElementName = NFeSefaz.ItemChoiceType1.refECF
                            Me.oNotasAvulsas.infNFe.ide.NFref(nCount - 1).Item = New NFeSefaz.TNFeInfNFeIdeNFrefRefECF
                            CType(Me.oNotasAvulsas.infNFe.ide.NFref(nCount - 1).Item, NFeSefaz.TNFeInfNFeIdeNFrefRefECF).nCOO = CType(oRowDG.Cells("nro_coo").Value, String)
                            CType(Me.oNotasAvulsas.infNFe.ide.NFref(nCount - 1).Item, NFeSefaz.TNFeInfNFeIdeNFrefRefECF).nECF = CType(oRowDG.Cells("nro_serie").Value, String)

                            ' The model enum is set only when the cell has a value, using the text
                            ' before its first "-".
                            If oRowDG.Cells("cb_modelo").Value <> String.Empty Then
                                sRetorno = objSTR.RetString(CStr(oRowDG.Cells("cb_modelo").Value), "-", 1).Trim()
                                CType(Me.oNotasAvulsas.infNFe.ide.NFref(nCount - 1).Item, NFeSefaz.TNFeInfNFeIdeNFrefRefECF).mod = clsEnum.ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeIdeNFrefRefECFMod)(sRetorno)
                            End If

                        End If

                    End If
                Next

                ' The product list is attached as held in oProdutos; this method does not build
                ' it.
                Me.oNotasAvulsas.infNFe.det = oProdutos

                sRetorno = ""
                ' An empty serialization result skips the write and leaves the result False.
                sRetorno = oXMLClass.GerarClassToXML(Of NFeSefaz.TNFe)(Me.oNotasAvulsas)

                If sRetorno <> String.Empty Then
                    System.IO.File.WriteAllText(sFile, sRetorno)
                    bResult = True
                End If

            End If
        Catch ex As Exception
            ' Any failure is rethrown as a new Exception whose message is "AtualizarXML:" plus the
            ' original message, so callers see only that text.
            Throw New Exception("AtualizarXML: " & vbCrLf & ex.Message)
        End Try

        Return bResult
    End Function

End Class
