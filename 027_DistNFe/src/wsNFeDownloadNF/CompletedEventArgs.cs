namespace DistNFe.wsNFeDownloadNF {
    /// <summary>The end of an asynchronous nfeDownloadNF call, as its delegate receives it.</summary>
    public partial class nfeDownloadNFCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        public nfeDownloadNFCompletedEventArgs(System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
        }
    }
}
