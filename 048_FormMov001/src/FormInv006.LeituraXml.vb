Imports System.IO
Imports System.Xml
Imports System.Text
Imports Auxiliares
Imports Almevik
Imports Conexao

Partial Public Class FormInv006
	Inherits System.Windows.Forms.Form

#Region "Leitura do Arquivo XML "

	''' <summary>
	''' Returns True when the whole file was read, and False when a check fails, the user cancels or
	''' an exception is caught. With bDelete True it ignores sArquico, deletes the file held in
	''' _sDiretorio and _sArquivo, and never assigns the result, so that call returns False.
	''' </summary>
	Private Function LerXml(ByVal bDelete As Boolean, ByVal sArquico As String) As Boolean

		Dim sCodTrib As String = ""
		' i is the index of the DataSet table being handled; j walks the rows of the DUP table.
		Dim i As Integer = -1
		Dim j As Integer = -1
		Dim dGuarda As String = ""
		' Scratch string reused for unrelated values: the due date in DUP, and the product key
		' (CEAN, CPROD or later COD_PRODUTO) in the ICMS and IPITRIB branches.
		Dim sGuardaLote As String = ""
		Dim sCodRegime As String = ""
		Dim sDiretorio As String = ""
		Dim sProduto As String = ""
		Dim sEan As String = ""
		Dim sCodAlt As String = ""
		Dim sCodSit As String = ""
		Dim sCodSitTrib As String = ""
		Dim sCodSitST As String = ""
		Dim sCodRT As String = ""
		Dim sCodRST As String = ""
		Dim sStatus As String = ""
		Dim sCaminho As String = ""
		Dim sTEXTO As String = ""
		' Invoice number from the FAT table; when not empty, every installment read in DUP takes
		' it as its title.
		Dim sNota As String = ""
		' Lot number of the current item; empty when the item has no lot or has several, in which
		' case drLote holds all its lot rows.
		Dim sNLote As String = ""
		' CFOP converted to its entry form. It is not cleared between items, so an item with a
		' blank CFOP keeps the value of the item before it.
		Dim sNroCFOP As String = ""
		Dim sFisico As String = ""
		Dim sCadForn As String = ""
		Dim sDscProduto As String = ""
		Dim sTributacao As String = ""
		Dim sClassificacao As String = ""
		Dim sCodIcms As String = ""
		Dim drLocate As DataRow = Nothing
		Dim drPesquisa As DataRow = Nothing
		Dim drLote() As DataRow = Nothing
		Dim dPesoTotal As Decimal = 0.0
		Dim dPesoDesem As Decimal = 0.0
		Dim dVlrBruto As Decimal = 0.0
		Dim dVlrDesc As Decimal = 0.0
		Dim dVlrFrete As Decimal = 0.0
		Dim dVlrLiq As Decimal = 0.0
		Dim dVlrIPI As Decimal = 0.0
		Dim dVlrPis As Decimal = 0.0
		Dim dVlrCofins As Decimal = 0.0
		Dim dVlrIcms As Decimal = 0.0
		Dim dVlrSubst As Decimal = 0.0
		Dim dTotProduto As Decimal = 0.0
		Dim dTotDesconto As Decimal = 0.0
		Dim dTotFrete As Decimal = 0.0
		Dim dTotSubst As Decimal = 0.0
		Dim dTotIPI As Decimal = 0.0
		Dim dTotOutro As Decimal = 0.0
		Dim dFCP As Decimal = 0.0
		Dim dTotFCP As Decimal = 0.0
		Dim dTotBruto As Decimal = 0.0
		Dim dTotLiquido As Decimal = 0.0
		Dim dQtaPed As Decimal = 0.0
		Dim dQtaFalta As Decimal = 0.0
		Dim dPerDesc As Decimal = 0.0
		Dim dTotMerc As Decimal = 0.0
		Dim dVlrBase As Decimal = 0.0
		Dim dVlrBaseRet As Decimal = 0.0
		Dim dVlrBaseSt As Decimal = 0.0
		Dim dTemp As Decimal = 0.0
		Dim dTemp1 As Decimal = 0.0
		Dim dTemp2 As Decimal = 0.0
		Dim dTemp3 As Decimal = 0.0
		Dim dTemp4 As Decimal = 0.0
		Dim dTemp5 As Decimal = 0.0
		Dim dTemp6 As Decimal = 0.0
		Dim dTemp7 As Decimal = 0.0
		Dim dTemp8 As Decimal = 0.0
		Dim dTemp9 As Decimal = 0.0
		Dim dTemp10 As Decimal = 0.0
		Dim dTemp11 As Decimal = 0.0
		Dim dTemp12 As Decimal = 0.0
		Dim dTemp13 As Decimal = 0.0
		Dim dNrItem As Decimal = 0.0
		Dim dTotQtdItem As Decimal = 0.0
		Dim dAliq As Decimal = 0.0
		Dim dRedVlr As Decimal = 0.0
		Dim dVlrPerRed As Decimal = 0.0
		Dim dDif As Decimal = 0.0
		Dim dPerFCP As Decimal = 0.0
		Dim dVlrFCP As Decimal = 0.0
		Dim dRedBase As Decimal = 0.0
		Dim dCpa As Decimal = 0.0
		Dim dQtdEmb As Decimal = 0.0
		Dim dPerMargem As Decimal = 0.0
		Dim dVendaAtu As Decimal = 0.0
		Dim dVlrItem As Decimal = 0.0
		Dim sAlteracao As String = ""
		Dim sCodFornecedor As String = ""
		Dim sCodCliente As String = ""
		Dim sFlgControl As String = ""
		Dim dList As New DataTable
		Dim dtLote As New DataTable
		Dim dtTemp As New DataTable
		Dim oFrm As New Almevik.FormPSQ
		Dim sCNPJ As String = ""
		Dim bFlg As Boolean
		Dim sNcm As String = ""
		Dim iIndex As Integer
		Dim iIndexProd As Integer
		Dim iIndexProduto As Integer
		Dim iNrNota As Integer
		Dim iVezTot As Integer
		' Quantity (QCOM) of the PROD row matched in the ICMS branch. The row's totals are divided
		' by it to get per-unit values, then multiplied by the stored quantity.
		Dim iNrItem As Decimal
		Dim iColCount As Integer
		Dim iColsDup As Integer
		Dim sCodPis As String = ""
		Dim sCodCofins As String = ""
		Dim rRetorno As DialogResult = Nothing
		Dim bFornecedor As Boolean = False
		Dim bCliente As Boolean = False
		Dim bCadastro As Boolean = False
		Dim oFrmProd As FormPro001.FormPro001
		Dim strProd As Produtos
		Dim strRecep As FormPro001.FormPro001.CadastroRecepcao
		Dim sCNAE As String = ""
		Dim sEndereco As String = ""
		Dim sTipoEnder As String = ""
		Dim dMargem As Decimal = 0.0
		Dim bExecuta As Boolean = False
		Dim bAtivo As Boolean = False
		Dim sDigVen As String = ""
		Dim sChaveEst As String = ""
		Dim sStringVer As String = ""
		Dim iIndexMed As Integer
		' Collects each product key plus lot, ended by ";", the first time the ICMS branch updates
		' that item, so a pair is never appended twice.
		Dim oGuarda As New System.Text.StringBuilder
		Dim sIDE_ORIGEM As String = ""
		Dim bServico As Boolean = False
		Dim sXML As String = ""

		Try

			Dim drTemp As DataRow() = Nothing
			Dim sPesquisa As String = ""

			iIndexProduto = -1
			' Stays -1 until the PROD table is reached. The ICMS and IPITRIB branches index
			' _dsPedido.Tables with it, so if one of them came before PROD the index -1 would
			' raise and end in the outer Catch.
			iNrNota = -1
			sNota = ""

			'Registro Mestre B2B

			' Registro de Movimentação B2B

			_strNota = New Nota

			' Registro de Movimentação  Entrada Transportador

			_strTrans = New TRANSPORTE

			' Both lists are recreated on every call, the delete mode included, so a read never
			' mixes items or installments from an earlier file.
			_strProd = New List(Of Produtos)
			_strDup = New List(Of Duplicata)

			' When a debug.ini file sits in the current directory, its Geral/Path entry sets
			' sCaminho; otherwise, or when that entry is empty, the current directory is used.
			If System.IO.File.Exists(CurDir() & "\debug.ini") = True Then
				Auxiliares.Publicas.objINI.VarIni("Geral", "Path", sCaminho, CurDir() & "\debug.ini", "R")
			End If

			If sCaminho = String.Empty Then
				sCaminho = CurDir()
			End If

			' bDelete picks the mode: False reads and parses the file, True only deletes it.
			If bDelete = False Then

				' The result starts True and each failure path below sets it False before leaving.
				LerXml = True

				_dtDup = New DataTable
				' The path is split into file name and directory fields; the delete mode later
				' rebuilds the path from these same fields.
				_sArquivo = System.IO.Path.GetFileName(sArquico)
				_sDiretorio = System.IO.Path.GetDirectoryName(sArquico) & "\"

				'Carrega _dsPedido c/Dataset temporario do Arquivo XML
				Auxiliar.FechaShow(_oMsg)

				' Any earlier progress window is closed first, then a fresh one is shown without
				' blocking so the user sees that reading is under way.
				_oMsg = New FrmShowAlert
				_oMsg.lblMSG.Text = "Aguarde Lendo Arquivo XML..."
				_oMsg.lblMSG.Refresh()
				_oMsg.Show(Me)
				_oMsg.Refresh()

				' A missing directory and a missing file are checked apart so the message names
				' which one is absent.
				If System.IO.Directory.Exists(_sDiretorio) = False Then
					MessageBox.Show(Me, "Diretório  Não Existe !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
					LerXml = False
					Exit Function
				End If

				If System.IO.File.Exists(System.IO.Path.Combine(_sDiretorio, _sArquivo)) = False Then
					MessageBox.Show(Me, "Arquivo Não Existe !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
					LerXml = False
					Exit Function
				End If

				' The schema is read before the data so the DataSet builds its tables and columns
				' from the file, including the link columns the branches below compare.
				_dsPedido = New DataSet
				_dsPedido.ReadXmlSchema(System.IO.Path.Combine(_sDiretorio, _sArquivo))
				_dsPedido.ReadXml(System.IO.Path.Combine(_sDiretorio, _sArquivo))

				' The result decides later whether CadastraFiscal is called for each new item.
				Dim bFiscal As Boolean = VerificaFiscal()

				' _dtTrib is handed to VerificaTributacao before the loop; the Select calls in the
				' ICMS and PROD branches query that table.
				VerificaTributacao(_dtTrib)

				' The header takes the current store and user; sflgRel is always "T" for a file
				' read here.
				_strNota.sCodLoja = sCodLoja
				_strNota.sCodUser = sUser
				_strNota.sflgRel = "T"

				' Tables are handled in the order the DataSet holds them, which sets the order in
				' which the shared values above are filled.
				For i = 0 To _dsPedido.Tables.Count - 1

					' Repainting on every table keeps the progress window drawn while the loop
					' holds the UI thread.
					_oMsg.lblMSG.Refresh()
					_oMsg.Refresh()

					With _dsPedido.Tables(i)

						' ADO.NET looks up table and column names without regard to case when
						' there is no exact match, so uppercase names such as PROD, CEAN or QCOM
						' find the XML's mixed-case elements.
						Select Case .TableName.ToUpper

							Case "DEST"
								'Destinatário
								sTEXTO = "DEST"

								' A recipient block without a CNPJ column is skipped, so the
								' recipient check below runs only when that column exists.
								If .Columns.IndexOf("CNPJ") < 0 Then
									Continue For
								End If

								bFlg = False

								' Only the first row is read; the recipient block holds a single
								' recipient.
								sCNPJ = Trim(.Rows(0)("CNPJ"))

								' The file is refused when the recipient CNPJ differs from the
								' current company's; with no company row loaded the check is
								' skipped.
								If drEmpresa IsNot Nothing AndAlso Trim(drEmpresa("NRO_CNPJ")) <> sCNPJ Then

									MessageBox.Show(Me, "CNPJ\CPF (" & sCNPJ & ") Diferente do Destinatário (" & Trim(drEmpresa("NRO_CNPJ")) & ").", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
									LerXml = False

									Exit Function

								End If

								bFlg = True

								If bFlg = False Then
									Continue For
								End If

							Case "DUP"                  'Financeiro

								' Each DUP row becomes one installment in _strDup, in file order.
								For j = 0 To .Rows.Count - 1

									' Fields are set right after Nothing, which works only for a
									' value type, where Nothing gives a zeroed instance.
									Dim strDup As Duplicata = Nothing

									' The emission date comes from the IDE branch, so it is filled
									' only when IDE was handled earlier.
									If _strNota.sDtaEmissao IsNot Nothing Then
										If _strNota.sDtaEmissao <> String.Empty Then
											strDup.sEmissao = _strNota.sDtaEmissao
										End If
									End If

									' Dashes are removed so a date in yyyy-MM-dd form is stored as
									' yyyyMMdd.
									If .Columns.IndexOf("DVENC") >= 0 Then
										sGuardaLote = .Rows(j)("DVENC")
										sGuardaLote = sGuardaLote.Replace("-", "")
										strDup.sVencimento = sGuardaLote
									End If

									If .Columns.IndexOf("VDUP") >= 0 Then

										strDup.dValor = .Rows(j)("VDUP")

									End If

									' The title is the installment number cut at the first "." or
									' "/", for example "123/1" gives "123"; the separator is
									' chosen from row 0's number and then applied to every row.
									If .Columns.IndexOf("NDUP") >= 0 Then

										If sNota = String.Empty Then
											If .Rows(0)("NDUP").ToString.IndexOf(".") >= 0 Then
												strDup.sTitulo = .Rows(j)("NDUP").ToString.Substring(0, .Rows(j)("NDUP").ToString.IndexOf("."))
											ElseIf .Rows(0)("NDUP").ToString.IndexOf("/") >= 0 Then
												strDup.sTitulo = .Rows(j)("NDUP").ToString.Substring(0, .Rows(j)("NDUP").ToString.IndexOf("/"))
											Else
												strDup.sTitulo = .Rows(j)("NDUP").ToString
											End If
										Else
											' When FAT supplied an invoice number, every
											' installment uses it instead of its own NDUP.
											strDup.sTitulo = sNota
										End If

										' The note records the company's billing date, not a date
										' from the XML.
										strDup.sObservacao = "RECEBIDO EM " + _oData.DToC(drEmpresa.Item("DTA_FATURAMENTO"))

									End If

									_strDup.Add(strDup)

								Next

							Case "EMIT"

								' The emitter's CNPJ must return a row from the Loja query;
								' otherwise the read stops with False.
								sTEXTO = "emit"

								If .Columns.IndexOf("CNPJ") < 0 Then
									Continue For
								End If

								_oComando.CommandText = CommandMovimentacao.Loja(Trim(.Rows(0)("CNPJ")))

								If _oAdo.GenericReadSql(dtTemp, _oComando, "Loja", Nothing, True) = False OrElse dtTemp.Rows.Count = 0 Then

									MessageBox.Show(Me, "Loja com Cnpf\Cpf (" & Trim(.Rows(0)("CNPJ")) & ") Não Encontrada!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
									LerXml = False
									Exit Function

								End If

								' The matched store code becomes the related party of the invoice.
								_strNota.sCodRel = dtTemp.Rows(0).Item("COD_LOJA")

							Case "ENDERDEST"

								sTEXTO = "ENDERDEST"

							Case "ENDEREMIT"

								sTEXTO = "ENDEREMIT"

							Case "FAT"

								sTEXTO = "fat"

								' sNota is cleared first, so an FAT block without NFAT leaves DUP
								' to build titles from NDUP.
								sNota = ""

								If .Columns.IndexOf("NFAT") > -1 Then
									sNota = .Rows(0)("NFAT")
								End If

							Case "ICMSTOT"

								'ICMS Total

								sTEXTO = "ICMSTOT"

								' Missing totals are stored as zero formatted through FormatDec;
								' the "0,000" text uses a comma as decimal mark.
								If .Columns.IndexOf("VOUTRO") < 0 Then
									_strNota.dVlrOutros = objAUX.FormatDec("0,000", iCasasVlr, True)
								Else
									_strNota.dVlrOutros = objAUX.FormatDec(.Rows(0)("VOUTRO"), iCasasVlr, True)
								End If

								If .Columns.IndexOf("VFRETE") < 0 Then
									_strNota.dVlrFrete = objAUX.FormatDec("0,000", iCasasVlr, True)
								Else
									' CalculaOutros runs only when a freight total is present, and
									' after dVlrOutros and dVlrFrete are both set, since VOUTRO is
									' read just above.
									_strNota.dVlrFrete = objAUX.FormatDec(.Rows(0)("VFRETE"), iCasasVlr, True)
									CalculaOutros()
								End If

								If .Columns.IndexOf("VDESC") < 0 Then
									_strNota.dVlrDescTotal = objAUX.FormatDec("0,000", iCasasVlr, True)
								Else
									_strNota.dVlrDescTotal = objAUX.FormatDec(.Rows(0)("VDESC"), iCasasVlr, True)
								End If

								If .Columns.IndexOf("VNF") < 0 Then
									_strNota.dVlrNota = objAUX.FormatDec("0,000", iCasasVlr, True).Replace(".", "")
								Else
									' Any "." in the formatted invoice total is removed before it
									' is stored.
									_strNota.dVlrNota = objAUX.FormatDec(.Rows(0)("VNF"), iCasasVlr, True).Replace(".", "")
								End If

								If .Columns.IndexOf("VST") < 0 Then
									_strNota.dVlrSubst = objAUX.FormatDec("0,000", iCasasVlr, True)
								Else
									_strNota.dVlrSubst = objAUX.FormatDec(.Rows(0)("VST"), iCasasVlr, True)
								End If

								' vBCST here is the invoice-wide ST base, stored in dVlrBaseR.
								If .Columns.IndexOf("vBCST") < 0 Then
									_strNota.dVlrBaseR = objAUX.FormatDec("0,000", iCasasVlr, True)
								Else
									_strNota.dVlrBaseR = objAUX.FormatDec(.Rows(0)("vBCST"), iCasasVlr, True)
								End If

								If .Columns.IndexOf("vIPI") < 0 Then
									_strNota.dVlrIpi = objAUX.FormatDec("0,000", iCasasVlr, True)
								Else
									_strNota.dVlrIpi = objAUX.FormatDec(.Rows(0)("vIPI"), iCasasVlr, True)
								End If

								If .Columns.IndexOf("vPROD") < 0 Then
									_strNota.dVlrBruto = objAUX.FormatDec("0,00", iCasasVlr, True)
								Else
									_strNota.dVlrBruto = objAUX.FormatDec(.Rows(0)("vPROD"), iCasasVlr, True)
								End If

								' The FCP total taken here is the ST one (vFCPST).
								If .Columns.IndexOf("vFCPST") < 0 Then
									_strNota.dVlrFcp = objAUX.FormatDec("0,00", iCasasVlr, True)
								Else
									_strNota.dVlrFcp = objAUX.FormatDec(.Rows(0)("vFCPST"), iCasasVlr, True)
								End If

							Case "ICMS00", _
								"ICMS10", _
								"ICMS20", _
								"ICMS30", _
								"ICMS40", _
								"ICMS41", _
								"ICMS50", _
								"ICMS51", _
								"ICMS60", _
								"ICMS70", _
								"ICMS90", _
								"ICMSSN100", _
								"ICMSSN101", _
								"ICMSSN102", _
								"ICMSSN201", _
								"ICMSSN300", _
								"ICMSSN400", _
								"ICMSSN500", _
								"ICMSSN520", _
								"ICMSSN560", _
								"ICMSSN900"

								'Produtos

								'Nota 5.1

								iColCount = .Columns.Count - 1
								' iColCount and iColsDup are the last columns of this ICMS table
								' and of the PROD table; an ICMS row belongs to the PROD row whose
								' last column holds the same value.
								iColsDup = _dsPedido.Tables(iNrNota).Columns.Count - 1

								sTEXTO = "ICMS"

								' Each ICMS row updates an item already built by the PROD branch;
								' it never adds a new item.
								For x = 0 To .Rows.Count - 1

									' The per-row state is reset so a row without a PROD match
									' keeps no key or quantity from the row before.
									iIndexProduto = -1

									sGuardaLote = String.Empty

									iNrItem = 0

									' Finds the PROD row linked to this ICMS row and takes its key
									' and quantity; only the first match is used.
									For b As Integer = 0 To _dsPedido.Tables(iNrNota).Rows.Count - 1

										If .Rows(x)(iColCount) = _dsPedido.Tables(iNrNota).Rows(b)(iColsDup) Then

											' The key is the linked row's CEAN when PROD has a
											' non-empty numeric CEAN at this position and the
											' linked row's CEAN is numeric; otherwise it is the
											' linked row's CPROD.
											If _dsPedido.Tables("PROD").Columns.IndexOf("CEAN") >= 0 AndAlso _dsPedido.Tables("PROD").Rows(x)("CEAN") <> String.Empty AndAlso _
												_dsPedido.Tables(iNrNota).Rows(b)("CEAN") <> String.Empty AndAlso objAUX.TestNumeroInt64(_dsPedido.Tables(iNrNota).Rows(b)("CEAN")) = True Then

												sGuardaLote = _dsPedido.Tables(iNrNota).Rows(b)("CEAN")
												' Val(QCOM) is stored in a Decimal, so a fractional
												' quantity such as 2.5 or 0.4 is kept as given for
												' the divisions by iNrItem below.
												iNrItem = Val(_dsPedido.Tables(iNrNota).Rows(b)("QCOM"))
												Exit For

											Else

												sGuardaLote = _dsPedido.Tables(iNrNota).Rows(b)("CPROD")
												iNrItem = Val(_dsPedido.Tables(iNrNota).Rows(b)("QCOM"))
												Exit For

											End If

										End If

									Next

									' The item's lots are looked up in MED first, then in RASTRO,
									' by the ICMS row's icms_id against prod_id; iVezTot is the
									' number of lot rows found, or 1 when there are none.
									sNLote = String.Empty

									If _dsPedido.Tables.IndexOf("MED") >= 0 AndAlso _dsPedido.Tables("MED").Columns.IndexOf("NLOTE") >= 0 Then

										drLote = _dsPedido.Tables("MED").Select("prod_id = '" & .Rows(x)("icms_id") & "'")

										If drLote.Length > 0 Then
											sNLote = drLote(0)("NLOTE")
											iVezTot = drLote.Length
										Else
											sNLote = String.Empty
											drLote = Nothing
											iVezTot = 1
										End If

									ElseIf _dsPedido.Tables.IndexOf("RASTRO") >= 0 AndAlso _dsPedido.Tables("RASTRO").Columns.IndexOf("NLOTE") >= 0 Then

										drLote = _dsPedido.Tables("RASTRO").Select("prod_id = '" & .Rows(x)("icms_id") & "'")

										If drLote.Length > 0 Then
											sNLote = drLote(0)("NLOTE")
											iVezTot = drLote.Length
										Else
											sNLote = String.Empty
											drLote = Nothing
											iVezTot = 1
										End If

									Else

										sNLote = String.Empty
										drLote = Nothing
										iVezTot = 1

									End If

									' The tax values of this ICMS row are applied once per lot, so
									' an item split into lots gets the same per-unit values in
									' each entry.
									For a As Integer = 0 To iVezTot - 1

										' The first lot name was taken above; later passes read
										' lot a from drLote, which holds rows whenever iVezTot is
										' above 1.
										If a > 0 Then
											sNLote = drLote(a)("NLOTE")
										End If

										' Looks for the stored item with the same key and lot;
										' iIndexProduto stays -1 when none matches and the row is
										' then ignored.
										For b As Integer = 0 To _strProd.Count - 1

											' This branch runs when the PROD row at this position
											' has a numeric CEAN or CPROD; otherwise the key is
											' compared only with sCodAlt.
											If (_dsPedido.Tables("PROD").Columns.IndexOf("CEAN") >= 0 AndAlso _dsPedido.Tables("PROD").Rows(x)("CEAN") <> String.Empty AndAlso objAUX.TestNumeroInt64(_dsPedido.Tables("PROD").Rows(x)("CEAN"))) OrElse
												(_dsPedido.Tables("PROD").Columns.IndexOf("CPROD") >= 0 AndAlso _dsPedido.Tables("PROD").Rows(x)("CPROD") <> String.Empty AndAlso objAUX.TestNumeroInt64(_dsPedido.Tables("PROD").Rows(x)("CPROD"))) Then
												' A key match with a different lot is passed over,
												' so each lot entry is updated only by its own pass.
												If _strProd(b).sCodProd = sGuardaLote OrElse _strProd(b).sCodAlt = sGuardaLote Then
													If _strProd(b).sLote = sNLote Then
														iIndexProduto = b
														Exit For
													Else
														Continue For
													End If
												Else

													'Alterado p/Produto Sem Cod Barra

													If objAUX.TestNumeroInt64(sGuardaLote) = False Then
														Continue For
													End If

													' Comparing against the Int64 form drops leading
													' zeros, so a key "0789123" matches a stored code
													' "789123".
													If _strProd(b).sCodProd = Convert.ToInt64(sGuardaLote).ToString Then
														If _strProd(b).sCodProd = Convert.ToInt64(sGuardaLote).ToString Then
															If _strProd(b).sLote = sNLote Then
																iIndexProduto = b
																Exit For
															End If
														End If
													End If
												End If
											Else
												If _strProd(b).sCodAlt = sGuardaLote Then
													If _strProd(b).sLote = sNLote Then
														iIndexProduto = b
														Exit For
													End If
												End If
											End If

										Next

										If iIndexProduto >= 0 Then

											strProd = New Produtos

											' The item is copied out, changed and stored back at
											' the end, so the list keeps the changes even when
											' Produtos is a value type.
											strProd = _strProd(iIndexProduto)

											If .Columns.IndexOf("vICMSST") >= 0 Then
												' vICMSST covers the whole row, so it is divided by
												' the row quantity to get a per-unit value; with
												' vICMSST 30 and QCOM 3 this gives 10.
												strProd.dVlrSubst = Convert.ToDecimal(objAUX.FormatDec(.Rows(x)("vICMSST"), iCasasVlr, True)) / iNrItem
											Else
												strProd.dVlrSubst = Convert.ToDecimal("0,00")
											End If

											' When the item carries ST, the per-unit value is
											' multiplied back by the stored quantity (10 × 3 =
											' 30), and its own ICMS and rate are cleared to zero.
											If strProd.dVlrSubst > 0 Then
												strProd.dVlrSubst = Convert.ToDecimal(objAUX.FormatDec(strProd.dVlrSubst * strProd.dQtaPed, iCasasVlr, True))
												_drTrib = _dtTrib.Select("COD_TRIBUTACAO = 'F'")
												strProd.dVlrICMS = Convert.ToDecimal(objAUX.FormatDec("0,00", iCasasVlr, True))
												strProd.dTributa = Convert.ToDecimal("0,00")
											End If

											If oGuarda.ToString.IndexOf(sGuardaLote & sNLote & ";") < 0 Then
												oGuarda.Append(sGuardaLote & sNLote & ";")
											End If

											' The CST is left-padded with zeros to three
											' characters, so "60" becomes "060"; a blank CST keeps
											' the code set by the PROD branch.
											If .Columns.IndexOf("CST") >= 0 Then

												sCodTrib = .Rows(x)("CST").ToString.Trim

												If sCodTrib <> String.Empty Then
													strProd.sCodSit = objSTR.PadL(sCodTrib, 3, "0"c)
												End If

											End If

											' MVA value = (net value + ST value) × pMVAST / 100;
											' with net 100, ST 10 and pMVAST 40 it is 110 × 40 /
											' 100 = 44.
											If .Columns.IndexOf("pMVAST") >= 0 AndAlso .Rows(x)("pMVAST") IsNot Nothing AndAlso .Rows(x)("pMVAST") IsNot DBNull.Value AndAlso objAUX.TestNumero(.Rows(x)("pMVAST")) = True Then

												dTemp11 = strProd.dVlrLiquido + strProd.dVlrSubst
												dTemp11 = dTemp11 * Val(.Rows(x)("pMVAST"))
												dTemp11 = objAUX.FormatDec(dTemp11 / 100, iCasasVlr, True)
												strProd.dVlrMVA = Convert.ToDecimal(objAUX.FormatDec(dTemp11, iCasasVlr, True))

											End If

											' Base is made per unit and then scaled to the stored
											' quantity: vBC 200 with QCOM 4 gives 50, times a
											' quantity of 4 gives 200; without a numeric vBC the
											' base is zero.
											If .Columns.IndexOf("vBC") >= 0 AndAlso .Rows(x)("vBC") IsNot Nothing AndAlso .Rows(x)("vBC") IsNot DBNull.Value AndAlso objAUX.TestNumero(.Rows(x)("vBC")) = True Then
												dTemp9 = Val(.Rows(x)("vBC")) / iNrItem
												dTemp9 = dTemp9 * strProd.dQtaPed
												strProd.dVlrBase = Convert.ToDecimal(objAUX.FormatDec(dTemp9, iCasasVlr, True))
											Else
												strProd.dVlrBase = Convert.ToDecimal(objAUX.FormatDec(0, iCasasVlr, True))
											End If

											' The ST base is prorated the same way as vBC.
											If .Columns.IndexOf("vBCST") >= 0 AndAlso .Rows(x)("vBCST") IsNot Nothing AndAlso .Rows(x)("vBCST") IsNot DBNull.Value AndAlso objAUX.TestNumero(.Rows(x)("vBCST")) = True Then
												dTemp7 = Val(.Rows(x)("vBCST")) / iNrItem
												dTemp7 = dTemp7 * strProd.dQtaPed
												strProd.dVlrBaseST = Convert.ToDecimal(objAUX.FormatDec(dTemp7, iCasasVlr, True))
											Else
												strProd.dVlrBaseST = Convert.ToDecimal(objAUX.FormatDec(0, iCasasVlr, True))
											End If

											' The retained ST base is prorated here, but the block
											' below replaces it.
											If .Columns.IndexOf("vBCSTRET") >= 0 AndAlso .Rows(x)("vBCSTRET") IsNot Nothing AndAlso .Rows(x)("vBCSTRET") IsNot DBNull.Value AndAlso objAUX.TestNumero(.Rows(x)("vBCSTRET")) = True Then
												dTemp8 = Val(.Rows(x)("vBCSTRET")) / iNrItem
												dTemp8 = dTemp8 * strProd.dQtaPed
												strProd.dVlrBaseRet = Convert.ToDecimal(objAUX.FormatDec(dTemp8, iCasasVlr, True))
											Else
												strProd.dVlrBaseRet = Convert.ToDecimal(objAUX.FormatDec(0, iCasasVlr, True))
											End If

											' The FCP rate is stored as given, not prorated;
											' without a numeric pFCPST it is zero.
											If .Columns.IndexOf("pFCPST") >= 0 AndAlso .Rows(x)("pFCPST") IsNot Nothing AndAlso .Rows(x)("pFCPST") IsNot DBNull.Value AndAlso objAUX.TestNumero(.Rows(x)("pFCPST")) = True Then
												dPerFCP = Val(.Rows(x)("pFCPST"))
												strProd.dPerFcp = Convert.ToDecimal(objAUX.FormatDec(dPerFCP, iCasasVlr, True))
											Else
												strProd.dPerFcp = Convert.ToDecimal(objAUX.FormatDec(0, 2, True))
											End If

											' The FCP value is prorated like the bases and its
											' scaled amount is also added to dTotFCP; the test
											' reads pFCPST, so the value is taken only when the
											' rate is numeric.
											If .Columns.IndexOf("vFCPST") >= 0 AndAlso .Rows(x)("vFCPST") IsNot Nothing AndAlso .Rows(x)("vFCPST") IsNot DBNull.Value AndAlso objAUX.TestNumero(.Rows(x)("pFCPST")) = True Then
												dVlrFCP = Val(.Rows(x)("vFCPST")) / iNrItem
												dVlrFCP = dVlrFCP * strProd.dQtaPed
												dTotFCP = dTotFCP + dVlrFCP
												strProd.dVlrFCP = Convert.ToDecimal(objAUX.FormatDec(dVlrFCP, iCasasVlr, True))
											Else
												strProd.dVlrFCP = Convert.ToDecimal(objAUX.FormatDec(0, iCasasVlr, True))
											End If

											' This second pass stores the row's whole vBCSTRET,
											' not prorated, over the value set above, and adds it
											' to dTemp6.
											If .Columns.IndexOf("vBCSTRET") >= 0 AndAlso .Rows(x)("vBCSTRET") IsNot Nothing AndAlso .Rows(x)("vBCSTRET") IsNot DBNull.Value AndAlso objAUX.TestNumero(.Rows(x)("vBCSTRET")) = True Then
												dTemp6 = dTemp6 + Val(.Rows(x)("vBCSTRet"))
												dTemp10 = Val(.Rows(x)("vBCSTRET"))
												strProd.dVlrBaseRet = Convert.ToDecimal(objAUX.FormatDec(dTemp10, iCasasVlr, True))
											Else
												strProd.dVlrBaseRet = Convert.ToDecimal(objAUX.FormatDec(0, iCasasVlr, True))
											End If

											' Writes the changed copy back into the list.
											_strProd(iIndexProduto) = strProd

										End If

									Next

								Next

								' Leaves the Select once all ICMS rows are done; the table loop
								' goes on with the next table.
								Exit Select

							Case "IDE"

								'Identificação NF-e

								'Nota 1.0

								sTEXTO = "IDE"

								' The identification block is used only when it has exactly one
								' row; otherwise it is skipped.
								If .Rows.Count <> 1 Then
									Continue For
								End If

								_strNota.sNroMod = Trim(.Rows(0)("MOD").ToString)
								_strNota.sNroSerie = Trim(.Rows(0)("SERIE").ToString)
								_strNota.sNroNota = Trim(.Rows(0)("NNF").ToString)

								' DEMI carries a date only and DHEMI a date with time and offset;
								' when neither exists a warning is shown and an empty date is
								' stored.
								If .Columns.Contains("DEMI") Then
									sStringVer = Trim(.Rows(0)("DEMI").ToString)
								ElseIf .Columns.Contains("DHEMI") Then
									sStringVer = Trim(.Rows(0)("DHEMI").ToString)
								Else
									MessageBox.Show(Me, "Data de Emissão Não Encontrada no Arquivo XML !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
								End If

								' Dashes are dropped and "T" becomes a space, and cutting at 17
								' characters drops the offset: "yyyy-MM-ddThh:mm:ss-03:00" becomes
								' "yyyyMMdd hh:mm:ss".
								sStringVer = sStringVer.Replace("-", "").Replace("T", " ")

								If sStringVer.Length > 17 Then
									sStringVer = sStringVer.Substring(0, 17)
								End If

								' The invoice date is the company's billing date; the XML date
								' goes only to sDtaEmissao.
								_strNota.sDtNota = _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO"))
								_strNota.sDtaEmissao = sStringVer

							Case "INFADIC"

								'Observacao

								sTEXTO = "INFADIC"

								' Without INFCPL the additional text is stored empty and the rest
								' of the branch is skipped.
								If .Columns.IndexOf("INFCPL") < 0 Then
									_strNota.sDscAdic = String.Empty
									Exit Select
								End If

								' Single quotes are removed from the free text before it is
								' stored.
								_strNota.sDscAdic = Trim(.Rows(0)("INFCPL").ToString.Replace("'", ""))

							Case "INFPROT"

								sTEXTO = "INFPROT"

								Dim iColAmb As Integer = .Columns.IndexOf("TBAMB")
								Dim iVerAplic As Integer = .Columns.IndexOf("VERAPLIC")
								Dim iChave As Integer = .Columns.IndexOf("CHNFE")

								' Both key fields take CHNFE when present; otherwise both are
								' emptied.
								If iChave < 0 Then
									_strNota.sKeyValid = String.Empty
									_strNota.sKeyEletron = String.Empty
								Else
									_strNota.sKeyValid = Trim(.Rows(0)("CHNFE"))
									_strNota.sKeyEletron = Trim(.Rows(0)("CHNFE"))
								End If

								Dim iDhRecbto As Integer = .Columns.IndexOf("DHRECBTO")
								Dim iNProt As Integer = .Columns.IndexOf("NPROT")

								' When CHNFE gave no key, DIGVAL fills both fields instead, or
								' both stay empty when DIGVAL is missing too.
								If _strNota.sKeyValid Is Nothing OrElse _strNota.sKeyValid = String.Empty Then

									Dim iDigVal As Integer = .Columns.IndexOf("DIGVAL")

									If iDigVal < 0 Then
										_strNota.sKeyValid = String.Empty
										_strNota.sKeyEletron = String.Empty
									Else
										_strNota.sKeyValid = Trim(.Rows(0)("DIGVAL"))
										_strNota.sKeyEletron = Trim(.Rows(0)("DIGVAL"))
									End If

								End If

								Dim iCStat As Integer = .Columns.IndexOf("CSTAT")
								Dim iXMotivo As Integer = .Columns.IndexOf("XMOTIVO")

								If iXMotivo < 0 Then
									Exit Select
								End If

							Case "IPITRIB"

								'Nota - 8.1
								'ipi

								sTEXTO = "IPITRIB"

								' Same link as the ICMS branch: an IPITRIB row belongs to the PROD
								' row whose last column holds the same value.
								iColCount = .Columns.Count - 1
								iColsDup = _dsPedido.Tables(iNrNota).Columns.Count - 1

								For x = 0 To .Rows.Count - 1

									iIndexProduto = -1
									' iIndexProd stays -1 when no PROD row shares the link value;
									' indexing PROD with it below then raises and ends in the
									' outer Catch.
									iIndexProd = -1

									For b As Integer = 0 To _dsPedido.Tables(iNrNota).Rows.Count - 1

										If .Rows(x)(iColCount) = _dsPedido.Tables(iNrNota).Rows(b)(iColsDup) Then

											' The key is the PROD row's CEAN when it is non-empty
											' and numeric, otherwise its CPROD; the row index is
											' kept for the lookups below.
											If _dsPedido.Tables("PROD").Columns.IndexOf("CEAN") >= 0 AndAlso _dsPedido.Tables("PROD").Rows(b)("CEAN") <> String.Empty AndAlso objAUX.TestNumeroInt64(_dsPedido.Tables("PROD").Rows(b)("CEAN")) = True Then

												sGuardaLote = _dsPedido.Tables(iNrNota).Rows(b)("CEAN")
												iIndexProd = b
												Exit For

											Else

												sGuardaLote = _dsPedido.Tables(iNrNota).Rows(b)("CPROD")
												iIndexProd = b
												Exit For

											End If

										End If

									Next

									' First try: a stored item whose code equals the key, or its
									' Int64 form without leading zeros; with a non-numeric CEAN
									' the key is compared with sCodAlt instead.
									For b As Integer = 0 To _strProd.Count - 1

										If _dsPedido.Tables("PROD").Columns.IndexOf("CEAN") >= 0 AndAlso _dsPedido.Tables("PROD").Rows(iIndexProd)("CEAN") <> String.Empty AndAlso objAUX.TestNumeroInt64(_dsPedido.Tables("PROD").Rows(iIndexProd)("CEAN")) = True Then
											If _strProd(b).sCodProd = sGuardaLote Then
												iIndexProduto = b
												Exit For
											Else

												'Alterado p/Produto Sem Cod Barra

												If objAUX.TestNumeroInt64(sGuardaLote) = False Then
													Continue For
												End If

												If _strProd(b).sCodProd = Convert.ToInt64(sGuardaLote).ToString Then
													iIndexProduto = b
													Exit For
												End If

											End If
										Else
											If _strProd(b).sCodAlt = sGuardaLote Then
												iIndexProduto = b
												Exit For
											End If
										End If

									Next

									' When no stored item matched, the product is looked up in the
									' register again to get its internal code.
									If iIndexProduto < 0 Then

										drLocate = Nothing
										drPesquisa = Nothing

										If _dsPedido.Tables("PROD").Columns.IndexOf("CEAN") >= 0 AndAlso _dsPedido.Tables("PROD").Rows(iIndexProd)("CEAN").trim <> String.Empty AndAlso objAUX.TestNumeroInt64(_dsPedido.Tables("PROD").Rows(iIndexProd)("CEAN")) = True Then
											sProduto = _dsPedido.Tables("PROD").Rows(iIndexProd)("CEAN")
											PesquisaProduto(sProduto, _dsPedido.Tables("PROD").Rows(iIndexProd)("XPROD"), drLocate, sPesquisa, drPesquisa, False)
										End If

										' A CEAN of 14 or more characters that found nothing is
										' retried with CEANTRIB.
										If drPesquisa Is Nothing AndAlso drLocate Is Nothing AndAlso sProduto.Length >= 14 AndAlso _dsPedido.Tables("PROD").Rows(iIndexProd)("CEANTRIB").trim <> String.Empty Then
											sProduto = _dsPedido.Tables("PROD").Rows(iIndexProd)("CEANTRIB").trim
											PesquisaProduto(sProduto, _dsPedido.Tables("PROD").Rows(iIndexProd)("XPROD"), drLocate, sPesquisa, drPesquisa, False)
										End If

										' CPROD is tried with the last argument True first and, if
										' no product row comes back, with False.
										If drPesquisa Is Nothing AndAlso drLocate Is Nothing AndAlso _dsPedido.Tables("PROD").Columns.IndexOf("CPROD") >= 0 AndAlso _dsPedido.Tables("PROD").Rows(iIndexProd)("CPROD").trim <> String.Empty Then
											sProduto = _dsPedido.Tables("PROD").Rows(iIndexProd)("CPROD").trim
											PesquisaProduto(sProduto, _dsPedido.Tables("PROD").Rows(iIndexProd)("XPROD"), drLocate, sPesquisa, drPesquisa, True)
											If drLocate Is Nothing Then
												PesquisaProduto(sProduto, _dsPedido.Tables("PROD").Rows(iIndexProd)("XPROD"), drLocate, sPesquisa, drPesquisa, False)
											End If
										End If

										' A product not found in the register gets no IPI values.
										If drLocate Is Nothing Then
											Continue For
										End If

										sGuardaLote = drLocate("COD_PRODUTO").ToString

										' Second try uses the internal COD_PRODUTO and also needs
										' the stored quantity to equal this row's QCOM at
										' iCasasQtd decimals, which tells apart items with the
										' same product; it runs only when PROD has a numeric CEAN.
										For b As Integer = 0 To _strProd.Count - 1

											If _dsPedido.Tables("PROD").Columns.IndexOf("CEAN") >= 0 AndAlso _dsPedido.Tables("PROD").Rows(iIndexProd)("CEAN") <> String.Empty AndAlso objAUX.TestNumeroInt64(_dsPedido.Tables("PROD").Rows(iIndexProd)("CEAN")) = True Then
												If _strProd(b).sCodProd = sGuardaLote AndAlso _strProd(b).dQtaPed = Convert.ToDecimal(objAUX.FormatDec(Val(_dsPedido.Tables("PROD").Rows(iIndexProd)("QCOM")), iCasasQtd, True)) Then
													iIndexProduto = b
													Exit For
												Else
													If objAUX.TestNumeroInt64(sGuardaLote) = True Then
														If _strProd(b).sCodProd = Convert.ToInt64(sGuardaLote).ToString AndAlso _strProd(b).dQtaPed = Convert.ToDecimal(objAUX.FormatDec(Val(_dsPedido.Tables("PROD").Rows(iIndexProd)("QCOM")), iCasasQtd, True)) Then
															iIndexProduto = b
															Exit For
														End If
													End If
												End If
											End If

										Next

									End If

									If iIndexProduto >= 0 Then

										strProd = _strProd(iIndexProduto)

										' VIPI and PIPI are copied as given, not prorated, and
										' each VIPI is added to dTotIPI.
										If _dsPedido.Tables("IPITRIB").Columns.IndexOf("VIPI") >= 0 Then
											strProd.dVLrIPI = Val(.Rows(x)("VIPI"))
											dTotIPI = dTotIPI + Val(.Rows(x)("VIPI"))
										End If

										If _dsPedido.Tables("IPITRIB").Columns.IndexOf("PIPI") >= 0 Then
											strProd.dVLrPIPI = Val(.Rows(x)("PIPI"))
										End If

										_strProd(iIndexProduto) = strProd

									End If

								Next

							Case "PROD"

								sTEXTO = "PROD"

								'Itens da Nota

								'Nota - 4.1

								Try

									' Records where PROD sits in the DataSet; the ICMS and IPITRIB
									' branches read the item rows through this index.
									iNrNota = i
									' dTotQtdItem counts the new items added while reading this
									' table.
									dTotQtdItem = 0

									' x may be decremented inside the loop so the same row is read
									' again after the user registers or reactivates its product.
									For x = 0 To .Rows.Count - 1

										' A row can be looked up only if the table has at least
										' one of the CEAN, CEANTRIB or CPROD columns; otherwise
										' the user is warned.
										If .Columns.IndexOf("CEAN") >= 0 OrElse .Columns.IndexOf("CEANTRIB") >= 0 OrElse .Columns.IndexOf("CPROD") >= 0 Then

											' Per-row lookup state is cleared so a row that finds
											' nothing cannot reuse the previous row's product.
											bExecuta = False
											sProduto = String.Empty
											drLocate = Nothing
											drPesquisa = Nothing

											sNcm = String.Empty

											' Lookup order is CEAN first, then CEANTRIB when CEAN
											' found nothing and has 14 or more characters, then
											' CPROD, tried with the last argument True and then
											' False; drLocate holds a usable product and
											' drPesquisa a product found that cannot be used.
											If .Columns.IndexOf("CEAN") >= 0 AndAlso .Rows(x)("CEAN").trim <> String.Empty AndAlso objAUX.TestNumeroInt64(.Rows(x)("CEAN")) = True Then

												sProduto = .Rows(x)("CEAN").trim

												PesquisaProduto(sProduto, .Rows(x)("XPROD"), drLocate, sPesquisa, drPesquisa, False)

											End If

											If drPesquisa Is Nothing AndAlso drLocate Is Nothing AndAlso sProduto.Length >= 14 AndAlso .Rows(x)("CEANTRIB").trim <> String.Empty Then

												sProduto = .Rows(x)("CEANTRIB").trim

												PesquisaProduto(sProduto, .Rows(x)("XPROD"), drLocate, sPesquisa, drPesquisa, False)

											End If

											If drPesquisa Is Nothing AndAlso drLocate Is Nothing AndAlso .Columns.IndexOf("CPROD") >= 0 AndAlso .Rows(x)("CPROD").trim <> String.Empty Then

												sProduto = .Rows(x)("CPROD").trim

												PesquisaProduto(sProduto, .Rows(x)("XPROD"), drLocate, sPesquisa, drPesquisa, True)

												If drLocate Is Nothing Then

													PesquisaProduto(sProduto, .Rows(x)("XPROD"), drLocate, sPesquisa, drPesquisa, False)

												End If

											End If

											' PIS and COFINS codes and rates are cleared per row;
											' the rates stay zero for every path below.
											sCodPis = String.Empty
											dVlrPis = 0.0
											sCodCofins = String.Empty
											dVlrCofins = 0.0
											drTemp = Nothing

											' The PIS code comes first from PISNT, linked by
											' PROD_ID or DET_ID against PIS_ID, and is kept as
											' given.
											If _dsPedido.Tables.IndexOf("PISNT") >= 0 AndAlso _dsPedido.Tables("PISNT").Columns.IndexOf("CST") >= 0 Then

												If .Columns.IndexOf("PROD_ID") >= 0 Then
													drTemp = _dsPedido.Tables("PISNT").Select("PIS_ID = '" & .Rows(x)("PROD_ID").ToString & "'")
												ElseIf .Columns.IndexOf("DET_ID") >= 0 Then
													drTemp = _dsPedido.Tables("PISNT").Select("PIS_ID = '" & .Rows(x)("DET_ID").ToString & "'")
												Else
													drTemp = Nothing
												End If

												If drTemp.Length > 0 Then
													sCodPis = drTemp(0)("CST").ToString.Trim
													dVlrPis = 0
												End If

											End If

											' Only when PISNT gave nothing is PISALIQ tried, and
											' its code is mapped: 01→50, 04→70, 05→75, 06→73; any
											' other code is stored empty.
											If drTemp Is Nothing OrElse drTemp.Length = 0 Then

												If _dsPedido.Tables.IndexOf("PISALIQ") >= 0 AndAlso _dsPedido.Tables("PISALIQ").Columns.IndexOf("CST") >= 0 Then

													If .Columns.IndexOf("PROD_ID") >= 0 Then
														drTemp = _dsPedido.Tables("PISALIQ").Select("PIS_ID = '" & .Rows(x)("PROD_ID").ToString & "'")
													ElseIf .Columns.IndexOf("DET_ID") >= 0 Then
														drTemp = _dsPedido.Tables("PISALIQ").Select("PIS_ID = '" & .Rows(x)("DET_ID").ToString & "'")
													Else
														drTemp = Nothing
													End If

													If drTemp.Length > 0 Then
														sCodPis = drTemp(0)("CST").ToString.Trim
														Select Case sCodPis
															Case "01"
																sCodPis = "50"
															Case "04"
																sCodPis = "70"
															Case "05"
																sCodPis = "75"
															Case "06"
																sCodPis = "73"
															Case Else
																sCodPis = String.Empty
														End Select
														dVlrPis = 0
													End If

												End If

											End If

											drTemp = Nothing

											' COFINS is read only from COFINSNT, and its code goes
											' through the same mapping, so a code other than 01,
											' 04, 05 or 06 is stored empty.
											If _dsPedido.Tables.IndexOf("COFINSNT") >= 0 AndAlso _dsPedido.Tables("COFINSNT").Columns.IndexOf("CST") >= 0 Then

												If .Columns.IndexOf("PROD_ID") >= 0 Then
													drTemp = _dsPedido.Tables("COFINSNT").Select("COFINS_ID = '" & .Rows(x)("PROD_ID").ToString & "'")
												ElseIf .Columns.IndexOf("DET_ID") >= 0 Then
													drTemp = _dsPedido.Tables("COFINSNT").Select("COFINS_ID = '" & .Rows(x)("DET_ID").ToString & "'")
												Else
													drTemp = Nothing
												End If

												If drTemp.Length > 0 Then
													sCodCofins = drTemp(0)("CST").ToString.Trim
													Select Case sCodCofins
														Case "01"
															sCodCofins = "50"
														Case "04"
															sCodCofins = "70"
														Case "05"
															sCodCofins = "75"
														Case "06"
															sCodCofins = "73"
														Case Else
															sCodCofins = String.Empty
													End Select
													dVlrCofins = 0
												End If

											End If

											drTemp = Nothing

											dVlrSubst = 0.0
											' _drProduto points to the found product row for the
											' rest of this row; it is Nothing when the product was
											' not found.
											_drProduto = drLocate
											'Produto
											strProd.sCodProd = Convert.ToDecimal(objAUX.FormatDec(Val(.Rows(x)("QCOM")), iCasasQtd, True))
											' The row quantity rounded to iCasasQtd decimals, used
											' for the duplicate check and as the quantity for the
											' lot dialogs.
											dTemp = Convert.ToDecimal(objAUX.FormatDec(Val(.Rows(x)("QCOM")), iCasasQtd, True))

											If Trim(.Rows(x)("CFOP")).ToString <> "" Then

												' A CFOP starting with 5 or more is turned into its
												' entry form by taking 4 from the first digit:
												' "5405" becomes "1405" and "6101" becomes "2101"; a
												' CFOP starting below 5 is kept as given.
												If Val(.Rows(x)("CFOP").ToString.Trim.Substring(0, 1)) >= 5 Then

													'Fiscal
													sNroCFOP = Val(.Rows(x)("CFOP").ToString.Trim.Substring(0, 1)) - 4
													sNroCFOP = sNroCFOP & .Rows(x)("CFOP").ToString.Trim.Substring(1, .Rows(x)("CFOP").ToString.Trim.Length - 1)

													' For x405, x401 and x404 the taxes decide the code:
													' no ICMS rate gives x403, any rate gives "1102".
													If sNroCFOP.Substring(1, 3) = "405" OrElse sNroCFOP.Substring(1, 3) = "401" OrElse sNroCFOP.Substring(1, 3) = "404" Then

														If .Columns.IndexOf("PROD_ID") >= 0 Then
															VerificaImposto(_dsPedido, .Rows(x)("PROD_ID").ToString, sCodTrib, sCodSitTrib, dAliq, dVlrIcms, sCodIcms, dVlrSubst, dRedBase)
														ElseIf .Columns.IndexOf("DET_ID") >= 0 Then
															VerificaImposto(_dsPedido, .Rows(x)("DET_ID").ToString, sCodTrib, sCodSitTrib, dAliq, dVlrIcms, sCodIcms, dVlrSubst, dRedBase)
														End If

														If dAliq = 0 Then

															sNroCFOP = sNroCFOP.Substring(0, 1) & "403"

														Else
															sNroCFOP = "1102"
														End If

													Else

														' Other codes ending in 1 end in 2 instead, so
														' "2101" becomes "2102".
														If sNroCFOP.Substring(3, 1) = "1" Then
															sNroCFOP = sNroCFOP.Substring(0, 3) & "2"
														End If

													End If

												Else
													sNroCFOP = Trim(.Rows(x)("CFOP")).ToString
												End If

											End If

											'verificar imposto nota f
											If .Columns.IndexOf("PROD_ID") >= 0 Then
												' The tax data is read again for every item,
												' whatever the CFOP; the code uses sCodTrib,
												' sCodSitTrib, dAliq, dVlrIcms, sCodIcms, dVlrSubst
												' and dRedBase after the call as its results.
												VerificaImposto(_dsPedido, .Rows(x)("PROD_ID").ToString, sCodTrib, sCodSitTrib, dAliq, dVlrIcms, sCodIcms, dVlrSubst, dRedBase)
											ElseIf .Columns.IndexOf("DET_ID") >= 0 Then
												VerificaImposto(_dsPedido, .Rows(x)("DET_ID").ToString, sCodTrib, sCodSitTrib, dAliq, dVlrIcms, sCodIcms, dVlrSubst, dRedBase)
											End If

											' The situation code then overrides the CFOP ending:
											' "000", "040" and "051" force x102 and "060" forces
											' x403, for example "1403" becomes "1102" when the
											' code is "000".
											If sCodSitTrib <> "000" AndAlso sCodSitTrib <> "040" AndAlso sCodSitTrib <> "051" Then
												If sCodSitTrib = "060" Then
													If sNroCFOP.Substring(1, 3) <> "403" Then
														sNroCFOP = sNroCFOP.Substring(0, 1) & "403"
													End If
												End If
											Else
												If sNroCFOP.Substring(1, 3) <> "102" Then
													sNroCFOP = sNroCFOP.Substring(0, 1) & "102"
												End If
											End If

											'Verifica Lote

											If _dsPedido.Tables.IndexOf("MED") >= 0 AndAlso _dsPedido.Tables("MED").Columns.IndexOf("NLOTE") >= 0 Then

												drLote = _dsPedido.Tables("MED").Select("prod_id = '" & .Rows(x)("prod_id") & "'")

												If drLote.Length = 1 Then
													sNLote = drLote(0)("NLOTE")
												ElseIf drLote.Length > 1 Then
													sNLote = String.Empty
												Else
													sNLote = String.Empty
													drLote = Nothing
												End If

											ElseIf _dsPedido.Tables.IndexOf("RASTRO") >= 0 AndAlso _dsPedido.Tables("RASTRO").Columns.IndexOf("NLOTE") >= 0 Then

												drLote = _dsPedido.Tables("RASTRO").Select("prod_id = '" & .Rows(x)("prod_id") & "'")

												If drLote.Length = 1 Then
													sNLote = drLote(0)("NLOTE")
												ElseIf drLote.Length > 1 Then
													sNLote = String.Empty
												Else
													sNLote = String.Empty
													drLote = Nothing
												End If

											Else

												sNLote = String.Empty
												drLote = Nothing

											End If

											' This branch handles a product found in the register;
											' the Else further down handles one that was not found
											' or is inactive.
											If drLocate Is Nothing = False Then

												'Atualiza Tributação do Item de NF

												If .Columns.IndexOf("NCM") >= 0 AndAlso .Rows(x)("NCM").ToString.Trim <> String.Empty Then
													VerificaClassificacao(drLocate, .Rows(x)("NCM").ToString.Trim, sClassificacao)
												End If

												'Verifica Se Item Já Foi Incluso
												If Encontrou(dTemp, iIndexProduto, True, sNroCFOP, False, sNLote) = False Then

													dVlrBruto = 0
													dVlrIcms = 0
													dTotMerc = 0

													' The count and running quantity grow only for new
													' items here; merged rows add their quantity in the
													' Else branch.
													dTotQtdItem = dTotQtdItem + 1
													dQtaPed = dQtaPed + Convert.ToDecimal(objAUX.FormatDec(.Rows(x)("QCOM"), iCasasQtd, True))

													dVlrBruto = Val(.Rows(x)("VPROD"))

													' Discount percent = 100 × VDESC / (QCOM × VUNCOM):
													' QCOM 10, VUNCOM 5 and VDESC 5 give 100 × 5 / 50 =
													' 10, and the net value becomes VPROD minus 5.
													dTotMerc = Val(.Rows(x)("QCOM")) * Val(.Rows(x)("VUNCOM"))

													If .Columns.IndexOf("VDESC") >= 0 AndAlso .Rows(x)("VDESC") IsNot DBNull.Value Then
														dPerDesc = 100 * Val(.Rows(x)("VDESC")) / dTotMerc
														dTotDesconto = dTotDesconto + Val(.Rows(x)("VDESC"))
														dVlrBruto = dVlrBruto - Val(.Rows(x)("VDESC"))
													Else
														dPerDesc = 0
													End If

													' The tax data is read once more after the discount,
													' and its ST value is added to dTotSubst.
													If .Columns.IndexOf("PROD_ID") >= 0 Then
														VerificaImposto(_dsPedido, .Rows(x)("PROD_ID").ToString, sCodTrib, sCodSitTrib, dAliq, dVlrIcms, sCodIcms, dVlrSubst, dRedBase)
													ElseIf .Columns.IndexOf("DET_ID") >= 0 Then
														VerificaImposto(_dsPedido, .Rows(x)("DET_ID").ToString, sCodTrib, sCodSitTrib, dAliq, dVlrIcms, sCodIcms, dVlrSubst, dRedBase)
													End If

													dTotSubst = dTotSubst + dVlrSubst

													' A situation code from the XML is written into the
													' product row; otherwise the product's stored code
													' is used, left-padded with zeros to three
													' characters.
													If sCodSitTrib <> String.Empty Then
														_drProduto("COD_SITUACAO") = sCodSitTrib
													Else
														If _drProduto("COD_SITUACAO") IsNot DBNull.Value Then
															sCodSitTrib = objSTR.PadL(_drProduto("COD_SITUACAO").ToString, 3, "0"c)
														End If
													End If

													' The XML rate overwrites the product row's rate,
													' even when it is zero.
													_drProduto("TRIBUTACAO") = dAliq

													' When a rate exists but no ICMS value came back,
													' ICMS = net × rate / 100; a net of 45 at 18% gives
													' 8.1.
													If dAliq > 0 AndAlso dVlrIcms = 0 Then
														dVlrIcms = dVlrBruto * _drProduto("TRIBUTACAO") / 100
													End If

													_drTrib = Nothing

													' The tax code from the XML is preferred; without it
													' the product's own code is looked up. An unknown
													' code leaves the item's tax code empty.
													If sCodTrib <> String.Empty Then
														_drTrib = _dtTrib.Select("COD_TRIBUTACAO='" & sCodTrib & "'")
													Else
														_drTrib = _dtTrib.Select("COD_TRIBUTACAO='" & _drProduto("COD_TRIBUTACAO").ToString.ToUpper & "'")
													End If

													If _drTrib.Length > 0 Then
														sTributacao = _drTrib(0)("COD_TRIBUTACAO").ToString.ToUpper
													Else
														sTributacao = ""
													End If

													' dTotMerc then holds the gross value plus ST and is
													' added to dTotLiquido.
													dTotMerc = dTotMerc + dVlrSubst

													dCpa = _drProduto("VALOR_COMPRA")
													dQtdEmb = _drProduto("QTA_EMBALAGEM")
													dPerMargem = _drProduto("PER_MARGEM")
													dVendaAtu = _drProduto("VALOR_VENDA")
													sFisico = _drProduto("FLG_MARGEM").ToString

													sAlteracao = "N"

													dVlrItem = Convert.ToDecimal(objAUX.FormatDec(Val(.Rows(x)("VUNCOM")), iCasasVlr, True))

													' _bTecnica picks the technical description over the
													' commercial one.
													If _bTecnica = True Then
														sDscProduto = Trim(_drProduto("DSC_TECNICO").ToString)
													Else
														sDscProduto = Trim(_drProduto("DSC_PRODUTO").ToString)
													End If

													If .Columns.IndexOf("NCM") >= 0 Then

														If Trim(.Rows(x)("NCM")).ToString <> String.Empty Then

															sNcm = .Rows(x)("NCM").ToString

														End If

													End If

													' A new entry copies the invoice identification so
													' each item can be stored on its own.
													strProd = New Produtos
													strProd.sNroCnpj = _strNota.sNroCnpj
													strProd.sNroMod = _strNota.sNroMod
													strProd.sNroSerie = _strNota.sNroSerie
													strProd.sNroNota = _strNota.sNroNota
													strProd.sDtNota = _strNota.sDtNota
													strProd.sCodProd = Trim(_drProduto("COD_PRODUTO").ToString)
													strProd.sDscProd = sDscProduto
													' A new entry has nothing pending or missing; the
													' missing quantity is computed only when later rows
													' merge into it.
													strProd.dQtaPend = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasQtd, True))

													strProd.dQtaPed = Convert.ToDecimal(objAUX.FormatDec(Val(_dsPedido.Tables(i).Rows(x)("QCOM")), iCasasQtd, True))
													strProd.dQtaFalta = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasQtd, True))
													strProd.dVlrItem = Convert.ToDecimal(objAUX.FormatDec(dVlrItem, iCasasVlr, True))
													' dVlrDesc holds the discount percent computed
													' above, not an amount.
													strProd.dVlrDesc = Convert.ToDecimal(objAUX.FormatDec(dPerDesc, 2, True))
													strProd.dVlrLiquido = Convert.ToDecimal(objAUX.FormatDec(dVlrBruto, iCasasVlr, True))
													' The entry's sequence number is its 1-based
													' position in _strProd.
													strProd.sIdeSeqFis = _strProd.Count + 1
													strProd.sCodTrib = sTributacao
													strProd.dTributa = Convert.ToDecimal(objAUX.FormatDec(dAliq, 2, True))
													strProd.dVlrICMS = Convert.ToDecimal(objAUX.FormatDec(dVlrIcms, iCasasVlr, True))
													strProd.dVlrSubst = Convert.ToDecimal(objAUX.FormatDec(dVlrSubst, iCasasVlr, True))
													strProd.dQtaEmb = Convert.ToDecimal(objAUX.FormatDec(dQtdEmb, iCasasQtd, True))
													strProd.sCodUni = Trim(objSTR.PadL(_dsPedido.Tables(i).Rows(x)("UCOM").ToString, 3, " "c))
													strProd.sCodSit = sCodSitTrib

													' Items with a tax code other than "F" put the net
													' value in the ICMS base; "F", or no code at all,
													' puts it in the ST base instead.
													If strProd.sCodTrib IsNot Nothing AndAlso strProd.sCodTrib <> "F" Then
														strProd.dVlrBase = Convert.ToDecimal(objAUX.FormatDec(dVlrBruto, iCasasVlr, True))
														strProd.dVlrBaseST = 0
													Else
														strProd.dVlrBase = 0
														strProd.dVlrBaseST = Convert.ToDecimal(objAUX.FormatDec(dVlrBruto, iCasasVlr, True))
													End If

													' dVlrIPI is only ever zero in this method, so new
													' items start with no IPI; the IPITRIB branch fills
													' dVLrIPI and dVLrPIPI afterwards.
													strProd.dVLrIPI = Convert.ToDecimal(objAUX.FormatDec(dVlrIPI, iCasasVlr, True))
													strProd.dVLrPIPI = 0
													strProd.sNroCFOP = sNroCFOP
													strProd.sCodAlt = String.Empty
													' The lot name is part of the item's identity; the
													' ICMS branch matches entries by key and lot.
													strProd.sLote = sNLote
													strProd.dQtaEst = _drProduto("QTA_ESTOQUE")
													strProd.dVlrPMU = _drProduto("VALOR_PMU")
													strProd.dVlrVenda = Convert.ToDecimal(objAUX.FormatDec(dVendaAtu, iCasasVlr, True))
													strProd.dVlrMVAI = Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_INTER_ESTADUAL"), iCasasVlr, True))       'MVA INTERESTADUAL
													strProd.dVlrMVAE = Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_ESTADUAL"), iCasasVlr, True))              'MVA ESTADUAL
													strProd.sFlgControl = _drProduto("FLAG_CONTROLE").ToString
													strProd.sFlgMargem = sFisico
													strProd.dVlrCpa = dCpa
													strProd.sFlgKit = _drProduto("FLG_KIT").ToString
													strProd.dPerMargem = dPerMargem
													strProd.sAlteracao = IIf(sAlteracao = String.Empty, "N", sAlteracao)
													strProd.sPis = sCodPis
													strProd.dPerPis = dVlrPis
													strProd.sCofins = sCodCofins
													strProd.dPerCofins = dVlrCofins
													strProd.sDscClasfis = sNcm
													strProd.dPerReducao = Convert.ToDecimal(objAUX.FormatDec(dRedBase, 2, True))
													strProd.sFlgMov = "N"
													strProd.sCodLoja = sCodLoja

													' Added before the lot handling, so _strProd.Count
													' is the new item's 1-based position in the calls
													' below.
													_strProd.Add(strProd)

													dTotProduto = dTotProduto + dVlrBruto
													dTotLiquido = dTotLiquido + dTotMerc

													' AndAlso binds tighter than OrElse: the block runs
													' for one named lot, or for several lot rows
													' whatever sNLote holds.
													If sNLote <> String.Empty AndAlso drLote IsNot Nothing AndAlso drLote.Length = 1 OrElse (drLote IsNot Nothing AndAlso drLote.Count > 1) Then

														' The lot table has quantity, expiry, manufacture
														' date and lot name, and is named after the product
														' code.
														dtLote = New DataTable

														sNLote = String.Empty

														dtLote.Columns.Add("QTD")
														dtLote.Columns.Add("VENCIMENTO")
														dtLote.Columns.Add("FABRICACAO")
														dtLote.Columns.Add("LOTE")

														dtLote.TableName = Trim(_drProduto("COD_PRODUTO"))
														bExecuta = True

														For a As Integer = 0 To drLote.Length - 1

															' Dates lose their dashes before SToCT converts
															' them, so yyyy-MM-dd text is passed as yyyyMMdd.
															dtLote.Rows.Add(Val(drLote(a)("QLOTE")), _oData.SToCT(drLote(a)("DVAL").ToString.Replace("-", "")), _oData.SToCT(drLote(a)("DFAB").ToString.Replace("-", "")), drLote(a)("NLOTE"))

														Next

														If bExecuta = True Then

															' With several lots the user confirms them in the
															' lot dialog; with one lot it is added straight
															' away.
															If dtLote.Rows.Count > 1 Then

																_oVenc = New Almevik.FormPrVcto

																If _drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then
																	_oVenc.bPsicotropico = True
																End If

																' The product code gets the item count appended so
																' the dialog's key differs for each entry of the
																' same product.
																_oVenc.sCodProd = _drProduto("COD_PRODUTO") & _strProd.Count
																_oVenc.dQtd = dTemp
																_oVenc.dtLote = dtLote
																_oVenc.dsLote = _dsLote

																_oVenc.ShowDialog(Me)

																' Lots returned by the dialog go to PreencheGridLote
																' with the 0-based item index; an empty result still
																' calls AdicionarLote.
																If _oVenc.dtLote.Rows.Count > 0 Then

																	PreencheGridLote(_oVenc.dtLote, _strProd.Count - 1, _drProduto)

																Else

																	AdicionarLote(_oVenc.dtLote, False, "", True, False, _strProd.Count, "")

																End If

															Else

																AdicionarLote(dtLote, False, "", True, False, _strProd.Count, "")

															End If

														Else

															If _drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then

																MessageBox.Show(Me, "Produto Controlado Sem Lote", "Atenção")

																_oVenc = New Almevik.FormPrVcto

																If _drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then
																	_oVenc.bPsicotropico = True
																End If

																_oVenc.sCodProd = _drProduto("COD_PRODUTO")
																_oVenc.dQtd = dTemp
																_oVenc.dsLote = _dsLote

																_oVenc.ShowDialog(Me)

																AdicionarLote(_oVenc.dtLote, False, "", True, False, _strProd.Count + 1, "")

															End If

														End If

													Else

														' A controlled product (FLAG_CONTROLE "S") without
														' lots warns the user and opens the lot dialog to
														' enter them by hand; other products without lots
														' need nothing.
														If _drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then

															MessageBox.Show(Me, "Produto Controlado Sem Lote", "Atenção")

															_oVenc = New Almevik.FormPrVcto

															If _drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then
																_oVenc.bPsicotropico = True
															End If

															_oVenc.sCodProd = _drProduto("COD_PRODUTO")
															_oVenc.dQtd = dTemp
															_oVenc.dsLote = _dsLote

															_oVenc.ShowDialog(Me)

															AdicionarLote(_oVenc.dtLote, False, "", True, False, _strProd.Count + 1, "")

														End If

													End If

													' The invoice CFOP is the one of the first item that
													' sets it.
													If _strNota.sNroCFOP = String.Empty Then
														_strNota.sNroCFOP = sNroCFOP
													End If

													' Rows with no NCM and no PIS or COFINS code stop
													' here, before any fiscal register step.
													If .Rows(x)("NCM").ToString.Trim = String.Empty AndAlso sCodPis = String.Empty AndAlso sCodCofins = String.Empty Then
														Continue For
													End If

													' The fiscal register is updated only when
													' VerificaFiscal allowed it before the loop.
													If bFiscal = True Then

														CadastraFiscal(.Rows(x)("NCM").ToString.Trim, _drProduto("COD_PRODUTO"), sCodPis, dVlrPis, sCodCofins, dVlrCofins)

													End If

													' An 11-digit company number is a CPF, which sets
													' the flag to "N"; any other length sets "S".
													If drEmpresa("NRO_CNPJ").ToString.Length = 11 Then
														sCadForn = "N"
													Else
														sCadForn = "S"
													End If

													' The local fiscal record needs both a situation
													' code and a tax code.
													If sCodSitTrib <> String.Empty AndAlso sCodTrib <> String.Empty Then

														CadastraFiscalLocal(.Rows(x)("NCM").ToString.Trim, sCodPis, sCodCofins, sCadForn, sNroCFOP, sCodTrib, _
																	 sCodSitTrib, dVlrPis, dVlrCofins, dAliq, _drProduto("VALOR_IPI"))

													End If

												Else

													' The row is merged into the existing entry; without
													' an index the row is ignored.
													If iIndexProduto >= 0 Then

														dVlrBruto = 0
														dVlrIcms = 0
														dVlrIPI = 0
														dTotMerc = 0
														dMargem = 0

														dQtaPed = dQtaPed + Convert.ToDecimal(objAUX.FormatDec(.Rows(x)("QCOM"), iCasasQtd, True))
														dVlrBruto = Val(.Rows(x)("VPROD"))
														' ICMS is first estimated from the product's stored
														' rate; the tax read below may replace it.
														dVlrIcms = dVlrBruto * _drProduto("TRIBUTACAO") / 100
														dTotMerc = Val(.Rows(x)("QCOM")) * Val(.Rows(x)("VUNCOM"))

														If .Columns.IndexOf("VDESC") >= 0 AndAlso .Rows(x)("VDESC") IsNot DBNull.Value Then
															dPerDesc = 100 * Val(.Rows(x)("VDESC")) / dTotMerc
															dTotDesconto = dTotDesconto + Val(.Rows(x)("VDESC"))
															dVlrBruto = dVlrBruto - Val(.Rows(x)("VDESC"))
														Else
															dPerDesc = 0
														End If

														If .Columns.IndexOf("PROD_ID") >= 0 Then
															VerificaImposto(_dsPedido, .Rows(x)("PROD_ID").ToString, sCodTrib, sCodSitTrib, dAliq, dVlrIcms, sCodIcms, dVlrSubst, dRedBase)
														ElseIf .Columns.IndexOf("DET_ID") >= 0 Then
															VerificaImposto(_dsPedido, .Rows(x)("DET_ID").ToString, sCodTrib, sCodSitTrib, dAliq, dVlrIcms, sCodIcms, dVlrSubst, dRedBase)
														End If

														dTotSubst = dTotSubst + dVlrSubst

														If sCodSitTrib <> String.Empty Then
															_drProduto("COD_SITUACAO") = sCodSitTrib
														Else
															If _drProduto("COD_SITUACAO") IsNot DBNull.Value Then
																sCodSitTrib = objSTR.PadL(_drProduto("COD_SITUACAO").ToString, 3, "0"c)
															End If
														End If

														_drProduto("TRIBUTACAO") = dAliq

														If dAliq > 0 AndAlso dVlrIcms = 0 Then
															dVlrIcms = dVlrBruto * _drProduto("TRIBUTACAO") / 100
														End If

														_drTrib = Nothing

														If sCodTrib <> String.Empty Then
															_drTrib = _dtTrib.Select("COD_TRIBUTACAO='" & sCodTrib & "'")
														Else
															_drTrib = _dtTrib.Select("COD_TRIBUTACAO='" & _drProduto("COD_TRIBUTACAO").ToString.ToUpper & "'")
														End If

														If _drTrib.Length > 0 Then
															sTributacao = _drTrib(0)("COD_TRIBUTACAO").ToString.ToUpper
														Else
															sTributacao = ""
														End If

														dTotMerc = dTotMerc + dVlrSubst

														strProd = _strProd(iIndexProduto)

														If _bTecnica = True Then
															sDscProduto = _drProduto("DSC_TECNICO").ToString.Trim
														Else
															sDscProduto = _drProduto("DSC_PRODUTO").ToString.Trim
														End If

														strProd.sCodProd = Trim(_drProduto("COD_PRODUTO").ToString)
														strProd.sDscProd = sDscProduto
														' Quantity, net value, bases, ICMS, IPI and ST are
														' added to the existing entry, while prices, codes
														' and flags are replaced with the latest values.
														strProd.dQtaPed += Convert.ToDecimal(objAUX.FormatDec(Val(_dsPedido.Tables(i).Rows(x)("QCOM")), iCasasQtd, True))
														' Missing quantity = pending − ordered when
														' positive: 10 pending and 7 ordered leave 3;
														' otherwise it is zero.
														dMargem = strProd.dQtaPend
														dMargem -= strProd.dQtaPed

														If dMargem > 0 Then
															strProd.dQtaFalta = Convert.ToDecimal(objAUX.FormatDec(dMargem, iCasasQtd, True))
														Else
															strProd.dQtaFalta = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasQtd, True))
														End If

														strProd.dVlrItem = Convert.ToDecimal(objAUX.FormatDec(Val(_dsPedido.Tables(i).Rows(x)("VUNCOM")), iCasasVlr, True))
														strProd.dVlrDesc = Convert.ToDecimal(objAUX.FormatDec(dPerDesc, 2, True))
														strProd.dVlrLiquido += Convert.ToDecimal(objAUX.FormatDec(dVlrBruto, iCasasVlr, True))
														strProd.sCodTrib = sTributacao
														strProd.dTributa = Convert.ToDecimal(objAUX.FormatDec(_drProduto("TRIBUTACAO"), 2, True))
														strProd.dQtaEmb = Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_EMBALAGEM"), iCasasQtd, True))
														strProd.sCodUni = Trim(objSTR.PadL(_dsPedido.Tables(i).Rows(x)("UCOM"), 3, " "c))
														strProd.sCodSit = objSTR.PadL(_drProduto("COD_SITUACAO").ToString, 3, "0"c)

														' The base goes to ICMS or ST by the same rule as a
														' new entry; the other base is set to zero.
														If strProd.sCodTrib IsNot Nothing AndAlso strProd.sCodTrib <> "F" Then
															strProd.dVlrBase += Convert.ToDecimal(objAUX.FormatDec(dVlrBruto, iCasasVlr, True))
															strProd.dVlrBaseST = 0
														Else
															strProd.dVlrBase = 0
															strProd.dVlrBaseST += Convert.ToDecimal(objAUX.FormatDec(dVlrBruto, iCasasVlr, True))
														End If

														' The retained ST base is reset for merged entries;
														' the ICMS branch may fill it later.
														strProd.dVlrBaseRet = 0

														strProd.dVlrICMS += Convert.ToDecimal(objAUX.FormatDec(dVlrIcms, iCasasVlr, True))
														strProd.dVLrIPI += Convert.ToDecimal(objAUX.FormatDec(dVlrIPI, iCasasVlr, True))
														' The IPI rate is taken from the product row, not
														' from the XML.
														strProd.dVLrPIPI = _drProduto("VALOR_IPI")
														strProd.sNroCFOP = sNroCFOP
														strProd.dVlrSubst += Convert.ToDecimal(objAUX.FormatDec(dVlrSubst, iCasasVlr, True))
														strProd.dQtaEst = _drProduto("QTA_ESTOQUE")
														strProd.dVlrPMU = _drProduto("VALOR_PMU")
														strProd.dVlrVenda = Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_VENDA"), iCasasVlr, True))
														strProd.dVlrMVAI = Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_INTER_ESTADUAL"), iCasasVlr, True))       'MVA INTERESTADUAL
														strProd.dVlrMVAE = Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_ESTADUAL"), iCasasVlr, True))              'MVA ESTADUAL
														strProd.sFlgControl = _drProduto("FLAG_CONTROLE").ToString
														strProd.sFlgMargem = _drProduto("FLG_MARGEM").ToString
														strProd.dVlrCpa = _drProduto("VALOR_COMPRA")
														strProd.sFlgKit = _drProduto("FLG_KIT").ToString
														strProd.dPerMargem = _drProduto("PER_MARGEM")

														_strProd(iIndexProduto) = strProd

														dTotProduto = dTotProduto + dVlrBruto
														dTotLiquido = dTotLiquido + dTotMerc

														'2020 Rastro

														If _dsPedido.Tables.IndexOf("MED") >= 0 AndAlso _dsPedido.Tables("MED").Columns.IndexOf("NLOTE") >= 0 Then

															dtLote = New DataTable

															sNLote = String.Empty

															dtLote.Columns.Add("QTD")
															dtLote.Columns.Add("VENCIMENTO")
															dtLote.Columns.Add("FABRICACAO")
															dtLote.Columns.Add("LOTE")

															dtLote.TableName = Trim(_drProduto("COD_PRODUTO"))

															sNLote = _dsPedido.Tables(i).Rows(x).Item(_dsPedido.Tables(i).Columns.Count - 1)

															For iColsMed As Integer = 0 To _dsPedido.Tables("MED").Rows.Count - 1

																If sNLote = _dsPedido.Tables("MED").Rows(iColsMed).Item(_dsPedido.Tables("MED").Columns.Count - 1) Then

																	dtLote.Rows.Add(Val(_dsPedido.Tables("MED").Rows(iColsMed)("QLOTE")), _oData.SToCT(_dsPedido.Tables("MED").Rows(iColsMed)("DVAL").ToString.Replace("-", "")), _oData.SToCT(_dsPedido.Tables("MED").Rows(iColsMed)("DFAB").ToString.Replace("-", "")), _dsPedido.Tables("MED").Rows(iColsMed)("NLOTE"))

																	' bExecuta was cleared at the start of the row, so
																	' it is True only when at least one lot row matched.
																	bExecuta = True

																End If

															Next

															' Matched lots are added for the item at position
															' _strProd.Count; with no match a controlled product
															' falls back to the manual lot dialog.
															If bExecuta = True Then

																AdicionarLote(dtLote, False, "", True, False, _strProd.Count, "")

															Else

																If _drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then

																	MessageBox.Show(Me, "Produto Controlado Sem Lote", "Atenção")

																	_oVenc = New Almevik.FormPrVcto

																	If _drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then
																		_oVenc.bPsicotropico = True
																	End If

																	_oVenc.sCodProd = _drProduto("COD_PRODUTO")
																	_oVenc.dQtd = dTemp
																	_oVenc.dsLote = _dsLote

																	_oVenc.ShowDialog(Me)

																	AdicionarLote(_oVenc.dtLote, False, "", True, False, _strProd.Count + 1, "")

																End If

															End If

															'2020 Rastro
														ElseIf _dsPedido.Tables.IndexOf("RASTRO") >= 0 AndAlso _dsPedido.Tables("RASTRO").Columns.IndexOf("NLOTE") >= 0 Then

															dtLote = New DataTable

															sNLote = String.Empty

															dtLote.Columns.Add("QTD")
															dtLote.Columns.Add("VENCIMENTO")
															dtLote.Columns.Add("FABRICACAO")
															dtLote.Columns.Add("LOTE")

															dtLote.TableName = Trim(_drProduto("COD_PRODUTO"))

															sNLote = _dsPedido.Tables(i).Rows(x).Item(_dsPedido.Tables(i).Columns.Count - 1)

															For iColsRast As Integer = 0 To _dsPedido.Tables("RASTRO").Rows.Count - 1

																If sNLote = _dsPedido.Tables("RASTRO").Rows(iColsRast).Item(_dsPedido.Tables("RASTRO").Columns.Count - 1) Then

																	dtLote.Rows.Add(Val(_dsPedido.Tables("RASTRO").Rows(iColsRast)("QLOTE")), _oData.SToCT(_dsPedido.Tables("RASTRO").Rows(iColsRast)("DVAL").ToString.Replace("-", "")), _oData.SToCT(_dsPedido.Tables("RASTRO").Rows(iColsRast)("DFAB").ToString.Replace("-", "")), _dsPedido.Tables("RASTRO").Rows(iColsRast)("NLOTE"))

																	bExecuta = True

																End If

															Next

															If bExecuta = True Then

																AdicionarLote(dtLote, False, "", True, False, _strProd.Count, "")

															Else

																If _drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then

																	MessageBox.Show(Me, "Produto Controlado Sem Lote", "Atenção")

																	_oVenc = New Almevik.FormPrVcto

																	If _drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then
																		_oVenc.bPsicotropico = True
																	End If

																	_oVenc.sCodProd = _drProduto("COD_PRODUTO")
																	_oVenc.dQtd = dTemp
																	_oVenc.dsLote = _dsLote

																	_oVenc.ShowDialog(Me)

																	AdicionarLote(_oVenc.dtLote, False, "", True, False, _strProd.Count + 1, "")

																End If

															End If

														Else

															If _drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then

																MessageBox.Show(Me, "Produto Controlado Sem Lote", "Atenção")

																_oVenc = New Almevik.FormPrVcto

																If _drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then
																	_oVenc.bPsicotropico = True
																End If

																_oVenc.sCodProd = _drProduto("COD_PRODUTO")
																_oVenc.dQtd = dTemp
																_oVenc.dsLote = _dsLote

																_oVenc.ShowDialog(Me)

																AdicionarLote(_oVenc.dtLote, False, "", True, False, _strProd.Count + 1, "")

															End If

														End If

														' The invoice CFOP is set only from the first item
														' that provides one.
														If _strNota.sNroCFOP <> String.Empty Then
															Continue For
														End If

														_strNota.sNroCFOP = sNroCFOP

													End If

												End If

												'Produto Sem Cadastro
											Else

												' drPesquisa Nothing means the product was not found
												' at all; otherwise it exists but is not usable and
												' is handled as inactive below.
												If drPesquisa Is Nothing Then

													' Registering is offered only for a valid EAN and
													' only to a user allowed function 410.
													bFornecedor = Auxiliar.ValidaEAN(.Rows(x)("CEAN"))

													If bFornecedor = True Then

														Dim iExecCad As Integer = 410
														Dim sUserCad As String = sUser
														Dim sCodLojaCad As String = sCodLoja
														Dim oConClVdaCad As SqlClient.SqlConnection = GenericCommand.GenericConnection
														Dim bArquivoCad As Boolean = False
														Dim sErroCad As String = ""

														bFornecedor = Permissao.Autoriza_Modulo_Funcao(iExecCad, sUserCad, sCodLojaCad, oConClVdaCad, bArquivoCad, sErroCad, False)

													End If

													If bFornecedor = True Then

														If .Columns.IndexOf("CEAN") >= 0 AndAlso .Rows(x)("CEAN").trim <> String.Empty AndAlso objAUX.TestNumeroInt64(.Rows(x)("CEAN")) = True Then

															sProduto = .Rows(x)("CEAN").trim

															' Yes registers the product, No moves on, and Cancel
															' stops the whole read with False.
															rRetorno = MessageBox.Show(Me, .Rows(x)("XPROD") & " - " & .Rows(x)("CEAN") & " Não Localizado. " & vbNewLine & "Cadastra ?", "Atenção", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

														Else

															rRetorno = MessageBox.Show(Me, .Rows(x)("XPROD") & " - " & sProduto & " Não Localizado. " & vbNewLine & "Cadastra ?", "Atenção", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

														End If

														If rRetorno = DialogResult.Yes Then

															' The NCM is checked and passed to the product form
															' so the new product starts with it.
															If .Columns.IndexOf("NCM") >= 0 AndAlso .Rows(x)("NCM").ToString.Trim <> String.Empty Then
																VerificaClassificacao(drLocate, .Rows(x)("NCM").ToString.Trim, sClassificacao)
																sNcm = .Rows(x)("NCM").ToString.Trim
															End If

															' The progress window is closed before the modal
															' product form and shown again afterwards.
															Auxiliar.FechaShow(_oMsg)

															bFornecedor = False
															oFrmProd = New FormPro001.FormPro001
															oFrmProd._bRecepcao = True
															strRecep = New FormPro001.FormPro001.CadastroRecepcao
															strRecep.sCodPrd = sProduto
															' The description is padded to 30 characters and
															' trimmed again before it prefills the form.
															strRecep.sDscPrd = objSTR.PadL(.Rows(x)("XPROD"), 30, " "c).Trim

															' Cost is the unit price; pack size is 1 and price
															' and margin start at zero unless a MED price is
															' found below.
															strRecep.dCompra = Val(.Rows(x)("VUNCOM"))
															strRecep.dEmbalagem = 1
															strRecep.dMargem = 0
															strRecep.dVenda = 0
															strRecep.sNcm = sNcm

															' With a MED table and a cost above zero, the price
															' is taken from the linked MED row's vPMC and the
															' margin is derived: cost 10 and price 15 give 15 ×
															' 100 / 10 − 100 = 50.
															If _dsPedido.Tables.IndexOf("MED") >= 0 AndAlso strRecep.dCompra > 0 Then

																For iCol As Integer = 0 To _dsPedido.Tables("MED").Rows.Count - 1

																	If .Rows(x).Item(.Columns.Count - 1) = _dsPedido.Tables("MED").Rows(iCol).Item(_dsPedido.Tables("MED").Columns.Count - 1) AndAlso _dsPedido.Tables("MED").Rows(iCol).Item("vPMC") Then

																		strRecep.dVenda = Val(_dsPedido.Tables("MED").Rows(iCol)("vPMC"))
																		strRecep.dMargem = strRecep.dVenda * 100 / strRecep.dCompra
																		strRecep.dMargem -= 100

																		Exit For

																	End If

																Next

															End If

															oFrmProd._strRecepcao = strRecep
															oFrmProd._bInserir = True
															oFrmProd._sCodLoja = drEmpresa("COD_LOJA")
															oFrmProd._sDscLoja = drEmpresa("DSC_LOJA")
															oFrmProd.ShowDialog(Me)
															' When the form saved the product, x is decremented
															' so the loop reads this row again and now finds the
															' product.
															bFornecedor = oFrmProd._bSalva
															If bFornecedor = True Then
																x = x - 1
															End If
															Auxiliar.FechaShow(_oMsg)
															_oMsg = New FrmShowAlert
															_oMsg.lblMSG.Text = "Aguarde Lendo Arquivo XML..."
															_oMsg.lblMSG.Refresh()
															_oMsg.Show(Me)
															_oMsg.Refresh()
														ElseIf rRetorno = DialogResult.Cancel Then
															LerXml = False
															Exit Function
														End If

													End If

													' A saved product skips the retry prompt, because
													' the row is read again anyway.
													If bFornecedor = True Then
														Continue For
													End If

													' Yes reads the row again, Cancel stops the read
													' with False, and No leaves the item out.
													rRetorno = MessageBox.Show(Me, .Rows(x)("XPROD") & " - " & sProduto & " Não Localizado No Cadastro. " & vbNewLine & "Verificar Novamente ?", "Atenção", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

													If rRetorno = DialogResult.Yes Then
														x = x - 1
														Continue For
													ElseIf rRetorno = DialogResult.Cancel Then
														LerXml = False
														Exit Function
													Else
														Continue For
													End If

												Else

													' The product exists but is not usable; reactivating
													' it also needs permission for function 410.
													Dim iExecCad As Integer = 410
													Dim sUserCad As String = sUser
													Dim sCodLojaCad As String = sCodLoja
													Dim oConClVdaCad As SqlClient.SqlConnection = GenericCommand.GenericConnection
													Dim bArquivoCad As Boolean = False
													Dim sErroCad As String = ""

													bAtivo = Permissao.Autoriza_Modulo_Funcao(iExecCad, sUserCad, sCodLojaCad, oConClVdaCad, bArquivoCad, sErroCad, False)

													If bAtivo = True Then

														' Yes opens the product form on the found record;
														' when the user saves, the row is read again.
														rRetorno = MessageBox.Show(Me, .Rows(x)("XPROD") & " - " & sProduto & " INATIVO . " & vbNewLine & "Ativa ?", "Atenção", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

														If rRetorno = DialogResult.Yes Then

															bAtivo = False

															Auxiliar.FechaShow(_oMsg)

															strRecep = New FormPro001.FormPro001.CadastroRecepcao
															strRecep.sCodPrd = sProduto

															oFrmProd = New FormPro001.FormPro001
															oFrmProd._strRecepcao = strRecep
															oFrmProd._bRecepcao = True

															oFrmProd._drPesquisa = drPesquisa
															oFrmProd.ShowDialog(Me)

															bAtivo = oFrmProd._bSalva

															If bAtivo = True Then
																x = x - 1
															End If
															Auxiliar.FechaShow(_oMsg)
															_oMsg = New FrmShowAlert
															_oMsg.lblMSG.Text = "Aguarde Lendo Arquivo XML..."
															_oMsg.lblMSG.Refresh()
															_oMsg.Show(Me)
															_oMsg.Refresh()
														ElseIf rRetorno = DialogResult.Cancel Then
															LerXml = False
															Exit Function
														End If

													End If

													' Without permission, or when the form was not
													' saved, the user can retry, skip the item or cancel
													' the read; answering No to the activation question
													' skips the item without this prompt.
													If bAtivo = False Then

														rRetorno = MessageBox.Show(Me, .Rows(x)("XPROD") & " - " & sProduto & " INATIVO, Tenta Novamente . " & vbNewLine & "Verificar Novamente?", "Atenção", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

														If rRetorno = DialogResult.Yes Then
															x = x - 1
															Continue For
														ElseIf rRetorno = DialogResult.Cancel Then
															LerXml = False
															Exit Function
														Else
															Continue For
														End If

													End If

												End If

											End If

										Else

											' Without any code column the item cannot be looked
											' up, so it is only reported and left out.
											If .Columns.IndexOf("XPROD") >= 0 Then
												MessageBox.Show(Me, "Produto " & .Rows(x)("XPROD").trim & " Sem Código De EAN.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
											Else
												MessageBox.Show(Me, "Produto Sem Código De EAN", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
											End If

										End If

									Next

									' Leaves the Select after all items; this branch has its own
									' Try so its errors show a product-specific title.
									Exit Select

								Catch ex As Exception

									' Any error while reading items ends the read with False.
									MessageBox.Show(Me, ex.Message, "Erro LerXml Produto", MessageBoxButtons.OK, MessageBoxIcon.Error)
									LerXml = False

									Exit Function

								End Try

							Case "TRANSP"

								'Nota - 7.1
								'transportadora

								sTEXTO = "TRANSP"

								' Freight mode and value go to _strTrans; missing columns give an
								' empty mode or zero value.
								If .Columns.IndexOf("MODFRETE") < 0 Then
									_strTrans.sMODFRETE = String.Empty
								Else
									_strTrans.sMODFRETE = Trim(.Rows(0)("MODFRETE"))
								End If

								If .Columns.IndexOf("FRETE") < 0 Then
									_strTrans.dFRETE = Convert.ToDecimal(objAUX.FormatDec("0,0", iCasasVlr, True))
								Else
									_strTrans.dFRETE = Convert.ToDecimal(objAUX.FormatDec(Val(.Rows(0)("FRETE")), iCasasVlr, True))
								End If

							Case "TRANSPORTA"

								'Nota - 7.2
								'dados de transportadora

								sTEXTO = "TRANSPORTA"

								' Carrier fields are uppercased; single quotes are removed from
								' name, address and city.
								If .Columns.IndexOf("CNPJ") < 0 Then
									_strTrans.sCNPJ = String.Empty
								Else
									_strTrans.sCNPJ = Trim(.Rows(0)("CNPJ")).ToUpper
								End If

								If .Columns.IndexOf("XNOME") < 0 Then
									_strTrans.sRAZAO = String.Empty
								Else
									_strTrans.sRAZAO = Trim(.Rows(0)("XNOME")).ToUpper.Replace("'", "")
								End If

								If .Columns.IndexOf("IE") < 0 Then
									_strTrans.sINSCRICAO = String.Empty
								Else
									_strTrans.sINSCRICAO = Trim(.Rows(0)("IE")).ToUpper
								End If

								If .Columns.IndexOf("XENDER") < 0 Then
									_strTrans.sENDERECO = String.Empty
								Else
									_strTrans.sENDERECO = Trim(.Rows(0)("XENDER")).ToUpper.Replace("'", "")
								End If

								If .Columns.IndexOf("XMUN") < 0 Then
									_strTrans.sMUNICIPIO = String.Empty
								Else
									_strTrans.sMUNICIPIO = Trim(.Rows(0)("XMUN")).ToUpper.Replace("'", "")
								End If

								If .Columns.IndexOf("UF") < 0 Then
									_strTrans.sUF = String.Empty
								Else
									_strTrans.sUF = Trim(.Rows(0)("UF")).ToUpper
								End If

							Case "VEICTRANSP"

								'Nota - 7.3
								'Dados veículo

								sTEXTO = "VEICTRANSP"

								' Plate and plate state are uppercased; missing columns leave them
								' empty.
								If .Columns.IndexOf("PLACA") < 0 Then
									_strTrans.sPLACA = String.Empty
								Else
									_strTrans.sPLACA = Trim(.Rows(0)("PLACA")).ToUpper
								End If

								If .Columns.IndexOf("UF") < 0 Then
									_strTrans.sUF_PLACA = String.Empty
								Else
									_strTrans.sUF_PLACA = Trim(.Rows(0)("UF")).ToUpper
								End If

							Case "VOL"

								'Nota - 7.4
								'Dados de volume

								sTEXTO = "VOL"

								' The volume count goes straight into QtdeTextBox; missing or
								' empty values show zero.
								If .Columns.IndexOf("QVOL") < 0 Then
									QtdeTextBox.Text = Convert.ToDecimal(objAUX.FormatDec("0,0", iCasasQtd, True))
								Else
									If .Rows(0)("QVOL").ToString <> String.Empty Then
										QtdeTextBox.Text = Convert.ToDecimal(objAUX.FormatDec(Val(.Rows(0)("QVOL")), iCasasQtd, True))
									Else
										QtdeTextBox.Text = Convert.ToDecimal(objAUX.FormatDec("0,00", iCasasQtd, True))
									End If
								End If

								' Net and gross weights are rounded to iCasasQtd decimals; missing
								' or empty values are stored as zero.
								If .Columns.IndexOf("PESOL") < 0 Then
									_strNota.dQtaPesoLiq = Convert.ToDecimal(objAUX.FormatDec("0,0", iCasasQtd, True))
								Else
									If .Rows(0)("PESOL").ToString <> String.Empty Then
										_strNota.dQtaPesoLiq = Convert.ToDecimal(objAUX.FormatDec(Val(.Rows(0)("PESOL")), iCasasQtd, True))
									Else
										_strNota.dQtaPesoLiq = Convert.ToDecimal(objAUX.FormatDec("0,00", iCasasQtd, True))
									End If
								End If

								If .Columns.IndexOf("PESOB") < 0 Then
									_strNota.dQtaPesoBruto = Convert.ToDecimal(objAUX.FormatDec("0,0", iCasasQtd, True))
								Else
									If .Rows(0)("PESOB").ToString <> String.Empty Then
										_strNota.dQtaPesoBruto = Convert.ToDecimal(objAUX.FormatDec(Val(.Rows(0)("PESOB")), iCasasQtd, True))
									Else
										_strNota.dQtaPesoBruto = Convert.ToDecimal(objAUX.FormatDec("0,00", iCasasQtd, True))
									End If
								End If

						End Select

					End With

				Next

			Else

				'Delete Arquivo XML

				Try
					' Deletes the file from the last read; any error is ignored so the call never
					' fails here.
					System.IO.File.Delete(System.IO.Path.Combine(_sDiretorio, _sArquivo))
				Catch ex As Exception
				End Try

			End If

		Catch ex As Exception

			' sTEXTO holds the name of the last section entered, so the message shows where
			' reading stopped.
			MessageBox.Show(Me, ex.Message, "Erro LerXml (" & sTEXTO & ")", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
			LerXml = False

			Exit Function

		Finally

			' Runs on every exit, the early Exit Function paths included, so the progress window
			' is always closed.
			Auxiliar.FechaShow(_oMsg)

			' Lets pending window messages run so the closed window disappears at once.
			Application.DoEvents()

		End Try

	End Function

#End Region

End Class
