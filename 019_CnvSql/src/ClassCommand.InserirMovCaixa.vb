' Builds T-SQL command text for three inserts and returns it as a string without running it: a
' budget item row in TB_ITENS_ORCAMENTO guarded by IF NOT EXISTS, a TB_FABRICANTE row built from
' separate parameters, and a cash movement row in TB_CAIXA. Text values are placed in the SQL as
' quoted literals after EscapeQuotes doubles their single quotes. Numeric values are written with
' ToString, and any comma is swapped for a period so a comma-decimal culture still gives a valid
' SQL number. InsertItensOrc first rewrites every optional string field of its item into a
' finished literal, then builds the statement from those fields. The two other functions put
' quotes around every value at the point where they build the statement.
Imports System.Data.SqlClient


Partial Public Class ClassCommand

	''' <summary>
	''' Doubling each quote keeps the value inside one T-SQL string literal, so O'Brien becomes
	''' O''Brien. Nothing becomes an empty string, so a caller that wraps the result in quotes gets
	''' '' instead of an exception.
	''' </summary>
	Private Shared Function EscapeQuotes(ByVal sValor As String) As String
		If sValor Is Nothing Then Return String.Empty
		Return sValor.Replace("'", "''")
	End Function

#Region "Itens Orcamento"

	''' <summary>
	''' The first pass turns each optional string field into either the bare word NULL or a quoted,
	''' escaped literal. After that, the query template can join the fields without adding quotes.
	''' Integer and numeric fields are appended directly and skip this step.
	''' </summary>
	Public Shared Function InsertItensOrc(ByVal strItem As ClassEstrutura.TB_ITENS_ORCAMENTO) As String


		' Nothing and empty string are treated alike. An empty code is therefore stored as SQL
		' NULL and never as ''.
		If strItem.sCOD_ADMINISTRADOR Is Nothing OrElse strItem.sCOD_ADMINISTRADOR = String.Empty Then
			strItem.sCOD_ADMINISTRADOR = "NULL"
		Else
			strItem.sCOD_ADMINISTRADOR = "'" & EscapeQuotes(strItem.sCOD_ADMINISTRADOR) & "'"
		End If

		If strItem.sCOD_DOENCA Is Nothing OrElse strItem.sCOD_DOENCA = String.Empty Then
			strItem.sCOD_DOENCA = "NULL"
		Else
			strItem.sCOD_DOENCA = "'" & EscapeQuotes(strItem.sCOD_DOENCA) & "'"
		End If

		' COD_LOJA is also part of the existence check below. If it becomes NULL, the test reads
		' COD_LOJA = NULL, which is never true while ANSI_NULLS is on. The guard then finds no
		' row, and the insert is always attempted.
		If strItem.sCOD_LOJA Is Nothing OrElse strItem.sCOD_LOJA = String.Empty Then
			strItem.sCOD_LOJA = "NULL"
		Else
			strItem.sCOD_LOJA = "'" & EscapeQuotes(strItem.sCOD_LOJA) & "'"
		End If


		' COD_PRODUTO is part of the duplicate key, like COD_LOJA. A NULL here has the same effect
		' in the existence check.
		If strItem.sCOD_PRODUTO Is Nothing OrElse strItem.sCOD_PRODUTO = String.Empty Then
			strItem.sCOD_PRODUTO = "NULL"
		Else
			strItem.sCOD_PRODUTO = "'" & EscapeQuotes(strItem.sCOD_PRODUTO) & "'"
		End If

		If strItem.sCOD_PROMOCAO Is Nothing OrElse strItem.sCOD_PROMOCAO = String.Empty Then
			strItem.sCOD_PROMOCAO = "NULL"
		Else
			strItem.sCOD_PROMOCAO = "'" & EscapeQuotes(strItem.sCOD_PROMOCAO) & "'"
		End If


		' COD_VENDEDOR gets the same NULL-or-quoted rule. It is used only in the VALUES list, not
		' in the duplicate test.
		If strItem.sCOD_VENDEDOR Is Nothing OrElse strItem.sCOD_VENDEDOR = String.Empty Then
			strItem.sCOD_VENDEDOR = "NULL"
		Else
			strItem.sCOD_VENDEDOR = "'" & EscapeQuotes(strItem.sCOD_VENDEDOR) & "'"
		End If


		If strItem.sDSC_COMPRADOR Is Nothing OrElse strItem.sDSC_COMPRADOR = String.Empty Then
			strItem.sDSC_COMPRADOR = "NULL"
		Else
			strItem.sDSC_COMPRADOR = "'" & EscapeQuotes(strItem.sDSC_COMPRADOR) & "'"
		End If

		If strItem.sDSC_ENDERECO_COMPRADOR Is Nothing OrElse strItem.sDSC_ENDERECO_COMPRADOR = String.Empty Then
			strItem.sDSC_ENDERECO_COMPRADOR = "NULL"
		Else
			strItem.sDSC_ENDERECO_COMPRADOR = "'" & EscapeQuotes(strItem.sDSC_ENDERECO_COMPRADOR) & "'"
		End If

		If strItem.sDSC_PACIENTE Is Nothing OrElse strItem.sDSC_PACIENTE = String.Empty Then
			strItem.sDSC_PACIENTE = "NULL"
		Else
			strItem.sDSC_PACIENTE = "'" & EscapeQuotes(strItem.sDSC_PACIENTE) & "'"
		End If

		' A product description can be either NULL or a quoted literal.
		If strItem.sDSC_PRODUTO Is Nothing OrElse strItem.sDSC_PRODUTO = String.Empty Then
			strItem.sDSC_PRODUTO = "NULL"
		Else
			' Unlike the other fields, quotes in the description are removed rather than doubled.
			' For example, D'AGUA is stored as DAGUA.
			strItem.sDSC_PRODUTO = "'" & strItem.sDSC_PRODUTO.Replace("'", "") & "'"
		End If

		If strItem.sDTA_DURACAO Is Nothing OrElse strItem.sDTA_DURACAO = String.Empty Then
			strItem.sDTA_DURACAO = "NULL"
		Else
			strItem.sDTA_DURACAO = "'" & EscapeQuotes(strItem.sDTA_DURACAO) & "'"
		End If

		' The existence check removes the quotes from this value and takes its first eight
		' characters. It compares those with CONVERT(VARCHAR, DTA_ORCAMENTO, 112), which is
		' yyyymmdd, so the text must start with the date in yyyymmdd form. An empty date becomes
		' NULL, only four characters long, and Substring(0, 8) then raises
		' ArgumentOutOfRangeException.
		If strItem.sDTA_ORCAMENTO Is Nothing OrElse strItem.sDTA_ORCAMENTO = String.Empty Then
			strItem.sDTA_ORCAMENTO = "NULL"
		Else
			strItem.sDTA_ORCAMENTO = "'" & EscapeQuotes(strItem.sDTA_ORCAMENTO) & "'"
		End If


		' The prescription date goes into no column in the INSERT below. After the call it holds
		' only the converted literal.
		If strItem.sDTA_RECEITA Is Nothing OrElse strItem.sDTA_RECEITA = String.Empty Then
			strItem.sDTA_RECEITA = "NULL"
		Else
			strItem.sDTA_RECEITA = "'" & EscapeQuotes(strItem.sDTA_RECEITA) & "'"
		End If


		' Like sDTA_RECEITA, this converted flag is not used by the statement built here.
		If strItem.sFLG_PROLONGADO Is Nothing OrElse strItem.sFLG_PROLONGADO = String.Empty Then
			strItem.sFLG_PROLONGADO = "NULL"
		Else
			strItem.sFLG_PROLONGADO = "'" & EscapeQuotes(strItem.sFLG_PROLONGADO) & "'"
		End If


		If strItem.sFLG_SEXO_PACIENTE Is Nothing OrElse strItem.sFLG_SEXO_PACIENTE = String.Empty Then
			strItem.sFLG_SEXO_PACIENTE = "NULL"
		Else
			strItem.sFLG_SEXO_PACIENTE = "'" & EscapeQuotes(strItem.sFLG_SEXO_PACIENTE) & "'"
		End If

		If strItem.sNRO_COMPRADOR Is Nothing OrElse strItem.sNRO_COMPRADOR = String.Empty Then
			strItem.sNRO_COMPRADOR = "NULL"
		Else
			strItem.sNRO_COMPRADOR = "'" & EscapeQuotes(strItem.sNRO_COMPRADOR) & "'"
		End If

		' The CRM number is converted the same way. It is also absent from the column list below.
		If strItem.sNRO_CRM Is Nothing OrElse strItem.sNRO_CRM = String.Empty Then
			strItem.sNRO_CRM = "NULL"
		Else
			strItem.sNRO_CRM = "'" & EscapeQuotes(strItem.sNRO_CRM) & "'"
		End If

		If strItem.sNRO_LOTE Is Nothing OrElse strItem.sNRO_LOTE = String.Empty Then
			strItem.sNRO_LOTE = "NULL"
		Else
			strItem.sNRO_LOTE = "'" & EscapeQuotes(strItem.sNRO_LOTE) & "'"
		End If

		' NRO_ORCAMENTO is both a key in the existence check and a value in the insert. In both
		' places it appears as a quoted literal, or NULL when empty.
		If strItem.sNRO_ORCAMENTO Is Nothing OrElse strItem.sNRO_ORCAMENTO = String.Empty Then
			strItem.sNRO_ORCAMENTO = "NULL"
		Else
			strItem.sNRO_ORCAMENTO = "'" & EscapeQuotes(strItem.sNRO_ORCAMENTO) & "'"
		End If


		If strItem.sNRO_RECEITA Is Nothing OrElse strItem.sNRO_RECEITA = String.Empty Then
			strItem.sNRO_RECEITA = "NULL"
		Else
			strItem.sNRO_RECEITA = "'" & EscapeQuotes(strItem.sNRO_RECEITA) & "'"
		End If


		' The status is written to STS_ITEM_ORCAMENTO in the INSERT below, as NULL or a quoted
		' literal.
		If strItem.sSTS_ITEM_ORCAMENTO Is Nothing OrElse strItem.sSTS_ITEM_ORCAMENTO = String.Empty Then
			strItem.sSTS_ITEM_ORCAMENTO = "NULL"
		Else
			strItem.sSTS_ITEM_ORCAMENTO = "'" & EscapeQuotes(strItem.sSTS_ITEM_ORCAMENTO) & "'"
		End If

        ' COD_CPG, DTA_VENCIMENTO and DTA_FABRICACAO follow the same NULL-or-quoted rule. They
        ' fill the last three columns of the insert.
        If strItem.sCOD_CPG Is Nothing OrElse strItem.sCOD_CPG = String.Empty Then
            strItem.sCOD_CPG = "NULL"
        Else
            strItem.sCOD_CPG = "'" & EscapeQuotes(strItem.sCOD_CPG) & "'"
        End If

        If strItem.sDTA_VENCIMENTO Is Nothing OrElse strItem.sDTA_VENCIMENTO = String.Empty Then
            strItem.sDTA_VENCIMENTO = "NULL"
        Else
            strItem.sDTA_VENCIMENTO = "'" & EscapeQuotes(strItem.sDTA_VENCIMENTO) & "'"
        End If

        If strItem.sDTA_FABRICACAO Is Nothing OrElse strItem.sDTA_FABRICACAO = String.Empty Then
            strItem.sDTA_FABRICACAO = "NULL"
        Else
            strItem.sDTA_FABRICACAO = "'" & EscapeQuotes(strItem.sDTA_FABRICACAO) & "'"
        End If

        ' IF NOT EXISTS makes running the batch again harmless. If a row already matches store,
        ' product, budget number, day and IDE_SEQFIS, nothing is inserted. The time part of
        ' DTA_ORCAMENTO is ignored because style 112 keeps only the date. The column list and
        ' VALUES list are matched by position, so they must stay in the same order. Each numeric
        ' value has commas replaced with periods, so 12,5 becomes 12.5. DTA_ULT_ALTERACAO is set
        ' by GETDATE() on the server.
        Dim strQuery As String = " IF NOT EXISTS(SELECT NRO_ORCAMENTO FROM TB_ITENS_ORCAMENTO  " & vbCrLf & _
	 		 " 				    WHERE  " & vbCrLf & _
	 		 " 				    COD_LOJA = " & strItem.sCOD_LOJA & " AND  " & vbCrLf & _
	 		 " 				    COD_PRODUTO = " & strItem.sCOD_PRODUTO & " AND  " & vbCrLf & _
	 		 " 				    NRO_ORCAMENTO = " & strItem.sNRO_ORCAMENTO & " AND  " & vbCrLf & _
	 		 " 				    CONVERT(VARCHAR,DTA_ORCAMENTO,112) = '" & strItem.sDTA_ORCAMENTO.Replace("'", "").Substring(0, 8) & "' AND  " & vbCrLf & _
	 		 " 				    IDE_SEQFIS = " & strItem.iIDE_SEQFIS & ") " & vbCrLf & _
	 		 " BEGIN " & vbCrLf & _
	 		 " INSERT INTO TB_ITENS_ORCAMENTO( " & vbCrLf & _
	 		 " 			COD_LOJA, " & vbCrLf & _
	 		 " 			COD_PRODUTO, " & vbCrLf & _
	 		 " 			NRO_ORCAMENTO, " & vbCrLf & _
	 		 " 			DTA_ORCAMENTO, " & vbCrLf & _
	 		 " 			IDE_SEQFIS, " & vbCrLf & _
	 		 " 			DSC_PRODUTO, " & vbCrLf & _
	 		 " 			PER_DESC_1, " & vbCrLf & _
	 		 " 			PER_DESC_2, " & vbCrLf & _
	 		 " 			PER_DESC_3, " & vbCrLf & _
	 		 " 			VLR_DESC_1, " & vbCrLf & _
	 		 " 			VLR_DESC_2, " & vbCrLf & _
	 		 " 			VLR_DESC_3, " & vbCrLf & _
	 		 " 			COD_VENDEDOR, " & vbCrLf & _
	 		 " 			VLR_ITEM, " & vbCrLf & _
	 		 " 			VLR_LIQUIDO, " & vbCrLf & _
	 		 " 			VLR_REEMBOLSO, " & vbCrLf & _
	 		 " 			STS_ITEM_ORCAMENTO, " & vbCrLf & _
	 		 " 			DIA_DURACAO, " & vbCrLf & _
	 		 " 			DTA_DURACAO, " & vbCrLf & _
	 		 " 			QTD_ATENDIDO, " & vbCrLf & _
	 		 " 			QTD_PEDIDO, " & vbCrLf & _
	 		 " 			NRO_LOTE, " & vbCrLf & _
	 		 " 			DTA_ULT_ALTERACAO, " & vbCrLf & _
	 		 " 			COD_ADMINISTRADOR, " & vbCrLf & _
	 		 " 			COD_PROMOCAO, " & vbCrLf & _
             "         COD_CPG, " & vbCrLf & _
             "         DTA_VENCIMENTO, " & vbCrLf & _
             "         DTA_FABRICACAO) " & vbCrLf & _
	 		 " 			VALUES( " & vbCrLf & _
	 		 " 			" & strItem.sCOD_LOJA & ", " & vbCrLf & _
	 		 " 			" & strItem.sCOD_PRODUTO & ", " & vbCrLf & _
	 		 " 			" & strItem.sNRO_ORCAMENTO & ", " & vbCrLf & _
	 		 " 			" & strItem.sDTA_ORCAMENTO & ", " & vbCrLf & _
	 		 " 			" & strItem.iIDE_SEQFIS & ", " & vbCrLf & _
	 		 " 			" & strItem.sDSC_PRODUTO & ", " & vbCrLf & _
	 		 " 			" & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf & _
	 		 " 			" & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf & _
	 		 " 			" & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf & _
	 		 " 			" & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf & _
	 		 " 			" & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf & _
	 		 " 			" & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf & _
	 		 " 			" & strItem.sCOD_VENDEDOR & ", " & vbCrLf & _
	 		 " 			" & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbCrLf & _
	 		 " 			" & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf & _
	 		 " 			" & strItem.dVLR_REEMBOLSO.ToString.Replace(",", ".") & ", " & vbCrLf & _
	 		 " 			" & strItem.sSTS_ITEM_ORCAMENTO & ", " & vbCrLf & _
	 		 " 			" & strItem.iDIA_DURACAO & ", " & vbCrLf & _
	 		 " 			" & strItem.sDTA_DURACAO & ", " & vbCrLf & _
	 		 " 			" & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbCrLf & _
	 		 " 			" & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf & _
	 		 " 			" & strItem.sNRO_LOTE & ", " & vbCrLf & _
	 		 " 			GETDATE() , " & vbCrLf & _
	 		 " 			" & strItem.sCOD_ADMINISTRADOR & ", " & vbCrLf & _
	 		 " 			" & strItem.sCOD_PROMOCAO & ", " & vbCrLf & _
             "         " & strItem.sCOD_CPG & ", " & vbCrLf & _
             "         " & strItem.sDTA_VENCIMENTO & ", " & vbCrLf & _
             "         " & strItem.sDTA_FABRICACAO & " ) " & vbCrLf & _
	 		 " END " & vbCrLf


		' The result is a single batch: IF, then BEGIN INSERT END. It must be executed as one
		' command so the check and the insert run together.
		Return strQuery

	End Function

