/*
 * Builds T-SQL text for billing: open receivable titles and their clients, the store's company and
 * bank-account data, and updates to title status and boleto/remittance flags. Every method returns
 * a string and nothing here runs it. Text values are passed through Escapar, or ListaIn for IN
 * lists, before being placed inside quoted literals. Decimals are converted to dot-separated
 * numeric literals. The instance query builders share one StringBuilder that each clears first,
 * while the static builders concatenate strings on their own.
 */
using System.Text;
using Almevik;

namespace Clientes_Cobranca
{
    /// <summary>
    /// Each public method returns a complete statement, so the caller can run the result
    /// immediately. The instance methods depend on the store code held in ProPublicas.sCodLoja.
    /// </summary>
    class CommandCobranca
    {
        /// <summary>
        /// Shared by SelectCliente, SelectTitulo and selectEmpresa, and cleared at the start of
        /// each. The returned ToString result is a separate string, so a later call does not change
        /// an earlier result. Two calls running at the same time on one instance would interleave
        /// their text.
        /// </summary>
        StringBuilder ComandoSQL = new StringBuilder();
        /// <summary>
        /// Used only in SelectCliente, to decide whether the search text is treated as a client
        /// code or as a name prefix.
        /// </summary>
        Auxiliares.Auxiliar oAux = new Auxiliares.Auxiliar();

        /// <summary> 
        /// Duplica as aspas simples para que o valor possa ser usado dentro de um literal SQL
        /// </summary> 
        private static string Escapar(string sValor)
        {
            // A null value comes back as null. C# concatenation then treats it as empty, so the
            // literal becomes ''. Example: O'Brien becomes O''Brien.
            return sValor == null ? sValor : sValor.Replace("'", "''");
        }

        /// <summary> 
        /// Monta a lista de códigos separados por vírgula como literais SQL para uso em uma cláusula IN
        /// </summary> 
        private static string ListaIn(string sLista)
        {
            StringBuilder sbLista = new StringBuilder();
            // Expects a non-null list. Each comma-separated piece becomes one quoted literal.
            // Commas inside quotes are not treated specially, so an item can never contain a
            // comma.
            foreach (string sParte in sLista.Split(','))
            {
                string sItem = sParte.Trim();
                // Accepts items that already arrive quoted. The outer quotes are removed and
                // doubled quotes are undone, so Escapar does not double them a second time.
                if (sItem.Length >= 2 && sItem.StartsWith("'") && sItem.EndsWith("'"))
                {
                    // Example: '10' becomes 10, and 'D''Avila' becomes D'Avila.
                    sItem = sItem.Substring(1, sItem.Length - 2).Replace("''", "'");
                }
                if (sbLista.Length > 0)
                {
                    sbLista.Append(", ");
                }
                // Example: the input "'10', 20,,30" produces '10', '20', '', '30'. An empty piece
                // still yields an empty literal.
                sbLista.Append("'").Append(Escapar(sItem)).Append("'");
            }
            return sbLista.ToString();
        }

