' Partial code of a Windows Forms customer form: the constructor finishes designer setup and the
' activation button writes a status back to the database. The constructor locks ten combo boxes to
' list-only selection, widens some drop-downs, and hides the condition and risk selectors with
' their labels. The click handler reuses the form-level command object, runs the status update,
' and on success refreshes the shown record through oFuncao.Conferencia, drpesquisar and objTable
' before updating the status label.
Imports Conexao.ADOSeven
Imports Auxiliares.Auxiliar
Imports Auxiliares.Data
Imports Auxiliares
Imports TorneRia
Imports System.Windows
Imports System.Threading

Partial Public Class FormCli001
    Inherits System.Windows.Forms.Form

    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents tipocontatoLabel As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents LabelRisco As System.Windows.Forms.Label
    Public WithEvents LabelCondicao As System.Windows.Forms.Label
    Public WithEvents InscricaoLabel As System.Windows.Forms.Label

    Dim bComeco As Boolean = True
    Dim bF4 As Boolean = False
    Dim bValPromocao As Boolean = False
    Dim bPromocao As Boolean = False
    Dim iContro As Integer = 1
    Dim oAuxPul As New TorneRia.publica
    Private _oAdo As New GenericSql
    ''' <summary>
    ''' Form-level command shared by handlers, so each use must clear its parameters and reassign
    ''' connection and text before running.
    ''' </summary>
    Dim oComando As New Conexao.GenericCommand
    Dim oMsg As New Auxiliares.FrmShowAlert
    Dim oData As New Auxiliares.Data
    Dim oFuncao As New TorneRia.SFuncoes
    Dim oUtil As New Conexao.Util
    Dim frmCliente As New FormCliente
    Dim frmTab As New FormTab001.AlterForm
    Private _frmCep As New Almevik.FormCep001
    Public sCdUser As String = String.Empty
    Public sNomeIden As String = String.Empty
    Dim sHandle As String = String.Empty
    Dim sUFsContribIsentos As String = String.Empty
    Dim sAuxCombo As String = String.Empty
    Dim sIniClienString As String = String.Empty
    Dim sPais As String = String.Empty
    Dim sTabela As String = String.Empty
    Dim sTela As String = String.Empty
    Dim sBase As String = String.Empty
    Dim sAlteracao As String = "Alteração: "
    Private _sCep As String = String.Empty
    Private _sGrupoAlt As String = String.Empty
    Private _sDscGrupoAlt As String = String.Empty
    Private _sGrupoCad As String = String.Empty
    Private _sDscGrupoCad As String = String.Empty
    Private _oData As New Auxiliares.Data
    Dim cConvenio As Char = "O"c
    Private _dtTrans As New DataTable
    Dim _oBrowser As New Almevik.FormbrowsePrd

#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' DropDownList stops free typing, so each of these combos can only hold one of its listed
        ' items.
        TipoClienteComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        SobreComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxCondicao.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxRisco.DropDownStyle = ComboBoxStyle.DropDownList
        EstadoComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        SetorComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        GrupoComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        TipoContatoComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        TipoDocumentoComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxFlagindIEDest.DropDownStyle = ComboBoxStyle.DropDownList

        ComboBoxCondicao.DropDownWidth = ComboBoxCondicao.DropDownWidth + 150
        ' Copies the already widened Condicao width, so both end up equal; a Condicao width of 100
        ' becomes 250 for both.
        ComboBoxRisco.DropDownWidth = ComboBoxCondicao.DropDownWidth
        ComboBoxFlagindIEDest.DropDownWidth = ComboBoxFlagindIEDest.DropDownWidth + 170
        ComboBoxCondicao.Visible = False
        ' Risco and both labels copy Condicao's visibility, so all four stay hidden together from
        ' here.
        ComboBoxRisco.Visible = ComboBoxCondicao.Visible
        LabelCondicao.Visible = ComboBoxCondicao.Visible
        LabelRisco.Visible = ComboBoxCondicao.Visible

    End Sub


#End Region

#Region "Atribuição"


#End Region

#Region "Click"

    Private Sub AtivaButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AtivaButton.Click

        Dim m_Query As String = String.Empty

        Try
            ' The Enabled check plus disabling at once keeps a repeated click from running the
            ' update twice while it is in progress.
            If AtivaButton.Enabled Then

                AtivaButton.Enabled = False

                m_Query = Trim(ComandoTxt.Ativa_Inativa)

                With oComando.Parameters
                    ' Clearing drops parameters left by an earlier use of oComando, so no
                    ' duplicate or stale names reach the query.
                    .Clear()

                    .AddWithValue("@status", "A")
                    .AddWithValue("@CODCLIENTE", Trim(CodigoTextBox.Text))

                    oComando.Connection = Conexao.GenericCommand.GenericConnection
                    oComando.CommandText = m_Query
                End With

                ' The label, record refresh and ExcluirButton change happen only when the update
                ' reports success; otherwise the button is simply re-enabled.
                If _oAdo.GenericExecSqlNonQuery(oComando, True, False) Then

                    AtivoLabel.Text = "ATIVO"

                    Me.oFuncao.Conferencia(Me.objTable, Me.drpesquisar, CodigoTextBox.Text, "Atualizar",
                                      formrelcli.sGrupo, formrelcli.sSetor, formrelcli.sTipo, formrelcli.sSexo)

                    ' The date column may be null, and CDate on DBNull would throw, so the date is
                    ' appended only when a value exists.
                    If drpesquisar("DTA_INCLUSAO") IsNot System.DBNull.Value Then
                        AtivoLabel.Text &= " - " & oData.DToC(CDate(drpesquisar("DTA_INCLUSAO")))
                    End If

                    ExcluirButton.Enabled = True

                Else
                    AtivaButton.Enabled = True

                End If

                ClienteTextBox.Focus()

                AtivaButton.Enabled = True
            End If
        Catch ex As Exception
            ' Any exception, including one from the update or the refresh, is shown in a box and
            ' the button is re-enabled so the user can retry.
            MessageBox.Show(Me, ex.Message, "Erro AtivaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            AtivaButton.Enabled = True
        End Try

    End Sub

#End Region


End Class
