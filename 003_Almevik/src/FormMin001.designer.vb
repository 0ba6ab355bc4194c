<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMin001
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMin001))
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.LabelDemandaCalc = New System.Windows.Forms.Label()
        Me.LabelDemandaInf = New System.Windows.Forms.Label()
        Me.CompraTextBox = New System.Windows.Forms.TextBox()
        Me.LabelEstoqueMinimo = New System.Windows.Forms.Label()
        Me.LabelPrecoCompra = New System.Windows.Forms.Label()
        Me.LabelMBottom = New System.Windows.Forms.Label()
        Me.LabelBottom = New System.Windows.Forms.Label()
        Me.LabelTop = New System.Windows.Forms.Label()
        Me.LabelRight = New System.Windows.Forms.Label()
        Me.LabelLeft = New System.Windows.Forms.Label()
        Me.TEditMin = New ZenreRa.TEdit(Me.components)
        Me.TEditDemInf = New ZenreRa.TEdit(Me.components)
        Me.TEditDemanda = New ZenreRa.TEdit(Me.components)
        Me.SuspendLayout()
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(155, 170)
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
        Me.F9Button.Location = New System.Drawing.Point(74, 170)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 13
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'LabelDemandaCalc
        '
        Me.LabelDemandaCalc.AutoSize = True
        Me.LabelDemandaCalc.Location = New System.Drawing.Point(13, 121)
        Me.LabelDemandaCalc.Name = "LabelDemandaCalc"
        Me.LabelDemandaCalc.Size = New System.Drawing.Size(162, 19)
        Me.LabelDemandaCalc.TabIndex = 11
        Me.LabelDemandaCalc.Text = "Demanda Calculada"
        '
        'LabelDemandaInf
        '
        Me.LabelDemandaInf.AutoSize = True
        Me.LabelDemandaInf.Location = New System.Drawing.Point(13, 86)
        Me.LabelDemandaInf.Name = "LabelDemandaInf"
        Me.LabelDemandaInf.Size = New System.Drawing.Size(163, 19)
        Me.LabelDemandaInf.TabIndex = 9
        Me.LabelDemandaInf.Text = "Demanda Informada"
        '
        'CompraTextBox
        '
        Me.CompraTextBox.Location = New System.Drawing.Point(183, 13)
        Me.CompraTextBox.Name = "CompraTextBox"
        Me.CompraTextBox.Size = New System.Drawing.Size(100, 26)
        Me.CompraTextBox.TabIndex = 6
        '
        'LabelEstoqueMinimo
        '
        Me.LabelEstoqueMinimo.AutoSize = True
        Me.LabelEstoqueMinimo.Location = New System.Drawing.Point(13, 51)
        Me.LabelEstoqueMinimo.Name = "LabelEstoqueMinimo"
        Me.LabelEstoqueMinimo.Size = New System.Drawing.Size(132, 19)
        Me.LabelEstoqueMinimo.TabIndex = 7
        Me.LabelEstoqueMinimo.Text = "Estoque Mínimo"
        '
        'LabelPrecoCompra
        '
        Me.LabelPrecoCompra.AutoSize = True
        Me.LabelPrecoCompra.Location = New System.Drawing.Point(13, 16)
        Me.LabelPrecoCompra.Name = "LabelPrecoCompra"
        Me.LabelPrecoCompra.Size = New System.Drawing.Size(119, 19)
        Me.LabelPrecoCompra.TabIndex = 5
        Me.LabelPrecoCompra.Text = "Preço Compra"
        '
        'LabelMBottom
        '
        Me.LabelMBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelMBottom.Location = New System.Drawing.Point(6, 157)
        Me.LabelMBottom.Name = "LabelMBottom"
        Me.LabelMBottom.Size = New System.Drawing.Size(287, 2)
        Me.LabelMBottom.TabIndex = 3
        '
        'LabelBottom
        '
        Me.LabelBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelBottom.Location = New System.Drawing.Point(6, 213)
        Me.LabelBottom.Name = "LabelBottom"
        Me.LabelBottom.Size = New System.Drawing.Size(287, 2)
        Me.LabelBottom.TabIndex = 4
        '
        'LabelTop
        '
        Me.LabelTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelTop.Location = New System.Drawing.Point(6, 5)
        Me.LabelTop.Name = "LabelTop"
        Me.LabelTop.Size = New System.Drawing.Size(287, 2)
        Me.LabelTop.TabIndex = 1
        '
        'LabelRight
        '
        Me.LabelRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelRight.Location = New System.Drawing.Point(291, 5)
        Me.LabelRight.Name = "LabelRight"
        Me.LabelRight.Size = New System.Drawing.Size(2, 210)
        Me.LabelRight.TabIndex = 2
        '
        'LabelLeft
        '
        Me.LabelLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelLeft.Location = New System.Drawing.Point(6, 5)
        Me.LabelLeft.Name = "LabelLeft"
        Me.LabelLeft.Size = New System.Drawing.Size(2, 210)
        Me.LabelLeft.TabIndex = 0
        '
        'TEditMin
        '
        Me.TEditMin.Decimais = 0
        Me.TEditMin.InputType = ZenreRa.TEdit._ITipo.Integer
        Me.TEditMin.Location = New System.Drawing.Point(183, 48)
        Me.TEditMin.MaxLength = 17
        Me.TEditMin.Name = "TEditMin"
        Me.TEditMin.Negativo = False
        Me.TEditMin.Size = New System.Drawing.Size(100, 26)
        Me.TEditMin.TabIndex = 8
        '
        'TEditDemInf
        '
        Me.TEditDemInf.Decimais = 0
        Me.TEditDemInf.InputType = ZenreRa.TEdit._ITipo.Integer
        Me.TEditDemInf.Location = New System.Drawing.Point(183, 83)
        Me.TEditDemInf.MaxLength = 17
        Me.TEditDemInf.Name = "TEditDemInf"
        Me.TEditDemInf.Negativo = False
        Me.TEditDemInf.Size = New System.Drawing.Size(100, 26)
        Me.TEditDemInf.TabIndex = 10
        '
        'TEditDemanda
        '
        Me.TEditDemanda.Decimais = 0
        Me.TEditDemanda.InputType = ZenreRa.TEdit._ITipo.Integer
        Me.TEditDemanda.Location = New System.Drawing.Point(183, 118)
        Me.TEditDemanda.MaxLength = 17
        Me.TEditDemanda.Name = "TEditDemanda"
        Me.TEditDemanda.Negativo = False
        Me.TEditDemanda.Size = New System.Drawing.Size(100, 26)
        Me.TEditDemanda.TabIndex = 12
        '
        'FormMin001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(305, 220)
        Me.ControlBox = False
        Me.Controls.Add(Me.TEditDemanda)
        Me.Controls.Add(Me.TEditDemInf)
        Me.Controls.Add(Me.TEditMin)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.LabelDemandaCalc)
        Me.Controls.Add(Me.LabelDemandaInf)
        Me.Controls.Add(Me.CompraTextBox)
        Me.Controls.Add(Me.LabelEstoqueMinimo)
        Me.Controls.Add(Me.LabelPrecoCompra)
        Me.Controls.Add(Me.LabelMBottom)
        Me.Controls.Add(Me.LabelBottom)
        Me.Controls.Add(Me.LabelTop)
        Me.Controls.Add(Me.LabelRight)
        Me.Controls.Add(Me.LabelLeft)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormMin001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Minimo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents LabelDemandaCalc As System.Windows.Forms.Label
    Friend WithEvents LabelDemandaInf As System.Windows.Forms.Label
    Friend WithEvents CompraTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelEstoqueMinimo As System.Windows.Forms.Label
    Friend WithEvents LabelPrecoCompra As System.Windows.Forms.Label
    Friend WithEvents LabelMBottom As System.Windows.Forms.Label
    Friend WithEvents LabelBottom As System.Windows.Forms.Label
    Friend WithEvents LabelTop As System.Windows.Forms.Label
    Friend WithEvents LabelRight As System.Windows.Forms.Label
    Friend WithEvents LabelLeft As System.Windows.Forms.Label
    Friend WithEvents TEditMin As ZenreRa.TEdit
    Friend WithEvents TEditDemInf As ZenreRa.TEdit
    Friend WithEvents TEditDemanda As ZenreRa.TEdit
End Class
