<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPrint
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
    Dim ReportDataSource1 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
    Me.DataTable2BindingSource = New System.Windows.Forms.BindingSource(Me.components)
    Me.OnlineDataSet = New OnlineDataSet()
    Me.EtiquetaReportViewer = New Microsoft.Reporting.WinForms.ReportViewer()
    Me.DataTable3BindingSource = New System.Windows.Forms.BindingSource(Me.components)
    CType(Me.DataTable2BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.OnlineDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.DataTable3BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'DataTable2BindingSource
    '
    Me.DataTable2BindingSource.DataMember = "DataTable2"
    Me.DataTable2BindingSource.DataSource = Me.OnlineDataSet
    '
    'OnlineDataSet
    '
    Me.OnlineDataSet.DataSetName = "OnlineDataSet"
    Me.OnlineDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
    '
    'EtiquetaReportViewer
    '
    Me.EtiquetaReportViewer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    ReportDataSource1.Name = "DataSet1"
    ReportDataSource1.Value = Me.DataTable2BindingSource
    Me.EtiquetaReportViewer.LocalReport.DataSources.Add(ReportDataSource1)
    Me.EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report001.rdlc"
    Me.EtiquetaReportViewer.Location = New System.Drawing.Point(2, 2)
    Me.EtiquetaReportViewer.Name = "EtiquetaReportViewer"
    Me.EtiquetaReportViewer.ShowContextMenu = False
    Me.EtiquetaReportViewer.ShowCredentialPrompts = False
    Me.EtiquetaReportViewer.ShowDocumentMapButton = False
    Me.EtiquetaReportViewer.ShowExportButton = False
    Me.EtiquetaReportViewer.ShowFindControls = False
    Me.EtiquetaReportViewer.ShowParameterPrompts = False
    Me.EtiquetaReportViewer.ShowPromptAreaButton = False
    Me.EtiquetaReportViewer.ShowRefreshButton = False
    Me.EtiquetaReportViewer.ShowStopButton = False
    Me.EtiquetaReportViewer.Size = New System.Drawing.Size(779, 558)
    Me.EtiquetaReportViewer.TabIndex = 0
    '
    'DataTable3BindingSource
    '
    Me.DataTable3BindingSource.DataMember = "DataTable3"
    Me.DataTable3BindingSource.DataSource = Me.OnlineDataSet
    '
    'FormPrint
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(784, 562)
    Me.Controls.Add(Me.EtiquetaReportViewer)
    Me.Name = "FormPrint"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Impressão"
    CType(Me.DataTable2BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.OnlineDataSet, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.DataTable3BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EtiquetaReportViewer As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents OnlineDataSet As ClassPrint.OnlineDataSet
    Friend WithEvents DataTable2BindingSource As BindingSource
    Friend WithEvents DataTable3BindingSource As BindingSource
End Class
