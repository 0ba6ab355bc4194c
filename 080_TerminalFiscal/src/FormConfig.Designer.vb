<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormConfig))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DescricaoLabel = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.DiagnosticoButton = New System.Windows.Forms.Button()
        Me.SaidaLabel = New System.Windows.Forms.Label()
        Me.DadosComboBox = New System.Windows.Forms.ComboBox()
        Me.PortaComboBox = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(5, 187)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(410, 2)
        Me.Label1.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(410, 2)
        Me.Label2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(410, 2)
        Me.Label3.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(5, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 185)
        Me.Label4.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(413, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 185)
        Me.Label5.TabIndex = 1
        '
        'DescricaoLabel
        '
        Me.DescricaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DescricaoLabel.ForeColor = System.Drawing.Color.Blue
        Me.DescricaoLabel.Location = New System.Drawing.Point(27, 23)
        Me.DescricaoLabel.Name = "DescricaoLabel"
        Me.DescricaoLabel.Size = New System.Drawing.Size(164, 24)
        Me.DescricaoLabel.TabIndex = 4
        Me.DescricaoLabel.Text = " "
        Me.DescricaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(218, 148)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(84, 33)
        Me.F12Button.TabIndex = 10
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(118, 148)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(84, 33)
        Me.F9Button.TabIndex = 9
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'DiagnosticoButton
        '
        Me.DiagnosticoButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiagnosticoButton.Location = New System.Drawing.Point(308, 70)
        Me.DiagnosticoButton.Name = "DiagnosticoButton"
        Me.DiagnosticoButton.Size = New System.Drawing.Size(85, 33)
        Me.DiagnosticoButton.TabIndex = 8
        Me.DiagnosticoButton.Text = "&Diagnostico"
        Me.DiagnosticoButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.DiagnosticoButton.UseVisualStyleBackColor = True
        '
        'SaidaLabel
        '
        Me.SaidaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SaidaLabel.ForeColor = System.Drawing.Color.Blue
        Me.SaidaLabel.Location = New System.Drawing.Point(27, 75)
        Me.SaidaLabel.Name = "SaidaLabel"
        Me.SaidaLabel.Size = New System.Drawing.Size(164, 24)
        Me.SaidaLabel.TabIndex = 6
        Me.SaidaLabel.Text = "Porta Serial"
        Me.SaidaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DadosComboBox
        '
        Me.DadosComboBox.FormattingEnabled = True
        Me.DadosComboBox.Location = New System.Drawing.Point(197, 23)
        Me.DadosComboBox.Name = "DadosComboBox"
        Me.DadosComboBox.Size = New System.Drawing.Size(196, 28)
        Me.DadosComboBox.TabIndex = 5
        '
        'PortaComboBox
        '
        Me.PortaComboBox.FormattingEnabled = True
        Me.PortaComboBox.Location = New System.Drawing.Point(197, 71)
        Me.PortaComboBox.Name = "PortaComboBox"
        Me.PortaComboBox.Size = New System.Drawing.Size(100, 28)
        Me.PortaComboBox.TabIndex = 7
        '
        'FormConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(421, 195)
        Me.ControlBox = False
        Me.Controls.Add(Me.PortaComboBox)
        Me.Controls.Add(Me.DadosComboBox)
        Me.Controls.Add(Me.SaidaLabel)
        Me.Controls.Add(Me.DiagnosticoButton)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.DescricaoLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuração"
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents Label1 As Label
    Private WithEvents Label2 As Label
    Private WithEvents Label3 As Label
    Private WithEvents Label4 As Label
    Private WithEvents Label5 As Label
    Friend WithEvents DescricaoLabel As Label
    Friend WithEvents F12Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents DiagnosticoButton As Button
    Friend WithEvents SaidaLabel As Label
    Friend WithEvents DadosComboBox As ComboBox
    Friend WithEvents PortaComboBox As ComboBox
End Class
