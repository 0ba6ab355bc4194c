' Builds SQL Server statement text for controlled-product records per store and returns it to the
' caller, which runs it elsewhere; no method here opens a connection or executes anything. Caller
' text goes through SqlTexto, which doubles apostrophes, or through ListaTexto for comma lists,
' before it is placed inside a quoted literal, while Char flags and the decimal stock are
' concatenated as they are. The write builders cover updating one record, an insert-or-update
' keyed on product and store, an import insert that also flags the stock row, and a
' forced-inventory batch that writes header, item and movement rows under one number. The read
' builders return lookup lists, lots, search results and a report. The methods share no state, so
' they can be called in any order, and each returns a complete statement or batch that must be run
' as one piece.
Imports System.Data.OleDb
Imports Conexao.ADOSeven

Public Class ComandoControlados

    Dim dtAux As New DataTable
    Dim oAdo As New GenericSql
    Dim oComand As New Conexao.GenericCommand

    ''' <summary>
    ''' Builds an UPDATE for one TB_CONTROLADO row found by product, store and the MS code currently
    ''' stored (_sCodMSAtual), so the SET can replace COD_MS with _sCodMS in the same statement: if
    ''' the stored code is A and the user typed B, the row that matches A is rewritten with B. If
    ''' _sCodMSAtual no longer matches the stored code, the statement changes zero rows.
    ''' DTA_ULT_ALTERACAO is not touched here.
    ''' </summary>
    Public Shared Function AtualizaControlado(strControlado As EstruturaControlados.TB_CONTROLADOS) As String
        Try
            ' The comma in QTD_PADRAO becomes a dot, so a value typed as 2,5 reaches the database
            ' as '2.5'. A Nothing _sQtdPadrao makes Replace throw, and the Catch rethrows that
            ' error with the method name in front. Text fields that are Nothing come out as ''
            ' because & treats Nothing as an empty string.
            Return " UPDATE TB_CONTROLADO SET 
 COD_MS = '" & SqlTexto(strControlado._sCodMS) & "',
 COD_DCB = '" & SqlTexto(strControlado._sCodDCB) & "',
 DSC_APRESENTACAO = '" & SqlTexto(strControlado._sDscApre) & "',
 DSC_SUBSTANCIA = '" & SqlTexto(strControlado._sDscSubstancia) & "',
 COD_RECEITUARIO = '" & SqlTexto(strControlado._sCodReceituario) & "',
 COD_TIPO_LIVRO = '" & SqlTexto(strControlado._sTipoLivro) & "',
 DSC_LISTA = '" & SqlTexto(strControlado._sDscLista) & "',
 FLG_BMPO = '" & strControlado._cFlgBMPO & "',
 FLG_MENSAL = '" & strControlado._cFlgMensal & "',
 QTD_PADRAO = '" & SqlTexto(strControlado._sQtdPadrao.Replace(",", ".")) & "',
 FLG_SNGPC = '" & strControlado._cFlgSNGPC & "'
 WHERE 
 COD_PRODUTO = '" & SqlTexto(strControlado._sCodProduto) & "' AND 
 COD_LOJA = '" & SqlTexto(strControlado._sCodLoja) & "' AND 
 COD_MS = '" & SqlTexto(strControlado._sCodMSAtual) & "'
"
        Catch ex As Exception
            Throw New Exception("Erro AtualizaControlado" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns an UPDATE that sets FLAG_CONTROLE on one product's stock row in one store to the
    ''' given value; RelatControlado filters its report on this same column. On an exception the
    ''' user sees a warning box, and the String result is False converted to text rather than SQL.
    ''' </summary>
    Public Shared Function AtualizaProdutoEstoque(sCodProd As String, sCodLoja As String, sControlado As String) As String
        Try
            Return " UPDATE TB_PRODUTO_ESTOQUE                  " & vbCrLf &
                " SET FLAG_CONTROLE = '" & SqlTexto(sControlado) & "' " & vbCrLf &
                " WHERE COD_PRODUTO = '" & SqlTexto(sCodProd) & "'    " & vbCrLf &
                " AND COD_LOJA= '" & SqlTexto(sCodLoja) & "'          " & vbCrLf
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro AtualizaProdutoEstoque", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Query for the products in a store whose controlled record already carries a given MS code.
    ''' The outer join supplies DSC_PRODUTO, which is NULL when the basic product row is missing. No
    ''' rows come back when no record in that store uses the code.
    ''' </summary>
    Public Shared Function ConsultaCodMS(sCodMS As String, sCodLoja As String) As String
        Try
            Return " SELECT                                       " & vbCrLf &
                " CO.COD_PRODUTO,                              " & vbCrLf &
                " PB.DSC_PRODUTO,                              " & vbCrLf &
                " CO.COD_MS                                    " & vbCrLf &
                " FROM TB_CONTROLADO CO                        " & vbCrLf &
                " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON      " & vbCrLf &
                " PB.COD_PRODUTO = CO.COD_PRODUTO              " & vbCrLf &
                " WHERE                                        " & vbCrLf &
                " CO.COD_MS = '" & SqlTexto(sCodMS) & "' AND             " & vbCrLf &
                " COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbCrLf
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro AtualizaProdutoEstoque", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists every TB_TIPO_LIVRO row with no filter; the AS alias keeps the column named
    ''' DSC_TIPO_LIVRO, which the UPPER expression would otherwise leave unnamed.
    ''' </summary>
    Public Shared Function Consulta_Livro() As String
        Try
            Return " SELECT                " & vbCrLf &
                " TL.COD_TIPO_LIVRO,    " & vbCrLf &
                " UPPER(TL.DSC_TIPO_LIVRO) AS DSC_TIPO_LIVRO,    " & vbCrLf &
                " TL.DTA_ULT_ALTERACAO  " & vbCrLf &
                " FROM TB_TIPO_LIVRO TL " & vbCrLf
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ConsultaLivro", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists all TB_RECEITUARIO rows from every store, not only one, and uppercases the description
    ''' under its original column name for the same reason as in Consulta_Livro.
    ''' </summary>
    Public Shared Function Consulta_Receita() As String
        Try
            Return " SELECT                                            " & vbCrLf &
                " R.COD_RECEITUARIO,                                " & vbCrLf &
                " UPPER(R.DSC_RECEITUARIO) AS  DSC_RECEITUARIO,     " & vbCrLf &
                " R.DTA_ULT_ALTERACAO,                              " & vbCrLf &
                " R.COD_LOJA,                                       " & vbCrLf &
                " R.COD_USUARIO_SISTEMA                             " & vbCrLf &
                " FROM TB_RECEITUARIO R                             " & vbCrLf
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Consulta_Receita", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns one T-SQL batch that inserts the controlled record when no row exists for the
    ''' product and store, and otherwise runs the same UPDATE as AtualizaControlado. The existence
    ''' test ignores COD_MS, but the update branch also requires COD_MS = _sCodMSAtual, so an
    ''' existing row whose stored code differs from _sCodMSAtual is left as it was. Only the insert
    ''' branch stamps DTA_ULT_ALTERACAO with GETDATE().
    ''' </summary>
    Public Shared Function InserirControlado(strControlado As EstruturaControlados.TB_CONTROLADOS) As String
        Try

            Dim str As String = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_CONTROLADO  " & vbCrLf &
                " 								 WHERE " & vbCrLf &
                " 								 COD_PRODUTO = '" & SqlTexto(strControlado._sCodProduto) & "' AND " & vbCrLf &
                " 								 COD_LOJA = '" & SqlTexto(strControlado._sCodLoja) & "') " & vbCrLf &
                " BEGIN " & vbCrLf
            ' The column list and VALUES are matched by position, so adding or moving a column
            ' means changing both lists in the same order. This insert does not set
            ' STS_CONTROLADO.
            str += "  INSERT INTO TB_CONTROLADO     " & vbCrLf &
                "         (COD_PRODUTO ,         " & vbCrLf &
                "         COD_MS,                " & vbCrLf &
                "         COD_DCB,               " & vbCrLf &
                "         COD_LOJA,              " & vbCrLf &
                "         DSC_SUBSTANCIA,        " & vbCrLf &
                "         DSC_APRESENTACAO,      " & vbCrLf &
                "         COD_RECEITUARIO,       " & vbCrLf &
                "         COD_TIPO_LIVRO,        " & vbCrLf &
                "         DSC_LISTA,             " & vbCrLf &
                "         FLG_BMPO,              " & vbCrLf &
                "         FLG_MENSAL,            " & vbCrLf &
                "         QTD_PADRAO,            " & vbCrLf &
                "         FLG_SNGPC,             " & vbCrLf &
                "         DTA_ULT_ALTERACAO     )" & vbCrLf &
                " VALUES (                       " & vbCrLf &
                "  '" & SqlTexto(strControlado._sCodProduto) & "'    ,  " & vbCrLf &
                "  '" & SqlTexto(strControlado._sCodMS) & "',           " & vbCrLf &
                "  '" & SqlTexto(strControlado._sCodDCB) & "',          " & vbCrLf &
                "  '" & SqlTexto(strControlado._sCodLoja) & "',         " & vbCrLf &
                "  '" & SqlTexto(strControlado._sDscSubstancia) & "',   " & vbCrLf &
                "  '" & SqlTexto(strControlado._sDscApre) & "',         " & vbCrLf &
                "  '" & SqlTexto(strControlado._sCodReceituario) & "',  " & vbCrLf &
                "  '" & SqlTexto(strControlado._sTipoLivro) & "',       " & vbCrLf &
                "  '" & SqlTexto(strControlado._sDscLista) & "',        " & vbCrLf &
                "  '" & strControlado._cFlgBMPO & "',         " & vbCrLf &
                "  '" & strControlado._cFlgMensal & "',       " & vbCrLf &
                "  '" & SqlTexto(strControlado._sQtdPadrao.Replace(",", ".")) & "',       " & vbCrLf &
                "  '" & strControlado._cFlgSNGPC & "',        " & vbCrLf &
                "        GETDATE() )             " & vbCrLf
            ' END, ELSE and BEGIN join the two branches into one IF...ELSE, so the caller must run
            ' the whole string as a single batch; any part run alone would be an incomplete IF.
            str += " END " & vbCrLf &
                " ELSE " & vbCrLf &
                " BEGIN " & vbCrLf

            str += " UPDATE TB_CONTROLADO                                           " & vbCrLf &
                " SET COD_MS           = '" & SqlTexto(strControlado._sCodMS) & "',                      " & vbCrLf &
                "     COD_DCB          = '" & SqlTexto(strControlado._sCodDCB) & "',                     " & vbCrLf &
                "     DSC_APRESENTACAO = '" & SqlTexto(strControlado._sDscApre) & "',                    " & vbCrLf &
                "     DSC_SUBSTANCIA   = '" & SqlTexto(strControlado._sDscSubstancia) & "',              " & vbCrLf &
                "     COD_RECEITUARIO  = '" & SqlTexto(strControlado._sCodReceituario) & "',             " & vbCrLf &
                "     COD_TIPO_LIVRO   = '" & SqlTexto(strControlado._sTipoLivro) & "',                  " & vbCrLf &
                "     DSC_LISTA        = '" & SqlTexto(strControlado._sDscLista) & "',                   " & vbCrLf &
                "     FLG_BMPO         = '" & strControlado._cFlgBMPO & "',                    " & vbCrLf &
                "     FLG_MENSAL       = '" & strControlado._cFlgMensal & "',                  " & vbCrLf &
                "     QTD_PADRAO       = '" & SqlTexto(strControlado._sQtdPadrao.Replace(",", ".")) & "'," & vbCrLf &
                "     FLG_SNGPC        = '" & strControlado._cFlgSNGPC & "'                    " & vbCrLf &
                "     WHERE                                                       " & vbCrLf &
                "     COD_PRODUTO      = '" & SqlTexto(strControlado._sCodProduto) & "' AND              " & vbCrLf &
                "     COD_LOJA         = '" & SqlTexto(strControlado._sCodLoja) & "' AND                 " & vbCrLf &
                "     COD_MS           = '" & SqlTexto(strControlado._sCodMSAtual) & "'                  " & vbCrLf &
                " END " & vbCrLf

            Return str

        Catch ex As Exception
            ' A failure, such as a Nothing _sQtdPadrao reaching Replace, shows a warning, and the
            ' caller receives False as text instead of a statement.
            MessageBox.Show(ex.Message, "Erro InserirControlado", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds an import batch that does nothing unless the product exists in TB_PRODUTO_BASICO, and
    ''' then inserts the controlled record only when the store has none yet. Unlike
    ''' InserirControlado, it never updates an existing record. The flags arrive as strings and are
    ''' escaped like any other text. There is no Try here, so a Nothing sQTD_PADRAO raises
    ''' NullReferenceException straight to the caller.
    ''' </summary>
    Public Shared Function InsertControladoDbf(sCOD_PRODUTO As String,
                                   sCOD_MS As String,
                                   sCOD_DCB As String,
                                   sDSC_APRESENTACAO As String,
                                   sDSC_SUBSTANCIA As String,
                                   sCOD_RECEITUARIO As String,
                                   sCOD_TIPO_LIVRO As String,
                                   sDSC_LISTA As String,
                                   sFLG_BMPO As String,
                                   sFLG_MENSAL As String,
                                   sSTS_CONTROLADO As String,
                                   sQTD_PADRAO As String,
                                   sFLG_SNGPC As String,
                                   sCOD_LOJA As String)
        Dim sql = " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '" & SqlTexto(sCOD_PRODUTO) & "')
 BEGIN 
"
        ' COD_RECEITUARIO and COD_TIPO_LIVRO come from scalar subqueries against their lookup
        ' tables, so a code found there is stored as it is and a missing code is stored as NULL.
        ' The stock UPDATE that sets FLAG_CONTROLE = 'S' sits inside the inner BEGIN...END, so it
        ' runs only when the insert runs.
        sql &= " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_CONTROLADO  
				WHERE  
				COD_LOJA = '" & SqlTexto(sCOD_LOJA) & "' AND  
				COD_PRODUTO = '" & SqlTexto(sCOD_PRODUTO) & "') 
 BEGIN 
	INSERT INTO TB_CONTROLADO(COD_PRODUTO, 
	COD_MS, 
	COD_DCB, 
	DSC_APRESENTACAO, 
	DSC_SUBSTANCIA, 
	COD_RECEITUARIO, 
	COD_TIPO_LIVRO, 
	DSC_LISTA, 
	FLG_BMPO, 
	FLG_MENSAL, 
	STS_CONTROLADO, 
	QTD_PADRAO, 
	FLG_SNGPC, 
	DTA_ULT_ALTERACAO, 
	COD_LOJA) 
	VALUES( 
	'" & SqlTexto(sCOD_PRODUTO) & "', 
	'" & SqlTexto(sCOD_MS) & "', 
	'" & SqlTexto(sCOD_DCB) & "', 
	'" & SqlTexto(sDSC_APRESENTACAO) & "', 
	'" & SqlTexto(sDSC_SUBSTANCIA) & "', 
	(SELECT COD_RECEITUARIO FROM TB_RECEITUARIO WHERE COD_RECEITUARIO = '" & SqlTexto(sCOD_RECEITUARIO) & "'), 
	(SELECT COD_TIPO_LIVRO FROM TB_TIPO_LIVRO WHERE COD_TIPO_LIVRO = '" & SqlTexto(sCOD_TIPO_LIVRO) & "'), 
	'" & SqlTexto(sDSC_LISTA) & "', 
	'" & SqlTexto(sFLG_BMPO) & "', 
	'" & SqlTexto(sFLG_MENSAL) & "', 
	'" & SqlTexto(sSTS_CONTROLADO) & "', 
	'" & SqlTexto(sQTD_PADRAO.Replace(",", ".")) & "', 
	'" & SqlTexto(sFLG_SNGPC) & "', 
	GETDATE(), 
	'" & SqlTexto(sCOD_LOJA) & "') 
 UPDATE TB_PRODUTO_ESTOQUE SET 
 FLAG_CONTROLE = 'S', 
 DTA_ULT_ALTERACAO = GETDATE() 
 WHERE  COD_PRODUTO = '" & SqlTexto(sCOD_PRODUTO) & "' AND  COD_LOJA = '" & SqlTexto(sCOD_LOJA) & "' 
 END 
"
        ' Closes the outer IF EXISTS block; the two ENDs pair with the two BEGINs, so the
        ' product-existence check guards both the insert and the stock flag.
        sql &= " END 
"

        Return sql

    End Function

    ''' <summary>
    ''' Builds a three-statement batch for a forced inventory of one product: a TB_INVENTARIO
    ''' header, one TB_INVENTARIO_PRODUTO line and one TB_ITENS_MOVIMENTACAO entry, all carrying
    ''' sNroInv so they stay linked. sDtaInv is used both as the movement date and as the day window
    ''' that sets FLG_PRIMEIRO. The given dEstoque replaces the stock quantity on each row.
    ''' </summary>
    Public Shared Function InvForcado(sUsuario As String, sNroInv As String, sDtaInv As String, sCodLoja As String, sCodProd As String, dEstoque As Decimal) As String
        Try
            ' In the header, STATUS_INVENTARIO and TIP_INVENTARIO are both 'F' and both value
            ' totals are zero. sDtaInv goes in as text, so it must be in a date format that SQL
            ' Server accepts.
            Dim sql As String = " INSERT INTO TB_INVENTARIO( " & vbCrLf &
                "  NRO_INVENTARIO, " & vbCrLf &
                "  STATUS_INVENTARIO, " & vbCrLf &
                "  TIP_INVENTARIO, " & vbCrLf &
                "  DTA_MOVIMENTACAO, " & vbCrLf &
                "  COD_USUARIO, " & vbCrLf &
                "  VLR_ESTOQUE, " & vbCrLf &
                "  VLR_INFORMADO, " & vbCrLf &
                "  COD_LOJA, " & vbCrLf &
                "  DTA_ULT_ALTERACAO) " & vbCrLf &
                "  VALUES ( " & vbCrLf &
                "  '" & SqlTexto(sNroInv) & "' , " & vbCrLf &
                "  'F', " & vbCrLf &
                "  'F', " & vbCrLf &
                "  '" & SqlTexto(sDtaInv) & "', " & vbCrLf &
                "  '" & SqlTexto(sUsuario) & "', " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  '" & SqlTexto(sCodLoja) & "', " & vbCrLf &
                "  GETDATE()) " & vbCrLf

            ' INSERT...SELECT takes the description and the minimum stock from the product tables,
            ' but the quantity comes from dEstoque. ToString follows the current culture, so
            ' Replace turns 12,5 into 12.5 for the SQL literal. Because the WHERE tests E columns,
            ' only a product with a stock row in sCodLoja yields a line; without one, this insert
            ' adds nothing while the header above is still written.
            sql &= " INSERT INTO TB_INVENTARIO_PRODUTO( " & vbCrLf &
                "  NRO_INVENTARIO, " & vbCrLf &
                "  COD_LOJA, " & vbCrLf &
                "  COD_PRODUTO, " & vbCrLf &
                "  DSC_PRODUTO, " & vbCrLf &
                "  QTD_ESTOQUE, " & vbCrLf &
                "  QTD_INFORMADO, " & vbCrLf &
                "  NRO_SEQ, " & vbCrLf &
                "  STATUS_INVENTARIO_PRODUTO, " & vbCrLf &
                "  QTA_ESTOQUE_MINIMO, " & vbCrLf &
                "  NRO_PAGINA, " & vbCrLf &
                "  DTA_ULT_ALTERACAO) " & vbCrLf &
                "  ((SELECT  " & vbCrLf &
                "  '" & SqlTexto(sNroInv) & "', " & vbCrLf &
                "  E.COD_LOJA, " & vbCrLf &
                "  B.COD_PRODUTO, " & vbCrLf &
                "  B.DSC_PRODUTO, " & vbCrLf &
                "  " & dEstoque.ToString.Replace(",", ".") & ", " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  'A', " & vbCrLf &
                "  E.QTA_ESTOQUE_MINIMO, " & vbCrLf &
                "  1, " & vbCrLf &
                "  GETDATE() " & vbCrLf &
                "  FROM TB_PRODUTO_BASICO B (NOLOCK) " & vbCrLf &
                "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbCrLf &
                "  E.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf &
                "  WHERE  " & vbCrLf &
                "  E.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbCrLf &
                "  E.COD_PRODUTO = '" & SqlTexto(sCodProd) & "')) " & vbCrLf

            ' Movement row: dEstoque fills both QTD_ESTOQUE and QTD_ESTOQUE_ANTERIOR, and the
            ' description is 'ESTOQUE INICIAL CONTROLADO'. Values map to the columns strictly by
            ' position, so both lists must keep the same count and order. FLG_PRIMEIRO is 'S' when
            ' the store has no TB_ITENS_MOVIMENTACAO rows between 00:00:00 and 23:59:59 of
            ' sDtaInv, and 'N' otherwise; the time text is appended, so sDtaInv must hold a date
            ' with no time part.
            sql &= " INSERT INTO TB_ITENS_MOVIMENTACAO (  " & vbCrLf &
                "  NRO_MOVIMENTACAO,  " & vbCrLf &
                "  COD_LOJA, " & vbCrLf &
                "  COD_PRODUTO, " & vbCrLf &
                "  FLG_MOVIMENTACAO, " & vbCrLf &
                "  DTA_MOVIMENTACAO, " & vbCrLf &
                "  IDE_SEQFIS, " & vbCrLf &
                "  DSC_PRODUTO, " & vbCrLf &
                "  PER_DESC_1, " & vbCrLf &
                "  PER_DESC_2, " & vbCrLf &
                "  PER_DESC_3, " & vbCrLf &
                "  VLR_DESC_1, " & vbCrLf &
                "  VLR_DESC_2, " & vbCrLf &
                "  VLR_DESC_3, " & vbCrLf &
                "  VLR_DESC_CAIXA, " & vbCrLf &
                "  VLR_DESC_TOTAL, " & vbCrLf &
                "  COD_VENDEDOR, " & vbCrLf &
                "  VLR_ITEM, " & vbCrLf &
                "  VLR_LIQUIDO, " & vbCrLf &
                "  QTD_ESTOQUE, " & vbCrLf &
                "  QTD_ESTOQUE_ANTERIOR, " & vbCrLf &
                "  STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                "  DIA_DURACAO, " & vbCrLf &
                "  VLR_PMU, " & vbCrLf &
                "  VLR_COMPRA,  " & vbCrLf &
                "  QTD_EMBALAGEM,  " & vbCrLf &
                "  DSC_CLASSIFICACAO,  " & vbCrLf &
                "  NRO_CFOP,  " & vbCrLf &
                "  VLR_IPI,  " & vbCrLf &
                "  COD_TRIBUTACAO, " & vbCrLf &
                "  COD_UNIDADE, " & vbCrLf &
                "  COD_SITUACAO, " & vbCrLf &
                "  PER_TRIBUTACAO, " & vbCrLf &
                "  PER_SITUACAO, " & vbCrLf &
                "  COD_MVA, " & vbCrLf &
                "  QTD_PEDIDO, " & vbCrLf &
                "  COD_ORIGEM, " & vbCrLf &
                "  DSC_OPERACAO, " & vbCrLf &
                "  COD_PIS, " & vbCrLf &
                "  COD_COFINS, " & vbCrLf &
                "  FLG_PIS, " & vbCrLf &
                "  FLG_COFINS, " & vbCrLf &
                "  FLG_OPERACAO, " & vbCrLf &
                "  VLR_BASE,  " & vbCrLf &
                "  FLG_CONTROLE,  " & vbCrLf &
                "  FLG_PRIMEIRO,  " & vbCrLf &
                "  DTA_ULT_ALTERACAO, " & vbCrLf &
                "  CURVA_ABCQ, " & vbCrLf &
                "  CURVA_ABCV, " & vbCrLf &
                "  CURVA_RANKQ, " & vbCrLf &
                "  CURVA_RANKV) " & vbCrLf &
                "  (( SELECT " & vbCrLf &
                "  '" & SqlTexto(sNroInv) & "',  " & vbCrLf &
                "  E.COD_LOJA, " & vbCrLf &
                "  B.COD_PRODUTO, " & vbCrLf &
                "  'I', " & vbCrLf &
                "  '" & SqlTexto(sDtaInv) & "', " & vbCrLf &
                "  0, " & vbCrLf &
                "  B.DSC_PRODUTO, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  'XXXX', " & vbCrLf &
                "  ISNULL(E.VALOR_COMPRA,0), " & vbCrLf &
                "  ISNULL(E.QTA_EMBALAGEM,0), " & vbCrLf &
                "  " & dEstoque.ToString.Replace(",", ".") & ", " & vbCrLf &
                "  " & dEstoque.ToString.Replace(",", ".") & ", " & vbCrLf &
                "  'Q', " & vbCrLf &
                "  0, " & vbCrLf &
                "  ISNULL(E.VALOR_PMU,0), " & vbCrLf &
                "  ISNULL(E.VALOR_COMPRA,0), " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  0, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  'ESTOQUE INICIAL CONTROLADO', " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  'E', " & vbCrLf &
                "  0, " & vbCrLf &
                "  'S', " & vbCrLf &
                "  (CASE WHEN (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " &
                " WHERE  COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND  DTA_MOVIMENTACAO >= '" & SqlTexto(sDtaInv) & " 00:00:00' AND  DTA_MOVIMENTACAO <= '" & SqlTexto(sDtaInv) & " 23:59:59') = 0 THEN 'S' ELSE 'N' END), " & vbCrLf &
                "  GETDATE(), " & vbCrLf &
                "  E.CURVA_ABCQ, " & vbCrLf &
                "  E.CURVA_ABCV, " & vbCrLf &
                "  E.CURVA_RANKQ, " & vbCrLf &
                "  E.CURVA_RANKV " & vbCrLf &
                "  FROM TB_PRODUTO_BASICO B (NOLOCK) " & vbCrLf &
                "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbCrLf &
                "  E.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf &
                "  WHERE  " & vbCrLf &
                "  E.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbCrLf &
                "  E.COD_PRODUTO = '" & SqlTexto(sCodProd) & "')) " & vbCrLf

            Return sql
        Catch ex As Exception
            ' Any exception while building yields an empty string instead of a batch, which the
            ' caller can tell apart from real SQL.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists the active lots (STATUS_LOTE = 'A') of one product in one store with quantity and lot
    ''' number. Style 103 in CONVERT turns the dates into dd/mm/yyyy text, so a caller that compares
    ''' them as dates must parse them first.
    ''' </summary>
    Public Shared Function Lote(sProduto As String, ByRef sCodLoja As String) As String
        Try
            Return " SELECT                                                       " & vbCrLf &
                " L.QTA_LOTE,                                                  " & vbCrLf &
                " CONVERT(VARCHAR(10),L.DTA_FABRICACAO,103) AS  DTA_FABRICACAO," & vbCrLf &
                " CONVERT(VARCHAR(10),L.DTA_VENCIMENTO,103) AS  DTA_VENCIMENTO," & vbCrLf &
                " L.NRO_LOTE                                                   " & vbCrLf &
                " FROM TB_LOTE L                                               " & vbCrLf &
                " LEFT OUTER JOIN TB_CONTROLADO CO ON                          " & vbCrLf &
                " CO.COD_PRODUTO = L.COD_PRODUTO And                           " & vbCrLf &
                " CO.COD_LOJA = L.COD_LOJA                                     " & vbCrLf &
                " WHERE                                                        " & vbCrLf &
                " L.STATUS_LOTE ='A' AND                                       " & vbCrLf &
                " L.COD_LOJA ='" & SqlTexto(sCodLoja) & "'  AND                          " & vbCrLf &
                " L.COD_PRODUTO = '" & SqlTexto(sProduto) & "'                           " & vbCrLf
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Lote", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Query for the next inventory number in a store: the numeric MAX of NRO_INVENTARIO plus one,
    ''' with ISNULL giving 1 when the store has none. Numbers 7 and 12 give 13. With '9' and '10'
    ''' the CAST gives 11, whereas a text maximum would be '9'. Each stored number must convert to
    ''' INT or the query fails. DATA returns the server clock.
    ''' </summary>
    Public Shared Function NroInventario(sCodLoja As String) As String
        Try

            Return " SELECT
 (ISNULL(MAX(CAST(NRO_INVENTARIO AS INT)),0)+1) AS NRO_INVENTARIO, 
 GETDATE() AS DATA 
 FROM TB_INVENTARIO (NOLOCK) 
 WHERE
 COD_LOJA = '" & SqlTexto(sCodLoja) & "' "

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function PesqControlado(ByRef sCodLoja As String, Optional sProduto As String = "", Optional sCodMS As String = "") As String
        Try
            ' ISNULL on both sides of the product-line join lets a product with no line code match
            ' a TB_LINHA_PRODUTO row whose code is NULL or empty; a plain equality would never
            ' match, because NULL = NULL is not true.
            Dim sql As String = " SELECT                                            " & vbCrLf &
                "  CO.COD_PRODUTO,                                 " & vbCrLf &
                "  PB.DSC_PRODUTO,                                 " & vbCrLf &
                "  LP.DSC_LINHA_PRODUTO,                           " & vbCrLf &
                "  F.DSC_FANTASIA,                                 " & vbCrLf &
                "  CONVERT(INTEGER,PE.QTA_ESTOQUE) AS QTA_ESTOQUE ," & vbCrLf &
                "  CO.COD_MS,                                      " & vbCrLf &
                "  CO.COD_DCB,                                     " & vbCrLf &
                "  CO.DSC_SUBSTANCIA,                              " & vbCrLf &
                "  CO.DSC_APRESENTACAO,                            " & vbCrLf &
                "  CO.COD_RECEITUARIO,                             " & vbCrLf &
                "  CO.COD_TIPO_LIVRO,                              " & vbCrLf &
                "  TL.DSC_TIPO_LIVRO,                              " & vbCrLf &
                "  CO.DSC_LISTA,                                   " & vbCrLf &
                "  CO.COD_RECEITUARIO,                             " & vbCrLf &
                "  R.DSC_RECEITUARIO,                              " & vbCrLf &
                "  CO.FLG_BMPO,                                    " & vbCrLf &
                "  CO.FLG_MENSAL,                                  " & vbCrLf &
                "  PE.FLAG_CONTROLE,                               " & vbCrLf &
                "  CONVERT(INTEGER,CO.QTD_PADRAO) AS QTD_PADRAO,   " & vbCrLf &
                "  CO.FLG_SNGPC                                    " & vbCrLf &
                " FROM TB_CONTROLADO (NOLOCK) CO                   " & vbCrLf &
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON" & vbCrLf &
                "  PE.COD_PRODUTO = CO.COD_PRODUTO And             " & vbCrLf &
                "  PE.COD_LOJA = CO.COD_LOJA                       " & vbCrLf &
                "LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON  " & vbCrLf &
                "  PB.COD_PRODUTO = CO.COD_PRODUTO                 " & vbCrLf &
                "LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK) LP ON   " & vbCrLf &
                "  ISNULL(LP.COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,'')     " & vbCrLf &
                "LEFT OUTER JOIN TB_TIPO_LIVRO (NOLOCK) TL ON      " & vbCrLf &
                "  TL.COD_TIPO_LIVRO = CO.COD_TIPO_LIVRO           " & vbCrLf &
                "LEFT OUTER JOIN TB_RECEITUARIO (NOLOCK) R ON      " & vbCrLf &
                "  R.COD_RECEITUARIO = CO.COD_RECEITUARIO          " & vbCrLf &
                "LEFT JOIN  TB_FABRICANTE F ON                     " & vbCrLf &
                "  F.COD_FABRICANTE  = PB.COD_FABRICANTE           " & vbCrLf &
                " WHERE                                            " & vbCrLf &
                "  CO.COD_LOJA ='" & SqlTexto(sCodLoja) & "' " & vbCrLf

            ' An empty or Nothing sProduto leaves the list for the whole store. Text that is
            ' numeric after trimming is an exact product code, so '123' gives COD_PRODUTO = '123'.
            ' Any other text is a description prefix, so 'AMO' gives DSC_PRODUTO LIKE 'AMO%'.
            If Not String.IsNullOrEmpty(sProduto) Then
                If IsNumeric(Trim(sProduto)) Then
                    sql &= " AND CO.COD_PRODUTO = '" & SqlTexto(sProduto) & "'" & vbCrLf
                Else
                    ' SqlTexto escapes only apostrophes, so a % or _ in the typed text still acts
                    ' as a LIKE wildcard.
                    sql &= " AND PB.DSC_PRODUTO LIKE '" & SqlTexto(sProduto) & "%'" & vbCrLf
                End If
            End If

            ' ORDER BY is appended after the optional AND so that the filter stays inside WHERE;
            ' any filter added after this line would break the statement.
            sql &= "ORDER BY PB.DSC_PRODUTO ASC  " & vbCrLf

            Return sql

        Catch ex As Exception
            ' Unlike most builders here, a failure is rethrown with the method name in front
            ' instead of being shown in a message box.
            Throw New Exception("PesqControlado" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Report query that lists controlled records with the store name, filtered by the stock row's
    ''' FLAG_CONTROLE value. That filter tests PE in the WHERE, so a controlled record with no stock
    ''' row in its store is left out despite the outer join.
    ''' </summary>
    Public Shared Function RelatControlado(cOrder As Char, sSTatus As String, Optional sLoja As String = "") As String
        Try
            Dim sOrderBy As String = String.Empty

            ' 'S' orders by substance and any other value orders by presentation; both then list
            ' higher store codes first among equal names.
            If cOrder = "S" Then
                sOrderBy = "CO.DSC_SUBSTANCIA ASC, CO.COD_LOJA DESC"
            Else
                sOrderBy = "CO.DSC_APRESENTACAO,  CO.COD_LOJA DESC"
            End If

            Dim sQuery As String = " SELECT                                    " & vbCrLf &
                " CO.COD_LOJA,                              " & vbCrLf &
                " E.DSC_LOJA,                               " & vbCrLf &
                " PB.DSC_PRODUTO,                           " & vbCrLf &
                " CO.COD_PRODUTO,                           " & vbCrLf &
                " CO.COD_MS,                                " & vbCrLf &
                " CO.COD_DCB,                               " & vbCrLf &
                " CO.DSC_SUBSTANCIA,                        " & vbCrLf &
                " CO.DSC_APRESENTACAO,                      " & vbCrLf &
                " CO.DSC_LISTA                              " & vbCrLf &
                " FROM TB_CONTROLADO  CO                    " & vbCrLf &
                " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON   " & vbCrLf &
                " PB.COD_PRODUTO = CO.COD_PRODUTO           " & vbCrLf &
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON  " & vbCrLf &
                " PE.COD_PRODUTO = CO.COD_PRODUTO And       " & vbCrLf &
                " PE.COD_LOJA = CO.COD_LOJA                 " & vbCrLf &
                " LEFT OUTER JOIN TB_EMPRESAS E ON          " & vbCrLf &
                " E.COD_LOJA = CO.COD_LOJA                  " & vbCrLf &
                " WHERE                                     " & vbCrLf &
                " PE.FLAG_CONTROLE ='" & SqlTexto(sSTatus) & "'       " & vbCrLf

            ' sLoja is a comma list such as 01, 02, which ListaTexto turns into '01','02' for the
            ' IN. In VB, Nothing compares equal to String.Empty, so a missing list also skips this
            ' filter and the report covers every store.
            If sLoja <> String.Empty Then
                sQuery &= " AND CO.COD_LOJA IN (" & ListaTexto(sLoja) & ") " & vbCrLf
            End If

            ' sOrderBy can only be one of the two fixed strings set above, so it is appended
            ' without going through SqlTexto.
            sQuery &= " ORDER BY " & sOrderBy & "      " & vbCrLf

            Return sQuery

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro RelatControlado", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads a product's controlled records across every store, since no COD_LOJA condition is
    ''' added. When sCodMS is given, only rows with that MS code come back. An empty result means no
    ''' record matches.
    ''' </summary>
    Public Shared Function ValidaControlado(sCodProd As String, Optional sCodMS As String = "") As String
        Try
            Dim sQuery = "SELECT                  " & vbCrLf &
                " C.COD_PRODUTO,         " & vbCrLf &
                " C.COD_MS,              " & vbCrLf &
                " C.COD_DCB,             " & vbCrLf &
                " C.DSC_APRESENTACAO,    " & vbCrLf &
                " C.DSC_SUBSTANCIA,      " & vbCrLf &
                " C.COD_RECEITUARIO,     " & vbCrLf &
                " C.COD_TIPO_LIVRO,      " & vbCrLf &
                " C.DSC_LISTA,           " & vbCrLf &
                " C.FLG_BMPO,            " & vbCrLf &
                " C.FLG_MENSAL,          " & vbCrLf &
                " C.QTD_PADRAO,          " & vbCrLf &
                " C.FLG_SNGPC,           " & vbCrLf &
                " C.DTA_ULT_ALTERACAO    " & vbCrLf &
                " FROM TB_CONTROLADO C   " & vbCrLf &
                " WHERE C.COD_PRODUTO = '" & SqlTexto(sCodProd) & "' " & vbCrLf

            If Not String.IsNullOrEmpty(sCodMS) Then
                sQuery &= "   AND    C.COD_MS =      '" & SqlTexto(sCodMS) & "'" & vbCrLf
            End If

            Return sQuery

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ValidaControlado", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Doubles each apostrophe so the value stays inside the surrounding quoted literal: a'b
    ''' becomes a''b. Nothing is returned as Nothing, which the callers' &amp; concatenation turns
    ''' into the empty literal ''. Nothing else is changed, including the LIKE wildcards % and _.
    ''' </summary>
    Private Shared Function SqlTexto(sValor As String) As String
        If sValor Is Nothing Then Return sValor
        Return sValor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Splits on commas, trims spaces from each item, then strips surrounding apostrophes before
    ''' escaping and requoting, so 01 ,'02' becomes '01','02'. An empty segment, as in 1,,2, becomes
    ''' '' in the list. A Nothing argument would throw on Split, but RelatControlado's empty check
    ''' stops Nothing from reaching here.
    ''' </summary>
    Private Shared Function ListaTexto(sValores As String) As String
        Dim itens As String() = sValores.Split(","c)
        For i As Integer = 0 To itens.Length - 1
            itens(i) = "'" & SqlTexto(itens(i).Trim().Trim("'"c)) & "'"
        Next
        Return String.Join(",", itens)
    End Function

End Class
