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
        Dim ReportDataSource8 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Dim ReportDataSource9 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Dim ReportDataSource10 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Me.FichaTecnicaBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.FichaTecnica = New EvteVik.FichaTecnica()
        Me.MAIORVDABindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.PAGAMENTOBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ReportBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ReportViewer1 = New Microsoft.Reporting.WinForms.ReportViewer()
        CType(Me.FichaTecnicaBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FichaTecnica, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MAIORVDABindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PAGAMENTOBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FichaTecnicaBindingSource
        '
        Me.FichaTecnicaBindingSource.DataMember = "FichaTecnica"
        Me.FichaTecnicaBindingSource.DataSource = Me.FichaTecnica
        '
        'FichaTecnica
        '
        Me.FichaTecnica.DataSetName = "FichaTecnica"
        Me.FichaTecnica.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'MAIORVDABindingSource
        '
        Me.MAIORVDABindingSource.DataMember = "MAIORVDA"
        Me.MAIORVDABindingSource.DataSource = Me.FichaTecnica
        '
        'PAGAMENTOBindingSource
        '
        Me.PAGAMENTOBindingSource.DataMember = "PAGAMENTO"
        Me.PAGAMENTOBindingSource.DataSource = Me.FichaTecnica
        '
        'ReportViewer1
        '
        Me.ReportViewer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ReportDataSource8.Name = "dtFichaTec"
        ReportDataSource8.Value = Me.FichaTecnicaBindingSource
        ReportDataSource9.Name = "dtMaior"
        ReportDataSource9.Value = Me.MAIORVDABindingSource
        ReportDataSource10.Name = "dtPagamento"
        ReportDataSource10.Value = Me.PAGAMENTOBindingSource
        Me.ReportViewer1.LocalReport.DataSources.Add(ReportDataSource8)
        Me.ReportViewer1.LocalReport.DataSources.Add(ReportDataSource9)
        Me.ReportViewer1.LocalReport.DataSources.Add(ReportDataSource10)
        Me.ReportViewer1.LocalReport.ReportEmbeddedResource = "Teste.RelatFichaTecnica.rdlc"
        Me.ReportViewer1.Location = New System.Drawing.Point(4, 3)
        Me.ReportViewer1.Name = "ReportViewer1"
        Me.ReportViewer1.Size = New System.Drawing.Size(776, 556)
        Me.ReportViewer1.TabIndex = 0
        '
        'FormReport
        '
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.ReportViewer1)
        Me.Name = "FormReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.FichaTecnicaBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FichaTecnica, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MAIORVDABindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PAGAMENTOBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ReportViewer As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents ReportBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ReportViewer1 As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents FichaTecnicaBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents FichaTecnica As EvteVik.FichaTecnica
    Friend WithEvents MAIORVDABindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents PAGAMENTOBindingSource As System.Windows.Forms.BindingSource
End Class
