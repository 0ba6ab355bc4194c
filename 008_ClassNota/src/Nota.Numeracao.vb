' Builds invoice data for the Nota class: SQL text that records an item's stock and lot movement,
' "15"-prefixed key=value lines appended to a text buffer for the carrier and IBGE codes, NF-e
' number reservation, and a card-brand code. Both SQL builders take a 1-based item index into
' oNFe.det and match that item to the caller's NotaProduto list, first by barcode and then by
' product code. Calls to ExecuteSQL and ExecuteSQLRead that fail are followed by a check of the
' shared _exResult, which is rethrown when set. Every failure is rethrown as a plain Exception
' whose message starts with the method name.
Imports System.Data.SqlClient
Imports Conexao
Imports ClassNota.NotaTemplate
Imports Almevik

Partial Public Class Nota

#Region "Gera Fragmentos de SQL"

    ''' <summary>
    ''' Appends the stock-movement insert template and fills its parameters one by one through
    ''' Parametro. Values come from the NF-e item where the XML carries them and from the matched
    ''' NotaProduto otherwise, with fixed defaults when no product matches: purchase value 0,
    ''' codtrib "T", flgcontrole "N" and packaging 1.
    ''' </summary>
    Private Shared Function MontaSQLItensProduto(iDet As Integer, oNFe As Invoicy.Envio, strProduto As List(Of NotaProduto)) As String

        Dim sSql As String = ""
        Dim sCodBarra As String
        Dim linha As Invoicy.EnvioDetItem
        Try

            ' iDet is 1-based. Passing 0, or a number above the item count, raises an index error
            ' that the Catch rewraps.
            linha = oNFe.det(iDet - 1)
            Dim iReg As Integer = -1

            sCodBarra = If(linha.prod.cEAN, "").Trim

            ' A barcode that is present but absent from strProduto still leaves iReg at -1, so the
            ' product-code search below acts as the fallback. An item with no barcode uses cProd
            ' as the code stored in codproduto.
            If sCodBarra <> "" Then
                iReg = strProduto.FindIndex(Function(ByVal s As NotaProduto) s.sCodBarra = sCodBarra)
            Else
                sCodBarra = If(linha.prod.cProd, "").Trim
            End If

            If iReg = -1 Then
                iReg = strProduto.FindIndex(Function(ByVal s As NotaProduto) s.sCodProduto = linha.prod.cProd)
            End If

            sSql = sSql & ClassComando.InsertMovimentacaoEstoqueProduto()

            '   DADOS DO PRODUTO NA NOTA / PREÇO E FISCAIS
            sSql = sSql.Parametro("vlrcompra", If(iReg > -1, strProduto(iReg).dVlrCpa, 0))
            sSql = sSql.Parametro("nrolote", (If(iReg > -1, (ReturnNullIfEmpty(strProduto(iReg).sNroLote)), Nothing)))
            sSql = sSql.Parametro("lotedtfab", (If(iReg > -1, (ReturnNullIfEmpty(strProduto(iReg).sDtFab)), Nothing)))
            sSql = sSql.Parametro("lotedtvenc", (If(iReg > -1, (ReturnNullIfEmpty(strProduto(iReg).sDtVal)), Nothing)))

            sSql = sSql.Parametro("cfop", linha.prod.CFOP)
            sSql = sSql.Parametro("qtdpedido", linha.prod.qCOM)
            sSql = sSql.Parametro("vlritem", linha.prod.vUnCom)
            sSql = sSql.Parametro("vlrdesctotal", linha.prod.vDesc)

            sSql = sSql.Parametro("vlrsubstituicao", linha.imposto.ICMS.vICMSST_icms)

            sSql = sSql.Parametro("vlripi", If(iReg > -1, strProduto(iReg).dVlrIpi, 0))
            sSql = sSql.Parametro("pertrib", linha.imposto.ICMS.pICMS)

            ' These defaults only apply when neither the barcode nor cProd matched an entry in
            ' strProduto.
            sSql = sSql.Parametro("codtrib", If(iReg > -1, strProduto(iReg).sTributado, "T"))
            sSql = sSql.Parametro("dscproduto", linha.prod.xProd)
            sSql = sSql.Parametro("coduni", linha.prod.uCOM)

            ' The CST enum is turned into its XML attribute name and left-padded to three
            ' characters, so a two-character name such as "60" is stored as "060".
            sSql = sSql.Parametro("codsit", Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(linha.imposto.ICMS.CST).Trim.PadLeft(3, "0"c))

            ' The net value is the gross item value minus the item discount, rounded to 2 places.
            ' For example, vProd 150.40 with vDesc 10.15 gives 140.25.
            sSql = sSql.Parametro("vlrliquido", Math.Round(linha.prod.vProd - linha.prod.vDesc, 2))
            sSql = sSql.Parametro("vlricms", linha.imposto.ICMS.vICMS_icms)

            sSql = sSql.Parametro("ideseq", iDet)

            ' The subquery reads the current stock row under UPDLOCK. In SQL Server that lock is
            ' held until the surrounding transaction ends, so the before and after quantities are
            ' read from a row no one else can change meanwhile.
            sSql = sSql.Parametro("qtdestoqueanterior", "(select qta_estoque from tb_produto_estoque with (updlock) where cod_loja = @codloja and cod_produto = @codproduto)", True)
            ' For an entry (tpNf Entrada) the quantity is added, and for anything else it is
            ' subtracted. The decimal comma becomes a dot so the number is a valid SQL literal:
            ' 2,5 units on an exit yields "(select ...) - 2.5".
            sSql = sSql.Parametro("qtdestoquefinalidade", "(select qta_estoque from tb_produto_estoque with (updlock) where cod_loja = @codloja and cod_produto = @codproduto)" & If(oNFe.ide.tpNf = Invoicy.EnvioIdeTpNf.Entrada, " + ", " - ") & linha.prod.qCOM.ToString.Replace(",", "."), True)

            sSql = sSql.Parametro("vlrpmu", If(iReg > -1, strProduto(iReg).dVlPmc, 0))
            sSql = sSql.Parametro("flgcontrole", If(iReg > -1, strProduto(iReg).sControle, "N"))

            sSql = sSql.Parametro("persituacao", linha.imposto.ICMS.pICMSST)
            sSql = sSql.Parametro("dscclassif", linha.prod.NCM)
            sSql = sSql.Parametro("codmva", "")
            sSql = sSql.Parametro("codcofins", If(iReg > -1, strProduto(iReg).sCdCofins, ""))
            sSql = sSql.Parametro("flgcofins", If(oNFe.ide.tpNf = Invoicy.EnvioIdeTpNf.Entrada, "E", "S"))
            sSql = sSql.Parametro("codpis", If(iReg > -1, strProduto(iReg).sCdPis, ""))
            sSql = sSql.Parametro("flgpis", If(oNFe.ide.tpNf = Invoicy.EnvioIdeTpNf.Entrada, "E", "S"))

            sSql = sSql.Parametro("qtdemb", If(iReg > -1, strProduto(iReg).dEmbalagem, 1))
            sSql = sSql.Parametro("vlrdespesas", linha.prod.vOutro_item)
            sSql = sSql.Parametro("vlrbaseret", linha.imposto.ICMS.vBCSTRet)
            sSql = sSql.Parametro("vlrbasest", linha.imposto.ICMS.vBCST)

            sSql = sSql.Parametro("vlrbase", linha.imposto.ICMS.vBC)

            ' The code written here is the barcode, or cProd when the item has no barcode. It is
            ' not necessarily the sCodProduto of the matched list entry.
            sSql = sSql.Parametro("codproduto", sCodBarra)

        Catch ex As Exception
            Throw New Exception("MontaSQLItensProduto: " & ex.Message)
        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Builds the lot-movement statement for the same item with the same product matching. The
    ''' template has separate insert and update status expressions, and the quantity comes from the
    ''' item's first Rastro entry.
    ''' </summary>
    Private Shared Function MontaSQLLoteProduto(iDet As Integer, oNFe As Invoicy.Envio, strProduto As List(Of NotaProduto)) As String

        Dim sSql As String = ""
        Dim sCodBarra As String
        Dim linha As Invoicy.EnvioDetItem
        Try

            linha = oNFe.det(iDet - 1)
            Dim iReg As Integer = -1

            sCodBarra = If(linha.prod.cEAN, "").Trim

            If sCodBarra <> "" Then
                iReg = strProduto.FindIndex(Function(ByVal s As NotaProduto) s.sCodBarra = sCodBarra)
            Else
                sCodBarra = If(linha.prod.cProd, "").Trim
            End If

            If iReg = -1 Then
                iReg = strProduto.FindIndex(Function(ByVal s As NotaProduto) s.sCodProduto = linha.prod.cProd)
            End If

            sSql = sSql & ClassComando.InsertMovimentacaoLoteProduto()

            sSql = sSql.Parametro("nrolote", If(iReg > -1, (ReturnNullIfEmpty(strProduto(iReg).sNroLote)), Nothing))

            ' A non-blank manufacture or expiry date gets " 00:00:00" appended to form a date-time
            ' literal. A blank one is passed as empty and reaches the statement as Nothing.
            sSql = sSql.Parametro("lotedtfab", If(iReg > -1, (ReturnNullIfEmpty(If(String.IsNullOrWhiteSpace(strProduto(iReg).sDtFab), "", strProduto(iReg).sDtFab & " 00:00:00"))), Nothing))
            sSql = sSql.Parametro("lotedtvenc", If(iReg > -1, (ReturnNullIfEmpty(If(String.IsNullOrWhiteSpace(strProduto(iReg).sDtVal), "", strProduto(iReg).sDtVal & " 00:00:00"))), Nothing))

            ' On insert, an entry marks the lot 'A' when the moved quantity is positive and 'E'
            ' otherwise, while an exit always starts the lot as 'E'.
            sSql = sSql.Parametro("statuslotefinalidade_i", If(oNFe.ide.tpNf = Invoicy.EnvioIdeTpNf.Entrada, "(CASE WHEN @qtdpedido > 0 THEN 'A' ELSE 'E' END)", "'E'"), True, True)
            ' On update, the status follows the resulting lot balance. For example, QTA_LOTE 5
            ' with an exit of 5 gives 5 - 5 = 0, so the lot becomes 'E'.
            sSql = sSql.Parametro("statuslotefinalidade_u", "(CASE WHEN QTA_LOTE" & If(oNFe.ide.tpNf = Invoicy.EnvioIdeTpNf.Entrada, " + ", " - ") & "@qtdpedido > 0 THEN 'A' ELSE 'E' END)", True, True)

            sSql = sSql.Parametro("qtaestoquefinalidade", "QTA_LOTE" & If(oNFe.ide.tpNf = Invoicy.EnvioIdeTpNf.Entrada, " + ", " - ") & "@qtdpedido", True)
            ' Only Rastro(0) is read. An item without any Rastro entry throws here, and the error
            ' surfaces as a MontaSQLLoteProduto exception.
            sSql = sSql.Parametro("qtdpedido", linha.prod.Rastro(0).qLote)
            sSql = sSql.Parametro("codproduto", sCodBarra)

        Catch ex As Exception
            Throw New Exception("MontaSQLLoteProduto: " & ex.Message)
        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Appends one "15TRA" line per carrier field that has a value, each ending in CRLF. Blank or
    ''' zero fields add no line at all rather than an empty key, so the reader must treat a missing
    ''' key as absent data.
    ''' </summary>
    Private Shared Sub MontaTransportadora(ByRef sArquivo As String, strTrans As Transportador)
        Try

            If strTrans.sRazao IsNot Nothing AndAlso strTrans.sRazao <> String.Empty Then
                sArquivo &= "15TRARAZAOSOCIAL=" & strTrans.sRazao.ToString & vbCrLf
            End If
            If strTrans.sCnpj IsNot Nothing AndAlso strTrans.sCnpj <> String.Empty Then
                sArquivo &= "15TRACNPJ=" & strTrans.sCnpj.ToString & vbCrLf
            End If
            If strTrans.sInscricao IsNot Nothing AndAlso strTrans.sInscricao <> String.Empty Then
                sArquivo &= "15TRAINSCRICAO=" & strTrans.sInscricao.ToString & vbCrLf
            End If
            If strTrans.sEndereco IsNot Nothing AndAlso strTrans.sEndereco <> String.Empty Then
                sArquivo &= "15TRAENDERECO=" & strTrans.sEndereco.ToString & vbCrLf
            End If
            If strTrans.sMunicipio IsNot Nothing AndAlso strTrans.sMunicipio <> String.Empty Then
                sArquivo &= "15TRAMUNICIPIO=" & strTrans.sMunicipio.ToString & vbCrLf
            End If
            If strTrans.sUf IsNot Nothing AndAlso strTrans.sUf <> String.Empty Then
                sArquivo &= "15TRAUFDESTINO=" & strTrans.sUf.ToString & vbCrLf
            End If
            If strTrans.strTranspVeiculo.sPlaca IsNot Nothing AndAlso strTrans.strTranspVeiculo.sPlaca.ToString() <> String.Empty Then
                sArquivo &= "15TRAPLACAVEICULO=" & strTrans.strTranspVeiculo.sPlaca.ToString & vbCrLf
            End If
            If strTrans.strTranspVeiculo.sUF IsNot Nothing AndAlso strTrans.strTranspVeiculo.sUF.ToString() <> String.Empty Then
                sArquivo &= "15TRAUFVEICULO=" & strTrans.strTranspVeiculo.sUF.ToString & vbCrLf
            End If
            ' The quantity line is written only when IXROVELStrToInt64 of the text is non-zero,
            ' and it is formatted with 0 decimals.
            If strTrans.strTranspVolume.sQuantidade IsNot Nothing AndAlso Auxiliares.Publicas.objAUX.IXROVELStrToInt64(strTrans.strTranspVolume.sQuantidade.ToString) <> 0 Then
                sArquivo &= "15TRAQUANTIDADE=" & Auxiliares.Publicas.objAUX.FormatDec(strTrans.strTranspVolume.sQuantidade, 0) & vbCrLf
            End If
            If strTrans.strTranspVeiculo.srNTC IsNot Nothing AndAlso strTrans.strTranspVeiculo.srNTC <> String.Empty Then
                sArquivo &= "15TRAANTT=" & strTrans.strTranspVeiculo.srNTC & vbCrLf
            End If
            If strTrans.strTranspVolume.sEspecie IsNot Nothing AndAlso strTrans.strTranspVolume.sEspecie.ToString() <> String.Empty Then
                sArquivo &= "15TRAESPECIE=" & strTrans.strTranspVolume.sEspecie.ToString & vbCrLf
            End If
            If strTrans.strTranspVolume.sMarca IsNot Nothing AndAlso strTrans.strTranspVolume.sMarca.ToString() <> String.Empty Then
                sArquivo &= "15TRAMARCA=" & strTrans.strTranspVolume.sMarca.ToString & vbCrLf
            End If
            If strTrans.strTranspVolume.sNumero IsNot Nothing AndAlso strTrans.strTranspVolume.sNumero.ToString() <> String.Empty Then
                sArquivo &= "15TRANUMERO=" & strTrans.strTranspVolume.sNumero.ToString & vbCrLf
            End If
            If strTrans.strTranspVolume.dPesoBruto > 0 Then
                ' The weights are formatted with 3 decimals and then stripped of both comma and
                ' dot, leaving digits only. The reader must reapply the three implied decimals,
                ' and freight below works the same way with two.
                sArquivo &= "15TRAPESOBRUTO=" & Auxiliares.Publicas.objAUX.FormatDec(strTrans.strTranspVolume.dPesoBruto.ToString(), 3).Replace(",", "").Replace(".", "") & vbCrLf
            End If
            If strTrans.strTranspVolume.dPesoLiquido > 0 Then
                sArquivo &= "15TRAPESOLIQUIDO=" & Auxiliares.Publicas.objAUX.FormatDec(CStr(strTrans.strTranspVolume.dPesoLiquido), 3).Replace(",", "").Replace(".", "") & vbCrLf
            End If
            If strTrans.dFreteValor > 0 Then
                sArquivo &= "15TRAValorFrete=" & Auxiliares.Publicas.objAUX.FormatDec(strTrans.dFreteValor.ToString().ToString(), 2).Replace(",", "").Replace(".", "") & vbCrLf
            End If
            If strTrans.sDadosAdicionais IsNot Nothing AndAlso strTrans.sDadosAdicionais.ToString() <> String.Empty Then
                ' CR characters are dropped and LF becomes a space, so multi-line notes stay on
                ' the single line that the CRLF-separated format requires.
                sArquivo &= "15TRADADOSADIC1=" & strTrans.sDadosAdicionais.ToString().Replace(vbCr, "").Replace(vbLf, " ") & vbCrLf
            End If

            If strTrans.sFreteModalidade IsNot Nothing AndAlso strTrans.sFreteModalidade.ToString() <> String.Empty Then
                sArquivo &= "15TRAFretePorConta=" & strTrans.sFreteModalidade.ToString & vbCrLf
            End If

        Catch ex As Exception
            Throw New Exception("Erro MontarTransportadora" & vbCrLf & ex.Message)
        End Try
    End Sub

