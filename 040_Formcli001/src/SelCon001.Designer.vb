<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SelCon001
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelCon001))
        Me.DGConvenio = New System.Windows.Forms.DataGridView()
        Me.F5 = New System.Windows.Forms.Button()
        Me.F6 = New System.Windows.Forms.Button()
        Me.F9 = New System.Windows.Forms.Button()
        Me.F12 = New System.Windows.Forms.Button()
        CType(Me.DGConvenio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGConvenio
        '
        Me.DGConvenio.AllowUserToAddRows = False
        Me.DGConvenio.AllowUserToDeleteRows = False
        Me.DGConvenio.AllowUserToResizeColumns = False
        Me.DGConvenio.AllowUserToResizeRows = False
        Me.DGConvenio.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGConvenio.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DGConvenio.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGConvenio.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGConvenio.Location = New System.Drawing.Point(14, 12)
        Me.DGConvenio.Name = "DGConvenio"
        Me.DGConvenio.ReadOnly = True
        Me.DGConvenio.RowHeadersVisible = False
        Me.DGConvenio.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGConvenio.Size = New System.Drawing.Size(380, 285)
        Me.DGConvenio.TabIndex = 0
        '
        'F5
        '
        Me.F5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5.Image = CType(resources.GetObject("F5.Image"), System.Drawing.Image)
        Me.F5.Location = New System.Drawing.Point(26, 303)
        Me.F5.Name = "F5"
        Me.F5.Size = New System.Drawing.Size(75, 35)
        Me.F5.TabIndex = 1
        Me.F5.Text = "F5"
        Me.F5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5.UseVisualStyleBackColor = True
        '
        'F6
        '
        Me.F6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6.Image = CType(resources.GetObject("F6.Image"), System.Drawing.Image)
        Me.F6.Location = New System.Drawing.Point(120, 303)
        Me.F6.Name = "F6"
        Me.F6.Size = New System.Drawing.Size(75, 35)
        Me.F6.TabIndex = 2
        Me.F6.Text = "F6"
        Me.F6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6.UseVisualStyleBackColor = True
        '
        'F9
        '
        Me.F9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9.Image = CType(resources.GetObject("F9.Image"), System.Drawing.Image)
        Me.F9.Location = New System.Drawing.Point(213, 303)
        Me.F9.Name = "F9"
        Me.F9.Size = New System.Drawing.Size(75, 35)
        Me.F9.TabIndex = 3
        Me.F9.Text = "F9"
        Me.F9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9.UseVisualStyleBackColor = True
        '
        'F12
        '
        Me.F12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12.Image = CType(resources.GetObject("F12.Image"), System.Drawing.Image)
        Me.F12.Location = New System.Drawing.Point(306, 303)
        Me.F12.Name = "F12"
        Me.F12.Size = New System.Drawing.Size(75, 35)
        Me.F12.TabIndex = 4
        Me.F12.Text = "F12"
        Me.F12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12.UseVisualStyleBackColor = True
        '
        'SelCon001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(406, 348)
        Me.Controls.Add(Me.F12)
        Me.Controls.Add(Me.F9)
        Me.Controls.Add(Me.F6)
        Me.Controls.Add(Me.F5)
        Me.Controls.Add(Me.DGConvenio)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "SelCon001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Convênios"
        CType(Me.DGConvenio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DGConvenio As DataGridView
    Friend WithEvents F5 As Button
    Friend WithEvents F6 As Button
    Friend WithEvents F9 As Button
    Friend WithEvents F12 As Button
End Class
