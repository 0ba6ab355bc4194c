' Implements a product price lookup: the user types a product, presses Enter, and the form queries
' the local database and shows the description, price and picture. Conectar reuses the shared
' command's open connection or makes a new one; both Load and every search go through it, and Load
' closes the form if it fails. Shown asks once whether promotional prices apply and stores the
' answer in _bPromo. KeyDown reads _bPromo to choose the price layout, and BuscaProd passes it to
' the picker shown when several rows match.
Imports Conexao
Imports Conexao.Acesso
Imports Conexao.ADOSeven
Imports Auxiliares
Imports System.IO
Imports Almevik

Public Class FormConsulta

    '************************************************************************************************************
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private _oBrowser As New FormbrowsePrd
    ''' <summary>
    ''' Stays False until the question in FormTiraTema_Shown is answered.
    ''' </summary>
    Private _bPromo As Boolean = False
    '************************************************************************************************************

    Private Sub Campos_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                        Handles ProdutoTextBox.GotFocus
        ' sender is late-bound, so these handlers work on any control that has BackColor and
        ' SelectAll; selecting all lets the next keystroke replace the old text.
        Try
            sender.BackColor = Color.CornflowerBlue
            sender.SelectAll()
        Catch excecao As Exception
            MessageBox.Show(Me, excecao.Message, "Erro Campos_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Campos_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                        Handles ProdutoTextBox.KeyPress
        Try
            ' Any key pressed after focus turns the blue highlight off, so blue only marks a
            ' freshly focused field. ProdutoTextBox_KeyPress also handles this event.
            If sender.BackColor <> Color.White Then
                sender.BackColor = Color.White
            End If
        Catch excecao As Exception
            MessageBox.Show(Me, excecao.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Campos_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                        Handles ProdutoTextBox.LostFocus
        Try
            If sender.BackColor <> Color.White Then
                sender.BackColor = Color.White
            End If
        Catch excecao As Exception
            MessageBox.Show(Me, excecao.Message, "Erro Campos_LostFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the chosen product row, or Nothing when the user cancels the empty-search warning,
    ''' nothing matches, or no connection is possible. In those cases a message has already been
    ''' shown.
    ''' </summary>
    Private Function BuscaProd() As DataRow

        Dim dtResult As New DataTable
        Dim oBrowser As New FormbrowsePrd
        Dim aux As New Auxiliares.Data
        Dim oAlert As New Auxiliares.FrmShowAlert
        Dim bRes As Boolean = False

        BuscaProd = Nothing
        Try
            If Conectar() Then

                ' An empty filter is still allowed once the user confirms it.
                If ProdutoTextBox.Text = String.Empty Then
                    If MessageBox.Show(Me, "Caso Não Digite um Produto, Essa Pesquisa" & _
                                ControlChars.CrLf & _
                                "Pode Demorar. Continue?", _
                                "Atenção", _
                                MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Warning) = _
                        System.Windows.Forms.DialogResult.No Then
                        Return Nothing
                    End If
                End If

                ' The alert is shown before the query, and the Finally block always closes it.
                oAlert.lblMSG.Text = "Aguarde"
                oAlert.Show(Me)
                oAlert.Refresh()

                _oComando.CommandText = ClassComando.SELECAO(ProPublicas.sCodLoja, ProdutoTextBox.Text.Trim, _
                                                            aux.DToS(drEmpresa("DTA_FATURAMENTO")), False)
                ' AndAlso stops the row count from being checked when the read itself fails. A
                ' failed or empty read with last argument False triggers a second query with True.
                bRes = _oAdo.GenericReadSql(dtResult, _oComando, "Produto") AndAlso dtResult.Rows.Count > 0
                If Not bRes Then
                    _oComando.CommandText = ClassComando.SELECAO(ProPublicas.sCodLoja, ProdutoTextBox.Text.Trim, _
                                                            aux.DToS(drEmpresa("DTA_FATURAMENTO")), True)
                    bRes = _oAdo.GenericReadSql(dtResult, _oComando, "Produto") AndAlso dtResult.Rows.Count > 0
                End If
                If bRes Then
                    ' The alert is closed before the picker opens so it does not cover the
                    ' browser.
                    Call Auxiliar.FechaShow(oAlert)
                    ' With several matches the user picks one in the browser, whose return value
                    ' becomes the result. With exactly one, that row is used directly.
                    If dtResult.Rows.Count > 1 Then
                        BuscaProd = oBrowser.BrowseTable(dtResult, "Produto", "P", True, _
                                                         False, False, True, False, _bPromo)
                    Else
                        BuscaProd = dtResult.Rows(0)
                    End If
                Else
                    MessageBox.Show(Me, "Produto não Localizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco Local!", _
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch excecao As Exception
            ' The original message is kept under a prefix; ProdutoTextBox_KeyDown catches this and
            ' shows it.
            Throw New Exception("Erro BuscaProd" & ControlChars.CrLf & excecao.Message)
        Finally
            Call Auxiliar.FechaShow(oAlert)
        End Try
    End Function
    ''' <summary>
    ''' Returns True when the command already has an open connection, or when a new local connection
    ''' attempt succeeds.
    ''' </summary>
    Private Function Conectar() As Boolean

        Dim _Server As Util.Server = Nothing
        Dim oConexao As New Object

        Try
            Conectar = False
            Try
                ' A command with no connection yet throws here, and the empty Catch leaves the
                ' result False so a connection attempt follows.
                Conectar = _oComando.Connection.State = ConnectionState.Open
            Catch ex As Exception

            End Try
            If Not Conectar Then
                'Sem Conexão Ativa, Efetua Uma Tentativa de Conexão Local
                Conectar = VerDadosInicial(Me, _Server, oConexao, False, _
                                            False, ProPublicas.sCodLoja, True)
                ' The connection object is assigned whether or not the attempt succeeded.
                _oComando.Connection = oConexao
            End If
        Catch e As Exception
            Throw New Exception("Erro " & ControlChars.CrLf & e.Message)
        End Try

    End Function

    ''' <summary>
    ''' Connects at load and shows the store description from drEmpresa. On failure the form closes
    ''' without taking input.
    ''' </summary>
    Private Sub FormTiraTema_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            'Inicia Conexão com Banco Local

            If Conectar() Then
                'Carrega Loja
                EmpresaLabel.Text = drEmpresa("DSC_LOJA").ToString
            Else
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco de Dados!", _
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Close()
            End If
        Catch excecao As Exception
            MessageBox.Show(Me, excecao.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


    End Sub
    Private Sub FormTiraTema_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            ' Asked only once per form display; the answer governs every later search.
            _bPromo = MessageBox.Show(Me, "Valor com Promoção ?", _
                                        "Atenção", _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes
        Catch excecao As Exception
            MessageBox.Show(Me, excecao.Message, "Erro FormTiraTema_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '************************************************************************************************************
    Private Sub Sair()
        Try
            ' Any exception is rethrown with a prefix, and the KeyDown handler shows it.
            Me.Close()
        Catch e As Exception
            Throw New Exception("Erro Sair" & vbNewLine & e.Message)
        End Try
    End Sub
    Private Sub ProdutoTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProdutoTextBox.KeyDown
        Dim drProduto As DataRow = Nothing
        Dim sArq As New String(String.Empty)
        Dim deValorProduto As Decimal = 0
        Try

            ' Enter runs a search and F9 closes the form; other keys fall through, and KeyPress
            ' handles their text.
            Select Case e.KeyValue
                Case Keys.Enter
                    drProduto = BuscaProd()
                    If Not drProduto Is Nothing Then
                        ProdutoTextBox.Text = drProduto("DSC_PRODUTO").ToString
                        ' In promo mode a differing final price shows both values: DevLabel shows
                        ' VALOR_VENDA and ValorLabel shows VLR_FINAL1. An equal price uses the
                        ' single-value layout below.
                        If _bPromo AndAlso drProduto("VALOR_VENDA") <> drProduto("VLR_FINAL1") Then
                            PorLabel.Text = "Por"
                            deLabel.Visible = True
                            DevLabel.Visible = True
                            DevLabel.Text = objAUX.FormatDec(drProduto("VALOR_VENDA"), ProPublicas.iCasasVlr)
                            ValorLabel.Text = objAUX.FormatDec(drProduto("VLR_FINAL1"), ProPublicas.iCasasVlr)
                        Else
                            PorLabel.Text = "Valor"
                            deLabel.Visible = False
                            DevLabel.Visible = False
                            ' A percentage discount takes precedence over a fixed one. For
                            ' example, with VALOR_VENDA 50 and PORCENTO_DESCONTO 10,
                            ' deValorProduto is 5 and 45 is shown.
                            If drProduto("PORCENTO_DESCONTO") > 0 Then
                                deValorProduto = (drProduto("PORCENTO_DESCONTO") * drProduto("VALOR_VENDA")) / 100
                                ValorLabel.Text = objAUX.FormatDec((drProduto("VALOR_VENDA") - deValorProduto), ProPublicas.iCasasVlr)
                            ElseIf drProduto("VALOR_DESCONTO_1") > 0 Then
                                ValorLabel.Text = objAUX.FormatDec(drProduto("VALOR_VENDA") - drProduto("VALOR_DESCONTO_1"), ProPublicas.iCasasVlr)
                            Else
                                ValorLabel.Text = objAUX.FormatDec(drProduto("VALOR_VENDA"), ProPublicas.iCasasVlr)
                            End If
                        End If

                        ' A stored image is used first. Next comes the file named after the
                        ' product code in the imagem folder under the current directory, then
                        ' Welsarel.jpg there. If none exists, the picture is cleared.
                        If drProduto("IMG_PRODUTO") <> String.Empty Then
                            ' The stored image field is decoded by ConvertFoto with mode "B".
                            ProdutoPictureBox.Image = ProPublicas.ConvertFoto("B", drProduto("IMG_PRODUTO"))
                            ProdutoPictureBox.Refresh()
                        Else
                            ' The folder is created if missing, so the File.Exists checks below
                            ' always look in a directory that exists.
                            If Not Directory.Exists(CurDir() & "\imagem\") Then
                                Directory.CreateDirectory(CurDir() & "\imagem\")
                            End If

                            If File.Exists(CurDir() & "\imagem\" & _
                                    drProduto("COD_PRODUTO").ToString & ".jpg") Then

                                sArq = CurDir() & "\imagem\" & _
                                    drProduto("COD_PRODUTO").ToString & ".jpg"
                            Else
                                If File.Exists(CurDir() & "\imagem\Welsarel.jpg") Then
                                    sArq = CurDir() & "\imagem\Welsarel.jpg"
                                Else
                                    sArq = String.Empty
                                End If

                            End If

                            If sArq <> String.Empty Then
                                ' The old image is kept so it can be disposed after the new one is
                                ' displayed.
                                Dim oImgAnterior As Image = ProdutoPictureBox.Image
                                ' A Bitmap built from a file keeps that file locked, so the
                                ' picture box gets a copy and the file-backed bitmap is disposed
                                ' at End Using, which frees the file.
                                Using oImgArquivo As New Bitmap(sArq)
                                    ProdutoPictureBox.Image = New Bitmap(oImgArquivo)
                                End Using
                                If oImgAnterior IsNot Nothing Then oImgAnterior.Dispose()
                                ProdutoPictureBox.Refresh()
                            Else
                                ProdutoPictureBox.Image = Nothing
                                ProdutoPictureBox.Refresh()
                            End If

                        End If
                    Else
                        ' When no product is found, the text, price and picture are reset so an
                        ' earlier result is not left on screen.
                        ProdutoTextBox.Text = String.Empty
                        ValorLabel.Text = "0,00"
                        ProdutoPictureBox.Image = Nothing
                        ProdutoPictureBox.Refresh()
                    End If
                    ' Refocusing and selecting the text lets the user type the next product right
                    ' away.
                    ProdutoTextBox.Select()
                    ProdutoTextBox.SelectAll()
                Case Keys.F9
                    Sair()
            End Select
        Catch excecao As Exception
            MessageBox.Show(Me, excecao.Message, "Erro ProdutoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub ProdutoTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProdutoTextBox.KeyPress
        ' Letters are uppercased as they are typed, so the search text reaches BuscaProd in upper
        ' case.
        If [Char].IsLetter(e.KeyChar) Then
            e.KeyChar = [Char].ToUpper(e.KeyChar)
        End If
    End Sub

End Class
