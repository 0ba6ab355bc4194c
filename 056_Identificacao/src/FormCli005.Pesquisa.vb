' Looks up a customer, fills the form and decides whether the sale may go on, then finishes the
' dependent step and lists open orders. CoPesquisar loads the found record into the shared row
' TorneRia.publica.oCliDataRow. It then checks client type, blocked status and overdue debt, and
' sets buttons and focus from the outcome. DepFimFuncao and encomenda both read that same shared
' row, so they depend on what the last search left there. encomenda builds a grid of order items
' that still have a quantity to deliver and shows it in a browse window.
Imports System.Data.SqlClient
Imports TorneRia.Publicas
Imports TorneRia.Diversos

Partial Public Class FormCli005
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Results go back through ByRef. encontrouBoolean says whether a customer was found, bfaz
    ''' whether the customer may proceed, and pesquisar is set True when the search ends in a usable
    ''' state.
    ''' </summary>
    Public Sub CoPesquisar(ByRef encontrouBoolean As Boolean, ByRef pesquisastring As String, ByRef i As Integer, ByRef bfaz As Boolean, ByRef pesquisar As Boolean)
        '// procura registros conforme campos digitados
        Dim bRetFun As Boolean
        ' Becomes True only in the Catch, so the Finally block skips refilling the form after an
        ' error.
        bRetFun = False
        Try
            Dim bPesqDeletado As Boolean = False
            ' The found record is placed in the shared oCliDataRow, which every later step here
            ' and the other methods read.
            encontrouBoolean = PesquisaCliente(Me, pesquisastring, TorneRia.publica.oCliDataRow, Conexao.GenericCommand.GenericConnection, codClienteString, i, String.Empty, bPesqDeletado)
            If encontrouBoolean Then
                oPub.StructureManager("I"c, "C"c, TorneRia.publica.oCliDataRow)
                PreencheForm(TorneRia.publica.oCliDataRow, "C"c)
                TorneRia.publica.sCodCliente = CType(TorneRia.publica.oCliDataRow("COD_CLIENTE"), String)
                bfaz = True
                ' Customers of the diversos type skip the blocked and debt checks, and bfaz stays
                ' True.
                If TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.diversos Then
                    pesquisar = True
                    Me.f8button.Enabled = True
                    Me.f12button.Focus()
                Else
                    If TorneRia.publica.oCliDataRow("STATUS_CLIENTE") = "B" Then
                        ' A customer with status "B" continues only if AutorizarClienteBloqueado
                        ' returns True. A False result reaches cancelaOperacao below.
                        bfaz = TorneRia.Publicas.AutorizarClienteBloqueado(Almevik.ProPublicas.sUser, CStr(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), False)
                    End If

                    ' The due-date check runs only while still allowed and only when cliDebito is
                    ' positive. Null DTA_VENCIMENTO and DIAS_CARENCIA are replaced by Nothing and
                    ' 0 through GetValueDBNull.
                    If (bfaz) AndAlso (TorneRia.publica.oDadosCli.cliDebito > 0) Then
                        bfaz = Me.oPub.VerVencimento(TorneRia.publica.sCodCliente, CDate(TorneRia.Publicas.GetValueDBNull(TorneRia.publica.oCliDataRow("DTA_VENCIMENTO"), Nothing)), CType(TorneRia.Publicas.GetValueDBNull(TorneRia.publica.oCliDataRow("DIAS_CARENCIA"), 0), Integer), CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), True, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, Nothing)
                    End If

                    If bfaz Then
                        Me.F6Button.Enabled = True
                        Me.f8Button.Enabled = True
                        Me.clienteTextBox.Enabled = False
                        Me.HabilitaDesabilitaCampo(False)
                        ' Credito, CredMutuario and ValePres customers still have the dependent
                        ' field to fill. F12 is turned off and focus moves there, and F12 stays
                        ' off until something such as DepFimFuncao turns it back on.
                        If TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.Credito Or TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.CredMutuario Or TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.ValePres Then
                            '// pular para o campo matricula, fichário ou dependente
                            Me.f12button.Enabled = False
                            Me.dependTextBox.Enabled = True
                            Me.dependTextBox.Focus()
                        Else
                            Me.f7Button.Enabled = True
                            Me.HabilitaDesabilitaCampo(True)
                            Me.dependTextBox.Enabled = False
                            Me.f12button.Focus()
                        End If
                        pesquisar = True
                    Else
                        Me.cancelaOperacao(False)
                    End If
                End If
            End If
        Catch ex As Exception
            ' The error is reported here and not passed on. bfaz is forced False so the caller
            ' treats the customer as not allowed.
            MessageBox.Show(Me, ex.Message, "Erro CoPesquisa", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bfaz = False
            bRetFun = True
        Finally
            ' Also runs when no customer was found, so the form then shows whatever row the shared
            ' field still holds, if any.
            If (bRetFun = False) Then
                If TorneRia.publica.oCliDataRow IsNot Nothing Then
                    PreencheForm(TorneRia.publica.oCliDataRow, "C"c)
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Ends the dependent step. The field is closed and function keys are enabled by client type
    ''' and company data, then focus moves to F12.
    ''' </summary>
    Private Sub DepFimFuncao(ByVal bCadastro As Boolean)
        Try
            Me.dependTextBox.Enabled = False
            ' F3 is available for every client type except CredMutuario.
            If TorneRia.publica.oCliDataRow("cod_tipo_cliente") <> Auxiliares.Auxiliar.tipoClienteEnum.CredMutuario Then
                Me.f3Button.Enabled = True
            End If
            ' F5 needs a loaded company row whose COD_RAMO is "M" in either case. The client type
            ' must also not be ValePres, diversos or Convenio.
            If (Not Auxiliares.Publicas.drEmpresa Is Nothing) AndAlso (Auxiliares.Publicas.drEmpresa("COD_RAMO").ToString.ToUpper() = "M") _
               AndAlso (TorneRia.publica.oCliDataRow("cod_tipo_cliente") <> Auxiliares.Auxiliar.tipoClienteEnum.ValePres) _
               AndAlso (TorneRia.publica.oCliDataRow("cod_tipo_cliente") <> Auxiliares.Auxiliar.tipoClienteEnum.diversos) _
               AndAlso (TorneRia.publica.oCliDataRow("cod_tipo_cliente") <> Auxiliares.Auxiliar.tipoClienteEnum.Convenio) Then
                Me.f5Button.Enabled = True
            End If

            Me.f7Button.Enabled = True
            Me.f8Button.Enabled = True
            Me.f12Button.Enabled = True
            ' Fields are re-enabled only when the caller passes bCadastro.
            If bCadastro Then
                Me.HabilitaDesabilitaCampo(True)
            End If
            Me.f12Button.Focus()
            Me.f12Button.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DepFimFuncao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the store's open orders in a browse window, limited to the loaded customer when there
    ''' is one.
    ''' </summary>
    Private Sub encomenda(ByVal wTela As System.Windows.Forms.IWin32Window)
        ' lista todos os produtos da encomenda
        Dim dt As New DataTable
        Dim dtmostra As New DataTable
        Dim estoque As String
        Dim descProduto As String
        Dim nQtdPedido As Integer = 0
        Dim bret As Boolean
        Dim oBrowse As Auxiliares.browseForm

        oBrowse = New Auxiliares.browseForm
        Try
            ' The query text depends on whether a customer row is loaded. @CODCLIENTE is added
            ' under the same test, so the parameters match the chosen text.
            Me._oComando.CommandText = TorneRia.ComandoTxt.Encomendas((Not TorneRia.publica.oCliDataRow Is Nothing))
            With Me._oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                .AddWithValue("@STSENCOMENDA", "A")
                If Not TorneRia.publica.oCliDataRow Is Nothing Then
                    .AddWithValue("@CODCLIENTE", TorneRia.publica.oCliDataRow("COD_CLIENTE"))
                End If
            End With
            ' Rows are read into dt; a False result or zero rows ends the method with nothing
            ' shown.
            bret = Me._oADO.GenericReadSql(dt, Me._oComando, "ENCOMENDA", Nothing, True)
            If (bret) AndAlso (dt.Rows.Count > 0) Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    estoque = String.Empty
                    descProduto = String.Empty
                    nQtdPedido = 0
                    descProduto = dt.Rows(i)("DSC_PRODUTO").ToString
                    estoque = dt.Rows(i)("QTA_ESTOQUE")
                    Try
                        ' Pending quantity is ordered minus delivered, so 10 ordered and 4
                        ' delivered gives 6. A null or non-numeric value makes the conversion
                        ' throw, which sets 0, and the row is then skipped.
                        nQtdPedido = Convert.ToInt32(dt.Rows(i)("QTD_ENCOMENDA"))
                        nQtdPedido = nQtdPedido - Convert.ToInt32(dt.Rows(i)("QTD_ENTREGA"))
                    Catch ex As Exception
                        ' nada
                        nQtdPedido = 0
                    End Try
                    If nQtdPedido > 0 Then
                        ' Columns are created once, on the first pending row. Their order must
                        ' match the value array added below.
                        If dtmostra.Columns.Count = 0 Then
                            dtmostra = New DataTable
                            dtmostra.Columns.Add("cd_prd")
                            dtmostra.Columns.Add("cd_cli")
                            dtmostra.Columns.Add("qt_enc")
                            dtmostra.Columns.Add("dt_enc")
                            dtmostra.Columns.Add("st_reg")
                            dtmostra.Columns.Add("nr_ped")
                            dtmostra.Columns.Add("qt_aten")
                            dtmostra.Columns.Add("ds_obs")
                            dtmostra.Columns.Add("qt_entr")
                            dtmostra.Columns.Add("cd_user")

                            dtmostra.Columns.Add("nr_vda")
                            dtmostra.Columns.Add("vl_vda")
                            dtmostra.Columns.Add("dt_prev")
                            dtmostra.Columns.Add("dt_emis")
                            dtmostra.Columns.Add("dt_entr")

                            dtmostra.Columns.Add("ds_prd")
                            dtmostra.Columns.Add("qt_est")
                            dtmostra.Columns.Add("qt_pen")
                        End If
                        ' Only DTA_ENCOMENDA is formatted, through _oData.DToC. The last three
                        ' values are the description, the stock and the computed pending quantity
                        ' as text.
                        dtmostra.Rows.Add(New Object() {dt.Rows(i)("COD_PRODUTO"), dt.Rows(i)("COD_CLIENTE"), dt.Rows(i)("QTD_ENCOMENDA"), _oData.DToC(dt.Rows(i)("DTA_ENCOMENDA")), dt.Rows(i)("STS_ENCOMENDA"), dt.Rows(i)("NRO_PEDIDO"), dt.Rows(i)("QTD_ATENDIDO"), dt.Rows(i)("DSC_OBSERVACAO"), dt.Rows(i)("QTD_ENTREGA"), dt.Rows(i)("COD_USUARIO"), dt.Rows(i)("NRO_VENDA"), dt.Rows(i)("VLR_VENDA"), dt.Rows(i)("DTA_PREVISTO"), dt.Rows(i)("DTA_EMISSAO"), dt.Rows(i)("DTA_ENTREGA"), descProduto, estoque, nQtdPedido.ToString})
                    End If
                Next
                ' If no item has a pending quantity, no window and no message appear.
                If dtmostra.Rows.Count > 0 Then
                    oBrowse.BrowseTable(wTela, dtmostra, "Encomenda", "A"c)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Encomenda", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
