/*
 * Holds the delivery address for an order and normalizes each text field as it is assigned, with
 * the same pattern as the customer DTO: null becomes empty, text is cut to a fixed width, passed
 * through objSTR.SemAcento, space runs collapsed and apostrophes dropped. Widths here are wider:
 * 50 for bairro, complemento and municipio, 100 for the street, 150 for the reference.
 * ParameterReplace writes the fields into an SQL text under names prefixed with ent_, except the
 * state, which uses the plain uf name.
 */
namespace clseCommerce.DTO
{
    public class DTOEntrega
    {
        /// <summary>
        /// Backing fields are null until their setter runs; each setter stores an empty string for
        /// null input.
        /// </summary>
        private string m_bairro;
        private string m_complemento;
        private string m_municipio;
        private string m_nroimovel;
        private string m_nrocep;
        private string m_nrofone;
        private string m_nomelogradouro;
        private string m_uf;
        private string m_dscreferencia;
        /// <summary>
        /// Bairro
        /// </summary>
        public string bairro
        {
            get { return m_bairro; }
            set
            {
                if (value == null) value = string.Empty;

                // PadRight(100) guarantees Substring(0, 50) has enough characters: "Jardim" is
                // padded, cut to 50 and trimmed back to "JARDIM".
                m_bairro = Auxiliares.Publicas.objSTR.SemAcento(value.ToUpper().PadRight(100).Substring(0, 50).Trim());
                // Three halving passes reduce space runs of up to eight to one; longer runs keep
                // extra spaces.
                m_bairro = m_bairro.Replace("  ", " ").Replace("  ", " ").Replace("  ", " ");
                m_bairro = m_bairro.Replace("'", "");
            }
        }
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

                m_complemento = Auxiliares.Publicas.objSTR.SemAcento(value.ToUpper().PadRight(100).Substring(0, 50).Trim());
                m_complemento = m_complemento.Replace("  ", " ").Replace("  ", " ").Replace("  ", " ");
                m_complemento = m_complemento.Replace("'", "");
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
                m_municipio = Auxiliares.Publicas.objSTR.SemAcento(value.ToUpper().PadRight(100).Substring(0, 50).Trim());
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

                // PadRight(100).Substring(0, 100) cuts at exactly the padding width, so input of
                // 100 or more characters keeps its first 100.
                m_nomelogradouro = Auxiliares.Publicas.objSTR.SemAcento(value.ToUpper().PadRight(100).Substring(0, 100).Trim());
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
                // Only dots and dashes are removed; length and digits are not checked.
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
        public string nrofone
        {
            get { return m_nrofone; }
            set
            {
                if (value == null) value = string.Empty;
                // The phone is cut to 10 characters but not otherwise cleaned: "(11) 91234-5678"
                // keeps its punctuation and becomes "(11) 91234".
                m_nrofone = value.PadRight(100).Substring(0, 10).Trim();
            }
        }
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
                // The apostrophe is dropped before the 10-character cut, and no upper-casing or
                // accent step is applied.
                m_nroimovel = m_nroimovel.PadRight(100).Substring(0, 10).Trim();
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
        /// Referencia
        /// </summary>
        public string dscreferencia
        {
            get { return m_dscreferencia; }
            set
            {
                if (value == null) value = string.Empty;
                // The reference pads to 250 so Substring(0, 150) never runs short; input over 150
                // characters is cut at 150 before the clean-up.
                m_dscreferencia = Auxiliares.Publicas.objSTR.SemAcento(value.ToUpper().PadRight(250).Substring(0, 150).Trim());

                m_dscreferencia = m_dscreferencia.Replace("  ", " ").Replace("  ", " ").Replace("  ", " ");
                m_dscreferencia = m_dscreferencia.Replace("'", "");
            }
        }
        /// <summary>
        /// Atualiza os Parametros com os Dados da Classe DTO para Inserir/Atualizar no Banco de Dados
        /// </summary>
        public static void ParameterReplace(ref string sSQL, DTOEntrega oENT)
        {
            // Each Parametro call returns a new string assigned back to sSQL; every field is
            // passed even when empty or, for the plain auto-properties, null, and codloja is not
            // written here.
            sSQL = sSQL.Parametro("ent_bairro", oENT.bairro);
            sSQL = sSQL.Parametro("ent_complemento", oENT.complemento);
            sSQL = sSQL.Parametro("ent_municipio", oENT.municipio);
            sSQL = sSQL.Parametro("ent_nomelogradouro", oENT.nomelogradouro);
            sSQL = sSQL.Parametro("ent_nrocelular", oENT.nrocelular);
            sSQL = sSQL.Parametro("ent_nrocep", oENT.nrocep);
            sSQL = sSQL.Parametro("ent_nroddd", oENT.nroddd);
            sSQL = sSQL.Parametro("ent_nrofone", oENT.nrofone);
            sSQL = sSQL.Parametro("ent_nroimovel", oENT.nroimovel);
            // The state goes under the unprefixed name uf, the same name
            // DTOCliente.ParameterReplace uses, unlike every other field here.
            sSQL = sSQL.Parametro("uf", oENT.uf);
            sSQL = sSQL.Parametro("ent_dscreferencia", oENT.dscreferencia);
        }
    }
}
