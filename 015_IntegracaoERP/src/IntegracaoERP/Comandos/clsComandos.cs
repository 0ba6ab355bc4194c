/*
 * Builds SQL Server command texts as plain strings, one public static method per command, with no
 * fields or state shared between calls, so the methods can be called in any order. Each method
 * starts from an empty string, appends one line at a time ending in a newline, and returns the
 * text for a caller to run. Most values reach the SQL as named parameters such as @codloja, which
 * the caller must bind. SelectConfiguracaoERPParceiros and the optional end moment of the two
 * sales queries instead join their values into the text after passing them through
 * Publicas.objSTR.QuotedStr from Auxiliares. The write commands upsert with an if-not-exists test,
 * and the sales queries filter by status and sort by sale time.
 */
using Auxiliares;

namespace IntegracaoERP.Comandos
{
   /// <summary>
   /// Static holder of SQL builders that opens no connection and runs nothing itself, so the
   /// parameter names inside each text must match what the executing code adds.
   /// </summary>
   public static class clsComandos
   {
      public static string InsertConfiguracaoERPParceiros()
      {
         string sRetorno = "";
         // The existence test uses the same four columns as the update's where clause, so a second
         // call with the same key rewrites dsc_valor instead of adding a row. Changing the key set
         // means editing both places together.
         sRetorno = sRetorno + " if (not exists(select cod_loja from tb_configuracao where cod_loja = @codloja and dsc_secao = @dscsecao and dsc_chave = @dscchave and flg_tipo = @flgtipo )) \n";
         sRetorno = sRetorno + " begin \n";
         sRetorno = sRetorno + "    insert \n";
         sRetorno = sRetorno + "       into \n";
         sRetorno = sRetorno + "          tb_configuracao \n";
         sRetorno = sRetorno + "          ( \n";
         sRetorno = sRetorno + "             cod_loja, \n";
         sRetorno = sRetorno + "             dsc_secao, \n";
         sRetorno = sRetorno + "             dsc_chave, \n";
         sRetorno = sRetorno + "             flg_tipo, \n";
         sRetorno = sRetorno + "             dsc_valor, \n";
         sRetorno = sRetorno + "             cod_terminal, \n";
         sRetorno = sRetorno + "             cod_usuario_sistema, \n";
         sRetorno = sRetorno + "             dta_ult_alteracao \n";
         sRetorno = sRetorno + "          ) \n";
         sRetorno = sRetorno + "       values \n";
         sRetorno = sRetorno + "          ( \n";
         sRetorno = sRetorno + "             @codloja, \n";
         sRetorno = sRetorno + "             @dscsecao, \n";
         sRetorno = sRetorno + "             @dscchave, \n";
         sRetorno = sRetorno + "             @flgtipo, \n";
         sRetorno = sRetorno + "             @dscvalor, \n";
         sRetorno = sRetorno + "             @codterminal, \n";
         sRetorno = sRetorno + "             @codusuariosistema, \n";
         // dta_ult_alteracao comes from the database server's clock through getdate(), not from
         // the caller, in both the insert and the update branch.
         sRetorno = sRetorno + "             getdate() \n";
         sRetorno = sRetorno + "          ) \n";
         sRetorno = sRetorno + " end \n";
         sRetorno = sRetorno + " else \n";
         sRetorno = sRetorno + " begin \n";
         sRetorno = sRetorno + "    update \n";
         sRetorno = sRetorno + "          tb_configuracao \n";
         sRetorno = sRetorno + "       set \n";
         // On update only the value, terminal, user and timestamp change; the four key columns
         // stay as they are because they are what located the row.
         sRetorno = sRetorno + "          dsc_valor = @dscvalor, \n";
         sRetorno = sRetorno + "          cod_terminal = @codterminal, \n";
         sRetorno = sRetorno + "          cod_usuario_sistema = @codusuariosistema, \n";
         sRetorno = sRetorno + "          dta_ult_alteracao = getdate() \n";
         sRetorno = sRetorno + "       where \n";
         sRetorno = sRetorno + "          cod_loja = @codloja and \n";
         sRetorno = sRetorno + "          dsc_secao = @dscsecao and \n";
         sRetorno = sRetorno + "          dsc_chave = @dscchave and \n";
         sRetorno = sRetorno + "          flg_tipo = @flgtipo \n";
         sRetorno = sRetorno + " end \n";
         // Because of the trailing blank line, two returned texts can be concatenated without the
         // last token of one running into the first token of the next.
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }

