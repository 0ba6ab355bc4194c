<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBrowser
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TerminalDataGridView = New System.Windows.Forms.DataGridView()
        CType(Me.TerminalDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TerminalDataGridView
        '
        Me.TerminalDataGridView.AllowUserToAddRows = False
        Me.TerminalDataGridView.AllowUserToDeleteRows = False
        Me.TerminalDataGridView.Columns.Add("COD_TERMINAL", "Código")
        Me.TerminalDataGridView.Columns.Add("DSC_TERMINAL", "Descrição")
        Me.TerminalDataGridView.Columns("DSC_TERMINAL").Width = 300
        Me.TerminalDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TerminalDataGridView.Name = "TerminalDataGridView"
        Me.TerminalDataGridView.ReadOnly = True
        Me.TerminalDataGridView.RowHeadersVisible = False
        Me.TerminalDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TerminalDataGridView.TabIndex = 0
        '
        'FormBrowser
        '
        Me.ClientSize = New System.Drawing.Size(420, 260)
        Me.Controls.Add(Me.TerminalDataGridView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormBrowser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Terminais"
        CType(Me.TerminalDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents TerminalDataGridView As System.Windows.Forms.DataGridView
End Class
