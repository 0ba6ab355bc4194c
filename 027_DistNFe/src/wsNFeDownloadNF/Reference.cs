namespace DistNFe.wsNFeDownloadNF {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")]
    public delegate void nfeDownloadNFCompletedEventHandler(object sender, nfeDownloadNFCompletedEventArgs e);
}
