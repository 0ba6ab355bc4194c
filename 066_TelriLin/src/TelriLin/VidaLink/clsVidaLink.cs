/*
 * Looks up a product's name, shelf price and lowest discounted price for the code passed in, and
 * returns them as one pipe-separated line. VlEANPrc connects through frmMain.Conectar, calls
 * BuscarPromocao on the shared connection and disconnects afterwards whatever happened.
 * BuscarPromocao reads the product row for the current store and then the company row. From the
 * company row it stores ProPublicas.iCasasQtd, ProPublicas.iCasasVlr and frmMain.dDtFatat, then
 * compares the stock discount with every active promotion still valid on that billing date.
 */
using System;
using System.Windows.Forms;
using System.Data;

using Auxiliares;
using Almevik;

using Conexao;
using static Conexao.ADOSeven;

namespace TelriLin.VidaLink
{
    class clsVidaLink
    {
        /// <summary>
        /// The outputs are cleared first and again by the catch. Any exception, including a missing
        /// product row when Rows[0] is read, therefore returns an empty description, which the
        /// caller treats as not found.
        /// </summary>
        private static void BuscarPromocao(GenericCommand oComando, String sKey, ref String sDsPrd, ref decimal dPMC, ref decimal dVlrDesc)
        {
            GenericSql objGenericSql = null;
            DataTable objDataTable = null;
            DataTable objEmpresa = null;
            Data objData = null;

            Exception ex = null;

            decimal dPorcentoDesc = 0, dValorDesc = 0, dMaiorDesconto = 0;

            try
            {
                frmMain._Display("Buscar Preco do Produto");

                objGenericSql = new GenericSql();
                objDataTable = new DataTable();

                objEmpresa = new DataTable();
                objData = new Data();

                ex = new Exception();

                String sSql = String.Empty;
                sDsPrd = String.Empty;
                dPMC = 0; dVlrDesc = 0;
                sSql = "select b.dsc_produto, "
                        + " isnull(e.valor_venda, 0) as pmc, "
                        + " isnull(dta_validade, '') as dta_validade, "
                        + " isnull(e.porcento_desconto, 0) as porcento_desconto, "
                        + "isnull(e.valor_desconto_1, 0) as valor_desconto_1 "
                        + " from tb_produto_basico b "
                        + " left outer join tb_produto_estoque e on e.cod_produto = b.cod_produto "
                        + " where e.cod_loja = '" + (ProPublicas.sCodLoja ?? String.Empty).Replace("'", "''") + "' and b.cod_produto = '" + (sKey ?? String.Empty).Replace("'", "''") + "'";
                oComando.CommandText = sSql;
                if (objGenericSql.GenericReadSql(ref objDataTable, oComando, "Produtos", ref ex, true))
                {
                    oComando.CommandText = StringConexao.Empresas(ProPublicas.sCodLoja);
                    objGenericSql.GenericReadSql(ref objEmpresa, oComando, "Empresa", ref ex, true);
                }

                // Nothing is computed without the company row, and iCasasVlr and dDtFatat must be
                // loaded from it before the discount checks below.
                if (objEmpresa.Rows.Count > 0)
                {
                    ProPublicas.iCasasQtd = (Int32)objEmpresa.Rows[0]["IDE_CASAS_QUANTIDADE"];
                    ProPublicas.iCasasVlr = (Int32)objEmpresa.Rows[0]["IDE_CASAS_VALOR"];
                    frmMain.dDtFatat = (DateTime)objEmpresa.Rows[0]["DTA_FATURAMENTO"];
                    sDsPrd = objDataTable.Rows[0]["DSC_PRODUTO"].ToString();
                    dPMC = Publicas.objAUX.Trunca((decimal)objDataTable.Rows[0]["PMC"], 2);
                    // A stock discount counts only while its validity date is on or after the
                    // billing date, and a percentage takes precedence. PMC 20.00 with 10 percent
                    // gives 18.00; otherwise valor_desconto_1 3.00 gives 17.00.
                    if (objDataTable.Rows[0]["DTA_VALIDADE"].ToString() != String.Empty
                        && objData.DToDT((DateTime)objDataTable.Rows[0]["DTA_VALIDADE"]) >= frmMain.dDtFatat)
                    {
                        dPorcentoDesc = (Decimal)objDataTable.Rows[0]["PORCENTO_DESCONTO"];
                        dValorDesc = (Decimal)objDataTable.Rows[0]["VALOR_DESCONTO_1"];
                        if (dPorcentoDesc > 0)
                            dValorDesc = dPMC - ((dPMC * dPorcentoDesc) / 100);
                        else if (dValorDesc > 0)
                            dValorDesc = (dPMC - dValorDesc);
                    }
                    dMaiorDesconto = Publicas.objAUX.Trunca(dValorDesc, ProPublicas.iCasasVlr);

                    frmMain._Display("Buscar Preco do Produto (Promocao)");
                    
                    // isnull lets promotions with a null flag_ecommerce pass the != 'S' filter,
                    // since comparing NULL is never true in SQL.
                    sSql = "select prmc.dta_fimval, prmp.* "
                    + "from tb_promocao prmc left outer join tb_promo_produto prmp on prmc.Cod_promocao = prmp.cod_promocao "
                    + "where prmc.status_promocao = 'A' and prmc.flag_identifica = 'S' and isnull(prmc.flag_ecommerce, '') != 'S' and cod_produto = '" + (sKey ?? String.Empty).Replace("'", "''") + "'";
                    objDataTable = null;
                    oComando.CommandText = sSql;
                    if (objGenericSql.GenericReadSql(ref objDataTable, oComando, "Promocao", ref ex, true))
                    {
                        foreach (DataRow objASRow in objDataTable.Rows)
                        {
                            if ((DateTime)objASRow["dta_fimval"] >= frmMain.dDtFatat)
                            {
                                // Each valid promotion's percentage is applied to PMC and rounded
                                // to two places. The result becomes the candidate when it is lower
                                // or when the candidate is still 0. With a candidate of 18.00, a
                                // 15% promotion on 20.00 gives 17.00 and replaces it.
                                dPorcentoDesc = (decimal)objASRow["nro_desconto"];

                                dValorDesc = dPMC - ((dPMC * dPorcentoDesc) / 100);
                                dValorDesc = Math.Round(dValorDesc, 2);

                                if (dValorDesc < dMaiorDesconto || dMaiorDesconto == 0)
                                    dMaiorDesconto = dValorDesc;
                            }
                        }
                    }

                    dVlrDesc = dMaiorDesconto;
                }
            }
            catch (Exception) { sDsPrd = String.Empty; dPMC = 0; dVlrDesc = 0; dMaiorDesconto = 0; }
        }
        
