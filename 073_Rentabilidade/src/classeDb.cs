/*
 * Builds the SQL text behind a profitability view of store stock, and none of its methods opens a
 * connection or runs a command. montaSelect produces one read query that lists each stock row with
 * cost, tax, profit and margin. UltimaCompras and VerificaCompras list a product's past receipts.
 * AtuEstoque, montaUpdate and UpdateCusto write VALOR_PMU back to TB_PRODUTO_ESTOQUE. Values are
 * pasted in as quoted literals through Literal. VALOR_PMU is handled per package: the SELECT
 * divides it by QTA_EMBALAGEM to get unit cost, and UpdateCusto multiplies a unit value by the
 * packing count before storing it.
 */
using System;
using System.Text;
using System.Data.SqlClient;
using Conexao;
using Auxiliares;

namespace Rentabilidade
{
    /// <summary>
    /// Holds no fields, so the only state read from outside is the global store code used by
    /// montaUpdate.
    /// </summary>
    class classeDb
    {
        /// <summary>
        /// Doubles every apostrophe so the value stays within the single-quoted SQL literal it is
        /// placed in. For example, O'Brien becomes O''Brien. A null input returns null, which C#
        /// concatenation then turns into an empty literal ''.
        /// </summary>
        private static string Literal(string sValor)
        {
            if (sValor == null)
                return null;
            return sValor.Replace("'", "''");
        }

