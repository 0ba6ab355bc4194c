<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormReportViewer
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
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TermoReportViewer = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.DataTableBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.DataTableBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TermoReportViewer
        '
        Me.TermoReportViewer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TermoReportViewer.Location = New System.Drawing.Point(1, 1)
        Me.TermoReportViewer.Name = "TermoReportViewer"
        Me.TermoReportViewer.ServerReport.ReportServerUrl = New System.Uri("http://localhost/Reportserver", System.UriKind.Absolute)
        Me.TermoReportViewer.ShowBackButton = False
        Me.TermoReportViewer.ShowContextMenu = False
        Me.TermoReportViewer.ShowCredentialPrompts = False
        Me.TermoReportViewer.ShowDocumentMapButton = False
        Me.TermoReportViewer.ShowFindControls = False
        Me.TermoReportViewer.ShowParameterPrompts = False
        Me.TermoReportViewer.ShowPromptAreaButton = False
        Me.TermoReportViewer.ShowRefreshButton = False
        Me.TermoReportViewer.ShowStopButton = False
        Me.TermoReportViewer.ShowZoomControl = False
        Me.TermoReportViewer.Size = New System.Drawing.Size(782, 563)
        Me.TermoReportViewer.TabIndex = 0
        '
        'DataTableBindingSource
        '
        Me.DataTableBindingSource.DataMember = "DataTable3"
        '
        'FormReportViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 564)
        Me.Controls.Add(Me.TermoReportViewer)
        Me.MinimizeBox = False
        Me.Name = "FormReportViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Visualiza Termo"
        CType(Me.DataTableBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TermoReportViewer As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents DataTableBindingSource As BindingSource
End Class
