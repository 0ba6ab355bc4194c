Imports Conexao.ADOSeven
Imports Conexao.ADOSeven.GenericSql
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports ImpressoraFiscal.BemaFI32
Imports Auxiliares.Auxiliar
Imports PAF.ClassComando

Public Class FormBlocoX

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Command whose text is set to the terminal query in FormBlocoX_Load and then run by _oAdo.
    ''' </summary>
    Public _oComando1 As New Conexao.GenericCommand
    Private _oAdo As New GenericSql
    ''' <summary>
    ''' Receives the terminal rows read at load; its columns are copied into the grid by Preenche.
    ''' </summary>
    Private _dtTerminal As New DataTable

#Region "Botoes"

    ' ****************************************************************
    ' * procedimento chamado na Click do botão ButtonF9
    ' * executa o código para a Click
    ' ****************************************************************
    Private Sub ButtonF9_Click(sender As Object, e As EventArgs) Handles ButtonF9.Click
        Close()
    End Sub

    ' ****************************************************************
    ' * procedimento chamado na Click do botão ButtonF12
    ' * executa o código para a Click
    ' ****************************************************************
    Private Sub ButtonF12_Click(sender As Object, e As EventArgs) Handles ButtonF12.Click

        ' The progress alert is created by IniciaShow inside the loops and closed once in Finally,
        ' so an error mid-loop still removes it.
        Dim oFrmShow As Auxiliares.FrmShowAlert = Nothing
        Dim oAux As Auxiliares.Data = Nothing
        Dim iLinha As Integer
        Dim sCodTerminal As String
        Dim sDataInicio As String
        Dim dDataInicio As DateTime

        Try

            ' With the ReducaoZ option, one request runs per terminal per day; otherwise the whole
            ' request is delegated to GerarEstoque, which does its own date check and
            ' confirmation.
            If RadioButtonReducaoZ.Checked = True Then

                ' * --- REDUCAO ---   
                If TerminalDataGridView.SelectedRows IsNot Nothing AndAlso TerminalDataGridView.SelectedRows.Count > 0 Then

                    If DateTimePickerDe.Value > DateTimePickerAte.Value Then
                        MessageBox.Show("Data Inválida")
                        DateTimePickerDe.Focus()
                        Exit Sub
                    Else
                        If MessageBox.Show(Me, "Gerar Arquivo XML ?", "Atenção", MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Question, _
                                           MessageBoxDefaultButton.Button2) = DialogResult.No Then
                            Exit Sub
                        End If
                    End If
                    oAux = New Auxiliares.Data

                    iLinha = TerminalDataGridView.CurrentRow.Index

                    For ii As Integer = iLinha To TerminalDataGridView.RowCount - 1

                        If ii > 0 OrElse TerminalDataGridView.RowCount = 1 Then

                            sCodTerminal = TerminalDataGridView.Rows(ii).Cells("COD_TERMINAL").Value.ToString.Trim

                            ' Steps through OLE Automation dates one whole day at a time, so 10th
                            ' to 12th gives three passes, one per day.
                            For d As Double = DateTimePickerDe.Value.ToOADate To DateTimePickerAte.Value.ToOADate

                                dDataInicio = DateTime.FromOADate(d)
                                sDataInicio = oAux.DToS(dDataInicio)

                                IniciaShow(oFrmShow, "Gerando XML " & If(RadioButtonReducaoZ.Checked = True, "ReducaoZ", "Estoque") & _
                                           ", Terminal: " & sCodTerminal.Trim & Microsoft.VisualBasic.vbCr & _
                                           dDataInicio.ToString("dd/MM/yyyy"), Me, 0, True)

                                ' Request format is "REQUISITOLVIII|" + terminal code + ";" + DToS
                                ' date + ";", sent once per terminal and day.
                                ClassFuncoes.Executar(Me, "REQUISITOLVIII|" & sCodTerminal & ";" & sDataInicio & ";")

                            Next

                        End If

                        If iLinha <> 0 Then Exit For

                    Next

                End If

            Else
                'Gera XML Estoque
                GerarEstoque()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ButtonF12_Click", MessageBoxButtons.OK)
            ' Any failure during generation closes the form after showing the message.
            ButtonF9_Click(sender, e)
        Finally
            FechaShow(oFrmShow)
            If oAux IsNot Nothing Then oAux = Nothing
        End Try

    End Sub


