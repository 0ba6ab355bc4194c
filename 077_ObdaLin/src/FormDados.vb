' Lets the user pick data categories in DadosCheckedListBox and clears their date markers in
' TB_DOWN for the current store, or sets the NFE flag. F12, by button or key, runs the flow: extra
' confirmations for NFE numbering and stock, logging of each authorization through Registra_Ocor,
' then opening the connection with ProPublicas.VerDadosInicial. It then builds and runs one
' UPDATE, logs it and closes the form. F9 only closes the form. The shared
' GenericCommand.GenericConnection is handed to each ProPublicas call through a local and written
' back, and it is disconnected in every exit path of the F12 flow.
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports Conexao
Imports Conexao.Util
Imports Integracao.Rotinas
Imports Almevik
Imports Auxiliares
Imports Integracao

Public Class FormDados
    ''' <summary>
    ''' Runs the UPDATE built in F12Button_Click; GenericExecSqlNonQuery's Boolean result decides
    ''' whether the form logs and closes.
    ''' </summary>
    Private _oAdo As New GenericSql
    ''' <summary>
    ''' Reused command whose CommandText is rebuilt from scratch on every F12 run, so no SET clause
    ''' from an earlier run survives.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' Replaced by a new instance on each F12 run before being passed to VerDadosInicial, so each
    ''' run starts from a fresh object.
    ''' </summary>
    Private _strGeral As New Util.Server

    ''' <summary>
    ''' Values are used directly as item indexes into DadosCheckedListBox (BANCO = 0 through REDUCAO
    ''' = 26), so the list items must stay in exactly this order; an index beyond the list's item
    ''' count throws and ends up in the generic error box.
    ''' </summary>
    Public Enum Dados
        BANCO
        CEP
        CLIENTE
        CODIGO_ALTERNATIVO
        CONFIGURACAO
        CONTROLADO
        CREDIARIO
        CURVA
        DADOS_BANCO
        EMPRESA
        ESTOQUE
        FABRICANTE
        GRUPO_COMISSAO_LINHA
        IMPOSTO
        LINHA_BLOQUEADA
        LOTE
        NUMERO_NFE
        PRODUTO_BASICO
        PRODUTO_DETALHE
        PRODUTO_ESTOQUE
        PRODUTO_KIT
        PRODUTO_RELACIONA
        PROMOCAO
        TABELAS_AUXILIARES
        USUARIO
        FCP
        REDUCAO
    End Enum

    ''' <summary>
    ''' The Enabled test also guards the keyboard path, which calls this handler directly and would
    ''' otherwise bypass a disabled button.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Me.Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        ' Holds the user's answers first and is then overwritten by the VerDadosInicial result,
        ' which alone decides whether the update runs.
        Dim lExec As Boolean = False
        Dim oDtr As Object
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False

                ' Both questions must be answered Yes; declining either one aborts the whole run,
                ' not just the NFE item. The Finally block still runs on Exit Sub and disconnects.
                If DadosCheckedListBox.GetItemChecked(Dados.NUMERO_NFE) Then
                    lExec = MessageBox.Show(Me, "Atualiza Números de Notas Fiscais Eletrônicas ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.Yes
                    If lExec Then lExec = MessageBox.Show(Me, "Esta Função Somente Deve ser Realizada se a Numeração das Notas Estiver Danificada! Confirma?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.Yes
                    If lExec Then
                        Registra_Ocor("Usuário Autorizou a Descida dos Números das Notas Fiscal Eletrônica.", _oData.DToST(PegaData(), False), ProPublicas.sCodLoja, "S", ProPublicas.sCodLoja, ProPublicas.sUser, Nothing)
                    Else
                        F12Button.Enabled = True
                        Exit Sub
                    End If
                End If

                ' Unlike the NFE case, declining here only unchecks the stock item and the run
                ' continues with the other checked categories.
                If DadosCheckedListBox.GetItemChecked(Dados.PRODUTO_ESTOQUE) Then
                    lExec = MessageBox.Show(Me, "Antes de Descer o Estoque Certifique Que Não Tenha Pendências. Continue?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.Yes
                    If Not lExec Then
                        DadosCheckedListBox.SetItemChecked(Dados.PRODUTO_ESTOQUE, False)
                    Else
                        Registra_Ocor("Usuário Autorizou a Descida De Estoque.", _oData.DToST(PegaData(), False), ProPublicas.sCodLoja, "S", ProPublicas.sCodLoja, ProPublicas.sUser, Nothing)
                    End If
                End If

                _strGeral = New Util.Server
                ' The shared connection goes into VerDadosInicial through oDtr, and whatever oDtr
                ' holds afterwards becomes the shared connection again.
                oDtr = GenericCommand.GenericConnection
                ' When this returns False, nothing is updated and the form stays open with F12
                ' re-enabled.
                lExec = ProPublicas.VerDadosInicial(Me, _strGeral, oDtr, False, False, ProPublicas.sCodLoja, True, False, False, 1, False)
                GenericCommand.GenericConnection = oDtr

                If lExec Then

                    _oComando.Connection = GenericCommand.GenericConnection
                    ' The SET list is appended to one checked item at a time, in this fixed order
                    ' rather than the enum's order.
                    _oComando.CommandText = " UPDATE TB_DOWN SET " & vbNewLine

                    ' A comma is added only if an assignment is already present, detected by
                    ' finding "DTA_" or "FLG_" in the text, so the first assignment gets none.
                    ' With CEP and CLIENTE checked the text becomes "UPDATE TB_DOWN SET", DTA_CEP
                    ' = NULL , DTA_CLIENTE = NULL. The test works only because "UPDATE TB_DOWN
                    ' SET" itself contains neither substring.
                    If DadosCheckedListBox.GetItemChecked(Dados.CEP) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_CEP = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.CLIENTE) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_CLIENTE = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.LINHA_BLOQUEADA) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_DBCLILH = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.USUARIO) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_DBUSER = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.EMPRESA) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_EMPBAS = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.ESTOQUE) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_ESTOQUE = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.FABRICANTE) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_FORBAS = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.PRODUTO_BASICO) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_PRDBAS = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.CODIGO_ALTERNATIVO) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_PRDCOD = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.PRODUTO_DETALHE) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_PRDDET = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.PRODUTO_ESTOQUE) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_PRDEST = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.PRODUTO_KIT) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_PRDKIT = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.CONFIGURACAO) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_CONFIGURACAO = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.CONTROLADO) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_PRDPSI = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.PRODUTO_RELACIONA) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_PRDREL = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.LOTE) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_PRDVENC = NULL "
                    End If

                    ' The only item that sets a flag instead of nulling a date column; it is
                    ' reached only after the two NFE confirmations were accepted.
                    If DadosCheckedListBox.GetItemChecked(Dados.NUMERO_NFE) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " FLG_NFE = 'S' "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.PROMOCAO) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_PROMOCAO = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.CURVA) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_TABABC = NULL "
                    End If

                    ' Column names do not follow the enum names here, for example BANCO maps to
                    ' DTA_TABADM; keep the pairs matched when adding items.
                    If DadosCheckedListBox.GetItemChecked(Dados.BANCO) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_TABADM = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.DADOS_BANCO) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_TABCTBCO = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.TABELAS_AUXILIARES) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_TABDIV = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.CREDIARIO) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_TABPARC = NULL "
                    End If
                    If DadosCheckedListBox.GetItemChecked(Dados.GRUPO_COMISSAO_LINHA) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_VENCOM = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.IMPOSTO) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_IMPOSTO = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.FCP) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_FCP = NULL "
                    End If

                    If DadosCheckedListBox.GetItemChecked(Dados.REDUCAO) Then
                        If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then _oComando.CommandText &= ", "
                        _oComando.CommandText &= " DTA_REDUCAO = NULL "
                    End If

                    ' The same substring test doubles as the "anything selected?" check. With
                    ' nothing checked, no SQL is sent and the form just closes.
                    If _oComando.CommandText.IndexOf("DTA_") >= 0 OrElse _oComando.CommandText.IndexOf("FLG_") >= 0 Then
                        ' The store code is embedded as a literal with single quotes doubled, so a
                        ' code like A'B becomes 'A''B' and the update touches only the current
                        ' store's TB_DOWN rows.
                        _oComando.CommandText &= " WHERE " & vbNewLine & " COD_LOJA = '" & Replace(ProPublicas.sCodLoja, "'", "''") & "' " & vbNewLine
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                            Registra_Ocor("Limpa Dados => " & _oComando.CommandText, _oData.DToST(PegaData(), False), ProPublicas.sCodLoja, "S", ProPublicas.sCodLoja, ProPublicas.sUser, Nothing)
                            Me.Sair()
                        End If
                    Else
                        Me.Sair()
                    End If
                End If
                ' Also reached when VerDadosInicial returned False, so the user can retry.
                F12Button.Enabled = True
            End If
        Catch ex As SqlException
            MessageBox.Show(Me, "Mensagem: " & ex.Message & vbNewLine & "Numero: " & ex.Number, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        Finally
            ' Runs after every path, including the NFE abort and a failed VerDadosInicial,
            ' disconnecting through the same local round-trip used for connecting.
            oDtr = GenericCommand.GenericConnection
            ProPublicas.DesconectarBase(oDtr)
            GenericCommand.GenericConnection = oDtr
        End Try
    End Sub

    ''' <summary>
    ''' Shared exit path for F9 and a finished F12 run; an error raised while closing is shown
    ''' instead of propagating into the caller.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Routes F9 and F12 to the button handlers with the form as sender; neither handler reads
    ''' sender, and their Enabled checks keep a key press from starting a second run while one is
    ''' active.
    ''' </summary>
    Private Sub FormDados_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    Me.F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    Me.F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDados_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
