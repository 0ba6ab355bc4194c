<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormBol001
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBol001))
        Me.BoletoDataGridView = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F11Button = New System.Windows.Forms.Button()
        CType(Me.BoletoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BoletoDataGridView
        '
        Me.BoletoDataGridView.AllowUserToAddRows = False
        Me.BoletoDataGridView.AllowUserToDeleteRows = False
        Me.BoletoDataGridView.AllowUserToOrderColumns = True
        Me.BoletoDataGridView.AllowUserToResizeColumns = False
        Me.BoletoDataGridView.AllowUserToResizeRows = False
        Me.BoletoDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BoletoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.BoletoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.BoletoDataGridView.Location = New System.Drawing.Point(12, 12)
        Me.BoletoDataGridView.MultiSelect = False
        Me.BoletoDataGridView.Name = "BoletoDataGridView"
        Me.BoletoDataGridView.RowHeadersVisible = False
        Me.BoletoDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.BoletoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.BoletoDataGridView.Size = New System.Drawing.Size(777, 282)
        Me.BoletoDataGridView.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 300)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(789, 2)
        Me.Label1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 347)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(789, 2)
        Me.Label2.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(789, 2)
        Me.Label3.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(5, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 342)
        Me.Label4.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(795, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 342)
        Me.Label5.TabIndex = 5
        '
        'F6Button
        '
        Me.F6Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F6Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.Location = New System.Drawing.Point(128, 307)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(113, 32)
        Me.F6Button.TabIndex = 13
        Me.F6Button.Text = "F6"
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(247, 307)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(113, 32)
        Me.F9Button.TabIndex = 11
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(484, 307)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(113, 32)
        Me.F12Button.TabIndex = 12
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F11Button
        '
        Me.F11Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F11Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F11Button.Image = CType(resources.GetObject("F11Button.Image"), System.Drawing.Image)
        Me.F11Button.Location = New System.Drawing.Point(365, 307)
        Me.F11Button.Name = "F11Button"
        Me.F11Button.Size = New System.Drawing.Size(113, 32)
        Me.F11Button.TabIndex = 14
        Me.F11Button.Text = "F11 - Quitação"
        Me.F11Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F11Button.UseVisualStyleBackColor = True
        '
        'FormBol001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(802, 354)
        Me.ControlBox = False
        Me.Controls.Add(Me.F11Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BoletoDataGridView)
        Me.KeyPreview = True
        Me.Name = "FormBol001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Boleto"
        CType(Me.BoletoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BoletoDataGridView As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents F6Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents F12Button As Button
    Friend WithEvents F11Button As Button
End Class
