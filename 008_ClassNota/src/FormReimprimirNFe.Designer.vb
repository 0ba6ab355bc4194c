<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormReimprimirNFe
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormReimprimirNFe))
        Me.TEditData = New ZenreRa.TEditData(Me.components)
        Me.TEditNumero = New ZenreRa.TEdit(Me.components)
        Me.TEditSerie = New ZenreRa.TEdit(Me.components)
        Me.LabelNumero = New System.Windows.Forms.Label()
        Me.LabelSerie = New System.Windows.Forms.Label()
        Me.LabelData = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.LabelRight = New System.Windows.Forms.Label()
        Me.LabelLeft = New System.Windows.Forms.Label()
        Me.LabelTop = New System.Windows.Forms.Label()
        Me.LabelBottom = New System.Windows.Forms.Label()
        Me.LabelMiddle = New System.Windows.Forms.Label()
        Me.LabelDestinatario = New System.Windows.Forms.Label()
        Me.TextBoxDestinatario = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'TEditData
        '
        Me.TEditData.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TEditData.InputType = ZenreRa.TEditData._ITipo.Data
        Me.TEditData.Location = New System.Drawing.Point(292, 114)
        Me.TEditData.MaxLength = 10
        Me.TEditData.Name = "TEditData"
        Me.TEditData.Size = New System.Drawing.Size(80, 23)
        Me.TEditData.TabIndex = 12
        Me.TEditData.Text = "__/__/____"
        Me.TEditData.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TEditNumero
        '
        Me.TEditNumero.Decimais = CType(0, Short)
        Me.TEditNumero.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TEditNumero.InputType = ZenreRa.TEdit._ITipo.Inteiro
        Me.TEditNumero.Location = New System.Drawing.Point(272, 53)
        Me.TEditNumero.MaxLength = 10
        Me.TEditNumero.Name = "TEditNumero"
        Me.TEditNumero.Negativo = False
        Me.TEditNumero.Size = New System.Drawing.Size(100, 23)
        Me.TEditNumero.TabIndex = 8
        '
        'TEditSerie
        '
        Me.TEditSerie.Decimais = CType(0, Short)
        Me.TEditSerie.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TEditSerie.InputType = ZenreRa.TEdit._ITipo.Inteiro
        Me.TEditSerie.Location = New System.Drawing.Point(321, 83)
        Me.TEditSerie.MaxLength = 17
        Me.TEditSerie.Name = "TEditSerie"
        Me.TEditSerie.Negativo = False
        Me.TEditSerie.Size = New System.Drawing.Size(51, 23)
        Me.TEditSerie.TabIndex = 10
        '
        'LabelNumero
        '
        Me.LabelNumero.AutoSize = True
        Me.LabelNumero.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelNumero.Location = New System.Drawing.Point(22, 56)
        Me.LabelNumero.Name = "LabelNumero"
        Me.LabelNumero.Size = New System.Drawing.Size(63, 16)
        Me.LabelNumero.TabIndex = 7
        Me.LabelNumero.Text = "Número"
        '
        'LabelSerie
        '
        Me.LabelSerie.AutoSize = True
        Me.LabelSerie.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelSerie.Location = New System.Drawing.Point(22, 84)
        Me.LabelSerie.Name = "LabelSerie"
        Me.LabelSerie.Size = New System.Drawing.Size(44, 16)
        Me.LabelSerie.TabIndex = 9
        Me.LabelSerie.Text = "Série"
        '
        'LabelData
        '
        Me.LabelData.AutoSize = True
        Me.LabelData.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelData.Location = New System.Drawing.Point(22, 117)
        Me.LabelData.Name = "LabelData"
        Me.LabelData.Size = New System.Drawing.Size(39, 16)
        Me.LabelData.TabIndex = 11
        Me.LabelData.Text = "Data"
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(205, 158)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 31)
        Me.F12Button.TabIndex = 14
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(113, 158)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 13
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'LabelRight
        '
        Me.LabelRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelRight.Location = New System.Drawing.Point(378, 9)
        Me.LabelRight.Name = "LabelRight"
        Me.LabelRight.Size = New System.Drawing.Size(2, 188)
        Me.LabelRight.TabIndex = 2
        '
        'LabelLeft
        '
        Me.LabelLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelLeft.Location = New System.Drawing.Point(10, 9)
        Me.LabelLeft.Name = "LabelLeft"
        Me.LabelLeft.Size = New System.Drawing.Size(2, 188)
        Me.LabelLeft.TabIndex = 1
        '
        'LabelTop
        '
        Me.LabelTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelTop.Location = New System.Drawing.Point(10, 9)
        Me.LabelTop.Name = "LabelTop"
        Me.LabelTop.Size = New System.Drawing.Size(370, 2)
        Me.LabelTop.TabIndex = 0
        '
        'LabelBottom
        '
        Me.LabelBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelBottom.Location = New System.Drawing.Point(11, 197)
        Me.LabelBottom.Name = "LabelBottom"
        Me.LabelBottom.Size = New System.Drawing.Size(369, 2)
        Me.LabelBottom.TabIndex = 4
        '
        'LabelMiddle
        '
        Me.LabelMiddle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelMiddle.Location = New System.Drawing.Point(11, 149)
        Me.LabelMiddle.Name = "LabelMiddle"
        Me.LabelMiddle.Size = New System.Drawing.Size(369, 2)
        Me.LabelMiddle.TabIndex = 3
        '
        'LabelDestinatario
        '
        Me.LabelDestinatario.AutoSize = True
        Me.LabelDestinatario.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelDestinatario.Location = New System.Drawing.Point(22, 23)
        Me.LabelDestinatario.Name = "LabelDestinatario"
        Me.LabelDestinatario.Size = New System.Drawing.Size(93, 16)
        Me.LabelDestinatario.TabIndex = 5
        Me.LabelDestinatario.Text = "Destinatário"
        '
        'TextBoxDestinatario
        '
        Me.TextBoxDestinatario.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxDestinatario.Location = New System.Drawing.Point(126, 22)
        Me.TextBoxDestinatario.Name = "TextBoxDestinatario"
        Me.TextBoxDestinatario.Size = New System.Drawing.Size(246, 23)
        Me.TextBoxDestinatario.TabIndex = 6
        '
        'FormReimprimirNFe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(392, 206)
        Me.Controls.Add(Me.TextBoxDestinatario)
        Me.Controls.Add(Me.LabelDestinatario)
        Me.Controls.Add(Me.LabelMiddle)
        Me.Controls.Add(Me.LabelBottom)
        Me.Controls.Add(Me.LabelTop)
        Me.Controls.Add(Me.LabelLeft)
        Me.Controls.Add(Me.LabelRight)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.LabelData)
        Me.Controls.Add(Me.LabelSerie)
        Me.Controls.Add(Me.LabelNumero)
        Me.Controls.Add(Me.TEditSerie)
        Me.Controls.Add(Me.TEditNumero)
        Me.Controls.Add(Me.TEditData)
        Me.Name = "FormReimprimirNFe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TEditData As ZenreRa.TEditData
    Friend WithEvents TEditNumero As ZenreRa.TEdit
    Friend WithEvents TEditSerie As ZenreRa.TEdit
    Friend WithEvents LabelNumero As Label
    Friend WithEvents LabelSerie As Label
    Friend WithEvents LabelData As Label
    Friend WithEvents F12Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents LabelRight As Label
    Friend WithEvents LabelLeft As Label
    Friend WithEvents LabelTop As Label
    Friend WithEvents LabelBottom As Label
    Friend WithEvents LabelMiddle As Label
    Friend WithEvents LabelDestinatario As Label
    Friend WithEvents TextBoxDestinatario As TextBox
End Class
