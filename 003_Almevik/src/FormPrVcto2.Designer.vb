<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPrVcto2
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

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPrVcto2))
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Qtd1TextBox = New System.Windows.Forms.TextBox()
        Me.Venc1MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Lote1TextBox = New System.Windows.Forms.TextBox()
        Me.QtdLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LoteLabel = New System.Windows.Forms.Label()
        Me.Qtd2TextBox = New System.Windows.Forms.TextBox()
        Me.Venc2MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Lote2TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd3TextBox = New System.Windows.Forms.TextBox()
        Me.Venc3MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Lote3TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd4TextBox = New System.Windows.Forms.TextBox()
        Me.Venc4MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Lote4TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd5TextBox = New System.Windows.Forms.TextBox()
        Me.Venc5MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Lote5TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd6TextBox = New System.Windows.Forms.TextBox()
        Me.Venc6MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Lote6TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd7TextBox = New System.Windows.Forms.TextBox()
        Me.Venc7MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Lote7TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd8TextBox = New System.Windows.Forms.TextBox()
        Me.Venc8MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Lote8TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd9TextBox = New System.Windows.Forms.TextBox()
        Me.Venc9MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Lote9TextBox = New System.Windows.Forms.TextBox()
        Me.Qtd10TextBox = New System.Windows.Forms.TextBox()
        Me.Venc10MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Lote10TextBox = New System.Windows.Forms.TextBox()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.DigLabel = New System.Windows.Forms.Label()
        Me.InfLabel = New System.Windows.Forms.Label()
        Me.DigitadoLabel = New System.Windows.Forms.Label()
        Me.InformadoLabel = New System.Windows.Forms.Label()
        Me.AlttLabel = New System.Windows.Forms.Label()
        Me.Fab10MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Fab9MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Fab8MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Fab7MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Fab6MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Fab5MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Fab4MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Fab3MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Fab2MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Fab1MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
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
        Me.Label1.Location = New System.Drawing.Point(354, 5)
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
        Me.Label2.Size = New System.Drawing.Size(352, 2)
        Me.Label2.TabIndex = 171
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(4, 409)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(352, 2)
        Me.Label3.TabIndex = 172
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(4, 369)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(352, 2)
        Me.Label4.TabIndex = 173
        '
        'Qtd1TextBox
        '
        Me.Qtd1TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd1TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd1TextBox.Location = New System.Drawing.Point(14, 34)
        Me.Qtd1TextBox.MaxLength = 4
        Me.Qtd1TextBox.Name = "Qtd1TextBox"
        Me.Qtd1TextBox.Size = New System.Drawing.Size(43, 22)
        Me.Qtd1TextBox.TabIndex = 0
        Me.Qtd1TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Venc1MaskedTextBox
        '
        Me.Venc1MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Venc1MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Venc1MaskedTextBox.Location = New System.Drawing.Point(268, 34)
        Me.Venc1MaskedTextBox.Mask = "00/00/0000"
        Me.Venc1MaskedTextBox.Name = "Venc1MaskedTextBox"
        Me.Venc1MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Venc1MaskedTextBox.TabIndex = 3
        Me.Venc1MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote1TextBox
        '
        Me.Lote1TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote1TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote1TextBox.Location = New System.Drawing.Point(66, 34)
        Me.Lote1TextBox.MaxLength = 20
        Me.Lote1TextBox.Name = "Lote1TextBox"
        Me.Lote1TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote1TextBox.TabIndex = 1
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
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(265, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 16)
        Me.Label6.TabIndex = 178
        Me.Label6.Text = "Vencimento"
        '
        'LoteLabel
        '
        Me.LoteLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LoteLabel.AutoSize = True
        Me.LoteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoteLabel.Location = New System.Drawing.Point(96, 13)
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
        Me.Qtd2TextBox.Size = New System.Drawing.Size(43, 22)
        Me.Qtd2TextBox.TabIndex = 4
        Me.Qtd2TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Venc2MaskedTextBox
        '
        Me.Venc2MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Venc2MaskedTextBox.Enabled = False
        Me.Venc2MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Venc2MaskedTextBox.Location = New System.Drawing.Point(268, 62)
        Me.Venc2MaskedTextBox.Mask = "00/00/0000"
        Me.Venc2MaskedTextBox.Name = "Venc2MaskedTextBox"
        Me.Venc2MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Venc2MaskedTextBox.TabIndex = 7
        Me.Venc2MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote2TextBox
        '
        Me.Lote2TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote2TextBox.Enabled = False
        Me.Lote2TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote2TextBox.Location = New System.Drawing.Point(66, 62)
        Me.Lote2TextBox.MaxLength = 20
        Me.Lote2TextBox.Name = "Lote2TextBox"
        Me.Lote2TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote2TextBox.TabIndex = 5
        '
        'Qtd3TextBox
        '
        Me.Qtd3TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd3TextBox.Enabled = False
        Me.Qtd3TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd3TextBox.Location = New System.Drawing.Point(14, 90)
        Me.Qtd3TextBox.MaxLength = 4
        Me.Qtd3TextBox.Name = "Qtd3TextBox"
        Me.Qtd3TextBox.Size = New System.Drawing.Size(43, 22)
        Me.Qtd3TextBox.TabIndex = 8
        Me.Qtd3TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Venc3MaskedTextBox
        '
        Me.Venc3MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Venc3MaskedTextBox.Enabled = False
        Me.Venc3MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Venc3MaskedTextBox.Location = New System.Drawing.Point(268, 90)
        Me.Venc3MaskedTextBox.Mask = "00/00/0000"
        Me.Venc3MaskedTextBox.Name = "Venc3MaskedTextBox"
        Me.Venc3MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Venc3MaskedTextBox.TabIndex = 11
        Me.Venc3MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote3TextBox
        '
        Me.Lote3TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote3TextBox.Enabled = False
        Me.Lote3TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote3TextBox.Location = New System.Drawing.Point(66, 90)
        Me.Lote3TextBox.MaxLength = 20
        Me.Lote3TextBox.Name = "Lote3TextBox"
        Me.Lote3TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote3TextBox.TabIndex = 9
        '
        'Qtd4TextBox
        '
        Me.Qtd4TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd4TextBox.Enabled = False
        Me.Qtd4TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd4TextBox.Location = New System.Drawing.Point(14, 118)
        Me.Qtd4TextBox.MaxLength = 4
        Me.Qtd4TextBox.Name = "Qtd4TextBox"
        Me.Qtd4TextBox.Size = New System.Drawing.Size(43, 22)
        Me.Qtd4TextBox.TabIndex = 12
        Me.Qtd4TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Venc4MaskedTextBox
        '
        Me.Venc4MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Venc4MaskedTextBox.Enabled = False
        Me.Venc4MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Venc4MaskedTextBox.Location = New System.Drawing.Point(268, 118)
        Me.Venc4MaskedTextBox.Mask = "00/00/0000"
        Me.Venc4MaskedTextBox.Name = "Venc4MaskedTextBox"
        Me.Venc4MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Venc4MaskedTextBox.TabIndex = 15
        Me.Venc4MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote4TextBox
        '
        Me.Lote4TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote4TextBox.Enabled = False
        Me.Lote4TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote4TextBox.Location = New System.Drawing.Point(66, 118)
        Me.Lote4TextBox.MaxLength = 20
        Me.Lote4TextBox.Name = "Lote4TextBox"
        Me.Lote4TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote4TextBox.TabIndex = 13
        '
        'Qtd5TextBox
        '
        Me.Qtd5TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd5TextBox.Enabled = False
        Me.Qtd5TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd5TextBox.Location = New System.Drawing.Point(14, 146)
        Me.Qtd5TextBox.MaxLength = 4
        Me.Qtd5TextBox.Name = "Qtd5TextBox"
        Me.Qtd5TextBox.Size = New System.Drawing.Size(43, 22)
        Me.Qtd5TextBox.TabIndex = 16
        Me.Qtd5TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Venc5MaskedTextBox
        '
        Me.Venc5MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Venc5MaskedTextBox.Enabled = False
        Me.Venc5MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Venc5MaskedTextBox.Location = New System.Drawing.Point(268, 146)
        Me.Venc5MaskedTextBox.Mask = "00/00/0000"
        Me.Venc5MaskedTextBox.Name = "Venc5MaskedTextBox"
        Me.Venc5MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Venc5MaskedTextBox.TabIndex = 19
        Me.Venc5MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote5TextBox
        '
        Me.Lote5TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote5TextBox.Enabled = False
        Me.Lote5TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote5TextBox.Location = New System.Drawing.Point(66, 146)
        Me.Lote5TextBox.MaxLength = 20
        Me.Lote5TextBox.Name = "Lote5TextBox"
        Me.Lote5TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote5TextBox.TabIndex = 17
        '
        'Qtd6TextBox
        '
        Me.Qtd6TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd6TextBox.Enabled = False
        Me.Qtd6TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd6TextBox.Location = New System.Drawing.Point(14, 174)
        Me.Qtd6TextBox.MaxLength = 4
        Me.Qtd6TextBox.Name = "Qtd6TextBox"
        Me.Qtd6TextBox.Size = New System.Drawing.Size(43, 22)
        Me.Qtd6TextBox.TabIndex = 20
        Me.Qtd6TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Venc6MaskedTextBox
        '
        Me.Venc6MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Venc6MaskedTextBox.Enabled = False
        Me.Venc6MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Venc6MaskedTextBox.Location = New System.Drawing.Point(268, 174)
        Me.Venc6MaskedTextBox.Mask = "00/00/0000"
        Me.Venc6MaskedTextBox.Name = "Venc6MaskedTextBox"
        Me.Venc6MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Venc6MaskedTextBox.TabIndex = 23
        Me.Venc6MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote6TextBox
        '
        Me.Lote6TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote6TextBox.Enabled = False
        Me.Lote6TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote6TextBox.Location = New System.Drawing.Point(66, 174)
        Me.Lote6TextBox.MaxLength = 20
        Me.Lote6TextBox.Name = "Lote6TextBox"
        Me.Lote6TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote6TextBox.TabIndex = 21
        '
        'Qtd7TextBox
        '
        Me.Qtd7TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd7TextBox.Enabled = False
        Me.Qtd7TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd7TextBox.Location = New System.Drawing.Point(14, 202)
        Me.Qtd7TextBox.MaxLength = 4
        Me.Qtd7TextBox.Name = "Qtd7TextBox"
        Me.Qtd7TextBox.Size = New System.Drawing.Size(43, 22)
        Me.Qtd7TextBox.TabIndex = 24
        Me.Qtd7TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Venc7MaskedTextBox
        '
        Me.Venc7MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Venc7MaskedTextBox.Enabled = False
        Me.Venc7MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Venc7MaskedTextBox.Location = New System.Drawing.Point(268, 202)
        Me.Venc7MaskedTextBox.Mask = "00/00/0000"
        Me.Venc7MaskedTextBox.Name = "Venc7MaskedTextBox"
        Me.Venc7MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Venc7MaskedTextBox.TabIndex = 27
        Me.Venc7MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote7TextBox
        '
        Me.Lote7TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote7TextBox.Enabled = False
        Me.Lote7TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote7TextBox.Location = New System.Drawing.Point(66, 202)
        Me.Lote7TextBox.MaxLength = 20
        Me.Lote7TextBox.Name = "Lote7TextBox"
        Me.Lote7TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote7TextBox.TabIndex = 25
        '
        'Qtd8TextBox
        '
        Me.Qtd8TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd8TextBox.Enabled = False
        Me.Qtd8TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd8TextBox.Location = New System.Drawing.Point(14, 230)
        Me.Qtd8TextBox.MaxLength = 4
        Me.Qtd8TextBox.Name = "Qtd8TextBox"
        Me.Qtd8TextBox.Size = New System.Drawing.Size(43, 22)
        Me.Qtd8TextBox.TabIndex = 28
        Me.Qtd8TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Venc8MaskedTextBox
        '
        Me.Venc8MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Venc8MaskedTextBox.Enabled = False
        Me.Venc8MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Venc8MaskedTextBox.Location = New System.Drawing.Point(268, 230)
        Me.Venc8MaskedTextBox.Mask = "00/00/0000"
        Me.Venc8MaskedTextBox.Name = "Venc8MaskedTextBox"
        Me.Venc8MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Venc8MaskedTextBox.TabIndex = 31
        Me.Venc8MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote8TextBox
        '
        Me.Lote8TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote8TextBox.Enabled = False
        Me.Lote8TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote8TextBox.Location = New System.Drawing.Point(66, 230)
        Me.Lote8TextBox.MaxLength = 20
        Me.Lote8TextBox.Name = "Lote8TextBox"
        Me.Lote8TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote8TextBox.TabIndex = 29
        '
        'Qtd9TextBox
        '
        Me.Qtd9TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd9TextBox.Enabled = False
        Me.Qtd9TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd9TextBox.Location = New System.Drawing.Point(14, 258)
        Me.Qtd9TextBox.MaxLength = 4
        Me.Qtd9TextBox.Name = "Qtd9TextBox"
        Me.Qtd9TextBox.Size = New System.Drawing.Size(43, 22)
        Me.Qtd9TextBox.TabIndex = 32
        Me.Qtd9TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Venc9MaskedTextBox
        '
        Me.Venc9MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Venc9MaskedTextBox.Enabled = False
        Me.Venc9MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Venc9MaskedTextBox.Location = New System.Drawing.Point(268, 258)
        Me.Venc9MaskedTextBox.Mask = "00/00/0000"
        Me.Venc9MaskedTextBox.Name = "Venc9MaskedTextBox"
        Me.Venc9MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Venc9MaskedTextBox.TabIndex = 35
        Me.Venc9MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote9TextBox
        '
        Me.Lote9TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote9TextBox.Enabled = False
        Me.Lote9TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote9TextBox.Location = New System.Drawing.Point(66, 258)
        Me.Lote9TextBox.MaxLength = 20
        Me.Lote9TextBox.Name = "Lote9TextBox"
        Me.Lote9TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote9TextBox.TabIndex = 33
        '
        'Qtd10TextBox
        '
        Me.Qtd10TextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Qtd10TextBox.Enabled = False
        Me.Qtd10TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Qtd10TextBox.Location = New System.Drawing.Point(14, 286)
        Me.Qtd10TextBox.MaxLength = 4
        Me.Qtd10TextBox.Name = "Qtd10TextBox"
        Me.Qtd10TextBox.Size = New System.Drawing.Size(43, 22)
        Me.Qtd10TextBox.TabIndex = 36
        Me.Qtd10TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Venc10MaskedTextBox
        '
        Me.Venc10MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Venc10MaskedTextBox.Enabled = False
        Me.Venc10MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Venc10MaskedTextBox.Location = New System.Drawing.Point(268, 286)
        Me.Venc10MaskedTextBox.Mask = "00/00/0000"
        Me.Venc10MaskedTextBox.Name = "Venc10MaskedTextBox"
        Me.Venc10MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Venc10MaskedTextBox.TabIndex = 39
        Me.Venc10MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lote10TextBox
        '
        Me.Lote10TextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lote10TextBox.Enabled = False
        Me.Lote10TextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lote10TextBox.Location = New System.Drawing.Point(66, 286)
        Me.Lote10TextBox.MaxLength = 20
        Me.Lote10TextBox.Name = "Lote10TextBox"
        Me.Lote10TextBox.Size = New System.Drawing.Size(111, 22)
        Me.Lote10TextBox.TabIndex = 37
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(182, 374)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(60, 28)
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
        Me.F9Button.Location = New System.Drawing.Point(113, 374)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(60, 28)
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
        Me.InfLabel.Location = New System.Drawing.Point(100, 316)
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
        Me.InformadoLabel.Location = New System.Drawing.Point(104, 338)
        Me.InformadoLabel.Name = "InformadoLabel"
        Me.InformadoLabel.Size = New System.Drawing.Size(60, 22)
        Me.InformadoLabel.TabIndex = 212
        '
        'AlttLabel
        '
        Me.AlttLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlttLabel.Location = New System.Drawing.Point(179, 341)
        Me.AlttLabel.Name = "AlttLabel"
        Me.AlttLabel.Size = New System.Drawing.Size(111, 19)
        Me.AlttLabel.TabIndex = 213
        Me.AlttLabel.Text = "Alt T"
        Me.AlttLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.AlttLabel.Visible = False
        '
        'Fab10MaskedTextBox
        '
        Me.Fab10MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Fab10MaskedTextBox.Enabled = False
        Me.Fab10MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fab10MaskedTextBox.Location = New System.Drawing.Point(183, 286)
        Me.Fab10MaskedTextBox.Mask = "00/00/0000"
        Me.Fab10MaskedTextBox.Name = "Fab10MaskedTextBox"
        Me.Fab10MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Fab10MaskedTextBox.TabIndex = 38
        Me.Fab10MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Fab9MaskedTextBox
        '
        Me.Fab9MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Fab9MaskedTextBox.Enabled = False
        Me.Fab9MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fab9MaskedTextBox.Location = New System.Drawing.Point(183, 258)
        Me.Fab9MaskedTextBox.Mask = "00/00/0000"
        Me.Fab9MaskedTextBox.Name = "Fab9MaskedTextBox"
        Me.Fab9MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Fab9MaskedTextBox.TabIndex = 34
        Me.Fab9MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Fab8MaskedTextBox
        '
        Me.Fab8MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Fab8MaskedTextBox.Enabled = False
        Me.Fab8MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fab8MaskedTextBox.Location = New System.Drawing.Point(183, 230)
        Me.Fab8MaskedTextBox.Mask = "00/00/0000"
        Me.Fab8MaskedTextBox.Name = "Fab8MaskedTextBox"
        Me.Fab8MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Fab8MaskedTextBox.TabIndex = 30
        Me.Fab8MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Fab7MaskedTextBox
        '
        Me.Fab7MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Fab7MaskedTextBox.Enabled = False
        Me.Fab7MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fab7MaskedTextBox.Location = New System.Drawing.Point(183, 202)
        Me.Fab7MaskedTextBox.Mask = "00/00/0000"
        Me.Fab7MaskedTextBox.Name = "Fab7MaskedTextBox"
        Me.Fab7MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Fab7MaskedTextBox.TabIndex = 26
        Me.Fab7MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Fab6MaskedTextBox
        '
        Me.Fab6MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Fab6MaskedTextBox.Enabled = False
        Me.Fab6MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fab6MaskedTextBox.Location = New System.Drawing.Point(183, 174)
        Me.Fab6MaskedTextBox.Mask = "00/00/0000"
        Me.Fab6MaskedTextBox.Name = "Fab6MaskedTextBox"
        Me.Fab6MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Fab6MaskedTextBox.TabIndex = 22
        Me.Fab6MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Fab5MaskedTextBox
        '
        Me.Fab5MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Fab5MaskedTextBox.Enabled = False
        Me.Fab5MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fab5MaskedTextBox.Location = New System.Drawing.Point(183, 146)
        Me.Fab5MaskedTextBox.Mask = "00/00/0000"
        Me.Fab5MaskedTextBox.Name = "Fab5MaskedTextBox"
        Me.Fab5MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Fab5MaskedTextBox.TabIndex = 18
        Me.Fab5MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Fab4MaskedTextBox
        '
        Me.Fab4MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Fab4MaskedTextBox.Enabled = False
        Me.Fab4MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fab4MaskedTextBox.Location = New System.Drawing.Point(183, 118)
        Me.Fab4MaskedTextBox.Mask = "00/00/0000"
        Me.Fab4MaskedTextBox.Name = "Fab4MaskedTextBox"
        Me.Fab4MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Fab4MaskedTextBox.TabIndex = 14
        Me.Fab4MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Fab3MaskedTextBox
        '
        Me.Fab3MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Fab3MaskedTextBox.Enabled = False
        Me.Fab3MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fab3MaskedTextBox.Location = New System.Drawing.Point(183, 90)
        Me.Fab3MaskedTextBox.Mask = "00/00/0000"
        Me.Fab3MaskedTextBox.Name = "Fab3MaskedTextBox"
        Me.Fab3MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Fab3MaskedTextBox.TabIndex = 10
        Me.Fab3MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Fab2MaskedTextBox
        '
        Me.Fab2MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Fab2MaskedTextBox.Enabled = False
        Me.Fab2MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fab2MaskedTextBox.Location = New System.Drawing.Point(183, 62)
        Me.Fab2MaskedTextBox.Mask = "00/00/0000"
        Me.Fab2MaskedTextBox.Name = "Fab2MaskedTextBox"
        Me.Fab2MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Fab2MaskedTextBox.TabIndex = 6
        Me.Fab2MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(183, 13)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 16)
        Me.Label7.TabIndex = 224
        Me.Label7.Text = "Fabricação"
        '
        'Fab1MaskedTextBox
        '
        Me.Fab1MaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Fab1MaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fab1MaskedTextBox.Location = New System.Drawing.Point(183, 34)
        Me.Fab1MaskedTextBox.Mask = "00/00/0000"
        Me.Fab1MaskedTextBox.Name = "Fab1MaskedTextBox"
        Me.Fab1MaskedTextBox.Size = New System.Drawing.Size(76, 22)
        Me.Fab1MaskedTextBox.TabIndex = 2
        Me.Fab1MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'FormPrVcto2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(361, 417)
        Me.ControlBox = False
        Me.Controls.Add(Me.Fab10MaskedTextBox)
        Me.Controls.Add(Me.Fab9MaskedTextBox)
        Me.Controls.Add(Me.Fab8MaskedTextBox)
        Me.Controls.Add(Me.Fab7MaskedTextBox)
        Me.Controls.Add(Me.Fab6MaskedTextBox)
        Me.Controls.Add(Me.Fab5MaskedTextBox)
        Me.Controls.Add(Me.Fab4MaskedTextBox)
        Me.Controls.Add(Me.Fab3MaskedTextBox)
        Me.Controls.Add(Me.Fab2MaskedTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Fab1MaskedTextBox)
        Me.Controls.Add(Me.AlttLabel)
        Me.Controls.Add(Me.InformadoLabel)
        Me.Controls.Add(Me.DigitadoLabel)
        Me.Controls.Add(Me.InfLabel)
        Me.Controls.Add(Me.DigLabel)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.Lote10TextBox)
        Me.Controls.Add(Me.Venc10MaskedTextBox)
        Me.Controls.Add(Me.Qtd10TextBox)
        Me.Controls.Add(Me.Lote9TextBox)
        Me.Controls.Add(Me.Venc9MaskedTextBox)
        Me.Controls.Add(Me.Qtd9TextBox)
        Me.Controls.Add(Me.Lote8TextBox)
        Me.Controls.Add(Me.Venc8MaskedTextBox)
        Me.Controls.Add(Me.Qtd8TextBox)
        Me.Controls.Add(Me.Lote7TextBox)
        Me.Controls.Add(Me.Venc7MaskedTextBox)
        Me.Controls.Add(Me.Qtd7TextBox)
        Me.Controls.Add(Me.Lote6TextBox)
        Me.Controls.Add(Me.Venc6MaskedTextBox)
        Me.Controls.Add(Me.Qtd6TextBox)
        Me.Controls.Add(Me.Lote5TextBox)
        Me.Controls.Add(Me.Venc5MaskedTextBox)
        Me.Controls.Add(Me.Qtd5TextBox)
        Me.Controls.Add(Me.Lote4TextBox)
        Me.Controls.Add(Me.Venc4MaskedTextBox)
        Me.Controls.Add(Me.Qtd4TextBox)
        Me.Controls.Add(Me.Lote3TextBox)
        Me.Controls.Add(Me.Venc3MaskedTextBox)
        Me.Controls.Add(Me.Qtd3TextBox)
        Me.Controls.Add(Me.Lote2TextBox)
        Me.Controls.Add(Me.Venc2MaskedTextBox)
        Me.Controls.Add(Me.Qtd2TextBox)
        Me.Controls.Add(Me.LoteLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.QtdLabel)
        Me.Controls.Add(Me.Lote1TextBox)
        Me.Controls.Add(Me.Venc1MaskedTextBox)
        Me.Controls.Add(Me.Qtd1TextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormPrVcto2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "                         "
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label5 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents QtdLabel As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents LoteLabel As Label
    Friend WithEvents F12Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents DigLabel As Label
    Friend WithEvents InfLabel As Label
    Friend WithEvents DigitadoLabel As Label
    Friend WithEvents InformadoLabel As Label
    Friend WithEvents AlttLabel As Label
    Friend WithEvents Label7 As Label
    Public WithEvents Qtd1TextBox As TextBox
    Public WithEvents Venc1MaskedTextBox As MaskedTextBox
    Public WithEvents Lote1TextBox As TextBox
    Public WithEvents Qtd2TextBox As TextBox
    Public WithEvents Venc2MaskedTextBox As MaskedTextBox
    Public WithEvents Lote2TextBox As TextBox
    Public WithEvents Qtd3TextBox As TextBox
    Public WithEvents Venc3MaskedTextBox As MaskedTextBox
    Public WithEvents Lote3TextBox As TextBox
    Public WithEvents Qtd4TextBox As TextBox
    Public WithEvents Venc4MaskedTextBox As MaskedTextBox
    Public WithEvents Lote4TextBox As TextBox
    Public WithEvents Qtd5TextBox As TextBox
    Public WithEvents Venc5MaskedTextBox As MaskedTextBox
    Public WithEvents Lote5TextBox As TextBox
    Public WithEvents Qtd6TextBox As TextBox
    Public WithEvents Venc6MaskedTextBox As MaskedTextBox
    Public WithEvents Lote6TextBox As TextBox
    Public WithEvents Qtd7TextBox As TextBox
    Public WithEvents Venc7MaskedTextBox As MaskedTextBox
    Public WithEvents Lote7TextBox As TextBox
    Public WithEvents Qtd8TextBox As TextBox
    Public WithEvents Venc8MaskedTextBox As MaskedTextBox
    Public WithEvents Lote8TextBox As TextBox
    Public WithEvents Qtd9TextBox As TextBox
    Public WithEvents Venc9MaskedTextBox As MaskedTextBox
    Public WithEvents Lote9TextBox As TextBox
    Public WithEvents Qtd10TextBox As TextBox
    Public WithEvents Venc10MaskedTextBox As MaskedTextBox
    Public WithEvents Lote10TextBox As TextBox
    Public WithEvents Fab10MaskedTextBox As MaskedTextBox
    Public WithEvents Fab9MaskedTextBox As MaskedTextBox
    Public WithEvents Fab8MaskedTextBox As MaskedTextBox
    Public WithEvents Fab7MaskedTextBox As MaskedTextBox
    Public WithEvents Fab6MaskedTextBox As MaskedTextBox
    Public WithEvents Fab5MaskedTextBox As MaskedTextBox
    Public WithEvents Fab4MaskedTextBox As MaskedTextBox
    Public WithEvents Fab3MaskedTextBox As MaskedTextBox
    Public WithEvents Fab2MaskedTextBox As MaskedTextBox
    Public WithEvents Fab1MaskedTextBox As MaskedTextBox
End Class
