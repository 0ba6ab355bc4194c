<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PesquisaForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PesquisaForm))
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PesquisaTextBox = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblPesquisa = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.AtivoRadioButton = New System.Windows.Forms.RadioButton()
        Me.InativoRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(240, 71)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(73, 29)
        Me.F9Button.TabIndex = 91
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 102)
        Me.Label3.TabIndex = 94
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(319, 2)
        Me.Label2.TabIndex = 93
        '
        'PesquisaTextBox
        '
        Me.PesquisaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.PesquisaTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PesquisaTextBox.Location = New System.Drawing.Point(17, 39)
        Me.PesquisaTextBox.Name = "PesquisaTextBox"
        Me.PesquisaTextBox.Size = New System.Drawing.Size(296, 26)
        Me.PesquisaTextBox.TabIndex = 90
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(8, 105)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(316, 2)
        Me.Label12.TabIndex = 92
        '
        'lblPesquisa
        '
        Me.lblPesquisa.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPesquisa.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPesquisa.Location = New System.Drawing.Point(17, 13)
        Me.lblPesquisa.Name = "lblPesquisa"
        Me.lblPesquisa.Size = New System.Drawing.Size(296, 23)
        Me.lblPesquisa.TabIndex = 97
        Me.lblPesquisa.Text = "Detalhes"
        Me.lblPesquisa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(324, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 105)
        Me.Label4.TabIndex = 95
        '
        'AtivoRadioButton
        '
        Me.AtivoRadioButton.Checked = True
        Me.AtivoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AtivoRadioButton.Location = New System.Drawing.Point(3, 4)
        Me.AtivoRadioButton.Name = "AtivoRadioButton"
        Me.AtivoRadioButton.Size = New System.Drawing.Size(66, 18)
        Me.AtivoRadioButton.TabIndex = 3
        Me.AtivoRadioButton.TabStop = True
        Me.AtivoRadioButton.Text = "Ativo"
        Me.AtivoRadioButton.UseVisualStyleBackColor = True
        '
        'InativoRadioButton
        '
        Me.InativoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InativoRadioButton.Location = New System.Drawing.Point(75, 4)
        Me.InativoRadioButton.Name = "InativoRadioButton"
        Me.InativoRadioButton.Size = New System.Drawing.Size(69, 18)
        Me.InativoRadioButton.TabIndex = 4
        Me.InativoRadioButton.Text = "Inativo"
        Me.InativoRadioButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.InativoRadioButton)
        Me.Panel2.Controls.Add(Me.AtivoRadioButton)
        Me.Panel2.Location = New System.Drawing.Point(17, 71)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(152, 28)
        Me.Panel2.TabIndex = 98
        Me.Panel2.Visible = False
        '
        'PesquisaForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(329, 112)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.lblPesquisa)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.PesquisaTextBox)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PesquisaForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa"
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PesquisaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblPesquisa As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents AtivoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents InativoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

End Class
