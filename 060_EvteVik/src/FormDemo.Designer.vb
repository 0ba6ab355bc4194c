<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDemo
    Inherits System.Windows.Forms.Form

    'Description: Formulário Desenvolvido para Calcular o Demonstrativo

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDemo))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ReceitaTotalLabel = New System.Windows.Forms.Label()
        Me.DescLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ReceitaLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ReceitaLiqLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CMVLabel1 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.LucroLabel = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PrejuizoLabel = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ImpostoTextBox = New System.Windows.Forms.TextBox()
        Me.DfixaTextBox = New System.Windows.Forms.TextBox()
        Me.DvariaveisTextBox = New System.Windows.Forms.TextBox()
        Me.PerDescLabel = New System.Windows.Forms.Label()
        Me.PercmvLabel = New System.Windows.Forms.Label()
        Me.PerLucroLabel = New System.Windows.Forms.Label()
        Me.PontoLabel = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.MargemLabel = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.PerImpTextBox = New System.Windows.Forms.TextBox()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Receita Total"
        '
        'ReceitaTotalLabel
        '
        Me.ReceitaTotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ReceitaTotalLabel.Location = New System.Drawing.Point(184, 13)
        Me.ReceitaTotalLabel.Name = "ReceitaTotalLabel"
        Me.ReceitaTotalLabel.Size = New System.Drawing.Size(127, 20)
        Me.ReceitaTotalLabel.TabIndex = 1
        Me.ReceitaTotalLabel.Text = "0,00"
        Me.ReceitaTotalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DescLabel
        '
        Me.DescLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DescLabel.Location = New System.Drawing.Point(184, 42)
        Me.DescLabel.Name = "DescLabel"
        Me.DescLabel.Size = New System.Drawing.Size(127, 20)
        Me.DescLabel.TabIndex = 3
        Me.DescLabel.Text = "0,00"
        Me.DescLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 20)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Descontos"
        '
        'ReceitaLabel
        '
        Me.ReceitaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ReceitaLabel.Location = New System.Drawing.Point(184, 73)
        Me.ReceitaLabel.Name = "ReceitaLabel"
        Me.ReceitaLabel.Size = New System.Drawing.Size(127, 20)
        Me.ReceitaLabel.TabIndex = 5
        Me.ReceitaLabel.Text = "0,00"
        Me.ReceitaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 73)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 20)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Receita Bruta"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 103)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 20)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Imposto"
        '
        'ReceitaLiqLabel
        '
        Me.ReceitaLiqLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ReceitaLiqLabel.Location = New System.Drawing.Point(184, 133)
        Me.ReceitaLiqLabel.Name = "ReceitaLiqLabel"
        Me.ReceitaLiqLabel.Size = New System.Drawing.Size(127, 20)
        Me.ReceitaLiqLabel.TabIndex = 9
        Me.ReceitaLiqLabel.Text = "0,00"
        Me.ReceitaLiqLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(12, 133)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(123, 20)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Receita Líquida"
        '
        'CMVLabel1
        '
        Me.CMVLabel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CMVLabel1.Location = New System.Drawing.Point(184, 164)
        Me.CMVLabel1.Name = "CMVLabel1"
        Me.CMVLabel1.Size = New System.Drawing.Size(127, 20)
        Me.CMVLabel1.TabIndex = 11
        Me.CMVLabel1.Text = "0,00"
        Me.CMVLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(12, 164)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(104, 20)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "C.M.V"
        '
        'LucroLabel
        '
        Me.LucroLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LucroLabel.Location = New System.Drawing.Point(184, 193)
        Me.LucroLabel.Name = "LucroLabel"
        Me.LucroLabel.Size = New System.Drawing.Size(127, 20)
        Me.LucroLabel.TabIndex = 13
        Me.LucroLabel.Text = "0,00"
        Me.LucroLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(12, 193)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(104, 20)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "Lucro Bruto"
        '
        'Label
        '
        Me.Label.Location = New System.Drawing.Point(12, 221)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(155, 20)
        Me.Label.TabIndex = 14
        Me.Label.Text = "Despesas Fixas"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(12, 253)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(168, 20)
        Me.Label18.TabIndex = 16
        Me.Label18.Text = "Despesas Variavéis"
        '
        'PrejuizoLabel
        '
        Me.PrejuizoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrejuizoLabel.Location = New System.Drawing.Point(184, 281)
        Me.PrejuizoLabel.Name = "PrejuizoLabel"
        Me.PrejuizoLabel.Size = New System.Drawing.Size(127, 20)
        Me.PrejuizoLabel.TabIndex = 19
        Me.PrejuizoLabel.Text = "0,00"
        Me.PrejuizoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(12, 281)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(166, 20)
        Me.Label20.TabIndex = 18
        Me.Label20.Text = "Lucro / Prejuizo"
        '
        'ImpostoTextBox
        '
        Me.ImpostoTextBox.Location = New System.Drawing.Point(184, 99)
        Me.ImpostoTextBox.Name = "ImpostoTextBox"
        Me.ImpostoTextBox.Size = New System.Drawing.Size(127, 26)
        Me.ImpostoTextBox.TabIndex = 0
        Me.ImpostoTextBox.Text = "0,00"
        Me.ImpostoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DfixaTextBox
        '
        Me.DfixaTextBox.Location = New System.Drawing.Point(184, 218)
        Me.DfixaTextBox.Name = "DfixaTextBox"
        Me.DfixaTextBox.Size = New System.Drawing.Size(127, 26)
        Me.DfixaTextBox.TabIndex = 2
        Me.DfixaTextBox.Text = "0,00"
        Me.DfixaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DvariaveisTextBox
        '
        Me.DvariaveisTextBox.Location = New System.Drawing.Point(184, 250)
        Me.DvariaveisTextBox.Name = "DvariaveisTextBox"
        Me.DvariaveisTextBox.Size = New System.Drawing.Size(127, 26)
        Me.DvariaveisTextBox.TabIndex = 3
        Me.DvariaveisTextBox.Text = "0,00"
        Me.DvariaveisTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PerDescLabel
        '
        Me.PerDescLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PerDescLabel.Location = New System.Drawing.Point(319, 42)
        Me.PerDescLabel.Name = "PerDescLabel"
        Me.PerDescLabel.Size = New System.Drawing.Size(46, 20)
        Me.PerDescLabel.TabIndex = 23
        Me.PerDescLabel.Text = "0,00"
        Me.PerDescLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PercmvLabel
        '
        Me.PercmvLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PercmvLabel.Location = New System.Drawing.Point(319, 163)
        Me.PercmvLabel.Name = "PercmvLabel"
        Me.PercmvLabel.Size = New System.Drawing.Size(46, 20)
        Me.PercmvLabel.TabIndex = 24
        Me.PercmvLabel.Text = "0,00"
        Me.PercmvLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PerLucroLabel
        '
        Me.PerLucroLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PerLucroLabel.Location = New System.Drawing.Point(319, 192)
        Me.PerLucroLabel.Name = "PerLucroLabel"
        Me.PerLucroLabel.Size = New System.Drawing.Size(46, 20)
        Me.PerLucroLabel.TabIndex = 25
        Me.PerLucroLabel.Text = "0,00"
        Me.PerLucroLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PontoLabel
        '
        Me.PontoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PontoLabel.Location = New System.Drawing.Point(412, 42)
        Me.PontoLabel.Name = "PontoLabel"
        Me.PontoLabel.Size = New System.Drawing.Size(134, 20)
        Me.PontoLabel.TabIndex = 26
        Me.PontoLabel.Text = "0,00"
        Me.PontoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(412, 14)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(134, 20)
        Me.Label22.TabIndex = 27
        Me.Label22.Text = "Ponto de Equilibrio"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(408, 163)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(134, 20)
        Me.Label23.TabIndex = 29
        Me.Label23.Text = "Margem Bruta"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MargemLabel
        '
        Me.MargemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MargemLabel.Location = New System.Drawing.Point(408, 191)
        Me.MargemLabel.Name = "MargemLabel"
        Me.MargemLabel.Size = New System.Drawing.Size(134, 20)
        Me.MargemLabel.TabIndex = 28
        Me.MargemLabel.Text = "0,00"
        Me.MargemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label25
        '
        Me.Label25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label25.Location = New System.Drawing.Point(4, 358)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(552, 2)
        Me.Label25.TabIndex = 30
        '
        'Label26
        '
        Me.Label26.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label26.Location = New System.Drawing.Point(4, 4)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(552, 2)
        Me.Label26.TabIndex = 31
        '
        'Label27
        '
        Me.Label27.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label27.Location = New System.Drawing.Point(4, 311)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(552, 2)
        Me.Label27.TabIndex = 32
        '
        'Label28
        '
        Me.Label28.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label28.Location = New System.Drawing.Point(4, 4)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(2, 355)
        Me.Label28.TabIndex = 33
        '
        'Label29
        '
        Me.Label29.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label29.Location = New System.Drawing.Point(554, 4)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(2, 355)
        Me.Label29.TabIndex = 34
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(371, 42)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(27, 20)
        Me.Label30.TabIndex = 35
        Me.Label30.Text = "%"
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(371, 163)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(27, 20)
        Me.Label31.TabIndex = 36
        Me.Label31.Text = "%"
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(371, 191)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(27, 20)
        Me.Label32.TabIndex = 37
        Me.Label32.Text = "%"
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(371, 102)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(27, 20)
        Me.Label33.TabIndex = 38
        Me.Label33.Text = "%"
        '
        'PerImpTextBox
        '
        Me.PerImpTextBox.Location = New System.Drawing.Point(319, 97)
        Me.PerImpTextBox.Name = "PerImpTextBox"
        Me.PerImpTextBox.Size = New System.Drawing.Size(46, 26)
        Me.PerImpTextBox.TabIndex = 1
        Me.PerImpTextBox.Text = "0,00"
        Me.PerImpTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(249, 316)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(65, 38)
        Me.F12Button.TabIndex = 58
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'FormDemo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(562, 364)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.PerImpTextBox)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.MargemLabel)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.PontoLabel)
        Me.Controls.Add(Me.PerLucroLabel)
        Me.Controls.Add(Me.PercmvLabel)
        Me.Controls.Add(Me.PerDescLabel)
        Me.Controls.Add(Me.DvariaveisTextBox)
        Me.Controls.Add(Me.DfixaTextBox)
        Me.Controls.Add(Me.ImpostoTextBox)
        Me.Controls.Add(Me.PrejuizoLabel)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.LucroLabel)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.CMVLabel1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.ReceitaLiqLabel)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.ReceitaLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.DescLabel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ReceitaTotalLabel)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormDemo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Demonstrativo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ReceitaTotalLabel As System.Windows.Forms.Label
    Friend WithEvents DescLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ReceitaLabel As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ReceitaLiqLabel As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CMVLabel1 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LucroLabel As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents PrejuizoLabel As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents ImpostoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DfixaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DvariaveisTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PerDescLabel As System.Windows.Forms.Label
    Friend WithEvents PercmvLabel As System.Windows.Forms.Label
    Friend WithEvents PerLucroLabel As System.Windows.Forms.Label
    Friend WithEvents PontoLabel As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents MargemLabel As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents PerImpTextBox As System.Windows.Forms.TextBox
    Public WithEvents F12Button As System.Windows.Forms.Button
End Class
