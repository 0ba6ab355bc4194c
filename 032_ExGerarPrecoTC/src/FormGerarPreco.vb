' Reads a store's products from the database and either writes them to a pipe-delimited price text
' file or, in the other mode, checks for a per-store table on the server and creates it when
' missing. On load the form checks the connection and fills the store combo. When the first
' command-line argument is "S" it runs the text export without messages and closes. Otherwise it
' waits for the Generate button or Enter. Each query method builds a fresh GenericCommand on the
' shared connection with SQL keyed on the selected store code, so the combo must be filled before
' any of them runs.
Imports Conexao
Imports Conexao.ADOSeven
Imports System.IO
Imports System.Text
Imports Conexao.Util
Imports Conexao.ADOSeven.GenericSql
Imports System.Data.SqlClient
Imports Auxiliares
Imports Almevik
Public Class FormGerarPreco
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private _strDados As Server = Nothing
    Private _dtProduto As New DataTable
    Private _sCodLoja As String
    Private _bVer As Boolean = False
    ''' <summary>
    ''' When False, during the command-line run, GerarTxt skips its message boxes so the export
    ''' finishes with no user interaction.
    ''' </summary>
    Private _bMostra As Boolean = True
    Public _bGerou As Boolean = False
    ''' <summary>
    ''' Passed to VerDadosInicial at load, then assigned as the Connection of every command this
    ''' form builds.
    ''' </summary>
    Private _oConexao = New Object


    ''' <summary>
    ''' The text branch writes a file only when ListaProduto found rows. The table branch runs
    ''' CriarView only when ConsultaView found no existing row, so a second click does not try to
    ''' create the table again.
    ''' </summary>
    Private Sub btn_Gerar_Click(sender As Object, e As EventArgs) Handles btn_Gerar.Click
        Try
            If rdArqTxt.Checked Then
                ' Seleção do Arquivo texto
                If ListaProduto() Then
                    GerarTxt(_dtProduto, "PRICETAB.txt")
                End If
            Else
                ' Seleção do Banco ou Tabela

                If Not ConsultaView() Then
                    CriarView()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "btn_Gerar_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' The store query runs only while the combo is empty, so later calls do nothing.
    ''' </summary>
    Private Sub CarregaLoja(sLoja As String)

        Dim dtDados As New DataTable

        Try

            If cb_Loja.Items.Count = 0 Then

                _oComando = New GenericCommand
                _oComando.Connection = _oConexao
                _oComando.CommandText = Comando.ListaLoja(sLoja)


                ' AndAlso checks the row count only after the read succeeded.
                If _oAdo.GenericReadSql(dtDados, _oComando, "Loja") AndAlso dtDados.Rows.Count > 0 Then
                    Me.cb_Loja.DataSource = dtDados
                    ' Column.ToString yields the column name, which is what DisplayMember and
                    ' ValueMember expect.
                    Me.cb_Loja.DisplayMember = dtDados.Columns("DSC_LOJA").ToString
                    Me.cb_Loja.ValueMember = dtDados.Columns("COD_LOJA").ToString
                    cb_Loja.SelectedIndex = 0
                Else
                    ' With no store selected, SelectedValue is Nothing, so later queries that call
                    ' ToString on it fail inside their Try and surface as an error message.
                    cb_Loja.SelectedIndex = -1
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "CarregaLoja", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the lookup returns at least one row, meaning the table is treated as
    ''' existing. Failures are rethrown with the method name prefixed.
    ''' </summary>
    Protected Function ConsultaView() As Boolean
        Dim bReturn As Boolean
        Dim dtDados As New DataTable

        Try

            _oComando = New GenericCommand
            _oComando.Connection = _oConexao
            _oComando.CommandText = Comando.ConsultaView(cb_Loja.SelectedValue.ToString)


            bReturn = _oAdo.GenericReadSql(dtDados, _oComando, "TabView") AndAlso dtDados.Rows.Count > 0


            If bReturn Then
                MessageBox.Show(Me, " Tabela Já Existente no Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If


        Catch ex As Exception
            Throw New Exception("Erro ConsultaView" & vbNewLine & ex.Message)
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Returns the result of GenericExecSqlNonQuery and confirms to the user only when that result
    ''' is True.
    ''' </summary>
    Protected Function CriarView() As Boolean
        Dim bReturn As Boolean
        Try
            _oComando = New GenericCommand
            _oComando.Connection = _oConexao
            _oComando.CommandText = Comando.CriaViewProdutos(cb_Loja.SelectedValue.ToString)
            bReturn = _oAdo.GenericExecSqlNonQuery(_oComando)
            If bReturn Then
                MessageBox.Show(Me, "Tabela Criada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            Throw New Exception("Erro CriaView" & vbNewLine & ex.Message)
        End Try
        Return bReturn
    End Function
    Private Sub FormGerarPreco_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _strDados = Nothing
            ' If the connection check fails, the form closes before any store or command setup.
            If Not VerDadosInicial(Me, _strDados, _oConexao, False, False, ProPublicas.sCodLoja, True, False, False, Auxiliares.Auxiliar.TipoConexao.OracleNativo, False) Then
                MessageBox.Show(Me, "Não Foi Possível Conectar a Base de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.Close()
                Exit Sub
            End If
            ' The comparison uses ToUpper, so "s" also selects the silent run.
            If My.Application.CommandLineArgs.Count > 0 AndAlso My.Application.CommandLineArgs.Item(0).ToString.ToUpper = "S" Then

                _sCodLoja = ProPublicas.sCodLoja
                _oComando.Connection = _oConexao
                CarregaLoja(_sCodLoja)
                ' Cleared before the export so GerarTxt shows no messages.
                _bMostra = False
                If ListaProduto() Then
                    GerarTxt(_dtProduto, "PRICETAB.txt")
                End If
                ' Closes whether or not a file was written.
                Me.Close()
            Else
                _sCodLoja = ProPublicas.sCodLoja
                _oComando.Connection = _oConexao

                ' The interactive run defaults to the text export.
                rdArqTxt.Checked = True
                CarregaLoja(_sCodLoja)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "FormGerarPreco_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each row becomes code|description|price| with a trailing pipe. For example, code " 123 ",
    ''' description "ABC" and price 4.5 give "123|ABC|4.5|". The price is not trimmed and is
    ''' converted with the current culture, so it may appear as "4,5".
    ''' </summary>
    Private Sub GerarTxt(dtDados As DataTable, sArquivo As String)

        Dim sEscreve As New String(String.Empty)
        Dim sDir As New String(String.Empty)
        Dim strTexto As New StringBuilder
        Dim writer As StreamWriter = Nothing

        Try


            ' Default directory, given to Configuracao as the starting value for the Leitor/Path
            ' setting.
            sDir = "C:\Program Files\Gertec\ServUni2.13.1\BD\"
            Configuracao(Me, "Leitor", "Path", sDir, 6, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.OracleNativo, "" & "RW")
            objAUX.AjeitaPath(sDir, "\")
            ' Creating the folder first keeps the FileStream from failing on a missing directory.
            If Not Directory.Exists(sDir) Then
                Directory.CreateDirectory(sDir)
            End If
            ' The file name is appended directly, so sDir must already end with a separator here.
            sDir &= sArquivo
            For i = 0 To dtDados.Rows.Count - 1
                sEscreve = String.Empty

                sEscreve &= dtDados.Rows(i)("COD_PRODUTO").ToString.Trim & "|"
                sEscreve &= dtDados.Rows(i)("DSC_PRODUTO").ToString.Trim & "|"
                sEscreve &= dtDados.Rows(i)("VALOR_VENDA") & "|"

                If sEscreve <> String.Empty Then
                    strTexto.AppendLine(sEscreve)
                End If
            Next

            ' An empty table writes nothing and leaves any earlier file in place.
            If strTexto.ToString <> String.Empty Then

                If File.Exists(sDir) Then
                    File.Delete(sDir)
                End If

                ' Encoding.Default writes in the system's default code page rather than UTF-8.
                writer = New StreamWriter(New FileStream(sDir, FileMode.Create), System.Text.Encoding.Default)

                ' The builder already ends each row with a line break, so WriteLine adds one more
                ' at the end of the file.
                writer.WriteLine(strTexto.ToString)
                writer.Close()
                If _bMostra Then
                    MessageBox.Show(Me, "Arquivo Gerado Com Sucesso." & vbNewLine & sDir, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                If _bMostra Then
                    MessageBox.Show(Me, "Não Existe Dados Para Essa Seleção.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro GerarTxt" & vbNewLine & ex.Message)

        Finally
            ' Closes the stream if an exception occurs between opening it and the normal Close.
            If Not writer Is Nothing Then
                writer.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' _dtProduto is reset first, so an empty or failed query leaves no rows from an earlier store
    ''' for GerarTxt.
    ''' </summary>
    Private Function ListaProduto() As Boolean
        Dim bReturn As Boolean
        Dim dtDados As New DataTable
        Try

            _dtProduto = New DataTable
            _oComando = New GenericCommand
            _oComando.Connection = _oConexao
            _oComando.CommandText = Comando.ListaProduto(cb_Loja.SelectedValue.ToString)
            bReturn = _oAdo.GenericReadSql(dtDados, _oComando, "Produto") AndAlso dtDados.Rows.Count > 0

            If bReturn Then
                _dtProduto = dtDados
            End If

        Catch ex As Exception
            Throw New Exception("Erro ListaProduto" & vbNewLine & ex.Message)
        End Try
        Return bReturn
    End Function
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enter follows the same path as the Generate button, and Escape or F9 close the form.
    ''' </summary>
    Private Sub FormGerar_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode

                Case Keys.Enter
                    btn_Gerar_Click(sender, New System.EventArgs())
                Case Keys.Escape, Keys.F9
                    Sair()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormGerar_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
