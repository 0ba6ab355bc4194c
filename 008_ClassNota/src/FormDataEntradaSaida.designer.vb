<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDataEntradaSaida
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
        Me.TEditDataEntradaSaida = New ZenreRa.TEditData(Me.components)
        Me.SuspendLayout()
        '
        'TEditDataEntradaSaida
        '
        Me.TEditDataEntradaSaida.InputType = ZenreRa.TEditData._ITipo.Data
        Me.TEditDataEntradaSaida.Location = New System.Drawing.Point(57, 20)
        Me.TEditDataEntradaSaida.MaxLength = 10
        Me.TEditDataEntradaSaida.Name = "TEditDataEntradaSaida"
        Me.TEditDataEntradaSaida.Size = New System.Drawing.Size(80, 20)
        Me.TEditDataEntradaSaida.TabIndex = 0
        Me.TEditDataEntradaSaida.Text = "__/__/____"
        Me.TEditDataEntradaSaida.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'FormDataEntradaSaida
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(195, 60)
        Me.Controls.Add(Me.TEditDataEntradaSaida)
        Me.Name = "FormDataEntradaSaida"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TEditDataEntradaSaida As ZenreRa.TEditData
End Class
