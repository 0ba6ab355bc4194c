<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormComunica
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ComunicacaoReportViewer = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.DadosBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.DadosBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComunicacaoReportViewer
        '
        Me.ComunicacaoReportViewer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ComunicacaoReportViewer.LocalReport.ReportEmbeddedResource = "EvteVik.DadosFiscais.rdlc"
        Me.ComunicacaoReportViewer.Location = New System.Drawing.Point(2, 1)
        Me.ComunicacaoReportViewer.Name = "ComunicacaoReportViewer"
        Me.ComunicacaoReportViewer.ShowBackButton = False
        Me.ComunicacaoReportViewer.ShowContextMenu = False
        Me.ComunicacaoReportViewer.ShowCredentialPrompts = False
        Me.ComunicacaoReportViewer.ShowDocumentMapButton = False
        Me.ComunicacaoReportViewer.ShowFindControls = False
        Me.ComunicacaoReportViewer.ShowParameterPrompts = False
        Me.ComunicacaoReportViewer.ShowPrintButton = False
        Me.ComunicacaoReportViewer.ShowPromptAreaButton = False
        Me.ComunicacaoReportViewer.ShowRefreshButton = False
        Me.ComunicacaoReportViewer.ShowStopButton = False
        Me.ComunicacaoReportViewer.Size = New System.Drawing.Size(780, 560)
        Me.ComunicacaoReportViewer.TabIndex = 0
        '
        'FormComunica
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.ComunicacaoReportViewer)
        Me.Name = "FormComunica"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Comunicação"
        CType(Me.DadosBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComunicacaoReportViewer As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents DadosBindingSource As System.Windows.Forms.BindingSource

End Class