      public static string InsertUpdateProduto()
      {
         string sRetorno = "";
         // The basic row is keyed by product code only, so every store shares it. Calling this for
         // store A and then for store B rewrites the same tb_produto_basico row with the second
         // call's descriptions.
         sRetorno = sRetorno + " if (not exists(select cod_produto from tb_produto_basico where cod_produto = @codproduto )) \n";
         sRetorno = sRetorno + " begin \n";
         sRetorno = sRetorno + "    insert \n";
         sRetorno = sRetorno + "       into \n";
         sRetorno = sRetorno + "          tb_produto_basico \n";
         sRetorno = sRetorno + "          ( \n";
         sRetorno = sRetorno + "             cod_produto, \n";
         sRetorno = sRetorno + "             dsc_produto, \n";
         sRetorno = sRetorno + "             dsc_tecnico, \n";
         sRetorno = sRetorno + "             dta_ult_alteracao \n";
         sRetorno = sRetorno + "          ) \n";
         sRetorno = sRetorno + "       values \n";
         sRetorno = sRetorno + "          ( \n";
         sRetorno = sRetorno + "             @codproduto, \n";
         sRetorno = sRetorno + "             @dscproduto, \n";
         sRetorno = sRetorno + "             @dsctecnico, \n";
         sRetorno = sRetorno + "             getdate() \n";
         sRetorno = sRetorno + "          ) \n";
         sRetorno = sRetorno + " end \n";
         sRetorno = sRetorno + " else \n";
         sRetorno = sRetorno + " begin \n";
         sRetorno = sRetorno + "    update \n";
         sRetorno = sRetorno + "          tb_produto_basico \n";
         sRetorno = sRetorno + "       set \n";
         // Existing rows have dsc_produto and dsc_tecnico replaced by the bound values; no branch
         // of this batch changes cod_produto.
         sRetorno = sRetorno + "          dsc_produto = @dscproduto, \n";
         sRetorno = sRetorno + "          dsc_tecnico = @dsctecnico, \n";
         sRetorno = sRetorno + "          dta_ult_alteracao = getdate() \n";
         sRetorno = sRetorno + "       where \n";
         sRetorno = sRetorno + "          cod_produto = @codproduto \n";
         sRetorno = sRetorno + " end \n";
         sRetorno = sRetorno + " \n";
         // This test runs after the first block has finished and looks only at the
         // store-and-product pair. A product already present in tb_produto_basico still gets a new
         // stock row the first time it is sent for another store.
         sRetorno = sRetorno + " if (not exists(select cod_produto from tb_produto_estoque where cod_loja = @codloja and cod_produto = @codproduto )) \n";
         sRetorno = sRetorno + " begin \n";
         sRetorno = sRetorno + "    insert \n";
         sRetorno = sRetorno + "       into \n";
         sRetorno = sRetorno + "          tb_produto_estoque \n";
         sRetorno = sRetorno + "          ( \n";
         sRetorno = sRetorno + "             cod_loja, \n";
         sRetorno = sRetorno + "             cod_produto, \n";
         sRetorno = sRetorno + "             qta_estoque, \n";
         sRetorno = sRetorno + "             status_produto, \n";
         sRetorno = sRetorno + "             dta_ult_alteracao \n";
         sRetorno = sRetorno + "          ) \n";
         sRetorno = sRetorno + "       values \n";
         sRetorno = sRetorno + "          ( \n";
         sRetorno = sRetorno + "             @codloja, \n";
         sRetorno = sRetorno + "             @codproduto, \n";
         sRetorno = sRetorno + "             @qtaestoque, \n";
         sRetorno = sRetorno + "             @statusproduto, \n";
         sRetorno = sRetorno + "             getdate() \n";
         sRetorno = sRetorno + "          ) \n";
         sRetorno = sRetorno + " end \n";
         sRetorno = sRetorno + " else \n";
         sRetorno = sRetorno + " begin \n";
         sRetorno = sRetorno + "    update \n";
         sRetorno = sRetorno + "          tb_produto_estoque \n";
         sRetorno = sRetorno + "       set \n";
         // The update sets the quantity rather than adding to it. Binding 5 when the row holds 3
         // leaves qta_estoque at 5, so callers pass the absolute stock level, not a change.
         sRetorno = sRetorno + "          qta_estoque = @qtaestoque, \n";
         sRetorno = sRetorno + "          status_produto = @statusproduto, \n";
         sRetorno = sRetorno + "          dta_ult_alteracao = getdate() \n";
         sRetorno = sRetorno + "       where \n";
         sRetorno = sRetorno + "          cod_loja = @codloja and \n";
         sRetorno = sRetorno + "          cod_produto = @codproduto \n";
         sRetorno = sRetorno + " end \n";
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }

      /// <summary>
      /// Returns every distinct code and description pair from tb_atributo_1, with no parameters.
      /// Distinct removes only identical pairs, so a code stored with two different descriptions
      /// still comes back twice.
      /// </summary>
      public static string SelectAtributo1()
      {
         string sRetorno = "";
         sRetorno = sRetorno + " select distinct \n";
         sRetorno = sRetorno + "       cod_atributo_1, \n";
         sRetorno = sRetorno + "       dsc_atributo_1 \n";
         sRetorno = sRetorno + "    from \n";
         sRetorno = sRetorno + "       tb_atributo_1 \n";
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }

      /// <summary>
      /// Same shape as SelectAtributo1, for tb_atributo_2. It has no parameters and no order by
      /// clause, so row order is whatever the server returns.
      /// </summary>
      public static string SelectAtributo2()
      {
         string sRetorno = "";
         sRetorno = sRetorno + " select distinct \n";
         sRetorno = sRetorno + "       cod_atributo_2, \n";
         sRetorno = sRetorno + "       dsc_atributo_2 \n";
         sRetorno = sRetorno + "    from \n";
         sRetorno = sRetorno + "       tb_atributo_2 \n";
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }

      /// <summary>
      /// Returns the configuration rows for one store whose flg_tipo is '1' and whose dsc_secao
      /// ends in the _Integracao_ERP suffix. Unlike most builders it takes no bound parameters: the
      /// store code, the fixed type and the section are written into the text as literals produced
      /// by Publicas.objSTR.QuotedStr, so the returned string runs as it is.
      /// </summary>
      public static string SelectConfiguracaoERPParceiros(string sCodLoja, string sDscIntegracao)
      {
         string sRetorno = "";
         sRetorno = sRetorno + " select \n";
         sRetorno = sRetorno + "       dsc_secao, \n";
         // isnull turns a missing key or value into '', so readers of dsc_chave and dsc_valor get
         // an empty string instead of a database null. dsc_secao is not wrapped this way.
         sRetorno = sRetorno + "       isnull(dsc_chave, '') as dsc_chave, \n";
         sRetorno = sRetorno + "       isnull(dsc_valor, '') as dsc_valor \n";
         sRetorno = sRetorno + "    from \n";
         sRetorno = sRetorno + "       tb_configuracao \n";
         sRetorno = sRetorno + "    where \n";
         sRetorno = sRetorno + "       cod_loja = " + Publicas.objSTR.QuotedStr(sCodLoja, true) + " and \n";
         // The type is fixed to '1' here, while InsertConfiguracaoERPParceiros writes whatever
         // @flgtipo the caller binds. Rows saved with any other type are not read back by this
         // query.
         sRetorno = sRetorno + "       flg_tipo = " + Publicas.objSTR.QuotedStr("1", true) + " and \n";
         // With a name such as "Loja", the query asks for the exact section 'Loja_Integracao_ERP'.
         // With null or empty it switches to a like pattern. In like, each underscore matches any
         // single character and % matches any run, so the pattern needs at least one character
         // before the suffix and accepts any character in the two underscore positions.
         if (!string.IsNullOrEmpty(sDscIntegracao))
            sRetorno = sRetorno + "       dsc_secao = " + Publicas.objSTR.QuotedStr(sDscIntegracao + "_Integracao_ERP", true) + " ";
         else
            sRetorno = sRetorno + "       dsc_secao like " + Publicas.objSTR.QuotedStr("%_Integracao_ERP", true) + " ";
         // Neither branch ends with "and", so the where clause closes correctly whichever branch
         // is taken.
         sRetorno = sRetorno + "\n \n";
         return sRetorno;
      }

