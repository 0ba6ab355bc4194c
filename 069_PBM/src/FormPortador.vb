' Collects the card holder data for a sale. On load it reads a fixed-width operator file into
' _dtOperadora and lists the operator names. Choosing an operator enables and labels up to two
' complement fields from that operator's row. F12, or Enter on the last field, validates the
' seller, card and complements, then copies them into _strRetorno. The seller code is resolved
' against the database through _oComando and kept in _drUsuario, so checking the same code again
' needs no new query. The form's own exits go through Sair, which sets _bF9 to True after F9 or a
' failed load and to False after a confirmed F12.
Imports System.IO
Imports Auxiliares
Imports Almevik
Imports Almevik.ProPublicas
Imports Conexao
Imports Conexao.GenericCommand
Imports Conexao.ADOSeven
Imports Almevik.FormbrowsePrd
Imports Conexao.Util

Public Class FormPortador

    ''' <summary>
    ''' Result handed back to the caller; it is filled only when F12 passes every check. drOperadora
    ''' holds the operator's own DataRow from _dtOperadora, not a copy of its values.
    ''' </summary>
    Public Structure Retorno
        Dim sOperadora As String
        Dim sCartao As String
        Dim sComplemento1 As String
        Dim sComplemento2 As String
        ''' <summary>
        ''' Set by F12 to "C" for card, "P" for CPF, or "N" in every other case, which is NSU.
        ''' </summary>
        Dim sTipo As String
        Dim sVendedor As String
        Dim drOperadora As DataRow
    End Structure

    ''' <summary>
    ''' Operator table built by DesenhaTabOper and filled by CarregaOperadora; it is then searched
    ''' by name whenever the combo selection changes.
    ''' </summary>
    Dim _dtOperadora As New DataTable
    Public _strRetorno As New Retorno
    ''' <summary>
    ''' True when the form was closed by F9 or by a load failure, and False after a confirmed F12;
    ''' only Sair assigns it.
    ''' </summary>
    Public _bF9 As Boolean = False
    Public _sVendedor As New String("")
    ''' <summary>
    ''' Wait message shown while a seller is looked up; VerificaUsuario replaces it for each lookup
    ''' and always closes it in its Finally block.
    ''' </summary>
    Dim _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Row of the operator chosen in the combo, or Nothing when the blank entry is selected. Its
    ''' blank Minimo fields are overwritten with "0" during validation.
    ''' </summary>
    Dim _drOper As DataRow
    ''' <summary>
    ''' Command whose Connection is chosen in FormPortador_Load; VerificaUsuario reuses it for every
    ''' seller query.
    ''' </summary>
    Dim _oComando As New GenericCommand
    Dim _oAdo As New GenericSql
    Dim _oBrownser As New FormbrowsePrd
    ''' <summary>
    ''' Last seller row resolved by VerificaUsuario. Comparing its COD_USUARIO_SISTEMA with the text
    ''' box avoids querying again.
    ''' </summary>
    Dim _drUsuario As DataRow

    ''' <summary>
    ''' Relabels the entry box so it matches the kind of identifier picked with the radio buttons.
    ''' All three buttons share this handler, which picks the label text by the sender's control
    ''' name.
    ''' </summary>
    Private Sub CheckedChanged(sender As Object, e As EventArgs) Handles CpfRadioButton.CheckedChanged,
