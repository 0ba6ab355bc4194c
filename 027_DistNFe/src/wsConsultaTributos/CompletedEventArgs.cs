namespace DistNFe.wsConsultaTributos {
    /// <summary>The end of an asynchronous MetodoConsultaNCMXML call, as its delegate receives it.</summary>
    public partial class MetodoConsultaNCMXMLCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        public MetodoConsultaNCMXMLCompletedEventArgs(System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
        }
    }

    /// <summary>The end of an asynchronous MetodoConsultaProduto call, as its delegate receives it.</summary>
    public partial class MetodoConsultaProdutoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        public MetodoConsultaProdutoCompletedEventArgs(System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
        }
    }

    /// <summary>The end of an asynchronous MetodoConsultaProdutoXML call, as its delegate receives it.</summary>
    public partial class MetodoConsultaProdutoXMLCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        public MetodoConsultaProdutoXMLCompletedEventArgs(System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
        }
    }

    /// <summary>The end of an asynchronous EnviaRecebeDados call, as its delegate receives it.</summary>
    public partial class EnviaRecebeDadosCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        public EnviaRecebeDadosCompletedEventArgs(System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
        }
    }
}
