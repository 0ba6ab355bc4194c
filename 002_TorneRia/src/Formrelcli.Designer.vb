<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Formrelcli
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Formrelcli))
        Me.SexoComboBox = New System.Windows.Forms.ComboBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SexoLabel = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GrupoComboBox = New System.Windows.Forms.ComboBox()
        Me.SetorComboBox = New System.Windows.Forms.ComboBox()
        Me.TipoComboBox = New System.Windows.Forms.ComboBox()
        Me.TipoLabel = New System.Windows.Forms.Label()
        Me.SetorLabel = New System.Windows.Forms.Label()
        Me.GrupoLabel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'SexoComboBox
        '
        Me.SexoComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SexoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SexoComboBox.FormattingEnabled = True
        Me.SexoComboBox.Location = New System.Drawing.Point(81, 178)
        Me.SexoComboBox.Name = "SexoComboBox"
        Me.SexoComboBox.Size = New System.Drawing.Size(201, 27)
        Me.SexoComboBox.TabIndex = 3
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'SexoLabel
        '
        Me.SexoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SexoLabel.AutoSize = True
        Me.SexoLabel.Location = New System.Drawing.Point(20, 181)
        Me.SexoLabel.Name = "SexoLabel"
        Me.SexoLabel.Size = New System.Drawing.Size(48, 19)
        Me.SexoLabel.TabIndex = 32
        Me.SexoLabel.Text = "Sexo"
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(4, 164)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(309, 2)
        Me.Label8.TabIndex = 30
        '
        'GrupoComboBox
        '
        Me.GrupoComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GrupoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GrupoComboBox.FormattingEnabled = True
        Me.GrupoComboBox.Location = New System.Drawing.Point(82, 125)
        Me.GrupoComboBox.Name = "GrupoComboBox"
        Me.GrupoComboBox.Size = New System.Drawing.Size(201, 27)
        Me.GrupoComboBox.TabIndex = 2
        '
        'SetorComboBox
        '
        Me.SetorComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SetorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SetorComboBox.FormattingEnabled = True
        Me.SetorComboBox.Location = New System.Drawing.Point(81, 71)
        Me.SetorComboBox.Name = "SetorComboBox"
        Me.SetorComboBox.Size = New System.Drawing.Size(201, 27)
        Me.SetorComboBox.TabIndex = 1
        '
        'TipoComboBox
        '
        Me.TipoComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TipoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipoComboBox.FormattingEnabled = True
        Me.TipoComboBox.Location = New System.Drawing.Point(82, 19)
        Me.TipoComboBox.Name = "TipoComboBox"
        Me.TipoComboBox.Size = New System.Drawing.Size(201, 27)
        Me.TipoComboBox.TabIndex = 0
        '
        'TipoLabel
        '
        Me.TipoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TipoLabel.AutoSize = True
        Me.TipoLabel.Location = New System.Drawing.Point(20, 22)
        Me.TipoLabel.Name = "TipoLabel"
        Me.TipoLabel.Size = New System.Drawing.Size(43, 19)
        Me.TipoLabel.TabIndex = 29
        Me.TipoLabel.Text = "Tipo"
        '
        'SetorLabel
        '
        Me.SetorLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SetorLabel.AutoSize = True
        Me.SetorLabel.Location = New System.Drawing.Point(20, 74)
        Me.SetorLabel.Name = "SetorLabel"
        Me.SetorLabel.Size = New System.Drawing.Size(50, 19)
        Me.SetorLabel.TabIndex = 28
        Me.SetorLabel.Text = "Setor"
        '
        'GrupoLabel
        '
        Me.GrupoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GrupoLabel.AutoSize = True
        Me.GrupoLabel.Location = New System.Drawing.Point(21, 128)
        Me.GrupoLabel.Name = "GrupoLabel"
        Me.GrupoLabel.Size = New System.Drawing.Size(57, 19)
        Me.GrupoLabel.TabIndex = 27
        Me.GrupoLabel.Text = "Grupo"
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(4, 111)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(309, 2)
        Me.Label7.TabIndex = 26
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(4, 57)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(309, 2)
        Me.Label6.TabIndex = 25
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(4, 217)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(309, 2)
        Me.Label5.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(4, 266)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(309, 2)
        Me.Label4.TabIndex = 22
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(4, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(309, 2)
        Me.Label3.TabIndex = 21
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(4, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(2, 259)
        Me.Label2.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(311, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 260)
        Me.Label1.TabIndex = 16
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(93, 225)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(74, 33)
        Me.F9Button.TabIndex = 4
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(173, 225)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(73, 33)
        Me.F12Button.TabIndex = 5
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'Formrelcli
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(316, 281)
        Me.ControlBox = False
        Me.Controls.Add(Me.SexoComboBox)
        Me.Controls.Add(Me.SexoLabel)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.GrupoComboBox)
        Me.Controls.Add(Me.SetorComboBox)
        Me.Controls.Add(Me.TipoComboBox)
        Me.Controls.Add(Me.TipoLabel)
        Me.Controls.Add(Me.SetorLabel)
        Me.Controls.Add(Me.GrupoLabel)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(324, 297)
        Me.Name = "Formrelcli"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Filtro de Clientes"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SexoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents SexoLabel As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GrupoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SetorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TipoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TipoLabel As System.Windows.Forms.Label
    Friend WithEvents SetorLabel As System.Windows.Forms.Label
    Friend WithEvents GrupoLabel As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
End Class
