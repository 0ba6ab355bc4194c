' Parses one fixed-width text line into a new row of a DataTable, using a second table of field
' coordinates to decide which slice of the line fills which column. Each coordinate row gives a
' field label, a zero-based start, a length, a decimal flag and a count of places. A matching
' label copies its slice into a fixed column of the last row, and numeric fields may then be
' divided by a power of ten. DesenharCorpo runs only when the target table arrives with no
' columns, so callers can pass the same table for every line and collect one row per call. Any
' failure is shown in a message box and returned as False instead of being thrown.
Partial Public Class ProPublicas



    ''' <summary>
    ''' Returns True when every coordinate row was applied. dtCorpo is ByRef and keeps the appended
    ''' row; dtCordenadas is only read and must hold the columns DSC_CAMPO, NUM_INICIO, NUM_TAMANHO,
    ''' FLAG_DECIMAL and QTA_CASAS.
    ''' </summary>
    Public Shared Function AlimentaCorpo(ByVal sLinha As String, ByVal dtCordenadas As DataTable, ByRef dtCorpo As DataTable) As Boolean
        Dim bOK As Boolean
        Dim iDecimal As Integer = 0
        Try
            ' DesenharCorpo is called only while the table has no columns, so later calls reuse
            ' the column set already built and do not rebuild it.
            If dtCorpo.Columns.Count = 0 Then
                DesenharCorpo(dtCorpo)
            End If
            bOK = True
            ' One empty row is appended before any parsing, and every case below writes to the
            ' last row. If an exception occurs later, this row stays in dtCorpo with only the
            ' fields filled so far.
            dtCorpo.Rows.Add()

            ' Coordinate rows are applied in table order. If two rows share a label, the later one
            ' overwrites the column. An empty coordinate table leaves a blank row and still
            ' returns True.
            For i As Integer = 0 To dtCordenadas.Rows.Count - 1
                ' The scale factor is reset for each coordinate row, so powers of ten never carry
                ' over from one field to the next.
                iDecimal = 1
                Dim dr As DataRow = dtCordenadas.Rows(i)

                ' Labels must match exactly, including accents and case. A label with no Case
                ' below is skipped silently.
                Select Case dr.Item("DSC_CAMPO")

                    Case "ALIQUOTA ICMS"

                        ' NUM_INICIO is a zero-based offset into the line. A line shorter than
                        ' start plus length makes Substring throw, which ends the whole parse
                        ' through the Catch.
                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("PER_ICMS") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))
                        ' Scaling applies only when FLAG_DECIMAL is "N" and QTA_CASAS is above
                        ' zero. Otherwise the raw slice text, spaces included, stays in the
                        ' column.
                        If dr.Item("FLAG_DECIMAL") = "N" AndAlso Val(dr.Item("QTA_CASAS")) > 0 Then
                            ' Val skips leading blanks and stops at the first non-numeric
                            ' character. A slice that reads as zero or negative is left as text
                            ' and is not divided.
                            If Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("PER_ICMS")) > 0 Then
                                ' iDecimal becomes 10 raised to QTA_CASAS. Ten or more places
                                ' exceed the Integer range, which raises an overflow and reaches
                                ' the Catch.
                                For iVezes As Integer = 0 To Val(dr.Item("QTA_CASAS")) - 1
                                    iDecimal *= 10
                                Next
                                ' Worked example: slice "001800" with QTA_CASAS 2 gives Val 1800,
                                ' iDecimal 100, and stored value 18.
                                dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("PER_ICMS") = Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("PER_ICMS")) / iDecimal
                            End If
                        End If

                    Case "CÓDIGO FORNECEDOR"

                        ' Code and description fields are copied as raw text with no trimming and
                        ' no numeric conversion.
                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("COD_FABRICANTE") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))

                    Case "CÓDIGO DO PRODUTO"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("COD_PRODUTO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))

                    Case "CÓDIGO PRODUTO FORNECEDOR"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("COD_ALTERNATIVO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))

                    Case "CÓDIGO MOTIVO"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("COD_MOTIVO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))

                    Case "DESCRICAO FORNECEDOR"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("DSC_FANTASIA") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))

                    Case "DESCRIÇÃO DO PRODUTO"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("DSC_PRODUTO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))

                    Case "VALOR DE COMPRA"

                        ' Every monetary, percentage and quantity case below follows the same
                        ' steps as the ICMS rate: copy the slice, then divide by 10 to the
                        ' QTA_CASAS power when flagged.
                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_COMPRA") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))
                        If dr.Item("FLAG_DECIMAL") = "N" AndAlso Val(dr.Item("QTA_CASAS")) > 0 Then
                            If Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_COMPRA")) > 0 Then
                                For iVezes As Integer = 0 To Val(dr.Item("QTA_CASAS")) - 1
                                    iDecimal *= 10
                                Next
                                dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_COMPRA") = Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_COMPRA")) / iDecimal
                            End If
                        End If


                    Case "VALOR DE VENDA"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_VENDA") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))
                        If dr.Item("FLAG_DECIMAL") = "N" AndAlso Val(dr.Item("QTA_CASAS")) > 0 Then
                            If Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_VENDA")) > 0 Then
                                For iVezes As Integer = 0 To Val(dr.Item("QTA_CASAS")) - 1
                                    iDecimal *= 10
                                Next
                                dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_VENDA") = Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_VENDA")) / iDecimal
                            End If
                        End If

                    Case "PERCENTAGEM DE DESCONTO"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("PER_DESCONTO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))
                        If dr.Item("FLAG_DECIMAL") = "N" AndAlso Val(dr.Item("QTA_CASAS")) > 0 Then
                            If Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("PER_DESCONTO")) > 0 Then
                                For iVezes As Integer = 0 To Val(dr.Item("QTA_CASAS")) - 1
                                    iDecimal *= 10
                                Next
                                dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("PER_DESCONTO") = Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("PER_DESCONTO")) / iDecimal
                            End If
                        End If

                    Case "QUANTIDADE PEDIDA"

                        ' Example: "0000150" with QTA_CASAS 3 is stored as 0.15, while the slice
                        ' "0000000" stays as the text "0000000".
                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("QTA_PEDIDO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))
                        If dr.Item("FLAG_DECIMAL") = "N" AndAlso Val(dr.Item("QTA_CASAS")) > 0 Then
                            If Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("QTA_PEDIDO")) > 0 Then
                                For iVezes As Integer = 0 To Val(dr.Item("QTA_CASAS")) - 1
                                    iDecimal *= 10
                                Next
                                dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("QTA_PEDIDO") = Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("QTA_PEDIDO")) / iDecimal
                            End If
                        End If

                    Case "QUANTIDADE RECEBIDO"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("QTA_RECEBIDO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))
                        If dr.Item("FLAG_DECIMAL") = "N" AndAlso Val(dr.Item("QTA_CASAS")) > 0 Then
                            If Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("QTA_RECEBIDO")) > 0 Then
                                For iVezes As Integer = 0 To Val(dr.Item("QTA_CASAS")) - 1
                                    iDecimal *= 10
                                Next
                                dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("QTA_RECEBIDO") = Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("QTA_RECEBIDO")) / iDecimal
                            End If
                        End If

                    Case "SITUAÇÃO TRIBUTÁRIA"

                        ' Tax situation and product type are kept as text, so any leading zeros in
                        ' the slice are preserved.
                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("COD_SITUACAO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))

                    Case "TIPO DE PRODUTO"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("COD_TIPO_PRODUTO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))

                    Case "VALOR DE DESCONTO"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_DESCONTO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))
                        If dr.Item("FLAG_DECIMAL") = "N" AndAlso Val(dr.Item("QTA_CASAS")) > 0 Then
                            If Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_DESCONTO")) > 0 Then
                                For iVezes As Integer = 0 To Val(dr.Item("QTA_CASAS")) - 1
                                    iDecimal *= 10
                                Next
                                dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_DESCONTO") = Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_DESCONTO")) / iDecimal
                            End If
                        End If

                    Case "VALOR ICMS"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_ICMS") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))
                        If dr.Item("FLAG_DECIMAL") = "N" AndAlso Val(dr.Item("QTA_CASAS")) > 0 Then
                            If Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_ICMS")) > 0 Then
                                For iVezes As Integer = 0 To Val(dr.Item("QTA_CASAS")) - 1
                                    iDecimal *= 10
                                Next
                                dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_ICMS") = Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_ICMS")) / iDecimal
                            End If
                        End If

                    Case "VALOR LIQUIDO"

                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_LIQUIDO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))
                        If dr.Item("FLAG_DECIMAL") = "N" AndAlso Val(dr.Item("QTA_CASAS")) > 0 Then
                            If Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_LIQUIDO")) > 0 Then
                                For iVezes As Integer = 0 To Val(dr.Item("QTA_CASAS")) - 1
                                    iDecimal *= 10
                                Next
                                dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_LIQUIDO") = Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_LIQUIDO")) / iDecimal
                            End If
                        End If

                    Case "VALOR BRUTO"

                        ' The last case of the block, again scaled only when the flag, the place
                        ' count and a positive value all allow it.
                        dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_BRUTO") = sLinha.Substring(dr.Item("NUM_INICIO"), dr.Item("NUM_TAMANHO"))
                        If dr.Item("FLAG_DECIMAL") = "N" AndAlso Val(dr.Item("QTA_CASAS")) > 0 Then
                            If Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_BRUTO")) > 0 Then
                                For iVezes As Integer = 0 To Val(dr.Item("QTA_CASAS")) - 1
                                    iDecimal *= 10
                                Next
                                dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_BRUTO") = Val(dtCorpo.Rows(dtCorpo.Rows.Count - 1).Item("VLR_BRUTO")) / iDecimal
                            End If
                        End If

                End Select

                dr = Nothing
            Next

        Catch ex As Exception
            ' Any exception, whether a short line, a missing column, a non-numeric QTA_CASAS or an
            ' overflow, is reported to the user here and never propagates to the caller.
            MessageBox.Show(ex.Message, "Erro AlimentaTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bOK = False
        End Try
        ' Callers must check this result, because a False still leaves the partly filled row in
        ' dtCorpo.
        Return bOK

    End Function

End Class
