' Builds SQL Server query text for the records 0000, 0005, 0100 and 0150. Each public Shared
' function only returns a string for the caller to execute; none of them runs a query. Every value
' spliced into a literal goes through Replace, which doubles any apostrophe. ListaSql turns a
' comma-separated list into IN-list items for Reg0150. Reg0000 and Reg0005 read one TB_EMPRESAS
' row by store code, and Reg0100 reads one TB_FABRICANTE row. Reg0150 appends several SELECT
' statements without UNION, so its batch yields one result set per block, in the order appended;
' the functions share no state and can be called in any order.
Partial Public Class Comandos_ICMS_IPI
    ''' <summary>
    ''' Returns the SELECT for record 0000 of one store. The text is only built, so a store code
    ''' with no TB_EMPRESAS row still gives a query that runs and returns no rows. Doubling
    ''' apostrophes keeps a code such as A'1 inside its literal, sent as 'A''1'.
    ''' </summary>
    Public Shared Function Reg0000(ByRef sCodLoja As String) As String
        Try
            ' COD_FIN, CPF and IM are constants, not columns. ISNUMERIC returns 0 for NULL and for
            ' text such as 'ISENTO', so IE becomes '' in both cases, while a digit-only value
            ' passes through. The LEFT join keeps the store row when TB_CEP has no match on UF and
            ' CEP. COD_MUN then falls back to a single space rather than the '' used by the other
            ' columns. NOLOCK reads without taking shared locks.
            Reg0000 = "  SELECT                                         " & vbCrLf & _
                      "   '0000' AS REG,                                " & vbCrLf & _
                      "   ISNULL(EM.COD_VERSAO,'') AS COD_VER,          " & vbCrLf & _
                      "   '0' AS COD_FIN,                               " & vbCrLf & _
                      "   ISNULL(EM.DSC_RAZAO_SOCIAL,'') AS NOME,       " & vbCrLf & _
                      "   ISNULL(EM.NRO_CNPJ,'') AS CNPJ,               " & vbCrLf & _
                      "   '' AS CPF,                                    " & vbCrLf & _
                      "   ISNULL(EM.UF,'') AS UF,                       " & vbCrLf & _
                      " CASE WHEN ISNUMERIC(EM.DSC_INSCRICAO_ESTADUAL) = 0 THEN '' " & vbCrLf & _
                      "      ELSE EM.DSC_INSCRICAO_ESTADUAL END AS IE,  " & vbCrLf & _
                      "   ISNULL(CP.COD_MUNICIPIO,' ') AS COD_MUN,      " & vbCrLf & _
                      "   '' AS IM,                                     " & vbCrLf & _
                      "   ISNULL(EM.COD_SUFRAMA,'') AS SUFRAMA,         " & vbCrLf & _
                      "   ISNULL(EM.COD_PERFIL,'') AS  IND_PERFIL,      " & vbCrLf & _
                      "   ISNULL(EM.COD_ATIVIDADE,'') AS IND_ATIV       " & vbCrLf & _
                      " FROM TB_EMPRESAS (NOLOCK) EM                    " & vbCrLf & _
                      " LEFT OUTER JOIN TB_CEP (NOLOCK)CP ON            " & vbCrLf & _
                      "   CP.DSC_MUNICIPIO = CP.DSC_MUNICIPIO And       " & vbCrLf & _
                      "   CP.UF = EM.UF And                             " & vbCrLf & _
                      "   CP.NRO_CEP = EM.NRO_CEP                       " & vbCrLf & _
                      " WHERE                                           " & vbCrLf & _
                      " EM.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "'                 " & vbCrLf

        Catch ex As Exception
            ' The message is prefixed with the function name and a line break so the caller's
            ' error text shows which builder failed; only ex.Message is carried into the new
            ' exception.
            Throw New Exception("Reg0000 -" & vbCrLf & ex.Message)

        Finally


        End Try
    End Function

    Public Shared Function Reg0005(ByRef sCodLoja As String) As String
        Try

            ' Uses the same store filter as Reg0000, but without NOLOCK. FONE and FAX each join
            ' area code and number with ISNULL on both parts, so a missing part simply drops out.
            ' A NULL DDD with number 33334444 yields '33334444', and two NULLs yield ''. COMPL is
            ' always ''.
            Reg0005 = " SELECT                                             " & vbCrLf & _
                      " '0005'  AS REG,                                    " & vbCrLf & _
                      " ISNULL(EM1.DSC_LOJA,'') AS FANTASIA,               " & vbCrLf & _
                      " ISNULL(EM1.NRO_CEP,'') AS CEP,                     " & vbCrLf & _
                      " ISNULL(EM1.DSC_ENDERECO,'') AS ENDE,               " & vbCrLf & _
                      " ISNULL(EM1.NRO_IMOVEL,'') AS NUM,                  " & vbCrLf & _
                      " '' AS COMPL,                                       " & vbCrLf & _
                      " ISNULL(EM1.DSC_BAIRRO,'') AS BAIRRO,               " & vbCrLf & _
                      " (ISNULL(EM1.NRO_DDD,'') + ISNULL(EM1.NRO_TELEFONE,'')) AS FONE," & vbCrLf & _
                      " (ISNULL(EM1.DDD_FAX,'') + ISNULL(EM1.NRO_FAX,'')) AS FAX," & vbCrLf & _
                      " ISNULL(EM1.DSC_EMAIL,'') AS EMAIL                  " & vbCrLf & _
                      " FROM TB_EMPRESAS EM1                               " & vbCrLf & _
                      " WHERE                                              " & vbCrLf & _
                      " EM1.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "'                   " & vbCrLf

        Catch ex As Exception
            Throw New Exception("Reg0005 -" & vbCrLf & ex.Message)

        Finally


        End Try
    End Function

    ''' <summary>
    ''' Takes no input and returns the SELECT for record 0100, drawn from the TB_FABRICANTE row
    ''' typed 'C' with status 'A'.
    ''' </summary>
    Public Shared Function Reg0100() As String
        Try

            ' TOP(1) with no ORDER BY returns one of the matching rows, so only one is reported
            ' however many qualify. CPF receives CNPJCPF whatever its length, while CNPJ is filled
            ' only when it is exactly 14 characters. A 14-character value therefore appears in
            ' both columns, and an 11-character one only in CPF. CRC is taken from
            ' INSCRICAO_ESTADUAL. COD_MUNI comes from TB_CEP matched on CEP, UF and municipality
            ' name, and is '' when none matches.
            Reg0100 = " SELECT TOP(1)                           " & vbCrLf & _
                      " '0100' AS REG_100,                      " & vbCrLf & _
                      " ISNULL(FAB.DSC_RAZAO, '') AS NOME,      " & vbCrLf & _
                      " ISNULL(FAB.CNPJCPF,'') AS CPF,          " & vbCrLf & _
                      " ISNULL(FAB.INSCRICAO_ESTADUAL,'') AS CRC,  " & vbCrLf & _
                      "  CASE WHEN LEN(FAB.CNPJCPF) = 14 THEN FAB.CNPJCPF ELSE '' END AS CNPJ, " & vbCrLf & _
                      " ISNULL(FAB.NRO_CEP,'') AS CEP,          " & vbCrLf & _
                      " ISNULL(FAB.DSC_ENDERECO,'') AS ENDE,    " & vbCrLf & _
                      " '' AS NUM,                              " & vbCrLf & _
                      " ''AS COMPL,                             " & vbCrLf & _
                      " ISNULL(FAB.DSC_BAIRRO,'') AS BAIRRO,    " & vbCrLf & _
                      " (ISNULL(FAB.DDD_TELEFONE,'') + ISNULL(FAB.NRO_TELEFONE,'')) AS FONE," & vbCrLf & _
                      " (ISNULL(FAB.DDD_TELEFONE,'') + ISNULL(FAB.NRO_FAX,'')) AS FAX," & vbCrLf & _
                      " ISNULL(FAB.DSC_EMAIL,'') AS EMAIL,      " & vbCrLf & _
                      " ISNULL(CP.COD_MUNICIPIO,'') AS COD_MUNI, " & vbCrLf & _
                      " ISNULL(FAB.DSC_SITE,'') AS DSC_CONTAB_COMPL " & vbCrLf & _
                      " FROM TB_FABRICANTE (NOLOCK) FAB         " & vbCrLf & _
                      " LEFT OUTER JOIN TB_CEP(NOLOCK)  CP ON   " & vbCrLf & _
                      " CP.NRO_CEP = FAB.NRO_CEP And            " & vbCrLf & _
                      " CP.UF = FAB.UF And                      " & vbCrLf & _
                      " CP.DSC_MUNICIPIO = FAB.DSC_MUNICIPIO    " & vbCrLf & _
                      " WHERE                                   " & vbCrLf & _
                      " FAB.COD_TIPO_FABRICANTE ='C' AND        " & vbCrLf & _
                      " FAB.STATUS_FABRICANTE ='A'              " & vbCrLf

        Catch ex As Exception
            Throw New Exception("Reg0100 -" & vbCrLf & ex.Message)

        Finally


        End Try
    End Function

    ''' <summary>
    ''' Appends four or five SELECT statements with no UNION, so executing the text yields separate
    ''' result sets in this order: suppliers from notes, customers from notes, other note partners,
    ''' customers identified on sales, and banks when s1601 is "S". Every block filters on the store
    ''' and on the day range and groups away repeats. sFornecedor narrows only the first block and
    ''' sCodPix is used only by the bank block. Nothing merges the result sets, so one COD_PART can
    ''' appear in more than one of them.
    ''' </summary>
    Public Shared Function Reg0150(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, sFornecedor As String, ByVal sCodPix As String, ByVal s1601 As String) As String
        Try

            ' Starting from an empty string lets every block, including the optional ones, be
            ' added with &=.
            Reg0150 = ""
            ' Joins notes to their movement rows and to TB_FABRICANTE by COD_RELACIONA. Because
            ' the WHERE tests IM columns, notes with no matching movement row drop out even though
            ' the join is LEFT. The dates get " 00:00:00" and " 23:59:59" appended, so they must
            ' carry no time part; equal start and end cover that whole day. CNPJCPF goes to CNPJ
            ' when longer than 11 characters and to CPF otherwise: 14 characters fill CNPJ, 11
            ' fill CPF, and NULL gives '' in both. Unlike the later note blocks, this one tests
            ' neither FLAG_RELACIONA nor item status.
            Reg0150 &= " /*************FORNECEDORES   ************************/" & vbCrLf & _
                                  "	SELECT 		                                              " & vbCrLf & _
                                  "	 '0150' AS REG_0150,                                   	 " & vbCrLf & _
                                  "	 NTA.COD_RELACIONA AS COD_PART,                        	 " & vbCrLf & _
                                  "	 ISNULL(FA.DSC_FANTASIA,'') AS NOME,                   	 " & vbCrLf & _
                                  "	 '1058' AS COD_PAIS,                                   	 " & vbCrLf & _
                                  "	 CASE WHEN LEN(ISNULL(FA.CNPJCPF,'')) > 11 THEN ISNULL(FA.CNPJCPF,'') ELSE '' END AS CNPJ, " & vbCrLf & _
                                  "	 CASE WHEN LEN(ISNULL(FA.CNPJCPF,'')) <= 11 THEN ISNULL(FA.CNPJCPF,'') ELSE '' END AS CPF, " & vbCrLf & _
                                  "	 ISNULL(FA.INSCRICAO_ESTADUAL,'') AS IE,               	 " & vbCrLf & _
                                  "	 CP.COD_MUNICIPIO AS  COD_MUN ,     	                   " & vbCrLf & _
                                  "	 '' AS SUFRAMA,                                        	 " & vbCrLf & _
                                  "	 ISNULL(FA.DSC_ENDERECO,'') AS ENDE,                   	 " & vbCrLf & _
                                  "	 '' AS NUM,                                            	 " & vbCrLf & _
                                  "	 '' AS COMPL,                                          	 " & vbCrLf & _
                                  "	 ISNULL(FA.DSC_BAIRRO,'') AS BAIRRO                       " & vbCrLf & _
                                  "	 FROM TB_NOTA NTA		                                     " & vbCrLf & _
                                  "	 LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO IM ON		          " & vbCrLf & _
                                  "		 IM.COD_LOJA = NTA.COD_LOJA AND	                      " & vbCrLf & _
                                  "		 IM.DTA_MOVIMENTACAO = NTA.DTA_HRA_NOTA AND	          " & vbCrLf & _
                                  "		 IM.NRO_MOVIMENTACAO = NTA.NRO_NOTA 	                " & vbCrLf & _
                                  "	 LEFT OUTER JOIN TB_FABRICANTE FA ON		                " & vbCrLf & _
                                  "		 FA.COD_FABRICANTE = NTA.COD_RELACIONA	                " & vbCrLf & _
                                  "	 LEFT OUTER JOIN TB_CEP CP ON		                         " & vbCrLf & _
                                  "	    CP.UF = FA.UF AND		                               " & vbCrLf & _
                                  "		CP.NRO_CEP = FA.NRO_CEP 	                            " & vbCrLf & _
                                  "	 WHERE		                                              " & vbCrLf & _
                                  "		 IM.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "' AND	                " & vbCrLf & _
                                  "		 IM.FLG_MOVIMENTACAO = 'R' AND	                         " & vbCrLf & _
                                  "		 IM.DTA_MOVIMENTACAO >= '" & Replace(sDtaInicial, "'", "''") & " 00:00:00' AND 	 " & vbCrLf & _
                                  "		 IM.DTA_MOVIMENTACAO <='" & Replace(sDtaFinal, "'", "''") & " 23:59:59' AND " & vbCrLf & _
                                  "     ISNULL(NTA.NRO_MODELO,'') IN ('06','28','29','66','55','65')" & vbCrLf

            ' The exclusion lands after the first block's WHERE and before its GROUP BY, so it
            ' narrows only the supplier result set. An empty sFornecedor adds nothing.
            If sFornecedor <> String.Empty Then
                ' The previous fragment ends without AND, so the clause supplies its own. ListaSql
                ' decides per item whether it is quoted.
                Reg0150 &= " AND NTA.COD_RELACIONA NOT IN (" & ListaSql(sFornecedor) & ")" & vbCrLf
            End If

            ' Lists every non-constant selected column, so a supplier with many notes and items in
            ' the period comes back as one row.
            Reg0150 &= "	 GROUP BY		                                           " & vbCrLf & _
                                          "		 NTA.COD_RELACIONA,	                                  " & vbCrLf & _
                                          "		 FA.DSC_FANTASIA,	                                     " & vbCrLf & _
                                          "		 FA.CNPJCPF,	                                        " & vbCrLf & _
                                          "		 FA.INSCRICAO_ESTADUAL,	                               " & vbCrLf & _
                                          "		 CP.COD_MUNICIPIO,	                                  " & vbCrLf & _
                                          "		 FA.DSC_ENDERECO,	                                     " & vbCrLf & _
                                          "		 FA.DSC_BAIRRO	                                        " & vbCrLf

            ' Selects customers referenced directly by notes, keyed 'C'+COD_RELACIONA so their
            ' codes differ from the unprefixed supplier codes: customer 123 becomes 'C123'. Only
            ' notes with FLAG_RELACIONA 'C', a non-empty COD_RELACIONA, IM flag 'N' and item
            ' status other than 'C' qualify. A NULL status is read as 'Q' and kept. IE is always
            ' ''.
            Reg0150 &= " /*************SAIDA TIPO 5929************************/" & vbCrLf & _
                  " SELECT " & vbCrLf & _
                  "       '0150' AS REG_0150, " & vbCrLf & _
                  "       'C'+NTA.COD_RELACIONA AS COD_PART, " & vbCrLf & _
                  "       ISNULL(CL.NOME_FANTASIA, '') AS NOME, " & vbCrLf & _
                  "       '1058' AS COD_PAIS, " & vbCrLf & _
                  "       CASE WHEN LEN(ISNULL(CL.CNPJ_CPF, '')) > 11 THEN ISNULL(CL.CNPJ_CPF, '') ELSE '' END AS CNPJ, " & vbCrLf & _
                  "       CASE WHEN LEN(ISNULL(CL.CNPJ_CPF, '')) <= 11 THEN ISNULL(CL.CNPJ_CPF, '') ELSE '' END AS CPF, " & vbCrLf & _
                  "       '' AS IE, " & vbCrLf & _
                  "       CP.COD_MUNICIPIO AS COD_MUN, " & vbCrLf & _
                  "       '' AS SUFRAMA, " & vbCrLf & _
                  "       ISNULL(CL.NOME_LOGRADOURO, '') AS ENDE, " & vbCrLf & _
                  "       ISNULL(CL.NRO_IMOVEL, '') AS NUM, " & vbCrLf & _
                  "       '' AS COMPL, " & vbCrLf & _
                  "       ISNULL(CL.BAIRRO, '') AS BAIRRO " & vbCrLf & _
                  "    FROM " & vbCrLf & _
                  "       TB_NOTA NTA (NOLOCK) " & vbCrLf & _
                  "    LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO IM (NOLOCK) ON" & vbCrLf & _
                  "       IM.COD_LOJA = NTA.COD_LOJA AND " & vbCrLf & _
                  "       IM.DTA_MOVIMENTACAO = NTA.DTA_HRA_NOTA AND " & vbCrLf & _
                  "       IM.NRO_MOVIMENTACAO = NTA.NRO_NOTA " & vbCrLf & _
                  "    LEFT OUTER JOIN TB_CLIENTE CL (NOLOCK) ON " & vbCrLf & _
                  "       CL.COD_CLIENTE = NTA.COD_RELACIONA " & vbCrLf & _
                  "    LEFT OUTER JOIN TB_CEP CP (NOLOCK) ON " & vbCrLf & _
                  "       CP.UF = CL.UF AND " & vbCrLf & _
                  "       CP.NRO_CEP = CL.NRO_CEP " & vbCrLf & _
                  "    WHERE " & vbCrLf & _
                  "       IM.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf & _
                  "       IM.FLG_MOVIMENTACAO in ('N') AND " & vbCrLf & _
                  "       IM.DTA_MOVIMENTACAO >= '" & Replace(sDtaInicial, "'", "''") & " 00:00:00' AND " & vbCrLf & _
                  "       IM.DTA_MOVIMENTACAO <= '" & Replace(sDtaFinal, "'", "''") & " 23:59:59' AND " & vbCrLf & _
                  "       ISNULL(NTA.COD_RELACIONA, '') <> ''  AND " & vbCrLf & _
                  "       ISNULL(NTA.FLAG_RELACIONA,'') IN ('C') AND " & vbCrLf & _
                  "       ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND   " & vbCrLf & _
                  "       ISNULL(NTA.NRO_MODELO,'')  IN ('06','28','29','66','55','65') " & vbCrLf

            ' CNPJ and CPF are both derived from CL.CNPJ_CPF alone, so grouping on that raw column
            ' is enough.
            Reg0150 &= "    GROUP BY	" & vbCrLf & _
                       "       NTA.COD_RELACIONA, " & vbCrLf & _
                       "       CL.NOME_FANTASIA, " & vbCrLf & _
                       "       CL.CNPJ_CPF, " & vbCrLf & _
                       "       CP.COD_MUNICIPIO, " & vbCrLf & _
                       "       CL.NOME_LOGRADOURO, " & vbCrLf & _
                       "       CL.NRO_IMOVEL, " & vbCrLf & _
                       "       CL.BAIRRO " & vbCrLf & _
                       " " & vbCrLf

            ' Covers notes with FLAG_RELACIONA 'F', 'L' or 'T'. For 'L' and 'T', name, CNPJ,
            ' address and district come from TB_EMPRESAS matched by store code, with CPF forced to
            ' ''. For 'F' they come from TB_FABRICANTE, split into CNPJ or CPF by length. The CEP
            ' join uses E1's UF and CEP only for 'L'; 'T' and 'F' rows look up FA's.
            ' E1.DSC_FANTASIA and E1.NRO_CNPJ have no ISNULL, so an 'L' or 'T' row with no E1
            ' match gives NULL there.
            Reg0150 &= " /*************NOTAs OUTROS ************************/" & vbCrLf & _
                  " SELECT " & vbCrLf & _
                  "       '0150' AS REG_0150, " & vbCrLf & _
                  "       NTA.COD_RELACIONA AS COD_PART, " & vbCrLf & _
                  "       CASE WHEN NTA.FLAG_RELACIONA IN ('L','T') THEN E1.DSC_FANTASIA ELSE ISNULL(FA.DSC_FANTASIA, '') END AS NOME, " & vbCrLf & _
                  "       '1058' AS COD_PAIS, " & vbCrLf & _
                  "       CASE WHEN NTA.FLAG_RELACIONA IN ('L','T') THEN E1.NRO_CNPJ  ELSE CASE WHEN LEN(ISNULL(FA.CNPJCPF, '')) > 11 THEN ISNULL(FA.CNPJCPF, '') ELSE '' END END AS CNPJ, " & vbCrLf & _
                  "       CASE WHEN NTA.FLAG_RELACIONA IN ('L','T') THEN '' ELSE CASE WHEN LEN(ISNULL(FA.CNPJCPF, '')) <= 11 THEN ISNULL(FA.CNPJCPF, '') ELSE '' END END AS CPF, " & vbCrLf & _
                  "       '' AS IE, " & vbCrLf & _
                  "       CP.COD_MUNICIPIO AS COD_MUN, " & vbCrLf & _
                  "       '' AS SUFRAMA, " & vbCrLf & _
                  "       CASE WHEN NTA.FLAG_RELACIONA IN ('L','T') THEN ISNULL(E1.DSC_ENDERECO,'')  ELSE ISNULL(FA.DSC_ENDERECO, '') END AS ENDE, " & vbCrLf & _
                  "       '' AS NUM, " & vbCrLf & _
                  "       '' AS COMPL, " & vbCrLf & _
                  "       CASE WHEN NTA.FLAG_RELACIONA IN ('L','T') THEN ISNULL(E1.DSC_BAIRRO,'') ELSE ISNULL(FA.DSC_BAIRRO, '') END AS BAIRRO " & vbCrLf & _
                  "    FROM " & vbCrLf & _
                  "       TB_NOTA NTA (NOLOCK) " & vbCrLf & _
                  "    LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO IM (NOLOCK) ON" & vbCrLf & _
                  "       IM.COD_LOJA = NTA.COD_LOJA AND " & vbCrLf & _
                  "       IM.DTA_MOVIMENTACAO = NTA.DTA_HRA_NOTA AND " & vbCrLf & _
                  "       IM.NRO_MOVIMENTACAO = NTA.NRO_NOTA " & vbCrLf & _
                  "    LEFT OUTER JOIN TB_FABRICANTE FA (NOLOCK) ON " & vbCrLf & _
                  "       FA.COD_FABRICANTE = NTA.COD_RELACIONA " & vbCrLf & _
                  "    LEFT OUTER JOIN TB_EMPRESAS E1  (NOLOCK) ON " & vbCrLf & _
                  "       E1.COD_LOJA = NTA.COD_RELACIONA " & vbCrLf & _
                  "    LEFT OUTER JOIN TB_CEP CP (NOLOCK) ON " & vbCrLf & _
                  "       CP.UF = CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN E1.UF ELSE FA.UF END AND " & vbCrLf & _
                  "       CP.NRO_CEP = CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN E1.NRO_CEP ELSE FA.NRO_CEP END  " & vbCrLf & _
                  "    WHERE " & vbCrLf & _
                  "       IM.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf & _
                  "       IM.FLG_MOVIMENTACAO in ('N') AND " & vbCrLf & _
                  "       IM.DTA_MOVIMENTACAO >= '" & Replace(sDtaInicial, "'", "''") & " 00:00:00' AND " & vbCrLf & _
                  "       IM.DTA_MOVIMENTACAO <= '" & Replace(sDtaFinal, "'", "''") & " 23:59:59' AND " & vbCrLf & _
                  "       ISNULL(NTA.COD_RELACIONA, '') <> ''  AND " & vbCrLf & _
                  "       ISNULL(NTA.FLAG_RELACIONA,'') IN ('F','L','T') AND " & vbCrLf & _
                  "       ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND " & vbCrLf & _
                  "       ISNULL(NTA.NRO_MODELO,'') IN ('06','28','29','66','55','65')  " & vbCrLf

            ' SQL Server cannot group by a SELECT alias, so each CASE is repeated exactly as
            ' written in the SELECT list. Changing one without the other can leave a selected
            ' expression that matches no grouped one, which SQL Server rejects.
            Reg0150 &= "    GROUP BY	" & vbCrLf & _
                       "       NTA.COD_RELACIONA, " & vbCrLf & _
                       "       CASE WHEN NTA.FLAG_RELACIONA IN ('L','T') THEN E1.DSC_FANTASIA ELSE ISNULL(FA.DSC_FANTASIA, '') END, " & vbCrLf & _
                       "       CASE WHEN NTA.FLAG_RELACIONA IN ('L','T') THEN E1.NRO_CNPJ  ELSE CASE WHEN LEN(ISNULL(FA.CNPJCPF, '')) > 11 THEN ISNULL(FA.CNPJCPF, '') ELSE '' END END, " & vbCrLf & _
                       "	                          CASE WHEN NTA.FLAG_RELACIONA IN ('L','T') THEN '' ELSE CASE WHEN LEN(ISNULL(FA.CNPJCPF, '')) <= 11 THEN ISNULL(FA.CNPJCPF, '') ELSE '' END END, " & vbCrLf & _
                       "       CP.COD_MUNICIPIO, " & vbCrLf & _
                       "       CASE WHEN NTA.FLAG_RELACIONA IN ('L','T') THEN ISNULL(E1.DSC_ENDERECO,'')  ELSE ISNULL(FA.DSC_ENDERECO, '') END, " & vbCrLf & _
                       "       CASE WHEN NTA.FLAG_RELACIONA IN ('L','T') THEN ISNULL(E1.DSC_BAIRRO,'') ELSE ISNULL(FA.DSC_BAIRRO, '') END " & vbCrLf & _
                       " " & vbCrLf

            ' Starts from sale movements flagged 'V' and reaches the customer through
            ' TB_DADOS_VENDAS rows flagged 'I'. The note is reached through VD.IDE_NOTA. The IS
            ' NOT NULL tests drop sales with no note or no identified customer. COD_PART carries
            ' the same 'C' prefix as the note-customer block, so one customer can appear in both
            ' result sets with the same code. This fragment ends with AND, so the next append must
            ' follow it directly.
            Reg0150 &= " /************** CLIENTE IDENTIFICADOS *************/        " & vbCrLf & _
                                  "	SELECT 	                                                    " & vbCrLf & _
                                  "	'0150' AS REG_0150,                                   	    " & vbCrLf & _
                                  "	'C'+DV.COD_CLIENTE  AS COD_PART,                          	    " & vbCrLf & _
                                  "	ISNULL(CL.NOME_FANTASIA,'') AS NOME,                  	    " & vbCrLf & _
                                  "	'1058' AS COD_PAIS,                                   	    " & vbCrLf & _
                                  "	CASE WHEN LEN(ISNULL(CL.CNPJ_CPF,'')) > 11 THEN ISNULL(CL.CNPJ_CPF,'') ELSE '' END AS CNPJ,                                           	    " & vbCrLf & _
                                  "	CASE WHEN LEN(ISNULL(CL.CNPJ_CPF,'')) <= 11 THEN ISNULL(CL.CNPJ_CPF,'') ELSE '' END AS CPF, " & vbCrLf & _
                                  "	'' AS IE,                                             	    " & vbCrLf & _
                                  "	CP.COD_MUNICIPIO  AS COD_MUN ,                      	       " & vbCrLf & _
                                  "	'' AS SUFRAMA,                                        	    " & vbCrLf & _
                                  "	ISNULL(CL.NOME_LOGRADOURO ,'') AS ENDE,               	    " & vbCrLf & _
                                  "	ISNULL(CL.NRO_IMOVEL,'')  AS NUM,                     	    " & vbCrLf & _
                                  "	'' AS COMPL,                                          	    " & vbCrLf & _
                                  "	ISNULL(CL.BAIRRO ,'') AS BAIRRO  	                         " & vbCrLf & _
                                  "	FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                	    " & vbCrLf & _
                                  "	LEFT OUTER JOIN TB_VENDAS  (NOLOCK)  VD ON            	    " & vbCrLf & _
                                  "	    VD.COD_LOJA = IM.COD_LOJA And                  	       " & vbCrLf & _
                                  "	    VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And     	       " & vbCrLf & _
                                  "	    VD.NRO_VENDA = IM.NRO_MOVIMENTACAO	                      " & vbCrLf & _
                                  "	LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK)  DV ON       	    " & vbCrLf & _
                                  "	    DV.COD_LOJA = IM.COD_LOJA AND                  	       " & vbCrLf & _
                                  "	    DV.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO AND     	       " & vbCrLf & _
                                  "	    DV.NRO_VENDA = IM.NRO_MOVIMENTACAO AND         	       " & vbCrLf & _
                                  "	    DV.FLG_DADOS_VENDAS IN ('I')  	                         " & vbCrLf & _
                                  "	LEFT OUTER JOIN  TB_NOTA (NOLOCK) NTA ON              	    " & vbCrLf & _
                                  "	    NTA.COD_LOJA = VD.COD_LOJA And                 	       " & vbCrLf & _
                                  "	    NTA.IDE_NOTA = VD.IDE_NOTA                     	       " & vbCrLf & _
                                  "	LEFT OUTER JOIN TB_CLIENTE  (NOLOCK) CL ON            	    " & vbCrLf & _
                                  "	    CL.COD_CLIENTE = DV.COD_CLIENTE 	                      " & vbCrLf & _
                                  "	LEFT OUTER JOIN TB_CEP CP ON 	                               " & vbCrLf & _
                                  "	   CP.NRO_CEP = CL.NRO_CEP AND	                            " & vbCrLf & _
                                  "	   CP.UF = CL.UF 	                                           " & vbCrLf & _
                                  "  LEFT OUTER JOIN TB_CFEC (NOLOCK) CF ON                       " & vbCrLf & _
                                  "     CF.COD_LOJA = VD.COD_LOJA And                             " & vbCrLf & _
                                  "     CF.DTA_HRA_VENDA = VD.DTA_HRA_VENDA AnD                   " & vbCrLf & _
                                  "     CF.NRO_VENDA = VD.NRO_VENDA                               " & vbCrLf & _
                                  "	WHERE                                                 	    " & vbCrLf & _
                                  "	 IM.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "' AND                   	    " & vbCrLf & _
                                  "	 IM.FLG_MOVIMENTACAO ='V' AND                              	 " & vbCrLf & _
                                  "	 IM.DTA_MOVIMENTACAO >= '" & Replace(sDtaInicial, "'", "''") & " 00:00:00' AND 	 " & vbCrLf & _
                                  "	 IM.DTA_MOVIMENTACAO <= '" & Replace(sDtaFinal, "'", "''") & " 23:59:59' 	AND    " & vbCrLf & _
                                  "   VD.IDE_NOTA Is Not NULL And                                 " & vbCrLf & _
                                  "   DV.COD_CLIENTE Is Not NULL AND " & vbCrLf & _
                                  "  ISNULL(NTA.COD_RELACIONA, '') <> ''  AND " & vbCrLf & _
                                  "  ISNULL(NTA.FLAG_RELACIONA,'') = 'C' AND " & vbCrLf & _
                                  "  ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C')  AND " & vbCrLf & _
                                  "  ISNULL(NTA.NRO_MODELO,'') IN ('06','28','29','66','55','65') AND " & vbCrLf

            ' A sale with no TB_CFEC row passes, since its NULL model becomes ''. Only sales whose
            ' CFEC row has model '59' are dropped.
            Reg0150 &= "  ISNULL(CF.NRO_MODELO,'') NOT IN ('59')                       " & vbCrLf & _
                                  "	GROUP BY                                	                   " & vbCrLf & _
                                  "	 DV.COD_CLIENTE,                          	                " & vbCrLf & _
                                  "	 CL.NOME_FANTASIA,                                           " & vbCrLf & _
                                  "   CNPJ_CPF,                                                   " & vbCrLf & _
                                  "	 CP.COD_MUNICIPIO,                                           " & vbCrLf & _
                                  "	 CL.NOME_LOGRADOURO,                         	             " & vbCrLf & _
                                  "	 CL.NRO_IMOVEL,                                              " & vbCrLf & _
                                  "	 CL.BAIRRO	                                                 " & vbCrLf


            ' Bank participants are added only when s1601 is exactly "S". Payment methods '3' and
            ' '6' take the bank of the payment row's own financial title. Method '12' uses sCodPix
            ' as the bank code.
            ' Bank columns fall back from B to BPIX, the row for sCodPix.
            If s1601 = "S" Then
                ' Each payment row reaches its financial title on store, payment number, timestamp
                ' and IDE_SEQFIS, and B is that title's bank. BPIX is joined on the constant
                ' sCodPix, so every row carries the same fallback columns. COD_PART is 'V' plus
                ' the bank code: title bank B1 gives 'VB1'. With SQL Server's default null
                ' concatenation, a '3' or '6' payment with no title bank gives NULL. For '12',
                ' COD_PART always uses sCodPix, yet NOME and address still prefer B when the title
                ' names a bank. Municipality is tried in TB_MUNICIPIO, then TB_CEP, by UF and
                ' city.
                Reg0150 &= " SELECT " & vbCrLf & _
                  " '0150' AS REG_0150, " & vbCrLf & _
                  " 'V'+ CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3','6') THEN T.COD_BANCO ELSE '" & Replace(sCodPix, "'", "''") & "' END  AS COD_PART, " & vbCrLf & _
                  " ISNULL(B.DSC_BANCO, ISNULL(BPIX.DSC_BANCO, '')) AS NOME, " & vbCrLf & _
                  " '1058' AS COD_PAIS, " & vbCrLf & _
                  " CASE WHEN LEN(ISNULL(B.NRO_CGCPF, ISNULL(BPIX.NRO_CGCPF, ''))) > 11 THEN ISNULL(B.NRO_CGCPF, ISNULL(BPIX.NRO_CGCPF, '')) ELSE '' END AS CNPJ, " & vbCrLf & _
                  " CASE WHEN LEN(ISNULL(B.NRO_CGCPF, ISNULL(BPIX.NRO_CGCPF, ''))) <= 11 THEN ISNULL(B.NRO_CGCPF, ISNULL(BPIX.NRO_CGCPF, '')) ELSE '' END AS CPF, " & vbCrLf & _
                  " '' AS IE, " & vbCrLf & _
                  " ISNULL(M.COD_MUNICIPIO,ISNULL(CEP.COD_MUNICIPIO,'')) AS COD_MUN, " & vbCrLf & _
                  " '' AS SUFRAMA, " & vbCrLf & _
                  " ISNULL(B.DSC_ENDERECO, ISNULL(BPIX.DSC_ENDERECO, '')) AS ENDE, " & vbCrLf & _
                  " '' AS NUM, " & vbCrLf & _
                  " '' AS COMPL, " & vbCrLf & _
                  " ISNULL(B.DSC_BAIRRO, ISNULL(BPIX.DSC_BAIRRO, '')) AS BAIRRO " & vbCrLf & _
                  " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf & _
                  " LEFT OUTER JOIN TB_VENDAS  (NOLOCK)  VD ON " & vbCrLf & _
                  " VD.COD_LOJA = IM.COD_LOJA AND " & vbCrLf & _
                  " VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And " & vbCrLf & _
                  " VD.NRO_VENDA = IM.NRO_MOVIMENTACAO " & vbCrLf & _
                  " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK)  DV On " & vbCrLf & _
                  " DV.COD_LOJA = IM.COD_LOJA AND " & vbCrLf & _
                  " DV.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And " & vbCrLf & _
                  " DV.NRO_VENDA = IM.NRO_MOVIMENTACAO AND " & vbCrLf & _
                  " DV.FLG_DADOS_VENDAS In ('I') " & vbCrLf & _
                  " LEFT OUTER JOIN TB_PAGAMENTOS P (NOLOCK) ON  " & vbCrLf & _
                  " P.COD_LOJA = VD.COD_LOJA AND " & vbCrLf & _
                  " P.DTA_HRA_MOVIMENTACAO = VD.DTA_HRA_VENDA And " & vbCrLf & _
                  " P.NRO_PAGAMENTO = VD.NRO_VENDA " & vbCrLf & _
                  " LEFT OUTER JOIN TB_TITULO_FINANCEIRO T (NOLOCK) On " & vbCrLf & _
                  " T.COD_LOJA = P.COD_LOJA AND " & vbCrLf & _
                  " T.NRO_PAGAMENTO = P.NRO_PAGAMENTO And " & vbCrLf & _
                  " T.DTA_HRA_MOVIMENTACAO = P.DTA_HRA_MOVIMENTACAO AND " & vbCrLf & _
                  " T.IDE_SEQFIS = P.IDE_SEQFIS " & vbCrLf & _
                  " LEFT OUTER JOIN TB_TERMINAL TE (NOLOCK) ON " & vbCrLf & _
                  " TE.COD_TERMINAL = VD.COD_TERMINAL AND " & vbCrLf & _
                  " TE.COD_LOJA = VD.COD_LOJA " & vbCrLf & _
                  " LEFT OUTER JOIN TB_BANCO B (NOLOCK) ON " & vbCrLf & _
                  " B.COD_BANCO = T.COD_BANCO " & vbCrLf & _
                  " LEFT OUTER JOIN TB_BANCO BPIX (NOLOCK) ON " & vbCrLf & _
                  " BPIX.COD_BANCO = '" & Replace(sCodPix, "'", "''") & "' " & vbCrLf & _
                  " LEFT OUTER JOIN TB_MUNICIPIO M (NOLOCK) ON " & vbCrLf & _
                  " M.UF = ISNULL(B.UF, ISNULL(BPIX.UF, '')) AND " & vbCrLf & _
                  " M.DSC_MUNICIPIO = ISNULL(B.DSC_CIDADE, ISNULL(BPIX.DSC_CIDADE, '')) " & vbCrLf & _
                  " LEFT OUTER JOIN TB_CEP CEP (NOLOCK) ON " & vbCrLf & _
                  " CEP.UF = ISNULL(B.UF, ISNULL(BPIX.UF, '')) AND " & vbCrLf & _
                  " CEP.DSC_MUNICIPIO = ISNULL(B.DSC_CIDADE, ISNULL(BPIX.DSC_CIDADE, '')) " & vbCrLf & _
                  " WHERE " & vbCrLf & _
                  " IM.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf & _
                  " IM.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf & _
                  " IM.DTA_MOVIMENTACAO >= '" & Replace(sDtaInicial, "'", "''") & " 00:00:00' AND " & vbCrLf & _
                  " IM.DTA_MOVIMENTACAO <= '" & Replace(sDtaFinal, "'", "''") & " 23:59:59' AND " & vbCrLf & _
                  " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') AND " & vbCrLf & _
                  " ISNULL(VD.STS_DEVOLUCAO,'') NOT IN ('D') AND " & vbCrLf & _
                  " P.COD_MEIO_PAGAMENTO IN ('3','6','12') " & vbCrLf

                ' Groups on the merged B-or-BPIX values, so payments from many sales through one
                ' bank collapse to one row. CNPJ and CPF are derived from the grouped NRO_CGCPF
                ' expression, which SQL Server accepts. Several TB_CEP rows for one city also
                ' collapse here when they share COD_MUNICIPIO.
                Reg0150 &= " GROUP BY 'V'+ CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3','6') THEN T.COD_BANCO ELSE '" & Replace(sCodPix, "'", "''") & "' END, " & vbCrLf & _
                  " ISNULL(B.DSC_BANCO, ISNULL(BPIX.DSC_BANCO, '')), " & vbCrLf & _
                  " ISNULL(B.NRO_CGCPF, ISNULL(BPIX.NRO_CGCPF, '')), " & vbCrLf & _
                  " ISNULL(M.COD_MUNICIPIO,ISNULL(CEP.COD_MUNICIPIO,'')), " & vbCrLf & _
                  " ISNULL(B.DSC_ENDERECO, ISNULL(BPIX.DSC_ENDERECO, '')), " & vbCrLf & _
                  " ISNULL(B.DSC_BAIRRO, ISNULL(BPIX.DSC_BAIRRO, '')) " & vbCrLf
            End If

        Catch ex As Exception
            Throw New Exception("Reg0150 -" & vbCrLf & ex.Message)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns the items joined for an IN list. Each item is trimmed. An item wrapped in
    ''' apostrophes is unwrapped, its doubled apostrophes undone, and then requoted. A digits-only
    ''' item that fits a Long stays bare, and anything else is quoted with apostrophes doubled.
    ''' Example: "12, 'A''B', X" gives "12,'A''B','X'". A quoted number such as '5' stays quoted. A
    ''' comma inside quotes still splits, so "'a,b'" gives "'''a','b'''". An empty item, as in the
    ''' middle of "1,,2", becomes ''.
    ''' </summary>
    Private Shared Function ListaSql(ByVal sLista As String) As String
        Dim itens() As String = sLista.Split(","c)
        For i As Integer = 0 To itens.Length - 1
            Dim sValor As String = itens(i).Trim()
            Dim nNumero As Long
            ' Requiring at least two characters keeps a lone apostrophe from counting as both its
            ' own opening and closing quote.
            If sValor.Length >= 2 AndAlso sValor.StartsWith("'") AndAlso sValor.EndsWith("'") Then
                ' Undoing the doubling before the shared quoting below redoes it keeps an already
                ' escaped item from being doubled twice: 'A''B' stays 'A''B', not 'A''''B'.
                sValor = sValor.Substring(1, sValor.Length - 2).Replace("''", "'")
            ElseIf Long.TryParse(sValor, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, nNumero) Then
                itens(i) = sValor
                ' Skipping the quoting step is what lets plain digits reach the IN list bare.
                Continue For
            End If
            ' Reached by unwrapped quoted items and by any other text.
            itens(i) = "'" & Replace(sValor, "'", "''") & "'"
        Next
        ' Items are joined with bare commas; Reg0150 supplies the surrounding parentheses.
        Return String.Join(",", itens)
    End Function

End Class
