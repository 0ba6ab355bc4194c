using System.Globalization;

namespace clseCommerce.Classes
{
    /// <summary>Text helpers the platforms' data is sent with.</summary>
    static class Extensoes
    {
        /// <summary>The text with each word's first letter in capitals and the rest in small letters.</summary>
        public static string ToProper(this string sTexto)
        {
            return CultureInfo.GetCultureInfo("pt-BR").TextInfo.ToTitleCase((sTexto ?? "").ToLower());
        }

        /// <summary>The platform's code (its Description), as Publicas.EnumDescription gives it.</summary>
        public static string EnumDescription(this Auxiliares.Publicas.enumeCommerce eCommerce)
        {
            return Auxiliares.Publicas.EnumDescription(eCommerce);
        }
    }
}
