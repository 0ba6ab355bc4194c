/*
 * Converts between text and a string of hexadecimal digits. HexToString reads consecutive
 * two-digit pairs, each becoming one character. StringToHex writes each char's code in uppercase
 * hex. For example, "A" (65) gives "41", and "41" reads back as 65, giving "A".
 */
using System;

namespace CadastroCalreLia
{
    class OpenConnectionBIG
    {
        public string HexToString(string conteudo)
        {
            string asciiValue = "";
            // Integer division drops a trailing odd digit. For example, "414" yields one pair,
            // "41", and returns "A".
            int lenString = conteudo.Length / 2;
            int l = 0;
            for (int a = 0; a < lenString; a++)
            {
                // Convert.ToInt32 with base 16 throws FormatException on a non-hex pair.
                string asciiChar = char.ConvertFromUtf32(Convert.ToInt32(conteudo.Substring(l, 2), 16));
                asciiValue = asciiValue + asciiChar;
                l += 2;
            }
            return asciiValue;
        }

        public string StringToHex(string conteudo)
        {
            char[] values = conteudo.ToCharArray();
            string resultado = "";

            foreach (char value in values)
            {
                int intValue = Convert.ToInt32(value);
                // {0:X} uses no fixed width, so a tab (9) gives "9" and codes above 255 give three
                // or more digits. Only chars with codes 16 to 255 split back into pairs correctly
                // in HexToString.
                string hexOutput = String.Format("{0:X}", intValue);
                resultado += hexOutput;
            }

            return resultado;
        }
    }
}
