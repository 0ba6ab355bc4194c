/*
 * Groups the text of one item so callers can read it through named properties. No property checks
 * or converts what it is given, so an unset one stays null and amounts such as qCom or vProd must
 * be parsed by whoever reads them.
 */
namespace clsSATImprime
{
    /// <summary>
    /// Plain holder of strings for one item (det, prod, obsFiscoDet, imposto); amounts stay text.
    /// </summary>
    class clsProd
    {
        /// <summary>
        /// nItem is text as well, so sorting items by it compares strings, where "10" comes before
        /// "2".
        /// </summary>
        public string nItem { get; set; }
        public string cProd { get; set; }
        public string cEAN { get; set; }
        public string xProd { get; set; }
        public string NCM { get; set; }
        public string CFOP { get; set; }
        public string uCom { get; set; }
        public string qCom { get; set; }
        public string vUnCom { get; set; }
        public string vProd { get; set; }
        public string indRegra { get; set; }
        public string vDesc { get; set; }
        public string vOutro { get; set; }
        public string vItem { get; set; }
        public string vRatDesc { get; set; }
        public string vRatAcr { get; set; }
        public string xCampoDet { get; set; }
        public string xTextoDet { get; set; }
        public string vItem12741 { get; set; }
    }
}
