/*
 * Builds T-SQL batches as strings for an e-commerce link to a store database. The batches cover
 * customer, consumer and contact registration, and budget, sale, item and delivery upserts. They
 * also cover shipping and tracking queries, configuration rows and sequence numbers. Each public
 * method is static, keeps no state and only returns text. The caller binds every @-name a batch
 * uses without declaring it, then runs the batch. GerarNroVenda embeds SelectNroSequencial and
 * leaves @snroorcamento set. The budget, item, delivery and e-commerce upserts read that variable,
 * so their texts go after it in one batch unless the caller binds that name.
 */
using System;
using System.Linq;

namespace clseCommerce.Classes {
   class clsComandos {

      #region 'métodos Gerais'

      public static string GerarNroVenda() {
         // The assignment-select leaves @snroorcamento at '' when no row matches, which is why the
         // test checks for empty as well as null. The sequence block is spliced between begin and
         // end, so it runs only for a new order.
         string sSql =
"" +
" declare \n" +
"    @snroorcamento varchar(7) \n" +
" set @snroorcamento = '' \n" +
" select \n" +
"       @snroorcamento = nro_orcamento \n" +
"    from \n" +
"       tb_ecomc \n" +
"    where \n" +
"       cod_loja = @codloja and \n" +
"       dta_orcamento = @dtaorcamento and \n" +
"       nro_ecommerce = @nroecommerce and \n" +
"       cod_ecommerce = @codecommerce \n" +
"    \n" +
" if ((@snroorcamento is null) or (@snroorcamento = '')) \n" +
" begin \n" +
      SelectNroSequencial(string.Empty, "O") +
"    set @snroorcamento = \n" +
"       replicate('0', 7 - (LEN(RIGHT(cast(@nrosequencia as varchar(7)), 7)))) + \n" +
"       cast(@nrosequencia as varchar(7)) \n" +
" end \n" +
"     \n";

         return sSql;
      }

      /// <summary>
      /// Returns one row with column codigo: the highest cod_cliente that reads as an integer, plus
      /// one. Codes holding a dot or comma are excluded along with non-numeric ones. Example: codes
      /// '7', '12', 'A3' and '1.5' give 12 + 1 = 13. An empty table, or one with no numeric code,
      /// gives isnull(null, 0) + 1 = 1.
      /// </summary>
      public static string SelectCodigoCliente() {
         string sSql =
"" +
" select \n" +
"       isnull(max(cast(cod_cliente as int)), 0) + 1 as codigo \n" +
"    from \n" +
"       tb_cliente \n" +
"    where \n" +
"       isnumeric(cod_cliente) = 1 and \n" +
"       charindex('.', cod_cliente) = 0 and \n" +
"       charindex(',', cod_cliente) = 0 \n";

         return sSql;
      }

      /// <summary>
      /// Applies the same next-code rule to tb_consumidor_sec.cod_consumidor, but the only filter
      /// is isnumeric, so codes with a dot or comma are not excluded here. Example: '3' and '10'
      /// give 11; no numeric code gives 1.
      /// </summary>
      public static string SelectCodigoConsumidor() {
         string sSql =
"" +
" select \n" +
"       isnull(max(cast(cod_consumidor as int)), 0) + 1 as codigo \n" +
"    from \n" +
"       tb_consumidor_sec \n" +
"    where \n" +
"       isnumeric(cod_consumidor) = 1 \n";

         return sSql;
      }

      public static string SelectCodigoClienteConsumidorFromCNPJCPF() {
         string sSql =
"" +
" select \n" +
"       isnull(cdt.cod_cliente, '') as cod_cliente, \n" +
"       isnull(fcl.cod_consumidor, '') as cod_consumidor \n" +
"    from \n" +
"       tb_cliente cdt \n" +
"    left outer join tb_consumidor_princ fcl on \n" +
"       fcl.cod_cliente = cdt.cod_cliente and \n" +
"       fcl.cpf = @cnpjcpf \n" +
"    where \n" +
"       cdt.cnpj_cpf = @cnpjcpf \n";

         return sSql;
      }

      public static string SelectCodigoClienteFromEmail() {
         string sSql =
"" +
" select \n" +
"       isnull(c.cod_cliente, '') as cod_cliente, \n" +
"       isnull(cast(co.ns_contato as decimal), -999) as ns_contato \n" +
"    from \n" +
"       tb_cliente c \n" +
"    left outer join \n" +
"       tb_contato co on \n" +
"          co.cod_cliente = c.cod_cliente and \n" +
"          co.ns_contato = \n" +
"             (select top 1 ns_contato from tb_contato \n" +
"                where \n" +
"                   cod_cliente = c.cod_cliente and \n" +
"                   nome_contato like @nomecontato) \n" +
"    where \n" +
"       co.nome_contato like @nomecontato  \n";

         return sSql;
      }

      public static string InsertCliente() {
         // The first select leaves both variables '' when no customer has @cnpjcpf. It sets the
         // consumer to null when the customer has no consumer with that cpf, so later tests check
         // both null and ''. A new customer then gets the lowest unused integer code by probing
         // upward from 1. With codes 1, 2 and 4 taken, the loop stops at 3. If probing passes
         // 9999999 while every code is taken, '9999999' is assigned so the loop ends.
         string sSql =
"" +
" declare @scodcliente varchar(7), @scodconsumidor varchar(15) \n" +
" set @scodcliente = '' \n" +
" set @scodconsumidor = '' \n" +
"     \n" +
" select \n" +
"       @scodcliente = cdt.cod_cliente, \n" +
"       @scodconsumidor = fcl.cod_consumidor \n" +
"    from \n" +
"       tb_cliente cdt \n" +
"    left outer join \n" +
"       tb_consumidor_princ fcl on \n" +
"       cdt.cod_cliente = fcl.cod_cliente and \n" +
"       cdt.cnpj_cpf = fcl.cpf \n" +
"    where \n" +
"       cdt.cnpj_cpf = @cnpjcpf \n" +
"    \n" +
" if ((@scodcliente is null) or (@scodcliente = '')) \n" +
" begin \n" +
"    declare @ICOD int, @SAUX varchar(7) \n" +
"    \n" +
"    select @ICOD = 1, @SAUX = '' \n" +
"    \n" +
"    while @SAUX = '' \n" +
"    begin \n" +
"       if not exists( select cod_cliente from tb_cliente where cod_cliente = convert(varchar, @ICOD) ) \n" +
"       begin \n" +
"          select @SAUX = convert(varchar, @ICOD) \n" +
"       end \n" +
"       else \n" +
"       begin \n" +
"          if @ICOD > 9999999 \n" +
"          begin \n" +
"             select @SAUX = '9999999' \n" +
"          end \n" +
"          select @ICOD = @ICOD + 1 \n" +
"       end \n" +
"    end \n" +
"    set @scodcliente = @SAUX \n" +
" end \n" +
"    \n" +
" if ((@scodcliente is not null) and (@scodcliente != '')) \n" +
" begin \n" +
"    if (not exists(select cod_cliente from tb_cliente where cod_cliente = @scodcliente)) \n" +
"    begin \n" +
"       insert into tb_cliente ( \n" +
"             cod_loja, \n" +
"             cod_cliente, \n" +
"             senha, \n" +
"             cnpj_cpf, \n" +
"             status_cliente, \n" +
"             cod_tipo_cliente, \n" +
"             razao_social, \n" +
"             nome_fantasia, \n" +
"             nro_cep, \n" +
"             nome_logradouro, \n" +
"             nro_imovel, \n" +
"             complemento, \n" +
"             bairro, \n" +
"             municipio, \n" +
"             uf, \n" +
"             pais, \n" +
"             nro_ddd, \n" +
"             nro_fone, \n" +
"             nro_celular, \n" +
"             flag_gera_cod_dependente, \n" +
"             dias_carencia, \n" +
"             perct_fatura, \n" +
"             desconto, \n" +
"             cod_tipo_desconto, \n" +
"             cod_limitador_desconto, \n" +
"             cod_sobreposicao_desconto, \n" +
"             flag_limite_credito, \n" +
"             flag_valor_corrigido, \n" +
"             flag_debito_cupom, \n" +
"             flag_ticket_simplificado, \n" +
"             flag_fixa_promocao, \n" +
"             flg_pbm, \n" +
"             dta_inclusao, \n" +
"             dta_alteracao) \n" +
"          values ( \n" +
"             @codloja, \n" +
"             @scodcliente, \n" +
"             @scodcliente, \n" +
"             @cnpjcpf, \n" +
"             'A', \n" +
"             '1', \n" +
"             @razaosocial, \n" +
"             @razaosocial, \n" +
"             @nrocep, \n" +
"             @nomelogradouro, \n" +
"             @nroimovel, \n" +
"             @complemento, \n" +
"             @bairro, \n" +
"             @municipio, \n" +
"             @uf, \n" +
"             'BRASIL', \n" +
"             @nroddd, \n" +
"             @nrofone, \n" +
"             @nrocelular, \n" +
"             'S', \n" +
"             0, \n" +
"             0, \n" +
"             0, \n" +
"             3, \n" +
"             'S', \n" +
"             'N', \n" +
"             'S', \n" +
"             'S', \n" +
"             'S', \n" +
"             'N', \n" +
"             '', \n" +
"             'N', \n" +
"             GETDATE(), \n" +
"             dateadd(s, 90, getdate()) ) \n" +
"    end \n" +
"    else \n" +
"    begin \n" +
"       update \n" +
"             tb_cliente \n" +
"          set \n" +
"             cod_loja = @codloja, \n" +
"             status_cliente = 'A', \n" +
"             razao_social = @razaosocial, \n" +
"             nome_fantasia = @razaosocial, \n" +
"             nro_cep = @nrocep, \n" +
"             nome_logradouro = @nomelogradouro, \n" +
"             nro_imovel = @nroimovel, \n" +
"             complemento = @complemento, \n" +
"             bairro = @bairro, \n" +
"             municipio = @municipio, \n" +
"             uf = @uf, \n" +
"             nro_ddd = @nroddd, \n" +
"             nro_fone = @nrofone, \n" +
"             nro_celular = @nrocelular, \n" +
"             dias_carencia = 0, \n" +
"             perct_fatura = 0, \n" +
"             desconto = 0, \n" +
"             cod_tipo_desconto = 3, \n" +
"             cod_limitador_desconto = 'S', \n" +
"             cod_sobreposicao_desconto = 'N', \n" +
"             flag_limite_credito = 'S', \n" +
"             flag_valor_corrigido = 'S', \n" +
"             flag_debito_cupom = 'S', \n" +
"             flag_ticket_simplificado = 'N', \n" +
"             flag_fixa_promocao = '', \n" +
"             flg_pbm = 'N', \n" +
"             dta_alteracao = dateadd(s, 90, getdate()) \n" +
"          where \n" +
"             cod_cliente = @scodcliente and \n" +
"             cnpj_cpf = @cnpjcpf \n" +
"    end \n" +
"    \n" +
"    if ((@scodconsumidor is null) or (@scodconsumidor = '')) \n" +
"    begin \n" +
"       set @scodconsumidor = \n" +
"          (select \n" +
"                (isnull(max(cast(substring(cod_dependente, 1, 10) as bigint)), 0) + 1) as codigo \n" +
"              from tb_consumidor_sec \n" +
"              where \n" +
"                 isnumeric(cod_dependente) > 0 and \n" +
"                 cod_consumidor = cod_consumidor_relac and \n" +
"                 cod_cliente = @scodcliente and \n" +
"                 cod_dependente not like'%,%' and \n" +
"                 cod_dependente not like'%.%' and \n" +
"                 cod_dependente not like'% %') \n" +
"    end \n" +
"    \n" +
"    if (\n" +
"          (@scodconsumidor is not null) and \n" +
"          (@scodconsumidor != '') and \n" +
"          (not exists(select cod_consumidor from tb_consumidor_princ where \n" +
"             cod_cliente = @scodcliente and \n" +
"             cod_consumidor = @scodconsumidor and \n" +
"             cpf = @cnpjcpf)) \n" +
"       ) \n" +
"    begin \n" +
"       insert into tb_consumidor_princ ( \n" +
"             cod_cliente, \n" +
"             cod_consumidor, \n" +
"             cpf, \n" +
"             nro_cep, \n" +
"             nome_logradouro, \n" +
"             nro_imovel, \n" +
"             compl_logr, \n" +
"             bairro, \n" +
"             municipio, \n" +
"             uf, \n" +
"             nro_fone, \n" +
"             nro_celular, \n" +
"             dta_cadastro ) \n" +
"          values (\n" +
"             @scodcliente, \n" +
"             @scodconsumidor, \n" +
"             @cnpjcpf, \n" +
"             @nrocep, \n" +
"             @nomelogradouro, \n" +
"             @nroimovel, \n" +
"             @complemento, \n" +
"             @bairro, \n" +
"             @municipio, \n" +
"             @uf, \n" +
"             @nrofone, \n" +
"             @nrocelular, \n" +
"             getdate() ) \n" +
"    end \n" +
"    else \n" +
"    begin \n" +
"       update \n" +
"             tb_consumidor_princ \n" +
"          set \n" +
"             nro_cep = @nrocep, \n" +
"             nome_logradouro = @nomelogradouro, \n" +
"             nro_imovel = @nroimovel, \n" +
"             compl_logr = @complemento, \n" +
"             bairro = @bairro, \n" +
"             municipio = @municipio, \n" +
"             uf = @uf, \n" +
"             nro_fone = @nrofone, \n" +
"             nro_celular = @nrocelular \n" +
"          where \n" +
"             cod_cliente = @scodcliente and \n" +
"             cod_consumidor = @scodconsumidor and \n" +
"             cpf = @cnpjcpf \n" +
"    end \n" +
"     \n" +
"    if (\n" +
"          (@scodconsumidor is not null) and \n" +
"          (@scodconsumidor != '') and \n" +
"          (not exists(select cod_consumidor from tb_consumidor_sec where \n" +
"             cod_cliente = @scodcliente and \n" +
"             cod_consumidor = @scodconsumidor and \n" +
"             cod_consumidor_relac = @scodconsumidor)) \n" +
"       ) \n" +
"    begin \n" +
"       insert into tb_consumidor_sec ( \n" +
"             cod_cliente, \n" +
"             cod_consumidor, \n" +
"             cod_consumidor_relac, \n" +
"             cod_dependente, \n" +
"             flag_bloqueio, \n" +
"             cod_tipo_consumidor, \n" +
"             vlr_limite, \n" +
"             nome_consumidor, \n" +
"             dta_ult_alteracao ) \n" +
"          values (\n" +
"             @scodcliente, \n" +
"             @scodconsumidor, \n" +
"             @scodconsumidor, \n" +
"             @scodcliente, \n" +
"             'A', \n" +
"             'X', \n" +
"             0, \n" +
"             @razaosocial, \n" +
"             dateadd(s, 90, getdate()) ) \n" +
"    end \n" +
"    else \n" +
"    begin \n" +
"       update \n" +
"             tb_consumidor_sec \n" +
"          set \n" +
"             nome_consumidor = @razaosocial, \n" +
"             flag_bloqueio = 'A', \n" +
"             dta_ult_alteracao = dateadd(s, 90, getdate()) \n" +
"          where \n" +
"             cod_cliente = @scodcliente and \n" +
"             cod_consumidor = @scodconsumidor and \n" +
"             cod_consumidor_relac = @scodconsumidor \n" +
"    end \n" +
"     \n" +
" end \n" +
"    \n";

         // The returned batch writes senha with the customer code and sets dta_alteracao to now
         // plus 90 seconds. For a missing consumer code it takes the customer's rows where
         // cod_consumidor equals cod_consumidor_relac. It reads the first ten characters of each
         // numeric cod_dependente as bigint and adds one to the largest; no such row gives 1.
         // Example: dependents '5' and '12' give 13. The tb_consumidor_sec row puts that code in
         // both cod_consumidor and cod_consumidor_relac and stores the customer code in
         // cod_dependente.
         return sSql;
      }