#End Region


    ' ****************************************************************
    ' * funcao de desenhar grid
    ' *
    ' * esta funcao é chamada para mostrar os terminais na grade TerminalDataGridView
    ' *
    ' * Parâmetros
    ' * - nenhum
    ' *
    ' * Retorno
    ' * - não aplicavél
    ' ****************************************************************
    Private Sub Desenhar()

        Try

            ' Rebuilds the grid from scratch; the thirteen columns added below must stay in the
            ' same order as the values in Preenche's Rows.Add.
            TerminalDataGridView.ReadOnly = True
            TerminalDataGridView.Rows.Clear()
            TerminalDataGridView.Columns.Clear()

            TerminalDataGridView.ColumnHeadersVisible = False
            TerminalDataGridView.RowHeadersVisible = False

            TerminalDataGridView.AllowUserToAddRows = False

            TerminalDataGridView.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            TerminalDataGridView.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            TerminalDataGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            With TerminalDataGridView
                .Columns.Add("COD_TERMINAL", "Codigo")
                .Columns("COD_TERMINAL").Width = 60
                .Columns.Add("DSC_TERMINAL", "Descrição")
                .Columns("DSC_TERMINAL").Width = 250
                .Columns.Add("COD_LOJA", "LOJA")
                ' The hidden columns carry the remaining terminal fields so each row holds the
                ' whole record; only code and description are shown.
                .Columns("COD_LOJA").Visible = False
                .Columns.Add("FLG_IDENTIFICACAO", "FLG_IDENTIFICACAO")
                .Columns("FLG_IDENTIFICACAO").Visible = False
                .Columns.Add("IDE_PORTA", "IDE_PORTA")
                .Columns("IDE_PORTA").Visible = False
                .Columns.Add("IDE_PORTA_BALANCA", "IDE_PORTA_BALANCA")
                .Columns("IDE_PORTA_BALANCA").Visible = False
                .Columns.Add("IDE_PORTA_CHEQUE", "IDE_PORTA_CHEQUE")
                .Columns("IDE_PORTA_CHEQUE").Visible = False
                .Columns.Add("IDE_PORTA_GAVETA", "IDE_PORTA_GAVETA")
                .Columns("IDE_PORTA_GAVETA").Visible = False
                .Columns.Add("QTD_VIAS_CUPOM", "QTD_VIAS_CUPOM")
                .Columns("QTD_VIAS_CUPOM").Visible = False
                .Columns.Add("FLG_ARQUIVO_TEXTO", "FLG_ARQUIVO_TEXTO")
                .Columns("FLG_ARQUIVO_TEXTO").Visible = False
                .Columns.Add("NRO_SERIE", "NRO_SERIE")
                .Columns("NRO_SERIE").Visible = False
                .Columns.Add("NRO_MODELO", "NRO_MODELO")
                .Columns("NRO_MODELO").Visible = False
                .Columns.Add("COD_IMPRESSORA_FISCAL", "COD_IMPRESSORA_FISCAL")
                .Columns("COD_IMPRESSORA_FISCAL").Visible = False
                .Columns("DSC_TERMINAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            End With

        Catch ex As Exception
            ' Rethrows with the method name prefixed so the caller's message shows where the
            ' failure came from.
            Throw New Exception("Desenhar" & vbNewLine & ex.Message)
        End Try

    End Sub

    Private Sub FormBlocoX_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' Loads the terminals of the store in sCodLoja; the empty string is passed as the
            ' second argument.
            _oComando1.CommandText = ClassComando.Terminal(sCodLoja, String.Empty)

            ' When the read succeeds but returns no rows, the grid is left undrawn and the form
            ' stays open.
            If _oAdo.GenericReadSql(_dtTerminal, _oComando1, "Terminal") Then
                If _dtTerminal.Rows.Count > 0 Then
                    ' Setting the radio fires its CheckedChanged handler, so the pickers start in
                    ' day format.
                    RadioButtonReducaoZ.Checked = True
                    Desenhar()
                    Preenche(_dtTerminal)
                    TerminalDataGridView.ClearSelection()
                End If
            Else
                ' This message and the close happen only when the read itself reports failure.
                MessageBox.Show(Me, "Não Existe Terminal Configurado.", "Atenção", MessageBoxButtons.OK)
                ButtonF9_Click(sender, e)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormBlocoX_Load", MessageBoxButtons.OK)
            ButtonF9_Click(sender, e)
        End Try

    End Sub

    Private Sub GerarEstoque()

        Dim oFrmShow As Auxiliares.FrmShowAlert = Nothing
        Dim oAux As Auxiliares.Data = Nothing
        Dim dDataInicio As String
        Dim dDataBase As DateTime

        Try

            ' Repeats the same date check and confirmation as the ReducaoZ path, because
            ' ButtonF12_Click passes control here before doing either.
            If DateTimePickerDe.Value > DateTimePickerAte.Value Then
                MessageBox.Show("Data Inválida")
                DateTimePickerDe.Focus()
                Exit Sub

            Else

                If MessageBox.Show(Me, "Gerar Arquivo XML ?", "Atenção", MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Question, _
                                       MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    Exit Sub
                End If

            End If

            oAux = New Auxiliares.Data

            ' One pass per calendar month touched by the range: January to March gives DateDiff 2,
            ' so three passes.
            For dia As Integer = 1 To CInt(DateDiff(DateInterval.Month, DateTimePickerDe.Value, _
                                                   DateTimePickerAte.Value) + 1)

                ' The request date comes from the month after the reference month. With De in
                ' January, pass 1 shows reference 01 and requests a date built from February; the
                ' first six DToS characters are kept and "01" is appended.
                dDataInicio = oAux.DToS(DateTimePickerDe.Value.AddMonths(dia))
                dDataInicio = dDataInicio.Substring(0, 6) & "01"
                ' Reference month shown to the user: De plus (dia - 1) months.
                dDataBase = DateTimePickerDe.Value.AddMonths(dia - 1)
                IniciaShow(oFrmShow, "Gerando XML Estoque" & vbCr & "Data Referência: " & dDataBase.ToString("MM/yyyy"), Me, 0, True)
                ' Lets the progress alert paint before Executar takes over the UI thread; the
                ' short sleep gives it visible time on screen.
                Application.DoEvents()
                Threading.Thread.Sleep(500)
                ' The stock request has no terminal code; the field before the first ";" holds
                ' only a space.
                ClassFuncoes.Executar(Me, "REQUISITOLIX| " & ";" & dDataInicio & ";")

            Next

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GerarEstoque", MessageBoxButtons.OK)
        Finally
            FechaShow(oFrmShow)
            If oAux IsNot Nothing Then oAux = Nothing
        End Try

    End Sub

    ' ****************************************************************
    ' * funcao preenchera grade com os terminais que foram pesquisados
    ' *
    ' * nesta funcao os terminais são mostrados na grade e as datas
    ' * recebem a data de faturamento anterior da empresa.
    ' *
    ' *
    ' * Parâmetros
    ' * - dtTerminal (DataTable)  : tabela que tem os terminais pesquisados
    ' *
    ' * Retorno
    ' * - não aplicavél
    ' ****************************************************************
    Private Sub Preenche(ByVal dtTerminal As DataTable)

        Try

            If dtTerminal.Rows.Count > 1 Then
                TerminalDataGridView.Rows.Add("", "TODOS")

            End If

            For i As Integer = 0 To dtTerminal.Rows.Count - 1

                ' The value order must match the column order created in Desenhar, since Rows.Add
                ' fills cells by position.
                With dtTerminal.Rows(i)
                    TerminalDataGridView.Rows.Add(.Item("COD_TERMINAL"), .Item("DSC_TERMINAL"), .Item("COD_LOJA"), _
                    .Item("FLG_IDENTIFICACAO"), .Item("IDE_PORTA"), .Item("IDE_PORTA_BALANCA"), _
                    .Item("IDE_PORTA_CHEQUE"), .Item("IDE_PORTA_GAVETA"), .Item("QTD_VIAS_CUPOM"), _
                    .Item("FLG_ARQUIVO_TEXTO"), .Item("NRO_SERIE"), .Item("NRO_MODELO"), .Item("COD_IMPRESSORA_FISCAL").ToString)
                End With

            Next

            ' Both pickers start at the company's previous billing date taken from drEmpresa, so
            ' the default range is a single day.
            DateTimePickerDe.Value = CDate(drEmpresa.Item("DTA_FATURAMENTO_ANTERIOR"))
            DateTimePickerAte.Value = DateTimePickerDe.Value

        Catch ex As Exception
            Throw New Exception("Preenche" & vbNewLine & ex.Message)
        End Try

    End Sub

    ' ****************************************************************
    ' * procedimento faz ligacao entre tecla pressionada e botoes
    ' *
    ' * quando uma tecla for pressionada um validação é feita para
    ' * verificar se e tecla de atalho. Caso for, o botão
    ' * correspondente é "clickado".
    ' ****************************************************************
    Private Sub FormBlocoX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            ' F9 closes the form and F12 starts generation, the same actions as the two buttons.
            Select Case e.KeyValue

                Case Keys.F9
                    ButtonF9_Click(sender, New EventArgs())

                Case Keys.F12

                    ButtonF12_Click(sender, New EventArgs())


            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormBlocoX_KeyDown", MessageBoxButtons.OK)
        End Try

    End Sub

    Private Sub TerminalDataGridView_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TerminalDataGridView.MouseDoubleClick

        ' A double-click anywhere on the grid starts generation for the current row; Nothing is
        ' passed as the event arguments, which the click handler does not use.
        ButtonF12_Click(sender, Nothing)

    End Sub

    Private Sub TerminalDataGridView_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TerminalDataGridView.KeyPress

        ' Enter is consumed and cleared so the grid does not move to the next row before
        ' generation reads the current row.
        If e.KeyChar = Convert.ToChar(13) Then 'Enter

            e.Handled = True
            e.KeyChar = Chr(0)
            ButtonF12_Click(sender, Nothing)

        End If

    End Sub

    Private Sub RadioButtonReducaoZ_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonReducaoZ.CheckedChanged

        ' ReducaoZ works per day, so the pickers show full dates; the stock option works per
        ' month, so both pickers use "MM/yyyy".
        If RadioButtonReducaoZ.Checked = True Then
            DateTimePickerDe.Format = DateTimePickerFormat.Short
            DateTimePickerAte.Format = DateTimePickerDe.Format
        Else
            DateTimePickerDe.Format = DateTimePickerFormat.Custom
            DateTimePickerDe.CustomFormat = "MM/yyyy"
            DateTimePickerAte.Format = DateTimePickerDe.Format
            DateTimePickerAte.CustomFormat = DateTimePickerDe.CustomFormat

        End If

    End Sub


End Class
