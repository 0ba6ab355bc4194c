/*
 * Request-body classes for an account-registration POST, nested as a tree: CadastrarContas is the
 * root and holds a Client (with its tax identifier and mobile phone), a billing address and, for
 * corporate clients, Additionaldetailscorporate with an array of Representative entries. The
 * classes hold only auto-properties, with no validation or defaults, so callers build the whole
 * tree before serializing it. Properties carry no renaming attributes, so a default serializer
 * writes each name exactly as spelled, lower-case first letters and Portuguese address fields
 * included.
 */
namespace clsTEF.Class.PIX_Matera.JSON
{
    class clsPOSTCadastrarContas
    {
        public class CadastrarContas
        {
            /// <summary>
            /// https://docs.matera.com/apiReference#section-accounting
            /// Identificador externo único. Apenas letras, números, hífen e underline. (len 18)
            /// </summary>
            public string externalIdentifier { get; set; }
            /// <summary>
            /// Left null unless set; the client's name, tax identifier, phone and email all sit
            /// under this one object.
            /// </summary>
            public Client client { get; set; }
            /// <summary>
            /// Same eight address fields as Mailaddress, but a separate type, so an address cannot
            /// be passed between the two without copying field by field.
            /// </summary>
            public Billingaddress billingAddress { get; set; }
            /// <summary>
            /// Tipo do Cliente (PF ou PJ)
            /// https://docs.matera.com/apiReference#clientType
            /// </summary>
            public string clientType { get; set; }
            /// <summary>
            /// Tipo da conta: https://docs.matera.com/apiReference#accountType
            /// </summary>
            public string accountType { get; set; }
            /// <summary>
            /// Detalhes adicionais específicos de uma conta de Pessoa Jurídica (Apenas para contatos do tipo PJ)
            /// </summary>
            public Additionaldetailscorporate additionalDetailsCorporate { get; set; }
        }

        public class Client
        {
            public string name { get; set; }
            public Taxidentifier taxIdentifier { get; set; }
            public Mobilephone mobilePhone { get; set; }
            public string email { get; set; }


        }

        public class Taxidentifier
        {
            public string taxId { get; set; }
            public string country { get; set; }
        }

        public class Mobilephone
        {
            public string country { get; set; }
            public string phoneNumber { get; set; }
        }

        public class Billingaddress
        {
            public string logradouro { get; set; }
            public string numero { get; set; }
            public string complemento { get; set; }
            public string bairro { get; set; }
            public string cidade { get; set; }
            public string estado { get; set; }
            public string cep { get; set; }
            public string pais { get; set; }
        }

        /// <summary>
        /// Apenas para cadastro de PJ
        /// </summary>
        public class Additionaldetailscorporate
        {
            public string establishmentDate { get; set; }
            public string companyName { get; set; }
            /// <summary>
            /// Both codes are int, not nullable, so an unset value is 0 rather than absent, and a
            /// serializer that writes defaults will send 0.
            /// </summary>
            public int businessLine { get; set; }
            public int establishmentForm { get; set; }
            /// <summary>
            /// Stays null until assigned; an empty array and null are different values here and may
            /// serialize differently.
            /// </summary>
            public Representative[] representatives { get; set; }
        }

        public class Representative
        {
            public string name { get; set; }
            public string mother { get; set; }
            public string birthDate { get; set; }
            /// <summary>
            /// Taxidentifier1 and Mobilephone1 have the same properties as Taxidentifier and
            /// Mobilephone but are distinct types, so a client's values must be copied, not
            /// assigned, into a representative.
            /// </summary>
            public Taxidentifier1 taxIdentifier { get; set; }
            public Mobilephone1 mobilePhone { get; set; }
            public string email { get; set; }
            public Mailaddress mailAddress { get; set; }
        }

        public class Taxidentifier1
        {
            public string taxId { get; set; }
            public string country { get; set; }
        }

        public class Mobilephone1
        {
            public string country { get; set; }
            public string phoneNumber { get; set; }
        }

        public class Mailaddress
        {
            public string logradouro { get; set; }
            public string numero { get; set; }
            public string complemento { get; set; }
            public string bairro { get; set; }
            public string cidade { get; set; }
            public string estado { get; set; }
            public string cep { get; set; }
            public string pais { get; set; }
        }
    }

}