      /// <summary>
      /// Returns distinct cod_fabricante and dsc_fantasia pairs from tb_fabricante, with no filter,
      /// parameters or order.
      /// </summary>
      public static string SelectFabricantes()
      {
         string sRetorno = "";
         sRetorno = sRetorno + " select distinct \n";
         sRetorno = sRetorno + "       cod_fabricante, \n";
         sRetorno = sRetorno + "       dsc_fantasia \n";
         sRetorno = sRetorno + "    from \n";
         sRetorno = sRetorno + "       tb_fabricante \n";
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }

      public static string SelectInfoLoja()
      {
         string sRetorno = "";
         sRetorno = sRetorno + " select \n";
         sRetorno = sRetorno + "       cod_loja, \n";
         sRetorno = sRetorno + "       dsc_loja, \n";
         sRetorno = sRetorno + "       dsc_razao_social, \n";
         sRetorno = sRetorno + "       nro_cnpj, \n";
         sRetorno = sRetorno + "       dta_faturamento, \n";
         sRetorno = sRetorno + "       dta_faturamento_anterior, \n";
         sRetorno = sRetorno + "       dsc_endereco, \n";
         sRetorno = sRetorno + "       nro_imovel, \n";
         sRetorno = sRetorno + "       dsc_complemento, \n";
         sRetorno = sRetorno + "       dsc_bairro, \n";
         sRetorno = sRetorno + "       nro_cep, \n";
         sRetorno = sRetorno + "       dsc_municipio, \n";
         sRetorno = sRetorno + "       uf, \n";
         sRetorno = sRetorno + "       nro_ddd, \n";
         sRetorno = sRetorno + "       nro_telefone \n";
         sRetorno = sRetorno + "    from \n";
         sRetorno = sRetorno + "       tb_empresas \n";
         sRetorno = sRetorno + "    where \n";
         sRetorno = sRetorno + "       cod_loja = @codloja\n";
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }

      /// <summary>
      /// Returns distinct cod_linha_produto and dsc_linha_produto pairs from tb_linha_produto,
      /// unfiltered and unordered.
      /// </summary>
      public static string SelectLinhas()
      {
         string sRetorno = "";
         sRetorno = sRetorno + " select distinct \n";
         sRetorno = sRetorno + "       cod_linha_produto, \n";
         sRetorno = sRetorno + "       dsc_linha_produto \n";
         sRetorno = sRetorno + "    from \n";
         sRetorno = sRetorno + "       tb_linha_produto \n";
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }

      /// <summary>
      /// Returns distinct cod_unidade and dsc_unidade pairs from tb_unidade, unfiltered and
      /// unordered, in the same shape as the other lookup builders.
      /// </summary>
      public static string SelectUnidades()
      {
         string sRetorno = "";
         sRetorno = sRetorno + " select distinct \n";
         sRetorno = sRetorno + "       cod_unidade, \n";
         sRetorno = sRetorno + "       dsc_unidade \n";
         sRetorno = sRetorno + "    from \n";
         sRetorno = sRetorno + "       tb_unidade \n";
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }

      public static string SelectVendaPagamentos()
      {
         string sRetorno = "";
         sRetorno = sRetorno + " select \n";
         sRetorno = sRetorno + "       pag.nro_pagamento, \n";
         sRetorno = sRetorno + "       pag.cod_loja, \n";
         sRetorno = sRetorno + "       pag.dta_hra_movimentacao, \n";
         sRetorno = sRetorno + "       pag.ide_seqfis, \n";
         sRetorno = sRetorno + "       pag.cod_meio_pagamento, \n";
         sRetorno = sRetorno + "       pag.cod_cliente, \n";
         sRetorno = sRetorno + "       pag.cod_consumidor, \n";
         sRetorno = sRetorno + "       isnull(pag.vlr_pagamento, 0) as vlr_pagamento, \n";
         sRetorno = sRetorno + "       isnull(pag.qtd_parcelas, 0) as qtd_parcelas, \n";
         sRetorno = sRetorno + "       pag.cod_usuario_sistema, \n";
         sRetorno = sRetorno + "       pag.sts_pagamento, \n";
         sRetorno = sRetorno + "       mpag.dsc_meio_pagto, \n";
         // Only a bank row with ide_transacao = 1 gives 'CREDITO'. Any other value, and also the
         // null that results from a missing title or bank row, falls to 'DEBITO'. A payment with
         // no title row is therefore labelled 'DEBITO'.
         sRetorno = sRetorno + "       case when bco.ide_transacao = 1 then 'CREDITO' else 'DEBITO' end as ide_transacao, \n";
         sRetorno = sRetorno + "       isnull(tit.cod_banco, '') as cod_banco, \n";
         sRetorno = sRetorno + "       isnull(tit.dsc_cartao, '') as dsc_cartao \n";
         sRetorno = sRetorno + "    from \n";
         sRetorno = sRetorno + "       tb_pagamentos pag \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_meios_pagto mpag \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       mpag.cod_meio_pagto = pag.cod_meio_pagamento \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_titulo_financeiro tit \n";
         sRetorno = sRetorno + "    on \n";
         // The title must match the payment's time, number and store. A payment with two matching
         // titles comes back as two rows, one per title.
         sRetorno = sRetorno + "       tit.dta_hra_movimentacao = pag.dta_hra_movimentacao and \n";
         sRetorno = sRetorno + "       tit.nro_pagamento = pag.nro_pagamento and \n";
         sRetorno = sRetorno + "       tit.cod_loja = pag.cod_loja \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_banco bco \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       bco.cod_banco = tit.cod_banco and \n";
         // The 'A' filter sits in the join condition, not in the where clause. A bank row with a
         // different flg_tipo only blanks the bco columns and never removes the payment row.
         sRetorno = sRetorno + "       bco.flg_tipo = 'A' \n";
         sRetorno = sRetorno + "    where \n";
         sRetorno = sRetorno + "       pag.cod_loja = @codloja and \n";
         sRetorno = sRetorno + "       pag.nro_pagamento = @nropagamento and \n";
         // This is only a lower bound. For the same store and number, payments recorded later than
         // the given time also match, not just those at exactly that moment.
         sRetorno = sRetorno + "       pag.dta_hra_movimentacao >= @dtahramovimentacao \n";
         sRetorno = sRetorno + "    order by \n";
         sRetorno = sRetorno + "       pag.ide_seqfis \n";
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }

