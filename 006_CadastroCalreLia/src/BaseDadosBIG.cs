/*
 * Four static strings shared by the whole process. Each stays null until assigned, and the last
 * assignment wins.
 */
using System.Windows.Forms;

namespace CadastroCalreLia
{
    public class BaseDadosBIG
    {
        public static string IP { get; set; }
        public static string nomeBase { get; set; }
        public static string usuario { get; set; }
        public static string senha { get; set; }
    }
}
