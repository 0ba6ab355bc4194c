namespace clsSATImprime
{
    /// <summary>
    /// Plain holder for ide; the Canc fields come from the sale coupon read for a cancellation.
    /// </summary>
    class clsIde
    {
        public string cUF { get; set; }
        public string cNF { get; set; }
        public clsLerXML.eTipoXML mod { get; set; }
        public string nserieSAT { get; set; }
        public string nCFe { get; set; }
        public string dEmi { get; set; }
        public string hEmi { get; set; }
        public string cDV { get; set; }
        public string tpAmb { get; set; }
        public string CNPJ { get; set; }
        public string signAC { get; set; }
        public string assinaturaQRCODE { get; set; }
        public string numeroCaixa { get; set; }
        public string nserieSATCanc { get; set; }
        public string assinaturaQRCODECanc { get; set; }
    }
}
