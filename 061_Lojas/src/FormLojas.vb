' Maintains store records in a Windows Forms screen: it lists, shows, creates, edits and deletes
' stores through one shared command object and the data helpers of the Conexao and Almevik
' libraries. The screen has two modes keyed on F4Button.Enabled: True means a loaded store is
' being edited, and False means a new store is being typed in. Loading runs Pesquisar, then
' Preenche, then LerTela, which keeps a text snapshot of the screen. Saving runs F12Button_Click,
' then Verificacao, then UpdateLoja or InsertLoja, and an update runs only when a fresh snapshot
' differs from the kept one. A new store can also receive data copied from an existing store,
' using the answers gathered in F4Button_Click.
Imports System.Windows
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Auxiliares.Util
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Almevik.ProPublicas
Imports Almevik.StringConexao
''' <summary>
''' Function keys drive the screen through FormLojas_KeyDown: F3 searches, F4 starts a new store, F8
''' deletes (only when _bAdmin is set), F9 or Escape closes, and F12 saves.
''' </summary>
Public Class FormLojas
    ''' <summary>
    ''' Every query in the form goes through this one command. Each method overwrites CommandText,
    ''' and the methods that send values call Parameters.Clear first, so only one command can be
    ''' prepared at a time.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New GenericSql
    ''' <summary>
    ''' Its DToS result supplies the date argument passed to Registra_Ocor when a store is deleted.
    ''' </summary>
    Private _oData As New Data
    ''' <summary>
    ''' Row of the store on screen. Preenche copies it into the controls, and Pesquisar("P")
    ''' restores the previous row when the browse returns Nothing.
    ''' </summary>
    Private _drLoja As DataRow
    ''' <summary>
    ''' LerTela snapshot of the screen as last loaded or saved. VerAlteracao compares a fresh
    ''' snapshot against it, so a store with no edits is not updated.
    ''' </summary>
    Private _sTabela As String = New String("")
    ''' <summary>
    ''' Latest snapshot taken by VerAlteracao.
    ''' </summary>
    Private _sTela As String = New String("")
    ''' <summary>
    ''' Code of the store picked in _frmLoja as the copy source for a new store. When it is empty,
    ''' InsertLoja looks for a source itself.
    ''' </summary>
    Private _sCodSel As String = New String("")
    ''' <summary>
    ''' Wait message shown while a store is deleted. F8Button_Click creates a new instance for each
    ''' delete and closes it in Finally.
    ''' </summary>
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Set in F4Button_Click when the user agrees to copy fiscal operations. It is passed to
    ''' Inicial in InsertLoja and cleared after a successful insert.
    ''' </summary>
    Private _bOperacao As Boolean
    ''' <summary>
    ''' Set in F4Button_Click from the Controlados question and passed to Inicial together with
    ''' _bOperacao.
    ''' </summary>
    Private _bControlado As Boolean
    ''' <summary>
    ''' The F8 key reaches F8Button_Click only while this is True.
    ''' </summary>
    Public _bAdmin As Boolean = False
    ''' <summary>
    ''' When True at load, the form opens straight into new-store mode. A failed insert sets it back
    ''' to False.
    ''' </summary>
    Public _bCadastra As Boolean = False
    ''' <summary>
    ''' Store picker reused for every new store. F4Button_Click sets bUnico before showing it, then
    ''' reads bSair and arrCodLojas after it closes.
    ''' </summary>
    Private _frmLoja As New Almevik.FormLoja


    ''' <summary>
    ''' A switch raises CheckedChanged on both buttons, once for the button turned off and once for
    ''' the one turned on. Only the event from the checked button acts, so HabilitaFiscal runs once
    ''' per switch.
    ''' </summary>
    Private Sub BaseRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CalreliaRadioButton.CheckedChanged, BaseRadioButton.CheckedChanged
        Try
            If CBool(sender.Checked) Then
                Select Case sender.name
                    Case "BaseRadioButton"
                        HabilitaFiscal(True)
                    Case "CalreliaRadioButton"
                        HabilitaFiscal(False)
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Starts new-store mode by disabling F4Button, which every other method reads as the insert
    ''' flag. The Enabled guard makes a second F4 press do nothing until a save succeeds or an error
    ''' enables the button again.
    ''' </summary>
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        Try
            If F4Button.Enabled Then
                F4Button.Select()
                F4Button.Enabled = False
                ' Clearing first also resets the radio buttons to Base and the branch to "Outros",
                ' so every new store starts from the same defaults.
                LimpaTela()
                If Not CodigoTextBox.Enabled = True Then
                    CodigoTextBox.Enabled = True
                End If
                CodigoTextBox.Select()
                ' With no current store code in sCodLoja, nothing can be copied. Both copy flags
                ' are cleared and no questions are asked.
                If sCodLoja = String.Empty Then
                    _bOperacao = False
                    _bControlado = False
                Else
                    ' A Yes opens the picker. If the picker is not cancelled and returns at least
                    ' one code, the first code becomes the copy source in _sCodSel. Any other
                    ' outcome leaves _sCodSel empty, and InsertLoja then finds a source on its
                    ' own.
                    _bOperacao = MessageBox.Show("Confirma Cadastro de  Operações Fiscais Para a Nova Loja ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
                    _sCodSel = String.Empty
                    If _bOperacao Then

                        _frmLoja.bUnico = True
                        _frmLoja.ShowDialog(Me)
                        If (Not _frmLoja.bSair) AndAlso _frmLoja.arrCodLojas.Count > 0 Then
                            _sCodSel = _frmLoja.arrCodLojas(0).ToString
                        End If
                    End If
                    ' Button2 makes No the default answer to the Controlados question, unlike the
                    ' fiscal question above.
                    _bControlado = MessageBox.Show("Confirma Cadastro de Controlados Para a Nova Loja ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes
                End If
            End If
        Catch ex As Exception
            ' Enabling the button again on error returns the screen to edit mode, so the user is
            ' not stuck in a half-started insert.
            F4Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the browse of all stores through Pesquisar("P"). The button stays disabled while the
    ''' browse is open, so a second click cannot start another browse.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        Try
            If F3Button.Enabled Then
                F3Button.Select()
                F3Button.Enabled = False
                Pesquisar("P")
                F3Button.Enabled = True
            End If
        Catch ex As Exception
            F3Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the store whose code is in CodigoTextBox after a Yes answer. In this class it is
    ''' reached from FormLojas_KeyDown only when _bAdmin is True. After a successful delete,
    ''' Pesquisar("A") reloads the first store, and it switches to new-store mode when no store is
    ''' left.
    ''' </summary>
    Private Sub F8Button_Click(sender As Object, e As EventArgs)
        Try
            If MessageBox.Show("Todas as Informações Referente a Loja " & Trim(CodigoTextBox.Text) & " Serão Apagadas !" & vbNewLine & " Confirma Exclusão da Loja ?", _
                              "Atenção", MessageBoxButtons.YesNo, _
                  MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                ' A new alert is created for each delete, because FechaShow closed the one from
                ' the previous delete.
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Aguarde..."
                _oMsg.Show(Me)
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()

                ' CommandLojas.Deleta_Loja receives only @CODLOJA, taken from the code field as
                ' shown on screen.
                _oComando.CommandText = CommandLojas.Deleta_Loja()
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", Trim(CodigoTextBox.Text))
                End With

                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()

                ' The occurrence is logged only when the delete succeeded and the deleted code
                ' differs from sCodLoja. The logged date is the billing date of drEmpresa when
                ' that row exists, and today otherwise.
                If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True) Then
                    If sCodLoja <> Trim(CodigoTextBox.Text) Then
                        If drEmpresa IsNot Nothing Then
                            Registra_Ocor("Deletou Loja " + My.Computer.Name + vbNewLine + Trim(CodigoTextBox.Text), _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "E", sCodLoja, Almevik.ProPublicas.sUser, Nothing)
                        Else
                            Registra_Ocor("Deletou Loja " + My.Computer.Name + vbNewLine + Trim(CodigoTextBox.Text), _oData.DToS(Date.Now), sCodLoja, "E", sCodLoja, Almevik.ProPublicas.sUser, Nothing)
                        End If
                    End If
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()
                    Pesquisar("A")
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8button_click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This also runs when the user answers No, so FechaShow receives the form-level alert
            ' whether or not it was shown.
            FechaShow(_oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' Closing is the only action here. F9 and Escape both route to this handler from
    ''' FormLojas_KeyDown.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Select()
                F9Button.Enabled = False
                Me.Close()
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the screen once Verificacao passes. In edit mode (F4Button enabled) it updates only
    ''' when VerAlteracao sees a change, and in new-store mode it inserts. A successful save
    ''' refreshes _sTabela, so a second F12 without edits does nothing.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Select()
                F12Button.Enabled = False
                If Verificacao() Then
                    If F4Button.Enabled Then
                        If VerAlteracao() Then
                            If Not UpdateLoja() Then
                                MessageBox.Show("Não Foi Possível Atualizar o Cadastro da Loja !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Else
                                _sTabela = LerTela()
                            End If
                        End If
                    Else
                        ' After a failed insert the form stays in new-store mode with the typed
                        ' data kept, and _bCadastra is cleared.
                        If Not InsertLoja() Then
                            _bCadastra = False
                            MessageBox.Show("Não Foi Possível Cadastrar Uma Nova Loja !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Else
                            ' Success switches to edit mode: the code is locked, the copy flag is
                            ' cleared and F4 is enabled again. The next F12 therefore updates this
                            ' store instead of inserting it a second time.
                            _bOperacao = False
                            CodigoTextBox.Enabled = False
                            _sTabela = LerTela()
                            F4Button.Enabled = True
                        End If

                    End If
                End If
                ' Reached after a successful save and after a failed validation alike, so the save
                ' button is always usable again. Only an exception uses the Catch to enable it.
                F12Button.Enabled = True

            End If
        Catch ex As Exception
            F12Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Shows a checked Multiloja box in red and an unchecked one in black, which marks stores saved
    ''' with FLAG_EMPRESA "M".
    ''' </summary>
    Private Sub MultilojaCheckBox_CheckedChanged(sender As Object, e As EventArgs)
        Try
            If MultilojaCheckBox.Checked Then
                MultilojaCheckBox.ForeColor = Color.Red
            Else
                MultilojaCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro MultilojaCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the regime list from CommandLojas.Regime, starting with a blank item so a store can be
    ''' saved without a regime. Errors are rethrown with the method name added, and FormLojas_Load
    ''' shows them.
    ''' </summary>
    Private Sub CarregaCombo()
        Dim dt As New DataTable
        Dim dr As DataRow
        Try
            RegimeComboBox.Items.Add("")
            _oComando.CommandText = CommandLojas.Regime()
            If _oAdo.GenericReadSql(dt, _oComando, "Regime", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    For Each dr In dt.Rows
                        RegimeComboBox.Items.Add(dr("DSC_REGIME").ToString)
                    Next
                End If
            End If

        Catch ex As Exception
            Throw New Exception("CarregaCombo - " & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the branch list from CommandLojas.Ramo and selects "Outros" only when rows came back.
    ''' No blank item is added, and LimpaTela also resets the text to "Outros", which RetornaRamo
    ''' turns into code "O".
    ''' </summary>
    Private Sub CarregaRamo()
        Dim dt As New DataTable
        Dim dr As DataRow
        Try
            _oComando.CommandText = CommandLojas.Ramo()
            If _oAdo.GenericReadSql(dt, _oComando, "ramo", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    For Each dr In dt.Rows
                        RamoComboBox.Items.Add(dr("DSC_RAMO").ToString)
                    Next
                    RamoComboBox.Text = "Outros"
                End If
            End If

        Catch ex As Exception
            Throw New Exception("CarregaUF - " & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the UF list after a leading blank item. Verificacao rejects the blank, so a UF must be
    ''' picked before saving.
    ''' </summary>
    Private Sub CarregaUF()
        Dim dt As New DataTable
        Dim dr As DataRow
        Try
            UFComboBox.Items.Add("")
            _oComando.CommandText = CommandLojas.UF()
            If _oAdo.GenericReadSql(dt, _oComando, "UF", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    For Each dr In dt.Rows
                        UFComboBox.Items.Add(dr("UF").ToString)
                    Next
                End If
            End If

        Catch ex As Exception
            Throw New Exception("CarregaUF - " & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The connection must be assigned before any loader runs, because every query goes through
    ''' _oComando. After the lists are filled, the form either starts a new store (when _bCadastra
    ''' is set) or shows the first store with Pesquisar("A").
    ''' </summary>
    Private Sub FormLojas_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim sPath As String = String.Empty

        Try
            ' When debug.ini exists in the current directory, its Geral/Path entry is read into
            ' sPath. Otherwise sPath falls back to the current directory.
            If IO.File.Exists(CurDir() & "\debug.ini") Then
                objINI.VarIni("Geral", "Path", sPath, CurDir() & "\debug.ini", "R")
            End If
            If sPath = String.Empty Then
                sPath = CurDir()
            End If

            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            CarregaCombo()
            CarregaUF()
            CarregaRamo()
            If _bCadastra Then
                F4Button_Click(sender, New EventArgs)

            Else
                Pesquisar("A")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormLojas_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Base Fiscal enables the remote database fields and disables Máquina. Calrelia does the
    ''' reverse.
    ''' </summary>
    Private Sub HabilitaFiscal(bHab As Boolean)
        Try
            IpTextBox.Enabled = bHab
            BancoTextBox.Enabled = bHab
            UsuarioTextBox.Enabled = bHab
            SenhaTextBox.Enabled = bHab
            MaquinaTextBox.Enabled = Not bHab
        Catch ex As Exception
            Throw New Exception("Erro HabilitaFiscal - " & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts the store row, then optionally copies data from a source store. It returns False
    ''' when it refuses, when the insert fails, or when it throws.
    ''' </summary>
    Private Function InsertLoja() As Boolean
        ' "L" marks a single store and "M" is used when the Multiloja box is checked. Preenche
        ' maps "M" back to a checked box.
        Dim sFlag As String = "L"
        Dim sCodPrd As String = String.Empty
        Dim dt As New DataTable
        Dim _ofrmMsg As New FrmShowAlert
        Dim bTemPrd As Boolean

        Try
            _ofrmMsg.lblMSG.Text = "Cadastranto Loja"
            _ofrmMsg.Show(Me)
            _ofrmMsg.lblMSG.Refresh()
            _ofrmMsg.Refresh()

            ' A source picked in the dialog already shows there is a store to copy from. Otherwise
            ' Loja() decides, and it also returns True when sCodLoja is empty.
            If Not _sCodSel = String.Empty Then
                bTemPrd = True
            Else
                bTemPrd = Loja()
            End If

            ' Without a source store, the insert is refused when VerificaProduto finds products
            ' already registered. With no products, the store is inserted and nothing is copied.
            If Not bTemPrd Then
                If VerificaProduto() Then
                    MessageBox.Show(Me, " Para Adicionar uma Nova Loja, Deve-se Utilizar Outro Sistema Com a Loja Principal Configurada ! Em Caso de Dúvidas, Favor Entrar em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            End If

            If MultilojaCheckBox.Checked Then
                sFlag = "M"
            End If

            _oComando.CommandText = CommandLojas.InsertLojas()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", Trim(CodigoTextBox.Text))
                .AddWithValue("@DSCLOJA", Trim(DescricaoTextBox.Text))
                .AddWithValue("@FLAGEMPRESA", sFlag)
                .AddWithValue("@CODGRUPO", DBNull.Value)
                .AddWithValue("@QTDPARCELAS", 0)
                .AddWithValue("@DSCRAZAOSOCIAL", Trim(RazaoTextBox.Text))
                .AddWithValue("@NROCNPJ", Trim(CnpjTextBox.Text))
                .AddWithValue("@NROIMOVEL", Trim(NumeroTextBox.Text))
                .AddWithValue("@DSCEMAIL", Trim(EmailTextBox.Text))
                .AddWithValue("@DSCFANTASIA", Trim(FantasiaTextBox.Text))
                .AddWithValue("@DSCBAIRRO", Trim(BairroTextBox.Text))
                .AddWithValue("@DSCENDERECO", Trim(EnderecoTextBox.Text))
                .AddWithValue("@NROCEP", Trim(CepTextBox.Text))
                .AddWithValue("@DSCMUNICIPIO", Trim(MunicipioTextBox.Text))
                .AddWithValue("@NRODDD", Trim(dddTextBox.Text))
                .AddWithValue("@NROTELEFONE", Trim(TelefoneTextBox.Text))
                .AddWithValue("@UF", Trim(UFComboBox.Text))
                .AddWithValue("@DSCINSCRICAOESTADUAL", Trim(InscricaoTextBox.Text))
                .AddWithValue("@SMTPEMAIL", Trim(SmtpTextBox.Text))
                .AddWithValue("@CODRAMO", RetornaRamo())
                ' An empty port is stored as NULL. Any other text goes through Convert.ToInt32,
                ' and a number beyond the Int32 range throws, which the Catch below turns into a
                ' False result with a message.
                If Trim(PortaTextBox.Text) = String.Empty Then
                    .AddWithValue("@NROPORTA", DBNull.Value)
                Else
                    .AddWithValue("@NROPORTA", Convert.ToInt32(Trim(PortaTextBox.Text)))
                End If
                ' From here on, the values not read from controls are starting settings.
                ' UpdateLoja never sends them, so saving an edit keeps whatever was written at
                ' insert time.
                .AddWithValue("@FLGCODIGOCLIENTE", "S")
                .AddWithValue("@FLGCODIGODEPENDENTE", "S")
                .AddWithValue("@FLGCODIGOORCAMENTO", "S")
                .AddWithValue("@FLGCODIGOPRODUTO", "U")
                .AddWithValue("@FLGCODIGOFORNECEDOR", "S")
                .AddWithValue("@FLGCADASTROPRODUTO", "N")
                .AddWithValue("@NROIP", Trim(IpTextBox.Text))
                .AddWithValue("@DSCUSUARIO", Trim(UsuarioTextBox.Text))
                .AddWithValue("@DSCBANCO", Trim(BancoTextBox.Text))
                .AddWithValue("@PWDBANCO", Trim(SenhaTextBox.Text))
                .AddWithValue("@CODREGIME", GetCodTab(RegimeComboBox.Text, "REGIME", DBNull.Value, Nothing))
                .AddWithValue("@NROLICENCA", Trim(LicencaTextBox.Text))
                .AddWithValue("@NROFAX", Trim(FaxTextBox.Text))
                .AddWithValue("@DDDFAX", Trim(dddfaxTextBox.Text))
                .AddWithValue("@CODVERSAO", Trim(VersaoTextBox.Text))
                .AddWithValue("@CODVERSAOCOFINS", Trim(VersaoCofinsTextBox.Text))
                .AddWithValue("@CODSUFRAMA", Trim(SuframaTextBox.Text))
                .AddWithValue("@CODATIVIDADE", Trim(AtividadeTextBox.Text))
                .AddWithValue("@CODPERFIL", Trim(PerfilTextBox.Text))
                ' "B" is sent when Base is checked and "I" for Calrelia. Preenche reads "I" as
                ' Calrelia and any other value as Base.
                If BaseRadioButton.Checked Then
                    .AddWithValue("@FLGFISCAL", "B")
                Else
                    .AddWithValue("@FLGFISCAL", "I")
                End If
                .AddWithValue("@FLGTROCO", "D")
                .AddWithValue("@FLGCOMPRACLIENTE", "N")
                .AddWithValue("@FLGSOMAQUANTIDADE", "S")
                .AddWithValue("@CODDESCONTOVENDEDOR", DBNull.Value)
                .AddWithValue("@FLGCONFIRMAORCAMENTO", "S")
                .AddWithValue("@FLGSOBREDESCONTO", "N")
                .AddWithValue("@IDECASASQUANTIDADE", 0)
                .AddWithValue("@IDECASASVALOR", 2)
                .AddWithValue("@FLGMARGEMFIXO", "S")
                .AddWithValue("@FLGSEMESTOQUE", "S")
                .AddWithValue("@FLGARREDONDAMENTO", "N")
                .AddWithValue("@FLGACRESCIMO", "N")
                .AddWithValue("@NRODIASBACKUP", "35")
                .AddWithValue("@NRODIASORCAMENTO", "0")
                .AddWithValue("@PERMAXIMOPRECO", 50)
                .AddWithValue("@FLGCOMISSAO", "N")
                .AddWithValue("@FLGQUANTIDADE", "N")
                .AddWithValue("@FLGESTOQUE", "S")
                .AddWithValue("@PERACRESCIMO", 0)
                .AddWithValue("@QTDDIAS", "5")
                .AddWithValue("@DSCMAQUINA", MaquinaTextBox.Text.Trim)
                .AddWithValue("@DSCCONTATO", ContatoTextBox.Text.Trim)
            End With

            ' The @PWDEMAIL placeholder is replaced in the SQL text by CONVERT(VARBINARY,'...').
            ' Single quotes in the password are doubled so the text stays inside the quoted
            ' literal.
            _oComando.CommandText = _oComando.CommandText.Replace("@PWDEMAIL", "CONVERT(VARBINARY,'" & SenhaSmtpTextBox.Text.Replace("'", "''") & "')")


            ' The result is set here, so the copy step below only adds data. An exception thrown
            ' during the copy still reaches the Catch and turns the result into False, even though
            ' the row is already inserted.
            InsertLoja = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
            If InsertLoja Then
                If bTemPrd Then
                    _ofrmMsg.lblMSG.Text = "Verificando Produtos"
                    _ofrmMsg.lblMSG.Refresh()
                    _ofrmMsg.Refresh()
                    ' Sources are tried in this order: the store picked in the dialog, then the
                    ' store returned by Loja_Multiloja, then the first row of the full list whose
                    ' code is not the new one. Example: with stores 01 and 05 listed and new code
                    ' 01, the source is 05.
                    If _sCodSel = String.Empty Then
                        _oComando.CommandText = Almevik.StringConexao.Loja_Multiloja()
                        If _oAdo.GenericReadSql(dt, _oComando, "Loja", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                            sCodPrd = dt.Rows(0)("COD_LOJA")
                        Else
                            _oComando.CommandText = Almevik.StringConexao.Loja("")
                            If _oAdo.GenericReadSql(dt, _oComando, "Loja", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                                For i As Integer = 0 To dt.Rows.Count - 1
                                    ' The new store is skipped because the full list already
                                    ' contains it after the insert.
                                    If dt.Rows(i)("COD_LOJA") <> Trim(CodigoTextBox.Text) Then
                                        sCodPrd = dt.Rows(i)("COD_LOJA")
                                        Exit For
                                    End If
                                Next i
                            End If
                        End If
                    Else
                        sCodPrd = _sCodSel
                    End If

                    ' When no source is found, the store stays inserted without copied data and no
                    ' message is shown.
                    If sCodPrd <> String.Empty Then
                        ' Inicial builds the copy command from the two flags. @CODLOJA is the
                        ' source store, @CODLOJANOVA the new store, and @DATA the billing date
                        ' when drEmpresa exists, otherwise now.
                        _oComando.CommandText = Inicial(_bOperacao, _bControlado)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", sCodPrd)
                            .AddWithValue("@CODLOJANOVA", Trim(CodigoTextBox.Text))
                            If drEmpresa IsNot Nothing Then
                                .AddWithValue("@DATA", drEmpresa("DTA_FATURAMENTO"))
                            Else
                                .AddWithValue("@DATA", Date.Now)
                            End If
                        End With
                        ' A failed copy is reported, but the store row is already saved, so the
                        ' insert still counts as success and F12Button_Click switches to edit mode.
                        If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                            MessageBox.Show(Me, "Não Foi Possivel Adicionar Produtos a Esta Loja !", "Erro Produto", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            InsertLoja = False
            MessageBox.Show(Me, ex.Message, "Erro Insert", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_ofrmMsg)
        End Try
    End Function

    ''' <summary>
    ''' Joins the trimmed text of every editable control, plus the check and radio states as "True"
    ''' or "False", into one string used only to detect changes. A control added to the screen must
    ''' also be appended here, or edits to it will never trigger UpdateLoja.
    ''' </summary>
    Private Function LerTela() As String
        Try
            Return Trim(CodigoTextBox.Text) + _
            Trim(DescricaoTextBox.Text) + _
            Trim(FantasiaTextBox.Text) + _
            Trim(RazaoTextBox.Text) + _
            Trim(CnpjTextBox.Text) + _
            Trim(InscricaoTextBox.Text) + _
            Trim(MunicipioTextBox.Text) + _
            Trim(CepTextBox.Text) + _
            Trim(EnderecoTextBox.Text) + _
            Trim(NumeroTextBox.Text) + _
            Trim(BairroTextBox.Text) + _
            Trim(UFComboBox.Text) + _
            Trim(EmailTextBox.Text) + _
            Trim(dddTextBox.Text) + _
            Trim(TelefoneTextBox.Text) + _
            CStr(MultilojaCheckBox.Checked) + _
            Trim(SmtpTextBox.Text) + _
            Trim(SenhaSmtpTextBox.Text) + _
            Trim(RamoComboBox.Text) + _
            Trim(PortaTextBox.Text) + _
            Trim(IpTextBox.Text) + _
            Trim(UsuarioTextBox.Text) + _
            Trim(BancoTextBox.Text) + _
            Trim(SenhaTextBox.Text) + _
            Trim(RegimeComboBox.Text) + _
            Trim(LicencaTextBox.Text) + _
            Trim(FaxTextBox.Text) + _
            Trim(dddfaxTextBox.Text) + _
            Trim(VersaoTextBox.Text) + _
            Trim(VersaoCofinsTextBox.Text) + _
            Trim(SuframaTextBox.Text) + _
            Trim(AtividadeTextBox.Text) + _
            Trim(PerfilTextBox.Text) + _
            CStr(BaseRadioButton.Checked) + _
            CStr(CalreliaRadioButton.Checked) + _
            MaquinaTextBox.Text.Trim + _
            ContatoTextBox.Text.Trim
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Resets every control to its new-store value. Preenche calls it first because some fields
    ''' (Multiloja, port, branch) are set only when the row holds a matching value, and would
    ''' otherwise keep the previous store's data.
    ''' </summary>
    Private Sub LimpaTela()
        Try
            CodigoTextBox.Text = String.Empty
            DescricaoTextBox.Text = String.Empty
            FantasiaTextBox.Text = String.Empty
            RazaoTextBox.Text = String.Empty
            CnpjTextBox.Text = String.Empty
            InscricaoTextBox.Text = String.Empty
            MultilojaCheckBox.Checked = False
            MunicipioTextBox.Text = String.Empty
            CepTextBox.Text = String.Empty
            EnderecoTextBox.Text = String.Empty
            NumeroTextBox.Text = String.Empty
            BairroTextBox.Text = String.Empty
            UFComboBox.Text = String.Empty
            EmailTextBox.Text = String.Empty
            dddTextBox.Text = String.Empty
            TelefoneTextBox.Text = String.Empty
            SmtpTextBox.Text = String.Empty
            SenhaSmtpTextBox.Text = String.Empty
            RamoComboBox.Text = "Outros"
            RegimeComboBox.Text = String.Empty
            IpTextBox.Text = String.Empty
            UsuarioTextBox.Text = String.Empty
            BancoTextBox.Text = String.Empty
            SenhaTextBox.Text = String.Empty
            LicencaTextBox.Text = String.Empty
            FaxTextBox.Text = String.Empty
            dddfaxTextBox.Text = String.Empty
            VersaoTextBox.Text = String.Empty
            VersaoCofinsTextBox.Text = String.Empty
            PortaTextBox.Text = String.Empty
            SuframaTextBox.Text = String.Empty
            AtividadeTextBox.Text = String.Empty
            PerfilTextBox.Text = String.Empty
            ' When Base was not already checked, this raises BaseRadioButton_CheckedChanged and
            ' the remote database fields are enabled again.
            BaseRadioButton.Checked = True
            MaquinaTextBox.Text = String.Empty
            ContatoTextBox.Text = String.Empty

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the store in sCodLoja exists, and also when sCodLoja is empty. It returns
    ''' False when the read fails or finds no row. An exception shows a message and leaves the
    ''' result False.
    ''' </summary>
    Private Function Loja() As Boolean
        Dim dt As New DataTable
        Try
            _oComando.CommandText = Almevik.StringConexao.Loja(sCodLoja)
            Loja = _oAdo.GenericReadSql(dt, _oComando, "Loja", Nothing, True) AndAlso dt.Rows.Count > 0
            If Not Loja AndAlso sCodLoja = String.Empty Then
                Loja = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Loja", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' sTipo selects the search. "A" shows the first store, "N" reloads _drLoja for the code in
    ''' CodigoTextBox without refreshing the screen, and "P" opens the browse over all stores. When
    ''' "A" or "P" finds no store, the form switches to new-store mode, and any other value does
    ''' nothing.
    ''' </summary>
    Private Sub Pesquisar(sTipo As String)
        Dim dt As New DataTable
        Dim bNew As Boolean = False
        Dim Browse As New Almevik.FormbrowsePrd
        Dim _drAntes As DataRow = Nothing

        Try

            _oComando.CommandText = Almevik.StringConexao.Loja(String.Empty)
            Select Case sTipo.ToUpper
                Case "A"
                    ' Inserting TOP 1 after SELECT limits the read to one row, so only the first
                    ' store the query returns is shown. Example: "SELECT COD_LOJA" becomes "SELECT
                    ' TOP 1  COD_LOJA".
                    _oComando.CommandText = _oComando.CommandText.Replace("SELECT", "SELECT TOP 1 ")
                    If _oAdo.GenericReadSql(dt, _oComando, "Loja", Nothing, True) AndAlso dt.Rows.Count = 1 Then
                        _drLoja = dt.Rows(0)
                        Preenche()
                    Else
                        bNew = True
                    End If
                Case "N"

                    _oComando.CommandText = Almevik.StringConexao.Loja(Trim(CodigoTextBox.Text))
                    _oComando.CommandText = _oComando.CommandText.Replace("SELECT", "SELECT TOP 1 ")
                    If _oAdo.GenericReadSql(dt, _oComando, "Loja", Nothing, True) AndAlso dt.Rows.Count = 1 Then
                        _drLoja = dt.Rows(0)

                    End If

                Case "P"
                    If _drLoja IsNot Nothing Then
                        ' Keeps the row on screen so that cancelling the browse, which makes
                        ' BrowseTable return Nothing, restores it instead of leaving the screen
                        ' empty.
                        _drAntes = _drLoja
                    End If

                    ' "P" runs the unfiltered query built above, so the browse lists every store.
                    If _oAdo.GenericReadSql(dt, _oComando, "Loja", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                        _drLoja = Browse.BrowseTable(dt, "Lojas", "L", False, False, False, True, True, False, False)
                        If _drLoja Is Nothing AndAlso _drAntes IsNot Nothing Then
                            _drLoja = _drAntes
                        End If
                        ' If there was no previous row and the browse was cancelled, _drLoja is
                        ' Nothing and Preenche offers to create a new store.
                        Preenche()
                    Else
                        bNew = True
                    End If

            End Select

            If bNew Then
                F4Button_Click(New Object, New EventArgs)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Primeiro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Copies _drLoja into the controls, then keeps the LerTela snapshot as the baseline for
    ''' VerAlteracao. With no row, it asks whether to create a new store.
    ''' </summary>
    Private Sub Preenche()
        Try
            If _drLoja IsNot Nothing Then
                LimpaTela()
                With _drLoja
                    CodigoTextBox.Text = .Item("COD_LOJA").ToString
                    DescricaoTextBox.Text = .Item("DSC_LOJA").ToString
                    FantasiaTextBox.Text = .Item("DSC_FANTASIA").ToString
                    RazaoTextBox.Text = .Item("DSC_RAZAO_SOCIAL").ToString
                    InscricaoTextBox.Text = .Item("DSC_INSCRICAO_ESTADUAL").ToString
                    CnpjTextBox.Text = .Item("NRO_CNPJ").ToString
                    MunicipioTextBox.Text = .Item("DSC_MUNICIPIO").ToString
                    CepTextBox.Text = .Item("NRO_CEP").ToString
                    EnderecoTextBox.Text = .Item("DSC_ENDERECO").ToString
                    NumeroTextBox.Text = .Item("NRO_IMOVEL").ToString
                    BairroTextBox.Text = .Item("DSC_BAIRRO").ToString
                    UFComboBox.Text = .Item("UF").ToString
                    EmailTextBox.Text = .Item("DSC_EMAIL").ToString
                    dddTextBox.Text = .Item("NRO_DDD").ToString
                    TelefoneTextBox.Text = .Item("NRO_TELEFONE").ToString
                    If .Item("FLAG_EMPRESA").ToString = "M" Then
                        MultilojaCheckBox.Checked = True
                    End If
                    ' In edit mode the code is the key UpdateLoja writes to, so the field is
                    ' locked.
                    If F4Button.Enabled = True Then
                        CodigoTextBox.Enabled = False
                    End If
                    SmtpTextBox.Text = .Item("SMTP_EMAIL").ToString
                    SenhaSmtpTextBox.Text = .Item("PWD_EMAIL").ToString
                    ' Reverses RetornaRamo. A code outside this list leaves "Outros" from
                    ' LimpaTela on screen. Example: a stored "Z" shows as Outros and is written
                    ' back as "O" on the next update.
                    Select Case .Item("COD_RAMO").ToString
                        Case "A"
                            RamoComboBox.Text = "Alimentos"
                        Case "C"
                            RamoComboBox.Text = "Calçados/Roupas/Aces"
                        Case "F"
                            RamoComboBox.Text = "Fotografia"
                        Case "L"
                            RamoComboBox.Text = "Papelaria/Livraria"
                        Case "M"
                            RamoComboBox.Text = "Medicamentos"
                        Case "O"
                            RamoComboBox.Text = "Outros"
                        Case "R"
                            RamoComboBox.Text = "Restaurante"
                        Case "T"
                            RamoComboBox.Text = "Mat. de Construção"
                        Case "U"
                            RamoComboBox.Text = "Combustíveis"
                        Case "V"
                            RamoComboBox.Text = "Automotivo"
                        Case "X"
                            RamoComboBox.Text = "Móveis"
                    End Select
                    ' The port is shown only when it is positive. Zero stays blank and is saved
                    ' back as NULL.
                    If .Item("NRO_PORTA") > 0 Then
                        PortaTextBox.Text = .Item("NRO_PORTA").ToString
                    End If
                    IpTextBox.Text = .Item("NRO_IP").ToString
                    UsuarioTextBox.Text = .Item("DSC_USUARIO").ToString
                    BancoTextBox.Text = .Item("DSC_BANCO").ToString
                    SenhaTextBox.Text = .Item("PWD_BANCO").ToString
                    RegimeComboBox.Text = .Item("DSC_REGIME").ToString
                    LicencaTextBox.Text = .Item("NRO_LICENCA").ToString
                    dddfaxTextBox.Text = .Item("DDD_FAX").ToString
                    FaxTextBox.Text = .Item("NRO_FAX").ToString
                    VersaoTextBox.Text = .Item("COD_VERSAO").ToString
                    VersaoCofinsTextBox.Text = .Item("COD_VERSAO_COFINS").ToString
                    SuframaTextBox.Text = .Item("COD_SUFRAMA").ToString
                    AtividadeTextBox.Text = .Item("COD_ATIVIDADE").ToString
                    PerfilTextBox.Text = .Item("COD_PERFIL").ToString
                    If .Item("FLG_FISCAL").ToString = "I" Then
                        CalreliaRadioButton.Checked = True
                    Else
                        BaseRadioButton.Checked = True
                    End If

                    MaquinaTextBox.Text = .Item("DSC_MAQUINA").ToString
                    ContatoTextBox.Text = .Item("DSC_CONTATO").ToString

                End With
                ' The baseline is taken after every field is filled, so loading a store never
                ' counts as an edit.
                _sTabela = LerTela()
            Else
                If MessageBox.Show("Cadastrar Nova Loja ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    F4Button_Click(New Object, New EventArgs)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the branch text, compared in upper case, to its one-letter code. Empty text gives "M"
    ''' and any unlisted text gives "O". For example, "Medicamentos" and "" both give "M", and
    ''' "Padaria" gives "O".
    ''' </summary>
    Private Function RetornaRamo() As String
        Try
            RetornaRamo = String.Empty
            Select Case RamoComboBox.Text.ToUpper
                Case "ALIMENTOS"
                    RetornaRamo = "A"
                Case "CALÇADOS/ROUPAS/ACES"
                    RetornaRamo = "C"
                Case "FOTOGRAFIA"
                    RetornaRamo = "F"
                Case "PAPELARIA/LIVRARIA"
                    RetornaRamo = "L"
                Case "MEDICAMENTOS", ""
                    RetornaRamo = "M"
                Case "OUTROS"
                    RetornaRamo = "O"
                Case "RESTAURANTE"
                    RetornaRamo = "R"
                Case "MAT. DE CONSTRUÇÃO"
                    RetornaRamo = "T"
                Case "COMBUSTÍVEIS"
                    RetornaRamo = "U"
                Case "AUTOMOTIVO"
                    RetornaRamo = "V"
                Case "MÓVEIS"
                    RetornaRamo = "X"
                Case Else
                    RetornaRamo = "O"
            End Select

        Catch ex As Exception
            Throw New Exception("RetornaRamo -" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the screen differs from the last baseline. On error it returns False, so
    ''' no update is attempted.
    ''' </summary>
    Private Function VerAlteracao() As Boolean
        Try
            _sTela = LerTela()
            Return _sTela <> _sTabela
        Catch ex As Exception
            VerAlteracao = False
            MessageBox.Show(ex.Message, "Erro VerAlteracao", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try


    End Function

    ''' <summary>
    ''' Returns True when some store already has this CNPJ. The store query is cut at its first
    ''' "WHERE", or " ORDER BY E.DSC_LOJA" is removed, so a CNPJ filter can be appended. An error
    ''' counts as a duplicate, which blocks the insert.
    ''' </summary>
    Private Function VerCnpj() As Boolean
        Dim dt As New DataTable
        Try
            _oComando.CommandText = Almevik.StringConexao.Loja(String.Empty)
            If _oComando.CommandText.IndexOf("WHERE") >= 0 Then
                _oComando.CommandText = _oComando.CommandText.Substring(0, _oComando.CommandText.IndexOf("WHERE"))
            Else
                _oComando.CommandText = _oComando.CommandText.Replace(" ORDER BY E.DSC_LOJA", "")
            End If
            _oComando.CommandText += " WHERE  NRO_CNPJ = '" & Trim(CnpjTextBox.Text).Replace("'", "''") & "' "

            Return _oAdo.GenericReadSql(dt, _oComando, "Loja", Nothing, True) AndAlso dt.Rows.Count > 0

        Catch ex As Exception
            VerCnpj = True
            MessageBox.Show(ex.Message, "Erro VerCnpj", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when a store with the typed code exists. An error counts as taken, so
    ''' Verificacao refuses the insert.
    ''' </summary>
    Private Function VerCodigo() As Boolean
        Dim dt As New DataTable
        Try
            _oComando.CommandText = Almevik.StringConexao.Loja(Trim(CodigoTextBox.Text))
            Return _oAdo.GenericReadSql(dt, _oComando, "Loja", Nothing, True) AndAlso dt.Rows.Count > 0

        Catch ex As Exception
            VerCodigo = True
            MessageBox.Show(ex.Message, "Erro Vercodigo", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Checks the fields in order and stops at the first failure, showing a message and focusing
    ''' that control. The code-presence check and the duplicate checks for code and CNPJ apply only
    ''' in new-store mode. Description, trade name, a valid CNPJ and UF are required in both modes.
    ''' </summary>
    Private Function Verificacao() As Boolean
        Try
            ' In edit mode neither branch runs, and the result becomes True at the description
            ' check below.
            If Not F4Button.Enabled AndAlso Trim(CodigoTextBox.Text) <> String.Empty Then
                Verificacao = True
            ElseIf Not F4Button.Enabled Then
                MessageBox.Show("Código Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                CodigoTextBox.Select()
                Return False
            End If

            If Trim(DescricaoTextBox.Text) <> String.Empty Then
                Verificacao = True
            Else
                MessageBox.Show("Descrição Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                DescricaoTextBox.Select()
                Return False
            End If

            If Trim(FantasiaTextBox.Text) <> String.Empty Then
                Verificacao = True
            Else
                MessageBox.Show("Nome Fantasia Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                FantasiaTextBox.Select()
                Return False
            End If


            ' An empty CNPJ fails before objAUX.ValidCGCPF is called. Otherwise that call decides
            ' whether the number is valid.
            If Trim(CnpjTextBox.Text) <> String.Empty AndAlso objAUX.ValidCGCPF(Trim(CnpjTextBox.Text)) Then
                Verificacao = True
            Else
                MessageBox.Show("Cnpj Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                CnpjTextBox.Select()
                Return False
            End If

            If UFComboBox.Text <> String.Empty Then
                Verificacao = True
            Else
                MessageBox.Show("UF Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                UFComboBox.Select()
                Return False
            End If
            ' VerCodigo runs before VerCnpj, so a new store with both a used code and a used CNPJ
            ' reports only the code.
            If Not F4Button.Enabled AndAlso Not VerCodigo() Then
                Verificacao = True
            ElseIf Not F4Button.Enabled Then
                MessageBox.Show("Código já Utilizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                CodigoTextBox.Select()
                Return False
            End If


            If Not F4Button.Enabled AndAlso Not VerCnpj() Then
                Verificacao = True
            ElseIf Not F4Button.Enabled Then
                MessageBox.Show("Cnpj Já Utilizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                CnpjTextBox.Select()
                Return False
            End If


        Catch ex As Exception
            Verificacao = False
            MessageBox.Show(ex.Message, "Erro Verificacao", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Function

    ''' <summary>
    ''' Returns True when CommandLojas.VerProd returns a first row whose QTD_PRODUTO is at least 1.
    ''' No row, a failed read or an exception gives False.
    ''' </summary>
    Private Function VerificaProduto() As Boolean
        Dim dt As New DataTable
        Dim bRet As Boolean
        Try
            _oComando.CommandText = CommandLojas.VerProd()
            bRet = _oAdo.GenericReadSql(dt, _oComando, "Loja", Nothing, True) AndAlso dt.Rows.Count > 0 AndAlso dt.Rows(0)("QTD_PRODUTO") >= 1
            Return bRet
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Writes the screen back to the store named in CodigoTextBox, which is locked in edit mode. It
    ''' sends the same control values as InsertLoja but none of the fixed starting settings. The
    ''' SMTP password is placed into the SQL text the same way as in InsertLoja.
    ''' </summary>
    Private Function UpdateLoja() As Boolean
        Dim sFlag As String = "L"
        If MultilojaCheckBox.Checked Then
            sFlag = "M"
        End If
        Try

            _oComando.CommandText = CommandLojas.UpdateLoja()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", Trim(CodigoTextBox.Text))
                .AddWithValue("@DSCLOJA", Trim(DescricaoTextBox.Text))
                .AddWithValue("@FLAGEMPRESA", sFlag)
                .AddWithValue("@CODGRUPO", DBNull.Value)
                .AddWithValue("@QTDPARCELAS", 0)
                .AddWithValue("@DSCRAZAOSOCIAL", Trim(RazaoTextBox.Text))
                .AddWithValue("@NROCNPJ", Trim(CnpjTextBox.Text))
                .AddWithValue("@NROIMOVEL", Trim(NumeroTextBox.Text))
                .AddWithValue("@DSCFANTASIA", Trim(FantasiaTextBox.Text))
                .AddWithValue("@DSCBAIRRO", Trim(BairroTextBox.Text))
                .AddWithValue("@DSCENDERECO", Trim(EnderecoTextBox.Text))
                .AddWithValue("@NROCEP", Trim(CepTextBox.Text))
                .AddWithValue("@DSCMUNICIPIO", Trim(MunicipioTextBox.Text))
                .AddWithValue("@NRODDD", Trim(dddTextBox.Text))
                .AddWithValue("@NROTELEFONE", Trim(TelefoneTextBox.Text))
                .AddWithValue("@UF", Trim(UFComboBox.Text))
                .AddWithValue("@DSCINSCRICAOESTADUAL", Trim(InscricaoTextBox.Text))
                .AddWithValue("@DSCEMAIL", Trim(EmailTextBox.Text))
                .AddWithValue("@SMTPEMAIL", Trim(SmtpTextBox.Text))
                If Trim(PortaTextBox.Text) = String.Empty Then
                    .AddWithValue("@NROPORTA", DBNull.Value)
                Else
                    .AddWithValue("@NROPORTA", Convert.ToInt32(Trim(PortaTextBox.Text)))
                End If
                .AddWithValue("@CODRAMO", RetornaRamo())
                .AddWithValue("@NROIP", Trim(IpTextBox.Text))
                .AddWithValue("@DSCUSUARIO", Trim(UsuarioTextBox.Text))
                .AddWithValue("@DSCBANCO", Trim(BancoTextBox.Text))
                .AddWithValue("@PWDBANCO", Trim(SenhaTextBox.Text))
                .AddWithValue("@CODREGIME", GetCodTab(RegimeComboBox.Text, "REGIME", DBNull.Value, Nothing))
                .AddWithValue("@NROLICENCA", Trim(LicencaTextBox.Text))
                .AddWithValue("@NROFAX", Trim(FaxTextBox.Text))
                .AddWithValue("@DDDFAX", Trim(dddfaxTextBox.Text))
                .AddWithValue("@CODVERSAO", Trim(VersaoTextBox.Text))
                .AddWithValue("@CODVERSAOCOFINS", Trim(VersaoCofinsTextBox.Text))
                .AddWithValue("@CODSUFRAMA", Trim(SuframaTextBox.Text))
                .AddWithValue("@CODATIVIDADE", Trim(AtividadeTextBox.Text))
                .AddWithValue("@CODPERFIL", Trim(PerfilTextBox.Text))
                If BaseRadioButton.Checked Then
                    .AddWithValue("@FLGFISCAL", "B")
                Else
                    .AddWithValue("@FLGFISCAL", "I")
                End If
                .AddWithValue("@DSCMAQUINA", MaquinaTextBox.Text.Trim)
                .AddWithValue("@DSCCONTATO", ContatoTextBox.Text.Trim)
            End With

            _oComando.CommandText = _oComando.CommandText.Replace("@PWDEMAIL", "CONVERT(VARBINARY,'" & SenhaSmtpTextBox.Text.Replace("'", "''") & "')")
            Return _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

        Catch ex As Exception
            UpdateLoja = False
            MessageBox.Show(ex.Message, "Erro Insert", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Function


    ''' <summary>
    ''' Maps function keys to the button handlers, and Escape closes the form like F9. F5, F6 and F7
    ''' are listed but do nothing. An exception here ends the handler without any message.
    ''' </summary>
    Private Sub FormLojas_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F3
                    F3Button_Click(sender, New EventArgs)
                Case Keys.F4
                    F4Button_Click(sender, New EventArgs)
                Case Keys.F8
                    If _bAdmin Then
                        F8Button_Click(sender, New EventArgs)
                    End If
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
                Case Keys.Escape
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F5
                Case Keys.F6
                Case Keys.F7
            End Select
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Enter moves focus along a fixed chain, and from RamoComboBox it wraps back to CodigoTextBox.
    ''' From EmailTextBox the chain goes to the SMTP password and then to the SMTP server. Controls
    ''' not listed in Handles, such as the fiscal fields, get no Enter navigation.
    ''' </summary>
    Private Sub CodigoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles CodigoTextBox.KeyDown, TelefoneTextBox.KeyDown, CepTextBox.KeyDown, CnpjTextBox.KeyDown, RamoComboBox.KeyDown, BairroTextBox.KeyDown, EnderecoTextBox.KeyDown, MunicipioTextBox.KeyDown, UFComboBox.KeyDown, EmailTextBox.KeyDown, SmtpTextBox.KeyDown, SenhaSmtpTextBox.KeyDown, RazaoTextBox.KeyDown, NumeroTextBox.KeyDown, InscricaoTextBox.KeyDown, FantasiaTextBox.KeyDown, dddTextBox.KeyDown, DescricaoTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Select Case sender.name
                    Case "CodigoTextBox"
                        DescricaoTextBox.Select()
                    Case "DescricaoTextBox"
                        FantasiaTextBox.Select()
                    Case "FantasiaTextBox"
                        RazaoTextBox.Select()
                    Case "RazaoTextBox"
                        CnpjTextBox.Select()
                    Case "CnpjTextBox"
                        InscricaoTextBox.Select()
                    Case "InscricaoTextBox"
                        MunicipioTextBox.Select()
                    Case "MunicipioTextBox"
                        CepTextBox.Select()
                    Case "CepTextBox"
                        EnderecoTextBox.Select()
                    Case "EnderecoTextBox"
                        NumeroTextBox.Select()
                    Case "NumeroTextBox"
                        BairroTextBox.Select()
                    Case "BairroTextBox"
                        UFComboBox.Select()
                    Case "UFComboBox"
                        EmailTextBox.Select()
                    Case "EmailTextBox"
                        SenhaSmtpTextBox.Select()
                    Case "SenhaSmtpTextBox"
                        SmtpTextBox.Select()
                    Case "SmtpTextBox"
                        dddTextBox.Select()
                    Case "dddTextBox"
                        TelefoneTextBox.Select()
                    Case "TelefoneTextBox"
                        RamoComboBox.Select()
                    Case "RamoComboBox"
                        CodigoTextBox.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CodigoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Blocks typed characters that are neither numbers nor control keys. Control keys such as
    ''' Backspace still pass, so CNPJ punctuation cannot be typed. Char.IsNumber also accepts
    ''' numeric characters outside 0–9.
    ''' </summary>
    Private Sub CnpjTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CnpjTextBox.KeyPress
        Try
            If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CnpjTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Uses Char.IsDigit, so only decimal digits and control keys are typed into these fields, the
    ''' store code included.
    ''' </summary>
    Private Sub Numero_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CepTextBox.KeyPress, dddTextBox.KeyPress, FaxTextBox.KeyPress, dddfaxTextBox.KeyPress, CodigoTextBox.KeyPress, TelefoneTextBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Numero_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same rule as the CNPJ field, so typed port text holds only numeric characters
    ''' before Convert.ToInt32 reads it on save.
    ''' </summary>
    Private Sub PortaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PortaTextBox.KeyPress
        Try
            If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PortaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


End Class
