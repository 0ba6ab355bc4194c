<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBlocoX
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBlocoX))
        Me.TerminalDataGridView = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ButtonF9 = New System.Windows.Forms.Button()
        Me.ButtonF12 = New System.Windows.Forms.Button()
        Me.DateTimePickerDe = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePickerAte = New System.Windows.Forms.DateTimePicker()
        Me.LabelDe = New System.Windows.Forms.Label()
        Me.LabelAte = New System.Windows.Forms.Label()
        Me.RadioButtonReducaoZ = New System.Windows.Forms.RadioButton()
        Me.RadioButtonEstoque = New System.Windows.Forms.RadioButton()
        CType(Me.TerminalDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TerminalDataGridView
        '
        Me.TerminalDataGridView.AllowUserToAddRows = False
        Me.TerminalDataGridView.AllowUserToDeleteRows = False
        Me.TerminalDataGridView.AllowUserToOrderColumns = True
        Me.TerminalDataGridView.AllowUserToResizeRows = False
        Me.TerminalDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.TerminalDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TerminalDataGridView.ColumnHeadersVisible = False
        Me.TerminalDataGridView.Location = New System.Drawing.Point(12, 76)
        Me.TerminalDataGridView.Name = "TerminalDataGridView"
        Me.TerminalDataGridView.RowHeadersVisible = False
        Me.TerminalDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TerminalDataGridView.Size = New System.Drawing.Size(328, 160)
        Me.TerminalDataGridView.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(5, 292)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(341, 2)
        Me.Label1.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(341, 2)
        Me.Label2.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 288)
        Me.Label3.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(344, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 288)
        Me.Label4.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(5, 246)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(341, 2)
        Me.Label5.TabIndex = 8
        '
        'ButtonF9
        '
        Me.ButtonF9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonF9.Image = CType(resources.GetObject("ButtonF9.Image"), System.Drawing.Image)
        Me.ButtonF9.Location = New System.Drawing.Point(78, 253)
        Me.ButtonF9.Name = "ButtonF9"
        Me.ButtonF9.Size = New System.Drawing.Size(90, 34)
        Me.ButtonF9.TabIndex = 9
        Me.ButtonF9.Text = "F9"
        Me.ButtonF9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonF9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonF9.UseVisualStyleBackColor = True
        '
        'ButtonF12
        '
        Me.ButtonF12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonF12.Image = CType(resources.GetObject("ButtonF12.Image"), System.Drawing.Image)
        Me.ButtonF12.Location = New System.Drawing.Point(185, 253)
        Me.ButtonF12.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.ButtonF12.Name = "ButtonF12"
        Me.ButtonF12.Size = New System.Drawing.Size(90, 34)
        Me.ButtonF12.TabIndex = 10
        Me.ButtonF12.Text = "F12"
        Me.ButtonF12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonF12.UseVisualStyleBackColor = True
        '
        'DateTimePickerDe
        '
        Me.DateTimePickerDe.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateTimePickerDe.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePickerDe.Location = New System.Drawing.Point(43, 40)
        Me.DateTimePickerDe.Name = "DateTimePickerDe"
        Me.DateTimePickerDe.Size = New System.Drawing.Size(126, 26)
        Me.DateTimePickerDe.TabIndex = 4
        Me.DateTimePickerDe.Value = New Date(2015, 9, 1, 0, 0, 0, 0)
        '
        'DateTimePickerAte
        '
        Me.DateTimePickerAte.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateTimePickerAte.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePickerAte.Location = New System.Drawing.Point(210, 40)
        Me.DateTimePickerAte.Name = "DateTimePickerAte"
        Me.DateTimePickerAte.Size = New System.Drawing.Size(125, 26)
        Me.DateTimePickerAte.TabIndex = 6
        Me.DateTimePickerAte.Value = New Date(2015, 9, 1, 0, 0, 0, 0)
        '
        'LabelDe
        '
        Me.LabelDe.AutoSize = True
        Me.LabelDe.Location = New System.Drawing.Point(12, 43)
        Me.LabelDe.Name = "LabelDe"
        Me.LabelDe.Size = New System.Drawing.Size(25, 20)
        Me.LabelDe.TabIndex = 3
        Me.LabelDe.Text = "De"
        '
        'LabelAte
        '
        Me.LabelAte.AutoSize = True
        Me.LabelAte.Location = New System.Drawing.Point(175, 43)
        Me.LabelAte.Name = "LabelAte"
        Me.LabelAte.Size = New System.Drawing.Size(29, 20)
        Me.LabelAte.TabIndex = 5
        Me.LabelAte.Text = "Até"
        '
        'RadioButtonReducaoZ
        '
        Me.RadioButtonReducaoZ.AutoSize = True
        Me.RadioButtonReducaoZ.Location = New System.Drawing.Point(76, 11)
        Me.RadioButtonReducaoZ.Name = "RadioButtonReducaoZ"
        Me.RadioButtonReducaoZ.Size = New System.Drawing.Size(92, 24)
        Me.RadioButtonReducaoZ.TabIndex = 1
        Me.RadioButtonReducaoZ.TabStop = True
        Me.RadioButtonReducaoZ.Text = "Redução Z"
        Me.RadioButtonReducaoZ.UseVisualStyleBackColor = True
        '
        'RadioButtonEstoque
        '
        Me.RadioButtonEstoque.AutoSize = True
        Me.RadioButtonEstoque.Location = New System.Drawing.Point(199, 11)
        Me.RadioButtonEstoque.Name = "RadioButtonEstoque"
        Me.RadioButtonEstoque.Size = New System.Drawing.Size(78, 24)
        Me.RadioButtonEstoque.TabIndex = 2
        Me.RadioButtonEstoque.TabStop = True
        Me.RadioButtonEstoque.Text = "Estoque"
        Me.RadioButtonEstoque.UseVisualStyleBackColor = True
        '
        'FormBlocoX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(352, 299)
        Me.ControlBox = False
        Me.Controls.Add(Me.RadioButtonEstoque)
        Me.Controls.Add(Me.RadioButtonReducaoZ)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelAte)
        Me.Controls.Add(Me.LabelDe)
        Me.Controls.Add(Me.DateTimePickerAte)
        Me.Controls.Add(Me.DateTimePickerDe)
        Me.Controls.Add(Me.ButtonF12)
        Me.Controls.Add(Me.ButtonF9)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TerminalDataGridView)
        Me.Controls.Add(Me.Label3)
        Me.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormBlocoX"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BlocoX"
        CType(Me.TerminalDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TerminalDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ButtonF9 As System.Windows.Forms.Button
    Friend WithEvents ButtonF12 As System.Windows.Forms.Button
    Private WithEvents DateTimePickerDe As System.Windows.Forms.DateTimePicker
    Private WithEvents DateTimePickerAte As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelDe As System.Windows.Forms.Label
    Friend WithEvents LabelAte As System.Windows.Forms.Label
    Friend WithEvents RadioButtonReducaoZ As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonEstoque As System.Windows.Forms.RadioButton
End Class
