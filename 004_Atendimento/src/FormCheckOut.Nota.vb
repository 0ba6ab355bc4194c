' Builds and records a fiscal note for the current sale, and queues SAT item records, using form
' state shared across FormCheckOut. GravaNota validates the customer document and fills the
' issuer, customer, carrier and header structures from oCliDataRow, oDepDataRow, drEmpresa,
' _drCaixa and _strOrcamento. It then passes them to ClassNota.Nota.GravaNotaFiscal, either once
' in manual mode or in a loop the operator can repeat. On success it may rewrite the caller's
' command text so the sale insert runs ahead of the caller's own update, and it loads the note
' files into lstArquivosNFe. AlimentaProdutosSat turns the current _strItensMov item into a SAT
' product and appends it to _strProdutoSat, numbering items in call order.
Imports Almevik.ClassEstrutura
Imports Almevik.ProPublicas
Imports TorneRia.publica
Imports TorneRia.Publicas
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao.Util
Imports ClassNota
Imports TorneRia

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region " Variaveis "

    ''' <summary>
    ''' Returns True only when GravaNotaFiscal succeeded. Validation failures show a message and
    ''' return False without logging, and write failures are logged through Registra_Ocor. sError is
    ''' appended to only when an exception is caught. sTipo is normalized so that any value other
    ''' than "C" or "D" becomes "V". Empty sNroModelo and sNroSerie fall back to the terminal row
    ''' unless the note is manual.
    ''' </summary>
    Private Function GravaNota(ByRef sError As String, ByRef sCommand As Conexao.GenericCommand, ByVal sLei12741 As String, ByVal sTipo As String,
                               ByVal lstFPGeral As clsFormasPagamentoCFCFe, ByVal vTroco As Decimal, Optional ByVal sIdeNota As String = "",
                               Optional ByVal sNroNota As String = "", Optional ByVal sNroSerie As String = "", Optional ByVal sNroModelo As String = "",
                               Optional ByRef strFatura As List(Of ClassNota.Nota.Fatura) = Nothing) As Boolean
        Dim bRet As Boolean
        Dim strCliNota As New ClassNota.Nota.NotaCliente
        Dim strCliOrigem As New ClassNota.Nota.NotaCliente
        Dim strDadosNota As New ClassNota.Nota.DadosNota

        Dim lstFPNFE As List(Of ClassNota.Nota.FormaPagamentoNFe)
        Dim sCmdUpdate As String = New String(String.Empty)
        Dim sDoc As String = New String(String.Empty)
        Dim sNroCaixa As String = New String(String.Empty)
        Dim sNewData As String = New String(String.Empty)
        Dim sNewhora As String = New String(String.Empty)
        Dim strTransportador As New ClassNota.Nota.Transportador
        Dim dtPesoVolume As New DataTable
        Dim strNotaProduto As ClassNota.Nota.NotaProduto
        Dim bReexecute As Boolean = True
        Dim oCmd As New Conexao.GenericCommand
        Dim bConectado As Boolean
        Dim oDadosSeq As New TorneRia.FormSequencial
        Dim _fRef As New FormReferencia

        ' Every Exit Try below leaves this False, which is how the early validation exits report
        ' failure.
        bRet = False
        Try
            If Not (sCommand Is Nothing) Then
                ' The caller's command text is saved now so the success branch can emit it again
                ' after the sale insert. With no command object it stays empty.
                sCmdUpdate = sCommand.CommandText.Trim
            End If

            'pega e valida cpf ou cnpj
            sDoc = Trim(oCliDataRow("CNPJ_CPF").ToString.Replace(".", "").Replace("-", "").Replace("/", ""))

            ' An invalid document stops the method before any structure is filled or any
            ' connection is opened.
            If Not objAUX.ValidCGCPF(sDoc) Then
                MessageBox.Show(Me, "CPF/CNPJ Destinatário Inválido !", "Atenção",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            ' Dependent data is used only when the flag is "S" (any case) and a dependent row
            ' exists. The document number and its state registration always come from the customer row.
            If _sDadosdoDependente.ToUpper = "S" AndAlso Not oDepDataRow Is Nothing Then
                strCliOrigem.sNroCnpj = sDoc
                strCliOrigem.sBairro = oDepDataRow.Item("BAIRRO").ToString
                strCliOrigem.sCodCliente = oDepDataRow.Item("COD_CLIENTE")
                strCliOrigem.sComplemento = oDepDataRow.Item("COMPL_LOGR").ToString
                strCliOrigem.sDscEndereco = oDepDataRow.Item("NOME_LOGRADOURO").ToString
                strCliOrigem.sDscEstadual = oCliDataRow("INSC_ESTADUAL").ToString
                strCliOrigem.sDscRazao = oDepDataRow.Item("NOME_CONSUMIDOR").ToString
                strCliOrigem.sEmail = String.Empty
                strCliOrigem.sFlagCliente = "C"
                strCliOrigem.sMunicipio = oDepDataRow.Item("MUNICIPIO").ToString
                strCliOrigem.sNroCep = oDepDataRow.Item("NRO_CEP").ToString
                strCliOrigem.sNroDDD = String.Empty
                strCliOrigem.sNroImovel = oDepDataRow.Item("NRO_IMOVEL").ToString
                strCliOrigem.sNroTel = oDepDataRow.Item("NRO_FONE").ToString
                strCliOrigem.sUF = oDepDataRow.Item("UF").ToString

                ' The cell-phone column is optional in the row, so when it is absent sNroCelular
                ' keeps its default.
                If oDepDataRow.Table.Columns.Contains("NRO_CELULAR") Then
                    strCliOrigem.sNroCelular = objAUX.GetValueDBNull(oDepDataRow.Item("NRO_CELULAR").ToString, "")
                End If

            Else
                strCliOrigem.sNroCnpj = sDoc
                strCliOrigem.sBairro = oCliDataRow("BAIRRO").ToString
                strCliOrigem.sCodCliente = oCliDataRow("COD_CLIENTE")
                strCliOrigem.sComplemento = oCliDataRow("COMPLEMENTO").ToString
                strCliOrigem.sDscEndereco = oCliDataRow("NOME_LOGRADOURO").ToString
                strCliOrigem.sDscEstadual = oCliDataRow("INSC_ESTADUAL").ToString
                strCliOrigem.sDscRazao = oCliDataRow("RAZAO_SOCIAL").ToString

                ' The email is read remotely when _sOnline is "0" or empty and the remote
                ' connection opens, and that connection is closed in Finally even if PegaEmail
                ' throws. If an empty flag fails to connect, it becomes "1", so later calls go
                ' straight to the local connection. A flag of "0" keeps trying the remote
                ' connection on each call.
                If (_sOnline = "0" OrElse _sOnline = String.Empty) AndAlso FuncoesClass.ConectarRemoto(oCmd, bConectado) Then
                    Try
                        strCliOrigem.sEmail = PegaEmail(oCliDataRow("COD_CLIENTE"), oCmd.Connection)
                    Finally
                        oCmd.Connection.Close()
                    End Try
                Else
                    If _sOnline = String.Empty Then
                        _sOnline = "1"
                    End If

                    strCliOrigem.sEmail = PegaEmail(oCliDataRow("COD_CLIENTE"), _oComandoLocal.Connection)
                End If

                strCliOrigem.sFlagCliente = "C"
                strCliOrigem.sMunicipio = oCliDataRow("MUNICIPIO").ToString
                strCliOrigem.sNroCep = oCliDataRow("NRO_CEP").ToString
                strCliOrigem.sNroDDD = oCliDataRow("NRO_DDD").ToString
                strCliOrigem.sNroImovel = oCliDataRow("NRO_IMOVEL").ToString
                strCliOrigem.sNroTel = oCliDataRow("NRO_FONE").ToString
                strCliOrigem.sUF = oCliDataRow("UF").ToString

                If oCliDataRow.Table.Columns.Contains("NRO_CELULAR") Then
                    strCliOrigem.sNroCelular = objAUX.GetValueDBNull(oCliDataRow("NRO_CELULAR").ToString, "")
                End If

            End If

            ' SUFRAMA code and state-registration indicator always come from the customer row,
            ' whichever branch filled the address.
            If oCliDataRow.Table.Columns.Contains("COD_SUFRAMA") Then
                strCliOrigem.sCodSuframa = objAUX.GetValueDBNull(oCliDataRow("COD_SUFRAMA"), "")
            End If

            If oCliDataRow.Table.Columns.Contains("FLAG_INDIEDEST") Then
                strCliOrigem.indIEDest = objAUX.GetValueDBNull(oCliDataRow("FLAG_INDIEDEST"), "")
            End If

            'adiciona dados da transportadora
            If (_strOrcamento.sDSC_ECOMMERCE_TRANSPORTADORA <> String.Empty) AndAlso (_strOrcamento.dVLR_FRETE > 0) Then
                strTransportador.dFreteValor = _strOrcamento.dVLR_FRETE
                strTransportador.sRazao = _strOrcamento.sDSC_ECOMMERCE_TRANSPORTADORA.Trim.ToUpper
                strTransportador.sFreteModalidade = "1"
            ElseIf _strOrcamento.dVLR_FRETE > 0 Then
                strTransportador.dFreteValor = _strOrcamento.dVLR_FRETE

                If _strOrcamento.sCOD_TIPO_FRETE IsNot Nothing AndAlso _strOrcamento.sCOD_TIPO_FRETE <> String.Empty Then
                    strTransportador.sFreteModalidade = _strOrcamento.sCOD_TIPO_FRETE
                End If
            End If

            strTransportador.strTranspVolume.dPesoBruto = _strOrcamento.dTRA_PESOB
            strTransportador.strTranspVolume.dPesoLiquido = _strOrcamento.dTRA_PESOL
            strTransportador.strTranspVolume.sQuantidade = _strOrcamento.iTRA_QVOL.ToString
            strTransportador.strTranspVolume.sNumero = _strOrcamento.sTRA_NVOL

            ' A customer row with a COD_FABRICANTE supplies the carrier identity from its own
            ' transport columns. That overwrites any name set from the quote and clears the volume
            ' number copied just above.
            If oCliDataRow("COD_FABRICANTE").ToString <> String.Empty Then
                With oCliDataRow
                    strTransportador.sCnpj = .Item("CNPJCPF_TRANSPORTADORA").ToString
                    strTransportador.sEndereco = .Item("DSC_ENDERECO_TRANSPORTADORA").ToString
                    strTransportador.strTranspVolume.sNumero = String.Empty
                    strTransportador.sInscricao = .Item("INSCRICAO_ESTADUAL_TRANSPORTADORA").ToString
                    strTransportador.sMunicipio = .Item("DSC_MUNICIPIO_TRANSPORTADORA").ToString
                    strTransportador.sRazao = .Item("DSC_RAZAO_TRANSPORTADORA").ToString
                    strTransportador.sUf = .Item("UF_TRANSPORTADORA").ToString
                End With
            End If

            ' The issuer side is filled from the store row, with COD_LOJA as its code. It goes to
            ' GravaNotaFiscal before the customer-side structure.
            strCliNota.sBairro = drEmpresa.Item("DSC_BAIRRO").ToString
            strCliNota.sCodCliente = drEmpresa.Item("COD_LOJA")
            strCliNota.sComplemento = drEmpresa.Item("DSC_COMPLEMENTO").ToString
            strCliNota.sDscEndereco = drEmpresa.Item("DSC_ENDERECO").ToString
            strCliNota.sDscEstadual = drEmpresa.Item("DSC_INSCRICAO_ESTADUAL").ToString
            strCliNota.sDscRazao = drEmpresa.Item("DSC_RAZAO_SOCIAL").ToString
            strCliNota.sEmail = drEmpresa.Item("DSC_EMAIL").ToString
            strCliNota.sMunicipio = drEmpresa.Item("DSC_MUNICIPIO").ToString
            strCliNota.sNroCep = drEmpresa.Item("NRO_CEP").ToString
            strCliNota.sNroCnpj = drEmpresa.Item("NRO_CNPJ").ToString
            strCliNota.sNroDDD = drEmpresa.Item("NRO_DDD").ToString
            strCliNota.sNroImovel = drEmpresa.Item("NRO_IMOVEL").ToString
            strCliNota.sNroTel = drEmpresa.Item("NRO_TELEFONE").ToString
            strCliNota.sUF = drEmpresa.Item("UF").ToString

            ' For "C" the product list is replaced by a single entry holding the sale number and
            ' terminal code. "D" keeps the existing list, and every other value is turned into
            ' "V".
            If sTipo = "C" Then 'COMPROVANTE FISCAL
                strNotaProduto.sNroVenda = NroVendaTextBox.Text.Trim
                strNotaProduto.sCdMaq = _drCaixa.Item("COD_TERMINAL").ToString

                _strProdutoNota = New List(Of ClassNota.Nota.NotaProduto)
                _strProdutoNota.Add(strNotaProduto)
            ElseIf sTipo <> "D" Then
                sTipo = "V"
            End If

            ' A manual note blanks model and series even when the caller passed them. Otherwise
            ' empty values come from _drCaixa, and if either is still empty the method shows a
            ' message and returns False.
            If _sManual <> String.Empty Then
                sNroModelo = String.Empty
                sNroSerie = String.Empty
            Else
                If sNroModelo = String.Empty Then
                    sNroModelo = _drCaixa.Item("NRO_MODELO").ToString.Trim
                End If

                If sNroSerie = String.Empty Then
                    sNroSerie = _drCaixa.Item("NRO_SERIE").ToString.Trim
                End If

                If sNroModelo = String.Empty Then
                    MessageBox.Show(Me, "Número de Modelo Não Informado .", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                End If

                If sNroSerie = String.Empty Then
                    MessageBox.Show(Me, "Número de Série Não Informado .", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                End If
            End If

            'processa Dados Principais
            strDadosNota.sUsuario = CStr(_drCaixa.Item("COD_USUARIO_SISTEMA"))
            strDadosNota.sCodOperacao = sTipo
            strDadosNota.sIdePedido = String.Empty
            ' The header carries the caller's sIdeNota. After a successful write, whatever
            ' strDadosNota.sIdeNota then holds is copied to _strVenda.sIDE_NOTA.
            strDadosNota.sIdeNota = sIdeNota
            strDadosNota.sNroSerie = sNroSerie
            strDadosNota.sNroModelo = sNroModelo
            strDadosNota.sNroNota = sNroNota
            ' The same note number fills both sNroNota and sNrNfe. In manual mode both are
            ' overwritten with _sManual later.
            strDadosNota.sNrNfe = sNroNota
            strDadosNota.sData = String.Empty
            strDadosNota.sChave = String.Empty
            ' The sLei12741 argument is stored as the note message as received.
            strDadosNota.sMsg = sLei12741
            strDadosNota.sCodMaq = _sTerminal

            ' Only "V" yields operation "S"; "C" and "D" both yield "E".
            If strDadosNota.sCodOperacao = "V" Then
                strDadosNota.sOperacao = "S"
            Else
                strDadosNota.sOperacao = "E"
            End If

            strDadosNota.vTroco = vTroco
            strDadosNota.sDadosAdicionais = String.Empty

            'processa Pedido Adicional se existir
            If _bPedAdic Then
                ' The order prefix comes before the observation. For example, order 55 with
                ' observation "ENTREGAR" gives "Pedido: 55 ENTREGAR". With only the observation
                ' enabled, the text is the observation alone.
                If Not _strOrcamento.sNRO_PEDIDO_TELA Is Nothing AndAlso _strOrcamento.sNRO_PEDIDO_TELA <> String.Empty Then
                    strDadosNota.sDadosAdicionais &= "Pedido: " & _strOrcamento.sNRO_PEDIDO_TELA & " "
                End If
            End If

            'processa Dados Adicionais (Observação) se existir
            If _bObsAdic Then
                If Not _strOrcamento.sDSC_OBSERVACAO Is Nothing AndAlso _strOrcamento.sDSC_OBSERVACAO <> String.Empty Then
                    strDadosNota.sDadosAdicionais &= _strOrcamento.sDSC_OBSERVACAO
                End If
            End If

            strDadosNota.lstMsgPromocional = New List(Of String)

            ' Only shared promotional entries whose sCodigo is "1" or "4" are copied, in list
            ' order. The quote's own note message, when not blank, is appended after them.
            If FuncoesClass._aMsgPromocional IsNot Nothing AndAlso FuncoesClass._aMsgPromocional.Count > 0 Then
                For x2 = 0 To FuncoesClass._aMsgPromocional.Count - 1

                    'Linha ou ordem da promocao (U_M012)
                    If FuncoesClass._aMsgPromocional(x2).sCodigo = "1" OrElse FuncoesClass._aMsgPromocional(x2).sCodigo = "4" Then
                        strDadosNota.lstMsgPromocional.Add(FuncoesClass._aMsgPromocional(x2).sMensagem)
                    End If

                Next
            End If

            ' If(..., "") turns a Nothing message into an empty string before Trim, so a missing
            ' message is skipped instead of throwing.
            If If(_strOrcamento.sDSC_NFE_MENSAGEM, "").Trim <> "" Then
                strDadosNota.lstMsgPromocional.Add(_strOrcamento.sDSC_NFE_MENSAGEM)
            End If

            ' A new list is built either way, so adding or removing payment entries later never
            ' changes lstFPGeral.NFe itself.
            If lstFPGeral Is Nothing OrElse lstFPGeral.NFe Is Nothing Then
                lstFPNFE = New List(Of ClassNota.Nota.FormaPagamentoNFe)
            Else
                lstFPNFE = New List(Of ClassNota.Nota.FormaPagamentoNFe)(lstFPGeral.NFe)
            End If

            ' A "D" sale asks the operator for a reference. Cancelling or leaving it empty adds
            ' nothing. An entry of 40 or more characters becomes a lstNrRef item "key|emission
            ' date|". A shorter numeric entry is stored as dCoo of the first product, but only
            ' when that dCoo is still zero.
            If _sVenda = "D" Then
                _fRef = New FormReferencia
                _fRef.ShowDialog(Me)

                If Not _fRef._bSair AndAlso _fRef._sChave <> String.Empty Then

                    If _fRef._sChave.Length >= 40 Then
                        strDadosNota.lstNrRef = New List(Of String)
                        strDadosNota.lstNrRef.Add(_fRef._sChave & "|" & _fRef._sDtaEmissaoRef & "|")
                    ElseIf _strProdutoNota(0).dCoo = 0D AndAlso objAUX.TestNumeroInt(_fRef._sChave) Then
                        strNotaProduto = New ClassNota.Nota.NotaProduto
                        ' The first item is read, changed and stored back at index 0, so the list
                        ' holds the new dCoo whether NotaProduto is a structure or a class.
                        strNotaProduto = _strProdutoNota(0)
                        strNotaProduto.dCoo = CDec(_fRef._sChave)
                        _strProdutoNota.Item(0) = strNotaProduto
                    End If
                End If

                ' The dialog is disposed only in the "D" path, the only place it is shown.
                _fRef.Dispose()
            End If

            ' Convert.ToDecimal throws on non-numeric text, and the outer Catch turns that into a
            ' logged False result.
            Dim dFrete As Decimal = Convert.ToDecimal(VlrDescCxTextBox.Text)

            'Grava a Nota de forma Normal, conectado com Sefaz e criando os arquivos da Nota
            If _sManual <> String.Empty Then
                'primeiro ponto - Manual
                strDadosNota.sNroNota = _sManual
                ' The manual number replaces both header numbers and is also passed to
                ' GravaNotaFiscal as its own argument.
                strDadosNota.sNrNfe = _sManual

                ' Each grid row's COD_TIPO_PRODUTO is passed to AlimentaProdutosNota before
                ' services are distributed over the resulting list.
                For i = 0 To Me.ProdutoDataGridView.RowCount - 1
                    Dim lstTipoProd As String = CStr(Me.ProdutoDataGridView.Rows.Item(i).Cells("COD_TIPO_PRODUTO").Value)
                    AlimentaProdutosNota(lstTipoProd, 0, "", "", "", "")
                Next

                DistribuirServicoNota(_strProdutoNota)

                ' Manual mode makes a single attempt with no retry prompt. Failure is logged with
                ' the sale number only, and no note files are fetched afterwards.
                bRet = ClassNota.Nota.GravaNotaFiscal(Me, strCliNota, strCliOrigem, _strProdutoNota,
                                                      strDadosNota, strTransportador,
                                                      Auxiliares.Auxiliar.TipoConexao.Flexibilizado, lstFPNFE, "N",
                                                      _sManual, strFatura, "k", False, String.Empty, dFrete)
                If Not bRet Then
                    Registra_Ocor("Erro GravaNota Não Foi Possivel GravaNota (Manual)!",
                                  _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), sCodLoja, "K", _strVenda.sNRO_VENDA,
                                  ProPublicas.sUser, _oComandoLocal.Connection)
                End If
            Else
                'demais pontos
                DistribuirServicoNota(_strProdutoNota)

                ' The product list is snapshotted by serialization once. Each attempt restarts
                ' from a fresh clone, so changes GravaNotaFiscal makes to the list during a failed
                ' attempt are not carried into the next.
                Dim lstAuxProd As New List(Of ClassNota.Nota.NotaProduto)

                lstAuxProd = CloneObjectSerializable(Of List(Of ClassNota.Nota.NotaProduto))(_strProdutoNota)

                ' The loop runs once and repeats only when the operator answers Yes. The default
                ' button is No, so pressing Enter ends the retries.
                Do While bReexecute
                    bReexecute = False

                    _strProdutoNota = CloneObjectSerializable(Of List(Of ClassNota.Nota.NotaProduto))(lstAuxProd)

                    If ClassNota.Nota.GravaNotaFiscal(Me, strCliNota, strCliOrigem, _strProdutoNota,
                            strDadosNota, strTransportador, Auxiliares.Auxiliar.TipoConexao.Flexibilizado,
                            lstFPNFE, "N", "", strFatura, "k", False, String.Empty, dFrete) Then

                        bRet = True
                        ' bRet is never reset inside the loop, but the loop only repeats when it
                        ' is still False.
                        _strVenda.sIDE_NOTA = strDadosNota.sIdeNota
                    End If

                    ' On success, a "C" call with an update command keeps that command alone.
                    ' Every other success with a command object puts the sale insert first, then the original command.
                    If bRet Then
                        ' Without a command object there is no text to set, so success changes
                        ' nothing for the caller.
                        If sCommand Is Nothing Then
                            ' No command object was passed, so there is no text to set.
                        ElseIf sCmdUpdate <> String.Empty AndAlso sTipo = "C" Then
                            sCommand.CommandText = sCmdUpdate
                        Else
                            sCommand.CommandText = ComandoClass.InsertVenda(_strVenda) & ControlChars.CrLf & sCmdUpdate
                        End If
                    Else
                        ' A No answer ends the loop with bRet False, which leads to the log entry
                        ' below.
                        If MessageBox.Show(Me, "Venda Não Finalizada Tenta Novamente ?", "Atenção",
                                                      MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                            bReexecute = True
                        End If
                    End If
                Loop

                ' The log key falls back from sale number to quote number to store code, whichever
                ' is first not Nothing. The note files are fetched only after a successful
                ' non-manual write.
                If Not bRet Then
                    Registra_Ocor("Erro GravaNota Não Foi Possivel GravaNota!",
                           _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), sCodLoja, "K",
                           If(_strVenda.sNRO_VENDA, If(_strOrcamento.sNRO_ORCAMENTO, sCodLoja)), ProPublicas.sUser, _oComandoLocal.Connection)
                Else
                    'pega os arquivos da Nfe para imprimir
                    ClassNota.Nota.GetFilesNFe(Me, lstArquivosNFe, strDadosNota, Auxiliares.Auxiliar.TipoConexao.Flexibilizado)
                End If
            End If
        Catch ex As Exception
            ' Existing text in sError is kept and the new message is appended, so a caller can
            ' gather errors across several calls.
            bRet = False
            sError = sError & "Erro GravaNota -" & ex.Message & ControlChars.CrLf
            Registra_Ocor("Erro GravaNota" & ControlChars.CrLf & ex.Message, _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")),
                          sCodLoja, "K", If(_strVenda.sNRO_VENDA, If(_strOrcamento.sNRO_ORCAMENTO, sCodLoja)), ProPublicas.sUser, _oComandoLocal.Connection)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Maps the current _strItensMov item to a SAT product using the tax value, CEST code and
    ''' discount given by the caller, then appends it to _strProdutoSat. An empty situation code
    ''' shows a message and returns False without adding anything. Exceptions are shown, logged, and
    ''' also return False.
    ''' </summary>
    Private Function AlimentaProdutosSat(ByVal dImposto As Decimal, ByVal sCodCest As String, ByVal dDesconto As Decimal) As Boolean
        Dim bRet As Boolean
        Dim strProdutoSat As New ClassSAT.SAT.ProdutoSat

        Try
            bRet = False

            If _strItensMov.sCOD_SITUACAO = String.Empty Then
                MessageBox.Show(Me, "Situação Tributária do Produto " & _strItensMov.sDSC_PRODUTO & " (" & _strItensMov.sCOD_PRODUTO & ") Inválida ." & ControlChars.CrLf & "Verifique Cadastro .",
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Try
            End If

            strProdutoSat.sCodSitIcms = _strItensMov.sCOD_SITUACAO
            strProdutoSat.sCodPrd = _strItensMov.sCOD_PRODUTO
            ' _bTecnica switches the printed description to the technical one.
            strProdutoSat.sDscPrd = If(_bTecnica, _strItensMov.sDSC_TECNICO, _strItensMov.sDSC_PRODUTO)
            strProdutoSat.sDesconto = dDesconto
            strProdutoSat.sCfop = _strItensMov.sNRO_CFOP
            strProdutoSat.sCodCofins = _strItensMov.sCOD_COFINS
            strProdutoSat.sPerCofins = _strItensMov.dPER_COFINS
            strProdutoSat.sCodPis = _strItensMov.sCOD_PIS
            strProdutoSat.sPerPis = _strItensMov.dPER_PIS
            strProdutoSat.sNcm = _strItensMov.sDSC_CLASSIFICACAO

            Select Case _strItensMov.sCOD_TRIBUTACAO
                Case "F"
                    strProdutoSat.sIcms = "FF"
                Case "I"
                    strProdutoSat.sIcms = "II"
                Case "N"
                    strProdutoSat.sIcms = "NN"
                Case "T"
                    strProdutoSat.sIcms = "T"
                    strProdutoSat.sIcms &= objSTR.PadL(_strItensMov.dPER_TRIBUTACAO.ToString.Replace(",", ""), 4, "0"c)
                Case Else
                    strProdutoSat.sIcms = String.Empty
            End Select

            strProdutoSat.sOrigemIcms = _strItensMov.sCOD_ORIGEM
            strProdutoSat.sQtd = _strItensMov.dQTD_PEDIDO
            ' The sequence is the current list size plus one, so the first item added to an empty
            ' list gets 1 and later items follow call order.
            strProdutoSat.sSeq = _strProdutoSat.Count + 1
            strProdutoSat.sUnidade = _strItensMov.sCOD_UNIDADE
            strProdutoSat.sVlrUnitario = _strItensMov.dVLR_ITEM
            ' FLG_ARREDONDAMENTO equal to "S", ignoring case and spaces, selects rule "A". Any
            ' other value, including empty, selects "T".
            strProdutoSat.sIndRegra = IIf(Trim(drEmpresa("FLG_ARREDONDAMENTO").ToString.ToUpper) = "S", "A", "T")
            strProdutoSat.sCest = sCodCest
            strProdutoSat.sModBc = "3"
            strProdutoSat.sLeiImposto = dImposto

            ' The item is added only after every field is set, so a failure above never leaves a
            ' partial entry in the list.
            _strProdutoSat.Add(strProdutoSat)

            bRet = True
        Catch ex As Exception
            bRet = False
            MessageBox.Show(Me, ex.Message, "Erro AlimentaProdutosSat", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Registra_Ocor("Erro AlimentaProdutosSat" & ControlChars.CrLf & ex.Message,
                                 _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), sCodLoja, "K", NroVendaTextBox.Text,
                                 ProPublicas.sUser, _oComandoLocal.Connection)
        End Try
        Return bRet
    End Function

#End Region

End Class
