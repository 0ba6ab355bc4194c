' Imports a fiscal product list received as XML text and writes each product's tax data to the
' database in batches. VerificaXmlFiscal saves the text to a file in the current directory and
' loads it into a DataSet. For every row of the PRODUTO table it works out PIS/COFINS codes and
' rates, the ICMS situation code and the sale CFOP, and registers those codes through CadastraPis,
' CadastraCofins and CadastraCFOP. Each row also queues operation and product SQL into one growing
' text, with parameters suffixed by the row index, which runs every QtdEnvio rows and once after
' the loop. A fixed-width summary line per product goes to the caller's sbCritica, and progress
' appears in the shared _oMsg window.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports Auxiliares.Publicas
Partial Public Class ClassRemota

    ''' <summary>
    ''' Returns the result of the last batch execution, or True if no SQL ran. sCodRegime picks the
    ''' ICMS situation-code rules, while PIS/COFINS rates follow drEmpresa("COD_REGIME"), so the two
    ''' regime sources can differ. bLista decides whether the LISTA column fills the product group.
    ''' </summary>
    Private Shared Function VerificaXmlFiscal(ByVal sXmlRet As String, ByRef sbCritica As StringBuilder, ByVal sCodRegime As String, ByVal wTela As System.Windows.Forms.IWin32Window, ByVal bLista As Boolean) As Boolean

        Dim sArquivo As New String(CType(String.Empty, Char()))
        Dim sUf As New String(CType(String.Empty, Char()))
        ' Batch size kept as text because it passes through the ini helper; it is converted with
        ' Convert.ToInt32 each time the batch check runs.
        Dim iQtdEnvio As New String(CType(String.Empty, Char()))
        Dim Arquivo As StreamWriter = Nothing
        Dim TabProList As New DataSet
        Dim ImenProd As New Almevik.ProPublicas.Calrelia
        ' Declared once outside the row loop and handed to VerificaClassificacao for each row;
        ' whatever it holds afterwards decides @CODCLASSIFICACAO, with DBNull sent when it is
        ' Nothing.
        Dim drClassifica As DataRow = Nothing
        Dim Command As New Conexao.GenericCommand
        Dim dPerPIs As Decimal
        Dim dPerCOFINS As Decimal
        Dim dPerPisST As Decimal
        Dim dPerCofinsST As Decimal
        Dim sbUpdateOperacional As New StringBuilder
        Dim sbUpdateOperacoes As New StringBuilder
        Dim dtOperacao As New DataTable
        Dim sOperacaoDefault As String
        Dim mMsgAux As String = String.Empty

        Try

            ' Starts as True so that a file with no PRODUTO rows, or no pending SQL, reports
            ' success.
            VerificaXmlFiscal = True

            ' Closes any progress window still open from an earlier call before the shared _oMsg
            ' is replaced.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Atualizando Produtos"
            _oMsg.Show(wTela)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' mMsgAux collects a step-by-step trace that is appended to the error message in the
            ' outer handler, showing how far processing got.
            mMsgAux = "Inicio" & vbCrLf
            Command.Connection = Conexao.GenericCommand.GenericConnection
            ' The path depends on the process's current directory, and the same name is reused on
            ' every call.
            sArquivo = CurDir() + "\" + "XmlRetornoMendes.XML"

            ' FileMode.OpenOrCreate does not truncate, so without this delete, leftover bytes from
            ' a longer earlier file would remain after the new content.
            If File.Exists(sArquivo) Then
                File.Delete(sArquivo)
            End If

            mMsgAux &= "Gravando xml retorno" & vbCrLf
            Arquivo = New System.IO.StreamWriter(New System.IO.FileStream(sArquivo, FileMode.OpenOrCreate), System.Text.Encoding.UTF8)
            Arquivo.WriteLine(sXmlRet)
            Arquivo.Close()
            Arquivo.Dispose()

            Try
                mMsgAux &= "Importando xml retorno" & vbCrLf
                ' DataSet.ReadXml turns repeated elements into tables named after them, which is
                ' why the loop below finds products by TableName.
                TabProList.ReadXmlSchema(sArquivo)
                TabProList.ReadXml(sArquivo)
            Catch ex As XmlException
                ' The file is written in UTF-8, so a utf-16 declaration makes the
                ' reader fail. Removing the attribute leaves "<?xml version=... ?>" and the file
                ' is read again. Without that declaration the read error is raised to the
                ' caller.
                If sXmlRet.IndexOf("encoding=""utf-16""?") >= 0 Then
                    sXmlRet = sXmlRet.Replace("encoding=""utf-16""?", "?")
                    If File.Exists(sArquivo) Then
                        File.Delete(sArquivo)
                    End If
                    Arquivo = New System.IO.StreamWriter(New System.IO.FileStream(sArquivo, FileMode.OpenOrCreate), System.Text.Encoding.UTF8)
                    Arquivo.WriteLine(sXmlRet)
                    Arquivo.Close()
                    Arquivo.Dispose()
                    TabProList.ReadXmlSchema(sArquivo)
                    TabProList.ReadXml(sArquivo)
                Else
                    ' An exception thrown by the retry above is not handled by the next Catch of
                    ' this Try; it goes straight to the outer handler, without the
                    ' VerificaXml-Leitura prefix.
                    Throw New Exception("VerificaXml-Leitura" & vbCrLf & ex.Message)
                End If
            Catch ex As Exception
                Throw New Exception("VerificaXml-Leitura" & vbCrLf & ex.Message)
            End Try

            iQtdEnvio = "15"
            ' The helper receives 15 as the starting value and may replace it with the
            ' Fiscal/QtdEnvio entry; a non-integer result is reset to 15 and written back with
            ' mode W.
            objINI.VarIni("Fiscal", "QtdEnvio", iQtdEnvio, CurDir() + "\" + "online.ini", "RW")
            If Not objAUX.TestNumeroInt(iQtdEnvio) Then
                iQtdEnvio = "15"
                objINI.VarIni("Fiscal", "QtdEnvio", iQtdEnvio, CurDir() + "\" + "online.ini", "W")
            End If

            mMsgAux &= "Lendo xml retorno" & vbCrLf
            If (TabProList.Tables.Count > 0) Then
                For Num As Integer = 0 To TabProList.Tables.Count - 1
                    With TabProList.Tables(Num)
                        ' Only tables named PRODUTO, in any letter case, are processed; other
                        ' tables in the DataSet are ignored.
                        If .TableName.ToUpper = "PRODUTO" Then

                            mMsgAux &= "Limpando Command" & vbCrLf
                            ' Each batch starts with a single @CODLOJA parameter shared by every
                            ' row's statements.
                            Command.Parameters.Clear()
                            Command.Parameters.AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)

                            For I As Integer = 0 To .Rows.Count - 1

                                ' A fresh object per row keeps values from the previous row from
                                ' leaking into fields whose columns are absent.
                                ImenProd = New Almevik.ProPublicas.Calrelia
                                ' sUf is never changed later in the loop, so every row sends "0"
                                ' as @CODORIGEM.
                                sUf = "0"
                                ' These rates feed @PERPIS and @PERCOFINS even when the row has no
                                ' PIS output code, so they must start at zero.
                                dPerPIs = 0
                                dPerCOFINS = 0


                                ' Both numbers are zero-based: a table of 100 rows shows "Produto
                                ' 0 De 99" through "Produto 99 De 99".
                                mMsgAux &= "Produto " & I & " De " & .Rows.Count - 1 & vbCrLf
                                _oMsg.lblMSG.Text = "Produto " & I & " De " & .Rows.Count - 1
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()


                                mMsgAux &= "Ean" & vbCrLf
                                ' The product code is the EAN when present and not blank,
                                ' otherwise codigoInterno. A row with neither is skipped entirely,
                                ' including the batch check at the bottom, so a flush due at that
                                ' index waits for the next multiple or the final write.
                                If .Columns.IndexOf("EAN") >= 0 AndAlso .Rows(I)("EAN").ToString.Trim <> String.Empty Then
                                    ImenProd.sCodProduto = .Rows(I)("EAN").ToString.Trim
                                ElseIf .Columns.IndexOf("codigoInterno") >= 0 AndAlso .Rows(I)("codigoInterno").ToString.Trim <> String.Empty Then
                                    ImenProd.sCodProduto = .Rows(I)("codigoInterno").ToString.Trim
                                Else
                                    Continue For
                                End If


                                If .Columns.IndexOf("CFOPCompra") >= 0 Then ImenProd.sCFOPCompra = .Rows(I)("CFOPCompra").ToString.Trim
                                If .Columns.IndexOf("CFOPVenda") >= 0 Then ImenProd.sCFOPVenda = .Rows(I)("CFOPVenda").ToString.Trim
                                If .Columns.IndexOf("simbPDV") >= 0 Then ImenProd.sIcms = .Rows(I)("simbPDV").ToString.Trim
                                If .Columns.IndexOf("pICMSPDV") >= 0 Then ImenProd.spIcms = .Rows(I)("pICMSPDV")
                                If .Columns.IndexOf("pICMSST") >= 0 Then ImenProd.spIcmsST = .Rows(I)("pICMSST")
                                If .Columns.IndexOf("CSTPISCOFINSEntrada") >= 0 AndAlso .Rows(I)("CSTPISCOFINSEntrada").ToString.Trim <> String.Empty Then
                                    ' A single input value fills both the PIS and COFINS input
                                    ' codes, left-padded to two digits, so "1" becomes "01".
                                    ImenProd.sCofinsEntrada = objSTR.PadL(.Rows(I)("CSTPISCOFINSEntrada").ToString.Trim, 2, "0")
                                    ImenProd.sPisEntrada = objSTR.PadL(.Rows(I)("CSTPISCOFINSEntrada").ToString.Trim, 2, "0")
                                End If
                                If .Columns.IndexOf("CSTPISCOFINSSaida") >= 0 AndAlso .Rows(I)("CSTPISCOFINSSaida").ToString.Trim <> String.Empty Then
                                    ImenProd.sCofinsSaida = objSTR.PadL(.Rows(I)("CSTPISCOFINSSaida").ToString.Trim, 2, "0")
                                    ImenProd.sPisSaida = objSTR.PadL(.Rows(I)("CSTPISCOFINSSaida").ToString.Trim, 2, "0")
                                End If
                                If .Columns.IndexOf("NCM") >= 0 Then ImenProd.sNcm = .Rows(I)("NCM").ToString.Trim
                                If .Columns.IndexOf("pIPI") >= 0 Then ImenProd.spIPI = .Rows(I)("pIPI")
                                If .Columns.IndexOf("pRedBCICMS") >= 0 Then ImenProd.spReducao = .Rows(I)("pRedBCICMS")
                                If .Columns.IndexOf("pRedBCICMSST") >= 0 Then ImenProd.spReducaoSt = .Rows(I)("pRedBCICMSST")
                                ' Val reads the leading number of the text and gives 0 when there
                                ' is none.
                                If .Columns.IndexOf("ICMSDESON") >= 0 Then ImenProd.dPerDesonerado = Val(.Rows(I)("ICMSDESON"))
                                If .Columns.IndexOf("pMVAST") >= 0 Then ImenProd.spMVAST = .Rows(I)("pMVAST")
                                ' Dots are removed, so "12.345.67" is stored as "1234567".
                                If .Columns.IndexOf("CEST") >= 0 Then ImenProd.sCest = .Rows(I)("CEST").ToString.Replace(".", "").Trim
                                If .Columns.IndexOf("pFCP") >= 0 Then ImenProd.dPerFCP = Val(.Rows(I)("pFCP"))

                                If .Columns.IndexOf("LISTA") >= 0 Then
                                    If bLista = True Then
                                        ' With bLista set, "P" maps to group PO, "N" to NE and any
                                        ' other value, including blank, to OU; without bLista or
                                        ' the column, the group is empty.
                                        Select Case .Rows(I)("LISTA").ToString.ToUpper
                                            Case "P"
                                                ImenProd.sCodGrupo = "PO"
                                            Case "N"
                                                ImenProd.sCodGrupo = "NE"
                                            Case Else
                                                ImenProd.sCodGrupo = "OU"
                                        End Select
                                    Else
                                        ImenProd.sCodGrupo = String.Empty
                                    End If
                                Else
                                    ImenProd.sCodGrupo = String.Empty
                                End If


                                If .Columns.IndexOf("CFOPVendaFora") >= 0 Then ImenProd.sCFOPVendaFora = .Rows(I)("CFOPVendaFora").ToString.ToUpper Else ImenProd.sCFOPVendaFora = String.Empty
                                If .Columns.IndexOf("CFOPCompraFora") >= 0 Then ImenProd.sCFOPCompraFora = .Rows(I)("CFOPCompraFora").ToString.ToUpper Else ImenProd.sCFOPCompraFora = String.Empty

                                mMsgAux &= "Verificando FCP" & vbCrLf
                                VerificaFCP(ImenProd.sCodProduto, drEmpresa("UF").ToString, ImenProd.dPerFCP)

                                mMsgAux &= "Verificando Classificacao" & vbCrLf
                                VerificaClassificacao(ImenProd.sNcm.Trim, drClassifica)


                                ' PIS/COFINS output codes are adjusted and registered only when
                                ' the file supplied an output code.
                                If Not ImenProd.sPisSaida Is Nothing AndAlso ImenProd.sPisSaida <> String.Empty Then
                                    If CDbl(drEmpresa("COD_REGIME").ToString.Trim) = 1 Then
                                        If objAUX.TestNumero(ImenProd.sPisSaida) Then
                                            ' Under company regime 1, output codes 1 and 6 are
                                            ' replaced by 49 for both PIS and COFINS; "01" becomes
                                            ' "49", and no rate is then applied below.
                                            If Convert.ToInt32(ImenProd.sPisSaida) = 1 OrElse Convert.ToInt32(ImenProd.sPisSaida) = 6 Then
                                                ImenProd.sPisSaida = "49"
                                                ImenProd.sCofinsSaida = "49"
                                            End If
                                        End If
                                    End If
                                    dPerPIs = 0
                                    dPerCOFINS = 0
                                    ' Rates apply only to COFINS output code 1. Regime 2 gives PIS
                                    ' 0.65 and COFINS 3, and regime 3 gives 1.65 and 7.6. Any
                                    ' other code or regime leaves both at 0.
                                    If objAUX.TestNumeroInt(ImenProd.sCofinsSaida) AndAlso Convert.ToInt32(ImenProd.sCofinsSaida) = 1 Then
                                        If CDbl(drEmpresa("COD_REGIME").ToString.Trim) = 2 Then
                                            dPerPIs = 0.65D
                                            dPerCOFINS = 3
                                        ElseIf CDbl(drEmpresa("COD_REGIME").ToString.Trim) = 3 Then
                                            dPerPIs = 1.65D
                                            dPerCOFINS = 7.6D
                                        End If
                                    End If

                                    mMsgAux &= "Cadastra PIS (S)" & vbCrLf
                                    CadastraPis(ImenProd.sPisSaida, "S", dPerPIs, Command)

                                    mMsgAux &= "Cadastra COFINS (S)" & vbCrLf
                                    CadastraCofins(ImenProd.sCofinsSaida, "S", dPerCOFINS, Command)
                                End If

                                If Not ImenProd.sPisEntrada Is Nothing AndAlso ImenProd.sPisEntrada <> String.Empty Then
                                    dPerPisST = 0
                                    dPerCofinsST = 0
                                    ' Input code 50 gets the same regime rates as output code 1.
                                    ' These input rates go only to the Cadastra calls, not to the
                                    ' product parameters below.
                                    If objAUX.TestNumero(ImenProd.sPisEntrada) AndAlso Convert.ToInt32(ImenProd.sPisEntrada) = 50 Then
                                        If CDbl(drEmpresa("COD_REGIME").ToString.Trim) = 2 Then
                                            dPerPisST = 0.65D
                                            dPerCofinsST = 3
                                        ElseIf CDbl(drEmpresa("COD_REGIME").ToString.Trim) = 3 Then
                                            dPerPisST = 1.65D
                                            dPerCofinsST = 7.6D
                                        End If
                                    End If

                                    mMsgAux &= "Cadastra PIS (E)" & vbCrLf
                                    CadastraPis(ImenProd.sPisEntrada, "E", dPerPisST, Command)

                                    mMsgAux &= "Cadastra COFINS (E)" & vbCrLf
                                    CadastraCofins(ImenProd.sCofinsEntrada, "E", dPerCofinsST, Command)
                                End If

                                If CDbl(sCodRegime) = 3 Then
                                    If .Columns.IndexOf("CST") >= 0 AndAlso .Rows(I)("CST").ToString.Trim <> String.Empty Then
                                        If .Rows(I)("CST").ToString.Trim.Length < 3 Then
                                            ImenProd.sCST = objSTR.PadL(.Rows(I)("CST").ToString.Trim, 3, "0")
                                        Else
                                            ImenProd.sCST = .Rows(I)("CST").ToString.Trim
                                        End If
                                    ElseIf Not ImenProd.spMVAST Is Nothing AndAlso Val(ImenProd.spMVAST) > 0 Then
                                        ImenProd.sCST = "060"
                                        ImenProd.sIcms = "F"
                                    ElseIf Not ImenProd.sIcms Is Nothing AndAlso ImenProd.sIcms.ToUpper = "I" Then
                                        ImenProd.spIcms = 0
                                        ImenProd.sCST = "040"
                                    ElseIf Not ImenProd.spIcms Is Nothing AndAlso Val(ImenProd.spIcms) > 0 Then
                                        ImenProd.sIcms = "T"
                                        If Not ImenProd.spReducao Is Nothing AndAlso Val(ImenProd.spReducao) > 0 Then
                                            ImenProd.sCST = "020"
                                        Else
                                            ImenProd.sCST = "000"
                                        End If
                                    Else
                                        ImenProd.spIcms = 0
                                        ImenProd.sIcms = "N"
                                        ImenProd.sCST = "041"
                                    End If
                                Else
                                    If Not ImenProd.spMVAST Is Nothing AndAlso Val(ImenProd.spMVAST) > 0 Then
                                        ImenProd.sCST = "500"
                                    Else
                                        ImenProd.sCST = "102"
                                        If Not ImenProd.sIcms Is Nothing AndAlso ImenProd.sIcms.ToUpper = "I" Then
                                            ImenProd.spIcms = 0
                                        End If
                                    End If
                                End If

                                ' A missing sale CFOP defaults to 5405 for symbol F and to 5102
                                ' for every other symbol.
                                If ImenProd.sCFOPVenda Is Nothing OrElse ImenProd.sCFOPVenda = String.Empty Then
                                    If ImenProd.sIcms = "F" Then
                                        ImenProd.sCFOPVenda = "5405"
                                    Else
                                        ImenProd.sCFOPVenda = "5102"
                                    End If
                                End If

                                mMsgAux &= "Cadastra CFOP" & vbCrLf
                                CadastraCFOP(ImenProd.sCFOPVenda, "V", "S", Command)

                                If Not ImenProd.sCFOPVendaFora Is Nothing AndAlso ImenProd.sCFOPVendaFora <> String.Empty Then
                                    CadastraCFOP(ImenProd.sCFOPVendaFora, "V", "S", Command)
                                End If



                                ' Each field is padded to a fixed width (14 for the product code,
                                ' 10 for NCM, 7 for COFINS, 9 for the out-of-state CFOP and 6 for
                                ' the rest) so the lines form columns.
                                sbCritica.AppendLine(objSTR.PadR(ImenProd.sCodProduto, 14, " ") & objSTR.PadR(ImenProd.sNcm, 10, " ") & objSTR.PadR(ImenProd.sIcms.ToString.Trim, 6, " ") & objSTR.PadR(Val(ImenProd.spIcms), 6, " ") & objSTR.PadR(Val(ImenProd.spIcmsST), 6, " ") & _
                                                     objSTR.PadR(ImenProd.sCST.ToString.Trim, 6, " ") & objSTR.PadR(Val(ImenProd.spReducao), 6, " ") & objSTR.PadR(ImenProd.sCFOPVenda, 6, " ") & objSTR.PadR(ImenProd.spIPI, 6, " ") & _
                                                     objSTR.PadR(ImenProd.sPisSaida, 6, " ") & objSTR.PadR(ImenProd.sCofinsSaida, 7, " ") & objSTR.PadR(ImenProd.sCodGrupo, 6, " ") & objSTR.PadR(ImenProd.sCFOPVendaFora, 9, " "))

                                ' Fiscal-signature key. For example, product "7891234567890",
                                ' store "01", NCM "22021000", CFOP "5102", CST "000", symbol T and
                                ' rate 18 give "789123456789001N22021000SV5102000T18;".
                                sOperacaoDefault = ImenProd.sCodProduto.Trim & Almevik.ProPublicas.sCodLoja & "N" & ImenProd.sNcm & "SV" & ImenProd.sCFOPVenda & objSTR.PadL(ImenProd.sCST.ToString.Trim, 3, "0") & ImenProd.sIcms.Trim & ImenProd.spIcms & ";"

                                ' The lookup reuses Command, so it runs with all parameters queued
                                ' so far in the batch; CommandText is replaced by the batch SQL
                                ' only at flush time.
                                Command.CommandText = LandeZaOn.Operacao_Especial(Almevik.ProPublicas.sCodLoja, ImenProd.sCodProduto.Trim, "N", "D", ImenProd.sNcm, "S", "V")

                                mMsgAux &= "VERIFICANDO OPERACAO" & vbCrLf

                                dtOperacao = New DataTable
                                ' A failed read or an empty result both lead to the insert branch
                                ' below.
                                If _oAdo.GenericReadSql(dtOperacao, Command, "Especial", Nothing, False) AndAlso dtOperacao.Rows.Count > 0 Then
                                    Application.DoEvents()

                                    ' Replacing the product code with a 14-character X prefix
                                    ' makes the key independent of the product, so products
                                    ' sharing the same fiscal signature within one batch produce
                                    ' the same key.
                                    sOperacaoDefault = sOperacaoDefault.Substring(ImenProd.sCodProduto.Trim.Length, sOperacaoDefault.Length - ImenProd.sCodProduto.Trim.Length)
                                    sOperacaoDefault = "XXXXXXXXXXXXXX" & sOperacaoDefault

                                    ' The operation is rewritten only when this key is not yet
                                    ' queued in the batch and the stored rate, tax symbol or
                                    ' three-digit CST differs from the file. For example, a stored
                                    ' 18/T/000 against a file value of 12/T/000 takes this branch.
                                    If Not sbUpdateOperacoes.ToString.LastIndexOf(sOperacaoDefault) >= 0 AndAlso (dtOperacao.Rows(0)("PER_TRIBUTACAO") <> Val(ImenProd.spIcms) OrElse dtOperacao.Rows(0)("COD_TRIBUTACAO") <> ImenProd.sIcms OrElse dtOperacao.Rows(0)("COD_SITUACAO") <> objSTR.PadL(ImenProd.sCST.ToString.Trim, 3, "0")) Then
                                        sbUpdateOperacional.AppendLine(LandeZaOn.Dados_Operacao(I))
                                        sbUpdateOperacional.AppendLine(LandeZaOn.UpdateProdutoEstoque(I))
                                        Command.Parameters.AddWithValue("@FLAGOPERACAO" & I, "S")
                                        Command.Parameters.AddWithValue("@IDECFOP" & I, Almevik.ProPublicas.GetCodTab(ImenProd.sCFOPVenda, "CFOP", DBNull.Value, Nothing))
                                        Command.Parameters.AddWithValue("@FLGTIPOOPERACAO" & I, "V")
                                        Command.Parameters.AddWithValue("@FLGCGCPF" & I, dtOperacao.Rows(0)("FLG_CGCPF").ToString)
                                        Command.Parameters.AddWithValue("@FLGESTADO" & I, dtOperacao.Rows(0)("FLG_ESTADO").ToString)
                                        Command.Parameters.AddWithValue("@FLAGPRINCIPAL" & I, "S")
                                        Command.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT" & I, "V")
                                        Command.Parameters.AddWithValue("@FLAGOPERACAOANT" & I, "S")
                                        Command.Parameters.AddWithValue("@FLAGCGCPFANT" & I, dtOperacao.Rows(0)("FLG_CGCPF").ToString)
                                        Command.Parameters.AddWithValue("@FLAGESTADO" & I, dtOperacao.Rows(0)("FLG_ESTADO").ToString)
                                        Command.Parameters.AddWithValue("@FLGPIS" & I, "S")
                                        Command.Parameters.AddWithValue("@FLGCOFINS" & I, "S")
                                        ' The X prefix is swapped back for the product code before
                                        ' the key is recorded, so this recorded entry carries the
                                        ' product code.
                                        sOperacaoDefault = ImenProd.sCodProduto.Trim & sOperacaoDefault.Substring(14, sOperacaoDefault.Length - 14)
                                        sbUpdateOperacoes.AppendLine(sOperacaoDefault)
                                    Else
                                        ' The existing operation matches or is already queued, so
                                        ' only the fiscal-operation update and its flag parameters
                                        ' are added.
                                        sbUpdateOperacional.AppendLine(LandeZaOn.UpdateOperacaoFiscal(I))

                                        Command.Parameters.AddWithValue("@FLAGPRINCIPAL" & I, "S")
                                        Command.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT" & I, "V")
                                        Command.Parameters.AddWithValue("@FLAGOPERACAOANT" & I, "S")
                                        Command.Parameters.AddWithValue("@FLAGCGCPFANT" & I, dtOperacao.Rows(0)("FLG_CGCPF").ToString)
                                        Command.Parameters.AddWithValue("@FLAGESTADO" & I, dtOperacao.Rows(0)("FLG_ESTADO").ToString)
                                    End If
                                Else
                                    sOperacaoDefault = sOperacaoDefault.Substring(ImenProd.sCodProduto.Trim.Length, sOperacaoDefault.Length - ImenProd.sCodProduto.Trim.Length)
                                    sOperacaoDefault = "XXXXXXXXXXXXXX" & sOperacaoDefault
                                    ' No stored operation: a default sale operation ("VENDA
                                    ' FISCAL", any state, not tied to CGC/CPF) is inserted once
                                    ' per key within the batch.
                                    If Not sbUpdateOperacoes.ToString.LastIndexOf(sOperacaoDefault) >= 0 Then
                                        sbUpdateOperacional.AppendLine(Almevik.StringConexao.InserirOperacaoFisca(I.ToString))
                                        Command.Parameters.AddWithValue("@FLAGOPERACAO" & I, "S")
                                        Command.Parameters.AddWithValue("@FLAGTIPOOPERACAO" & I, "V")
                                        Command.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT" & I, "V")
                                        Command.Parameters.AddWithValue("@DSCOPERACAO" & I, "VENDA FISCAL")
                                        Command.Parameters.AddWithValue("@IDECFOP" & I, Almevik.ProPublicas.GetCodTab(ImenProd.sCFOPVenda, "CFOP", DBNull.Value, Nothing))
                                        Command.Parameters.AddWithValue("@IDECFOPANT" & I, Almevik.ProPublicas.GetCodTab(ImenProd.sCFOPVenda, "CFOP", DBNull.Value, Nothing))
                                        Command.Parameters.AddWithValue("@FLAGPRINCIPAL" & I, "S")
                                        Command.Parameters.AddWithValue("@FLAGOPERACAOANT" & I, "S")
                                        Command.Parameters.AddWithValue("@FLAGCGCPF" & I, "N")
                                        Command.Parameters.AddWithValue("@FLAGCGCPFANT" & I, "N")
                                        Command.Parameters.AddWithValue("@FLAGDEFAULT" & I, "S")
                                        Command.Parameters.AddWithValue("@FLAGESTADO" & I, "D")
                                        Command.Parameters.AddWithValue("@IDEMVA" & I, DBNull.Value)
                                        Command.Parameters.AddWithValue("@FLGPIS" & I, "S")
                                        Command.Parameters.AddWithValue("@FLGCOFINS" & I, "S")
                                        sbUpdateOperacoes.AppendLine(sOperacaoDefault)
                                    End If
                                End If
                                ' Product updates are queued for every row, whichever operation
                                ' branch ran.
                                sbUpdateOperacional.AppendLine(LandeZaOn.UpdateProdutoBasico(I, ImenProd.sCodGrupo.ToString))
                                sbUpdateOperacional.AppendLine(LandeZaOn.UpdateProdutoRemoto(I, ImenProd.sCodGrupo.ToString))

                                If Not drClassifica Is Nothing Then
                                    Command.Parameters.AddWithValue("@CODCLASSIFICACAO" & I, drClassifica("COD_CLASSIFICACAO"))
                                Else
                                    Command.Parameters.AddWithValue("@CODCLASSIFICACAO" & I, DBNull.Value)
                                End If

                                If Not ImenProd.sCest Is Nothing AndAlso ImenProd.sCest.ToString.Trim <> String.Empty Then
                                    Command.Parameters.AddWithValue("@DSCCEST" & I, ImenProd.sCest)
                                Else
                                    Command.Parameters.AddWithValue("@DSCCEST" & I, DBNull.Value)
                                End If
                                Command.Parameters.AddWithValue("@CODPRODUTO" & I, ImenProd.sCodProduto.Trim)
                                Command.Parameters.AddWithValue("@FLGSTATUSREMOTO" & I, "S")
                                Command.Parameters.AddWithValue("@DSCCLASSIFICACAO" & I, ImenProd.sNcm)
                                Command.Parameters.AddWithValue("@CODCFOP" & I, ImenProd.sCFOPVenda)
                                ' A blank ICMS symbol is sent as DBNull rather than an empty
                                ' string.
                                Command.Parameters.AddWithValue("@CODTRIBUTACAO" & I, IIf(ImenProd.sIcms.ToString.Trim <> String.Empty, ImenProd.sIcms.Trim, DBNull.Value))
                                Command.Parameters.AddWithValue("@CODSITUACAO" & I, objSTR.PadL(ImenProd.sCST.ToString.Trim, 3, "0"))
                                Command.Parameters.AddWithValue("@CODORIGEM" & I, sUf)
                                ' Val turns the stored texts into numbers, giving 0 for empty or
                                ' non-numeric values.
                                Command.Parameters.AddWithValue("@PERTRIBUTACAO" & I, Val(ImenProd.spIcms))
                                Command.Parameters.AddWithValue("@PERSITUACAO" & I, Val(ImenProd.spIcmsST))
                                Command.Parameters.AddWithValue("@PERREDUCAO" & I, Val(ImenProd.spReducao))
                                Command.Parameters.AddWithValue("@PERREDUCAOST" & I, Val(ImenProd.spReducaoSt))
                                Command.Parameters.AddWithValue("@PERMVA" & I, Val(ImenProd.spMVAST))
                                Command.Parameters.AddWithValue("@VLRIPI" & I, Val(ImenProd.spIPI))
                                Command.Parameters.AddWithValue("@CODPIS" & I, ImenProd.sPisSaida)
                                Command.Parameters.AddWithValue("@PERPIS" & I, dPerPIs)
                                Command.Parameters.AddWithValue("@CODCOFINS" & I, ImenProd.sCofinsSaida)
                                Command.Parameters.AddWithValue("@PERCOFINS" & I, dPerCOFINS)
                                Command.Parameters.AddWithValue("@FLGFISCAL" & I, drEmpresa("FLG_FISCAL").ToString.Trim)
                                Command.Parameters.AddWithValue("@FLGOPERACAO" & I, "S")
                                Command.Parameters.AddWithValue("@CODGRUPOPRODUTO" & I, ImenProd.sCodGrupo)
                                Command.Parameters.AddWithValue("@PERDESONERADO" & I, Val(ImenProd.dPerDesonerado))
                                Command.Parameters.AddWithValue("@FLGDESONERADO" & I, DBNull.Value)

                                ' With a batch size of 15, flushes happen after rows 15, 30, 45
                                ' and so on, so the first batch holds 16 rows (0 to 15) and later
                                ' ones 15 each.
                                If I > 0 AndAlso (I Mod Convert.ToInt32(iQtdEnvio)) = 0 Then
                                    _oMsg.lblMSG.Text = "Gravando Produtos " & (I + 1)
                                    _oMsg.lblMSG.Refresh()
                                    _oMsg.Refresh()
                                    Application.DoEvents()

                                    mMsgAux &= "Gravando Produto (for)" & vbCrLf
                                    Command.CommandText = sbUpdateOperacional.ToString
                                    ' Each execution overwrites the function result, so the value
                                    ' returned is that of the last batch run.
                                    VerificaXmlFiscal = _oAdo.GenericExecSqlNonQuery(Command, True, False, True, True)
                                    ' Clearing the key list means duplicate operations are
                                    ' detected only within the current batch.
                                    sbUpdateOperacoes.Clear()
                                    sbUpdateOperacional.Clear()
                                    Command.Parameters.Clear()
                                    ' Clear removed the store parameter added at the start of the
                                    ' table, so it is added back for the next batch.
                                    Command.Parameters.AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                                    Application.DoEvents()
                                End If
                            Next

                            ' Runs the rows queued after the last flush. The fourth argument is
                            ' False here, unlike the True passed inside the loop.
                            If Not sbUpdateOperacional.ToString = String.Empty Then
                                mMsgAux &= "Gravando Produto" & vbCrLf
                                Command.CommandText = sbUpdateOperacional.ToString
                                VerificaXmlFiscal = _oAdo.GenericExecSqlNonQuery(Command, True, False, False, True)
                                Application.DoEvents()
                            End If

                        End If
                    End With
                Next
            End If
        Catch ex As Exception
            ' The step trace in mMsgAux is appended so the message shows the last stage reached,
            ' including the product counter.
            Throw New Exception("Erro VerificaXml - " & vbCrLf & ex.Message & mMsgAux)
        Finally
            ' The writer was already closed after each write; calling Close again on a closed
            ' StreamWriter does nothing, and the progress window is closed on every exit path.
            If Not Arquivo Is Nothing Then Arquivo.Close()
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function


End Class
