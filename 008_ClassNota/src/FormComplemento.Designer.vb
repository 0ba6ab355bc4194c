<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormComplemento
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
        Me.LabelDespesas = New System.Windows.Forms.Label()
        Me.TEditDespesas = New ZenreRa.TEdit(Me.components)
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.LabelDespesas.AutoSize = True
        Me.LabelDespesas.Location = New System.Drawing.Point(12, 15)
        Me.LabelDespesas.Name = "LabelDespesas"
        Me.LabelDespesas.Text = "Despesas Acessórias"
        Me.TEditDespesas.InputType = ZenreRa.TEdit._ITipo.Decimal
        Me.TEditDespesas.Location = New System.Drawing.Point(130, 12)
        Me.TEditDespesas.Name = "TEditDespesas"
        Me.TEditDespesas.Size = New System.Drawing.Size(100, 20)
        Me.TEditDespesas.TabIndex = 0
        Me.ButtonOK.Location = New System.Drawing.Point(155, 42)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "OK"
        Me.AcceptButton = Me.ButtonOK
        Me.ClientSize = New System.Drawing.Size(244, 77)
        Me.Controls.Add(Me.LabelDespesas)
        Me.Controls.Add(Me.TEditDespesas)
        Me.Controls.Add(Me.ButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "FormComplemento"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Complemento da NF-e"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents LabelDespesas As System.Windows.Forms.Label
    Friend WithEvents TEditDespesas As ZenreRa.TEdit
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
End Class
