' Declares the state shared across the partial FormCli010 class (data-access, command, date, alert
' and premium-form objects plus string and flag fields) and builds the client identification
' window. The constructor loads the designer controls first, then sets the window's behaviour and
' size limits, widens the combo drop-down lists and finally anchors the controls.
Imports System.Data.SqlClient
Imports System.Math
Imports Conexao.ADOSeven
Imports Conexao
Imports Auxiliares
Imports Almevik
Imports TorneRia
Imports FormDep001

Partial Public Class FormCli010
    Inherits System.Windows.Forms.Form

    Public WithEvents ComboBoxFlagindIEDest As System.Windows.Forms.ComboBox

#Region "Conexao e Variaveis"
    Private _oADO As New ADOSeven.GenericSql
    Private _oComando As New GenericCommand
    Private _oData As New Auxiliares.Data()
    Private _oMsg As New Auxiliares.FrmShowAlert
    Private _frmMilhas As New FormPremio
    Dim oPub As New publica
    Public _bNota As Boolean = False 'apenas avisar que a nota está sendo aberta
    Public _bSair As Boolean = False
    Dim sIniOnline As String = "S"
    Dim sSaldo As New String(String.Empty)

    Dim sBackup As New String(String.Empty)
    Dim _sTipoFide As New String(String.Empty)
    Dim _sCep As New String(String.Empty)

    Dim cMilhas As Char = "N"c
    Dim dMilhas As Decimal = Decimal.MinusOne
    Dim _sEnderecoDependente As String = "N"

    Public _sChamada As String = ""
    Public _sOnline As New String(String.Empty)
    Dim sUFsContribIsentos As New String(String.Empty)
#End Region

#Region "Form Formulario"

    ''' <summary>
    ''' InitializeComponent must run before the remaining lines, because every control touched below
    ''' is created there and would otherwise still be Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        'importa o icone
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath)

        Me.Text = "Identificação de Cliente"
        Me.KeyPreview = True
        Me.MinimizeBox = True
        Me.ShowIcon = True
        Me.StartPosition = FormStartPosition.CenterScreen
        ' Taken from the designer size right after InitializeComponent, so the window can grow but
        ' never shrink below its initial layout.
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.ControlBox = True
        Me.ShowInTaskbar = True

        'define os estilos dos combos
        Me.ComboBoxFlagindIEDest.DropDownStyle = ComboBoxStyle.DropDownList

        ' define um tamanho da lista do combo
        Me.ufComboBox.DropDownWidth = Me.ufComboBox.DropDownWidth + 20
        ' Each width is added to the current one, so a list opens wider than its box (20 pixels
        ' here) without widening the control itself.
        Me.grupoComboBox.DropDownWidth = Me.grupoComboBox.DropDownWidth + 20
        Me.tpContComboBox.DropDownWidth = Me.tpContComboBox.DropDownWidth + 60
        Me.tpDocComboBox.DropDownWidth = Me.tpDocComboBox.DropDownWidth + 125
        Me.SexoComboBox.DropDownWidth = Me.SexoComboBox.DropDownWidth + 60
        Me.setorComboBox.DropDownWidth = Me.setorComboBox.DropDownWidth + 20

        ' This list gets the largest extra width, 190 pixels.
        Me.ComboBoxFlagindIEDest.DropDownWidth = Me.ComboBoxFlagindIEDest.DropDownWidth + 190

        ' Chamada necessária para anclorar os controles ao parent apropriado.
        AnchorControls()


    End Sub

#End Region

End Class