      /// <summary>
      /// Variant for callers that already hold both codes. The codes are written into the batch as
      /// literals through QuotedStr, and no free-code search or consumer numbering runs. The
      /// customer insert or update and the two consumer upserts use the same defaults as the
      /// parameterless InsertCliente.
      /// </summary>
      public static string InsertCliente(string sCodCliente, string sCodConsumidor) {
         string sSql = "";
         // With either code null or empty, the if body is skipped and the empty string set above
         // is returned, so the caller gets no SQL rather than a partial batch.
         if ((!string.IsNullOrEmpty(sCodCliente)) && (!string.IsNullOrEmpty(sCodConsumidor))) {
            // para permitir um valor nos codigos, por causadas consultas externas que nao tem como buscar seq de codigos
            sSql =
"" +
" declare @scodcliente varchar(7), @scodconsumidor varchar(15) \n" +
" set @scodcliente = " + Auxiliares.Publicas.objSTR.QuotedStr(sCodCliente, true) + " \n" +
" set @scodconsumidor = " + Auxiliares.Publicas.objSTR.QuotedStr(sCodConsumidor, true) + " \n" +
"    \n";
            // Existence is tested by @cnpjcpf alone, while the update matches both the given code
            // and @cnpjcpf. The update changes a row only when the customer stored under that
            // document already carries this code. Otherwise the batch goes on to the consumer
            // upserts without touching tb_cliente.
            sSql +=
" if (not exists(select cod_cliente from tb_cliente where cnpj_cpf = @cnpjcpf)) \n" +
" begin \n" +
"    \n" +
"    insert into tb_cliente ( \n" +
"          cod_loja, \n" +
"          cod_cliente, \n" +
"          senha, \n" +
"          cnpj_cpf, \n" +
"          status_cliente, \n" +
"          cod_tipo_cliente, \n" +
"          razao_social, \n" +
"          nome_fantasia, \n" +
"          nro_cep, \n" +
"          nome_logradouro, \n" +
"          nro_imovel, \n" +
"          complemento, \n" +
"          bairro, \n" +
"          municipio, \n" +
"          uf, \n" +
"          pais, \n" +
"          nro_ddd, \n" +
"          nro_fone, \n" +
"          nro_celular, \n" +
"          flag_gera_cod_dependente, \n" +
"          dias_carencia, \n" +
"          perct_fatura, \n" +
"          desconto, \n" +
"          cod_tipo_desconto, \n" +
"          cod_limitador_desconto, \n" +
"          cod_sobreposicao_desconto, \n" +
"          flag_limite_credito, \n" +
"          flag_valor_corrigido, \n" +
"          flag_debito_cupom, \n" +
"          flag_ticket_simplificado, \n" +
"          flag_fixa_promocao, \n" +
"          flg_pbm, \n" +
"          dta_inclusao, \n" +
"          dta_alteracao) \n" +
"       values ( \n" +
"          @codloja, \n" +
"          @scodcliente, \n" +
"          @scodcliente, \n" +
"          @cnpjcpf, \n" +
"          'A', \n" +
"          '1', \n" +
"          @razaosocial, \n" +
"          @razaosocial, \n" +
"          @nrocep, \n" +
"          @nomelogradouro, \n" +
"          @nroimovel, \n" +
"          @complemento, \n" +
"          @bairro, \n" +
"          @municipio, \n" +
"          @uf, \n" +
"          'BRASIL', \n" +
"          @nroddd, \n" +
"          @nrofone, \n" +
"          @nrocelular, \n" +
"          'S', \n" +
"          0, \n" +
"          0, \n" +
"          0, \n" +
"          3, \n" +
"          'S', \n" +
"          'N', \n" +
"          'S', \n" +
"          'S', \n" +
"          'S', \n" +
"          'N', \n" +
"          '', \n" +
"          'N', \n" +
"          GETDATE(), \n" +
"          dateadd(s, 90, getdate()) ) \n" +
" end \n" +
" else \n" +
" begin \n" +
"    \n" +
"    update \n" +
"          tb_cliente \n" +
"       set \n" +
"          cod_loja = @codloja, \n" +
"          status_cliente = 'A', \n" +
"          razao_social = @razaosocial, \n" +
"          nome_fantasia = @razaosocial, \n" +
"          nro_cep = @nrocep, \n" +
"          nome_logradouro = @nomelogradouro, \n" +
"          nro_imovel = @nroimovel, \n" +
"          complemento = @complemento, \n" +
"          bairro = @bairro, \n" +
"          municipio = @municipio, \n" +
"          uf = @uf, \n" +
"          nro_ddd = @nroddd, \n" +
"          nro_fone = @nrofone, \n" +
"          nro_celular = @nrocelular, \n" +
"          dias_carencia = 0, \n" +
"          perct_fatura = 0, \n" +
"          desconto = 0, \n" +
"          cod_tipo_desconto = 3, \n" +
"          cod_limitador_desconto = 'S', \n" +
"          cod_sobreposicao_desconto = 'N', \n" +
"          flag_limite_credito = 'S', \n" +
"          flag_valor_corrigido = 'S', \n" +
"          flag_debito_cupom = 'S', \n" +
"          flag_ticket_simplificado = 'N', \n" +
"          flag_fixa_promocao = '', \n" +
"          flg_pbm = 'N', \n" +
"          dta_alteracao = dateadd(s, 90, getdate()) \n" +
"       where \n" +
"          cod_cliente = @scodcliente and \n" +
"          cnpj_cpf = @cnpjcpf \n" +
" end \n" +
"    \n";
            // The tb_consumidor_princ row is keyed by customer, given consumer code and @cnpjcpf.
            // When it is absent, a row is inserted with dta_cadastro set to now. When it is
            // present, only the address and phone fields are refreshed.
            sSql +=
" if (not exists(select cod_consumidor from tb_consumidor_princ where "+
" cod_cliente = @scodcliente and \n"+
" cod_consumidor = @scodconsumidor and \n"+
" cpf = @cnpjcpf " +
" )) \n" +
" begin \n" +
"    insert into tb_consumidor_princ ( \n" +
"          cod_cliente, \n" +
"          cod_consumidor, \n" +
"          cpf, \n" +
"          nro_cep, \n" +
"          nome_logradouro, \n" +
"          nro_imovel, \n" +
"          compl_logr, \n" +
"          bairro, \n" +
"          municipio, \n" +
"          uf, \n" +
"          nro_fone, \n" +
"          nro_celular, \n" +
"          dta_cadastro ) \n" +
"       values (\n" +
"          @scodcliente, \n" +
"          @sCodConsumidor, \n" +
"          @cnpjcpf, \n" +
"          @nrocep, \n" +
"          @nomelogradouro, \n" +
"          @nroimovel, \n" +
"          @complemento, \n" +
"          @bairro, \n" +
"          @municipio, \n" +
"          @uf, \n" +
"          @nrofone, \n" +
"          @nrocelular, \n" +
"          GETDATE() ) \n" +
" end \n" +
" else \n" +
" begin \n" +
"    update \n" +
"          tb_consumidor_princ \n" +
"       set \n" +
"          nro_cep = @nrocep, \n" +
"          nome_logradouro = @nomelogradouro, \n" +
"          nro_imovel = @nroimovel, \n" +
"          compl_logr = @complemento, \n" +
"          bairro = @bairro, \n" +
"          municipio = @municipio, \n" +
"          uf = @uf, \n" +
"          nro_fone = @nrofone, \n" +
"          nro_celular = @nrocelular \n" +
"       where \n" +
"          cod_cliente = @scodcliente and \n" +
"          cod_consumidor = @scodconsumidor and \n" +
"          cpf = @cnpjcpf \n" +
" end \n" +
"    \n";
            // The tb_consumidor_sec row is keyed by customer, with the consumer code in both
            // cod_consumidor and cod_consumidor_relac. A new row is written with flag 'A', type
            // 'X', limit 0 and the name @razaosocial. An existing row only gets its name,
            // flag_bloqueio and timestamp rewritten.
            sSql +=
" if (not exists(select cod_consumidor_relac from tb_consumidor_sec where " +
" cod_cliente = @scodcliente and \n" +
" cod_consumidor = @scodconsumidor and \n" +
" cod_consumidor_relac = @scodconsumidor " +
" )) \n" +
" begin \n" +
"    insert into tb_consumidor_sec ( \n" +
"          cod_cliente, \n" +
"          cod_consumidor, \n" +
"          cod_consumidor_relac, \n" +
"          cod_dependente, \n" +
"          flag_bloqueio, \n" +
"          cod_tipo_consumidor, \n" +
"          vlr_limite, \n" +
"          nome_consumidor, \n" +
"          dta_ult_alteracao ) \n" +
"       values (\n" +
"          @scodcliente, \n" +
"          @sCodConsumidor, \n" +
"          @sCodConsumidor, \n" +
"          @scodcliente, \n" +
"          'A', \n" +
"          'X', \n" +
"          0, \n" +
"          @razaosocial, \n" +
"          dateadd(s, 90, getdate()) ) \n" +
" end \n" +
" else \n" +
" begin \n" +
"    update \n" +
"          tb_consumidor_sec \n" +
"       set \n" +
"          nome_consumidor = @razaosocial, \n" +
"          flag_bloqueio = 'A', \n" +
"          dta_ult_alteracao = dateadd(s, 90, getdate()) \n" +
"       where \n" +
"          cod_cliente = @scodcliente and \n" +
"          cod_consumidor = @scodconsumidor and \n" +
"          cod_consumidor_relac = @scodconsumidor \n" +
" end \n" +
"    \n";
         }
         return sSql;
      }

