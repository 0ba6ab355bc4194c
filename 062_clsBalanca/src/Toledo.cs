/*
 * Handles scale code "T" on the port Balanca holds open. BuscarPeso sends char 5 and passes the
 * reply from Balanca.ReceberSerial to VerificarResposta. VerificarResposta fills Balanca._Peso or
 * Balanca._Mensagem. EnviarPreco sends the price between char 2 and char 3 and treats only a char
 * 6 reply as success.
 */
using System;

namespace clsBalanca
{
    public class Toledo
    {
        /// <summary>
        /// The results of the send and receive calls are not used; an empty reply is turned into a
        /// communication error by VerificarResposta.
        /// </summary>
        public static bool BuscarPeso()
        {
            bool bOK = false;
            string sResposta = string.Empty;

            Balanca._Mensagem = string.Empty;
            Balanca._Peso = 0;
            try
            {
                Balanca.EnviarSerial(Convert.ToString(((char)5)));
                Balanca.ReceberSerial(ref sResposta);
                bOK = VerificarResposta(sResposta);
            }
            catch (Exception ex)
            {
                Balanca._Mensagem = ex.Message;
            }
            return bOK;
        }
        /// <summary>
        /// Nothing is sent, and true is returned, unless _EnviarPreco is "S" and the text parses to
        /// a decimal greater than 0 in the current culture.
        /// </summary>
        public static bool EnviarPreco(string sValorProduto)
        {
            bool bOK = false;
            decimal dValor = 0;
            string sResposta = string.Empty;
            string sValor = string.Empty;

            Balanca._Mensagem = string.Empty;
            try
            {
                decimal.TryParse(sValorProduto, out dValor);
                if (Balanca._EnviarPreco == "S" && dValor > 0)
                {
                    // Example: "7,05" becomes "705", then "000705", then char 2 + "000705" + char
                    // 3. PadLeft does not shorten values over six digits.
                    sValor = sValorProduto.Replace(".", "").Replace(",", "").Trim();
                    sValor = sValor.PadLeft(6, '0');
                    sValor = Convert.ToString((char)2) + sValor + Convert.ToString((char)3);
                    Balanca.EnviarSerial(sValor);
                    Balanca.ReceberSerial(ref sResposta);
                    // Trim removes only whitespace, so a reply of char 6 with surrounding spaces
                    // or line breaks still passes. Any other content fails.
                    bOK = sResposta.Trim() == Convert.ToString((char)6);
                    if (!bOK)
                    {
                        Balanca._Mensagem = "Erro Ao Enviar Valor Para Balanca";
                    }
                }
                else
                {
                    bOK = true;
                }
            }
            catch (Exception ex)
            {
                Balanca._Mensagem = ex.Message;
            }
            return bOK;
        }
        /// <summary>
        /// Requires char 2 in the reply; char 3 and char 13 are optional and removed.
        /// </summary>
        private static bool VerificarResposta(string sResposta)
        {
            bool bOK = false;
            decimal dValor = 0;

            try
            {
                if (sResposta.IndexOf((char)2) != -1)
                {
                    // Example: char 2 + "000.800" + char 3 + char 13 becomes "000800". Without
                    // separators, the digits are read as thousandths.
                    sResposta = sResposta.Replace(Convert.ToString((char)2), "").Replace(Convert.ToString((char)3), "").Replace(Convert.ToString((char)13), "").Replace(",", "").Replace(".", "").Trim();
                    // Padding to 50 lets Substring take seven characters from any length. "000800"
                    // parses as 800, so _Peso becomes 0.8.
                    sResposta = sResposta.PadRight(50, ' ').Substring(0, 7).Trim();
                    // Patterns are tested in order, and only text with none of them is parsed as a
                    // number.
                    if (sResposta.IndexOf("IIIII") != -1)
                    {
                        Balanca._Mensagem = "Peso Instável !";
                    }
                    else if (sResposta.IndexOf("NNNNN") != -1)
                    {
                        Balanca._Mensagem = "Peso Inválido (Prato Aliviado) !";
                    }
                    else if (sResposta.IndexOf("SSSSS") != -1)
                    {
                        Balanca._Mensagem = "Em Sobrecarga !";
                    }
                    else
                    {
                        // A failed parse leaves 0, which is reported as zero weight.
                        decimal.TryParse(sResposta, out dValor);
                        if (dValor < 0)
                        {
                            Balanca._Mensagem = "Peso Negativo !";
                        }
                        else if (dValor == 0)
                        {
                            Balanca._Mensagem = "Peso Igual a Zero !";
                        }
                        else
                        {
                            Balanca._Peso = dValor / 1000;
                            bOK = true;
                        }
                    }
                }
                else if (string.IsNullOrEmpty(sResposta))
                {
                    Balanca._Mensagem = "Erro na Comunicação com a Balança !";
                }
                else
                {
                    Balanca._Mensagem = "Peso Inválido !";
                }
            }
            catch (Exception ex)
            {
                Balanca._Mensagem = ex.Message;
            }
            return bOK;
        }
    }
}
