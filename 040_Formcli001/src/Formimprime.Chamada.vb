' Lets the user pick one client report from a single-column grid and then runs the filter dialogs
' and the generator for that report. Load fills the grid, and each row's position is the case
' number that Chamada branches on. Chamada fills shared form fields such as datainicio, datafinal,
' _sCodLoja, arrSelCon and dtTababc. Some cases then generate their report and exit. The others
' fall through to a common tail that calls preenche and passes sPath to SReport.EnvImp. consulta
' loads client rows into drPesquisa through the same shared oComando and oAdo objects.
Imports System.Data.SqlClient
Imports System.IO
Imports Conexao.GenericCommand
Imports Auxiliares.FormPacienteCliente
Imports TorneRia
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports System
Imports System.Threading
Imports Almevik

Partial Public Class Formimprime
    Inherits System.Windows.Forms.Form

#Region "Declarações"
#Region "Variáveis"


#End Region        '' Variaves Globais
#Region "Methodos"   '' Methodos Globais

    ''' <summary>
    ''' Runs the report for the selected grid row. Each case shows its own dialogs, and cancelling
    ''' any of them exits early without closing the form. The form closes only when the flow reaches
    ''' the end of the Try block.
    ''' </summary>
    Private Sub Chamada()
        Dim iCont As Int32 = 0
        Dim _frmRelcli As New Formrelcli
        Dim _frmSelConvenio As New SelCon001
        Dim _frmLoja As New FormLoja
        oShowAlert = New Auxiliares.FrmShowAlert
        ' The row index is captured before any dialog opens, and this saved value is the one
        ' passed to preenche in the common tail.
        iCont = RelatorioDataGridView.CurrentCell.RowIndex
        Try
            ' The default store filter is the logged store's code wrapped in quotes, for example
            ' 01 becomes '01', so it can go straight into a SQL list of codes.
            _sCodLoja = "'" & ProPublicas.sCodLoja & "'"

            Refresh()

            ' The case numbers follow the row order built in Load. Cases ending in Exit Sub skip
            ' the common tail below; cases 2, 3, 4, 5 and 9 reach it.
            Select Case RelatorioDataGridView.CurrentCell.RowIndex
                Case Is = 0    '' ATIVO
                    ' The static relatorio flag is raised before the filter dialog opens, and the
                    ' common tail lowers it again after preenche.
                    Formrelcli.relatorio = True
                    _frmRelcli.ShowDialog(Me)

                    ' F9 set to True means the filter dialog was cancelled, so the report is
                    ' abandoned.
                    If Formrelcli.F9 = False Then

                        ' The dependents question appears only for tipo "4". arrSelCon is replaced
                        ' only when at least one agreement was selected; otherwise it keeps its
                        ' earlier value.
                        If Formrelcli.sTipo = "4" Then
                            If MessageBox.Show("Gerar Dependentes ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                _frmSelConvenio.ShowDialog(Me)
                                If _frmSelConvenio.arrConvenio.Count > 0 Then
                                    arrSelCon = _frmSelConvenio.arrConvenio
                                End If
                            End If
                        End If

                        _frmDat.faturamentoLabel.Text = "Data do Cadastro"
                        _frmDat.ShowDialog(Me)
                        ' Cancelling the date dialog does not abort this report. Both dates are
                        ' cleared and RelCli001 still runs.
                        If Not _frmDat.bF9 Then
                            ''------------------------ DATA FORM -----------------------------
                            datainicio = oData.CToS(_frmDat.sDtInicio)
                            datafinal = oData.CToS(_frmDat.sDtFinal)
                        Else
                            datainicio = String.Empty
                            datafinal = String.Empty
                        End If
                    Else
                        Exit Sub
                    End If
                    ' RelCli001 is called with "A" here and with "E" in case 8, then exits, so
                    ' this report never reaches the common tail.
                    RelCli001(CChar("A"))
                    Exit Sub

                Case Is = 2 '' CONTAS VENCIDAS

                    Formrelcli.relatorio = True
                    _frmRelcli.ShowDialog(Me)
                    If Formrelcli.F9 = False Then

                        ''Informando a data final com o dia de hoje

                        datafinal = oData.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO")))

                        ' With several stores, the chosen codes are joined as a quoted,
                        ' comma-separated list; stores 01 and 03 give '01','03'. If the dialog is
                        ' left or nothing is chosen, the default from the start of the method
                        ' stays.
                        If ProPublicas.bMultiloja Then
                            _frmLoja.ShowDialog(Me)          ''ESCOLHE QUAIS LOJAS DESEJA PRA REALIZAR O RELATORIO 
                            If _frmLoja.bSair = False Then
                                If _frmLoja.arrCodLojas.Count > 0 Then
                                    _sCodLoja = String.Empty
                                    For i = 0 To _frmLoja.arrCodLojas.Count - 1
                                        If _sCodLoja <> String.Empty Then
                                            _sCodLoja &= ","
                                        End If
                                        _sCodLoja &= "'" & _frmLoja.arrCodLojas(i) & "'"      ''SEPARA AS LOJAS ESCOLHIDAS POR , PRA RETORNAR NA CONSULTA
                                    Next
                                End If
                            End If
                        Else
                            '' MESSAGEBOX PERGUNTANDO SE DESEJA REALIZAR APENAS O RELATORIO DA LOJA LOGADA

                            If MessageBox.Show(Me, "Gerar Relatório Somente da Loja?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                _sCodLoja = "'" & ProPublicas.sCodLoja & "'"
                            Else
                                _sCodLoja = String.Empty
                            End If
                        End If
                    Else
                        Exit Sub
                    End If

                Case Is = 3 '' Contas_Totalizadas

                    Formrelcli.relatorio = True
                    _frmRelcli.ShowDialog(Me)

                    If Formrelcli.F9 = False Then

                        ' Unlike case 2, an empty store selection explicitly falls back to the
                        ' logged store, and no question is asked when there is only one store.
                        If ProPublicas.bMultiloja Then
                            _frmLoja.ShowDialog(Me)                  ''SELECIONA LOJAS QUE DESEJA FAZER O RELATÓRIO
                            If _frmLoja.bSair = False Then
                                If _frmLoja.arrCodLojas.Count > 0 Then       ''MONTA VARIÁVEL COM AS CODIGO_LOJA SELECIONADAS
                                    _sCodLoja = String.Empty
                                    For i = 0 To _frmLoja.arrCodLojas.Count - 1
                                        If _sCodLoja <> String.Empty Then
                                            _sCodLoja &= ","

                                        End If
                                        _sCodLoja &= "'" & _frmLoja.arrCodLojas(i) & "'"
                                    Next
                                Else
                                    _sCodLoja = "'" & ProPublicas.sCodLoja & "'"
                                End If
                            End If
                        End If
                    Else
                        Exit Sub
                    End If

                Case Is = 4
                    ' sQtd collects the digits of the current percentage while the configuration
                    ' string is parsed. sQtdAcu holds the class letter given to each row.
                    Dim sQtd As New String(CType(String.Empty, Char()))
                    Dim sQtdAcu As New String(CType(String.Empty, Char()))
                    Dim sAuxiliar As New String(CType(String.Empty, Char()))

                    drDepe = Nothing
                    dtTable = New DataTable
                    ' Both rows and columns are cleared so a repeated run does not stack a second
                    ' curve. The three columns hold the value share, the item share and the class
                    ' letter.
                    dtTababc.Rows.Clear()
                    dtTababc.Columns.Clear()
                    dtTababc.Columns.Add("Valor_abc")
                    dtTababc.Columns.Add("Itens_abc")
                    dtTababc.Columns.Add("Tb_abc")

                    ' This default split is sent to Configuracao under "CURVAS - CLIENTES" /
                    ' "VALORES" with "RW". If the result comes back empty, the default is
                    ' restored.
                    sAuxiliar = "50;30;20;"  ''PADRAO

                    ProPublicas.Configuracao(Me, "CURVAS - CLIENTES",
                                            "VALORES", sAuxiliar,
                                            ProPublicas.ConfiguracaoEnum.Configuracao, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.usuario,
                                            "RW")

                    If sAuxiliar = String.Empty Then
                        sAuxiliar = "50;30;20;"
                    End If
                    ' The parser position and both totals are reset so nothing from an earlier run
                    ' leaks into this one.
                    x = 0
                    sTotalGeral = String.Empty
                    sItensGeral = String.Empty
                    dtTable = Nothing

                    Formrelcli.relatorio = True
                    _frmRelcli.ShowDialog(Me)

                    If Formrelcli.F9 = False Then
                        _frmDat.faturamentoLabel.Text = "Data do Faturamento"
                        _frmDat.ShowDialog(Me)
                        ' If the date dialog is cancelled, the totals stay empty and no curve rows
                        ' are built. The flow still continues to the common tail.
                        If _frmDat.bF9 = False Then
                            ''------------------------ DATA FORM -----------------------------
                            datainicio = oData.CToS(_frmDat.sDtInicio)
                            datafinal = oData.CToS(_frmDat.sDtFinal)

                            ''------------- INFORMANDO PARÂMETROS PARA O FILL
                            drDepe = Nothing
                            dtTable = Nothing

                            oComando.Connection = GenericCommand.GenericConnection

                            ' "V" asks for the value total. The dates are padded to 00:00:00 and
                            ' 23:59:59, so the whole final day is included.
                            oComando.CommandText = ComandoTxt.Relatorio_Curva("V", datainicio & " 00:00:00", datafinal & " 23:59:59",
                                                                              Formrelcli.sGrupo, Formrelcli.sSetor, Formrelcli.sTipo)
                            oAdo.GenericReadSql(dtTable, oComando, "VENDA", Nothing, True)
                            ' The value total is read from the first row's "total" column and kept
                            ' only when it is not blank.
                            If dtTable.Rows(0).Item("total").ToString <> "" Then
                                drDepe = dtTable.Select

                                sTotalGeral = drDepe(0).Item("total").ToString
                            End If
                            dtTable = New DataTable

                            oComando.Connection = GenericCommand.GenericConnection
                            ' A second query with "Q" gets the quantity total, which is read from
                            ' the "qtd" column into sItensGeral.
                            oComando.CommandText = ComandoTxt.Relatorio_Curva("Q", datainicio & " 00:00:00", datafinal & " 23:59:59",
                                                                              Formrelcli.sGrupo, Formrelcli.sSetor, Formrelcli.sTipo)

                            oAdo.GenericReadSql(dtTable, oComando, "VENDA", Nothing, True)

                            If dtTable.Rows(0).Item("qtd").ToString <> "" Then
                                drDepe = dtTable.Select

                                sItensGeral = drDepe(0).Item("qtd").ToString
                            End If
                        End If

                        ' The curve is built only when both totals were found.
                        If sTotalGeral.ToString.Equals(String.Empty) = False And sItensGeral.ToString.Equals(String.Empty) = False Then
                            ' The parser walks the string one character at a time and collects
                            ' characters until a ";" closes a segment. A last segment without a
                            ' trailing ";" is never added, so "50;30;20" yields only two rows.
                            While x < sAuxiliar.Length
                                If sAuxiliar.Substring(x, 1) <> ";" Then
                                    sQtd += sAuxiliar.Substring(x, 1)
                                    x += 1
                                ElseIf sAuxiliar.Substring(x, 1) = ";" Then

                                    ' The letter depends on how many rows already exist: the first
                                    ' segment gets A, the second B, and so on up to J for the
                                    ' tenth. Any later segment keeps J.
                                    If dtTababc.Rows.Count = 0 Then
                                        sQtdAcu = "A"
                                    ElseIf dtTababc.Rows.Count = 1 Then
                                        sQtdAcu = "B"
                                    ElseIf dtTababc.Rows.Count = 2 Then
                                        sQtdAcu = "C"
                                    ElseIf dtTababc.Rows.Count = 3 Then
                                        sQtdAcu = "D"
                                    ElseIf dtTababc.Rows.Count = 4 Then
                                        sQtdAcu = "E"
                                    ElseIf dtTababc.Rows.Count = 5 Then
                                        sQtdAcu = "F"
                                    ElseIf dtTababc.Rows.Count = 6 Then
                                        sQtdAcu = "G"
                                    ElseIf dtTababc.Rows.Count = 7 Then
                                        sQtdAcu = "H"
                                    ElseIf dtTababc.Rows.Count = 8 Then
                                        sQtdAcu = "I"
                                    ElseIf dtTababc.Rows.Count = 9 Then
                                        sQtdAcu = "J"
                                    End If

                                    ' Worked example: with a total of 1000, a qtd of 200 and
                                    ' "50;30;20;", the rows are (500, 100, A), (300, 60, B) and
                                    ' (200, 40, C). Val returns 0 for a segment that is not
                                    ' numeric.
                                    sAuxValor = (Val(sQtd) * CDbl(sTotalGeral) / 100)
                                    sAuxItens = (Val(sQtd) * CDbl(sItensGeral) / 100)
                                    dtTababc.Rows.Add(sAuxValor, sAuxItens, sQtdAcu)
                                    sQtd = String.Empty
                                    x += 1
                                End If
                            End While
                        End If
                    Else
                        Exit Sub
                    End If
                Case Is = 5 ''Positivação diária/quinzenal/mensal;

                    ' A fresh Formrelcli instance is used here, instead of the one created at the
                    ' top of the method.
                    _frmRelcli = New Formrelcli
                    Formrelcli.relatorio = True

                    _frmRelcli.ShowDialog(Me)
                    If Formrelcli.F9 Then
                        Exit Sub
                    End If
                    ' dias is reset to 0 before the day dialog, so a 0 afterwards means no period
                    ' was chosen.
                    dias = 0
                    _frmDia.ShowDialog(Me)
                    If CInt(dias) = 0 Then
                        Exit Sub
                    End If

                Case Is = 6 ''Venda produto por cliente;

                    ' The Finally block closes the alert whether RelCli006 succeeds or throws. The
                    ' exception is rethrown to the outer handler, which shows it.
                    Try
                        Try
                            RelCli006()
                        Catch ex As Exception
                            Throw ex
                        Finally
                            If oShowAlert.Visible Then
                                oShowAlert.Close()
                            End If
                        End Try

                        ' An empty sPath means the generator produced no file for this selection.
                        If sPath <> String.Empty Then
                            SReport.EnvImp("Relatório Gerado Com Sucesso !", sImp, sPath, Me, "")
                        Else
                            MessageBox.Show("Não Há Relatório Para Esta Seleção !",
                                                    "Atenção",
                                                    MessageBoxButtons.OK,
                                                    MessageBoxIcon.Information,
                                                    MessageBoxDefaultButton.Button1)

                        End If

                        Exit Sub
                    Catch ex As Exception
                        Throw ex
                    End Try

                Case Is = 7 ''Quitação diária.

                    ' RelCli005 runs without any filter dialog or alert handling in this method,
                    ' and its result is judged only by sPath.
                    RelCli005()
                    If sPath <> String.Empty Then
                        SReport.EnvImp("Relatório Gerado Com Sucesso !", sImp, sPath, Me, "")
                    Else
                        MessageBox.Show("Não Há Relatório Para Esta Seleção !",
                                                 "Atenção",
                                                 MessageBoxButtons.OK,
                                                 MessageBoxIcon.Information,
                                                 MessageBoxDefaultButton.Button1)
                    End If

                    Exit Sub

                ' Unlike case 0, this case has no date step, and RelCli001 receives "E".
                Case Is = 8 ''Relatórios>Clientes>Inativos
                    Formrelcli.relatorio = True
                    _frmRelcli.ShowDialog(Me)
                    If Formrelcli.F9 = True Then
                        Exit Sub
                    Else
                        RelCli001(CChar("E"))
                    End If
                    Exit Sub
                Case Is = 9 ''Faturamento por loja

                    Formrelcli.relatorio = True
                    _frmRelcli.ShowDialog(Me)
                    If Formrelcli.F9 Then
                        Exit Sub
                    End If

                    ' The selector is opened with sTipo "C". Its selection is copied into _oSele
                    ' before Sair is checked.
                    _frmSel = New Sel001.FrmSel001

                    _frmSel.sTipo = "C"
                    _frmSel.ShowDialog(Me)

                    _oSele = _frmSel.oSelecionado
                    If _frmSel.Sair Then
                        Exit Sub
                    End If

                    _frmDat.faturamentoLabel.Text = "Data do Faturamento"
                    _frmDat.ShowDialog(Me)
                    If _frmDat.bF9 = False Then
                        ''------------------------ DATA FORM -----------------------------
                        datainicio = oData.CToS(_frmDat.sDtInicio)
                        datafinal = oData.CToS(_frmDat.sDtFinal)

                        ' Only an empty dtTable and the connection are prepared here. The data is
                        ' gathered in preenche in the common tail.
                        dtTable = New DataTable

                        oComando.Connection = GenericCommand.GenericConnection
                    Else
                        Exit Sub
                    End If

                Case Is = 10 '' Vendas por loja

                    ' This case has its own error handler. Failures are shown here and the method
                    ' exits, so the outer handler and Close are skipped.
                    Try
                        Dim sArq As FileStream = Nothing
                        _frmDat.faturamentoLabel.Text = "Data do Faturamento"
                        _frmDat.ShowDialog()
                        If _frmDat.bF9 Then
                            Exit Sub
                        End If
                        ''------------------------ DATA FORM -----------------------------
                        datainicio = oData.CToS(_frmDat.sDtInicio)
                        datafinal = oData.CToS(_frmDat.sDtFinal)

                        If oShowAlert.Visible = False Then
                            oShowAlert.lblMSG.Text = "Consultando Banco de Dados..."
                            oShowAlert.Show()
                        End If
                        ' bgrava is set to False before the generator runs, as in case 11.
                        bgrava = False

                        ' RelGer206 receives sLinha, the empty FileStream variable, sPath and the
                        ' date range. sPath is then checked to decide between EnvImp and the
                        ' no-data message.
                        RelGer206(sLinha, sArq, sPath, datainicio, datafinal)

                        If oShowAlert.Visible Then
                            oShowAlert.Close()
                        End If

                        If sPath <> String.Empty Then
                            SReport.EnvImp("Relatório Gerado Com Sucesso !", sImp, sPath, Me, "")
                        Else
                            MessageBox.Show("Não Há Relatório Para Esta Seleção !",
                                                "Atenção",
                                                MessageBoxButtons.OK,
                                                MessageBoxIcon.Information,
                                                MessageBoxDefaultButton.Button1)
                        End If
                        Exit Sub
                    Catch ex As Exception
                        If oShowAlert.Visible Then
                            oShowAlert.Close()
                        End If
                        MessageBox.Show(ex.Message,
                                        "Atenção",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Error,
                                        MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End Try
                Case Is = 11 '' RELATORIO CATALOGO

                    Try
                        Dim sArq As FileStream = Nothing
                        ' A new alert instance is created, so the Visible check below applies to
                        ' this new form.
                        oShowAlert = New FrmShowAlert

                        Formrelcli.relatorio = True
                        _frmRelcli.ShowDialog()
                        If Formrelcli.F9 = False Then

                            _frmDat.faturamentoLabel.Text = "Data do Faturamento"
                            _frmDat.ShowDialog()
                            If _frmDat.bF9 Then
                                Exit Sub
                            End If
                            ''------------------------ DATA FORM -----------------------------

                            datainicio = oData.CToS(_frmDat.sDtInicio)
                            datafinal = oData.CToS(_frmDat.sDtFinal)

                            If oShowAlert.Visible = False Then
                                oShowAlert.lblMSG.Text = "Consultando Banco de Dados..."
                                oShowAlert.Show()
                            End If
                            bgrava = False

                            Try
                                RelCat006(sLinha, sArq, sPath, datainicio, datafinal)
                            Catch ex As Exception
                                Throw ex
                            Finally
                                If oShowAlert.Visible Then
                                    oShowAlert.Close()
                                End If
                            End Try
                            If sPath <> String.Empty Then
                                SReport.EnvImp("Relatório Gerado Com Sucesso !", sImp, sPath, Me, "")
                            Else
                                MessageBox.Show("Não há Relatório Para Esta Seleção !", "Atenção",
                                                MessageBoxButtons.OK,
                                                MessageBoxIcon.Information)
                            End If
                        End If
                        Exit Sub
                    Catch ex As Exception
                        Throw ex
                    End Try
                ' Boleto is checked last, but it is row 1 in the grid. Answering No fixes the
                ' client from publica.oCliDataRow. Yes leaves sCliente unset, so the title is
                ' chosen inside FormBol001.
                Case Is = 1 '' BOLETO
                    Dim _frmbol As New FormBol001
                    If MessageBox.Show("Seleciona Título Para Impressão ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        _frmbol.sCliente = publica.oCliDataRow("cod_cliente")
                    End If

                    _frmbol.sUser = ProPublicas.sUser

                    _frmbol.ShowDialog()
                Case Is = 12 '' Compras_Loja

                    ' Compras_Loja runs its own whole flow, and the method exits before the common
                    ' tail.
                    Compras_Loja()
                    Exit Sub
            End Select

            ' Row 1 is excluded from the tail, so after the boleto dialog the form simply closes.
            If RelatorioDataGridView.CurrentCell.RowIndex <> 1 Then
                Refresh()

                If oShowAlert.Visible = False Then
                    oShowAlert.lblMSG.Text = "Consultando Banco de Dados..."
                    oShowAlert.Show()
                End If

                oShowAlert.Refresh()
                ' DoEvents lets the alert paint its message before preenche blocks the UI thread.
                Application.DoEvents()
                ' preenche receives the row index captured at the start, not the grid's current
                ' row.
                preenche(iCont)
                oShowAlert.Close()
                Formrelcli.relatorio = False

                If oShowAlert.Visible Then
                    oShowAlert.Close()
                End If

                If sPath <> String.Empty Then
                    SReport.EnvImp("Relatório Gerado Com Sucesso !", sImp, sPath, Me, "")
                Else
                    MessageBox.Show("Não Há Relatório Para Esta Seleção !",
                                            "Atenção",
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Information,
                                            MessageBoxDefaultButton.Button1)
                End If
            End If
            ' The form closes after any case that reaches this point. Exits and errors leave it
            ' open.
            Close()

        Catch ex As Exception
            ' On any unhandled error, the message is shown and FechaShow is given the alert, so a
            ' visible progress window is not left on screen.
            MessageBox.Show(Me, ex.Message, "Erro Chamada", MessageBoxButtons.OK, MessageBoxIcon.Error)
            FechaShow(oShowAlert)
        End Try

    End Sub

    ''' <summary>
    ''' Loads client rows into drPesquisa, optionally filtered by group, sector, client and sex.
    ''' excluido also reads the clients whose status is 'E'.
    ''' </summary>
    Public Sub consulta(sGrupo As String, sSetor As String, sCliente As String, sSexo As String, Optional excluido As Boolean = False)

        Dim sConsulta = New String(CType(String.Empty, Char()))
        Dim sQuery = New String(CType(String.Empty, Char()))

        dtTable = Nothing

        Try

            ' The base SELECT comes from ComandoTxt.selectClienteProperty. Each branch below
            ' appends its own condition and ordering.
            sConsulta = ComandoTxt.selectClienteProperty("", "A", ChrW(0), String.Empty)

            ' With no filter at all, the WHERE clause is added here and only clients whose status
            ' is not 'E' are read, ordered by nome_fantasia.
            If sGrupo = String.Empty And sSetor = String.Empty And sCliente = String.Empty And sSexo = String.Empty Then

                sQuery = sConsulta & " WHERE STATUS_CLIENTE <> 'E' order BY nome_fantasia "

                oComando.Connection = GenericConnection
                oComando.CommandText = sQuery

                oAdo.GenericReadSql(dtTable, oComando, "Cliente", Nothing, True)

                drPesquisa = dtTable.Select

                ' A second read for status 'E' reuses dtTable, and drPesquisa is taken again from
                ' dtTable after it.
                If excluido Then
                    sQuery = sConsulta & " WHERE STATUS_CLIENTE = 'E' order by nome_fantasia "

                    oComando.Connection = GenericConnection
                    oComando.CommandText = sQuery

                    oAdo.GenericReadSql(dtTable, oComando, "Cliente", Nothing, True)

                    drPesquisa = dtTable.Select
                End If
            Else
                ' oFuncao.Consulta receives the base text and the filters. The suffix appended
                ' afterwards starts with "and", so the text it works with must already carry a
                ' WHERE condition.
                If excluido Then
                    oFuncao.Consulta(sConsulta, sGrupo, sSetor, sCliente, sSexo)

                    sQuery = sConsulta & " and STATUS_CLIENTE <> 'E' order BY nome_fantasia "

                    oComando.Connection = GenericConnection
                    oComando.CommandText = sQuery

                    oAdo.GenericReadSql(dtTable, oComando, "Cliente", Nothing, True)
                    drPesquisa = dtTable.Select

                    sQuery = sConsulta & " AND STATUS_CLIENTE = 'E' order by nome_fantasia "

                    oComando.Connection = GenericConnection
                    oComando.CommandText = sQuery

                    oAdo.GenericReadSql(dtTable, oComando, "Cliente", Nothing, True)
                    drPesquisa = dtTable.Select
                Else
                    oFuncao.Consulta(sConsulta, sGrupo, sSetor, sCliente, sSexo)

                    sQuery = sConsulta & " and STATUS_CLIENTE <> 'E' order BY nome_fantasia "

                    oComando.Connection = GenericConnection
                    oComando.CommandText = sQuery

                    oAdo.GenericReadSql(dtTable, oComando, "Cliente", Nothing, True)
                    drPesquisa = dtTable.Select
                End If
            End If
        Catch Ex As Exception
            ' The error is rethrown with a "Consulta" header line. Only the original message text
            ' is carried along.
            Throw New Exception("Consulta" & vbNewLine & Ex.Message)
        End Try

    End Sub

#End Region

#Region "Eventos"
    ' Events

    Private Sub Formimprime_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load resets the shared state that Chamada and the generators read, such as the curve
        ' table, sPath and the parser position x.
        x = 0
        dtTababc = New DataTable
        dtOffline = New DataTable
        dtTable = New DataTable
        drDepe = Nothing
        sPath = String.Empty
        iAuxCount = 0
        Try
            ' The connection is assigned once here, although several cases in Chamada assign it
            ' again before querying.
            oComando.Connection = GenericConnection

            RelatorioDataGridView.Columns.Clear()
            RelatorioDataGridView.Rows.Clear()

            RelatorioDataGridView.Columns.Add("RELATORIO", "RELATORIO")

            RelatorioDataGridView.Columns("RELATORIO").Visible = True
            RelatorioDataGridView.Columns("RELATORIO").Width = 325

            ' The order of these rows defines the case numbers in Chamada: ATIVO is 0, BOLETO is
            ' 1, and so on up to 12 for VENDAS POR LOJA.
            RelatorioDataGridView.Rows.Add("ATIVO")
            RelatorioDataGridView.Rows.Add("BOLETO")
            RelatorioDataGridView.Rows.Add("CONTAS VENCIDAS")
            RelatorioDataGridView.Rows.Add("CONTAS TOTALIZADAS")
            RelatorioDataGridView.Rows.Add("CURVAS VALOR E QUANTIDADE")
            RelatorioDataGridView.Rows.Add("DIAS SEM COMPRAS")
            RelatorioDataGridView.Rows.Add("ENCOMENDA")
            RelatorioDataGridView.Rows.Add("FICHA FINANCEIRA")
            RelatorioDataGridView.Rows.Add("INATIVO")
            RelatorioDataGridView.Rows.Add("PRODUTO POR CLIENTE")
            RelatorioDataGridView.Rows.Add("QUITAÇÃO DIÁRIA")
            RelatorioDataGridView.Rows.Add("TÍTULOS EM ABERTOS")
            RelatorioDataGridView.Rows.Add("VENDAS POR LOJA")

            ' The header is hidden, so the grid shows only the report names.
            RelatorioDataGridView.ColumnHeadersVisible = False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Formimprime_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Formimprime_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Timer1 is enabled in Shown rather than in Load, so its ticks begin only after the form
        ' is visible.
        Timer1.Enabled = True
    End Sub

#End Region
#End Region
End Class