        /// <summary>
        /// Returns 0 with pBuf as name|full price|promo price| when the product is found, each
        /// price as 10 zero-padded digits with separators removed; if FormatDec gives "18,00" the
        /// field is 0000001800. Otherwise it returns 1 with a status message or the exception text.
        /// </summary>
        public static int VlEANPrc(String sKey, ref String pBuf)
        {
            decimal dPrecoCheio, dPrecoPromociona;
            String pNmProd;
            Int32 iRetorno = 1;

            try
            {
                pBuf = String.Empty;
                
                if (frmMain.Conectar(true, false, false))
                {
                    GenericCommand oComando = new GenericCommand();
                    oComando.Connection = GenericCommand.GenericConnection;

                    dPrecoCheio = 0;
                    dPrecoPromociona = 0;
                    pNmProd = String.Empty;

                    BuscarPromocao(oComando, sKey, ref pNmProd, ref dPrecoCheio, ref dPrecoPromociona);

                    if (!String.IsNullOrEmpty(pNmProd))
                    {
                        pBuf = pNmProd.Trim() + "|" + Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(dPrecoCheio.ToString(), 2, true).Replace(",", "").Replace(".", ""), 10, '0')
                        + "|" + Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(dPrecoPromociona.ToString(), 2, true).Replace(",", "").Replace(".", ""), 10, '0') + "|";
                        iRetorno = 0;
                    }
                    else
                    {
                        pBuf = "Produto Nao Localizado";
                    }
                }
                else
                {
                    pBuf = "Erro ao Conectar na Base de Dados";
                }
            }
            catch (Exception ex)
            {
                pBuf = ex.Message;
            }

            // Runs on every path, also after a failed connection or an exception.
            frmMain.Desconectar();

            return iRetorno;
        }
    }
}
