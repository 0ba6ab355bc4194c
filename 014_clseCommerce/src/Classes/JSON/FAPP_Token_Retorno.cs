namespace clseCommerce.Classes.JSON
{
    /// <summary>The OAuth token answer (access_token, token_type, expires_in), as ePadoca's.</summary>
    public class FAPP_Token_Retorno : ePadoca_Token_Retorno.Token_Retorno
    {
    }
}
