// Stand-in for the Calrelia tax-data service that 053 ClassFiscal.CalreliaXml (and 060 ClassRemota)
// call through the ConsultaProdutosSoap proxy, for this project's tests and runs. It is no tax
// database: it answers from the file it is started with, which lists the customers (CNPJ) it
// serves and the products it knows, each by its EAN with its tax data:
//   <Calrelia>
//     <Cliente CNPJ="11222333000181"/>
//     <Produto EAN="7891234567895" NCM="30049099" CEST="1300100" CST="060" simbPDV="F" pICMSPDV="0"
//              pICMSST="18" pMVAST="33.5" pIPI="0" CSTPISCOFINSEntrada="50" CSTPISCOFINSSaida="01" .../>
//   </Calrelia>
// Every attribute of a product other than EAN is handed back as it stands, as an element of the
// product's answer. It listens on 127.0.0.1; the program's configuration endpoint for the contract
// Calrelia.ConsultaProdutosSoap (basicHttpBinding) points at http://127.0.0.1:<port>/.
//   dotnet Calrelia.dll [port] [data file]      (default 8795 and calrelia.xml beside the program)
// MetodoConsultaProdutoXML takes the EnvioDados document (Cabecalho with the CNPJ, a Produto per
// item, each by EAN) and answers RetornoDados: the Cabecalho and, for each product it knows, the
// Produto with its ID, EAN and tax data. A CNPJ it does not serve is answered "CNPJ não cadastrado",
// a request for products it knows none of "Erro: produto não encontrado". Any other operation gets
// a SOAP fault.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace CalreliaStandIn
{
    static class Program
    {
        static XElement Dados;

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8795;
            Dados = XElement.Load(args.Length > 1 ? args[1] : Path.Combine(AppContext.BaseDirectory, "calrelia.xml"));
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Calrelia stand-in listening on 127.0.0.1:" + port);
            XNamespace s = "http://schemas.xmlsoap.org/soap/envelope/";
            XNamespace t = "http://tempuri.org/";
            while (true)
            {
                var ctx = listener.GetContext();
                int codigo = 200;
                XElement conteudo;
                try
                {
                    string texto;
                    using (var leitor = new StreamReader(ctx.Request.InputStream, Encoding.UTF8)) texto = leitor.ReadToEnd();
                    XElement operacao = XDocument.Parse(texto).Descendants(s + "Body").Elements().First();
                    if (operacao.Name != t + "MetodoConsultaProdutoXML") throw new InvalidOperationException("Operação não disponível: " + operacao.Name.LocalName);
                    string resultado = Consultar(XElement.Parse((string)operacao.Element(t + "xml") ?? ""));
                    conteudo = new XElement(t + "MetodoConsultaProdutoXMLResponse", new XElement(t + "MetodoConsultaProdutoXMLResult", resultado));
                }
                catch (Exception ex)
                {
                    codigo = 500;
                    conteudo = new XElement(s + "Fault", new XElement("faultcode", "soap:Server"), new XElement("faultstring", ex.Message));
                }
                byte[] dados = Encoding.UTF8.GetBytes(new XElement(s + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", s.NamespaceName),
                                                                   new XElement(s + "Body", conteudo)).ToString(SaveOptions.DisableFormatting));
                ctx.Response.StatusCode = codigo;
                ctx.Response.KeepAlive = false;
                ctx.Response.ContentType = "text/xml; charset=utf-8";
                ctx.Response.ContentLength64 = dados.Length;
                ctx.Response.OutputStream.Write(dados, 0, dados.Length);
                ctx.Response.Close();
            }
        }

        // The RetornoDados document for an EnvioDados request, or the service's refusal text.
        static string Consultar(XElement envio)
        {
            XElement cabecalho = envio.Element("Cabecalho");
            string cnpj = ((string)cabecalho?.Element("CNPJ") ?? "").Trim();
            if (!Dados.Elements("Cliente").Any(c => (string)c.Attribute("CNPJ") == cnpj)) return "CNPJ não cadastrado: " + cnpj;
            var produtos = envio.Elements("Produto")
                .Select(p => (Pedido: p, Dado: Dados.Elements("Produto").FirstOrDefault(d => (string)d.Attribute("EAN") == ((string)p.Element("EAN") ?? "").Trim())))
                .Where(p => p.Dado != null)
                .Select(p => new XElement("Produto", new XElement("ID", (string)p.Pedido.Element("ID")), new XElement("EAN", (string)p.Dado.Attribute("EAN")),
                                          p.Dado.Attributes().Where(a => a.Name != "EAN").Select(a => new XElement(a.Name.LocalName, a.Value))))
                .ToList();
            if (produtos.Count == 0) return "Erro: produto não encontrado";
            return new XElement("RetornoDados", new XElement(cabecalho), produtos).ToString();
        }
    }
}
