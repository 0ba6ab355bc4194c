namespace clseCommerce.Classes.JSON.ePadoca_LojasAcesso_Retorno
{
    /// <summary>A store the access gives: its guid, and whether it is on line.</summary>
    public class LojasAcesso_Retorno
    {
        public string guid { get; set; }
        public bool isOnline { get; set; }
    }
}
