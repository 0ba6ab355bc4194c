' Looks up a customer's dependent, registers one when none is found, and loads the result into the
' form and the shared publica fields. Unless sOnline is "2", permission checks chosen by sTipo
' decide sPermite and bAtivo, then the search and registration run and FLAG_BLOQUEIO picks a path:
' "A" loads directly, "B" needs authorization first, "E" is rejected. The "A" and "B" paths fill
' the "D" part of the form, look up a second-level dependent keyed by COD_CONSUMIDOR to fill the
' "E" part, show observation messages, and may build a FormDep001.FormHandle when the "Identifica
' Dependente" setting is "S". Both paths end with DepFimFuncao. When sOnline is "2", the typed
' code must be numeric and the code picked in the FormDepDep002 dialog goes to publica.sCodDepDep.
Imports Conexao.ADOSeven
Imports TorneRia
Imports Almevik
Imports Conexao
Imports Auxiliares.Auxiliar

Partial Public Class FormCli005
    Inherits System.Windows.Forms.Form

    ' *************************************************************************************************************************
    ' ******************************************************Declaracoes********************************************************
    ' *************************************************************************************************************************

    ' *************************************************************************************************************************
    ' *********************************************************Outros**********************************************************
    ' *************************************************************************************************************************

    Private Function pesquisardep(ByVal codClienteString As String, ByVal pesquisaDepString As String, ByVal sTipo As String, ByVal sOnline As String) As Boolean
        Dim BlAchouDep As Boolean
        Dim sSenhaLiberar, sPermite, sFlagCli As String
        Dim bAtivo As Boolean
        Dim CodDep As String
        Dim vlrLimite2 As Decimal
        Dim mens2 As String
        sSenhaLiberar = New String(String.Empty)
        sPermite = New String(String.Empty)
        sFlagCli = New String(String.Empty)
        mens2 = New String(String.Empty)
        CodDep = New String(String.Empty)
        Dim BlLimite As Boolean

        vlrLimite2 = 0


        ' The dialog is shown and disposed only in the sOnline = "2" branch.
        Dim Frm_Dep001 As New FormDepDep002

        Try
            ' Only "S" after trimming, as returned by Configuracao, triggers the FormHandle step,
            ' so "N" is the default.
            sFlagCli = "N"
            ' The result stays False unless the "A" path, an authorized "B" path or the numeric
            ' sOnline = "2" path sets it to True.
            pesquisardep = False
            ' Cleared first so a failed lookup cannot leave the previous dependent's code in
            ' shared state.
            publica.sCodDependente = String.Empty
            If sOnline <> "2" Then
                publica.oDepDataRow = Nothing


                oPub.StructureManager("E"c, "D"c, Nothing)

                Try
                    ' The current user is kept here because it is also passed to FormHandle later.
                    sSenhaLiberar = ProPublicas.sUser
                    ' For "C" the first check is function 352 and for "A" it is 565. A failure
                    ' jumps to Proximo and sets sPermite to "N". Any other sTipo skips both checks
                    ' and ends with sPermite "S" and bAtivo True.
                    If sTipo.ToUpper = "C" Then
                        If Permissao.Autoriza_Modulo_Funcao(352, sSenhaLiberar, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) = False Then
                            GoTo Proximo
                        End If
                    End If
                    If sTipo.ToUpper = "A" Then
                        If Permissao.Autoriza_Modulo_Funcao(565, sSenhaLiberar, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) = False Then
                            GoTo Proximo
                        End If
                    End If
                    ' Reached only when no first-level check failed, and the jump to Proximo2
                    ' skips the "N" assignment.
                    bAtivo = True
                    sPermite = "S"
                    GoTo Proximo2
Proximo:
                    sPermite = "N"