      /// <summary>
      /// Registers or refreshes a customer found through a contact, then adds a contact row when
      /// none was found. bParcial only changes the update of an existing customer. When true, the
      /// update leaves address and commercial flags as stored and rewrites store, status, names,
      /// phones and dta_alteracao; when false, it rewrites those too. A new customer is inserted
      /// with the full default set in both modes. The text is built in pieces, and the begin and
      /// end pairs must stay balanced across the appends.
      /// </summary>
      public static string InsertClienteByEmail(bool bParcial) {
         string sSql = "";
         // The defaults mean no match was found: '' for the customer code, -999 for the contact
         // sequence and 1 for the contact type. The lookup below overwrites them only when a row
         // matches.
         sSql +=
" declare \n" +
"    @scodcliente varchar(7), \n" +
"    @sdsccontato varchar(250), \n"+
"    @scodtipocontato decimal(10), \n"+
"    @snscontato decimal(10)\n"+
" set @scodcliente = '' \n" +
" set @sdsccontato = '' \n" +
" set @scodtipocontato = 1 \n" +
" set @snscontato = -999 \n" +
"     \n";
         // Fills the four variables from a customer and one of its contacts, chosen by top 1
         // without order. A customer without a matching contact is excluded by the WHERE, so the
         // code and the contact fields are always filled from the same row.
         sSql +=
" select \n" +
"       @scodcliente = c.cod_cliente, \n" +
"       @sdsccontato = co.dsc_contato, \n" +
"       @scodtipocontato = co.cod_tipo_contato, \n" +
"       @snscontato = co.ns_contato \n" +
"    from \n" +
"       tb_cliente c \n" +
"    left outer join \n" +
"       tb_contato co on \n" +
"          co.cod_cliente = c.cod_cliente and \n" +
"          co.ns_contato = \n" +
"             (select top 1 ns_contato from tb_contato \n" +
"                where \n" +
"                   cod_cliente = c.cod_cliente and \n" +
"                   nome_contato like '%@nomecontato%') \n" +
"    where \n" +
"       co.nome_contato like '%@nomecontato%'  \n";
         // With no customer found, the lowest unused integer code from 1 upward is taken, using
         // the same probe as InsertCliente. If probing passes 9999999, the loop ends on '9999999'.
         sSql +=
" if ((@scodcliente is null) or (@scodcliente = '')) \n" +
" begin \n" +
"    -- codigo do cliente\n" +
"    declare @ICOD int, @SAUX varchar(7) \n" +
"    \n" +
"    select @ICOD = 1, @SAUX = '' \n" +
"    \n" +
"    while @SAUX = '' \n" +
"    begin \n" +
"       if not exists( select cod_cliente from tb_cliente where cod_cliente = convert(varchar, @ICOD) ) \n" +
"       begin \n" +
"          select @SAUX = convert(varchar, @ICOD) \n" +
"       end \n" +
"       else \n" +
"       begin \n" +
"          if @ICOD > 9999999 \n" +
"          begin \n" +
"             select @SAUX = '9999999' \n" +
"          end \n" +
"          select @ICOD = @ICOD + 1 \n" +
"       end \n" +
"    end \n" +
"    set @scodcliente = @SAUX \n" +
" \n" +
" end \n" +
"    \n";
         // Opens the block that covers the customer upsert and the contact step. The end appended
         // just before the method returns closes it.
         sSql +=
" if ((@scodcliente is not null) and (@scodcliente != '')) \n" +
" begin \n";
         // Existence is tested by code here, and the update below matches on cod_cliente only.
         // @cnpjcpf is written on insert but is never used to find the row.
         sSql +=
"    if (not exists(select cod_cliente from tb_cliente where cod_cliente = @scodcliente)) \n" +
"    begin \n" +
"       insert into tb_cliente ( \n" +
"             cod_loja, \n" +
"             cod_cliente, \n" +
"             senha, \n" +
"             cnpj_cpf, \n" +
"             status_cliente, \n" +
"             cod_tipo_cliente, \n" +
"             razao_social, \n" +
"             nome_fantasia, \n" +
"             nro_cep, \n" +
"             nome_logradouro, \n" +
"             nro_imovel, \n" +
"             complemento, \n" +
"             bairro, \n" +
"             municipio, \n" +
"             uf, \n" +
"             pais, \n" +
"             nro_ddd, \n" +
"             nro_fone, \n" +
"             nro_celular, \n" +
"             flag_gera_cod_dependente, \n" +
"             dias_carencia, \n" +
"             perct_fatura, \n" +
"             desconto, \n" +
"             cod_tipo_desconto, \n" +
"             cod_limitador_desconto, \n" +
"             cod_sobreposicao_desconto, \n" +
"             flag_limite_credito, \n" +
"             flag_valor_corrigido, \n" +
"             flag_debito_cupom, \n" +
"             flag_ticket_simplificado, \n" +
"             flag_fixa_promocao, \n" +
"             flg_pbm, \n" +
"             dta_inclusao, \n" +
"             dta_alteracao) \n" +
"          values ( \n" +
"             @codloja, \n" +
"             @scodcliente, \n" +
"             @scodcliente, \n" +
"             @cnpjcpf, \n" +
"             'A', \n" +
"             '1', \n" +
"             @razaosocial, \n" +
"             @razaosocial, \n" +
"             @nrocep, \n" +
"             @nomelogradouro, \n" +
"             @nroimovel, \n" +
"             @complemento, \n" +
"             @bairro, \n" +
"             @municipio, \n" +
"             @uf, \n" +
"             'BRASIL', \n" +
"             @nroddd, \n" +
"             @nrofone, \n" +
"             @nrocelular, \n" +
"             'S', \n" +
"             0, \n" +
"             0, \n" +
"             0, \n" +
"             3, \n" +
"             'S', \n" +
"             'N', \n" +
"             'S', \n" +
"             'S', \n" +
"             'S', \n" +
"             'N', \n" +
"             '', \n" +
"             'N', \n" +
"             GETDATE(), \n" +
"             dateadd(s, 90, getdate()) ) \n" +
"    end \n" +
"    else \n" +
"    begin \n" +
"       update \n" +
"             tb_cliente \n" +
"          set \n" +
"             cod_loja = @codloja, \n" +
"             status_cliente = 'A', \n" +
"             razao_social = @razaosocial, \n" +
"             nome_fantasia = @razaosocial, \n";
         // The optional set items each end with a comma and sit between nome_fantasia and nro_ddd.
         // The set list is therefore valid whether or not they are appended.
         if (!bParcial) {
            // dias_carencia through flg_pbm receive the same constants the insert above writes for
            // a new customer.
            sSql +=
"             nro_cep = @nrocep, \n" +
"             nome_logradouro = @nomelogradouro, \n" +
"             nro_imovel = @nroimovel, \n" +
"             complemento = @complemento, \n" +
"             bairro = @bairro, \n" +
"             municipio = @municipio, \n" +
"             uf = @uf, \n" +
"             dias_carencia = 0, \n" +
"             perct_fatura = 0, \n" +
"             desconto = 0, \n" +
"             cod_tipo_desconto = 3, \n" +
"             cod_limitador_desconto = 'S', \n" +
"             cod_sobreposicao_desconto = 'N', \n" +
"             flag_limite_credito = 'S', \n" +
"             flag_valor_corrigido = 'S', \n" +
"             flag_debito_cupom = 'S', \n" +
"             flag_ticket_simplificado = 'N', \n" +
"             flag_fixa_promocao = '', \n" +
"             flg_pbm = 'N', \n";
         }
         // Phones and dta_alteracao (now plus 90 seconds) are rewritten in both modes, and the row
         // is still found by code alone.
         sSql +=
"             nro_ddd = @nroddd, \n" +
"             nro_fone = @nrofone, \n" +
"             nro_celular = @nrocelular, \n" +
"             dta_alteracao = dateadd(s, 90, getdate()) \n" +
"          where \n" +
"             cod_cliente = @scodcliente \n" +
"    end \n" +
"    \n";
         // Repeats the non-empty code test inside the outer block, so the contact step runs only
         // for a resolved customer.
         sSql +=
"    if ((@scodcliente is not null) and (@scodcliente != '')) \n" +
"    begin \n";
         // A contact sequence that is still -999, null or not positive means no contact was found.
         // The next ns_contato for the customer is then max + 1, or 1 when it has none; for
         // example, 1 and 4 existing give 5. The insert uses the caller's @dsccontato and
         // @codtipocontato. It does not use the @sdsccontato and @scodtipocontato variables filled
         // by the lookup.
         sSql +=
"       if ((@snscontato is null) or (@snscontato <= 0)) \n" +
"       begin \n" +
"          set @snscontato = \n" +
"             (select \n" +
"                   (isnull(max(ns_contato), 0) + 1) as codigo \n" +
"                 from tb_contato \n" +
"                 where \n" +
"                    cod_cliente = @scodcliente) \n" +
"    \n" +
"          -- se pegou o codigo seq do contato, inserir \n" +
"          if (\n" +
"                (@snscontato is not null) and \n" +
"                (@snscontato > 0) \n" +
"             ) \n" +
"          begin \n" +
"             insert into tb_contato ( \n" +
"                   cod_cliente, \n" +
"                   nome_contato, \n" +
"                   dsc_contato, \n" +
"                   ns_contato, \n" +
"                   cod_tipo_contato ) \n" +
"                values (\n" +
"                   @scodcliente, \n" +
"                   '@nomecontato', \n" +
"                   @dsccontato, \n" +
"                   @snscontato, \n" +
"                   @codtipocontato ) \n" +
"          end \n" +
"    \n" +
"       end \n" +
"    end \n" +
"    \n";
         // Closes the block opened before the customer upsert. Without this end, or without the
         // matching begin, the batch does not parse.
         sSql +=
" end \n" +
"    \n";

         return sSql;
      }

      /// <summary>
      /// Variant for callers that already know the customer code and the contact sequence, so no
      /// free-code search or numbering runs. The code is written as a literal through QuotedStr,
      /// and the sequence is written as a quoted literal after EscaparAspas. bParcial affects the
      /// update exactly as in the other overload. The contact row is added only when the customer
      /// has no contact matching the name condition.
      /// </summary>
      public static string InsertClienteByEmail(bool bParcial, string sCodCliente, string sNsContato) {
         string sSql = "";
         // With either value null or empty, the if body is skipped and the empty string is
         // returned.
         if ((!string.IsNullOrEmpty(sCodCliente)) && (!string.IsNullOrEmpty(sNsContato))) {
            // para permitir um valor nos codigos, por causadas consultas externas que nao tem como buscar seq de codigos
            sSql =
"" +
" declare @scodcliente varchar(7) \n" +
" set @scodcliente = " + Auxiliares.Publicas.objSTR.QuotedStr(sCodCliente, true) + " \n" +
"    \n";
            // The insert or update is keyed by the given code alone; @cnpjcpf is only written, and
            // only on insert.
            sSql +=
" if (not exists(select cod_cliente from tb_cliente where cod_cliente = @scodcliente)) \n" +
" begin \n" +
"    \n" +
"    insert into tb_cliente ( \n" +
"          cod_loja, \n" +
"          cod_cliente, \n" +
"          senha, \n" +
"          cnpj_cpf, \n" +
"          status_cliente, \n" +
"          cod_tipo_cliente, \n" +
"          razao_social, \n" +
"          nome_fantasia, \n" +
"          nro_cep, \n" +
"          nome_logradouro, \n" +
"          nro_imovel, \n" +
"          complemento, \n" +
"          bairro, \n" +
"          municipio, \n" +
"          uf, \n" +
"          pais, \n" +
"          nro_ddd, \n" +
"          nro_fone, \n" +
"          nro_celular, \n" +
"          flag_gera_cod_dependente, \n" +
"          dias_carencia, \n" +
"          perct_fatura, \n" +
"          desconto, \n" +
"          cod_tipo_desconto, \n" +
"          cod_limitador_desconto, \n" +
"          cod_sobreposicao_desconto, \n" +
"          flag_limite_credito, \n" +
"          flag_valor_corrigido, \n" +
"          flag_debito_cupom, \n" +
"          flag_ticket_simplificado, \n" +
"          flag_fixa_promocao, \n" +
"          flg_pbm, \n" +
"          dta_inclusao, \n" +
"          dta_alteracao) \n" +
"       values ( \n" +
"          @codloja, \n" +
"          @scodcliente, \n" +
"          @scodcliente, \n" +
"          @cnpjcpf, \n" +
"          'A', \n" +
"          '1', \n" +
"          @razaosocial, \n" +
"          @razaosocial, \n" +
"          @nrocep, \n" +
"          @nomelogradouro, \n" +
"          @nroimovel, \n" +
"          @complemento, \n" +
"          @bairro, \n" +
"          @municipio, \n" +
"          @uf, \n" +
"          'BRASIL', \n" +
"          @nroddd, \n" +
"          @nrofone, \n" +
"          @nrocelular, \n" +
"          'S', \n" +
"          0, \n" +
"          0, \n" +
"          0, \n" +
"          3, \n" +
"          'S', \n" +
"          'N', \n" +
"          'S', \n" +
"          'S', \n" +
"          'S', \n" +
"          'N', \n" +
"          '', \n" +
"          'N', \n" +
"          GETDATE(), \n" +
"          dateadd(s, 90, getdate()) ) \n" +
" end \n" +
" else \n" +
" begin \n" +
"    \n" +
"    update \n" +
"          tb_cliente \n" +
"       set \n" +
"          cod_loja = @codloja, \n" +
"          status_cliente = 'A', \n" +
"          razao_social = @razaosocial, \n" +
"          nome_fantasia = @razaosocial, \n";
            // The optional assignments end with commas and fall between nome_fantasia and nro_ddd,
            // so the set list stays valid in both modes.
            if (!bParcial) {
               sSql +=
"             nro_cep = @nrocep, \n" +
"             nome_logradouro = @nomelogradouro, \n" +
"             nro_imovel = @nroimovel, \n" +
"             complemento = @complemento, \n" +
"             bairro = @bairro, \n" +
"             municipio = @municipio, \n" +
"             uf = @uf, \n" +
"             dias_carencia = 0, \n" +
"             perct_fatura = 0, \n" +
"             desconto = 0, \n" +
"             cod_tipo_desconto = 3, \n" +
"             cod_limitador_desconto = 'S', \n" +
"             cod_sobreposicao_desconto = 'N', \n" +
"             flag_limite_credito = 'S', \n" +
"             flag_valor_corrigido = 'S', \n" +
"             flag_debito_cupom = 'S', \n" +
"             flag_ticket_simplificado = 'N', \n" +
"             flag_fixa_promocao = '', \n" +
"             flg_pbm = 'N', \n";
            }
            // This tail of the update runs in both modes and closes the if/else on the customer
            // row.
            sSql +=
"          nro_ddd = @nroddd, \n" +
"          nro_fone = @nrofone, \n" +
"          nro_celular = @nrocelular, \n" +
"          dta_alteracao = dateadd(s, 90, getdate()) \n" +
"       where \n" +
"          cod_cliente = @scodcliente \n" +
" end \n" +
"    \n";
            // top 1 inside not exists does not change the outcome; only whether some row matches
            // counts.
            sSql +=
" if (not exists(select top 1 cod_cliente from tb_contato where "+
" cod_cliente = @scodcliente and \n"+
" nome_contato like '%@nomecontato%' " +
" )) \n" +
" begin \n" +
"    insert into tb_contato ( \n" +
"          cod_cliente, \n" +
"          nome_contato, \n" +
"          dsc_contato, \n" +
"          ns_contato, \n" +
"          cod_tipo_contato ) \n" +
"       values (\n" +
"          @scodcliente, \n" +
"          '@nomecontato', \n" +
"          @dsccontato, \n" +
"          '" + EscaparAspas(sNsContato) + "', \n" +
"          @codtipocontato ) \n" +
" end \n" +
"    \n";
         }
         return sSql;
      }

