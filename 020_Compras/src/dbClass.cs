/*
 * Builds the SQL text for maintaining supplier discount rows in TB_FORNECEDOR_DESCONTO, plus
 * lookup queries over suppliers, manufacturers, product lines and attributes. Each public method
 * appends lines to a StringBuilder passed in by ref, then returns that same builder or its text,
 * so whatever the builder already holds ends up in front of the new statement. Free text is
 * spliced in through escapaTexto and identifier lists through listaIdentificadores. The update and
 * the "Comum" insert use named parameters instead, which the caller must bind before running the
 * command.
 */
using System;
using System.Text;
using System.Globalization;
using System.Data.SqlClient;
using System.Windows.Forms;
using Auxiliares;

namespace Compras
{
  class dbClass
  {

        /// <summary>
        /// Doubles every single quote so the value stays inside a T-SQL string literal, e.g.
        /// O'Brien becomes O''Brien; null comes back as null, which string concatenation then
        /// treats as empty text.
        /// </summary>
        private static string escapaTexto(string sTexto)
        {
            return sTexto == null ? sTexto : sTexto.Replace("'", "''");
        }

        private static string listaIdentificadores(string sLista)
        {
            // Null, empty or blank input is returned as given, without any validation.
            if (string.IsNullOrWhiteSpace(sLista))
                return sLista;

            string[] aItens = sLista.Split(',');
            for (int i = 0; i < aItens.Length; i++)
            {
                string sItem = aItens[i].Trim();
                // An item may be wrapped in single quotes; the quotes are stripped before parsing
                // and put back afterwards, so "' 8 '" is checked as "8" and rebuilt as "'8'".
                bool bAspas = sItem.Length >= 2 && sItem[0] == '\'' && sItem[sItem.Length - 1] == '\'';
                string sNumero = bAspas ? sItem.Substring(1, sItem.Length - 2).Trim() : sItem;
                long lId;
                // NumberStyles.None accepts only digits, so a sign, inner spaces, a decimal point,
                // an empty item such as the one in "1,,2", or a value above long.MaxValue all
                // throw ArgumentException.
                if (!long.TryParse(sNumero, NumberStyles.None, CultureInfo.InvariantCulture, out lId))
                    throw new ArgumentException("Lista de identificadores inválida.", "sLista");
                // The item is rebuilt from the trimmed digits, so " 7 , '8'" comes out as "7,'8'".
                aItens[i] = bAspas ? "'" + sNumero + "'" : sNumero;
            }
            return string.Join(",", aItens);
        }

        /// <summary>
        /// Lists the discount rows of one supplier with readable names. The INNER JOIN drops rows
        /// whose supplier code has no TB_FABRICANTE row, while the LEFT JOINs keep rows whose
        /// manufacturer, line or attribute is missing and show null names for them.
        /// </summary>
        public StringBuilder montaSelect(ref StringBuilder sbDescSel, string sDado)
        {

            sbDescSel.AppendLine("SELECT  TFD.COD_FORNECEDOR AS 'COD_FORNECEDOR',");
            sbDescSel.AppendLine("		  TFD.IDE_FORNECEDOR_DESCONTO AS 'IDE_FORNECEDOR_DESCONTO',");
            sbDescSel.AppendLine("		  TFD.COD_FABRICANTE AS 'COD_FABRICANTE',");
            sbDescSel.AppendLine("		  TF1.DSC_FANTASIA AS 'FORNECEDOR',");
            sbDescSel.AppendLine("		  TF2.DSC_FANTASIA AS 'FABRICANTE',");
            sbDescSel.AppendLine("		  TLP.DSC_LINHA_PRODUTO AS 'LINHA',");
            sbDescSel.AppendLine("		  TA.DSC_ATRIBUTO_1 AS 'ATRIBUTO',");
            sbDescSel.AppendLine("		  TFD.PER_DESCONTO AS 'DESCONTO %',");
            sbDescSel.AppendLine(" 	  TFD.COD_LINHA_PRODUTO AS 'COD_LINHA_PRODUTO',");
            sbDescSel.AppendLine(" 	  TFD.COD_ATRIBUTO_1 AS 'COD_ATRIBUTO_1'");
            sbDescSel.AppendLine("FROM	  TB_FORNECEDOR_DESCONTO TFD");
            sbDescSel.AppendLine("INNER JOIN TB_FABRICANTE TF1 ON");
            sbDescSel.AppendLine("TF1.COD_FABRICANTE = TFD.COD_FORNECEDOR");
            sbDescSel.AppendLine("LEFT JOIN TB_FABRICANTE TF2 ON");
            sbDescSel.AppendLine("TFD.COD_FABRICANTE = TF2.COD_FABRICANTE");
            sbDescSel.AppendLine("LEFT JOIN TB_LINHA_PRODUTO TLP ON");
            sbDescSel.AppendLine("TLP.COD_LINHA_PRODUTO = TFD.COD_LINHA_PRODUTO");
            sbDescSel.AppendLine("LEFT JOIN TB_ATRIBUTO_1 TA ON");
            sbDescSel.AppendLine("TA.COD_ATRIBUTO_1 = TFD.COD_ATRIBUTO_1");
            // The supplier code is compared as a quoted string literal.
            sbDescSel.AppendLine("WHERE COD_FORNECEDOR = '" + escapaTexto(sDado) + "'");
            return sbDescSel;
        }

