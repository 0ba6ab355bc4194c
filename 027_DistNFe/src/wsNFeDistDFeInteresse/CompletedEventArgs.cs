namespace DistNFe.wsNFeDistDFeInteresse {
    /// <summary>The end of an asynchronous nfeDistDFeInteresse call, as its delegate receives it.</summary>
    public partial class nfeDistDFeInteresseCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        public nfeDistDFeInteresseCompletedEventArgs(System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
        }
    }
}
