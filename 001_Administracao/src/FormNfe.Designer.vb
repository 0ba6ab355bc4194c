<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormNfe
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
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormNfe))
        Me.LabelNroNota = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.LabelData = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LabelNroNotaFinal = New System.Windows.Forms.Label()
        Me.TEditNroNota = New ZenreRa.TEdit(Me.components)
        Me.TEditDataCFe = New ZenreRa.TEditData(Me.components)
        Me.TEditNroNotaFinal = New ZenreRa.TEdit(Me.components)
        Me.ComboBoxNroSerie = New System.Windows.Forms.ComboBox()
        Me.LabelNroSerie = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LabelNroNota
        '
        Me.LabelNroNota.AutoSize = True
        Me.LabelNroNota.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNroNota.Location = New System.Drawing.Point(14, 52)
        Me.LabelNroNota.Name = "LabelNroNota"
        Me.LabelNroNota.Size = New System.Drawing.Size(45, 19)
        Me.LabelNroNota.TabIndex = 2
        Me.LabelNroNota.Text = "Nota"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(7, 4)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(239, 2)
        Me.Label1.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 212)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(239, 2)
        Me.Label2.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(7, 6)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(1, 207)
        Me.Label6.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(7, 164)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(239, 2)
        Me.Label8.TabIndex = 12
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.F12Button.Location = New System.Drawing.Point(137, 171)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(94, 31)
        Me.F12Button.TabIndex = 9
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.F9Button.Location = New System.Drawing.Point(25, 171)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(94, 31)
        Me.F9Button.TabIndex = 8
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'LabelData
        '
        Me.LabelData.AutoSize = True
        Me.LabelData.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelData.Location = New System.Drawing.Point(14, 127)
        Me.LabelData.Name = "LabelData"
        Me.LabelData.Size = New System.Drawing.Size(44, 19)
        Me.LabelData.TabIndex = 6
        Me.LabelData.Text = "Data"
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(245, 5)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(1, 207)
        Me.Label7.TabIndex = 11
        '
        'LabelNroNotaFinal
        '
        Me.LabelNroNotaFinal.AutoSize = True
        Me.LabelNroNotaFinal.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNroNotaFinal.Location = New System.Drawing.Point(14, 90)
        Me.LabelNroNotaFinal.Name = "LabelNroNotaFinal"
        Me.LabelNroNotaFinal.Size = New System.Drawing.Size(86, 19)
        Me.LabelNroNotaFinal.TabIndex = 4
        Me.LabelNroNotaFinal.Text = "Nota Final"
        '
        'TEditNroNota
        '
        Me.TEditNroNota.Decimais = 0
        Me.TEditNroNota.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.TEditNroNota.InputType = ZenreRa.TEdit._ITipo.TInteger
        Me.TEditNroNota.Location = New System.Drawing.Point(137, 49)
        Me.TEditNroNota.MaxLength = 17
        Me.TEditNroNota.Name = "TEditNroNota"
        Me.TEditNroNota.Negativo = False
        Me.TEditNroNota.Size = New System.Drawing.Size(100, 26)
        Me.TEditNroNota.TabIndex = 3
        '
        'TEditDataCFe
        '
        Me.TEditDataCFe.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.TEditDataCFe.InputType = ZenreRa.TEditData._ITipo.TData
        Me.TEditDataCFe.Location = New System.Drawing.Point(137, 124)
        Me.TEditDataCFe.MaxLength = 10
        Me.TEditDataCFe.Name = "TEditDataCFe"
        Me.TEditDataCFe.Size = New System.Drawing.Size(100, 26)
        Me.TEditDataCFe.TabIndex = 7
        Me.TEditDataCFe.Text = "__/__/____"
        Me.TEditDataCFe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TEditNroNotaFinal
        '
        Me.TEditNroNotaFinal.Decimais = 0
        Me.TEditNroNotaFinal.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.TEditNroNotaFinal.InputType = ZenreRa.TEdit._ITipo.TInteger
        Me.TEditNroNotaFinal.Location = New System.Drawing.Point(137, 87)
        Me.TEditNroNotaFinal.MaxLength = 17
        Me.TEditNroNotaFinal.Name = "TEditNroNotaFinal"
        Me.TEditNroNotaFinal.Negativo = False
        Me.TEditNroNotaFinal.Size = New System.Drawing.Size(100, 26)
        Me.TEditNroNotaFinal.TabIndex = 5
        '
        'ComboBoxNroSerie
        '
        Me.ComboBoxNroSerie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxNroSerie.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ComboBoxNroSerie.FormattingEnabled = True
        Me.ComboBoxNroSerie.Location = New System.Drawing.Point(103, 12)
        Me.ComboBoxNroSerie.Name = "ComboBoxNroSerie"
        Me.ComboBoxNroSerie.Size = New System.Drawing.Size(134, 24)
        Me.ComboBoxNroSerie.TabIndex = 1
        '
        'LabelNroSerie
        '
        Me.LabelNroSerie.AutoSize = True
        Me.LabelNroSerie.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNroSerie.Location = New System.Drawing.Point(14, 15)
        Me.LabelNroSerie.Name = "LabelNroSerie"
        Me.LabelNroSerie.Size = New System.Drawing.Size(48, 19)
        Me.LabelNroSerie.TabIndex = 0
        Me.LabelNroSerie.Text = "Série"
        '
        'FormNfe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(253, 219)
        Me.ControlBox = False
        Me.Controls.Add(Me.ComboBoxNroSerie)
        Me.Controls.Add(Me.LabelNroSerie)
        Me.Controls.Add(Me.TEditNroNotaFinal)
        Me.Controls.Add(Me.TEditDataCFe)
        Me.Controls.Add(Me.TEditNroNota)
        Me.Controls.Add(Me.LabelNroNotaFinal)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelData)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelNroNota)
        Me.KeyPreview = True
        Me.Name = "FormNfe"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dados Nfe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelNroNota As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents F12Button As System.Windows.Forms.Button
    Public WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents LabelData As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LabelNroNotaFinal As System.Windows.Forms.Label
    Friend WithEvents TEditNroNota As ZenreRa.TEdit
    Friend WithEvents TEditDataCFe As ZenreRa.TEditData
    Friend WithEvents TEditNroNotaFinal As ZenreRa.TEdit
    Friend WithEvents ComboBoxNroSerie As ComboBox
    Friend WithEvents LabelNroSerie As Label
End Class
