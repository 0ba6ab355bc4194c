<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTrocaLote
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTrocaLote))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lh1 = New System.Windows.Forms.Label()
        Me.lh2 = New System.Windows.Forms.Label()
        Me.lv1 = New System.Windows.Forms.Label()
        Me.lv2 = New System.Windows.Forms.Label()
        Me.F9 = New System.Windows.Forms.Button()
        Me.F12 = New System.Windows.Forms.Button()
        Me.LoteDataGridView = New System.Windows.Forms.DataGridView()
        CType(Me.LoteDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lh1
        '
        Me.lh1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lh1.Location = New System.Drawing.Point(3, 4)
        Me.lh1.Name = "lh1"
        Me.lh1.Size = New System.Drawing.Size(213, 1)
        Me.lh1.TabIndex = 0
        '
        'lh2
        '
        Me.lh2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lh2.Location = New System.Drawing.Point(5, 227)
        Me.lh2.Name = "lh2"
        Me.lh2.Size = New System.Drawing.Size(211, 1)
        Me.lh2.TabIndex = 1
        '
        'lv1
        '
        Me.lv1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lv1.Location = New System.Drawing.Point(4, 5)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(1, 223)
        Me.lv1.TabIndex = 2
        '
        'lv2
        '
        Me.lv2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lv2.Location = New System.Drawing.Point(215, 5)
        Me.lv2.Name = "lv2"
        Me.lv2.Size = New System.Drawing.Size(1, 223)
        Me.lv2.TabIndex = 3
        '
        'F9
        '
        Me.F9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9.Image = CType(resources.GetObject("F9.Image"), System.Drawing.Image)
        Me.F9.Location = New System.Drawing.Point(39, 190)
        Me.F9.Name = "F9"
        Me.F9.Size = New System.Drawing.Size(60, 30)
        Me.F9.TabIndex = 4
        Me.F9.Text = "F9"
        Me.F9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9.UseVisualStyleBackColor = True
        '
        'F12
        '
        Me.F12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12.Image = CType(resources.GetObject("F12.Image"), System.Drawing.Image)
        Me.F12.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12.Location = New System.Drawing.Point(120, 190)
        Me.F12.Name = "F12"
        Me.F12.Size = New System.Drawing.Size(60, 30)
        Me.F12.TabIndex = 5
        Me.F12.Text = "F12"
        Me.F12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12.UseVisualStyleBackColor = True
        '
        'LoteDataGridView
        '
        Me.LoteDataGridView.AllowUserToAddRows = False
        Me.LoteDataGridView.AllowUserToDeleteRows = False
        Me.LoteDataGridView.AllowUserToOrderColumns = True
        Me.LoteDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LoteDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.LoteDataGridView.BackgroundColor = System.Drawing.SystemColors.HighlightText
        Me.LoteDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LoteDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.LoteDataGridView.Location = New System.Drawing.Point(10, 10)
        Me.LoteDataGridView.MultiSelect = False
        Me.LoteDataGridView.Name = "LoteDataGridView"
        Me.LoteDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LoteDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.LoteDataGridView.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LoteDataGridView.Size = New System.Drawing.Size(201, 172)
        Me.LoteDataGridView.TabIndex = 6
        '
        'FormTrocaLote
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(221, 232)
        Me.ControlBox = False
        Me.Controls.Add(Me.LoteDataGridView)
        Me.Controls.Add(Me.F12)
        Me.Controls.Add(Me.F9)
        Me.Controls.Add(Me.lv2)
        Me.Controls.Add(Me.lv1)
        Me.Controls.Add(Me.lh2)
        Me.Controls.Add(Me.lh1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "FormTrocaLote"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Troca de Lote"
        CType(Me.LoteDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lh1 As System.Windows.Forms.Label
    Friend WithEvents lh2 As System.Windows.Forms.Label
    Friend WithEvents lv1 As System.Windows.Forms.Label
    Friend WithEvents lv2 As System.Windows.Forms.Label
    Friend WithEvents F9 As System.Windows.Forms.Button
    Friend WithEvents F12 As System.Windows.Forms.Button
    Friend WithEvents LoteDataGridView As System.Windows.Forms.DataGridView
End Class
