' Partial form class that fills lookup combo boxes from the database, owner-draws combo items,
' opens a connection, searches for a client and lists a client's open orders. Every query goes
' through the shared _oComando object, and Conectar points its Connection at the shared
' GenericConnection. The client found by CoPesquisar is kept in TorneRia.publica.oCliDataRow.
' DepFimFuncao and encomenda read that same row afterwards, so a search normally comes before
' them. CoPesquisar enables or disables the F-key buttons according to the client's type, blocked
' status and debt, and DepFimFuncao later re-enables them.
Imports System.Windows.Forms.ComboBox
Imports Auxiliares.clsEnumeradores
Imports Auxiliares.Auxiliar
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Conexao
Imports Almevik
Imports System.Data.SqlClient
Partial Public Class FormCli010
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs five lookup queries in turn and appends each row's trimmed description to its combo. A
    ''' blank item is then added after the rows, so the user can clear a choice. The blank is added
    ''' even when a query returns nothing, and then it is the combo's only item.
    ''' </summary>
    Public Sub CarregaCombo()
        Try
            Dim dtTable = New DataTable
            ' The same command object is reused for every lookup, and only CommandText changes
            ' between queries.
            _oComando.CommandText = TorneRia.ComandoTxt.UF()

            If _oADO.GenericReadSql(dtTable, _oComando, "UF") AndAlso dtTable.Rows.Count > 0 Then
                For i As Integer = 0 To dtTable.Rows.Count - 1
                    ufComboBox.Items.Add(dtTable.Rows(i)("DSC_UF").ToString.Trim)
                Next
            End If
            ufComboBox.Items.Add("")

            dtTable = New DataTable
            _oComando.CommandText = TorneRia.ComandoTxt.Grupo()

            If _oADO.GenericReadSql(dtTable, _oComando, "TB_GRUPO") AndAlso dtTable.Rows.Count > 0 Then
                For i As Integer = 0 To dtTable.Rows.Count - 1
                    grupoComboBox.Items.Add(dtTable.Rows(i)("DSC_GRUPO").ToString.Trim)
                Next
            End If
            grupoComboBox.Items.Add("")

            dtTable = New DataTable
            _oComando.CommandText = TorneRia.ComandoTxt.Setor()

            If _oADO.GenericReadSql(dtTable, _oComando, "TB_SETOR") AndAlso dtTable.Rows.Count > 0 Then
                For i As Integer = 0 To dtTable.Rows.Count - 1
                    setorComboBox.Items.Add(dtTable.Rows(i)("DSC_SETOR").ToString.Trim)
                Next
            End If
            setorComboBox.Items.Add("")

            dtTable = New DataTable
            _oComando.CommandText = TorneRia.ComandoTxt.Tipo_Documento()

            If _oADO.GenericReadSql(dtTable, _oComando, "TB_SETOR") AndAlso dtTable.Rows.Count > 0 Then
                For i As Integer = 0 To dtTable.Rows.Count - 1
                    tpDocComboBox.Items.Add(dtTable.Rows(i)("DSC_TIPO_DOCUMENTO").ToString.Trim)
                Next
            End If
            tpDocComboBox.Items.Add("")

            ' This test always passes, because the blank item was added just above, so the default
            ' document type query always runs.
            If tpDocComboBox.Items.Count > 0 Then
                dtTable = New DataTable
                ' The overload with "2" fetches a single document type, and the first returned
                ' row's description becomes the combo's displayed text as the default choice.
                _oComando.CommandText = TorneRia.ComandoTxt.Tipo_Documento("2")

                If _oADO.GenericReadSql(dtTable, _oComando, "Documento") AndAlso dtTable.Rows.Count > 0 Then
                    tpDocComboBox.Text = dtTable.Rows(0)("DSC_TIPO_DOCUMENTO").ToString

                End If
            End If

            dtTable = New DataTable
            _oComando.CommandText = TorneRia.ComandoTxt.Tipo_Contato()

            If _oADO.GenericReadSql(dtTable, _oComando, "TB_TIPO_CONTATO") AndAlso dtTable.Rows.Count > 0 Then
                For i As Integer = 0 To dtTable.Rows.Count - 1
                    tpContComboBox.Items.Add(dtTable.Rows(i)("DSC_TIPO_CONTATO").ToString.Trim)
                Next
            End If
            tpContComboBox.Items.Add("")
        Catch ex As Exception
            ' The original exception is wrapped, with the method name prefixed to its message, so
            ' the caller can tell which loader failed.
            Throw New Exception("CarregaCombo" + ControlChars.NewLine + ex.Message)
        End Try

    End Sub

    Public Sub CarregaComboBoxOff()
        ' Fills ComboBoxFlagindIEDest from the enumindIEDest enumeration through the shared
        ' helper, so unlike CarregaCombo it needs no database query.
        Auxiliares.clsEnum.BindWithEnum(Of enumindIEDest)(ComboBoxFlagindIEDest, CType(-99, enumindIEDest), 1, " "c)
    End Sub


    ''' <summary>
    ''' Owner-draw handler for combo items. The selected item gets a LightSeaGreen background, other
    ''' items get the control's back colour, and the text is drawn in the fore colour.
    ''' </summary>
    Private Sub ComboBoxDrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)

        Try

            e.DrawBackground()

            ' WinForms passes a negative Index when there is no item to draw, so only the
            ' background and focus rectangle are painted then.
            If e.Index >= 0 Then
                Dim sBrush As Brush
                Dim bBrush As Brush = New SolidBrush(e.ForeColor)

                If e.State.HasFlag(DrawItemState.Selected) Then
                    sBrush = New SolidBrush(Color.LightSeaGreen)
                Else
                    sBrush = New SolidBrush(e.BackColor)
                End If

                e.Graphics.FillRectangle(sBrush, e.Bounds)
                ' sender is typed Object, so Items is resolved by late binding at run time and
                ' works for any control exposing an Items collection.
                e.Graphics.DrawString(sender.Items(e.Index).ToString(), e.Font, bBrush, e.Bounds, StringFormat.GenericDefault)

                sBrush.Dispose()
                bBrush.Dispose()

            End If
            e.DrawFocusRectangle()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ComboBoxDrawItem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Tries the online database when bOnline is True and falls back to the local one. sOnline
    ''' reports the outcome: "0" means online, "1" means local, and "2" means no connection at all.
    ''' On "2" bOnline is left unchanged.
    ''' </summary>
    Private Function Conectar(ByRef bOnline As Boolean, ByRef sOnline As String) As Boolean
        Dim objAux As Object
        Dim oBanco As Conexao.Util.Server
        ' Starting from False means a call with bOnline False goes straight to the local
        ' connection.
        Conectar = False
        Try

            ' Lets the form repaint before the blocking connect, so the alert window appears.
            Application.DoEvents()
            Me.Refresh()
            If bOnline Then
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Conectando Banco Online"
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                Try
                    ' The current shared connection is handed to VerDadosInicial, and whatever it
                    ' leaves in objAux is stored back as the shared connection.
                    objAux = Conexao.GenericCommand.GenericConnection
                    Conectar = Almevik.ProPublicas.VerDadosInicial(Me, oBanco, objAux, False, False, Almevik.ProPublicas.sCodLoja, False, False, False, Auxiliares.Auxiliar.TipoConexao.OnLine, False)
                    Conexao.GenericCommand.GenericConnection = objAux
                    _tpConexao = Auxiliares.Auxiliar.TipoConexao.OnLine
                    _oMsg.Close()
                Catch ex As Exception
                    ' Any online failure is swallowed here, so control falls through to the local
                    ' attempt.
                    Conectar = False
                    _oMsg.Close()
                End Try


            End If

            If Not Conectar Then
                Application.DoEvents()
                Me.Refresh()
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Conectando Banco Local"
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                oBanco = Nothing
                objAux = Conexao.GenericCommand.GenericConnection
                Conectar = Almevik.ProPublicas.VerDadosInicial(Me, oBanco, objAux, False, False, Almevik.ProPublicas.sCodLoja, False, False, False, Auxiliares.Auxiliar.TipoConexao.OffLine, False)
                Conexao.GenericCommand.GenericConnection = objAux
                _tpConexao = Auxiliares.Auxiliar.TipoConexao.OffLine
                _oMsg.Close()

                If Conectar Then
                    bOnline = False
                    sOnline = "1"
                Else
                    sOnline = "2"
                End If
            Else
                bOnline = True
                sOnline = "0"
            End If

            ' The command is bound to the shared connection even when both attempts failed.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection


        Catch ex As Exception
            Throw New Exception("Conectar" + ControlChars.NewLine + ex.Message)

        Finally
            ' Closes the last alert also when the local attempt throws before its own Close call
            ' runs.
            FechaShow(_oMsg)

        End Try

    End Function
    ''' <summary>
    ''' Looks up a client by pesquisastring and reports the results through ByRef flags.
    ''' encontrouBoolean tells whether a client was found, bfaz tells whether the sale may proceed,
    ''' and pesquisar tells whether the search finished successfully. When no client is found, bfaz
    ''' and pesquisar keep the values the caller passed in.
    ''' </summary>
    Public Sub CoPesquisar(ByRef encontrouBoolean As Boolean, ByRef pesquisastring As String,
      ByRef i As Integer, ByRef bfaz As Boolean,
      ByRef pesquisar As Boolean)


        Dim mensagem As Boolean

        Try

            mensagem = False
            encontrouBoolean = TorneRia.Diversos.PesquisaCliente(Me, pesquisastring, TorneRia.publica.oCliDataRow, GenericCommand.GenericConnection, codClienteString, i, String.Empty, False)

            If encontrouBoolean Then
                ' The found row is loaded into the structure and shown on the form. Its code is
                ' saved globally so that later steps use the same client.
                oPub.StructureManager("I", "C", TorneRia.publica.oCliDataRow)
                PreencheForm(TorneRia.publica.oCliDataRow, "C")
                TorneRia.publica.sCodCliente = TorneRia.publica.oCliDataRow("COD_CLIENTE")
                bfaz = True
                ' Company clients skip the blocked-status and debt checks and go straight to F12,
                ' with F8 enabled.
                If TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = tipoClienteEnum.ClienteEmpresa Then
                    pesquisar = True
                    f8Button.Enabled = True
                    f12Button.Focus()
                Else
                    ' A blocked client ("B") needs user authorization, and the debt check below
                    ' runs only when that authorization succeeds.
                    If TorneRia.publica.oCliDataRow("STATUS_CLIENTE") = "B" Then
                        bfaz = TorneRia.Publicas.AutorizarClienteBloqueado(Almevik.ProPublicas.sUser, Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"), False)
                    End If

                    If bfaz AndAlso TorneRia.publica.oDadosCli.cliDebito > 0 Then

                        ' DBNull due dates become Nothing and missing grace days become 0 before
                        ' the due-date check.
                        bfaz = TorneRia.publica.VerVencimento(TorneRia.publica.sCodCliente, TorneRia.Publicas.GetValueDBNull(TorneRia.publica.oCliDataRow("DTA_VENCIMENTO"), Nothing),
                                                                   TorneRia.Publicas.GetValueDBNull(TorneRia.publica.oCliDataRow("DIAS_CARENCIA"), 0),
                                                                   Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"),
                                                                   True,
                                                                   Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, Nothing)

                    End If
                    If bfaz Then
                        F6Button.Enabled = True
                        f8Button.Enabled = True
                        clienteTextBox.Enabled = False
                        HabilitaDesabilitaCampo(False)

                        ' Convenio, Empregado and Filial clients must enter a dependent next, so
                        ' F12 stays disabled until DepFimFuncao re-enables it.
                        If TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = tipoClienteEnum.Convenio Or
                TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = tipoClienteEnum.Empregado Or
                TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = tipoClienteEnum.Filial Then
                            f12Button.Enabled = False
                            dependTextBox.Enabled = True
                            dependTextBox.Focus()
                        Else
                            f7Button.Enabled = True
                            HabilitaDesabilitaCampo(True)
                            dependTextBox.Enabled = False
                            f12Button.Focus()
                        End If
                        pesquisar = True
                    Else
                        ' A refused client cancels the operation instead of enabling the sale
                        ' buttons.
                        cancelaOperacao(False)
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CoPesquisa", MessageBoxButtons.OK, MessageBoxIcon.Error)
            mensagem = True
        Finally
            ' Unless an error was already shown, the form is refilled from the current client row.
            ' When the search found nothing, that row may still hold the previous client.
            If Not mensagem Then
                If TorneRia.publica.oCliDataRow IsNot Nothing Then PreencheForm(TorneRia.publica.oCliDataRow, "C")
            End If
        End Try


    End Sub


    ''' <summary>
    ''' Finishes the dependent step started by CoPesquisar and re-enables the buttons it had
    ''' disabled. It reads oCliDataRow, so an earlier search must have loaded a client, or the
    ''' indexing fails and the error is shown.
    ''' </summary>
    Private Sub DepFimFuncao(ByVal bCadastro As Boolean)

        Try

            dependTextBox.Enabled = False
            ' F3 is enabled for every client type except Empregado.
            If TorneRia.publica.oCliDataRow("cod_tipo_cliente") <> tipoClienteEnum.Empregado Then f3Button.Enabled = True

            ' F5 is enabled only when the company's COD_RAMO is "M" and the client is not a
            ' Filial, ClienteEmpresa or Dependente.
            If Not Auxiliares.Publicas.drEmpresa Is Nothing AndAlso
                Auxiliares.Publicas.drEmpresa("COD_RAMO").ToString.ToUpper = "M" AndAlso
                  TorneRia.publica.oCliDataRow("cod_tipo_cliente") <> tipoClienteEnum.Filial AndAlso
                   TorneRia.publica.oCliDataRow("cod_tipo_cliente") <> tipoClienteEnum.ClienteEmpresa AndAlso
                    TorneRia.publica.oCliDataRow("cod_tipo_cliente") <> tipoClienteEnum.Dependente Then

                f5Button.Enabled = True

            End If
            f7Button.Enabled = True
            f8Button.Enabled = True
            f12Button.Enabled = True

            If bCadastro Then HabilitaDesabilitaCampo(True)
            f12Button.Focus()
            f12Button.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DepFimFuncao", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub


    ''' <summary>
    ''' Lists the store's open ("A") orders, filtered by the current client when one is loaded. Only
    ''' orders that still have a pending quantity are kept, and they are shown in a browse window
    ''' owned by wTela.
    ''' </summary>
    Private Sub encomenda(ByVal wTela As IWin32Window)

        Dim dttbl As New DataTable
        Dim dtbProduto As New DataTable
        Dim sDsc_Produto As String
        Dim sQtnEstoque As String
        Dim iQtaPendente As Integer = 0

        Dim oBrowser As New Auxiliares.browseForm
        Try

            ' The Boolean argument adds the client filter to the query text, and @CODCLIENTE is
            ' added under the same condition so the parameters match the text.
            _oComando.CommandText = TorneRia.ComandoTxt.Encomendas(Not TorneRia.publica.oCliDataRow Is Nothing)

            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                .AddWithValue("@STSENCOMENDA", "A")
                If Not TorneRia.publica.oCliDataRow Is Nothing Then .AddWithValue("@CODCLIENTE", TorneRia.publica.oCliDataRow("COD_CLIENTE"))
            End With

            If _oADO.GenericReadSql(dttbl, _oComando, "ENCOMENDA") AndAlso dttbl.Rows.Count > 0 Then
                For i = 0 To dttbl.Rows.Count - 1
                    sQtnEstoque = String.Empty
                    sDsc_Produto = String.Empty
                    iQtaPendente = 0

                    sDsc_Produto = dttbl.Rows(i)("DSC_PRODUTO").ToString
                    sQtnEstoque = dttbl.Rows(i)("QTA_ESTOQUE")

                    Try
                        ' Pending equals ordered minus delivered. For example, 10 ordered and 4
                        ' delivered gives 6, so the row is kept, while 5 and 5 gives 0, so it is
                        ' skipped. A null or non-numeric quantity makes the conversion throw and
                        ' counts as 0.
                        iQtaPendente = Convert.ToInt32(dttbl.Rows(i)("QTD_ENCOMENDA"))
                        iQtaPendente -= Convert.ToInt32(dttbl.Rows(i)("QTD_ENTREGA"))
                    Catch ex As Exception
                        iQtaPendente = 0
                    End Try

                    If iQtaPendente > 0 Then
                        ' Columns are created on the first qualifying row. When no order
                        ' qualifies, the table stays empty and no window opens.
                        If dtbProduto.Columns.Count = 0 Then
                            dtbProduto = New DataTable

                            dtbProduto.Columns.Add("cd_prd")
                            dtbProduto.Columns.Add("cd_cli")
                            dtbProduto.Columns.Add("qt_enc")
                            dtbProduto.Columns.Add("dt_enc")
                            dtbProduto.Columns.Add("st_reg")
                            dtbProduto.Columns.Add("nr_ped")
                            dtbProduto.Columns.Add("qt_aten")
                            dtbProduto.Columns.Add("ds_obs")
                            dtbProduto.Columns.Add("qt_entr")
                            dtbProduto.Columns.Add("cd_user")
                            dtbProduto.Columns.Add("nr_vda")
                            dtbProduto.Columns.Add("vl_vda")
                            dtbProduto.Columns.Add("dt_prev")
                            dtbProduto.Columns.Add("dt_emis")
                            dtbProduto.Columns.Add("dt_entr")
                            dtbProduto.Columns.Add("ds_prd")
                            dtbProduto.Columns.Add("qt_est")
                            dtbProduto.Columns.Add("qt_pen")
                        End If


                        ' Values follow the column order above. The order date is formatted
                        ' through _oData.DToC, and the last three values are the description,
                        ' stock and pending quantity computed in this loop.
                        dtbProduto.Rows.Add(dttbl.Rows(i)("COD_PRODUTO"), dttbl.Rows(i)("COD_CLIENTE"),
                                   dttbl.Rows(i)("QTD_ENCOMENDA"), _oData.DToC(dttbl.Rows(i)("DTA_ENCOMENDA")),
                                   dttbl.Rows(i)("STS_ENCOMENDA"), dttbl.Rows(i)("NRO_PEDIDO"),
                                   dttbl.Rows(i)("QTD_ATENDIDO"), dttbl.Rows(i)("DSC_OBSERVACAO"), dttbl.Rows(i)("QTD_ENTREGA"),
                                   dttbl.Rows(i)("COD_USUARIO"), dttbl.Rows(i)("NRO_VENDA"), dttbl.Rows(i)("VLR_VENDA"),
                                   dttbl.Rows(i)("DTA_PREVISTO"), dttbl.Rows(i)("DTA_EMISSAO"), dttbl.Rows(i)("DTA_ENTREGA"),
                                    sDsc_Produto, sQtnEstoque, iQtaPendente.ToString)

                    End If


                Next

                If dtbProduto.Rows.Count > 0 Then
                    oBrowser.BrowseTable(wTela, dtbProduto, "Encomenda", "A")
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Encomenda", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
