' Customer identification lookup for this form. Pesquisar first reads the "Setor" setting and
' turns it into a quoted, comma-separated sector list. With sOnline other than "2" it runs
' PesquisaCliente. A found row is stored in oCliDataRow, publica.oCliDataRow and sCodCliente,
' checked for blocking, credit limit and due date, and then the buttons are enabled by customer
' type. A missing row with sOnline "0" can open FormCli001 to register the customer and then
' search again through CoPesquisar. With sOnline "2" only a numeric code is accepted.
Imports Conexao
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Almevik.ProPublicas
Imports Auxiliares.ObjetoPublico
Imports Auxiliares
Imports TorneRia
Imports TorneRia.Diversos
Imports TorneRia.publica
Partial Public Class FormCli006
    Inherits System.Windows.Forms.Form

#Region "Declaraçoes"
    '------------------------------------------------------------------------------------------------------------------------------
#End Region

#Region "Prinetor"

    ''' <summary>
    ''' The return value is set by assigning to Pesquisar, while resultadoOperacao separately tracks
    ''' whether the found customer passed the checks. Pesquisar starts False, so every path that
    ''' does not set it returns False.
    ''' </summary>
    Private Function Pesquisar(ByVal pesquisaString As String, ByVal sTipo As String, ByVal sOnline As String) As Boolean
        Dim resultadoOperacao As Boolean = False
        Dim dTable As New DataTable()
        Dim verificacao As Integer
        Dim qtdLinhas As Integer
        Dim sSetor As String = New String(String.Empty)
        Dim sSetorAux As String = New String(String.Empty)
        Dim sCodigo As String = New String(String.Empty)


        Dim bOnline As Boolean = False
        Try
            verificacao = 0
            qtdLinhas = 0

            ' sSetor starts empty and is tested right after this call, so an empty setting leaves
            ' the lookup without a sector filter.
            Almevik.ProPublicas.Configuracao(Me, "Filtro", "Setor", sSetor, 1, String.Empty, sCodLoja, _tpConexao, "R")


            Pesquisar = False
            oPub.FuncaoString = "PesquisaCliente"
            ' The previous customer's row, structure and code are cleared first, so a failed
            ' lookup cannot leave an earlier customer selected.
            oCliDataRow = Nothing
            oPub.StructureManager("E", "C", Nothing)
            sCodCliente = String.Empty

            ' PrineTor - colocar filtro somente quando selecionar setor
            If sSetor <> String.Empty Then
                ' Each piece counted by Occurs after AjeitaPath is wrapped in single quotes and
                ' the pieces are joined by commas, so pieces 01 and 02 become '01','02'. A single
                ' value such as 05 becomes '05'.
                If sSetor.IndexOf(",") >= 0 Then
                    Auxiliares.Publicas.objAUX.AjeitaPath(sSetor, ",")
                    sSetorAux = String.Empty
                    For i As Integer = 0 To Auxiliares.Publicas.objSTR.Occurs(sSetor, ",") - 1
                        If i > 0 Then
                            sSetorAux &= ","
                        End If
                        sSetorAux &= "'" & Auxiliares.Publicas.objSTR.RetString(sSetor, ",", i + 1) & "'"
                    Next
                    sSetor = sSetorAux
                Else
                    sSetor = "'" & sSetor & "'"
                End If
            End If

            If sOnline <> "2" Then

                ' A blank search string means an unfiltered search, so the user must confirm it.
                ' No is the default button, and answering No skips the lookup entirely.
                If pesquisaString.Trim = "" Then
                    If MessageBox.Show(Me, "ESTA OPERAÇÃO PODE DEMORAR ALGUNS MINUTOS. DESEJA EXECUTA-LÁ ASSIM MESMO ?", "Atenção",
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        bOnline = True
                    Else
                        bOnline = False
                    End If
                Else
                    bOnline = True
                End If

                If bOnline Then
                    ' bOnline is reused here to hold whether PesquisaCliente found a customer row.
                    bOnline = PesquisaCliente(Me, pesquisaString, oCliDataRow, GenericCommand.GenericConnection, _
                                                        codClienteString, qtdLinhas, sSetor, False)
                    If bOnline Then
                        oPub.StructureManager("I", "C", oCliDataRow)
                        PreencheForm(oCliDataRow, "C")
                        publica.oCliDataRow = oCliDataRow
                        sCodCliente = oCliDataRow("COD_CLIENTE")
                        resultadoOperacao = True

                        'Se for Cliente Incognito não valida limite de credito
                        If oCliDataRow("COD_TIPO_CLIENTE") = Auxiliar.tipoClienteEnum.Incognito Then
                            Pesquisar = True
                            f8Button.Enabled = True
                            f12Button.Focus()
                            Exit Function
                        End If

                        'Se o cliente estiver bloqueado
                        If oCliDataRow("STATUS_CLIENTE") = "B" Then
                            ' A blocked customer continues only if AutorizarClienteBloqueado
                            ' returns True. Otherwise resultadoOperacao becomes False and the
                            ' operation is cancelled below.
                            resultadoOperacao = AutorizarClienteBloqueado(sUser, drEmpresa("COD_LOJA"), False)
                        End If

                        'VERIFICA SE CLIENTE ATINGIU LIMITE MAXIMO. SE TIVER BLOQUEIA
                        If resultadoOperacao Then
                            sCodigo = String.Empty
                            ' ClisitefSemCGC customers skip the limit check. An exceeded limit
                            ' only warns and sets _bLimite; it does not make resultadoOperacao
                            ' False.
                            If oCliDataRow("COD_TIPO_CLIENTE") <> Auxiliar.tipoClienteEnum.ClisitefSemCGC Then
                                If oPub.VerLim("C", 0, sCodigo) <= 0 Then
                                    MessageBox.Show(Me, "Limite De Credito do Cliente Superado." + vbNewLine + _
                                                    "Debito: " & oDadosCli.cliDebito & " Limite: " & _
                                                    oDadosCli.cliLimite, "Atenção", MessageBoxButtons.OK, _
                                                    MessageBoxIcon.Asterisk)
                                    _bLimite = True
                                End If
                            End If

                            'Verificar vencimento da fatura
                            If (oCliDataRow("DTA_VENCIMENTO") IsNot DBNull.Value) OrElse oDadosCli.cliDebito > 0 Then
                                resultadoOperacao = VerVencimento(sCodCliente, GetValueDBNull(oCliDataRow("DTA_VENCIMENTO"), Nothing),
                                                          GetValueDBNull(oCliDataRow("DIAS_CARENCIA"), 0), drEmpresa("DTA_FATURAMENTO"), True, sUser, sCodLoja, Nothing)
                            End If
                        End If
                        If resultadoOperacao Then
                            F6Button.Enabled = True
                            f8Button.Enabled = True
                            clienteTextBox.Enabled = False
                            HabilitaDesabilitaCampo(False)
                            ' Individuals and employees go on to the dependent field with F12
                            ' disabled. Every other type gets F7, F3 and the other fields enabled,
                            ' and focus moves to F12.
                            If (oCliDataRow("COD_TIPO_CLIENTE") = Auxiliar.tipoClienteEnum.PessoaFisica) OrElse _
                                    (oCliDataRow("COD_TIPO_CLIENTE") = Auxiliar.tipoClienteEnum.Funcionario) Then
                                f12Button.Enabled = False
                                dependTextBox.Enabled = True
                                dependTextBox.Focus()
                            Else
                                f7Button.Enabled = True
                                f3Button.Enabled = True
                                HabilitaDesabilitaCampo(True)
                                dependTextBox.Enabled = False
                                If oCliDataRow("flag_milhagem").ToString() = "S" Then
                                    ' The loyalty form opens only when flag_milhagem is "S" and
                                    ' the type is ClisitefSemCGC. The earlier _frmMilhas instance
                                    ' is disposed before a new one is shown modally.
                                    If oCliDataRow("COD_TIPO_CLIENTE") = Auxiliar.tipoClienteEnum.ClisitefSemCGC Then
                                        _frmMilhas.Dispose()
                                        _frmMilhas = New FormPremio
                                        _frmMilhas._sCodCliente = oCliDataRow("COD_CLIENTE").ToString()
                                        _frmMilhas._sNomeCliente = oCliDataRow("NOME_FANTASIA").ToString()
                                        _frmMilhas._sUsuario = sUser
                                        _frmMilhas.ShowDialog(Me)
                                    End If
                                End If

                                f12Button.Focus()
                            End If
                            Pesquisar = True
                        Else
                            ' A customer who failed the blocking or due-date check is cancelled
                            ' instead of being selected.
                            cancelaOperacao(False)
                        End If
                    Else
                        ' Registering a new customer is offered only when sOnline is "0". Any
                        ' other value just cancels.
                        If sOnline = "0" Then
                            'Codigo novo chamado 18451
                            If (sTipo.ToUpper = "C" AndAlso Not (Conexao.Permissao.Autoriza_Modulo_Funcao(351, sUser, sCodLoja, GenericCommand.GenericConnection, False, "", False))) OrElse _
                               (sTipo.ToUpper = "A" AndAlso Not (Conexao.Permissao.Autoriza_Modulo_Funcao(564, sUser, sCodLoja, GenericCommand.GenericConnection, False, "", False))) Then
                                verificacao = 2
                                Select Case sTipo
                                    Case "C"
                                        If Conexao.Permissao.Autoriza_Modulo_Funcao(351, sUser, sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                                            verificacao = 0
                                        End If
                                    Case "A"
                                        If Conexao.Permissao.Autoriza_Modulo_Funcao(564, sUser, sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                                            verificacao = 0
                                        End If
                                End Select
                            End If

                            If verificacao = 0 Then
                                ' With an empty text box there is no prompt, and verificacao stays
                                ' 0. The method then returns False without calling
                                ' cancelaOperacao.
                                If clienteTextBox.Text <> String.Empty Then
                                    If MessageBox.Show(Me, "Cliente Não localizado, Cadastrar ?", "Atenção", _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                        MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                        Dim frmCliente As Formcli001.FormCli001
                                        frmCliente = New Formcli001.FormCli001 With {.bIden = True}
                                        ' The result of permission 616 is passed to the
                                        ' registration form as bCgCpfBranco, and the typed name
                                        ' prefills sNomeIden.
                                        frmCliente.bCgCpfBranco = Conexao.Permissao.Autoriza_Modulo_Funcao(616, sUser, sCodLoja, GenericCommand.GenericConnection, False, "", False)
                                        frmCliente.sNomeIden = clienteTextBox.Text
                                        frmCliente.ShowDialog()

                                        ' After the registration dialog closes, CoPesquisar gets
                                        ' the current search values and the Pesquisar return
                                        ' value, so it can attempt the lookup again.
                                        CoPesquisar(bOnline, pesquisaString, qtdLinhas, resultadoOperacao, Pesquisar)
                                    Else
                                        ' 3 marks that the user declined registration, which leads
                                        ' to cancelaOperacao below.
                                        verificacao = 3
                                    End If
                                End If
                            End If
                            If verificacao <> 0 Then
                                cancelaOperacao(False)
                            End If
                        Else
                            cancelaOperacao(False)
                        End If
                    End If
                End If

            Else
                ' In this mode nothing is queried. codClienteString receives the trimmed text
                ' before validation, so it holds that text even when TestNumero fails. For
                ' example, "123 " becomes "123".
                codClienteString = pesquisaString.Trim()
                If Auxiliares.Publicas.objAUX.TestNumero(pesquisaString, "C", "S") Then
                    codClienteString = Trim(pesquisaString)
                    sCodCliente = codClienteString
                    dependTextBox.Enabled = True
                    dependTextBox.Focus()
                    clienteTextBox.Enabled = False
                    f8Button.Enabled = True
                    f12Button.Enabled = False
                    Pesquisar = True
                Else
                    MessageBox.Show(Me, "Necessário que Seja um Código Numérico Válido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            ' Callers receive "Pesquisar", a new line and the original message.
            Throw New Exception("Pesquisar" + ControlChars.NewLine + ex.Message)
        End Try
    End Function
#End Region

End Class
