<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPbmItens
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPbmItens))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ProdutoDataGridView = New System.Windows.Forms.DataGridView()
        Me.TotalQtdLabel = New System.Windows.Forms.Label()
        Me.LiquidoLabel = New System.Windows.Forms.Label()
        Me.MsgLabel = New System.Windows.Forms.Label()
        Me.TotalVlrLabel = New System.Windows.Forms.Label()
        Me.TotalPerDescLabel = New System.Windows.Forms.Label()
        Me.TotalVlrDescLabel = New System.Windows.Forms.Label()
        Me.TotaisLabel = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.ItensLabel = New System.Windows.Forms.Label()
        Me.ItemLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TotalLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.VlrSubsidioLabel = New System.Windows.Forms.Label()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.LogoPbmPicBox = New System.Windows.Forms.PictureBox()
        Me.TotalFinalLabel = New System.Windows.Forms.Label()
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogoPbmPicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Name = "Label3"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Name = "Label6"
        '
        'ProdutoDataGridView
        '
        Me.ProdutoDataGridView.AllowUserToAddRows = False
        Me.ProdutoDataGridView.AllowUserToDeleteRows = False
        Me.ProdutoDataGridView.AllowUserToResizeRows = False
        resources.ApplyResources(Me.ProdutoDataGridView, "ProdutoDataGridView")
        Me.ProdutoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdutoDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProdutoDataGridView.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.ProdutoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ProdutoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.ProdutoDataGridView.GridColor = System.Drawing.Color.White
        Me.ProdutoDataGridView.MultiSelect = False
        Me.ProdutoDataGridView.Name = "ProdutoDataGridView"
        Me.ProdutoDataGridView.RowHeadersVisible = False
        Me.ProdutoDataGridView.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ProdutoDataGridView.StandardTab = True
        '
        'TotalQtdLabel
        '
        resources.ApplyResources(Me.TotalQtdLabel, "TotalQtdLabel")
        Me.TotalQtdLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TotalQtdLabel.ForeColor = System.Drawing.Color.MediumBlue
        Me.TotalQtdLabel.Name = "TotalQtdLabel"
        '
        'LiquidoLabel
        '
        resources.ApplyResources(Me.LiquidoLabel, "LiquidoLabel")
        Me.LiquidoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LiquidoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LiquidoLabel.Name = "LiquidoLabel"
        '
        'MsgLabel
        '
        resources.ApplyResources(Me.MsgLabel, "MsgLabel")
        Me.MsgLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MsgLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MsgLabel.Name = "MsgLabel"
        '
        'TotalVlrLabel
        '
        resources.ApplyResources(Me.TotalVlrLabel, "TotalVlrLabel")
        Me.TotalVlrLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TotalVlrLabel.Name = "TotalVlrLabel"
        '
        'TotalPerDescLabel
        '
        resources.ApplyResources(Me.TotalPerDescLabel, "TotalPerDescLabel")
        Me.TotalPerDescLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TotalPerDescLabel.ForeColor = System.Drawing.Color.MediumBlue
        Me.TotalPerDescLabel.Name = "TotalPerDescLabel"
        '
        'TotalVlrDescLabel
        '
        resources.ApplyResources(Me.TotalVlrDescLabel, "TotalVlrDescLabel")
        Me.TotalVlrDescLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TotalVlrDescLabel.Name = "TotalVlrDescLabel"
        '
        'TotaisLabel
        '
        resources.ApplyResources(Me.TotaisLabel, "TotaisLabel")
        Me.TotaisLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TotaisLabel.Name = "TotaisLabel"
        '
        'F12Button
        '
        resources.ApplyResources(Me.F12Button, "F12Button")
        Me.F12Button.Name = "F12Button"
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        resources.ApplyResources(Me.F9Button, "F9Button")
        Me.F9Button.Name = "F9Button"
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'ItensLabel
        '
        resources.ApplyResources(Me.ItensLabel, "ItensLabel")
        Me.ItensLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ItensLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.ItensLabel.Name = "ItensLabel"
        '
        'ItemLabel
        '
        resources.ApplyResources(Me.ItemLabel, "ItemLabel")
        Me.ItemLabel.Name = "ItemLabel"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Name = "Label10"
        '
        'TotalLabel
        '
        resources.ApplyResources(Me.TotalLabel, "TotalLabel")
        Me.TotalLabel.Name = "TotalLabel"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Name = "Label4"
        '
        'F5Button
        '
        resources.ApplyResources(Me.F5Button, "F5Button")
        Me.F5Button.Name = "F5Button"
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'VlrSubsidioLabel
        '
        resources.ApplyResources(Me.VlrSubsidioLabel, "VlrSubsidioLabel")
        Me.VlrSubsidioLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrSubsidioLabel.ForeColor = System.Drawing.Color.MediumBlue
        Me.VlrSubsidioLabel.Name = "VlrSubsidioLabel"
        '
        'F6Button
        '
        resources.ApplyResources(Me.F6Button, "F6Button")
        Me.F6Button.ForeColor = System.Drawing.Color.Black
        Me.F6Button.Name = "F6Button"
        Me.F6Button.UseCompatibleTextRendering = True
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'LogoPbmPicBox
        '
        resources.ApplyResources(Me.LogoPbmPicBox, "LogoPbmPicBox")
        Me.LogoPbmPicBox.Name = "LogoPbmPicBox"
        Me.LogoPbmPicBox.TabStop = False
        '
        'TotalFinalLabel
        '
        resources.ApplyResources(Me.TotalFinalLabel, "TotalFinalLabel")
        Me.TotalFinalLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TotalFinalLabel.ForeColor = System.Drawing.Color.MediumBlue
        Me.TotalFinalLabel.Name = "TotalFinalLabel"
        '
        'FormPbmItens
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TotalFinalLabel)
        Me.Controls.Add(Me.LogoPbmPicBox)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.VlrSubsidioLabel)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.LiquidoLabel)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ItemLabel)
        Me.Controls.Add(Me.ItensLabel)
        Me.Controls.Add(Me.ProdutoDataGridView)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TotalVlrDescLabel)
        Me.Controls.Add(Me.TotalPerDescLabel)
        Me.Controls.Add(Me.TotalVlrLabel)
        Me.Controls.Add(Me.TotalQtdLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TotaisLabel)
        Me.Controls.Add(Me.TotalLabel)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.MsgLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "FormPbmItens"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogoPbmPicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TotalQtdLabel As System.Windows.Forms.Label
    Friend WithEvents LiquidoLabel As System.Windows.Forms.Label
    Friend WithEvents MsgLabel As System.Windows.Forms.Label
    Friend WithEvents TotalVlrLabel As System.Windows.Forms.Label
    Friend WithEvents TotalPerDescLabel As System.Windows.Forms.Label
    Friend WithEvents TotalVlrDescLabel As System.Windows.Forms.Label
    Friend WithEvents TotaisLabel As System.Windows.Forms.Label
    Friend WithEvents ItensLabel As System.Windows.Forms.Label
    Friend WithEvents ItemLabel As System.Windows.Forms.Label
    Public WithEvents F9Button As System.Windows.Forms.Button
    Public WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents TotalLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents F5Button As System.Windows.Forms.Button
    Friend WithEvents VlrSubsidioLabel As System.Windows.Forms.Label
    Public WithEvents ProdutoDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents F6Button As System.Windows.Forms.Button
    Friend WithEvents LogoPbmPicBox As System.Windows.Forms.PictureBox
    Friend WithEvents TotalFinalLabel As System.Windows.Forms.Label
End Class
