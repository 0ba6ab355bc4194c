Partial Public Class FormVALNEVIK

    'Form overrides dispose to clean up the component list.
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.EnvioTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TempoTimer = New System.Windows.Forms.Timer(Me.components)
        Me.IntegracaoTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ValnevikNotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ConfiguraçãoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BancoDeDadosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelatórioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VersãoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SairToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.HoraLabel = New System.Windows.Forms.Label()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.EcommerceLabel = New System.Windows.Forms.Label()
        Me.InfoRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'EnvioTimer
        '
        Me.EnvioTimer.Interval = 100
        '
        'TempoTimer
        '
        Me.TempoTimer.Interval = 1000
        '
        'IntegracaoTimer
        '
        Me.IntegracaoTimer.Interval = 100
        '
        'ValnevikNotifyIcon
        '
        Me.ValnevikNotifyIcon.Icon = Me.Icon
        Me.ValnevikNotifyIcon.Text = "VALNEVIK"
        Me.ValnevikNotifyIcon.Visible = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfiguraçãoToolStripMenuItem, Me.RelatórioToolStripMenuItem, Me.VersãoToolStripMenuItem, Me.SairToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(484, 24)
        '
        'ConfiguraçãoToolStripMenuItem
        '
        Me.ConfiguraçãoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BancoDeDadosToolStripMenuItem})
        Me.ConfiguraçãoToolStripMenuItem.Name = "ConfiguraçãoToolStripMenuItem"
        Me.ConfiguraçãoToolStripMenuItem.Text = "Configuração"
        '
        'BancoDeDadosToolStripMenuItem
        '
        Me.BancoDeDadosToolStripMenuItem.Name = "BancoDeDadosToolStripMenuItem"
        Me.BancoDeDadosToolStripMenuItem.Text = "Banco de Dados"
        '
        'RelatórioToolStripMenuItem
        '
        Me.RelatórioToolStripMenuItem.Name = "RelatórioToolStripMenuItem"
        Me.RelatórioToolStripMenuItem.Text = "Relatório"
        '
        'VersãoToolStripMenuItem
        '
        Me.VersãoToolStripMenuItem.Name = "VersãoToolStripMenuItem"
        Me.VersãoToolStripMenuItem.Text = "Versão"
        '
        'SairToolStripMenuItem
        '
        Me.SairToolStripMenuItem.Name = "SairToolStripMenuItem"
        Me.SairToolStripMenuItem.Text = "Sair"
        '
        'Label1 .. Label5
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 32)
        Me.Label1.Text = "Envio de Dados"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 56)
        Me.Label2.Text = "Mensagens"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(340, 32)
        Me.Label3.Text = "Hora:"
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 290)
        Me.Label4.Text = "Informação:"
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 314)
        Me.Label5.Text = "e-Commerce:"
        '
        'HoraLabel
        '
        Me.HoraLabel.AutoSize = True
        Me.HoraLabel.Location = New System.Drawing.Point(390, 32)
        Me.HoraLabel.Name = "HoraLabel"
        '
        'InfoRichTextBox
        '
        Me.InfoRichTextBox.Location = New System.Drawing.Point(12, 76)
        Me.InfoRichTextBox.Name = "InfoRichTextBox"
        Me.InfoRichTextBox.ReadOnly = True
        Me.InfoRichTextBox.Size = New System.Drawing.Size(460, 206)
        '
        'InfoLabel
        '
        Me.InfoLabel.Location = New System.Drawing.Point(100, 290)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(372, 18)
        '
        'EcommerceLabel
        '
        Me.EcommerceLabel.Location = New System.Drawing.Point(100, 314)
        Me.EcommerceLabel.Name = "EcommerceLabel"
        Me.EcommerceLabel.Size = New System.Drawing.Size(372, 18)
        '
        'FormVALNEVIK
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 341)
        Me.Controls.Add(Me.InfoRichTextBox)
        Me.Controls.Add(Me.EcommerceLabel)
        Me.Controls.Add(Me.InfoLabel)
        Me.Controls.Add(Me.HoraLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "FormVALNEVIK"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VALNEVIK"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
        AddHandler Me.BancoDeDadosToolStripMenuItem.Click, AddressOf BancoDeDadosToolStripMenuItem_Click
        AddHandler Me.VersãoToolStripMenuItem.Click, AddressOf VersãoToolStripMenuItem_Click
        AddHandler Me.ValnevikNotifyIcon.MouseDoubleClick, AddressOf ValnevikNotifyIcon_MouseDoubleClick_1
    End Sub

End Class
