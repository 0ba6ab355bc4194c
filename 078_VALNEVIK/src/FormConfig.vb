' Edits the connection settings kept in WEB.CFG, together with a timeout and request and response
' folders, through a grid and three text boxes. The load handler sets defaults, reads the stored
' values, builds the grid columns with Desenhar and fills the rows with Preencher. Preencher puts
' a read-only default row from the ONLINE section of Dados.cfg first, then one row per numbered
' slot of the CON section. Cells change only through the grid's key handlers. F12 writes the
' editable rows back and reloads the grid, and F4, F9 and F12 reach the button handlers through
' the form's KeyDown.
Imports Almevik
Imports Auxiliares
Public Class FormConfig
    ''' <summary>
    ''' These string fields are scratch buffers shared by the load handler, Preencher and the F12
    ''' handler. Preencher and the F12 handler overwrite them, so they hold no value from one call
    ''' to the next.
    ''' </summary>
    Private _sTimer As String = New String(String.Empty)
    Private _sArqEnv As String = New String(String.Empty)
    Private _sArqResp As String = New String(String.Empty)
    Private _sWin As String = New String(String.Empty)
    Private _sIp As String = New String(String.Empty)
    Private _sBanco As String = New String(String.Empty)
    Private _sUser As String = New String(String.Empty)
    Private _sSenha As String = New String(String.Empty)
    Private _sPorta As String = New String(String.Empty)
    Private _sWeb As String = New String(String.Empty)
    Private _sEcommerce As String = New String(String.Empty)

    ''' <summary>
    ''' These indexes must match the column order built in Desenhar: 0 IP, 1 Banco, 2 Usuario, 3
    ''' Senha, 4 Porta, 5 Password, 6 Padrao, 7 WEB.
    ''' </summary>
    Private Const iIp As Integer = 0
    Private Const iBanco As Integer = 1
    Private Const iUsuario As Integer = 2
    Private Const iSenha As Integer = 3
    Private Const iPorta As Integer = 4
    Private Const iPassword As Integer = 5
    Private Const iPadrao As Integer = 6




    ''' <summary>
    ''' Adds an empty, editable row. Its Padrao cell stays Nothing, which the key handlers and the
    ''' save treat like "N".
    ''' </summary>
    Private Sub F4Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F4Button.Click
        Try
            ' The Enabled check stops a second run from the F4 key while a run is still in
            ' progress, since FormConfig_KeyDown calls this handler directly.
            If F4Button.Enabled Then
                F4Button.Enabled = False
                DadosDataGridView.Rows.Add()
                ' The hidden WEB flag of a new row starts at "N". The user cannot change it,
                ' because that column is hidden.
                DadosDataGridView.Rows(DadosDataGridView.Rows.Count - 1).Cells("WEB").Value = "N"
                DadosDataGridView.Select()
                F4Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F4Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Closes the form through Sair, with the same Enabled guard against re-entry from the F9 key.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the CON section of WEB.CFG from the grid, saves the timeout and the two folders,
    ''' then reloads the grid so it shows what was saved.
    ''' </summary>
    Private Sub f12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Dim iSec As Integer = 1

        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                ' The whole section is deleted first, so slots left over from an earlier, longer
                ' list do not survive. Numbering then starts again at 1.
                objINI.DelSecao("CON", CurDir() + "\WEB.CFG")
                For nR As Integer = 0 To DadosDataGridView.Rows.Count - 1
                    With DadosDataGridView.Rows(nR)
                        ' The default row from Dados.cfg has Padrao "S" and is never written here.
                        ' Rows with Padrao "N", Nothing or empty are saved.
                        If .Cells("Padrao").Value = "N" OrElse .Cells("Padrao").Value Is Nothing _
                            OrElse .Cells("Padrao").Value = String.Empty Then
                            ' Rows missing IP, Banco, login or password are skipped without a message
                            ' and take no slot number, as the reading of WEB.CFG ends at such a slot.
                            If .Cells("Ip").Value IsNot Nothing AndAlso .Cells("Ip").Value <> String.Empty Then
                                ' The login and password cells are not checked for Nothing. In a
                                ' Visual Basic string comparison Nothing equals String.Empty, so a
                                ' Nothing cell counts as empty and the row is skipped.
                                If .Cells("Banco").Value IsNot Nothing AndAlso .Cells("Banco").Value <> String.Empty AndAlso .Cells("usuario").Value <> String.Empty AndAlso .Cells("Password").Value <> String.Empty Then
                                    _sIp = .Cells("Ip").Value
                                    _sBanco = .Cells("Banco").Value
                                    _sUser = .Cells("usuario").Value
                                    _sSenha = .Cells("Password").Value
                                    _sWeb = .Cells("WEB").Value
                                    ' A missing port is saved as an empty value, so the row still
                                    ' takes its slot.
                                    If .Cells("Porta").Value IsNot Nothing Then _sPorta = .Cells("Porta").Value Else _sPorta = String.Empty
                                    ' The saved password comes from the hidden Password column,
                                    ' which holds the typed characters, not the asterisks shown in
                                    ' Senha. It goes through Cript, then QuotedStr, and Preencher
                                    ' reads it back in the reverse order.
                                    _sSenha = objAUX.Cript(_sSenha, "X")
                                    _sSenha = objSTR.QuotedStr(_sSenha, False)
                                    ' Keys are the field name plus the slot number. For example,
                                    ' the grid rows default, A (complete), B (no Banco) and C
                                    ' (complete) become IP1..WEB1 for A and IP2..WEB2 for C.
                                    objINI.VarIni("CON", "IP" & CStr(iSec), _sIp, CurDir() + "\WEB.CFG", "W")
                                    objINI.VarIni("CON", "BANCO" & CStr(iSec), _sBanco, CurDir() + "\WEB.CFG", "W")
                                    objINI.VarIni("CON", "LOGIN" & CStr(iSec), _sUser, CurDir() + "\WEB.CFG", "W")
                                    objINI.VarIni("CON", "SENHA" & CStr(iSec), _sSenha, CurDir() + "\WEB.CFG", "W")
                                    objINI.VarIni("CON", "PORTA" & CStr(iSec), _sPorta, CurDir() + "\WEB.CFG", "W")
                                    objINI.VarIni("CON", "WEB" & CStr(iSec), _sWeb, CurDir() + "\WEB.CFG", "W")
                                    ' The slot number grows only for rows that were written, which
                                    ' keeps the slots consecutive.
                                    iSec += 1
                                End If
                            End If
                        End If
                    End With
                Next
                ' The timeout box accepts only digits, so the saved Timeout is numeric text or
                ' empty.
                _sTimer = TempoTextBox.Text
                _sArqEnv = EnvioTextBox.Text
                _sArqResp = RespostaTextBox.Text
                objINI.VarIni("Geral", "Timeout", _sTimer, CurDir() + "\WEB.CFG", "W")
                ' The request and response folders are saved through ProPublicas.Configuracao
                ' under VALNEVIK, with the store code and mode "W". Load reads them from 7SHOP.INI
                ' in the Windows folder.
                ProPublicas.Configuracao(Me, "VALNEVIK", "ENVIO", _sArqEnv, ProPublicas.ConfiguracaoEnum.cfgStr, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.tcWin, "W")
                ProPublicas.Configuracao(Me, "VALNEVIK", "RESPOSTA", _sArqResp, ProPublicas.ConfiguracaoEnum.cfgStr, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.tcWin, "W")
                ' Reloading drops the skipped rows from the grid and turns any open password back
                ' into its masked form.
                Preencher()
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Creates the eight columns in the order the index constants assume. It must run once, before
    ''' Preencher, whose rows supply eight values in this order.
    ''' </summary>
    Private Sub Desenhar()
        Try
            With DadosDataGridView
                .Columns.Add("IP", "IP")
                .Columns.Add("Banco", "Banco")
                .Columns.Add("Usuario", "Usuário")
                .Columns.Add("Senha", "Senha")
                .Columns.Add("Porta", "Porta")
                .Columns.Add("Password", "Password")
                ' Password holds the real typed characters, while the visible Senha column shows
                ' only asterisks. Padrao and WEB are internal flags the user never sees.
                .Columns("Password").Visible = False
                .Columns.Add("Padrao", "Padrão")
                .Columns("Padrao").Visible = False
                .Columns.Add("WEB", "WEB")
                .Columns("WEB").Visible = False
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormConfig_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Each field gets its default before it is read, so the value it holds after the "RW" call is
    ''' what fills the boxes.
    ''' </summary>
    Private Sub FormConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            _sTimer = "60"
            _sArqEnv = "c:\sscomun\pdvafec\SU\Req\"
            _sArqResp = "c:\sscomun\pdvafec\SU\Resp\"
            _sEcommerce = "N"

            ' _sWin is used below as the folder prefix for 7SHOP.INI.
            objAUX.GetWindowsDir(_sWin, "")

            objINI.VarIni("Geral", "Timeout", _sTimer, CurDir() + "\WEB.CFG", "RW")
            objINI.VarIni("Geral", "Ecommerce", _sEcommerce, CurDir() + "\WEB.CFG", "RW")
            objINI.VarIni("VALNEVIK", "ENVIO", _sArqEnv, _sWin + "7SHOP.INI", "RW")
            objINI.VarIni("VALNEVIK", "RESPOSTA", _sArqResp, _sWin + "7SHOP.INI", "RW")

            ' A text box is overwritten only when the read gave a non-empty value, so otherwise it
            ' keeps the text it already had.
            If _sTimer <> String.Empty Then TempoTextBox.Text = _sTimer
            If _sArqEnv <> String.Empty Then EnvioTextBox.Text = _sArqEnv
            If _sArqResp <> String.Empty Then RespostaTextBox.Text = _sArqResp

            ' Desenhar comes before Preencher because rows cannot be added until the columns
            ' exist.
            Desenhar()
            Preencher()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormConfig_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clears and refills the grid: first the default connection from Dados.cfg, then the numbered
    ''' WEB.CFG slots, starting at 1, until the first incomplete slot.
    ''' </summary>
    Private Sub Preencher()
        Dim nSecao As Integer = 1
        
        Try
            ' Clearing first means repeated calls from F12 do not add duplicate rows.
            DadosDataGridView.Rows.Clear()


            _sBanco = String.Empty
            _sIp = String.Empty
            _sSenha = String.Empty
            _sUser = String.Empty
            _sPorta = String.Empty

            ' Fields are emptied before these reads, so a missing key shows up as an empty value
            ' and is caught by the test below.
            objINI.VarIni("ONLINE", "IP", _sIp, CurDir() + "\Dados.cfg", "RW")
            objINI.VarIni("ONLINE", "Senha", _sSenha, CurDir() + "\Dados.cfg", "RW")
            objINI.VarIni("ONLINE", "User", _sUser, CurDir() + "\Dados.cfg", "RW")
            objINI.VarIni("ONLINE", "Banco", _sBanco, CurDir() + "\Dados.cfg", "RW")
            objINI.VarIni("ONLINE", "Porta", _sPorta, CurDir() + "\Dados.cfg", "RW")
            ' The default row appears only when both IP and Banco are present. Every ONLINE value
            ' then goes through Cript, and the Password cell gets Cript applied once more to the
            ' password.
            If _sIp <> String.Empty AndAlso _sBanco <> String.Empty Then
                _sIp = objAUX.Cript(_sIp, "X")
                _sPorta = objAUX.Cript(_sPorta, "X")
                _sBanco = objAUX.Cript(_sBanco, "X")
                _sSenha = objAUX.Cript(_sSenha, "X")
                _sUser = objAUX.Cript(_sUser, "X")
                ' The row is marked Padrao "S", which makes the key handlers and the save leave it
                ' alone.
                If DadosDataGridView.Rows.Count < nSecao Then
                    DadosDataGridView.Rows.Add(New Object() {_sIp, _sBanco, _sUser, objSTR.PadL("*", _sSenha.Length, "*"), _sPorta, objAUX.Cript(_sSenha, "X"), "S", "S"})
                End If
            End If

            ' Each pass reads one slot. The four fields tested below are cleared first, so an
            ' absent key ends the loop.
            Do
                _sIp = String.Empty
                _sBanco = String.Empty
                _sUser = String.Empty
                _sSenha = String.Empty
                _sPorta = String.Empty
                objINI.VarIni("CON", "IP" & CStr(nSecao), _sIp, CurDir() + "\WEB.CFG", "R")
                objINI.VarIni("CON", "BANCO" & CStr(nSecao), _sBanco, CurDir() + "\WEB.CFG", "R")
                objINI.VarIni("CON", "LOGIN" & CStr(nSecao), _sUser, CurDir() + "\WEB.CFG", "R")
                objINI.VarIni("CON", "SENHA" & CStr(nSecao), _sSenha, CurDir() + "\WEB.CFG", "R")
                objINI.VarIni("CON", "PORTA" & CStr(nSecao), _sPorta, CurDir() + "\WEB.CFG", "R")
                ' _sWeb is not cleared before this read.
                objINI.VarIni("CON", "WEB" & CStr(nSecao), _sWeb, CurDir() + "\WEB.CFG", "R")
                ' The counter is raised before the exit test, so when a row is added it is at
                ' least one above the number of rows added so far.
                nSecao += 1
                ' Port and WEB may be empty. IP, Banco, login and password must all be present, or
                ' reading stops. For example, slots 1, 2 and 4 give only rows 1 and 2.
                If _sIp = String.Empty OrElse _sBanco = String.Empty OrElse _sUser = String.Empty OrElse _sSenha = String.Empty Then Exit Do
                ' RetQuotedStr then Cript reverses the Cript-then-QuotedStr order used when
                ' saving, and the result goes into the hidden Password column.
                _sSenha = objSTR.RetQuotedStr(_sSenha, False)
                If DadosDataGridView.Rows.Count < nSecao Then
                    ' Rows from WEB.CFG get Padrao "N", so they stay editable. Their WEB flag is
                    ' stored in upper case.
                    DadosDataGridView.Rows.Add(New Object() {_sIp, _sBanco, _sUser, objSTR.PadL("*", _sSenha.Length, "*"), _sPorta, objAUX.Cript(_sSenha, "X"), "N", _sWeb.ToUpper})
                End If
            Loop
            DadosDataGridView.Refresh()

        Catch ex As Exception
            ' The error is passed on with its prefix, and the caller's Catch (load or F12) shows
            ' it under its own title.
            Throw New Exception("Erro Preencher" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closing goes through here so the F9 path has one exit point.
    ''' </summary>
    Private Sub Sair()
        Close()
    End Sub

    ''' <summary>
    ''' Handles Enter and Delete, which do not arrive as editing characters in KeyPress.
    ''' </summary>
    Private Sub DadosDataGridView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DadosDataGridView.KeyDown
        Try
            Dim nC As Integer
            Dim nR As Integer
            If DadosDataGridView.CurrentCell IsNot Nothing Then
                nC = DadosDataGridView.CurrentCell.ColumnIndex
                nR = DadosDataGridView.CurrentRow.Index
                With DadosDataGridView.Rows(nR)
                    Select Case e.KeyValue
                        Case 13 'enter 
                            ' Enter moves through the visible columns 0 to 4 and wraps from Porta
                            ' back to IP. The hidden columns are never reached.
                            Select Case nC
                                Case 0
                                    .Cells(1).Selected = True
                                Case 1
                                    .Cells(2).Selected = True
                                Case 2
                                    .Cells(3).Selected = True
                                Case 3
                                    .Cells(4).Selected = True
                                Case 4
                                    .Cells(0).Selected = True
                            End Select
                        ' Delete blanks the whole current cell, and for Senha the hidden Password
                        ' too, so the mask and the real value stay the same length.
                        Case 46 'delete
                            ' A row whose Padrao is "S" ignores Delete, so it cannot be changed.
                            If .Cells(iPadrao).Value = "N" OrElse .Cells(iPadrao).Value Is Nothing Then
                                If nC = iSenha Then
                                    .Cells(iPassword).Value = String.Empty
                                End If
                                .Cells(nC).Value = String.Empty
                            End If
                    End Select
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DadosDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Does all the typing in the grid by changing cell values one key at a time, since cell
    ''' editing is cancelled.
    ''' </summary>
    Private Sub DadosDataGridView_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DadosDataGridView.KeyPress

        Try
            Dim nC As Integer
            Dim nR As Integer

            If DadosDataGridView.CurrentCell IsNot Nothing Then
                If DadosDataGridView.Enabled Then
                    nC = DadosDataGridView.CurrentCell.ColumnIndex
                    nR = DadosDataGridView.CurrentRow.Index
                    With DadosDataGridView.Rows(nR)
                        If .Cells(iPadrao).Value = "N" OrElse .Cells(iPadrao).Value Is Nothing Then
                            ' Tab and Enter are left to the grid and KeyDown, so they never add
                            ' characters to a cell.
                            If e.KeyChar <> Convert.ToChar(Keys.Tab) AndAlso e.KeyChar <> Convert.ToChar(Keys.Enter) Then
                                ' Backspace and character 127 both remove the last character of
                                ' the current cell. In the Senha column they also remove the last
                                ' character of Password, which keeps the two lengths equal.
                                If Char.IsControl(e.KeyChar) AndAlso (e.KeyChar = ChrW(Keys.Back) OrElse e.KeyChar = ChrW(127)) Then
                                    If nC = iSenha AndAlso .Cells(iPassword).Value IsNot Nothing AndAlso .Cells(iPassword).Value.ToString.Length > 0 Then
                                        ' The length test guards Substring against an empty value,
                                        ' where removing a character would fail.
                                        .Cells(iPassword).Value = .Cells(iPassword).Value.ToString.Substring(0, .Cells(iPassword).Value.ToString.Length - 1)
                                    End If
                                    If .Cells(nC).Value IsNot Nothing AndAlso .Cells(nC).Value.ToString.Length > 0 Then
                                        .Cells(nC).Value = .Cells(nC).Value.ToString.Substring(0, .Cells(nC).Value.ToString.Length - 1)
                                    End If
                                Else
                                    ' Senha gets one asterisk per key while Password gets the real
                                    ' character. In Visual Basic, Nothing plus a string gives that
                                    ' string, so appending to an empty new cell works.
                                    If nC = iSenha Then
                                        .Cells(nC).Value += "*"
                                        ' Trim turns a typed space into an empty string, so spaces
                                        ' are never stored.
                                        .Cells(iPassword).Value += e.KeyChar.ToString.Trim()
                                    Else
                                        .Cells(nC).Value += e.KeyChar.ToString.Trim()
                                    End If
                                End If
                            End If
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DadosDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' The grid is edited through KeyPress alone (EditProgrammatically, and nothing calls BeginEdit):
    ' Mono opens an editing box on a typed key all the same, which would take the keys after the first.
    Private Sub DadosDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DadosDataGridView.CellBeginEdit
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Key codes 115, 120 and 123 are F4, F9 and F12. Calling the button handlers directly keeps
    ''' their Enabled guards in force for the keyboard too.
    ''' </summary>
    Private Sub FormConfig_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case 115 'F4
                    F4Button_Click(sender, New EventArgs)
                Case 120 'F9
                    F9Button_Click(sender, New EventArgs)
                Case 123 'F12
                    f12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormConfig_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the timeout numeric while typing.
    ''' </summary>
    Private Sub TempoTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TempoTextBox.KeyPress
        Try
            ' Control characters such as Backspace still pass. Any other character that
            ' Char.IsNumber rejects is dropped by setting Handled.
            If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TempoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
