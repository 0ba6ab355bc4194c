' Builds, without running it, a T-SQL script that adds one fiscal operation row and any lookup
' rows it needs that are not yet in the database. InsertOperacaoFiscal appends guarded IF NOT
' EXISTS ... INSERT blocks for COFINS, MVA, origin, PIS, regime and situation in that fixed order.
' It then resolves a CFOP id into a numbered variable and finally writes the TB_OPERACAO_FISCAL
' insert. Text values are escaped by doubling single quotes, and decimals are printed with a dot
' separator. The fiscal structure is passed ByRef and its string fields are rewritten into SQL
' literals along the way, while icount keeps the variable name distinct when several returned
' scripts are joined into one batch.
Partial Public Class StringConexao

    ''' <summary>
    ''' Returns the script text, or an empty string when the required fiscal fields are missing or
    ''' anything throws. The lookup structures are only read, but strFiscal is changed in place.
    ''' After a call its fields hold quoted text such as 'X' or the bare word NULL, and passing the
    ''' same structure again would quote them a second time. Each call whose output goes into the
    ''' same batch needs its own icount.
    ''' </summary>
    Public Shared Function InsertOperacaoFiscal(ByVal strCofins As ClassEstrutura.TB_COFINS, _
                                                ByVal strMva As ClassEstrutura.TB_MVA, _
                                                ByVal strOrigem As ClassEstrutura.TB_ORIGEM, _
                                                ByVal strPis As ClassEstrutura.TB_PIS, _
                                                ByVal strRegime As ClassEstrutura.TB_REGIME, _
                                                ByVal strSituacao As ClassEstrutura.TB_SITUACAO, _
                                                ByRef strFiscal As ClassEstrutura.TB_OPERACAO_FISCAL, _
                                                ByVal icount As Integer) As String
        Try
            ' An explicit empty start means the path where the guard below fails returns an empty
            ' string rather than Nothing.
            InsertOperacaoFiscal = String.Empty
            ' Convert.ToString turns Nothing into an empty string, so null and empty are both
            ' rejected here. FLG_TIPO_OPERACAO and FLG_OPERACAO are compared with plain equality
            ' in the duplicate check further down, which could never match if they became NULL.
            ' FLG_OPERACAO also chooses the CFOP code.
            If Convert.ToString(strFiscal.sCOD_TRIBUTACAO) <> String.Empty AndAlso Convert.ToString(strFiscal.sCOD_SITUACAO) <> String.Empty AndAlso Convert.ToString(strFiscal.sFLG_TIPO_OPERACAO) <> String.Empty AndAlso Convert.ToString(strFiscal.sFLG_OPERACAO) <> String.Empty Then
                ' In Visual Basic, Nothing compared with String.Empty counts as equal, so a null
                ' code skips this block just as an empty one does. The existence test matches on
                ' code plus flag, so the same code with a different flag gets its own row. The
                ' percentage is written unquoted after a comma is swapped for a dot: under a
                ' culture with a comma decimal separator, 7,6 becomes 7.6, which SQL reads as a
                ' number.
                If strCofins.sCOD_COFINS <> String.Empty Then
                    InsertOperacaoFiscal &= "  IF NOT EXISTS (SELECT COD_COFINS  FROM TB_COFINS" & vbCrLf & _
                                            "                    WHERE COD_COFINS ='" & Replace(strCofins.sCOD_COFINS, "'", "''") & "'AND FLAG_COFINS ='" & Replace(strCofins.sFLAG_COFINS, "'", "''") & "' )" & vbCrLf & _
                                            "  BEGIN" & vbCrLf & _
                                            "     INSERT INTO TB_COFINS(" & vbCrLf & _
                                            "        COD_COFINS," & vbCrLf & _
                                            "        PER_COFINS," & vbCrLf & _
                                            "        FLAG_COFINS," & vbCrLf & _
                                            "        DTA_ULT_ALTERACAO" & vbCrLf & _
                                            "     )VALUES(" & vbCrLf & _
                                            vbTab & vbTab & vbTab & "'" & Replace(strCofins.sCOD_COFINS, "'", "''") & "', " & vbCrLf & _
                                            "        " & strCofins.dPER_COFINS.ToString.Replace(",", ".") & "," & vbCrLf & _
                                            "        '" & Replace(strCofins.sFLAG_COFINS, "'", "''") & "'," & vbCrLf & _
                                            "        GETDATE())" & vbCrLf & _
                                            "  END" & vbCrLf & vbCrLf
                End If
                ' Unlike the other lookups, MVA presence is tested by description rather than
                ' code. A row with the same DSC_MVA blocks the insert even if sCOD_MVA differs,
                ' and sCOD_MVA is inserted as given without a check of its own. Both state and
                ' interstate percentages get the same comma-to-dot conversion.
                If strMva.sDSC_MVA <> String.Empty Then
                    InsertOperacaoFiscal &= "   IF NOT EXISTS (SELECT COD_MVA FROM TB_MVA WHERE DSC_MVA ='" & Replace(strMva.sDSC_MVA, "'", "''") & "')" & vbCrLf & _
                                            "   BEGIN" & vbCrLf & _
                                            "      INSERT INTO TB_MVA(" & vbCrLf & _
                                            "         COD_MVA," & vbCrLf & _
                                            "         DSC_MVA," & vbCrLf & _
                                            "         PER_ESTADUAL," & vbCrLf & _
                                            "         PER_INTER_ESTADUAL," & vbCrLf & _
                                            "         DTA_ULT_ALTERACAO" & vbCrLf & _
                                            "      )VALUES(" & vbCrLf & _
                                            "         '" & Replace(strMva.sCOD_MVA, "'", "''") & "'," & vbCrLf & _
                                            "         '" & Replace(strMva.sDSC_MVA, "'", "''") & "'," & vbCrLf & _
                                            "         " & strMva.dPER_ESTADUAL.ToString.Replace(",", ".") & "," & vbCrLf & _
                                            "         " & strMva.dPER_INTER_ESTADUAL.ToString.Replace(",", ".") & "," & vbCrLf & _
                                            "         GETDATE())" & vbCrLf & _
                                            "   END" & vbCrLf & vbCrLf
                End If
                ' Origin rows carry only code and description, so this block writes no
                ' DTA_ULT_ALTERACAO timestamp, unlike the other lookup blocks.
                If strOrigem.sCOD_ORIGEM <> String.Empty Then
                    InsertOperacaoFiscal &= "  IF NOT EXISTS (SELECT COD_ORIGEM FROM TB_ORIGEM " & _
                                            " WHERE COD_ORIGEM ='" & Replace(strOrigem.sCOD_ORIGEM, "'", "''") & "')" & vbCrLf & _
                                            "  BEGIN" & vbCrLf & vbTab & "   INSERT INTO TB_ORIGEM(" & vbCrLf & _
                                            "        COD_ORIGEM," & vbCrLf & _
                                            "        DSC_ORIGEM" & vbCrLf & _
                                            "     )VALUES(" & vbCrLf & _
                                            "        '" & Replace(strOrigem.sCOD_ORIGEM, "'", "''") & "', " & vbCrLf & _
                                            "        '" & Replace(strOrigem.sDSC_ORIGEM, "'", "''") & "')" & vbCrLf & _
                                            "   END" & vbCrLf & vbCrLf
                End If
                ' Same shape as the COFINS block: keyed on code plus flag, with the percentage
                ' printed unquoted using a dot separator.
                If strPis.sCOD_PIS <> String.Empty Then
                    InsertOperacaoFiscal &= "  IF NOT EXISTS (SELECT COD_PIS  FROM TB_PIS" & vbCrLf & _
                                            "                    WHERE COD_PIS ='" & Replace(strPis.sCOD_PIS, "'", "''") & "'AND FLAG_PIS ='" & Replace(strPis.sFLAG_PIS, "'", "''") & "' )" & vbCrLf & _
                                            "  BEGIN" & vbCrLf & _
                                            "     INSERT INTO TB_PIS(" & vbCrLf & _
                                            "        COD_PIS," & vbCrLf & _
                                            "        PER_PIS," & vbCrLf & _
                                            "        FLAG_PIS," & vbCrLf & _
                                            "        DTA_ULT_ALTERACAO" & vbCrLf & _
                                            "     )VALUES(" & vbCrLf & _
                                            vbTab & vbTab & vbTab & "'" & Replace(strPis.sCOD_PIS, "'", "''") & "', " & vbCrLf & _
                                            "        " & strPis.dPER_PIS.ToString.Replace(",", ".") & "," & vbCrLf & _
                                            "        '" & Replace(strPis.sFLAG_PIS, "'", "''") & "'," & vbCrLf & _
                                            "        GETDATE())" & vbCrLf & _
                                            "  END" & vbCrLf & vbCrLf
                End If
                ' Regime, and situation in the next block, are keyed on code alone. When the code
                ' already exists, the stored description is kept even if sDSC_REGIME differs,
                ' because IF NOT EXISTS only guards an insert and never updates.
                If strRegime.sCOD_REGIME <> String.Empty Then
                    InsertOperacaoFiscal &= "  IF NOT EXISTS (SELECT COD_REGIME   FROM TB_REGIME " & _
                                            " WHERE COD_REGIME='" & Replace(strRegime.sCOD_REGIME, "'", "''") & "' )" & vbCrLf & _
                                            "  BEGIN" & vbCrLf & _
                                            "     INSERT INTO TB_REGIME(" & vbCrLf & _
                                            "        COD_REGIME," & vbCrLf & _
                                            "        DSC_REGIME," & vbCrLf & _
                                            "        DTA_ULT_ALTERACAO" & vbCrLf & _
                                            "     )VALUES(" & vbCrLf & _
                                            "        '" & Replace(strRegime.sCOD_REGIME, "'", "''") & "', " & vbCrLf & _
                                            "        '" & Replace(strRegime.sDSC_REGIME, "'", "''") & "', " & vbCrLf & _
                                            "        GETDATE()) " & vbCrLf & _
                                            "  END" & vbCrLf & vbCrLf
                End If
                ' All lookup blocks are emitted before the main insert, so within one batch they
                ' have already run by the time the TB_OPERACAO_FISCAL insert executes.
                If strSituacao.sCOD_SITUACAO <> String.Empty Then
                    InsertOperacaoFiscal &= "  IF NOT EXISTS (SELECT COD_SITUACAO FROM TB_SITUACAO " & _
                                            "WHERE COD_SITUACAO ='" & Replace(strSituacao.sCOD_SITUACAO, "'", "''") & "' )" & vbCrLf & _
                                            "  BEGIN" & vbCrLf & _
                                            "     INSERT INTO TB_SITUACAO(" & vbCrLf & _
                                            "        COD_SITUACAO," & vbCrLf & _
                                            "        DSC_SITUACAO," & vbCrLf & _
                                            "        DTA_ULT_ALTERACAO" & vbCrLf & _
                                            "     )VALUES(" & vbCrLf & _
                                            "        '" & Replace(strSituacao.sCOD_SITUACAO, "'", "''") & "', " & vbCrLf & _
                                            "        '" & Replace(strSituacao.sDSC_SITUACAO, "'", "''") & "'," & vbCrLf & _
                                            "        GETDATE())" & vbCrLf & _
                                            "  END" & vbCrLf & vbCrLf
                End If
                ' The CFOP id is held in a T-SQL variable whose name carries icount as a suffix,
                ' because a batch cannot declare the same variable twice. With icount = 3 the
                ' script declares @IDECFOP3, and every later reference in this call uses that
                ' name.
                InsertOperacaoFiscal &= "  DECLARE @IDECFOP" & icount & " INT" & vbCrLf
                ' This test must run before sFLG_OPERACAO is wrapped in quotes further down;
                ' afterwards the field would hold 'E' with its quotes and never equal E. The value
                ' E selects code 1102 and any other value selects 5102. If TB_CFOP has no row for
                ' the chosen code, the subquery yields NULL and so does the variable.
                If strFiscal.sFLG_OPERACAO = "E" Then
                    InsertOperacaoFiscal &= "  SELECT @IDECFOP" & icount & " = (SELECT IDE_CFOP FROM TB_CFOP WHERE COD_CFOP='1102')" & vbCrLf
                Else
                    InsertOperacaoFiscal &= "  SELECT @IDECFOP" & icount & " = (SELECT IDE_CFOP FROM TB_CFOP WHERE COD_CFOP='5102')" & vbCrLf

                End If
                ' From here each string field of strFiscal is replaced by text ready to paste into
                ' SQL. Nothing or empty becomes the bare word NULL; anything else is wrapped in
                ' single quotes with inner quotes doubled, so a'b becomes 'a''b'. After this point
                ' the fields are concatenated into the statement with no further quoting.
                If strFiscal.sCOD_CLASSIFICACAO Is Nothing OrElse strFiscal.sCOD_CLASSIFICACAO = String.Empty Then
                    strFiscal.sCOD_CLASSIFICACAO = "NULL"
                Else
                    strFiscal.sCOD_CLASSIFICACAO = "'" & Replace(strFiscal.sCOD_CLASSIFICACAO, "'", "''") & "'"
                End If
                If strFiscal.sCOD_COFINS Is Nothing OrElse strFiscal.sCOD_COFINS = String.Empty Then
                    strFiscal.sCOD_COFINS = "NULL"
                Else
                    strFiscal.sCOD_COFINS = "'" & Replace(strFiscal.sCOD_COFINS, "'", "''") & "'"
                End If
                If strFiscal.sCOD_LOJA Is Nothing OrElse strFiscal.sCOD_LOJA = String.Empty Then
                    strFiscal.sCOD_LOJA = "NULL"
                Else
                    strFiscal.sCOD_LOJA = "'" & Replace(strFiscal.sCOD_LOJA, "'", "''") & "'"
                End If
                If strFiscal.sCOD_MVA Is Nothing OrElse strFiscal.sCOD_MVA = String.Empty Then
                    strFiscal.sCOD_MVA = "NULL"
                Else
                    strFiscal.sCOD_MVA = "'" & Replace(strFiscal.sCOD_MVA, "'", "''") & "'"
                End If
                If strFiscal.sCOD_ORIGEM Is Nothing OrElse strFiscal.sCOD_ORIGEM = String.Empty Then
                    strFiscal.sCOD_ORIGEM = "NULL"
                Else
                    strFiscal.sCOD_ORIGEM = "'" & Replace(strFiscal.sCOD_ORIGEM, "'", "''") & "'"
                End If
                If strFiscal.sCOD_PIS Is Nothing OrElse strFiscal.sCOD_PIS = String.Empty Then
                    strFiscal.sCOD_PIS = "NULL"
                Else
                    strFiscal.sCOD_PIS = "'" & Replace(strFiscal.sCOD_PIS, "'", "''") & "'"
                End If
                If strFiscal.sCOD_SITUACAO Is Nothing OrElse strFiscal.sCOD_SITUACAO = String.Empty Then
                    strFiscal.sCOD_SITUACAO = "NULL"
                Else
                    strFiscal.sCOD_SITUACAO = "'" & Replace(strFiscal.sCOD_SITUACAO, "'", "''") & "'"
                End If
                If strFiscal.sCOD_TRIBUTACAO Is Nothing OrElse strFiscal.sCOD_TRIBUTACAO = String.Empty Then
                    strFiscal.sCOD_TRIBUTACAO = "NULL"
                Else
                    strFiscal.sCOD_TRIBUTACAO = "'" & Replace(strFiscal.sCOD_TRIBUTACAO, "'", "''") & "'"
                End If
                If strFiscal.sDSC_OPERACAO Is Nothing OrElse strFiscal.sDSC_OPERACAO = String.Empty Then
                    strFiscal.sDSC_OPERACAO = "NULL"
                Else
                    strFiscal.sDSC_OPERACAO = "'" & Replace(strFiscal.sDSC_OPERACAO, "'", "''") & "'"
                End If
                If strFiscal.sFLG_CGCPF Is Nothing OrElse strFiscal.sFLG_CGCPF = String.Empty Then
                    strFiscal.sFLG_CGCPF = "NULL"
                Else
                    strFiscal.sFLG_CGCPF = "'" & Replace(strFiscal.sFLG_CGCPF, "'", "''") & "'"
                End If
                If strFiscal.sFLG_COFINS Is Nothing OrElse strFiscal.sFLG_COFINS = String.Empty Then
                    strFiscal.sFLG_COFINS = "NULL"
                Else
                    strFiscal.sFLG_COFINS = "'" & Replace(strFiscal.sFLG_COFINS, "'", "''") & "'"
                End If
                If strFiscal.sFLG_DEFAULT Is Nothing OrElse strFiscal.sFLG_DEFAULT = String.Empty Then
                    strFiscal.sFLG_DEFAULT = "NULL"
                Else
                    strFiscal.sFLG_DEFAULT = "'" & Replace(strFiscal.sFLG_DEFAULT, "'", "''") & "'"
                End If
                If strFiscal.sFLG_ESTADO Is Nothing OrElse strFiscal.sFLG_ESTADO = String.Empty Then
                    strFiscal.sFLG_ESTADO = "NULL"
                Else
                    strFiscal.sFLG_ESTADO = "'" & Replace(strFiscal.sFLG_ESTADO, "'", "''") & "'"
                End If
                ' This is the same flag read by the CFOP choice above; it is converted only here,
                ' after that comparison has already been made on the raw value.
                If strFiscal.sFLG_OPERACAO Is Nothing OrElse strFiscal.sFLG_OPERACAO = String.Empty Then
                    strFiscal.sFLG_OPERACAO = "NULL"
                Else
                    strFiscal.sFLG_OPERACAO = "'" & Replace(strFiscal.sFLG_OPERACAO, "'", "''") & "'"
                End If
                If strFiscal.sFLG_PIS Is Nothing OrElse strFiscal.sFLG_PIS = String.Empty Then
                    strFiscal.sFLG_PIS = "NULL"
                Else
                    strFiscal.sFLG_PIS = "'" & Replace(strFiscal.sFLG_PIS, "'", "''") & "'"
                End If
                If strFiscal.sFLG_PRINCIPAL Is Nothing OrElse strFiscal.sFLG_PRINCIPAL = String.Empty Then
                    strFiscal.sFLG_PRINCIPAL = "NULL"
                Else
                    strFiscal.sFLG_PRINCIPAL = "'" & Replace(strFiscal.sFLG_PRINCIPAL, "'", "''") & "'"
                End If
                If strFiscal.sFLG_TIPO_OPERACAO Is Nothing OrElse strFiscal.sFLG_TIPO_OPERACAO = String.Empty Then
                    strFiscal.sFLG_TIPO_OPERACAO = "NULL"
                Else
                    strFiscal.sFLG_TIPO_OPERACAO = "'" & Replace(strFiscal.sFLG_TIPO_OPERACAO, "'", "''") & "'"
                End If
                If strFiscal.sIDE_CFOP Is Nothing OrElse strFiscal.sIDE_CFOP = String.Empty Then
                    strFiscal.sIDE_CFOP = "NULL"
                Else
                    strFiscal.sIDE_CFOP = "'" & Replace(strFiscal.sIDE_CFOP, "'", "''") & "'"
                End If
                ' A duplicate needs the same classification, CFOP id, operation type, store, CGCPF
                ' flag and operation flag. Nullable columns use col = x OR (col IS NULL AND x IS
                ' NULL), because col = NULL is not true under standard null semantics. With an
                ' empty sCOD_LOJA the text reads COD_LOJA=NULL OR (COD_LOJA IS NULL AND NULL IS
                ' NULL), which matches rows with a null store. Tax codes and percentages are not
                ' compared, so a row differing only in those is not inserted. The VALUES list
                ' reuses the converted fields, with the numbered variable in the IDE_CFOP position
                ' and GETDATE() as the change date.
                InsertOperacaoFiscal &= "  IF NOT EXISTS (SELECT COD_CLASSIFICACAO" & vbCrLf & _
                                        "                       FROM TB_OPERACAO_FISCAL" & vbCrLf & _
                                        "                    WHERE (COD_CLASSIFICACAO =" & strFiscal.sCOD_CLASSIFICACAO & " OR (COD_CLASSIFICACAO IS NULL AND " & strFiscal.sCOD_CLASSIFICACAO & " IS NULL))" & vbCrLf & _
                                        "                       AND (IDE_CFOP=@IDECFOP" & icount & " OR (IDE_CFOP IS NULL AND @IDECFOP" & icount & " IS NULL))" & vbCrLf & _
                                        "                       AND FLG_TIPO_OPERACAO=" & strFiscal.sFLG_TIPO_OPERACAO & vbCrLf & _
                                        "                       AND (COD_LOJA=" & strFiscal.sCOD_LOJA & " OR (COD_LOJA IS NULL AND " & strFiscal.sCOD_LOJA & " IS NULL))" & vbCrLf & _
                                        "                       AND (FLG_CGCPF=" & strFiscal.sFLG_CGCPF & " OR (FLG_CGCPF IS NULL AND " & strFiscal.sFLG_CGCPF & " IS NULL))" & vbCrLf & _
                                        "                       AND FLG_OPERACAO=" & strFiscal.sFLG_OPERACAO & ")" & vbCrLf & _
                                        "  BEGIN" & vbCrLf & _
                                        "     INSERT INTO TB_OPERACAO_FISCAL(" & vbCrLf & _
                                        "        COD_CLASSIFICACAO," & vbCrLf & _
                                        "        IDE_CFOP," & vbCrLf & _
                                        "        COD_TRIBUTACAO," & vbCrLf & _
                                        "        COD_SITUACAO," & vbCrLf & _
                                        "        FLG_TIPO_OPERACAO," & vbCrLf & _
                                        "        FLG_OPERACAO," & vbCrLf & _
                                        "        COD_ORIGEM," & vbCrLf & _
                                        "        COD_MVA," & vbCrLf & _
                                        "        PER_TRIBUTACAO," & vbCrLf & _
                                        "        PER_SITUACAO," & vbCrLf & _
                                        "        FLG_CGCPF," & vbCrLf & _
                                        "        FLG_PRINCIPAL," & vbCrLf & _
                                        "        FLG_ESTADO," & vbCrLf & _
                                        "        VLR_IPI," & vbCrLf & _
                                        "        DSC_OPERACAO," & vbCrLf & _
                                        "        FLG_DEFAULT," & vbCrLf & _
                                        "        COD_PIS," & vbCrLf & _
                                        "        FLG_PIS," & vbCrLf & _
                                        "        COD_COFINS," & vbCrLf & _
                                        "        FLG_COFINS," & vbCrLf & _
                                        "        COD_LOJA," & vbCrLf & _
                                        "        DTA_ULT_ALTERACAO" & vbCrLf & _
                                        "     )VALUES(" & vbCrLf & _
                                        "       " & strFiscal.sCOD_CLASSIFICACAO & "," & vbCrLf & _
                                        "        @IDECFOP" & icount & "," & vbCrLf & _
                                        "       " & strFiscal.sCOD_TRIBUTACAO & "," & vbCrLf & _
                                        "       " & strFiscal.sCOD_SITUACAO & "," & vbCrLf & _
                                        "       " & strFiscal.sFLG_TIPO_OPERACAO & "," & vbCrLf & _
                                        "       " & strFiscal.sFLG_OPERACAO & "," & vbCrLf & _
                                        "       " & strFiscal.sCOD_ORIGEM & "," & vbCrLf & _
                                        "       " & strFiscal.sCOD_MVA & "," & vbCrLf & _
                                        "       " & strFiscal.dPER_TRIBUTACAO.ToString.Replace(",", ".") & "," & vbCrLf & _
                                        "       " & strFiscal.dPER_SITUACAO.ToString.Replace(",", ".") & "," & vbCrLf & _
                                        "       " & strFiscal.sFLG_CGCPF & "," & vbCrLf & _
                                        "       " & strFiscal.sFLG_PRINCIPAL & "," & vbCrLf & _
                                        "       " & strFiscal.sFLG_ESTADO & "," & vbCrLf & _
                                        "       " & strFiscal.dVLR_IPI.ToString.Replace(",", ".") & "," & vbCrLf & _
                                        "       " & strFiscal.sDSC_OPERACAO & "," & vbCrLf & _
                                        "       " & strFiscal.sFLG_DEFAULT & "," & vbCrLf & _
                                        "       " & strFiscal.sCOD_PIS & "," & vbCrLf & _
                                        "       " & strFiscal.sFLG_PIS & "," & vbCrLf & _
                                        "       " & strFiscal.sCOD_COFINS & "," & vbCrLf & _
                                        "       " & strFiscal.sFLG_COFINS & "," & vbCrLf & _
                                        "       " & strFiscal.sCOD_LOJA & "," & vbCrLf & _
                                        "       GETDATE())" & vbCrLf & _
                                        "  END" & vbCrLf & vbCrLf
            End If
        Catch ex As Exception
            ' Any exception discards the text built so far and returns an empty string, the same
            ' result as a failed guard at the top, so callers cannot tell the two cases apart by
            ' the return value. Fields of strFiscal converted before the exception stay converted.
            InsertOperacaoFiscal = String.Empty
        End Try

    End Function

End Class
