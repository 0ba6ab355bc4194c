namespace clsSATImprime
{
    /// <summary>
    /// Plain holder of strings; values are kept as given, with no parsing.
    /// </summary>
    class clsDet
    {
        public string Id { get; set; }
        public string chCanc { get; set; }
        public string versao { get; set; }
        public string versaoDadosEnt { get; set; }
        public string versaoSB { get; set; }
        public string dEmi { get; set; }
        public string hEmi { get; set; }
    }
}
