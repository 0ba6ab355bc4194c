<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPSBuscarCliente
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPSBuscarCliente))
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.llblCadastrarCliente = New System.Windows.Forms.LinkLabel()
        Me.lblBeneficiario = New System.Windows.Forms.Label()
        Me.TextBoxBeneficiario = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'F12Button
        '
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(246, 159)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 38)
        Me.F12Button.TabIndex = 5
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(161, 159)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 38)
        Me.F9Button.TabIndex = 4
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'llblCadastrarCliente
        '
        Me.llblCadastrarCliente.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llblCadastrarCliente.AutoSize = True
        Me.llblCadastrarCliente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llblCadastrarCliente.Location = New System.Drawing.Point(341, 9)
        Me.llblCadastrarCliente.Name = "llblCadastrarCliente"
        Me.llblCadastrarCliente.Size = New System.Drawing.Size(130, 13)
        Me.llblCadastrarCliente.TabIndex = 6
        Me.llblCadastrarCliente.TabStop = True
        Me.llblCadastrarCliente.Text = "Cadastrar Cliente (F5)"
        '
        'lblBeneficiario
        '
        Me.lblBeneficiario.AutoSize = True
        Me.lblBeneficiario.Location = New System.Drawing.Point(12, 35)
        Me.lblBeneficiario.Name = "lblBeneficiario"
        Me.lblBeneficiario.Size = New System.Drawing.Size(108, 13)
        Me.lblBeneficiario.TabIndex = 0
        Me.lblBeneficiario.Text = "Cartão / Nome / CPF"
        '
        'TextBoxBeneficiario
        '
        Me.TextBoxBeneficiario.Location = New System.Drawing.Point(15, 51)
        Me.TextBoxBeneficiario.Name = "TextBoxBeneficiario"
        Me.TextBoxBeneficiario.Size = New System.Drawing.Size(456, 20)
        Me.TextBoxBeneficiario.TabIndex = 1
        '
        'FormPSBuscarCliente
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(483, 210)
        Me.Controls.Add(Me.TextBoxBeneficiario)
        Me.Controls.Add(Me.lblBeneficiario)
        Me.Controls.Add(Me.llblCadastrarCliente)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.MaximizeBox = False
        Me.Name = "FormPSBuscarCliente"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cliente"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents F12Button As System.Windows.Forms.Button
    Public WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents llblCadastrarCliente As System.Windows.Forms.LinkLabel
    Friend WithEvents lblBeneficiario As System.Windows.Forms.Label
    Friend WithEvents TextBoxBeneficiario As System.Windows.Forms.TextBox
End Class