Proximo2:
                    ' After a failed first check, a second function (564 for "A", 351 for "C")
                    ' sets bAtivo, using the company row's COD_LOJA instead of
                    ' ProPublicas.sCodLoja.
                    If sPermite = "N" Then

                        ' Select Case compares the uppercase sTipo with "A" and "C". For any other sTipo,
                        ' bAtivo keeps its default False.
                        Select Case sTipo.ToUpper
                            Case "A"
                                bAtivo = Permissao.Autoriza_Modulo_Funcao(564, ProPublicas.sUser, Auxiliares.Publicas.drEmpresa.Item("COD_LOJA"), GenericCommand.GenericConnection, False, "", False)
                            Case "C"
                                bAtivo = Permissao.Autoriza_Modulo_Funcao(351, ProPublicas.sUser, Auxiliares.Publicas.drEmpresa.Item("COD_LOJA"), GenericCommand.GenericConnection, False, "", False)
                        End Select
                    End If
                Catch ex As Exception
                    ' Any exception in the permission checks counts as a denial.
                    sPermite = "N"
                    bAtivo = False
                End Try

                ' When no match is found, Cadastrardep is tried with sPermite, so the permission
                ' outcome above is passed into the registration call.
                BlAchouDep = Diversos.pesquisadepe(codClienteString, pesquisaDepString, publica.oDepDataRow, GenericCommand.GenericConnection, CodDep, False)
                If BlAchouDep = False Then
                    BlAchouDep = New FormDep001.Cadastro().Cadastrardep(Me, sPermite, codClienteString, pesquisaDepString, publica.oDepDataRow, GenericCommand.GenericConnection)
                End If

                If BlAchouDep = True Then
                    ' A True result alone is not enough; the row itself must also be present.
                    If publica.oDepDataRow IsNot Nothing Then

                        ' Any FLAG_BLOQUEIO value other than "A", "B" or "E" ends without a
                        ' message and returns False.
                        If publica.oDepDataRow.Item("FLAG_BLOQUEIO") = "A" Then

                            oPub.StructureManager("I"c, "D"c, publica.oDepDataRow)

                            PreencheForm(publica.oDepDataRow, "D"c)

                            publica.sCodDependente = publica.oDepDataRow.Item("COD_DEPENDENTE")

                            ' The second-level lookup uses this dependent's COD_CONSUMIDOR rather
                            ' than its COD_DEPENDENTE.
                            Diversos.pesquisaDepDep(codClienteString, publica.oDepDataRow.Item("COD_CONSUMIDOR"), String.Empty, publica.oDepDepDataRow, GenericCommand.GenericConnection, _oADO, False, "")

                            If publica.oDepDepDataRow IsNot Nothing Then
                                oPub.StructureManager("I"c, "E"c, publica.oDepDepDataRow)
                                ' A negative VerLim result means the limit is exceeded. Because
                                ' "And" does not short-circuit, VerLim runs even when _bLimite is
                                ' True, and only the message is suppressed.
                                If CDec(oPub.VerLim("E"c, 0, mens2)) < 0 And _bLimite = False Then
                                    MessageBox.Show(Me, "Limite De Credito do Dependente do Dependente Superado." & Chr(13) & Chr(10) &
                                    "Debito: " & publica.oDadosCli.depDebito &
                                    " Limite: " & publica.oDadosCli.depLimite, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                If publica.oDepDepDataRow("observacao").ToString <> String.Empty Then
                                    MessageBox.Show(Me, "Cartão / Situação do Dependente do Dependente: " & Chr(13) & Chr(10) & publica.oDepDepDataRow("observacao").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                                ' The "E" part is filled only after the messages have been
                                ' dismissed.
                                PreencheForm(publica.oDepDepDataRow, "E"c)

                                publica.sCodDependente = publica.oDepDepDataRow.Item("COD_DEPENDENTE")
                            Else

                                oPub.StructureManager("I"c, "D"c, publica.oDepDataRow)

                                ' The limit check here uses the "D" structure because no
                                ' second-level dependent exists. The nested If again calls VerLim
                                ' whatever _bLimite holds.
                                If CDec(oPub.VerLim("D"c, 0, mens2)) < 0 Then
                                    If _bLimite = False Then
                                        MessageBox.Show(Me, "Limite De Credito do Dependente Superado." & Chr(13) & Chr(10) &
                                                    "Debito: " & publica.oDadosCli.depDebito &
                                                    " Limite: " & publica.oDadosCli.depLimite, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If


                                If publica.oDepDataRow("observacao").ToString <> String.Empty Then
                                    MessageBox.Show(Me, "Cartão / Situação do Dependente:" & Chr(13) & Chr(10) & publica.oDepDataRow("observacao").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                            End If

                            ' Reads the "Identifica Dependente" flag for the store into sFlagCli.
                            ProPublicas.Configuracao(Me, "Geral", "Identifica Dependente", sFlagCli, ProPublicas.ConfiguracaoEnum.FlagOnOff, String.Empty, ProPublicas.sCodLoja, _tpConexao, "RW")

                            If sFlagCli.Trim = "S" Then
                                If Not publica.oCliDataRow Is Nothing Then
                                    vlrLimite2 = 0
                                    BlLimite = False
                                    ' BlLimite becomes True only when FLAG_MILHAGEM is "S".
                                    ' vlrLimite2 takes only a positive limit, so a
                                    ' VLR_LIMITE_CREDITO of 0 or -50 leaves it at 0. Without a
                                    ' customer row, both keep their defaults of 0 and False.
                                    If publica.oCliDataRow.Item("FLAG_MILHAGEM") IsNot DBNull.Value Then
                                        If publica.oCliDataRow.Item("FLAG_MILHAGEM") = "S" Then BlLimite = True
                                    End If

                                    If publica.oCliDataRow.Item("VLR_LIMITE_CREDITO") IsNot DBNull.Value Then
                                        If publica.oCliDataRow.Item("VLR_LIMITE_CREDITO") > 0 Then
                                            vlrLimite2 = publica.oCliDataRow.Item("VLR_LIMITE_CREDITO")
                                        End If
                                    End If
                                End If

                                ' When there is no customer row, the typed codClienteString is
                                ' used as the customer code.
                                Dim frmHandleDep As New FormDep001.FormHandle(Me, If(publica.oCliDataRow Is Nothing, codClienteString, publica.oCliDataRow.Item("COD_CLIENTE")), publica.oDepDataRow.Item("COD_DEPENDENTE"), "WRITE", sSenhaLiberar, vlrLimite2, False, BlLimite, "O"c)

                                ' The dependent is read again by its own code and the form
                                ' refilled, so the "D" part shows the row as it is after
                                ' FormHandle. bAtivo is then forced to False.
                                Diversos.pesquisadepe(codClienteString, publica.oDepDataRow.Item("COD_DEPENDENTE"), publica.oDepDataRow, GenericCommand.GenericConnection, CodDep, False)
                                PreencheForm(publica.oDepDataRow, "D"c)
                                bAtivo = False
                            End If

                            ' DepFimFuncao receives the permission outcome, or False when the
                            ' identification step above ran.
                            DepFimFuncao(bAtivo)
                            pesquisardep = True
                        ElseIf publica.oDepDataRow.Item("FLAG_BLOQUEIO") = "B" Then
                            ' A blocked dependent proceeds only if AutorizarClienteBloqueado
                            ' returns True. Otherwise the function returns False with no further
                            ' message here.
                            If TorneRia.Publicas.AutorizarClienteBloqueado(ProPublicas.sUser, Auxiliares.Publicas.drEmpresa.Item("COD_LOJA"), True) = True Then

                                oPub.StructureManager("I"c, "D"c, publica.oDepDataRow)

                                PreencheForm(publica.oDepDataRow, "D"c)

                                ' Unlike the "A" path, this path runs no VerLim limit check for
                                ' either level.
                                Diversos.pesquisaDepDep(codClienteString, publica.oDepDataRow.Item("COD_CONSUMIDOR"), String.Empty, publica.oDepDepDataRow, GenericCommand.GenericConnection, _oADO, False, "")

                                publica.sCodDependente = publica.oDepDataRow.Item("COD_DEPENDENTE")

                                If publica.oDepDepDataRow IsNot Nothing Then
                                    oPub.StructureManager("I"c, "E"c, publica.oDepDepDataRow)
                                    If publica.oDepDepDataRow("observacao").ToString <> "" AndAlso publica.oDepDepDataRow("observacao").ToString <> String.Empty Then
                                        MessageBox.Show(Me, "Cartão / Situação do Dependente do Dependente: " & Chr(13) & Chr(10) & publica.oDepDepDataRow("observacao").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                    End If

                                    PreencheForm(publica.oDepDepDataRow, "E"c)

                                    publica.sCodDependente = publica.oDepDepDataRow.Item("COD_DEPENDENTE")
                                ElseIf publica.oDepDataRow("observacao").ToString <> "" AndAlso publica.oDepDataRow("observacao").ToString <> String.Empty Then
                                    MessageBox.Show(Me, "Cartão / Situação do Dependente:" & Chr(13) & Chr(10) & publica.oDepDataRow("observacao").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                End If

                                ProPublicas.Configuracao(Me, "Geral", "Identifica Dependente", sFlagCli, ProPublicas.ConfiguracaoEnum.FlagOnOff, String.Empty, ProPublicas.sCodLoja, _tpConexao, "RW")
                                If sFlagCli.Trim = "S" Then
                                    If Not publica.oCliDataRow Is Nothing Then
                                        vlrLimite2 = 0
                                        BlLimite = False
                                        If publica.oCliDataRow.Item("FLAG_MILHAGEM") IsNot DBNull.Value Then
                                            If publica.oCliDataRow.Item("FLAG_MILHAGEM") = "S" Then BlLimite = True
                                        End If

                                        If publica.oCliDataRow.Item("VLR_LIMITE_CREDITO") IsNot DBNull.Value Then
                                            If publica.oCliDataRow.Item("VLR_LIMITE_CREDITO") > 0 Then
                                                vlrLimite2 = publica.oCliDataRow.Item("VLR_LIMITE_CREDITO")
                                            End If
                                        End If
                                    End If

                                    Dim frmHandleDep As New FormDep001.FormHandle(Me, If(publica.oCliDataRow Is Nothing, codClienteString, publica.oCliDataRow.Item("COD_CLIENTE")), publica.oDepDataRow.Item("COD_DEPENDENTE"), "WRITE", sSenhaLiberar, vlrLimite2, False, BlLimite, "O"c)

                                    Diversos.pesquisadepe(codClienteString, publica.oDepDataRow.Item("COD_DEPENDENTE"), publica.oDepDataRow, GenericCommand.GenericConnection, CodDep, False)
                                    PreencheForm(publica.oDepDataRow, "D"c)
                                    bAtivo = False
                                End If

                                DepFimFuncao(bAtivo)
                                pesquisardep = True
                            End If
                        ElseIf publica.oDepDataRow.Item("FLAG_BLOQUEIO") = "E" Then


                            ' An excluded dependent shows this message and leaves the form and
                            ' shared rows as they were after the search.
                            MessageBox.Show(Me, "Não é Permitido a Identificação de Dependentes Excluídos", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            pesquisardep = False

                        End If
                    End If
                End If
            Else
                ' In this mode the typed code is used directly, with no permission check or
                ' database search. sCodDependente is set even if the numeric test below fails.
                CodDep = pesquisaDepString.Trim
                publica.sCodDependente = CodDep.Trim

                If Auxiliares.Publicas.objAUX.TestNumero(pesquisaDepString, "C"c, "S"c) Then
                    CodDep = Trim(pesquisaDepString)

                    ' The dependent text box stays disabled after the dialog, and focus moves to
                    ' f12Button.
                    dependTextBox.Enabled = False

                    Frm_Dep001.ShowDialog()

                    ' A blank selection stores an empty sCodDepDep, yet the function still returns
                    ' True.
                    If Trim(Frm_Dep001.CodDepDepString) <> String.Empty Then
                        CodDep = Trim(Frm_Dep001.CodDepDepString)
                    Else
                        CodDep = String.Empty
                    End If

                    publica.sCodDepDep = CodDep
                    Frm_Dep001.Dispose()
                    pesquisardep = True
                    f12Button.Enabled = True
                    f12Button.Focus()
                Else
                    MessageBox.Show(Me, "Necessário que Seja um Código Numérico Válido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' The message is prefixed with "PesquisaDep" and a line break, and only the message
            ' text of the caught exception is carried into the new one.
            Throw New Exception("PesquisaDep" & Chr(13) & Chr(10) & ex.Message)
        End Try
    End Function

End Class
