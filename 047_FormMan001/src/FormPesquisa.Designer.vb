<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPesquisa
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPesquisa))
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.NotaTextBox = New System.Windows.Forms.TextBox()
        Me.FabricanteRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.LojaRadioButton = New System.Windows.Forms.RadioButton()
        Me.ClienteRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(277, 100)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(73, 33)
        Me.F9Button.TabIndex = 2
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label
        '
        Me.Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label.Location = New System.Drawing.Point(12, 10)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(337, 22)
        Me.Label.TabIndex = 802
        Me.Label.Text = "Número da Nota"
        Me.Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(354, 3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 134)
        Me.Label4.TabIndex = 801
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(4, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 134)
        Me.Label3.TabIndex = 800
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(350, 2)
        Me.Label2.TabIndex = 799
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(5, 136)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(353, 2)
        Me.Label12.TabIndex = 798
        '
        'NotaTextBox
        '
        Me.NotaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NotaTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotaTextBox.Location = New System.Drawing.Point(12, 36)
        Me.NotaTextBox.Name = "NotaTextBox"
        Me.NotaTextBox.Size = New System.Drawing.Size(337, 26)
        Me.NotaTextBox.TabIndex = 0
        '
        'FabricanteRadioButton
        '
        Me.FabricanteRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteRadioButton.Location = New System.Drawing.Point(8, 7)
        Me.FabricanteRadioButton.Name = "FabricanteRadioButton"
        Me.FabricanteRadioButton.Size = New System.Drawing.Size(108, 19)
        Me.FabricanteRadioButton.TabIndex = 0
        Me.FabricanteRadioButton.Text = "&Fabricante"
        Me.FabricanteRadioButton.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.LojaRadioButton)
        Me.Panel3.Controls.Add(Me.FabricanteRadioButton)
        Me.Panel3.Controls.Add(Me.ClienteRadioButton)
        Me.Panel3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel3.Location = New System.Drawing.Point(10, 66)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(339, 31)
        Me.Panel3.TabIndex = 1
        '
        'LojaRadioButton
        '
        Me.LojaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LojaRadioButton.Location = New System.Drawing.Point(136, 7)
        Me.LojaRadioButton.Name = "LojaRadioButton"
        Me.LojaRadioButton.Size = New System.Drawing.Size(76, 18)
        Me.LojaRadioButton.TabIndex = 1
        Me.LojaRadioButton.Text = "&Loja"
        Me.LojaRadioButton.UseVisualStyleBackColor = True
        '
        'ClienteRadioButton
        '
        Me.ClienteRadioButton.Checked = True
        Me.ClienteRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClienteRadioButton.Location = New System.Drawing.Point(255, 6)
        Me.ClienteRadioButton.Name = "ClienteRadioButton"
        Me.ClienteRadioButton.Size = New System.Drawing.Size(75, 19)
        Me.ClienteRadioButton.TabIndex = 2
        Me.ClienteRadioButton.TabStop = True
        Me.ClienteRadioButton.Text = "&Cliente"
        Me.ClienteRadioButton.UseVisualStyleBackColor = True
        '
        'FormPesquisa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(361, 143)
        Me.ControlBox = False
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.NotaTextBox)
        Me.Controls.Add(Me.Panel3)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPesquisa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa"
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents F9Button As Button
    Friend WithEvents Label As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents NotaTextBox As TextBox
    Friend WithEvents FabricanteRadioButton As RadioButton
    Friend WithEvents Panel3 As Panel
    Friend WithEvents LojaRadioButton As RadioButton
    Friend WithEvents ClienteRadioButton As RadioButton
End Class
