<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPped01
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPped01))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TipoLabel = New System.Windows.Forms.Label()
        Me.TipoTextBox = New System.Windows.Forms.TextBox()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.DiasLabel = New System.Windows.Forms.Label()
        Me.DiasTextBox = New System.Windows.Forms.TextBox()
        Me.LinhaComboBox = New System.Windows.Forms.ComboBox()
        Me.CurvaLabel = New System.Windows.Forms.Label()
        Me.CurvaTextBox = New System.Windows.Forms.TextBox()
        Me.EstoqueLabel = New System.Windows.Forms.Label()
        Me.EstoquedeTextBox = New System.Windows.Forms.TextBox()
        Me.AteLabel = New System.Windows.Forms.Label()
        Me.EstoqueateTextBox = New System.Windows.Forms.TextBox()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F10Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.SelecaoDataGridView = New System.Windows.Forms.DataGridView()
        Me.FabricanteTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        CType(Me.SelecaoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(4, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 554)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(777, 5)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(2, 556)
        Me.Label2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(4, 5)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(773, 2)
        Me.Label3.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(5, 557)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(774, 2)
        Me.Label4.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(4, 169)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(773, 2)
        Me.Label5.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(4, 232)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(773, 2)
        Me.Label6.TabIndex = 5
        '
        'TipoLabel
        '
        Me.TipoLabel.AutoSize = True
        Me.TipoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TipoLabel.Location = New System.Drawing.Point(10, 18)
        Me.TipoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TipoLabel.Name = "TipoLabel"
        Me.TipoLabel.Size = New System.Drawing.Size(43, 19)
        Me.TipoLabel.TabIndex = 7
        Me.TipoLabel.Text = "Tipo"
        '
        'TipoTextBox
        '
        Me.TipoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TipoTextBox.Location = New System.Drawing.Point(72, 15)
        Me.TipoTextBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TipoTextBox.MaxLength = 2
        Me.TipoTextBox.Name = "TipoTextBox"
        Me.TipoTextBox.Size = New System.Drawing.Size(69, 26)
        Me.TipoTextBox.TabIndex = 0
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DescricaoTextBox.Location = New System.Drawing.Point(154, 15)
        Me.DescricaoTextBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DescricaoTextBox.MaxLength = 50
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(616, 26)
        Me.DescricaoTextBox.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StatusLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.StatusLabel.ForeColor = System.Drawing.Color.Red
        Me.StatusLabel.Location = New System.Drawing.Point(598, 116)
        Me.StatusLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(171, 24)
        Me.StatusLabel.TabIndex = 10
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DiasLabel
        '
        Me.DiasLabel.AutoSize = True
        Me.DiasLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DiasLabel.Location = New System.Drawing.Point(12, 72)
        Me.DiasLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.DiasLabel.Name = "DiasLabel"
        Me.DiasLabel.Size = New System.Drawing.Size(131, 19)
        Me.DiasLabel.TabIndex = 11
        Me.DiasLabel.Text = "Número de Dias"
        '
        'DiasTextBox
        '
        Me.DiasTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DiasTextBox.Location = New System.Drawing.Point(153, 69)
        Me.DiasTextBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DiasTextBox.MaxLength = 4
        Me.DiasTextBox.Name = "DiasTextBox"
        Me.DiasTextBox.Size = New System.Drawing.Size(44, 26)
        Me.DiasTextBox.TabIndex = 2
        Me.DiasTextBox.Text = "0"
        Me.DiasTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LinhaComboBox
        '
        Me.LinhaComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.LinhaComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.LinhaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LinhaComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LinhaComboBox.FormattingEnabled = True
        Me.LinhaComboBox.Location = New System.Drawing.Point(213, 69)
        Me.LinhaComboBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.LinhaComboBox.MaxDropDownItems = 50
        Me.LinhaComboBox.Name = "LinhaComboBox"
        Me.LinhaComboBox.Size = New System.Drawing.Size(169, 27)
        Me.LinhaComboBox.TabIndex = 3
        '
        'CurvaLabel
        '
        Me.CurvaLabel.AutoSize = True
        Me.CurvaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.CurvaLabel.Location = New System.Drawing.Point(12, 120)
        Me.CurvaLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CurvaLabel.Name = "CurvaLabel"
        Me.CurvaLabel.Size = New System.Drawing.Size(147, 19)
        Me.CurvaLabel.TabIndex = 14
        Me.CurvaLabel.Text = "Curva Quantidade"
        '
        'CurvaTextBox
        '
        Me.CurvaTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.CurvaTextBox.Location = New System.Drawing.Point(177, 116)
        Me.CurvaTextBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.CurvaTextBox.MaxLength = 1
        Me.CurvaTextBox.Name = "CurvaTextBox"
        Me.CurvaTextBox.Size = New System.Drawing.Size(44, 26)
        Me.CurvaTextBox.TabIndex = 5
        Me.CurvaTextBox.Text = "A"
        Me.CurvaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'EstoqueLabel
        '
        Me.EstoqueLabel.AutoSize = True
        Me.EstoqueLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.EstoqueLabel.Location = New System.Drawing.Point(259, 119)
        Me.EstoqueLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.EstoqueLabel.Name = "EstoqueLabel"
        Me.EstoqueLabel.Size = New System.Drawing.Size(73, 19)
        Me.EstoqueLabel.TabIndex = 16
        Me.EstoqueLabel.Text = "Estoque"
        '
        'EstoquedeTextBox
        '
        Me.EstoquedeTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.EstoquedeTextBox.Location = New System.Drawing.Point(349, 116)
        Me.EstoquedeTextBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.EstoquedeTextBox.Name = "EstoquedeTextBox"
        Me.EstoquedeTextBox.Size = New System.Drawing.Size(82, 26)
        Me.EstoquedeTextBox.TabIndex = 6
        Me.EstoquedeTextBox.Text = "0"
        Me.EstoquedeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AteLabel
        '
        Me.AteLabel.AutoSize = True
        Me.AteLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.AteLabel.Location = New System.Drawing.Point(440, 119)
        Me.AteLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.AteLabel.Name = "AteLabel"
        Me.AteLabel.Size = New System.Drawing.Size(34, 19)
        Me.AteLabel.TabIndex = 18
        Me.AteLabel.Text = "Até"
        '
        'EstoqueateTextBox
        '
        Me.EstoqueateTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.EstoqueateTextBox.Location = New System.Drawing.Point(480, 116)
        Me.EstoqueateTextBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.EstoqueateTextBox.Name = "EstoqueateTextBox"
        Me.EstoqueateTextBox.Size = New System.Drawing.Size(77, 26)
        Me.EstoqueateTextBox.TabIndex = 7
        Me.EstoqueateTextBox.Text = "0"
        Me.EstoqueateTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'F8Button
        '
        Me.F8Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8Button.Image = CType(resources.GetObject("F8Button.Image"), System.Drawing.Image)
        Me.F8Button.Location = New System.Drawing.Point(346, 187)
        Me.F8Button.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(85, 30)
        Me.F8Button.TabIndex = 11
        Me.F8Button.Text = "F8"
        Me.F8Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(441, 187)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(85, 30)
        Me.F9Button.TabIndex = 12
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(631, 187)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(85, 30)
        Me.F12Button.TabIndex = 14
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F10Button
        '
        Me.F10Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F10Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F10Button.Image = CType(resources.GetObject("F10Button.Image"), System.Drawing.Image)
        Me.F10Button.Location = New System.Drawing.Point(534, 187)
        Me.F10Button.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.F10Button.Name = "F10Button"
        Me.F10Button.Size = New System.Drawing.Size(85, 30)
        Me.F10Button.TabIndex = 13
        Me.F10Button.Text = "F10"
        Me.F10Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F10Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F10Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        Me.F6Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(250, 187)
        Me.F6Button.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(85, 30)
        Me.F6Button.TabIndex = 10
        Me.F6Button.Text = "F6"
        Me.F6Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        Me.F4Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F4Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4Button.Image = CType(resources.GetObject("F4Button.Image"), System.Drawing.Image)
        Me.F4Button.Location = New System.Drawing.Point(153, 187)
        Me.F4Button.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(85, 30)
        Me.F4Button.TabIndex = 9
        Me.F4Button.Text = "F4"
        Me.F4Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'F3Button
        '
        Me.F3Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F3Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(56, 187)
        Me.F3Button.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(85, 30)
        Me.F3Button.TabIndex = 8
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'SelecaoDataGridView
        '
        Me.SelecaoDataGridView.AllowUserToAddRows = False
        Me.SelecaoDataGridView.AllowUserToDeleteRows = False
        Me.SelecaoDataGridView.AllowUserToResizeColumns = False
        Me.SelecaoDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelecaoDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.SelecaoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.SelecaoDataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.SelecaoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SelecaoDataGridView.DefaultCellStyle = DataGridViewCellStyle5
        Me.SelecaoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.SelecaoDataGridView.Enabled = False
        Me.SelecaoDataGridView.EnableHeadersVisualStyles = False
        Me.SelecaoDataGridView.Location = New System.Drawing.Point(14, 243)
        Me.SelecaoDataGridView.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SelecaoDataGridView.MultiSelect = False
        Me.SelecaoDataGridView.Name = "SelecaoDataGridView"
        Me.SelecaoDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelecaoDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.SelecaoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SelecaoDataGridView.Size = New System.Drawing.Size(753, 305)
        Me.SelecaoDataGridView.TabIndex = 15
        '
        'FabricanteTextBox
        '
        Me.FabricanteTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.FabricanteTextBox.Location = New System.Drawing.Point(487, 69)
        Me.FabricanteTextBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.FabricanteTextBox.MaxLength = 50
        Me.FabricanteTextBox.Name = "FabricanteTextBox"
        Me.FabricanteTextBox.Size = New System.Drawing.Size(283, 26)
        Me.FabricanteTextBox.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label7.Location = New System.Drawing.Point(392, 72)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(90, 19)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Fabricante"
        '
        'FormPped01
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.FabricanteTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.SelecaoDataGridView)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F10Button)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.EstoqueateTextBox)
        Me.Controls.Add(Me.AteLabel)
        Me.Controls.Add(Me.EstoquedeTextBox)
        Me.Controls.Add(Me.EstoqueLabel)
        Me.Controls.Add(Me.CurvaTextBox)
        Me.Controls.Add(Me.CurvaLabel)
        Me.Controls.Add(Me.LinhaComboBox)
        Me.Controls.Add(Me.DiasTextBox)
        Me.Controls.Add(Me.DiasLabel)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Controls.Add(Me.TipoTextBox)
        Me.Controls.Add(Me.TipoLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormPped01"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Padrão de Seleção"
        CType(Me.SelecaoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TipoLabel As System.Windows.Forms.Label
    Friend WithEvents TipoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescricaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents DiasLabel As System.Windows.Forms.Label
    Friend WithEvents DiasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LinhaComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CurvaLabel As System.Windows.Forms.Label
    Friend WithEvents CurvaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EstoqueLabel As System.Windows.Forms.Label
    Friend WithEvents EstoquedeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AteLabel As System.Windows.Forms.Label
    Friend WithEvents EstoqueateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents F8Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F10Button As System.Windows.Forms.Button
    Friend WithEvents F6Button As System.Windows.Forms.Button
    Friend WithEvents F4Button As System.Windows.Forms.Button
    Friend WithEvents F3Button As System.Windows.Forms.Button
    Public WithEvents SelecaoDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents FabricanteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
