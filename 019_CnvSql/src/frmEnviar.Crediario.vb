' Copies three kinds of rows read through ClassDbf (curves, crediário plans and commission groups
' by product line) into SQL Server for the current store, one row at a time, and also holds
' helpers for reconnecting, running a confirmed delete and computing an item discount. Every
' writer shares the form's oComando and _sqlAdapter, clearing and refilling the command's
' parameters before each read or write, so they must not run at the same time. Curvas and
' Crediario first select on the row's key and then pick an update or insert command. All three
' writers treat SqlException numbers alike: -1 shows the drop message and retries the row, 0 or -2
' reconnect through Conectar and retry, the duplicate-key error 2627 is passed over silently, and
' any other number is reported before moving to the next row.
Imports System.Data.SqlClient
Imports Conexao
Imports Auxiliares.Util
Imports Conexao.ADOSeven
Imports Auxiliares
Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

#Region "METODOS"

    ''' <summary>
    ''' Tries to rebuild the connection at most three times, waiting five seconds before each
    ''' attempt, so a full failure takes at least fifteen seconds. Returns True on the first attempt
    ''' where VerDadosInicial succeeds. Otherwise it calls PararThread with the caller's tag and
    ''' returns False.
    ''' </summary>
    Private Function Conectar(ByVal sFunção As String) As Boolean

        Try

            Dim i As Integer = 0
            ' Stays False unless an attempt succeeds; an exception inside an attempt counts as a
            ' failed attempt instead of leaving the loop.
            Conectar = False

            Do While i < 3

                Me.Mensagem("Reconectando " & i + 1)
                System.Threading.Thread.Sleep(5000)
                ' Each attempt starts from a fresh Server object in the shared strDados, so a
                ' half-filled object from a failed attempt is not reused.
                strDados = New Conexao.Util.Server
                Try
                    Conectar = Almevik.ProPublicas.VerDadosInicial(Me, strDados, GenericCommand.GenericConnection, , , , True)
                Catch ex As Exception
                    Conectar = False
                End Try
                If Not Conectar Then
                    i += 1
                Else
                    ' Any value of 3 or more ends the loop; 4 only marks success, and Conectar
                    ' stays True for the check below.
                    i = 4
                End If
            Loop

            If Not Conectar Then PararThread(True, sFunção)

        Catch ex As Exception

            ' Only errors outside the per-attempt Try get here, such as one from Mensagem or
            ' PararThread, and the caller gets them wrapped with the method name.
            Throw New Exception("Conectar " & vbNewLine & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Writes each curve row to SQL Server. The result is that of the last row written, so an
    ''' earlier failed row does not show in it, and an empty source leaves the default False.
    ''' </summary>
    Private Function Curvas() As Boolean

        Dim dtLinha As New DataTable

        Dim dtFima As New DataTable

        Try

            MostrarNatela("Curvas")

            ' Source rows must carry id_abc, tp_abc and pc_abc; the key and percentage values are
            ' trimmed before they are bound.
            dtLinha = ClassDbf.BuscaCurvas()

            oComando.CommandText = String.Empty

            For I As Integer = 0 To dtLinha.Rows.Count - 1

                MostrarNatela("Curvas", dtLinha.Rows.Count - 1, I)

                Try

                    dtFima = New DataTable

                    oComando.CommandText = CommandCnvsql.SelectCurvas
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@IDEABC", Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("id_abc")))
                        .AddWithValue("@FLGABC", Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("tp_abc")))
                        ' The store code comes from drEmpresa and is trimmed, so padded values in
                        ' the company row still match stored keys.
                        .AddWithValue("@CODLOJA", Auxiliares.Publicas.drEmpresa("COD_LOJA").trim)
                    End With

                    ' The lookup uses the same key as the write: id_abc, tp_abc and the store
                    ' code, so one curve exists per key and store.
                    ' GenericReadSql answers False when no row comes back: that is the insert case.
                    If _sqlAdapter.GenericReadSql(dtFima, oComando, "Curvas") OrElse dtFima.Rows.Count = 0 Then
                        If dtFima.Rows.Count > 0 Then
                            oComando.CommandText = CommandCnvsql.UpdateCurvas
                        Else
                            oComando.CommandText = CommandCnvsql.InsertCurvas
                        End If
                    End If

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@IDEABC", Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("id_abc")))
                        .AddWithValue("@FLGABC", Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("tp_abc")))
                        .AddWithValue("@PERABC", Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("pc_abc")))
                        ' The change date written is the company's billing date from drEmpresa,
                        ' not the clock time.
                        .AddWithValue("@DTAULTALTERACAO", Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))
                        .AddWithValue("@CODLOJA", Auxiliares.Publicas.drEmpresa("COD_LOJA").trim)

                    End With

                    Curvas = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch ex As SqlException

                    ' A drop reported as -1 is shown as a message and the same row is tried again,
                    ' with no cap on how many times.
                    If ex.Number = -1 Then

                        Me.Mensagem("CURVAS -->" & vbNewLine & "Ide_Curvas = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("id_abc")) & " e " & "Flg_Curvas = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("tp_abc")) & vbNewLine & "Mensagem : " & vbNewLine & _sMsgQueda & vbNewLine, True)
                        ' Stepping the index back lets Next bring it back to the same row; for
                        ' example a failure at I = 5 sets 4 and Next returns to 5.
                        I = I - 1

                    ElseIf ex.Number = 0 Or ex.Number = -2 Then

                        ' If reconnecting fails, the method returns whatever result the last
                        ' written row left.
                        If Not Conectar("CURVAS") Then Exit Function

                        I = I - 1

                    ElseIf ex.Number <> 2627 Then
                        ' 2627 is the SQL Server duplicate-key error, so a row that is already
                        ' present is skipped without a message.
                        Me.Mensagem("CURVAS -->" & vbNewLine & "Ide_Curvas = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("id_abc")) & " e " & "Flg_Curvas = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("tp_abc")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine & "Numero: " & ex.Number)
                    End If

                Catch ex As Exception
                    ' Non-SQL errors, such as a bad cast, are reported with the row's key and the
                    ' loop moves on to the next row.
                    Me.Mensagem("CURVAS -->" & vbNewLine & "Ide_Curvas = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("id_abc")) & " e " & "Flg_Curvas = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("tp_abc")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                End Try

            Next

        Catch ex As Exception
            ' Only an error outside the row loop, such as one from BuscaCrediario's sibling
            ' BuscaCurvas, makes the method return False directly.
            Me.Mensagem("ERRO CURVA -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same select-then-update-or-insert flow as Curvas, keyed by the store, the number of
    ''' instalments, the period and the starting number.
    ''' </summary>
    Private Function Crediario() As Boolean

        Dim dtLinha As New DataTable

        Dim dtFima As New DataTable

        Try

            MostrarNatela("Crediario")

            dtLinha = ClassDbf.BuscaCrediario()

            oComando.CommandText = String.Empty

            For I As Integer = 0 To dtLinha.Rows.Count - 1

                MostrarNatela("Crediario", dtLinha.Rows.Count - 1, I)

                Try

                    dtFima = New DataTable

                    oComando.CommandText = CommandCnvsql.SelectCrediario
                    With oComando.Parameters
                        .Clear()
                        ' The store code here comes from ProPublicas.sCodLoja, while Curvas takes
                        ' it from drEmpresa.
                        .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                        ' These key values are converted with no empty-value fallback, so a value
                        ' that cannot be converted throws here and the row goes to the generic
                        ' catch.
                        .AddWithValue("@QTDPARCELAS", Convert.ToInt32(dtLinha.Rows(I).Item("qt_tparc")))
                        .AddWithValue("@QTDPERIODO", Convert.ToInt32(dtLinha.Rows(I).Item("qt_perio")))
                        .AddWithValue("@NROINICIAL", Convert.ToInt32(dtLinha.Rows(I).Item("qt_iparc")))
                    End With

                    If _sqlAdapter.GenericReadSql(dtFima, oComando, "Curvas") OrElse dtFima.Rows.Count = 0 Then
                        If dtFima.Rows.Count > 0 Then
                            oComando.CommandText = CommandCnvsql.UpdateCrediario
                        Else
                            oComando.CommandText = Almevik.StringConexao.InsertCrediario
                        End If
                    End If

                    ' Parameters are rebuilt so the write gets the full set, including interest
                    ' and minimum value, which the lookup did not need.
                    With oComando.Parameters

                        .Clear()

                        ' Each numeric field falls back to 0 when its text is empty. For example,
                        ' an empty pc_juros binds @PERJUROS as 0 and does not fail the row.
                        If dtLinha.Rows(I).Item("qt_tparc").ToString <> String.Empty Then
                            .AddWithValue("@QTDPARCELAS", Convert.ToInt32(dtLinha.Rows(I).Item("qt_tparc")))
                        Else
                            .AddWithValue("@QTDPARCELAS", 0)
                        End If

                        If dtLinha.Rows(I).Item("qt_perio").ToString <> String.Empty Then
                            .AddWithValue("@QTDPERIODO", Convert.ToInt32(dtLinha.Rows(I).Item("qt_perio")))
                        Else
                            .AddWithValue("@QTDPERIODO", 0)
                        End If

                        If dtLinha.Rows(I).Item("qt_iparc").ToString <> String.Empty Then
                            .AddWithValue("@NROINICIAL", Convert.ToInt32(dtLinha.Rows(I).Item("qt_iparc")))
                        Else
                            .AddWithValue("@NROINICIAL", 0)
                        End If

                        If dtLinha.Rows(I).Item("pc_juros").ToString <> String.Empty Then
                            .AddWithValue("@PERJUROS", Convert.ToDecimal(dtLinha.Rows(I).Item("pc_juros")))
                        Else
                            .AddWithValue("@PERJUROS", 0)
                        End If

                        If dtLinha.Rows(I).Item("vl_minim").ToString <> String.Empty Then
                            .AddWithValue("@VLRMINIMO", Convert.ToDecimal(dtLinha.Rows(I).Item("vl_minim")))
                        Else
                            .AddWithValue("@VLRMINIMO", 0)
                        End If

                        ' Every row is written with the same fixed user code.
                        .AddWithValue("@CODUSUARIO", "XXXXX")
                        .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)

                    End With

                    ' As in Curvas, the result reflects only the last row that ran.
                    Crediario = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch ex As SqlException

                    If ex.Number = -1 Then

                        Me.Mensagem("CREDIARIO -->" & vbNewLine & _
                                    "Qtd_Parcelas = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("qt_tparc")) & " e " & _
                                    "Qtd_Periodo = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("qt_perio")) & " e " & _
                                    "Nro_Inicial = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("qt_iparc")) & vbNewLine & "Mensagem : " & vbNewLine & _sMsgQueda & vbNewLine, True)

                        ' Steps back so Next retries this same plan after the drop message.
                        I = I - 1

                    ElseIf ex.Number = 0 Or ex.Number = -2 Then

                        ' On a timeout or lost connection the row is retried only if Conectar
                        ' restores the link; otherwise the method ends at once.
                        If Not Conectar("CREDIARIO") Then Exit Function

                        I = I - 1

                    ElseIf ex.Number <> 2627 Then
                        Me.Mensagem("CREDIARIO -->" & vbNewLine & _
                                    "Qtd_Parcelas = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("qt_tparc")) & " e " & _
                                    "Qtd_Periodo = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("qt_perio")) & " e " & _
                                    "Nro_Inicial = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("qt_iparc")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine & "Numero: " & ex.Number)
                    End If

                Catch ex As Exception
                    Me.Mensagem("CREDIARIO -->" & vbNewLine & _
                                "Qtd_Parcelas = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("qt_tparc")) & " e " & _
                                "Qtd_Periodo = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("qt_perio")) & " e " & _
                                "Nro_Inicial = " & Microsoft.VisualBasic.Trim(dtLinha.Rows(I).Item("qt_iparc")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                End Try

            Next

        Catch ex As Exception
            Me.Mensagem("ERRO CREDIARIO -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Loads every product line once, then for each commission row whose Gr_com_p names an existing
    ''' line inserts the rep and seller percentages for that group and line. If the product-line
    ''' read returns no data, the method returns True without writing anything.
    ''' </summary>
    Private Function DadosComissao() As Boolean

        'TRABALHAR O GRUPO_COMISSÃO, ONDE CONSIDERO A COMISSÃO NA LINHA DE PRODUTO

        Dim dtTemp As New DataTable

        Try

            Dim dtFima As New DataTable

            Dim dComRepVen As Decimal, dComVend As Decimal

            MostrarNatela("Dados Comissão")

            dtTemp = ClassDbf.BuscaVenCom()

            oComando.CommandText = CommandCnvsql.SelectLinhaProduto

            ' dtFima is searched in memory for each row below, so the product-line table is read
            ' only once and not per row.
            If _sqlAdapter.GenericReadSql(dtFima, oComando, "Linha") Then

                oComando.CommandText = String.Empty

                For ii As Integer = 0 To dtTemp.Rows.Count - 1

                    Try

                        With dtTemp.Rows(ii)

                            Dim DRParProd() As DataRow = Nothing

                            If .Item("Gr_com_p").ToString.Trim <> String.Empty Then

                                ' The code is trimmed before it is matched; for example " 12 "
                                ' becomes the filter COD_LINHA_PRODUTO = '12'.
                                DRParProd = dtFima.Select("COD_LINHA_PRODUTO = '" & .Item("Gr_com_p").ToString.Trim & "'")

                            End If

                            ' Rows with an empty group code or an unknown product line are skipped
                            ' without a message.
                            If DRParProd IsNot Nothing AndAlso DRParProd.Length > 0 Then

                                If .Item("Pc_com").ToString <> String.Empty Then
                                    dComRepVen = Convert.ToDecimal(.Item("Pc_com"))
                                Else
                                    dComRepVen = 0
                                End If

                                If .Item("Pc_vend").ToString <> String.Empty Then
                                    dComVend = Convert.ToDecimal(.Item("Pc_vend"))
                                Else
                                    dComVend = 0
                                End If

                                ' Rows with nothing to pay are not written; for example Pc_com "0"
                                ' and an empty Pc_vend give 0 and 0, so no insert runs.
                                If dComRepVen > 0 OrElse dComVend > 0 Then

                                    ' This command text is built with the values already in it, so
                                    ' the parameter collection is not filled for it.
                                    oComando.CommandText = CommandCnvsql.InsertGrupoComissaoLinha(Almevik.ProPublicas.sCodLoja, .Item("Gr_com_v").ToString, .Item("Gr_com_p").ToString, dComRepVen, dComVend)

                                    DadosComissao = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                                End If

                            End If

                        End With

                    Catch ex As SqlException

                        If ex.Number = -1 Then

                            Me.Mensagem("DadosComissao --> " & vbNewLine & "Grupo = " & Microsoft.VisualBasic.Trim(dtTemp.Rows(ii).Item("Gr_com_v")) & "e " & "Linha = " & Microsoft.VisualBasic.Trim(dtTemp.Rows(ii).Item("Gr_com_p")) & vbNewLine & "Mensagem : " & vbNewLine & _sMsgQueda & vbNewLine, True)

                            ' Steps back so Next returns to the same commission row after the
                            ' drop.
                            ii = ii - 1

                        ElseIf ex.Number = 0 Or ex.Number = -2 Then

                            If Not Conectar("DadosComissao") Then Exit Function

                            ii = ii - 1

                        ElseIf ex.Number <> 2627 Then

                            Me.Mensagem("DadosComissao --> " & vbNewLine & "Grupo = " & Microsoft.VisualBasic.Trim(dtTemp.Rows(ii).Item("Gr_com_v")) & "e " & "Linha = " & Microsoft.VisualBasic.Trim(dtTemp.Rows(ii).Item("Gr_com_p")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine & "Numero: " & ex.Number)

                        End If

                    Catch ex As Exception
                        Me.Mensagem("DadosComissao --> " & vbNewLine & "Grupo = " & Microsoft.VisualBasic.Trim(dtTemp.Rows(ii).Item("Gr_com_v")) & "e " & "Linha = " & Microsoft.VisualBasic.Trim(dtTemp.Rows(ii).Item("Gr_com_p")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                    End Try
                Next
            Else
                DadosComissao = True
            End If

        Catch ex As Exception
            ' The outer catch sets no result, so the method returns the last row's result or the
            ' default False.
            Me.Mensagem("DadosComissao" & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Asks for confirmation, with No as the default button, and only then runs oComando as it
    ''' stands while an alert is shown. CommandText is not set here, so the caller must load the
    ''' delete command first. A No answer returns False without touching the database.
    ''' </summary>
    Private Function DeletaTabelas() As Boolean

        Try

            DeletaTabelas = False

            If MessageBox.Show(Me, "Tem Certeza Que Deseja Iniciar Registros?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                oMsg = New Auxiliares.FrmShowAlert
                oMsg.lblMSG.Text = "Deletando as Tabelas"
                oMsg.Show()
                oMsg.Refresh()
                oMsg.lblMSG.Refresh()
                DeletaTabelas = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)
            End If

        Catch ex As SqlException
            ' On a timeout or lost connection it tries to reconnect, but still returns False so
            ' the caller knows the delete did not run.
            If ex.Number = 0 Or ex.Number = -2 Then
                DeletaTabelas = False
                Conectar("ACOMP_PRODUTO")
            Else
                Throw New Exception("Erro DeletaTabelas" & vbNewLine & ex.Message)
            End If
        Catch ex As Exception
            Throw New Exception("Erro DeletaTabelas" & vbNewLine & ex.Message)
        Finally
            ' The alert is closed in Finally so it goes away on success, on a No answer and on
            ' errors alike.
            Auxiliares.Auxiliar.FechaShow(oMsg)
            ' Lets the form repaint after the alert closes before control returns.
            Application.DoEvents()
        End Try

    End Function

    ''' <summary>
    ''' Reads the item's four discount percentages and ordered quantity from drI and passes them
    ''' with the sale value and sIdAcucli to Rtdsc002, which returns its result through strDesc.
    ''' </summary>
    Private Shared Sub DescItem(ByVal dVlVda As Decimal, ByVal sIdAcucli As String, ByVal drI As DataRow, ByRef strDesc As Almevik.Desconto.strRetorno)

        Dim vPer1 As Decimal, vPer2 As Decimal, vPer3 As Decimal, vPer4 As Decimal

        Try

            ' A percentage is used only when it is present and above zero. Empty, zero or negative
            ' values leave it at 0; for example PC_DSC1 "10", PC_DSC2 "" and PC_DSC3 "-5" give 10,
            ' 0 and 0.
            If drI("PC_DSC1").ToString <> String.Empty Then
                If Convert.ToDecimal(drI("PC_DSC1")) > 0 Then
                    vPer1 = Convert.ToDecimal(drI("PC_DSC1"))
                End If
            End If

            If drI("PC_DSC2").ToString <> String.Empty Then
                If Convert.ToDecimal(drI("PC_DSC2")) > 0 Then
                    vPer2 = Convert.ToDecimal(drI("PC_DSC2"))
                End If
            End If

            If drI("PC_DSC3").ToString <> String.Empty Then
                If Convert.ToDecimal(drI("PC_DSC3")) > 0 Then
                    vPer3 = Convert.ToDecimal(drI("PC_DSC3"))
                End If
            End If

            If drI("PC_DSCX").ToString <> String.Empty Then
                If Convert.ToDecimal(drI("PC_DSCX")) > 0 Then
                    vPer4 = Convert.ToDecimal(drI("PC_DSCX"))
                End If
            End If

            Dim iQtdFat As Decimal

            ' An empty quantity is sent as 0 instead of failing the conversion.
            If drI("QT_PED").ToString <> String.Empty Then
                iQtdFat = Convert.ToDecimal(drI("QT_PED"))
            Else
                iQtdFat = 0
            End If

            ' The fifth and ninth arguments are always passed as 0 from here.
            Almevik.Desconto.Rtdsc002(vPer1, vPer2, vPer3, vPer4, 0, dVlVda, sIdAcucli, iQtdFat, 0, strDesc)

        Catch ex As SqlException

            ' SQL errors reach the caller unwrapped, so callers can still switch on
            ' SqlException.Number as the writers above do.
            Throw ex

        Catch ex As Exception

            ' Any other error, such as a non-numeric percentage, is wrapped with the method name.
            Throw New Exception("DescItem" & vbNewLine & ex.Message)

        End Try

    End Sub

#End Region

End Class
