<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConfigNFeAdicionais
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormConfigNFeAdicionais))
        Me.TextBoxFaturamento = New System.Windows.Forms.TextBox()
        Me.LabelFaturamento = New System.Windows.Forms.Label()
        Me.TextBoxTransportador = New System.Windows.Forms.TextBox()
        Me.LabelTransportador = New System.Windows.Forms.Label()
        Me.TextBoxDataEmiEntSai = New System.Windows.Forms.TextBox()
        Me.LabelDataEmiEntSai = New System.Windows.Forms.Label()
        Me.TextBoxDependenteDA = New System.Windows.Forms.TextBox()
        Me.TextBoxDadosPadrao = New System.Windows.Forms.TextBox()
        Me.LabelDependenteDA = New System.Windows.Forms.Label()
        Me.LabelDadosPadrao = New System.Windows.Forms.Label()
        Me.LabelNFe = New System.Windows.Forms.Label()
        Me.TextBox006 = New System.Windows.Forms.TextBox()
        Me.Label006 = New System.Windows.Forms.Label()
        Me.TextBox007 = New System.Windows.Forms.TextBox()
        Me.Label007 = New System.Windows.Forms.Label()
        Me.TextBox008 = New System.Windows.Forms.TextBox()
        Me.Label008 = New System.Windows.Forms.Label()
        Me.llblValorPadrao = New System.Windows.Forms.LinkLabel()
        Me.llbl001 = New System.Windows.Forms.LinkLabel()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLineTop = New System.Windows.Forms.Label()
        Me.lblMiddleLineBottom = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'TextBoxFaturamento
        '
        Me.TextBoxFaturamento.Location = New System.Drawing.Point(413, 88)
        Me.TextBoxFaturamento.MaxLength = 200
        Me.TextBoxFaturamento.Name = "TextBoxFaturamento"
        Me.TextBoxFaturamento.Size = New System.Drawing.Size(32, 20)
        Me.TextBoxFaturamento.TabIndex = 2
        '
        'LabelFaturamento
        '
        Me.LabelFaturamento.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFaturamento.Location = New System.Drawing.Point(26, 89)
        Me.LabelFaturamento.Name = "LabelFaturamento"
        Me.LabelFaturamento.Size = New System.Drawing.Size(184, 17)
        Me.LabelFaturamento.TabIndex = 15
        Me.LabelFaturamento.Text = "Faturamento"
        Me.LabelFaturamento.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxTransportador
        '
        Me.TextBoxTransportador.Location = New System.Drawing.Point(413, 61)
        Me.TextBoxTransportador.MaxLength = 200
        Me.TextBoxTransportador.Name = "TextBoxTransportador"
        Me.TextBoxTransportador.Size = New System.Drawing.Size(32, 20)
        Me.TextBoxTransportador.TabIndex = 1
        '
        'LabelTransportador
        '
        Me.LabelTransportador.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTransportador.Location = New System.Drawing.Point(26, 62)
        Me.LabelTransportador.Name = "LabelTransportador"
        Me.LabelTransportador.Size = New System.Drawing.Size(184, 17)
        Me.LabelTransportador.TabIndex = 14
        Me.LabelTransportador.Text = "Transportador"
        Me.LabelTransportador.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxDataEmiEntSai
        '
        Me.TextBoxDataEmiEntSai.Location = New System.Drawing.Point(413, 169)
        Me.TextBoxDataEmiEntSai.MaxLength = 200
        Me.TextBoxDataEmiEntSai.Name = "TextBoxDataEmiEntSai"
        Me.TextBoxDataEmiEntSai.Size = New System.Drawing.Size(32, 20)
        Me.TextBoxDataEmiEntSai.TabIndex = 5
        '
        'LabelDataEmiEntSai
        '
        Me.LabelDataEmiEntSai.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDataEmiEntSai.Location = New System.Drawing.Point(26, 170)
        Me.LabelDataEmiEntSai.Name = "LabelDataEmiEntSai"
        Me.LabelDataEmiEntSai.Size = New System.Drawing.Size(184, 17)
        Me.LabelDataEmiEntSai.TabIndex = 18
        Me.LabelDataEmiEntSai.Text = "Data Emissão/Entrada/Saída"
        Me.LabelDataEmiEntSai.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxDependenteDA
        '
        Me.TextBoxDependenteDA.Location = New System.Drawing.Point(413, 142)
        Me.TextBoxDependenteDA.MaxLength = 200
        Me.TextBoxDependenteDA.Name = "TextBoxDependenteDA"
        Me.TextBoxDependenteDA.Size = New System.Drawing.Size(32, 20)
        Me.TextBoxDependenteDA.TabIndex = 4
        '
        'TextBoxDadosPadrao
        '
        Me.TextBoxDadosPadrao.Location = New System.Drawing.Point(413, 115)
        Me.TextBoxDadosPadrao.MaxLength = 200
        Me.TextBoxDadosPadrao.Name = "TextBoxDadosPadrao"
        Me.TextBoxDadosPadrao.Size = New System.Drawing.Size(32, 20)
        Me.TextBoxDadosPadrao.TabIndex = 3
        '
        'LabelDependenteDA
        '
        Me.LabelDependenteDA.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDependenteDA.Location = New System.Drawing.Point(26, 143)
        Me.LabelDependenteDA.Name = "LabelDependenteDA"
        Me.LabelDependenteDA.Size = New System.Drawing.Size(184, 17)
        Me.LabelDependenteDA.TabIndex = 17
        Me.LabelDependenteDA.Text = "Dependente (Dados Adicionais)"
        Me.LabelDependenteDA.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDadosPadrao
        '
        Me.LabelDadosPadrao.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDadosPadrao.Location = New System.Drawing.Point(26, 116)
        Me.LabelDadosPadrao.Name = "LabelDadosPadrao"
        Me.LabelDadosPadrao.Size = New System.Drawing.Size(184, 17)
        Me.LabelDadosPadrao.TabIndex = 16
        Me.LabelDadosPadrao.Text = "Dados Adicionais Padrão"
        Me.LabelDadosPadrao.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelNFe
        '
        Me.LabelNFe.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNFe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelNFe.Location = New System.Drawing.Point(46, 17)
        Me.LabelNFe.Name = "LabelNFe"
        Me.LabelNFe.Size = New System.Drawing.Size(376, 30)
        Me.LabelNFe.TabIndex = 13
        Me.LabelNFe.Text = "NFe"
        Me.LabelNFe.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox006
        '
        Me.TextBox006.Location = New System.Drawing.Point(214, 196)
        Me.TextBox006.MaxLength = 200
        Me.TextBox006.Name = "TextBox006"
        Me.TextBox006.Size = New System.Drawing.Size(231, 20)
        Me.TextBox006.TabIndex = 6
        '
        'Label006
        '
        Me.Label006.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label006.Location = New System.Drawing.Point(26, 197)
        Me.Label006.Name = "Label006"
        Me.Label006.Size = New System.Drawing.Size(184, 17)
        Me.Label006.TabIndex = 19
        Me.Label006.Text = "Trace - Log"
        Me.Label006.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox007
        '
        Me.TextBox007.Location = New System.Drawing.Point(214, 224)
        Me.TextBox007.MaxLength = 200
        Me.TextBox007.Name = "TextBox007"
        Me.TextBox007.Size = New System.Drawing.Size(231, 20)
        Me.TextBox007.TabIndex = 7
        '
        'Label007
        '
        Me.Label007.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label007.Location = New System.Drawing.Point(26, 225)
        Me.Label007.Name = "Label007"
        Me.Label007.Size = New System.Drawing.Size(184, 17)
        Me.Label007.TabIndex = 20
        Me.Label007.Text = "Trace - Log"
        Me.Label007.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox008
        '
        Me.TextBox008.Location = New System.Drawing.Point(214, 251)
        Me.TextBox008.MaxLength = 200
        Me.TextBox008.Name = "TextBox008"
        Me.TextBox008.Size = New System.Drawing.Size(231, 20)
        Me.TextBox008.TabIndex = 8
        '
        'Label008
        '
        Me.Label008.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label008.Location = New System.Drawing.Point(26, 252)
        Me.Label008.Name = "Label008"
        Me.Label008.Size = New System.Drawing.Size(184, 17)
        Me.Label008.TabIndex = 21
        Me.Label008.Text = "Trace - Log"
        Me.Label008.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'llblValorPadrao
        '
        Me.llblValorPadrao.AutoSize = True
        Me.llblValorPadrao.Location = New System.Drawing.Point(26, 316)
        Me.llblValorPadrao.Name = "llblValorPadrao"
        Me.llblValorPadrao.Size = New System.Drawing.Size(68, 13)
        Me.llblValorPadrao.TabIndex = 10
        Me.llblValorPadrao.TabStop = True
        Me.llblValorPadrao.Text = "Valor Padrão"
        '
        'llbl001
        '
        Me.llbl001.Location = New System.Drawing.Point(228, 276)
        Me.llbl001.Name = "llbl001"
        Me.llbl001.Size = New System.Drawing.Size(217, 13)
        Me.llbl001.TabIndex = 9
        Me.llbl001.TabStop = True
        Me.llbl001.Text = "[llbl001]"
        Me.llbl001.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(244, 308)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 31)
        Me.F12Button.TabIndex = 12
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(152, 308)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 11
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'lblTopLine
        '
        Me.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopLine.Location = New System.Drawing.Point(13, 10)
        Me.lblTopLine.Name = "lblTopLine"
        Me.lblTopLine.Size = New System.Drawing.Size(443, 2)
        Me.lblTopLine.TabIndex = 22
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(13, 10)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 339)
        Me.lblLeftLine.TabIndex = 23
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(455, 10)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(2, 339)
        Me.lblRightLine.TabIndex = 24
        '
        'lblMiddleLineTop
        '
        Me.lblMiddleLineTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineTop.Location = New System.Drawing.Point(14, 52)
        Me.lblMiddleLineTop.Name = "lblMiddleLineTop"
        Me.lblMiddleLineTop.Size = New System.Drawing.Size(443, 2)
        Me.lblMiddleLineTop.TabIndex = 25
        '
        'lblMiddleLineBottom
        '
        Me.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineBottom.Location = New System.Drawing.Point(13, 296)
        Me.lblMiddleLineBottom.Name = "lblMiddleLineBottom"
        Me.lblMiddleLineBottom.Size = New System.Drawing.Size(443, 2)
        Me.lblMiddleLineBottom.TabIndex = 26
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(14, 347)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(443, 2)
        Me.lblBottomLine.TabIndex = 27
        '
        'FormConfigNFeAdicionais
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 359)
        Me.Controls.Add(Me.lblMiddleLineTop)
        Me.Controls.Add(Me.lblMiddleLineBottom)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.llbl001)
        Me.Controls.Add(Me.llblValorPadrao)
        Me.Controls.Add(Me.TextBox008)
        Me.Controls.Add(Me.Label008)
        Me.Controls.Add(Me.TextBox007)
        Me.Controls.Add(Me.Label007)
        Me.Controls.Add(Me.TextBox006)
        Me.Controls.Add(Me.Label006)
        Me.Controls.Add(Me.LabelNFe)
        Me.Controls.Add(Me.TextBoxFaturamento)
        Me.Controls.Add(Me.LabelFaturamento)
        Me.Controls.Add(Me.TextBoxTransportador)
        Me.Controls.Add(Me.LabelTransportador)
        Me.Controls.Add(Me.TextBoxDataEmiEntSai)
        Me.Controls.Add(Me.LabelDataEmiEntSai)
        Me.Controls.Add(Me.TextBoxDependenteDA)
        Me.Controls.Add(Me.TextBoxDadosPadrao)
        Me.Controls.Add(Me.LabelDependenteDA)
        Me.Controls.Add(Me.LabelDadosPadrao)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Name = "FormConfigNFeAdicionais"
        Me.Text = "FormConfigNFeAdicionais"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents TextBoxFaturamento As System.Windows.Forms.TextBox
    Friend WithEvents LabelFaturamento As System.Windows.Forms.Label
    Friend WithEvents TextBoxTransportador As System.Windows.Forms.TextBox
    Friend WithEvents LabelTransportador As System.Windows.Forms.Label
    Friend WithEvents TextBoxDataEmiEntSai As System.Windows.Forms.TextBox
    Friend WithEvents LabelDataEmiEntSai As System.Windows.Forms.Label
    Friend WithEvents TextBoxDependenteDA As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDadosPadrao As System.Windows.Forms.TextBox
    Friend WithEvents LabelDependenteDA As System.Windows.Forms.Label
    Friend WithEvents LabelDadosPadrao As System.Windows.Forms.Label
    Friend WithEvents LabelNFe As Label
    Friend WithEvents TextBox006 As TextBox
    Friend WithEvents Label006 As Label
    Friend WithEvents TextBox007 As TextBox
    Friend WithEvents Label007 As Label
    Friend WithEvents TextBox008 As TextBox
    Friend WithEvents Label008 As Label
    Friend WithEvents llblValorPadrao As LinkLabel
    Friend WithEvents llbl001 As LinkLabel
    Friend WithEvents lblMiddleLineBottom As Label
    Friend WithEvents lblBottomLine As Label
    Friend WithEvents lblTopLine As Label
    Friend WithEvents lblRightLine As Label
    Friend WithEvents lblLeftLine As Label
    Friend WithEvents lblMiddleLineTop As Label
    Friend WithEvents ToolTip1 As ToolTip
End Class
