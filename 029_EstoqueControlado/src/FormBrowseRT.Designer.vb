<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBrowseRT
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DGBrowseRT = New System.Windows.Forms.DataGridView()
        CType(Me.DGBrowseRT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGBrowseRT
        '
        Me.DGBrowseRT.AllowDrop = True
        Me.DGBrowseRT.AllowUserToAddRows = False
        Me.DGBrowseRT.AllowUserToDeleteRows = False
        Me.DGBrowseRT.AllowUserToOrderColumns = True
        Me.DGBrowseRT.AllowUserToResizeRows = False
        Me.DGBrowseRT.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DGBrowseRT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGBrowseRT.DefaultCellStyle = DataGridViewCellStyle1
        Me.DGBrowseRT.Location = New System.Drawing.Point(1, -1)
        Me.DGBrowseRT.Name = "DGBrowseRT"
        Me.DGBrowseRT.ReadOnly = True
        Me.DGBrowseRT.RowHeadersVisible = False
        Me.DGBrowseRT.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGBrowseRT.Size = New System.Drawing.Size(282, 199)
        Me.DGBrowseRT.TabIndex = 0
        '
        'FormBrowseRT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 201)
        Me.ControlBox = False
        Me.Controls.Add(Me.DGBrowseRT)
        Me.Name = "FormBrowseRT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = """"""
        CType(Me.DGBrowseRT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DGBrowseRT As System.Windows.Forms.DataGridView
End Class
