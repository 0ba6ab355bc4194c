' Shared helpers of FuncoesClass for the order (orçamento) screen and checkout. They change an
' order's status, write grid rows back as order items, ask for a supervisor login and log what was
' authorized, copy the product grid, read a scale, look up a card administrator and open local or
' remote database connections. The database methods first call ConectarLocal on a GenericCommand.
' They then fill its Parameters and CommandText from ComandoClass builders and run it through a
' GenericSql execute call. AutorizaAbandono checks the user's module permission before falling
' back to Autoriza's login dialog. Most failures are rethrown as a new Exception prefixed with the
' method name, while CadastraAdministradora reports them through sMsg instead.
Imports ClassPrint
Imports Conexao.ADOSeven
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.FrmShowAlert
Imports Auxiliares.Data
Imports TorneRia.publica
Imports Almevik
Imports Conexao.Util
Imports Conexao.Util.Server
Imports Integracao
Imports System.Security.Cryptography
Imports Conexao
Imports Conexao.Util.DebugDll
Imports ClassSAT
Imports ClassNota
Imports clsTEF
Imports vb = Microsoft.VisualBasic
'Kuiper -----------------------
Imports ZenreRa
Imports clsBarrasQrCode
Imports Administracao
Imports GeraPaf

Partial Public Class FuncoesClass

    ''CONEXÕES LOCAIS


    Public Shared Function AlteraStsOrcamento(ByVal sStsOrc As String, ByVal sNroOrc As String, ByVal sDtaOrc As String, ByVal strOrcamento As ClassEstrutura.TB_ORCAMENTOS, ByVal bCheck As Boolean, ByVal sComanda As String, ByVal sCodUso As String) As Boolean

        Dim sStatus As String = String.Empty
        Dim oComando As New GenericCommand
        Dim oAdo As New Conexao.ADOSeven.GenericSql
        Dim dTab As New DataTable

        Try

            ' The connection is opened before the blank-number check, so a blank sNroOrc still
            ' shows the connecting alert and then returns True without running any SQL.
            Call ConectarLocal(oComando)

            ' A blank order number means there is nothing to update, and it counts as success.
            If sNroOrc.Trim = String.Empty Then
                Return True
            End If

            ' The result stays False until it is replaced by the outcome of the SQL execution
            ' below.
            AlteraStsOrcamento = False

            'Define Status de Orçamento
            Select Case sStsOrc
                'Se estiver neste status mantem.
                Case "U", "C", "M"
                    ' Example: sStsOrc "C" gives sStatus "C", which later picks
                    ' UpdateOrcamento("C", "") rather than the delete builder.
                    sStatus = sStsOrc
                    'Se estiver neste status Limpa.
                Case "D", "I"
                    ' "X" is an internal marker and not a stored status. It makes the code below
                    ' choose ComandoClass.UpdateOrcamentoDelete instead of UpdateOrcamento.
                    sStatus = "X"
                    'Outros Status "V", valida status da tabela orcamento
                Case Else
                    'Se for Solicitação de Limpar Tela
                    If bCheck = False AndAlso strOrcamento.sSTS_ORCAMENTO Is Nothing Then
                        ' With bCheck False and no status on the structure, the call is treated as
                        ' clearing the screen, so the order ends up on the delete path.
                        sStatus = "X"
                    Else
                        If (Not strOrcamento.sSTS_ORCAMENTO Is Nothing) Then
                            ' Only "O" and "Q" carried on the structure survive. Example: sStsOrc
                            ' "V" with structure status "Q" keeps "Q", while structure status "A"
                            ' becomes "V".
                            If (strOrcamento.sSTS_ORCAMENTO = "O" OrElse strOrcamento.sSTS_ORCAMENTO = "Q") Then
                                sStatus = strOrcamento.sSTS_ORCAMENTO
                            Else
                                sStatus = "V"
                            End If
                        Else
                            sStatus = "V"
                        End If
                    End If
            End Select


            If sStatus = String.Empty Then
                MessageBox.Show("Status Vazio", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            ' The six parameters are bound for every status, so whichever command text is picked
            ' below receives the same set.
            With oComando.Parameters
                .Clear()

                .AddWithValue("@NROORCAMENTO", sNroOrc)
                .AddWithValue("@DTAORCAMENTO", sDtaOrc)

                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                .AddWithValue("@NROCOMANDA", sComanda)

                ' The usage flag is bound only for the "U" request. bCheck True sends "C", False
                ' sends "A", and sCodUso goes with it. Every other status sends DBNull for both
                ' flag and code.
                If sStsOrc.ToUpper = "U" Then
                    If bCheck Then
                        .AddWithValue("@FLGUSO", "C")
                    Else
                        .AddWithValue("@FLGUSO", "A")
                    End If
                    .AddWithValue("@CODUSO", sCodUso)
                Else
                    .AddWithValue("@FLGUSO", DBNull.Value)
                    .AddWithValue("@CODUSO", DBNull.Value)
                End If
            End With

            ' The status string is passed to UpdateOrcamento only when it is not "X". The second
            ' argument, the attendant, is always empty from this method.
            If sStatus = "X" Then
                oComando.CommandText = ComandoClass.UpdateOrcamentoDelete()
            Else
                oComando.CommandText = ComandoClass.UpdateOrcamento(sStatus, String.Empty)
            End If

            ' The execution result becomes the return value, and False selects one of the two
            ' messages below.
            AlteraStsOrcamento = oAdo.GenericExecSqlNonQuery(oComando, False, False, True, True)

            If Not AlteraStsOrcamento Then
                ' The message wording tells the operator whether an update or a clear (delete)
                ' failed.
                If sStatus <> "X" Then
                    MessageBox.Show("Não Foi Possível Atualizar Orçamento " & sNroOrc & " .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show("Não Foi Possível Limpar Orçamento " & sNroOrc & " .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If

        Catch ex As Exception
            ' Only the message text is carried into the new exception, prefixed with the method
            ' name.
            Throw New Exception("AlteraStsOrcamento - " & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Writes rows of the grid back as order items, plus recipe items where present. When bGravaCab
    ''' is True it then rewrites the order header with the summed total, client, dependent and
    ''' service values, and optionally the PBM data. A negative icount processes every row; any
    ''' other value processes only that row index.
    ''' </summary>
    Public Shared Function AtualizaOrcamento(ByVal dvgAux As DataGridView, ByRef strOrcamento As ClassEstrutura.TB_ORCAMENTOS, ByRef strItensOrc As ClassEstrutura.TB_ITENS_ORCAMENTO, ByRef strItensRec As ClassEstrutura.TB_ITENS_RECEITA, ByRef oComando As GenericCommand, ByVal strPbm As PBM.ClassPBM.ConfirmacaoAutorizacao, ByVal strOrcPbm As ClassEstrutura.TB_ORCAMENTO_PBM, ByVal icount As Integer, ByVal sComanda As String, Optional ByVal sAtendente As String = "", Optional ByVal bGravaCab As Boolean = True) As Boolean
        Dim sCodCliente As New String(CType(String.Empty, String))
        Dim sCodDependente As New String(CType(String.Empty, String))

        Try

            'Conecção Local
            If ConectarLocal(oComando) = False Then
                ' Unlike AlteraStsOrcamento, a failed connection stops here and returns False
                ' before any SQL is built.
                MessageBox.Show("Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            ' Starting True means the header is still written when no row qualifies, for example
            ' when every column-2 cell is empty.
            AtualizaOrcamento = True

            If icount < 0 Then
                'Limpar o Valor Orçamento
                If bGravaCab Then
                    ' The header total is rebuilt from scratch in all-rows mode, but only when the
                    ' header will be saved.
                    strOrcamento.dVLR_ORCAMENTO = 0
                End If

                For icount = 0 To dvgAux.Rows.Count - 1
                    ' A row is written only when column 2 holds a non-empty value; other rows are
                    ' skipped without affecting the result.
                    If dvgAux.Rows(icount).Cells(2).Value IsNot Nothing Then
                        If dvgAux.Rows(icount).Cells(2).Value.ToString <> String.Empty Then
                            ' CommandText is replaced (not appended) for each row, so each
                            ' execution carries one item statement plus that row's optional recipe
                            ' statement.
                            If AlimentaStructItemOrcamento(icount, dvgAux, strOrcamento, strItensOrc, strPbm) Then
                                oComando.CommandText = ComandoClass.UpdateOrcamentoItem(strItensOrc) & vbNewLine
                                If AlimentaStructItemReceita(icount, dvgAux, strItensOrc, strItensRec) Then
                                    ' The recipe builder receives the command's Parameters
                                    ' collection together with the item structure.
                                    oComando.CommandText &= ComandoClass.UpdateReceitaItem(strItensRec, oComando.Parameters) & vbNewLine
                                End If
                                ' Each row is executed on its own through the shared _oAdo, so
                                ' rows written before a failure stay written.
                                AtualizaOrcamento = _oAdo.GenericExecSqlNonQuery(oComando, False, False, True, True)
                                If bGravaCab Then
                                    ' Example: two qualifying rows with dVLR_LIQUIDO 10.00 and
                                    ' 5.50 leave dVLR_ORCAMENTO at 15.50 when it started from 0.
                                    strOrcamento.dVLR_ORCAMENTO += strItensOrc.dVLR_LIQUIDO  '--- acumula os VALORES do orçamento
                                End If
                            End If
                        End If
                    End If
                    ' The loop stops at the first failed row, and the False result then skips the
                    ' header update below.
                    If Not AtualizaOrcamento Then Exit For '--- sai do LOOP se encontrou um erro
                Next
            Else

                ' In single-row mode icount is used directly as a row index and must be within
                ' dvgAux.Rows. Otherwise the exception is wrapped and rethrown.
                If dvgAux.Rows(icount).Cells(2).Value IsNot Nothing Then
                    If dvgAux.Rows(icount).Cells(2).Value.ToString <> String.Empty Then
                        If AlimentaStructItemOrcamento(icount, dvgAux, strOrcamento, strItensOrc, strPbm) Then
                            oComando.CommandText = ComandoClass.UpdateOrcamentoItem(strItensOrc) & vbNewLine
                            If AlimentaStructItemReceita(icount, dvgAux, strItensOrc, strItensRec) Then
                                oComando.CommandText &= ComandoClass.UpdateReceitaItem(strItensRec, oComando.Parameters) & vbNewLine
                            End If
                            AtualizaOrcamento = _oAdo.GenericExecSqlNonQuery(oComando, False, False, True, True)
                        End If
                    End If
                End If

                ' Here the total is not reset first. It is added to the value the caller passes in
                ' ByRef, so repeated single-row calls build the header total up.
                strOrcamento.dVLR_ORCAMENTO += strItensOrc.dVLR_LIQUIDO  '--- acumula os VALORES do orçamento
            End If

            If AtualizaOrcamento Then
                If bGravaCab Then
                    '------------------------------------------------------
                    ''Gravar codigo do Cliente e dependente
                    '------------------------------------------------------

                    If TorneRia.publica.oCliDataRow IsNot Nothing Then
                        ' The client and dependent come from shared rows in TorneRia.publica. A
                        ' dependent is read only when a client row exists.
                        sCodCliente = Trim(TorneRia.publica.oCliDataRow("COD_CLIENTE").ToString)
                        If TorneRia.publica.oDepDataRow IsNot Nothing Then
                            sCodDependente = Trim(TorneRia.publica.oDepDataRow("COD_CONSUMIDOR").ToString)
                        End If
                    End If

                    'Tipo de Acrescimo (Valor ou Percentual) Copiado da Empresa
                    If strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing Then
                        ' When the order has no surcharge type, it is copied from the company row,
                        ' and an empty company value falls back to "P".
                        If Auxiliares.Publicas.drEmpresa("FLG_TIPO_ACRESCIMO").ToString <> String.Empty Then
                            strOrcamento.sFLG_TIPO_ACRESCIMO = Auxiliares.Publicas.drEmpresa("FLG_TIPO_ACRESCIMO").ToString
                        Else
                            strOrcamento.sFLG_TIPO_ACRESCIMO = "P"
                        End If
                    End If

                    '--- Monta os parâmetros para atualizadr o orçamento
                    With oComando.Parameters
                        ' Clearing is required because the item statements above left their own
                        ' parameters on this same command object.
                        .Clear()
                        .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                        .AddWithValue("@DTAORCAMENTO", strOrcamento.sDTA_ORCAMENTO)
                        .AddWithValue("@NROORCAMENTO", strOrcamento.sNRO_ORCAMENTO)
                        .AddWithValue("@VLRORCAMENTO", strOrcamento.dVLR_ORCAMENTO)
                        ' Empty client or dependent codes are sent as DBNull instead of an empty
                        ' string.
                        .AddWithValue("@CODCLIENTE", IIf(sCodCliente = String.Empty, DBNull.Value, sCodCliente)) '--- Estava tentando inserir '' no lugar de uma variavel
                        .AddWithValue("@CODDEPENDENTE", IIf(sCodDependente = String.Empty, DBNull.Value, sCodDependente))
                        .AddWithValue("@NROCOMANDA", sComanda)
                        .AddWithValue("@PERSERVICO", strOrcamento.dPER_SERVICO)
                        .AddWithValue("@VLRSERVICO", strOrcamento.dVLR_SERVICO)

                        'Gestão de Uso dos Orçamentos - CS20223
                        .AddWithValue("@FLGUSO", DBNull.Value)
                        .AddWithValue("@CODUSO", DBNull.Value)
                    End With

                    ' An empty status is passed with sAtendente to the header update builder.
                    oComando.CommandText = ComandoClass.UpdateOrcamento(String.Empty, sAtendente)

                    '--- Atualiza o PBM
                    If _
                        (Not String.IsNullOrEmpty(strOrcamento.sCOD_PBM) AndAlso Not String.IsNullOrEmpty(strOrcamento.sNRO_AUTORIZACAO)) AndAlso _
                        ((Not String.IsNullOrEmpty(strOrcPbm.sCOD_PBM) AndAlso Not String.IsNullOrEmpty(strOrcPbm.sNRO_AUTORIZACAO))) Then
                        ' The PBM statement is appended only when both the order and strOrcPbm
                        ' carry a PBM code and an authorization number. It then runs in the same
                        ' execution as the header update.
                        oComando.CommandText &= ComandoClass.UpdateOrcamentoPbm(strOrcPbm)
                    End If

                    AtualizaOrcamento = _oAdo.GenericExecSqlNonQuery(oComando, False, False, True, True)
                End If
            End If

            If Not AtualizaOrcamento Then
                ' This one message covers item and header failures alike.
                MessageBox.Show("Não Foi Possível Gravar Itens.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

        Catch ex As Exception
            Throw New Exception("AtualizaOrcamento - " & vbNewLine & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Opens the FormLogSql login over oComando's connection for module iMod. It returns True only
    ''' when the dialog ends without _bF9, with _bAcesso set and a user name typed. On success it
    ''' copies the master and total flags to the ByRef arguments and logs an occurrence text chosen
    ''' by module number. A failed log write shows a warning but does not change the True result.
    ''' </summary>
    Public Shared Function Autoriza(ByVal iMod As Integer, _
                                    ByVal bCheck As Boolean, _
                                    ByVal oComando As GenericCommand, _
                                    ByVal sNroVenda As String, _
                                    Optional ByVal sCaixa As String = "", _
                                    Optional ByRef drUsuario As DataRow = Nothing, _
                                    Optional ByRef sCodPrd As String = "", _
                                    Optional ByVal wTela As System.Windows.Forms.IWin32Window = Nothing, _
                                    Optional ByRef bMaster As Boolean = False, _
                                    Optional ByRef bTotal As Boolean = False) As Boolean

        ' The form receives the store code, module number, checkout mode and the open connection
        ' it must validate against.
        Dim FormAutorizacao As New FormLogSql

        Dim sUsuario As New String(String.Empty)
        Dim sCodigo As New String(String.Empty)
        Dim sFlgTipo As New String(String.Empty)
        Dim bRetorno As New Boolean

        Try

            Autoriza = False
            drUsuario = Nothing

            With FormAutorizacao
                ._sCodLoja = ProPublicas.sCodLoja
                ._iModulo = iMod
                ._bCaixa = True
                ._oConexao = oComando.Connection
            End With


            ' With wTela the dialog is modal to that owner window; otherwise it uses the default
            ' owner.
            If wTela IsNot Nothing Then
                FormAutorizacao.ShowDialog(wTela)
            Else
                FormAutorizacao.ShowDialog()
            End If

            ' When _bF9 is set nothing is authorized or logged, but drUsuario is still copied from
            ' the form at the end.
            If FormAutorizacao._bF9 = False Then
                If FormAutorizacao._bAcesso Then
                    ' Access granted with an empty user name leaves the result False and shows no
                    ' message.
                    If FormAutorizacao.UsuarioTextBox.Text <> String.Empty Then
                        'liberar venda custo - inicio
                        bMaster = FormAutorizacao._bMaster
                        bTotal = FormAutorizacao._bTotal
                        'liberar venda custo - fim
                        Autoriza = True
                        sUsuario = FormAutorizacao.UsuarioTextBox.Text

                        ' In checkout mode the occurrence is recorded against sCaixa with type
                        ' "K". Otherwise it is recorded against the authorizing user with type
                        ' "Y".
                        If bCheck Then
                            sCodigo = sCaixa
                            sFlgTipo = "K"
                        Else
                            sCodigo = sUsuario
                            sFlgTipo = "Y"
                        End If

                        ' Each module number has its own occurrence text, all stamped with
                        ' PegaData through _oData.DToST. Unlisted modules, such as 347 coming from
                        ' AutorizaAbandono, write no occurrence and count as logged.
                        Select Case iMod

                            Case 566 'Abandono de Orçamento
                                bRetorno = Registra_Ocor("Usuário " & sUsuario & " Autorizou Abandono de Orçamento : " & sNroVenda.Trim & " .", _oData.DToST(PegaData, False), ProPublicas.sCodLoja, sFlgTipo, sCodigo, sUsuario, oComando.Connection)
                            Case 567
                                bRetorno = Registra_Ocor("Usuário " & sUsuario & " Autorizou Realização de Trocas -  Orçamento : " & sNroVenda.Trim & " .", _oData.DToST(PegaData, False), ProPublicas.sCodLoja, sFlgTipo, sCodigo, sUsuario, oComando.Connection)
                            Case 562
                                bRetorno = Registra_Ocor("Usuário " & sUsuario & " Autorizou Uso Tabela F2 Atendimento. Orçamento : " & sNroVenda.Trim & " .", _oData.DToST(PegaData, False), ProPublicas.sCodLoja, sFlgTipo, sCodigo, sUsuario, oComando.Connection)
                            Case 568 '-- LIBERAR VENDA CUSTO PLUS22779
                                bRetorno = Registra_Ocor("Usuário " & sUsuario & " Autorizou Liberar Venda Custo. Orçamento : " & sNroVenda.Trim, _oData.DToST(PegaData, False), ProPublicas.sCodLoja, sFlgTipo, sCodigo, sUsuario, oComando.Connection)
                            Case 346 'Abertura de Gaveta
                                bRetorno = Registra_Ocor("Usuário " & sUsuario & " Autorizou Abertura de Gaveta  Orçamento : " & sNroVenda.Trim, _oData.DToST(PegaData, False), ProPublicas.sCodLoja, sFlgTipo, sCodigo, sUsuario, oComando.Connection)
                            Case 341 'Cancelamento
                                bRetorno = Registra_Ocor("Usuário " & sUsuario & " Autorizou Cancelamento, Orçamento : " & sNroVenda.Trim & " .", _oData.DToST(PegaData, False), ProPublicas.sCodLoja, sFlgTipo, sCodigo, sUsuario, oComando.Connection)
                            Case 345 'Cancelamento de Item
                                bRetorno = Registra_Ocor("Usuário " & sUsuario & " Autorizou Cancelamento de Item, Orçamento : " & sNroVenda.Trim & " .", _oData.DToST(PegaData, False), ProPublicas.sCodLoja, sFlgTipo, sCodigo, sUsuario, oComando.Connection)
                            Case 344 'Devolução
                                bRetorno = Registra_Ocor("Usuário " & sUsuario & " Autorizou Devolução  Orçamento : " & sNroVenda.Trim, _oData.DToST(PegaData, False), ProPublicas.sCodLoja, sFlgTipo, sCodigo, sUsuario, oComando.Connection)
                            Case 350 'Uso Tabela F2 Check-Out
                                bRetorno = Registra_Ocor("Usuário " & sUsuario & " Autorizou Uso Tabela F2 Check-Out Orçamento : " & sNroVenda.Trim, _oData.DToST(PegaData, False), ProPublicas.sCodLoja, sFlgTipo, sCodigo, sUsuario, oComando.Connection)
                            Case 354 'Venda Sem Estoque
                                ' Only module 354 puts the ByRef product code sCodPrd into the
                                ' text.
                                bRetorno = Registra_Ocor("Usuário " & sUsuario & " Autorizou Venda Sem Estoque, Produto : " & sCodPrd & "  Orçamento : " & sNroVenda.Trim, _oData.DToST(PegaData, False), ProPublicas.sCodLoja, sFlgTipo, sCodigo, sUsuario, oComando.Connection)
                            Case Else
                                bRetorno = True
                        End Select

                        ' A failed log write warns only; Autoriza has already been set True above.
                        If bRetorno = False Then
                            MessageBox.Show("Não Foi Possível Gravar Ocorrência .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    End If

                Else
                    ' The denial message appears only when something was typed, so cancelling an
                    ' empty form stays silent.
                    If Trim(FormAutorizacao.UsuarioTextBox.Text) <> String.Empty Then
                        MessageBox.Show("Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
            ' drUsuario is reset to Nothing at the start and always taken from the form here, even
            ' when access was denied.
            drUsuario = FormAutorizacao._drUsuario

        Catch ex As Exception
            Throw New Exception("Autoriza - " & vbNewLine & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Decides whether sUsuario may abandon the sale or order. bCheck selects module 347 (checkout)
    ''' or 566 (order). If permission is missing, the user is asked, with No as default, and Yes
    ''' opens Autoriza for that module, passing sUsuario as the caixa code. In checkout mode
    ''' Autoriza therefore logs with type "K" and code sUsuario, although 347 writes no occurrence
    ''' text.
    ''' </summary>
    Public Shared Function AutorizaAbandono(ByVal bCheck As Boolean, ByVal sUsuario As String, ByVal oComando As GenericCommand, ByVal sNroVenda As String) As Boolean

        Dim smsgAutorizacao As String
        Dim sMod As String

        Try

            If bCheck Then
                smsgAutorizacao = "Caixa Não Autorizado a Abandonar Venda ."
                ' The module number is stored as text and converted back with CInt for both calls
                ' below.
                sMod = CStr(347) 'Modulo de PDV
            Else
                smsgAutorizacao = "Usuário Não Autorizado a Abandonar Orçamento ."
                sMod = CStr(566) 'Modulo de Orçamento
            End If

            ' Only the connection of oComando is used, cast to SqlConnection, so it must be a
            ' SqlClient connection.
            AutorizaAbandono = Permissao.Autoriza_Modulo_Funcao(CInt(sMod), sUsuario, ProPublicas.sCodLoja, CType(oComando.Connection, System.Data.SqlClient.SqlConnection), False, "", False)

            'Buscar Cadastro
            If Not AutorizaAbandono Then
                ' Answering No leaves the result False from the permission check.
                If MessageBox.Show(smsgAutorizacao & vbNewLine & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    AutorizaAbandono = Autoriza(CInt(sMod), bCheck, oComando, sNroVenda, sUsuario, Nothing, "", Nothing, False, False)
                End If
            End If

        Catch ex As Exception
            Throw New Exception("AutorizaAbandono - " & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Replaces the caller's dvgBkp with a new grid laid out by Desenhar and copies every cell
    ''' value row by row. The copy assumes Desenhar creates at least as many columns as
    ''' ProdutoDataGridView has; otherwise the Cells(Y) access throws.
    ''' </summary>
    Public Shared Sub Backup(ByRef dvgBkp As DataGridView, ByVal ProdutoDataGridView As DataGridView)
        Dim X, Y As Integer

        Try
            dvgBkp = New DataGridView

            'Desenha grid de Backup com as mesmas características da ProdutoDataGridView
            Desenhar(dvgBkp, True)

            For X = 0 To ProdutoDataGridView.Rows.Count - 1
                'Inclui linha no grid de BACKUP
                dvgBkp.Rows.Add()

                'Coloca valores referente da linha a inserir nas respectivas colunas
                For Y = 0 To ProdutoDataGridView.ColumnCount - 1
                    ' Only the cell values are copied; formatting and row state of the source are
                    ' not.
                    dvgBkp.Rows(X).Cells(Y).Value = ProdutoDataGridView.Rows(X).Cells(Y).Value
                Next
            Next

        Catch ex As Exception
            Throw New Exception("Backup - " & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Drives the shared clsBalanca.Balanca object. It resets it with IniciarVariaveis, sets the
    ''' scale code, description, price flag, port, configuration and terminal, then calls
    ''' BuscarPesoComTela with the product value. All three steps act on the same shared members, so
    ''' this order is required. The result is the flag returned by BuscarPesoComTela.
    ''' </summary>
    Public Shared Function BuscarPesoBalanca(sCodBalanca As String, sDscBalanca As String, sEnviarPreco As String, sPort As String, sFoxCfg As String, sTerminal As String, sValorProduto As String, Optional sExibirMsg As String = "S") As Boolean
        Dim bContinua As Boolean = False
        Try
            '
            clsBalanca.Balanca.IniciarVariaveis()
            '
            clsBalanca.Balanca._CodBalanca = sCodBalanca
            clsBalanca.Balanca._DscBalanca = sDscBalanca
            clsBalanca.Balanca._EnviarPreco = sEnviarPreco
            clsBalanca.Balanca._Port = sPort
            clsBalanca.Balanca._FoxCfg = sFoxCfg
            clsBalanca.Balanca._Terminal = sTerminal
            '
            bContinua = clsBalanca.Balanca.BuscarPesoComTela(sValorProduto)
            '
            If sExibirMsg = "S" Then
                ' A non-empty scale message is shown with an error icon whenever sExibirMsg is
                ' "S", even if the read returned True.
                If Not String.IsNullOrEmpty(clsBalanca.Balanca._Mensagem) Then
                    MessageBox.Show(clsBalanca.Balanca._Mensagem, "BuscarPesoBalanca", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("FuncoesClass-BuscarPesoBalanca: " & vbNewLine & ex.Message)
        End Try
        Return bContinua
    End Function
    ''' <summary>
    ''' Runs the ComandoClass.CadastraAdministradora SQL and returns its first row, or Nothing. sMsg
    ''' starts with the method name, is emptied on success, and has the reason appended on failure.
    ''' Exceptions are not rethrown but appended to sMsg.
    ''' </summary>
    Public Shared Function CadastraAdministradora(ByVal sDscBanco As String, ByVal sIdeTransacao As String, ByVal sCnpj As String, ByVal iNroParc As Integer, ByRef sMsg As String) As DataRow
        Dim oComando As New GenericCommand
        Dim MeuAdo As New ADOSeven.GenericSql
        '
        CadastraAdministradora = Nothing
        sMsg = "CadastraAdministradora" & vbNewLine
        Try
            '
            If ConectarLocal(oComando) Then
                '
                oComando.CommandText = ComandoClass.CadastraAdministradora(sDscBanco, sIdeTransacao, sCnpj, iNroParc)
                Dim dAdm As New DataTable
                ' AndAlso makes sure Rows(0) is read only after the query succeeded and returned
                ' at least one row.
                If MeuAdo.GenericReadSql(dAdm, oComando, "Banco", Nothing, True) AndAlso dAdm.Rows.Count > 0 Then
                    sMsg = ""
                    CadastraAdministradora = dAdm.Rows(0)
                Else
                    sMsg &= "[Banco não Localizado]"
                End If
            Else
                sMsg &= "[Erro Conexão: Banco de Dados]"
            End If
            '
        Catch ex As Exception
            CadastraAdministradora = Nothing
            sMsg &= ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Shows a connecting alert, treats an already open connection as success and otherwise opens
    ''' the local base through ProPublicas.VerDadosInicial with TipoConexao.Local. The Finally block
    ''' always stores oServerLocal in strDadosBDLocal, so a call that finds the connection already
    ''' open sets it to Nothing.
    ''' </summary>
    Public Shared Function ConectarLocal(ByRef oComando As GenericCommand) As Boolean
        Dim oServerLocal As Server = Nothing
        Dim frmShow As New FrmShowAlert
        Dim bOpen As Boolean

        Try
            With frmShow
                .lblMSG.Text = "Conectando Banco Local"
                .Show()
                Call .lblMSG.Refresh()
                Call .Refresh()
            End With

            bOpen = False
            Try
                ' Any exception while reading the state, for example a missing connection object,
                ' is treated as closed.
                bOpen = (oComando.Connection.State = ConnectionState.Open)
            Catch ex As Exception
                'Consider nothing
            End Try

            If Not bOpen Then
                bOpen = ProPublicas.VerDadosInicial(Nothing, oServerLocal, oComando.Connection, False, False, ProPublicas.sCodLoja, False, False, False, Auxiliar.TipoConexao.Local, False)
            End If

            Return bOpen
        Catch ex As Exception
            Throw New Exception("ConectarLocal" & vbNewLine & ex.Message)
        Finally
            strDadosBDLocal = oServerLocal
            ' The alert is closed on every path, including when an exception is rethrown.
            Auxiliar.FechaShow(frmShow)
        End Try
    End Function
    ''' <summary>
    ''' Returns True at once when the connection is already open, leaving bOnline as the caller
    ''' passed it. Otherwise it tries the remote base, sets bOnline to that result and, on failure,
    ''' falls back to the local base. A True return therefore does not mean the connection is
    ''' online; callers must check bOnline. Unlike ConectarLocal, the server data is not stored in
    ''' strDadosBDLocal.
    ''' </summary>
    Public Shared Function ConectarRemoto(ByRef oComando As GenericCommand, Optional ByRef bOnline As Boolean = False) As Boolean
        Dim oServerLocal As Server = Nothing
        Dim frmShow As New FrmShowAlert
        Dim sTipoBanco As String = New String(String.Empty)

        Try
            With frmShow
                .lblMSG.Text = "Verificando Banco Online"
                .Show()
                Call .lblMSG.Refresh()
                Call .Refresh()
            End With

            'PRIMEIRO VERIFICA SE JA ESTA AONLINE
            ConectarRemoto = False
            Try
                ConectarRemoto = (oComando.Connection.State = ConnectionState.Open)
            Catch ex As Exception
                'NÃO FAZ NADA
            End Try

            If Not ConectarRemoto Then

                With frmShow
                    .lblMSG.Text = "Conectando Banco Online"
                    .Show()
                    Call .lblMSG.Refresh()
                    Call .Refresh()
                End With

                ' sTipoBanco records the stage reached so the error message shows whether the
                ' remote or the local attempt failed.
                sTipoBanco = "Remoto"
                bOnline = ProPublicas.VerDadosInicial(Nothing, oServerLocal, oComando.Connection, False, False, ProPublicas.sCodLoja, False, False, False, Auxiliar.TipoConexao.Remoto, False)  ' BASES REMOTAS

                'CASO O BANCO REMOTO NÃO SEJA LIBERADO CONECTA AO LOCAL OFF-LINE
                ConectarRemoto = bOnline
                If bOnline = False Then

                    sTipoBanco = "Local"

                    With frmShow
                        .lblMSG.Text = "Conectando Banco Local (ConectarRemoto)"
                        .Show()
                        Call .lblMSG.Refresh()
                        Call .Refresh()
                    End With

                    ' oServerLocal is reset before the local attempt so remote server data is not
                    ' passed into it.
                    oServerLocal = Nothing
                    ConectarRemoto = ProPublicas.VerDadosInicial(Nothing, oServerLocal, oComando.Connection, False, False, ProPublicas.sCodLoja, False, False, False, Auxiliar.TipoConexao.Local, False)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("ConectarRemoto (" & sTipoBanco & ")" & vbNewLine & ex.Message)
        Finally
            ' The alert is closed on every path, after any of the three attempts.
            Call Auxiliar.FechaShow(frmShow)
        End Try
    End Function

End Class
