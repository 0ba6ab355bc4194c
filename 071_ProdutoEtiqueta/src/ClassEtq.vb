' Turns a product selection into the label screen. Etiqueta reads the products that _strSel picks
' for the current store, joins their codes into one quoted list and opens FormEtq001 with a
' selection built from that list. Callers set _strSel and sResult before calling Etiqueta.
Imports Conexao

''' <summary>
''' Opens the label screen from another screen: with sResult "Selecao" (FormEscolha's answer) it
''' lists the store's products that the selection _strSel picks, with their label data.
''' </summary>
Public Class ClassEtq

    Public _strSel As Almevik.ProPublicas.PadraoSelecao
    Public sResult As String = String.Empty

    Public Sub Etiqueta(ByVal oOwner As IWin32Window)
        Dim dtProd As New DataTable
        Dim oComando As New GenericCommand(ComandoEtq.SelectProduto(_strSel), GenericCommand.GenericConnection)
        Dim sCodigos As String = String.Empty
        Try
            ' Nothing runs unless sResult is exactly "Selecao", even though the command above is
            ' already built.
            If sResult <> "Selecao" Then Exit Sub
            oComando.Parameters.AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
            If New ADOSeven.GenericSql().GenericReadSql(dtProd, oComando, "Produto", Nothing, True) Then
                For Each drProd As DataRow In dtProd.Rows
                    ' Builds a comma-separated list of quoted codes with single quotes doubled;
                    ' for example, codes A1 and O'B give 'A1','O''B'.
                    sCodigos &= If(sCodigos = String.Empty, "", ",") & "'" & drProd("COD_PRODUTO").ToString.Replace("'", "''") & "'"
                Next
            End If
            ' This is also reached when the read reports failure, since sCodigos then stays empty.
            If sCodigos = String.Empty Then
                MessageBox.Show(oOwner, "Não Existe Produto Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Using oForm As New FormEtq001
                oForm._sSelecao = ComandoEtq.SelecaoIndividual(sCodigos, Almevik.ProPublicas.sCodLoja, 2)
                oForm.ShowDialog(oOwner)
            End Using
        Catch ex As Exception
            MessageBox.Show(oOwner, ex.Message, "Erro Etiqueta", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
