<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFuncionalCardWSCapturaPreAutorizacao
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFuncionalCardWSCapturaPreAutorizacao))
        Me.VendedorTextBox = New System.Windows.Forms.TextBox
        Me.LabelVendedor = New System.Windows.Forms.Label
        Me.AutorizacaoMaskedTextBox = New System.Windows.Forms.MaskedTextBox
        Me.LabelAutorizacao = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.F12Button = New System.Windows.Forms.Button
        Me.F9Button = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.PictureBoxPBM = New System.Windows.Forms.PictureBox
        Me.LabelDataHoraPV = New System.Windows.Forms.Label
        Me.MaskedTextBoxDataHoraPV = New System.Windows.Forms.MaskedTextBox
        Me.TextBoxCartao = New System.Windows.Forms.TextBox
        Me.LabelCartao = New System.Windows.Forms.Label
        CType(Me.PictureBoxPBM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'VendedorTextBox
        '
        Me.VendedorTextBox.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold)
        Me.VendedorTextBox.Location = New System.Drawing.Point(314, 78)
        Me.VendedorTextBox.MaxLength = 5
        Me.VendedorTextBox.Name = "VendedorTextBox"
        Me.VendedorTextBox.Size = New System.Drawing.Size(72, 29)
        Me.VendedorTextBox.TabIndex = 1
        '
        'LabelVendedor
        '
        Me.LabelVendedor.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelVendedor.AutoSize = True
        Me.LabelVendedor.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVendedor.Location = New System.Drawing.Point(11, 83)
        Me.LabelVendedor.Name = "LabelVendedor"
        Me.LabelVendedor.Size = New System.Drawing.Size(83, 19)
        Me.LabelVendedor.TabIndex = 0
        Me.LabelVendedor.Text = "Vendedor"
        '
        'AutorizacaoMaskedTextBox
        '
        Me.AutorizacaoMaskedTextBox.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutorizacaoMaskedTextBox.Location = New System.Drawing.Point(242, 148)
        Me.AutorizacaoMaskedTextBox.Mask = "000000000000"
        Me.AutorizacaoMaskedTextBox.Name = "AutorizacaoMaskedTextBox"
        Me.AutorizacaoMaskedTextBox.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.AutorizacaoMaskedTextBox.Size = New System.Drawing.Size(144, 29)
        Me.AutorizacaoMaskedTextBox.TabIndex = 5
        '
        'LabelAutorizacao
        '
        Me.LabelAutorizacao.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelAutorizacao.AutoSize = True
        Me.LabelAutorizacao.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAutorizacao.Location = New System.Drawing.Point(11, 153)
        Me.LabelAutorizacao.Name = "LabelAutorizacao"
        Me.LabelAutorizacao.Size = New System.Drawing.Size(192, 19)
        Me.LabelAutorizacao.TabIndex = 4
        Me.LabelAutorizacao.Text = "Número da Autorização "
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(392, 4)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 267)
        Me.Label5.TabIndex = 11
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(207, 230)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(100, 35)
        Me.F12Button.TabIndex = 9
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(92, 230)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(100, 35)
        Me.F9Button.TabIndex = 8
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(3, 4)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(392, 2)
        Me.Label2.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(4, 224)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(390, 2)
        Me.Label7.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(3, 4)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 267)
        Me.Label3.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(3, 269)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(392, 2)
        Me.Label8.TabIndex = 13
        '
        'PictureBoxPBM
        '
        Me.PictureBoxPBM.Image = CType(resources.GetObject("PictureBoxPBM.Image"), System.Drawing.Image)
        Me.PictureBoxPBM.InitialImage = Nothing
        Me.PictureBoxPBM.Location = New System.Drawing.Point(121, 9)
        Me.PictureBoxPBM.Name = "PictureBoxPBM"
        Me.PictureBoxPBM.Size = New System.Drawing.Size(157, 54)
        Me.PictureBoxPBM.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxPBM.TabIndex = 98
        Me.PictureBoxPBM.TabStop = False
        '
        'LabelDataHoraPV
        '
        Me.LabelDataHoraPV.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelDataHoraPV.AutoSize = True
        Me.LabelDataHoraPV.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDataHoraPV.Location = New System.Drawing.Point(11, 189)
        Me.LabelDataHoraPV.Name = "LabelDataHoraPV"
        Me.LabelDataHoraPV.Size = New System.Drawing.Size(168, 19)
        Me.LabelDataHoraPV.TabIndex = 6
        Me.LabelDataHoraPV.Text = "Data/Hora Pré-Venda"
        '
        'MaskedTextBoxDataHoraPV
        '
        Me.MaskedTextBoxDataHoraPV.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold)
        Me.MaskedTextBoxDataHoraPV.Location = New System.Drawing.Point(185, 183)
        Me.MaskedTextBoxDataHoraPV.Mask = "00/00/0000 90:00:00"
        Me.MaskedTextBoxDataHoraPV.Name = "MaskedTextBoxDataHoraPV"
        Me.MaskedTextBoxDataHoraPV.Size = New System.Drawing.Size(201, 29)
        Me.MaskedTextBoxDataHoraPV.TabIndex = 7
        '
        'TextBoxCartao
        '
        Me.TextBoxCartao.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold)
        Me.TextBoxCartao.Location = New System.Drawing.Point(111, 113)
        Me.TextBoxCartao.MaxLength = 5
        Me.TextBoxCartao.Name = "TextBoxCartao"
        Me.TextBoxCartao.Size = New System.Drawing.Size(275, 29)
        Me.TextBoxCartao.TabIndex = 3
        '
        'LabelCartao
        '
        Me.LabelCartao.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelCartao.AutoSize = True
        Me.LabelCartao.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCartao.Location = New System.Drawing.Point(11, 118)
        Me.LabelCartao.Name = "LabelCartao"
        Me.LabelCartao.Size = New System.Drawing.Size(97, 19)
        Me.LabelCartao.TabIndex = 2
        Me.LabelCartao.Text = "Cartão/CPF"
        '
        'FormFuncionalCardWSCapturaPreAutorizacao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(398, 275)
        Me.Controls.Add(Me.TextBoxCartao)
        Me.Controls.Add(Me.LabelCartao)
        Me.Controls.Add(Me.MaskedTextBoxDataHoraPV)
        Me.Controls.Add(Me.LabelDataHoraPV)
        Me.Controls.Add(Me.VendedorTextBox)
        Me.Controls.Add(Me.LabelVendedor)
        Me.Controls.Add(Me.AutorizacaoMaskedTextBox)
        Me.Controls.Add(Me.LabelAutorizacao)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.PictureBoxPBM)
        Me.KeyPreview = True
        Me.Name = "FormFuncionalCardWSCapturaPreAutorizacao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PictureBoxPBM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents VendedorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelVendedor As System.Windows.Forms.Label
    Friend WithEvents AutorizacaoMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelAutorizacao As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PictureBoxPBM As System.Windows.Forms.PictureBox
    Friend WithEvents LabelDataHoraPV As System.Windows.Forms.Label
    Friend WithEvents MaskedTextBoxDataHoraPV As System.Windows.Forms.MaskedTextBox
    Friend WithEvents TextBoxCartao As System.Windows.Forms.TextBox
    Friend WithEvents LabelCartao As System.Windows.Forms.Label
End Class
