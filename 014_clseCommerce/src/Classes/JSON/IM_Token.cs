namespace clseCommerce.Classes.JSON
{
    /// <summary>iFood Mercado's token request: the client's id and secret.</summary>
    public class IM_Token_Envio
    {
        public string client_id { get; set; }
        public string client_secret { get; set; }
    }

    /// <summary>The token answer (access_token, token_type, expires_in), as ePadoca's.</summary>
    public class IM_Token_Retorno : ePadoca_Token_Retorno.Token_Retorno
    {
    }

    /// <summary>A store the client may act for: its id and CNPJ.</summary>
    public class IM_Lojas
    {
        public int id { get; set; }
        public string cnpj { get; set; }
    }
}
