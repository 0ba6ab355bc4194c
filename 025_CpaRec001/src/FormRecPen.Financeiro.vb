' Moves a pending order's invoice between the screen, a shared note structure and the financial
' table. PedPen reads the amount boxes and every installment tab into _strNota, which
' GravaFinanceiro then writes as one financial title per installment through the shared _oComando.
' PedPen must run first, because GravaFinanceiro and ContaParcelas read only _strNota.oDup and
' never the screen. InicializaPen zeroes the amounts, calls LimpaDuplicata to drop the extra tabs,
' and then has Lertela store a text snapshot of the empty screen in _sTabela.
Imports System.Data.SqlClient
Imports CpaRec001.CadFabricante
Imports CpaRec001.FormRecImpRes
Imports Conexao
Imports Auxiliares
Imports Almevik

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

#Region "Financeiro"
    'Grava Financeiro
    Private Function GravaFinanceiro(ByVal sData As String, Optional ByVal iDup As Integer = -1) As Boolean
        ' Declared but not read anywhere in this method.
        Dim oDr As New DataTable
        Dim bRetorno As Boolean
        ' Set by any failed insert in the loop and never cleared, so one failure is remembered
        ' after later inserts succeed.
        Dim bFalha As Boolean = False
        ' Holds the title being written so the duplicate-key message in the SqlException handler
        ' can name it.
        Dim sTitulo As String = New String(String.Empty)

        Try
            ' With the default iDup of -1, every installment with a positive value is written. If
            ' oDup is Nothing, neither branch runs and the method returns False.
            If (_strNota.oDup IsNot Nothing) AndAlso (iDup < 0) Then
                For i As Integer = 0 To _strNota.oDup.Length - 1
                    If (_strNota.oDup(i).dValor > 0) Then
                        ' Assigned before any parameter is built, so an error while writing this
                        ' installment reports this title.
                        sTitulo = _strNota.oDup(i).sTitulo
                        With _oComando.Parameters
                            ' The same command object is reused for each installment, so its
                            ' parameters are cleared before they are refilled.
                            .Clear()
                            .AddWithValue("@DTATITULOFINANCEIRO", sData)
                            .AddWithValue("@FLGTITULOFINANCEIRO", "F")
                            .AddWithValue("@CODBANCO", _strNota.oDup(i).sBanco)
                            .AddWithValue("@NROCPFCNPJ", _strNota.oDup(i).sCnpjCpf)
                            .AddWithValue("@CODLOJA", _sCodLoja)
                            .AddWithValue("@CODBAIXA", DBNull.Value)
                            .AddWithValue("@FLAGDTFIX", DBNull.Value)
                            ' sData is sent both as the title date and in @DTAPGANT.
                            .AddWithValue("@DTAPGANT", sData)
                            .AddWithValue("@DTAPGTIT", DBNull.Value)
                            .AddWithValue("@DTAVENCIMENTO", _strNota.oDup(i).sVencimento)
                            .AddWithValue("@DTAEMISSAO", _strNota.oDup(i).sEmissao)
                            .AddWithValue("@DSCOBSERVACAO", _strNota.oDup(i).sObservacao)
                            ' The order number is sent both as @NRODOCPG and as @NROPEDIDO.
                            .AddWithValue("@NRODOCPG", _sNroPed)
                            .AddWithValue("@NROTITULOBANCARIO", _strNota.oDup(i).sTBancario)
                            .AddWithValue("@NROTITULO", _strNota.oDup(i).sTitulo)
                            ' The installment count sent is the number of installments with a
                            ' value above zero.
                            .AddWithValue("@NROPARCELA", ContaParcelas())
                            .AddWithValue("@NROPARATU", _strNota.oDup(i).iDuplicata)
                            .AddWithValue("@NROPERIODO", 30)
                            .AddWithValue("@STATUSFINANCEIRO", "A")
                            .AddWithValue("@FLAGCTA", "P")
                            .AddWithValue("@FLAGPAGAMENTO", "N")
                            .AddWithValue("@FLAGSERVICO", "PD")
                            .AddWithValue("@VLRDESC", _strNota.oDup(i).dDescTitulo)
                            .AddWithValue("@VLRNMMOR", 0)
                            .AddWithValue("@VLRNMMUL", 0)
                            .AddWithValue("@VLRTITULO", _strNota.oDup(i).dValor)
                            .AddWithValue("@VALORPGT", 0)
                            .AddWithValue("@CODFABRICANTE", _sCodFab)
                            .AddWithValue("@NROPEDIDO", _sNroPed)
                            .AddWithValue("@VLRPEDIDO", _strNota.dLiquido)
                            .AddWithValue("@CODSLD", DBNull.Value)
                            .AddWithValue("@NROTITULOGERADO", NotaTextBox.Text)
                        End With
                        _oComando.CommandText = StringConexao.AtuaFinanceiro()
                        ' Any failed insert makes the method return False. If no installment has
                        ' a value above zero, nothing runs and False is returned.
                        bRetorno = _oAdo.GenericExecSqlNonQuery(_oComando, True, True, True, True)
                        ' A failed insert does not stop the loop, so later installments are still
                        ' attempted.
                        If Not bRetorno Then bFalha = True

                        ' The log line records the note's dTotal as the title value and the
                        ' installment's own value as the payment.
                        Util.Registra_Ocor("Titulo: " & _strNota.oDup(i).sTitulo & " Data: " & sData & " Valor Titulo: " & _strNota.dTotal.ToString() & " Valor Pagamento: " & _strNota.oDup(i).dValor.ToString(), _oData.DToST(drEmpresa("DTA_FATURAMENTO"), False), _sCodLoja, "G", NotaTextBox.Text, ProPublicas.sUser, Nothing)
                    End If
                Next
                ' Needed because bRetorno holds only the result of the last insert in the loop.
                If bFalha Then bRetorno = False
            ElseIf (_strNota.oDup IsNot Nothing) And (iDup >= 0) Then
                With _oComando.Parameters
                    sTitulo = _strNota.oDup(iDup).sTitulo
                    .Clear()
                    .AddWithValue("@DTATITULOFINANCEIRO", sData)
                    .AddWithValue("@FLGTITULOFINANCEIRO", "F")
                    .AddWithValue("@CODBANCO", _strNota.oDup(iDup).sBanco)
                    .AddWithValue("@NROCPFCNPJ", _strNota.oDup(iDup).sCnpjCpf)
                    .AddWithValue("@CODLOJA", _sCodLoja)
                    .AddWithValue("@CODBAIXA", DBNull.Value)
                    .AddWithValue("@FLAGDTFIX", DBNull.Value)
                    .AddWithValue("@DTAPGANT", sData)
                    .AddWithValue("@DTAPGTIT", DBNull.Value)
                    .AddWithValue("@DTAVENCIMENTO", _strNota.oDup(iDup).sVencimento)
                    .AddWithValue("@DTAEMISSAO", _strNota.oDup(iDup).sEmissao)
                    .AddWithValue("@DSCOBSERVACAO", _strNota.oDup(iDup).sObservacao)
                    .AddWithValue("@NRODOCPG", _sNroPed)
                    .AddWithValue("@NROTITULOBANCARIO", _strNota.oDup(iDup).sTBancario)
                    .AddWithValue("@NROTITULO", _strNota.oDup(iDup).sTitulo)
                    ' The count still covers every positive installment, not just the single one
                    ' written here.
                    .AddWithValue("@NROPARCELA", ContaParcelas())
                    .AddWithValue("@NROPARATU", _strNota.oDup(iDup).iDuplicata)
                    .AddWithValue("@NROPERIODO", 30)
                    .AddWithValue("@STATUSFINANCEIRO", "A")
                    .AddWithValue("@FLAGCTA", "P")
                    .AddWithValue("@FLAGPAGAMENTO", "N")
                    .AddWithValue("@FLAGSERVICO", "PD")
                    .AddWithValue("@VLRDESC", _strNota.oDup(iDup).dDescTitulo)
                    .AddWithValue("@VLRNMMOR", 0)
                    .AddWithValue("@VLRNMMUL", 0)
                    .AddWithValue("@VLRTITULO", _strNota.oDup(iDup).dValor)
                    .AddWithValue("@VALORPGT", 0)
                    .AddWithValue("@CODFABRICANTE", _sCodFab)
                    .AddWithValue("@NROPEDIDO", _sNroPed)
                    .AddWithValue("@VLRPEDIDO", _strNota.dLiquido)
                    .AddWithValue("@CODSLD", DBNull.Value)
                    .AddWithValue("@NROTITULOGERADO", NotaTextBox.Text)
                End With
                _oComando.CommandText = StringConexao.AtuaFinanceiro()
                bRetorno = _oAdo.GenericExecSqlNonQuery(_oComando, True, True, True, True)

                ' Unlike the loop, this log records a payment of 0 and adds the note number and
                ' the manufacturer code.
                Util.Registra_Ocor(" Titulo: " & _strNota.oDup(iDup).sTitulo & " Data: " & sData & " Valor Titulo: " & _strNota.dTotal.ToString() & " Valor Pagamento: " & 0 & " " & " Nota: " & NotaTextBox.Text & " Fornecedor: " & _drFabricante("COD_FABRICANTE").ToString(), _oData.DToST(drEmpresa("DTA_FATURAMENTO"), False), _sCodLoja, "G", NotaTextBox.Text, ProPublicas.sUser, Nothing)

            End If

        Catch exc As SqlException
            ' 2627 is SQL Server's unique or primary key violation, so it is reported as a title
            ' that is already registered. An exception inside the loop skips any installments not
            ' yet written.
            If exc.Number = 2627 Then  'Chave Duplicada
                MessageBox.Show(Me, "Título Já Cadastrado !  Número: " & sTitulo & vbCrLf & " Fabricante: " & _drFabricante("COD_FABRICANTE") & vbCrLf & " Data: " & _oData.SToCT(sData), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, exc.Message, "Erro sql GravaFinanceiro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            bRetorno = False
        Catch exc As Exception
            MessageBox.Show(Me, exc.Message, "Erro GravaFinanceiro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRetorno = False
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Counts the positive-value installments across the whole oDup array. For example, values of
    ''' 100, 0 and 50 give 2.
    ''' </summary>
    Private Function ContaParcelas() As Integer
        Dim iQtd As Integer = 0
        For i As Integer = 0 To _strNota.oDup.Length - 1
            If (_strNota.oDup(i).dValor > 0) Then iQtd += 1
        Next
        Return iQtd
    End Function
#End Region

#Region "Controle de Tela"
    'Verifica se os Dados foram Modificados
    Private Sub Lertela(ByVal bTab As Boolean)
        Dim sRetorno As String = String.Empty
        Try
            ' The snapshot concatenates the amount fields in a fixed order with no separators
            ' between them.
            sRetorno = BrutoTextBox.Text & DescProTextBox.Text & RepasseTextBox.Text & LiquidoTextBox.Text & DescGeralTextBox.Text & SubsTextBox.Text & OutTextBox.Text & ImpTextBox.Text & FreteNotaTextBox.Text & RetidoTextBox.Text

            ' Each installment tab adds its ten fields in the same order, so a change in any field
            ' or in the tab count changes the string.
            For i As Integer = 0 To DupTabControl.TabPages.Count - 1
                sRetorno = sRetorno & DupTabControl.TabPages(i).Controls("TituloTextBox").Text & _
                            DupTabControl.TabPages(i).Controls("DuplicataTextBox").Text & _
                            DupTabControl.TabPages(i).Controls("ValorTextBox").Text & _
                            DupTabControl.TabPages(i).Controls("DescontoTextBox").Text & _
                            DupTabControl.TabPages(i).Controls("VenMaskedTextBox").Text & _
                            DupTabControl.TabPages(i).Controls("BancoTextBox").Text & _
                            DupTabControl.TabPages(i).Controls("CpfcnpjTextBox").Text & _
                            DupTabControl.TabPages(i).Controls("BancarioTextBox").Text & _
                            DupTabControl.TabPages(i).Controls("ObservacaoTextBox").Text & _
                            DupTabControl.TabPages(i).Controls("EmissaoTMaskedTextBox").Text
            Next
            ' bTab stores the baseline in _sTabela; otherwise the current screen goes to _sTela,
            ' so the two can be compared.
            If bTab Then
                _sTabela = sRetorno
            Else
                _sTela = sRetorno
            End If


        Catch exc As Exception

        End Try
    End Sub

    'Inicializa os Dados da Tela no Módulo
    Private Sub InicializaPen()
        Try
            FabTextBox.Text = String.Empty
            PeLabel.Text = String.Empty

            'Valores 
            BrutoTextBox.Text = "0,00"
            ' Each amount is reset to "0,00" and then reformatted with ProPublicas.iCasasVlr
            ' decimal places; only DescProTextBox is fixed at 2.
            FormatVal.Valor(Nothing, BrutoTextBox, True, ProPublicas.iCasasVlr)
            DescProTextBox.Text = "0,00"
            FormatVal.Valor(Nothing, DescProTextBox, True, 2)
            RepasseTextBox.Text = "0,00"
            FormatVal.Valor(Nothing, RepasseTextBox, True, ProPublicas.iCasasVlr)
            LiquidoTextBox.Text = "0,00"
            FormatVal.Valor(Nothing, LiquidoTextBox, True, ProPublicas.iCasasVlr)
            SubsTextBox.Text = "0,00"
            FormatVal.Valor(Nothing, SubsTextBox, True, ProPublicas.iCasasVlr)
            OutTextBox.Text = "0,00"
            FormatVal.Valor(Nothing, OutTextBox, True, ProPublicas.iCasasVlr)
            ImpTextBox.Text = "0,00"
            FormatVal.Valor(Nothing, ImpTextBox, True, ProPublicas.iCasasVlr)
            FreteNotaTextBox.Text = "0,00"
            FormatVal.Valor(Nothing, FreteNotaTextBox, True, ProPublicas.iCasasVlr)
            RetidoTextBox.Text = "0,00"
            FormatVal.Valor(Nothing, RetidoTextBox, True, ProPublicas.iCasasVlr)

            _sNroPed = String.Empty

            FreteCustoTextBox.Text = "0,00"
            FormatVal.Valor(Nothing, FreteCustoTextBox, True, ProPublicas.iCasasVlr)
            ' The total label is rebuilt from "0,00" formatted with the configured decimal places.
            TNotaLabel.Text = Convert.ToDecimal(objAUX.FormatDec("0,00", ProPublicas.iCasasVlr, True))
            LimpaDuplicata()
            ' Runs after LimpaDuplicata so the baseline snapshot matches the cleared screen with a
            ' single installment tab.
            Lertela(True)

        Catch exc As Exception
            MessageBox.Show(Me, exc.Message, "Erro InicializaPen", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Inicializar()
        Try

            _strNota.bDados = False

            _bFinan = False
            _bPedido = False

            ' The order fields are filled only when an order row is present; otherwise the flags
            ' are just reset.
            If _drPedido IsNot Nothing Then
                preenche()
            End If
        Catch exc As Exception
            MessageBox.Show(Me, exc.Message, "Erro Inicializar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    'Apaga as Duplicatas
    Private Sub LimpaDuplicata()
        Dim iC As Integer = 0

        Try
            iC = DupTabControl.TabPages.Count

            ' Always keeps the first tab, whose controls are the form-level fields reset below.
            If iC > 1 Then

                iC = iC - 1

                ' Removes the last tab each pass. With 4 tabs, iC becomes 3 and three removals
                ' leave only tab 0.
                For i As Integer = 1 To iC
                    DupTabControl.TabPages.Remove(DupTabControl.TabPages(DupTabControl.TabPages.Count - 1))
                Next

            End If

            TituloTextBox.Text = String.Empty
            ' The integer 1 becomes the text "1", restarting installment numbering.
            DuplicataTextBox.Text = 1
            ValorTextBox.Text = "0,00"
            FormatVal.Valor(Nothing, ValorTextBox, True, ProPublicas.iCasasVlr)
            DescontoTextBox.Text = "0,00"
            VenMaskedTextBox.Clear()
            EmissaoTMaskedTextBox.Clear()
            BancoTextBox.Text = String.Empty
            CpfcnpjTextBox.Text = String.Empty
            BancarioTextBox.Text = String.Empty
            ObservacaoTextBox.Text = String.Empty
            ' The installment total label copies the value box after it has been formatted.
            DtotalLabel.Text = ValorTextBox.Text

        Catch exc As Exception
            MessageBox.Show(Me, exc.Message, "Erro LimpaDuplicata", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Function PedPen(bVerTela As Boolean, sData As String) As Boolean
        Dim bRetorno As Boolean
        Dim bDado As Boolean = False
        Try
            bRetorno = True
            ' Amounts use "." for thousands and "," for decimals, so the dots are removed and the
            ' comma becomes a point for Val. For example, "1.234,56" becomes "1234.56", which
            ' gives 1234.56. Val stops at the first character it cannot read.
            _strNota.dBruto = Val(BrutoTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dDescPro = Val(DescProTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dRepasse = Val(RepasseTextBox.Text.Replace(".", "").Replace(",", "."))
            ' The net value and the total (below) both come from the total label, not from
            ' LiquidoTextBox.
            _strNota.dLiquido = Val(TNotaLabel.Text.Replace(".", "").Replace(",", "."))
            _strNota.dDescGeral = Val(DescGeralTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dSubstituicao = Val(SubsTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dSubstituido = Val(SubstituidoTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dOutros = Val(OutTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dIpi = Val(ImpTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dFrete = Val(FreteNotaTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dBaseIcms = Val(RetidoTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dTotal = Val(TNotaLabel.Text.Replace(".", "").Replace(",", "."))

            If Val(DescProTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then
                _strNota.dPercGeral = Val(DescProTextBox.Text.Replace(".", "").Replace(",", "."))
                ' Stores the product discount as a percentage of the gross amount. For example, 50
                ' on a gross of 1000 gives 5.
                _strNota.dPercGeral = (_strNota.dPercGeral * 100) / _strNota.dBruto
            Else
                _strNota.dPercGeral = 0
            End If

            ' The test reads SubstituicaoTextBox, which is a different box from SubsTextBox used
            ' for dSubstituicao. The percentage is taken over LiquidoTextBox.
            If Val(SubstituicaoTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then
                _strNota.dPerSubs = Val(LiquidoTextBox.Text.Replace(".", "").Replace(",", "."))
                _strNota.dPerSubs = (Val(SubstituicaoTextBox.Text.Replace(".", "").Replace(",", ".")) * 100) / _strNota.dPerSubs
            Else
                _strNota.dPerSubs = 0
            End If

            If Val(RepasseTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then
                _strNota.dPerRepasse = Val(TNotaLabel.Text.Replace(".", "").Replace(",", "."))
                ' Repasse as a percentage of the total label. For example, 30 on 600 gives 5.
                _strNota.dPerRepasse = (Val(RepasseTextBox.Text.Replace(".", "").Replace(",", ".")) * 100) / _strNota.dPerRepasse
            Else
                _strNota.dPerRepasse = 0
            End If

            'duplicatas
            If DupTabControl.TabPages.Count > 0 Then
                ' The array has one slot per tab, and a slot is filled only when that tab's total
                ' is positive and its title is not blank. Other slots stay Nothing, so indexes
                ' line up with tab positions.
                Dim oDup(DupTabControl.TabPages.Count - 1) As Duplicata
                For i As Integer = 0 To DupTabControl.TabPages.Count - 1
                    If Convert.ToDecimal(DupTabControl.TabPages(i).Controls("DtotalLabel").Text.Replace(",", ".")) > 0 Then
                        If Trim(DupTabControl.TabPages(i).Controls("TituloTextBox").Text) <> String.Empty Then
                            oDup(i) = New Duplicata
                            oDup(i).sTitulo = Trim(DupTabControl.TabPages(i).Controls("TituloTextBox").Text)
                            oDup(i).iDuplicata = Val(DupTabControl.TabPages(i).Controls("DuplicataTextBox").Text)
                            ' The value comes from the total label, not from ValorTextBox.
                            oDup(i).dValor = DupTabControl.TabPages(i).Controls("DtotalLabel").Text
                            oDup(i).dDescTitulo = DupTabControl.TabPages(i).Controls("DescontoTextBox").Text
                            oDup(i).sVencimento = _oData.CToS(DupTabControl.TabPages(i).Controls("VenMaskedTextBox").Text)
                            oDup(i).sBanco = Trim(DupTabControl.TabPages(i).Controls("BancoTextBox").Text)
                            oDup(i).sCnpjCpf = Trim(DupTabControl.TabPages(i).Controls("CpfcnpjTextBox").Text)
                            oDup(i).sTBancario = Trim(DupTabControl.TabPages(i).Controls("BancarioTextBox").Text)
                            oDup(i).sObservacao = Trim(DupTabControl.TabPages(i).Controls("ObservacaoTextBox").Text)
                            oDup(i).sEmissao = _oData.CToS(DupTabControl.TabPages(i).Controls("EmissaoTMaskedTextBox").Text)
                            bDado = True
                        End If
                    End If
                Next i
                ' If no tab qualifies, oDup is set to Nothing, so GravaFinanceiro writes nothing.
                If bDado Then
                    _strNota.oDup = oDup
                Else
                    _strNota.oDup = Nothing
                End If
            Else
                _strNota.oDup = Nothing
            End If
            With _strNota
                ' bDados is True when any of the listed amounts is nonzero.
                _strNota.bDados = .dBruto <> 0 OrElse .dDescPro <> 0 OrElse .dRepasse <> 0 OrElse .dLiquido <> 0 OrElse
                .dDescGeral <> 0 OrElse .dSubstituicao <> 0 OrElse .dOutros <> 0 OrElse .dIpi <> 0 OrElse .dLiquido <> 0 OrElse .dFrete <> 0
            End With

            ' bNota marks that at least one installment was captured.
            _strNota.bNota = (_strNota.oDup IsNot Nothing)

            If bVerTela Then
                ' When VerTela rejects the screen, the information for sData is removed through
                ' DeletaInfo and the function returns False.
                If Not (VerTela(sData)) Then
                    ' Debug messages appear only when _sDebug is "S", in either letter case.
                    If _sDebug.ToUpper = "S" Then
                        MessageBox.Show(Me, "Deletando Pedido", "Atenção")
                    End If
                    DeletaInfo(sData)
                    bRetorno = False
                End If
            Else
                If _sDebug.ToUpper = "S" Then
                    MessageBox.Show(Me, "Não VerTela PedPen", "Atenção")
                End If
            End If


        Catch exc As Exception
            MessageBox.Show(Me, exc.Message, "Erro PedPen", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRetorno = False
            ' After showing the message the exception is rethrown, so this path never reaches the
            ' return and callers must handle the exception.
            Throw exc
        End Try

        Return bRetorno
    End Function

#End Region
End Class
