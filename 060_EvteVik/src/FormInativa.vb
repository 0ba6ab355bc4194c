' Lets the user review products found by a selection dialog and mark which ones to flag as
' inactive for one store. When the form is shown it chooses the store, runs the SQL built by
' LandeZaOn.Inativa, and loads each returned product once into the grid with its mark set. The F5,
' F6, F9 and F12 buttons, and their keys, stay disabled until that load succeeds. Clicks, F5/Space
' and F6 toggle one row or all rows, the EAN and blank-date buttons remark rows by rule, and
' QtdSelecionadoLabel holds the running count. F12 turns each marked row into a
' LandeZaOn.UpdateInativo statement, runs them in batches through the shared _oComando with
' @CODLOJA bound, then closes the form.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik
Imports Sel001

Public Class FormInativa
    ''' <summary>
    ''' Shared by the load query in FormInativa_Shown and the update batches in F12Button_Click;
    ''' FormInativa_Load sets its connection, and its parameter list is cleared and rebound before
    ''' each use.
    ''' </summary>
    Private _oComando As GenericCommand = New GenericCommand
    ''' <summary>
    ''' Runs _oComando: it reads result sets in FormInativa_Shown and executes the update batches in
    ''' F12Button_Click.
    ''' </summary>
    Private _oAdo As GenericSql = New GenericSql
    Private _sLoja As String = New String(String.Empty)
    ''' <summary>
    ''' Store picker, shown in FormInativa_Shown only when ProPublicas.bMultiloja is set; the first
    ''' entry of its arrCodLojas becomes _sLoja.
    ''' </summary>
    Private _frmLoja As FormLoja = New FormLoja
    Private _oData As Auxiliares.Data = New Auxiliares.Data
    ''' <summary>
    ''' Progress window. F12Button_Click, FormInativa_Shown and Preenche each replace it with a new
    ''' instance, and FechaShow closes it on their exit paths.
    ''' </summary>
    Private _oMsg As FrmShowAlert = New FrmShowAlert
    ''' <summary>
    ''' On/off state of EanButton, shown by red text when on; VerProd("A") gives this value as the
    ''' mark for rows whose code fails ValidaEAN.
    ''' </summary>
    Private _bEan As Boolean
    ''' <summary>
    ''' On/off state of DataButton, shown by red text when on; VerProd reads it with any sTipo other
    ''' than "A", and blank-date rows get the opposite of it as their mark.
    ''' </summary>
    Private _bData As Boolean

    ''' <summary>
    ''' Column positions in the grid built by Desenhar. codigo is 0, and selecao, the Sel checkbox,
    ''' is 4. The hidden venda and compra columns follow at 5 and 6 and have no entry here.
    ''' </summary>
    Public Enum Colunas
        codigo
        descricao
        ultvda
        uldcpa
        selecao
    End Enum


    ''' <summary>
    ''' Flips _bData and remarks blank-date rows through VerProd. Disabling the button while this
    ''' runs keeps a second click from starting another pass.
    ''' </summary>
    Private Sub DataButton_Click(sender As Object, e As EventArgs) Handles DataButton.Click
        Try

            If DataButton.Enabled Then
                DataButton.Enabled = False


                _bData = Not _bData

                If _bData Then
                    DataButton.ForeColor = Color.Red
                Else
                    DataButton.ForeColor = Color.Black
                End If

                ' With _bData now on, rows missing either date are unmarked; turning it off marks
                ' them again. Other rows keep their marks.
                VerProd("B")

                DataButton.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DataButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Re-enabled here because the exception skipped the line in the Try block that does
            ' this.
            DataButton.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Flips _bEan and remarks rows by EAN validity through VerProd, using the same
    ''' disable-while-running guard as DataButton_Click.
    ''' </summary>
    Private Sub EanButton_Click(sender As Object, e As EventArgs) Handles EanButton.Click
        Try

            If EanButton.Enabled Then
                EanButton.Enabled = False
                _bEan = Not _bEan

                If _bEan Then
                    EanButton.ForeColor = Color.Red
                Else
                    EanButton.ForeColor = Color.Black
                End If
                    
                ' Unlike the date filter, this pass touches every row. With _bEan on, only codes
                ' that fail ValidaEAN end up marked; with it off, every row is unmarked.
                VerProd("A")

                EanButton.Enabled = True

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DataButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            EanButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the mark of the current row; the F5 and Space keys also reach this handler.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Try

            If F5Button.Enabled Then

                F5Button.Enabled = False

                Marca(False)

                F5Button.Enabled = True

            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sets all rows to one mark, the opposite of the first row's mark; the F6 key also reaches
    ''' this handler.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try

            If F6Button.Enabled Then

                F6Button.Enabled = False

                Marca(True)

                F6Button.Enabled = True

            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form without writing anything; the F9 key also reaches this handler.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try

            If F9Button.Enabled Then

                F9Button.Enabled = False

                Sair()

                F9Button.Enabled = True

            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the inactive flag for every marked row, then closes the form; the F12 key also
    ''' reaches this handler.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Dim iQtd As Int32 = 0
        Dim sSql As System.Text.StringBuilder = New System.Text.StringBuilder

        Try

            If F12Button.Enabled Then
                F12Button.Enabled = False

                ' With no rows nothing is written, but the form still closes below.
                If ProdutoDataGridView.Rows.Count > 0 Then
                    _oMsg = New FrmShowAlert()
                    _oMsg.lblMSG.Text = "Excluindo Produtos"
                    _oMsg.Refresh()
                    _oMsg.Show(Me)

                    _oComando.CommandText = String.Empty
                    _oComando.Parameters.Clear()
                    ' Bound once; every batch command below reuses this same parameter list.
                    _oComando.Parameters.AddWithValue("@CODLOJA", _sLoja)

                    For Linha As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        ' The count shown is the last index, so for 10 rows the message ends at
                        ' "Produtos 9 de 9".
                        _oMsg.lblMSG.Text = "Produtos " & Linha & " de " & ProdutoDataGridView.Rows.Count - 1
                        _oMsg.Refresh()

                        With ProdutoDataGridView.Rows(Linha)
                            ' Reads the Sel checkbox by its Colunas position; the value is a
                            ' Boolean because Desenhar sets TrueValue and FalseValue.
                            If .Cells(Colunas.selecao).Value Then
                                iQtd = iQtd + 1
                                sSql.AppendLine(LandeZaOn.UpdateInativo(.Cells(Colunas.codigo).Value))
                                ' Every 500th marked row sends the buffered statements and clears
                                ' the buffer. With 1,200 marked rows, batches go at 500 and 1,000,
                                ' and the last 200 go after the loop.
                                If iQtd > 0 AndAlso iQtd Mod 500 = 0 AndAlso sSql.ToString <> String.Empty Then
                                    _oMsg.lblMSG.Text = "Gravando Produtos"
                                    _oMsg.Refresh()
                                    _oComando.CommandText = sSql.ToString
                                    _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, False)
                                    sSql.Clear()
                                End If
                            End If
                        End With
                    Next
                    If sSql.ToString <> String.Empty Then
                        _oMsg.lblMSG.Text = "Gravando Produtos"
                        _oMsg.Refresh()
                        _oComando.CommandText = sSql.ToString
                        ' This trailing batch passes True as the fourth argument, where the
                        ' in-loop batches pass False. It runs only when statements remain, so a
                        ' marked count that is an exact multiple of 500, such as 1,000, makes no
                        ' call here.
                        _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, False)

                    End If

                    Call FechaShow(_oMsg)
                End If

                ' Reached whether or not any rows were written.
                Sair()


                F12Button.Enabled = True
            End If

        Catch ex As Exception
            Call FechaShow(_oMsg)
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not F12Button.Enabled Then
                F12Button.Enabled = True
            End If
        Finally
            Call FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the clicked row's mark. RowIndex is -1 for a header click, so sorting by a column
    ''' header leaves marks alone.
    ''' </summary>
    Private Sub ProdutoDataGridView_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles ProdutoDataGridView.CellClick
        Try

            If e.RowIndex >= 0 Then
                Marca(False)
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_CellClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the columns in the order Preenche passes values to Rows.Add: code, description, sale
    ''' and purchase text, the Sel checkbox, then the hidden venda and compra dates used for
    ''' sorting.
    ''' </summary>
    Private Sub Desenhar()

        Dim dgvChk As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn
        Try

            ' Boolean true and false values let Marca, VerProd and F12Button_Click use the cell
            ' value directly as a Boolean.
            dgvChk.TrueValue = True
            dgvChk.FalseValue = False
            dgvChk.HeaderText = ""
            dgvChk.Name = "Sel"
            dgvChk.Width = 30

            With Me.ProdutoDataGridView

                .Columns.Add("CODIGO", "Código")
                .Columns("CODIGO").Width = 150
                .Columns("CODIGO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("CODIGO").Visible = True

                .Columns.Add("Descricao", "Descrição")
                .Columns("Descricao").Width = 350
                .Columns("Descricao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("Descricao").Visible = True

                .Columns.Add("UltVda", "Ultima Venda")
                .Columns("UltVda").Width = 100
                .Columns("UltVda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("UltVda").Visible = True

                .Columns.Add("UltCpa", "Ultima Compra")
                .Columns("UltCpa").Width = 100
                .Columns("UltCpa").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("UltCpa").Visible = True

                .Columns.Add(dgvChk)


                .Columns.Add("venda", "venda")
                .Columns("venda").Width = 70
                .Columns("venda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' Typed as Date so ProdutoDataGridView_SortCompare can order rows by real dates
                ' instead of by display text.
                .Columns("venda").ValueType = GetType(Date)
                .Columns("venda").Visible = False

                .Columns.Add("compra", "compra")
                .Columns("compra").Width = 70
                .Columns("compra").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("compra").ValueType = GetType(Date)
                .Columns("compra").Visible = False

            End With


        Catch ex As Exception
            Throw New Exception("Preenche" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves F5, F6, F9 and F12 disabled until FormInativa_Shown has loaded products. Each handler
    ''' checks Enabled, so their keys in FormInativa_KeyDown do nothing before then.
    ''' </summary>
    Private Sub FormInativa_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            _bEan = False
            _bData = False
            ' Uses the shared application connection for both the product query and the
            ' inactivation updates.
            _oComando.Connection = GenericCommand.GenericConnection
            Call HabilitaBotao(False)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInativa_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole setup after the form appears: pick the store, pick the selection, build and
    ''' run the query, then fill the grid. Every path that does not end with a filled grid closes
    ''' the form.
    ''' </summary>
    Private Sub FormInativa_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim oSel As ProPublicas.PadraoSelecao = New ProPublicas.PadraoSelecao
        Dim frmSel As FrmSel001 = New FrmSel001
        Dim sSql As String = New String(String.Empty)
        Dim sMsg As String = New String(String.Empty)
        Dim ds As New DataSet

        Try
            ' The same message serves an empty selection SQL, a failed read and a read that
            ' returns no tables.
            sMsg = "Não Existe Produto(s) Para Essa Seleção."

            If ProPublicas.bMultiloja Then
                _frmLoja.bUnico = True
                _frmLoja.ShowDialog(Me)
                ' When the store dialog is left through bSair, the default ProPublicas.sCodLoja is
                ' used instead of a picked store.
                If _frmLoja.bSair Then
                    _sLoja = ProPublicas.sCodLoja
                Else
                    _sLoja = _frmLoja.arrCodLojas(0)
                End If
            Else
                _sLoja = ProPublicas.sCodLoja
            End If


            frmSel = New FrmSel001
            frmSel.sTipo = "I"

            frmSel.ShowDialog(Me)

            ' A cancelled selection, or one with no rows while bTodos is off, skips this block and
            ' reaches Sair below.
            If Not frmSel.Sair Then

                If frmSel.dtSel.Rows.Count > 0 OrElse frmSel.bTodos Then

                    ' With bTodos, the dialog's single oSelecionado yields one query. Otherwise
                    ' each dtSel row is copied into its own PadraoSelecao, and their queries are
                    ' concatenated into one command text.
                    If frmSel.bTodos Then
                        oSel = frmSel.oSelecionado
                        ' bCompra is set to True in both branches before LandeZaOn.Inativa builds
                        ' the SQL.
                        oSel.bCompra = True
                        sSql = LandeZaOn.Inativa(oSel)
                    Else

                        For i As Integer = 0 To frmSel.dtSel.Rows.Count - 1
                            oSel = New ProPublicas.PadraoSelecao
                            With frmSel.dtSel
                                oSel.bCompra = True
                                oSel.dDias = .Rows(i)("NRO_DIA")
                                oSel.iDiasNVda = .Rows(i)("NRO_DIASVDA")
                                oSel.sEstDe = .Rows(i)("ESTOQUE_DE")
                                oSel.sEstAte = .Rows(i)("ESTOQUE_ATE")

                                oSel.dPrecode = .Rows(i)("PRECO_DE")
                                oSel.dPrecoate = .Rows(i)("PRECO_ATE")

                                oSel.dEmb = .Rows(i)("QTA_EMBALAGEM")
                                oSel.dMin = .Rows(i)("ESTOQUE_MINIMO")
                                oSel.dValoripi = .Rows(i)("VALOR_IPI")
                                oSel.cCurva = .Rows(i)("CURVA").ToString()

                                oSel.sDescricaode = .Rows(i)("DESCRICAO_DE").ToString()
                                oSel.sDescricaoate = .Rows(i)("DESCRICAO_ATE").ToString()
                                oSel.sSubstancia = .Rows(i)("COD_SUBSTANCIA").ToString()
                                oSel.sFabricante = .Rows(i)("COD_FABRICANTE").ToString()
                                oSel.sFornecedor = .Rows(i)("COD_FORNECEDOR").ToString()
                                oSel.sLinha = .Rows(i)("COD_LINHA").ToString()
                                oSel.sAtributo1 = .Rows(i)("COD_ATRIBUTO_1").ToString()
                                oSel.sAtributo2 = .Rows(i)("COD_ATRIBUTO_2").ToString()

                                oSel.sCurvaqtd = .Rows(i)("CURVA_ABCQ").ToString()
                                oSel.sCurvavalor = .Rows(i)("CURVA_ABCV").ToString()
                                oSel.sKit = .Rows(i)("FLAG_KIT").ToString()
                                oSel.sTipo = .Rows(i)("COD_TIPO_PRODUTO").ToString()

                                oSel.sEndereco = .Rows(i)("COD_ENDERECO_PRODUTO").ToString()
                                oSel.sGrupo = .Rows(i)("COD_GRUPO_PRODUTO").ToString()
                                oSel.sClassificacao = .Rows(i)("COD_CLASSIFICACAO").ToString()
                                oSel.sTributacao = .Rows(i)("COD_TRIBUTACAO").ToString()
                                oSel.sTributacaoporcentagen = .Rows(i)("PER_TRIBUTACAO").ToString()
                                oSel.sSituacao = .Rows(i)("COD_SITUACAO").ToString()
                                ' An empty FLAG_STATUS falls back to "A".
                                If .Rows(i)("FLAG_STATUS").ToString() = String.Empty Then
                                    oSel.sStatus = "A"
                                Else
                                    oSel.sStatus = .Rows(i)("FLAG_STATUS").ToString()
                                End If


                                oSel.sVencimento = .Rows(i)("DTA_VENCIMENTO").ToString()

                                oSel.iRankingqtdde = .Rows(i)("RANKING_QDE").ToString()
                                oSel.iRankingqtdate = .Rows(i)("RANKING_QATE")
                                oSel.dRankingvalorde = .Rows(i)("RANKING_VDE").ToString()
                                oSel.dRankingvalorate = .Rows(i)("RANKING_VATE").ToString()
                                oSel.sMenorque = .Rows(i)("MENOR_QUE").ToString()
                                oSel.sMaiorque = .Rows(i)("MAIOR_QUE").ToString()
                                oSel.sPrecode = .Rows(i)("DTA_PRECODE").ToString()
                                oSel.sPrecoate = .Rows(i)("DTA_PRECOATE").ToString()
                                ProPublicas.sCodLoja = .Rows(i)("COD_LOJA").ToString()
                                oSel.sVendade = .Rows(i)("VENDA_DE").ToString()
                                oSel.sVendaate = .Rows(i)("VENDA_ATE").ToString()
                                oSel.sCodPromo = .Rows(i)("COD_PROMOCAO").ToString()
                                oSel.sPbm = .Rows(i)("COD_PBM").ToString()
                                ' Only the literal "S" sets bVenda and bOrcamento; any other
                                ' value, including empty, leaves them False.
                                oSel.bVenda = .Rows(i)("FLG_VENDAS").ToString() = "S"
                                oSel.bOrcamento = .Rows(i)("FLG_ORCAMENTOS").ToString() = "S"
                            End With
                            sSql = sSql & LandeZaOn.Inativa(oSel)
                        Next

                    End If

                    If sSql <> String.Empty Then
                        _oMsg = New FrmShowAlert()
                        _oMsg.lblMSG.Text = "Selecionando Produtos"
                        _oMsg.Show(Me)
                        _oMsg.Refresh()
                        With _oComando
                            .CommandText = sSql

                            With .Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", _sLoja)
                            End With

                            ' ds may hold more than one table. Each is passed to Preenche, whose
                            ' VerificaProduto check keeps a product code found in several tables
                            ' to one grid row.
                            If _oAdo.GenericReadSql(ds, _oComando, "Produtos", Nothing, True) Then
                                If ds.Tables.Count > 0 Then
                                    _oMsg.Refresh()
                                    For i As Integer = 0 To ds.Tables.Count - 1
                                        _oMsg.Refresh()
                                        ' Closed before Preenche, which opens its own progress
                                        ' window for its row loop.
                                        Call FechaShow(_oMsg)
                                        Call Preenche(ds.Tables(i))
                                    Next
                                    Call FechaShow(_oMsg)

                                    ProdutoDataGridView.Select()
                                    ' Buttons are enabled once tables were read, even if every
                                    ' table was empty and the grid has no rows.
                                    HabilitaBotao(True)
                                Else
                                    MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Call Sair()
                                End If
                            Else
                                MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Call Sair()
                            End If
                        End With
                    Else
                        MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Call Sair()

                    End If
                    Me.Opacity = 100
                    ' Leaving here keeps the form open for marking; the Sair below runs only for a
                    ' cancelled or empty selection.
                    Exit Sub
                End If
            End If

            Call Sair()

        Catch ex As Exception
            Me.Opacity = 100
            MessageBox.Show(Me, ex.Message, "Erro FormInativa_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Call Sair()
        Finally
            Call FechaShow(_oMsg)
        End Try
    End Sub

   
    ''' <summary>
    ''' Copies the current row's code, description and date text into the labels, and returns that
    ''' row's index through iRow for ProdutoDataGridView_SelectionChanged.
    ''' </summary>
    Private Sub Grid(ByRef iRow As Int32)
        Try


            If ProdutoDataGridView.RowCount > 0 Then
                iRow = -1
                iRow = ProdutoDataGridView.CurrentRow.Index

                With ProdutoDataGridView.Rows(iRow)

                    CodigoLabel.Text = .Cells(0).Value
                    DescricaoLabel.Text = .Cells(1).Value
                    UltvdaLabel.Text = .Cells(2).Value
                    UltCpaLabel.Text = .Cells(3).Value
                End With
            End If


        Catch ex As Exception
            Throw New Exception("Grid" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Enables or disables the four action buttons together; DataButton and EanButton are not
    ''' touched.
    ''' </summary>
    Private Sub HabilitaBotao(ByVal bHab As Boolean)
        Try


            F5Button.Enabled = bHab
            F6Button.Enabled = bHab

            F9Button.Enabled = bHab
            F12Button.Enabled = bHab

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro HabilitaBotao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Toggles marks and adjusts the count held in QtdSelecionadoLabel instead of recounting the
    ''' grid. With bTodos every row takes the opposite of the first row's mark; otherwise only the
    ''' current row flips.
    ''' </summary>
    Private Sub Marca(ByVal bTodos As Boolean)
        Dim bValor As Boolean
        Dim bAnterior As Boolean
        Dim iCurrent As Integer = 0
        Dim iSel As Integer = 0

        Try

            ' Starts from the label's text. Non-numeric text makes Convert.ToInt32 throw, and the
            ' catch below reports it before any mark has changed.
            iSel = Convert.ToInt32(QtdSelecionadoLabel.Text)

            If ProdutoDataGridView.Rows.Count > 0 Then
                If bTodos Then
                    ' iCurrent is still 0 here, so the first row decides. Rows marked True, False,
                    ' True with count 2 all become False; the loop subtracts 1 for each of the two
                    ' that were set, and the count ends at 0.
                    bValor = Not ProdutoDataGridView.Rows(iCurrent).Cells("sel").Value
                    For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        Dim oCell As DataGridViewCell = ProdutoDataGridView.Rows(i).Cells("sel")
                        bAnterior = oCell.Value
                        oCell.Value = bValor
                        ' Only rows whose mark actually changes move the count.
                        If bValor AndAlso Not bAnterior Then
                            iSel = iSel + 1
                        ElseIf Not bValor And bAnterior Then
                            iSel = iSel - 1
                        End If
                    Next

                Else
                    iCurrent = ProdutoDataGridView.CurrentRow.Index
                    bValor = Not ProdutoDataGridView.Rows(iCurrent).Cells("sel").Value
                    ProdutoDataGridView.Rows(iCurrent).Cells("sel").Value = bValor

                    If bValor Then
                        iSel = iSel + 1
                    Else
                        iSel = iSel - 1
                    End If

                End If

                QtdSelecionadoLabel.Text = iSel
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Marca", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one result table's products to the grid, marking each new row and skipping codes
    ''' already present, then sets both count labels. FormInativa_Shown calls it once per table.
    ''' </summary>
    Private Sub Preenche(ByVal dtProduto As DataTable)
        Dim sUltVda As String = New String(String.Empty)
        Dim sUltCpa As String = New String(String.Empty)
        Dim dtVda As Date
        Dim dtCpa As Date

        Try
            ' Columns are built on the first call only, so later tables reuse them.
            If ProdutoDataGridView.ColumnCount = 0 Then
                Call Desenhar()
            End If

            If dtProduto.Rows.Count > 0 Then
                _oMsg = New FrmShowAlert()
                _oMsg.lblMSG.Text = "Selecionando Produtos"
                _oMsg.Show(Me)
                _oMsg.Refresh()
                For i As Integer = 0 To dtProduto.Rows.Count - 1
                    Dim oRow As DataRow = dtProduto.Rows(i)
                    _oMsg.lblMSG.Text = "Produtos " & i & " de " & dtProduto.Rows.Count - 1
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    ' VerificaProduto scans the whole grid, so loading n products costs on the
                    ' order of n squared comparisons. Codes are trimmed both here and when stored,
                    ' so the comparison is on the same text.
                    If Not (VerificaProduto(oRow("COD_PRODUTO").ToString().Trim())) Then
                        sUltVda = String.Empty
                        sUltCpa = String.Empty
                        ' A missing date keeps 1900-01-01 in the hidden sort column and empty
                        ' display text. It then sorts before any real date in ascending order, and
                        ' VerProd sees it as blank.
                        dtVda = _oData.SToD("19000101")
                        dtCpa = _oData.SToD("19000101")
                        If oRow("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                            sUltVda = _oData.DToC(oRow("DTA_ULTIMA_VENDA"))
                            dtVda = oRow("DTA_ULTIMA_VENDA")
                        End If

                        If oRow("DTA_ULTIMA_COMPRA") IsNot DBNull.Value Then
                            sUltCpa = _oData.DToC(oRow("DTA_ULTIMA_COMPRA"))
                            dtCpa = oRow("DTA_ULTIMA_COMPRA")
                        End If

                        ' Argument order must match the columns from Desenhar; the True in fifth
                        ' place is the Sel mark.
                        ProdutoDataGridView.Rows.Add(oRow("COD_PRODUTO").ToString().Trim(), oRow("DSC_PRODUTO").ToString().Trim(), sUltVda, sUltCpa, True, dtVda, dtCpa)
                    End If

                Next

                ' Both counts reflect all rows in the grid, which start marked.
                QtdProdutoLabel1.Text = ProdutoDataGridView.Rows.Count
                QtdSelecionadoLabel.Text = ProdutoDataGridView.Rows.Count

            End If


        Catch ex As Exception
            Throw New Exception("Preenche" & vbNewLine & ex.Message)
        Finally
            Call FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form; every exit path, including the one after F12 saves, goes through here.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()

        Catch ex As Exception
            Throw New Exception("Sair" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Remarks rows by rule, then recounts the marks into QtdSelecionadoLabel. sTipo "A" checks
    ''' codes with ValidaEAN against _bEan; any other value checks for blank sale or purchase text
    ''' against _bData.
    ''' </summary>
    Private Sub VerProd(ByVal sTipo As String)

        Dim oMsg As FrmShowAlert = New FrmShowAlert

        Try

            If ProdutoDataGridView.RowCount > 0 Then
                If sTipo = "A" Then
                    oMsg.lblMSG.Text = "Verificando Ean Iválido."
                    oMsg.Show(Me)
                    oMsg.lblMSG.Refresh()
                    oMsg.Refresh()
                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        ' Counts here are 1-based, running from "Produto 1 de 10" to "Produto 10
                        ' de 10".
                        oMsg.lblMSG.Text = "Produto " & i + 1 & " de " & ProdutoDataGridView.RowCount
                        oMsg.lblMSG.Refresh()
                        oMsg.Refresh()
                        With ProdutoDataGridView.Rows(i)
                            If Not ValidaEAN(.Cells("CODIGO").Value) Then
                                .Cells("SEL").Value = _bEan
                            Else
                                .Cells("SEL").Value = False
                            End If
                        End With
                    Next
                Else
                    oMsg.lblMSG.Text = "Verificando Data em Branco."
                    oMsg.Show(Me)
                    oMsg.lblMSG.Refresh()
                    oMsg.Refresh()

                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        oMsg.lblMSG.Text = "Produto " & i + 1 & " de " & ProdutoDataGridView.RowCount
                        oMsg.lblMSG.Refresh()
                        oMsg.Refresh()
                        With ProdutoDataGridView.Rows(i)
                            ' Preenche leaves this text empty for a missing date. A row with
                            ' either date blank is remarked; rows with both dates keep their
                            ' current mark.
                            If .Cells("ULTVDA").Value = String.Empty OrElse .Cells("ULTCPA").Value = String.Empty Then
                                .Cells("SEL").Value = Not _bData
                            End If
                        End With
                    Next
                End If

                ' The marks changed above, so the selected count is taken again from the rows.
                Dim iSel As Integer = 0
                For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                    If ProdutoDataGridView.Rows(i).Cells("SEL").Value Then
                        iSel = iSel + 1
                    End If
                Next
                QtdSelecionadoLabel.Text = iSel

            End If

        Catch ex As Exception
            ' Wrapped so the calling button handler shows the message and re-enables its button.
            Throw New Exception("VerProd " & vbNewLine & ex.Message)
        Finally
            FechaShow(oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when any row's CODIGO cell equals sCodProduto, scanning in order and stopping
    ''' at the first match; an empty grid returns False.
    ''' </summary>
    Private Function VerificaProduto(ByVal sCodProduto As String) As Boolean
        Dim bRet As Boolean
        Try

            bRet = False

            If ProdutoDataGridView.RowCount > 0 Then
                For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                    If ProdutoDataGridView.Rows(i).Cells("CODIGO").Value = sCodProduto Then
                        bRet = True
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            Throw New Exception("VerificaProduto" & vbNewLine & ex.Message)
        End Try

        Return bRet
    End Function


    ''' <summary>
    ''' Maps keys onto the button handlers, each of which checks its button's Enabled before acting.
    ''' Space toggles the current row like F5, and F7 and F8 do nothing.
    ''' </summary>
    Private Sub FormInativa_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try


            Select Case e.KeyValue
                Case Keys.F5, Keys.Space
                    Call F5Button_Click(sender, New EventArgs())

                Case Keys.F6
                    Call F6Button_Click(sender, New EventArgs())

                Case Keys.F9
                    Call F9Button_Click(sender, New EventArgs())
                Case Keys.F12
                    Call F12Button_Click(sender, New EventArgs())
                Case Keys.F7
                Case Keys.F8
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormInativa_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the detail labels in step with the current row and parks the current cell on the Sel
    ''' checkbox.
    ''' </summary>
    Private Sub ProdutoDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ProdutoDataGridView.SelectionChanged
        Dim iLinha As Int32 = 0
        Try

            If ProdutoDataGridView.RowCount > 0 Then
                Call Grid(iLinha)
                ' Column 4 is the Sel checkbox. The current cell moves to it on the row Grid just
                ' read; only when it is elsewhere, as Mono raises SelectionChanged again for the move.
                If ProdutoDataGridView.CurrentCell IsNot ProdutoDataGridView.Rows(iLinha).Cells(4) Then
                    ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(iLinha).Cells(4)
                End If
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdutoDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Custom ordering for the two date columns only; other columns keep the grid's default
    ''' comparison because Handled stays False.
    ''' </summary>
    Private Sub ProdutoDataGridView_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles ProdutoDataGridView.SortCompare

        Try

            ' UltVda and UltCpa hold display text, so their rows are compared by the hidden venda
            ' and compra date cells; the grid applies the sort direction.
            If e.Column.Name = "UltVda" Then
                ' Comparer.Default compares the Date values. Rows with no date carry 1900-01-01
                ' from Preenche, so they compare as earliest.
                e.SortResult = System.Collections.Comparer.Default.Compare(ProdutoDataGridView.Rows(e.RowIndex1).Cells("venda").Value, ProdutoDataGridView.Rows(e.RowIndex2).Cells("venda").Value)
                e.Handled = True
            ElseIf e.Column.Name = "UltCpa" Then
                e.SortResult = System.Collections.Comparer.Default.Compare(ProdutoDataGridView.Rows(e.RowIndex1).Cells("compra").Value, ProdutoDataGridView.Rows(e.RowIndex2).Cells("compra").Value)
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_SortCompare", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
