<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDown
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDown))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ChaveTextBox = New System.Windows.Forms.TextBox()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.PesquisaTextBox = New System.Windows.Forms.TextBox()
        Me.PesquisaButton = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CalreliaRadioButton = New System.Windows.Forms.RadioButton()
        Me.MigrateRadioButton = New System.Windows.Forms.RadioButton()
        Me.NenhumRadioButton = New System.Windows.Forms.RadioButton()
        Me.RadioButtonKuiper = New System.Windows.Forms.RadioButton()
        Me.ButtonConfigurar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(4, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(500, 2)
        Me.Label1.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 156)
        Me.Label2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(501, 2)
        Me.Label2.TabIndex = 14
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 6)
        Me.Label3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(3, 152)
        Me.Label3.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(504, 5)
        Me.Label4.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(3, 153)
        Me.Label4.TabIndex = 16
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(5, 106)
        Me.Label5.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(501, 2)
        Me.Label5.TabIndex = 17
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(58, 19)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Chave"
        '
        'ChaveTextBox
        '
        Me.ChaveTextBox.Enabled = False
        Me.ChaveTextBox.Location = New System.Drawing.Point(86, 40)
        Me.ChaveTextBox.Name = "ChaveTextBox"
        Me.ChaveTextBox.Size = New System.Drawing.Size(411, 26)
        Me.ChaveTextBox.TabIndex = 5
        '
        'F5Button
        '
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.Location = New System.Drawing.Point(124, 115)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(85, 30)
        Me.F5Button.TabIndex = 10
        Me.F5Button.Text = "F5"
        Me.F5Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(213, 115)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(85, 30)
        Me.F9Button.TabIndex = 11
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(302, 115)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(85, 30)
        Me.F12Button.TabIndex = 12
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'PesquisaTextBox
        '
        Me.PesquisaTextBox.Location = New System.Drawing.Point(86, 72)
        Me.PesquisaTextBox.Name = "PesquisaTextBox"
        Me.PesquisaTextBox.Size = New System.Drawing.Size(332, 26)
        Me.PesquisaTextBox.TabIndex = 7
        '
        'PesquisaButton
        '
        Me.PesquisaButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PesquisaButton.Location = New System.Drawing.Point(424, 72)
        Me.PesquisaButton.Name = "PesquisaButton"
        Me.PesquisaButton.Size = New System.Drawing.Size(75, 26)
        Me.PesquisaButton.TabIndex = 8
        Me.PesquisaButton.Text = "Pesquisa"
        Me.PesquisaButton.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(11, 75)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(69, 19)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Arquivo"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'CalreliaRadioButton
        '
        Me.CalreliaRadioButton.AutoSize = True
        Me.CalreliaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CalreliaRadioButton.Location = New System.Drawing.Point(287, 13)
        Me.CalreliaRadioButton.Name = "CalreliaRadioButton"
        Me.CalreliaRadioButton.Size = New System.Drawing.Size(80, 20)
        Me.CalreliaRadioButton.TabIndex = 2
        Me.CalreliaRadioButton.Text = "Calrelia"
        Me.CalreliaRadioButton.UseVisualStyleBackColor = True
        '
        'MigrateRadioButton
        '
        Me.MigrateRadioButton.AutoSize = True
        Me.MigrateRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MigrateRadioButton.Location = New System.Drawing.Point(408, 14)
        Me.MigrateRadioButton.Name = "MigrateRadioButton"
        Me.MigrateRadioButton.Size = New System.Drawing.Size(74, 20)
        Me.MigrateRadioButton.TabIndex = 3
        Me.MigrateRadioButton.Text = "&Migrate"
        Me.MigrateRadioButton.UseVisualStyleBackColor = True
        '
        'NenhumRadioButton
        '
        Me.NenhumRadioButton.AutoSize = True
        Me.NenhumRadioButton.Checked = True
        Me.NenhumRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NenhumRadioButton.Location = New System.Drawing.Point(86, 14)
        Me.NenhumRadioButton.Name = "NenhumRadioButton"
        Me.NenhumRadioButton.Size = New System.Drawing.Size(79, 20)
        Me.NenhumRadioButton.TabIndex = 0
        Me.NenhumRadioButton.TabStop = True
        Me.NenhumRadioButton.Text = "Nenhum"
        Me.NenhumRadioButton.UseVisualStyleBackColor = True
        '
        'RadioButtonKuiper
        '
        Me.RadioButtonKuiper.AutoSize = True
        Me.RadioButtonKuiper.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonKuiper.Location = New System.Drawing.Point(183, 14)
        Me.RadioButtonKuiper.Name = "RadioButtonKuiper"
        Me.RadioButtonKuiper.Size = New System.Drawing.Size(68, 20)
        Me.RadioButtonKuiper.TabIndex = 1
        Me.RadioButtonKuiper.Text = "Kuiper"
        Me.RadioButtonKuiper.UseVisualStyleBackColor = True
        '
        'ButtonConfigurar
        '
        Me.ButtonConfigurar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonConfigurar.Location = New System.Drawing.Point(15, 117)
        Me.ButtonConfigurar.Name = "ButtonConfigurar"
        Me.ButtonConfigurar.Size = New System.Drawing.Size(75, 26)
        Me.ButtonConfigurar.TabIndex = 9
        Me.ButtonConfigurar.Text = "Configurar"
        Me.ButtonConfigurar.UseVisualStyleBackColor = True
        '
        'FormDown
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(511, 162)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonConfigurar)
        Me.Controls.Add(Me.RadioButtonKuiper)
        Me.Controls.Add(Me.NenhumRadioButton)
        Me.Controls.Add(Me.MigrateRadioButton)
        Me.Controls.Add(Me.CalreliaRadioButton)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.PesquisaTextBox)
        Me.Controls.Add(Me.PesquisaButton)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ChaveTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormDown"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Download XML"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ChaveTextBox As System.Windows.Forms.TextBox
    Friend WithEvents F5Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Public WithEvents PesquisaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PesquisaButton As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CalreliaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MigrateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NenhumRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonKuiper As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonConfigurar As Button
End Class
