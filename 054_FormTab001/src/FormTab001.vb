' Builds a fixed-size Windows Forms window centred on screen, with a table selector, code,
' description, complement and auxiliary entry fields, and a row of function-key buttons, and holds
' the data tables, current row and helper objects that the form's handlers share. Every entry box
' and every bottom button starts disabled, and the type field with its legend starts hidden, so
' they stay inert until other code enables or shows them. KeyPreview is on, so the form receives
' key presses before the focused control does.
Imports Conexao.ADOSeven

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Public Class FormTab001
    Inherits System.Windows.Forms.Form

#Region "DECLARAÇÃO DE VARIAVEIS"

    ' CONSTRUTOR DOS OBJETOS UTLIZADOS
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New GenericSql
    Dim _oBrownser As New FormBrowser

    ' TABELAS DE DADOS E LINHAS DE DADOS
    Dim _dtPesquisa As New DataTable
    Dim _dtLojas As New DataTable
    Dim _drPesquisa As DataRow


    ' VARIAVEIS AUXILIARES
    Dim _bMouse As Boolean = False

    ''' <summary>
    ''' Created when this form is constructed, like the other New fields above, not on first use.
    ''' </summary>
    Dim _frmOper As New FormFiscal001

#End Region

    'PARAMETROS
    Dim _iColunas As Integer
    ''' <summary>
    ''' These integers and the row start as zero and Nothing because they have no initial values,
    ''' and they keep those values until something assigns them.
    ''' </summary>
    Dim _iCod As Integer
    Dim _iDsc As Integer
    Dim _iCompl As Integer
    Dim _iAux As Integer
    Dim _drClasFis As DataRow
    Public _bAdmin As Boolean 'VARIVEL DE ACESSO AUXUILIAR

    ''' <summary>
    ''' InitializeComponent creates every WithEvents control field, so no control can be used before
    ''' it runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form dispose even if disposing the component container
        ' throws.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTab001))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelTabela = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabelaComboBox = New System.Windows.Forms.ComboBox()
        Me.RelacaoComplementoLabel = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CodigoLabel = New System.Windows.Forms.Label()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.DescricaoLabel = New System.Windows.Forms.Label()
        Me.ComplementoLabel = New System.Windows.Forms.Label()
        Me.AuxiliarLabel = New System.Windows.Forms.Label()
        Me.AuxiliarTextBox = New System.Windows.Forms.TextBox()
        Me.Complemento2Label = New System.Windows.Forms.Label()
        Me.Auxiliar2Label = New System.Windows.Forms.Label()
        Me.ProcurarButton = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.ExcluirButton = New System.Windows.Forms.Button()
        Me.CancelarButton = New System.Windows.Forms.Button()
        Me.ConfirmarButton = New System.Windows.Forms.Button()
        Me.SairButton = New System.Windows.Forms.Button()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.FlagOperacaoTextBox = New System.Windows.Forms.TextBox()
        Me.TipoLabel = New System.Windows.Forms.Label()
        Me.Tipo2Label = New System.Windows.Forms.Label()
        Me.ComplementoMaskedTextBox = New System.Windows.Forms.TextBox()
        Me.DscCodigoLabel = New System.Windows.Forms.Label()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(672, 2)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "     "
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 385)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(672, 2)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "     "
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 380)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "     "
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(676, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 380)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "     "
        '
        'LabelTabela
        '
        Me.LabelTabela.AutoSize = True
        Me.LabelTabela.Location = New System.Drawing.Point(108, 20)
        Me.LabelTabela.Name = "LabelTabela"
        Me.LabelTabela.Size = New System.Drawing.Size(59, 19)
        Me.LabelTabela.TabIndex = 4
        Me.LabelTabela.Text = "Tabela"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(390, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(190, 19)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Relação / Complemento"
        '
        'TabelaComboBox
        '
        Me.TabelaComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.TabelaComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TabelaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TabelaComboBox.FormattingEnabled = True
        Me.TabelaComboBox.Location = New System.Drawing.Point(14, 53)
        Me.TabelaComboBox.Name = "TabelaComboBox"
        Me.TabelaComboBox.Size = New System.Drawing.Size(280, 27)
        Me.TabelaComboBox.TabIndex = 1
        '
        'RelacaoComplementoLabel
        '
        Me.RelacaoComplementoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RelacaoComplementoLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RelacaoComplementoLabel.ForeColor = System.Drawing.Color.Red
        Me.RelacaoComplementoLabel.Location = New System.Drawing.Point(315, 53)
        Me.RelacaoComplementoLabel.Name = "RelacaoComplementoLabel"
        Me.RelacaoComplementoLabel.Size = New System.Drawing.Size(265, 27)
        Me.RelacaoComplementoLabel.TabIndex = 7
        Me.RelacaoComplementoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(595, 52)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(71, 27)
        Me.F9Button.TabIndex = 13
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(4, 93)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(672, 2)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "     "
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(4, 336)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(672, 2)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "     "
        '
        'CodigoLabel
        '
        Me.CodigoLabel.AutoSize = True
        Me.CodigoLabel.Location = New System.Drawing.Point(58, 125)
        Me.CodigoLabel.Name = "CodigoLabel"
        Me.CodigoLabel.Size = New System.Drawing.Size(65, 19)
        Me.CodigoLabel.TabIndex = 11
        Me.CodigoLabel.Text = "Código"
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CodigoTextBox.Enabled = False
        Me.CodigoTextBox.Location = New System.Drawing.Point(151, 122)
        Me.CodigoTextBox.MaxLength = 10
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(96, 26)
        Me.CodigoTextBox.TabIndex = 2
        '
        'DescricaoLabel
        '
        Me.DescricaoLabel.AutoSize = True
        Me.DescricaoLabel.Location = New System.Drawing.Point(37, 169)
        Me.DescricaoLabel.Name = "DescricaoLabel"
        Me.DescricaoLabel.Size = New System.Drawing.Size(86, 19)
        Me.DescricaoLabel.TabIndex = 13
        Me.DescricaoLabel.Text = "Descrição"
        '
        'ComplementoLabel
        '
        Me.ComplementoLabel.AutoSize = True
        Me.ComplementoLabel.Location = New System.Drawing.Point(7, 210)
        Me.ComplementoLabel.Name = "ComplementoLabel"
        Me.ComplementoLabel.Size = New System.Drawing.Size(116, 19)
        Me.ComplementoLabel.TabIndex = 15
        Me.ComplementoLabel.Text = "Complemento"
        '
        'AuxiliarLabel
        '
        Me.AuxiliarLabel.AutoSize = True
        Me.AuxiliarLabel.Location = New System.Drawing.Point(57, 255)
        Me.AuxiliarLabel.Name = "AuxiliarLabel"
        Me.AuxiliarLabel.Size = New System.Drawing.Size(66, 19)
        Me.AuxiliarLabel.TabIndex = 16
        Me.AuxiliarLabel.Text = "Auxiliar"
        '
        'AuxiliarTextBox
        '
        Me.AuxiliarTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.AuxiliarTextBox.Enabled = False
        Me.AuxiliarTextBox.Location = New System.Drawing.Point(151, 252)
        Me.AuxiliarTextBox.MaxLength = 30
        Me.AuxiliarTextBox.Name = "AuxiliarTextBox"
        Me.AuxiliarTextBox.Size = New System.Drawing.Size(276, 26)
        Me.AuxiliarTextBox.TabIndex = 5
        '
        'Complemento2Label
        '
        Me.Complemento2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Complemento2Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Complemento2Label.ForeColor = System.Drawing.Color.Red
        Me.Complemento2Label.Location = New System.Drawing.Point(443, 209)
        Me.Complemento2Label.Name = "Complemento2Label"
        Me.Complemento2Label.Size = New System.Drawing.Size(217, 27)
        Me.Complemento2Label.TabIndex = 19
        Me.Complemento2Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Auxiliar2Label
        '
        Me.Auxiliar2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Auxiliar2Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Auxiliar2Label.ForeColor = System.Drawing.Color.Red
        Me.Auxiliar2Label.Location = New System.Drawing.Point(443, 254)
        Me.Auxiliar2Label.Name = "Auxiliar2Label"
        Me.Auxiliar2Label.Size = New System.Drawing.Size(217, 27)
        Me.Auxiliar2Label.TabIndex = 20
        Me.Auxiliar2Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProcurarButton
        '
        Me.ProcurarButton.Enabled = False
        Me.ProcurarButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcurarButton.Image = CType(resources.GetObject("ProcurarButton.Image"), System.Drawing.Image)
        Me.ProcurarButton.Location = New System.Drawing.Point(70, 345)
        Me.ProcurarButton.Name = "ProcurarButton"
        Me.ProcurarButton.Size = New System.Drawing.Size(75, 35)
        Me.ProcurarButton.TabIndex = 7
        Me.ProcurarButton.Text = "F3"
        Me.ProcurarButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ProcurarButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ProcurarButton.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        Me.F4Button.Enabled = False
        Me.F4Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4Button.Image = CType(resources.GetObject("F4Button.Image"), System.Drawing.Image)
        Me.F4Button.Location = New System.Drawing.Point(153, 345)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(75, 35)
        Me.F4Button.TabIndex = 8
        Me.F4Button.Text = "F4"
        Me.F4Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'ExcluirButton
        '
        Me.ExcluirButton.Enabled = False
        Me.ExcluirButton.Image = CType(resources.GetObject("ExcluirButton.Image"), System.Drawing.Image)
        Me.ExcluirButton.Location = New System.Drawing.Point(234, 345)
        Me.ExcluirButton.Name = "ExcluirButton"
        Me.ExcluirButton.Size = New System.Drawing.Size(75, 35)
        Me.ExcluirButton.TabIndex = 9
        Me.ExcluirButton.UseVisualStyleBackColor = True
        '
        'CancelarButton
        '
        Me.CancelarButton.Enabled = False
        Me.CancelarButton.Image = CType(resources.GetObject("CancelarButton.Image"), System.Drawing.Image)
        Me.CancelarButton.Location = New System.Drawing.Point(315, 345)
        Me.CancelarButton.Name = "CancelarButton"
        Me.CancelarButton.Size = New System.Drawing.Size(75, 35)
        Me.CancelarButton.TabIndex = 10
        Me.CancelarButton.UseVisualStyleBackColor = True
        '
        'ConfirmarButton
        '
        Me.ConfirmarButton.Enabled = False
        Me.ConfirmarButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfirmarButton.Image = CType(resources.GetObject("ConfirmarButton.Image"), System.Drawing.Image)
        Me.ConfirmarButton.Location = New System.Drawing.Point(475, 345)
        Me.ConfirmarButton.Name = "ConfirmarButton"
        Me.ConfirmarButton.Size = New System.Drawing.Size(75, 35)
        Me.ConfirmarButton.TabIndex = 11
        Me.ConfirmarButton.Text = "F12"
        Me.ConfirmarButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ConfirmarButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ConfirmarButton.UseVisualStyleBackColor = True
        '
        'SairButton
        '
        Me.SairButton.Enabled = False
        Me.SairButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SairButton.Image = CType(resources.GetObject("SairButton.Image"), System.Drawing.Image)
        Me.SairButton.Location = New System.Drawing.Point(556, 345)
        Me.SairButton.Name = "SairButton"
        Me.SairButton.Size = New System.Drawing.Size(75, 35)
        Me.SairButton.TabIndex = 12
        Me.SairButton.Text = "F9"
        Me.SairButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SairButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SairButton.UseVisualStyleBackColor = True
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.Enabled = False
        Me.DescricaoTextBox.Location = New System.Drawing.Point(151, 166)
        Me.DescricaoTextBox.MaxLength = 25
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(509, 26)
        Me.DescricaoTextBox.TabIndex = 3
        '
        'FlagOperacaoTextBox
        '
        Me.FlagOperacaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.FlagOperacaoTextBox.Enabled = False
        Me.FlagOperacaoTextBox.Location = New System.Drawing.Point(151, 297)
        Me.FlagOperacaoTextBox.MaxLength = 30
        Me.FlagOperacaoTextBox.Name = "FlagOperacaoTextBox"
        Me.FlagOperacaoTextBox.Size = New System.Drawing.Size(276, 26)
        Me.FlagOperacaoTextBox.TabIndex = 6
        Me.FlagOperacaoTextBox.Visible = False
        '
        'TipoLabel
        '
        Me.TipoLabel.AutoSize = True
        Me.TipoLabel.Location = New System.Drawing.Point(80, 300)
        Me.TipoLabel.Name = "TipoLabel"
        Me.TipoLabel.Size = New System.Drawing.Size(43, 19)
        Me.TipoLabel.TabIndex = 25
        Me.TipoLabel.Text = "Tipo"
        Me.TipoLabel.Visible = False
        '
        'Tipo2Label
        '
        Me.Tipo2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Tipo2Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tipo2Label.ForeColor = System.Drawing.Color.Red
        Me.Tipo2Label.Location = New System.Drawing.Point(441, 293)
        Me.Tipo2Label.Name = "Tipo2Label"
        Me.Tipo2Label.Size = New System.Drawing.Size(219, 37)
        Me.Tipo2Label.TabIndex = 26
        Me.Tipo2Label.Text = "C-Cancelamento NFE  I-Inutilização NFE  D-Devolução  T-Transferencia Loja"
        Me.Tipo2Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Tipo2Label.Visible = False
        '
        'ComplementoMaskedTextBox
        '
        Me.ComplementoMaskedTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ComplementoMaskedTextBox.Enabled = False
        Me.ComplementoMaskedTextBox.Location = New System.Drawing.Point(151, 207)
        Me.ComplementoMaskedTextBox.MaxLength = 25
        Me.ComplementoMaskedTextBox.Name = "ComplementoMaskedTextBox"
        Me.ComplementoMaskedTextBox.Size = New System.Drawing.Size(276, 26)
        Me.ComplementoMaskedTextBox.TabIndex = 4
        '
        'DscCodigoLabel
        '
        Me.DscCodigoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DscCodigoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DscCodigoLabel.ForeColor = System.Drawing.Color.Red
        Me.DscCodigoLabel.Location = New System.Drawing.Point(443, 125)
        Me.DscCodigoLabel.Name = "DscCodigoLabel"
        Me.DscCodigoLabel.Size = New System.Drawing.Size(217, 27)
        Me.DscCodigoLabel.TabIndex = 27
        Me.DscCodigoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.DscCodigoLabel.Visible = False
        '
        'F7Button
        '
        Me.F7Button.Enabled = False
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Location = New System.Drawing.Point(395, 345)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(75, 35)
        Me.F7Button.TabIndex = 28
        Me.F7Button.Text = "F7 - Dados"
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'FormTab001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(683, 392)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.DscCodigoLabel)
        Me.Controls.Add(Me.ComplementoMaskedTextBox)
        Me.Controls.Add(Me.Tipo2Label)
        Me.Controls.Add(Me.TipoLabel)
        Me.Controls.Add(Me.FlagOperacaoTextBox)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Controls.Add(Me.SairButton)
        Me.Controls.Add(Me.ConfirmarButton)
        Me.Controls.Add(Me.CancelarButton)
        Me.Controls.Add(Me.ExcluirButton)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.ProcurarButton)
        Me.Controls.Add(Me.Auxiliar2Label)
        Me.Controls.Add(Me.Complemento2Label)
        Me.Controls.Add(Me.AuxiliarTextBox)
        Me.Controls.Add(Me.AuxiliarLabel)
        Me.Controls.Add(Me.ComplementoLabel)
        Me.Controls.Add(Me.DescricaoLabel)
        Me.Controls.Add(Me.CodigoTextBox)
        Me.Controls.Add(Me.CodigoLabel)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.RelacaoComplementoLabel)
        Me.Controls.Add(Me.TabelaComboBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.LabelTabela)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.Name = "FormTab001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and reassigning a field moves its
    ''' handlers to the new control.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LabelTabela As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents TabelaComboBox As ComboBox
    Friend WithEvents RelacaoComplementoLabel As Label
    Friend WithEvents F9Button As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents CodigoLabel As Label
    Friend WithEvents CodigoTextBox As TextBox
    Friend WithEvents DescricaoLabel As Label
    Friend WithEvents ComplementoLabel As Label
    Friend WithEvents AuxiliarLabel As Label
    Friend WithEvents AuxiliarTextBox As TextBox
    Friend WithEvents Complemento2Label As Label
    Friend WithEvents Auxiliar2Label As Label
    Friend WithEvents ProcurarButton As Button
    Friend WithEvents F4Button As Button
    Friend WithEvents ExcluirButton As Button
    Friend WithEvents CancelarButton As Button
    Friend WithEvents ConfirmarButton As Button
    Friend WithEvents SairButton As Button
    Friend WithEvents DescricaoTextBox As TextBox
    Friend WithEvents FlagOperacaoTextBox As TextBox
    Friend WithEvents TipoLabel As Label
    Friend WithEvents Tipo2Label As Label
    Friend WithEvents ComplementoMaskedTextBox As TextBox
    Friend WithEvents DscCodigoLabel As Label
    Friend WithEvents F7Button As Button

End Class
