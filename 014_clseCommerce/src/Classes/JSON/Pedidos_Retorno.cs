namespace clseCommerce.Classes.JSON
{
    public class Pedidos_Retorno
    {
        /// <summary>A page of the order list by status: each order's id, status and affiliate, and the paging.</summary>
        public class Rootobject
        {
            public List[] list { get; set; }
            public Paging paging { get; set; }
        }

        public class List
        {
            public string orderId { get; set; }
            public string status { get; set; }
            public string affiliateId { get; set; }
        }

        public class Paging
        {
            public int pages { get; set; }
        }
    }
}
