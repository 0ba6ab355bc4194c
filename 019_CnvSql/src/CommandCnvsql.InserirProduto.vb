' Builds the text of one T-SQL batch that records a single sale item in TB_ITENS_MOVIMENTACAO,
' without running it. Every argument arrives as Object and is first rewritten in place into SQL
' literal text: DBNull becomes NULL, text gets single quotes with inner quotes doubled, and
' numbers go through LiteralNumerico. The batch first checks that the sale header exists in
' TB_VENDAS. It then inserts the item when no row with the same sale, store, product, IDE_SEQFIS
' and day exists, and otherwise only updates the seller code on that row. Any exception yields an
' empty string instead of SQL, so callers must test for it before executing.
Imports System.Data.SqlClient
Imports Apoio
Imports Auxiliares
Imports Conexao

Partial Public Class CommandCnvsql


    ''' <summary>
    ''' Returns SQL text only, and nothing here opens a connection. Parameters are reused as scratch
    ''' variables, so after the conversion blocks each holds literal text such as NULL, a quoted
    ''' string or a number, not the original value. The prefix picks the conversion: s arguments are
    ''' quoted as text, while d and i arguments go through LiteralNumerico. sDTAHRAVDA and
    ''' dDiaDuracao are also combined to produce the derived exit date.
    ''' </summary>
    Public Shared Function InserirProduto(sNROCNPJ As Object, sNROVDA As Object, sNROCFOP As Object, sCODPRODUTO As Object,
                                  dQTDPEDIDO As Object, dVLRITEM As Object, dVLRDESC As Object, dVLRBASE As Object,
                                  dVLRSUBSTITUICAO As Object, dVLRIPI As Object, dTRIBUTACAO As Object,
                                  sCODTRIBUTACAO As Object, sDSCPRODUTO As Object, sCODUNIDADE As Object,
                                  sCODSITUACAO As Object, dVLRIPIL As Object, dVLRICMS As Object, dVLRMVA As Object,
                                  sCODLOJA As Object, sDTAHRAVDA As Object, sFLGMOVIMENTACAO As Object, iIDESEQFIS As Object,
                                  dQTDESTOQUE As Object, dQTDESTOQUEANTERIOR As Object, sFLGOPERACAO As Object, dVLRPMU As Object,
                                  dQTDEMBALAGEM As Object, sFLGPRIMEIRO As Object, sFLGCONTROLE As Object, dVlrDesc1 As Object,
                                  dVlrDesc2 As Object, dVlrDesc3 As Object, dVlrDescCx As Object, dDiaDuracao As Object,
                                  sStatus As Object, sCodVendedor As Object) As String
        Dim sSQL As String
        ' Both branches of the dDiaDuracao test assign sDTAHRASAI, so this initial object is
        ' always replaced before it is read.
        Dim sDTAHRASAI As Object = New Object
        Try

            ' DBNull.Value becomes the bare keyword NULL, so the column receives SQL NULL rather
            ' than a quoted string. Only DBNull is tested: a Nothing text argument takes the Else
            ' branch, and CStr turns it into an empty string, giving ''.
            If sNROCNPJ Is DBNull.Value Then
                sNROCNPJ = "NULL"
            Else
                ' Doubling each single quote keeps the value inside one SQL string literal, so
                ' ab'c becomes 'ab''c'. The same pattern repeats for every text argument below.
                sNROCNPJ = "'" & Replace(CStr(sNROCNPJ), "'", "''") & "'"
            End If

            If sNROVDA Is DBNull.Value Then
                sNROVDA = "NULL"
            Else
                sNROVDA = "'" & Replace(CStr(sNROVDA), "'", "''") & "'"
            End If


            If sNROCFOP Is DBNull.Value Then
                sNROCFOP = "NULL"
            Else
                sNROCFOP = "'" & Replace(CStr(sNROCFOP), "'", "''") & "'"
            End If

            If sCODPRODUTO Is DBNull.Value Then
                sCODPRODUTO = "NULL"
            Else
                sCODPRODUTO = "'" & Replace(CStr(sCODPRODUTO), "'", "''") & "'"
            End If

            ' Numeric arguments are not quoted; their literal text comes from LiteralNumerico. The
            ' same shape repeats for every d and i argument.
            If dQTDPEDIDO Is DBNull.Value Then
                dQTDPEDIDO = "NULL"
            Else
                dQTDPEDIDO = LiteralNumerico(dQTDPEDIDO)
            End If

            If dVLRITEM Is DBNull.Value Then
                dVLRITEM = "NULL"
            Else
                dVLRITEM = LiteralNumerico(dVLRITEM)
            End If

            If dVLRDESC Is DBNull.Value Then
                dVLRDESC = "NULL"
            Else
                dVLRDESC = LiteralNumerico(dVLRDESC)
            End If

            If dVLRBASE Is DBNull.Value Then
                dVLRBASE = "NULL"
            Else
                dVLRBASE = LiteralNumerico(dVLRBASE)
            End If

            If dVLRSUBSTITUICAO Is DBNull.Value Then
                dVLRSUBSTITUICAO = "NULL"
            Else
                dVLRSUBSTITUICAO = LiteralNumerico(dVLRSUBSTITUICAO)
            End If


            If dVLRIPI Is DBNull.Value Then
                dVLRIPI = "NULL"
            Else
                dVLRIPI = LiteralNumerico(dVLRIPI)
            End If

            If dTRIBUTACAO Is DBNull.Value Then
                dTRIBUTACAO = "NULL"
            Else
                dTRIBUTACAO = LiteralNumerico(dTRIBUTACAO)
            End If

            If sCODTRIBUTACAO Is DBNull.Value Then
                sCODTRIBUTACAO = "NULL"
            Else
                sCODTRIBUTACAO = "'" & Replace(CStr(sCODTRIBUTACAO), "'", "''") & "'"
            End If

            If sDSCPRODUTO Is DBNull.Value Then
                sDSCPRODUTO = "NULL"
            Else
                sDSCPRODUTO = "'" & Replace(CStr(sDSCPRODUTO), "'", "''") & "'"
            End If

            If sCODUNIDADE Is DBNull.Value Then
                sCODUNIDADE = "NULL"
            Else
                sCODUNIDADE = "'" & Replace(CStr(sCODUNIDADE), "'", "''") & "'"
            End If

            If sCODSITUACAO Is DBNull.Value Then
                sCODSITUACAO = "NULL"
            Else
                sCODSITUACAO = "'" & Replace(CStr(sCODSITUACAO), "'", "''") & "'"
            End If

            If dVLRIPIL Is DBNull.Value Then
                dVLRIPIL = "NULL"
            Else
                dVLRIPIL = LiteralNumerico(dVLRIPIL)
            End If

            If dVLRICMS Is DBNull.Value Then
                dVLRICMS = "NULL"
            Else
                dVLRICMS = LiteralNumerico(dVLRICMS)
            End If

            If dVLRMVA Is DBNull.Value Then
                dVLRMVA = "NULL"
            Else
                dVLRMVA = LiteralNumerico(dVLRMVA)
            End If

            If sCODLOJA Is DBNull.Value Then
                sCODLOJA = "NULL"
            Else
                sCODLOJA = "'" & Replace(CStr(sCODLOJA), "'", "''") & "'"
            End If

            ' The WHERE clauses compare this value with CONVERT(VARCHAR, ..., 112), which yields
            ' eight digits for year, month and day with no separators. Rows only match when this
            ' string carries the date in that same form.
            If sDTAHRAVDA Is DBNull.Value Then
                sDTAHRAVDA = "NULL"
            Else
                sDTAHRAVDA = "'" & Replace(CStr(sDTAHRAVDA), "'", "''") & "'"
            End If

            If sFLGMOVIMENTACAO Is DBNull.Value Then
                sFLGMOVIMENTACAO = "NULL"
            Else
                sFLGMOVIMENTACAO = "'" & Replace(CStr(sFLGMOVIMENTACAO), "'", "''") & "'"
            End If

            ' iIDESEQFIS is part of the key that decides between INSERT and UPDATE, together with
            ' the sale number, store, product and day.
            If iIDESEQFIS Is DBNull.Value Then
                iIDESEQFIS = "NULL"
            Else
                iIDESEQFIS = LiteralNumerico(iIDESEQFIS)
            End If

            If dQTDESTOQUE Is DBNull.Value Then
                dQTDESTOQUE = "NULL"
            Else
                dQTDESTOQUE = LiteralNumerico(dQTDESTOQUE)
            End If

            If dQTDESTOQUEANTERIOR Is DBNull.Value Then
                dQTDESTOQUEANTERIOR = "NULL"
            Else
                dQTDESTOQUEANTERIOR = LiteralNumerico(dQTDESTOQUEANTERIOR)
            End If

            If sFLGOPERACAO Is DBNull.Value Then
                sFLGOPERACAO = "NULL"
            Else
                sFLGOPERACAO = "'" & Replace(CStr(sFLGOPERACAO), "'", "''") & "'"
            End If

            If dVLRPMU Is DBNull.Value Then
                dVLRPMU = "NULL"
            Else
                dVLRPMU = LiteralNumerico(dVLRPMU)
            End If

            If dQTDEMBALAGEM Is DBNull.Value Then
                dQTDEMBALAGEM = "NULL"
            Else
                dQTDEMBALAGEM = LiteralNumerico(dQTDEMBALAGEM)
            End If

            If sFLGPRIMEIRO Is DBNull.Value Then
                sFLGPRIMEIRO = "NULL"
            Else
                sFLGPRIMEIRO = "'" & Replace(CStr(sFLGPRIMEIRO), "'", "''") & "'"
            End If

            If sFLGCONTROLE Is DBNull.Value Then
                sFLGCONTROLE = "NULL"
            Else
                sFLGCONTROLE = "'" & Replace(CStr(sFLGCONTROLE), "'", "''") & "'"
            End If

            If dVlrDesc1 Is DBNull.Value Then
                dVlrDesc1 = "NULL"
            Else
                dVlrDesc1 = LiteralNumerico(dVlrDesc1)
            End If

            If dVlrDesc2 Is DBNull.Value Then
                dVlrDesc2 = "NULL"
            Else
                dVlrDesc2 = LiteralNumerico(dVlrDesc2)
            End If

            If dVlrDesc3 Is DBNull.Value Then
                dVlrDesc3 = "NULL"
            Else
                dVlrDesc3 = LiteralNumerico(dVlrDesc3)
            End If

            If dVlrDescCx Is DBNull.Value Then
                dVlrDescCx = "NULL"
            Else
                dVlrDescCx = LiteralNumerico(dVlrDescCx)
            End If

            ' No duration means no exit date: sDTAHRASAI is set to DBNull so the following block
            ' turns it into NULL.
            If dDiaDuracao Is DBNull.Value Then
                sDTAHRASAI = DBNull.Value
                dDiaDuracao = "NULL"
            Else
                ' By now sDTAHRAVDA already holds its quoted form, so the quotes are stripped
                ' before _oData.SToD parses it. This block depends on running after the sDTAHRAVDA
                ' conversion above. For a duration of 30, the exit date is 30 days after the
                ' parsed sale date, formatted by _oData.DToST with False as its second argument.
                Dim dt As DateTime = _oData.SToD(sDTAHRAVDA.ToString.Replace("'", ""))
                ' AddDays takes a Double, so a fractional duration also moves the time of day.
                ' dDiaDuracao is turned into its SQL number only after the date is worked out.
                sDTAHRASAI = _oData.DToST(dt.AddDays(dDiaDuracao), False)
                dDiaDuracao = LiteralNumerico(dDiaDuracao)
            End If

            ' The exit date is converted here, after the duration block, because only that block
            ' decides whether it exists.
            If sDTAHRASAI Is DBNull.Value Then
                sDTAHRASAI = "NULL"
            Else
                ' The DToST output is wrapped in single quotes directly, without the quote
                ' doubling used for the other text arguments.
                sDTAHRASAI = "'" & sDTAHRASAI & "'"
            End If

            If sStatus Is DBNull.Value Then
                sStatus = "NULL"
            Else
                sStatus = "'" & Replace(CStr(sStatus), "'", "''") & "'"
            End If

            ' sCodVendedor is used only in the UPDATE branch. The INSERT column list has no
            ' COD_VENDEDOR, so a new item row gets its seller code only when the same item is sent
            ' again.
            If sCodVendedor Is DBNull.Value Then
                sCodVendedor = "NULL"
            Else
                sCodVendedor = "'" & Replace(CStr(sCodVendedor), "'", "''") & "'"
            End If


            ' Outer guard: when no TB_VENDAS row matches the store, the day of DTA_HRA_VENDA and
            ' the sale number, the whole batch does nothing and raises no error.
            sSQL = " IF EXISTS(SELECT NRO_VENDA FROM TB_VENDAS " &
              " WHERE COD_LOJA = " & sCODLOJA &
              " AND " &
              " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = " & sDTAHRAVDA &
              " AND " &
              " NRO_VENDA = " & sNROVDA & ") " & vbNewLine &
              " BEGIN " & vbNewLine

            ' The inner test uses the sale number as NRO_MOVIMENTACAO. The same five conditions
            ' reappear in the UPDATE's WHERE, so any change to this key must be made in both
            ' places.
            sSQL &=
              " IF NOT EXISTS (SELECT TOP 1 COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO " &
              " WHERE " &
              " NRO_MOVIMENTACAO = " & sNROVDA &
              " AND " &
              " COD_LOJA = " & sCODLOJA &
              " AND " &
              " COD_PRODUTO = " & sCODPRODUTO &
              " AND " &
              " IDE_SEQFIS = " & iIDESEQFIS &
              " AND " &
              " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = " & sDTAHRAVDA & ") " & vbNewLine &
              " BEGIN " & vbNewLine



            ' Columns and values are matched by position, 37 on each side, so adding or moving a
            ' column means editing both lists in the same order. For instance, dVLRIPIL lands in
            ' VLR_LIQUIDO, dTRIBUTACAO in PER_TRIBUTACAO and sDTAHRASAI in DTA_DURACAO.
            ' DTA_ULT_ALTERACAO takes GETDATE(), the database server's clock, rather than a value
            ' from the caller.
            sSQL &=
                " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbNewLine &
                " NRO_CGCPF, " & vbNewLine &
                " NRO_MOVIMENTACAO, " & vbNewLine &
                " NRO_CFOP, " & vbNewLine &
                " COD_PRODUTO, " & vbNewLine &
                " QTD_PEDIDO, " & vbNewLine &
                " VLR_ITEM, " & vbNewLine &
                " VLR_DESC_TOTAL, " & vbNewLine &
                " VLR_BASE, " & vbNewLine &
                " VLR_SUBSTITUICAO, " & vbNewLine &
                " VLR_IPI, " & vbNewLine &
                " PER_TRIBUTACAO, " & vbNewLine &
                " COD_TRIBUTACAO, " & vbNewLine &
                " DSC_PRODUTO, " & vbNewLine &
                " COD_UNIDADE, " & vbNewLine &
                " COD_SITUACAO, " & vbNewLine &
                " VLR_LIQUIDO, " & vbNewLine &
                " VLR_ICMS, " & vbNewLine &
                " VLR_MVA, " & vbNewLine &
                " COD_LOJA, " & vbNewLine &
                " DTA_MOVIMENTACAO, " & vbNewLine &
                " FLG_MOVIMENTACAO, " & vbNewLine &
                " IDE_SEQFIS, " & vbNewLine &
                " QTD_ESTOQUE, " & vbNewLine &
                " QTD_ESTOQUE_ANTERIOR, " & vbNewLine &
                " FLG_OPERACAO, " & vbNewLine &
                " VLR_PMU, " & vbNewLine &
                " QTD_EMBALAGEM, " & vbNewLine &
                " DTA_ULT_ALTERACAO, " & vbNewLine &
                " FLG_PRIMEIRO, " & vbNewLine &
                " FLG_CONTROLE, " & vbNewLine &
                " VLR_DESC_1, " & vbNewLine &
                " VLR_DESC_2, " & vbNewLine &
                " VLR_DESC_3, " & vbNewLine &
                " VLR_DESC_CAIXA, " & vbNewLine &
                " DIA_DURACAO, " & vbNewLine &
                " DTA_DURACAO, " & vbNewLine &
                " STS_ITEM_MOVIMENTACAO) " & vbNewLine &
                " VALUES ( " & vbNewLine &
                sNROCNPJ & ", " & vbNewLine &
                sNROVDA & ", " & vbNewLine &
                sNROCFOP & ", " & vbNewLine &
                sCODPRODUTO & ", " & vbNewLine &
                dQTDPEDIDO & ", " & vbNewLine &
                dVLRITEM & ", " & vbNewLine &
                dVLRDESC & ", " & vbNewLine &
                dVLRBASE & ", " & vbNewLine &
                dVLRSUBSTITUICAO & ", " & vbNewLine &
                dVLRIPI & ", " & vbNewLine &
                dTRIBUTACAO & ", " & vbNewLine &
                sCODTRIBUTACAO & ", " & vbNewLine &
                sDSCPRODUTO & ", " & vbNewLine &
                sCODUNIDADE & ", " & vbNewLine &
                sCODSITUACAO & ", " & vbNewLine &
                dVLRIPIL & ", " & vbNewLine &
                dVLRICMS & ", " & vbNewLine &
                dVLRMVA & ", " & vbNewLine &
                sCODLOJA & ", " & vbNewLine &
                sDTAHRAVDA & ", " & vbNewLine &
                sFLGMOVIMENTACAO & ", " & vbNewLine &
                iIDESEQFIS & ", " & vbNewLine &
                dQTDESTOQUE & ", " & vbNewLine &
                dQTDESTOQUEANTERIOR & ", " & vbNewLine &
                sFLGOPERACAO & ", " & vbNewLine &
                dVLRPMU & ", " & vbNewLine &
                dQTDEMBALAGEM & ", " & vbNewLine &
                " GETDATE(), " & vbNewLine &
                sFLGPRIMEIRO & ", " & vbNewLine &
                sFLGCONTROLE & ", " & vbNewLine &
                dVlrDesc1 & ", " & vbNewLine &
                dVlrDesc2 & ", " & vbNewLine &
                dVlrDesc3 & ", " & vbNewLine &
                dVlrDescCx & ", " & vbNewLine &
                dDiaDuracao & "," & vbNewLine &
                sDTAHRASAI & ", " & vbNewLine &
                sStatus & ") " & vbNewLine

            ' Closes the inner BEGIN; the ELSE branch runs when the item row already exists.
            sSQL &= " END " & vbNewLine &
            "ELSE " & vbNewLine &
            " BEGIN " & vbNewLine

            ' Only COD_VENDEDOR changes on an existing row, so quantities, values and stock fields
            ' keep what the first insert stored.
            sSQL &= " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbNewLine &
                    " COD_VENDEDOR = " &
                    sCodVendedor & vbNewLine &
                    " WHERE " &
                    " NRO_MOVIMENTACAO = " & sNROVDA &
                    " AND " &
                    " COD_LOJA = " & sCODLOJA &
                    " AND " &
                    " COD_PRODUTO = " & sCODPRODUTO &
                    " AND " &
                    " IDE_SEQFIS = " & iIDESEQFIS &
                    " AND " &
                    " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = " & sDTAHRAVDA & vbNewLine

            ' The first END closes the ELSE block and the second closes the outer IF EXISTS block.
            ' BEGIN and END must stay balanced or the batch will not parse.
            sSQL &= " END " & vbNewLine &
                    " END " & vbNewLine

        Catch ex As Exception
            ' Exceptions raised by any conversion step land here too. The partly built SQL is
            ' discarded and an empty string is returned in its place.
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function


End Class
