/*
 * Holds the result of a postal-code lookup. The Bairro, Complemento, Localidade and Logradouro
 * setters normalize their input: null becomes empty, the text is uppercased, cut to 25 characters
 * and trimmed, then passed through clsPublicas.SemAcento. Their getters return empty rather than
 * null.
 */
using System;

namespace clsCorreios.Classes
{
    public class clsRetornoConsulta
    {
        public class clsCEP
        {
            public int Codigo = -1;

            public string CEP = "";

            private string _Bairro;

            /// <summary>Bairro de destino do CEP.</summary>
            public string Bairro
            {
                // This returns an empty string, not null, even before any value is set.
                get { return _Bairro != null ? _Bairro : ""; }
                set
                {
                    // Padding to 100 first means Substring(0, 25) cannot throw on short input. For
                    // example, "Vila São José" becomes "VILA SÃO JOSÉ", is padded, cut and trimmed
                    // back, and ends as "VILA SAO JOSE". Longer text keeps only its first 25
                    // characters.
                    _Bairro = (value != null ? value : "").ToUpper().PadRight(100, Convert.ToChar(" ")).Substring(0, 25).Trim();

                    _Bairro = clsPublicas.SemAcento(_Bairro);

                }
            }

            private string _Complemento;

            /// <summary>Complemento de destino do CEP.</summary>
            public string Complemento
            {
                get { return _Complemento != null ? _Complemento : ""; }
                set
                {
                    // The cut happens before accents are removed, which is fine because SemAcento
                    // keeps the length.
                    _Complemento = (value != null ? value : "").ToUpper().PadRight(100, Convert.ToChar(" ")).Substring(0, 25).Trim();

                    _Complemento = clsPublicas.SemAcento(_Complemento);
                }
            }
            /// <summary>GIA.</summary>
            public string GIA = "";

            private string _Localidade;

            /// <summary>Localidade do CEP.</summary>
            public string Localidade
            {
                get { return _Localidade != null ? _Localidade : ""; }
                set
                {
                    _Localidade = (value != null ? value : "").ToUpper().PadRight(100, Convert.ToChar(" ")).Substring(0, 25).Trim();

                    _Localidade = clsPublicas.SemAcento(_Localidade);

                }
            }

            private string _Logradouro;

            /// <summary>Logradouro de destino do CEP.</summary>
            public string Logradouro
            {
                get { return _Logradouro != null ? _Logradouro : ""; }
                set
                {
                    _Logradouro = (value != null ? value : "").ToUpper().PadRight(100, Convert.ToChar(" ")).Substring(0, 25).Trim();

                    _Logradouro = clsPublicas.SemAcento(_Logradouro);

                }
            }

            private string _UF;

            /// <summary>UF do CEP.</summary>
            public string UF
            {
                get { return _UF != null ? _UF : ""; }
                // Unlike the other address fields, UF is stored as given, with no uppercasing,
                // truncation or accent removal.
                set { _UF = (value != null ? value : ""); }
            }

            /// <summary>Unidade(s) de tratamento do CEP.</summary>
            public object[] Unidade = null;

            /// <summary>IBGE do CEP.</summary>
            public string IBGE = "";
        }
    }
}
