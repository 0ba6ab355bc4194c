<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEtq003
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
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEtq003))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbx_Desc = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.lbl_Fab = New System.Windows.Forms.Label()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.lbl_End = New System.Windows.Forms.Label()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.lbl_Tipo = New System.Windows.Forms.Label()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.lbl_Atrib2 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.lbl_Atrib1 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.lbl_cod = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lbl_desTec = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.lbl_dtaAtu = New System.Windows.Forms.Label()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.lbl_precVend = New System.Windows.Forms.Label()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.lbl_margem = New System.Windows.Forms.Label()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.lbl_conv = New System.Windows.Forms.Label()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.lbl_precCompra = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.lbl_emb = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.lbl_Tot = New System.Windows.Forms.Label()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.lbl_uni = New System.Windows.Forms.Label()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.lbl_estq = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.bt_F12 = New System.Windows.Forms.Button()
        Me.bt_F9 = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.tbx_Imp = New System.Windows.Forms.TextBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.lbl_Final = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.tbx_Desc)
        Me.Panel1.Location = New System.Drawing.Point(12, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(760, 54)
        Me.Panel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(17, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Descrição"
        '
        'tbx_Desc
        '
        Me.tbx_Desc.BackColor = System.Drawing.Color.White
        Me.tbx_Desc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbx_Desc.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbx_Desc.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_Desc.ForeColor = System.Drawing.Color.Black
        Me.tbx_Desc.Location = New System.Drawing.Point(96, 12)
        Me.tbx_Desc.Name = "tbx_Desc"
        Me.tbx_Desc.Size = New System.Drawing.Size(648, 28)
        Me.tbx_Desc.TabIndex = 1
        Me.tbx_Desc.Text = "                                                                                             "
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Panel13)
        Me.Panel2.Controls.Add(Me.Panel11)
        Me.Panel2.Controls.Add(Me.Panel10)
        Me.Panel2.Controls.Add(Me.Panel24)
        Me.Panel2.Controls.Add(Me.Panel9)
        Me.Panel2.Controls.Add(Me.Panel8)
        Me.Panel2.Controls.Add(Me.Panel7)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Location = New System.Drawing.Point(13, 85)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(760, 140)
        Me.Panel2.TabIndex = 0
        '
        'Panel13
        '
        Me.Panel13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel13.Controls.Add(Me.lbl_Fab)
        Me.Panel13.Location = New System.Drawing.Point(549, 51)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(199, 33)
        Me.Panel13.TabIndex = 1
        '
        'lbl_Fab
        '
        Me.lbl_Fab.AutoSize = True
        Me.lbl_Fab.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbl_Fab.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Fab.ForeColor = System.Drawing.Color.Black
        Me.lbl_Fab.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Fab.Name = "lbl_Fab"
        Me.lbl_Fab.Size = New System.Drawing.Size(59, 18)
        Me.lbl_Fab.TabIndex = 2
        Me.lbl_Fab.Text = "LABEL"
        Me.lbl_Fab.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel11
        '
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel11.Controls.Add(Me.lbl_End)
        Me.Panel11.Location = New System.Drawing.Point(306, 94)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(275, 33)
        Me.Panel11.TabIndex = 1
        '
        'lbl_End
        '
        Me.lbl_End.AutoSize = True
        Me.lbl_End.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbl_End.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_End.ForeColor = System.Drawing.Color.Black
        Me.lbl_End.Location = New System.Drawing.Point(0, 0)
        Me.lbl_End.Name = "lbl_End"
        Me.lbl_End.Size = New System.Drawing.Size(59, 18)
        Me.lbl_End.TabIndex = 2
        Me.lbl_End.Text = "LABEL"
        Me.lbl_End.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel10
        '
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel10.Controls.Add(Me.lbl_Tipo)
        Me.Panel10.Location = New System.Drawing.Point(58, 94)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(171, 33)
        Me.Panel10.TabIndex = 1
        '
        'lbl_Tipo
        '
        Me.lbl_Tipo.AutoSize = True
        Me.lbl_Tipo.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbl_Tipo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tipo.ForeColor = System.Drawing.Color.Black
        Me.lbl_Tipo.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Tipo.Name = "lbl_Tipo"
        Me.lbl_Tipo.Size = New System.Drawing.Size(59, 18)
        Me.lbl_Tipo.TabIndex = 2
        Me.lbl_Tipo.Text = "LABEL"
        Me.lbl_Tipo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel24
        '
        Me.Panel24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel24.Controls.Add(Me.lbl_Atrib2)
        Me.Panel24.Location = New System.Drawing.Point(280, 51)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(166, 33)
        Me.Panel24.TabIndex = 1
        '
        'lbl_Atrib2
        '
        Me.lbl_Atrib2.AutoSize = True
        Me.lbl_Atrib2.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbl_Atrib2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Atrib2.ForeColor = System.Drawing.Color.Black
        Me.lbl_Atrib2.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Atrib2.Name = "lbl_Atrib2"
        Me.lbl_Atrib2.Size = New System.Drawing.Size(59, 18)
        Me.lbl_Atrib2.TabIndex = 2
        Me.lbl_Atrib2.Text = "LABEL"
        Me.lbl_Atrib2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel9
        '
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel9.Controls.Add(Me.lbl_Atrib1)
        Me.Panel9.Location = New System.Drawing.Point(93, 51)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(172, 33)
        Me.Panel9.TabIndex = 1
        '
        'lbl_Atrib1
        '
        Me.lbl_Atrib1.AutoSize = True
        Me.lbl_Atrib1.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbl_Atrib1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Atrib1.ForeColor = System.Drawing.Color.Black
        Me.lbl_Atrib1.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Atrib1.Name = "lbl_Atrib1"
        Me.lbl_Atrib1.Size = New System.Drawing.Size(59, 18)
        Me.lbl_Atrib1.TabIndex = 2
        Me.lbl_Atrib1.Text = "LABEL"
        Me.lbl_Atrib1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel8
        '
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel8.Controls.Add(Me.lbl_cod)
        Me.Panel8.Location = New System.Drawing.Point(522, 10)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(172, 33)
        Me.Panel8.TabIndex = 1
        '
        'lbl_cod
        '
        Me.lbl_cod.AutoSize = True
        Me.lbl_cod.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_cod.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_cod.ForeColor = System.Drawing.Color.Black
        Me.lbl_cod.Location = New System.Drawing.Point(109, 0)
        Me.lbl_cod.Name = "lbl_cod"
        Me.lbl_cod.Size = New System.Drawing.Size(59, 18)
        Me.lbl_cod.TabIndex = 2
        Me.lbl_cod.Text = "LABEL"
        Me.lbl_cod.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel7.Controls.Add(Me.lbl_desTec)
        Me.Panel7.Location = New System.Drawing.Point(162, 11)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(284, 33)
        Me.Panel7.TabIndex = 1
        '
        'lbl_desTec
        '
        Me.lbl_desTec.AutoSize = True
        Me.lbl_desTec.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbl_desTec.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_desTec.ForeColor = System.Drawing.Color.Black
        Me.lbl_desTec.Location = New System.Drawing.Point(0, 0)
        Me.lbl_desTec.Name = "lbl_desTec"
        Me.lbl_desTec.Size = New System.Drawing.Size(59, 18)
        Me.lbl_desTec.TabIndex = 2
        Me.lbl_desTec.Text = "LABEL"
        Me.lbl_desTec.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(18, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Tipo"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(230, 93)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(68, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Endereço"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(461, 51)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(76, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Fabricante"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(18, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Atributos"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(461, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Código"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(18, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Descrição Técnica"
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Label14)
        Me.Panel3.Controls.Add(Me.Label13)
        Me.Panel3.Controls.Add(Me.Panel18)
        Me.Panel3.Controls.Add(Me.Panel17)
        Me.Panel3.Controls.Add(Me.Panel16)
        Me.Panel3.Controls.Add(Me.Panel15)
        Me.Panel3.Controls.Add(Me.Panel23)
        Me.Panel3.Controls.Add(Me.Panel14)
        Me.Panel3.Controls.Add(Me.Label12)
        Me.Panel3.Controls.Add(Me.Label11)
        Me.Panel3.Controls.Add(Me.Label18)
        Me.Panel3.Controls.Add(Me.Label19)
        Me.Panel3.Controls.Add(Me.Label17)
        Me.Panel3.Controls.Add(Me.Label16)
        Me.Panel3.Controls.Add(Me.Label15)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Location = New System.Drawing.Point(12, 232)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(760, 86)
        Me.Panel3.TabIndex = 0
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Maroon
        Me.Label14.Location = New System.Drawing.Point(669, 10)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(61, 14)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Data Atual"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Maroon
        Me.Label13.Location = New System.Drawing.Point(514, 10)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(93, 14)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Preço de Venda"
        '
        'Panel18
        '
        Me.Panel18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel18.Controls.Add(Me.lbl_dtaAtu)
        Me.Panel18.Location = New System.Drawing.Point(649, 37)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(102, 33)
        Me.Panel18.TabIndex = 1
        '
        'lbl_dtaAtu
        '
        Me.lbl_dtaAtu.AutoSize = True
        Me.lbl_dtaAtu.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_dtaAtu.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_dtaAtu.ForeColor = System.Drawing.Color.Black
        Me.lbl_dtaAtu.Location = New System.Drawing.Point(35, 0)
        Me.lbl_dtaAtu.Name = "lbl_dtaAtu"
        Me.lbl_dtaAtu.Size = New System.Drawing.Size(63, 19)
        Me.lbl_dtaAtu.TabIndex = 2
        Me.lbl_dtaAtu.Text = "LABEL"
        Me.lbl_dtaAtu.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel17
        '
        Me.Panel17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel17.Controls.Add(Me.lbl_precVend)
        Me.Panel17.Location = New System.Drawing.Point(517, 37)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(97, 33)
        Me.Panel17.TabIndex = 1
        '
        'lbl_precVend
        '
        Me.lbl_precVend.AutoSize = True
        Me.lbl_precVend.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_precVend.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_precVend.ForeColor = System.Drawing.Color.Black
        Me.lbl_precVend.Location = New System.Drawing.Point(30, 0)
        Me.lbl_precVend.Name = "lbl_precVend"
        Me.lbl_precVend.Size = New System.Drawing.Size(63, 19)
        Me.lbl_precVend.TabIndex = 2
        Me.lbl_precVend.Text = "LABEL"
        Me.lbl_precVend.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel16
        '
        Me.Panel16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel16.Controls.Add(Me.lbl_margem)
        Me.Panel16.Location = New System.Drawing.Point(384, 37)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(95, 33)
        Me.Panel16.TabIndex = 1
        '
        'lbl_margem
        '
        Me.lbl_margem.AutoSize = True
        Me.lbl_margem.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_margem.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_margem.ForeColor = System.Drawing.Color.Black
        Me.lbl_margem.Location = New System.Drawing.Point(28, 0)
        Me.lbl_margem.Name = "lbl_margem"
        Me.lbl_margem.Size = New System.Drawing.Size(63, 19)
        Me.lbl_margem.TabIndex = 2
        Me.lbl_margem.Text = "LABEL"
        Me.lbl_margem.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel15
        '
        Me.Panel15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel15.Controls.Add(Me.lbl_conv)
        Me.Panel15.Location = New System.Drawing.Point(272, 37)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(94, 33)
        Me.Panel15.TabIndex = 1
        '
        'lbl_conv
        '
        Me.lbl_conv.AutoSize = True
        Me.lbl_conv.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_conv.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_conv.ForeColor = System.Drawing.Color.Black
        Me.lbl_conv.Location = New System.Drawing.Point(27, 0)
        Me.lbl_conv.Name = "lbl_conv"
        Me.lbl_conv.Size = New System.Drawing.Size(63, 19)
        Me.lbl_conv.TabIndex = 2
        Me.lbl_conv.Text = "LABEL"
        Me.lbl_conv.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel23
        '
        Me.Panel23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel23.Controls.Add(Me.lbl_precCompra)
        Me.Panel23.Location = New System.Drawing.Point(9, 37)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(111, 33)
        Me.Panel23.TabIndex = 1
        '
        'lbl_precCompra
        '
        Me.lbl_precCompra.AutoSize = True
        Me.lbl_precCompra.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_precCompra.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_precCompra.ForeColor = System.Drawing.Color.Black
        Me.lbl_precCompra.Location = New System.Drawing.Point(44, 0)
        Me.lbl_precCompra.Name = "lbl_precCompra"
        Me.lbl_precCompra.Size = New System.Drawing.Size(63, 19)
        Me.lbl_precCompra.TabIndex = 2
        Me.lbl_precCompra.Text = "LABEL"
        Me.lbl_precCompra.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel14
        '
        Me.Panel14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel14.Controls.Add(Me.lbl_emb)
        Me.Panel14.Location = New System.Drawing.Point(146, 37)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(94, 33)
        Me.Panel14.TabIndex = 1
        '
        'lbl_emb
        '
        Me.lbl_emb.AutoSize = True
        Me.lbl_emb.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_emb.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_emb.ForeColor = System.Drawing.Color.Black
        Me.lbl_emb.Location = New System.Drawing.Point(27, 0)
        Me.lbl_emb.Name = "lbl_emb"
        Me.lbl_emb.Size = New System.Drawing.Size(63, 19)
        Me.lbl_emb.TabIndex = 2
        Me.lbl_emb.Text = "LABEL"
        Me.lbl_emb.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Maroon
        Me.Label12.Location = New System.Drawing.Point(422, 10)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 14)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Margem"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(266, 10)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(115, 14)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Fator de Conversão"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(253, 42)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(12, 16)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "/"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(127, 43)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(12, 16)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "/"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(367, 42)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(16, 16)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "x"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(478, 43)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(30, 16)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "% ="
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(619, 42)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(28, 16)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "em"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(161, 10)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(71, 14)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Embalagem"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Maroon
        Me.Label9.Location = New System.Drawing.Point(18, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(101, 14)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Preço de compra"
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.Label22)
        Me.Panel4.Controls.Add(Me.Label21)
        Me.Panel4.Controls.Add(Me.Label20)
        Me.Panel4.Controls.Add(Me.Panel21)
        Me.Panel4.Controls.Add(Me.Panel20)
        Me.Panel4.Controls.Add(Me.Panel19)
        Me.Panel4.Location = New System.Drawing.Point(12, 324)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(760, 64)
        Me.Panel4.TabIndex = 0
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(486, 20)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(56, 22)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "Total"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(252, 20)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(82, 22)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Unitário"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(18, 20)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(87, 22)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "Estoque"
        '
        'Panel21
        '
        Me.Panel21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel21.Controls.Add(Me.lbl_Tot)
        Me.Panel21.Location = New System.Drawing.Point(549, 15)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(138, 34)
        Me.Panel21.TabIndex = 1
        '
        'lbl_Tot
        '
        Me.lbl_Tot.AutoSize = True
        Me.lbl_Tot.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_Tot.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tot.ForeColor = System.Drawing.Color.Black
        Me.lbl_Tot.Location = New System.Drawing.Point(60, 0)
        Me.lbl_Tot.Name = "lbl_Tot"
        Me.lbl_Tot.Size = New System.Drawing.Size(74, 22)
        Me.lbl_Tot.TabIndex = 2
        Me.lbl_Tot.Text = "LABEL"
        Me.lbl_Tot.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel20
        '
        Me.Panel20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel20.Controls.Add(Me.lbl_uni)
        Me.Panel20.Location = New System.Drawing.Point(335, 15)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(137, 34)
        Me.Panel20.TabIndex = 1
        '
        'lbl_uni
        '
        Me.lbl_uni.AutoSize = True
        Me.lbl_uni.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_uni.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_uni.ForeColor = System.Drawing.Color.Black
        Me.lbl_uni.Location = New System.Drawing.Point(59, 0)
        Me.lbl_uni.Name = "lbl_uni"
        Me.lbl_uni.Size = New System.Drawing.Size(74, 22)
        Me.lbl_uni.TabIndex = 2
        Me.lbl_uni.Text = "LABEL"
        Me.lbl_uni.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel19
        '
        Me.Panel19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel19.Controls.Add(Me.lbl_estq)
        Me.Panel19.Location = New System.Drawing.Point(106, 15)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(123, 34)
        Me.Panel19.TabIndex = 1
        '
        'lbl_estq
        '
        Me.lbl_estq.AutoSize = True
        Me.lbl_estq.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_estq.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_estq.ForeColor = System.Drawing.Color.Black
        Me.lbl_estq.Location = New System.Drawing.Point(45, 0)
        Me.lbl_estq.Name = "lbl_estq"
        Me.lbl_estq.Size = New System.Drawing.Size(74, 22)
        Me.lbl_estq.TabIndex = 2
        Me.lbl_estq.Text = "LABEL"
        Me.lbl_estq.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.bt_F12)
        Me.Panel5.Controls.Add(Me.bt_F9)
        Me.Panel5.Controls.Add(Me.Label24)
        Me.Panel5.Controls.Add(Me.Label23)
        Me.Panel5.Controls.Add(Me.tbx_Imp)
        Me.Panel5.Location = New System.Drawing.Point(12, 395)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(760, 75)
        Me.Panel5.TabIndex = 0
        '
        'bt_F12
        '
        Me.bt_F12.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.bt_F12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_F12.Image = CType(resources.GetObject("bt_F12.Image"), System.Drawing.Image)
        Me.bt_F12.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_F12.Location = New System.Drawing.Point(622, 20)
        Me.bt_F12.Name = "bt_F12"
        Me.bt_F12.Size = New System.Drawing.Size(100, 32)
        Me.bt_F12.TabIndex = 44
        Me.bt_F12.Text = "F12"
        Me.bt_F12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bt_F12.UseVisualStyleBackColor = True
        '
        'bt_F9
        '
        Me.bt_F9.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.bt_F9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_F9.Image = CType(resources.GetObject("bt_F9.Image"), System.Drawing.Image)
        Me.bt_F9.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_F9.Location = New System.Drawing.Point(516, 20)
        Me.bt_F9.Name = "bt_F9"
        Me.bt_F9.Size = New System.Drawing.Size(100, 32)
        Me.bt_F9.TabIndex = 43
        Me.bt_F9.Text = "F9"
        Me.bt_F9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bt_F9.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(247, 20)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(97, 22)
        Me.Label24.TabIndex = 0
        Me.Label24.Text = "Etiquetas"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(17, 20)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(87, 22)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Imprimir"
        '
        'tbx_Imp
        '
        Me.tbx_Imp.Enabled = False
        Me.tbx_Imp.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_Imp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tbx_Imp.Location = New System.Drawing.Point(112, 25)
        Me.tbx_Imp.Name = "tbx_Imp"
        Me.tbx_Imp.Size = New System.Drawing.Size(109, 26)
        Me.tbx_Imp.TabIndex = 1
        Me.tbx_Imp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel6
        '
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.Panel22)
        Me.Panel6.Location = New System.Drawing.Point(12, 477)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(760, 75)
        Me.Panel6.TabIndex = 0
        '
        'Panel22
        '
        Me.Panel22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel22.Controls.Add(Me.lbl_Final)
        Me.Panel22.Location = New System.Drawing.Point(107, 18)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(581, 41)
        Me.Panel22.TabIndex = 1
        '
        'lbl_Final
        '
        Me.lbl_Final.AutoSize = True
        Me.lbl_Final.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Final.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Final.ForeColor = System.Drawing.Color.Black
        Me.lbl_Final.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Final.Name = "lbl_Final"
        Me.lbl_Final.Size = New System.Drawing.Size(74, 22)
        Me.lbl_Final.TabIndex = 2
        Me.lbl_Final.Text = "LABEL"
        '
        'FormEtq003
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(794, 616)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "FormEtq003"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleção Individual"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents tbx_Imp As System.Windows.Forms.TextBox
    Friend WithEvents tbx_Desc As System.Windows.Forms.TextBox
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Fab As System.Windows.Forms.Label
    Friend WithEvents lbl_End As System.Windows.Forms.Label
    Friend WithEvents lbl_Tipo As System.Windows.Forms.Label
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Atrib2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Atrib1 As System.Windows.Forms.Label
    Friend WithEvents lbl_cod As System.Windows.Forms.Label
    Friend WithEvents lbl_desTec As System.Windows.Forms.Label
    Friend WithEvents lbl_dtaAtu As System.Windows.Forms.Label
    Friend WithEvents lbl_precVend As System.Windows.Forms.Label
    Friend WithEvents lbl_margem As System.Windows.Forms.Label
    Friend WithEvents lbl_conv As System.Windows.Forms.Label
    Friend WithEvents lbl_precCompra As System.Windows.Forms.Label
    Friend WithEvents lbl_emb As System.Windows.Forms.Label
    Friend WithEvents lbl_Tot As System.Windows.Forms.Label
    Friend WithEvents lbl_uni As System.Windows.Forms.Label
    Friend WithEvents lbl_estq As System.Windows.Forms.Label
    Friend WithEvents lbl_Final As System.Windows.Forms.Label
    Friend WithEvents bt_F9 As System.Windows.Forms.Button
    Friend WithEvents bt_F12 As System.Windows.Forms.Button
End Class