#End Region


    ''' <summary>
    ''' Builds an INSERT into TB_FABRICANTE from eighteen string parameters. Each one is escaped and
    ''' wrapped in quotes, so a Nothing argument is stored as '' and never as NULL, unlike in
    ''' InsertItensOrc. There is no existence guard, so calling this twice with the same values
    ''' produces two insert attempts.
    ''' </summary>
    Public Shared Function InserirMedico(ByVal sCOD_FABRICANTE As String, sCOD_INTERNO As String, sDSC_BAIRRO As String,
                                         sDSC_ESPECIALISTA As String, sDSC_ENDERECO As String, sDSC_FANTASIA As String,
                                         sDSC_MUNICIPIO As String, sDSC_RAZAO As String, sCOD_ORGAO As String,
                                         sCOD_ORGAOUF As String, sNRO_CEP As String, sCNPJCPF As String, sINSCRICAO_ESTADUAL As String, sDDD_FAX As String,
                                         sNRO_FAX As String, sDDD_TELEFONE As String, sNRO_TELEFONE As String, sUF As String) As String

        ' The VALUES order must match the column order. The fixed literals supply
        ' STATUS_FABRICANTE 'A', COD_TIPO_FABRICANTE 'O' and 'N' for the eight FLAG columns. UF
        ' comes from sUF, and the change timestamp comes from GETDATE().
        Dim sRetorno As String = " INSERT INTO TB_FABRICANTE(" & vbCrLf & _
                                  " 			COD_FABRICANTE," & vbCrLf & _
                                  " 			COD_INTERNO," & vbCrLf & _
                                  " 			DSC_BAIRRO," & vbCrLf & _
                                  " 			DSC_ESPECIALISTA," & vbCrLf & _
                                  " 			DSC_ENDERECO," & vbCrLf & _
                                  " 			DSC_FANTASIA," & vbCrLf & _
                                  " 			DSC_MUNICIPIO," & vbCrLf & _
                                  " 			DSC_RAZAO," & vbCrLf & _
                                  " 			COD_ORGAO," & vbCrLf & _
                                  " 			COD_ORGAOUF," & vbCrLf & _
                                  " 			NRO_CEP," & vbCrLf & _
                                  " 			CNPJCPF," & vbCrLf & _
                                  " 			INSCRICAO_ESTADUAL," & vbCrLf & _
                                  " 			DDD_FAX," & vbCrLf & _
                                  " 			NRO_FAX," & vbCrLf & _
                                  " 			DDD_TELEFONE," & vbCrLf & _
                                  " 			NRO_TELEFONE," & vbCrLf & _
                                  " 			STATUS_FABRICANTE," & vbCrLf & _
                                  " 			COD_TIPO_FABRICANTE," & vbCrLf & _
                                  " 			FLAG_PRECO," & vbCrLf & _
                                  " 			FLAG_CADASTRO," & vbCrLf & _
                                  " 			FLAG_PEDIDO," & vbCrLf & _
                                  " 			FLAG_CONSIGNADO," & vbCrLf & _
                                  " 			FLAG_NOTA," & vbCrLf & _
                                  " 			FLAG_SISTEMA_PRECO," & vbCrLf & _
                                  " 			FLAG_SISTEMA_PEDIDO," & vbCrLf & _
                                  " 			FLAG_SISTEMA_NOTA," & vbCrLf & _
                                  " 			UF," & vbCrLf & _
                                  " 			DTA_ULT_ALTERACAO)" & vbCrLf & _
                                  " 			VALUES(" & vbCrLf & _
                                  " 			'" & EscapeQuotes(sCOD_FABRICANTE) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sCOD_INTERNO) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sDSC_BAIRRO) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sDSC_ESPECIALISTA) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sDSC_ENDERECO) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sDSC_FANTASIA) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sDSC_MUNICIPIO) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sDSC_RAZAO) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sCOD_ORGAO) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sCOD_ORGAOUF) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sNRO_CEP) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sCNPJCPF) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sINSCRICAO_ESTADUAL) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sDDD_FAX) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sNRO_FAX) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sDDD_TELEFONE) & "'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sNRO_TELEFONE) & "'," & vbCrLf & _
                                  " 			'A'," & vbCrLf & _
                                  " 			'O'," & vbCrLf & _
                                  " 			'N'," & vbCrLf & _
                                  " 			'N'," & vbCrLf & _
                                  " 			'N'," & vbCrLf & _
                                  " 			'N'," & vbCrLf & _
                                  " 			'N'," & vbCrLf & _
                                  " 			'N'," & vbCrLf & _
                                  " 			'N'," & vbCrLf & _
                                  " 			'N'," & vbCrLf & _
                                  " 			'" & EscapeQuotes(sUF) & "'," & vbCrLf & _
                                  " 			GETDATE())" & vbCrLf

        Return sRetorno

    End Function

