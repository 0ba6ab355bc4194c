namespace clseCommerce.Classes
{
    /// <summary>The SQL texts with which the settings screen checks a platform's default contact type and salesman, and the platforms read the products they send.</summary>
    class ClassComando
    {
        public static string SelectVerificaTipoContato()
        {
            return " SELECT COD_TIPO_CONTATO, DSC_TIPO_CONTATO \n" +
                   "   FROM TB_TIPO_CONTATO \n" +
                   "  WHERE COD_TIPO_CONTATO = @CODTIPOCONTATO \n";
        }

        /// <summary>The active user @CODUSUARIOSISTEMA and, as MODULO, the access of @CODLOJA's user to @IDMODULO.</summary>
        public static string SelectVerificaUsuario()
        {
            return " SELECT COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, \n" +
                   "        (SELECT ACESSO_TOTAL FROM TB_ACESSOS \n" +
                   "          WHERE COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA AND COD_LOJA = @CODLOJA AND ID_MODULO = @IDMODULO) AS MODULO \n" +
                   "   FROM TB_USUARIO_SISTEMA \n" +
                   "  WHERE COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA AND ST_REG = 'A' \n";
        }

        /// <summary>
        /// The products of the e-commerce promotions (FLAG_ECOMMERCE 'S') active for @CODLOJA on the
        /// billing date @DTFATAT, with the store's stock and prices: each product once, the promotion's
        /// final price as VALOR_PROMOCAO.
        /// </summary>
        public static string SelectProdutosPromocao()
        {
            return ProdutosPromocao("");
        }

        /// <summary>As SelectProdutosPromocao, of the promotions made for the platform @CODECOMMERCE only.</summary>
        public static string SelectProdutosPromocaoPorCodigoECommerce()
        {
            return ProdutosPromocao("    AND P.COD_ECOMMERCE = @CODECOMMERCE \n");
        }

        static string ProdutosPromocao(string sFiltro)
        {
            return " SELECT PE.COD_LOJA, PP.COD_PRODUTO, PB.DSC_PRODUTO, ISNULL(PB.DSC_TECNICO, PB.DSC_PRODUTO) AS DSC_TECNICO, PB.COD_UNIDADE, \n" +
                   "        ISNULL(PE.QTA_ESTOQUE, 0) AS QTA_ESTOQUE, ISNULL(PE.VALOR_VENDA, 0) AS VALOR_VENDA, \n" +
                   "        MIN(ISNULL(PP.VLR_FINAL, 0)) AS VALOR_PROMOCAO, ISNULL(PE.VALOR_PMU, 0) AS VALOR_PMU_UNIT, \n" +
                   "        MIN(P.DTA_INIVAL) AS DTA_INIVAL, MAX(P.DTA_FIMVAL) AS DTA_FIMVAL, MIN(ISNULL(PP.STATUS_PRODUTO, 'A')) AS STATUS_PRODUTO, \n" +
                   "        LP.DSC_LINHA_PRODUTO, A1.DSC_ATRIBUTO_1, A2.DSC_ATRIBUTO_2 \n" +
                   "   FROM TB_PROMOCAO P \n" +
                   "  INNER JOIN TB_PROMO_PRODUTO PP ON PP.COD_PROMOCAO = P.COD_PROMOCAO \n" +
                   "   LEFT OUTER JOIN TB_PROMO_LOJA PL ON PL.COD_PROMOCAO = P.COD_PROMOCAO AND PL.COD_LOJA = @CODLOJA \n" +
                   "  INNER JOIN TB_PRODUTO_BASICO PB ON PB.COD_PRODUTO = PP.COD_PRODUTO \n" +
                   "  INNER JOIN TB_PRODUTO_ESTOQUE PE ON PE.COD_PRODUTO = PP.COD_PRODUTO AND PE.COD_LOJA = @CODLOJA \n" +
                   "   LEFT OUTER JOIN TB_LINHA_PRODUTO LP ON LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO \n" +
                   "   LEFT OUTER JOIN TB_ATRIBUTO_1 A1 ON A1.COD_ATRIBUTO_1 = PB.COD_ATRIBUTO_1 \n" +
                   "   LEFT OUTER JOIN TB_ATRIBUTO_2 A2 ON A2.COD_ATRIBUTO_2 = PB.COD_ATRIBUTO_2 \n" +
                   "  WHERE ISNULL(P.FLAG_ECOMMERCE, 'N') = 'S' AND ISNULL(P.STATUS_PROMOCAO, '') = 'A' \n" +
                   "    AND (PL.COD_LOJA IS NOT NULL OR P.FLAG_SHARE = 'M') AND ISNULL(PP.STATUS_PRODUTO, 'A') = 'A' \n" +
                   "    AND (P.DTA_INIVAL <= @DTFATAT OR P.DTA_INIVAL IS NULL) AND (P.DTA_FIMVAL >= @DTFATAT OR P.DTA_FIMVAL IS NULL) \n" + sFiltro +
                   "  GROUP BY PE.COD_LOJA, PP.COD_PRODUTO, PB.DSC_PRODUTO, PB.DSC_TECNICO, PB.COD_UNIDADE, PE.QTA_ESTOQUE, PE.VALOR_VENDA, PE.VALOR_PMU, \n" +
                   "        LP.DSC_LINHA_PRODUTO, A1.DSC_ATRIBUTO_1, A2.DSC_ATRIBUTO_2 \n" +
                   "  ORDER BY PP.COD_PRODUTO \n";
        }
    }
}
