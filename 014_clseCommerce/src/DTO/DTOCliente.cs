/*
 * Holds one customer's registration and address data and normalizes each text field as it is
 * assigned, so values read back are already cut and cleaned. Address and name setters share one
 * pattern: null becomes empty, the upper-cased text is cut to a column width, passed through
 * objSTR.SemAcento, runs of spaces are collapsed and apostrophes dropped. Document and postal-code
 * setters only strip punctuation. The static ParameterReplace then writes each field into an SQL
 * text by named parameter, so fields should be set before it is called.
 */
using System;

namespace clseCommerce.DTO
{
    public class DTOCliente
    {
        /// <summary>
        /// Backing fields stay null until their setter first runs; every setter turns null input
        /// into an empty string, so after assignment none of them is null.
        /// </summary>
        private string m_bairro;
        private string m_cnpjcpf;
        private string m_complemento;
        private string m_email;
        private string m_municipio;
        private string m_nrocep;
        private string m_nroimovel;
        private string m_nomelogradouro;
        private string m_razaosocial;
        private string m_uf;
        /// <summary>
        /// Bairro
        /// </summary>
        public string bairro
        {
            get { return m_bairro; }
            set
            {
                if (value == null) value = string.Empty;

                // PadRight(100) makes Substring(0, 25) safe for short input: "Centro" is padded to
                // 100 chars, cut to 25 and trimmed back to "CENTRO". Longer input is cut at 25
                // characters before the accent step and the later clean-up.
                m_bairro = Auxiliares.Publicas.objSTR.SemAcento(value.ToUpper().PadRight(100).Substring(0, 25).Trim());
                // Each Replace halves a run of spaces, rounding up, so three passes bring runs of
                // up to eight spaces down to one (8→4→2→1); a run of nine ends as two.
                m_bairro = m_bairro.Replace("  ", " ").Replace("  ", " ").Replace("  ", " ");
                // Apostrophes are removed after the cut, so the stored value can end up shorter
                // than the width.
                m_bairro = m_bairro.Replace("'", "");
            }
        }
        /// <summary>
        /// CNPJ/CPF
        /// </summary>
        public string cnpjcpf
        {
            get { return m_cnpjcpf; }
            set
            {
                if (value == null) value = string.Empty;
                // Only dots, dashes and slashes are removed, with no length or digit check:
                // "123.456.789-00" becomes "12345678900".
                m_cnpjcpf = value.Replace(".", "").Replace("-", "").Replace("/", "").Trim();
            }
        }
        /// <summary>
        /// Codigo do Cliente
        /// </summary>
        public string codcliente { get; set; }
        /// <summary>
        /// Codigo do Consumidor
        /// </summary>
        public string codconsumidor { get; set; }
        /// <summary>
        /// Codigo da loja
        /// </summary>
        public string codloja { get; set; }
        /// <summary>
        /// complemento
        /// </summary>
        public string complemento
        {
            get { return m_complemento; }
            set
            {
                if (value == null) value = string.Empty;

                // Same pattern as bairro but cut at 15 characters, the narrowest address field
                // here.
                m_complemento = Auxiliares.Publicas.objSTR.SemAcento(value.ToUpper().PadRight(100).Substring(0, 15).Trim());
                m_complemento = m_complemento.Replace("  ", " ").Replace("  ", " ").Replace("  ", " ");
                m_complemento = m_complemento.Replace("'", "");
            }
        }
        /// <summary>
        /// EMail
        /// </summary>
        public string email
        {
            get { return m_email; }
            set
            {
                try
                {
                    if (value == null) value = string.Empty;

                    // Unlike the address fields, email is only trimmed and upper-cased: no length
                    // cut, no accent step, no quote removal.
                    m_email = value.ToString().Trim().ToUpper();
                }
                catch (Exception)
                {
                }

            }
        }
        /// <summary>
        /// Municipio
        /// </summary>
        public string municipio
        {
            get { return m_municipio; }
            set
            {
                if (value == null) value = string.Empty;
                m_municipio = Auxiliares.Publicas.objSTR.SemAcento(value.ToUpper().PadRight(100).Substring(0, 30).Trim());
                m_municipio = m_municipio.Replace("  ", " ").Replace("  ", " ").Replace("  ", " ");
                m_municipio = m_municipio.Replace("'", "");
            }
        }
        /// <summary>
        /// nomelogradouro
        /// </summary>
        public string nomelogradouro
        {
            get { return m_nomelogradouro; }
            set
            {
                if (value == null) value = string.Empty;

                m_nomelogradouro = Auxiliares.Publicas.objSTR.SemAcento(value.ToUpper().PadRight(100).Substring(0, 50).Trim());
                m_nomelogradouro = m_nomelogradouro.Replace("  ", " ").Replace("  ", " ").Replace("  ", " ");
                m_nomelogradouro = m_nomelogradouro.Replace("'", "");
            }
        }
        /// <summary>
        /// Telefone Celular
        /// </summary>
        public string nrocelular { get; set; }
        /// <summary>
        /// CEP
        /// </summary>
        public string nrocep
        {
            get { return m_nrocep; }
            set
            {
                if (value == null) value = string.Empty;
                // Only dots and dashes are stripped, e.g. "01.234-567" becomes "01234567"; length
                // is not checked.
                m_nrocep = value.Replace(".", "").Replace("-", "").Trim();
            }
        }
        /// <summary>
        /// DDD do Telefone
        /// </summary>
        public string nroddd { get; set; }
        /// <summary>
        /// Telefone
        /// </summary>
        public string nrofone { get; set; }
        /// <summary>
        /// Numero
        /// </summary>
        public string nroimovel
        {
            get { return m_nroimovel; }
            set
            {
                if (value == null) value = string.Empty;
                m_nroimovel = value;
                m_nroimovel = m_nroimovel.Replace("'", "");
                // Here the apostrophe goes before the 10-character cut, and the value is neither
                // upper-cased nor passed through SemAcento, so "12'a" is stored as "12a".
                m_nroimovel = m_nroimovel.PadRight(100).Substring(0, 10).Trim();
            }
        }
        /// <summary>
        /// Razao Social/Nome Completo
        /// </summary>
        public string razaosocial
        {
            get { return m_razaosocial; }
            set
            {
                if (value == null) value = string.Empty;

                m_razaosocial = Auxiliares.Publicas.objSTR.SemAcento(value.ToUpper().PadRight(100).Substring(0, 50).Trim());
                m_razaosocial = m_razaosocial.Replace("  ", " ").Replace("  ", " ").Replace("  ", " ");
                // Commas are stripped only in this field, on top of the apostrophes.
                m_razaosocial = m_razaosocial.Replace("'", "").Replace(",", "");
            }
        }
        /// <summary>
        /// Estado
        /// </summary>
        public string uf
        {
            get { return m_uf; }
            set
            {
                if (value == null) value = string.Empty;
                m_uf = value.ToUpper().Trim();
            }
        }
        /// <summary>
        /// Atualiza os Parametros com os Dados da Classe DTO para Inserir/Atualizar no Banco de Dados
        /// </summary>
        public static void ParameterReplace(ref string sSQL, DTOCliente oCLI)
        {
            // Each Parametro call returns a new SQL string that is assigned back through the ref
            // argument; the values written are the normalized getter results.
            sSQL = sSQL.Parametro("bairro", oCLI.bairro);
            sSQL = sSQL.Parametro("cnpjcpf", oCLI.cnpjcpf);
            // codcliente and codconsumidor are replaced only when non-empty, so their placeholders
            // stay in sSQL otherwise; every other field, including the plain auto-properties that
            // can still be null, is passed on unconditionally.
            if (!string.IsNullOrEmpty(oCLI.codcliente)) sSQL = sSQL.Parametro("codcliente", oCLI.codcliente);
            if (!string.IsNullOrEmpty(oCLI.codconsumidor)) sSQL = sSQL.Parametro("codconsumidor", oCLI.codconsumidor);
            sSQL = sSQL.Parametro("codloja", oCLI.codloja);
            sSQL = sSQL.Parametro("complemento", oCLI.complemento);
            sSQL = sSQL.Parametro("municipio", oCLI.municipio);
            sSQL = sSQL.Parametro("nomelogradouro", oCLI.nomelogradouro);
            sSQL = sSQL.Parametro("nrocelular", oCLI.nrocelular);
            sSQL = sSQL.Parametro("nrocep", oCLI.nrocep);
            sSQL = sSQL.Parametro("nroddd", oCLI.nroddd);
            sSQL = sSQL.Parametro("nrofone", oCLI.nrofone);
            sSQL = sSQL.Parametro("nroimovel", oCLI.nroimovel);
            sSQL = sSQL.Parametro("razaosocial", oCLI.razaosocial);
            sSQL = sSQL.Parametro("uf", oCLI.uf);

        }
    }

}
