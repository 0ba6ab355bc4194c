' Lists the manufacturers and suppliers set up for file communication in a grid, and opens
' FormCom002 for the one picked with Enter. On load it can ask for stores through FormLoja, builds
' the grid columns, reads the supplier rows flagged "S" into _dtFor, and fills the grid from that
' table. If no rows come back, the form closes. _dtFor stays the full record: the hidden Codigo
' cell only locates the DataRow handed to FormCom002. PreencheTable separately turns a fixed-width
' text file into a DataTable, driven by a table of field positions. Escape or F9 closes the form.
Imports System.Data
Imports System.IO
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar

Public Class FormCom001

    ''' <summary>
    ''' Shared command reused by every query; its parameters are cleared before each use so none
    ''' carry over.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Supplier rows loaded once in Load; the grid's Enter handler searches it again by code.
    ''' </summary>
    Private _dtFor As New DataTable
    ''' <summary>
    ''' Progress window, recreated on each PreencheTable call and closed in its Finally block.
    ''' </summary>
    Private _oMsg As New Auxiliares.FrmShowAlert
    ''' <summary>
    ''' Replaced in Load when several stores are in use; its arrCodLojas is later passed to
    ''' FormCom002.
    ''' </summary>
    Private _frmLoja As New Almevik.FormLoja
    ''' <summary>
    ''' Rebuilds the grid from nothing, so calling it again never leaves duplicate columns; only
    ''' Descricao is visible, the hidden columns just carry data. Returns False after showing the
    ''' error if anything throws.
    ''' </summary>
    Private Function Desenhar() As Boolean
        Dim bDesenha As Boolean = True
        Try
            With FornecedorDataGridView
                If .Rows.Count > 0 Then .Rows.Clear()
                If .Columns.Count > 0 Then .Columns.Clear()
                ' Column order matters: Preenche adds rows by position, so the i-th column here
                ' takes the i-th item of its array.
                .Columns.Add("Codigo", "Codigo")
                .Columns("Codigo").Visible = False
                .Columns.Add("Descricao", "Descrição")
                .Columns("Descricao").Width = 225
                .Columns.Add("FLAG_CADASTRO", "Cadastrar")
                .Columns("FLAG_CADASTRO").Visible = False
                .Columns.Add("DSC_CAMINHO", "Caminho")
                .Columns("DSC_CAMINHO").Visible = False
                .Columns.Add("DSC_PEDIDO_ENVIO", "ENVIO")
                .Columns("DSC_PEDIDO_ENVIO").Visible = False
                .Columns.Add("DSC_PEDIDO_RECEBER", "RECEBER")
                .Columns("DSC_PEDIDO_RECEBER").Visible = False
            End With
        Catch ex As Exception
            bDesenha = False
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return bDesenha
    End Function

    Private Sub FormCom001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As New DataTable
        Dim sMsg As String = String.Empty
        Try
            ' The store picker is modal and comes before the data load, so the chosen stores
            ' already sit on _frmLoja when Enter is pressed later.
            If Almevik.ProPublicas.bMultiloja Then
                _frmLoja = New Almevik.FormLoja
                _frmLoja.ShowDialog()
            End If
            _dtFor = New DataTable
            Call Desenhar()
            '
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = CommandComunicacao.DadosFornecedor
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@FLAGARQUIVOFTP", "S")
            End With
            ' If the read reports failure, nothing is shown from here and the form stays open with
            ' an empty grid.
            If _oAdo.GenericReadSql(_dtFor, _oComando, "Fornecedor") Then
                If _dtFor.Rows.Count > 0 Then
                    Call Preenche()
                Else
                    MessageBox.Show(Me, "Não Existe Fábricante ou Fornecedor Configurado Para Efetuar Comunicação !", "Atnção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Closing from inside Load stops the form from staying up with nothing to
                    ' pick.
                    Call Sair()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPre001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCom001_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            Me.Visible = True
            objAUX.WinTop000(CInt(Me.Handle))
            Me.WindowState = FormWindowState.Normal
            Me.StartPosition = FormStartPosition.CenterScreen
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCom001_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function Preenche() As Boolean
        Preenche = True
        Try

            With FornecedorDataGridView.Rows
                .Clear()


                For i = 0 To _dtFor.Rows.Count - 1
                    ' Values go in by position to match Desenhar; the DSC_CAMINHO cell is left
                    ' Nothing, and the ENVIO column takes the DSC_PEDIDO_ENVIAR field.
                    .Add({_dtFor.Rows(i)("COD_FABRICANTE"), _dtFor.Rows(i)("DSC_FANTASIA"), _dtFor.Rows(i)("FLAG_CADASTRO"), Nothing, _dtFor.Rows(i)("DSC_PEDIDO_ENVIAR"), _dtFor.Rows(i)("DSC_PEDIDO_RECEBER")})
                Next
            End With
        Catch ex As Exception
            Preenche = False
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function


    ''' <summary>
    ''' Reads sArquivo line by line, using the layout rows of dtCampos whose FLAG_REGISTRO equals
    ''' sTpReg. Each accepted line becomes one row of a new table with dtRegistro's column names.
    ''' dtRegistro is replaced only if the whole file is read without error; otherwise it keeps its
    ''' old value and the function returns False.
    ''' </summary>
    Private Function PreencheTable(ByVal dtCampos As DataTable, ByVal sArquivo As String, ByVal sTpReg As String, ByRef dtRegistro As DataTable, ByVal bVisualiza As Boolean, ByVal bPreco As Boolean) As Boolean

        Dim objFile As StreamReader = Nothing
        Dim drCampo() As DataRow = Nothing
        Dim iBuffer As Integer = 0
        Dim iLinha As Integer = 0
        Dim iPosicoes As Integer = 0
        Dim sLinha As New String(CType(String.Empty, Char()))
        Dim sCampo As New String(CType(String.Empty, Char()))
        Dim sFlagCompletar As New String(CType(String.Empty, Char()))
        Dim dtNew As New DataTable
        Dim bOK As Boolean = False
        PreencheTable = True
        Try
            ' FileShare.ReadWrite lets the file open while another process still holds it for
            ' writing; Encoding.Default reads it in the system code page.
            objFile = New StreamReader(New FileStream(sArquivo, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), System.Text.Encoding.Default)
            drCampo = dtCampos.Select("FLAG_REGISTRO='" & sTpReg & "'")
            ' qta_registro of the first layout row is a line number, either the only header line
            ' ("C") or the first detail line ("P"). With no matching layout row, drCampo(0) throws
            ' and the read ends with False.
            iBuffer = CType(drCampo(0)("qta_registro"), Integer)
            iLinha = 0
            iPosicoes = 0
            sLinha = String.Empty
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Linha " & iLinha
            _oMsg.Show(Me)
            For k = 0 To dtRegistro.Columns.Count - 1
                dtNew.Columns.Add(dtRegistro.Columns(k).ColumnName)
            Next
            While Not objFile.EndOfStream
                iLinha += 1
                _oMsg.lblMSG.Text = "Produto " & iLinha
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                sLinha = String.Empty
                sLinha = objFile.ReadLine
                ' An empty line resets bOK, so it is skipped and never becomes a row.
                If sLinha <> String.Empty Then
                    If sTpReg = "C" Then
                        If iLinha = iBuffer Then
                            bOK = True
                        Else
                            bOK = False
                            Exit While
                        End If
                    ElseIf sTpReg = "P" Then
                        ' For "P", each non-empty line from iBuffer on is taken, and earlier lines
                        ' are skipped.
                        If iLinha >= iBuffer Then
                            bOK = True
                        End If
                    End If
                Else
                    bOK = False
                End If
                If bOK Then
                    ' Adds an empty row that the field loop fills by column name.
                    dtNew.Rows.Add(New Object() {})
                    For j = 0 To drCampo.Length - 1
                        sCampo = String.Empty
                        With drCampo(j)
                            If .Item("num_inicio").ToString <> String.Empty Then
                                ' A ';' list in num_inicio describes a field made of several
                                ' pieces. Each start and length pair is cut, trimmed and joined
                                ' with a trailing space. A ';' at index 0 is not treated as a
                                ' list.
                                If .Item("num_inicio").ToString.IndexOf(";") > 0 Then
                                    iPosicoes = objSTR.Occurs(.Item("NUM_INICIO").ToString(), ";")
                                    For k = 1 To iPosicoes
                                        sCampo = String.Concat(sCampo, Trim(sLinha.Substring(objSTR.RetString(.Item("num_inicio"), ";", k), objSTR.RetString(.Item("num_tamanho"), ";", k))), " ")
                                    Next
                                Else
                                    ' num_inicio is a zero-based offset. A line shorter than start
                                    ' plus length makes Substring throw, which ends the whole read
                                    ' with False.
                                    sCampo = Trim(sLinha.Substring(.Item("num_inicio"), .Item("num_tamanho")))
                                End If
                                ' Numeric fields carry implied decimals. With QTA_CASAS = 2 the
                                ' divisor is 100, so "001250" becomes 12.5, stored as "12.5" even
                                ' where the culture writes "12,5". A zero result is stored as
                                ' "0.00". More than 9 places overflows the Integer divisor and
                                ' throws.
                                If .Item("FLAG_TIPO") = "D" OrElse .Item("FLAG_TIPO") = "N" Then
                                    iPosicoes = 1
                                    For iCount = 1 To .Item("QTA_CASAS")
                                        iPosicoes *= 10
                                    Next
                                    sCampo = CType(sCampo, Double) / iPosicoes
                                    If sCampo = "0" Then
                                        sCampo = "0.00"
                                    End If
                                    dtNew.Rows(dtNew.Rows.Count - 1).Item(.Item("dsc_campo_tabela")) = Trim(sCampo.Replace(",", "."))
                                Else
1:
                                    ' Single quotes are removed from text fields before padding.
                                    sCampo = sCampo.Replace("'", "")
2:
                                    If sCampo.IndexOf("'") > 0 Then
                                        GoTo 1
                                    End If
                                    ' FLAG_COMPLETAR gives the fill character; a null or empty
                                    ' value means a space, otherwise the value is converted to a
                                    ' Char.
                                    If .Item("FLAG_COMPLETAR") Is DBNull.Value OrElse .Item("FLAG_COMPLETAR") = String.Empty Then
                                        sFlagCompletar = " "
                                    Else
                                        sFlagCompletar = .Item("FLAG_COMPLETAR")
                                    End If
                                    If .Item("FLAG_ALINHAR") IsNot DBNull.Value Then
                                        ' "C" pads to QTA_CAMPO centred, "D" and "E" use PadR and
                                        ' PadL. With bPreco set, "D" and "E" fields stay unpadded
                                        ' while "C" is still padded. The Trim on storing strips a
                                        ' space fill again at the edges.
                                        Select Case .Item("FLAG_ALINHAR")
                                            Case "C"
                                                sCampo = objSTR.PadC(sCampo, .Item("QTA_CAMPO"), CType(sFlagCompletar, Char))
                                            Case "D"
                                                If Not bPreco Then sCampo = objSTR.PadR(sCampo, .Item("QTA_CAMPO"), CType(sFlagCompletar, Char))
                                            Case "E"
                                                If Not bPreco Then sCampo = objSTR.PadL(sCampo, .Item("QTA_CAMPO"), CType(sFlagCompletar, Char))
                                        End Select
                                    End If
                                    dtNew.Rows(dtNew.Rows.Count - 1).Item(.Item("dsc_campo_tabela")) = Trim(sCampo)
                                End If
                            ' A field without a start position is not read from the line. Only
                            ' DSC_COR and COD_TAMANHO then receive the layout row's FLAG_COMPLETAR
                            ' as a fixed value; any other field stays empty.
                            ElseIf .Item("DSC_CAMPO_TABELA") = Almevik.ProPublicas.Campos.DSC_COR.ToString() OrElse .Item("DSC_CAMPO_TABELA") = Almevik.ProPublicas.Campos.COD_TAMANHO.ToString() Then
                                dtNew.Rows(dtNew.Rows.Count - 1).Item(.Item("dsc_campo_tabela")) = .Item("FLAG_COMPLETAR")
                            End If
3:
                        End With
                    Next
                End If
            End While
            dtRegistro = dtNew
        Catch ex As Exception
            PreencheTable = False
            MessageBox.Show(Me, ex.Message, "Erro PreencheCorpo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on both success and failure, so the progress window and the file are always
            ' closed.
            FechaShow(_oMsg)
            If objFile IsNot Nothing Then
                objFile.Close()
            End If
        End Try
    End Function


    Private Sub Sair()
        Try
            ' A ThreadAbortException raised while closing is swallowed with no message.
            Me.Close()
        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPre001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Key value 27 is Escape and 120 is F9.
            Select Case e.KeyValue
                Case 27 : Sair()
                Case 120 : Sair()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPre001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter takes the current row's hidden code and finds its full supplier row in _dtFor. It
    ''' hides this form while FormCom002 runs modally, then closes this form too when FormCom002
    ''' leaves _bSair False. Otherwise this form is shown again.
    ''' </summary>
    Private Sub FornecedorDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles FornecedorDataGridView.KeyDown
        Dim oEnvio As FormCom002
        Dim index As Integer = -1
        Dim rows() As DataRow = Nothing
        Try
            Select Case e.KeyValue
                Case 13
                    oEnvio = New FormCom002

                    index = FornecedorDataGridView.CurrentRow.Index
                    ' The code is put into the filter inside quotes and compared with
                    ' COD_FABRICANTE as text.
                    rows = _dtFor.Select("COD_FABRICANTE = '" & FornecedorDataGridView.Rows(index).Cells("codigo").Value & "'")
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        oEnvio._drFabricante = rows(0)

                        Me.Hide()
                        If Almevik.ProPublicas.bMultiloja Then
                            oEnvio._arrCodLoja = _frmLoja.arrCodLojas
                        End If
                        oEnvio.ShowDialog()
                        If Not oEnvio._bSair Then
                            Sair()
                        Else
                            Me.Visible = True
                            ' Setting TopMost and then clearing it brings the form to the front
                            ' without leaving it always on top.
                            Me.TopMost = True
                            Me.TopMost = False
                        End If

                    End If
                    ' Suppressing the key keeps the grid from moving to the next row on Enter,
                    ' even when no supplier row matched.
                    e.SuppressKeyPress = True

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FornecedorDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A typed letter is uppercased and selects the first row whose Descricao starts with it,
    ''' searching from the top each time. Repeating a letter therefore stays on the same row, and a
    ''' name that starts in lowercase never matches. An empty description makes Substring throw,
    ''' which is caught and shown.
    ''' </summary>
    Private Sub FornecedorDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles FornecedorDataGridView.KeyPress
        Dim sLetra As String = String.Empty
        Try
            If FornecedorDataGridView.RowCount > 0 Then
                If Char.IsLetter(e.KeyChar) Then
                    sLetra = e.KeyChar
                    sLetra = sLetra.ToUpper
                    For i = 0 To FornecedorDataGridView.RowCount - 1
                        If sLetra = FornecedorDataGridView.Rows(i).Cells("Descricao").Value.ToString().Substring(0, 1) Then
                            FornecedorDataGridView.CurrentCell = FornecedorDataGridView.Rows(i).Cells("Descricao")
                            FornecedorDataGridView.Rows(i).Cells("Descricao").Selected = True
                            Exit Sub
                        End If
                    Next

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FornecedorDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' The grid is only read (EditProgrammatically, and nothing calls BeginEdit): Mono opens an editing box on a
    ' click on the current row all the same, which would take Enter and the letters from the grid's handlers.
    Private Sub FornecedorDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles FornecedorDataGridView.CellBeginEdit
        e.Cancel = True
    End Sub

End Class
