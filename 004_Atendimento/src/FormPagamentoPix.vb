' Builds a fixed 800 by 442 payment dialog: seven right-aligned amount boxes, tab-ordered 0 to 6
' from top to bottom (Dinheiro, Cheque, Cartão, Cartão TEF, Prazo, Outros, Pix), each capped at 10
' characters, above the large Recebido and Troco labels and framed by thin 3D lines. It also
' declares public rows, tables, flags and amounts that code holding the form can read and set. The
' constructor only runs InitializeComponent, so every control exists before any other member uses
' it.
Imports Almevik

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormPagamentoPix
    Inherits System.Windows.Forms.Form

    Public _drCaixa As DataRow
    Public _lstTEFTIT As List(Of clsTEF.clsRetornoComprovante)
    Public _drVendedor As DataRow
    ''' <summary>
    ''' String fields start as String.Empty rather than Nothing, so length checks and concatenation
    ''' work before any value is assigned.
    ''' </summary>
    Public _sSqlPgto As String = String.Empty
    Public _sLog As String = String.Empty
    Public _sCarAut As String = String.Empty
    Public _sOnline As String = String.Empty
    Public _sNroBoleto As String = String.Empty
    Public _sTerminal As String = String.Empty
    ''' <summary>
    ''' These tables are created with the form, so they are never Nothing, but they start with no
    ''' columns or rows.
    ''' </summary>
    Public _dtPagamento As New DataTable
    Public _dtDadosCartao As New DataTable
    Public _dtPagto As New DataTable
    Public _dtPbm As New DataTable
    Public _ProdutoDataGridView As DataGridView
    Public LiquidoLabel As Label, VlrSubTotalLabel As Label
    Public _strPgto As InfoPgto, _strPbm As Pbm
    Public _oComando As New Conexao.GenericCommand
    Public _bSair As Boolean, _bEcf As Boolean, _bRecal As Boolean
    Public _bF9 As Boolean, _bDebug As Boolean, _bAtendimento As Boolean
    Public _bSaidaTroco As Boolean
    Public bValidandoPagamento As Boolean
    ''' <summary>
    ''' The amounts start at 0, so totals built from them stay valid before anything is assigned.
    ''' </summary>
    Public _dDescEcf As Decimal = 0, _dArred As Decimal = 0, _dRecal As Decimal = 0
    Public _dtCheque As New DataTable, _dtCartao As New DataTable, _dtCred As New DataTable, _dtBoleto As New DataTable
    Public oCrediarioAuxiliar As New DataTable
    Public _strHabPagto As HabPagto = Nothing
    Public _drCrediario As DataRow
    Public _strTitVda As New List(Of ClassEstrutura.TB_TITULO_VENDA)
    Public _strTitCrediario As New List(Of ClassEstrutura.TB_TITULO_FINANCEIRO)
    Private _strTitPagamento As New ClassEstrutura.TB_TITULO_FINANCEIRO
    Dim oFatura As FaturaCrediario
    ''' <summary>
    ''' Both lists are declared but not created here, so they stay Nothing until something assigns
    ''' them.
    ''' </summary>
    Private oTextBoxes As List(Of TextBox)
    Private oTextBoxes2 As List(Of clsTextBox)
    Private _dFalta As Decimal = 0
    Private _oData As New Auxiliares.Data
    Private bShow As Boolean
    Private sFPCNF As String

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' InitializeComponent never assigns components, so here it stays Nothing and only the
            ' base dispose runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally makes the base Dispose run even if disposing the components throws, so the
            ' window and its child controls are still released.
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.RecebidoLabel = New System.Windows.Forms.Label()
        Me.OutrosTextBox = New System.Windows.Forms.TextBox()
        Me.PrazoTextBox = New System.Windows.Forms.TextBox()
        Me.CartaoOnTextBox = New System.Windows.Forms.TextBox()
        Me.CartaoTextBox = New System.Windows.Forms.TextBox()
        Me.ChequeTextBox = New System.Windows.Forms.TextBox()
        Me.DinheiroTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TrocoLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PixTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 5)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(771, 2)
        Me.Label2.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(7, 288)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(771, 2)
        Me.Label6.TabIndex = 61
        '
        'RecebidoLabel
        '
        Me.RecebidoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RecebidoLabel.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RecebidoLabel.ForeColor = System.Drawing.Color.MediumBlue
        Me.RecebidoLabel.Location = New System.Drawing.Point(243, 298)
        Me.RecebidoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.RecebidoLabel.Name = "RecebidoLabel"
        Me.RecebidoLabel.Size = New System.Drawing.Size(504, 42)
        Me.RecebidoLabel.TabIndex = 59
        Me.RecebidoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OutrosTextBox
        '
        Me.OutrosTextBox.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutrosTextBox.Location = New System.Drawing.Point(243, 205)
        Me.OutrosTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.OutrosTextBox.MaxLength = 10
        Me.OutrosTextBox.Name = "OutrosTextBox"
        Me.OutrosTextBox.Size = New System.Drawing.Size(504, 35)
        Me.OutrosTextBox.TabIndex = 5
        Me.OutrosTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PrazoTextBox
        '
        Me.PrazoTextBox.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrazoTextBox.Location = New System.Drawing.Point(243, 166)
        Me.PrazoTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.PrazoTextBox.MaxLength = 10
        Me.PrazoTextBox.Name = "PrazoTextBox"
        Me.PrazoTextBox.Size = New System.Drawing.Size(504, 35)
        Me.PrazoTextBox.TabIndex = 4
        Me.PrazoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CartaoOnTextBox
        '
        Me.CartaoOnTextBox.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CartaoOnTextBox.Location = New System.Drawing.Point(243, 127)
        Me.CartaoOnTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.CartaoOnTextBox.MaxLength = 10
        Me.CartaoOnTextBox.Name = "CartaoOnTextBox"
        Me.CartaoOnTextBox.Size = New System.Drawing.Size(504, 35)
        Me.CartaoOnTextBox.TabIndex = 3
        Me.CartaoOnTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CartaoTextBox
        '
        Me.CartaoTextBox.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CartaoTextBox.Location = New System.Drawing.Point(243, 88)
        Me.CartaoTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.CartaoTextBox.MaxLength = 10
        Me.CartaoTextBox.Name = "CartaoTextBox"
        Me.CartaoTextBox.Size = New System.Drawing.Size(504, 35)
        Me.CartaoTextBox.TabIndex = 2
        Me.CartaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ChequeTextBox
        '
        Me.ChequeTextBox.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChequeTextBox.Location = New System.Drawing.Point(243, 49)
        Me.ChequeTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ChequeTextBox.MaxLength = 10
        Me.ChequeTextBox.Name = "ChequeTextBox"
        Me.ChequeTextBox.Size = New System.Drawing.Size(504, 35)
        Me.ChequeTextBox.TabIndex = 1
        Me.ChequeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DinheiroTextBox
        '
        Me.DinheiroTextBox.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DinheiroTextBox.Location = New System.Drawing.Point(243, 10)
        Me.DinheiroTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.DinheiroTextBox.MaxLength = 10
        Me.DinheiroTextBox.Name = "DinheiroTextBox"
        Me.DinheiroTextBox.Size = New System.Drawing.Size(504, 35)
        Me.DinheiroTextBox.TabIndex = 0
        Me.DinheiroTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(7, 393)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(771, 2)
        Me.Label1.TabIndex = 51
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(25, 10)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(111, 29)
        Me.Label21.TabIndex = 62
        Me.Label21.Text = "Dinheiro"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(25, 49)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(101, 29)
        Me.Label7.TabIndex = 63
        Me.Label7.Text = "Cheque"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(25, 88)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 29)
        Me.Label8.TabIndex = 65
        Me.Label8.Text = "Cartão"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(25, 201)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(91, 29)
        Me.Label11.TabIndex = 68
        Me.Label11.Text = "Outros"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(25, 166)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(78, 29)
        Me.Label12.TabIndex = 67
        Me.Label12.Text = "Prazo"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(25, 127)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(141, 29)
        Me.Label13.TabIndex = 66
        Me.Label13.Text = "Cartão TEF"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label10.Location = New System.Drawing.Point(24, 301)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(160, 37)
        Me.Label10.TabIndex = 69
        Me.Label10.Text = "Recebido"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label14.Location = New System.Drawing.Point(24, 343)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(104, 37)
        Me.Label14.TabIndex = 70
        Me.Label14.Text = "Troco"
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 5)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 390)
        Me.Label3.TabIndex = 71
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(775, 5)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 390)
        Me.Label4.TabIndex = 72
        '
        'TrocoLabel
        '
        Me.TrocoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TrocoLabel.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TrocoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.TrocoLabel.Location = New System.Drawing.Point(243, 340)
        Me.TrocoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TrocoLabel.Name = "TrocoLabel"
        Me.TrocoLabel.Size = New System.Drawing.Size(504, 42)
        Me.TrocoLabel.TabIndex = 73
        Me.TrocoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(25, 240)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 29)
        Me.Label5.TabIndex = 75
        Me.Label5.Text = "Pix"
        '
        'PixTextBox
        '
        Me.PixTextBox.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PixTextBox.Location = New System.Drawing.Point(243, 244)
        Me.PixTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.PixTextBox.MaxLength = 10
        Me.PixTextBox.Name = "PixTextBox"
        Me.PixTextBox.Size = New System.Drawing.Size(504, 35)
        Me.PixTextBox.TabIndex = 6
        Me.PixTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FormPagamentoPix
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 403)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PixTextBox)
        Me.Controls.Add(Me.TrocoLabel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.RecebidoLabel)
        Me.Controls.Add(Me.OutrosTextBox)
        Me.Controls.Add(Me.PrazoTextBox)
        Me.Controls.Add(Me.CartaoOnTextBox)
        Me.Controls.Add(Me.CartaoTextBox)
        Me.Controls.Add(Me.ChequeTextBox)
        Me.Controls.Add(Me.DinheiroTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.KeyPreview = True
        Me.MaximumSize = New System.Drawing.Size(800, 442)
        Me.MinimumSize = New System.Drawing.Size(800, 442)
        Me.Name = "FormPagamentoPix"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pagamento"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' WithEvents lets handlers attach with Handles clauses, and Friend makes these controls
    ''' reachable from anywhere in the assembly.
    ''' </summary>
    Friend WithEvents Label2 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents RecebidoLabel As Label
    Friend WithEvents OutrosTextBox As TextBox
    Friend WithEvents PrazoTextBox As TextBox
    Friend WithEvents CartaoOnTextBox As TextBox
    Friend WithEvents CartaoTextBox As TextBox
    Friend WithEvents ChequeTextBox As TextBox
    Friend WithEvents DinheiroTextBox As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents TrocoLabel As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents PixTextBox As TextBox
End Class
