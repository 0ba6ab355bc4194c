Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik

''' <summary>
''' The terminal's fiscal printer settings (Menu Fiscal / Impressora): printer code, port, receipt
''' copies and text-file mode. The caller fills _strTerminal before showing the form and reads it
''' back afterwards; F12 writes the screen into it, F9 leaves it as it came. Nothing is saved here:
''' the terminal screen saves the row on its own F12.
''' </summary>
Public Class FormMenu

    Public Structure Terminal
        Dim sTerminal As String
        ''' <summary>Description of the fiscal printer (TB_IMPRESSORAS_FISCAL.DSC_IMPRESSORAS_FISCAL).</summary>
        Dim sImpressora As String
        Dim iVias As Integer
        ''' <summary>"S" when the receipts go to a text file instead of the printer.</summary>
        Dim sTexto As String
        Dim sPorta As String
        ''' <summary>Fiscal printer code (COD_IMPRESSORA_FISCAL).</summary>
        Dim sTipo As String
    End Structure

    Public _strTerminal As Terminal
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql

    Private Sub FormMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim drImpressora As DataRow
        Try
            _oComando.Connection = GenericCommand.GenericConnection
            TerminalLabel.Text = "Terminal " & _strTerminal.sTerminal
            ImpressoraTextBox.Text = ("" & _strTerminal.sTipo).Trim
            PortaTextBox.Text = ("" & _strTerminal.sPorta).Trim
            ViasNumericUpDown.Value = Math.Max(ViasNumericUpDown.Minimum, Math.Min(ViasNumericUpDown.Maximum, _strTerminal.iVias))
            TextoCheckBox.Checked = (_strTerminal.sTexto = "S")
            drImpressora = Impressora(ImpressoraTextBox.Text)
            If drImpressora IsNot Nothing Then
                _strTerminal.sImpressora = drImpressora("DSC_IMPRESSORAS_FISCAL").ToString.Trim
                ImpressoraLabel.Text = _strTerminal.sImpressora
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMenu_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>The store's fiscal printer of that code, or Nothing when there is none.</summary>
    Private Function Impressora(ByVal sCodigo As String) As DataRow
        Dim dtImpressora As New DataTable
        If sCodigo.Trim = String.Empty Then Return Nothing
        _oComando.CommandText = ClassComando.SelecionaImpressoraFiscal(ProPublicas.sCodLoja, sCodigo.Trim)
        If _oAdo.GenericReadSql(dtImpressora, _oComando, "Impressora", Nothing, True) AndAlso dtImpressora.Rows.Count > 0 Then
            Return dtImpressora.Rows(0)
        End If
        Return Nothing
    End Function

    Private Sub ImpressoraTextBox_Validated(sender As Object, e As EventArgs) Handles ImpressoraTextBox.Validated
        Dim drImpressora As DataRow
        Try
            drImpressora = Impressora(ImpressoraTextBox.Text)
            If drImpressora IsNot Nothing Then
                ImpressoraLabel.Text = drImpressora("DSC_IMPRESSORAS_FISCAL").ToString.Trim
            Else
                ImpressoraLabel.Text = "Nenhuma"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ImpressoraTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>A printer code must name one of the store's fiscal printers; a blank code means none.</summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim drImpressora As DataRow
        Try
            drImpressora = Impressora(ImpressoraTextBox.Text)
            If ImpressoraTextBox.Text.Trim <> String.Empty AndAlso drImpressora Is Nothing Then
                MessageBox.Show(Me, "Impressora Fiscal Não Cadastrada, Por Favor Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ImpressoraTextBox.Select()
                Exit Sub
            End If
            With _strTerminal
                .sTipo = ImpressoraTextBox.Text.Trim
                .sImpressora = If(drImpressora Is Nothing, "Nenhuma", drImpressora("DSC_IMPRESSORAS_FISCAL").ToString.Trim)
                .sPorta = PortaTextBox.Text.Trim
                .iVias = CInt(ViasNumericUpDown.Value)
                .sTexto = If(TextoCheckBox.Checked, "S", "N")
            End With
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Close()
    End Sub

    Private Sub FormMenu_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F9, Keys.Escape
                F9Button_Click(sender, New EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New EventArgs)
        End Select
    End Sub

End Class
