/*
 * Looks up a product's description, maximum consumer price and best discounted price for the
 * current store, and returns them as one pipe-delimited text buffer. VlEANPrc opens the shared
 * database connection, hands a command bound to it to BuscarPromocao, then formats whatever that
 * lookup filled in. BuscarPromocao reads the product and stock row, then the company settings,
 * then the active promotions. It also writes the company's decimal places and billing date into
 * shared static fields, which the discount checks then compare against.
 */
using System;
using System.Windows.Forms;



using System.Data;

using Conexao;
using static Conexao.ADOSeven;

using Auxiliares;

namespace TelriLin.EPharma
{
    class clsEPharma
    {
        /// <summary>
        /// Fills the three ref outputs, where dVlrDesc ends as a final discounted price rather than
        /// a discount amount, and 0 there means no discounted price was found.
        /// </summary>
        private static void BuscarPromocao(GenericCommand oComando, string sKey, ref
                                            string sDsPrd, ref decimal dPMC, ref decimal dVlrDesc)
        {
            GenericSql Gss = new GenericSql();
            DataTable Tab = new DataTable();
            DataTable Empresa = new DataTable();
            Auxiliares.Data oData = new Auxiliares.Data();
            Exception Exc = new Exception();
            Decimal dPerc = 0, dVlrFinal = 0;

            try
            {
                frmMain._Display("Buscar Preco do Produto");
                String Sql = "";
                // Doubles single quotes so the key and store code can be embedded inside quoted
                // SQL literals.
                String sChave = (sKey ?? String.Empty).Replace("'", "''");
                String sLoja = (Almevik.ProPublicas.sCodLoja ?? String.Empty).Replace("'", "''");

                // Clears the outputs first, so an empty description later signals that nothing was
                // found.
                sDsPrd = "";
                dPMC = 0;
                dVlrDesc = 0;

                Sql = "select b.dsc_produto, " +
                " isnull(e.valor_venda, 0) as pmc, " +
                " isnull(dta_validade, '') as dta_validade, " +
                " isnull(e.porcento_desconto, 0) as porcento_desconto," +
                " isnull(e.valor_desconto_1, 0) as valor_desconto_1 " +
                " from tb_produto_basico b left outer join " +
                " tb_produto_estoque e on e.cod_produto = b.cod_produto where " +
                " e.cod_loja = '" + sLoja + "' and b.cod_produto = '" + sChave + "'";
                oComando.CommandText = Sql;
                // The company settings are only read when the product query succeeds; otherwise
                // Empresa stays empty and every output keeps its cleared value.
                if (Gss.GenericReadSql(ref Tab, oComando, "Produtos", ref Exc))
                {
                    oComando.CommandText = Almevik.StringConexao.Empresas(Almevik.ProPublicas.sCodLoja);
                    Gss.GenericReadSql(ref Empresa, oComando, "Empresa", ref Exc);
                }
                if (Empresa.Rows.Count > 0)
                {
                    Almevik.ProPublicas.iCasasQtd = (int)Empresa.Rows[0]["IDE_CASAS_QUANTIDADE"];
                    Almevik.ProPublicas.iCasasVlr = (int)Empresa.Rows[0]["IDE_CASAS_VALOR"];
                    frmMain.dDtFatat = (DateTime)Empresa.Rows[0]["DTA_FATURAMENTO"];
                    sDsPrd = Tab.Rows[0]["DSC_PRODUTO"].ToString();
                    // PMC is truncated to 2 decimals, not rounded.
                    dPMC = Publicas.objAUX.Trunca((Decimal)Tab.Rows[0]["PMC"], 2);
                    // The query maps a null validity date to an empty string, so an empty value
                    // here means the stock discount never applies.
                    if (Tab.Rows[0]["DTA_VALIDADE"].ToString() != String.Empty)
                    {
                        if (oData.DToDT((DateTime)Tab.Rows[0]["DTA_VALIDADE"]) >= frmMain.dDtFatat)
                        {
                            dPerc = (Decimal)Tab.Rows[0]["PORCENTO_DESCONTO"];
                            dVlrDesc = (Decimal)Tab.Rows[0]["VALOR_DESCONTO_1"];
                            // A percentage takes priority over a fixed discount. For example, PMC
                            // 10.00 at 15% gives 10.00 - 1.50 = 8.50, while a fixed 2.00 with no
                            // percentage gives 8.00.
                            if (dPerc > 0)
                            {
                                dVlrDesc = dPMC - ((dPMC * dPerc) / 100);
                            }
                            else
                            {
                                if (dVlrDesc > 0)
                                {
                                    dVlrDesc = dPMC - dVlrDesc;
                                }
                            }
                        }
                    }
                    // Sets the starting best price, truncated to the company's configured value
                    // decimals, which the promotions below may lower.
                    dVlrFinal = Publicas.objAUX.Trunca(dVlrDesc, Almevik.ProPublicas.iCasasVlr);
                    //***** PROMOCAO *****
                    frmMain._Display("Buscar Preco do Produto (Promocao)");
                    Sql = "select prmc.dta_fimval, prmp.* " +
                    " from tb_promocao prmc left outer join tb_promo_produto prmp " +
                    " on prmc.Cod_promocao = prmp.cod_promocao " +
                    " where prmc.status_promocao = 'A' " +
                    " and prmc.flag_identifica = 'S' " +
                    " and isnull(prmc.flag_ecommerce, '') != 'S' " +
                    " and cod_produto = '" + sChave + "'";
                    // Each promotion row whose end date has not passed the billing date is priced
                    // as a percentage off PMC and rounded to 2 decimals.
                    Tab = null;
                    oComando.CommandText = Sql;
                    if (Gss.GenericReadSql(ref Tab, oComando, "Promocao", ref Exc))
                    {
                        foreach (DataRow linha in Tab.Rows)
                        {
                            if ((DateTime)linha["dta_fimval"] >= frmMain.dDtFatat)
                            {
                                dPerc = (Decimal)linha["nro_desconto"];
                                dVlrDesc = dPMC - ((dPMC * dPerc) / 100);
                                dVlrDesc = Math.Round(dVlrDesc, 2);
                                // Keeps the lowest price, treating 0 as no price yet. A 20%
                                // promotion on 10.00 gives 8.00, which beats a stock price of
                                // 8.50.
                                if (dVlrDesc < dVlrFinal || dVlrFinal == 0)
                                    dVlrFinal = dVlrDesc;
                            }
                        }
                    }
                    dVlrDesc = dVlrFinal;
                }
            }
            catch (Exception)
            {
                // Any failure resets all outputs, so the caller reports the product as not found.
                sDsPrd = "";
                dPMC = 0;
                dVlrDesc = 0;
                dVlrFinal = 0;
            }
        }

