<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormFor003
    Inherits System.Windows.Forms.Form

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFor003))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.AlvaraLabel = New System.Windows.Forms.Label()
        Me.LicencaLabel = New System.Windows.Forms.Label()
        Me.AutorizadoLabel = New System.Windows.Forms.Label()
        Me.RepresentanteLabel = New System.Windows.Forms.Label()
        Me.ResponsavelLabel = New System.Windows.Forms.Label()
        Me.ConselhoLabel = New System.Windows.Forms.Label()
        Me.AlvaraTextBox = New System.Windows.Forms.TextBox()
        Me.LicencaTextBox = New System.Windows.Forms.TextBox()
        Me.AutorizacaoTextBox = New System.Windows.Forms.TextBox()
        Me.RepresentanteTextBox = New System.Windows.Forms.TextBox()
        Me.ResponsavelTextBox = New System.Windows.Forms.TextBox()
        Me.conselhoTextBox = New System.Windows.Forms.TextBox()
        Me.UfComboBox = New System.Windows.Forms.ComboBox()
        Me.UfLabel = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 314)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(531, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(2, 314)
        Me.Label2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(527, 2)
        Me.Label3.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(6, 317)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(527, 2)
        Me.Label4.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(6, 264)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(527, 2)
        Me.Label5.TabIndex = 4
        '
        'AlvaraLabel
        '
        Me.AlvaraLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AlvaraLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlvaraLabel.Location = New System.Drawing.Point(13, 26)
        Me.AlvaraLabel.Name = "AlvaraLabel"
        Me.AlvaraLabel.Size = New System.Drawing.Size(199, 21)
        Me.AlvaraLabel.TabIndex = 5
        Me.AlvaraLabel.Text = "Alvará Sanitário Atualizado"
        Me.AlvaraLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LicencaLabel
        '
        Me.LicencaLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LicencaLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicencaLabel.Location = New System.Drawing.Point(12, 62)
        Me.LicencaLabel.Name = "LicencaLabel"
        Me.LicencaLabel.Size = New System.Drawing.Size(199, 21)
        Me.LicencaLabel.TabIndex = 6
        Me.LicencaLabel.Text = "Licença de Funcionamento"
        Me.LicencaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AutorizadoLabel
        '
        Me.AutorizadoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AutorizadoLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutorizadoLabel.Location = New System.Drawing.Point(13, 101)
        Me.AutorizadoLabel.Name = "AutorizadoLabel"
        Me.AutorizadoLabel.Size = New System.Drawing.Size(178, 21)
        Me.AutorizadoLabel.TabIndex = 7
        Me.AutorizadoLabel.Text = "Autorização Especial"
        Me.AutorizadoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RepresentanteLabel
        '
        Me.RepresentanteLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RepresentanteLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RepresentanteLabel.Location = New System.Drawing.Point(13, 141)
        Me.RepresentanteLabel.Name = "RepresentanteLabel"
        Me.RepresentanteLabel.Size = New System.Drawing.Size(178, 21)
        Me.RepresentanteLabel.TabIndex = 8
        Me.RepresentanteLabel.Text = "Representante Legal"
        Me.RepresentanteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ResponsavelLabel
        '
        Me.ResponsavelLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ResponsavelLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResponsavelLabel.Location = New System.Drawing.Point(13, 181)
        Me.ResponsavelLabel.Name = "ResponsavelLabel"
        Me.ResponsavelLabel.Size = New System.Drawing.Size(178, 21)
        Me.ResponsavelLabel.TabIndex = 9
        Me.ResponsavelLabel.Text = "Responsável Tecnico"
        Me.ResponsavelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ConselhoLabel
        '
        Me.ConselhoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ConselhoLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConselhoLabel.Location = New System.Drawing.Point(13, 218)
        Me.ConselhoLabel.Name = "ConselhoLabel"
        Me.ConselhoLabel.Size = New System.Drawing.Size(149, 21)
        Me.ConselhoLabel.TabIndex = 10
        Me.ConselhoLabel.Text = "Conselho Regional"
        Me.ConselhoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AlvaraTextBox
        '
        Me.AlvaraTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AlvaraTextBox.Location = New System.Drawing.Point(215, 23)
        Me.AlvaraTextBox.MaxLength = 15
        Me.AlvaraTextBox.Name = "AlvaraTextBox"
        Me.AlvaraTextBox.Size = New System.Drawing.Size(309, 26)
        Me.AlvaraTextBox.TabIndex = 0
        '
        'LicencaTextBox
        '
        Me.LicencaTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LicencaTextBox.Location = New System.Drawing.Point(215, 59)
        Me.LicencaTextBox.MaxLength = 15
        Me.LicencaTextBox.Name = "LicencaTextBox"
        Me.LicencaTextBox.Size = New System.Drawing.Size(308, 26)
        Me.LicencaTextBox.TabIndex = 1
        '
        'AutorizacaoTextBox
        '
        Me.AutorizacaoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AutorizacaoTextBox.Location = New System.Drawing.Point(216, 98)
        Me.AutorizacaoTextBox.MaxLength = 15
        Me.AutorizacaoTextBox.Name = "AutorizacaoTextBox"
        Me.AutorizacaoTextBox.Size = New System.Drawing.Size(308, 26)
        Me.AutorizacaoTextBox.TabIndex = 2
        '
        'RepresentanteTextBox
        '
        Me.RepresentanteTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RepresentanteTextBox.Location = New System.Drawing.Point(215, 138)
        Me.RepresentanteTextBox.MaxLength = 25
        Me.RepresentanteTextBox.Name = "RepresentanteTextBox"
        Me.RepresentanteTextBox.Size = New System.Drawing.Size(308, 26)
        Me.RepresentanteTextBox.TabIndex = 3
        '
        'ResponsavelTextBox
        '
        Me.ResponsavelTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResponsavelTextBox.Location = New System.Drawing.Point(215, 178)
        Me.ResponsavelTextBox.MaxLength = 25
        Me.ResponsavelTextBox.Name = "ResponsavelTextBox"
        Me.ResponsavelTextBox.Size = New System.Drawing.Size(308, 26)
        Me.ResponsavelTextBox.TabIndex = 4
        '
        'conselhoTextBox
        '
        Me.conselhoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.conselhoTextBox.Location = New System.Drawing.Point(176, 215)
        Me.conselhoTextBox.MaxLength = 8
        Me.conselhoTextBox.Name = "conselhoTextBox"
        Me.conselhoTextBox.Size = New System.Drawing.Size(123, 26)
        Me.conselhoTextBox.TabIndex = 5
        '
        'UfComboBox
        '
        Me.UfComboBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.UfComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.UfComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.UfComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UfComboBox.FormattingEnabled = True
        Me.UfComboBox.Location = New System.Drawing.Point(352, 215)
        Me.UfComboBox.Name = "UfComboBox"
        Me.UfComboBox.Size = New System.Drawing.Size(171, 27)
        Me.UfComboBox.TabIndex = 6
        '
        'UfLabel
        '
        Me.UfLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.UfLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UfLabel.Location = New System.Drawing.Point(315, 217)
        Me.UfLabel.Name = "UfLabel"
        Me.UfLabel.Size = New System.Drawing.Size(31, 23)
        Me.UfLabel.TabIndex = 18
        Me.UfLabel.Text = "UF"
        Me.UfLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(196, 270)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(65, 38)
        Me.F9Button.TabIndex = 7
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(270, 270)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(65, 38)
        Me.F12Button.TabIndex = 8
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'FormFor003
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(539, 324)
        Me.ControlBox = False
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.UfLabel)
        Me.Controls.Add(Me.UfComboBox)
        Me.Controls.Add(Me.conselhoTextBox)
        Me.Controls.Add(Me.ResponsavelTextBox)
        Me.Controls.Add(Me.RepresentanteTextBox)
        Me.Controls.Add(Me.AutorizacaoTextBox)
        Me.Controls.Add(Me.LicencaTextBox)
        Me.Controls.Add(Me.AlvaraTextBox)
        Me.Controls.Add(Me.ConselhoLabel)
        Me.Controls.Add(Me.ResponsavelLabel)
        Me.Controls.Add(Me.RepresentanteLabel)
        Me.Controls.Add(Me.AutorizadoLabel)
        Me.Controls.Add(Me.LicencaLabel)
        Me.Controls.Add(Me.AlvaraLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormFor003"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Detalhes do Fornecedor"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents AlvaraLabel As Label
    Friend WithEvents LicencaLabel As Label
    Friend WithEvents AutorizadoLabel As Label
    Friend WithEvents RepresentanteLabel As Label
    Friend WithEvents ResponsavelLabel As Label
    Friend WithEvents ConselhoLabel As Label
    Friend WithEvents AlvaraTextBox As TextBox
    Friend WithEvents LicencaTextBox As TextBox
    Friend WithEvents AutorizacaoTextBox As TextBox
    Friend WithEvents RepresentanteTextBox As TextBox
    Friend WithEvents ResponsavelTextBox As TextBox
    Friend WithEvents conselhoTextBox As TextBox
    Friend WithEvents UfComboBox As ComboBox
    Friend WithEvents UfLabel As Label
    Public WithEvents F9Button As Button
    Public WithEvents F12Button As Button
End Class