CartaoRadioButton.CheckedChanged, NsuRadioButton.CheckedChanged
        Try
            Select Case sender.name
                Case "CartaoRadioButton"
                    CartaoLabel.Text = "Cartão:"
                Case "CpfRadioButton"
                    CartaoLabel.Text = "CPF:"
                Case "NsuRadioButton"
                    CartaoLabel.Text = "NSU:"
            End Select
            CartaoLabel.Refresh()
        Catch ex As Exception  ' erro em geral 
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels the entry. The button is disabled while it runs, so a second click or F9 press
    ''' during the call finds Enabled False and does nothing.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Sair(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception  ' erro em geral 
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Confirms the entry after checking, in order: operator, seller, card number, complement 1 and
    ''' complement 2. The first failure shows a message, focuses the field at fault, re-enables the
    ''' button and leaves the form open.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                ' The combo text alone is not enough, because _drOper is set only by the
                ' SelectedIndexChanged lookup.
                If OperadoraComboBox.Text.Trim <> String.Empty AndAlso _drOper IsNot Nothing Then
                    If VendedorTextBox.Text.Trim = String.Empty Then
                        MessageBox.Show(Me, "Informe um Vendedor !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        VendedorTextBox.Select()
                        VendedorTextBox.SelectAll()
                        F12Button.Enabled = True
                        Exit Sub
                    ElseIf _drUsuario IsNot Nothing Then
                        If _drUsuario("COD_USUARIO_SISTEMA").ToString <> VendedorTextBox.Text.Trim AndAlso Not VerificaUsuario() Then
                            MessageBox.Show(Me, "Vendedor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VendedorTextBox.Select()
                            VendedorTextBox.SelectAll()
                            F12Button.Enabled = True
                            Exit Sub
                        End If
                    ElseIf Not VerificaUsuario() Then
                        MessageBox.Show(Me, "Vendedor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        VendedorTextBox.Select()
                        VendedorTextBox.SelectAll()
                        F12Button.Enabled = True
                        Exit Sub
                    End If
                    If CartaoTextBox.Text.Trim = String.Empty Then
                        MessageBox.Show(Me, "Informe um Número de Cartão!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        CartaoTextBox.Select()
                        F12Button.Enabled = True
                        Exit Sub
                    End If
                    ' Convert.ToInt32 cannot parse a blank value, so the minimum is stored back
                    ' into the shared row as "0". This stays in _dtOperadora for later checks.
                    If _drOper("Minimo_Complementar1").ToString.Trim = String.Empty Then  ' ajustar variavel minimo para campo vazio
                        _drOper("Minimo_Complementar1") = "0"
                    End If
                    ' This runs even when the complement box is disabled. A blank type with
                    ' minimum 0 passes any text, so operators without complements are not blocked.
                    If Not VerificaDados(_drOper("Tipo_Complementar1").ToString, Complemento1TextBox.Text,
                                    Convert.ToInt32(_drOper("Minimo_Complementar1"))) Then
                        MessageBox.Show(Me, "Dados Inválidos Para Tipo de Complemento (" & _drOper("Tipo_Complementar1") & " / " &
                                    Convert.ToInt32(_drOper("Minimo_Complementar1")) & " )!", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Complemento1TextBox.Select()
                        F12Button.Enabled = True
                        Exit Sub
                    End If
                    If _drOper("Minimo_Complementar2").ToString.Trim = String.Empty Then  ' ajustar variavel minimo para campo vazio
                        _drOper("Minimo_Complementar2") = "0"
                    End If
                    If Not VerificaDados(_drOper("Tipo_Complementar2").ToString, Complemento2TextBox.Text,
                                    Convert.ToInt32(_drOper("Minimo_Complementar2"))) Then
                        MessageBox.Show(Me, "Dados Inválidos Para Tipo de Complemento (" & _drOper("Tipo_Complementar2") & " / " &
                                    Convert.ToInt32(_drOper("Minimo_Complementar2")) & ")!", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Complemento2TextBox.Select()
                        F12Button.Enabled = True
                        Exit Sub
                    End If
                    ' Values are trimmed before being stored, so the caller receives "123" for a
                    ' typed " 123 ".
                    With _strRetorno
                        .sOperadora = OperadoraComboBox.Text.Trim
                        .sCartao = CartaoTextBox.Text.Trim
                        .sComplemento1 = Complemento1TextBox.Text.Trim
                        .sComplemento2 = Complemento2TextBox.Text.Trim
                        .sVendedor = VendedorTextBox.Text.Trim
                        If CartaoRadioButton.Checked Then
                            .sTipo = "C"
                        ElseIf CpfRadioButton.Checked Then
                            .sTipo = "P"
                        Else
                            .sTipo = "N"
                        End If
                        .drOperadora = _drOper
                    End With
                    ' Closing with False tells the caller that _strRetorno now holds a confirmed
                    ' entry.
                    Sair(False)
                Else
                    MessageBox.Show(Me, "Selecione Uma Operadora!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception  ' erro em geral 
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the operator file at sCaminho into _dtOperadora and fills the combo. It returns True
    ''' only when at least one non-blank line was loaded. A missing file shows a message and returns
    ''' False. Read errors are rethrown with the method name prefixed, and the reader is closed in
    ''' Finally in every case.
    ''' </summary>
    Private Function CarregaOperadora(sCaminho As String) As Boolean
        Dim objFile As StreamReader = Nothing
        Dim sLinha As String = String.Empty
        Dim iTam As Integer = 0

        Try
            Dim drOperadora() As DataRow
            CarregaOperadora = False
            ' DesenhaTabOper replaces _dtOperadora with a new empty table, so loading twice does
            ' not keep rows from an earlier load.
            DesenhaTabOper(_dtOperadora) ' desenha tabela de operadoras
            If File.Exists(sCaminho) Then  'le arquivo de Integracao
                ' The True argument lets the reader detect the encoding from a byte order mark.
                objFile = New StreamReader(New FileStream(sCaminho, FileMode.Open, FileAccess.Read), True)
                While Not objFile.EndOfStream  ' até o fim do arquivo
                    sLinha = objFile.ReadLine
                    ' Blank lines are skipped and add no row, so SEQ counts only the lines
                    ' actually loaded.
                    If sLinha.Trim <> String.Empty Then 'sLinha * layout ultimos campos
                        iTam = sLinha.Length
                        _dtOperadora.Rows.Add()
                        ' Fixed-width layout: name at positions 0 to 19, code 20 to 27, then three
                        ' groups of type (1), minimum (2), maximum (2) and name (20) starting at
                        ' 28, 53 and 78, and module at 103 to 104. A field is read only if the
                        ' line fully contains it. For example, a 30-character line fills
                        ' Nome_Operadora, Codigo and Tipo_Complementar1 but leaves
                        ' Minimo_Complementar1 empty, because that field needs 31 characters.
                        With _dtOperadora.Rows(_dtOperadora.Rows.Count - 1)
                            If iTam >= 20 Then
                                .Item("Nome_Operadora") = sLinha.Substring(0, 20).Trim
                            End If
                            If iTam >= 28 Then
                                .Item("Codigo") = sLinha.Substring(20, 8).Trim
                            End If
                            If iTam >= 29 Then
                                .Item("Tipo_Complementar1") = sLinha.Substring(28, 1).Trim
                            End If
                            If iTam >= 31 Then
                                .Item("Minimo_Complementar1") = sLinha.Substring(29, 2).Trim
                            End If
                            If iTam >= 33 Then
                                .Item("Maximo_Complementar1") = sLinha.Substring(31, 2).Trim
                            End If
                            If iTam >= 53 Then
                                .Item("Nome_Complementar1") = sLinha.Substring(33, 20).Trim
                            End If
                            If iTam >= 54 Then
                                .Item("Tipo_Complementar2") = sLinha.Substring(53, 1).Trim
                            End If
                            If iTam >= 56 Then
                                .Item("Minimo_Complementar2") = sLinha.Substring(54, 2).Trim
                            End If
                            If iTam >= 58 Then
                                .Item("Maximo_Complementar2") = sLinha.Substring(56, 2).Trim
                            End If
                            If iTam >= 78 Then
                                .Item("Nome_Complementar2") = sLinha.Substring(58, 20).Trim
                            End If
                            If iTam >= 79 Then
                                .Item("Tipo_Produto") = sLinha.Substring(78, 1).Trim
                            End If
                            If iTam >= 81 Then
                                .Item("Minimo_Produto") = sLinha.Substring(79, 2).Trim
                            End If
                            If iTam >= 83 Then
                                .Item("Maximo_Produto") = sLinha.Substring(81, 2).Trim
                            End If
                            If iTam >= 103 Then
                                .Item("Nome_Produto") = sLinha.Substring(83, 20).Trim
                            End If
                            If iTam >= 105 Then
                                .Item("Modulo") = sLinha.Substring(103, 2).Trim
                            End If
                            ' The row count right after the Add gives a 1-based order of the line
                            ' within the file, e.g. 3 for the third non-blank line.
                            .Item("SEQ") = _dtOperadora.Rows.Count
                        End With
                    End If
                End While
                If _dtOperadora.Rows.Count > 0 Then
                    ' An empty filter returns every row, sorted by name, so the combo lists
                    ' operators alphabetically whatever their order in the file.
                    drOperadora = _dtOperadora.Select("", "Nome_Operadora")
                    ' The leading blank entry lets the user clear the choice; SelectedIndexChanged
                    ' then resets _drOper and the complement fields.
                    OperadoraComboBox.Items.Add("")
                    For x As Integer = 0 To drOperadora.Length - 1  'alimenta 
                        OperadoraComboBox.Items.Add(drOperadora(x)("Nome_operadora").ToString)
                    Next x
                    OperadoraComboBox.SelectedItem = 0
                    CarregaOperadora = True
                End If
            Else
                MessageBox.Show(Me, "Não Foi Possível Localizar Arquivo de Operadora!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            Throw New Exception("Erro CarregaOperadora" & vbNewLine & ex.Message)
        Finally
            If objFile IsNot Nothing Then
                objFile.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Defines the sixteen text columns that CarregaOperadora fills by name. ByRef is required
    ''' because the method assigns a new DataTable to the caller's variable instead of clearing the
    ''' old one.
    ''' </summary>
    Private Sub DesenhaTabOper(ByRef dtOperadora As DataTable)
        Try
            dtOperadora = New DataTable

            dtOperadora.Columns.Add("Nome_Operadora")
            dtOperadora.Columns.Add("Codigo")
            dtOperadora.Columns.Add("Tipo_Complementar1")
            dtOperadora.Columns.Add("Minimo_Complementar1")
            dtOperadora.Columns.Add("Maximo_Complementar1")
            dtOperadora.Columns.Add("Nome_Complementar1")
            dtOperadora.Columns.Add("Tipo_Complementar2")
            dtOperadora.Columns.Add("Minimo_Complementar2")
            dtOperadora.Columns.Add("Maximo_Complementar2")
            dtOperadora.Columns.Add("Nome_Complementar2")
            dtOperadora.Columns.Add("Tipo_Produto")
            dtOperadora.Columns.Add("Minimo_Produto")
            dtOperadora.Columns.Add("Maximo_Produto")
            dtOperadora.Columns.Add("Nome_Produto")
            dtOperadora.Columns.Add("Modulo")
            dtOperadora.Columns.Add("SEQ")
        Catch ex As Exception
            Throw New Exception("Erro DesenhaTabOper" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the database connection, resolves the folder and file name of the operator list and
    ''' loads it. If the folder is missing or no operator loads, the form is closed through
    ''' Sair(True) right away.
    ''' </summary>
    Private Sub FormPortador_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sPath As String = String.Empty
        Dim sArq As String = String.Empty
        Dim oCon As New Object
        Dim oServer As New Server

        Try
            ' Defaults used for the folder and file name; they are passed to Configuracao below
            ' with the store code before use.
            sPath = "C:\TRNCENTR\"
            sArq = "TcTb_opr.txt"
            ' If VerDadosInicial succeeds, the connection object it supplies is used; otherwise
            ' the shared GenericConnection is used.
            If VerDadosInicial(Me, oServer, oCon, False, False, sCodLoja) Then
                _oComando.Connection = oCon
            Else
                _oComando.Connection = GenericConnection
            End If
            Configuracao(Me, "TRANSACTION", "Caminho", sPath, ConfiguracaoEnum.Empresa, String.Empty, sCodLoja)
            Configuracao(Me, "TRANSACTION", "ArqOpera", sArq, ConfiguracaoEnum.Empresa, String.Empty, sCodLoja)
            objAUX.AjeitaPath(sPath)
            SendKeys.Send("{TAB}")
            OperadoraComboBox.Select()
            ' The folder is checked first so that a missing folder and a missing or empty file
            ' show different messages. CarregaOperadora shows its own message when only the file
            ' is absent.
            If Directory.Exists(sPath) Then
                If CarregaOperadora(sPath & sArq) Then
                    OperadoraComboBox.Select()
                Else
                    MessageBox.Show(Me, "Não Foi Possível Encontrar o Arquivo de Operadoras " & sPath & sArq & " !",
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Sair(True)
                End If
            Else
                MessageBox.Show(Me, "Não Foi Possível Localizar Pasta " & sPath & "!", "Atenção", MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
                Sair(True)
            End If
        Catch ex As Exception  ' erro 
            MessageBox.Show(Me, ex.Message, "Erro FormPortador_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Single exit point for the form's own buttons and load failures. It stores the outcome in
    ''' _bF9 before Close so the value is set when the caller reads it.
    ''' </summary>
    Private Sub Sair(bF9 As Boolean)
        Try
            _bF9 = bF9
            Me.Close()
        Catch ex As Exception  ' erro em geral 
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when sCampo suits complement type sTipo and has at least iMinimo characters
    ''' after trimming. The length check comes first, so with minimum 3 the text " 12 " fails as 2
    ''' characters whatever its type. Blank and "A" types accept any text. "F" accepts only Y or N,
    ''' ignoring case. "N" must pass objAUX.TestNumeroInt. Any other type raises an error, which
    ''' reaches the caller as a wrapped exception.
    ''' </summary>
    Private Function VerificaDados(sTipo As String, sCampo As String, iMinimo As Integer) As Boolean
        Try
            VerificaDados = True
            If sCampo.Trim.Length < iMinimo Then
                VerificaDados = False
            Else
                Select Case sTipo
                    Case String.Empty
                    Case "A" ' parece alfa
                        VerificaDados = True
                    Case "F" ' apenas Y ou N
                        If sCampo.Trim.ToUpper <> "Y" AndAlso sCampo.Trim.ToUpper <> "N" Then
                            VerificaDados = False
                        End If
                    Case "N"
                        If Not objAUX.TestNumeroInt(sCampo.Trim) Then
                            VerificaDados = False
                        End If
                    Case Else
                        Throw New Exception("Erro VerificaDados - Validar Tipo de Dados")
                End Select
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaDados" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Resolves the seller code in VendedorTextBox against the database. It returns True with
    ''' _drUsuario set when exactly one user matches, or when one is picked from the browse list for
    ''' several matches. No match, a failed read or a cancelled pick returns False.
    ''' </summary>
    Private Function VerificaUsuario() As Boolean
        Dim dtUsuario As New DataTable
        Dim bProc As Boolean = True

        Try
            VerificaUsuario = False
            ' If the code already matches the cached row, the method returns True without a query.
            If _drUsuario IsNot Nothing AndAlso _drUsuario("COD_USUARIO_SISTEMA").ToString = VendedorTextBox.Text.Trim Then
                bProc = False
                VerificaUsuario = True
            End If
            If bProc Then
                ' Any earlier wait message is closed before a new one is created, so only one is
                ' on screen.
                FechaShow(_oMsg)
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Verificando Usuário"
                _oMsg.Show(Me)
                _oMsg.Refresh()
                _oComando.CommandText = ClassComando.SelectUsuario(VendedorTextBox.Text.Trim)
                dtUsuario = New DataTable
                If _oAdo.GenericReadSql(dtUsuario, _oComando, "Usuario") Then
                    If dtUsuario.Rows.Count > 0 Then
                        If dtUsuario.Rows.Count = 1 Then
                            _drUsuario = dtUsuario.Rows(0)
                            ' The text box is overwritten with the stored code, so a later
                            ' comparison with _drUsuario matches and skips the query.
                            VendedorTextBox.Text = _drUsuario("COD_USUARIO_SISTEMA")
                            VerificaUsuario = True
                        Else
                            ' The wait message is closed before the browse window opens. A
                            ' cancelled pick sets _drUsuario to Nothing, which forces a new lookup
                            ' next time.
                            FechaShow(_oMsg)
                            _drUsuario = _oBrownser.BrowseTable(dtUsuario, "Usuário", "U1")
                            If _drUsuario IsNot Nothing Then
                                VendedorTextBox.Text = _drUsuario("COD_USUARIO_SISTEMA")
                                VerificaUsuario = True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaUsuario" & vbNewLine & ex.Message)
        Finally
            FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Maps the F9 and F12 keys to the button handlers, so the shortcuts follow the same re-entry
    ''' guard and checks as the clicks.
    ''' </summary>
    Private Sub FormPortador_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9 '120 F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12  '  F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception  ' erro em geral 
            MessageBox.Show(Me, ex.Message, "Erro FormPortador_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus along the entry order: operator, then the checked radio button, seller,
    ''' card, then each enabled complement box. When no enabled box is left, Enter confirms through
    ''' F12Button_Click, the same as pressing F12.
    ''' </summary>
    Private Sub KeyDown_Campos(sender As Object, e As KeyEventArgs) Handles OperadoraComboBox.KeyDown,
        CartaoRadioButton.KeyDown, NsuRadioButton.KeyDown, CpfRadioButton.KeyDown, CartaoTextBox.KeyDown,
        Complemento2TextBox.KeyDown, Complemento1TextBox.KeyDown, VendedorTextBox.KeyDown
        Try
            If e.KeyValue = 13 Then
                Select Case sender.name
                    Case "OperadoraComboBox"
                        If CartaoRadioButton.Checked Then
                            CartaoRadioButton.Select()
                        ElseIf CpfRadioButton.Checked Then
                            CpfRadioButton.Select()
                        Else
                            NsuRadioButton.Select()
                        End If
                    Case "CartaoRadioButton", "CpfRadioButton", "NsuRadioButton"
                        VendedorTextBox.Select()
                        VendedorTextBox.SelectAll()
                    Case "CartaoTextBox"
                        If Complemento1TextBox.Enabled Then
                            Complemento1TextBox.Select()
                        ElseIf Complemento2TextBox.Enabled Then
                            Complemento2TextBox.Select()
                        Else
                            F12Button_Click(sender, New EventArgs)
                        End If
                    Case "Complemento1TextBox"
                        If Complemento2TextBox.Enabled Then
                            Complemento2TextBox.Select()
                        Else
                            F12Button_Click(sender, New EventArgs)
                        End If
                    Case "Complemento2TextBox" 'complemento2
                        F12Button_Click(sender, New EventArgs)
                    ' Enter on the seller field runs the lookup right away, and focus moves on to
                    ' the card only if it succeeds.
                    Case "VendedorTextBox" 'Vendedor
                        If VerificaUsuario() Then
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        Else
                            VendedorTextBox.Select()
                            VendedorTextBox.SelectAll()
                        End If
                End Select
            End If
        Catch ex As Exception  ' erro em geral 
            MessageBox.Show(Me, ex.Message, "Erro KeyDown_Campo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checks complement 1 when focus leaves the box. Empty text is skipped here and left to the
    ''' F12 check.
    ''' </summary>
    Private Sub Complemento1TextBox_Validated(sender As Object, e As EventArgs) Handles Complemento1TextBox.Validated
        Try
            If _drOper IsNot Nothing AndAlso Complemento1TextBox.Text.Trim <> String.Empty Then
                'teste tipo/qtdad
                If _drOper("Minimo_Complementar1").ToString.Trim = String.Empty Then  ' ajustar variavel minimo para campo vazio
                    _drOper("Minimo_Complementar1") = "0"
                End If
                If Not VerificaDados(_drOper("Tipo_Complementar1"), Complemento1TextBox.Text,
                                        Convert.ToInt32(_drOper("Minimo_Complementar1"))) Then
                    MessageBox.Show(Me, "Dados Inválidos Para Tipo de Complemento (" & _drOper("Tipo_Complementar1") &
                                    " / " & Convert.ToInt32(_drOper("Minimo_Complementar1")) & " )!", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Select is posted with BeginInvoke so it runs after the current focus change
                    ' completes; a direct call inside Validated could be undone by that focus
                    ' change.
                    BeginInvoke(New MethodInvoker(AddressOf Complemento1TextBox.Select))
                End If
            End If
        Catch ex As Exception  ' erro em geral 
            MessageBox.Show(Me, ex.Message, "Erro Complemento1TextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same check as for complement 1, using the operator's second complement type and minimum.
    ''' </summary>
    Private Sub Complemento2TextBox_Validated(sender As Object, e As EventArgs) Handles Complemento2TextBox.Validated
        Try
            If _drOper IsNot Nothing AndAlso Complemento2TextBox.Text.Trim <> String.Empty Then
                'teste tipo/qtdad
                If _drOper("Minimo_Complementar2").ToString.Trim = String.Empty Then  ' ajustar variavel minimo para campo vazio
                    _drOper("Minimo_Complementar2") = "0"
                End If
                If Not VerificaDados(_drOper("Tipo_Complementar2"), Complemento2TextBox.Text,
                                        Convert.ToInt32(_drOper("Minimo_Complementar2"))) Then
                    MessageBox.Show(Me, "Dados Inválidos Para Tipo de Complemento (" & _drOper("Tipo_Complementar2") &
                                    " / " & Convert.ToInt32(_drOper("Minimo_Complementar2")) & ")!", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    BeginInvoke(New MethodInvoker(AddressOf Complemento2TextBox.Select))
                End If
            End If
        Catch ex As Exception  ' erro em geral 
            MessageBox.Show(Me, ex.Message, "Erro Complemento2TextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the chosen operator by name and sets up the complement boxes from its row. A box is
    ''' enabled only when its type is not blank; it then takes its label from the row and its
    ''' maximum length from the row's Maximo value. Choosing the blank entry clears _drOper and both
    ''' boxes.
    ''' </summary>
    Private Sub OperadoraComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OperadoraComboBox.SelectedIndexChanged
        Try
            Dim drBuscaOpera() As DataRow
            If OperadoraComboBox.Text.Trim <> String.Empty Then
                ' Single quotes are doubled so names such as O'Brien do not break the DataTable
                ' filter expression.
                drBuscaOpera = _dtOperadora.Select("Nome_Operadora = '" & OperadoraComboBox.Text.Replace("'", "''") & "'")
                _drOper = drBuscaOpera(0)

                If _drOper IsNot Nothing Then
                    If _drOper("Tipo_Complementar1").ToString.Trim <> String.Empty Then
                        Compl1Label.Text = _drOper("Nome_Complementar1").ToString.Trim
                        Complemento1TextBox.Enabled = True
                        ' A blank maximum becomes MaxLength 0, which for a TextBox removes the
                        ' length limit instead of blocking all input.
                        Complemento1TextBox.MaxLength = If(_drOper("Maximo_Complementar1").ToString.Trim = String.Empty, 0, Convert.ToInt32(_drOper("Maximo_Complementar1").ToString.Trim))
                    Else
                        Complemento1TextBox.Enabled = False
                        Compl1Label.Text = "Complemento1"
                    End If
                    If _drOper("Tipo_Complementar2").ToString.Trim <> String.Empty Then
                        Compl2Label.Text = _drOper("Nome_Complementar2").ToString.Trim
                        Complemento2TextBox.Enabled = True
                        Complemento2TextBox.MaxLength = If(_drOper("Maximo_Complementar2").ToString.Trim = String.Empty, 0, Convert.ToInt32(_drOper("Maximo_Complementar2").ToString.Trim))
                    Else
                        Complemento2TextBox.Enabled = False
                        Compl2Label.Text = "Complemento2"
                    End If
                Else
                    Complemento1TextBox.Text = String.Empty
                    Complemento1TextBox.Enabled = False
                    Compl1Label.Text = "Complemento1"
                    Complemento2TextBox.Text = String.Empty
                    Complemento2TextBox.Enabled = False
                    Compl2Label.Text = "Complemento2"
                End If
                Compl1Label.Refresh()
                Compl2Label.Refresh()
            Else
                _drOper = Nothing
                Complemento1TextBox.Text = String.Empty
                Complemento1TextBox.Enabled = False
                Compl1Label.Text = "Complemento1"
                Complemento2TextBox.Text = String.Empty
                Complemento2TextBox.Enabled = False
                Compl2Label.Text = "Complemento2"
                Compl1Label.Refresh()
                Compl2Label.Refresh()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro OperadoraComboBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OperadoraComboBox_Validated(sender As Object, e As EventArgs) Handles OperadoraComboBox.Validated

    End Sub

End Class
