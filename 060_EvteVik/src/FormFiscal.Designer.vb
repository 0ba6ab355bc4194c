<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormFiscal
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFiscal))
        Me.Label5Redim = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.DadosTerminaisButtonRedim = New System.Windows.Forms.Button()
        Me.btn_ICMS_IPIRedim = New System.Windows.Forms.Button()
        Me.btn_ContribuicaoRedim = New System.Windows.Forms.Button()
        Me.btn_SintegraRedim = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label5Redim
        '
        Me.Label5Redim.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5Redim.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5Redim.Location = New System.Drawing.Point(775, 6)
        Me.Label5Redim.Name = "Label5Redim"
        Me.Label5Redim.Size = New System.Drawing.Size(2, 548)
        Me.Label5Redim.TabIndex = 32
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 548)
        Me.Label4.TabIndex = 31
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(770, 2)
        Me.Label3.TabIndex = 30
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 554)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(770, 2)
        Me.Label2.TabIndex = 29
        '
        'VersaoLabel
        '
        Me.VersaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VersaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VersaoLabel.ForeColor = System.Drawing.Color.Red
        Me.VersaoLabel.Location = New System.Drawing.Point(22, 475)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(144, 61)
        Me.VersaoLabel.TabIndex = 5
        Me.VersaoLabel.Text = "Welsarel Online 1.0"
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(619, 471)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(132, 68)
        Me.F9Button.TabIndex = 4
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'DadosTerminaisButtonRedim
        '
        Me.DadosTerminaisButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.DadosTerminaisButtonRedim.Image = CType(resources.GetObject("DadosTerminaisButtonRedim.Image"), System.Drawing.Image)
        Me.DadosTerminaisButtonRedim.Location = New System.Drawing.Point(19, 21)
        Me.DadosTerminaisButtonRedim.Name = "DadosTerminaisButtonRedim"
        Me.DadosTerminaisButtonRedim.Size = New System.Drawing.Size(130, 80)
        Me.DadosTerminaisButtonRedim.TabIndex = 0
        Me.DadosTerminaisButtonRedim.Text = "Dados Terminais"
        Me.DadosTerminaisButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DadosTerminaisButtonRedim.UseVisualStyleBackColor = True
        '
        'btn_ICMS_IPIRedim
        '
        Me.btn_ICMS_IPIRedim.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ICMS_IPIRedim.Image = CType(resources.GetObject("btn_ICMS_IPIRedim.Image"), System.Drawing.Image)
        Me.btn_ICMS_IPIRedim.Location = New System.Drawing.Point(167, 21)
        Me.btn_ICMS_IPIRedim.Name = "btn_ICMS_IPIRedim"
        Me.btn_ICMS_IPIRedim.Size = New System.Drawing.Size(130, 80)
        Me.btn_ICMS_IPIRedim.TabIndex = 1
        Me.btn_ICMS_IPIRedim.Text = "EFD-ICMS/IPI"
        Me.btn_ICMS_IPIRedim.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn_ICMS_IPIRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btn_ICMS_IPIRedim.UseVisualStyleBackColor = True
        '
        'btn_ContribuicaoRedim
        '
        Me.btn_ContribuicaoRedim.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ContribuicaoRedim.Image = CType(resources.GetObject("btn_ContribuicaoRedim.Image"), System.Drawing.Image)
        Me.btn_ContribuicaoRedim.Location = New System.Drawing.Point(315, 21)
        Me.btn_ContribuicaoRedim.Name = "btn_ContribuicaoRedim"
        Me.btn_ContribuicaoRedim.Size = New System.Drawing.Size(130, 80)
        Me.btn_ContribuicaoRedim.TabIndex = 2
        Me.btn_ContribuicaoRedim.Text = "EFD-PIS/COFINS"
        Me.btn_ContribuicaoRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btn_ContribuicaoRedim.UseVisualStyleBackColor = True
        '
        'btn_SintegraRedim
        '
        Me.btn_SintegraRedim.Image = CType(resources.GetObject("btn_SintegraRedim.Image"), System.Drawing.Image)
        Me.btn_SintegraRedim.Location = New System.Drawing.Point(462, 21)
        Me.btn_SintegraRedim.Name = "btn_SintegraRedim"
        Me.btn_SintegraRedim.Size = New System.Drawing.Size(130, 80)
        Me.btn_SintegraRedim.TabIndex = 3
        Me.btn_SintegraRedim.Text = "SINTEGRA"
        Me.btn_SintegraRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btn_SintegraRedim.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'FormFiscal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.btn_SintegraRedim)
        Me.Controls.Add(Me.btn_ContribuicaoRedim)
        Me.Controls.Add(Me.btn_ICMS_IPIRedim)
        Me.Controls.Add(Me.DadosTerminaisButtonRedim)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label5Redim)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.VersaoLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormFiscal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fiscal"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label5Redim As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents VersaoLabel As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents DadosTerminaisButtonRedim As Button
    Friend WithEvents btn_ICMS_IPIRedim As Button
    Friend WithEvents btn_ContribuicaoRedim As Button
    Friend WithEvents btn_SintegraRedim As Button
    Friend WithEvents Timer1 As Timer
End Class
