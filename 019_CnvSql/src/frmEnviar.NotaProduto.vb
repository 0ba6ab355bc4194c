' Copies data into the SQL database for the frmEnviar form: via-aplicação codes read from a DBF
' division table are inserted or updated one by one, and TB_NOTA_PRODUTO lines not yet present are
' copied into TB_ITENS_MOVIMENTACAO in one set-based statement. The form-level oComando and
' _sqlAdapter are shared by these methods, so each method rewrites CommandText and, where it uses
' them, the parameters before every call. Sair stops the background thSql thread and can close the
' form, and the KeyDown handler maps function keys to the Sair and Enviar buttons.
Imports Almevik
Imports System.Data.SqlClient

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

#Region "Declaração Variáveis"

#End Region

#Region "TRANSFERÊNCIA DIRETA DO DBF PARA O SQL"

    ''' <summary>
    ''' Upserts each row of the cd_tpinj division table into the SQL table, keyed by the trimmed
    ''' tp_tab code. It returns the result of the last executed write, False when the table has no
    ''' rows, and False on any error outside the per-row handler.
    ''' </summary>
    Private Function ViaInjetavel() As Boolean
        Dim oTabEquivalencia As New DataTable
        Dim oTabOrigem As New DataTable
        Try

            MostrarNatela("Via Injetavel", 0, 0)

            ' Each returned row supplies tp_tab as the code and ds_tab as the description.
            oTabEquivalencia = ClassDbf.BuscaTabdiv("cd_tpinj", String.Empty)

            oComando.CommandText = String.Empty

            ' The per-row Catch blocks can decrement i, so the Next step lands on the same row
            ' again and retries it.
            For i As Integer = 0 To oTabEquivalencia.Rows.Count - 1
                MostrarNatela("Via Injetavel", oTabEquivalencia.Rows.Count - 1, i)
                Try

                    oTabOrigem = New DataTable
                    oComando.CommandText = StringConexao.SelectViaAplicacao()
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODVIAAPLICACAO", Trim(oTabEquivalencia.Rows(i)("tp_tab")))
                    End With
                    ' A failed read and a read that returns no rows both lead to the insert path;
                    ' only an existing row selects the update.
                    If _sqlAdapter.GenericReadSql(oTabOrigem, oComando, "ViaInjetavel", Nothing, True) AndAlso oTabOrigem.Rows.Count > 0 Then
                        oComando.CommandText = StringConexao.ViaAplicacaoUpdate()
                    Else
                        oComando.CommandText = StringConexao.ViaAplicacaoInsert()
                    End If

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODVIAAPLICACAO", Trim(oTabEquivalencia.Rows(i)("tp_tab")))
                        .AddWithValue("@DSCVIAAPLICACAO", Trim(oTabEquivalencia.Rows(i)("ds_tab")))
                        ' The change date is the company's DTA_FATURAMENTO value, not the current
                        ' clock.
                        .AddWithValue("@DTAULTALTERACAO", Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))
                    End With

                    ' Assigned on every row, so a later success replaces an earlier failure in the
                    ' returned value.
                    ViaInjetavel = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch ex As SqlException

                    Select Case ex.Number
                        ' Number -1 shows the connection-drop message held in _sMsgQueda, then the
                        ' same code is retried.
                        Case -1
                            Mensagem("VIA - APLICACAO INJETAVEIS -->" & vbCrLf & "Cod_Tb_Via_Aplicacao = " & Trim(oTabEquivalencia.Rows(i)("tp_tab")) & vbCrLf & _
                            "Mensagem : " & vbCrLf & _sMsgQueda & vbCrLf, True)
                            i = i - 1
                        ' Numbers 0 and -2 try to reconnect; if that fails the function ends at
                        ' once, returning whatever the last row set.
                        Case 0, -2
                            If Conectar("VIA - APLICACAO") = False Then
                                Exit Function
                            End If
                            i = i - 1
                        ' 2627 is SQL Server's unique-key violation; the row is skipped silently
                        ' and the loop moves on.
                        Case 2627
                        Case Else
                            Mensagem("VIA - APLICACAO INJETAVEIS -->" & vbCrLf & "Cod_Tb_Via_Aplicacao = " & Trim(oTabEquivalencia.Rows(i)("tp_tab")) & vbCrLf & _
                                   "Mensagem : " & vbCrLf & ex.Message & vbCrLf & "Numero: " & ex.Number, False)
                    End Select

                Catch ex As Exception

                    Mensagem("VIA - APLICACAO INJETAVEIS -->" & vbCrLf & "Cod_Tb_Via_Aplicacao = " & Trim(oTabEquivalencia.Rows(i)("tp_tab")) & vbCrLf & _
                     "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
                End Try
            Next i

        Catch ex As Exception
            Mensagem("ERRO VIA - APLICACAO INJETAVEIS -->" & vbCrLf & _
                    "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
            ' Reached only for errors outside the per-row handler, such as failing to read the DBF
            ' table.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Disables the exit button, stops thSql if it is running and, when bSair is True, closes the
    ''' form; with False it only stops the thread.
    ''' </summary>
    Private Sub Sair(ByVal bSair As Boolean)
        Try

            If btnSair.Enabled Then
                btnSair.Enabled = False
            End If

            Try
                ' Abort is followed by Join(1000), so the caller waits at most one second for the
                ' thread to end before continuing.
                If thSql.IsAlive Then
                    thSql.Abort()
                    thSql.Join(1000)
                End If
            Catch ex2 As Threading.ThreadAbortException

            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Erro Sair thread", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End Try


            If bSair Then
                Close()
            End If
        Catch ex1 As Threading.ThreadAbortException

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub frmTransferencia_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' KeyValue 120 is F9 (exit) and 123 is F12 (send); other keys are ignored.
            Select Case e.KeyValue
                Case 120 'F9
                    btnSair_Click(sender, New EventArgs)
                Case 123 'Chamar tela de Enviar
                    btnEnviar_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message,
                "Erro frmTransferencia_KeyDown", MessageBoxButtons.OK,
                MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies invoice product lines into movement items, returning the result of the final insert
    ''' or False after showing any exception.
    ''' </summary>
    Private Function TB_NOTA_PRODUTO() As Boolean
        Dim oTab As New DataTable
        Try

            ' The NOT EXISTS test matches on CNPJ, note number, CFOP, product and date, so lines
            ' already copied are left out, and SEQ numbers each note's lines from 1.
            oComando.CommandText = " SELECT  " & _
                " NRO_CNPJ, " & _
                " NRO_NOTA, " & _
                " NRO_CFOP, " & _
                " COD_PRODUTO, " & _
                " QTD_PEDIDO, " & _
                " VLR_PRODUTO, " & _
                " VLR_DESC, " & _
                " VLR_BASE, " & _
                " VLR_IPI, " & _
                " TRIBUTACAO, " & _
                " DSC_PRODUTO, " & _
                " COD_UNIDADE, " & _
                " COD_SITUACAO, " & _
                " VLR_LIQUIDO, " & _
                " VLR_ICMS, " & _
                " COD_LOJA, " & _
                " COD_TRIBUTACAO, " & _
                " DTA_HRA_NOTA, " & _
                " ISNULL(VLR_MVA,0) AS VLR_MVA, " & _
                " 'N', " & _
                " ROW_NUMBER() OVER (PARTITION BY NRO_NOTA ORDER BY NRO_NOTA) AS SEQ " & _
                " FROM TB_NOTA_PRODUTO " & _
                " WHERE " & _
                " NOT EXISTS (SELECT NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO WHERE  " & _
                " NRO_CGCPF = TB_NOTA_PRODUTO.NRO_CNPJ AND " & _
                " NRO_MOVIMENTACAO = TB_NOTA_PRODUTO.NRO_NOTA AND " & _
                " NRO_CFOP = TB_NOTA_PRODUTO.NRO_CFOP AND " & _
                " COD_PRODUTO = TB_NOTA_PRODUTO.COD_PRODUTO AND " & _
                " DTA_MOVIMENTACAO = TB_NOTA_PRODUTO.DTA_HRA_NOTA) " & _
                " ORDER BY NRO_NOTA"

            If _sqlAdapter.GenericReadSql(oTab, oComando, "", Nothing, True) Then
                ' Count is converted to Boolean, so any non-zero row count enters the block.
                If oTab.Rows.Count Then

                    For Each oLin As DataRow In oTab.Rows
                        oComando.CommandText = " INSERT INTO TB_ITENS_MOVIMENTACAO(  NRO_CGCPF,  NRO_MOVIMENTACAO,  NRO_CFOP, " & _
                            " COD_PRODUTO,  QTD_PEDIDO,  VLR_ITEM,  VLR_DESC_TOTAL,  VLR_BASE,  VLR_IPI,  PER_TRIBUTACAO,  DSC_PRODUTO, " & _
                            " COD_UNIDADE,  COD_SITUACAO,  VLR_LIQUIDO,  VLR_ICMS,  COD_LOJA,  COD_TRIBUTACAO,  DTA_MOVIMENTACAO," & vbTab & _
                            "  VLR_MVA,  FLG_MOVIMENTACAO,  IDE_SEQFIS ) " & _
                            " VALUES ( " & "  NRO_CNPJ,  NRO_NOTA,  NRO_CFOP,  COD_PRODUTO,  QTD_PEDIDO,  VLR_PRODUTO,  VLR_DESC, " & _
                            " VLR_BASE,  VLR_IPI,  TRIBUTACAO,  DSC_PRODUTO,  COD_UNIDADE,  COD_SITUACAO,  VLR_LIQUIDO,  VLR_ICMS,  COD_LOJA, " & _
                            " COD_TRIBUTACAO,  DTA_HRA_NOTA,  VLR_MVA, 'N', " & oLin("SEQ") & ") "
                    Next
                End If
            End If

            ' Performs the copy as one INSERT ... SELECT, with SEQ filling IDE_SEQFIS and
            ' FLG_MOVIMENTACAO fixed to 'N'. For example, a note with three pending lines gets
            ' IDE_SEQFIS 1, 2 and 3. Because of the NOT EXISTS filter, running it again inserts
            ' only lines still missing.
            oComando.CommandText = " INSERT INTO TB_ITENS_MOVIMENTACAO(  NRO_CGCPF,  NRO_MOVIMENTACAO,  NRO_CFOP, " & _
                    " COD_PRODUTO,  QTD_PEDIDO,  VLR_ITEM,  VLR_DESC_TOTAL,  VLR_BASE,  VLR_IPI,  PER_TRIBUTACAO,  DSC_PRODUTO, " & _
                    " COD_UNIDADE,  COD_SITUACAO,  VLR_LIQUIDO,  VLR_ICMS,  COD_LOJA,  COD_TRIBUTACAO,  DTA_MOVIMENTACAO," & vbTab & _
                    "  VLR_MVA,  FLG_MOVIMENTACAO,  IDE_SEQFIS) " & _
                    " ((SELECT  " & " NRO_CNPJ,  NRO_NOTA,  NRO_CFOP,  COD_PRODUTO,  QTD_PEDIDO,  VLR_PRODUTO,  VLR_DESC, " & _
                    " VLR_BASE,  VLR_IPI,  TRIBUTACAO,  DSC_PRODUTO,  COD_UNIDADE,  COD_SITUACAO,  VLR_LIQUIDO,  VLR_ICMS, " & _
                    " COD_LOJA,  COD_TRIBUTACAO,  DTA_HRA_NOTA,  VLR_MVA,  'N',  ROW_NUMBER() OVER (PARTITION BY NRO_NOTA ORDER BY NRO_NOTA) AS SEQ " & _
                    " FROM TB_NOTA_PRODUTO  WHERE  NOT EXISTS (SELECT NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO WHERE  " & _
                    " NRO_CGCPF = TB_NOTA_PRODUTO.NRO_CNPJ AND  NRO_MOVIMENTACAO = TB_NOTA_PRODUTO.NRO_NOTA AND " & _
                    " NRO_CFOP = TB_NOTA_PRODUTO.NRO_CFOP AND  COD_PRODUTO = TB_NOTA_PRODUTO.COD_PRODUTO AND " & _
                    " DTA_MOVIMENTACAO = TB_NOTA_PRODUTO.DTA_HRA_NOTA))) "


            Return _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)
        Catch ex As Exception
            ' Sets the return value to False before showing the error, so the caller sees a
            ' failure.
            TB_NOTA_PRODUTO = False
            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

#End Region

End Class
