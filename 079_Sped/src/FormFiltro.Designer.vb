<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFiltro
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
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFiltro))
        Me.lh1 = New System.Windows.Forms.Label()
        Me.DataGrid = New System.Windows.Forms.DataGridView()
        Me.lh2 = New System.Windows.Forms.Label()
        Me.lv2 = New System.Windows.Forms.Label()
        Me.lv1 = New System.Windows.Forms.Label()
        Me.F6 = New System.Windows.Forms.Button()
        Me.F5 = New System.Windows.Forms.Button()
        Me.F9 = New System.Windows.Forms.Button()
        Me.F12 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lh1
        '
        Me.lh1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lh1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lh1.Location = New System.Drawing.Point(5, 264)
        Me.lh1.Name = "lh1"
        Me.lh1.Size = New System.Drawing.Size(395, 2)
        Me.lh1.TabIndex = 1
        '
        'DataGrid
        '
        Me.DataGrid.AllowUserToAddRows = False
        Me.DataGrid.AllowUserToDeleteRows = False
        Me.DataGrid.AllowUserToOrderColumns = True
        Me.DataGrid.AllowUserToResizeRows = False
        Me.DataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid.DefaultCellStyle = DataGridViewCellStyle11
        Me.DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid.GridColor = System.Drawing.Color.DarkGray
        Me.DataGrid.Location = New System.Drawing.Point(3, 8)
        Me.DataGrid.MultiSelect = False
        Me.DataGrid.Name = "DataGrid"
        Me.DataGrid.RowHeadersVisible = False
        Me.DataGrid.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DataGrid.Size = New System.Drawing.Size(393, 202)
        Me.DataGrid.TabIndex = 2
        '
        'lh2
        '
        Me.lh2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lh2.Location = New System.Drawing.Point(3, 3)
        Me.lh2.Name = "lh2"
        Me.lh2.Size = New System.Drawing.Size(395, 3)
        Me.lh2.TabIndex = 3
        '
        'lv2
        '
        Me.lv2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lv2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lv2.Location = New System.Drawing.Point(400, 3)
        Me.lv2.Name = "lv2"
        Me.lv2.Size = New System.Drawing.Size(3, 263)
        Me.lv2.TabIndex = 4
        '
        'lv1
        '
        Me.lv1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lv1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lv1.Location = New System.Drawing.Point(3, 3)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(3, 263)
        Me.lv1.TabIndex = 5
        '
        'F6
        '
        Me.F6.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6.Image = CType(resources.GetObject("F6.Image"), System.Drawing.Image)
        Me.F6.Location = New System.Drawing.Point(12, 220)
        Me.F6.Name = "F6"
        Me.F6.Size = New System.Drawing.Size(89, 35)
        Me.F6.TabIndex = 6
        Me.F6.Text = "F6 - Todos"
        Me.F6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6.UseVisualStyleBackColor = True
        '
        'F5
        '
        Me.F5.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5.Image = CType(resources.GetObject("F5.Image"), System.Drawing.Image)
        Me.F5.Location = New System.Drawing.Point(107, 221)
        Me.F5.Name = "F5"
        Me.F5.Size = New System.Drawing.Size(90, 35)
        Me.F5.TabIndex = 7
        Me.F5.Text = "F5-Marca"
        Me.F5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5.UseVisualStyleBackColor = True
        '
        'F9
        '
        Me.F9.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9.Image = CType(resources.GetObject("F9.Image"), System.Drawing.Image)
        Me.F9.Location = New System.Drawing.Point(203, 221)
        Me.F9.Name = "F9"
        Me.F9.Size = New System.Drawing.Size(90, 35)
        Me.F9.TabIndex = 8
        Me.F9.Text = "F9"
        Me.F9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9.UseVisualStyleBackColor = True
        '
        'F12
        '
        Me.F12.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12.Image = CType(resources.GetObject("F12.Image"), System.Drawing.Image)
        Me.F12.Location = New System.Drawing.Point(299, 221)
        Me.F12.Name = "F12"
        Me.F12.Size = New System.Drawing.Size(94, 34)
        Me.F12.TabIndex = 9
        Me.F12.Text = "F12"
        Me.F12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(3, 216)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(395, 2)
        Me.Label1.TabIndex = 10
        '
        'FormFiltro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(405, 269)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.F12)
        Me.Controls.Add(Me.F9)
        Me.Controls.Add(Me.F5)
        Me.Controls.Add(Me.F6)
        Me.Controls.Add(Me.lv1)
        Me.Controls.Add(Me.lv2)
        Me.Controls.Add(Me.lh2)
        Me.Controls.Add(Me.DataGrid)
        Me.Controls.Add(Me.lh1)
        Me.KeyPreview = True
        Me.Name = "FormFiltro"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lh1 As System.Windows.Forms.Label
    Friend WithEvents lh2 As System.Windows.Forms.Label
    Friend WithEvents lv2 As System.Windows.Forms.Label
    Friend WithEvents lv1 As System.Windows.Forms.Label
    Friend WithEvents F6 As System.Windows.Forms.Button
    Friend WithEvents F5 As System.Windows.Forms.Button
    Friend WithEvents F9 As System.Windows.Forms.Button
    Friend WithEvents F12 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents DataGrid As System.Windows.Forms.DataGridView
End Class
