<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPrLote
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPrLote))
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Qtd1TextBox = New System.Windows.Forms.TextBox()
        Me.Lote1TextBox = New System.Windows.Forms.TextBox()
        Me.QtdLabel = New System.Windows.Forms.Label()
        Me.LoteLabel = New System.Windows.Forms.Label()
        Me.Qtd2TextBox = New System.Windows.Forms.TextBox()
        Me.Lote2TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd3TextBox = New System.Windows.Forms.TextBox()
        Me.Lote3TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd4TextBox = New System.Windows.Forms.TextBox()
        Me.Lote4TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd5TextBox = New System.Windows.Forms.TextBox()
        Me.Lote5TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd6TextBox = New System.Windows.Forms.TextBox()
        Me.Lote6TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd7TextBox = New System.Windows.Forms.TextBox()
        Me.Lote7TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd8TextBox = New System.Windows.Forms.TextBox()
        Me.Lote8TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd9TextBox = New System.Windows.Forms.TextBox()
        Me.Lote9TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd10TextBox = New System.Windows.Forms.TextBox()
        Me.Lote10TextBox = New System.Windows.Forms.TextBox()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.DigLabel = New System.Windows.Forms.Label()
        Me.InfLabel = New System.Windows.Forms.Label()
        Me.DigitadoLabel = New System.Windows.Forms.Label()
        Me.InformadoLabel = New System.Windows.Forms.Label()
        Me.AlttLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(4, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 407)
        Me.Label5.TabIndex = 169
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(221, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 407)
        Me.Label1.TabIndex = 170
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(4, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(219, 2)
        Me.Label2.TabIndex = 171
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(4, 409)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(219, 2)
        Me.Label3.TabIndex = 172
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(4, 369)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(219, 2)
        Me.Label4.TabIndex = 173
        '
        'Qtd1TextBox
        '
        Me.Qtd1TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd1TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd1TextBox.Location = New System.Drawing.Point(14, 34)
        Me.Qtd1TextBox.MaxLength = 4
        Me.Qtd1TextBox.Name = "Qtd1TextBox"
        Me.Qtd1TextBox.Size = New System.Drawing.Size(58, 22)
        Me.Qtd1TextBox.TabIndex = 0
        Me.Qtd1TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote1TextBox
        '
        Me.Lote1TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote1TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote1TextBox.Location = New System.Drawing.Point(93, 34)
        Me.Lote1TextBox.MaxLength = 10
        Me.Lote1TextBox.Name = "Lote1TextBox"
        Me.Lote1TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote1TextBox.TabIndex = 3
        '
        'QtdLabel
        '
        Me.QtdLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.QtdLabel.AutoSize = True
        Me.QtdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdLabel.Location = New System.Drawing.Point(13, 13)
        Me.QtdLabel.Name = "QtdLabel"
        Me.QtdLabel.Size = New System.Drawing.Size(50, 16)
        Me.QtdLabel.TabIndex = 177
        Me.QtdLabel.Text = "Quant."
        '
        'LoteLabel
        '
        Me.LoteLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LoteLabel.AutoSize = True
        Me.LoteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoteLabel.Location = New System.Drawing.Point(123, 13)
        Me.LoteLabel.Name = "LoteLabel"
        Me.LoteLabel.Size = New System.Drawing.Size(36, 16)
        Me.LoteLabel.TabIndex = 179
        Me.LoteLabel.Text = "Lote"
        '
        'Qtd2TextBox
        '
        Me.Qtd2TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd2TextBox.Enabled = False
        Me.Qtd2TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd2TextBox.Location = New System.Drawing.Point(14, 62)
        Me.Qtd2TextBox.MaxLength = 4
        Me.Qtd2TextBox.Name = "Qtd2TextBox"
        Me.Qtd2TextBox.Size = New System.Drawing.Size(58, 22)
        Me.Qtd2TextBox.TabIndex = 4
        Me.Qtd2TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote2TextBox
        '
        Me.Lote2TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote2TextBox.Enabled = False
        Me.Lote2TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote2TextBox.Location = New System.Drawing.Point(93, 62)
        Me.Lote2TextBox.MaxLength = 10
        Me.Lote2TextBox.Name = "Lote2TextBox"
        Me.Lote2TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote2TextBox.TabIndex = 7
        '
        'Qtd3TextBox
        '
        Me.Qtd3TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd3TextBox.Enabled = False
        Me.Qtd3TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd3TextBox.Location = New System.Drawing.Point(14, 90)
        Me.Qtd3TextBox.MaxLength = 4
        Me.Qtd3TextBox.Name = "Qtd3TextBox"
        Me.Qtd3TextBox.Size = New System.Drawing.Size(58, 22)
        Me.Qtd3TextBox.TabIndex = 8
        Me.Qtd3TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote3TextBox
        '
        Me.Lote3TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote3TextBox.Enabled = False
        Me.Lote3TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote3TextBox.Location = New System.Drawing.Point(93, 90)
        Me.Lote3TextBox.MaxLength = 10
        Me.Lote3TextBox.Name = "Lote3TextBox"
        Me.Lote3TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote3TextBox.TabIndex = 11
        '
        'Qtd4TextBox
        '
        Me.Qtd4TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd4TextBox.Enabled = False
        Me.Qtd4TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd4TextBox.Location = New System.Drawing.Point(14, 118)
        Me.Qtd4TextBox.MaxLength = 4
        Me.Qtd4TextBox.Name = "Qtd4TextBox"
        Me.Qtd4TextBox.Size = New System.Drawing.Size(58, 22)
        Me.Qtd4TextBox.TabIndex = 12
        Me.Qtd4TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote4TextBox
        '
        Me.Lote4TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote4TextBox.Enabled = False
        Me.Lote4TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote4TextBox.Location = New System.Drawing.Point(93, 118)
        Me.Lote4TextBox.MaxLength = 10
        Me.Lote4TextBox.Name = "Lote4TextBox"
        Me.Lote4TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote4TextBox.TabIndex = 15
        '
        'Qtd5TextBox
        '
        Me.Qtd5TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd5TextBox.Enabled = False
        Me.Qtd5TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd5TextBox.Location = New System.Drawing.Point(14, 146)
        Me.Qtd5TextBox.MaxLength = 4
        Me.Qtd5TextBox.Name = "Qtd5TextBox"
        Me.Qtd5TextBox.Size = New System.Drawing.Size(58, 22)
        Me.Qtd5TextBox.TabIndex = 16
        Me.Qtd5TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote5TextBox
        '
        Me.Lote5TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote5TextBox.Enabled = False
        Me.Lote5TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote5TextBox.Location = New System.Drawing.Point(93, 146)
        Me.Lote5TextBox.MaxLength = 10
        Me.Lote5TextBox.Name = "Lote5TextBox"
        Me.Lote5TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote5TextBox.TabIndex = 19
        '
        'Qtd6TextBox
        '
        Me.Qtd6TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd6TextBox.Enabled = False
        Me.Qtd6TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd6TextBox.Location = New System.Drawing.Point(14, 174)
        Me.Qtd6TextBox.MaxLength = 4
        Me.Qtd6TextBox.Name = "Qtd6TextBox"
        Me.Qtd6TextBox.Size = New System.Drawing.Size(58, 22)
        Me.Qtd6TextBox.TabIndex = 20
        Me.Qtd6TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote6TextBox
        '
        Me.Lote6TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote6TextBox.Enabled = False
        Me.Lote6TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote6TextBox.Location = New System.Drawing.Point(93, 174)
        Me.Lote6TextBox.MaxLength = 10
        Me.Lote6TextBox.Name = "Lote6TextBox"
        Me.Lote6TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote6TextBox.TabIndex = 23
        '
        'Qtd7TextBox
        '
        Me.Qtd7TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd7TextBox.Enabled = False
        Me.Qtd7TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd7TextBox.Location = New System.Drawing.Point(14, 202)
        Me.Qtd7TextBox.MaxLength = 4
        Me.Qtd7TextBox.Name = "Qtd7TextBox"
        Me.Qtd7TextBox.Size = New System.Drawing.Size(58, 22)
        Me.Qtd7TextBox.TabIndex = 24
        Me.Qtd7TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote7TextBox
        '
        Me.Lote7TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote7TextBox.Enabled = False
        Me.Lote7TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote7TextBox.Location = New System.Drawing.Point(93, 202)
        Me.Lote7TextBox.MaxLength = 10
        Me.Lote7TextBox.Name = "Lote7TextBox"
        Me.Lote7TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote7TextBox.TabIndex = 27
        '
        'Qtd8TextBox
        '
        Me.Qtd8TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd8TextBox.Enabled = False
        Me.Qtd8TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd8TextBox.Location = New System.Drawing.Point(14, 230)
        Me.Qtd8TextBox.MaxLength = 4
        Me.Qtd8TextBox.Name = "Qtd8TextBox"
        Me.Qtd8TextBox.Size = New System.Drawing.Size(58, 22)
        Me.Qtd8TextBox.TabIndex = 28
        Me.Qtd8TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote8TextBox
        '
        Me.Lote8TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote8TextBox.Enabled = False
        Me.Lote8TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote8TextBox.Location = New System.Drawing.Point(93, 230)
        Me.Lote8TextBox.MaxLength = 10
        Me.Lote8TextBox.Name = "Lote8TextBox"
        Me.Lote8TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote8TextBox.TabIndex = 31
        '
        'Qtd9TextBox
        '
        Me.Qtd9TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd9TextBox.Enabled = False
        Me.Qtd9TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd9TextBox.Location = New System.Drawing.Point(14, 258)
        Me.Qtd9TextBox.MaxLength = 4
        Me.Qtd9TextBox.Name = "Qtd9TextBox"
        Me.Qtd9TextBox.Size = New System.Drawing.Size(58, 22)
        Me.Qtd9TextBox.TabIndex = 32
        Me.Qtd9TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote9TextBox
        '
        Me.Lote9TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote9TextBox.Enabled = False
        Me.Lote9TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote9TextBox.Location = New System.Drawing.Point(93, 258)
        Me.Lote9TextBox.MaxLength = 10
        Me.Lote9TextBox.Name = "Lote9TextBox"
        Me.Lote9TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote9TextBox.TabIndex = 35
        '
        'Qtd10TextBox
        '
        Me.Qtd10TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd10TextBox.Enabled = False
        Me.Qtd10TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd10TextBox.Location = New System.Drawing.Point(14, 286)
        Me.Qtd10TextBox.MaxLength = 4
        Me.Qtd10TextBox.Name = "Qtd10TextBox"
        Me.Qtd10TextBox.Size = New System.Drawing.Size(58, 22)
        Me.Qtd10TextBox.TabIndex = 36
        Me.Qtd10TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote10TextBox
        '
        Me.Lote10TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote10TextBox.Enabled = False
        Me.Lote10TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote10TextBox.Location = New System.Drawing.Point(93, 286)
        Me.Lote10TextBox.MaxLength = 10
        Me.Lote10TextBox.Name = "Lote10TextBox"
        Me.Lote10TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote10TextBox.TabIndex = 39
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(144, 381)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(60, 25)
        Me.F12Button.TabIndex = 41
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(19, 381)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(60, 25)
        Me.F9Button.TabIndex = 40
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'DigLabel
        '
        Me.DigLabel.AutoSize = True
        Me.DigLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DigLabel.Location = New System.Drawing.Point(13, 316)
        Me.DigLabel.Name = "DigLabel"
        Me.DigLabel.Size = New System.Drawing.Size(61, 16)
        Me.DigLabel.TabIndex = 209
        Me.DigLabel.Text = "Digitado"
        '
        'InfLabel
        '
        Me.InfLabel.AutoSize = True
        Me.InfLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfLabel.Location = New System.Drawing.Point(90, 316)
        Me.InfLabel.Name = "InfLabel"
        Me.InfLabel.Size = New System.Drawing.Size(73, 16)
        Me.InfLabel.TabIndex = 210
        Me.InfLabel.Text = "Informado"
        '
        'DigitadoLabel
        '
        Me.DigitadoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DigitadoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DigitadoLabel.Location = New System.Drawing.Point(12, 338)
        Me.DigitadoLabel.Name = "DigitadoLabel"
        Me.DigitadoLabel.Size = New System.Drawing.Size(60, 22)
        Me.DigitadoLabel.TabIndex = 211
        '
        'InformadoLabel
        '
        Me.InformadoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.InformadoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InformadoLabel.Location = New System.Drawing.Point(93, 338)
        Me.InformadoLabel.Name = "InformadoLabel"
        Me.InformadoLabel.Size = New System.Drawing.Size(60, 22)
        Me.InformadoLabel.TabIndex = 212
        '
        'AlttLabel
        '
        Me.AlttLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlttLabel.Location = New System.Drawing.Point(160, 341)
        Me.AlttLabel.Name = "AlttLabel"
        Me.AlttLabel.Size = New System.Drawing.Size(55, 19)
        Me.AlttLabel.TabIndex = 213
        Me.AlttLabel.Text = "Alt T"
        Me.AlttLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.AlttLabel.Visible = False
        '
        'FormPrLote
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(228, 417)
        Me.ControlBox = False
        Me.Controls.Add(Me.InformadoLabel)
        Me.Controls.Add(Me.DigitadoLabel)
        Me.Controls.Add(Me.InfLabel)
        Me.Controls.Add(Me.DigLabel)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.Lote10TextBox)
        Me.Controls.Add(Me.Qtd10TextBox)
        Me.Controls.Add(Me.Lote9TextBox)
        Me.Controls.Add(Me.Qtd9TextBox)
        Me.Controls.Add(Me.Lote8TextBox)
        Me.Controls.Add(Me.Qtd8TextBox)
        Me.Controls.Add(Me.Lote7TextBox)
        Me.Controls.Add(Me.Qtd7TextBox)
        Me.Controls.Add(Me.Lote6TextBox)
        Me.Controls.Add(Me.Qtd6TextBox)
        Me.Controls.Add(Me.Lote5TextBox)
        Me.Controls.Add(Me.Qtd5TextBox)
        Me.Controls.Add(Me.Lote4TextBox)
        Me.Controls.Add(Me.Qtd4TextBox)
        Me.Controls.Add(Me.Lote3TextBox)
        Me.Controls.Add(Me.Qtd3TextBox)
        Me.Controls.Add(Me.Lote2TextBox)
        Me.Controls.Add(Me.Qtd2TextBox)
        Me.Controls.Add(Me.LoteLabel)
        Me.Controls.Add(Me.QtdLabel)
        Me.Controls.Add(Me.Lote1TextBox)
        Me.Controls.Add(Me.Qtd1TextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.AlttLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormPrLote"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lote"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents QtdLabel As System.Windows.Forms.Label
    Friend WithEvents LoteLabel As System.Windows.Forms.Label
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents DigLabel As System.Windows.Forms.Label
    Friend WithEvents InfLabel As System.Windows.Forms.Label
    Friend WithEvents DigitadoLabel As System.Windows.Forms.Label
    Friend WithEvents InformadoLabel As System.Windows.Forms.Label
    Friend WithEvents AlttLabel As System.Windows.Forms.Label
    Public WithEvents Qtd1TextBox As System.Windows.Forms.TextBox
    Public WithEvents Lote1TextBox As System.Windows.Forms.TextBox
    Public WithEvents Qtd2TextBox As System.Windows.Forms.TextBox
    Public WithEvents Lote2TextBox As System.Windows.Forms.TextBox
    Public WithEvents Qtd3TextBox As System.Windows.Forms.TextBox
    Public WithEvents Lote3TextBox As System.Windows.Forms.TextBox
    Public WithEvents Qtd4TextBox As System.Windows.Forms.TextBox
    Public WithEvents Lote4TextBox As System.Windows.Forms.TextBox
    Public WithEvents Qtd5TextBox As System.Windows.Forms.TextBox
    Public WithEvents Lote5TextBox As System.Windows.Forms.TextBox
    Public WithEvents Qtd6TextBox As System.Windows.Forms.TextBox
    Public WithEvents Lote6TextBox As System.Windows.Forms.TextBox
    Public WithEvents Qtd7TextBox As System.Windows.Forms.TextBox
    Public WithEvents Lote7TextBox As System.Windows.Forms.TextBox
    Public WithEvents Qtd8TextBox As System.Windows.Forms.TextBox
    Public WithEvents Lote8TextBox As System.Windows.Forms.TextBox
    Public WithEvents Qtd9TextBox As System.Windows.Forms.TextBox
    Public WithEvents Lote9TextBox As System.Windows.Forms.TextBox
    Public WithEvents Qtd10TextBox As System.Windows.Forms.TextBox
    Public WithEvents Lote10TextBox As System.Windows.Forms.TextBox

End Class
