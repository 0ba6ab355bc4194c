' Collects the delivery address, deliverer, vehicle and date for an order, then hands the result
' back to the caller through public fields. Load opens the local connection and, when
' configuration allows, the remote one, then fills the state and deliverer lists and the screen
' from either _strEntrega or the client and dependent rows. Enter in the client and dependent
' boxes runs the searches and refills the address fields, and F3 picks one of the client's other
' stored addresses. F12 validates the screen and, when online, offers to save a changed address
' back to the client or dependent record. It then copies every field into _strEntrega, sets
' _bConfirma and closes. _drCli, _drDep, _drRef and _bEndDep are shared by all these steps, so any
' search must come after Load has run and must set the rows before the fill, compare and save
' routines read them.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik
Imports TorneRia

''' <summary>
''' Callers set _drCli, _drDep, _strEntrega, _sEntregador, _sOnline and _bNotF9 before showing the
''' form, then read _bConfirma, _strEntrega and _sEntregador after it closes.
''' </summary>
Public Class FormEntrega
    ''' <summary>
    ''' Runs every read and write in this form, against whichever connection the command passed to
    ''' it holds.
    ''' </summary>
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Bound to the local database in Load; used for the state list, the deliverers, the address
    ''' browser and the reloads after a save.
    ''' </summary>
    Private _oComandoLocal As New Conexao.GenericCommand
    ''' <summary>
    ''' Meant for the remote database; when Load cannot connect remotely it is given the local
    ''' connection instead, so code using it still runs, just against local data.
    ''' </summary>
    Private _oComandoOn As New Conexao.GenericCommand
    ''' <summary>
    ''' Set to True only after F12 has passed validation and filled _strEntrega; Load resets it, so
    ''' closing by F9 or the window box leaves it False.
    ''' </summary>
    Public _bConfirma As Boolean = False
    ''' <summary>
    ''' True when the address on screen came from the dependent row; a new client search clears it
    ''' and a successful dependent search sets it, and PreencheEntrega and F12 use it to choose
    ''' which record to read and compare.
    ''' </summary>
    Public _bEndDep As Boolean = False
    ''' <summary>
    ''' When True, Load disables F3, F8 and F9, and the matching keys stop working too because each
    ''' click handler first checks its button's Enabled state.
    ''' </summary>
    Public _bNotF9 As Boolean
    Public _drCli As DataRow                                                                    'Linha do Cliente
    Public _drDep As DataRow                                                                    'Linha do Dependente
    ''' <summary>
    ''' First TB_CLI_OBS row read by PreencheEntrega, or Nothing when none was found;
    ''' VerificaAlteracao compares the reference box against its TEXTO column.
    ''' </summary>
    Public _drRef As DataRow                                                                    'Linha Referencia
    ''' <summary>
    ''' On input it preselects the deliverer combo in Load; on F12 it receives the chosen code;
    ''' LimpaTela(True) empties it.
    ''' </summary>
    Public _sEntregador As String
    ''' <summary>
    ''' Load only tries the remote database when this is empty or "0". It becomes "0" when it was
    ''' empty and the first attempt worked or the retry was declined, and "1" when it was empty and
    ''' the form ends up offline.
    ''' </summary>
    Public _sOnline As String
    ''' <summary>
    ''' Carries delivery data both ways: PreencheEntrega fills the screen from it when
    ''' sNRO_ORCAMENTO is not empty, and F12 writes the screen back into it.
    ''' </summary>
    Public _strEntrega As New ClassEstrutura.TB_ENTREGAS
    ''' <summary>
    ''' Controls whether F12 offers to save changed addresses; in this form it is only handed to
    ''' FuncoesClass.ConectarRemoto in Load, so its value comes from that call.
    ''' </summary>
    Private _bOnline As Boolean
    ''' <summary>
    ''' Converts dates between the masked text box and the stored string form of sDTA_ENTREGA.
    ''' </summary>
    Private _oData As New Auxiliares.Data

#Region "PRIVATEs"
    '-------------------------------------------------------------------------------
    ' Nome: AtivaCampos
    ' Data: 26 Set 2008
    ' Processa: Ativa ou Inativa Campos para Edição 
    Private Sub AtivaCampos(ByVal bAtiva As Boolean)
        '-------------------------------------------------------------------------------
        Try
            ' Toggles only the editable address fields and the F3 address browser; the client,
            ' dependent, number, deliverer and vehicle controls are left as they are.
            EnderecoTextBox.Enabled = bAtiva
            ComplTextBox.Enabled = bAtiva
            CepMaskTextBox.Enabled = bAtiva
            BairroTextBox.Enabled = bAtiva
            DDDTextBox.Enabled = bAtiva
            FoneTextBox.Enabled = bAtiva
            CelularTextBox.Enabled = bAtiva
            CidadeTextBox.Enabled = bAtiva
            UfComboBox.Enabled = bAtiva
            ReferenciaTextBox.Enabled = bAtiva
            F3Button.Enabled = bAtiva
        Catch oExcept As Exception
            ' Every routine in this form reports its own exceptions in a box whose caption names
            ' the routine, then returns normally to its caller.
            MessageBox.Show(Me, oExcept.Message, "Erro AtivaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    '-------------------------------------------------------------------------------
    ' Nome: CampoDependente
    ' Data: 26 Set 2008
    ' Processo: Ativa ou desativa campo dependente
    Private Sub CampoDependente()
        '-------------------------------------------------------------------------------
        Try
            ' Client types "1" and "2" have no dependent, so the box is locked and focus jumps to
            ' the reference. Types "3" to "6" unlock it and put focus there. Any other type leaves
            ' the box's Enabled state as it was.
            With _drCli
                If .Item("COD_TIPO_CLIENTE") = "1" OrElse .Item("COD_TIPO_CLIENTE") = "2" Then
                    DependenteTextBox.Enabled = False
                    ReferenciaTextBox.Select()
                    ReferenciaTextBox.SelectionStart = 0
                    ReferenciaTextBox.SelectAll()
                ElseIf .Item("COD_TIPO_CLIENTE") = "3" OrElse .Item("COD_TIPO_CLIENTE") = "4" OrElse .Item("COD_TIPO_CLIENTE") = "5" OrElse .Item("COD_TIPO_CLIENTE") = "6" Then
                    DependenteTextBox.Enabled = True
                    DependenteTextBox.Select()
                End If
            End With
        Catch oExcept As Exception
            MessageBox.Show(Me, oExcept.Message, "Erro CampoDependente", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' Nome: GravaCliente
    ' Data: 01 Out 2008
    ' Processo: Grava Endereço Principal Alterado no Cliente
    Private Sub GravaCliente()
        '-------------------------------------------------------------------------------
        Dim sCliente As String                                                                  'Cliente
        ' Sends the screen's address as the client's main address on _oComandoOn, then reloads
        ' _drCli so later compares see the stored values.
        Try
            '_______________________________________________________________________________________________________
            '| Prepara Comando de Preparação
            _oComandoOn.CommandText = ComandoClass.UpdateEnderecoCliente
            With _oComandoOn.Parameters
                .Clear()
                ' Each value is trimmed before binding, so stray spaces typed around a field never
                ' reach the database.
                .AddWithValue("@NRODDD", Trim(DDDTextBox.Text))                                     'DDD do Cliente
                .AddWithValue("@NROFONE", Trim(FoneTextBox.Text))                                   'Fone do Cliente
                .AddWithValue("@NROIMOVEL", Trim(NroTextBox.Text))                                  'Numero Imovel do Cliente
                .AddWithValue("@NOMELOGRADOURO", Trim(EnderecoTextBox.Text))                    'Endereco do Cliente
                .AddWithValue("@COMPLEMENTO", Trim(ComplTextBox.Text))                     'Complemento do Cliente
                .AddWithValue("@BAIRRO", Trim(BairroTextBox.Text))                                  'Bairro do Cliente
                ' The mask's hyphen is removed so only digits are stored, for example "12345-678"
                ' becomes "12345678", the same form VerificaAlteracao compares against.
                .AddWithValue("@NROCEP", Trim(CepMaskTextBox.Text.Replace("-", "")))    'Cep do Cliente
                .AddWithValue("@MUNICIPIO", Trim(CidadeTextBox.Text))                           'Cidade
                .AddWithValue("@CODCLIENTE", Trim(_drCli("COD_CLIENTE")))
            End With
            ' A reference update is appended to the same command text only when the box has text,
            ' so both statements run in one call; an empty box leaves the stored reference
            ' untouched.
            If ReferenciaTextBox.Text.Trim() <> String.Empty Then
                _oComandoOn.CommandText &= ComandoClass.UpdateReferencia(Trim(_drCli("COD_CLIENTE")), ReferenciaTextBox.Text.Trim())
            End If
            '_______________________________________________________________________________________________________
            '| Executa Comando
            If _oAdo.GenericExecSqlNonQuery(_oComandoOn, False, False, True, True) = False Then
                MessageBox.Show(Me, "Não Foi Possível Atualizar Endereço de Cliente.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                '_______________________________________________________________________________________________________
                '| Executa Pesquisa
                sCliente = _drCli("COD_CLIENTE")
                ' Cleared so the reload below fills a fresh row instead of leaving the old values
                ' in place.
                _drCli = Nothing
                ' The reload goes through the local connection, which Load always opens.
                Diversos.PesquisaCliente(Me, sCliente, _drCli, _oComandoLocal.Connection, sCliente, 0, "", False)
            End If
        Catch oExcept As Exception
            MessageBox.Show(Me, oExcept.Message, "Erro GravaCliente", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    ' Nome: GravaDependente
    ' Data: 01 Out 2008
    ' Processo: Grava Endereço Principal Alterado no Dependente
    Private Sub GravaDependente()
        '-------------------------------------------------------------------------------
        Dim sCodDependente As String
        ' Same flow as GravaCliente, for the dependent record identified by both the client code
        ' and COD_CONSUMIDOR.
        Try
            '_______________________________________________________________________________________________________
            '| Prepara Comando de Preparação
            _oComandoOn.CommandText = ComandoClass.UpdateEnderecoDependente
            ' No DDD is bound, because the dependent path never uses a DDD: VerificaAlteracao
            ' skips it and the DDD box is disabled or cleared when a dependent is chosen.
            With _oComandoOn.Parameters
                .Clear()
                .AddWithValue("@NROFONE", Trim(FoneTextBox.Text))
                ' An empty house number is stored as a database null rather than as an empty
                ' string.
                .AddWithValue("@NROIMOVEL", IIf(Trim(NroTextBox.Text) = String.Empty, DBNull.Value, _
                                                                          Trim(objSTR.PadL(NroTextBox.Text, 5, Chr(32)))))
                ' Each text goes through objSTR.PadL with its own width (5, 50, 15, 25) and is
                ' then trimmed before binding.
                .AddWithValue("@NOMELOGRADOURO", Trim(objSTR.PadL(EnderecoTextBox.Text, 50, Chr(32))))
                .AddWithValue("@COMPLLOGR", Trim(objSTR.PadL(ComplTextBox.Text, 15, Chr(32))))
                .AddWithValue("@BAIRRO", Trim(objSTR.PadL(BairroTextBox.Text, 25, Chr(32))))
                .AddWithValue("@NROCEP", Trim(CepMaskTextBox.Text.Replace("-", "")))
                .AddWithValue("@MUNICIPIO", Trim(CidadeTextBox.Text))
                .AddWithValue("@CODCLIENTE", Trim(_drCli("COD_CLIENTE")))
                .AddWithValue("@CODCONSUMIDOR", Trim(_drDep("COD_CONSUMIDOR")))
            End With
            ' The reference is still stored against the client code, not the dependent, so client
            ' and dependents share one reference text.
            If ReferenciaTextBox.Text.Trim() <> String.Empty Then
                _oComandoOn.CommandText &= ComandoClass.UpdateReferencia(Trim(_drCli("COD_CLIENTE")), _
                                                                         ReferenciaTextBox.Text.Trim)
            End If
            '_______________________________________________________________________________________________________
            '| Executa Comando
            If _oAdo.GenericExecSqlNonQuery(_oComandoOn, False, False, True, True) = False Then
                MessageBox.Show(Me, "Não Foi Possível Atualizar Endereço de Dependente.", "Atenção", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                '_______________________________________________________________________________________________________
                '| Executa Pesquisa
                sCodDependente = Trim(_drDep("COD_CONSUMIDOR"))
                _drDep = Nothing
                ' The reload reads through the local connection into a fresh _drDep.
                Diversos.pesquisadepe(_drCli("COD_CLIENTE"), sCodDependente, _drDep, _oComandoLocal.Connection, "", False)
            End If
        Catch oExcept As Exception
            MessageBox.Show(Me, oExcept.Message, "Erro GravaDependente", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' Nome: LimpaTela
    ' Data: 26 Set 2008
    ' Processa: Limpa Telas para Edição 
    Private Sub LimpaTela(ByVal bAll As Boolean)
        '-------------------------------------------------------------------------------
        Try
            ' Both rows are always dropped, so a following search starts from nothing and cannot
            ' mix data from two clients.
            _drDep = Nothing
            _drCli = Nothing

            DependenteTextBox.Text = String.Empty
            EnderecoTextBox.Text = String.Empty
            ComplTextBox.Text = String.Empty
            CepMaskTextBox.Text = String.Empty
            BairroTextBox.Text = String.Empty
            FoneTextBox.Text = String.Empty
            CelularTextBox.Text = String.Empty
            CidadeTextBox.Text = String.Empty
            UfComboBox.SelectedIndex = -1
            ReferenciaTextBox.Text = String.Empty
            ' Only a full clear (F8, F9) also resets the deliverer, vehicle, client name and the
            ' delivery structure. Enter on the client box uses False to keep them, including the
            ' order number held in _strEntrega.
            If bAll Then
                EntregadorComboBox.SelectedIndex = -1
                VeiculoTextBox.Text = String.Empty
                ClienteTextBox.Text = String.Empty
                _sEntregador = String.Empty
                _strEntrega = Nothing
            End If
        Catch oExcept As Exception
            MessageBox.Show(Me, oExcept.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    ' Nome: Pesquisar Cliente
    ' Data: 26 Set 2008
    ' Processo: Pesquisar Cliente, Atualizar Informação do Cliente
    Private Function PesquisarCli(ByVal PesquisaString As String) As Boolean
        '-------------------------------------------------------------------------------
        Dim bConfirma As Boolean = False                                                            'Pergunta de Confirmação
        ' Returns True only when a client row was found, and then fills the screen through
        ' PreencheEntrega.
        Try
            PesquisarCli = False
            DependenteTextBox.Text = String.Empty
            ' A blank search is allowed only after the user confirms the slow-operation warning;
            ' the default button is No, so a stray Enter cancels it.
            If PesquisaString.Trim() = String.Empty Then                                            'Apenas Tab ?
                If MessageBox.Show(Me, "Esta Operação Pode Levar Alguns Minutos. Deseja Executa-Lá Assim Mesmo?", "Atenção", _
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    bConfirma = True
                End If
            ElseIf PesquisaString.Trim() <> String.Empty Then
                bConfirma = True
            End If
            If bConfirma Then
                ' The search runs on _oComandoOn's connection, which is the remote one when online
                ' and the local one after Load fell back.
                bConfirma = Diversos.PesquisaCliente(Me, PesquisaString, _drCli, _oComandoOn.Connection, String.Empty, 0, "", False)
                If bConfirma AndAlso Not _drCli Is Nothing Then
                    PreencheEntrega()
                    PesquisarCli = True
                Else
                    ' Any failed or empty result shows one message and returns focus to the client
                    ' box with its text selected, ready to retype.
                    PesquisarCli = False
                    MessageBox.Show(Me, "Cliente Não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ClienteTextBox.Focus()
                    ClienteTextBox.SelectAll()
                End If
            End If
            ' F3 follows the result, so the address browser is only usable while _drCli holds a
            ' found client. Declining the blank search also leaves it disabled, with no message.
            F3Button.Enabled = PesquisarCli
        Catch oExcept As Exception
            PesquisarCli = False
            MessageBox.Show(Me, oExcept.Message, "Erro Pesquisar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    '-------------------------------------------------------------------------------
    ' Nome: Pesquisar Dependente
    ' Data: 26 Set 2008
    ' Processo: Pesquisar Dependente, Atualizar Informação do Cliente
    Private Function PesquisarDep(ByVal sCodCliente As String, ByVal sDependente As String) As Boolean
        '-------------------------------------------------------------------------------
        Dim bConfirma As Boolean = False                                                            'Pergunta de Confirmação
        ' Same confirm-then-search pattern as PesquisarCli, but it only loads _drDep; the caller
        ' fills the screen.
        Try
            PesquisarDep = False
            If sDependente.Trim = String.Empty Then                                                 'Apenas Tab ?
                If MessageBox.Show(Me, "ESTA OPERAÇÃO PODE DEMORAR ALGUNS MINUTOS. DESEJA EXECUTA-LÁ ASSIM MESMO ?", _
                                   "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                   MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    bConfirma = True                                                                'Sim, Dependente em Branco
                End If
            ElseIf sDependente.Trim <> String.Empty Then                                            'Pesquisa
                bConfirma = True
            End If
            If bConfirma Then
                ' Searches the given client's dependents; a blank sDependente reaches here only
                ' after the user agreed to the slow search.
                bConfirma = Diversos.pesquisadepe(sCodCliente, sDependente, _drDep, _oComandoOn.Connection, String.Empty, False)
                If bConfirma AndAlso Not _drDep Is Nothing Then
                    PesquisarDep = True
                Else
                    ' The function value is already False from the start, so a failed search
                    ' returns False.
                    bConfirma = False
                    MessageBox.Show(Me, "Dependente Não Localizado .", "Atenção", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                    DependenteTextBox.Focus()
                    DependenteTextBox.SelectAll()
                End If
            End If
        Catch oExcept As Exception
            PesquisarDep = False
            MessageBox.Show(Me, oExcept.Message, "Erro Pesquisar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    '-------------------------------------------------------------------------------
    ' Nome: PreencheEntrega
    ' Data: 26 Set 2008
    ' Processo: Preenche Dados da Entrega, do Cliente e do Dependente
    Private Sub PreencheEntrega()
        '-------------------------------------------------------------------------------
        Dim oResuDtb As New DataTable
        ' Declared here so that the Catch clauses below that name oExcept assign the caught
        ' exception to this variable.
        Dim oExcept As Exception
        Try
            ' Cleared first so VerificaAlteracao never compares against a reference left from an
            ' earlier client.
            _drRef = Nothing
            If Not _drCli Is Nothing Then
                ClienteTextBox.Text = Trim(_drCli("NOME_FANTASIA").ToString)
            End If
            If Not _drDep Is Nothing Then
                DependenteTextBox.Text = Trim(_drDep("NOME_CONSUMIDOR").ToString)
            End If
            ' An order number in _strEntrega means the address was already captured, so it wins
            ' over the client record. Only members that are not Nothing overwrite the boxes.
            If _strEntrega.sNRO_ORCAMENTO <> String.Empty Then
                With _strEntrega
                    If Not .sDSC_VEICULO Is Nothing Then VeiculoTextBox.Text = .sDSC_VEICULO
                    If Not .sDSC_ENDERECO Is Nothing Then EnderecoTextBox.Text = .sDSC_ENDERECO
                    If Not .sNRO_IMOVEL Is Nothing Then NroTextBox.Text = .sNRO_IMOVEL
                    If Not .sDSC_COMPLEMENTO Is Nothing Then ComplTextBox.Text = .sDSC_COMPLEMENTO
                    If Not .sNRO_CEP Is Nothing Then CepMaskTextBox.Text = .sNRO_CEP
                    If Not .sDSC_BAIRRO Is Nothing Then BairroTextBox.Text = .sDSC_BAIRRO
                    ' The DDD is padded to width 3 and the phone to width 10 with objSTR.PadL,
                    ' then trimmed, the same treatment PreencheEndereco gives the phone.
                    If Not .sNRO_DDD Is Nothing Then DDDTextBox.Text = objSTR.PadL(.sNRO_DDD, 3, Chr(32)).Trim
                    If Not .sNRO_TELEFONE Is Nothing Then FoneTextBox.Text = objSTR.PadL(.sNRO_TELEFONE, 10, Chr(32)).Trim
                    If Not .sNRO_CELULAR Is Nothing Then CelularTextBox.Text = .sNRO_CELULAR.ToString.Trim
                    If Not .sDSC_MUNICIPIO Is Nothing Then CidadeTextBox.Text = .sDSC_MUNICIPIO
                    If Not .sUF Is Nothing Then UfComboBox.Text = .sUF
                    If Not .sDSC_REFERENCIA Is Nothing Then ReferenciaTextBox.Text = .sDSC_REFERENCIA
                End With
            Else
                ' This path needs _drCli to be set; if it is Nothing the With block throws and the
                ' outer handler reports it.
                With _drCli
                    UfComboBox.SelectedValue = Trim(.Item("UF").ToString)
                    ' Runs before the address choice because it decides whether DependenteTextBox
                    ' is enabled, which the next test reads.
                    CampoDependente()                                                               'Coloca Foco no Campo Correto
                    ' The client's address is used unless the dependent's address was chosen and
                    ' the dependent box is enabled; only the client path restores DDD and mobile,
                    ' because PreencheEndereco always blanks the DDD.
                    If _bEndDep = False OrElse DependenteTextBox.Enabled = False Then
                        PreencheEndereco(_drCli, "COMPLEMENTO")
                        DDDTextBox.Text = Trim(.Item("NRO_DDD").ToString())                         'DDD
                        CelularTextBox.Text = .Item("NRO_CELULAR").ToString.Trim
                    ElseIf _drDep IsNot Nothing Then
                        PreencheEndereco(_drDep, "COMPL_LOGR")
                        DDDTextBox.Text = String.Empty
                    End If
                    Try
                        ' The reference is read remotely while that connection is not Closed. When
                        ' it is Closed no read is made at all, and only a thrown exception falls
                        ' back to the local copy in the Catch below.
                        If _oComandoOn.Connection.state <> ConnectionState.Closed Then
                            _oComandoOn.CommandText = ComandoClass.SelectReferencia(.Item("COD_CLIENTE"))
                            If _oAdo.GenericReadSql(oResuDtb, _oComandoOn, "TB_CLI_OBS", Nothing, True) AndAlso oResuDtb.Rows.Count > 0 Then
                                _drRef = oResuDtb.Rows(0)
                                ' The box shows at most 200 characters: a 250-character note keeps
                                ' its first 200. _drRef still holds the full row.
                                If oResuDtb.Rows(0)("TEXTO").ToString.Trim.Length > 200 Then
                                    ReferenciaTextBox.Text = oResuDtb.Rows(0)("TEXTO").ToString.Trim.Substring(0, 200)
                                Else
                                    ReferenciaTextBox.Text = oResuDtb.Rows(0)("TEXTO").ToString.Trim
                                End If
                            End If
                        End If
                    Catch oExcept
                        ' Same read and 200-character cut as above, but through the local
                        ' connection, run only when the remote attempt threw.
                        _oComandoLocal.CommandText = ComandoClass.SelectReferencia(.Item("COD_CLIENTE"))
                        If _oAdo.GenericReadSql(oResuDtb, _oComandoLocal, "TB_CLI_OBS", Nothing, True) AndAlso oResuDtb.Rows.Count > 0 Then
                            _drRef = oResuDtb.Rows(0)
                            If oResuDtb.Rows(0)("TEXTO").ToString.Trim.Length > 200 Then
                                ReferenciaTextBox.Text = oResuDtb.Rows(0)("TEXTO").ToString.Trim.Substring(0, 200)
                            Else
                                ReferenciaTextBox.Text = oResuDtb.Rows(0)("TEXTO").ToString.Trim
                            End If
                        End If
                    End Try
                End With
            End If

        Catch oExcept
            MessageBox.Show(Me, oExcept.Message, "Erro PreencheCliente", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    '-------------------------------------------------------------------------------
    ' Nome: PreencheEndereco
    ' Data: 26 Set 2008
    ' Processo: Preenche Campos de Endereço a Partir da Linha Informada
    Private Sub PreencheEndereco(ByVal drEnd As DataRow, ByVal sComple As String)
        '-------------------------------------------------------------------------------

        Try
            ' Shared by the client and dependent paths; sComple names the complement column, which
            ' is "COMPLEMENTO" for clients and "COMPL_LOGR" for dependents.
            With drEnd
                ' Always blanked here; the client path in PreencheEntrega sets the DDD again right
                ' after this call.
                DDDTextBox.Text = String.Empty
                ' Phone and house number are padded to widths 10 and 5 with objSTR.PadL and then
                ' trimmed before display.
                FoneTextBox.Text = objSTR.PadL(Trim(.Item("NRO_FONE").ToString), 10, Chr(32)).Trim   'Fone
                NroTextBox.Text = objSTR.PadL(Trim(.Item("NRO_IMOVEL").ToString), 5, Chr(32)).Trim   'Nro Imovel
                EnderecoTextBox.Text = Trim(.Item("NOME_LOGRADOURO").ToString)                  'Endereco
                ComplTextBox.Text = Trim(.Item(sComple).ToString)                     'Complemento
                BairroTextBox.Text = Trim(.Item("BAIRRO").ToString)                                 'Bairro
                CepMaskTextBox.Text = Trim(.Item("NRO_CEP").ToString)                               'Cep
                CidadeTextBox.Text = Trim(.Item("MUNICIPIO").ToString)                          'Cidade
            End With

        Catch oExcept As Exception
            MessageBox.Show(Me, oExcept.Message, "Erro PreencheEndereco", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    '-------------------------------------------------------------------------------
    ' Nome: Sair
    ' Data: 26 Set 2008
    ' Processa: Fechar Formulário 
    Private Sub Sair()
        '-------------------------------------------------------------------------------
        Try
            ' Closing here ends the dialog; the caller then reads _bConfirma and _strEntrega to
            ' see the outcome.
            Me.Close()
        Catch oExcept As Exception
            MessageBox.Show(Me, oExcept.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    '-------------------------------------------------------------------------------
    ' Nome: VerificaAlteracao
    ' Data: 30 Set 2008
    ' Processo: Verifica Campos Alterados 
    Private Function VerificaAlteracao(ByVal drEnd As DataRow, ByVal bDependente As Boolean) As Boolean
        '-------------------------------------------------------------------------------
        Dim sComplementoTb As String = String.Empty
        ' Returns True at the first screen field whose trimmed text differs from the row, so F12
        ' only offers to save the address when something actually changed.
        Try
            VerificaAlteracao = False

            ' The complement column name depends on which record is compared, matching the names
            ' PreencheEndereco reads.
            If bDependente Then
                sComplementoTb = "COMPL_LOGR"
            Else
                sComplementoTb = "COMPLEMENTO"
            End If
            With drEnd

                ' Only clients carry a DDD, so the dependent compare skips it, in line with
                ' GravaDependente binding no DDD.
                If Not bDependente Then                                                                 'Cliente Tem DDD
                    If DDDTextBox.Text.Trim <> Trim(.Item("NRO_DDD").ToString) Then
                        VerificaAlteracao = True
                        Exit Function
                    End If
                End If
                If FoneTextBox.Text.Trim <> Trim(.Item("NRO_FONE").ToString) Then
                    VerificaAlteracao = True
                    Exit Function
                End If
                If NroTextBox.Text.Trim <> Trim(.Item("NRO_IMOVEL").ToString) Then
                    VerificaAlteracao = True
                    Exit Function
                End If
                If EnderecoTextBox.Text.Trim <> Trim(.Item("NOME_LOGRADOURO").ToString) Then
                    VerificaAlteracao = True
                    Exit Function
                End If
                If ComplTextBox.Text.Trim <> Trim(.Item(sComplementoTb).ToString) Then
                    VerificaAlteracao = True
                    Exit Function
                End If
                If BairroTextBox.Text.Trim <> Trim(.Item("BAIRRO").ToString) Then
                    VerificaAlteracao = True
                    Exit Function
                End If
                ' Hyphens are removed on both sides, so "12345-678" on screen equals "12345678" in
                ' the row and counts as no change.
                If CepMaskTextBox.Text.Replace("-", "").Trim <> Trim(.Item("NRO_CEP").ToString.Replace("-", "")) Then
                    VerificaAlteracao = True
                    Exit Function
                End If
                If CidadeTextBox.Text.Trim <> Trim(.Item("MUNICIPIO").ToString) Then
                    VerificaAlteracao = True
                    Exit Function
                End If
                ' The reference counts as changed when the stored text differs from the box, or
                ' when nothing is stored and the box has text; an empty box with no stored row
                ' counts as unchanged.
                If (Not _drRef Is Nothing AndAlso _drRef("TEXTO").ToString.Trim <> ReferenciaTextBox.Text.Trim) Or _
                   (_drRef Is Nothing AndAlso ReferenciaTextBox.Text.Trim <> String.Empty) Then
                    VerificaAlteracao = True
                    Exit Function
                End If
            End With

        Catch oExcept As Exception
            ' An error counts as no change, so F12 then skips the save prompt.
            VerificaAlteracao = False
            MessageBox.Show(Me, oExcept.Message, "Erro VerificaAlteracao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    '-------------------------------------------------------------------------------
    ' Nome: VerificaCampos
    ' Data: 26 Set 2008
    ' Processo: Verifica Campos Vazios 
    Private Function VerificaCampos() As Boolean
        '-------------------------------------------------------------------------------

        Try
            ' The checks run in order and stop at the first failure, which puts focus on the field
            ' to correct.
            VerificaCampos = True
            If Trim(ClienteTextBox.Text) = String.Empty OrElse _drCli Is Nothing Then
                MessageBox.Show(Me, "Selecione o Cliente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ClienteTextBox.Select()
                VerificaCampos = False
                Exit Function
            ElseIf Trim(_drCli("NOME_FANTASIA").ToString) <> ClienteTextBox.Text.Trim Then
                MessageBox.Show(Me, "Verifique o Cliente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ClienteTextBox.Select()
                VerificaCampos = False
                Exit Function
            End If
            ' A dependent is demanded only when the box is enabled (types "3" to "6"), empty and
            ' no dependent row is loaded.
            If Trim(DependenteTextBox.Text) = String.Empty AndAlso DependenteTextBox.Enabled AndAlso _drDep Is Nothing Then
                MessageBox.Show(Me, "Selecione o Dependente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                DependenteTextBox.Select()
                VerificaCampos = False
                Exit Function
            End If
            If Trim(EnderecoTextBox.Text) = String.Empty Then
                MessageBox.Show(Me, "Informe o Endereço de Entrega .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EnderecoTextBox.Select()
                VerificaCampos = False
                Exit Function
            End If

        Catch oExcept As Exception
            VerificaCampos = False
            MessageBox.Show(Me, oExcept.Message, "Erro VerificaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Runs only when a CEP is typed and the address is still empty, so it never overwrites a
    ''' street the user typed.
    ''' </summary>
    Private Function VerificaCep(ByVal sCep As String)
        Dim bOnline As String = New String(String.Empty)
        Dim oEndereco As Auxiliar.CEP


        Try

            If sCep.Replace("-", "").Trim() <> String.Empty AndAlso EnderecoTextBox.Text.Trim() = String.Empty Then
                ' "N" is the value handed to objINI.VarInis for the BUSCA CEP key of the ENTREGA
                ' section in online.ini in the current directory; the lookup runs only when the
                ' value comes back "S".
                bOnline = "N"
                objINI.VarInis("ENTREGA", "BUSCA CEP", bOnline, CurDir() + "\online.ini", "RW")
                If bOnline.ToUpper = "S" Then
                    Try
                        ' The API lookup is tried first; when it reports an error text, the XML
                        ' lookup is used instead. Errors from either are swallowed here.
                        oEndereco = objAUX.VerificaCep_API(Me, sCep.Trim)
                        If oEndereco.sErro <> String.Empty Then
                            oEndereco = objAUX.VerificaCep_XML(Me, sCep.Trim)
                        End If
                    Catch oExcept As Exception

                    End Try

                    ' The street is always taken from the result, while neighbourhood, city and
                    ' state are filled only where their boxes are still empty.
                    If Not oEndereco.sRua Is Nothing AndAlso oEndereco.sRua <> String.Empty Then EnderecoTextBox.Text = oEndereco.sRua
                    If BairroTextBox.Text.Trim = String.Empty Then
                        If Not oEndereco.sBairro Is Nothing AndAlso oEndereco.sBairro <> String.Empty Then BairroTextBox.Text = oEndereco.sBairro
                    End If
                    If CidadeTextBox.Text.Trim = String.Empty Then
                        If Not oEndereco.sCidade Is Nothing AndAlso oEndereco.sCidade <> String.Empty Then CidadeTextBox.Text = oEndereco.sCidade
                    End If
                    If UfComboBox.Text.Trim = String.Empty Then
                        If Not oEndereco.sUf Is Nothing AndAlso oEndereco.sUf <> String.Empty Then UfComboBox.SelectedValue = oEndereco.sUf
                    End If
                End If
            End If

        Catch oExcept As Exception
            ' Any other error is rethrown with "VerificaCep" and a line break in front of the
            ' message; Enter_KeyDown catches it and shows it.
            Throw New Exception("VerificaCep" & Chr(13) & Chr(10) & oExcept.Message)
        End Try



    End Function
    '-------------------------------------------------------------------------------
    ' Nome: VerificaEntregador
    ' Data: 30 Set 2008
    ' Processo: Verifica Entregador 
    Private Function VerificaEntregador() As Boolean
        '-------------------------------------------------------------------------------
        Dim oDtbResu As New DataTable
        ' Declared so the Catch clause below can assign the exception to it by name.
        Dim oExcept As Exception
        Try
            VerificaEntregador = True
            ' Looks up the selected deliverer code; a False result from GenericReadSql is treated
            ' as an invalid or inactive deliverer.
            _oComandoLocal.CommandText = ComandoClass.SelectEntregador(Trim(EntregadorComboBox.SelectedValue))
            If _oAdo.GenericReadSql(oDtbResu, _oComandoLocal, "TB_USUARIO_SISTEMA", Nothing, True) = False Then
                MessageBox.Show(Me, "Informe Código do Entregador Válido e Ativo .", "Atenção", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                VerificaEntregador = False
            End If

        Catch oExcept
            VerificaEntregador = False
            MessageBox.Show(Me, oExcept.Message, "Erro VerificaEntregador", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
#End Region

#Region "TextBoxs"
    Private Sub CepTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CepMaskTextBox.KeyPress
        '-------------------------------------------------------------------------------
        ' Nome: CepTextBox_KeyPress
        ' Data: 18 Ago 2010
        ' Processo: Só Aceita Caractere Numérico
        '-------------------------------------------------------------------------------
        Try
            ' Lets digits, Backspace and other control keys through (so copy and paste shortcuts
            ' still work) and swallows every other key.
            If Not (Char.IsDigit(e.KeyChar) Or Convert.ToInt32(e.KeyChar) = Keys.Back Or Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CepTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    ''' <summary>
    ''' Enter moves focus in a fixed order: deliverer, vehicle, client, dependent or reference,
    ''' street, number, complement, CEP, neighbourhood, DDD, phone, city, state, reference, then
    ''' F12. Client, dependent and CEP also run their lookups.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles VeiculoTextBox.KeyDown, ClienteTextBox.KeyDown, DependenteTextBox.KeyDown, EnderecoTextBox.KeyDown, _
                ComplTextBox.KeyDown, BairroTextBox.KeyDown, FoneTextBox.KeyDown, CidadeTextBox.KeyDown, _
                ReferenciaTextBox.KeyDown, UfComboBox.KeyDown, DDDTextBox.KeyDown, NroTextBox.KeyDown, _
                CepMaskTextBox.KeyDown, EntregadorComboBox.KeyDown
        '-------------------------------------------------------------------------------
        ' Nome: Enter_KeyDown
        ' Data: 29 Set 2008 - 03 Nov 2009
        ' Processo: Trata para Usar Teclas Enter/Esc - Deve Estar Associado a Todos
        Dim sControle As String
        '-------------------------------------------------------------------------------
        Try
            If e.KeyValue = Keys.Enter Then                                                         'Enter, Navega
                ' The control's Name is compared in upper case, so renaming a control in the
                ' designer breaks its case below without any error.
                sControle = sender.name.ToString.ToUpper
                Select Case sControle

                    Case "BAIRROTEXTBOX"
                        DDDTextBox.Select()
                    Case "CEPMASKTEXTBOX"
                        ' The CEP lookup runs only while the street is empty; focus moves to the
                        ' neighbourhood either way.
                        If CepMaskTextBox.Text.Replace("-", "").Trim <> String.Empty AndAlso EnderecoTextBox.Text.Trim() = String.Empty Then
                            VerificaCep(CepMaskTextBox.Text.Replace("-", "").Trim())
                        End If
                        BairroTextBox.Select()
                    Case "CIDADETEXTBOX"
                        UfComboBox.Select()
                    Case "ENTREGADORCOMBOBOX"
                        VeiculoTextBox.Focus()
                        VeiculoTextBox.SelectAll()
                    Case "COMPLTEXTBOX"
                        CepMaskTextBox.Select()
                    Case "CLIENTETEXTBOX"
                        ' A new client search drops the old rows and address but keeps the
                        ' deliverer, vehicle and order structure; _bEndDep is reset so the
                        ' client's own address is used.
                        LimpaTela(False)                                                            'Deixa Numero de Orçamento
                        _bEndDep = False
                        If PesquisarCli(Trim(ClienteTextBox.Text)) Then
                            AtivaCampos(True)
                            ' After a successful search the fields are unlocked, and
                            ' CampoDependente runs again to set the dependent box and focus for
                            ' this client type.
                            CampoDependente()
                        Else
                            AtivaCampos(False)
                        End If
                    Case "DDDTEXTBOX"
                        FoneTextBox.Select()
                    Case "DEPENDENTETEXTBOX"
                        If Not _drCli Is Nothing Then
                            ' Needs a loaded client, because dependents are searched within that
                            ' client's code.
                            If PesquisarDep(_drCli("COD_CLIENTE"), Trim(DependenteTextBox.Text)) Then   'ok Dependente
                                ' Marks the dependent address as the one in use, so F12 compares
                                ' and saves against _drDep.
                                _bEndDep = True
                                DependenteTextBox.Text = Trim(_drDep("NOME_CONSUMIDOR").ToString)
                                PreencheEndereco(_drDep, "COMPL_LOGR")
                                ' Dependents have no DDD, so the box is locked; AtivaCampos(True)
                                ' on the next client search unlocks it.
                                DDDTextBox.Enabled = False
                                ReferenciaTextBox.Select()
                                ReferenciaTextBox.SelectionStart = 0
                                ReferenciaTextBox.SelectAll()
                            End If
                        End If
                    Case "ENDERECOTEXTBOX"
                        NroTextBox.Select()
                    Case "FONETEXTBOX"
                        CidadeTextBox.Select()
                    Case "VEICULOTEXTBOX"
                        ClienteTextBox.Select()
                    Case "NROTEXTBOX"
                        ComplTextBox.Select()
                    Case "UFCOMBOBOX"
                        ReferenciaTextBox.Select()
                    Case "REFERENCIATEXTBOX"
                        F12Button.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    '-------------------------------------------------------------------------------
    Private Sub FormEntrega_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '-------------------------------------------------------------------------------
        ' Nome: FormEntrega_KeyDown
        ' Data: 29 Set 2008
        ' Processo: Processar Teclas de Atalho 
        '-------------------------------------------------------------------------------
        Try

            ' F12 confirms, F9 abandons, F8 clears and F3 browses addresses; each handler checks
            ' its own button's Enabled state before acting.
            Select Case e.KeyValue
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F8
                    F8Button_Click(sender, New System.EventArgs)
                Case Keys.F3
                    F3Button_Click(sender, New System.EventArgs)
            End Select

        Catch oExcept As Exception
            MessageBox.Show(Me, oExcept.Message, "Erro FormEntrega_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#Region "FUNCOES_EVENTS_FORMULARIO"
    ''' <summary>
    ''' Lets the user pick one of the client's stored addresses from the local database and copies
    ''' it into the address boxes.
    ''' </summary>
    Private Sub F3Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F3Button.Click
        '-------------------------------------------------------------------------------
        ' Nome: F3Button_Click
        ' Data: 29 Set 2008
        ' Processo: Pesquisar Endereços do Cliente
        '-------------------------------------------------------------------------------
        Dim fBrowser As New Formbrowser
        Dim drSel As DataRow = Nothing                                                              'Datarow Selecao
        Dim dtbResu As New DataTable
        Dim oExcept As Exception
        Try
            ' The button is disabled while the browser is open so a second F3 press cannot open it
            ' again; every path below enables it again.
            If F3Button.Enabled Then                                                                'Desabilitado
                F3Button.Enabled = False
                ' Needs _drCli to be set; PesquisarCli enables F3 only after a client row was
                ' found.
                _oComandoLocal.CommandText = ComandoClass.SelectEndereco(_drCli("COD_CLIENTE"), "", True)
                If _oAdo.GenericReadSql(dtbResu, _oComandoLocal, "TB_ENDERECOS", Nothing, True) AndAlso dtbResu.Rows.Count > 0 Then
                    fBrowser._sTipo = "E"
                    fBrowser._sTitulo = "Endereços " & ClienteTextBox.Text
                    fBrowser._objData = dtbResu
                    fBrowser.ShowDialog(Me)
                    ' Only the first selected row is used; closing the browser with nothing
                    ' selected leaves the boxes unchanged.
                    If fBrowser._dtSel.Rows.Count > 0 Then drSel = fBrowser._dtSel.Rows(0)
                    If Not drSel Is Nothing Then
                        With drSel                                                                  'Acerta Form
                            ' The house number is added to the street text, for example "Rua A"
                            ' with number "120" gives "Rua A - 120"; NroTextBox and the DDD are
                            ' not touched.
                            If Trim(.Item("NRO_IMOVEL").ToString) <> String.Empty Then EnderecoTextBox.Text = _
                               Trim(.Item("NOME_LOGRADOURO").ToString) & " - " & Trim(.Item("NRO_IMOVEL").ToString) Else _
                                    EnderecoTextBox.Text = Trim(.Item("NOME_LOGRADOURO").ToString)
                            ComplTextBox.Text = Trim(.Item("COMPL_LOGR").ToString)
                            BairroTextBox.Text = Trim(.Item("BAIRRO").ToString)
                            CepMaskTextBox.Text = Trim(.Item("NRO_CEP").ToString)
                            CidadeTextBox.Text = Trim(.Item("MUNICIPIO").ToString)
                            FoneTextBox.Text = objSTR.PadL(Trim(.Item("NRO_FONE").ToString), 10, Chr(32)).Trim
                        End With
                    End If
                End If
                F3Button.Enabled = True
            End If
        Catch oExcept
            F3Button.Enabled = True
            MessageBox.Show(Me, oExcept.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and on error, so the browser form is always released.
            fBrowser.Dispose()
        End Try
    End Sub

    Private Sub F8Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8Button.Click
        '-------------------------------------------------------------------------------
        ' Nome: F8Button_Click
        ' Data: 26 Set 2008
        ' Processador: Limpa Tela
        '-------------------------------------------------------------------------------
        Try
            ' The clear needs confirmation with No as the default; on Yes everything, including
            ' the order structure, is cleared and the fields are locked.
            If F8Button.Enabled Then
                If MessageBox.Show(Me, "Limpa Dados ?", "Atenção", MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    LimpaTela(True)
                    AtivaCampos(False)
                End If
            End If

        Catch oExcept As Exception
            MessageBox.Show(Me, oExcept.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        '-------------------------------------------------------------------------------
        ' Nome: F9Button_Click
        ' Data: 26 Set 2008
        ' Processador: Fechar a Tela
        '-------------------------------------------------------------------------------
        Try
            ' Abandoning clears the screen and closes without setting _bConfirma, so the caller
            ' sees a cancel.
            If F9Button.Enabled Then
                If MessageBox.Show(Me, "Confirma Abandono?", "Atenção", MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    F9Button.Enabled = False
                    LimpaTela(True)
                    Sair()
                    F9Button.Enabled = True
                End If
            End If
        Catch oExcept As Exception
            MessageBox.Show(Me, oExcept.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not F9Button.Enabled Then F9Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        '-------------------------------------------------------------------------------
        ' Nome: F12Button_Click
        ' Data: 30 Set 2008
        ' Processador: Chama Retorno
        '-------------------------------------------------------------------------------
        Dim sUF As String = New String(String.Empty)
        Dim sFrcCep As String = New String(String.Empty)
        ' Order matters: validate, confirm, check the forced CEP rule, offer the saves, copy into
        ' _strEntrega, then close. A failed step leaves the screen open for correction.
        Try
            If F12Button.Enabled Then
                If VerificaCampos() Then
                    If MessageBox.Show(Me, "Confirma Entrega?", "Atenção", MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        F12Button.Enabled = False

                        ' "N" is the value handed to objINI.VarInis for the FORCA CEP key of
                        ' online.ini; a returned "S" makes the CEP required.
                        sFrcCep = "N"
                        objINI.VarInis("ENTREGA", "FORCA CEP", sFrcCep, CurDir() + "\online.ini", "RW")
                        If sFrcCep.ToUpper = "S" Then
                            If CepMaskTextBox.Text.Replace("-", "").Trim() = String.Empty Then
                                MessageBox.Show(Me, "Necessário Informar CEP !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                CepMaskTextBox.Select()
                                CepMaskTextBox.SelectAll()
                                ' The button is re-enabled before leaving so the user can confirm
                                ' again after typing the CEP.
                                F12Button.Enabled = True
                                Exit Sub
                            End If
                        End If

                        ' Address saves are offered only while _bOnline is set.
                        If _bOnline Then
                            ' When the dependent address is in use and the dependent box is
                            ' enabled, only the dependent record is compared and offered for save;
                            ' otherwise the client record is.
                            If _bEndDep = True AndAlso DependenteTextBox.Enabled = True Then
                                ' Client type 4 is never offered a save on either path, even when
                                ' the address changed; all other types are asked first, with No as
                                ' the default.
                                If VerificaAlteracao(_drDep, True) AndAlso _drCli("COD_TIPO_CLIENTE").ToString() <> 4 Then
                                    If MessageBox.Show(Me, "Substitui Endereço Informado como Endereço Principal do Dependente ?", "Atenção", _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                        GravaDependente()                                       'Grava Endereço Principal de Dependente
                                    End If
                                End If
                            ElseIf VerificaAlteracao(_drCli, False) Then
                                If _drCli("COD_TIPO_CLIENTE").ToString() <> 4 Then
                                    If MessageBox.Show(Me, "Substitui Endereço Informado como Endereço Principal do Cliente ?", "Atenção", _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                        GravaCliente()                                              'Grava Endereço Principal do Cliente
                                    End If
                                End If
                            End If
                        End If
                        ' The state is the combo's bound UF value, or stays empty when nothing is
                        ' selected.
                        If UfComboBox.SelectedValue IsNot Nothing Then sUF = UfComboBox.SelectedValue.ToString()
                        With _strEntrega
                            .sDSC_BAIRRO = Trim(BairroTextBox.Text)
                            .sDSC_COMPLEMENTO = Trim(ComplTextBox.Text)
                            .sDSC_ENDERECO = Trim(EnderecoTextBox.Text)
                            .sDSC_MUNICIPIO = Trim(CidadeTextBox.Text)
                            .sDSC_REFERENCIA = Trim(ReferenciaTextBox.Text)
                            .sDSC_VEICULO = Trim(VeiculoTextBox.Text)
                            .sNRO_CEP = Trim(CepMaskTextBox.Text)
                            .sNRO_DDD = Trim(DDDTextBox.Text)
                            .sNRO_IMOVEL = Trim(NroTextBox.Text)
                            .sNRO_TELEFONE = Trim(FoneTextBox.Text)
                            .sNRO_CELULAR = Trim(CelularTextBox.Text)
                            .sUF = sUF
                            ' The delivery date is converted only when the mask holds more than
                            ' its slashes; an empty date leaves sDTA_ENTREGA as it was.
                            If EntregaMaskedTextBox.Text.Replace("/", "").Trim() <> String.Empty Then
                                .sDTA_ENTREGA = _oData.CToS(EntregaMaskedTextBox.Text)
                            End If
                        End With
                        _sEntregador = Trim(EntregadorComboBox.SelectedValue)
                        ' Set just before closing, so the caller sees True only after _strEntrega
                        ' and _sEntregador hold the screen's values.
                        _bConfirma = True
                        Sair()
                        F12Button.Enabled = True
                    End If
                End If
            End If
        Catch oExcept As Exception
            MessageBox.Show(Me, oExcept.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not F12Button.Enabled Then F12Button.Enabled = True
        End Try
    End Sub
#End Region

    Private Sub FormEntrega_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '-------------------------------------------------------------------------------
        ' Nome: FormEntrega_Load
        ' Data: 29 Set 2008
        ' Processamento: Carrega Form
        Dim oResuDtb As New DataTable
        ' Default handed to objINI.VarIni for the OnLine key; only a returned "N" skips the remote
        ' connection.
        Dim sOnline As String = "S"
        Dim bOnline As Boolean = False
        '-------------------------------------------------------------------------------
        Try
            ' Reset on every load so a reused form instance does not report an earlier
            ' confirmation.
            _bConfirma = False
            ' Without the local database nothing on this form can load, so the form closes
            ' straight away.
            If Not FuncoesClass.ConectarLocal(_oComandoLocal) Then                                    'Conecta Base Local 
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
                Exit Sub
            End If
            ' The Windows folder is looked up once and kept in sWinDir, then given a trailing
            ' backslash so Clien.ini can be appended directly.
            If sWinDir = String.Empty Then objAUX.GetWindowsDir(sWinDir, "")
            objAUX.AjeitaPath(sWinDir, "\")
            objINI.VarIni("Geral", "OnLine", sOnline, sWinDir & "Clien.ini", "RW")
            ' A remote connection is tried only when _sOnline is empty or "0" and the OnLine key
            ' is not "N"; one retry is offered, with Yes as the default.
            If _sOnline = String.Empty OrElse _sOnline = "0" Then
                If sOnline <> "N" Then
                    bOnline = FuncoesClass.ConectarRemoto(_oComandoOn, _bOnline)
                    If Not bOnline AndAlso MessageBox.Show(Me, "Não Foi Possível Conectar Base Online ." & Chr(13) & Chr(10) & _
                                           "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then   'Online Fechado
                        bOnline = FuncoesClass.ConectarRemoto(_oComandoOn, _bOnline)
                    ElseIf _sOnline = String.Empty Then
                        _sOnline = "0"
                    End If
                End If
            End If
            If Not bOnline Then
                If _sOnline = String.Empty Then _sOnline = "1"
                ' Offline, the online command shares the local connection, so searches and
                ' reference reads still work from local data and the title shows the mode.
                _oComandoOn.Connection = _oComandoLocal.Connection
                Me.Text = "Entrega (Offline)"
            Else
                onlineLabel.Text = "Online"
                onlineLabel.ForeColor = Color.Green
            End If
            ' States are always loaded from the local database; SelectedIndex -1 leaves the combo
            ' blank until the address fill or the user picks one.
            _oComandoLocal.CommandText = StringConexao.UnidadesFederecao
            If _oAdo.GenericReadSql(oResuDtb, _oComandoLocal, "UF", Nothing, True) AndAlso oResuDtb.Rows.Count > 0 Then
                With UfComboBox
                    .DataSource = oResuDtb
                    .DisplayMember = "DSC_UF"
                    .ValueMember = "UF"
                End With
                UfComboBox.SelectedIndex = -1
            End If
            oResuDtb = New DataTable
            ' An empty filter lists every deliverer; the caller's _sEntregador is then
            ' preselected, which leaves no selection if that code is not in the list.
            _oComandoLocal.CommandText = ComandoClass.SelectEntregador(String.Empty)
            If _oAdo.GenericReadSql(oResuDtb, _oComandoLocal, "TB_USUARIO_SISTEMA", Nothing, True) AndAlso oResuDtb.Rows.Count > 0 Then
                With EntregadorComboBox
                    .DataSource = oResuDtb
                    .DisplayMember = "DSC_USUARIO_SISTEMA"
                    .ValueMember = "COD_USUARIO_SISTEMA"
                End With
                EntregadorComboBox.SelectedIndex = -1
            End If
            EntregadorComboBox.SelectedValue = _sEntregador
            'Processamento Para Form com Dados
            If Not _strEntrega.sDTA_ENTREGA Is Nothing AndAlso _strEntrega.sDTA_ENTREGA <> String.Empty Then
                EntregaMaskedTextBox.Text = _oData.SToC(_strEntrega.sDTA_ENTREGA)
            Else
                EntregaMaskedTextBox.Text = _oData.DToC(drEmpresa("DTA_FATURAMENTO"))
            End If
            ' With no client row and no stored address there is nothing to show, so the fields
            ' stay locked until a client search.
            If _drCli Is Nothing AndAlso _strEntrega.sDSC_ENDERECO Is Nothing Then
                AtivaCampos(False)
            Else
                PreencheEntrega()                                                       'Preenche Endereço do Cliente e do Dependente
            End If
            ' _bNotF9 blocks browse, clear and abandon, so F12 is the only way left to finish.
            F3Button.Enabled = Not _bNotF9
            F8Button.Enabled = Not _bNotF9
            F9Button.Enabled = Not _bNotF9
            Me.Visible = True
            EntregadorComboBox.Focus()
        Catch oExcept As Exception
            MessageBox.Show(Me, oExcept.Message, "Erro FormEntrega_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


End Class
