/*
 * Produto only nests two mutable product records: ProdEnvio, collected by ProdColecao, and
 * ProdRetorno, collected by ProdColecaoRet.
 */
namespace CadastroCalreLia
{
    public class Produto
    {
        /// <summary>
        /// Every ProdEnvio member is a string, including price and percentage fields. Callers must
        /// parse them, and each is null until set.
        /// </summary>
        public class ProdEnvio
        {
            public string EAN { get; set; }
            public string codigoInterno { get; set; }
            public string descricao { get; set; }
            public string vVenda { get; set; }

            /// <summary>
            /// CSTCSOSN holds one combined value. ProdRetorno keeps CST and CSOSN as separate
            /// members.
            /// </summary>
            public string ID { get; set; }
            public string CSTCSOSN { get; set; }
            public string pICMS { get; set; }
            public string pRedBCICMS { get; set; }
            public string pMVAST { get; set; }
            public string vPautaST { get; set; }
            public string NCM { get; set; }
            public string pIPI { get; set; }
            public string CSTPISCOFINSEntrada { get; set; }
            public string CSTPISCOFINSSaida { get; set; }
            public string naturezaReceitaIsentaPISCOFINS { get; set; }
        }

        /// <summary>
        /// ProdRetorno repeats most ProdEnvio members and adds CFOP, modBC, ST and IPI members.
        /// Like ProdEnvio, all of these are strings.
        /// </summary>
        public class ProdRetorno
        {
            public string ID { get; set; }
            public string EAN { get; set; }
            public string codigoInterno { get; set; }
            public string descricao { get; set; }
            public string vVenda { get; set; }
            public string CFOPCompra { get; set; }
            public string CFOPVenda { get; set; }
            public string CST { get; set; }
            public string CSOSN { get; set; }
            public string modBC { get; set; }
            public string pICMS { get; set; }
            public string pRedBCICMS { get; set; }
            public string pRedBCICMSST { get; set; }
            public string modBCST { get; set; }
            public string pICMSST { get; set; }
            public string pMVAST { get; set; }
            public string vPautaST { get; set; }
            public string NCM { get; set; }
            public string pIPI { get; set; }
            public string CSTIPI { get; set; }
            public string CSTPISCOFINSEntrada { get; set; }
            public string CSTPISCOFINSSaida { get; set; }
            public string naturezaReceitaIsentaPISCOFINS { get; set; }
            /// <summary>
            /// ValorImposto is the only non-string member of either record. It is a double that
            /// defaults to 0 rather than null.
            /// </summary>
            public double ValorImposto { get; set; }
        }        
    }
}
