<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormImp001
    Inherits System.Windows.Forms.Form

    'Overrides dispose to clean up the component list.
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
        Dim ReportDataSource1 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormImp001))
        Me.VendasBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.VendasReportViewer = New Microsoft.Reporting.WinForms.ReportViewer()
        CType(Me.VendasBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'VendasBindingSource
        '
        Me.VendasBindingSource.DataMember = "Vendas"
        '
        'VendasReportViewer
        '
        Me.VendasReportViewer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ReportDataSource1.Name = "DataSet1"
        ReportDataSource1.Value = Me.VendasBindingSource
        Me.VendasReportViewer.LocalReport.DataSources.Add(ReportDataSource1)
        Me.VendasReportViewer.LocalReport.ReportEmbeddedResource = "VALNEVIK.ReportVenda.rdlc"
        Me.VendasReportViewer.Location = New System.Drawing.Point(0, 0)
        Me.VendasReportViewer.Name = "VendasReportViewer"
        Me.VendasReportViewer.ShowBackButton = False
        Me.VendasReportViewer.ShowContextMenu = False
        Me.VendasReportViewer.ShowCredentialPrompts = False
        Me.VendasReportViewer.ShowDocumentMapButton = False
        Me.VendasReportViewer.ShowFindControls = False
        Me.VendasReportViewer.ShowParameterPrompts = False
        Me.VendasReportViewer.ShowPromptAreaButton = False
        Me.VendasReportViewer.ShowRefreshButton = False
        Me.VendasReportViewer.ShowStopButton = False
        Me.VendasReportViewer.ShowZoomControl = False
        Me.VendasReportViewer.Size = New System.Drawing.Size(854, 562)
        Me.VendasReportViewer.TabIndex = 0
        '
        'FormImp001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(856, 562)
        Me.Controls.Add(Me.VendasReportViewer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormImp001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Relatório"
        CType(Me.VendasBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents VendasReportViewer As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents VendasBindingSource As System.Windows.Forms.BindingSource
End Class
