' Lets the user build a list of products by typing a code into a text box and pressing Enter, with
' each product found appended to a grid, and then closes with the result left in public fields.
' Load must connect through _oComando before any search, because every search passes that command
' to the shared PesquisaProduto. F12 joins the grid's codes into _sCodProd and closes the form. F9
' sets _bSair and closes it. Pressing F9 or F12 while the form has the key routes to the same
' handlers as the buttons.
Imports System.Windows.Forms
Imports Almevik
Imports Auxiliares
Imports Almevik.ProPublicas
Imports Conexao
Imports Conexao.ADOSeven

Public Class FormPsqProduto
#Region "Variaveis"
    ''' <summary>
    ''' Carries the connection that Conectar sets up, and is passed to every product search.
    ''' </summary>
    Private _oComando As New GenericCommand
    Dim _oAdo As New GenericSql
    ''' <summary>
    ''' Only F9 sets this to True and F12 leaves it unchanged, so after the form closes it shows
    ''' whether F9 was used.
    ''' </summary>
    Public _bSair As Boolean
    ''' <summary>
    ''' Receives the quoted, comma-joined product codes built by F12.
    ''' </summary>
    Public _sCodProd As String
#End Region

#Region "Botoes"
    Private Sub F9Button_Click(sender As System.Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                ' Disabling the button while the handler runs means a repeated click or key press
                ' fails the Enabled check above and does nothing.
                F9Button.Enabled = False
                _bSair = True
                Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub
    Private Sub F12Button_Click(sender As System.Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                If ProdutoDataGridView.RowCount = 0 Then
                    MessageBox.Show(Me, "Por Favor Selecione Um Produto!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' Each row's code is quoted and comma-separated, so rows A1 and B2 give
                    ' 'A1','B2'. In VB a Nothing string compares equal to String.Empty, so the
                    ' first code gets no leading comma.
                    For j As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        If _sCodProd <> String.Empty Then _sCodProd += ","
                        _sCodProd += "'" & ProdutoDataGridView.Rows(j).Cells("COD_PRODUTO").Value & "'"
                    Next
                    Sair()
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub
#End Region

#Region "Funções"
    Private Function Conectar() As Boolean
        Try
            Dim oServer As New Util.Server
            ' The result is whatever VerDadosInicial returns for _oComando's connection. Load
            ' treats False as a failed connection and closes the form.
            Return VerDadosInicial(Me, oServer, _oComando.Connection, False, False, sCodLoja,, True, False)
        Catch ex As Exception
            Throw New Exception("Erro Conectar" & vbNewLine & ex.Message)
        End Try
    End Function
    Private Sub Desenhar()
        Try
            ' The column names are the keys that F12 uses to read the code cell, and the Enter
            ' handler adds its values in this column order.
            With ProdutoDataGridView
                .Columns.Add("COD_PRODUTO", "Código")
                .Columns("COD_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("COD_PRODUTO").Width = 150

                .Columns.Add("DSC_PRODUTO", "Descrição")
                .Columns("DSC_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns("DSC_PRODUTO").Width = 360
            End With
        Catch ex As Exception
            Throw New Exception("Erro Desenhar" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shared, so it can search without an instance of the form. It shows a waiting notice, runs
    ''' PsqProduto and returns True only when drProd comes back filled.
    ''' </summary>
    Public Shared Function PesquisaProduto(ByVal sPesquisa As String, ByRef drProd As DataRow, ByRef oComando As GenericCommand) As Boolean
        Dim oDadosPadrao As New PadraoSelecao
        Dim bImportando As Boolean
        Dim oSelecao As New FrmShowAlert
        Try
            PesquisaProduto = True
            drProd = Nothing
            oSelecao.lblMSG.Text = "Consultando a Base. . ."
            oSelecao.Show()
            oSelecao.lblMSG.Refresh()
            oSelecao.Refresh()
            drProd = Nothing
            PsqProduto(sPesquisa, "A", True, oDadosPadrao, drProd, oComando, sCodLoja, bImportando)
            PesquisaProduto = (Not drProd Is Nothing)
            ' The not-found message appears only for non-blank search text, and only when
            ' bImportando, which starts False, is still False after the search.
            If Not PesquisaProduto AndAlso Trim(sPesquisa) <> String.Empty AndAlso Not bImportando Then
                MessageBox.Show("Produto Não Localizado No Cadastro De Ativo.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If
        Catch ex As Exception
            Throw New Exception("PesquisaProduto - " & vbNewLine & ex.Message)
        Finally
            ' Closing the notice in Finally means it is handled even when the search throws.
            Call FechaShow(oSelecao)
        End Try
    End Function
#End Region
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub
    Private Sub FormPsqProduto_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue

                ' 120 and 123 are the Windows key codes for F9 and F12. The button handlers called
                ' here still apply their own Enabled checks.
                Case 120 'F9 Sair 
                    F9Button_Click(sender, New System.EventArgs)

                Case 123 'F12 Prosseguir
                    F12Button_Click(sender, New System.EventArgs)

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPsqProduto_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormPsqProduto_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The connection comes first because searches depend on it. If it fails, the form
            ' closes before the grid columns are built.
            If Not Conectar() Then
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco de Dados!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Sair()
                Exit Sub
            End If

            Call Desenhar()

            Me.ProdutoTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub ProdutoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdutoTextBox.KeyDown
        Dim drProduto As DataRow = Nothing

        Try
            If e.KeyValue = Keys.Enter Then
                ' A found product becomes a new grid row, and selecting the text lets the next
                ' code typed replace it. A failed search adds nothing.
                If PesquisaProduto(ProdutoTextBox.Text, drProduto, _oComando) Then
                    If Not drProduto Is Nothing Then
                        ProdutoDataGridView.Rows.Add(drProduto("COD_PRODUTO").ToString, drProduto("DSC_PRODUTO").ToString)
                        ProdutoTextBox.SelectAll()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub ProdutoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ProdutoTextBox.KeyPress
        Try
            ' Letters are upper-cased as they are typed, so the search text reaches
            ' PesquisaProduto in capitals.
            If Char.IsLetter(e.KeyChar) Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
