/*
 * Carries a single status string as an outgoing JSON body.
 */
namespace clseCommerce.Classes.JSON
{
    public class Pedidos_Status_envio
    {
        public class Rootobject
        {
            public string status { get; set; }
        }
    }
}
