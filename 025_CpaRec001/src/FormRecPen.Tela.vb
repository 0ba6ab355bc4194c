' Handles the screen-level work of a goods-receiving form. It resizes the product grid, enables
' and resets the input controls, sends the received items to a separate price database and builds
' the SQL text for the invoice header. The resize handler scales column widths and fonts from the
' form width and keeps the last font it created in a field, so that font can be disposed on the
' next resize. GravaPreco reads the price-server settings and opens its own connection. It clears
' a log table, then runs one batched script of store, supplier, product and movement inserts
' inside a transaction. InsertNota fills the _Nota structure from the form fields and appends the
' generated insert to _sAux instead of executing it, while IniciaTela clears fields and flags and
' locks item entry.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports Almevik.StringConexao
Imports Almevik.ProPublicas

Partial Public Class FormRecPen
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Font built by the last wide resize, kept so it can be disposed once the grid columns have been
  ''' switched to a newer font.
  ''' </summary>
  Private _oFontG As Font

  Private Sub FormRec001_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
    Dim oFontG As Font = Nothing
    Try
      ' The ColumnCount check avoids column lookups before the grid has columns. Above 800 pixels,
      ' size and widths follow the form width: at width 1000 the font is 10-point bold Arial,
      ' CODIGO gets 95, DESCRICAO 85, the six numeric columns 93 each and ORDEM 1000\20-10 = 40.
      If ProdutosDataGridView.ColumnCount > 0 AndAlso Me.Size.Width > 800 Then
        oFontG = New Font("Arial", Me.Size.Width \ 100, FontStyle.Bold)
        ProdutosDataGridView.Columns("CODIGO").DefaultCellStyle.Font = oFontG
        ProdutosDataGridView.Columns("CODIGO").Width = (Me.Size.Width \ 10) - 5
        ProdutosDataGridView.Columns("DESCRICAO").DefaultCellStyle.Font = oFontG
        ProdutosDataGridView.Columns("DESCRICAO").Width = (Me.Size.Width \ 10) - 15
        ProdutosDataGridView.Columns("PEDIDO").DefaultCellStyle.Font = oFontG
        ProdutosDataGridView.Columns("PEDIDO").Width = (Me.Size.Width \ 10) - 7
        ProdutosDataGridView.Columns("RECEBIDO").DefaultCellStyle.Font = oFontG
        ProdutosDataGridView.Columns("RECEBIDO").Width = (Me.Size.Width \ 10) - 7
        ProdutosDataGridView.Columns("FALTAS").DefaultCellStyle.Font = oFontG
        ProdutosDataGridView.Columns("FALTAS").Width = (Me.Size.Width \ 10) - 7
        ProdutosDataGridView.Columns("DESCONTO").DefaultCellStyle.Font = oFontG
        ProdutosDataGridView.Columns("DESCONTO").Width = (Me.Size.Width \ 10) - 7
        ProdutosDataGridView.Columns("UNITARIO").DefaultCellStyle.Font = oFontG
        ProdutosDataGridView.Columns("UNITARIO").Width = (Me.Size.Width \ 10) - 7
        ProdutosDataGridView.Columns("LIQUIDO").DefaultCellStyle.Font = oFontG
        ProdutosDataGridView.Columns("LIQUIDO").Width = (Me.Size.Width \ 10) - 7
        ProdutosDataGridView.Columns("ORDEM").DefaultCellStyle.Font = oFontG
        ProdutosDataGridView.Columns("ORDEM").Width = (Me.Size.Width \ 20) - 10
        ' The previous font is disposed only after every column already points to the new one, so
        ' no column is left using a disposed font.
        If _oFontG IsNot Nothing Then _oFontG.Dispose()
        _oFontG = oFontG
      ElseIf ProdutosDataGridView.ColumnCount > 0 Then
        ' At 800 pixels or narrower the columns get fixed widths and the shared _oFontMin instead
        ' of a width-based font.
        ProdutosDataGridView.Columns("CODIGO").DefaultCellStyle.Font = _oFontMin
        ProdutosDataGridView.Columns("CODIGO").Width = 75
        ProdutosDataGridView.Columns("DESCRICAO").DefaultCellStyle.Font = _oFontMin
        ProdutosDataGridView.Columns("DESCRICAO").Width = 185
        ProdutosDataGridView.Columns("PEDIDO").DefaultCellStyle.Font = _oFontMin
        ProdutosDataGridView.Columns("PEDIDO").Width = 73
        ProdutosDataGridView.Columns("RECEBIDO").DefaultCellStyle.Font = _oFontMin
        ProdutosDataGridView.Columns("RECEBIDO").Width = 73
        ProdutosDataGridView.Columns("FALTAS").DefaultCellStyle.Font = _oFontMin
        ProdutosDataGridView.Columns("FALTAS").Width = 73
        ProdutosDataGridView.Columns("DESCONTO").DefaultCellStyle.Font = _oFontMin
        ProdutosDataGridView.Columns("DESCONTO").Width = 73
        ProdutosDataGridView.Columns("UNITARIO").DefaultCellStyle.Font = _oFontMin
        ProdutosDataGridView.Columns("UNITARIO").Width = 73
        ProdutosDataGridView.Columns("LIQUIDO").DefaultCellStyle.Font = _oFontMin
        ProdutosDataGridView.Columns("LIQUIDO").Width = 73
        ProdutosDataGridView.Columns("ORDEM").DefaultCellStyle.Font = _oFontMin
        ProdutosDataGridView.Columns("ORDEM").Width = 30
      End If
      ProdutosDataGridView.Refresh()
    Catch ex As Exception
      ' Errors such as an unknown column name are shown to the user instead of being propagated
      ' out of the event.
      MessageBox.Show(Me, ex.Message, "Erro Resize", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub

  ''' <summary>
  ''' Sends the received items to the price database when the store's FLG_PRECO flag is S. It
  ''' returns True only when the batched insert affects at least one row and commits. If the flag is
  ''' off or no server is configured, nothing is sent and the function keeps its default value of
  ''' False.
  ''' </summary>
  Private Function GravaPreco() As Boolean
    Dim cnPreco As New System.Data.SqlClient.SqlConnection()
    Dim cpDados As New System.Data.SqlClient.SqlCommand()
    Dim strSql As New System.Text.StringBuilder
    Dim dtbDad As New System.Data.DataTable
    Dim bAux As Boolean
    Dim cServerPreco As String = New String(String.Empty)
    Dim cUserPreco As String = "Preco"
    Dim cSenhaPreco As String = "SENHA_AQUI"
    Try

      ' In multi-store mode, when the working store differs from the logged-in company, the flag
      ' is read from that store's Empresa row. A failed read or an empty result counts as not
      ' enabled.
      If ProPublicas.bMultiloja AndAlso _sCodLoja <> Publicas.drEmpresa("COD_LOJA").ToString.Trim Then
        _oComando.CommandText = StringConexao.Empresas(_sCodLoja)
        If _oAdo.GenericReadSql(dtbDad, _oComando, "Empresa", Nothing, True) AndAlso dtbDad.Rows.Count > 0 Then
          bAux = dtbDad.Rows(0)("FLG_PRECO").ToString.ToUpper = "S"
        Else
          bAux = False
        End If
      Else
        bAux = Publicas.drEmpresa("FLG_PRECO").ToString.ToUpper = "S"
      End If
      If bAux Then
        cServerPreco = "203.0.113.10"

        ' Server, user and password are passed through Configuracao under the Preco section for
        ' the current store. The server value is checked after the call, and an empty one leaves
        ' the method without connecting.
        ProPublicas.Configuracao(Me, "Preco", "IP", cServerPreco, ConfiguracaoEnum.ADICIONAR, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "RW")
        If cServerPreco.Trim = String.Empty Then
          Exit Try
        End If
        ProPublicas.Configuracao(Me, "Preco", "User", cUserPreco, ConfiguracaoEnum.ADICIONAR, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
        ProPublicas.Configuracao(Me, "Preco", "Senha", cSenhaPreco, ConfiguracaoEnum.ADICIONAR, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")

        ' The connection always targets the Precos catalog on the configured server.
        cnPreco.ConnectionString = "Data Source=" & cServerPreco & "; User Id=" & cUserPreco & "; Initial Catalog=Precos;Password=" & cSenhaPreco & ";"
        cnPreco.Open()

        If cnPreco.State <> ConnectionState.Closed Then
          Try
            With cpDados
              .Connection = cnPreco
              ' The log cleanup runs on its own, outside the insert transaction. Its failure is
              ' reported, but the inserts below still run and can overwrite the False result.
              .CommandText = StringConexao.LimpaLogSql("PRECOS_LOG", 1)
              .ExecuteNonQuery()
            End With
          Catch ex As Exception
            If cpDados.Transaction IsNot Nothing Then
              cpDados.Transaction.Rollback()
            End If
            GravaPreco = False
            MessageBox.Show(Me, ex.Message, "Erro GravaPreco - LOG", MessageBoxButtons.OK, MessageBoxIcon.Error)
          End Try

          ' Every statement goes into one StringBuilder so a single ExecuteNonQuery sends the
          ' whole script. Store and supplier lines come first, ahead of the product and movement
          ' lines that use them.
          strSql.AppendLine(ClassComando.InsertLoja(_sCodLoja, _sDscLoja))
          strSql.AppendLine(ClassComando.InsertFornecedor(_drFabricante("COD_FABRICANTE"), _drFabricante("DSC_FANTASIA"), CpfcnpjTextBox.Text.Trim, _sCodLoja))
          For iLinha As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
            With ProdutosDataGridView.Rows(iLinha)
              ' Grid rows whose CODIGO fails ValidaEAN are skipped entirely. For the rows kept,
              ' CDec on LIQUIDO throws on a non-numeric cell, and the outer handler reports that
              ' error.
              If ValidaEAN(.Cells("CODIGO").Value) Then
                strSql.AppendLine(ClassComando.InsertProduto(.Cells("CODIGO").Value, .Cells("DESCRICAO").Value))
                strSql.AppendLine(ClassComando.InsertMovimentacao(_sCodLoja, .Cells("CODIGO").Value, .Cells("DESCRICAO").Value, .Cells("RECEBIDO").Value, _
                                                                  .Cells("DESCONTO").Value, .Cells("UNITARIO").Value, _sDtNota,
                                                                  _drFabricante("COD_FABRICANTE"), CpfcnpjTextBox.Text.Trim, CDec(.Cells("LIQUIDO").Value)))
              End If
            End With
          Next
          cpDados.CommandText = strSql.ToString
          If cpDados.CommandText <> String.Empty Then
            Try
              ' The transaction is opened on the same connection the command uses. ExecuteNonQuery
              ' returns the rows affected across the whole batch, so one inserted row is enough to
              ' make the result True.
              cpDados.Transaction = cpDados.Connection.BeginTransaction
              GravaPreco = cpDados.ExecuteNonQuery > 0
              cpDados.Transaction.Commit()
            Catch ex As Exception
              If cpDados.Transaction IsNot Nothing Then
                cpDados.Transaction.Rollback()
              End If
              GravaPreco = False
              MessageBox.Show(Me, ex.Message, "Erro GravaPreco - SQL", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
          Else
            GravaPreco = False
          End If
        Else
          MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco de Dados de Preço.", "GravaPreco", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
      End If

    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro GravaPreco", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      ' Runs on every path, including an early Exit Try, so an opened price connection is always
      ' closed here.
      If cnPreco.State <> ConnectionState.Closed Then
        cnPreco.Close()
      End If
    End Try
  End Function
  ''' <summary>
  ''' bStatus toggles the item-entry controls. The header fields change only when bF8 is True. F9 is
  ''' forced on whenever it was off, so with bF8 False it always ends enabled, and with bF8 True it
  ''' ends equal to bStatus.
  ''' </summary>
  Private Sub habilita(ByVal bStatus As Boolean, Optional ByVal bF8 As Boolean = False)
    Try
      ProdutoTextBox.Enabled = bStatus
      RecebidoTextBox.Enabled = bStatus
      F3Button.Enabled = bStatus
      F8Button.Enabled = bStatus
      F12Button.Enabled = bStatus
      If Not F9Button.Enabled Then
        F9Button.Enabled = True
      End If
      If bF8 Then
        FabricanteTextBox.Enabled = bStatus
        CnpjTextBox.Enabled = bStatus
        InscricaoTextBox.Enabled = bStatus
        CfopTextBox.Enabled = bStatus
        SerieTextBox.Enabled = bStatus
        ModeloTextBox.Enabled = bStatus
        UFComboBox.Enabled = bStatus
        DataMaskedTextBox.Enabled = bStatus
        EmissaoMaskedTextBox.Enabled = bStatus
        NotaTextBox.Enabled = bStatus
        VencimentoCheckBox.Enabled = bStatus
        F9Button.Enabled = bStatus
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro Habilita", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub
  ''' <summary>
  ''' Returns the form to a blank invoice. Numeric fields are reformatted with FormatDec, using the
  ''' quantity decimal places for quantities and the value decimal places for money.
  ''' </summary>
  Private Sub IniciaTela()
    Try
      FabricanteLabel.Text = "Fornecedor"
      FabricanteTextBox.Text = String.Empty
      CnpjTextBox.Text = String.Empty
      InscricaoTextBox.Text = String.Empty
      CfopTextBox.Text = String.Empty
      SerieTextBox.Text = String.Empty
      ModeloTextBox.Text = String.Empty
      UFComboBox.Text = String.Empty
      NotaTextBox.Text = String.Empty
      DataMaskedTextBox.Clear()
      EmissaoMaskedTextBox.Clear()
      ItensLabel.Text = String.Empty
      QuantidadeLabel.Text = String.Empty
      ProdutoTextBox.Text = String.Empty
      RecebidoTextBox.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasQtd, True)
      BaseTextBox.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      PercTextBox.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      IpiTextBox.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      OutrosTextBox.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      IsentoTextBox.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      SubstituicaoTextBox.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      DigitadoLabel.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      LiquidoLabel.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      DifLabel.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      TotalLabel.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      ValorLabel.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      EstoqueLabel.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasQtd, True)
      EmbalagemLabel.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasQtd, True)
      FCPTextBox.Text = Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
      VencimentoCheckBox.Checked = False
      ChaveTextBox.Text = String.Empty
      ProdutosDataGridView.Rows.Clear()
      ' Locks item entry and the action keys except F9, and leaves the header fields enabled or
      ' disabled as they were.
      habilita(False, False)
      FabricanteTextBox.Select()
      _dDigitado = 0
      _bEmbalagem = False
      _bLiq = False
      _bCalc = False
      _bF9 = False
      _bF8 = False
      _bSel = False
      _bLiq = False
      _bRec = False
      _bAdicPed = False
      ' A new DataSet and DataTable are created instead of being cleared, so references held from
      ' the previous note keep the old data.
      _dsLote = New DataSet
      _bDuplicado = False
      _sDiretorio = String.Empty
      _sArquivo = String.Empty
      _dQtde = 0
      _dItens = 0
      InicializaDest()
      InicializaPen()
      InicializaTrans()
      ' After this reset, InsertNota and any other reader of _drPedido fail until an order row is
      ' assigned again.
      _drPedido = Nothing
      _bValores = False
      _dtNcm = New DataTable
      _sProdNcm = String.Empty
      ' Each pass removes the current last tab, so only the first tab remains. For example, with 4
      ' tabs the loop runs 3 times.
      If DupTabControl.TabPages.Count > 1 Then
        For iAba As Integer = 1 To DupTabControl.TabPages.Count - 1
          DupTabControl.TabPages.Remove(DupTabControl.TabPages(DupTabControl.TabPages.Count - 1))
        Next
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro Inicia Tela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub
  ''' <summary>
  ''' Builds the invoice-header insert and adds it to _sAux without executing it. It returns False
  ''' only when InserirNota yields an empty string. Exceptions are shown or flagged and then
  ''' rethrown, so the caller must handle them.
  ''' </summary>
  Private Function InsertNota() As Boolean
    Dim cNota As String = New String("")
    Dim dBaseR As Decimal = 0
    Dim Dvlricm As Decimal = 0
    Dim DVLBAS As Decimal = 0
    Try

      ' The stored note date joins the typed entry date with the current time of day.
      _sDtNota = _oData.CToS(DataMaskedTextBox.Text) & " " & _oData.DToHS(Date.Now)

      ' Any alert still open is closed before a new progress window is shown. The Finally block
      ' closes this one on every path.
      FechaShow(_oMsg)
      _oMsg = New FrmShowAlert
      _oMsg.lblMSG.Text = "Gravando Arquivo de Nota"
      _oMsg.lblMSG.Refresh()
      _oMsg.Show(Me)
      _oMsg.Refresh()

      InsertNota = True
      cNota = String.Empty
      ' DVLBAS, Dvlricm and dBaseR are passed to CalculaBaseICMS and then stored as the note's
      ' base, ICMS and exempt values.
      CalculaBaseICMS(DVLBAS, Dvlricm, dBaseR)

      With _Nota
        .sCodLoja = _sCodLoja
        .sNroCnpj = Trim(CnpjTextBox.Text)
        .sDscInscTrans = Trim(InscricaoTransTextBox.Text)
        .sDtNota = _sDtNota
        .sUfNota = Trim(UFComboBox.Text)
        .sNroModel = Trim(ModeloTextBox.Text)
        .sNroSerie = Trim(SerieTextBox.Text)
        .sNroNota = Trim(NotaTextBox.Text)
        .sNroCFOP = Trim(CfopTextBox.Text)
        .dVlrNota = _dDigitado
        .dVlrBase = DVLBAS
        .dVlrICMS = Dvlricm
        .dVlrIsento = dBaseR
        .dVlrOutros = _strNota.dOutros
        .sFlgSit = "F"
        .dVlrBaseR = _strNota.dBaseIcms
        .dVlrSubstcao = _strNota.dSubstituicao
        .dVlrSubst = _strNota.dSubstituido
        .dVlrFrete = _strNota.dFrete
        .dVlrRepasse = _strNota.dRepasse
        ' Requires _drPedido and _drFabricante to hold rows. A Nothing order row makes this line
        ' throw, and the outer handler rethrows the error.
        .sIdePed = _drPedido("IDE_PEDIDO")
        .sCodRel = _drFabricante("COD_FABRICANTE")
        .dVlrFcp = _strNota.dVlrFcp
        .sCodFrete = Trim(ModNotaTextBox.Text)
        .sDscAdic = Trim(DadosTextBox.Text)
        .sDscEndTrans = Trim(EndTransTextBox.Text)
        .sDscFantTrans = Trim(RazaoTransTextBox.Text)
        .sDscMarcaTrans = Trim(MarcaTextBox.Text)
        .sDscMunicTrans = Trim(MunTransTextBox.Text)
        .sDtaEmissao = _oData.CToS(EmissaoMaskedTextBox.Text)
        .sDtaVenc = _oData.CToS(VenMaskedTextBox.Text)
        .sKeyEletron = ChaveTextBox.Text.Trim
        .sKeyValid = ChaveTextBox.Text.Trim
        .sNroCnpjTrans = Trim(CnpjCpfTransTextBox.Text)
        .sNroTrans = Trim(NumeroTextBox.Text)
        .sPlcVeiculo = Trim(PlacaTextBox.Text)
        ' Val reads only a dot as the decimal separator, so commas are replaced first. For
        ' example, "12,5" becomes 12.5.
        .dQtaProd = Val(QuantidadeLabel.Text.Replace(",", "."))
        .dQtaItens = Val(ItensLabel.Text.Replace(",", "."))
        ' The installment count is computed only when duplicate data exists, and is otherwise
        ' zero.
        .dQtaParcel = If(_strNota.oDup Is Nothing, 0, ContaParcelas())
        .dQtaTrans = Val(QtdeTextBox.Text.Replace(",", "."))
        .dQtaPesoLiq = Val(PesoLiquidoTextBox.Text.Replace(",", "."))
        .dQtaPesoBruto = Val(PesoBrutoTextBox.Text.Replace(",", "."))
        .sUfTrans = Trim(UfVeiculoComboBox.Text)
        .sUfEnd = Trim(UfEndComboBox.Text)
        .dVlrBruto = Val(BrutoTextBox.Text.Replace(",", "."))
        .dVlrDesc = Val(DescProTextBox.Text.Replace(",", "."))
        .dVlrFreteTrans = Val(FreteTransTextBox.Text.Replace(",", "."))
        .dVlrFrete = Val(FreteNotaTextBox.Text.Replace(",", "."))
        ' Thousands dots are stripped before the comma swap. For example, "1.234,50" becomes
        ' "1234.50" and Val reads 1234.5.
        .dVlrLiq = Val(TNotaLabel.Text.Replace(".", "").Replace(",", "."))
        .dVlrParc = Val(ValorTextBox.Text.Replace(",", "."))
        .sflgRel = "F"
        .sCodUser = ProPublicas.sUser
        .dVlrDescTotal = _strNota.dDescGeral
        .dVlrIpi = _strNota.dIpi

        cNota = ClassComando.InserirNota(.sCodLoja, .sCodRel, .sCodFrete, .sDscAdic, .sDscEndTrans, .sDscFantTrans, .sDscInscTrans, _
                                         .sDscMarcaTrans, .sDscMunicTrans, .sDtaEmissao, .sDtNota, .sDtaVenc, .sFlgSit, .sIdePed, .sKeyEletron, .sKeyValid, .sNroCFOP, .sNroCnpj, .sNroCnpjTrans, _
                                         .sNroModel, .sNroNota, .sNroSerie, .sNroTrans, .sPlcVeiculo, .dQtaProd, .dQtaItens, .dQtaParcel, .dQtaTrans, .dQtaPesoLiq, .dQtaPesoBruto, .sUfNota, _
                                         .sUfTrans, .sUfEnd, .dVlrBase, .dVlrBaseR, .dVlrBruto, .dVlrDesc, .dVlrFrete, .dVlrFreteTrans, .dVlrLiq, .dVlrICMS, .dVlrNota, .dVlrOutros, .dVlrParc, _
                                         .dVlrRepasse, .dVlrSubstcao, .dVlrSubst, .dVlrIsento, .sflgRel, .sCodUser, .dVlrIpi, .dVlrDescTotal, .dVlrFcp)
      End With
      If cNota = String.Empty Then
        InsertNota = False
        Exit Try
      Else
        ' The insert text accumulates in _sAux together with whatever that field already holds.
        _sAux = _sAux & cNota
      End If
    Catch ex As SqlException
      ' SQL Server error 2627 is a unique-key violation. Here it marks the note number as already
      ' recorded and sets _bDuplicado for the caller.
      If ex.Number = 2627 Then
        MessageBox.Show(Me, "Numero de Nota já Existente", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
        _bDuplicado = True
      Else
        MessageBox.Show(ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If
      Throw ex
    Catch ex As Exception
      Throw ex
    Finally
      FechaShow(_oMsg)
    End Try
  End Function
End Class
