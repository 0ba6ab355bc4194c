/*
 * Reads a weight from a scale and sends it a unit price through the serial helpers on Balanca,
 * reporting through Balanca's shared static fields. BuscarPeso writes a one-character request,
 * reads the reply and hands it to VerificarResposta, which parses it into Balanca._Peso.
 * EnviarPreco builds a framed price command and treats a reply of character code 6 as acceptance.
 * Each public method first clears Balanca._Mensagem, returns true only on success, and leaves the
 * reason for any failure, including exception text, in _Mensagem.
 */
using System;
using System.Windows.Forms;

namespace clsBalanca
{
    /// <summary>
    /// Classe para Comunicação com Balança Torrey
    /// </summary>
    public class Torrey
    {
        /// <summary>
        /// Buscar Peso Balança
        /// </summary>
        public static bool BuscarPeso()
        {
            bool bRetorno = false;
            string sResposta = String.Empty;

            //Limpar Propriedades
            Balanca._Mensagem = String.Empty;
            // Reset so that a failed read never leaves the previous weight for the caller.
            Balanca._Peso     = 0;

            try
            {
                //Solicitar Peso
                Balanca.EnviarSerial(Convert.ToString((char)80));
                Balanca.ReceberSerial(ref sResposta);

                //Verificar Resposta
                bRetorno = VerificarResposta(sResposta);
            }
            catch(Exception ex)
            {
                // Any serial or parsing exception becomes a false result, with the exception text
                // as the message.
                Balanca._Mensagem = ex.Message;
            }

            return bRetorno;
        }
        
        /// <summary>
        /// Enviar Preço a Balança
        /// </summary>
        public static bool EnviarPreco(string sValorProduto)
        {
            bool    bRetorno   = false;
            decimal dValor     = 0;
            string  sComando   = String.Empty;
            string  sResposta  = String.Empty;

            //Limpar Propriedades
            Balanca._Mensagem = String.Empty;

            try
            {
                //Converter Valor
                Decimal.TryParse(sValorProduto, out dValor);

                // If TryParse fails, dValor stays 0. Unparsable or non-positive prices are
                // therefore not sent, and neither is anything when the setting is not "S".
                if (Balanca._EnviarPreco == "S" && dValor > 0)
                {
                    sComando = sValorProduto.Replace(".", ",").Trim();
                    // Pads on the left to a width of six, so "12.5" becomes "12,5" and then "
                    // 12,5". Longer values are not cut.
                    sComando = sComando.PadLeft(6);
                    sComando = "000000R" + Convert.ToString((char)112) + "000000001" + Convert.ToString((char)9) + sComando + Convert.ToString((char)9) + Convert.ToString((char)13) + Convert.ToString((char)18);

                    Balanca.EnviarSerial(sComando);
                    Balanca.ReceberSerial(ref sResposta);

                    // Surrounding whitespace in the reply is ignored before it is compared with
                    // the single character of code 6.
                    bRetorno = (sResposta.Trim() == Convert.ToString((char)6));
                    if (!bRetorno)
                    {
                        Balanca._Mensagem = "Erro Ao Enviar Valor Para Balanca";
                    }
                }
                else
                {
                    // Having nothing to send counts as success, so callers see no error when price
                    // sending is off.
                    bRetorno = true;
                }
            }
            catch (Exception ex)
            {
                Balanca._Mensagem = ex.Message;
            }

            return bRetorno;
        }

        /// <summary>
        /// Verificar Resposta da Balança
        /// </summary>
        private static bool VerificarResposta(string sResposta)
        {
            bool    bRetorno  = false;
            decimal dPeso     = 0;

            try
            {
                // Only a reply containing both character codes 10 and 13 is parsed. The check runs
                // before Trim removes them from the ends.
                if (sResposta.IndexOf((char)10) != -1 && sResposta.IndexOf((char)13) != -1)
                {
                    //Limpar Resposta
                    sResposta = sResposta.ToUpper().Trim();
                    // Labels, control characters and both decimal separators are removed, leaving
                    // only digits. For example, "PESO 1.250 KG" becomes "1250".
                    sResposta = sResposta.Replace("PESO", "")
                                         .Replace("KG", "")
                                         .Replace("NET", "")
                                         .Replace(Convert.ToString('\0'), "")
                                         .Replace(Convert.ToString((char)09), "")
                                         .Replace(Convert.ToString((char)10), "")
                                         .Replace(Convert.ToString((char)13), "")
                                         .Replace(",", "")
                                         .Replace(".", "")
                                         .Trim();
                    // Padding keeps Substring from throwing on short replies, and at most the
                    // first seven characters are kept.
                    sResposta = sResposta.PadRight(50, ' ').Substring(0, 7).Trim();

                    //Verificar Retorno
                    if (sResposta.IndexOf("NEG") != -1)
                    {
                        Balanca._Mensagem = "Peso Negativo !";
                    }
                    else if (sResposta.IndexOf("OVR") != -1 || sResposta.IndexOf("SOBR") != -1)
                    {
                        Balanca._Mensagem = "Em Sobrecarga !";
                    }
                    else
                    {
                        // On a failed parse, dPeso stays 0 and is reported as a zero weight.
                        Decimal.TryParse(sResposta, out dPeso);

                        if (dPeso < 0)
                        {
                            Balanca._Mensagem = "Peso Negativo !";
                        }
                        else if (dPeso == 0)
                        {
                            Balanca._Mensagem = "Peso Igual a Zero !";
                        }
                        else
                        {
                            // The digits are read as thousandths, so "1250" becomes 1.25.
                            Balanca._Peso = (dPeso / 1000); bRetorno = true;
                        }
                    }
                }
                else if (String.IsNullOrEmpty(sResposta))
                {
                    // An empty reply is treated as a communication failure. Any other reply that
                    // lacks either character code is reported as an invalid weight.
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

            return bRetorno;
        }
    }
}
