/*
 * Builds SQL text for store stock and sales reports and returns it as strings; none of the methods
 * runs a query. Each caller passes store codes and dates, which are pasted into the text as quoted
 * literals after TrataAspas doubles their single quotes. NivelServico joins three SELECT
 * statements into one batch and adds a selection filter from StringConexao.RetornaSelecao, so the
 * caller must read three result sets in order. The other methods each return a single statement,
 * and RelatProdVenc and ConsultaLoja answer any exception with a message box and an empty string.
 */
using Almevik;
using System;
using System.Windows.Forms;
namespace Estoque_Imprime
{
    /// <summary>
    /// Has no fields, so the methods share no state and can be called in any order.
    /// </summary>
    internal class Comando
    {
        /// <summary>
        /// Doubles every single quote so the value can sit inside a SQL string literal, e.g. A'B
        /// becomes A''B; null stays null, and concatenating null into the query gives an empty
        /// literal ''.
        /// </summary>
        private static string TrataAspas(string sValor)
        {
            return sValor == null ? null : sValor.Replace("'", "''");
        }
        /// <summary>
        /// The returned batch yields, in order: curve bands, product lines, then products of the
        /// store whose stock at the end date is zero or below.
        /// </summary>
        public string NivelServico(string sCodLoja, string sDtInicio, string sDtFinal, ProPublicas.PadraoSelecao strSel)
        {
            string sSql   = string.Empty;
            // Starts empty and is filled by RetornaSelecao through its ref parameter.
            string strSEL = "";
            // Lists the store's 'Q' curve bands up to and including the lowest FLG_ABC whose
            // PER_ABC is 0; e.g. A(40), B(30), C(0), D(0) gives A, B, C. If no band has PER_ABC =
            // 0, the subquery is NULL and no rows come back.
            sSql = " SELECT " +
                   "  FLG_ABC, " +
                   "  ISNULL(PER_ABC,0) PER_ABC " +
                   "  FROM TB_CURVAS " +
                   "  WHERE " +
                   "  COD_LOJA = '" + TrataAspas(sCodLoja) + "' AND " +
                   "  IDE_ABC = 'Q' AND " +
                   "  FLG_ABC <= (SELECT TOP 1 FLG_ABC FROM TB_CURVAS " +
                   "                                   WHERE " +
                   "                                   IDE_ABC = 'Q' AND " +
                   "                                   COD_LOJA = '" + TrataAspas(sCodLoja) + "' AND " +
                   "                                   PER_ABC = 0 " +
                   "                                   ORDER BY FLG_ABC) " +
                   "  ORDER BY FLG_ABC " +
                   " ";
            // Lists each product line once; a null line code becomes '' so products without a line
            // group into one row, and its description may be null from the outer join.
            sSql = sSql +
                   " SELECT " +
                   "  ISNULL(PB.COD_LINHA_PRODUTO,''), " +
                   "  LP.DSC_LINHA_PRODUTO " +
                   "  FROM TB_PRODUTO_BASICO PB  " +
                   "  LEFT OUTER JOIN TB_LINHA_PRODUTO LP ON " +
                   "  LP.COD_LINHA_PRODUTO = ISNULL(PB.COD_LINHA_PRODUTO,'') " +
                   "  GROUP BY ISNULL(PB.COD_LINHA_PRODUTO,''), LP.DSC_LINHA_PRODUTO " +
                   "  ORDER BY DSC_LINHA_PRODUTO " +
                   " ";
            // The WHERE test on TB_PRODUTO_ESTOQUE.COD_LOJA drops products with no stock row for
            // the store. CURVA_ABCQ falls back to the same first zero-percent band as the first
            // query. Stock is QTD_ESTOQUE of the latest movement at or before sDtFinal plus
            // 23:59:59, so sDtFinal must be a date without a time; with no such movement the
            // stored QTA_ESTOQUE is used, null counting as 0.
            sSql = sSql +
                   " SELECT " +
                   "  TB_PRODUTO_ESTOQUE.COD_LOJA, " +
                   "  TB_EMPRESAS.DSC_LOJA, " +
                   "  TB_PRODUTO_BASICO.COD_PRODUTO, " +
                   "  TB_PRODUTO_BASICO.DSC_PRODUTO, " +
                   "  ISNULL(TB_PRODUTO_BASICO.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " +
                   "  ISNULL(TB_PRODUTO_ESTOQUE.CURVA_ABCQ, (SELECT TOP 1 FLG_ABC FROM TB_CURVAS " +
                   "                                               WHERE " +
                   "                                               IDE_ABC = 'Q' AND " +
                   "                                               COD_LOJA = '" + TrataAspas(sCodLoja) + "' AND " +
                   "                                               PER_ABC = 0 " +
                   "                                               ORDER BY FLG_ABC)) AS CURVA_ABCQ " +
                   "  FROM TB_PRODUTO_BASICO  " +
                   "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " +
                   "  TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " +
                   "  LEFT OUTER JOIN TB_EMPRESAS ON " +
                   "  TB_EMPRESAS.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " +
                   "  WHERE " +
                   "  TB_PRODUTO_ESTOQUE.COD_LOJA = '" + TrataAspas(sCodLoja) + "' AND " +
                   "  CASE WHEN (SELECT TOP 1 QTD_ESTOQUE FROM TB_ITENS_MOVIMENTACAO " +
                   " WHERE " +
                   " COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " +
                   " COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " +
                   " DTA_MOVIMENTACAO <= '" + TrataAspas(sDtFinal) + " 23:59:59' " +
                                                         " ORDER BY DTA_MOVIMENTACAO DESC) IS NOT NULL " +
                   "       THEN (SELECT TOP 1 QTD_ESTOQUE FROM TB_ITENS_MOVIMENTACAO " +
                                " WHERE " +
                                " COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " +
                                " COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " +
                                " DTA_MOVIMENTACAO <= '" + TrataAspas(sDtFinal) + " 23:59:59' " +
                                " ORDER BY DTA_MOVIMENTACAO DESC) " +
                   "       ELSE ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) " +
                   "  END < = 0 " +
                   " ";
            // Replace turns each WHERE in the filter text into AND, so a filter that begins with
            // WHERE joins the third query's conditions; it is case-sensitive and must be appended
            // before the ORDER BY below.
            StringConexao.RetornaSelecao(ref strSEL, strSel, false); sSql += strSEL.Replace("WHERE", "AND");
            // Orders only the third result set; the first two carry their own ORDER BY.
            sSql = sSql +
                   " ORDER BY TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, DSC_PRODUTO, CURVA_ABCQ " +
                   " ";
            return sSql;
        }
        /// <summary>
        /// Returns one row per sale, sale day and administrator code, limited to sale movements of
        /// the store that carry a non-empty COD_ADMINISTRADOR.
        /// </summary>
        public string PBM(string sCodLoja, string sDtInicio, string sDtFinal)
        {
            // Style 112 gives yyyymmdd, so converting back to DATETIME yields midnight of the sale
            // day. VLR_DESC_PBM is the title value of the payment with COD_MEIO_PAGAMENTO = 5 for
            // the same sale number, store and day, or 0 if none. VLR_PAGAMENTO subtracts it from
            // the summed net value: net 100 with a title of 30 gives 70. Each subquery must return
            // at most one row, or SQL Server raises an error. The date bounds are inclusive, and a
            // date-only sDtFinal converts to midnight at the start of that day.
            return
                 " SELECT   " +
                 "  V.COD_LOJA,  " +
                 "  E.DSC_LOJA,  " +
                 "  CONVERT(DATETIME, CONVERT(VARCHAR, V.DTA_HRA_VENDA, 112)) AS DTA_HRA_VENDA, " +
                 "  CONVERT(VARCHAR,V.DTA_HRA_VENDA,103) AS DATA,  " +
                 "  V.NRO_VENDA,  " +
                 "  ISNULL(O.NRO_AUTORIZACAO,'') AS NRO_AUTORIZACAO, " + 
                 "  I.COD_ADMINISTRADOR,  " +
                 "  P.DSC_PBM,  " +
                 "  ISNULL((SELECT VLR_TITULO FROM TB_PAGAMENTOS " +
                 "  LEFT OUTER JOIN TB_TITULO_FINANCEIRO (NOLOCK) ON " +
                 "  TB_TITULO_FINANCEIRO.NRO_PAGAMENTO = TB_PAGAMENTOS.NRO_PAGAMENTO AND " + 
                 "  TB_TITULO_FINANCEIRO.DTA_HRA_MOVIMENTACAO = TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO AND " + 
                 "  TB_TITULO_FINANCEIRO.COD_LOJA = TB_PAGAMENTOS.COD_LOJA AND " + 
                 "  TB_TITULO_FINANCEIRO.IDE_SEQFIS = TB_PAGAMENTOS.IDE_SEQFIS " + 
                 "  WHERE " +
                 "  TB_PAGAMENTOS.NRO_PAGAMENTO = V.NRO_VENDA AND " + 
                 "  CONVERT(VARCHAR, TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO, 112) = CONVERT(DATETIME, CONVERT(VARCHAR, V.DTA_HRA_VENDA, 112)) AND " + 
                 "  TB_PAGAMENTOS.COD_LOJA = V.COD_LOJA AND " + 
                 "  COD_MEIO_PAGAMENTO = 5),0) AS VLR_DESC_PBM,  " +  
                 "  SUM(ISNULL(VLR_DESC_TOTAL,0)) AS VLR_DESCONTO,  " +
                 "  SUM(ISNULL(I.VLR_ITEM,0) * ISNULL(I.QTD_PEDIDO,0)) AS VLR_TOTAL,  " +
                 "  SUM(ISNULL(VLR_LIQUIDO,0)) AS VLR_LIQUIDO,  " +
                 "  SUM(ISNULL(VLR_LIQUIDO,0)) - ISNULL((SELECT VLR_TITULO FROM TB_PAGAMENTOS " +
                 "  LEFT OUTER JOIN TB_TITULO_FINANCEIRO (NOLOCK) ON " +
                 "  TB_TITULO_FINANCEIRO.NRO_PAGAMENTO = TB_PAGAMENTOS.NRO_PAGAMENTO AND " + 
                 "  TB_TITULO_FINANCEIRO.DTA_HRA_MOVIMENTACAO = TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO AND " + 
                 "  TB_TITULO_FINANCEIRO.COD_LOJA = TB_PAGAMENTOS.COD_LOJA AND " + 
                 "  TB_TITULO_FINANCEIRO.IDE_SEQFIS = TB_PAGAMENTOS.IDE_SEQFIS " + 
                 "  WHERE " +
                 "  TB_PAGAMENTOS.NRO_PAGAMENTO = V.NRO_VENDA AND " + 
                 "  CONVERT(VARCHAR, TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO, 112) = CONVERT(DATETIME, CONVERT(VARCHAR, V.DTA_HRA_VENDA, 112)) AND " + 
                 "  TB_PAGAMENTOS.COD_LOJA = V.COD_LOJA AND " + 
                 "  COD_MEIO_PAGAMENTO = 5),0) AS VLR_PAGAMENTO " +
                 "  FROM TB_VENDAS V (NOLOCK)  " +
                 "  LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON  " +
                 "  I.COD_LOJA = V.COD_LOJA AND  " +
                 "  I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND  " +
                 "  I.NRO_MOVIMENTACAO = V.NRO_VENDA  " +
                 "  LEFT OUTER JOIN TB_PBM P (NOLOCK) ON   " +
                 "  P.COD_PBM = I.COD_ADMINISTRADOR  " +
                 "  LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON  " +
                 "  E.COD_LOJA = V.COD_LOJA  " +
                 "  LEFT OUTER JOIN TB_ORCAMENTOS O (NOLOCK) ON " +
                 "  O.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND " +
                 "  O.DTA_ORCAMENTO = V.DTA_ORCAMENTO " +
                 "  WHERE  " +
                 "  I.COD_LOJA = '" + TrataAspas(sCodLoja) + "' AND  " + 
                 "  I.FLG_MOVIMENTACAO = 'V' AND  " +
                 "  I.DTA_MOVIMENTACAO >= '" + TrataAspas(sDtInicio) + "' AND  " +
                 "  I.DTA_MOVIMENTACAO <= '" + TrataAspas(sDtFinal) + "' AND  " +
                 "  I.COD_ADMINISTRADOR IS NOT NULL AND  " + 
                 "  I.COD_ADMINISTRADOR <> ''  " +
                 "  GROUP BY V.COD_LOJA,  " +
                 "  		   E.DSC_LOJA,  " +
                 " 		      CONVERT(VARCHAR,V.DTA_HRA_VENDA,103),  " +
                 " 		      V.NRO_VENDA,  " + 
                 "           ISNULL(O.NRO_AUTORIZACAO,''), " +
                 " 		      I.COD_ADMINISTRADOR,  " +
                 " 		      P.DSC_PBM,  " +
                 "           CONVERT(DATETIME, CONVERT(VARCHAR, V.DTA_HRA_VENDA, 112)) " +
                 " ORDER BY DSC_PBM, CONVERT(DATETIME, CONVERT(VARCHAR, V.DTA_HRA_VENDA, 112)) " +                  
                 "";
        }
        /// <summary>
        /// Sums active lot quantities (STATUS_LOTE 'A') per product, expiry date and lot number for
        /// lots of the store expiring within the inclusive date range, ordered by product
        /// description and then expiry.
        /// </summary>
        public string RelatProdVenc(string sDtaInicio, string sDtaFinal, string sCodLoja)
        {
            try
            {
                return
                   " SELECT " +
                   " L.COD_PRODUTO, " +
                   " PB.DSC_PRODUTO, " +
                   "	SUM(L.QTA_LOTE) AS QTA_LOTE, " +
                   " L.DTA_VENCIMENTO, " +
                   " L.NRO_LOTE " +
                   " FROM TB_LOTE L (NOLOCK) " +
                   " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " +
                   "  PB.COD_PRODUTO = L.COD_PRODUTO " +
                   "  WHERE	" +
                   "  L.DTA_VENCIMENTO >= '" + TrataAspas(sDtaInicio) + "' AND " +
                   " L.DTA_VENCIMENTO <= '" + TrataAspas(sDtaFinal) + "' AND " +
                   " L.STATUS_LOTE = 'A' AND " +
                   " L.COD_LOJA = '" + TrataAspas(sCodLoja) + "' " +
                   " GROUP BY L.COD_PRODUTO, PB.DSC_PRODUTO, L.DTA_VENCIMENTO, L.NRO_LOTE " +
                   " ORDER BY PB.DSC_PRODUTO, L.DTA_VENCIMENTO" +
                   "";
            }
            catch (Exception ex)
            {
                // The caller gets an empty string after the message and has to check for it before
                // running the text.
                MessageBox.Show(ex.Message, "Erro RelatProdVenc", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1);
                return string.Empty;
            }
        }
        /// <summary>
        /// Reads the store description for one code; sCodLoja is passed by ref but only read here,
        /// and the lines of the query are joined with newlines.
        /// </summary>
        public string ConsultaLoja(ref string sCodLoja)
        {
            try
            {
                string sSql = string.Empty;
                sSql =
                       "SELECT DSC_LOJA" +
                    "\n" + "FROM TB_EMPRESAS" +
                    "\n" + " WHERE COD_LOJA = '" + TrataAspas(sCodLoja) + "'";

                return sSql;
            }
            catch (Exception ex)
            {
                // As in RelatProdVenc, the error is shown with the method name in the title and an
                // empty string is returned.
                MessageBox.Show(ex.Message, "Erro ConsultaLoja", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1);
                return string.Empty;
            }
        }
    }
}
