' Loads the products listed in a collector file into a grid, matches each against the store's
' product data, and on confirmation writes either a stock movement ("M") or an inventory
' adjustment ("I") to the database. On Shown, MontaGrid chooses the mode: inventory mode if
' _sNroInv is set, movement mode otherwise. It then queries the products, fills the visible grid
' through AlimentaGrid and, in inventory mode, fills a hidden grid of inventory products missing
' from the file. GravaSql builds one growing command text in the shared _oComando from header
' parameters, per-item SQL and stock updates, and runs it in flushes and a final execution.
' Callers must set the public fields before the form is shown.
Imports System.IO
Imports Auxiliares.Publicas
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik

Public Class FormVisualiza
  ''' <summary>
  ''' Collector rows read as COD_PRODUTO and QTD_CONTADA. AlimentaGrid deletes each row it matches,
  ''' and MontaGrid then writes the codes of the rows still present to Critica.txt.
  ''' </summary>
  Public _dtArq As New DataTable
  ''' <summary>
  ''' Operation code. "E" adds the counted quantity to stock, "S" subtracts it, and "A" sets stock
  ''' to the counted quantity. AtualizaCabecalho maps these codes to ENT, SAI or ACE.
  ''' </summary>
  Public _sFlgOpe As New String(String.Empty)
  ''' <summary>
  ''' A non-empty value switches MontaGrid to inventory mode, where this number must name an
  ''' inventory that is not finalized.
  ''' </summary>
  Public _sNroInv As New String(String.Empty)
  Public _sLoja As New String(String.Empty)
  ''' <summary>
  ''' Header description for movements. A blank or all-space value falls back to "COLETOR".
  ''' </summary>
  Public _sDscHist As New String(String.Empty)
  ''' <summary>
  ''' When true, the same quoted code list is also passed to SelectProduto as the alternative-code
  ''' list. When false, that list is empty.
  ''' </summary>
  Public _bAlternativo As Boolean = False
  ''' <summary>
  ''' Shared command whose CommandText accumulates header and item SQL during GravaSql. Its
  ''' parameters are set by AtualizaCabecalho and reused by every execution.
  ''' </summary>
  Private _oComando As New GenericCommand
  Private _oAdo As New ADOSeven.GenericSql
  ''' <summary>
  ''' Movement date from MontaGrid. VerPrimeiro takes its first eight characters as the day.
  ''' </summary>
  Private _sDtMov As New String(String.Empty)
  ''' <summary>
  ''' Filled by GeraMovimentacao in movement mode and cleared at the start of each save.
  ''' </summary>
  Private _sNroMov As New String(String.Empty)
  ''' <summary>
  ''' "I" for inventory, "M" for movement. Set only by MontaGrid, and read by almost every other
  ''' method.
  ''' </summary>
  Private _sTpMov As New String(String.Empty)
  ''' <summary>
  ''' Running totals, reset in GravaSql and summed per row while SQL is built. They reach the header
  ''' through AtualizaCabecalho(False).
  ''' </summary>
  Private _dVlrInf As Decimal
  Private _dVlrEst As Decimal
  ''' <summary>
  ''' Off-screen grid with the inventory products that are absent from the file. Filled only in
  ''' inventory mode; GravaSql sets their stock to zero.
  ''' </summary>
  Private _dgPrdInv As New DataGridView

  ''' <summary>
  ''' Clicking a cell's content toggles the current row's selection by reusing the F5 path.
  ''' </summary>
  Private Sub DadosDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ProdutosDataGridView.CellContentClick
    Try
      Call F5Button_Click(sender, New System.EventArgs)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro DadosDataGridView_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    Finally

    End Try
  End Sub

  ''' <summary>
  ''' Toggles the SEL check of the current row only.
  ''' </summary>
  Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
    Try
      ' The key handler calls these click methods directly, so this check is what blocks shortcuts
      ' while stsBotoes or a running click has disabled the button.
      If Not F5Button.Enabled Then Exit Sub

      F5Button.Select()
      F5Button.Enabled = False

      Seleciona(False)

      F5Button.Enabled = True
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    Finally
    End Try
  End Sub

  ''' <summary>
  ''' Sets every row's SEL to the opposite of the first row's value.
  ''' </summary>
  Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
    Try
      If Not F6Button.Enabled Then Exit Sub

      F6Button.Select()
      F6Button.Enabled = False

      Seleciona(True)

      F6Button.Enabled = True
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    Finally
    End Try
  End Sub

  Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
    Try
      If Not F9Button.Enabled Then Exit Sub

      F9Button.Select()
      F9Button.Enabled = False

      Sair()

      F9Button.Enabled = True
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    Finally
    End Try
  End Sub

  ''' <summary>
  ''' Asks for confirmation, then saves. On success the form closes. bCancel separates a user "No"
  ''' at the inventory prompt from a real failure, so no failure message is shown in that case.
  ''' </summary>
  Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
    Dim bCancel As Boolean = False
    Try
      If Not F12Button.Enabled Then Exit Sub

      F12Button.Select()
      F12Button.Enabled = False

      If MessageBox.Show(Me, "Confirma Alteração de Estoque ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
        If GravaSql(bCancel) Then
          MessageBox.Show(Me, "Movimentação Efetuada Com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
          Sair()
        Else
          If Not bCancel Then
            MessageBox.Show(Me, "Não Foi Possível Efetuar a Movimentação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Stop)
          End If
        End If
      End If

      F12Button.Enabled = True
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    End Try
  End Sub

  ''' <summary>
  ''' Adds the grid columns, then adds one row per product in dtProduto, with the current stock,
  ''' counted quantity, difference, resulting stock and direction ("E" or "S"). With bInv false,
  ''' only products found in _dtArq get a row. With bInv true, every product gets a row, and since
  ''' dQtdArq is never assigned on that path it stays 0, which targets zero stock.
  ''' </summary>
  Private Sub AlimentaGrid(dtProduto As DataTable, ByRef dgGrid As DataGridView, bInv As Boolean)
    Dim dQtdArq As Decimal
    Dim dQtdEst As Decimal
    Dim dQtdDif As Decimal
    Dim dQtdAtual As Decimal
    Dim dValorTot As Decimal
    Dim dQtAlterado As Decimal
    Dim sCodProduto As New String(String.Empty)
    Dim sDescri As New String(String.Empty)
    Dim sMov As New String(String.Empty)
    Dim sDsMov As New String(String.Empty)
    Dim bTemArq As Boolean = False
    Dim bCanProd As Boolean = False
    Try

      If bInv Then
        sDsMov = "Inventario "
      End If

      Call Desenhar(dgGrid)

      'Alimenta os Produtos Conforme Arquivo
      For iCont As Integer = 0 To dtProduto.Rows.Count - 1
        sCodProduto = dtProduto.Rows(iCont)("COD_PRODUTO").ToString.Trim
        ' Above 500 rows, progress is shown every 500 rows. Otherwise it is shown on every row.
        If dtProduto.Rows.Count > 500 Then
          If iCont Mod 500 = 0 Then
            Refresh()
            Call Mensagem("Preenche Produto " & sDsMov & CStr(iCont + 1) & " De " & CStr(dtProduto.Rows.Count))
          End If
        Else
          Refresh()
          Call Mensagem("Preenche Produto " & sDsMov & CStr(iCont + 1) & " De " & CStr(dtProduto.Rows.Count))
        End If

        If bInv Then
          bTemArq = True
        Else
          ' Linear search for the product's code in the file rows. Deleting the match means a
          ' duplicate code in dtProduto finds nothing the second time, unless the file also
          ' repeats it.
          For iCont2 As Integer = 0 To _dtArq.Rows.Count - 1
            If sCodProduto = _dtArq.Rows(iCont2)("COD_PRODUTO") Then
              dQtdArq = CDec(_dtArq.Rows(iCont2)("QTD_CONTADA"))
              _dtArq.Rows(iCont2).Delete()
              bTemArq = True
              Exit For
            End If
          Next
        End If

        If bTemArq Then
          With dtProduto.Rows(iCont)
            dQtdAtual = CDec(.Item("QTA_ESTOQUE"))
            ' Inventory rows aim at dQtdArq, which is 0 here. Example: current stock 7 gives a
            ' difference of -7, turned into 7 with direction "S" and resulting stock 0.
            If bInv Then
              dQtdEst = dQtdArq
              dQtdDif = dQtdEst - dQtdAtual
              If dQtdDif > 0 Then
                sMov = "E"
              Else
                dQtdDif = -dQtdDif
                sMov = "S"
              End If
              sDescri = "ACERTO"
            Else
              Select Case _sFlgOpe
                ' Example: counted 5, stock 10 gives resulting stock 15 and difference 5.
                Case "E"
                  dQtdEst = dQtdArq + dQtdAtual
                  dQtdDif = dQtdArq
                  sMov = "E"
                  sDescri = "ENTRADA"
                Case "S"
                  ' Example: counted 5, stock 10 gives resulting stock 5 and difference 5. A count
                  ' above the stock yields a negative result.
                  dQtdEst = dQtdAtual - dQtdArq
                  dQtdDif = dQtdArq
                  sMov = "S"
                  sDescri = "SAÍDA"
                Case "A"
                  ' Example: counted 4, stock 10 gives a difference of -6, turned into 6 with
                  ' direction "S". A zero difference also ends as "S" with 0.
                  dQtdEst = dQtdArq
                  dQtdDif = dQtdEst - dQtdAtual
                  If dQtdDif > 0 Then
                    sMov = "E"
                  Else
                    dQtdDif = -dQtdDif
                    sMov = "S"
                  End If
                  sDescri = "ACERTO"
              End Select
            End If

            ' In inventory mode the computed description is replaced by "INVENTÁRIO" for every
            ' row.
            If _sTpMov = "M" Then
              ProdutosDataGridView.Columns("NRO_INVENTARIO").Visible = False
            Else
              sDescri = "INVENTÁRIO"
            End If

            ' The row is marked for the fiscal insert only when the product's own FLG_OPERACAO
            ' equals the computed direction. A null flag leaves it false.
            If .Item("FLG_OPERACAO") IsNot DBNull.Value AndAlso sMov = CStr(.Item("FLG_OPERACAO")) Then
              bCanProd = True
            End If
            ' A manual adjustment values the counted quantity, not the difference. Example:
            ' counted 4, stock 10, VALOR_COMPRA 3 gives 12 instead of 18.
            If _sTpMov = "M" AndAlso _sFlgOpe = "A" Then
              dQtAlterado = dQtdArq
            Else
              dQtAlterado = dQtdDif
            End If

            ' Unlike the stock value in AlimentaProdutos, this total is not divided by the package
            ' quantity.
            dValorTot = CDec(dQtAlterado * (.Item("VALOR_COMPRA")))

            ' Values are positional and must follow Desenhar's column order. The difference goes
            ' into QTD_PEDIDO, the resulting stock into QTD_ESTOQUE_ALT, dValorTot into
            ' VALOR_LIQUIDO and bCanProd into FISCAL. Every row starts with SEL checked and
            ' FLG_PRIMEIRO empty.
            dgGrid.Rows.Add(.Item("COD_PRODUTO").ToString,
                                              .Item("DSC_PRODUTO").ToString,
                                              objAUX.FormatDec(CStr(.Item("QTA_ESTOQUE")), ProPublicas.iCasasQtd, True),
                                              objAUX.FormatDec(CStr(dQtdArq), ProPublicas.iCasasQtd, True),
                                              objAUX.FormatDec(CStr(dQtdDif), ProPublicas.iCasasQtd, True),
                                              objAUX.FormatDec(CStr(dQtdEst), ProPublicas.iCasasQtd, True),
                                              sDescri,
                                              sMov,
                                              _sNroInv,
                                              True,
                                              .Item("COD_UNIDADE").ToString,
                                              .Item("FLAG_KIT").ToString,
                                              .Item("FLAG_CONTROLE").ToString,
                                              String.Empty,
                                              .Item("VALOR_PMU"),
                                              .Item("VALOR_COMPRA"),
                                              .Item("QTA_EMBALAGEM"),
                                              dValorTot,
                                              bCanProd,
                                              .Item("COD_MVA").ToString,
                                              .Item("COD_PIS").ToString,
                                              .Item("FLG_PIS").ToString,
                                              .Item("COD_COFINS").ToString,
                                              .Item("FLG_COFINS").ToString,
                                              .Item("VLR_IPI"),
                                              .Item("COD_TRIBUTACAO").ToString,
                                              .Item("PER_TRIBUTACAO"),
                                              .Item("COD_SITUACAO").ToString,
                                              .Item("PER_SITUACAO"),
                                              .Item("DSC_CLASSIFICACAO").ToString,
                                              .Item("COD_CFOP").ToString,
                                              .Item("COD_ORIGEM").ToString,
                                              .Item("FLG_CGCPF").ToString)
          End With
          ' Reset both flags so the next product starts unmatched and non-fiscal.
          bTemArq = False
          bCanProd = False
        End If
      Next
    Catch ex As Exception
      ' The error is shown but not passed on, so rows added before it stay in the grid.
      MessageBox.Show(Me, ex.Message, "Erro AlimentaEstrutura", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    Finally
      MsgLabel.Text = String.Empty
    End Try
  End Sub

  ''' <summary>
  ''' Returns the SQL for one selected row: an item insert (fiscal or plain), then an inventory
  ''' update in inventory mode, then a stock update. It also adds to both totals. iSeq is shared
  ''' with AlimentaProdutosZera, so item sequence numbers continue across the zeroed rows and the
  ''' file rows.
  ''' </summary>
  Private Function AlimentaProdutos(dgGrid As DataGridView, icount As Integer, ByRef iSeq As Integer) As String
    Dim sCmdLoc As New String(String.Empty)
    Dim sFlgOpe As New String(String.Empty)
    Dim dQtdPed As Decimal = 0
    Try
      With dgGrid.Rows(icount)
        iSeq += 1

        ' VALOR_LIQUIDO holds the total computed in AlimentaGrid. The sum becomes the header's
        ' informed value.
        _dVlrInf += .Cells("VALOR_LIQUIDO").Value
        ' Stock value is quantity times unit cost, where unit cost is purchase value divided by
        ' package quantity. Example: stock 10, VALOR_COMPRA 24, QTA_EMBALAGEM 12 gives 20. A
        ' package quantity of zero throws here. The catch then passes the error on, so the save
        ' stops.
        _dVlrEst += .Cells("QTD_ESTOQUE").Value * (.Cells("VALOR_COMPRA").Value / .Cells("QTA_EMBALAGEM").Value)
        ' A manual adjustment records "A" with the counted quantity. Other cases record the row's
        ' direction with the difference held in QTD_PEDIDO.
        If _sFlgOpe = "A" AndAlso _sTpMov = "M" Then
          sFlgOpe = "A"
        Else
          sFlgOpe = .Cells("FLG_OPERACAO").Value
        End If

        If sFlgOpe = "A" Then
          dQtdPed = CDec(.Cells("QTD_CONTADA").Value)
        Else
          dQtdPed = CDec(.Cells("QTD_PEDIDO").Value)
        End If

        ' Runs one query per row to decide the first-movement flag for the day.
        .Cells("FLG_PRIMEIRO").Value = VerPrimeiro(.Cells("COD_PRODUTO").Value, _sDtMov)

        If CBool(.Cells("FISCAL").Value) Then
          sCmdLoc = ClassComando.InsertMovItensF(.Cells("COD_PRODUTO").Value, .Cells("DSC_PRODUTO").Value, iSeq, .Cells("VALOR_COMPRA").Value,
                                                 .Cells("VALOR_LIQUIDO").Value, .Cells("QTA_EMBALAGEM").Value, .Cells("QTD_ESTOQUE_ALT").Value,
                                                 dQtdPed, .Cells("QTD_ESTOQUE").Value, .Cells("VALOR_PMU").Value, .Cells("COD_MVA").Value, sFlgOpe,
                                                 .Cells("FLG_PRIMEIRO").Value, .Cells("FLG_KIT").Value, .Cells("FLG_CONTROLE").Value, .Cells("COD_PIS").Value,
                                                 .Cells("COD_COFINS").Value, .Cells("FLG_COFINS").Value, .Cells("FLG_PIS").Value, .Cells("VLR_IPI").Value,
                                                 .Cells("COD_TRIBUTACAO").Value, .Cells("COD_SITUACAO").Value, .Cells("PER_SITUACAO").Value,
                                                  .Cells("DSC_CLASSIFICACAO").Value, .Cells("COD_CFOP").Value, .Cells("COD_ORIGEM").Value, .Cells("FLG_CGCPF").Value, .Cells("PER_TRIBUTACAO").Value, .Cells("COD_UNIDADE").Value)
        Else
          sCmdLoc = ClassComando.InsertMovItens(.Cells("COD_PRODUTO").Value, .Cells("DSC_PRODUTO").Value, iSeq, .Cells("VALOR_COMPRA").Value, .Cells("VALOR_LIQUIDO").Value,
                                      .Cells("QTA_EMBALAGEM").Value, .Cells("QTD_ESTOQUE_ALT").Value, dQtdPed,
                                      .Cells("QTD_ESTOQUE").Value, .Cells("VALOR_PMU").Value, sFlgOpe, .Cells("FLG_PRIMEIRO").Value,
                                      .Cells("FLG_KIT").Value, .Cells("FLG_CONTROLE").Value, .Cells("COD_UNIDADE").Value, .Cells("DSC_CLASSIFICACAO").Value)
        End If

        ' Product codes are quoted with apostrophes doubled, the same way MontaGrid builds its
        ' code lists.
        If _sTpMov = "I" Then
          sCmdLoc += ClassComando.UpDateInvProduto("'" & .Cells("COD_PRODUTO").Value.ToString.Replace("'", "''") & "'", .Cells("QTD_ESTOQUE_ALT").Value)
        End If

        ' Stock is set to the resulting quantity QTD_ESTOQUE_ALT, not changed by the difference.
        sCmdLoc += ClassComando.UpdateEstoque(CDec(.Cells("QTD_ESTOQUE_ALT").Value), "'" & .Cells("COD_PRODUTO").Value.ToString.Replace("'", "''") & "'") & vbCrLf

      End With

      AlimentaProdutos = sCmdLoc
    Catch ex As Exception
      ' Passing the error on makes GravaSql's catch report it and return False.
      Throw New Exception("Erro AlimentaProdutos" & vbNewLine & ex.Message)
    End Try
  End Function

  ''' <summary>
  ''' Handles one hidden inventory row: adds its stock value to _dVlrEst, advances iSeq and sets
  ''' FLG_PRIMEIRO. It always returns an empty string. GravaSql appends the zeroing stock and
  ''' inventory updates for these rows as comma-separated code lists.
  ''' </summary>
  Private Function AlimentaProdutosZera(dgGrid As DataGridView, icount As Integer, ByRef iSeq As Integer) As String
    Dim sFlgOpe As New String(String.Empty)
    Dim dQtdPed As Decimal = 0
    Try
      AlimentaProdutosZera = String.Empty
      With dgGrid.Rows(icount)

        iSeq += 1

        _dVlrEst += .Cells("QTD_ESTOQUE").Value * (.Cells("VALOR_COMPRA").Value / .Cells("QTA_EMBALAGEM").Value)

        ' Values set by AlimentaGrid with bInv true: for positive stock, direction "S" with the
        ' whole current stock as the quantity.
        sFlgOpe = .Cells("FLG_OPERACAO").Value
        dQtdPed = CDec(.Cells("QTD_PEDIDO").Value)

        .Cells("FLG_PRIMEIRO").Value = VerPrimeiro(.Cells("COD_PRODUTO").Value, _sDtMov)

        If CBool(.Cells("FISCAL").Value) Then
          ClassComando.InsertMovItensF(.Cells("COD_PRODUTO").Value, .Cells("DSC_PRODUTO").Value, iSeq, .Cells("VALOR_COMPRA").Value, .Cells("VALOR_LIQUIDO").Value, .Cells("QTA_EMBALAGEM").Value, .Cells("QTD_ESTOQUE_ALT").Value, dQtdPed, .Cells("QTD_ESTOQUE").Value, .Cells("VALOR_PMU").Value, .Cells("COD_MVA").Value, sFlgOpe, .Cells("FLG_PRIMEIRO").Value, .Cells("FLG_KIT").Value, .Cells("FLG_CONTROLE").Value, .Cells("COD_PIS").Value, .Cells("COD_COFINS").Value, .Cells("FLG_COFINS").Value, .Cells("FLG_PIS").Value, .Cells("VLR_IPI").Value, .Cells("COD_TRIBUTACAO").Value, .Cells("COD_SITUACAO").Value, .Cells("PER_SITUACAO").Value, .Cells("DSC_CLASSIFICACAO").Value, .Cells("COD_CFOP").Value, .Cells("COD_ORIGEM").Value, .Cells("FLG_CGCPF").Value, .Cells("PER_TRIBUTACAO").Value, .Cells("COD_UNIDADE").Value)
        Else
          ClassComando.InsertMovItens(.Cells("COD_PRODUTO").Value, .Cells("DSC_PRODUTO").Value, iSeq, .Cells("VALOR_COMPRA").Value, .Cells("VALOR_LIQUIDO").Value, .Cells("QTA_EMBALAGEM").Value, .Cells("QTD_ESTOQUE_ALT").Value, dQtdPed, .Cells("QTD_ESTOQUE").Value, .Cells("VALOR_PMU").Value, sFlgOpe, .Cells("FLG_PRIMEIRO").Value, .Cells("FLG_KIT").Value, .Cells("FLG_CONTROLE").Value, .Cells("COD_UNIDADE").Value, .Cells("DSC_CLASSIFICACAO").Value)
        End If

      End With
    Catch ex As Exception
      ' Unlike AlimentaProdutos, errors here are only shown, so the save goes on with the next
      ' row.
      MessageBox.Show(Me, ex.Message, "Erro AlimentaProdutosZera", MessageBoxButtons.OK, MessageBoxIcon.Stop)
      AlimentaProdutosZera = String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Sets the header parameters and, when bOnlyParamentros is false, also appends the header SQL to
  ''' the command. GravaSql calls it with True before the items, so flushes mid-loop have
  ''' parameters. It calls it again with False at the end to append the header text and reload the
  ''' parameters with the final totals. Parameters are cleared on every call.
  ''' </summary>
  Private Sub AtualizaCabecalho(bOnlyParamentros As Boolean)
    Dim sDsObs As New String(String.Empty)
    Dim sFlgOpe As New String(String.Empty)
    Try
      ' Inventory mode updates the inventory record instead of inserting a movement, and uses
      ' _sNroInv as the number.
      If _sTpMov = "I" Then
        If Not bOnlyParamentros Then
          _oComando.CommandText += ClassComando.UpdateInventario() & vbCrLf
        End If

        With _oComando.Parameters
          .Clear()
          .AddWithValue("@CODLOJA", _sLoja)
          .AddWithValue("@NROMOVIMENTACAO", _sNroInv)
          .AddWithValue("@DTAMOVIMENTACAO", _sDtMov)
          .AddWithValue("@CODUSUARIO", ProPublicas.sUser)
          .AddWithValue("@VLRINFORMADO", _dVlrInf)
          .AddWithValue("@VLRESTOQUE", _dVlrEst)
          .AddWithValue("@DSCOPERACAO", "INVENTARIO")
          .AddWithValue("@FLGMOVIMENTACAO", "I")
        End With

      Else
        ' Any code other than "E" or "S", including "A", maps to "ACE".
        If _sFlgOpe = "E" Then
          sFlgOpe = "ENT"
        ElseIf _sFlgOpe = "S" Then
          sFlgOpe = "SAI"
        Else
          sFlgOpe = "ACE"
        End If

        If _sDscHist.Trim <> String.Empty Then
          sDsObs = _sDscHist
        End If

        If sDsObs = String.Empty Then
          sDsObs = "COLETOR"
        End If

        If Not bOnlyParamentros Then
          _oComando.CommandText += ClassComando.InsertMovimentacao & vbCrLf
        End If

        'INSERT DA MOVIMENTAÇÃO
        With _oComando.Parameters
          .Clear()
          .AddWithValue("@CODLOJA", _sLoja)
          .AddWithValue("@CODUSUARIO", ProPublicas.sUser)
          .AddWithValue("@DSCOPERACAO", "MOVIMENTACAO")
          .AddWithValue("@FLGMOVIMENTACAO", "M")
          .AddWithValue("@FLGOPERACAO", _sFlgOpe)
          .AddWithValue("@NROMOVIMENTACAO", _sNroMov)
          .AddWithValue("@DTAMOVIMENTACAO", _sDtMov)
          .AddWithValue("@CODOCORRENCIAESTOQUE", sFlgOpe)
          .AddWithValue("@DTAHRANOTA", _sDtMov)
          .AddWithValue("@DSCMOVIMENTACAO", sDsObs)
          .AddWithValue("@VLROPERACAO", _dVlrInf)
        End With
      End If
    Catch ex As Exception
      ' The error is only shown, so GravaSql still runs the command with whatever text and
      ' parameters it holds.
      MessageBox.Show(Me, ex.Message, "Erro AtualizaCabecalho", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    End Try
  End Sub

  ''' <summary>
  ''' Defines every column that the other methods read by name. The order must match the positional
  ''' values in AlimentaGrid's Rows.Add. It runs once per grid it fills.
  ''' </summary>
  Private Sub Desenhar(ByRef dgvGRid As DataGridView)
    Dim oFont As New Font("Arial", 10, FontStyle.Bold)
    ' SEL marks the rows GravaSql saves. The hidden FISCAL column decides between the fiscal and
    ' the plain item insert.
    Dim CHKSel As New DataGridViewCheckBoxColumn
    Dim CHKFiscal As New DataGridViewCheckBoxColumn

    With CHKSel
      .FalseValue = False
      .TrueValue = True
      .ValueType = System.Type.GetType("Boolean")
      .Name = "SEL"
      .HeaderText = ""
      .Width = 30
    End With

    With CHKFiscal
      .FalseValue = False
      .TrueValue = True
      .ValueType = System.Type.GetType("Boolean")
      .Name = "FISCAL"
      .HeaderText = ""
      .Width = 30
      .Visible = False
    End With

    Try
      With dgvGRid
        .Columns.Add("COD_PRODUTO", "Cod. Produto")
        .Columns("COD_PRODUTO").Width = 110
        .Columns("COD_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        .Columns("COD_PRODUTO").DefaultCellStyle.Font = oFont

        .Columns.Add("DSC_PRODUTO", "Descrição")
        .Columns("DSC_PRODUTO").Width = 220
        .Columns("DSC_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        .Columns("DSC_PRODUTO").DefaultCellStyle.Font = oFont

        .Columns.Add("QTD_ESTOQUE", "Estoque Atual")
        .Columns("QTD_ESTOQUE").Width = 80
        .Columns("QTD_ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        .Columns("QTD_ESTOQUE").ValueType = System.Type.GetType("Decimal")
        .Columns("QTD_ESTOQUE").DefaultCellStyle.Font = oFont

        .Columns.Add("QTD_CONTADA", "Qtd. Contada")
        .Columns("QTD_CONTADA").Width = 80
        .Columns("QTD_CONTADA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        .Columns("QTD_CONTADA").ValueType = System.Type.GetType("Decimal")
        .Columns("QTD_CONTADA").DefaultCellStyle.Font = oFont

        ' Hidden. Holds the movement quantity (the difference) used as the item quantity for
        ' non-adjustment rows.
        .Columns.Add("QTD_PEDIDO", "QTD_PEDIDO")
        .Columns("QTD_PEDIDO").ValueType = System.Type.GetType("Decimal")
        .Columns("QTD_PEDIDO").Visible = False

        ' Resulting stock. Written to the product by UpdateEstoque.
        .Columns.Add("QTD_ESTOQUE_ALT", "Estoque")
        .Columns("QTD_ESTOQUE_ALT").Width = 80
        .Columns("QTD_ESTOQUE_ALT").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        .Columns("QTD_ESTOQUE_ALT").ValueType = System.Type.GetType("Decimal")
        .Columns("QTD_ESTOQUE_ALT").DefaultCellStyle.Font = oFont

        .Columns.Add("FLG_MOVIMENTACAO", "Movimentação")
        .Columns("FLG_MOVIMENTACAO").Width = 120
        .Columns("FLG_MOVIMENTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
        .Columns("FLG_MOVIMENTACAO").DefaultCellStyle.Font = oFont

        .Columns.Add("FLG_OPERACAO", "FLG_OPERACAO")
        .Columns("FLG_OPERACAO").Visible = False
        .Columns("FLG_OPERACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        .Columns("FLG_OPERACAO").DefaultCellStyle.Font = oFont

        .Columns.Add("NRO_INVENTARIO", "Nro. Inventário")
        .Columns("NRO_INVENTARIO").Width = 100
        .Columns("NRO_INVENTARIO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        .Columns("NRO_INVENTARIO").DefaultCellStyle.Font = oFont


        .Columns.Add(CHKSel)

        .Columns.Add("COD_UNIDADE", "COD_UNIDADE")
        .Columns("COD_UNIDADE").Visible = False

        .Columns.Add("FLG_KIT", "FLG_KIT")
        .Columns("FLG_KIT").Visible = False

        .Columns.Add("FLG_CONTROLE", "FLG_CONTROLE")
        .Columns("FLG_CONTROLE").Visible = False

        .Columns.Add("FLG_PRIMEIRO", "FLG_PRIMEIRO")
        .Columns("FLG_PRIMEIRO").Visible = False

        .Columns.Add("VALOR_PMU", "VALOR_PMU")
        .Columns("VALOR_PMU").ValueType = System.Type.GetType("Decimal")
        .Columns("VALOR_PMU").Visible = False

        .Columns.Add("VALOR_COMPRA", "VALOR_COMPRA")
        .Columns("VALOR_COMPRA").ValueType = System.Type.GetType("Decimal")
        .Columns("VALOR_COMPRA").Visible = False

        .Columns.Add("QTA_EMBALAGEM", "QTA_EMBALAGEM")
        .Columns("QTA_EMBALAGEM").ValueType = System.Type.GetType("Decimal")
        .Columns("QTA_EMBALAGEM").Visible = False

        ' Hidden. Holds the quantity-times-purchase-value total that is summed into _dVlrInf.
        .Columns.Add("VALOR_LIQUIDO", "VALOR_LIQUIDO")
        .Columns("VALOR_LIQUIDO").ValueType = System.Type.GetType("Decimal")
        .Columns("VALOR_LIQUIDO").Visible = False

        .Columns.Add(CHKFiscal)

        .Columns.Add("COD_MVA", "COD_MVA")
        .Columns("COD_MVA").Visible = False

        .Columns.Add("COD_PIS", "COD_PIS")
        .Columns("COD_PIS").Visible = False

        .Columns.Add("FLG_PIS", "FLG_PIS")
        .Columns("FLG_PIS").Visible = False

        .Columns.Add("COD_COFINS", "COD_COFINS")
        .Columns("COD_COFINS").Visible = False

        .Columns.Add("FLG_COFINS", "FLG_COFINS")
        .Columns("FLG_COFINS").Visible = False

        .Columns.Add("VLR_IPI", "VLR_IPI")
        .Columns("VLR_IPI").ValueType = System.Type.GetType("Decimal")
        .Columns("VLR_IPI").Visible = False

        .Columns.Add("COD_TRIBUTACAO", "COD_TRIBUTACAO")
        .Columns("COD_TRIBUTACAO").Visible = False

        .Columns.Add("PER_TRIBUTACAO", "PER_TRIBUTACAO")
        .Columns("PER_TRIBUTACAO").ValueType = System.Type.GetType("Decimal")
        .Columns("PER_TRIBUTACAO").Visible = False

        .Columns.Add("COD_SITUACAO", "COD_SITUACAO")
        .Columns("COD_SITUACAO").Visible = False

        .Columns.Add("PER_SITUACAO", "PER_SITUACAO")
        .Columns("PER_SITUACAO").ValueType = System.Type.GetType("Decimal")
        .Columns("PER_SITUACAO").Visible = False

        .Columns.Add("DSC_CLASSIFICACAO", "DSC_CLASSIFICACAO")
        .Columns("DSC_CLASSIFICACAO").Visible = False

        .Columns.Add("COD_CFOP", "COD_CFOP")
        .Columns("COD_CFOP").Visible = False

        .Columns.Add("COD_ORIGEM", "COD_ORIGEM")
        .Columns("COD_ORIGEM").Visible = False

        .Columns.Add("FLG_CGCPF", "FLG_CGCPF")
        .Columns("FLG_CGCPF").Visible = False

      End With
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    End Try
  End Sub

  ''' <summary>
  ''' The connection must be set before MontaGrid queries. The form closes if loading fails or no
  ''' product row was added.
  ''' </summary>
  Private Sub FormVisualiza_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    Try
      _oComando.Connection = GenericCommand.GenericConnection

      If Not MontaGrid() Then
        Call Sair()
      ElseIf ProdutosDataGridView.Rows.Count = 0 Then
        MessageBox.Show(Me, "Não Foi Possivel Carregar Produtos" & vbCrLf & "Verifique Arquivo Selecionado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Call Sair()
      End If


    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro FormVisualiza_Shown", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    End Try
  End Sub

  ''' <summary>
  ''' Reads NRO_MOVIMENTACAO from the first row returned for the store into _sNroMov. Returns False
  ''' when the query fails or returns no rows.
  ''' </summary>
  Private Function GeraMovimentacao() As Boolean
    Dim dtLoc As New DataTable
    Try
      GeraMovimentacao = False
      ' This overwrites the shared command text. GravaSql clears it again before building the save
      ' SQL.
      _oComando.CommandText = ClassComando.SelectMaxMovimentacao(_sLoja)
      If _oAdo.GenericReadSql(dtLoc, _oComando, "Movimentacao", Nothing, True) AndAlso dtLoc.Rows.Count > 0 Then
        _sNroMov = CStr(dtLoc.Rows(0)("NRO_MOVIMENTACAO"))
        GeraMovimentacao = True
      End If
    Catch ex As Exception
      GeraMovimentacao = False
      MessageBox.Show(Me, ex.Message, "Erro GeraMovimentacao", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    End Try
  End Function

  ''' <summary>
  ''' Saves in this order: header number or confirmation, header parameters, zeroing of hidden
  ''' inventory rows, selected file rows, and finally the header SQL with the totals. Buttons stay
  ''' disabled throughout and are re-enabled in Finally.
  ''' </summary>
  Private Function GravaSql(ByRef bCancel As Boolean) As Boolean
    Dim sLstProd As String = String.Empty
    Dim iSeq As Integer

    Try
      stsBotoes(False)
      _sNroMov = String.Empty
      GravaSql = False
      iSeq = 0
      _dVlrInf = 0
      _dVlrEst = 0

      Refresh()
      Call Mensagem("Aguarde... ")
      'Gerar Movimentação
      If _sTpMov = "M" AndAlso Not GeraMovimentacao() Then
        MessageBox.Show(Me, "Não Foi Possivel Gerar Cabeçalho de Movimentação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Exit Function
      ElseIf _sTpMov = "I" AndAlso MessageBox.Show(Me, "O Estoque Dos Demais Produtos do Inventário " & _sNroInv & " Não Presentes no Arquivo Serão Zerados ." & vbCrLf & "Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
        bCancel = True
        Exit Function
      End If

      _oComando.CommandText = String.Empty
      Call AtualizaCabecalho(True)

      iSeq = 0

      ' Codes are gathered into a quoted comma list such as "'A','B'," for set-based zeroing.
      If _dgPrdInv.Rows.Count > 0 Then
        For iCont As Integer = 0 To _dgPrdInv.Rows.Count - 1
          With _dgPrdInv.Rows(iCont)
          End With
          _oComando.CommandText += AlimentaProdutosZera(_dgPrdInv, iCont, iSeq)
          sLstProd += "'" & _dgPrdInv.Rows(iCont).Cells("COD_PRODUTO").Value.ToString.Replace("'", "''") & "',"
          ' Above 500 rows, the accumulated text is executed and cleared at every index that is a
          ' multiple of 500, starting at index 0. Smaller grids are executed only at the end.
          If _dgPrdInv.Rows.Count > 500 Then
            If iCont Mod 500 = 0 Then
              Refresh()
              Call Mensagem("Zerando Produto " & CStr(iCont + 1) & " De " & CStr(_dgPrdInv.Rows.Count))
              ' Drops the trailing comma. Example: "'A','B'," becomes "'A','B'".
              sLstProd = sLstProd.Substring(0, sLstProd.Length - 1)
              _oComando.CommandText += ClassComando.UpdateEstoque(0, sLstProd) & vbCrLf
              _oComando.CommandText += ClassComando.UpDateInvProduto(sLstProd, 0) & vbCrLf
              ' A failed flush ends the save with GravaSql False. F12 then also shows its generic
              ' failure message.
              If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True) Then
                MessageBox.Show(Me, "Erro ao Grava Informações", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
              End If
              sLstProd = String.Empty
              _oComando.CommandText = String.Empty
            End If
          Else
            Refresh()
            Call Mensagem("Zerando Produto " & CStr(iCont + 1) & " De " & CStr(_dgPrdInv.Rows.Count))
          End If
        Next

        ' The remainder is appended but not executed here. It runs with the later item text.
        If sLstProd <> String.Empty Then
          sLstProd = sLstProd.Substring(0, sLstProd.Length - 1)
          _oComando.CommandText += ClassComando.UpdateEstoque(0, sLstProd) & vbCrLf
          _oComando.CommandText += ClassComando.UpDateInvProduto(sLstProd, 0) & vbCrLf
        End If

      End If

      ' Only checked rows are written.
      For iCont As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
        If CBool(ProdutosDataGridView.Rows(iCont).Cells("SEL").Value) Then
          _oComando.CommandText += AlimentaProdutos(ProdutosDataGridView, iCont, iSeq)
          ' A mid-loop flush happens only when the row at a multiple of 500 is itself checked.
          If ProdutosDataGridView.Rows.Count > 500 Then
            If iCont Mod 500 = 0 Then
              Refresh()
              Call Mensagem("Grava Produto " & CStr(iCont + 1) & " De " & CStr(ProdutosDataGridView.Rows.Count))
              If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True) Then
                MessageBox.Show(Me, "Erro ao Grava Informações", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
              End If
              _oComando.CommandText = String.Empty
            End If
          Else
            Refresh()
            Call Mensagem("Grava Produto " & CStr(iCont + 1) & " De " & CStr(ProdutosDataGridView.Rows.Count))
          End If
        End If
      Next

      ' Appends the header SQL and refreshes the parameters with the final totals before the last
      ' execution.
      Call AtualizaCabecalho(False)
      If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True) Then
        GravaSql = True
      End If
    Catch ex As Exception
      GravaSql = False
      MessageBox.Show(Me, ex.Message, "Erro GravaSql", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    Finally
      MsgLabel.Text = String.Empty
      stsBotoes(True)
    End Try
  End Function

  Public Delegate Sub _MSG(ByVal sMsg As String)
  ''' <summary>
  ''' When called from another thread, it re-invokes itself on the UI thread. Otherwise it sets and
  ''' repaints the label so progress shows during long loops. A thread abort is ignored.
  ''' </summary>
  Private Sub Mensagem(ByVal smsg As String)
    Dim Msg As _MSG = Nothing
    Try
      If Me.InvokeRequired Then
        Msg = New _MSG(AddressOf Mensagem)
        Me.Invoke(Msg, New Object() {smsg})
      Else
        MsgLabel.Text = smsg
        MsgLabel.Refresh()
        Me.Refresh()
      End If
    Catch ex As System.Threading.ThreadAbortException
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Erro Mensagem", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    End Try
  End Sub

  ''' <summary>
  ''' Decides the mode, builds a quoted list of the file's codes, fills the hidden inventory grid,
  ''' then the visible grid, and writes the codes that were not found to a file. Returns True even
  ''' when no product matched; Shown checks the row count.
  ''' </summary>
  Private Function MontaGrid() As Boolean
    Dim dtProdutoLOC As New DataTable
    Dim dtLocInv As New DataTable
    Dim aDatas As New Auxiliares.Data
    Dim sCodigos As New String(String.Empty)
    Dim sCdProdAlt As New String(String.Empty)
    Dim sArquivo As New String(String.Empty)
    Dim sLista As New String(String.Empty)
    Dim oArq As FileStream = Nothing
    Dim oSFiles As New SFiles
    Try
      stsBotoes(False)
      MontaGrid = False
      _sTpMov = String.Empty
      'Verificar se tem Inventário Aberto
      If _sNroInv <> String.Empty Then
        _oComando.CommandText = ClassComando.SelectInventario()

        With _oComando.Parameters
          .Clear()
          .AddWithValue("@NROINVENTARIO", _sNroInv)
          .AddWithValue("@CODLOJA", _sLoja)
        End With

        ' Stops when the inventory is not found or its status is "F".
        If Not _oAdo.GenericReadSql(dtLocInv, _oComando, "Inventario", Nothing, True) OrElse dtLocInv.Rows.Count = 0 Then
          MessageBox.Show(Me, "Inventário " & _sNroInv & " Não Localizado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
          Exit Function
        ElseIf dtLocInv.Rows(0)("STATUS_INVENTARIO") = "F" Then
          MessageBox.Show(Me, "Inventário " & _sNroInv & " Finalizado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
          Exit Function
        End If
        _sTpMov = "I"
      Else
        _sTpMov = "M"
      End If

      _sDtMov = aDatas.DToST(Util.PegaData(), False)

      'Primeiro Unificar os Codigos
      For iCont As Integer = 0 To _dtArq.Rows.Count - 1
        ' Progress is shown every 15 rows, skipping row 0.
        If iCont > 0 AndAlso iCont Mod 15 = 0 Then
          Refresh()
          Call Mensagem("Carregando Inf. Produto " & CStr(iCont + 1) & " de " & CStr(_dtArq.Rows.Count))
        End If

        If _bAlternativo Then
          sCdProdAlt += "'" & _dtArq.Rows(iCont)("COD_PRODUTO").ToString.Trim.Replace("'", "''") & "',"
        End If
        sCodigos += "'" & _dtArq.Rows(iCont)("COD_PRODUTO").ToString.Trim.Replace("'", "''") & "',"
      Next

      If sCodigos <> String.Empty Then
        sCodigos = sCodigos.Substring(0, sCodigos.Length - 1)
      End If

      If sCdProdAlt <> String.Empty Then
        sCdProdAlt = sCdProdAlt.Substring(0, sCdProdAlt.Length - 1)
      End If

      Refresh()
      Call Mensagem("Verificando Produtos Zerados....")

      ' Only inventory mode looks up inventory products that are not in the list, and feeds them
      ' to the hidden grid with bInv true.
      If _sTpMov = "I" Then
        dtLocInv = New DataTable
        _oComando.CommandText = ClassComando.SelectProdutosZerados(_sLoja, _sNroInv, sCodigos)

        If _oAdo.GenericReadSql(dtLocInv, _oComando, "TB_INVENTARIO_PRODUTO", Nothing, False) AndAlso dtLocInv.Rows.Count > 0 Then
          MsgLabel.Text = String.Empty
          Call AlimentaGrid(dtLocInv, _dgPrdInv, True)

        End If
      End If

      Refresh()
      Call Mensagem("Verificando Produtos....")
      _oComando.CommandText = ClassComando.SelectProduto(_sLoja, sCodigos, sCdProdAlt, _sFlgOpe, _sNroInv)
      If _oAdo.GenericReadSql(dtProdutoLOC, _oComando, "Produto", Nothing, False) AndAlso dtProdutoLOC.Rows.Count > 0 Then
        MsgLabel.Text = String.Empty
        Call AlimentaGrid(dtProdutoLOC, ProdutosDataGridView, False)
        ' Runs after AlimentaGrid has deleted the matched file rows, so only unmatched codes are
        ' listed. If no product came back at all, no list is built.
        For iCont As Integer = 0 To _dtArq.Rows.Count - 1
          sLista += _dtArq.Rows(iCont)("COD_PRODUTO").ToString & vbCrLf
        Next
      End If

      If sLista <> String.Empty Then
        ' Written to the current directory and replaced on each run.
        sArquivo = CurDir() & "\Critica.txt"
        If File.Exists(sArquivo) Then
          File.Delete(sArquivo)
        End If
        If oSFiles.CriarArquivo(sArquivo, oArq, 5000) Then
          oSFiles.AddText(oArq, sLista)
        End If
        If oArq IsNot Nothing Then
          oArq.Close()
        End If
        MessageBox.Show(Me, "Não Localizamos Todos os Produto Por Favor Verifique" & vbCrLf & "Arquivo de Crítica Gerado:" & vbCrLf & sArquivo & vbCrLf & "Por favor Verifique.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If

      MontaGrid = True
    Catch ex As Exception
      MontaGrid = False
      MessageBox.Show(Me, ex.Message, "Erro MontaGrid", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    Finally
      MsgLabel.Text = String.Empty
      stsBotoes(True)
    End Try
  End Function

  Private Sub Sair()
    Try
      Me.Close()
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    End Try
  End Sub

  ''' <summary>
  ''' With bTodos false, only the current row's check is flipped. With bTodos true, every row gets
  ''' the opposite of row 0's value. Example: if row 0 is checked, all rows become unchecked.
  ''' </summary>
  Private Sub Seleciona(bTodos As Boolean)
    Dim iRow As Integer = -1
    Dim bSel As Boolean = False
    Try
      If ProdutosDataGridView.RowCount > 0 Then
        iRow = ProdutosDataGridView.CurrentRow.Index
        bSel = Not ProdutosDataGridView.Rows(0).Cells("SEL").Value
        If Not bTodos Then
          ProdutosDataGridView.Rows(iRow).Cells("SEL").Value = Not ProdutosDataGridView.Rows(iRow).Cells("SEL").Value
        Else
          stsBotoes(False)
          Refresh()
          Call Mensagem("Selecionando Produtos")
          For iCont As Integer = 0 To ProdutosDataGridView.RowCount - 1
            If ProdutosDataGridView.Rows.Count > 500 Then
              If iCont Mod 500 = 0 Then
                Refresh()
                Call Mensagem("Selecionando Produto " & CStr(iCont + 1) & " De " & CStr(ProdutosDataGridView.Rows.Count))
              End If
            Else
              Refresh()
              Call Mensagem("Selecionando Produto " & CStr(iCont + 1) & " De " & CStr(ProdutosDataGridView.Rows.Count))
            End If
            ProdutosDataGridView.Rows(iCont).Cells("SEL").Value = bSel
          Next
          stsBotoes(True)
        End If
        ProdutosDataGridView.Select()
      End If

    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro Seleciona", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    Finally
      MsgLabel.Text = String.Empty
    End Try
  End Sub

  ''' <summary>
  ''' Enables or disables all four buttons and the grid together. The Enabled checks in the click
  ''' handlers rely on this.
  ''' </summary>
  Private Sub stsBotoes(bAtiva As Boolean)
    Try
      F5Button.Enabled = bAtiva
      F6Button.Enabled = bAtiva
      F9Button.Enabled = bAtiva
      F12Button.Enabled = bAtiva
      ProdutosDataGridView.Enabled = bAtiva
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro stsBotoes", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    End Try
  End Sub

  ''' <summary>
  ''' Returns "S" when the query for this store, product and day finds no row, or a row with a null
  ''' COD_PRODUTO. Otherwise it returns "N". It uses its own command because it runs while
  ''' _oComando's text is still being built, and reusing that command would overwrite the text.
  ''' </summary>
  Private Function VerPrimeiro(sCodProd As String, sDtMov As String) As String
    Dim sDtIni As New String(String.Empty)
    Dim sDtFim As New String(String.Empty)
    Dim dt As New DataTable
    Dim oCmd As New GenericCommand
    Try
      ' The first eight characters are taken as the day. A shorter string throws, and the catch
      ' returns "N".
      sDtIni = sDtMov.Substring(0, 8) & " 00:00:00"
      sDtFim = sDtMov.Substring(0, 8) & " 23:59:59"

      oCmd.Connection = GenericCommand.GenericConnection
      oCmd.CommandText = StringConexao.VerificaPrimeiro(_sLoja, sCodProd, sDtIni, sDtFim)
      VerPrimeiro = "N"
      If _oAdo.GenericReadSql(dt, oCmd, "Produto", Nothing, True) AndAlso dt.Rows.Count > 0 Then
        If dt.Rows(0)("COD_PRODUTO") IsNot DBNull.Value Then
          VerPrimeiro = "N"
        Else
          VerPrimeiro = "S"
        End If
      Else
        VerPrimeiro = "S"
      End If
    Catch ex As Exception
      VerPrimeiro = "N"
      MessageBox.Show(Me, ex.Message, "Erro VerPrimeiro", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    End Try
  End Function

  Private Sub FormVisualiza_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    Try
      ' Enter and Space act like F5 and toggle the current row. Escape closes the form directly,
      ' and the other function keys go through the button handlers.
      Select Case e.KeyData
        Case Keys.F5, Keys.Enter, Keys.Space
          Call F5Button_Click(sender, New System.EventArgs)
        Case Keys.F6
          Call F6Button_Click(sender, New System.EventArgs)
        Case Keys.Escape
          Call Sair()
        Case Keys.F9
          Call F9Button_Click(sender, New System.EventArgs)
        Case Keys.F12
          Call F12Button_Click(sender, New System.EventArgs)
      End Select
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro FormVisualiza_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Stop)
    End Try
  End Sub
End Class
