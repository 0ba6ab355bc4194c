' Maintains the terminal records of the current store: it loads a terminal row, shows it, lets
' devices and fiscal settings be chosen through child dialogs, and inserts, updates or deletes the
' row through a shared SQL command. The loaded DataRow _drTerminal is the working copy. Device and
' menu dialogs write straight into it, and Atualizar turns it into an insert or update statement.
' Unsaved edits are found by comparing two concatenated snapshots of screen and row: _sTabela,
' taken when a row is loaded, and _sTela, taken just before leaving it. F4Button.Enabled doubles
' as the mode flag: enabled means an existing row is being edited, disabled means a new terminal
' is being typed.
Imports System.Data.SqlClient
Imports Conexao.GenericCommand
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas
Imports Conexao

Public Class FormImp001

#Region "Variaveis"

    ''' <summary>
    ''' Single command object reused by every query and statement in the form. Each method
    ''' overwrites CommandText before executing, and FormImp001_Load assigns its connection, so no
    ''' query can run before Load succeeds.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql

    ''' <summary>
    ''' Connection details filled by ProPublicas.VerDadosInicial during Load.
    ''' </summary>
    Dim _strDados As New Server
    ''' <summary>
    ''' Snapshot produced by VerTela just before a save decision and compared against _sTabela in
    ''' Verificar.
    ''' </summary>
    Dim _sTela As New String(String.Empty)
    ''' <summary>
    ''' Baseline snapshot taken by VerTela when a row is loaded, or reloaded after saving. Verificar
    ''' treats any difference from it as an unsaved change.
    ''' </summary>
    Dim _sTabela As New String(String.Empty)

    ''' <summary>
    ''' Row currently shown, or Nothing while a new terminal is being typed. The device, menu and
    ''' configuration handlers read and write its columns directly, so they rely on HabBotoes(False)
    ''' disabling their buttons whenever it is Nothing.
    ''' </summary>
    Dim _drTerminal As DataRow = Nothing

    ''' <summary>
    ''' Recreated in each device handler so that no selection from a previous dialog survives.
    ''' </summary>
    Dim _frmConfig As New FormConfig
    ''' <summary>
    ''' Parameter set passed to ClassComando.InsAtuTerminal when an existing terminal is saved;
    ''' Atualizar fills it field by field.
    ''' </summary>
    Dim _strTerminal As ClassComando.TB_TERMINAL = Nothing

    ''' <summary>
    ''' Passed unchanged to GeraPaf.Tela.Config by the configuration button.
    ''' </summary>
    Public _bMaster As Boolean = False

    ''' <summary>
    ''' Values stored in FLG_TIPO_TERMINAL. Atualizar chooses one from COD_IMPRESSORA_FISCAL.
    ''' Preenche reads sNFCE to pick the radio button and sFISCAL to show the configuration button.
    ''' </summary>
    Const sFISCAL As String = "F"
    Const sNFCE As String = "G"
    Const sHOMOLOGACAO As String = "H"
    Const sNOTA As String = "N"
    Const sSAT As String = "S"

