<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDatPgt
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
        Me.htLinha = New System.Windows.Forms.Label()
        Me.hbLinha = New System.Windows.Forms.Label()
        Me.vlLinha = New System.Windows.Forms.Label()
        Me.vmLinha = New System.Windows.Forms.Label()
        Me.vrLinha = New System.Windows.Forms.Label()
        Me.vencTitLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.maskVencTit = New System.Windows.Forms.MaskedTextBox()
        Me.maskProFec = New System.Windows.Forms.MaskedTextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'htLinha
        '
        Me.htLinha.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.htLinha.Location = New System.Drawing.Point(12, 9)
        Me.htLinha.Name = "htLinha"
        Me.htLinha.Size = New System.Drawing.Size(357, 2)
        Me.htLinha.TabIndex = 0
        '
        'hbLinha
        '
        Me.hbLinha.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.hbLinha.Location = New System.Drawing.Point(12, 114)
        Me.hbLinha.Name = "hbLinha"
        Me.hbLinha.Size = New System.Drawing.Size(357, 2)
        Me.hbLinha.TabIndex = 1
        '
        'vlLinha
        '
        Me.vlLinha.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.vlLinha.Location = New System.Drawing.Point(12, 10)
        Me.vlLinha.Name = "vlLinha"
        Me.vlLinha.Size = New System.Drawing.Size(2, 106)
        Me.vlLinha.TabIndex = 2
        '
        'vmLinha
        '
        Me.vmLinha.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.vmLinha.Location = New System.Drawing.Point(191, 9)
        Me.vmLinha.Name = "vmLinha"
        Me.vmLinha.Size = New System.Drawing.Size(2, 106)
        Me.vmLinha.TabIndex = 3
        '
        'vrLinha
        '
        Me.vrLinha.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.vrLinha.Location = New System.Drawing.Point(367, 10)
        Me.vrLinha.Name = "vrLinha"
        Me.vrLinha.Size = New System.Drawing.Size(2, 106)
        Me.vrLinha.TabIndex = 4
        '
        'vencTitLabel
        '
        Me.vencTitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.vencTitLabel.ForeColor = System.Drawing.Color.Maroon
        Me.vencTitLabel.Location = New System.Drawing.Point(20, 17)
        Me.vencTitLabel.Name = "vencTitLabel"
        Me.vencTitLabel.Size = New System.Drawing.Size(165, 53)
        Me.vencTitLabel.TabIndex = 5
        Me.vencTitLabel.Text = "Vencimento do Título"
        Me.vencTitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.vencTitLabel.UseCompatibleTextRendering = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Maroon
        Me.Label4.Location = New System.Drawing.Point(199, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(165, 53)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Próximo Fechamento"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label4.UseCompatibleTextRendering = True
        '
        'maskVencTit
        '
        Me.maskVencTit.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.maskVencTit.HidePromptOnLeave = True
        Me.maskVencTit.Location = New System.Drawing.Point(47, 77)
        Me.maskVencTit.Mask = "00/00/0000"
        Me.maskVencTit.Name = "maskVencTit"
        Me.maskVencTit.ResetOnSpace = False
        Me.maskVencTit.Size = New System.Drawing.Size(99, 26)
        Me.maskVencTit.TabIndex = 7
        Me.maskVencTit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.maskVencTit.ValidatingType = GetType(Date)
        '
        'maskProFec
        '
        Me.maskProFec.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.maskProFec.Location = New System.Drawing.Point(230, 77)
        Me.maskProFec.Mask = "00/00/0000"
        Me.maskProFec.Name = "maskProFec"
        Me.maskProFec.Size = New System.Drawing.Size(99, 26)
        Me.maskProFec.TabIndex = 8
        Me.maskProFec.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.maskProFec.ValidatingType = GetType(Date)
        '
        'Timer1
        '
        '
        'FormDatPgt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(379, 125)
        Me.Controls.Add(Me.maskProFec)
        Me.Controls.Add(Me.maskVencTit)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.vencTitLabel)
        Me.Controls.Add(Me.vrLinha)
        Me.Controls.Add(Me.vmLinha)
        Me.Controls.Add(Me.vlLinha)
        Me.Controls.Add(Me.hbLinha)
        Me.Controls.Add(Me.htLinha)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "FormDatPgt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FormDatPgt"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents htLinha As Label
    Friend WithEvents hbLinha As Label
    Friend WithEvents vlLinha As Label
    Friend WithEvents vmLinha As Label
    Friend WithEvents vrLinha As Label
    Friend WithEvents vencTitLabel As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents maskVencTit As MaskedTextBox
    Friend WithEvents maskProFec As MaskedTextBox
    Friend WithEvents Timer1 As Timer
End Class