        /// <summary> 
        /// select para pegar os titulos de um determinado cliente
        /// </summary> 
        public string SelectCliente(string sCliente)
        {
            ComandoSQL.Clear();
            // DISTINCT keeps one row per client even when the join matches several titles.
            ComandoSQL.AppendLine("SELECT distinct ");
            ComandoSQL.AppendLine("   cli.COD_CLIENTE AS cod_cliente, ");
            ComandoSQL.AppendLine("   cli.RAZAO_SOCIAL AS razao_social, ");
            ComandoSQL.AppendLine("   cli.CNPJ_CPF AS cnpj_cpf, ");
            ComandoSQL.AppendLine("   cli.NRO_FONE AS nro_fone, ");
            ComandoSQL.AppendLine("   cli.COD_TIPO_CLIENTE, ");
            ComandoSQL.AppendLine("   cli.DTA_VENCIMENTO ");
            ComandoSQL.AppendLine("FROM TB_CLIENTE cli with(READPAST) ");
            ComandoSQL.AppendLine("JOIN TB_TITULO_FINANCEIRO fin with(READPAST) ON ");
            ComandoSQL.AppendLine("   fin.COD_RELACIONADO = cli.COD_CLIENTE ");
            ComandoSQL.AppendLine("where ");
            // These filters select client titles ('C') that are open ('A'), in state 'T', with
            // flg_cta 'R', for the current store. SelectTitulo repeats the same filters.
            ComandoSQL.AppendLine("   fin.FLG_TITULO_FINANCEIRO = 'C' and ");
            ComandoSQL.AppendLine("   fin.STS_TITULO_FINANCEIRO = 'A' and ");
            ComandoSQL.AppendLine("   fin.cod_estado_titulo in ('T') and ");
            ComandoSQL.AppendLine("   flg_cta = 'R' and ");
            ComandoSQL.AppendLine("   fin.cod_loja = '" + Escapar(ProPublicas.sCodLoja) + "' ");
            // An empty string leaves out the client filter, so the query lists every client of the
            // store that has such titles.
            if (sCliente != string.Empty)
            {
                // When TestNumeroInt64 accepts the text, the filter is an exact client-code match.
                // Any other text becomes a name-prefix search. Example: 123 matches code '123',
                // while ABC becomes LIKE 'ABC%'.
                if (oAux.TestNumeroInt64(sCliente))
                {
                    ComandoSQL.AppendLine("and cli.COD_CLIENTE = '" + Escapar(sCliente) + "' ");
                }
                else
                {
                    ComandoSQL.AppendLine("and cli.RAZAO_SOCIAL LIKE '" + Escapar(sCliente) + "%' ");
                }
            }
            ComandoSQL.AppendLine("ORDER BY cli.RAZAO_SOCIAL ");
            ComandoSQL.AppendLine(" ");

            return ComandoSQL.ToString();
        }

        /// <summary> 
        /// Select para pegar os dados que aparecerão no boleto
        /// </summary> 
        public string SelectTitulo(string sCodigo)
        {
            ComandoSQL.Clear();
            ComandoSQL.AppendLine("SELECT COD_CLIENTE AS CODIGO,");
            ComandoSQL.AppendLine("   TB_TITULO_FINANCEIRO.COD_LOJA AS loja,");
            ComandoSQL.AppendLine("   NRO_TITULO_FINANCEIRO AS titulo,");
            // Shows the amount paid when there is one. Otherwise it falls back to the title value.
            // Example: VLR_PAGAMENTO null or 0 with VLR_TITULO 150 gives 150, and VLR_PAGAMENTO
            // 140 gives 140.
            ComandoSQL.AppendLine("   (case when isnull(VLR_PAGAMENTO, 0) = 0");
            ComandoSQL.AppendLine("      then");
            ComandoSQL.AppendLine("         VLR_TITULO");
            ComandoSQL.AppendLine("      else");
            ComandoSQL.AppendLine("         VLR_PAGAMENTO");
            ComandoSQL.AppendLine("   end) as vlr_pagamento,");
            ComandoSQL.AppendLine("   VLR_TITULO AS vlr_titulo,");
            ComandoSQL.AppendLine("   VLR_JUROS AS JUROS,");
            ComandoSQL.AppendLine("   VLR_DESCONTO AS DESCONTO,");
            ComandoSQL.AppendLine("   NRO_PARCELA_ATUAL AS NRO_PARATU,");
            ComandoSQL.AppendLine("   TB_TITULO_FINANCEIRO.DTA_VENCIMENTO AS vencimento,");
            ComandoSQL.AppendLine("   DTA_TITULO_FINANCEIRO AS EMISSAO,");
            ComandoSQL.AppendLine("   CNPJ_CPF,");
            ComandoSQL.AppendLine("   NRO_FONE AS TELEFONE,");
            ComandoSQL.AppendLine("   RAZAO_SOCIAL AS nome,");
            ComandoSQL.AppendLine("   COD_TIPO_CLIENTE AS TIPO,");
            ComandoSQL.AppendLine("   isnull(NOME_LOGRADOURO, '') as endereco, ");
            ComandoSQL.AppendLine("   isnull(nro_imovel, '') as nro_imovel, ");
            ComandoSQL.AppendLine("   isnull(BAIRRO, '') as BAIRRO,");
            ComandoSQL.AppendLine("   isnull(NRO_CEP, '') AS CEP,");
            ComandoSQL.AppendLine("   isnull(MUNICIPIO, '') AS CIDADE,");
            ComandoSQL.AppendLine("   isnull(UF, '') AS ESTADO,");
            ComandoSQL.AppendLine(" ISNULL(TB_CLIENTE.JUROS_DIA,0) AS JUROS_DIA, ");
            // Converts the remittance flag into a label: E becomes GERADO, R becomes REGISTRADO, N
            // becomes REJEITADO, and anything else, including null, becomes an empty string.
            ComandoSQL.AppendLine(" CASE WHEN ISNULL(TB_TITULO_FINANCEIRO.FLG_REMESSA,'') = 'E' THEN 'GERADO' WHEN ISNULL(TB_TITULO_FINANCEIRO.FLG_REMESSA,'') = 'R' THEN 'REGISTRADO' WHEN ISNULL(TB_TITULO_FINANCEIRO.FLG_REMESSA,'') = 'N' THEN 'REJEITADO' ELSE '' END AS REMESSA, ");
            // Only FLG_BOLETO 'S' is shown as GERADO. Any other value displays as empty.
            ComandoSQL.AppendLine(" CASE WHEN ISNULL(TB_TITULO_FINANCEIRO.FLG_BOLETO,'') = 'S' THEN 'GERADO' ELSE '' END AS BOLETO");
            ComandoSQL.AppendLine("FROM TB_CLIENTE with(READPAST) ");
            ComandoSQL.AppendLine("LEFT JOIN TB_TITULO_FINANCEIRO with(READPAST) ON ");
            ComandoSQL.AppendLine("   COD_RELACIONADO = TB_CLIENTE.COD_CLIENTE");
            ComandoSQL.AppendLine("WHERE");
            ComandoSQL.AppendLine("   FLG_TITULO_FINANCEIRO = 'C' and ");
            ComandoSQL.AppendLine("   STS_TITULO_FINANCEIRO = 'A' and ");
            ComandoSQL.AppendLine("   cod_estado_titulo in ('T') and ");
            ComandoSQL.AppendLine("   flg_cta = 'R' and ");
            ComandoSQL.AppendLine("   TB_TITULO_FINANCEIRO.cod_loja = '" + Escapar(ProPublicas.sCodLoja) + "' ");
            if (sCodigo != string.Empty)
            {
                // sCodigo is a comma-separated list of client codes, either quoted or plain, and
                // ListaIn normalizes it. An empty string returns every client of the store.
                ComandoSQL.AppendLine(" AND TB_CLIENTE.COD_CLIENTE in (" + ListaIn(sCodigo) + ") ");
            }

            return ComandoSQL.ToString();
        }