      // busca os dados do consumidor por CPF, depois email
      public static string InsertClienteCPF_Email() {
         // Resolves a customer by document first and e-mail second, creating the customer, its
         // main consumer and the e-mail contact as needed. It returns one row with cod_cliente.
         // The lookup keys come from @sys_cnpj_cpf, @sys_nome_contato and @sys_cod_tipo_contato.
         // The written values use @cnpjcpf, @codloja, @razaosocial and the address and phone
         // names, so the caller binds both sets. With neither a document nor an e-mail, throw
         // raises error 990010 and the batch stops before any write.
         string sSql = "";

         // A document match fills the customer and any one of its consumers. An e-mail match fills
         // separate contact variables from the most recently changed contact whose nome_contato
         // contains the text. The e-mail customer is used only when the document found none. A
         // still-empty code gets the lowest free integer from 1. The customer is then inserted or
         // fully updated by code. A missing consumer code is derived as in InsertCliente. The
         // consumer tables only receive inserts for missing rows, with the princ row keyed by
         // customer and consumer without cpf.
         sSql +=
"" +
" -- variaveis que vem do sistema para serem trabalhadas (consulta chave) \n" +
" declare \n" +
"    @nome_contato varchar(max), \n" +
"    @cnpj_cpf varchar(20), \n" +
"    @scodtipocontato decimal(10) \n" +
" \n" +
" set @nome_contato = @sys_nome_contato \n" +
" set @cnpj_cpf = @sys_cnpj_cpf \n" +
" set @scodtipocontato = @sys_cod_tipo_contato \n" +
" \n" +
" declare \n" +
"    @scodcliente varchar(7), \n" +
"    @scodclientecontato varchar(7), \n" +
"    @scodconsumidor varchar(20), \n" +
"    @scodconsumidorcontato varchar(20), \n" +
"    @sdsccontato varchar(250), \n" +
"    @snscontato decimal(10) \n" +
" set @scodcliente = '' \n" +
" set @scodclientecontato = '' \n" +
" set @scodconsumidor = '' \n" +
" set @scodconsumidorcontato = '' \n" +
" set @sdsccontato = 'ECOMMERCE' \n" +
" set @snscontato = -999 \n" +
" \n" +
" -- prioridade cnpjcpf \n" +
" if ((@cnpj_cpf is not null) and (@cnpj_cpf <> '')) \n" +
" begin \n" +
"    select top 1 \n" +
"          @scodcliente = cdt.cod_cliente, \n" +
"          @scodconsumidor = fcl.cod_consumidor \n" +
"       from \n" +
"          tb_cliente cdt with(nolock) \n" +
"       outer apply \n" +
"       ( \n" +
"          select top 1 cod_consumidor \n" +
"          from tb_consumidor_princ fcl with(nolock) \n" +
"          where \n" +
"             cdt.cod_cliente = fcl.cod_cliente \n" +
"       ) as fcl \n" +
"    where \n" +
"       cdt.cnpj_cpf = @cnpj_cpf \n" +
" \n" +
" end \n" +
" else \n" +
" begin \n" +
"    -- se nao veio cnpjcpj ou email, dar erro \n" +
"    if ((@nome_contato is null) or (@nome_contato = '')) \n" +
"    begin \n" +
"       throw 990010, 'Necessario CNPJ/CPF ou Email para Consulta', 1 \n" +
" \n" +
"    end \n" +
" \n" +
" end \n" +
" -- email \n" +
" if ((@nome_contato is not null) and (@nome_contato <> '')) \n" +
" begin \n" +
"    select top 1 \n" +
"          @scodclientecontato = cto.cod_cliente, \n" +
"          @scodconsumidorcontato = fcl.cod_consumidor, \n" +
"          @sdsccontato = cto.dsc_contato, \n" +
"          @scodtipocontato = cto.cod_tipo_contato, \n" +
"          @snscontato = cto.ns_contato \n" +
"       from \n" +
"          tb_contato cto with (nolock) \n" +
"       outer apply \n" +
"       ( \n" +
"          select top 1 cod_consumidor \n" +
"          from tb_consumidor_princ fcl with(nolock) \n" +
"          where \n" +
"             cto.cod_cliente = fcl.cod_cliente \n" +
"       ) as fcl \n" +
"    where \n" +
"       cto.nome_contato like '%' + @nome_contato + '%' \n" +
"    order by \n" +
"       cto.dta_ult_alteracao desc \n" +
" \n" +
" end \n" +
" \n" +
" -- se nao achou cliente por cpf, mas achou por email \n" +
" if ((@scodcliente is null) or (@scodcliente = '')) \n" +
" begin \n" +
"    if ((@scodclientecontato is not null) and (@scodclientecontato <> '')) \n" +
"    begin \n" +
"       set @scodcliente = @scodclientecontato \n" +
"       set @scodconsumidor = @scodconsumidorcontato \n" +
"    end \n" +
" end \n" +
" \n" +
" if ((@scodcliente is null) or (@scodcliente = '')) \n" +
" begin \n" +
"    -- codigo do cliente \n" +
"    declare @ICOD int, @SAUX varchar(7) \n" +
" \n" +
"    select @ICOD = 1, @SAUX = '' \n" +
" \n" +
"    while @SAUX = '' \n" +
"    begin \n" +
"       if not exists( select cod_cliente from tb_cliente where cod_cliente = convert(varchar, @ICOD) ) \n" +
"       begin \n" +
"          select @SAUX = convert(varchar, @ICOD) \n" +
"       end \n" +
"       else \n" +
"       begin \n" +
"          if @ICOD > 9999999 \n" +
"          begin \n" +
"             select @SAUX = '9999999' \n" +
"          end \n" +
"          select @ICOD = @ICOD + 1 \n" +
"       end \n" +
"    end \n" +
"    set @scodcliente = @SAUX \n" +
" \n" +
" end \n" +
" \n" +
" -- cadastrar cliente\n" +
" if ((@scodcliente is not null) and (@scodcliente != '')) \n" +
" begin \n" +
"    if (not exists(select cod_cliente from tb_cliente where cod_cliente = @scodcliente)) \n" +
"    begin \n" +
"       insert into tb_cliente ( \n" +
"             cod_loja, \n" +
"             cod_cliente, \n" +
"             senha, \n" +
"             cnpj_cpf, \n" +
"             status_cliente, \n" +
"             cod_tipo_cliente, \n" +
"             razao_social, \n" +
"             nome_fantasia, \n" +
"             nro_cep, \n" +
"             nome_logradouro, \n" +
"             nro_imovel, \n" +
"             complemento, \n" +
"             bairro, \n" +
"             municipio, \n" +
"             uf, \n" +
"             pais, \n" +
"             nro_ddd, \n" +
"             nro_fone, \n" +
"             nro_celular, \n" +
"             flag_gera_cod_dependente, \n" +
"             dias_carencia, \n" +
"             perct_fatura, \n" +
"             desconto, \n" +
"             cod_tipo_desconto, \n" +
"             cod_limitador_desconto, \n" +
"             cod_sobreposicao_desconto, \n" +
"             flag_limite_credito, \n" +
"             flag_valor_corrigido, \n" +
"             flag_debito_cupom, \n" +
"             flag_ticket_simplificado, \n" +
"             flag_fixa_promocao, \n" +
"             flg_pbm, \n" +
"             dta_inclusao, \n" +
"             dta_alteracao) \n" +
"          values ( \n" +
"             @codloja, \n" +
"             @scodcliente, \n" +
"             @scodcliente, \n" +
"             @cnpjcpf, \n" +
"             'A', \n" +
"             '1', \n" +
"             @razaosocial, \n" +
"             @razaosocial, \n" +
"             @nrocep, \n" +
"             @nomelogradouro, \n" +
"             @nroimovel, \n" +
"             @complemento, \n" +
"             @bairro, \n" +
"             @municipio, \n" +
"             @uf, \n" +
"             'BRASIL', \n" +
"             @nroddd, \n" +
"             @nrofone, \n" +
"             @nrocelular, \n" +
"             'S', \n" +
"             0, \n" +
"             0, \n" +
"             0, \n" +
"             3, \n" +
"             'S', \n" +
"             'N', \n" +
"             'S', \n" +
"             'S', \n" +
"             'S', \n" +
"             'N', \n" +
"             '', \n" +
"             'N', \n" +
"             GETDATE(), \n" +
"             dateadd(s, 90, getdate()) ) \n" +
"    end \n" +
"    else \n" +
"    begin \n" +
"       update \n" +
"             tb_cliente \n" +
"          set \n" +
"             cod_loja = @codloja, \n" +
"             status_cliente = 'A', \n" +
"             razao_social = @razaosocial, \n" +
"             nome_fantasia = @razaosocial, \n" +
"             nro_cep = @nrocep, \n" +
"             nome_logradouro = @nomelogradouro, \n" +
"             nro_imovel = @nroimovel, \n" +
"             complemento = @complemento, \n" +
"             bairro = @bairro, \n" +
"             municipio = @municipio, \n" +
"             uf = @uf, \n" +
"             nro_ddd = @nroddd, \n" +
"             nro_fone = @nrofone, \n" +
"             nro_celular = @nrocelular, \n" +
"             dias_carencia = 0, \n" +
"             perct_fatura = 0, \n" +
"             desconto = 0, \n" +
"             cod_tipo_desconto = 3, \n" +
"             cod_limitador_desconto = 'S', \n" +
"             cod_sobreposicao_desconto = 'N', \n" +
"             flag_limite_credito = 'S', \n" +
"             flag_valor_corrigido = 'S', \n" +
"             flag_debito_cupom = 'S', \n" +
"             flag_ticket_simplificado = 'N', \n" +
"             flag_fixa_promocao = '', \n" +
"             flg_pbm = 'N', \n" +
"             dta_alteracao = dateadd(s, 90, getdate()) \n" +
"          where \n" +
"             cod_cliente = @scodcliente \n" +
"    end \n" +
" \n" +
"    if ((@scodconsumidor is null) or (@scodconsumidor = '')) \n" +
"    begin \n" +
"       set @scodconsumidor = \n" +
"          (select \n" +
"                (isnull(max(cast(substring(cod_dependente, 1, 10) as bigint)), 0) + 1) as codigo \n" +
"              from tb_consumidor_sec \n" +
"              where \n" +
"                 isnumeric(cod_dependente) > 0 and \n" +
"                 cod_consumidor = cod_consumidor_relac and \n" +
"                 cod_cliente = @scodcliente and \n" +
"                 cod_dependente not like'%,%' and \n" +
"                 cod_dependente not like'%.%' and \n" +
"                 cod_dependente not like'% %') \n" +
"    end \n" +
" \n" +
"    if (\n" +
"          (@scodconsumidor is not null) and \n" +
"          (@scodconsumidor != '') and \n" +
"          (not exists(select cod_consumidor from tb_consumidor_princ where \n" +
"             cod_cliente = @scodcliente and \n" +
"             cod_consumidor = @scodconsumidor )) \n" +
"       ) \n" +
"    begin \n" +
"       insert into tb_consumidor_princ ( \n" +
"             cod_cliente, \n" +
"             cod_consumidor, \n" +
"             cpf, \n" +
"             nro_cep, \n" +
"             nome_logradouro, \n" +
"             nro_imovel, \n" +
"             compl_logr, \n" +
"             bairro, \n" +
"             municipio, \n" +
"             uf, \n" +
"             nro_fone, \n" +
"             nro_celular, \n" +
"             dta_cadastro ) \n" +
"          values (\n" +
"             @scodcliente, \n" +
"             @scodconsumidor, \n" +
"             @cnpjcpf, \n" +
"             @nrocep, \n" +
"             @nomelogradouro, \n" +
"             @nroimovel, \n" +
"             @complemento, \n" +
"             @bairro, \n" +
"             @municipio, \n" +
"             @uf, \n" +
"             @nrofone, \n" +
"             @nrocelular, \n" +
"             getdate() ) \n" +
"    end \n" +
"    --else \n" +
"    --begin \n" +
"       --update \n" +
"       --      tb_consumidor_princ \n" +
"       --   set \n" +
"       --      nro_cep = @nrocep, \n" +
"       --      nome_logradouro = @nomelogradouro, \n" +
"       --      nro_imovel = @nroimovel, \n" +
"       --      compl_logr = @complemento, \n" +
"       --      bairro = @bairro, \n" +
"       --      municipio = @municipio, \n" +
"       --      uf = @uf, \n" +
"       --      nro_fone = @nrofone, \n" +
"       --      nro_celular = @nrocelular \n" +
"       --   where \n" +
"       --      cod_cliente = @scodcliente and \n" +
"       --      cod_consumidor = @scodconsumidor and \n" +
"       --      cpf = @cnpjcpf \n" +
"    --end \n" +
" \n" +
"    if (\n" +
"          (@scodconsumidor is not null) and \n" +
"          (@scodconsumidor != '') and \n" +
"          (not exists(select cod_consumidor from tb_consumidor_sec where \n" +
"             cod_cliente = @scodcliente and \n" +
"             cod_consumidor = @scodconsumidor and \n" +
"             cod_consumidor_relac = @scodconsumidor)) \n" +
"       ) \n" +
"    begin \n" +
"       insert into tb_consumidor_sec ( \n" +
"             cod_cliente, \n" +
"             cod_consumidor, \n" +
"             cod_consumidor_relac, \n" +
"             cod_dependente, \n" +
"             flag_bloqueio, \n" +
"             cod_tipo_consumidor, \n" +
"             vlr_limite, \n" +
"             nome_consumidor, \n" +
"             dta_ult_alteracao ) \n" +
"          values (\n" +
"             @scodcliente, \n" +
"             @scodconsumidor, \n" +
"             @scodconsumidor, \n" +
"             @scodcliente, \n" +
"             'A', \n" +
"             'X', \n" +
"             0, \n" +
"             @razaosocial, \n" +
"             dateadd(s, 90, getdate()) ) \n" +
"    end \n" +
"    --else \n" +
"    --begin \n" +
"    --   update \n" +
"    --         tb_consumidor_sec \n" +
"    --      set \n" +
"    --         nome_consumidor = @razaosocial, \n" +
"    --         flag_bloqueio = 'A', \n" +
"    --         dta_ult_alteracao = dateadd(s, 90, getdate()) \n" +
"    --      where \n" +
"    --         cod_cliente = @scodcliente and \n" +
"    --         cod_consumidor = @scodconsumidor and \n" +
"    --         cod_consumidor_relac = @scodconsumidor \n" +
"    --end \n" +
" \n" +
" end \n" +
" \n" +
" -- cadastrar email caso venha e nao exista \n" +
" if ((@nome_contato is not null) and (@nome_contato <> '')) \n" +
" begin \n" +
"    -- cadastrar email \n" +
"    if ((@snscontato is null) or (@snscontato = -999)) \n" +
"    begin \n" +
"       insert into tb_contato ( \n" +
"             cod_cliente, \n" +
"             cod_loja, \n" +
"             nome_contato, \n" +
"             dsc_contato, \n" +
"             ns_contato, \n" +
"             cod_tipo_contato, \n" +
"             dta_ult_alteracao ) \n" +
"          values ( \n" +
"             @scodcliente, \n" +
"             @codloja, \n" +
"             @nome_contato, \n" +
"             @sdsccontato, \n" +
"             (select (isnull(max(ns_contato), 0) + 1) from tb_contato where cod_cliente = @scodcliente), \n" +
"             @scodtipocontato, \n" +
"             getdate() \n" +
"          ) \n" +
"    end \n" +
" end \n" +
" \n" +
" select @scodcliente as cod_cliente\n" +
" \n";

         // The e-mail contact is inserted only while @snscontato is still -999 or null, meaning no
         // contact matched at all. If the e-mail already belongs to another customer, nothing is
         // added for this one. The new sequence is the customer's max ns_contato plus one, and
         // dsc_contato defaults to 'ECOMMERCE'. The closing select is the batch's only result set:
         // one row with one column, cod_cliente.
         return sSql;
      }