      public static string SelectVendaProdutos()
      {
         string sRetorno = "";
         sRetorno = sRetorno + " select \n";
         sRetorno = sRetorno + "       pro.cod_produto, \n";
         sRetorno = sRetorno + "       pro.ide_seqfis, \n";
         // A null or blank description is replaced by 'desconhecido'. A description made only of
         // spaces also counts as blank here, because SQL Server ignores trailing spaces when
         // comparing with ''.
         sRetorno = sRetorno + "       case when isnull(pro.dsc_produto, '') = '' then 'desconhecido' else pro.dsc_produto end dsc_produto, \n";
         // Each column wrapped in isnull(..., 0) keeps its own name through the alias. A null
         // discount therefore reads as 0, and arithmetic on it in the caller does not meet a null.
         sRetorno = sRetorno + "       isnull(pro.per_desc_1, 0) as per_desc_1, \n";
         sRetorno = sRetorno + "       isnull(pro.per_desc_2, 0) as per_desc_2, \n";
         sRetorno = sRetorno + "       isnull(pro.per_desc_3, 0) as per_desc_3, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_desc_1, 0) as vlr_desc_1, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_desc_2, 0) as vlr_desc_2, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_desc_3, 0) as vlr_desc_3, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_desc_caixa, 0) as vlr_desc_caixa, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_desc_total, 0) as vlr_desc_total, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_item, 0) as vlr_item, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_liquido, 0) as vlr_liquido, \n";
         sRetorno = sRetorno + "       isnull(pro.qtd_estoque, 0) as qtd_estoque, \n";
         sRetorno = sRetorno + "       isnull(pro.qtd_estoque_anterior, 0) as qtd_estoque_anterior, \n";
         sRetorno = sRetorno + "       pro.nro_crm, \n";
         sRetorno = sRetorno + "       pro.cod_ocorrencia_estoque, \n";
         sRetorno = sRetorno + "       pro.flg_premio, \n";
         sRetorno = sRetorno + "       pro.sts_item_movimentacao, \n";
         sRetorno = sRetorno + "       pro.dia_duracao, \n";
         sRetorno = sRetorno + "       pro.dta_duracao, \n";
         sRetorno = sRetorno + "       pro.ide_maquina, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_pmu, 0) as vlr_pmu, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_compra, 0) as vlr_compra, \n";
         sRetorno = sRetorno + "       pro.qtd_embalagem, \n";
         sRetorno = sRetorno + "       pro.dsc_classificacao, \n";
         sRetorno = sRetorno + "       pro.nro_cfop, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_ipi, 0) as vlr_ipi, \n";
         sRetorno = sRetorno + "       pro.cod_tributacao, \n";
         sRetorno = sRetorno + "       pro.cod_unidade, \n";
         sRetorno = sRetorno + "       pro.cod_situacao, \n";
         sRetorno = sRetorno + "       isnull(pro.per_tributacao, 0) as per_tributacao, \n";
         sRetorno = sRetorno + "       isnull(pro.per_situacao, 0) as per_situacao, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_icms, 0) as vlr_icms, \n";
         sRetorno = sRetorno + "       pro.cod_mva, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_mva, 0) as vlr_mva, \n";
         sRetorno = sRetorno + "       pro.nro_cgcpf, \n";
         sRetorno = sRetorno + "       isnull(pro.qtd_atendido, 0) as qtd_atendido, \n";
         sRetorno = sRetorno + "       isnull(pro.qtd_pedido, 0) as qtd_pedido, \n";
         sRetorno = sRetorno + "       isnull(pro.qtd_recebido, 0) as qtd_recebido, \n";
         sRetorno = sRetorno + "       pro.cod_origem, \n";
         sRetorno = sRetorno + "       pro.flg_cgcpf, \n";
         sRetorno = sRetorno + "       pro.dsc_operacao, \n";
         sRetorno = sRetorno + "       pro.cod_pis, \n";
         sRetorno = sRetorno + "       pro.flg_pis, \n";
         sRetorno = sRetorno + "       pro.cod_cofins, \n";
         sRetorno = sRetorno + "       pro.flg_cofins, \n";
         sRetorno = sRetorno + "       pro.flg_operacao, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_base, 0) as vlr_base, \n";
         sRetorno = sRetorno + "       isnull(pro.vlr_substituicao, 0) as vlr_substituicao, \n";
         sRetorno = sRetorno + "       pro.flg_primeiro, \n";
         sRetorno = sRetorno + "       pro.flg_controle, \n";
         // nro_lote is renamed nro_lote_mov, so readers must use the alias; the raw column name is
         // not in the result.
         sRetorno = sRetorno + "       pro.nro_lote as nro_lote_mov, \n";
         sRetorno = sRetorno + "       pro.dta_ult_alteracao, \n";
         sRetorno = sRetorno + "       pro.cod_administrador, \n";
         sRetorno = sRetorno + "       pro.flg_kit, \n";
         // vlr_troca is returned without isnull, so it can be null, while flg_troca on the next
         // line defaults to 'N'.
         sRetorno = sRetorno + "       pro.vlr_troca, \n";
         sRetorno = sRetorno + "       isnull(pro.flg_troca, 'N') as flg_troca, \n";
         sRetorno = sRetorno + "       pro.curva_abcq, \n";
         sRetorno = sRetorno + "       pro.curva_abcv, \n";
         sRetorno = sRetorno + "       pro.curva_rankq, \n";
         sRetorno = sRetorno + "       pro.curva_rankv, \n";
         sRetorno = sRetorno + "       pro.dta_vencimento, \n";
         sRetorno = sRetorno + "       pro.dta_fabricacao \n";
         sRetorno = sRetorno + "    from \n";
         sRetorno = sRetorno + "       tb_itens_movimentacao pro \n";
         sRetorno = sRetorno + "    where \n";
         sRetorno = sRetorno + "       pro.cod_loja = @codloja and \n";
         sRetorno = sRetorno + "       pro.nro_movimentacao = @nromovimentacao and \n";
         sRetorno = sRetorno + "       pro.dta_movimentacao = @dtamovimentacao and \n";
         // Only movement rows flagged 'V' are read. Rows of other kinds that share the same store,
         // number and date are excluded.
         sRetorno = sRetorno + "       pro.flg_movimentacao = 'V' \n";
         sRetorno = sRetorno + "    order by \n";
         sRetorno = sRetorno + "       pro.ide_seqfis \n";
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }

