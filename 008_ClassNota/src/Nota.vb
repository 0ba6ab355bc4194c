' Shared helpers for building invoice data and cancelling electronic invoices. Three builders
' return empty DataTable layouts for note headers, note items and note database rows. Other
' helpers look up state and municipality codes through GenericSql, read ECF serial numbers from
' encrypted per-store files, decide whether freight is charged and compute the substitution tax
' amount. Cancellation writes a command text file, runs an external process and reads its ".OK"
' reply. Before that it stores the calling window and connection type in shared fields, which are
' process-wide state visible to every caller.
Imports System.IO
Imports System.Windows.Forms
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas

Partial Public Class Nota

#Region "Variáveis de Classe"

    ''' <summary>
    ''' Instance field; the shared methods below never use it and create local GenericSql objects
    ''' instead, and the first BuscaCodUf overload shadows this name with its own local.
    ''' </summary>
    Private _oAdo As GenericSql = New GenericSql()

    ''' <summary>
    ''' Single-letter tax situation codes, visible within the assembly. Substitution uses "F"
    ''' because "S" is already taken by the Iss code.
    ''' </summary>
    Friend Const _Tributado As String = "T"
    Friend Const _Substituicao As String = "F"
    Friend Const _Nao_Tributado As String = "N"
    Friend Const _Isento As String = "I"
    Friend Const _Iss As String = "S"

