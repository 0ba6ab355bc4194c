' Handles startup and saving for the manufacturer registration form. On load it reads the working
' path and the zip-code lookup setting, binds the shared command to the generic connection, resets
' the option controls, fills the type and state combos and clears the screen. Outside production
' mode, the Shown handler then opens a search dialog, and the row picked there fills the form.
' Atualizar turns the fields into parameters of the update command, runs it, logs the change and
' rereads the table. The _bPessoas and _bProd flags choose both the type-combo filter and the
' search option, so the two stay in step.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports Almevik.ProPublicas
Imports Auxiliares.Auxiliar
Imports Auxiliares.Data
Imports Auxiliares.DocTexto
Imports Auxiliares.Publicas
Imports Auxiliares.StringFunction
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util

Partial Public Class FormFor001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the update runs and is logged. A failed execution returns False. An
    ''' exception is swallowed, so the function falls through to its default value of False.
    ''' </summary>
    Private Function Atualizar() As Boolean
        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde ..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            _oComando.CommandText = CommandFabricante.UpdateFabricante
            ' Clearing first matters because the same _oComando object is reused. Parameters left
            ' from an earlier call would otherwise be sent again.
            _oComando.Parameters.Clear()
            With _oComando.Parameters
                .AddWithValue("@CODFABRICANTE", Trim(CodigoTextBox.Text))
                ' Fantasy name, corporate name and specialist text are always sent trimmed, even
                ' when empty. They never become DBNull, unlike the optional fields below.
                .AddWithValue("@DSCFANTASIA", Trim(DescricaoTextBox.Text))
                .AddWithValue("@CODTIPOFABRICANTE", GetCodTab(TipoFabComboBox.Text, "TIPO_FABRICANTE", "", Nothing))
                .AddWithValue("@DSCRAZAO", Trim(RazaoTextBox.Text))
                ' The empty test runs on the untrimmed text. For example, a box holding "  " is
                ' not String.Empty, so it sends "" instead of DBNull.
                If CInternoTextBox.Text <> String.Empty Then .AddWithValue("@CODINTERNO", Trim(CInternoTextBox.Text)) Else .AddWithValue("@CODINTERNO", DBNull.Value)
                .AddWithValue("@DSCESPECIALISTA", Trim(EspecialidadeTextBox.Text))
                ' Each optional field follows the same rule: an empty box becomes DBNull, and
                ' anything else is sent trimmed. IIf evaluates both branches, which is harmless
                ' here.
                .AddWithValue("@DDDFAX", IIf((FaxdddTextBox.Text = String.Empty), DBNull.Value, Trim(FaxdddTextBox.Text)))
                .AddWithValue("@NROFAX", IIf((FaxNroTextBox.Text = String.Empty), DBNull.Value, Trim(FaxNroTextBox.Text)))
                .AddWithValue("@DDDTELEFONE", IIf((TeldddTextBox.Text = String.Empty), DBNull.Value, Trim(TeldddTextBox.Text)))
                .AddWithValue("@NROTELEFONE", IIf((TelNroTextBox.Text = String.Empty), DBNull.Value, Trim(TelNroTextBox.Text)))
                .AddWithValue("@DDDCELULAR", IIf((CeldddTextBox.Text = String.Empty), DBNull.Value, Trim(CeldddTextBox.Text)))
                .AddWithValue("@NROCELULAR", IIf((CelNroTextBox.Text = String.Empty), DBNull.Value, Trim(CelNroTextBox.Text)))
                .AddWithValue("@NROBANCO", IIf((BancoTextBox.Text = String.Empty), DBNull.Value, Trim(BancoTextBox.Text)))
                .AddWithValue("@NROCONTA", IIf((ContaCorrenteTextBox.Text = String.Empty), DBNull.Value, Trim(ContaCorrenteTextBox.Text)))
                .AddWithValue("@NROAGENCIA", IIf((AgenciaTextBox.Text = String.Empty), DBNull.Value, Trim(AgenciaTextBox.Text)))
                .AddWithValue("@CNPJ", IIf((CpfCnpjTextBox.Text = String.Empty), DBNull.Value, Trim(CpfCnpjTextBox.Text)))
                .AddWithValue("@INSCRICAOESTADUAL", IIf((IeCcmTextBox.Text = String.Empty), DBNull.Value, Trim(IeCcmTextBox.Text)))
                .AddWithValue("@CODORGAO", IIf((OrgaoTextBox.Text = String.Empty), DBNull.Value, Trim(OrgaoTextBox.Text)))
                .AddWithValue("@CODORGAOUF", IIf((EstadoTextBox.Text = String.Empty), DBNull.Value, Trim(EstadoTextBox.Text)))
                .AddWithValue("@DSCENDERECO", IIf((EnderecoTextBox.Text = String.Empty), DBNull.Value, Trim(EnderecoTextBox.Text)))
                .AddWithValue("@DSCBAIRRO", IIf((BairroTextBox.Text = String.Empty), DBNull.Value, Trim(BairroTextBox.Text)))
                .AddWithValue("@NROCEP", IIf((CepTextBox.Text = String.Empty), DBNull.Value, Trim(CepTextBox.Text)))
                .AddWithValue("@DSCMUNICIPIO", IIf((CidadeTextBox.Text = String.Empty), DBNull.Value, Trim(CidadeTextBox.Text)))
                ' The state code is looked up from the combo text only when something is selected.
                ' Otherwise DBNull is sent.
                If EstadoComboBox.Text <> String.Empty Then .AddWithValue("@CODUF", GetCodTab(EstadoComboBox.Text, "UF", "", Nothing)) Else .AddWithValue("@CODUF", System.DBNull.Value)
                .AddWithValue("@DSCEMAIL", IIf((EmailTextBox.Text = String.Empty), DBNull.Value, Trim(EmailTextBox.Text)))
                .AddWithValue("@DSCSITE", IIf((SiteTextBox.Text = String.Empty), DBNull.Value, Trim(SiteTextBox.Text)))
                .AddWithValue("@DSCPRECO", IIf((PrecoTextBox.Text = String.Empty), DBNull.Value, Trim(PrecoTextBox.Text)))
                .AddWithValue("@DSCPEDIDOENVIAR", IIf((PedidoEnviarTextBox.Text = String.Empty), DBNull.Value, Trim(PedidoEnviarTextBox.Text)))
                .AddWithValue("@DSCPEDIDORECEBER", IIf((PedidoReceberTextBox.Text = String.Empty), DBNull.Value, Trim(PedidoReceberTextBox.Text)))
                .AddWithValue("@DSCNOTA", IIf((NotaTextBox.Text = String.Empty), DBNull.Value, Trim(NotaTextBox.Text)))
                ' The send and receive parameter texts always go as trimmed strings and are never
                ' nulled.
                .AddWithValue("@DSCPARAMETROENVIAR", Trim(ParamEnviarTextBox.Text))
                .AddWithValue("@DSCPARAMETRORECEBER", Trim(ParamReceberTextBox.Text))
                ' Each radio pair is stored as "S" when its Sim button is checked and "N" in every
                ' other case.
                If PrecosimRadioButton.Checked Then .AddWithValue("@FLAGPRECO", "S") Else .AddWithValue("@FLAGPRECO", "N")
                ' The two check boxes are packed into one code. Both checked gives "T", only
                ' Cadastro gives "C", only Atualizar gives "A", and neither gives "N".
                If CadastroCheckBox.Checked AndAlso AtualizarCheckBox.Checked Then
                    .AddWithValue("@FLAGCADASTRO", "T")
                ElseIf CadastroCheckBox.Checked AndAlso Not AtualizarCheckBox.Checked Then
                    .AddWithValue("@FLAGCADASTRO", "C")
                ElseIf Not CadastroCheckBox.Checked AndAlso AtualizarCheckBox.Checked Then
                    .AddWithValue("@FLAGCADASTRO", "A")
                Else
                    .AddWithValue("@FLAGCADASTRO", "N")
                End If
                If PrecoCsimRadioButton.Checked Then .AddWithValue("@FLAGSISTEMAPRECO", "S") Else .AddWithValue("@FLAGSISTEMAPRECO", "N")
                If PedidoSimRadioButton.Checked Then .AddWithValue("@FLAGPEDIDO", "S") Else .AddWithValue("@FLAGPEDIDO", "N")
                If PedidoCsimRadioButton.Checked Then .AddWithValue("@FLAGSISTEMAPEDIDO", "S") Else .AddWithValue("@FLAGSISTEMAPEDIDO", "N")
                If NotaSimRadioButton.Checked Then .AddWithValue("@FLAGNOTA", "S") Else .AddWithValue("@FLAGNOTA", "N")
                If NotaCsimRadioButton.Checked Then .AddWithValue("@FLAGSISTEMANOTA", "S") Else .AddWithValue("@FLAGSISTEMANOTA", "N")
                If ConsignadoSimRadioButton.Checked Then .AddWithValue("@FLAGCONSIGNADO", "S") Else .AddWithValue("@FLAGCONSIGNADO", "N")
                .AddWithValue("@DSCPEDIDOPROGRAMA", Trim(ProgramaTextBox.Text))
                If EstoqueSimRadioButton.Checked Then .AddWithValue("@FLAGESTOQUE", "S") Else .AddWithValue("@FLAGESTOQUE", "N")
                If TxtSimRadioButton.Checked Then .AddWithValue("@FLAGPEDIDOTXT", "S") Else .AddWithValue("@FLAGPEDIDOTXT", "N")
            End With
            ' On a failed execution nothing is logged. The Finally block still rereads the table
            ' and closes the alert.
            If Not _database.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                Return False
            End If
            ' The log entry pairs the message with the screen text from VerificaTela. It is
            ' stamped with the company's billing date and store code and keyed by the trimmed
            ' manufacturer code and the current user.
            Registra_Ocor("Alteração Efetuada !" & vbCrLf & VerificaTela(), _oData.DToST(CDate(drEmpresa.Item("DTA_FATURAMENTO")), False), Trim(drEmpresa.Item("COD_LOJA").ToString), "F", Trim(CodigoTextBox.Text), Almevik.ProPublicas.sUser, Nothing)
            ' Reached only after both the update and the log call have completed.
            Primeiro(False)
            Return True
        Catch ex As Exception
        Finally
            ' Runs on success, on failure and after an exception, so the grid is always reread and
            ' the alert is always closed.
            LerTabela()
            FechaShow(_oMsg)
        End Try
    End Function
    ''' <summary>
    ''' The type list is filtered by mode. _bPessoas gives "O" whatever _bProd is, _bProd alone
    ''' gives "A", and neither gives "F". The state combo is never filtered.
    ''' </summary>
    Private Sub Fillcombo()
        Try
            If Not _bPessoas Then
                If _bProd Then Almevik.ProPublicas.FillCombo(TipoFabComboBox, "TIPO_FABRICANTE", False, "A", Nothing) Else Almevik.ProPublicas.FillCombo(TipoFabComboBox, "TIPO_FABRICANTE", False, "F", Nothing)
            Else
                Almevik.ProPublicas.FillCombo(TipoFabComboBox, "TIPO_FABRICANTE", False, "O", Nothing)
            End If
            Almevik.ProPublicas.FillCombo(EstadoComboBox, "UF", False, "", Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Fillcombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormFab_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dtb As New DataTable
        Dim Dir As String = String.Empty
        Try
            ' Resetting bShow lets the Activated handler run its one-time control setup after this
            ' load.
            bShow = False
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Configurações"

            _oMsg.Show(Me)

            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            'Carregando Path do arquivo debug.ini
            If File.Exists(CurDir() & "\debug.ini") Then objINI.VarIni("Geral", "Path", Dir, CurDir() & "\debug.ini", "R")
            ' When debug.ini is missing or has no Path entry, the current directory is used.
            If Dir = String.Empty Then Dir = CurDir()

            Configuracao(Me, "Geral", "BuscaCep", _zipCode, ConfiguracaoEnum.Client_Regional, String.Empty, sCodLoja, TipoConexao.Regional, "R")
            ' An empty BuscaCep setting is treated as "N".
            If _zipCode = String.Empty Then _zipCode = "N"

            ' The connection is bound before the screen is initialised and the combos are filled.
            _oComando.Connection = GenericCommand.GenericConnection
            ' IniciaTela runs before Fillcombo and LimpaTela. It reads F4Button.Enabled to decide
            ' the initial Atualizar check box.
            IniciaTela()
            Fillcombo()
            LimpaTela()

            If _bProd Then
                ' In production mode the alert is closed before F4Button_Click runs so it does not
                ' stay over the screen. The first entry of the type combo is then selected.
                FechaShow(_oMsg)
                F4Button_Click(sender, New System.EventArgs)
                TipoFabComboBox.SelectedIndex = 0
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFab_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This closes the alert again. In production mode it has already been closed.
            FechaShow(_oMsg)
        End Try
    End Sub

    Private Sub FormFor001_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' The setup runs on the first activation after load. Later activations only restore focus.
        If Not bShow Then
            bShow = True
            ' Only the form's direct child controls are visited. Controls inside panels are not
            ' reached by this loop.
            For Each comp As Control In Controls
                If TypeOf comp Is ComboBox Or TypeOf comp Is Button Or TypeOf comp Is CheckBox Or TypeOf comp Is Panel Or TypeOf comp Is RadioButton Then
                    Auxiliares.clsWin32.SendMessage(comp.Handle, &H128UI, Auxiliares.clsWin32.MakeParam(2, 1), 0)
                End If
            Next

            If ActiveControl Is Nothing Then
                ' With no active control, bShow returns to False, so the setup repeats on the next
                ' activation.
                bShow = False
            Else

                ActiveControl.Focus()
                ActiveControl.Select()
            End If

        Else
            ' On later activations, a visible form that has lost focus is activated and focused
            ' again.
            If Not Me.Focused AndAlso Me.Visible Then
                Me.Activate()
                Me.Focus()
            End If
        End If
    End Sub

    Private Sub FormFor001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            'Tratando pesquisa caso não seja produção
            If Not _bProd Then
                ' The search option mirrors the Fillcombo filter: "O" in people mode and "F"
                ' otherwise.
                If _bPessoas Then _productSearchForm.cOpcao = "O"c Else _productSearchForm.cOpcao = "F"c
                _productSearchForm.ShowDialog(Me)
                ' If the user confirms, the picked row fills the form, but only when a row was
                ' returned. If the user exits, Primeiro(True) runs instead.
                If Not _productSearchForm.bSair Then
                    _drFabricante = _productSearchForm.drPesquisa
                    If Not _drFabricante Is Nothing Then Preenche()
                Else
                    Primeiro(True)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFor001_SHow", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not _bProd Then
                ' Once a manufacturer is loaded, its code box is locked so the key cannot be
                ' edited, and the table is reread.
                If Not _drFabricante Is Nothing Then
                    CodigoTextBox.Enabled = False
                    LerTabela()
                End If
            End If
        End Try
    End Sub
 
    Private Sub IniciaTela()
        Try
            CadastroCheckBox.Checked = False
            ' The Atualizar check box starts checked exactly when F4Button is disabled. For
            ' example, a disabled F4Button gives a checked box.
            AtualizarCheckBox.Checked = Not F4Button.Enabled
            ' Every yes/no pair starts on its "Não" option, so a save without changes sends "N"
            ' for each flag.
            PreconaoRadioButton.Checked = True
            PrecoCnaoRadioButton.Checked = True
            PedidoNaoRadioButton.Checked = True
            PedidoCnaoRadioButton.Checked = True
            NotaNaoRadioButton.Checked = True
            NotaCnaoRadioButton.Checked = True
            ConsignadoNaoRadioButton.Checked = True
            EstoqueNaoRadioButton.Checked = True
            TxtNaoRadioButton.Checked = True
        Catch ex As Exception
        End Try
    End Sub
End Class
