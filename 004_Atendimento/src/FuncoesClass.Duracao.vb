' Shared helpers for the sales flow. They check prescription dates against the billing date and
' decide whether the duration/posology dialog must open, returning its results through ByRef
' parameters. They run the delivery dialog, copying the chosen customer into the shared
' TorneRia.Publica rows, and write comanda and cupom records through the local connection. Several
' methods read the shared drEmpresa row (DTA_FATURAMENTO, COD_RAMO) and the _oData/_oAdo helpers,
' and re-read their ProPublicas.Configuracao settings on every call. Smaller utilities blank grid
' cells, hash a file, find a grid row, list active TEF entries and append debug logs.
Imports Conexao
Imports Auxiliares
Imports Almevik

Partial Public Class FuncoesClass

    ''' <summary>
    ''' Clears cells 20 and 22 when their value is not a positive decimal. A null, empty or
    ''' unparsable value, "0" or "-3" all end up as an empty string, while "5" is kept as it is.
    ''' </summary>
    Public Shared Sub DisplayBlankIfZero(ByRef oGrid As DataGridViewRow)
        Dim dValor As Decimal
        If Not (Decimal.TryParse(oGrid.Cells(20).Value, dValor)) OrElse (dValor <= 0) Then
            oGrid.Cells(20).Value = String.Empty
        End If

        If Not (Decimal.TryParse(oGrid.Cells(22).Value, dValor)) OrElse (dValor <= 0) Then
            oGrid.Cells(22).Value = String.Empty
        End If

    End Sub
    ''' <summary>
    ''' Returns False and shows a warning when the prescription date in drReceita is too old for the
    ''' product. Only the first matching branch runs. Otherwise it returns True.
    ''' </summary>
    Public Shared Function Drogaria(ByVal wTela As IWin32Window, ByVal drProd As DataRow, ByVal drReceita As DataRow) As Boolean

        Try


            Drogaria = True
            'Verifica Validade Receita
            Dim dQtdDiasReceita As Integer
            Dim dQtdDiasGeral As Integer
            Dim dQtdDiasAntiM As Integer

            ' The default "365;30;10" is passed to Configuracao for the F10 / VALIDADE DA RECEITA
            ' setting. Field 1 limits ordinary products, field 2 controlled ones and field 3
            ' antimicrobials, as the branches below use them.
            Dim sConfig As String = "365;30;10"
            ProPublicas.Configuracao(wTela, "F10", "VALIDADE DA RECEITA", sConfig,
                                     ProPublicas.ConfiguracaoEnum.ConfigAll, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")

            If sConfig <> String.Empty Then
                If IsNumeric(objSTR.RetString(sConfig, ";", 1)) Then
                    dQtdDiasReceita = Convert.ToInt32(objSTR.RetString(sConfig, ";", 1))
                End If
                If IsNumeric(objSTR.RetString(sConfig, ";", 2)) Then
                    dQtdDiasGeral = Convert.ToInt32(objSTR.RetString(sConfig, ";", 2))
                End If
                If IsNumeric(objSTR.RetString(sConfig, ";", 3)) Then
                    dQtdDiasAntiM = Convert.ToInt32(objSTR.RetString(sConfig, ";", 3))
                End If
            End If
            ' Zero or non-numeric fields fall back to the defaults. For example, "0;abc;7" gives
            ' 365, 30 and 7 days.
            If dQtdDiasReceita = 0 Then
                dQtdDiasReceita = 365
            End If
            If dQtdDiasGeral = 0 Then
                dQtdDiasGeral = 30
            End If
            If dQtdDiasAntiM = 0 Then
                dQtdDiasAntiM = 10
            End If

            ' Branch order matters. A non-controlled antimicrobial older than 365 days gets the
            ' general message. With 10 antimicrobial days, one that is 11 days old passes the
            ' first branch and fails the second. A controlled antimicrobial skips the first branch
            ' and is checked against 10 days and then against 30 days.
            If drProd("FLAG_CONTROLE").ToString.Trim <> "S" AndAlso
            drEmpresa("DTA_FATURAMENTO") > DateAdd(DateInterval.Day, dQtdDiasReceita, _oData.SToDT(drReceita("DTA_RECEITA"))) Then
                MessageBox.Show(wTela, "Data Informada Supera " & dQtdDiasReceita.ToString & " Dias ." & vbNewLine &
                                "Verifique a Data da Prescrição da Receita !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Drogaria = False

            ElseIf drProd("DSC_RECEITUARIO").ToString.ToUpper.IndexOf("ANTIMICROBIANO") >= 0 AndAlso
                drEmpresa("DTA_FATURAMENTO") > DateAdd(DateInterval.Day, dQtdDiasAntiM, _oData.SToDT(drReceita("DTA_RECEITA"))) Then
                MessageBox.Show(wTela, "Produto " & drProd("DSC_PRODUTO") & vbNewLine &
                                "Cadastrado Como ANTIMICROBIANO ." & vbNewLine &
                                "Data Informada Supera " & dQtdDiasAntiM.ToString & " Dias ." & vbNewLine &
                                "Verifique a Data da Prescrição !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                Drogaria = False

            ElseIf drProd("FLAG_CONTROLE").ToString.Trim = "S" AndAlso
            drEmpresa("DTA_FATURAMENTO") > DateAdd(DateInterval.Day, dQtdDiasGeral, _oData.SToDT(drReceita("DTA_RECEITA"))) Then
                MessageBox.Show(wTela, "Produto " & drProd("DSC_PRODUTO") & vbNewLine &
                                "Cadastrado Como CONTROLADO ." & vbNewLine &
                                        "Receita Válida Por " & dQtdDiasGeral.ToString & " Dias ." & vbNewLine &
                                        "Verifique a Data da Prescrição !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

            Drogaria = False
            End If

            ' Leaves with the value already set: True unless one of the branches set it to False.
            Exit Function

        Catch EX As Exception
            ' Errors such as a missing column or an unconvertible DTA_RECEITA are rethrown with
            ' the method name in front.
            Throw New Exception("Drogaria" & vbNewLine & EX.Message)
        End Try
    End Function

    ''' <summary>
    ''' Decides whether FormDuracao must be shown for this product. When it is shown, the lot table,
    ''' applied quantity, daily use, prescribed quantity and route are copied back through the ByRef
    ''' parameters. Returns False only when a controlled product's dialog is cancelled. dtLote
    ''' always starts as a new empty table.
    ''' </summary>
    Public Shared Function Duracao(ByVal dQtd As Decimal,
                                   ByRef dtLote As DataTable,
                                   ByRef sViaApli As String,
                                   ByRef dQtdApli As Decimal,
                                   ByRef dQtdUtilDia As Decimal,
                                   ByRef dQtdReceita As Decimal,
                                   ByVal drProd As DataRow,
                                   ByVal bReceitaIde As Boolean,
                                   ByVal wTela As IWin32Window,
                                   ByVal drCliente As DataRow,
                                   ByVal bCheckout As Boolean,
                                   ByVal sNroOrc As String,
                                   Optional ByVal bLoteUnico As Boolean = False) As Boolean
        'Verifica Produto Controle pede Duração
        Dim oFormDuração As New FormDuracao
        Dim bQtdApli As String = New String(Chr(0), 0)
        Dim bApli As String = New String(Chr(0), 0)
        Duracao = False

        Dim bPosolCliDura As Boolean = False
        Dim bReceita05 As Boolean = False
        Dim oComando As GenericCommand = New GenericCommand
        Dim dtLoteOperador As DataTable = New DataTable
        Dim strLote As Almevik.ClassEstrutura.TB_LOTE

        Try
            dtLote = New DataTable

            ' The form receives the product, order and quantity context before ShowDialog reads
            ' it.
            oFormDuração._drProduto = drProd
            oFormDuração._bReceitaIde = bReceitaIde
            oFormDuração._strDuracao.dQtdPedido = dQtd
            oFormDuração._bLoteUnico = bLoteUnico
            oFormDuração._sNroOrc = sNroOrc

            ' The occurrence type tells the form whether the call comes from checkout ("K") or
            ' from attendance ("Y").
            If bCheckout Then
                oFormDuração._sTipoOcor = "K"
            Else
                oFormDuração._sTipoOcor = "Y"
            End If

            oFormDuração._sUsuario = Almevik.ProPublicas.sUser

            bApli = String.Empty

            'Se TRUE Abre Tela Duração
            bApli = "N"
            ' GERAL/DURACAO holds semicolon-separated S/N flags. Flag 1 covers customer and
            ' prescription cases, flag 2 products with active lots, flag 3 injectables and the
            ' route field, and flag 4 admits receituario "05".
            ProPublicas.Configuracao(wTela, "GERAL", "DURACAO", bApli, ProPublicas.ConfiguracaoEnum.ConfigAll, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")

            bQtdApli = "N"
            'Se TRUE Exibe Duração e Posologia Por Cliente.
            ProPublicas.Configuracao(wTela, "GERAL", "POSOLOGIA COM DURACAO", bQtdApli, ProPublicas.ConfiguracaoEnum.ConfigAll, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")

            If bApli.Trim.Length > 1 Then
                objAUX.AjeitaPath(bApli, ";")
            End If
            bApli = bApli.ToUpper
            ' iConta counts the separators. Flags 1–3 are read only when there are at least two of
            ' them, and flag 4 needs at least four. For example, "S;N;S;" has three, so flags 1–3
            ' are read and flag 4 is not.
            Dim iConta As Int32 = objSTR.Occurs(bApli, ";")
            'Verifica Se Produto Contrlado e
            'Abre Tela Duração

            If iConta > 1 AndAlso
                (objSTR.RetString(bApli, ";", 1).Trim <> String.Empty AndAlso objSTR.RetString(bApli, ";", 1).Trim = "S") Then
                ' With flag 1 set and an identified customer, POSOLOGIA COM DURACAO must be "S"
                ' together with either QTA_DETALHE > 0 or an identified prescription. Without a
                ' customer, bReceitaIde alone opens the dialog.
                If (Not drCliente Is Nothing) AndAlso drCliente("COD_CLIENTE").ToString <> String.Empty Then
                    If bQtdApli.ToUpper = "S" AndAlso drProd("QTA_DETALHE") > 0 Then
                        bPosolCliDura = True
                    ElseIf bQtdApli.ToUpper = "S" AndAlso bReceitaIde Then
                        bPosolCliDura = True
                    Else
                        bPosolCliDura = False
                    End If
                ElseIf bReceitaIde Then
                    bPosolCliDura = True
                End If
            End If


            ' With flag 2 set, the dialog opens only if the product has active ("A") lots for the
            ' store at the billing date. Failing to connect leaves it closed.
            If Not bPosolCliDura AndAlso iConta > 1 Then
                bPosolCliDura = (objSTR.RetString(bApli, ";", 2).Trim <> String.Empty AndAlso objSTR.RetString(bApli, ";", 2).Trim = "S")
                If bPosolCliDura Then
                    If ConectarLocal(oComando) Then
                        strLote.sCOD_LOJA = Almevik.ProPublicas.sCodLoja
                        strLote.sCOD_PRODUTO = drProd("COD_PRODUTO")
                        strLote.sSTATUS_LOTE = "A"

                        oComando.CommandText = ComandoClass.SelectLote(strLote, _oData.DToS(drEmpresa("DTA_FATURAMENTO")))

                        dtLoteOperador = New DataTable
                        ' Requires both a successful read and at least one lot row.
                        bPosolCliDura = (_oAdo.GenericReadSql(dtLoteOperador, oComando, "Lote", Nothing, True) AndAlso dtLoteOperador.Rows.Count > 0)
                    Else
                        bPosolCliDura = False
                    End If
                End If
            End If

            ' With flag 3 set, products whose COD_ATRIBUTO_1 is "INJET" always open the dialog.
            If Not bPosolCliDura AndAlso iConta > 1 AndAlso
                    (objSTR.RetString(bApli, ";", 3).Trim <> String.Empty AndAlso objSTR.RetString(bApli, ";", 3).Trim = "S") AndAlso
                    drProd("COD_ATRIBUTO_1").ToString.ToUpper = "INJET" Then
                bPosolCliDura = True
            End If
            ' The route field follows flag 3 whichever rule opened the dialog. It is set only when
            ' the dialog will be shown.
            If bPosolCliDura AndAlso iConta > 1 Then
                If (objSTR.RetString(bApli, ";", 3).Trim <> String.Empty AndAlso objSTR.RetString(bApli, ";", 3).Trim = "S") Then
                    oFormDuração._bViaAplicacao = True
                Else
                    oFormDuração._bViaAplicacao = False
                End If
            End If

            ' Without a fourth flag, bReceita05 stays False and receituario "05" products are kept
            ' out of the rule below.
            If objSTR.Occurs(bApli, ";") >= 4 Then
                bReceita05 = (objSTR.RetString(bApli, ";", 4).Trim.ToUpper = "S")
            End If

            'Produto Controlado Pede Duração            
            If Not bPosolCliDura AndAlso drEmpresa("COD_RAMO") = "M" AndAlso
                    drProd("FLAG_CONTROLE").ToString.ToUpper = "S" Then
                If drProd("COD_RECEITUARIO").ToString <> "05" OrElse bReceita05 Then
                    If (Not drCliente Is Nothing AndAlso drCliente("COD_CLIENTE").ToString <> String.Empty) OrElse bReceitaIde Then
                        bPosolCliDura = True
                    End If
                End If
            End If

            If bPosolCliDura Then

                oFormDuração.ShowDialog(wTela)
                ' Leaving without F12, or with F9, counts as cancelling. A controlled product then
                ' returns False. Any other product goes on and takes whatever values the form
                ' holds.
                If (Not oFormDuração._bF12) OrElse oFormDuração._bF9 Then
                    If drProd("FLAG_CONTROLE").ToString.ToUpper = "S" Then
                        MessageBox.Show("Produto Controlado Obrigatório Informação de Duração.",
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                        Duracao = False
                        Exit Function
                    End If
                End If

                ' The results are copied only when the dialog was shown. Otherwise the ByRef
                ' outputs keep the caller's values and dtLote stays empty.
                dtLote = oFormDuração._dtLote
                dQtdApli = oFormDuração._strDuracao.dQtdAplicada
                dQtdUtilDia = oFormDuração._strDuracao.dUtilizacaoDia
                dQtdReceita = oFormDuração._strDuracao.dQtdReceita
                sViaApli = oFormDuração._strDuracao.sViaAplicacao
            End If
            Duracao = True
        Catch EX As Exception
            Throw New Exception("Duracao - " & vbNewLine & EX.Message)
        Finally
            ' Runs on every exit, including the early return for a cancelled controlled product,
            ' so the form is always disposed.
            oFormDuração.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Shows the delivery form, prefilled from the shared customer/dependent rows and the current
    ''' strEntrega. On confirmation with a customer, it copies the entry back and stamps it with the
    ''' order keys. Otherwise it clears the entry and the deliverer. The "Endereco Dependente"
    ''' setting is returned in bEndDep.
    ''' </summary>
    Public Shared Sub Entrega(ByVal wTela As IWin32Window,
                              ByRef strOrcamento As Almevik.ClassEstrutura.TB_ORCAMENTOS,
                           ByRef strEntrega As Almevik.ClassEstrutura.TB_ENTREGAS,
                          ByRef bEndDep As Boolean,
                          ByRef sOnline As String,
                          ByRef bFecha As Boolean,
                          ByRef bConfirma As Boolean,
                          ByRef oComando As GenericCommand,
                          ByVal bCheckout As Boolean)
        Dim sEndDep As String = String.Empty
        Dim oFormEntrega As FormEntrega = New FormEntrega
        Try
            sEndDep = "N"
            ProPublicas.Configuracao(wTela, "Ticket", "Endereco Dependente", sEndDep,
                                     ProPublicas.ConfiguracaoEnum.ConfigAll, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")

            bEndDep = (sEndDep.ToUpper = "S")

            oFormEntrega._bEndDep = bEndDep
            If TorneRia.Publica.oCliDataRow IsNot Nothing Then
                oFormEntrega._drCli = TorneRia.Publica.oCliDataRow
            End If
            If TorneRia.Publica.oDepDataRow IsNot Nothing Then
                oFormEntrega._drDep = TorneRia.Publica.oDepDataRow
            End If
            ' A Nothing deliverer code is passed to the form as an empty string.
            oFormEntrega._sEntregador = IIf(strOrcamento.sCOD_ENTREGADOR Is Nothing, String.Empty, strOrcamento.sCOD_ENTREGADOR)
            oFormEntrega._strEntrega = strEntrega
            oFormEntrega._sOnline = sOnline
            ' F9 is blocked only in checkout when an address is already filled in.
            oFormEntrega._bNotF9 = bCheckout AndAlso (Not strEntrega.sDSC_ENDERECO Is Nothing) AndAlso (strEntrega.sDSC_ENDERECO <> String.Empty)
            oFormEntrega.ShowDialog(wTela)
            sOnline = oFormEntrega._sOnline

            ' A closed local connection only sets bFecha. The rest of the method still runs.
            If Not ConectarLocal(oComando) Then
                MessageBox.Show(wTela, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                bFecha = True
            End If

            ' When the confirmed customer differs from the shared one, or none is shared yet, both
            ' shared rows are replaced by the form's customer and dependent and the user is told.
            If oFormEntrega._drCli IsNot Nothing AndAlso oFormEntrega._bConfirma Then
                If TorneRia.Publica.oCliDataRow Is Nothing OrElse oFormEntrega._drCli("COD_CLIENTE").ToString <> TorneRia.Publica.oCliDataRow("COD_CLIENTE").ToString Then
                    TorneRia.Publica.oCliDataRow = Nothing
                    TorneRia.Publica.oDepDataRow = Nothing
                    TorneRia.Publica.oCliDataRow = oFormEntrega._drCli
                    TorneRia.Publica.oDepDataRow = oFormEntrega._drDep
                    MessageBox.Show(wTela, "Cliente " & Trim(TorneRia.Publica.oCliDataRow("COD_CLIENTE")) & " - " & Trim(TorneRia.Publica.oCliDataRow("NOME_FANTASIA").ToString) & " Identificado.", "Atenção", MessageBoxButtons.OK,
                    MessageBoxIcon.Asterisk)
                End If
                strEntrega = oFormEntrega._strEntrega
                strEntrega.sNRO_ORCAMENTO = strOrcamento.sNRO_ORCAMENTO
                strEntrega.sDTA_ORCAMENTO = strOrcamento.sDTA_ORCAMENTO
                strEntrega.sCOD_LOJA = strOrcamento.sCOD_LOJA
                strOrcamento.sCOD_ENTREGADOR = oFormEntrega._sEntregador
                bConfirma = oFormEntrega._bConfirma
            Else
                ' Without confirmation the entry is reset and bConfirma keeps its incoming value.
                strEntrega = Nothing
                strOrcamento.sCOD_ENTREGADOR = String.Empty
            End If

        Catch EX As Exception
            Throw New Exception("Erro Entrega" & vbNewLine & EX.Message)
        Finally
            oFormEntrega.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the MD5 of the file as 32 uppercase hex characters, two per byte (byte 10 becomes
    ''' "0A"). Any failure, such as a missing or unreadable file, returns "". FileShare.Read lets
    ''' other readers keep the file open.
    ''' </summary>
    Public Shared Function FileMD5(ByVal sFile As String) As String
        Dim oFileMD5 As System.Security.Cryptography.MD5CryptoServiceProvider = New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim sb As New System.Text.StringBuilder
        Dim fs As System.IO.FileStream = Nothing
        Try
            fs = New System.IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read, System.IO.FileShare.Read)
            oFileMD5.ComputeHash(fs)
            fs.Close()
            For n As Integer = 0 To oFileMD5.Hash.Length - 1
                sb.Append(Convert.ToString(oFileMD5.Hash(n).ToString("X2")))
            Next
            FileMD5 = sb.ToString()
            Exit Function
        Catch ex As Exception
            FileMD5 = ""
            Exit Function
        Finally
            If fs IsNot Nothing Then
                fs.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Returns the index of the first row whose listed cells, joined as text, equal the joined
    ''' search values, or -1 if none does. The lists must be non-empty and of equal length,
    ''' otherwise the result is -1. Any exception, such as an unknown column name, also gives -1.
    ''' </summary>
    Public Shared Function findInDataGridView(ByVal dgvDados As DataGridView, ByVal lstColuna As List(Of Object), ByVal lstConteudo As List(Of Object)) As Int32

        findInDataGridView = -1
        Try
            Dim sCelula As String = ""
            Dim sConteudo As String = ""
            If dgvDados IsNot Nothing OrElse dgvDados.Rows.Count > 0 Then
                If (Not lstColuna Is Nothing) AndAlso
                (Not lstConteudo Is Nothing) AndAlso
                (lstColuna.Count > 0) AndAlso
                (lstColuna.Count = lstConteudo.Count) Then
                    For Each row As DataGridViewRow In dgvDados.Rows
                        sCelula = ""
                        sConteudo = ""
                        For col As Int32 = 0 To lstColuna.Count - 1
                            sCelula &= row.Cells(lstColuna(col)).Value
                            sConteudo &= lstConteudo(col)
                        Next
                        If sCelula = sConteudo Then
                            findInDataGridView = row.Index
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            findInDataGridView = -1
        End Try

    End Function
    ''' <summary>
    ''' Loads the TEF managers with status "A", passing no store code. Returns True only when rows
    ''' come back. dtTEFs is set to Nothing first so that a failed lookup leaves nothing stale.
    ''' </summary>
    Public Shared Function GetTEFAtivos(ByRef dtTEFs As DataTable) As Boolean
        Dim lParameterName As New List(Of String)
        Dim lParameterValue As New List(Of Object)
        Dim sErr As String = String.Empty
        GetTEFAtivos = False
        dtTEFs = Nothing
        Try
            lParameterName.Add("@codloja")
            lParameterValue.Add(Nothing)
            lParameterName.Add("@statustef")
            lParameterValue.Add("A")

            dtTEFs = ProPublicas.GetTable(StringConexao.SelectGerenciadorTEF("S;"), lParameterName, lParameterValue, sErr)
            GetTEFAtivos = (Not dtTEFs Is Nothing AndAlso dtTEFs.Rows.Count > 0)
        Catch ex As Exception
            Throw New Exception("Atendimento - FuncoesClass - GetTEFAtivos: " & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses the caller's command and connection. Clearing the parameters first keeps values from
    ''' earlier statements out of the UPDATE, which links the card number to the order number and
    ''' date. A failed update shows an error and returns False.
    ''' </summary>
    Public Shared Function GravaComanda(ByVal wTela As IWin32Window, ByVal oComando As GenericCommand, ByVal sComanda As String,
                                        ByVal oNroOrc As Object, ByVal oDtaOrc As Object) As Boolean
        'Grava comanda
        Try
            GravaComanda = False
            oComando.CommandText = ComandoClass.UpdateComanda
            With oComando.Parameters
                .Clear()
                .AddWithValue("@NROCARTAO", sComanda)
                .AddWithValue("@NROORCAMENTO", oNroOrc)
                .AddWithValue("@DTAORCAMENTO", oDtaOrc)
            End With
            If Not _oAdo.GenericExecSqlNonQuery(oComando, False, False, True, True) Then
                MessageBox.Show(wTela, "Erro Ao Tentar Gravar Comanda .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                GravaComanda = True
            End If

        Catch EX As Exception
            Throw New Exception("GravaComanda" & vbNewLine & EX.Message)
        End Try
    End Function

    ''' <summary>
    ''' Opens its own command on the local connection and inserts one cupom row built from the
    ''' arguments. Without a connection it shows a warning and returns False. The defaults record a
    ''' non-reversal with zero amounts.
    ''' </summary>
    Public Shared Function GravaCupom(ByVal sCOD_LOJA As String, ByVal sCOD_TERMINAL As String,
                                      ByVal sDTA_EMISSAO As String, ByVal sFLG_TIPO_CUPOM As String,
                                      ByVal sDSC_CUPOM As String, ByVal sNRO_MOVIMENTACAO As String,
                                      ByVal sDTA_MOVIMENTACAO As String, ByVal iCOO As Integer,
                                      ByVal iCCF As Integer, ByVal iCDC As Integer,
                                      ByVal iGRG As Integer, ByVal iGNF As Integer,
                                      Optional ByVal sFLG_ESTORNO As String = "N", Optional ByVal dVLR_ESTORNO As Decimal = 0,
                                      Optional ByVal dVLR_PAGAMENTO As Decimal = 0) As Boolean
        Dim oComando As New GenericCommand
        Try
            'Grava Cupon
            GravaCupom = False

            If Not ConectarLocal(oComando) Then
                MessageBox.Show("Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Function
            End If

            oComando.CommandText = StringConexao.InsertCupom(sCOD_LOJA, sCOD_TERMINAL, sDTA_EMISSAO,
                                                                    sFLG_TIPO_CUPOM, sDSC_CUPOM, sNRO_MOVIMENTACAO,
                                                                    sDTA_MOVIMENTACAO, iCOO,
                                                                    iCCF, iCDC, iGRG, iGNF,
                                                                    sFLG_ESTORNO, dVLR_ESTORNO, dVLR_PAGAMENTO)
            GravaCupom = _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
        Catch EX As Exception
            Throw New Exception("Erro GravaCupon" & vbNewLine & EX.Message)
        End Try

    End Function
    ''' <summary>
    ''' Appends sLog to DEBUG\CheckOut.dbg, or to DEBUG\Atendimento.dbg when bCheck is False, under
    ''' the process's current directory, creating the folder if needed. A blank log is skipped and
    ''' left untouched. A written log is cleared through ByRef so the caller's buffer starts again.
    ''' Errors are only shown, never rethrown.
    ''' </summary>
    Public Shared Sub GravaDebug(ByRef sLog As String, Optional ByVal bCheck As Boolean = True)
        Dim oEcclusao As IO.StreamWriter = Nothing
        Dim sLocal As String = New String(Chr(0), 0)
        Dim lArqName As String = New String(Chr(0), 0)
        Try
            'Verifica Existencia da Pasta DEBUG
            sLocal = CurDir() & "\DEBUG"
            If Not IO.Directory.Exists(sLocal) Then
                IO.Directory.CreateDirectory(sLocal)
            End If
            If bCheck Then
                lArqName = "CheckOut.dbg"
            Else
                lArqName = "Atendimento.dbg"
            End If

            sLocal = sLocal & "\" & lArqName
            If sLog.Trim <> String.Empty Then
                'Grava Novo Arquivo Retorno
                oEcclusao = New IO.StreamWriter(sLocal, IO.File.Exists(sLocal))
                oEcclusao.WriteLine(sLog)

                oEcclusao.Close()
                sLog = String.Empty
            End If
            Exit Sub
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro GravaDebug", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            If oEcclusao IsNot Nothing Then
                oEcclusao.Close()
            End If
        End Try

    End Sub

End Class