      public static string SelectVendasQuitadas() {
         string sSql =
"" +
" select \n" +
"       ecomc.nro_orcamento, \n" +
"       ecomc.dta_orcamento,  \n" +
"       ecomc.nro_ecommerce, \n" +
"       ecomc.ide_pedido, \n" +
"       ecomc.ide_pedido_remessa, \n" +
"       ecomc.vlr_venda, \n" +
"       ecomc.vlr_itens, \n" +
"       ecomc.vlr_descontos, \n" +
"       ecomc.vlr_frete, \n" +
"       ecomc.vlr_taxa, \n" +
"       vd1.coo, \n" +
"       vd1.cod_terminal, \n" +
"       cfec.nro_serie as nro_serie_cfe, \n" +
"       cfec.nro_controle, \n" +
"       cfec.key_acesso, \n" +
"       nta.nro_serie as nro_serie_nfe, \n" +
"       nta.nro_nota, \n" +
"       nta.key_eletronica \n" +
"    from \n" +
"       tb_vendas vd1 \n" +
"    inner join \n" +
"       tb_ecomc ecomc \n" +
"    on \n" +
"       vd1.cod_loja = ecomc.cod_loja and \n" +
"       vd1.nro_orcamento = ecomc.nro_orcamento and \n" +
"       vd1.dta_orcamento = ecomc.dta_orcamento \n" +
"    inner join \n" +
"       tb_orcamentos pro \n" +
"    on \n" +
"       vd1.cod_loja = pro.cod_loja and \n" +
"       vd1.nro_orcamento = pro.nro_orcamento and \n" +
"       vd1.dta_orcamento = pro.dta_orcamento \n" +
"    left outer join \n" +
"       tb_cfec cfec \n" +
"    on \n" +
"       vd1.cod_loja = cfec.cod_loja and \n" +
"       vd1.nro_venda = cfec.nro_venda and \n" +
"       vd1.dta_hra_venda = cfec.dta_hra_venda \n" +
"    left outer join \n" +
"       tb_nota nta \n" +
"    on \n" +
"       nta.cod_loja = vd1.cod_loja and \n" +
"       nta.ide_nota = vd1.ide_nota and \n" +
"       convert(varchar(10), nta.dta_hra_nota, 112) = convert(varchar(10), vd1.dta_hra_venda, 112) \n" +
"    where \n" +
"       vd1.cod_loja = @codloja and \n" +
"       vd1.sts_venda in ('A', 'Q') and \n" +
"       ecomc.sts_ecommerce = 'D' and \n" +
"       ecomc.cod_ecommerce = @codecommerce \n" +
"    \n";

         return sSql;
      }
      public static string SelectPedidosBaixados() {
         string sSql =
"" +
" select \n" +
"       ecomc.nro_orcamento, \n" +
"       ecomc.dta_orcamento,  \n" +
"       ecomc.nro_ecommerce, \n" +
"       ecomc.ide_pedido, \n" +
"       ecomc.ide_pedido_remessa \n" +
"    from \n" +
"       tb_ecomc ecomc \n" +
"    where \n" +
"       ecomc.cod_loja = @codloja and \n" +
"       ecomc.nro_ecommerce = @nroecommerce and \n" +
"       ecomc.cod_ecommerce = @codecommerce \n" +
"    \n";

         return sSql;
      }
      public static string SelectVendasJaBaixadas() {
         string sSql =
"" +
" select distinct \n" +
"       isnull(ecomc.sts_ecommerce, '') as sts_ecomc, \n" +
"       isnull(ecomd.sts_ecommerce, '') as sts_ecomd, \n" +
"       isnull(orc.STS_ORCAMENTO, '') as sts_orc \n" +
"    from \n" +
"       tb_ecomc ecomc \n" +
"    left outer join tb_ecomd ecomd on \n" +
"       ecomd.cod_loja = ecomc.cod_loja and \n" +
"       ecomd.dta_orcamento = ecomc.dta_orcamento and \n" +
"       ecomd.nro_orcamento = ecomc.nro_orcamento and \n" +
"       ecomd.nro_ecommerce = ecomc.nro_ecommerce \n" +
"    left outer join tb_orcamentos orc on \n" +
"       orc.COD_LOJA = ecomc.cod_loja and \n" +
"       orc.DTA_ORCAMENTO = ecomc.dta_orcamento and \n" +
"       orc.NRO_ORCAMENTO = ecomc.nro_orcamento \n" +
"    where \n" +
"       ecomc.cod_loja = @codloja and \n" +
"       ecomc.nro_ecommerce = @nroecommerce \n" +
"    \n";

         return sSql;
      }

      public static string SelectVendasParaRastreioRetirada() {
         string sSql =
"" +
" select \n" +
"       ecomc.nro_orcamento, \n" +
"       ecomc.dta_orcamento, \n" +
"       ecomc.cod_ecommerce, \n" +
"       ecomc.nro_ecommerce, \n" +
"       ecomc.ide_pedido, \n" +
"       ecomc.vlr_venda, \n" +
"       vd1.dta_hra_venda, \n" +
"       vd1.nro_venda, \n" +
"       isnull(ecomd.ide_transportadora, '') as ide_transportadora, \n" +
"       isnull(ecomd.dsc_transportadora, '') as dsc_transportadora, \n" +
"       isnull(ecomd.nro_track, '') as nro_track, \n" +
"       isnull(ecomd.sts_track, '') as sts_track \n" +
"    from \n" +
"       tb_ecomc ecomc with(nolock) \n" +
"    outer apply \n" +
"    ( \n" +
"       select top 1 \n" +
"          ide_transportadora, dsc_transportadora, nro_track, sts_track \n" +
"       from tb_ecomd ecomd with(nolock) \n" +
"       where \n" +
"          ecomc.cod_loja = ecomd.cod_loja \n" +
"          and ecomc.dta_orcamento = ecomd.dta_orcamento \n" +
"          and ecomc.nro_orcamento = ecomd.nro_orcamento \n" +
"          and ecomc.cod_ecommerce = ecomd.cod_ecommerce \n" +
"    ) as ecomd \n" +
"    left outer join tb_vendas vd1 with(nolock) on \n" +
"       ecomc.cod_loja = vd1.cod_loja \n" +
"       and ecomc.dta_orcamento = vd1.dta_orcamento \n" +
"       and ecomc.nro_orcamento = vd1.nro_orcamento \n" +
"    where \n" +
"       ecomc.cod_loja = @codloja \n" +
"       and ecomc.cod_ecommerce = @codecommerce \n" +
"       and ecomc.sts_ecommerce = 'Q' \n" +
"       and isnull(ecomc.ide_recibo_pedido, '') <> '' \n" +
"       and isnull(ecomd.sts_track, '') <> 'T' \n" +
"       and vd1.sts_venda in ('A', 'Q') \n" +
"       and vd1.dta_hra_venda >= dateadd(month, -6, getdate()) \n" +
"    order by vd1.dta_hra_venda \n" +
" \n";

         return sSql;
      }

      public static string SelectVendasCorreios(string sNro_Track, string sSts_track, string sIde_plp = "") {
         string sSql = "";
         // cross apply keeps only orders that have items. Inside it, the window sums run over the
         // order's item rows before top 1 picks one. qtd_produto and qtd_peso are therefore order
         // totals, while product and values come from a single item. Example: quantities 2 and 3
         // with weights 0.5 and 1.2 give qtd_produto 5 and qtd_peso 1.7.
         sSql +=
"" +
" select \n" +
"       ecomc.nro_orcamento, \n" +
"       ecomc.dta_orcamento,  \n" +
"       ecomc.nro_ecommerce, \n" +
"       ecomc.ide_pedido, \n" +
"       ecomc.vlr_venda, \n" +
"       ecomc.vlr_itens, \n" +
"       ecomc.vlr_descontos, \n" +
"       ecomc.vlr_frete, \n" +
"       ecomc.vlr_taxa, \n" +
"       isnull(ecomc.ide_pedido_remessa, '') as ide_pedido_remessa, \n" +
"       isnull(ecomc.ide_plp, '') as ide_plp, \n" +
"       ecomc.nro_controle, \n" +
"       ecomd.cod_produto, \n" +
"       ecomd.qtd_produto, \n" +
"       ecomd.vlr_venda_item, \n" +
"       ecomd.vlr_frete_item, \n" +
"       ecomd.qtd_peso, \n" +
"       ecomd.dsc_transportadora, \n" +
"       ecomd.ide_transportadora, \n" +
"       ecomd.nro_track, \n" +
"       ecomd.sts_track, \n" +
"       ecomd.ide_recibo_tracking, \n" +
"       vda.cod_cliente, \n" +
"       isnull(vd1.coo, '') as coo, \n" +
"       isnull(cfec.nro_controle, '') as nro_controle, \n" +
"       isnull(cfec.key_acesso, '') as key_acesso, \n" +
"       isnull(ntf.nro_nota, '') as nro_nota, \n" +
"       isnull(ntf.key_eletronica, '') as key_eletronica, \n" +
"       cli.razao_social, \n" +
"       cli.cnpj_cpf, \n" +
"       cli.nro_cep, \n" +
"       cli.nome_logradouro, \n" +
"       cli.nro_imovel, \n" +
"       cli.complemento, \n" +
"       cli.bairro, \n" +
"       cli.municipio, \n" +
"       cli.uf, \n" +
"       isnull(cli.nro_celular, '') as nro_celular, \n" +
"       isnull(cli.nro_ddd, '') as nro_ddd, \n" +
"       isnull(cli.nro_fone, '') as nro_fone \n" +
"    from \n" +
"       tb_ecomc ecomc \n" +
"    cross apply \n" +
"       (select top 1 \n" +
"             ecomd.cod_produto, \n" +
"             sum(isnull(ecomd.qtd_produto, 0)) over \n" +
"                (partition by nro_orcamento) as qtd_produto, \n" +
"             ecomd.vlr_venda as vlr_venda_item, \n" +
"             ecomd.vlr_frete as vlr_frete_item, \n" +
"             sum(isnull(ecomd.qtd_peso, 0)) over \n" +
"                (partition by nro_orcamento) as qtd_peso, \n" +
"             isnull(ecomd.dsc_transportadora, '') as dsc_transportadora, \n" +
"             ecomd.ide_transportadora, \n" +
"             isnull(ecomd.nro_track, '') as nro_track, \n" +
"             ecomd.sts_track, \n" +
"             isnull(ecomd.ide_recibo_tracking, '') as ide_recibo_tracking \n" +
"          from \n" +
"             tb_ecomd ecomd \n" +
"          where \n" +
"             ecomd.dta_orcamento = ecomc.dta_orcamento and \n" +
"             ecomd.nro_orcamento = ecomc.nro_orcamento and \n" +
"             ecomd.cod_ecommerce = ecomc.cod_ecommerce \n" +
"       ) ecomd \n" +
"    left outer join \n" +
"       tb_vendas vd1 on \n" +
"          ecomc.nro_orcamento = vd1.nro_orcamento and \n" +
"          ecomc.dta_orcamento = vd1.dta_orcamento and \n" +
"          ecomc.cod_loja = vd1.cod_loja \n" +
"    left outer join \n" +
"       tb_cfec cfec on \n" +
"          vd1.cod_loja = cfec.cod_loja and \n" +
"          vd1.nro_venda = cfec.nro_venda and \n" +
"          vd1.dta_hra_venda = cfec.dta_hra_venda \n" +
"    left outer join \n" +
"       tb_nota ntf on \n" +
"          vd1.cod_loja = ntf.cod_loja and \n" +
"          vd1.ide_nota = ntf.ide_nota and \n" +
"          convert(varchar(10), ntf.dta_hra_nota, 112) = convert(varchar(10), vd1.dta_hra_venda, 112) \n" +
"    left outer join \n" +
"       tb_dados_vendas vda on \n" +
"          vd1.nro_venda = vda.nro_venda and \n" +
"          vd1.dta_hra_venda = vda.dta_hra_venda and \n" +
"          vd1.cod_loja = vda.cod_loja \n" +
"    left outer join \n" +
"       tb_cliente cli on \n" +
"          vda.cod_cliente = cli.cod_cliente \n" +
"    where \n" +
"       ecomc.cod_loja = @codloja and \n" +
"       ecomc.dta_orcamento >= @dtaorcamento and \n";
         // Each optional fragment ends with "and" because a fixed condition always follows,
         // keeping the WHERE valid for any mix of filters.
         if (sIde_plp != string.Empty) {
            // Example: sIde_plp "<> ''" appends isnull(ecomc.ide_plp, '') <> '' and, which keeps
            // only orders with a non-empty ide_plp.
            sSql += "       isnull(ecomc.ide_plp, '') " + sIde_plp + " and \n";
         }
         if (sNro_Track != string.Empty) {
            sSql += "       isnull(ecomd.nro_track, '') " + sNro_Track + " and \n";
         }
         if (sSts_track != string.Empty) {
            sSql += "       isnull(ecomd.sts_track, '') " + sSts_track + " and \n";
         }
         sSql +=
"       ecomc.cod_ecommerce = @codecommerce and \n" +
"       ecomc.sts_ecommerce = 'Q' and \n" +
"       isnull(ecomd.qtd_peso, 0) > 0 and \n" +
"       isnull(ecomd.ide_transportadora, '') <> '' and \n" +
"       vda.flg_dados_vendas = 'I' \n";
         sSql +=
"order by ecomc.dta_orcamento, ecomc.ide_pedido \n";
         sSql +=
"\n" +
"    \n";

         return sSql;
      }

