<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPremio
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPremio))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LabelCliente = New System.Windows.Forms.Label()
        Me.LabelConsumidor = New System.Windows.Forms.Label()
        Me.LabelPremicao = New System.Windows.Forms.Label()
        Me.LabelMsg = New System.Windows.Forms.Label()
        Me.PremioDataGridView = New System.Windows.Forms.DataGridView()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        CType(Me.PremioDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(394, 2)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 398)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(394, 2)
        Me.Label2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 345)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(394, 2)
        Me.Label3.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(6, 154)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(394, 2)
        Me.Label4.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(6, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 395)
        Me.Label5.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(400, 5)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(2, 395)
        Me.Label6.TabIndex = 5
        '
        'LabelCliente
        '
        Me.LabelCliente.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelCliente.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelCliente.Location = New System.Drawing.Point(14, 53)
        Me.LabelCliente.Name = "LabelCliente"
        Me.LabelCliente.Size = New System.Drawing.Size(380, 21)
        Me.LabelCliente.TabIndex = 6
        Me.LabelCliente.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelConsumidor
        '
        Me.LabelConsumidor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelConsumidor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelConsumidor.Location = New System.Drawing.Point(14, 85)
        Me.LabelConsumidor.Name = "LabelConsumidor"
        Me.LabelConsumidor.Size = New System.Drawing.Size(380, 24)
        Me.LabelConsumidor.TabIndex = 7
        Me.LabelConsumidor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelPremicao
        '
        Me.LabelPremicao.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPremicao.ForeColor = System.Drawing.Color.Black
        Me.LabelPremicao.Location = New System.Drawing.Point(14, 13)
        Me.LabelPremicao.Name = "LabelPremicao"
        Me.LabelPremicao.Size = New System.Drawing.Size(380, 31)
        Me.LabelPremicao.TabIndex = 8
        Me.LabelPremicao.Text = "Premiação"
        Me.LabelPremicao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelMsg
        '
        Me.LabelMsg.ForeColor = System.Drawing.Color.Black
        Me.LabelMsg.Location = New System.Drawing.Point(14, 120)
        Me.LabelMsg.Name = "LabelMsg"
        Me.LabelMsg.Size = New System.Drawing.Size(380, 27)
        Me.LabelMsg.TabIndex = 9
        Me.LabelMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PremioDataGridView
        '
        Me.PremioDataGridView.AllowUserToAddRows = False
        Me.PremioDataGridView.AllowUserToDeleteRows = False
        Me.PremioDataGridView.AllowUserToResizeRows = False
        Me.PremioDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.PremioDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PremioDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PremioDataGridView.Location = New System.Drawing.Point(13, 159)
        Me.PremioDataGridView.MultiSelect = False
        Me.PremioDataGridView.Name = "PremioDataGridView"
        Me.PremioDataGridView.RowHeadersVisible = False
        Me.PremioDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PremioDataGridView.Size = New System.Drawing.Size(381, 180)
        Me.PremioDataGridView.TabIndex = 10
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(128, 357)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 33)
        Me.F9Button.TabIndex = 11
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(209, 357)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 33)
        Me.F12Button.TabIndex = 12
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'FormPremio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(407, 405)
        Me.ControlBox = False
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.PremioDataGridView)
        Me.Controls.Add(Me.LabelMsg)
        Me.Controls.Add(Me.LabelPremicao)
        Me.Controls.Add(Me.LabelConsumidor)
        Me.Controls.Add(Me.LabelCliente)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormPremio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Prêmio"
        CType(Me.PremioDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents LabelCliente As Label
    Friend WithEvents LabelConsumidor As Label
    Friend WithEvents LabelPremicao As Label
    Friend WithEvents LabelMsg As Label
    Friend WithEvents PremioDataGridView As DataGridView
    Friend WithEvents F9Button As Button
    Friend WithEvents F12Button As Button
End Class
