''' <summary>
''' Shows a grid of CFOP codes and lets the user pick one with Enter, storing the choice in _oCfop
''' and in Notas.ini. On Load it reads a directory from Apotheke.ini in the current directory and
''' builds three grid columns. It then makes sure the shared database connection is open through
''' conectar. Preenche fills the grid using ComandoCfop.CFOP with _sTipo and _bTodos. Because Load
''' reads _sTipo, _bTodos and _sCfopPadrao, they must be set before the form loads. _bSair becomes
''' True whenever the form closes.
''' </summary>
Public Class FormBrowser
    Public _oCfop As New BrwCfop.CFOP
    Public _bSair As Boolean
    Public _bTodos As Boolean
    ''' <summary>
    ''' Used as the FLAG_CFOP filter, and an empty value becomes "T" on Load.
    ''' </summary>
    Public _sTipo As New String("")
    ''' <summary>
    ''' When it equals a row's COD_CFOP, Preenche preselects that row.
    ''' </summary>
    Public _sCfopPadrao As New String("")

    ''' <summary>
    ''' Prefix for Notas.ini, joined by plain concatenation, so any path separator must already be
    ''' part of the stored value.
    ''' </summary>
    Dim _sDiretorio As String = String.Empty
    Dim _oComando As New Conexao.GenericCommand
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _oMsg As New Auxiliares.FrmShowAlert


    ''' <summary>
    ''' Keeps the description and code cells of the current row selected together as the selection
    ''' moves.
    ''' </summary>
    Private Sub SelecaoDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles SelecaoDataGridView.SelectionChanged
        Dim iRow As Integer = 0
        Try
            iRow = SelecaoDataGridView.CurrentCell.RowIndex
            SelecaoDataGridView.Rows(iRow).Cells(0).Selected = True
            SelecaoDataGridView.Rows(iRow).Cells(1).Selected = True
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro SelecaoDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the shared GenericConnection whenever its state is anything but Closed. Otherwise it
    ''' loads settings with ConfigHost, connects, and reads the state again. It returns False if the
    ''' settings fail or the connection stays closed. A state read that throws counts as not
    ''' connected, while other failures are rethrown with an "Erro conectar" prefix.
    ''' </summary>
    Private Function conectar() As Boolean
        Dim oPub As New TorneRia.publica

        Try
            conectar = False
            Try
                conectar = Conexao.GenericCommand.GenericConnection.State <> ConnectionState.Closed

            Catch ex As Exception
                conectar = False
            End Try
            'conecta com o banco.
            If Not conectar Then
                If Not oPub.ConfigHost(oPub.dados, "O") Then
                    conectar = False
                Else
                    conectar = _oAdo.GenericConnect(Conexao.GenericCommand.GenericConnection, oPub.dados, False, True)
                    Try
                        conectar = Conexao.GenericCommand.GenericConnection.State <> ConnectionState.Closed
                    Catch ex As Exception
                        conectar = False
                    End Try
                End If

            End If
        Catch ex As Exception
            Throw New Exception("Erro conectar" & vbNewLine & ex.Message)
        End Try
    End Function

    Private Sub FormBrowser_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        _bSair = True
    End Sub

    ''' <summary>
    ''' Escape and F9 both close the form without touching _oCfop, so no new choice is recorded.
    ''' </summary>
    Private Sub FormBrowser_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Windows.Forms.Keys.Escape
                    Me.Close()
                Case Windows.Forms.Keys.F9
                    Me.Close()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormBrowser_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub FormBrowser_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _bSair = False

            ' Because of this default, the CFOP query always includes a FLAG_CFOP filter.
            If _sTipo = String.Empty Then
                _sTipo = "T"
            End If

            Auxiliares.Publicas.objINI.VarIni("Arquivo Texto", "Diretorio", _sDiretorio, CurDir() & "\" & "Apotheke.ini", "R")


            SelecaoDataGridView.Columns.Add("Descricao", "Descrição")
            SelecaoDataGridView.Columns("Descricao").Width = 240
            SelecaoDataGridView.Columns("Descricao").ReadOnly = True

            SelecaoDataGridView.Columns.Add("Codigo", "Código")
            SelecaoDataGridView.Columns("Codigo").Width = 100
            SelecaoDataGridView.Columns("Codigo").ReadOnly = True

            SelecaoDataGridView.Columns.Add("Tipo", "Tipo")
            SelecaoDataGridView.Columns("Tipo").Visible = False


            ' The alert text is refreshed before each slow step so the message paints while the UI
            ' thread is busy.
            _oMsg.lblMSG.Text = "Conectando Ao Banco"
            _oMsg.Show()
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()
            ' If filling fails or finds no rows the form closes, but a failed connection only
            ' shows a message and leaves the empty form open.
            If conectar() Then
                _oMsg.lblMSG.Text = "Preenchendo Tela"
                _oMsg.Show()
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()
                If Not Preenche() Then Me.Close()
            Else
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Auxiliares.Auxiliar.FechaShow(_oMsg)
            Me.Refresh()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormBrowser_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        Finally
            ' FechaShow is also called here, so it runs on both the success path and the error
            ' path.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the read succeeds with at least one row. The grid is cleared and
    ''' refilled in query order as description, code and type, matching the column order from Load,
    ''' which the Enter handler reads as cells 0, 1 and 2. If several rows share the default code,
    ''' the last one wins.
    ''' </summary>
    Private Function Preenche() As Boolean
        Dim oFuncao As New TorneRia.SFuncoes

        Dim oDados As Data.DataTable = New DataTable
        Dim iIndex As Integer = -1

        Try
            Preenche = False

            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oComando.CommandText = ComandoCfop.CFOP(_sTipo, _bTodos)

            If _oAdo.GenericReadSql(oDados, _oComando, "CFOP", Nothing, True) AndAlso oDados.Rows.Count > 0 Then
                SelecaoDataGridView.Rows.Clear()
                For I As Integer = 0 To oDados.Rows.Count - 1
                    SelecaoDataGridView.Rows.Add(oDados.Rows(i).Item("DSC_CFOP").ToString,
                                              oDados.Rows(i).Item("COD_CFOP").ToString,
                                              oDados.Rows(i).Item("TIP_CFOP").ToString)
                    'verifica qual Cfop selecionar
                    If _sCfopPadrao <> String.Empty Then
                        If _sCfopPadrao = oDados.Rows(i).Item("COD_CFOP").ToString Then
                            iIndex = i
                        End If
                    End If
                Next

                'seta qual Cfop sera Selecionado
                If iIndex >= 0 Then
                    ' Setting CurrentCell moves the grid's focus to the default row, which is then
                    ' marked selected.
                    SelecaoDataGridView.CurrentCell = SelecaoDataGridView.Rows(iIndex).Cells(0)
                    SelecaoDataGridView.Rows(iIndex).Selected = True
                End If

                SelecaoDataGridView.Refresh()
                Preenche = True
            Else
                MessageBox.Show(Me, "Não Existe CFOP Para Essa Operação", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Application.DoEvents()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Tab is swallowed so focus stays in the grid. Enter copies the current row into _oCfop,
    ''' writes the same three values to the CFOP section of Notas.ini and closes the form. With no
    ''' rows, Enter does nothing.
    ''' </summary>
    Private Sub SelecaoDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles SelecaoDataGridView.KeyDown
        Dim iRow As Integer = 0

        Try
            Select Case e.KeyValue
                Case Windows.Forms.Keys.Tab
                    e.SuppressKeyPress = True
                Case Windows.Forms.Keys.Return
                    If SelecaoDataGridView.RowCount >= 1 Then
                        iRow = SelecaoDataGridView.CurrentCell.RowIndex
                        _oCfop.sDescricao = SelecaoDataGridView.Rows(iRow).Cells(0).Value
                        _oCfop.sCodigo = SelecaoDataGridView.Rows(iRow).Cells(1).Value
                        _oCfop.sTipo = SelecaoDataGridView.Rows(iRow).Cells(2).Value

                        Auxiliares.Publicas.objINI.VarIni("CFOP", "Codigo", _oCfop.sCodigo, _sDiretorio & "Notas.ini", "W")
                        Auxiliares.Publicas.objINI.VarIni("CFOP", "Descricao", _oCfop.sDescricao, _sDiretorio & "Notas.ini", "W")
                        Auxiliares.Publicas.objINI.VarIni("CFOP", "Tipo", _oCfop.sTipo, _sDiretorio & "Notas.ini", "W")

                        Close()
                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SelecaoDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
