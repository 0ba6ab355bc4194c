<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFatura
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFatura))
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLineTop = New System.Windows.Forms.Label()
        Me.lblMiddleLineBottom = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelQtdParcelas = New System.Windows.Forms.Label()
        Me.RichTextBoxTotalNFe = New System.Windows.Forms.RichTextBox()
        Me.LabelPrazoInicial = New System.Windows.Forms.Label()
        Me.LabelNroDias = New System.Windows.Forms.Label()
        Me.DataGridViewParcelas = New System.Windows.Forms.DataGridView()
        Me.EditNroDias = New ZenreRa.TEdit(Me.components)
        Me.EditPrazoInicial = New ZenreRa.TEdit()
        Me.EditQtdParcelas = New ZenreRa.TEdit()
        CType(Me.DataGridViewParcelas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(219, 366)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 31)
        Me.F12Button.TabIndex = 8
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(127, 366)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 7
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'lblTopLine
        '
        Me.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopLine.Location = New System.Drawing.Point(7, 10)
        Me.lblTopLine.Name = "lblTopLine"
        Me.lblTopLine.Size = New System.Drawing.Size(403, 2)
        Me.lblTopLine.TabIndex = 10
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(7, 10)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 395)
        Me.lblLeftLine.TabIndex = 15
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(410, 10)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(1, 395)
        Me.lblRightLine.TabIndex = 11
        '
        'lblMiddleLineTop
        '
        Me.lblMiddleLineTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineTop.Location = New System.Drawing.Point(8, 152)
        Me.lblMiddleLineTop.Name = "lblMiddleLineTop"
        Me.lblMiddleLineTop.Size = New System.Drawing.Size(403, 2)
        Me.lblMiddleLineTop.TabIndex = 12
        '
        'lblMiddleLineBottom
        '
        Me.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineBottom.Location = New System.Drawing.Point(7, 358)
        Me.lblMiddleLineBottom.Name = "lblMiddleLineBottom"
        Me.lblMiddleLineBottom.Size = New System.Drawing.Size(403, 2)
        Me.lblMiddleLineBottom.TabIndex = 13
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(8, 404)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(403, 2)
        Me.lblBottomLine.TabIndex = 14
        '
        'LabelQtdParcelas
        '
        Me.LabelQtdParcelas.AutoSize = True
        Me.LabelQtdParcelas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelQtdParcelas.Location = New System.Drawing.Point(315, 15)
        Me.LabelQtdParcelas.Name = "LabelQtdParcelas"
        Me.LabelQtdParcelas.Size = New System.Drawing.Size(81, 15)
        Me.LabelQtdParcelas.TabIndex = 0
        Me.LabelQtdParcelas.Text = "Qtd Parcelas"
        Me.LabelQtdParcelas.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RichTextBoxTotalNFe
        '
        Me.RichTextBoxTotalNFe.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBoxTotalNFe.Location = New System.Drawing.Point(16, 17)
        Me.RichTextBoxTotalNFe.Name = "RichTextBoxTotalNFe"
        Me.RichTextBoxTotalNFe.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.RichTextBoxTotalNFe.Size = New System.Drawing.Size(290, 126)
        Me.RichTextBoxTotalNFe.TabIndex = 9
        Me.RichTextBoxTotalNFe.Text = ""
        '
        'LabelPrazoInicial
        '
        Me.LabelPrazoInicial.AutoSize = True
        Me.LabelPrazoInicial.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPrazoInicial.Location = New System.Drawing.Point(315, 59)
        Me.LabelPrazoInicial.Name = "LabelPrazoInicial"
        Me.LabelPrazoInicial.Size = New System.Drawing.Size(76, 15)
        Me.LabelPrazoInicial.TabIndex = 2
        Me.LabelPrazoInicial.Text = "Prazo Inicial"
        Me.LabelPrazoInicial.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelNroDias
        '
        Me.LabelNroDias.AutoSize = True
        Me.LabelNroDias.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNroDias.Location = New System.Drawing.Point(315, 103)
        Me.LabelNroDias.Name = "LabelNroDias"
        Me.LabelNroDias.Size = New System.Drawing.Size(75, 15)
        Me.LabelNroDias.TabIndex = 4
        Me.LabelNroDias.Text = "Nro. de Dias"
        Me.LabelNroDias.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DataGridViewParcelas
        '
        Me.DataGridViewParcelas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewParcelas.Location = New System.Drawing.Point(70, 161)
        Me.DataGridViewParcelas.Name = "DataGridViewParcelas"
        Me.DataGridViewParcelas.Size = New System.Drawing.Size(280, 190)
        Me.DataGridViewParcelas.TabIndex = 6
        '
        'EditNroDias
        '
        Me.EditNroDias.Decimais = 0
        Me.EditNroDias.InputType = ZenreRa.TEdit._ITipo.Inteiro_Positivo
        Me.EditNroDias.Location = New System.Drawing.Point(318, 121)
        Me.EditNroDias.MaxLength = 2
        Me.EditNroDias.Name = "EditNroDias"
        Me.EditNroDias.Size = New System.Drawing.Size(51, 20)
        Me.EditNroDias.TabIndex = 5
        Me.EditNroDias.Text = "0"
        '
        'EditPrazoInicial
        '
        Me.EditPrazoInicial.Decimais = 0
        Me.EditPrazoInicial.InputType = ZenreRa.TEdit._ITipo.Inteiro_Positivo
        Me.EditPrazoInicial.Location = New System.Drawing.Point(318, 77)
        Me.EditPrazoInicial.MaxLength = 2
        Me.EditPrazoInicial.Name = "EditPrazoInicial"
        Me.EditPrazoInicial.Size = New System.Drawing.Size(51, 20)
        Me.EditPrazoInicial.TabIndex = 3
        Me.EditPrazoInicial.Text = "0"
        '
        'EditQtdParcelas
        '
        Me.EditQtdParcelas.Decimais = 0
        Me.EditQtdParcelas.InputType = ZenreRa.TEdit._ITipo.Inteiro_Positivo
        Me.EditQtdParcelas.Location = New System.Drawing.Point(318, 33)
        Me.EditQtdParcelas.MaxLength = 3
        Me.EditQtdParcelas.Name = "EditQtdParcelas"
        Me.EditQtdParcelas.Size = New System.Drawing.Size(51, 20)
        Me.EditQtdParcelas.TabIndex = 1
        Me.EditQtdParcelas.Text = "0"
        '
        'FormFatura
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(421, 414)
        Me.Controls.Add(Me.DataGridViewParcelas)
        Me.Controls.Add(Me.RichTextBoxTotalNFe)
        Me.Controls.Add(Me.LabelNroDias)
        Me.Controls.Add(Me.LabelPrazoInicial)
        Me.Controls.Add(Me.LabelQtdParcelas)
        Me.Controls.Add(Me.lblMiddleLineTop)
        Me.Controls.Add(Me.lblMiddleLineBottom)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.EditNroDias)
        Me.Controls.Add(Me.EditPrazoInicial)
        Me.Controls.Add(Me.EditQtdParcelas)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Name = "FormFatura"
        Me.Text = "FormFatura"
        CType(Me.DataGridViewParcelas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents EditQtdParcelas As ZenreRa.TEdit
    Friend WithEvents lblMiddleLineBottom As System.Windows.Forms.Label
    Friend WithEvents lblBottomLine As System.Windows.Forms.Label
    Friend WithEvents lblTopLine As System.Windows.Forms.Label
    Friend WithEvents lblRightLine As System.Windows.Forms.Label
    Friend WithEvents lblLeftLine As System.Windows.Forms.Label
    Friend WithEvents lblMiddleLineTop As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LabelQtdParcelas As System.Windows.Forms.Label
    Friend WithEvents RichTextBoxTotalNFe As System.Windows.Forms.RichTextBox
    Friend WithEvents EditPrazoInicial As ZenreRa.TEdit
    Friend WithEvents LabelPrazoInicial As System.Windows.Forms.Label
    Friend WithEvents EditNroDias As ZenreRa.TEdit
    Friend WithEvents LabelNroDias As System.Windows.Forms.Label
    Friend WithEvents DataGridViewParcelas As System.Windows.Forms.DataGridView
End Class
