<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormExibirPendencias
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormExibirPendencias))
        Me.DataGridViewECF = New System.Windows.Forms.DataGridView()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLine = New System.Windows.Forms.Label()
        Me.ButtonF9 = New System.Windows.Forms.Button()
        Me.LabelSitOperCodigo = New System.Windows.Forms.Label()
        Me.TextBoxSitOperCodigo = New System.Windows.Forms.TextBox()
        Me.TabControlPendencias = New System.Windows.Forms.TabControl()
        Me.TabPagePendencias = New System.Windows.Forms.TabPage()
        Me.TextBoxTransmiteEstoque = New System.Windows.Forms.TextBox()
        Me.LabelTransmiteEstoque = New System.Windows.Forms.Label()
        Me.TextBoxDataInicioObrigacao = New System.Windows.Forms.TextBox()
        Me.LabelDataInicioObrigacao = New System.Windows.Forms.Label()
        Me.TextBoxSitOperDescricao = New System.Windows.Forms.TextBox()
        Me.LabelSitOperDescricao = New System.Windows.Forms.Label()
        Me.TabPageReducaoZ = New System.Windows.Forms.TabPage()
        Me.RichTextBoxReducaoZ = New System.Windows.Forms.RichTextBox()
        Me.TabPageEstoque = New System.Windows.Forms.TabPage()
        Me.RichTextBoxEstoque = New System.Windows.Forms.RichTextBox()
        Me.TextBoxQuantidadeAvisos = New System.Windows.Forms.TextBox()
        Me.LabelQuantidadeAvisos = New System.Windows.Forms.Label()
        Me.TextBoxQuantidadePendencias = New System.Windows.Forms.TextBox()
        Me.LabelQuantidadePendencias = New System.Windows.Forms.Label()
        Me.ImageListBlocoX = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTipBlocoX = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.DataGridViewECF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlPendencias.SuspendLayout()
        Me.TabPagePendencias.SuspendLayout()
        Me.TabPageReducaoZ.SuspendLayout()
        Me.TabPageEstoque.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewECF
        '
        Me.DataGridViewECF.AllowUserToAddRows = False
        Me.DataGridViewECF.AllowUserToDeleteRows = False
        Me.DataGridViewECF.AllowUserToOrderColumns = True
        Me.DataGridViewECF.AllowUserToResizeRows = False
        Me.DataGridViewECF.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewECF.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewECF.ColumnHeadersVisible = False
        Me.DataGridViewECF.Location = New System.Drawing.Point(6, 6)
        Me.DataGridViewECF.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DataGridViewECF.Name = "DataGridViewECF"
        Me.DataGridViewECF.RowHeadersVisible = False
        Me.DataGridViewECF.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewECF.Size = New System.Drawing.Size(547, 100)
        Me.DataGridViewECF.TabIndex = 0
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(6, 331)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(581, 2)
        Me.lblBottomLine.TabIndex = 6
        '
        'lblTopLine
        '
        Me.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopLine.Location = New System.Drawing.Point(6, 4)
        Me.lblTopLine.Name = "lblTopLine"
        Me.lblTopLine.Size = New System.Drawing.Size(581, 2)
        Me.lblTopLine.TabIndex = 0
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(4, 4)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 329)
        Me.lblLeftLine.TabIndex = 1
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(585, 5)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(2, 329)
        Me.lblRightLine.TabIndex = 2
        '
        'lblMiddleLine
        '
        Me.lblMiddleLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLine.Location = New System.Drawing.Point(6, 294)
        Me.lblMiddleLine.Name = "lblMiddleLine"
        Me.lblMiddleLine.Size = New System.Drawing.Size(581, 2)
        Me.lblMiddleLine.TabIndex = 4
        '
        'ButtonF9
        '
        Me.ButtonF9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonF9.Image = CType(resources.GetObject("ButtonF9.Image"), System.Drawing.Image)
        Me.ButtonF9.Location = New System.Drawing.Point(258, 299)
        Me.ButtonF9.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonF9.Name = "ButtonF9"
        Me.ButtonF9.Size = New System.Drawing.Size(79, 27)
        Me.ButtonF9.TabIndex = 5
        Me.ButtonF9.Text = "F9"
        Me.ButtonF9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonF9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonF9.UseVisualStyleBackColor = True
        '
        'LabelSitOperCodigo
        '
        Me.LabelSitOperCodigo.AutoSize = True
        Me.LabelSitOperCodigo.Location = New System.Drawing.Point(6, 6)
        Me.LabelSitOperCodigo.Name = "LabelSitOperCodigo"
        Me.LabelSitOperCodigo.Size = New System.Drawing.Size(48, 16)
        Me.LabelSitOperCodigo.TabIndex = 0
        Me.LabelSitOperCodigo.Text = "Código"
        '
        'TextBoxSitOperCodigo
        '
        Me.TextBoxSitOperCodigo.Location = New System.Drawing.Point(9, 27)
        Me.TextBoxSitOperCodigo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxSitOperCodigo.Name = "TextBoxSitOperCodigo"
        Me.TextBoxSitOperCodigo.Size = New System.Drawing.Size(82, 22)
        Me.TextBoxSitOperCodigo.TabIndex = 2
        '
        'TabControlPendencias
        '
        Me.TabControlPendencias.Controls.Add(Me.TabPagePendencias)
        Me.TabControlPendencias.Controls.Add(Me.TabPageReducaoZ)
        Me.TabControlPendencias.Controls.Add(Me.TabPageEstoque)
        Me.TabControlPendencias.Location = New System.Drawing.Point(12, 12)
        Me.TabControlPendencias.Name = "TabControlPendencias"
        Me.TabControlPendencias.SelectedIndex = 0
        Me.TabControlPendencias.Size = New System.Drawing.Size(567, 275)
        Me.TabControlPendencias.TabIndex = 3
        '
        'TabPagePendencias
        '
        Me.TabPagePendencias.BackColor = System.Drawing.SystemColors.Control
        Me.TabPagePendencias.Controls.Add(Me.TextBoxTransmiteEstoque)
        Me.TabPagePendencias.Controls.Add(Me.LabelTransmiteEstoque)
        Me.TabPagePendencias.Controls.Add(Me.TextBoxDataInicioObrigacao)
        Me.TabPagePendencias.Controls.Add(Me.LabelDataInicioObrigacao)
        Me.TabPagePendencias.Controls.Add(Me.TextBoxSitOperDescricao)
        Me.TabPagePendencias.Controls.Add(Me.LabelSitOperDescricao)
        Me.TabPagePendencias.Controls.Add(Me.TextBoxSitOperCodigo)
        Me.TabPagePendencias.Controls.Add(Me.LabelSitOperCodigo)
        Me.TabPagePendencias.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPagePendencias.Location = New System.Drawing.Point(4, 25)
        Me.TabPagePendencias.Name = "TabPagePendencias"
        Me.TabPagePendencias.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPagePendencias.Size = New System.Drawing.Size(559, 246)
        Me.TabPagePendencias.TabIndex = 0
        Me.TabPagePendencias.Text = "Pendências"
        '
        'TextBoxTransmiteEstoque
        '
        Me.TextBoxTransmiteEstoque.Location = New System.Drawing.Point(112, 74)
        Me.TextBoxTransmiteEstoque.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxTransmiteEstoque.Name = "TextBoxTransmiteEstoque"
        Me.TextBoxTransmiteEstoque.Size = New System.Drawing.Size(58, 22)
        Me.TextBoxTransmiteEstoque.TabIndex = 7
        '
        'LabelTransmiteEstoque
        '
        Me.LabelTransmiteEstoque.AutoSize = True
        Me.LabelTransmiteEstoque.Location = New System.Drawing.Point(109, 53)
        Me.LabelTransmiteEstoque.Name = "LabelTransmiteEstoque"
        Me.LabelTransmiteEstoque.Size = New System.Drawing.Size(117, 16)
        Me.LabelTransmiteEstoque.TabIndex = 5
        Me.LabelTransmiteEstoque.Text = "Transmite Estoque"
        '
        'TextBoxDataInicioObrigacao
        '
        Me.TextBoxDataInicioObrigacao.Location = New System.Drawing.Point(9, 74)
        Me.TextBoxDataInicioObrigacao.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxDataInicioObrigacao.Name = "TextBoxDataInicioObrigacao"
        Me.TextBoxDataInicioObrigacao.Size = New System.Drawing.Size(82, 22)
        Me.TextBoxDataInicioObrigacao.TabIndex = 6
        '
        'LabelDataInicioObrigacao
        '
        Me.LabelDataInicioObrigacao.AutoSize = True
        Me.LabelDataInicioObrigacao.Location = New System.Drawing.Point(6, 53)
        Me.LabelDataInicioObrigacao.Name = "LabelDataInicioObrigacao"
        Me.LabelDataInicioObrigacao.Size = New System.Drawing.Size(101, 16)
        Me.LabelDataInicioObrigacao.TabIndex = 4
        Me.LabelDataInicioObrigacao.Text = "Início Obrigação"
        '
        'TextBoxSitOperDescricao
        '
        Me.TextBoxSitOperDescricao.Location = New System.Drawing.Point(112, 27)
        Me.TextBoxSitOperDescricao.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxSitOperDescricao.Name = "TextBoxSitOperDescricao"
        Me.TextBoxSitOperDescricao.Size = New System.Drawing.Size(405, 22)
        Me.TextBoxSitOperDescricao.TabIndex = 3
        '
        'LabelSitOperDescricao
        '
        Me.LabelSitOperDescricao.AutoSize = True
        Me.LabelSitOperDescricao.Location = New System.Drawing.Point(109, 6)
        Me.LabelSitOperDescricao.Name = "LabelSitOperDescricao"
        Me.LabelSitOperDescricao.Size = New System.Drawing.Size(66, 16)
        Me.LabelSitOperDescricao.TabIndex = 1
        Me.LabelSitOperDescricao.Text = "Descrição"
        '
        'TabPageReducaoZ
        '
        Me.TabPageReducaoZ.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageReducaoZ.Controls.Add(Me.RichTextBoxReducaoZ)
        Me.TabPageReducaoZ.Controls.Add(Me.DataGridViewECF)
        Me.TabPageReducaoZ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPageReducaoZ.Location = New System.Drawing.Point(4, 25)
        Me.TabPageReducaoZ.Name = "TabPageReducaoZ"
        Me.TabPageReducaoZ.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageReducaoZ.Size = New System.Drawing.Size(559, 246)
        Me.TabPageReducaoZ.TabIndex = 1
        Me.TabPageReducaoZ.Text = "Redução Z"
        '
        'RichTextBoxReducaoZ
        '
        Me.RichTextBoxReducaoZ.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBoxReducaoZ.Location = New System.Drawing.Point(6, 111)
        Me.RichTextBoxReducaoZ.Name = "RichTextBoxReducaoZ"
        Me.RichTextBoxReducaoZ.Size = New System.Drawing.Size(546, 127)
        Me.RichTextBoxReducaoZ.TabIndex = 1
        Me.RichTextBoxReducaoZ.Text = ""
        '
        'TabPageEstoque
        '
        Me.TabPageEstoque.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageEstoque.Controls.Add(Me.RichTextBoxEstoque)
        Me.TabPageEstoque.Controls.Add(Me.TextBoxQuantidadeAvisos)
        Me.TabPageEstoque.Controls.Add(Me.LabelQuantidadeAvisos)
        Me.TabPageEstoque.Controls.Add(Me.TextBoxQuantidadePendencias)
        Me.TabPageEstoque.Controls.Add(Me.LabelQuantidadePendencias)
        Me.TabPageEstoque.Location = New System.Drawing.Point(4, 25)
        Me.TabPageEstoque.Name = "TabPageEstoque"
        Me.TabPageEstoque.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageEstoque.Size = New System.Drawing.Size(559, 246)
        Me.TabPageEstoque.TabIndex = 2
        Me.TabPageEstoque.Text = "Estoque"
        '
        'RichTextBoxEstoque
        '
        Me.RichTextBoxEstoque.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBoxEstoque.Location = New System.Drawing.Point(6, 67)
        Me.RichTextBoxEstoque.Name = "RichTextBoxEstoque"
        Me.RichTextBoxEstoque.Size = New System.Drawing.Size(546, 173)
        Me.RichTextBoxEstoque.TabIndex = 4
        Me.RichTextBoxEstoque.Text = ""
        '
        'TextBoxQuantidadeAvisos
        '
        Me.TextBoxQuantidadeAvisos.Location = New System.Drawing.Point(194, 27)
        Me.TextBoxQuantidadeAvisos.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxQuantidadeAvisos.Name = "TextBoxQuantidadeAvisos"
        Me.TextBoxQuantidadeAvisos.Size = New System.Drawing.Size(82, 22)
        Me.TextBoxQuantidadeAvisos.TabIndex = 3
        '
        'LabelQuantidadeAvisos
        '
        Me.LabelQuantidadeAvisos.AutoSize = True
        Me.LabelQuantidadeAvisos.Location = New System.Drawing.Point(191, 6)
        Me.LabelQuantidadeAvisos.Name = "LabelQuantidadeAvisos"
        Me.LabelQuantidadeAvisos.Size = New System.Drawing.Size(133, 16)
        Me.LabelQuantidadeAvisos.TabIndex = 2
        Me.LabelQuantidadeAvisos.Text = "Quantidade de Avisos"
        '
        'TextBoxQuantidadePendencias
        '
        Me.TextBoxQuantidadePendencias.Location = New System.Drawing.Point(9, 27)
        Me.TextBoxQuantidadePendencias.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxQuantidadePendencias.Name = "TextBoxQuantidadePendencias"
        Me.TextBoxQuantidadePendencias.Size = New System.Drawing.Size(82, 22)
        Me.TextBoxQuantidadePendencias.TabIndex = 1
        '
        'LabelQuantidadePendencias
        '
        Me.LabelQuantidadePendencias.AutoSize = True
        Me.LabelQuantidadePendencias.Location = New System.Drawing.Point(6, 6)
        Me.LabelQuantidadePendencias.Name = "LabelQuantidadePendencias"
        Me.LabelQuantidadePendencias.Size = New System.Drawing.Size(168, 16)
        Me.LabelQuantidadePendencias.TabIndex = 0
        Me.LabelQuantidadePendencias.Text = "Quantidade  de Pendências"
        '
        'ImageListBlocoX
        '
        Me.ImageListBlocoX.ImageStream = CType(resources.GetObject("ImageListBlocoX.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListBlocoX.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListBlocoX.Images.SetKeyName(0, "visualizar.jpg")
        Me.ImageListBlocoX.Images.SetKeyName(1, "olho.ico")
        '
        'FormExibirPendencias
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(595, 344)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControlPendencias)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.ButtonF9)
        Me.Controls.Add(Me.lblMiddleLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormExibirPendencias"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pendências"
        CType(Me.DataGridViewECF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlPendencias.ResumeLayout(False)
        Me.TabPagePendencias.ResumeLayout(False)
        Me.TabPagePendencias.PerformLayout()
        Me.TabPageReducaoZ.ResumeLayout(False)
        Me.TabPageEstoque.ResumeLayout(False)
        Me.TabPageEstoque.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridViewECF As DataGridView
    Friend WithEvents lblBottomLine As Label
    Friend WithEvents lblTopLine As Label
    Friend WithEvents lblLeftLine As Label
    Friend WithEvents lblRightLine As Label
    Friend WithEvents lblMiddleLine As Label
    Friend WithEvents ButtonF9 As Button
    Friend WithEvents LabelSitOperCodigo As Label
    Friend WithEvents TextBoxSitOperCodigo As TextBox
    Friend WithEvents TabControlPendencias As TabControl
    Friend WithEvents TabPagePendencias As TabPage
    Friend WithEvents TabPageReducaoZ As TabPage
    Friend WithEvents TabPageEstoque As TabPage
    Friend WithEvents TextBoxSitOperDescricao As TextBox
    Friend WithEvents LabelSitOperDescricao As Label
    Friend WithEvents TextBoxTransmiteEstoque As TextBox
    Friend WithEvents LabelTransmiteEstoque As Label
    Friend WithEvents TextBoxDataInicioObrigacao As TextBox
    Friend WithEvents LabelDataInicioObrigacao As Label
    Friend WithEvents LabelQuantidadePendencias As Label
    Friend WithEvents TextBoxQuantidadePendencias As TextBox
    Friend WithEvents TextBoxQuantidadeAvisos As TextBox
    Friend WithEvents LabelQuantidadeAvisos As Label
    Friend WithEvents RichTextBoxEstoque As RichTextBox
    Friend WithEvents RichTextBoxReducaoZ As RichTextBox
    Friend WithEvents ImageListBlocoX As ImageList
    Friend WithEvents ToolTipBlocoX As ToolTip
End Class
