namespace clsSATImprime
{
    /// <summary>
    /// Plain holder of strings for the issuer (emit and enderEmit); nothing is parsed here.
    /// </summary>
    class clsEmit
    {
        public string CNPJ { get; set; }
        public string xNome { get; set; }
        public string xFant { get; set; }
        public string IE { get; set; }
        public string IM { get; set; }
        public string cRegTrib { get; set; }
        public string cRegTribISSQN { get; set; }
        public string indRatISSQN { get; set; }
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xCpl { get; set; }
        public string xBairro { get; set; }
        public string xMun { get; set; }
        public string CEP { get; set; }
    }
}
