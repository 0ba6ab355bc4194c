' Holds program-wide shared state (current user, store code, decimal-place counts, exchange
' folders) and helpers that build or convert tabular and text data. AdicionaProd merges ABC-curve
' data into a product table keyed by product code. Arredondar uses the shared iCasasVlr and
' iCasasQtd counts to round either a quantity times value total or a value divided by quantity.
' AddInTxt appends key=value lines to a text buffer. AlimentaCabecalho cuts one fixed-width text
' line into a new header row, using a table of field positions.
Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters.Binary
Imports Conexao
Imports Auxiliares
Imports System.Data.OleDb
Imports ZenreRa
Partial Public Class ProPublicas

#Region " Publicas "
    Public Shared sUser As String = New String(String.Empty)
    Public Shared sDscUser As String = New String(String.Empty)
    Public Shared sFuncao As String = "XXXXX"
    Public Shared sCodLoja As String = String.Empty
    Public Shared sWin As String

    Public Shared sSys As String
    Public Shared bMultiloja As Boolean = False
    Public Shared _bPaf As Boolean = False
    ''' <summary>
    ''' Built once from the working directory when the class is first used, so a later change of
    ''' current directory does not move this path.
    ''' </summary>
    Public Shared sPathArq As String = CurDir() & "\Restore\"

    ''' <summary>
    ''' Read by Arredondar: iCasasVlr sets the places for the value (and for the divisor on the
    ''' division path), iCasasQtd sets the places for a division result.
    ''' </summary>
    Public Shared iCasasQtd As Integer = 2
    Public Shared iCasasVlr As Integer = 2

    Public Shared DadosServer As New Util.Server
    Public Shared sPathEnv As String = "C:\SSCOMUN\PROD\REQ\"
    Public Shared sPathRes As String = "C:\SSCOMUN\PROD\RESP\"
    Public Shared sPathPend As String = "C:\SSCOMUN\PROD\PEND\"

    Public Shared sTextoADD As String
    Public Shared sSecao As String = "Geral"
    Public Shared dtLoja As New DataTable
    Public Shared sFoxHandle As String = String.Empty
    Public Shared sLogFile As String
#End Region

    ''' <summary>
    ''' cstSepEnv is an instance field, so each new instance starts with the pipe separator,
    ''' whatever the shared state holds.
    ''' </summary>
    Public Sub New()
        cstSepEnv = "|"
    End Sub


    Private GC As New GenericCommand
    Private oADOSeven As New ADOSeven.GenericSql
    Private oData As New Data
    Private oAdo As New ADOSeven.GenericSql
    Private oFile As New SFiles
    Private oMsg As New FrmShowAlert

    Public sFunc As String
    Public sFileSeq As String
    Public sFileReq As String
    Public sFileResp As String
    Public sfileComu As String

    ''' <summary>
    ''' Single-character operation codes, compared as Char values.
    ''' </summary>
    Public Const cCancelamento_Nfe As Char = "C"c
    Public Const cDevolucao As Char = "D"c
    Public Const cInutilizacaoo_Nfe As Char = "I"c
    Public Const cTransferencia As Char = "T"c
    Public Const cRemessa As Char = "R"c

    Public Const QtdRelat As Integer = 11
    ''' <summary>
    ''' Return messages; every one except the success constant is readable text that can be shown to
    ''' the operator.
    ''' </summary>
    Public Const cstretOk As String = "" 'OK
    Public Const cstretFncInexistente As String = "Funcao Inexistente" 'Funcao Inexistente
    Public Const cstretSqlDesconect As String = "Sem Conexao com Base de Dados" 'Fechamento no sql
    Public Const cstretAbandonar As String = "Finalizado Pelo Operador" 'Operador Encerrou
    Public Const cstretErrodoSistema As String = "Erro no Sistema" 'Fechamento no Erro do Sistema

    Public cstSepEnv As Object
    ''' <summary>
    ''' Placed between the key and the content by AddInTxt.
    ''' </summary>
    Private Const cstSepCampo As String = "="

    ''' <summary>
    ''' Inserts or updates one product row, matched only on COD_PRODUTO (COD_LOJA is not compared),
    ''' and the first match wins. A matched row keeps its store and product line; only the curve
    ''' pairs given as non-empty are overwritten. Example: a call with ("123", curva Q "A", rank
    ''' "5", empty curva V) on an existing row "123" sets CURVA_ABCQ=A and CURVA_RANKQ=5 and leaves
    ''' CURVA_ABCV/RANKV as they were.
    ''' </summary>
    Private Shared Sub AdicionaProd(ByRef dtProd As DataTable, ByVal sCodProd As String, ByVal sCodLoja As String, ByVal sCurvaQ As String, ByVal sRankQ As String, ByVal sCurvaV As String, ByVal sRankV As String, _
                               ByVal sLinha As String)
        Dim i As Integer = -1
        Dim lEncontrou As Boolean = False

        Try
            ' A table with no columns is replaced by a new one, which is why dtProd is ByRef: the
            ' caller's variable then points at the new table.
            If dtProd.Columns.Count = 0 Then
                dtProd = New DataTable
                dtProd.Columns.Add("COD_LOJA")
                dtProd.Columns.Add("COD_PRODUTO")
                dtProd.Columns.Add("CURVA_ABCQ")
                dtProd.Columns.Add("CURVA_ABCV")
                dtProd.Columns.Add("CURVA_RANKQ")
                dtProd.Columns.Add("CURVA_RANKV")
                dtProd.Columns.Add("COD_LINHA_PRODUTO")
            End If


            If dtProd.Rows.Count > 0 Then
                For C As Integer = 0 To dtProd.Rows.Count - 1
                    If dtProd.Rows(C)("COD_PRODUTO") = sCodProd Then
                        lEncontrou = True
                        i = C
                        Exit For
                    End If
                Next
                If Not lEncontrou Then
                    dtProd.Rows.Add()
                    i = dtProd.Rows.Count - 1
                    dtProd.Rows(i)("COD_LOJA") = sCodLoja
                    dtProd.Rows(i)("COD_PRODUTO") = sCodProd
                    dtProd.Rows(i)("COD_LINHA_PRODUTO") = sLinha
                End If
                ' Rank is written only together with its curve, so an empty curve leaves both
                ' curve and rank untouched even if a rank is passed.
                If sCurvaQ <> String.Empty Then
                    dtProd.Rows(i)("CURVA_ABCQ") = sCurvaQ
                    dtProd.Rows(i)("CURVA_RANKQ") = sRankQ
                End If
                If sCurvaV <> String.Empty Then
                    dtProd.Rows(i)("CURVA_ABCV") = sCurvaV
                    dtProd.Rows(i)("CURVA_RANKV") = sRankV
                End If
            Else
                ' An empty table gets the same new-row steps as the not-found case above.
                dtProd.Rows.Add()
                i = dtProd.Rows.Count - 1
                dtProd.Rows(i)("COD_LOJA") = sCodLoja
                dtProd.Rows(i)("COD_PRODUTO") = sCodProd
                dtProd.Rows(i)("COD_LINHA_PRODUTO") = sLinha

                If sCurvaQ <> String.Empty Then
                    dtProd.Rows(i)("CURVA_ABCQ") = sCurvaQ
                    dtProd.Rows(i)("CURVA_RANKQ") = sRankQ
                End If
                If sCurvaV <> String.Empty Then
                    dtProd.Rows(i)("CURVA_ABCV") = sCurvaV
                    dtProd.Rows(i)("CURVA_RANKV") = sRankV
                End If
            End If
        Catch ex As Exception
            ' Rethrown with only the original message, prefixed by the method name.
            Throw New Exception("Erro AdicionaProd" & vbNewLine & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' With sFuncao "V" it returns quantity times value at 2 places; with any other code it returns
    ''' value divided by quantity at iCasasQtd places. Forcing ("S") uses Math.Round, which on
    ''' Decimal rounds midpoints to even: if dValor is 1.25 after formatting, quantity 2.5 gives
    ''' 3.125, which rounds to 3.12. Without forcing the result comes from FormatDec, with its last
    ''' argument True unless sArredondar is "S".
    ''' </summary>
    Public Shared Function Arredondar(ByVal sFuncao As String, ByVal dValor As Decimal, ByVal dQtdOuValor As Decimal, Optional ByVal sArredondar As String = "N", Optional ByVal cForcaArredondamento As Char = "N"c) As Decimal
        Arredondar = 0

        If cForcaArredondamento = "S" Then
            sArredondar = "S"
        End If

        'Primeiro arredonda o valor
        dValor = publicas.objAUX.FormatDec(dValor, iCasasVlr, True)

        'Depois a quantidade
        If sFuncao = "V" Then
            If cForcaArredondamento = "S" Then
                Arredondar = Math.Round(dQtdOuValor * dValor, 2)
            Else
                Arredondar = publicas.objAUX.FormatDec(dQtdOuValor * dValor, 2, sArredondar <> "S")
            End If
        Else
            ' The divisor is formatted before dividing; a quantity of zero makes the Decimal
            ' division throw, and nothing here catches it.
            dQtdOuValor = publicas.objAUX.FormatDec(dQtdOuValor, iCasasVlr, True)
            If cForcaArredondamento = "S" Then
                Arredondar = Math.Round(dValor / dQtdOuValor, iCasasQtd)
            Else
                Arredondar = Convert.ToDecimal(publicas.objAUX.FormatDec(dValor / dQtdOuValor, iCasasQtd, sArredondar <> "S"))
            End If
        End If
    End Function


#Region "Adicioa Valores As Tabelas"

    ''' <summary>
    ''' The key comes from the enum member name, with underscores turned into hyphens and every "tp"
    ''' removed. Example: a member tpCod_Barra with content "789" appends "Cod-Barra=789" plus a
    ''' newline. Nothing content and the "?" placeholder are skipped, but an empty string still adds
    ''' a line.
    ''' </summary>
    Public Sub AddInTxt(ByRef sText As String, ByVal eProduto As ProdutoEnum, ByVal sConteudo As String)
        If sConteudo Is Nothing = False AndAlso sConteudo <> "?" Then
            sText += eProduto.ToString().Replace("_", "-").Replace("tp", "") & cstSepCampo & sConteudo & vbNewLine
        End If
    End Sub

    ''' <summary>
    ''' Each call adds exactly one row. Every row of dtCordenadas names a field (DSC_CAMPO), a start
    ''' offset (NUM_INICIO) and a length (NUM_TAMANHO), and the matching slice of sLinha is stored
    ''' in that header column. DSC_CAMPO texts not listed are ignored. It returns True on success;
    ''' on any error it shows a message box and returns False, and the row added so far stays in the
    ''' table.
    ''' </summary>
    Public Shared Function AlimentaCabecalho(ByVal sLinha As String, _
                                        ByVal dtCordenadas As DataTable, _
                                        ByRef dtCabecalho As DataTable) As Boolean

        Dim iDecimal As Integer = Nothing
        Dim sConteudo As String = String.Empty

        Try
            ' When the table has no columns yet, DesenharCabecalho is called first so the column
            ' names used below exist.
            If dtCabecalho.Columns.Count = 0 Then
                DesenharCabecalho(dtCabecalho)
            End If
            AlimentaCabecalho = True

            'EXISTE UM CODIGO PRODUTO POR LINHA
            dtCabecalho.Rows.Add()
            For iLinha As Integer = 0 To dtCordenadas.Rows.Count - 1
                sConteudo = String.Empty
                Dim sCampo As String = String.Empty
                ' Reset for each coordinate row so one field's scaling factor is not carried into
                ' the next field.
                iDecimal = 1

                With dtCordenadas.Rows(iLinha)
                    Select Case .Item("DSC_CAMPO")
                        Case "DATA EMISSÃO"
                            ' Substring throws when the line is shorter than start plus length;
                            ' the Catch below turns that into a False result.
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("DTA_EMISSAO") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "HORA EMISSÃO"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("HRA_EMISSAO") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "CNPJ CLIENTE"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("CNPJ_CPF") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "CÓDIGO PEDIDO FORNECEDOR"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("COD_PEDIDO_FORNECEDOR") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "CÓDIGO CLIENTE FORNECEDOR"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("COD_INTERNO") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "CÓDIGO PEDIDO CLIENTE"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("NRO_PEDIDO") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "DATA PROCESSAMENTO"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("DTA_PROCESSAMENTO") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "HORA PROCESSAMENTO"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("HRA_PROCESSAMENTO") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "CÓDIGO DO CLIENTE"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("COD_CLIENTE") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "CÓDIGO DO FORNECEDOR"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("COD_FABRICANTE") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "CNPJ FORNECEDOR"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("CNPJCPF") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "UF"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("COD_UF") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "NÚMERO DA NOTA"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("NRO_NOTA") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "SERIE DA NOTA"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("NRO_SERIE") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "MODELO DA NOTA"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("NRO_MODELO") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                        Case "BASE ICMS SUBSTITUICAO"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("VLR_BASE_SUBSTITUICAO") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                            ' FLAG_DECIMAL "N" marks an implied decimal point: the raw digits are
                            ' divided by 10 to the power QTA_CASAS. Example: "000012345" with
                            ' QTA_CASAS 2 gives Val 12345 / 100 = 123.45. A zero or non-numeric
                            ' slice is left as the raw text.
                            If .Item("FLAG_DECIMAL") = "N" Then
                                If Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("VLR_BASE_SUBSTITUICAO")) > 0 Then
                                    For iCont As Integer = 0 To Val(.Item("QTA_CASAS")) - 1
                                        iDecimal = iDecimal * 10
                                    Next
                                    dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("VLR_BASE_SUBSTITUICAO") = Val(dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("VLR_BASE_SUBSTITUICAO")) / iDecimal
                                End If
                            End If
                        Case "BASE DE ICMS"
                            dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("VLR_BASE") = sLinha.Substring(.Item("NUM_INICIO"), .Item("NUM_TAMANHO"))
                            ' Same implied-decimal scaling as the substitution base, applied to
                            ' VLR_BASE.
                            If .Item("FLAG_DECIMAL") = "N" Then
                                If Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("VLR_BASE")) > 0 Then
                                    For iCont As Integer = 0 To Val(.Item("QTA_CASAS")) - 1
                                        iDecimal = iDecimal * 10
                                    Next
                                    dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("VLR_BASE") = Val(dtCabecalho.Rows(dtCabecalho.Rows.Count - 1).Item("VLR_BASE")) / iDecimal
                                End If
                            End If
                    End Select
                End With
            Next

        Catch ex As Exception
            ' Errors go to a modal dialog rather than to the caller, so this method needs a UI
            ' thread able to show it.
            MessageBox.Show(ex.Message, "Erro AlimentaTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
            AlimentaCabecalho = False
        End Try
    End Function

#End Region

End Class