#End Region

#Region "29.NOTA - BUSCA NRO.NOTA"

    ''' <summary>
    ''' With sNfe empty, it asks the database for the next number and returns NRO_NFE from the first
    ''' row. Otherwise it inserts the given externally authorised number and returns it.
    ''' </summary>
    Friend Shared Function GetnNFe(sCodloja As String, sNroSerie As String, sNroModelo As String,
                           oConexao As Object, eOnline As Auxiliares.Auxiliar.TipoConexao, sStsNfe As String, Optional sNfe As String = "") As String

        Dim dt As New DataTable
        Dim comando As New GenericCommand

        GetnNFe = String.Empty

        Try

            comando.Connection = oConexao

            ' An empty sCodloja skips all work and returns an empty string without raising an
            ' error.
            If sCodloja <> String.Empty Then

                ' Nothing is normalised to an empty string so that every parameter is bound with a
                ' value.
                If sStsNfe Is Nothing Then sStsNfe = String.Empty
                If sNroSerie Is Nothing Then sNroSerie = String.Empty
                If sNroModelo Is Nothing Then sNroModelo = String.Empty

                With comando.Parameters
                    .AddWithValue("@CODLOJA", sCodloja)
                    .AddWithValue("@STSNFE", sStsNfe)
                    .AddWithValue("@NROSERIE", sNroSerie)
                    .AddWithValue("@NROMODELO", sNroModelo)
                    .AddWithValue("@CODUSUARIOSISTEMA", ProPublicas.sUser)
                End With

                If sNfe = String.Empty Then

                    comando.CommandText = ClassComando.PegaNroNfe()

                    If ExecuteSQLRead(dt, comando, "Nfe", eOnline) _
                       AndAlso dt.Rows.Count > 0 Then

                        GetnNFe = dt.Rows(0)("NRO_NFE").ToString
                    Else
                        ' When the read fails without setting _exResult, or returns no rows, the
                        ' empty-result check below raises the generic error instead.
                        If _exResult IsNot Nothing Then Throw _exResult
                    End If

                Else
                    'Grava Nfe Autorizada Externa
                    comando.CommandText = ClassComando.InsertNfe(sNfe)
                    If ExecuteSQL(comando, eOnline) Then
                        GetnNFe = sNfe

                    Else
                        If _exResult IsNot Nothing Then Throw _exResult
                    End If
                End If

                ' Any path that ends with no number, such as an empty NRO_NFE value, becomes an
                ' error, so the caller never receives a blank number from a store that was given.
                If GetnNFe.Trim = String.Empty Then Throw New Exception("GetnNFe - Não Foi Possível Gerar Número de Nota.")
            End If

        Catch ex As Exception
            Throw New Exception("Erro GetnNFe: " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' The form GravarNFeAdmExt calls for a number not yet in TB_NFE: records sNfe with its status
    ''' sStsNfe on a connection of type eOnline, as GetnNFe above records an externally authorised
    ''' number, and tells whether it was recorded. sAux is not read.
    ''' </summary>
    Friend Shared Function GetnNFe(sCodloja As String, sNroSerie As String, sNroModelo As String, eOnline As Auxiliares.Auxiliar.TipoConexao,
                                   sStsNfe As String, sNfe As String, sAux As String) As Boolean
        ' Passes no connection. The result is True only when the number is echoed back. An empty
        ' sCodloja returns False, and database failures throw instead of returning False.
        Return GetnNFe(sCodloja, sNroSerie, sNroModelo, Nothing, eOnline, sStsNfe, sNfe) = sNfe
    End Function

    ''' <summary>
    ''' Inserts one TB_NFE row per number from sNroNota through sNroNotaFinal inclusive, all with
    ''' the same status, series and model.
    ''' </summary>
    Friend Shared Function NFe_Range(sStsNfe As String, sCodLoja As String, strDadosNFe As DadosNota,
                                     oConexao As Object, eOnline As Auxiliares.Auxiliar.TipoConexao) As Boolean

        Dim comando As New GenericCommand
        NFe_Range = False

        Try

            comando.Connection = oConexao

            With strDadosNFe

                ' A missing or blank final number collapses the range to the single number
                ' sNroNota.
                .sNroNotaFinal = If(.sNroNotaFinal, "").Trim
                If .sNroNotaFinal.Trim = String.Empty Then .sNroNotaFinal = .sNroNota

                ' Both bounds must parse as Long. Text that is not numeric throws, and the error
                ' is rewrapped as "Erro NFe_Range".
                Dim iNroInicial As Long = Long.Parse(.sNroNota),
                    iNroFinal As Long = Long.Parse(.sNroNotaFinal)

                ' For example, 100 to 103 inserts four rows. A final number below the initial one
                ' runs no iteration and returns False.
                For iNro As Long = iNroInicial To iNroFinal

                    comando.CommandText = ClassComando.InsertNfe()

                    With comando.Parameters
                        ' The same command object is reused on every pass, so the parameters are
                        ' cleared before each number is bound again.
                        .Clear()
                        .AddWithValue("@CODLOJA", sCodLoja)
                        .AddWithValue("@NRONFE", iNro.ToString)
                        .AddWithValue("@STSNFE", sStsNfe)
                        .AddWithValue("@CODUSUARIOSISTEMA", ProPublicas.sUser)
                        .AddWithValue("@NROSERIE", strDadosNFe.sNroSerie)
                        .AddWithValue("@NROMODELO", strDadosNFe.sNroModelo)
                    End With

                    ' The return value reflects only the last insert, because each pass overwrites
                    ' it.
                    NFe_Range = ExecuteSQL(comando, _enumTipoConexao)

                    If _exResult IsNot Nothing Then Throw _exResult

                Next

            End With

        Catch ex As Exception
            Throw New Exception("Erro NFe_Range" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Reads the number-manager rows of the current store with status "A". It returns True with
    ''' drGNFe set when any row has a cod_nfe other than "G", and returns False with drGNFe left as
    ''' Nothing when there is none.
    ''' </summary>
    Public Shared Function NFeExterno(ocomando As GenericCommand, ByRef drGNFe As DataRow) As Boolean

        Dim _igenericSql As New ADOSeven.GenericSql
        Dim dtGNFe As DataTable

        NFeExterno = False
        drGNFe = Nothing

        Try

            ocomando.CommandText = StringConexao.SelectGerenciadorNFe("S;")

            With ocomando.Parameters
                .Clear()
                .AddWithValue("@codloja", Almevik.ProPublicas.sCodLoja)
                .AddWithValue("@statusnfe", "A")
            End With

            dtGNFe = New DataTable
            If _igenericSql.GenericReadSql(dtGNFe, ocomando, "TB_NFE_CAD") _
                AndAlso dtGNFe.Rows.Count > 0 Then
                ' The loop does not stop at the first match, so when several rows qualify, drGNFe
                ' ends up as the last of them.
                For Each dr As DataRow In dtGNFe.Rows

                    'Se Numero Foi Digitado Manualmente Gerenciador NFe é Ignorado e usa definição local.
                    If dr("cod_nfe").ToString <> "G" Then
                        NFeExterno = True
                        drGNFe = dr
                    End If

                Next
            End If


        Catch ex As Exception
            Throw New Exception("Erro NFeExterno" & vbCrLf & ex.Message)

        End Try

    End Function

#End Region

#Region "23.RETORNA DADOS IBGE CLIENTE / LOJA"

    ''' <summary>
    ''' Looks up the IBGE codes of the UF and municipality of either the client or the store, chosen
    ''' by bCliente, and appends two lines such as "15ibgeCLIENTEUF=" and "15ibgeCLIENTECIDADE=". It
    ''' returns True or throws.
    ''' </summary>
    Public Shared Function PreencheDadosIbge(wTela As System.Windows.Forms.IWin32Window, ByRef sArquivo As String, sLoja As String,
                                             strIbge As NotaCliente, bCliente As Boolean, oConexao As Object) As Boolean

        Dim sDados As New String(String.Empty)
        Dim scMunic As New String(String.Empty)
        Dim scUF As New String(String.Empty)

        Try

            PreencheDadosIbge = False

            'VERIFICA QUAL MUNICIPIO SERA PEGO O CODIGO
            sDados = If(bCliente, "Cliente", "Loja")

            If strIbge.sUF Is Nothing OrElse Trim(strIbge.sUF) = String.Empty Then Throw New Exception("Não Existe UF Cadastrada Para " & sDados & " !")

            If strIbge.sMunicipio Is Nothing OrElse strIbge.sMunicipio.TRIM = String.Empty Then Throw New Exception("Não Existe Município Cadastrada Para " & sDados & " !")

            scMunic = String.Empty

            ' A CEP is required even though it is not used in the lookup. VB Trim turns Nothing
            ' into an empty string, so a missing CEP raises the CEP message rather than a null
            ' error.
            If Trim(strIbge.sNroCep) <> String.Empty Then

                scMunic = BuscaCodMunic(strIbge.sUF.trim, strIbge.sMunicipio.trim, oConexao)

                scUF = BuscaCodUf(Trim(strIbge.sUF), oConexao)

                If scMunic <> String.Empty Then

                    sArquivo = sArquivo & "15ibge" & sDados.ToUpper & "UF=" & scUF & vbCrLf
                    sArquivo = sArquivo & "15ibge" & sDados.ToUpper & "CIDADE=" & scMunic & vbCrLf
                Else
                    Throw New Exception("Não Existe Código IBGE Cadastrado Para o Município-" & sDados & " [" & strIbge.sMunicipio.trim & "-" & strIbge.sUF.trim & "] !")
                End If
            Else
                Throw New Exception("Não Existe Número De Cep Cadastrado Para " & sDados & " !")
            End If

            ' This check runs after both lines have been appended, so on this error the ByRef
            ' sArquivo already holds them with an empty UF value.
            If scUF = String.Empty Then Throw New Exception("Não Existe Código IBGE Cadastrado Para UF-" & sDados & " [" & strIbge.sUF & "] !")

            PreencheDadosIbge = True

        Catch ex As Exception
            Throw New Exception("PreencheDadosIbge" & vbCrLf & ex.Message)
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Maps a free-text card brand to its two-digit code by case-insensitive substring tests in a
    ''' fixed order, where the first hit wins. "Visa Electron" gives "01", and "Maestro" gives "02".
    ''' </summary>
    Public Shared Function RetCodBandeiraCANFe(sNomeBandeira As String) As String

        'Código da bandeira do cartão de crédito e/ou débito: 
        '01=Visa; 02=MasterCard; 03=American Express; 04=Sorocred; 05=Diners Club; 06=Elo; 07=Hipercard; 08=Aura; 09=Cabal; 99=Outros

        RetCodBandeiraCANFe = 99

        Try
            If Not String.IsNullOrEmpty(sNomeBandeira) Then
                sNomeBandeira = sNomeBandeira.ToLower().Trim()
                If sNomeBandeira.IndexOf("visa") <> -1 Then
                    RetCodBandeiraCANFe = 1
                ElseIf sNomeBandeira.IndexOf("master") <> -1 OrElse sNomeBandeira.IndexOf("maestro") <> -1 Then
                    RetCodBandeiraCANFe = 2
                ElseIf sNomeBandeira.IndexOf("americ") <> -1 OrElse sNomeBandeira.IndexOf("amex") <> -1 Then
                    RetCodBandeiraCANFe = 3
                ElseIf sNomeBandeira.IndexOf("soroc") <> -1 Then
                    RetCodBandeiraCANFe = 4
                ElseIf sNomeBandeira.IndexOf("dinn") <> -1 OrElse sNomeBandeira.IndexOf("diner") <> -1 Then
                    RetCodBandeiraCANFe = 5
                ElseIf sNomeBandeira.IndexOf("elo") <> -1 Then
                    RetCodBandeiraCANFe = 6
                ElseIf sNomeBandeira.IndexOf("hiper") <> -1 Then
                    RetCodBandeiraCANFe = 7
                ElseIf sNomeBandeira.IndexOf("aura") <> -1 Then
                    RetCodBandeiraCANFe = 8
                ElseIf sNomeBandeira.IndexOf("cabal") <> -1 Then
                    RetCodBandeiraCANFe = 9
                End If
                ' The padding turns a single-digit code into two characters, so 6 becomes "06". An
                ' unmatched name keeps "99", and a null or empty name returns "99" without
                ' reaching this line.
                RetCodBandeiraCANFe = RetCodBandeiraCANFe.PadLeft(2, "0"c)
            End If
        Catch ex As Exception
        End Try

    End Function

End Class