#Disable Warning BC42105 ' Function 'Gerar_Nota_Invoicy' doesn't return a value on all code paths. Are you missing a 'Return' statement?
#Disable Warning BC42105 ' Function 'Gerar_Nota_Invoicy' doesn't return a value on all code paths. Are you missing a 'Return' statement?

    ''' <summary>
    ''' Shared fields are process-wide, so concurrent callers share and overwrite the same values.
    ''' </summary>
    Public Shared _bEmitiuNFe As Boolean
    Private Shared _enumTipoConexao As Auxiliares.Auxiliar.TipoConexao
    Private Shared _sValor As String = "V"
    Private Shared _oMsg As New Auxiliares.FrmShowAlert()
    Private Shared _oTela As IWin32Window
    Private Shared _exResult As Exception

    Public Shared oXMLVenda As Invoicy.Envio

    Public Shared oDiferencalST As clsDiferencalST

#End Region

    ''' <summary>
    ''' Every column is added by name only, so each is a String column. If anything fails, the
    ''' caller still receives a new table with no columns rather than Nothing.
    ''' </summary>
    Private Shared Sub Ntfc(ByRef dtNtfc As DataTable)
        Try
            dtNtfc = New DataTable()
            With dtNtfc.Columns
                .Add("ntf_cgc")
                .Add("ntf_ies")
                .Add("ntf_dat")
                .Add("ntf_uf")
                .Add("ntf_mod")
                .Add("ntf_ser")
                .Add("ntf_sser")
                .Add("ntf_nro")
                .Add("ntf_cfop")
                .Add("ntf_cfop1")
                .Add("ntf_vlt")
                .Add("ntf_bas")
                .Add("ntf_icm")
                .Add("ntf_ise")
                .Add("ntf_out")
                .Add("ntf_trb")
                .Add("ntf_sit")
                .Add("ntf_bsb")
                .Add("ntf_sub")
            End With
        Catch ex As Exception
            dtNtfc = New DataTable()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same key columns as the header table from Ntfc (ntf_cgc, ntf_mod, ntf_ser,
    ''' ntf_sser, ntf_nro, ntf_cfop, ntf_cfop1), so item rows can be related to their header.
    ''' Per-item values follow the keys. The fallback on error is an empty table, as in Ntfc.
    ''' </summary>
    Private Shared Sub Ntfd(ByRef dtNtfd As DataTable)
        Try
            dtNtfd = New DataTable()
            With dtNtfd.Columns
                .Add("ntf_cgc")
                .Add("ntf_mod")
                .Add("ntf_ser")
                .Add("ntf_sser")
                .Add("ntf_nro")
                .Add("ntf_cfop")
                .Add("ntf_cfop1")
                .Add("ntf_prd")
                .Add("ntf_qtd")
                .Add("ntf_vlp")
                .Add("ntf_dsc")
                .Add("ntf_bas")
                .Add("ntf_sub")
                .Add("ntf_ipi")
                .Add("ntf_trb")
                .Add("ntf_des")
                .Add("ntf_unva")
                .Add("ntf_stb")
                .Add("ntf_cst")
                .Add("ntf_vipi")
                .Add("ntf_vlicm")
            End With
        Catch ex As Exception
            dtNtfd = New DataTable()
        End Try
    End Sub

    ''' <summary>
    ''' Sale, customer, installment and transporter data are laid out flat in one row, ending with
    ''' ch_acess. Every column is untyped String, and a failure yields a table with no columns.
    ''' </summary>
    Private Shared Sub DbNota(ByRef dtDbNota As DataTable)
        Try
            dtDbNota = New DataTable()
            With dtDbNota.Columns
                .Add("nr_vda")
                .Add("dt_emis")
                .Add("nr_nota")
                .Add("cd_maq")
                .Add("qt_itens")
                .Add("vl_brt")
                .Add("vl_dsc")
                .Add("vl_liq")
                .Add("qt_prd")
                .Add("st_reg")
                .Add("nr_cgcpf")
                .Add("ds_fanta")
                .Add("ds_bair")
                .Add("ds_compl")
                .Add("ds_end")
                .Add("ds_munic")
                .Add("cd_uf")
                .Add("nr_cep")
                .Add("nr_fone")
                .Add("vl_fret")
                .Add("vl_segu")
                .Add("vl_desp")
                .Add("inf_adic1")
                .Add("inf_adic2")
                .Add("inf_adic3")
                .Add("qt_parc")
                .Add("vl_parc")
                .Add("nr_perio")
                .Add("dt_venc")
                .Add("ntf_ser")
                .Add("ntf_mod")
                '- Pode ter mais de um transportador !!!!!!!
                .Add("tr_razsc")
                .Add("tr_placa")
                .Add("tr_ufcar")
                .Add("tr_cgcpf")
                .Add("tr_ender")
                .Add("tr_munic")
                .Add("tr_dest")
                .Add("tr_ies")
                .Add("tr_qtde")
                .Add("tr_espec")
                .Add("tr_marca")
                .Add("tr_num")
                .Add("tr_pbrut")
                .Add("tr_pliq")
                .Add("tr_frpc")
                .Add("ch_acess")
            End With
        Catch ex As Exception
            dtDbNota = New DataTable()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when at least one serial entry was collected. The list is always replaced
    ''' by a new one, even when no files match.
    ''' </summary>
    Public Shared Function ArquivosEcfsGetSerie(ByRef lstNrSerie As List(Of String)) As Boolean
        Dim oTxt As StreamReader = Nothing, sLinha As String, sCod As String
        sLinha = String.Empty : sCod = String.Empty
        ArquivosEcfsGetSerie = False
        Try
            lstNrSerie = New List(Of String)
            ' The pattern is built from the current directory and the store code left-padded to
            ' four digits. For example, store "12" searches for ECF0012 with any three-character
            ' extension.
            Dim sFiles As String() = Directory.GetFiles(CurDir, "ECF" & sCodLoja.PadLeft(4, "0"c) & ".???")
            For Each sArquivo As String In sFiles
                oTxt = New StreamReader(New FileStream(sArquivo, FileMode.Open), True)
                sLinha = oTxt.ReadLine()
                ' The file extension becomes the ECF code, padded to three characters. For
                ' example, ECF0012.1 gives "1" and then "001".
                sCod = Path.GetExtension(sArquivo).Replace(".", "").PadLeft(3, "0"c)
                sLinha = objAUX.Cript(sLinha, "X"c) 'Descript, pois já foi criptografado
                objAUX.AjeitaPath(sLinha, ",")
                ' Only a first line with no comma, or with at least three commas, is used. The
                ' third comma-separated field is kept, and an entry such as "001 - value" is added
                ' only when that field is not blank.
                If sLinha.IndexOf(",") < 0 OrElse objSTR.Occurs(sLinha, ",") >= 3 Then
                    sLinha = objSTR.RetString(sLinha, ",", 3).Trim
                    If sLinha <> String.Empty Then lstNrSerie.Add(sCod & " - " & sLinha)
                End If
                oTxt.Close()
                oTxt = Nothing
            Next
            Return lstNrSerie IsNot Nothing AndAlso lstNrSerie.Count > 0
        Catch ex As Exception
            ' The rethrown exception carries only the message text; the original stack trace is
            ' not kept.
            Throw New Exception("Erro ArquivosEcfsGetSerie: " & vbNewLine & ex.Message)
        Finally
            ' Closes the reader if an exception interrupted the loop before the in-loop Close ran.
            If oTxt IsNot Nothing Then oTxt.Close()
        End Try
    End Function

    ''' <summary>
    ''' Uses the caller's connection. The ini fallback runs only when the query succeeds with zero
    ''' rows. If GenericReadSql returns False, the result is an empty string and no fallback is
    ''' tried.
    ''' </summary>
    Public Shared Function BuscaCodMunic(sUf As String, sCidade As String, oConexao As Object) As String
        Dim oCmdM As New Conexao.GenericCommand(), dtM As New DataTable, _oAdoM As New GenericSql
        Dim sMun As String
        Try
            sMun = String.Empty
            ' busca no banco de dados o Id Municipio do IBGE
            oCmdM.Connection = oConexao
            oCmdM.CommandText = StringConexao.PesquisaIbge(sUf, sCidade)
            If _oAdoM.GenericReadSql(dtM, oCmdM, "Cep", Nothing, True) Then
                If dtM.Rows.Count > 0 Then
                    sMun = dtM.Rows(0).Item("COD_MUNICIPIO").ToString()
                Else
                    ' Busca na tabela do Nota.ini
                    sMun = objAUX.VerificaIbge(sCidade, sUf)
                End If
            End If
            Return sMun
        Catch ex As Exception
            Throw New Exception("BuscaCodMunic - " & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Opens its own server connection through VerDadosInicial. Unlike the other overload, it
    ''' throws instead of returning empty when the state code is not found.
    ''' </summary>
    Public Shared Function BuscaCodUf(sUf As String, tpConexao As Auxiliares.Auxiliar.TipoConexao) As String
        Dim oCmd As New Conexao.GenericCommand(), _oAdo As New GenericSql
        Dim oS As New Conexao.Util.Server, dtuf As New DataTable()
        BuscaCodUf = ""
        Try
            ' A Nothing argument is treated as empty, so it fails the two-character check below.
            ' Every error is rewrapped with a "BuscaCodUf:" prefix, so callers receive a plain
            ' Exception even for this argument error.
            sUf = If(sUf, "").ToUpper.Trim
            If sUf.Length <> 2 Then
                Throw New ArgumentException("O Código da UF deve ter dois Algarismos", "sUf")
            End If

            ' Tenta Conectar ao Banco de Dados do Servidor
            If Not VerDadosInicial(Nothing, oS, oCmd.Connection, False, False, sCodLoja, False, False, False, tpConexao, False) Then
                Throw New Exception("Não Foi Possível Conectar ao Banco de Dados para Geração de Nota")
            End If

            oCmd.CommandText = ClassComando.SelecionaUF()
            With oCmd.Parameters
                .Clear()
                .AddWithValue("@UF", sUf.Trim)
            End With

            If _oAdo.GenericReadSql(dtuf, oCmd, "TB_UF", Nothing, True) Then
                If dtuf.Rows.Count > 0 Then
                    BuscaCodUf = CStr(dtuf.Rows(0).Item("COD_UF"))
                End If
            End If

            BuscaCodUf = If(BuscaCodUf, "").Trim
            If BuscaCodUf = "" Then
                Throw New Exception("Código da UF (" & sUf & "), não Localizada !")
            End If
        Catch ex As Exception
            Throw New Exception("BuscaCodUf: " & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses the connection passed in and returns an empty string when no row is found. A Nothing
    ''' sUf makes Trim throw, and that error is rewrapped with the "BuscaCodUf -" prefix.
    ''' </summary>
    Public Shared Function BuscaCodUf(sUf As String, oConexao As Object) As String
        Dim oCmdM As New Conexao.GenericCommand(), dtM As New DataTable, _oAdoM As New GenericSql
        Try
            BuscaCodUf = String.Empty

            ' busca no banco de dados o código da UF
            oCmdM.Connection = oConexao
            oCmdM.CommandText = ClassComando.SelecionaUF()
            With oCmdM.Parameters
                .Clear()
                .AddWithValue("@UF", sUf.Trim)
            End With

            If _oAdoM.GenericReadSql(dtM, oCmdM, "TB_UF", Nothing, True) Then
                If dtM.Rows.Count > 0 Then
                    BuscaCodUf = dtM.Rows(0).Item("COD_UF").ToString()
                End If
            End If
        Catch ex As Exception
            Throw New Exception("BuscaCodUf - " & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' True only when the freight value is positive and the text before " - " in the modality
    ''' converts to porcontadoDestinatario. Any exception, including a failed conversion, leaves the
    ''' result False.
    ''' </summary>
    Private Overloads Shared Function CalcularFrete(strTrans As Transportador) As Boolean
        CalcularFrete = False
        Try
            Dim sCalcula As String = ""
            If strTrans.dFreteValor > 0 AndAlso Not String.IsNullOrEmpty(strTrans.sFreteModalidade) Then
                sCalcula = objSTR.RetString(strTrans.sFreteModalidade, " - ", 1).Trim
                If sCalcula <> String.Empty Then CalcularFrete = (clsEnum.ToEnumFromString(Of enumModalidadeFrete)(sCalcula) = enumModalidadeFrete.porcontadoDestinatario)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' dvBCST, dvVlST and dPerMVA are ByRef. The caller gets back the adjusted base, the tax value
    ''' and any MVA that was read from the ini file.
    ''' </summary>
    Public Shared Sub CalcularVlST(strProd As NotaProduto,
                                   dvBCICMS As Decimal, dvICMS As Decimal, ByRef dvBCST As Decimal, dpST As Decimal, ByRef dvVlST As Decimal, Optional ByRef dPerMVA As Decimal = 0)
        Dim ssr As String = ""

        ' A zero or negative ST base falls back to the ICMS base.
        If dvBCST <= 0 Then dvBCST = dvBCICMS
        If dPerMVA <= 0 Then
            ssr = ""
            '----- Pega o percentual de MVA da Nota ST
            objINI.VarInis("Gerais", "MVA ST " + strProd.sCodSituacao, ssr, Path.Combine(CurDir, "notas.ini"), "RW")
            dPerMVA = objAUX.IXROVELStrToFloat(ssr) / 10000
        End If

        If dPerMVA > 0 Then dvBCST = dvBCST + (dvBCST * (dPerMVA / 100))
        ' The MVA-adjusted base is multiplied by the ST rate and the own ICMS is subtracted. For
        ' example, base 100, MVA 40, rate 18 and ICMS 18 give base 140, ST 25.2 and a result of
        ' 7.2. The result is zero when ICMS exceeds the ST amount.
        dvVlST = (dvBCST * (dpST / 100))
        dvVlST = Math.Max(0D, dvVlST - dvICMS)
    End Sub

    ''' <summary>
    ''' Returns True only when the process reply confirms the cancellation. All errors are logged
    ''' and swallowed, so callers see only False.
    ''' </summary>
    Public Shared Overloads Function CancelaNFeInvoicy(wTela As IWin32Window, strDadosNota As DadosNota, strEmitente As NotaCliente, strDestinatario As NotaCliente, oConexao As Object, tpConexao As Auxiliares.Auxiliar.TipoConexao) As Boolean
        Dim sp As New ShellProcesso
        CancelaNFeInvoicy = False
        Try
            _oTela = wTela
            _enumTipoConexao = tpConexao

            strDadosNota.sOperacao = "C"

            Dim ssrv As String
            Dim s As String = "c:\tempntf\"
            sp.sComando = "SHPNFE.EXE"
            ' LerIni fills the working folder and the executable command that the rest of the
            ' method depends on.
            LerIni(s, sp.sComando, "", "", "", strDadosNota.sUsuario, tpConexao, "")
            ' The header line holds nine zeros, the billing date, the user padded left to five
            ' characters, the current time and the operation letter "C".
            ssrv = "000000000" & objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO")) & objSTR.PadL(strDadosNota.sUsuario, 5, " "c) & objDATA.HorarioAtual(0) & strDadosNota.sOperacao & vbNewLine
            MontaDestEmit(ssrv, strDestinatario, strEmitente, strDadosNota.sUsuario)
            ' After the emitter and recipient block, the record "05E" is written, followed by "15"
            ' key=value lines for the invoice number and series.
            ssrv &= "05E" & vbNewLine
            ssrv &= "15nfNumero=" & strDadosNota.sNrNfe & vbNewLine
            ssrv &= "15nfSerie=" & strDadosNota.sNroSerie.Trim & vbNewLine

            sp.sComando = sp.sComando.Trim
            s = s.Trim
            Dim sIn As String
            ' The input file is named after the current user. Its path is appended to the command
            ' with no separator added here, so it becomes part of the command text passed to
            ' Executar.
            sIn = IO.Path.Combine(s, "CCI_" & sUser.Trim & ".TXT")
            sp.sComando &= sIn
            IO.File.WriteAllText(sIn, ssrv)
            Try
                Try
                    ' Wait blocks the calling thread until Executar finishes.
                    Task.Factory.StartNew(AddressOf sp.Executar).Wait()
                    ' A atual correção de erro de Nota ainda não foi publicada, por isso se faz necessário
                    ' o uso dessa espera de conclusão de processo 
                    If sp.sComando.ToUpper.IndexOf("SHPNFE") >= 0 Then EsperarProcessoTerminar(GetShortNameFile(sp.sComando))
                Catch ex As Exception
                    Throw New Exception("CancelaNFeInvoicy [ExecutarProcesso]: " & vbNewLine & sp.sComando & vbNewLine & ex.Message)
                End Try

                '--- Verifica o Retorno do SHPNFe (Após Execução do Comando)
                If IO.File.Exists(Path.ChangeExtension(sIn, ".OK")) Then
                    ' If the ".OK" file is missing, the result stays False. Otherwise it is True
                    ' only when RetornoOK returns more than 4.
                    CancelaNFeInvoicy = (RetornoOK(Path.ChangeExtension(sIn, ".OK")) > 4)
                    If CancelaNFeInvoicy Then
                        Try
                            ' A failed database update is ignored, so the cancellation is still
                            ' reported as successful.
                            UpdateNfe(strEmitente.sCodCliente, strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, "C", oConexao, tpConexao)
                        Catch ex As Exception
                        End Try
                    End If
                End If

            Catch ex As Exception
                clsInvoicy.CriaLog(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " [CancelaNFeInvoicy] (Shell): " & vbNewLine & sp.sComando & vbNewLine & ex.Message & vbNewLine, "ERR")
            Finally
                ' Both files are always deleted, so a later call for the same user cannot read a
                ' stale ".OK" reply.
                If File.Exists(sIn) Then File.Delete(sIn)
                If File.Exists(Path.ChangeExtension(sIn, ".OK")) Then File.Delete(Path.ChangeExtension(sIn, ".OK"))
            End Try
        Catch ex As Exception
            clsInvoicy.CriaLog(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " [CancelaNFeInvoicy]: " & vbNewLine & ex.Message & vbNewLine, "ERR")
        End Try
    End Function
End Class
