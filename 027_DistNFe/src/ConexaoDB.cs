namespace DistNFe
{
    /// <summary>
    /// Connection string of the PostgreSQL database that Dados opens for every command; the
    /// program that uses Dados sets it before the first call.
    /// </summary>
    public static class ConexaoDB
    {
        public static string conexao = "";
    }
}
