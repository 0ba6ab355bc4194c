using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using Tests.P020;
using Xunit;

namespace Tests.P066
{
    /// <summary>
    /// The PBM price lookup as its terminal starts it: TelriLin.exe PBM EAN in a working folder whose
    /// Dados.cfg points at the stand-in; the answer is read from telrilin.txt.
    /// </summary>
    public class TelriLinTests : IClassFixture<Banco>
    {
        readonly Banco oBanco;

        public TelriLinTests(Banco oFixture)
        {
            oBanco = oFixture;
            // Billing date 20/03/2024; 0661 sells at 20.00 with a 15% promotion and one past its end;
            // 0662 sells at 20.00 with a 5.00 stock discount still valid and the same 15% promotion.
            Pasta.Executar(oBanco.Conexao,
                "IF NOT EXISTS (SELECT 1 FROM TB_EMPRESAS WHERE COD_LOJA = '066') BEGIN " +
                "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF, IDE_CASAS_QUANTIDADE, IDE_CASAS_VALOR, DTA_FATURAMENTO) VALUES ('066', 'CENTRO', 'M', 'SP', 0, 2, @FAT) " +
                "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('7890000000661', 'DIPIRONA 500MG'), ('7890000000662', 'SORO 250ML') " +
                "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, PORCENTO_DESCONTO, VALOR_DESCONTO_1) VALUES ('7890000000661', '066', 20, 0, 0) " +
                "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, PORCENTO_DESCONTO, VALOR_DESCONTO_1, DTA_VALIDADE) VALUES ('7890000000662', '066', 20, 0, 5, @VAL) " +
                "INSERT INTO TB_PROMOCAO (COD_PROMOCAO, DSC_PROMOCAO, DTA_INIVAL, DTA_FIMVAL, STATUS_PROMOCAO, FLAG_IDENTIFICA, FLAG_ECOMMERCE) VALUES ('661', 'PBM', @INI, @VAL, 'A', 'S', 'N'), ('662', 'ENCERRADA', @INI, @FIM, 'A', 'S', 'N') " +
                "INSERT INTO TB_PROMO_PRODUTO (COD_PRODUTO, COD_PROMOCAO, NRO_DESCONTO, VLR_FINAL, STATUS_PRODUTO, QTD_COMPRE, QTD_PAGUE) VALUES " +
                "('7890000000661', '661', 15, 17, 'A', 0, 0), ('7890000000661', '662', 50, 10, 'A', 0, 0), ('7890000000662', '661', 15, 17, 'A', 0, 0) END",
                "@FAT", new DateTime(2024, 3, 20), "@INI", new DateTime(2024, 3, 1), "@FIM", new DateTime(2024, 3, 19), "@VAL", new DateTime(2024, 4, 30));
        }

        static string Rodar(Pasta oPasta, string sArgumentos)
        {
            var oInfo = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TelriLin.exe") + "\" " + sArgumentos)
            { WorkingDirectory = oPasta.Caminho, UseShellExecute = false, RedirectStandardError = true };
            oInfo.EnvironmentVariables["MONO_IOMAP"] = "all";
            oInfo.EnvironmentVariables["LANG"] = "pt_BR.ISO-8859-1";
            using (var oProcesso = Process.Start(oInfo))
            {
                string sErro = oProcesso.StandardError.ReadToEnd();
                if (!oProcesso.WaitForExit(120000)) oProcesso.Kill();
                Assert.True(File.Exists(Path.Combine(oPasta.Caminho, "telrilin.txt")), sErro);
                Assert.True(oProcesso.HasExited);
            }
            return File.ReadAllText(Path.Combine(oPasta.Caminho, "telrilin.txt"));
        }

        /// <summary>VidaLink: the EAN is mapped through the program's virtual table; the lowest valid promotion gives the price.</summary>
        [Fact]
        public void PrecoPromocionalDoEanMapeado()
        {
            using (var oPasta = new Pasta(oBanco, "066"))
            {
                File.WriteAllText(Path.Combine(oPasta.Caminho, "Apotheke.ini"), "[TABELA_VIRTUAL_V4]\r\n111=7890000000661\r\n");
                Assert.Equal("Status=0" + Environment.NewLine + "Retorno=DIPIRONA 500MG|0000002000|0000001700|", Rodar(oPasta, "V4 111"));
            }
        }

        /// <summary>FuncionalCard: a stock discount below the promotion wins; the price record goes to the file 7Shop.ini names.</summary>
        [Fact]
        public void FuncionalCardGravaOArquivoDePreco()
        {
            using (var oPasta = new Pasta(oBanco, "066"))
            {
                string sArquivo = Path.Combine(oPasta.Caminho, "precos", "LSTPP_N.TXT");
                File.WriteAllText(Path.Combine(oPasta.Caminho, "7Shop.ini"), "[Funcional Card]\r\nArquivo de Preco=" + sArquivo + "\r\n");
                Assert.Equal("Status=0" + Environment.NewLine + "Retorno=SORO 250ML|0000002000|0000001500|00000000|", Rodar(oPasta, "N 7890000000662"));
                Assert.Equal("7890000000662" + new string(' ', 115) + "000000001500000000002000", File.ReadAllText(sArquivo));
            }
        }

        /// <summary>An unknown EAN, missing arguments and an unreachable database each end in Status=1 with the reason.</summary>
        [Fact]
        public void FalhasTerminamComStatus1()
        {
            using (var oPasta = new Pasta(oBanco, "066"))
            {
                Assert.Equal("Status=1" + Environment.NewLine + "Retorno=Produto Nao Localizado", Rodar(oPasta, "E 7890000000999"));
                Assert.Equal("Status=1" + Environment.NewLine + "Retorno=Parametros Invalidos: {PBM} {EAN}", Rodar(oPasta, ""));
            }
            var oFechada = Tests.P021Banco.StandIn.PortaFechada();
            int iPorta = ((IPEndPoint)oFechada.LocalEndPoint).Port;
            using (var oPasta = new Pasta(oBanco, "066", iPorta))
            {
                string[] aLinhas = Rodar(oPasta, "V4 7890000000661").Split(new[] { Environment.NewLine }, StringSplitOptions.None);
                Assert.Equal("Status=1", aLinhas[0]);
                Assert.Contains("GenericConnect", aLinhas[1]);
            }
            oFechada.Close();
        }
    }
}
