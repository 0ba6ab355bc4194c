' Runs the client registration form: it loads the combo boxes from lookup queries and shared fill
' helpers, works out the next free codes, switches controls on and off, and drives the opening
' flow on Load. Load branches on bIden. When bIden is false, the form is disabled and frmSl004 is
' shown to pick a client, then the chosen row or the first record is shown. When bIden is true, a
' new code is reserved, fields are prefilled from sNomeIden, FormCodigo may loop until an unused
' code is typed, and Inserir runs before the form closes. The methods share oComando, _oADO,
' drpesquisar, bIden and bFecha, so the command text and connection are set again before each
' read.
Imports TorneRia.Formrelcli
Imports Conexao.ADOSeven
Imports Almevik.ProPublicas
Imports System.Data.SqlClient
Imports TorneRia
Imports Conexao
Imports System.IO
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.clsEnum
Imports Auxiliares.clsEnumeradores

Partial Public Class FormCli001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the blocked state in red when checked and in black when not; focus moves to the
    ''' due-date box either way.
    ''' </summary>
    Private Sub BloqueadoCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles BloqueadoCheckBox.CheckedChanged
        If BloqueadoCheckBox.Checked = True Then
            BloqueadoCheckBox.ForeColor = Color.Red
            VencimentoMaskedTextBox.Focus()
        Else
            BloqueadoCheckBox.ForeColor = Color.Black
            VencimentoMaskedTextBox.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Turns the main action buttons on or off together from status, while F8 and F11 follow their
    ''' own rule. With a loaded record in drpesquisar, a COD_TIPO_CLIENTE of 1 or 2 forces them off
    ''' whatever status is. With no record, they are forced off only when bIden is set; otherwise
    ''' they keep their current state.
    ''' </summary>
    Private Sub botoes(ByVal status As Boolean)
        Try
            ExcluirButton.Enabled = status
            F3Button.Enabled = status
            F4Button.Enabled = status
            F5Button.Enabled = status
            F6Button.Enabled = status
            F7Button.Enabled = status
            F10Button.Enabled = status
            LimpezaButton.Enabled = status
            If drpesquisar IsNot Nothing Then
                ' Example: with status True and COD_TIPO_CLIENTE 2, every other button listed is
                ' enabled but F8 and F11 end up disabled.
                If drpesquisar.Item("COD_TIPO_CLIENTE") = 1 OrElse drpesquisar.Item("COD_TIPO_CLIENTE") = 2 Then
                    F8Button.Enabled = False
                    F11Button.Enabled = False
                Else
                    F8Button.Enabled = status
                    F11Button.Enabled = status
                End If
            Else
                If bIden Then
                    F8Button.Enabled = False
                    F11Button.Enabled = False
                End If
            End If
        Catch ex As Exception
            ' Rethrows with the method name on the first line and the original message below. The
            ' other helpers here do the same, so the message that Load's outer handler shows names
            ' the step that failed.
            Throw New Exception("botoes" & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the condition, risk and IE-indicator combos; the lists are cleared first, so
    ''' calling it again does not duplicate items.
    ''' </summary>
    Private Sub CarregarComboBox()

        Try

            ComboBoxCondicao.Items.Clear()
            ComboBoxRisco.Items.Clear()
            ComboBoxFlagindIEDest.Items.Clear()

            Dim dtcc As New DataTable
            oComando.CommandText = ClassComando.SelectCondicaoCliente("")
            If _oADO.GenericReadSql(dtcc, oComando, "condicao_cliente") Then
                If dtcc.Rows.Count > 0 Then
                    ' The leading blank item lets the user leave the condition unset; it is added
                    ' only when rows came back, so an empty result leaves the combo with no items
                    ' at all.
                    ComboBoxCondicao.Items.Add("")
                    For Each dr As DataRow In dtcc.Rows
                        ' Each item is the trimmed code padded to three characters, then " - ",
                        ' then the description; code "5" with "A VISTA" becomes "5   - A VISTA".
                        ' PadRight only lengthens, so longer codes stay whole.
                        ComboBoxCondicao.Items.Add(dr("cod_condicao_cliente").ToString.Trim.PadRight(3) & " - " & dr("dsc_condicao_cliente").ToString.Trim)
                    Next
                End If
            End If
            Dim dtrc As New DataTable
            oComando.CommandText = ClassComando.SelectRiscoCliente("")
            If _oADO.GenericReadSql(dtrc, oComando, "risco_cliente") Then
                If dtrc.Rows.Count > 0 Then
                    ComboBoxRisco.Items.Add("")
                    For Each dr As DataRow In dtrc.Rows
                        ComboBoxRisco.Items.Add(dr("cod_risco_cliente").ToString.Trim.PadRight(3) & " - " & dr("dsc_risco_cliente").ToString.Trim)
                    Next
                End If
            End If

            ' Fills the IE-indicator combo from the enumindIEDest enumeration through the shared
            ' clsEnum.BindWithEnum helper, which decides how the items look.
            clsEnum.BindWithEnum(Of enumindIEDest)(ComboBoxFlagindIEDest, CType(-99, clsEnumeradores.enumindIEDest), 1, " "c)

        Catch ex As Exception
            Throw New Exception("CarregarComboBox: " & vbCrLf & ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Loads the other lookups through Diversos.FillCombo, each chosen by a category key. Unlike
    ''' CarregarComboBox, nothing is cleared first, so it runs once per load. "ADICIONAR..." and a
    ''' blank are added after each fill, so they sit at the end of those lists; the state combo gets
    ''' its blank before the fill, so there the blank comes first.
    ''' </summary>
    Private Sub Carregafillcombo()
        Try
            EstadoComboBox.Items.Add(String.Empty)
            Diversos.FillCombo(EstadoComboBox, "UF")

            Diversos.FillCombo(GrupoComboBox, "GRUPO")
            GrupoComboBox.Items.Add("ADICIONAR...")
            GrupoComboBox.Items.Add(String.Empty)

            Diversos.FillCombo(SetorComboBox, "SETOR")
            SetorComboBox.Items.Add("ADICIONAR...")
            SetorComboBox.Items.Add(String.Empty)

            Diversos.FillCombo(TipoDocumentoComboBox, "DOCUMENTO")
            TipoDocumentoComboBox.Items.Add("ADICIONAR...")
            TipoDocumentoComboBox.Items.Add(String.Empty)

            Diversos.FillCombo(TipoClienteComboBox, "CLIENTE")


            Diversos.FillCombo(TipoContatoComboBox, "CONTATO")
            TipoContatoComboBox.Items.Add("ADICIONAR...")
            TipoContatoComboBox.Items.Add(String.Empty)

            Diversos.FillCombo(SobreComboBox, "SOBRE")
            ' Preselects the third SOBRE entry when the list has at least three items; with two or
            ' fewer the text is left untouched.
            If SobreComboBox.Items.Count > 2 Then
                SobreComboBox.Text = SobreComboBox.Items.Item(2)
            End If

        Catch ex As Exception
            Throw New Exception("Carregafillcombo" & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Finds the next client code: it reads the query built by ComandoTxt.Codigo_Cliente from the
    ''' reserve flag, takes "codigo" from the first row and adds one, so 41 gives "42". Val reads
    ''' only the leading number, so a non-numeric value counts as 0 and gives "1". A failed read
    ''' returns an empty string. A successful read with no rows fails on drmax(0), and that error is
    ''' rethrown with the method name.
    ''' </summary>
    Public Sub CodMax(ByRef novocodigo As String, ByVal bReserva As Boolean)
        Dim sselect As String = New String("")
        Dim drmax As DataRow() = Nothing
        Dim dtMax As New DataTable
        Try

            dtMax.Clear()
            drmax = Nothing
            sselect = ComandoTxt.Codigo_Cliente(bReserva, 1)

            ' The connection is assigned again because Load can replace oComando with a new
            ' GenericCommand.
            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = sselect

            If _oADO.GenericReadSql(dtMax, oComando, "dep") Then
                drmax = dtMax.Select()
                novocodigo = Val(drmax(0).Item("codigo")) + 1
            Else
                novocodigo = ""
            End If

        Catch ex As Exception
            Throw New Exception("CodMax" & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as CodMax but for the consumer code from ComandoTxt.Codigo_Consumidor; "codigo"
    ''' is turned into text before Val, and a failed read gives an empty string.
    ''' </summary>
    Public Sub Checkcodmax(ByRef codconsumidor As String)
        Dim sselect As String = New String("")
        Dim drmax As DataRow() = Nothing
        Dim dtMax As New DataTable
        Try
            dtMax.Clear()
            sselect = ComandoTxt.Codigo_Consumidor()

            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = sselect

            If _oADO.GenericReadSql(dtMax, oComando, "dep") Then
                drmax = dtMax.Select()
                codconsumidor = Val(drmax(0).Item("codigo").ToString) + 1
            Else
                codconsumidor = ""
            End If


        Catch ex As Exception
            Throw New Exception("Checkcodmax" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Red marks the debit-on-receipt option as active; black when it is off.
    ''' </summary>
    Private Sub DebitonoCupomCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles DebitonoCupomCheckBox.CheckedChanged
        If DebitonoCupomCheckBox.Checked = True Then
            DebitonoCupomCheckBox.ForeColor = Color.Red
        Else
            DebitonoCupomCheckBox.ForeColor = Color.Black
        End If
    End Sub
    ''' <summary>
    ''' Makes the data fields read-only before the frmSl004 picker is shown; HabilitaForm, called
    ''' once the picker closes, undoes it. Only F5, F8, F9, F10, F11 and F12 are disabled here; the
    ''' other buttons keep their state.
    ''' </summary>
    Private Sub DesabilitaForm()
        ClienteTextBox.Enabled = False
        TipoDocumentoComboBox.Enabled = False
        CodigoTextBox.Enabled = False
        CnpjCpfTextBox.Enabled = False
        DescontoMaskedTextBox.Enabled = False
        FaturaMaskedTextBox.Enabled = False
        DiasdeCarenciaTextBox.Enabled = False
        PromocaoTextBox.Enabled = False
        DiasdeCarenciaTextBox.Enabled = False
        EncargosMaskedTextBox.Enabled = False
        LimiteMaskedTextBox.Enabled = False
        ResponsavelTextBox.Enabled = False
        ComissaodevendaMaskedTextBox.Enabled = False
        JurosdiaMaskedTextBox.Enabled = False
        DDDTextBox.Enabled = False
        NumeroTextBox.Enabled = False
        FoneTextBox.Enabled = False
        CepTextBox.Enabled = False
        EnderecoTextBox.Enabled = False
        ComplementoTextBox.Enabled = False
        BairroTextBox.Enabled = False
        CidadeTextBox.Enabled = False
        CelularTextBox.Enabled = False
        FaxTextBox.Enabled = False
        ContatoTextBox.Enabled = False
        InscricaoTextBox.Enabled = False
        DocumentoTextBox.Enabled = False
        VencimentoMaskedTextBox.Enabled = False
        DiasBackupTextBox.Enabled = False
        DataMaskedTextBox.Enabled = False
        ComissaodeEntregaMaskedTextBox.Enabled = False
        BloqueadoCheckBox.Enabled = False
        DebitonoCupomCheckBox.Enabled = False
        LimiteCreditoCheckBox.Enabled = False
        TicketSimplificadoCheckBox.Enabled = False
        ValorCorrigidoCheckBox.Enabled = False
        F12Button.Enabled = False
        F5Button.Enabled = False
        F8Button.Enabled = False
        F10Button.Enabled = False
        F11Button.Enabled = False
        F9Button.Enabled = False

        TipoClienteComboBox.Enabled = False
        SobreComboBox.Enabled = False
        EstadoComboBox.Enabled = False
        SetorComboBox.Enabled = False
        GrupoComboBox.Enabled = False
        TipoContatoComboBox.Enabled = False
        OnLineTextBox.Enabled = False
        MilhagemCheckBox.Enabled = False
        TransportadorTextBox.Enabled = False
        SuframaTextBox.Enabled = False
        ComboBoxCondicao.Enabled = False
        ComboBoxRisco.Enabled = False
        ComboBoxFlagindIEDest.Enabled = False
    End Sub
    ''' <summary>
    ''' Resets msgDesc and turns an empty discount into "0,00" (comma decimal). It then asks one of
    ''' two Yes/No questions and passes the answer to Verificalabel under the "desc" key. The
    ''' default button is the second one, No.
    ''' </summary>
    Private Sub Desconto()
        Try
            msgDesc = 0

            If DescontoMaskedTextBox.Text = String.Empty Then
                DescontoMaskedTextBox.Text = "0,00"
            End If
            ' Example: "5,00" asks about the maximum discount limiter, while "0,00" or a blank
            ' field asks the plain permit-discount question.
            If Trim(DescontoMaskedTextBox.Text) <> "0,00" Then
                Verificalabel("desc", MessageBox.Show("Permite  Percentual de Desconto Máximo (Limitador) na Venda ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2))
            Else
                Verificalabel("desc", MessageBox.Show(Me, "Permite Desconto na Venda ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2))

            End If

        Catch ex As Exception
            Throw New Exception("Desconto" & vbCrLf & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' On the first activation, bShow is set and a window message is sent through
    ''' clsWin32.SendMessage to each top-level ComboBox, Button, CheckBox, Panel and RadioButton.
    ''' Only Me.Controls is walked, so controls nested inside containers are not reached. If no
    ''' control is active, bShow is reset so the pass runs again next time. Later activations only
    ''' bring a visible, unfocused form back into focus.
    ''' </summary>
    Private Sub FormCli001_Activated(sender As System.Object, e As System.EventArgs) Handles Me.Activated
        If Not bShow Then
            bShow = True
            For Each ctl As Control In Me.Controls
                If (TypeOf ctl Is ComboBox OrElse _
                    TypeOf ctl Is Button OrElse _
                    TypeOf ctl Is CheckBox OrElse _
                    TypeOf ctl Is Panel OrElse _
                    TypeOf ctl Is RadioButton) Then
                    clsWin32.SendMessage(ctl.Handle, &H128 Or &H8, clsWin32.MakeParam(2, 1), 0)
                End If
            Next
            If Me.ActiveControl Is Nothing = True Then
                bShow = False
                Exit Sub
            End If
            Me.ActiveControl.Focus()
            Me.ActiveControl.Select()
        Else
            If Not Me.Focused Then
                If Me.Visible = True Then
                    Me.Activate()
                    Me.Focus()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads settings, loads the lookups, then either browses or edits through the picker (bIden
    ''' false) or registers a new client and closes (bIden true). Any error that escapes is shown in
    ''' a message box, and TopMost is always cleared in Finally.
    ''' </summary>
    Private Sub FormCli001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim drGerencia As New DataTable
        Dim sPath As New String("")
        Dim sSelect As New String("")
        Dim sCodigo As New String("")
        Dim dr1 As New DataTable
        Dim dr2 As New DataTable

        Try
            bShow = False
            ' Both branches start from the current directory; when debug.ini exists there, its
            ' Geral/Path entry is also handled through objINI in "RW" mode.
            If File.Exists(CurDir() & "\debug.ini") Then
                sPath = CurDir()
                objINI.VarIni("Geral", "Path", sPath, CurDir() & "\debug.ini", "RW")
            Else
                sPath = CurDir()
            End If

            _bTab = False
            objAUX.AjeitaPath(sPath, "\")
            ' The culture is switched with "A" here; the outer Catch calls CultureChange("V") when
            ' loading fails.
            oData.CultureChange("A")
            sUser = sCdUser
            bValPromocao = False
            VencimentoMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite
            bFecha = False
            sIniClienString = String.Empty
            drpesquisar = Nothing
            sBase = "SqlServer"

            ' No separator is added, so sWinDir must already end with one for the path to
            ' "Clien.ini" to be valid.
            sIniClienString = sWinDir & "Clien.ini"
            sPais = "BRASIL"

            Call Configuracao(Me, "Geral", "Pais", sPais, ConfiguracaoEnum.Loja_String, String.Empty, sCodLoja)

            '############ CEP ####################
            Call Configuracao(Me, "Geral", "BuscaCep", _sCep, ConfiguracaoEnum.Machine_String, String.Empty, sCodLoja, , "R")
            ' An empty BuscaCep setting is treated as "N".
            If _sCep = String.Empty Then
                _sCep = "N"
            End If

            ' Sets the default semicolon-separated list of state codes before the same key in
            ' notas.ini, in the current directory, is handled in "RW" mode.
            sUFsContribIsentos = "AM;BA;CE;GO;MG;MS;MT;PA;PB;PE;RN;SE;SP;"
            objINI.VarInis("Gerais", "UFs Nao Aceitam Contribuinte Isento", sUFsContribIsentos, Path.Combine(CurDir(), "notas.ini"), "RW")

            oComando.Connection = GenericCommand.GenericConnection

            ' Each group lookup has its own Try, so a bad group shows its message and clears only
            ' that group name, and loading goes on.
            Try
                Call Configuracao(Me, "CLIENTE", "GRUPO DE ALTERACAO", _sGrupoAlt, ConfiguracaoEnum.User_String, String.Empty, sCodLoja)
                If _sGrupoAlt <> String.Empty Then
                    verificagrupo(_sGrupoAlt, _sDscGrupoAlt)
                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                _sGrupoAlt = String.Empty
            End Try
            Try
                Call Configuracao(Me, "CLIENTE", "GRUPO DE CADASTRO", _sGrupoCad, ConfiguracaoEnum.User_String, String.Empty, sCodLoja)
                If _sGrupoCad <> String.Empty Then
                    verificagrupo(_sGrupoCad, _sDscGrupoCad)
                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                _sGrupoCad = String.Empty
            End Try
            ' The lookups are filled before either branch, so the combos have items when a record
            ' is filled in or a default document type is picked.
            Carregafillcombo()
            CarregarComboBox()
            If bIden = False Then
                If bFecha = False Then
                    DesabilitaForm()
                    ' With F9 set, the form closes right after being disabled and the picker never
                    ' opens.
                    If F9 = True Then
                        Me.Close()
                    Else
                        ' Setting TopMost on and then off brings the form to the front just before
                        ' the modal picker opens.
                        Me.TopMost = True
                        Me.Visible = True
                        Me.TopMost = False
                        frmSl004.ShowDialog()
                        bFecha = frmSl004.bfecha
                        Me.Visible = True
                        Me.Refresh()
                        Me.Focus()
                        Timer1.Enabled = True
                        ' If the picker was not cancelled, the selected row is shown, or the first
                        ' record when its cod_cliente is empty. If it was cancelled, the form is
                        ' still enabled and goes to the first record.
                        If bFecha = False Then
                            HabilitaForm()
                            drpesquisar = frmSl004.drdrpesquisar
                            If drpesquisar.Item("cod_cliente").ToString <> "" Then
                                PreencheForm(drpesquisar)
                            Else
                                Primeiro()
                            End If

                        Else
                            HabilitaForm()
                            Primeiro()
                        End If
                    End If
                End If
                ' Runs on every bIden-false path. Focus then goes to the code box when it is
                ' editable, and to the name box otherwise.
                Lertabela()
                Me.Focus()
                Me.Visible = True
                If CodigoTextBox.Enabled = True Then
                    CodigoTextBox.Focus()
                    CodigoTextBox.Select()
                Else
                    ClienteTextBox.Focus()
                End If
            Else
                ' Registration path: reserves a code, prefills the fields, inserts the record,
                ' then closes the form.
                Try
                    sCodigo = "1"
                    ' CODIGO INICIAL defaults to "1" and falls back to "1" when it is not an
                    ' integer; it is then passed as the starting point for the code query.
                    Call Configuracao(Me, "CLIENTE", "CODIGO INICIAL", sCodigo, ConfiguracaoEnum.User_String, String.Empty, sCodLoja)
                    If objAUX.TestNumeroInt(sCodigo) = False Then
                        sCodigo = "1"
                    End If
                    sSelect = ComandoTxt.Codigo_Cliente(True, sCodigo)
                    oComando.CommandText = sSelect
                    If _oADO.GenericReadSql(dr1, oComando, "dep") AndAlso dr1.Rows.Count > 0 Then


                        ' Convert.ToInt32 drops leading zeros, so "0042" is shown as 42. The code
                        ' box is then locked, and a failed read falls back to "1" after a message.
                        CodigoTextBox.Text = Convert.ToInt32(dr1.Rows(0).Item("codigo").ToString)

                        ClienteTextBox.Focus()
                        CodigoTextBox.Enabled = False
                    Else
                        MessageBox.Show(Me, "Não Foi Possível Pegar Número de Cliente", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        CodigoTextBox.Text = "1"
                    End If
                    ' Picks the description returned for document type "2", or the first item when
                    ' that read gives nothing; this is skipped when the combo is empty.
                    If TipoDocumentoComboBox.Items.Count > 0 Then
                        oComando.CommandText = ClassComando.TipoDoc("2")
                        If _oADO.GenericReadSql(dr2, oComando, "Documento") AndAlso dr2.Rows.Count > 0 Then
                            TipoDocumentoComboBox.Text = dr2.Rows(0).Item("DSC_TIPO_DOCUMENTO").ToString
                        Else
                            TipoDocumentoComboBox.Text = TipoDocumentoComboBox.Items(0)
                        End If
                    End If
                    ' A numeric sNomeIden is placed by its trimmed length. Up to 7 digits goes
                    ' into the code only when cConvenio is "O" and FLG_CODIGO_CLIENTE is "U".
                    ' Exactly 8 goes to the phone, 9 to the mobile, and 10 or more to CPF/CNPJ;
                    ' "987654321" lands in CelularTextBox. FormCliente then runs, and bSair closes
                    ' the form. Non-numeric text becomes the client name.
                    If sNomeIden <> "" Then
                        If objAUX.TestNumero(sNomeIden) = True Then
                            frmCliente = New FormCliente
                            If Trim(sNomeIden).Length <= 7 Then
                                If cConvenio = "O" AndAlso Trim(drEmpresa.Item("FLG_CODIGO_CLIENTE").ToString) = "U" Then
                                    CodigoTextBox.Enabled = True
                                    CodigoTextBox.Text = sNomeIden
                                    CodigoTextBox.Focus()
                                End If

                            ElseIf Trim(sNomeIden).Length = 8 Then
                                FoneTextBox.Text = sNomeIden
                            ElseIf Trim(sNomeIden).Length = 9 Then
                                CelularTextBox.Text = Trim(sNomeIden)
                            Else
                                CnpjCpfTextBox.Text = sNomeIden
                            End If
                            frmCliente.ShowDialog(Me)
                            If frmCliente.bSair Then
                                Me.Close()
                                Exit Sub
                            Else
                                ClienteTextBox.Text = Trim(frmCliente.NomeTextBox.Text)
                            End If
                        Else
                            ClienteTextBox.Text = sNomeIden
                        End If
                    End If
                    ' With drpesquisar Nothing and bIden True, botoes(False) also forces F8 and
                    ' F11 off.
                    TipoClienteComboBox.Enabled = False
                    Lertabela()
                    botoes(False)
                Catch ex As Exception
                    ' Errors in this block are shown but do not stop the insertion steps below.
                    MessageBox.Show(Me, ex.Message, "Erro iden = true", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                Me.Visible = False

                ' When cConvenio is "O" and codes are user-typed ("U"), FormCodigo is shown again
                ' and again until it returns a code that Nome_Cliente finds no row for. An empty
                ' code closes the form without inserting.
                If cConvenio = "O" AndAlso drEmpresa.Item("FLG_CODIGO_CLIENTE").ToString = "U" Then
                    While 1 = 1
                        Dim FormCodigo As New FormCodigo
                        Dim dtCliente As New DataTable
                        ' A fresh command is made on each pass, so @CODCLIENTE is the only
                        ' parameter and the setup done earlier is not carried over.
                        oComando = New GenericCommand
                        oComando.Connection = GenericCommand.GenericConnection

                        If Trim(CodigoTextBox.Text) <> String.Empty Then
                            FormCodigo.CodigoTextBox.Text = CodigoTextBox.Text
                            FormCodigo.CodigoTextBox.SelectAll()
                        End If

                        FormCodigo.ShowDialog()

                        If FormCodigo._sCodigo = String.Empty Then
                            FormCodigo.Dispose()
                            Me.Close()
                            Exit Sub
                        Else
                            CodigoTextBox.Text = Trim(FormCodigo._sCodigo)
                        End If
                        FormCodigo.Dispose()
                        'checa codigo digitado
                        sSelect = ComandoTxt.Nome_Cliente()
                        oComando.Parameters.Clear()
                        oComando.Parameters.AddWithValue("@CODCLIENTE", Trim(CodigoTextBox.Text))

                        oComando.CommandText = sSelect
                        ' The result of the read is not checked; only the row count decides. A
                        ' match shows a warning and loops, with the rejected code prefilled and
                        ' selected.
                        _oADO.GenericReadSql(dtCliente, oComando, "cod")
                        If dtCliente.Rows.Count > 0 Then
                            MessageBox.Show(Me, "Código Já Utilizado Por Outro Cliente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            Exit While
                        End If
                    End While
                    ' Both paths insert and then reach Me.Close, so in the registration path the
                    ' form never stays open.
                    Inserir()
                Else
                    Inserir()
                End If
                Me.Close()

            End If


        Catch ex As Exception
            ' Shows the error without the owner form and switches the culture with "V".
            MessageBox.Show(ex.Message, "FormCli001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            oData.CultureChange("V")
        Finally
            Me.TopMost = False
        End Try


    End Sub


    ''' <summary>
    ''' Left empty; the first-show work is done in the Activated handler.
    ''' </summary>
    Private Sub FormCli001_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    End Sub

End Class
