' Deletes the order loaded in drPedido when the F6 button is clicked, after the user confirms in a
' message box. An order with no invoice number is removed through DeletaPedido. An order with an
' invoice can be deleted for good, together with its invoice through DeletaNota, only by an
' administrator who agrees to it. Every other path, or a failed hard delete, falls back to setting
' the order's status to E through the shared oComando. The outcome goes to Util.Registra_Ocor, and
' the "Aguarde..." alert held in _oMsg is closed whichever way the handler exits.
Imports Conexao
Imports System.Data.SqlClient
Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    Public WithEvents VlrDescTextBox As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Shared state used here is drPedido (the current order row), oComando, _historyAdo, _oMsg and
    ''' _bAdmin. The button is disabled while the handler runs and is turned back on at the end of
    ''' each path.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Dim sMsgOk As String = String.Empty
        Dim sMsgErro As String = String.Empty
        Dim sMsgAviso As String = String.Empty
        Dim sStatus As String = String.Empty
        Dim bExecutouOk As Boolean

        Try
            ' The handler only runs while the button is enabled. Disabling it a few lines down
            ' stops a second click from starting another deletion while this one is still running.
            If F6Button.Enabled Then
                'BOTÃO EXCLUIR PEDIDO
                F6Button.Select()
                F6Button.Focus()
                F6Button.Enabled = False

                bExecutouOk = False
                ' sStatus starts as "N" and is passed into Configuracao. Its only later use is the
                ' "S" test in the failure branch, which decides whether the connection-state
                ' message boxes appear.
                sStatus = "N"
                Almevik.ProPublicas.Configuracao(Me, "Debug", "Pedido", sStatus, Almevik.ProPublicas.ConfiguracaoEnum.Leitura, String.Empty,
                                                    Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
                ' Chr(13) & Chr(10) puts the fantasy name on a second line under the order number.
                ' Button1 (Yes) is the default answer.
                If (MessageBox.Show(Me, "Confirma Exclusão do Pedido " & drPedido.Item("NRO_PEDIDO").ToString & Chr(13) & Chr(10) & drPedido.Item("DSC_FANTASIA").ToString & "?",
                                    "Atenção", MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Question,
                                    MessageBoxDefaultButton.Button1) = DialogResult.Yes) Then
                    'FECHA "Frm Alerta"
                    Auxiliares.Auxiliar.FechaShow(_oMsg)
                    ' A fresh alert is created only after any earlier one has been closed, so just
                    ' one "Aguarde..." window is open at a time.
                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.lblMSG.Text = "Aguarde..."
                    _oMsg.Show(Me)
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()

                    'Select para Verificar se Existe a Nota
                    oComando.CommandText = String.Empty
                    ' An empty NRO_NOTA means no invoice is attached. In that case a failed
                    ' DeletaPedido goes straight to the failure branch without trying the status
                    ' fallback.
                    If drPedido.Item("NRO_NOTA").ToString = String.Empty Then
                        bExecutouOk = DeletaPedido(sMsgErro)
                        If bExecutouOk Then
                            sMsgOk = sMsgErro
                        End If
                    Else
                        ' When an invoice exists and the user is not an administrator, bExecutouOk
                        ' stays False, so the status-only update below is what runs.
                        If _bAdmin Then
                            'Ao invés de Inativar GRava a Nota Como Definitivamente Deletada , Perguntando se Deve
                            'Retornar o sProduto No Estoque
                            If (MessageBox.Show(Me, "Deseja Excluir Nota do Banco De Dados ?",
                                    "Atenção", MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Question,
                                    MessageBoxDefaultButton.Button2) = DialogResult.Yes) Then

                                Dim bSim As Boolean = (MessageBox.Show(Me, "Volta Estoque De Produto ? ",
                                    "Atenção", MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Exclamation,
                                    MessageBoxDefaultButton.Button1) = DialogResult.Yes)

                                ' The order is deleted only after the invoice deletion succeeds.
                                ' Success here requires both DeletaNota and DeletaPedido to
                                ' succeed.
                                bExecutouOk = DeletaNota(bSim)
                                If bExecutouOk Then
                                    bExecutouOk = DeletaPedido(sMsgErro)
                                End If

                                ' The summary is built even when a deletion step returned False.
                                ' In that case the fallback below replaces it with the "Somente
                                ' status" version.
                                sMsgOk = " IDE_PEDIDO = " & drPedido.Item("IDE_PEDIDO").ToString & Chr(13) & Chr(10) &
                                        " Nro_Pedido = " & drPedido.Item("NRO_PEDIDO").ToString & Chr(13) & Chr(10) &
                                        " Cod_Relaciona = " & drPedido.Item("COD_RELACIONA").ToString & Chr(13) & Chr(10) &
                                        " cod_loja = " & drPedido.Item("COD_LOJA").ToString & Chr(13) & Chr(10) &
                                        " Cnpj = " & drPedido.Item("CNPJCPF").ToString & Chr(13) & Chr(10) &
                                        " Nota = " & drPedido.Item("NRO_NOTA").ToString & Chr(13) & Chr(10) &
                                        " Deletou Nota Definitivamente do Banco! "

                            Else
                                bExecutouOk = False
                            End If
                        End If
                        ' This is reached when a non-admin user acts on an invoiced order, when an
                        ' admin declines the hard delete, or when DeletaNota or DeletaPedido
                        ' fails.
                        If Not bExecutouOk Then
                            oComando.CommandText = Almevik.StringConexao.StatusPedido()
                            With oComando.Parameters
                                .Clear()
                                .AddWithValue("@STATUSPEDIDO", "E")  'Exclusão
                                .AddWithValue("@NROPEDIDO", drPedido.Item("NRO_PEDIDO").ToString)
                                ' The ID goes through ToString and then Convert.ToInt32, so "589"
                                ' becomes 589. An empty or non-numeric value throws a
                                ' FormatException, which the general Catch handles.
                                .AddWithValue("@IDEPEDIDO", Convert.ToInt32(drPedido.Item("IDE_PEDIDO").ToString))
                                .AddWithValue("@CODLOJA", drPedido.Item("COD_LOJA").ToString)
                            End With
                            bExecutouOk = _historyAdo.GenericExecSqlNonQuery(oComando, True, False, False, True)
                            sMsgOk = " IDE_PEDIDO = " & drPedido.Item("IDE_PEDIDO").ToString & Chr(13) & Chr(10) &
                                    " Nro_Pedido = " & drPedido.Item("NRO_PEDIDO").ToString & Chr(13) & Chr(10) &
                                    " Cod_Relaciona = " & drPedido.Item("COD_RELACIONA").ToString & Chr(13) & Chr(10) &
                                    " cod_loja = " & drPedido.Item("COD_LOJA").ToString & Chr(13) & Chr(10) &
                                    " Cnpj = " & drPedido.Item("CNPJCPF").ToString & Chr(13) & Chr(10) &
                                    " Nota = " & drPedido.Item("NRO_NOTA").ToString & Chr(13) & Chr(10) &
                                    " Somente status"
                        End If
                    End If
                    ' On success the summary in sMsgOk is logged. If that logging throws, a second
                    ' entry records the exception message, and the form then closes through Sair.
                    If bExecutouOk Then
                        '' Durante Teste foi Excluido o Pedido 589 e por algum , que
                        '' não consegui identificar somente Status como Excluir 'E'
                        '' o mesmo foi excluido, Por isso o Registro de Log EM
                        '' Arquivo compartilhado
                        Try
                            Util.Registra_Ocor("Pedido Deletado !" & Chr(13) & Chr(10) & "SQL: " & sMsgOk, sMsgAviso, Almevik.ProPublicas.sCodLoja,
                                                "I", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Nothing)
                        Catch ex As Exception
                            ' This retry passes a date built from the company's DTA_FATURAMENTO
                            ' where the first call passed sMsgAviso.
                            Util.Registra_Ocor("Pedido Deletado ! Erro: " & Chr(13) & Chr(10) & ex.Message & Chr(13) & Chr(10), _oData.DToST(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), False), Almevik.ProPublicas.sCodLoja,
                            "I", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Nothing)
                        End Try
                        Auxiliares.Auxiliar.FechaShow(_oMsg)
                        Sair()
                    Else
                        ' These connection-state diagnostics only appear when sStatus reads "S"
                        ' after the Configuracao call. Any exception they raise is shown and does
                        ' not stop the handler.
                        If sStatus.ToUpper = "S" Then
                            Try
                                If oComando.Connection.state = ConnectionState.Closed Then
                                    MessageBox.Show(Me, "Conexão Fechada", "VerificaConexao")
                                Else
                                    MessageBox.Show(Me, "Conexão " & oComando.Connection.state, "VerificaConexao")
                                End If
                            Catch ex As Exception
                                MessageBox.Show(Me, ex.Message, "Erro VerificaConexao")
                            End Try
                        End If

                        ' The failure log holds the current CommandText. That text is empty on the
                        ' no-invoice path and holds the StatusPedido SQL when the fallback ran.
                        Util.Registra_Ocor("Não Foi Possível Deletar Pedido - IDE_PEDIDO = " & drPedido.Item("IDE_PEDIDO").ToString & Chr(13) & Chr(10) &
                        oComando.CommandText & Chr(13) & Chr(10), _oData.DToST(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), False),
                        Almevik.ProPublicas.sCodLoja, "I", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Nothing)

                        ' A non-empty CommandText means the status update was tried and failed,
                        ' which gives the "try again later" message. An empty one means
                        ' DeletaPedido failed on an order without an invoice, which gives the
                        ' "select an order" message.
                        If oComando.CommandText <> String.Empty AndAlso
                        Not bExecutouOk Then
                            MessageBox.Show(Me, "Não Foi Possível Excluir o Pedido. Tente Novamente Mais Tarde.",
                            "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show(Me, "Por Favor Selecione um Pedido e Tente Novamente.",
                            "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
                ' This also runs when the user answers No to the first confirmation, so the button
                ' becomes usable again.
                F6Button.Enabled = True
            End If
        Catch ex As SqlException
            ' SqlException is caught before the general Exception because the first matching Catch
            ' wins. Reversing the two blocks would send SQL errors to the generic message.
            Util.Registra_Ocor("Erro sql" & Chr(13) & Chr(10) & ex.Message & Chr(13) & Chr(10) & oComando.CommandText & Chr(13) & Chr(10), _oData.DToST(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), False),
                               Almevik.ProPublicas.sCodLoja, "I", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Nothing)
            ' Error number 9002 gets its own "Mensagem De Espaço" wording. Both branches show the
            ' same fields: message, ErrorCode, Errors, LineNumber, Number and the inner exception.
            If ex.Number = 9002 Then
                MessageBox.Show(Me, "Mensagem De Espaço: " & ex.Message & Chr(13) & Chr(10) &
                    "Código Erro: " & ex.ErrorCode & Chr(13) & Chr(10) &
                    "Erro: " & ex.Errors.ToString & Chr(13) & Chr(10) &
                    "Line: " & ex.LineNumber & Chr(13) & Chr(10) &
                    "Numero: " & ex.Number & Chr(13) & Chr(10) &
                    "Exceção: " & If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), "Erro F6Button_Click SQL", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, "Mensagem: " & ex.Message & Chr(13) & Chr(10) &
                    "Código Erro: " & ex.ErrorCode & Chr(13) & Chr(10) &
                    "Erro: " & ex.Errors.ToString & Chr(13) & Chr(10) &
                    "Line: " & ex.LineNumber & Chr(13) & Chr(10) &
                    "Numero: " & ex.Number & Chr(13) & Chr(10) &
                    "Exceção: " & If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), "Erro F6Button_Click SQL", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            F6Button.Enabled = True
        Catch ex As Exception
            ' Any other exception, including the FormatException from the order ID conversion, is
            ' logged together with the last command text and shown to the user.
            Util.Registra_Ocor("Erro" & Chr(13) & Chr(10) & ex.Message & Chr(13) & Chr(10) & oComando.CommandText & Chr(13) & Chr(10), _oData.DToST(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), False),
                               Almevik.ProPublicas.sCodLoja, "I", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Nothing)
            MessageBox.Show(Me, "Mensagem: " & ex.Message, "Erro ExcluirButton_Click SQL", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F6Button.Enabled = True
        Finally
            '' FECHA "Frm Alerta"
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

End Class
