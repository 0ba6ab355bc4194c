' Turns the current quote into printed output and merges several saved quotes into a new one on
' the attendance form. Imprimir writes the quote as a temporary text file in the working folder,
' then prints it once per copy or copies it to a configured output path, and deletes the file in
' every case. IniciaOrcamento creates or prepares a quote number and resets the entry fields.
' IniciaTelaOrcamento sets which function keys and boxes are enabled and can open the card dialog.
' JuntaOrcamentos and JuntaOrcamentos2 follow the same steps: they load the items of the chosen
' quotes, start a fresh quote, link the source quotes to it, and refill the grid through
' IniciaOrcamento and IniciaTelaOrcamento.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Windows.Forms.Form
Imports System.Windows.Forms.DataGridView.HitTestInfo
Imports System.Windows.Forms.DataGridView
Imports System.Drawing.Drawing2D
Imports WCL.Kuiper
Imports System.Drawing.Printing
Imports Auxiliares
Imports Almevik
Imports PagSeguro
Imports Funcoes.ClassExtensions

Partial Public Class FormAtendimento
    Inherits Form

    ''' <summary>
    ''' Builds a text file for the quote, then either prints it once per copy or copies it to the
    ''' path set in ELLEVAN.INI. The file is always deleted in Finally. Printing-mode types other
    ''' than TICKET and the ORÇAMENTO variants only show a notice.
    ''' </summary>
    Private Sub Imprimir()
        Dim oStreamNew As FileStream
        Dim oStreamWriting As StreamWriter = Nothing
        ' Cleared first so the Finally block only closes a reader that this call opened.
        _ReadFileImprimir = Nothing

        Try
            ' Default copy count, kept whenever the configuration value is blank or not numeric.
            Dim sVias As String = "2"

            Dim sSaida As String
            Dim sNewVia As String = ""
            ' The file name is the quote number, so a leftover file from an earlier run of the
            ' same quote is removed before it is recreated.
            _sPath = CurDir() & "\" & _strOrcamento.sNRO_ORCAMENTO & ".txt"
            'verifica se ja existe aquivo
            If File.Exists(_sPath) = True Then
                File.Delete(_sPath)
            End If
            'cria arquivo
            oStreamNew = New FileStream(_sPath, FileMode.Create)
            'abre arquivo
            oStreamWriting = New StreamWriter(oStreamNew, System.Text.Encoding.Default)
            ' Fills sVias from the ORCAMENTO / QUANTIDADE DE VIAS setting for the current store.
            ProPublicas.Configuracao(Me, "ORCAMENTO", "QUANTIDADE DE VIAS", sVias, ProPublicas.ConfiguracaoEnum.INI, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Integrado, "RW")
            If sVias.Trim = String.Empty OrElse objAUX.TestNumero(sVias) = False Then
                sVias = "2"
            End If
            'verifica promoçao por qtd cfo cod_empfil condições empresa
            VerificaPromoQtd(True)
            ' A configured count of 0 or less skips all output, but the Finally block still
            ' deletes the empty file.
            If Convert.ToInt32(sVias) > 0 Then
                If _strInfo.sTipoIMpressao.ToUpper = "TICKET" Then
                    ' Widths below 80 columns use the ticket layouts. Exactly 80 uses the
                    ' 80-column quote layout, and any wider value uses the 110-column one.
                    If _iColImpressao < 80 Then
                        If drEmpresa("COD_RAMO").ToString <> "R" Then
                            ' sNewVia is only filled on this branch. On every other path it stays
                            ' empty, so the copy loop always prints.
                            objINI.VarInis("Atendimento", "Saida Impressora TICKETE", sNewVia, Path.Combine(sWinDir, "ELLEVAN.INI"), "RW")
                            oStreamWriting.Write(objSTR.SemAcento(AlimentaArquivoTicketE(_strOrcamento, _strEntrega, ProdutoDataGridView, _bEndDep, _drVendedor, _iColImpressao, -1D, -1D, _bTecnica, 0D)))
                            ' When a redirect path is set, five blank 40-character lines are
                            ' appended after the ticket text.
                            If sNewVia <> String.Empty Then
                                For i1 As Int16 = 1 To 5
                                    oStreamWriting.Write(New String(" "c, 40) & vbCrLf)
                                Next
                            End If
                            ' The writer must be closed before the copy loop so the content is
                            ' flushed and the file can be reopened for reading or copied.
                            oStreamWriting.Close()
                        Else
                            ' For the ticket with COD_RAMO "R", the card number is passed as the
                            ' identifier when one is set. Otherwise the quote number is passed.
                            If _sComanda <> String.Empty Then
                                sSaida = _sComanda
                            Else
                                sSaida = _strOrcamento.sNRO_ORCAMENTO
                            End If
                            oStreamWriting.Write(objSTR.SemAcento(AlimentaArquivoTicketR40(_strOrcamento, ProdutoDataGridView, _drVendedor, _iColImpressao, sSaida, -1D, -1D, _bTecnica)))
                            oStreamWriting.Close()
                        End If
                    Else
                        'saida texto
                        If _iColImpressao = 80 Then
                            oStreamWriting.Write(objSTR.SemAcento(AlimentaArquivoOrcamento80()))
                        Else
                            oStreamWriting.Write(objSTR.SemAcento(AlimentaArquivoOrcamento110()))
                        End If
                        'fecha arquivo
                        oStreamWriting.Close()
                    End If
                    Try
                        ' For example, with sVias "2" the body runs for iCont 0 and 1, giving two
                        ' prints or two copies.
                        For iCont As Int32 = 0 To Convert.ToInt32(sVias) - 1
                            ' Each printed copy reopens the file into _ReadFileImprimir while
                            ' prtDoc.Print runs, then closes it before the next copy.
                            If sNewVia = String.Empty Then
                                'abre arquivo para leitura
                                _ReadFileImprimir = New StreamReader(_sPath)
                                'realiza impressao 
                                prtDoc.Print()
                                'fecha arquivo
                                _ReadFileImprimir.Close()
                                _ReadFileImprimir.Dispose()
                            Else
                                ' When a path was read from ELLEVAN.INI, the file is copied there
                                ' and nothing is sent to prtDoc.
                                File.Copy(_sPath, sNewVia)
                            End If
                        Next
                    Catch ex As InvalidPrinterException
                        MessageBox.Show(Me, ex.Message, "Erro Impressora", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Catch ex As System.Exception
                        MessageBox.Show(Me, ex.Message, "Erro Impressora", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                    '\orçamento
                ElseIf _strInfo.sTipoIMpressao.ToUpper = "ORÇAMENTO" OrElse _strInfo.sTipoIMpressao.ToUpper = "ORÇAMENTO_1" OrElse _strInfo.sTipoIMpressao.ToUpper = "ORÇAMENTO_2" OrElse _strInfo.sTipoIMpressao.ToUpper = "ORÇAMENTO_3" Then
                    Orcamento()
                Else
                    MessageBox.Show(Me, "Impressão em Desenvolvimento!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As System.Exception
            ' Any other failure is rethrown with the method name prepended, so the caller decides
            ' how to report it.
            Throw New System.Exception("Erro Imprimir" & vbCrLf & ex.Message)
        Finally
            ' Finally runs even after an exception in the print loop, so a reader left open there
            ' is released before the file is deleted.
            If _ReadFileImprimir IsNot Nothing Then
                _ReadFileImprimir.Close()
                _ReadFileImprimir.Dispose()
            End If
            'fecha arquivo / exluindo
            If oStreamWriting IsNot Nothing Then
                oStreamWriting.Close()
            End If
            If File.Exists(_sPath) Then
                File.Delete(_sPath)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when no quote number could be generated or the insert failed. In both cases it
    ''' sets _bFecha and calls Sair before returning.
    ''' </summary>
    Private Function IniciaOrcamento() As Boolean
        Try
            IniciaOrcamento = True
            VendedorTextBox.Text = _drVendedor("COD_USUARIO_SISTEMA")
            DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA")
            _sVenda = "V"
            _bCarregado = False
            ' When the company flag is "S", the number is generated here and the quote row is
            ' inserted with status "U". Otherwise the user types the number.
            If drEmpresa("FLG_CODIGO_ORCAMENTO").ToString.ToUpper = "S" Then
                AtivaCampos(True)
                NroVendaTextBox.Text = PegaOrcamento(String.Empty, "O")
                ' An empty result from PegaOrcamento means no number was generated, so the insert
                ' is never attempted.
                If NroVendaTextBox.Text = String.Empty Then
                    _bFecha = True
                    MessageBox.Show(Me, "Não Foi Possível Gerar Número de Orcamento", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    IniciaOrcamento = False
                Else
                    'insere
                    IniciaOrcamento = InsertOrcamento(Trim(NroVendaTextBox.Text), _oData.CToST(DataLabel.Text), _drVendedor("COD_USUARIO_SISTEMA"), "U", _oComandoLocal, _strOrcamento, String.Empty, False)
                End If
                If IniciaOrcamento = False Then
                    _bFecha = True
                    Sair()
                    Exit Function
                End If
                ' Quantity and discount entry follow the F4 and F8 toggles.
                QtdTextBox.Enabled = _bF4
                PerDescTextBox.Enabled = _bF8
                ' A price can only be edited when _bAlteracaoValor is set and the seller's
                ' ID_ALTERA_VALORES is not "N" (compared case-insensitively, so "n" also blocks
                ' it); even then it also needs F8.
                If _bAlteracaoValor Then
                    If _drVendedor("ID_ALTERA_VALORES").ToString.ToUpper <> "N" Then
                        ValorTextBox.Enabled = _bF8
                    Else
                        ValorTextBox.Enabled = False
                    End If
                Else
                    ValorTextBox.Enabled = False
                End If
                ProdutoTextBox.Select()
            Else
                ' In manual-number mode the fields stay disabled until a number is entered.
                AtivaCampos(False)
                NroVendaTextBox.Text = String.Empty
                NroVendaTextBox.Select()
            End If
            _drPromocao = Nothing
            If _drPromocao IsNot Nothing Then
                PromoLabel.Text = Trim(_drPromocao("DSC_PROMOCAO").ToString)
            End If
            ' Resets the F6 button to its normal look.
            F6Button.ForeColor = Color.Black
            F6Button.FlatStyle = FlatStyle.Standard
            Desenhar(ProdutoDataGridView, False)
            SizeGrid(ProdutoDataGridView, False)
            LabelTotais()
            ' Focus goes to the first enabled of the quote number, seller and product boxes.
            If NroVendaTextBox.Enabled Then
                NroVendaTextBox.Select()
                NroVendaTextBox.SelectAll()
            ElseIf VendedorTextBox.Enabled Then
                VendedorTextBox.Select()
                VendedorTextBox.SelectAll()
            Else
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        Catch ex As System.Exception
            ' Errors are shown here rather than rethrown, so callers only see False.
            MessageBox.Show(Me, ex.Message, "Erro IniciaOrcamento", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' bInicia True means a fresh quote. F5, F6, F11, F12 and delivery are then disabled, and the
    ''' card dialog and client identification may run.
    ''' </summary>
    Private Sub IniciaTelaOrcamento(bInicia As Boolean)
        Dim dr As DataRow = Nothing
        Try
            F2Button.Enabled = True
            ' F3 is only enabled on a fresh quote, and only when _bPesquisa is set.
            If _bPesquisa = False Then
                F3Button.Enabled = False
            Else
                F3Button.Enabled = bInicia
            End If
            F4Button.Enabled = True
            If _bF4 Then
                F4Button.ForeColor = Color.MediumBlue
                F4Button.FlatStyle = FlatStyle.Popup
            Else
                F4Button.ForeColor = Color.Black
                F4Button.FlatStyle = FlatStyle.Standard
            End If
            QtdTextBox.Enabled = _bF4
            ' Each of these assignments enables a button exactly when bInicia is False.
            F6Button.Enabled = bInicia = False
            F5Button.Enabled = bInicia = False
            F7Button.Enabled = _bF7
            F8Button.Enabled = True
            If _bF8 Then
                F8Button.ForeColor = Color.MediumBlue
                F8Button.FlatStyle = FlatStyle.Popup
            Else
                F8Button.ForeColor = Color.Black
                F8Button.FlatStyle = FlatStyle.Standard
            End If
            PerDescTextBox.Enabled = _bF8
            ' Applies the same price-edit rule as IniciaOrcamento, but first checks that a seller
            ' row is loaded.
            If _bAlteracaoValor AndAlso _drVendedor IsNot Nothing Then
                If _drVendedor("ID_ALTERA_VALORES").ToString.ToUpper <> "N" Then
                    ValorTextBox.Enabled = _bF8
                Else
                    ValorTextBox.Enabled = False
                End If
            Else
                ValorTextBox.Enabled = False
            End If
            F9Button.Enabled = True
            F10Button.Enabled = True
            F11Button.Enabled = bInicia = False
            F12Button.Enabled = bInicia = False
            FaltaButton.Enabled = True
            SubsDetalheButton.Enabled = True
            TrocaButton.Enabled = True
            ' The PBM button is disabled while the exchange button is highlighted in MediumBlue.
            PbmButton.Enabled = TrocaButton.ForeColor <> Color.MediumBlue
            EntregaButton.Enabled = bInicia = False
            PerDescTotTextBox.Enabled = False
            ProdutoDataGridView.Enabled = True
            ' Clears the grid's cell highlight when rows exist.
            If ProdutoDataGridView.Rows.Count > 0 Then
                ProdutoDataGridView.CurrentCell.Selected = False
            End If
            ProdutoTextBox.Enabled = True
            _bF10 = True
            If bInicia Then
                If _bCartaoOrcamento Then
                    Dim Val As New FormCartaoOrcamento
                    Val._bCheck = False
                    Val._bPesquisa = _bPesquisa
                    Val._sNroOrc = Trim(NroVendaTextBox.Text.Trim)
                    Val._sDtOrc = _oData.CToST(DataLabel.Text)
                    ' The card dialog is modal. Its results are read back from its public fields
                    ' once it closes.
                    Val.ShowDialog(Me)

                    _bCartaoNovo = Val._bCartaoNovo
                    ' When the dialog asks for F9, the F9 handler runs and the method returns
                    ' early, skipping client identification and the F5 check.
                    If Val._bF9 = True Then
                        F9Button_Click(New Object, New EventArgs)
                        Exit Sub
                    End If
                    ' A card row counts only when its NRO_ORCAMENTO is not empty. It is then
                    ' loaded through PreencheF3, and a failed load closes the form through Sair.
                    If Val._drComanda IsNot Nothing Then
                        If Val._drComanda("NRO_ORCAMENTO").ToString = String.Empty Then
                        Else
                            dr = Val._drComanda
                        End If
                        If dr IsNot Nothing Then
                            If PreencheF3(dr) = False Then
                                _bFecha = True
                                MessageBox.Show(Me, "Não Foi Possível Carregar Cartão .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Sair()
                            End If
                        End If
                    End If
                    ' The card number is trimmed and shown in DemoLabel.
                    _sComanda = Val._sComanda
                    _sComanda = Trim(_sComanda)
                    If _sComanda <> String.Empty Then
                        DemoLabel.Text = "Cartão: " & _sComanda.Trim
                    End If
                    ' The label stays visible whenever it holds any text, including text left from
                    ' before this call.
                    DemoLabel.Visible = DemoLabel.Text.Trim <> String.Empty
                End If
                ' The client is only asked for when no card row was loaded.
                If _bIdentificaClien Then
                    If dr Is Nothing Then
                        Cliente("I")
                    End If
                End If
                ' F5 stays disabled once a client row is already set in
                ' TorneRia.publica.oCliDataRow.
                If TorneRia.publica.oCliDataRow IsNot Nothing Then
                    F5Button.Enabled = False
                Else
                    F5Button.Enabled = True
                End If
            End If
        Catch ex As Exception
            ' Wraps the error with the method name and rethrows it to the caller.
            Throw New Exception("Erro IniciaTelaOrcamento" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' dtOrc holds the selected quotes, one row each, with NRO_ORCAMENTO, DTA_ORCAMENTO and
    ''' COD_VENDEDOR. Returns False if an item cannot be loaded, the new quote cannot be started, or
    ''' any exception occurs.
    ''' </summary>
    Private Function JuntaOrcamentos(dtOrc As DataTable) As Boolean
        Dim dgAux As New DataGridView
        Dim dtAux As New DataTable
        Dim bReceita As Boolean = False
        Dim sVend, sValores, sResult, sColuna As String
        Dim dr As DataRow
        Try
            sVend = New String("")
            sValores = New String("")
            sResult = New String("")
            sColuna = New String("")
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Realizando Junção de Vendas Aguarde. . ."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            JuntaOrcamentos = False
            ' Builds SQL lists from the selected quotes. For example, numbers 101 and 102 give
            ' "'101','102',", and the trailing comma is removed after the loop. The seller is
            ' taken from the first row whose COD_VENDEDOR is not empty.
            For i As Int32 = 0 To dtOrc.Rows.Count - 1
                dr = dtOrc.Rows(i)
                If sVend = String.Empty Then
                    sVend = dr("COD_VENDEDOR").ToString
                End If
                sValores &= "'" & dr("NRO_ORCAMENTO").ToString & "',"
                sColuna &= "'" & _oData.DToST(CDate(dr("DTA_ORCAMENTO").ToString), False) & "',"
                dr = Nothing
            Next
            ' With an empty dtOrc the list is empty, so Remove(-1) throws. The Catch then reports
            ' the error and returns False.
            sValores = sValores.Remove(sValores.Length - 1)
            sColuna = sColuna.Remove(sColuna.Length - 1)
            ' Loads every item of all listed quotes for the store, using the company's state from
            ' drEmpresa.
            _oComandoLocal.CommandText = SelectItensOrc(ProPublicas.sCodLoja, sValores, sColuna, drEmpresa("UF").ToString, False)
            Desenhar(dgAux, False)
            dtAux = New DataTable
            ' The wait message is closed before the read. The Finally block closes it again
            ' through FechaShow.
            _oMsg.Close()
            If _oAdo.GenericReadSql(dtAux, _oComandoLocal, "TB_ITENS_ORCAMENTO", Nothing, True) AndAlso dtAux.Rows.Count > 0 Then
                Dim dr1, Item As DataRow
                Dim sSeq As String
                Dim bRet As Boolean
                ' First pass: each item that is not status "T" or "C" is loaded into the hidden
                ' dgAux grid. The IDE_SEQFIS value held in sSeq after the call is stored back in
                ' the row, and a failed load returns False.
                For i As Int32 = 0 To dtAux.Rows.Count - 1
                    dr1 = dtAux.Rows(i)
                    If dr1("STS_ITEM_ORCAMENTO") <> "T" AndAlso dr1("STS_ITEM_ORCAMENTO") <> "C" Then
                        Item = dtAux.Rows(i)
                        sSeq = Item("IDE_SEQFIS")
                        bRet = PreencheProdutoGridF3(dtAux.Rows(i), dgAux, sSeq, False)
                        Item("IDE_SEQFIS") = sSeq
                        If Not bRet Then Exit Function
                    End If
                    ' Marks the end of each quote's items, which assumes the rows come ordered by
                    ' NRO_ORCAMENTO. For example, rows A, A, B trigger the status call after the
                    ' second row (the next row is B) and after the last row, and dgAux is cleared
                    ' each time.
                    If i + 1 = dtAux.Rows.Count OrElse dtAux.Rows(i + 1)("NRO_ORCAMENTO") <> dr1("NRO_ORCAMENTO") Then
                        AlteraStsOrcamento("M", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, False, _sComanda, False, ProPublicas.sUser)
                        dgAux.Rows.Clear()
                    End If
                    ' Item is Nothing for "T" and "C" rows, so only loaded items can raise the
                    ' prescription notice.
                    If bReceita = False AndAlso Item IsNot Nothing AndAlso Item("IDE_RECEITA").ToString <> String.Empty Then
                        bReceita = True
                    End If
                    Item = Nothing
                Next
                ' The screen is cleared, then the seller from the source quotes is reloaded into
                ' _drVendedor. This must happen before IniciaOrcamento, which copies _drVendedor
                ' into the fields and into the new quote.
                LimpaTela(False, True)
                If sVend <> String.Empty Then
                    If FuncoesClass.Vendedor(sVend, _oComandoLocal, _drVendedor, False, _bF7) Then
                        F7Button.Enabled = _bF7
                        VendedorTextBox.Text = _drVendedor("COD_USUARIO_SISTEMA").ToString.Trim
                        DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString.Trim
                    End If
                End If
                ' Creates the new quote. On failure IniciaOrcamento has already called Sair, so
                ' the method just returns False.
                If IniciaOrcamento() = False Then
                    Exit Function
                End If
                ' Links the source quotes, given by their number and date lists, to the new quote
                ' number.
                _oComandoLocal.CommandText = UpdateOrcamentoGerado(_strOrcamento.sNRO_ORCAMENTO, sColuna, sValores, ProPublicas.sCodLoja)
                _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True)
                ' Second pass: the same non-"T"/"C" rows fill the visible grid with sequence
                ' Rows.Count + 1 and are cloned into a rebuilt _dtF3.
                _dtF3 = Nothing
                For i As Int32 = 0 To dtAux.Rows.Count - 1
                    dr1 = dtAux.Rows(i)
                    If dr1("STS_ITEM_ORCAMENTO") = "T" OrElse dr1("STS_ITEM_ORCAMENTO") = "C" Then Continue For
                    PreencheProdutoGridF3(dtAux.Rows(i), ProdutoDataGridView, ProdutoDataGridView.Rows.Count + 1, False)
                    dr1 = Nothing
                    MyClone(dtAux, _dtF3, i)
                Next
            End If
            ' Only a non-empty merged grid is saved through AtualizaOrcamento and re-enables the
            ' screen. Passing False to IniciaTelaOrcamento skips the card dialog.
            If ProdutoDataGridView.Rows.Count > 0 Then
                AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, -1, _sComanda, "", True)
                IniciaTelaOrcamento(False)
                Dim bPbm, bReimp As Boolean
                bPbm = False
                bReimp = False
                VerificaGrid(bPbm, bReimp, False)
            End If
            ' Prescription links are not carried over, so the user is told to identify the
            ' prescription again.
            If bReceita Then
                MessageBox.Show(Me, "Venda Multipla Gerada ." & vbCrLf & "É Necessário Identificar Receita Novamente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ProdutoTextBox.Select()
            Return True
        Catch ex As System.Exception
            MessageBox.Show(Me, ex.Message, "Erro JuntaOrcamentos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' Closes the wait form even when the method exits early.
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Repeats the steps of JuntaOrcamentos line for line; only the error caption differs.
    ''' </summary>
    Private Function JuntaOrcamentos2(dtOrc As DataTable) As Boolean
        Dim dgAux As New DataGridView
        Dim dtAux As New DataTable
        Dim bReceita As Boolean = False
        Dim sVend, sValores, sResult, sColuna As String
        Dim dr As DataRow
        Try
            sVend = New String("")
            sValores = New String("")
            sResult = New String("")
            sColuna = New String("")
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Realizando Junção de Vendas Aguarde. . ."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            JuntaOrcamentos2 = False
            For i As Int32 = 0 To dtOrc.Rows.Count - 1
                dr = dtOrc.Rows(i)
                If sVend = String.Empty Then
                    sVend = dr("COD_VENDEDOR").ToString
                End If
                sValores &= "'" & dr("NRO_ORCAMENTO").ToString & "',"
                sColuna &= "'" & _oData.DToST(CDate(dr("DTA_ORCAMENTO").ToString), False) & "',"
                dr = Nothing
            Next
            sValores = sValores.Remove(sValores.Length - 1)
            sColuna = sColuna.Remove(sColuna.Length - 1)
            _oComandoLocal.CommandText = SelectItensOrc(ProPublicas.sCodLoja, sValores, sColuna, drEmpresa("UF").ToString, False)
            Desenhar(dgAux, False)
            dtAux = New DataTable
            _oMsg.Close()
            If _oAdo.GenericReadSql(dtAux, _oComandoLocal, "TB_ITENS_ORCAMENTO", Nothing, True) AndAlso dtAux.Rows.Count > 0 Then
                Dim dr1, Item As DataRow
                Dim sSeq As String
                Dim bRet As Boolean
                For i As Int32 = 0 To dtAux.Rows.Count - 1
                    dr1 = dtAux.Rows(i)
                    If dr1("STS_ITEM_ORCAMENTO") <> "T" AndAlso dr1("STS_ITEM_ORCAMENTO") <> "C" Then
                        Item = dtAux.Rows(i)
                        sSeq = Item("IDE_SEQFIS")
                        bRet = PreencheProdutoGridF3(dtAux.Rows(i), dgAux, sSeq, False)
                        Item("IDE_SEQFIS") = sSeq
                        If Not bRet Then Exit Function
                    End If
                    If i + 1 = dtAux.Rows.Count OrElse dtAux.Rows(i + 1)("NRO_ORCAMENTO") <> dr1("NRO_ORCAMENTO") Then
                        AlteraStsOrcamento("M", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, False, _sComanda, False, ProPublicas.sUser)
                        dgAux.Rows.Clear()
                    End If
                    If bReceita = False AndAlso Item IsNot Nothing AndAlso Item("IDE_RECEITA").ToString <> String.Empty Then
                        bReceita = True
                    End If
                    Item = Nothing
                Next
                LimpaTela(False, True)
                If sVend <> String.Empty Then
                    If FuncoesClass.Vendedor(sVend, _oComandoLocal, _drVendedor, False, _bF7) Then
                        F7Button.Enabled = _bF7
                        VendedorTextBox.Text = _drVendedor("COD_USUARIO_SISTEMA").ToString.Trim
                        DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString.Trim
                    End If
                End If
                If IniciaOrcamento() = False Then
                    Exit Function
                End If
                _oComandoLocal.CommandText = UpdateOrcamentoGerado(_strOrcamento.sNRO_ORCAMENTO, sColuna, sValores, ProPublicas.sCodLoja)
                _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True)
                _dtF3 = Nothing
                For i As Int32 = 0 To dtAux.Rows.Count - 1
                    dr1 = dtAux.Rows(i)
                    If dr1("STS_ITEM_ORCAMENTO") = "T" OrElse dr1("STS_ITEM_ORCAMENTO") = "C" Then Continue For
                    PreencheProdutoGridF3(dtAux.Rows(i), ProdutoDataGridView, ProdutoDataGridView.Rows.Count + 1, False)
                    dr1 = Nothing
                    MyClone(dtAux, _dtF3, i)
                Next
            End If
            If ProdutoDataGridView.Rows.Count > 0 Then
                AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, -1, _sComanda, "", True)
                IniciaTelaOrcamento(False)
                Dim bPbm, bReimp As Boolean
                bPbm = False
                bReimp = False
                VerificaGrid(bPbm, bReimp, False)
            End If
            If bReceita Then
                MessageBox.Show(Me, "Venda Multipla Gerada ." & vbCrLf & "É Necessário Identificar Receita Novamente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ProdutoTextBox.Select()
            Return True
        Catch ex As System.Exception
            MessageBox.Show(Me, ex.Message, "Erro JuntaOrcamentos2", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Function


End Class
