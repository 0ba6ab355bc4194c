namespace DistNFe.wsCTeDistribuicaoDFe {
    /// <summary>The end of an asynchronous cteDistDFeInteresse call, as its delegate receives it.</summary>
    public partial class cteDistDFeInteresseCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        public cteDistDFeInteresseCompletedEventArgs(System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
        }
    }
}
