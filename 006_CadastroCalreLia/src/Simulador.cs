/*
 * One static set of values shared by the whole process. Each assignment replaces the previous
 * value for every reader.
 */
namespace CadastroCalreLia
{
    public class Simulador
    {
        public static string dtPeriodo { get; set; }
        public static string idFilial { get; set; }
        public static string nomeFilial { get; set; }
        public static int codRegimeTributario { get; set; }
        public static string CNPJ { get; set; }
        public static string UF { get; set; }
        /// <summary>
        /// valorBase is decimal, and codRegimeTributario and logoTalredor are int, so these default
        /// to 0. The strings default to null.
        /// </summary>
        public static decimal valorBase { get; set; }
        public static int logoTalredor { get; set; }
    }
}