      public static string SelectVendasCorreios(clsServicosFiltro oSF) {
         string sSql = "";
         sSql +=
"" +
" select \n" +
"       ecomc.nro_orcamento, \n" +
"       ecomc.dta_orcamento,  \n" +
"       ecomc.nro_ecommerce, \n" +
"       ecomc.ide_pedido, \n" +
"       ecomc.vlr_venda, \n" +
"       ecomc.vlr_itens, \n" +
"       ecomc.vlr_descontos, \n" +
"       ecomc.vlr_frete, \n" +
"       ecomc.vlr_taxa, \n" +
"       isnull(ecomc.ide_pedido_remessa, '') as ide_pedido_remessa, \n" +
"       isnull(ecomc.ide_plp, '') as ide_plp, \n" +
"       ecomc.nro_controle, \n" +
"       ecomd.cod_produto, \n" +
"       ecomd.qtd_produto, \n" +
"       ecomd.vlr_venda_item, \n" +
"       ecomd.vlr_frete_item, \n" +
"       ecomd.qtd_peso, \n" +
"       ecomd.dsc_transportadora, \n" +
"       ecomd.ide_transportadora, \n" +
"       ecomd.nro_track, \n" +
"       ecomd.sts_track, \n" +
"       ecomd.ide_recibo_tracking, \n" +
"       vda.cod_cliente, \n" +
"       isnull(vd1.coo, '') as coo, \n" +
"       isnull(cfec.nro_controle, '') as nro_controle, \n" +
"       isnull(cfec.key_acesso, '') as key_acesso, \n" +
"       isnull(ntf.nro_nota, '') as nro_nota, \n" +
"       isnull(ntf.key_eletronica, '') as key_eletronica, \n" +
"       cli.razao_social, \n" +
"       cli.cnpj_cpf, \n" +
"       cli.nro_cep, \n" +
"       cli.nome_logradouro, \n" +
"       cli.nro_imovel, \n" +
"       cli.complemento, \n" +
"       cli.bairro, \n" +
"       cli.municipio, \n" +
"       cli.uf, \n" +
"       isnull(cli.nro_celular, '') as nro_celular, \n" +
"       isnull(cli.nro_ddd, '') as nro_ddd, \n" +
"       isnull(cli.nro_fone, '') as nro_fone \n" +
"    from \n" +
"       tb_ecomc ecomc \n" +
"    cross apply \n" +
"       (select top 1 \n" +
"             ecomd.cod_produto, \n" +
"             sum(isnull(ecomd.qtd_produto, 0)) over \n" +
"                (partition by nro_orcamento) as qtd_produto, \n" +
"             ecomd.vlr_venda as vlr_venda_item, \n" +
"             ecomd.vlr_frete as vlr_frete_item, \n" +
"             sum(isnull(ecomd.qtd_peso, 0)) over \n" +
"                (partition by nro_orcamento) as qtd_peso, \n" +
"             isnull(ecomd.dsc_transportadora, '') as dsc_transportadora, \n" +
"             ecomd.ide_transportadora, \n" +
"             isnull(ecomd.nro_track, '') as nro_track, \n" +
"             ecomd.sts_track, \n" +
"             isnull(ecomd.ide_recibo_tracking, '') as ide_recibo_tracking \n" +
"          from \n" +
"             tb_ecomd ecomd \n" +
"          where \n" +
"             ecomd.dta_orcamento = ecomc.dta_orcamento and \n" +
"             ecomd.nro_orcamento = ecomc.nro_orcamento and \n" +
"             ecomd.cod_ecommerce = ecomc.cod_ecommerce \n" +
"       ) ecomd \n" +
"    left outer join \n" +
"       tb_vendas vd1 on \n" +
"          ecomc.nro_orcamento = vd1.nro_orcamento and \n" +
"          ecomc.dta_orcamento = vd1.dta_orcamento and \n" +
"          ecomc.cod_loja = vd1.cod_loja \n" +
"    left outer join \n" +
"       tb_cfec cfec on \n" +
"          vd1.cod_loja = cfec.cod_loja and \n" +
"          vd1.nro_venda = cfec.nro_venda and \n" +
"          vd1.dta_hra_venda = cfec.dta_hra_venda \n" +
"    left outer join \n" +
"       tb_nota ntf on \n" +
"          vd1.cod_loja = ntf.cod_loja and \n" +
"          vd1.ide_nota = ntf.ide_nota and \n" +
"          convert(varchar(10), ntf.dta_hra_nota, 112) = convert(varchar(10), vd1.dta_hra_venda, 112) \n" +
"    left outer join \n" +
"       tb_dados_vendas vda on \n" +
"          vd1.nro_venda = vda.nro_venda and \n" +
"          vd1.dta_hra_venda = vda.dta_hra_venda and \n" +
"          vd1.cod_loja = vda.cod_loja \n" +
"    left outer join \n" +
"       tb_cliente cli on \n" +
"          vda.cod_cliente = cli.cod_cliente \n" +
"    where \n" +
"       ecomc.cod_loja = @codloja and \n";
         sSql += "       ecomc.dta_orcamento >= '" + Auxiliares.Publicas.objDATA.DToST(oSF.De, false) + "' and \n";
         sSql += "       ecomc.dta_orcamento <= '" + Auxiliares.Publicas.objDATA.DToST(oSF.Ate, false) + "' and \n";
         if(!string.IsNullOrEmpty(oSF.FiltroPLPs))
            sSql += "       isnull(ecomc.ide_plp, '') " + oSF.FiltroPLPs + " and \n";
         if(!string.IsNullOrEmpty(oSF.FiltroTracks))
            sSql += "       isnull(ecomd.nro_track, '') " + oSF.FiltroTracks + " and \n";
         if(!string.IsNullOrEmpty(oSF.FiltroTracksStatus))
            sSql += "       isnull(ecomd.sts_track, '') " + oSF.FiltroTracksStatus + " and \n";
         sSql +=
"       ecomc.cod_ecommerce = @codecommerce and \n" +
"       ecomc.sts_ecommerce = 'Q' and \n" +
"       isnull(ecomd.qtd_peso, 0) > 0 and \n" +
"       isnull(ecomd.ide_transportadora, '') <> '' and \n" +
"       vda.flg_dados_vendas = 'I' \n";
         sSql +=
"    order by \n" +
"       ecomc.dta_orcamento, ecomc.ide_pedido \n";
         sSql +=
"\n" +
"    \n";

         return sSql;
      }

      /// <summary>
      /// Returns one row per item rather than per order. The left join to tb_ecomd also matches on
      /// cod_loja, and product descriptions come from tb_produto_basico when present. Although the
      /// join is outer, the weight and carrier tests in the WHERE drop orders without a qualifying
      /// item. qtd_produto appears twice in the result: once raw, and once with null read as 0.
      /// </summary>
      public static string SelectVendasProdutosCorreios(string sNro_Track, string sSts_track) {
         string sSql = "";
         sSql +=
"" +
" select \n" +
"       ecomd.nro_orcamento, \n" +
"       ecomd.dta_orcamento,  \n" +
"       ecomc.nro_ecommerce, \n" +
"       ecomc.ide_pedido, \n" +
"       ecomd.cod_produto, \n" +
"       pr1.dsc_produto, \n" +
"       ecomd.qtd_produto, \n" +
"       isnull(ecomd.qtd_produto, 0) as qtd_produto, \n" +
"       ecomd.vlr_venda as vlr_venda_item, \n" +
"       ecomd.vlr_frete as vlr_frete_item, \n" +
"       isnull(ecomd.qtd_peso, 0) as qtd_peso, \n" +
"       isnull(ecomd.dsc_transportadora, '') as dsc_transportadora, \n" +
"       ecomd.ide_transportadora, \n" +
"       isnull(ecomd.nro_track, '') as nro_track, \n" +
"       ecomd.sts_track, \n" +
"       isnull(ecomd.ide_recibo_tracking, '') as ide_recibo_tracking \n" +
"    from \n" +
"       tb_ecomc ecomc \n" +
"    left outer join \n" +
"       tb_ecomd ecomd on \n" +
"          ecomd.nro_orcamento = ecomc.nro_orcamento and \n" +
"          ecomd.dta_orcamento = ecomc.dta_orcamento and \n" +
"          ecomd.cod_loja = ecomc.cod_loja and \n" +
"          ecomd.cod_ecommerce = ecomc.cod_ecommerce \n" +
"    left outer join \n" +
"       tb_produto_basico pr1 on \n" +
"          pr1.cod_produto = ecomd.cod_produto \n" +
"    where \n" +
"       ecomc.cod_loja = @codloja and \n" +
"       ecomc.dta_orcamento >= @dtaorcamento and \n" +
"       ecomc.cod_ecommerce = @codecommerce and \n" +
"       ecomc.sts_ecommerce = 'Q' and \n" +
"       isnull(ecomd.qtd_peso, 0) > 0 and \n" +
"       isnull(ecomd.ide_transportadora, '') <> '' \n";
         // Here the optional fragments come after the fixed conditions, so each starts with "and"
         // instead of ending with it. An empty argument adds nothing.
         if (sNro_Track != string.Empty) {
            sSql += "       and isnull(ecomd.nro_track, '') " + sNro_Track;
         }
         if (sSts_track != string.Empty) {
            sSql += "       and isnull(ecomd.sts_track, '') " + sSts_track;
         }
         sSql +=
"\n" +
"    \n";

         return sSql;
      }

      /// <summary>
      /// oSF variant of the per-item query. Both date bounds are spliced from oSF.De and oSF.Ate
      /// through DToST. Each non-empty filter property is placed before the fixed tail with a
      /// trailing "and", as in the oSF overload of SelectVendasCorreios.
      /// </summary>
      public static string SelectVendasProdutosCorreios(clsServicosFiltro oSF) {
         string sSql = "";
         sSql +=
"" +
" select \n" +
"       ecomd.nro_orcamento, \n" +
"       ecomd.dta_orcamento,  \n" +
"       ecomc.nro_ecommerce, \n" +
"       ecomc.ide_pedido, \n" +
"       ecomd.cod_produto, \n" +
"       pr1.dsc_produto, \n" +
"       ecomd.qtd_produto, \n" +
"       isnull(ecomd.qtd_produto, 0) as qtd_produto, \n" +
"       ecomd.vlr_venda as vlr_venda_item, \n" +
"       ecomd.vlr_frete as vlr_frete_item, \n" +
"       isnull(ecomd.qtd_peso, 0) as qtd_peso, \n" +
"       isnull(ecomd.dsc_transportadora, '') as dsc_transportadora, \n" +
"       ecomd.ide_transportadora, \n" +
"       isnull(ecomd.nro_track, '') as nro_track, \n" +
"       ecomd.sts_track, \n" +
"       isnull(ecomd.ide_recibo_tracking, '') as ide_recibo_tracking \n" +
"    from \n" +
"       tb_ecomc ecomc \n" +
"    left outer join \n" +
"       tb_ecomd ecomd on \n" +
"          ecomd.nro_orcamento = ecomc.nro_orcamento and \n" +
"          ecomd.dta_orcamento = ecomc.dta_orcamento and \n" +
"          ecomd.cod_loja = ecomc.cod_loja and \n" +
"          ecomd.cod_ecommerce = ecomc.cod_ecommerce \n" +
"    left outer join \n" +
"       tb_produto_basico pr1 on \n" +
"          pr1.cod_produto = ecomd.cod_produto \n" +
"    where \n" +
"       ecomc.cod_loja = @codloja and \n";
         sSql += "       ecomc.dta_orcamento >= '" + Auxiliares.Publicas.objDATA.DToST(oSF.De, false) + "' and \n";
         sSql += "       ecomc.dta_orcamento <= '" + Auxiliares.Publicas.objDATA.DToST(oSF.Ate, false) + "' and \n";
         if (!string.IsNullOrEmpty(oSF.FiltroPLPs))
            sSql += "       isnull(ecomc.ide_plp, '') " + oSF.FiltroPLPs + " and \n";
         if (!string.IsNullOrEmpty(oSF.FiltroTracks))
            sSql += "       isnull(ecomd.nro_track, '') " + oSF.FiltroTracks + " and \n";
         if (!string.IsNullOrEmpty(oSF.FiltroTracksStatus))
            sSql += "       isnull(ecomd.sts_track, '') " + oSF.FiltroTracksStatus + " and \n";
         sSql +=
"       ecomc.cod_ecommerce = @codecommerce and \n" +
"       ecomc.sts_ecommerce = 'Q' and \n" +
"       isnull(ecomd.qtd_peso, 0) > 0 and \n" +
"       isnull(ecomd.ide_transportadora, '') <> '' \n";
         sSql +=
"\n" +
"    \n";

         return sSql;
      }

