namespace clsTEF.Class
{
    /// <summary>
    /// Container for the shapes returned by HTTP calls; only the nested Rootobject carries data.
    /// </summary>
    public class RetornoHTTP
    {
        public class Rootobject
        {
            /// <summary>
            /// Retorno caso True = 1 | false = 0 | API = Retorno da API
            /// </summary>
            public int RetornoCodigo { get; set; }
            /// <summary>
            /// Razão do sucesso ou erro
            /// </summary>
            public string RetornoMensagem { get; set; }
            /// <summary>
            /// Raw reply body from the API, kept unparsed so callers can deserialize it into their
            /// own shape.
            /// </summary>
            public string APIRestResult { get; set; }
        }
    }
}
