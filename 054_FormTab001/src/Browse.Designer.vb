<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Browse
    Inherits System.Windows.Forms.Form

    Friend WithEvents PesquisaDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    'form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'required by the windows form designer
    Private components As System.ComponentModel.IContainer

    'note: the following procedure is required by the windows form designer
    'it can be modified using the windows form designer.  
    'do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PesquisaDataGridView = New System.Windows.Forms.DataGridView()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PesquisaDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PesquisaDataGridView
        '
        Me.PesquisaDataGridView.AllowUserToAddRows = False
        Me.PesquisaDataGridView.AllowUserToDeleteRows = False
        Me.PesquisaDataGridView.AllowUserToResizeColumns = False
        Me.PesquisaDataGridView.AllowUserToResizeRows = False
        Me.PesquisaDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PesquisaDataGridView.BackgroundColor = System.Drawing.SystemColors.Control
        Me.PesquisaDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PesquisaDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PesquisaDataGridView.Location = New System.Drawing.Point(0, 1)
        Me.PesquisaDataGridView.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.PesquisaDataGridView.MultiSelect = False
        Me.PesquisaDataGridView.Name = "PesquisaDataGridView"
        Me.PesquisaDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PesquisaDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.PesquisaDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PesquisaDataGridView.Size = New System.Drawing.Size(594, 224)
        Me.PesquisaDataGridView.TabIndex = 0
        '
        'Timer1
        '
        '
        'Browse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(594, 226)
        Me.ControlBox = False
        Me.Controls.Add(Me.PesquisaDataGridView)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "Browse"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa"
        CType(Me.PesquisaDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
