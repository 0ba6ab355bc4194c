namespace DistNFe.wsConsultaTributos {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void MetodoConsultaNCMXMLCompletedEventHandler(object sender, MetodoConsultaNCMXMLCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void MetodoConsultaProdutoCompletedEventHandler(object sender, MetodoConsultaProdutoCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void MetodoConsultaProdutoXMLCompletedEventHandler(object sender, MetodoConsultaProdutoXMLCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    public delegate void EnviaRecebeDadosCompletedEventHandler(object sender, EnviaRecebeDadosCompletedEventArgs e);
}