        public StringBuilder selectFornecedor(ref StringBuilder sbFornSel, string sDado)
        {
            // Null or empty input lists every supplier of type F or D except INDETERMINADO; any
            // other input becomes a prefix search on the trade name.
            if (string.IsNullOrEmpty(sDado))
            {

                sbFornSel.AppendLine("SELECT COD_FABRICANTE, DSC_FANTASIA");
                sbFornSel.AppendLine("FROM   TB_FABRICANTE");
                sbFornSel.AppendLine("WHERE  COD_TIPO_FABRICANTE IN ('F','D')");
                sbFornSel.AppendLine("AND	   DSC_FANTASIA != 'INDETERMINADO'");
                sbFornSel.AppendLine("ORDER BY DSC_FANTASIA ASC");
            }

            else

            {
                sbFornSel.AppendLine("SELECT COD_FABRICANTE, DSC_FANTASIA");
                sbFornSel.AppendLine("FROM   TB_FABRICANTE");
                // Only quotes are escaped, so a % or _ typed by the user still acts as a LIKE
                // wildcard.
                sbFornSel.AppendLine("WHERE  DSC_FANTASIA LIKE '" + escapaTexto(sDado) + "%'");
                sbFornSel.AppendLine("AND    COD_TIPO_FABRICANTE IN ('F','D')");
                sbFornSel.AppendLine("AND	   DSC_FANTASIA != 'INDETERMINADO'");
                sbFornSel.AppendLine("ORDER BY DSC_FANTASIA ASC");
            }
            return sbFornSel;
        }

        public StringBuilder selectFabricante(ref StringBuilder sbFabSel, string sDado, string sCaseFabricante)
        {
            // Only the exact value "verFabricante" selects an equality match; any other value,
            // null included, gives a prefix match. A null sDado then yields LIKE '%', which
            // returns every type-A row.
            if (sCaseFabricante == "verFabricante")
            {
                sbFabSel.AppendLine("SELECT COD_FABRICANTE, DSC_FANTASIA");
                sbFabSel.AppendLine("FROM   TB_FABRICANTE");
                sbFabSel.AppendLine("WHERE  DSC_FANTASIA = '" + escapaTexto(sDado) + "'");
                sbFabSel.AppendLine("AND    COD_TIPO_FABRICANTE = 'A'");
                sbFabSel.AppendLine("ORDER BY DSC_FANTASIA ASC");
            }
            else
            {
                sbFabSel.AppendLine("SELECT COD_FABRICANTE, DSC_FANTASIA");
                sbFabSel.AppendLine("FROM   TB_FABRICANTE");
                sbFabSel.AppendLine("WHERE  DSC_FANTASIA LIKE '" + escapaTexto(sDado) + "%'");
                sbFabSel.AppendLine("AND    COD_TIPO_FABRICANTE = 'A'");
                sbFabSel.AppendLine("ORDER BY DSC_FANTASIA ASC");
            }

            return sbFabSel;
        }

        public StringBuilder selectLinha(ref StringBuilder sbLinhaSel, string sDado, string sCaseLinha)
        {
            // Uses the same switch as selectFabricante: "verLinha" gives an exact match, and
            // anything else gives a prefix match with no type filter.
            if (sCaseLinha == "verLinha")
            {
                sbLinhaSel.AppendLine("SELECT COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO");
                sbLinhaSel.AppendLine("FROM   TB_LINHA_PRODUTO");
                sbLinhaSel.AppendLine("WHERE  DSC_LINHA_PRODUTO = '" + escapaTexto(sDado) + "'");
                sbLinhaSel.AppendLine("ORDER BY DSC_LINHA_PRODUTO ASC");
            }
            else
            {
                sbLinhaSel.AppendLine("SELECT COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO");
                sbLinhaSel.AppendLine("FROM   TB_LINHA_PRODUTO");
                sbLinhaSel.AppendLine("WHERE  DSC_LINHA_PRODUTO LIKE '" + escapaTexto(sDado) + "%'");
                sbLinhaSel.AppendLine("ORDER BY DSC_LINHA_PRODUTO ASC");
            }
            return sbLinhaSel;
        }
        public StringBuilder selectAtributo(ref StringBuilder sbAtribSel, string sDado, string sCaseAtrib)
        {

            // "verAtributo" gives an exact description match; any other value gives a prefix
            // search.
            if (sCaseAtrib == "verAtributo")
            {
                sbAtribSel.AppendLine("SELECT COD_ATRIBUTO_1, DSC_ATRIBUTO_1");
                sbAtribSel.AppendLine("FROM   TB_ATRIBUTO_1");
                sbAtribSel.AppendLine("WHERE  DSC_ATRIBUTO_1 = '" + escapaTexto(sDado) + "'");
                sbAtribSel.AppendLine("ORDER BY DSC_ATRIBUTO_1 ASC");
            }
            else
            {
                sbAtribSel.AppendLine("SELECT COD_ATRIBUTO_1, DSC_ATRIBUTO_1");
                sbAtribSel.AppendLine("FROM   TB_ATRIBUTO_1");
                sbAtribSel.AppendLine("WHERE  DSC_ATRIBUTO_1 LIKE '" + escapaTexto(sDado) + "%'");
                sbAtribSel.AppendLine("ORDER BY DSC_ATRIBUTO_1 ASC");
            }

            return sbAtribSel;
        }

