' Computes monthly ABC curve rankings for the store's products and writes them back to the
' database, and also holds helpers for user-session checks, bulk deletion of fiscal operations,
' disconnection and empty DataTable layouts. Curvas reads its checkpoint from web.cfg, then
' queries curve settings, product lines and products over the shared server connection before
' passing each line's rows to Quantidade and Valor. It sends the line-level SQL in one command and
' the per-product updates in batches, saving the last flushed product to web.cfg so an interrupted
' run can resume. All routines lean on shared state such as sCodLoja, sUser and drEmpresa.
Imports System.IO.FileMode
Imports Microsoft.VisualBasic
Imports System.Text
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports Conexao.Util
Imports Conexao.ADOSeven

Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao.GenericCommand
Imports Conexao.TConversao

Partial Public Class ProPublicas


    ''' <summary>
    ''' Runs only when the stored curve date is missing or its month differs from the billing month,
    ''' and shows progress in a modal-less alert that the Finally block always closes.
    ''' </summary>
    Public Shared Sub Curvas(wTela As IWin32Window, sTipoOcor As String)
        Dim dTableL As New DataTable
        Dim dTableP As New DataTable
        Dim dTableAp As New DataTable
        Dim dTableCr As New DataTable
        Dim drRank As DataRow()
        Dim drValor As DataRow()
        Dim drQuant As DataRow()
        Dim sRankQB As String = String.Empty
        Dim sRankVB As String = String.Empty
        Dim sDataCurva As String = String.Empty
        Dim sDataIni As String = String.Empty
        Dim sEnviaUpdate As String = String.Empty
        Dim sProdutoIni As String = String.Empty
        Dim sFilPoucMem As String = String.Empty
        Dim objData As New Auxiliares.Data
        Dim objsq3 As New System.Text.StringBuilder
        Dim bAtualizar As Boolean
        Dim objGenCommand As New Conexao.GenericCommand
        Dim objServer As Conexao.Util.Server
        Dim objGeneric As New Conexao.ADOSeven.GenericSql
        Dim frmShow As New Auxiliares.FrmShowAlert
        Try
            drRank = Nothing
            drValor = Nothing
            drQuant = Nothing
            frmShow.lblMSG.Text = "Iniciando Calculo de Curva"
            frmShow.Show(wTela)
            frmShow.Refresh()
            frmShow.lblMSG.Refresh()

            ' The "RW" mode reads each key and, judging by the later "W" calls, also makes sure it
            ' exists; the Debug/Verifica value read here is not used again in this routine.
            objINI.VarIni("Mensal", "Envio", sEnviaUpdate, CurDir() & "\web.cfg", "RW")
            objINI.VarIni("Mensal", "Data", sDataIni, CurDir() & "\web.cfg", "RW")
            objINI.VarIni("Mensal", "Produto", sProdutoIni, CurDir() & "\web.cfg", "RW")
            objINI.VarIni("Debug", "Verifica", sFilPoucMem, CurDir() & "\online.ini", "RW")
            ' Batch size for product updates; a missing or non-numeric value falls back to 200 and
            ' is written back so later runs see it.
            If Not objAUX.TestNumero(sEnviaUpdate) Then
                sEnviaUpdate = "200"
                objINI.VarIni("Mensal", "Envio", sEnviaUpdate, CurDir() & "\web.cfg", "W")
            End If
            If sDataIni <> String.Empty Then
                ' Only the month numbers are compared, so a stored month 4 against billing month 4
                ' skips the run, while a stored month 4 against billing month 5 recalculates using
                ' the stored date as the start of the period.
                If objData.DToDT(drEmpresa("DTA_FATURAMENTO")).Month = objData.SToD(sDataIni).Month Then
                Else
                    bAtualizar = True
                    sDataCurva = sDataIni
                End If
            Else
                bAtualizar = True
                Dim dtData As DateTime
                ' First run with no stored date: the period starts one month before the billing
                ' date.
                dtData = objData.DToDT(drEmpresa("DTA_FATURAMENTO")).AddMonths(-1)
                sDataCurva = objData.DToS(dtData)
            End If
            If bAtualizar Then

                frmShow.lblMSG.Text = "Verificando Conexao"
                frmShow.Refresh()
                frmShow.lblMSG.Refresh()
                ' Every query below needs this check to have opened the shared server connection;
                ' if it fails, nothing is calculated, but the date is still saved further down.
                If VerDadosInicial(wTela, objServer,
                                   Conexao.GenericCommand.GenericConnection, False, False,
                                   sCodLoja, True, False, False, TipoConexao.Sérver, False) Then
                    objGenCommand.Connection = Conexao.GenericCommand.GenericConnection
                    objGenCommand.CommandText = StringConexao.Curva(sCodLoja)

                    frmShow.lblMSG.Text = "Verificando Classificação das Cuvas"
                    frmShow.Refresh()
                    frmShow.lblMSG.Refresh()

                    If objGeneric.GenericReadSql(dTableCr, objGenCommand, "Curva", Nothing, True) Then
                        If dTableCr.Rows.Count > 0 Then
                            ' Rows with PER_ABC > 0 are the ranking bands, highest percentage
                            ' first, for quantity ('Q') and value ('V'); the rows with PER_ABC = 0
                            ' hold the fallback class letter in FLG_ABC.
                            drRank = dTableCr.Select("IDE_ABC = 'Q' AND PER_ABC > 0", "PER_ABC DESC")
                            drValor = dTableCr.Select("IDE_ABC = 'V' AND PER_ABC > 0", "PER_ABC DESC")
                            drQuant = dTableCr.Select("IDE_ABC = 'Q' AND PER_ABC = 0", "IDE_ABC")
                            ' Needs at least one 'Q' and one 'V' row with PER_ABC = 0, or indexing
                            ' element 0 throws and the Catch rewraps the error.
                            sRankQB = drQuant(0)("FLG_ABC")
                            drQuant = dTableCr.Select("IDE_ABC = 'V' AND PER_ABC = 0", "IDE_ABC")
                            sRankVB = drQuant(0)("FLG_ABC")

                            ' Line and product totals cover the span from sDataCurva to the
                            ' current billing date.
                            objGenCommand.CommandText = StringConexao.Linha(sCodLoja, sDataCurva, objData.DToS(drEmpresa("DTA_FATURAMENTO")))

                            frmShow.lblMSG.Text = "Verificando Linhas dos Produtos"
                            frmShow.Refresh()
                            frmShow.lblMSG.Refresh()

                            If objGeneric.GenericReadSql(dTableL, objGenCommand, "Linha", Nothing, True) Then
                                If dTableL.Rows.Count > 0 Then
                                    frmShow.lblMSG.Text = "Verificando Produtos"
                                    frmShow.Refresh()
                                    frmShow.lblMSG.Refresh()

                                    objGenCommand.CommandText = StringConexao.Produto(sCodLoja, sDataCurva, objData.DToS(drEmpresa("DTA_FATURAMENTO")))

                                    If objGeneric.GenericReadSql(dTableP, objGenCommand, "Produto", Nothing, True) Then
                                        If dTableP.Rows.Count > 0 Then
                                            For iRL As Integer = 0 To dTableL.Rows.Count - 1
                                                frmShow.lblMSG.Text = "Linha " & dTableL.Rows(iRL)("COD_LINHA_PRODUTO")
                                                frmShow.Refresh()
                                                frmShow.lblMSG.Refresh()
                                                ' A line with no quantity sold gets the fallback
                                                ' classes and rank 999999 for both quantity and
                                                ' value, without looking at its products.
                                                If dTableL.Rows(iRL)("QTD_VENDIDO") = 0 Then
                                                    objsq3.AppendLine(StringConexao.UpdateCurvaLinha(sRankQB, "999999", sRankVB, "999999", dTableL.Rows(iRL)("COD_LINHA_PRODUTO"), sCodLoja))
                                                Else
                                                    drQuant = dTableP.Select("COD_LINHA_PRODUTO = '" & dTableL.Rows(iRL)("COD_LINHA_PRODUTO") & "'")
                                                    If drQuant.Length > 0 Then
                                                        ' dTableAp starts empty and is read afterwards for
                                                        ' CURVA_ABCQ, CURVA_RANKQ, CURVA_ABCV, CURVA_RANKV
                                                        ' and COD_PRODUTO, so its rows come from these two
                                                        ' calls.
                                                        Quantidade(dTableAp, objsq3, drQuant, drRank, dTableL.Rows(iRL)("QTD_VENDIDO"), sRankQB, sRankVB, dTableL.Rows(iRL)("COD_LINHA_PRODUTO"))
                                                    End If
                                                    ' The value pass re-selects the same products
                                                    ' ordered by VLR_VENDIDO descending, so Valor
                                                    ' receives them from largest to smallest sale value.
                                                    drQuant = dTableP.Select("COD_LINHA_PRODUTO = '" & dTableL.Rows(iRL)("COD_LINHA_PRODUTO") & "'", "COD_LINHA_PRODUTO ASC, VLR_VENDIDO DESC")
                                                    If drQuant.Length > 0 Then
                                                        Valor(dTableAp, objsq3, drQuant, drValor, dTableL.Rows(iRL)("VLR_VENDIDO"), sRankQB, sRankVB, dTableL.Rows(iRL)("COD_LINHA_PRODUTO"))
                                                    End If
                                                End If
                                            Next
                                            objGenCommand.CommandText = String.Empty

                                            ' All line-level statements collected in objsq3 go to
                                            ' the database as a single command before any
                                            ' per-product update.
                                            If objsq3.ToString <> String.Empty Then
                                                objGenCommand.CommandText += (objsq3.ToString + vbNewLine)
                                                If objGeneric.GenericExecSqlNonQuery(objGenCommand, True, False, True, True) Then
                                                    objGenCommand.CommandText = String.Empty
                                                End If
                                            End If

                                            If dTableAp.Rows.Count > 0 Then
                                                For j As Integer = 0 To dTableAp.Rows.Count - 1
                                                    Dim dr As DataRow = dTableAp.Rows(j)
                                                    ' Resume logic: with a checkpoint product stored,
                                                    ' rows are skipped up to and including that product,
                                                    ' and only the rows after it are queued again.
                                                    If sProdutoIni <> String.Empty Then
                                                        If sProdutoIni = dr("COD_PRODUTO").ToString Then
                                                            sProdutoIni = String.Empty
                                                        End If
                                                    Else
                                                        objGenCommand.CommandText += (StringConexao.UpdateCurva(dr("CURVA_ABCQ").ToString, dr("CURVA_RANKQ").ToString, dr("CURVA_ABCV").ToString, dr("CURVA_RANKV").ToString, dr("COD_PRODUTO").ToString, sCodLoja) + vbNewLine)
                                                        ' j counts every row, including skipped ones, so
                                                        ' with the default of 200 the flushes happen at j =
                                                        ' 200, 400 and so on, sending the statements queued
                                                        ' since the previous flush.
                                                        If j > 0 AndAlso j Mod Convert.ToInt32(sEnviaUpdate) = 0 Then
                                                            If objGenCommand.CommandText <> String.Empty Then
                                                                frmShow.lblMSG.Text = ("Gravando " & j)
                                                                frmShow.Refresh()
                                                                frmShow.lblMSG.Refresh()
                                                                Application.DoEvents()
                                                                If objGeneric.GenericExecSqlNonQuery(objGenCommand, True, False, True, True) Then
                                                                    objGenCommand.CommandText = String.Empty
                                                                    ' After a successful batch, the product just queued
                                                                    ' is saved as the checkpoint, so a restart resumes
                                                                    ' after it instead of resending earlier rows.
                                                                    sProdutoIni = dr("COD_PRODUTO").ToString
                                                                    objINI.VarIni("Mensal", "Produto", sProdutoIni, CurDir() & "\web.cfg", "W")
                                                                    sProdutoIni = String.Empty
                                                                End If
                                                            End If
                                                        End If
                                                        dr = Nothing
                                                    End If
                                                Next
                                            End If
                                            ' Sends the remainder that did not fill a whole batch.
                                            If objGenCommand.CommandText <> String.Empty Then
                                                objGeneric.GenericExecSqlNonQuery(objGenCommand, True, False, True, True)
                                            End If
                                            ' Logged only when the full path through line, product
                                            ' and update steps was reached.
                                            Registra_Ocor("Sistema Calculou Curva", objData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, sTipoOcor, sCodLoja, sUser, Nothing)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Reached whenever bAtualizar is set, whatever the inner checks returned; it marks
                ' the billing month as done and removes the resume checkpoint.
                sDataIni = objData.DToS(drEmpresa("DTA_FATURAMENTO"))
                objINI.VarIni("Mensal", "Data", sDataIni, CurDir() & "\web.cfg", "W")
                objINI.DelChave("Mensal", "Produto", CurDir() & "\web.cfg")
            End If
        Catch ex As Exception
            ' Any failure, including an empty curve table index, is rethrown with the routine name
            ' prefixed.
            Throw New Exception("Curva (propublicas)" & vbNewLine & ex.Message)
        Finally
            Auxiliares.Auxiliar.FechaShow(frmShow)
        End Try
    End Sub

    ''' <summary>
    ''' Records, clears or checks which module and store a user is logged into; when the
    ''' Atendimento/Multiplo setting is "S" it skips the database and returns True.
    ''' </summary>
    Public Shared Function DadosUso(oConexao As Object, iTipo As Uso, ByVal sUsuario As String, ByVal sIdModulo As String,
                             ByVal sLoja As String, Optional iConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliares.Auxiliar.TipoConexao.Local) As Boolean
        Dim objGeneric As New Conexao.ADOSeven.GenericSql
        Dim objGenCommand As New Conexao.GenericCommand
        Dim dTable As New DataTable
        Dim sMult As New String("")
        Dim bOK As Boolean
        Try
            bOK = False
            objGenCommand.Connection = oConexao
            ' The setting is read for sCodLoja, not for the sLoja argument.
            Call Configuracao(Nothing, "Atendimento", "Multiplo", sMult, ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, iConexao, "R")
            If sMult.ToString.ToUpper <> "S" Then
                Select Case iTipo
                    Case Uso.Atualiza
                        ' Atualiza writes empty module and store values, which clears the user's
                        ' session marks; Grava writes the given module and store.
                        objGenCommand.CommandText = StringConexao.AtualizaUso(sUsuario, String.Empty, String.Empty)
                        bOK = objGeneric.GenericExecSqlNonQuery(objGenCommand, True, False, True, True)
                    Case Uso.Grava
                        objGenCommand.CommandText = StringConexao.AtualizaUso(sUsuario, sIdModulo, sLoja)
                        bOK = objGeneric.GenericExecSqlNonQuery(objGenCommand, True, False, True, True)
                    Case Uso.Verifica
                        objGenCommand.CommandText = StringConexao.VerificaUso(sUsuario)
                        If objGeneric.GenericReadSql(dTable, objGenCommand, "Usuario", Nothing, True) Then
                            If dTable.Rows.Count > 0 Then
                                ' Free only when the user row has module 0 and blank store and
                                ' cashier fields; no row, or an iTipo not handled above, leaves
                                ' the result False.
                                bOK = dTable.Rows(0)("ID_MODULO_LOGADO") = 0 AndAlso dTable.Rows(0)("COD_LOJA_LOGADO").ToString.Trim = String.Empty AndAlso dTable.Rows(0)("CAIXA_LOGADO").ToString.Trim = String.Empty
                            End If
                        End If
                End Select
            Else
                bOK = True
            End If
            Return bOK
        Catch ex As Exception
            Throw New Exception("Erro DadosUso" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the user declines at either of the first two prompts, since nothing is
    ''' attempted then; it returns False only when the delete command fails.
    ''' </summary>
    Public Shared Function DeletaOperacao(wTela As IWin32Window, oConexao As Object, sTipoOper As String) As Boolean
        Dim objGeneric As New Conexao.ADOSeven.GenericSql
        Dim objGenCommand As New Conexao.GenericCommand
        Dim objData As New Auxiliares.Data
        Dim bOK As Boolean
        Dim bNcm As Boolean = False
        Try
            bOK = True
            objGenCommand.Connection = oConexao
            If MessageBox.Show(wTela, "Elimina TODAS Informações de Dados Fiscais de VENDAS ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                If MessageBox.Show(wTela, "Deseja Eliminar Todas as Operações Fiscais?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    objGenCommand.CommandText = StringConexao.DeleteOperacaoTotal(sCodLoja, sTipoOper)
                    ' The NCM reset is optional and needs two more confirmations whose default
                    ' button is No; declining still deletes the operations.
                    If MessageBox.Show(wTela, "Elimina TODOS os Ncm do Cadastro de Produto?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        If MessageBox.Show(wTela, "Essa Opção Eliminará TODAS Operações Fiscais !, Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                            objGenCommand.CommandText += StringConexao.InicializaNcm(True)
                            bNcm = True
                        End If
                    End If
                    ' Operations and, if chosen, the NCM reset run as one command, and each action
                    ' is logged as an occurrence of type "9".
                    If objGeneric.GenericExecSqlNonQuery(objGenCommand, True, False, True, True) Then
                        Registra_Ocor("Usário Master Eliminou Todas as Operações Fiscais da Loja!", objData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "9", sCodLoja, sUser, Nothing)
                        If bNcm Then
                            Registra_Ocor("Usário Master Eliminou Todas os Ncm do Cadastro de Produto!", objData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "9", sCodLoja, sUser, Nothing)
                        End If
                    Else
                        MessageBox.Show(wTela, "Não Foi Possível Eliminar as Operações Fiscais!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        bOK = False
                    End If
                End If
            End If
            Return bOK
        Catch ex As Exception
            Throw New Exception("Erro DeletaOperacao" & vbCrLf & ex.Message)
        End Try
    End Function

    Public Shared Function DesconectarBase(ByRef oConexao As Object) As Boolean
        Dim genSql As New Conexao.ADOSeven.GenericSql
        Try
            ' Errors from the disconnect are swallowed and reported as False rather than thrown.
            DesconectarBase = genSql.GenericDisconnect(oConexao)
        Catch ex As Exception
            DesconectarBase = False
        End Try
    End Function

    ''' <summary>
    ''' Replaces the caller's table with a new, empty one holding the header columns; Columns.Add
    ''' with only a name makes every column a String.
    ''' </summary>
    Private Shared Function DesenharCabecalho(ByRef dtTable As DataTable) As Boolean
        Try
            dtTable = New DataTable
            With dtTable
                .Columns.Add("DTA_EMISSAO")
                .Columns.Add("HRA_EMISSAO")
                .Columns.Add("CNPJ_CPF")
                .Columns.Add("COD_PEDIDO_FORNECEDOR")
                .Columns.Add("COD_INTERNO")
                .Columns.Add("NRO_PEDIDO")
                .Columns.Add("DTA_PROCESSAMENTO")
                .Columns.Add("HRA_PROCESSAMENTO")
                .Columns.Add("COD_CLIENTE")
                .Columns.Add("COD_FABRICANTE")
                .Columns.Add("CNPJCPF")
                .Columns.Add("COD_UF")
                .Columns.Add("NRO_NOTA")
                .Columns.Add("NRO_SERIE")
                .Columns.Add("NRO_MODELO")
                .Columns.Add("VLR_BASE_SUBSTITUICAO")
                .Columns.Add("VLR_BASE")
            End With
            DesenharCabecalho = True
        Catch ex As Exception
            DesenharCabecalho = False
        End Try
    End Function

    ''' <summary>
    ''' Builds the empty item-body layout; unlike the other layout builders it also shows the error
    ''' in a message box before returning False.
    ''' </summary>
    Private Shared Function DesenharCorpo(ByRef dtTable As DataTable) As Boolean
        Try
            dtTable = New DataTable
            With dtTable
                .Columns.Add("COD_FABRICANTE")
                .Columns.Add("DSC_FANTASIA")
                .Columns.Add("COD_TIPO_PRODUTO")
                .Columns.Add("COD_PRODUTO")
                .Columns.Add("COD_ALTERNATIVO")
                .Columns.Add("QTA_PEDIDO")
                .Columns.Add("QTA_RECEBIDO")
                .Columns.Add("VLR_ICMS")
                .Columns.Add("COD_MOTIVO")
                .Columns.Add("COD_SITUACAO")
                .Columns.Add("PER_ICMS")
                .Columns.Add("VLR_DESCONTO")
                .Columns.Add("PER_DESCONTO")
                .Columns.Add("VLR_LIQUIDO")
                .Columns.Add("VLR_BRUTO")
                .Columns.Add("DSC_PRODUTO")
                .Columns.Add("VLR_VENDA")
                .Columns.Add("VLR_COMPRA")
            End With
            DesenharCorpo = True
        Catch ex As Exception
            DesenharCorpo = False
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Builds the empty footer layout of item, unit and value totals, all as String columns.
    ''' </summary>
    Private Shared Function DesenharRodape(ByRef dtTable As DataTable) As Boolean
        Try
            dtTable = New DataTable
            With dtTable
                .Columns.Add("NRO_ITENS_PEDIDO")
                .Columns.Add("NRO_ITENS_RECEBIDO")
                .Columns.Add("NRO_UNIDADE_PEDIDO")
                .Columns.Add("NRO_UNIDADE_RECEBIDO")
                .Columns.Add("VLR_PEDIDO")
                .Columns.Add("VLR_RECEBIDO")
                .Columns.Add("VLR_DESCONTO")
                .Columns.Add("VLR_ICMS")
                .Columns.Add("VLR_ICMS_RETIDO")
                .Columns.Add("VLR_BASE")
            End With
            DesenharRodape = True
        Catch ex As Exception
            DesenharRodape = False
        End Try
    End Function


    ''' <summary>
    ''' Builds the empty layout for table, payment date, zone, pickup flag and notes, again with
    ''' String columns and False on any error.
    ''' </summary>
    Private Shared Function DesenharTabela(ByRef dtTable As DataTable) As Boolean
        Try
            dtTable = New DataTable
            With dtTable
                .Columns.Add("DC_TABELA")
                .Columns.Add("NRO_PEDIDO")
                .Columns.Add("DTA_PAGAMENTO")
                .Columns.Add("DSC_ZONA")
                .Columns.Add("FLAG_RETIRADA")
                .Columns.Add("DSC_OBSERVACAO")
            End With
            DesenharTabela = True
        Catch ex As Exception
            DesenharTabela = False
        End Try
    End Function
End Class
