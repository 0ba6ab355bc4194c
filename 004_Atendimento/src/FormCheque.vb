' Collects the cheques that pay the amount the caller puts in _dValor, in a grid whose columns
' follow the Cheque enum. It hands them back in _dtCheque, with _dValor replaced by their sum. On
' load the grid is built once and is then either refilled from a _dtCheque the caller already
' filled or started as one cheque for the whole amount, dated on DTA_FATURAMENTO of
' Publicas.drEmpresa. Typing a quantity on that single row splits the amount into cheques with
' consecutive numbers and monthly dates, and each edited cell is checked against the local bank
' and customer tables, with FormClienCheque over a remote connection and a blocked-customer
' authorization as fallbacks. F12 validates every row, builds the returned table and closes; F9
' closes with _dValor set to zero; F8 restarts from one cheque.
Imports Conexao
Imports Auxiliares
Imports Almevik

Public Class FormCheque

#Region "[ DECLARAÇÕES ]"

    ''' <summary>
    ''' Runs every lookup of this form through _oComandoLocal, whose CommandText is overwritten
    ''' before each read.
    ''' </summary>
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' Starts True and turns False for the rest of the form's life the first time the remote
    ''' connection fails, so later unknown CPF/CNPJ numbers skip the remote attempt and go straight
    ''' to the offline message.
    ''' </summary>
    Private _bOnline As Boolean = True
    ''' <summary>
    ''' Opened by FuncoesClass.ConectarLocal in FormCheque_Load; every bank and customer lookup
    ''' depends on it.
    ''' </summary>
    Private _oComandoLocal As New GenericCommand
    ''' <summary>
    ''' Only handed to FuncoesClass.ConectarRemoto before FormClienCheque is shown; this form runs
    ''' no query on it.
    ''' </summary>
    Private _oComandoON As New GenericCommand
    ''' <summary>
    ''' Converts between grid text and dates (CToD, CToDT, DToC, DToDT) for the date column and the
    ''' DTA_FATURAMENTO comparisons.
    ''' </summary>
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' CPF/CNPJ numbers whose blocked status was already authorized, each followed by ";", so the
    ''' question is asked once per number; IniciaTela empties it, so after F8 the question is asked
    ''' again.
    ''' </summary>
    Private _sBloqueio As String = String.Empty

    ''' <summary>
    ''' Optional input set by the caller before showing the form; IniciaTela puts it, formatted, in
    ''' the first row only when ValidCGCPF accepts it.
    ''' </summary>
    Public _sCnpjCpf As String = String.Empty

    ''' <summary>
    ''' Each member's value is a grid column index, and its name is both the grid column name and
    ''' the _dtCheque column name, so DesenhaGrid, PreencheTela and F12Button_Click rely on this
    ''' exact order.
    ''' </summary>
    Public Enum Cheque
        QTD_CHEQUES = 0
        NRO_CPFCNPJ = 1
        COD_BANCO = 2
        NRO_AGENCIA = 3
        NRO_CHEQUE = 4
        VLR_CHEQUE = 5
        DTA_CHEQUE = 6
        COD_CLIENTE = 7
    End Enum
    'Retorno
    Public _dtCheque As New DataTable
    ''' <summary>
    ''' Holds the amount to split while the form is open. It becomes the sum of the grid values on
    ''' F12 and zero (Decimal's Nothing) on F9; closing any other way leaves it as it was.
    ''' </summary>
    Public _dValor As Decimal = Nothing

#End Region


#Region "[ BOTÕES ]"

    ''' <summary>
    ''' Discards the grid and the returned table but keeps _dValor, so the restarted single row
    ''' again carries the full amount.
    ''' </summary>
    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click

        Try
            If MessageBox.Show(Me, "Confirma Limpeza de Cheques?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                LimpaTela()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try
            If MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                ' The caller reads zero as the result of an abandoned entry; _dtCheque keeps
                ' whatever it held before.
                _dValor = Nothing
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        ' This row count is written into QTD_CHEQUES of every returned row, whatever the grid's
        ' own quantity cells hold.
        Dim iCountQtd = ChequeDataGridView.Rows.Count

        Try
            F12Button.Select()

            If MessageBox.Show(Me, "Confirma Cheque(s) Informado(s) ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim dSoma As Decimal = Nothing
                _dtCheque = New DataTable

                ' The columns are added without a type, so every value in the returned table is a
                ' String, VLR_CHEQUE and DTA_CHEQUE included.
                With _dtCheque
                    .Columns.Add("QTD_CHEQUES")
                    .Columns.Add("NRO_CPFCNPJ")
                    .Columns.Add("COD_BANCO")
                    .Columns.Add("NRO_AGENCIA")
                    .Columns.Add("NRO_CHEQUE")
                    .Columns.Add("VLR_CHEQUE")
                    .Columns.Add("DTA_CHEQUE")
                    .Columns.Add("COD_CLIENTE")

                    For iCnt As Integer = 0 To ChequeDataGridView.Rows.Count - 1

                        ' The customer must be identified only when there is more than one cheque.
                        ' On the first row that fails, the table is emptied, the form stays open
                        ' and _dValor keeps the original amount.
                        If Not VerificaCampos(iCnt, ChequeDataGridView.Rows.Count > 1) Then
                            _dtCheque = New DataTable
                            Exit Sub
                        End If

                        ' NRO_CPFCNPJ is stored without dots, dashes and slashes, e.g.
                        ' "123.456.789-00" becomes "12345678900"; the other cells are only trimmed
                        ' and keep the text shown in the grid.
                        With ChequeDataGridView.Rows(iCnt)
                            ' QTD_CHEQUES
                            ' NRO_CPFCNPJ
                            ' COD_BANCO
                            ' NRO_AGENCIA
                            ' NRO_CHEQUE
                            ' VLR_CHEQUE
                            ' DTA_CHEQUE
                            ' COD_CLIENTE

                            _dtCheque.Rows.Add(iCountQtd, Trim(Convert.ToString(.Cells(1).Value).Replace(".", "").Replace("-", "").Replace("/", "")), _
                                 Convert.ToString(.Cells(2).Value).Trim, Convert.ToString(.Cells(3).Value).Trim, _
                                 Convert.ToString(.Cells(4).Value).Trim, Convert.ToString(.Cells(5).Value).Trim, _
                                 Convert.ToString(.Cells(6).Value).Trim, Convert.ToString(.Cells(7).Value).Trim)

                            ' Late-bound addition of the cell value to a Decimal; a value that
                            ' cannot be converted raises an exception, the Catch shows its message
                            ' and the form stays open.
                            dSoma += ChequeDataGridView.Rows(iCnt).Cells(5).Value

                        End With
                    Next
                End With

                ' The sum of the grid values is returned rather than the original amount, so a
                ' value the user edited in VLR_CHEQUE changes the total the caller receives.
                _dValor = dSoma
                Sair()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region "[ FINCÕES ]"

    ''' <summary>
    ''' Expands the single first row into the number of cheques typed in its QTD_CHEQUES cell. It is
    ''' called on Enter in the quantity or CPF/CNPJ column and on Down in the quantity column.
    ''' Quantity changes are accepted only while the grid has one row. Example: one row, quantity 3
    ''' and a CPF/CNPJ filled in, so CalcCheque(3, …) appends rows 1 and 2.
    ''' </summary>
    Private Sub AddCheque(iRow As Integer)

        Try
            ' Nothing to do when the quantity already matches the rows, which covers Enter on the
            ' untouched "1" of the starting row.
            If ChequeDataGridView.Rows.Count = ChequeDataGridView.Rows(iRow).Cells(Cheque.QTD_CHEQUES).Value Then
                Exit Sub
            End If

            ' An empty, non-numeric, zero or negative quantity, or any change once more than one
            ' row exists, is refused and the cell is put back to the current row count.
            If ChequeDataGridView.Rows(iRow).Cells(Cheque.QTD_CHEQUES).Value = String.Empty OrElse _
                Not IsNumeric((ChequeDataGridView.Rows(iRow).Cells(Cheque.QTD_CHEQUES).Value)) OrElse _
                    ChequeDataGridView.Rows(iRow).Cells(Cheque.QTD_CHEQUES).Value <= 0 OrElse _
                    ChequeDataGridView.Rows.Count > 1 Then

                MessageBox.Show(Me, "Não é Possível a Alteração de Quantidade de Cheques .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ChequeDataGridView.Rows(iRow).Cells(Cheque.QTD_CHEQUES).Value = ChequeDataGridView.Rows.Count
                ChequeDataGridView.Rows(iRow).Cells(Cheque.QTD_CHEQUES).Selected = True
                Exit Sub

            End If

            ' More than one cheque needs an identified customer, so focus moves to the CPF/CNPJ
            ' cell of the same row; the typed quantity stays, and Enter on that cell calls
            ' AddCheque again to finish the split.
            If ChequeDataGridView.Rows(iRow).Cells(Cheque.NRO_CPFCNPJ).Value = String.Empty Then
                MessageBox.Show(Me, "Para Adicionar 2 Ou Mais Cheques é Necessário Identificar o Cliente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ChequeDataGridView.Rows(iRow).Cells(Cheque.QTD_CHEQUES).Selected = False
                ChequeDataGridView.Rows(iRow).Cells(Cheque.NRO_CPFCNPJ).Selected = True
                ChequeDataGridView.CurrentCell = ChequeDataGridView.Item(Cheque.NRO_CPFCNPJ, iRow)
                Exit Sub
            End If

            CalcCheque(ChequeDataGridView.Rows(iRow).Cells(Cheque.QTD_CHEQUES).Value, Nothing, iRow, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AddCheque", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Splits _dValor over iQtdCheque cheques, each share being _dValor / iQtdCheque passed through
    ''' FormatDec, with row 0 absorbing whatever the shares fail to add up to. With bAdd True, rows
    ''' 1 to iQtdCheque-1 are appended as copies of row 0 with the next cheque number and one more
    ''' month. With bAdd False, only the VLR_CHEQUE of row iRow is rewritten with the share. Row 0's
    ''' value is written last in both cases.
    ''' </summary>
    Private Sub CalcCheque(iQtdCheque As Integer, iCol As Integer, iRow As Integer, bAdd As Boolean)

        Dim dVlrCheque As Decimal = Nothing
        Dim dUltVlr As Decimal = Nothing
        Dim dDiferenca As Decimal = Nothing
        Dim sNro As String = String.Empty
        Dim dCheque As Date = Nothing

        Try
            ' A quantity of zero divides by zero and ends in the Catch; AddCheque refuses zero and
            ' the value column passes the row count, which is at least 1.
            dUltVlr = Publicas.objAUX.FormatDec(_dValor / iQtdCheque, ProPublicas.iCasasVlr, False)
            ' Rounding check: if FormatDec turns 100 / 3 into 33.33, then 33.33 × 3 − 100 is
            ' −0.01, not zero, and the first cheque must carry the remainder.
            dDiferenca = Publicas.objAUX.FormatDec((dUltVlr * iQtdCheque) - _dValor, ProPublicas.iCasasVlr, True)

            If dDiferenca <> 0 Then

                If dDiferenca < 0 Then dDiferenca *= -1
                ' Row 0 gets _dValor minus the other shares; in the example 100 − 33.33 × 2 =
                ' 33.34, so the cheques still add up to 100.
                dDiferenca = Publicas.objAUX.FormatDec(_dValor - (dUltVlr * (iQtdCheque - 1)), ProPublicas.iCasasVlr, True)

            Else
                ' When the shares divide exactly, row 0 gets the same share as the others; with
                ' one cheque that is the whole amount.
                dDiferenca = dUltVlr
            End If

            ' The first row's date is the base, and each new row adds one month to the previous
            ' new row; DateTime.AddMonths clamps to the month's length, so a start on day 31 lands
            ' on the last day of a shorter month and keeps that day afterwards.
            dCheque = _oData.CToDT(ChequeDataGridView.Rows(0).Cells(Cheque.DTA_CHEQUE).Value)

            ' Only a numeric first cheque number is continued, and going through Int64 drops
            ' leading zeros: "000123" gives 124, 125 and so on for the new rows. A blank or
            ' non-numeric number leaves the new rows' numbers empty.
            If ChequeDataGridView.Rows(0).Cells(Cheque.NRO_CHEQUE).Value <> String.Empty AndAlso _
                IsNumeric((ChequeDataGridView.Rows(0).Cells(Cheque.NRO_CHEQUE).Value)) Then
                sNro = Convert.ToInt64(ChequeDataGridView.Rows(0).Cells(Cheque.NRO_CHEQUE).Value)
            End If

            For iCnt As Integer = 1 To iQtdCheque - 1

                If bAdd Then

                    If sNro <> String.Empty Then sNro = Convert.ToInt64(sNro) + 1

                    dCheque = dCheque.AddMonths(1)

                    With Me.ChequeDataGridView
                        ' New rows take iQtdCheque as their quantity and copy CPF/CNPJ, bank,
                        ' agency and the hidden COD_CLIENTE from row 0 as they stand at the moment
                        ' of the split; later edits of row 0 don't reach them.
                        .Rows.Add(iQtdCheque, ChequeDataGridView.Rows(0).Cells(Cheque.NRO_CPFCNPJ).Value, _
                                  ChequeDataGridView.Rows(0).Cells(Cheque.COD_BANCO).Value, _
                                  ChequeDataGridView.Rows(0).Cells(Cheque.NRO_AGENCIA).Value, _
                                  sNro, Publicas.objAUX.FormatDec(dUltVlr, ProPublicas.iCasasVlr, True), _
                                  _oData.DToC(dCheque), ChequeDataGridView.Rows(0).Cells(Cheque.COD_CLIENTE).Value)
                    End With
                Else
                    ChequeDataGridView.Rows(iRow).Cells(Cheque.VLR_CHEQUE).Value = Publicas.objAUX.FormatDec(dUltVlr, ProPublicas.iCasasVlr, True)
                End If

            Next

            ' Written after the loop so the first cheque ends up with the balancing amount
            ' computed above.
            ChequeDataGridView.Rows(0).Cells(Cheque.VLR_CHEQUE).Value = dDiferenca

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CalcCheque", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the columns only when the grid has none (Nothing compares as 0), so a second call
    ''' adds nothing. Columns are added in Cheque enum order and keyed by the member names, which
    ''' lets the rest of the form index cells with Cheque values.
    ''' </summary>
    Private Sub DesenhaGrid()

        Try
            If ChequeDataGridView.ColumnCount = Nothing Then

                With Me.ChequeDataGridView

                    ' Criação das Colunas para Modificar o AlingHeaderText

                    .Columns.Add(Cheque.QTD_CHEQUES.ToString, "Qtde")
                    .Columns.Item(Cheque.QTD_CHEQUES.ToString).Visible = True
                    .Columns.Item(Cheque.QTD_CHEQUES.ToString).Width = 50
                    .Columns.Item(Cheque.QTD_CHEQUES.ToString).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns.Item(Cheque.QTD_CHEQUES.ToString).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    .Columns.Add(Cheque.NRO_CPFCNPJ.ToString, "CPF / CNPJ")
                    .Columns.Item(Cheque.NRO_CPFCNPJ.ToString).Visible = True
                    .Columns.Item(Cheque.NRO_CPFCNPJ.ToString).Width = 150
                    .Columns.Item(Cheque.NRO_CPFCNPJ.ToString).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns.Item(Cheque.NRO_CPFCNPJ.ToString).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    .Columns.Add(Cheque.COD_BANCO.ToString, "Banco")
                    .Columns.Item(Cheque.COD_BANCO.ToString).Visible = True
                    .Columns.Item(Cheque.COD_BANCO.ToString).Width = 70
                    .Columns.Item(Cheque.COD_BANCO.ToString).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns.Item(Cheque.COD_BANCO.ToString).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomLeft

                    .Columns.Add(Cheque.NRO_AGENCIA.ToString, "Ag.")
                    .Columns.Item(Cheque.NRO_AGENCIA.ToString).Visible = True
                    .Columns.Item(Cheque.NRO_AGENCIA.ToString).Width = 50
                    .Columns.Item(Cheque.NRO_AGENCIA.ToString).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns.Item(Cheque.NRO_AGENCIA.ToString).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    .Columns.Add(Cheque.NRO_CHEQUE.ToString, "Nº Cheque")
                    .Columns.Item(Cheque.NRO_CHEQUE.ToString).Visible = True
                    .Columns.Item(Cheque.NRO_CHEQUE.ToString).Width = 150
                    .Columns.Item(Cheque.NRO_CHEQUE.ToString).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns.Item(Cheque.NRO_CHEQUE.ToString).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    .Columns.Add(Cheque.VLR_CHEQUE.ToString, "Valor")
                    .Columns.Item(Cheque.VLR_CHEQUE.ToString).Visible = True
                    .Columns.Item(Cheque.VLR_CHEQUE.ToString).Width = 100
                    .Columns.Item(Cheque.VLR_CHEQUE.ToString).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns.Item(Cheque.VLR_CHEQUE.ToString).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    .Columns.Add(Cheque.DTA_CHEQUE.ToString, "Data")
                    .Columns.Item(Cheque.DTA_CHEQUE.ToString).Visible = True
                    .Columns.Item(Cheque.DTA_CHEQUE.ToString).Width = 120
                    .Columns.Item(Cheque.DTA_CHEQUE.ToString).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns.Item(Cheque.DTA_CHEQUE.ToString).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns.Item(Cheque.DTA_CHEQUE.ToString).DefaultCellStyle.Format = "d"

                    ' COD_CLIENTE is hidden and holds the customer code resolved from the
                    ' CPF/CNPJ; only code sets it.
                    .Columns.Add(Cheque.COD_CLIENTE.ToString, Cheque.COD_CLIENTE.ToString)
                    .Columns.Item(Cheque.COD_CLIENTE.ToString).Visible = False

                    .GridColor = Color.White
                End With

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DesenhaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormCheque_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' The local connection is checked first because every validation of this form queries
            ' it; on failure the user is told and the form is asked to close.
            If Not FuncoesClass.ConectarLocal(_oComandoLocal) OrElse _oComandoLocal.Connection.state = ConnectionState.Closed Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
            End If

            DesenhaGrid()

            ' A _dtCheque the caller filled before showing the form is shown again row by row;
            ' otherwise one new row is started.
            If _dtCheque.Rows.Count > 0 Then
                PreencheTela()
            Else
                IniciaTela()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCheque_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Starts the single row with quantity "1", the caller's CPF/CNPJ when valid, the whole _dValor
    ''' and the DTA_FATURAMENTO date of Publicas.drEmpresa. COD_CLIENTE starts empty even when a
    ''' CPF/CNPJ is given, because the customer lookup runs only when that cell is validated.
    ''' </summary>
    Private Sub IniciaTela()

        Dim sCpf As String = String.Empty

        Try
            If _sCnpjCpf <> String.Empty AndAlso Publicas.objAUX.ValidCGCPF(_sCnpjCpf) Then
                sCpf = Publicas.objSTR.FormatCnpjCpf(_sCnpjCpf)
            End If

            ChequeDataGridView.Rows.Add("1", sCpf, String.Empty, String.Empty, String.Empty, _
                                        Publicas.objAUX.FormatDec(_dValor, ProPublicas.iCasasVlr, True), _
                                        _oData.DToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO")),
                                        String.Empty)
            ' Emptying the list of authorized blocked numbers makes every blocked customer need
            ' authorization again after a restart.
            _sBloqueio = String.Empty

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniciaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub LimpaTela()

        Try
            ' The returned table is emptied too, so closing without F12 after a restart hands back
            ' no cheques.
            _dtCheque = New DataTable
            ChequeDataGridView.Rows.Clear()
            IniciaTela()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Copies rows by column name, so _dtCheque needs columns named after the Cheque members, as
    ''' F12Button_Click creates them; values are added as stored, without the formatting IniciaTela
    ''' and CalcCheque apply, and _sBloqueio is left as it is.
    ''' </summary>
    Private Sub PreencheTela()

        Try
            ' QTD_CHEQUES
            ' NRO_CPFCNPJ
            ' COD_BANCO
            ' NRO_AGENCIA
            ' NRO_CHEQUE
            ' VLR_CHEQUE
            ' DTA_CHEQUE
            ' COD_CLIENTE
            For iCnt As Integer = 0 To _dtCheque.Rows.Count - 1
                With _dtCheque.Rows(iCnt)
                    ChequeDataGridView.Rows.Add(.Item(Cheque.QTD_CHEQUES.ToString), _
                                                .Item(Cheque.NRO_CPFCNPJ.ToString), _
                                                .Item(Cheque.COD_BANCO.ToString), _
                                                .Item(Cheque.NRO_AGENCIA.ToString), _
                                                .Item(Cheque.NRO_CHEQUE.ToString), _
                                                .Item(Cheque.VLR_CHEQUE.ToString), _
                                                .Item(Cheque.DTA_CHEQUE.ToString), _
                                                 .Item(Cheque.COD_CLIENTE.ToString))
                End With
            Next

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Moves selection and current cell one column to the right on the same row; iCol itself is not
    ''' changed despite being ByRef.
    ''' </summary>
    Private Sub ProximaColuna(iRow As Integer, ByRef iCol As Integer)

        ' Seta Próxima Coluna 
        Try
            ChequeDataGridView.Rows(iRow).Cells(iCol).Selected = False
            ChequeDataGridView.Rows(iRow).Cells(iCol + 1).Selected = True
            ChequeDataGridView.CurrentCell = ChequeDataGridView.Rows(iRow).Cells(iCol + 1)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProximaColuna", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Sair()

        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Checks one row before F12 puts it in the returned table. The first failing rule shows a
    ''' message, selects its cell and returns False, and an exception also gives False. Rules in
    ''' order: a given bank code must exist in local TB_BANCO, the date must be valid and not before
    ''' DTA_FATURAMENTO, and the CPF/CNPJ must be present when bIdentifica and valid whenever
    ''' present. The agency may have at most 4 characters and the cheque number at most 20.
    ''' </summary>
    Private Function VerificaCampos(icount As Integer, bIdentifica As Boolean) As Boolean

        Dim dtTmp As New DataTable

        Try
            VerificaCampos = True

            With Me.ChequeDataGridView.Rows.Item(icount)
                ' Clears the current selection so the cell a failing rule selects below is the one
                ' left highlighted.
                Me.ChequeDataGridView.CurrentCell.Selected = False

                ' Cells are read late-bound with .trim, so a cell holding Nothing raises an
                ' exception here and the row is rejected through the Catch.
                If .Cells(Cheque.COD_BANCO).Value.trim <> String.Empty Then
                    _oComandoLocal.CommandText = ComandoClass.SelectBanco(.Cells(Cheque.COD_BANCO).Value.trim)
                    If Not _oAdo.GenericReadSql(dtTmp, _oComandoLocal, "TB_BANCO", Nothing, True) OrElse dtTmp.Rows.Count = 0 Then
                        MessageBox.Show(Me, "Código do Banco Não Localizado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        .Cells(Cheque.COD_BANCO).Value = String.Empty
                        .Cells(Cheque.COD_BANCO).Selected = True
                        Return False
                    End If
                End If

                ' A date after DTA_FATURAMENTO passes here; only dates that fail TestData or fall
                ' earlier are refused.
                If Not Publicas.objAUX.TestData(.Cells(Cheque.DTA_CHEQUE).Value.trim) OrElse _
                   _oData.CToD(.Cells(Cheque.DTA_CHEQUE).Value.trim) < _oData.DToDT(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) Then
                    MessageBox.Show(Me, "Data Inválida Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    .Cells(Cheque.DTA_CHEQUE).Selected = True
                    Return False
                End If

                ' An empty CPF/CNPJ is accepted for a single cheque; a filled one is validated
                ' after dots, dashes and slashes are removed.
                If Convert.ToString(.Cells(Cheque.NRO_CPFCNPJ).Value).Trim = String.Empty Then

                    If bIdentifica Then
                        MessageBox.Show(Me, "Necessário Identificar Cliente  !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        .Cells(Cheque.NRO_CPFCNPJ).Selected = True
                        Return False
                    End If

                ElseIf Not Publicas.objAUX.ValidCGCPF(Trim(.Cells(Cheque.NRO_CPFCNPJ).Value.Replace(".", "").Replace("-", "").Replace("/", ""))) Then

                    MessageBox.Show(Me, "CPF/CNPJ Inválido Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    .Cells(Cheque.NRO_CPFCNPJ).Selected = True
                    Return False

                End If

                ' Length is measured on the untrimmed cell value, and the cell is rewritten
                ' through PadL with width 4 before being selected; the cheque number below follows
                ' the same rule with width 20.
                If .Cells(Cheque.NRO_AGENCIA).Value.Length > 4 Then
                    MessageBox.Show(Me, "Número da Agência Deve Ter 4 Caracteres ou Menos. Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    .Cells(Cheque.NRO_AGENCIA).Value = Publicas.objSTR.PadL(.Cells(Cheque.NRO_AGENCIA).Value, 4, " "c)
                    .Cells(Cheque.NRO_AGENCIA).Selected = True
                    Return False
                End If

                If .Cells(Cheque.NRO_CHEQUE).Value.Length > 20 Then
                    MessageBox.Show(Me, "Número do Cheque Deve Ter 20 Caracteres ou Menos. Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    .Cells(Cheque.NRO_CHEQUE).Value = Publicas.objSTR.PadL(.Cells(Cheque.NRO_CHEQUE).Value, 20, " "c)
                    .Cells(Cheque.NRO_CHEQUE).Selected = True
                    Return False
                End If

            End With


        Catch ex As Exception
            VerificaCampos = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

#End Region

#Region "[ EVENTOS ]"

    ''' <summary>
    ''' Handles Enter per column. The bank code is looked up, the quantity and CPF/CNPJ columns try
    ''' the split through AddCheque, the date column does nothing, and any other column moves to the
    ''' next cell. Down in the quantity column also tries the split.
    ''' </summary>
    Private Sub ChequeDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles ChequeDataGridView.KeyDown

        Dim iColIdx As Integer = Nothing
        Dim iRowIdx As Integer = Nothing
        Dim dtBanco As New DataTable
        Dim sValue As String = String.Empty

        Try
            If ChequeDataGridView.Rows.Count > 0 Then

                iColIdx = ChequeDataGridView.CurrentCell.ColumnIndex
                iRowIdx = ChequeDataGridView.CurrentCell.RowIndex
                sValue = Trim(ChequeDataGridView.Rows(iRowIdx).Cells(iColIdx).Value)

                If e.KeyValue = Keys.Return Then

                    Select Case iColIdx

                        Case Cheque.COD_BANCO

                            ' An empty bank code is still sent to SelectBanco, so the user first
                            ' confirms the possibly long lookup.
                            If sValue = String.Empty AndAlso _
                                MessageBox.Show(Me, "Esta Operação Pode Demorar Alguns Minutos. Deseja Executa-lá Assim Mesmo ?", "Atenção", _
                                                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                                Exit Sub
                            End If

                            _oComandoLocal.CommandText = ComandoClass.SelectBanco(sValue)

                            If Not _oAdo.GenericReadSql(dtBanco, _oComandoLocal, "TB_BANCO", Nothing, True) OrElse dtBanco.Rows.Count = 0 Then
                                MessageBox.Show(Me, "Código do Banco Não Localizado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.COD_BANCO).Value = String.Empty
                                Exit Sub
                            End If

                            ' Several matches open Almevik.Formbrowser in mode "B" over the
                            ' results; the first selected row's COD_BANCO is used, and leaving the
                            ' browser without a selection keeps the typed value.
                            If dtBanco.Rows.Count > 1 Then
                                Dim fmt = New Almevik.Formbrowser
                                fmt._sTipo = "B"
                                fmt._objData = dtBanco
                                fmt.ShowDialog(Me)
                                If fmt._dtSel.Rows.Count > 0 Then
                                    ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.COD_BANCO).Value = fmt._dtSel.Rows(0).Item("COD_BANCO")
                                End If
                            Else
                                ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.COD_BANCO).Value = dtBanco.Rows(0).Item("COD_BANCO")
                            End If

                            ' Moves on even when the browser returned nothing.
                            ProximaColuna(iRowIdx, iColIdx)

                        Case Cheque.NRO_CPFCNPJ
                            ' Blanking the CPF/CNPJ also drops the customer code found for it.
                            If ChequeDataGridView.Rows(iRowIdx).Cells(iColIdx).Value = String.Empty Then ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.COD_CLIENTE).Value = String.Empty
                            AddCheque(iRowIdx)
                            ProximaColuna(iRowIdx, iColIdx)

                        Case Cheque.QTD_CHEQUES
                            AddCheque(iRowIdx)
                            ProximaColuna(iRowIdx, iColIdx)

                        ' Enter on the date column stays put, because the next column is the
                        ' hidden COD_CLIENTE, which cannot become the current cell.
                        Case Cheque.DTA_CHEQUE
                            Exit Sub

                        Case Else
                            ProximaColuna(iRowIdx, iColIdx)

                    End Select


                ElseIf iColIdx = Cheque.QTD_CHEQUES AndAlso e.KeyValue = Keys.Down Then

                    AddCheque(iRowIdx)

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ChequeDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Rejects punctuation keys only while the current cell is in the CPF/CNPJ column, so the
    ''' number is typed as bare characters and FormatCnpjCpf adds the separators later; letters are
    ''' not in the list and still pass.
    ''' </summary>
    Private Sub FormCheque_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        Dim sKey As String = "-/*+,.!@#$%¨&*`´^~:;?|\]}{[><'()"

        Try
            If Me.ChequeDataGridView.CurrentCell.ColumnIndex = Cheque.NRO_CPFCNPJ Then
                If sKey.IndexOf(e.KeyChar) >= 0 Then e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCheque_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' F8, F9 and F12 act exactly like their buttons, confirmation questions included.
    ''' </summary>
    Private Sub FormCheque_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try
            Select Case e.KeyValue

                Case Keys.F8
                    F8Button_Click(sender, New System.EventArgs)

                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)

                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCheque_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ' Runs as an edit of the current cell ends and as the current cell is left, where .NET raises CellValidated. Mono
    ' raises CellValidated only inside an edit's commit, before the cell takes the typed value, and never as the
    ' current cell moves (by ProximaColuna, Enter or a click); CellEndEdit and CellLeave come with the value in place.
    Private Sub ChequeDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles ChequeDataGridView.CellEndEdit, ChequeDataGridView.CellLeave

        Dim iColIdx As Integer = Nothing
        Dim iRowIdx As Integer = Nothing
        Dim sValue As String = String.Empty
        Dim cli As FormClienCheque
        Dim dtCliente As New DataTable
        Dim dDataTest As Date = Nothing
        Dim bIrPara As Boolean = False

        Try

            ' The column comes from CurrentCell rather than from e, and the handler serves two
            ' events, so each case can run twice for the same value of one cell.
            If ChequeDataGridView.Rows.Count > 0 Then

                iColIdx = ChequeDataGridView.CurrentCell.ColumnIndex
                iRowIdx = ChequeDataGridView.CurrentCell.RowIndex
                sValue = Trim(ChequeDataGridView.Rows(iRowIdx).Cells(iColIdx).Value)

                Select Case iColIdx

                    Case Cheque.COD_BANCO

                        ' An empty bank code is allowed here, just as VerificaCampos skips the
                        ' bank check when it is empty.
                        If sValue = String.Empty Then Exit Sub

                        _oComandoLocal.CommandText = ComandoClass.SelectBanco(sValue)
                        If Not _oAdo.GenericReadSql(dtCliente, _oComandoLocal, "TB_BANCO", Nothing, True) OrElse dtCliente.Rows.Count = 0 Then
                            MessageBox.Show(Me, "Código do Banco Não Localizado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.COD_BANCO).Value = String.Empty
                        End If

                    Case Cheque.DTA_CHEQUE

                        ' IndexOf(...) >= Nothing means >= 0, true when the text contains a slash.
                        ' Eight characters without a slash are split 2-2-4 with slashes, e.g.
                        ' "12345678" becomes "12/34/5678". Any other text leaves dDataTest at
                        ' Date's default value.
                        If sValue.IndexOf("/") >= Nothing Then
                            dDataTest = _oData.CToD(sValue)
                        ElseIf sValue.Length = 8 Then
                            sValue = sValue.Substring(0, 2) & "/" & sValue.Substring(2, 2) & "/" & sValue.Substring(4, 4)
                            ChequeDataGridView.Rows(iRowIdx).Cells(iColIdx).Value = sValue
                            dDataTest = _oData.CToD(sValue)
                        End If

                        ' A date left at its default is earlier than DTA_FATURAMENTO, so text that
                        ' wasn't parsed also ends here and the cell is reset to DTA_FATURAMENTO.
                        If Not Publicas.objAUX.TestData(dDataTest) OrElse _
                           dDataTest < _oData.DToDT(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) Then
                            MessageBox.Show(Me, "Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ChequeDataGridView.Rows(iRowIdx).Cells(iColIdx).Value = _oData.DToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO"))
                            ChequeDataGridView.Rows(iRowIdx).Cells(iColIdx).Selected = False
                            ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.DTA_CHEQUE).Selected = True
                            Exit Sub
                        End If

                        ' A date after DTA_FATURAMENTO on a row without CPF/CNPJ is reset to
                        ' DTA_FATURAMENTO, and focus is sent to the CPF/CNPJ cell.
                        If ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.NRO_CPFCNPJ).Value = String.Empty AndAlso _
                            sValue <> String.Empty AndAlso _oData.CToD(sValue) > Publicas.drEmpresa.Item("DTA_FATURAMENTO") Then
                            MessageBox.Show(Me, "Para Cheque Pré-datado Necessário Identificar Cliente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ChequeDataGridView.Rows(iRowIdx).Cells(iColIdx).Value = _oData.DToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO"))
                            ChequeDataGridView.Rows(iRowIdx).Cells(iColIdx).Selected = False
                            ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.NRO_CPFCNPJ).Selected = True
                            ChequeDataGridView.CurrentCell = ChequeDataGridView.Item(Cheque.NRO_CPFCNPJ, iRowIdx)
                            Exit Sub
                        End If

                    Case Cheque.NRO_AGENCIA

                        ' Same limit as in VerificaCampos, but measured on the trimmed value.
                        If sValue.Length > 4 Then
                            MessageBox.Show(Me, "Número de Agência Deve Ter 4 Caracteres ou Menos .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.NRO_AGENCIA).Value = Publicas.objSTR.PadL(sValue, 4, " "c)
                            Exit Sub
                        End If

                    Case Cheque.NRO_CHEQUE

                        If sValue.Length > 20 Then
                            MessageBox.Show(Me, "Número do Cheque Deve Ter 20 Caracteres ou Menos .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.NRO_CHEQUE).Value = Publicas.objSTR.PadL(sValue, 20, " "c)
                            Exit Sub
                        End If

                    Case Cheque.NRO_CPFCNPJ

                        ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.NRO_CPFCNPJ).Selected = True

                        ' Clearing the number also clears the customer code, so a later number is
                        ' looked up afresh.
                        If sValue = String.Empty Then
                            ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.COD_CLIENTE).Value = String.Empty
                            Exit Sub
                        End If

                        ' Separators are removed before validating and searching, so a value
                        ' already formatted by an earlier pass through this case is treated the
                        ' same as bare digits.
                        sValue = Trim(sValue.Replace(".", "").Replace("-", "").Replace("/", ""))

                        _oComandoLocal.CommandText = ComandoClass.SelectClienteCpf(sValue)
                        If Not Publicas.objAUX.ValidCGCPF(sValue) Then

                            MessageBox.Show(Me, "CPF/CNPJ Inválido ." & vbCrLf & "Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            sValue = String.Empty
                            ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.NRO_CPFCNPJ).Value = String.Empty

                        Else

                            _oComandoLocal.CommandText = ComandoClass.SelectClienteCpf(sValue)

                            ' For a customer missing from the local table, FormClienCheque is
                            ' shown for the number when the remote connection succeeds, and its
                            ' _sCliente becomes COD_CLIENTE. An empty _sCliente clears COD_CLIENTE
                            ' and leaves the CPF/CNPJ cell as typed, unformatted.
                            If Not _oAdo.GenericReadSql(dtCliente, _oComandoLocal, "TB_CLIENTE", Nothing, True) OrElse dtCliente.Rows.Count = 0 Then

                                If _bOnline Then

                                    If FuncoesClass.ConectarRemoto(_oComandoON, _bOnline) AndAlso _bOnline Then

                                        cli = New FormClienCheque
                                        cli._sNroCpfCnpj = sValue
                                        cli.ShowDialog(Me)

                                        If cli._sCliente <> String.Empty Then
                                            ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.COD_CLIENTE).Value = cli._sCliente
                                        Else
                                            sValue = String.Empty
                                            ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.COD_CLIENTE).Value = String.Empty
                                        End If

                                    Else
                                        _bOnline = False
                                    End If

                                End If

                                ' Offline, the CPF/CNPJ stays but no customer code is set.
                                If Not _bOnline Then
                                    ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.COD_CLIENTE).Value = String.Empty
                                    MessageBox.Show(Me, "Trabalhando Offline !" & vbCrLf & "Não é Possível Cadastrar Cliente.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End If

                            Else

                                ' Rows(Nothing) is the first row. Status "B" calls
                                ' TorneRia.Publicas.AutorizarClienteBloqueado unless the number is
                                ' already in _sBloqueio; IndexOf < Nothing means < 0, i.e. absent.
                                If dtCliente.Rows(Nothing)("STATUS_CLIENTE").ToString = "B" Then

                                    If _sBloqueio.IndexOf(sValue & ";") < Nothing Then

                                        bIrPara = TorneRia.Publicas.AutorizarClienteBloqueado(ProPublicas.sUser, Publicas.drEmpresa("DTA_FATURAMENTO"), False)
                                        ' Only an authorized number is remembered, so after a
                                        ' refusal the question comes back the next time that
                                        ' number is validated.
                                        If bIrPara Then _sBloqueio &= sValue & ";"

                                    Else
                                        bIrPara = True
                                    End If

                                Else
                                    bIrPara = True
                                End If

                                ' Without authorization the number is wiped and its cell selected;
                                ' with it, the trimmed COD_CLIENTE of the found customer is kept.
                                If bIrPara Then
                                    ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.COD_CLIENTE).Value = Trim(dtCliente.Rows(Nothing).Item("COD_CLIENTE"))
                                Else
                                    sValue = String.Empty
                                    ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.NRO_CPFCNPJ).Value = String.Empty
                                    ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.NRO_CPFCNPJ).Selected = True
                                End If

                            End If

                        End If

                        ' Numbers that survived the checks are shown formatted by FormatCnpjCpf.
                        If sValue <> String.Empty Then ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.NRO_CPFCNPJ).Value = Publicas.objSTR.FormatCnpjCpf(sValue)

                    Case Cheque.VLR_CHEQUE

                        ' The sValue <= 0 comparison is late-bound and is reached only after
                        ' IsNumeric passes. An invalid value calls CalcCheque with bAdd False,
                        ' which puts the share back into the edited row and the balance into row
                        ' 0: with 3 rows over 100 and FormatDec giving 33.33, typing "abc" in row
                        ' 2 restores 33.33 there and 33.34 in row 0.
                        If Not IsNumeric(sValue) OrElse sValue <= 0 Then
                            MessageBox.Show(Me, "Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.VLR_CHEQUE).Selected = True
                            CalcCheque(ChequeDataGridView.Rows.Count, iColIdx, iRowIdx, False)
                        Else
                            ' A valid value is only reformatted and the other rows are not
                            ' rebalanced, so the total can drift from _dValor until F12 returns
                            ' the new sum.
                            ChequeDataGridView.Rows(iRowIdx).Cells(Cheque.VLR_CHEQUE).Value = Publicas.objAUX.FormatDec(sValue, ProPublicas.iCasasVlr, True)
                        End If

                End Select

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ChequeDataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

End Class
