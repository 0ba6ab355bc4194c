' Shows the store's stock-occurrence types in a grid and, for the row the user picks, either
' prints a fixed-width text report or generates a nota through ClassNota.Nota. On Load the shared
' command gets its connection, Desenhar builds the columns, and Preencher fills the rows in that
' column order. Enter, Space, F12 or a double-click runs verificacao, which asks for Relatório,
' Nota or Cancelar. A report goes to Relatorio, RelatorioTrans or TransMultiloja, which write a
' text file and pass it to SReport.EnvImp. A nota goes through Nota to Nota_Transferencia,
' Nota_Devolucao or Nota_Outras, each of which builds issuer, recipient, product list and header
' data for GravaNotaFiscal. Every query shares the single oComando, and the caller must set
' _drEmpresa and _sLoja before the form loads.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik

Public Class FormMovPrint
    ''' <summary>
    ''' Every query and update in the form reuses this one command. Each step overwrites
    ''' CommandText, and a step that only sets CommandText keeps whatever parameters the previous
    ''' step left in the collection.
    ''' </summary>
    Dim oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' GenericReadSql fills the given DataTable and returns a Boolean. Throughout the form, False
    ''' or zero rows is treated as "nothing found".
    ''' </summary>
    Dim oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Holds the occurrence rows that Preencher reads before copying them into the grid.
    ''' </summary>
    Dim dtOcor As New DataTable
    ''' <summary>
    ''' Date helpers used to convert DataRow dates to display text (DToC, DToHS) and to query text
    ''' (DToS, DToST, SToC).
    ''' </summary>
    Dim oData As New Auxiliares.Data
    ''' <summary>
    ''' Wait popup. The report methods replace it with a new instance, and it is closed through
    ''' Auxiliar.FechaShow or FechaShowAndNull, often again in a Finally block.
    ''' </summary>
    Dim oMsg As New Auxiliares.FrmShowAlert

    ''' <summary>
    ''' Set by the caller and not read by the code shown here.
    ''' </summary>
    Public _drPedido As DataRow
    ''' <summary>
    ''' Store row that supplies the issuer fields of every nota, the UF that decides "F" (other UF)
    ''' or "D" (same UF), and the header values of each report.
    ''' </summary>
    Public _drEmpresa As DataRow
    Public _drHis As DataRow
    Public _sLoja As String

    Dim sMsgOper As String = "Não Existe Operação Fiscal Cadastrada Para o Produto : @PRODUTO !"

    ''' <summary>
    ''' Builds four columns. Only Descricao is visible; CODIGO, FLAG_OPERACAO and
    ''' TIP_OCORRENCIA_ESTOQUE hold hidden keys that the rest of the form reads by name. Preencher
    ''' adds rows as positional arrays, so this column order must match the order of its array.
    ''' </summary>
    Private Sub Desenhar()
        Try
            With OcorDataGridView
                ' Clearing first means a repeat call rebuilds the four columns instead of adding
                ' duplicates.
                .Columns.Clear()

                .Columns.Add("Descricao", "Descrição")

                .Columns("Descricao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Descricao").Width = 250

                .Columns.Add("CODIGO", "Código")
                .Columns("CODIGO").Visible = False

                .Columns.Add("FLAG_OPERACAO", "OPERAÇÃO")
                .Columns("FLAG_OPERACAO").Visible = False

                .Columns.Add("TIP_OCORRENCIA_ESTOQUE", "TIPO")
                .Columns("TIP_OCORRENCIA_ESTOQUE").Visible = False
            End With
        Catch ex As Exception
            ' The error is only shown, not rethrown, so Load still goes on to Preencher.
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once when the form opens. The connection must be set before Preencher runs its query,
    ''' and the columns must exist before Preencher adds rows.
    ''' </summary>
    Private Sub FormImprime_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Every later query runs on this shared connection through oComando.
            oComando.Connection = Conexao.GenericCommand.GenericConnection

            Desenhar()
            Preencher()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormImprime_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Builds the issuing store from _drEmpresa and picks the nota path from the FLAG_OPERACAO of
    ''' the current grid row. "T" goes to Nota_Transferencia, "D" to Nota_Devolucao, and a null or
    ''' blank flag to Nota_Outras. Any other non-blank flag leaves the result False. Errors from the
    ''' paths come back with an "Erro Nota" prefix added.
    ''' </summary>
    Private Function Nota() As Boolean
        Dim iLin As Integer = -1
        Dim strLoja As New ClassNota.Nota.NotaCliente
        Try
            Nota = False

            ' Needs a current row. Without one, the access throws and the Catch wraps the error.
            iLin = OcorDataGridView.CurrentRow.Index

            strLoja.sCodCliente = Trim(_drEmpresa("COD_LOJA").ToString)
            strLoja.sBairro = Trim(_drEmpresa("DSC_BAIRRO").ToString)
            strLoja.sComplemento = Trim(_drEmpresa("DSC_COMPLEMENTO").ToString)
            strLoja.sDscEndereco = Trim(_drEmpresa("DSC_ENDERECO").ToString)
            strLoja.sDscEstadual = Trim(_drEmpresa("DSC_INSCRICAO_ESTADUAL").ToString)
            strLoja.sDscRazao = Trim(_drEmpresa("DSC_RAZAO_SOCIAL").ToString)
            ' E-mail, DDD and property number are not read from the store row, so they go out
            ' empty.
            strLoja.sEmail = String.Empty
            strLoja.sMunicipio = Trim(_drEmpresa("DSC_MUNICIPIO").ToString)
            strLoja.sNroCep = Trim(_drEmpresa("NRO_CEP").ToString)
            strLoja.sNroCnpj = Trim(_drEmpresa("NRO_CNPJ").ToString)
            strLoja.sNroDDD = String.Empty
            strLoja.sNroImovel = String.Empty
            strLoja.sNroTel = Trim(_drEmpresa("NRO_TELEFONE").ToString)
            strLoja.sUF = Trim(_drEmpresa("UF").ToString)

            ' The cell value is an Object, so the null test comes before the Trim. A synthetic row
            ' added by Preencher with flag "T" never gets here, because verificacao exits first
            ' for that row.
            If OcorDataGridView.Rows(iLin).Cells("FLAG_OPERACAO").Value Is System.DBNull.Value = False AndAlso Trim(OcorDataGridView.Rows(iLin).Cells("FLAG_OPERACAO").Value) <> String.Empty Then
                ' The Object cell is compared with a Char through late binding, so a cell holding
                ' the string "T" matches.
                If OcorDataGridView.Rows(iLin).Cells("FLAG_OPERACAO").Value = "T"c Then
                    Nota = Nota_Transferencia(strLoja)
                ElseIf OcorDataGridView.Rows(iLin).Cells("FLAG_OPERACAO").Value = "D"c Then
                    Nota = Nota_Devolucao(strLoja)
                End If
            Else
                ' A blank flag means a plain occurrence with no transfer or return behind it, so
                ' the user picks the recipient inside Nota_Outras.
                Nota = Nota_Outras(strLoja)
            End If
        Catch ex As Exception
            Throw New Exception("Erro Nota" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Generates a nota for a return. It finds the return record for the occurrence, confirms the
    ''' reference nota in FormReferencia, and loads the supplier as recipient. It then builds one
    ''' NotaProduto per item, with the fiscal operation and interstate values, and writes through
    ''' GravaNotaFiscal. Afterwards it updates the movement or cancels the NF-e. No return type is
    ''' declared, so the result is an Object; callers use it as a Boolean. An early exit returns the
    ''' False set at the start.
    ''' </summary>
    Private Function Nota_Devolucao(ByVal strLoja As ClassNota.Nota.NotaCliente)
        Dim dtCliente As New DataTable, dtDev As New DataTable, dtItens As New DataTable, dtOpera As New DataTable,
            drAux As DataRow = Nothing, iLin As Integer = -1, dValorBase As Decimal = Nothing
        Dim frmConsulta As New FormbrowsePrd,
            strCliente As New ClassNota.Nota.NotaCliente, sCfopRet As String = New String(""), sCodForn As String = New String(""), sIdePedido As String = New String(""),
            sTipoCliente As String = New String(""), sTipoDest As String = New String(""), sClassRet As String = New String(""), sNrNfe As String = New String(""), sTipo As String = New String(""),
            dr As DataRow = Nothing, drR As DialogResult = Nothing, sMsgNota As New Auxiliares.SMessages, frmRef As New FormReferencia, bGravaRefEntrada As Boolean,
            strDadosNota As New ClassNota.Nota.DadosNota, strTrans As New ClassNota.Nota.Transportador, lstProduto As New List(Of ClassNota.Nota.NotaProduto),
            prdNota As New ClassNota.Nota.NotaProduto
        Try
            Nota_Devolucao = False
            ' Because drR is set to OK here, the tests below take the OK branch: bGravaRefEntrada
            ' becomes True and sTipo becomes "P".
            drR = DialogResult.OK

            If drR = Windows.Forms.DialogResult.Cancel Then Return False

            iLin = OcorDataGridView.CurrentRow.Index

            If drR = DialogResult.OK Then
                bGravaRefEntrada = True
                sTipo = "P"
            ElseIf drR = DialogResult.Yes Then
                bGravaRefEntrada = False
                sTipo = "F"
            Else
                Return False
            End If

            ' Looks up return records for this store and the occurrence code in the hidden CODIGO
            ' cell. bGravaRefEntrada is passed to the query builder.
            oComando.CommandText = CommandMovimentacao.SelectDevNota(_sLoja, OcorDataGridView.Rows(iLin).Cells("CODIGO").Value, bGravaRefEntrada)
            ' With no rows the user is told so, and the function exits returning False.
            If oAdo.GenericReadSql(dtDev, oComando, "Devolucao") AndAlso dtDev.Rows.Count > 0 Then
                ' A single row is taken directly. With several rows the user chooses in
                ' BrowseTable, which can return Nothing; the dr checks below then skip all the
                ' work.
                If dtDev.Rows.Count = 1 Then
                    dr = dtDev.Rows(0)
                Else
                    dr = frmConsulta.BrowseTable(dtDev, "Devolucao", "V", , , , True, True, False)
                End If
            Else
                MessageBox.Show(Me, "Não Existe Nota Para Essa Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            If dr IsNot Nothing Then
                ' Prefills the reference form from the chosen row: electronic key, emission date,
                ' number, series, type, UF code and CNPJ/CPF.
                With frmRef._Ref
                    .sChave = dr("KEY_ELETRONICA").ToString
                    ' A null emission date leaves sDtaEmissao at its default instead of passing
                    ' DBNull to CDate.
                    If dr("DTA_EMISSAO") IsNot System.DBNull.Value Then
                        .sDtaEmissao = oData.DToC(CDate(dr("DTA_EMISSAO")))
                    End If
                    .sNota = dr("NRO_DEV").ToString
                    .sSerie = dr("NRO_SERIE").ToString
                    .sTipo = sTipo
                    .sCodUf = dr("COD_UF").ToString
                    .sCnpf = dr("CNPJCPF").ToString
                End With

                frmRef.ShowDialog(Me)
                ' If the user leaves the reference form, the function stops with False.
                If frmRef._bSair Then Exit Function
            End If

            'Onde emitir nota para fornecedor
            If dr IsNot Nothing Then
                ' With no supplier code, the user is warned and True is returned. verificacao then
                ' closes the form without showing its failure message.
                If dr("cod_fabricante") Is System.DBNull.Value Then
                    MessageBox.Show(Me, "Os Dados do Fornecedor " & dr("DSC_FANTASIA").ToString & " Não Foram Informados Corretamente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return True
                End If

                ' The supplier code is the key for the fabricante lookup. The "C" argument is
                ' passed to Almevik.StringConexao.Fabricante as is.
                sCodForn = dr("cod_fabricante")


                oComando.CommandText = Almevik.StringConexao.Fabricante(sCodForn, "C")
                dtCliente = New DataTable
                If oAdo.GenericReadSql(dtCliente, oComando, "Fabricante") AndAlso dtCliente.Rows.Count > 0 Then
                    ' The UF and the CNPJ/CPF drive the tax choices below. If either is blank, the
                    ' function stops with False.
                    If Trim(dtCliente.Rows(0)("UF").ToString) = String.Empty OrElse Trim(dtCliente.Rows(0)("CNPJCPF").ToString) = String.Empty Then
                        MessageBox.Show(Me, "Verifique os Dados do Fornecedor " & dr("DSC_FANTASIA").ToString & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                    ' The supplier becomes the recipient. sFlagCliente "F" marks it as a
                    ' fabricante, in the same way Nota_Outras marks its fabricante choice.
                    strCliente.sCodCliente = Trim(dtCliente.Rows(0)("COD_FABRICANTE").ToString)
                    strCliente.sBairro = Trim(dtCliente.Rows(0)("DSC_BAIRRO").ToString)
                    strCliente.sDscEndereco = Trim(dtCliente.Rows(0)("DSC_ENDERECO").ToString)
                    strCliente.sDscEstadual = Trim(dtCliente.Rows(0)("INSCRICAO_ESTADUAL").ToString)
                    strCliente.sDscRazao = Trim(dtCliente.Rows(0)("DSC_RAZAO").ToString)
                    strCliente.sMunicipio = Trim(dtCliente.Rows(0)("DSC_MUNICIPIO").ToString)
                    strCliente.sNroCep = Trim(dtCliente.Rows(0)("NRO_CEP").ToString)
                    strCliente.sNroDDD = Trim(dtCliente.Rows(0)("DDD_TELEFONE").ToString)
                    strCliente.sNroImovel = String.Empty
                    strCliente.sNroTel = Trim(dtCliente.Rows(0)("NRO_TELEFONE").ToString)
                    strCliente.sUF = Trim(dtCliente.Rows(0)("UF").ToString)
                    strCliente.sNroCnpj = Trim(dtCliente.Rows(0)("CNPJCPF").ToString)
                    strCliente.sFlagCliente = "F"
                End If


                'Loja Emitente
                strLoja.sBairro = Trim(_drEmpresa("DSC_BAIRRO").ToString)
                ' Copies the same store columns that Nota already set. sCodCliente is not repeated
                ' here, so it keeps the value Nota gave it.
                strLoja.sComplemento = Trim(_drEmpresa("DSC_COMPLEMENTO").ToString)
                strLoja.sDscEndereco = Trim(_drEmpresa("DSC_ENDERECO").ToString)
                strLoja.sDscEstadual = Trim(_drEmpresa("DSC_INSCRICAO_ESTADUAL").ToString)
                strLoja.sDscRazao = Trim(_drEmpresa("DSC_RAZAO_SOCIAL").ToString)
                strLoja.sEmail = String.Empty
                strLoja.sMunicipio = Trim(_drEmpresa("DSC_MUNICIPIO").ToString)
                strLoja.sNroCep = Trim(_drEmpresa("NRO_CEP").ToString)
                strLoja.sNroCnpj = Trim(_drEmpresa("NRO_CNPJ").ToString)
                strLoja.sNroDDD = String.Empty
                strLoja.sNroImovel = String.Empty
                strLoja.sNroTel = Trim(_drEmpresa("NRO_TELEFONE").ToString)
                strLoja.sUF = Trim(_drEmpresa("UF").ToString)

                ' The recipient scope comes from comparing UFs. For example, store "SP" and
                ' supplier "MG" give "F"; equal UFs give "D". The value feeds both the item query
                ' and SelectOperacao.
                sTipoCliente = String.Empty
                If strLoja.sUF <> strCliente.sUF Then
                    sTipoCliente = "F"
                Else
                    sTipoCliente = "D"
                End If


                ' A document longer than 11 characters gives "S", and an 11-character value such
                ' as an unformatted CPF gives "N". The result is sTipoDest for the operation
                ' lookup.
                If strCliente.sNroCnpj.ToString.Length > 11 Then
                    sTipoDest = "S"
                Else
                    sTipoDest = "N"
                End If

                ' The items are read with the key columns of the chosen return row plus the store
                ' code. The parameters are cleared first so that nothing from earlier steps is
                ' sent.
                oComando.CommandText = CommandMovimentacao.SelDevNotaProduto(sTipoCliente, sTipoDest, bGravaRefEntrada)
                With oComando.Parameters
                    .Clear()
                    .AddWithValue("@NROMOVIMENTACAO", dr("NRO_MOVIMENTACAO"))
                    .AddWithValue("@DTAHRANOTA", dr("DTA_HRA_NOTA"))
                    .AddWithValue("@DTAMOVIMENTACAO", dr("DTA_MOVIMENTACAO"))
                    .AddWithValue("@CODOCORRENCIAESTOQUE", dr("COD_OCORRENCIA_ESTOQUE"))
                    .AddWithValue("@CODLOJA", _sLoja)
                End With

                ' If this read fails, no nota is written and the function returns False.
                If oAdo.GenericReadSql(dtItens, oComando, "Devolucao") Then
                    prdNota = New ClassNota.Nota.NotaProduto
                    For i As Integer = 0 To dtItens.Rows.Count - 1 Step 1
                        prdNota.dCoo = Nothing
                        ' VLR_DESC is stored as a percentage here and turned into an amount
                        ' further down. dVldscPro keeps the raw value.
                        prdNota.dDesc1 = CDec(dtItens.Rows(i)("VLR_DESC"))
                        prdNota.dDesc2 = Nothing
                        prdNota.dDesc3 = Nothing
                        prdNota.dDescCx = Nothing
                        prdNota.dQtde = CDec(dtItens.Rows(i)("QTD_PEDIDO"))
                        prdNota.dQtLot = Nothing
                        prdNota.dSubs = CDec(dtItens.Rows(i)("VLR_SUBSTITUICAO"))
                        prdNota.dVldscPro = CDec(dtItens.Rows(i)("VLR_DESC"))
                        prdNota.dVlDscTv = Nothing
                        prdNota.dVlPmc = Nothing
                        ' The net value, the purchase value and the item value come from three
                        ' separate columns. The item value (VLR_ITEM) is the base for the discount
                        ' amount.
                        prdNota.dVlPro = CDec(dtItens.Rows(i)("VLR_LIQUIDO"))
                        prdNota.dVlrCpa = CDec(dtItens.Rows(i)("VLR_COMPRA"))
                        prdNota.dVlrVda = CDec(dtItens.Rows(i)("VLR_ITEM"))
                        prdNota.sCdCrm = System.DBNull.Value
                        prdNota.sCdRcta = System.DBNull.Value
                        ' The current user is recorded on each product line.
                        prdNota.sCdUsu = ProPublicas.sUser
                        prdNota.sCodBarra = dtItens.Rows(i)("COD_PRODUTO")
                        prdNota.sCodClassificacao = dtItens.Rows(i)("COD_CLASSIFICACAO")
                        prdNota.sCodProduto = dtItens.Rows(i)("COD_PRODUTO")
                        prdNota.sCodTipoProduto = dtItens.Rows(i)("COD_TIPO_PRODUTO")
                        prdNota.sDesVen = System.DBNull.Value
                        prdNota.sDscClassificacao = dtItens.Rows(i)("DSC_CLASSIFICACAO")
                        prdNota.sDscProduto = dtItens.Rows(i)("DSC_PRODUTO")
                        prdNota.sDtFab = System.DBNull.Value
                        prdNota.sDtRcta = System.DBNull.Value
                        prdNota.sDtVal = System.DBNull.Value
                        prdNota.sNroLote = System.DBNull.Value
                        prdNota.sNroVenda = System.DBNull.Value
                        prdNota.sCdUnidade = dtItens.Rows(i)("COD_UNIDADE")
                        prdNota.dDespesas = CDec(dtItens.Rows(i)("VLR_DESPESAS"))
                        ' Every item of a return goes out with operation "S", whatever the
                        ' occurrence type.
                        prdNota.sOperacao = "S"
                        ' A null FLG_CONTROLE becomes "" so that sControle is always a string.
                        prdNota.sControle = If(dtItens.Rows(i)("FLG_CONTROLE") Is System.DBNull.Value, "", dtItens.Rows(i)("FLG_CONTROLE").ToString)
                        prdNota.sCEST = dtItens.Rows(i)("DSC_CEST").ToString
                        prdNota.dBase = CDec(dtItens.Rows(i)("VLR_BASE"))
                        prdNota.dBaseRet = CDec(dtItens.Rows(i)("VLR_BASE_RETIDA"))
                        prdNota.dBaseSt = CDec(dtItens.Rows(i)("VLR_BASEST"))

                        'Tratamento de Padrão de Unidade
                        If prdNota.sCdUnidade = String.Empty Then prdNota.sCdUnidade = dtItens.Rows(i)("UNIDADE_BASICO")

                        ' Turns the percentage into an amount taken from the item value. For
                        ' example, VLR_ITEM 50 and VLR_DESC 10 give 50 * 10 / 100 = 5. A zero
                        ' discount skips the division and stays 0.
                        If prdNota.dDesc1 > 0 Then
                            prdNota.dDesc1 = (prdNota.dVlrVda * prdNota.dDesc1) / 100
                        End If

                        prdNota.dPER_REDUCAO = CDec(dtItens.Rows(i)("PER_REDUCAO"))

                        ' Finds the fiscal operation for the product's NCM (COD_CLASSIFICACAO) in
                        ' this store. The fixed arguments "S" and "D" are combined with the UF
                        ' scope and the recipient type worked out above.
                        oComando.CommandText = CommandMovimentacao.SelectOperacao(dtItens.Rows(i)("COD_CLASSIFICACAO").ToString, _sLoja, "S", "D", sTipoCliente, sTipoDest)

                        dtOpera = New DataTable
                        ' One row is used directly; several rows open BrowseTable, titled with the
                        ' product description, for the user to choose from.
                        If oAdo.GenericReadSql(dtOpera, oComando, "Operacao") AndAlso dtOpera.Rows.Count > 0 Then
                            If dtOpera.Rows.Count = 1 Then
                                drAux = dtOpera.Rows(0)
                            Else
                                drAux = frmConsulta.BrowseTable(dtOpera, "Operação Fiscal - " & dtItens.Rows(i)("DSC_PRODUTO").ToString, "W", , , , True, True, False)
                            End If

                            sCfopRet = drAux("COD_CFOP").ToString
                            ' An operation without a CFOP stops the whole nota with False, naming
                            ' the product code in the message.
                            If sCfopRet = String.Empty Then
                                MessageBox.Show(Me, sMsgOper.Replace("@PRODUTO", dtItens.Rows(i)("COD_PRODUTO")), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Return False
                            End If

                            ' Fiscal fields of the line come from the chosen operation row, not
                            ' from the item query.
                            prdNota.dVlrIpi = CDec(drAux("VLR_IPI"))
                            prdNota.sTributado = drAux("COD_TRIBUTACAO").ToString
                            prdNota.sCdOrigem = drAux("COD_ORIGEM").ToString
                            prdNota.sDscCfop = drAux("DSC_CFOP").ToString
                            prdNota.dTributacao = CDec(drAux("PER_TRIBUTACAO"))
                            prdNota.sCfop = sCfopRet
                            prdNota.sCodSituacao = drAux("COD_SITUACAO").ToString
                            prdNota.dPerSituacao = CDec(drAux("PER_SITUACAO"))

                            ' Reads the interstate rates for the recipient UF. The store here is
                            ' ProPublicas.sCodLoja, not _sLoja, and the origin rate is the
                            ' PER_TRIBUTACAO of the operation.
                            oComando.CommandText = CommandMovimentacao.InterEstadual
                            With oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                .AddWithValue("@UF", strCliente.sUF)
                                .AddWithValue("@FLGOPERACAO", "S")
                                .AddWithValue("@PERORIGEM", drAux("PER_TRIBUTACAO"))
                            End With
                            dtOpera = New DataTable
                            If oAdo.GenericReadSql(dtOpera, oComando, "TB_INTER_ESTADUAL") AndAlso dtOpera.Rows.Count > 0 Then
                                ' PER_DESTINO is the destination rate, and it also decides below
                                ' whether dInterPart is filled.
                                prdNota.dIcmsUf = CDec(dtOpera.Rows(0)("PER_DESTINO"))

                                ' Origin codes "1", "2", "3" and "8" force an interstate rate of
                                ' 4. Every other origin takes PER_INTER from the rate row.
                                If prdNota.sCdOrigem = "1" OrElse
                                      prdNota.sCdOrigem = "2" OrElse prdNota.sCdOrigem = "3" OrElse prdNota.sCdOrigem = "8" Then
                                    prdNota.dInterEst = 4
                                Else
                                    prdNota.dInterEst = CDec(dtOpera.Rows(0)("PER_INTER"))
                                End If

                                ' The base is the absolute difference of the two rates applied to
                                ' dProdUf. For example, dIcmsUf 18, dInterEst 12 and dProdUf 1000
                                ' give |180 - 120| = 60.
                                dValorBase = Math.Abs(((prdNota.dIcmsUf * prdNota.dProdUf) / 100) - ((prdNota.dInterEst * prdNota.dProdUf) / 100))

                                ' The base is split by the two integer shares. For example, a base
                                ' of 60 with PER_IORIGEM 40 and PER_IDESTINO 60 gives 24 and 36.
                                ' Convert.ToInt32 rounds fractional shares to the nearest whole
                                ' number before multiplying.
                                prdNota.dValorIcmsUf = (dValorBase * Convert.ToInt32(dtOpera.Rows(0)("PER_IORIGEM"))) / 100
                                prdNota.dValorIcmsRem = (dValorBase * Convert.ToInt32(dtOpera.Rows(0)("PER_IDESTINO"))) / 100

                                ' The destination share is recorded only when a destination rate
                                ' exists; otherwise dInterPart is 0.
                                If prdNota.dIcmsUf > 0 Then
                                    prdNota.dInterPart = Convert.ToInt32(dtOpera.Rows(0)("PER_IDESTINO"))
                                Else
                                    prdNota.dInterPart = 0
                                End If
                            End If
                        Else
                            ' With no operation found, the user can stop (the function returns
                            ' False) or continue. Continuing takes the fiscal fields from the item
                            ' row itself, including NRO_CFOP and PER_SITUACAO_MOV.
                            If MessageBox.Show(Me, sMsgOper.Replace("@PRODUTO", dtItens.Rows(i)("COD_PRODUTO")) & " Continua ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then
                                Exit Function
                            Else
                                prdNota.dVlrIpi = CDec(dtItens.Rows(i)("VLR_IPI"))
                                prdNota.sTributado = dtItens.Rows(i)("COD_TRIBUTACAO").ToString
                                prdNota.sCdOrigem = dtItens.Rows(i)("COD_ORIGEM").ToString
                                prdNota.sDscCfop = dtItens.Rows(i)("DSC_CFOP").ToString
                                prdNota.dTributacao = CDec(dtItens.Rows(i)("PER_TRIBUTACAO"))
                                prdNota.sCfop = dtItens.Rows(i)("NRO_CFOP").ToString
                                prdNota.sCodSituacao = dtItens.Rows(i)("COD_SITUACAO").ToString
                                prdNota.dPerSituacao = CDec(dtItens.Rows(i)("PER_SITUACAO_MOV"))


                                ' Same interstate calculation as the operation branch, but with
                                ' the PER_TRIBUTACAO of the item row as the origin rate.
                                oComando.CommandText = CommandMovimentacao.InterEstadual
                                With oComando.Parameters
                                    .Clear()
                                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                    .AddWithValue("@UF", strCliente.sUF)
                                    .AddWithValue("@FLGOPERACAO", "S")
                                    .AddWithValue("@PERORIGEM", dtItens.Rows(i)("PER_TRIBUTACAO"))
                                End With
                                dtOpera = New DataTable
                                If oAdo.GenericReadSql(dtOpera, oComando, "TB_INTER_ESTADUAL") AndAlso dtOpera.Rows.Count > 0 Then
                                    prdNota.dIcmsUf = CDec(dtOpera.Rows(0)("PER_DESTINO"))

                                    If prdNota.sCdOrigem = "1" OrElse
                                          prdNota.sCdOrigem = "2" OrElse prdNota.sCdOrigem = "3" OrElse prdNota.sCdOrigem = "8" Then
                                        prdNota.dInterEst = 4
                                    Else
                                        prdNota.dInterEst = CDec(dtOpera.Rows(0)("PER_INTER"))
                                    End If

                                    dValorBase = Math.Abs(((prdNota.dIcmsUf * prdNota.dProdUf) / 100) - ((prdNota.dInterEst * prdNota.dProdUf) / 100))

                                    prdNota.dValorIcmsUf = (dValorBase * Convert.ToInt32(dtOpera.Rows(0)("PER_IORIGEM"))) / 100
                                    prdNota.dValorIcmsRem = (dValorBase * Convert.ToInt32(dtOpera.Rows(0)("PER_IDESTINO"))) / 100

                                    If prdNota.dIcmsUf > 0 Then
                                        prdNota.dInterPart = Convert.ToInt32(dtOpera.Rows(0)("PER_IDESTINO"))
                                    Else
                                        prdNota.dInterPart = 0
                                    End If
                                End If
                            End If
                        End If

                        ' Only items that get through the operation step reach the list. An abort
                        ' leaves the list unused.
                        lstProduto.Add(prdNota)
                    Next

                    ' sIdePedido, sNrNfe and sClassRet are still the empty strings they were
                    ' declared with. After the write, the update step reads
                    ' strDadosNota.sIdePedido, sNroNota, sNrNfe and sData.
                    strDadosNota.sUsuario = ProPublicas.sUser
                    strDadosNota.sCodOperacao = "D"
                    strDadosNota.sIdePedido = sIdePedido
                    strDadosNota.sNroNota = String.Empty
                    strDadosNota.sNrNfe = sNrNfe
                    strDadosNota.sData = sClassRet
                    strDadosNota.sOperacao = String.Empty

                    ' The operation field ends up as the occurrence type from the grid, replacing
                    ' the empty value set just before.
                    strDadosNota.sOperacao = OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value


                    ' Each reference becomes "key|date|", with the date passed through
                    ' objDATA.CToS. An exception inside the loop is ignored, leaving the list as
                    ' far as it got.
                    If IsNothing(frmRef._strRef) = False Then
                        Try
                            strDadosNota.lstNrRef = New List(Of String)
                            For i As Integer = 0 To frmRef._strRef.Count - 1 Step 1
                                strDadosNota.lstNrRef.Add(frmRef._strRef(i).sChave & "|" & objDATA.CToS(frmRef._strRef(i).sDtaEmissao) & "|")
                            Next
                        Catch ex As Exception

                        End Try
                    End If

                    ' The header key is the first reference returned by the form.
                    strDadosNota.sChave = frmRef._strRef(0).sChave

                    strDadosNota.sNroSerie = String.Empty
                    strDadosNota.sNroModelo = String.Empty

                    ' Series and model are blanked first and then handed to Configuracao with the
                    ' CONVENIO group at store level for _sLoja.
                    ProPublicas.Configuracao(Me, "CONVENIO", "SERIE", strDadosNota.sNroSerie, ProPublicas.ConfiguracaoEnum.Loja, , _sLoja)
                    ProPublicas.Configuracao(Me, "CONVENIO", "MODELO", strDadosNota.sNroModelo, ProPublicas.ConfiguracaoEnum.Loja, , _sLoja)


                    ' The Boolean result of GravaNotaFiscal becomes the result of the function,
                    ' and it decides between updating the movement and cancelling.
                    Nota_Devolucao = ClassNota.Nota.GravaNotaFiscal(Me, strLoja, strCliente, lstProduto, strDadosNota, strTrans, Auxiliares.Auxiliar.TipoConexao.GenericConnection, , "N")

                    '** Atualizar Dados na Movimentação ********************************************
                    If Nota_Devolucao AndAlso strDadosNota.sIdePedido <> String.Empty Then
                        ' The nota number comes from sNroNota, or from the NF-e number when
                        ' sNroNota is Nothing or empty. The row is found by store and movement
                        ' number, and the nota date comes from sData.
                        oComando.Parameters.Clear()
                        If strDadosNota.sNroNota Is Nothing OrElse strDadosNota.sNroNota = String.Empty Then
                            oComando.Parameters.AddWithValue("@NRONOTA", strDadosNota.sNrNfe.Trim)
                        Else
                            oComando.Parameters.AddWithValue("@NRONOTA", strDadosNota.sNroNota.Trim)
                        End If
                        oComando.Parameters.AddWithValue("@CODLOJA", _sLoja)
                        oComando.Parameters.AddWithValue("@DTAHRANOTA", strDadosNota.sData)
                        oComando.Parameters.AddWithValue("@NROMOVIMENTACAO", dr("NRO_MOVIMENTACAO").ToString)
                        ' A blank NF-e number is stored as DBNull instead of an empty string.
                        If strDadosNota.sNrNfe IsNot Nothing AndAlso strDadosNota.sNrNfe.Trim <> String.Empty Then
                            oComando.Parameters.AddWithValue("@NRONFE", strDadosNota.sNrNfe.Trim)
                        Else
                            oComando.Parameters.AddWithValue("@NRONFE", System.DBNull.Value)
                        End If
                        oComando.CommandText = CommandMovimentacao.UpdateNotaMov
                        oAdo.GenericExecSqlNonQuery(oComando)
                    Else
                        ' This branch covers a failed write, and also a successful write whose
                        ' sIdePedido is empty. In either case CancelaNfe runs only when both the
                        ' NF-e number and the date are non-blank; it gets the operation code, the
                        ' number, the series and "O".
                        If If(strDadosNota.sNrNfe, "").Trim <> String.Empty AndAlso If(strDadosNota.sData, "").Trim <> String.Empty Then
                            ClassNota.Nota.CancelaNfe(Me, oComando.Connection, Auxiliares.Auxiliar.TipoConexao.GenericConnection, _sLoja, strDadosNota.sCodOperacao, strDadosNota.sNrNfe, strDadosNota.sNroSerie, "O")
                        End If
                    End If
                    '********************************************************************************
                End If

            End If

        Catch ex As Exception
            ' Adds the method name to the message; verificacao shows it.
            Throw New Exception("Erro Nota_devolucao" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Generates a nota for a plain occurrence. The user picks a recipient in FormPesquisa and a
    ''' date range in FormDat002. The movements of this occurrence in that range are read, and the
    ''' user chooses one or several. Every product of the chosen movements gets a NotaProduto with
    ''' its fiscal operation, and all of them go into one nota. The recipient type and the last
    ''' operation's TIP_CFOP decide whether a reference nota is asked for. Exit Try ends the work
    ''' with the default False, and Finally always closes the popup.
    ''' </summary>
    Private Function Nota_Outras(ByVal strLoja As ClassNota.Nota.NotaCliente) As Boolean
        Dim frmPesquisa As New FormPesquisa,
            strClienteNota As New ClassNota.Nota.NotaCliente,
            dtMovimentacao As New DataTable,
            dtFornec As New DataTable,
            dtMov As New DataTable,
            iLin As Integer = -1,
            frmConsulta As New FormbrowsePrd, frmConsultaUP As New Formbrowser, drAux As DataRow,
            sTipoClienteLoja As New String(""), sLote As New String(""), sVal As New String(""), sUf As New String(""), sUfLoja As New String(""),
            sChave As New String(""), sFab As New String(""), sTipoDest As New String(""), sDtInicio As New String(""), sTipoDestino As New String(""),
            strDadosNota As New ClassNota.Nota.DadosNota, strTrans As New ClassNota.Nota.Transportador,
            lstProduto As New List(Of ClassNota.Nota.NotaProduto), prdNota As New ClassNota.Nota.NotaProduto, dValorBase As Decimal, dtPecas As New DataTable,
            frmRef As New FormReferencia, frmDat As New FormDat002


        ' Closes any popup left open before the search dialog appears.
        Auxiliar.FechaShowAndNull(oMsg)

        Try

            iLin = OcorDataGridView.CurrentRow.Index

            ' The search returns _bF9, _sTipo and _drDados. Cancelling or choosing nothing shows
            ' the "select a recipient" message, and the function returns False.
            frmPesquisa.ShowDialog(Me)
            drAux = Nothing
            If frmPesquisa._bF9 = False AndAlso frmPesquisa._drDados IsNot Nothing Then
                '*** Gerar Nota **************************************************************************
                Select Case frmPesquisa._sTipo
                    ' "C" is a customer row. It is the only case that carries SUFRAMA, and
                    ' sFlagCliente "C" marks the kind of recipient for GravaNotaFiscal.
                    Case "C"
                        strClienteNota.sCodCliente = Trim(frmPesquisa._drDados("COD_CLIENTE").ToString)
                        strClienteNota.sBairro = Trim(frmPesquisa._drDados("BAIRRO").ToString)
                        strClienteNota.sDscEndereco = Trim(frmPesquisa._drDados("NOME_LOGRADOURO").ToString)
                        strClienteNota.sDscEstadual = Trim(frmPesquisa._drDados("INSC_ESTADUAL").ToString)
                        strClienteNota.sDscRazao = Trim(frmPesquisa._drDados("RAZAO_SOCIAL").ToString)
                        strClienteNota.sMunicipio = Trim(frmPesquisa._drDados("MUNICIPIO").ToString)
                        strClienteNota.sNroCep = Trim(frmPesquisa._drDados("NRO_CEP").ToString)
                        strClienteNota.sNroCnpj = Trim(frmPesquisa._drDados("CNPJ_CPF").ToString)
                        strClienteNota.sNroDDD = Trim(frmPesquisa._drDados("NRO_DDD").ToString)
                        strClienteNota.sNroImovel = Trim(frmPesquisa._drDados("NRO_IMOVEL").ToString)
                        strClienteNota.sNroTel = Trim(frmPesquisa._drDados("NRO_FONE").ToString)
                        strClienteNota.sUF = Trim(frmPesquisa._drDados("UF").ToString)
                        strClienteNota.sFlagCliente = "C"
                        strClienteNota.sCodSuframa = frmPesquisa._drDados("COD_SUFRAMA").ToString

                    ' "F" is a fabricante row. It has no property number, so that field is sent
                    ' empty.
                    Case "F"
                        strClienteNota.sCodCliente = Trim(frmPesquisa._drDados("COD_FABRICANTE").ToString)
                        strClienteNota.sBairro = Trim(frmPesquisa._drDados("DSC_BAIRRO").ToString)
                        strClienteNota.sDscEndereco = Trim(frmPesquisa._drDados("DSC_ENDERECO").ToString)
                        strClienteNota.sDscEstadual = Trim(frmPesquisa._drDados("INSCRICAO_ESTADUAL").ToString)
                        strClienteNota.sDscRazao = Trim(frmPesquisa._drDados("DSC_RAZAO").ToString)
                        strClienteNota.sMunicipio = Trim(frmPesquisa._drDados("DSC_MUNICIPIO").ToString)
                        strClienteNota.sNroCep = Trim(frmPesquisa._drDados("NRO_CEP").ToString)
                        strClienteNota.sNroCnpj = Trim(frmPesquisa._drDados("CNPJCPF").ToString)
                        strClienteNota.sNroDDD = Trim(frmPesquisa._drDados("DDD_TELEFONE").ToString)
                        strClienteNota.sNroImovel = String.Empty
                        strClienteNota.sNroTel = Trim(frmPesquisa._drDados("NRO_TELEFONE").ToString)
                        strClienteNota.sUF = Trim(frmPesquisa._drDados("UF").ToString)
                        strClienteNota.sFlagCliente = "F"

                    ' "L" is another store. Any other _sTipo leaves the recipient empty.
                    Case "L"
                        strClienteNota.sCodCliente = Trim(frmPesquisa._drDados("COD_LOJA").ToString)
                        strClienteNota.sBairro = Trim(frmPesquisa._drDados("DSC_BAIRRO").ToString)
                        strClienteNota.sDscEndereco = Trim(frmPesquisa._drDados("DSC_ENDERECO").ToString)
                        strClienteNota.sDscEstadual = Trim(frmPesquisa._drDados("DSC_INSCRICAO_ESTADUAL").ToString)
                        strClienteNota.sDscRazao = Trim(frmPesquisa._drDados("DSC_RAZAO_SOCIAL").ToString)
                        strClienteNota.sMunicipio = Trim(frmPesquisa._drDados("DSC_MUNICIPIO").ToString)
                        strClienteNota.sNroCep = Trim(frmPesquisa._drDados("NRO_CEP").ToString)
                        strClienteNota.sNroCnpj = Trim(frmPesquisa._drDados("NRO_CNPJ").ToString)
                        strClienteNota.sNroDDD = Trim(frmPesquisa._drDados("NRO_DDD").ToString)
                        strClienteNota.sNroImovel = Trim(frmPesquisa._drDados("NRO_IMOVEL").ToString)
                        strClienteNota.sNroTel = Trim(frmPesquisa._drDados("NRO_TELEFONE").ToString)
                        strClienteNota.sUF = Trim(frmPesquisa._drDados("UF").ToString)
                        strClienteNota.sFlagCliente = "L"

                End Select

                ' Popup shown while the movements are queried. It is closed before any dialog the
                ' user must answer.
                Auxiliar.IniciaShow(oMsg, "Consultando Movimentações !", Me)

                ' If the date dialog is cancelled, both dates stay empty strings and the query
                ' below still runs with them.
                frmDat.ShowDialog(Me)

                If frmDat._bF9 = False Then
                    sDtInicio = frmDat.sDtInicio
                    ' sTipoDestino holds the final date with 23:59:59 appended, so movements on
                    ' the last day are included.
                    sTipoDestino = frmDat.sDtFinal & " 23:59:59"
                End If

                With OcorDataGridView.Rows(iLin)
                    ' Movements are selected by occurrence type, occurrence code, store and the
                    ' date range.
                    oComando.CommandText = CommandMovimentacao.NotaOutros(.Cells("TIP_OCORRENCIA_ESTOQUE").Value, .Cells("CODIGO").Value, _sLoja, sDtInicio, sTipoDestino)
                End With

                If oAdo.GenericReadSql(dtMovimentacao, oComando, "Movimentacao") AndAlso dtMovimentacao.Rows.Count > 0 Then
                    Auxiliar.FechaShowAndNull(oMsg)

                    ' One movement is used directly. Several open the Formbrowser in mode "Y" with
                    ' _bF6 set, and _dtSel returns the rows the user marked; escaping leaves dtMov
                    ' empty, and the function ends with False and no message.
                    If dtMovimentacao.Rows.Count = 1 Then
                        dtMov = dtMovimentacao
                    Else
                        frmConsultaUP._objData = dtMovimentacao
                        frmConsultaUP._sTipo = "Y"
                        frmConsultaUP._bF6 = True
                        frmConsultaUP.ShowDialog(Me)

                        If frmConsultaUP._bEsc = False Then dtMov = frmConsultaUP._dtSel
                    End If

                    If dtMov.Rows.Count > 0 Then
                        For i As Integer = 0 To dtMov.Rows.Count - 1
                            ' The popup shows the movement number and date while its products are
                            ' read.
                            Auxiliar.IniciaShow(oMsg, "Consultando Movimentação " & dtMov.Rows(i)("NRO_MOVIMENTACAO") & " !" & vbNewLine & oData.DToC(CDate(dtMov.Rows(i)("DTA_MOVIMENTACAO"))), Me)

                            dtMovimentacao = New DataTable
                            ' Reads the movement's products, giving the movement number, its date
                            ' through DToST and the recipient UF.
                            oComando.CommandText = CommandMovimentacao.Produto(_sLoja, dtMov.Rows(i)("NRO_MOVIMENTACAO"), oData.DToST(CDate(dtMov.Rows(i)("DTA_MOVIMENTACAO"))), strClienteNota.sUF.ToString)
                            If oAdo.GenericReadSql(dtMovimentacao, oComando, "Produto") AndAlso dtMovimentacao.Rows.Count > 0 Then
                                For iMP As Integer = 0 To dtMovimentacao.Rows.Count - 1 Step 1
                                    Dim dr As DataRow = dtMovimentacao.Rows(iMP)

                                    ' A product without an NCM stops the whole nota: Exit Try
                                    ' jumps to Finally and the function returns False.
                                    If dr("COD_CLASSIFICACAO") Is System.DBNull.Value OrElse dr("COD_CLASSIFICACAO").ToString = String.Empty Then
                                        MessageBox.Show(Me, "Produto " & dr("COD_PRODUTO").ToString & " Sem NCM Cadastrado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Try
                                    End If
                                    dtFornec = New DataTable

                                    ' Same UF and document rules as Nota_Devolucao, repeated for
                                    ' each product; the values depend only on the store and the
                                    ' recipient.
                                    If strLoja.sUF <> strClienteNota.sUF Then
                                        sTipoClienteLoja = "F"
                                    Else
                                        sTipoClienteLoja = "D"
                                    End If

                                    If strClienteNota.sNroCnpj.ToString.Length > 11 Then
                                        sTipoDest = "S"
                                    Else
                                        sTipoDest = "N"
                                    End If

                                    ' The operation direction comes from the movement's own
                                    ' FLG_OPERACAO, together with "M" and the scope values.
                                    oComando.CommandText = CommandMovimentacao.SelectOperacao(dr("COD_CLASSIFICACAO").ToString, _sLoja, dtMov.Rows(i)("FLG_OPERACAO").ToString, "M", sTipoClienteLoja, sTipoDest)
                                    If oAdo.GenericReadSql(dtFornec, oComando, "Operacao") AndAlso dtFornec.Rows.Count > 0 Then
                                        If dtFornec.Rows.Count = 1 Then
                                            drAux = dtFornec.Rows(0)
                                        Else
                                            drAux = frmConsulta.BrowseTable(dtFornec, "Operação Fiscal", "W", , , , True, True, False)
                                        End If

                                        ' If the user closes the operation browser without
                                        ' choosing, the product is skipped with no message.
                                        If drAux IsNot Nothing Then
                                            ' A new NotaProduto per product, so each list entry
                                            ' starts with clean fields.
                                            prdNota = New ClassNota.Nota.NotaProduto
                                            prdNota.dDesc1 = CDec(dtMovimentacao.Rows(iMP)("VLR_DESC_1"))
                                            prdNota.dDesc2 = CDec(dtMovimentacao.Rows(iMP)("VLR_DESC_2"))
                                            prdNota.dDesc3 = CDec(dtMovimentacao.Rows(iMP)("VLR_DESC_3"))
                                            prdNota.dDescCx = CDec(dtMovimentacao.Rows(iMP)("VLR_DESC_CAIXA"))
                                            prdNota.dQtde = CDec(dtMovimentacao.Rows(iMP)("QTD_PEDIDO"))
                                            prdNota.dTributacao = CDec(drAux("PER_TRIBUTACAO"))

                                            ' Lot, manufacturing date and expiry date are filled
                                            ' only when the lot number is non-blank and both dates
                                            ' exist.
                                            If dtMovimentacao.Rows(iMP)("NRO_LOTE").ToString.Trim <> String.Empty AndAlso dtMovimentacao.Rows(iMP)("DTA_VENCIMENTO") IsNot DBNull.Value AndAlso dtMovimentacao.Rows(iMP)("DTA_FABRICACAO") IsNot DBNull.Value Then
                                                prdNota.sNroLote = dtMovimentacao.Rows(iMP)("NRO_LOTE")
                                                prdNota.sDtFab = oData.DToS(CDate(dtMovimentacao.Rows(iMP)("DTA_FABRICACAO")))
                                                prdNota.sDtVal = oData.DToS(CDate(dtMovimentacao.Rows(iMP)("DTA_VENCIMENTO")))
                                            End If

                                            ' Either branch sets both values to the unit purchase
                                            ' price. For example, VLR_COMPRA 120 and QTD_EMBALAGEM
                                            ' 12 give 10.
                                            If dtMov.Rows(i)("FLG_OPERACAO").ToString = "E" Then
                                                prdNota.dVlrCpa = CDec(dtMovimentacao.Rows(iMP)("VLR_COMPRA") / dtMovimentacao.Rows(iMP)("QTD_EMBALAGEM"))
                                                prdNota.dVlrVda = CDec(dtMovimentacao.Rows(iMP)("VLR_COMPRA") / dtMovimentacao.Rows(iMP)("QTD_EMBALAGEM"))
                                            Else
                                                prdNota.dVlrCpa = CDec(dtMovimentacao.Rows(iMP)("VLR_COMPRA") / dtMovimentacao.Rows(iMP)("QTD_EMBALAGEM"))
                                                prdNota.dVlrVda = CDec(dtMovimentacao.Rows(iMP)("VLR_COMPRA") / dtMovimentacao.Rows(iMP)("QTD_EMBALAGEM"))
                                            End If

                                            prdNota.sCfop = drAux("COD_CFOP")
                                            prdNota.sDscCfop = drAux("DSC_CFOP").ToString
                                            prdNota.sCodClassificacao = dtMovimentacao.Rows(iMP)("COD_CLASSIFICACAO")
                                            prdNota.sCodProduto = dtMovimentacao.Rows(iMP)("COD_PRODUTO")
                                            prdNota.sCodBarra = dtMovimentacao.Rows(iMP)("COD_PRODUTO")
                                            prdNota.sDscClassificacao = drAux("DSC_CLASSIFICACAO").ToString
                                            prdNota.sDscProduto = dtMovimentacao.Rows(iMP)("DSC_PRODUTO").ToString
                                            prdNota.sNroVenda = dtMov.Rows(i)("NRO_MOVIMENTACAO").ToString
                                            prdNota.sTributado = drAux("COD_TRIBUTACAO").ToString
                                            prdNota.dVlrIpi = CDec(drAux("VLR_IPI"))
                                            prdNota.sCodSituacao = drAux("COD_SITUACAO").ToString
                                            prdNota.sCdOrigem = drAux("COD_ORIGEM").ToString
                                            prdNota.sCdPis = drAux("COD_PIS").ToString
                                            prdNota.sCdCofins = drAux("COD_COFINS").ToString
                                            prdNota.sCdUnidade = dtMovimentacao.Rows(iMP)("COD_UNIDADE").ToString
                                            ' An empty NCM description falls back to
                                            ' "Movimentação".
                                            If prdNota.sDscClassificacao = String.Empty Then prdNota.sDscClassificacao = "Movimentação"
                                            prdNota.dDespesas = CDec(dtMovimentacao.Rows(iMP)("VLR_DESPESAS"))
                                            ' Uses the FLG_OPERACAO of the first selected movement
                                            ' for every product, whichever movement the product
                                            ' came from.
                                            prdNota.sOperacao = dtMov.Rows(0)("FLG_OPERACAO").ToString
                                            prdNota.sControle = dtMovimentacao.Rows(iMP)("FLG_CONTROLE").ToString
                                            prdNota.sCEST = dtMovimentacao.Rows(iMP)("DSC_CEST")
                                            prdNota.dPerSituacao = CDec(drAux("PER_SITUACAO"))
                                            prdNota.dPER_REDUCAO = CDec(dtMovimentacao.Rows(iMP)("PER_REDUCAO"))
                                            ' COD_MS goes into the product's ANVISA field.
                                            prdNota.scProdANVISA = dtMovimentacao.Rows(iMP)("COD_MS")

                                            ' Same interstate rate lookup and ICMS split as in
                                            ' Nota_Devolucao: origin codes "1", "2", "3" and "8"
                                            ' force 4, and the base is |(dIcmsUf - dInterEst) *
                                            ' dProdUf / 100|.
                                            oComando.CommandText = CommandMovimentacao.InterEstadual
                                            With oComando.Parameters
                                                .Clear()
                                                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                                .AddWithValue("@UF", strClienteNota.sUF)
                                                .AddWithValue("@FLGOPERACAO", "S")
                                                .AddWithValue("@PERORIGEM", drAux("PER_TRIBUTACAO"))
                                            End With
                                            dtPecas = New DataTable
                                            If oAdo.GenericReadSql(dtPecas, oComando, "TB_INTER_ESTADUAL") AndAlso dtPecas.Rows.Count > 0 Then
                                                prdNota.dIcmsUf = CDec(dtPecas.Rows(0)("PER_DESTINO"))

                                                If prdNota.sCdOrigem = "1" OrElse
                                                      prdNota.sCdOrigem = "2" OrElse prdNota.sCdOrigem = "3" OrElse prdNota.sCdOrigem = "8" Then
                                                    prdNota.dInterEst = 4
                                                Else
                                                    prdNota.dInterEst = CDec(dtPecas.Rows(0)("PER_INTER"))
                                                End If

                                                dValorBase = Math.Abs(((prdNota.dIcmsUf * prdNota.dProdUf) / 100) - ((prdNota.dInterEst * prdNota.dProdUf) / 100))

                                                prdNota.dValorIcmsUf = (dValorBase * Convert.ToInt32(dtPecas.Rows(0)("PER_IORIGEM"))) / 100
                                                prdNota.dValorIcmsRem = (dValorBase * Convert.ToInt32(dtPecas.Rows(0)("PER_IDESTINO"))) / 100

                                                If prdNota.dIcmsUf > 0 Then
                                                    prdNota.dInterPart = Convert.ToInt32(dtPecas.Rows(0)("PER_IDESTINO"))
                                                Else
                                                    prdNota.dInterPart = 0
                                                End If
                                            End If

                                            lstProduto.Add(prdNota)
                                        End If
                                    Else
                                        ' A product without any operation row stops the whole nota
                                        ' through Exit Try, and the function returns False.
                                        MessageBox.Show(Me, sMsgOper.Replace("@PRODUTO", dr("COD_PRODUTO").ToString), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Try
                                    End If
                                Next
                            Else
                                ' A movement with no products is reported, and the loop goes on to
                                ' the next movement.
                                MessageBox.Show(Me, "Não Existe Produto(s) Para Movimentação " & dtMov.Rows(i)("NRO_MOVIMENTACAO").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Next

                        Auxiliar.FechaShowAndNull(oMsg)

                        ' drAux holds the operation row of the last product handled. If its
                        ' TIP_CFOP is "D", a reference nota is required and the code is "D";
                        ' otherwise the code is "T" with no key.
                        If drAux IsNot Nothing AndAlso drAux("TIP_CFOP").ToString.Trim = "D" Then
                            frmRef.ShowDialog(Me)
                            ' Leaving the reference form ends the work with False.
                            If frmRef._bSair Then Exit Try
                            If IsNothing(frmRef._strRef) = False Then
                                Try
                                    strDadosNota.lstNrRef = New List(Of String)
                                    For i As Integer = 0 To frmRef._strRef.Count - 1 Step 1
                                        strDadosNota.lstNrRef.Add(frmRef._strRef(i).sChave & "|" & objDATA.CToS(frmRef._strRef(i).sDtaEmissao) & "|")
                                    Next
                                Catch ex As Exception

                                End Try
                            End If
                            strDadosNota.sChave = frmRef._strRef(0).sChave
                            strDadosNota.sCodOperacao = "D"
                        Else
                            strDadosNota.sCodOperacao = "T"
                            strDadosNota.sChave = String.Empty
                        End If

                        ' sLote, sVal, sFab and sChave are still the empty strings they were
                        ' declared with, so these header fields start empty.
                        strDadosNota.sUsuario = ProPublicas.sUser
                        strDadosNota.sIdePedido = sLote
                        strDadosNota.sNroSerie = String.Empty
                        strDadosNota.sNroNota = sVal
                        strDadosNota.sNroModelo = String.Empty
                        strDadosNota.sNrNfe = sFab
                        strDadosNota.sData = sChave
                        ' The header operation also comes from the first selected movement.
                        strDadosNota.sOperacao = dtMov.Rows(0)("FLG_OPERACAO").ToString

                        ProPublicas.Configuracao(Me, "CONVENIO", "SERIE", strDadosNota.sNroSerie, ProPublicas.ConfiguracaoEnum.Loja, , _sLoja)
                        ProPublicas.Configuracao(Me, "CONVENIO", "MODELO", strDadosNota.sNroModelo, ProPublicas.ConfiguracaoEnum.Loja, , _sLoja)
                        ' Lets the form repaint after the dialogs and before the long write.
                        Application.DoEvents()

                        ' One nota covers the products of every chosen movement.
                        Nota_Outras = ClassNota.Nota.GravaNotaFiscal(Me, strLoja, strClienteNota, lstProduto, strDadosNota, strTrans, Auxiliares.Auxiliar.TipoConexao.GenericConnection, , "N")
                        Application.DoEvents()

                        '** Atualizar Dados na Movimentação ********************************************
                        If Nota_Outras AndAlso strDadosNota.sNrNfe <> String.Empty AndAlso strDadosNota.sData <> String.Empty Then
                            ' After a write that returned an NF-e number and date, each chosen
                            ' movement is updated with that same number and date.
                            For i As Integer = 0 To dtMov.Rows.Count - 1 Step 1
                                oComando.Parameters.Clear()
                                oComando.Parameters.AddWithValue("@NRONOTA", strDadosNota.sNrNfe)
                                oComando.Parameters.AddWithValue("@CODLOJA", _sLoja)
                                oComando.Parameters.AddWithValue("@DTAHRANOTA", strDadosNota.sData)
                                oComando.Parameters.AddWithValue("@NROMOVIMENTACAO", dtMov.Rows(i)("NRO_MOVIMENTACAO").ToString)
                                If strDadosNota.sNrNfe IsNot Nothing AndAlso strDadosNota.sNrNfe.Trim <> String.Empty Then
                                    oComando.Parameters.AddWithValue("@NRONFE", strDadosNota.sNrNfe.Trim)
                                Else
                                    oComando.Parameters.AddWithValue("@NRONFE", System.DBNull.Value)
                                End If
                                oComando.CommandText = CommandMovimentacao.UpdateNotaMov
                                oAdo.GenericExecSqlNonQuery(oComando)
                            Next
                        ElseIf Not Nota_Outras Then
                            ' The cancellation runs only when the write failed but still left an
                            ' NF-e number and a date.
                            If If(strDadosNota.sNrNfe, "").Trim <> String.Empty AndAlso If(strDadosNota.sData, "").Trim <> String.Empty Then
                                ClassNota.Nota.CancelaNfe(Me, oComando.Connection, Auxiliares.Auxiliar.TipoConexao.GenericConnection, _sLoja, strDadosNota.sCodOperacao, strDadosNota.sNrNfe, strDadosNota.sNroSerie, "O")
                            End If
                        End If
                        '********************************************************************************
                    End If
                Else
                    ' The occurrence has no movements in the range, or the query failed.
                    MessageBox.Show(Me, "Não Existe Movimentação Para Essa Ocorrência.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(Me, "Por Favor Selecione um Destinatário.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' Adds the method name to the message. The popup is closed in Finally either way.
            Throw New Exception("Erro Nota_Outras" & vbNewLine & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Generates a nota for an inter-store transfer. It reads the open transfers of the occurrence
    ''' type and lets the user choose one. The other store becomes the recipient, and the transfer
    ''' items are read and completed with fiscal data where the CFOP is missing. It then writes
    ''' through GravaNotaFiscal and marks the transfer or cancels. The direction is the grid
    ''' TIP_OCORRENCIA_ESTOQUE: "E" or "S". With no return type declared, the result is an Object
    ''' used as a Boolean by Nota.
    ''' </summary>
    Private Function Nota_Transferencia(ByVal strLoja As ClassNota.Nota.NotaCliente)
        Dim dtTrans As New DataTable, dtProduto As New DataTable,
            drAux As DataRow = Nothing, iLin As Integer = -1, dQtd As Decimal = Nothing,
            frmConsulta As New FormbrowsePrd,
            strClienteNota As New ClassNota.Nota.NotaCliente,
            sCodCliente As New String(""), sTipoCliente As New String(""), sIdeNota As New String(""), sTipoDesc As New String(""), sTipoDest As New String(""), sUf As New String(""), sComp As New String(""),
            strDadosNota As New ClassNota.Nota.DadosNota, strTrans As New ClassNota.Nota.Transportador, lstProduto As New List(Of ClassNota.Nota.NotaProduto),
            prdNota As New ClassNota.Nota.NotaProduto
        Try
            Nota_Transferencia = False

            iLin = OcorDataGridView.CurrentRow.Index

            ' Clears what earlier queries left, because this path adds its own parameters.
            oComando.Parameters.Clear()

            ' "E" lists transfers from this store that have no entry nota yet; "S" lists transfers
            ' to _sLoja that have no nota yet. Any other type keeps the previous CommandText and
            ' adds no filter.
            If OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "E" Then
                oComando.CommandText = Almevik.StringConexao.Trans(True)
                oComando.Parameters.AddWithValue("@CODLOJAORIGEM", Almevik.ProPublicas.sCodLoja)
                sComp = " AND IDE_NOTA_ENTRADA IS NULL ORDER BY NRO_TRANSLOJA "
            ElseIf OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "S" Then
                oComando.CommandText = Almevik.StringConexao.Trans(False)
                oComando.Parameters.AddWithValue("@CODLOJADESTINO", _sLoja)
                sComp = " AND IDE_NOTA IS NULL ORDER BY NRO_TRANSLOJA "
            End If

            oComando.Parameters.AddWithValue("@CODLOJA", _sLoja)
            oComando.Parameters.AddWithValue("@FLAGTRANSLOJA", OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value)
            ' The builder's ORDER BY is removed so that the appended "AND ... ORDER BY
            ' NRO_TRANSLOJA" can extend the WHERE clause. This only works if the builder's text
            ' ends with that exact ORDER BY.
            oComando.CommandText = oComando.CommandText.Replace("ORDER BY DTA_PEDIDO", "")
            oComando.CommandText += sComp
            ' With no rows the user is told so, and True is returned, which closes the form.
            If oAdo.GenericReadSql(dtTrans, oComando, "Transferencia") AndAlso dtTrans.Rows.Count > 0 Then
                If dtTrans.Rows.Count = 1 Then
                    ' One transfer is taken directly; several open BrowseTable in mode "Q".
                    ' Nothing chosen ends the function with False and no message.
                    drAux = dtTrans.Rows(0)
                Else
                    drAux = frmConsulta.BrowseTable(dtTrans, "Transferencia", "Q", , , , True, True, False)
                End If

                If drAux IsNot Nothing Then
                    'Destinatario
                    If OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "E" Then
                        ' For "E" the destination store becomes the recipient.
                        strClienteNota.sCodCliente = Trim(drAux("COD_LOJA_DESTINO").ToString)
                        strClienteNota.sBairro = Trim(drAux("BAIRRO_DESTINO").ToString)
                        strClienteNota.sDscEndereco = Trim(drAux("ENDERECO_DESTINO").ToString)
                        strClienteNota.sDscEstadual = Trim(drAux("INSCRICAO_DESTINO").ToString)
                        strClienteNota.sDscRazao = Trim(drAux("RAZAO_DESTINO").ToString)
                        strClienteNota.sMunicipio = Trim(drAux("MUNICIPIO_DESTINO").ToString)
                        strClienteNota.sNroCep = Trim(drAux("CEP_DESTINO").ToString)
                        strClienteNota.sNroCnpj = Trim(drAux("CNPJ_DESTINO").ToString)
                        strClienteNota.sNroDDD = Trim(drAux("DDD_DESTINO").ToString)
                        strClienteNota.sNroImovel = Trim(drAux("IMOVEL_DESTINO").ToString)
                        strClienteNota.sNroTel = Trim(drAux("TELEFONE_DESTINO").ToString)
                        strClienteNota.sUF = Trim(drAux("UF_DESTINO").ToString)
                        strClienteNota.sFlagCliente = "L"


                    ElseIf OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "S" Then
                        ' For "S" the origin store becomes the recipient.
                        strClienteNota.sCodCliente = Trim(drAux("COD_LOJA_ORIGEM").ToString)
                        strClienteNota.sBairro = Trim(drAux("BAIRRO_ORIGEM").ToString)
                        strClienteNota.sDscEndereco = Trim(drAux("ENDERECO_ORIGEM").ToString)
                        strClienteNota.sDscEstadual = Trim(drAux("INSCRICAO_ORIGEM").ToString)
                        strClienteNota.sDscRazao = Trim(drAux("RAZAO_ORIGEM").ToString)
                        strClienteNota.sMunicipio = Trim(drAux("MUNICIPIO_ORIGEM").ToString)
                        strClienteNota.sNroCep = Trim(drAux("CEP_ORIGEM").ToString)
                        strClienteNota.sNroCnpj = Trim(drAux("CNPJ_ORIGEM").ToString)
                        strClienteNota.sNroDDD = Trim(drAux("DDD_ORIGEM").ToString)
                        strClienteNota.sNroImovel = Trim(drAux("IMOVEL_ORIGEM").ToString)
                        strClienteNota.sNroTel = Trim(drAux("TELEFONE_ORIGEM").ToString)
                        strClienteNota.sUF = Trim(drAux("UF_ORIGEM").ToString)
                        strClienteNota.sFlagCliente = "L"

                    End If

                    ' Compares the recipient UF with the raw store UF, which is not trimmed here,
                    ' to choose "F" or "D".
                    If strClienteNota.sUF <> _drEmpresa("UF") Then
                        sTipoDesc = "F"
                    Else
                        sTipoDesc = "D"
                    End If


                    ' Longer than 11 characters gives "S"; otherwise "N".
                    If strClienteNota.sNroCnpj.ToString.Length > 11 Then
                        sTipoDest = "S"
                    Else
                        sTipoDest = "N"
                    End If

                    ' The product query is built from the direction, the scope, the recipient type
                    ' and the UF, and is keyed by the transfer's number and dates.
                    oComando.CommandText = Almevik.StringConexao.TransLojaProd(OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value, sTipoDesc, sTipoDest, strClienteNota.sUF.ToString)
                    oComando.Parameters.Clear()
                    oComando.Parameters.AddWithValue("@NROTRANSLOJA", drAux("NRO_TRANSLOJA").ToString)
                    oComando.Parameters.AddWithValue("@DTAPEDIDO", drAux("DTA_PEDIDO"))
                    oComando.Parameters.AddWithValue("@DTARECEBIDO", drAux("DTA_RECEBIDO"))
                    oComando.Parameters.AddWithValue("@DTAATENDIDO", drAux("DTA_ATENDIDO"))
                    oComando.Parameters.AddWithValue("@CODLOJA", _sLoja)
                    oComando.Parameters.AddWithValue("@FLGMOVIMENTACAO", "T")

                    ' Picks the movement date. "E" uses DTA_ATENDIDO or else DTA_RECEBIDO, and
                    ' adds no parameter if both are null. "P" uses DTA_PEDIDO. Any other type uses
                    ' the first of pedido, atendido and recebido that is not null.
                    If OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "E" Then
                        If drAux("DTA_ATENDIDO") IsNot System.DBNull.Value Then
                            oComando.Parameters.AddWithValue("@DTAMOVIMENTACAO", drAux("DTA_ATENDIDO"))
                        ElseIf drAux("DTA_RECEBIDO") IsNot System.DBNull.Value Then
                            oComando.Parameters.AddWithValue("@DTAMOVIMENTACAO", drAux("DTA_RECEBIDO"))
                        End If

                    ElseIf OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "P" Then
                        oComando.Parameters.AddWithValue("@DTAMOVIMENTACAO", drAux("DTA_PEDIDO"))

                    Else
                        If drAux("DTA_PEDIDO") IsNot System.DBNull.Value Then
                            oComando.Parameters.AddWithValue("@DTAMOVIMENTACAO", drAux("DTA_PEDIDO"))
                        ElseIf drAux("DTA_ATENDIDO") IsNot System.DBNull.Value Then
                            oComando.Parameters.AddWithValue("@DTAMOVIMENTACAO", drAux("DTA_ATENDIDO"))
                        Else
                            oComando.Parameters.AddWithValue("@DTAMOVIMENTACAO", drAux("DTA_RECEBIDO"))
                        End If
                    End If

                    ' The header table is replaced by the product rows. drAux still points to the
                    ' chosen header row and stays readable for the number and the stores.
                    dtTrans = New DataTable

                    If oAdo.GenericReadSql(dtTrans, oComando, "Produto") AndAlso dtTrans.Rows.Count > 0 Then
                        prdNota = New ClassNota.Nota.NotaProduto
                        For i As Integer = 0 To dtTrans.Rows.Count - 1 Step 1
                            ' sCodCliente is reused to hold the product CFOP.
                            sCodCliente = dtTrans.Rows(i)("COD_CFOP").ToString

                            ' A product with no CFOP from the transfer query gets its fiscal data
                            ' from SelectDados. FLGOPERACAO "E" is used for entries and "S"
                            ' otherwise.
                            If sCodCliente = String.Empty Then
                                oComando.CommandText = CommandMovimentacao.SelectDados

                                With oComando.Parameters
                                    .Clear()
                                    .AddWithValue("@CODPRODUTO", dtTrans.Rows(i)("COD_PRODUTO").ToString)
                                    .AddWithValue("@CODLOJA", _sLoja)
                                    .AddWithValue("@FLGMOVIMENTACAO", "T")
                                    If OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "E" Then
                                        .AddWithValue("@FLGOPERACAO", "E")
                                    Else
                                        .AddWithValue("@FLGOPERACAO", "S")
                                    End If
                                End With

                                If oAdo.GenericReadSql(dtProduto, oComando, "Produto") AndAlso dtProduto.Rows.Count > 0 Then
                                    sCodCliente = dtProduto.Rows(0)("COD_CFOP").ToString

                                    ' A missing CFOP, or a missing SelectDados row, stops the
                                    ' whole nota with False and names the product description.
                                    If sCodCliente = String.Empty Then
                                        MessageBox.Show(Me, sMsgOper.Replace("@PRODUTO", dtTrans.Rows(i)("DSC_PRODUTO").ToString), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Return False
                                    End If

                                    ' The looked-up fiscal columns are written back into the
                                    ' transfer row, so the mapping below reads one source for
                                    ' every product.
                                    dtTrans.Rows(i)("COD_CFOP") = dtProduto.Rows(0)("COD_CFOP").ToString
                                    dtTrans.Rows(i)("TRIBUTACAO") = dtProduto.Rows(0)("PER_TRIBUTACAO")
                                    dtTrans.Rows(i)("COD_CLASSIFICACAO") = dtProduto.Rows(0)("COD_CLASSIFICACAO").ToString
                                    dtTrans.Rows(i)("DSC_CLASSIFICACAO") = dtProduto.Rows(0)("DSC_CLASSIFICACAO").ToString
                                    dtTrans.Rows(i)("COD_TRIBUTACAO") = dtProduto.Rows(0)("COD_TRIBUTACAO").ToString
                                    dtTrans.Rows(i)("VALOR_IPI") = dtProduto.Rows(0)("VLR_IPI")
                                    dtTrans.Rows(i)("COD_SITUACAO") = dtProduto.Rows(0)("COD_SITUACAO").ToString
                                    dtTrans.Rows(i)("COD_ORIGEM") = dtProduto.Rows(0)("COD_ORIGEM").ToString
                                    dtTrans.Rows(i)("DSC_CFOP") = dtProduto.Rows(0)("DSC_CFOP").ToString
                                Else
                                    MessageBox.Show(Me, sMsgOper.Replace("@PRODUTO", dtTrans.Rows(i)("DSC_PRODUTO").ToString), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Return False
                                End If

                            End If

                            ' The quantity is the received amount for "E" and the dispatched
                            ' amount for "S". Any other type keeps the previous dQtd.
                            If OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "E" Then
                                dQtd = dtTrans.Rows(i)("QTE_RECEBIDO")
                            ElseIf OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "S" Then
                                dQtd = dtTrans.Rows(i)("QTE_ATENDIDO")
                            End If

                            prdNota.dDesc1 = Nothing
                            prdNota.dDesc2 = Nothing
                            prdNota.dDesc3 = Nothing
                            prdNota.dDescCx = Nothing
                            prdNota.dQtde = dQtd
                            prdNota.dTributacao = CDec(dtTrans.Rows(i)("TRIBUTACAO"))
                            ' The purchase value is both the cost and the sale value of a transfer
                            ' line.
                            prdNota.dVlrCpa = CDec(dtTrans.Rows(i)("VLR_COMPRA"))
                            prdNota.dVlrVda = CDec(dtTrans.Rows(i)("VLR_COMPRA"))
                            prdNota.sCfop = sCodCliente
                            prdNota.sDscCfop = dtTrans.Rows(i)("DSC_CFOP").ToString
                            prdNota.sCodClassificacao = dtTrans.Rows(i)("COD_CLASSIFICACAO")
                            prdNota.sCodProduto = dtTrans.Rows(i)("COD_PRODUTO")
                            prdNota.sCodBarra = dtTrans.Rows(i)("COD_PRODUTO")
                            prdNota.sDscClassificacao = dtTrans.Rows(i)("DSC_CLASSIFICACAO").ToString
                            prdNota.sDscProduto = dtTrans.Rows(i)("DSC_PRODUTO").ToString
                            ' The transfer number stands in the sale-number field of each line.
                            prdNota.sNroVenda = drAux("NRO_TRANSLOJA").ToString
                            prdNota.sTributado = dtTrans.Rows(i)("COD_TRIBUTACAO").ToString
                            prdNota.dVlrIpi = CDec(dtTrans.Rows(i)("VALOR_IPI"))
                            prdNota.sCodSituacao = dtTrans.Rows(i)("COD_SITUACAO").ToString
                            prdNota.sCdOrigem = dtTrans.Rows(i)("COD_ORIGEM").ToString
                            prdNota.sCdUnidade = dtTrans.Rows(i)("COD_UNIDADE").ToString
                            ' An empty NCM description falls back to "Transferencia".
                            If prdNota.sDscClassificacao = String.Empty Then prdNota.sDscClassificacao = "Transferencia"
                            prdNota.dDespesas = CDec(dtTrans.Rows(i)("VLR_DESPESAS").ToString)
                            prdNota.sCEST = dtTrans.Rows(i)("DSC_CEST").ToString
                            prdNota.dPerSituacao = CDec(dtTrans.Rows(i)("PER_SITUACAO"))
                            prdNota.dPER_REDUCAO = CDec(dtTrans.Rows(i)("PER_REDUCAO"))
                            prdNota.scProdANVISA = dtTrans.Rows(i)("COD_MS")


                            lstProduto.Add(prdNota)
                        Next

                        ' sIdeNota is still empty, so the number, NF-e and date fields start empty
                        ' and the code is "T".
                        strDadosNota.sUsuario = ProPublicas.sUser
                        strDadosNota.sCodOperacao = "T"
                        strDadosNota.sIdePedido = sIdeNota
                        strDadosNota.sNroSerie = String.Empty
                        strDadosNota.sNroNota = String.Empty
                        strDadosNota.sNroNota = String.Empty
                        strDadosNota.sNrNfe = String.Empty
                        strDadosNota.sData = String.Empty
                        strDadosNota.sOperacao = OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value
                        strDadosNota.sChave = String.Empty

                        ProPublicas.Configuracao(Me, "CONVENIO", "SERIE", strDadosNota.sNroSerie, ProPublicas.ConfiguracaoEnum.Loja, , _sLoja)
                        ProPublicas.Configuracao(Me, "CONVENIO", "MODELO", strDadosNota.sNroModelo, ProPublicas.ConfiguracaoEnum.Loja, , _sLoja)

                        ' The Boolean result of GravaNotaFiscal becomes the result of the
                        ' function.
                        Nota_Transferencia = ClassNota.Nota.GravaNotaFiscal(Me, strLoja, strClienteNota, lstProduto, strDadosNota, strTrans, Auxiliares.Auxiliar.TipoConexao.GenericConnection, , "N")
                        '** Atualizar Dados na Transferências ******************************************
                        If Nota_Transferencia AndAlso sIdeNota <> String.Empty Then
                            ' When sIdeNota is non-empty after the write, the transfer is keyed by
                            ' number, origin, destination and type, and gets the nota identifier
                            ' and the NF-e number (DBNull when blank).
                            oComando.Parameters.Clear()
                            oComando.Parameters.AddWithValue("@IDENOTA", sIdeNota)
                            oComando.Parameters.AddWithValue("NROTRANSLOJA", drAux("NRO_TRANSLOJA").ToString)
                            oComando.Parameters.AddWithValue("@CODLOJAORIGEM", drAux("COD_LOJA_ORIGEM").ToString)
                            oComando.Parameters.AddWithValue("@CODLOJADESTINO", drAux("COD_LOJA_DESTINO").ToString)
                            oComando.Parameters.AddWithValue("@FLAGTRANSLOJA", OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value)
                            If strDadosNota.sNrNfe IsNot Nothing AndAlso strDadosNota.sNrNfe.Trim <> String.Empty Then
                                oComando.Parameters.AddWithValue("@NRONFE", strDadosNota.sNrNfe.Trim)
                            Else
                                oComando.Parameters.AddWithValue("@NRONFE", System.DBNull.Value)
                            End If

                            ' The update builder is told whether this is an entry ("E").
                            oComando.CommandText = CommandMovimentacao.UpdateTransNota(OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "E")
                            oAdo.GenericExecSqlNonQuery(oComando)
                        Else
                            ' Cancels only after a failed write that still left an NF-e number and
                            ' a date.
                            If Not Nota_Transferencia AndAlso If(strDadosNota.sNrNfe, "").Trim <> String.Empty AndAlso If(strDadosNota.sData, "").Trim <> String.Empty Then
                                ClassNota.Nota.CancelaNfe(Me, oComando.Connection, Auxiliares.Auxiliar.TipoConexao.GenericConnection, _sLoja, strDadosNota.sCodOperacao, strDadosNota.sNrNfe, strDadosNota.sNroSerie, "O")
                            End If
                        End If
                        '********************************************************************************
                    Else
                        ' The chosen transfer has no product rows.
                        MessageBox.Show(Me, "Não Foi Possível Encontrar Dados Para Nota.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show(Me, "Não Existe Dados Para Essa Operação.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return True
            End If

        Catch ex As Exception
            ' Adds the method name to the message before rethrowing it.
            Throw New Exception("Erro Nota_Transferencia" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads every occurrence type into the grid. Each object array follows the column order from
    ''' Desenhar: description, code, operation flag, type.
    ''' </summary>
    Private Sub Preencher()
        Try
            oComando.CommandText = CommandMovimentacao.Ocorrencia("")

            dtOcor = New DataTable

            ' Clears old rows so that a reload does not append duplicates.
            If OcorDataGridView.Rows.Count > 0 Then OcorDataGridView.Rows.Clear()

            If oAdo.GenericReadSql(dtOcor, oComando, "Ocorrencia") AndAlso dtOcor.Rows.Count > 0 Then
                For i As Integer = 0 To dtOcor.Rows.Count - 1 Step 1
                    OcorDataGridView.Rows.Add(New Object() {dtOcor.Rows(i)("DSC_OCORRENCIA_ESTOQUE"), dtOcor.Rows(i)("COD_OCORRENCIA_ESTOQUE"), dtOcor.Rows(i)("FLAG_OPERACAO"), dtOcor.Rows(i)("TIP_OCORRENCIA_ESTOQUE")})
                Next

                ' In multi-store mode, a synthetic row with code "TG", flag "T" and type "T" is
                ' added, and only when the query returned rows. verificacao recognises this exact
                ' triple: it runs TransMultiloja for a report and skips Nota.
                If ProPublicas.bMultiloja = True Then OcorDataGridView.Rows.Add(New Object() {"TRANSFERÊNCIA", "TG", "T", "T"})
            End If



        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preencher", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A double-click behaves like pressing Enter, so it goes through the same KeyDown path.
    ''' </summary>
    Private Sub OcorDataGridView_DoubleClick(sender As Object, e As EventArgs) Handles OcorDataGridView.DoubleClick
        OcorDataGridView_KeyDown(sender, New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>
    ''' Prints the movements of the selected occurrence over a chosen date range. It builds "CAB="
    ''' header lines and one fixed-width line per movement with quantity, unit prices and line
    ''' totals. It writes the text to a file in the current directory, named after the occurrence
    ''' code and the user, and sends it to SReport.EnvImp as "MOV001". The form closes after
    ''' printing.
    ''' </summary>
    Private Sub Relatorio()
        Dim iLinha As Integer = -1, CabRel As String = New String(""), sChave As String = New String(""),
            sSFiles As New Auxiliares.SFiles, sTxt As System.IO.FileStream = Nothing, dtMov As New DataTable,
            frmDat As New FormDat002, bResumido As Boolean = True, bVenda As Boolean = False,
            dtVda As Decimal = Nothing, dtCus As Decimal = Nothing, dtCpa As Decimal = Nothing, dTotVda As Decimal = Nothing,
            dTot As Decimal = Nothing, dTotCus As Decimal = Nothing, dTotCpa As Decimal = Nothing,
            sNome As String = "MOV001"

        Try
            iLinha = -1

            ' The report uses the current cell's row index.
            iLinha = OcorDataGridView.CurrentCell.RowIndex

            Dim iLinAux = OcorDataGridView.CurrentRow.Index

            If iLinha >= 0 Then
                dtVda = Nothing
                dTotVda = Nothing
                dTot = Nothing
                ' Cancelling the date dialog (F9) ends the method without a report.
                frmDat.ShowDialog(Me)

                If frmDat._bF9 = False Then
                    ' Movements are filtered by the date range in the query text, and by
                    ' occurrence code and store through parameters.
                    oComando.CommandText = CommandMovimentacao.RelMovimentacao(frmDat.sDtInicio, frmDat.sDtFinal)
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODOCORRENCIAESTOQUE", OcorDataGridView.Rows(iLinha).Cells("CODIGO").Value)
                        .AddWithValue("@CODLOJA", _sLoja)
                    End With

                    bResumido = Not (MessageBox.Show(Me, "Exibe  Valor de Venda e de Custo Atual ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes)

                    ' A fresh popup is shown while the query runs.
                    oMsg = New FrmShowAlert
                    oMsg.lblMSG.Text = "Aguarde..."
                    oMsg.Show(Me)
                    oMsg.lblMSG.Refresh()
                    oMsg.Refresh()

                    If oAdo.GenericReadSql(dtMov, oComando, "Ocorrencia") AndAlso dtMov.Rows.Count > 0 Then
                        ' The file name is the occurrence code followed by the user code, so a new
                        ' report replaces the last one of the same user and occurrence.
                        sChave = CurDir() & "\" & OcorDataGridView.Rows(iLinha).Cells("CODIGO").Value & ProPublicas.sUser & ".txt"

                        If IO.File.Exists(sChave) Then
                            IO.File.Delete(sChave)
                        End If

                        If sSFiles.CriarArquivo(sChave, sTxt, 5000) = True Then
                            ' The first header line puts the store name, padded to 30 characters,
                            ' on the left and the period on the right.
                            CabRel = "CAB=" & objSTR.PadR(_drEmpresa("DSC_LOJA"), 30, " "c) & Space(79) &
                                             "Periodo De: " & oData.SToC(frmDat.sDtInicio, True) & " A " &
                                             oData.SToC(frmDat.sDtFinal, True) & vbNewLine

                            CabRel &= "CAB=Relatório De Movimentação " & Space(40) & ">MOV001<" & Space(38) &
                                              "Gerado : " & oData.DToC(CDate(_drEmpresa("DTA_FATURAMENTO"))) & " " & oData.DToHS(Date.Now) & vbNewLine

                            ' A 140-underscore rule under the title, matching the width of the
                            ' detail lines.
                            CabRel &= "CAB=" & objSTR.PadR("_", 140, "_"c) & vbNewLine
                            CabRel &= "CAB=Código" & Space(9)
                            CabRel &= "Descrição" & Space(12)
                            CabRel &= "User" & Space(2)
                            CabRel &= "T" & Space(1)
                            CabRel &= "Qtde" & Space(1)
                            CabRel &= "Compra" & Space(1)
                            CabRel &= "Venda" & Space(2)
                            CabRel &= "Custo" & Space(2)
                            CabRel &= "Motivo" & Space(25)
                            CabRel &= "Data" & Space(5)
                            CabRel &= "   TotCpa" & Space(1)
                            CabRel &= "   TotVda" & Space(1)
                            CabRel &= "   TotCus" & vbNewLine
                            ' When the first row's FLAG_OPERACAO is "T", every line is preceded by
                            ' a rule and a "Loja De ... Para Loja ..." line naming both stores.
                            bVenda = dtMov.Rows(0)("FLAG_OPERACAO").ToString = "T"
                            For i As Integer = 0 To dtMov.Rows.Count - 1
                                If bVenda = True Then
                                    CabRel &= objSTR.PadL("_", 140, "_"c) & vbNewLine
                                    CabRel &= " Loja De " & dtMov.Rows(i)("DSC_LOJA").ToString
                                    CabRel &= " Para Loja " & dtMov.Rows(i)("DSC_MOV").ToString & vbNewLine
                                End If

                                ' Code (14), description (20), user (5), type (1) and quantity (4)
                                ' columns. Each is padded to a fixed width to line up under the
                                ' header.
                                CabRel &= objSTR.PadR(dtMov.Rows(i)("COD_PRODUTO").ToString, 14, " "c) & Space(1)
                                CabRel &= objSTR.PadR(dtMov.Rows(i)("DSC_PRODUTO").ToString, 20, " "c) & Space(1)
                                CabRel &= objSTR.PadL(dtMov.Rows(i)("COD_USUARIO").ToString, 5, " "c) & Space(1)
                                CabRel &= objSTR.PadC(dtMov.Rows(i)("FLG_OPERACAO").ToString, 1, "-"c) & Space(1)
                                CabRel &= objSTR.PadL(objAUX.FormatDec(dtMov.Rows(i)("QTA_MOVIMENTACAO"), ProPublicas.iCasasQtd, True), 4, " "c) & Space(1)
                                ' The quantity total is printed in the final line.
                                dTot += dtMov.Rows(i)("QTA_MOVIMENTACAO")

                                If bResumido = True Then
                                    ' Shows unit purchase (VLR_COMPRA / QTD_EMBALAGEM), sale and
                                    ' PMU, then extends each by the quantity. For example,
                                    ' quantity 3, sale 10, PMU 6, purchase 96 with 12 per package
                                    ' gives 30, 18 and 24.
                                    CabRel &= objSTR.PadL(objAUX.FormatDec(dtMov.Rows(i)("VLR_COMPRA") / dtMov.Rows(i)("QTD_EMBALAGEM"), ProPublicas.iCasasVlr, True), 6, " "c) & Space(1)
                                    CabRel &= objSTR.PadL(objAUX.FormatDec(dtMov.Rows(i)("VLR_VENDA"), ProPublicas.iCasasVlr, True), 6, " "c) & Space(1)
                                    CabRel &= objSTR.PadL(objAUX.FormatDec(dtMov.Rows(i)("VLR_PMU"), ProPublicas.iCasasVlr, True), 6, " "c) & Space(1)
                                    dtVda = dtMov.Rows(i)("QTA_MOVIMENTACAO") * dtMov.Rows(i)("VLR_VENDA")
                                    dtCus = dtMov.Rows(i)("QTA_MOVIMENTACAO") * dtMov.Rows(i)("VLR_PMU")
                                    dtCpa = dtMov.Rows(i)("QTA_MOVIMENTACAO") * (dtMov.Rows(i)("VLR_COMPRA") / dtMov.Rows(i)("QTD_EMBALAGEM"))
                                Else
                                    ' This branch also divides VALOR_PMU by QTA_EMBALAGEM when
                                    ' extending the cost, while the cost column shows VALOR_PMU
                                    ' undivided.
                                    CabRel &= objSTR.PadL(objAUX.FormatDec(dtMov.Rows(i)("VALOR_COMPRA") / dtMov.Rows(i)("QTA_EMBALAGEM"), ProPublicas.iCasasVlr, True), 6, " "c) & Space(1)
                                    CabRel &= objSTR.PadL(objAUX.FormatDec(dtMov.Rows(i)("VALOR_VENDA"), ProPublicas.iCasasVlr, True), 6, " "c) & Space(1)
                                    CabRel &= objSTR.PadL(objAUX.FormatDec(dtMov.Rows(i)("VALOR_PMU"), ProPublicas.iCasasVlr, True), 6, " "c) & Space(1)
                                    dtVda = dtMov.Rows(i)("QTA_MOVIMENTACAO") * dtMov.Rows(i)("VALOR_VENDA")
                                    dtCus = dtMov.Rows(i)("QTA_MOVIMENTACAO") * (dtMov.Rows(i)("VALOR_PMU") / dtMov.Rows(i)("QTA_EMBALAGEM"))
                                    dtCpa = dtMov.Rows(i)("QTA_MOVIMENTACAO") * (dtMov.Rows(i)("VALOR_COMPRA") / dtMov.Rows(i)("QTA_EMBALAGEM"))
                                End If

                                ' Running totals of the three line values for the final line.
                                dTotVda += dtVda
                                dTotCus += dtCus
                                dTotCpa += dtCpa

                                ' Line breaks are removed from the motive so each movement stays
                                ' on one line.
                                CabRel &= objSTR.PadR(dtMov.Rows(i)("DSC_MOVIMENTACAO").ToString.Replace(vbNewLine, "").Replace(vbCr, ""), 30, " "c) & Space(1)

                                ' A null date prints as a placeholder of the same width.
                                If dtMov.Rows(i)("DTA_MOVIMENTACAO") IsNot System.DBNull.Value Then
                                    CabRel &= oData.DToC(CDate(dtMov.Rows(i)("DTA_MOVIMENTACAO")), True) & Space(1)
                                Else
                                    CabRel &= "__/__/__" & Space(1)
                                End If

                                CabRel &= objSTR.PadL(objAUX.FormatDec(dtCpa, ProPublicas.iCasasVlr, True), 9, " "c) & Space(1)
                                CabRel &= objSTR.PadL(objAUX.FormatDec(dtVda, ProPublicas.iCasasVlr, True), 9, " "c) & Space(1)
                                CabRel &= objSTR.PadL(objAUX.FormatDec(dtCus, ProPublicas.iCasasVlr, True), 9, " "c) & Space(1)
                                CabRel &= vbNewLine

                            Next

                        End If

                        ' The totals line is spaced to sit under the quantity column and the three
                        ' total columns.
                        CabRel &= vbNewLine & "Total " & Space(38) &
                                  objSTR.PadL(objAUX.FormatDec(dTot, ProPublicas.iCasasQtd, True), 4, " "c) &
                                  Space(62) & objSTR.PadL(objAUX.FormatDec(dTotCpa, ProPublicas.iCasasVlr, True), 9, " "c) &
                                  Space(1) & objSTR.PadL(objAUX.FormatDec(dTotVda, ProPublicas.iCasasVlr, True), 9, " "c) &
                                  Space(1) & objSTR.PadL(objAUX.FormatDec(dTotCus, ProPublicas.iCasasVlr, True), 9, " "c)

                        ' The whole report is written in one AddText call, and the file is closed
                        ' before it is sent for printing.
                        If CabRel <> String.Empty Then sSFiles.AddText(sTxt, CabRel)

                        If sTxt IsNot Nothing Then sTxt.Close()

                        ' The popup is closed before EnvImp, which is given the owner form.
                        Auxiliar.FechaShow(oMsg)

                        SReport.EnvImp("Relatório Gerado com Sucesso !", sNome, sChave, Me)
                        Sair()
                    Else
                        Auxiliar.FechaShow(oMsg)

                        ' No movements in the range: a message is shown and the form stays open.
                        MessageBox.Show(Me, "Não Existe Relatório Para Essa Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Relatório", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the popup on every path, including errors and cancellation.
            Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the transfers of the selected occurrence over a date range, with one block per item:
    ''' a store line, the quantity for the occurrence type, the unit sale and PMU, and the extended
    ''' sale and cost. It then prints totals and sends the file as "CLI001".
    ''' </summary>
    Private Sub RelatorioTrans()
        Dim dtTrans As New DataTable, dtItens As New DataTable, dtVda As Decimal = 0, dtCpa As Decimal = 0

        Try
            Dim iLinha As Integer = -1, iLinAux As Integer = -1
            iLinha = OcorDataGridView.CurrentCell.RowIndex
            iLinAux = OcorDataGridView.CurrentRow.Index
            If iLinha >= 0 Then
                Dim frmDat As New FormDat002, dTotCus As Decimal = 0
                Dim dTotCpa As Decimal = 0
                Dim dTotMov As Decimal = 0, dTotVda As Decimal = 0, dTotGeral As Decimal = 0
                Dim sChave As New String(""), CabRel As New String(""), sDta As New String(""), sUser As New String(""), sNroTransLoja As New String(""), sProd As New String("")
                Dim sSFiles As New Auxiliares.SFiles
                Dim sTxt As System.IO.FileStream = Nothing
                Dim objUser As New Object, objDta As New Object
                Dim sNome As String = "CLI001"

                ' The date dialog is shown without an owner. The popup opens even if it is
                ' cancelled and is closed in Finally.
                frmDat.ShowDialog()

                oMsg = New FrmShowAlert
                oMsg.lblMSG.Text = "Aguarde..."
                oMsg.Show(Me)
                oMsg.lblMSG.Refresh()
                oMsg.Refresh()

                If frmDat._bF9 = False Then
                    ' The whole days are covered by adding 00:00:00 and 23:59:59. The filters are
                    ' occurrence type, store and occurrence code.
                    oComando.CommandText = CommandMovimentacao.SelectTrans(frmDat.sDtInicio & " 00:00:00", frmDat.sDtFinal & " 23:59:59", OcorDataGridView.Rows(iLinAux).Cells("TIP_OCORRENCIA_ESTOQUE").Value, _sLoja, OcorDataGridView.Rows(iLinAux).Cells("CODIGO").Value)

                    ' The Boolean result is not used; the row count below decides what happens.
                    oAdo.GenericReadSql(dtTrans, oComando, "Transferencia")

                    '*************************************************************************


                    If dtTrans.Rows.Count > 0 Then
                        ' Same file naming as Relatorio: the occurrence code followed by the user,
                        ' in the current directory.
                        sChave = CurDir() & "\" & OcorDataGridView.Rows(iLinha).Cells("CODIGO").Value & ProPublicas.sUser & ".txt"

                        If IO.File.Exists(sChave) Then
                            IO.File.Delete(sChave)
                        End If


                        If sSFiles.CriarArquivo(sChave, sTxt, 5000) = True Then

                            ' The 103-character layout here is narrower than the 140 used by
                            ' Relatorio.
                            CabRel = "CAB=SISTEMA WELSAREL" & Space(55) &
                                     "Periodo De: " & oData.SToC(frmDat.sDtInicio) & " A " &
                                     oData.SToC(frmDat.sDtFinal) & vbNewLine

                            CabRel &= "CAB=Relatório De Movimentação " & Space(22) & ">MOV001<" & Space(18) &
                                              "Gerado : " & oData.DToC(CDate(_drEmpresa("DTA_FATURAMENTO"))) & " " & oData.DToHS(Date.Now) & vbNewLine

                            CabRel &= "CAB=" & objSTR.PadR("_", 103, "_"c) & vbNewLine
                            CabRel &= "CAB=Código" & Space(9)
                            CabRel &= "Descrição" & Space(7)
                            CabRel &= "User." & Space(1)
                            CabRel &= "T" & Space(1)
                            CabRel &= "Qtde Mov" & Space(1)
                            CabRel &= "  Venda" & Space(2)
                            CabRel &= "  Custo" & Space(2)
                            CabRel &= "Motivo" & Space(5)
                            CabRel &= "  Data  " & Space(1)
                            CabRel &= "Tot Venda" & Space(1)
                            CabRel &= "  Custo" & vbNewLine
                            For i As Integer = 0 To dtTrans.Rows.Count - 1
                                ' dr starts as the transfer row and is later reused for each item
                                ' row.
                                Dim dr As DataRow = dtTrans.Rows(i)
                                dtItens = New DataTable

                                'Loja
                                Dim sLojaDestino As String = dr("COD_LOJA_DESTINO").ToString
                                Dim sLojaOrigem As String = dr("COD_LOJA_ORIGEM").ToString

                                'numero
                                sNroTransLoja = dr("NRO_TRANSLOJA").ToString

                                'Data
                                If dr("DTA_PEDIDO") IsNot System.DBNull.Value Then
                                    ' objDta takes the first non-null of pedido, atendido and
                                    ' recebido, then the type-specific date overrides it.
                                    objDta = dr("DTA_PEDIDO")
                                ElseIf dr("DTA_ATENDIDO") IsNot System.DBNull.Value Then
                                    objDta = dr("DTA_ATENDIDO")
                                ElseIf dr("DTA_RECEBIDO") IsNot System.DBNull.Value Then
                                    objDta = dr("DTA_RECEBIDO")
                                End If

                                'Usuario
                                If OcorDataGridView.Rows(iLinAux).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "P" Then
                                    ' "P", "S" and "E" pick the user and date of the request, the
                                    ' dispatch or the receipt.
                                    objUser = dr("COD_USUARIO_PEDIDO").ToString
                                    objDta = dr("DTA_PEDIDO")
                                ElseIf OcorDataGridView.Rows(iLinAux).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "S" Then
                                    objUser = dr("COD_USUARIO_ATENDIDO").ToString
                                    objDta = dr("DTA_ATENDIDO")
                                ElseIf OcorDataGridView.Rows(iLinAux).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "E" Then
                                    objUser = dr("COD_USUARIO_RECEBIDO").ToString
                                    objDta = dr("DTA_RECEBIDO")
                                End If

                                ' The item query depends on the occurrence type; it is keyed by
                                ' the transfer's dates, number and both stores.
                                oComando.CommandText = CommandMovimentacao.SelectItens(OcorDataGridView.Rows(iLinAux).Cells("TIP_OCORRENCIA_ESTOQUE").Value)

                                With oComando.Parameters
                                    .Clear()
                                    .AddWithValue("@DTAPEDIDO", dtTrans.Rows(i)("DTA_PEDIDO"))
                                    .AddWithValue("@DTAATENDIDO", dtTrans.Rows(i)("DTA_ATENDIDO"))
                                    .AddWithValue("@DTARECEBIDO", dtTrans.Rows(i)("DTA_RECEBIDO"))
                                    .AddWithValue("@NROTRANSLOJA", sNroTransLoja)
                                    .AddWithValue("@FLGMOVIMENTACAO", "T")
                                    .AddWithValue("@CODLOJADESTINO", dtTrans.Rows(i)("COD_LOJA_DESTINO").ToString)
                                    .AddWithValue("@CODLOJAORIGEM", dtTrans.Rows(i)("COD_LOJA_ORIGEM").ToString)
                                    ' @CODUSUARIO and @DTAMOV are added only for types "P", "S"
                                    ' and "E".
                                    If OcorDataGridView.Rows(iLinAux).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "P" Then
                                        .AddWithValue("@CODUSUARIO", dtTrans.Rows(i)("COD_USUARIO_PEDIDO").ToString)
                                        .AddWithValue("@DTAMOV", dtTrans.Rows(i)("DTA_PEDIDO"))
                                    ElseIf OcorDataGridView.Rows(iLinAux).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "S" Then
                                        .AddWithValue("@CODUSUARIO", dtTrans.Rows(i)("COD_USUARIO_ATENDIDO").ToString)
                                        .AddWithValue("@DTAMOV", dtTrans.Rows(i)("DTA_ATENDIDO"))
                                    ElseIf OcorDataGridView.Rows(iLinAux).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "E" Then
                                        .AddWithValue("@CODUSUARIO", dtTrans.Rows(i)("COD_USUARIO_RECEBIDO").ToString)
                                        .AddWithValue("@DTAMOV", dtTrans.Rows(i)("DTA_RECEBIDO"))
                                    End If

                                    ' @DTAMOVIMENTACAO is the first non-null of pedido, atendido
                                    ' and recebido. If all three are null it is not added.
                                    If dtTrans.Rows(i)("DTA_PEDIDO") IsNot System.DBNull.Value Then
                                        .AddWithValue("@DTAMOVIMENTACAO", dtTrans.Rows(i)("DTA_PEDIDO"))
                                    ElseIf dtTrans.Rows(i)("DTA_ATENDIDO") IsNot System.DBNull.Value Then
                                        .AddWithValue("@DTAMOVIMENTACAO", dtTrans.Rows(i)("DTA_ATENDIDO"))
                                    ElseIf dtTrans.Rows(i)("DTA_RECEBIDO") IsNot System.DBNull.Value Then
                                        .AddWithValue("@DTAMOVIMENTACAO", dtTrans.Rows(i)("DTA_RECEBIDO"))
                                    End If
                                End With

                                If oAdo.GenericReadSql(dtItens, oComando, "Itens") AndAlso dtItens.Rows.Count > 0 Then
                                    For ii As Integer = 0 To dtItens.Rows.Count - 1
                                        ' From here on dr is the item row, not the transfer row.
                                        dr = dtItens.Rows(ii)
                                        ' This line prints DSC_MOV as the origin and DSC_LOJA as
                                        ' the destination; Relatorio prints these two columns in
                                        ' the opposite order.
                                        CabRel &= objSTR.PadL("_", 103, "_"c) & vbNewLine
                                        CabRel &= " Loja De " & dr("DSC_MOV").ToString
                                        CabRel &= " Para Loja " & dr("DSC_LOJA").ToString & vbNewLine
                                        CabRel &= objSTR.PadR(dr("COD_PRODUTO").ToString, 14, " "c) & Space(1)
                                        ' A null product description falls back to DSC_CADASTRO.
                                        If dr("DSC_PRODUTO") IsNot System.DBNull.Value Then
                                            CabRel &= objSTR.PadR(dr("DSC_PRODUTO").ToString, 15, " "c) & Space(1)
                                        Else
                                            CabRel &= objSTR.PadR(dr("DSC_CADASTRO").ToString, 15, " "c) & Space(1)
                                        End If
                                        CabRel &= objSTR.PadL(dr("COD_USUARIO").ToString, 5, " "c) & Space(1)
                                        CabRel &= objSTR.PadC(dr("FLG_OPERACAO").ToString, 1, "-"c) & Space(1)
                                        ' The quantity column follows the occurrence type. dtVda
                                        ' is quantity × rounded VLR_ITEM (for example, 2 × 15.50 =
                                        ' 31.00), and dtCpa keeps the rounded quantity for the
                                        ' cost below.
                                        If OcorDataGridView.Rows(iLinAux).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "P" Then
                                            CabRel &= objSTR.PadL(objAUX.FormatDec(dr("QTD_PEDIDO"), ProPublicas.iCasasQtd, True), 8, " "c) & Space(1)
                                            dTotMov += Convert.ToDecimal(objAUX.FormatDec(dr("QTD_PEDIDO"), ProPublicas.iCasasQtd, True))
                                            dtVda = dr("QTD_PEDIDO") * Convert.ToDecimal(objAUX.FormatDec(dr("VLR_ITEM"), ProPublicas.iCasasVlr, True))
                                            dtCpa = Convert.ToDecimal(objAUX.FormatDec(dr("QTD_PEDIDO"), ProPublicas.iCasasQtd, True))
                                        ElseIf OcorDataGridView.Rows(iLinAux).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "S" Then
                                            CabRel &= objSTR.PadL(objAUX.FormatDec(dr("QTD_ATENDIDO"), ProPublicas.iCasasQtd, True), 8, " "c) & Space(1)
                                            dTotMov += Convert.ToDecimal(objAUX.FormatDec(dr("QTD_ATENDIDO"), ProPublicas.iCasasQtd, True))
                                            dtVda = dr("QTD_ATENDIDO") * Convert.ToDecimal(objAUX.FormatDec(dr("VLR_ITEM"), ProPublicas.iCasasVlr, True))
                                            dtCpa = Convert.ToDecimal(objAUX.FormatDec(dr("QTD_ATENDIDO"), ProPublicas.iCasasQtd, True))
                                        ElseIf OcorDataGridView.Rows(iLinAux).Cells("TIP_OCORRENCIA_ESTOQUE").Value = "E" Then
                                            CabRel &= objSTR.PadL(objAUX.FormatDec(dr("QTD_RECEBIDO"), ProPublicas.iCasasQtd, True), 8, " "c) & Space(1)
                                            dTotMov += Convert.ToDecimal(objAUX.FormatDec(dr("QTD_RECEBIDO"), ProPublicas.iCasasQtd, True))
                                            dtVda = dr("QTD_RECEBIDO") * Convert.ToDecimal(objAUX.FormatDec(dr("VLR_ITEM"), ProPublicas.iCasasVlr, True))
                                            dtCpa = Convert.ToDecimal(objAUX.FormatDec(dr("QTD_RECEBIDO"), ProPublicas.iCasasQtd, True))
                                        End If
                                        CabRel &= objSTR.PadL(objAUX.FormatDec(dr("VLR_ITEM"), ProPublicas.iCasasVlr, True), 8, " "c) & Space(1)
                                        ' dTotVda adds the unit item value, not the extended
                                        ' value; the extended sales go into dTotGeral.
                                        dTotVda += objAUX.FormatDec(dr("VLR_ITEM"), ProPublicas.iCasasVlr, True)
                                        CabRel &= objSTR.PadL(objAUX.FormatDec(dr("VLR_PMU"), ProPublicas.iCasasVlr, True), 8, " "c) & Space(1)
                                        ' dTotCpa likewise adds the unit PMU.
                                        dTotCpa += objAUX.FormatDec(dr("VLR_PMU"), ProPublicas.iCasasVlr, True)

                                        ' The extended cost is quantity × PMU. For example, 2 × 7
                                        ' = 14.
                                        dTotCus += objAUX.FormatDec(dtCpa * dr("VLR_PMU"), ProPublicas.iCasasVlr, True)

                                        ' The motive column always shows TRANSFERÊNCIA.
                                        CabRel &= objSTR.PadL("TRANSFERÊNCIA", 10, " "c) & Space(1)
                                        If dr("DTA_MOVIMENTACAO") IsNot System.DBNull.Value Then
                                            CabRel &= oData.DToC(CDate(dr("DTA_MOVIMENTACAO")), True) & Space(1)
                                        Else
                                            CabRel &= "__/__/__" & Space(1)
                                        End If

                                        CabRel &= objSTR.PadL(objAUX.FormatDec(dtVda, ProPublicas.iCasasVlr, True), 8, " "c) & Space(1)
                                        CabRel &= objSTR.PadL(objAUX.FormatDec(dtCpa * dr("VLR_PMU"), ProPublicas.iCasasVlr, True), 7, " "c)
                                        CabRel &= vbNewLine

                                        ' dTotGeral is the sum of the extended sales.
                                        dTotGeral += dtVda
                                    Next
                                End If
                            Next
                            CabRel &= vbNewLine
                            ' The total line lists, in order, moved quantity, summed unit values,
                            ' summed unit PMU, extended sales and extended cost.
                            CabRel &= "Total " & Space(33) & objSTR.PadL(objAUX.FormatDec(dTotMov, ProPublicas.iCasasQtd, True), 8, " "c) & Space(1) &
                            objSTR.PadL(objAUX.FormatDec(dTotVda, ProPublicas.iCasasVlr, True), 8, " "c) & Space(1) &
                            objSTR.PadL(objAUX.FormatDec(dTotCpa, ProPublicas.iCasasVlr, True), 8, " "c) & Space(1) & Space(20) &
                            objSTR.PadL(objAUX.FormatDec(dTotGeral, ProPublicas.iCasasVlr, True), 8, " "c) & Space(1) &
                            objSTR.PadL(objAUX.FormatDec(dTotCus, ProPublicas.iCasasVlr, True), 7, " "c)

                            If CabRel <> String.Empty Then
                                sSFiles.AddText(sTxt, CabRel)
                            End If

                            If sTxt IsNot Nothing Then sTxt.Close()

                            Auxiliar.FechaShow(oMsg)

                            ' "CLI001" is the name passed to EnvImp for this report.
                            SReport.EnvImp("Relatório Gerado com Sucesso !", sNome, sChave, Me)

                            Sair()
                        End If

                    Else
                        ' No transfers in the range: a message is shown and the form stays open.
                        MessageBox.Show(Me, "Não Existe Transferência Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            Else
                ' Reached only when the current row index is negative.
                Auxiliar.FechaShow(oMsg)

                MessageBox.Show(Me, "Não Existe Transferência Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Relatório", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the popup on every path.
            Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form. Each path that finishes a report or a nota ends here.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Prints every transfer in a date range, across all stores. For each item line it shows
    ''' dispatch and receipt details side by side and the difference between the quantities, and
    ''' sends the file as "PED108". Request-only transfers (FLAG_TRANSLOJA "P") are left out.
    ''' </summary>
    Private Sub TransMultiloja()
        Dim dtTrans As New DataTable, dtItens As New DataTable, iLin As Integer = -1, iLinAux As Integer = -1, frmDat002 As New FormDat002, sChave As New String(""), sCab As New String(""),
        sSFiles As New Auxiliares.SFiles, sTxt As System.IO.FileStream = Nothing, sNome As String = "PED108"

        Try
            iLin = OcorDataGridView.CurrentCell.RowIndex
            iLinAux = OcorDataGridView.CurrentRow.Index
            If iLin >= 0 Then
                'Emissão De Relatório De Transferência

                frmDat002.ShowDialog()
                ' The popup opens before the cancel check and is closed in Finally.
                oMsg = New FrmShowAlert
                oMsg.lblMSG.Text = "Aguarde..."
                oMsg.Show(Me)
                oMsg.lblMSG.Refresh()
                oMsg.Refresh()

                If frmDat002._bF9 = False Then
                    ' Empty type, store and code arguments give the query builder no occurrence or
                    ' store to filter on.
                    oComando.CommandText = CommandMovimentacao.SelectTrans(frmDat002.sDtInicio & " 00:00:00", frmDat002.sDtFinal & " 23:59:59", String.Empty, String.Empty, String.Empty)
                    If oAdo.GenericReadSql(dtTrans, oComando, "Transferencia") AndAlso dtTrans.Rows.Count > 0 Then
                        ' The file name still uses the selected row's code, which is "TG" for the
                        ' synthetic transfer row.
                        sChave = CurDir() & "\" & OcorDataGridView.Rows(iLin).Cells("CODIGO").Value & ProPublicas.sUser & ".txt"

                        If IO.File.Exists(sChave) Then
                            IO.File.Delete(sChave)
                        End If

                        If sSFiles.CriarArquivo(sChave, sTxt, 5000) = True Then
                            ' The header layout is 150 characters wide.
                            sCab = "CAB=SISTEMA WELSAREL" & Space(102) &
                              "Periodo De: " & oData.SToC(frmDat002.sDtInicio) & " A " &
                              oData.SToC(frmDat002.sDtFinal) & vbNewLine

                            sCab &= "CAB=Relatório De Movimentação " & Space(46) & ">MOV001<" & Space(43) &
                                      "Gerado : " & oData.DToC(CDate(_drEmpresa("DTA_FATURAMENTO"))) & " " &
                                      oData.DToHS(Date.Now) & vbNewLine

                            sCab &= "CAB=" & objSTR.PadR("_", 150, "_"c) & vbNewLine
                            sCab &= "CAB=Número" & Space(3)
                            sCab &= "Data" & Space(5)
                            sCab &= "Solicitante" & Space(5)
                            sCab &= "Produto" & Space(29)
                            sCab &= "Usuário" & Space(4)
                            sCab &= "Quantidade" & Space(1)
                            sCab &= "Origem" & Space(10)
                            sCab &= "Quantidade" & Space(1)
                            sCab &= "Usuário" & Space(4)
                            sCab &= "Data" & Space(5)
                            sCab &= "Diferença" & vbNewLine

                            For i As Integer = 0 To dtTrans.Rows.Count - 1
                                Dim dr As DataRow = dtTrans.Rows(i)
                                dtItens = New DataTable

                                ' Transfers that are still only requested have no dispatch or
                                ' receipt to compare, so they are skipped.
                                If dr("FLAG_TRANSLOJA").ToString <> "P" Then
                                    ' Items are read by transfer number alone.
                                    oComando.CommandText = CommandMovimentacao.Itens(dr("NRO_TRANSLOJA").ToString)
                                    If oAdo.GenericReadSql(dtItens, oComando, "Itens") AndAlso dtItens.Rows.Count > 0 Then
                                        For ii As Integer = 0 To dtItens.Rows.Count - 1
                                            sCab &= objSTR.PadR(dr("NRO_TRANSLOJA").ToString, 8, " "c) & Space(1)

                                            ' The dispatch date, or a placeholder of the same
                                            ' width when it is null.
                                            If dr("DTA_ATENDIDO") IsNot System.DBNull.Value Then
                                                sCab &= oData.DToC(CDate(dr("DTA_ATENDIDO")), True) & Space(1)
                                            Else
                                                sCab &= "__/__/__" & Space(1)
                                            End If

                                            sCab &= objSTR.PadR(dr("DSC_ORIGEM").ToString, 15, " "c) & Space(1)
                                            sCab &= objSTR.PadR(dtItens.Rows(ii)("COD_PRODUTO").ToString, 14, " "c) & Space(1)
                                            sCab &= objSTR.PadR(dtItens.Rows(ii)("DSC_PRODUTO").ToString, 20, " "c) & Space(1)
                                            sCab &= objSTR.PadR(dr("USUARIO_ATENDIDO").ToString, 10, " "c) & Space(1)
                                            sCab &= objSTR.PadL(objAUX.FormatDec(dtItens.Rows(ii)("QTD_ATENDIDO"), ProPublicas.iCasasQtd, True), 10, " "c) & Space(1)
                                            sCab &= objSTR.PadR(dr("DSC_DESTINO").ToString, 15, " "c) & Space(1)
                                            sCab &= objSTR.PadL(objAUX.FormatDec(dtItens.Rows(ii)("QTD_RECEBIDO"), ProPublicas.iCasasQtd, True), 10, " "c) & Space(1)
                                            sCab &= objSTR.PadR(dr("USUARIO_RECEBIDO").ToString, 10, " "c) & Space(1)

                                            If dr("DTA_RECEBIDO") IsNot System.DBNull.Value Then
                                                sCab &= oData.DToC(CDate(dr("DTA_RECEBIDO")), True) & Space(1)
                                            Else
                                                sCab &= "__/__/__" & Space(1)
                                            End If
                                            Dim ddif As Decimal = Nothing
                                            ' The difference is dispatched minus received. For
                                            ' example, 10 sent and 8 received give 2.
                                            ddif = dtItens.Rows(ii)("QTD_ATENDIDO") - dtItens.Rows(ii)("QTD_RECEBIDO")

                                            sCab &= objSTR.PadL(objAUX.FormatDec(ddif, ProPublicas.iCasasQtd, True), 10, " "c)
                                            sCab &= vbNewLine
                                        Next
                                        ' A dashed separator follows each transfer except the one
                                        ' at the last index.
                                        If i < (dtTrans.Rows.Count - 1) Then
                                            sCab &= objSTR.PadL("-", 150, "-"c) & vbNewLine & vbNewLine
                                        End If
                                    End If
                                End If
                            Next

                            If sCab <> String.Empty Then
                                sSFiles.AddText(sTxt, sCab)
                            End If

                            If sTxt IsNot Nothing Then sTxt.Close()

                            Auxiliar.FechaShow(oMsg)

                            SReport.EnvImp("Relatório Gerado com Sucesso !", sNome, sChave, Me)

                            ' The form closes after printing. When no transfer is found, nothing
                            ' is shown and Finally closes the popup.
                            Sair()
                        End If

                    End If
                End If
            Else
                Auxiliar.FechaShow(oMsg)

                MessageBox.Show(Me, "Não Existe TransFerência Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Relatório", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Asks what to do with the selected occurrence and dispatches. "&amp;Relatório" (OK) chooses
    ''' one of the three reports by flags; "&amp;Nota" (Yes) runs Nota unless this is the synthetic
    ''' "TG" row; Cancel returns. Errors from Nota, already wrapped with the method name, are shown
    ''' here.
    ''' </summary>
    Private Sub verificacao()
        Dim iLin As Integer = -1, bPrint As Boolean, dr As DialogResult = Nothing, sMsg As New Auxiliares.SMessages
        Try
            bPrint = False
            iLin = OcorDataGridView.CurrentRow.Index

            If iLin >= 0 Then
                bPrint = False
                ' The three result values and labels are passed as matching semicolon lists, and
                ' OK is the default button.
                dr = sMsg.SvMsgBox("Atenção", "Movimento De Estoque:", 64, DialogResult.OK.ToString & ";" & DialogResult.Yes.ToString & ";" & DialogResult.Cancel.ToString & ";", "&Relatório;&Nota;&Cancelar;", Me, DialogResult.OK, ContentAlignment.MiddleCenter)

                Select Case dr
                    Case Windows.Forms.DialogResult.OK
                        bPrint = True

                    Case Windows.Forms.DialogResult.Cancel
                        Exit Sub

                    Case Windows.Forms.DialogResult.Yes
                        ' The synthetic transfer row has no nota path, so Nota is skipped and the
                        ' form stays open.
                        If OcorDataGridView.Rows(iLin).Cells("CODIGO").Value.ToString = "TG" AndAlso
                             OcorDataGridView.Rows(iLin).Cells("FLAG_OPERACAO").Value.ToString = "T" AndAlso
                             OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value.ToString = "T" Then
                            Exit Sub
                        End If


                        ' A False result shows the failure message and keeps the form open. True
                        ' closes the form.
                        If Nota() = False Then
                            MessageBox.Show(Me, "Problema Ao Gerar a Nota.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            Sair()
                        End If
                End Select
            End If

            If bPrint = True Then
                ' The exact "TG"/"T"/"T" row gets the all-store report, and any other row flagged
                ' "T" gets the transfer report. Everything else, including a null flag, gets the
                ' movement report.
                If OcorDataGridView.Rows(iLin).Cells("FLAG_OPERACAO").Value Is System.DBNull.Value = False AndAlso OcorDataGridView.Rows(iLin).Cells("FLAG_OPERACAO").Value = "T"c AndAlso OcorDataGridView.Rows(iLin).Cells("TIP_OCORRENCIA_ESTOQUE").Value.ToString = "T" AndAlso OcorDataGridView.Rows(iLin).Cells("CODIGO").Value.ToString = "TG" Then
                    TransMultiloja()
                ElseIf OcorDataGridView.Rows(iLin).Cells("FLAG_OPERACAO").Value Is System.DBNull.Value = False AndAlso
                   OcorDataGridView.Rows(iLin).Cells("FLAG_OPERACAO").Value = "T"c Then
                    RelatorioTrans()
                Else
                    Relatorio()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Verificacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter, Space and F12 run the action for the current row; F9 and Escape close the form.
    ''' </summary>
    Private Sub OcorDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles OcorDataGridView.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter, Keys.Space, Keys.F12
                    ' Stops the grid from also handling Enter, which would move the current row
                    ' before verificacao reads it.
                    e.SuppressKeyPress = True
                    ' Disabling the grid stops a second key press from starting the action again
                    ' while its dialogs are open.
                    OcorDataGridView.Enabled = False
                    verificacao()
                Case Keys.F9, Keys.Escape
                    Call Sair()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro OcorDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Re-enables the grid and gives it back the focus after verificacao, whether it
            ' succeeded or failed.
            If OcorDataGridView.Enabled = False Then
                OcorDataGridView.Enabled = True
                OcorDataGridView.Select()
            End If
        End Try
    End Sub

End Class
