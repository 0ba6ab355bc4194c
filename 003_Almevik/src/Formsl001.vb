' A lookup dialog that runs one of several database searches on the text typed in pesquisaTextBox
' and hands the result back through public fields. The caller sets cOpcao, oSelecao and optionally
' sCodProduto, sCodPrd or prefilled text. Load then sets the caption and which Active/Inactive and
' Exclusive controls apply. Shown or the Enter key dispatches on cOpcao to Fabricante, Controlado,
' Detalhe, Produto or Promocao. Each search shows a FrmShowAlert while querying; when rows come
' back, a FormbrowsePrd grid lets the user pick one, the form closes and drPesquisa (or
' dtContolados for controlled products) holds the choice. bSair and bStatus record an F9 exit or a
' close with no result.
#Region "Imports"

Imports Auxiliares.FuncoesBase
Imports System.Collections
Imports Conexao
Imports Conexao.ADOSeven

#End Region
Public Class Formsl001

    ''' <summary>
    ''' Result table of the latest Fabricante, Detalhe or Promocao query; replaced by a new
    ''' DataTable on each search and set to Nothing on Load, so a caller reading it before any
    ''' search gets Nothing.
    ''' </summary>
    Public objtable As New DataTable
    ''' <summary>
    ''' Filled by ProPublicas.PsqControlado in the controlled-product search; it is set to Nothing
    ''' when no rows come back, so callers must test for Nothing before reading rows.
    ''' </summary>
    Public dtContolados As New DataTable
    ''' <summary>
    ''' Shared command object: each search sets CommandText and Connection before reading, and the B
    ''' and M searches clear and refill its parameters.
    ''' </summary>
    Public oGenericSql As New GenericCommand
    Private ObjAdoGeneric As New GenericSql
    ''' <summary>
    ''' Grid browser: BrowseTable returns the row the user picked, or Nothing when no row is chosen.
    ''' </summary>
    Private objbrowser As New FormbrowsePrd
    ''' <summary>
    ''' Set by the caller; its sStatus of "A" or "E" locks the Active/Inactive choice in Load for
    ''' the P and C options and is passed on to PsqProduto.
    ''' </summary>
    Public oSelecao As New ProPublicas.PadraoSelecao
    ''' <summary>
    ''' Set True when the form is left with F9, or by FormClosing when it closes with no result and
    ''' bCon is False.
    ''' </summary>
    Public bSair As Boolean
    ''' <summary>
    ''' True when Active was selected at the F9 exit; FormClosing also sets it True on a close with
    ''' no result.
    ''' </summary>
    Public bStatus As Boolean
    ''' <summary>
    ''' Set True when the controlled search text is numeric; nothing in this form resets it to
    ''' False.
    ''' </summary>
    Public bPesqNum As Boolean

    ''' <summary>
    ''' Passed through unchanged to ProPublicas.PsqProduto.
    ''' </summary>
    Public _bTecnica As Boolean

    Public sSelecionado As String = New String(String.Empty)
    Public sCodPrd As String = New String(String.Empty)
    ''' <summary>
    ''' Chooses the search: A, B, F, O go to Fabricante, C to Controlado, D and S to Detalhe, P to
    ''' Produto and M to Promocao. It is always compared upper-cased, so "p" behaves like "P".
    ''' </summary>
    Public cOpcao As Char = "P"c
    ''' <summary>
    ''' Wait alert, recreated at the start of each search and closed in that search's Finally and
    ''' again in KeyDown's Finally.
    ''' </summary>
    Private oMsg As New Auxiliares.FrmShowAlert
    ''' <summary>
    ''' SQL text built up by the searches before it is assigned to oGenericSql.CommandText.
    ''' </summary>
    Private AuxString As String = New String(String.Empty)
    ''' <summary>
    ''' Set to "A" by Fabricante when an active-only filter is appended; Produto declares a local
    ''' sStatus that hides this field.
    ''' </summary>
    Dim sStatus As String
    Public arrCodLoja As New ArrayList
    ''' <summary>
    ''' The chosen row: non-Nothing means a selection was made, and FormClosing reads it to decide
    ''' whether the close counts as an exit.
    ''' </summary>
    Public drPesquisa As DataRow = Nothing
    Public sCodProduto As String = String.Empty
    Private bTimer As Boolean = True
    ''' <summary>
    ''' When True, Detalhe and Produto skip their "not found" message boxes; it is also passed to
    ''' PsqProduto.
    ''' </summary>
    Public bEsc As Boolean = False
    ''' <summary>
    ''' Read only in FormClosing: when True, a close with no chosen row does not set bSair or
    ''' bStatus.
    ''' </summary>
    Public bCon As Boolean = False

    Private _oData As New Auxiliares.Data

    ''' <summary>
    ''' Shows the Exclusive flag in red while checked; its Checked value is what Produto passes to
    ''' PsqProduto.
    ''' </summary>
    Private Sub ExclusivoCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExclusivoCheckBox.CheckedChanged
        Try
            If ExclusivoCheckBox.Checked Then
                ExclusivoCheckBox.ForeColor = Color.Red
            Else
                ExclusivoCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ExclusivoCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Records an exit: bSair True and bStatus from the Active radio, then closes. KeyDown also
    ''' calls this for the F9 key.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F9Button.Click

        Try
            ' The button is disabled during the handler, so a repeated click while it is disabled
            ' is ignored; the Catch re-enables it if anything fails.
            If F9Button.Enabled = True Then
                F9Button.Enabled = False
                bSair = True
                If AtivoRadioButton.Checked = True Then
                    bStatus = True
                Else
                    bStatus = False
                End If
                F9Button.Enabled = True
                Me.Close()
            End If
        Catch ex As Exception
            F9Button.Enabled = True
        End Try
    End Sub

#Region "Métodos"
    ''' <summary>
    ''' Controlled-product search: PsqControlado fills dtContolados using the store code, the typed
    ''' text and "A" or "E" from the radio buttons. Any rows close the form with the results left in
    ''' dtContolados; no rows shows a message and returns focus to the text box. The radio buttons
    ''' disabled here are re-enabled by KeyDown's Finally.
    ''' </summary>
    Private Sub Controlado()

        Try
            AtivoRadioButton.Enabled = False
            InativoRadioButton.Enabled = False


            oMsg = New Auxiliares.FrmShowAlert
            oMsg.lblMSG.Text = "Consultando a Base..."
            oMsg.Show(Me)
            oMsg.lblMSG.Refresh()
            oMsg.Refresh()

            If IsNumeric(Trim(pesquisaTextBox.Text)) Then
                bPesqNum = True
            End If

            'Alteramos a pesquisa para utilizar a classe
            ProPublicas.PsqControlado(dtContolados, ProPublicas.sCodLoja, pesquisaTextBox.Text, CStr(IIf(AtivoRadioButton.Checked, "A", "E")), True)

            ' With no rows, the message names the register searched (Active or Inactive), and
            ' dtContolados is cleared to Nothing so the caller sees no result.
            If dtContolados.Rows.Count = 0 Then
                If AtivoRadioButton.Checked Then
                    MessageBox.Show(Me, "Produto Não Localizado no Cadastro de Ativos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(Me, "Produto Não Localizado no Cadastro de Inativos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                dtContolados = Nothing
                pesquisaTextBox.Select()
                Exit Sub
            Else
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Pesquisa Produto", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' Runs on every path, including the early Exit Sub, so the wait alert never stays
            ' open.
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Detail search used for options D and S: StringConexao.SelectDetalheProduto builds the SQL
    ''' from the trimmed text, the rows are read into objtable under the name TB_PRODUTO_DETALHE and
    ''' shown in the grid with mode "G".
    ''' </summary>
    Private Sub Detalhe()

        Try
            AuxString = String.Empty
            oMsg = New Auxiliares.FrmShowAlert
            oMsg.lblMSG.Text = "Consultando a Base..."
            oMsg.Show(Me)
            oMsg.lblMSG.Refresh()
            oMsg.Refresh()

            AuxString = StringConexao.SelectDetalheProduto(Trim(pesquisaTextBox.Text))
            objtable = New DataTable
            oGenericSql.CommandText = AuxString
            oGenericSql.Connection = GenericCommand.GenericConnection

            ObjAdoGeneric.GenericReadSql(objtable, oGenericSql, "TB_PRODUTO_DETALHE")
            ' The alert is closed before any message box or grid opens so it does not sit over
            ' them; the Finally closes it again harmlessly.
            Auxiliares.Auxiliar.FechaShow(oMsg)
            If objtable.Rows.Count = 0 Then
                If Not bEsc Then
                    ' Option S searches substances, so it gets its own not-found wording.
                    If (cOpcao.ToString.ToUpper = "S") Then
                        MessageBox.Show(Me, "Substância Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(Me, "Detalhe Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
                drPesquisa = Nothing
                pesquisaTextBox.Select()
                pesquisaTextBox.SelectAll()
            Else
                ' A non-Nothing row ends the lookup; Nothing leaves the form open with the text
                ' selected for a new search.
                drPesquisa = objbrowser.BrowseTable(objtable, "Detalhe", "G", , , , True, True, , )
                If Not drPesquisa Is Nothing Then
                    Me.Close()
                Else
                    drPesquisa = Nothing
                    pesquisaTextBox.Select()
                    pesquisaTextBox.SelectAll()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Detalhe", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try
    End Sub
#End Region

#Region "Eventos do Form"

    ''' <summary>
    ''' A close that happens without F9, without a chosen row and with bCon False is treated as an
    ''' exit with Active status. Exceptions are swallowed so closing is never blocked.
    ''' </summary>
    Private Sub Formsl001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            If bSair = False AndAlso drPesquisa Is Nothing AndAlso bCon = False Then
                bSair = True
                bStatus = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resets the dialog to Active and no result, then sets the caption and which status controls
    ''' apply for cOpcao. For C and P, oSelecao.sStatus can lock the status: for example, "E" checks
    ''' Inactive and disables Active, and for P "A" disables Inactive.
    ''' </summary>
    Private Sub Formsl001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            AtivoRadioButton.Enabled = True
            InativoRadioButton.Enabled = True
            AtivoRadioButton.Checked = True
            ' Cleared so a caller reading objtable before any search sees Nothing rather than an
            ' old table.
            objtable = Nothing

            bSair = False
            pesquisaTextBox.Select()
            'Status
            Select Case cOpcao.ToString.ToUpper
                Case "B"
                    NomeLabel.Text = "Fornecedor"
                Case "C"
                    NomeLabel.Text = "Produtos Controlados"
                    ' Controlled searches start on Active and never use the Exclusive filter.
                    AtivoRadioButton.Checked = True
                    InativoRadioButton.Checked = False
                    ExclusivoCheckBox.Visible = False
                    ExclusivoCheckBox.Checked = False
                    If oSelecao.sStatus = "E" Then
                        InativoRadioButton.Checked = True
                        AtivoRadioButton.Enabled = False
                    End If
                Case "D"
                    NomeLabel.Text = "Detalhe"
                    InativoRadioButton.Visible = False
                    AtivoRadioButton.Visible = False
                Case "F"
                    NomeLabel.Text = "Fabricante"
                Case "P"
                    NomeLabel.Text = "Produtos"
                    If oSelecao.sStatus = "A" Then
                        AtivoRadioButton.Checked = True
                        InativoRadioButton.Enabled = False

                    ElseIf oSelecao.sStatus = "E" Then
                        InativoRadioButton.Checked = True
                        AtivoRadioButton.Enabled = False
                    End If
                    ' Only the product search shows Exclusive, and it starts checked.
                    ExclusivoCheckBox.Visible = True
                    ExclusivoCheckBox.Checked = True
                Case "M"
                    NomeLabel.Text = "Promoção"
                    ' Promotion, detail and substance searches ignore the status, so the radio
                    ' buttons are hidden.
                    AtivoRadioButton.Visible = False
                    InativoRadioButton.Visible = False
                Case "O"
                    NomeLabel.Text = "Pessoas"
                Case "S"
                    NomeLabel.Text = "Substância"
                    InativoRadioButton.Visible = False
                    AtivoRadioButton.Visible = False
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro  Formsl001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' When the caller prefilled the search text, a synthetic Enter is sent through the KeyDown
    ''' handler so the search runs as soon as the form appears.
    ''' </summary>
    Private Sub Formsl001_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Timer1.Enabled = True
        bTimer = True

        If pesquisaTextBox.Text <> String.Empty Then
            FormSl001_KeyDown(pesquisaTextBox, New KeyEventArgs(Keys.Enter))
        End If
    End Sub

    ''' <summary>
    ''' Manufacturer, supplier and person search for options A, B, F and O. It builds the SQL in
    ''' AuxString, appends a status filter and ORDER BY, runs the query into objtable and lets the
    ''' user pick a row. An empty search asks for confirmation first; answering No leaves through
    ''' Exit Sub, and the Finally still closes the alert.
    ''' </summary>
    Private Sub Fabricante()
        Dim sMsg As String = "Não Localizado !"
        Try

            AuxString = String.Empty
            sStatus = String.Empty
            objtable = New DataTable
            drPesquisa = Nothing
            oMsg = New Auxiliares.FrmShowAlert
            oMsg.lblMSG.Text = "Consultando a Base..."
            oMsg.Show(Me)
            oMsg.Refresh()
            oMsg.lblMSG.Refresh()

            Select Case cOpcao.ToString.ToUpper
                Case "A"
                    oMsg.Refresh()
                    oMsg.lblMSG.Refresh()
                    ' Option A: the base query takes the text and sCodProduto, and the filter is
                    ' on STATUS_PROFAB.
                    AuxString = StringConexao.Fabricante(Trim(pesquisaTextBox.Text), "A", sCodProduto)
                    If pesquisaTextBox.Text = "" Then
                        If MessageBox.Show(Me, "Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", "Informação", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            If AtivoRadioButton.Checked Then
                                ' Decides between AND and WHERE by finding "WHERE" after position
                                ' 0. The test is case-sensitive, so a query "SELECT ... WHERE X=1"
                                ' gets " AND STATUS_PROFAB = 'A' ORDER BY DSC_FANTASIA", while one
                                ' without an upper-case WHERE gets its own WHERE clause.
                                If AuxString.IndexOf("WHERE") > 0 Then
                                    AuxString &= " AND STATUS_PROFAB = 'A' ORDER BY DSC_FANTASIA"
                                Else
                                    AuxString &= " where STATUS_PROFAB = 'A' ORDER BY DSC_FANTASIA"
                                End If
                                sStatus = "A"
                            ElseIf InativoRadioButton.Checked Then
                                If AuxString.IndexOf("WHERE") > 0 Then
                                    AuxString &= " AND STATUS_PROFAB  = 'E' ORDER BY DSC_FANTASIA"
                                Else
                                    AuxString &= " where STATUS_PROFAB  = 'E' ORDER BY DSC_FANTASIA"
                                End If
                            Else
                                ' With neither radio button checked, no status filter is applied
                                ' and only the ordering is added.
                                AuxString &= " ORDER BY DSC_FANTASIA"
                            End If
                        Else
                            Exit Sub
                        End If
                    Else
                        If AtivoRadioButton.Checked Then
                            If AuxString.IndexOf("WHERE") > 0 Then
                                AuxString &= " AND STATUS_PROFAB = 'A' ORDER BY DSC_FANTASIA"
                            Else
                                AuxString &= " WHERE STATUS_PROFAB = 'A' ORDER BY DSC_FANTASIA"
                            End If
                        ElseIf InativoRadioButton.Checked Then
                            If AuxString.IndexOf("WHERE") > 0 Then
                                AuxString &= " AND STATUS_PROFAB = 'E' ORDER BY DSC_FANTASIA"
                            Else
                                AuxString &= " WHERE STATUS_PROFAB = 'E' ORDER BY DSC_FANTASIA"
                            End If
                        End If
                    End If
                Case "B"
                    oMsg.Refresh()
                    oMsg.lblMSG.Refresh()
                    ' Option B: the supplier query is matched by code, or by name prefix when the
                    ' text is not a number.
                    AuxString = CStr(StringConexao.Produto_Fornecedor(False))
                    If Trim(pesquisaTextBox.Text) = String.Empty Then
                        If MessageBox.Show(Me, "Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", "Informação", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                            Exit Sub
                        End If
                    End If
                    If Auxiliares.Publicas.objAUX.TestNumero(Trim(pesquisaTextBox.Text)) = False Then
                        ' For non-numeric text, the manufacturer code equality becomes a prefix
                        ' match. For example, "ABC" binds @CODFAB so that DSC_FANTASIA LIKE
                        ' 'ABC%'.
                        AuxString = AuxString.Replace("TB_PRODUTO_FORNECEDOR.COD_FABRICANTE = @CODFAB", "TB_FABRICANTE.DSC_FANTASIA LIKE @CODFAB + '%'")
                    End If
                    ' Removes any built-in active filter and ordering so the status chosen on the
                    ' form and a single ORDER BY can be appended below.
                    AuxString = AuxString.Replace("STATUS_PROFAB = 'A' AND", "")
                    AuxString = AuxString.Replace("ORDER BY DSC_FANTASIA", "")

                    If AtivoRadioButton.Checked Then
                        If AuxString.IndexOf("WHERE") > 0 Then
                            AuxString &= " AND STATUS_PROFAB = 'A' ORDER BY DSC_FANTASIA"

                        Else
                            AuxString &= " where STATUS_PROFAB = 'A' ORDER BY DSC_FANTASIA"
                        End If
                        sStatus = "A"
                    ElseIf InativoRadioButton.Checked Then
                        If AuxString.IndexOf("WHERE") > 0 Then
                            AuxString &= " AND STATUS_PROFAB  = 'E' ORDER BY DSC_FANTASIA"
                        Else
                            AuxString &= " where STATUS_PROFAB  = 'E' ORDER BY DSC_FANTASIA"
                        End If
                    Else
                        AuxString &= " ORDER BY DSC_FANTASIA"
                    End If
                    sMsg = "Fornecedor Não Localizado !"
                    ' Cleared first so parameters bound by an earlier search on this shared
                    ' command are not sent again; @CODFAB carries the trimmed text for either the
                    ' code or the name match.
                    With Me.oGenericSql.Parameters
                        .Clear()
                        .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                        .AddWithValue("@CODPRO", sCodProduto)
                        .AddWithValue("@CODFAB", Trim(pesquisaTextBox.Text))
                    End With

                ' Options F and O share the "C1" base query. O keeps only COD_TIPO_FABRICANTE 'O'
                ' or 'C', and F excludes those types.
                Case "F", "O"
                    AuxString = StringConexao.Fabricante(Trim(pesquisaTextBox.Text), "C1")

                    If pesquisaTextBox.Text.Trim() = String.Empty Then

                        oMsg.Refresh()
                        oMsg.lblMSG.Refresh()
                        If MessageBox.Show(Me, "Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            If cOpcao.ToString.ToUpper = "O" Then
                                If AuxString.IndexOf("WHERE") > 0 Then
                                    AuxString &= " AND TB_FABRICANTE.COD_TIPO_FABRICANTE IN('O','C') "
                                Else
                                    AuxString &= " WHERE TB_FABRICANTE.COD_TIPO_FABRICANTE IN('O','C') "
                                End If
                            ElseIf AuxString.IndexOf("WHERE") > 0 Then
                                AuxString &= " AND TB_FABRICANTE.COD_TIPO_FABRICANTE NOT IN('O','C')"
                            Else
                                AuxString &= " WHERE TB_FABRICANTE.COD_TIPO_FABRICANTE NOT IN('O','C')"
                            End If
                            If AtivoRadioButton.Checked Then
                                ' In an empty search ISNULL treats a missing STATUS_FABRICANTE as
                                ' active, so such rows appear under Active; the typed search below
                                ' compares the column directly, which leaves NULL-status rows out.
                                AuxString &= " AND ISNULL(STATUS_FABRICANTE,'A') = 'A' ORDER BY DSC_FANTASIA"
                                sStatus = "A"
                            ElseIf InativoRadioButton.Checked Then
                                AuxString &= " AND ISNULL(STATUS_FABRICANTE,'A') = 'E' ORDER BY DSC_FANTASIA"
                            Else
                                AuxString &= " ORDER BY DSC_FANTASIA"
                            End If
                        Else
                            Exit Sub
                        End If
                    Else
                        oMsg.Refresh()
                        oMsg.lblMSG.Refresh()
                        If cOpcao.ToString.ToUpper = "O" Then
                            If AuxString.IndexOf("WHERE") > 0 Then
                                AuxString &= " AND TB_FABRICANTE.COD_TIPO_FABRICANTE  IN('O','C')"
                            Else
                                AuxString &= " WHERE TB_FABRICANTE.COD_TIPO_FABRICANTE  IN('O','C')"
                            End If
                        ElseIf AuxString.IndexOf("WHERE") > 0 Then
                            AuxString &= " AND TB_FABRICANTE.COD_TIPO_FABRICANTE NOT IN('O','C') "
                        Else
                            AuxString &= " WHERE TB_FABRICANTE.COD_TIPO_FABRICANTE  NOT IN('O','C') "
                        End If
                        If AtivoRadioButton.Checked Then
                            ' In the typed F/O search, the ORDER BY comes only with a status
                            ' filter.
                            AuxString &= " AND STATUS_FABRICANTE = 'A' ORDER BY DSC_FANTASIA"
                        ElseIf InativoRadioButton.Checked Then
                            AuxString &= " AND STATUS_FABRICANTE = 'E' ORDER BY DSC_FANTASIA"
                        End If
                    End If
            End Select

            ' Common execution for all four options; sMsg carries the option-specific not-found
            ' text.
            objtable = New DataTable
            oGenericSql.CommandText = AuxString
            oGenericSql.Connection = GenericCommand.GenericConnection
            ObjAdoGeneric.GenericReadSql(objtable, oGenericSql, "Fabricante")
            Auxiliares.Auxiliar.FechaShow(oMsg)

            If objtable.Rows.Count = 0 Then
                MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                pesquisaTextBox.Select()
                pesquisaTextBox.SelectAll()
                Exit Sub
            Else
                ' A non-Nothing row closes the form; a cancelled grid keeps it open with the text
                ' selected for another try.
                drPesquisa = objbrowser.BrowseTable(objtable, "FABRICANTE", "F", , , , True, True, , )
                If Not drPesquisa Is Nothing Then
                    Me.Close()
                Else
                    drPesquisa = Nothing
                    pesquisaTextBox.Select()
                    pesquisaTextBox.SelectAll()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Fabricante", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Promotion search for option M: StringConexao.PromoProduto builds the SQL, the store code
    ''' from Publicas.drEmpresa, sCodPrd and the typed text are bound as parameters, and the rows
    ''' are shown in the grid with mode "M".
    ''' </summary>
    Private Sub Promocao()
        Try
            oMsg = New Auxiliares.FrmShowAlert
            oMsg.lblMSG.Text = "Consultando a Base..."
            oMsg.Show(Me)
            oMsg.lblMSG.Refresh()

            oMsg.Refresh()

            oGenericSql.CommandText = StringConexao.PromoProduto(pesquisaTextBox.Text, False)
            With oGenericSql.Parameters
                ' Parameters are cleared before rebinding because oGenericSql is shared with the
                ' other searches.
                .Clear()
                .AddWithValue("@codloja", Trim(Auxiliares.Publicas.drEmpresa("COD_LOJA").ToString))
                .AddWithValue("@codpro", Trim(sCodPrd))
                .AddWithValue("@codpromo", Trim(pesquisaTextBox.Text))
            End With

            objtable = New DataTable
            oGenericSql.Connection = GenericCommand.GenericConnection
            ObjAdoGeneric.GenericReadSql(objtable, oGenericSql, "Promocao")
            Auxiliares.Auxiliar.FechaShow(oMsg)

            If objtable.Rows.Count = 0 Then
                MessageBox.Show("Promoção Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                pesquisaTextBox.Select()
                pesquisaTextBox.SelectAll()
                Exit Sub
            Else
                drPesquisa = objbrowser.BrowseTable(objtable, "Promoção", "M", , , , True, True, , )
                If Not drPesquisa Is Nothing Then
                    Me.Close()
                Else
                    drPesquisa = Nothing
                    pesquisaTextBox.Select()
                    pesquisaTextBox.SelectAll()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Promocao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Product search. For option P, ProPublicas.PsqProduto runs the query and returns the chosen
    ''' row in drPesquisa. Any other option falls back to the controlled lookup that fills
    ''' dtContolados.
    ''' </summary>
    Private Sub Produto()
        Dim sStatus As String = New String(String.Empty)
        Try
            objtable = New DataTable
            AtivoRadioButton.Enabled = False
            InativoRadioButton.Enabled = False

            oMsg = New Auxiliares.FrmShowAlert
            oMsg.lblMSG.Text = "Consultando a Base..."
            oMsg.Show(Me)
            oMsg.lblMSG.Refresh()

            oMsg.Refresh()
            If cOpcao.ToString.ToUpper = "P" Then
                ' The status sent depends on the text: numeric text with Active sends "" so a code
                ' lookup matches any status, while other text with Active sends "A". Inactive
                ' always sends "E". For example, "7891" on Active gives "", and "DIP" on Active
                ' gives "A".
                If Auxiliares.Publicas.objAUX.TestNumero(pesquisaTextBox.Text) Then
                    sStatus = CStr(IIf(AtivoRadioButton.Checked, "", "E"))
                Else
                    sStatus = CStr(IIf(AtivoRadioButton.Checked, "A", "E"))
                End If

                oGenericSql.Connection = GenericCommand.GenericConnection
                ProPublicas.PsqProduto(Trim(pesquisaTextBox.Text), sStatus, ExclusivoCheckBox.Checked, oSelecao, drPesquisa, oGenericSql, ProPublicas.sCodLoja, bEsc, False, True, False, False, False, _bTecnica, "", "P")
                If drPesquisa Is Nothing Then
                    If Not bEsc Then
                        If AtivoRadioButton.Checked Then
                            MessageBox.Show(Me, "Produto Não Localizado no Cadastro de Ativos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show(Me, "Produto Não Localizado no Cadastro de Inativos ! ", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    End If
                    drPesquisa = Nothing
                    pesquisaTextBox.Select()
                    pesquisaTextBox.SelectAll()
                Else
                    ' When Active was searched but the returned row is not active, the "Produto
                    ' Excluído !" notice is shown for 2000 ms; the form still closes and returns
                    ' that row.
                    If AtivoRadioButton.Checked = True Then
                        If drPesquisa("STATUS_PRODUTO").ToString <> "A" Then
                            ' The wait alert is disposed and pending messages pumped so it
                            ' disappears before the notice reuses oMsg.
                            Auxiliares.Auxiliar.FechaShowAndNull(oMsg)
                            Application.DoEvents()
                            Auxiliares.Auxiliar.IniciaShow(oMsg, "Produto Excluído !", Me, 2000, True)
                        End If
                    End If
                    Me.Close()
                End If
            Else
                sStatus = CStr(IIf(AtivoRadioButton.Checked, "A", "E"))

                If IsNumeric(Trim(pesquisaTextBox.Text)) Then
                    bPesqNum = True
                End If

                'Alteramos a pesquisa de produto controlado para utiltizar o método da classe
                ProPublicas.PsqControlado(dtContolados, pesquisaTextBox.Text, CStr(IIf(AtivoRadioButton.Checked, "A", "E")), "", False)

                ' No rows clears dtContolados to Nothing and keeps the form open; any rows close
                ' it with the results in dtContolados.
                If dtContolados.Rows.Count = 0 Then
                    If AtivoRadioButton.Checked Then
                        MessageBox.Show(Me, "Produto Não Localizado no Cadastro de Ativos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(Me, "Produto Não Localizado no Cadastro de Inativos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    dtContolados = Nothing
                    pesquisaTextBox.Select()
                    pesquisaTextBox.SelectAll()
                    Exit Sub
                Else
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Pesquisa Produto", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try
    End Sub
#End Region

#Region "Eventos controles"
    ''' <summary>
    ''' Typing restores the white background; sender is used late-bound, so the handler relies on it
    ''' having a BackColor.
    ''' </summary>
    Private Sub Campos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles pesquisaTextBox.KeyPress
        Try
            If CType(sender.BackColor, Color) <> Color.White Then sender.BackColor = Color.White
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter runs the search chosen by cOpcao, and F9 behaves as the F9 button. An unlisted cOpcao
    ''' does nothing.
    ''' </summary>
    Private Sub FormSl001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim ev As New EventArgs

        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    Select Case cOpcao.ToString.ToUpper
                        Case "A", "B", "F", "O"
                            Fabricante()
                        Case "C"
                            Controlado()
                        Case "D", "S"
                            Detalhe()
                        Case "P"
                            Produto()
                        Case "M"
                            Promocao()
                    End Select

                Case Keys.F9
                    F9Button_Click(F9Button, ev)

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Both radio buttons are re-enabled after every key handled here, including one that
            ' Load disabled from oSelecao.sStatus.
            AtivoRadioButton.Enabled = True
            InativoRadioButton.Enabled = True

            ' Safety net that closes a wait alert a search may have left open.
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Upper-cases every typed character, so the search text always reaches the queries in
    ''' capitals.
    ''' </summary>
    Private Sub Formsl001_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            e.KeyChar = Char.ToUpper(e.KeyChar)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Formsl001_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the focused search box in blue; KeyPress and Validating return it to white.
    ''' </summary>
    Private Sub Campos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles pesquisaTextBox.GotFocus
        Try
            sender.BackColor = Color.CornflowerBlue
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Campos_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles pesquisaTextBox.Validating
        Try
            sender.BackColor = Color.White
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
