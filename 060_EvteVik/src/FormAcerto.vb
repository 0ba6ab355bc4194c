' Reconciles a store's stock from a Windows form in four ways. It can replay product movements to
' rewrite each movement's before and after quantities and the product's final stock. It can zero
' stock through an inventory, trim lot quantities to match stock, or compare stock between a local
' and an online database. F12 confirms the user's choices on the UI thread and then starts
' AcertaMov, ZeraEstoque or Lote on a fresh background thread, while F7 runs VerificaEstoque
' synchronously. Workers read the form's controls directly and report back only through Mensagem,
' which marshals onto the UI thread and re-enables F12 when a run ends. Keys saved in online.ini
' let an interrupted product or lot run resume from the last product recorded.
Imports Almevik
Imports Conexao
Imports System.Data
Imports System.Threading
Imports System.Linq
Imports System.Windows.Forms
Imports System.Text
Imports Auxiliares
Imports System.IO

Public Class FormAcerto

    ''' <summary>
    ''' Thread fields begin unstarted. F12 replaces the relevant one with a new Thread before each
    ''' run, because a Thread object can be started only once. PararButton and Sair test IsAlive on
    ''' whatever instance the field holds at that moment, so only the most recently started worker
    ''' of each kind can be aborted.
    ''' </summary>
    Dim _thAcerto As New Thread(AddressOf AcertaMov)
    Dim _thZera As New Thread(AddressOf ZeraEstoque)
    Dim _thLote As New Thread(AddressOf Lote)
    ''' <summary>
    ''' Store picker shown modally on load in multi-store mode. AcertaMov filters movements by its
    ''' first selected code, arrCodLojas(0), and copies that code into ProPublicas.sCodLoja. The
    ''' product stock update and VerificaLote therefore target the same store as the movement
    ''' queries.
    ''' </summary>
    Dim _frmLoja As New FormLoja()
    ''' <summary>
    ''' Date helper shared by the UI-thread handlers, DtaFaturamentoOcor and the timestamp AcertaMov
    ''' writes at the top of Conciliacao.txt; the workers otherwise create their own Auxiliares.Data
    ''' instances.
    ''' </summary>
    Dim _oData As New Auxiliares.Data
    Dim _oLogin As New Conexao.FormLogSql
    ''' <summary>
    ''' Answer from the three-button prompt that F12 shows only for an all-product reconciliation.
    ''' AcertaMov reads it under the same condition (not zeroing, no product code typed). Yes limits
    ''' the run to FLAG_CONTROLE 'N', Cancel limits it to 'S', and No applies no filter. The buttons
    ''' are labelled in that order, so the label text rather than the DialogResult name carries the
    ''' meaning.
    ''' </summary>
    Dim _dlResult As DialogResult
    ''' <summary>
    ''' Signature matches Mensagem exactly, so Invoke can call Mensagem again on the UI thread with
    ''' the same four arguments in the same order.
    ''' </summary>
    Delegate Sub _MSG(ByVal sMsg As String, ByVal bF12 As Boolean, ByVal bShow As Boolean, ByVal msgIcon As MessageBoxIcon)

    Private Sub ControleCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControleCheckBox.CheckedChanged
        Try
            ' Only informational here. The state matters later, when ZeraEstoque passes Not
            ' ControleCheckBox.Checked to InvMensalZera. The box is enabled only while
            ' ZeraCheckBox is checked, so this message appears only in zeroing mode.
            If ControleCheckBox.Checked Then
                ControleCheckBox.ForeColor = Color.Red
                MessageBox.Show(Me, "Zera Estoque de TODOS os Produtos Incluindo CONTROLADOS .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ControleCheckBox.ForeColor = Color.Black
                MessageBox.Show(Me, "Zera Somente os Produtos NÃO CONTROLADOS .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ControleCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F7Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F7Button.Click
        Try
            ' The Enabled test keeps a second check from starting while one is in progress,
            ' including presses routed through FormAcerto_KeyDown. VerificaEstoque runs on the UI
            ' thread, so the button comes back only after it returns or throws.
            If F7Button.Enabled Then
                F7Button.Enabled = False
                VerificaEstoque()
                F7Button.Enabled = True
            End If
        Catch ex As Exception
            ' VerificaEstoque rethrows every error with its own prefix, so its failures surface
            ' here. The button is re-enabled before the message so it is usable once the box is
            ' closed.
            F7Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            ' Sair aborts a running product reconciliation before closing the form.
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the user's choices on the UI thread and then starts one worker. Once a worker
    ''' starts, F12Button stays disabled until Mensagem is called with bF12 = True from the worker's
    ''' Finally block, or until PararButton resets it. Every early Exit Sub re-enables the button
    ''' itself, since nothing else would.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Dim sMsg As String = New String("")
        Dim sDtaInic As String = New String("")
        Dim msgs As New SMessages
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                ' No is the default button, so Enter cancels. Answering No also closes the whole
                ' form through Sair rather than just returning to it.
                If MessageBox.Show(Me, "Para Execução desta Função, todos os " & vbCrLf &
                                   "Módulos do Sistema devem estar Inativos e " & vbCrLf &
                                   "Nenhum Usuário deve estar Operando o Sistema" & vbCrLf &
                                   "Verifique !", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    F12Button.Enabled = True
                    Sair()
                    Exit Sub
                End If

                ' Product mode covers both zeroing and movement reconciliation. Lot mode skips
                ' every product-specific question and goes straight to Lote.
                If ProdutoRadioButton.Checked Then
                    'conciliação por produto.

                    If DataMaskedTextBox.Enabled Then 'Inicialização de Estoque
                        ' ZeraCheckBox_CheckedChanged disables the date box while zeroing, and
                        ' Habilita enables it only in product mode, so this branch is the
                        ' reconciliation path that needs a start date. Removing the mask's slashes
                        ' makes an untouched mask compare as empty. TestData then rejects text
                        ' that is not a valid date.
                        If DataMaskedTextBox.Text.Replace("/", "").Trim() = String.Empty Then
                            MessageBox.Show(Me, "Informe Data !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            DataMaskedTextBox.Select()
                            F12Button.Enabled = True
                            Exit Sub
                        ElseIf Not Publicas.objAUX.TestData(DataMaskedTextBox.Text) Then
                            MessageBox.Show(Me, "Data Inválida.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            DataMaskedTextBox.Select()
                            F12Button.Enabled = True
                            Exit Sub
                        End If

                    ElseIf Publicas.drEmpresa("DTA_FATURAMENTO") IsNot DBNull.Value AndAlso MessageBox.Show(Me, "Data de Faturamento é " & _oData.DToC(CDate(Publicas.drEmpresa("DTA_FATURAMENTO"))) & ", Confirma?", "Atenção", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                        ' Cancel on the billing-date confirmation. That prompt is asked only when
                        ' the date box is disabled (zeroing) and DTA_FATURAMENTO is not null,
                        ' because ZeraEstoque works from that date; a null billing date skips the
                        ' prompt entirely.
                        F12Button.Enabled = True
                        CodigoTextBox.Select()
                        Exit Sub
                    End If


                    ' sMsg is displayed only when zeroing or when a single product code is typed.
                    ' For an all-product reconciliation its text is built, but the three-button
                    ' prompt below is shown instead.
                    If Trim(CodigoTextBox.Text) = String.Empty Then
                        If ZeraCheckBox.Checked Then
                            sMsg = "Zera Estoque de TODOS os Produto, Confirma ?"
                        Else
                            sMsg = "Conciliação de TODOS os Produto, Confirma ?"
                        End If
                    Else
                        If ZeraCheckBox.Checked Then
                            sMsg = "Zera Estoque de " & Trim(CodigoTextBox.Text) & ", Confirma ?"
                        Else
                            sMsg = "Conciliação de " & Trim(CodigoTextBox.Text) & " Com Data Inicial de " & DataMaskedTextBox.Text & ", Confirma ?"
                        End If
                    End If

                    ' A single product or zeroing gets a plain Yes/No. An all-product
                    ' reconciliation gets the three-way filter prompt instead, and none of its
                    ' answers stops the run; each only changes the FLAG_CONTROLE filter AcertaMov
                    ' applies through _dlResult.
                    If ZeraCheckBox.Checked OrElse Trim(CodigoTextBox.Text) <> String.Empty Then
                        If MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            F12Button.Enabled = True
                            Exit Sub
                        End If
                    Else
                        ' The three button captions map in order to Yes, No and Cancel, with Yes
                        ' as the default. The result is kept in the form field because the worker
                        ' thread reads it later.
                        _dlResult = msgs.SvMsgBox("Atenção", "Confirma Inicialização de :", MessageBoxIcon.Question, "Yes;No;Cancel;", "Não Controle;Todos;Controle", Me, DialogResult.Yes, ContentAlignment.MiddleCenter)
                    End If

                    ' Zeroing and reconciliation exclude each other, so the checkbox decides which
                    ' thread field is replaced.
                    If ZeraCheckBox.Checked Then
                        ' A previous zeroing thread still alive is aborted before a replacement is
                        ' created. IsBackground lets the process exit without waiting for the
                        ' worker.
                        If _thZera.IsAlive Then
                            _thZera.Abort()
                        End If
                        _thZera = New Thread(AddressOf ZeraEstoque)
                        _thZera.IsBackground = True
                        _thZera.Start()
                    Else
                        'conciliação por produto.
                        If InicializacaoCheckBox.Checked Then 'Inicialização de Estoque
                            ' For initialization, sDtaInic is the day before the typed date.
                            ' BuscaPrdEstd opens the snapshot of that previous day, so this is the
                            ' closing position that ForcaInventario loads. A typed first day of a
                            ' month gives the last day of the previous month.
                            sDtaInic = _oData.DToC(_oData.CToD(Me.DataMaskedTextBox.Text).AddDays(-1))
                            ' The answer is written back into the checkbox, so answering No
                            ' switches initialization off for this run. AcertaMov then skips
                            ' ForcaInventario and reconciles every listed product rather than only
                            ' those taken from the snapshot.
                            InicializacaoCheckBox.Checked = MessageBox.Show(Me, "Confirma Inicialização de " & DataMaskedTextBox.Text & ", Posição FINAL de " & sDtaInic & " ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes
                            If InicializacaoCheckBox.Checked Then
                                MessageBox.Show(Me, "O sistema Irá Buscar a Posição FINAL de Estoque de " & sDtaInic & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                        ' Abort then replace, as for the zeroing thread. AcertaMov reads
                        ' CodigoTextBox, DataMaskedTextBox, InicializacaoCheckBox and ZeraCheckBox
                        ' while it runs, so their values at that moment, not at the click, decide
                        ' its filters.
                        If _thAcerto.IsAlive Then
                            _thAcerto.Abort()
                        End If

                        _thAcerto = New Thread(AddressOf AcertaMov)
                        _thAcerto.IsBackground = True
                        _thAcerto.Start()
                    End If
                Else
                    'conciliação por Lote.
                    If _thLote.IsAlive Then
                        _thLote.Abort()
                    End If

                    ' Lot mode has no confirmation beyond the first warning. Lote asks its own
                    ' resume question from the worker thread through a message box.
                    _thLote = New Thread(AddressOf Lote)
                    _thLote.IsBackground = True
                    _thLote.Start()
                End If

            End If
        Catch ta As ThreadAbortException
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub InicializacaoCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InicializacaoCheckBox.CheckedChanged
        Try
            ' Colour only; the checked state itself is what F12 and AcertaMov read.
            If InicializacaoCheckBox.Checked Then
                InicializacaoCheckBox.ForeColor = Color.Red
            Else
                InicializacaoCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The thread to abort is chosen from the radio and checkbox states now, not from which worker
    ''' was started. Changing the options after starting a run therefore points the abort at a
    ''' different field, possibly an idle one. An aborted worker still runs its Finally block, which
    ''' shows the closing message and re-enables F12 through Mensagem.
    ''' </summary>
    Private Sub PararButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PararButton.Click
        Try
            If ProdutoRadioButton.Checked Then
                If ZeraCheckBox.Checked Then
                    If MessageBox.Show("Cancelar Inicialização de Estoque ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        Exit Sub
                    End If
                    If _thZera.IsAlive Then
                        _thZera.Abort()
                    End If
                Else
                    If MessageBox.Show("Cancelar Conciliação de Produtos ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        Exit Sub
                    End If
                    If _thAcerto.IsAlive Then
                        _thAcerto.Abort()
                    End If

                End If

            Else

                If MessageBox.Show("Cancelar Conciliação de Lotes ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    Exit Sub
                End If
                If _thLote.IsAlive Then
                    _thLote.Abort()
                End If

            End If

            ' Label and button are reset here too, because a thread that had already ended or
            ' never started would not reset them.
            InfoLabel.Text = "Sistema Parado."
            If Not F12Button.Enabled Then
                F12Button.Enabled = True
            End If
        Catch ta As ThreadAbortException
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PararButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ZeraCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZeraCheckBox.CheckedChanged
        Try
            ' Zeroing disables initialization and the date, because ZeraEstoque uses the billing
            ' date instead. It also enables the controlled-products choice, which only ZeraEstoque
            ' reads. Turning zeroing off reverses all three.
            If ZeraCheckBox.Checked Then
                InicializacaoCheckBox.Enabled = False
                DataMaskedTextBox.Enabled = False
                ControleCheckBox.Enabled = True
            Else
                InicializacaoCheckBox.Enabled = True
                DataMaskedTextBox.Enabled = True
                ControleCheckBox.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ZeraCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Runs on _thAcerto. Selects products with movements since the typed date and replays each
    ''' product's movements in date order to rebuild QTD_ESTOQUE_ANTERIOR and QTD_ESTOQUE. It queues
    ''' UPDATEs for each movement and for the product's final stock, trims lots to that stock
    ''' through VerificaLote, and lists changed products in Conciliacao.txt. Queued statements are
    ''' sent every 300 movement rows and at the end, and each intermediate batch saves a resume
    ''' product code in online.ini.
    ''' </summary>
    Private Sub AcertaMov()
        Dim iDia As Integer
        Dim iPosLin As Integer

        ' dMovAnt and dMovAtu are the before and after quantities written to the current movement
        ' row. dAtuAnt is the running balance carried from row to row within one product, and it
        ' ends as that product's new stock.
        Dim dMovAnt As Decimal
        Dim dMovAtu As Decimal
        Dim dAtuAnt As Decimal

        Dim dtProduto As New DataTable
        Dim dtMovimentacao As New DataTable
        Dim dtPrdEstoque As New DataTable

        ' Product code of the last row processed. A row whose code differs starts a new product,
        ' and the running balance is then reseeded from that row's QTD_ESTOQUE_ANTERIOR instead of
        ' carried over.
        Dim sCodProduto As String = New String("")
        Dim sDtaIniAux As String = New String("")
        Dim sDtaFimAux As String = New String("")
        Dim sDtaDIA As String = New String("")
        Dim sDtaDI As String = New String("")
        Dim sCodProdutoAux As String = New String("")
        Dim sSQL As String = New String("")

        Dim row As DataRow()
        Dim rowAnt As DataRow()
        Dim oSB As New StringBuilder
        Dim oSBAcerto As New StringBuilder
        Dim sTypeControle As String = New String("")
        Dim oComando As New Conexao.GenericCommand
        Dim _oServer As Util.Server

        Dim oAdo As New ADOSeven.GenericSql

        Dim iPos As Integer = -1

        ' True for a fresh run. It is set to False when the user chooses to continue a saved run,
        ' and the existing Conciliacao.txt is then appended to instead of deleted.
        Dim bSuccess As Boolean
        ' Rows handled since the last flush; it is reset to 0 after each flush of 300 rows.
        Dim iControle As Integer = 0
        Dim oSW As StreamWriter = Nothing

        Try
            Dim oData As New Auxiliares.Data
            bSuccess = True
            'Verifica Conexao 
            Mensagem("Verificando Conexão!", False, False, MessageBoxIcon.None)
            ' Connects the shared GenericConnection. If this fails nothing runs, and only the
            ' Finally block's closing message and occurrence log take effect.
            If ProPublicas.VerDadosInicial(Me, _oServer, Conexao.GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, True, False, False, Auxiliares.Auxiliar.TipoConexao.TorlaFen, False) Then

                ' Start of the typed day, used as the lower bound of both queries. The variable is
                ' later overwritten with each product's first movement day, and the Finally block
                ' logs whatever value it holds by then.
                sDtaIniAux = oData.CToS(Me.DataMaskedTextBox.Text) & " 00:00:00"
                If Trim(CodigoTextBox.Text) = String.Empty Then
                    ' A resume point is looked up only for all-product runs. VarIni in read mode
                    ' fills sCodProdutoAux with the code saved at the last flush, or leaves it
                    ' empty.
                    Publicas.objINI.VarIni("Conciliacao", "Produto", sCodProdutoAux, CurDir() & "\online.ini", "R")
                End If

                If sCodProdutoAux <> String.Empty Then
                    ' Yes is the default. Yes keeps the saved code, which narrows both queries to
                    ' that code and every later one; No discards it, and the run starts from the
                    ' first product.
                    If MessageBox.Show("Continuar Conciliação ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                        sCodProdutoAux = String.Empty
                    Else
                        bSuccess = False
                    End If
                End If


                ' Nothing means no product selection. The filter in the product loop applies only
                ' after ForcaInventario replaces this with a table of selected codes.
                dtPrdEstoque = Nothing

                oComando.Connection = Conexao.GenericCommand.GenericConnection

                Mensagem("Selecionando Produtos!", False, False, MessageBoxIcon.None)

                ' Initialization first records an inventory from the previous day's snapshot. It
                ' then returns, through dtPrdEstoque, the product codes it included.
                If InicializacaoCheckBox.Checked Then 'Inicialização de Estoque
                    'Força Inventario
                    ForcaInventario(oComando, oAdo, dtPrdEstoque)
                End If

                ' Product list: distinct products with a movement on or after the start, excluding
                ' FLG_MOVIMENTACAO 'N', whose stock row is active ('A'). QTA_ESTOQUE is the stock
                ' before the run and is later compared with the recomputed balance. Ordering by
                ' technical description sets the processing order, the progress counter and the
                ' order of the critique lines.
                oComando.CommandText = " SELECT " & vbCrLf &
                                       " DISTINCT TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " &
                                       " PB.DSC_PRODUTO, " & vbCrLf &
                                       " CASE WHEN ISNULL(PB.DSC_TECNICO,'') = '' THEN PB.DSC_PRODUTO ELSE PB.DSC_TECNICO END AS DSC_TECNICO, " & vbCrLf &
                                       " PB.COD_LINHA_PRODUTO, " & vbCrLf &
                                       " LP.DSC_LINHA_PRODUTO, " & vbCrLf &
                                       " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE " & vbCrLf &
                                       " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " &
                                       " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " &
                                       " PE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " &
                                       " PE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " &
                                       " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbCrLf &
                                       " PB.COD_PRODUTO = PE.COD_PRODUTO " & vbCrLf &
                                       " LEFT OUTER JOIN TB_LINHA_PRODUTO LP (NOLOCK) ON " & vbCrLf &
                                       " LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO " & vbCrLf &
                                       " WHERE  TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= '" & sDtaIniAux & "' AND " & vbCrLf &
                                       " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO <> 'N' AND " & vbCrLf &
                                       " ISNULL(PE.STATUS_PRODUTO,'') = 'A' " & vbCrLf


                If Not ZeraCheckBox.Checked AndAlso Trim(CodigoTextBox.Text) = String.Empty Then

                    ' Applied only to all-product runs. sTypeControle records the choice as C, T
                    ' or N for the occurrence log and stays empty otherwise.
                    Select Case _dlResult
                        Case DialogResult.Cancel
                            oComando.CommandText &= " AND ISNULL(PE.FLAG_CONTROLE,'N') = 'S' " & vbCrLf
                            sTypeControle = "C"
                        Case DialogResult.No
                            sTypeControle = "T"
                        Case DialogResult.Yes
                            'Não Controla
                            oComando.CommandText &= " AND ISNULL(PE.FLAG_CONTROLE,'N') = 'N' " & vbCrLf
                            sTypeControle = "N"
                    End Select

                End If

                ' The same store filter is appended to both queries. In multi-store mode the store
                ' picked on load also becomes ProPublicas.sCodLoja, which the TB_PRODUTO_ESTOQUE
                ' update and VerificaLote use later.
                If ProPublicas.bMultiloja Then
                    oComando.CommandText &= " AND TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & _frmLoja.arrCodLojas(0) & "' " & vbCrLf
                    ProPublicas.sCodLoja = _frmLoja.arrCodLojas(0)
                Else
                    oComando.CommandText &= " AND TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & ProPublicas.sCodLoja & "' " & vbCrLf
                    ProPublicas.sCodLoja = ProPublicas.sCodLoja
                End If

                ' A typed code selects exactly that product. Otherwise a resume code keeps that
                ' product and every later code in string order. Single quotes are doubled so the
                ' code stays inside the SQL literal.
                If CodigoTextBox.Text.Trim <> String.Empty Then
                    oComando.CommandText &= " AND TB_ITENS_MOVIMENTACAO.COD_PRODUTO = '" & CodigoTextBox.Text.Trim.Replace("'", "''") & "' " & vbCrLf
                ElseIf sCodProdutoAux <> String.Empty Then
                    oComando.CommandText &= " AND TB_ITENS_MOVIMENTACAO.COD_PRODUTO >= '" & sCodProdutoAux.Trim.Replace("'", "''") & "' " & vbCrLf
                End If

                oComando.CommandText &= " ORDER BY CASE WHEN ISNULL(PB.DSC_TECNICO,'') = '' THEN PB.DSC_PRODUTO ELSE PB.DSC_TECNICO END "

                If oAdo.GenericReadSql(dtProduto, oComando, "Produto", Nothing, True) Then
                    If dtProduto.Rows.Count > 0 Then

                        ' Movement rows in the same window, one per movement line. When the
                        ' matching sale has STS_DEVOLUCAO 'D', or the line has status 'D',
                        ' FLG_OPERACAO is reported as 'E' and the status as 'D', so these rows are
                        ' replayed as entries. ISNULL gives QTA_EMBALAGEM a default of 1 and
                        ' QTD_EMBALAGEM a default of 0; this decides which multiplier 'R' rows
                        ' use.
                        oComando.CommandText = " SELECT  " & vbCrLf &
                                               " ISNULL(TB_ITENS_MOVIMENTACAO.COD_PRODUTO,'') AS COD_PRODUTO, " & vbCrLf &
                                               " ISNULL(TB_ITENS_MOVIMENTACAO.DSC_PRODUTO,'') AS DSC_PRODUTO, " & vbCrLf &
                                               " CASE WHEN ISNULL(TB_PRODUTO_BASICO.DSC_TECNICO,'') = '' THEN TB_PRODUTO_BASICO.DSC_PRODUTO ELSE TB_PRODUTO_BASICO.DSC_TECNICO END AS DSC_TECNICO, " & vbCrLf &
                                               " ISNULL(TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO,'') AS DSC_LINHA_PRODUTO, " & vbCrLf &
                                               " ISNULL(NRO_MOVIMENTACAO,'') AS NRO_MOVIMENTACAO, " & vbCrLf &
                                               " DTA_MOVIMENTACAO, " & vbCrLf &
                                               " ISNULL(QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR, " & vbCrLf &
                                               " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO,  " & vbCrLf &
                                               " ISNULL(QTD_ESTOQUE,0) AS QTD_ESTOQUE , " & vbCrLf &
                                               " ISNULL(FLG_MOVIMENTACAO,'') AS FLG_MOVIMENTACAO, " & vbCrLf &
                                               " CASE WHEN ISNULL(TB_VENDAS.STS_DEVOLUCAO,'') = 'D' OR ISNULL(STS_ITEM_MOVIMENTACAO,'') = 'D' THEN 'E' ELSE ISNULL(FLG_OPERACAO,'') END AS FLG_OPERACAO, " & vbCrLf &
                                               " ISNULL(FLG_PRIMEIRO,'N') AS FLG_PRIMEIRO, " & vbCrLf &
                                               " CASE WHEN ISNULL(TB_VENDAS.STS_DEVOLUCAO,'') = 'D' OR ISNULL(STS_ITEM_MOVIMENTACAO,'') = 'D' THEN 'D' ELSE ISNULL(STS_ITEM_MOVIMENTACAO,'') END AS STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                                               " ISNULL(QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf &
                                               " ISNULL(QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf &
                                               " ISNULL(QTD_EMBALAGEM,0) AS QTD_EMBALAGEM, " & vbCrLf &
                                               " ISNULL(IDE_SEQFIS,1) AS IDE_SEQFIS, " & vbCrLf &
                                               " ISNULL(TB_ITENS_MOVIMENTACAO.COD_LOJA,'') AS COD_LOJA " & vbCrLf &
                                               " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                                               " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) ON " & vbCrLf &
                                               " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO" & vbCrLf &
                                               " LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK) ON " & vbCrLf &
                                               " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbCrLf &
                                               " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK)ON  " & vbCrLf &
                                               " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf &
                                               " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA  " & vbCrLf &
                                               " LEFT OUTER JOIN TB_VENDAS (NOLOCK) ON " & vbCrLf &
                                               " TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf &
                                               " TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf &
                                               " TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf &
                                               " WHERE " & vbCrLf &
                                               " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= '" & sDtaIniAux & "' AND " & vbCrLf &
                                               " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO <> 'N' AND " & vbCrLf &
                                               " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS >= 0 " & vbCrLf

                        ' Must mirror the product-list filter so that every listed product finds
                        ' its movements here. No (all products) adds no condition.
                        If Not ZeraCheckBox.Checked AndAlso Trim(CodigoTextBox.Text) = String.Empty Then
                            Select Case _dlResult
                                Case DialogResult.No
                                    'Não Acerta
                                Case DialogResult.Cancel
                                    oComando.CommandText &= " AND ISNULL(TB_PRODUTO_ESTOQUE.FLAG_CONTROLE,'N') = 'S' " & vbCrLf
                                Case DialogResult.Yes
                                    oComando.CommandText &= " AND ISNULL(TB_PRODUTO_ESTOQUE.FLAG_CONTROLE,'N') = 'N' " & vbCrLf
                            End Select
                        End If

                        If ProPublicas.bMultiloja Then
                            oComando.CommandText &= " AND TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & _frmLoja.arrCodLojas(0) & "' " & vbCrLf
                            ProPublicas.sCodLoja = _frmLoja.arrCodLojas(0)
                        Else
                            oComando.CommandText &= " AND TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & ProPublicas.sCodLoja & "' " & vbCrLf
                            ProPublicas.sCodLoja = ProPublicas.sCodLoja
                        End If

                        If Trim(CodigoTextBox.Text) <> String.Empty Then
                            oComando.CommandText &= " AND TB_ITENS_MOVIMENTACAO.COD_PRODUTO = '" & Trim(CodigoTextBox.Text).Replace("'", "''") & "' "
                        ElseIf sCodProdutoAux <> String.Empty Then
                            oComando.CommandText &= " AND TB_ITENS_MOVIMENTACAO.COD_PRODUTO >= '" & Trim(sCodProdutoAux).Replace("'", "''") & "' "
                        End If

                        ' Product, date and fiscal sequence order, on which the running balance
                        ' depends. The per-day Select below re-sorts each day's rows by
                        ' FLG_PRIMEIRO.
                        oComando.CommandText &= " ORDER BY  TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " &
                                                " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " &
                                                " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS " & vbCrLf

                        If oAdo.GenericReadSql(dtMovimentacao, oComando, "Produto", Nothing, True) Then
                            If dtMovimentacao.Rows.Count > 0 Then

                                oComando.CommandText = String.Empty
                                ' The culture is switched with "A" before the loop and back with
                                ' "V" after it. The decimal-to-text conversions in the UPDATEs run
                                ' between the two calls, and each still replaces commas with dots.
                                oData.CultureChange("A")

                                For iPosLin = 0 To dtProduto.Rows.Count - 1 'Laço com Linha do Produto
                                    'Verifica se está selecionado.
                                    If dtPrdEstoque IsNot Nothing AndAlso dtPrdEstoque.Rows.Count > 0 Then
                                        ' A non-empty selection from initialization skips every
                                        ' product not in it: no movement rows, no stock update and
                                        ' no lot check. An empty selection table counts as no
                                        ' selection, so every listed product is then reconciled.
                                        rowAnt = dtPrdEstoque.Select("COD_PRODUTO = '" & dtProduto.Rows(iPosLin)("COD_PRODUTO").ToString() & "'")
                                        If rowAnt Is Nothing OrElse rowAnt.Count < 1 Then
                                            Continue For
                                        End If
                                    End If

                                    'Verifica Data Referente Movimentação
                                    row = dtMovimentacao.Select("COD_PRODUTO = '" & dtProduto.Rows(iPosLin)("COD_PRODUTO").ToString() & "'", "DTA_MOVIMENTACAO")
                                    ' This product's movements sorted by date give the first and
                                    ' last movement days that bound the day loop. The fallback,
                                    ' used when there are no rows, runs from the typed date to the
                                    ' billing date.
                                    If row.Length > 0 Then
                                        sDtaIniAux = oData.DToS(CDate(row(0)("DTA_MOVIMENTACAO"))) & " 00:00:00"
                                        sDtaFimAux = oData.DToS(CDate(row(row.Length - 1)("DTA_MOVIMENTACAO"))) & " 00:00:00"
                                    Else
                                        sDtaIniAux = oData.CToS(Me.DataMaskedTextBox.Text) & " 00:00:00"
                                        sDtaFimAux = oData.DToS(CDate(Publicas.drEmpresa("DTA_FATURAMENTO")))
                                    End If

                                    'Calcula Quantidade de Dias
                                    iDia = DateDiff(DateInterval.Day, oData.SToD(sDtaIniAux), oData.SToD(sDtaFimAux), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1

                                    ' The day count is inclusive: a first movement on day 10 and a
                                    ' last on day 12 give 2 + 1 = 3 passes. A count of 0 becomes a
                                    ' single pass.
                                    If iDia = 0 Then iDia = 1

                                    For iPos = 0 To iDia - 1 'Laço por Dia
                                        ' sDtaDI is the day being processed and sDtaDIA the next
                                        ' day, both in the year-month-day digit layout that the
                                        ' substrings below rely on.
                                        sDtaDI = oData.DToS(oData.SToD(sDtaIniAux).AddDays(iPos))
                                        sDtaDIA = oData.DToS(oData.SToD(sDtaDI).AddDays(1))

                                        ' Rebuilt as month/day/year, with the month converted to a
                                        ' number to drop a leading zero, for the #...# date
                                        ' literals of DataTable.Select. Those literals are read in
                                        ' invariant, month-first order.
                                        sDtaDI = (Convert.ToInt32(sDtaDI.Substring(4, 2))) & "/" & sDtaDI.Substring(6, 2) & "/" & sDtaDI.Substring(0, 4)
                                        sDtaDIA = (Convert.ToInt32(sDtaDIA.Substring(4, 2))) & "/" & sDtaDIA.Substring(6, 2) & "/" & sDtaDIA.Substring(0, 4)

                                        row = Nothing
                                        'Filtra Somente Por Produto e Data
                                        sSQL = "DTA_MOVIMENTACAO >= #" & sDtaDI & "# AND " &
                                               "DTA_MOVIMENTACAO < #" & sDtaDIA & "# AND " &
                                               "COD_PRODUTO = '" & dtProduto.Rows(iPosLin)("COD_PRODUTO").ToString() & "' "

                                        ' The half-open range, from the start of the day up to the
                                        ' start of the next day, picks this product's rows for one
                                        ' day. Sorting FLG_PRIMEIRO descending puts 'S' rows ahead
                                        ' of 'N' rows within the day.
                                        row = dtMovimentacao.Select(sSQL, "FLG_PRIMEIRO DESC") 'Filtra Datas

                                        If row IsNot Nothing Then

                                            For II As Integer = 0 To row.Length - 1 'Laço por DataMovimento

                                                dMovAnt = 0
                                                dMovAtu = 0
                                                ' Counted for every row before the flush test, so
                                                ' flushes happen on every 300th row regardless of
                                                ' product boundaries.
                                                iControle += 1
                                                Dim row2 As DataRow = row(II)
                                                '*****************************
                                                Mensagem("Dia " & oData.SToC(sDtaIniAux) & vbCrLf & _
                                                         row2("COD_PRODUTO").ToString() & " - " & Publicas.objSTR.PadR(row2("DSC_TECNICO").ToString(), 25, " ").Trim() & " (" & iPosLin & " de " & dtProduto.Rows.Count & ")", False, False, MessageBoxIcon.None)

                                                ' Same product as the previous row, so the running
                                                ' balance continues. The Else branch handles a
                                                ' product's first row and differs only in seeding
                                                ' dAtuAnt first, so the two branches must be changed
                                                ' together. Each row's UPDATE matches every key
                                                ' column, including the exact timestamp from DToST,
                                                ' and writes decimals with dots.
                                                If sCodProduto = row2("COD_PRODUTO").ToString() Then
                                                    '**********************************************************

                                                    If row2("FLG_MOVIMENTACAO").ToString().ToUpper() = "R" Then

                                                        ' 'R' rows add QTD_PEDIDO times QTD_EMBALAGEM when
                                                        ' that is positive, and times QTA_EMBALAGEM
                                                        ' otherwise. Example: 3 ordered with QTD_EMBALAGEM 0
                                                        ' and QTA_EMBALAGEM 12 adds 36.
                                                        If row2("QTD_ESTOQUE_ANTERIOR") Is DBNull.Value Then
                                                            dMovAnt = row2("QTD_ESTOQUE")
                                                            If row2("QTD_EMBALAGEM") > 0 Then
                                                                dMovAtu = (row2("QTD_PEDIDO") * row2("QTD_EMBALAGEM")) + dMovAnt
                                                            Else
                                                                dMovAtu = (row2("QTD_PEDIDO") * row2("qta_embalagem")) + dMovAnt
                                                            End If
                                                        Else
                                                            dMovAnt = row2("QTD_ESTOQUE_ANTERIOR")
                                                            If row2("QTD_EMBALAGEM") > 0 Then
                                                                dMovAtu = (row2("QTD_PEDIDO") * row2("QTD_EMBALAGEM")) + dMovAnt
                                                            Else
                                                                dMovAtu = (row2("QTD_PEDIDO") * row2("qta_embalagem")) + dMovAnt
                                                            End If
                                                        End If

                                                        Dim dEmb As Decimal = 0
                                                        If row2("QTD_EMBALAGEM") > 0 Then
                                                            dEmb = row2("QTD_PEDIDO") * row2("QTD_EMBALAGEM")
                                                        Else
                                                            dEmb = row2("QTD_PEDIDO") * row2("QTA_EMBALAGEM")
                                                        End If

                                                        ' Either side of this test ends with before =
                                                        ' running balance and after = balance + quantity,
                                                        ' because equality already implies that the recorded
                                                        ' before value equals dAtuAnt. Example: balance 10,
                                                        ' recorded before 8 and quantity 36 fail the test,
                                                        ' so the row is rewritten as 10 → 46 and 46 becomes
                                                        ' the balance.
                                                        If dMovAtu = dAtuAnt + dEmb Then
                                                            dAtuAnt = dMovAtu
                                                        Else
                                                            dMovAnt = dAtuAnt

                                                            If row2("QTD_EMBALAGEM") > 0 Then
                                                                dMovAtu = dAtuAnt + (row2("QTD_PEDIDO") * row2("QTD_EMBALAGEM"))
                                                            Else
                                                                dMovAtu = dAtuAnt + (row2("QTD_PEDIDO") * row2("QTA_EMBALAGEM"))
                                                            End If
                                                            dAtuAnt = dMovAtu
                                                        End If

                                                    Else

                                                        ' Entries that are not cancelled add QTD_PEDIDO with
                                                        ' no packaging multiplier. They reach the same
                                                        ' result: before = balance, after = balance +
                                                        ' quantity.
                                                        If row2("FLG_OPERACAO").ToString().ToUpper() = "E" AndAlso Not row2("STS_ITEM_MOVIMENTACAO").ToString().ToUpper() = "C" Then

                                                            dMovAnt = row2("QTD_ESTOQUE_ANTERIOR")
                                                            dMovAtu = row2("QTD_PEDIDO") + dMovAnt
                                                            If dMovAtu = dAtuAnt + row2("QTD_PEDIDO") Then 'Se produto estive estoque
                                                                dAtuAnt = dMovAtu
                                                            Else
                                                                dMovAnt = dAtuAnt
                                                                dMovAtu = dAtuAnt + row2("QTD_PEDIDO")
                                                                dAtuAnt = dMovAtu
                                                            End If

                                                        Else

                                                            ' Cancelled lines (status 'C') leave the running
                                                            ' balance alone. 'V' rows are written with before
                                                            ' and after both equal to their recorded
                                                            ' QTD_ESTOQUE_ANTERIOR. Other cancelled rows keep
                                                            ' the zeros set at the top of the row loop and are
                                                            ' written as 0 → 0.
                                                            If (row2("FLG_OPERACAO").ToString().ToUpper() = "S" AndAlso row2("STS_ITEM_MOVIMENTACAO").ToString().ToUpper() = "C") OrElse
                                                               (row2("FLG_OPERACAO").ToString().ToUpper() = "E" AndAlso row2("STS_ITEM_MOVIMENTACAO").ToString().ToUpper() = "C") Then

                                                                If row2("FLG_MOVIMENTACAO").ToString().ToUpper() = "V" Then
                                                                    dMovAnt = row2("QTD_ESTOQUE_ANTERIOR")
                                                                    dMovAtu = row2("QTD_ESTOQUE_ANTERIOR")
                                                                End If
                                                            Else


                                                                ' Exits subtract QTD_PEDIDO, so the row becomes
                                                                ' balance → balance − quantity. Example: balance 20
                                                                ' and 5 out give 20 → 15, and 15 carries on.
                                                                If row2("FLG_OPERACAO").ToString().ToUpper() = "S" Then
                                                                    dMovAnt = row2("QTD_ESTOQUE_ANTERIOR")
                                                                    dMovAtu = dMovAnt - row2("QTD_PEDIDO")

                                                                    If dMovAtu = dAtuAnt - row2("QTD_PEDIDO") Then
                                                                        dAtuAnt = dMovAtu
                                                                    Else
                                                                        dMovAnt = dAtuAnt
                                                                        dMovAtu = dAtuAnt - row2("QTD_PEDIDO")
                                                                        dAtuAnt = dMovAtu
                                                                    End If

                                                                ElseIf row2("FLG_OPERACAO").ToString().ToUpper() = "A" Then
                                                                    ' Adjustments carry the counted level in QTD_PEDIDO.
                                                                    ' Before becomes the running balance, while after
                                                                    ' and the new balance become QTD_PEDIDO. Example:
                                                                    ' balance 40 and QTD_PEDIDO 35 write 40 → 35.
                                                                    dMovAnt = row2("QTD_ESTOQUE_ANTERIOR")
                                                                    dMovAtu = row2("QTD_ESTOQUE")
                                                                    If dMovAnt = dAtuAnt Then
                                                                        dAtuAnt = row2("QTD_PEDIDO")
                                                                        dMovAtu = row2("QTD_PEDIDO")
                                                                    Else
                                                                        dMovAnt = dAtuAnt
                                                                        dMovAtu = row2("QTD_PEDIDO")
                                                                        dAtuAnt = dMovAtu
                                                                    End If
                                                                ElseIf row2("FLG_OPERACAO").ToString().ToUpper() = "P" Then
                                                                    ' 'P' rows leave the balance unchanged. Any other
                                                                    ' FLG_OPERACAO reaching this chain keeps dMovAnt and
                                                                    ' dMovAtu at zero and is written as 0 → 0.
                                                                    dMovAnt = dAtuAnt
                                                                    dMovAtu = dAtuAnt
                                                                End If
                                                            End If
                                                        End If
                                                    End If ' If FLG_MOVIMENTACAO = R

                                                    '***************************************************************************************************************************************
                                                    oSB.AppendLine(" UPDATE TB_ITENS_MOVIMENTACAO SET " &
                                                                   vbCrLf & " QTD_ESTOQUE_ANTERIOR = " & dMovAnt.ToString().Replace(",", ".") & ", " &
                                                                   vbCrLf & " QTD_ESTOQUE = " & dMovAtu.ToString().Replace(",", ".") &
                                                                   vbCrLf & " WHERE " &
                                                                   " COD_PRODUTO = '" & row2("COD_PRODUTO").ToString() & "' AND " &
                                                                   " FLG_MOVIMENTACAO = '" & row2("FLG_MOVIMENTACAO") & "' AND " &
                                                                   " NRO_MOVIMENTACAO = '" & row2("NRO_MOVIMENTACAO") & "' AND " &
                                                                   " IDE_SEQFIS = " & row2("IDE_SEQFIS") & " AND " &
                                                                   vbCrLf & " COD_LOJA = '" & row2("COD_LOJA") & "' AND " &
                                                                   vbCrLf & " FLG_OPERACAO = '" & row2("FLG_OPERACAO") & "' AND " &
                                                                   vbCrLf & " DTA_MOVIMENTACAO = '" & oData.DToST(CDate(row2("DTA_MOVIMENTACAO")), False) & "'" &
                                                                   vbCrLf)

                                                    '***************************************************************************************************************************************
                                                Else
                                                    ' A product's first row seeds the balance from its
                                                    ' own recorded QTD_ESTOQUE_ANTERIOR. The replay
                                                    ' therefore trusts the stock recorded just before
                                                    ' the first movement in the window and recomputes
                                                    ' every row after it.
                                                    sCodProduto = row2("COD_PRODUTO").ToString()
                                                    dMovAtu = Decimal.Zero
                                                    dMovAnt = Decimal.Zero
                                                    dAtuAnt = row2("QTD_ESTOQUE_ANTERIOR")

                                                    If row2("FLG_MOVIMENTACAO").ToString().ToUpper() = "R" Then

                                                        If row2("QTD_ESTOQUE_ANTERIOR") Is DBNull.Value Then
                                                            dMovAnt = row2("QTD_ESTOQUE")
                                                            If row2("QTD_EMBALAGEM") > 0 Then
                                                                dMovAtu = (row2("QTD_PEDIDO") * row2("QTD_EMBALAGEM")) + dMovAnt
                                                            Else
                                                                dMovAtu = (row2("QTD_PEDIDO") * row2("QTA_EMBALAGEM")) + dMovAnt
                                                            End If
                                                        Else
                                                            dMovAnt = row2("QTD_ESTOQUE_ANTERIOR")
                                                            If row2("QTD_EMBALAGEM") > 0 Then
                                                                dMovAtu = (row2("QTD_PEDIDO") * row2("QTD_EMBALAGEM")) + dMovAnt
                                                            Else
                                                                dMovAtu = (row2("QTD_PEDIDO") * row2("QTA_EMBALAGEM")) + dMovAnt
                                                            End If
                                                        End If

                                                        Dim dEmb As Decimal = 0
                                                        If row2("QTD_EMBALAGEM") > 0 Then
                                                            dEmb = row2("QTD_PEDIDO") * row2("QTD_EMBALAGEM")
                                                        Else
                                                            dEmb = row2("QTD_PEDIDO") * row2("QTA_EMBALAGEM")
                                                        End If

                                                        If dMovAtu = dAtuAnt + dEmb Then
                                                            dAtuAnt = dMovAtu
                                                        Else
                                                            dMovAnt = dAtuAnt
                                                            If row2("QTD_EMBALAGEM") > 0 Then
                                                                dMovAtu = dAtuAnt + (row2("QTD_PEDIDO") * row2("QTD_EMBALAGEM"))
                                                            Else
                                                                dMovAtu = dAtuAnt + (row2("QTD_PEDIDO") * row2("QTA_EMBALAGEM"))
                                                            End If
                                                            dAtuAnt = dMovAtu
                                                        End If


                                                    Else

                                                        If row2("FLG_OPERACAO").ToString().ToUpper() = "E" AndAlso Not row2("STS_ITEM_MOVIMENTACAO").ToString().ToUpper() = "C" Then

                                                            dMovAnt = row2("QTD_ESTOQUE_ANTERIOR")

                                                            dMovAtu = row2("QTD_PEDIDO") + dMovAnt
                                                            If dMovAtu = dAtuAnt + row2("QTD_PEDIDO") Then 'Se produto estive estoque
                                                                dAtuAnt = dMovAtu
                                                            Else
                                                                dMovAnt = dAtuAnt
                                                                dMovAtu = dAtuAnt + row2("QTD_PEDIDO")
                                                                dAtuAnt = dMovAtu
                                                            End If

                                                        Else

                                                            If (row2("FLG_OPERACAO").ToString().ToUpper() = "S" AndAlso row2("STS_ITEM_MOVIMENTACAO").ToString().ToUpper() = "C") OrElse
                                                               (row2("FLG_OPERACAO").ToString().ToUpper() = "E" AndAlso row2("STS_ITEM_MOVIMENTACAO").ToString().ToUpper() = "C") Then

                                                                If row2("FLG_MOVIMENTACAO").ToString().ToUpper() = "V" Then
                                                                    dMovAnt = row2("QTD_ESTOQUE_ANTERIOR")
                                                                    dMovAtu = row2("QTD_ESTOQUE_ANTERIOR")
                                                                End If
                                                            Else


                                                                If row2("FLG_OPERACAO").ToString().ToUpper() = "S" Then
                                                                    dMovAnt = row2("QTD_ESTOQUE_ANTERIOR")
                                                                    dMovAtu = dMovAnt - row2("QTD_PEDIDO")

                                                                    If dMovAtu = dAtuAnt - row2("QTD_PEDIDO") Then
                                                                        dAtuAnt = dMovAtu
                                                                    Else
                                                                        dMovAnt = dAtuAnt
                                                                        dMovAtu = dAtuAnt - row2("QTD_PEDIDO")
                                                                        dAtuAnt = dMovAtu
                                                                    End If

                                                                ElseIf row2("FLG_OPERACAO").ToString().ToUpper() = "A" Then
                                                                    dMovAnt = row2("QTD_ESTOQUE_ANTERIOR")
                                                                    dMovAtu = row2("QTD_ESTOQUE")
                                                                    If dMovAnt = dAtuAnt Then
                                                                        dAtuAnt = row2("QTD_PEDIDO")
                                                                        dMovAtu = row2("QTD_PEDIDO")
                                                                    Else
                                                                        dMovAnt = dAtuAnt
                                                                        dMovAtu = row2("QTD_PEDIDO")
                                                                        dAtuAnt = dMovAtu
                                                                    End If
                                                                ElseIf row2("FLG_OPERACAO").ToString().ToUpper() = "P" Then
                                                                    dMovAnt = dAtuAnt
                                                                    dMovAtu = dAtuAnt
                                                                End If
                                                            End If
                                                        End If
                                                    End If ' If FLG_MOVIMENTACAO = R

                                                    '***************************************************************************************************************************************
                                                    oSB.AppendLine(" UPDATE TB_ITENS_MOVIMENTACAO SET " &
                                                                   vbCrLf & " QTD_ESTOQUE_ANTERIOR = " & dMovAnt.ToString().Replace(",", ".") & ", " &
                                                                   vbCrLf & " QTD_ESTOQUE = " & dMovAtu.ToString().Replace(",", ".") &
                                                                   vbCrLf & " WHERE " &
                                                                   " COD_PRODUTO = '" & row2("COD_PRODUTO").ToString() & "' AND " &
                                                                   " FLG_MOVIMENTACAO = '" & row2("FLG_MOVIMENTACAO") & "' AND " &
                                                                   " NRO_MOVIMENTACAO = '" & row2("NRO_MOVIMENTACAO") & "'AND " &
                                                                   " IDE_SEQFIS = " & row2("IDE_SEQFIS") & " AND " &
                                                                   vbCrLf & " COD_LOJA = '" & row2("COD_LOJA") & "'AND " &
                                                                   vbCrLf & " FLG_OPERACAO = '" & row2("FLG_OPERACAO").ToString() & "' AND " &
                                                                   vbCrLf & " DTA_MOVIMENTACAO = '" & oData.DToST(CDate(row2("DTA_MOVIMENTACAO")), False) & "'" &
                                                                   vbCrLf)

                                                    '***************************************************************************************************************************************
                                                End If
                                                row2 = Nothing

                                                ' Every 300 rows the queued UPDATEs are executed,
                                                ' covering movement rows plus the stock updates of
                                                ' products already finished. A failed batch stops
                                                ' the whole run with an error. Statements executed
                                                ' before the failure stay applied, and later rows
                                                ' are not processed.
                                                If iControle > 0 AndAlso iControle Mod 300 = 0 Then
                                                    oComando.CommandText = oSB.ToString()
                                                    If oComando.CommandText <> String.Empty Then 'Gravar Movimentação do Produto
                                                        If Not oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                                            Throw New Exception("Conciliação do Produto " & sCodProduto & " Não Efetuada, Entre em Contato com Seu Suporte !")
                                                        End If
                                                    End If
                                                    oSB.Clear()
                                                    iControle = 0
                                                    oComando.CommandText = String.Empty
                                                    ' Resume point is the product of the current row. A
                                                    ' resumed run filters with >= on this code, so this
                                                    ' product is replayed again from its first row in
                                                    ' the window.
                                                    sCodProdutoAux = row(II)("COD_PRODUTO").ToString()
                                                    Publicas.objINI.VarIni("Conciliacao", "Produto", sCodProdutoAux, CurDir() & "\online.ini", "W")
                                                End If

                                            Next II 'Datas de Movimentação
                                        End If

                                    Next 'Datas dentro de Linha Produto
                                    ' Queued after all days of the product. The final balance
                                    ' becomes both QTA_ESTOQUE and QTD_CONCILIACAO, and
                                    ' FLG_CONCILIACAO is set to 'S'. The statement runs with the
                                    ' next flush, not immediately.
                                    oSB.AppendLine("UPDATE TB_PRODUTO_ESTOQUE SET " &
                                           vbCrLf & " QTA_ESTOQUE = " & dAtuAnt.ToString().Replace(",", ".") & ", " &
                                           vbCrLf & " QTD_CONCILIACAO = " & dAtuAnt.ToString().Replace(",", ".") & ", " &
                                           vbCrLf & " FLG_CONCILIACAO = 'S' , " &
                                           vbCrLf & " DTA_ULT_ALTERACAO = GETDATE() " &
                                           vbCrLf & " WHERE " &
                                           vbCrLf & " COD_PRODUTO = '" & dtProduto.Rows(iPosLin)("COD_PRODUTO").ToString() & "' AND " &
                                           vbCrLf & " COD_LOJA = '" & ProPublicas.sCodLoja & "'" &
                                           vbCrLf)

                                    ' VerificaLote executes its lot updates at once, so lots are
                                    ' trimmed to the new balance before the queued stock update
                                    ' reaches the database.
                                    VerificaLote(dtProduto.Rows(iPosLin)("COD_PRODUTO").ToString(), ProPublicas.sCodLoja, dAtuAnt)

                                    If Not dAtuAnt = dtProduto.Rows(iPosLin)("QTA_ESTOQUE") Then
                                        oSBAcerto.AppendLine(Publicas.objSTR.PadR(dtProduto.Rows(iPosLin)("COD_PRODUTO"), 15, " ") &
                                           Publicas.objSTR.PadR(dtProduto.Rows(iPosLin)("DSC_TECNICO").ToString(), 50, " ") & Space(1) &
                                           Publicas.objSTR.PadR(dtProduto.Rows(iPosLin)("DSC_LINHA_PRODUTO").ToString(), 30, " ") & Space(1) &
                                           Publicas.objSTR.PadL(dAtuAnt.ToString(), 20, " ") &
                                           Space(1) & Publicas.objSTR.PadL(dtProduto.Rows(iPosLin)("QTA_ESTOQUE"), 20, " "))
                                    End If
                                Next ' Linha Produto


                                ' The culture is restored and the remaining statements are
                                ' flushed; with fewer than 300 rows this is the only write to the
                                ' database.
                                oData.CultureChange("V")
                                oComando.CommandText = oSB.ToString()

                                If oComando.CommandText <> String.Empty Then 'Gravar Movimentação do Produto
                                    If Not oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                        Throw New Exception("Conciliação do Produto " & sCodProduto & " Não Efetuada, Entre em Contato com Seu Suporte !")
                                    End If
                                End If

                                ' Only a full run clears the PRDEST key in OBDALIN.INI.
                                If Trim(CodigoTextBox.Text) = String.Empty Then
                                    Publicas.objINI.DelChave("Atualizacao", "PRDEST", CurDir() & "\OBDALIN.INI")
                                End If

                                ' The resume key is removed only after the final flush succeeds.
                                ' An error or abort before this point leaves it in place for the
                                ' next run.
                                Publicas.objINI.DelChave("Conciliacao", "Produto", CurDir() & "\Online.ini")
                                'Grava Arquivo 
                                If Not oSBAcerto.ToString().Trim() = String.Empty Then
                                    If bSuccess Then 'Se For Conciliação de Todos os Produtos, Apaga Arquivo de Critica Antigo.
                                        If File.Exists((CurDir() & "\Conciliacao.txt")) Then
                                            File.Delete((CurDir() & "\Conciliacao.txt"))
                                        End If
                                    End If

                                    ' Opened in append mode. After a fresh run has deleted the old
                                    ' file this creates a new one, while a resumed run adds to
                                    ' whatever file is there. Each block starts with the current
                                    ' date and time.
                                    oSW = New StreamWriter(New FileStream((CurDir() & "\Conciliacao.txt"), FileMode.Append), System.Text.Encoding.Default)
                                    oSW.WriteLine(_oData.DToCT(DateTime.Now))
                                    oSW.WriteLine(oSBAcerto.ToString())
                                    oSW.Close()
                                End If

                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors, including a failed batch or lot update, are shown through Mensagem because
            ' this runs off the UI thread.
            Mensagem(ex.Message, False, True, MessageBoxIcon.Error)
        Finally
            ' Always re-enables F12. It then logs the run with the initialization flag and the
            ' C/T/N choice, which is empty when no filter prompt was used.
            Mensagem("Fim da Conciliação", True, False, MessageBoxIcon.Information)
            If Not oSW Is Nothing Then oSW.Close()
            Util.Registra_Ocor("Conciliação Executada Com Inicialização " & InicializacaoCheckBox.Checked & " Tipo " & sTypeControle & "!", sDtaIniAux, ProPublicas.sCodLoja, "J", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the whole snapshot file PRDESTD.&lt;ConvData(sData, "T")&gt; from the current
    ''' directory into the table built by ConstrucaoPrdestd, reading records in PRDS1 index order.
    ''' As side effects it sets Publicas.sPathDBFE and sPathDBF to the current directory and deletes
    ''' any PRDESTD.CDX there before opening. It throws when the file is missing or cannot be
    ''' opened, and it closes the handle in Finally whenever one was opened.
    ''' </summary>
    Public Shared Function BuscaPrdEstd(sData As String) As DataTable
        Dim tbPrdestd As DataTable
        Dim oDta As New Auxiliares.Data
        Dim TmpPrd As Integer = -1

        Try
            Dim sArq As String
            Dim sDta As String

            tbPrdestd = New DataTable
            TmpPrd = -1

            Publicas.sPathDBFE = CurDir() & "\"
            Publicas.sPathDBF = CurDir() & "\"

            sDta = sData
            sArq = "PRDESTD." & oDta.ConvData(sDta, "T")

            If IO.File.Exists(Publicas.sPathDBFE & "PRDESTD.CDX") Then
                IO.File.Delete(Publicas.sPathDBFE & "PRDESTD.CDX")
            End If


            If IO.File.Exists(Publicas.sPathDBFE & sArq) Then
                ' AbreTMP returns the handle through TmpPrd; a value below zero means the open
                ' failed, which the Else branch reports.
                Conexao.ADOSeven.DBF.AbreTMP(TmpPrd, "prds", Publicas.sPathDBFE & sArq, Publicas.sPathDBF, "cd_prd;", "prds", "", False, True, False, False)
                If TmpPrd >= 0 Then
                    ' ConstrucaoPrdestd replaces the table through its ByRef parameter. Rows are
                    ' added positionally, so the field order in Rows.Add must match its column
                    ' order.
                    ConstrucaoPrdestd(tbPrdestd)
                    Conexao.ADOSeven.DBF.Index(TmpPrd, "PRDS1")

                    Conexao.ADOSeven.DBF.RFirst(TmpPrd)

                    Conexao.ADOSeven.DBF.LengthCampo(TmpPrd, "cd_prd")
                    ' Walks from the first record to EOF with RNext, adding one row per record, so
                    ' the table mirrors the file's record count.
                    While Not Conexao.ADOSeven.DBF.EOF(TmpPrd)
                        With tbPrdestd.Rows
                            .Add(Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_prd"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_endpr"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_secao"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_sittrib"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_clasfis"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_mva"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cl_abcq"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cl_abcv"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cl_rankq"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cl_rankv"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "dt_estzr"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "dt_ultcp"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "dt_ultin"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "dt_ultvd"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "gt_fis"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "hr_stamp"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "id_apres"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_demc"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_demf"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_empe"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_falta"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_est"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_estmi"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_pend"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "vl_pmu"),
                                 Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "vl_ipi"))
                        End With
                        Conexao.ADOSeven.DBF.RNext(TmpPrd)
                    End While

                Else
                    Throw New Exception("BuscaPrdestd" & vbCrLf & " Não é Possível Ler o Arquivo : " & Publicas.sPathDBFE & sArq & "!")
                End If
            Else
                Throw New Exception("BuscaPrdestd" & vbCrLf & "Arquivo Não Localizado : " & Publicas.sPathDBFE & sArq & "!")
            End If

        Catch ex As Exception
            ' Every failure, including the two thrown just above, is wrapped again, so callers see
            ' the 'Erro BuscaPrdestd' prefix on top of the inner message.
            Throw New Exception("Erro BuscaPrdestd" & vbCrLf & ex.Message)
        Finally
            If TmpPrd >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(TmpPrd)
            End If
        End Try
        Return tbPrdestd
    End Function
    ''' <summary>
    ''' Loads the snapshot of the day before sData: every record when sCdPrd is empty, or only the
    ''' matching one otherwise. When sData is the first of a month, the snapshot of sData itself is
    ''' also loaded. For products found in it, its ABC class and rank columns replace those from the
    ''' previous-day file.
    ''' </summary>
    Public Shared Function BuscaPrdEstd(sData As String, sCdPrd As String) As DataTable
        Dim tbPrdestd As DataTable
        Dim bBusca As Boolean = False
        Dim iTam As Integer
        Dim TmpPrd As Integer = -1
        Dim oDta As New Auxiliares.Data
        Dim dtPrdEstdAnterior As New DataTable

        Try
            Dim sArq As String
            Dim sDta As String
            Dim sDtaAnteiror As String
            Dim sClBaseABCT As String
            Dim sClBaseABCV As String
            Dim sClBaseABCCT As String
            Dim sClBaseABCCV As String

            Dim row As DataRow()

            tbPrdestd = New DataTable
            bBusca = False
            TmpPrd = -1

            Publicas.sPathDBFE = CurDir() & "\"
            Publicas.sPathDBF = CurDir() & "\"

            Dim oData As Date = oDta.SToD(sData)

            oData = oData.AddDays(-1)

            ' Stepping back one day changes the month only when sData is the first day of a month,
            ' so only then is the second file read.
            If oData.Month <> oDta.SToD(sData).Month Then
                dtPrdEstdAnterior = BuscaPrdEstd(sData)
            End If

            sDtaAnteiror = oDta.DToS(oDta.SToD(sData).AddDays(-1))
            sDta = sDtaAnteiror
            sArq = "PRDESTD." & oDta.ConvData(sDta, "T")

            If IO.File.Exists(Publicas.sPathDBFE & "PRDESTD.CDX") Then
                IO.File.Delete(Publicas.sPathDBFE & "PRDESTD.CDX")
            End If


            If IO.File.Exists(Publicas.sPathDBFE & sArq) Then
                Conexao.ADOSeven.DBF.AbreTMP(TmpPrd, "prds", Publicas.sPathDBFE & sArq, Publicas.sPathDBF, "cd_prd;", "prds", "", False, True, False, False)
                If TmpPrd >= 0 Then
                    ConstrucaoPrdestd(tbPrdestd)
                    Conexao.ADOSeven.DBF.Index(TmpPrd, "PRDS1")

                    Conexao.ADOSeven.DBF.RFirst(TmpPrd)

                    ' Width of cd_prd in the file, used to pad the searched code to the stored key
                    ' length before Find.
                    iTam = Conexao.ADOSeven.DBF.LengthCampo(TmpPrd, "cd_prd")
                    While Not Conexao.ADOSeven.DBF.EOF(TmpPrd)
                        With tbPrdestd.Rows
                            ' For a single product, Find positions on the matching record. If the
                            ' record is missing the loop ends with an empty table; otherwise the
                            ' one row is added and the loop exits.
                            If sCdPrd = String.Empty Then
                                bBusca = True
                            ElseIf sCdPrd <> String.Empty Then
                                bBusca = Conexao.ADOSeven.DBF.Find(TmpPrd, Publicas.objSTR.PadL(sCdPrd, iTam, ChrW(0)), True, False)
                                If Not bBusca Then Exit While
                            Else
                                bBusca = False
                            End If

                            If bBusca Then

                                ' row is assigned only when the month-start table has rows.
                                ' Otherwise it stays Nothing and the classes come from the current
                                ' record.
                                If dtPrdEstdAnterior.Rows.Count > 0 Then
                                    row = dtPrdEstdAnterior.Select("cd_prd = '" & Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_prd") & "'")
                                End If


                                If Not row Is Nothing AndAlso row.Length > 0 Then
                                    'Título
                                    sClBaseABCT = CStr(row(0)("cl_abcq"))
                                    sClBaseABCV = CStr(row(0)("cl_abcv"))
                                    'Corpo/Centro
                                    sClBaseABCCT = CStr(row(0)("cl_rankq"))
                                    sClBaseABCCV = CStr(row(0)("cl_rankv"))
                                Else
                                    'Título
                                    sClBaseABCT = Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cl_abcq")
                                    sClBaseABCV = Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cl_abcv")
                                    'Corpo/Centro
                                    sClBaseABCCT = Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cl_rankq")
                                    sClBaseABCCV = Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cl_rankv")
                                End If

                                .Add(Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_prd"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_endpr"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_secao"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_sittrib"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_clasfis"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "cd_mva"),
                                     sClBaseABCT,
                                     sClBaseABCV,
                                     sClBaseABCCT,
                                     sClBaseABCCV,
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "dt_estzr"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "dt_ultcp"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "dt_ultin"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "dt_ultvd"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "gt_fis"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "hr_stamp"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "id_apres"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_demc"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_demf"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_empe"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_falta"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_est"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_estmi"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "qt_pend"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "vl_pmu"),
                                     Conexao.ADOSeven.DBF.FieldAsString(TmpPrd, "vl_ipi"))
                            End If
                            If sCdPrd <> String.Empty Then
                                Exit While
                            End If
                        End With
                        Conexao.ADOSeven.DBF.RNext(TmpPrd)
                    End While

                Else
                    Throw New Exception("BuscaPrdestd" & vbCrLf & " Não é Possível Ler o Arquivo : " & Publicas.sPathDBFE & sArq & "!")
                End If
            Else
                Throw New Exception("BuscaPrdestd" & vbCrLf & "Arquivo Não Localizado : " & Publicas.sPathDBFE & sArq & "!")
            End If

        Catch ex As Exception
            Throw New Exception("Erro BuscaPrdestd" & vbCrLf & ex.Message)
        Finally
            If TmpPrd >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(TmpPrd)
            End If
        End Try

        Return tbPrdestd
    End Function

    ''' <summary>
    ''' Creates 26 untyped columns, which therefore hold strings, named after the DBF fields.
    ''' ForcaInventario reads CD_PRD, QT_EST and CL_* in upper case, which DataTable column lookup
    ''' resolves without regard to case. Exceptions here are swallowed.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdestd(ByRef dtPrdestd As DataTable)
        dtPrdestd = New DataTable
        Try
            dtPrdestd.Columns.Add("cd_prd")
            dtPrdestd.Columns.Add("cd_endpr")
            dtPrdestd.Columns.Add("cd_secao")
            dtPrdestd.Columns.Add("cd_sittrib")
            dtPrdestd.Columns.Add("cd_clasfis")
            dtPrdestd.Columns.Add("cd_mva")
            dtPrdestd.Columns.Add("cl_abcq")
            dtPrdestd.Columns.Add("cl_abcv")
            dtPrdestd.Columns.Add("cl_rankq")
            dtPrdestd.Columns.Add("cl_rankv")
            dtPrdestd.Columns.Add("dt_estzr")
            dtPrdestd.Columns.Add("dt_ultcp")
            dtPrdestd.Columns.Add("dt_ultin")
            dtPrdestd.Columns.Add("dt_ultvd")
            dtPrdestd.Columns.Add("gt_fis")
            dtPrdestd.Columns.Add("hr_stamp")
            dtPrdestd.Columns.Add("id_apres")
            dtPrdestd.Columns.Add("qt_demc")
            dtPrdestd.Columns.Add("qt_demf")
            dtPrdestd.Columns.Add("qt_empe")
            dtPrdestd.Columns.Add("qt_falta")
            dtPrdestd.Columns.Add("qt_est")
            dtPrdestd.Columns.Add("qt_estmi")
            dtPrdestd.Columns.Add("qt_pend")
            dtPrdestd.Columns.Add("vl_pmu")
            dtPrdestd.Columns.Add("vl_ipi")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Initialization step called by AcertaMov. It loads the previous day's snapshot for the typed
    ''' date, optionally for one product, and creates an inventory header dated with the typed date.
    ''' For each snapshot product that is in the active list, it inserts inventory product and item
    ''' lines with the snapshot quantity. The chosen codes come back in dtSelecionados, which stays
    ''' as passed (Nothing from AcertaMov) if the snapshot is empty or the header insert fails.
    ''' </summary>
    Private Sub ForcaInventario(ByRef oComando As Conexao.GenericCommand, oAdo As Conexao.ADOSeven.GenericSql, ByRef dtSelecionados As DataTable)
        Dim dtPrdEstoque As New DataTable
        Dim dtPrdInventario As New DataTable
        Dim dtPrdEstoqueAtivo As New DataTable
        Dim oData As New Auxiliares.Data
        Dim sDtaInic As String
        Dim sNroInventario As String
        Dim oSB As New StringBuilder

        Try
            Mensagem("Verificando Inicialização ", False, False, MessageBoxIcon.Information)
            ' Throws if the snapshot file is missing, which lands in the cleanup Catch below and
            ' stops AcertaMov.
            dtPrdEstoque = BuscaPrdEstd(oData.CToS(Me.DataMaskedTextBox.Text), Trim(CodigoTextBox.Text))
            If dtPrdEstoque.Rows.Count > 0 Then

                ' LandeZaOn.Produto supplies the active-product list that each snapshot row is
                ' checked against.
                oComando.CommandText = LandeZaOn.Produto()

                If DateTime.Now.ToString("dd/MM/yyyy") = "22/12/2022" Then
                    oComando.CommandText = "SELECT COD_PRODUTO " &
                                           "FROM TB_PRODUTO_ESTOQUE  " &
                                           "where ISNULL(status_produto,'N') = 'A'" & vbCrLf &
                                           " and ISNULL(FLAG_CONTROLE,'N') = 'S' " & vbCrLf &
                                           " ORDER BY COD_PRODUTO"
                End If

                ' The read result is not tested. An empty list selects no products, leaving
                ' dtSelecionados empty, which AcertaMov treats like no selection.
                oAdo.GenericReadSql(dtPrdEstoqueAtivo, oComando, "teste", Nothing, True)

                ' Next inventory number for the store, or "1" when the query returns nothing; the
                ' header, the lines and the cleanup all use it.
                oComando.CommandText = LandeZaOn.NroInventario(ProPublicas.sCodLoja)
                If oAdo.GenericReadSql(dtPrdInventario, oComando, "teste", Nothing, True) AndAlso dtPrdInventario.Rows.Count > 0 Then
                    sNroInventario = dtPrdInventario.Rows(0)("NRO_INVENTARIO").ToString()
                Else
                    sNroInventario = "1"
                End If

                sDtaInic = oData.CToS(Me.DataMaskedTextBox.Text)
                oComando.CommandText = LandeZaOn.InsertCabInventario(sNroInventario, "F", "F", sDtaInic, "XXX", Decimal.Zero, Decimal.Zero, ProPublicas.sCodLoja)

                If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then

                    ' Created only after the header insert succeeds, with the single COD_PRODUTO
                    ' column that AcertaMov filters on.
                    dtSelecionados = New DataTable("dt_prdestd")
                    dtSelecionados.Columns.Add("COD_PRODUTO")

                    For iIx As Integer = 0 To dtPrdEstoque.Rows.Count - 1

                        With dtPrdEstoque.Rows(iIx)
                            ' Progress every 100 rows and on the last row, to limit the number of
                            ' cross-thread updates.
                            If iIx Mod 100 = 0 OrElse iIx = (dtPrdEstoque.Rows.Count - 1) Then
                                Mensagem("Inicialização " & Convert.ToString(iIx + 1) & " de " & Convert.ToString(dtPrdEstoque.Rows.Count), False, False, MessageBoxIcon.Information)
                            End If
                            ' Snapshot products missing from the active list are left out of both
                            ' the inventory and the selection, so AcertaMov will not reconcile
                            ' them.
                            If dtPrdEstoqueAtivo.Select("cod_produto='" & .Item("CD_PRD").ToString().Trim() & "'").Length > 0 Then
                                dtSelecionados.Rows.Add(.Item("CD_PRD").ToString().Trim())
                                oSB.AppendLine(LandeZaOn.InsertProdInventario(sNroInventario, ProPublicas.sCodLoja, .Item("CD_PRD").ToString().Trim(), "Não Encontrado",
                                                                   Decimal.Zero, Decimal.Zero, (iIx + 1), Decimal.Zero, 1))

                                ' QT_EST is a string column; an empty value becomes 0, and the
                                ' same quantity fills both quantity arguments. iIx + 1 numbers the
                                ' lines in snapshot order, matching the number passed to
                                ' InsertProdInventario.
                                oSB.AppendLine(LandeZaOn.InsertItens(sNroInventario, ProPublicas.sCodLoja, .Item("cd_prd").ToString().Trim(),
                                                  sDtaInic, (iIx + 1), "", "E", "S",
                                Convert.ToDecimal(IIf(.Item("QT_EST").ToString() = String.Empty, 0, .Item("QT_EST"))),
                                Convert.ToDecimal(IIf(.Item("QT_EST").ToString() = String.Empty, 0, .Item("QT_EST"))),
                                Decimal.Zero, .Item("CL_ABCQ").ToString(), .Item("CL_ABCV").ToString(), .Item("CL_RANKQ").ToString(), .Item("CL_RANKV").ToString()))

                            End If

                        End With

                        ' Batches of 500 rows. The builder is cleared only after a successful
                        ' execute, so a failed batch is sent again together with the next one.
                        If iIx > 0 AndAlso iIx Mod 500 = 0 Then
                            oComando.CommandText = oSB.ToString()

                            If oComando.CommandText <> String.Empty AndAlso oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                oComando.CommandText = String.Empty
                                oSB.Clear()
                            End If
                        End If

                    Next 'End For PrdEstd


                    ' Final flush; unlike the batches, a failure here throws and triggers the
                    ' inventory deletion in the Catch.
                    If oSB.ToString().Trim <> String.Empty Then
                        oComando.CommandText = oSB.ToString()
                        If Not oAdo.GenericExecSqlNonQuery(oComando, True, False, False, True) Then
                            Throw New Exception("Não Foi Possível Gravar os Itens do Inventário!")
                        End If
                        oComando.CommandText = String.Empty
                        oSB.Clear()
                    End If

                End If

            End If

        Catch ex As Exception
            Try
                ' Cleanup deletes the inventory by store and number before the error is rethrown.
                ' Whether or not the cleanup succeeds, the message rethrown is the original one.
                If Not sNroInventario = String.Empty Then
                    oComando.CommandText = LandeZaOn.DeletaInv(ProPublicas.sCodLoja, sNroInventario)
                    oAdo.GenericExecSqlNonQuery(oComando, True, False, False, True)
                End If

            Catch ex2 As Exception
                Throw New Exception("Erro ForcaInventario" & vbCrLf & ex.Message)
            End Try
            Throw New Exception("Erro ForcaInventario" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub FormAcerto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' In multi-store mode a single store (bUnico) must be chosen before anything else;
            ' closing the picker with its exit flag closes this form.
            If ProPublicas.bMultiloja Then
                _frmLoja.bUnico = True
                _frmLoja.ShowDialog()
                If _frmLoja.bSair Then
                    Sair()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAcerto_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the product-only options according to the radio buttons; lot mode disables them all.
    ''' It sets the date box without looking at ZeraCheckBox. F12 reads DataMaskedTextBox.Enabled to
    ''' choose between date validation and billing-date confirmation, so whichever handler ran last
    ''' decides that path.
    ''' </summary>
    Private Sub Habilita()
        Try
            Dim bHabilita As Boolean = ProdutoRadioButton.Checked
            DataMaskedTextBox.Enabled = bHabilita
            ZeraCheckBox.Enabled = bHabilita
            InicializacaoCheckBox.Enabled = bHabilita
            CodigoTextBox.Select()
        Catch ex As Exception
            Throw New Exception("Erro Habilita" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on _thLote. It reads products with lots (InicializaLote, optionally one code) and
    ''' handles each whose stock differs from its lot total. Depending on the case it reports the
    ''' gap, trims lots that exceed stock, or clears all lots when stock is not positive. Progress
    ''' is saved per product under ProdutoLote in ONLINE.INI, Lote\Critica.txt is written when
    ''' anything was reported, and ForcaLote runs at the end.
    ''' </summary>
    Private Sub Lote()
        Dim dtLote As New DataTable
        Dim dtLoteEstoque As New DataTable
        Dim dtLoteControle As New DataTable
        Dim oComando As New GenericCommand
        Dim oAdo As New ADOSeven.GenericSql
        Dim sbSemLote As New StringBuilder
        Dim sbZerado As New StringBuilder
        Dim sbMenorEst As New StringBuilder
        Dim sbArrumadoLote As New StringBuilder
        Dim sbErro As New StringBuilder
        Dim sbSemLoteControl As New StringBuilder
        Dim sbGeral As New StringBuilder
        Dim sw As System.IO.StreamWriter = Nothing
        Dim sPath As String = New String("")
        Dim sLoteProduto As String = New String("")
        Dim sObs As String = New String("")
        ' Integer counters for lot trimming; quantities assigned to them from the data are
        ' converted to whole numbers.
        Dim iQtdLote As Integer
        Dim iVerLote As Integer
        Dim iVerLoteQtda As Integer
        Dim oData As New Auxiliares.Data
        Try


            ' Without store data the run stops before any query, and the Finally block still
            ' re-enables F12.
            If Publicas.drEmpresa Is Nothing Then
                MessageBox.Show(Me, "Não Existe Dados da Loja!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            oComando.Connection = Conexao.GenericCommand.GenericConnection

            oComando.CommandText = LandeZaOn.InicializaLote(ProPublicas.sCodLoja, CodigoTextBox.Text.Trim)
            Util.Registra_Ocor("Inicializou Conciliação de Lote", DtaFaturamentoOcor(), ProPublicas.sCodLoja, "J", String.Empty, ProPublicas.sUser, Nothing)

            Mensagem("Inicializando Lotes", False, False, MessageBoxIcon.None)

            ' Per-product outcome rows (code, description, control flag, observation), filled
            ' alongside the text reports.
            dtLoteControle.Columns.Add("COD_PRODUTO")
            dtLoteControle.Columns.Add("DSC_PRODUTO")
            dtLoteControle.Columns.Add("FLAG_CONTROLE")
            dtLoteControle.Columns.Add("DSC_OBSERVACAO")

            'Busca Produto Com Lote
            If oAdo.GenericReadSql(dtLote, oComando, "Lote", Nothing, True) AndAlso dtLote.Rows.Count > 0 Then

                ' No discards the saved code. Yes keeps it, and products are then skipped until
                ' that code is reached.
                Publicas.objINI.VarIni("Conciliacao", "ProdutoLote", sLoteProduto, CurDir() & "\ONLINE.INI", "R")
                If sLoteProduto <> String.Empty AndAlso MessageBox.Show(Me, "Existe Conciliação de Lote Pendente. Continue do Produto Que Parou?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                    sLoteProduto = String.Empty
                End If

                For iProd As Integer = 0 To dtLote.Rows.Count - 1 'Produto 

                    Mensagem("Produto " & Convert.ToString(iProd + 1) & " de " & Convert.ToString(dtLote.Rows.Count), False, False, MessageBoxIcon.None)

                    With dtLote.Rows(iProd)

                        ' A kept resume code is cleared once its product comes up, and processing
                        ' continues normally from there. That product is processed again, since
                        ' codes are saved only after a product finishes. Products whose stock
                        ' equals their lot total are left untouched but still saved as the resume
                        ' point.
                        If sLoteProduto = String.Empty OrElse sLoteProduto = .Item("COD_PRODUTO").ToString().Trim() Then
                            If sLoteProduto <> String.Empty AndAlso sLoteProduto = .Item("COD_PRODUTO").ToString().Trim() Then
                                sLoteProduto = String.Empty
                            End If

                            'Verifica se Quantidade do Estoque é Igual ao Lote
                            If .Item("QTA_ESTOQUE") <> .Item("QTA_LOTE") Then

                                sObs = String.Empty

                                'Quantidade de Estoque Maior Que Zero
                                If .Item("QTA_ESTOQUE") > 0 Then
                                    ' With positive stock, a zero or smaller lot total is only
                                    ' reported, with controlled products in their own section. A
                                    ' lot total above stock is reduced.
                                    If .Item("QTA_LOTE") = 0 Then
                                        'Não Possui Lote
                                        If .Item("FLAG_CONTROLE").ToString().ToUpper() = "S" Then
                                            sObs = "Controlado Com Lote Zerado!"
                                            sbSemLoteControl.AppendLine("Produto " & .Item("COD_PRODUTO").ToString() & " Controlado Com Lote Zerado!")
                                        Else
                                            sObs = "Sem Lote!"
                                            sbSemLote.AppendLine("Produto " & .Item("COD_PRODUTO").ToString() & " Sem Lote.")
                                        End If
                                    ElseIf .Item("QTA_LOTE") < .Item("QTA_ESTOQUE") Then
                                        'Lote Menor que Estoque
                                        If .Item("FLAG_CONTROLE").ToString().ToUpper() = "S" Then
                                            sObs = "Controlado Com Lote Menor Que Estoque!"
                                            sbSemLoteControl.AppendLine("Produto " & .Item("COD_PRODUTO").ToString() & " Controlado Com Lote Menor Que Estoque!")
                                        Else
                                            sObs = "Lote Menor Que Estoque!"
                                            sbMenorEst.AppendLine("Produto " & .Item("COD_PRODUTO").ToString() & " Com Lote Menor Que Estoque!")
                                        End If
                                    ElseIf .Item("QTA_LOTE") > .Item("QTA_ESTOQUE") Then
                                        'Lote Maior que Estoque

                                        dtLoteEstoque = New DataTable

                                        ' LandeZaOn.VerificaLote lists the product's lots, which
                                        ' are consumed in the order returned.
                                        oComando.CommandText = LandeZaOn.VerificaLote(ProPublicas.sCodLoja, .Item("COD_PRODUTO").ToString().Trim())

                                        If oAdo.GenericReadSql(dtLoteEstoque, oComando, "Lotes", Nothing, True) AndAlso dtLoteEstoque.Rows.Count > 0 Then
                                            ' iVerLote is the excess to remove. Lots are
                                            ' accumulated until the excess is covered: a lot that
                                            ' fits entirely is zeroed with status "E", and the lot
                                            ' where the excess ends keeps the rest. Example:
                                            ' excess 7 with lots 5 and 4 zeroes the first, then
                                            ' sets the second to 4 + 5 − 7 = 2.
                                            iQtdLote = 0
                                            iVerLote = .Item("QTA_LOTE") - .Item("QTA_ESTOQUE")
                                            For iLot As Integer = 0 To dtLoteEstoque.Rows.Count - 1

                                                iQtdLote += dtLoteEstoque.Rows(iLot)("QTA_LOTE")
                                                If iQtdLote <= iVerLote Then
                                                    oComando.CommandText = LandeZaOn.AtualizaLote(.Item("COD_PRODUTO").ToString(),
                                                                                ProPublicas.sCodLoja,
                                                                                dtLoteEstoque.Rows(iLot)("NRO_LOTE").ToString(),
                                                                                oData.DToS(CDate(dtLoteEstoque.Rows(iLot)("DTA_VENCIMENTO"))),
                                                                                oData.DToS(CDate(dtLoteEstoque.Rows(iLot)("DTA_FABRICACAO"))), Decimal.Zero, "E")


                                                    If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                                        If .Item("FLAG_CONTROLE").ToString().ToUpper() = "S" Then
                                                            sObs &= "Controlado Zerou Lote " & dtLoteEstoque.Rows(iLot)("NRO_LOTE").ToString() & "!" & vbCrLf
                                                            sbSemLoteControl.AppendLine("Produto " & .Item("COD_PRODUTO").ToString() & " Controlado Zerou Lote " & dtLoteEstoque.Rows(iLot)("NRO_LOTE").ToString() & "!")
                                                        Else
                                                            sObs &= "Zerou Lote " & dtLoteEstoque.Rows(iLot)("NRO_LOTE").ToString() & "!" & vbCrLf
                                                            sbZerado.AppendLine("Produto " & .Item("COD_PRODUTO").ToString() & " Zerou Lote " & dtLoteEstoque.Rows(iLot)("NRO_LOTE").ToString() & "!")
                                                        End If
                                                    Else
                                                        sObs &= "Não Foi Possível Igualar Lote do Produto !" & vbCrLf
                                                        sbErro.AppendLine("Não Foi Possível Igualar Lote do Produto " & .Item("COD_PRODUTO").ToString())
                                                        ' A failed update abandons this product's remaining
                                                        ' lots. The failure is reported and the loop moves
                                                        ' on to the next product.
                                                        Exit For
                                                    End If
                                                Else

                                                    ' Undoes the full addition, works out what this lot
                                                    ' keeps (iVerLoteQtda), then adds only the part
                                                    ' removed, so iQtdLote ends equal to iVerLote.
                                                    iQtdLote -= dtLoteEstoque.Rows(iLot)("QTA_LOTE")
                                                    iVerLoteQtda = dtLoteEstoque.Rows(iLot)("QTA_LOTE") + iQtdLote - iVerLote
                                                    iQtdLote += dtLoteEstoque.Rows(iLot)("QTA_LOTE") - iVerLoteQtda


                                                    oComando.CommandText = LandeZaOn.AtualizaLote(.Item("COD_PRODUTO").ToString(),
                                                                                 ProPublicas.sCodLoja,
                                                                                 dtLoteEstoque.Rows(iLot)("NRO_LOTE").ToString(),
                                                                                 oData.DToS(CDate(dtLoteEstoque.Rows(iLot)("DTA_VENCIMENTO"))),
                                                                                 oData.DToS(CDate(dtLoteEstoque.Rows(iLot)("DTA_FABRICACAO"))), iVerLoteQtda, String.Empty
                                                             )


                                                    If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                                        If .Item("FLAG_CONTROLE").ToString().ToUpper() = "S" Then
                                                            sObs &= "Controlado Diminuiu Lote " & dtLoteEstoque.Rows(iLot)("NRO_LOTE").ToString() & "!"
                                                            sbSemLoteControl.AppendLine("Produto " & .Item("COD_PRODUTO").ToString() & " Controlado Diminuiu Lote " & dtLoteEstoque.Rows(iLot)("NRO_LOTE").ToString() & "!")
                                                        Else
                                                            sObs &= "Diminuiu Lote " & dtLoteEstoque.Rows(iLot)("NRO_LOTE").ToString() & "!"
                                                            sbArrumadoLote.AppendLine("Produto " & .Item("COD_PRODUTO").ToString() & " Diminuiu Lote " & dtLoteEstoque.Rows(iLot)("NRO_LOTE").ToString() & "!")
                                                        End If
                                                    Else
                                                        sObs &= "Não Foi Possível Diminuir Lote do Produto !"
                                                        sbErro.AppendLine("Não Foi Possível Diminuir Lote do Produto " & .Item("COD_PRODUTO").ToString())
                                                        Exit For
                                                    End If
                                                End If

                                                ' Stops once the removed total equals the excess,
                                                ' which always holds after a partial reduction.
                                                If iQtdLote = iVerLote Then Exit For

                                            Next

                                        Else
                                            'Produto não tem Lote
                                            If .Item("FLAG_CONTROLE").ToString().ToUpper() = "S" Then
                                                sObs = "Controlado Não Foi Possível Verificar Lote!"
                                                sbSemLoteControl.AppendLine("Produto " & .Item("COD_PRODUTO").ToString() & " Controlado Não Foi Possível Verificar Lote!")
                                            Else
                                                sObs = "Não Foi Possível Verificar Lote!"
                                                sbErro.AppendLine("Produto " & .Item("COD_PRODUTO").ToString() & " Não Foi Possível Verificar Lote!")
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Stock zero or negative with lots still recorded:
                                    ' ZeraLoteProd clears every lot of the product.
                                    Mensagem("Zerando Lote do Produto " & .Item("COD_PRODUTO").ToString().Trim(), False, False, MessageBoxIcon.None)
                                    oComando.CommandText = LandeZaOn.ZeraLoteProd(ProPublicas.sCodLoja, CStr(.Item("COD_PRODUTO")))

                                    If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                        If .Item("FLAG_CONTROLE").ToString().ToUpper() = "S" Then
                                            sObs = "Controlado Zerou Lote do Produto!"
                                            sbSemLoteControl.AppendLine("Controlado Zerou Lote do Produto " & .Item("COD_PRODUTO").ToString())
                                        Else
                                            sObs = "Zerou Lote do Produto !"
                                            sbZerado.AppendLine("Zerou Lote do Produto " & .Item("COD_PRODUTO").ToString())
                                        End If
                                    Else
                                        If .Item("FLAG_CONTROLE").ToString().ToUpper() = "S" Then
                                            sObs = "Não Foi Possível Limpar Lote do Produto Controlado !"
                                            sbSemLoteControl.AppendLine("Não Foi Possível Limpar Lote do Produto " & .Item("COD_PRODUTO").ToString())
                                        Else
                                            sObs = "Não Foi Possível Limpar Lote do Produto !"
                                            sbZerado.AppendLine("Não Foi Possível Limpar Lote do Produto " & .Item("COD_PRODUTO").ToString())
                                        End If
                                    End If
                                End If

                                dtLoteControle.Rows.Add(.Item("COD_PRODUTO").ToString(),
                                                        .Item("DSC_PRODUTO").ToString(),
                                                        .Item("FLAG_CONTROLE").ToString(),
                                                        sObs)

                            End If
                            ' Saved after each processed product. The key is deleted only after
                            ' the whole list finishes, so an abort or error leaves the last
                            ' finished product as the resume point.
                            sLoteProduto = .Item("COD_PRODUTO").ToString().Trim()
                            Publicas.objINI.VarIni("Conciliacao", "ProdutoLote", sLoteProduto, CurDir() & "\ONLINE.INI", "W")
                            sLoteProduto = String.Empty
                        End If 'Last Produto
                    End With

                Next 'Produto
                Publicas.objINI.DelChave("Conciliacao", "ProdutoLote", CurDir() & "\ONLINE.INI")

                ' The critique file is written only when some section has content, with sections
                ' in a fixed order and controlled products first.
                If sbSemLote.ToString() <> String.Empty OrElse sbMenorEst.ToString() <> String.Empty OrElse
                   sbZerado.ToString() <> String.Empty OrElse sbArrumadoLote.ToString() <> String.Empty OrElse
                   sbSemLoteControl.ToString() <> String.Empty OrElse sbErro.ToString() <> String.Empty Then

                    If sbSemLoteControl.Length > 1 Then
                        sbGeral.AppendLine("*********** Produto Controlados **************")
                        sbGeral.AppendLine(sbSemLoteControl.ToString())
                    End If
                    If sbMenorEst.Length > 0 Then
                        sbGeral.AppendLine("*********** Produto Com Lote Menor que Estoque **************")
                        sbGeral.AppendLine(sbMenorEst.ToString())
                    End If
                    If sbArrumadoLote.Length > 0 Then
                        sbGeral.AppendLine("*********** Produto Arrumou Lotes **************")
                        sbGeral.AppendLine(sbArrumadoLote.ToString())
                    End If
                    If sbZerado.Length > 0 Then
                        sbGeral.AppendLine("*********** Produto Zerou Lotes **************")
                        sbGeral.AppendLine(sbZerado.ToString())

                    End If
                    If sbSemLote.Length > 0 Then
                        sbGeral.AppendLine("*********** Produto Sem Lotes **************")
                        sbGeral.AppendLine(sbSemLote.ToString())
                    End If
                    If sbErro.Length > 1 Then
                        sbGeral.AppendLine("*********** Erro **************")
                        sbGeral.AppendLine(sbErro.ToString())
                    End If

                    sPath = CurDir() & "\Lote\"
                    If Not Directory.Exists(sPath) Then Directory.CreateDirectory(sPath)
                    sPath &= "Critica.txt"

                    ' Any previous critique file is deleted first, so each run's file holds only
                    ' that run's report.
                    If File.Exists(sPath) Then File.Delete(sPath)

                    sw = New StreamWriter(New FileStream(sPath, FileMode.OpenOrCreate), System.Text.Encoding.Default)
                    sw.WriteLine(sbGeral.ToString())
                    sw.Close()

                    Mensagem("Arquivo " & sPath & " de Crítica Criado Com Sucesso.", False, True, MessageBoxIcon.Information)

                End If

                ' ForcaLote runs for the store after the product loop, and the closing occurrence
                ' is logged only when it succeeds.
                oComando.CommandText = LandeZaOn.ForcaLote(ProPublicas.sCodLoja)

                If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                    sObs = "Finalizou Conciliação de Lote"
                    If CodigoTextBox.Text <> String.Empty Then
                        sObs &= " Produto " & CodigoTextBox.Text.Trim
                    End If
                    Util.Registra_Ocor(sObs, DtaFaturamentoOcor(), ProPublicas.sCodLoja, "J", String.Empty, ProPublicas.sUser, Nothing)

                End If
            Else
                Mensagem("Não Existe Produto Ativo na Base de Dados", False, True, MessageBoxIcon.Information)
            End If
        Catch ta As ThreadAbortException
        Catch ex As Exception
            ' Errors are shown through Mensagem and logged with the typed product code. An abort
            ' is swallowed by the ThreadAbortException catch above, so it shows nothing.
            Mensagem(ex.Message, False, True, MessageBoxIcon.Error)
            Util.Registra_Ocor("Erro Conciliação Lote Porudto: " & CodigoTextBox.Text.Trim() & vbCrLf & ex.Message, DtaFaturamentoOcor(), ProPublicas.sCodLoja, "J", String.Empty, ProPublicas.sUser, Nothing)
        Finally
            If Not sw Is Nothing Then sw.Close()
            Mensagem("Finalizou Lote", True, False, MessageBoxIcon.None)
        End Try
    End Sub

    ''' <summary>
    ''' The only channel from workers to the UI. bMostra chooses a message box over the status
    ''' label, and every box carries the caption 'Erro Mensagem' whatever the icon. bF12 can only
    ''' enable F12, never disable it, so workers pass True from their Finally blocks to end a run.
    ''' </summary>
    Private Sub Mensagem(ByVal smsg As String,
                         ByVal bF12 As Boolean,
                         ByVal bMostra As Boolean,
                         ByVal msgIcon As MessageBoxIcon)

        Dim d As _MSG = Nothing
        Try
            ' Off the UI thread it re-enters itself through Control.Invoke. Invoke blocks the
            ' worker until the UI has finished, including any message box being shown.
            If Me.InvokeRequired Then
                d = New _MSG(AddressOf Mensagem)
                Me.Invoke(d, New Object() {smsg, bF12, bMostra, msgIcon})
            Else

                If bMostra Then
                    MessageBox.Show(smsg, "Erro Mensagem", MessageBoxButtons.OK, msgIcon)
                Else
                    InfoLabel.Text = smsg
                    InfoLabel.Refresh()
                    Me.Refresh()
                End If

                If bF12 Then
                    F12Button.Enabled = bF12
                End If
            End If
        Catch ta As ThreadAbortException

        Catch ex As Exception
            ' A ThreadAbortException raised while the worker waits in Invoke is swallowed by the
            ' catch just above. The runtime re-raises it when that catch ends, so the worker still
            ' stops.
            MessageBox.Show(ex.Message, "Erro Mensagem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub Sair()
        Try
            ' Only the product reconciliation thread is aborted here. The zeroing and lot threads
            ' are background threads and are not aborted by closing.
            If _thAcerto.IsAlive Then
                _thAcerto.Abort()
            End If
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread from F7. It reads the same stock query (SelectEstoque) from the local
    ''' and the online database. It lists products whose stock differs, or that exist only online,
    ''' in report 9. When the 'Atualiza Diferenca' setting is 'S' and the user confirms twice, it
    ''' overwrites local stock with the online values.
    ''' </summary>
    Private Sub VerificaEstoque()
        Dim dtLocal As New DataTable
        Dim dtOnline As New DataTable
        Dim dtGridLote As New DataTable
        Dim dtGrid As New DataTable
        Dim oComandoLocal As New GenericCommand
        Dim oComandoOnline As New GenericCommand
        Dim oServer As Util.Server
        Dim bConLocal As Boolean
        Dim oAdo As New ADOSeven.GenericSql
        Dim row As DataRow()
        Dim frm As New FormReport
        Dim obj As New Auxiliares.FrmShowAlert
        Dim ms As New Auxiliares.SMessages

        Dim sObs As String = New String("")
        Dim sbLogEstoque As New StringBuilder
        Dim sbGravado As New StringBuilder
        Try
            'Verifica Conexao 

            obj.Show(Me)
            ' The alert form shows progress throughout; every exit path closes it, and the Finally
            ' block closes it once more.
            obj.lblMSG.Text = "Conectando Banco Local!"
            obj.lblMSG.Refresh()
            obj.Refresh()

            ' Each database gets its own command and connection. The online check runs only after
            ' the local one succeeded, so from there on bConLocal means both are connected.
            If ProPublicas.VerDadosInicial(Me, oServer, oComandoLocal.Connection, False, False, ProPublicas.sCodLoja, True, False, False, Auxiliares.Auxiliar.TipoConexao.Local, False) Then
                bConLocal = True
            Else
                bConLocal = False
            End If

            If bConLocal Then
                obj.lblMSG.Text = "Conectando Banco Online!"
                obj.lblMSG.Refresh()
                obj.Refresh()
                oServer = Nothing
                If ProPublicas.VerDadosInicial(Me, oServer, oComandoOnline.Connection, False, False, ProPublicas.sCodLoja, True, False, False, Auxiliares.Auxiliar.TipoConexao.TorlaFen, False) Then
                    bConLocal = True
                Else
                    bConLocal = False
                End If
            Else
                Auxiliares.Auxiliar.FechaShow(obj)
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco Local!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If


            If bConLocal Then

                ' Both tables share the same columns, with decimal quantities. dtGridLote receives
                ' only the differences and is the one passed to the report.
                If dtGridLote.Columns.Count = 0 Then
                    dtGridLote.Columns.Add("COD_PRODUTO")
                    dtGridLote.Columns.Add("DSC_PRODUTO")
                    dtGridLote.Columns.Add("QTD_EMBALAGEM")
                    dtGridLote.Columns("QTD_EMBALAGEM").DataType = GetType(Decimal)
                    dtGridLote.Columns.Add("QTD_ESTOQUE_LOCAL")
                    dtGridLote.Columns("QTD_ESTOQUE_LOCAL").DataType = GetType(Decimal)
                    dtGridLote.Columns.Add("QTD_ESTOQUE_ONLINE")
                    dtGridLote.Columns("QTD_ESTOQUE_ONLINE").DataType = GetType(Decimal)
                    dtGridLote.Columns.Add("COD_LOJA")
                End If

                If dtGrid.Columns.Count = 0 Then
                    dtGrid.Columns.Add("COD_PRODUTO")
                    dtGrid.Columns.Add("DSC_PRODUTO")
                    dtGrid.Columns.Add("QTD_EMBALAGEM")
                    dtGrid.Columns("QTD_EMBALAGEM").DataType = GetType(Decimal)
                    dtGrid.Columns.Add("QTD_ESTOQUE_LOCAL")
                    dtGrid.Columns("QTD_ESTOQUE_LOCAL").DataType = GetType(Decimal)
                    dtGrid.Columns.Add("QTD_ESTOQUE_ONLINE")
                    dtGrid.Columns("QTD_ESTOQUE_ONLINE").DataType = GetType(Decimal)
                    dtGrid.Columns.Add("COD_LOJA")
                End If

                ' Reads the local setting. An empty value counts as 'N', so writing local stock
                ' requires an explicit 'S'.
                ProPublicas.Configuracao(Me, "Conciliacao", "Atualiza Diferenca", sObs, ProPublicas.ConfiguracaoEnum.cValor, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "R")
                If sObs = String.Empty Then
                    sObs = "N"
                End If
                sObs = sObs.ToUpper()

                obj.lblMSG.Text = "Verificando Produto Local!"
                obj.lblMSG.Refresh()
                obj.Refresh()


                oComandoLocal.CommandText = LandeZaOn.SelectEstoque(ProPublicas.sCodLoja)
                If oAdo.GenericReadSql(dtLocal, oComandoLocal, "ProdutoLocal", Nothing, True) AndAlso dtLocal.Rows.Count > 0 Then

                    obj.lblMSG.Text = "Verificando Produto Online!"
                    obj.lblMSG.Refresh()
                    obj.Refresh()


                    oComandoOnline.CommandText = LandeZaOn.SelectEstoque(ProPublicas.sCodLoja)

                    If oAdo.GenericReadSql(dtOnline, oComandoOnline, "ProdutoOnline", Nothing, True) AndAlso dtOnline.Rows.Count > 0 Then

                        For iIx As Integer = 0 To dtLocal.Rows.Count - 1

                            obj.lblMSG.Text = "Comparando Produto (Local) " & Convert.ToString(iIx + 1) & " de " & Convert.ToString(dtLocal.Rows.Count)
                            obj.lblMSG.Refresh()
                            obj.Refresh()

                            row = dtOnline.Select("COD_PRODUTO ='" & dtLocal.Rows(iIx)("COD_PRODUTO") & "'")
                            If row.Count > 0 Then
                                dtGrid.Rows.Add(dtLocal.Rows(iIx)("COD_PRODUTO"), dtLocal.Rows(iIx)("DSC_PRODUTO"),
                                                dtLocal.Rows(iIx)("QTA_EMBALAGEM"), dtLocal.Rows(iIx)("QTA_ESTOQUE"),
                                                row(0)("QTA_ESTOQUE"), dtLocal.Rows(iIx)("COD_LOJA"))

                                ' Products present on both sides enter the difference list only
                                ' when their quantities differ. The values are compared as objects
                                ' through late-bound numeric comparison.
                                If dtLocal.Rows(iIx)("QTA_ESTOQUE") <> row(0)("QTA_ESTOQUE") Then
                                    dtGridLote.Rows.Add(dtLocal.Rows(iIx)("COD_PRODUTO"), dtLocal.Rows(iIx)("DSC_PRODUTO"),
                                                        dtLocal.Rows(iIx)("QTA_EMBALAGEM"), dtLocal.Rows(iIx)("QTA_ESTOQUE"),
                                                        row(0)("QTA_ESTOQUE"), dtLocal.Rows(iIx)("COD_LOJA"))
                                End If

                            Else
                                dtGrid.Rows.Add(dtLocal.Rows(iIx)("COD_PRODUTO"), dtLocal.Rows(iIx)("DSC_PRODUTO"),
                                                dtLocal.Rows(iIx)("QTA_EMBALAGEM"), dtLocal.Rows(iIx)("QTA_ESTOQUE"),
                                                -999999, dtLocal.Rows(iIx)("COD_LOJA"))
                                row = dtOnline.Select("COD_PRODUTO ='" & dtLocal.Rows(iIx)("COD_PRODUTO") & "'")
                                If row.Count > 0 Then
                                    dtGridLote.Rows.Add(dtLocal.Rows(iIx)("COD_PRODUTO"), dtLocal.Rows(iIx)("DSC_PRODUTO"),
                                                        dtLocal.Rows(iIx)("QTA_EMBALAGEM"), dtLocal.Rows(iIx)("QTA_ESTOQUE"),
                                                        row(0)("QTA_ESTOQUE"), dtLocal.Rows(iIx)("COD_LOJA"))
                                End If
                            End If

                        Next 'dtLocal

                        ' Second pass adds products present online but not locally. These rows get
                        ' no COD_LOJA, which the update loop replaces with ProPublicas.sCodLoja.
                        For iIx As Integer = 0 To dtOnline.Rows.Count - 1

                            obj.lblMSG.Text = "Comparando Produto (Online) " & Convert.ToString(iIx + 1) & " de " & Convert.ToString(dtOnline.Rows.Count)
                            obj.lblMSG.Refresh()
                            obj.Refresh()

                            row = dtLocal.Select("COD_PRODUTO ='" & dtOnline.Rows(iIx)("COD_PRODUTO") & "'")
                            If row Is Nothing OrElse row.Count = 0 Then
                                dtGrid.Rows.Add(dtOnline.Rows(iIx)("COD_PRODUTO"), dtOnline.Rows(iIx)("DSC_PRODUTO"),
                                            dtOnline.Rows(iIx)("QTA_EMBALAGEM"), -999999, dtOnline.Rows(iIx)("QTA_ESTOQUE"))

                                dtGridLote.Rows.Add(dtOnline.Rows(iIx)("COD_PRODUTO"), dtOnline.Rows(iIx)("DSC_PRODUTO"),
                                            dtOnline.Rows(iIx)("QTA_EMBALAGEM"), -999999, dtOnline.Rows(iIx)("QTA_ESTOQUE"))
                            End If

                        Next 'dtOnline

                        If dtGridLote.Rows.Count > 0 Then
                            Auxiliares.Auxiliar.FechaShow(obj)

                            ' The report is modal; the update questions come only after it is
                            ' closed.
                            frm._dtReport = dtGridLote
                            frm._iRel = 9
                            frm.ShowDialog(Me)

                            If sObs = "S" Then
                                If MessageBox.Show(Me, "Atualiza o Estoque No Banco Local, dos Produtos com Diferença?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                    oComandoLocal.CommandText = String.Empty
                                    If MessageBox.Show(Me, "Nenhum Usuário Pode Esta Operando na Mesma Base de Dados." & vbCrLf &
                                                       "Todo o Sistema Deve Esta Fechado. Confirma?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                                        ' The occurrence is logged before any update is sent, so
                                        ' it is recorded even if the updates then fail.
                                        Util.Registra_Ocor("Atualizou estoque baseado na Diferença!", _oData.DToS(CDate(Publicas.drEmpresa("DTA_FATURAMENTO"))), ProPublicas.sCodLoja, "J", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)

                                        Auxiliares.Auxiliar.FechaShow(obj)

                                        obj = New Auxiliares.FrmShowAlert()
                                        obj.Show(Me)
                                        obj.lblMSG.Text = "Atualizando Produtos!"
                                        obj.lblMSG.Refresh()
                                        obj.Refresh()

                                        ' Builds UPDATEs from the online quantities and executes
                                        ' them every 50 rows. The text is cleared only after a
                                        ' successful execute, so a failed batch is sent again with
                                        ' the next one. The leftover runs after the loop, and the
                                        ' list of before and after values is logged as an
                                        ' occurrence.
                                        For iIx As Integer = 0 To dtGridLote.Rows.Count - 1

                                            obj.lblMSG.Text = "Atualizando Produtos " & Convert.ToString(iIx + 1)
                                            obj.lblMSG.Refresh()
                                            obj.Refresh()

                                            sbLogEstoque.AppendLine("COD_PRODUTO = " & dtGridLote.Rows(iIx)("COD_PRODUTO").ToString() & " Estoque Anterior = " & dtGridLote.Rows(iIx)("QTD_ESTOQUE_LOCAL").ToString() & " Estoque Atual = " & dtGridLote.Rows(iIx)("QTD_ESTOQUE_ONLINE").ToString())
                                            oComandoLocal.CommandText &= LandeZaOn.UpdateProdEstoq(CStr(If(dtGridLote.Rows(iIx)("COD_LOJA") Is DBNull.Value, ProPublicas.sCodLoja, dtGridLote.Rows(iIx)("COD_LOJA"))),
                                                                                                     CStr(dtGridLote.Rows(iIx)("COD_PRODUTO")),
                                                                                                     CDec(dtGridLote.Rows(iIx)("QTD_ESTOQUE_ONLINE")))

                                            If iIx > 0 AndAlso iIx Mod 50 = 0 Then
                                                obj.lblMSG.Text = "Gravando!"
                                                obj.lblMSG.Refresh()
                                                obj.Refresh()

                                                If oAdo.GenericExecSqlNonQuery(oComandoLocal, True, False, True, True) = True Then
                                                    sbGravado.AppendLine(oComandoLocal.CommandText)
                                                    oComandoLocal.CommandText = String.Empty
                                                End If
                                            End If
                                        Next

                                        obj.lblMSG.Text = "Gravando!"
                                        obj.lblMSG.Refresh()
                                        obj.Refresh()

                                        If oComandoLocal.CommandText <> String.Empty Then
                                            oAdo.GenericExecSqlNonQuery(oComandoLocal, True, False, True, True)
                                        End If

                                        If sbLogEstoque.ToString() <> String.Empty Then
                                            sbGravado.AppendLine(oComandoLocal.CommandText)
                                            Util.Registra_Ocor("Estoque Diferença " & sbLogEstoque.ToString(), _oData.DToS(CDate(Publicas.drEmpresa("DTA_FATURAMENTO"))), ProPublicas.sCodLoja, "J", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                                        End If
                                    End If


                                End If
                            End If

                        Else
                            Auxiliares.Auxiliar.FechaShow(obj)
                            MessageBox.Show(Me, "Não Existe Diferença de Estoque de Produtos Ativo Entre Banco Local e Banco Online!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    Else
                        Auxiliares.Auxiliar.FechaShow(obj)
                        MessageBox.Show(Me, "Não Foi Possível Encontrar Produtos Ativo no Banco Online!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    Auxiliares.Auxiliar.FechaShow(obj)
                    MessageBox.Show(Me, "Não Foi Possível Encontrar Produtos Ativo no Banco Local!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            Else
                Auxiliares.Auxiliar.FechaShow(obj)
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco Online!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            ' Errors are wrapped and shown by F7Button_Click, while the Finally block still closes
            ' the alert form.
            Throw New Exception("VerificaEstoque" & vbCrLf & ex.Message)
        Finally
            Auxiliares.Auxiliar.FechaShow(obj)
        End Try
    End Sub

    ''' <summary>
    ''' Trims a product's active lots so their total does not exceed dEst. One batch returns two
    ''' result sets: the lots ordered by due date, and their summed quantity. The excess is taken
    ''' from the earliest-due lots. Example: stock 3 and lots 6 and 8 (total 14) give an excess of
    ''' 11; the first lot is zeroed (11 − 6 = 5), and the second keeps 3 (5 − 8 = −3).
    ''' </summary>
    Private Sub VerificaLote(ByVal sCodProd As String, ByVal sCodLoja As String, ByVal dEst As Decimal)
        Dim oComando As New Conexao.GenericCommand
        Dim oAdo As New ADOSeven.GenericSql
        Dim ds As New DataSet
        Dim dQtd As Decimal
        Dim oData As New Auxiliares.Data
        Try
            oComando.Connection = Conexao.GenericCommand.GenericConnection

            oComando.CommandText = " SELECT " & vbCrLf &
                                   " NRO_LOTE, " & vbCrLf &
                                   " NRO_MOVIMENTACAO, " & vbCrLf &
                                   " DTA_MOVIMENTACAO, " & vbCrLf &
                                   " COD_PRODUTO, " & vbCrLf &
                                   " COD_LOJA, " & vbCrLf &
                                   " ISNULL(QTA_LOTE,0) AS QTA_LOTE, " & vbCrLf &
                                   " DTA_VENCIMENTO " & vbCrLf &
                                   " FROM TB_LOTE " & vbCrLf &
                                   " WHERE " & vbCrLf &
                                   " COD_PRODUTO = '" & sCodProd & "' AND  " & vbCrLf &
                                   " STATUS_LOTE = 'A' AND " & vbCrLf &
                                   " COD_LOJA = '" & sCodLoja & "'  " & vbCrLf &
                                   " ORDER BY DTA_VENCIMENTO " & vbCrLf

            With oComando
                .CommandText &= " SELECT " & vbCrLf &
                                " SUM(ISNULL(QTA_LOTE,0)) AS QTA_LOTE " & vbCrLf &
                                " FROM TB_LOTE " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " COD_PRODUTO = '" & sCodProd & "' AND  " & vbCrLf &
                                " STATUS_LOTE = 'A' AND " & vbCrLf &
                                " COD_LOJA = '" & sCodLoja & "'  " & vbCrLf
            End With
            If oAdo.GenericReadSql(ds, oComando, "Lote", Nothing, True) Then
                ' A null sum, meaning no active lots, leaves dQtd at 0, so nothing is trimmed.
                If ds.Tables.Count > 1 AndAlso ds.Tables(1).Rows.Count > 0 AndAlso Not ds.Tables(1).Rows(0)("QTA_LOTE") Is DBNull.Value Then
                    dQtd = ds.Tables(1).Rows(0)("QTA_LOTE")
                End If

                If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 AndAlso dQtd > dEst Then
                    oComando.CommandText = String.Empty
                    dQtd -= dEst
                    For iIx As Integer = 0 To ds.Tables(0).Rows.Count - 1
                        With ds.Tables(0).Rows(iIx)
                            ' After an exact fit dQtd is 0, and the lots after it are skipped.
                            If dQtd > 0 Then

                                dQtd -= .Item("QTA_LOTE")
                                ' A lot fully covered by the remaining excess is set to 0 and
                                ' given status 'E'.
                                If dQtd >= 0 Then
                                    oComando.CommandText &= " UPDATE TB_LOTE SET " & vbCrLf &
                                                            " QTA_LOTE = 0, " & vbCrLf &
                                                            " STATUS_LOTE = 'E' " & vbCrLf &
                                                            " WHERE " &
                                                            " COD_LOJA = '" & .Item("COD_LOJA") & "' AND " &
                                                            " COD_PRODUTO = '" & .Item("COD_PRODUTO") & "' AND " &
                                                            " NRO_LOTE = '" & .Item("NRO_LOTE") & "' AND " &
                                                            " NRO_MOVIMENTACAO = '" & .Item("NRO_MOVIMENTACAO") & "' AND " &
                                                            " DTA_MOVIMENTACAO = '" & oData.DToST(CDate(.Item("DTA_MOVIMENTACAO")), False) & "' " & vbCrLf
                                Else

                                    ' The negated remainder is what this lot keeps; commas become
                                    ' dots for SQL, and no later lot is touched.
                                    oComando.CommandText &= " UPDATE TB_LOTE SET " & vbCrLf &
                                                            " QTA_LOTE = " & (dQtd * -1).ToString().Replace(",", ".") & vbCrLf &
                                                            " WHERE " &
                                                            " COD_LOJA = '" & .Item("COD_LOJA") & "' AND " &
                                                            " COD_PRODUTO = '" & .Item("COD_PRODUTO") & "' AND " &
                                                            " NRO_LOTE = '" & .Item("NRO_LOTE") & "' AND " &
                                                            " NRO_MOVIMENTACAO = '" & .Item("NRO_MOVIMENTACAO") & "' AND " &
                                                            " DTA_MOVIMENTACAO = '" & oData.DToST(CDate(.Item("DTA_MOVIMENTACAO")), False) & "' " & vbCrLf
                                    Exit For
                                End If
                            End If
                        End With
                    Next

                    ' Runs only when the loop queued at least one lot change. The statement
                    ' appended here stamps DTA_ULT_ALTERACAO on the product's active lots.
                    If oComando.CommandText <> String.Empty Then
                        oComando.CommandText &= " UPDATE TB_LOTE SET " &
                                               " DTA_ULT_ALTERACAO = GETDATE() " &
                                               " FROM TB_LOTE " & vbCrLf &
                                               " WHERE " & vbCrLf &
                                               " COD_PRODUTO = '" & sCodProd & "' AND  " & vbCrLf &
                                               " STATUS_LOTE = 'A' AND " & vbCrLf &
                                               " COD_LOJA = '" & sCodLoja & "'  " & vbCrLf
                        oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                    End If
                End If
            End If
        Catch ta As ThreadAbortException
        Catch ex As Exception
            ' Errors are wrapped and propagate into AcertaMov, which stops the run.
            Throw New Exception("VerificaLote - " & vbCrLf & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The store's billing date as the occurrences take it; empty for a store with none.
    ''' </summary>
    Private Function DtaFaturamentoOcor() As String
        ' Lote and ZeraEstoque log through this from their Catch and Finally blocks as well, so a
        ' null billing date does not cause a conversion error there.
        Return If(Publicas.drEmpresa("DTA_FATURAMENTO") Is DBNull.Value, String.Empty, _oData.DToS(CDate(Publicas.drEmpresa("DTA_FATURAMENTO"))))
    End Function

    ''' <summary>
    ''' Runs on _thZera. It acts only when the store has a billing date: it takes the next inventory
    ''' number, or "1", and runs InvMensalZera for that date, the store, the typed code and Not
    ''' ControleCheckBox.Checked. If that statement fails, the inventory is deleted and the failure
    ''' is reported. Without a billing date only the closing message and the occurrence are
    ''' produced.
    ''' </summary>
    Private Sub ZeraEstoque()
        Dim oServer As Util.Server
        Dim oData As New Auxiliares.Data
        Dim dtInv As New DataTable
        Dim oComando As New GenericCommand
        Dim oAdo As New ADOSeven.GenericSql
        Dim sNroInventario As String = New String("")
        Dim sDtaAnterior As String = New String("")
        Try

            If ProPublicas.VerDadosInicial(Me, oServer, GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, True, False, False, Auxiliares.Auxiliar.TipoConexao.TorlaFen, False) Then
                oComando.Connection = GenericCommand.GenericConnection

                If Not Publicas.drEmpresa("DTA_FATURAMENTO") Is DBNull.Value Then
                    sDtaAnterior = oData.DToS(CDate(Publicas.drEmpresa("DTA_FATURAMENTO")))

                    oComando.CommandText = LandeZaOn.NroInventario(ProPublicas.sCodLoja)

                    If oAdo.GenericReadSql(dtInv, oComando, "Inv", Nothing, True) AndAlso dtInv.Rows.Count > 0 Then
                        sNroInventario = dtInv.Rows(0)("NRO_INVENTARIO").ToString()
                    Else
                        sNroInventario = "1"
                    End If

                    oComando.CommandText = LandeZaOn.InvMensalZera(sNroInventario, sDtaAnterior, ProPublicas.sCodLoja, Trim(CodigoTextBox.Text), Not ControleCheckBox.Checked)

                    ' On failure the inventory created under sNroInventario is deleted before the
                    ' error is raised, so no partial inventory is left behind.
                    If Not oAdo.GenericExecSqlNonQuery(oComando, False, False, True, True) Then
                        oComando.CommandText = LandeZaOn.DeletaInv(ProPublicas.sCodLoja, sNroInventario)
                        oAdo.GenericExecSqlNonQuery(oComando, True, False, False, True)
                        Throw New Exception("Não Foi Possível Zerar o Estoque!")
                    End If
                End If

            Else
                Mensagem("Não Foi Possivel Conectar ao Banco de Dados.", False, True, MessageBoxIcon.Information)
            End If

        Catch ta As ThreadAbortException 'Final de Thread
        Catch ex As Exception
            Mensagem(ex.Message, False, True, MessageBoxIcon.Error)
        Finally
            Mensagem("Fim ZeraEstoque", True, False, MessageBoxIcon.None)
            Util.Registra_Ocor("ZeraEstoque!", DtaFaturamentoOcor(), ProPublicas.sCodLoja, "J", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' F7, F9 and F12 call the click handlers directly. The F7 and F12 handlers check their
    ''' button's Enabled state, so a key press cannot start a second run while one is active.
    ''' </summary>
    Private Sub FormAcerto_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F7
                    F7Button_Click(sender, New EventArgs())
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs())
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs())
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormAcerto_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler, so it runs for the button being cleared as well as
    ''' the one being set. Habilita reads only ProdutoRadioButton, so the result is the same either
    ''' way.
    ''' </summary>
    Private Sub Tipo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoteRadioButton.CheckedChanged, ProdutoRadioButton.CheckedChanged
        Try
            Habilita()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Tipo_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
