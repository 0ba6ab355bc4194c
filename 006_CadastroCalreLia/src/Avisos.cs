/*
 * Holds one static string shared process-wide; the last assignment wins.
 */
namespace CadastroCalreLia
{
    public class Avisos
    {
        public static string AvisoEnq { get; set; }
    }
}
