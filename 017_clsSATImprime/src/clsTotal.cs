namespace clsSATImprime
{
    /// <summary>
    /// Every amount is kept as a string, so no numeric parsing happens here.
    /// </summary>
    class clsTotal
    {
        public string vAcresSubtot { get; set; }
        public string vCFe { get; set; }
        public string vCFeLei12741 { get; set; }
        public string vDesc { get; set; }
        public string vDescSubtot { get; set; }
        public string vProd { get; set; }
        public string vOutro { get; set; }
        public string vTroco { get; set; }
    }
}
