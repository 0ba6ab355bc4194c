' Runs a modal dialog where the user picks a client, optionally checks a store and a dependent,
' and enters a start and end date. Pressing Enter in the client or dependent box calls Pesquisar,
' which stores the found rows and codes in the shared publica fields and fills the boxes through
' PreencheForm and Formatar. For a client, it also presets the dates through
' PegaUltimaDataVendaTitulo and AtuaVar. F12 runs Confirmar, which writes publica.dateDe and
' publica.dateAte and closes with OK, while F9 closes with Cancel. Load clears the dates and calls
' Desenhar before IniVar, and Shown presets the dates once from the company billing date.
Imports System.Data.SqlClient

Imports ClassNota
Imports Almevik.ProPublicas
Imports TorneRia

Imports Conexao

Imports Auxiliares
Imports TorneRia.Publicas


Public Class FormSl003

#Region "Declarações"

    ''' <summary>
    ''' One-shot guard for FormSl003_Shown, so the default dates and focus are applied only on the
    ''' first Shown that finds the client box focusable.
    ''' </summary>
    Private _bAtivou As Boolean
    ''' <summary>
    ''' Mode selector: "P" makes Confirmar accept based only on publica.oForDataRow, and "CT" makes
    ''' Desenhar label the period "Vencimento".
    ''' </summary>
    Private sParam1 As String
    ''' <summary>
    ''' When "P", Desenhar labels the first box "Fornecedor" instead of "Cliente".
    ''' </summary>
    Private sParam2 As String
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _oFuncao As New TorneRia.SFuncoes
    Dim _oData As New Auxiliares.Data
    ''' <summary>
    ''' Read by Pesquisar for FundoFixo and FundoRotativo clients: when True, it clears and disables
    ''' the dates and the store box and sends focus to F12, so Confirmar accepts with empty dates.
    ''' </summary>
    Public _bCheck As Boolean

#End Region

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        ' Both buttons are disabled before closing so a repeated click or key cannot run Sair
        ' twice.
        Me.F9Button.Enabled = False
        Me.F12Button.Enabled = False
        Sair(False)
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            ' FormSl003_KeyDown calls this handler directly, so the Enabled test is repeated here
            ' to ignore calls made while a previous confirmation is still running.
            If Me.F12Button.Enabled = True Then
                ' Selecting the button first moves focus off the current box, so its Validated
                ' event (for example, the store check in LojaTextBox_Validated) runs before
                ' Confirmar reads the fields.
                Me.F12Button.Select()
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False
                If Confirmar() Then
                    Sair(True)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The Finally block runs on every path, including after Sair. F9 ends enabled, and F12
            ' stays disabled when Confirmar reset the client selection.
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = (sParam1 = "P" OrElse publica.oCliDataRow IsNot Nothing)
        End Try

    End Sub

    Private Sub medtAte_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles medtAte.GotFocus
        Me.medtAte.SelectAll()
    End Sub

    Private Sub medtDe_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles medtDe.GotFocus
        Me.medtDe.SelectAll()
    End Sub

    ''' <summary>
    ''' Detects whether the user edited a box after a search by comparing its text with the string
    ''' Formatar builds from the stored row. The client comparison ignores case, but the dependent
    ''' comparison does not. "E" and "F" always answer False. Calling it with "C" also refreshes
    ''' publica.oTipoCliente as a side effect of Formatar.
    ''' </summary>
    Private Function Alterou(ByVal cFuncao As Char) As Boolean
        Dim bRet As Boolean = False

        Select Case cFuncao
            Case "C"
                bRet = (String.Compare(Me.Formatar("C").ToUpper, Me.clienteTextBox.Text.ToUpper) <> 0)
            Case "D"
                bRet = (String.Compare(Me.Formatar("D"), Me.dependenteTextBox.Text) <> 0)
            Case "E"

            Case "F"

        End Select

        Return bRet
    End Function

    ''' <summary>
    ''' Fills the date boxes from yyyymmdd-style strings produced by DToS: sData sets the start
    ''' date, and cFuncao decides the end date. "I" copies sData, and "M" picks the later of the
    ''' start date and sDtFatat.
    ''' </summary>
    Private Sub AtuaVar(ByVal cFuncao As Char, ByVal sDtFatat As String, ByVal sData As String)

        Try

            ' A RENVOTRA setting (any case) always leaves the start date blank. Any failure in the
            ' lookup or the conversion also blanks it.
            If TorneRia.Publicas.oLoja.sQVerDt.ToUpper.IndexOf("RENVOTRA") > -1 Then
                Me.medtDe.Text = ""
            Else
                Me.medtDe.Text = _oData.SToC(sData)
            End If

        Catch ex As Exception
            Me.medtDe.Text = ""
        End Try

        Select Case cFuncao
            Case "I"
                Me.medtAte.Text = _oData.SToC(sData)
            ' Example for "M": with a start of 10/05 and a billing date of 01/05, the end becomes
            ' 10/05; with a start of 20/04, the end becomes 01/05, so the end is never before the
            ' start.
            Case "M"
                If _oData.CToD(Me.medtDe.Text) > _oData.SToD(sDtFatat) Then
                    Me.medtAte.Text = Me.medtDe.Text
                Else
                    Me.medtAte.Text = _oData.SToC(sDtFatat)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Validates the selection and publishes the chosen dates; F12Button_Click closes with OK only
    ''' when this returns True. An empty client box or a missing client row returns False without
    ''' any message.
    ''' </summary>
    Private Function Confirmar() As Boolean

        Dim bRet As Boolean

        Try

            bRet = False

            Select Case sParam1

                Case "P"

                    If publica.oForDataRow IsNot Nothing Then
                        bRet = True
                    End If

                Case Else

                    ' Any non-empty trim passes this test, since IsNot compares references and the
                    ' trimmed text is not the String.Empty instance.
                    If clienteTextBox.Text.Trim IsNot String.Empty Then

                        If publica.oCliDataRow IsNot Nothing Then

                            ' Or (not OrElse) evaluates both sides, so Formatar runs for both the
                            ' client and the dependent. A mismatch on either one wipes the whole
                            ' selection through IniVar.
                            If Alterou("C") Or Alterou("D") Then
                                Me.IniVar()
                                MessageBox.Show(Me, "Dados Alterados !" & vbCr & "Entre Novamente Com as Informações", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            Else

                                ' With prompts and literals excluded, a box the user left at
                                ' "__/__/____" reads as an empty string, so the tests below can
                                ' tell filled boxes from empty ones.
                                medtDe.TextMaskFormat = MaskFormat.ExcludePromptAndLiterals
                                medtAte.TextMaskFormat = MaskFormat.ExcludePromptAndLiterals

                                If (medtDe.Text <> String.Empty) And (medtAte.Text <> String.Empty) Then
                                    ' Literals are put back so TestData and Convert.ToDateTime see
                                    ' the "dd/mm/yyyy" form and not bare digits.
                                    medtDe.TextMaskFormat = MaskFormat.IncludeLiterals
                                    medtAte.TextMaskFormat = MaskFormat.IncludeLiterals

                                    If (Auxiliares.Publicas.objAUX.TestData(medtDe.Text) AndAlso Auxiliares.Publicas.objAUX.TestData(medtAte.Text)) Then

                                        ' Start and end are compared as the strings CToS returns,
                                        ' and an equal start and end is accepted.
                                        If _oData.CToS(Me.medtDe.Text) <= _oData.CToS(Me.medtAte.Text) Then

                                            ' The "A" culture is active only around the
                                            ' conversions, and "V" is restored right after them
                                            ' and again in the Catch block.
                                            _oData.CultureChange("A")

                                            publica.dateDe = Convert.ToDateTime(medtDe.Text)
                                            publica.dateAte = Convert.ToDateTime(medtAte.Text)
                                            bRet = True

                                            _oData.CultureChange("V")

                                        Else
                                            MessageBox.Show(Me, "Dados Inválidos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Me.medtDe.Focus()
                                        End If

                                    Else

                                        MessageBox.Show(Me, "Dados Inválidos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Me.medtDe.Focus()
                                    End If

                                ElseIf medtDe.Text <> String.Empty Then
                                    medtDe.TextMaskFormat = MaskFormat.IncludeLiterals
                                    If Auxiliares.Publicas.objAUX.TestData(medtDe.Text) Then
                                        _oData.CultureChange("A")
                                        publica.dateDe = Convert.ToDateTime(medtDe.Text)
                                        bRet = True
                                        _oData.CultureChange("V")
                                    Else
                                        MessageBox.Show(Me, "Dados Inválidos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If

                                ElseIf medtAte.Text <> String.Empty Then

                                    medtAte.TextMaskFormat = MaskFormat.IncludeLiterals
                                    If Auxiliares.Publicas.objAUX.TestData(medtAte.Text) Then
                                        _oData.CultureChange("A")
                                        publica.dateAte = Convert.ToDateTime(medtAte.Text)

                                        If medtDe.Text <> String.Empty Then
                                            bRet = Confirmar()

                                        Else
                                            bRet = True
                                        End If

                                        _oData.CultureChange("V")

                                    Else
                                        MessageBox.Show(Me, "Dados Inválidos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If

                                Else
                                    bRet = True
                                End If

                            End If

                        End If

                    End If

            End Select

        Catch ex As Exception
            _oData.CultureChange("V")
            MessageBox.Show(Me, ex.Message, "Erro Confirmar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Any exception inside Confirmar is shown and reported as False, so the dialog stays
        ' open.
        Return bRet

    End Function

    ''' <summary>
    ''' Sets anchors on the border-line controls and the layout, captions and masks of the fields. A
    ''' line control is recognised by sharing Linhaht's type, and its anchor is chosen by its
    ''' lowercased name cut to nine characters. That string must equal a case exactly, so "LinhaHT"
    ''' matches but "LinhaHT2" (giving "linhaht2") does not.
    ''' </summary>
    Private Sub Desenhar()

        Dim I As Integer = 0
        Dim sTemp As String

        While I <= Me.Controls.Count - 1
            If Equals(Me.Controls(I).GetType, Me.Linhaht.GetType) Then
                sTemp = LCase(Mid(Me.Controls(I).Name, 1, 9))
                Select Case sTemp
                    Case "linhaht"
                        Me.Controls(I).Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
                    Case "linhavl"
                        Me.Controls(I).Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom
                    Case "linhavr"
                        Me.Controls(I).Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom
                    Case "linhahb"
                        Me.Controls(I).Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
                    Case "linhahmt"
                        Me.Controls(I).Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
                    Case "linhahmb"
                        Me.Controls(I).Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
                End Select
            End If
            I += 1
        End While

        ClienteLabel.TextAlign = ContentAlignment.MiddleLeft
        ClienteLabel.AutoSize = True
        ClienteLabel.Anchor = AnchorStyles.Left
        ClienteLabel.BorderStyle = BorderStyle.None
        Select Case sParam2
            Case "P"
                Me.ClienteLabel.Text = "Fornecedor"
            Case Else
                Me.ClienteLabel.Text = "Cliente"
        End Select
        Me.clienteTextBox.Anchor = AnchorStyles.Left Or AnchorStyles.Right

        Me.DependenteLabel.TextAlign = ContentAlignment.MiddleLeft
        Me.DependenteLabel.AutoSize = True
        Me.DependenteLabel.Anchor = AnchorStyles.Left
        Me.DependenteLabel.BorderStyle = BorderStyle.None
        Me.DependenteLabel.Text = "Dependente"
        Me.dependenteTextBox.Anchor = AnchorStyles.Left Or AnchorStyles.Right

        PeriodoLabel.TextAlign = ContentAlignment.MiddleLeft
        PeriodoLabel.AutoSize = True
        PeriodoLabel.Anchor = AnchorStyles.Left
        PeriodoLabel.BorderStyle = BorderStyle.None
        PeriodoLabel.ForeColor = Color.Red
        Select Case sParam1
            Case "CT"
                PeriodoLabel.Text = "Vencimento"
            Case Else
                PeriodoLabel.Text = "Período"
        End Select


        Me.medtDe.Anchor = AnchorStyles.Left
        ' The "00/00/0000" mask accepts only digits, and Overwrite mode lets typing replace the
        ' prompt characters in place.
        Me.medtDe.Mask = "00/00/0000"
        Me.medtDe.InsertKeyMode = InsertKeyMode.Overwrite
        Me.medtDe.MaxLength = 10
        ' This default only lasts until FormSl003_Shown calls AtuaVar with the billing date.
        Me.medtDe.Text = Now.Date

        Me.medtAte.Anchor = AnchorStyles.Left
        Me.medtAte.Mask = "00/00/0000"
        Me.medtAte.InsertKeyMode = InsertKeyMode.Overwrite
        Me.medtAte.MaxLength = 10
        Me.medtAte.Text = Now.Date

    End Sub

    Private Sub FormSl003_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            _bAtivou = False  'para enganar tb no 1oforms

            ' Clearing the shared dates here keeps values from an earlier use of the dialog from
            ' reaching a caller when Confirmar accepts with an empty box.
            TorneRia.publica.dateAte = System.DateTime.MinValue
            TorneRia.publica.dateDe = System.DateTime.MinValue

            ' Desenhar sets the date defaults first, and IniVar then disables the date boxes so
            ' only the client box is editable.
            Desenhar()

            'inicializa Vars, Txt, Btn
            IniVar()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormSl003_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormSl003_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        Try
            ' CanFocus is checked so the setup waits for a Shown where the client box can actually
            ' take focus.
            If (Not _bAtivou) AndAlso _
                Me.clienteTextBox.CanFocus Then

                _bAtivou = (Not _bAtivou)

                ' Both arguments are the billing date, so start and end both default to it (start
                ' blank under RENVOTRA).
                AtuaVar("I", _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))),
                         _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))))

                Me.clienteTextBox.Focus()
                ' The timer runs Timer1_Tick, which pushes the window to the top after it has been
                ' shown.
                Me.Timer1.Enabled = True

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormSl003_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the display text "code - name" from the stored client or dependent row, or returns an
    ''' empty string when that row is Nothing. The "C" case also sets publica.oTipoCliente from
    ''' COD_TIPO_CLIENTE, so every client fill or comparison refreshes the client type.
    ''' </summary>
    Private Function Formatar(ByVal cFuncao As Char) As String
        Dim sResult As String = String.Empty

        Select Case cFuncao
            Case "C"
                If publica.oCliDataRow IsNot Nothing Then
                    sResult = publica.oCliDataRow.Item("COD_CLIENTE") & " - " & publica.oCliDataRow.Item("NOME_FANTASIA")
                    publica.oTipoCliente = CType(CInt(publica.oCliDataRow("COD_TIPO_CLIENTE")), Auxiliares.Auxiliar.tipoClienteEnum)
                End If
            Case "D"
                If publica.oDepDataRow IsNot Nothing Then
                    sResult = publica.oDepDataRow.Item("COD_DEPENDENTE") & " - " & publica.oDepDataRow.Item("NOME_CONSUMIDOR")

                End If
        End Select
        Return sResult

    End Function

    ''' <summary>
    ''' Resets the dialog to its starting state: it clears every shared selection field and leaves
    ''' only the client box enabled. F9 stays available, and F12 stays off until a client search
    ''' succeeds.
    ''' </summary>
    Private Sub IniVar()

        publica.oCliDataRow = Nothing
        publica.oDepDataRow = Nothing
        publica.oForDataRow = Nothing
        publica.oTipoCliente = Nothing
        publica.sCodCliente = String.Empty
        publica.sCodDependente = String.Empty
        LojaTextBox.Text = String.Empty
        Me.clienteTextBox.Text = ""
        Me.dependenteTextBox.Text = ""
        Me.clienteTextBox.Enabled = True
        Me.LojaTextBox.Enabled = False
        Me.dependenteTextBox.Enabled = False
        Me.medtDe.Enabled = False
        Me.medtAte.Enabled = False
        Me.F9Button.Enabled = True
        Me.F12Button.Enabled = False

    End Sub

    ''' <summary>
    ''' Checks a typed store code against the distinct stores that the query built from the selected
    ''' client's code returns. A match moves focus on; no match clears the box and selects it again.
    ''' A failed query or an empty result leaves the text as typed, and a missing client row ends in
    ''' the Catch block, which clears the box.
    ''' </summary>
    Private Sub LojaTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles LojaTextBox.Validated
        Dim cmdLoja As New GenericCommand
        Dim dtTable As New DataTable
        Dim frm As New FrmShowAlert
        Dim resRet As Boolean = False

        Try
            ' An empty store box skips the lookup, so no store restriction is checked.
            If Not Trim(LojaTextBox.Text) = String.Empty Then

                    frm.lblMSG.Text = "Verificando Loja"
                    frm.Show(Me)
                    frm.Refresh()
                    frm.lblMSG.Refresh()

                cmdLoja.Connection = GenericCommand.GenericConnection
                cmdLoja.CommandText = ComandoTxt.Distinct_Loja(Convert.ToString(publica.oCliDataRow.Item("COD_CLIENTE")))

                If _oAdo.GenericReadSql(dtTable, cmdLoja, "Loja", Nothing, True) Then
                    If dtTable.Rows.Count > 0 Then
                        For i As Integer = 0 To dtTable.Rows.Count - 1
                            ' The row value and the trimmed text are compared with VB's =
                            ' operator, so a code with padding that Trim does not remove would not
                            ' match.
                            If dtTable.Rows(i)("COD_LOJA") = Trim(LojaTextBox.Text) Then
                                resRet = True
                                Exit For
                            End If
                        Next

                        If resRet Then
                            If Me.dependenteTextBox.Enabled Then
                                Me.dependenteTextBox.Focus()
                            ElseIf Me.F12Button.Enabled Then
                                Me.F12Button.Select()
                            End If
                        Else
                            MessageBox.Show(Me, "Não Existem Vendas Abertas Para Esta Loja !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            LojaTextBox.Text = String.Empty
                            ' Reselecting is queued with BeginInvoke so it runs after the
                            ' Validated event finishes and the focus change that raised it is
                            ' complete.
                            BeginInvoke(New MethodInvoker(AddressOf LojaTextBox.Select))
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LojaTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
            LojaTextBox.Text = String.Empty

        Finally
            ' Closes the "Verificando Loja" alert on every path, including after an
            ' exception.
            Auxiliar.FechaShow(frm)
        End Try
    End Sub

    Private Sub PreencheForm(ByVal cFuncao As Char)
        Select Case cFuncao
            Case "C"
                Me.clienteTextBox.Text = Formatar("C")
            Case "D"
                Me.dependenteTextBox.Text = Formatar("D")
        End Select
    End Sub

    ''' <summary>
    ''' Presets the date fields from the client's earliest open ("A") sale.
    ''' </summary>
    Private Sub PegaUltimaDataVendaTitulo(ByVal sCdCli As String)

        ' Uses its own GenericSql instance and not the form's shared _oAdo.
        Dim oCmd As New GenericCommand
        Dim oTable As New System.Data.DataTable
        Dim oAdo As New Conexao.ADOSeven.GenericSql

        Dim sUlt As String

        Try

            sUlt = String.Empty

            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = ComandoTxt.Ultima_Venda()
            With oCmd.Parameters
                ' The client code is trimmed before use, and only sales with status "A" are
                ' considered.
                .AddWithValue("@COD_CLIENTE", Trim(sCdCli))
                .AddWithValue("@STATUS_VENDA", "A")
            End With

            If oAdo.GenericReadSql(oTable, oCmd, "venda", Nothing, True) Then

                ' GenericReadSql answers True only when a row was read, so Rows(0) is there.
                If GetValueDBNull(oTable.Rows(0).Item("data"), Nothing) <> Nothing Then
                    sUlt = _oData.DToS(CDate(GetValueDBNull(oTable.Rows(0).Item("data"), Nothing)))
                Else
                    ' A null date in the result reaches AtuaVar as an empty string, and any
                    ' failure to convert it blanks the start date there.
                    sUlt = ""
                End If

                ' Mode "M" uses the sale date as the start and the later of that date and the
                ' billing date as the end. When the query reads nothing, the dates set in Shown
                ' are kept.
                AtuaVar("M", _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))), sUlt)

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaUltimaDataVendaTitulo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the search for the box named by cFuncao and returns True only when a client was found
    ''' ("C"). The dependent branch ("D") returns False even after a successful search, and "F" does
    ''' nothing. Any exception is swallowed and also returns False.
    ''' </summary>
    Public Function Pesquisar(ByVal cFuncao As Char, ByVal pesquisaString As String) As Boolean

        Dim sAux As String = New String(String.Empty)
        Dim sAux2 As String = New String(String.Empty)

        Dim i As Integer

        Dim bRet As Boolean = False
        Dim bAchou As Boolean

        bAchou = False

        Try

            Select Case cFuncao
                Case "C"

                    ' Configuracao fills sAux with the sector filter for the current store. An
                    ' empty result leaves sAux empty, so no sector restriction is passed to the
                    ' search.
                    Configuracao(Me, "Filtro", "Setor", sAux, ConfiguracaoEnum.CadSetor, "", sCodLoja, Auxiliar.TipoConexao.traz_setor, "R")

                    If sAux <> String.Empty Then

                        ' The sector list is turned into a quoted SQL-style list, so a single
                        ' sector "05" becomes "'05'".
                        If sAux.IndexOf(",") < 0 Then
                            'somente 1 ocorrencia
                            sAux = "'" & sAux & "'"
                        Else

                            Auxiliares.Publicas.objAUX.AjeitaPath(sAux, ",")
                            sAux2 = String.Empty
                            ' For several sectors, the number of items comes from the commas
                            ' counted after AjeitaPath, and each item is wrapped in quotes and
                            ' joined again with commas.
                            For i = 0 To Auxiliares.Publicas.objSTR.Occurs(sAux, ",") - 1
                                If i > 0 Then sAux2 = sAux2 & ","
                                sAux2 = sAux2 & "'" & Auxiliares.Publicas.objSTR.RetString(sAux, ",", i + 1) & "'"
                            Next

                            sAux = sAux2

                        End If

                    End If

                    ' An empty search string means a search over the whole base, so the user is
                    ' asked first; answering No returns False and keeps the current selection.
                    If Trim(pesquisaString) = String.Empty Then
                        'se pulsou sem nada pesquisa toda base

                        If MessageBox.Show(Me, "Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                            Exit Function
                        End If
                    End If

                    ' The previous selection is cleared before searching, so a failed search never
                    ' leaves an older client in publica.oCliDataRow.
                    Me.IniVar()

                    If Diversos.PesquisaCliente(Me, pesquisaString, _
                                                    publica.oCliDataRow, _
                                                    Conexao.GenericCommand.GenericConnection, _
                                                    publica.sCodCliente, -1, sAux, bAchou) Then

                        Me.PreencheForm(cFuncao)
                        ' The dates are preset from the client's sale history before the date
                        ' boxes are enabled.
                        Me.PegaUltimaDataVendaTitulo(publica.sCodCliente)
                        'liberafoco
                        Me.LojaTextBox.Enabled = True
                        Me.medtDe.Enabled = True
                        Me.medtAte.Enabled = True
                        Me.F12Button.Enabled = True

                        ' For FundoFixo and FundoRotativo clients the dependent box is offered,
                        ' unless _bCheck is set, in which case the dates are dropped entirely.
                        If publica.oCliDataRow.Item("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.FundoFixo Or publica.oCliDataRow.Item("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.FundoRotativo Then
                            If Not Me._bCheck Then
                                'liberaclientes
                                Me.dependenteTextBox.Enabled = True
                                If Me.LojaTextBox.Enabled Then
                                    Me.LojaTextBox.Select()
                                Else
                                    Me.dependenteTextBox.Focus()
                                End If
                            Else
                                ' With both dates empty, Confirmar takes its both-empty path and
                                ' accepts without changing the shared dates.
                                Me.medtDe.Text = String.Empty
                                Me.medtAte.Text = String.Empty
                                Me.medtDe.Enabled = False
                                Me.medtAte.Enabled = False
                                Me.LojaTextBox.Enabled = False
                                Me.F12Button.Focus()
                            End If
                        Else
                            Me.medtDe.Focus()
                            Me.medtDe.SelectionStart = 0
                            Me.medtDe.SelectionLength = Me.medtDe.Text.Length
                        End If
                        bRet = True

                    Else
                        ' The "not found" message appears only for a non-empty search with bAchou
                        ' False, so an empty search that finds nothing resets the form silently.
                        If pesquisaString <> String.Empty AndAlso Not bAchou Then
                            MessageBox.Show(Me, "Não Foi Possível Encontrar Cliente Para Essa Pesquisa.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        Me.IniVar()
                    End If
                Case "D"
                    ' The previous dependent is cleared first, so a failed search leaves no stale
                    ' dependent for Formatar to compare.
                    publica.oDepDataRow = Nothing
                    publica.sCodDependente = String.Empty
                    ' The search needs publica.oCliDataRow; without a client row the Item call
                    ' throws, and the Catch block returns False with no message.
                    If Diversos.pesquisadepe(publica.oCliDataRow.Item("COD_CLIENTE"), _
                                             pesquisaString, _
                                            publica.oDepDataRow, _
                                            Conexao.GenericCommand.GenericConnection, _
                                            publica.sCodDependente, bAchou) Then

                        ' Loads publica.oDepDepDataTable for the chosen dependent; its result is
                        ' not checked before the box is filled.
                        Call Diversos.pesquisaDepDep(publica.oCliDataRow.Item("COD_CLIENTE"), publica.oDepDataRow.Item("COD_CONSUMIDOR"), _
                                                     "", publica.oDepDepDataTable, _
                                                     Conexao.GenericCommand.GenericConnection, _
                                                     _oAdo, False, "")
                        Me.PreencheForm(cFuncao)
                        'Libera Foco
                        Me.dependenteTextBox.Enabled = False
                        Me.medtDe.Enabled = True
                        Me.medtAte.Enabled = True
                        Me.medtDe.Focus()
                        Me.medtDe.SelectionStart = 0
                        Me.medtDe.SelectionLength = Me.medtDe.Text.Length
                        bRet = False

                    Else
                        If pesquisaString <> String.Empty AndAlso Not bAchou Then
                            MessageBox.Show(Me, "Não Foi Possível Encontrar Dependente Para Essa Pesquisa.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Case "F"

                    bRet = False

            End Select

        Catch ex As Exception
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' The DialogResult is set before Close so the caller of ShowDialog can tell OK (F12) from
    ''' Cancel (F9).
    ''' </summary>
    Private Sub Sair(ByVal bF12 As Boolean)
        If bF12 Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' "I" reports the start date and "F" the end date; any other code shows nothing.
    ''' </summary>
    Private Sub ShowMsgDtaInvalida(ByVal cTipo As Char)
        Select Case cTipo
            Case "I"
                MessageBox.Show(Me, "Data de Início Inválida!", "Atenção", MessageBoxButtons.OK)
            Case "F"
                MessageBox.Show(Me, "Data do Fim Inválida!", "Atenção", MessageBoxButtons.OK)

        End Select
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is stopped first so the call to WinTop000 runs once. On an exception it is
        ' restarted, so the call is retried on the next tick until it succeeds.
        Timer1.Enabled = False
        Try
            Auxiliares.Publicas.objAUX.WinTop000(CInt(Me.Handle))
        Catch ex As System.Exception
            Timer1.Enabled = True
        End Try
    End Sub

    Private Sub clienteTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles clienteTextBox.KeyDown
        Select Case e.KeyData
            Case Keys.Enter
                ' The result of Pesquisar is ignored; the search itself sets the focus and enables
                ' the next fields.
                Pesquisar("C", sender.text)
        End Select
    End Sub

    Private Sub dependenteTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dependenteTextBox.KeyDown
        Select Case e.KeyData
            Case Keys.Enter
                Pesquisar("D", sender.Text)
        End Select
    End Sub

    ''' <summary>
    ''' The form receives F9 and F12 typed in its child boxes only when KeyPreview is enabled. Each
    ''' key runs its button handler only while that button is enabled.
    ''' </summary>
    Private Sub FormSl003_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.F9
                If Me.F9Button.Enabled Then
                    Me.F9Button_Click(Me.F9Button, Nothing)
                End If
            Case Keys.F12
                If Me.F12Button.Enabled Then
                    Me.F12Button_Click(Me.F12Button, Nothing)
                End If
        End Select
    End Sub

    Private Sub LojaTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LojaTextBox.KeyDown
        Try
            ' Key value 13 is Enter. Moving focus raises LojaTextBox_Validated, which then checks
            ' the store code.
            If 13 = e.KeyValue Then
                If Me.dependenteTextBox.Enabled Then
                    Me.dependenteTextBox.Select()
                ElseIf Me.F12Button.Enabled Then
                    Me.F12Button.Select()
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub medtAte_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles medtAte.KeyDown
        Try
            If e.KeyData = Keys.Enter Then
                'Tira Mascara
                If Me.medtAte.Text.Replace("/", String.Empty).Replace("_", String.Empty).Trim <> String.Empty Then
                    _oData.CultureChange("A")
                    ' TestData runs under the "A" culture, and the Finally block restores "V"
                    ' after every key press, including keys other than Enter.
                    If Auxiliares.Publicas.objAUX.TestData(Me.medtAte.Text) Then
                        Me.F12Button.Focus()
                    Else
                        ShowMsgDtaInvalida("F")
                    End If
                Else
                    Me.F12Button.Focus()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro medtAte_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            _oData.CultureChange("V")
        End Try
    End Sub

    Private Sub medtDe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles medtDe.KeyDown
        Try

            If e.KeyData = Keys.Enter Then

                ' Same check as for the end date: a blank start is allowed, and a typed start must
                ' pass TestData before focus moves to the end date.
                If Me.medtDe.Text.Replace("/", String.Empty).Replace("_", String.Empty).Trim <> String.Empty Then
                    _oData.CultureChange("A")
                    If Auxiliares.Publicas.objAUX.TestData(Me.medtDe.Text) Then
                        Me.medtAte.Focus()
                    Else
                        ShowMsgDtaInvalida("I")
                    End If
                Else
                    Me.medtAte.Focus()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro medtDe_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            _oData.CultureChange("V")
        End Try
    End Sub


End Class
