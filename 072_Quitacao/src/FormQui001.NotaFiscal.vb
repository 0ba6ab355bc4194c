' Builds and records a fiscal note from the sales the user has marked in vendaDataGridView. PNota
' first gathers the marked sale rows into one parameter set and reads their items with a single
' query. It then loads each product's tax setup and computes per-item values and taxes. It can let
' the user adjust item data in FormSequencial, fills the recipient, issuer and carrier from
' publica.oCliDataRow and drEmpresa, and checks that a note numbering exists for the store, model
' and series. It may fold other payment types in as a discount and hands everything to
' ClassNota.Nota.GravaNotaFiscal, whose result becomes the return value. The wait dialog oMsg is
' shared form state that the Finally block always closes.
Imports Conexao
Imports Almevik
Imports TorneRia
Imports Auxiliares
Partial Public Class FormQui001
  Inherits Form

  ''' <summary>
  ''' Returns True only when GravaNotaFiscal reports success. It returns False when the grid is
  ''' empty, no sale is marked, or any product lacks required tax data; each of these exits shows a
  ''' message first. Any other exception is rethrown as a new Exception whose message is prefixed
  ''' with "Erro Pnota".
  ''' </summary>
  Function PNota() As Boolean

    Dim bEntrou As Boolean
    Dim sAux As String
    Dim sCnpjEst, sMsg, sPath, sMostrar, sNota As String
    sCnpjEst = New String(String.Empty)
    sPath = New String(String.Empty)
    sMsg = New String(String.Empty)
    sAux = New String(String.Empty)
    sMostrar = New String(String.Empty)
    sNota = New String(String.Empty)
    Dim objDtVenda As New DataTable
    Dim oDTProd As New DataTable
    Dim objGenecCmd As New GenericCommand
    Dim Destinatario As New ClassNota.Nota.NotaCliente
    Dim Emitente As New ClassNota.Nota.NotaCliente
    Dim bAchei As Boolean = False
    Dim oColProduto As New List(Of ClassNota.Nota.NotaProduto)
    Dim oItemNota As New ClassNota.Nota.NotaProduto
    Dim oNota As New ClassNota.Nota.DadosNota
    Dim oTransp As New ClassNota.Nota.Transportador
    Dim sConfigDadosESpeciais As String = String.Empty
    Dim sConfigOutrasFormas As String = String.Empty
    Dim dValorOutros As Decimal
    Dim OFrmInicial As New Almevik.FormInicial
    Dim OFrmSeq As New TorneRia.FormSequencial
    Dim aDesp() As DataRow
    Dim oGridDespesa As New DataGridView
    Dim objTx As New Text.StringBuilder
    Dim oParFiltro As New Dictionary(Of String, String)
    Dim ix As Integer
    Dim sOut As System.IO.StreamWriter = Nothing
    Try

      ' Opens the non-modal wait dialog. The explicit Refresh calls repaint it right away, because
      ' the rest of the method runs on the UI thread without yielding.
      oMsg = New FrmShowAlert
      oMsg.lblMSG.Text = "Aguarde..."
      oMsg.Show(Me)
      oMsg.Refresh()
      oMsg.lblMSG.Refresh()
      PNota = False

      sCnpjEst = String.Empty

      sNotaFiscal = String.Empty
      bEntrou = False
      objGenecCmd.Connection = GenericConnection


      ' An optional debug.ini in the current directory can supply an output path and the "Mostrar"
      ' flag that controls the query dump near the end of the method.
      If IO.File.Exists(CurDir() & "\debug.ini") Then
        objINI.VarIni("Geral", "Path", sPath, CurDir() & "\debug.ini", "R")
        objINI.VarIni("Nota", "Mostrar", sMostrar, CurDir() & "\debug.ini", "R")
      End If

      If sPath = String.Empty Then
        sPath = CurDir()
      End If

      ' With no rows in the sales grid, nothing runs and the function returns False.
      If vendaDataGridView.Rows.Count > 0 Then

        ' This hidden grid gets one row per note item later on. It is handed to FormSequencial so
        ' the user can set an alternative code, a sequence and a unit for each item.
        With oGridDespesa
          .Columns.Add("COD_PRODUTO", "CÓDIGO")
          .Columns("COD_PRODUTO").Width = 100
          .Columns.Add("DSC_PRODUTO", "DESCRIÇÃO")
          .Columns("DSC_PRODUTO").Width = 190
          .Columns.Add("IDE_SEQFIS", "SEQ.")
          .Columns("IDE_SEQFIS").Width = 80
          .Columns("IDE_SEQFIS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
          .Columns.Add("COD_ALTERNATIVO", "ALTERNATIVO")
          .Columns("COD_ALTERNATIVO").Width = 100
          .Columns.Add("COD_UNIDADE", "UNIDADE")
          .Columns("COD_UNIDADE").Width = 100

          ' The "Nota"/"CODIGO" setting chooses how the tax setup query finds a product: "S" uses
          ' the product code, anything else uses the description. A blank setting falls back to
          ' "S".
          sAux = "S"
          Configuracao(Me, "Nota", "CODIGO", sAux, ConfiguracaoEnum.Codigo, String.Empty, sCodLoja, Auxiliar.TipoConexao.Geral, "RW")
          If sAux.Trim = String.Empty Then
            sAux = "S"
          End If
          ' The base item query varies with whether the current client has a code; its @CODCLIENTE
          ' parameter is added after the loop.
          objGenecCmd.CommandText = ComandoTxt.Produtos_QuitaDO(publica.oCliDataRow.Item("COD_CLIENTE").ToString.Trim <> String.Empty)
          ' Each marked row of type "V" adds one condition group keyed by its row index. For
          ' example, if rows 0 and 2 are marked, the text gains " WHERE (…@LOJA0…@DATA0…@NRO0) OR
          ' (…@LOJA2…@DATA2…@NRO2)". objTx collects the matching TB_PAGAMENTOS conditions, which
          ' reuse the same parameter names.
          For ix = 0 To vendaDataGridView.RowCount - 1
            Dim sCTRC, sTipo As String
            sTipo = Trim(vendaDataGridView(vendaDataGridView.Columns("TIPO").Index, ix).Value)
            sCTRC = vendaDataGridView(vendaDataGridView.Columns("coluna1").Index, ix).Value
            If (sTipo = "V") AndAlso vendaDataGridView(vendaDataGridView.Columns("MARCAR").Index, ix).Value = True Then


              PNota = True
              bEntrou = True

              ' bAchei is False until the first marked row is seen, so no leading OR is added
              ' before the first group. WHERE is only added when the base text does not already
              ' contain it.
              If objGenecCmd.CommandText.IndexOf("WHERE") >= 0 AndAlso bAchei Then
                objGenecCmd.CommandText &= " OR "
              ElseIf objGenecCmd.CommandText.IndexOf("WHERE") < 0 Then
                objGenecCmd.CommandText &= " WHERE "
              End If

              bAchei = True

              ' The parameter values are collected in oParFiltro rather than on the command,
              ' because the command's parameters are cleared and rebuilt before each query that
              ' uses this filter.
              oParFiltro.Add("@LOJA" & ix, Convert.ToString(vendaDataGridView(vendaDataGridView.Columns("COD_LOJA").Index, ix).Value))
              ' The sale date is turned into a string by oData.DToST before it is bound, so the
              ' value is compared as text.
              oParFiltro.Add("@DATA" & ix, oData.DToST(CDate(vendaDataGridView(vendaDataGridView.Columns("coluna4").Index, ix).Value), False))
              oParFiltro.Add("@NRO" & ix, Convert.ToString(vendaDataGridView(vendaDataGridView.Columns("coluna1").Index, ix).Value))

              objGenecCmd.CommandText &= " (TB_ITENS_MOVIMENTACAO.COD_LOJA=@LOJA" & ix & " And " & _
                                         " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO=@DATA" & ix & " AND " & _
                                         " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO=@NRO" & ix & " ) "

              If objTx.ToString.Trim <> String.Empty Then objTx.AppendLine("OR")

              objTx.AppendLine(" (TB_PAGAMENTOS.COD_LOJA=@LOJA" & ix & " And " &
                                     " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO=@DATA" & ix & " AND " &
                                     " TB_PAGAMENTOS.NRO_PAGAMENTO=@NRO" & ix & " ) ")

            End If
          Next
          ' Only reached when no row matched; PNota is still False here, so the caller receives
          ' False.
          If Not bEntrou Then
            MessageBox.Show(Me, "Não Existe Venda Selecionada Para Geração de Nota Fiscal.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Exit Function
          End If

          ' The ordering fixes the item sequence: iSeqFis is later assigned as the row position
          ' plus one in this order.
          objGenecCmd.CommandText &= ") ORDER BY  DSC_PRODUTO,  COD_PRODUTO,  VLR_ITEM,  VLR_DESC_1,  VLR_DESC_2,  VLR_DESC_3 "
          objGenecCmd.Parameters.Clear()
          objGenecCmd.Parameters.AddWithValue("@CODCLIENTE", publica.oCliDataRow.Item("COD_CLIENTE"))
          For Each oPar As KeyValuePair(Of String, String) In oParFiltro
            objGenecCmd.Parameters.AddWithValue(oPar.Key, oPar.Value)
          Next

          ' A copy of the finished item query is kept in sNota, because objGenecCmd.CommandText is
          ' overwritten by each product lookup that follows.
          sNota = objGenecCmd.CommandText

          If oADOSeven.GenericReadSql(objDtVenda, objGenecCmd, "PRODUTO", Nothing, True) AndAlso objDtVenda.Rows.Count > 0 Then
            Dim iSeq As Integer
            ' One NotaProduto is built per returned item row. The wait dialog shows the product
            ' currently being processed.
            For iSeq = 0 To objDtVenda.Rows.Count - 1
              With objDtVenda

                oMsg.lblMSG.Text = "Produto: " & objDtVenda.Rows(iSeq).Item("DSC_PRODUTO")
                oMsg.Refresh()
                oMsg.lblMSG.Refresh()

                Dim oDados As New ClassNota.Nota.NotaProduto
                oDados = New ClassNota.Nota.NotaProduto
                oDados.iSeqFis = iSeq + 1
                oDados.dDesc1 = objDtVenda.Rows(iSeq).Item("VLR_DESC_1")
                oDados.dDesc2 = objDtVenda.Rows(iSeq).Item("VLR_DESC_2")
                oDados.dDesc3 = objDtVenda.Rows(iSeq).Item("VLR_DESC_3")
                oDados.dDescCx = objDtVenda.Rows(iSeq).Item("VLR_DESC_CAIXA")
                oDados.dQtde = objDtVenda.Rows(iSeq).Item("QTD_PEDIDO")
                oDados.sCodProduto = objDtVenda.Rows(iSeq).Item("COD_PRODUTO")
                oDados.dVlrCpa = objDtVenda.Rows(iSeq).Item("VLR_ITEM")
                oDados.dVlrVda = objDtVenda.Rows(iSeq).Item("VLR_ITEM")
                oDados.sDscProduto = objDtVenda.Rows(iSeq).Item("DSC_PRODUTO")
                oDados.sNroVenda = objDtVenda.Rows(iSeq).Item("NRO_MOVIMENTACAO")
                oDados.dCoo = objDtVenda.Rows(iSeq).Item("COO")
                oDados.sCdMaq = objDtVenda.Rows(iSeq).Item("IDE_MAQUINA").ToString
                oDados.sOperacao = objDtVenda.Rows(iSeq).Item("FLG_OPERACAO")
                oDados.sControle = objDtVenda.Rows(iSeq).Item("FLG_CONTROLE").ToString
                oDados.dEmbalagem = objDtVenda.Rows(iSeq).Item("QTD_EMBALAGEM")
                ' Freight, expenses and other charges are summed into dDespesas while dFrete is
                ' left at zero, so all of these charges travel as expenses.
                oDados.dDespesas = objDtVenda.Rows(iSeq).Item("VLR_FRETE") + objDtVenda.Rows(iSeq).Item("VLR_DESPESAS") + objDtVenda.Rows(iSeq).Item("VLR_OUTROS")
                oDados.dFrete = 0
                oDados.sCEST = objDtVenda.Rows(iSeq).Item("DSC_CEST")
                oDados.scProdANVISA = objDtVenda.Rows(iSeq).Item("COD_MS")

                ' Only for an issuer in SP and when the item row carries a non-empty KEY_ACESSO:
                ' the key, with "CFE" removed after upper-casing, is added to the note's reference
                ' list. Duplicate keys are skipped and the list stops growing at 999 entries.
                If Not drEmpresa Is Nothing AndAlso drEmpresa.Item("UF").ToString.Trim = "SP" AndAlso _
                 objDtVenda.Columns.Contains("KEY_ACESSO") AndAlso objDtVenda.Rows(iSeq).Item("KEY_ACESSO").ToString.Trim <> String.Empty Then
                  sCnpjEst = objDtVenda.Rows(iSeq).Item("KEY_ACESSO").ToString.Trim
                  sCnpjEst = sCnpjEst.ToUpper.Replace("CFE", "")

                  If oNota.lstNrRef Is Nothing Then
                    oNota.lstNrRef = New List(Of String)
                  End If
                  Dim iIndex As Integer = oNota.lstNrRef.FindIndex(Function(p) p = sCnpjEst)
                  If iIndex < 0 AndAlso oNota.lstNrRef.Count < 999 Then

                    oNota.lstNrRef.Add(sCnpjEst)

                  End If

                End If

                oDTProd = New DataTable

                ' Tax setup lookup for this product. @FLGCGCPF is "N" when the client document has
                ' at most 11 characters and "S" otherwise. @FLGESTADO is "F" when the client's
                ' state differs from the issuer's and "D" when they match.
                objGenecCmd.CommandText = ComandoTxt.Produto(sAux.ToUpper = "S", publica.oCliDataRow.Item("UF").ToString)
                With objGenecCmd.Parameters
                  .Clear()
                  .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                  .AddWithValue("@FLGTIPOOPERACAO", "A")
                  .AddWithValue("@UF", publica.oCliDataRow.Item("UF").ToString.ToUpper)
                  'SE CONSULTAR PRODUTO PELO CODIGO DE BARRA  MELHORAR PERFORMANCE
                  If sAux.ToUpper = "S" Then
                    .AddWithValue("@CODPRODUTO", Trim(objDtVenda.Rows(iSeq).Item("COD_PRODUTO").ToString))
                  Else
                    .AddWithValue("@DSCPRODUTO", Trim(objDtVenda.Rows(iSeq).Item("DSC_PRODUTO").ToString))
                  End If
                  If publica.oCliDataRow.Item("cnpj_cpf").ToString.Trim.Length <= 11 Then
                    .AddWithValue("@FLGCGCPF", "N")
                  Else
                    .AddWithValue("@FLGCGCPF", "S")
                  End If

                  If publica.oCliDataRow.Item("UF").ToString.ToUpper <> drEmpresa.Item("UF").ToString.ToUpper Then
                    .AddWithValue("@FLGESTADO", "F")
                  Else
                    .AddWithValue("@FLGESTADO", "D")
                  End If

                End With
                oDTProd = New DataTable

                ' Only the first returned row is used. If no row comes back, a message is shown
                ' and the whole note is abandoned at the Else branch below.
                If oADOSeven.GenericReadSql(oDTProd, objGenecCmd, "DADOS", Nothing, True) AndAlso oDTProd.Rows.Count > 0 Then

                  oDados.dVlrIpi = oDTProd.Rows(0).Item("VALOR_IPI")
                  oDados.sCodTipoProduto = Trim(oDTProd.Rows(0).Item("COD_TIPO_PRODUTO").ToString)
                  oDados.sCodBarra = Trim(oDTProd.Rows(0).Item("COD_PRODUTO").ToString)
                  ' NCM, situation, taxation and origin are required. If any one is DBNull, a
                  ' message is shown, PNota becomes False and the method exits; the items already
                  ' built are discarded.
                  If oDTProd.Rows(0).Item("COD_CLASSIFICACAO") IsNot System.DBNull.Value Then

                    oDados.sCodClassificacao = Trim(oDTProd.Rows(0).Item("COD_CLASSIFICACAO").ToString)

                  Else
                    MessageBox.Show("Verifique no Cadastro de Operação Fiscal o Campo NCM!" & vbNewLine & _
                                     "Produto: " & objDtVenda.Rows(iSeq).Item("DSC_PRODUTO"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    PNota = False
                    Exit Function

                  End If
                  If oDTProd.Rows(0).Item("COD_SITUACAO") IsNot System.DBNull.Value Then

                    oDados.sCodSituacao = Trim(oDTProd.Rows(0).Item("COD_SITUACAO").ToString)
                  Else
                    MessageBox.Show("Verifique no Cadastro de Operação Fiscal o Campo Situação!" & vbNewLine & _
                                     "Produto: " & objDtVenda.Rows(iSeq).Item("DSC_PRODUTO"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    PNota = False
                    Exit Function

                  End If
                  If oDTProd.Rows(0).Item("COD_TRIBUTACAO") IsNot System.DBNull.Value Then

                    oDados.sTributado = Trim(oDTProd.Rows(0).Item("COD_TRIBUTACAO").ToString)
                    oDados.dTributacao = oDTProd.Rows(0).Item("PER_TRIBUTACAO")
                  Else
                    MessageBox.Show("Verifique no Cadastro de Operação Fiscal o Campo Tributação!" & vbNewLine & _
                                     "Produto: " & objDtVenda.Rows(iSeq).Item("DSC_PRODUTO"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    PNota = False
                    Exit Function

                  End If

                  If oDTProd.Rows(0).Item("COD_ORIGEM") IsNot System.DBNull.Value Then
                    oDados.sCdOrigem = Trim(oDTProd.Rows(0).Item("COD_ORIGEM"))

                  Else
                    MessageBox.Show("Verifique no Cadastro de Operação Fiscal o Campo Código Origem !" & vbNewLine & _
                                     "Produto: " & objDtVenda.Rows(iSeq).Item("DSC_PRODUTO"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    PNota = False
                    Exit Function

                  End If

                  oDados.sCdPis = oDTProd.Rows(0).Item("COD_PIS").ToString.Trim
                  oDados.sCdCofins = oDTProd.Rows(0).Item("COD_COFINS").ToString.Trim
                  oDados.dPerPis = oDTProd.Rows(0).Item("PER_PIS")
                  oDados.dPerCofins = oDTProd.Rows(0).Item("PER_COFINS")
                  oDados.sDscClassificacao = Trim(oDTProd.Rows(0).Item("DSC_CLASSIFICACAO").ToString)

                  oDados.sCfop = Trim(oDTProd.Rows(0).Item("COD_CFOP").ToString)
                  oDados.sDscCfop = Trim(oDTProd.Rows(0).Item("DSC_CFOP").ToString)

                  oDados.sCdUnidade = Trim(oDTProd.Rows(0).Item("COD_UNIDADE").ToString)
                  ' Net item total, example: a quantity of 2 at 10.00 with discounts of 1.00, 0, 0
                  ' and a box discount of 0.50 gives 2 * (10 - 1.50) = 17.00.
                  oDados.dProdUf = oDados.dQtde * (oDados.dVlrVda - (oDados.dDesc1 + oDados.dDesc2 + oDados.dDesc3 + oDados.dDescCx))
                  oDados.dIcmsUf = oDTProd.Rows(0).Item("PER_DESTINO")

                  ' Origin codes 1, 2, 3 and 8 force an interstate rate of 4; every other origin
                  ' takes PER_INTER from the tax setup.
                  If oDados.sCdOrigem = "1" OrElse oDados.sCdOrigem = "2" OrElse oDados.sCdOrigem = "3" OrElse oDados.sCdOrigem = "8" Then
                    oDados.dInterEst = 4
                  Else
                    oDados.dInterEst = oDTProd.Rows(0).Item("PER_INTER")
                  End If

                  ' The destination share is only taken from PER_IDESTINO when a destination rate
                  ' exists. Convert.ToInt32 rounds it to a whole number.
                  If oDados.dIcmsUf > 0 Then
                    oDados.dInterPart = Convert.ToInt32(oDTProd.Rows(0).Item("PER_IDESTINO"))

                  Else

                    oDados.dInterPart = 0
                  End If

                  ' The rate difference is applied to the net total, example: destination 18 and
                  ' interstate 12 on 17.00 gives |3.06 - 2.04| = 1.02. With PER_IORIGEM 40 and
                  ' PER_IDESTINO 60, that becomes 0.408 for dValorIcmsUf and 0.612 for
                  ' dValorIcmsRem.
                  Dim dDifAliq As Decimal = System.Math.Abs((((oDados.dIcmsUf * oDados.dProdUf) / 100) - (((oDados.dInterEst) * oDados.dProdUf) / 100)))


                  oDados.dValorIcmsUf = (dDifAliq * Convert.ToInt32(oDTProd.Rows(0).Item("PER_IORIGEM"))) / 100
                  oDados.dValorIcmsRem = (dDifAliq * Convert.ToInt32(oDTProd.Rows(0).Item("PER_IDESTINO"))) / 100
                  oDados.dFCPUF = oDTProd.Rows(0).Item("FCP_DESTINO")
                  ' The FCP value is the rate applied to the net total, for example 2% of 17.00 =
                  ' 0.34, passed through objAUX.FormatDec with iCasasVlr decimal places. It is
                  ' zero when the rate is zero.
                  If oDados.dFCPUF = 0 Then
                    oDados.dValorFCPUF = 0
                  Else
                    oDados.dValorFCPUF = objAUX.FormatDec(((oDados.dProdUf * oDados.dFCPUF) / 100), iCasasVlr, True)
                  End If
                  oDados.dPER_REDUCAO = oDTProd.Rows(0).Item("PER_REDUCAO")

                Else

                  MessageBox.Show("Verifique Cadastro de Operação Fiscal !" & vbNewLine & _
                                  "Produto: " & objDtVenda.Rows(iSeq).Item("DSC_PRODUTO"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                  PNota = False
                  Exit Function

                End If
                ' The ALTERNATIVO cell starts empty for the user to fill. The code and sequence
                ' written here are the keys used to match the FormSequencial result back to each
                ' item.
                oGridDespesa.Rows.Add(New Object() {oDados.sCodProduto, oDados.sDscProduto, oDados.iSeqFis, String.Empty, oDados.sCdUnidade})
                oColProduto.Add(oDados)

              End With
            Next
            ' When "Dados Especiais" is "S", FormSequencial is shown modally with the item grid
            ' and, if the client has one, the supplier code.
            Configuracao(Me, "NOTA FISCAL", "Dados Especiais", sConfigDadosESpeciais, ConfiguracaoEnum.Numerico, String.Empty, sCodLoja, Auxiliar.TipoConexao.Geral, "R")

            If sConfigDadosESpeciais.ToUpper = "S" Then

              OFrmSeq._ProdGrid = oGridDespesa
              OFrmSeq._bCheck = False
              If Not publica.oCliDataRow Is Nothing AndAlso publica.oCliDataRow.Item("COD_FORNECEDOR").ToString <> String.Empty Then

                OFrmSeq._sCodFor = publica.oCliDataRow.Item("COD_FORNECEDOR").ToString
              End If

              OFrmSeq.ShowDialog(Me)

              ' Unless the form reports _bF9, each item is looked up in _dtSeq by its original
              ' code and sequence. A non-blank order number, alternative code, note sequence or
              ' unit then replaces the item's value, and the updated item is stored back in the
              ' list.
              If Not OFrmSeq._bF9 Then
                For ix = 0 To oColProduto.Count - 1

                  aDesp = OFrmSeq._dtSeq.Select("COD_PRODUTO = '" & oColProduto(ix).sCodProduto & "' AND " &
                                                "IDE_SEQFIS = '" & oColProduto(ix).iSeqFis & "'")
                  With aDesp(0)

                    If Not aDesp Is Nothing AndAlso aDesp.Count > 0 Then

                      oItemNota = oColProduto.Item(ix)
                      If .Item("NRO_PEDIDO").ToString.Trim <> String.Empty Then
                        oItemNota.sNroPedido = .Item("NRO_PEDIDO").ToString
                      End If
                      If .Item("COD_ALTERNATIVO").ToString.Trim <> String.Empty Then
                        oItemNota.sCodProduto = .Item("COD_ALTERNATIVO").ToString
                      End If
                      If .Item("IDE_SEQNOTA").ToString.Trim <> String.Empty Then
                        oItemNota.iSeqFis = .Item("IDE_SEQNOTA").ToString
                      End If
                      If .Item("COD_UNIDADE").ToString.Trim <> String.Empty Then
                        oItemNota.sCdUnidade = .Item("COD_UNIDADE").ToString
                      End If
                      oColProduto(ix) = oItemNota
                    End If

                  End With


                Next
              End If
            End If


            ' The recipient comes from the client row and the issuer from drEmpresa. The issuer's
            ' DDD and street number are left empty. The wait dialog is closed here, before the
            ' dialogs that may follow.
            If bEntrou AndAlso Not publica.oCliDataRow Is Nothing Then
              Destinatario.sCodCliente = publica.oCliDataRow.Item("COD_CLIENTE").ToString
              Destinatario.sBairro = publica.oCliDataRow.Item("BAIRRO").ToString
              Destinatario.sComplemento = publica.oCliDataRow.Item("COMPLEMENTO").ToString
              Destinatario.sDscEndereco = publica.oCliDataRow.Item("NOME_LOGRADOURO").ToString
              Destinatario.sDscEstadual = publica.oCliDataRow.Item("INSC_ESTADUAL").ToString
              Destinatario.sDscRazao = publica.oCliDataRow.Item("RAZAO_SOCIAL").ToString
              Destinatario.sEmail = PegaEmail(publica.oCliDataRow.Item("COD_CLIENTE"), objGenecCmd.Connection)
              Destinatario.sMunicipio = publica.oCliDataRow.Item("MUNICIPIO").ToString
              Destinatario.sNroCep = publica.oCliDataRow.Item("NRO_CEP").ToString
              Destinatario.sNroCnpj = publica.oCliDataRow.Item("CNPJ_CPF").ToString
              Destinatario.sNroDDD = publica.oCliDataRow.Item("NRO_DDD").ToString
              Destinatario.sNroImovel = publica.oCliDataRow.Item("NRO_IMOVEL").ToString
              Destinatario.sNroTel = publica.oCliDataRow.Item("NRO_FONE").ToString
              Destinatario.sUF = publica.oCliDataRow.Item("UF").ToString
              Destinatario.sFlagCliente = "C"
              If publica.oCliDataRow.Table.Columns.Contains("COD_SUFRAMA") Then
                ' COD_SUFRAMA is only read when the client table has that column, so client rows
                ' without it are handled.
                Destinatario.sCodSuframa = GetValueDBNull(publica.oCliDataRow.Item("COD_SUFRAMA").ToString, "")
              End If
              If Not drEmpresa Is Nothing Then
                Emitente.sCodCliente = Trim(drEmpresa.Item("COD_LOJA").ToString)
                Emitente.sBairro = Trim(drEmpresa.Item("DSC_BAIRRO").ToString)
                Emitente.sComplemento = Trim(drEmpresa.Item("DSC_COMPLEMENTO").ToString)
                Emitente.sDscEndereco = Trim(drEmpresa.Item("DSC_ENDERECO").ToString)
                Emitente.sDscEstadual = Trim(drEmpresa.Item("DSC_INSCRICAO_ESTADUAL").ToString)
                Emitente.sDscRazao = Trim(drEmpresa.Item("DSC_RAZAO_SOCIAL").ToString)
                Emitente.sEmail = drEmpresa.Item("DSC_EMAIL").ToString
                Emitente.sMunicipio = Trim(drEmpresa.Item("DSC_MUNICIPIO").ToString)
                Emitente.sNroCep = Trim(drEmpresa.Item("NRO_CEP").ToString)
                Emitente.sNroCnpj = Trim(drEmpresa.Item("NRO_CNPJ").ToString)
                Emitente.sNroDDD = String.Empty
                Emitente.sNroImovel = String.Empty
                Emitente.sNroTel = Trim(drEmpresa.Item("NRO_TELEFONE").ToString)
                Emitente.sUF = Trim(drEmpresa.Item("UF").ToString)

              End If

              Auxiliar.FechaShow(oMsg)

            End If

            ' Fixed note header values. The "999" series and "55" model are the starting values
            ' passed to Configuracao, which reads the stored CONVENIO settings into these same
            ' fields.
            oNota.sUsuario = sUser
            oNota.sCodOperacao = "V"
            oNota.sIdePedido = String.Empty
            oNota.sNroSerie = "999"
            oNota.sNroModelo = "55"
            oNota.sNroNota = String.Empty
            oNota.sNrNfe = String.Empty
            oNota.sData = String.Empty
            oNota.sOperacao = "S"
            oNota.sChave = String.Empty
            oNota.sMsg = String.Empty

            Configuracao(Me, "CONVENIO", "SERIE", oNota.sNroSerie, ConfiguracaoEnum.Numerico, String.Empty, sCodLoja, Auxiliar.TipoConexao.Geral, "RW")
            Configuracao(Me, "CONVENIO", "MODELO", oNota.sNroModelo, ConfiguracaoEnum.Numerico, String.Empty, sCodLoja, Auxiliar.TipoConexao.Geral, "RW")


            ' Carrier data is only filled when the client row has a non-empty COD_FABRICANTE.
            If publica.oCliDataRow.Item("COD_FABRICANTE").ToString <> String.Empty Then

              With publica.oCliDataRow

                oTransp.sCnpj = .Item("CNPJCPF_TRANSPORTADORA").ToString
                ' The carrier address is split at its first comma. For example, "Rua A, 123" gives
                ' iPos 5, so the street is "Rua A" and the number taken from ", 123" is "123".
                ' Without a comma, the whole text is the street and the number is empty.
                Dim iPos As Integer = .Item("DSC_ENDERECO_TRANSPORTADORA").ToString.IndexOf(",")
                If iPos >= 0 Then

                  oTransp.sEndereco = Mid(.Item("DSC_ENDERECO_TRANSPORTADORA").ToString, 1, iPos).Replace(",", "")
                  oTransp.strTranspVolume.sNumero = Mid(.Item("DSC_ENDERECO_TRANSPORTADORA").ToString, iPos + 1, (.Item("DSC_ENDERECO_TRANSPORTADORA").ToString.Length - iPos)).Replace(",", "").Trim

                Else

                  oTransp.sEndereco = .Item("DSC_ENDERECO_TRANSPORTADORA").ToString
                  oTransp.strTranspVolume.sNumero = String.Empty

                End If
                oTransp.sInscricao = .Item("INSCRICAO_ESTADUAL_TRANSPORTADORA").ToString
                oTransp.sMunicipio = .Item("DSC_MUNICIPIO_TRANSPORTADORA").ToString
                oTransp.sRazao = .Item("DSC_RAZAO_TRANSPORTADORA").ToString
                oTransp.sUf = .Item("UF_TRANSPORTADORA").ToString
              End With
            End If
            oDTProd = New DataTable
            objGenecCmd.CommandText = StringConexao.SelecionaNfe()

            objGenecCmd.Parameters.Clear()
            objGenecCmd.Parameters.AddWithValue("@CODLOJA", sCodLoja)
            objGenecCmd.Parameters.AddWithValue("@NROMODELO", oNota.sNroModelo)
            ' The series is bound as an integer, so a non-numeric series setting throws and is
            ' reported through the Catch block.
            objGenecCmd.Parameters.AddWithValue("@NROSERIE", Convert.ToInt32(oNota.sNroSerie))
            If oADOSeven.GenericReadSql(oDTProd, objGenecCmd, "NFE", Nothing, True) Then

              ' When the query returns no rows or a zero QTD_NFE for this store, model and series,
              ' FormInicial is shown modally with the series and model before the note is
              ' recorded.
              If (oDTProd.Rows.Count = 0) OrElse oDTProd.Rows(0).Item("QTD_NFE") = 0 Then

                OFrmInicial._sNroSerie = oNota.sNroSerie
                OFrmInicial._sNroModelo = oNota.sNroModelo
                OFrmInicial._sTerminal = String.Empty
                OFrmInicial.ShowDialog(Me)

              End If
            End If
            ' Sums the payments of the same marked sales, excluding the listed payment codes, by
            ' reusing the OR conditions from objTx and the same parameters. If the sum is not
            ' null, the user is asked, with No as the default, whether to treat it as a discount;
            ' only Yes sets dValorOutros.
            If objTx.ToString.Trim <> String.Empty Then

              oDTProd = New DataTable
              objGenecCmd.CommandText = "SELECT
                                          SUM(VLR_PAGAMENTO) AS VLR_PAGAMENTO
                                          FROM TB_PAGAMENTOS
                                          WHERE
                                          COD_MEIO_PAGAMENTO NOT IN ('4','9','10','11') AND (
" & objTx.ToString.Trim & ")"
              objGenecCmd.Parameters.Clear()
              For Each oPar As KeyValuePair(Of String, String) In oParFiltro
                objGenecCmd.Parameters.AddWithValue(oPar.Key, oPar.Value)
              Next

              If oADOSeven.GenericReadSql(oDTProd, objGenecCmd, "OUTROS", Nothing, True) AndAlso oDTProd.Rows.Count > 0 Then
                If oDTProd.Rows(0).Item("VLR_PAGAMENTO") IsNot System.DBNull.Value Then

                  If MessageBox.Show(Me, "Inclui Outras Formas de Pagamento Como Desconto ?", "Atenção", _
                                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                    sConfigOutrasFormas = "S"

                  Else
                    sConfigOutrasFormas = "N"

                  End If
                  If sConfigOutrasFormas = "S" Then
                    dValorOutros = oDTProd.Rows(0).Item("VLR_PAGAMENTO")
                  End If

                End If

              End If
            End If

            ' The return value becomes whatever GravaNotaFiscal reports. dValorOutros stays zero
            ' unless the user accepted the other payments as a discount.
            PNota = ClassNota.Nota.GravaNotaFiscal(Me, Emitente, Destinatario, oColProduto, oNota, oTransp, Auxiliar.TipoConexao.Geral, Nothing, "S", String.Empty, Nothing, "7", False, "5929", dValorOutros)

            ' When there is a message and the debug "Mostrar" flag is "S", the message is shown
            ' and the saved item query is written to NotaPrazo.txt. The old file is deleted first,
            ' so OpenOrCreate starts an empty file.
            If sMsg <> String.Empty Then

              If sMostrar.ToUpper = "S" Then

                MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If IO.File.Exists(CurDir() & "\NotaPrazo.txt") Then

                  IO.File.Delete(CurDir() & "\NotaPrazo.txt")

                End If

                sOut = New IO.StreamWriter(New IO.FileStream(CurDir() & "\NotaPrazo.txt", IO.FileMode.OpenOrCreate))
                sOut.WriteLine(sNota)
                sOut.Close()

              End If
            End If

          End If

        End With
      End If
    Catch ex As Exception
      ' Every failure reaches the caller as a new Exception carrying only the prefixed message
      ' text.
      Throw New Exception("Erro Pnota " & vbNewLine & ex.Message)

    Finally
      ' Runs on every exit, including the early Exit Function paths: the wait dialog is closed,
      ' and the dump writer is closed if it was opened.
      Auxiliar.FechaShow(oMsg)
      If sOut IsNot Nothing Then sOut.Close()
    End Try

  End Function
End Class