        /// <summary>
        /// Returns 0 with the formatted buffer on success, and 1 with an error text in pBuf
        /// otherwise. The connection is closed on every path.
        /// </summary>
        public static int VlEANPrc(string sKey, ref string pBuf)
        {
            decimal dPMC, dPrco;
            string sDsPrd;
            int iRet = 1;
            try
            {
                pBuf = String.Empty;
                if (frmMain.Conectar(true, false))
                {
                    GenericCommand Cmd = new GenericCommand();
                    Cmd.Connection = GenericCommand.GenericConnection;
                    dPMC = 0;
                    dPrco = 0;
                    sDsPrd = string.Empty;
                    //***** BUSCA PRODUTO *****
                    BuscarPromocao(Cmd, sKey, ref sDsPrd, ref dPMC, ref dPrco);

                    if (!String.IsNullOrEmpty(sDsPrd))
                    {
                        // Builds the layout description|PMC|price|00000000|, with each amount
                        // stripped of comma and dot and zero-padded to 10 characters, so a
                        // formatted 12,34 becomes 0000001234.
                        pBuf = sDsPrd.Trim() +
                        '|' + Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(dPMC.ToString(), 2, true).Replace(",", "").Replace(".", ""),
                        10, '0') +
                        '|' + Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(dPrco.ToString(), 2, true).Replace(",", "").Replace(".", ""),
                        10, '0') +
                         '|' + "00000000" + '|';
                        iRet = 0;
                    }
                    else
                        pBuf = "Produto Nao Localizado";
                }
                else
                    pBuf = "Erro ao Conectar na Base de Dados";
            }
            catch (Exception exc)
            {
                pBuf = exc.Message;
            }
            //***** DESCONECTA BASE DE DADOS *****
            frmMain.Desconectar();
            return iRet;
        }
    }
}
