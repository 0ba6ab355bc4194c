' Emits or cancels the NFC-e for the current checkout sale. When bCancel is set, GravaNfce fills
' any missing access key and related data from the sale's TB_CFEC row, calls Nfce.CancelaCupom and
' saves the result through GravaNfcEBanco. Otherwise it builds the customer, address, adjustment,
' presence and payment data, loads the message lists, and hands everything to the modal FormNfce,
' whose results are copied back into _strNfce and bEmitiuFiscal. sMsg collects a trace of the
' steps, and on an exception a receipt already reported as emitted is cancelled.
#Region "Imports"

Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Auxiliares.Publicas
Imports TorneRia.publica
Imports Almevik.ProPublicas
Imports ZenreRa
Imports Microsoft.Reporting.WinForms

#End Region

Partial Public Class FormCheckOut
	Inherits System.Windows.Forms.Form

	'Conexao

	'Flag

	'NFE

	'Controles

	Private Function GravaNfce(ByRef sMsg As String, bCancel As Boolean, lstFPGeral As clsFormasPagamentoCFCFe, Optional ByRef bSair As Boolean = False) As Boolean
		Dim dt As New DataTable
		Dim StrVendaNFCe As New Almevik.ProPublicas.VendaNfcE
		Dim FormPgto As New List(Of ImpressoraFiscal.Nfce.PagamentoNFCe)

		Dim objMsg As New Auxiliares.SMessages
		Dim fNfce As ImpressoraFiscal.FormNfce
		Dim sCom As New GenericCommand
		Dim bCriouNFCe As Boolean = False

		' The result starts False, so every early Exit Function (missing key, municipality code,
		' model or series) reports failure. bEmitiuFiscal is reset so that the Catch only cancels
		' a receipt emitted during this call.
		GravaNfce = False
		fNfce = Nothing
		bEmitiuFiscal = False
		Try
			objLogERR.LogSimples(">> GravaNfce")
			sMsg = "Iniciando GravaNfce" & vbNewLine
			ProdutoTextBox.Focus()
			ProdutoTextBox.Select()

			' sCom borrows the local connection and is used only for the TB_CFEC lookup in the
			' cancel path.
			sCom.Connection = _oComandoLocal.Connection

			' A Nothing payment list is replaced so that the later reads of NFCe and dTotalPrazo
			' have an object to use.
			If lstFPGeral Is Nothing Then lstFPGeral = New clsFormasPagamentoCFCFe

			sMsg &= "Alimentando e Zerando Estrutura" & vbNewLine

			'OBTER DADOS PARA EMISSAO DO DA NFCE
			StrVendaNFCe.sDtaVda = _strVenda.sDTA_HRA_VENDA
			StrVendaNFCe.sNroVda = _strVenda.sNRO_VENDA
			' The default adjustment is zero, formatted with iCasasVlr decimals and with the comma
			' turned into a dot. Together with the D$ flag, a sale that matches no adjustment case
			' below sends a zero-value discount.
			StrVendaNFCe.sVlrAcrDesc = objAUX.FormatDec(0, iCasasVlr, True).Replace(",", ".")
			StrVendaNFCe.sFlgAcrDesc = "D$" 'A$, A%, D$, D% onde: A=Acrescimo, D="Desconto, $=Valor, %=Percentual
			'/////////////////////////////////////////////////////////////////////////////////////////////////////////

			StrVendaNFCe.sBairro = String.Empty
			' The customer fields start as empty strings rather than Nothing, so a sale with no
			' CPF and no client sends empty identification.
			StrVendaNFCe.sCEP = String.Empty
			StrVendaNFCe.sCodMun = String.Empty
			StrVendaNFCe.sCnpjCpf = String.Empty
			StrVendaNFCe.sEndereco = String.Empty
			StrVendaNFCe.sMunicipio = String.Empty
			StrVendaNFCe.sNome = String.Empty
			StrVendaNFCe.sNumero = String.Empty
			StrVendaNFCe.sUF = String.Empty
			StrVendaNFCe.sEmail = String.Empty

			'Identificador de presença do comprador no estabelecimento:   
			'1 -Operação presencial
			'4 -Entrega em domicílio 
			StrVendaNFCe.indPres = "1"

			' _strNfce is form-level state. The fields set here are what CancelaCupom or FormNfce
			' read, and the sale path replaces it with the dialog's copy.
			With _strNfce
				.sTpGav = _drCaixa("DSC_GAVETAS").ToString

				'/////////////////////////////////////////////////////////////////////////////////////////////////////////
				'CANCELAR CUPOM
				If bCancel Then
					sMsg &= "Cancelamento" & vbNewLine
					.sTpMov = "C"
					sMsg &= "Chave de acesso" & vbNewLine
					' The database is queried only when no key is held in memory, and only the
					' first returned row is used.
					If _strNfce.sChaveAcesso Is Nothing OrElse _strNfce.sChaveAcesso = String.Empty Then
						dt = New DataTable
						sMsg &= "Selecionado Venda" & vbNewLine
						sCom.CommandText = ComandoClass.SelectVendaCfec(_strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, sCodLoja)
						If _oAdo.GenericReadSql(dt, sCom, "TB_CFEC", Nothing, True) AndAlso dt.Rows.Count > 0 Then
							.sChaveAcesso = dt.Rows(0)("KEY_ACESSO").ToString.Trim
							.sNumNfce = dt.Rows(0)("NRO_CONTROLE").ToString.Trim
							.sProtocolo = dt.Rows(0)("NRO_PROTOCOLO").ToString.Trim
							.sNumModelo = dt.Rows(0)("NRO_MODELO").ToString.Trim
							.sNumSerie = dt.Rows(0)("NRO_SERIE").ToString.Trim
						Else
							' If there is no matching row or the read fails, the method aborts and
							' returns False.
							MessageBox.Show(Me, "Chave Não Localizada, Não é Possível Cancelar Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
							Exit Function
						End If
					End If


					sMsg &= "Cancela Cupom" & vbNewLine
					' oTela and _sTerminal are shared fields on Nfce and must be set before
					' CancelaCupom. The Catch sets them again before CancelaCupomAtual.
					ImpressoraFiscal.Nfce.oTela = Me
					ImpressoraFiscal.Nfce._sTerminal = _drCaixa("COD_TERMINAL").ToString.Trim

					GravaNfce = ImpressoraFiscal.Nfce.CancelaCupom(_strNfce, sMsg)

					If GravaNfce Then
						sMsg &= "Grava Nfce Banco" & vbNewLine
						' A Nothing protocol is turned into an empty string before the
						' cancellation is saved.
						_strNfce.sProtocolo = If(_strNfce.sProtocolo, "")
						GravaNfcEBanco(_strNfce, StrVendaNFCe, sMsg)
					Else
						' Marks a failed cancellation so that the Finally keeps the sMsg trace for
						' the caller.
						bCriouNFCe = True
					End If
				Else
					'/////////////////////////////////////////////////////////////////////////////////////////////////////////
					'GRAVAR VENDA
					objLogERR.LogSimples(vbTab & vbTab & "GravaNfce: Venda")
					.sTpMov = "V"

					'////////////////////////////////////////////////////////////////////////////////////////////////////////
					'OPERACAO COM CPF
					sMsg &= "Venda" & vbNewLine
					' _drCgCpf takes precedence over oCliDataRow. The address is copied only when
					' street, number, district, city and UF are all non-empty, so a partial
					' address leaves every address field empty. CEP and municipality code are not
					' part of that check.
					If Not _drCgCpf Is Nothing Then
						sMsg &= "CPF" & vbNewLine
						StrVendaNFCe.sCnpjCpf = _drCgCpf("CNPJ_CPF").ToString.Trim
						StrVendaNFCe.sNome = _drCgCpf("NOME_FANTASIA").ToString.Trim
						If _drCgCpf("NOME_LOGRADOURO").ToString.Trim <> String.Empty AndAlso _drCgCpf("NRO_IMOVEL").ToString.Trim <> String.Empty AndAlso _drCgCpf("BAIRRO").ToString.Trim <> String.Empty _
						AndAlso _drCgCpf("MUNICIPIO").ToString.Trim <> String.Empty AndAlso _drCgCpf("UF").ToString.Trim <> String.Empty Then
							StrVendaNFCe.sEndereco = _drCgCpf("NOME_LOGRADOURO").ToString.Trim
							StrVendaNFCe.sNumero = _drCgCpf("NRO_IMOVEL").ToString.Trim
							StrVendaNFCe.sBairro = _drCgCpf("BAIRRO").ToString.Trim
							StrVendaNFCe.sMunicipio = _drCgCpf("MUNICIPIO").ToString.Trim
							StrVendaNFCe.sUF = _drCgCpf("UF").ToString.Trim
							StrVendaNFCe.sCEP = _drCgCpf("NRO_CEP").ToString.Trim
							StrVendaNFCe.sCodMun = _drCgCpf("COD_MUNICIPIO").ToString.Trim
						End If
						StrVendaNFCe.sEmail = _drCgCpf("NOME_CONTATO").ToString.Trim
					ElseIf Not oCliDataRow Is Nothing Then
						sMsg &= "CLIENTE" & vbNewLine
						StrVendaNFCe.sCnpjCpf = oCliDataRow("CNPJ_CPF").ToString.Trim
						StrVendaNFCe.sNome = oCliDataRow("RAZAO_SOCIAL").ToString.Trim
						If oCliDataRow("NOME_LOGRADOURO").ToString.Trim <> String.Empty AndAlso oCliDataRow("NRO_IMOVEL").ToString.Trim <> String.Empty AndAlso oCliDataRow("BAIRRO").ToString.Trim <> String.Empty _
							AndAlso oCliDataRow("MUNICIPIO").ToString.Trim <> String.Empty AndAlso oCliDataRow("UF").ToString.Trim <> String.Empty Then
							StrVendaNFCe.sEndereco = oCliDataRow("NOME_LOGRADOURO").ToString.Trim
							StrVendaNFCe.sNumero = oCliDataRow("NRO_IMOVEL").ToString.Trim
							StrVendaNFCe.sBairro = oCliDataRow("BAIRRO").ToString.Trim
							StrVendaNFCe.sMunicipio = oCliDataRow("MUNICIPIO").ToString.Trim
							StrVendaNFCe.sUF = oCliDataRow("UF").ToString.Trim
							StrVendaNFCe.sCEP = oCliDataRow("NRO_CEP").ToString.Trim
						End If
						StrVendaNFCe.sEmail = SomenteEmail(oCliDataRow("NOME_CONTATO").ToString.Trim)
					End If

					' The code is looked up only when city and UF are known but the code is
					' missing. An empty result aborts the emission.
					If Not String.IsNullOrEmpty(StrVendaNFCe.sMunicipio) AndAlso Not String.IsNullOrEmpty(StrVendaNFCe.sUF) _
						AndAlso String.IsNullOrEmpty(StrVendaNFCe.sCodMun) Then

						sMsg &= "Endereço" & vbNewLine
						StrVendaNFCe.sCodMun = BuscaCodMunic(StrVendaNFCe.sUF, StrVendaNFCe.sMunicipio)
						sMsg &= "Busca Codigo Municipio" & vbNewLine
						If StrVendaNFCe.sCodMun = String.Empty Then
							MessageBox.Show(Me, "Código Município Não Localizado Para o Município - " & StrVendaNFCe.sMunicipio & " ." & vbNewLine & "Verifique.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
							Exit Function
						End If
					End If
					'////////////////////////////////////////////////////////////////////////////////////////////////////////

					'////////////////////////////////////////////////////////////////////////////////////////////////////////
					'ANALISE DESCONTOS
					If LiquidoLabel.Text = String.Empty Then LiquidoLabel.Text = "0,00"
					' The cases are checked in order and only the first match applies. Example:
					' Liquido 110,00 against TotalFinal 100,00 gives A$ 10.00, and the reverse
					' gives 10.00 under the default D$. Only when the two are equal are the
					' service value, then the service percent, then _dDescEcf tried.
					If Convert.ToDecimal(LiquidoLabel.Text) > Convert.ToDecimal(TotalFinalLabel.Text) Then	  'Acrescimo
						StrVendaNFCe.sVlrAcrDesc = objAUX.FormatDec(Convert.ToDecimal(LiquidoLabel.Text) - Convert.ToDecimal(TotalFinalLabel.Text), iCasasVlr, True).Replace(",", ".")
						StrVendaNFCe.sFlgAcrDesc = "A$"
					ElseIf Convert.ToDecimal(LiquidoLabel.Text) < Convert.ToDecimal(TotalFinalLabel.Text) Then	  'Desconto
						StrVendaNFCe.sVlrAcrDesc = objAUX.FormatDec(Convert.ToDecimal(TotalFinalLabel.Text) - Convert.ToDecimal(LiquidoLabel.Text), iCasasVlr, True).Replace(",", ".")
					ElseIf _strOrcamento.dVLR_SERVICO > 0 Then 'Acrescimo
						StrVendaNFCe.sVlrAcrDesc = objAUX.FormatDec(_strOrcamento.dVLR_SERVICO, iCasasVlr, True).Replace(",", ".")
						StrVendaNFCe.sFlgAcrDesc = "A$"
					ElseIf _strOrcamento.dPER_SERVICO > 0 Then 'Percentual
						StrVendaNFCe.sVlrAcrDesc = objAUX.FormatDec(_strOrcamento.dPER_SERVICO, iCasasVlr, True).Replace(",", ".")
						StrVendaNFCe.sFlgAcrDesc = "A%"
					ElseIf _dDescEcf > 0 Then 'Desconto
						StrVendaNFCe.sVlrAcrDesc = objAUX.FormatDec(_dDescEcf, iCasasVlr, True).Replace(",", ".")
					End If

					' Freight overrides any adjustment chosen above and always uses 2 decimals.
					' For example, a discount of 5 with freight of 8 sends only A$ 8.00.
					If _strOrcamento.dVLR_FRETE > 0 Then
						StrVendaNFCe.sFlgAcrDesc = "A$"
						StrVendaNFCe.sVlrAcrDesc = objAUX.FormatDec(_strOrcamento.dVLR_FRETE, 2, True).Replace(",", ".")
					End If

					'Identificador de presença do comprador no estabelecimento:   
					'1 -Operação presencial
					'4 -Entrega em domicílio 
					If (_strOrcamento.sCOD_ENTREGADOR IsNot Nothing AndAlso _strOrcamento.sCOD_ENTREGADOR.ToString.Trim <> String.Empty) OrElse
						(_strEntrega.sDSC_NOME IsNot Nothing AndAlso _strEntrega.sDSC_NOME.ToString.Trim <> String.Empty) Then
						' A delivery person code or a delivery name switches presence to home
						' delivery.
						StrVendaNFCe.indPres = "4"
					End If

					'////////////////////////////////////////////////////////////////////////////////////////////////////////

					'////////////////////////////////////////////////////////////////////////////////////////////////////////
					'FORMA DE PAGAMENTO
					FormPgto = New List(Of ImpressoraFiscal.Nfce.PagamentoNFCe)(lstFPGeral.NFCe)

					' Any amount paid on term marks the whole sale as type 1.
					If lstFPGeral.dTotalPrazo > 0 Then
						.sTpPagamento = 1   'VENDA A PRAZO
					Else
						.sTpPagamento = 0   'PAGTO A VISTA
					End If

					' Registers messages under codes 6, 8 and 9, passing S or N depending on
					' whether the sale is on term.
					FuncoesClass.MsgGeralPromocional("6", Nothing, Nothing, IIf(.sTpPagamento = 1, "S", "N") + "|" + _sEnderecoDependente, "F")
					FuncoesClass.MsgGeralPromocional("8", Nothing, Nothing, _sMsgEconomiaCupom & "|" & _dVlrDescTotalVenda.ToString, "F")
					FuncoesClass.MsgGeralPromocional("9", Nothing, Nothing, IIf(.sTpPagamento = 1, "S", "N"), "F")
					'//////////////////////////////////////////////////////

					'Modelo
					sMsg &= "Modelo" & vbNewLine
					' Model and series come from the cash register row, and either one being empty
					' stops the emission before the dialog opens.
					.sNumModelo = _drCaixa("NRO_MODELO").ToString.Trim
					If .sNumModelo = String.Empty Then
						MessageBox.Show(Me, "Número de Modelo Não Informado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
						Exit Function
					End If

					'Serie
					sMsg &= "Serie" & vbNewLine
					.sNumSerie = _drCaixa("NRO_SERIE").ToString.Trim
					If .sNumSerie = String.Empty Then
						MessageBox.Show(Me, "Número de Série Não Informado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
						Exit Function
					End If

					'Arred. ou Truncar
					sMsg &= "Trunca" & vbNewLine
					' Only S selects A. Any other value, including empty, gives T.
					.sArredondarTruncar = IIf(Trim(drEmpresa("FLG_ARREDONDAMENTO").ToString.ToUpper) = "S", "A", "T")

					'MSG PROMOCIONAL NA NOTA
					ImpressoraFiscal.Fiscal._lsMsgContribuinte = New List(Of String)
					ImpressoraFiscal.Fiscal._lsMsgPromocional = New List(Of String)

					For f As Integer = 0 To FuncoesClass._aMsgPromocional.Length - 1
						If Val(FuncoesClass._aMsgPromocional(f).sCodigo) < 5 Then
							ImpressoraFiscal.Fiscal._lsMsgContribuinte.Add(FuncoesClass._aMsgPromocional(f).sMensagem)
						Else
							ImpressoraFiscal.Fiscal._lsMsgPromocional.Add(FuncoesClass._aMsgPromocional(f).sMensagem)
						End If
					Next
					'//////////////////////////////////////////////////////


					StrVendaNFCe.sInfoComercial = String.Empty

					'//////////////////////////////////////////////////////

					objLogERR.LogSimples(vbTab & vbTab & ">> oNfce")
					' FormNfce receives the product, payment, sale and NFC-e structures and
					' performs the emission while it is shown modally.
					fNfce = New ImpressoraFiscal.FormNfce(Auxiliares.Auxiliar.TipoConexao.Local, _drCaixa("COD_TERMINAL").ToString.Trim)
					fNfce._strProduto = _strProdutoNfcE
					fNfce._strPagamento = FormPgto
					fNfce._strVenda = StrVendaNFCe
					fNfce._strNfce = _strNfce

					'//////////////////////////////////////////////////////
					sMsg &= "Show" & vbNewLine
					objLogERR.LogSimples(vbTab & vbTab & ">> oNfce: ShowDialog")
					fNfce.ShowDialog(Me)
					objLogERR.LogSimples(vbTab & vbTab & "<< oNfce: ShowDialog - Finalizou: " & fNfce._bFinalizou.ToString & " / EmitiuNFCe: " & fNfce._bEmitiuNFCe.ToString)

					' These are read after the dialog closes. _bFinalizou becomes the return
					' value, the updated structure replaces _strNfce, and _bEmitiuNFCe feeds the
					' cleanup in the Catch.
					GravaNfce = fNfce._bFinalizou
					_strNfce = fNfce._strNfce
					bEmitiuFiscal = fNfce._bEmitiuNFCe

					' A completed sale on term with _iVias above zero prints a managerial coupon
					' for the term total. A sale that did not complete is recorded as a K
					' occurrence.
					If GravaNfce AndAlso .sTpPagamento = 1 AndAlso _iVias > 0 Then
						sMsg &= "Cupom Gerencial" & vbNewLine
						Call CupomGerencialNfce("P", lstFPGeral.dTotalPrazo, String.Empty, 0)
					ElseIf Not GravaNfce Then
						Registra_Ocor("Não Foi Possível GravaNfce!", _oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))), sCodLoja, "K", NroVendaTextBox.Text, ProPublicas.sUser, _oComandoLocal.Connection)
					End If
				End If
			End With
		Catch Ex As Exception
			objLogERR.LogSimples(vbTab & "Exception: " & Ex.ToString)
			' The cancel runs only if the dialog completed and emitted. bEmitiuFiscal stays True
			' when CancelaCupomAtual fails.
			If GravaNfce AndAlso bEmitiuFiscal Then
				objLogERR.LogSimples(vbTab & "Nfce.CancelaCupomAtual")
				ImpressoraFiscal.Nfce.oTela = Me
				ImpressoraFiscal.Nfce._sTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
				bEmitiuFiscal = Not ImpressoraFiscal.Nfce.CancelaCupomAtual("GravaNfce", _strNfce, StrVendaNFCe, Nothing)
			End If
			GravaNfce = False
			bCriouNFCe = True
			sMsg &= Ex.Message
			' A failure while recording the occurrence is swallowed so that the error handling
			' still reaches the Finally.
			Try
				Registra_Ocor("Erro GravaNfce" & vbNewLine & sMsg & vbNewLine & Ex.Message, _oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))), sCodLoja, "K", NroVendaTextBox.Text, ProPublicas.sUser, _oComandoLocal.Connection)
			Catch Ex2 As Exception

			End Try

		Finally
			objLogERR.LogSimples("<< GravaNfce: " & GravaNfce.ToString)
			' Only the sale path creates the form, so fNfce is Nothing after a cancellation.
			If fNfce IsNot Nothing Then fNfce.Dispose()
			' The trace is kept only after a failed cancellation or an exception. Early exits,
			' successes and unfinished sales return an empty sMsg.
			If Not bCriouNFCe Then sMsg = String.Empty
		End Try

	End Function

End Class
