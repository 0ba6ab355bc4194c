' Lists open receivable titles and lets the user mark rows, settle the marked ones or print
' boletos for them. Load draws the grid and, when no client code was passed in, asks for a
' due-date range through Formdat001, then PreencheTela queries the titles and fills the rows. The
' checkbox column "coluna7" is the shared selection state: F5, F6, Space and cell clicks change
' it, and F11 and F12 act only on rows where it is True. F11 runs the settlement commands and
' reloads the grid. F12 writes the marked titles to a text file and starts an external program on
' it.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports TorneRia
Imports Almevik
Imports System.IO

Public Class FormBol001
    ''' <summary>
    ''' Holds the last query result; PreencheTela replaces it with a new table on each reload.
    ''' </summary>
    Private dtTitulo As DataTable = New DataTable
    ''' <summary>
    ''' Shared command object: PreencheTela sets its connection and query, and F11 replaces its
    ''' CommandText for each settled row.
    ''' </summary>
    Private oComando As New GenericCommand
    Private oSql As New GenericSql
    Private oString As New SStrings
    Private oAux As New Auxiliar
    Private oData As New Data
    Private oIni As New VarInis
    Private oFile As New SFiles
    Private iCasas As Integer = 2
    Public sUser As String
    Public sCliente As String
    ''' <summary>
    ''' Due-date bounds in "date hh:mm:ss" text, built in Load; an empty string means that side of
    ''' the range adds no filter.
    ''' </summary>
    Private sDtInicio As String
    Private sDtFinal As String
    ''' <summary>
    ''' Executable name and its folder, given defaults at Load and passed to the configuration
    ''' lookups in F12.
    ''' </summary>
    Private sExecutavel As String
    Private sDiretorio As String
    Private sArquivo As String
    ''' <summary>
    ''' Date-range dialog, shown only when sCliente is empty; its bF9, sDtInicio and sDtFinal are
    ''' read after it closes.
    ''' </summary>
    Dim frmData As New Formdat001

    Private Sub BoletoDataGridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles BoletoDataGridView.CellMouseClick
        Try
            ' RowIndex is -1 for the header, so header clicks do not toggle any row.
            If e.RowIndex >= 0 Then F5Button_Click(sender, New System.EventArgs())

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro BoletoDataGridView_CellMouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Flips the checkbox of the current row; cell clicks and the Space and F5 keys reach it.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As EventArgs)
        Try

            BoletoDataGridView.CurrentRow.Cells("coluna7").Value = Not BoletoDataGridView.CurrentRow.Cells("coluna7").Value

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F6Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Sets every row to the inverse of the first row's checkbox: if row 0 is checked, all rows
    ''' become unchecked, otherwise all become checked. On an empty grid the loop does not run.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Dim bSelecao As Boolean = False
        Try

            ' The Enabled flag also guards the keyboard path, which calls this method directly
            ' even while the button is disabled.
            If F6Button.Enabled = True Then
                F6Button.Enabled = False

                For i As Integer = 0 To BoletoDataGridView.Rows.Count - 1
                    ' The target value is taken from row 0 only, before row 0 is overwritten, so
                    ' all rows end with the same value.
                    If i = 0 Then bSelecao = CBool(Not BoletoDataGridView.Rows(i).Cells("coluna7").Value)
                    BoletoDataGridView.Rows(i).Cells("coluna7").Value = bSelecao
                Next
                F6Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F6Button.Enabled = True
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try

            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Settles each checked title after a permission check for function 505 and a confirmation
    ''' whose default button is No. The local oData and oAux hide the fields of the same names
    ''' inside this method.
    ''' </summary>
    Private Sub F11Button_Click(sender As Object, e As EventArgs) Handles F11Button.Click
        Dim oData As New Data, oAux As New SStrings
        If F11Button.Enabled = True Then
            ' Disabling the button keeps F11 from starting a second run while this one is in
            ' progress; Finally enables it again on every exit path.
            F11Button.Enabled = False
            Try
                Dim sMensagem As String = ""
                If Permissao.Autoriza_Modulo_Funcao(505, sUser, Auxiliares.Publicas.drEmpresa("COD_LOJA"), GenericCommand.GenericConnection, True, sMensagem, False) Then
                    ' Button2 (No) is the default, so pressing Enter cancels the settlement.
                    If MessageBox.Show("Confirma Quitação dos Títulos Selecionados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information,
                                   MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        For i As Integer = 0 To BoletoDataGridView.Rows.Count - 1
                            ' Rows that are not checked are skipped, so titles only change when
                            ' the user marked them.
                            If CBool(BoletoDataGridView.Rows(i).Cells("coluna7").Value) Then

                                'comandos de atualizacao da venda relacionada ao titulo
                                oComando.CommandText = ComandoTxt.Atualiza_Venda_Itens("A", Trim(BoletoDataGridView.Rows(i).Cells("cod_cliente").Value), "", Trim(BoletoDataGridView.Rows(i).Cells("nro_titulo").Value), oData.DToST(CDate(BoletoDataGridView.Rows(i).Cells("dta_geracao_titulo").Value), False),
                                                                                       oData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))) & " " & oData.DToHS(Date.Now()), "", "", sUser, Auxiliares.Publicas.drEmpresa("COD_LOJA"))


                                ' Each row has its own Try, so an error on one title is shown and
                                ' the loop goes on with the next title.
                                Try

                                    'Altera Titulo
                                    Dim dtVenda As DataTable = New DataTable, sComando As String = String.Empty
                                    ' For every sale linked to the title, a "B" command is built
                                    ' and appended after the row's "A" command, so both go to the
                                    ' database in the same execution.
                                    If SFuncoes.PegaVendaTitulo(Trim(BoletoDataGridView.Rows(i).Cells("nro_titulo").Value), Trim(BoletoDataGridView.Rows(i).Cells("cod_cliente").Value), dtVenda, True) Then
                                        For k As Integer = 0 To dtVenda.Rows.Count - 1
                                            sComando &= ComandoTxt.Atualiza_Venda_Itens("B", dtVenda.Rows(k)("COD_CLIENTE"), dtVenda.Rows(k)("COD_CONSUMIDOR"), "", "",
                                                  Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"),
                                                  dtVenda.Rows(k)("NRO_VENDA"), oData.DToST(CDate(dtVenda.Rows(k)("DTA_HRA_VENDA")), False),
                                                  sUser, dtVenda.Rows(k)("COD_LOJA"))
                                        Next
                                        oComando.CommandText &= sComando & vbCrLf
                                    End If

                                    ' One execute call per title runs the "A" command together
                                    ' with any appended "B" commands; a False result only shows a
                                    ' message naming that title.
                                    If oSql.GenericExecSqlNonQuery(oComando, False, False, True, True) = False Then _
                                    MessageBox.Show("Não Foi Possivel Efetuar a Quitação do Título : " & Trim(BoletoDataGridView.Rows(i).Cells("nro_titulo").Value) & "!",
                                                "Atenção",
                                                MessageBoxButtons.OK, MessageBoxIcon.Information,
                                                MessageBoxDefaultButton.Button1)

                                Catch ex As Exception
                                    MessageBox.Show(ex.Message)
                                End Try
                            End If
                        Next
                        ' Reloads the grid after all checked rows are processed; it runs even when
                        ' some titles failed.
                        PreencheTela()
                    End If
                Else
                    ' When permission is refused, access is reported as denied whatever the
                    ' current row's checkbox holds.
                    MessageBox.Show("Acesso Não Permitido !")
                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Erro F11Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                F11Button.Enabled = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes one block of numbered key=value lines (01 to 16) for each checked row into
    ''' BOL&lt;user&gt;.txt in the configured folder, then starts the configured executable with
    ''' that file as its argument.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim sNome As String, sinfoarq As String, sCep As String, oStream As FileStream = Nothing
        Try

            ' The defaults set in Load are passed in, and the values these two calls leave in
            ' sDiretorio and sExecutavel build the file name and the command line below.
            ProPublicas.Configuracao(Me, "Boleto", "Diretorio", sDiretorio, ProPublicas.ConfiguracaoEnum.Empresa, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "RW")
            ProPublicas.Configuracao(Me, "Boleto", "Executavel", sExecutavel, ProPublicas.ConfiguracaoEnum.Empresa, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "RW")

            ' Adjusts the folder path with "\" before file names are appended to it.
            oAux.AjeitaPath(sDiretorio, "\")
            sNome = sDiretorio & "BOL" & sUser & ".txt"
            sinfoarq = String.Empty

            'geração do arquivo
            For i As Integer = 0 To BoletoDataGridView.Rows.Count - 1
                If CBool(BoletoDataGridView.Rows(i).Cells("coluna7").Value) Then

                    sCep = CStr(BoletoDataGridView.Rows(i).Cells("nro_cep").Value)
                    ' Left-pads the postal code to eight digits: "1234" gets four zeros and
                    ' becomes "00001234", a seven-character code gets one zero, and codes of eight
                    ' or more characters are left as they are.
                    If sCep.Length = 7 Then
                        sCep = "0" & sCep
                    ElseIf sCep.Length < 7 Then
                        For j As Integer = 1 To 8 - sCep.Length
                            sCep = "0" & sCep
                        Next
                    End If

                    ' Keys 03 and 05 both carry valor_total, 06 is always empty and 08 is always
                    ' 1. Commas are stripped from the formatted amounts, so a value formatted as
                    ' "150,00" is written as "15000". Blocks of several rows follow one another in
                    ' the same text.
                    sinfoarq &= (("01=" & oData.DToS(CDate(BoletoDataGridView.Rows(i).Cells("dta_vencimento").Value))) & vbCrLf &
                            ("02=" & oData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")))) & vbCrLf &
                            ("03=" & oAux.FormatDec(BoletoDataGridView.Rows(i).Cells("valor_total").Value, 2, True).Replace(",", "")) & vbCrLf &
                            ("04=" & oAux.FormatDec(BoletoDataGridView.Rows(i).Cells("valor_desconto").Value, 2, True).Replace(",", "")) & vbCrLf &
                            ("05=" & oAux.FormatDec(BoletoDataGridView.Rows(i).Cells("valor_total").Value, 2, True).Replace(",", "")) & vbCrLf &
                            ("06=") & vbCrLf &
                            ("07=" & BoletoDataGridView.Rows(i).Cells("nro_titulo").Value & vbCrLf) &
                            ("08=1") & vbCrLf &
                            ("09=" & BoletoDataGridView.Rows(i).Cells("nome_logradouro").Value & vbCrLf) &
                            ("10=" & BoletoDataGridView.Rows(i).Cells("nro_imovel").Value & vbCrLf) &
                            ("11=" & BoletoDataGridView.Rows(i).Cells("complemento").Value & vbCrLf) &
                            ("12=" & BoletoDataGridView.Rows(i).Cells("bairro").Value & vbCrLf) &
                            ("13=" & BoletoDataGridView.Rows(i).Cells("municipio").Value & vbCrLf) &
                            ("14=" & sCep & vbCrLf) &
                            ("15=" & BoletoDataGridView.Rows(i).Cells("razao_social").Value & vbCrLf) &
                            ("16=" & BoletoDataGridView.Rows(i).Cells("cnpj_cpf").Value & vbCrLf))
                End If
            Next

            ' If no row is checked, the text stays empty and no file is written and nothing is
            ' started.
            If sinfoarq <> String.Empty Then
                ' Any older file for this user is deleted first, so the new file holds only the
                ' current selection.
                If File.Exists(sNome) Then File.Delete(sNome)

                If oFile.CriarArquivo(sNome, oStream, 1000) Then
                    If oFile.AddText(oStream, sinfoarq) Then
                        ' The stream is closed before the program starts, so the file is complete
                        ' on disk when the program opens it; Finally closes it again if an error
                        ' occurs earlier.
                        oStream.Close()
                        ' Both the program path and the file path are wrapped in quotes so that
                        ' folders with spaces still work. Because Wait is False, Shell returns
                        ' without waiting for the program to exit.
                        Shell("""" & sDiretorio & sExecutavel & """ """ & sNome & """", AppWinStyle.NormalFocus, False, 5000)
                    Else
                        MessageBox.Show("Não Foi Possivel Inserir Informações no Arquivo : " & sNome, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(Me, "Não Foi Possivel Criar o Arquivo : " & sNome, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If oStream IsNot Nothing Then oStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid columns from scratch. PreencheTela adds rows by position, so the order
    ''' here must match the order of its Rows.Add arguments, 19 values in all. The other methods
    ''' read the cells by these column names.
    ''' </summary>
    Private Sub Desenhar()
        Dim ColCheck As New DataGridViewCheckBoxColumn

        Try
            BoletoDataGridView.Rows.Clear()
            BoletoDataGridView.Columns.Clear()
            BoletoDataGridView.AllowUserToResizeRows = False : BoletoDataGridView.AllowUserToResizeColumns = False

            BoletoDataGridView.Columns.Add("nome_fantasia", "Cliente")
            BoletoDataGridView.Columns("nome_fantasia").Width = 300

            BoletoDataGridView.Columns.Add("status_titulo", "Status")
            BoletoDataGridView.Columns("status_titulo").Width = 80

            BoletoDataGridView.Columns.Add("nro_titulo", "Titulo")
            BoletoDataGridView.Columns("nro_titulo").Width = 100

            BoletoDataGridView.Columns.Add("valor_total", "Valor")
            BoletoDataGridView.Columns("valor_total").Width = 80

            BoletoDataGridView.Columns.Add("dta_vencimento", "Vencimento")
            BoletoDataGridView.Columns("dta_vencimento").Width = 75

            BoletoDataGridView.Columns.Add("dsc_tipo_cliente", "Tipo Cliente")
            BoletoDataGridView.Columns("dsc_tipo_cliente").Width = 100

            ' "coluna7" is the selection checkbox that F5, F6, F11 and F12 read and write;
            ' TrueValue and FalseValue make its cells hold Booleans.
            ColCheck.Name = "coluna7"
            ColCheck.HeaderText = ""
            ColCheck.TrueValue = True
            ColCheck.FalseValue = False
            ColCheck.Width = 22
            BoletoDataGridView.Columns.Add(ColCheck)

            ' The hidden columns carry the data that F11 needs for settlement and that F12 writes
            ' into the boleto file, without showing it in the grid.
            BoletoDataGridView.Columns.Add("cod_cliente", "")
            BoletoDataGridView.Columns("cod_cliente").Visible = False

            BoletoDataGridView.Columns.Add("dta_geracao_titulo", "")
            BoletoDataGridView.Columns("dta_geracao_titulo").Visible = False

            BoletoDataGridView.Columns.Add("valor_pagamento", "")
            BoletoDataGridView.Columns("valor_pagamento").Visible = False

            BoletoDataGridView.Columns.Add("valor_desconto", "")
            BoletoDataGridView.Columns("valor_desconto").Visible = False

            BoletoDataGridView.Columns.Add("nome_logradouro", "")
            BoletoDataGridView.Columns("nome_logradouro").Visible = False

            BoletoDataGridView.Columns.Add("nro_imovel", "")
            BoletoDataGridView.Columns("nro_imovel").Visible = False

            BoletoDataGridView.Columns.Add("complemento", "")
            BoletoDataGridView.Columns("complemento").Visible = False

            BoletoDataGridView.Columns.Add("municipio", "")
            BoletoDataGridView.Columns("municipio").Visible = False

            BoletoDataGridView.Columns.Add("nro_cep", "")
            BoletoDataGridView.Columns("nro_cep").Visible = False

            BoletoDataGridView.Columns.Add("bairro", "")
            BoletoDataGridView.Columns("bairro").Visible = False

            BoletoDataGridView.Columns.Add("razao_social", "")
            BoletoDataGridView.Columns("razao_social").Visible = False

            BoletoDataGridView.Columns.Add("cnpj_cpf", "")
            BoletoDataGridView.Columns("cnpj_cpf").Visible = False

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the defaults, draws the grid and, when no client was passed in, gets a date range from
    ''' the dialog before loading the titles.
    ''' </summary>
    Private Sub FormBol001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            sDtInicio = String.Empty : sDtFinal = String.Empty
            sExecutavel = "Bolonlin.exe"
            sDiretorio = CurDir()
            oAux.AjeitaPath(sDiretorio, "\")

            ' iCasas is taken from the application culture's decimal digits.
            iCasas = My.Application.Culture.NumberFormat.NumberDecimalDigits
            Desenhar()
            If sCliente = String.Empty Then
                frmData.ShowDialog()
                ' bF9 set on the dialog hides this form and closes it without running the query.
                If frmData.bF9 Then
                    Me.Visible = False
                    F9Button_Click(sender, New System.EventArgs())
                    Exit Sub
                Else
                    ' The start is set to the beginning of its day and the end to 23:59:59, so
                    ' titles due on the last chosen day are included.
                    If frmData.sDtInicio <> String.Empty Then sDtInicio = oData.CToS(frmData.sDtInicio) & " 00:00:00"
                    If frmData.sDtFinal <> String.Empty Then sDtFinal = oData.CToS(frmData.sDtFinal) & " 23:59:59"
                End If
            End If

            PreencheTela()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormBol001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the open titles and refills the grid. When a client code is set, it filters by that
    ''' client only and ignores the date range. Otherwise it applies whichever date bounds are set.
    ''' Both branches keep only titles with status 'A' and flag 'C'.
    ''' </summary>
    Private Sub PreencheTela()
        Try
            dtTitulo = New DataTable

            ' The "A" culture switch is undone in Finally with "V", so it is restored even when
            ' the query or the grid fill throws.
            oData.CultureChange("A"c)

            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = ComandoTxt.Boleto_Titulo()
            If sCliente <> String.Empty Then
                ' Single quotes in the client code are doubled before it is placed in the SQL
                ' text.
                oComando.CommandText &= " WHERE  TB_TITULO_FINANCEIRO.COD_RELACIONADO = '" & sCliente.Replace("'", "''") & "' AND " &
                                    " TB_TITULO_FINANCEIRO.STS_TITULO_FINANCEIRO = 'A' AND " &
                                    " TB_TITULO_FINANCEIRO.FLG_TITULO_FINANCEIRO = 'C' "
            Else
                oComando.CommandText &= " WHERE  TB_TITULO_FINANCEIRO.STS_TITULO_FINANCEIRO = 'A' AND " &
                                    " TB_TITULO_FINANCEIRO.FLG_TITULO_FINANCEIRO = 'C' "

                If sDtInicio <> String.Empty Then oComando.CommandText &= " AND TB_TITULO_FINANCEIRO.DTA_VENCIMENTO >= '" & sDtInicio.Replace("'", "''") & "' "
                If sDtFinal <> String.Empty Then oComando.CommandText &= " AND TB_TITULO_FINANCEIRO.DTA_VENCIMENTO <= '" & sDtFinal.Replace("'", "''") & "' "
            End If
            ' Sorts by the due date as yyyymmdd text (style 112), then by trade name.
            oComando.CommandText &= " ORDER BY CONVERT (CHAR(8),TB_TITULO_FINANCEIRO.DTA_VENCIMENTO,112),TB_CLIENTE.NOME_FANTASIA"

            ' Old rows are cleared before the read, so a failed read leaves the grid empty.
            BoletoDataGridView.Rows.Clear()

            Dim exErro As Exception = Nothing
            If oSql.GenericReadSql(dtTitulo, oComando, "Titulo", exErro, True) Then
                Application.DoEvents()
                For i As Integer = 0 To dtTitulo.Rows.Count - 1
                    ' Each row starts with the status "Pendente" and an unchecked box. The due
                    ' date is passed through DToC and back through CToD before it is stored in the
                    ' cell.
                    BoletoDataGridView.Rows.Add(dtTitulo.Rows(i)("nome_fantasia"), "Pendente",
                                                dtTitulo.Rows(i)("nro_titulo_financeiro"),
                                                dtTitulo.Rows(i)("valor_total"),
                                                oData.CToD(oData.DToC(CDate(dtTitulo.Rows(i)("dta_vencimento")))),
                                                dtTitulo.Rows(i)("dsc_tipo_cliente"),
                                                False,
                                                dtTitulo.Rows(i)("cod_relacionado"),
                                                dtTitulo.Rows(i)("dta_titulo_financeiro"),
                                                dtTitulo.Rows(i)("valor_pagamento"),
                                                dtTitulo.Rows(i)("valor_desconto"),
                                                dtTitulo.Rows(i)("nome_logradouro").ToString,
                                                dtTitulo.Rows(i)("nro_imovel"),
                                                dtTitulo.Rows(i)("complemento").ToString,
                                                dtTitulo.Rows(i)("municipio").ToString,
                                                dtTitulo.Rows(i)("nro_cep"),
                                                dtTitulo.Rows(i)("bairro").ToString,
                                                dtTitulo.Rows(i)("razao_social"),
                                                dtTitulo.Rows(i)("cnpj_cpf").ToString)
                Next
            Else
                Application.DoEvents()
                ' When GenericReadSql reports False, the user is told no pending title matches and
                ' the form closes itself. This also happens when the reload runs after F11.
                MessageBox.Show("Não Há Título Pendente Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                F9Button_Click(New System.Object, New System.EventArgs())
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oData.CultureChange("V"c)
        End Try
    End Sub

    ''' <summary>
    ''' Maps keys to the button handlers: Space and F5 toggle the current row, F6 toggles all rows,
    ''' F9 closes, F11 settles and F12 prints. F7, F8 and F10 are caught here but do nothing.
    ''' </summary>
    Private Sub FormBol001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try

            Select Case e.KeyValue
                Case 32 : F5Button_Click(sender, New System.EventArgs())
                Case 116 : F5Button_Click(sender, New System.EventArgs())
                Case 117 : F6Button_Click(sender, New System.EventArgs())
                Case 120 : F9Button_Click(sender, New System.EventArgs())
                Case 122 : F11Button_Click(sender, New System.EventArgs())
                Case 123 : F12Button_Click(sender, New System.EventArgs())
                Case 118
                Case 119
                Case 121
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormBol001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
