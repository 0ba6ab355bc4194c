/*
 * Builds the PostgreSQL statements used by clsConexaoNexus as plain strings, each with an optional
 * schema prefix. Two SELECTs read product and lot data from the welsarel tables under renamed
 * columns. Three statements keyed by pedido_id and data_inclusao let PutVendas check for, insert
 * or update a sale row in plataforma_pedidos. Row values in the sale statements are @-named
 * parameters that the caller binds on its shared command.
 */
namespace Nexus.Comandos
{
    class clsComandosNexus
    {
        /// <summary>
        /// Column list and placeholders match one for one; ultima_atualizacao comes from the
        /// server's now() instead of a parameter, so nine parameters must be bound.
        /// </summary>
        public static string InsertVenda(string sSchema)
        {
            string sSQL = "";

            sSQL += " insert \n";
            sSQL += "    into \n";
            // An empty schema leaves the table unqualified, while a schema such as "loja" yields
            // loja.plataforma_pedidos; every builder here applies the same rule.
            sSQL += "       " + (sSchema == string.Empty ? "" : (sSchema + ".")) + "plataforma_pedidos \n";
            sSQL += "          ( \n";
            sSQL += "             dados, \n";
            sSQL += "             data_inclusao, \n";
            sSQL += "             integracao_id, \n";
            sSQL += "             pedido_id, \n";
            sSQL += "             plataforma_id, \n";
            sSQL += "             plataforma_nome, \n";
            sSQL += "             status, \n";
            sSQL += "             chavenfe, \n";
            sSQL += "             xmlnfe, \n";
            sSQL += "             ultima_atualizacao \n";
            sSQL += "          ) \n";
            sSQL += "    values \n";
            sSQL += "          ( \n";
            sSQL += "             @dados, \n";
            sSQL += "             @data_inclusao, \n";
            sSQL += "             @integracao_id, \n";
            sSQL += "             @pedido_id, \n";
            sSQL += "             @plataforma_id, \n";
            sSQL += "             @plataforma_nome, \n";
            sSQL += "             @status, \n";
            sSQL += "             @chavenfe, \n";
            sSQL += "             @xmlnfe, \n";
            sSQL += "             now() \n";
            sSQL += "          ) \n";

            sSQL += " \n";

            return sSQL;
        }

        /// <summary>
        /// Returns one row per lot with its product barcode and inactive flag, ordered by product
        /// id so that lots of the same product come out together.
        /// </summary>
        public static string SelectLotes(string sSchema)
        {
            string sSQL = "";

            sSQL += " select \n";
            sSQL += "       pro.produto_codbarra as cod_produto, \n";
            sSQL += "       pro.inativo as status_produto, \n";
            // A missing lot quantity, number or due date falls back to 0 or an empty string, and
            // the due date is rendered as an eight-digit year-month-day string.
            sSQL += "       coalesce(lote.estoque, 0) as qta_lote, \n";
            sSQL += "       coalesce(lote.lote, '') as nro_lote, \n";
            sSQL += "       coalesce(to_char(lote.vencimento, 'yyyymmdd'), '') as dta_vencimento \n";
            sSQL += "    from \n";
            sSQL += "       " + (sSchema == string.Empty ? "" : (sSchema + ".")) + "welsarel_2_lotes lote \n";
            sSQL += "    left outer join \n";
            sSQL += "       " + (sSchema == string.Empty ? "" : (sSchema + ".")) + "welsarel_1_produtos pro on \n";
            sSQL += "          pro.id = lote.id_produto \n";
            sSQL += "    where \n";
            // Although the join is a left outer join, this filter drops every lot whose product
            // row is missing or has no barcode, because coalesce turns both cases into an empty
            // string.
            sSQL += "       coalesce(pro.produto_codbarra, '') <> '' \n";
            sSQL += "    order by \n";
            sSQL += "       lote.id_produto \n";

            sSQL += " \n";

            return sSQL;
        }

