' Dialog in which the caller sets the public fields before showing it, the user enters a surcharge
' as an amount or a percentage, an optional head count and a freight type, and the caller reads
' the results back from the same fields after it closes. Load fills the freight combo from
' TB_TIPO_FRETE and preselects a row from _sCodFrete or from the 7shop.ini FRETE key. It then
' picks amount or percent from the TIPO key. The F9 button, the F9 key and Enter in the last field
' all run F9Button_Click, which checks the input, writes the fields, saves the freight text and
' type back to the ini and closes the form.
Imports Conexao


Public Class FormAcrescimo

#Region " DECLARAÇÕES DE VARIÁVEIS "

    ''' <summary>
    ''' Surcharge shown by Load when the form opens. Only a confirmed F9 overwrites it, and _bValor
    ''' tells whether it is an amount or a percentage.
    ''' </summary>
    Public _dAcrescimo As Decimal
    ''' <summary>
    ''' Set on confirm only when _bPessoas is True. An empty or zero entry is stored as 1.
    ''' </summary>
    Public _iPessoas As Integer
    ''' <summary>
    ''' Set by the caller. It shows the people field in Load and makes F9 read it.
    ''' </summary>
    Public _bPessoas As Boolean
    Public _bValor As Boolean
    ''' <summary>
    ''' Set by the caller. When False, the type radios and freight combo are disabled and keypresses
    ''' in both text boxes are discarded.
    ''' </summary>
    Public _bAutori As Boolean
    ''' <summary>
    ''' Works both ways. If set before showing, Load preselects the matching freight row, and F9
    ''' replaces it with the code part of the combo text.
    ''' </summary>
    Public _sCodFrete As String = String.Empty
    Public _sDscFrete As String = String.Empty
    Private _oCommand As New GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Kept after Load so the _sCodFrete preselection can scan the same rows again.
    ''' </summary>
    Private _dtFrete As New DataTable

#End Region

#Region " FUNÇÕES DE EVENTOS BOTÕES "

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

#Region " DECLARAÇÕES DE VARIÁVEIS LOCAIS "

        Dim sFrete As String = String.Empty

#End Region

        Try

            ' Empty input becomes a formatted zero, so the conversion below always gets a number.
            If Trim(AcrescimoTextBox.Text) = String.Empty Then
                AcrescimoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(0, 2, True)
            End If

            Dim dAcrescimo As Decimal = CDec(Auxiliares.Publicas.objAUX.FormatDec(AcrescimoTextBox.Text, 2, True)) 'transforma string para decimal

            ' Above 99.99 with percentage checked, the field resets to zero and the dialog stays
            ' open; _dAcrescimo and _bValor keep what they held.
            If PorcentagemRadioButton.Checked AndAlso dAcrescimo > 99.99 Then
                AcrescimoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(0, 2, True)
                Exit Sub
            End If

            ' The fields change only after the percent limit passed, so a rejected entry leaves
            ' the caller's values untouched.
            _dAcrescimo = dAcrescimo
            _bValor = ValorRadioButton.Checked

            If _bPessoas Then
                ' Non-numeric text makes Convert.ToInt32 throw. The Catch shows the message and
                ' the form stays open.
                If PessoasTextBox.Text = String.Empty OrElse Convert.ToInt32(PessoasTextBox.Text) = 0 Then
                    _iPessoas = 1
                Else
                    _iPessoas = Convert.ToInt32(PessoasTextBox.Text)
                End If
            End If

            'pegar codigo frete
            sFrete = Auxiliares.Publicas.objSTR.RetString(FreteComboBox.Text.Trim, "-", 1).Replace("-", String.Empty).Trim
            ' The combo text has the "code-description" form built in Load, so "3-Entrega" gives
            ' code 3 and description Entrega. Code 9 or an empty combo leaves _sCodFrete and
            ' _sDscFrete unchanged.
            If FreteComboBox.Text.Trim <> String.Empty AndAlso sFrete <> "9" Then
                If sFrete <> String.Empty Then
                    _sCodFrete = sFrete
                End If
                sFrete = Auxiliares.Publicas.objSTR.RetString(FreteComboBox.Text.Trim, "-", 2).Replace("-", String.Empty).Trim
                If sFrete <> String.Empty Then
                    _sDscFrete = sFrete
                End If
            End If

            ' The full combo text is saved even for code 9, so the next Load without a caller code
            ' can show it again.
            sFrete = FreteComboBox.Text.Trim
            Auxiliares.Publicas.objINI.VarIni("ACRESCIMO", "FRETE", sFrete, Auxiliares.Publicas.sWinDir & "7shop.ini", "W")

            ' Load reads this key back, and any value other than P (in any case) selects the
            ' amount mode.
            If PorcentagemRadioButton.Checked Then
                sFrete = "P"
            Else
                sFrete = "V"
            End If

            Auxiliares.Publicas.objINI.VarIni("ACRESCIMO", "TIPO", sFrete, Auxiliares.Publicas.sWinDir & "7shop.ini", "W")

            ' Reached only after the fields and both ini keys are written. An exception earlier
            ' keeps the form open.
            Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Bound to both radios, so it fires for the one being unchecked and for the one being checked.
    ''' The label follows the percent state each time.
    ''' </summary>
    Private Sub PorcentagemRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ValorRadioButton.CheckedChanged, PorcentagemRadioButton.CheckedChanged

        Try
            PorcentoLabel.Visible = PorcentagemRadioButton.Checked
            AcrescimoTextBox.Select()
            AcrescimoTextBox.Focus()
            AcrescimoTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PorcentagemRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region " FUNÇÕES DE EVENTOS "

    Private Sub FormAcrescimo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

#Region " DECLARAÇÕES DE VARIÁVEIS LOCAIS "

        Dim sFrete As String = String.Empty
        Dim sIni As String = String.Empty

#End Region

        Try

            ' The caller's fields are already set when Load runs, so the box opens with the
            ' incoming surcharge.
            AcrescimoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_dAcrescimo, 2, True)

            If Not _bPessoas Then
                PessoasTextBox.Enabled = False
                PessoasTextBox.Visible = False
                PessoasLabel.Visible = False
            Else
                PessoasTextBox.Enabled = True
                PessoasTextBox.Visible = True
                PessoasLabel.Visible = True
                ' Reset to 1 on every load rather than showing an earlier _iPessoas.
                PessoasTextBox.Text = "1"
            End If

            _oCommand.Connection = GenericCommand.GenericConnection
            ' The BIGINT conversion orders codes numerically, so 2 comes before 10.
            _oCommand.CommandText = "SELECT * FROM TB_TIPO_FRETE ORDER BY CONVERT(BIGINT,COD_TIPO_FRETE)"
            _dtFrete = New DataTable
            If _oAdo.GenericReadSql(_dtFrete, _oCommand, "Tipo_Frete", Nothing, True) Then
                If _dtFrete.Rows.Count > 0 Then
                    For Each drFrete As DataRow In _dtFrete.Rows
                        ' Items use the same "code-description" text that F9 splits apart again.
                        FreteComboBox.Items.Add(drFrete("COD_TIPO_FRETE").ToString & "-" & drFrete("DSC_TIPO_FRETE").ToString)
                        If drFrete("COD_TIPO_FRETE").ToString = "9" Then
                            ' The code 9 row's text becomes the default passed to the ini read
                            ' below.
                            sFrete = drFrete("COD_TIPO_FRETE").ToString & "-" & drFrete("DSC_TIPO_FRETE").ToString
                        End If
                    Next
                End If
            End If

            ValorRadioButton.Enabled = _bAutori
            PorcentagemRadioButton.Enabled = _bAutori
            FreteComboBox.Enabled = _bAutori

            ' A code supplied by the caller takes priority over the ini. If no row matches, the
            ' combo text is left as it is.
            If _sCodFrete <> String.Empty Then
                For Each drFrete As DataRow In _dtFrete.Rows
                    If drFrete("COD_TIPO_FRETE").ToString = _sCodFrete Then
                        FreteComboBox.Text = drFrete("COD_TIPO_FRETE").ToString & "-" & drFrete("DSC_TIPO_FRETE").ToString
                        Exit For
                    End If
                Next
            Else
                'pegar frete inicial do 7shop.ini
                sIni = sFrete
                If FreteComboBox.Items.Count > 0 Then
                    ' sIni is preloaded with the code 9 item text before the read in mode RW, and
                    ' only a non-empty result is put into the combo.
                    Auxiliares.Publicas.objINI.VarIni("ACRESCIMO", "FRETE", sIni, Auxiliares.Publicas.sWinDir & "7shop.ini", "RW")
                    If sIni <> String.Empty Then
                        FreteComboBox.Text = sIni
                    End If
                End If
            End If

            'Pegar tipo: V-Valor / P-Porcentagem
            sIni = "P"
            ' sIni is preloaded with P before the read, the same way as the freight key.
            Auxiliares.Publicas.objINI.VarIni("ACRESCIMO", "TIPO", sIni, Auxiliares.Publicas.sWinDir & "7shop.ini", "RW")
            If sIni.ToUpper = "P" Then
                PorcentagemRadioButton.Checked = True
                ValorRadioButton.Checked = False
            Else
                PorcentagemRadioButton.Checked = False
                ValorRadioButton.Checked = True
            End If

            ' The whole amount is selected, so typing replaces it.
            AcrescimoTextBox.Select()
            AcrescimoTextBox.SelectAll()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAcrescimo_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region " FUNÇÕES PRIVADAS "

    Private Sub Sair()

        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region " FUNÇÕES DE EVENTOS CAMPOS DE MOVIMENTOS "

    Private Sub AcrescimoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles AcrescimoTextBox.KeyPress
        Try
            ' Discarding every keypress makes the field uneditable without authorization, while
            ' Enter still reaches Campos_KeyDown.
            If Not _bAutori Then
                e.Handled = True
            Else
                ' Allows two decimal places, the same precision FormatDec uses in F9.
                Auxiliares.FormatVal.Valor(e, sender, False, 2)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AcrescimoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Campos_KeyDown(sender As Object, e As KeyEventArgs) Handles AcrescimoTextBox.KeyDown, PessoasTextBox.KeyDown
        Try
            ' 13 is Enter. In the amount box it moves on to the people box when that box is shown
            ' and enabled, and otherwise confirms. In the people box it confirms.
            If e.KeyValue = 13 Then
                Select Case sender.name
                    Case "AcrescimoTextBox" 'se Acréscimo>Enter verifica se pode ir em pessoas, senão salva item
                        If PessoasTextBox.Visible AndAlso PessoasTextBox.Enabled Then
                            PessoasTextBox.Select()
                        Else
                            F9Button_Click(sender, New EventArgs)
                        End If
                    Case "PessoasTextBox"
                        F9Button_Click(sender, New EventArgs)
                End Select
            Else
                If sender.name = "AcrescimoTextBox" Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormAcrescimo_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Try

            Select Case e.KeyData

                Case Keys.F9
                    ' Runs the same confirm path as the button, including validation and closing.
                    F9Button_Click(sender, New EventArgs)

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAcrescimo_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub PessoasTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PessoasTextBox.KeyPress
        Try
            If Not _bAutori Then
                e.Handled = True
            Else
                ' Zero decimals, so the count stays an integer for Convert.ToInt32 in F9.
                Auxiliares.FormatVal.Valor(e, sender, False, 0)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PessoasTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AcrescimoTextBox_LostFocus(sender As Object, e As EventArgs) Handles AcrescimoTextBox.LostFocus
        Try
            ' Called with no key event and True as the third argument, so the typed amount is
            ' reformatted to two decimals when focus leaves.
            Auxiliares.FormatVal.Valor(Nothing, sender, True, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AcrescimoTextBox_LostFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FreteComboBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles FreteComboBox.SelectedValueChanged
        Try
            AcrescimoTextBox.SelectAll()
            AcrescimoTextBox.Select()
            ' The percent sign is shown when no freight is chosen or percent mode is on. It is
            ' hidden only when a freight type is picked in amount mode.
            PorcentoLabel.Visible = (FreteComboBox.Text.Trim = String.Empty OrElse PorcentagemRadioButton.Checked = True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FreteComboBox_SelectedValueChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


#End Region

End Class
