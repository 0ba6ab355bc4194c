<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormBMPO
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBMPO))
        Me.txt_Ano = New System.Windows.Forms.TextBox()
        Me.F9 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.F12 = New System.Windows.Forms.Button()
        Me.gp_Mes = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cb_Mes = New System.Windows.Forms.ComboBox()
        Me.gp_BMPO = New System.Windows.Forms.GroupBox()
        Me.rb_Completo = New System.Windows.Forms.RadioButton()
        Me.rb_Mensal = New System.Windows.Forms.RadioButton()
        Me.rb_Aquisicoes = New System.Windows.Forms.RadioButton()
        Me.gp_Periodo = New System.Windows.Forms.GroupBox()
        Me.rb_Anual = New System.Windows.Forms.RadioButton()
        Me.rb_Quarto = New System.Windows.Forms.RadioButton()
        Me.rb_Terceiro = New System.Windows.Forms.RadioButton()
        Me.rb_Segundo = New System.Windows.Forms.RadioButton()
        Me.rb_Primeiro = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.gp_Mes.SuspendLayout()
        Me.gp_BMPO.SuspendLayout()
        Me.gp_Periodo.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_Ano
        '
        Me.txt_Ano.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Ano.Location = New System.Drawing.Point(244, 223)
        Me.txt_Ano.Name = "txt_Ano"
        Me.txt_Ano.Size = New System.Drawing.Size(126, 22)
        Me.txt_Ano.TabIndex = 4
        '
        'F9
        '
        Me.F9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9.Image = CType(resources.GetObject("F9.Image"), System.Drawing.Image)
        Me.F9.Location = New System.Drawing.Point(182, 275)
        Me.F9.Name = "F9"
        Me.F9.Size = New System.Drawing.Size(75, 36)
        Me.F9.TabIndex = 5
        Me.F9.Text = "F9"
        Me.F9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(167, 226)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Exercício"
        '
        'F12
        '
        Me.F12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12.Image = CType(resources.GetObject("F12.Image"), System.Drawing.Image)
        Me.F12.Location = New System.Drawing.Point(279, 275)
        Me.F12.Name = "F12"
        Me.F12.Size = New System.Drawing.Size(75, 35)
        Me.F12.TabIndex = 6
        Me.F12.Text = "F12"
        Me.F12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12.UseVisualStyleBackColor = True
        '
        'gp_Mes
        '
        Me.gp_Mes.Controls.Add(Me.Label2)
        Me.gp_Mes.Controls.Add(Me.cb_Mes)
        Me.gp_Mes.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gp_Mes.Location = New System.Drawing.Point(193, 128)
        Me.gp_Mes.Name = "gp_Mes"
        Me.gp_Mes.Size = New System.Drawing.Size(317, 89)
        Me.gp_Mes.TabIndex = 2
        Me.gp_Mes.TabStop = False
        Me.gp_Mes.Text = "Mensal"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(36, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Mês"
        '
        'cb_Mes
        '
        Me.cb_Mes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Mes.FormattingEnabled = True
        Me.cb_Mes.Location = New System.Drawing.Point(78, 35)
        Me.cb_Mes.Name = "cb_Mes"
        Me.cb_Mes.Size = New System.Drawing.Size(208, 24)
        Me.cb_Mes.TabIndex = 1
        '
        'gp_BMPO
        '
        Me.gp_BMPO.Controls.Add(Me.rb_Completo)
        Me.gp_BMPO.Controls.Add(Me.rb_Mensal)
        Me.gp_BMPO.Controls.Add(Me.rb_Aquisicoes)
        Me.gp_BMPO.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gp_BMPO.Location = New System.Drawing.Point(22, 26)
        Me.gp_BMPO.Name = "gp_BMPO"
        Me.gp_BMPO.Size = New System.Drawing.Size(165, 191)
        Me.gp_BMPO.TabIndex = 0
        Me.gp_BMPO.TabStop = False
        Me.gp_BMPO.Text = "Relatórios"
        '
        'rb_Completo
        '
        Me.rb_Completo.AutoSize = True
        Me.rb_Completo.Location = New System.Drawing.Point(16, 58)
        Me.rb_Completo.Name = "rb_Completo"
        Me.rb_Completo.Size = New System.Drawing.Size(130, 20)
        Me.rb_Completo.TabIndex = 0
        Me.rb_Completo.TabStop = True
        Me.rb_Completo.Text = "BMPO Completo"
        Me.rb_Completo.UseVisualStyleBackColor = True
        '
        'rb_Mensal
        '
        Me.rb_Mensal.AutoSize = True
        Me.rb_Mensal.Location = New System.Drawing.Point(16, 126)
        Me.rb_Mensal.Name = "rb_Mensal"
        Me.rb_Mensal.Size = New System.Drawing.Size(112, 20)
        Me.rb_Mensal.TabIndex = 2
        Me.rb_Mensal.TabStop = True
        Me.rb_Mensal.Text = "BSPO Mensal"
        Me.rb_Mensal.UseVisualStyleBackColor = True
        '
        'rb_Aquisicoes
        '
        Me.rb_Aquisicoes.AutoSize = True
        Me.rb_Aquisicoes.Location = New System.Drawing.Point(16, 92)
        Me.rb_Aquisicoes.Name = "rb_Aquisicoes"
        Me.rb_Aquisicoes.Size = New System.Drawing.Size(135, 20)
        Me.rb_Aquisicoes.TabIndex = 1
        Me.rb_Aquisicoes.TabStop = True
        Me.rb_Aquisicoes.Text = "BSPO Aquisições"
        Me.rb_Aquisicoes.UseVisualStyleBackColor = True
        '
        'gp_Periodo
        '
        Me.gp_Periodo.Controls.Add(Me.rb_Anual)
        Me.gp_Periodo.Controls.Add(Me.rb_Quarto)
        Me.gp_Periodo.Controls.Add(Me.rb_Terceiro)
        Me.gp_Periodo.Controls.Add(Me.rb_Segundo)
        Me.gp_Periodo.Controls.Add(Me.rb_Primeiro)
        Me.gp_Periodo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gp_Periodo.Location = New System.Drawing.Point(193, 26)
        Me.gp_Periodo.Name = "gp_Periodo"
        Me.gp_Periodo.Size = New System.Drawing.Size(317, 96)
        Me.gp_Periodo.TabIndex = 1
        Me.gp_Periodo.TabStop = False
        Me.gp_Periodo.Text = "Trimestral"
        '
        'rb_Anual
        '
        Me.rb_Anual.AutoSize = True
        Me.rb_Anual.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_Anual.Location = New System.Drawing.Point(177, 63)
        Me.rb_Anual.Name = "rb_Anual"
        Me.rb_Anual.Size = New System.Drawing.Size(63, 20)
        Me.rb_Anual.TabIndex = 4
        Me.rb_Anual.TabStop = True
        Me.rb_Anual.Text = "Anual"
        Me.rb_Anual.UseVisualStyleBackColor = True
        '
        'rb_Quarto
        '
        Me.rb_Quarto.AutoSize = True
        Me.rb_Quarto.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_Quarto.Location = New System.Drawing.Point(65, 63)
        Me.rb_Quarto.Name = "rb_Quarto"
        Me.rb_Quarto.Size = New System.Drawing.Size(69, 20)
        Me.rb_Quarto.TabIndex = 3
        Me.rb_Quarto.TabStop = True
        Me.rb_Quarto.Text = "Quarto"
        Me.rb_Quarto.UseVisualStyleBackColor = True
        '
        'rb_Terceiro
        '
        Me.rb_Terceiro.AutoSize = True
        Me.rb_Terceiro.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_Terceiro.Location = New System.Drawing.Point(216, 34)
        Me.rb_Terceiro.Name = "rb_Terceiro"
        Me.rb_Terceiro.Size = New System.Drawing.Size(78, 20)
        Me.rb_Terceiro.TabIndex = 2
        Me.rb_Terceiro.TabStop = True
        Me.rb_Terceiro.Text = "Terceiro"
        Me.rb_Terceiro.UseVisualStyleBackColor = True
        '
        'rb_Segundo
        '
        Me.rb_Segundo.AutoSize = True
        Me.rb_Segundo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_Segundo.Location = New System.Drawing.Point(117, 34)
        Me.rb_Segundo.Name = "rb_Segundo"
        Me.rb_Segundo.Size = New System.Drawing.Size(83, 20)
        Me.rb_Segundo.TabIndex = 1
        Me.rb_Segundo.TabStop = True
        Me.rb_Segundo.Text = "Segundo"
        Me.rb_Segundo.UseVisualStyleBackColor = True
        '
        'rb_Primeiro
        '
        Me.rb_Primeiro.AutoSize = True
        Me.rb_Primeiro.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_Primeiro.Location = New System.Drawing.Point(22, 34)
        Me.rb_Primeiro.Name = "rb_Primeiro"
        Me.rb_Primeiro.Size = New System.Drawing.Size(81, 20)
        Me.rb_Primeiro.TabIndex = 0
        Me.rb_Primeiro.TabStop = True
        Me.rb_Primeiro.Text = "Primeiro"
        Me.rb_Primeiro.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 319)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(523, 2)
        Me.Label3.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(523, 2)
        Me.Label4.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(530, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 313)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Label5"
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(7, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(2, 312)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Label6"
        '
        'FormBMPO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(537, 326)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txt_Ano)
        Me.Controls.Add(Me.F9)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.F12)
        Me.Controls.Add(Me.gp_Mes)
        Me.Controls.Add(Me.gp_BMPO)
        Me.Controls.Add(Me.gp_Periodo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "FormBMPO"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Período"
        Me.gp_Mes.ResumeLayout(False)
        Me.gp_Mes.PerformLayout()
        Me.gp_BMPO.ResumeLayout(False)
        Me.gp_BMPO.PerformLayout()
        Me.gp_Periodo.ResumeLayout(False)
        Me.gp_Periodo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_Ano As TextBox
    Friend WithEvents F9 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents F12 As Button
    Private WithEvents gp_Mes As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cb_Mes As ComboBox
    Friend WithEvents gp_BMPO As GroupBox
    Friend WithEvents rb_Mensal As RadioButton
    Friend WithEvents rb_Aquisicoes As RadioButton
    Friend WithEvents gp_Periodo As GroupBox
    Friend WithEvents rb_Anual As RadioButton
    Friend WithEvents rb_Quarto As RadioButton
    Friend WithEvents rb_Terceiro As RadioButton
    Friend WithEvents rb_Segundo As RadioButton
    Friend WithEvents rb_Primeiro As RadioButton
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents rb_Completo As RadioButton
End Class
