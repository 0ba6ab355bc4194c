/*
 * A single process-wide set of static strings. Values held elsewhere as int or decimal, such as
 * the counts and percentages in Indicadores, are kept here as text. Whoever assigns them must
 * format them first, and any arithmetic needs parsing back. Being static, each assignment replaces
 * the previous value for every reader, and unassigned members are null.
 */
namespace CadastroCalreLia
{
    public class ObjLaudo
    {
        public static string CNPJ { get; set; }
        public static string CRT { get; set; }
        public static string DescCRT { get; set; }
        /// <summary>
        /// Counts and their Perc companions are separate strings. Nothing here checks that a
        /// percentage matches its count.
        /// </summary>
        public static string TotEnv { get; set; }
        public static string TotRet { get; set; }
        public static string TotRetPerc { get; set; }
        public static string TotProdNaoRet { get; set; }
        public static string TotProdNaoRetPerc { get; set; }
        public static string IndPisCofinsMaior { get; set; }
        public static string IndPisCofinsMaiorPerc { get; set; }
        public static string IndPisCofinsMenor { get; set; }
        public static string IndPisCofinsMenorPerc { get; set; }
        public static string IndICMSMaior { get; set; }
        public static string IndICMSMaiorPerc { get; set; }
        public static string IndNCM { get; set; }
        public static string IndNCMPerc { get; set; }
        public static string IndICMSMenor { get; set; }
        public static string IndICMSMenorPerc { get; set; }
        public static string IndICMS { get; set; }
        public static string IndICMSPerc { get; set; }
        public static string IndPisCofinsEnt { get; set; }
        public static string IndPisCofinsEntPerc { get; set; }
        public static string IndPisCofinsSai { get; set; }
        public static string IndPisCofinsSaiPerc { get; set; }
        public static string IndNatRecIsent { get; set; }
        public static string IndNatRecIsentPerc { get; set; }
        public static string ValorDAS { get; set; }
        public static string ValorBase { get; set; }
        public static string Nota { get; set; }
    }
}
