''' <summary>
''' Builds SQL Server query text for store-level fiscal records, with one shared function per record
''' TIPO code. The sources are company data from TB_EMPRESAS, notes from TB_NOTA joined to items and
''' to suppliers or customers, ECF data from TB_ECF, and product and stock lists. No function
''' touches a database: each returns a string for the caller to run, and several return consecutive
''' SELECT statements that the server answers with one result set per SELECT, in written order.
''' Every text parameter placed inside a quoted literal has its single quotes doubled first, and
''' supplier lists go through the private ListaSQL before reaching a NOT IN clause. Date bounds
''' append ' 00:00:00' and ' 23:59:59' to the given day strings, and any exception raised while
''' building is rethrown with the function's name at the front of its message.
''' </summary>
Public Class Comandos_SINTEGRA

    ''' <summary>
    ''' Returns one SELECT over TB_EMPRESAS for the given store code, with TIPO and the COD_ID,
    ''' COD_NA and COD_FIN_MAG columns written as fixed literals. A store code that matches no row
    ''' gives an empty result set, and one that matches several rows gives one record per row.
    ''' </summary>
    Public Shared Function S_10(ByVal sLoja As String) As String
        Try
            ' Doubling each quote keeps any quote in the store code inside the literal built
            ' below: a code of O'X is written as O''X, which the server reads back as O'X.
            sLoja = Replace(sLoja, "'", "''")

            Dim sSQL As String = ""
            sSQL = sSQL & " SELECT                                  " & vbCrLf
            sSQL = sSQL & "  '10' AS TIPO,                          " & vbCrLf
            sSQL = sSQL & "  EM.NRO_CNPJ AS CNPJ,                   " & vbCrLf
            ' A NULL state registration is reported as the text ISENTO rather than NULL, the same
            ' default used for supplier registrations in S_50, S_51 and S_53.
            sSQL = sSQL & "  ISNULL(EM.DSC_INSCRICAO_ESTADUAL,'ISENTO') AS INS_EST, " & vbCrLf
            sSQL = sSQL & "  EM.DSC_RAZAO_SOCIAL AS NOME_CONTRIBUINTE, " & vbCrLf
            sSQL = sSQL & "  EM.DSC_MUNICIPIO AS MUNICIPIO,         " & vbCrLf
            sSQL = sSQL & "  EM.UF,                                 " & vbCrLf
            sSQL = sSQL & "  EM.NRO_FAX  AS FAX,                    " & vbCrLf
            sSQL = sSQL & "  EM.NRO_TELEFONE AS FONE,               " & vbCrLf
            sSQL = sSQL & "  '3' AS COD_ID,                         " & vbCrLf
            sSQL = sSQL & "  '3' AS COD_NA,                         " & vbCrLf
            sSQL = sSQL & "  '1' AS COD_FIN_MAG                     " & vbCrLf
            sSQL = sSQL & " FROM TB_EMPRESAS EM                     " & vbCrLf
            ' The trailing spaces in this piece fall after the closing quote, so they do not
            ' change the compared store code.
            sSQL = sSQL & " WHERE EM.COD_LOJA ='" & sLoja & "'      " & vbCrLf

            Return sSQL

        Catch ex As Exception
            ' Only the caught message is kept, with the function name and a line break in front of
            ' it. The new exception is built without an inner exception, so the original type and
            ' stack trace do not travel with it. Every builder below ends the same way.
            Throw New Exception("S_10  -" & vbCrLf & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Returns the address and contact query for the same TB_EMPRESAS row that S_10 reads, filtered
    ''' by the same escaped store code, so running both gives matching company and address records.
    ''' </summary>
    Public Shared Function S_11(ByVal sLoja As String) As String
        Try
            sLoja = Replace(sLoja, "'", "''")

            Dim sSQL As String = ""
            sSQL = sSQL & " SELECT                           " & vbCrLf
            sSQL = sSQL & "  '11' AS TIPO,                   " & vbCrLf
            sSQL = sSQL & "  EM.DSC_ENDERECO AS LOGRADOURO,  " & vbCrLf
            sSQL = sSQL & "  EM.NRO_IMOVEL,                  " & vbCrLf
            sSQL = sSQL & "  EM.DSC_COMPLEMENTO,             " & vbCrLf
            sSQL = sSQL & "  EM.DSC_BAIRRO,                  " & vbCrLf
            sSQL = sSQL & "  EM.NRO_CEP,                     " & vbCrLf
            ' Only the contact is defaulted, to an empty string; NULL address parts such as
            ' DSC_COMPLEMENTO come back as NULL for the caller to handle.
            sSQL = sSQL & "  ISNULL(EM.DSC_CONTATO,'') AS CONTATO,                  " & vbCrLf
            sSQL = sSQL & "  EM.NRO_TELEFONE AS TELEFONE     " & vbCrLf
            sSQL = sSQL & " FROM TB_EMPRESAS EM              " & vbCrLf
            sSQL = sSQL & " WHERE                            " & vbCrLf
            sSQL = sSQL & " EM.COD_LOJA ='" & sLoja & "'   " & vbCrLf

            Return sSQL

        Catch ex As Exception
            Throw New Exception("S_11  -" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns two SELECTs in one batch. The first result set holds supplier notes, marked EMITENTE
    ''' 'T' and dated by DTA_EMISSAO. The second holds customer notes linked to sales, marked
    ''' EMITENTE 'P' and dated by DTA_HRA_NOTA. The two sets do not share a column layout, because
    ''' the second adds MODELO1 and SERIE1 from the terminal, so each must be read on its own.
    ''' </summary>
    Public Shared Function S_50(ByVal sLoja As String, ByVal sDataInicial As String, ByVal sDataFinal As String, ByVal sForne As String) As String
        Try
            sLoja = Replace(sLoja, "'", "''")
            sDataInicial = Replace(sDataInicial, "'", "''")
            sDataFinal = Replace(sDataFinal, "'", "''")
            ' In Visual Basic both Nothing and an empty string compare equal to String.Empty, so
            ' either skips ListaSQL. The list can still come back empty, for example from ", ,".
            ' The later test before NOT IN sees that converted value, so no empty NOT IN () is
            ' ever written.
            If sForne <> String.Empty Then sForne = ListaSQL(sForne)

            Dim sSQL As String = ""
            ' DISTINCT is needed because every joined item row repeats the note's columns;
            ' identical rows collapse to one.
            sSQL = sSQL & "	SELECT DISTINCT 										                            " & vbCrLf
            sSQL = sSQL & "		'50' AS TIPO,							                                    " & vbCrLf
            sSQL = sSQL & "		NTA.COD_RELACIONA, 						                                  " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_NOTA ,							                                    " & vbCrLf
            sSQL = sSQL & "		FA.CNPJCPF AS CNPJ,						                                  " & vbCrLf
            sSQL = sSQL & "		ISNULL(FA.INSCRICAO_ESTADUAL,'ISENTO') AS INSEST,		              " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DTA_EMISSAO,	        " & vbCrLf
            sSQL = sSQL & "		FA.UF AS UF,							                                    " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_MODELO AS MODELO,				                                  " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_SERIE AS SERIE,					                                  " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_CFOP AS CFOP,					                                    " & vbCrLf
            sSQL = sSQL & "		'T' AS EMITENTE,						                                      " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_NOTA AS VLR_TOTAL,				                                  " & vbCrLf
            ' The whole note value is used both as total and as base; this SELECT computes no
            ' separate base.
            sSQL = sSQL & "		NTA.VLR_NOTA AS VLR_BASE,				                                  " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_ICMS AS VLR_ICMS,				                                  " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_ISENTO AS VLR_ISENTO,			                                  " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_OUTROS AS VLR_OUTROS,			                                  " & vbCrLf
            ' The rate comes from the joined item rows, so a note whose items carry different
            ' rates yields one DISTINCT row per rate, each repeating the note's totals.
            sSQL = sSQL & "		IM.PER_TRIBUTACAO AS ALIQUOTA,	 " & vbCrLf
            sSQL = sSQL & "		'N' AS SITUACAO      					    " & vbCrLf
            ' NOLOCK reads without taking shared locks, so rows that other transactions are still
            ' changing can be read in their uncommitted state.
            sSQL = sSQL & "	FROM TB_NOTA (NOLOCK) NTA				                                    " & vbCrLf
            sSQL = sSQL & " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK)IM ON " & vbCrLf
            sSQL = sSQL & "    IM.COD_LOJA = NTA.COD_LOJA And      " & vbCrLf
            ' Items are matched to the note by store and NRO_MOVIMENTACAO equal to the note number
            ' only, with no date test.
            sSQL = sSQL & "    IM.NRO_MOVIMENTACAO = NTA.NRO_NOTA  " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_FABRICANTE FA ON		                                    " & vbCrLf
            sSQL = sSQL & "		FA.COD_FABRICANTE = NTA.COD_RELACIONA 	                                " & vbCrLf
            sSQL = sSQL & "	WHERE											                                            " & vbCrLf
            sSQL = sSQL & "		NTA.COD_LOJA ='" & sLoja & "' AND           " & vbCrLf
            ' The appended times make the range cover both whole days. A time past 23:59:59 on the
            ' last day, such as 23:59:59.5, falls outside it. The day text must be something the
            ' server converts to datetime once a time is attached.
            sSQL = sSQL & "		NTA.DTA_EMISSAO >='" & sDataInicial & " 00:00:00' AND   " & vbCrLf
            sSQL = sSQL & "		NTA.DTA_EMISSAO <='" & sDataFinal & " 23:59:59' AND     " & vbCrLf
            ' Testing IM in WHERE drops notes that have no item row or whose items are not flagged
            ' 'R', so this outer join acts as an inner one. FA stays optional: a note without a
            ' supplier gets NULL CNPJ and UF and the ISENTO registration.
            sSQL = sSQL & "		IM.FLG_MOVIMENTACAO IN ('R')	  			           " & vbCrLf
            If sForne <> String.Empty Then
                ' Only this supplier SELECT gets the exclusion; the customer SELECT below is never
                ' filtered by sForne.
                sSQL = sSQL & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbCrLf
            End If
            ' Style 112 renders the date as yyyymmdd text, so this sorts by calendar day only and
            ' leaves notes of the same day in no fixed order.
            sSQL = sSQL & "	ORDER BY CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) ASC	" & vbCrLf

            ' No separator is written between the statements; the server starts a new statement at
            ' this SELECT and returns its rows as the second result set.
            sSQL = sSQL & "	SELECT DISTINCT 									            " & vbCrLf
            sSQL = sSQL & "		'50' AS TIPO,		                  	  	" & vbCrLf
            sSQL = sSQL & "     NTA.COD_RELACIONA,                        " & vbCrLf
            sSQL = sSQL & "     NTA.NRO_NOTA,                             " & vbCrLf
            sSQL = sSQL & "		CL.CNPJ_CPF AS CNPJ,	                  	" & vbCrLf
            ' Customers are always reported as ISENTO here, whatever is stored for them.
            sSQL = sSQL & "		'ISENTO' AS INSEST,				            " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DTA_EMISSAO,	" & vbCrLf
            sSQL = sSQL & "		CL.UF AS UF,		                      	" & vbCrLf
            sSQL = sSQL & "		TM.NRO_MODELO AS MODELO1,                  " & vbCrLf
            sSQL = sSQL & "		TM.NRO_SERIE AS SERIE1,                 	" & vbCrLf
            sSQL = sSQL & "		NTA.NRO_MODELO AS MODELO,                  " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_SERIE AS SERIE,                 	" & vbCrLf
            sSQL = sSQL & "		I.NRO_CFOP AS CFOP,	                  	" & vbCrLf
            sSQL = sSQL & "		'P' AS EMITENTE,		                  	" & vbCrLf
            sSQL = sSQL & "		NTA.VLR_LIQUIDO AS VLR_TOTAL,	            " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_LIQUIDO AS VLR_BASE,	            " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_ICMS AS VLR_ICMS,		            " & vbCrLf
            sSQL = sSQL & "		0 AS VLR_ISENTO,				                 " & vbCrLf
            sSQL = sSQL & "		0 AS VLR_OUTROS,				                 " & vbCrLf
            sSQL = sSQL & "		I.PER_TRIBUTACAO AS ALIQUOTA,	            " & vbCrLf
            sSQL = sSQL & "		'N' AS SITUACAO				                   " & vbCrLf
            sSQL = sSQL & "	FROM TB_NOTA (NOLOCK) NTA			            	" & vbCrLf
            ' A sale is tied to its note by store, IDE_NOTA and calendar day. Both timestamps are
            ' reduced to yyyymmdd text, so a sale recorded on a different day from its note does
            ' not match.
            sSQL = sSQL & "	LEFT OUTER JOIN TB_VENDAS (NOLOCK) VD ON	   " & vbCrLf
            sSQL = sSQL & "		VD.COD_LOJA = NTA.COD_LOJA AND            " & vbCrLf
            sSQL = sSQL & "		VD.IDE_NOTA = NTA.IDE_NOTA AND            " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),VD.DTA_HRA_VENDA,112) = CONVERT(VARCHAR(10),NTA.DTA_HRA_NOTA,112) " & vbCrLf
            ' Items are reached through the sale, by store, the exact sale timestamp and the sale
            ' number.
            sSQL = sSQL & "	LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON   " & vbCrLf
            sSQL = sSQL & "		I.COD_LOJA = VD.COD_LOJA AND				   " & vbCrLf
            sSQL = sSQL & "		I.DTA_MOVIMENTACAO = VD.DTA_HRA_VENDA AND	" & vbCrLf
            sSQL = sSQL & "		I.NRO_MOVIMENTACAO = VD.NRO_VENDA 	 	 	 " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_CLIENTE CL ON				   " & vbCrLf
            sSQL = sSQL & "		CL.COD_CLIENTE = NTA.COD_RELACIONA		   " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_TERMINAL TM ON			   " & vbCrLf
            sSQL = sSQL & "		TM.COD_TERMINAL = VD.COD_TERMINAL AND TM.COD_LOJA = VD.COD_LOJA 		   " & vbCrLf
            sSQL = sSQL & "	WHERE												                    " & vbCrLf
            sSQL = sSQL & "		NTA.COD_LOJA ='" & sLoja & "' AND	      " & vbCrLf
            ' This SELECT filters on the note timestamp DTA_HRA_NOTA, while the supplier SELECT
            ' filters on DTA_EMISSAO; both sort on DTA_EMISSAO.
            sSQL = sSQL & "		NTA.DTA_HRA_NOTA  >='" & sDataInicial & " 00:00:00' AND	" & vbCrLf
            sSQL = sSQL & "		NTA.DTA_HRA_NOTA  <='" & sDataFinal & " 23:59:59' AND	  " & vbCrLf
            sSQL = sSQL & "		NTA.FLAG_OPERACAO ='S' AND " & vbCrLf
            ' Requiring the 'V' flag drops notes with no linked sale item, because a missed join
            ' leaves NULL there. Rows differing in CFOP or rate still come out separately after
            ' DISTINCT.
            sSQL = sSQL & "     I.FLG_MOVIMENTACAO = 'V' " & vbCrLf

            sSQL = sSQL & "	ORDER BY CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) ASC	" & vbCrLf

            Return sSQL

        Catch ex As Exception
            Throw New Exception("S_50  -" & vbCrLf & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Same two-part layout as S_50, limited to notes that carry IPI. Supplier notes qualify when
    ''' the note's VLR_IPI is positive, and customer notes when a linked sale item's VLR_IPI is
    ''' positive. Columns match between the two parts here, and sForne again excludes suppliers from
    ''' the first part only.
    ''' </summary>
    Public Shared Function S_51(ByVal sCodLoja As String, ByVal sDtaInicial As String, ByVal sDtaFinal As String, ByVal sForne As String) As String
        Try
            sCodLoja = Replace(sCodLoja, "'", "''")
            sDtaInicial = Replace(sDtaInicial, "'", "''")
            sDtaFinal = Replace(sDtaFinal, "'", "''")
            If sForne <> String.Empty Then sForne = ListaSQL(sForne)

            Dim sSQL As String = ""
            sSQL = sSQL & "	SELECT DISTINCT 				                           " & vbCrLf
            sSQL = sSQL & "		'51' AS TIPO, 			     	    " & vbCrLf
            sSQL = sSQL & "		FA.CNPJCPF AS CNPJ,			        " & vbCrLf
            sSQL = sSQL & "		ISNULL(FA.INSCRICAO_ESTADUAL,'ISENTO') AS INSEST,		 " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DTA_EMISSAO, " & vbCrLf
            sSQL = sSQL & "		FA.UF AS UF,				                   " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_MODELO AS MODELO,					 " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_SERIE AS SERIE,			   " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_NOTA,				            	   " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_CFOP AS CFOP,				   " & vbCrLf
            sSQL = sSQL & "		'T' AS EMITENTE,				      " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_NOTA AS VLR_TOTAL,					" & vbCrLf
            sSQL = sSQL & "		NTA.VLR_IPI AS VLR_IPI,				   " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_ISENTO AS VLR_ISENTO,	      " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_OUTROS AS VLR_OUTROS,		  " & vbCrLf
            sSQL = sSQL & "		'N' AS SITUACAO   				       " & vbCrLf
            sSQL = sSQL & "	FROM TB_NOTA (NOLOCK) NTA					" & vbCrLf
            ' As in S_50, the item join matches on store and note number only, and the 'R' test in
            ' WHERE makes it required.
            sSQL = sSQL & "	LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK)IM ON " & vbCrLf
            sSQL = sSQL & "		IM.COD_LOJA = NTA.COD_LOJA AND	" & vbCrLf
            sSQL = sSQL & "		IM.NRO_MOVIMENTACAO = NTA.NRO_NOTA  	" & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_FABRICANTE FA ON			 " & vbCrLf
            sSQL = sSQL & "		FA.COD_FABRICANTE = NTA.COD_RELACIONA  " & vbCrLf
            sSQL = sSQL & "	WHERE											   " & vbCrLf
            sSQL = sSQL & "		NTA.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf
            sSQL = sSQL & "		NTA.DTA_EMISSAO >='" & sDtaInicial & " 00:00:00' AND	" & vbCrLf
            sSQL = sSQL & "		NTA.DTA_EMISSAO <='" & sDtaFinal & " 23:59:59' AND	 " & vbCrLf
            sSQL = sSQL & "     IM.FLG_MOVIMENTACAO IN ('R') AND " & vbCrLf
            ' A NULL VLR_IPI fails this comparison, so notes with no IPI value are left out as
            ' well as those at zero.
            sSQL = sSQL & "		NTA.VLR_IPI > 0				         " & vbCrLf
            If sForne <> String.Empty Then
                sSQL = sSQL & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbCrLf
            End If
            sSQL = sSQL & "	ORDER BY CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) ASC  " & vbCrLf

            ' Customer part: sale, item, customer and terminal are reached through the same links
            ' as in S_50.
            sSQL = sSQL & "	SELECT DISTINCT 							 		" & vbCrLf
            sSQL = sSQL & "		'51' AS TIPO,					    " & vbCrLf
            sSQL = sSQL & "		CL.CNPJ_CPF AS CNPJ,				    " & vbCrLf
            sSQL = sSQL & "		'ISENTO' AS INSEST,					    " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DTA_EMISSAO, " & vbCrLf
            sSQL = sSQL & "		CL.UF AS UF,					    " & vbCrLf
            ' In this part MODELO and SERIE come from the sale's terminal rather than from the
            ' note; a sale with no terminal row gives NULL in both.
            sSQL = sSQL & "		TM.NRO_MODELO AS MODELO,		    " & vbCrLf
            sSQL = sSQL & "		TM.NRO_SERIE AS SERIE,			   " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_NOTA,  					    " & vbCrLf
            sSQL = sSQL & "		I.NRO_CFOP AS CFOP,					 " & vbCrLf
            sSQL = sSQL & "		'P' AS EMITENTE,					    " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_LIQUIDO AS VLR_TOTAL,	    " & vbCrLf
            ' The IPI is the item's own value, so a note with several taxed items at different IPI
            ' values appears once per distinct value.
            sSQL = sSQL & "	    I.VLR_IPI AS VLR_IPI,				 " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_ISENTO AS VLR_ISENTO,	    " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_OUTROS AS VLR_OUTROS,	    " & vbCrLf
            sSQL = sSQL & "	    'N' AS SITUACAO 					 		" & vbCrLf
            sSQL = sSQL & "	FROM TB_NOTA (NOLOCK) NTA			    " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_VENDAS (NOLOCK) VD ON	" & vbCrLf
            sSQL = sSQL & "		VD.COD_LOJA = NTA.COD_LOJA AND " & vbCrLf
            sSQL = sSQL & "		VD.IDE_NOTA = NTA.IDE_NOTA AND " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),VD.DTA_HRA_VENDA,112) = CONVERT(VARCHAR(10),NTA.DTA_HRA_NOTA,112) 		" & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON	" & vbCrLf
            sSQL = sSQL & "		I.COD_LOJA = VD.COD_LOJA AND	" & vbCrLf
            sSQL = sSQL & "		I.DTA_MOVIMENTACAO = VD.DTA_HRA_VENDA AND	" & vbCrLf
            sSQL = sSQL & "		I.NRO_MOVIMENTACAO = VD.NRO_VENDA	" & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_CLIENTE CL ON	" & vbCrLf
            sSQL = sSQL & "		CL.COD_CLIENTE = NTA.COD_RELACIONA " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_TERMINAL TM ON	 " & vbCrLf
            sSQL = sSQL & "		TM.COD_TERMINAL = VD.COD_TERMINAL AND TM.COD_LOJA = VD.COD_LOJA  " & vbCrLf
            sSQL = sSQL & "	WHERE												     " & vbCrLf
            sSQL = sSQL & "		NTA.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf
            sSQL = sSQL & "		NTA.DTA_HRA_NOTA  >='" & sDtaInicial & " 00:00:00' AND " & vbCrLf
            sSQL = sSQL & "		NTA.DTA_HRA_NOTA  <='" & sDtaFinal & " 23:59:59' AND	  " & vbCrLf
            sSQL = sSQL & "		NTA.FLAG_OPERACAO ='S' AND	 	 	 " & vbCrLf
            ' Item-level IPI selects the note, so a customer note qualifies when at least one
            ' linked item carries IPI, whatever the note's own VLR_IPI.
            sSQL = sSQL & "		I.VLR_IPI > 0					       " & vbCrLf
            sSQL = sSQL & "	ORDER BY CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) ASC	 " & vbCrLf

            Return sSQL

        Catch ex As Exception
            Throw New Exception("S_51  -" & vbCrLf & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Same two-part layout again, for substitution ICMS. Supplier notes qualify on a positive
    ''' VLR_SUBSTITUICAO on the note, and customer notes on a positive VLR_SUBSTITUICAO on a linked
    ''' item. Both parts report that value as VLR_ICMS, add DESPESAS fixed at 0 and an empty BRANCO,
    ''' and only the supplier part also returns FA.COD_FABRICANTE.
    ''' </summary>
    Public Shared Function S_53(ByVal sCodLoja As String, ByVal sDtaInicial As String, ByVal sDtaFinal As String, ByVal sForne As String) As String
        Try
            sCodLoja = Replace(sCodLoja, "'", "''")
            sDtaInicial = Replace(sDtaInicial, "'", "''")
            sDtaFinal = Replace(sDtaFinal, "'", "''")
            If sForne <> String.Empty Then sForne = ListaSQL(sForne)

            Dim sSQL As String = ""
            sSQL = sSQL & "	SELECT DISTINCT 						               " & vbCrLf
            sSQL = sSQL & "		'53' AS TIPO, 					  	" & vbCrLf
            sSQL = sSQL & "		FA.COD_FABRICANTE ,			 	   " & vbCrLf
            sSQL = sSQL & "		FA.CNPJCPF AS CNPJ,				      " & vbCrLf
            sSQL = sSQL & "		ISNULL(FA.INSCRICAO_ESTADUAL,'ISENTO') AS INSEST,   " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DTA_EMISSAO," & vbCrLf
            sSQL = sSQL & "		FA.UF AS UF,					         " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_MODELO AS MODELO,		      " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_SERIE AS SERIE,			      " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_NOTA,					         " & vbCrLf
            sSQL = sSQL & "		NTA.NRO_CFOP AS CFOP,			      " & vbCrLf
            sSQL = sSQL & "		'T' AS EMITENTE,					      " & vbCrLf
            ' The base is the full note value in this part and the sale's net value,
            ' NTA.VLR_LIQUIDO, in the customer part.
            sSQL = sSQL & "		NTA.VLR_NOTA AS VLR_BASE,		      " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_SUBSTITUICAO AS VLR_ICMS,   " & vbCrLf
            sSQL = sSQL & "		0 AS DESPESAS,					         " & vbCrLf
            sSQL = sSQL & "		'N' AS SITUACAO,					      " & vbCrLf
            sSQL = sSQL & "		'' AS BRANCO 					         " & vbCrLf
            sSQL = sSQL & "	FROM TB_NOTA (NOLOCK) NTA			      " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK)IM ON " & vbCrLf
            sSQL = sSQL & "		IM.COD_LOJA = NTA.COD_LOJA AND	    " & vbCrLf
            sSQL = sSQL & "		IM.NRO_MOVIMENTACAO = NTA.NRO_NOTA 	 " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_FABRICANTE FA ON	    " & vbCrLf
            sSQL = sSQL & "		FA.COD_FABRICANTE = NTA.COD_RELACIONA" & vbCrLf
            sSQL = sSQL & "	WHERE										         " & vbCrLf
            sSQL = sSQL & "		NTA.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf
            sSQL = sSQL & "		NTA.DTA_EMISSAO >='" & sDtaInicial & " 00:00:00' AND	 " & vbCrLf
            sSQL = sSQL & "		NTA.DTA_EMISSAO <='" & sDtaFinal & " 23:59:59' AND	 " & vbCrLf
            sSQL = sSQL & "     IM.FLG_MOVIMENTACAO IN ('R') AND " & vbCrLf
            ' Only notes with a positive substitution amount on the note itself are kept; NULL
            ' fails the test.
            sSQL = sSQL & "		NTA.VLR_SUBSTITUICAO  > 0			  " & vbCrLf
            If sForne <> String.Empty Then
                sSQL = sSQL & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbCrLf
            End If

            sSQL = sSQL & "	ORDER BY CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) ASC	 " & vbCrLf

            ' This second result set has one column fewer than the first, since it has no
            ' COD_FABRICANTE.
            sSQL = sSQL & "	SELECT DISTINCT 										    " & vbCrLf
            sSQL = sSQL & "		'53' AS TIPO,					    " & vbCrLf
            sSQL = sSQL & "		CL.CNPJ_CPF AS CNPJ,				 " & vbCrLf
            sSQL = sSQL & "		'ISENTO' AS INSEST,				    " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DTA_EMISSAO, " & vbCrLf
            sSQL = sSQL & "		CL.UF AS UF,					   " & vbCrLf
            sSQL = sSQL & "		TM.NRO_MODELO AS MODELO,		" & vbCrLf
            sSQL = sSQL & "		TM.NRO_SERIE AS SERIE,			" & vbCrLf
            sSQL = sSQL & "		NTA.NRO_NOTA,  					" & vbCrLf
            sSQL = sSQL & "		I.NRO_CFOP AS CFOP,				" & vbCrLf
            sSQL = sSQL & "     'P' AS EMITENTE,              " & vbCrLf
            sSQL = sSQL & "		NTA.VLR_LIQUIDO AS VLR_BASE,	" & vbCrLf
            ' The substitution value is per item, so each distinct item amount on one note gives
            ' its own row.
            sSQL = sSQL & "	    I.VLR_SUBSTITUICAO AS VLR_ICMS,	 " & vbCrLf
            sSQL = sSQL & "		0 AS DESPESAS,					   " & vbCrLf
            sSQL = sSQL & "		'N' AS SITUACAO,				   " & vbCrLf
            sSQL = sSQL & "		'' AS BRANCO 					   " & vbCrLf
            sSQL = sSQL & "	FROM TB_NOTA (NOLOCK) NTA		   " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_VENDAS (NOLOCK) VD ON	 " & vbCrLf
            sSQL = sSQL & "		VD.COD_LOJA = NTA.COD_LOJA AND     " & vbCrLf
            sSQL = sSQL & "		VD.IDE_NOTA = NTA.IDE_NOTA AND     " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),VD.DTA_HRA_VENDA,112) = CONVERT(VARCHAR(10),NTA.DTA_HRA_NOTA,112) 			 " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON	" & vbCrLf
            sSQL = sSQL & "		I.COD_LOJA = VD.COD_LOJA AND	     " & vbCrLf
            sSQL = sSQL & "		I.DTA_MOVIMENTACAO = VD.DTA_HRA_VENDA AND	 " & vbCrLf
            sSQL = sSQL & "		I.NRO_MOVIMENTACAO = VD.NRO_VENDA   " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_CLIENTE CL ON		  " & vbCrLf
            sSQL = sSQL & "		CL.COD_CLIENTE = NTA.COD_RELACIONA " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_TERMINAL TM ON	  " & vbCrLf
            sSQL = sSQL & "		TM.COD_TERMINAL = VD.COD_TERMINAL AND TM.COD_LOJA = VD.COD_LOJA  " & vbCrLf
            ' The period again applies to DTA_HRA_NOTA here, with the sort on DTA_EMISSAO.
            sSQL = sSQL & "	WHERE												  " & vbCrLf
            sSQL = sSQL & "		NTA.COD_LOJA ='" & sCodLoja & "' AND			  " & vbCrLf
            sSQL = sSQL & "		NTA.DTA_HRA_NOTA  >='" & sDtaInicial & " 00:00:00' AND	 " & vbCrLf
            sSQL = sSQL & "		NTA.DTA_HRA_NOTA  <='" & sDtaFinal & " 23:59:59' AND		 " & vbCrLf
            sSQL = sSQL & "		NTA.FLAG_OPERACAO ='S' AND			 " & vbCrLf
            sSQL = sSQL & "		I.VLR_SUBSTITUICAO > 0				 " & vbCrLf
            sSQL = sSQL & "	ORDER BY CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) ASC	" & vbCrLf

            Return sSQL

        Catch ex As Exception
            Throw New Exception("S_53  -" & vbCrLf & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Returns two item-level SELECTs with no ORDER BY, so row order is left to the server. The
    ''' first covers supplier note items flagged 'R', and the second covers sale items flagged 'V'
    ''' whose sale has FLG_NOTA 'S'. Each row is one group of note, CFOP, CST, IDE_SEQFIS, product
    ''' and rate, with quantities and values summed inside it.
    ''' </summary>
    Public Shared Function S_54(ByVal sCodLoja As String, ByVal sDtaInicial As String, ByVal sDtaFinal As String, ByVal sForne As String) As String
        Try
            sCodLoja = Replace(sCodLoja, "'", "''")
            sDtaInicial = Replace(sDtaInicial, "'", "''")
            sDtaFinal = Replace(sDtaFinal, "'", "''")
            If sForne <> String.Empty Then sForne = ListaSQL(sForne)

            Dim sSQL As String = ""
            sSQL = sSQL & "	SELECT 		                         " & vbCrLf
            sSQL = sSQL & "		'54' as TIPO,	                  " & vbCrLf
            ' REPLICATE pads on the left to 14 characters, so an 11-character value gets three
            ' zeros. When a value is longer than 14 the count is negative, REPLICATE returns NULL,
            ' and the whole column becomes NULL; a NULL CNPJ also gives NULL.
            sSQL = sSQL & "		REPLICATE('0',14 - LEN(FA.CNPJCPF)) + FA.CNPJCPF  AS CNPJ," & vbCrLf
            sSQL = sSQL & "		NTA.NRO_MODELO AS MODELO,        " & vbCrLf
            ' Series is padded to 3 characters and note number to 6. This first SELECT also
            ' returns both unpadded as SERIE and NOTA, while the second returns only the padded
            ' forms under those names, so the two result sets differ in columns.
            sSQL = sSQL & "	   REPLICATE('0',3 - LEN(NTA.NRO_SERIE)) + NTA.NRO_SERIE  AS SERIE1," & vbCrLf
            sSQL = sSQL & "		REPLICATE('0', 6 - LEN(NTA.NRO_NOTA)) + NTA.NRO_NOTA  AS NOTA1," & vbCrLf
            sSQL = sSQL & "	   NTA.NRO_SERIE  AS SERIE," & vbCrLf
            sSQL = sSQL & "		NTA.NRO_NOTA  AS NOTA," & vbCrLf
            sSQL = sSQL & "		NTA.NRO_CFOP AS CFOP,	         " & vbCrLf
            sSQL = sSQL & "		IM.COD_SITUACAO AS CST, 	      " & vbCrLf
            sSQL = sSQL & "		IM.IDE_SEQFIS AS NUMERO,      	 " & vbCrLf
            sSQL = sSQL & "		IM.COD_PRODUTO    AS PRODUTO,     " & vbCrLf
            ' VALOR, VALOR_BASE and VALOR_SUBSTITUICAO below are all the same sum of item net
            ' values.
            sSQL = sSQL & "		SUM(IM.QTD_PEDIDO) AS QUANTIDADE, " & vbCrLf
            sSQL = sSQL & "		SUM(IM.VLR_LIQUIDO) AS VALOR ,    " & vbCrLf
            ' These two sums take note-level columns, so the note's value is added once for every
            ' item row in the group. The second SELECT sums the items' own discount and IPI
            ' instead.
            sSQL = sSQL & "		SUM(NTA.VLR_DESCONTO) AS DESCONTO," & vbCrLf
            sSQL = sSQL & "		SUM(IM.VLR_LIQUIDO) AS VALOR_BASE," & vbCrLf
            sSQL = sSQL & "		SUM(IM.VLR_LIQUIDO) AS VALOR_SUBSTITUICAO ,	" & vbCrLf
            sSQL = sSQL & "		SUM(NTA.VLR_IPI) AS VLR_IPI,					   " & vbCrLf
            sSQL = sSQL & "	    IM.PER_TRIBUTACAO 					         " & vbCrLf
            sSQL = sSQL & "	FROM TB_NOTA (NOLOCK)NTA					   " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK)IM ON " & vbCrLf
            sSQL = sSQL & "		IM.COD_LOJA = NTA.COD_LOJA AND	" & vbCrLf
            ' Unlike S_50, items must also match the note's timestamp exactly, not only its
            ' number.
            sSQL = sSQL & "		IM.NRO_MOVIMENTACAO = NTA.NRO_NOTA AND	" & vbCrLf
            sSQL = sSQL & "     IM.DTA_MOVIMENTACAO = NTA.DTA_HRA_NOTA " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON	 " & vbCrLf
            sSQL = sSQL & "		FA.COD_FABRICANTE = NTA.COD_RELACIONA	 " & vbCrLf
            sSQL = sSQL & "	WHERE								                  " & vbCrLf
            sSQL = sSQL & "		NTA.COD_LOJA ='" & sCodLoja & "' AND		" & vbCrLf
            sSQL = sSQL & "		NTA.DTA_EMISSAO  >='" & sDtaInicial & " 00:00:00' AND" & vbCrLf
            sSQL = sSQL & "		NTA.DTA_EMISSAO  <='" & sDtaFinal & " 23:59:59' AND" & vbCrLf
            ' Testing IM in WHERE makes the item join required. The optional supplier exclusion is
            ' appended after this condition and must stay before GROUP BY.
            sSQL = sSQL & "		IM.FLG_MOVIMENTACAO IN ('R')		   " & vbCrLf
            If sForne <> String.Empty Then
                sSQL = sSQL & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbCrLf
            End If
            ' Every non-aggregated column is listed here. Adding a selected column without adding
            ' it here makes the server reject the query.
            sSQL = sSQL & "	GROUP BY                            " & vbCrLf
            sSQL = sSQL & "     FA.CNPJCPF,                      " & vbCrLf
            sSQL = sSQL & "     NTA.NRO_MODELO,                  " & vbCrLf
            sSQL = sSQL & "     NTA.NRO_SERIE,                   " & vbCrLf
            sSQL = sSQL & "     NTA.NRO_NOTA,                    " & vbCrLf
            sSQL = sSQL & "     NTA.NRO_CFOP,                    " & vbCrLf
            sSQL = sSQL & "     IM.COD_SITUACAO,                 " & vbCrLf
            sSQL = sSQL & "     IM.IDE_SEQFIS,                   " & vbCrLf
            sSQL = sSQL & "     IM.COD_PRODUTO,                  " & vbCrLf
            sSQL = sSQL & "     IM.PER_TRIBUTACAO                " & vbCrLf

            sSQL = sSQL & "	SELECT 				                     " & vbCrLf
            sSQL = sSQL & "	   '54' as TIPO,				                  " & vbCrLf
            sSQL = sSQL & "		REPLICATE('0',14 - LEN(CL.CNPJ_CPF)) + CL.CNPJ_CPF  AS CNPJ," & vbCrLf
            sSQL = sSQL & "	   TM.NRO_MODELO  AS MODELO,	      " & vbCrLf
            sSQL = sSQL & "	   REPLICATE('0',3 - LEN(TM.NRO_SERIE)) + TM.NRO_SERIE  AS SERIE," & vbCrLf
            sSQL = sSQL & "		REPLICATE('0', 6 - LEN(NTA.NRO_NOTA)) + NTA.NRO_NOTA  AS NOTA," & vbCrLf
            sSQL = sSQL & "		IM.NRO_CFOP AS CFOP,			      " & vbCrLf
            sSQL = sSQL & "		IM.COD_SITUACAO  AS CST,		   " & vbCrLf
            sSQL = sSQL & "		IM.IDE_SEQFIS AS  NUMERO,		   " & vbCrLf
            sSQL = sSQL & "		IM.COD_PRODUTO AS PRODUTO,		   " & vbCrLf
            sSQL = sSQL & "		SUM(IM.QTD_PEDIDO) AS QUANTIDADE," & vbCrLf
            sSQL = sSQL & "		SUM(IM.VLR_LIQUIDO) AS VALOR,  " & vbCrLf
            sSQL = sSQL & "		SUM(IM.VLR_DESC_TOTAL) AS DESCONTO," & vbCrLf
            sSQL = sSQL & "		SUM(IM.VLR_LIQUIDO) AS VALOR_BASE ," & vbCrLf
            sSQL = sSQL & "		SUM(IM.VLR_LIQUIDO) AS VALOR_SUBSTITUICAO , " & vbCrLf
            sSQL = sSQL & "		SUM(IM.VLR_IPI) AS VLR_IPI ,		 " & vbCrLf
            sSQL = sSQL & "	   IM.PER_TRIBUTACAO  					            " & vbCrLf
            ' The sale part starts from items and reaches sale, terminal, sale data, customer and
            ' note through outer joins, so missing parents give NULL columns. The exception is the
            ' sale itself, which the FLG_NOTA test in WHERE makes required.
            sSQL = sSQL & "	FROM TB_ITENS_MOVIMENTACAO (NOLOCK)IM  	 " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_VENDAS(NOLOCK) VD ON	 " & vbCrLf
            sSQL = sSQL & "		VD.COD_LOJA = IM.COD_LOJA AND	           " & vbCrLf
            sSQL = sSQL & "		VD.NRO_VENDA = IM.NRO_MOVIMENTACAO AND   " & vbCrLf
            sSQL = sSQL & "		VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO	 " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_TERMINAL TM ON			 " & vbCrLf
            sSQL = sSQL & "		TM.COD_TERMINAL = VD.COD_TERMINAL AND TM.COD_LOJA = VD.COD_LOJA 		 " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_DADOS_VENDAS(NOLOCK) DV ON " & vbCrLf
            sSQL = sSQL & "		DV.COD_LOJA = VD.COD_LOJA AND            " & vbCrLf
            sSQL = sSQL & "		DV.DTA_HRA_VENDA = VD.DTA_HRA_VENDA AND  " & vbCrLf
            sSQL = sSQL & "		DV.NRO_VENDA = VD.NRO_VENDA AND				" & vbCrLf
            ' Because the 'I' flag test sits in the join, a sale with no such data row keeps its
            ' items, with a NULL customer and therefore a NULL CNPJ.
            sSQL = sSQL & "		DV.FLG_DADOS_VENDAS IN ('I')					" & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_CLIENTE(NOLOCK) CL ON	  " & vbCrLf
            sSQL = sSQL & "	    CL.COD_CLIENTE = DV.COD_CLIENTE				  " & vbCrLf
            sSQL = sSQL & "	LEFT OUTER JOIN TB_NOTA (NOLOCK)NTA ON		  " & vbCrLf
            sSQL = sSQL & "	   NTA.COD_LOJA = VD.COD_LOJA AND					  " & vbCrLf
            sSQL = sSQL & "	   NTA.IDE_NOTA  = VD.IDE_NOTA 						" & vbCrLf
            sSQL = sSQL & "	WHERE												          		 " & vbCrLf
            ' Here the store and the period filter the item's movement date, not any note date.
            sSQL = sSQL & "		IM.COD_LOJA='" & sCodLoja & "' AND					 " & vbCrLf
            sSQL = sSQL & "		IM.DTA_MOVIMENTACAO   >='" & sDtaInicial & " 00:00:00' AND " & vbCrLf
            sSQL = sSQL & "		IM.DTA_MOVIMENTACAO   <='" & sDtaFinal & " 23:59:59' AND " & vbCrLf
            sSQL = sSQL & "		IM.FLG_MOVIMENTACAO IN ('V') AND			    " & vbCrLf
            sSQL = sSQL & "		VD.FLG_NOTA ='S'					                 " & vbCrLf
            sSQL = sSQL & " GROUP BY				                     " & vbCrLf
            sSQL = sSQL & "     CL.CNPJ_CPF,                                " & vbCrLf
            sSQL = sSQL & "     TM.NRO_MODELO,                              " & vbCrLf
            sSQL = sSQL & "     TM.NRO_SERIE,                               " & vbCrLf
            sSQL = sSQL & "     NTA.NRO_NOTA,                               " & vbCrLf
            sSQL = sSQL & "     IM.NRO_CFOP,                                " & vbCrLf
            sSQL = sSQL & "     IM.COD_SITUACAO,                            " & vbCrLf
            sSQL = sSQL & "     IM.IDE_SEQFIS,                              " & vbCrLf
            sSQL = sSQL & "     IM.COD_PRODUTO,                             " & vbCrLf
            sSQL = sSQL & "     IM.PER_TRIBUTACAO                           " & vbCrLf

            Return sSQL

        Catch ex As Exception
            Throw New Exception("S_54  -" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns six SELECTs in one batch, in this order: the distinct day, series and terminal list,
    ''' then TIPO '60' rows with SUB_TIPO 'M', 'A', 'D', 'I' and 'R'. The first three read TB_ECF
    ''' directly by ECF date. The last three start from sale items and reach TB_ECF through the
    ''' sale's day and terminal. With bHomol True, every SELECT drops rows whose terminal has
    ''' FLG_TIPO_TERMINAL 'H'.
    ''' </summary>
    Public Shared Function S_60(ByVal sCodLoja As String, ByVal sDtaInicial As String, ByVal sDtaFinal As String, Optional ByVal bHomol As Boolean = False) As String
        Try
            sCodLoja = Replace(sCodLoja, "'", "''")
            sDtaInicial = Replace(sDtaInicial, "'", "''")
            sDtaFinal = Replace(sDtaFinal, "'", "''")

            Dim sSQL As String = ""
            sSQL = sSQL & "	SELECT 				                   " & vbCrLf
            sSQL = sSQL & "		EF.NRO_SERIE,		             " & vbCrLf
            sSQL = sSQL & "		EF.NRO_TERMINAL,			          " & vbCrLf
            ' Style 112 reduces the ECF timestamp to yyyymmdd text, so several ECF rows of one day
            ' fall into one group.
            sSQL = sSQL & "		CONVERT(VARCHAR(10),EF.DTA_ECF,112) AS DTA_EMISSAO " & vbCrLf
            sSQL = sSQL & "	FROM TB_ECF (NOLOCK) EF	          " & vbCrLf
            sSQL = sSQL & "  LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbCrLf
            sSQL = sSQL & " T.COD_TERMINAL = EF.NRO_TERMINAL AND " & vbCrLf
            sSQL = sSQL & " T.COD_LOJA = EF.COD_LOJA  " & vbCrLf
            sSQL = sSQL & "	WHERE				                   " & vbCrLf
            sSQL = sSQL & "		EF.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf
            sSQL = sSQL & "		EF.DTA_ECF  >='" & sDtaInicial & " 00:00:00' AND " & vbCrLf
            sSQL = sSQL & "		EF.DTA_ECF  <='" & sDtaFinal & " 23:59:59'" & vbCrLf
            ' The terminal is outer-joined, so an ECF row with no TB_TERMINAL match has NULL here.
            ' NULL <> 'H' is not true, so with bHomol such rows are dropped too, unlike S_75,
            ' which wraps the column in ISNULL.
            If bHomol Then
                sSQL = sSQL & " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbCrLf
            End If
            ' With no aggregate, grouping reduces the rows to one per day, series and terminal.
            sSQL = sSQL & "	GROUP BY				                   " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),EF.DTA_ECF,112), " & vbCrLf
            sSQL = sSQL & "		EF.NRO_SERIE,		             " & vbCrLf
            sSQL = sSQL & "		EF.NRO_TERMINAL			          " & vbCrLf
            sSQL = sSQL & "	ORDER BY				                   " & vbCrLf
            sSQL = sSQL & "	   CONVERT(VARCHAR(10),EF.DTA_ECF,112) ASC, " & vbCrLf
            sSQL = sSQL & "	   EF.NRO_TERMINAL ASC		              " & vbCrLf
            sSQL = sSQL & " " & vbCrLf

            ' 'M' rows hold one line per ECF day and counter set, with gross and grand-total
            ' values summed.
            sSQL = sSQL & "	SELECT 				                   " & vbCrLf
            sSQL = sSQL & "		'60' AS TIPO,		               " & vbCrLf
            sSQL = sSQL & "		'M' AS SUB_TIPO,	               " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),EF.DTA_ECF,112) AS DTA_EMISSAO," & vbCrLf
            sSQL = sSQL & "		EF.NRO_SERIE,                         " & vbCrLf
            sSQL = sSQL & "		EF.NRO_TERMINAL,                      " & vbCrLf
            sSQL = sSQL & "		'2D' AS MODELO,				           " & vbCrLf
            sSQL = sSQL & "		EF.COO_INICIAL,				           " & vbCrLf
            sSQL = sSQL & "		EF.COO_FINAL,				             " & vbCrLf
            sSQL = sSQL & "		EF.COO_REDUCAOZ,			           " & vbCrLf
            sSQL = sSQL & "		EF.NRO_REDUCAOZ,			           " & vbCrLf
            sSQL = sSQL & "		EF.NRO_REINICIO,			           " & vbCrLf
            ' VLR_BRUTO and NRO_GTFINAL are summed over the ECF rows sharing the grouping keys.
            ' Discount and cancellation are grouping keys, so two rows differing only there give
            ' two output rows.
            sSQL = sSQL & "		SUM(EF.VLR_BRUTO) AS VLR_BRUTO,       " & vbCrLf
            sSQL = sSQL & "    SUM(EF.NRO_GTFINAL) AS VLR_TOTAL, " & vbCrLf
            sSQL = sSQL & "    ISNULL(EF.VLR_DESCONTO,0) AS VLR_DESCONTO," & vbCrLf
            sSQL = sSQL & "    ISNULL(EF.VLR_CANCELAMENTO,0) AS VLR_CANCELAMENTO," & vbCrLf
            sSQL = sSQL & "		'' AS BRANCO   			           " & vbCrLf
            sSQL = sSQL & "	FROM TB_ECF EF				               " & vbCrLf
            sSQL = sSQL & "  LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbCrLf
            sSQL = sSQL & " T.COD_TERMINAL = EF.NRO_TERMINAL AND " & vbCrLf
            sSQL = sSQL & " T.COD_LOJA = EF.COD_LOJA  " & vbCrLf
            sSQL = sSQL & "	WHERE				                   " & vbCrLf
            sSQL = sSQL & "		EF.COD_LOJA ='" & sCodLoja & "' AND 	 " & vbCrLf
            sSQL = sSQL & "		EF.DTA_ECF  >='" & sDtaInicial & " 00:00:00' AND " & vbCrLf
            sSQL = sSQL & "		EF.DTA_ECF  <='" & sDtaFinal & " 23:59:59' " & vbCrLf

            If bHomol Then
                sSQL = sSQL & " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbCrLf
            End If

            sSQL = sSQL & "	GROUP BY			                 	  " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),EF.DTA_ECF,112),  " & vbCrLf
            sSQL = sSQL & "		EF.NRO_SERIE,		              		" & vbCrLf
            sSQL = sSQL & "		EF.NRO_TERMINAL,	                	" & vbCrLf
            sSQL = sSQL & "		EF.COO_INICIAL,				             " & vbCrLf
            sSQL = sSQL & "		EF.COO_FINAL,				              " & vbCrLf
            sSQL = sSQL & "		EF.COO_REDUCAOZ,			           " & vbCrLf
            sSQL = sSQL & "		EF.NRO_REINICIO,			           " & vbCrLf
            sSQL = sSQL & "		EF.NRO_REDUCAOZ,			           " & vbCrLf
            sSQL = sSQL & "    ISNULL(EF.VLR_DESCONTO,0)," & vbCrLf
            sSQL = sSQL & "    ISNULL(EF.VLR_CANCELAMENTO,0) " & vbCrLf
            sSQL = sSQL & "	ORDER BY				                   " & vbCrLf
            sSQL = sSQL & "	   CONVERT(VARCHAR(10),EF.DTA_ECF,112) ASC," & vbCrLf
            sSQL = sSQL & "	   EF.NRO_TERMINAL ASC		             " & vbCrLf
            sSQL = sSQL & " " & vbCrLf

            ' 'A' rows list each positive DAE sale value with its tax code and rate, next to the
            ' ECF's discount and cancellation.
            sSQL = sSQL & "	SELECT 				                   " & vbCrLf
            sSQL = sSQL & "		'60' AS TIPO,			             " & vbCrLf
            sSQL = sSQL & "		'A' AS SUB_TIPO,		             " & vbCrLf
            sSQL = sSQL & "		CONVERT(VARCHAR(10),EF.DTA_ECF,112) AS DTA_EMISSAO," & vbCrLf
            sSQL = sSQL & "		EF.NRO_TERMINAL,          " & vbCrLf
            sSQL = sSQL & "		EF.NRO_SERIE,             " & vbCrLf
            sSQL = sSQL & "		DAE.COD_TRIBUTADO,        " & vbCrLf
            sSQL = sSQL & "		DAE.PER_TRIBUTACAO,       " & vbCrLf
            sSQL = sSQL & "		DAE.VLR_VENDA,            " & vbCrLf
            sSQL = sSQL & "    '' AS BRANCO,                " & vbCrLf
            sSQL = sSQL & "    ISNULL(EF.VLR_DESCONTO,0) VLR_DESCONTO," & vbCrLf
            sSQL = sSQL & "    ISNULL(EF.VLR_CANCELAMENTO,0) AS VLR_CANCELAMENTO " & vbCrLf
            sSQL = sSQL & "	FROM TB_ECF EF                " & vbCrLf
            sSQL = sSQL & "  LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbCrLf
            sSQL = sSQL & " T.COD_TERMINAL = EF.NRO_TERMINAL AND " & vbCrLf
            sSQL = sSQL & " T.COD_LOJA = EF.COD_LOJA  " & vbCrLf
            ' DAE rows match on store, exact ECF timestamp and terminal. The DAE.VLR_VENDA > 0
            ' test in WHERE drops ECF rows without a positive DAE row, so this outer join acts as
            ' an inner one.
            sSQL = sSQL & "	LEFT OUTER JOIN TB_DADOS_ECF DAE ON	  " & vbCrLf
            sSQL = sSQL & "		DAE.COD_LOJA = EF.COD_LOJA AND		  " & vbCrLf
            sSQL = sSQL & "		DAE.DTA_ECF = EF.DTA_ECF AND		  " & vbCrLf
            sSQL = sSQL & "		DAE.NRO_TERMINAL = EF.NRO_TERMINAL  " & vbCrLf
            sSQL = sSQL & "	WHERE				                           " & vbCrLf
            sSQL = sSQL & "		EF.COD_LOJA ='" & sCodLoja & "' AND	   " & vbCrLf
            sSQL = sSQL & "		EF.DTA_ECF  >='" & sDtaInicial & " 00:00:00' AND 	" & vbCrLf
            sSQL = sSQL & "		EF.DTA_ECF  <='" & sDtaFinal & " 23:59:59' AND	" & vbCrLf
            sSQL = sSQL & "     DAE.VLR_VENDA > 0                " & vbCrLf

            ' This SELECT has no GROUP BY or ORDER BY: rows come one per matching DAE row in
            ' server order, and the optional terminal test is the last text before the next
            ' statement.
            If bHomol Then
                sSQL = sSQL & " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbCrLf
            End If

            ' 'D' rows sum sale items per day, terminal, series, product, tax code and rate.
            sSQL = sSQL & " SELECT 				                        " & vbCrLf
            sSQL = sSQL & "	 '60' AS TIPO,	                     " & vbCrLf
            sSQL = sSQL & "	 'D' AS SUB_TIPO,	                  " & vbCrLf
            sSQL = sSQL & "	 CONVERT(VARCHAR(10),EF.DTA_ECF,112) AS DTA_EMISSAO," & vbCrLf
            sSQL = sSQL & "	 EF.NRO_TERMINAL,   	               " & vbCrLf
            sSQL = sSQL & "	 EF.NRO_SERIE,	                     " & vbCrLf
            sSQL = sSQL & "	 IM.COD_PRODUTO,                     " & vbCrLf
            sSQL = sSQL & "	 SUM(IM.QTD_PEDIDO) AS QUANTIDADE,   " & vbCrLf
            sSQL = sSQL & "	 SUM(IM.VLR_LIQUIDO) AS VALOR,       " & vbCrLf
            sSQL = sSQL & "	 IM.COD_TRIBUTACAO, 	               " & vbCrLf
            sSQL = sSQL & "	 IM.PER_TRIBUTACAO,	                 " & vbCrLf
            sSQL = sSQL & "	 SUM(IM.VLR_ICMS) AS VLR_ICMS,       " & vbCrLf
            sSQL = sSQL & "	 '' AS BRANCO  	                   " & vbCrLf
            sSQL = sSQL & "FROM TB_ITENS_MOVIMENTACAO IM         " & vbCrLf
            sSQL = sSQL & "LEFT OUTER JOIN TB_VENDAS VD ON		    " & vbCrLf
            sSQL = sSQL & "   VD.COD_LOJA = IM.COD_LOJA AND	    " & vbCrLf
            sSQL = sSQL & "	 VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO AND	 " & vbCrLf
            sSQL = sSQL & "	 VD.NRO_VENDA = IM.NRO_MOVIMENTACAO " & vbCrLf
            sSQL = sSQL & "LEFT OUTER JOIN TB_ECF EF ON		       " & vbCrLf
            ' TB_ECF is reached by the sale's calendar day and terminal. The WHERE tests
            ' EF.DTA_ECF, so items of a sale with no ECF row that day for that terminal are left
            ' out.
            sSQL = sSQL & "	 CONVERT(VARCHAR(10),EF.DTA_ECF,112) = CONVERT(VARCHAR(10),VD.DTA_HRA_VENDA,112) AND	" & vbCrLf
            sSQL = sSQL & "	 EF.COD_LOJA = VD.COD_LOJA AND	    " & vbCrLf
            sSQL = sSQL & "	 EF.NRO_TERMINAL = VD.COD_TERMINAL   " & vbCrLf
            sSQL = sSQL & "  LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbCrLf
            sSQL = sSQL & " T.COD_TERMINAL = EF.NRO_TERMINAL AND " & vbCrLf
            sSQL = sSQL & " T.COD_LOJA = EF.COD_LOJA  " & vbCrLf
            sSQL = sSQL & "WHERE		                           " & vbCrLf
            sSQL = sSQL & "	IM.COD_LOJA ='" & sCodLoja & "' AND	 " & vbCrLf
            sSQL = sSQL & "	EF.DTA_ECF >='" & sDtaInicial & " 00:00:00' AND	" & vbCrLf
            sSQL = sSQL & "	EF.DTA_ECF <='" & sDtaFinal & " 23:59:59' AND	" & vbCrLf
            ' Only items with a positive net value count. Items whose status is D, C or NULL are
            ' dropped, since NOT IN is not true for NULL. Sales whose return status is NULL pass
            ' through ISNULL.
            sSQL = sSQL & "  IM.VLR_LIQUIDO > 0 AND " & vbCrLf
            sSQL = sSQL & "	IM.FLG_MOVIMENTACAO IN ('V')	AND      " & vbCrLf
            sSQL = sSQL & "  IM.STS_ITEM_MOVIMENTACAO NOT IN ('D','C') AND " & vbCrLf
            sSQL = sSQL & "  ISNULL(VD.STS_DEVOLUCAO,'') <> 'D' " & vbCrLf
            If bHomol Then
                sSQL = sSQL & " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbCrLf
            End If
            sSQL = sSQL & "GROUP BY	                           " & vbCrLf
            sSQL = sSQL & "	CONVERT(VARCHAR(10),EF.DTA_ECF,112)," & vbCrLf
            sSQL = sSQL & "  EF.NRO_TERMINAL,                   " & vbCrLf
            sSQL = sSQL & " 	EF.NRO_SERIE,	                     " & vbCrLf
            sSQL = sSQL & "	IM.COD_PRODUTO,                     " & vbCrLf
            sSQL = sSQL & "	IM.COD_TRIBUTACAO,	               " & vbCrLf
            sSQL = sSQL & "	IM.PER_TRIBUTACAO                   " & vbCrLf
            sSQL = sSQL & "ORDER BY	                           " & vbCrLf
            sSQL = sSQL & "  CONVERT(VARCHAR(10),EF.DTA_ECF,112)," & vbCrLf
            sSQL = sSQL & "  EF.NRO_SERIE	                     " & vbCrLf
            sSQL = sSQL & " " & vbCrLf

            ' 'I' rows list each qualifying item unaggregated, with the sale's COO and the item's
            ' IDE_SEQFIS, under the same filters as 'D'.
            sSQL = sSQL & "SELECT 				                               " & vbCrLf
            sSQL = sSQL & "	'60' AS TIPO,			                         " & vbCrLf
            sSQL = sSQL & "	'I' AS SUB_TIPO,			                       " & vbCrLf
            sSQL = sSQL & "	CONVERT(VARCHAR(10),EF.DTA_ECF,112) AS DTA_EMISSAO, " & vbCrLf
            sSQL = sSQL & "	EF.NRO_TERMINAL, 			                         " & vbCrLf
            sSQL = sSQL & "	EF.NRO_SERIE,				                           " & vbCrLf
            sSQL = sSQL & "	'2D' AS MODELO,				                       " & vbCrLf
            sSQL = sSQL & "	VD.COO,				                                 " & vbCrLf
            sSQL = sSQL & "	IM.IDE_SEQFIS,				                         " & vbCrLf
            sSQL = sSQL & "	IM.COD_PRODUTO,				                         " & vbCrLf
            sSQL = sSQL & "	IM.QTD_PEDIDO,				                         " & vbCrLf
            sSQL = sSQL & "	IM.VLR_ITEM,				                           " & vbCrLf
            sSQL = sSQL & "	IM.VLR_LIQUIDO,				                         " & vbCrLf
            sSQL = sSQL & "	IM.COD_TRIBUTACAO,                                 " & vbCrLf
            sSQL = sSQL & "	IM.PER_TRIBUTACAO,			                         " & vbCrLf
            sSQL = sSQL & "	IM.VLR_ICMS,				                           " & vbCrLf
            sSQL = sSQL & "	'' AS BRANCO       			                         " & vbCrLf
            sSQL = sSQL & "FROM TB_ITENS_MOVIMENTACAO IM                         " & vbCrLf
            sSQL = sSQL & "LEFT OUTER JOIN TB_VENDAS VD ON		                   " & vbCrLf
            sSQL = sSQL & "   VD.COD_LOJA = IM.COD_LOJA AND	                   " & vbCrLf
            sSQL = sSQL & "	 VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO AND	       " & vbCrLf
            sSQL = sSQL & "	 VD.NRO_VENDA = IM.NRO_MOVIMENTACAO                 " & vbCrLf
            sSQL = sSQL & "LEFT OUTER JOIN TB_ECF EF ON		                     " & vbCrLf
            sSQL = sSQL & "	 CONVERT(VARCHAR(10),EF.DTA_ECF,112) = CONVERT(VARCHAR(10),VD.DTA_HRA_VENDA,112) AND	" & vbCrLf
            sSQL = sSQL & "	 EF.COD_LOJA = VD.COD_LOJA AND	                   " & vbCrLf
            sSQL = sSQL & "	 EF.NRO_TERMINAL = VD.COD_TERMINAL                  " & vbCrLf
            sSQL = sSQL & "  LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbCrLf
            sSQL = sSQL & " T.COD_TERMINAL = EF.NRO_TERMINAL AND " & vbCrLf
            sSQL = sSQL & " T.COD_LOJA = EF.COD_LOJA  " & vbCrLf
            sSQL = sSQL & "WHERE		                                           " & vbCrLf
            sSQL = sSQL & "	IM.COD_LOJA ='" & sCodLoja & "' AND	                " & vbCrLf
            sSQL = sSQL & "	EF.DTA_ECF >='" & sDtaInicial & " 00:00:00' AND	    " & vbCrLf
            sSQL = sSQL & "	EF.DTA_ECF <='" & sDtaFinal & " 23:59:59' AND	      " & vbCrLf
            sSQL = sSQL & "  IM.VLR_LIQUIDO > 0 AND " & vbCrLf
            sSQL = sSQL & "	IM.FLG_MOVIMENTACAO IN ('V')	AND      " & vbCrLf
            sSQL = sSQL & " IM.STS_ITEM_MOVIMENTACAO NOT IN ('D','C') AND " & vbCrLf
            sSQL = sSQL & " ISNULL(VD.STS_DEVOLUCAO,'') <> 'D' " & vbCrLf

            If bHomol Then
                sSQL = sSQL & " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbCrLf
            End If

            ' Sorting by day, terminal, series, COO and item sequence keeps the items of one
            ' coupon together and in order.
            sSQL = sSQL & "	ORDER BY 					                             " & vbCrLf
            sSQL = sSQL & "	    CONVERT(VARCHAR(10),EF.DTA_ECF,112) ASC,		 	" & vbCrLf
            sSQL = sSQL & "	    EF.NRO_TERMINAL ASC,				                 " & vbCrLf
            sSQL = sSQL & "		 EF.NRO_SERIE,                                     " & vbCrLf
            sSQL = sSQL & "    	 VD.COO ASC,	                                     " & vbCrLf
            sSQL = sSQL & "      IM.IDE_SEQFIS ASC                                 " & vbCrLf
            sSQL = sSQL & " " & vbCrLf

            ' 'R' rows sum the same filtered items per day, product, tax code and rate across all
            ' terminals and series. A product sold 2 units on one terminal and 3 on another on the
            ' same day gives two 'D' rows, of 2 and 3, and one 'R' row of 5.
            sSQL = sSQL & "SELECT 	                                          " & vbCrLf
            sSQL = sSQL & "	'60' AS TIPO,	                                    " & vbCrLf
            sSQL = sSQL & "	'R' AS SUB_TIPO,	                                 " & vbCrLf
            sSQL = sSQL & "  CONVERT(VARCHAR(10),EF.DTA_ECF,112) AS DTA_EMISSAO, " & vbCrLf
            sSQL = sSQL & "	 IM.COD_PRODUTO,	                                 " & vbCrLf
            sSQL = sSQL & "	 SUM(IM.QTD_PEDIDO) AS QUANTIDADE, 	               " & vbCrLf
            sSQL = sSQL & "	 SUM(IM.VLR_LIQUIDO) AS VALOR, 	                  " & vbCrLf
            ' VALOR_BASE repeats the same net sum as VALOR.
            sSQL = sSQL & "  SUM(IM.VLR_LIQUIDO) AS VALOR_BASE,                " & vbCrLf
            sSQL = sSQL & "	 IM.COD_TRIBUTACAO, 	                              " & vbCrLf
            sSQL = sSQL & "	 IM.PER_TRIBUTACAO,                                " & vbCrLf
            sSQL = sSQL & "	 SUM(IM.VLR_ICMS) AS VLR_ICMS, 	                  " & vbCrLf
            sSQL = sSQL & "	 '' AS BRANCO                                      " & vbCrLf
            sSQL = sSQL & "FROM TB_ITENS_MOVIMENTACAO IM                       " & vbCrLf
            sSQL = sSQL & "LEFT OUTER JOIN TB_VENDAS VD ON		               " & vbCrLf
            sSQL = sSQL & "  VD.COD_LOJA = IM.COD_LOJA AND	                  " & vbCrLf
            sSQL = sSQL & "	 VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO AND	      " & vbCrLf
            sSQL = sSQL & "	 VD.NRO_VENDA = IM.NRO_MOVIMENTACAO                " & vbCrLf
            sSQL = sSQL & "LEFT OUTER JOIN TB_ECF EF ON		                  " & vbCrLf
            sSQL = sSQL & "	 CONVERT(VARCHAR(10),EF.DTA_ECF,112) = CONVERT(VARCHAR(10),VD.DTA_HRA_VENDA,112) AND	" & vbCrLf
            sSQL = sSQL & "	 EF.COD_LOJA = VD.COD_LOJA AND	                  " & vbCrLf
            sSQL = sSQL & "	 EF.NRO_TERMINAL = VD.COD_TERMINAL                 " & vbCrLf
            sSQL = sSQL & "  LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbCrLf
            sSQL = sSQL & " T.COD_TERMINAL = EF.NRO_TERMINAL AND " & vbCrLf
            sSQL = sSQL & " T.COD_LOJA = EF.COD_LOJA  " & vbCrLf
            sSQL = sSQL & "WHERE		                                          " & vbCrLf
            sSQL = sSQL & "  IM.COD_LOJA ='" & sCodLoja & "' AND	            " & vbCrLf
            sSQL = sSQL & "  EF.DTA_ECF >='" & sDtaInicial & " 00:00:00' AND	  " & vbCrLf
            sSQL = sSQL & "	 EF.DTA_ECF <='" & sDtaFinal & " 23:59:59' AND	   " & vbCrLf
            sSQL = sSQL & "	 IM.FLG_MOVIMENTACAO IN ('V')	AND      " & vbCrLf
            sSQL = sSQL & "  IM.STS_ITEM_MOVIMENTACAO NOT IN ('D','C') AND " & vbCrLf
            sSQL = sSQL & "  ISNULL(VD.STS_DEVOLUCAO,'') <> 'D' AND " & vbCrLf
            sSQL = sSQL & " IM.VLR_LIQUIDO > 0 " & vbCrLf
            If bHomol Then
                sSQL = sSQL & " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbCrLf
            End If
            sSQL = sSQL & "GROUP BY 		                                       " & vbCrLf
            sSQL = sSQL & "	 CONVERT(VARCHAR(10),EF.DTA_ECF,112), 	            " & vbCrLf
            sSQL = sSQL & "	 IM.COD_PRODUTO,	                                 " & vbCrLf
            sSQL = sSQL & "	 IM.COD_TRIBUTACAO,                   	            " & vbCrLf
            sSQL = sSQL & "	 IM.PER_TRIBUTACAO	                               " & vbCrLf
            sSQL = sSQL & " ORDER BY 		                                       " & vbCrLf
            sSQL = sSQL & "	 CONVERT(VARCHAR(10),EF.DTA_ECF,112),	            " & vbCrLf
            sSQL = sSQL & "	 IM.COD_PRODUTO	                                   " & vbCrLf
            sSQL = sSQL & " " & vbCrLf

            Return sSQL

        Catch ex As Exception
            Throw New Exception("S_60  -" & vbCrLf & ex.Message)
        End Try
    End Function


    Public Shared Function S_74(ByVal sCodLoja As String, ByVal sDtaInicial As String, ByVal sDtaFinal As String) As String
        Try
            sCodLoja = Replace(sCodLoja, "'", "''")
            sDtaInicial = Replace(sDtaInicial, "'", "''")
            sDtaFinal = Replace(sDtaFinal, "'", "''")

            Dim sSQL As String = ""
            sSQL = sSQL & " SELECT " & vbCrLf
            sSQL = sSQL & " '74' AS TIPO, " & vbCrLf
            sSQL = sSQL & " '' AS DTA_INVENTARIO, " & vbCrLf
            sSQL = sSQL & " PE.COD_PRODUTO, " & vbCrLf
            sSQL = sSQL & " PB.DSC_PRODUTO , " & vbCrLf
            ' A product moved inside the period takes that movement's QTD_ESTOQUE. One moved only
            ' after the period takes the first later movement's value, and one never moved takes
            ' PE.QTA_ESTOQUE.
            sSQL = sSQL & " Case When IM.QTD_ESTOQUE IS NOT NULL Then IM.QTD_ESTOQUE " & vbCrLf
            sSQL = sSQL & "      When I.QTD_ESTOQUE IS NOT NULL Then I.QTD_ESTOQUE " & vbCrLf
            sSQL = sSQL & "	    Else PE.QTA_ESTOQUE End AS QTD_ESTOQUE," & vbCrLf
            ' Divides the stock row's purchase value by its package quantity, dividing by 1 when
            ' that quantity is NULL or 0, and rounds to two decimals. For example, 24.00 over 12
            ' gives 2.00 and 24.00 over 0 gives 24.00; a NULL purchase value gives 0.
            sSQL = sSQL & " CONVERT(Decimal(12,2),ISNULL((PE.VALOR_COMPRA / (Case When ISNULL(PE.QTA_EMBALAGEM,0 ) = 0 Then 1 Else ISNULL( PE.QTA_EMBALAGEM,0) End)),0)) AS VLR_ITEM," & vbCrLf
            ' A movement's purchase value is used only when positive. It is divided by the
            ' movement's package quantity, or the stock row's when that is NULL, with 0 replaced
            ' by 1. If both quantities are NULL, the comparison with 0 is not true, the division
            ' is by NULL, and the result is NULL.
            sSQL = sSQL & " Case When IM.VLR_COMPRA Is Not NULL And IM.VLR_COMPRA > 0 Then IM.VLR_COMPRA / Case When ISNULL(IM.QTD_EMBALAGEM,PE.QTA_EMBALAGEM) = 0 Then 1 Else ISNULL(IM.QTD_EMBALAGEM,PE.QTA_EMBALAGEM) End " & vbCrLf
            sSQL = sSQL & "	    When I.VLR_COMPRA Is Not NULL And I.VLR_COMPRA > 0 Then I.VLR_COMPRA / Case When ISNULL(I.QTD_EMBALAGEM,PE.QTA_EMBALAGEM) = 0 Then 1 Else ISNULL(I.QTD_EMBALAGEM,PE.QTA_EMBALAGEM) End " & vbCrLf
            sSQL = sSQL & "	    Else PE.VALOR_COMPRA / Case When PE.QTA_EMBALAGEM Is NULL Or PE.QTA_EMBALAGEM = 0 Then 1 Else PE.QTA_EMBALAGEM End End AS VLR_COMPRA,   " & vbCrLf
            sSQL = sSQL & " '' AS COD_MER, " & vbCrLf
            sSQL = sSQL & " EM.NRO_CNPJ, " & vbCrLf
            sSQL = sSQL & " EM.DSC_INSCRICAO_ESTADUAL, " & vbCrLf
            sSQL = sSQL & " EM.UF, " & vbCrLf
            sSQL = sSQL & " '' AS BRANCO " & vbCrLf
            ' Starting from TB_PRODUTO_ESTOQUE lists products whether or not they moved; the
            ' movement joins below only supply values.
            sSQL = sSQL & " FROM TB_PRODUTO_ESTOQUE (NOLOCK)   PE " & vbCrLf
            sSQL = sSQL & " LEFT OUTER JOIN TB_PRODUTO_BASICO PB on " & vbCrLf
            sSQL = sSQL & " PB.COD_PRODUTO = PE.COD_PRODUTO " & vbCrLf
            sSQL = sSQL & " LEFT OUTER JOIN TB_EMPRESAS (NOLOCK)EM ON	 " & vbCrLf
            sSQL = sSQL & " EM.COD_LOJA = PE.COD_LOJA " & vbCrLf
            sSQL = sSQL & " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) IM ON   " & vbCrLf
            sSQL = sSQL & " IM.COD_PRODUTO = PB.COD_PRODUTO AND   " & vbCrLf
            sSQL = sSQL & " IM.COD_LOJA = PE.COD_LOJA  AND " & vbCrLf
            ' The two subqueries take the latest date in the period and the highest IDE_SEQFIS on
            ' that latest date, which together pick the product's last movement in the store. With
            ' no movement in the period both return NULL, the equality is not true, and IM stays
            ' NULL.
            sSQL = sSQL & " IM.DTA_MOVIMENTACAO  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  " & vbCrLf
            sSQL = sSQL & "									FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf
            sSQL = sSQL & "									WHERE   " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & sDtaInicial & " 00:00:00' AND  " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  <= '" & sDtaFinal & " 23:59:59'  " & vbCrLf
            sSQL = sSQL & "									ORDER BY DTA_MOVIMENTACAO DESC) AND  " & vbCrLf
            sSQL = sSQL & " IM.IDE_SEQFIS  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.IDE_SEQFIS  " & vbCrLf
            sSQL = sSQL & "									FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf
            sSQL = sSQL & "									WHERE   " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & sDtaInicial & " 00:00:00' AND  " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  <= '" & sDtaFinal & " 23:59:59'  " & vbCrLf
            sSQL = sSQL & "									ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC)  " & vbCrLf
            sSQL = sSQL & " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) I ON   " & vbCrLf
            sSQL = sSQL & " I.COD_PRODUTO = PB.COD_PRODUTO AND   " & vbCrLf
            sSQL = sSQL & " I.COD_LOJA = PE.COD_LOJA  AND " & vbCrLf
            ' Same pairing for I, ascending from the last day's 23:59:59, which picks the first
            ' movement at or after that moment.
            sSQL = sSQL & " I.DTA_MOVIMENTACAO  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  " & vbCrLf
            sSQL = sSQL & "									FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf
            sSQL = sSQL & "									WHERE   " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & sDtaFinal & " 23:59:59'  " & vbCrLf
            sSQL = sSQL & "									ORDER BY DTA_MOVIMENTACAO ASC) AND  " & vbCrLf
            sSQL = sSQL & " I.IDE_SEQFIS  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.IDE_SEQFIS  " & vbCrLf
            sSQL = sSQL & "									FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf
            sSQL = sSQL & "									WHERE   " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf
            sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & sDtaFinal & " 23:59:59'  " & vbCrLf
            sSQL = sSQL & "									ORDER BY DTA_MOVIMENTACAO ASC, IDE_SEQFIS ASC)  " & vbCrLf
            sSQL = sSQL & " WHERE					           " & vbCrLf
            sSQL = sSQL & " PE.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf
            sSQL = sSQL & " PE.STATUS_PRODUTO ='A' AND " & vbCrLf
            ' The CASE is repeated because a SELECT alias cannot be used in WHERE. Only products
            ' whose chosen quantity is above zero pass, and a NULL quantity fails.
            sSQL = sSQL & " (Case When IM.QTD_ESTOQUE IS NOT NULL Then IM.QTD_ESTOQUE " & vbCrLf
            sSQL = sSQL & "       When I.QTD_ESTOQUE IS NOT NULL Then I.QTD_ESTOQUE " & vbCrLf
            sSQL = sSQL & "	     Else PE.QTA_ESTOQUE End) > 0 " & vbCrLf
            ' There is no aggregate, so grouping by every selected expression works as DISTINCT.
            ' It collapses duplicate rows, such as several movement rows sharing one date and
            ' sequence.
            sSQL = sSQL & " GROUP BY PE.COD_LOJA," & vbCrLf
            sSQL = sSQL & "		 PE.COD_PRODUTO, " & vbCrLf
            sSQL = sSQL & "		 PB.DSC_PRODUTO," & vbCrLf
            sSQL = sSQL & "		 EM.NRO_CNPJ, " & vbCrLf
            sSQL = sSQL & "		 EM.DSC_INSCRICAO_ESTADUAL, " & vbCrLf
            sSQL = sSQL & "		 EM.UF, " & vbCrLf
            sSQL = sSQL & "		 Case When IM.QTD_ESTOQUE IS NOT NULL Then IM.QTD_ESTOQUE " & vbCrLf
            sSQL = sSQL & "		      When I.QTD_ESTOQUE IS NOT NULL Then I.QTD_ESTOQUE " & vbCrLf
            sSQL = sSQL & "			  Else PE.QTA_ESTOQUE End ," & vbCrLf
            sSQL = sSQL & "		 CONVERT(Decimal(12,2),ISNULL((PE.VALOR_COMPRA / (Case When ISNULL(PE.QTA_EMBALAGEM,0 ) = 0 Then 1 Else ISNULL( PE.QTA_EMBALAGEM,0) End)),0)) ," & vbCrLf
            sSQL = sSQL & "		 Case When IM.VLR_COMPRA Is Not NULL And IM.VLR_COMPRA > 0 Then IM.VLR_COMPRA / Case When ISNULL(IM.QTD_EMBALAGEM,PE.QTA_EMBALAGEM) = 0 Then 1 Else ISNULL(IM.QTD_EMBALAGEM,PE.QTA_EMBALAGEM) End " & vbCrLf
            sSQL = sSQL & "		      When I.VLR_COMPRA Is Not NULL And I.VLR_COMPRA > 0 Then I.VLR_COMPRA / Case When ISNULL(I.QTD_EMBALAGEM,PE.QTA_EMBALAGEM) = 0 Then 1 Else ISNULL(I.QTD_EMBALAGEM,PE.QTA_EMBALAGEM) End " & vbCrLf
            sSQL = sSQL & "			  Else PE.VALOR_COMPRA / Case When PE.QTA_EMBALAGEM Is NULL Or PE.QTA_EMBALAGEM = 0 Then 1 Else PE.QTA_EMBALAGEM End End" & vbCrLf
            sSQL = sSQL & " ORDER BY pb.DSC_PRODUTO ASC" & vbCrLf
            Return sSQL

        Catch ex As Exception
            Throw New Exception("S_74  -" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns one SELECT of products with classification, description and unit. With b74 False the
    ''' products are those with qualifying sale or purchase movements in the period. With b74 True
    ''' they are the active positive-stock products chosen as in S_74, plus products with a
    ''' qualifying movement. bCompra and bVenda pick which movements qualify, sForne excludes
    ''' receipts from listed suppliers only when b74 is False, and bHomol drops terminals flagged
    ''' 'H'.
    ''' </summary>
    Public Shared Function S_75(ByVal sCodLoja As String, ByVal sDtaInicial As String, ByVal sDtaFinal As String, ByVal b74 As Boolean, ByVal bCompra As Boolean, ByVal bVenda As Boolean, ByVal sForne As String, Optional ByVal bHomol As Boolean = False) As String
        Dim sSQL As String = New String("")
        Dim sFiltroV As String = " 1 = 0 "
        Dim sFiltroC As String = " 1 = 0 "
        Try
            sCodLoja = Replace(sCodLoja, "'", "''")
            sDtaInicial = Replace(sDtaInicial, "'", "''")
            sDtaFinal = Replace(sDtaFinal, "'", "''")
            If sForne <> String.Empty Then sForne = ListaSQL(sForne)

            ' Movement-based form: every row starts from TB_ITENS_MOVIMENTACAO, so a product with
            ' no movement rows never appears.
            If b74 = False Then
                sSQL = "	SELECT 	                                        " & vbCrLf
                sSQL = sSQL & "	 '75' as TIPO,	                                  " & vbCrLf
                sSQL = sSQL & "	 '' AS DTA_INICIAL,	                            " & vbCrLf
                sSQL = sSQL & "	 '' AS DTA_FINAL,                            	 " & vbCrLf
                sSQL = sSQL & "	 IM.COD_PRODUTO   AS PRODUTO,	                   " & vbCrLf
                sSQL = sSQL & "	 CL.DSC_CLASSIFICACAO ,	                         " & vbCrLf
                sSQL = sSQL & "   PB.DSC_PRODUTO,	                               " & vbCrLf
                sSQL = sSQL & "	 PB.COD_UNIDADE,	                               " & vbCrLf
                sSQL = sSQL & " 0 AS ALIQ_IPI,	                                  " & vbCrLf
                sSQL = sSQL & " 0 AS ALIQ_ICMS,                                  " & vbCrLf
                sSQL = sSQL & " 0 AS REDUCAO,                                    " & vbCrLf
                sSQL = sSQL & " 0 AS BASE                                        " & vbCrLf
                sSQL = sSQL & "	FROM TB_ITENS_MOVIMENTACAO IM	                   " & vbCrLf
                sSQL = sSQL & "	LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON	       " & vbCrLf
                sSQL = sSQL & "	 PB.COD_PRODUTO = IM.COD_PRODUTO 	             " & vbCrLf
                sSQL = sSQL & "	LEFT OUTER JOIN TB_CLASSIFICACAO CL ON	          " & vbCrLf
                sSQL = sSQL & "	 CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO 	 " & vbCrLf
                sSQL = sSQL & "	LEFT OUTER JOIN TB_VENDAS(NOLOCK) VD ON       	 " & vbCrLf
                sSQL = sSQL & "	 VD.COD_LOJA = IM.COD_LOJA AND               	 " & vbCrLf
                sSQL = sSQL & "	 VD.NRO_VENDA = IM.NRO_MOVIMENTACAO AND      	 " & vbCrLf
                sSQL = sSQL & "	 VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO AND  	 " & vbCrLf
                ' The CCF and FLG_NOTA test sits in the join, so a sale failing it leaves VD and T
                ' NULL without removing the item. The ISNULL tests below then treat it as having
                ' no return status.
                sSQL = sSQL & "	 (VD.CCF > 0 OR  VD.FLG_NOTA = 'S')          	 " & vbCrLf
                sSQL = sSQL & " LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbCrLf
                sSQL = sSQL & " T.COD_TERMINAL = VD.COD_TERMINAL AND " & vbCrLf
                sSQL = sSQL & " T.COD_LOJA = VD.COD_LOJA  " & vbCrLf
                ' Notes match the movement by store, exact timestamp and number. The purchase
                ' filter reads the emission date through this join, so a receipt item with no
                ' matching note fails that filter.
                sSQL = sSQL & "	LEFT OUTER JOIN TB_NOTA NTA ON		          " & vbCrLf
                sSQL = sSQL & "	NTA.COD_LOJA = IM.COD_LOJA  AND " & vbCrLf
                sSQL = sSQL & "	NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO AND " & vbCrLf
                sSQL = sSQL & "	NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO " & vbCrLf
                sSQL = sSQL & "	WHERE	                                           " & vbCrLf
                sSQL = sSQL & "	 IM.COD_LOJA ='" & sCodLoja & "'  	          " & vbCrLf

                If bHomol Then
                    ' ISNULL keeps movements with no linked terminal when bHomol is set.
                    sSQL = sSQL & " AND ISNULL(T.FLG_TIPO_TERMINAL,'') <> 'H' " & vbCrLf
                End If

                If sForne <> String.Empty Then
                    ' Sales pass on their flag. A receipt needs its note's supplier to be outside
                    ' the list; with no matching note that column is NULL, which NOT IN does not
                    ' count as true, so the receipt is excluded.
                    sSQL = sSQL & " AND (IM.FLG_MOVIMENTACAO <> 'R' OR NTA.COD_RELACIONA NOT IN (" & sForne & "))" & vbCrLf
                End If

                ' The two filters are built separately and combined below. A filter not chosen
                ' stays 1 = 0, so with neither bCompra nor bVenda no movement counts.
                If bVenda = True Then
                    ' Sales are dated by the movement timestamp and must be flagged 'V'.
                    sFiltroV = " (IM.DTA_MOVIMENTACAO   >='" & sDtaInicial & " 00:00:00' AND  " & vbCrLf
                    sFiltroV = sFiltroV & " IM.DTA_MOVIMENTACAO   <='" & sDtaFinal & " 23:59:59' AND    	 " & vbCrLf
                    sFiltroV = sFiltroV & " IM.VLR_LIQUIDO > 0  AND " & vbCrLf
                    sFiltroV = sFiltroV & " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'') NOT IN ('D','C') AND " & vbCrLf
                    sFiltroV = sFiltroV & " ISNULL(VD.STS_DEVOLUCAO,'') <> 'D' AND " & vbCrLf
                    sFiltroV = sFiltroV & " IM.FLG_MOVIMENTACAO IN ('V') ) " & vbCrLf
                End If

                If bCompra = True Then
                    ' Purchases are dated by the note's emission date rather than the movement
                    ' date, and must be flagged 'R'.
                    sFiltroC = " (NTA.DTA_EMISSAO   >='" & sDtaInicial & " 00:00:00' AND  " & vbCrLf
                    sFiltroC = sFiltroC & " NTA.DTA_EMISSAO   <='" & sDtaFinal & " 23:59:59' AND    	 " & vbCrLf
                    sFiltroC = sFiltroC & " IM.VLR_LIQUIDO > 0  AND " & vbCrLf
                    sFiltroC = sFiltroC & " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'') NOT IN ('D','C') AND " & vbCrLf
                    sFiltroC = sFiltroC & " ISNULL(VD.STS_DEVOLUCAO,'') <> 'D' AND " & vbCrLf
                    sFiltroC = sFiltroC & " IM.FLG_MOVIMENTACAO IN ('R') ) " & vbCrLf
                End If

                ' With both flags True the last branch joins the two filters with OR, so an item
                ' qualifies as either a sale or a purchase.
                If bCompra = True AndAlso bVenda = False Then
                    sSQL = sSQL & " AND (" & sFiltroC & ") " & vbCrLf
                ElseIf bVenda = True AndAlso bCompra = False Then
                    sSQL = sSQL & " AND (" & sFiltroV & ")" & vbCrLf
                Else
                    sSQL = sSQL & " AND (" & sFiltroC & " OR " & sFiltroV & ") " & vbCrLf
                End If

                ' Grouping gives one row per product, classification, description and unit; a
                ' product moved many times still appears once.
                sSQL = sSQL & "	GROUP BY	                                       " & vbCrLf
                sSQL = sSQL & "	 IM.COD_PRODUTO,	                              " & vbCrLf
                sSQL = sSQL & "	 CL.DSC_CLASSIFICACAO,	                        " & vbCrLf
                sSQL = sSQL & "	 PB.DSC_PRODUTO,	                              " & vbCrLf
                sSQL = sSQL & "	 PB.COD_UNIDADE	                              " & vbCrLf
                sSQL = sSQL & "	ORDER BY IM.COD_PRODUTO ASC	                  " & vbCrLf

            Else

                ' Stock-based form: it starts from TB_PRODUTO_ESTOQUE with the same last-in-period
                ' and first-after-period movement joins as S_74, but uses their quantities only in
                ' WHERE.
                sSQL = "	SELECT 										                              " & vbCrLf
                sSQL = sSQL & "	'75' as TIPO,	                  			  " & vbCrLf
                sSQL = sSQL & "	'' AS DTA_INICIAL,	            			  " & vbCrLf
                sSQL = sSQL & "	'' AS DTA_FINAL,           				   " & vbCrLf
                sSQL = sSQL & "	PE.COD_PRODUTO  AS PRODUTO,					   " & vbCrLf
                sSQL = sSQL & "	CL.DSC_CLASSIFICACAO ,		         			  " & vbCrLf
                sSQL = sSQL & "	PB.DSC_PRODUTO,				               	  " & vbCrLf
                sSQL = sSQL & "	PB.COD_UNIDADE,						                 " & vbCrLf
                sSQL = sSQL & " 0 AS ALIQ_IPI,	                             " & vbCrLf
                sSQL = sSQL & " 0 AS ALIQ_ICMS,                             " & vbCrLf
                sSQL = sSQL & " 0 AS REDUCAO,                               " & vbCrLf
                sSQL = sSQL & " 0 AS BASE                                   " & vbCrLf
                sSQL = sSQL & "	FROM TB_PRODUTO_ESTOQUE (NOLOCK)   PE       " & vbCrLf
                sSQL = sSQL & "	LEFT OUTER JOIN TB_PRODUTO_BASICO PB on     " & vbCrLf
                sSQL = sSQL & "   PB.COD_PRODUTO = PE.COD_PRODUTO           " & vbCrLf
                sSQL = sSQL & "	LEFT OUTER JOIN TB_CLASSIFICACAO CL ON 	  " & vbCrLf
                sSQL = sSQL & "   CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO 	 " & vbCrLf
                sSQL = sSQL & " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) IM ON   " & vbCrLf
                sSQL = sSQL & " IM.COD_PRODUTO = PB.COD_PRODUTO AND   " & vbCrLf
                sSQL = sSQL & " IM.COD_LOJA = PE.COD_LOJA  AND " & vbCrLf
                sSQL = sSQL & " IM.DTA_MOVIMENTACAO  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  " & vbCrLf
                sSQL = sSQL & "									FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf
                sSQL = sSQL & "									WHERE   " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & sDtaInicial & " 00:00:00' AND  " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  <= '" & sDtaFinal & " 23:59:59'  " & vbCrLf
                sSQL = sSQL & "									ORDER BY DTA_MOVIMENTACAO DESC) AND  " & vbCrLf
                sSQL = sSQL & " IM.IDE_SEQFIS  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.IDE_SEQFIS  " & vbCrLf
                sSQL = sSQL & "									FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf
                sSQL = sSQL & "									WHERE   " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & sDtaInicial & " 00:00:00' AND  " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  <= '" & sDtaFinal & " 23:59:59'  " & vbCrLf
                sSQL = sSQL & "									ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC)  " & vbCrLf
                sSQL = sSQL & " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) I ON   " & vbCrLf
                sSQL = sSQL & " I.COD_PRODUTO = PB.COD_PRODUTO AND   " & vbCrLf
                sSQL = sSQL & " I.COD_LOJA = PE.COD_LOJA  AND " & vbCrLf
                sSQL = sSQL & " I.DTA_MOVIMENTACAO  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  " & vbCrLf
                sSQL = sSQL & "									FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf
                sSQL = sSQL & "									WHERE   " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & sDtaFinal & " 23:59:59'  " & vbCrLf
                sSQL = sSQL & "									ORDER BY DTA_MOVIMENTACAO ASC) AND  " & vbCrLf
                sSQL = sSQL & " I.IDE_SEQFIS  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.IDE_SEQFIS  " & vbCrLf
                sSQL = sSQL & "									FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf
                sSQL = sSQL & "									WHERE   " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf
                sSQL = sSQL & "									TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & sDtaFinal & " 23:59:59'  " & vbCrLf
                sSQL = sSQL & "									ORDER BY DTA_MOVIMENTACAO ASC, IDE_SEQFIS ASC)  " & vbCrLf
                sSQL = sSQL & "	WHERE					                          " & vbCrLf
                ' The first branch is the S_74 stock rule, limited to this store and to active
                ' products. The second branch adds every product found by the movement subquery,
                ' whatever its stock.
                sSQL = sSQL & " ((PE.COD_LOJA ='" & sCodLoja & "' AND      " & vbCrLf
                sSQL = sSQL & "	  PE.STATUS_PRODUTO ='A' AND " & vbCrLf
                sSQL = sSQL & "   (CASE WHEN IM.QTD_ESTOQUE IS NOT NULL THEN IM.QTD_ESTOQUE " & vbCrLf
                sSQL = sSQL & "         WHEN I.QTD_ESTOQUE IS NOT NULL THEN I.QTD_ESTOQUE " & vbCrLf
                sSQL = sSQL & "	        ELSE PE.QTA_ESTOQUE END) > 0 ) OR                   " & vbCrLf
                ' The subquery uses full table names rather than the outer aliases IM and I, so
                ' the filters built below refer to those names too.
                sSQL = sSQL & "   (PE.COD_PRODUTO IN (SELECT COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO  LEFT OUTER JOIN TB_VENDAS(NOLOCK) ON " & vbCrLf
                sSQL = sSQL & " TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf
                sSQL = sSQL & " TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf
                sSQL = sSQL & " TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO " & vbCrLf
                sSQL = sSQL & " LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbCrLf
                sSQL = sSQL & " T.COD_TERMINAL = TB_VENDAS.COD_TERMINAL AND " & vbCrLf
                sSQL = sSQL & " T.COD_LOJA = TB_VENDAS.COD_LOJA  " & vbCrLf
                sSQL = sSQL & "	LEFT OUTER JOIN TB_NOTA ON		          " & vbCrLf
                sSQL = sSQL & "	TB_NOTA.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA  AND " & vbCrLf
                sSQL = sSQL & "	TB_NOTA.DTA_HRA_NOTA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf
                sSQL = sSQL & "	TB_NOTA.NRO_NOTA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO " & vbCrLf
                ' This form applies no supplier exclusion, and the query text continues on the
                ' same line with the filter appended next.
                sSQL = sSQL & " WHERE  TB_ITENS_MOVIMENTACAO.COD_LOJA ='" & sCodLoja & "' "

                If bVenda = True Then
                    ' Same sale filter as the b74 False form, rewritten against the full table
                    ' names.
                    sFiltroV = " (TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO   >='" & sDtaInicial & " 00:00:00' AND  " & vbCrLf
                    sFiltroV = sFiltroV & " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO   <='" & sDtaFinal & " 23:59:59' AND    	 " & vbCrLf
                    sFiltroV = sFiltroV & " TB_ITENS_MOVIMENTACAO.VLR_LIQUIDO > 0  AND " & vbCrLf
                    sFiltroV = sFiltroV & " ISNULL(TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO,'') NOT IN ('D','C') AND " & vbCrLf
                    sFiltroV = sFiltroV & " ISNULL(TB_VENDAS.STS_DEVOLUCAO,'') <> 'D' AND " & vbCrLf
                    sFiltroV = sFiltroV & " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO IN ('V') ) " & vbCrLf
                End If

                If bCompra = True Then
                    ' Same purchase filter as the b74 False form, rewritten against the full table
                    ' names.
                    sFiltroC = " (TB_NOTA.DTA_EMISSAO   >='" & sDtaInicial & " 00:00:00' AND  " & vbCrLf
                    sFiltroC = sFiltroC & " TB_NOTA.DTA_EMISSAO   <='" & sDtaFinal & " 23:59:59' AND    	 " & vbCrLf
                    sFiltroC = sFiltroC & " TB_ITENS_MOVIMENTACAO.VLR_LIQUIDO > 0  AND " & vbCrLf
                    sFiltroC = sFiltroC & " ISNULL(TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO,'') NOT IN ('D','C') AND " & vbCrLf
                    sFiltroC = sFiltroC & " ISNULL(TB_VENDAS.STS_DEVOLUCAO,'') <> 'D' AND " & vbCrLf
                    sFiltroC = sFiltroC & " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO IN ('R') ) " & vbCrLf
                End If

                If bCompra = True AndAlso bVenda = False Then
                    sSQL = sSQL & " AND (" & sFiltroC & ") " & vbCrLf
                ElseIf bVenda = True AndAlso bCompra = False Then
                    sSQL = sSQL & " AND (" & sFiltroV & ")" & vbCrLf
                Else
                    sSQL = sSQL & " AND (" & sFiltroC & " OR " & sFiltroV & ") " & vbCrLf
                End If

                ' Appended inside the subquery, so the terminal test limits which movements count
                ' and does not touch the stock branch.
                If bHomol Then
                    sSQL = sSQL & " AND ISNULL(T.FLG_TIPO_TERMINAL,'') <> 'H' " & vbCrLf
                End If

                ' The three brackets close the IN subquery, the second branch and the outer group
                ' opened after WHERE, so any change to either branch must keep them balanced.
                sSQL = sSQL & " GROUP BY COD_PRODUTO))) " & vbCrLf
                ' As in the other form, grouping collapses the result to one row per product,
                ' classification, description and unit.
                sSQL = sSQL & "	GROUP BY	                                   " & vbCrLf
                sSQL = sSQL & "	   PE.COD_PRODUTO,	                       " & vbCrLf
                sSQL = sSQL & "	   CL.DSC_CLASSIFICACAO ,	                 " & vbCrLf
                sSQL = sSQL & "	   PB.DSC_PRODUTO,	                       " & vbCrLf
                sSQL = sSQL & "	   PB.COD_UNIDADE	                          " & vbCrLf
                sSQL = sSQL & "	ORDER BY PE.COD_PRODUTO ASC	              " & vbCrLf
            End If

        Catch ex As Exception
            Throw New Exception("S_75  -" & vbCrLf & ex.Message)
        End Try

        ' Return sits after the Try, so either branch reaches it once built; a failure leaves
        ' through the Catch instead.
        Return sSQL
    End Function

    ''' <summary>
    ''' Returns one product list with fixed TIPO, SUBTIPO and VERSAO columns, chosen by b74. With
    ''' False it lists distinct products moved by sale or receipt in the period whose item row shows
    ''' positive previous stock and whose stock row is active. With True it lists every active
    ''' product of the store. Both forms return COD_PRODUTO twice and sort by description.
    ''' </summary>
    Public Shared Function S_88E(ByVal sCodLoja As String, ByVal sDtaInicial As String, ByVal sDtaFinal As String, ByVal b74 As Boolean) As String
        Try
            sCodLoja = Replace(sCodLoja, "'", "''")
            sDtaInicial = Replace(sDtaInicial, "'", "''")
            sDtaFinal = Replace(sDtaFinal, "'", "''")

            If b74 = False Then

                ' Testing PE.STATUS_PRODUTO in WHERE drops items with no stock row, so that outer
                ' join acts as an inner one. DISTINCT collapses repeated movements of a product,
                ' but item rows with different DSC_PRODUTO texts still give one row per text.
                Return " SELECT DISTINCT	                            " & vbCrLf & _
                       " '88' AS TIPO,	                            " & vbCrLf & _
                       " 'EAN' AS SUBTIPO,	                         " & vbCrLf & _
                       " '13' AS VERSAO,                             " & vbCrLf & _
                       " IM.COD_PRODUTO,	                            " & vbCrLf & _
                       " IM.DSC_PRODUTO,	                            " & vbCrLf & _
                       " PB.COD_UNIDADE,	                            " & vbCrLf & _
                       " IM.COD_PRODUTO,	                            " & vbCrLf & _
                       " '' AS BRANCO                                " & vbCrLf & _
                       " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM	    " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON	 " & vbCrLf & _
                       "	PE.COD_LOJA = IM.COD_LOJA AND	             " & vbCrLf & _
                       "	PE.COD_PRODUTO = IM.COD_PRODUTO	          " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON    " & vbCrLf & _
                       "	PB.COD_PRODUTO = IM.COD_PRODUTO 	          " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_EMPRESAS EM ON	       " & vbCrLf & _
                       "	EM.COD_LOJA = IM.COD_LOJA 	                " & vbCrLf & _
                       "	WHERE	                                     " & vbCrLf & _
                       "	IM.COD_LOJA ='" & sCodLoja & "' AND        " & vbCrLf & _
                       "	IM.QTD_ESTOQUE_ANTERIOR > 0 AND	          " & vbCrLf & _
                       "	IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00'AND	 " & vbCrLf & _
                       "	IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND	 " & vbCrLf & _
                       "	IM.FLG_MOVIMENTACAO in ('V','R') AND	    " & vbCrLf & _
                       "	PE.STATUS_PRODUTO='A'                   	 " & vbCrLf & _
                       "	ORDER BY IM.DSC_PRODUTO  ASC	             " & vbCrLf


            Else

                ' Code, description and unit come from TB_PRODUTO_BASICO, so a stock row with no
                ' basic row gives NULL code and description.
                Return " SELECT DISTINCT	                            " & vbCrLf & _
                       " '88' AS TIPO,	                            " & vbCrLf & _
                       " 'EAN' AS SUBTIPO,	                         " & vbCrLf & _
                       " '13' AS VERSAO,                            " & vbCrLf & _
                       "  PB.COD_PRODUTO,	                         " & vbCrLf & _
                       "  PB.DSC_PRODUTO,	                         " & vbCrLf & _
                       "  PB.COD_UNIDADE,	                         " & vbCrLf & _
                       "  PB.COD_PRODUTO,	                         " & vbCrLf & _
                       "  '' AS BRANCO                              " & vbCrLf & _
                       " FROM TB_PRODUTO_ESTOQUE PE                 " & vbCrLf & _
                       " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON    	 " & vbCrLf & _
                       "	PB.COD_PRODUTO = PE.COD_PRODUTO 	          " & vbCrLf & _
                       " WHERE	                                     " & vbCrLf & _
                       "	PE.COD_LOJA ='" & sCodLoja & "' AND        " & vbCrLf & _
                       "	PE.STATUS_PRODUTO='A'                   	 " & vbCrLf & _
                       " ORDER BY PB.DSC_PRODUTO  ASC	                " & vbCrLf

            End If

        Catch ex As Exception
            ' As in the other builders, only the message is carried into the new exception.
            Throw New Exception("S_88E  -" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Turns a comma-separated list into text for an IN list. Blank items are skipped, integers are
    ''' written back as plain numbers, and every other item becomes one quoted literal. For example,
    ''' "12, 'AB''C', x" gives 12,'AB''C','x'. A list of only commas and blanks gives an empty
    ''' string, which callers test before adding NOT IN.
    ''' </summary>
    Private Shared Function ListaSQL(ByVal sLista As String) As String
        Dim aItens As New System.Collections.Generic.List(Of String)
        For Each sItem As String In sLista.Split(","c)
            Dim s As String = sItem.Trim()
            If s = String.Empty Then Continue For
            Dim n As Long
            ' Only a leading sign is allowed, read with the invariant culture. The trimmed "007"
            ' is written 7 and "+3" is written 3, while "1.5" or a value beyond the Long range
            ' fails and is quoted as text.
            If Long.TryParse(s, System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.CultureInfo.InvariantCulture, n) Then
                aItens.Add(n.ToString(System.Globalization.CultureInfo.InvariantCulture))
            Else
                ' An item already wrapped in quotes is unwrapped and its doubled quotes undone
                ' first, so the quoting below doubles them only once: 'AB''C' becomes AB'C before
                ' requoting. A lone quote is shorter than two characters and is left as is.
                If s.Length >= 2 AndAlso s.StartsWith("'") AndAlso s.EndsWith("'") Then
                    s = s.Substring(1, s.Length - 2).Replace("''", "'")
                End If
                ' Each quote is doubled and the text wrapped, so the server reads back the
                ' original characters.
                aItens.Add("'" & Replace(s, "'", "''") & "'")
            End If
        Next
        ' Items keep their input order and duplicates stay in; repeats do not change the result of
        ' NOT IN.
        Return String.Join(",", aItens)
    End Function


End Class
