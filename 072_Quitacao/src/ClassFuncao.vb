' Shared helpers for sales and consumer data. AtualizaDepLabel runs a parameterized query and
' returns a dependent label through a ByRef argument. AtualizaVenda only appends sale and item
' update SQL to a command that the caller owns and executes later. VerificaVenda returns SQL text
' that yields a pending row when a sale does not exist yet. Failures are rethrown with the method
' name prefixed.
Imports System.Data.SqlClient
Imports Conexao.GenericCommand
Imports Auxiliares.Funcoes
Imports System

Public Class ClassFuncao

    Public Shared Function AtualizaDepLabel(ByRef NomeConsumidor As String, codCliente As String, codConsumidor As String) As Boolean

        Dim sCmd As String = String.Empty
        Dim oComando As New Conexao.GenericCommand
        Dim oTabela As New DataTable
        Dim sqlGeneric As New Conexao.ADOSeven.GenericSql

        Try

            ' Cleared first so the caller gets an empty string when no row is read or an error is
            ' thrown.
            NomeConsumidor = String.Empty

            sCmd = TorneRia.ComandoTxt.Nome_Dependente

            oComando.CommandText = sCmd
            oComando.Parameters.Clear()
            oComando.Parameters.AddWithValue("@codConsumidor", codConsumidor)
            oComando.Parameters.AddWithValue("@codcliente", codCliente)
            oComando.Connection = GenericConnection

            If sqlGeneric.GenericReadSql(oTabela, oComando, "DEPENDENTE") Then

                ' Only the first row is used, formatted as code, " - ", then name; for example,
                ' code 7 gives "7 - " followed by the name.
                NomeConsumidor = oTabela.Rows(0).Item("COD_DEPENDENTE") & " - " & oTabela.Rows(0).Item("NOME_CONSUMIDOR")
                Return True
            Else
                Return False
            End If

        Catch ex As Exception

            Throw New Exception("Erro AtualizaDepLabel" & vbCrLf & ex.Message)

        End Try

    End Function

    Public Shared Function AtualizaVenda(nroVenda As String, dtaHraVenda As Date, codLoja As String, statusVenda As String, sDevol As String, ByRef oComando As Conexao.GenericCommand) As Boolean

        Dim oData As New Auxiliares.Data
        Dim sCmd As String = String.Empty

        Try

            sCmd = String.Empty

            sCmd = TorneRia.ComandoTxt.Atualiza_Vendas(statusVenda, nroVenda, codLoja, oData.DToST(dtaHraVenda, False), sDevol)

            sCmd += TorneRia.ComandoTxt.Atualiza_Itens(statusVenda, nroVenda, codLoja, oData.DToST(dtaHraVenda, False))

            ' Appends instead of replacing, so several sales can be batched into one command text;
            ' nothing runs here.
            oComando.CommandText += sCmd

            Return True

        Catch ex As Exception

            Throw New Exception("Erro AtualizaVenda" & vbCrLf & ex.Message)

        End Try

    End Function
    Public Shared Function VerificaVenda(sNroVda As String, sCodLoja As String, sDtaVda As String) As String

        Dim sCmd As String

        ' Single quotes are doubled because these values are concatenated directly into SQL string
        ' literals.
        sNroVda = Replace(sNroVda, "'", "''")
        sCodLoja = Replace(sCodLoja, "'", "''")
        sDtaVda = Replace(sDtaVda, "'", "''")

        ' Produces one row with STATUS 'N' only when no sale matches all three keys; an existing
        ' sale yields no result set.
        sCmd = " IF NOT EXISTS (SELECT NRO_VENDA FROM TB_VENDAS  
 WHERE  
 NRO_VENDA = '" & sNroVda & "' AND  
 COD_LOJA = '" & sCodLoja & "' AND  
 DTA_HRA_VENDA = '" & sDtaVda & "') 
 BEGIN	 
 		SELECT '" & sNroVda & "' AS NRO_VENDA,  
 			   '" & sCodLoja & "' AS COD_LOJA,  
 			   '" & sDtaVda & "' AS DTA_HRA_VENDA,  
 			   'N' AS STATUS 
 END 
"

        Return sCmd

    End Function
End Class
