namespace clseCommerce.Classes.JSON
{
    public class NAPP_Rastreio
    {
        /* Uma "Remessa" ou "Shipment" em português */

        public string tracking_code { get; set; } // código de rastreio 
        /// <summary>
        /// Dates are strings here, so their format is whatever the caller writes.
        /// </summary>
        public string tracking_url { get; set; } // URI para pesquisar status do rastreio 
        public string carrier { get; set; } // nome da transportadora 
        public string dispatch_date { get; set; } // data de envio para transportadora 
    }
}
