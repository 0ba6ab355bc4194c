' Switches which inputs and function-key buttons the form allows, resets cached data rows and
' field values, and writes movement and transfer records. The flag _bPrimeiro splits the screen
' into a header stage (occurrence, history, code) and an item stage (description, quantity, price
' and tax fields), and Habilita and InicializaTela both branch on it. The cached rows _drOcor,
' _drLoja and _drTrans pass the chosen occurrence, store and transfer between methods. InsertMov
' and InsertTrans index _drOcor directly, so it must be loaded before either runs; InicializaRow
' sets it back to Nothing.
Imports Conexao
Imports Almevik

Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

#Region "Variaveis"

#End Region

#Region "Metodos Privados"

    ''' <summary>
    ''' Sets the enabled state and focus for the current stage. In the item stage it also checks
    ''' whether the product grid is enabled: if it is, the form is in grid navigation and every
    ''' input is locked; if not, the item fields are open. Errors are shown here, not thrown.
    ''' </summary>
    Private Sub Habilita()
        Try
            SerieLabel.Text = String.Empty
            SerieLabel.Enabled = False
            SerieTextBox.Enabled = False
            ' Header stage: the item fields are locked while the occurrence, history and code
            ' fields are opened.
            If _bPrimeiro Then
                DescricaoTextBox.Enabled = False
                QtdeTextBox.Enabled = False
                LoteTextBox.Enabled = False

                IndiceFiscalTextBox.Enabled = False
                DespesasTextBox.Enabled = False
                BaseSTTextBox.Enabled = False

                HistoricoTextBox.Enabled = True
                ' The code field opens only once a transfer row has been loaded into _drTrans.
                If _drTrans IsNot Nothing Then
                    CodigoTextBox.Enabled = True
                Else
                    CodigoTextBox.Enabled = False
                End If

                OcorrenciaComboBox.Enabled = True
                F2Button.Enabled = False

                F12Button.Enabled = False


                OcorrenciaComboBox.Select()
            Else
                ' A disabled grid means the user is typing an item, so the item inputs open and
                ' focus moves to the description.
                If Not ProdMovDataGridView.Enabled Then
                    DescricaoTextBox.Enabled = True
                    QtdeTextBox.Enabled = True
                    ' This is only a starting value; when an occurrence row exists, the check
                    ' below replaces it.
                    LoteTextBox.Enabled = _bLote
                    PrecoTextBox.Enabled = True
                    DescontoTextBox.Enabled = True
                    AliquotaTextBox.Enabled = True
                    IndiceFiscalTextBox.Enabled = True
                    DespesasTextBox.Enabled = True
                    BaseSTTextBox.Enabled = True
                    CodigoTextBox.Enabled = False
                    HistoricoTextBox.Enabled = False
                    OcorrenciaComboBox.Enabled = False
                    DescricaoTextBox.Select()
                    F2Button.Enabled = True
                    F9Button.Enabled = True
                    F12Button.Enabled = True

                    If (_drOcor IsNot Nothing) Then
                        ' Any occurrence stock type other than "A" opens the lot field, and "A"
                        ' closes it, whatever _bLote held.
                        If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString().ToUpper() <> "A" Then
                            LoteTextBox.Enabled = True
                        Else
                            LoteTextBox.Enabled = False
                        End If
                    End If
                Else
                    DescricaoTextBox.Enabled = False
                    QtdeTextBox.Enabled = False
                    LoteTextBox.Enabled = False
                    CodigoTextBox.Enabled = False
                    HistoricoTextBox.Enabled = False
                    OcorrenciaComboBox.Enabled = False
                    PrecoTextBox.Enabled = False
                    DescontoTextBox.Enabled = False
                    AliquotaTextBox.Enabled = False
                    IndiceFiscalTextBox.Enabled = False
                    DespesasTextBox.Enabled = False
                    BaseSTTextBox.Enabled = False

                    ' While the grid has focus, F2 stays usable and F9 and F12 stay locked, so
                    ' items cannot be confirmed from this state.
                    F2Button.Enabled = True
                    F9Button.Enabled = False
                    F12Button.Enabled = False
                    ProdMovDataGridView.Select()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Habilita", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other helpers, this one rethrows errors with its name added instead of showing
    ''' them, so the caller must catch.
    ''' </summary>
    Private Sub HabilitaBotoes(bHab As Boolean)
        Try
            F6Button.Enabled = bHab
            F7Button.Enabled = bHab
        Catch ex As Exception
            Throw New Exception("Erro HabilitaBotoes" + ControlChars.NewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Drops every cached row so later lookups and Habilita start from an empty selection. Note
    ''' that CodigoTextBox then disables on the next header-stage Habilita.
    ''' </summary>
    Private Sub InicializaRow()
        Try
            _drOcor = Nothing
            _drClien = Nothing
            _drLoja = Nothing
            _drTrans = Nothing
            _drNota = Nothing
            _drProduto = Nothing

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InicializaRow", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the fields of the current stage. In the item stage it blanks the item inputs before
    ''' the next item. In the header stage it blanks the header and locks the price fields.
    ''' </summary>
    Private Sub InicializaTela()
        Try
            If _bPrimeiro = False Then
                DescricaoTextBox.Text = String.Empty
                ' Numeric fields are seeded with a comma-decimal zero and then formatted:
                ' quantities use ProPublicas.iCasasQtd places, price uses iCasasVlr, and discount,
                ' rate and expenses use 2.
                QtdeTextBox.Text = "0,000"
                Auxiliares.FormatVal.Valor(Nothing, QtdeTextBox.Text, , ProPublicas.iCasasQtd)
                LoteTextBox.Text = String.Empty
                PrecoTextBox.Text = "0,000"
                Auxiliares.FormatVal.Valor(Nothing, PrecoTextBox, True, ProPublicas.iCasasVlr)
                DescontoTextBox.Text = "0,000"
                Auxiliares.FormatVal.Valor(Nothing, DescontoTextBox, True, 2)
                AliquotaTextBox.Text = "0,000"
                Auxiliares.FormatVal.Valor(Nothing, AliquotaTextBox, True, 2)
                IndiceFiscalTextBox.Text = String.Empty

                DespesasTextBox.Text = "0,000"
                Auxiliares.FormatVal.Valor(Nothing, DespesasTextBox, True, 2)

                ' The stock label is reset to zero formatted with the quantity decimal places, for
                ' example "0,000" when iCasasQtd is 3.
                EstoqueLabel.Text = Auxiliares.Publicas.objAUX.FormatDec("0", ProPublicas.iCasasQtd, True)
                DescricaoTextBox.Select()
            Else
                OcorrenciaComboBox.Text = String.Empty
                MovimentoLabel.Text = String.Empty
                HistoricoTextBox.Text = String.Empty
                CodigoTextBox.Text = String.Empty
                SerieTextBox.Text = String.Empty
                DescricaoLabel.Text = String.Empty

                ' Price, discount, rate, fiscal index and expenses are locked, so a new header
                ' starts with them closed until Habilita opens the item stage.
                PrecoTextBox.Enabled = False
                DescontoTextBox.Enabled = False
                AliquotaTextBox.Enabled = False
                IndiceFiscalTextBox.Enabled = False
                DespesasTextBox.Enabled = False

                OcorrenciaComboBox.Select()
                OperacaoTextBox.Text = "0,000"
                QtdeTextBox.Text = "0,000"
                Auxiliares.FormatVal.Valor(Nothing, QtdeTextBox.Text, , ProPublicas.iCasasQtd)
                Auxiliares.FormatVal.Valor(Nothing, OperacaoTextBox, True, ProPublicas.iCasasVlr)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InicializaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the save to a routine chosen by the occurrence's FLAG_OPERACAO: "T" goes to transfer
    ''' handling, "D" to MovDev, and any other value to MovComun with bClearLote. Returns False when
    ''' the chosen routine fails or an exception is shown.
    ''' </summary>
    Private Function InsertMov(bClearLote As Boolean) As Boolean
        Dim sNroTransLoja As String = New String("")
        Dim sNro As String = New String("")
        Dim bResposta As Boolean

        Try
            bResposta = True

            Select Case _drOcor("FLAG_OPERACAO").ToString().ToUpper()
                Case "T"
                    bResposta = MovTrans()

                    ' GravaMovTrans runs only if MovTrans succeeded. It reads NRO_TRANSLOJA from
                    ' _drTrans, so _drTrans must hold a row at this point.
                    If bResposta Then
                        sNroTransLoja = _drTrans("NRO_TRANSLOJA").ToString()
                        bResposta = GravaMovTrans(sNroTransLoja)
                    End If
                Case "D"
                    bResposta = MovDev()
                Case Else
                    bResposta = MovComun(bClearLote)
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InsertMov", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bResposta = False
        End Try

        Return bResposta
    End Function

    ''' <summary>
    ''' Inserts a transfer header and then reads it back into _drTrans. Returns True only when
    ''' exactly one matching row is found. The timestamp used is returned through sDtAtual so the
    ''' caller can reuse the same value.
    ''' </summary>
    Private Function InsertTrans(ByRef sDtAtual As String) As Boolean
        Dim oDt As New DataTable
        Dim bResposta As Boolean

        Try
            bResposta = False
            ' Clearing _drTrans first means any failure below leaves it Nothing, and the method
            ' then returns False.
            _drTrans = Nothing

            sDtAtual = _oData.DToST(Util.PegaData())
            _oComando.CommandText = StringConexao.InsertTrans
            With _oComando.Parameters
                .Clear()

                ' The stock type decides the layout. "E" and "P" keep this store as origin and the
                ' selected store as destination. "S" swaps the two. Each type fills only its own
                ' date and user pair and sends DBNull for the other two pairs.
                Select Case _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString().ToUpper
                    Case "E"
                        .AddWithValue("@CODLOJAORIGEM", _sLoja)
                        .AddWithValue("@CODLOJADESTINO", _drLoja("COD_LOJA"))
                        .AddWithValue("@DTAPEDIDO", DBNull.Value)
                        .AddWithValue("@DTAATENDIDO", DBNull.Value)
                        .AddWithValue("@DTARECEBIDO", sDtAtual)
                        .AddWithValue("@CODUSUARIOPEDIDO", DBNull.Value)
                        .AddWithValue("@CODUSUARIOATENDIDO", DBNull.Value)
                        .AddWithValue("@CODUSUARIORECEBIDO", ProPublicas.sUser)
                    Case "P"
                        .AddWithValue("@CODLOJAORIGEM", _sLoja)
                        .AddWithValue("@CODLOJADESTINO", _drLoja("COD_LOJA"))
                        .AddWithValue("@DTAPEDIDO", sDtAtual)
                        .AddWithValue("@DTAATENDIDO", DBNull.Value)
                        .AddWithValue("@DTARECEBIDO", DBNull.Value)
                        .AddWithValue("@CODUSUARIOPEDIDO", ProPublicas.sUser)
                        .AddWithValue("@CODUSUARIOATENDIDO", DBNull.Value)
                        .AddWithValue("@CODUSUARIORECEBIDO", DBNull.Value)
                    Case "S"
                        .AddWithValue("@CODLOJAORIGEM", _drLoja("COD_LOJA"))
                        .AddWithValue("@CODLOJADESTINO", _sLoja)
                        .AddWithValue("@DTAPEDIDO", DBNull.Value)
                        .AddWithValue("@DTAATENDIDO", sDtAtual)
                        .AddWithValue("@DTARECEBIDO", DBNull.Value)
                        .AddWithValue("@CODUSUARIOPEDIDO", DBNull.Value)
                        .AddWithValue("@CODUSUARIOATENDIDO", ProPublicas.sUser)
                        .AddWithValue("@CODUSUARIORECEBIDO", DBNull.Value)
                End Select
                .AddWithValue("@CODENTREGADO", DBNull.Value)
                .AddWithValue("@DSCOBSERVACAO", DBNull.Value)
                .AddWithValue("@FLAGTRANSLOJA", _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString().ToUpper)
            End With

            ' The lookup runs only when the insert succeeded. The parameters are not cleared, so
            ' the filters appended below bind to the same store, date and user values just
            ' written.
            If (_oAdo.GenericExecSqlNonQuery(_oComando)) Then
                If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString().ToUpper() = "E" Then
                    _oComando.CommandText = StringConexao.Trans(True)
                    ' The trailing ORDER BY is cut off so extra conditions can be appended, then
                    ' added back at the end. The Replace only matches the exact text with its
                    ' surrounding spaces.
                    _oComando.CommandText = _oComando.CommandText.Replace(" ORDER BY DTA_PEDIDO ", "")
                    _oComando.CommandText += " And COD_LOJA_DESTINO =@CODLOJADESTINO And  DTA_RECEBIDO = @DTARECEBIDO And  COD_USUARIO_RECEBIDO = @CODUSUARIORECEBIDO "
                ElseIf _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString().ToUpper() = "P" Then
                    _oComando.CommandText = StringConexao.Trans(True)
                    _oComando.CommandText = _oComando.CommandText.Replace(" ORDER BY DTA_PEDIDO ", "")
                    _oComando.CommandText += " And COD_LOJA_DESTINO =@CODLOJADESTINO And  DTA_PEDIDO = @DTAPEDIDO And  COD_USUARIO_PEDIDO = @CODUSUARIOPEDIDO  "
                ElseIf _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString().ToUpper() = "S" Then
                    _oComando.CommandText = StringConexao.Trans(False)
                    _oComando.CommandText = _oComando.CommandText.Replace(" ORDER BY DTA_PEDIDO ", "")
                    _oComando.CommandText += " And COD_LOJA_ORIGEM = @CODLOJAORIGEM And  DTA_ATENDIDO = @DTAATENDIDO And  COD_USUARIO_ATENDIDO = @CODUSUARIOATENDIDO "
                End If
                _oComando.CommandText += " ORDER BY DTA_PEDIDO "
                If (_oAdo.GenericReadSql(oDt, _oComando, "Transferencia")) Then
                    ' Zero rows, or more than one row with the same store, timestamp and user,
                    ' leave _drTrans Nothing, so the method reports failure rather than guessing
                    ' which row is correct.
                    If oDt.Rows.Count = 1 Then
                        _drTrans = oDt.Rows(0)
                    End If
                End If
            End If

            bResposta = _drTrans IsNot Nothing

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InsertTrans", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bResposta
    End Function

#End Region

End Class
