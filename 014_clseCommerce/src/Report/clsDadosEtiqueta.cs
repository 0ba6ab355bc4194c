/*
 * Carries the data for one shipping label as plain settable properties: tracking code, contract,
 * service description, invoice, order, weight and volume as text, Ordem as an int, and barcode, QR
 * code and image content as byte arrays. Sender and recipient each get name, address, city and
 * postal code. Nothing here validates or formats the values.
 */
namespace clseCommerce.Report
{
    [System.Serializable]
    public class clsDadosEtiqueta
    {
        public byte[] BarrasRastreio { get; set; }
        public string CodigoRastreio { get; set; }
        public string Contrato { get; set; }
        public string DscServicoCorreios { get; set; }
        public byte[] imgDestCEP { get; set; }
        public byte[] imgIconeCorreios { get; set; }
        public byte[] imgLogoLoja { get; set; }
        public byte[] imgSimboloCorreios { get; set; }
        public string NF { get; set; }
        public int Ordem { get; set; }
        public string Pedido { get; set; }
        public string Peso { get; set; }
        public byte[] qrCodeRotulo { get; set; }
        public string Volume { get; set; }

        public string DestCEP { get; set; }
        public string DestCidade { get; set; }
        public string DestNome { get; set; }
        public string DestEndereco { get; set; }

        public string EmitCEP { get; set; }
        public string EmitCidade { get; set; }
        public string EmitNome { get; set; }
        public string EmitEndereco { get; set; }
    }
}
