' Builds T-SQL text for a data conversion and executes nothing. Inserir_Dependente turns each
' argument into a SQL literal through TextoSql and returns an insert into the main or the
' secondary consumer table, guarded by IF NOT EXISTS. Inserir_Email and InsertEndpr return fixed
' text whose @ parameters the caller must bind. Each method returns a string, and String.Empty
' means there is nothing to run. Inserir_Email's two blocks must run in the given order within one
' batch, because the contact insert reads back the EMAIL type that the first block creates.
Partial Public Class CommandCnvsql

    ''' <summary>
    ''' Each Object argument is replaced in place by SQL text before sTipo picks the statement. "A"
    ''' builds a TB_CONSUMIDOR_PRINC insert from the address fields, and "B" builds a
    ''' TB_CONSUMIDOR_SEC insert from the consumer fields; each case ignores the other's arguments.
    ''' Both statements sit inside IF NOT EXISTS ... BEGIN ... END, so when a matching secondary row
    ''' is found the batch inserts nothing.
    ''' </summary>
    Public Shared Function Inserir_Dependente(ByVal sTipo As String, ByVal bDepDep As String, ByVal sCODCLI As Object, ByVal sCODCONS As Object, ByVal sENDERECO As Object, ByVal sNUMERO As Object, ByVal sCOMPL As Object, ByVal sBAIR As Object, ByVal sESTADO As Object, ByVal sMUN As Object, ByVal sCEP As Object, ByVal sFONE As Object, ByVal sCPF As Object, ByVal sGRUPO As Object, ByVal sSETOR As Object, ByVal sDTAGEN As Object,
                                    ByVal sTIPOCon As Object, ByVal sCODCONSREL As Object, ByVal sCONSUMIDOR As Object, ByVal sTIPOCONSUMIDOR As Object, ByVal dVLRLIMITE As Object, ByVal sOBSERVACAO As Object, ByVal sBLOQUEIO As Object, ByVal sDEPE As Object) As String
        Try
            '------------------------Verifica Codigo Cliente-------------------------
            If (sCODCLI Is DBNull.Value) Then
                ' DBNull becomes the bare keyword null, unquoted, so the column receives SQL NULL.
                ' Any other value goes through TextoSql and becomes a quoted literal, even when it
                ' is a number. The same pattern repeats for each argument below.
                sCODCLI = "null"
            Else
                sCODCLI = TextoSql(sCODCLI)
            End If

            '------------------------Verifica Codigo Consumidor-------------------------
            If (sCODCONS Is DBNull.Value) Then
                sCODCONS = "null"
            Else
                sCODCONS = TextoSql(sCODCONS)
            End If

            '------------------------Verifica Codigo Endereco-------------------------
            If (sENDERECO Is DBNull.Value) Then
                sENDERECO = "null"
            Else
                sENDERECO = TextoSql(sENDERECO)
            End If

            '------------------------Verifica Codigo Numero-------------------------
            If (sNUMERO Is DBNull.Value) Then
                sNUMERO = "null"
            Else
                sNUMERO = TextoSql(sNUMERO)
            End If

            '------------------------Verifica Codigo Complemento-------------------------
            If (sCOMPL Is DBNull.Value) Then
                sCOMPL = "null"
            Else
                sCOMPL = TextoSql(sCOMPL)
            End If

            '------------------------Verifica Codigo Bairro-------------------------
            If (sBAIR Is DBNull.Value) Then
                sBAIR = "null"
            Else
                sBAIR = TextoSql(sBAIR)
            End If

            '------------------------Verifica Codigo Estado-------------------------
            If (sESTADO Is DBNull.Value) Then
                sESTADO = "null"
            Else
                sESTADO = TextoSql(sESTADO)
            End If

            '------------------------Verifica Codigo Municipio-------------------------
            If (sMUN Is DBNull.Value) Then
                sMUN = "null"
            Else
                sMUN = TextoSql(sMUN)
            End If

            '------------------------Verifica Codigo Cep-------------------------
            If (sCEP Is DBNull.Value) Then
                sCEP = "null"
            Else
                sCEP = TextoSql(sCEP)
            End If

            '------------------------Verifica Codigo Fone-------------------------
            If (sFONE Is DBNull.Value) Then
                sFONE = "null"
            Else
                sFONE = TextoSql(sFONE)
            End If

            '------------------------Verifica Codigo Cpf-------------------------
            If (sCPF Is DBNull.Value) Then
                sCPF = "null"
            Else
                sCPF = TextoSql(sCPF)
            End If

            '------------------------Verifica Codigo Grupo-------------------------
            If (sGRUPO Is DBNull.Value) Then
                sGRUPO = "null"
            Else
                sGRUPO = TextoSql(sGRUPO)
            End If

            '------------------------Verifica Codigo Setor-------------------------
            If (sSETOR Is DBNull.Value) Then
                sSETOR = "null"
            Else
                sSETOR = TextoSql(sSETOR)
            End If

            '------------------------Verifica Codigo DATA-------------------------
            If (sDTAGEN Is DBNull.Value) Then
                sDTAGEN = "null"
            Else
                sDTAGEN = TextoSql(sDTAGEN)
            End If

            '------------------------Verifica Tipo Data-------------------------
            If (sTIPOCon Is DBNull.Value) Then
                sTIPOCon = "null"
            Else
                sTIPOCon = TextoSql(sTIPOCon)
            End If

            '------------------------Verifica Codigo Consumidor Rel-------------------------
            If (sCODCONSREL Is DBNull.Value) Then
                sCODCONSREL = "null"
            Else
                sCODCONSREL = TextoSql(sCODCONSREL)
            End If

            '------------------------Verifica Codigo Consumidor-------------------------
            If (sCONSUMIDOR Is DBNull.Value) Then
                sCONSUMIDOR = "null"
            Else
                sCONSUMIDOR = TextoSql(sCONSUMIDOR)
            End If

            '------------------------Verifica Tipo Consumidor-------------------------
            If (sTIPOCONSUMIDOR Is DBNull.Value) Then
                ' Unlike the other text fields, a missing consumer type is written as the literal
                ' 'X' rather than NULL.
                sTIPOCONSUMIDOR = "'X'"
            Else
                sTIPOCONSUMIDOR = TextoSql(sTIPOCONSUMIDOR)
            End If

            '------------------------Verifica Codigo Limite-------------------------
            If (dVLRLIMITE Is DBNull.Value) Then
                ' A missing limit becomes 0, not NULL, so VLR_LIMITE is always given a number in
                ' case B.
                dVLRLIMITE = 0
            Else
                ' The limit is written unquoted, with a decimal comma swapped for a dot: a value
                ' that prints as 12,5 becomes 12.5, which T-SQL reads as a number.
                dVLRLIMITE = dVLRLIMITE.ToString().Replace(",", ".")
            End If


            '------------------------Verifica Codigo observacao-------------------------
            If (sOBSERVACAO Is DBNull.Value) Then
                sOBSERVACAO = "null"
            Else
                sOBSERVACAO = TextoSql(sOBSERVACAO)
            End If


            '------------------------Verifica Codigo bloqueio-------------------------
            If (sBLOQUEIO Is DBNull.Value) Then
                ' A missing block flag defaults to the literal 'A' instead of NULL.
                sBLOQUEIO = "'A'"
            Else
                sBLOQUEIO = TextoSql(sBLOQUEIO)
            End If

            '------------------------Verifica Codigo Dependente-------------------------
            If (sDEPE Is DBNull.Value) Then
                sDEPE = "null"
            Else
                sDEPE = TextoSql(sDEPE)
            End If

            ' ToUpper makes the match case-insensitive, so "b" selects the same branch as "B". Any
            ' other value returns String.Empty.
            Select Case sTipo.ToUpper
                Case "A"

                    ' The guard compares two columns of the same row, not an argument. The
                    ' main-table insert is therefore skipped when this client and dependent
                    ' already have a secondary row whose consumer equals its related consumer. A
                    ' null sDEPE makes COD_DEPENDENTE = null never true under the default
                    ' ANSI_NULLS setting, so the insert then always runs.
                    Dim Sql As String = " IF NOT EXISTS(SELECT TOP 1 COD_CONSUMIDOR  FROM TB_CONSUMIDOR_SEC  WHERE " _
                                    & " COD_CLIENTE = " & sCODCLI _
                                    & " AND " _
                                    & " COD_DEPENDENTE = " & sDEPE _
                                    & " AND " _
                                    & " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC)" & vbNewLine _
                                    & " BEGIN " & vbNewLine

                    ' Sixteen columns and sixteen values are matched by position. DTA_CADASTRO
                    ' takes the server's getdate() rather than an argument.
                    Sql += " INSERT INTO TB_CONSUMIDOR_PRINC " _
                           & " (COD_CLIENTE, COD_CONSUMIDOR, DTA_CADASTRO, NOME_LOGRADOURO, NRO_IMOVEL, COMPL_LOGR, BAIRRO, " _
                           & "UF, MUNICIPIO, NRO_CEP, NRO_FONE, CPF, COD_GRUPO, COD_SETOR, DTA_GENERICA, TIPO_DATA " _
                           & " )" _
                           & " VALUES (" _
                           & "" & sCODCLI & " ," _
                           & "" & sCODCONS & " ," _
                           & " getdate()," _
                           & "" & sENDERECO & " ," _
                           & "" & sNUMERO & " ," _
                           & "" & sCOMPL & " ," _
                           & "" & sBAIR & " ," _
                           & "" & sESTADO & " ," _
                           & "" & sMUN & " ," _
                           & "" & sCEP & " ," _
                           & "" & sFONE & " ," _
                           & "" & sCPF & " ," _
                           & "" & sGRUPO & " ," _
                           & "" & sSETOR & " ," _
                           & "" & sDTAGEN & " ," _
                           & "" & sTIPOCon & ")" & vbNewLine

                    Sql += "END " & vbNewLine

                    Return Sql
                Case "B"
                    Dim Sql As String

                    ' bDepDep only decides which kind of secondary row blocks the insert. When it
                    ' compares equal to True, any row for this client and dependent whose consumer
                    ' differs from its related consumer blocks it; otherwise any row where the two
                    ' are equal does.
                    If (bDepDep = True) Then
                        Sql = " IF NOT EXISTS(SELECT TOP 1 COD_CONSUMIDOR " _
                                        & " FROM TB_CONSUMIDOR_SEC " _
                                        & " WHERE " _
                                        & " COD_CLIENTE = " & sCODCLI _
                                        & " AND " _
                                        & " COD_DEPENDENTE = " & sDEPE _
                                        & " AND " _
                                        & " COD_CONSUMIDOR <> COD_CONSUMIDOR_RELAC)" & vbNewLine _
                                        & " BEGIN " & vbNewLine
                    Else
                        Sql = " IF NOT EXISTS(SELECT TOP 1 COD_CONSUMIDOR " _
                                        & " FROM TB_CONSUMIDOR_SEC " _
                                        & " WHERE " _
                                        & " COD_CLIENTE = " & sCODCLI _
                                        & " AND " _
                                        & " COD_DEPENDENTE = " & sDEPE _
                                        & " AND " _
                                        & " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC)" & vbNewLine _
                                        & " BEGIN " & vbNewLine
                    End If


                    ' Nine columns and nine values are matched by position. The inserted row's own
                    ' consumer pair is not part of the guard, so a repeat run is blocked only when
                    ' this row is of the kind being checked. For example, with bDepDep false and
                    ' sCODCONS equal to sCODCONSREL, the second run finds the first row and
                    ' inserts nothing. The limit goes through the comma replacement again, which
                    ' leaves an already converted 12.5 unchanged.
                    Sql += " INSERT INTO TB_CONSUMIDOR_SEC " _
                        & " (COD_CLIENTE, " _
                        & " COD_CONSUMIDOR, " _
                        & " COD_CONSUMIDOR_RELAC, " _
                        & " NOME_CONSUMIDOR, " _
                        & " COD_TIPO_CONSUMIDOR, " _
                        & " VLR_LIMITE, " _
                        & " OBSERVACAO, " _
                        & " FLAG_BLOQUEIO, " _
                        & " COD_DEPENDENTE " _
                        & " )" _
                        & " VALUES( " _
                        & "" & sCODCLI & " ," _
                        & "" & sCODCONS & " , " _
                        & "" & sCODCONSREL & " , " _
                        & "" & sCONSUMIDOR & " , " _
                        & "" & sTIPOCONSUMIDOR & " , " _
                        & "" & dVLRLIMITE.ToString().Replace(",", ".") & " ," _
                        & "" & sOBSERVACAO & " , " _
                        & "" & sBLOQUEIO & " , " _
                        & "" & sDEPE & " )" & vbNewLine

                    Sql += "END " & vbNewLine

                    Return Sql
                Case Else
                    Return String.Empty
            End Select
        Catch ex As Exception
            ' Any exception while building yields String.Empty, the same result as an unknown
            ' sTipo. Callers cannot tell the two apart and must treat empty as nothing to run.
            Return String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Quotes the text form of the value and doubles each embedded single quote, so it's becomes
    ''' 'it''s'. A number is returned quoted as well, with 5 becoming '5'.
    ''' </summary>
    Private Shared Function TextoSql(ByVal valor As Object) As String
        Return "'" & Replace(CStr(valor), "'", "''") & "'"
    End Function
    Public Shared Function Inserir_Email() As String

        ' Creates the EMAIL contact type only when it is missing. Its code is the largest numeric
        ' COD_TIPO_CONTATO plus one, or 1 when there is none: existing numeric codes 1, 2 and 7
        ' give 8. ISNUMERIC keeps non-numeric codes out of the MAX.
        Dim Sql As String = " IF NOT EXISTS(SELECT TOP 1 DSC_TIPO_CONTATO FROM TB_TIPO_CONTATO WHERE DSC_TIPO_CONTATO = 'EMAIL')" & vbNewLine _
                          & " BEGIN" & vbNewLine _
                          & "	INSERT INTO TB_TIPO_CONTATO(COD_TIPO_CONTATO," & vbNewLine _
                          & "								DSC_TIPO_CONTATO," & vbNewLine _
                          & "								DTA_ULT_ALTERACAO)" & vbNewLine _
                          & "								VALUES(" & vbNewLine _
                          & "								ISNULL((SELECT MAX(COD_TIPO_CONTATO) FROM TB_TIPO_CONTATO WHERE ISNUMERIC(COD_TIPO_CONTATO) = 1),0) + 1," & vbNewLine _
                          & "								'EMAIL'," & vbNewLine _
                          & "								GETDATE())" & vbNewLine _
                          & " END" & vbNewLine

        ' A contact is added only when the client has none with the same name, so a rerun adds
        ' nothing more for it. NS_CONTATO is numbered per client: existing numeric values 1 to 3
        ' give 4, and none gives 1. The type is read back by its EMAIL description, which is why
        ' the first block must come before this one in the same batch.
        Sql += " IF NOT EXISTS(SELECT COD_CLIENTE FROM TB_CONTATO WHERE COD_CLIENTE = @CODCLIENTE AND NOME_CONTATO = @NOMECONTATO)" & vbNewLine _
             & " BEGIN" & vbNewLine _
             & "		INSERT INTO TB_CONTATO(COD_CLIENTE," & vbNewLine _
             & "							   COD_LOJA," & vbNewLine _
             & "							   NOME_CONTATO," & vbNewLine _
             & "							   DSC_CONTATO," & vbNewLine _
             & "							   NS_CONTATO," & vbNewLine _
             & "							   COD_TIPO_CONTATO," & vbNewLine _
             & "							   DTA_ULT_ALTERACAO)" & vbNewLine _
             & "							   VALUES(" & vbNewLine _
             & "							   @CODCLIENTE," & vbNewLine _
             & "							   @CODLOJA," & vbNewLine _
             & "							   @NOMECONTATO," & vbNewLine _
             & "							   @DSCCONTATO," & vbNewLine _
             & "							   ISNULL((SELECT MAX(CAST(NS_CONTATO AS INT)) FROM TB_CONTATO WHERE COD_CLIENTE = @CODCLIENTE AND ISNUMERIC(NS_CONTATO) = 1),0) + 1," & vbNewLine _
             & "							   (SELECT TOP 1 COD_TIPO_CONTATO FROM TB_TIPO_CONTATO WHERE DSC_TIPO_CONTATO = 'EMAIL')," & vbNewLine _
             & "							   GETDATE())" & vbNewLine _
             & " END" & vbNewLine

        Return Sql

    End Function
    Public Shared Function InsertEndpr() As String
        Try

            Dim Sql As String = " INSERT INTO TB_ENDERECO_PRODUTO ( " _
                                & " COD_ENDERECO_PRODUTO, " _
                                & " DSC_ENDERECO_PRODUTO, " _
                                & " DTA_ULT_ALTERACAO) " _
                                & " VALUES ( " _
                                & " @CODENDERECOPRODUTO, " _
                                & " @DSCENDERECOPRODUTO, " _
                                & " GETDATE()) "

            Return Sql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
End Class
