<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormReport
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
        Me.AnaliticoReportViewer = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.AnaliticoBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.AnaliticoBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AnaliticoReportViewer
        '
        Me.AnaliticoReportViewer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AnaliticoReportViewer.LocalReport.ReportEmbeddedResource = "Atendimento.AnaliticoReport.rdlc"
        Me.AnaliticoReportViewer.Location = New System.Drawing.Point(0, 0)
        Me.AnaliticoReportViewer.Name = "AnaliticoReportViewer"
        Me.AnaliticoReportViewer.ShowBackButton = False
        Me.AnaliticoReportViewer.ShowContextMenu = False
        Me.AnaliticoReportViewer.ShowCredentialPrompts = False
        Me.AnaliticoReportViewer.ShowDocumentMapButton = False
        Me.AnaliticoReportViewer.ShowFindControls = False
        Me.AnaliticoReportViewer.ShowParameterPrompts = False
        Me.AnaliticoReportViewer.ShowPromptAreaButton = False
        Me.AnaliticoReportViewer.ShowRefreshButton = False
        Me.AnaliticoReportViewer.ShowStopButton = False
        Me.AnaliticoReportViewer.ShowZoomControl = False
        Me.AnaliticoReportViewer.Size = New System.Drawing.Size(782, 562)
        Me.AnaliticoReportViewer.TabIndex = 0
        '
        'AnaliticoBindingSource
        '
        Me.AnaliticoBindingSource.DataMember = "Analitico"
        '
        'FormReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.AnaliticoReportViewer)
        Me.Name = "FormReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Relatório"
        CType(Me.AnaliticoBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AnaliticoReportViewer As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents AnaliticoBindingSource As System.Windows.Forms.BindingSource
End Class
