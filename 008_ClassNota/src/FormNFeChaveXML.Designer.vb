<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormNFeChaveXML
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LabelChave = New System.Windows.Forms.Label()
        Me.TextBoxChave = New System.Windows.Forms.TextBox()
        Me.LabelDataEmissao = New System.Windows.Forms.Label()
        Me.TEditDataEmissao = New ZenreRa.TEditData(Me.components)
        Me.ButtonXML = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.LabelChave.AutoSize = True
        Me.LabelChave.Location = New System.Drawing.Point(12, 15)
        Me.LabelChave.Text = "Chave de Acesso"
        Me.TextBoxChave.Location = New System.Drawing.Point(110, 12)
        Me.TextBoxChave.MaxLength = 44
        Me.TextBoxChave.Name = "TextBoxChave"
        Me.TextBoxChave.Size = New System.Drawing.Size(300, 20)
        Me.TextBoxChave.TabIndex = 0
        Me.LabelDataEmissao.AutoSize = True
        Me.LabelDataEmissao.Location = New System.Drawing.Point(12, 41)
        Me.LabelDataEmissao.Text = "Data de Emissão"
        Me.TEditDataEmissao.InputType = ZenreRa.TEditData._ITipo.Data
        Me.TEditDataEmissao.Location = New System.Drawing.Point(110, 38)
        Me.TEditDataEmissao.MaxLength = 10
        Me.TEditDataEmissao.Name = "TEditDataEmissao"
        Me.TEditDataEmissao.Size = New System.Drawing.Size(80, 20)
        Me.TEditDataEmissao.TabIndex = 1
        Me.ButtonXML.Location = New System.Drawing.Point(254, 66)
        Me.ButtonXML.Name = "ButtonXML"
        Me.ButtonXML.Size = New System.Drawing.Size(75, 23)
        Me.ButtonXML.TabIndex = 2
        Me.ButtonXML.Text = "XML..."
        Me.ButtonOK.Location = New System.Drawing.Point(335, 66)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 3
        Me.ButtonOK.Text = "OK"
        Me.ClientSize = New System.Drawing.Size(424, 101)
        Me.Controls.Add(Me.LabelChave)
        Me.Controls.Add(Me.TextBoxChave)
        Me.Controls.Add(Me.LabelDataEmissao)
        Me.Controls.Add(Me.TEditDataEmissao)
        Me.Controls.Add(Me.ButtonXML)
        Me.Controls.Add(Me.ButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FormNFeChaveXML"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "NF-e Referenciada"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents LabelChave As System.Windows.Forms.Label
    Public WithEvents TextBoxChave As System.Windows.Forms.TextBox
    Friend WithEvents LabelDataEmissao As System.Windows.Forms.Label
    Public WithEvents TEditDataEmissao As ZenreRa.TEditData
    Friend WithEvents ButtonXML As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
End Class
