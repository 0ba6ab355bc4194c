<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormImpEtqNFeVolume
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormImpEtqNFeVolume))
        Me.LabelIniciarEm = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelTotalVolume = New System.Windows.Forms.Label()
        Me.EditTotalVolume = New ZenreRa.TEdit(Me.components)
        Me.EditIniciarEm = New ZenreRa.TEdit(Me.components)
        Me.lblMiddleLineBottom = New System.Windows.Forms.Label()
        Me.TextBoxTransportador = New System.Windows.Forms.TextBox()
        Me.LabelTransportador = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LabelIniciarEm
        '
        Me.LabelIniciarEm.AutoSize = True
        Me.LabelIniciarEm.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelIniciarEm.Location = New System.Drawing.Point(19, 78)
        Me.LabelIniciarEm.Name = "LabelIniciarEm"
        Me.LabelIniciarEm.Size = New System.Drawing.Size(82, 19)
        Me.LabelIniciarEm.TabIndex = 2
        Me.LabelIniciarEm.Text = "Iniciar em"
        Me.LabelIniciarEm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(206, 114)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 31)
        Me.F12Button.TabIndex = 7
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(114, 114)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 6
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'lblTopLine
        '
        Me.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopLine.Location = New System.Drawing.Point(7, 8)
        Me.lblTopLine.Name = "lblTopLine"
        Me.lblTopLine.Size = New System.Drawing.Size(373, 2)
        Me.lblTopLine.TabIndex = 8
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(7, 8)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 145)
        Me.lblLeftLine.TabIndex = 9
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(379, 8)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(1, 145)
        Me.lblRightLine.TabIndex = 10
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(8, 151)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(373, 2)
        Me.lblBottomLine.TabIndex = 12
        '
        'LabelTotalVolume
        '
        Me.LabelTotalVolume.AutoSize = True
        Me.LabelTotalVolume.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTotalVolume.Location = New System.Drawing.Point(204, 78)
        Me.LabelTotalVolume.Name = "LabelTotalVolume"
        Me.LabelTotalVolume.Size = New System.Drawing.Size(75, 19)
        Me.LabelTotalVolume.TabIndex = 4
        Me.LabelTotalVolume.Text = "Volumes"
        Me.LabelTotalVolume.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EditTotalVolume
        '
        Me.EditTotalVolume.Decimais = 0
        Me.EditTotalVolume.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditTotalVolume.InputType = ZenreRa.TEdit._ITipo.Type_Cpf_01_SemOutras
        Me.EditTotalVolume.Location = New System.Drawing.Point(295, 75)
        Me.EditTotalVolume.MaxLength = 15
        Me.EditTotalVolume.Name = "EditTotalVolume"
        Me.EditTotalVolume.Negativo = False
        Me.EditTotalVolume.Size = New System.Drawing.Size(72, 26)
        Me.EditTotalVolume.TabIndex = 5
        Me.EditTotalVolume.Text = "0"
        Me.EditTotalVolume.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EditIniciarEm
        '
        Me.EditIniciarEm.Decimais = 0
        Me.EditIniciarEm.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditIniciarEm.InputType = ZenreRa.TEdit._ITipo.Type_Cpf_01_SemOutras
        Me.EditIniciarEm.Location = New System.Drawing.Point(110, 75)
        Me.EditIniciarEm.MaxLength = 15
        Me.EditIniciarEm.Name = "EditIniciarEm"
        Me.EditIniciarEm.Negativo = False
        Me.EditIniciarEm.Size = New System.Drawing.Size(72, 26)
        Me.EditIniciarEm.TabIndex = 3
        Me.EditIniciarEm.Text = "0"
        Me.EditIniciarEm.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMiddleLineBottom
        '
        Me.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineBottom.Location = New System.Drawing.Point(7, 106)
        Me.lblMiddleLineBottom.Name = "lblMiddleLineBottom"
        Me.lblMiddleLineBottom.Size = New System.Drawing.Size(373, 2)
        Me.lblMiddleLineBottom.TabIndex = 11
        '
        'TextBoxTransportador
        '
        Me.TextBoxTransportador.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxTransportador.Location = New System.Drawing.Point(23, 35)
        Me.TextBoxTransportador.Name = "TextBoxTransportador"
        Me.TextBoxTransportador.Size = New System.Drawing.Size(344, 26)
        Me.TextBoxTransportador.TabIndex = 1
        Me.TextBoxTransportador.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LabelTransportador
        '
        Me.LabelTransportador.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTransportador.Location = New System.Drawing.Point(19, 14)
        Me.LabelTransportador.Name = "LabelTransportador"
        Me.LabelTransportador.Size = New System.Drawing.Size(348, 19)
        Me.LabelTransportador.TabIndex = 0
        Me.LabelTransportador.Text = "Transportador"
        Me.LabelTransportador.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FormImpEtqNFeVolume
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(386, 162)
        Me.Controls.Add(Me.LabelTransportador)
        Me.Controls.Add(Me.TextBoxTransportador)
        Me.Controls.Add(Me.EditTotalVolume)
        Me.Controls.Add(Me.LabelTotalVolume)
        Me.Controls.Add(Me.lblMiddleLineBottom)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.EditIniciarEm)
        Me.Controls.Add(Me.LabelIniciarEm)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FormImpEtqNFeVolume"
        Me.Text = "FormImpEtqNFeVolume"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents EditIniciarEm As ZenreRa.TEdit
    Friend WithEvents LabelIniciarEm As System.Windows.Forms.Label
    Friend WithEvents lblBottomLine As System.Windows.Forms.Label
    Friend WithEvents lblTopLine As System.Windows.Forms.Label
    Friend WithEvents lblRightLine As System.Windows.Forms.Label
    Friend WithEvents lblLeftLine As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents EditTotalVolume As ZenreRa.TEdit
    Friend WithEvents LabelTotalVolume As System.Windows.Forms.Label
    Friend WithEvents lblMiddleLineBottom As System.Windows.Forms.Label
    Friend WithEvents TextBoxTransportador As System.Windows.Forms.TextBox
    Friend WithEvents LabelTransportador As System.Windows.Forms.Label
End Class