      #endregion

      #region 'métodos Update'

      public static string UpdateDadosRastreioEntrega() {
         string sSql =
"" +
" update \n" +
"       tb_ecomd \n" +
"    set \n" +
"       dsc_transportadora = @dsctransportadora, \n" +
"       nro_track = @nrotrack, \n" +
"       sts_track = @ststrack, \n" +
"       ide_recibo_tracking = @iderecibotracking \n" +
"    where \n" +
"       cod_loja = @codloja and \n" +
"       dta_orcamento = @dtaorcamento and \n" +
"       nro_orcamento = @nroorcamento and \n" +
"       nro_ecommerce = @nroecommerce and \n" +
"       cod_ecommerce = @codecommerce and \n" +
"       ide_transportadora = @idetransportadora \n" +
" \n";

         return sSql;
      }

      /// <summary>
      /// Runs two updates in one batch. The header gets the new status, control number and order
      /// receipt. Then every item of the same order gets the same status, so header and items agree
      /// once both statements have run. An order with no items updates only the header.
      /// </summary>
      public static string UpdateStatuseCommerce() {
         string sSql =
"" +
" update \n" +
"       tb_ecomc \n" +
"    set \n" +
"       sts_ecommerce = @stsecommerce, \n" +
"       nro_controle = @nrocontrole, \n" +
"       ide_recibo_pedido = @iderecibopedido \n" +
"    where \n" +
"       cod_loja = @codloja and \n" +
"       dta_orcamento = @dtaorcamento and \n" +
"       nro_orcamento = @nroorcamento and \n" +
"       nro_ecommerce = @nroecommerce and \n" +
"       cod_ecommerce = @codecommerce \n" +
" \n" +
" update \n" +
"       tb_ecomd \n" +
"    set \n" +
"       sts_ecommerce = @stsecommerce \n" +
"    where \n" +
"       cod_loja = @codloja and \n" +
"       dta_orcamento = @dtaorcamento and \n" +
"       nro_orcamento = @nroorcamento and \n" +
"       nro_ecommerce = @nroecommerce and \n" +
"       cod_ecommerce = @codecommerce \n" +
" \n";

         return sSql;
      }

      public static string UpdatePLPeCommerce() {
         string sSql =
"" +
" update \n" +
"       tb_ecomc \n" +
"    set \n" +
"       ide_plp = @ideplp, \n" +
"       dta_hra_fechamentoplp = @dtahrafechamentoplp \n" +
"    where \n" +
"       cod_loja = @codloja and \n" +
"       dta_orcamento = @dtaorcamento and \n" +
"       nro_orcamento = @nroorcamento and \n" +
"       nro_ecommerce = @nroecommerce and \n" +
"       cod_ecommerce = @codecommerce \n" +
" \n";

         return sSql;
      }

      public static string UpdateEtiquetaeCommerce(string sStsTrack, string sIdeReciboTracking) {
         string sSql = "";

         sSql +=
" update \n" +
"       tb_ecomd \n" +
"    set \n";
         // This padding is only indentation, so the text stays valid when the next assignment is
         // skipped.
         sSql +=
"       ";
         if (sStsTrack != null) {
            sSql += "sts_track = " + Auxiliares.Publicas.objSTR.QuotedStr(sStsTrack, true) + ", \n";
         }
         sSql +=
"       ";
         if (sIdeReciboTracking != null) {
            sSql += "ide_recibo_tracking = " + Auxiliares.Publicas.objSTR.QuotedStr(sIdeReciboTracking, true) + ", \n";
         }
         sSql +=
"       nro_track = @nrotrack \n" +
"    where \n" +
"       cod_loja = @codloja and \n" +
"       dta_orcamento = @dtaorcamento and \n" +
"       nro_orcamento = @nroorcamento and \n" +
"       nro_ecommerce = @nroecommerce and \n" +
"       cod_ecommerce = @codecommerce \n" +
" \n";

         return sSql;
      }

      #endregion

      #region 'métodos Insert'

      public static string InsertOrcamento() {
         string sSql = "";

         // The existence test and the update's where use the same three keys. If they diverged,
         // the update could miss the row the test found.
         sSql +=
"" +
" if (not exists(select nro_orcamento \n" +
"       from tb_orcamentos \n" +
"       where cod_loja = @codloja and nro_orcamento = @snroorcamento and dta_orcamento = @dtaorcamento)) \n" +
" begin \n";
         sSql +=
"    insert into \n" +
"       tb_orcamentos( \n" +
"          cod_loja, \n" +
"          nro_orcamento, \n" +
"          dta_orcamento, \n" +
"          cod_atendente, \n" +
"          sts_orcamento, \n" +
"          dta_ult_alteracao, \n" +
"          dta_down, \n" +
"          cod_cliente, \n" +
"          vlr_orcamento, \n" +
"          per_desconto, \n" +
"          vlr_frete ) \n" +
"       values( \n" +
"          @codloja, \n" +
"          @snroorcamento, \n" +
"          @dtaorcamento, \n" +
"          @codatendente, \n" +
"          'V', \n" +
"          GETDATE(), \n" +
"          @dtadown, \n" +
"          @codcliente, \n" +
"          @vlrorcamento, \n" +
"          @perdesconto, \n" +
"          @vlrfrete ) \n" +
" end \n" +
" else \n" +
" begin \n" +
"    update \n" +
"          tb_orcamentos \n" +
"       set \n" +
"          cod_atendente = @codatendente, \n" +
"          sts_orcamento = 'V', \n" +
"          dta_down = @dtadown, \n" +
"          cod_cliente = @codcliente, \n" +
"          vlr_orcamento = @vlrorcamento, \n" +
"          per_desconto = @perdesconto, \n" +
"          vlr_frete = @vlrfrete \n" +
"       where \n" +
"          cod_loja = @codloja and \n" +
"          nro_orcamento = @snroorcamento and \n" +
"          dta_orcamento = @dtaorcamento \n" +
" end \n" +
"     \n";

         return sSql;
      }

      public static string InsertOrcamentoItens() {
         string sSql = "";

         // The test and the update's where share all five keys; changing one without the other
         // would let the update miss the row the test found.
         sSql +=
"" +
" if (not exists(select nro_orcamento \n" +
"       from tb_itens_orcamento \n" +
"       where \n" +
"       cod_loja = @codloja and nro_orcamento = @snroorcamento and dta_orcamento = @dtaorcamento and \n" +
"cod_produto = @codproduto and \n" +
"ide_seqfis = @ideseqfis)) \n" +
" begin \n";
         sSql +=
"    insert into \n" +
"       tb_itens_orcamento( \n" +
"          cod_loja, \n" +
"          cod_produto, \n" +
"          nro_orcamento, \n" +
"          dta_orcamento, \n" +
"          cod_vendedor, \n" +
"          ide_seqfis, \n" +
"          dsc_produto, \n" +
"          per_desc_1, \n" +
"          per_desc_2, \n" +
"          per_desc_3, \n" +
"          vlr_desc_1, \n" +
"          vlr_desc_2, \n" +
"          vlr_desc_3, \n" +
"          vlr_item, \n" +
"          vlr_liquido, \n" +
"          sts_item_orcamento, \n" +
"          qtd_atendido, \n" +
"          qtd_pedido, \n" +
"          dta_ult_alteracao ) \n" +
"       VALUES( \n" +
"          @codloja, \n" +
"          @codproduto, \n" +
"          @snroorcamento, \n" +
"          @dtaorcamento, \n" +
"          @codatendente, \n" +
"          @ideseqfis, \n" +
"          @dscproduto, \n" +
"          @perdesc1, \n" +
"          @perdesc2, \n" +
"          @perdesc3, \n" +
"          @vlrdesc1, \n" +
"          @vlrdesc2, \n" +
"          @vlrdesc3, \n" +
"          @vlritem, \n" +
"          @vlrliquido, \n" +
"          'V', \n" +
"          @qtdatendido, \n" +
"          @qtdpedido, \n" +
"          GETDATE() ) \n" +
" end \n" +
" else \n" +
" begin \n" +
"    update \n" +
"          tb_itens_orcamento \n" +
"       set \n" +
"          cod_vendedor = @codatendente, \n" +
"          dsc_produto = @dscproduto, \n" +
"          per_desc_1 = @perdesc1, \n" +
"          per_desc_2 = @perdesc2, \n" +
"          per_desc_3 = @perdesc3, \n" +
"          vlr_desc_1 = @vlrdesc1, \n" +
"          vlr_desc_2 = @vlrdesc2, \n" +
"          vlr_desc_3 = @vlrdesc3, \n" +
"          vlr_item = @vlritem, \n" +
"          vlr_liquido = @vlrliquido, \n" +
"          sts_item_orcamento = 'V', \n" +
"          qtd_atendido = @qtdatendido, \n" +
"          qtd_pedido = @qtdpedido, \n" +
"          dta_ult_alteracao = GETDATE() \n" +
"       where \n" +
"          cod_loja = @codloja and \n" +
"          nro_orcamento = @snroorcamento and \n" +
"          dta_orcamento = @dtaorcamento and \n" +
"          cod_produto = @codproduto and \n" +
"          ide_seqfis = @ideseqfis \n" +
" end \n" +
"     \n";

         return sSql;
      }

      public static string InsertEntregas() {
         string sSql = "";

         sSql +=
"" +
" if (not exists (select nro_orcamento \n" +
"       from tb_entregas \n" +
"       where cod_loja = @codloja and nro_orcamento = @snroorcamento and dta_orcamento = @dtaorcamento)) \n" +
" begin \n";
         sSql +=
"    insert into \n" +
"       tb_entregas( \n" +
"          cod_loja, \n" +
"          nro_orcamento, \n" +
"          dta_orcamento, \n" +
"          dsc_veiculo, \n" +
"          nro_cep, \n" +
"          dsc_endereco, \n" +
"          nro_imovel, \n" +
"          dsc_complemento, \n" +
"          dsc_bairro, \n" +
"          dsc_municipio, \n" +
"          uf, \n" +
"          nro_ddd, \n" +
"          nro_telefone, \n" +
"          nro_celular, \n" +
"          dsc_referencia ) \n" +
"       values( \n" +
"          @codloja, \n" +
"          @snroorcamento, \n" +
"          @dtaorcamento, \n" +
"          '', \n" +
"          @ent_nrocep, \n" +
"          @ent_nomelogradouro, \n" +
"          @ent_nroimovel, \n" +
"          @ent_complemento, \n" +
"          @ent_bairro, \n" +
"          @ent_municipio, \n" +
"          @uf, \n" +
"          @ent_nroddd, \n" +
"          @ent_nrofone, \n" +
"          @ent_nrocelular, \n" +
"          @ent_dscreferencia ) \n" +
" end \n" +
" else \n" +
" begin \n" +
"    update \n" +
"          tb_entregas \n" +
"       set \n" +
"          dsc_veiculo = '', \n" +
"          nro_cep = @ent_nrocep, \n" +
"          dsc_endereco = @ent_nomelogradouro, \n" +
"          nro_imovel = @ent_nroimovel, \n" +
"          dsc_complemento = @ent_complemento, \n" +
"          dsc_bairro = @ent_bairro, \n" +
"          dsc_municipio = @ent_municipio, \n" +
"          uf = @uf, \n" +
"          nro_ddd = @ent_nroddd, \n" +
"          nro_telefone = @ent_nrofone, \n" +
"          nro_celular = @ent_nrocelular, \n" +
"          dsc_referencia = @ent_dscreferencia \n" +
"       where \n" +
"          cod_loja = @codloja and \n" +
"          nro_orcamento = @snroorcamento and \n" +
"          dta_orcamento = @dtaorcamento \n" +
" end \n" +
"     \n";

         return sSql;
      }

      public static string InserteCommerceVenda() {
         string sSql = "";

         sSql +=
"" +
" if (not exists(select nro_orcamento \n" +
"       from tb_ecomc \n" +
"       where \n" +
"       cod_loja = @codloja and dta_orcamento = @dtaorcamento and nro_orcamento = @snroorcamento and nro_ecommerce = @nroecommerce and cod_ecommerce = @codecommerce)) \n" +
" begin \n";
         sSql +=
"    insert into \n" +
"       tb_ecomc( \n" +
"          cod_loja, \n" +
"          dta_orcamento, \n" +
"          nro_orcamento, \n" +
"          nro_ecommerce, \n" +
"          cod_ecommerce, \n" +
"          sts_ecommerce, \n" +
"          dta_down, \n" +
"          vlr_venda, \n" +
"          vlr_itens, \n" +
"          vlr_descontos, \n" +
"          vlr_frete, \n" +
"          vlr_taxa, \n" +
"          ide_pedido, \n" +
"          ide_pedido_remessa, \n" +
"          nro_controle ) \n" +
"       values( \n" +
"          @codloja, \n" +
"          @dtaorcamento, \n" +
"          @snroorcamento, \n" +
"          @nroecommerce, \n" +
"          @codecommerce, \n" +
"          @stsecommerce, \n" +
"          @dtadown, \n" +
"          @vlrvenda, \n" +
"          @vlritens, \n" +
"          @vlrdescontos, \n" +
"          @vlrfrete, \n" +
"          @vlrtaxa, \n" +
"          @idepedido, \n" +
"          @idepedidoremessa, \n" +
"          @nrocontrole ) \n" +
" end \n" +
" else \n" +
" begin \n" +
"    update \n" +
"          tb_ecomc \n" +
"       set \n" +
"          sts_ecommerce = @stsecommerce, \n" +
"          dta_down = @dtadown, \n" +
"          vlr_venda = @vlrvenda, \n" +
"          vlr_itens = @vlritens, \n" +
"          vlr_descontos = @vlrdescontos, \n" +
"          vlr_frete = @vlrfrete, \n" +
"          vlr_taxa = @vlrtaxa, \n" +
"          ide_pedido = @idepedido, \n" +
"          ide_pedido_remessa = @idepedidoremessa, \n" +
"          nro_controle = @nrocontrole \n" +
"       where \n" +
"          cod_loja = @codloja and \n" +
"          dta_orcamento = @dtaorcamento and \n" +
"          nro_orcamento = @snroorcamento and \n" +
"          nro_ecommerce = @nroecommerce and \n" +
"          cod_ecommerce = @codecommerce \n" +
" end \n" +
"     \n";

         return sSql;
      }

