' Lets the user pick a supplier from a grid and builds SQL Server command text for that supplier's
' products, stores and groups. The selected row index `_iRow` drives `AdicionaFornecedor` and
' `AlimentaDados`, so a valid row must be chosen before either is called. Most helpers only return
' T-SQL batches as strings for the caller to run. `CadastraGrupo` executes its updates through
' `_oAdo`, and `AlimentaDeletado` first reads store codes and then delegates the delete text to
' `CommandPreco`. `_oComando` is shared and is reset to empty after use, and the export folder
' `_sPasta` is worked out once and then kept.
Imports System.IO
Imports Produto_Etiqueta
Imports Conexao
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormPre001
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base disposal sits in Finally, so it still runs if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.FornecedorDataGridView = New System.Windows.Forms.DataGridView()
        Me.MsgTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.FornecedorDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FornecedorDataGridView
        '
        Me.FornecedorDataGridView.AllowUserToAddRows = False
        Me.FornecedorDataGridView.AllowUserToDeleteRows = False
        Me.FornecedorDataGridView.AllowUserToResizeColumns = False
        Me.FornecedorDataGridView.AllowUserToResizeRows = False
        Me.FornecedorDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FornecedorDataGridView.ColumnHeadersVisible = False
        Me.FornecedorDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.FornecedorDataGridView.Location = New System.Drawing.Point(6, 6)
        Me.FornecedorDataGridView.Name = "FornecedorDataGridView"
        Me.FornecedorDataGridView.RowHeadersVisible = False
        Me.FornecedorDataGridView.Size = New System.Drawing.Size(232, 250)
        Me.FornecedorDataGridView.TabIndex = 0
        '
        'MsgTimer
        '
        Me.MsgTimer.Interval = 1000
        '
        'FormPre001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(245, 262)
        Me.ControlBox = False
        Me.Controls.Add(Me.FornecedorDataGridView)
        Me.KeyPreview = True
        Me.Name = "FormPre001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selecionar Fornecedor"
        CType(Me.FornecedorDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The grid rows supply the columns read by name elsewhere: `CODIGO`, `DSC_CAMINHO`,
    ''' `DSC_ARQUIVO`, the FTP host, user and password, and `FLG_PASSIVE`.
    ''' </summary>
    Friend WithEvents FornecedorDataGridView As DataGridView
    Friend WithEvents MsgTimer As Timer

#Region "Variaveis"
    ''' <summary>
    ''' This single command object is shared by `AlimentaDeletado` and `CadastraGrupo`; each one
    ''' clears its `CommandText` when finished.
    ''' </summary>
    Dim _oComando As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql
    Private _dtFor As New DataTable
    Dim _strFtp As New Util.DadosFtp
    Dim _oUtil As New Util
    ''' <summary>
    ''' The export folder is empty until `AlimentaDados` first sets it, and later calls keep the
    ''' existing value.
    ''' </summary>
    Dim _sPasta As New String("")
    Dim _sTempo As New String("")
    Dim _sCodPromo As New String("")
    Dim _sTime As New String("")
    Dim _sTipo As New String("")
    Dim _sFixa As New String("")
    Dim _Aux As New String("")
    ''' <summary>
    ''' A value of -1 means no supplier row is selected; every grid lookup here indexes
    ''' `Rows(_iRow)` directly.
    ''' </summary>
    Dim _iRow As Integer = -1
    Dim _oMsg As New Auxiliares.FrmShowAlert

    Private _dtCorpo As New DataTable
    Private _dtCabecalho As New DataTable
    Private _dtRodape As New DataTable
    Private _dtTabela As New DataTable
    Private _dtProdutos As New DataTable

    Private _oDados As New Util.Server

    Private _frmLoja As New Almevik.FormLoja
    Private _oMessage As New Auxiliares.SMessages
    Private _oData As New Auxiliares.Data
    Private _bRenvotra As Boolean = False
    Private oEtiq As New ClassEtq

    Private _strRel As New Almevik.ProPublicas.PadraoSelecao
#End Region

    ''' <summary>
    ''' Doubles each apostrophe so the value can sit inside a quoted SQL literal, for example
    ''' O'Brien becomes O''Brien; Nothing and DBNull become an empty string.
    ''' </summary>
    Private Function SqlTexto(oValor As Object) As String
        Return Convert.ToString(oValor).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Copies only the column names, so the new columns get the default String type and no data. An
    ''' exception, such as a duplicate name, is swallowed and stops the loop, leaving the columns
    ''' already added in place.
    ''' </summary>
    Private Sub AdicionaColunas(dtOrigem As DataTable, ByRef dtDestino As DataTable)

        Try
            For i As Integer = 0 To dtOrigem.Columns.Count - 1
                dtDestino.Columns.Add(dtOrigem.Columns(i).ColumnName)
            Next 'Cria Colunas
        Catch ex As Exception
        End Try
    End Sub

#Region "Add Fornecedor Plastico"
    ''' <summary>
    ''' Returns one guarded insert per store, so re-running the batch does not duplicate a
    ''' product/supplier/store link. With no stores in the list it returns an empty string, and any
    ''' exception, such as `_iRow` being -1, also yields an empty string.
    ''' </summary>
    Private Function AdicionaFornecedor(sCodProduto As String) As String

        Dim sCmd As String
        Try
            sCmd = String.Empty

            ' In multi-store mode, each code in the store form's list gets its own IF NOT EXISTS
            ' block; otherwise only the current `sCodLoja` is used.
            If bMultiloja Then
                For j As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                    sCmd &= " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_FORNECEDOR " & _
                        " WHERE " & _
                        " COD_PRODUTO = '" & SqlTexto(sCodProduto) & "' AND " & _
                        " COD_FABRICANTE = '" & SqlTexto(FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value) & "' AND " & _
                        " COD_LOJA = '" & SqlTexto(_frmLoja.arrCodLojas(j)) & "') " & vbNewLine & _
                        " BEGIN " & vbNewLine
                    ' New links are written with status 'A' and the server's current time.
                    sCmd &= " INSERT INTO TB_PRODUTO_FORNECEDOR( " & vbNewLine & _
                        " COD_PRODUTO, " & vbNewLine & _
                        " COD_FABRICANTE, " & vbNewLine & _
                        " STATUS_PROFAB, " & vbNewLine & _
                        " COD_LOJA, " & vbNewLine & _
                        " DTA_ULT_ALTERACAO) " & vbNewLine & _
                        " VALUES( " & vbNewLine & _
                        "'" & SqlTexto(sCodProduto) & "', " & vbNewLine & _
                        "'" & SqlTexto(FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value) & "', " & vbNewLine & _
                        "'A', " & vbNewLine & _
                        "'" & SqlTexto(_frmLoja.arrCodLojas(j)) & "', " & vbNewLine & _
                        " GETDATE() ) " & vbNewLine
                    sCmd &= " END " & vbNewLine
                Next
            Else
                sCmd &= " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_FORNECEDOR " & _
                    " WHERE " & _
                    " COD_PRODUTO = '" & SqlTexto(sCodProduto) & "' AND " & _
                    " COD_FABRICANTE = '" & SqlTexto(FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value) & "' AND " & _
                    " COD_LOJA = '" & SqlTexto(sCodLoja) & "') " & vbNewLine & _
                    " BEGIN " & vbNewLine
                sCmd &= " INSERT INTO TB_PRODUTO_FORNECEDOR( " & vbNewLine & _
                    " COD_PRODUTO, " & vbNewLine & _
                    " COD_FABRICANTE, " & vbNewLine & _
                    " STATUS_PROFAB, " & vbNewLine & _
                    " COD_LOJA, " & vbNewLine & _
                    " DTA_ULT_ALTERACAO) " & vbNewLine & _
                    " VALUES( " & vbNewLine & _
                    "'" & SqlTexto(sCodProduto) & "', " & vbNewLine & _
                    "'" & SqlTexto(FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value) & "', " & vbNewLine & _
                    "'A', " & vbNewLine & _
                    "'" & SqlTexto(sCodLoja) & "', " & vbNewLine & _
                    " GETDATE() ) " & vbNewLine
                sCmd &= " END " & vbNewLine
            End If

        Catch ex As Exception
            sCmd = String.Empty
        End Try
        Return sCmd
    End Function
#End Region

    ''' <summary>
    ''' Writes content into a fixed-column text line, padding or splicing as needed. Example with
    ''' `iInicio`=5, `iFinal`=8, `iTamanho`=4: a 2-char line gets 5-1-2 = 2 spaces, so the content
    ''' begins at position 5; a 10-char line keeps chars 1-4 and 9-10 and puts the content between
    ''' them.
    ''' </summary>
    Private Sub AdicionaLinha(iInicio As Integer, iFinal As Integer, iTamanho As Integer, sConteudo As String, ByRef sLinha As String)
        Dim iResto As Integer = 0

        Try
            If sLinha.Length = iInicio Then 'Tamanho Exato
                sLinha &= objSTR.PadL(sConteudo, iTamanho, " "c)
            ElseIf sLinha.Length < iInicio Then 'tamanho menor, complementa com espaço
                iResto = iInicio - 1 - sLinha.Length
                sLinha &= objSTR.PadL("", iResto, " "c) & objSTR.PadL(sConteudo, iTamanho, " "c)
            ElseIf sLinha.Length >= iInicio AndAlso sLinha.Length >= iFinal Then 'maior ou igual
                sLinha = Mid(sLinha, 1, iInicio - 1) & objSTR.PadL(sConteudo, iTamanho, " "c) & Mid(sLinha, iFinal + 1, sLinha.Length - iFinal)
            ElseIf sLinha.Length >= iInicio AndAlso sLinha.Length < iFinal Then 'tmanho menor que o final complementa com blanks
                iResto = iFinal + 1 - sLinha.Length
                sLinha &= objSTR.PadL("", iResto, " "c)
                sLinha = Mid(sLinha, 1, iInicio - 1) & objSTR.PadL(sConteudo, iTamanho, " "c) & Mid(sLinha, iFinal + 1, sLinha.Length - iFinal)
            End If
        Catch ex As Exception
            ' Wraps the error so the caller sees which routine failed.
            Throw New Exception("Erro AdicionaLinha" & vbNewLine & ex.Message)
        End Try
    End Sub

#Region "Add Fornecedor Plastico"
    ''' <summary>
    ''' Builds two steps that must run in this order. First it makes sure the description exists in
    ''' `TB_PRODUTO_DETALHE`. Then it points the product's single relation row at that description,
    ''' inserting the row if absent or updating it otherwise. An exception yields an empty string.
    ''' </summary>
    Private Function AdicionaSubstancia(sCodProduto As String, sDscSubstancia As String) As String

        Dim sCmd As String
        Try
            ' Descriptions longer than 100 characters are passed through `objSTR.PadL` with width
            ' 100 and trimmed before use.
            If sDscSubstancia.Length > 100 Then sDscSubstancia = objSTR.PadL(sDscSubstancia, 100, " "c).Trim

            ' Apostrophes are removed rather than doubled in the description. The same stripped
            ' text is used in every lookup, so the existence check, the insert and the later TOP 1
            ' lookups all match.
            sCmd = " IF NOT EXISTS(SELECT COD_DETALHE FROM TB_PRODUTO_DETALHE WHERE DSC_DETALHE = '" & sDscSubstancia.Trim.Replace("'", "") & "')" & vbNewLine &
                " BEGIN " & vbNewLine &
                "		INSERT INTO TB_PRODUTO_DETALHE(" & vbNewLine &
                "					COD_DETALHE," & vbNewLine &
                "					DSC_DETALHE," & vbNewLine &
                "					STATUS_DETALHE," & vbNewLine &
                "					DSC_OBS1," & vbNewLine &
                "					DTA_ULT_ALTERACAO)" & vbNewLine &
                "					VALUES( " & vbNewLine &
                "					(SELECT ISNULL(MAX(CAST(CAST(COD_DETALHE AS FLOAT) AS BIGINT)),0) + 1 FROM TB_PRODUTO_DETALHE WHERE ISNUMERIC(COD_DETALHE) = 1 AND LEN(COD_DETALHE) < 10)," & vbNewLine &
                "					'" & sDscSubstancia.Trim.Replace("'", "") & "'," & vbNewLine &
                "					'A'," & vbNewLine &
                "					NULL," & vbNewLine &
                "					GETDATE())" & vbNewLine &
                " END" & vbNewLine

            sCmd &= " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_RELACIONA WHERE COD_PRODUTO = '" & SqlTexto(sCodProduto) & "' )" & vbNewLine &
                " BEGIN " & vbNewLine &
                "		INSERT INTO TB_PRODUTO_RELACIONA (" & vbNewLine &
                "							COD_PRODUTO," & vbNewLine &
                "							COD_DETALHE," & vbNewLine &
                "							DTA_ULT_ALTERACAO)" & vbNewLine &
                "							VALUES( " & vbNewLine &
                "							'" & SqlTexto(sCodProduto) & "'," & vbNewLine &
                "							(SELECT TOP 1 COD_DETALHE FROM TB_PRODUTO_DETALHE WHERE DSC_DETALHE = '" & sDscSubstancia.Trim.Replace("'", "") & "')," & vbNewLine &
                "							GETDATE())" & vbNewLine &
                " END" & vbNewLine &
                " ELSE " & vbNewLine &
                " BEGIN " & vbNewLine &
                "		UPDATE TB_PRODUTO_RELACIONA SET " & vbNewLine &
                "			COD_DETALHE = (SELECT TOP 1 COD_DETALHE FROM TB_PRODUTO_DETALHE WHERE DSC_DETALHE = '" & sDscSubstancia.Trim.Replace("'", "") & "')" & vbNewLine &
                "		WHERE " & vbNewLine &
                "			COD_PRODUTO = '" & SqlTexto(sCodProduto) & "' " & vbNewLine &
                " END" & vbNewLine

        Catch ex As Exception
            sCmd = String.Empty
        End Try
        Return sCmd
    End Function
#End Region

#Region "AlimentaDados"

    ''' <summary>
    ''' Copies the selected row's FTP host, file name, password, user and passive flag into
    ''' `_strFtp`, then settles the local folder.
    ''' </summary>
    Private Function AlimentaDados(sChar As String) As Boolean
        Try
            With _strFtp
                .sHost = FornecedorDataGridView.Rows(_iRow).Cells("DSC_ARQUIVO_FTP").Value
                .sNomeArq = FornecedorDataGridView.Rows(_iRow).Cells("DSC_ARQUIVO").Value
                .sPassword = FornecedorDataGridView.Rows(_iRow).Cells("PWD_ARQUIVO_FTP").Value
                .sUsuario = FornecedorDataGridView.Rows(_iRow).Cells("DSC_USUARIO").Value
                .sPassive = FornecedorDataGridView.Rows(_iRow).Cells("FLG_PASSIVE").Value
            End With
            Select Case sChar
                Case "M"
                    ' For "M" and "P", the folder is computed only while `_sPasta` is empty. It
                    ' comes from the directory part of `DSC_CAMINHO`, or else from the current
                    ' directory plus `Promocao` or `Preco`.
                    If _sPasta = String.Empty Then
                        If FornecedorDataGridView.Rows(_iRow).Cells("DSC_CAMINHO").Value <> String.Empty Then
                            _sPasta = Path.GetDirectoryName(FornecedorDataGridView.Rows(_iRow).Cells("DSC_CAMINHO").Value)
                            objAUX.AjeitaPath(_sPasta, "\")
                        Else
                            _sPasta = CurDir() & "\Promocao\"
                        End If
                    End If
                Case "P"
                    If _sPasta = String.Empty Then
                        If FornecedorDataGridView.Rows(_iRow).Cells("DSC_CAMINHO").Value <> String.Empty Then
                            _sPasta = Path.GetDirectoryName(FornecedorDataGridView.Rows(_iRow).Cells("DSC_CAMINHO").Value)
                            objAUX.AjeitaPath(_sPasta, "\")
                        Else
                            _sPasta = CurDir() & "\Preco\"
                        End If
                    End If
            End Select

            ' Creates the folder on first use so later file writes have a destination.
            If Not System.IO.Directory.Exists(_sPasta) Then
                System.IO.Directory.CreateDirectory(_sPasta)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaDados", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
#End Region


    ''' <summary>
    ''' Returns delete text for every store linked to the promotion in `_sCodPromo`. The result is
    ''' empty when the read fails, finds no rows, or throws; in the throwing case the error is also
    ''' shown to the user.
    ''' </summary>
    Private Function AlimentaDeletado() As String

        Dim sTmp As String = String.Empty
        Dim _dtLoja As New DataTable
        Dim arrLojas As New List(Of String)

        Try
            _oComando.CommandText = "SELECT COD_LOJA FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = '" & SqlTexto(_sCodPromo) & "' "
            If _oAdo.GenericReadSql(_dtLoja, _oComando, "PromoLoja", Nothing, True) Then
                If _dtLoja.Rows.Count > 0 Then
                    For i = 0 To _dtLoja.Rows.Count - 1
                        arrLojas.Add(_dtLoja.Rows(i)!COD_LOJA.ToString)
                    Next
                    sTmp = CommandPreco.DeletePromoLoja(arrLojas, _sCodPromo)
                End If
            End If
            ' Clears the shared command so the next user of `_oComando` starts from empty text.
            _oComando.CommandText = String.Empty
        Catch ex As Exception
            sTmp = String.Empty
            MessageBox.Show(Me, ex.Message, "Erro AlimentaDeletado", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
        Return sTmp

    End Function

    ''' <summary>
    ''' Sets each product's group from rows holding `COD_GRUPO_PRODUTO` and `COD_PRODUTO`,
    ''' accumulating UPDATE statements and sending them in chunks while a "please wait" alert shows
    ''' progress.
    ''' </summary>
    Private Sub CadastraGrupo(dtGrupo As DataTable)

        Try
            _oComando.CommandText = String.Empty

            ' Any alert still open is closed before a fresh one is shown.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde"
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            _oMsg.Show()

            For i As Integer = 0 To dtGrupo.Rows.Count - 1
                ' The counter shown is the zero-based row index.
                _oMsg.lblMSG.Text = "Atualizando Grupo " & i & " ... "
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                With dtGrupo.Rows(i)
                    _oComando.CommandText &= " UPDATE TB_PRODUTO_BASICO SET " & vbNewLine &
                                    " COD_GRUPO_PRODUTO = '" & SqlTexto(.Item("COD_GRUPO_PRODUTO")).Trim & "', " & vbNewLine &
                                    " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                    " WHERE " & vbNewLine &
                                    " COD_PRODUTO = '" & SqlTexto(.Item("COD_PRODUTO")).Trim & "' " & vbNewLine
                End With
                ' The first flush happens at `i`=500, so it carries rows 0 through 500 (501
                ' updates), and later flushes carry 500 each. If an execution fails, the text is
                ' not cleared and keeps growing into the next chunk.
                If i > 0 AndAlso i Mod 500 = 0 Then
                    If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then _oComando.CommandText = String.Empty
                End If
            Next

            ' Sends whatever remains after the last full chunk; an empty table sends nothing.
            If _oComando.CommandText <> String.Empty AndAlso _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then _oComando.CommandText = String.Empty

            Exit Sub
        Catch ex As Exception
            ' Failures are re-thrown with the routine name prefixed, so the caller must handle
            ' them.
            Throw New Exception("CadastraGrupo - " & vbNewLine & ex.Message)
        Finally

            ' The alert is closed whether the updates succeeded or threw.
            Auxiliares.Auxiliar.FechaShow(_oMsg)

        End Try
    End Sub

End Class
