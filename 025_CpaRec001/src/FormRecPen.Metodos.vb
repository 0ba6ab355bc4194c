''' <summary>
''' The screen's own helpers that its other pieces call: checks, clearing, the order's values, lots,
''' the supervisor's authorisation and the supplier's XML.
''' </summary>
Partial Public Class FormRecPen

    ''' <summary>True when the grid already holds the product under that CFOP.</summary>
    Private Function VerificaCfopB(ByVal sCodProd As String, ByVal sCfop As String) As Boolean
        For Each oRow As DataGridViewRow In ProdutosDataGridView.Rows
            If Trim(oRow.Cells("CODIGO").Value) = Trim(sCodProd) AndAlso Trim(oRow.Cells("CFOP").Value) = Trim(sCfop) Then Return True
        Next
        Return False
    End Function

    ''' <summary>Sends each control, then its children, the message that hides its focus and accelerator cues.</summary>
    Private Sub DotComponents(ByRef oControls As Control.ControlCollection)
        For Each ctDis As Control In oControls
            Auxiliares.clsWin32.SendMessage(ctDis.Handle, 296, Auxiliares.clsWin32.MakeParam(2, 1), 0)
            If ctDis.Controls IsNot Nothing AndAlso ctDis.Controls.Count > 0 Then
                Dim oControlsaux As Control.ControlCollection = ctDis.Controls
                DotComponents(oControlsaux)
            End If
        Next
    End Sub

    Private Sub UF()
        Try
            FillCombo(UFComboBox, "UF", True, "", Nothing)
            UFComboBox.Items.Add(String.Empty)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Uf", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ResetBoolean()
        _bF9 = False : _bF8 = False : _bSel = False : _bXml = False : _bAlter = False : _bLiq = False
        _bMudou = False : _bDuplicado = False : _bSubs = False : _bProd = False : _bRec = False : _bCfop = False
        _bGridCfop = False : _bAdicPed = False : _bCalc = False : _bVal = False : _bAutoriza = False : _bValores = False
        _bFinan = False : _bPedido = False
    End Sub

    ''' <summary>The tax categories, read into dtTrib; True when there is at least one.</summary>
    Private Function VerificaTributacao(ByRef dtTrib As DataTable) As Boolean
        dtTrib = New DataTable
        _oComando.CommandText = " SELECT COD_TRIBUTACAO, UPPER(DSC_TRIBUTACAO) AS DSC_TRIBUTACAO FROM TB_TRIBUTACAO ORDER BY DSC_TRIBUTACAO "
        Return _oAdo.GenericReadSql(dtTrib, _oComando, "Tributacao") AndAlso dtTrib.Rows.Count <> 0
    End Function

    ''' <summary>A receipt left pending by this user (its recovery file) is kept or, on No, deleted.</summary>
    Private Sub VerificaRestore()
        Try
            If IO.File.Exists(_sRestore) AndAlso MessageBox.Show(Me, "Existe Arquivo De Recepção Pendente. Deseja Manter as Informações?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.Yes Then
                IO.File.Delete(_sRestore)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaRestore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub InicializaTrans()
        For Each oCampo As Control In New Control() {RazaoTransTextBox, CnpjCpfTransTextBox, InscricaoTransTextBox, EndTransTextBox, MunTransTextBox, UfEndComboBox,
                                                     PlacaTextBox, UfVeiculoComboBox, QtdeTextBox, EspecieTextBox, MarcaTextBox, NumeroTextBox, PesoBrutoTextBox,
                                                     PesoLiquidoTextBox, ModTransTextBox, ModNotaTextBox, FreteTransTextBox, DadosTextBox}
            oCampo.Text = String.Empty
        Next
    End Sub

    ''' <summary>Several lots for one row: each is kept for the product, and the row shows them all.</summary>
    Private Sub PreencheGridLote(ByVal dtLote As DataTable, ByVal iLinha As Integer, ByVal drProduto As DataRow)
        Dim sLotes As String = String.Empty
        AdicionarLote(dtLote, False, drProduto("COD_PRODUTO"), False, True, ProdutosDataGridView.Rows(iLinha).Cells("ORDEM").Value, "")
        For Each drLote As DataRow In dtLote.Rows
            sLotes &= If(sLotes = String.Empty, "", "/") & drLote("LOTE").ToString
        Next
        ProdutosDataGridView.Rows(iLinha).Cells("LOTE").Value = sLotes
    End Sub

    ''' <summary>An empty search asks first, since it may take long.</summary>
    Private Function VerificaPesquisa(ByVal sTexto As String) As Boolean
        If sTexto <> String.Empty Then Return True
        Return MessageBox.Show(Me, "Se Não Digitar Algo, Sua Pesquisa Pode Demorar um Pouco." & vbNewLine & "Deseja Continuar mesmo assim?", "Informação",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
    End Function

    ''' <summary>
    ''' The chosen order's number shows on the screen, and its lines come into the grid, each of its
    ''' ordered quantity with nothing received yet, so that each product received meets its line and
    ''' the save updates the order's lines (_bProd) instead of adding them.
    ''' </summary>
    Private Sub VerificaPedido()
        If _drPedido IsNot Nothing Then
            _sNroPed = _drPedido("NRO_PEDIDO").ToString
            PedLabel.Text = _sNroPed
            Dim dtItens As New DataTable
            _oComando.CommandText = Almevik.StringConexao.PedidoProduto()
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@NROPEDIDO", _drPedido("NRO_PEDIDO"))
            _oComando.Parameters.AddWithValue("@IDEPEDIDO", _drPedido("IDE_PEDIDO"))
            If Not _oAdo.GenericReadSql(dtItens, _oComando, "PedidoProduto", Nothing, True) Then Return
            For Each drItem As DataRow In dtItens.Rows
                PsqProduto(Trim(drItem("COD_PRODUTO")), _drFabricante("COD_FABRICANTE"), "A", _oComando, _drProduto, _sCodLoja, 1, False, _bTecnica, "P", False, False)
                If _drProduto Is Nothing Then Continue For
                _drOperacao = Nothing
                RecebidoTextBox.Text = "0"
                PreencheDados(False, Nothing)
                With ProdutosDataGridView.Rows(ProdutosDataGridView.RowCount - 1)
                    .Cells("PEDIDO").Value = CDec(drItem("QTA_PEDIDA"))
                    .Cells("FALTAS").Value = Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(.Cells("PEDIDO").Value, iCasasQtd))
                End With
                _bProd = True
            Next
            ' Only the lines that receive something are counted.
            _dQtde = 0
        End If
    End Sub

    ''' <summary>The order's values fill the note's totals.</summary>
    Private Sub preenche()
        BrutoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_drPedido("VLR_BRUTO"), iCasasVlr, True)
        LiquidoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_drPedido("VLR_LIQUIDO"), iCasasVlr, True)
        SubsTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_drPedido("VLR_SUBSTITUICAO"), iCasasVlr, True)
        ImpTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_drPedido("VLR_IPI"), iCasasVlr, True)
        RepasseTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_drPedido("VLR_REPASSE"), iCasasVlr, True)
        FreteNotaTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_drPedido("VLR_FRETE"), iCasasVlr, True)
        OutTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_drPedido("VLR_OUTROS"), iCasasVlr, True)
        RetidoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_drPedido("VLR_RETIDO"), iCasasVlr, True)
        CarregarValores()
    End Sub

    ''' <summary>The note's totals on the screen, as PedPen reads them, into _strNota.</summary>
    Private Sub CarregarValores()
        PedPen(False, String.Empty)
    End Sub

    ''' <summary>True when the screen still holds what was taken as its baseline.</summary>
    Private Function VerTela(ByVal sData As String) As Boolean
        Lertela(False)
        Return _sTela = _sTabela
    End Function

    ''' <summary>The pending note's data are dropped: its recovery file and the values kept for it.</summary>
    Private Sub DeletaInfo(ByVal sData As String)
        ApagaArq()
        _strNota = New DadosNota
    End Sub

    ''' <summary>
    ''' The lots kept for a row that don't add up to its received quantity; with bFinal, the lots
    ''' kept for products no longer in the grid. Empty when all agree.
    ''' </summary>
    Private Function VerificaLote(ByVal sCodProd As String, ByVal sOrdem As String, ByVal bFinal As Boolean) As String
        Dim sRet As String = String.Empty
        For Each dtLote As DataTable In _dsLote.Tables
            If bFinal Then
                Dim bExiste As Boolean = False
                For Each oRow As DataGridViewRow In ProdutosDataGridView.Rows
                    If dtLote.TableName = Trim(oRow.Cells("CODIGO").Value) & Trim(oRow.Cells("ORDEM").Value) Then bExiste = True
                Next
                If Not bExiste Then sRet &= " Lote sem produto: " & dtLote.TableName
            ElseIf dtLote.TableName = sCodProd & sOrdem Then
                Dim dQtd As Decimal = 0
                For Each drLote As DataRow In dtLote.Rows
                    dQtd += Val(drLote("QTD").ToString.Replace(",", "."))
                Next
                For Each oRow As DataGridViewRow In ProdutosDataGridView.Rows
                    If Trim(oRow.Cells("CODIGO").Value) = sCodProd AndAlso Trim(oRow.Cells("ORDEM").Value) = sOrdem AndAlso dQtd <> oRow.Cells("RECEBIDO").Value Then
                        sRet &= " Produto " & sCodProd & " Lotes " & dQtd & " Recebido " & oRow.Cells("RECEBIDO").Value
                    End If
                Next
            End If
        Next
        Return sRet
    End Function

    ''' <summary>The supervisor logs in; sUser takes who authorised.</summary>
    Private Function AcessoUsuario(ByRef sUser As String) As Boolean
        _frmLogin = New Conexao.FormLogSql
        _frmLogin._sCodLoja = _sCodLoja
        _frmLogin.ShowDialog(Me)
        If _frmLogin._bF9 OrElse Not _frmLogin._bAcesso OrElse _frmLogin.UsuarioTextBox.Text = String.Empty Then Return False
        sUser = _frmLogin.UsuarioTextBox.Text
        Return True
    End Function

    ''' <summary>
    ''' The supplier's NF-e file fills the note: number, series, model, key, dates, issuer and
    ''' recipient, totals, transport, installments, and each item through the product entry as if
    ''' typed (code, then quantity), its unit value, IPI and ST from the file. False when the file
    ''' can't be read as an NF-e.
    ''' </summary>
    Private Function LerXml(ByVal bMostra As Boolean, ByVal sPath As String) As Boolean
        Dim oXml As New Xml.XmlDocument
        Dim oCultura As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Try
            oXml.Load(sPath)
            Dim oInf As Xml.XmlElement = oXml.GetElementsByTagName("infNFe").Item(0)
            If oInf Is Nothing Then
                MessageBox.Show(Me, "Arquivo Não é uma NF-e !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            Dim Tag = Function(oNo As Xml.XmlNode, sCaminho As String) As String
                          For Each sNome As String In sCaminho.Split("/"c)
                              If oNo Is Nothing Then Return String.Empty
                              oNo = CType(oNo, Xml.XmlElement).GetElementsByTagName(sNome).Item(0)
                          Next
                          Return If(oNo Is Nothing, String.Empty, oNo.InnerText.Trim)
                      End Function
            Dim Valor = Function(oNo As Xml.XmlNode, sCaminho As String) As Decimal
                            Return Decimal.Parse("0" & Tag(oNo, sCaminho), oCultura)
                        End Function
            Dim Data = Function(sData As String) As String
                           Return If(sData.Length >= 10, _oData.DToC(Date.ParseExact(sData.Substring(0, 10), "yyyy-MM-dd", oCultura), True), String.Empty)
                       End Function
            Dim Formata = Function(dValor As Decimal) As String
                              Return Auxiliares.Publicas.objAUX.FormatDec(dValor, iCasasVlr, True)
                          End Function

            NotaTextBox.Text = Tag(oInf, "ide/nNF")
            SerieTextBox.Text = Tag(oInf, "ide/serie")
            ModeloTextBox.Text = Tag(oInf, "ide/mod")
            EmissaoMaskedTextBox.Text = Data(If(Tag(oInf, "ide/dhEmi") <> String.Empty, Tag(oInf, "ide/dhEmi"), Tag(oInf, "ide/dEmi")))
            ChaveTextBox.Text = oInf.GetAttribute("Id").Replace("NFe", "")
            UFComboBox.Text = Tag(oInf, "emit/enderEmit/UF")
            CfopTextBox.Text = Tag(oInf, "det/prod/CFOP")

            For Each sGrupo As String In {"emit", "dest"}
                Dim oGrupo As Xml.XmlNode = CType(oInf, Xml.XmlElement).GetElementsByTagName(sGrupo).Item(0)
                Dim sEnd As String = If(sGrupo = "emit", "enderEmit", "enderDest")
                Dim sSufixo As String = If(sGrupo = "emit", "Emit", "Dest")
                Dim sCampos() As String = {"Nome:xNome", "Cnpj:CNPJ", "Ie:IE", "End:" & sEnd & "/xLgr", "Nro:" & sEnd & "/nro", "Bairro:" & sEnd & "/xBairro",
                                           "Munic:" & sEnd & "/xMun", "UF:" & sEnd & "/UF", "Cep:" & sEnd & "/CEP", "Pais:" & sEnd & "/xPais", "Tel:" & sEnd & "/fone"}
                For Each sCampo As String In sCampos
                    Dim sValor As String = Tag(oGrupo, sCampo.Split(":"c)(1))
                    If sCampo.StartsWith("Cnpj:") AndAlso sValor = String.Empty Then sValor = Tag(oGrupo, "CPF")
                    Controls.Find(sCampo.Split(":"c)(0) & sSufixo & "TextBox", True)(0).Text = sValor
                Next
            Next

            Dim oTot As Xml.XmlNode = oXml.GetElementsByTagName("ICMSTot").Item(0)
            BrutoTextBox.Text = Formata(Valor(oTot, "vProd"))
            DescProTextBox.Text = Formata(Valor(oTot, "vDesc"))
            RepasseTextBox.Text = Formata(0)
            LiquidoTextBox.Text = Formata(Valor(oTot, "vProd") - Valor(oTot, "vDesc"))
            DescGeralTextBox.Text = Formata(0)
            SubsTextBox.Text = Formata(Valor(oTot, "vST"))
            RetidoTextBox.Text = Formata(Valor(oTot, "vBCST"))
            ImpTextBox.Text = Formata(Valor(oTot, "vIPI"))
            FreteNotaTextBox.Text = Formata(Valor(oTot, "vFrete"))
            OutTextBox.Text = Formata(Valor(oTot, "vOutro"))
            FCPTextBox.Text = Formata(Valor(oTot, "vFCPST"))
            TotalNota()

            Dim oTransp As Xml.XmlNode = oXml.GetElementsByTagName("transp").Item(0)
            ModNotaTextBox.Text = Tag(oTransp, "modFrete")
            RazaoTransTextBox.Text = Tag(oTransp, "transporta/xNome")
            CnpjCpfTransTextBox.Text = Tag(oTransp, "transporta/CNPJ") & Tag(oTransp, "transporta/CPF")
            InscricaoTransTextBox.Text = Tag(oTransp, "transporta/IE")
            EndTransTextBox.Text = Tag(oTransp, "transporta/xEnder")
            MunTransTextBox.Text = Tag(oTransp, "transporta/xMun")
            UfEndComboBox.Text = Tag(oTransp, "transporta/UF")
            PlacaTextBox.Text = Tag(oTransp, "veicTransp/placa")
            UfVeiculoComboBox.Text = Tag(oTransp, "veicTransp/UF")
            QtdeTextBox.Text = Tag(oTransp, "vol/qVol")
            EspecieTextBox.Text = Tag(oTransp, "vol/esp")
            MarcaTextBox.Text = Tag(oTransp, "vol/marca")
            NumeroTextBox.Text = Tag(oTransp, "vol/nVol")
            PesoLiquidoTextBox.Text = Tag(oTransp, "vol/pesoL")
            PesoBrutoTextBox.Text = Tag(oTransp, "vol/pesoB")
            DadosTextBox.Text = Tag(oInf, "infAdic/infCpl")

            Dim oDups As Xml.XmlNodeList = oXml.GetElementsByTagName("dup")
            For i As Integer = 0 To oDups.Count - 1
                If i > 0 Then NovaDuplicata()
                Dim oPagina As TabPage = DupTabControl.TabPages(i)
                oPagina.Controls("TituloTextBox").Text = NotaTextBox.Text
                oPagina.Controls("DuplicataTextBox").Text = i + 1
                oPagina.Controls("ValorTextBox").Text = Formata(Valor(oDups(i), "vDup"))
                oPagina.Controls("DtotalLabel").Text = oPagina.Controls("ValorTextBox").Text
                oPagina.Controls("VenMaskedTextBox").Text = Data(Tag(oDups(i), "dVenc"))
                oPagina.Controls("EmissaoTMaskedTextBox").Text = EmissaoMaskedTextBox.Text
            Next

            habilita(True, False)
            For Each oDet As Xml.XmlNode In oXml.GetElementsByTagName("det")
                Dim sCodigo As String = Tag(oDet, "prod/cEAN")
                If Not IsNumeric(sCodigo) Then sCodigo = Tag(oDet, "prod/cProd")
                ProdutoTextBox.Text = sCodigo
                Enter_KeyDown(ProdutoTextBox, New KeyEventArgs(Keys.Enter))
                If _drProduto Is Nothing Then Continue For
                Dim sCodProd As String = Trim(_drProduto("COD_PRODUTO"))
                RecebidoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(Valor(oDet, "prod/qCom"), iCasasQtd, True)
                Enter_KeyDown(RecebidoTextBox, New KeyEventArgs(Keys.Enter))
                ' The item's own row: the order's line of the product, or the one Enter_KeyDown has just added, last in the grid.
                Dim oLinha As DataGridViewRow = ProdutosDataGridView.Rows.Cast(Of DataGridViewRow).LastOrDefault(Function(oRow) Trim(oRow.Cells("CODIGO").Value) = sCodProd)
                If oLinha Is Nothing Then Continue For
                oLinha.Cells("UNITARIO").Value = Valor(oDet, "prod/vUnCom")
                oLinha.Cells("IPI").Value = Valor(oDet, "imposto/IPI/IPITrib/vIPI")
                oLinha.Cells("SUBSTITUICAO").Value = Valor(oDet, "imposto/ICMS/vICMSST")
                ' On the unit value, as Preco leaves it, so that Calcula_Digitado prices the row anew.
                ProdutosDataGridView.CurrentCell = oLinha.Cells("UNITARIO")
                _bMudou = True
                Calcula_Digitado()
            Next
            Return True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LerXml", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

End Class