        public string montaUpdate(ref StringBuilder sbQuery, string sIdeFornecedor)
        {
            sbQuery.AppendLine("UPDATE TB_FORNECEDOR_DESCONTO ");
            sbQuery.AppendLine("SET    COD_FABRICANTE = @FABRICANTE , COD_LINHA_PRODUTO = @LINHA, COD_ATRIBUTO_1 = @ATRIBUTO, PER_DESCONTO = @DESCONTO, DTA_ULT_ALTERACAO = CURRENT_TIMESTAMP");
            // The list is validated only after the first two lines have been appended, so when it
            // throws the builder is left holding a partial UPDATE.
            sbQuery.AppendLine("WHERE  IDE_FORNECEDOR_DESCONTO IN (" + listaIdentificadores(sIdeFornecedor) + ")");
            return sbQuery.ToString();
        }

        /// <summary>
        /// sCaseInsert is taken by ref but never changed. Any value other than "Primeiro" or
        /// "Comum" appends nothing and returns the builder unchanged.
        /// </summary>
        public StringBuilder montaInsert(ref StringBuilder sbInsert, ref string sCaseInsert)
        {
            switch(sCaseInsert)
            {
                // Fixes the discount at '0' and the timestamp, then leaves the VALUES list open
                // after "CURRENT_TIMESTAMP,"; the caller has to append the COD_FORNECEDOR and
                // COD_LOJA values and the closing parenthesis.
                case "Primeiro":
                    sbInsert.AppendLine("INSERT INTO TB_FORNECEDOR_DESCONTO");
                    sbInsert.AppendLine("(PER_DESCONTO, DTA_ULT_ALTERACAO, COD_FORNECEDOR, COD_LOJA)");
                    sbInsert.AppendLine("VALUES");
                    sbInsert.AppendLine("('0',          CURRENT_TIMESTAMP,");
                    break;

                // Fully parameterised: the caller binds the six @ parameters, and the server fills
                // in DTA_ULT_ALTERACAO.
                case "Comum":
                    sbInsert.AppendLine("INSERT INTO TB_FORNECEDOR_DESCONTO");
                    sbInsert.AppendLine("            (COD_FORNECEDOR,");
                    sbInsert.AppendLine("             COD_FABRICANTE,");
                    sbInsert.AppendLine("             COD_LINHA_PRODUTO,");
                    sbInsert.AppendLine("             COD_ATRIBUTO_1,");
                    sbInsert.AppendLine("			  PER_DESCONTO,");
                    sbInsert.AppendLine("			  DTA_ULT_ALTERACAO,");
                    sbInsert.AppendLine("			  COD_LOJA)");
                    sbInsert.AppendLine("VALUES");
                    sbInsert.AppendLine("            (@COD_FORNECEDOR,");
                    sbInsert.AppendLine("             @COD_FABRICANTE,");
                    sbInsert.AppendLine("             @COD_LINHA_PRODUTO,");
                    sbInsert.AppendLine("             @COD_ATRIBUTO_1,");
                    sbInsert.AppendLine("			  @PER_DESCONTO,");
                    sbInsert.AppendLine("			  CURRENT_TIMESTAMP,");
                    sbInsert.AppendLine("			  @COD_LOJA)");
                    break;
            }

            return sbInsert;
        }

        /// <summary>
        /// Deletes every row whose id is in the list, e.g. "'4','9'" gives IN ('4','9'). As in
        /// montaUpdate, a bad list throws after the DELETE line has already been appended.
        /// </summary>
        public string montaDelete(ref StringBuilder sbQuery, string sDelete)
        {
            sbQuery.AppendLine("DELETE FROM TB_FORNECEDOR_DESCONTO");
            sbQuery.AppendLine("WHERE IDE_FORNECEDOR_DESCONTO IN (" + listaIdentificadores(sDelete) + ")");
            return sbQuery.ToString();
        }
    
    }
}
