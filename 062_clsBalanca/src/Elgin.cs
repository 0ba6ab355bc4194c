/*
 * Handles scale code "E" on the port that Balanca has already opened, with no port handling of its
 * own. BuscarPeso sends char 5, takes the reply from Balanca.ReceberSerial and passes it to
 * VerificarResposta. VerificarResposta sets Balanca._Peso or Balanca._Mensagem. EnviarPreco sends
 * the price framed by char 1 and char 3 and does not read a reply.
 */
using System;

namespace clsBalanca
{
    public class Elgin
    {
        /// <summary>
        /// The results of EnviarSerial and ReceberSerial are not looked at here. A failed exchange
        /// leaves sResposta empty, which VerificarResposta reports as a communication error.
        /// </summary>
        public static bool BuscarPeso()
        {
            bool bOK = false;
            string sResposta = String.Empty;

            Balanca._Mensagem = String.Empty;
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
        /// Sends only when _EnviarPreco is "S" and the text parses to a decimal above 0 in the
        /// current culture. Otherwise it returns true without sending.
        /// </summary>
        public static bool EnviarPreco(string sValorProduto)
        {
            bool bOK = false;
            decimal dValor = 0;
            string sValor = string.Empty;

            Balanca._Mensagem = string.Empty;
            try
            {
                decimal.TryParse(sValorProduto, out dValor);
                if (Balanca._EnviarPreco == "S" && dValor > 0)
                {
                    // Example: "3,99" becomes "399", then "000399", then char 1 + "000399" + char
                    // 3. PadLeft never shortens, so a value with more than six digits is sent at
                    // full length.
                    sValor = sValorProduto.Replace(".", "").Replace(",", "").Trim();
                    sValor = sValor.PadLeft(6, '0');
                    sValor = Convert.ToString((char)1) + sValor + Convert.ToString((char)3);
                    Balanca.EnviarSerial(sValor);
                }
                // True means no exception was thrown; a failed write shows only in
                // Balanca._Mensagem.
                bOK = true;
            }
            catch (Exception ex)
            {
                Balanca._Mensagem = ex.Message;
            }
            return bOK;
        }

        /// <summary>
        /// Accepts a reply only when it holds both char 2 and char 3.
        /// </summary>
        private static bool VerificarResposta(string sResposta)
        {
            bool bOK = false;
            decimal dValor = 0;

            try
            {
                if (sResposta.IndexOf((char)2) != -1 && sResposta.IndexOf((char)3) != -1)
                {
                    // Example: char 2 + " 01.250" + char 3 + char 13 becomes "01250". Because both
                    // separators are dropped, the digits are always read as thousandths, wherever
                    // the decimal mark was.
                    sResposta = sResposta.Replace(Convert.ToString((char)2), "").Replace(Convert.ToString((char)3), "").Replace(Convert.ToString((char)13), "").Replace(",", "").Replace(".", "").Trim();
                    // Padding first makes Substring safe on short replies; only the first seven
                    // characters count, so "01250" gives 1250 and _Peso 1.25.
                    sResposta = sResposta.PadRight(50, ' ').Substring(0, 7).Trim();
                    // Status patterns are checked in this order, and the first match decides the
                    // message.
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
                        // A text that does not parse leaves 0, so it is reported as zero weight,
                        // not as invalid.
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
