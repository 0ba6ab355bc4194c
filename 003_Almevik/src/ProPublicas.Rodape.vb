' Parses fixed-width text lines into DataTable rows and runs a few single-value database lookups.
' AlimentaRodape and AlimentaTabela each add one row per call to a table the caller owns. They
' fill that row by walking a coordinate table whose rows carry DSC_CAMPO, NUM_INICIO and
' NUM_TAMANHO, and for AlimentaRodape also FLAG_DECIMAL and QTA_CASAS. AtualizaPromocao reads a
' product's promotions that are still running and joins the strings that
' StringConexao.AtualizaPromoProd builds for each promotion and store. BuscaCodMunic and
' BuscaCodUf first prepare a connection through VerDadosInicial, then return a code from the first
' matching row, or an empty string.
Imports Auxiliares.Auxiliar

Partial Public Class ProPublicas

    ''' <summary>
    ''' Appends one row to dtRodape on each call and fills it from sLinha, led by each row of
    ''' dtCordenadas. Coordinate rows whose DSC_CAMPO matches no case are ignored, so the coordinate
    ''' table may describe other fields too. Returns True unless an exception is caught; in that
    ''' case a message box is shown, False is returned, and the partly filled row stays in the
    ''' table.
    ''' </summary>
    Public Shared Function AlimentaRodape(ByVal sLinha As String, ByVal dtCordenadas As DataTable, ByRef dtRodape As DataTable) As Boolean
        Dim iDivisor As Integer = 0
        Dim i As Integer
        Dim iCasa As Integer
        Try
            ' Columns are built only when the table has none, so a caller can pass the same table
            ' for many lines; DesenharRodape must create every column the cases below write to.
            If dtRodape.Columns.Count = 0 Then
                DesenharRodape(dtRodape)
            End If
            ' Set before any work so that every path that doesn't throw returns True; the Catch
            ' block turns it into False.
            AlimentaRodape = True
            ' Every write below targets Rows.Count - 1, which is the row just added, so each input
            ' line produces exactly one footer row.
            dtRodape.Rows.Add()
            For i = 0 To dtCordenadas.Rows.Count - 1 Step 1
                ' Reset for each coordinate row so that scaling one field doesn't carry its power
                ' of ten into the next field.
                iDivisor = 1
                With dtCordenadas.Rows(i)
                    Select Case .Item("DSC_CAMPO")
                        Case "TOTAL ITENS PEDIDO"
                            ' NUM_INICIO is used as Substring's zero-based start. If start plus
                            ' length runs past the end of sLinha, Substring throws, and the whole
                            ' call returns False. The raw text is stored first and is replaced
                            ' only if the scaling below applies.
                            dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_ITENS_PEDIDO") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                            ' FLAG_DECIMAL "N" marks an implied-decimal number, and the divisor
                            ' becomes 10 to the power QTA_CASAS. Example: text "0001250" with
                            ' QTA_CASAS 2 makes the loop run for iCasa 0 and 1, so iDivisor is
                            ' 100, Val gives 1250 and 12.5 is stored. Text whose Val is zero or
                            ' negative keeps its raw form.
                            If .Item("FLAG_DECIMAL") = "N" AndAlso Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_ITENS_PEDIDO")) > 0 Then
                                For iCasa = 0 To CInt(Val(.Item("QTA_CASAS")) - 1)
                                    iDivisor *= 10
                                Next
                                dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_ITENS_PEDIDO") = Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_ITENS_PEDIDO")) / iDivisor
                            End If
                        ' Same extract-then-scale steps as above, written to NRO_ITENS_RECEBIDO.
                        Case "TOTAL ITENS RECEBIDO"
                            dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_ITENS_RECEBIDO") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                            If .Item("FLAG_DECIMAL") = "N" AndAlso Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_ITENS_RECEBIDO")) > 0 Then
                                For iCasa = 0 To CInt(Val(.Item("QTA_CASAS")) - 1)
                                    iDivisor *= 10
                                Next
                                dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_ITENS_RECEBIDO") = Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_ITENS_RECEBIDO")) / iDivisor
                            End If
                        ' Unit totals follow the same pattern; only the target column changes.
                        Case "TOTAL DE UNIDADE PEDIDO"
                            dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_UNIDADE_PEDIDO") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                            If .Item("FLAG_DECIMAL") = "N" AndAlso Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_UNIDADE_PEDIDO")) > 0 Then
                                For iCasa = 0 To CInt(Val(.Item("QTA_CASAS")) - 1)
                                    iDivisor *= 10
                                Next
                                dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_UNIDADE_PEDIDO") = Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_UNIDADE_PEDIDO")) / iDivisor
                            End If
                        Case "TOTAL DE UNIDADE RECEBIDO"
                            dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_UNIDADE_RECEBIDO") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                            If .Item("FLAG_DECIMAL") = "N" AndAlso Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_UNIDADE_RECEBIDO")) > 0 Then
                                For iCasa = 0 To CInt(Val(.Item("QTA_CASAS")) - 1)
                                    iDivisor *= 10
                                Next
                                dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_UNIDADE_RECEBIDO") = Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("NRO_UNIDADE_RECEBIDO")) / iDivisor
                            End If
                        ' Monetary fields scale the same way: "0010000" with QTA_CASAS 2 is stored
                        ' as 100.
                        Case "VALOR DO PEDIDO"
                            dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_PEDIDO") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                            If .Item("FLAG_DECIMAL") = "N" AndAlso Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_PEDIDO")) > 0 Then
                                For iCasa = 0 To CInt(Val(.Item("QTA_CASAS")) - 1)
                                    iDivisor *= 10
                                Next
                                dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_PEDIDO") = Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_PEDIDO")) / iDivisor
                            End If
                        Case "VALOR RECEBIDO"
                            dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_RECEBIDO") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                            If .Item("FLAG_DECIMAL") = "N" AndAlso Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_RECEBIDO")) > 0 Then
                                For iCasa = 0 To CInt(Val(.Item("QTA_CASAS")) - 1)
                                    iDivisor *= 10
                                Next
                                dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_RECEBIDO") = Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_RECEBIDO")) / iDivisor
                            End If
                        Case "VALOR TOTAL DE DESCONTO"
                            dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_DESCONTO") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                            If .Item("FLAG_DECIMAL") = "N" AndAlso Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_DESCONTO")) > 0 Then
                                For iCasa = 0 To CInt(Val(.Item("QTA_CASAS")) - 1)
                                    iDivisor *= 10
                                Next
                                dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_DESCONTO") = Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_DESCONTO")) / iDivisor
                            End If
                        Case "VALOR DO ICMS"
                            dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_ICMS") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                            If .Item("FLAG_DECIMAL") = "N" AndAlso Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_ICMS")) > 0 Then
                                For iCasa = 0 To CInt(Val(.Item("QTA_CASAS")) - 1)
                                    iDivisor *= 10
                                Next
                                dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_ICMS") = Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_ICMS")) / iDivisor
                            End If
                        Case "VALOR ICMS RETIDO"
                            dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_ICMS_RETIDO") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                            If .Item("FLAG_DECIMAL") = "N" AndAlso Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_ICMS_RETIDO")) > 0 Then
                                For iCasa = 0 To CInt(Val(.Item("QTA_CASAS")) - 1)
                                    iDivisor *= 10
                                Next
                                dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_ICMS_RETIDO") = Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_ICMS_RETIDO")) / iDivisor
                            End If
                        ' BASE DE CALCULO is the last field handled; any DSC_CAMPO not listed in
                        ' these cases leaves its column unset (DBNull) in the new row.
                        Case "BASE DE CALCULO"
                            dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_BASE") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                            If .Item("FLAG_DECIMAL") = "N" AndAlso Val(.Item("QTA_CASAS")) > 0 AndAlso Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_BASE")) > 0 Then
                                For iCasa = 0 To CInt(Val(.Item("QTA_CASAS")) - 1)
                                    iDivisor *= 10
                                Next
                                dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_BASE") = Val(dtRodape.Rows(dtRodape.Rows.Count - 1).Item("VLR_BASE")) / iDivisor
                            End If
                    End Select
                End With
            Next
        Catch ex As Exception
            ' Errors are shown to the user and reported through the return value rather than
            ' rethrown, unlike the lookup functions further down.
            MessageBox.Show(ex.Message, "Erro AlimentaTable", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            AlimentaRodape = False
        End Try
    End Function

    ''' <summary>
    ''' Same coordinate-driven extraction as AlimentaRodape, without decimal scaling: each matched
    ''' field is stored as its raw substring, padding included. Columns are not created here, so
    ''' dtTabela must already have DSC_TABELA, NRO_PEDIDO, DTA_PAGAMENTO, DSC_ZONA, FLAG_RETIRADA
    ''' and DSC_OBSERVACAO; otherwise the assignment throws and False is returned.
    ''' </summary>
    Public Shared Function AlimentaTabela(ByVal sLinha As String, ByVal dtCordenadas As DataTable, ByRef dtTabela As DataTable) As Boolean
        Dim i As Integer
        Try
            AlimentaTabela = True
            ' The row is added before the loop, so after an error the partly filled row remains in
            ' dtTabela.
            dtTabela.Rows.Add()
            For i = 0 To dtCordenadas.Rows.Count - 1 Step 1
                With dtCordenadas.Rows(i)
                    Select Case .Item("DSC_CAMPO")
                        Case "TABELA"
                            dtTabela.Rows(dtTabela.Rows.Count - 1).Item("DSC_TABELA") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                        Case "NÚMERO PEDIDO"
                            dtTabela.Rows(dtTabela.Rows.Count - 1).Item("NRO_PEDIDO") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                        Case "PAGAMENTO"
                            dtTabela.Rows(dtTabela.Rows.Count - 1).Item("DTA_PAGAMENTO") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                        Case "ZONA"
                            dtTabela.Rows(dtTabela.Rows.Count - 1).Item("DSC_ZONA") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                        Case "RETIRADA"
                            dtTabela.Rows(dtTabela.Rows.Count - 1).Item("FLAG_RETIRADA") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                        Case "OBSERVAÇÃO"
                            dtTabela.Rows(dtTabela.Rows.Count - 1).Item("DSC_OBSERVACAO") = sLinha.Substring(CInt(.Item("NUM_INICIO")), CInt(.Item("NUM_TAMANHO")))
                    End Select
                End With
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro AlimentaTabela", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            AlimentaTabela = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the concatenation of the strings built by StringConexao.AtualizaPromoProd, one for
    ''' each promotion and store pair, using dPerAtu and iCasasVlr. The result is empty when the
    ''' read fails or finds no promotion that is still running.
    ''' </summary>
    Public Shared Function AtualizaPromocao(ByVal sCodProd As String, ByVal sCodLoja As String, ByVal oConexao As Object, ByVal dPerAtu As [Decimal]) As String
        Dim oCmd As New Conexao.GenericCommand
        Dim clsSql As New Conexao.ADOSeven.GenericSql
        Dim dt As New DataTable
        Dim dtLoj As New DataTable
        Dim i As Integer
        Dim i1 As Integer
        Try
            AtualizaPromocao = String.Empty
            oCmd.Connection = oConexao
            ' The added condition keeps only promotions whose TB_PROMOCAO.DTA_FIMVAL is today or
            ' later. A promotion ending today gives DATEDIFF 0 and is kept; one that ended
            ' yesterday gives -1 and is dropped. Because the condition starts with AND, the base
            ' query must already end in a WHERE clause over TB_PROMO_PRODUTO.
            oCmd.CommandText = StringConexao.VerificaPromoProd(sCodProd, sCodLoja) & " AND DATEDIFF(DAY,GETDATE(), (SELECT DTA_FIMVAL FROM TB_PROMOCAO WHERE COD_PROMOCAO = TB_PROMO_PRODUTO.COD_PROMOCAO)) >= 0"
            With oCmd.Parameters
                .Clear()
                ' Only @CODPROD is bound as a parameter; sCodLoja goes into the text builder
                ' instead.
                .AddWithValue("@CODPROD", sCodProd)
            End With
            If clsSql.GenericReadSql(dt, oCmd, "PromoProd", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    For i = 0 To dt.Rows.Count - 1 Step 1
                        ' A QTD_LOJAS of 1 yields one piece, for the requested store; any other
                        ' value yields one piece for each store in the store list. Example: with
                        ' two promotions, one having QTD_LOJAS 1 and the other 3, and 5 stores
                        ' read, 1 + 5 = 6 pieces are joined.
                        If dt.Rows(i).Item("QTD_LOJAS") = 1 Then
                            AtualizaPromocao += StringConexao.AtualizaPromoProd(sCodProd, sCodLoja, dt.Rows(i).Item("COD_PROMOCAO").ToString(), iCasasVlr, dPerAtu)
                        Else
                            ' The store list is read at most once while it has rows and is then
                            ' reused for later promotions. If the read leaves dtLoj empty, that
                            ' promotion adds nothing, and the read is tried again for the next
                            ' promotion that covers several stores.
                            If (dtLoj.Rows.Count) = 0 Then
                                ' oCmd is reused with new text, and the @CODPROD parameter is
                                ' still attached.
                                oCmd.CommandText = StringConexao.CodEmpresas(False)
                                clsSql.GenericReadSql(dtLoj, oCmd, "Lojas", Nothing, True)
                            End If
                            For i1 = 0 To dtLoj.Rows.Count - 1 Step 1
                                AtualizaPromocao += StringConexao.AtualizaPromoProd(sCodProd, dtLoj.Rows(i1).Item("COD_LOJA").ToString(), dt.Rows(i).Item("COD_PROMOCAO").ToString(), iCasasVlr, dPerAtu)
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Callers receive a plain Exception whose message is the method name, a line break and
            ' the inner message.
            Throw New Exception("AtualizaPromocao" & vbCrLf & ex.Message)
        End Try
    End Function

#Region "Busca Codigo IBGE"
    ''' <summary>
    ''' Looks up TB_CEP by CEP and returns COD_MUNICIPIO from the first matching row as text. The
    ''' result is empty when VerDadosInicial returns False, the read fails or no row matches.
    ''' bOnline chooses between TipoConexao.OnLine and OffLine.
    ''' </summary>
    Public Shared Function BuscaCodMunic(ByVal sCodLoja As String, ByVal sNroCep As String, ByVal bOnline As Boolean) As String
        Dim DtsCep As New DataTable
        Dim clsSql As New Conexao.ADOSeven.GenericSql
        Dim oServer As Conexao.Util.Server
        Dim oCmd As New Conexao.GenericCommand
        Dim sTipoConexao As String = String.Empty

        Try
            BuscaCodMunic = String.Empty

            If bOnline Then
                ' The enum is converted to Integer, held in a String, then converted back with
                ' CInt at the call; the integer that reaches VerDadosInicial is the same.
                sTipoConexao = CInt(TipoConexao.OnLine)
            Else
                sTipoConexao = CInt(TipoConexao.OffLine)
            End If

            ' The query runs only when VerDadosInicial returns True for this store and connection
            ' type; otherwise the empty result stands.
            If VerDadosInicial(Nothing, oServer, oCmd.Connection, False, False, sCodLoja, True, False, False, CInt(sTipoConexao), False) Then

                oCmd.CommandText = " SELECT " &
                                    vbCrLf & " NRO_CEP, " &
                                    vbCrLf & " DSC_ENDERECO, " &
                                    vbCrLf & " DSC_MUNICIPIO, " &
                                    vbCrLf & " UF, COD_MUNICIPIO   " &
                                    vbCrLf & " FROM TB_CEP " &
                                    vbCrLf & " WHERE " &
                                    vbCrLf & " NRO_CEP = @NROCEP " & vbCrLf

                With oCmd.Parameters
                    .Clear()
                    ' The CEP is bound as a parameter and matched for equality, so sNroCep must be
                    ' in the same format as the stored NRO_CEP.
                    .AddWithValue("@NROCEP", sNroCep)
                End With

                If clsSql.GenericReadSql(DtsCep, oCmd, "Cep", Nothing, True) Then
                    If DtsCep.Rows.Count > 0 Then
                        ' If several rows share the CEP, only the first row's code is returned.
                        BuscaCodMunic = DtsCep.Rows(0).Item("COD_MUNICIPIO").ToString
                    End If
                End If

            End If
        Catch ex As Exception
            Throw New Exception("BuscaCodMunic - " & vbCrLf & ex.Message)
        End Try
    End Function
#End Region
#Region "Buscar Cod UF"
    ''' <summary>
    ''' Same connection setup as BuscaCodMunic, but the query text comes from StringConexao.UF(sUf)
    ''' and no parameters are bound. Returns COD_UF from the first row, or an empty string when
    ''' nothing is found or the setup fails.
    ''' </summary>
    Public Shared Function BuscaCodUf(ByVal sCodLoja As String, ByVal sUf As String, ByVal bOnline As Boolean) As String
        Dim DtsUf As New DataTable
        Dim clsSql As New Conexao.ADOSeven.GenericSql
        Dim oServer As Conexao.Util.Server
        Dim oCmd As New Conexao.GenericCommand
        Dim sTipoConexao As String = String.Empty

        Try
            BuscaCodUf = String.Empty

            If bOnline Then
                sTipoConexao = CInt(TipoConexao.OnLine)
            Else
                sTipoConexao = CInt(TipoConexao.OffLine)
            End If

            If VerDadosInicial(Nothing, oServer, oCmd.Connection, False, False, sCodLoja, True, False, False, CInt(sTipoConexao), False) Then
                oCmd.CommandText = StringConexao.UF(sUf)
                If clsSql.GenericReadSql(DtsUf, oCmd, "TB_UF", Nothing, True) Then
                    If DtsUf.Rows.Count > 0 Then
                        BuscaCodUf = DtsUf.Rows(0).Item("COD_UF").ToString
                    End If
                End If
            End If
        Catch ex As Exception
            ' Failures are wrapped in the same way as in BuscaCodMunic, with the method name
            ' before the inner message.
            Throw New Exception("BuscaCodUf - " & vbCrLf & ex.Message)
        End Try
    End Function
#End Region
End Class
