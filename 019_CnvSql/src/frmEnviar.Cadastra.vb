' Builds the text for inserting financial entries, sale items, titles, title-to-sale links and
' sales with their payments, and loads postal codes. Each Cadastra function takes one source
' DataRow, normalises some of its codes, and returns the string built by CommandCnvsql.
' CadastraVda joins several such strings into one. The functions share the form's oComando and
' _sqlAdapter for lookups, drEmpresa for COD_LOJA and DTA_FATURAMENTO, oData for date conversion
' and ClassDbf for lookups that return DataTables. CadastraTit needs its ByRef iSaldo counter
' carried across calls so that successive SALDO rows get consecutive numbers.
Imports Auxiliares.Publicas

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns String.Empty without calling InsertFinanceiro when drFin is Nothing or nr_tit is
    ''' blank. Otherwise it returns the string built from the row, with sTpSrv, sTpPgt and sCodBco
    ''' derived below.
    ''' </summary>
    Public Shared Function CadastraFinanceiro(drFin As DataRow) As String
        Dim sCodBco As String = Nothing
        Dim sTpSrv As String = Nothing
        Dim sTpPgt As String = Nothing

        Try

            ' Set before any Exit Try, so every early exit returns an empty string rather than
            ' Nothing.
            CadastraFinanceiro = String.Empty

            If drFin Is Nothing Then Exit Try

            With drFin


                ' Apostrophes are removed before the blank test, so a title made only of quotes
                ' and spaces is skipped. The same removal is applied when nr_tit is passed on
                ' below.
                If .Item("nr_tit").ToString.Trim.Replace("'", "") = String.Empty Then Exit Try

                'conta
                'CA =  á receber
                'CH = á pagar
                'CR = receber
                'CT = Contas a Pagar

                If .Item("tp_serv").ToString.Trim = "CA" Then
                    sTpSrv = "A"
                ElseIf .Item("tp_serv").ToString.Trim = "CH" Then
                    sTpSrv = "H"
                Else
                    ' Any tp_serv other than CA or CH, including a blank one, maps to F. For
                    ' example, "CA" gives "A" and "CR" gives "F".
                    sTpSrv = "F"
                End If

                'tipo_pagamento
                'B = Boleto
                'Q = Quitado
                'PAGAMENTO TRATAMENTO DE DADO
                If .Item("tp_pgt").ToString.Trim.ToUpper = "Q" Then
                    ' The comparison is on the upper-cased value, so "q" also gives "Q". "B" is
                    ' stored as "X", and anything else starts as open, "A".
                    sTpPgt = "Q"
                ElseIf .Item("tp_pgt").ToString.Trim.ToUpper = "B" Then
                    sTpPgt = "X"
                Else
                    sTpPgt = "A"
                End If

                ' An open ("A") entry whose due date is on or before the store's DTA_FATURAMENTO
                ' becomes paid ("Q"). For example, tp_pgt blank and a due date before the billing
                ' date give sTpPgt "Q".
                If .Item("DT_VENC").ToString.Trim <> String.Empty Then
                    ' The column may hold a real Date or a text date. Each form goes through its
                    ' own oData conversion before it is compared with the billing date.
                    If .Item("DT_VENC").GetType = GetType(Date) Then
                        If oData.DToDT(CDate(.Item("dt_venc").ToString.Trim)) <= drEmpresa.Item("DTA_FATURAMENTO") Then
                            If sTpPgt = "A" Then
                                sTpPgt = "Q"
                                If .Item("vl_pgt").ToString.Trim = String.Empty Then
                                    ' A blank paid value is filled from the title value. This
                                    ' writes into drFin itself, so the caller's row changes too.
                                    .Item("vl_pgt") = .Item("vl_nmtit")
                                End If
                            End If
                        End If
                    Else
                        If oData.SToD(.Item("dt_venc").ToString.Trim) <= drEmpresa.Item("DTA_FATURAMENTO") Then
                            If sTpPgt = "A" Then
                                sTpPgt = "Q"
                                If .Item("vl_pgt").ToString.Trim = "" Then
                                    .Item("vl_pgt") = .Item("vl_nmtit")
                                End If
                            End If
                        End If
                    End If
                End If

                ' A four-character bank code keeps its last three characters, so "0341" becomes
                ' "341". Codes of any other length pass through trimmed.
                If Len(.Item("cd_bco").ToString.Trim) = 4 Then
                    sCodBco = .Item("cd_bco").ToString.Trim.Substring(1, 3)
                Else
                    sCodBco = .Item("cd_bco").ToString.Trim
                End If

                CadastraFinanceiro = CommandCnvsql.InsertFinanceiro(.Item("nr_tit").ToString.Trim.Replace("'", ""), .Item("cd_cli").ToString.Trim, drEmpresa.Item("COD_LOJA"), .Item("dt_emis").ToString.Trim, .Item("dt_venc").ToString.Trim,
                                  .Item("dt_pgtit").ToString.Trim, sTpPgt, DBNull.Value, .Item("ds_obs").ToString.Trim, .Item("vl_pgt").ToString.Trim, .Item("vl_nmdsc").ToString.Trim, DBNull.Value, DBNull.Value, .Item("vl_nmtit").ToString.Trim,
                                  .Item("vl_nmmor").ToString.Trim, .Item("vl_nmmul").ToString.Trim, 0, "T", .Item("nr_titbc").ToString.Trim, DBNull.Value, .Item("vl_ped").ToString.Trim, .Item("id_dtfix").ToString.Trim,
                                  .Item("dt_pgant").ToString.Trim, .Item("dt_emis").ToString.Trim, DBNull.Value, sCodBco, .Item("nr_docpg").ToString.Trim, .Item("nr_parc").ToString.Trim, .Item("nr_paratu").ToString.Trim,
                                  .Item("nr_perio").ToString.Trim, .Item("tp_cta").ToString.Trim, .Item("tp_serv").ToString.Trim, .Item("cd_sld").ToString.Trim, .Item("cd_baixa").ToString.Trim, DBNull.Value, DBNull.Value, DBNull.Value, sTpSrv,
                                  DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value)


            End With

        Catch ex As SqlClient.SqlException
            ' Database errors propagate as SqlException, so callers can tell them apart. Any other
            ' error is rethrown as a plain Exception whose message is prefixed with the function
            ' name.
            Throw ex
        Catch ex As Exception
            CadastraFinanceiro = String.Empty
            Throw New Exception("Erro Cadastra Financeiro" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' sStv stays "S" unless the product lookup for cd_prd on the emission date returns at least
    ''' one row. It also stays "S" when GenericReadSql reports failure.
    ''' </summary>
    Private Function CadastraItens(drI As DataRow, sIdAcucli As String) As String

        Dim sStv As String = "S"
        Dim dtTrans As New DataTable
        Dim dDesconto, dVlDescTotal As Decimal
        Dim strRetorno As New Almevik.Desconto.strRetorno

        Try

            oComando.CommandText = CommandCnvsql.SelectItens(drI.Item("cd_prd").trim, drI.Item("dt_emis"))

            If _sqlAdapter.GenericReadSql(dtTrans, oComando, "Produto", Nothing, False) Then
                If dtTrans.Rows.Count > 0 Then
                    sStv = "N"
                End If
            End If

            ' DescItem is given strRetorno to fill. Its dVlLiq, dVlDescTotal and dVlDesc1 to
            ' dVlDesc3 fields are read afterwards for the insert.
            DescItem(Convert.ToDecimal(drI.Item("VL_VDA").ToString.Trim), sIdAcucli, drI, strRetorno)

            ' NR_DUR is used only when it is non-empty and positive. Otherwise dVlDescTotal keeps
            ' its default of 0. This value goes in a different slot from strRetorno.dVlDescTotal.
            If drI.Item("NR_DUR").ToString <> String.Empty Then
                If Convert.ToDecimal(drI.Item("NR_DUR")) > 0 Then
                    dVlDescTotal = Convert.ToDecimal(drI.Item("NR_DUR"))
                End If
            End If

            dDesconto = strRetorno.dVlLiq

            ' Only ds_prd has apostrophes removed. The other row values are passed as they are,
            ' some as raw Objects.
            CadastraItens = CommandCnvsql.InserirProduto(DBNull.Value, drI.Item("NR_VDA").ToString.Trim, DBNull.Value, drI.Item("CD_PRD").ToString.Trim, drI.Item("QT_PED"), drI.Item("VL_VDA"),
                                 strRetorno.dVlDescTotal, drI.Item("VL_VDA"), 0, 0, 0, DBNull.Value, drI.Item("ds_prd").ToString.Replace("'", ""), DBNull.Value, DBNull.Value,
                                 dDesconto, 0, 0, drEmpresa.Item("COD_LOJA").ToString, drI.Item("DT_EMIS"), "V", drI.Item("ID_SEQFIS"), DBNull.Value, DBNull.Value, "S",
                                 0, 0, sStv, "N", strRetorno.dVlDesc1, strRetorno.dVlDesc2, strRetorno.dVlDesc3, 0, dVlDescTotal, drI.Item("ST_REG"), drI.Item("CD_USER"))

        Catch ex As SqlClient.SqlException
            Throw ex
        Catch ex As Exception
            CadastraItens = String.Empty
            Throw New Exception("Erro Cadastra Itens" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' SALDO rows (in any case) get a number from the client's existing titles plus iSaldo, and
    ''' then iSaldo is incremented. For example, NRO_TITULO 1000 gives 1000, then 1001 on the next
    ''' call. If the lookup fails or finds no rows, the result is empty and iSaldo is unchanged.
    ''' </summary>
    Public Shared Function CadastraTit(drTit As DataRow, sCodCliente As String, ByRef iSaldo As Integer, sTipo As String) As String

        'id_acucli, nr_titq, id_lojacli, id_loja, st_reg, mm_obs, id_chvtit, dta_titulo, cod_cliente, cod_user,
        'vl_digitado, mm_nota, nro_titulo_ant, tp_consulta, cod_consumidor, cod_empresa, canal, pc_desconto


        Dim dPcDesconto As Decimal = 0
        Dim dtSaldo As New DataTable
        Dim sStReg As String = String.Empty

        Try

            CadastraTit = String.Empty

            If drTit Is Nothing Then Exit Try
            With drTit

                If .Item("NR_TIT").ToString.Trim.ToUpper = "SALDO" Then
                    oComando.CommandText = CommandCnvsql.SelectTitulo(drEmpresa.Item("COD_LOJA").ToString, "C", sCodCliente)

                    If _sqlAdapter.GenericReadSql(dtSaldo, oComando, "Saldo", Nothing, False) Then
                        If dtSaldo.Rows.Count > 0 Then
                            ' For balance rows, status "C" is stored as "A". Any other status is
                            ' kept.
                            If .Item("ST_REG").ToString.Trim = "C" Then
                                sStReg = "A"
                            Else
                                sStReg = .Item("ST_REG").ToString.Trim
                            End If

                            ' Only the first row returned by SelectTitulo is used. The sum is
                            ' converted to Int64 after adding the running counter.
                            CadastraTit = CommandCnvsql.Inserir_Saldo(Convert.ToInt64(dtSaldo.Rows.Item(0).Item("NRO_TITULO") + iSaldo), oData.DToST(CDate(.Item("DT_EMIS")), False), .Item("DT_VENC").ToString.Trim, DBNull.Value,
                                                                    .Item("VL_DOC"), sCodCliente, .Item("CD_USER").ToString.Trim, .Item("VL_DOC").ToString.Trim, 0,
                                                                    0, dPcDesconto, .Item("ds_obs").ToString.Trim, "S", DBNull.Value, sStReg, 0, drEmpresa.Item("COD_LOJA").ToString, "R", 1)
                            iSaldo += 1
                        End If
                    End If
                Else

                    ' For ordinary titles, status "T" becomes "A" only when sTipo is "CN",
                    ' compared trimmed and without regard to case.
                    If sTipo.ToUpper.Trim = "CN" AndAlso .Item("ST_REG").ToString.Trim = "T" Then
                        sStReg = "A"
                    Else
                        sStReg = .Item("ST_REG").ToString.Trim
                    End If

                    ' Unlike the balance branch, this passes the row's own NR_TIT and NR_TITQ and
                    ' the flag "T" instead of "S".
                    CadastraTit = CommandCnvsql.Inserir_Titulo(.Item("NR_TIT").ToString.Trim, oData.DToST(CDate(.Item("DT_EMIS")), False), .Item("DT_VENC").ToString.Trim, DBNull.Value,
                                                             .Item("VL_DOC"), sCodCliente, .Item("CD_USER").ToString.Trim, .Item("VL_DOC").ToString.Trim, 0, 0, dPcDesconto,
                                                             .Item("ds_obs").ToString.Trim, "T", .Item("NR_TITQ").ToString.Trim, sStReg, 0, drEmpresa.Item("COD_LOJA").ToString, "R", 1)

                End If

            End With

        Catch ex As SqlClient.SqlException
            Throw ex
        Catch ex As Exception
            CadastraTit = String.Empty
            Throw New Exception("Erro CadastraTit" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Uses cd_depn1 when present, with bDep True, and otherwise cd_depn, with bDep False. With
    ''' neither, it returns empty. The lookup must yield exactly two tables, both with rows: table 0
    ''' supplies the title date and table 1 the consumer code.
    ''' </summary>
    Public Shared Function CadastraTitVda(drTitVda As DataRow, sCodCliente As String) As String
        'donos de dependentes 

        'nr_vda, nr_titq, nr_docpg, cod_consumidor, cod_empresa, num_dependente

        Dim dtTit As New DataSet
        Dim bDep As Boolean = False
        Dim sTexto As String

        Try
            CadastraTitVda = String.Empty

            If drTitVda Is Nothing Then Exit Try
            With drTitVda

                If .Item("cd_depn1").ToString.Trim <> String.Empty Then
                    sTexto = .Item("cd_depn1").ToString.Trim
                    bDep = True
                ElseIf .Item("cd_depn").ToString.Trim <> String.Empty Then
                    sTexto = .Item("cd_depn").ToString.Trim
                Else
                    Exit Try
                End If

                oComando.CommandText = CommandCnvsql.SelectTitVda(sCodCliente, .Item("nr_titq").ToString.Trim, drEmpresa.Item("COD_LOJA").ToString, "c", bDep, sTexto)

                ' If the read fails, the empty string set at the start is returned.
                If _sqlAdapter.GenericReadSql(dtTit, oComando, "Titulo", Nothing, False) Then
                    If dtTit.Tables.Count = 2 AndAlso dtTit.Tables(0).Rows.Count > 0 AndAlso dtTit.Tables(1).Rows.Count > 0 Then
                        CadastraTitVda = CommandCnvsql.Inserir_Titulo_Venda(dtTit.Tables(1).Rows(0).Item("COD_CONSUMIDOR"), sCodCliente, .Item("NR_TITQ").ToString.Trim, oData.DToS(CDate(dtTit.Tables(0).Rows(0).Item("DTA_TITULO_FINANCEIRO"))), drEmpresa.Item("COD_LOJA").ToString, .Item("NR_VDA").ToString.Trim, oData.DToS(CDate(.Item("DT_EMIS"))))
                    Else
                        CadastraTitVda = String.Empty
                    End If
                End If

            End With

        Catch ex As SqlClient.SqlException
            Throw ex
        Catch ex As Exception
            CadastraTitVda = String.Empty
            Throw New Exception("Erro CadastraTitVda" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' The result concatenates, in order: the sale insert, the sale details (only when cd_cli and
    ''' sCodCliente are both non-empty), and one payment string per payment row found.
    ''' </summary>
    Public Shared Function CadastraVda(drVda As DataRow, sCodCliente As String, drI() As DataRow, sCodAnt As String) As String
        'nr_vda, st_aluguel, cd_depn1, st_titq, nr_cxvd, dt_emis, cd_sold, id_impnfl, vl_outdsc, vl_outdsp,
        'id_pbsacau, id_tpnota, dta_faturamento, cd_vdom, cd_vdot, nr_notatra, id_notatra, cd_trans, cd_entrg, vl_tf,
        'nr_notacr, st_nota, tp_nota, cd_cgce, dt_sai, cd_cgcs, cd_rca1, nr_container, st_reg,
        'tot_id_dsadic, tot_vl_desconto, tot_qtd_pedida, dta_pactit, vl_lutil_entrada, cod_consumidor, cod_empresa, dsc_cond, dta_exportacao, perc_desconto_global,
        'telefone, id_antecipado, tp_finan, canal, tp_cta, tp_pgt, cd_depn, cd_depn2, cd_assist1, cd_user, cd_assist2,
        'vl_doc, pc_dscx, dta_credev, pc_pgtdp, perc_desconto_promocional, cod_tipo_convenio, id_acucli, tp_pgtc, dta_dvg, st_nfspb, st_vda


        Dim dtFin, dtDep As New DataTable
        Dim sCodDep As String = String.Empty
        Dim iTpVda As Integer = 1

        Dim bPgt As Boolean = True
        Dim dVlDescItem As Decimal
        Dim strRetorno As New Almevik.Desconto.strRetorno

        Try

            CadastraVda = String.Empty

            If drVda Is Nothing Then Exit Try
            With drVda

                CadastraVda = CommandCnvsql.InsertVda(.Item("nr_vda").ToString.Trim, oData.DToS(CDate(.Item("DT_EMIS"))), drEmpresa.Item("COD_LOJA").ToString, .Item("st_reg").ToString, .Item("cd_user").ToString.Trim,
                                           DBNull.Value, DBNull.Value, DBNull.Value, .Item("pc_pgtdp"), .Item("pc_dscx"), .Item("vl_doc"))

                If drVda.Item("cd_cli").ToString <> String.Empty Then
                    If sCodCliente <> String.Empty Then

                        ' Cleared so the next test can tell whether either dependent column
                        ' produced a lookup.
                        oComando.CommandText = String.Empty
                        If .Item("cd_depn1").ToString.Trim <> String.Empty Then
                            oComando.CommandText = CommandCnvsql.SelectDepDep(sCodCliente, .Item("cd_depn1").ToString.Trim)
                        ElseIf .Item("cd_depn").ToString.Trim <> String.Empty Then
                            oComando.CommandText = CommandCnvsql.SelectDep(sCodCliente, .Item("cd_depn").ToString.Trim)
                        End If

                        If oComando.CommandText <> String.Empty Then
                            If _sqlAdapter.GenericReadSql(dtDep, oComando, "Dependente", Nothing, False) Then
                                If dtDep.Rows.Count > 0 Then
                                    sCodDep = dtDep.Rows(0).Item("cod_consumidor").ToString
                                    ' A match on the dependent code skips the fallback lookup by
                                    ' cd_cli.
                                    GoTo GravaDados
                                End If
                            End If
                        End If

                        oComando.CommandText = CommandCnvsql.SelectDep(sCodCliente, drVda.Item("cd_cli").ToString.Trim)
                        If oComando.CommandText <> String.Empty Then
                            If _sqlAdapter.GenericReadSql(dtDep, oComando, "Dependente", Nothing, False) Then
                                If dtDep.Rows.Count > 0 Then
                                    sCodDep = dtDep.Rows(0).Item("cod_consumidor").ToString
                                    GoTo GravaDados
                                End If
                            End If
                        End If
                        ' Reached only when neither lookup found a consumer, so the details carry
                        ' an empty dependent code.
                        sCodDep = String.Empty

GravaDados:
                        CadastraVda &= CommandCnvsql.InsertDadosVda(.Item("nr_vda").ToString.Trim, oData.DToS(CDate(.Item("DT_EMIS"))), drEmpresa.Item("COD_LOJA").ToString, .Item("st_reg").ToString.Trim, "I", sCodCliente, sCodDep, DBNull.Value)
                    End If

                End If

                ' Payments are first sought by date, sale, user and store. Any exception here is
                ' treated as no payments found.
                Try
                    dtFin = ClassDbf.BuscaPgt(oData.DToS(CDate(.Item("DT_EMIS"))), .Item("nr_vda").ToString.Trim, .Item("cd_user").ToString.Trim, drEmpresa.Item("COD_LOJA").ToString)
                    bPgt = dtFin.Rows.Count > 0
                Catch ex As Exception
                    bPgt = False
                End Try

                If Not bPgt Then
                    ' The fallback lookup is not wrapped, so its errors reach the outer handler.
                    ' drI must not be Nothing when it returns rows.
                    dtFin = ClassDbf.BuscaPgtC(sCodAnt, .Item("nr_vda").ToString.Trim)
                    bPgt = dtFin.Rows.Count > 0
                    If bPgt Then

                        For iCont As Integer = 0 To drI.Count - 1
                            strRetorno = Nothing
                            DescItem(Convert.ToDecimal(drI(iCont).Item("VL_VDA").ToString.Trim), drVda.Item("id_acucli").ToString, drI(iCont), strRetorno)
                            dVlDescItem += strRetorno.dVlDescTotal
                        Next

                        ' The summed item discounts are subtracted from the first payment row
                        ' only. For example, vl_mvcx 100 with item discounts of 5 and 3 becomes
                        ' 92.
                        dtFin.Rows(0).Item("vl_mvcx") = Convert.ToDecimal(dtFin.Rows(0).Item("vl_mvcx") - dVlDescItem)

                    End If
                End If

                If bPgt Then

                    For iCont As Integer = 0 To dtFin.Rows.Count - 1

                        With dtFin.Rows(iCont)

                            ' Reset for each row, so a tp_opcx not listed below falls back to 1,
                            ' the same as DN.
                            iTpVda = 1
                            Select Case .Item("tp_opcx").ToString.Trim
                                Case "DN" 'DINHEIRO
                                    iTpVda = 1
                                Case "CC" 'CART COMPROVANTE
                                    iTpVda = 9
                                Case "CH" 'CHEQUE
                                    iTpVda = 2
                                Case "CN" 'CONVENIO
                                    iTpVda = 10
                                Case "CR" 'CARTAO RECEBIMENTO
                                    iTpVda = 6
                                Case "CT" 'CARTÃO TOTALPAG
                                    iTpVda = 12
                                Case "CA" 'CHEQUE A PRAZO
                                    iTpVda = 3
                                Case "RE" 'RECUPERADO
                                    iTpVda = 11
                                Case "TK" 'Ticket
                                    iTpVda = 5
                            End Select

                            ' Payment sequence numbers start at 1. The date comes from the sale
                            ' row, not the payment row.
                            CadastraVda &= CommandCnvsql.InsertPgt(.Item("NR_DOC").ToString.Trim, drEmpresa.Item("COD_LOJA").ToString, oData.DToS(CDate(drVda.Item("dt_emis"))), iCont + 1, iTpVda, sCodCliente, sCodDep, .Item("vl_mvcx").ToString.Trim, 1, .Item("cd_user").ToString.Trim, drVda.Item("st_reg").ToString.Trim)

                        End With

                    Next
                End If

            End With

        Catch ex As SqlClient.SqlException
            Throw ex
        Catch ex As Exception
            ' On any wrapped error, the strings already concatenated are discarded.
            CadastraVda = String.Empty
            Throw New Exception("Erro CadastraVda" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Inserts one postal code per source row and ignores each row's errors, so one bad row does
    ''' not stop the loop. The result is that of the last insert that ran. With zero rows, it
    ''' returns the default False.
    ''' </summary>
    Private Function CEP() As Boolean
        Dim dtCidade As New DataTable
        Dim dtCep As New DataTable

        Try
            dtCidade = New DataTable
            ' Shows the progress display at zero before the load. Inside the loop, it is updated
            ' with the last index and the current index.
            MostrarNatela("CEP", 0, 0)
            dtCidade = ClassDbf.BuscaCep()
            ' Lets the form repaint and handle input after the load and before the long insert
            ' loop.
            Application.DoEvents()

            For iCont As Integer = 0 To dtCidade.Rows.Count - 1

                MostrarNatela("CEP", dtCidade.Rows.Count - 1, iCont)

                Try
                    oComando.CommandText = CommandCnvsql.InsertCep(dtCidade.Rows(iCont).Item("NR_CEP").ToString.Trim, dtCidade.Rows(iCont).Item("DS_END").ToString.Trim, dtCidade.Rows(iCont).Item("DS_MUNIC").ToString.Trim, dtCidade.Rows(iCont).Item("CD_MUNIC").ToString.Trim, dtCidade.Rows(iCont).Item("CD_UF").ToString.Trim, String.Empty)
                    CEP = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                Catch ex As SqlClient.SqlException

                Catch ex As Exception

                End Try

            Next

        Catch ex As Exception
            ' A failure outside the per-row handler, such as in BuscaCep, is shown to the user and
            ' returns False.
            Mensagem("ERRO CEP -->" & vbNewLine & "Mensagem : " & ex.Message & vbNewLine, False)
            Return False
        End Try

    End Function

End Class