        /// <summary>
        /// Returns an UPDATE for one product in one store. A positive dPmu is written as an
        /// explicit number. Zero or a negative dPmu copies the row's own VALOR_COMPRA into
        /// VALOR_PMU instead.
        /// </summary>
        public static string AtuEstoque(string sCodLoja, string sCodProd, decimal dPmu)
        {
            string aSql = string.Empty;

            if (dPmu > 0)
            {
                // Commas in the formatted number are replaced by dots so the SQL sees a decimal
                // point under comma-decimal cultures, for example 12,50000000 becomes 12.50000000.
                aSql = " UPDATE TB_PRODUTO_ESTOQUE SET \n" +
                        " VALOR_PMU = " + Auxiliares.Publicas.objAUX.FormatDec(dPmu.ToString(), 8, true).Replace(",", ".") + " , \n" +
                        " DTA_ULT_ALTERACAO = getdate() \n" +
                        " WHERE \n" +
                        " COD_PRODUTO = '" + Literal(sCodProd) + "' AND \n" +
                        " COD_LOJA = '" + Literal(sCodLoja) + "' \n";
            }
            else
            {
                aSql = " UPDATE TB_PRODUTO_ESTOQUE SET \n" +
                        " VALOR_PMU = VALOR_COMPRA , \n" +
                        " DTA_ULT_ALTERACAO = getdate() \n" +
                        " WHERE \n" +
                        " COD_PRODUTO = '" + Literal(sCodProd) + "' AND \n" +
                        " COD_LOJA = '" + Literal(sCodLoja) + "' \n";
            }
            return aSql;
        }
        /// <summary>
        /// Appends to the caller's builder and returns that same instance, so both references hold
        /// the text. The query ends after the joins with no WHERE or ORDER BY.
        /// </summary>
        public StringBuilder montaSelect(ref StringBuilder sRentSel)
        {
            
            sRentSel.AppendLine(" SELECT");
            sRentSel.AppendLine(" TB_PRODUTO_BASICO.COD_PRODUTO,");
            sRentSel.AppendLine(" TB_PRODUTO_BASICO.DSC_PRODUTO AS 'Produto',");
            sRentSel.AppendLine(" TB_PRODUTO_ESTOQUE.COD_LOJA,");
            sRentSel.AppendLine(" isnull(CONVERT (DECIMAL (12,2), ROUND( TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 2,1)),0) AS '$ Compra',");
            sRentSel.AppendLine(" isnull(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS 'Margem',");
            sRentSel.AppendLine(" isnull(CONVERT (DECIMAL (12,2), ROUND( TB_PRODUTO_ESTOQUE.VALOR_VENDA, 2,1)),0) AS '$ Venda',");
            // Unit cost is VALOR_PMU divided by the packing count, with a null or zero count
            // treated as 1 to avoid division by zero. ROUND with a nonzero third argument
            // truncates rather than rounds. For example, PMU 24.00 with 12 per package gives 2.00.
            sRentSel.AppendLine(" isnull(CONVERT (DECIMAL (20,2), ROUND( TB_PRODUTO_ESTOQUE.VALOR_PMU / CASE WHEN ISNULL(QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(QTA_EMBALAGEM,1) END, 2,1)),0)  AS '$ Custo',");
            // Profit is sale price minus unit cost minus tax. The tax percentage comes from
            // TB_DADOS_OPERACAO when that row matched, otherwise from TB_OPERACAO_FISCAL. It
            // applies only when the code is 'T' and the percentage is above zero. For example,
            // sale 10.00, cost 6.00 and 18 percent gives tax 1.80 and profit 2.20.
            sRentSel.AppendLine(" ISNULL(CONVERT (DECIMAL (12,2), ROUND( TB_PRODUTO_ESTOQUE.VALOR_VENDA - (TB_PRODUTO_ESTOQUE.VALOR_PMU / CASE WHEN ISNULL(QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(QTA_EMBALAGEM,1) END) - (CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO IS NOT NULL THEN CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO = 'T' AND ISNULL(TB_DADOS_OPERACAO.PER_TRIBUTACAO,0) > 0 THEN CONVERT(DECIMAL(12,2),(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) * TB_DADOS_OPERACAO.PER_TRIBUTACAO) / 100) ELSE 0 END  ELSE CASE WHEN TB_OPERACAO_FISCAL.COD_TRIBUTACAO = 'T' AND ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) > 0 THEN CONVERT(DECIMAL(12,2),(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) * TB_OPERACAO_FISCAL.PER_TRIBUTACAO) / 100) ELSE 0 END END), 2,1)),0) AS '$ Rentab.',");
            // Margin percent is the same profit times 100 over the sale price, giving 22.00 in the
            // example above. A zero price short-circuits to 0 to avoid dividing by zero. A null
            // price falls to the ISNULL and also yields 0.
            sRentSel.AppendLine(" CASE WHEN TB_PRODUTO_ESTOQUE.VALOR_VENDA = '0.0000' THEN 0 ELSE isnull((CONVERT (DECIMAL(20,2), (TB_PRODUTO_ESTOQUE.VALOR_VENDA - (TB_PRODUTO_ESTOQUE.VALOR_PMU/ CASE WHEN ISNULL(QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(QTA_EMBALAGEM,1) END) - (CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO IS NOT NULL THEN CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO = 'T' AND ISNULL(TB_DADOS_OPERACAO.PER_TRIBUTACAO,0) > 0 THEN CONVERT(DECIMAL(12,2),(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) * TB_DADOS_OPERACAO.PER_TRIBUTACAO) / 100) ELSE 0 END  ELSE CASE WHEN TB_OPERACAO_FISCAL.COD_TRIBUTACAO = 'T' AND ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) > 0 THEN CONVERT(DECIMAL(12,2),(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) * TB_OPERACAO_FISCAL.PER_TRIBUTACAO) / 100) ELSE 0 END END)) * 100 / TB_PRODUTO_ESTOQUE.VALOR_VENDA)),0) END AS '% Rentab.',");

            // Same profit without the tax term, so the example above gives 4.00 here.
            sRentSel.AppendLine(" isnull(CONVERT (DECIMAL (12,2), ROUND( TB_PRODUTO_ESTOQUE.VALOR_VENDA - (TB_PRODUTO_ESTOQUE.VALOR_PMU / CASE WHEN ISNULL(QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(QTA_EMBALAGEM,1) END), 2,1)),0) AS '$ Rentab2.',");
            // Tax-free margin, which is 40.00 for sale 10.00 and cost 6.00. It has the same
            // zero-price guard as the taxed margin.
            sRentSel.AppendLine(" CASE WHEN TB_PRODUTO_ESTOQUE.VALOR_VENDA = '0.0000' THEN 0 ELSE isnull((CONVERT (DECIMAL(20,2), (TB_PRODUTO_ESTOQUE.VALOR_VENDA - (TB_PRODUTO_ESTOQUE.VALOR_PMU/ CASE WHEN ISNULL(QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(QTA_EMBALAGEM,1) END)) * 100 / TB_PRODUTO_ESTOQUE.VALOR_VENDA)),0) end AS '% Rentab2.',");


            sRentSel.AppendLine(" isnull(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1,0) as VALOR_DESCONTO_1,");
            sRentSel.AppendLine(" TB_PRODUTO_ESTOQUE.CURVA_ABCV,");
            sRentSel.AppendLine(" TB_PRODUTO_ESTOQUE.CURVA_ABCQ,");
            sRentSel.AppendLine(" TB_PRODUTO_ESTOQUE.CURVA_RANKV,");
            sRentSel.AppendLine(" TB_PRODUTO_ESTOQUE.CURVA_RANKQ,");
            sRentSel.AppendLine(" TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA,");
            sRentSel.AppendLine(" TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA,");
            sRentSel.AppendLine(" ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA,");
            sRentSel.AppendLine(" TB_FABRICANTE.DSC_FANTASIA,");

            // Exposes the normalized divisor actually used in the cost columns, so readers of the
            // result can reverse the division.
            sRentSel.AppendLine(" CASE WHEN ISNULL(QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(QTA_EMBALAGEM,1) END AS QTA_EMBALAGEM,");

            // Returns the tax amount on its own, using the same source choice and 'T' rule as the
            // profit column.
            sRentSel.AppendLine("CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO IS NOT NULL THEN CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO = 'T' AND ISNULL(TB_DADOS_OPERACAO.PER_TRIBUTACAO,0) > 0 THEN CONVERT(DECIMAL(12,2),(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) * TB_DADOS_OPERACAO.PER_TRIBUTACAO) / 100) ELSE 0 END  ELSE CASE WHEN TB_OPERACAO_FISCAL.COD_TRIBUTACAO = 'T' AND ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) > 0 THEN CONVERT(DECIMAL(12,2),(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) * TB_OPERACAO_FISCAL.PER_TRIBUTACAO) / 100) ELSE 0 END END '$ Imposto' ");

            // NOLOCK reads without taking shared locks, so rows being changed by open transactions
            // can appear.
            sRentSel.AppendLine(" FROM TB_PRODUTO_ESTOQUE (NOLOCK) ");
            sRentSel.AppendLine(" LEFT JOIN TB_PRODUTO_BASICO (NOLOCK) ON");
            sRentSel.AppendLine("      TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO");
            sRentSel.AppendLine(" LEFT JOIN TB_FABRICANTE (NOLOCK) ON");
            sRentSel.AppendLine("      TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE");
            // No column from TB_PRODUTO_RELACIONA or TB_PRODUTO_DETALHE is selected. A product
            // with several matching rows still appears once per match.
            sRentSel.AppendLine(" LEFT JOIN TB_PRODUTO_RELACIONA (NOLOCK) ON");
            sRentSel.AppendLine("      TB_PRODUTO_RELACIONA.COD_PRODUTO\t=\tTB_PRODUTO_BASICO.COD_PRODUTO");
            sRentSel.AppendLine(" LEFT JOIN TB_PRODUTO_DETALHE (NOLOCK) ON");
            sRentSel.AppendLine("      TB_PRODUTO_DETALHE.COD_DETALHE\t=\tTB_PRODUTO_RELACIONA.COD_DETALHE");

            // Only the store's principal fiscal operation for the product's classification is
            // joined, selected by FLG_PRINCIPAL = 'S'. When none exists, the tax term resolves to
            // 0.
            sRentSel.AppendLine(" LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) ON ");
            sRentSel.AppendLine(" TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND ");
            sRentSel.AppendLine(" TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND ");
            sRentSel.AppendLine(" TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' ");
            // Matches a product-specific override on every flag of the chosen fiscal operation. A
            // miss leaves its COD_TRIBUTACAO null, which sends the tax CASE to the
            // fiscal-operation values.
            sRentSel.AppendLine("  LEFT OUTER JOIN TB_DADOS_OPERACAO ON ");
            sRentSel.AppendLine("  TB_DADOS_OPERACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND ");
            sRentSel.AppendLine("  TB_DADOS_OPERACAO.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO AND ");
            sRentSel.AppendLine("  TB_DADOS_OPERACAO.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND ");
            sRentSel.AppendLine("  TB_DADOS_OPERACAO.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF AND ");
            sRentSel.AppendLine("  TB_DADOS_OPERACAO.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND ");
            sRentSel.AppendLine("  TB_DADOS_OPERACAO.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND ");
            sRentSel.AppendLine("  TB_DADOS_OPERACAO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO ");
            sRentSel.AppendLine("");

            return sRentSel;
        }
        /// <summary>
        /// sbQuery is inserted unchanged inside IN (...), so it must already be a valid list of
        /// quoted codes or a subquery. Every listed product in the current store gets VALOR_PMU
        /// reset to VALOR_COMPRA.
        /// </summary>
        public string montaUpdate(string sbQuery)
        {
            System.Text.StringBuilder aSql = new System.Text.StringBuilder();

            aSql.AppendLine(" UPDATE TB_PRODUTO_ESTOQUE ");
            aSql.AppendLine(" SET VALOR_PMU = VALOR_COMPRA,");
            aSql.AppendLine(" DTA_ULT_ALTERACAO = GETDATE()");
            aSql.AppendLine(" FROM TB_PRODUTO_ESTOQUE ");
            aSql.AppendLine(" WHERE COD_PRODUTO IN (" + sbQuery + " ) ");
            // The store comes from the global Almevik.ProPublicas.sCodLoja, not from a parameter.
            aSql.AppendLine(" AND COD_LOJA = '" + Literal(Almevik.ProPublicas.sCodLoja) + "' ");
            return aSql.ToString();
        }
        /// <summary>
        /// Lists receipts ('R') of one product in one store from sDtInicio onward with a positive
        /// ordered quantity, newest first. The date is compared as a quoted string, so its text
        /// must be in a format the server converts to a date.
        /// </summary>
        public static string UltimaCompras(string sCodProd, string sDtInicio, string sCodLoja)
        {
            return " SELECT \n" +
                   "  I.NRO_MOVIMENTACAO, \n" +
                   "  I.DTA_MOVIMENTACAO, \n" +
                   "  I.FLG_MOVIMENTACAO, \n" +
                   "  I.COD_PRODUTO, \n" +
                   "  ISNULL(I.NRO_CFOP,'5102') AS NRO_CFOP, \n" +
                   " ISNULL(I.VLR_ITEM,0) AS VLR_ITEM, \n" +
                   "  ISNULL(I.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, \n" +
                   "  ISNULL(I.VLR_IPI,0) AS VLR_IPI, \n" +
                   "  ISNULL(I.QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR, \n" +
                   "  ISNULL(I.VLR_DESC_TOTAL,0) AS PER_DESC, \n" +
                   " CONVERT(DECIMAL(12,2),((I.VLR_ITEM * I.VLR_DESC_TOTAL) / 100)) AS VLR_DESC_TOTAL, \n" +
                   "  ISNULL(I.QTD_EMBALAGEM,0) AS QTD_EMBALAGEM, \n" +
                   "  ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO, \n" +
                   "  ISNULL(PE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, \n" +
                   "  ISNULL(PE.VALOR_COMPRA,0) AS VALOR_COMPRA, \n" +
                   "  ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE \n" +
                   "  FROM TB_ITENS_MOVIMENTACAO I \n" +
                   "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON \n" +
                   "  PE.COD_PRODUTO = I.COD_PRODUTO AND \n" +
                   "  PE.COD_LOJA = I.COD_LOJA \n" +
                   "  WHERE \n" +
                   "  I.COD_LOJA = '" + Literal(sCodLoja) + "' AND \n" +
                   "  I.DTA_MOVIMENTACAO >= '" + Literal(sDtInicio) + "' AND \n" +
                   "  I.COD_PRODUTO = '" + Literal(sCodProd) + "' AND \n" +
                   "  I.FLG_MOVIMENTACAO = 'R' AND \n" +
                   "  ISNULL(I.QTD_PEDIDO,0) > 0 \n" +
                   " ORDER BY DTA_MOVIMENTACAO DESC \n ";
        }
        /// <summary>
        /// Same columns and filters as UltimaCompras, but ordered oldest first.
        /// </summary>
        public static string VerificaCompras(string sCodProd, string sDtInicio, string sCodLoja)
        {
            return " SELECT \n" +
                   "  I.NRO_MOVIMENTACAO, \n" +
                   "  I.DTA_MOVIMENTACAO, \n" +
                   "  I.FLG_MOVIMENTACAO, \n" +
                   "  I.COD_PRODUTO, \n" +
                   "  ISNULL(I.NRO_CFOP,'5102') AS NRO_CFOP, \n" +
                   " ISNULL(I.VLR_ITEM,0) AS VLR_ITEM, \n" +
                   "  ISNULL(I.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, \n" +
                   "  ISNULL(I.VLR_IPI,0) AS VLR_IPI, \n" +
                   "  ISNULL(I.QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR, \n" +
                   "  ISNULL(I.VLR_DESC_TOTAL,0) AS PER_DESC, \n" +
                   " CONVERT(DECIMAL(12,2),((I.VLR_ITEM * I.VLR_DESC_TOTAL) / 100)) AS VLR_DESC_TOTAL, \n" + 
                   "  ISNULL(I.QTD_EMBALAGEM,0) AS QTD_EMBALAGEM, \n" +
                   "  ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO, \n" +
                   "  ISNULL(PE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, \n" +
                   "  ISNULL(PE.VALOR_COMPRA,0) AS VALOR_COMPRA, \n" +
                   "  ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE \n" +
                   "  FROM TB_ITENS_MOVIMENTACAO I \n" +
                   "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON \n" +
                   "  PE.COD_PRODUTO = I.COD_PRODUTO AND \n" +
                   "  PE.COD_LOJA = I.COD_LOJA \n" +
                   "  WHERE \n" +
                   "  I.COD_LOJA = '" + Literal(sCodLoja) + "' AND \n" +
                   "  I.DTA_MOVIMENTACAO >= '" + Literal(sDtInicio) + "' AND \n" +
                   "  I.COD_PRODUTO = '" + Literal(sCodProd) + "' AND \n" +
                   "  I.FLG_MOVIMENTACAO = 'R' AND \n" +
                   "  ISNULL(I.QTD_PEDIDO,0) > 0 \n" +
                   " ORDER BY DTA_MOVIMENTACAO \n ";
        }
        /// <summary>
        /// Stores the unit value times the packing count, for example 2.00 times 12 gives 24.00.
        /// That value is what the SELECT later divides back to a unit cost. The decimal ToString
        /// output has no digit grouping, so swapping the comma for a dot leaves a plain SQL number.
        /// </summary>
        public static string UpdateCusto(string sCodLoja, string sCodProd, decimal dPmu, decimal dEmb)
        {
            return " UPDATE TB_PRODUTO_ESTOQUE SET \n" +
                   "  VALOR_PMU = " + (dPmu * dEmb).ToString().Replace(",", ".") + ", \n" +
                   "   DTA_ULT_ALTERACAO = GETDATE() \n" +
                   "  WHERE \n" +
                   "  COD_PRODUTO = '" + Literal(sCodProd) + "' AND \n" +
                   "  COD_LOJA = '" + Literal(sCodLoja) + "'";
        }
    }
}