        /// <summary> 
        /// Select para pegar os dados da empresa associada para vendas, para trazer as informações que serão apresentadas no boleto
        /// </summary> 
        public string selectEmpresa(ref string sCodLoja)
        {
            ComandoSQL.Clear();
            ComandoSQL.AppendLine("SELECT	DSC_RAZAO_SOCIAL,");
            ComandoSQL.AppendLine("         DTA_FATURAMENTO,");
            ComandoSQL.AppendLine("         NRO_CNPJ");
            ComandoSQL.AppendLine("FROM	TB_EMPRESAS");
            // Filters by the store code passed in, not by ProPublicas.sCodLoja. The method reads
            // sCodLoja but never assigns it.
            ComandoSQL.AppendLine("WHERE   COD_LOJA  = '" + Escapar(sCodLoja) + "'");


            return ComandoSQL.ToString();
        }


        /// <summary> 
        /// Pega as informações sobre a conta do banco específico para cada loja
        /// </summary> 
        public string SelectBancoConta(string sCodLoja)
        {
            // Returns one row for each bank-data record of the store. The join requires the bank
            // and the data record to have the same type and status. Combined with the WHERE
            // clause, this keeps only type 'B' records with status 'A' whose bank has a non-empty
            // description.
            return "" +
                " select \n" +
                "       bco.cod_banco, \n" +
                "       bco.dsc_banco, \n" +
                "       bco.nro_dias, \n" +
                "       bcod.ide_dados_banco, \n" +
                "       bcod.nro_agencia, \n" +
                "       bcod.dig_agencia, \n" +
                "       bcod.nro_conta, \n" +
                "       bcod.dig_conta, \n" +
                "       bcod.nro_modalidade, \n" +
                "       bcod.nro_carteira, \n" +
                "       bcod.nro_dias as nro_dias_conta, \n" +
                "       bcod.uf \n" +
                "    from \n" +
                "       tb_banco bco with(READPAST) \n" +
                "    join tb_dados_banco bcod with(READPAST) on \n" +
                "       bcod.cod_banco = bco.cod_banco and \n" +
                "       bcod.flg_tipo = bco.flg_tipo and \n" +
                "       bcod.sts_dados = bco.sts_banco \n" +
                "    where \n" +
                "       bco.sts_banco = 'A' and \n" +
                "       bco.flg_tipo = 'B' and \n" +
                "       isnull(bco.dsc_banco, '') <> '' and \n" +
                "       bcod.flg_tipo = 'B' and \n" +
                "       bcod.cod_loja = '" + Escapar(sCodLoja) + "' \n" +
                " \n"
                ;
        }

