<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDch001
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDch001))
        Me.HEMeio2Label = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.f7Button = New System.Windows.Forms.Button()
        Me.VisualizarListBox = New System.Windows.Forms.ListBox()
        Me.prtimp = New System.Windows.Forms.PrintPreviewDialog()
        Me.prtDoc = New System.Drawing.Printing.PrintDocument()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'HEMeio2Label
        '
        Me.HEMeio2Label.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HEMeio2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HEMeio2Label.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.HEMeio2Label.ForeColor = System.Drawing.Color.Red
        Me.HEMeio2Label.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.HEMeio2Label.Location = New System.Drawing.Point(5, 5)
        Me.HEMeio2Label.Name = "HEMeio2Label"
        Me.HEMeio2Label.Size = New System.Drawing.Size(3, 384)
        Me.HEMeio2Label.TabIndex = 43
        Me.HEMeio2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(762, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(3, 385)
        Me.Label1.TabIndex = 44
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(5, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(760, 3)
        Me.Label2.TabIndex = 45
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(5, 388)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(760, 3)
        Me.Label3.TabIndex = 46
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(5, 330)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(759, 3)
        Me.Label4.TabIndex = 47
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'f9Button
        '
        Me.f9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f9Button.Image = CType(resources.GetObject("f9Button.Image"), System.Drawing.Image)
        Me.f9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f9Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.f9Button.Location = New System.Drawing.Point(389, 343)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(83, 36)
        Me.f9Button.TabIndex = 49
        Me.f9Button.Text = "F9"
        Me.f9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f9Button.UseVisualStyleBackColor = True
        '
        'f7Button
        '
        Me.f7Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f7Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f7Button.Image = CType(resources.GetObject("f7Button.Image"), System.Drawing.Image)
        Me.f7Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f7Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.f7Button.Location = New System.Drawing.Point(284, 343)
        Me.f7Button.Name = "f7Button"
        Me.f7Button.Size = New System.Drawing.Size(83, 36)
        Me.f7Button.TabIndex = 48
        Me.f7Button.Text = "F7"
        Me.f7Button.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.f7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f7Button.UseVisualStyleBackColor = True
        '
        'VisualizarListBox
        '
        Me.VisualizarListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VisualizarListBox.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VisualizarListBox.FormattingEnabled = True
        Me.VisualizarListBox.ItemHeight = 18
        Me.VisualizarListBox.Location = New System.Drawing.Point(14, 18)
        Me.VisualizarListBox.Name = "VisualizarListBox"
        Me.VisualizarListBox.Size = New System.Drawing.Size(742, 292)
        Me.VisualizarListBox.TabIndex = 50
        '
        'prtimp
        '
        Me.prtimp.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.prtimp.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.prtimp.ClientSize = New System.Drawing.Size(400, 300)
        Me.prtimp.Enabled = True
        Me.prtimp.Icon = CType(resources.GetObject("prtimp.Icon"), System.Drawing.Icon)
        Me.prtimp.Name = "prtimp"
        Me.prtimp.Visible = False
        '
        'prtDoc
        '
        Me.prtDoc.OriginAtMargins = True
        '
        'FormDch001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(771, 396)
        Me.ControlBox = False
        Me.Controls.Add(Me.VisualizarListBox)
        Me.Controls.Add(Me.f9Button)
        Me.Controls.Add(Me.f7Button)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.HEMeio2Label)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(787, 404)
        Me.Name = "FormDch001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Extrato de Cheque"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents HEMeio2Label As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents f9Button As Button
    Friend WithEvents f7Button As Button
    Friend WithEvents VisualizarListBox As ListBox
    Friend WithEvents prtimp As PrintPreviewDialog
    Friend WithEvents prtDoc As Printing.PrintDocument
    Friend WithEvents Timer1 As Timer
End Class
