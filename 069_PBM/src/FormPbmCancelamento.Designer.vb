<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPbmCancelamento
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPbmCancelamento))
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.txtProduto = New System.Windows.Forms.TextBox()
        Me.lblProduto = New System.Windows.Forms.Label()
        Me.lblQuantidade = New System.Windows.Forms.Label()
        Me.txtQuantidade = New System.Windows.Forms.TextBox()
        Me.lbItens = New System.Windows.Forms.ListBox()
        Me.lblDsc_Produto = New System.Windows.Forms.Label()
        Me.lblMiddleLine = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblVlrUnitLiq = New System.Windows.Forms.Label()
        Me.txtVlrUnitLiq = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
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
        'txtProduto
        '
        resources.ApplyResources(Me.txtProduto, "txtProduto")
        Me.txtProduto.Name = "txtProduto"
        '
        'lblProduto
        '
        resources.ApplyResources(Me.lblProduto, "lblProduto")
        Me.lblProduto.Name = "lblProduto"
        '
        'lblQuantidade
        '
        resources.ApplyResources(Me.lblQuantidade, "lblQuantidade")
        Me.lblQuantidade.Name = "lblQuantidade"
        '
        'txtQuantidade
        '
        resources.ApplyResources(Me.txtQuantidade, "txtQuantidade")
        Me.txtQuantidade.Name = "txtQuantidade"
        '
        'lbItens
        '
        resources.ApplyResources(Me.lbItens, "lbItens")
        Me.lbItens.FormattingEnabled = True
        Me.lbItens.Name = "lbItens"
        '
        'lblDsc_Produto
        '
        resources.ApplyResources(Me.lblDsc_Produto, "lblDsc_Produto")
        Me.lblDsc_Produto.Name = "lblDsc_Produto"
        '
        'lblMiddleLine
        '
        resources.ApplyResources(Me.lblMiddleLine, "lblMiddleLine")
        Me.lblMiddleLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLine.Name = "lblMiddleLine"
        '
        'lblBottomLine
        '
        resources.ApplyResources(Me.lblBottomLine, "lblBottomLine")
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Name = "lblBottomLine"
        '
        'lblTopLine
        '
        resources.ApplyResources(Me.lblTopLine, "lblTopLine")
        Me.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopLine.Name = "lblTopLine"
        '
        'lblRightLine
        '
        resources.ApplyResources(Me.lblRightLine, "lblRightLine")
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Name = "lblRightLine"
        '
        'lblLeftLine
        '
        resources.ApplyResources(Me.lblLeftLine, "lblLeftLine")
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Name = "lblLeftLine"
        '
        'lblVlrUnitLiq
        '
        resources.ApplyResources(Me.lblVlrUnitLiq, "lblVlrUnitLiq")
        Me.lblVlrUnitLiq.Name = "lblVlrUnitLiq"
        '
        'txtVlrUnitLiq
        '
        resources.ApplyResources(Me.txtVlrUnitLiq, "txtVlrUnitLiq")
        Me.txtVlrUnitLiq.Name = "txtVlrUnitLiq"
        '
        'FormPbmCancelamento
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblVlrUnitLiq)
        Me.Controls.Add(Me.txtVlrUnitLiq)
        Me.Controls.Add(Me.lblMiddleLine)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.lblDsc_Produto)
        Me.Controls.Add(Me.lbItens)
        Me.Controls.Add(Me.lblQuantidade)
        Me.Controls.Add(Me.txtQuantidade)
        Me.Controls.Add(Me.lblProduto)
        Me.Controls.Add(Me.txtProduto)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "FormPbmCancelamento"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub

    Public WithEvents F9Button As System.Windows.Forms.Button
    Public WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents txtProduto As System.Windows.Forms.TextBox
    Friend WithEvents lblProduto As System.Windows.Forms.Label
    Friend WithEvents lblQuantidade As System.Windows.Forms.Label
    Friend WithEvents txtQuantidade As System.Windows.Forms.TextBox
    Friend WithEvents lbItens As System.Windows.Forms.ListBox
    Friend WithEvents lblDsc_Produto As System.Windows.Forms.Label
    Friend WithEvents lblMiddleLine As System.Windows.Forms.Label
    Friend WithEvents lblBottomLine As System.Windows.Forms.Label
    Friend WithEvents lblTopLine As System.Windows.Forms.Label
    Friend WithEvents lblRightLine As System.Windows.Forms.Label
    Friend WithEvents lblLeftLine As System.Windows.Forms.Label
    Public WithEvents lblVlrUnitLiq As System.Windows.Forms.Label
    Public WithEvents txtVlrUnitLiq As System.Windows.Forms.TextBox

End Class
