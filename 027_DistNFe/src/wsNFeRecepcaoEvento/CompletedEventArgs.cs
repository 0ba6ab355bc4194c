namespace DistNFe.wsNFeRecepcaoEvento {
    /// <summary>The end of an asynchronous nfeRecepcaoEvento call, as its delegate receives it.</summary>
    public partial class nfeRecepcaoEventoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        public nfeRecepcaoEventoCompletedEventArgs(System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
        }
    }
}
