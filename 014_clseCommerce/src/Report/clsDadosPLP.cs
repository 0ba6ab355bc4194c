/*
 * Carries PLP header data, its sender contact, closing date-time text and barcode bytes, plus a
 * list of Servicos entries each pairing a quantity with a service description. Both classes are
 * [Serializable] and hold only settable properties.
 */
using System.Collections.Generic;

namespace clseCommerce.Report
{
    [System.Serializable]
    public class clsDadosPLP
    {
        public byte[] BarrasPLP { get; set; }
        public string Contrato { get; set; }
        public string dta_hra_fechamentoplp { get; set; }
        public string EmitEMail { get; set; }
        public string EmitFone { get; set; }
        public string EmitNome { get; set; }
        public byte[] imgIconeCorreios { get; set; }
        public string NrPLP { get; set; }
        /// <summary>
        /// Null until assigned; nothing here creates the list.
        /// </summary>
        public List<Servicos> Servicos { get; set; }
    }

    [System.Serializable]
    public class Servicos
    {
        public int Quantidade { get; set; }
        public string DscServicos { get; set; }

        /// <summary>
        /// Needed because declaring the two-argument constructor removes the implicit parameterless
        /// one, which object initializers rely on.
        /// </summary>
        public Servicos()
        {
        }

        public Servicos(int pQuantidade, string pDscServicos)
        {
            Quantidade = pQuantidade;
            DscServicos = pDscServicos;
        }
    }
}
