<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormManutencaoNumeracao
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormManutencaoNumeracao))
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLineBottom = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataGridViewNFe = New System.Windows.Forms.DataGridView()
        Me.ComboBoxNroSerie = New System.Windows.Forms.ComboBox()
        Me.LabelNroSerie = New System.Windows.Forms.Label()
        Me.TEditNroNota = New ZenreRa.TEdit(Me.components)
        Me.LabelNroNota = New System.Windows.Forms.Label()
        Me.TEditNroNotaFinal = New ZenreRa.TEdit(Me.components)
        Me.LabelNroNotaFinal = New System.Windows.Forms.Label()
        CType(Me.DataGridViewNFe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(194, 366)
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
        Me.F9Button.Location = New System.Drawing.Point(102, 366)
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
        Me.lblTopLine.Location = New System.Drawing.Point(7, 10)
        Me.lblTopLine.Name = "lblTopLine"
        Me.lblTopLine.Size = New System.Drawing.Size(353, 2)
        Me.lblTopLine.TabIndex = 0
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(7, 10)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 395)
        Me.lblLeftLine.TabIndex = 1
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(359, 10)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(1, 395)
        Me.lblRightLine.TabIndex = 4
        '
        'lblMiddleLineBottom
        '
        Me.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineBottom.Location = New System.Drawing.Point(7, 358)
        Me.lblMiddleLineBottom.Name = "lblMiddleLineBottom"
        Me.lblMiddleLineBottom.Size = New System.Drawing.Size(353, 2)
        Me.lblMiddleLineBottom.TabIndex = 10
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(8, 404)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(353, 2)
        Me.lblBottomLine.TabIndex = 13
        '
        'DataGridViewNFe
        '
        Me.DataGridViewNFe.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewNFe.Location = New System.Drawing.Point(33, 118)
        Me.DataGridViewNFe.Name = "DataGridViewNFe"
        Me.DataGridViewNFe.Size = New System.Drawing.Size(305, 233)
        Me.DataGridViewNFe.TabIndex = 9
        '
        'ComboBoxNroSerie
        '
        Me.ComboBoxNroSerie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxNroSerie.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ComboBoxNroSerie.FormattingEnabled = True
        Me.ComboBoxNroSerie.Location = New System.Drawing.Point(83, 25)
        Me.ComboBoxNroSerie.Name = "ComboBoxNroSerie"
        Me.ComboBoxNroSerie.Size = New System.Drawing.Size(255, 24)
        Me.ComboBoxNroSerie.TabIndex = 3
        '
        'LabelNroSerie
        '
        Me.LabelNroSerie.AutoSize = True
        Me.LabelNroSerie.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNroSerie.Location = New System.Drawing.Point(26, 28)
        Me.LabelNroSerie.Name = "LabelNroSerie"
        Me.LabelNroSerie.Size = New System.Drawing.Size(48, 19)
        Me.LabelNroSerie.TabIndex = 2
        Me.LabelNroSerie.Text = "Série"
        '
        'TEditNroNota
        '
        Me.TEditNroNota.Decimais = 0
        Me.TEditNroNota.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.TEditNroNota.InputType = ZenreRa.TEdit._ITipo.Numeros
        Me.TEditNroNota.Location = New System.Drawing.Point(184, 55)
        Me.TEditNroNota.MaxLength = 17
        Me.TEditNroNota.Name = "TEditNroNota"
        Me.TEditNroNota.Negativo = False
        Me.TEditNroNota.Size = New System.Drawing.Size(154, 26)
        Me.TEditNroNota.TabIndex = 6
        '
        'LabelNroNota
        '
        Me.LabelNroNota.AutoSize = True
        Me.LabelNroNota.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNroNota.Location = New System.Drawing.Point(29, 58)
        Me.LabelNroNota.Name = "LabelNroNota"
        Me.LabelNroNota.Size = New System.Drawing.Size(45, 19)
        Me.LabelNroNota.TabIndex = 5
        Me.LabelNroNota.Text = "Nota"
        '
        'TEditNroNotaFinal
        '
        Me.TEditNroNotaFinal.Decimais = 0
        Me.TEditNroNotaFinal.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.TEditNroNotaFinal.InputType = ZenreRa.TEdit._ITipo.Numeros
        Me.TEditNroNotaFinal.Location = New System.Drawing.Point(184, 86)
        Me.TEditNroNotaFinal.MaxLength = 17
        Me.TEditNroNotaFinal.Name = "TEditNroNotaFinal"
        Me.TEditNroNotaFinal.Negativo = False
        Me.TEditNroNotaFinal.Size = New System.Drawing.Size(154, 26)
        Me.TEditNroNotaFinal.TabIndex = 8
        '
        'LabelNroNotaFinal
        '
        Me.LabelNroNotaFinal.AutoSize = True
        Me.LabelNroNotaFinal.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNroNotaFinal.Location = New System.Drawing.Point(29, 89)
        Me.LabelNroNotaFinal.Name = "LabelNroNotaFinal"
        Me.LabelNroNotaFinal.Size = New System.Drawing.Size(86, 19)
        Me.LabelNroNotaFinal.TabIndex = 7
        Me.LabelNroNotaFinal.Text = "Nota Final"
        '
        'FormManutencaoNumeracao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(370, 414)
        Me.Controls.Add(Me.TEditNroNotaFinal)
        Me.Controls.Add(Me.LabelNroNotaFinal)
        Me.Controls.Add(Me.TEditNroNota)
        Me.Controls.Add(Me.LabelNroNota)
        Me.Controls.Add(Me.ComboBoxNroSerie)
        Me.Controls.Add(Me.LabelNroSerie)
        Me.Controls.Add(Me.DataGridViewNFe)
        Me.Controls.Add(Me.lblMiddleLineBottom)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Name = "FormManutencaoNumeracao"
        Me.Text = "FormManutencaoNumeracao"
        CType(Me.DataGridViewNFe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F12Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents lblMiddleLineBottom As Label
    Friend WithEvents lblBottomLine As Label
    Friend WithEvents lblTopLine As Label
    Friend WithEvents lblRightLine As Label
    Friend WithEvents lblLeftLine As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents DataGridViewNFe As DataGridView
    Friend WithEvents ComboBoxNroSerie As ComboBox
    Friend WithEvents LabelNroSerie As Label
    Friend WithEvents TEditNroNota As ZenreRa.TEdit
    Friend WithEvents LabelNroNota As Label
    Friend WithEvents TEditNroNotaFinal As ZenreRa.TEdit
    Friend WithEvents LabelNroNotaFinal As Label
End Class
