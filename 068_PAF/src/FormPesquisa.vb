' Lets the user pick one terminal of the current store. On load it reads the terminal list through
' the connection the caller placed in _oConexao. With exactly one terminal, that row is taken at
' once and the form closes; with several, a grid is built and filled so the user can choose with
' Enter. The chosen DataRow is left in the public _drPesquisa for the caller to read after the
' form closes. Desenhar must run before Preenche, because Preenche adds rows by column position.
Imports Conexao.GenericCommand
Imports Conexao.ADOSeven

Public Class FormPesquisa

    Private _oComando1 As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Result of the search; it stays Nothing when the user leaves with F9 or when no terminal is
    ''' found.
    ''' </summary>
    Public _drPesquisa As DataRow = Nothing
    Private _dtTerminal As DataTable = New DataTable
    ''' <summary>
    ''' Must be set by the caller before the form loads, since the load handler hands it to
    ''' _oComando1 as its connection.
    ''' </summary>
    Public _oConexao As Object = New Object

    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try
            Sair()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Desenhar()
        Try

            ' Rows are cleared before columns so that a second call rebuilds the grid instead of
            ' appending duplicate columns.
            TerminalDataGridView.Rows.Clear()
            TerminalDataGridView.Columns.Clear()

            TerminalDataGridView.ReadOnly = True

            With TerminalDataGridView

                .Columns.Add("COD_TERMINAL", "Codigo")
                .Columns("COD_TERMINAL").Width = 60

                .Columns.Add("DSC_TERMINAL", "Descrição")
                .Columns("DSC_TERMINAL").Width = 250

                ' The hidden columns keep the whole terminal record in each grid row, in the same
                ' order Preenche supplies the values.
                .Columns.Add("COD_LOJA", "LOJA")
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

            End With

        Catch ex As Exception
            ' The method name is prefixed so the message box in the load handler shows which step
            ' failed.
            Throw New Exception("Desenhar" & vbNewLine & ex.Message)
        End Try

    End Sub

    Private Sub FormBrowser_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try

            _oComando1.Connection = _oConexao
            ' The query text is built from the current store code, so only that store's terminals
            ' are listed.
            _oComando1.CommandText = ClassComando.Terminal(Almevik.ProPublicas.sCodLoja)

            'último parâmetro pode ser passado como nothing ou falta declarado. Foi passado como True apenas para exibir a mensagem
            If _oAdo.GenericReadSql(_dtTerminal, _oComando1,
                             "Terminal", Nothing, True) _
                             AndAlso _dtTerminal.Rows.Count > 0 Then

                'se tiver apenas um registro deve atribu-lo if gravando o conteúdo da primeira linha do datable em _drPesquisa()
                If _dtTerminal.Rows.Count = 1 Then
                    ' With a single terminal there is nothing to choose, so the row is returned
                    ' and the form closes without showing the grid.
                    _drPesquisa = _dtTerminal.Rows(0)
                    Sair()
                Else
                    Desenhar()
                    Preenche(_dtTerminal)
                End If
            Else
                ' Reached both when the read reports failure and when it succeeds with zero rows.
                MessageBox.Show(Me, "Não Existe Terminal Configurado.", "Atenção", System.Windows.Forms.MessageBoxButtons.OK)
                Sair()
            End If
        Catch ex As Exception
            ' Exceptions rethrown by Desenhar or Preenche surface here, and the form stays open.
            MessageBox.Show(Me, ex.Message, "Erro FormBrowser_Load", System.Windows.Forms.MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub Preenche(dtTerminal As DataTable)
        Try

            Dim i As Integer

            For i = 0 To dtTerminal.Rows.Count - 1

                With dtTerminal.Rows(i)

                    ' Values are matched to columns by position, so a column added in Desenhar
                    ' needs its value at the same index here.
                    Me.TerminalDataGridView.Rows.Add(New Object() _
                                                    {.Item("COD_TERMINAL"),
                                                    .Item("DSC_TERMINAL"),
                                                    .Item("COD_LOJA"),
                                                    .Item("FLG_IDENTIFICACAO"),
                                                    .Item("IDE_PORTA"),
                                                    .Item("IDE_PORTA_BALANCA"),
                                                    .Item("IDE_PORTA_CHEQUE"),
                                                    .Item("IDE_PORTA_GAVETA"),
                                                    .Item("QTD_VIAS_CUPOM"),
                                                    .Item("FLG_ARQUIVO_TEXTO"),
                                                    .Item("NRO_SERIE"),
                                                    .Item("NRO_MODELO"),
                                                    .Item("COD_IMPRESSORA_FISCAL").ToString()
                                                    })
                End With
            Next i


        Catch ex As Exception
            Throw New Exception("Preenche" & vbNewLine & ex.Message)
        End Try

    End Sub

    Private Sub Sair()
        Try
            ' After closing, the caller finds the choice, or Nothing, in _drPesquisa.
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormBrowser_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F9 = 120
            Select Case e.KeyValue
                ' F9 takes the same exit as the button and leaves _drPesquisa unchanged.
                Case 120 : Call F9Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormBrowser_KeyDown", System.Windows.Forms.MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub TerminalDataGridView_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TerminalDataGridView.KeyDown
        Dim x As Integer = 0

        Try
            ' Key value 13 is Enter, which confirms the highlighted row.
            If TerminalDataGridView.Rows.Count > 0 AndAlso e.KeyValue = 13 Then
                ' The grid row is mapped back to the DataTable by comparing COD_TERMINAL, not by
                ' index. The loop does not stop after a match, so with duplicate codes the last
                ' matching row ends up in _drPesquisa.
                x = TerminalDataGridView.CurrentRow.Index
                For i = 0 To _dtTerminal.Rows.Count - 1
                    If _dtTerminal.Rows(i).Item("COD_TERMINAL").ToString = TerminalDataGridView.Rows(x).Cells("COD_TERMINAL").Value Then
                        _drPesquisa = _dtTerminal.Rows(i)
                        Sair()
                    End If
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TerminalDataGridView_KeyDown", System.Windows.Forms.MessageBoxButtons.OK)
        End Try
    End Sub

End Class
