' Lets the user pick one row from a caller-supplied DataTable in a modal grid and returns that
' row. For product lists it can also open a detail view, an online stock view, or an import of a
' product from an external product base. BrowseTable binds a copy of the table, shows only the
' columns of the chosen kind code and blocks in ShowDialog. The grid's Enter handler saves the key
' values of the current row in _CodBrown and closes the form, and BrowseTable then looks for those
' values in the caller's table. F5 can return a row from the detail form through _frmDetalhe.drPrd
' instead. F7 checks permissions, possibly through the Autoriza login dialog, and runs
' ProdutoBaseSeven, which writes through connections opened by Conectar. Because the kind in
' _tpChar, the key in _CodBrown and the index in _iCurrenRow are shared between BrowseTable and
' the key handlers, BrowseTable must be the call that opens the form.
Imports Auxiliares
Imports Auxiliares.Constantes
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports Conexao
Imports System.Data
Imports Conexao.ADOSeven

''' <summary>
''' An instance can be reused. Each BrowseTable call resets the choice, the Escape flag and the
''' detail result, but leaves _bControlado, _bControlMov and _sPesquisa as the caller last set them,
''' so a caller that reuses the form must set those again when they should change.
''' </summary>
Public Class FormbrowsePrd

#Region "Declaracao"
    ''' <summary>
    ''' -1 means no row is chosen. The Enter handler stores the grid's current row index here. After
    ''' the dialog, BrowseTable reuses the field for the index of the matching row in the caller's
    ''' table, or -1 when no row matches the saved key.
    ''' </summary>
    Private _iCurrenRow As Integer = -1
    ''' <summary>
    ''' On Enter this first holds the key column names for the current kind and is then overwritten
    ''' with that row's values. A one-column key gives one plain value; a multi-column key gives
    ''' each value followed by ';'. For example, NRO_NFE 123, NRO_SERIE 1 and NRO_MODELO 55 become
    ''' "123;1;55;".
    ''' </summary>
    Dim _CodBrown As String = New String("")
    ''' <summary>
    ''' The kind code passed to BrowseTable. The grid and form key handlers branch on it to choose
    ''' key columns and to decide whether F5, F6 and F7 do anything.
    ''' </summary>
    Dim _tpChar As String = New String("")

    ''' <summary>
    ''' Set by the caller before BrowseTable. For kinds "P" and "P1" it takes priority over
    ''' _bControlMov and makes COD_MS the key. For "P" without bValor it also switches to the layout
    ''' with substance, DCB, MS, list, book and presentation columns.
    ''' </summary>
    Public _bControlado As Boolean = False
    ''' <summary>
    ''' Read by Enter and BrowseTable for "P" and "P1", where it makes COD_PROD the key field when
    ''' _bControlado is False.
    ''' </summary>
    Public _bControlMov As Boolean = False

    ''' <summary>
    ''' Set to True by Escape on the grid or the form and after the F7 import, and cleared at the
    ''' start of each BrowseTable call. It is public so the caller can read it after BrowseTable
    ''' returns.
    ''' </summary>
    Public _bEsc As Boolean = False
    ''' <summary>
    ''' Search text set by the caller. ProdutoBaseSeven trims it and passes it with the exclusion
    ''' list to the product-base query.
    ''' </summary>
    Public _sPesquisa As String

    ''' <summary>
    ''' Used only to change the culture at the start of BrowseTable and to change it back in that
    ''' method's Finally block.
    ''' </summary>
    Dim _oData As New Auxiliares.Data
    ''' <summary>
    ''' Detail form used by F5. BrowseTable clears its drPrd before each run and returns drPrd when
    ''' it is set after the dialog. F5 replaces this instance with a new one before showing it.
    ''' </summary>
    Dim _frmDetalhe As New FormDet002
    ''' <summary>
    ''' The F5 handler reads rows from this table by the current row's position in the grid's copy,
    ''' and the F7 import excludes its product codes from the search.
    ''' </summary>
    Dim _dtAux As New DataTable
#End Region

