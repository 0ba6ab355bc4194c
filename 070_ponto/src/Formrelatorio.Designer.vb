<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Formrelatorio
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PontoReportViewer = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PontoReportViewer
        '
        Me.PontoReportViewer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PontoReportViewer.DocumentMapWidth = 27
        Me.PontoReportViewer.Location = New System.Drawing.Point(3, 2)
        Me.PontoReportViewer.Name = "PontoReportViewer"
        Me.PontoReportViewer.ShowBackButton = False
        Me.PontoReportViewer.ShowContextMenu = False
        Me.PontoReportViewer.ShowCredentialPrompts = False
        Me.PontoReportViewer.ShowDocumentMapButton = False
        Me.PontoReportViewer.ShowExportButton = False
        Me.PontoReportViewer.ShowFindControls = False
        Me.PontoReportViewer.ShowParameterPrompts = False
        Me.PontoReportViewer.ShowPromptAreaButton = False
        Me.PontoReportViewer.ShowRefreshButton = False
        Me.PontoReportViewer.ShowStopButton = False
        Me.PontoReportViewer.Size = New System.Drawing.Size(778, 557)
        Me.PontoReportViewer.TabIndex = 0
        '
        'Formrelatorio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.PontoReportViewer)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "Formrelatorio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Relatório"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PontoReportViewer As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource

End Class