        /// <summary> 
        /// Uso não definido
        /// </summary> 
        public static string SelectBancoConta2(string sCodLoja)
        {
            // The same statement as SelectBancoConta, but static, so it can be built without an
            // instance or its shared StringBuilder.
            return "" +
                " select \n" +
                "       bco.cod_banco, \n" +
                "       bco.dsc_banco, \n" +
                "       bco.nro_dias, \n" +
                "       bcod.ide_dados_banco, \n" +
                "       bcod.nro_agencia, \n" +
                "       bcod.dig_agencia, \n" +
                "       bcod.nro_conta, \n" +
                "       bcod.dig_conta, \n" +
                "       bcod.nro_modalidade, \n" +
                "       bcod.nro_carteira, \n" +
                "       bcod.nro_dias as nro_dias_conta, \n" +
                "       bcod.uf \n" +
                "    from \n" +
                "       tb_banco bco with(READPAST) \n" +
                "    join tb_dados_banco bcod with(READPAST) on \n" +
                "       bcod.cod_banco = bco.cod_banco and \n" +
                "       bcod.flg_tipo = bco.flg_tipo and \n" +
                "       bcod.sts_dados = bco.sts_banco \n" +
                "    where \n" +
                "       bco.sts_banco = 'A' and \n" +
                "       bco.flg_tipo = 'B' and \n" +
                "       isnull(bco.dsc_banco, '') <> '' and \n" +
                "       bcod.flg_tipo = 'B' and \n" +
                "       bcod.cod_loja = '" + Escapar(sCodLoja) + "' \n" +
                " \n"
                ;
        }

        /// <summary> 
        /// Atualiza o estado do titulo e acrescenta informações na observação
        /// </summary> 
        public static string UpdateTitulo(string sNroTit, string sDtVenc, decimal dVlrTit, decimal dVlrPagto, string sDtPagto)
        {
            string sql = "";

            // The EXISTS test and the UPDATE use the same four keys: client title number, due date
            // as text, open status and exact title value. The update therefore runs only when an
            // open title matches all four.
            sql = " IF EXISTS (" +
                "SELECT NRO_TITULO_FINANCEIRO " +
                "FROM TB_TITULO_FINANCEIRO WHERE " +
                " FLG_TITULO_FINANCEIRO = 'C' AND " +
                " NRO_TITULO_FINANCEIRO = '" + Escapar(sNroTit) + "' AND " +
                " DTA_VENCIMENTO = '" + Escapar(sDtVenc) + "' AND " +
                " STS_TITULO_FINANCEIRO = 'A' AND " +
                " VLR_TITULO = " + dVlrTit.ToString().Replace(",", ".") +
                ") \n" +
                " BEGIN \n";
            sql += " UPDATE TB_TITULO_FINANCEIRO SET \n" +
                " VLR_PAGAMENTO = " + dVlrPagto.ToString().Replace(",", ".") + ", \n" +
                " DTA_PAGAMENTO = '" + Escapar(sDtPagto) + "', \n " +
                " DSC_OBSERVACAO = CONVERT(VARCHAR(MAX),ISNULL(DSC_OBSERVACAO,'')) + " +
                "'QUITADO POR REMESSA ' + CONVERT(VARCHAR,GETDATE(),103) + ' ' + CONVERT(VARCHAR,GETDATE(),108), \n" +
                " STS_TITULO_FINANCEIRO = 'Q' \n " +
                " WHERE " +
                " FLG_TITULO_FINANCEIRO = 'C' AND " +
                " NRO_TITULO_FINANCEIRO = '" + Escapar(sNroTit) + "' AND " +
                " DTA_VENCIMENTO = '" + Escapar(sDtVenc) + "' AND " +
                " STS_TITULO_FINANCEIRO = 'A' AND " +
                " VLR_TITULO = " + dVlrTit.ToString().Replace(",", ".") + " \n";
            sql += " END \n";

            return sql;
        }

