// Stand-in for a supplier's price servers, which 050 FormPre001 reaches with the supplier's settings
// (TB_ARQUIVO_FTP: host or address, user, password), for this project's tests and runs. It sells
// nothing: it hands out the price files of one folder. It listens on 127.0.0.1:
//   dotnet Fornecedor.dll <ftp port> <http port> <user> <password> <folder>
// FTP (through the FubarDev.FtpServer package): the user and password log in and download the files
//   of <folder>, passive or active.
// HTTP: POST / with the form cnpj_cpf, senha, pagina (as the price screen's web source sends it):
//   with senha = <password>, the products of <folder>/precos.json (a JSON array of objects, the
//   fields the supplier's price list carries: EAN, NOME, PF_18, PMC_18...) two per page:
//   {"data":[...],"total_paginas":N,"total_itens":T}; with another password
//   {"data":{"error_code":"401","error_message":"Senha inválida"},"total_paginas":0,"total_itens":0}.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Claims;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;
using System.Threading;
using System.Threading.Tasks;
using FubarDev.FtpServer;
using FubarDev.FtpServer.AccountManagement;
using FubarDev.FtpServer.FileSystem.DotNet;
using Microsoft.Extensions.DependencyInjection;

namespace FornecedorStandIn
{
    static class Program
    {
        static string sUsuario, sSenha, sPasta;

        class Membros : IMembershipProvider
        {
            public Task<MemberValidationResult> ValidateUserAsync(string username, string password)
            {
                if (username != sUsuario || password != sSenha)
                    return Task.FromResult(new MemberValidationResult(MemberValidationStatus.InvalidLogin));
                var oId = new ClaimsIdentity("fornecedor");
                oId.AddClaim(new Claim(ClaimTypes.Name, username));
                return Task.FromResult(new MemberValidationResult(MemberValidationStatus.AuthenticatedUser, new ClaimsPrincipal(oId)));
            }
        }

        static void Main(string[] args)
        {
            int iFtp = int.Parse(args[0]), iHttp = int.Parse(args[1]);
            sUsuario = args[2]; sSenha = args[3]; sPasta = Path.GetFullPath(args[4]);

            var oServicos = new ServiceCollection();
            oServicos.Configure<DotNetFileSystemOptions>(o => o.RootPath = sPasta);
            oServicos.Configure<FtpServerOptions>(o => { o.ServerAddress = "127.0.0.1"; o.Port = iFtp; });
            oServicos.AddFtpServer(b => b.UseDotNetFileSystem());
            oServicos.AddSingleton<IMembershipProvider, Membros>();
            using var oProvedor = oServicos.BuildServiceProvider();
            var oFtp = oProvedor.GetRequiredService<IFtpServerHost>();
            oFtp.StartAsync(CancellationToken.None).Wait();

            var oHttp = new HttpListener();
            oHttp.Prefixes.Add("http://127.0.0.1:" + iHttp + "/");
            oHttp.Start();
            Console.WriteLine("listening on 127.0.0.1:" + iFtp + " (ftp), 127.0.0.1:" + iHttp + " (http)");
            while (true)
            {
                var oContexto = oHttp.GetContext();
                string sResposta;
                try { sResposta = Responde(new StreamReader(oContexto.Request.InputStream).ReadToEnd()); }
                catch (Exception ex) { sResposta = "<HTML>" + WebUtility.HtmlEncode(ex.Message) + "</HTML>"; oContexto.Response.StatusCode = 500; }
                byte[] aDados = Encoding.UTF8.GetBytes(sResposta);
                oContexto.Response.ContentType = "application/json; charset=utf-8";
                oContexto.Response.OutputStream.Write(aDados, 0, aDados.Length);
                oContexto.Response.Close();
            }
        }

        static string Responde(string sForm)
        {
            var oCampos = sForm.Split('&').Select(s => s.Split('=', 2)).ToDictionary(a => WebUtility.UrlDecode(a[0]), a => a.Length > 1 ? WebUtility.UrlDecode(a[1]) : "");
            var oResposta = new JsonObject();
            if (!oCampos.TryGetValue("senha", out string sDada) || sDada != sSenha)
            {
                oResposta["data"] = new JsonObject { ["error_code"] = "401", ["error_message"] = "Senha inválida" };
                oResposta["total_paginas"] = 0;
                oResposta["total_itens"] = 0;
                return oResposta.ToJsonString();
            }
            var aProdutos = JsonNode.Parse(File.ReadAllText(Path.Combine(sPasta, "precos.json"))).AsArray();
            int iPagina = Math.Max(1, int.Parse(oCampos.GetValueOrDefault("pagina", "1")));
            oResposta["data"] = new JsonArray(aProdutos.Skip((iPagina - 1) * 2).Take(2).Select(p => p.DeepClone()).ToArray());
            oResposta["total_paginas"] = (aProdutos.Count + 1) / 2;
            oResposta["total_itens"] = aProdutos.Count;
            return oResposta.ToJsonString();
        }
    }
}
