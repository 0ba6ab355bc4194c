<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCur001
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCur001))
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.QuantidadeRadioButton = New System.Windows.Forms.RadioButton()
        Me.ValorRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.jVlrTextBox = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.iVlrTextBox = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.hVlrTextBox = New System.Windows.Forms.TextBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.gVlrTextBox = New System.Windows.Forms.TextBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.fVlrTextBox = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.eVlrTextBox = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.dVlrTextBox = New System.Windows.Forms.TextBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.cVlrTextBox = New System.Windows.Forms.TextBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.bVlrTextBox = New System.Windows.Forms.TextBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.aVlrTextBox = New System.Windows.Forms.TextBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.PerVlrLabel = New System.Windows.Forms.Label()
        Me.PerQTdLabel = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.jQtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.iQtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.hQtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.gQtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.fQtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.eQtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.dQtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.cQtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.bQtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.aQtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label16
        '
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Location = New System.Drawing.Point(12, 23)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(2, 526)
        Me.Label16.TabIndex = 54
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Location = New System.Drawing.Point(12, 21)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(760, 2)
        Me.Label14.TabIndex = 56
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(770, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 526)
        Me.Label1.TabIndex = 58
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(392, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 486)
        Me.Label3.TabIndex = 59
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(760, 2)
        Me.Label4.TabIndex = 60
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(392, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(377, 2)
        Me.Label5.TabIndex = 61
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(392, 133)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(377, 2)
        Me.Label7.TabIndex = 63
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(392, 170)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(377, 2)
        Me.Label2.TabIndex = 64
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(392, 207)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(377, 2)
        Me.Label6.TabIndex = 65
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(392, 244)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(377, 2)
        Me.Label8.TabIndex = 66
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(392, 281)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(377, 2)
        Me.Label9.TabIndex = 67
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(392, 318)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(377, 2)
        Me.Label10.TabIndex = 68
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(392, 355)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(377, 2)
        Me.Label11.TabIndex = 69
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(392, 392)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(377, 2)
        Me.Label12.TabIndex = 70
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(393, 429)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(377, 2)
        Me.Label13.TabIndex = 71
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(392, 466)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(377, 2)
        Me.Label15.TabIndex = 72
        '
        'Label17
        '
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(392, 508)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(379, 2)
        Me.Label17.TabIndex = 73
        '
        'Label18
        '
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label18.Location = New System.Drawing.Point(12, 546)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(760, 2)
        Me.Label18.TabIndex = 74
        '
        'Label20
        '
        Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label20.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(579, 61)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(2, 405)
        Me.Label20.TabIndex = 76
        '
        'QuantidadeRadioButton
        '
        Me.QuantidadeRadioButton.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QuantidadeRadioButton.Location = New System.Drawing.Point(42, 3)
        Me.QuantidadeRadioButton.Name = "QuantidadeRadioButton"
        Me.QuantidadeRadioButton.Size = New System.Drawing.Size(145, 29)
        Me.QuantidadeRadioButton.TabIndex = 1
        Me.QuantidadeRadioButton.Text = "Quantidade"
        Me.QuantidadeRadioButton.UseVisualStyleBackColor = True
        '
        'ValorRadioButton
        '
        Me.ValorRadioButton.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorRadioButton.Location = New System.Drawing.Point(450, 3)
        Me.ValorRadioButton.Name = "ValorRadioButton"
        Me.ValorRadioButton.Size = New System.Drawing.Size(84, 29)
        Me.ValorRadioButton.TabIndex = 2
        Me.ValorRadioButton.Text = "Valor"
        Me.ValorRadioButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.QuantidadeRadioButton)
        Me.Panel2.Controls.Add(Me.ValorRadioButton)
        Me.Panel2.Location = New System.Drawing.Point(88, 25)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(633, 35)
        Me.Panel2.TabIndex = 88
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(461, 69)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(64, 19)
        Me.Label21.TabIndex = 90
        Me.Label21.Text = "Curvas"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(589, 69)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(91, 19)
        Me.Label23.TabIndex = 92
        Me.Label23.Text = "Percentual"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Blue
        Me.Label26.Location = New System.Drawing.Point(692, 69)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(58, 19)
        Me.Label26.TabIndex = 96
        Me.Label26.Text = "0 - 100"
        '
        'Label27
        '
        Me.Label27.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label27.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(680, 65)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(73, 29)
        Me.Label27.TabIndex = 95
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(478, 440)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(18, 19)
        Me.Label32.TabIndex = 117
        Me.Label32.Text = "J"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label40.Location = New System.Drawing.Point(481, 404)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(13, 19)
        Me.Label40.TabIndex = 116
        Me.Label40.Text = "I"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label41.Location = New System.Drawing.Point(478, 367)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(21, 19)
        Me.Label41.TabIndex = 115
        Me.Label41.Text = "H"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label42.Location = New System.Drawing.Point(478, 330)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(21, 19)
        Me.Label42.TabIndex = 114
        Me.Label42.Text = "G"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(478, 255)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(20, 19)
        Me.Label43.TabIndex = 113
        Me.Label43.Text = "E"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label44.Location = New System.Drawing.Point(478, 294)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(19, 19)
        Me.Label44.TabIndex = 112
        Me.Label44.Text = "F"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label45.Location = New System.Drawing.Point(478, 219)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(21, 19)
        Me.Label45.TabIndex = 111
        Me.Label45.Text = "D"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label46.Location = New System.Drawing.Point(478, 182)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(21, 19)
        Me.Label46.TabIndex = 110
        Me.Label46.Text = "C"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label47.Location = New System.Drawing.Point(478, 144)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(21, 19)
        Me.Label47.TabIndex = 109
        Me.Label47.Text = "B"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label48.Location = New System.Drawing.Point(479, 107)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(20, 19)
        Me.Label48.TabIndex = 108
        Me.Label48.Text = "A"
        '
        'jVlrTextBox
        '
        Me.jVlrTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.jVlrTextBox.Enabled = False
        Me.jVlrTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.jVlrTextBox.Location = New System.Drawing.Point(634, 437)
        Me.jVlrTextBox.MaxLength = 6
        Me.jVlrTextBox.Name = "jVlrTextBox"
        Me.jVlrTextBox.Size = New System.Drawing.Size(64, 26)
        Me.jVlrTextBox.TabIndex = 12
        Me.jVlrTextBox.Text = "0,00"
        Me.jVlrTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.Location = New System.Drawing.Point(704, 444)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(25, 19)
        Me.Label59.TabIndex = 157
        Me.Label59.Text = "%"
        '
        'iVlrTextBox
        '
        Me.iVlrTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.iVlrTextBox.Enabled = False
        Me.iVlrTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.iVlrTextBox.Location = New System.Drawing.Point(634, 400)
        Me.iVlrTextBox.MaxLength = 6
        Me.iVlrTextBox.Name = "iVlrTextBox"
        Me.iVlrTextBox.Size = New System.Drawing.Size(64, 26)
        Me.iVlrTextBox.TabIndex = 11
        Me.iVlrTextBox.Text = "0,00"
        Me.iVlrTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label60.Location = New System.Drawing.Point(704, 407)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(25, 19)
        Me.Label60.TabIndex = 155
        Me.Label60.Text = "%"
        '
        'hVlrTextBox
        '
        Me.hVlrTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.hVlrTextBox.Enabled = False
        Me.hVlrTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hVlrTextBox.Location = New System.Drawing.Point(634, 363)
        Me.hVlrTextBox.MaxLength = 6
        Me.hVlrTextBox.Name = "hVlrTextBox"
        Me.hVlrTextBox.Size = New System.Drawing.Size(64, 26)
        Me.hVlrTextBox.TabIndex = 10
        Me.hVlrTextBox.Text = "0,00"
        Me.hVlrTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label61.Location = New System.Drawing.Point(704, 370)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(25, 19)
        Me.Label61.TabIndex = 153
        Me.Label61.Text = "%"
        '
        'gVlrTextBox
        '
        Me.gVlrTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.gVlrTextBox.Enabled = False
        Me.gVlrTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gVlrTextBox.Location = New System.Drawing.Point(634, 326)
        Me.gVlrTextBox.MaxLength = 6
        Me.gVlrTextBox.Name = "gVlrTextBox"
        Me.gVlrTextBox.Size = New System.Drawing.Size(64, 26)
        Me.gVlrTextBox.TabIndex = 9
        Me.gVlrTextBox.Text = "0,00"
        Me.gVlrTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(704, 333)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(25, 19)
        Me.Label62.TabIndex = 151
        Me.Label62.Text = "%"
        '
        'fVlrTextBox
        '
        Me.fVlrTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.fVlrTextBox.Enabled = False
        Me.fVlrTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fVlrTextBox.Location = New System.Drawing.Point(634, 289)
        Me.fVlrTextBox.MaxLength = 6
        Me.fVlrTextBox.Name = "fVlrTextBox"
        Me.fVlrTextBox.Size = New System.Drawing.Size(64, 26)
        Me.fVlrTextBox.TabIndex = 8
        Me.fVlrTextBox.Text = "0,00"
        Me.fVlrTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.Location = New System.Drawing.Point(704, 296)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(25, 19)
        Me.Label63.TabIndex = 149
        Me.Label63.Text = "%"
        '
        'eVlrTextBox
        '
        Me.eVlrTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.eVlrTextBox.Enabled = False
        Me.eVlrTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eVlrTextBox.Location = New System.Drawing.Point(634, 252)
        Me.eVlrTextBox.MaxLength = 6
        Me.eVlrTextBox.Name = "eVlrTextBox"
        Me.eVlrTextBox.Size = New System.Drawing.Size(64, 26)
        Me.eVlrTextBox.TabIndex = 7
        Me.eVlrTextBox.Text = "0,00"
        Me.eVlrTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.Location = New System.Drawing.Point(704, 259)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(25, 19)
        Me.Label64.TabIndex = 147
        Me.Label64.Text = "%"
        '
        'dVlrTextBox
        '
        Me.dVlrTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.dVlrTextBox.Enabled = False
        Me.dVlrTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dVlrTextBox.Location = New System.Drawing.Point(634, 215)
        Me.dVlrTextBox.MaxLength = 6
        Me.dVlrTextBox.Name = "dVlrTextBox"
        Me.dVlrTextBox.Size = New System.Drawing.Size(64, 26)
        Me.dVlrTextBox.TabIndex = 6
        Me.dVlrTextBox.Text = "0,00"
        Me.dVlrTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label65.Location = New System.Drawing.Point(704, 222)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(25, 19)
        Me.Label65.TabIndex = 145
        Me.Label65.Text = "%"
        '
        'cVlrTextBox
        '
        Me.cVlrTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.cVlrTextBox.Enabled = False
        Me.cVlrTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cVlrTextBox.Location = New System.Drawing.Point(634, 178)
        Me.cVlrTextBox.MaxLength = 6
        Me.cVlrTextBox.Name = "cVlrTextBox"
        Me.cVlrTextBox.Size = New System.Drawing.Size(64, 26)
        Me.cVlrTextBox.TabIndex = 5
        Me.cVlrTextBox.Text = "0,00"
        Me.cVlrTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label66.Location = New System.Drawing.Point(704, 185)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(25, 19)
        Me.Label66.TabIndex = 143
        Me.Label66.Text = "%"
        '
        'bVlrTextBox
        '
        Me.bVlrTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.bVlrTextBox.Enabled = False
        Me.bVlrTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bVlrTextBox.Location = New System.Drawing.Point(634, 141)
        Me.bVlrTextBox.MaxLength = 6
        Me.bVlrTextBox.Name = "bVlrTextBox"
        Me.bVlrTextBox.Size = New System.Drawing.Size(64, 26)
        Me.bVlrTextBox.TabIndex = 4
        Me.bVlrTextBox.Text = "0,00"
        Me.bVlrTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label67.Location = New System.Drawing.Point(704, 148)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(25, 19)
        Me.Label67.TabIndex = 141
        Me.Label67.Text = "%"
        '
        'aVlrTextBox
        '
        Me.aVlrTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.aVlrTextBox.Enabled = False
        Me.aVlrTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.aVlrTextBox.Location = New System.Drawing.Point(634, 104)
        Me.aVlrTextBox.MaxLength = 6
        Me.aVlrTextBox.Name = "aVlrTextBox"
        Me.aVlrTextBox.Size = New System.Drawing.Size(64, 26)
        Me.aVlrTextBox.TabIndex = 3
        Me.aVlrTextBox.Text = "0,00"
        Me.aVlrTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label68.Location = New System.Drawing.Point(704, 111)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(25, 19)
        Me.Label68.TabIndex = 139
        Me.Label68.Text = "%"
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label73.Location = New System.Drawing.Point(725, 482)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(25, 19)
        Me.Label73.TabIndex = 164
        Me.Label73.Text = "%"
        '
        'Label74
        '
        Me.Label74.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label74.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label74.Location = New System.Drawing.Point(634, 476)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(85, 29)
        Me.Label74.TabIndex = 163
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label75.Location = New System.Drawing.Point(555, 482)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(46, 19)
        Me.Label75.TabIndex = 162
        Me.Label75.Text = "Total"
        '
        'PerVlrLabel
        '
        Me.PerVlrLabel.AutoSize = True
        Me.PerVlrLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PerVlrLabel.ForeColor = System.Drawing.Color.Black
        Me.PerVlrLabel.Location = New System.Drawing.Point(658, 482)
        Me.PerVlrLabel.Name = "PerVlrLabel"
        Me.PerVlrLabel.Size = New System.Drawing.Size(40, 19)
        Me.PerVlrLabel.TabIndex = 165
        Me.PerVlrLabel.Text = "0,00"
        Me.PerVlrLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PerQTdLabel
        '
        Me.PerQTdLabel.AutoSize = True
        Me.PerQTdLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PerQTdLabel.ForeColor = System.Drawing.Color.Black
        Me.PerQTdLabel.Location = New System.Drawing.Point(281, 481)
        Me.PerQTdLabel.Name = "PerQTdLabel"
        Me.PerQTdLabel.Size = New System.Drawing.Size(40, 19)
        Me.PerQTdLabel.TabIndex = 217
        Me.PerQTdLabel.Text = "0,00"
        Me.PerQTdLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(348, 481)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(25, 19)
        Me.Label22.TabIndex = 216
        Me.Label22.Text = "%"
        '
        'Label24
        '
        Me.Label24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label24.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(257, 476)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(85, 29)
        Me.Label24.TabIndex = 215
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(178, 482)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(46, 19)
        Me.Label25.TabIndex = 214
        Me.Label25.Text = "Total"
        '
        'jQtdTextBox
        '
        Me.jQtdTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.jQtdTextBox.Enabled = False
        Me.jQtdTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.jQtdTextBox.Location = New System.Drawing.Point(257, 437)
        Me.jQtdTextBox.MaxLength = 6
        Me.jQtdTextBox.Name = "jQtdTextBox"
        Me.jQtdTextBox.Size = New System.Drawing.Size(64, 26)
        Me.jQtdTextBox.TabIndex = 12
        Me.jQtdTextBox.Text = "0,00"
        Me.jQtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(327, 444)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(25, 19)
        Me.Label28.TabIndex = 213
        Me.Label28.Text = "%"
        '
        'iQtdTextBox
        '
        Me.iQtdTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.iQtdTextBox.Enabled = False
        Me.iQtdTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.iQtdTextBox.Location = New System.Drawing.Point(257, 400)
        Me.iQtdTextBox.MaxLength = 6
        Me.iQtdTextBox.Name = "iQtdTextBox"
        Me.iQtdTextBox.Size = New System.Drawing.Size(64, 26)
        Me.iQtdTextBox.TabIndex = 11
        Me.iQtdTextBox.Text = "0,00"
        Me.iQtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(327, 407)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(25, 19)
        Me.Label29.TabIndex = 211
        Me.Label29.Text = "%"
        '
        'hQtdTextBox
        '
        Me.hQtdTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.hQtdTextBox.Enabled = False
        Me.hQtdTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hQtdTextBox.Location = New System.Drawing.Point(257, 363)
        Me.hQtdTextBox.MaxLength = 6
        Me.hQtdTextBox.Name = "hQtdTextBox"
        Me.hQtdTextBox.Size = New System.Drawing.Size(64, 26)
        Me.hQtdTextBox.TabIndex = 10
        Me.hQtdTextBox.Text = "0,00"
        Me.hQtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(327, 370)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(25, 19)
        Me.Label30.TabIndex = 209
        Me.Label30.Text = "%"
        '
        'gQtdTextBox
        '
        Me.gQtdTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.gQtdTextBox.Enabled = False
        Me.gQtdTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gQtdTextBox.Location = New System.Drawing.Point(257, 326)
        Me.gQtdTextBox.MaxLength = 6
        Me.gQtdTextBox.Name = "gQtdTextBox"
        Me.gQtdTextBox.Size = New System.Drawing.Size(64, 26)
        Me.gQtdTextBox.TabIndex = 9
        Me.gQtdTextBox.Text = "0,00"
        Me.gQtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(327, 333)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(25, 19)
        Me.Label31.TabIndex = 207
        Me.Label31.Text = "%"
        '
        'fQtdTextBox
        '
        Me.fQtdTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.fQtdTextBox.Enabled = False
        Me.fQtdTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fQtdTextBox.Location = New System.Drawing.Point(257, 289)
        Me.fQtdTextBox.MaxLength = 6
        Me.fQtdTextBox.Name = "fQtdTextBox"
        Me.fQtdTextBox.Size = New System.Drawing.Size(64, 26)
        Me.fQtdTextBox.TabIndex = 8
        Me.fQtdTextBox.Text = "0,00"
        Me.fQtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(327, 296)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(25, 19)
        Me.Label33.TabIndex = 205
        Me.Label33.Text = "%"
        '
        'eQtdTextBox
        '
        Me.eQtdTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.eQtdTextBox.Enabled = False
        Me.eQtdTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eQtdTextBox.Location = New System.Drawing.Point(257, 252)
        Me.eQtdTextBox.MaxLength = 6
        Me.eQtdTextBox.Name = "eQtdTextBox"
        Me.eQtdTextBox.Size = New System.Drawing.Size(64, 26)
        Me.eQtdTextBox.TabIndex = 7
        Me.eQtdTextBox.Text = "0,00"
        Me.eQtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(327, 259)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(25, 19)
        Me.Label34.TabIndex = 203
        Me.Label34.Text = "%"
        '
        'dQtdTextBox
        '
        Me.dQtdTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.dQtdTextBox.Enabled = False
        Me.dQtdTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dQtdTextBox.Location = New System.Drawing.Point(257, 215)
        Me.dQtdTextBox.MaxLength = 6
        Me.dQtdTextBox.Name = "dQtdTextBox"
        Me.dQtdTextBox.Size = New System.Drawing.Size(64, 26)
        Me.dQtdTextBox.TabIndex = 6
        Me.dQtdTextBox.Text = "0,00"
        Me.dQtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(327, 222)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(25, 19)
        Me.Label35.TabIndex = 201
        Me.Label35.Text = "%"
        '
        'cQtdTextBox
        '
        Me.cQtdTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.cQtdTextBox.Enabled = False
        Me.cQtdTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cQtdTextBox.Location = New System.Drawing.Point(257, 178)
        Me.cQtdTextBox.MaxLength = 6
        Me.cQtdTextBox.Name = "cQtdTextBox"
        Me.cQtdTextBox.Size = New System.Drawing.Size(64, 26)
        Me.cQtdTextBox.TabIndex = 5
        Me.cQtdTextBox.Text = "0,00"
        Me.cQtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(327, 185)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(25, 19)
        Me.Label36.TabIndex = 199
        Me.Label36.Text = "%"
        '
        'bQtdTextBox
        '
        Me.bQtdTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.bQtdTextBox.Enabled = False
        Me.bQtdTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bQtdTextBox.Location = New System.Drawing.Point(257, 141)
        Me.bQtdTextBox.MaxLength = 6
        Me.bQtdTextBox.Name = "bQtdTextBox"
        Me.bQtdTextBox.Size = New System.Drawing.Size(64, 26)
        Me.bQtdTextBox.TabIndex = 4
        Me.bQtdTextBox.Text = "0,00"
        Me.bQtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(327, 148)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(25, 19)
        Me.Label37.TabIndex = 197
        Me.Label37.Text = "%"
        '
        'aQtdTextBox
        '
        Me.aQtdTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.aQtdTextBox.Enabled = False
        Me.aQtdTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.aQtdTextBox.Location = New System.Drawing.Point(257, 104)
        Me.aQtdTextBox.MaxLength = 6
        Me.aQtdTextBox.Name = "aQtdTextBox"
        Me.aQtdTextBox.Size = New System.Drawing.Size(64, 26)
        Me.aQtdTextBox.TabIndex = 3
        Me.aQtdTextBox.Text = "0,00"
        Me.aQtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(327, 111)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(25, 19)
        Me.Label38.TabIndex = 195
        Me.Label38.Text = "%"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(101, 440)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(18, 19)
        Me.Label39.TabIndex = 193
        Me.Label39.Text = "J"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label49.Location = New System.Drawing.Point(104, 404)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(13, 19)
        Me.Label49.TabIndex = 192
        Me.Label49.Text = "I"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label50.Location = New System.Drawing.Point(101, 367)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(21, 19)
        Me.Label50.TabIndex = 191
        Me.Label50.Text = "H"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label51.Location = New System.Drawing.Point(101, 330)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(21, 19)
        Me.Label51.TabIndex = 190
        Me.Label51.Text = "G"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label52.Location = New System.Drawing.Point(101, 255)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(20, 19)
        Me.Label52.TabIndex = 189
        Me.Label52.Text = "E"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label53.Location = New System.Drawing.Point(101, 294)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(19, 19)
        Me.Label53.TabIndex = 188
        Me.Label53.Text = "F"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label54.Location = New System.Drawing.Point(101, 219)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(21, 19)
        Me.Label54.TabIndex = 187
        Me.Label54.Text = "D"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label55.Location = New System.Drawing.Point(101, 182)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(21, 19)
        Me.Label55.TabIndex = 186
        Me.Label55.Text = "C"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label56.Location = New System.Drawing.Point(101, 144)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(21, 19)
        Me.Label56.TabIndex = 185
        Me.Label56.Text = "B"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label57.Location = New System.Drawing.Point(102, 107)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(20, 19)
        Me.Label57.TabIndex = 184
        Me.Label57.Text = "A"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label58.ForeColor = System.Drawing.Color.Blue
        Me.Label58.Location = New System.Drawing.Point(315, 69)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(58, 19)
        Me.Label58.TabIndex = 183
        Me.Label58.Text = "0 - 100"
        '
        'Label69
        '
        Me.Label69.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label69.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label69.Location = New System.Drawing.Point(303, 65)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(73, 29)
        Me.Label69.TabIndex = 182
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label70.Location = New System.Drawing.Point(212, 69)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(91, 19)
        Me.Label70.TabIndex = 181
        Me.Label70.Text = "Percentual"
        '
        'Label71
        '
        Me.Label71.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label71.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label71.Location = New System.Drawing.Point(202, 61)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(2, 405)
        Me.Label71.TabIndex = 180
        '
        'Label77
        '
        Me.Label77.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label77.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label77.Location = New System.Drawing.Point(15, 508)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(379, 2)
        Me.Label77.TabIndex = 178
        '
        'Label78
        '
        Me.Label78.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label78.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label78.Location = New System.Drawing.Point(15, 466)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(377, 2)
        Me.Label78.TabIndex = 177
        '
        'Label79
        '
        Me.Label79.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label79.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label79.Location = New System.Drawing.Point(16, 429)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(377, 2)
        Me.Label79.TabIndex = 176
        '
        'Label80
        '
        Me.Label80.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label80.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label80.Location = New System.Drawing.Point(15, 392)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(377, 2)
        Me.Label80.TabIndex = 175
        '
        'Label81
        '
        Me.Label81.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label81.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label81.Location = New System.Drawing.Point(15, 355)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(377, 2)
        Me.Label81.TabIndex = 174
        '
        'Label82
        '
        Me.Label82.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label82.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label82.Location = New System.Drawing.Point(15, 318)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(377, 2)
        Me.Label82.TabIndex = 173
        '
        'Label83
        '
        Me.Label83.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label83.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label83.Location = New System.Drawing.Point(15, 281)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(377, 2)
        Me.Label83.TabIndex = 172
        '
        'Label84
        '
        Me.Label84.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label84.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label84.Location = New System.Drawing.Point(15, 244)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(377, 2)
        Me.Label84.TabIndex = 171
        '
        'Label85
        '
        Me.Label85.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label85.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label85.Location = New System.Drawing.Point(15, 207)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(377, 2)
        Me.Label85.TabIndex = 170
        '
        'Label86
        '
        Me.Label86.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label86.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label86.Location = New System.Drawing.Point(15, 170)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(377, 2)
        Me.Label86.TabIndex = 169
        '
        'Label87
        '
        Me.Label87.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label87.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label87.Location = New System.Drawing.Point(15, 133)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(377, 2)
        Me.Label87.TabIndex = 168
        '
        'Label88
        '
        Me.Label88.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label88.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label88.Location = New System.Drawing.Point(15, 96)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(377, 2)
        Me.Label88.TabIndex = 167
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label72.Location = New System.Drawing.Point(82, 69)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(64, 19)
        Me.Label72.TabIndex = 218
        Me.Label72.Text = "Curvas"
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(305, 513)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(84, 31)
        Me.F9Button.TabIndex = 219
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Enabled = False
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(396, 513)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(84, 31)
        Me.F12Button.TabIndex = 220
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'FormCur001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 564)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label72)
        Me.Controls.Add(Me.PerQTdLabel)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.jQtdTextBox)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.iQtdTextBox)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.hQtdTextBox)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.gQtdTextBox)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.fQtdTextBox)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.eQtdTextBox)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.dQtdTextBox)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.cQtdTextBox)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.bQtdTextBox)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.aQtdTextBox)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Label49)
        Me.Controls.Add(Me.Label50)
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.Label52)
        Me.Controls.Add(Me.Label53)
        Me.Controls.Add(Me.Label54)
        Me.Controls.Add(Me.Label55)
        Me.Controls.Add(Me.Label56)
        Me.Controls.Add(Me.Label57)
        Me.Controls.Add(Me.Label58)
        Me.Controls.Add(Me.Label69)
        Me.Controls.Add(Me.Label70)
        Me.Controls.Add(Me.Label71)
        Me.Controls.Add(Me.Label77)
        Me.Controls.Add(Me.Label78)
        Me.Controls.Add(Me.Label79)
        Me.Controls.Add(Me.Label80)
        Me.Controls.Add(Me.Label81)
        Me.Controls.Add(Me.Label82)
        Me.Controls.Add(Me.Label83)
        Me.Controls.Add(Me.Label84)
        Me.Controls.Add(Me.Label85)
        Me.Controls.Add(Me.Label86)
        Me.Controls.Add(Me.Label87)
        Me.Controls.Add(Me.Label88)
        Me.Controls.Add(Me.PerVlrLabel)
        Me.Controls.Add(Me.Label73)
        Me.Controls.Add(Me.Label74)
        Me.Controls.Add(Me.Label75)
        Me.Controls.Add(Me.jVlrTextBox)
        Me.Controls.Add(Me.Label59)
        Me.Controls.Add(Me.iVlrTextBox)
        Me.Controls.Add(Me.Label60)
        Me.Controls.Add(Me.hVlrTextBox)
        Me.Controls.Add(Me.Label61)
        Me.Controls.Add(Me.gVlrTextBox)
        Me.Controls.Add(Me.Label62)
        Me.Controls.Add(Me.fVlrTextBox)
        Me.Controls.Add(Me.Label63)
        Me.Controls.Add(Me.eVlrTextBox)
        Me.Controls.Add(Me.Label64)
        Me.Controls.Add(Me.dVlrTextBox)
        Me.Controls.Add(Me.Label65)
        Me.Controls.Add(Me.cVlrTextBox)
        Me.Controls.Add(Me.Label66)
        Me.Controls.Add(Me.bVlrTextBox)
        Me.Controls.Add(Me.Label67)
        Me.Controls.Add(Me.aVlrTextBox)
        Me.Controls.Add(Me.Label68)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.Label44)
        Me.Controls.Add(Me.Label45)
        Me.Controls.Add(Me.Label46)
        Me.Controls.Add(Me.Label47)
        Me.Controls.Add(Me.Label48)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Panel2)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FormCur001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " "
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents QuantidadeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ValorRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents jVlrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents iVlrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents hVlrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents gVlrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents fVlrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents eVlrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents dVlrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents cVlrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents bVlrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents aVlrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents PerVlrLabel As System.Windows.Forms.Label
    Friend WithEvents PerQTdLabel As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents jQtdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents iQtdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents hQtdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents gQtdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents fQtdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents eQtdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents dQtdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents cQtdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents bQtdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents aQtdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button

End Class
