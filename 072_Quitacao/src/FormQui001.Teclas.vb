' Keyboard handlers for FormQui001's product and sale grids, each mapping a key to one of the
' form's other routines. On the product grid the space bar calls MarcaProduto. On the sale grid,
' Alt+E calls VoltaTitulo, Alt+P calls Parcela, Alt+F1 calls ParcelaSel, and plain F1 opens a
' payment dialog filled from the current sale row. Each handler catches its own exceptions and
' shows them in a message box, so no key press raises an error further. The file also declares
' vlrStruct.
Imports System.Data.OleDb
Imports Almevik
Imports TorneRia
Imports Microsoft.Reporting.WinForms
Imports Conexao.ConexaoBD
Imports Auxiliares

Partial Public Class FormQui001
    Inherits System.Windows.Forms.Form

    Private Sub produtoDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles produtoDataGridView.KeyDown
        Try
            Select Case e.KeyValue
                ' Key value 32 is the space bar; every other key falls through with no action.
                Case 32
                    Me.MarcaProduto()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro produtoDataGridView_KeyDown", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub vendaDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles vendaDataGridView.KeyDown
        Try
            Select Case e.KeyCode
                ' ModifierKeys must equal Alt exactly, so Alt pressed together with Ctrl or Shift
                ' does nothing here or in the F1 and P cases.
                Case Keys.E
                    'Exclui Nota desfaz quitação
                    If Control.ModifierKeys = Keys.Alt Then
                        Me.VoltaTitulo()
                    End If
                Case Keys.F1
                    ' With no rows F1 does nothing at all; otherwise Alt+F1 goes to ParcelaSel and
                    ' plain F1 to the payment dialog.
                    If (vendaDataGridView.RowCount > 0) Then
                        'Codigo para pagamento dos parceiros
                        If Control.ModifierKeys = Keys.Alt Then
                            Me.ParcelaSel()
                        Else
                            Dim n As Integer = Me.vendaDataGridView.CurrentRow.Index
                            If n >= 0 Then
                                ' A payment form left from a previous F1 is disposed before the
                                ' new one is created, so the field holds one instance at a time.
                                If Me.frmPagto IsNot Nothing Then
                                    Me.frmPagto.Dispose()
                                End If
                                Me.frmPagto = New FormPagto
                                With Me.vendaDataGridView.Rows(n)
                                    ' Cells are read by name from the current row: coluna1
                                    ' supplies the sale number, and coluna4 supplies the sale
                                    ' date/time, which passes through oData.CToST before being
                                    ' stored.
                                    Me.frmPagto.oDados.sCodCliente = .Cells("COD_CLIENTE").Value.ToString()
                                    Me.frmPagto.oDados.sCodConsumidor = .Cells("COD_CONSUMIDOR").Value.ToString()
                                    Me.frmPagto.oDados.sCodLoja = .Cells("COD_LOJA").Value.ToString()
                                    Me.frmPagto.oDados.sNroVenda = .Cells("coluna1").Value.ToString()
                                    Me.frmPagto.oDados.sDtaHraVenda = Me.oData.CToST(CStr(.Cells("coluna4").Value))
                                End With
                                ' Modal, so the handler waits here until the payment dialog
                                ' closes.
                                Me.frmPagto.ShowDialog(Me)
                            End If
                        End If
                    End If
                Case Keys.P
                    If Control.ModifierKeys = Keys.Alt Then
                        Me.Parcela(sender)
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro vendaDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' Twelve Decimal amounts, each zero until set; because this is a structure, assigning it to
    ''' another variable copies every field.
    ''' </summary>
    Public Structure vlrStruct
        Dim dAcresc As Decimal
        Dim dAcrescPc As Decimal
        Dim dAcrescCalc As Decimal
        Dim dCompra As Decimal
        Dim dDesc As Decimal
        Dim dDescPc As Decimal
        Dim dEncargo As Decimal
        Dim dPagamento As Decimal
        Dim dSaldo As Decimal
        Dim dTotal As Decimal
        Dim dDevolucao As Decimal
        Dim dPrazo As Decimal
    End Structure
End Class
