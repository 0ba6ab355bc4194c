' Pushes a list of product tax records into the database in batches. For each item it checks FCP
' and NCM classification, registers the PIS, COFINS and CFOP codes, and writes a fixed-width line
' to the caller's report. It then queues an insert or update of the sale fiscal operation,
' depending on what a lookup returns, followed by the product updates. All SQL text accumulates in
' one StringBuilder while the parameters accumulate on one shared command, each suffixed with the
' item index so the statements can share it. A progress alert tracks the work, and a step log is
' appended to any exception message.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Xml
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik.ProPublicas
Imports Almevik.StringConexao
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Auxiliares
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports Almevik.APIBRASEL
Imports clseCommerce
Imports System.ServiceModel
Imports FormMov001

Partial Public Class ClassRemota

    ''' <summary>
    ''' Returns the outcome of the most recent batch execution, or True when nothing was executed;
    ''' sbCritica receives one report line per item.
    ''' </summary>
    Private Shared Function VerificaJson(strIMenProd As List(Of Almevik.ProPublicas.Calrelia), _
                                           ByRef sbCritica As StringBuilder, _
                                           sCodRegime As String, _
                                           wTela As IWin32Window, _
                                           bLista As Boolean, _
                                           bZeros As Boolean) As Boolean
        Dim sCodOrigem As String = String.Empty
        Dim sEanName As String = String.Empty
        Dim sQtdEnvio As String = String.Empty
        Dim sMsgError As String = String.Empty
        Dim drClass As DataRow = Nothing
        Dim oCmdBasico As New GenericCommand
        Dim sCmdBasico As New StringBuilder
        Dim sCriticaEan As New StringBuilder
        Dim dtOperacaoRemoto As New DataTable
        ' Starts True so an empty list, or a run with no executed batch, reports success.
        Dim bRetorno As Boolean

        Try
            bRetorno = True

            ' _oMsg is a shared field, so any alert still open is closed before a new one replaces
            ' it.
            FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Atualizando Produtos"
            _oMsg.Show(wTela)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' sMsgError is a trail of step names; it is not shown to the user unless an exception
            ' occurs, when it is appended to the rethrown message.
            sMsgError = "Inicio" & vbNewLine
            oCmdBasico.Connection = GenericCommand.GenericConnection
            sQtdEnvio = "15"
            ' The batch size is read from the Fiscal/QtdEnvio entry of online.ini in the current
            ' directory, with "15" passed as the starting value.
            objINI.VarIni("Fiscal", "QtdEnvio", sQtdEnvio, CurDir() & "\online.ini", "RW")
            ' If the value that comes back is not an integer, it is reset to 15 and written back
            ' to the file with the "W" mode.
            If Not objAUX.TestNumeroInt((sQtdEnvio)) Then
                sQtdEnvio = "15"
                objINI.VarIni("Fiscal", "QtdEnvio", sQtdEnvio, CurDir() & "\online.ini", "W")
            End If

            sMsgError &= "Lendo xml retorno" & vbNewLine

            sMsgError &= "Limpando Command" & vbNewLine
            oCmdBasico.Parameters.Clear()

            ' @CODLOJA is the only parameter without an index suffix, because every queued
            ' statement uses it; it must be re-added after each flush clears the collection.
            oCmdBasico.Parameters.AddWithValue("@CODLOJA", sCodLoja)

            For I = 0 To strIMenProd.Count - 1
                With strIMenProd(I)
                    ' The origin code is always "0"; it is later bound to @CODORIGEM.
                    sCodOrigem = "0"

                    ' The counter is zero-based against Count - 1, so a list of 10 items shows
                    ' "Produto 0 De 9" through "Produto 9 De 9".
                    sMsgError &= "Produto " & I & " De " & strIMenProd.Count - 1 & vbNewLine
                    _oMsg.lblMSG.Text = "Produto " & I & " De " & strIMenProd.Count - 1
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    sMsgError &= "Ean" & vbNewLine

                    sMsgError &= "Verificando FCP" & vbNewLine
                    VerificaFCP(.sCodProduto, drEmpresa.Item("UF").ToString(), .dPerFCP)

                    sMsgError &= "Verificando Classificacao" & vbNewLine
                    ' drClass is declared outside the loop and is read again further down to bind
                    ' @CODCLASSIFICACAO for this item.
                    VerificaClassificacao(.sNcm.Trim(), drClass)

                    ' COFINS is registered only inside the PIS check, so an item with an empty PIS
                    ' code gets neither registration, whatever its COFINS code.
                    If .sPisSaida IsNot Nothing AndAlso .sPisSaida <> String.Empty Then
                        sMsgError &= "Cadastra PIS (S)" & vbNewLine
                        CadastraPis(.sPisSaida, "S", .dPerPis, oCmdBasico)

                        sMsgError &= "Cadastra COFINS (S)" & vbNewLine
                        CadastraCofins(.sCofinsSaida, "S", .dPerCofins, oCmdBasico)
                    End If

                    If .sPisEntrada IsNot Nothing AndAlso .sPisEntrada <> String.Empty Then
                        sMsgError &= "Cadastra PIS (E)" & vbNewLine
                        CadastraPis(.sPisEntrada, "E", .dEntPis, oCmdBasico)

                        sMsgError &= "Cadastra COFINS (E)" & vbNewLine
                        CadastraCofins(.sCofinsEntrada, "E", .dEntCofins, oCmdBasico)
                    End If

                    sMsgError &= "Cadastra CFOP" & vbNewLine
                    ' The in-state sale CFOP is always registered; the out-of-state CFOP is
                    ' registered only when present, under the same "V"/"S" flags.
                    CadastraCFOP(.sCFOPVenda, "V", "S", oCmdBasico)

                    If .sCFOPVendaFora IsNot Nothing AndAlso .sCFOPVendaFora <> String.Empty Then
                        CadastraCFOP(.sCFOPVendaFora, "V", "S", oCmdBasico)
                    End If

                    ' The report row uses fixed column widths of 14, 10, eight columns of 6, then
                    ' 7, 6 and 9, for 94 characters in all. Percentages go through Val, so a text
                    ' such as "18.00" is written as 18.
                    sbCritica.AppendLine(objSTR.PadR(.sCodProduto, 14, " ") & _
                            objSTR.PadR(.sNcm, 10, " ") & _
                            objSTR.PadR(.sIcms.ToString.Trim, 6, " ") & _
                            objSTR.PadR(Val(.spIcms), 6, " ") & _
                            objSTR.PadR(Val(.spIcmsST), 6, " ") & _
                            objSTR.PadR(.sCST.ToString.Trim, 6, " ") & _
                            objSTR.PadR(Val(.spReducao), 6, " ") & _
                            objSTR.PadR(.sCFOPVenda, 6, " ") & _
                            objSTR.PadR(.spIPI, 6, " ") & _
                            objSTR.PadR(.sPisSaida, 6, " ") & _
                            objSTR.PadR(.sCofinsSaida, 7, " ") & _
                            objSTR.PadR(.sCodGrupo, 6, " ") & _
                            objSTR.PadR(.sCFOPVendaFora, 9, " "))

                    ' The key joins product code, store, "N", NCM, "SV", CFOP, CST left-padded to
                    ' three zeros, ICMS code, ICMS percentage and ";". For example, a CST of "60"
                    ' contributes "060".
                    sEanName = .sCodProduto.Trim() & sCodLoja & "N" & .sNcm & "SV" & .sCFOPVenda & objSTR.PadL(.sCST.ToString.Trim, 3, "0") & .sIcms.Trim() & .spIcms & ";"

                    oCmdBasico.CommandText = LandeZaOn.Operacao_Especial(sCodLoja, .sCodProduto.Trim(), "N", "D", .sNcm, "S", "V")
                    sMsgError &= "VERIFICANDO OPERACAO" & vbNewLine
                    ' A fresh table for each item keeps rows from the previous product from being
                    ' read as this product's result.
                    dtOperacaoRemoto = New DataTable

                    ' Taken only when the read succeeds and returns at least one row; a failed
                    ' read falls into the insert branch the same way as an empty result.
                    If _oAdo.GenericReadSql(dtOperacaoRemoto, oCmdBasico, "Especial") AndAlso dtOperacaoRemoto.Rows.Count > 0 Then
                        Application.DoEvents()
                        ' The product-code prefix is swapped for 14 X characters, so the key
                        ' describes only the fiscal combination. For example, "123" followed by
                        ' the rest becomes "XXXXXXXXXXXXXX" followed by the rest.
                        sEanName = sEanName.Substring(.sCodProduto.Trim().Length, sEanName.Length - .sCodProduto.Trim().Length)
                        sEanName = "XXXXXXXXXXXXXX" & sEanName

                        ' New operation data is queued only if this combination is not already
                        ' recorded in the current batch and the first remote row differs in
                        ' percentage, tax code or CST.
                        If sCriticaEan.ToString.LastIndexOf(sEanName) < 0 AndAlso _
                            (dtOperacaoRemoto.Rows(0).Item("PER_TRIBUTACAO") <> Val(.spIcms) OrElse _
                            dtOperacaoRemoto.Rows(0).Item("COD_TRIBUTACAO") <> .sIcms OrElse _
                            dtOperacaoRemoto.Rows(0).Item("COD_SITUACAO") <> objSTR.PadL(.sCST.ToString.Trim, 3, "0")) Then
                            ' The operation data and stock update statements read the
                            ' index-suffixed parameters added just below, so each statement text
                            ' and its parameter set must use the same I.
                            sCmdBasico.AppendLine(LandeZaOn.Dados_Operacao(I))
                            sCmdBasico.AppendLine(LandeZaOn.UpdateProdutoEstoque(I))

                            oCmdBasico.Parameters.AddWithValue("@FLAGOPERACAO" & I, "S")
                            oCmdBasico.Parameters.AddWithValue("@IDECFOP" & I, GetCodTab(.sCFOPVenda, "CFOP", DBNull.Value))
                            oCmdBasico.Parameters.AddWithValue("@FLGTIPOOPERACAO" & I, "V")
                            oCmdBasico.Parameters.AddWithValue("@FLGCGCPF" & I, dtOperacaoRemoto.Rows(0).Item("FLG_CGCPF").ToString())
                            oCmdBasico.Parameters.AddWithValue("@FLGESTADO" & I, dtOperacaoRemoto.Rows(0).Item("FLG_ESTADO").ToString())
                            oCmdBasico.Parameters.AddWithValue("@FLAGPRINCIPAL" & I, "S")
                            oCmdBasico.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT" & I, "V")
                            oCmdBasico.Parameters.AddWithValue("@FLAGOPERACAOANT" & I, "S")
                            oCmdBasico.Parameters.AddWithValue("@FLAGCGCPFANT" & I, dtOperacaoRemoto.Rows(0).Item("FLG_CGCPF").ToString())
                            oCmdBasico.Parameters.AddWithValue("@FLAGESTADO" & I, dtOperacaoRemoto.Rows(0).Item("FLG_ESTADO").ToString())
                            oCmdBasico.Parameters.AddWithValue("@FLGPIS" & I, "S")
                            oCmdBasico.Parameters.AddWithValue("@FLGCOFINS" & I, "S")

                            ' Substring(14) drops exactly the 14 placeholder characters, so the
                            ' recorded line carries the real product code in front of the fiscal
                            ' part.
                            sEanName = .sCodProduto.Trim() & sEanName.Substring(14, sEanName.Length - 14)
                            sCriticaEan.AppendLine(sEanName)
                        Else
                            ' When the combination is already queued or the remote values match,
                            ' only the fiscal operation update is queued, with the smaller set of
                            ' parameters it uses.
                            sCmdBasico.AppendLine(LandeZaOn.UpdateOperacaoFiscal(I))

                            oCmdBasico.Parameters.AddWithValue("@FLAGPRINCIPAL" & I, "S")
                            oCmdBasico.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT" & I, "V")
                            oCmdBasico.Parameters.AddWithValue("@FLAGOPERACAOANT" & I, "S")
                            oCmdBasico.Parameters.AddWithValue("@FLAGCGCPFANT" & I, dtOperacaoRemoto.Rows(0).Item("FLG_CGCPF").ToString())
                            oCmdBasico.Parameters.AddWithValue("@FLAGESTADO" & I, dtOperacaoRemoto.Rows(0).Item("FLG_ESTADO").ToString())
                        End If

                    Else 'If _oAdo.GenericReadSql(dtOperacaoRemoto, oCmdBasico, "Especial") Then
                        ' With no remote operation found, a default sale operation is inserted:
                        ' state "D", CGC/CPF flag "N" and no MVA.
                        sEanName = sEanName.Substring(.sCodProduto.Trim().Length, sEanName.Length - .sCodProduto.Trim().Length)
                        sEanName = "XXXXXXXXXXXXXX" & sEanName

                        ' Only the first item with a given combination in the batch queues the
                        ' insert; later items with the same combination skip it.
                        If sCriticaEan.ToString.LastIndexOf(sEanName) < 0 Then
                            sCmdBasico.AppendLine(InserirOperacaoFisca(I.ToString()))

                            oCmdBasico.Parameters.AddWithValue("@FLAGOPERACAO" & I, "S")
                            oCmdBasico.Parameters.AddWithValue("@FLAGTIPOOPERACAO" & I, "V")
                            oCmdBasico.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT" & I, "V")
                            oCmdBasico.Parameters.AddWithValue("@DSCOPERACAO" & I, "VENDA FISCAL")
                            oCmdBasico.Parameters.AddWithValue("@IDECFOP" & I, GetCodTab(.sCFOPVenda, "CFOP", DBNull.Value))
                            oCmdBasico.Parameters.AddWithValue("@IDECFOPANT" & I, GetCodTab(.sCFOPVenda, "CFOP", DBNull.Value))
                            oCmdBasico.Parameters.AddWithValue("@FLAGPRINCIPAL" & I, "S")
                            oCmdBasico.Parameters.AddWithValue("@FLAGOPERACAOANT" & I, "S")
                            oCmdBasico.Parameters.AddWithValue("@FLAGCGCPF" & I, "N")
                            oCmdBasico.Parameters.AddWithValue("@FLAGCGCPFANT" & I, "N")
                            oCmdBasico.Parameters.AddWithValue("@FLAGDEFAULT" & I, "S")
                            oCmdBasico.Parameters.AddWithValue("@FLAGESTADO" & I, "D")
                            oCmdBasico.Parameters.AddWithValue("@IDEMVA" & I, DBNull.Value)
                            oCmdBasico.Parameters.AddWithValue("@FLGPIS" & I, "S")
                            oCmdBasico.Parameters.AddWithValue("@FLGCOFINS" & I, "S")

                            sCriticaEan.AppendLine(sEanName)
                        End If
                    End If ' If _oAdo.GenericReadSql(dtOperacaoRemoto, oCmdBasico, "Especial") Then

                    ' The base and remote product updates are queued for every item, whichever
                    ' operation branch ran.
                    sCmdBasico.AppendLine(LandeZaOn.UpdateProdutoBasico(I, .sCodGrupo.ToString, True, 14))
                    sCmdBasico.AppendLine(LandeZaOn.UpdateProdutoRemoto(I, .sCodGrupo.ToString, True, 14))

                    ' Items without a matched classification row get a NULL classification code.
                    If drClass IsNot Nothing Then
                        oCmdBasico.Parameters.AddWithValue("@CODCLASSIFICACAO" & I, drClass.Item("COD_CLASSIFICACAO"))
                    Else
                        oCmdBasico.Parameters.AddWithValue("@CODCLASSIFICACAO" & I, DBNull.Value)
                    End If

                    If .sCest IsNot Nothing AndAlso .sCest.ToString.Trim <> String.Empty Then
                        oCmdBasico.Parameters.AddWithValue("@DSCCEST" & I, .sCest)
                    Else
                        oCmdBasico.Parameters.AddWithValue("@DSCCEST" & I, DBNull.Value)
                    End If

                    oCmdBasico.Parameters.AddWithValue("@CODPRODUTO" & I, .sCodProduto.Trim())
                    oCmdBasico.Parameters.AddWithValue("@FLGSTATUSREMOTO" & I, "S")
                    oCmdBasico.Parameters.AddWithValue("@DSCCLASSIFICACAO" & I, .sNcm)
                    oCmdBasico.Parameters.AddWithValue("@CODCFOP" & I, .sCFOPVenda)
                    ' An empty ICMS code is stored as NULL instead of an empty string.
                    oCmdBasico.Parameters.AddWithValue("@CODTRIBUTACAO" & I, IIf(.sIcms.ToString.Trim <> String.Empty, .sIcms.Trim(), DBNull.Value))
                    oCmdBasico.Parameters.AddWithValue("@CODSITUACAO" & I, objSTR.PadL(.sCST.ToString.Trim, 3, "0"))
                    oCmdBasico.Parameters.AddWithValue("@CODORIGEM" & I, sCodOrigem)
                    ' Val reads only the leading numeric part with "." as the decimal point, so
                    ' non-numeric text binds as 0.
                    oCmdBasico.Parameters.AddWithValue("@PERTRIBUTACAO" & I, Val(.spIcms))
                    oCmdBasico.Parameters.AddWithValue("@PERSITUACAO" & I, Val(.spIcmsST))
                    oCmdBasico.Parameters.AddWithValue("@PERREDUCAO" & I, Val(.spReducao))
                    oCmdBasico.Parameters.AddWithValue("@PERREDUCAOST" & I, Val(.spReducaoSt))
                    oCmdBasico.Parameters.AddWithValue("@PERMVA" & I, Val(.spMVAST))
                    oCmdBasico.Parameters.AddWithValue("@VLRIPI" & I, Val(.spIPI))
                    oCmdBasico.Parameters.AddWithValue("@CODPIS" & I, .sPisSaida)
                    oCmdBasico.Parameters.AddWithValue("@PERPIS" & I, .dPerPis)
                    oCmdBasico.Parameters.AddWithValue("@CODCOFINS" & I, .sCofinsSaida)
                    oCmdBasico.Parameters.AddWithValue("@PERCOFINS" & I, .dPerCofins)
                    oCmdBasico.Parameters.AddWithValue("@FLGFISCAL" & I, drEmpresa.Item("FLG_FISCAL").ToString.Trim())
                    oCmdBasico.Parameters.AddWithValue("@FLGOPERACAO" & I, "S")
                    oCmdBasico.Parameters.AddWithValue("@CODGRUPOPRODUTO" & I, .sCodGrupo)

                    ' Flushes happen at multiples of the batch size, skipping index 0. With 15,
                    ' the first flush at I = 15 carries items 0 to 15 (16 items), and each later
                    ' flush carries 15.
                    If I > 0 AndAlso I Mod Convert.ToInt32(sQtdEnvio) = 0 Then
                        _oMsg.lblMSG.Text = "Gravando Produtos " & (I + 1)
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        Application.DoEvents()

                        sMsgError &= "Gravando Produto (for)" & vbNewLine
                        oCmdBasico.CommandText = sCmdBasico.ToString

                        ' bRetorno is overwritten by each execution, so the value returned
                        ' reflects the last batch run.
                        bRetorno = _oAdo.GenericExecSqlNonQuery(oCmdBasico)
                        ' The dedup record is cleared along with the SQL, so duplicate detection
                        ' applies only within one batch.
                        sCriticaEan.Clear()
                        sCmdBasico.Clear()

                        ' The parameter collection is emptied after each flush, so the store
                        ' parameter is added back before the next item queues its statements.
                        oCmdBasico.Parameters.Clear()
                        oCmdBasico.Parameters.AddWithValue("@CODLOJA", sCodLoja)

                        Application.DoEvents()
                    End If
                End With
            Next

            ' Sends whatever was queued after the last flush; nothing runs if the final flush
            ' consumed every statement.
            If sCmdBasico.ToString <> String.Empty Then
                sMsgError &= "Gravando Produto" & vbNewLine
                oCmdBasico.CommandText = sCmdBasico.ToString
                bRetorno = _oAdo.GenericExecSqlNonQuery(oCmdBasico, , , False)
                Application.DoEvents()
            End If

        Catch ex As Exception
            ' The step trail is appended after the original message, showing how far processing
            ' got before the failure.
            Throw New Exception("Erro VerificaJson - " & vbNewLine & ex.Message & sMsgError)
        Finally
            ' The alert is closed on both success and failure.
            FechaShow(_oMsg)
        End Try

        Return bRetorno

    End Function

End Class