        /// <summary>
        /// Reads every product, renaming columns to the cod_, dsc_, qta_ and valor_ names that
        /// consumers read, ordered by the full description.
        /// </summary>
        public static string SelectProdutos(string sSchema)
        {
            string sSQL = "";

            sSQL += " select \n";
            sSQL += "       pro.id, \n";
            sSQL += "       pro.produto_descricao as dsc_tecnico, \n";
            sSQL += "       pro.produto_codbarra as cod_produto, \n";
            // Optional text columns become empty strings and the box quantity becomes 0; short
            // description, type, cost, sale price, stock and inactive flag are not coalesced, so a
            // NULL there reaches the DataTable as DBNull.
            sSQL += "       coalesce(pro.produto_codfabricante, '') as cod_fabricante_alternativo, \n";
            sSQL += "       coalesce(pro.produto_codauxiliar, '') as cod_alternativo, \n";
            sSQL += "       pro.produto_descrreduzida as dsc_produto, \n";
            sSQL += "       pro.produto_tipoproduto, \n";
            sSQL += "       coalesce(pro.produto_marca, '') as dsc_fantasia_fabricante, \n";
            sSQL += "       coalesce(pro.produto_grupo, '') as dsc_atributo_1, \n";
            sSQL += "       coalesce(pro.produto_subgrupo, '') as dsc_atributo_2, \n";
            sSQL += "       coalesce(pro.produto_categoria, '') as dsc_linha_produto, \n";
            sSQL += "       coalesce(pro.produto_pesomedidas, '') as cod_unidade, \n";
            sSQL += "       coalesce(pro.produto_unidade, '') as dsc_unidade, \n";
            sSQL += "       coalesce(pro.produto_qtde_caixa, 0) as qta_embalagem, \n";
            sSQL += "       pro.custo as valor_compra, \n";
            sSQL += "       pro.preco_venda as valor_venda, \n";
            sSQL += "       pro.estoque as qta_estoque, \n";
            sSQL += "       pro.inativo as status_produto\n";
            sSQL += "    from \n";
            sSQL += "       " + (sSchema == string.Empty ? "" : (sSchema + ".")) + "welsarel_1_produtos pro \n";
            sSQL += "    order by \n";
            sSQL += "       produto_descricao \n";
            sSQL += " \n";

            return sSQL;
        }

        /// <summary>
        /// Selects a constant 1 per matching row; PutVendas only checks whether any row came back.
        /// </summary>
        public static string SelectVendaIntegracaoExiste(string sSchema)
        {
            string sSQL = "";

            sSQL += " select \n";
            sSQL += "       1 \n";
            sSQL += "    from \n";
            sSQL += "       " + (sSchema == string.Empty ? "" : (sSchema + ".")) + "plataforma_pedidos \n";
            sSQL += "    where \n";
            sSQL += "       pedido_id = @pedido_id and \n";
            sSQL += "       data_inclusao = @data_inclusao \n";
            sSQL += " \n";

            return sSQL;
        }

        /// <summary>
        /// Rewrites the changing fields of an existing sale and refreshes ultima_atualizacao;
        /// pedido_id and data_inclusao only locate the row, and plataforma_id and plataforma_nome
        /// keep their inserted values.
        /// </summary>
        public static string UpdateVenda(string sSchema)
        {
            string sSQL = "";

            sSQL += " update \n";
            sSQL += "       " + (sSchema == string.Empty ? "" : (sSchema + ".")) + "plataforma_pedidos \n";
            sSQL += "    set \n";
            sSQL += "       dados = @dados, \n";
            sSQL += "       integracao_id = @integracao_id, \n";
            sSQL += "       status = @status, \n";
            sSQL += "       chavenfe = @chavenfe, \n";
            sSQL += "       xmlnfe = @xmlnfe, \n";
            sSQL += "       ultima_atualizacao = now() \n";
            sSQL += "    where \n";
            sSQL += "       pedido_id = @pedido_id and \n";
            sSQL += "       data_inclusao = @data_inclusao \n";

            sSQL += " \n";

            return sSQL;
        }

    }
}
