' Decides whether a requested discount percentage may be applied to a sale item, and writes back
' through the ByRef dPerDesc the percentage actually to be used, which may be capped or zeroed.
' The checks run as a chain of stages that share the flag PermSupervis: a sanity check on the
' value, the client's discount rules, the product and product-line rules, and finally the seller's
' typed-discount limit. Each stage runs only while no earlier stage has set that flag. Where a
' limit is exceeded the user may be prompted, and the decision is handed to AutorizaDesconto,
' PermiteCliente or PermiteLinha, whose outcome flags steer the capping that follows. Any
' exception is rethrown with a short trace of which rows were missing and how far the checks got.
Imports System.Drawing.Printing


Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports Conexao.ConexaoClass

Partial Public Class FuncoesClass

#Region "Desconto"
    ''' <summary>
    ''' Returns True when the discount stands as requested or within the rules, and False when a
    ''' stage rejects it or caps it after a denial. Callers must read dPerDesc afterwards, because
    ''' many paths rewrite it even when True is returned. bPedeAutorizacao False suppresses every
    ''' authorization prompt and turns those paths into plain denials or silent caps. dDesclVen is a
    ''' second seller threshold that only the last stage uses.
    ''' </summary>
    Public Shared Function PermiteDesconto(wTela As IWin32Window, _
                                            drProd As DataRow, _
                                            drVendedor As DataRow, _
                                            drCliente As DataRow, _
                                            oComando As Conexao.GenericCommand, _
                                            sNroVenda As String, bCheck As Boolean, sCaixa As String, _
                                            ByRef dPerDesc As Decimal, _
                                            dDesclVen As Decimal, _
                                            bPedeAutorizacao As Boolean) As Boolean
        ' AutorizaDesconto fills pAutorizou and pPermiteVendedor. When an authorization succeeds
        ' with both still False, the code still caps the discount at the product limits instead of
        ' keeping the typed value.
        Dim pAutorizou, pPermiteVendedor As Boolean
        ' Holds the authorizing user's row when AutorizaDesconto hands one back. When present, its
        ' LIM_DESC_DIGITADO replaces the seller's limit as the cap.
        Dim drUsuarioAut As DataRow = Nothing
        Dim pResult As Boolean
        ' SvMsgBox on this object shows a message box with custom captions, used where the user
        ' chooses between accepting a cap (OK) and asking for authorization (Yes, captioned
        ' Autoriza).
        Dim objM As New Auxiliares.SMessages()
        ' PermSupervis is the stage gate: once any branch sets it, every later stage is skipped
        ' and dPerDesc is final. permiteDesc holds the result of the latest AutorizaDesconto call
        ' and stays False when no prompt was answered Yes.
        Dim permiteDesc, PermSupervis, PermiteVendedor As Boolean
        Dim codProduto As String = String.Empty
        Dim strErro As String = String.Empty
        Dim strLinhaBloq As String = String.Empty
        ' Scratch value for the discount about to be written back. In the line-limit branch it
        ' also carries the markers -1 (authorization was asked) and -2 (it was not).
        Dim dPerOldVendedor As Decimal

        dPerOldVendedor = Decimal.Zero

        Try

            PermSupervis = False
            PermiteVendedor = False
            pResult = False
            permiteDesc = False

            ' A zero request needs no checks: the result is True and the gate closes at once.
            If (dPerDesc = 0) Then

                pResult = True
                PermSupervis = True

            Else
                ' A request of 100% or more is rejected: the value is reset to 0 and the gate
                ' closes while pResult stays False, so the caller gets False with a zero discount.
                ' Any other non-zero value, negative ones included, starts out accepted with
                ' pResult True and goes on to the stages below.
                If dPerDesc >= 100 Then

                    MessageBox.Show(wTela, "Desconto Inválido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    dPerDesc = 0
                    PermSupervis = True

                Else

                    pResult = True

                End If

            End If
            ' Starts the trace that the Catch appends to the error. The Boolean concatenates as
            ' True or False and records whether the client row was Nothing.
            strErro = "VERIFICACAO DE CLIENTE " & (drCliente Is Nothing) & vbCrLf

            ' Reads the store's "VENDEDOR X BLOQUEIO DE LINHA" setting into strLinhaBloq. Only the
            ' value N lets the line and product prompts offer an authorization; any other value
            ' just informs the user and denies.
            Almevik.ProPublicas.Configuracao(wTela, "VENDEDOR", "VENDEDOR X BLOQUEIO DE LINHA", strLinhaBloq, _
                                                Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, _
                                                Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Padrao, "R")
            ' An empty setting counts as N, so prompts that offer authorization are the default.
            ' Other values are upper-cased so the comparisons with N ignore case.
            If strLinhaBloq = "" Then
                strLinhaBloq = "N"
            Else
                strLinhaBloq = (strLinhaBloq.ToUpper())
            End If

            If Not PermSupervis Then
                '###################################
                '## DESCONTO É APLICADO NO CADASTRO DO CLIENTE
                '###################################
                If Not drCliente Is Nothing Then

                    ' COD_LIMITADOR_DESCONTO picks the client policy: N forbids discounts and L
                    ' limits them to the client's DESCONTO. Other codes fall through to the
                    ' overlay rules below.
                    Select Case drCliente("COD_LIMITADOR_DESCONTO").ToString.Trim
                        Case "N"
                            ' A client with code N gets zero discount and a True result. Exit Try
                            ' leaves the Try block at once, so no product or seller check runs and
                            ' the method returns True.
                            pResult = True
                            dPerDesc = 0
                            PermSupervis = True
                            Exit Try

                        Case "L"
                            ' Under L, a request above the client's DESCONTO is delegated to
                            ' PermiteCliente. Its return value becomes the gate, and the
                            ' PermiteVendedor argument read afterwards becomes pResult. A request
                            ' at or under the limit passes on unchanged. Example: with DESCONTO
                            ' 10, a request of 12 goes to PermiteCliente and a request of 8 does
                            ' not.
                            If dPerDesc > drCliente("DESCONTO") Then
                                PermSupervis = PermiteCliente(wTela, _
                                                            bCheck, _
                                                            oComando, _
                                                            sNroVenda, sCaixa, _
                                                            dPerDesc, _
                                                            drProd("COD_PRODUTO").ToString(), _
                                                            drCliente("NOME_FANTASIA"), _
                                                            drCliente("DESCONTO"), _
                                                            PermiteVendedor)

                                pResult = PermiteVendedor

                            End If

                    End Select

                    ' Reached when no client policy settled the case. COD_SOBREPOSICAO_DESCONTO N
                    ' means the client discount does not override product rules, so the product
                    ' and line flags are checked here. Any other value takes the override branch
                    ' further down.
                    If PermSupervis = False Then

                        If drCliente("COD_SOBREPOSICAO_DESCONTO").ToString.ToUpper.Trim = "N" Then

                            If Not drProd Is Nothing Then
                                ' FLAG_MAXIMO N marks a product that allows no discount. The user
                                ' may authorize only when prompts are allowed and the line-lock
                                ' setting is N; otherwise permiteDesc stays False.
                                If drProd("FLAG_MAXIMO").ToString = "N" Then
                                    If bPedeAutorizacao Then
                                        '#######################################
                                        If strLinhaBloq = "N" Then

                                            If MessageBox.Show(wTela, "Produto " & drProd("DSC_PRODUTO").ToString & _
                                                                ", sem Permissão de Desconto ! " & vbNewLine & "Autoriza ?", _
                                                                "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

                                                If Not drProd Is Nothing Then
                                                    codProduto = drProd("COD_PRODUTO").ToString
                                                Else
                                                    codProduto = String.Empty
                                                End If

                                                ' The last two arguments are read afterwards as the
                                                ' authorization's outcome flags, and the return
                                                ' value decides between the denial and grant
                                                ' branches below.
                                                permiteDesc = AutorizaDesconto(wTela, dPerDesc, _
                                                                                bCheck, oComando, sNroVenda.Trim, sCaixa, False, codProduto, _
                                                                                Nothing, pAutorizou, pPermiteVendedor)
                                            End If
                                        Else
                                            MessageBox.Show(wTela, "Produto " & drProd("DSC_PRODUTO").ToString & _
                                                   ", sem Permissão de Desconto !", _
                                                   "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            permiteDesc = False
                                        End If
                                    Else
                                        permiteDesc = False
                                    End If

                                    If permiteDesc = False Then
                                        MessageBox.Show(wTela, "Acesso Não Permitido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        If Not drProd.Item("PER_DESCONTO_LINHA") Is Nothing Then
                                            If drProd.Item("PER_DESCONTO_LINHA") > 0 Then
                                                If drCliente("DESCONTO") > drProd.Item("PER_DESCONTO_LINHA") Then
                                                    dPerDesc = drProd.Item("PER_DESCONTO_LINHA")
                                                Else
                                                    dPerDesc = drCliente("DESCONTO")
                                                End If
                                            Else
                                                If drCliente("DESCONTO") > 0 Then
                                                    dPerDesc = drCliente("DESCONTO")
                                                Else
                                                    dPerDesc = 0
                                                End If
                                            End If
                                        Else
                                            If drCliente("DESCONTO") > 0 Then
                                                dPerDesc = drCliente("DESCONTO")
                                            Else
                                                dPerDesc = 0
                                            End If
                                        End If
                                        PermSupervis = True
                                        pResult = False
                                    Else
                                        If pAutorizou = False AndAlso pPermiteVendedor = False Then
                                            If drProd.Item("DESCONTO_MAXIMO") > 0 Then
                                                If drProd.Item("PER_DESCONTO_LINHA") > 0 Then
                                                    If drProd.Item("DESCONTO_MAXIMO") < drProd.Item("PER_DESCONTO_LINHA") Then
                                                        dPerDesc = drProd.Item("DESCONTO_MAXIMO")
                                                    Else
                                                        dPerDesc = drProd.Item("PER_DESCONTO_LINHA")
                                                    End If
                                                End If
                                            End If

                                            MessageBox.Show(wTela, "Acesso Não Permitido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            If Not drUsuarioAut Is Nothing Then
                                                If dPerDesc >= drUsuarioAut.Item("LIM_DESC_DIGITADO") Then
                                                    dPerDesc = drUsuarioAut.Item("LIM_DESC_DIGITADO")
                                                End If

                                            ElseIf dPerDesc >= drVendedor.Item("LIM_DESC_DIGITADO") Then
                                                dPerDesc = drVendedor.Item("LIM_DESC_DIGITADO")
                                            End If
                                            pResult = False
                                        End If
                                        ' The gate closes whatever the flags were, so an
                                        ' authorization with a flag set keeps the requested value
                                        ' and leaves pResult as it was.
                                        PermSupervis = True
                                    End If
                                Else
                                    ' The product has a maximum. A FLAG_DESCONTO other than N
                                    ' means its line allows discounts, so only a request above a
                                    ' positive PER_DESCONTO_LINHA goes to PermiteLinha, which
                                    ' decides the gate and, through PermiteVendedor, pResult. At
                                    ' or under the line percentage nothing is decided and the
                                    ' later stages still run.
                                    If drProd.Item("FLAG_DESCONTO").ToString.ToUpper <> "N" Then
                                        If Not drProd.Item("PER_DESCONTO_LINHA") Is Nothing AndAlso drProd.Item("PER_DESCONTO_LINHA") > 0 Then

                                            If dPerDesc > drProd.Item("PER_DESCONTO_LINHA") Then

                                                PermSupervis = PermiteLinha(wTela, bCheck, oComando, sNroVenda, sCaixa, dPerDesc, _
                                                                            drProd.Item("COD_PRODUTO").ToString(), drProd.Item("PER_DESCONTO_LINHA"), _
                                                                            PermiteVendedor)

                                                pResult = PermiteVendedor
                                            End If
                                        End If
                                    Else
                                        ' FLAG_DESCONTO N means the product's line allows no
                                        ' discount. The prompt rules are the same as for the
                                        ' no-permission product above.
                                        If bPedeAutorizacao Then
                                            '#######################################
                                            If strLinhaBloq = "N" Then
                                                If MessageBox.Show(wTela, "Produto " & drProd("DSC_PRODUTO").ToString & _
                                                                   ", com Linha sem Permissão de Desconto !" & vbNewLine & "Autoriza ?", _
                                                            "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                                                    permiteDesc = AutorizaDesconto(wTela, dPerDesc, _
                                                                                    bCheck, oComando, sNroVenda.Trim, sCaixa, False, drProd("COD_PRODUTO").ToString, _
                                                                                    Nothing, pAutorizou, pPermiteVendedor)
                                                End If
                                            Else
                                                MessageBox.Show(wTela, "Produto " & drProd("DSC_PRODUTO").ToString & _
                                                                    ", com Linha sem Permissão de Desconto !", _
                                                            "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                permiteDesc = False
                                            End If
                                        Else
                                            permiteDesc = False
                                        End If

                                        ' A denial here zeroes the discount instead of falling
                                        ' back to the client's level. A grant without outcome
                                        ' flags is held to the smaller of DESCONTO_MAXIMO and
                                        ' PER_DESCONTO_LINHA when both are positive; otherwise the
                                        ' requested value stays.
                                        If permiteDesc = False Then
                                            dPerDesc = 0
                                            pResult = False
                                            PermSupervis = True
                                        Else
                                            If pAutorizou = False AndAlso pPermiteVendedor = False Then
                                                If Not drProd.Item("DESCONTO_MAXIMO") Is Nothing Then
                                                    If drProd.Item("DESCONTO_MAXIMO") > 0 Then
                                                        If Not drProd.Item("PER_DESCONTO_LINHA") Is Nothing Then
                                                            If drProd.Item("PER_DESCONTO_LINHA") > 0 Then
                                                                If drProd.Item("DESCONTO_MAXIMO") < drProd.Item("PER_DESCONTO_LINHA") Then
                                                                    dPerDesc = drProd.Item("DESCONTO_MAXIMO")
                                                                Else
                                                                    dPerDesc = drProd.Item("PER_DESCONTO_LINHA")
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            PermSupervis = True
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            '###################################
                            '## DESCONTO SOBREPOE
                            '###################################
                            If drCliente("COD_LIMITADOR_DESCONTO").ToString.Trim = "L" Then
                                ' For an overriding client with limiter L, the request is capped
                                ' at the client's DESCONTO and the gate closes, with pResult left
                                ' as it was. Example: client 10 with a request of 15 gives 10,
                                ' while a request of 7 stays 7.
                                If dPerDesc >= drCliente("DESCONTO") Then
                                    dPerDesc = drCliente("DESCONTO")
                                End If
                                PermSupervis = True
                            ElseIf drCliente("DESCONTO") > 0 Then
                                ' Any other limiter with a positive client DESCONTO replaces the
                                ' request with that value outright, up or down. With no positive
                                ' client discount the gate stays open and the product stage
                                ' decides.
                                dPerDesc = drCliente("DESCONTO")
                                PermSupervis = True
                            End If

                        End If
                    End If

                End If
            End If

            ' Adds to the trace whether the product row was Nothing.
            strErro &= "PRODUTO E LINHA " & (drProd Is Nothing) & vbCrLf


            ' The product stage is reached when there was no client row or the client stage left
            ' the case open. It repeats the product checks, with different fallbacks because no
            ' client level is involved.
            If Not PermSupervis Then
                If Not drProd Is Nothing Then
                    ' For a product without discount permission the prompts match the client
                    ' stage, but a denial always drops the discount to 0 and returns False.
                    If drProd("FLAG_MAXIMO").ToString = "N" Then
                        If bPedeAutorizacao Then
                            '#######################################
                            If strLinhaBloq = "N" Then
                                If MessageBox.Show(wTela, "Produto " & drProd("DSC_PRODUTO").ToString & _
                                                     ", sem Permissão de Desconto ! " & vbNewLine & "Autoriza ?", _
                                                    "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

                                    If Not drProd Is Nothing Then
                                        codProduto = drProd("COD_PRODUTO").ToString
                                    Else
                                        codProduto = String.Empty
                                    End If

                                    permiteDesc = AutorizaDesconto(wTela, dPerDesc, _
                                                                    bCheck, oComando, sNroVenda.Trim, sCaixa, False, codProduto, _
                                                                    Nothing, pAutorizou, pPermiteVendedor)
                                End If
                            Else
                                MessageBox.Show(wTela, "Produto " & drProd("DSC_PRODUTO").ToString & _
                                              ", sem Permissão de Desconto !", _
                                              "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                permiteDesc = False
                            End If
                        Else
                            permiteDesc = False
                        End If

                        If permiteDesc = False Then
                            MessageBox.Show(wTela, "Acesso Não Permitido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            dPerDesc = 0
                            PermSupervis = True
                            pResult = False
                        Else
                            ' A grant without outcome flags is held to the smaller of
                            ' DESCONTO_MAXIMO and PER_DESCONTO_LINHA when both are positive. It is
                            ' then capped at the authorizing user's LIM_DESC_DIGITADO, or the
                            ' seller's when there is no such row, and the call returns False.
                            If pAutorizou = False AndAlso pPermiteVendedor = False Then
                                If Not drProd.Item("DESCONTO_MAXIMO") Is Nothing Then
                                    If drProd.Item("DESCONTO_MAXIMO") > 0 Then
                                        If Not drProd.Item("PER_DESCONTO_LINHA") Is Nothing Then
                                            If drProd.Item("PER_DESCONTO_LINHA") > 0 Then
                                                If drProd.Item("DESCONTO_MAXIMO") < drProd.Item("PER_DESCONTO_LINHA") Then
                                                    dPerDesc = drProd.Item("DESCONTO_MAXIMO")
                                                Else
                                                    dPerDesc = drProd.Item("PER_DESCONTO_LINHA")
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                MessageBox.Show(wTela, "Acesso Não Permitido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                If Not drUsuarioAut Is Nothing Then
                                    If dPerDesc >= drUsuarioAut.Item("LIM_DESC_DIGITADO") Then
                                        dPerDesc = drUsuarioAut.Item("LIM_DESC_DIGITADO")
                                    End If

                                ElseIf dPerDesc >= drVendedor.Item("LIM_DESC_DIGITADO") Then
                                    dPerDesc = drVendedor.Item("LIM_DESC_DIGITADO")
                                End If
                                pResult = False
                            End If
                            PermSupervis = True
                        End If
                    Else
                        ' For a line without discount permission, SvMsgBox offers OK and an
                        ' Autoriza button mapped to Yes, and only Yes calls AutorizaDesconto.
                        ' drUsuarioAut is cleared right before that call, so any user row seen
                        ' afterwards comes from it.
                        If drProd.Item("FLAG_DESCONTO").ToString = "N" Then
                            If bPedeAutorizacao Then
                                '#######################################
                                If strLinhaBloq = "N" Then
                                    If objM.SvMsgBox("Atenção", "Produto " & drProd("DSC_PRODUTO").ToString & _
                                                      ", com Linha sem Permissão de Desconto !", _
                                                    MessageBoxIcon.Question, "OK;Yes;", ("Ok;Autoriza;"), wTela, _
                                                    DialogResult.OK, ContentAlignment.MiddleCenter) = DialogResult.Yes Then
                                        If Not drProd Is Nothing Then
                                            codProduto = drProd("COD_PRODUTO").ToString
                                        Else
                                            codProduto = String.Empty
                                        End If

                                        drUsuarioAut = Nothing
                                        permiteDesc = AutorizaDesconto(wTela, dPerDesc, _
                                                                        bCheck, oComando, sNroVenda.Trim, sCaixa, False, codProduto, _
                                                                        drUsuarioAut, pAutorizou, pPermiteVendedor)
                                    End If
                                Else
                                    MessageBox.Show(wTela, "Produto " & drProd("DSC_PRODUTO").ToString & _
                                                        ", com Linha sem Permissão de Desconto !", _
                                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    permiteDesc = False
                                End If

                            Else
                                permiteDesc = False
                            End If

                            ' On denial, a user row means an authorizer was identified, so the
                            ' discount drops to that user's LIM_DESC_DIGITADO; otherwise it drops
                            ' to 0. Answering OK leaves drUsuarioAut Nothing and therefore gives
                            ' 0.
                            If permiteDesc = False Then
                                If Not drUsuarioAut Is Nothing Then
                                    MessageBox.Show(wTela, "Desconto Maior que o Permitido para o Usuário !", _
                                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    dPerOldVendedor = drUsuarioAut.Item("LIM_DESC_DIGITADO")
                                Else
                                    dPerOldVendedor = 0
                                End If
                                dPerDesc = dPerOldVendedor

                                PermSupervis = True
                                pResult = False
                            Else
                                ' A grant without outcome flags is held to the smaller of
                                ' DESCONTO_MAXIMO and PER_DESCONTO_LINHA when both are positive.
                                ' With a flag set, the authorized value stands.
                                If pAutorizou = False AndAlso pPermiteVendedor = False Then
                                    If Not drProd.Item("DESCONTO_MAXIMO") Is Nothing Then
                                        If drProd.Item("DESCONTO_MAXIMO") > 0 Then
                                            If Not drProd.Item("PER_DESCONTO_LINHA") Is Nothing Then
                                                If drProd.Item("PER_DESCONTO_LINHA") > 0 Then
                                                    If drProd.Item("DESCONTO_MAXIMO") < drProd.Item("PER_DESCONTO_LINHA") Then
                                                        dPerDesc = drProd.Item("DESCONTO_MAXIMO")
                                                    Else
                                                        dPerDesc = drProd.Item("PER_DESCONTO_LINHA")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                PermSupervis = True
                            End If
                        ElseIf drProd.Item("FLAG_MAXIMO").ToString = "S" AndAlso (Not drProd.Item("DESCONTO_MAXIMO") Is Nothing) AndAlso (drProd.Item("DESCONTO_MAXIMO") > 0) AndAlso (dPerDesc > drProd.Item("DESCONTO_MAXIMO")) Then

                            ' Handles a request above a positive DESCONTO_MAXIMO on a product
                            ' flagged S. With prompts allowed, OK accepts a cap and Autoriza asks
                            ' for authorization; the Autoriza button is offered here whatever
                            ' strLinhaBloq holds.
                            If bPedeAutorizacao Then
                                '#######################

                                If objM.SvMsgBox("Atenção", "Desconto Informado Maior Que o Permitido Para o Produto " & drProd("DSC_PRODUTO").ToString & " !" & _
                                                vbNewLine & drProd("DSC_PRODUTO").ToString & _
                                                " - " & Auxiliares.Publicas.objAUX.FormatDec(drProd.Item("DESCONTO_MAXIMO"), 2, True) & "%", _
                                                 MessageBoxIcon.Question, "OK;Yes;", ("Ok;Autoriza;"), wTela, _
                                                 DialogResult.OK, ContentAlignment.MiddleCenter) = DialogResult.OK Then

                                    ' OK caps the discount at the smaller of DESCONTO_MAXIMO and
                                    ' the seller's LIM_DESC_DIGITADO. Example: max 15 with seller
                                    ' limit 10 gives 10, and max 8 with limit 10 gives 8.
                                    If (drProd.Item("DESCONTO_MAXIMO") >= drVendedor.Item("LIM_DESC_DIGITADO")) Then
                                        dPerDesc = drVendedor.Item("LIM_DESC_DIGITADO")
                                    Else
                                        dPerDesc = drProd.Item("DESCONTO_MAXIMO")
                                    End If

                                    PermSupervis = True
                                Else
                                    If Not drProd Is Nothing Then
                                        codProduto = drProd("COD_PRODUTO").ToString
                                    Else
                                        codProduto = String.Empty
                                    End If
                                    permiteDesc = AutorizaDesconto(wTela, dPerDesc, _
                                                                     bCheck, oComando, sNroVenda.Trim, sCaixa, False, codProduto, _
                                                                     Nothing, pAutorizou, pPermiteVendedor)
                                    ' A denied authorization falls back to DESCONTO_MAXIMO, or 0
                                    ' if it is not positive. The message separates two cases: no
                                    ' authorizer (pAutorizou False) and an authorizer whose own
                                    ' limit was too small.
                                    If permiteDesc = False Then
                                        If Not drProd.Item("DESCONTO_MAXIMO") Is Nothing Then
                                            If drProd.Item("DESCONTO_MAXIMO") > 0 Then
                                                dPerDesc = drProd.Item("DESCONTO_MAXIMO")
                                            Else
                                                dPerDesc = 0
                                            End If
                                        Else
                                            dPerDesc = 0
                                        End If

                                        If pAutorizou = False Then
                                            MessageBox.Show(wTela, "Acesso Não Permitido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Else
                                            MessageBox.Show(wTela, "Desconto Maior que o Permitido para o Usuário !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                        PermSupervis = True
                                        pResult = False
                                    Else
                                        ' A grant without outcome flags is first set to
                                        ' DESCONTO_MAXIMO and reported as not allowed, returning
                                        ' False. The block below then narrows the value again.
                                        If pAutorizou = False AndAlso pPermiteVendedor = False Then
                                            If Not drProd.Item("DESCONTO_MAXIMO") Is Nothing Then
                                                If drProd.Item("DESCONTO_MAXIMO") > 0 Then
                                                    dPerDesc = drProd.Item("DESCONTO_MAXIMO")
                                                Else
                                                    dPerDesc = 0
                                                End If
                                            Else
                                                dPerDesc = 0
                                            End If

                                            MessageBox.Show(wTela, "Acesso Não Permitido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            pResult = False
                                        End If
                                        PermSupervis = True
                                    End If
                                End If
                            Else
                                ' Without prompts the request is silently replaced by
                                ' DESCONTO_MAXIMO. pResult is not touched, so the call can still
                                ' return True.
                                dPerDesc = drProd.Item("DESCONTO_MAXIMO")
                                PermSupervis = True

                            End If
                            If permiteDesc Then
                                If pAutorizou = False AndAlso pPermiteVendedor = False Then
                                    If drProd.Item("DESCONTO_MAXIMO") > 0 AndAlso drProd.Item("PER_DESCONTO_LINHA") > 0 Then
                                        If drProd.Item("DESCONTO_MAXIMO") < drProd.Item("PER_DESCONTO_LINHA") Then
                                            dPerOldVendedor = drProd.Item("DESCONTO_MAXIMO")
                                        Else
                                            dPerOldVendedor = drProd.Item("PER_DESCONTO_LINHA")
                                        End If
                                    ElseIf drProd.Item("DESCONTO_MAXIMO") > 0 Then
                                        dPerOldVendedor = drProd.Item("DESCONTO_MAXIMO")
                                    ElseIf drProd.Item("PER_DESCONTO_LINHA") > 0 Then
                                        dPerOldVendedor = drProd.Item("PER_DESCONTO_LINHA")
                                    Else
                                        dPerOldVendedor = dPerDesc
                                    End If

                                    objM.SvMsgBox("Atenção", "Desconto Informado Maior Que o Permitido Para o Produto !" & _
                                                    vbNewLine & drProd("DSC_PRODUTO").ToString & _
                                                    " - " & Auxiliares.Publicas.objAUX.FormatDec(dPerOldVendedor, 2, True) & "%", _
                                                MessageBoxIcon.Question, "OK;", ("Ok;"), wTela, _
                                                DialogResult.OK, ContentAlignment.MiddleCenter)

                                    dPerDesc = dPerOldVendedor
                                    PermSupervis = True
                                Else
                                    PermSupervis = True
                                End If
                            End If

                        ElseIf drProd.Item("FLAG_DESCONTO").ToString = "S" AndAlso (Not drProd.Item("PER_DESCONTO_LINHA") Is Nothing) AndAlso (drProd.Item("PER_DESCONTO_LINHA") > 0) AndAlso (dPerDesc > drProd.Item("PER_DESCONTO_LINHA")) Then
                            ' Handles a request above a positive line percentage on a product
                            ' flagged S. Without prompts this branch does nothing, and the seller
                            ' stage below still runs.
                            If bPedeAutorizacao Then
                                ' Results and captions are built as matching ";"-separated lists.
                                ' Yes/Autoriza is appended only when strLinhaBloq is N; otherwise
                                ' the user can only acknowledge, and the icon turns informational.
                                Dim msg As String = "OK;"
                                Dim msgBtn As String = "Ok;"

                                permiteDesc = False
                                ' Starts from no grant. dPerOldVendedor becomes -1 once
                                ' authorization is asked for and -2 when it is not, and the code
                                ' below relies on these markers.
                                dPerOldVendedor = 0

                                If strLinhaBloq = "N" Then

                                    msg &= "Yes;"
                                    msgBtn &= "Autoriza;"
                                End If

                                ' Only the Autoriza button (Yes) calls AutorizaDesconto. OK, or
                                ' any other result, leads to the not-asked path.
                                If objM.SvMsgBox("Atenção", "Desconto Informado Maior Que o Permitido Pela Linha Para o Produto !" & _
                                               vbNewLine & drProd("DSC_PRODUTO").ToString & _
                                               " - " & Auxiliares.Publicas.objAUX.FormatDec(drProd.Item("PER_DESCONTO_LINHA"), 2, True) & "%", _
                                                If(strLinhaBloq = "N", MessageBoxIcon.Question, MessageBoxIcon.Information), msg, (msgBtn), wTela, _
                                                DialogResult.OK, ContentAlignment.MiddleCenter) = DialogResult.Yes Then
                                    permiteDesc = AutorizaDesconto(wTela, dPerDesc, _
                                                                    bCheck, oComando, sNroVenda.Trim, sCaixa, False, drProd("COD_PRODUTO").ToString, _
                                                                    drUsuarioAut, pAutorizou, pPermiteVendedor)
                                    dPerOldVendedor = -1
                                End If
                                ' When granted, whatever dPerDesc holds after AutorizaDesconto is
                                ' kept. When denied after asking, the discount becomes the
                                ' authorizing user's limit if a user row came back, and 0
                                ' otherwise.
                                If permiteDesc Then
                                    dPerOldVendedor = dPerDesc

                                Else
                                    If dPerOldVendedor = -1 Then
                                        If Not drUsuarioAut Is Nothing Then
                                            MessageBox.Show(wTela, "Desconto Maior que o Permitido para o Usuário !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            dPerOldVendedor = drUsuarioAut.Item("LIM_DESC_DIGITADO")
                                        Else
                                            dPerOldVendedor = 0
                                        End If
                                    Else
                                        dPerOldVendedor = -2 ' Quer dizer que não obedece nenhuma das autorizações

                                    End If

                                End If
                                If dPerOldVendedor < 0 Then
                                    If drVendedor.Item("LIM_DESC_DIGITADO") >= drProd.Item("PER_DESCONTO_LINHA") Then
                                        dPerOldVendedor = drProd.Item("PER_DESCONTO_LINHA")
                                    Else
                                        dPerOldVendedor = drVendedor.Item("LIM_DESC_DIGITADO")
                                    End If
                                End If
                                ' Writes the chosen value back through the ByRef parameter and
                                ' closes the gate, leaving pResult as it was.
                                dPerDesc = dPerOldVendedor
                                PermSupervis = True
                            End If
                        End If
                    End If

                End If
            End If
            ' Adds to the trace whether the seller row was Nothing.
            strErro &= "Usuario " & (drVendedor Is Nothing) & vbCrLf

            ' The seller stage runs only when nothing above decided. With no seller row, the value
            ' returns unchanged and pResult stays as set earlier.
            If Not PermSupervis Then
                If Not drVendedor Is Nothing Then
                    ' A request within the seller's LIM_DESC_DIGITADO passes unless dDesclVen is
                    ' positive and below the request. Example: seller limit 10 with dDesclVen 5
                    ' lets 4 pass, sends 7 to authorization, and sends 12 to the else branch; with
                    ' dDesclVen 0, 7 passes.
                    If drVendedor.Item("LIM_DESC_DIGITADO") >= dPerDesc Then
                        If dDesclVen > 0 Then
                            If dDesclVen >= dPerDesc Then
                                '' Libera 
                                PermSupervis = True
                            Else
                                '' Pede autorização 
                                If Not drProd Is Nothing Then
                                    codProduto = drProd("COD_PRODUTO").ToString
                                Else
                                    codProduto = String.Empty
                                End If

                                If bPedeAutorizacao Then
                                    ' In this stage AutorizaDesconto gets an empty string for the
                                    ' cashier and True as its seventh argument, unlike the product
                                    ' stages, which pass sCaixa and False.
                                    permiteDesc = AutorizaDesconto(wTela, dPerDesc, _
                                                                    bCheck, oComando, sNroVenda.Trim, _
                                                                     String.Empty, True, codProduto, _
                                                                    Nothing, pAutorizou, pPermiteVendedor)
                                Else
                                    permiteDesc = False
                                End If

                                ' A denial, or prompts being off, zeroes the discount and returns
                                ' False. A grant without outcome flags is held to the smaller of
                                ' DESCONTO_MAXIMO and PER_DESCONTO_LINHA when both are positive.
                                If permiteDesc = False Then

                                    dPerDesc = 0
                                    PermSupervis = True
                                    pResult = False
                                Else
                                    If pAutorizou = False AndAlso pPermiteVendedor = False Then
                                        If Not drProd.Item("DESCONTO_MAXIMO") Is Nothing Then
                                            If drProd.Item("DESCONTO_MAXIMO") > 0 Then
                                                If Not drProd.Item("PER_DESCONTO_LINHA") Is Nothing Then
                                                    If drProd.Item("PER_DESCONTO_LINHA") > 0 Then
                                                        If drProd.Item("DESCONTO_MAXIMO") < drProd.Item("PER_DESCONTO_LINHA") Then
                                                            dPerDesc = drProd.Item("DESCONTO_MAXIMO")
                                                        Else
                                                            dPerDesc = drProd.Item("PER_DESCONTO_LINHA")
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    PermSupervis = True
                                End If
                            End If
                        Else
                            PermSupervis = True
                        End If
                    Else
                        ' A request above the seller's LIM_DESC_DIGITADO goes through the same
                        ' authorization call with the same outcomes as the dDesclVen case above.
                        If Not drProd Is Nothing Then
                            codProduto = drProd("COD_PRODUTO").ToString
                        Else
                            codProduto = String.Empty
                        End If

                        ' With prompts disabled, a request above the seller limit is simply
                        ' refused, which zeroes it below.
                        If bPedeAutorizacao Then
                            permiteDesc = AutorizaDesconto(wTela, dPerDesc, _
                                                            bCheck, oComando, sNroVenda.Trim, _
                                                             String.Empty, True, codProduto, _
                                                            Nothing, pAutorizou, pPermiteVendedor)
                        Else
                            permiteDesc = False
                        End If

                        If permiteDesc = False Then
                            dPerDesc = 0
                            PermSupervis = True
                            pResult = False
                        Else
                            If pAutorizou = False AndAlso pPermiteVendedor = False Then
                                If Not drProd.Item("DESCONTO_MAXIMO") Is Nothing Then
                                    If drProd.Item("DESCONTO_MAXIMO") > 0 Then
                                        If Not drProd.Item("PER_DESCONTO_LINHA") Is Nothing Then
                                            If drProd.Item("PER_DESCONTO_LINHA") > 0 Then
                                                If drProd.Item("DESCONTO_MAXIMO") < drProd.Item("PER_DESCONTO_LINHA") Then
                                                    dPerDesc = drProd.Item("DESCONTO_MAXIMO")
                                                Else
                                                    dPerDesc = drProd.Item("PER_DESCONTO_LINHA")
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            PermSupervis = True
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            ' Rethrows with the strErro trace, whose True/False values show which of the client,
            ' product and seller rows were Nothing and how many stages had started before the
            ' failure. Only the original message is carried over, not the exception itself.
            If strErro <> String.Empty Then
                Throw New Exception("Erro PermiteDesconto" & vbCrLf & strErro & vbCrLf & ex.Message)
            Else
                Throw New Exception("Erro PermiteDesconto" & vbCrLf & ex.Message)
            End If

        End Try
        ' Reached after normal completion or after Exit Try. By this point dPerDesc has already
        ' been written back through ByRef.
        Return pResult
    End Function
#End Region
End Class
