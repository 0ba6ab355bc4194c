' Builds SQL Server command texts as plain strings; no method opens a connection or runs anything,
' so the caller binds every @ parameter named in a returned text and executes it. The first group
' reads and rewrites per-store configuration rows and finds the latest earlier day with payments,
' purchase notes or financial titles. The second group pulls sales items, purchase note items,
' titles, card banks and customer data for one store and a time window, sharing parameter names
' such as @codloja and the window bounds. Three customer texts take an optional cut-off written
' into the text as a quoted literal.
Namespace Integracoes
''' <summary>
''' Holds only Shared functions and no state, so each call builds a fresh string, the functions can
''' be called in any order, and callers use the class name rather than an instance.
''' </summary>
Public Class ClassComandosSQL

    '
    'rotinas de auxiliares
    '

    Public Shared Function SelectTBConfiguracao() As String

        ' Returns the configuration rows of one store whose section matches a LIKE pattern; needs
        ' @codloja and @dscsecao. Rows come back sorted by section, then key, so a caller walking
        ' them sees each section's keys together.
        Dim sSQL$

        ' Each fragment is appended with trailing padding and a line break, so words never run
        ' together and any -- comment inside a fragment ends at its own line instead of swallowing
        ' the rest of the statement. Dropping the line breaks would also join tokens where a
        ' fragment has no padding. The same pattern repeats in every function of the class.
        sSQL = ""
        sSQL = sSQL & " Select                                                                              " & vbNewLine
        sSQL = sSQL & "        cfg.dsc_secao,                                                               " & vbNewLine
        ' Null key, value, type and terminal are replaced by '' or 0 so the reader receives plain
        ' strings and numbers; dsc_secao is returned as stored because a null section can never
        ' satisfy the LIKE test in the WHERE clause.
        sSQL = sSQL & "        isnull(cfg.dsc_chave, '') as dsc_chave,                                      " & vbNewLine
        sSQL = sSQL & "        isnull(cfg.dsc_valor, '') as dsc_valor,                                      " & vbNewLine
        sSQL = sSQL & "        isnull(cfg.flg_tipo, 0) as flg_tipo,                                         " & vbNewLine
        sSQL = sSQL & "        isnull(cfg.cod_terminal, '') as cod_terminal                                 " & vbNewLine
        sSQL = sSQL & "    from                                                                             " & vbNewLine
        ' WITH (NOLOCK) reads without taking shared locks, so rows being changed by another
        ' transaction can be seen before they are committed; the same hint is used on the reads
        ' throughout this class.
        sSQL = sSQL & "       tb_configuracao cfg with(nolock)                                              " & vbNewLine
        sSQL = sSQL & "    where                                                                            " & vbNewLine
        sSQL = sSQL & "       cfg.cod_loja = @codloja and                                                   " & vbNewLine
        ' LIKE makes @dscsecao a pattern: a section name with no wildcards matches only that name,
        ' while a value such as 'ABC%' returns every section starting with ABC. An underscore in
        ' the value is also a one-character wildcard, so 'A_B' matches 'AXB' as well.
        sSQL = sSQL & "       cfg.dsc_secao like @dscsecao and                                              " & vbNewLine
        ' Rows with a null or empty key are left out, so a section that has no usable keys returns
        ' no rows rather than a blank entry.
        sSQL = sSQL & "       isnull(cfg.dsc_chave, '') <> ''                                               " & vbNewLine
        sSQL = sSQL & "    order by                                                                         " & vbNewLine
        sSQL = sSQL & "       cfg.dsc_secao,                                                                " & vbNewLine
        sSQL = sSQL & "       cfg.dsc_chave                                                                 " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL

    End Function

    Public Shared Function InsertTBConfiguracao() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " insert                                                                              " & vbNewLine
        sSQL = sSQL & "    into                                                                             " & vbNewLine
        sSQL = sSQL & "       tb_configuracao                                                               " & vbNewLine
        sSQL = sSQL & "          (                                                                          " & vbNewLine
        sSQL = sSQL & "             cod_loja,                                                               " & vbNewLine
        sSQL = sSQL & "             dsc_secao,                                                              " & vbNewLine
        sSQL = sSQL & "             dsc_chave,                                                              " & vbNewLine
        sSQL = sSQL & "             dsc_valor,                                                              " & vbNewLine
        sSQL = sSQL & "             flg_tipo,                                                               " & vbNewLine
        sSQL = sSQL & "             cod_terminal,                                                           " & vbNewLine
        sSQL = sSQL & "             cod_usuario_sistema,                                                    " & vbNewLine
        sSQL = sSQL & "             dta_ult_alteracao                                                       " & vbNewLine
        sSQL = sSQL & "          )                                                                          " & vbNewLine
        sSQL = sSQL & "       values                                                                        " & vbNewLine
        sSQL = sSQL & "          (                                                                          " & vbNewLine
        sSQL = sSQL & "             @codloja,                                                               " & vbNewLine
        sSQL = sSQL & "             @dscsecao,                                                              " & vbNewLine
        sSQL = sSQL & "             @dscchave,                                                              " & vbNewLine
        sSQL = sSQL & "             @dscvalor,                                                              " & vbNewLine
        sSQL = sSQL & "             @flgtipo,                                                               " & vbNewLine
        sSQL = sSQL & "             @codterminal,                                                           " & vbNewLine
        sSQL = sSQL & "             @codusuariosistema,                                                     " & vbNewLine
        ' The change timestamp comes from the database server clock through getdate(), not from a
        ' bound value, which is why eight columns are filled from seven parameters.
        sSQL = sSQL & "             getdate()                                                               " & vbNewLine
        sSQL = sSQL & "          )                                                                          " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL

    End Function

    Public Shared Function DeleteTBConfiguracao() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " delete                                                                              " & vbNewLine
        sSQL = sSQL & "    from                                                                             " & vbNewLine
        sSQL = sSQL & "       tb_configuracao                                                               " & vbNewLine
        sSQL = sSQL & "    where                                                                            " & vbNewLine
        sSQL = sSQL & "       cod_loja = @codloja and                                                       " & vbNewLine
        ' Unlike the select, the section is compared with =, so wildcards in @dscsecao are not
        ' expanded and 'ABC%' deletes only a section literally named that. No key or terminal is
        ' tested, so the rows of all keys and all terminals in the section are removed together.
        sSQL = sSQL & "       dsc_secao = @dscsecao                                                         " & vbNewLine
        sSQL = sSQL & " " & vbNewLine
        Return sSQL

    End Function

    Public Shared Function SelectGetDataFaturamento() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " Select                                                                              " & vbNewLine
        sSQL = sSQL & "       DTA_FATURAMENTO,                                                              " & vbNewLine
        sSQL = sSQL & "       DTA_FATURAMENTO_ANTERIOR                                                      " & vbNewLine
        sSQL = sSQL & "    FROM                                                                             " & vbNewLine
        ' (NOLOCK) without WITH is the older form of the same table hint used elsewhere in this
        ' class.
        sSQL = sSQL & "       TB_EMPRESAS (NOLOCK)                                                          " & vbNewLine
        sSQL = sSQL & "    WHERE                                                                            " & vbNewLine
        ' This fragment carries no padding, but its line break still separates it from the closing
        ' fragment.
        sSQL = sSQL & "       COD_LOJA = @codloja" & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL
    End Function

    Public Shared Function SelectGetDataUltimoMovimento() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " select                                                                              " & vbNewLine
        ' Ordering the day values descending and keeping the first gives the most recent
        ' qualifying day; DISTINCT with TOP 1 returns at most one row.
        sSQL = sSQL & "    distinct top 1                                                                   " & vbNewLine
        sSQL = sSQL & "       cast(pag.dta_hra_movimentacao as date) as dta_movimento_anterior              " & vbNewLine
        sSQL = sSQL & "    from                                                                             " & vbNewLine
        sSQL = sSQL & "       tb_pagamentos pag with(nolock)                                                " & vbNewLine
        sSQL = sSQL & "    where                                                                            " & vbNewLine
        sSQL = sSQL & "       pag.cod_loja = @codloja and                                                   " & vbNewLine
        ' The stored time is cut off before comparing. With a parameter at midnight only earlier
        ' days qualify; with a time of day, SQL Server widens the cast date back to midnight for
        ' the comparison, so earlier rows of that same day also qualify. Example: parameter day D
        ' at 15:00 and a payment on day D at 08:00 give D 00:00 < D 15:00, so day D is returned.
        sSQL = sSQL & "       cast(pag.dta_hra_movimentacao as date) < @dtahramovimentacao                  " & vbNewLine
        sSQL = sSQL & "    order by                                                                         " & vbNewLine
        sSQL = sSQL & "       cast(pag.dta_hra_movimentacao as date) desc                                   " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL
    End Function

    Public Shared Function SelectGetDataUltimaCompra() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " Select                                                                                                  " & vbNewLine
        sSQL = sSQL & "    distinct top 1                                                                                       " & vbNewLine
        sSQL = sSQL & "       cast(ntf.dta_hra_nota As Date) As dta_movimento_anterior                                          " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_nota ntf With(nolock)                                                                          " & vbNewLine
        ' The join is written LEFT OUTER, but the WHERE clause tests ite.cod_produto and
        ' ite.flg_movimentacao, which are null for a note without items, so such notes drop out
        ' exactly as with an inner join.
        sSQL = sSQL & "    left outer join tb_itens_movimentacao ite With(nolock) On                                            " & vbNewLine
        sSQL = sSQL & "       ntf.cod_loja = ite.cod_loja                                                                       " & vbNewLine
        sSQL = sSQL & "       And ntf.nro_nota = ite.nro_movimentacao                                                           " & vbNewLine
        ' Items belong to a note when store, note number as movement number, and the full
        ' timestamp all match; a line stored with a different time is not attached.
        sSQL = sSQL & "       And ntf.dta_hra_nota = ite.dta_movimentacao                                                       " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        sSQL = sSQL & "       ntf.cod_loja = @codloja                                                                           " & vbNewLine
        sSQL = sSQL & "       And cast(ntf.dta_hra_nota As Date) < @dtahramovimentacao                                          " & vbNewLine
        ' The series, number, CNPJ, product and 'R' tests repeat the filters of the purchase item
        ' queries, so the day found here is one for which those queries, given a window covering
        ' it, return rows.
        sSQL = sSQL & "       And isnull(ntf.nro_serie, '') <> ''                                                               " & vbNewLine
        sSQL = sSQL & "       and isnull(ntf.nro_nota, '') <> ''                                                                " & vbNewLine
        sSQL = sSQL & "       and isnull(ntf.nro_cnpj, '') <> ''                                                                " & vbNewLine
        sSQL = sSQL & "       and isnull(ite.cod_produto, '') <>  ''                                                            " & vbNewLine
        sSQL = sSQL & "       and ite.flg_movimentacao = 'R'                                                                    " & vbNewLine
        sSQL = sSQL & "    order by                                                                                             " & vbNewLine
        sSQL = sSQL & "       cast(ntf.dta_hra_nota as date) desc                                                               " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL
    End Function

    Public Shared Function SelectGetDataUltimaTitulos() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " Select                                                                                                  " & vbNewLine
        sSQL = sSQL & "    distinct top 1                                                                                       " & vbNewLine
        sSQL = sSQL & "       cast(cta.dta_titulo_financeiro as date) As dta_movimento_anterior                                 " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_titulo_financeiro cta With(nolock)                                                             " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        sSQL = sSQL & "       cta.cod_loja = @codloja                                                                           " & vbNewLine
        sSQL = sSQL & "       and cast(cta.dta_titulo_financeiro as date) < @dtahramovimentacao                                 " & vbNewLine
        ' @flgcta is the same parameter the title listing takes, so passing one value to both
        ' keeps the day lookup and the listing on the same kind of title.
        sSQL = sSQL & "       and cta.flg_cta = @flgcta                                                                         " & vbNewLine
        sSQL = sSQL & "    order by                                                                                             " & vbNewLine
        sSQL = sSQL & "       cast(cta.dta_titulo_financeiro as date) desc                                                      " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL
    End Function

    Public Shared Function SelectGetCodClienteByCNPJCPF() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " Select                                                                                                  " & vbNewLine
        sSQL = sSQL & "       cdt.cod_cliente                                                                                   " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_cliente cdt With(nolock)                                                                       " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        ' Equality means the document must be passed in exactly its stored form, punctuation and
        ' leading zeros included. Several customers sharing a document produce several rows, and
        ' an unknown document produces none.
        sSQL = sSQL & "       cdt.cnpj_cpf = @cnpjcpf                                                                           " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL
    End Function

    Public Shared Function SelectEstoque(sWhereEstoque$) As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " select                                                                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(est.cod_produto, '') as cod_produto,                                                       " & vbNewLine
        sSQL = sSQL & "       isnull(pr1.dsc_produto, '') as dsc_produto,                                                       " & vbNewLine
        sSQL = sSQL & "       isnull(pr1.dsc_tecnico, '') as dsc_tecnico,                                                       " & vbNewLine
        ' A null purchase value, package quantity or stock quantity reads as 0, so the caller
        ' cannot tell a missing value from a stored zero.
        sSQL = sSQL & "       isnull(est.valor_compra, 0.00) as valor_compra,                                                   " & vbNewLine
        sSQL = sSQL & "       isnull(est.qta_embalagem, 0.00) as qta_embalagem,                                                 " & vbNewLine
        sSQL = sSQL & "       isnull(est.qta_estoque, 0) as qta_estoque,                                                        " & vbNewLine
        ' These three date columns carry no alias prefix; SQL Server resolves each to whichever
        ' joined table has it, and would reject the query as ambiguous if both est and pr1 had a
        ' column of that name.
        sSQL = sSQL & "       dta_ultima_venda,                                                                                 " & vbNewLine
        sSQL = sSQL & "       dta_ultima_compra,                                                                                " & vbNewLine
        sSQL = sSQL & "       dta_estoque_zerado                                                                                " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_produto_estoque est with(nolock)                                                               " & vbNewLine
        ' The product table is joined LEFT OUTER so a stock row without a matching product still
        ' appears, with '' for both descriptions.
        sSQL = sSQL & "    left outer join tb_produto_basico pr1 with(nolock) on                                                " & vbNewLine
        sSQL = sSQL & "       est.cod_produto = pr1.cod_produto                                                                 " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        sSQL = sSQL & "       est.cod_loja = @codloja                                                                           " & vbNewLine
        sSQL = sSQL & "       and isnull(est.cod_produto, '') <> ''                                                             " & vbNewLine
        ' The fixed filters end here, leaving the statement open so the optional condition can be
        ' chained with AND.
        sSQL = sSQL & "       and est.status_produto = 'A'                                                                      " & vbNewLine

        ' VB compares a Nothing string as equal to String.Empty, so both Nothing and "" skip the
        ' extra filter and leave only the fixed conditions.
        If Not sWhereEstoque = String.Empty Then
            ' The text goes in as is after AND, so it must be a complete SQL boolean expression
            ' that may use the est and pr1 aliases and must not start with AND itself. Example:
            ' "est.qta_estoque > 0" yields "and est.qta_estoque > 0". A value containing OR needs
            ' its own parentheses, since otherwise SQL precedence would combine it with the fixed
            ' conditions.
            sSQL = sSQL & "       and " & sWhereEstoque & " " & vbNewLine
        End If

        sSQL = sSQL & " " & vbNewLine

        Return sSQL
    End Function

    '
    'rotinas para integracao farmacia nova
    '

    Public Shared Function SelectTBPagamentoBanco() As String

        ' Lists the distinct banks that received payments with method code '3' or '6' for one
        ' store since @dtahramovimentacao, each with a credit or debit label; needs @codloja and
        ' @dtahramovimentacao. Fragments here end in vbCrLf instead of vbNewLine, which gives the
        ' same line break on Windows.
        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " select distinct                                                                                         " & vbCrLf
        sSQL = sSQL & "       bco.cod_banco,                                                                                    " & vbCrLf
        sSQL = sSQL & "       isnull(bco.dsc_banco, '') as dsc_banco,                                                           " & vbCrLf
        ' A null ide_transacao counts as 1, so the label is 'CREDITO' for 1 or null and 'DEBITO'
        ' for any other value, such as 0 or 2.
        sSQL = sSQL & "       case when                                                                                         " & vbCrLf
        sSQL = sSQL & "          isnull(bco.ide_transacao, 1) = 1                                                               " & vbCrLf
        sSQL = sSQL & "          then 'CREDITO'                                                                                 " & vbCrLf
        sSQL = sSQL & "          else 'DEBITO'                                                                                  " & vbCrLf
        sSQL = sSQL & "          end as dsc_modalidade                                                                          " & vbCrLf
        sSQL = sSQL & "    from                                                                                                 " & vbCrLf
        sSQL = sSQL & "       tb_pagamentos pag with(nolock)                                                                    " & vbCrLf
        ' An inner join, so payments whose related code matches no bank are not listed.
        sSQL = sSQL & "    join tb_banco bco with(nolock) on                                                                    " & vbCrLf
        sSQL = sSQL & "       pag.cod_relacionado = bco.cod_banco                                                               " & vbCrLf
        sSQL = sSQL & "    where                                                                                                " & vbCrLf
        sSQL = sSQL & "       pag.cod_loja = @codloja and                                                                       " & vbCrLf
        ' >= keeps payments at exactly the start instant, and with no upper bound everything from
        ' that moment onward is read.
        sSQL = sSQL & "       pag.dta_hra_movimentacao >= @dtahramovimentacao and                                               " & vbCrLf
        ' This SQL comment disables the NSU filter; it reaches only to its own line break, and
        ' restoring it means removing the leading -- while keeping the trailing AND.
        sSQL = sSQL & "       --isnull(pag.tef_nro_nsu, '') <> '' and                                                           " & vbCrLf
        sSQL = sSQL & "       pag.cod_meio_pagamento in ('3', '6') and                                                          " & vbCrLf
        sSQL = sSQL & "       isnull(bco.cod_banco, '') <> '' and                                                               " & vbCrLf
        ' Only banks with flg_tipo 'A' and a non-empty code are returned; the card lookup in the
        ' sales item queries applies the same two tests, so the banks listed here are the ones
        ' those queries can report.
        sSQL = sSQL & "       bco.flg_tipo = 'A'                                                                                " & vbCrLf
        sSQL = sSQL & "    order by                                                                                             " & vbCrLf
        ' The sort uses the dsc_banco alias, where nulls are already '', so unnamed banks come
        ' first. DISTINCT collapses the one row per payment into one row per bank row.
        sSQL = sSQL & "       dsc_banco                                                                                         " & vbCrLf
        sSQL = sSQL & " " & vbCrLf

        Return sSQL
    End Function

    Public Shared Function SelectTBVendasPagamentosConciliacao() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " select                                                                                                  " & vbNewLine
        sSQL = sSQL & "       vd1.cod_loja,                                                                                     " & vbNewLine
        sSQL = sSQL & "       vd1.dta_hra_venda,                                                                                " & vbNewLine
        sSQL = sSQL & "       vd1.nro_venda,                                                                                    " & vbNewLine
        sSQL = sSQL & "       vd1.cod_caixa,                                                                                    " & vbNewLine
        sSQL = sSQL & "       vd1.cod_terminal,                                                                                 " & vbNewLine
        ' Payment code, related code, installments, TEF code, authorization and NSU default to ''
        ' or 0, while vlr_pagamento, tef_finalizacao and tef_nome_produto come through as stored
        ' and can be null.
        sSQL = sSQL & "       isnull(pag.cod_meio_pagamento, '') as cod_meio_pagamento,                                         " & vbNewLine
        sSQL = sSQL & "       isnull(pag.cod_relacionado, '') as cod_relacionado,                                               " & vbNewLine
        sSQL = sSQL & "       pag.vlr_pagamento,                                                                                " & vbNewLine
        sSQL = sSQL & "       isnull(pag.qtd_parcelas, 0) as qtd_parcelas,                                                      " & vbNewLine
        sSQL = sSQL & "       isnull(pag.tef_cod_tef, '') as tef_cod_tef,                                                       " & vbNewLine
        sSQL = sSQL & "       pag.tef_finalizacao,                                                                              " & vbNewLine
        sSQL = sSQL & "       pag.tef_nome_produto,                                                                             " & vbNewLine
        sSQL = sSQL & "       isnull(pag.tef_nro_autorizacao, '') as tef_nro_autorizacao,                                       " & vbNewLine
        sSQL = sSQL & "       isnull(pag.tef_nro_nsu, '') as tef_nro_nsu                                                        " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_vendas vd1 with(nolock)                                                                        " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        ' A payment belongs to a sale when store, sale number as nro_pagamento and the exact
        ' timestamp all match; a payment stored with a different time is not attached.
        sSQL = sSQL & "       tb_pagamentos pag with(nolock) on                                                                 " & vbNewLine
        sSQL = sSQL & "          vd1.cod_loja = pag.cod_loja And                                                                " & vbNewLine
        sSQL = sSQL & "          vd1.dta_hra_venda = pag.dta_hra_movimentacao And                                               " & vbNewLine
        sSQL = sSQL & "          vd1.nro_venda = pag.nro_pagamento                                                              " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        sSQL = sSQL & "       vd1.cod_loja = @codloja and                                                                       " & vbNewLine
        ' Both ends are inclusive, so a sale stamped exactly at @dtahravendaf is included.
        sSQL = sSQL & "       vd1.dta_hra_venda >= @dtahravendai and                                                            " & vbNewLine
        sSQL = sSQL & "       vd1.dta_hra_venda <= @dtahravendaf and                                                            " & vbNewLine
        sSQL = sSQL & "       vd1.sts_venda in ('Q', 'A') and                                                                   " & vbNewLine
        ' Testing a pag column in WHERE removes sales without a matching payment, so the LEFT
        ' OUTER join behaves as an inner one. A sale paid with two such payments returns two rows,
        ' with the sale columns repeated on each.
        sSQL = sSQL & "       pag.cod_meio_pagamento in ('6', '3')                                                              " & vbNewLine
        sSQL = sSQL & "    order by                                                                                             " & vbNewLine
        ' Sorting by sale time and number keeps the payments of one sale next to each other; their
        ' order within the sale is not fixed.
        sSQL = sSQL & "       vd1.dta_hra_venda,                                                                                " & vbNewLine
        sSQL = sSQL & "       vd1.nro_venda                                                                                     " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL
    End Function

    Public Shared Function SelectTitulosSolleNix() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " select                                                                                                  " & vbNewLine
        ' A disabled select item; because the fragment ends in a line break, the -- does not hide
        ' the columns after it.
        sSQL = sSQL & "       --isnull(ite.ide_seqfis, 0) as ide_seqfis,                                                                    " & vbNewLine
        sSQL = sSQL & "       cta.dta_titulo_financeiro,                                                                        " & vbNewLine
        ' Related code, installment, values, document and order number default to '' or 0; the
        ' title date, number and payment date are returned as stored.
        sSQL = sSQL & "       cta.nro_titulo_financeiro,                                                                        " & vbNewLine
        sSQL = sSQL & "       isnull(cta.cod_relacionado, '') as cod_relacionado,                                               " & vbNewLine
        sSQL = sSQL & "       isnull(cta.nro_parcela_atual, 0) as nro_parcela_atual,                                            " & vbNewLine
        sSQL = sSQL & "       isnull(cta.vlr_titulo, 0) as vlr_titulo,                                                          " & vbNewLine
        sSQL = sSQL & "       isnull(cta.vlr_pagamento, 0) as vlr_pagamento,                                                    " & vbNewLine
        sSQL = sSQL & "       isnull(cta.nro_cgcpf, '') as nro_cgcpf,                                                           " & vbNewLine
        sSQL = sSQL & "       isnull(cta.nro_pedido, '') as nro_pedido,                                                         " & vbNewLine
        ' A null emission date falls back to the title date, and a null due date to the server's
        ' current time when the query runs, so these two columns are not null.
        sSQL = sSQL & "       isnull(cta.dta_emissao, cta.dta_titulo_financeiro) as dta_emissao,                                " & vbNewLine
        sSQL = sSQL & "       isnull(cta.dta_vencimento, getdate()) as dta_vencimento,                                          " & vbNewLine
        sSQL = sSQL & "       cta.dta_pagamento,                                                                                " & vbNewLine
        sSQL = sSQL & "       isnull(cta.sts_titulo_financeiro, '') as sts_titulo_financeiro,                                   " & vbNewLine
        ' The name column depends on flg_titulo_financeiro: 'F' takes the manufacturer fantasy
        ' name, 'U' the system user name, any other value ''. Both lookups join on cod_relacionado
        ' and run for every row; the CASE only picks which result to show, so a code present in
        ' both tables does not mix names.
        sSQL = sSQL & "       case                                                                                              " & vbNewLine
        sSQL = sSQL & "          when cta.flg_titulo_financeiro = 'F'                                                           " & vbNewLine
        sSQL = sSQL & "             then isnull(fo.dsc_fantasia, '')                                                            " & vbNewLine
        sSQL = sSQL & "          when cta.flg_titulo_financeiro = 'U'                                                           " & vbNewLine
        sSQL = sSQL & "             then isnull(u.dsc_usuario_sistema, '')                                                      " & vbNewLine
        sSQL = sSQL & "          else ''                                                                                        " & vbNewLine
        sSQL = sSQL & "          end as dsc_fantasia,                                                                           " & vbNewLine
        sSQL = sSQL & "       isnull(pc.dsc_plano_contas, '') as dsc_plano_contas,                                              " & vbNewLine
        ' The * appends all columns of cta, pc, fo and u after the named ones, so names such as
        ' cod_relacionado and dsc_fantasia occur more than once in the result; a reader that looks
        ' columns up by name must account for the repeats.
        sSQL = sSQL & "       *                                                                                                 " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_titulo_financeiro cta with(nolock)                                                             " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_plano_contas pc with(nolock) on                                                                " & vbNewLine
        sSQL = sSQL & "          cta.cod_plano_contas = pc.cod_plano_contas                                                     " & vbNewLine
        sSQL = sSQL & "     left outer join                                                                                     " & vbNewLine
        sSQL = sSQL & "       tb_fabricante fo with(nolock) on                                                                  " & vbNewLine
        sSQL = sSQL & "          cta.cod_relacionado = fo.cod_fabricante                                                        " & vbNewLine
        sSQL = sSQL & "     left outer join                                                                                     " & vbNewLine
        sSQL = sSQL & "       tb_usuario_sistema u with(nolock) on                                                              " & vbNewLine
        sSQL = sSQL & "          cta.cod_relacionado = u.cod_usuario_sistema                                                    " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        sSQL = sSQL & "       cta.cod_loja = @codloja                                                                           " & vbNewLine
        ' This fragment ends with vbCrLf and no padding; the break still keeps the next AND on its
        ' own line.
        sSQL = sSQL & "       and cta.flg_cta = @flgcta" & vbCrLf
        sSQL = sSQL & "       and                                                                                               " & vbNewLine
        ' A title qualifies by either date. Example with a window covering day D: a title dated
        ' D-3 and paid on D comes in through the second branch, an unpaid title dated D through
        ' the first, and a title dated D-3 and paid on D-1 through neither.
        sSQL = sSQL & "       (                                                                                                 " & vbNewLine
        sSQL = sSQL & "          (                                                                                              " & vbNewLine
        sSQL = sSQL & "             cta.dta_titulo_financeiro >= @dtahramovimentoi                                              " & vbNewLine
        sSQL = sSQL & "             and cta.dta_titulo_financeiro <=  @dtahramovimentof 		                                 " & vbNewLine
        sSQL = sSQL & "          )                                                                                              " & vbNewLine
        sSQL = sSQL & "          or                                                                                             " & vbNewLine
        sSQL = sSQL & "          -- pegar titutlos pagos no dia (data titulo diferente data pagamento)                              " & vbNewLine
        sSQL = sSQL & "          (                                                                                              " & vbNewLine
        ' A null payment date never passes this branch, so an unpaid title counts only when its
        ' title date lies inside the window.
        sSQL = sSQL & "             isnull(cta.dta_pagamento, '') <> ''                                                         " & vbNewLine
        sSQL = sSQL & "             and cta.dta_pagamento >= @dtahramovimentoi                                                  " & vbNewLine
        sSQL = sSQL & "             and cta.dta_pagamento <=  @dtahramovimentof 		                                         " & vbNewLine
        sSQL = sSQL & "          )                                                                                              " & vbNewLine
        sSQL = sSQL & "       )                                                                                                 " & vbNewLine
        ' Sorted by title date, number and installment, so the installments of one title come in
        ' order when they share a title date.
        sSQL = sSQL & "    order by                                                                                             " & vbNewLine
        sSQL = sSQL & "       cta.dta_titulo_financeiro,                                                                        " & vbNewLine
        sSQL = sSQL & "       cta.nro_titulo_financeiro,                                                                        " & vbNewLine
        sSQL = sSQL & "       cta.nro_parcela_atual                                                                             " & vbNewLine

        Return sSQL
    End Function

    Public Shared Function SelectComprasItensSolleNix() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " select                                                                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(ite.ide_seqfis, 0) as ide_seqfis,                                                          " & vbNewLine
        sSQL = sSQL & "       isnull(ite.nro_cfop, '') as nro_cfop,                                                             " & vbNewLine
        ' Quantity, discount total, unit price and net value are returned raw and can be null,
        ' unlike the tax and cost fields below, which default to 0.
        sSQL = sSQL & "       ite.qtd_pedido as qtd_pedido,                                                                     " & vbNewLine
        sSQL = sSQL & "       ite.vlr_desc_total as vlr_desc_total,                                                             " & vbNewLine
        sSQL = sSQL & "       ite.vlr_item as vlr_item,                                                                         " & vbNewLine
        sSQL = sSQL & "       ite.vlr_liquido as vlr_liquido,                                                                   " & vbNewLine
        ' Two package sizes are returned: qtd_embalagem_compra from the note line and
        ' qtd_embalagem from the store's stock row, each set to 1 when null, so a caller dividing
        ' by them does not hit zero from a missing value.
        sSQL = sSQL & "       isnull(ite.qtd_embalagem, 1) as qtd_embalagem_compra,                                            " & vbNewLine
        ' The discount is derived rather than read: unit price times quantity minus net value.
        ' Example: 3 units at 10.00 with net 27.00 give 30.00 - 27.00 = 3.00. A null in any of the
        ' three makes the result null, since none is wrapped in isnull.
        sSQL = sSQL & "       ((ite.vlr_item * ite.qtd_pedido) - ite.vlr_liquido) as vlr_desconto,                              " & vbNewLine
        sSQL = sSQL & "       isnull(pr2.valor_compra, 0) as vlr_compra,                                                        " & vbNewLine
        sSQL = sSQL & "       isnull(pr2.qta_embalagem, 1) as qtd_embalagem,                                                    " & vbNewLine
        sSQL = sSQL & "       isnull(ite.vlr_ipi, 0) as vlr_ipi,                                                                " & vbNewLine
        sSQL = sSQL & "       isnull(ite.cod_situacao, '') as cod_situacao,                                                     " & vbNewLine
        sSQL = sSQL & "       isnull(ite.vlr_outros, 0) as vlr_outros,                                                          " & vbNewLine
        sSQL = sSQL & "       isnull(ite.vlr_despesas, 0) as vlr_despesas,                                                      " & vbNewLine
        sSQL = sSQL & "       isnull(ite.vlr_icms, 0) as vlr_icms,                                                              " & vbNewLine
        sSQL = sSQL & "       isnull(ite.vlr_frete, 0) as vlr_frete,                                                            " & vbNewLine
        sSQL = sSQL & "       isnull(ite.vlr_fcp, 0) as vlr_fcp,                                                                " & vbNewLine
        sSQL = sSQL & "       isnull(ite.vlr_desoneracao, 0) as vlr_desoneracao,                                                " & vbNewLine
        sSQL = sSQL & "       ntf.dta_hra_nota,                                                                                 " & vbNewLine
        sSQL = sSQL & "       isnull(ntf.nro_serie, '') as nro_serie,                                                           " & vbNewLine
        sSQL = sSQL & "       isnull(ntf.nro_nota, '') as nro_nota,                                                             " & vbNewLine
        sSQL = sSQL & "       isnull(ntf.nro_cnpj, '') as nro_cnpj,                                                             " & vbNewLine
        ' A null flag is shown as 'F', but the supplier lookup tests the raw column, so such a
        ' note reports 'F' with an empty fornecedor_descricao.
        sSQL = sSQL & "       isnull(ntf.flag_relaciona, 'F') as flag_relaciona,                                                " & vbNewLine
        ' Each name below takes one field and falls back to another when the first is null, empty
        ' or only spaces; the trim serves the test only, so the returned name keeps its own
        ' spaces. For the manufacturer the fantasy name comes first and the legal name is the
        ' fallback.
        sSQL = sSQL & "       (case when ltrim(rtrim(isnull(fab.dsc_fantasia, ''))) <> ''                                       " & vbNewLine
        sSQL = sSQL & "          then                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(fab.dsc_fantasia, '')                                                                " & vbNewLine
        sSQL = sSQL & "          else                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(fab.dsc_razao, '')                                                                   " & vbNewLine
        sSQL = sSQL & "       end) as fab_dsc_fantasia,                                                                         " & vbNewLine
        ' For the supplier and the customer the order is reversed: legal name first, fantasy name
        ' as fallback.
        sSQL = sSQL & "       (case when ltrim(rtrim(isnull(forn.razao_social, ''))) <> ''                                      " & vbNewLine
        sSQL = sSQL & "          then                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(forn.razao_social, '')                                                               " & vbNewLine
        sSQL = sSQL & "          else                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(forn.nome_fantasia, '')                                                              " & vbNewLine
        sSQL = sSQL & "       end) as fornecedor_descricao,                                                                     " & vbNewLine
        sSQL = sSQL & "       (case when ltrim(rtrim(isnull(cdt.razao_social, ''))) <> ''                                       " & vbNewLine
        sSQL = sSQL & "          then                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(cdt.razao_social, '')                                                                " & vbNewLine
        sSQL = sSQL & "          else                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(cdt.nome_fantasia, '')                                                               " & vbNewLine
        sSQL = sSQL & "       end) as cliente_descricao,                                                                        " & vbNewLine
        sSQL = sSQL & "       ite.cod_produto,                                                                                  " & vbNewLine
        ' The item description takes the technical description and falls back to the product
        ' description.
        sSQL = sSQL & "       (case when ltrim(rtrim(isnull(pr1.dsc_tecnico, ''))) <> ''                                        " & vbNewLine
        sSQL = sSQL & "          then                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(pr1.dsc_tecnico, '')                                                                 " & vbNewLine
        sSQL = sSQL & "          else                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(pr1.dsc_produto, '')                                                                 " & vbNewLine
        sSQL = sSQL & "       end) as descricao,                                                                                " & vbNewLine
        sSQL = sSQL & "       isnull(lin.dsc_linha_produto, '') as dsc_linha_produto,                                           " & vbNewLine
        sSQL = sSQL & "       isnull(atr1.dsc_atributo_1, '') as dsc_atributo_1,                                                " & vbNewLine
        sSQL = sSQL & "       isnull(gru.dsc_grupo_produto, '') as dsc_grupo_produto                                            " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_nota ntf with(nolock)                                                                          " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_itens_movimentacao ite with(nolock) on                                                         " & vbNewLine
        sSQL = sSQL & "          ntf.cod_loja = ite.cod_loja                                                                    " & vbNewLine
        sSQL = sSQL & "          and ntf.nro_nota = ite.nro_movimentacao                                                        " & vbNewLine
        sSQL = sSQL & "          and ntf.dta_hra_nota = ite.dta_movimentacao                                                    " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_produto_basico pr1 with(nolock) on                                                             " & vbNewLine
        sSQL = sSQL & "          ite.cod_produto = pr1.cod_produto                                                              " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_produto_estoque pr2 with(nolock) on                                                            " & vbNewLine
        sSQL = sSQL & "          ite.cod_loja = pr2.cod_loja                                                                    " & vbNewLine
        sSQL = sSQL & "          and ite.cod_produto = pr2.cod_produto                                                          " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_linha_produto lin with(nolock) on                                                              " & vbNewLine
        sSQL = sSQL & "          pr1.cod_linha_produto = lin.cod_linha_produto                                                  " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_atributo_1 atr1 with(nolock) on                                                                " & vbNewLine
        sSQL = sSQL & "          pr1.cod_atributo_1 = atr1.cod_atributo_1                                                       " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_grupo_produto gru with(nolock) on                                                              " & vbNewLine
        sSQL = sSQL & "          pr1.cod_grupo_produto = gru.cod_grupo_produto                                                  " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_fabricante fab with(nolock) on                                                                 " & vbNewLine
        sSQL = sSQL & "          pr1.cod_fabricante = fab.cod_fabricante                                                        " & vbNewLine
        ' Customer data is looked up only when the note's flag is 'C', matching the note CNPJ to
        ' the customer document; with no match or another flag the apply yields nulls and
        ' cliente_descricao becomes ''. TOP 1 without ORDER BY leaves the choice to the server
        ' when several customers share a document.
        sSQL = sSQL & "    outer apply                                                                                          " & vbNewLine
        sSQL = sSQL & "    (                                                                                                    " & vbNewLine
        sSQL = sSQL & "          select top 1                                                                                   " & vbNewLine
        sSQL = sSQL & "                razao_social,                                                                            " & vbNewLine
        sSQL = sSQL & "                nome_fantasia                                                                            " & vbNewLine
        sSQL = sSQL & "             from tb_cliente cdt with(nolock)                                                            " & vbNewLine
        sSQL = sSQL & "             where                                                                                       " & vbNewLine
        sSQL = sSQL & "                ntf.flag_relaciona = 'C'                                                                 " & vbNewLine
        sSQL = sSQL & "                and ntf.nro_cnpj = cdt.cnpj_cpf                                                          " & vbNewLine
        sSQL = sSQL & "    ) as cdt                                                                                             " & vbNewLine
        ' The supplier side does the same for flag 'F' against the manufacturer table, renaming
        ' dsc_razao and dsc_fantasia so both lookups expose razao_social and nome_fantasia to the
        ' CASE expressions. Because the flags differ, at most one of the two lookups returns a row
        ' for a note.
        sSQL = sSQL & "    outer apply                                                                                          " & vbNewLine
        sSQL = sSQL & "    (                                                                                                    " & vbNewLine
        sSQL = sSQL & "          select top 1                                                                                   " & vbNewLine
        sSQL = sSQL & "                dsc_razao as razao_social,                                                               " & vbNewLine
        sSQL = sSQL & "                dsc_fantasia as nome_fantasia                                                            " & vbNewLine
        sSQL = sSQL & "             from tb_fabricante forn with(nolock)                                                        " & vbNewLine
        sSQL = sSQL & "             where                                                                                       " & vbNewLine
        sSQL = sSQL & "                ntf.flag_relaciona = 'F'                                                                 " & vbNewLine
        sSQL = sSQL & "                and ntf.nro_cnpj = forn.cnpjcpf                                                          " & vbNewLine
        sSQL = sSQL & "    ) as forn                                                                                            " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        sSQL = sSQL & "       ntf.cod_loja = @codloja                                                                           " & vbNewLine
        ' Both ends of the window are inclusive and compare the full note timestamp.
        sSQL = sSQL & "       and ntf.dta_hra_nota >= @dtahramovimentoi                                                         " & vbNewLine
        sSQL = sSQL & "       and ntf.dta_hra_nota <=  @dtahramovimentof                                                        " & vbNewLine
        ' Notes without series, number or CNPJ are skipped, and the tests on ite make the item
        ' join act as an inner join, so notes without 'R' items are not listed.
        sSQL = sSQL & "       and isnull(ntf.nro_serie, '') <> ''                                                               " & vbNewLine
        sSQL = sSQL & "       and isnull(ntf.nro_nota, '') <> ''                                                                " & vbNewLine
        sSQL = sSQL & "       and isnull(ntf.nro_cnpj, '') <> ''                                                                " & vbNewLine
        sSQL = sSQL & "       and isnull(ite.cod_produto, '') <>  ''                                                            " & vbNewLine
        sSQL = sSQL & "       and ite.flg_movimentacao = 'R' 						                                              " & vbNewLine
        ' Order is note time, electronic key, then item sequence, so the lines of one note stay
        ' together and in sequence even when two notes share a timestamp.
        sSQL = sSQL & "    order by                                                                                             " & vbNewLine
        sSQL = sSQL & "       ntf.dta_hra_nota,                                                                                 " & vbNewLine
        sSQL = sSQL & "       ntf.key_eletronica,                                                                               " & vbNewLine
        sSQL = sSQL & "       ite.ide_seqfis                                                                                " & vbNewLine


        Return sSQL
    End Function

    ''' <summary>
    ''' Same notes and filters as SelectComprasItensSolleNix, but lines of one note with the same
    ''' product and unit price are summed into one row. Example: two lines of a product at 5.00 with
    ''' quantities 2 and 3 give one row with qtd_pedido 5. At 5.00 and 5.50 they stay two rows.
    ''' </summary>
    Public Shared Function SelectComprasItensWSRalsaNex() As String

        ' Needs the same three parameters as the ungrouped purchase query. Columns outside the
        ' GROUP BY, such as ide_seqfis, CFOP and the tax values, are not returned; each returned
        ' field is either grouped or summed.
        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " select                                                                                                  " & vbNewLine
        ' Quantity, discount total and net value are summed over the lines of a group, while
        ' vlr_item is a grouping column and therefore the same for every line in it.
        sSQL = sSQL & "       sum(ite.qtd_pedido) as qtd_pedido,                                                                " & vbNewLine
        sSQL = sSQL & "       sum(ite.vlr_desc_total) as vlr_desc_total,                                                        " & vbNewLine
        sSQL = sSQL & "       ite.vlr_item as vlr_item,                                                                         " & vbNewLine
        sSQL = sSQL & "       sum(ite.vlr_liquido) as vlr_liquido,                                                              " & vbNewLine
        ' The derived discount is summed line by line. Example: lines of 2 at 5.00 net 9.00 and 3
        ' at 5.00 net 14.00 give (10.00 - 9.00) + (15.00 - 14.00) = 2.00, equal to 5.00 * 5 -
        ' 23.00 because the price is shared. A line whose discount is null is skipped by SUM.
        sSQL = sSQL & "       sum((ite.vlr_item * ite.qtd_pedido) - ite.vlr_liquido) as vlr_desconto,                           " & vbNewLine
        sSQL = sSQL & "       ntf.dta_hra_nota,                                                                                 " & vbNewLine
        sSQL = sSQL & "       isnull(ntf.nro_serie, '') as nro_serie,                                                           " & vbNewLine
        sSQL = sSQL & "       isnull(ntf.nro_nota, '') as nro_nota,                                                             " & vbNewLine
        sSQL = sSQL & "       isnull(ntf.nro_cnpj, '') as nro_cnpj,                                                             " & vbNewLine
        sSQL = sSQL & "       isnull(ntf.flag_relaciona, 'F') as flag_relaciona,                                                " & vbNewLine
        sSQL = sSQL & "       (case when ltrim(rtrim(isnull(forn.razao_social, ''))) <> ''                                      " & vbNewLine
        sSQL = sSQL & "          then                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(forn.razao_social, '')                                                               " & vbNewLine
        sSQL = sSQL & "          else                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(forn.nome_fantasia, '')                                                              " & vbNewLine
        sSQL = sSQL & "       end) as fornecedor_descricao,                                                                     " & vbNewLine
        sSQL = sSQL & "       (case when ltrim(rtrim(isnull(cdt.razao_social, ''))) <> ''                                       " & vbNewLine
        sSQL = sSQL & "          then                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(cdt.razao_social, '')                                                                " & vbNewLine
        sSQL = sSQL & "          else                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(cdt.nome_fantasia, '')                                                               " & vbNewLine
        sSQL = sSQL & "       end) as cliente_descricao,                                                                        " & vbNewLine
        sSQL = sSQL & "       ite.cod_produto,                                                                                  " & vbNewLine
        sSQL = sSQL & "       (case when ltrim(rtrim(isnull(pr1.dsc_tecnico, ''))) <> ''                                        " & vbNewLine
        sSQL = sSQL & "          then                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(pr1.dsc_tecnico, '')                                                                 " & vbNewLine
        sSQL = sSQL & "          else                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(pr1.dsc_produto, '')                                                                 " & vbNewLine
        sSQL = sSQL & "       end) as descricao                                                                                 " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_nota ntf with(nolock)                                                                          " & vbNewLine
        sSQL = sSQL & "    left outer join tb_itens_movimentacao ite with(nolock) on                                            " & vbNewLine
        sSQL = sSQL & "       ntf.cod_loja = ite.cod_loja                                                                       " & vbNewLine
        sSQL = sSQL & "       and ntf.nro_nota = ite.nro_movimentacao                                                           " & vbNewLine
        sSQL = sSQL & "       and ntf.dta_hra_nota = ite.dta_movimentacao                                                       " & vbNewLine
        ' Only the product table is joined, for the description; line, group and manufacturer data
        ' are not read here.
        sSQL = sSQL & "    left outer join tb_produto_basico pr1 with(nolock) on                                               " & vbNewLine
        sSQL = sSQL & "       ite.cod_produto = pr1.cod_produto                                                                 " & vbNewLine
        sSQL = sSQL & "    outer apply                                                                                          " & vbNewLine
        sSQL = sSQL & "    (                                                                                                    " & vbNewLine
        sSQL = sSQL & "          select top 1                                                                                   " & vbNewLine
        sSQL = sSQL & "                razao_social,                                                                            " & vbNewLine
        sSQL = sSQL & "                nome_fantasia                                                                            " & vbNewLine
        sSQL = sSQL & "             from tb_cliente cdt with(nolock)                                                            " & vbNewLine
        sSQL = sSQL & "             where                                                                                       " & vbNewLine
        sSQL = sSQL & "                ntf.flag_relaciona = 'C'                                                                 " & vbNewLine
        sSQL = sSQL & "                and ntf.nro_cnpj = cdt.cnpj_cpf                                                          " & vbNewLine
        sSQL = sSQL & "    ) as cdt                                                                                             " & vbNewLine
        sSQL = sSQL & "    outer apply                                                                                          " & vbNewLine
        sSQL = sSQL & "    (                                                                                                    " & vbNewLine
        sSQL = sSQL & "          select top 1                                                                                   " & vbNewLine
        sSQL = sSQL & "                dsc_razao as razao_social,                                                               " & vbNewLine
        sSQL = sSQL & "                dsc_fantasia as nome_fantasia                                                            " & vbNewLine
        sSQL = sSQL & "             from tb_fabricante forn with(nolock)                                                        " & vbNewLine
        sSQL = sSQL & "             where                                                                                       " & vbNewLine
        sSQL = sSQL & "                ntf.flag_relaciona = 'F'                                                                 " & vbNewLine
        sSQL = sSQL & "                and ntf.nro_cnpj = forn.cnpjcpf                                                          " & vbNewLine
        sSQL = sSQL & "    ) as forn                                                                                            " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        sSQL = sSQL & "       ntf.cod_loja = @codloja                                                                           " & vbNewLine
        sSQL = sSQL & "       and ntf.dta_hra_nota >= @dtahramovimentoi                                                         " & vbNewLine
        sSQL = sSQL & "       and ntf.dta_hra_nota <=  @dtahramovimentof                                                        " & vbNewLine
        sSQL = sSQL & "       and isnull(ntf.nro_serie, '') <> ''                                                               " & vbNewLine
        sSQL = sSQL & "       and isnull(ntf.nro_nota, '') <> ''                                                                " & vbNewLine
        sSQL = sSQL & "       and isnull(ntf.nro_cnpj, '') <> ''                                                                " & vbNewLine
        sSQL = sSQL & "       and isnull(ite.cod_produto, '') <>  ''                                                            " & vbNewLine
        sSQL = sSQL & "       and ite.flg_movimentacao = 'R' 						                                              " & vbNewLine
        ' Each non-aggregated select expression has to appear here in matching form, including the
        ' three CASE name expressions; changing one copy without the other makes SQL Server reject
        ' the query.
        sSQL = sSQL & "    group by                                                                                             " & vbNewLine
        sSQL = sSQL & "       ite.vlr_item,                                                                                     " & vbNewLine
        sSQL = sSQL & "       ntf.dta_hra_nota,                                                                                 " & vbNewLine
        sSQL = sSQL & "       ntf.nro_serie,                                                                                    " & vbNewLine
        sSQL = sSQL & "       ntf.nro_nota,                                                                                     " & vbNewLine
        sSQL = sSQL & "       ntf.nro_cnpj,                                                                                     " & vbNewLine
        sSQL = sSQL & "       (case when ltrim(rtrim(isnull(forn.razao_social, ''))) <> ''                                      " & vbNewLine
        sSQL = sSQL & "          then                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(forn.razao_social, '')                                                               " & vbNewLine
        sSQL = sSQL & "          else                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(forn.nome_fantasia, '')                                                              " & vbNewLine
        sSQL = sSQL & "       end),                                                                                             " & vbNewLine
        sSQL = sSQL & "       (case when ltrim(rtrim(isnull(cdt.razao_social, ''))) <> ''                                       " & vbNewLine
        sSQL = sSQL & "          then                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(cdt.razao_social, '')                                                                " & vbNewLine
        sSQL = sSQL & "          else                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(cdt.nome_fantasia, '')                                                               " & vbNewLine
        sSQL = sSQL & "       end),                                                                                             " & vbNewLine
        sSQL = sSQL & "       ite.cod_produto,                                                                                  " & vbNewLine
        sSQL = sSQL & "       (case when ltrim(rtrim(isnull(pr1.dsc_tecnico, ''))) <> ''                                        " & vbNewLine
        sSQL = sSQL & "          then                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(pr1.dsc_tecnico, '')                                                                 " & vbNewLine
        sSQL = sSQL & "          else                                                                                           " & vbNewLine
        sSQL = sSQL & "             isnull(pr1.dsc_produto, '')                                                                 " & vbNewLine
        sSQL = sSQL & "       end),                                                                                             " & vbNewLine
        ' The raw ntf.flag_relaciona is grouped while the select shows isnull(ntf.flag_relaciona,
        ' 'F'); SQL Server accepts this because the select only wraps a grouping column.
        sSQL = sSQL & "       ntf.flag_relaciona,                                                                               " & vbNewLine
        ' The electronic key is grouped but not selected, so two notes sharing date, series,
        ' number and CNPJ but differing in key stay in separate groups and look like duplicate
        ' rows.
        sSQL = sSQL & "       ntf.Key_eletronica                                                                                " & vbNewLine
        ' Sorting stops at the note number, so the order of product groups within one note is not
        ' fixed.
        sSQL = sSQL & "    order by                                                                                             " & vbNewLine
        sSQL = sSQL & "       ntf.dta_hra_nota,                                                                                 " & vbNewLine
        sSQL = sSQL & "       ntf.nro_serie,                                                                                    " & vbNewLine
        sSQL = sSQL & "       ntf.nro_nota" & vbCrLf
        sSQL = sSQL & " " & vbNewLine


        Return sSQL
    End Function

    Public Shared Function SelectVendasItensSolleNix() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " select                                                                                                  " & vbNewLine
        sSQL = sSQL & "       vd1.cod_loja,                                                                                     " & vbNewLine
        sSQL = sSQL & "       vd1.dta_hra_venda,                                                                                " & vbNewLine
        sSQL = sSQL & "       vd1.nro_venda,                                                                                    " & vbNewLine
        sSQL = sSQL & "       isnull(vd1.coo, '') as ecf_coo,                                                                   " & vbNewLine
        sSQL = sSQL & "       isnull(vd1.cod_terminal, '') as cod_terminal,                                                     " & vbNewLine
        ' A null sequence number reads as 0, so items without one cannot be told apart by
        ' ide_seqfis.
        sSQL = sSQL & "       isnull(ite.ide_seqfis, 0) as ide_seqfis,                                                          " & vbNewLine
        sSQL = sSQL & "       ite.cod_produto,                                                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(pr1.dsc_produto, '') as dsc_produto,                                                       " & vbNewLine
        sSQL = sSQL & "       isnull(pr1.dsc_tecnico, '') as dsc_tecnico,                                                       " & vbNewLine
        ' Fixed defaults replace nulls in these columns: 'UN' for unit, 'I' for tax code, 'D' for
        ' curva_abcq, 'X' for item status, and 0 for percentages, stock and vlr_pmu.
        sSQL = sSQL & "       isnull(ite.cod_unidade, 'UN') as cod_unidade,                                                     " & vbNewLine
        sSQL = sSQL & "       isnull(fab.dsc_fantasia, '') as fab_dsc_fantasia,                                                 " & vbNewLine
        sSQL = sSQL & "       isnull(ite.cod_tributacao, 'I') as cod_tributacao,                                                " & vbNewLine
        sSQL = sSQL & "       isnull(ite.per_tributacao, 0) as per_tributacao,                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(ite.per_desc_3, 0) as per_desc_3,                                                          " & vbNewLine
        sSQL = sSQL & "       isnull(ite.curva_abcq, 'D')as curva_abcq,                                                         " & vbNewLine
        sSQL = sSQL & "       isnull(ite.qtd_estoque, 0) as qtd_estoque,                                                        " & vbNewLine
        sSQL = sSQL & "       isnull(ite.sts_item_movimentacao, 'X') as sts_item,                                               " & vbNewLine
        sSQL = sSQL & "       isnull(ite.vlr_pmu, 0) as vlr_pmu,                                                                " & vbNewLine
        sSQL = sSQL & "       ite.qtd_pedido,                                                                                   " & vbNewLine
        sSQL = sSQL & "       ite.vlr_item,                                                                                     " & vbNewLine
        sSQL = sSQL & "       ite.vlr_desc_total,                                                                               " & vbNewLine
        sSQL = sSQL & "       ite.vlr_liquido,                                                                                  " & vbNewLine
        ' Sale and purchase prices from the stock row are not wrapped in isnull, so an item
        ' without a stock row for the store returns them as null.
        sSQL = sSQL & "       pr2.valor_venda,                                                                                  " & vbNewLine
        sSQL = sSQL & "       pr2.valor_compra,                                                                                 " & vbNewLine
        sSQL = sSQL & "       isnull(ite.nro_cgcpf, '') as nro_cgcpf_altn,                                                      " & vbNewLine
        sSQL = sSQL & "       isnull(ite.cod_vendedor, '') as cod_vendedor,                                                     " & vbNewLine
        sSQL = sSQL & "       isnull(lin.dsc_linha_produto, '') as dsc_linha_produto,                                           " & vbNewLine
        sSQL = sSQL & "       isnull(atr1.dsc_atributo_1, '') as dsc_atributo_1,                                                " & vbNewLine
        sSQL = sSQL & "       isnull(gru.dsc_grupo_produto, '') as dsc_grupo_produto,                                           " & vbNewLine
        sSQL = sSQL & "       isnull(usr.dsc_usuario_sistema, '') as nome_vendedor,                                             " & vbNewLine
        sSQL = sSQL & "       isnull(gcl.vl_perc_comissao, 0) as vl_perc_comissao,                                              " & vbNewLine
        sSQL = sSQL & "       isnull(ic.flg_produto_quantidade, 'N') as flg_produto_quantidade,                                 " & vbNewLine
        sSQL = sSQL & "       isnull(ic.flg_sobre_promocao, 'N') as flg_sobre_promocao,                                         " & vbNewLine
        sSQL = sSQL & "       isnull(ic.per_responsavel, 0) as per_responsavel,                                                 " & vbNewLine
        sSQL = sSQL & "       isnull(ic.per_endereco, 0) as per_endereco,                                                       " & vbNewLine
        sSQL = sSQL & "       isnull(ic.per_margem, 0) as per_margem,                                                           " & vbNewLine
        sSQL = sSQL & "       isnull(ic.per_desconto, 0) as per_desconto,                                                       " & vbNewLine
        ' cod_pbm is read from the budget item's cod_administrador; a sale without a matching
        ' budget line returns ''.
        sSQL = sSQL & "       isnull(orci.cod_administrador, '') as cod_pbm,                                                    " & vbNewLine
        sSQL = sSQL & "       isnull(cfec.nro_controle, '') as cfec_coo,                                                        " & vbNewLine
        sSQL = sSQL & "       isnull(cfec.key_acesso, '') as cfec_chave,                                                        " & vbNewLine
        sSQL = sSQL & "       isnull(cfec.nro_modelo, '') as cfec_modelo,                                                       " & vbNewLine
        sSQL = sSQL & "       isnull(cfec.nro_serie, '') as cfec_serie,                                                         " & vbNewLine
        sSQL = sSQL & "       isnull(ntf.nro_nota, '') as ntf_coo,                                                              " & vbNewLine
        sSQL = sSQL & "       isnull(ntf.key_eletronica, '') as ntf_chave,                                                      " & vbNewLine
        sSQL = sSQL & "       isnull(ntf.nro_modelo, '') as ntf_modelo,                                                         " & vbNewLine
        sSQL = sSQL & "       isnull(ntf.nro_serie, '') as ntf_serie,                                                           " & vbNewLine
        sSQL = sSQL & "       isnull(rec.nro_crm, '') as nro_crm,                                                               " & vbNewLine
        sSQL = sSQL & "       isnull(rec.cod_orgao, '') as cod_crm,                                                             " & vbNewLine
        sSQL = sSQL & "       isnull(rec.cod_orgaouf, '') as cod_crmuf,                                                         " & vbNewLine
        ' Payment fields fall back to -1 for method codes and '' for names when the sale has no
        ' matching payment.
        sSQL = sSQL & "       isnull(pagfp.cod_meio_pagamento, -1) as cod_meio_pagamento,                                       " & vbNewLine
        sSQL = sSQL & "       isnull(pagcartao.cod_meio_pagamento, -1) as tipopgto,                                             " & vbNewLine
        sSQL = sSQL & "       isnull(pagcartao.dsc_banco, '') as bandeiracartaopgto,                                            " & vbNewLine
        ' ide_transacao falls back to 0 here, whereas the bank list query reads a null
        ' ide_transacao as 1 and labels it 'CREDITO'.
        sSQL = sSQL & "       isnull(pagcartao.ide_transacao, 0) as ide_transacao,                                              " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.cod_meio_pagamento, -1) as cliente_cod_meio_pagamento,                              " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.cod_cliente, '') as cliente_cod_cliente,                                            " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.cnpj_cpf, '') as cliente_cnpj_cpf,                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nro_ddd, '') as cliente_nro_ddd,                                                    " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nro_fone, '') as cliente_nro_fone,                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nro_celular, '') as cliente_nro_celular,                                            " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nome_logradouro, '') as cliente_nome_logradouro,                                    " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nro_imovel, '') as cliente_nro_imovel,                                              " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.complemento, '') as cliente_complemento,                                            " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.bairro, '') as cliente_bairro,                                                      " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.municipio, '') as cliente_municipio,                                                " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nro_cep, '') as cliente_nro_cep,                                                    " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.uf, '') as cliente_uf,                                                              " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nome_contato, '') as cliente_email                                                  " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_vendas vd1 with(nolock)                                                                        " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        ' Items are matched to the sale by store, movement number and exact timestamp. The WHERE
        ' test on ite.flg_movimentacao removes sales without items, so this join acts as an inner
        ' join and yields one row per item before any repetition from later joins.
        sSQL = sSQL & "       tb_itens_movimentacao ite with(nolock) on                                                         " & vbNewLine
        sSQL = sSQL & "          vd1.cod_loja = ite.cod_loja and                                                                " & vbNewLine
        sSQL = sSQL & "          vd1.nro_venda = ite.nro_movimentacao and                                                       " & vbNewLine
        sSQL = sSQL & "          vd1.dta_hra_venda = ite.dta_movimentacao                                                       " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        ' Commission data matches on the full item identity, including ide_seqfis and product, so
        ' it attaches to one specific line.
        sSQL = sSQL & "       tb_itens_comissao ic with(nolock) on                                                              " & vbNewLine
        sSQL = sSQL & "          ite.cod_loja = ic.cod_loja and                                                                 " & vbNewLine
        sSQL = sSQL & "          ite.dta_movimentacao = ic.dta_movimentacao and                                                 " & vbNewLine
        sSQL = sSQL & "          ite.nro_movimentacao = ic.nro_movimentacao and                                                 " & vbNewLine
        sSQL = sSQL & "          ite.ide_seqfis = ic.ide_seqfis and                                                             " & vbNewLine
        sSQL = sSQL & "          ite.cod_produto = ic.cod_produto                                                               " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_produto_basico pr1 with(nolock) on                                                             " & vbNewLine
        sSQL = sSQL & "          ite.cod_produto = pr1.cod_produto                                                              " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_produto_estoque pr2 with(nolock) on                                                            " & vbNewLine
        sSQL = sSQL & "          ite.cod_loja = pr2.cod_loja and                                                                " & vbNewLine
        sSQL = sSQL & "          ite.cod_produto = pr2.cod_produto                                                              " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_linha_produto lin with(nolock) on                                                              " & vbNewLine
        sSQL = sSQL & "          pr1.cod_linha_produto = lin.cod_linha_produto                                                  " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_atributo_1 atr1 with(nolock) on                                                                " & vbNewLine
        sSQL = sSQL & "          pr1.cod_atributo_1 = atr1.cod_atributo_1                                                       " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_grupo_produto gru with(nolock) on                                                              " & vbNewLine
        sSQL = sSQL & "          pr1.cod_grupo_produto = gru.cod_grupo_produto                                                  " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_fabricante fab with(nolock) on                                                                 " & vbNewLine
        sSQL = sSQL & "          pr1.cod_fabricante = fab.cod_fabricante                                                        " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_cfec cfec with(nolock) on                                                                      " & vbNewLine
        sSQL = sSQL & "          vd1.cod_loja = cfec.cod_loja and                                                               " & vbNewLine
        sSQL = sSQL & "          vd1.nro_venda = cfec.nro_venda and                                                             " & vbNewLine
        sSQL = sSQL & "          vd1.dta_hra_venda = cfec.dta_hra_venda                                                         " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        ' Budget lines match on store, budget number and date taken from the sale plus the item's
        ' product; if a budget holds the same product on two lines, the sale item appears twice.
        sSQL = sSQL & "       tb_itens_orcamento orci with(nolock) on                                                           " & vbNewLine
        sSQL = sSQL & "          vd1.cod_loja = orci.cod_loja and                                                               " & vbNewLine
        sSQL = sSQL & "          vd1.nro_orcamento = orci.nro_orcamento and                                                     " & vbNewLine
        sSQL = sSQL & "          vd1.dta_orcamento = orci.dta_orcamento and                                                     " & vbNewLine
        sSQL = sSQL & "          ite.cod_produto = orci.cod_produto                                                             " & vbNewLine
        ' The prescription lookup keys on the item, using its movement number as the budget
        ' number. Inside it a second alias fab joins the manufacturer table with
        ' cod_tipo_fabricante 'O' on the CRM number; that alias is local to the apply and separate
        ' from the outer fab that supplies fab_dsc_fantasia.
        sSQL = sSQL & "    outer apply                                                                                          " & vbNewLine
        sSQL = sSQL & "       (                                                                                                 " & vbNewLine
        sSQL = sSQL & "          select top 1                                                                                   " & vbNewLine
        sSQL = sSQL & "                rec.nro_crm,                                                                             " & vbNewLine
        sSQL = sSQL & "                fab.cod_orgao,                                                                           " & vbNewLine
        sSQL = sSQL & "                fab.cod_orgaouf                                                                          " & vbNewLine
        sSQL = sSQL & "             from tb_itens_receita rec with(nolock)                                                      " & vbNewLine
        sSQL = sSQL & "             left outer join                                                                             " & vbNewLine
        sSQL = sSQL & "                tb_fabricante fab with(nolock) on                                                        " & vbNewLine
        sSQL = sSQL & "                   rec.nro_crm = fab.cod_interno and                                                     " & vbNewLine
        sSQL = sSQL & "                   fab.cod_tipo_fabricante = 'O'                                                         " & vbNewLine
        sSQL = sSQL & "             where                                                                                       " & vbNewLine
        sSQL = sSQL & "                ite.cod_loja = rec.cod_loja and                                                          " & vbNewLine
        sSQL = sSQL & "                ite.nro_movimentacao = rec.nro_orcamento and                                             " & vbNewLine
        sSQL = sSQL & "                ite.dta_movimentacao = rec.dta_orcamento and                                             " & vbNewLine
        sSQL = sSQL & "                ite.cod_produto = rec.cod_produto and                                                    " & vbNewLine
        sSQL = sSQL & "                ite.ide_seqfis = rec.ide_seqfis                                                          " & vbNewLine
        sSQL = sSQL & "       ) as rec                                                                                          " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_nota ntf with(nolock) on                                                                       " & vbNewLine
        sSQL = sSQL & "          vd1.cod_loja = ntf.cod_loja and                                                                " & vbNewLine
        sSQL = sSQL & "          vd1.ide_nota = ntf.ide_nota and                                                                " & vbNewLine
        ' The fiscal note is tied by ide_nota and calendar day only: style 112 turns both
        ' timestamps into yyyymmdd text, so a sale at 10:15 and a note at 18:40 on the same day
        ' match, but a note issued after midnight does not.
        sSQL = sSQL & "          convert(varchar(10), vd1.dta_hra_venda, 112) = convert(varchar(10), ntf.dta_hra_nota, 112)      " & vbNewLine
        ' These disabled join lines are SQL comments; each ends at its own line break, so the join
        ' that follows stays active.
        sSQL = sSQL & "    --left outer join                                                                                    " & vbNewLine
        sSQL = sSQL & "       --tb_dados_vendas dvd1 with(nolock) on                                                            " & vbNewLine
        sSQL = sSQL & "          --vd1.cod_loja = dvd1.cod_loja and                                                             " & vbNewLine
        sSQL = sSQL & "          --vd1.nro_venda = dvd1.nro_venda and                                                           " & vbNewLine
        sSQL = sSQL & "          --vd1.dta_hra_venda = dvd1.dta_hra_venda and                                                   " & vbNewLine
        sSQL = sSQL & "          --vd1.sts_venda = dvd1.sts_venda and                                                           " & vbNewLine
        sSQL = sSQL & "          --vd1.flg_dados_vendas = 'I'                                                                   " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_usuario_sistema usr with(nolock) on                                                            " & vbNewLine
        sSQL = sSQL & "          ite.cod_vendedor = usr.cod_usuario_sistema                                                     " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        ' The commission percentage comes from the seller's commission group, the item's product
        ' line and the store; a seller without a group, or a line without an entry, gives 0.
        sSQL = sSQL & "       tb_grupo_comissao_linha gcl with(nolock) on                                                       " & vbNewLine
        sSQL = sSQL & "          usr.cod_grupo_comissao = gcl.cod_grupo_comissao and                                            " & vbNewLine
        sSQL = sSQL & "          ite.cod_linha_produto = gcl.cod_linha_produto and                                              " & vbNewLine
        sSQL = sSQL & "          ite.cod_loja = gcl.cod_loja                                                                    " & vbNewLine
        ' pagfp takes the first payment row of the sale with any method, so a sale paid in two
        ' ways reports one method, chosen by the server since there is no ORDER BY; -1 means no
        ' payment row.
        sSQL = sSQL & "    outer apply                                                                                          " & vbNewLine
        sSQL = sSQL & "       (                                                                                                 " & vbNewLine
        sSQL = sSQL & "          select top 1                                                                                   " & vbNewLine
        sSQL = sSQL & "                cod_meio_pagamento                                                                       " & vbNewLine
        sSQL = sSQL & "             from tb_pagamentos pag with(nolock)                                                         " & vbNewLine
        sSQL = sSQL & "             where                                                                                       " & vbNewLine
        sSQL = sSQL & "                vd1.cod_loja = pag.cod_loja                                                              " & vbNewLine
        sSQL = sSQL & "                and vd1.nro_venda = pag.nro_pagamento                                                    " & vbNewLine
        sSQL = sSQL & "                and vd1.dta_hra_venda = pag.dta_hra_movimentacao                                         " & vbNewLine
        sSQL = sSQL & "       ) as pagfp                                                                                        " & vbNewLine
        ' pagcartao looks only at method codes '3' and '6' with a bank whose flg_tipo is 'A',
        ' giving the bank name and transaction type; sales without such a payment get -1, '' and
        ' 0.
        sSQL = sSQL & "    outer apply                                                                                          " & vbNewLine
        sSQL = sSQL & "       (                                                                                                 " & vbNewLine
        sSQL = sSQL & "          select top 1                                                                                   " & vbNewLine
        sSQL = sSQL & "                cod_meio_pagamento,                                                                      " & vbNewLine
        sSQL = sSQL & "                bco.dsc_banco,                                                                           " & vbNewLine
        sSQL = sSQL & "                bco.ide_transacao                                                                        " & vbNewLine
        sSQL = sSQL & "             from tb_pagamentos pag with(nolock)                                                         " & vbNewLine
        sSQL = sSQL & "             left outer join tb_banco bco with(nolock) on                                                " & vbNewLine
        sSQL = sSQL & "                pag.cod_relacionado = bco.cod_banco                                                      " & vbNewLine
        sSQL = sSQL & "             where                                                                                       " & vbNewLine
        sSQL = sSQL & "                vd1.cod_loja = pag.cod_loja                                                              " & vbNewLine
        sSQL = sSQL & "                and vd1.nro_venda = pag.nro_pagamento                                                    " & vbNewLine
        sSQL = sSQL & "                and vd1.dta_hra_venda = pag.dta_hra_movimentacao                                         " & vbNewLine
        sSQL = sSQL & "                and pag.cod_meio_pagamento in ('3', '6')                                                 " & vbNewLine
        sSQL = sSQL & "                and isnull(bco.cod_banco, '') <> ''                                                      " & vbNewLine
        sSQL = sSQL & "                and bco.flg_tipo = 'A'                                                                   " & vbNewLine
        sSQL = sSQL & "       ) as pagcartao                                                                                    " & vbNewLine
        ' pagcli takes the first payment of the sale that names a customer and brings that
        ' customer's address and phone data; a sale with no such payment gets -1 and '' in every
        ' customer column.
        sSQL = sSQL & "    outer apply                                                                                          " & vbNewLine
        sSQL = sSQL & "       (                                                                                                 " & vbNewLine
        sSQL = sSQL & "          select top 1                                                                                   " & vbNewLine
        sSQL = sSQL & "                pag.cod_meio_pagamento,                                                                  " & vbNewLine
        sSQL = sSQL & "                pag.cod_cliente,                                                                         " & vbNewLine
        sSQL = sSQL & "                cdt.cnpj_cpf,                                                                            " & vbNewLine
        sSQL = sSQL & "                cdt.nro_ddd,                                                                             " & vbNewLine
        sSQL = sSQL & "                cdt.nro_fone,                                                                            " & vbNewLine
        sSQL = sSQL & "                cdt.nro_celular,                                                                         " & vbNewLine
        sSQL = sSQL & "                cdt.nome_logradouro,                                                                     " & vbNewLine
        sSQL = sSQL & "                cdt.nro_imovel,                                                                          " & vbNewLine
        sSQL = sSQL & "                cdt.complemento,                                                                         " & vbNewLine
        sSQL = sSQL & "                cdt.bairro,                                                                              " & vbNewLine
        sSQL = sSQL & "                cdt.municipio,                                                                           " & vbNewLine
        sSQL = sSQL & "                cdt.nro_cep,                                                                             " & vbNewLine
        sSQL = sSQL & "                cdt.uf,                                                                                  " & vbNewLine
        sSQL = sSQL & "                cto.nome_contato                                                                         " & vbNewLine
        sSQL = sSQL & "             from tb_pagamentos pag with(nolock)                                                         " & vbNewLine
        sSQL = sSQL & "             left outer join tb_cliente cdt with(nolock) on                                              " & vbNewLine
        sSQL = sSQL & "                pag.cod_cliente = cdt.cod_cliente                                                        " & vbNewLine
        sSQL = sSQL & "             outer apply                                                                                 " & vbNewLine
        sSQL = sSQL & "                (                                                                                        " & vbNewLine
        sSQL = sSQL & "                   select top 1 nome_contato                                                             " & vbNewLine
        sSQL = sSQL & "                   from tb_contato cto with(nolock)                                                      " & vbNewLine
        sSQL = sSQL & "                   where                                                                                 " & vbNewLine
        sSQL = sSQL & "                      pag.cod_loja = cto.cod_loja                                                        " & vbNewLine
        sSQL = sSQL & "                      and cdt.cod_cliente = cto.cod_cliente                                              " & vbNewLine
        ' The e-mail is the first contact of that customer in the payment's store whose
        ' nome_contato contains '@'; the '@' sits inside a quoted literal, so it is matched as a
        ' character and not bound as a parameter.
        sSQL = sSQL & "                      and cto.nome_contato like '%@%'                                                    " & vbNewLine
        sSQL = sSQL & "                ) cto                                                                                    " & vbNewLine
        sSQL = sSQL & "             where                                                                                       " & vbNewLine
        sSQL = sSQL & "                vd1.cod_loja = pag.cod_loja                                                              " & vbNewLine
        sSQL = sSQL & "                and vd1.nro_venda = pag.nro_pagamento                                                    " & vbNewLine
        sSQL = sSQL & "                and vd1.dta_hra_venda = pag.dta_hra_movimentacao                                         " & vbNewLine
        sSQL = sSQL & "                and isnull(pag.cod_cliente, '') <> ''                                                    " & vbNewLine
        sSQL = sSQL & "       ) as pagcli                                                                                       " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        sSQL = sSQL & "       vd1.cod_loja = @codloja and                                                                       " & vbNewLine
        sSQL = sSQL & "       vd1.dta_hra_venda >= @dtahravendai and                                                            " & vbNewLine
        sSQL = sSQL & "       vd1.dta_hra_venda <= @dtahravendaf and                                                            " & vbNewLine
        ' Sales with status 'Q', 'A', 'C' or 'D' are read here, a wider set than the
        ' reconciliation query, which takes only 'Q' and 'A'.
        sSQL = sSQL & "       vd1.sts_venda in ('Q', 'A', 'C', 'D') and                                                         " & vbNewLine
        sSQL = sSQL & "       ite.flg_movimentacao = 'V'                                                                        " & vbNewLine
        ' Rows are grouped by sale time, then terminal, then sale number, with the lines of a sale
        ' ordered by their last change time.
        sSQL = sSQL & "    order by                                                                                             " & vbNewLine
        sSQL = sSQL & "       ite.dta_movimentacao,                                                                             " & vbNewLine
        sSQL = sSQL & "       vd1.cod_terminal,                                                                                 " & vbNewLine
        sSQL = sSQL & "       ite.nro_movimentacao,                                                                             " & vbNewLine
        sSQL = sSQL & "       ite.dta_ult_alteracao                                                                             " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL

    End Function

    Public Shared Function SelectVendasItensWSRalsaNex() As String

        Dim sSQL$

        sSQL = ""
        sSQL = sSQL & " select                                                                                                  " & vbNewLine
        sSQL = sSQL & "       vd1.cod_loja,                                                                                     " & vbNewLine
        sSQL = sSQL & "       vd1.dta_hra_venda,                                                                                " & vbNewLine
        sSQL = sSQL & "       vd1.nro_venda,                                                                                    " & vbNewLine
        ' Terminal, tax, curve, stock and status fields use the same defaults as the fuller sales
        ' item query, so a reader can treat the shared columns alike.
        sSQL = sSQL & "       isnull(vd1.cod_terminal, '') as cod_terminal,                                                     " & vbNewLine
        sSQL = sSQL & "       isnull(ite.ide_seqfis, 0) as ide_seqfis,                                                          " & vbNewLine
        sSQL = sSQL & "       ite.cod_produto,                                                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(ite.cod_tributacao, 'I') as cod_tributacao,                                                " & vbNewLine
        sSQL = sSQL & "       isnull(ite.per_tributacao, 0) as per_tributacao,                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(ite.curva_abcq, 'D')as curva_abcq,                                                         " & vbNewLine
        sSQL = sSQL & "       isnull(ite.qtd_estoque, 0) as qtd_estoque,                                                        " & vbNewLine
        sSQL = sSQL & "       isnull(ite.sts_item_movimentacao, 'X') as sts_item,                                               " & vbNewLine
        sSQL = sSQL & "       isnull(ite.vlr_pmu, 0) as vlr_pmu,                                                                " & vbNewLine
        sSQL = sSQL & "       ite.qtd_pedido,                                                                                   " & vbNewLine
        sSQL = sSQL & "       ite.vlr_desc_total,                                                                               " & vbNewLine
        sSQL = sSQL & "       ite.vlr_liquido,                                                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(ite.nro_cgcpf, '') as nro_cgcpf_altn,                                                      " & vbNewLine
        sSQL = sSQL & "       isnull(usr.dsc_usuario_sistema, '') as nome_vendedor,                                             " & vbNewLine
        sSQL = sSQL & "       isnull(pagfp.cod_meio_pagamento, -1) as cod_meio_pagamento,                                       " & vbNewLine
        sSQL = sSQL & "       isnull(pagcartao.cod_meio_pagamento, -1) as tipopgto,                                             " & vbNewLine
        sSQL = sSQL & "       isnull(pagcartao.dsc_banco, '') as bandeiracartaopgto,                                            " & vbNewLine
        sSQL = sSQL & "       isnull(pagcartao.ide_transacao, 0) as ide_transacao,                                              " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.cod_meio_pagamento, -1) as cliente_cod_meio_pagamento,                              " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.cod_cliente, '') as cliente_cod_cliente,                                            " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.cnpj_cpf, '') as cliente_cnpj_cpf,                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nro_ddd, '') as cliente_nro_ddd,                                                    " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nro_fone, '') as cliente_nro_fone,                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nro_celular, '') as cliente_nro_celular,                                            " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nome_logradouro, '') as cliente_nome_logradouro,                                    " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nro_imovel, '') as cliente_nro_imovel,                                              " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.complemento, '') as cliente_complemento,                                            " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.bairro, '') as cliente_bairro,                                                      " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.municipio, '') as cliente_municipio,                                                " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nro_cep, '') as cliente_nro_cep,                                                    " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.uf, '') as cliente_uf,                                                              " & vbNewLine
        sSQL = sSQL & "       isnull(pagcli.nome_contato, '') as cliente_email                                                  " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_vendas vd1 with(nolock)                                                                        " & vbNewLine
        sSQL = sSQL & "    left outer join                                                                                      " & vbNewLine
        sSQL = sSQL & "       tb_itens_movimentacao ite with(nolock) on                                                         " & vbNewLine
        sSQL = sSQL & "          vd1.cod_loja = ite.cod_loja and                                                                " & vbNewLine
        sSQL = sSQL & "          vd1.nro_venda = ite.nro_movimentacao and                                                       " & vbNewLine
        sSQL = sSQL & "          vd1.dta_hra_venda = ite.dta_movimentacao                                                       " & vbNewLine
        ' Disabled join lines; each -- ends at its line break, so the user join that follows is
        ' still part of the statement.
        sSQL = sSQL & "    --left outer join                                                                                    " & vbNewLine
        sSQL = sSQL & "       --tb_dados_vendas dvd1 with(nolock) on                                                            " & vbNewLine
        sSQL = sSQL & "          --vd1.cod_loja = dvd1.cod_loja and                                                             " & vbNewLine
        sSQL = sSQL & "          --vd1.nro_venda = dvd1.nro_venda and                                                           " & vbNewLine
        sSQL = sSQL & "          --vd1.dta_hra_venda = dvd1.dta_hra_venda and                                                   " & vbNewLine
        sSQL = sSQL & "          --vd1.sts_venda = dvd1.sts_venda and                                                           " & vbNewLine
        sSQL = sSQL & "          --vd1.flg_dados_vendas = 'I'                                                                   " & vbNewLine
        ' Only the seller's name is taken from the user table; no commission group is joined here.
        sSQL = sSQL & "    left outer join tb_usuario_sistema usr with(nolock) on                                               " & vbNewLine
        sSQL = sSQL & "       ite.cod_vendedor = usr.cod_usuario_sistema                                                        " & vbNewLine
        sSQL = sSQL & "    outer apply                                                                                          " & vbNewLine
        sSQL = sSQL & "       (                                                                                                 " & vbNewLine
        sSQL = sSQL & "          select top 1                                                                                   " & vbNewLine
        sSQL = sSQL & "                cod_meio_pagamento                                                                       " & vbNewLine
        sSQL = sSQL & "             from tb_pagamentos pag with(nolock)                                                         " & vbNewLine
        sSQL = sSQL & "             where                                                                                       " & vbNewLine
        sSQL = sSQL & "                vd1.cod_loja = pag.cod_loja                                                              " & vbNewLine
        sSQL = sSQL & "                and vd1.nro_venda = pag.nro_pagamento                                                    " & vbNewLine
        sSQL = sSQL & "                and vd1.dta_hra_venda = pag.dta_hra_movimentacao                                         " & vbNewLine
        sSQL = sSQL & "       ) as pagfp                                                                                        " & vbNewLine
        sSQL = sSQL & "    outer apply                                                                                          " & vbNewLine
        sSQL = sSQL & "       (                                                                                                 " & vbNewLine
        sSQL = sSQL & "          select top 1                                                                                   " & vbNewLine
        sSQL = sSQL & "                cod_meio_pagamento,                                                                      " & vbNewLine
        sSQL = sSQL & "                bco.dsc_banco,                                                                           " & vbNewLine
        sSQL = sSQL & "                bco.ide_transacao                                                                        " & vbNewLine
        sSQL = sSQL & "             from tb_pagamentos pag with(nolock)                                                         " & vbNewLine
        sSQL = sSQL & "             left outer join tb_banco bco with(nolock) on                                                " & vbNewLine
        sSQL = sSQL & "                pag.cod_relacionado = bco.cod_banco                                                      " & vbNewLine
        sSQL = sSQL & "             where                                                                                       " & vbNewLine
        sSQL = sSQL & "                vd1.cod_loja = pag.cod_loja                                                              " & vbNewLine
        sSQL = sSQL & "                and vd1.nro_venda = pag.nro_pagamento                                                    " & vbNewLine
        sSQL = sSQL & "                and vd1.dta_hra_venda = pag.dta_hra_movimentacao                                         " & vbNewLine
        sSQL = sSQL & "                and pag.cod_meio_pagamento in ('3', '6')                                                 " & vbNewLine
        sSQL = sSQL & "                and isnull(bco.cod_banco, '') <> ''                                                      " & vbNewLine
        sSQL = sSQL & "                and bco.flg_tipo = 'A'                                                                   " & vbNewLine
        sSQL = sSQL & "       ) as pagcartao                                                                                    " & vbNewLine
        sSQL = sSQL & "    outer apply                                                                                          " & vbNewLine
        sSQL = sSQL & "       (                                                                                                 " & vbNewLine
        sSQL = sSQL & "          select top 1                                                                                   " & vbNewLine
        sSQL = sSQL & "                pag.cod_meio_pagamento,                                                                  " & vbNewLine
        sSQL = sSQL & "                pag.cod_cliente,                                                                         " & vbNewLine
        sSQL = sSQL & "                cdt.cnpj_cpf,                                                                            " & vbNewLine
        sSQL = sSQL & "                cdt.nro_ddd,                                                                             " & vbNewLine
        sSQL = sSQL & "                cdt.nro_fone,                                                                            " & vbNewLine
        sSQL = sSQL & "                cdt.nro_celular,                                                                         " & vbNewLine
        sSQL = sSQL & "                cdt.nome_logradouro,                                                                     " & vbNewLine
        sSQL = sSQL & "                cdt.nro_imovel,                                                                          " & vbNewLine
        sSQL = sSQL & "                cdt.complemento,                                                                         " & vbNewLine
        sSQL = sSQL & "                cdt.bairro,                                                                              " & vbNewLine
        sSQL = sSQL & "                cdt.municipio,                                                                           " & vbNewLine
        sSQL = sSQL & "                cdt.nro_cep,                                                                             " & vbNewLine
        sSQL = sSQL & "                cdt.uf,                                                                                  " & vbNewLine
        sSQL = sSQL & "                cto.nome_contato                                                                         " & vbNewLine
        sSQL = sSQL & "             from tb_pagamentos pag with(nolock)                                                         " & vbNewLine
        sSQL = sSQL & "             left outer join tb_cliente cdt with(nolock) on                                              " & vbNewLine
        sSQL = sSQL & "                pag.cod_cliente = cdt.cod_cliente                                                        " & vbNewLine
        sSQL = sSQL & "             outer apply                                                                                 " & vbNewLine
        sSQL = sSQL & "                (                                                                                        " & vbNewLine
        sSQL = sSQL & "                   select top 1 nome_contato                                                             " & vbNewLine
        sSQL = sSQL & "                   from tb_contato cto with(nolock)                                                      " & vbNewLine
        sSQL = sSQL & "                   where                                                                                 " & vbNewLine
        sSQL = sSQL & "                      pag.cod_loja = cto.cod_loja                                                        " & vbNewLine
        sSQL = sSQL & "                      and cdt.cod_cliente = cto.cod_cliente                                              " & vbNewLine
        sSQL = sSQL & "                      and cto.nome_contato like '%@%'                                                    " & vbNewLine
        sSQL = sSQL & "                ) cto                                                                                    " & vbNewLine
        sSQL = sSQL & "             where                                                                                       " & vbNewLine
        sSQL = sSQL & "                vd1.cod_loja = pag.cod_loja                                                              " & vbNewLine
        sSQL = sSQL & "                and vd1.nro_venda = pag.nro_pagamento                                                    " & vbNewLine
        sSQL = sSQL & "                and vd1.dta_hra_venda = pag.dta_hra_movimentacao                                         " & vbNewLine
        sSQL = sSQL & "                and isnull(pag.cod_cliente, '') <> ''                                                    " & vbNewLine
        sSQL = sSQL & "       ) as pagcli                                                                                       " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        sSQL = sSQL & "       vd1.cod_loja = @codloja and                                                                       " & vbNewLine
        sSQL = sSQL & "       vd1.dta_hra_venda >= @dtahravendai and                                                            " & vbNewLine
        sSQL = sSQL & "       vd1.dta_hra_venda <= @dtahravendaf and                                                            " & vbNewLine
        sSQL = sSQL & "       vd1.sts_venda in ('Q', 'A', 'C', 'D') and                                                         " & vbNewLine
        sSQL = sSQL & "       ite.flg_movimentacao = 'V'                                                                        " & vbNewLine
        ' The terminal is left out of the sort, so sales at the same instant on different
        ' terminals are ordered by sale number alone.
        sSQL = sSQL & "    order by                                                                                             " & vbNewLine
        sSQL = sSQL & "       ite.dta_movimentacao,                                                                             " & vbNewLine
        sSQL = sSQL & "       ite.nro_movimentacao,                                                                             " & vbNewLine
        sSQL = sSQL & "       ite.dta_ult_alteracao                                                                             " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists customer contacts changed after an optional cut-off, one row per distinct customer
    ''' code and contact name; the customer must have code, legal name, fantasy name and document
    ''' filled. No parameters are bound: the cut-off, if any, is written into the text.
    ''' </summary>
    Public Shared Function SelectTBContatos(sDtaUltEnvio As String) As String

        Dim sSQL$

        ' Nothing becomes '' before trimming, so a null or blank argument means no cut-off and
        ' every qualifying contact is returned.
        sDtaUltEnvio = If(sDtaUltEnvio, "").Trim

        sSQL = ""
        sSQL = sSQL & " select                                                                                                  " & vbNewLine
        sSQL = sSQL & "    distinct                                                                                             " & vbNewLine
        sSQL = sSQL & "       cta.cod_cliente,                                                                                  " & vbNewLine
        sSQL = sSQL & "       cta.nome_contato                                                                                  " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_cliente cdt with(nolock)                                                                       " & vbNewLine
        ' The join is LEFT OUTER, but the WHERE test on cta.nome_contato drops customers without
        ' contacts, so only customers with at least one non-empty contact appear.
        sSQL = sSQL & "    left outer join tb_contato cta with(nolock) on                                                       " & vbNewLine
        sSQL = sSQL & "       cdt.cod_cliente = cta.cod_cliente                                                                 " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        ' A disabled status filter; the line break keeps its -- from hiding the tests after it.
        sSQL = sSQL & "       --isnull(cdt.status_cliente, '') = @statuscliente and                                             " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.cod_cliente, '') <> '' and                                                             " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.razao_social, '') <> '' and                                                            " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nome_fantasia, '') <> '' and                                                           " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.cnpj_cpf, '') <> '' and                                                                " & vbNewLine
        sSQL = sSQL & "       isnull(cta.nome_contato, '') <> ''                                                                " & vbNewLine

        If Not sDtaUltEnvio = "" Then
            ' The cut-off is placed between quotes with each single quote doubled, so "a'b"
            ' becomes 'a''b' and the quote stays part of the literal. SQL Server converts the text
            ' to the type of dta_alteracao, so the argument should be in a format the server reads
            ' without ambiguity, such as yyyyMMdd. The comparison is strict, so a customer changed
            ' exactly at the cut-off is not returned.
            sSQL = sSQL & "       and cdt.dta_alteracao > '" & sDtaUltEnvio.Replace("'", "''") & "'                                    " & vbNewLine
        End If

        ' Ordered by customer code so all contacts of one customer come together.
        sSQL = sSQL & "    order by                                                                                             " & vbNewLine
        sSQL = sSQL & "       cta.cod_cliente                                                                                   " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists the observation texts of customers changed after an optional cut-off, with the same
    ''' customer requirements and cut-off handling as the contact list; customers without a
    ''' non-empty observation are left out.
    ''' </summary>
    Public Shared Function SelectTBCliObs(sDtaUltEnvio As String) As String

        Dim sSQL$

        sDtaUltEnvio = If(sDtaUltEnvio, "").Trim

        sSQL = ""
        sSQL = sSQL & " select                                                                                                  " & vbNewLine
        sSQL = sSQL & "       obs.cod_cliente,                                                                                  " & vbNewLine
        sSQL = sSQL & "       obs.texto                                                                                         " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_cliente cdt with(nolock)                                                                       " & vbNewLine
        sSQL = sSQL & "    left outer join tb_cli_obs obs with(nolock) on                                                       " & vbNewLine
        sSQL = sSQL & "       cdt.cod_cliente = obs.cod_cliente                                                                 " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        sSQL = sSQL & "       --isnull(cdt.status_cliente, '') = @statuscliente and                                             " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.cod_cliente, '') <> '' and                                                             " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.razao_social, '') <> '' and                                                            " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nome_fantasia, '') <> '' and                                                           " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.cnpj_cpf, '') <> '' and                                                                " & vbNewLine
        ' The text is converted to varchar(max) before the empty test so the comparison runs on a
        ' plain string; isnull turns a missing observation into '', which drops the row and makes
        ' the LEFT OUTER join act as an inner one.
        sSQL = sSQL & "       isnull(convert(varchar(max), obs.texto), '') <> ''                                                " & vbNewLine

        If Not sDtaUltEnvio = "" Then
            ' Same cut-off rule as the contact query: quotes doubled, strict comparison, and a
            ' format the server can convert.
            sSQL = sSQL & "       and cdt.dta_alteracao > '" & sDtaUltEnvio.Replace("'", "''") & "'                                    " & vbNewLine
        End If

        sSQL = sSQL & "    order by                                                                                             " & vbNewLine
        ' Ordered by customer code; a customer with several observations returns several rows
        ' whose order among themselves is not fixed.
        sSQL = sSQL & "       obs.cod_cliente                                                                                   " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists customer master data changed after an optional cut-off, under the same four
    ''' required-field tests as the contact and observation lists, so a customer missing any of
    ''' code, legal name, fantasy name or document is not returned.
    ''' </summary>
    Public Shared Function SelectTBClientes(sDtaUltEnvio As String) As String

        Dim sSQL$

        sDtaUltEnvio = If(sDtaUltEnvio, "").Trim

        sSQL = ""
        sSQL = sSQL & " select                                                                                                  " & vbNewLine
        sSQL = sSQL & "       cdt.cod_cliente,                                                                                  " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.razao_social, '') as razao_social,                                                     " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nome_fantasia, '') as nome_fantasia,                                                   " & vbNewLine
        ' A null status becomes 'E'; text fields become '' and the credit limit 0, while cnpj_cpf
        ' is returned as stored because the WHERE clause already requires it to be filled.
        sSQL = sSQL & "       isnull(cdt.status_cliente, 'E') as status_cliente,                                                " & vbNewLine
        sSQL = sSQL & "       cdt.cnpj_cpf,                                                                                     " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nome_logradouro, '') as nome_logradouro,                                               " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nro_imovel, '') as nro_imovel,                                                         " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.complemento, '') as complemento,                                                       " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.bairro, '') as bairro,                                                                 " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nro_cep, '') as nro_cep,                                                               " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.municipio, '') as municipio,                                                           " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.vlr_limite_credito, 0) as vlr_limite_credito,                                          " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.uf, '') as uf,                                                                         " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.insc_estadual, '') as insc_estadual,                                                   " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.cod_tipo_documento, '') as cod_tipo_documento,                                         " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nro_documento, '') as nro_documento,                                                   " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nro_ddd, '') as nro_ddd,                                                               " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nro_fone, '') as nro_fone,                                                             " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nro_celular, '') as nro_celular,                                                       " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nro_fax, '') as nro_fax,                                                               " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.flag_sexo, '') as flag_sexo,                                                           " & vbNewLine
        sSQL = sSQL & "       cdt.dta_nascimento,                                                                               " & vbNewLine
        ' A disabled alternative for the change date; the live line after it returns dta_alteracao
        ' as stored, null included.
        sSQL = sSQL & "       --isnull(cdt.dta_alteracao, dateadd(day, -365, getdate())) as dta_alteracao                      " & vbNewLine
        sSQL = sSQL & "       cdt.dta_alteracao                                                                                 " & vbNewLine
        sSQL = sSQL & "    from                                                                                                 " & vbNewLine
        sSQL = sSQL & "       tb_cliente cdt with(nolock)                                                                       " & vbNewLine
        sSQL = sSQL & "    where                                                                                                " & vbNewLine
        sSQL = sSQL & "       --isnull(cdt.status_cliente, '') = @statuscliente and                                             " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.cod_cliente, '') <> '' and                                                             " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.razao_social, '') <> '' and                                                            " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.nome_fantasia, '') <> '' and                                                           " & vbNewLine
        sSQL = sSQL & "       isnull(cdt.cnpj_cpf, '') <> ''                                                                    " & vbNewLine

        If Not sDtaUltEnvio = "" Then
            ' Same cut-off rule as the two queries before; a customer whose dta_alteracao is null
            ' never passes the comparison, so such customers appear only when no cut-off is given.
            sSQL = sSQL & "       and cdt.dta_alteracao > '" & sDtaUltEnvio.Replace("'", "''") & "'                                    " & vbNewLine
        End If

        sSQL = sSQL & "    order by                                                                                             " & vbNewLine
        ' Sorted by fantasy name rather than code, so customers sharing a fantasy name have no
        ' fixed order among themselves.
        sSQL = sSQL & "       cdt.nome_fantasia                                                                                 " & vbNewLine
        sSQL = sSQL & " " & vbNewLine

        Return sSQL

    End Function

End Class
End Namespace
