<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGerarPreco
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
    'Pode ser modificado utilizando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormGerarPreco))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.gpb1 = New System.Windows.Forms.GroupBox()
        Me.rdArqTxt = New System.Windows.Forms.RadioButton()
        Me.rdBancoDeDados = New System.Windows.Forms.RadioButton()
        Me.btn_Gerar = New System.Windows.Forms.Button()
        Me.cb_Loja = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.gpb1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.gpb1)
        Me.Panel1.Controls.Add(Me.btn_Gerar)
        Me.Panel1.Controls.Add(Me.cb_Loja)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(12, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(399, 204)
        Me.Panel1.TabIndex = 1
        '
        'gpb1
        '
        Me.gpb1.Controls.Add(Me.rdArqTxt)
        Me.gpb1.Controls.Add(Me.rdBancoDeDados)
        Me.gpb1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpb1.Location = New System.Drawing.Point(73, 3)
        Me.gpb1.Name = "gpb1"
        Me.gpb1.Size = New System.Drawing.Size(292, 94)
        Me.gpb1.TabIndex = 6
        Me.gpb1.TabStop = False
        Me.gpb1.Text = "Opções"
        '
        'rdArqTxt
        '
        Me.rdArqTxt.AutoSize = True
        Me.rdArqTxt.Location = New System.Drawing.Point(6, 25)
        Me.rdArqTxt.Name = "rdArqTxt"
        Me.rdArqTxt.Size = New System.Drawing.Size(115, 23)
        Me.rdArqTxt.TabIndex = 1
        Me.rdArqTxt.TabStop = True
        Me.rdArqTxt.Text = "Arquivo Txt"
        Me.rdArqTxt.UseVisualStyleBackColor = True
        '
        'rdBancoDeDados
        '
        Me.rdBancoDeDados.AutoSize = True
        Me.rdBancoDeDados.Location = New System.Drawing.Point(6, 54)
        Me.rdBancoDeDados.Name = "rdBancoDeDados"
        Me.rdBancoDeDados.Size = New System.Drawing.Size(154, 23)
        Me.rdBancoDeDados.TabIndex = 0
        Me.rdBancoDeDados.TabStop = True
        Me.rdBancoDeDados.Text = "Banco de Dados"
        Me.rdBancoDeDados.UseVisualStyleBackColor = True
        '
        'btn_Gerar
        '
        Me.btn_Gerar.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Gerar.Image = CType(resources.GetObject("btn_Gerar.Image"), System.Drawing.Image)
        Me.btn_Gerar.Location = New System.Drawing.Point(147, 152)
        Me.btn_Gerar.Name = "btn_Gerar"
        Me.btn_Gerar.Size = New System.Drawing.Size(111, 38)
        Me.btn_Gerar.TabIndex = 4
        Me.btn_Gerar.Text = "Gerar"
        Me.btn_Gerar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Gerar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btn_Gerar.UseVisualStyleBackColor = True
        '
        'cb_Loja
        '
        Me.cb_Loja.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Loja.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_Loja.FormattingEnabled = True
        Me.cb_Loja.Location = New System.Drawing.Point(73, 110)
        Me.cb_Loja.Name = "cb_Loja"
        Me.cb_Loja.Size = New System.Drawing.Size(292, 27)
        Me.cb_Loja.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(15, 113)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 19)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Loja :"
        '
        'FormGerarPreco
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(422, 225)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "FormGerarPreco"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gerar Preço Produtos"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.gpb1.ResumeLayout(False)
        Me.gpb1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents gpb1 As GroupBox
    Friend WithEvents rdArqTxt As RadioButton
    Friend WithEvents rdBancoDeDados As RadioButton
    Friend WithEvents btn_Gerar As Button
    Friend WithEvents cb_Loja As ComboBox
    Friend WithEvents Label2 As Label
End Class