        /// <summary> 
        /// Atualiza o estado do titulo para boleto gerado * Atualiza estado do tiulo para remessa
        /// </summary> 
        public static string UpdateTituloBolRem(string sNroTit, string sDtVenc, decimal dVlrTit, string sRemessa, string sBoleto)
        {
            string sql = "";

            sql = " IF EXISTS (" +
                "SELECT NRO_TITULO_FINANCEIRO " +
                "FROM TB_TITULO_FINANCEIRO WHERE " +
                " FLG_TITULO_FINANCEIRO = 'C' AND " +
                " NRO_TITULO_FINANCEIRO = '" + Escapar(sNroTit) + "' AND " +
                " DTA_VENCIMENTO = '" + Escapar(sDtVenc) + "' AND " +
                " STS_TITULO_FINANCEIRO = 'A' AND " +
                " VLR_TITULO = " + dVlrTit.ToString().Replace(",", ".") +
                ") \n" +
                " BEGIN \n";

            sql += " UPDATE TB_TITULO_FINANCEIRO SET \n";
            // An empty string means "leave this flag alone". A null is not empty, so it is escaped
            // and written as ''.
            if (sRemessa != string.Empty)
            {
                sql += " FLG_REMESSA = '" + Escapar(sRemessa) + "' \n ";
            }
            if (sBoleto != string.Empty)
            {
                // The comma is added only when FLG_REMESSA was already written. Example: with both
                // values set, the SET list becomes FLG_REMESSA = 'R' , FLG_BOLETO = 'S'.
                sql += (sRemessa != string.Empty ? " , " : "") + " FLG_BOLETO = '" + Escapar(sBoleto) + "' \n ";
            }
            else if (sRemessa == string.Empty)
            {
                // When both values are empty, this self-assignment keeps the SET clause valid and
                // leaves the row's values unchanged.
                sql += " FLG_BOLETO = FLG_BOLETO \n ";
            }
            sql += " WHERE " +
                " FLG_TITULO_FINANCEIRO = 'C' AND " +
                " NRO_TITULO_FINANCEIRO = '" + Escapar(sNroTit) + "' AND " +
                " DTA_VENCIMENTO = '" + Escapar(sDtVenc) + "' AND " +
                " STS_TITULO_FINANCEIRO = 'A' AND " +
                " VLR_TITULO = " + dVlrTit.ToString().Replace(",", ".") + " \n";
            sql += " END \n";

            return sql;

        }

        /// <summary> 
        /// resgata as informações de transações de boleto do banco
        /// Retorno do Select: 
        /// COD_LOJA 
        /// COD_RELACIONADO 
        /// NRO_TITULO_FINANCEIRO 
        /// DTA_TITULO_FINANCEIRO 
        /// DTA_VENCIMENTO2
        /// DTA_VENCIMENTO  
        /// VLR_TITULO 
        /// </summary> 
        public static string SelectTitBol()
        {
            // Lists the open client titles of every store, with no store filter. DTA_VENCIMENTO2
            // is the due date as yyyymmdd text (style 112), for example 20240131. A null
            // VLR_TITULO is returned as 0.00.
            return " SELECT \n" +
                " COD_LOJA, \n" +
                " COD_RELACIONADO, \n" +
                " NRO_TITULO_FINANCEIRO, \n" +
                " DTA_TITULO_FINANCEIRO, \n" +
                " CONVERT(VARCHAR,DTA_VENCIMENTO,112) AS DTA_VENCIMENTO2, \n" +
                " DTA_VENCIMENTO, \n" +
                " ISNULL(VLR_TITULO,0.00) AS VLR_TITULO \n" +
                " FROM TB_TITULO_FINANCEIRO \n" +
                " WHERE \n" +
                " FLG_TITULO_FINANCEIRO = 'C' AND \n" +
                " STS_TITULO_FINANCEIRO = 'A' \n";
        }
    }
}
