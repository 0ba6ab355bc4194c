' Reads DBF tables through Conexao.ADOSeven.DBF and copies the matching records into DataTables or
' DataRows, alongside a helper that works out a tax code, rate and ICMS value for a sale line.
' Each reader follows the same sequence: set its table handles to -1, open the tables, pick an
' index tag, search with a key padded to the stored field widths, walk forward while the key
' fields still match, and close every handle that is no longer -1 in Finally. Column layouts come
' from the class's Build/Construcao helpers, and each Rows.Add must list its values in that same
' order. Errors are rethrown as a new Exception whose message is a method label followed by the
' original message.
Imports System.IO

Partial Public Class ClassCaixa
    ''' <summary>
    ''' Only vIcms is reset on every call. cTrib and pTrib are ByRef and keep the caller's values
    ''' when no branch matches, which happens when sCdsecao is neither "FF" nor empty. The "FF"
    ''' branch with an empty sGrfis also leaves pTrib as it was.
    ''' </summary>
    Public Shared Sub CalculaTrib(ByRef cTrib As String, ByRef pTrib As Decimal, ByRef vIcms As Decimal, dValLiq As Decimal, sCdsecao As String, sGrfis As String)
        Try
            vIcms = 0
            If sCdsecao = "FF" Then
                cTrib = "F"
                If sGrfis <> String.Empty Then
                    ' sGrfis is converted to a number here and divided by 100, so "1800" gives a
                    ' pTrib of 18.
                    pTrib = sGrfis / 100
                End If
            ElseIf sCdsecao = "" AndAlso sGrfis = "I" Then
                cTrib = "I"
                pTrib = 0
            ElseIf sCdsecao = "" AndAlso sGrfis = "N" Then
                cTrib = "N"
                pTrib = 0
            ElseIf sCdsecao = "" Then
                cTrib = "T"
                If sGrfis <> String.Empty Then
                    ' sGrfis carries the rate times 100, which is why the product is divided by
                    ' 10000. For example, sGrfis "1800" and dValLiq 50 give vIcms = 1800 * 50 /
                    ' 10000 = 9 and pTrib = 18.
                    vIcms = (Convert.ToDecimal(sGrfis) * dValLiq) / 10000
                    pTrib = sGrfis / 100
                End If
            End If
        Catch ex As Exception
            ' Any conversion failure, such as a non-numeric sGrfis, ends up here, and the caller
            ' sees only the message text after the "Erro CalculaTrib" label.
            Throw New Exception("Erro CalculaTrib" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one row per item line of every note issued on sDtEmis whose ST_REG is "E", enriched
    ''' with product, stock and supplier data. When the day's NTFD file for the store is missing, it
    ''' returns the table with its columns built but no rows.
    ''' </summary>
    Public Shared Function Compras(sDtEmis As String, sCodLoja As String) As DataTable
        ' The handles are declared outside Try with the value -1, so Finally closes only the
        ' tables that were actually opened, even after an early Exit Try.
        Dim iNtfd As Integer = -1
        Dim iNtf As Integer = -1
        Dim iPr1 As Integer = -1
        Dim iPr2 As Integer = -1
        Dim iPfor As Integer = -1
        Try
            Compras = New DataTable
            BuildInvoiceDetailTable(Compras)
            Dim bAchouPR1 As Boolean
            Dim bAchouNTFD As Boolean
            Dim iTamanhoPrd As Integer
            Dim iTamanhoForbas As Integer
            Dim sArquiNtfd As String = "NTFD" & sCodLoja
            ' Any .CDX file for this store's NTFD table is deleted before AbreTMP is later called
            ' on that table with its index expression.
            If File.Exists(Auxiliares.Publicas.sPathDBF & sArquiNtfd & ".CDX") Then File.Delete(Auxiliares.Publicas.sPathDBF & sArquiNtfd & ".CDX")
            ' The data file's extension comes from sDtEmis converted by _oData.ConvData, so each
            ' emission date has its own item file.
            sArquiNtfd = sArquiNtfd & "." & _oData.ConvData(sDtEmis, "T"c)
            If Not File.Exists(Auxiliares.Publicas.sPathDBF & sArquiNtfd) Then Exit Try
            ' PRDEST.dbf is read from sPathDBFE, while the other tables in this method come from
            ' sPathDBF.
            Conexao.ADOSeven.DBF.SvAbreArq(iPr1, "PR1", Auxiliares.Publicas.sPathDBF & "PRDBAS.dbf", Auxiliares.Publicas.sPathDBF, False, False, False)
            Conexao.ADOSeven.DBF.SvAbreArq(iPr2, "PR2", Auxiliares.Publicas.sPathDBFE & "PRDEST.dbf", Auxiliares.Publicas.sPathDBF, False, False, False)
            Conexao.ADOSeven.DBF.SvAbreArq(iPfor, "for", Auxiliares.Publicas.sPathDBF & "Forbas.dbf", Auxiliares.Publicas.sPathDBF, False, False, False)

            ' The three semicolon-separated index expressions become the tags ntf1, ntf2 and ntf3
            ' in that order, so "ntf2" below selects dt_emis.
            Dim bUsouNTF As Boolean = Conexao.ADOSeven.DBF.AbreTMP(iNtf, "ntf", Auxiliares.Publicas.sPathDBF & "db_notas.dbf", Auxiliares.Publicas.sPathDBF, "nr_vda+dt_emis+nr_nota;dt_emis;dt_emis+nr_nota", "ntf", "", False, True, True, True)
            bAchouNTFD = Conexao.ADOSeven.DBF.AbreTMP(iNtfd, "ntfd", Auxiliares.Publicas.sPathDBF & sArquiNtfd, Auxiliares.Publicas.sPathDBF, "Ntf_Cgc+Ntf_Nro+Ntf_Cfop", "ntfd", "", False, True, True, True)

            If bUsouNTF Then
                If bAchouNTFD Then
                    Conexao.ADOSeven.DBF.Index(iNtf, "ntf2") 'EMIS
                    Conexao.ADOSeven.DBF.Index(iPr1, "pr11")
                    Conexao.ADOSeven.DBF.Index(iPr2, "pr21") 'CD_PRD
                    Conexao.ADOSeven.DBF.Index(iPfor, "for4")
                    Conexao.ADOSeven.DBF.Index(iNtfd, "ntfd1") 'CGCPF + NRO

                    ' These lengths are used to pad the product and supplier keys so they match
                    ' the widths of the indexed fields.
                    iTamanhoPrd = Conexao.ADOSeven.DBF.LengthCampo(iPr1, "cd_prd")
                    iTamanhoForbas = Conexao.ADOSeven.DBF.LengthCampo(iPfor, "nr_cgcpf")

                    If Conexao.ADOSeven.DBF.Find(iNtf, sDtEmis, True, False) Then
                        While Not Conexao.ADOSeven.DBF.EOF(iNtf)
                            ' Find positions the cursor at sDtEmis, and this check stops the walk
                            ' at the first record with another date, so only that day's notes are
                            ' processed.
                            If Conexao.ADOSeven.DBF.FieldAsString(iNtf, "dt_emis").Trim <> sDtEmis Then Exit While

                            If Conexao.ADOSeven.DBF.FieldAsString(iNtf, "ST_REG").Trim = "E" Then
                                Dim iNtfd_Lenght As Integer
                                ' The item table is rewound and its key widths are read again for
                                ' each note before the search runs.
                                Conexao.ADOSeven.DBF.RFirst(iNtfd)
                                iNtfd_Lenght = Conexao.ADOSeven.DBF.LengthCampo(iNtfd, "Ntf_Cgc")
                                Dim iNtf_Lenght As Integer = Conexao.ADOSeven.DBF.LengthCampo(iNtfd, "Ntf_Nro")
                                Dim iNtfCfop_Lenght As Integer = Conexao.ADOSeven.DBF.LengthCampo(iNtfd, "Ntf_Cfop")

                                ' The key is the note's CGC right-padded to Ntf_Cgc's width plus
                                ' the note number left-padded to Ntf_Nro's width. Ntf_Cfop is left
                                ' out, so this is a prefix match that finds every item line of the
                                ' note whatever its CFOP. With widths 14 and 6, note "123" becomes
                                ' "   123".
                                If Conexao.ADOSeven.DBF.Find(iNtfd, Auxiliares.Publicas.objSTR.PadR(Conexao.ADOSeven.DBF.FieldAsString(iNtf, "nr_cgcpf"), iNtfd_Lenght, " "c) & Auxiliares.Publicas.objSTR.PadL(Conexao.ADOSeven.DBF.FieldAsString(iNtf, "nr_nota"), iNtf_Lenght, " "c), False, False) Then
                                    While Not Conexao.ADOSeven.DBF.EOF(iNtfd)
                                        Dim fator As Decimal = 1
                                        Dim qtuni As Decimal = 0
                                        Dim pcoun As Decimal = 0

                                        ' Because the search key is a prefix, the loop ends at the
                                        ' first item whose trimmed CGC or number differs from the
                                        ' current note.
                                        If Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_Cgc").Trim <> Conexao.ADOSeven.DBF.FieldAsString(iNtf, "nr_cgcpf").Trim OrElse Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_nro").Trim <> Conexao.ADOSeven.DBF.FieldAsString(iNtf, "nr_nota").Trim Then Exit While
                                        ' The product is looked up with an "A" prefix first and
                                        ' then with an "E" prefix, in each case using the code
                                        ' left-padded to PRDBAS's cd_prd width.
                                        bAchouPR1 = Conexao.ADOSeven.DBF.Find(iPr1, "A" & Auxiliares.Publicas.objSTR.PadL(Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "ntf_prd"), iTamanhoPrd, " "c), True, False)
                                        If Not bAchouPR1 Then bAchouPR1 = Conexao.ADOSeven.DBF.Find(iPr1, "E" & Auxiliares.Publicas.objSTR.PadL(Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "ntf_prd"), iTamanhoPrd, " "c), True, False)
                                        Dim sDsPrd, scdbarcode As String
                                        If bAchouPR1 Then
                                            sDsPrd = Conexao.ADOSeven.DBF.FieldAsString(iPr1, "ds_prd").Trim
                                            scdbarcode = Conexao.ADOSeven.DBF.FieldAsString(iPr1, "cd_eanpr").Trim
                                            ' An empty PC_CNVCP leaves the conversion factor at 1.
                                            ' A non-empty value that is not numeric makes CDec
                                            ' throw, which aborts the whole method.
                                            If Conexao.ADOSeven.DBF.FieldAsString(iPr1, "PC_CNVCP") <> String.Empty Then
                                                fator = CDec(Conexao.ADOSeven.DBF.FieldAsString(iPr1, "PC_CNVCP"))
                                            Else
                                                fator = 1
                                            End If
                                            ' The stock record is keyed on PRDBAS's own cd_prd
                                            ' rather than on the note's product code. If nothing
                                            ' is found, qtuni and pcoun stay 0.
                                            If Conexao.ADOSeven.DBF.Find(iPr2, Auxiliares.Publicas.objSTR.PadL(Conexao.ADOSeven.DBF.FieldAsString(iPr1, "cd_prd"), iTamanhoPrd, " "c), True, False) Then
                                                If Conexao.ADOSeven.DBF.FieldAsString(iPr2, "QT_EST") <> String.Empty Then qtuni = CDec(Conexao.ADOSeven.DBF.FieldAsString(iPr2, "QT_EST"))
                                                If Conexao.ADOSeven.DBF.FieldAsString(iPr2, "VL_PMU") <> String.Empty Then pcoun = CDec(Conexao.ADOSeven.DBF.FieldAsString(iPr2, "vl_pmu"))
                                            End If

                                        Else
                                            ' Unknown products still produce a row, with this
                                            ' fixed description and the note's own product code
                                            ' placed in the barcode column.
                                            sDsPrd = "Produto Não Encontrado"
                                            scdbarcode = Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "ntf_prd").Trim
                                        End If
                                        Dim sDtEntrad As String = String.Empty
                                        Dim sCdfor As String = String.Empty
                                        Dim snrcgc As String = String.Empty
                                        Dim sdsfanta As String = String.Empty
                                        ' Supplier fields stay empty when the item has no CGC or
                                        ' Forbas has no match. The trimmed CGC is left-padded to
                                        ' nr_cgcpf's width to fit the for4 tag.
                                        If Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "ntf_cgc").Trim <> String.Empty Then
                                            If Conexao.ADOSeven.DBF.Find(iPfor, Auxiliares.Publicas.objSTR.PadL(Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "ntf_cgc").Trim, iTamanhoForbas, " "c), True, False) Then
                                                sdsfanta = Conexao.ADOSeven.DBF.FieldAsString(iPfor, "DS_FANTA").Trim
                                                sCdfor = Conexao.ADOSeven.DBF.FieldAsString(iPfor, "cd_for").Trim
                                                snrcgc = Conexao.ADOSeven.DBF.FieldAsString(iPfor, "nr_cgcpf").Trim
                                            End If
                                        End If
                                        ' There are 24 item fields followed by supplier name,
                                        ' supplier code, supplier CGC, description, barcode, stock
                                        ' quantity, factor and average cost. The order must match
                                        ' the columns created by BuildInvoiceDetailTable.
                                        Compras.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_cgc").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_mod").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_ser").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_sser").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_nro").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_cfop").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_cfop1").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_prd").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_qtd").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_vlp").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_dsc").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_bas").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_sub").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_ipi").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_trb").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_des").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_unva").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_stb").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_cst").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_vlpl").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_vlicm").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_lote").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_dfab").Trim, Conexao.ADOSeven.DBF.FieldAsString(iNtfd, "Ntf_dval").Trim, sdsfanta, sCdfor, snrcgc, sDsPrd, scdbarcode, qtuni, fator, pcoun)
                                        Conexao.ADOSeven.DBF.RNext(iNtfd)
                                    End While 'Ntfd
                                End If
                            End If
                            ' The cursor advances on the note table only here, whether or not the
                            ' note was of type "E".
                            Conexao.ADOSeven.DBF.RNext(iNtf)
                        End While 'Nota
                    End If
                End If
            End If
        Catch ex As Exception
            ' The inner exception is not attached, so callers get only the message after the
            ' "Compras - " label.
            Throw New Exception("Compras - " & vbCrLf & ex.Message)
        Finally
            If iNtfd >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iNtfd)
            If iNtf >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iNtf)
            If iPr1 >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iPr1)
            If iPr2 >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iPr2)
            If iPfor >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iPfor)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first Clibas record whose cd_cli equals the code, merged with the first matching
    ''' Clidet record. It returns Nothing when either table has no match.
    ''' </summary>
    Public Shared Function DadosLoja(sCodcli As String) As DataRow

        Dim iClibas As Integer = 0
        Dim iCLidet As Integer = 0
        Dim Tabela As New DataTable
        Try
            DadosLoja = Nothing
            iClibas = -1
            iCLidet = -1
            ' VerificaPath and Iniciar run before any table is opened so that the DBF layer is set
            ' up on _sPath first.
            VerificaPath()
            Conexao.ADOSeven.DBF.Iniciar(_sPath)
            ' cd_cli is compared below without trimming, so the code is left-padded to 7
            ' characters to equal the stored value. For example, "123" becomes "    123".
            sCodcli = Auxiliares.Publicas.objSTR.PadL(sCodcli, 7, " "c)
            ContrucaoCliente(Tabela)
            ' A table is opened only when Used reports that its alias is not already in use.
            If Not Conexao.ADOSeven.DBF.Used("CBS", iClibas) Then
                Conexao.ADOSeven.DBF.SvAbreArq(iClibas, "CBS", Auxiliares.Publicas.sPathDBF & "Clibas.dbf", Auxiliares.Publicas.sPathDBF, False, False, False)
            End If
            If Not Conexao.ADOSeven.DBF.Used("CDT", iCLidet) Then
                Conexao.ADOSeven.DBF.SvAbreArq(iCLidet, "CDT", Auxiliares.Publicas.sPathDBF & "Clidet.dbf", Auxiliares.Publicas.sPathDBF, False, False, False)
            End If
            ' Both tables are scanned record by record with no index. The outer loop stops at the
            ' first Clibas match whether or not a Clidet match exists.
            If iClibas >= 0 AndAlso iCLidet >= 0 Then
                While Not Conexao.ADOSeven.DBF.EOF(iClibas)
                    If Conexao.ADOSeven.DBF.FieldAsString(iClibas, "cd_cli") = sCodcli Then
                        While Not Conexao.ADOSeven.DBF.EOF(iCLidet)
                            If Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "cd_cli") = sCodcli Then
                                ' The 25 Clibas fields come first and the Clidet fields follow, in
                                ' the column order set by ContrucaoCliente. The values are stored
                                ' untrimmed.
                                Tabela.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iClibas, "cd_bco"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "cd_cart"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "cd_cli"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "cd_sqent"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "cd_tprc"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "cd_trans"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "cd_uf"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "ds_bair"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "ds_compl"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "ds_end"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "ds_munic"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "ds_pais"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "ds_razsc"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "dt_exc"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "gr_blq"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "id_hist"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "nr_cep"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "nr_cgcpf"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "nr_doc"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "nr_doc2"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "nr_fax"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "tp_doc"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "tp_doc2"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "hr_stamp"), Conexao.ADOSeven.DBF.FieldAsString(iClibas, "st_reg"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "cd_clirel"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "cd_setor"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "cd_vend"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "ds_contt"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "ds_fanta"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "dt_nasc"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "dt_venc"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "gr_cli"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_dsc"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_blqm"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_clipr"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_corr"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_limcr"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_arqsai"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_arqent"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_acucli"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_forca"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_tkdeb"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_tksim"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "id_entr"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "nr_cel"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "nr_fone"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "nr_bkpinf"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "nr_carenc"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "pc_dsc"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "pc_cms"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "pc_acresc"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "pc_pgtdp"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "pc_encg"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "tab_pad"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "tp_cli"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "tp_pgt"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "vl_penpg"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "vl_limcr"), Conexao.ADOSeven.DBF.FieldAsString(iCLidet, "vl_entr"))
                                ' Only the first Clidet match is taken, so the table holds at most
                                ' one row.
                                Exit While
                            End If
                            Conexao.ADOSeven.DBF.RNext(iCLidet)
                        End While
                        Exit While
                    End If
                    Conexao.ADOSeven.DBF.RNext(iClibas)
                End While
            End If
            ' Callers must check for Nothing, which covers an unknown client and a client that has
            ' no detail record.
            If Tabela.Rows.Count > 0 Then
                DadosLoja = Tabela.Rows(0)
            Else
                DadosLoja = Nothing
            End If
        Catch ex As Exception
            Throw New Exception("Erro DadosLoja" & vbCrLf & ex.Message)
        Finally
            If iClibas >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iClibas)
            If iCLidet >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iCLidet)
        End Try
    End Function
    ''' <summary>
    ''' Fills the caller's table with one row for every EMPBAS record, in the order of the ctb1 tag.
    ''' ConstrucaoEmpbas is called on every invocation before any rows are added.
    ''' </summary>
    Public Shared Sub Empbas(ByRef tabela As DataTable)

        Dim iPath_Empbas As Integer
        Try
            iPath_Empbas = -1
            VerificaPath()
            ConstrucaoEmpbas(tabela)
            If Not Conexao.ADOSeven.DBF.Used("ctb", iPath_Empbas) Then
                ' EMPBAS.dbf is opened from sPathDBFE, while sPathDBF is passed as the second path
                ' argument.
                Conexao.ADOSeven.DBF.SvAbreArq(iPath_Empbas, "ctb", Auxiliares.Publicas.sPathDBFE & "EMPBAS.dbf", Auxiliares.Publicas.sPathDBF, False, False, False)
            End If

            If iPath_Empbas >= 0 Then
                Conexao.ADOSeven.DBF.Index(iPath_Empbas, "ctb1")
                While Not Conexao.ADOSeven.DBF.EOF(iPath_Empbas)
                    ' The field values are added untrimmed and positionally, so this list must
                    ' stay aligned with the columns defined by ConstrucaoEmpbas.
                    tabela.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "cd_emp"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "cd_ramo"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "dt_fatan"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "dt_fatat"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_arred"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_cdcli"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_cddep"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_cdfor"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_cdprd"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_csdc"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_csdcvl"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_pgcms"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "nr_diacx"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_dsd"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "cd_user"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_acu"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "tab_pad"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_serv"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_prdvda"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_cdorc"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_cpacli"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_conf"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_estat"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "tp_vda"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_fixmg"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_prdsm"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_estoq"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "nr_diaor"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "id_troco"), Conexao.ADOSeven.DBF.FieldAsString(iPath_Empbas, "pc_limpr"))
                    Conexao.ADOSeven.DBF.RNext(iPath_Empbas)
                End While
            End If
        Catch ex As Exception
            Throw New Exception("Erro Empbas" & vbCrLf & ex.Message)
        Finally
            If iPath_Empbas >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iPath_Empbas)
        End Try
    End Sub
    ''' <summary>
    ''' Reports whether a note exists for a sale number and date, and on success writes that note's
    ''' trimmed number to sNroNota. On failure sNroNota keeps its incoming value.
    ''' </summary>
    Public Shared Function Nota_Venda(sNroVda As String, sDtVda As String, ByRef sNroNota As String) As Boolean
        Dim iNTF As Integer

        Try
            Nota_Venda = False
            iNTF = -1
            ' The note table is opened with the same three index expressions used in Compras, so
            ' ntf1 below is nr_vda+dt_emis+nr_nota.
            If Not Conexao.ADOSeven.DBF.Used("ntf", iNTF) Then
                Conexao.ADOSeven.DBF.AbreTMP(iNTF, "ntf", Auxiliares.Publicas.sPathDBF & "db_notas.dbf", Auxiliares.Publicas.sPathDBF, "nr_vda+dt_emis+nr_nota;dt_emis;dt_emis+nr_nota", "ntf", "", False, True, True, True)
            End If

            If iNTF >= 0 Then
                Conexao.ADOSeven.DBF.Index(iNTF, "ntf1") 'Nr_vda + dt_emis + nr_nota
                Dim tamanho_nr_vda As Integer = Conexao.ADOSeven.DBF.LengthCampo(iNTF, "NR_VDA")
                Dim tamanho_nr_nota As Integer = Conexao.ADOSeven.DBF.LengthCampo(iNTF, "NR_NOTA")

                ' The key is the sale number left-padded to NR_VDA's width followed by sDtVda,
                ' which must already be in the stored dt_emis form. nr_nota is omitted, so the
                ' first note for that sale and date is the one returned. With a width of 6, sale
                ' "42" gives "    42" followed by the date.
                Nota_Venda = Conexao.ADOSeven.DBF.Find(iNTF, Auxiliares.Publicas.objSTR.PadL(sNroVda, tamanho_nr_vda, " "c) & sDtVda, False, False)
                If Nota_Venda Then
                    sNroNota = Conexao.ADOSeven.DBF.FieldAsString(iNTF, "nr_nota").Trim
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro NotaVenda" & vbCrLf & ex.Message)
        Finally
            ' Finally closes the handle held in iNTF, whether it was opened here or reported by
            ' Used.
            If iNTF >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iNTF)
        End Try
    End Function
    ''' <summary>
    ''' Looks up the same record as the Boolean overload but returns all of its fields as a
    ''' single-row DataTable.
    ''' </summary>
    Public Shared Function Nota_Venda(sNroVda As String, sDtVda As String) As DataTable
        Dim iNTF As Integer
        Try
            ' ConstrucaoNota runs only after a match, so an unknown sale returns a DataTable with
            ' no columns and no rows, not an empty table with the note layout.
            Nota_Venda = New DataTable
            iNTF = -1
            If Not Conexao.ADOSeven.DBF.Used("ntf", iNTF) Then
                Conexao.ADOSeven.DBF.AbreTMP(iNTF, "ntf", Auxiliares.Publicas.sPathDBF & "db_notas.dbf", Auxiliares.Publicas.sPathDBF, "nr_vda+dt_emis+nr_nota;dt_emis;dt_emis+nr_nota", "ntf", "", False, True, True, True)
            End If
            If iNTF >= 0 Then
                Conexao.ADOSeven.DBF.Index(iNTF, "ntf1") 'Nr_vda + dt_emis + nr_nota
                Dim tamanho_nr_vda As Integer = Conexao.ADOSeven.DBF.LengthCampo(iNTF, "NR_VDA")
                Dim tamanho_nr_nota As Integer = Conexao.ADOSeven.DBF.LengthCampo(iNTF, "NR_NOTA")
                If Conexao.ADOSeven.DBF.Find(iNTF, Auxiliares.Publicas.objSTR.PadL(sNroVda, tamanho_nr_vda, " "c) & sDtVda, False, False) Then
                    ConstrucaoNota(Nota_Venda)
                    ' The values are added untrimmed and in the column order set by
                    ' ConstrucaoNota. Only the first note found for the sale and date is included.
                    Nota_Venda.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iNTF, "nr_vda"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "dt_emis"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "nr_nota"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "cd_maq"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "qt_itens"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "vl_brt"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "vl_dsc"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "vl_liq"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "qt_prd"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "st_reg"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "nr_cgcpf"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "ds_fanta"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "ds_bair"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "ds_compl"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "ds_end"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "ds_munic"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "cd_uf"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "nr_cep"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "nr_fone"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "vl_fret"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "vl_segu"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "vl_desp"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "inf_adic1"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "inf_adic2"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "inf_adic3"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "qt_parc"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "vl_parc"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "nr_perio"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "dt_venc"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "ntf_ser"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "ntf_mod"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_razsc"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_placa"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_ufcar"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_cgcpf"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_ender"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_munic"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_dest"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_ies"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_qtde"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_espec"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_marca"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_num"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_pbrut"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_pliq"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "tr_frpc"), Conexao.ADOSeven.DBF.FieldAsString(iNTF, "ch_aces"))
                End If
            End If
        Catch ex As Exception
            ' Both overloads use the same "Erro NotaVenda" label, so a message alone does not show
            ' which overload failed.
            Throw New Exception("Erro NotaVenda" & vbCrLf & ex.Message)
        Finally
            If iNTF >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iNTF)
        End Try

    End Function
End Class
