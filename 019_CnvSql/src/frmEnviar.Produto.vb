' Produto reads product rows through ClassDbf.BuscaProduto and, row by row, writes them to SQL
' through the shared oComando and _sqlAdapter. Checklist item 17 controls a PRDBAS batch and item
' 18 a PRDEST batch, and the Atualizar and Inserir boxes decide whether each batch holds update
' text, insert text or both. A product code kept in cnvsql.ini acts as a checkpoint: it is
' rewritten after every processed row and deleted only once the whole loop ends, so an interrupted
' run resumes at the last product written. Lost connections lead to reconnect-and-retry of the
' row, duplicate-key errors are passed over silently, and other errors are reported through
' Mensagem without stopping the loop.
Imports Auxiliares.Publicas
Imports Almevik

Partial Public Class frmEnviar
    Inherits Form

#Region "Methodos"
    ''' <summary>
    ''' Returns True after the loop has gone through every row. It returns False when the outer
    ''' handler catches an exception, and also when a reconnect fails and control jumps to
    ''' cliente_final, because the function result is never assigned on that path.
    ''' </summary>
    Private Function Produto() As Boolean
        Dim oDtProd As New DataTable
        Dim oDtPrest As New DataTable
        ' Filled by VerTrib in the PRDEST step and reset to a new Object before each call.
        Dim valor As New Object
        Dim sClaFis As String = New String(CType(String.Empty, Char()))
        Dim valida As Boolean
        Dim valida1 As Boolean
        Dim valida2 As Boolean

        Dim sCodigo As String = New String(CType(String.Empty, Char()))
        Dim sDtPrest As String = New String(CType(String.Empty, Char()))
        Dim sSitTrib As String = New String(CType(String.Empty, Char()))
        Dim sMsgErro As String = New String(CType(String.Empty, Char()))

        Dim VersaoProg As String = New String(CType(String.Empty, Char()))
        ' aliqicms starts at 0 for each row and is only passed on to VerClasFis.
        Dim aliqicms As Decimal
        ' Holds the ICMS figure: either the integer hundredths of a numeric gr_fis or whatever
        ' VerTrib leaves in it. It is cleared before each use so no value carries over between
        ' rows or between the two table steps.
        Dim pbcicms As Decimal

        Try
            VersaoProg = "1.0"
            ' Loads the checkpoint product code that the loop writes after each processed row. If
            ' it is empty, every row is processed from the first one.
            Call objINI.VarInis("Produtos", "codigo", sCodigo, CurDir() & "\cnvsql.ini", "R")
            Call objINI.VarInis("Produtos", "VERSAO", VersaoProg, CurDir() & "\cnvsql.ini", "RW")

            valida1 = False
            valida2 = False
            ' Asks the server for this store's DTA_PRDEST. sDtPrest stays empty when the read
            ' fails, returns no rows or holds NULL.
            oComando.CommandText = CommandCnvsql.Down(ProPublicas.sCodLoja)
            If _sqlAdapter.GenericReadSql(oDtPrest, oComando, "Down", Nothing, True) Then
                If oDtPrest.Rows.Count > 0 Then
                    ' DToST turns the date into the string form used both in the status text and
                    ' to pick the UpdatePrdest variant.
                    If oDtPrest.Rows(0)("DTA_PRDEST") IsNot DBNull.Value Then sDtPrest = oData.DToST(CDate(oDtPrest.Rows(0)("DTA_PRDEST")), False)
                End If
            End If
            ' From here on oDtPrest is an empty table with zero rows, and the PRDEST parameter
            ' block tests that row count later.
            oDtPrest = New DataTable
            If sDtPrest <> String.Empty Then
                MostrarNatela("Produtos Prdest = " & sDtPrest, 0, 0)
            Else
                MostrarNatela("Produtos Prdest", 0, 0)
            End If
            ' The two checkboxes decide whether active products, inactive products or both are
            ' returned. A non-empty sMsgErro is shown, but the loop still runs over whatever table
            ' came back.
            oDtProd = ClassDbf.BuscaProduto(sMsgErro, ProdAtvioCheckBox.Checked, ProdInativoCheckBox.Checked)
            If sMsgErro <> String.Empty Then Mensagem(sMsgErro, False)
            valida1 = False
            For i As Integer = 0 To oDtProd.Rows.Count - 1
                ' The progress call gets the last index as its maximum and i as its position, so
                ' the display runs from 0 to Count-1.
                MostrarNatela("Produtos " & CType(i, String) & " De " & CType(oDtProd.Rows.Count - 1, String), oDtProd.Rows.Count - 1, i)
                ' valida1 is never reset inside the loop. With no checkpoint every row passes.
                ' With a checkpoint, rows are skipped until CD_PRD equals it, and that row and
                ' every later row pass. Example: checkpoint "00123" and rows A, 00123, B: A is
                ' skipped, 00123 is sent again, then B.
                If sCodigo = String.Empty Then
                    valida1 = True
                Else
                    If sCodigo <> String.Empty Then
                        If sCodigo = oDtProd.Rows(i)("CD_PRD") Then
                            valida1 = True
                        End If
                    End If
                End If
                If valida1 Then
                    Try
                        ' Item 17 of the table checklist drives the PRDBAS step, as the error
                        ' texts below show.
                        If chkLstTabelas.GetItemChecked(17) Then
                            valida = False
                            ' The command text is built by concatenation, so update and insert can
                            ' run together in one batch that shares a single parameter set.
                            oComando.CommandText = String.Empty
                            If AtualizarCheckBox.Checked Then
                                valida = True
                                oComando.CommandText &= CommandCnvsql.UpdatePrdbas()
                            End If
                            If InserirCheckBox.Checked Then
                                valida = True
                                oComando.CommandText &= CommandCnvsql.InsertPrdbas()
                                ' When the separate PRDEST step (item 18) is not ticked, the
                                ' insert batch also carries InsertProdEstoque for the current
                                ' store.
                                If Not chkLstTabelas.GetItemChecked(18) Then
                                    oComando.CommandText &= CommandCnvsql.InsertProdEstoque(_sCodLoja)

                                End If
                            End If
                            If valida Then
                                With oComando.Parameters
                                    .Clear()
                                    .AddWithValue("@CODPRODUTO", oDtProd.Rows(i)("CD_PRD"))
                                    ' Each Ver* helper turns a raw source code into the value
                                    ' bound for the matching SQL key, with the field first cast to
                                    ' String.
                                    .AddWithValue("@CODLINHAPRODUTO", VerLinpr(CType(oDtProd.Rows(i)("CD_LINPR"), String)))
                                    .AddWithValue("@CODATRIBUTO1", VerAtrb1(CType(oDtProd.Rows(i)("CD_ATRB1"), String)))
                                    .AddWithValue("@CODATRIBUTO2", VerAtrb2(CType(oDtProd.Rows(i)("CD_ATRB2"), String)))
                                    .AddWithValue("@CODFABRICANTE", VerFor(CType(oDtProd.Rows(i)("CD_FABPR"), String)))
                                    .AddWithValue("@CODUNIDADE", VerUnva(CType(oDtProd.Rows(i)("cd_unva"), String)))
                                    ' Apostrophes are removed from both descriptions before
                                    ' binding.
                                    .AddWithValue("@DSCPRODUTO", oDtProd.Rows(i)("ds_prd").ToString.Replace("'", ""))
                                    .AddWithValue("@DSCTECNICO", oDtProd.Rows(i)("DS_TEC").ToString.Replace("'", ""))
                                    .AddWithValue("@CODGRUPOPRODUTO", VerUncp(CType(oDtProd.Rows(i)("CD_UNCP"), String)))
                                    .AddWithValue("@CODTIPOPRODUTO", VerPrdsp(CType(oDtProd.Rows(i)("ID_PRDSP"), String)))
                                    .AddWithValue("@QTAINFO", DBNull.Value)
                                    ' An empty flag is sent as "N", and any other value is passed
                                    ' through as it is. The same pattern is used for every flag
                                    ' below.
                                    .AddWithValue("@FLAGKIT", IIf(oDtProd.Rows(i)("id_kit") = String.Empty, "N", oDtProd.Rows(i)("id_kit")))
                                    ' The classification inputs are reset for each row so values
                                    ' from the previous product cannot leak into VerClasFis.
                                    sClaFis = String.Empty
                                    sSitTrib = String.Empty
                                    pbcicms = 0
                                    aliqicms = 0
                                    ' A numeric gr_fis is integer-divided by 100 to give pbcicms.
                                    ' For example, "1800" gives 18, which is above 0, so cd_secao
                                    ' "FF" gives "F", "SS" gives "S" and anything else gives "T".
                                    ' "50" gives 0, which gives "F". A non-numeric gr_fis such as
                                    ' "I" is used as the class itself with pbcicms 0. An empty
                                    ' gr_fis leaves both empty.
                                    If Trim(CType(oDtProd.Rows(i)("gr_fis"), String)) <> String.Empty Then
                                        If objAUX.TestNumero(Trim(CType(oDtProd.Rows(i)("gr_fis"), String))) Then
                                            ' Convert.ToInt32 can throw on values beyond Integer
                                            ' range. The general handler below then reports the
                                            ' row, and the loop goes on.
                                            pbcicms = Convert.ToInt32(Trim(CType(oDtProd.Rows(i)("gr_fis"), String))) \ 100
                                            If pbcicms > 0 Then
                                                If Trim(CType(oDtProd.Rows(i)("cd_secao"), String)) = "FF" Then
                                                    sClaFis = "F"
                                                ElseIf Trim(CType(oDtProd.Rows(i)("cd_secao"), String)) = "SS" Then
                                                    sClaFis = "S"
                                                Else
                                                    sClaFis = "T"
                                                End If
                                            Else
                                                sClaFis = "F"
                                            End If
                                        Else
                                            pbcicms = 0
                                            sClaFis = Trim(CType(oDtProd.Rows(i)("gr_fis"), String))
                                        End If
                                    End If
                                    If Trim(CType(oDtProd.Rows(i)("cd_sittrib"), String)) <> String.Empty Then
                                        sSitTrib = Trim(oDtProd.Rows(i)("CD_SITTRIB"))
                                    End If
                                    ' VerClasFis combines the source classification with the
                                    ' derived class, ICMS figure, tax situation and aliqicms to
                                    ' produce the classification key.
                                    .AddWithValue("@CODCLASSIFICACAO", VerClasFis(CType(oDtProd.Rows(i)("CD_CLASFIS"), String), sClaFis, pbcicms, sSitTrib, aliqicms))
                                    .AddWithValue("@FLAGARREDONDAMENTO", IIf(oDtProd.Rows(i)("id_arred") = String.Empty, "N", oDtProd.Rows(i)("id_arred")))
                                    .AddWithValue("@FLAGPROPRIO", IIf(oDtProd.Rows(i)("id_prop") = String.Empty, "N", oDtProd.Rows(i)("id_prop")))
                                    ' The company's billing date, not the current clock, is
                                    ' stamped as the last-change date.
                                    .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                                    .AddWithValue("@CODUNIDADEMEDIDA", DBNull.Value)
                                    .AddWithValue("@DSCCEST", oDtProd.Rows(i)("CD_CEST").ToString.Trim)
                                    ' One round trip runs every statement collected in CommandText
                                    ' for this product.
                                    _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)
                                End With
                            End If
                        End If
                    Catch ex As SqlClient.SqlException
                        ' SqlException numbers decide recovery. -1 reports the connection loss and
                        ' retries. 0 and -2 (the client timeout number) reconnect and retry. 2627,
                        ' SQL Server's unique-key violation, is ignored so an existing row does
                        ' not stop the run. Anything else is reported and the row is left behind.
                        Select Case ex.Number
                            Case -1
                                Call Mensagem("PRDBAS -->" & vbCrLf & _
                                              "Cod_produto = " & oDtProd.Rows(i)("CD_EANPR") & vbCrLf & _
                                              "Mensagem : " & vbCrLf & _sMsgQueda & vbCrLf, True)
                                ' Decrementing the loop counter makes Next land on the same index
                                ' again, so the row is retried.
                                i -= 1
                            Case 0, -2
                                ' A failed reconnect leaves the loop at once through
                                ' cliente_final. The checkpoint for this row is not written and
                                ' the ini sections are not deleted, so the next run resumes here.
                                If Not Conectar("PRDBAS") Then
                                    GoTo cliente_final
                                End If
                                i -= 1
                            Case 2627
                            Case Else
                                Call Mensagem("PRDBAS -->" & vbCrLf & _
                                              "Cod_produto = " & oDtProd.Rows(i)("CD_EANPR") & vbCrLf & _
                                              "Mensagem : " & vbCrLf & _
                                              ex.Message & vbCrLf & _
                                              "Numero: " & ex.Number, False)
                        End Select
                    Catch ex As Exception
                        ' Non-SQL failures, such as a conversion error in a parameter value, are
                        ' reported with the product's EAN code, and the loop continues.
                        Call Mensagem("PRDBAS -->" & vbCrLf & _
                                          "Cod_produto = " & oDtProd.Rows(i)("CD_EANPR") & vbCrLf & _
                                          "Mensagem : " & vbCrLf & _
                                          ex.Message & vbCrLf, False)
                    End Try
                    Try
                        ' Item 18 drives the PRDEST step. It runs after the PRDBAS step for the
                        ' same row whether or not that step failed.
                        If chkLstTabelas.GetItemChecked(18) Then
                            valida = False
                            valida2 = False
                            oComando.CommandText = String.Empty
                            If AtualizarCheckBox.Checked Then
                                valida = True
                                ' The boolean tells UpdatePrdest whether the store had a
                                ' DTA_PRDEST date at the start of the run.
                                oComando.CommandText &= CommandCnvsql.UpdatePrdest(sDtPrest <> String.Empty)
                            End If
                            If InserirCheckBox.Checked Then
                                valida = True
                                valida2 = True
                                ' valida2 records that an insert is part of the batch, which
                                ' decides below whether the PRDBAS-level parameters are added too.
                                oComando.CommandText &= CommandCnvsql.InsertPrdest(_sCodLoja)
                            End If
                            ' The second test keeps an empty batch from being executed.
                            If valida AndAlso oComando.CommandText <> String.Empty Then
                                valor = New Object
                                pbcicms = 0
                                ' pbcicms is zeroed just before VerTrib. When inserting, the
                                ' gr_fis block below clears and recomputes it, and that recomputed
                                ' figure is what @TRIBUTACAO receives.
                                VerTrib(CType(oDtProd.Rows(i)("gr_fis"), String), CType(oDtProd.Rows(i)("cd_secao"), String), valor, pbcicms)
                                With oComando.Parameters
                                    .Clear()
                                    If valida2 Then 'isso serve para só mandar as info de prdbas quando for insert
                                        ' InsertAuxPrdest is put in front of the insert or update
                                        ' text, so its statements run first and share the
                                        ' parameters bound here.
                                        oComando.CommandText = CommandCnvsql.InsertAuxPrdest() & oComando.CommandText
                                        .AddWithValue("@CODLINHAPRODUTO", VerLinpr(CType(oDtProd.Rows(i)("CD_LINPR"), String)))
                                        .AddWithValue("@CODATRIBUTO1", VerAtrb1(CType(oDtProd.Rows(i)("CD_ATRB1"), String)))
                                        .AddWithValue("@CODATRIBUTO2", VerAtrb2(CType(oDtProd.Rows(i)("CD_ATRB2"), String)))
                                        .AddWithValue("@CODFABRICANTE", VerFor(CType(oDtProd.Rows(i)("CD_FABPR"), String)))
                                        .AddWithValue("@CODUNIDADE", VerUnva(CType(oDtProd.Rows(i)("cd_unva"), String)))
                                        .AddWithValue("@DSCPRODUTO", oDtProd.Rows(i)("ds_prd"))
                                        .AddWithValue("@DSCTECNICO", oDtProd.Rows(i)("DS_TEC"))
                                        .AddWithValue("@CODGRUPOPRODUTO", VerUncp(CType(oDtProd.Rows(i)("CD_UNCP"), String)))
                                        .AddWithValue("@CODTIPOPRODUTO", VerPrdsp(CType(oDtProd.Rows(i)("ID_PRDSP"), String)))
                                        .AddWithValue("@QTAINFO", DBNull.Value)
                                        sClaFis = String.Empty
                                        sSitTrib = String.Empty
                                        pbcicms = 0
                                        aliqicms = 0
                                        ' The same gr_fis and cd_secao derivation as in the PRDBAS
                                        ' step, repeated here because this batch has its own
                                        ' parameter set.
                                        If Trim(CType(oDtProd.Rows(i)("gr_fis"), String)) <> String.Empty Then
                                            If objAUX.TestNumero(Trim(CType(oDtProd.Rows(i)("gr_fis"), String))) Then
                                                pbcicms = Convert.ToInt32(Trim(CType(oDtProd.Rows(i)("gr_fis"), String))) \ 100
                                                If pbcicms > 0 Then
                                                    If Trim(CType(oDtProd.Rows(i)("cd_secao"), String)) = "FF" Then
                                                        sClaFis = "F"
                                                    ElseIf Trim(CType(oDtProd.Rows(i)("cd_secao"), String)) = "SS" Then
                                                        sClaFis = "S"
                                                    Else
                                                        sClaFis = "T"
                                                    End If
                                                Else
                                                    sClaFis = "F"
                                                End If
                                            Else
                                                pbcicms = 0
                                                sClaFis = Trim(CType(oDtProd.Rows(i)("gr_fis"), String))
                                            End If
                                        End If
                                        If Trim(CType(oDtProd.Rows(i)("cd_sittrib"), String)) <> String.Empty Then
                                            sSitTrib = Trim(oDtProd.Rows(i)("CD_SITTRIB"))
                                        End If
                                        .AddWithValue("@CODCLASSIFICACAO", VerClasFis(CType(oDtProd.Rows(i)("CD_CLASFIS"), String), sClaFis, pbcicms, sSitTrib, aliqicms))
                                        .AddWithValue("@FLAGARREDONDAMENTO", IIf(oDtProd.Rows(i)("id_arred") = String.Empty, "N", oDtProd.Rows(i)("id_arred")))
                                        .AddWithValue("@FLAGPROPRIO", IIf(oDtProd.Rows(i)("id_prop") = String.Empty, "N", oDtProd.Rows(i)("id_prop")))
                                        .AddWithValue("@CODUNIDADEMEDIDA", DBNull.Value)
                                    End If
                                    ' Parameters from here to the end are bound for every PRDEST
                                    ' batch, whether it is an update or an insert.
                                    .AddWithValue("@FLAGKIT", IIf(oDtProd.Rows(i)("id_kit") = String.Empty, "N", oDtProd.Rows(i)("id_kit")))
                                    ' An empty package-conversion field is sent as 1 instead of
                                    ' failing Convert.ToDecimal.
                                    If oDtProd.Rows(i)("pc_cnvcp").ToString.Trim = String.Empty Then
                                        .AddWithValue("@QTAEMBALAGEM", 1)
                                    Else
                                        .AddWithValue("@QTAEMBALAGEM", Convert.ToDecimal(oDtProd.Rows(i)("pc_cnvcp")))
                                    End If
                                    If oDtProd.Rows(i)("PC_MARK").ToString.Trim = String.Empty Then
                                        .AddWithValue("@PERMARGEM ", 1)
                                    Else
                                        .AddWithValue("@PERMARGEM ", Convert.ToDecimal(oDtProd.Rows(i)("PC_MARK")))
                                    End If
                                    .AddWithValue("@CODPRODUTO", oDtProd.Rows(i)("CD_PRD"))
                                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                    ' These price and discount fields get no empty-value default.
                                    ' An empty or non-numeric value throws and is reported by the
                                    ' general handler.
                                    .AddWithValue("@VALORVENDA", Convert.ToDecimal(oDtProd.Rows(i)("vl_prcat")))
                                    .AddWithValue("@VALORDESCONTO1", Convert.ToDecimal(oDtProd.Rows(i)("vl_prdsc1")))
                                    .AddWithValue("@PORCENTODESCONTO", Convert.ToDecimal(oDtProd.Rows(i)("pc_prdsc1")))
                                    ' An empty purchase value is sent as 1, and any other value is
                                    ' converted to Decimal.
                                    If oDtProd.Rows(i)("vl_cpa").ToString.Trim = String.Empty Then
                                        .AddWithValue("@VALORCOMPRA", 1)
                                    Else
                                        .AddWithValue("@VALORCOMPRA", Convert.ToDecimal(oDtProd.Rows(i)("vl_cpa")))
                                    End If
                                    ' oDtPrest was replaced by an empty table earlier, so its row
                                    ' count is 0 here and this whole block of parameters is always
                                    ' added.
                                    If sDtPrest = String.Empty OrElse oDtPrest.Rows.Count = 0 Then
                                        .AddWithValue("@DTACOMPRA", DBNull.Value)
                                        .AddWithValue("@DTAATUAL", DBNull.Value)
                                        ' dt_valdsc becomes NULL when it is empty, cannot be
                                        ' parsed by SToD, or parses to a year before 2000.
                                        ' Otherwise the original string is bound, not the parsed
                                        ' date.
                                        If oDtProd.Rows(i)("dt_valdsc") = String.Empty Then
                                            .AddWithValue("@DTAVALIDADE", DBNull.Value)
                                        Else
                                            If oData.SToD(CType(oDtProd.Rows(i)("dt_valdsc"), String)) <> Nothing Then
                                                If CType(oData.SToD(CType(oDtProd.Rows(i)("dt_valdsc"), String)), Date).Year >= 2000 Then 'Tive que fazer isso por causa de data inválida no formato 25/25/2000
                                                    .AddWithValue("@DTAVALIDADE", oDtProd.Rows(i)("dt_valdsc"))
                                                Else
                                                    .AddWithValue("@DTAVALIDADE", DBNull.Value)
                                                End If
                                            Else
                                                .AddWithValue("@DTAVALIDADE", DBNull.Value)
                                            End If
                                        End If
                                        .AddWithValue("@FLAGMAXIMO", IIf(oDtProd.Rows(i)("id_dscmax") = String.Empty, "N", oDtProd.Rows(i)("id_dscmax")))
                                        .AddWithValue("@FLAGCONTROLE", "N")
                                        .AddWithValue("@DESCONTOMAXIMO", Convert.ToDecimal(oDtProd.Rows(i)("pc_dscmax")))
                                        .AddWithValue("@VALORPRECOANTERIOR", Convert.ToDecimal(oDtProd.Rows(i)("vl_prcan")))
                                        .AddWithValue("@CODENDERECOPRODUTO", VerEndpr(CType(oDtProd.Rows(i)("cd_endpr"), String)))
                                        .AddWithValue("@CODSITUACAO", VerSitTrib(CType(oDtProd.Rows(i)("cd_sittrib"), String)))
                                        ' ABC curve, ranking and date fields map an empty source
                                        ' value to SQL NULL and pass any other value through
                                        ' unchanged.
                                        .AddWithValue("@CURVAABCQ", IIf(oDtProd.Rows(i)("cl_abcq") = String.Empty, DBNull.Value, oDtProd.Rows(i)("cl_abcq")))
                                        .AddWithValue("@CURVAABCv", IIf(oDtProd.Rows(i)("cl_abcv") = String.Empty, DBNull.Value, oDtProd.Rows(i)("cl_abcv")))
                                        .AddWithValue("@CURVARANKQ", IIf(oDtProd.Rows(i)("cl_rankq") = String.Empty, DBNull.Value, oDtProd.Rows(i)("cl_rankq")))
                                        .AddWithValue("@CURVARANKV", IIf(oDtProd.Rows(i)("cl_rankv") = String.Empty, DBNull.Value, oDtProd.Rows(i)("cl_rankv")))
                                        .AddWithValue("@DTAESTOQUEZERADO", IIf(oDtProd.Rows(i)("dt_estzr") = String.Empty, DBNull.Value, oDtProd.Rows(i)("dt_estzr")))
                                        .AddWithValue("@DTAULTIMACOMPRA", IIf(oDtProd.Rows(i)("dt_ultcp") = String.Empty, DBNull.Value, oDtProd.Rows(i)("dt_ultcp")))
                                        .AddWithValue("@DTAULTIMAENTRADA", IIf(oDtProd.Rows(i)("dt_ultin") = String.Empty, DBNull.Value, oDtProd.Rows(i)("dt_ultin")))
                                        .AddWithValue("@DTAULTIMAVENDA", IIf(oDtProd.Rows(i)("dt_ultvd") = String.Empty, DBNull.Value, oDtProd.Rows(i)("dt_ultvd")))
                                        ' Binds the pbcicms left by the earlier steps for this
                                        ' row.
                                        .AddWithValue("@TRIBUTACAO", pbcicms)
                                        .AddWithValue("@FLAGENDERECO", IIf(oDtProd.Rows(i)("id_apres") = String.Empty, "N", oDtProd.Rows(i)("id_apres")))
                                        .AddWithValue("@QTADEMANDACALCULADA", Convert.ToDecimal(oDtProd.Rows(i)("qt_demc")))
                                        .AddWithValue("@QTADEMANDAINFORMADA", Convert.ToDecimal(oDtProd.Rows(i)("qt_demf")))
                                        .AddWithValue("@QTAEMPE", Convert.ToDecimal(oDtProd.Rows(i)("qt_empe")))
                                        .AddWithValue("@QTAFALTA", Convert.ToDecimal(oDtProd.Rows(i)("qt_falta")))
                                        .AddWithValue("@QTAESTOQUE", Convert.ToDecimal(oDtProd.Rows(i)("qt_est")))
                                        .AddWithValue("@QTAESTOQUEMINIMO", Convert.ToDecimal(oDtProd.Rows(i)("qt_estmi")))
                                        .AddWithValue("@QTAPENDENTE", Convert.ToDecimal(oDtProd.Rows(i)("qt_pend")))
                                        .AddWithValue("@VALORPMU", Convert.ToDecimal(oDtProd.Rows(i)("vl_pmu")))
                                        .AddWithValue("@VALORIPI", Convert.ToDecimal(oDtProd.Rows(i)("vl_ipi")))
                                        .AddWithValue("@CODLOTE", DBNull.Value)
                                        .AddWithValue("@FLAGIMPRIME", "N")
                                        .AddWithValue("@DTAALTERACAOVENDA", IIf(oDtProd.Rows(i)("dt_prcat") = String.Empty, DBNull.Value, oDtProd.Rows(i)("dt_prcat")))
                                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                                        .AddWithValue("@PERCONVERSOR", Convert.ToDecimal(oDtProd.Rows(i)("pc_cnprc")))
                                        ' An empty record status is sent as "E".
                                        .AddWithValue("@STATUSPRODUTO", IIf(oDtProd.Rows(i)("st_reg") = String.Empty, "E", oDtProd.Rows(i)("st_reg")))
                                        .AddWithValue("@IDEMVA", VerMva(CType(oDtProd.Rows(i)("cd_mva"), String)))
                                    End If
                                End With
                                ' Runs the aux statements and the PRDEST update and/or insert as
                                ' one batch.
                                _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)
                            End If
                        End If
                    Catch ex As SqlClient.SqlException
                        ' Same recovery rules as the PRDBAS step: retry on -1, reconnect and retry
                        ' on 0 or -2, ignore duplicate keys, and report everything else with the
                        ' store code added.
                        Select Case ex.Number
                            Case -1
                                Call Mensagem("PRDEST -->" & vbCrLf & _
                                              "Cod_Produto = " & oDtProd.Rows(i)("CD_EANPR") & vbCrLf & _
                                              "Cod_Loja = " & ProPublicas.sCodLoja & vbCrLf & _
                                              "Mensagem : " & _
                                              _sMsgQueda & vbCrLf, True)
                                i -= 1
                            Case 0, -2
                                If Not Conectar("PRDEST") Then
                                    GoTo cliente_final
                                End If
                                i -= 1
                            Case 2627
                            Case Else
                                Call Mensagem("PRDEST -->" & vbCrLf & _
                                              "Cod_Produto = " & oDtProd.Rows(i)("CD_EANPR") & vbCrLf & _
                                              "Cod_Loja = " & ProPublicas.sCodLoja & vbCrLf & _
                                              "Mensagem : " & _
                                              ex.Message & vbCrLf & _
                                              "Numero: " & ex.Number, False)
                        End Select
                    Catch ex As Exception
                        Call Mensagem("PRDEST -->" & vbCrLf & _
                                        "Cod_Produto = " & oDtProd.Rows(i)("CD_EANPR") & vbCrLf & _
                                        "Cod_Loja = " & ProPublicas.sCodLoja & vbCrLf & _
                                        "Mensagem : " & _
                                        ex.Message & vbCrLf, False)
                    End Try
                    ' The checkpoint is written after both steps, including when one of them
                    ' reported an error, so a resumed run restarts at this product and sends it
                    ' again.
                    sCodigo = oDtProd.Rows(i)("CD_PRD")
                    Call objINI.VarInis("Produtos", "codigo", sCodigo, CurDir() & "\cnvsql.ini", "W")
                End If
            Next i
            ' The checkpoint and the version key are cleared only after the full pass. The Cfop
            ' section is cleared here as well, so the next run of either starts from the
            ' beginning.
            Call objINI.DelSecao("Produtos", CurDir() & "\CNVSQL.INI")
            Call objINI.DelSecao("Cfop", CurDir() & "\CNVSQL.INI")
            ' Reports the total rows read, including rows skipped before the checkpoint or
            ' rejected with an error.
            Call Mensagem("Produto(s): " & CType(oDtProd.Rows.Count, String) & vbCrLf, False)
            Produto = True
        Catch ex As Exception
            Call Mensagem("PRODUTO --> " & vbCrLf & _
                          "Mensagem : " & vbCrLf & _
                          ex.Message & vbCrLf, False)
            Produto = False
        End Try
' Jump target for a failed reconnect. It skips the ini cleanup and the count message.
cliente_final:
    End Function
#End Region



End Class