      public static string InserteCommerceVendaItens() {
         string sSql = "";

         sSql +=
"" +
" if (not exists(select nro_orcamento \n" +
"       from tb_ecomd \n" +
"       where \n" +
"       cod_loja = @codloja and dta_orcamento = @dtaorcamento and nro_orcamento = @snroorcamento and nro_ecommerce = @nroecommerce and cod_ecommerce = @codecommerce and cod_produto = @codproduto and \n" +
"ide_produto = @ideproduto)) \n" +
" begin \n";
         sSql +=
"    insert into \n" +
"       tb_ecomd \n" +
"          ( \n" +
"             cod_loja, \n" +
"             dta_orcamento, \n" +
"             nro_orcamento, \n" +
"             nro_ecommerce, \n" +
"             cod_ecommerce, \n" +
"             sts_ecommerce, \n" +
"             cod_produto, \n" +
"             ide_produto, \n" +
"             qtd_produto, \n" +
"             vlr_item, \n" +
"             vlr_desc_2, \n" +
"             vlr_desc_3, \n" +
"             vlr_venda, \n" +
"             vlr_frete, \n" +
"             vlr_taxa, \n" +
"             qtd_peso, \n" +
"             dsc_transportadora, \n" +
"             ide_transportadora, \n" +
"             nro_track, \n" +
"             sts_track, \n" +
"             ide_recibo_tracking \n" +
"          ) \n" +
"       values \n" +
"          ( \n" +
"             @codloja, \n" +
"             @dtaorcamento, \n" +
"             @snroorcamento, \n" +
"             @nroecommerce, \n" +
"             @codecommerce, \n" +
"             @stsecommerce, \n" +
"             @codproduto, \n" +
"             @ideproduto, \n" +
"             @qtdproduto, \n" +
"             @vlritem, \n" +
"             @vlrdesc2, \n" +
"             @vlrdesc3, \n" +
"             @vlrvenda, \n" +
"             @vlrfrete, \n" +
"             @vlrtaxa, \n" +
"             @qtdpeso, \n" +
"             @dsctransportadora, \n" +
"             @idetransportadora, \n" +
"             @nrotrack, \n" +
"             @ststrack, \n" +
"             @iderecibotracking \n" +
"          ) \n" +
" end \n" +
" else \n" +
" begin \n" +
"    update \n" +
"          tb_ecomd \n" +
"       set \n" +
"          sts_ecommerce = @stsecommerce, \n" +
"          qtd_produto = @qtdproduto, \n" +
"          vlr_item = @vlritem, \n" +
"          vlr_desc_2 = @vlrdesc2, \n" +
"          vlr_desc_3 = @vlrdesc3, \n" +
"          vlr_venda = @vlrvenda, \n" +
"          vlr_frete = @vlrfrete, \n" +
"          vlr_taxa = @vlrtaxa, \n" +
"          qtd_peso = @qtdpeso, \n" +
"          dsc_transportadora = @dsctransportadora, \n" +
"          ide_transportadora = @idetransportadora, \n" +
"          nro_track = @nrotrack, \n" +
"          sts_track = @ststrack, \n" +
"          ide_recibo_tracking = @iderecibotracking \n" +
"       where \n" +
"          cod_loja = @codloja and \n" +
"          dta_orcamento = @dtaorcamento and \n" +
"          nro_orcamento = @snroorcamento and \n" +
"          nro_ecommerce = @nroecommerce and \n" +
"          cod_ecommerce = @codecommerce and \n" +
"          cod_produto = @codproduto and \n" +
"          ide_produto = @ideproduto \n" +
" end \n" +
"     \n";

         return sSql;
      }

      /// <summary>
      /// Adds one tb_configuracao row. Store and section are spliced as quoted literals through
      /// EscaparAspas, while key, type, value, terminal and user are bound. An empty section
      /// returns an empty string. A null section passes the check and is written as '', because
      /// EscaparAspas maps null to empty. There is no existence test, so each run attempts a new
      /// insert.
      /// </summary>
      public static string InsertConfiguracao(string sCodLoja, string sDscSecao) {
         string sSql = "";
         if (sDscSecao != string.Empty) {
            sSql +=
"" +
" insert \n" +
"    into \n" +
"       tb_configuracao \n" +
"       ( \n" +
"          cod_loja, \n" +
"          dsc_secao, \n" +
"          dsc_chave, \n" +
"          flg_tipo, \n" +
"          dsc_valor, \n" +
"          cod_terminal, \n" +
"          cod_usuario_sistema, \n" +
"          dta_ult_alteracao \n" +
"       ) \n" +
"    values \n" +
"       ( \n" +
"          '" + EscaparAspas(sCodLoja) + "', \n" +
"          '" + EscaparAspas(sDscSecao) + "', \n" +
"          @dscchave, \n" +
"          @flgtipo, \n" +
"          @dscvalor, \n" +
"          @codterminal, \n" +
"          @codusuariosistema, \n" +
"          getdate() \n" +
"       ) \n";
         }

         return sSql;
      }

      #endregion

      #region 'métodos Select'

      /// <summary>
      /// Lists the configuration rows of one store, narrowed to one section when sDscSecao is
      /// non-empty. Example: store "01" with section "" produces only cod_loja = '01'.
      /// </summary>
      public static string SelectConfiguracao(string sCodLoja, string sDscSecao) {
         string sSql = "";

         sSql +=
"" +
" select \n" +
"       cod_loja, \n" +
"       dsc_secao, \n" +
"       dsc_chave, \n" +
"       flg_tipo, \n" +
"       dsc_valor, \n" +
"       cod_terminal \n" +
"    from \n" +
"       tb_configuracao \n" +
"    where \n" +
"       cod_loja = '" + EscaparAspas(sCodLoja) + "' \n";
         // This check uses IsNullOrEmpty, unlike the != string.Empty checks in InsertConfiguracao
         // and DeleteConfiguracao, so a null section adds no condition here.
         if (!string.IsNullOrEmpty(sDscSecao)) {
            sSql +=
"       and  dsc_secao = '" + EscaparAspas(sDscSecao) + "' \n";
         }

         return sSql;
      }

      public static string SelectNroSequencial(string sTerminal, string sCodSeq) {
         string sSql = "";

         sSql +=
"" +
" declare \n" +
"    @nrosequencia numeric(13,0), \n" +
"    @sTerminal varchar(3), \n" +
"    @sCodSeq varchar(2), \n" +
"    @sLimite varchar(7) \n";

         // Terminal and type are spliced as quoted literals after EscaparAspas. isnull(max(...),
         // -1) yields -1 when no row matches, which the branch below uses to tell a missing row
         // apart.
         sSql +=
"" +
" set @nrosequencia = -1 \n" +
" set @sTerminal = '" + EscaparAspas(sTerminal) + "' \n" +
" set @sCodSeq = '" + EscaparAspas(sCodSeq) + "' \n";
         switch (sCodSeq) {
         case "E":
            sSql += " set @sLimite = '9999' \n";
            break;
         case "O":
            sSql += " set @sLimite = '9999' \n";
            break;
         case "V":
            sSql += " set @sLimite = '9999' \n";
            break;
         default:
            sSql += " set @sLimite = '9999' \n";
            break;
         }

         // Reads the stored maximum and then rewrites the same row. Example: stored 41 becomes 42,
         // which GerarNroVenda pads to '0000042'. No row gives -1, so a row with 1 is inserted.
         sSql +=
" select @nrosequencia = (select isnull(max(nro_sequencial), -1) as nro_sequencial \n" +
"                         from tb_numero_seq \n" +
"                         where cod_loja = @codloja and cod_terminal = @sTerminal \n" +
"                            and cod_tipo_sequencial = @sCodSeq) \n" +
" if (@nrosequencia > @sLimite) \n" +
" begin \n" +
"    set @nrosequencia = '1' \n" +
"    update tb_numero_seq set \n" +
"       nro_sequencial = '1', dta_ult_alteracao = GETDATE() \n" +
"    where cod_loja = @codloja and cod_terminal = @sTerminal \n" +
"       and cod_tipo_sequencial = @sCodSeq \n" +
" end \n" +
" else \n" +
" begin \n" +
"    if (@nrosequencia < 0) \n" +
"    begin\n" +
"       set @nrosequencia = '1'\n" +
"       insert into tb_numero_seq \n" +
"          (nro_sequencial, cod_terminal, cod_loja, dta_ult_alteracao, cod_tipo_sequencial) \n" +
"       values\n" +
"          (@nrosequencia, @sTerminal, @codloja, GETDATE(), @sCodSeq) \n" +
"    end \n" +
"    else \n" +
"    begin \n" +
"       set @nrosequencia = @nrosequencia + 1\n" +
"       update tb_numero_seq set \n" +
"          nro_sequencial = @nrosequencia, \n" +
"          dta_ult_alteracao = GETDATE() \n" +
"       where \n" +
"          cod_loja = @codloja and cod_terminal = @sTerminal \n" +
"          and cod_tipo_sequencial = @sCodSeq \n" +
"    end \n" +
" end \n" +
"    \n";

         return sSql;
      }

      public static string SelectPLP(clsServicosFiltro oSF) {

         string sSql = "";
         sSql +=
"" +
" select \n" +
"       ecomc.ide_plp, \n" +
"       ecomc.dta_hra_fechamentoplp, \n" +
"       ecomd.ide_transportadora, \n" +
"       count(*) as qtd_plp\n" +
"    from \n" +
"       tb_ecomc ecomc \n" +
"    cross apply \n" +
"       (\n" +
"          select top 1 \n" +
"                ecomd.ide_transportadora \n" +
"             from \n" +
"                tb_ecomd ecomd \n" +
"             where \n" +
"                ecomc.cod_loja = ecomd.cod_loja and \n" +
"                ecomc.dta_orcamento = ecomd.dta_orcamento and \n" +
"                ecomc.nro_orcamento = ecomd.nro_orcamento and \n" +
"                ecomc.nro_ecommerce = ecomd.nro_ecommerce and \n" +
"                ecomc.cod_ecommerce = ecomd.cod_ecommerce \n" +
"       ) as ecomd \n" +
"    where \n" +
"       ecomc.ide_plp <> '' and \n";
         sSql += "       ecomc.dta_hra_fechamentoplp >= '" + Auxiliares.Publicas.objDATA.DToST(oSF.De, false) + "' and \n";
         sSql += "       ecomc.dta_hra_fechamentoplp <= '" + Auxiliares.Publicas.objDATA.DToST(oSF.Ate, false) + "' and \n";
         sSql +=
"       ecomc.cod_ecommerce = @codecommerce \n" +
"    group by \n" +
"       ecomc.ide_plp, ecomc.dta_hra_fechamentoplp, ecomd.ide_transportadora \n";
         return sSql;
      }

      #endregion 

      #region 'métodos Delete'

      /// <summary>
      /// Deletes the configuration rows of one store, section, type and terminal, optionally
      /// narrowed by cod_auxiliar, then logs the deletion in tb_deletado. An empty section returns
      /// an empty string. A null sDscChave passes the non-empty check and becomes cod_auxiliar =
      /// ''. The log row is inserted whether or not any row was deleted.
      /// </summary>
      public static string DeleteConfiguracao(string sCodLoja, string sDscSecao, string sDscChave) {
         string sSql = "";
         if (sDscSecao != string.Empty) {
            sSql +=
"" +
" delete \n" +
"    from \n" +
"       tb_configuracao \n" +
"    where \n" +
"       cod_loja = '" + EscaparAspas(sCodLoja) + "' and  \n" +
"       dsc_secao = '" + EscaparAspas(sDscSecao) + "' and \n" +
"       flg_tipo = @flgtipo and \n" +
"       cod_terminal = @codterminal ";
            if (sDscChave != string.Empty) {
               sSql +=
"       and \n" +
"       cod_auxiliar = '" + EscaparAspas(sDscChave) + "' ";
            }
            // Ends the delete statement before the log insert is appended.
            sSql +=
"\n";
            // The deletion time is stored as text: style 112 gives yyyymmdd and style 108 gives
            // hh:mi:ss, joined by a space. The log row has type 'G' and ide_seqfis 1, and it keeps
            // store, section and key.
            sSql +=
" insert \n" +
"    into \n" +
"       tb_deletado \n" +
"       ( \n" +
"          cod_deletado, \n" +
"          flg_deletado, \n" +
"          ide_seqfis, \n" +
"          cod_loja, \n" +
"          dsc_deletado, \n" +
"          cod_auxiliar, \n" +
"          dta_deletado \n" +
"       ) \n" +
"    values \n" +
"       ( \n" +
"          '@scodterminal;@sflgtipo;', \n" +
"          'G', \n" +
"          1, \n" +
"          '" + EscaparAspas(sCodLoja) + "', \n" +
"          '" + EscaparAspas(sDscSecao) + "', \n" +
"          '" + EscaparAspas(sDscChave) + "', \n" +
"          convert(varchar, getdate(), 112) + ' ' + convert(varchar, getdate(), 108) \n" +
"       ) \n" +
"";
         }

         return sSql;
      }
      #endregion

      /// <summary>
      /// Prepares a value to sit between single quotes in T-SQL: null becomes empty and each
      /// apostrophe is doubled. Example: D'Avila becomes D''Avila, which reads back as D'Avila once
      /// wrapped in quotes. Callers add the surrounding quotes themselves.
      /// </summary>
      private static string EscaparAspas(string sValor) {
         return (sValor ?? string.Empty).Replace("'", "''");
      }
   }
}
