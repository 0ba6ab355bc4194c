<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSatExportarXMLs
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSatExportarXMLs))
        Me.TextBoxPathXMLs = New System.Windows.Forms.TextBox()
        Me.LinkLabelPathXMLs = New System.Windows.Forms.LinkLabel()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblMiddleLineBottom = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.ButtonF12 = New System.Windows.Forms.Button()
        Me.ButtonF9 = New System.Windows.Forms.Button()
        Me.DateTimePickerRef = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListBoxXMLs = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'TextBoxPathXMLs
        '
        Me.TextBoxPathXMLs.Location = New System.Drawing.Point(98, 27)
        Me.TextBoxPathXMLs.Name = "TextBoxPathXMLs"
        Me.TextBoxPathXMLs.Size = New System.Drawing.Size(360, 20)
        Me.TextBoxPathXMLs.TabIndex = 1
        '
        'LinkLabelPathXMLs
        '
        Me.LinkLabelPathXMLs.AutoSize = True
        Me.LinkLabelPathXMLs.Location = New System.Drawing.Point(18, 30)
        Me.LinkLabelPathXMLs.Name = "LinkLabelPathXMLs"
        Me.LinkLabelPathXMLs.Size = New System.Drawing.Size(59, 13)
        Me.LinkLabelPathXMLs.TabIndex = 0
        Me.LinkLabelPathXMLs.TabStop = True
        Me.LinkLabelPathXMLs.Text = "Path XMLs"
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(12, 15)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 338)
        Me.lblLeftLine.TabIndex = 6
        '
        'lblMiddleLineBottom
        '
        Me.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineBottom.Location = New System.Drawing.Point(12, 301)
        Me.lblMiddleLineBottom.Name = "lblMiddleLineBottom"
        Me.lblMiddleLineBottom.Size = New System.Drawing.Size(461, 2)
        Me.lblMiddleLineBottom.TabIndex = 9
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(13, 352)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(461, 2)
        Me.lblBottomLine.TabIndex = 10
        '
        'lblTopLine
        '
        Me.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopLine.Location = New System.Drawing.Point(12, 15)
        Me.lblTopLine.Name = "lblTopLine"
        Me.lblTopLine.Size = New System.Drawing.Size(461, 2)
        Me.lblTopLine.TabIndex = 7
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(473, 15)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(2, 337)
        Me.lblRightLine.TabIndex = 8
        '
        'ButtonF12
        '
        Me.ButtonF12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonF12.Image = CType(resources.GetObject("ButtonF12.Image"), System.Drawing.Image)
        Me.ButtonF12.Location = New System.Drawing.Point(247, 312)
        Me.ButtonF12.Name = "ButtonF12"
        Me.ButtonF12.Size = New System.Drawing.Size(75, 31)
        Me.ButtonF12.TabIndex = 6
        Me.ButtonF12.Text = "F12"
        Me.ButtonF12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonF12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonF12.UseVisualStyleBackColor = True
        '
        'ButtonF9
        '
        Me.ButtonF9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonF9.Image = CType(resources.GetObject("ButtonF9.Image"), System.Drawing.Image)
        Me.ButtonF9.Location = New System.Drawing.Point(162, 312)
        Me.ButtonF9.Name = "ButtonF9"
        Me.ButtonF9.Size = New System.Drawing.Size(75, 31)
        Me.ButtonF9.TabIndex = 5
        Me.ButtonF9.Text = "F9"
        Me.ButtonF9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonF9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonF9.UseVisualStyleBackColor = True
        '
        'DateTimePickerRef
        '
        Me.DateTimePickerRef.Location = New System.Drawing.Point(98, 53)
        Me.DateTimePickerRef.Name = "DateTimePickerRef"
        Me.DateTimePickerRef.Size = New System.Drawing.Size(79, 20)
        Me.DateTimePickerRef.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Dt Referência"
        '
        'ListBoxXMLs
        '
        Me.ListBoxXMLs.FormattingEnabled = True
        Me.ListBoxXMLs.Location = New System.Drawing.Point(21, 93)
        Me.ListBoxXMLs.Name = "ListBoxXMLs"
        Me.ListBoxXMLs.Size = New System.Drawing.Size(437, 199)
        Me.ListBoxXMLs.TabIndex = 4
        '
        'FormSatExportarXMLs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 365)
        Me.Controls.Add(Me.ListBoxXMLs)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DateTimePickerRef)
        Me.Controls.Add(Me.ButtonF12)
        Me.Controls.Add(Me.ButtonF9)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.lblMiddleLineBottom)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.LinkLabelPathXMLs)
        Me.Controls.Add(Me.TextBoxPathXMLs)
        Me.KeyPreview = True
        Me.Name = "FormSatExportarXMLs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TextBoxPathXMLs As TextBox
    Friend WithEvents LinkLabelPathXMLs As LinkLabel
    Friend WithEvents lblLeftLine As Label
    Friend WithEvents lblMiddleLineBottom As Label
    Friend WithEvents lblBottomLine As Label
    Friend WithEvents lblTopLine As Label
    Friend WithEvents lblRightLine As Label
    Friend WithEvents ButtonF12 As Button
    Friend WithEvents ButtonF9 As Button
    Friend WithEvents DateTimePickerRef As DateTimePicker
    Friend WithEvents Label1 As Label
    Friend WithEvents ListBoxXMLs As ListBox
End Class
