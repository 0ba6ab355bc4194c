<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOnline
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOnline))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.SenhaMasterTextBox = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.UsuarioMasterTextBox = New System.Windows.Forms.TextBox()
        Me.ConexaoButton = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PortaTextBox = New System.Windows.Forms.TextBox()
        Me.SenhaTextBox = New System.Windows.Forms.TextBox()
        Me.UsuarioTextBox = New System.Windows.Forms.TextBox()
        Me.BancoTextBox = New System.Windows.Forms.TextBox()
        Me.IpTextBox = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.PwdMasteroffTextBox = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.UsermasteroffTextBox = New System.Windows.Forms.TextBox()
        Me.TesteoffButton = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.PortaoffTextBox = New System.Windows.Forms.TextBox()
        Me.SenhaoffTextBox = New System.Windows.Forms.TextBox()
        Me.UsuariooffTextBox = New System.Windows.Forms.TextBox()
        Me.BancooffTextBox = New System.Windows.Forms.TextBox()
        Me.IpOffTextBox = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TimeTextBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ContratoTextBox = New System.Windows.Forms.TextBox()
        Me.MultilojaCheckBox = New System.Windows.Forms.CheckBox()
        Me.FaturamentoLabel = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TimeConexaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(22, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(410, 29)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Welsarel Online"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(6, 336)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(437, 2)
        Me.Label12.TabIndex = 20
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Location = New System.Drawing.Point(6, 298)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(437, 2)
        Me.Label14.TabIndex = 22
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Location = New System.Drawing.Point(6, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(437, 2)
        Me.Label15.TabIndex = 23
        '
        'Label16
        '
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Location = New System.Drawing.Point(6, 6)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(2, 332)
        Me.Label16.TabIndex = 24
        '
        'Label17
        '
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label17.Location = New System.Drawing.Point(441, 6)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(2, 332)
        Me.Label17.TabIndex = 25
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(254, 305)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.F12Button.Size = New System.Drawing.Size(75, 25)
        Me.F12Button.TabIndex = 2
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(95, 305)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.F9Button.Size = New System.Drawing.Size(75, 25)
        Me.F9Button.TabIndex = 1
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(14, 44)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(423, 251)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.SenhaMasterTextBox)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.UsuarioMasterTextBox)
        Me.TabPage1.Controls.Add(Me.ConexaoButton)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.PortaTextBox)
        Me.TabPage1.Controls.Add(Me.SenhaTextBox)
        Me.TabPage1.Controls.Add(Me.UsuarioTextBox)
        Me.TabPage1.Controls.Add(Me.BancoTextBox)
        Me.TabPage1.Controls.Add(Me.IpTextBox)
        Me.TabPage1.Location = New System.Drawing.Point(4, 28)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(415, 219)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Online"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(7, 190)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(69, 19)
        Me.Label20.TabIndex = 46
        Me.Label20.Text = "Usuário"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(195, 190)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(58, 19)
        Me.Label19.TabIndex = 45
        Me.Label19.Text = "Senha"
        '
        'SenhaMasterTextBox
        '
        Me.SenhaMasterTextBox.Location = New System.Drawing.Point(260, 186)
        Me.SenhaMasterTextBox.Name = "SenhaMasterTextBox"
        Me.SenhaMasterTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SenhaMasterTextBox.Size = New System.Drawing.Size(144, 26)
        Me.SenhaMasterTextBox.TabIndex = 7
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(120, 161)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(204, 19)
        Me.Label18.TabIndex = 44
        Me.Label18.Text = "Usuário Master Do Banco"
        '
        'UsuarioMasterTextBox
        '
        Me.UsuarioMasterTextBox.Location = New System.Drawing.Point(82, 186)
        Me.UsuarioMasterTextBox.Name = "UsuarioMasterTextBox"
        Me.UsuarioMasterTextBox.Size = New System.Drawing.Size(102, 26)
        Me.UsuarioMasterTextBox.TabIndex = 6
        '
        'ConexaoButton
        '
        Me.ConexaoButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConexaoButton.Image = CType(resources.GetObject("ConexaoButton.Image"), System.Drawing.Image)
        Me.ConexaoButton.Location = New System.Drawing.Point(279, 130)
        Me.ConexaoButton.Name = "ConexaoButton"
        Me.ConexaoButton.Size = New System.Drawing.Size(130, 27)
        Me.ConexaoButton.TabIndex = 5
        Me.ConexaoButton.Text = "Testar Conexão"
        Me.ConexaoButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ConexaoButton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 133)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(50, 19)
        Me.Label5.TabIndex = 43
        Me.Label5.Text = "Porta"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 19)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "Senha"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 19)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "Usuário"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 19)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "Banco"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 19)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "IP"
        '
        'PortaTextBox
        '
        Me.PortaTextBox.Location = New System.Drawing.Point(82, 130)
        Me.PortaTextBox.Name = "PortaTextBox"
        Me.PortaTextBox.Size = New System.Drawing.Size(102, 26)
        Me.PortaTextBox.TabIndex = 4
        '
        'SenhaTextBox
        '
        Me.SenhaTextBox.Location = New System.Drawing.Point(82, 99)
        Me.SenhaTextBox.Name = "SenhaTextBox"
        Me.SenhaTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SenhaTextBox.Size = New System.Drawing.Size(324, 26)
        Me.SenhaTextBox.TabIndex = 3
        '
        'UsuarioTextBox
        '
        Me.UsuarioTextBox.Location = New System.Drawing.Point(82, 68)
        Me.UsuarioTextBox.Name = "UsuarioTextBox"
        Me.UsuarioTextBox.Size = New System.Drawing.Size(324, 26)
        Me.UsuarioTextBox.TabIndex = 2
        '
        'BancoTextBox
        '
        Me.BancoTextBox.Location = New System.Drawing.Point(82, 37)
        Me.BancoTextBox.Name = "BancoTextBox"
        Me.BancoTextBox.Size = New System.Drawing.Size(324, 26)
        Me.BancoTextBox.TabIndex = 1
        '
        'IpTextBox
        '
        Me.IpTextBox.Location = New System.Drawing.Point(82, 7)
        Me.IpTextBox.Name = "IpTextBox"
        Me.IpTextBox.Size = New System.Drawing.Size(324, 26)
        Me.IpTextBox.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Label21)
        Me.TabPage2.Controls.Add(Me.Label22)
        Me.TabPage2.Controls.Add(Me.PwdMasteroffTextBox)
        Me.TabPage2.Controls.Add(Me.Label23)
        Me.TabPage2.Controls.Add(Me.UsermasteroffTextBox)
        Me.TabPage2.Controls.Add(Me.TesteoffButton)
        Me.TabPage2.Controls.Add(Me.Label24)
        Me.TabPage2.Controls.Add(Me.Label25)
        Me.TabPage2.Controls.Add(Me.Label26)
        Me.TabPage2.Controls.Add(Me.Label27)
        Me.TabPage2.Controls.Add(Me.Label28)
        Me.TabPage2.Controls.Add(Me.PortaoffTextBox)
        Me.TabPage2.Controls.Add(Me.SenhaoffTextBox)
        Me.TabPage2.Controls.Add(Me.UsuariooffTextBox)
        Me.TabPage2.Controls.Add(Me.BancooffTextBox)
        Me.TabPage2.Controls.Add(Me.IpOffTextBox)
        Me.TabPage2.Location = New System.Drawing.Point(4, 28)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(415, 219)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Local"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(8, 190)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(69, 19)
        Me.Label21.TabIndex = 62
        Me.Label21.Text = "Usuário"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(196, 190)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(58, 19)
        Me.Label22.TabIndex = 61
        Me.Label22.Text = "Senha"
        '
        'PwdMasteroffTextBox
        '
        Me.PwdMasteroffTextBox.Location = New System.Drawing.Point(261, 186)
        Me.PwdMasteroffTextBox.Name = "PwdMasteroffTextBox"
        Me.PwdMasteroffTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PwdMasteroffTextBox.Size = New System.Drawing.Size(144, 26)
        Me.PwdMasteroffTextBox.TabIndex = 7
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(121, 161)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(204, 19)
        Me.Label23.TabIndex = 60
        Me.Label23.Text = "Usuário Master Do Banco"
        '
        'UsermasteroffTextBox
        '
        Me.UsermasteroffTextBox.Location = New System.Drawing.Point(83, 186)
        Me.UsermasteroffTextBox.Name = "UsermasteroffTextBox"
        Me.UsermasteroffTextBox.Size = New System.Drawing.Size(102, 26)
        Me.UsermasteroffTextBox.TabIndex = 6
        '
        'TesteoffButton
        '
        Me.TesteoffButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TesteoffButton.Image = CType(resources.GetObject("TesteoffButton.Image"), System.Drawing.Image)
        Me.TesteoffButton.Location = New System.Drawing.Point(279, 130)
        Me.TesteoffButton.Name = "TesteoffButton"
        Me.TesteoffButton.Size = New System.Drawing.Size(130, 27)
        Me.TesteoffButton.TabIndex = 5
        Me.TesteoffButton.Text = "Testar Conexão"
        Me.TesteoffButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.TesteoffButton.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(8, 133)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(50, 19)
        Me.Label24.TabIndex = 59
        Me.Label24.Text = "Porta"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(8, 103)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(58, 19)
        Me.Label25.TabIndex = 58
        Me.Label25.Text = "Senha"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(8, 71)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(69, 19)
        Me.Label26.TabIndex = 57
        Me.Label26.Text = "Usuário"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(8, 40)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(59, 19)
        Me.Label27.TabIndex = 54
        Me.Label27.Text = "Banco"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(8, 10)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(24, 19)
        Me.Label28.TabIndex = 52
        Me.Label28.Text = "IP"
        '
        'PortaoffTextBox
        '
        Me.PortaoffTextBox.Location = New System.Drawing.Point(83, 130)
        Me.PortaoffTextBox.Name = "PortaoffTextBox"
        Me.PortaoffTextBox.Size = New System.Drawing.Size(102, 26)
        Me.PortaoffTextBox.TabIndex = 4
        '
        'SenhaoffTextBox
        '
        Me.SenhaoffTextBox.Location = New System.Drawing.Point(83, 99)
        Me.SenhaoffTextBox.Name = "SenhaoffTextBox"
        Me.SenhaoffTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SenhaoffTextBox.Size = New System.Drawing.Size(324, 26)
        Me.SenhaoffTextBox.TabIndex = 3
        '
        'UsuariooffTextBox
        '
        Me.UsuariooffTextBox.Location = New System.Drawing.Point(83, 68)
        Me.UsuariooffTextBox.Name = "UsuariooffTextBox"
        Me.UsuariooffTextBox.Size = New System.Drawing.Size(324, 26)
        Me.UsuariooffTextBox.TabIndex = 2
        '
        'BancooffTextBox
        '
        Me.BancooffTextBox.Location = New System.Drawing.Point(83, 37)
        Me.BancooffTextBox.Name = "BancooffTextBox"
        Me.BancooffTextBox.Size = New System.Drawing.Size(324, 26)
        Me.BancooffTextBox.TabIndex = 1
        '
        'IpOffTextBox
        '
        Me.IpOffTextBox.Location = New System.Drawing.Point(83, 7)
        Me.IpOffTextBox.Name = "IpOffTextBox"
        Me.IpOffTextBox.Size = New System.Drawing.Size(324, 26)
        Me.IpOffTextBox.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.TimeConexaoTextBox)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.TimeTextBox)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.Controls.Add(Me.ContratoTextBox)
        Me.TabPage3.Controls.Add(Me.MultilojaCheckBox)
        Me.TabPage3.Controls.Add(Me.FaturamentoLabel)
        Me.TabPage3.Controls.Add(Me.Label8)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Location = New System.Drawing.Point(4, 28)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(415, 219)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Contrato"
        '
        'TimeTextBox
        '
        Me.TimeTextBox.Location = New System.Drawing.Point(147, 107)
        Me.TimeTextBox.Name = "TimeTextBox"
        Me.TimeTextBox.Size = New System.Drawing.Size(101, 26)
        Me.TimeTextBox.TabIndex = 1
        Me.TimeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(29, 109)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 19)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Time-Out"
        '
        'ContratoTextBox
        '
        Me.ContratoTextBox.Location = New System.Drawing.Point(147, 32)
        Me.ContratoTextBox.Name = "ContratoTextBox"
        Me.ContratoTextBox.Size = New System.Drawing.Size(101, 26)
        Me.ContratoTextBox.TabIndex = 0
        Me.ContratoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'MultilojaCheckBox
        '
        Me.MultilojaCheckBox.AutoSize = True
        Me.MultilojaCheckBox.Location = New System.Drawing.Point(147, 180)
        Me.MultilojaCheckBox.Name = "MultilojaCheckBox"
        Me.MultilojaCheckBox.Size = New System.Drawing.Size(91, 23)
        Me.MultilojaCheckBox.TabIndex = 3
        Me.MultilojaCheckBox.Text = "Multiloja"
        Me.MultilojaCheckBox.UseVisualStyleBackColor = True
        '
        'FaturamentoLabel
        '
        Me.FaturamentoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FaturamentoLabel.Location = New System.Drawing.Point(147, 70)
        Me.FaturamentoLabel.Name = "FaturamentoLabel"
        Me.FaturamentoLabel.Size = New System.Drawing.Size(101, 24)
        Me.FaturamentoLabel.TabIndex = 2
        Me.FaturamentoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(29, 70)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(106, 19)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Faturamento"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(29, 35)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(76, 19)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Contrato"
        '
        'TimeConexaoTextBox
        '
        Me.TimeConexaoTextBox.Location = New System.Drawing.Point(147, 143)
        Me.TimeConexaoTextBox.Name = "TimeConexaoTextBox"
        Me.TimeConexaoTextBox.Size = New System.Drawing.Size(101, 26)
        Me.TimeConexaoTextBox.TabIndex = 2
        Me.TimeConexaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(20, 147)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(119, 19)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "Time Conexão"
        '
        'FormOnline
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(449, 342)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label6)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormOnline"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuração Banco De Dados"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents SenhaMasterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents UsuarioMasterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ConexaoButton As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PortaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SenhaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UsuarioTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BancoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents IpTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents PwdMasteroffTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents UsermasteroffTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TesteoffButton As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents PortaoffTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SenhaoffTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UsuariooffTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BancooffTextBox As System.Windows.Forms.TextBox
    Friend WithEvents IpOffTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents MultilojaCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FaturamentoLabel As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ContratoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TimeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TimeConexaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
