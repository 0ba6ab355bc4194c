/*
 * Shapes an outgoing JSON body with tracking number, tracking URL, courier and dispatch date.
 */
namespace clseCommerce.Classes.JSON
{
    public class Pedidos_Tracking_Envio
    {
        public class Rootobject
        {
            public string trackingNumber { get; set; }
            public string trackingUrl { get; set; }
            public string courier { get; set; }
            /// <summary>
            /// Typed object, so a value of any JSON shape, or null, is kept as given.
            /// </summary>
            public object dispatchedDate { get; set; }
        }
    }
}