      public static string SelectVendas(string sDtaHraVendaFim)
      {
         string sRetorno = "";
         sRetorno = sRetorno + " select \n";
         sRetorno = sRetorno + "       vd1.cod_loja, \n";
         sRetorno = sRetorno + "       vd1.cod_caixa, \n";
         sRetorno = sRetorno + "       vd1.cod_terminal, \n";
         sRetorno = sRetorno + "       vd1.dta_hra_venda, \n";
         sRetorno = sRetorno + "       vd1.nro_venda, \n";
         // A null coo becomes '', while ccf on the next line is returned as stored and may be
         // null.
         sRetorno = sRetorno + "       isnull(vd1.coo, '') as coo,  \n";
         sRetorno = sRetorno + "       vd1.ccf, \n";
         sRetorno = sRetorno + "       isnull(vd1.vlr_venda, 0) as vlr_venda, \n";
         sRetorno = sRetorno + "       vd1.ide_nota, \n";
         // The sale's own freight is aliased vlr_frete_venda so it does not clash with the
         // tb_orcamentos freight returned further down as vlr_frete. Both default to 0.
         sRetorno = sRetorno + "       isnull(vd1.vlr_frete, 0) as vlr_frete_venda, \n";
         sRetorno = sRetorno + "       vd1.sts_venda, \n";
         sRetorno = sRetorno + "       orc.dta_orcamento, \n";
         sRetorno = sRetorno + "       orc.nro_orcamento, \n";
         // cod_atendente is exposed as cod_vendedor. It is also the key used to join
         // tb_usuario_sistema, so the usr columns describe that same user.
         sRetorno = sRetorno + "       orc.cod_atendente as cod_vendedor, \n";
         sRetorno = sRetorno + "       orc.sts_orcamento, \n";
         sRetorno = sRetorno + "       orc.cod_tipo_desconto, \n";
         sRetorno = sRetorno + "       orc.dsc_observacao, \n";
         sRetorno = sRetorno + "       orc.cod_entregador, \n";
         sRetorno = sRetorno + "       isnull(orc.vlr_troca, 0) as vlr_troca, \n";
         sRetorno = sRetorno + "       isnull(orc.per_desconto, 0) as per_desconto, \n";
         sRetorno = sRetorno + "       orc.cod_pbm, \n";
         sRetorno = sRetorno + "       orc.nro_autorizacao, \n";
         sRetorno = sRetorno + "       orc.nro_cartao as nro_cartao_pbm, \n";
         sRetorno = sRetorno + "       orc.dta_ult_alteracao, \n";
         sRetorno = sRetorno + "       isnull(orc.vlr_frete, 0) as vlr_frete, \n";
         // Delivery columns carry an entrega_ prefix because tb_cliente below returns fields with
         // the same names, such as nro_cep, uf and nro_imovel. Without the prefix the result would
         // hold duplicate column names.
         sRetorno = sRetorno + "       entr.dsc_veiculo as entrega_dsc_veiculo, \n";
         sRetorno = sRetorno + "       entr.dsc_endereco as entrega_dsc_endereco, \n";
         sRetorno = sRetorno + "       entr.nro_imovel as entrega_nro_imovel, \n";
         sRetorno = sRetorno + "       entr.dsc_complemento as entrega_dsc_complemento, \n";
         sRetorno = sRetorno + "       entr.nro_cep as entrega_nro_cep, \n";
         sRetorno = sRetorno + "       entr.dsc_bairro as entrega_dsc_bairro, \n";
         sRetorno = sRetorno + "       entr.nro_ddd as entrega_nro_ddd, \n";
         sRetorno = sRetorno + "       entr.nro_telefone as entrega_nro_telefone, \n";
         sRetorno = sRetorno + "       entr.dsc_municipio as entrega_dsc_municipio, \n";
         sRetorno = sRetorno + "       entr.uf as entrega_uf, \n";
         sRetorno = sRetorno + "       entr.dsc_referencia as entrega_dsc_referencia, \n";
         sRetorno = sRetorno + "       entr.nro_celular as entrega_nro_celular, \n";
         sRetorno = sRetorno + "       entr.cod_meio_pagto as entrega_cod_meio_pagto, \n";
         sRetorno = sRetorno + "       entr.dsc_bandeira as entrega_dsc_bandeira, \n";
         // Customer and consumer codes come from tb_dados_vendas, not tb_vendas. They are null
         // when the sale has no row with flg_dados_vendas 'I'.
         sRetorno = sRetorno + "       dvd1.cod_cliente, \n";
         sRetorno = sRetorno + "       (dvd1.cod_consumidor) as cod_consumidor, \n";
         sRetorno = sRetorno + "       cdt.nome_fantasia, \n";
         sRetorno = sRetorno + "       cdt.razao_social, \n";
         sRetorno = sRetorno + "       cdt.cnpj_cpf, \n";
         sRetorno = sRetorno + "       cdt.nro_cep, \n";
         sRetorno = sRetorno + "       cdt.nome_logradouro, \n";
         sRetorno = sRetorno + "       cdt.nro_imovel, \n";
         sRetorno = sRetorno + "       cdt.complemento, \n";
         sRetorno = sRetorno + "       cdt.bairro, \n";
         sRetorno = sRetorno + "       cdt.municipio, \n";
         sRetorno = sRetorno + "       cdt.uf, \n";
         sRetorno = sRetorno + "       cdt.pais, \n";
         sRetorno = sRetorno + "       cdt.dta_inclusao, \n";
         sRetorno = sRetorno + "       cdt.insc_estadual, \n";
         sRetorno = sRetorno + "       cdt.cod_tipo_documento, \n";
         sRetorno = sRetorno + "       cdt.nro_documento, \n";
         sRetorno = sRetorno + "       cdt.nro_ddd, \n";
         sRetorno = sRetorno + "       cdt.nro_fone, \n";
         sRetorno = sRetorno + "       cdt.nro_celular, \n";
         // Columns from tb_consumidor_princ carry a _dep suffix to keep them apart from the
         // tb_cliente address columns with the same base names.
         sRetorno = sRetorno + "       fcl.nome_logradouro as nome_logradouro_dep, \n";
         sRetorno = sRetorno + "       fcl.nro_imovel as nro_imovel_dep, \n";
         sRetorno = sRetorno + "       fcl.compl_logr as compl_logr_dep, \n";
         sRetorno = sRetorno + "       fcl.bairro as bairro_dep, \n";
         sRetorno = sRetorno + "       fcl.municipio as municipio_dep, \n";
         sRetorno = sRetorno + "       fcl.uf as uf_dep, \n";
         sRetorno = sRetorno + "       fcl.nro_cep as nro_cep_dep, \n";
         sRetorno = sRetorno + "       fcl.nro_fone as nro_fone_dep, \n";
         sRetorno = sRetorno + "       fcl.nro_celular as nro_celular_dep, \n";
         sRetorno = sRetorno + "       fcl.cpf as cpf_dep, \n";
         sRetorno = sRetorno + "       acl.nome_consumidor, \n";
         sRetorno = sRetorno + "       usr.cod_usuario_sistema, \n";
         sRetorno = sRetorno + "       usr.dsc_usuario_sistema, \n";
         sRetorno = sRetorno + "       usr.nro_cgcpf, \n";
         sRetorno = sRetorno + "       nta.dta_hra_nota, \n";
         sRetorno = sRetorno + "       isnull(nta.nro_nota, '') as nro_nota, \n";
         // The invoice series is aliased nro_serie_nota so it differs from the tb_cfec series
         // returned as nro_serie; both default to ''.
         sRetorno = sRetorno + "       isnull(nta.nro_serie, '') as nro_serie_nota, \n";
         sRetorno = sRetorno + "       isnull(nta.key_eletronica, '') as key_eletronica, \n";
         sRetorno = sRetorno + "       isnull(cfec.nro_controle, '') as nro_controle, \n";
         sRetorno = sRetorno + "       isnull(cfec.key_acesso, '') as key_acesso, \n";
         // nro_protocolo, nro_modelo and nro_cnpj from tb_cfec are not wrapped in isnull. Unlike
         // nro_controle, key_acesso and nro_serie, they stay null when no tb_cfec row matches.
         sRetorno = sRetorno + "       cfec.nro_protocolo, \n";
         sRetorno = sRetorno + "       cfec.nro_modelo, \n";
         sRetorno = sRetorno + "       isnull(cfec.nro_serie, '') as nro_serie, \n";
         sRetorno = sRetorno + "       cfec.nro_cnpj \n";
         sRetorno = sRetorno + "    from \n";
         sRetorno = sRetorno + "       tb_vendas vd1 \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_dados_vendas dvd1 \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       dvd1.cod_loja = vd1.cod_loja and \n";
         sRetorno = sRetorno + "       dvd1.nro_venda = vd1.nro_venda and \n";
         sRetorno = sRetorno + "       dvd1.dta_hra_venda = vd1.dta_hra_venda and \n";
         // Status is part of this join, so a tb_dados_vendas row recorded under a different
         // sts_venda for the same sale is not picked up.
         sRetorno = sRetorno + "       dvd1.sts_venda = vd1.sts_venda and \n";
         sRetorno = sRetorno + "       dvd1.flg_dados_vendas = 'I' \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_orcamentos orc \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       orc.nro_orcamento = vd1.nro_orcamento and \n";
         sRetorno = sRetorno + "       orc.dta_orcamento = vd1.dta_orcamento and \n";
         sRetorno = sRetorno + "       orc.cod_loja = vd1.cod_loja \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_entregas entr \n";
         sRetorno = sRetorno + "    on \n";
         // Delivery rows are reached through tb_orcamentos, not through the sale. A sale with no
         // matching tb_orcamentos row therefore has every entrega_ column null.
         sRetorno = sRetorno + "       entr.cod_loja = orc.cod_loja and \n";
         sRetorno = sRetorno + "       entr.nro_orcamento = orc.nro_orcamento and \n";
         sRetorno = sRetorno + "       entr.dta_orcamento = orc.dta_orcamento \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_usuario_sistema usr \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       usr.cod_usuario_sistema = orc.cod_atendente \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_cliente cdt \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       cdt.cod_cliente = dvd1.cod_cliente \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_consumidor_princ fcl \n";
         sRetorno = sRetorno + "    on \n";
         // Both consumer tables are matched by the customer and by the sale's cod_consumidor;
         // tb_consumidor_sec uses cod_consumidor_relac for this. Each extra matching row repeats
         // the whole sale row.
         sRetorno = sRetorno + "       fcl.cod_cliente = cdt.cod_cliente and \n";
         sRetorno = sRetorno + "       fcl.cod_consumidor = dvd1.cod_consumidor \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_consumidor_sec acl \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       acl.cod_cliente = cdt.cod_cliente and \n";
         sRetorno = sRetorno + "       acl.cod_consumidor_relac = dvd1.cod_consumidor \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_nota nta \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       nta.cod_loja = vd1.cod_loja and \n";
         sRetorno = sRetorno + "       nta.ide_nota = vd1.ide_nota and \n";
         // Style 112 renders a date as yyyymmdd, so the invoice must share the sale's store, its
         // ide_nota and its calendar day, and the time of day is ignored. An invoice at 23:59 and
         // a sale at 00:05 the next day do not match.
         sRetorno = sRetorno + "       convert(varchar(10), nta.dta_hra_nota, 112) = convert(varchar(10), vd1.dta_hra_venda, 112) \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_cfec cfec \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       cfec.cod_loja = vd1.cod_loja and \n";
         sRetorno = sRetorno + "       cfec.nro_venda = vd1.nro_venda and \n";
         sRetorno = sRetorno + "       cfec.dta_hra_venda = vd1.dta_hra_venda \n";
         sRetorno = sRetorno + "    where \n";
         sRetorno = sRetorno + "       vd1.cod_loja = @codloja and \n";
         // The start bound is inclusive and is passed as a parameter; the end bound below is built
         // as text.
         sRetorno = sRetorno + "       vd1.dta_hra_venda >= @dtahravenda and \n";
         // A null or empty sDtaHraVendaFim adds no upper limit, so every qualifying sale from the
         // start onward is returned. Otherwise the end is inclusive, and a sale at exactly that
         // moment is included. The literal must be in a format the server can convert to the
         // column's date type.
         if (!string.IsNullOrEmpty(sDtaHraVendaFim))
            sRetorno = sRetorno + "       vd1.dta_hra_venda <= " + Publicas.objSTR.QuotedStr(sDtaHraVendaFim, true) + " and \n";
         // The three pieces join into in ('Q', 'D', 'C'). A sale with any other status, or with a
         // null status, is left out.
         sRetorno = sRetorno + "       vd1.sts_venda in ('Q', ";
         sRetorno = sRetorno + "'D', ";
         sRetorno = sRetorno + "'C') \n";
         sRetorno = sRetorno + "    order by \n";
         // Ascending sale time gives the caller sales in the order they happened.
         sRetorno = sRetorno + "       vd1.dta_hra_venda \n";
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }

