namespace clseCommerce.Classes.JSON
{
    public class NAPP_Fatura
    {
        /// <summary>
        /// Kept as strings so leading zeros survive; the stated limits are 7, 3 and 44 digits.
        /// </summary>
        public string number { get; set; } // número da nota fiscal (máx. 7 dígitos) 
        public string serie { get; set; } // número de série do comprovante fiscal (máx. 3 dígitos) 
        public string key { get; set; } // chave numérica da nota fiscal (44 dígitos) 
        public string pdf { get; set; } // URI da nota fiscal em formato PDF para visualização ou emissão de segunda via 
        public string xml { get; set; } // URI da nota fiscal em formato XML 
        // neste campo enviar URL da página ou apenas a chave
        // da nota fiscal conforme conversado

    }
}
