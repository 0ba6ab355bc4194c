/*
 * Payload made of a single integer id, serialized under the key id.
 */
namespace clseCommerce.Classes.JSON
{
    public class NAPP_Pedido_Commit
    {
        public int id { get; set; }
    }
}