      /// <summary>
      /// Applies the same store, start, optional end and status filter as SelectVendas, but left
      /// joins tb_itens_movimentacao on store, sale number, sale time and flag 'V', so the header
      /// columns repeat once for each sold item. It adds item columns and drops the delivery block,
      /// the customer address and most isnull defaults. A sale with three items yields three rows,
      /// and a sale with none yields one row whose item columns are null.
      /// </summary>
      public static string SelectVendasMaisInfo(string sDtaHraVendaFim)
      {
         string sRetorno = "";
         sRetorno = sRetorno + " select \n";
         sRetorno = sRetorno + "       vd1.cod_loja, \n";
         sRetorno = sRetorno + "       vd1.cod_caixa, \n";
         sRetorno = sRetorno + "       vd1.cod_terminal, \n";
         sRetorno = sRetorno + "       vd1.dta_hra_venda, \n";
         sRetorno = sRetorno + "       vd1.nro_venda, \n";
         // coo, the tb_nota fields and most of the tb_cfec fields are returned raw here. Callers
         // must handle the nulls that SelectVendas turns into '' or 0.
         sRetorno = sRetorno + "       vd1.coo,  \n";
         sRetorno = sRetorno + "       vd1.ccf, \n";
         sRetorno = sRetorno + "       isnull(vd1.vlr_venda, 0) as vlr_venda, \n";
         sRetorno = sRetorno + "       vd1.ide_nota, \n";
         sRetorno = sRetorno + "       vd1.sts_venda, \n";
         sRetorno = sRetorno + "       orc.dta_orcamento, \n";
         sRetorno = sRetorno + "       orc.nro_orcamento, \n";
         sRetorno = sRetorno + "       orc.cod_atendente as cod_vendedor, \n";
         sRetorno = sRetorno + "       orc.sts_orcamento, \n";
         sRetorno = sRetorno + "       orc.cod_tipo_desconto, \n";
         sRetorno = sRetorno + "       orc.dsc_observacao, \n";
         sRetorno = sRetorno + "       orc.cod_entregador, \n";
         sRetorno = sRetorno + "       isnull(orc.vlr_troca, 0) as vlr_troca, \n";
         sRetorno = sRetorno + "       isnull(orc.per_desconto, 0) as per_desconto, \n";
         sRetorno = sRetorno + "       orc.cod_pbm, \n";
         sRetorno = sRetorno + "       orc.nro_autorizacao, \n";
         sRetorno = sRetorno + "       orc.nro_cartao as nro_cartao_pbm, \n";
         sRetorno = sRetorno + "       orc.dta_ult_alteracao, \n";
         sRetorno = sRetorno + "       isnull(orc.vlr_frete, 0) as vlr_frete, \n";
         sRetorno = sRetorno + "       dvd1.cod_cliente, \n";
         sRetorno = sRetorno + "       (dvd1.cod_consumidor) as cod_consumidor, \n";
         sRetorno = sRetorno + "       cdt.nome_fantasia, \n";
         sRetorno = sRetorno + "       acl.nome_consumidor, \n";
         sRetorno = sRetorno + "       usr.cod_usuario_sistema, \n";
         sRetorno = sRetorno + "       usr.dsc_usuario_sistema, \n";
         sRetorno = sRetorno + "       usr.nro_cgcpf, \n";
         sRetorno = sRetorno + "       pro.cod_produto, \n";
         sRetorno = sRetorno + "       pro.ide_seqfis, \n";
         // When no item row matches, pro.dsc_produto is null and this case yields 'desconhecido'.
         // A sale without items still shows that text, while cod_produto and qtd_pedido are null.
         sRetorno = sRetorno + "       case when isnull(pro.dsc_produto, '') = '' then 'desconhecido' else pro.dsc_produto end dsc_produto, \n";
         // qtd_pedido is returned as stored, without the 0 default that SelectVendaProdutos
         // applies to it.
         sRetorno = sRetorno + "       pro.qtd_pedido, \n";
         sRetorno = sRetorno + "       nta.dta_hra_nota, \n";
         sRetorno = sRetorno + "       nta.nro_nota, \n";
         sRetorno = sRetorno + "       nta.key_eletronica, \n";
         sRetorno = sRetorno + "       cfec.nro_controle, \n";
         sRetorno = sRetorno + "       cfec.key_acesso, \n";
         sRetorno = sRetorno + "       cfec.nro_protocolo, \n";
         sRetorno = sRetorno + "       cfec.nro_modelo, \n";
         sRetorno = sRetorno + "       cfec.nro_serie, \n";
         sRetorno = sRetorno + "       cfec.nro_cnpj \n";
         sRetorno = sRetorno + "    from \n";
         sRetorno = sRetorno + "       tb_vendas vd1 \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_orcamentos orc \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       orc.nro_orcamento = vd1.nro_orcamento and \n";
         sRetorno = sRetorno + "       orc.dta_orcamento = vd1.dta_orcamento and \n";
         sRetorno = sRetorno + "       orc.cod_loja = vd1.cod_loja \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_usuario_sistema usr \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       usr.cod_usuario_sistema = orc.cod_atendente \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_itens_movimentacao pro \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       pro.cod_loja = vd1.cod_loja and \n";
         sRetorno = sRetorno + "       pro.nro_movimentacao = vd1.nro_venda and \n";
         // The item's dta_movimentacao must equal the full sale timestamp, not only its calendar
         // day as in the invoice join.
         sRetorno = sRetorno + "       pro.dta_movimentacao = vd1.dta_hra_venda and \n";
         sRetorno = sRetorno + "       pro.flg_movimentacao = 'V' \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_dados_vendas dvd1 \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       dvd1.cod_loja = vd1.cod_loja and \n";
         sRetorno = sRetorno + "       dvd1.nro_venda = vd1.nro_venda and \n";
         sRetorno = sRetorno + "       dvd1.dta_hra_venda = vd1.dta_hra_venda and \n";
         sRetorno = sRetorno + "       dvd1.sts_venda = vd1.sts_venda and \n";
         // Uses the same 'I' flag and status match as SelectVendas, so cod_cliente and
         // cod_consumidor are null when that row is missing.
         sRetorno = sRetorno + "       dvd1.flg_dados_vendas = 'I' \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_pagamentos pag \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       pag.cod_loja = vd1.cod_loja and \n";
         sRetorno = sRetorno + "       pag.nro_pagamento = vd1.nro_venda and \n";
         sRetorno = sRetorno + "       pag.cod_consumidor = dvd1.cod_consumidor and \n";
         sRetorno = sRetorno + "       pag.cod_cliente = dvd1.cod_cliente \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_meios_pagto mpag \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       mpag.cod_meio_pagto = pag.cod_meio_pagamento \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_cliente cdt \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       cdt.cod_cliente = dvd1.cod_cliente \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_consumidor_princ fcl \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       fcl.cod_cliente = cdt.cod_cliente and \n";
         sRetorno = sRetorno + "       fcl.cod_consumidor = dvd1.cod_consumidor \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_consumidor_sec acl \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       acl.cod_cliente = cdt.cod_cliente and \n";
         sRetorno = sRetorno + "       acl.cod_consumidor_relac = dvd1.cod_consumidor \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_nota nta \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       nta.cod_loja = vd1.cod_loja and \n";
         sRetorno = sRetorno + "       nta.ide_nota = vd1.ide_nota and \n";
         // Uses the same day-only invoice match as SelectVendas, through style 112.
         sRetorno = sRetorno + "       convert(varchar(10), nta.dta_hra_nota, 112) = convert(varchar(10), vd1.dta_hra_venda, 112) \n";
         sRetorno = sRetorno + "    left outer join \n";
         sRetorno = sRetorno + "       tb_cfec cfec \n";
         sRetorno = sRetorno + "    on \n";
         sRetorno = sRetorno + "       cfec.cod_loja = vd1.cod_loja and \n";
         sRetorno = sRetorno + "       cfec.nro_venda = vd1.nro_venda and \n";
         // tb_cfec matches on the exact sale timestamp, unlike the day-only invoice join above.
         sRetorno = sRetorno + "       cfec.dta_hra_venda = vd1.dta_hra_venda \n";
         sRetorno = sRetorno + "    where \n";
         sRetorno = sRetorno + "       vd1.cod_loja = @codloja and \n";
         // @codloja and @dtahravenda must be bound here too, and the start is inclusive.
         sRetorno = sRetorno + "       vd1.dta_hra_venda >= @dtahravenda and \n";
         // Same optional inclusive end as SelectVendas: null or empty means no upper limit.
         if (!string.IsNullOrEmpty(sDtaHraVendaFim))
            sRetorno = sRetorno + "       vd1.dta_hra_venda <= " + Publicas.objSTR.QuotedStr(sDtaHraVendaFim, true) + " and \n";
         sRetorno = sRetorno + "       vd1.sts_venda in ('Q', ";
         sRetorno = sRetorno + "'D', ";
         sRetorno = sRetorno + "'C') \n";
         sRetorno = sRetorno + "    order by \n";
         // Ordering is by sale time only, so the rows of one sale are not ordered by ide_seqfis
         // among themselves.
         sRetorno = sRetorno + "       vd1.dta_hra_venda \n";
         sRetorno = sRetorno + " \n";
         return sRetorno;
      }
   }
}
