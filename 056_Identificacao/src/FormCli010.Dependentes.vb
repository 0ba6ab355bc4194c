' Identifies a dependent for the client shown on this form and loads its data into the screen and
' into the shared TorneRia.publica rows. In the regular path, the dependent is looked up by client
' and search text and registered on the spot if it is not found. It is then handled by its
' FLAG_BLOQUEIO value: active rows load with credit-limit and observation warnings, blocked rows
' need an extra authorization, and excluded rows are refused. When a row is accepted, a
' second-level dependent linked by COD_CONSUMIDOR is searched and, if present, replaces the first
' in sCodDependente. When sOnline is "2", the search text is only checked to be numeric, and a
' modal dialog collects the second-level code.
Imports Auxiliares
Imports System.Data.SqlClient
Imports System.Math
Imports Auxiliares.Publicas
Imports TorneRia
Imports Conexao
Imports Conexao.Permissao
Imports Almevik.ProPublicas

Partial Public Class FormCli010
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region

    ''' <summary>
    ''' Returns True only when a dependent with flag A, or with flag B and authorization, was
    ''' loaded, or when the sOnline "2" path got a numeric code. Every other outcome returns False,
    ''' including flags other than A, B and E, and a successful search that leaves no row.
    ''' </summary>
    Private Function pesquisardep(ByVal codClienteString As String, ByVal pesquisaDepString As String, ByVal sTipo As String, ByVal sOnline As String) As Boolean
        Dim bLimiteDep As [Boolean]
        Dim bAltera As [Boolean]
        Dim bRetStatus As [Boolean]
        Dim sUsuario As String = New [String](String.Empty)
        Dim bLimiteDepDep As String = New [String](String.Empty)
        Dim sIdentificaDep As String = New [String](String.Empty)
        Dim pAltLimCredDep As String = New [String](String.Empty)
        Dim sCodDepString As String = New [String](String.Empty)
        Dim bPesquisarDep As Boolean
        Dim dLimiteCodDep As Decimal = 0.0
        Dim oIdentifica As New FormDepDep002

        Try
            ' The later configuration test sees this "N" unless Configuracao writes another value
            ' into the variable.
            sIdentificaDep = "N"
            bRetStatus = False
            ' Cleared first so that a refused or failed identification leaves no code from an
            ' earlier call in the shared state.
            TorneRia.publica.sCodDependente = String.Empty
            If sOnline <> "2" Then
                ' Cleared so that the Nothing test below depends only on what this call's search
                ' or registration produces.
                TorneRia.publica.oDepDataRow = Nothing

                ' Called with no row before the lookup; the same method is called with "I" and a
                ' row once a dependent is accepted.
                oPub.StructureManager("E"c, "D"c, Nothing)

                Try
                    sUsuario = sUser

                    ' Type C checks function 352 and type A checks function 565 for the current
                    ' user and store. A denial for the matching type gives "N". A granted
                    ' permission, or any other sTipo, gives "S" and sets bAltera True. Example:
                    ' sTipo "A" with 565 denied gives "N".
                    If (sTipo.ToUpper = "C" AndAlso Not Autoriza_Modulo_Funcao(352, sUsuario, sCodLoja, Conexao.GenericCommand.GenericConnection, False, "", False)) OrElse (sTipo.ToUpper = "A" AndAlso Not Autoriza_Modulo_Funcao(565, sUsuario, sCodLoja, Conexao.GenericCommand.GenericConnection, False, "", False)) Then
                        bLimiteDepDep = "N"
                    Else
                        bAltera = True
                        bLimiteDepDep = "S"
                    End If

                    ' With "N", bAltera comes from a second permission per type (564 for A, 351
                    ' for C), checked against the store code in drEmpresa. The Select uses sTipo
                    ' without ToUpper, so only upper-case A and C reach these checks.
                    If bLimiteDepDep = "N" Then
                        Select Case sTipo
                            Case "A"
                                bAltera = Autoriza_Modulo_Funcao(564, sUser, drEmpresa("COD_LOJA"), Conexao.GenericCommand.GenericConnection, False, "", False)
                            Case "C"
                                bAltera = Autoriza_Modulo_Funcao(351, sUser, drEmpresa("COD_LOJA"), Conexao.GenericCommand.GenericConnection, False, "", False)
                        End Select
                    End If
                Catch ex As Exception
                    ' Any failure in the permission checks falls back to "N" with no alteration
                    ' rights.
                    bLimiteDepDep = "N"
                    bAltera = False
                End Try
                ' The row tested below comes either from this search or from Cadastrardep. A False
                ' result here is what opens the registration screen.
                bPesquisarDep = TorneRia.Diversos.pesquisadepe(codClienteString, pesquisaDepString, TorneRia.publica.oDepDataRow, Conexao.GenericCommand.GenericConnection, sCodDepString, False)
                If bPesquisarDep = False Then
                    ' Registration receives bLimiteDepDep, so the permission outcome above reaches
                    ' it, and its return replaces the search result.
                    bPesquisarDep = New FormDep001.Cadastro().Cadastrardep(Me, bLimiteDepDep, codClienteString, pesquisaDepString, TorneRia.publica.oDepDataRow, Conexao.GenericCommand.GenericConnection)
                End If

                If bPesquisarDep = True Then 'Verifica se existe o Cod ou se foi cadastrado no método acima(Call Cadastrardep)
                    If Not TorneRia.publica.oDepDataRow Is Nothing Then
                        'Se existir codep roda exista o cod depdep
                        If TorneRia.publica.oDepDataRow("FLAG_BLOQUEIO") = "A" Then

                            ' The active dependent is loaded into oPub and the form under "D"
                            ' before the second-level search.
                            oPub.StructureManager("I"c, "D"c, TorneRia.publica.oDepDataRow)
                            Call PreencheForm(TorneRia.publica.oDepDataRow, "D"c)

                            TorneRia.publica.sCodDependente = TorneRia.publica.oDepDataRow("COD_DEPENDENTE")

                            ' The second-level search uses the dependent's COD_CONSUMIDOR with an
                            ' empty search text and leaves its result in oDepDepDataRow.
                            TorneRia.Diversos.pesquisaDepDep(codClienteString, TorneRia.publica.oDepDataRow("COD_CONSUMIDOR"), String.Empty, TorneRia.publica.oDepDepDataRow, Conexao.GenericCommand.GenericConnection, _oADO, False, "")

                            If Not TorneRia.publica.oDepDepDataRow Is Nothing Then
                                oPub.StructureManager("I"c, "E"c, TorneRia.publica.oDepDepDataRow)
                                ' The warning appears only when VerLim for "E" is negative and
                                ' _bLimite is False. It is informational and does not stop
                                ' identification.
                                If oPub.VerLim("E"c, 0, pAltLimCredDep) < 0 And _bLimite = False Then
                                    MessageBox.Show(Me, "Limite De Credito do Dependente do Dependente Superado." & vbNewLine & "Debito: " & TorneRia.publica.oDadosCli.depDebito & " Limite: " & TorneRia.publica.oDadosCli.depLimite, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                If TorneRia.publica.oDepDepDataRow("observacao").ToString() <> String.Empty Then
                                    MessageBox.Show(Me, "Cartão / Situação do Dependente do Dependente: " & vbNewLine & TorneRia.publica.oDepDepDataRow("observacao").ToString(), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                Call PreencheForm(TorneRia.publica.oDepDepDataRow, "E"c)
                                ' Overwrites the code set above, so readers of sCodDependente get
                                ' the second-level dependent whenever one exists.
                                TorneRia.publica.sCodDependente = TorneRia.publica.oDepDepDataRow("COD_DEPENDENTE")
                            Else

                                ' Without a second-level row, the first dependent is loaded again
                                ' under "D", and its own limit is checked instead.
                                oPub.StructureManager("I"c, "D"c, TorneRia.publica.oDepDataRow)

                                If oPub.VerLim("D"c, 0, pAltLimCredDep) < 0 AndAlso _bLimite = False Then

                                    MessageBox.Show(Me, "Limite De Credito do Dependente Superado." & vbNewLine & "Debito: " & TorneRia.publica.oDadosCli.depDebito & " Limite: " & TorneRia.publica.oDadosCli.depLimite, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                End If
                                If TorneRia.publica.oDepDataRow("observacao").ToString() <> String.Empty Then
                                    MessageBox.Show(Me, "Cartão / Situação do Dependente:" & vbNewLine & TorneRia.publica.oDepDataRow("observacao").ToString(), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                            ' Reads the "Identifica Dependente" system setting for the store; only
                            ' "S", after trimming, opens the editing step below.
                            Configuracao(Me, "Geral", "Identifica Dependente", sIdentificaDep, ConfiguracaoEnum.Configuração_do_Sistema, String.Empty, sCodLoja, _tpConexao, "RW")
                            If sIdentificaDep.Trim = "S" Then

                                If Not TorneRia.publica.oCliDataRow Is Nothing Then
                                    dLimiteCodDep = 0.0
                                    bLimiteDep = False
                                    ' FLAG_MILHAGEM "S" sets bLimiteDep, and a positive
                                    ' VLR_LIMITE_CREDITO becomes dLimiteCodDep. Null, zero or a
                                    ' missing client row keeps False and 0. Example: a limit of
                                    ' 500 with flag "N" gives 500 and False.
                                    If (Not TorneRia.publica.oCliDataRow("FLAG_MILHAGEM") Is DBNull.Value) AndAlso TorneRia.publica.oCliDataRow("FLAG_MILHAGEM") = "S" Then
                                        bLimiteDep = True
                                    End If
                                    If (Not TorneRia.publica.oCliDataRow("VLR_LIMITE_CREDITO") Is DBNull.Value) AndAlso TorneRia.publica.oCliDataRow("VLR_LIMITE_CREDITO") > 0 Then
                                        dLimiteCodDep = TorneRia.publica.oCliDataRow("VLR_LIMITE_CREDITO")
                                    End If
                                End If
                                ' Built in "WRITE" mode for this dependent. The dependent is
                                ' searched again right after, so the form shows the stored data as
                                ' it stands after this step.
                                Dim oFormHandle As New FormDep001.FormHandle(Me, codClienteString, TorneRia.publica.oDepDataRow("COD_DEPENDENTE"), "WRITE", sUsuario, dLimiteCodDep, False, bLimiteDep, "O"c)
                                TorneRia.Diversos.pesquisadepe(codClienteString, TorneRia.publica.oDepDataRow("COD_DEPENDENTE"), TorneRia.publica.oDepDataRow, Conexao.GenericCommand.GenericConnection, sCodDepString, False)
                                Call PreencheForm(TorneRia.publica.oDepDataRow, "D"c)

                                ' After the editing step, DepFimFuncao gets False whatever the
                                ' permissions gave.
                                bAltera = False
                            End If
                            ' Receives the permission result in bAltera unless the editing step
                            ' reset it.
                            DepFimFuncao(bAltera)

                            bRetStatus = True

                        ElseIf TorneRia.publica.oDepDataRow("FLAG_BLOQUEIO") = "B" Then

                            ' A blocked dependent loads nothing and the call returns False unless
                            ' AutorizarClienteBloqueado grants access for the user and store.
                            If TorneRia.Publicas.AutorizarClienteBloqueado(sUser, drEmpresa("COD_LOJA"), True) Then
                                oPub.StructureManager("I"c, "D"c, TorneRia.publica.oDepDataRow)
                                Call PreencheForm(TorneRia.publica.oDepDataRow, "D"c)


                                TorneRia.Diversos.pesquisaDepDep(codClienteString, TorneRia.publica.oDepDataRow("COD_CONSUMIDOR"), String.Empty, TorneRia.publica.oDepDepDataRow, Conexao.GenericCommand.GenericConnection, _oADO, False, "")
                                ' Set after the second-level search and replaced below when a
                                ' second-level row exists.
                                TorneRia.publica.sCodDependente = TorneRia.publica.oDepDataRow("COD_DEPENDENTE")


                                If Not TorneRia.publica.oDepDepDataRow Is Nothing Then
                                    ' In the blocked branch no credit-limit check runs; only
                                    ' observations are shown.
                                    oPub.StructureManager("I"c, "E"c, TorneRia.publica.oDepDepDataRow)
                                    If TorneRia.publica.oDepDepDataRow("observacao").ToString() <> "" AndAlso TorneRia.publica.oDepDepDataRow("observacao").ToString() <> String.Empty Then
                                        MessageBox.Show(Me, "Cartão / Situação do Dependente do Dependente: " & vbNewLine & TorneRia.publica.oDepDepDataRow("observacao").ToString(), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                    End If
                                    Call PreencheForm(TorneRia.publica.oDepDepDataRow, "E"c)
                                    TorneRia.publica.sCodDependente = TorneRia.publica.oDepDepDataRow("COD_DEPENDENTE")
                                Else
                                    If TorneRia.publica.oDepDataRow("observacao").ToString() <> "" AndAlso TorneRia.publica.oDepDataRow("observacao").ToString() <> String.Empty Then
                                        MessageBox.Show(Me, "Cartão / Situação do Dependente:" & vbNewLine & TorneRia.publica.oDepDataRow("observacao").ToString(), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                    End If
                                End If
                                ' Same setting and editing step as for active dependents.
                                Configuracao(Me, "Geral", "Identifica Dependente", sIdentificaDep, ConfiguracaoEnum.Configuração_do_Sistema, String.Empty, sCodLoja, _tpConexao, "RW")
                                If sIdentificaDep.Trim = "S" Then

                                    If Not TorneRia.publica.oCliDataRow Is Nothing Then
                                        dLimiteCodDep = 0.0
                                        bLimiteDep = False
                                        If (Not TorneRia.publica.oCliDataRow("FLAG_MILHAGEM") Is DBNull.Value) AndAlso TorneRia.publica.oCliDataRow("FLAG_MILHAGEM") = "S" Then
                                            bLimiteDep = True
                                        End If
                                        If (Not TorneRia.publica.oCliDataRow("VLR_LIMITE_CREDITO") Is DBNull.Value) AndAlso TorneRia.publica.oCliDataRow("VLR_LIMITE_CREDITO") > 0 Then
                                            dLimiteCodDep = TorneRia.publica.oCliDataRow("VLR_LIMITE_CREDITO")
                                        End If
                                    End If

                                    Dim oFormHandle As New FormDep001.FormHandle(Me, codClienteString, TorneRia.publica.oDepDataRow("COD_DEPENDENTE"), "WRITE", sUsuario, dLimiteCodDep, False, bLimiteDep, "O"c)
                                    TorneRia.Diversos.pesquisadepe(codClienteString, TorneRia.publica.oDepDataRow("COD_DEPENDENTE"), TorneRia.publica.oDepDataRow, Conexao.GenericCommand.GenericConnection, sCodDepString, False)
                                    Call PreencheForm(TorneRia.publica.oDepDataRow, "D"c)

                                    bAltera = False
                                End If

                                DepFimFuncao(bAltera)
                                bRetStatus = True
                            End If

                        ElseIf TorneRia.publica.oDepDataRow("FLAG_BLOQUEIO") = "E" Then
                            ' Excluded dependents are refused with a message, and nothing is
                            ' loaded into the form.
                            MessageBox.Show(Me, "Não é Permitido a Identificação de Dependentes Excluídos", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            bRetStatus = False
                        End If

                    End If

                End If

            Else
                ' In the sOnline "2" path no database search runs here; the text is only checked
                ' to be numeric.
                sCodDepString = pesquisaDepString.Trim()
                If objAUX.TestNumero(pesquisaDepString, "C"c, "S"c) Then
                    sCodDepString = Trim(pesquisaDepString)
                    ' The shared code is set from the typed text before the dialog, and the entry
                    ' box is disabled.
                    TorneRia.publica.sCodDependente = sCodDepString.Trim()
                    dependTextBox.Enabled = False

                    oIdentifica.ShowDialog()
                    ' The trimmed CodDepDepString from the modal dialog becomes the second-level
                    ' code, or an empty string when it is blank.
                    If Trim(oIdentifica.CodDepDepString) <> String.Empty Then
                        sCodDepString = Trim(oIdentifica.CodDepDepString)
                    Else
                        sCodDepString = String.Empty
                    End If
                    oIdentifica.Dispose()
                    TorneRia.publica.sCodDepDep = sCodDepString

                    ' True even when the dialog returned no code; focus then moves to f12Button.
                    bRetStatus = True
                    f12Button.Enabled = True
                    f12Button.Focus()
                Else
                    ' Non-numeric text leaves bRetStatus False and sCodDependente empty.
                    MessageBox.Show(Me, "Necessário que Seja um Código Numérico Válido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            ' Any failure, including those from the nested calls and dialogs, is rethrown with a
            ' "PesquisaDep" prefix. Only the original message is carried over.
            Throw New Exception("PesquisaDep" & vbNewLine & ex.Message)
        End Try
        Return bRetStatus
    End Function

End Class
