Imports System.ComponentModel
Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormRelatorio
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRelatorio))
        Me.RelatorioReportViewer = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.RelatorioBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.RelatorioBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RelatorioReportViewer
        '
        Me.RelatorioReportViewer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RelatorioReportViewer.LocalReport.ReportEmbeddedResource = "Formcli001.VendasLojaReport.rdlc"
        Me.RelatorioReportViewer.Location = New System.Drawing.Point(1, 0)
        Me.RelatorioReportViewer.Name = "RelatorioReportViewer"
        Me.RelatorioReportViewer.ShowBackButton = False
        Me.RelatorioReportViewer.ShowContextMenu = False
        Me.RelatorioReportViewer.ShowCredentialPrompts = False
        Me.RelatorioReportViewer.ShowDocumentMapButton = False
        Me.RelatorioReportViewer.ShowExportButton = False
        Me.RelatorioReportViewer.ShowFindControls = False
        Me.RelatorioReportViewer.ShowParameterPrompts = False
        Me.RelatorioReportViewer.ShowPromptAreaButton = False
        Me.RelatorioReportViewer.ShowRefreshButton = False
        Me.RelatorioReportViewer.ShowStopButton = False
        Me.RelatorioReportViewer.ShowZoomControl = False
        Me.RelatorioReportViewer.Size = New System.Drawing.Size(782, 561)
        Me.RelatorioReportViewer.TabIndex = 0
        '
        'FormRelatorio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.RelatorioReportViewer)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormRelatorio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Relatório"
        CType(Me.RelatorioBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RelatorioReportViewer As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents RelatorioBindingSource As System.Windows.Forms.BindingSource
End Class