#Region "Conectar / Autoriza"
    ''' <summary>
    ''' Shows the FormLogSql login dialog for module 369 and returns True only when all of these
    ''' hold: the dialog was not aborted (_bF9 False), at least one of _bMaster, _bTotal or _bAcesso
    ''' is set, and the user box is not empty. Every other outcome returns False. An exception is
    ''' shown in a message box and also returns False.
    ''' </summary>
    Private Function Autoriza() As Boolean
        Dim frmLogSql2 As New FormLogSql
        Try
            Autoriza = False
            frmLogSql2._sCodLoja = sCodLoja
            frmLogSql2._iModulo = 369
            frmLogSql2._bCaixa = True
            ' The dialog is modal and owned by this form, so its flags and user box are read only
            ' after it has closed.
            frmLogSql2.ShowDialog(Me)
            If Not frmLogSql2._bF9 Then 'se nao Abortou
                If frmLogSql2._bMaster OrElse frmLogSql2._bTotal OrElse frmLogSql2._bAcesso Then
                    If frmLogSql2.UsuarioTextBox.Text <> String.Empty Then
                        Autoriza = True
                        Exit Function
                    End If
                End If
            End If
            If Not frmLogSql2._bF9 Then 'se nao Abortou
                If frmLogSql2._bAcesso Then
                    If Trim(frmLogSql2.UsuarioTextBox.Text) <> String.Empty Then
                        MessageBox.Show("Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Autoriza", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Autoriza = False
        End Try
    End Function

    ''' <summary>
    ''' Opens a connection through ProPublicas.VerDadosInicial, online or offline depending on
    ''' bOnline, and returns what that call returns. The connection is copied into oComando even
    ''' when the result is False. oComando is late-bound, so any object with a Connection property
    ''' is accepted. An exception is replaced by a new one whose message is "Conectar", a line break
    ''' and the original message.
    ''' </summary>
    Private Function Conectar(ByVal bOnline As Boolean, ByRef oComando As Object) As Boolean
        Dim oServ As New Conexao.Util.Server
        Dim oCmd As New Conexao.GenericCommand
        Dim TipoConex As New TipoConexao
        Try
            If bOnline Then
                TipoConex = TipoConexao.oOnline
            Else
                TipoConex = TipoConexao.oOffLine
            End If

            ' VerDadosInicial receives the connection of the fresh GenericCommand, and that same
            ' connection is handed to oComando on the next line.
            Conectar = ProPublicas.VerDadosInicial(Me, oServ, oCmd.Connection, False, False, sCodLoja, False, False, False, TipoConex, False)

            oComando.Connection = oCmd.Connection
        Catch ex As Exception
            Throw New Exception("Conectar" & vbCrLf & ex.Message)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Timer1 is enabled only once the form is first shown, so it cannot tick while the form is
    ''' still being built.
    ''' </summary>
    Private Sub browseForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows objData in a modal grid laid out for the kind tipoChar. Returns the picked row from
    ''' objData itself (not from the grid's copy), or the row chosen in the F5 detail form. Returns
    ''' Nothing on Escape, after F7, for an unknown kind, or when the saved key matches no row. The
    ''' optional flags affect only the layout: bValor, bEstoque, bAtendimento, bPromo and bTecnico
    ''' for product kinds, bValidade for "M", bValor for "R", and bCliente to skip status
    ''' translation. Exceptions are rethrown after the culture is restored.
    ''' </summary>
    Public Function BrowseTable(ByRef objData As DataTable, ByVal titleString As String, ByVal tipoChar As String, Optional ByVal bValor As Boolean = False, Optional ByVal bCliente As Boolean = False, Optional ByVal bValidade As Boolean = False, Optional ByVal bEstoque As Boolean = True, Optional ByVal bAtendimento As Boolean = True, Optional ByVal bPromo As Boolean = False, Optional ByVal bTecnico As Boolean = False) As DataRow
        Dim dgvLinha As DataGridViewRow
        Dim sCampo As String = New String("")
        Dim fonteNegrito As New Font(DataGrid.Font, FontStyle.Bold)
        Try
            Dim i As Integer = 0
            Dim iCont As Integer
            ' This culture stays in effect through the dialog and the key search, so text taken
            ' from cells on Enter and text compared afterwards are produced under the same
            ' setting. Finally undoes it on every exit, including the early exit for an unknown
            ' kind and a rethrown exception.
            _oData.CultureChange("A"c)
            _dtAux = New DataTable
            ' _dtAux now refers to the caller's table itself, not a copy, so F5 and the F7
            ' exclusion list read the caller's rows. The new DataTable made on the line above is
            ' discarded at once.
            _dtAux = objData
            ' Cleared so that a detail choice from an earlier call is not returned again.
            _frmDetalhe.drPrd = Nothing
            ' Clears the choice and the Escape flag left from an earlier call.
            _iCurrenRow = -1
            _bEsc = False
            Me.Text = titleString
            ' The bold font is built from the grid's current font, so the grid stays bold on later
            ' calls.
            DataGrid.Font = fonteNegrito
            ' Existing columns are removed before binding, so no column, width, header or display
            ' order from an earlier kind remains after the new source is set.
            DataGrid.Columns.Clear()
            ' The grid is bound to a copy, so the status translation below and any sorting by the
            ' user change only what is shown, never objData. The copy keeps objData's row order,
            ' which the F5 handler relies on.
            DataGrid.DataSource = objData.Copy
            _tpChar = tipoChar

            'Traduzir Status
            If Not bCliente Then
                ' For kinds B, C and D, status codes A, B and E are shown as ATIVO, BLOQUEADO and
                ' EXCLUÍDO in the grid copy; other codes are left unchanged. None of these status
                ' columns is a key column, so the later key search against objData is not affected
                ' by the translation.
                If tipoChar = "B" OrElse tipoChar = "C" OrElse tipoChar = "D" Then
                    Select Case tipoChar
                        Case "B"
                            sCampo = "status_acompanhamento"
                        Case "C"
                            sCampo = "status_cliente"
                        Case "D"
                            sCampo = "Flag_Bloqueio"
                    End Select
                    For Each dgvLinha In DataGrid.Rows
                        ' Lookups by column name in the grid and in DataRow are not
                        ' case-sensitive, so "status_cliente" finds the column bound to
                        ' STATUS_CLIENTE. The same holds for the lower-case key names used
                        ' elsewhere.
                        If dgvLinha.Cells(sCampo).Value = "A" Then
                            dgvLinha.Cells(sCampo).Value = "ATIVO"
                        ElseIf dgvLinha.Cells(sCampo).Value = "B" Then
                            dgvLinha.Cells(sCampo).Value = "BLOQUEADO"
                        ElseIf dgvLinha.Cells(sCampo).Value = "E" Then
                            dgvLinha.Cells(sCampo).Value = "EXCLUÍDO"
                        End If
                    Next
                End If
            End If

            ' Every column starts hidden, and each kind below shows and sizes only its own
            ' columns. If a kind names a column that objData lacks, the lookup returns Nothing,
            ' the next member access throws, and the Catch rethrows the exception.
            For i = 0 To DataGrid.Columns.Count - 1
                DataGrid.Columns(i).Visible = False
            Next

            ' Each case sets sCampo to the key column, or to a ';'-separated column list, that is
            ' later matched against objData. sCampo must name the same columns in the same order
            ' as the Enter handler's _CodBrown for that kind, because the values saved on Enter
            ' are compared with these columns by position.
            Select Case tipoChar
                ' A1 shows note, series, model and status. Its three-part key ends with ';', the
                ' same list that the Enter handler uses.
                Case "A1"
                    sCampo = "NRO_NFE;NRO_SERIE;NRO_MODELO;"
                    DataGrid.Columns("NRO_NFE").Visible = True
                    DataGrid.Columns("NRO_NFE").HeaderText = "Nota"
                    DataGrid.Columns("NRO_NFE").Width = 200
                    DataGrid.Columns("NRO_SERIE").Visible = True
                    DataGrid.Columns("NRO_SERIE").HeaderText = "Serie"
                    DataGrid.Columns("NRO_SERIE").Width = 200
                    DataGrid.Columns("NRO_MODELO").Visible = True
                    DataGrid.Columns("NRO_MODELO").HeaderText = "Modelo"
                    DataGrid.Columns("NRO_MODELO").Width = 195
                    DataGrid.Columns("STS_NFE").Width = 20
                    DataGrid.Columns("STS_NFE").HeaderText = "S"
                    DataGrid.Columns("STS_NFE").Visible = True
                    DataGrid.Columns("NRO_NFE").DisplayIndex = 0
                    DataGrid.Columns("NRO_SERIE").DisplayIndex = 1
                    DataGrid.Columns("NRO_MODELO").DisplayIndex = 2
                    DataGrid.Columns("STS_NFE").DisplayIndex = 3
                Case "A"
                    sCampo = "cod_cliente"
                    DataGrid.Columns("dt_enc").Visible = True
                    DataGrid.Columns("dt_enc").HeaderText = "Data"
                    DataGrid.Columns("dt_enc").Width = 80
                    DataGrid.Columns("ds_prd").Visible = True
                    DataGrid.Columns("ds_prd").HeaderText = "Produto"
                    DataGrid.Columns("ds_prd").Width = 270
                    DataGrid.Columns("qt_enc").Visible = True
                    DataGrid.Columns("qt_enc").HeaderText = "Pedido"
                    DataGrid.Columns("qt_enc").Width = 60
                    DataGrid.Columns("qt_pen").Visible = True
                    DataGrid.Columns("qt_pen").HeaderText = "Pendente"
                    DataGrid.Columns("qt_pen").Width = 70
                    DataGrid.Columns("qt_est").Visible = True
                    DataGrid.Columns("qt_est").HeaderText = "Estoque"
                    DataGrid.Columns("qt_est").Width = 60
                    DataGrid.Columns("ds_obs").Visible = True
                    DataGrid.Columns("ds_obs").HeaderText = "Observação"
                    DataGrid.Columns("ds_obs").Width = 174
                    DataGrid.Columns("dt_enc").DisplayIndex = 0
                    DataGrid.Columns("ds_prd").DisplayIndex = 1
                    DataGrid.Columns("qt_enc").DisplayIndex = 2
                    DataGrid.Columns("qt_pen").DisplayIndex = 3
                    DataGrid.Columns("qt_est").DisplayIndex = 4
                    DataGrid.Columns("ds_obs").DisplayIndex = 5
                ' B1 hides DTA_OCORRENCIA but uses it as the key, and shows DATA as the visible
                ' date. Hidden cells still hold their values, so Enter can read the key from them.
                Case "B1"
                    sCampo = "DTA_OCORRENCIA"
                    DataGrid.Columns("DTA_OCORRENCIA").HeaderText = "DATA"
                    DataGrid.Columns("DTA_OCORRENCIA").Visible = False
                    DataGrid.Columns("DTA_OCORRENCIA").Width = 80
                    DataGrid.Columns("DTA_OCORRENCIA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    DataGrid.Columns("DATA").HeaderText = "DATA"
                    DataGrid.Columns("DATA").Visible = True
                    DataGrid.Columns("DATA").Width = 80
                    DataGrid.Columns("DATA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    DataGrid.Columns("DSC_OCORRENCIA").HeaderText = "DESCRIÇÃO"
                    DataGrid.Columns("DSC_OCORRENCIA").Visible = True
                    DataGrid.Columns("DSC_OCORRENCIA").Width = 475
                    DataGrid.Columns("DSC_OCORRENCIA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    DataGrid.Columns("COD_USUARIO").HeaderText = "USUÁRIO"
                    DataGrid.Columns("COD_USUARIO").Visible = True
                    DataGrid.Columns("COD_USUARIO").Width = 80
                    DataGrid.Columns("COD_USUARIO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' For B the status column was already translated above, and the key is the
                ' follow-up date.
                Case "B"
                    sCampo = "DTA_ACOMPANHAMENTO"
                    DataGrid.Columns("COD_LOJA").Visible = True
                    DataGrid.Columns("COD_LOJA").HeaderText = "Loja"
                    DataGrid.Columns("COD_LOJA").Width = 180
                    DataGrid.Columns("DTA_ACOMPANHAMENTO").Visible = True
                    DataGrid.Columns("DTA_ACOMPANHAMENTO").HeaderText = "Data De Acompanhamento"
                    DataGrid.Columns("DTA_ACOMPANHAMENTO").Width = 450
                    DataGrid.Columns("DTA_ACOMPANHAMENTO").ReadOnly = True
                    DataGrid.Columns("STATUS_ACOMPANHAMENTO").Visible = True
                    DataGrid.Columns("STATUS_ACOMPANHAMENTO").HeaderText = "Status"
                    DataGrid.Columns("STATUS_ACOMPANHAMENTO").Width = 85
                Case "C"
                    sCampo = "cod_cliente"
                    DataGrid.Columns("Cod_Cliente").Visible = True
                    DataGrid.Columns("Cod_Cliente").HeaderText = "Cód."
                    DataGrid.Columns("Cod_Cliente").Width = 60
                    DataGrid.Columns("Nome_Fantasia").Visible = True
                    DataGrid.Columns("Nome_Fantasia").HeaderText = "Nome do Cliente"
                    DataGrid.Columns("Nome_Fantasia").Width = 460
                    DataGrid.Columns("DSC_TIPO_CLIENTE").Visible = True
                    DataGrid.Columns("DSC_TIPO_CLIENTE").HeaderText = "Tipo"
                    DataGrid.Columns("DSC_TIPO_CLIENTE").Width = 110
                    DataGrid.Columns("STATUS_CLIENTE").Visible = True
                    DataGrid.Columns("STATUS_CLIENTE").HeaderText = "Status"
                    DataGrid.Columns("STATUS_CLIENTE").Width = 85
                    DataGrid.Columns("COD_CLIENTE").DisplayIndex = 0
                    DataGrid.Columns("NOME_FANTASIA").DisplayIndex = 1
                    DataGrid.Columns("DSC_TIPO_CLIENTE").DisplayIndex = 2
                    DataGrid.Columns("STATUS_CLIENTE").DisplayIndex = 3
                ' C1 keys on lot, manufacture date and movement number. NRO_MOVIMENTACAO is not
                ' shown but is still read on Enter.
                Case "C1" 'Produto Lote
                    sCampo = "NRO_LOTE;DTA_FABRICACAO;NRO_MOVIMENTACAO;"
                    DataGrid.Columns("NRO_LOTE").Visible = True
                    DataGrid.Columns("NRO_LOTE").HeaderText = "LOTE"
                    DataGrid.Columns("NRO_LOTE").Width = 200
                    DataGrid.Columns("DTA_VENCIMENTO").Visible = True
                    DataGrid.Columns("DTA_VENCIMENTO").HeaderText = "VENCIMENTO"
                    DataGrid.Columns("DTA_VENCIMENTO").Width = 200
                    DataGrid.Columns("DTA_FABRICACAO").Visible = True
                    DataGrid.Columns("DTA_FABRICACAO").HeaderText = "FABRICAÇÃO"
                    DataGrid.Columns("DTA_FABRICACAO").Width = 200
                    DataGrid.Columns("QTA_LOTE").Visible = True
                    DataGrid.Columns("QTA_LOTE").HeaderText = "QTD."
                    DataGrid.Columns("QTA_LOTE").Width = 100
                Case "D"
                    sCampo = "cod_dependente"
                    DataGrid.Columns("COD_DEPENDENTE").Visible = True
                    DataGrid.Columns("COD_DEPENDENTE").HeaderText = "Código"
                    DataGrid.Columns("COD_DEPENDENTE").Width = 120
                    DataGrid.Columns("Nome_Consumidor").Visible = True
                    DataGrid.Columns("Nome_Consumidor").HeaderText = "Nome do Dependente"
                    DataGrid.Columns("Nome_Consumidor").Width = 510
                    DataGrid.Columns("Flag_Bloqueio").Visible = True
                    DataGrid.Columns("Flag_Bloqueio").HeaderText = "Status"
                    DataGrid.Columns("Flag_Bloqueio").Width = 85
                    DataGrid.Columns("Cod_Dependente").DisplayIndex = 0
                    DataGrid.Columns("Nome_Consumidor").DisplayIndex = 1
                    DataGrid.Columns("Flag_Bloqueio").DisplayIndex = 2
                Case "E"
                    sCampo = "nome_fantasia"
                    DataGrid.Columns("Nome_Fantasia").Visible = True
                    DataGrid.Columns("Nome_Fantasia").HeaderText = "Nome do Cliente"
                    DataGrid.Columns("Nome_Fantasia").Width = 320
                    DataGrid.Columns("NOME_LOGRADOURO").Visible = True
                    DataGrid.Columns("NOME_LOGRADOURO").HeaderText = "Endereço"
                    DataGrid.Columns("NOME_LOGRADOURO").Width = 395
                Case "F"
                    sCampo = "COD_FABRICANTE"
                    DataGrid.Columns("COD_FABRICANTE").Visible = True
                    DataGrid.Columns("COD_FABRICANTE").HeaderText = "Código"
                    DataGrid.Columns("COD_FABRICANTE").Width = 125
                    DataGrid.Columns("DSC_FANTASIA").Visible = True
                    DataGrid.Columns("DSC_FANTASIA").HeaderText = "Nome do Fabricante"
                    DataGrid.Columns("DSC_FANTASIA").Width = 590
                Case "F1"
                    sCampo = "COD_FABRICANTE"
                    DataGrid.Columns("COD_INTERNO").Visible = True
                    DataGrid.Columns("COD_INTERNO").HeaderText = "CRM"
                    DataGrid.Columns("COD_INTERNO").Width = 125
                    DataGrid.Columns("DSC_FANTASIA").Visible = True
                    DataGrid.Columns("DSC_FANTASIA").HeaderText = "Nome do Medico"
                    DataGrid.Columns("DSC_FANTASIA").Width = 590
                Case "G"
                    sCampo = "COD_DETALHE"
                    DataGrid.Columns("COD_DETALHE").Visible = True
                    DataGrid.Columns("COD_DETALHE").HeaderText = "Código"
                    DataGrid.Columns("COD_DETALHE").Width = 125
                    DataGrid.Columns("DSC_DETALHE").Visible = True
                    DataGrid.Columns("DSC_DETALHE").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_DETALHE").Width = 590
                Case "H"
                    sCampo = "COD_HISTORICO_OCORRENCIA"
                    DataGrid.Columns("COD_HISTORICO_OCORRENCIA").Visible = True
                    DataGrid.Columns("COD_HISTORICO_OCORRENCIA").HeaderText = "Código"
                    DataGrid.Columns("COD_HISTORICO_OCORRENCIA").Width = 100
                    DataGrid.Columns("DSC_HISTORICO_OCORRENCIA").Visible = True
                    DataGrid.Columns("DSC_HISTORICO_OCORRENCIA").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_HISTORICO_OCORRENCIA").Width = 360
                    DataGrid.Columns("DSC_COMPLEMENTO").Visible = True
                    DataGrid.Columns("DSC_COMPLEMENTO").HeaderText = "Complemento"
                    DataGrid.Columns("DSC_COMPLEMENTO").Width = 255
                    DataGrid.Columns("COD_HISTORICO_OCORRENCIA").DisplayIndex = 0
                    DataGrid.Columns("DSC_HISTORICO_OCORRENCIA").DisplayIndex = 1
                    DataGrid.Columns("DSC_COMPLEMENTO").DisplayIndex = 2
                ' The key column IDE_INVENTATIO is never made visible here, and the Enter handler
                ' reads a column with exactly the same name.
                Case "I"
                    sCampo = "IDE_INVENTATIO"
                    DataGrid.Columns("NRO_INVENTARIO").Visible = True
                    DataGrid.Columns("NRO_INVENTARIO").HeaderText = "Número"
                    DataGrid.Columns("NRO_INVENTARIO").Width = 325
                    DataGrid.Columns("DTA_MOVIMENTACAO").Visible = True
                    DataGrid.Columns("DTA_MOVIMENTACAO").HeaderText = "Data Movi"
                    DataGrid.Columns("DTA_MOVIMENTACAO").Width = 360
                    DataGrid.Columns("STATUS_INVENTARIO").Visible = True
                    DataGrid.Columns("STATUS_INVENTARIO").HeaderText = "S"
                    DataGrid.Columns("STATUS_INVENTARIO").Width = 30
                Case "J"
                    sCampo = "COD_PRODUTO"
                    DataGrid.Columns("COD_PRODUTO").Visible = True
                    DataGrid.Columns("COD_PRODUTO").HeaderText = "Código"
                    DataGrid.Columns("COD_PRODUTO").Width = 210
                    DataGrid.Columns("DSC_PRODUTO").Visible = True
                    DataGrid.Columns("DSC_PRODUTO").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_PRODUTO").Width = 505
                ' K and W use the same layout, with IDE_CFOP hidden and used as the key.
                Case "K"
                    sCampo = "IDE_CFOP"
                    DataGrid.Columns("IDE_CFOP").Visible = False
                    DataGrid.Columns("IDE_CFOP").HeaderText = "IDE"
                    DataGrid.Columns("IDE_CFOP").Width = 50
                    DataGrid.Columns("DSC_CLASSIFICACAO").Visible = True
                    DataGrid.Columns("DSC_CLASSIFICACAO").HeaderText = "NCM"
                    DataGrid.Columns("DSC_CLASSIFICACAO").Width = 100
                    DataGrid.Columns("DSC_OPERACAO").Visible = True
                    DataGrid.Columns("DSC_OPERACAO").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_OPERACAO").Width = 345
                    DataGrid.Columns("COD_CFOP").Visible = True
                    DataGrid.Columns("COD_CFOP").HeaderText = "CFOP"
                    DataGrid.Columns("COD_CFOP").Width = 80
                    DataGrid.Columns("COD_TRIBUTACAO").Visible = True
                    DataGrid.Columns("COD_TRIBUTACAO").HeaderText = "T"
                    DataGrid.Columns("COD_TRIBUTACAO").Width = 20
                    DataGrid.Columns("PER_TRIBUTACAO").Visible = True
                    DataGrid.Columns("PER_TRIBUTACAO").HeaderText = "Trib. %"
                    DataGrid.Columns("PER_TRIBUTACAO").Width = 80
                    DataGrid.Columns("COD_SITUACAO").Visible = True
                    DataGrid.Columns("COD_SITUACAO").HeaderText = "Sit."
                    DataGrid.Columns("COD_SITUACAO").Width = 40
                Case "L"
                    sCampo = "COD_LOJA"
                    DataGrid.Columns("COD_LOJA").Visible = True
                    DataGrid.Columns("COD_LOJA").HeaderText = "Código"
                    DataGrid.Columns("COD_LOJA").Width = 160
                    DataGrid.Columns("DSC_LOJA").Visible = True
                    DataGrid.Columns("DSC_LOJA").HeaderText = "Descrição Promoção"
                    DataGrid.Columns("DSC_LOJA").Width = 555
                Case "M"
                    sCampo = "COD_PROMOCAO"
                    ' With bValidade, the code and description become narrower (160 to 120, and
                    ' 525 to 365) to make room for the centred start and end validity dates.
                    If Not bValidade Then
                        DataGrid.Columns("COD_PROMOCAO").Visible = True
                        DataGrid.Columns("COD_PROMOCAO").HeaderText = "Código"
                        DataGrid.Columns("COD_PROMOCAO").Width = 160
                        DataGrid.Columns("DSC_PROMOCAO").Visible = True
                        DataGrid.Columns("DSC_PROMOCAO").HeaderText = "Descrição Promoção"
                        DataGrid.Columns("DSC_PROMOCAO").Width = 525
                        DataGrid.Columns("STATUS_PROMOCAO").Visible = True
                        DataGrid.Columns("STATUS_PROMOCAO").Width = 30
                        DataGrid.Columns("STATUS_PROMOCAO").HeaderText = "S"
                    Else
                        DataGrid.Columns("COD_PROMOCAO").Visible = True
                        DataGrid.Columns("COD_PROMOCAO").HeaderText = "Código"
                        DataGrid.Columns("COD_PROMOCAO").Width = 120
                        DataGrid.Columns("COD_PROMOCAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("COD_PROMOCAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("DSC_PROMOCAO").Visible = True
                        DataGrid.Columns("DSC_PROMOCAO").HeaderText = "Descrição Promoção"
                        DataGrid.Columns("DSC_PROMOCAO").Width = 365
                        DataGrid.Columns("DTA_INIVAL").Visible = True
                        DataGrid.Columns("DTA_INIVAL").HeaderText = "Início"
                        DataGrid.Columns("DTA_INIVAL").Width = 100
                        DataGrid.Columns("DTA_INIVAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("DTA_INIVAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("DTA_FIMVAL").Visible = True
                        DataGrid.Columns("DTA_FIMVAL").HeaderText = "Final"
                        DataGrid.Columns("DTA_FIMVAL").Width = 100
                        DataGrid.Columns("DTA_FIMVAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("DTA_FIMVAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("STATUS_PROMOCAO").Visible = True
                        DataGrid.Columns("STATUS_PROMOCAO").Width = 30
                        DataGrid.Columns("STATUS_PROMOCAO").HeaderText = "S"
                    End If
                ' N has a six-part key written here without a trailing ';', while the Enter
                ' handler's list has one. The six-part case falls to the general branch of the key
                ' search below. TIPO, DTA_HRA_NOTA, NRO_SERIE and NRO_CNPJ are hidden, but their
                ' cells are still read on Enter.
                Case "N" 'Nota Fiscal
                    sCampo = "NRO_NOTA;DSC_FANTASIA;VLR_NOTA;DTA_HRA_NOTA;NRO_SERIE;NRO_CNPJ"
                    DataGrid.Columns("NRO_NOTA").Visible = True
                    DataGrid.Columns("NRO_NOTA").HeaderText = "Nota"
                    DataGrid.Columns("NRO_NOTA").Width = 100
                    DataGrid.Columns("DSC_FANTASIA").Visible = True
                    DataGrid.Columns("DSC_FANTASIA").HeaderText = "Fabricante\Fornecedor"
                    DataGrid.Columns("DSC_FANTASIA").Width = 420
                    DataGrid.Columns("VLR_NOTA").Visible = True
                    DataGrid.Columns("VLR_NOTA").HeaderText = "Vlr Nota"
                    DataGrid.Columns("VLR_NOTA").Width = 195
                    DataGrid.Columns("NRO_NOTA").DisplayIndex = 0
                    DataGrid.Columns("DSC_FANTASIA").DisplayIndex = 1
                    DataGrid.Columns("VLR_NOTA").DisplayIndex = 2
                    DataGrid.Columns("TIPO").Width = 20
                    DataGrid.Columns("TIPO").Visible = False
                    DataGrid.Columns("DTA_HRA_NOTA").Width = 5
                    DataGrid.Columns("DTA_HRA_NOTA").Visible = False
                    DataGrid.Columns("NRO_SERIE").Width = 5
                    DataGrid.Columns("NRO_SERIE").Visible = False
                    DataGrid.Columns("NRO_CNPJ").Width = 5
                    DataGrid.Columns("NRO_CNPJ").Visible = False
                ' N1 hides the store and relationship columns, and shows note, series, model, name
                ' and status with cells aligned bottom-centre.
                Case "N1"
                    sCampo = "NRO_NFE;NRO_SERIE;NRO_MODELO;"
                    DataGrid.Columns("COD_LOJA").Visible = False
                    DataGrid.Columns("COD_RELACIONA").Visible = False
                    DataGrid.Columns("FLAG_RELACIONA").Visible = False
                    DataGrid.Columns("NRO_NFE").HeaderText = "Num. Nota"
                    DataGrid.Columns("NRO_NFE").Width = 75
                    DataGrid.Columns("NRO_NFE").Visible = True
                    DataGrid.Columns("NRO_NFE").DisplayIndex = 0
                    DataGrid.Columns("NRO_NFE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_NFE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_SERIE").HeaderText = "Série"
                    DataGrid.Columns("NRO_SERIE").Width = 85
                    DataGrid.Columns("NRO_SERIE").Visible = True
                    DataGrid.Columns("NRO_SERIE").DisplayIndex = 1
                    DataGrid.Columns("NRO_SERIE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_SERIE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_MODELO").HeaderText = "MODELO"
                    DataGrid.Columns("NRO_MODELO").Width = 80
                    DataGrid.Columns("NRO_MODELO").Visible = True
                    DataGrid.Columns("NRO_MODELO").DisplayIndex = 2
                    DataGrid.Columns("NRO_MODELO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_MODELO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("DSC_FANTASIA").HeaderText = "Nome"
                    DataGrid.Columns("DSC_FANTASIA").Width = 455
                    DataGrid.Columns("DSC_FANTASIA").Visible = True
                    ' Setting a column's display index shifts the other columns. DSC_FANTASIA and
                    ' STS_NFE taking positions 1 and 2 after series and model were placed
                    ' therefore moves those columns, and the final order depends on the order of
                    ' these assignments.
                    DataGrid.Columns("DSC_FANTASIA").DisplayIndex = 1
                    DataGrid.Columns("DSC_FANTASIA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("DSC_FANTASIA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("STS_NFE").HeaderText = "S"
                    DataGrid.Columns("STS_NFE").Width = 20
                    DataGrid.Columns("STS_NFE").Visible = True
                    DataGrid.Columns("STS_NFE").DisplayIndex = 2
                    DataGrid.Columns("STS_NFE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("STS_NFE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                Case "O"
                    sCampo = "cd_prd"
                    DataGrid.Columns("CD_PRD").Visible = True
                    DataGrid.Columns("CD_PRD").HeaderText = "Código"
                    DataGrid.Columns("CD_PRD").Width = 115
                    DataGrid.Columns("DS_PRD").Visible = True
                    DataGrid.Columns("DS_PRD").HeaderText = "Nome do Produto"
                    DataGrid.Columns("DS_PRD").Width = 600
                ' P chooses its key by priority: COD_MS when _bControlado is set, otherwise
                ' COD_PROD when _bControlMov is set, otherwise COD_PRODUTO. One of three layouts
                ' follows: bValor with price columns, _bControlado with regulatory columns, or the
                ' plain stock list.
                Case "P"
                    If _bControlado Then
                        sCampo = "COD_MS"
                    ElseIf _bControlMov Then
                        sCampo = "COD_PROD"
                    Else
                        sCampo = "COD_PRODUTO"
                    End If
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    ' DSC_TECNICO replaces DSC_PRODUTO only when bTecnico is set and the table has
                    ' that column; IndexOf returns -1 when the name lookup gives Nothing. In that
                    ' case the form is widened to 1024 and the description is 220 wider, for
                    ' example 500 instead of 280.
                    If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                        Me.Size = New Size(1024, Me.Size.Height)
                    End If
                    If bValor Then
                        DataGrid.Columns("COD_PRODUTO").Visible = True
                        DataGrid.Columns("COD_PRODUTO").HeaderText = "Código"
                        DataGrid.Columns("COD_PRODUTO").Width = 100
                        If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                            DataGrid.Columns("DSC_TECNICO").Visible = True
                            DataGrid.Columns("DSC_TECNICO").HeaderText = "Descrição Tecnica"
                        Else
                            DataGrid.Columns("DSC_PRODUTO").Visible = True
                            DataGrid.Columns("DSC_PRODUTO").HeaderText = "Nome do Produto"
                        End If
                        DataGrid.Columns("COD_UNIDADE").Visible = True
                        DataGrid.Columns("COD_UNIDADE").HeaderText = "UN"
                        DataGrid.Columns("COD_UNIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("COD_UNIDADE").Width = 40
                        ' The description width depends first on whether stock is shown.
                        ' bAtendimento below sets it again, for example 280 with stock becomes 245
                        ' once the address and type columns are added.
                        If bEstoque Then
                            If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                                DataGrid.Columns("DSC_TECNICO").Width = 500
                            Else
                                DataGrid.Columns("DSC_PRODUTO").Width = 280
                            End If
                        Else
                            If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                                DataGrid.Columns("DSC_TECNICO").Width = 510
                            Else
                                DataGrid.Columns("DSC_PRODUTO").Width = 290
                            End If
                        End If
                        ' When the product line column exists, manufacturer and line split the 170
                        ' that the manufacturer alone gets otherwise (85 + 85), so the total width
                        ' stays the same.
                        If DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_LINHA_PRODUTO")) >= 0 Then
                            DataGrid.Columns("DSC_FANTASIA").Visible = True
                            DataGrid.Columns("DSC_FANTASIA").HeaderText = "Fabricante"
                            DataGrid.Columns("DSC_FANTASIA").Width = 85
                            DataGrid.Columns("DSC_LINHA_PRODUTO").Visible = True
                            DataGrid.Columns("DSC_LINHA_PRODUTO").HeaderText = "Linha"
                            DataGrid.Columns("DSC_LINHA_PRODUTO").Width = 85
                            DataGrid.Columns("DSC_LINHA_PRODUTO").DisplayIndex = 3
                        Else
                            DataGrid.Columns("DSC_FANTASIA").Visible = True
                            DataGrid.Columns("DSC_FANTASIA").HeaderText = "Fabricante"
                            DataGrid.Columns("DSC_FANTASIA").Width = 170
                        End If
                        ' bPromo shows VLR_FINAL1 instead of VALOR_VENDA as the price, under the
                        ' same "Valor" header.
                        If bPromo Then
                            DataGrid.Columns("VLR_FINAL1").Visible = True
                            DataGrid.Columns("VLR_FINAL1").HeaderText = "Valor"
                            DataGrid.Columns("VLR_FINAL1").Width = 60
                            DataGrid.Columns("VLR_FINAL1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        Else
                            DataGrid.Columns("VALOR_VENDA").Visible = True
                            DataGrid.Columns("VALOR_VENDA").HeaderText = "Valor"
                            DataGrid.Columns("VALOR_VENDA").Width = 60
                            DataGrid.Columns("VALOR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        End If
                        DataGrid.Columns("QTA_ESTOQUE").HeaderText = "Estoque"
                        DataGrid.Columns("QTA_ESTOQUE").Width = 60
                        DataGrid.Columns("QTA_ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        ' The stock column is sized even when hidden, so only bEstoque decides
                        ' whether it appears.
                        DataGrid.Columns("QTA_ESTOQUE").Visible = bEstoque
                        If bAtendimento Then
                            If bEstoque Then
                                If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                                    DataGrid.Columns("DSC_TECNICO").Width = 465
                                Else
                                    DataGrid.Columns("DSC_PRODUTO").Width = 245
                                End If
                            Else
                                If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                                    DataGrid.Columns("DSC_TECNICO").Width = 545
                                Else
                                    DataGrid.Columns("DSC_PRODUTO").Width = 325
                                End If
                            End If
                            DataGrid.Columns("DSC_ENDERECO_PRODUTO").HeaderText = "Endereço"
                            DataGrid.Columns("DSC_ENDERECO_PRODUTO").Width = 65
                            DataGrid.Columns("DSC_ENDERECO_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                            DataGrid.Columns("DSC_ENDERECO_PRODUTO").Visible = True
                            DataGrid.Columns("COD_TIPO_PRODUTO").HeaderText = "T"
                            DataGrid.Columns("COD_TIPO_PRODUTO").Width = 20
                            DataGrid.Columns("COD_TIPO_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                            DataGrid.Columns("COD_TIPO_PRODUTO").Visible = True
                        End If
                        ' Display order is code, description, manufacturer, then the line column
                        ' if present, then price, unit and stock. The order of price, unit and
                        ' stock depends on whether the line column exists.
                        DataGrid.Columns("COD_PRODUTO").DisplayIndex = 0
                        If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                            DataGrid.Columns("DSC_TECNICO").DisplayIndex = 1
                        Else
                            DataGrid.Columns("DSC_PRODUTO").DisplayIndex = 1
                        End If
                        DataGrid.Columns("DSC_FANTASIA").DisplayIndex = 2
                        If DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_LINHA_PRODUTO")) >= 0 Then
                            DataGrid.Columns("DSC_LINHA_PRODUTO").DisplayIndex = 3
                            DataGrid.Columns("COD_UNIDADE").DisplayIndex = 4
                            DataGrid.Columns("VALOR_VENDA").DisplayIndex = 5
                            DataGrid.Columns("QTA_ESTOQUE").DisplayIndex = 6
                        Else
                            DataGrid.Columns("VALOR_VENDA").DisplayIndex = 3
                            DataGrid.Columns("COD_UNIDADE").DisplayIndex = 4
                            DataGrid.Columns("QTA_ESTOQUE").DisplayIndex = 5
                        End If
                    ElseIf _bControlado Then
                        If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                            DataGrid.Columns("DSC_TECNICO").Visible = True
                            DataGrid.Columns("DSC_TECNICO").HeaderText = "Produto"
                            DataGrid.Columns("DSC_TECNICO").Width = 520
                        Else
                            DataGrid.Columns("DSC_PRODUTO").Visible = True
                            DataGrid.Columns("DSC_PRODUTO").HeaderText = "Produto"
                            DataGrid.Columns("DSC_PRODUTO").Width = 300
                        End If
                        DataGrid.Columns("DSC_SUBSTANCIA").Visible = True
                        DataGrid.Columns("DSC_SUBSTANCIA").HeaderText = "Substância"
                        DataGrid.Columns("DSC_SUBSTANCIA").Width = 300
                        DataGrid.Columns("COD_DCB").Visible = True
                        DataGrid.Columns("COD_DCB").HeaderText = "Código DCB"
                        DataGrid.Columns("COD_DCB").Width = 110
                        DataGrid.Columns("COD_MS").Visible = True
                        DataGrid.Columns("COD_MS").HeaderText = "Código MS"
                        DataGrid.Columns("COD_MS").Width = 110
                        DataGrid.Columns("DSC_LISTA").Visible = True
                        DataGrid.Columns("DSC_LISTA").HeaderText = "Lista"
                        DataGrid.Columns("DSC_LISTA").Width = 80
                        DataGrid.Columns("COD_TIPO_LIVRO").Visible = True
                        DataGrid.Columns("COD_TIPO_LIVRO").HeaderText = "Livro"
                        DataGrid.Columns("COD_TIPO_LIVRO").Width = 80
                        DataGrid.Columns("DSC_APRESENTACAO").Visible = True
                        DataGrid.Columns("DSC_APRESENTACAO").HeaderText = "Apresentação"
                        DataGrid.Columns("DSC_APRESENTACAO").Width = 240
                        If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                            DataGrid.Columns("DSC_TECNICO").DisplayIndex = 0
                        Else
                            DataGrid.Columns("DSC_PRODUTO").DisplayIndex = 0
                        End If
                        DataGrid.Columns("DSC_SUBSTANCIA").DisplayIndex = 1
                        DataGrid.Columns("COD_DCB").DisplayIndex = 2
                        DataGrid.Columns("COD_MS").DisplayIndex = 3
                        DataGrid.Columns("DSC_LISTA").DisplayIndex = 4
                        DataGrid.Columns("COD_TIPO_LIVRO").DisplayIndex = 5
                        DataGrid.Columns("DSC_APRESENTACAO").DisplayIndex = 6
                    Else
                        DataGrid.Columns("COD_PRODUTO").Visible = True
                        DataGrid.Columns("COD_PRODUTO").HeaderText = "Código"
                        DataGrid.Columns("COD_PRODUTO").Width = 100
                        If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                            DataGrid.Columns("DSC_TECNICO").Visible = True
                            DataGrid.Columns("DSC_TECNICO").HeaderText = "Descrição Tecnica"
                            DataGrid.Columns("DSC_TECNICO").Width = 530
                        Else
                            DataGrid.Columns("DSC_PRODUTO").Visible = True
                            DataGrid.Columns("DSC_PRODUTO").HeaderText = "Nome do Produto"
                            DataGrid.Columns("DSC_PRODUTO").Width = 310
                        End If
                        DataGrid.Columns("COD_UNIDADE").Visible = True
                        DataGrid.Columns("COD_UNIDADE").HeaderText = "UN"
                        DataGrid.Columns("COD_UNIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("COD_UNIDADE").Width = 40
                        If DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_LINHA_PRODUTO")) >= 0 Then
                            DataGrid.Columns("DSC_FANTASIA").Visible = True
                            DataGrid.Columns("DSC_FANTASIA").HeaderText = "Fabricante"
                            DataGrid.Columns("DSC_FANTASIA").Width = 85
                            DataGrid.Columns("DSC_LINHA_PRODUTO").Visible = True
                            DataGrid.Columns("DSC_LINHA_PRODUTO").HeaderText = "Linha"
                            DataGrid.Columns("DSC_LINHA_PRODUTO").Width = 85
                        Else
                            DataGrid.Columns("DSC_FANTASIA").Visible = True
                            DataGrid.Columns("DSC_FANTASIA").HeaderText = "Fabricante"
                            DataGrid.Columns("DSC_FANTASIA").Width = 170
                        End If
                        DataGrid.Columns("QTA_ESTOQUE").Visible = True
                        DataGrid.Columns("QTA_ESTOQUE").HeaderText = "Estoque"
                        DataGrid.Columns("QTA_ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        DataGrid.Columns("QTA_ESTOQUE").Width = 90
                        DataGrid.Columns("COD_PRODUTO").DisplayIndex = 0
                        If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                            DataGrid.Columns("DSC_TECNICO").DisplayIndex = 1
                        Else
                            DataGrid.Columns("DSC_PRODUTO").DisplayIndex = 1
                        End If
                        DataGrid.Columns("DSC_FANTASIA").DisplayIndex = 2
                        If DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_LINHA_PRODUTO")) >= 0 Then
                            DataGrid.Columns("DSC_LINHA_PRODUTO").DisplayIndex = 3
                            DataGrid.Columns("COD_UNIDADE").DisplayIndex = 4
                            DataGrid.Columns("QTA_ESTOQUE").DisplayIndex = 5
                        Else
                            DataGrid.Columns("QTA_ESTOQUE").DisplayIndex = 3
                            DataGrid.Columns("COD_UNIDADE").DisplayIndex = 4
                        End If
                    End If
                ' P1 shows VALOR_COMPRA instead of a sale price. Unlike P, it reads DSC_TECNICO
                ' whenever bTecnico is True without checking that the column exists, so the caller
                ' must supply that column in that case.
                Case "P1" 'Produtos no campo primario
                    If _bControlado Then
                        sCampo = "COD_MS"
                    ElseIf _bControlMov Then
                        sCampo = "COD_PROD"
                    Else
                        sCampo = "COD_PRODUTO"
                    End If
                    If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                        Me.Size = New Size(1024, Me.Size.Height)
                    End If
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    DataGrid.Columns("COD_PRODUTO").Visible = True
                    DataGrid.Columns("COD_PRODUTO").HeaderText = "Código"
                    DataGrid.Columns("COD_PRODUTO").Width = 100
                    If Not bTecnico Then
                        DataGrid.Columns("DSC_PRODUTO").Visible = True
                        DataGrid.Columns("DSC_PRODUTO").HeaderText = "Nome do Produto"
                    Else
                        DataGrid.Columns("DSC_TECNICO").Visible = True
                        DataGrid.Columns("DSC_TECNICO").HeaderText = "Descrição Tecnica"
                    End If
                    DataGrid.Columns("COD_UNIDADE").Visible = True
                    DataGrid.Columns("COD_UNIDADE").HeaderText = "UN"
                    DataGrid.Columns("COD_UNIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    DataGrid.Columns("COD_UNIDADE").Width = 40
                    If Not bTecnico Then
                        If bEstoque Then
                            DataGrid.Columns("DSC_PRODUTO").Width = 280
                        Else
                            DataGrid.Columns("DSC_PRODUTO").Width = 290
                        End If
                    Else
                        If bEstoque Then
                            DataGrid.Columns("DSC_TECNICO").Width = 500
                        Else
                            DataGrid.Columns("DSC_TECNICO").Width = 510
                        End If
                    End If
                    If DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_LINHA_PRODUTO")) >= 0 Then
                        DataGrid.Columns("DSC_FANTASIA").Visible = True
                        DataGrid.Columns("DSC_FANTASIA").HeaderText = "Fabricante"
                        DataGrid.Columns("DSC_FANTASIA").Width = 85
                        DataGrid.Columns("DSC_LINHA_PRODUTO").Visible = True
                        DataGrid.Columns("DSC_LINHA_PRODUTO").HeaderText = "Linha"
                        DataGrid.Columns("DSC_LINHA_PRODUTO").Width = 85
                        DataGrid.Columns("DSC_LINHA_PRODUTO").DisplayIndex = 3
                    Else
                        DataGrid.Columns("DSC_FANTASIA").Visible = True
                        DataGrid.Columns("DSC_FANTASIA").HeaderText = "Fabricante"
                        DataGrid.Columns("DSC_FANTASIA").Width = 170
                    End If
                    DataGrid.Columns("VALOR_COMPRA").Visible = True
                    DataGrid.Columns("VALOR_COMPRA").HeaderText = "Valor"
                    DataGrid.Columns("VALOR_COMPRA").Width = 60
                    DataGrid.Columns("VALOR_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    DataGrid.Columns("QTA_ESTOQUE").HeaderText = "Estoque"
                    DataGrid.Columns("QTA_ESTOQUE").Width = 60
                    DataGrid.Columns("QTA_ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    DataGrid.Columns("QTA_ESTOQUE").Visible = bEstoque
                    DataGrid.Columns("COD_PRODUTO").DisplayIndex = 0
                    If Not bTecnico Then
                        DataGrid.Columns("DSC_PRODUTO").DisplayIndex = 1
                    Else
                        DataGrid.Columns("DSC_TECNICO").DisplayIndex = 1
                    End If
                    DataGrid.Columns("DSC_FANTASIA").DisplayIndex = 2
                    If DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_LINHA_PRODUTO")) >= 0 Then
                        DataGrid.Columns("DSC_LINHA_PRODUTO").DisplayIndex = 3
                        DataGrid.Columns("COD_UNIDADE").DisplayIndex = 4
                        DataGrid.Columns("VALOR_COMPRA").DisplayIndex = 5
                        DataGrid.Columns("QTA_ESTOQUE").DisplayIndex = 6
                    Else
                        DataGrid.Columns("VALOR_COMPRA").DisplayIndex = 3
                        DataGrid.Columns("COD_UNIDADE").DisplayIndex = 4
                        DataGrid.Columns("QTA_ESTOQUE").DisplayIndex = 5
                    End If
                ' P2 always keys on COD_PRODUTO, whatever _bControlado and _bControlMov are. Its
                ' description is 85 narrower than in P1 (195 against 280), and it adds a
                ' Vencimento column when DTA_VENCIMENTO exists.
                Case "P2"
                    sCampo = "COD_PRODUTO"
                    If bTecnico AndAlso DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_TECNICO")) >= 0 Then
                        Me.Size = New Size(1024, Me.Size.Height)
                    End If
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    DataGrid.Columns("COD_PRODUTO").Visible = True
                    DataGrid.Columns("COD_PRODUTO").HeaderText = "Código"
                    DataGrid.Columns("COD_PRODUTO").Width = 100
                    If Not bTecnico Then
                        DataGrid.Columns("DSC_PRODUTO").Visible = True
                        DataGrid.Columns("DSC_PRODUTO").HeaderText = "Nome do Produto"
                    Else
                        DataGrid.Columns("DSC_TECNICO").Visible = True
                        DataGrid.Columns("DSC_TECNICO").HeaderText = "Descrição Tecnica"
                    End If
                    DataGrid.Columns("COD_UNIDADE").Visible = True
                    DataGrid.Columns("COD_UNIDADE").HeaderText = "UN"
                    DataGrid.Columns("COD_UNIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    DataGrid.Columns("COD_UNIDADE").Width = 40
                    If Not bTecnico Then
                        If bEstoque Then
                            DataGrid.Columns("DSC_PRODUTO").Width = 195
                        Else
                            DataGrid.Columns("DSC_PRODUTO").Width = 205
                        End If
                    Else
                        If bEstoque Then
                            DataGrid.Columns("DSC_TECNICO").Width = 415
                        Else
                            DataGrid.Columns("DSC_TECNICO").Width = 425
                        End If
                    End If
                    If DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_LINHA_PRODUTO")) >= 0 Then
                        DataGrid.Columns("DSC_FANTASIA").Visible = True
                        DataGrid.Columns("DSC_FANTASIA").HeaderText = "Fabricante"
                        DataGrid.Columns("DSC_FANTASIA").Width = 85
                        DataGrid.Columns("DSC_LINHA_PRODUTO").Visible = True
                        DataGrid.Columns("DSC_LINHA_PRODUTO").HeaderText = "Linha"
                        DataGrid.Columns("DSC_LINHA_PRODUTO").Width = 85
                        DataGrid.Columns("DSC_LINHA_PRODUTO").DisplayIndex = 3
                    Else
                        DataGrid.Columns("DSC_FANTASIA").Visible = True
                        DataGrid.Columns("DSC_FANTASIA").HeaderText = "Fabricante"
                        DataGrid.Columns("DSC_FANTASIA").Width = 170
                    End If
                    If DataGrid.Columns.IndexOf(DataGrid.Columns("DTA_VENCIMENTO")) >= 0 Then
                        DataGrid.Columns("DTA_VENCIMENTO").Visible = True
                        DataGrid.Columns("DTA_VENCIMENTO").HeaderText = "Vencimento"
                        DataGrid.Columns("DTA_VENCIMENTO").Width = 85
                    End If
                    DataGrid.Columns("VALOR_COMPRA").Visible = True
                    DataGrid.Columns("VALOR_COMPRA").HeaderText = "Valor"
                    DataGrid.Columns("VALOR_COMPRA").Width = 60
                    DataGrid.Columns("VALOR_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    DataGrid.Columns("QTA_ESTOQUE").HeaderText = "Estoque"
                    DataGrid.Columns("QTA_ESTOQUE").Width = 60
                    DataGrid.Columns("QTA_ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    DataGrid.Columns("QTA_ESTOQUE").Visible = bEstoque
                    DataGrid.Columns("COD_PRODUTO").DisplayIndex = 0
                    If Not bTecnico Then
                        DataGrid.Columns("DSC_PRODUTO").DisplayIndex = 1
                    Else
                        DataGrid.Columns("DSC_TECNICO").DisplayIndex = 1
                    End If
                    DataGrid.Columns("DSC_FANTASIA").DisplayIndex = 2
                    If DataGrid.Columns.IndexOf(DataGrid.Columns("DSC_LINHA_PRODUTO")) >= 0 Then
                        DataGrid.Columns("DSC_LINHA_PRODUTO").DisplayIndex = 3
                        DataGrid.Columns("COD_UNIDADE").DisplayIndex = 4
                        DataGrid.Columns("VALOR_COMPRA").DisplayIndex = 5
                        DataGrid.Columns("QTA_ESTOQUE").DisplayIndex = 6
                    Else
                        DataGrid.Columns("VALOR_COMPRA").DisplayIndex = 3
                        DataGrid.Columns("COD_UNIDADE").DisplayIndex = 4
                        DataGrid.Columns("QTA_ESTOQUE").DisplayIndex = 5
                    End If
                Case "Q"
                    sCampo = "NRO_TRANSLOJA"
                    DataGrid.Columns("NRO_TRANSLOJA").Visible = True
                    DataGrid.Columns("NRO_TRANSLOJA").HeaderText = "Nro Trans."
                    DataGrid.Columns("NRO_TRANSLOJA").Width = 120
                    DataGrid.Columns("COD_LOJA_ORIGEM").Visible = True
                    DataGrid.Columns("COD_LOJA_ORIGEM").HeaderText = "Destino"
                    DataGrid.Columns("COD_LOJA_ORIGEM").Width = 87
                    DataGrid.Columns("COD_LOJA_DESTINO").Visible = True
                    DataGrid.Columns("COD_LOJA_DESTINO").HeaderText = "Origem"
                    DataGrid.Columns("COD_LOJA_DESTINO").Width = 88
                    DataGrid.Columns("DTA_ATENDIDO").Visible = True
                    DataGrid.Columns("DTA_ATENDIDO").HeaderText = "Dta. Atendido"
                    DataGrid.Columns("DTA_ATENDIDO").Width = 140
                    DataGrid.Columns("DTA_PEDIDO").Visible = True
                    DataGrid.Columns("DTA_PEDIDO").HeaderText = "Dta. Pedido"
                    DataGrid.Columns("DTA_PEDIDO").Width = 140
                    DataGrid.Columns("DTA_RECEBIDO").Visible = True
                    DataGrid.Columns("DTA_RECEBIDO").HeaderText = "Dta. Recebido"
                    DataGrid.Columns("DTA_RECEBIDO").Width = 140
                Case "R"
                    sCampo = "COD_PROMOCAO"
                    ' With bValor, the code and description become narrower (115 to 90, and 600 to
                    ' 510) to fit VALOR_PRECO.
                    If bValor Then
                        DataGrid.Columns("COD_PROMOCAO").Visible = True
                        DataGrid.Columns("COD_PROMOCAO").HeaderText = "Código"
                        DataGrid.Columns("COD_PROMOCAO").Width = 90
                        DataGrid.Columns("DSC_PROMOCAO").Visible = True
                        DataGrid.Columns("DSC_PROMOCAO").HeaderText = "Descrição Promoção"
                        DataGrid.Columns("DSC_PROMOCAO").Width = 510
                        DataGrid.Columns("VALOR_PRECO").Visible = True
                        DataGrid.Columns("VALOR_PRECO").HeaderText = "Valor"
                        DataGrid.Columns("VALOR_PRECO").Width = 115
                    Else
                        DataGrid.Columns("COD_PROMOCAO").Visible = True
                        DataGrid.Columns("COD_PROMOCAO").HeaderText = "Código"
                        DataGrid.Columns("COD_PROMOCAO").Width = 115
                        DataGrid.Columns("DSC_PROMOCAO").Visible = True
                        DataGrid.Columns("DSC_PROMOCAO").HeaderText = "Descrição Promoção"
                        DataGrid.Columns("DSC_PROMOCAO").Width = 600
                    End If
                Case "S"
                    sCampo = "COD_CLASSIFICACAO"
                    DataGrid.Columns("COD_CLASSIFICACAO").Visible = True
                    DataGrid.Columns("COD_CLASSIFICACAO").HeaderText = "Código"
                    DataGrid.Columns("COD_CLASSIFICACAO").Width = 150
                    DataGrid.Columns("DSC_CLASSIFICACAO").Visible = True
                    DataGrid.Columns("DSC_CLASSIFICACAO").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_CLASSIFICACAO").Width = 565
                ' T and T1 key on SEQ, which they also show. T1 shows CFOP in place of origin and
                ' destination.
                Case "T"
                    sCampo = "SEQ"
                    DataGrid.Columns("CODIGO").Visible = True
                    DataGrid.Columns("CODIGO").HeaderText = "Código"
                    DataGrid.Columns("CODIGO").Width = 85
                    DataGrid.Columns("DESCRICAO").Visible = True
                    DataGrid.Columns("DESCRICAO").HeaderText = "Descrição"
                    DataGrid.Columns("DESCRICAO").Width = 350
                    DataGrid.Columns("RECEBIDO").Visible = True
                    DataGrid.Columns("RECEBIDO").HeaderText = "Recebido"
                    DataGrid.Columns("RECEBIDO").Width = 70
                    DataGrid.Columns("SEQ").Visible = True
                    DataGrid.Columns("SEQ").HeaderText = "Seq"
                    DataGrid.Columns("SEQ").Width = 30
                    DataGrid.Columns("ORIGEM").Visible = True
                    DataGrid.Columns("ORIGEM").HeaderText = "Origem"
                    DataGrid.Columns("ORIGEM").Width = 90
                    DataGrid.Columns("DESTINO").Visible = True
                    DataGrid.Columns("DESTINO").HeaderText = "Destino"
                    DataGrid.Columns("DESTINO").Width = 90
                Case "T1"
                    sCampo = "SEQ"
                    DataGrid.Columns("CODIGO").Visible = True
                    DataGrid.Columns("CODIGO").HeaderText = "Código"
                    DataGrid.Columns("CODIGO").Width = 85
                    DataGrid.Columns("DESCRICAO").Visible = True
                    DataGrid.Columns("DESCRICAO").HeaderText = "Descrição"
                    DataGrid.Columns("DESCRICAO").Width = 400
                    DataGrid.Columns("RECEBIDO").Visible = True
                    DataGrid.Columns("RECEBIDO").HeaderText = "Recebido"
                    DataGrid.Columns("RECEBIDO").Width = 70
                    DataGrid.Columns("SEQ").Visible = True
                    DataGrid.Columns("SEQ").HeaderText = "Seq"
                    DataGrid.Columns("SEQ").Width = 30
                    DataGrid.Columns("CFOP").Visible = True
                    DataGrid.Columns("CFOP").HeaderText = "CFOP"
                    DataGrid.Columns("CFOP").Width = 130
                Case "U"
                    sCampo = "COD_LINHA_PRODUTO"
                    DataGrid.Columns("COD_LINHA_PRODUTO").Visible = True
                    DataGrid.Columns("COD_LINHA_PRODUTO").HeaderText = "Código"
                    DataGrid.Columns("COD_LINHA_PRODUTO").Width = 150
                    DataGrid.Columns("DSC_LINHA_PRODUTO").Visible = True
                    DataGrid.Columns("DSC_LINHA_PRODUTO").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_LINHA_PRODUTO").Width = 565
                Case "U1"
                    sCampo = "COD_USUARIO_SISTEMA"
                    DataGrid.Columns("COD_USUARIO_SISTEMA").Visible = True
                    DataGrid.Columns("COD_USUARIO_SISTEMA").HeaderText = "Código"
                    DataGrid.Columns("COD_USUARIO_SISTEMA").Width = 150
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").Visible = True
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").Width = 565
                ' V keys on the hidden IDE column.
                Case "V"
                    sCampo = "IDE"
                    DataGrid.Columns("IDE").Visible = False
                    DataGrid.Columns("IDE").HeaderText = "IDE"
                    DataGrid.Columns("NRO_MOVIMENTACAO").Visible = True
                    DataGrid.Columns("NRO_MOVIMENTACAO").HeaderText = "Nro Movimentacao"
                    DataGrid.Columns("NRO_MOVIMENTACAO").Width = 120
                    DataGrid.Columns("DSC_FANTASIA").Visible = True
                    DataGrid.Columns("DSC_FANTASIA").HeaderText = "Fornecedor"
                    DataGrid.Columns("DSC_FANTASIA").Width = 475
                    DataGrid.Columns("DTA_MOVIMENTACAO").Visible = True
                    DataGrid.Columns("DTA_MOVIMENTACAO").HeaderText = "Dta. Movimentacao"
                    DataGrid.Columns("DTA_MOVIMENTACAO").Width = 120
                ' V1 shows the sale date DTA_VENDA but keys on the sale number together with the
                ' hidden DTA_HRA_VENDA and COD_LOJA. The printer and terminal columns are optional
                ' and are configured only when present.
                Case "V1"
                    sCampo = "NRO_VENDA;DTA_HRA_VENDA;COD_LOJA;"
                    DataGrid.Columns("NRO_VENDA").Visible = True
                    DataGrid.Columns("NRO_VENDA").HeaderText = "Nro Venda"
                    DataGrid.Columns("NRO_VENDA").Width = 80
                    DataGrid.Columns("DTA_VENDA").Visible = True
                    DataGrid.Columns("DTA_VENDA").HeaderText = "DATA"
                    DataGrid.Columns("DTA_VENDA").Width = 100
                    DataGrid.Columns("VLR_VENDA").Visible = True
                    DataGrid.Columns("VLR_VENDA").HeaderText = "Valor"
                    DataGrid.Columns("VLR_VENDA").Width = 80
                    DataGrid.Columns("NOME_FANTASIA").Visible = True
                    DataGrid.Columns("NOME_FANTASIA").HeaderText = "CLIENTE"
                    DataGrid.Columns("NOME_FANTASIA").Width = 220
                    DataGrid.Columns("NOME_CONSUMIDOR").Visible = True
                    DataGrid.Columns("NOME_CONSUMIDOR").HeaderText = "DEPENDENTE"
                    DataGrid.Columns("NOME_CONSUMIDOR").Width = 215
                    DataGrid.Columns("COD_LOJA").Visible = False
                    DataGrid.Columns("COD_LOJA").HeaderText = "LOJA"
                    DataGrid.Columns("DTA_HRA_VENDA").Visible = False
                    DataGrid.Columns("DTA_HRA_VENDA").HeaderText = "DATA"
                    DataGrid.Columns("DTA_HRA_VENDA").Width = 240
                    DataGrid.Columns("COD_CLIENTE").Visible = False
                    DataGrid.Columns("COD_CLIENTE").HeaderText = "CLIENTE"
                    DataGrid.Columns("COD_CLIENTE").Width = 240
                    DataGrid.Columns("COD_CONSUMIDOR").Visible = False
                    DataGrid.Columns("COD_CONSUMIDOR").HeaderText = "CONSUMIDOR"
                    DataGrid.Columns("COD_CONSUMIDOR").Width = 240
                    If DataGrid.Columns.IndexOf(DataGrid.Columns("COD_IMPRESSORA_FISCAL")) >= 0 Then
                        DataGrid.Columns("COD_IMPRESSORA_FISCAL").Visible = False
                        DataGrid.Columns("COD_IMPRESSORA_FISCAL").HeaderText = "COD_IMPRESSORA_FISCAL"
                        DataGrid.Columns("COD_IMPRESSORA_FISCAL").Width = 240
                    End If
                    If DataGrid.Columns.IndexOf(DataGrid.Columns("FLG_TIPO_TERMINAL")) >= 0 Then
                        DataGrid.Columns("FLG_TIPO_TERMINAL").Visible = False
                        DataGrid.Columns("FLG_TIPO_TERMINAL").HeaderText = "FLG_TIPO_TERMINAL"
                        DataGrid.Columns("FLG_TIPO_TERMINAL").Width = 240
                    End If
                Case "X"
                    sCampo = "CFOP"
                    DataGrid.Columns("CFOP").Visible = True
                    DataGrid.Columns("CFOP").HeaderText = "CFOP"
                    DataGrid.Columns("CFOP").Width = 100
                    DataGrid.Columns("DSC_PRODUTO").Visible = True
                    DataGrid.Columns("DSC_PRODUTO").HeaderText = "Nome do Produto"
                    DataGrid.Columns("DSC_PRODUTO").Width = 615
                ' X1 keys on LOTE alone, although CFOP and the product name are also shown.
                Case "X1"
                    sCampo = "LOTE"
                    DataGrid.Columns("CFOP").Visible = True
                    DataGrid.Columns("CFOP").HeaderText = "CFOP"
                    DataGrid.Columns("CFOP").Width = 60
                    DataGrid.Columns("DSC_PRODUTO").Visible = True
                    DataGrid.Columns("DSC_PRODUTO").HeaderText = "Nome do Produto"
                    DataGrid.Columns("DSC_PRODUTO").Width = 555
                    DataGrid.Columns("LOTE").Visible = True
                    DataGrid.Columns("LOTE").HeaderText = "Lote"
                    DataGrid.Columns("LOTE").Width = 100
                Case "W"
                    sCampo = "IDE_CFOP"
                    DataGrid.Columns("IDE_CFOP").Visible = False
                    DataGrid.Columns("IDE_CFOP").HeaderText = "IDE"
                    DataGrid.Columns("IDE_CFOP").Width = 50
                    DataGrid.Columns("DSC_CLASSIFICACAO").Visible = True
                    DataGrid.Columns("DSC_CLASSIFICACAO").HeaderText = "NCM"
                    DataGrid.Columns("DSC_CLASSIFICACAO").Width = 100
                    DataGrid.Columns("DSC_OPERACAO").Visible = True
                    DataGrid.Columns("DSC_OPERACAO").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_OPERACAO").Width = 345
                    DataGrid.Columns("COD_CFOP").Visible = True
                    DataGrid.Columns("COD_CFOP").HeaderText = "CFOP"
                    DataGrid.Columns("COD_CFOP").Width = 80
                    DataGrid.Columns("COD_TRIBUTACAO").Visible = True
                    DataGrid.Columns("COD_TRIBUTACAO").HeaderText = "T"
                    DataGrid.Columns("COD_TRIBUTACAO").Width = 20
                    DataGrid.Columns("PER_TRIBUTACAO").Visible = True
                    DataGrid.Columns("PER_TRIBUTACAO").HeaderText = "Trib. %"
                    DataGrid.Columns("PER_TRIBUTACAO").Width = 80
                    DataGrid.Columns("COD_SITUACAO").Visible = True
                    DataGrid.Columns("COD_SITUACAO").HeaderText = "Sit."
                    DataGrid.Columns("COD_SITUACAO").Width = 40
                Case "Y"
                    sCampo = "NRO_MOVIMENTACAO"
                    DataGrid.Columns("NRO_MOVIMENTACAO").Visible = True
                    DataGrid.Columns("NRO_MOVIMENTACAO").HeaderText = "Número"
                    DataGrid.Columns("NRO_MOVIMENTACAO").Width = 80
                    DataGrid.Columns("DTA_MOVIMENTACAO").Visible = True
                    DataGrid.Columns("DTA_MOVIMENTACAO").HeaderText = "Data"
                    DataGrid.Columns("DTA_MOVIMENTACAO").Width = 80
                    DataGrid.Columns("DSC_MOVIMENTACAO").Visible = True
                    DataGrid.Columns("DSC_MOVIMENTACAO").HeaderText = "Histórico"
                    DataGrid.Columns("DSC_MOVIMENTACAO").Width = 455
                    DataGrid.Columns("VLR_OPERACAO").Visible = True
                    DataGrid.Columns("VLR_OPERACAO").HeaderText = "Valor"
                    DataGrid.Columns("VLR_OPERACAO").Width = 100
                Case "Z"
                    sCampo = "COD_DETALHE"
                    DataGrid.Columns("COD_DETALHE").Visible = True
                    DataGrid.Columns("COD_DETALHE").HeaderText = "Código"
                    DataGrid.Columns("COD_DETALHE").Width = 150
                    DataGrid.Columns("DSC_DETALHE").Visible = True
                    DataGrid.Columns("DSC_DETALHE").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_DETALHE").Width = 565
                ' An unknown kind returns Nothing without showing the form, and Finally still
                ' restores the culture.
                Case Else
                    BrowseTable = Nothing
                    Exit Function
            End Select

            ' Window messages still waiting are processed before the modal loop starts.
            Application.DoEvents()
            ' Blocks until the form closes: Enter with a key saved, Escape, F5 with a detail
            ' choice, F7 after the import, or any other way of closing the form.
            Me.ShowDialog()

            ' A row chosen in the F5 detail form takes priority over the grid choice. It comes
            ' from that form, not from objData.
            If _frmDetalhe.drPrd IsNot Nothing Then
                BrowseTable = _frmDetalhe.drPrd
            Else
                ' _iCurrenRow still holds a grid index at this point, and the user may have sorted
                ' the grid. The row is therefore found again by the saved key values rather than
                ' by that index.
                If _iCurrenRow >= 0 Then
                    ' The result is used as the number of key parts. Values saved as "123;1;55;"
                    ' select the three-part case, and a single plain value contains no ';' and
                    ' uses case 0.
                    iCont = objSTR.Occurs(_CodBrown, ";")
                    ' Cleared first so that a key with no match yields Nothing.
                    _iCurrenRow = -1
                    ' Rows are scanned in objData order and the first match ends the loop, so
                    ' duplicate keys resolve to the earliest row. The loop runs over the grid's
                    ' row count, which is the size of the copy.
                    For i = 0 To DataGrid.RowCount - 1
                        Select Case iCont
                            Case 0
                                ' A single key compares the cell object with the saved text using
                                ' Visual Basic's late-bound equality. The multi-part cases below
                                ' compare text forms, because the saved parts were built by
                                ' concatenating text.
                                If objData.Rows(i)(sCampo) = _CodBrown Then
                                    _iCurrenRow = i
                                    Exit For
                                End If
                            Case 2
                                ' Part n of sCampo names the column, and part n of the saved text
                                ' holds its value. Both are taken by position, so the column order
                                ' must match the one used on Enter.
                                If objData.Rows(i)(objSTR.RetString(sCampo, ";", 1)).ToString = objSTR.RetString(_CodBrown, ";", 1) AndAlso _
                                   objData.Rows(i)(objSTR.RetString(sCampo, ";", 2)).ToString = objSTR.RetString(_CodBrown, ";", 2) Then
                                    _iCurrenRow = i
                                    Exit For
                                End If
                            Case 3
                                If objData.Rows(i)(objSTR.RetString(sCampo, ";", 1)).ToString = objSTR.RetString(_CodBrown, ";", 1) AndAlso _
                                   objData.Rows(i)(objSTR.RetString(sCampo, ";", 2)).ToString = objSTR.RetString(_CodBrown, ";", 2) AndAlso _
                                   objData.Rows(i)(objSTR.RetString(sCampo, ";", 3)).ToString = objSTR.RetString(_CodBrown, ";", 3) Then
                                    _iCurrenRow = i
                                    Exit For
                                End If
                            Case 4
                                If objData.Rows(i)(objSTR.RetString(sCampo, ";", 1)).ToString = objSTR.RetString(_CodBrown, ";", 1) AndAlso _
                                   objData.Rows(i)(objSTR.RetString(sCampo, ";", 2)).ToString = objSTR.RetString(_CodBrown, ";", 2) AndAlso _
                                   objData.Rows(i)(objSTR.RetString(sCampo, ";", 3)).ToString = objSTR.RetString(_CodBrown, ";", 3) AndAlso _
                                   objData.Rows(i)(objSTR.RetString(sCampo, ";", 4)).ToString = objSTR.RetString(_CodBrown, ";", 4) Then
                                    _iCurrenRow = i
                                    Exit For
                                End If
                            ' Handles every other count, such as the six parts of kind N. A
                            ' trailing ';' is removed from sCampo so that Split gives exactly one
                            ' name per part, and a row is kept only if every part matches. For
                            ' kind N, sCampo already lists six names without a trailing ';', so
                            ' parts 1 to 6 of both are compared.
                            Case Else
                                If sCampo.Substring(sCampo.Count - 1, 1) = ";" Then
                                    sCampo = sCampo.Substring(0, sCampo.Count - 1)
                                End If
                                _iCurrenRow = i
                                ' j runs over the names in sCampo, so only that many leading parts
                                ' of the saved text take part in the comparison.
                                For j As Integer = 1 To sCampo.Split(";"c).Count
                                    If objData.Rows(i)(objSTR.RetString(sCampo, ";", j)).ToString <> objSTR.RetString(_CodBrown, ";", j) Then
                                        _iCurrenRow = -1
                                        Exit For
                                    End If
                                Next
                                If _iCurrenRow >= 0 Then
                                    Exit For
                                End If
                        End Select
                    Next
                End If
                ' Returns the caller's own DataRow, so changes made to it by the caller change
                ' objData.
                If _iCurrenRow >= 0 Then
                    BrowseTable = objData.Rows(_iCurrenRow)
                Else
                    BrowseTable = Nothing
                End If
            End If
        Catch ex As Exception
            BrowseTable = Nothing
            ' Throw ex restarts the exception's stack trace at this line before the culture is
            ' restored in Finally.
            Throw ex
        Finally
            _oData.CultureChange("V"c)
        End Try
    End Function

    ''' <summary>
    ''' Every edit is cancelled, so the user cannot change cells. BrowseTable's status translation
    ''' sets cell values directly and is not affected.
    ''' </summary>
    Private Sub DataGrid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid.CellBeginEdit
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Imports one product from the external product base for F7. It searches that base with
    ''' _sPesquisa, excluding codes already in the caller's table, and lets the user pick and
    ''' confirm a product. It refuses a product that is already registered, then builds
    ''' fiscal-operation, basic-product and per-store stock inserts. These are sent as one batch
    ''' through the online connection and as a smaller batch through the offline one. Every outcome
    ''' is reported in a message box, and the return value is False on every path.
    ''' </summary>
    Private Function ProdutoBaseSeven() As Boolean

        Dim bRetorno As Boolean = False

        Dim oCmd As New Conexao.GenericCommand
        Dim oCmdOffLine As New Conexao.GenericCommand
        Dim oCmdOnLine As New Conexao.GenericCommand
        Dim frm As New Formbrowser
        Dim dta As New DataTable
        Dim dtb As New DataTable
        Dim dtc As New DataTable
        Dim dtd As New DataTable

        Dim sCOD_CLASSIFICA As String = New String("")
        Dim sCmdInsert As String = New String("")
        Dim sCmdInsertEst As String = New String("")

        Dim oCofins As New ClassEstrutura.TB_COFINS
        Dim oMVA As New ClassEstrutura.TB_MVA
        Dim oOrigem As New ClassEstrutura.TB_ORIGEM
        Dim oPis As New ClassEstrutura.TB_PIS
        Dim oRegime As New ClassEstrutura.TB_REGIME
        Dim oSituacao As New ClassEstrutura.TB_SITUACAO

        Dim oOper As New ClassEstrutura.TB_OPERACAO_FISCAL
        Dim oBasico As ClassEstrutura.TB_PRODUTO_BASICO
        Dim oEstoque As ClassEstrutura.TB_PRODUTO_ESTOQUE

        Dim oSql As New Conexao.ADOSeven.GenericSql
        Dim cCodNotIn As String = String.Empty
        Dim drAux As DataRow

        Try
            ProdutoBaseSeven = False

            ' Connection details come from the company row drEmpresa, with port 1433 and a timeout
            ' of 60. bRetorno keeps this result until a later step overwrites it.
            bRetorno = oSql.GenericConnect(oCmd.Connection, drEmpresa("NRO_IP").ToString, 1433, drEmpresa("DSC_USUARIO").ToString, drEmpresa("PWD_BANCO").ToString, drEmpresa("DSC_BANCO").ToString, 60, True)

            If Not bRetorno Then
                MessageBox.Show(Me, "Não Foi Possível Acessa Base de Produtos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                'Retirar Produto Que Já Existe da Lista
                If _dtAux.Rows.Count > 0 Then
                    ' Each code is quoted, with inner quotes doubled, and joined with commas; the
                    ' last comma is then removed. Codes 10 and O'K give '10','O''K'. With an empty
                    ' table, cCodNotIn stays empty.
                    For i As Integer = 0 To _dtAux.Rows.Count - 1
                        drAux = _dtAux.Rows(i)
                        cCodNotIn &= "'" & drAux("COD_PRODUTO").ToString.Replace("'", "''") & "',"
                        drAux = Nothing
                    Next

                    cCodNotIn = cCodNotIn.Remove(cCodNotIn.Length - 1)
                End If
                'Pesquisar Na Base de Produtos
                oCmd.CommandText = StringConexao.PesquisaPrdSeven(Trim(_sPesquisa), cCodNotIn)
                ' dtb holds the search results. The check at the end of the method reports "not
                ' found" if dtb is still empty.
                If oSql.GenericReadSql(dtb, oCmd, "TB_PRODUTOS", Nothing, True) Then
                    'Mostrar Pesquisa
                    If dtb.Rows.Count > 1 Then
                        frm._sTipo = "D"
                        frm._sTitulo = "Produto"
                        frm._objData = dtb
                        frm.ShowDialog(Me)
                        dtc = frm._dtSel
                    ElseIf dtb.Rows.Count = 1 Then
                        dtc = dtb
                    End If
                    'Selecionado 
                    If dtc.Rows.Count > 0 Then
                        ' Only the first selected row is imported. Answering No leaves bRetorno
                        ' True, so the method ends without a failure message.
                        If MessageBox.Show(Me, "Cadastra Produto  ?" & vbCrLf & dtc.Rows(0).Item("COD_PRODUTO") & " - " & dtc.Rows(0).Item("DSC_PRODUTO"), "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ''Conectar on 
                            bRetorno = Conectar(True, oCmdOnLine)
                            If bRetorno Then
                                dta = New DataTable
                                ''Procurar Produto No local 
                                oCmdOnLine.CommandText = StringConexao.SelectProduto(dtc.Rows(0).Item("COD_PRODUTO"))
                                If oSql.GenericReadSql(dta, oCmdOnLine, "TB_PRODUTO_BASICO", Nothing, True) Then
                                    'Cadastra
                                    If dta.Rows.Count > 0 Then
                                        MessageBox.Show(Me, "Produto Já Cadastrado ." & vbCrLf & dta.Rows(0).Item("COD_PRODUTO") & " - " & dta.Rows(0).Item("DSC_PRODUTO"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Function
                                    End If

                                End If
                                ' The company's regime and state are required because the
                                ' fiscal-data query below is filtered by both.
                                If drEmpresa("COD_REGIME").ToString.Trim = String.Empty OrElse drEmpresa("UF").ToString.Trim = String.Empty Then
                                    MessageBox.Show(Me, "Por Favor Verifique Dados da Empresa Uf e\ou Regime .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Function
                                End If
                                'Dados Fiscal 
                                dtb = New DataTable
                                oCmd.CommandText = StringConexao.DadosPrdSeven(dtc.Rows(0).Item("COD_PRODUTO"), drEmpresa("COD_REGIME").trim, drEmpresa("UF").trim)
                                If oSql.GenericReadSql(dtb, oCmd, "TB_PRODUTO", Nothing, True) AndAlso dtb.Rows.Count > 0 Then

                                    '_____________________Incrementando Classfis ___________________________
                                    oCmdOnLine.CommandText = StringConexao.CodClassfis
                                    dta = New DataTable
                                    If oSql.GenericReadSql(dta, oCmdOnLine, "TB_CLASSIFICACAO", Nothing, True) Then
                                        If dta.Rows.Count > 0 Then
                                            sCOD_CLASSIFICA = dta.Rows(0).Item("CODIGO").TRIM
                                            dta = New DataTable
                                            oCmdOnLine.CommandText = StringConexao.SelectCodClassificacao(sCOD_CLASSIFICA, Trim(dtb.Rows(0).Item("DSC_CLASSIFICACAO").ToString))
                                            If oSql.GenericReadSql(dta, oCmdOnLine, "TB_PRODUTO", Nothing, True) Then
                                                If dta.Rows.Count > 0 AndAlso Trim(dta.Rows(0).Item("CODIGO").ToString) <> String.Empty Then
                                                    sCOD_CLASSIFICA = Trim(dta.Rows(0).Item("CODIGO").ToString)

                                                    '_____________________Incrementando Operacao ___________________________
                                                    oCmdOnLine.CommandText = String.Empty
                                                    For i As Integer = 0 To dtb.Rows.Count - 1
                                                        drAux = dtb.Rows(i)
                                                        ' Each tax object is created again for every row, so
                                                        ' a blank code in one row leaves that object empty
                                                        ' instead of keeping the previous row's values. The
                                                        ' other fields are filled only when the code is not
                                                        ' blank.
                                                        oCofins = New ClassEstrutura.TB_COFINS
                                                        If drAux("COD_COFINS").ToString.Trim <> String.Empty Then
                                                            oCofins.sCOD_COFINS = drAux("COD_COFINS").ToString.Trim
                                                            oCofins.sFLAG_COFINS = drAux("FLG_OPERACAO").ToString.Trim
                                                            oCofins.dPER_COFINS = drAux("PER_COFINS")
                                                        End If
                                                        oMVA = New ClassEstrutura.TB_MVA
                                                        If drAux("COD_MVA").ToString.Trim <> String.Empty Then
                                                            oMVA.sCOD_LOJA = sCodLoja
                                                            oMVA.sCOD_MVA = drAux("COD_MVA").ToString.Trim
                                                            oMVA.sDSC_MVA = drAux("DSC_MVA").ToString.Trim
                                                            oMVA.dPER_ESTADUAL = drAux("PER_ESTADUAL")
                                                            oMVA.dPER_INTER_ESTADUAL = drAux("PER_INTER_ESTADUAL")
                                                        End If
                                                        oOrigem = New ClassEstrutura.TB_ORIGEM
                                                        If drAux("COD_ORIGEM").ToString.Trim <> String.Empty Then
                                                            oOrigem.sCOD_ORIGEM = drAux("COD_ORIGEM").ToString.Trim
                                                            oOrigem.sDSC_ORIGEM = drAux("DSC_ORIGEM").ToString.Trim
                                                        End If
                                                        oPis = New ClassEstrutura.TB_PIS
                                                        If drAux("COD_PIS").ToString.Trim <> String.Empty Then
                                                            oPis.sCOD_PIS = drAux("COD_PIS").ToString.Trim
                                                            oPis.sFLAG_PIS = drAux("FLG_OPERACAO").ToString.Trim
                                                            oPis.dPER_PIS = drAux("PER_PIS")
                                                        End If
                                                        oRegime = New ClassEstrutura.TB_REGIME
                                                        If drAux("COD_REGIME").ToString.Trim <> String.Empty Then
                                                            oRegime.sCOD_REGIME = drAux("COD_REGIME").ToString.Trim
                                                            oRegime.sDSC_REGIME = drAux("DSC_REGIME").ToString.Trim
                                                        End If
                                                        oSituacao = New ClassEstrutura.TB_SITUACAO
                                                        If drAux("COD_SITUACAO").ToString.Trim <> String.Empty Then
                                                            oSituacao.sCOD_SITUACAO = drAux("COD_SITUACAO").ToString.Trim
                                                            oSituacao.sDSC_SITUACAO = drAux("DSC_SITUACAO").ToString.Trim
                                                        End If

                                                        ' FLG_OPERACAO "E" gives a purchase operation
                                                        ' (COMPRA, S, B); any other value, including blank,
                                                        ' gives a sale (VENDA, N, V). The same flag is also
                                                        ' copied to the operation, PIS and COFINS flags.
                                                        oOper = New ClassEstrutura.TB_OPERACAO_FISCAL
                                                        oOper.sCOD_CLASSIFICACAO = sCOD_CLASSIFICA
                                                        oOper.sCOD_COFINS = oCofins.sCOD_COFINS
                                                        oOper.sCOD_LOJA = sCodLoja
                                                        oOper.sCOD_MVA = oMVA.sCOD_MVA
                                                        oOper.sCOD_ORIGEM = oOrigem.sCOD_ORIGEM
                                                        oOper.sCOD_PIS = oPis.sCOD_PIS
                                                        oOper.sCOD_SITUACAO = oSituacao.sCOD_SITUACAO
                                                        oOper.sCOD_TRIBUTACAO = drAux("COD_TRIBUTACAO").ToString.Trim
                                                        If drAux("FLG_OPERACAO").ToString.Trim = "E" Then
                                                            oOper.sDSC_OPERACAO = "COMPRA"
                                                            oOper.sFLG_CGCPF = "S"
                                                            oOper.sFLG_TIPO_OPERACAO = "B"
                                                        Else
                                                            oOper.sDSC_OPERACAO = "VENDA"
                                                            oOper.sFLG_CGCPF = "N"
                                                            oOper.sFLG_TIPO_OPERACAO = "V"
                                                        End If
                                                        oOper.sFLG_COFINS = drAux("FLG_OPERACAO").ToString.Trim
                                                        oOper.sFLG_DEFAULT = "N"
                                                        ' FLG_ESTADO is "D" when the row's state equals the
                                                        ' company's state, both trimmed, and "F" otherwise.
                                                        If drEmpresa("UF").TRIM = drAux("UF").ToString.Trim Then
                                                            oOper.sFLG_ESTADO = "D"
                                                        Else
                                                            oOper.sFLG_ESTADO = "F"
                                                        End If
                                                        oOper.sFLG_OPERACAO = drAux("FLG_OPERACAO").ToString.Trim
                                                        oOper.sFLG_PIS = drAux("FLG_OPERACAO").ToString.Trim
                                                        oOper.sFLG_PRINCIPAL = "N"
                                                        oOper.dPER_SITUACAO = drAux("PER_SITUACAO")
                                                        oOper.dPER_TRIBUTACAO = drAux("PER_TRIBUTACAO")
                                                        oOper.dVLR_IPI = drAux("VLR_IPI")

                                                        ' The row index is passed along with the objects,
                                                        ' and each resulting insert text is appended to a
                                                        ' single batch.
                                                        sCmdInsert += StringConexao.InsertOperacaoFiscal(oCofins, oMVA, oOrigem, oPis, oRegime, oSituacao, oOper, i)
                                                        drAux = Nothing
                                                    Next

                                                    ' Built after the loop from the classification code
                                                    ' of the last operation, with quotes removed, and
                                                    ' from the first fiscal row's code and descriptions.
                                                    ' Unit, type and flags are fixed defaults.
                                                    oBasico = New ClassEstrutura.TB_PRODUTO_BASICO
                                                    oBasico.sCOD_CLASSIFICACAO = oOper.sCOD_CLASSIFICACAO.ToString.Replace("'", "").Trim
                                                    oBasico.sCOD_PRODUTO = dtb.Rows(0).Item("COD_PRODUTO")
                                                    oBasico.sDSC_PRODUTO = dtb.Rows(0).Item("DSC_PRODUTO")
                                                    oBasico.sDSC_TECNICO = dtb.Rows(0).Item("DSC_TECNICO")
                                                    oBasico.sCOD_UNIDADE = "UN"
                                                    oBasico.sCOD_TIPO_PRODUTO = "N"
                                                    oBasico.sFLAG_PROPRIO = "N"
                                                    oBasico.sFLAG_ARREDONDAMENTO = "N"
                                                    'Gravando na Base Local
                                                    bRetorno = Conectar(False, oCmdOffLine)
                                                    oCmdOffLine.CommandText = StringConexao.InsertPrdBasico(oBasico)

                                                    oCmdOnLine.CommandText = StringConexao.SelectLojas()
                                                    If oSql.GenericReadSql(dtd, oCmdOnLine, "TB_PRODUTO", Nothing, True) AndAlso dtd.Rows.Count > 0 Then
                                                        ' One stock row per store returned by SelectLojas.
                                                        ' The current store sCodLoja gets status "A" and is
                                                        ' also written offline; every other store gets "E".
                                                        ' Packing and conversion both start at 1. If no
                                                        ' stores are returned, neither batch has stock rows.
                                                        For i As Integer = 0 To dtd.Rows.Count - 1
                                                            oEstoque = New ClassEstrutura.TB_PRODUTO_ESTOQUE
                                                            oEstoque.sCOD_PRODUTO = dtb.Rows(0).Item("COD_PRODUTO")
                                                            oEstoque.sCOD_LOJA = dtd.Rows(i).Item("COD_LOJA")
                                                            oEstoque.sFLG_CONCILIACAO = "N"
                                                            oEstoque.sFLAG_CONTROLE = "N"
                                                            oEstoque.sFLAG_ETIQUETA = "N"
                                                            oEstoque.sFLG_MARGEM = "N"
                                                            oEstoque.sFLAG_KIT = "N"
                                                            oEstoque.dQTA_EMBALAGEM = 1
                                                            oEstoque.dPER_CONVERSOR = 1
                                                            If oEstoque.sCOD_LOJA = sCodLoja Then
                                                                oEstoque.sSTATUS_PRODUTO = "A"
                                                                oCmdOffLine.CommandText += StringConexao.InsertPrdEstoque(oEstoque)
                                                            Else
                                                                oEstoque.sSTATUS_PRODUTO = "E"
                                                            End If
                                                            sCmdInsertEst += StringConexao.InsertPrdEstoque(oEstoque)
                                                        Next

                                                    End If
                                                    ' The online batch runs in this order: fiscal
                                                    ' operations, then the basic product, then the stock
                                                    ' rows of all stores.
                                                    oCmdOnLine.CommandText = sCmdInsert
                                                    oCmdOnLine.CommandText += StringConexao.InsertPrdBasico(oBasico)
                                                    oCmdOnLine.CommandText += sCmdInsertEst

                                                    ' AndAlso runs the offline batch only after the
                                                    ' online batch succeeds. If either one fails,
                                                    ' control falls through to the failure message.
                                                    If oSql.GenericExecSqlNonQuery(oCmdOnLine, False, False, True, True) AndAlso oSql.GenericExecSqlNonQuery(oCmdOffLine, False, False, True, True) Then
                                                        ' The success message uses the product description
                                                        ' as its text and the product code as its title, and
                                                        ' the method exits before any failure handling.
                                                        MessageBox.Show(Me, dtc.Rows(0).Item("DSC_PRODUTO") & " Cadastro com Sucesso !", dtc.Rows(0).Item("COD_PRODUTO"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                        Exit Function
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' Reached whenever a step after confirmation fails or finds nothing,
                            ' so the failure message below is shown. The success path and the
                            ' duplicate path have already left the method.
                            bRetorno = False

                        End If
                    End If
                End If

                ' bRetorno is still True when the user declined or picked nothing, so those cases
                ' end without a message here.
                If Not bRetorno Then
                    MessageBox.Show(Me, "Não Foi Possível Cadastrar Produto .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If

            ' dtb holds the search results, or the fiscal rows when the user confirmed, so an
            ' empty fiscal query also produces this message after the failure message. It also
            ' follows the connection-failure message, because dtb is still empty in that case.
            If dtb.Rows.Count = 0 Then
                MessageBox.Show(Me, "Produto Não Localizado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Question)
            End If

        Catch ex As Exception
            ' Errors are shown here rather than thrown, so the F7 handler carries on and closes
            ' the form.
            MessageBox.Show(Me, ex.Message, "Erro ProdutoBaseSeven", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ProdutoBaseSeven = False
        End Try
    End Function

    ''' <summary>
    ''' Escape cancels, Enter saves the current row's key and closes the form, and F5 opens the
    ''' product detail form.
    ''' </summary>
    Private Sub DataGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGrid.KeyDown
        Dim iCont As Integer = 0
        Dim _CodBrownX As String = String.Empty
        Select Case e.KeyData
            Case Keys.Escape
                ' Clearing the index makes BrowseTable return Nothing, and the Cancel result ends
                ' ShowDialog.
                _iCurrenRow = -1
                _bEsc = True
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            Case Keys.Enter
                ' The grid index is stored first. For kind "A" the handler returns right after
                ' this, so the form stays open and no key is saved.
                _iCurrenRow = Me.DataGrid.CurrentRow.Index
                ' Each kind names the same key columns as sCampo in BrowseTable. A kind not listed
                ' here leaves _CodBrown with whatever it held before.
                Select Case _tpChar
                    Case "A1"
                        _CodBrown = "NRO_NFE;NRO_SERIE;NRO_MODELO;"
                    Case "A"
                        Exit Sub
                    Case "B1"
                        _CodBrown = "DTA_OCORRENCIA"
                    Case "B"
                        _CodBrown = "dta_acompanhamento"
                    Case "C"
                        _CodBrown = "cod_cliente"
                    Case "C1" 'Produto Lote
                        _CodBrown = "NRO_LOTE;DTA_FABRICACAO;NRO_MOVIMENTACAO;"
                    Case "D"
                        _CodBrown = "cod_dependente"
                    Case "E"
                        _CodBrown = "nome_fantasia"
                    Case "F"
                        _CodBrown = "COD_FABRICANTE"
                    Case "F1"
                        _CodBrown = "COD_FABRICANTE"
                    Case "G"
                        _CodBrown = "COD_DETALHE"
                    Case "H"
                        _CodBrown = "COD_HISTORICO_OCORRENCIA"
                    Case "I"
                        _CodBrown = "IDE_INVENTATIO"
                    Case "J"
                        _CodBrown = "COD_PRODUTO" 'Tela do Despacho
                    Case "K"
                        _CodBrown = "IDE_CFOP"
                    Case "L"
                        _CodBrown = "COD_LOJA"
                    Case "M"
                        _CodBrown = "COD_PROMOCAO"
                    Case "N" 'Nota Fiscal
                        _CodBrown = "NRO_NOTA;DSC_FANTASIA;VLR_NOTA;DTA_HRA_NOTA;NRO_SERIE;NRO_CNPJ;"
                    Case "N1" 'Serviço
                        _CodBrown = "NRO_NFE;NRO_SERIE;NRO_MODELO;"
                    Case "O"
                        _CodBrown = "cd_prd"
                    Case "P"
                        If _bControlado Then
                            _CodBrown = "COD_MS"
                        ElseIf _bControlMov Then
                            _CodBrown = "COD_PROD"
                        Else
                            _CodBrown = "cod_produto"
                        End If
                    Case "P1" 'Produtos no campo primario
                        If _bControlado Then
                            _CodBrown = "COD_MS"
                        ElseIf _bControlMov Then
                            _CodBrown = "COD_PROD"
                        Else
                            _CodBrown = "cod_produto"
                        End If
                    Case "P2"
                        _CodBrown = "COD_PRODUTO"
                    Case "Q"
                        _CodBrown = "NRO_TRANSLOJA"
                    Case "R"
                        _CodBrown = "cod_promocao"
                    Case "S"
                        _CodBrown = "COD_CLASSIFICACAO"
                    Case "T"
                        _CodBrown = "SEQ"
                    Case "T1"
                        _CodBrown = "SEQ"
                    Case "U"
                        _CodBrown = "COD_LINHA_PRODUTO"
                    Case "U1"
                        _CodBrown = "COD_USUARIO_SISTEMA"
                    Case "V"
                        _CodBrown = "IDE"
                    Case "V1"
                        _CodBrown = "NRO_VENDA;DTA_HRA_VENDA;COD_LOJA;"
                    Case "X"
                        _CodBrown = "CFOP"
                    Case "X1"
                        _CodBrown = "LOTE"
                    Case "Z"
                        _CodBrown = "COD_DETALHE"
                    Case "Y"
                        _CodBrown = "NRO_MOVIMENTACAO"
                    Case "W"
                        _CodBrown = "IDE_CFOP"
                End Select
                e.SuppressKeyPress = True
                ' Without ';' there is a single column, and its cell value replaces the column
                ' name. Otherwise each named column's value is appended followed by ';'. For
                ' example, "NRO_VENDA;DTA_HRA_VENDA;COD_LOJA;" becomes "1520;" + the date text +
                ' ";03;".
                iCont = objSTR.Occurs(_CodBrown, ";")
                If iCont = 0 Then
                    Me._CodBrown = Me.DataGrid.CurrentRow.Cells(_CodBrown).Value
                Else
                    ' The column list is kept in _CodBrownX while _CodBrown is rebuilt as values.
                    ' BrowseTable then splits those values at the same ';' positions.
                    _CodBrownX = _CodBrown
                    _CodBrown = String.Empty
                    For i As Integer = 0 To iCont - 1
                        _CodBrown &= Me.DataGrid.CurrentRow.Cells(objSTR.RetString(_CodBrownX, ";", i + 1)).Value & ";"
                    Next
                End If
                ' OK ends ShowDialog in BrowseTable, which then searches objData for these values.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()

            Case Keys.F5
                ' Only kind "P" supports the detail form. The current row's position in the bound
                ' copy is used as a row index into the caller's table, since the copy keeps its
                ' row order.
                If _tpChar = "P" Then
                    ' A new detail form is created for each F5 press and replaces the field, so
                    ' BrowseTable checks this new instance's drPrd after the dialog.
                    _frmDetalhe = New FormDet002
                    _frmDetalhe.drDetalhe = _dtAux.Rows(CType(DataGrid.CurrentRow.DataBoundItem, DataRowView).Row.Table.Rows.IndexOf(CType(DataGrid.CurrentRow.DataBoundItem, DataRowView).Row))
                    ' The caller's row must have a DSC_DETALHE column. A DBNull value shows the
                    ' missing-substance message and leaves the grid open.
                    If _frmDetalhe.drDetalhe IsNot Nothing AndAlso _frmDetalhe.drDetalhe("DSC_DETALHE") IsNot DBNull.Value Then
                        ' This form is hidden while the detail form runs. If the detail form set
                        ' drPrd, this form closes and BrowseTable returns that row; otherwise this
                        ' form reappears for another choice.
                        Me.Visible = False

                        _frmDetalhe.ShowDialog()
                        If _frmDetalhe.drPrd IsNot Nothing Then
                            Me.Close()
                            Exit Sub
                        End If
                        Me.Visible = True

                    Else
                        MessageBox.Show("Substância do Produto Não Cadastrada!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                End If


        End Select

    End Sub


    Private Sub FormbrowsePrd_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub


    ''' <summary>
    ''' Form-level keys by key code: 117 is F6, 118 is F7 and 27 is Escape. Exceptions are shown in
    ''' a message box and the form stays open.
    ''' </summary>
    Private Sub FormbrowsePrd_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Dim frmEstOnl As New FormEstOnl
        Dim bAutorizado As Boolean = False
        Try
            Select Case e.KeyValue
                Case 117 'F6
                    ' F6 opens the online stock form for the current row's COD_PRODUTO, trimmed,
                    ' in kinds P, P1 and J. All three must bind a COD_PRODUTO column.
                    If _tpChar = "P" OrElse _tpChar = "P1" OrElse _tpChar = "J" Then
                        frmEstOnl = New FormEstOnl
                        frmEstOnl._sCodBarra = Trim(Me.DataGrid.Rows(Me.DataGrid.CurrentRow.Index).Cells("COD_PRODUTO").Value)
                        frmEstOnl.ShowDialog(Me)
                    End If
                Case 118 'F7
                    ' F7 runs only for kind P, and only when the company's FLG_FISCAL is "B" and
                    ' an address for the product base is configured.
                    If _tpChar = "P" Then
                        'Primeiro Verificar Base de Produto
                        If drEmpresa("FLG_FISCAL").ToString = "B" AndAlso drEmpresa("NRO_IP").ToString.Trim <> String.Empty Then
                            ' Module 360 is checked only when the first call for module 369
                            ' returns True or the second returns False. Otherwise bAutorizado
                            ' stays False and the user is asked below.
                            If Permissao.Autoriza_Modulo_Funcao(369, sUser, sCodLoja, GenericCommand.GenericConnection, True, "", False) OrElse _
                               Not Permissao.Autoriza_Modulo_Funcao(369, sUser, sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                                bAutorizado = Permissao.Autoriza_Modulo_Funcao(360, sUser, sCodLoja, GenericCommand.GenericConnection, False, "", False)
                            End If
                            If Not bAutorizado Then
                                ' No is the default button. Yes opens the login dialog through
                                ' Autoriza, whose result decides whether the import runs.
                                If MessageBox.Show(Me, "Usuário Não Autorizado a Executar a Função ." & vbCrLf & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                    bAutorizado = Autoriza()
                                End If
                            End If
                            If bAutorizado Then
                                ' The grid is hidden during the import and closed afterwards
                                ' whatever the outcome, with _bEsc set and no row chosen, so
                                ' BrowseTable returns Nothing.
                                Me.Hide()
                                ProdutoBaseSeven()
                                _bEsc = True
                                Me.Close()
                            End If
                        End If
                    End If
                ' Escape at form level only sets the flag. Closing on Escape is done by the grid's
                ' key handler.
                Case 27
                    _bEsc = True


            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormbrowsePrd_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub DataGrid_Sorted(sender As Object, e As EventArgs) Handles DataGrid.Sorted
        Try
            If Me.DataGrid.Columns.IndexOf(DataGrid.Columns("DTA_VENCIMENTO")) >= 0 Then
                If sender.sortedColumn.DataPropertyName = "DTA_VENCIMENTO" Then
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
