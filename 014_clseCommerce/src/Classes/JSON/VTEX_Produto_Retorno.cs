namespace clseCommerce.Classes.JSON
{
    /// <summary>A catalog product as the platform answers it by reference (RefId): its Id.</summary>
    public class Product_Retorno
    {
        public class Rootobject
        {
            public int Id { get; set; }
            public string RefId { get; set; }
            public string Name { get; set; }
        }
    }

    /// <summary>The SKUs of a product (stock keeping units by product Id): each SKU's Id.</summary>
    public class Estoque_EstoqueListByProductId_Retorno
    {
        public class Rootobject
        {
            public int Id { get; set; }
            public int ProductId { get; set; }
        }
    }

    /// <summary>A new catalog product, sent inactive, under the settings' brand.</summary>
    public class Product_Insert_Envio
    {
        public class Rootobject
        {
            public string Name { get; set; }
            public int DepartmentId { get; set; }
            public int CategoryId { get; set; }
            public int BrandId { get; set; }
            public string LinkId { get; set; }
            public string RefId { get; set; }
            public string DescriptionShort { get; set; }
            public string KeyWords { get; set; }
            public string ReleaseDate { get; set; }
            public bool IsActive { get; set; }
        }
    }

    /// <summary>An error answered as {"error": {"code", "message"}}.</summary>
    public class Error_Msg_Ex_Retorno
    {
        public class Rootobject
        {
            public Error_Msg_Retorno.Rootobject error { get; set; }
        }
    }
}
