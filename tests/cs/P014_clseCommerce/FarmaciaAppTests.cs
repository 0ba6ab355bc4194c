/*
 * Tests for FarmaciaAPP run through the worker against the shop fixture's OAuth token route and
 * partner routes. Configurar points URLToken at the fixture and sets the client secret to either
 * Token or a wrong one. PedidoOms seeds an order, and the Fapp helper fetches its own bearer token
 * to read orders and offers back. Fapp returns null on 404, so the absence of an offer can be
 * polled.
 */
using System;
using System.Net;
using System.Web.Script.Serialization;
using Auxiliares;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>
    /// FarmaciaAPP through the facade's worker: a token from its token route, its ready-for-handling
    /// orders downloaded into the sale tables and started, and the store's e-commerce promotion products
    /// sent as offers (stock and price), against the shop stand-in's FarmaciaAPP routes.
    /// </summary>
    public class FarmaciaAppTests : Canal
    {
        public FarmaciaAppTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.FarmaciaAPP)
        {
        }

        void Configurar(string sSegredo, bool bVenda, bool bEstoque)
        {
            Configurar("/fapp/partner/v1/", oAtivo =>
            {
                // URLToken is a full address of its own, separate from the partner base route
                // passed to Configurar.
                oAtivo.URLToken = "http://127.0.0.1:" + iPorta + "/fapp/oauth2/token";
                // LojaNumeroCRF carries "client_credentials", the same grant type Fapp sends.
                oAtivo.LojaNumeroCRF = "client_credentials";
                oAtivo.Scope = "partner_all";
                oAtivo.ClientId = "cliente";
                oAtivo.Chave = sSegredo;
                oAtivo.Token = "";
                oAtivo.TokenValidade = "";
                oAtivo.TokenType = "";
                oAtivo.VendedorPadrao = "22";
                oAtivo.Venda = bVenda;
                oAtivo.Estoque = bEstoque;
                // Stock and price are switched together by bEstoque.
                oAtivo.Preco = bEstoque;
            });
        }

        /// <summary>A route of the stand-in read with a token of its own, as the shop's partner would; null when it answers 404.</summary>
        string Fapp(string sRota)
        {
            using (WebClient oWeb = new WebClient())
            {
                oWeb.Headers.Add("Content-Type", "application/x-www-form-urlencoded");
                // The token request is form-encoded, with the secret sent as client_secret.
                string sToken = oWeb.UploadString("http://127.0.0.1:" + iPorta + "/fapp/oauth2/token", "grant_type=client_credentials&client_secret=" + Token);
                // Clearing the headers drops the form Content-Type before the bearer GET.
                oWeb.Headers.Clear();
                oWeb.Headers.Add("Authorization", "Bearer " + new JavaScriptSerializer().Deserialize<Resposta>(sToken).access_token);
                try
                {
                    return oWeb.DownloadString("http://127.0.0.1:" + iPorta + "/fapp/partner/v1/" + sRota);
                }
                catch (WebException ex) when ((ex.Response as HttpWebResponse)?.StatusCode == HttpStatusCode.NotFound)
                {
                    // Only 404 becomes null; any other error status is rethrown to the test.
                    return null;
                }
            }
        }

        /// <summary>
        /// JavaScriptSerializer matches the property by name, so it must be spelled access_token,
        /// as in the JSON reply.
        /// </summary>
        class Resposta
        {
            public string access_token { get; set; }
        }

        [Fact]
        public void PedidoProntoParaManuseioEntraNoBancoComOToken()
        {
            Configurar(Token, true, false);
            PedidoOms("fapp", "f601-01", "601");

            // The order must be both inserted and moved to "handling" on the shop side before the
            // wait ends.
            Executar("D", () => Ler(SqlVenda, "f601-01").Rows.Count > 0 && Fapp("oms/pvt/orders/f601-01").Contains("\"handling\""));

            ConferirVendaOms("f601-01", "601");
            Assert.Contains("\"handling\"", Fapp("oms/pvt/orders/f601-01"));
        }

        [Fact]
        public void OfertaComPrecoDePromocaoEEstoque()
        {
            Configurar(Token, false, true);
            Promocao("7891000400101", 7, 15m, 12.90m);

            // Until the offer exists, Fapp returns null and the predicate stays false.
            Executar("U", () => Fapp("offer/ean/7891000400101") != null);

            string sOferta = Fapp("offer/ean/7891000400101");
            Assert.True(sOferta != null, string.Join("\n", lMensagens));
            // The available quantity of 7, price of 12.9 and original price of 15 echo the
            // arguments given to Promocao.
            Assert.Contains("\"available\":7", sOferta);
            Assert.Contains("\"price\":12.9", sOferta);
            Assert.Contains("\"price_original\":15", sOferta);
        }

        [Fact]
        public void SegredoRecusadoNadaEBaixado()
        {
            Configurar("outro", true, false);
            PedidoOms("fapp", "f602-01", "602");

            Executar("D", () => Mensagem("Erro ao Buscar o TOKEN"));

            Assert.True(Mensagem("Erro ao Buscar o TOKEN"), string.Join("\n", lMensagens));
            Assert.Equal(0, Ler(SqlVenda, "f602-01").Rows.Count);
            // With the secret refused, the order must keep its "ready-for-handling" status, since
            // it was never started.
            Assert.Contains("\"ready-for-handling\"", Fapp("oms/pvt/orders/f602-01"));
        }
    }
}
