' F12 turns the two dates into DToS text for the queries and into dd/MM/yyyy text for FormReport.
' It then loads the data, either through ClassSevAux.DadosCaixa into FormReport's dataset or
' through a ClassComando SQL read into its table, and opens FormReport only when the read
' succeeded. The combo box index is cast straight to Relatorio, so the order of its items must
' match the order of the enum.
Imports Almevik

''' <summary>
''' Operação's reports (permission 621): the report and its period are chosen here; F12 reads the
''' rows through ClassComando/ClassSevAux and shows them in FormReport. Relatorio names the layouts
''' FormReport knows (Expedicao is FormExpedicao's own).
''' </summary>
Public Class FormRelatorio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values 0 to 3 line up with the four combo box items. Expedicao (4) has no item and cannot be
    ''' chosen on this screen.
    ''' </summary>
    Public Enum Relatorio
        DadosCaixa
        ItensCancelado
        Orcamento
        AutoriDesc
        Expedicao
    End Enum

    Friend WithEvents RelatorioComboBox As New ComboBox With {.Name = "RelatorioComboBox", .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents DeDateTimePicker As New DateTimePicker With {.Name = "DeDateTimePicker", .Format = DateTimePickerFormat.Short}
    Friend WithEvents AteDateTimePicker As New DateTimePicker With {.Name = "AteDateTimePicker", .Format = DateTimePickerFormat.Short}
    Friend WithEvents F12Button As New Button With {.Name = "F12Button", .Text = "F12 - Gerar"}
    Friend WithEvents F9Button As New Button With {.Name = "F9Button", .Text = "F9 - Sair"}

    Public Sub New()
        Me.Text = "Relatórios"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.KeyPreview = True
        Me.ClientSize = New Size(380, 150)
        ' The order of these items must stay that of Relatorio, because the selected index is cast
        ' to it.
        RelatorioComboBox.Items.AddRange({"Dados do Caixa", "Itens Cancelados", "Orçamentos", "Autorizações de Desconto"})
        RelatorioComboBox.SelectedIndex = 0
        Me.Controls.Add(New Label With {.Text = "Relatório", .Location = New Point(12, 15), .AutoSize = True})
        Me.Controls.Add(New Label With {.Text = "Período", .Location = New Point(12, 50), .AutoSize = True})
        RelatorioComboBox.SetBounds(100, 12, 260, 21)
        DeDateTimePicker.SetBounds(100, 47, 120, 20)
        AteDateTimePicker.SetBounds(240, 47, 120, 20)
        F12Button.SetBounds(100, 105, 120, 28)
        F9Button.SetBounds(240, 105, 120, 28)
        Me.Controls.AddRange({RelatorioComboBox, DeDateTimePicker, AteDateTimePicker, F12Button, F9Button})
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim oData As New Auxiliares.Data
        Dim oComando As New Conexao.GenericCommand With {.Connection = Conexao.GenericCommand.GenericConnection}
        Dim oSql As New Conexao.ADOSeven.GenericSql
        Dim oTela As New FormReport
        ' Date-only values, so the time parts added below cover the whole first and last day.
        Dim sDe As String = oData.DToS(DeDateTimePicker.Value.Date)
        Dim sAte As String = oData.DToS(AteDateTimePicker.Value.Date)
        Dim bLido As Boolean
        Try
            oTela._iRel = CType(RelatorioComboBox.SelectedIndex, Relatorio)
            oTela._sDtade = DeDateTimePicker.Value.ToString("dd/MM/yyyy")
            oTela._sDtaAte = AteDateTimePicker.Value.ToString("dd/MM/yyyy")
            Select Case oTela._iRel
                Case Relatorio.DadosCaixa
                    ' DadosCaixa fills the dataset itself. It gets the start day without a time
                    ' and the end day with 23:59:59.
                    bLido = ClassSevAux.DadosCaixa(oComando, oTela._dsReport, sDe, sAte & " 23:59:59", False)
                Case Relatorio.ItensCancelado
                    ' Cancelled items get bare days, while the other two queries get explicit
                    ' start and end times.
                    oComando.CommandText = ClassComando.ItensCancelados(ProPublicas.sCodLoja, sDe, sAte)
                Case Relatorio.Orcamento
                    oComando.CommandText = ClassComando.Orcamentos(ProPublicas.sCodLoja, sDe & " 00:00:00", sAte & " 23:59:59", String.Empty)
                Case Relatorio.AutoriDesc
                    oComando.CommandText = ClassComando.AutoriDesconto(ProPublicas.sCodLoja, sDe & " 00:00:00", sAte & " 23:59:59")
            End Select
            ' Every report except DadosCaixa is read here, from the SQL set above into
            ' FormReport's table.
            If oTela._iRel <> Relatorio.DadosCaixa Then bLido = oSql.GenericReadSql(oTela._dtReport, oComando, "Relatorio")
            If bLido Then
                oTela.ShowDialog(Me)
            Else
                MessageBox.Show(Me, "Não Foi Possível Ler os Dados do Relatório!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' FormReport is disposed on every path, after it has been shown, after a failed read,
            ' or after an error.
            oTela.Dispose()
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' KeyPreview in the constructor lets these keys reach the form while a child control has
    ''' focus.
    ''' </summary>
    Private Sub FormRelatorio_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F12 Then F12Button.PerformClick()
        If e.KeyCode = Keys.F9 Then F9Button.PerformClick()
    End Sub

End Class
