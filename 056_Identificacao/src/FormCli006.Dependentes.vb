' Identifies a dependent of the current client on the client form and prepares the form for the
' next step. In normal mode, pesquisardep looks the dependent up with pesquisadepe and opens
' registration through Cadastrardep when the search fails. In mode "2" it accepts a numeric code
' and lets the user pick a dependent of that dependent in a FormDepDep002 dialog. Results are
' passed on through shared state on publica (oDepDataRow, oDepDepDataRow, sCodDependente,
' sCodDepDep) and loaded into oPub's structures before PreencheForm fills the screen. The row's
' FLAG_BLOQUEIO decides the path, and success enables the function buttons and moves focus to
' f12Button.
Imports Conexao.ADOSeven
Imports System.Data
Imports System.Data.SqlClient
Imports TorneRia.Diversos
Imports TorneRia.Publicas
Imports Conexao
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports FormCli001
Imports FormDep001
Imports TorneRia
Imports Almevik

Partial Public Class FormCli006
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when a dependent was identified and the screen was set up. It returns
    ''' False when the row is excluded, has an unhandled flag, is blocked without authorization, or
    ''' the code is not numeric in mode "2". Any exception is rethrown with a "PesquisaDep" prefix.
    ''' sTipo selects the permission pair: "C" checks 352 then 351, "A" checks 565 then 564.
    ''' </summary>
    Private Function pesquisardep(ByVal codClienteString As String, ByVal pesquisaDepString As String, ByVal sTipo As String, ByVal sOnline As String) As Boolean

        Dim lLimiteDoCliente As Decimal
        Dim bMilhagem As Boolean
        Dim NovoLimiteDisponivel As New String(String.Empty)
        Dim sTmpAutorizar As New String(String.Empty)
        Dim bFaturar As Boolean
        Dim sLibera As New String(String.Empty)
        Dim sCodDep As New String(String.Empty)
        Dim sPermite As New String(String.Empty)
        Dim bRetorno As Boolean
        ' The dialog is created on every call, even though only the mode "2" path shows it,
        ' because the Finally block disposes it unconditionally.
        Dim objDepDep As New FormDepDep002
        ' Receives a handle that is built when the "Identifica Dependente" setting is "S"; nothing
        ' later in this method reads it.
        Dim fHandle As FormDep001.FormHandle
        Dim bResposta As Boolean


        Try
            sTmpAutorizar = "N"
            bRetorno = False
            ' Clearing the shared code first means a failed or refused lookup leaves no dependent
            ' from an earlier call selected.
            publica.sCodDependente = String.Empty

            If sOnline <> "2" Then

                ' The shared row is reset so pesquisadepe or Cadastrardep can fill it by
                ' reference; the check after the lookup relies on it being Nothing when nothing
                ' was found.
                publica.oDepDataRow = Nothing
                oPub.StructureManager("E"c, "D"c, Nothing)

                'verificar se pode
                Try
                    sPermite = ProPublicas.sUser

                    ' The permission is checked against sTipo in upper case. Any sTipo other than
                    ' "C" or "A" skips both checks and counts as released, so sLibera becomes "S"
                    ' and bFaturar becomes True.
                    If (sTipo.ToUpper = "C" AndAlso Not Permissao.Autoriza_Modulo_Funcao(352, sPermite, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False)) OrElse _
                       (sTipo.ToUpper = "A" AndAlso Not Permissao.Autoriza_Modulo_Funcao(565, sPermite, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False)) Then
                        sLibera = "N"
                    Else
                        bFaturar = True
                        sLibera = "S"
                    End If

                    ' Without the full permission, billing can still be allowed through the
                    ' secondary function. That Select Case compares sTipo case-sensitively, so a
                    ' lower-case "c" or "a" that failed the first check leaves bFaturar False.
                    If sLibera = "N" Then

                        Select Case sTipo
                            Case "A"
                                bFaturar = Permissao.Autoriza_Modulo_Funcao(564, ProPublicas.sUser, drEmpresa.Item("COD_LOJA"), GenericCommand.GenericConnection, False, "", False)
                            Case "C"
                                bFaturar = Permissao.Autoriza_Modulo_Funcao(351, ProPublicas.sUser, drEmpresa.Item("COD_LOJA"), GenericCommand.GenericConnection, False, "", False)
                        End Select

                    End If
                Catch ex As Exception
                    ' A failure while checking permissions is treated as a denial, not as an
                    ' error, so the search still runs with registration not released.
                    sLibera = "N"
                    bFaturar = False
                End Try

                ' pesquisadepe fills publica.oDepDataRow and sCodDep by reference. When it returns
                ' False, the registration form gets the same row and the sLibera flag, so a
                ' dependent registered there continues through the same path below.
                bResposta = pesquisadepe(codClienteString, pesquisaDepString, publica.oDepDataRow, GenericCommand.GenericConnection, sCodDep, False)
                If bResposta = False Then
                    'c certeza que não existe cadastro

                    bResposta = New FormDep001.Cadastro().Cadastrardep(Me, sLibera, codClienteString, pesquisaDepString, publica.oDepDataRow, GenericCommand.GenericConnection)
                End If

                ' Both the result and the row are required, because a lookup or registration can
                ' report True without leaving a row behind.
                If bResposta = True AndAlso Not publica.oDepDataRow Is Nothing Then
                    'dependente encontrado
                    'verifica se esta bloqueado ou nao
                    If publica.oDepDataRow.Item("FLAG_BLOQUEIO") = "A" Then
                        'preenche estrutura do dependente
                        oPub.StructureManager("I"c, "D"c, publica.oDepDataRow)
                        'carrega o tela
                        PreencheForm(publica.oDepDataRow, "D"c)
                        ' This code can be replaced a few lines later by the sub-dependent's code,
                        ' so the last identified level is the one kept.
                        publica.sCodDependente = publica.oDepDataRow("COD_DEPENDENTE")
                        'busca se existe dependente do dependente
                        pesquisaDepDep(codClienteString, publica.oDepDataRow.Item("COD_CONSUMIDOR"), String.Empty, publica.oDepDepDataRow, GenericCommand.GenericConnection, _oADO, False, "")

                        ' Sub-dependents are searched by the dependent's COD_CONSUMIDOR. When one
                        ' exists, its "E" structure takes over the credit check, the notes and the
                        ' screen, instead of the dependent's "D" structure.
                        If Not publica.oDepDepDataRow Is Nothing Then
                            'preenche estrutura idenpedete
                            oPub.StructureManager("I"c, "E"c, publica.oDepDepDataRow)

                            ' VerLim is given an extra amount of 0, so a negative result means the
                            ' current debit already exceeds the limit. The warning is suppressed
                            ' when _bLimite is set, and it only informs without stopping
                            ' identification.
                            If (oPub.VerLim("E"c, 0D, NovoLimiteDisponivel) < 0 And Not _bLimite) Then
                                MessageBox.Show(Me, "Limite De Credito do Dependente do Dependente Superado." & vbCrLf & "Debito: " & publica.oDadosCli.depDebito & " Limite: " & publica.oDadosCli.depLimite, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                            If publica.oDepDepDataRow("observacao").ToString <> String.Empty Then
                                MessageBox.Show(Me, "Situação do Dependente do Dependente: " & vbCrLf & publica.oDepDepDataRow("observacao").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If


                            'carregar form
                            PreencheForm(publica.oDepDepDataRow, "E")
                            publica.sCodDependente = publica.oDepDepDataRow("COD_DEPENDENTE")

                        Else
                            'carregar form para o cliente
                            'preenche estrutura dependente

                            oPub.StructureManager("I"c, "D"c, publica.oDepDataRow)
                            ' With no sub-dependent, the "D" structure is loaded again and checked
                            ' the same way as the "E" case above.
                            If (oPub.VerLim("D"c, 0D, NovoLimiteDisponivel) < 0 AndAlso Not _bLimite) Then
                                MessageBox.Show(Me, "Limite De Credito do Dependente Superado." & vbCrLf & "Debito: " & publica.oDadosCli.depDebito & " Limite: " & publica.oDadosCli.depLimite, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                            If publica.oDepDataRow("observacao").ToString <> String.Empty Then
                                MessageBox.Show(Me, "Situação do Dependente:" & vbCrLf & publica.oDepDataRow("observacao").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If

                        ' The store setting is read into sTmpAutorizar. Only a trimmed "S"
                        ' triggers building the handle and re-reading the dependent.
                        ProPublicas.Configuracao(Me, "Geral", "Identifica Dependente", sTmpAutorizar, ProPublicas.ConfiguracaoEnum.txt, String.Empty, ProPublicas.sCodLoja, _tpConexao, "RW")

                        If sTmpAutorizar.Trim = "S" Then
                            If Not publica.oCliDataRow Is Nothing Then
                                lLimiteDoCliente = 0
                                bMilhagem = False
                                ' DBNull is tested first because comparing a DBNull item with "S"
                                ' or with 0 would fail. The AndAlso keeps the second comparison
                                ' from running on null.
                                If publica.oCliDataRow.Item("FLAG_MILHAGEM") IsNot System.DBNull.Value AndAlso publica.oCliDataRow.Item("FLAG_MILHAGEM") = "S" Then
                                    bMilhagem = True
                                End If
                                ' Only a positive credit limit is passed on. Zero, negative or
                                ' null limits leave lLimiteDoCliente at 0.
                                If publica.oCliDataRow.Item("VLR_LIMITE_CREDITO") IsNot System.DBNull.Value AndAlso publica.oCliDataRow.Item("VLR_LIMITE_CREDITO") > 0 Then
                                    lLimiteDoCliente = publica.oCliDataRow.Item("VLR_LIMITE_CREDITO")
                                End If

                            End If

                            fHandle = New FormDep001.FormHandle(codClienteString, _
                                                                publica.oDepDataRow.Item("COD_DEPENDENTE"), _
                                                                "WRITE", _
                                                                sPermite, _
                                                                lLimiteDoCliente, _
                                                                0D, _
                                                                bMilhagem, _
                                                                False, _
                                                              "O"c)

                            ' The dependent is searched again by its exact code, so
                            ' publica.oDepDataRow is refreshed from the database before the form
                            ' continues.
                            pesquisadepe(codClienteString, publica.oDepDataRow.Item("COD_DEPENDENTE"), publica.oDepDataRow, GenericCommand.GenericConnection, sCodDep, False)
                        End If

                        dependTextBox.Enabled = False
                        ' F3 stays disabled for clients of type cliComCredRot.
                        If oPub.oCliDataRow.Item("cod_tipo_cliente") <> Auxiliar.tipoClienteEnum.cliComCredRot Then
                            f3Button.Enabled = True
                        End If
                        If Not drEmpresa Is Nothing Then
                            ' F5 is offered only when the company branch is "M" and the client is
                            ' not eventual, wholesale-price or agreement.
                            If drEmpresa.Item("COD_RAMO").ToString.ToUpper = "M" AndAlso oPub.oCliDataRow.Item("cod_tipo_cliente") <> Auxiliar.tipoClienteEnum.cliEventual AndAlso publica.oCliDataRow.Item("cod_tipo_cliente") <> Auxiliar.tipoClienteEnum.cliAtacPreco AndAlso publica.oCliDataRow.Item("cod_tipo_cliente") <> Auxiliar.tipoClienteEnum.cliConvenio Then
                                f5Button.Enabled = True
                            End If
                        End If
                        f7Button.Enabled = True
                        f8Button.Enabled = True
                        f12Button.Enabled = True

                        f12Button.Focus()
                        ' With billing permission the data fields are opened for editing.
                        ' Otherwise focus stays on F12 so the operator can only proceed.
                        If bFaturar Then
                            HabilitaDesabilitaCampo(True)
                        Else
                            f12Button.Select()
                        End If
                        Return True

                    ElseIf publica.oDepDataRow.Item("FLAG_BLOQUEIO") = "B" Then
                        ' Blocked dependents need authorization. If it is refused, no branch
                        ' returns, and the function ends with bRetorno still False.
                        If AutorizarClienteBloqueado(ProPublicas.sUser, drEmpresa.Item("COD_LOJA"), True) Then
                            'preenche estrutura do dependente
                            oPub.StructureManager("I"c, "D"c, publica.oDepDataRow)
                            'carrega o tela
                            PreencheForm(publica.oDepDataRow, "D"c)

                            'busca se existe dependente do dependente
                            pesquisaDepDep(codClienteString, publica.oDepDataRow.Item("COD_CONSUMIDOR"), String.Empty, publica.oDepDepDataRow, GenericCommand.GenericConnection, _oADO, False, "")
                            ' In this branch no credit-limit check is made, unlike the active
                            ' case; only the notes are shown before the form is filled.
                            publica.sCodDependente = publica.oDepDataRow("COD_DEPENDENTE")
                            If Not publica.oDepDepDataRow Is Nothing Then
                                'preenche estrutura idenpedete
                                oPub.StructureManager("I"c, "E"c, publica.oDepDepDataRow)
                                If publica.oDepDepDataRow.Item("observacao").ToString <> "" AndAlso publica.oDepDepDataRow.Item("observacao").ToString <> String.Empty Then
                                    MessageBox.Show(Me, "Situação do Dependente do Dependente: " & vbCrLf & publica.oDepDepDataRow.Item("observacao").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                End If


                                'carregar form
                                PreencheForm(publica.oDepDepDataRow, "E")
                                publica.sCodDependente = publica.oDepDepDataRow("COD_DEPENDENTE")

                            Else
                                'carregar form para o cliente
                                If publica.oDepDataRow.Item("observacao").ToString <> "" AndAlso publica.oDepDataRow.Item("observacao").ToString <> String.Empty Then
                                    MessageBox.Show(Me, "Situação do Dependente:" & vbCrLf & publica.oDepDataRow.Item("observacao").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                End If
                            End If

                            ' From here the blocked path repeats the active path's setting check,
                            ' dependent refresh and button enabling.
                            ProPublicas.Configuracao(Me, "Geral", "Identifica Dependente", sTmpAutorizar, ProPublicas.ConfiguracaoEnum.txt, String.Empty, ProPublicas.sCodLoja, _tpConexao, "RW")

                            If sTmpAutorizar.Trim = "S" Then
                                If Not publica.oCliDataRow Is Nothing Then
                                    lLimiteDoCliente = 0
                                    bMilhagem = False
                                    If publica.oCliDataRow.Item("FLAG_MILHAGEM") IsNot System.DBNull.Value AndAlso publica.oCliDataRow.Item("FLAG_MILHAGEM") = "S" Then
                                        bMilhagem = True
                                    End If
                                    If publica.oCliDataRow.Item("VLR_LIMITE_CREDITO") IsNot System.DBNull.Value AndAlso publica.oCliDataRow.Item("VLR_LIMITE_CREDITO") > 0 Then
                                        lLimiteDoCliente = publica.oCliDataRow.Item("VLR_LIMITE_CREDITO")
                                    End If

                                End If

                                fHandle = New FormDep001.FormHandle(codClienteString, publica.oDepDataRow.Item("COD_DEPENDENTE"), "WRITE", sPermite, lLimiteDoCliente, 0D, bMilhagem, False, "O"c)

                                pesquisadepe(codClienteString, publica.oDepDataRow.Item("COD_DEPENDENTE"), publica.oDepDataRow, GenericCommand.GenericConnection, sCodDep, False)
                            End If

                            dependTextBox.Enabled = False

                            If oPub.oCliDataRow.Item("cod_tipo_cliente") <> Auxiliar.tipoClienteEnum.cliComCredRot Then
                                f3Button.Enabled = True
                            End If
                            If Not drEmpresa Is Nothing Then
                                If drEmpresa.Item("COD_RAMO").ToString.ToUpper = "M" AndAlso oPub.oCliDataRow.Item("cod_tipo_cliente") <> Auxiliar.tipoClienteEnum.cliEventual AndAlso publica.oCliDataRow.Item("cod_tipo_cliente") <> Auxiliar.tipoClienteEnum.cliAtacPreco AndAlso publica.oCliDataRow.Item("cod_tipo_cliente") <> Auxiliar.tipoClienteEnum.cliConvenio Then
                                    f5Button.Enabled = True
                                End If
                            End If
                            f7Button.Enabled = True
                            f8Button.Enabled = True
                            f12Button.Enabled = True

                            f12Button.Focus()
                            If bFaturar Then
                                HabilitaDesabilitaCampo(True)
                            Else
                                f12Button.Select()
                            End If
                            Return True
                        End If

                    ElseIf publica.oDepDataRow.Item("FLAG_BLOQUEIO") = "E" Then
                        ' Excluded dependents are refused outright. Any FLAG_BLOQUEIO value other
                        ' than "A", "B" or "E" shows nothing and returns False.
                        MessageBox.Show(Me, "Não é Permitido a Identificação de Dependentes Excluídos", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False

                    End If

                End If
            Else

                ' Mode "2" skips the database lookup and permission checks. It works only with the
                ' typed code and the selection dialog.
                sCodDep = pesquisaDepString.Trim

                ' Only a code accepted by TestNumero continues. A typed value such as " 12 " is
                ' trimmed to "12" and stored as the dependent code.
                If objAUX.TestNumero(pesquisaDepString, "C"c, "S"c) = True Then

                    sCodDep = Trim(pesquisaDepString)
                    publica.sCodDependente = sCodDep.Trim
                    dependTextBox.Enabled = False

                    'abre a seleçao para selecionar o dependenet do dependete

                    objDepDep.ShowDialog()
                    ' Closing the dialog without a choice leaves sCodDepDep empty, yet the call
                    ' still returns True with only the dependent code set.
                    If Trim(objDepDep.CodDepDepString) <> String.Empty Then
                        sCodDep = Trim(objDepDep.CodDepDepString)
                    Else
                        sCodDep = String.Empty
                    End If
                    publica.sCodDepDep = sCodDep

                    bRetorno = True
                    f12Button.Enabled = True
                    f12Button.Focus()
                Else
                    MessageBox.Show(Me, "Necessário que Seja um Código Numérico Válido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            ' The original message is kept after the prefix, but the exception type and stack
            ' trace are not carried into the new exception.
            Throw New Exception("PesquisaDep" & vbCrLf & ex.Message)
        Finally
            objDepDep.Dispose()
        End Try

        ' Only the mode "2" success path sets bRetorno. The normal-mode successes return True
        ' directly, so reaching this line from those branches means failure.
        Return bRetorno
    End Function

End Class
