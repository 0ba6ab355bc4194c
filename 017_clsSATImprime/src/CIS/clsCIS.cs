using clsSATImprime.Classes;

namespace clsSATImprime.CIS
{
    /// <summary>
    /// CIS PR3000. SATImprime hands this model here, but no driver for it came with the program:
    /// Executar answers as every driver does for a model it does not handle.
    /// </summary>
    class clsCIS
    {
        public string assinaturaQRCODEVenda { get; set; }
        public string DLLName { get; set; }
        public clsPublicas.eTipoImpressora Impressora { get; set; }
        public clsPublicas.eQualFuncao QualFuncao { get; set; }
        public string Porta { get; set; }
        public string PortaCfg { get; set; }
        public string QrCode { get; set; }
        public string RetornoImpressora { get; set; }
        public string tpAmb { get; set; }
        public string tpExtrato { get; set; }
        public string TipoTextoLivre { get; set; }
        public string Xml { get; set; }
        public string XmlFile { get; set; }
        public char XmlTipo { get; set; }
        public string[] asTexto;

        public bool Executar()
        {
            clsPublicas.AtualizarRetorno(clsPublicas.cstCdCaseError, clsPublicas.cstCdImpDsv);
            return false;
        }

        public void Dispose()
        {
        }
    }
}
