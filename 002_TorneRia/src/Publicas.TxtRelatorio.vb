' Produces each report the user marked in the shared ttRelatorio array, one after another, inside
' a single pass over that array. For each marked entry it builds a per-report, per-user TXT path
' in the startup folder and shows a progress alert. It then picks a generator by report code: a
' built-in routine or an external program. For the L1, PRA101, PRA102, PRALOJAS and EXTRATO codes,
' it first looks for an external program configured for the current client. If one is found, it
' stores the date range, order and consumer in configuration for that program and runs it, waiting
' for it to finish. Much of the state is shared at module level (sFile, oTable, oMsg, sExterno,
' the client and dependant rows, the dates, sCodLoja). The culture switch at the start is always
' undone in Finally.
Imports System.IO
Imports Auxiliares.Publicas
Imports Auxiliares
Imports Almevik
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Strings
Imports Conexao.Publicas.Conexao

Partial Public Module Publicas

    ''' <summary>
    ''' oRetorno is handed to every generator and, for external programs, saved as the "Ordem"
    ''' setting; oTela is the owner of the alert, dialogs and message boxes.
    ''' </summary>
    Public Function GeraTxtRelatorio(ByVal sUsuario As String, ByVal vendaDataGridView As DataGridView, ByRef oTela As IWin32Window,
                                     Optional ByVal oRetorno As String = "", Optional ByVal dDesconto As Decimal = 0) As Boolean
        Dim I As Integer, i0 As Integer, i1 As Integer
        Dim ware As TimeSpan = Nothing, oStream As FileStream = Nothing
        Dim oTblClientePai As DataTable = New DataTable
        Dim oColunas As FormColunas = New FormColunas, strRetorno As String

        Call ZeraVariaveis()

        Try
            ' Default for the ColPra102 read below; only "S" makes PRA102 open the column chooser.
            strRetorno = "N"

            ' Paired with CultureChange("V") in Finally, so the switch is undone even when a
            ' report throws.
            oData.CultureChange("A")

            ' Only entries with bMarcado set are processed, in array order; one failing report
            ' ends the loop for all later ones through the outer Catch.
            For I = 0 To ttRelatorio.Length - 1
                If ttRelatorio(I).bMarcado Then
                    ' The file name is the report code followed by the user, so code PRA101 and
                    ' user U01 give PRA101U01.TXT in the startup folder, and different users do
                    ' not share a file.
                    sFile = Application.StartupPath
                    objAUX.AjeitaPath(sFile, "\")
                    sFile &= ttRelatorio(I).sCodigo & sUsuario & ".TXT"

                    ' Shared oTable and dPrazo are reset for each report so a generator does not
                    ' start with the previous report's rows or term.
                    oTable = New DataTable
                    dPrazo = 0

                    ' Any alert left from the previous report is closed first, so only one alert
                    ' is open at a time.
                    Call Auxiliar.FechaShow(oMsg)
                    oMsg = New FrmShowAlert
                    oMsg.lblMSG.Text = "Verificando Relatório " & ttRelatorio(I).sCodigo
                    oMsg.Show(oTela)
                    ' Repaints are forced so the new text shows before the report work keeps the
                    ' UI thread busy.
                    oMsg.Refresh()
                    oMsg.lblMSG.Refresh()

                    Select Case ttRelatorio(I).sCodigo
                        Case "L1"
                            ' Cleared so a program name left from an earlier report in the loop
                            ' cannot carry over.
                            sExterno = String.Empty
                            sNroVda = String.Empty

                            ' For L1 the external program name comes from the client row's
                            ' DSC_EXTERNO column, not from configuration.
                            sExterno = oCliDataRow.Item("DSC_EXTERNO").ToString
                            If sExterno = String.Empty Then
                                ' No external program for this client, so the built-in layout
                                ' generator runs with the client code and the entry's sOrdem.
                                GeraTxtLayout(oCliDataRow.Item("COD_CLIENTE"), ttRelatorio(I).sOrdem, vendaDataGridView, "O"c, "-", "")
                            Else
                                ' Only the exact value "CELLETEC" prepares data first. The same
                                ' value is then also run as the program name.
                                If sExterno = "CELLETEC" Then
                                    AlimentaArquivoElletec(oCliDataRow.Item("COD_CLIENTE"), vendaDataGridView)
                                End If

                                'Inicio Gera TXT
                                Shell(CurDir() & "\" & Trim(sExterno.Replace(";", " ")), AppWinStyle.NormalFocus, True, -1)
                                'Fim Gera TXT
                            End If
                        Case "PRA101"
                            sExterno = String.Empty
                            ' The lookup key is the report code plus the trimmed client code; a
                            ' client code of " 42" gives "PRA101-42" in the RELATORIOS-EXTERNO
                            ' section.
                            Configuracao(oTela, "RELATORIOS-EXTERNO", "PRA101-" & Trim(oCliDataRow.Item("COD_CLIENTE").ToString), sExterno, ProPublicas.ConfiguracaoEnum.strTabela, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "RW")

                            ' An empty result means no program is configured for this client, so
                            ' the built-in PRA101 generator runs.
                            If sExterno = String.Empty Then
                                Configuracao(oTela, "Relatorio", "ColPra102", strRetorno, ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "RW")
                                Call Pra101(oRetorno, I, i0, ware, vendaDataGridView, oStream, oTela)
                            Else
                                ' These writes sit in a Try with an empty Catch, so a failed write
                                ' does not stop the Shell call below from running.
                                Try
                                    ' A date is written only when it differs from the default Date
                                    ' and passes TestData.
                                    If dateDe <> Nothing AndAlso objAUX.TestData(dateDe) Then
                                        ' The start date gets 00:00:00 and the end date 23:59:59,
                                        ' so the whole last day is in the range.
                                        Configuracao(oTela, "Pra101", "Inicio", oData.DToS(dateDe) & " 00:00:00", ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                    If dateAte <> Nothing AndAlso objAUX.TestData(dateAte) Then
                                        Configuracao(oTela, "Pra101", "Fim", oData.DToS(dateAte) & " 23:59:59", ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                    ' Ordem is written only when the caller gave a non-empty
                                    ' order.
                                    If oRetorno <> String.Empty Then Configuracao(oTela, "Pra101", "Ordem", oRetorno, "4", String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    ' The consumer of oDepDepDataRow wins; oDepDataRow's is used
                                    ' only when the first row is missing or has an empty
                                    ' COD_CONSUMIDOR; with neither, no Consumidor is written.
                                    If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                                        Configuracao(oTela, "Pra101", "Consumidor", oDepDepDataRow.Item("COD_CONSUMIDOR"), ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                                        Configuracao(oTela, "Pra101", "Consumidor", oDepDataRow.Item("COD_CONSUMIDOR"), ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                Catch ex As Exception
                                End Try

                                'Inicio Gera TXT
                                Shell(CurDir() & "\" & Trim(sExterno.Replace(";", " ")), AppWinStyle.NormalFocus, True, -1)
                                'Fim Gera TXT
                            End If
                        Case "PRA102"
                            sExterno = String.Empty
                            ' PRA102 reads its own external-program key and, unlike PRA101, reads
                            ' ColPra102 on both paths.
                            Configuracao(oTela, "RELATORIOS-EXTERNO", "PRA102-" & Trim(oCliDataRow.Item("COD_CLIENTE").ToString), sExterno, "1", String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "RW")

                            Configuracao(oTela, "Relatorio", "ColPra102", strRetorno, ProPublicas.ConfiguracaoEnum.strTabela, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "RW")

                            If sExterno = String.Empty Then
                                ' A new FormColunas for each PRA102 run, so choices from an
                                ' earlier run are not reused.
                                oColunas = New FormColunas

                                ' When ColPra102 is "S" the user picks the columns in a modal
                                ' dialog; otherwise all seven column flags are set on.
                                If strRetorno = "S" Then
                                    oColunas.ShowDialog(oTela)
                                Else
                                    With oColunas.strColunas
                                        .bApagar = True
                                        .bCodigo = True
                                        .bDesconto = True
                                        .bLimite = True
                                        .bNome = True
                                        .bSaldo = True
                                        .bValor = True
                                    End With
                                End If

                                ' The chosen column flags go to Pra102 along with the shared
                                ' stream and grid.
                                Call Pra102(oRetorno, I, i0, i1, vendaDataGridView, oStream, oColunas.strColunas, oTela)
                            Else
                                Try
                                    If dateDe <> Nothing AndAlso objAUX.TestData(dateDe) Then
                                        Configuracao(oTela, "Pra102", "Inicio", oData.DToS(dateDe) & " 00:00:00", ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                    If dateAte <> Nothing AndAlso objAUX.TestData(dateAte) Then
                                        Configuracao(oTela, "Pra102", "Fim", oData.DToS(dateAte) & " 23:59:59", ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                    If oRetorno <> String.Empty Then Configuracao(oTela, "Pra102", "Ordem", oRetorno, ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                                        Configuracao(oTela, "Pra102", "Consumidor", oDepDepDataRow.Item("COD_CONSUMIDOR"), ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                                        Configuracao(oTela, "Pra102", "Consumidor", oDepDataRow.Item("COD_CONSUMIDOR"), ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                Catch ex As Exception
                                End Try

                                'Inicio Gera TXT
                                Shell(CurDir() & "\" & Trim(sExterno.Replace(";", " ")), AppWinStyle.NormalFocus, True, -1)
                                'Fim Gera TXT
                            End If
                        Case "PRA103"
                            ' These codes have no external-program lookup and always use their
                            ' built-in generators.
                            Call Pra103(oRetorno, I, i0, ware, vendaDataGridView, oStream, oTela)
                        Case "PRA104"
                            Call Pra104(oRetorno, I, i0, vendaDataGridView, oStream, oTela)
                        Case "PRA105"
                            Call Pra105(oRetorno, I, i0, ware, vendaDataGridView, oStream, oTela)
                        Case "PRA106"
                            Call Pra106(oRetorno, I, oStream, vendaDataGridView, oTela)
                        Case "PRA111"
                            Call Pra111(oRetorno, I, i0, ware, vendaDataGridView, oStream, oTela)
                        Case "TKTDBCLI"
                            ' TKTDBCLI and CURVA get the per-user file path directly.
                            Call TKTDBCLI(oStream, sFile, oRetorno, vendaDataGridView, oTela)
                        Case "PRALOJAS"
                            sExterno = String.Empty
                            Configuracao(oTela, "RELATORIOS-EXTERNO", "PRALOJAS-" & Trim(oCliDataRow.Item("COD_CLIENTE").ToString), sExterno, ProPublicas.ConfiguracaoEnum.strTabela, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "RW")

                            If sExterno = String.Empty Then
                                ' An old file with the same name is removed so the report is
                                ' written from scratch.
                                If IO.File.Exists(sFile) Then File.Delete(sFile)

                                ' RelLojas returning False means no rows; the user is told and
                                ' nothing is printed.
                                If RelLojas(oStream, sFile) Then
                                    SReport.EnvImp("Relatório Gerado", "PRA101", sFile, oTela, sCodLoja)
                                Else
                                    MessageBox.Show(oTela, "Não Existe Dados Para Essa Seleção", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Else
                                Try
                                    If dateDe <> Nothing AndAlso objAUX.TestData(dateDe) Then
                                        Configuracao(oTela, "PraLojas", "Inicio", oData.DToS(dateDe) & " 00:00:00", ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                    If dateAte <> Nothing AndAlso objAUX.TestData(dateAte) Then
                                        Configuracao(oTela, "PraLojas", "Fim", oData.DToS(dateAte) & " 23:59:59", ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                    If oRetorno <> String.Empty Then Configuracao(oTela, "PraLojas", "Ordem", oRetorno, ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                                        Configuracao(oTela, "PraLojas", "Consumidor", oDepDepDataRow.Item("COD_CONSUMIDOR"), ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                                        Configuracao(oTela, "PraLojas", "Consumidor", oDepDataRow.Item("COD_CONSUMIDOR"), ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                Catch ex As Exception
                                End Try

                                'Inicio Gera TXT
                                Shell(CurDir() & "\" & Trim(sExterno.Replace(";", " ")), AppWinStyle.NormalFocus, True, -1)
                                'Fim Gera TXT
                            End If
                        Case "CURVA"
                            Call MaiorCompra(oStream, sFile, oRetorno, oTela)
                        Case "EXTRATO"
                            sExterno = String.Empty
                            Configuracao(oTela, "RELATORIOS-EXTERNO", "EXTRATO-" & Trim(oCliDataRow.Item("COD_CLIENTE").ToString), sExterno, ProPublicas.ConfiguracaoEnum.strTabela, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "RW")

                            If sExterno = String.Empty Then
                                If IO.File.Exists(sFile) Then File.Delete(sFile)

                                ' Unlike PRALOJAS, a False result from Extrato shows no message.
                                If Extrato(oStream, sFile) Then SReport.EnvImp("Relatório Gerado", "PED108", sFile, oTela, sCodLoja)
                            Else
                                Try
                                    If dateDe <> Nothing AndAlso objAUX.TestData(dateDe) Then
                                        Configuracao(oTela, "Extrato", "Inicio", oData.DToS(dateDe) & " 00:00:00", ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                    If dateAte <> Nothing AndAlso objAUX.TestData(dateAte) Then
                                        Configuracao(oTela, "Extrato", "Fim", oData.DToS(dateAte) & " 23:59:59", ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                    If oRetorno <> String.Empty Then Configuracao(oTela, "Extrato", "Ordem", oRetorno, ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                                        Configuracao(oTela, "Extrato", "Consumidor", oDepDepDataRow.Item("COD_CONSUMIDOR"), ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                                        Configuracao(oTela, "Extrato", "Consumidor", oDepDataRow.Item("COD_CONSUMIDOR"), ProPublicas.ConfiguracaoEnum.strExterno, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                                    End If
                                Catch ex As Exception
                                End Try

                                'Inicio Gera TXT
                                Shell(CurDir() & "\" & Trim(sExterno.Replace(";", " ")), AppWinStyle.NormalFocus, True, -1)
                                'Fim Gera TXT
                            End If
                        ' NOTA does nothing here; listing it keeps it out of the "not developed"
                        ' message.
                        Case "NOTA"
                        Case Else
                            ' Unknown codes only show a message; the loop then goes on to the next
                            ' marked report.
                            MessageBox.Show(oTela, "Relatório " & ttRelatorio(I).sCodigo & " Não Desenvolvido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Select
                End If
            Next
        Catch ex As Exception
            ' Any error is rethrown as a new exception whose text adds a prefix to the original
            ' message.
            Throw New Exception("Erro Gera Relatorio" & vbNewLine & ex.Message)
        Finally
            oData.CultureChange("V")

            ' The stream handed to the generators is closed here if one was set, whether or not a
            ' report failed.
            If oStream IsNot Nothing Then oStream.Close()

            ' Closes the last progress alert on every exit path.
            Auxiliar.FechaShow(oMsg)
        End Try
    End Function

End Module
