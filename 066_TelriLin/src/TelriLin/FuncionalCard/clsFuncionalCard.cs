/*
 * Looks up a product's name, shelf price and lowest discounted price for the code passed in, and
 * hands them back as text. VlEANPrc opens the connection through frmMain.Conectar and works out
 * the price file path. It then calls BuscarPromocao, writes a fixed-width record to that file and
 * returns a pipe-separated line in pBuf. BuscarPromocao reads the product row, then the store's
 * company row, and from that row sets the shared ProPublicas.iCasasQtd, ProPublicas.iCasasVlr and
 * frmMain.dDtFatat before comparing the stock discount with active promotions. _Old_BuscarPromocao
 * runs the same two reads but takes each promotion's own final price instead of a percentage.
 */
using System;
using System.Windows.Forms;
using System.Data;

using Auxiliares;
using Almevik;

using Conexao;
using static Conexao.ADOSeven;

namespace TelriLin.FuncionalCard
{
    /// <summary>
    /// Holds only static helpers. Between calls, the only state kept is what the price lookups
    /// write into ProPublicas and frmMain.
    /// </summary>
    class clsFuncionalCard
    {
        /// <summary>
        /// Fills the description, the PMC truncated to two places and a discounted price. The
        /// discounted price starts from the stock row's discount and is lowered by any promotion
        /// whose end date is on or after the billing date and whose vlr_final, truncated to two
        /// places, is smaller. Any exception clears all three outputs.
        /// </summary>
        private static void _Old_BuscarPromocao(GenericCommand oComando, String sKey, ref String sDsPrd, ref decimal dPMC, ref decimal dVlrDesc)
        {
            GenericSql objGenericSql = null;
            DataTable objDataTable = null;
            DataTable objEmpresa = null;
            Data objData = null;

            Exception ex = null;

            decimal dPorcentoDesc = 0, dValorDesc = 0;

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
                // The e.cod_loja condition in the where clause drops rows without a stock entry,
                // so only products stocked in the current store come back. Quotes in the store and
                // product codes are doubled before they go into the text.
                sSql = "select b.dsc_produto, "
                        + " isnull(e.valor_venda, 0) as pmc, "
                        + " isnull(dta_validade, '') as dta_validade, "
                        + " isnull(e.porcento_desconto, 0) as porcento_desconto, "
                        + "isnull(e.valor_desconto_1, 0) as valor_desconto_1 "
                        + " from tb_produto_basico b "
                        + " left outer join tb_produto_estoque e on e.cod_produto = b.cod_produto "
                        + " where e.cod_loja = '" + (ProPublicas.sCodLoja ?? String.Empty).Replace("'", "''") + "' and b.cod_produto = '" + (sKey ?? String.Empty).Replace("'", "''") + "'";
                oComando.CommandText = sSql;
                // Company settings are read only when the product read reports success. Otherwise
                // objEmpresa stays empty, the whole calculation below is skipped and the outputs
                // stay cleared.
                if (objGenericSql.GenericReadSql(ref objDataTable, oComando, "Produtos", ref ex, true))
                {
                    oComando.CommandText = StringConexao.Empresas(ProPublicas.sCodLoja);
                    objGenericSql.GenericReadSql(ref objEmpresa, oComando, "Empresa", ref ex, true);
                }

                // If the company row exists but the product query returned no row, Rows[0] below
                // throws and the catch clears the outputs, so the caller treats the product as not
                // found.
                if (objEmpresa.Rows.Count > 0)
                {
                    ProPublicas.iCasasQtd = (Int32)objEmpresa.Rows[0]["IDE_CASAS_QUANTIDADE"];
                    ProPublicas.iCasasVlr = (Int32)objEmpresa.Rows[0]["IDE_CASAS_VALOR"];
                    frmMain.dDtFatat = (DateTime)objEmpresa.Rows[0]["DTA_FATURAMENTO"];
                    sDsPrd = objDataTable.Rows[0]["DSC_PRODUTO"].ToString();
                    dPMC = Publicas.objAUX.Trunca((decimal)objDataTable.Rows[0]["PMC"], 2);
                    // A stock discount applies only while its validity date is on or after the
                    // billing date, and a percentage wins over a fixed value. With PMC 10.00 and
                    // porcento_desconto 15 the price becomes 10.00 - 1.50 = 8.50. With no
                    // percentage and valor_desconto_1 2.00 it becomes 8.00.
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
                    // The number of decimals comes from IDE_CASAS_VALOR in the company row read
                    // just above, so that row must be loaded first.
                    dVlrDesc = Publicas.objAUX.Trunca(dValorDesc, ProPublicas.iCasasVlr);

                    frmMain._Display("Buscar Preco do Produto (Promocao)");

                    sSql = "select prmc.dta_fimval, prmp.* "
                    + "from tb_promocao prmc left outer join tb_promo_produto prmp on prmc.Cod_promocao = prmp.cod_promocao "
                    + "where prmc.status_promocao = 'A' and prmc.flag_identifica = 'S' and prmc.flag_ecommerce != 'S' and cod_produto = '" + (sKey ?? String.Empty).Replace("'", "''") + "'";
                    objDataTable = null;
                    oComando.CommandText = sSql;
                    if (objGenericSql.GenericReadSql(ref objDataTable, oComando, "Promocao", ref ex, true))
                    {
                        foreach (DataRow objASRow in objDataTable.Rows)
                        {
                            // Promotions whose end date is before the billing date are ignored.
                            // Among the rest, the smallest truncated vlr_final below the current
                            // value wins.
                            if ((DateTime)objASRow["dta_fimval"] >= frmMain.dDtFatat)
                            {
                                dValorDesc = (decimal)objASRow["vlr_final"];
                                dValorDesc = Publicas.objAUX.Trunca(dValorDesc, 2);
                                if (dValorDesc < dVlrDesc)
                                    dVlrDesc = dValorDesc;
                            }
                        }
                    }
                }
            }
            catch (Exception) { sDsPrd = String.Empty; dPMC = 0; dVlrDesc = 0; }
        }
        /// <summary>
        /// Returns the description, the PMC truncated to two places and the lowest price among the
        /// stock discount and every valid promotion percentage. The lowest price is kept in a local
        /// and copied to dVlrDesc only at the end. Any exception clears all outputs.
        /// </summary>
        private static void BuscarPromocao(GenericCommand oComando, String sKey, ref String sDsPrd, ref decimal dPMC, ref decimal dVlrDesc)
        {
            GenericSql objGenericSql = null;
            DataTable objDataTable = null;
            DataTable objEmpresa = null;
            Data objData = null;

            Exception ex = null;

            // dMaiorDesconto holds the lowest discounted price seen so far; 0 means no candidate
            // yet.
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

                if (objEmpresa.Rows.Count > 0)
                {
                    ProPublicas.iCasasQtd = (Int32)objEmpresa.Rows[0]["IDE_CASAS_QUANTIDADE"];
                    ProPublicas.iCasasVlr = (Int32)objEmpresa.Rows[0]["IDE_CASAS_VALOR"];
                    frmMain.dDtFatat = (DateTime)objEmpresa.Rows[0]["DTA_FATURAMENTO"];
                    sDsPrd = objDataTable.Rows[0]["DSC_PRODUTO"].ToString();
                    dPMC = Publicas.objAUX.Trunca((decimal)objDataTable.Rows[0]["PMC"], 2);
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
                    // The stock-discounted price becomes the first candidate, truncated to the
                    // company's IDE_CASAS_VALOR decimals. It is 0 when no valid stock discount
                    // exists.
                    dMaiorDesconto = Publicas.objAUX.Trunca(dValorDesc, ProPublicas.iCasasVlr);

                    frmMain._Display("Buscar Preco do Produto (Promocao)");

                    // isnull turns a null flag_ecommerce into an empty string so such promotions
                    // pass the != 'S' test, because a comparison with NULL is never true in SQL.
                    // Only promotions with status 'A' and flag_identifica 'S' are read.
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
                                // nro_desconto is a percentage applied to PMC, and the result is
                                // rounded rather than truncated to two places. A row replaces the
                                // candidate when it is lower or when there is no candidate yet.
                                // With PMC 10.00 and a stock price of 8.50, a 20% promotion gives
                                // 8.00 and replaces it, while a 10% one gives 9.00 and does not.
                                dPorcentoDesc = (decimal)objASRow["nro_desconto"];

                                dValorDesc = dPMC - ((dPMC * dPorcentoDesc) / 100);
                                dValorDesc = Math.Round(dValorDesc, 2);

                                if(dValorDesc < dMaiorDesconto || dMaiorDesconto == 0)
                                    dMaiorDesconto = dValorDesc;
                            }
                        }
                    }

                    // With no valid promotion, the caller receives the stock-discounted price, or
                    // 0 when there is none.
                    dVlrDesc = dMaiorDesconto;
                }
            }
            catch (Exception) { sDsPrd = String.Empty; dPMC = 0; dVlrDesc = 0; dMaiorDesconto = 0; }
        }
        
        /// <summary>
        /// Returns 0 only when a product description was found and both the file and pBuf were
        /// written. Otherwise it returns 1, with pBuf holding a status message or the exception
        /// text. Desconectar runs after every path, including a failed connection.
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
                    
                    String sDir, sFile;

                    // The default file is c:\EllaNor\LSTPP_ plus the trimmed PBM code plus .TXT,
                    // for example LSTPP_N.TXT for code N. sFile is passed by reference to VarIni
                    // with section "Funcional Card" and key "Arquivo de Preco", so the path used
                    // afterwards is whatever that call leaves in it.
                    sDir = @"c:\EllaNor\";
                    sFile = System.IO.Path.Combine(sDir, @"LSTPP_" + frmMain.sCdPBM.Trim() + ".TXT");

                    // The shared 7Shop.ini in the Windows folder, as the other PBM callers name it.
                    if (String.IsNullOrEmpty(Publicas.sINISHP))
                    {
                        String sSysDir = String.Empty;
                        Publicas.objAUX.GetWindowsDir(ref Publicas.sINISHP, ref sSysDir);
                        Publicas.sINISHP = System.IO.Path.Combine(Publicas.sINISHP, "7Shop.ini");
                    }

                    Publicas.objINI.VarIni("Funcional Card", "Arquivo de Preco", ref sFile, Publicas.sINISHP, "RW");

                    // Creates the folder of the final path when it is missing so WriteAllText does
                    // not fail. A bare file name has an empty directory and is skipped.
                    sDir = System.IO.Path.GetDirectoryName(sFile);
                    if (!String.IsNullOrEmpty(sDir) && !System.IO.Directory.Exists(sDir))
                    {
                        System.IO.Directory.CreateDirectory(sDir);
                    }

                    dPrecoCheio = 0;
                    dPrecoPromociona = 0;
                    pNmProd = String.Empty;

                    // BuscarPromocao swallows its own errors, so a database error and an unknown
                    // product both end here with an empty description.
                    BuscarPromocao(oComando, sKey, ref pNmProd, ref dPrecoCheio, ref dPrecoPromociona);

                    if (!String.IsNullOrEmpty(pNmProd))
                    {                        
                        // Builds a 152-character record. It starts with frmMain.sKey, the key as
                        // given rather than the EAN mapped by TabelaVirtualEAN, right-aligned in
                        // 13 characters, followed by 115 spaces. Then come the promotional and the
                        // full price as 12 zero-padded digits with separators removed; if
                        // FormatDec gives "8,50" the field is 000000000850. WriteAllText replaces
                        // the whole file.
                        pBuf = frmMain.sKey.PadLeft(13) + new String(' ', 115) 
                            + Publicas.objAUX.FormatDec(dPrecoPromociona.ToString(), 2, true).Replace(",", "").Replace(".", "").Trim().PadLeft(12, '0')
                            + Publicas.objAUX.FormatDec(dPrecoCheio.ToString(), 2, true).Replace(",", "").Replace(".", "").Trim().PadLeft(12, '0');

                        System.IO.File.WriteAllText(sFile, pBuf);

                        // pBuf is rebuilt for the caller as name|full price|promo price|00000000|,
                        // each price as 10 zero-padded digits, for example 0000000850.
                        pBuf = pNmProd.Trim() + "|" + Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(dPrecoCheio.ToString(), 2, true).Replace(",", "").Replace(".", ""), 10, '0')
                        + "|" + Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(dPrecoPromociona.ToString(), 2, true).Replace(",", "").Replace(".", ""), 10, '0') + "|00000000|";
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

            frmMain.Desconectar();

            return iRetorno;
        }
    }
}
