/*
 * Carries the data for a card sale: a transaction number, amounts, a linked fiscal document, a
 * currency, a name field and an optional product list. The constructor sets defaults, and the
 * fields it skips keep the language defaults.
 */
using System.Collections.Generic;

namespace clsTEF
{
    //Classe Package
    public class clsVenderCartao
    {
        #region Variáveis

        public double _dNrTrn { get; set; }
        public double _dVlrAReceber { get; set; }
        public double _dVlrTrn { get; set; }
        public string _sDocFiscVinc { get; set; }
        public string _sMoeda { get; set; }
        public string _sNomeSHVR { get; set; }
        public List<Produtos> _lstProdutos { get; set; }

        #endregion Variáveis

        #region Métodos

        public clsVenderCartao()
        {
            this._dNrTrn = 0;
            // The currency is kept as text, with "0" as the default.
            this._sMoeda = "0";
            this._sNomeSHVR = "APOTHEKE10";

            // The second assignment replaces the first, so a new instance always starts with
            // "PELBERIX10".
            this._sNomeSHVR = "PELBERIX10";

            // Callers must assign a list before adding products.
            this._lstProdutos = null;
        }

        #endregion Métodos

        #region Classes

        /// <summary>
        /// Each product line uses decimal quantity and value, while the outer amounts are double.
        /// </summary>
        public class Produtos
        {
            public string CodProduto { get; set; }

            public string DscProduto { get; set; }

            public decimal Quantidade { get; set; }

            public decimal ValorLiquido { get; set; }
        }

        #endregion
    }
}