#End Region

    ''' <summary>
    ''' In PAF mode (ProPublicas._bPaf) the menu button caption also mentions the fiscal menu. The
    ''' same flag gates Alt+F and the configuration button.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        If ProPublicas._bPaf Then
            MenuButton.Text = "Men&u Fiscal / Impressora"
        End If
    End Sub

#Region "Eventos"

    ''' <summary>
    ''' Lets the user pick a scale and its port through FormConfig (type "B"). The choice goes only
    ''' into _drTerminal and the label. It reaches the database later, when Verificar sees the
    ''' changed snapshot and Atualizar saves the row. A dialog closed without a selection leaves
    ''' _drConfig Nothing and changes nothing.
    ''' </summary>
    Private Sub BalancasButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BalancasButton.Click
        Try
            ' The Enabled check and the disable below block a second run while the dialog is open,
            ' for example from a repeated click. The Finally block restores the button.
            If BalancasButton.Enabled Then
                BalancasButton.Enabled = False
                _frmConfig = New FormConfig
                _frmConfig._sTipo = "B"
                _frmConfig._sDescricao = _drTerminal("DSC_BALANCA").ToString
                _frmConfig._sPorta = _drTerminal("IDE_PORTA_BALANCA").ToString
                _frmConfig._sTerminal = TerminalTextBox.Text.Trim
                _frmConfig.ShowDialog(Me)
                If _frmConfig._drConfig IsNot Nothing Then
                    _drTerminal("COD_BALANCA") = _frmConfig._drConfig("COD_BALANCA")
                    _drTerminal("DSC_BALANCA") = _frmConfig._drConfig("DSC_BALANCA")
                    _drTerminal("COD_TIPO_PORTAB") = _frmConfig._sTipoPorta
                    _drTerminal("IDE_PORTA_BALANCA") = _frmConfig._sPorta
                    ' An empty description is the "none" choice, shown as "Nenhuma" just as
                    ' LimpaForm does.
                    If String.IsNullOrEmpty(CStr(_frmConfig._drConfig("DSC_BALANCA"))) Then
                        BalancaLabel.Text = "Nenhuma"
                    Else
                        BalancaLabel.Text = CStr(_drTerminal("DSC_BALANCA"))
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro BalancasButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not BalancasButton.Enabled Then
                BalancasButton.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Cheque printer selection, same flow as BalancasButton_Click with FormConfig type "I". The
    ''' code comes from the dialog row's COD_IMPRESSORAS_CHEQUE column and is stored in the terminal
    ''' row's COD_IMPRESSORA_CHEQUE column, which is what Atualizar sends.
    ''' </summary>
    Private Sub ChequeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChequeButton.Click
        Try
            If ChequeButton.Enabled Then
                ChequeButton.Enabled = False
                _frmConfig = New FormConfig
                _frmConfig._sTipo = "I"
                _frmConfig._sDescricao = _drTerminal("DSC_IMPRESSORAS_CHEQUE").ToString
                _frmConfig._sPorta = _drTerminal("IDE_PORTA_CHEQUE").ToString
                _frmConfig._sTerminal = TerminalTextBox.Text.Trim
                _frmConfig.ShowDialog(Me)
                If _frmConfig._drConfig IsNot Nothing Then
                    _drTerminal("COD_IMPRESSORA_CHEQUE") = _frmConfig._drConfig("COD_IMPRESSORAS_CHEQUE").ToString
                    _drTerminal("DSC_IMPRESSORAS_CHEQUE") = _frmConfig._drConfig("DSC_IMPRESSORAS_CHEQUE").ToString
                    _drTerminal("COD_TIPO_PORTAC") = _frmConfig._sTipoPorta
                    _drTerminal("IDE_PORTA_CHEQUE") = _frmConfig._sPorta
                    If String.IsNullOrEmpty(CStr(_frmConfig._drConfig("DSC_IMPRESSORAS_CHEQUE"))) Then
                        ChequeLabel.Text = "Nenhuma"
                    Else
                        ChequeLabel.Text = _drTerminal("DSC_IMPRESSORAS_CHEQUE").ToString
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ChequeButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not ChequeButton.Enabled Then
                ChequeButton.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the PAF configuration screen for the loaded terminal. The check is on Visible rather
    ''' than Enabled because Preenche shows this button only for terminals of type sFISCAL when PAF
    ''' mode is on.
    ''' </summary>
    Private Sub ConfiguracaoButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ConfiguracaoButton.Click
        Try
            If ConfiguracaoButton.Visible Then
                GeraPaf.Tela.Config(Me, _bMaster, _drTerminal("COD_IMPRESSORA_FISCAL").ToString, _drTerminal("COD_TERMINAL").ToString, _drTerminal("DSC_TERMINAL").ToString)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConfiguracaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ConfiguracaoButton.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Searches for another terminal. The current row goes through Verificar(False) first so
    ''' pending edits can be saved. A row picked in FormBrowser replaces _drTerminal, and
    ''' Preenche(True) paints it and takes a new baseline snapshot. Cancelling the browser keeps the
    ''' current row.
    ''' </summary>
    Private Sub F3Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F3Button.Click
        Dim frmBrowser As New FormBrowser
        Try
            If F3Button.Enabled Then
                F3Button.Enabled = False
                If _drTerminal IsNot Nothing Then
                    Verificar(False)
                End If
                frmBrowser.ShowDialog(Me)
                If frmBrowser._drPesquisa IsNot Nothing Then
                    _drTerminal = frmBrowser._drPesquisa
                    Preenche(_drTerminal, True)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F3Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Switches to new-terminal mode after offering to save the current row. HabBotoes(False)
    ''' disables the device buttons and F4 itself and enables the terminal number box, then the row
    ''' and the screen are cleared. Pesquisa also calls this when the store has no terminal.
    ''' </summary>
    Private Sub F4Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F4Button.Click
        Try
            If F4Button.Enabled Then
                If _drTerminal IsNot Nothing Then
                    Verificar(False)
                End If
                HabBotoes(False)
                _drTerminal = Nothing
                LimpaForm()
                TerminalTextBox.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the loaded terminal after a Yes/No prompt that defaults to No. Pesquisa(True) then
    ''' loads the store's first remaining terminal, or enters new mode if none remain. Answering No
    ''' repaints the row, which also discards unsaved screen edits and resets the baseline.
    ''' </summary>
    Private Sub F8Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F8Button.Click
        Try
            If F8Button.Enabled Then
                F8Button.Enabled = False
                If _drTerminal IsNot Nothing AndAlso MessageBox.Show(Me, "Exclui Terminal?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    _oComando.CommandText = ClassComando.Deleta(_drTerminal("COD_TERMINAL").ToString, ProPublicas.sCodLoja)
                    _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                    Pesquisa(True)
                ElseIf _drTerminal IsNot Nothing Then
                    Preenche(_drTerminal, True)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F8Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form through Sair(True), which keeps it open if the user cancels at the save or
    ''' abandon prompt.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Sair(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Saves. For printer codes "0" and "N", series and model are required before Verificar runs.
    ''' In edit mode Verificar saves only if the snapshot changed and the user agrees; in new mode
    ''' it inserts the typed terminal.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F12Button.Click
        Dim bGravar As Boolean = True
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                If _drTerminal IsNot Nothing Then
                    If _drTerminal("COD_IMPRESSORA_FISCAL").ToString = "0" OrElse _drTerminal("COD_IMPRESSORA_FISCAL").ToString = "N" Then
                        If SerieTextBox.Text.Trim = String.Empty Then
                            MessageBox.Show(Me, "Verifique o Campo Série .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            bGravar = False
                            Return
                        End If
                        ' Pads the series to three digits, so "7" becomes "007" before it is saved
                        ' and compared.
                        SerieTextBox.Text = Publicas.objSTR.PadL(SerieTextBox.Text, 3, "0"c)
                        If ModeloTextBox.Text.Trim = String.Empty Then
                            MessageBox.Show(Me, "Verifique o Campo Modelo .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ' For code "N" an empty model is prefilled with "55", but the save
                            ' still stops here. Pressing F12 again saves with that value.
                            If _drTerminal("COD_IMPRESSORA_FISCAL").ToString = "N" Then
                                ModeloTextBox.Text = "55"
                            End If
                            bGravar = False
                            Return
                        End If
                    End If
                End If
                If bGravar Then
                    Verificar(False)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally also runs after the Return statements above, so a new-record screen switches
            ' back to edit mode once a saved row has been loaded.
            If Not F4Button.Enabled AndAlso _drTerminal IsNot Nothing Then
                HabBotoes(True)
            End If
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Cash drawer selection, same flow as BalancasButton_Click with FormConfig type "G".
    ''' </summary>
    Private Sub GavetasButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GavetasButton.Click
        Try
            If GavetasButton.Enabled Then
                GavetasButton.Enabled = False
                _frmConfig = New FormConfig
                _frmConfig._sTipo = "G"
                _frmConfig._sDescricao = _drTerminal("DSC_GAVETAS").ToString
                _frmConfig._sPorta = _drTerminal("IDE_PORTA_GAVETA").ToString
                _frmConfig._sTerminal = TerminalTextBox.Text.Trim
                _frmConfig.ShowDialog(Me)
                If _frmConfig._drConfig IsNot Nothing Then
                    _drTerminal("COD_GAVETA") = _frmConfig._drConfig("COD_GAVETAS")
                    _drTerminal("DSC_GAVETAS") = _frmConfig._drConfig("DSC_GAVETAS")
                    _drTerminal("COD_TIPO_PORTAG") = _frmConfig._sTipoPorta
                    _drTerminal("IDE_PORTA_GAVETA") = _frmConfig._sPorta
                    If String.IsNullOrEmpty(CStr(_frmConfig._drConfig("DSC_GAVETAS"))) Then
                        GavetaLabel.Text = "Nenhuma"
                    Else
                        GavetaLabel.Text = CStr(_drTerminal("DSC_GAVETAS"))
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GavetasButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not GavetasButton.Enabled Then
                GavetasButton.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the printer menu only when the terminal's ECF file exists in the current directory.
    ''' The file name joins "ECF", the store code padded to four digits and the terminal number
    ''' padded to three: store 12 and terminal 5 give ECF0012.005.
    ''' </summary>
    Private Sub MenuButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuButton.Click
        Dim frmMenu As New FormMenu
        Dim sArquivo As New String(String.Empty)
        Try
            If MenuButton.Enabled Then
                MenuButton.Enabled = False
                sArquivo = CurDir()
                Publicas.objAUX.AjeitaPath(sArquivo, "\")
                sArquivo = sArquivo & "ECF" & Publicas.objSTR.PadL(Publicas.drEmpresa("COD_LOJA").ToString, 4, "0"c)
                sArquivo = sArquivo & "." & Publicas.objSTR.PadL(TerminalTextBox.Text, 3, "0"c)
                If System.IO.File.Exists(sArquivo) Then
                    frmMenu._strTerminal.sTerminal = TerminalTextBox.Text
                    frmMenu._strTerminal.sImpressora = DescricaoTextBox.Text
                    ' CInt fails on an empty or non-numeric QTD_VIAS_CUPOM, and the Catch below
                    ' shows that exception.
                    frmMenu._strTerminal.iVias = CInt(_drTerminal("QTD_VIAS_CUPOM").ToString)
                    frmMenu._strTerminal.sTexto = _drTerminal("FLG_ARQUIVO_TEXTO").ToString
                    frmMenu._strTerminal.sPorta = _drTerminal("IDE_PORTA").ToString
                    frmMenu._strTerminal.sTipo = _drTerminal("COD_IMPRESSORA_FISCAL").ToString
                    frmMenu.ShowDialog(Me)
                    ' Values are copied back even if the menu closed without changes. Preenche is
                    ' called with False so the baseline stays as it was, and Verificar later sees
                    ' these values as unsaved changes.
                    _drTerminal("QTD_VIAS_CUPOM") = frmMenu._strTerminal.iVias
                    _drTerminal("FLG_ARQUIVO_TEXTO") = frmMenu._strTerminal.sTexto
                    _drTerminal("IDE_PORTA") = frmMenu._strTerminal.sPorta
                    _drTerminal("COD_IMPRESSORA_FISCAL") = frmMenu._strTerminal.sTipo
                    _drTerminal("DSC_IMPRESSORAS_FISCAL") = frmMenu._strTerminal.sImpressora
                    ImpressoraLabel.Text = frmMenu._strTerminal.sImpressora
                    Preenche(_drTerminal, False)
                Else
                    MessageBox.Show(Me, "Não Existe Arquivo ECF para o Terminal " & TerminalTextBox.Text & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MenuButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not MenuButton.Enabled Then
                MenuButton.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the printer label in step with the SAT/NFC-e choice. Preenche enables the panel, and
    ''' so NfceRadioButton, only for printer code "0", so other terminals keep their printer
    ''' description.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SatRadioButton.CheckedChanged, NfceRadioButton.CheckedChanged
        Try
            If NfceRadioButton.Enabled Then
                If NfceRadioButton.Checked Then
                    ImpressoraLabel.Text = "NFCE"
                Else
                    ImpressoraLabel.Text = "SAT"
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro RadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Funcoes"

    ''' <summary>
    ''' Writes the terminal to the database and returns True on success. With bF4 False and a loaded
    ''' row, it builds a full TB_TERMINAL from row and screen. With bF4 True, it sends only store,
    ''' number, description, identification flag, model and series for a new terminal. After
    ''' success, Pesquisa(False) reloads the row by the typed number and retakes the baseline.
    ''' Errors are rethrown with the method name as prefix, and the "Aguarde" alert is closed in
    ''' every case.
    ''' </summary>
    Private Function Atualizar(ByVal bF4 As Boolean) As Boolean
        Dim bRetorno As Boolean
        Dim sIdentificacao As New String(String.Empty)
        Dim sTipoTerminal As New String(String.Empty)
        Dim frmAlerta As New FrmShowAlert
        Try
            bRetorno = False
            ' Cleared so that when neither branch below applies (bF4 False and no row) nothing is
            ' executed and the method returns False.
            _oComando.CommandText = String.Empty
            If SimRadioButton.Checked Then
                sIdentificacao = "S"
            Else
                sIdentificacao = "N"
            End If
            frmAlerta = New FrmShowAlert
            frmAlerta.lblMSG.Text = "Aguarde"
            frmAlerta.Show(Me)
            frmAlerta.Refresh()
            If Not bF4 AndAlso _drTerminal IsNot Nothing Then
                _strTerminal = Nothing
                With _strTerminal
                    ' Maps the printer code to the terminal type flag. Code "0" gives sSAT or
                    ' sNFCE from the radio choice, "M" gives sHOMOLOGACAO and "N" gives sNOTA. Any
                    ' other code, including empty, gives sFISCAL. For example, code "M" stores
                    ' "H".
                    Select Case _drTerminal("COD_IMPRESSORA_FISCAL").ToString
                        Case "0"
                            If SatRadioButton.Checked Then
                                sTipoTerminal = sSAT
                            Else
                                sTipoTerminal = sNFCE
                            End If
                        Case "M"
                            sTipoTerminal = sHOMOLOGACAO
                        Case "N"
                            sTipoTerminal = sNOTA
                        Case Else
                            sTipoTerminal = sFISCAL
                    End Select
                    .sCOD_BALANCA = _drTerminal("COD_BALANCA").ToString
                    .sCOD_GAVETA = _drTerminal("COD_GAVETA").ToString
                    .sCOD_IMPRESSORA_CHEQUE = _drTerminal("COD_IMPRESSORA_CHEQUE").ToString
                    .sCOD_IMPRESSORA_FISCAL = _drTerminal("COD_IMPRESSORA_FISCAL").ToString
                    .sCOD_LOJA = ProPublicas.sCodLoja
                    .sCOD_TERMINAL = TerminalTextBox.Text.Trim
                    .sDSC_TERMINAL = DescricaoTextBox.Text.Trim
                    .sFLG_ARQUIVO_TEXTO = _drTerminal("FLG_ARQUIVO_TEXTO").ToString
                    ' FLG_REDUCAO is always sent empty from this screen.
                    .sFLG_REDUCAO = ""
                    .sFLG_IDENTIFICACAO = sIdentificacao
                    .sFLG_TIPO_TERMINAL = sTipoTerminal
                    .sIDE_PORTA = _drTerminal("IDE_PORTA").ToString
                    .sIDE_PORTA_BALANCA = _drTerminal("IDE_PORTA_BALANCA").ToString
                    .sIDE_PORTA_CHEQUE = _drTerminal("IDE_PORTA_CHEQUE").ToString
                    .sIDE_PORTA_GAVETA = _drTerminal("IDE_PORTA_GAVETA").ToString
                    ' Same CInt conversion as in MenuButton_Click; an empty value raises an
                    ' exception that surfaces as an "Atualizar" error.
                    .iQTD_VIAS_CUPOM = CInt(_drTerminal("QTD_VIAS_CUPOM").ToString)
                    .sNRO_SERIE = SerieTextBox.Text.Trim
                    .sNRO_MODELO = ModeloTextBox.Text.Trim
                End With
                _oComando.CommandText = ClassComando.InsAtuTerminal(_strTerminal)
            ElseIf bF4 Then
                _oComando.CommandText = ClassComando.InsAtuTerminal(ProPublicas.sCodLoja, TerminalTextBox.Text.Trim, DescricaoTextBox.Text.Trim, sIdentificacao, ModeloTextBox.Text.Trim, SerieTextBox.Text.Trim)
            End If
            If _oComando.CommandText <> String.Empty Then
                bRetorno = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
            End If
            If bRetorno Then
                Pesquisa(False)
            End If
        Catch ex As Exception
            Throw New Exception("Atualizar" & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShow(frmAlerta)
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Opens the database connection for the current store. On success the shared command gets the
    ''' connection and the first terminal is shown. Otherwise the form reports the failure and calls
    ''' Sair(False), which does not close it.
    ''' </summary>
    Private Sub FormImp001_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            If ProPublicas.VerDadosInicial(Me, _strDados, GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, True, False, False, Auxiliar.TipoConexao.SqlServer, False) Then
                _oComando.Connection = GenericCommand.GenericConnection
                Pesquisa(True)
            Else
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco de Dados.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Sair(False)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormImp001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Switches between the two modes. True (editing an existing row) enables the device, menu,
    ''' configuration, ECF data and new buttons and locks the terminal number. False (new terminal)
    ''' does the reverse. Verificar, F12Button_Click and TerminalTextBox_Validated read
    ''' F4Button.Enabled to know the mode.
    ''' </summary>
    Private Sub HabBotoes(ByVal bHab As Boolean)
        Try
            BalancasButton.Enabled = bHab
            GavetasButton.Enabled = bHab
            ChequeButton.Enabled = bHab
            MenuButton.Enabled = bHab
            ConfiguracaoButton.Enabled = bHab
            ButtonDadosECF.Enabled = bHab
            F4Button.Enabled = bHab
            TerminalTextBox.Enabled = Not bHab
        Catch ex As Exception
            Throw New Exception("HabBotoes" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' ECF data are offered only for printer codes outside the list 0, M, N and a blank.
    ''' </summary>
    Private Sub Habilitar()
        Try
            ButtonDadosECF.Enabled = Not Publicas.objSTR.InList(_drTerminal("COD_IMPRESSORA_FISCAL").ToString, "0;M;N; ;", ";")
        Catch ex As Exception
            Throw New Exception("Habilitar")
        End Try
    End Sub

    ''' <summary>
    ''' Resets only the screen controls; _drTerminal and both snapshots are left as they are.
    ''' </summary>
    Private Sub LimpaForm()
        Try
            TerminalTextBox.Text = String.Empty
            DescricaoTextBox.Text = String.Empty
            NaoRadioButton.Checked = True
            ImpressoraLabel.Text = "Nenhuma"
            ChequeLabel.Text = "Nenhuma"
            GavetaLabel.Text = "Nenhuma"
            BalancaLabel.Text = "Nenhuma"
            SerieTextBox.Text = String.Empty
            ModeloTextBox.Text = String.Empty
        Catch ex As Exception
            Throw New Exception("LimpaForm" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Paints a row after LimpaForm, so any device label whose description is empty falls back to
    ''' "Nenhuma". The number box is locked because the number identifies the row. With bVerifica
    ''' True the result becomes the new baseline in _sTabela. False keeps the old baseline, so the
    ''' painted values count as unsaved. Nothing is painted when drTerminal is Nothing.
    ''' </summary>
    Private Sub Preenche(ByVal drTerminal As DataRow, ByVal bVerifica As Boolean)
        Try
            LimpaForm()
            If drTerminal IsNot Nothing Then
                TerminalTextBox.Enabled = False
                TerminalTextBox.Text = drTerminal("COD_TERMINAL").ToString
                DescricaoTextBox.Text = drTerminal("DSC_TERMINAL").ToString
                If drTerminal("FLG_IDENTIFICACAO").ToString = "S" Then
                    SimRadioButton.Checked = True
                Else
                    NaoRadioButton.Checked = True
                End If
                If drTerminal("DSC_IMPRESSORAS_FISCAL").ToString <> String.Empty Then
                    ImpressoraLabel.Text = drTerminal("DSC_IMPRESSORAS_FISCAL").ToString
                End If
                If drTerminal("DSC_IMPRESSORAS_CHEQUE").ToString <> String.Empty Then
                    ChequeLabel.Text = drTerminal("DSC_IMPRESSORAS_CHEQUE").ToString
                End If
                If drTerminal("DSC_GAVETAS").ToString <> String.Empty Then
                    GavetaLabel.Text = drTerminal("DSC_GAVETAS").ToString
                End If
                If drTerminal("DSC_BALANCA").ToString <> String.Empty Then
                    BalancaLabel.Text = drTerminal("DSC_BALANCA").ToString
                End If
                If drTerminal("NRO_MODELO").ToString <> String.Empty Then
                    ModeloTextBox.Text = drTerminal("NRO_MODELO").ToString
                End If
                If drTerminal("NRO_SERIE").ToString <> String.Empty Then
                    SerieTextBox.Text = drTerminal("NRO_SERIE").ToString
                End If
                If drTerminal("COD_IMPRESSORA_FISCAL").ToString <> String.Empty Then
                    ' Only printer code "0" lets the user choose SAT or NFC-e. FLG_TIPO_TERMINAL
                    ' "G" selects NFC-e and any other value selects SAT, and the label shows that
                    ' choice instead of the printer description.
                    If drTerminal("COD_IMPRESSORA_FISCAL").ToString = "0" Then
                        TipoPanel.Enabled = True
                        If drTerminal("FLG_TIPO_TERMINAL").ToString = sNFCE Then
                            NfceRadioButton.Checked = True
                            ImpressoraLabel.Text = "NFCE"
                        Else
                            SatRadioButton.Checked = True
                            ImpressoraLabel.Text = "SAT"
                        End If
                    Else
                        TipoPanel.Enabled = False
                    End If
                Else
                    TipoPanel.Enabled = False
                End If
                If drTerminal("FLG_TIPO_TERMINAL").ToString = sFISCAL AndAlso ProPublicas._bPaf Then
                    ConfiguracaoButton.Visible = True
                Else
                    ConfiguracaoButton.Visible = False
                End If
                If bVerifica Then
                    ' VerTela runs after every control is set, so the baseline matches what
                    ' Verificar rebuilds when nothing was edited.
                    VerTela(_sTabela)
                End If
                Habilitar()
            End If
        Catch ex As Exception
            Throw New Exception("Preenche" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a terminal of the current store. With bPrimeiro True it calls ClassComando.Terminal
    ''' with an empty number and shows the first row returned, or enters new mode through
    ''' F4Button_Click when the store has none. With False it looks up the typed number after a
    ''' save, replaces _drTerminal and retakes the baseline without repainting, since the screen
    ''' already holds the saved values.
    ''' </summary>
    Private Sub Pesquisa(ByVal bPrimeiro As Boolean)
        Dim dtTerminal As New DataTable
        Try
            If bPrimeiro Then
                _oComando.CommandText = ClassComando.Terminal(ProPublicas.sCodLoja, String.Empty)
                If _oAdo.GenericReadSql(dtTerminal, _oComando, "Terminal", Nothing, True) AndAlso dtTerminal.Rows.Count > 0 Then
                    _drTerminal = dtTerminal.Rows(0)
                    Preenche(_drTerminal, True)
                Else
                    F4Button_Click(New Object, New EventArgs)
                End If
            Else
                _oComando.CommandText = ClassComando.Terminal(ProPublicas.sCodLoja, Trim(TerminalTextBox.Text))
                If _oAdo.GenericReadSql(dtTerminal, _oComando, "Terminal", Nothing, True) AndAlso dtTerminal.Rows.Count > 0 Then
                    _drTerminal = dtTerminal.Rows(0)
                    VerTela(_sTabela)
                    Habilitar()
                End If
            End If
        Catch ex As Exception
            Throw New Exception()
        End Try
    End Sub

    ''' <summary>
    ''' Runs Verificar with a flag it can reset. If a required field is missing after the user
    ''' agrees to save, or the user declines to abandon a new terminal, bSair becomes False and the
    ''' form stays open.
    ''' </summary>
    Private Sub Sair(ByVal bSair As Boolean)
        Try
            Verificar(bSair)
            If bSair Then
                Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Required-field check used before every save. It returns False after showing one message for
    ''' the first missing field: number, then description, then, for printer codes "0" and "N" on a
    ''' loaded row, series and model. Exit Try skips to the return with bRetorno still False.
    ''' </summary>
    Private Function VerCampo() As Boolean
        Dim bRetorno As Boolean
        Try
            bRetorno = False
            If TerminalTextBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Por Favor Informe um Número de Terminal !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Try
            End If
            If DescricaoTextBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Por Favor Informe Uma Descrição Para o Terminal !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Try
            End If
            If _drTerminal IsNot Nothing Then
                If _drTerminal("COD_IMPRESSORA_FISCAL").ToString.Trim = "0" OrElse _drTerminal("COD_IMPRESSORA_FISCAL").ToString.Trim = "N" Then
                    If SerieTextBox.Text.Trim = String.Empty Then
                        MessageBox.Show(Me, "Por Favor Informe o Número de Série !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Try
                    End If
                    If ModeloTextBox.Text.Trim = String.Empty Then
                        MessageBox.Show(Me, "Por Favor Informe o  Modelo !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Try
                    End If
                End If
            End If
            bRetorno = True
        Catch ex As Exception
            Throw New Exception("VerCampo" & vbCrLf & ex.Message)
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Decides what happens to the screen before leaving it. In edit mode it rebuilds _sTela and,
    ''' only if that differs from _sTabela, asks to save and calls Atualizar(False). In new mode
    ''' with bSair False it validates and inserts through Atualizar(True) without asking. In new
    ''' mode with bSair True it asks whether to abandon the new terminal. bSair is ByRef so the
    ''' caller learns when leaving must be cancelled; callers that pass the literal False see no
    ''' change.
    ''' </summary>
    Private Function Verificar(ByRef bSair As Boolean) As Boolean
        Dim bRetorno As Boolean
        Try
            bRetorno = False
            If F4Button.Enabled Then
                VerTela(_sTela)
                If _sTabela <> _sTela Then
                    If MessageBox.Show(Me, "Deseja Salvar a Alteração ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        If VerCampo() Then
                            bRetorno = Atualizar(False)
                        Else
                            bSair = False
                        End If
                    End If
                End If
            ElseIf Not bSair Then
                If VerCampo() Then
                    bRetorno = Atualizar(True)
                End If
            Else
                bRetorno = MessageBox.Show(Me, "Deseja Abandonar o Cadastro do Terminal?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes
                If Not bRetorno Then
                    bSair = False
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Verificar" & vbCrLf & ex.Message)
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Builds the comparison string from the visible fields and the row-only settings the dialogs
    ''' change (text file flag, copies, ports). Only equality between two results matters. For
    ''' example, changing the series from "001" to "002" changes the string and triggers the save
    ''' prompt in Verificar.
    ''' </summary>
    Private Sub VerTela(ByRef sDados As String)
        Try
            sDados = String.Empty
            sDados = sDados & TerminalTextBox.Text.Trim
            sDados = sDados & DescricaoTextBox.Text.Trim
            If SimRadioButton.Checked Then
                sDados = sDados & "S"
            Else
                sDados = sDados & "N"
            End If
            ' The SAT/NFC-e letter is included even when TipoPanel is disabled, so it differs
            ' between snapshots only if the radio choice changes.
            If SatRadioButton.Checked Then
                sDados = sDados & "S"
            Else
                sDados = sDados & "G"
            End If
            sDados = sDados & ImpressoraLabel.Text.Trim
            sDados = sDados & GavetaLabel.Text.Trim
            sDados = sDados & BalancaLabel.Text.Trim
            sDados = sDados & ChequeLabel.Text.Trim
            sDados = sDados & ModeloTextBox.Text.Trim
            sDados = sDados & SerieTextBox.Text.Trim
            If _drTerminal IsNot Nothing Then
                If _drTerminal("FLG_ARQUIVO_TEXTO") IsNot Nothing Then
                    sDados = sDados & _drTerminal("FLG_ARQUIVO_TEXTO").ToString
                End If
                If _drTerminal("QTD_VIAS_CUPOM") IsNot Nothing Then
                    sDados = sDados & _drTerminal("QTD_VIAS_CUPOM").ToString
                End If
                If _drTerminal("IDE_PORTA") IsNot Nothing Then
                    sDados = sDados & _drTerminal("IDE_PORTA").ToString
                End If
                If _drTerminal("IDE_PORTA_BALANCA") IsNot Nothing Then
                    sDados = sDados & _drTerminal("IDE_PORTA_BALANCA").ToString
                End If
                If _drTerminal("IDE_PORTA_GAVETA") IsNot Nothing Then
                    sDados = sDados & _drTerminal("IDE_PORTA_GAVETA").ToString
                End If
                If _drTerminal("IDE_PORTA_CHEQUE") IsNot Nothing Then
                    sDados = sDados & _drTerminal("IDE_PORTA_CHEQUE").ToString
                End If
            End If
        Catch ex As Exception
            Throw New Exception("VerTela" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a terminal with the typed number already exists in the store, after
    ''' warning the user and selecting the number for correction. The returned row's COD_TERMINAL is
    ''' compared to the typed text, so a query that returns some other terminal does not count.
    ''' </summary>
    Private Function VerTerminal() As Boolean
        Dim bRetorno As Boolean
        Dim dtTerminal As New DataTable
        Try
            bRetorno = False
            _oComando.CommandText = ClassComando.Terminal(ProPublicas.sCodLoja, Trim(TerminalTextBox.Text))
            If _oAdo.GenericReadSql(dtTerminal, _oComando, "Terminal", Nothing, True) AndAlso dtTerminal.Rows.Count > 0 AndAlso dtTerminal.Rows(0)("COD_TERMINAL").ToString = Trim(TerminalTextBox.Text) Then
                MessageBox.Show(Me, "Número de Terminal já Cadastrado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                TerminalTextBox.SelectAll()
                TerminalTextBox.Select()
                bRetorno = True
            End If
        Catch ex As Exception
            Throw New Exception("VerTerminal" & vbCrLf & ex.Message)
        End Try
        Return bRetorno
    End Function

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Enter moves focus along a fixed path: terminal number, description, series, model, Sim, then
    ''' the menu button; Não also jumps to the menu button. sender.name is resolved late bound, so
    ''' the Case strings must match the controls' Name values.
    ''' </summary>
    Private Sub Campos_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TerminalTextBox.KeyDown, DescricaoTextBox.KeyDown, SimRadioButton.KeyDown, NaoRadioButton.KeyDown, ModeloTextBox.KeyDown, SerieTextBox.KeyDown
        Try
            If e.KeyValue = 13 Then
                Select Case sender.name
                    Case "DescricaoTextBox"
                        SerieTextBox.Select()
                    Case "ModeloTextBox"
                        SimRadioButton.Select()
                    Case "NaoRadioButton"
                        MenuButton.Select()
                    Case "SerieTextBox"
                        ModeloTextBox.Select()
                    Case "SimRadioButton"
                        MenuButton.Select()
                    Case "TerminalTextBox"
                        DescricaoTextBox.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Series and model accept only digits and control keys such as Backspace.
    ''' </summary>
    Private Sub Cmpos_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ModeloTextBox.KeyPress, SerieTextBox.KeyPress
        Try
            If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campo_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Keyboard shortcuts. The F-key cases call the button handlers directly, and each handler
    ''' checks its button's Enabled state, so a shortcut does nothing while its button is disabled.
    ''' Alt+F opens the fiscal menu in PAF mode. N with any modifier opens FormInicial for terminals
    ''' with printer code "N", passing series, model and number.
    ''' </summary>
    Private Sub FormImp001_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Dim frmInicial As New FormInicial
        Try
            Select Case e.KeyCode
                Case Keys.F
                    If ModifierKeys = Keys.Alt AndAlso ProPublicas._bPaf Then
                        e.Handled = True
                        GeraPaf.Tela.MenuFiscal(Me)
                    End If
                Case Keys.F3
                    F3Button_Click(sender, New EventArgs)
                Case Keys.F4
                    F4Button_Click(sender, New EventArgs)
                Case Keys.F8
                    F8Button_Click(sender, New EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
                Case Keys.N
                    If ModifierKeys <> Keys.None AndAlso _drTerminal IsNot Nothing AndAlso _drTerminal("COD_IMPRESSORA_FISCAL").ToString = "N" Then
                        frmInicial._sNroSerie = SerieTextBox.Text.Trim
                        frmInicial._sNroModelo = ModeloTextBox.Text.Trim
                        frmInicial._sTerminal = TerminalTextBox.Text.Trim
                        frmInicial.ShowDialog(Me)
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormImp001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Turns typed letters to upper case before the focused control handles them.
    ''' </summary>
    Private Sub FormImp001_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        If Char.IsLetter(e.KeyChar) Then
            e.KeyChar = Char.ToUpper(e.KeyChar)
        End If
    End Sub

    ''' <summary>
    ''' Terminal numbers accept only digits and control keys, which keeps the zero padding in
    ''' MenuButton_Click meaningful.
    ''' </summary>
    Private Sub TerminalTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TerminalTextBox.KeyPress
        Try
            If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TerminalTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the ECF data screen for this terminal only after
    ''' Conexao.Permissao.Autoriza_Modulo_Funcao grants the user function 486 in the current store.
    ''' </summary>
    Private Sub ButtonDadosECF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonDadosECF.Click
        Dim frmEcf As DadosEcf.FormEcf = Nothing
        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(486, ProPublicas.sUser, ProPublicas.sCodLoja, CType(GenericCommand.GenericConnection, SqlConnection), False, "", False) Then
                frmEcf = New DadosEcf.FormEcf
                frmEcf._tpConexao = Auxiliar.TipoConexao.SqlServer
                frmEcf._sNroTerminal = TerminalTextBox.Text.Trim
                frmEcf.ShowDialog(Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ButtonDadosECF_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If frmEcf IsNot Nothing Then
                frmEcf.Dispose()
                frmEcf.Refresh()
                frmEcf = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks for duplicates when the number field loses focus. In new mode a typed number is
    ''' looked up through VerTerminal. An empty number is reported unless focus went to the exit
    ''' button, and BeginInvoke returns focus to the field so that Select runs after the current
    ''' focus change completes. In edit mode the check runs only if the text differs from the loaded
    ''' row's number.
    ''' </summary>
    Private Sub TerminalTextBox_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TerminalTextBox.Validated
        Try
            If F4Button.Enabled Then
                If _drTerminal IsNot Nothing AndAlso _drTerminal("COD_TERMINAL").ToString <> Trim(TerminalTextBox.Text) Then
                    VerTerminal()
                End If
            ElseIf TerminalTextBox.Text.Trim <> String.Empty Then
                VerTerminal()
            ElseIf Not F9Button.Focused Then
                MessageBox.Show(Me, "Por Favor Informe um Número de Terminal?", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                BeginInvoke(New MethodInvoker(AddressOf TerminalTextBox.Select))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TerminalTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