#Region "Mov Caixa"

    ''' <summary>
    ''' Builds an INSERT into TB_CAIXA. Every text column gets a quoted literal, so missing values
    ''' are stored as '' and never as NULL. There is no duplicate guard as InsertItensOrc has, so
    ''' each call adds a new movement row when executed.
    ''' </summary>
    Public Shared Function InserirMovCaixa(strMov As ClassEstrutura.TB_VDA_MOVCAIXA) As String

        ' These checks for Nothing do not change the SQL produced, because EscapeQuotes already
        ' turns Nothing into an empty string. They only replace Nothing with an empty string in
        ' the fields of strMov.
        If strMov.sCOD_CAIXA Is Nothing Then
            strMov.sCOD_CAIXA = String.Empty
        End If

        If strMov.sCOD_CLIENTE Is Nothing Then
            strMov.sCOD_CLIENTE = String.Empty
        End If


        If strMov.sCOD_LOJA Is Nothing Then
            strMov.sCOD_LOJA = String.Empty
        End If


        If strMov.sDSC_MOVCAIXA Is Nothing Then
            strMov.sDSC_MOVCAIXA = String.Empty
        End If

        ' Both date-time fields are inserted as quoted text. SQL Server converts them according to
        ' the session's date format, so an empty value gives '' rather than NULL.
        If strMov.sDTA_HRA_MOVCAIXA Is Nothing Then
            strMov.sDTA_HRA_MOVCAIXA = String.Empty
        End If

        If strMov.sDTA_HRA_VENDA Is Nothing Then
            strMov.sDTA_HRA_VENDA = String.Empty
        End If

        If strMov.sNRO_MOVCAIXA Is Nothing Then
            strMov.sNRO_MOVCAIXA = String.Empty
        End If

        If strMov.sTIPO_MOVCAIXA Is Nothing Then
            strMov.sTIPO_MOVCAIXA = String.Empty
        End If


        ' COD_MEIO_PAGAMENTO has no Nothing check above. It still becomes '' because EscapeQuotes
        ' handles Nothing. VLR_MOVCAIXA is the only unquoted value, with its comma swapped for a
        ' period, so 150,75 becomes 150.75. The nine columns and values are matched by position.
        Dim strSQl As String = _
                "		INSERT INTO TB_CAIXA( " & vbCrLf & _
                "					COD_LOJA, " & vbCrLf & _
                "					DTA_HRA_VENDA, " & vbCrLf & _
                "					DTA_HRA_MOVCAIXA, " & vbCrLf & _
                "					NRO_MOVCAIXA, " & vbCrLf & _
                "					COD_CAIXA, " & vbCrLf & _
                "					COD_CLIENTE, " & vbCrLf & _
                "					DSC_MOVCAIXA, " & vbCrLf & _
                "					TIPO_MOVCAIXA, " & vbCrLf & _
                "					VLR_MOVCAIXA, " & vbCrLf & _
                "               COD_MEIO_PAGAMENTO) " & vbCrLf & _
                "					VALUES( " & vbCrLf & _
                "					'" & EscapeQuotes(strMov.sCOD_LOJA) & "', " & vbCrLf & _
                "					'" & EscapeQuotes(strMov.sDTA_HRA_VENDA) & "', " & vbCrLf & _
                "					'" & EscapeQuotes(strMov.sDTA_HRA_MOVCAIXA) & "', " & vbCrLf & _
                "					'" & EscapeQuotes(strMov.sNRO_MOVCAIXA) & "', " & vbCrLf & _
                "					'" & EscapeQuotes(strMov.sCOD_CAIXA) & "', " & vbCrLf & _
                "					'" & EscapeQuotes(strMov.sCOD_CLIENTE) & "', " & vbCrLf & _
                "					'" & EscapeQuotes(strMov.sDSC_MOVCAIXA) & "', " & vbCrLf & _
                "					'" & EscapeQuotes(strMov.sTIPO_MOVCAIXA) & "', " & vbCrLf & _
                "					" & strMov.dVLR_MOVCAIXA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                "               '" & EscapeQuotes(strMov.sCOD_MEIO_PAGAMENTO) & "' ) " & vbCrLf

        ' VB identifiers are case-insensitive, so strSql refers to the strSQl variable declared
        ' above.
        Return strSql

    End Function


#End Region

End Class
