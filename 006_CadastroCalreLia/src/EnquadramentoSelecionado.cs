/*
 * One static set of values shared process-wide. Each assignment overwrites the previous one, so
 * only one set exists at a time.
 */
namespace CadastroCalreLia
{
    public class EnquadramentoSelecionado
    {

        /// <summary>
        /// Numero is an int defaulting to 0, and the seven doubles also default to 0.
        /// </summary>
        public static int Numero {get;set;}
        public static double Aliquota {get;set;}
        public static double IRPJ {get;set;}
        public static double CSLL {get;set;}
        public static double COFINS {get;set;}
        public static double PIS {get;set;}
        public static double CPP {get;set;}
        public static double ICMS {get;set;}


    }
}
