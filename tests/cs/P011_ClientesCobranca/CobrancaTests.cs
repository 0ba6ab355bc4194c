/*
 * Drives the collection screens end to end by pressing keys and answering message boxes, against a
 * database seeded for each test, then checks the files and table flags the screens leave behind.
 * The constructor seeds customer C11 with titles 1101 and 1102 in store 011 and title 1103 in
 * store 012. It also points the working folder at a fresh Pasta, switches the culture to pt-BR and
 * replaces the shared company row and connection; Dispose restores all of these. Each test adds a
 * bank account through Conta, then chains step arrays (Titulos, Gerar, Sair and its own) into
 * Cobranca. Cobranca opens FormEscolha and presses F2 first. A step returns false while its form
 * is not ready yet, for example while a grid or combo is still empty.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Clientes_Cobranca;
using Conexao;
using Tests.P020;
using Tests.P066;
using Tests.P073;
using Xunit;

namespace Tests.P011
{
    /// <summary>
    /// Collection as 060 Cliente → Cobrança opens it (FormEscolha with the calling screen as _oTela):
    /// F2 opens FormGerar, which lists the store's open titles and writes the bank's remittance file
    /// (clsCobranca.GerarRemessa) under REMESSA in the working folder, marking the titles as sent.
    /// </summary>
    public class CobrancaTests : IClassFixture<Banco>, IDisposable
    {
        readonly Banco oBanco;
        readonly Pasta oPasta;
        /// <summary>
        /// Field initializers run before the constructor body, so these capture the folder, culture
        /// and company row before the constructor changes them, and Dispose can put them back.
        /// </summary>
        readonly string sAnterior = Directory.GetCurrentDirectory();
        readonly CultureInfo oCultura = Thread.CurrentThread.CurrentCulture;
        readonly DataRow drEmpresa = Auxiliares.Publicas.drEmpresa;

        public CobrancaTests(Banco oFixture)
        {
            oBanco = oFixture;
            // Two open receivable titles of one customer in store 011, a third of another store.
            Pasta.Executar(oBanco.Conexao,
                "DELETE FROM TB_BANCO DELETE FROM TB_DADOS_BANCO DELETE FROM TB_CONFIGURACAO WHERE COD_LOJA = '011' " +
                "DELETE FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO IN ('C11', 'C12') DELETE FROM TB_CLIENTE WHERE COD_CLIENTE IN ('C11', 'C12') " +
                "INSERT INTO TB_CLIENTE (COD_CLIENTE, RAZAO_SOCIAL, NOME_FANTASIA, CNPJ_CPF, NOME_LOGRADOURO, NRO_IMOVEL, BAIRRO, NRO_CEP, MUNICIPIO, UF, JUROS_DIA, DTA_INCLUSAO, COD_TIPO_CLIENTE, STATUS_CLIENTE, SENHA, FLAG_GERA_COD_DEPENDENTE) " +
                "VALUES ('C11', 'MARIA DA SILVA', 'MARIA', '12345678909', 'RUA DAS FLORES', '45', 'CENTRO', '01310100', 'SAO PAULO', 'SP', 0, '20240101', 1, 'A', '', 'N') " +
                "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, COD_LOJA, COD_RELACIONADO, FLG_TITULO_FINANCEIRO, STS_TITULO_FINANCEIRO, COD_ESTADO_TITULO, FLG_CTA, " +
                "DTA_TITULO_FINANCEIRO, DTA_VENCIMENTO, VLR_TITULO, VLR_PAGAMENTO, VLR_JUROS, VLR_DESCONTO, NRO_PARCELA_ATUAL) VALUES " +
                "('1101', '011', 'C11', 'C', 'A', 'T', 'R', '20240301', '20240410', 150.5, 0, 0, 0, 1), " +
                "('1102', '011', 'C11', 'C', 'A', 'T', 'R', '20240302', '20240510', 80, 0, 0, 0, 2), " +
                "('1103', '012', 'C11', 'C', 'A', 'T', 'R', '20240302', '20240510', 99, 0, 0, 0, 1)");
            // The REMESSA and BOLETO outputs land under this folder's Caminho, which the tests
            // read back; Dispose disposes it.
            oPasta = new Pasta(oBanco, "011");
            // The screens write their output relative to the current directory, so it must be the
            // Pasta folder before any screen opens.
            Directory.SetCurrentDirectory(oPasta.Caminho);
            // pt-BR makes "01/01/2024" parse day first and "10,00" read as ten with a comma
            // decimal, as the steps type them.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");
            // A shared static connection that the screens use; Dispose resets it to null so no
            // later test inherits it.
            GenericCommand.GenericConnection = oBanco.Conexao;
            // Store 011 limits the listed titles to 1101 and 1102; title 1103 of store 012 must
            // stay unsent.
            Almevik.ProPublicas.sCodLoja = "011";
            var dt = new DataTable();
            foreach (string sColuna in new[] { "NRO_CNPJ", "DSC_RAZAO_SOCIAL", "DSC_FANTASIA", "UF", "NRO_CEP", "DSC_ENDERECO", "NRO_IMOVEL", "DSC_BAIRRO",
                                               "DSC_MUNICIPIO", "DSC_COMPLEMENTO", "DSC_EMAIL", "PWD_EMAIL", "SMTP_EMAIL" }) dt.Columns.Add(sColuna);
            // The only typed column; its date 20/03/2024 is the billing date that gives 0320 in
            // the file names R001032001.REM and IT010320.REM, and 200324 in the 400-column
            // records.
            dt.Columns.Add("DTA_FATURAMENTO", typeof(DateTime));
            // The row is created by a throwaway DataTable and replaces the static company row
            // until Dispose restores the saved one.
            Auxiliares.Publicas.drEmpresa = dt.Rows.Add("11222333000181", "FARMACIA CENTRO LTDA", "FARMACIA CENTRO", "SP", "01001000", "PRACA DA SE", "1", "SE",
                                                        "SAO PAULO", "", "", "", "", new DateTime(2024, 3, 20));
        }

        public void Dispose()
        {
            // The working directory moves back first, so the Pasta folder is no longer current
            // when it is disposed.
            Directory.SetCurrentDirectory(sAnterior);
            Thread.CurrentThread.CurrentCulture = oCultura;
            Auxiliares.Publicas.drEmpresa = drEmpresa;
            GenericCommand.GenericConnection = null;
            oPasta.Dispose();
        }

        /// <summary>The bank sBanco with one account of store 011: agency 1234-5, account 98765-0, wallet 17.</summary>
        void Conta(string sBanco, string sNome)
        {
            // The constructor deletes every TB_BANCO and TB_DADOS_BANCO row, so each test starts
            // with no account and calls this at most once. Bank 001, wallet 17, agency 1234 and
            // account 98765 later give the settings section COBRANCA_001_17_1234_98765.
            Pasta.Executar(oBanco.Conexao,
                "INSERT INTO TB_BANCO (COD_BANCO, DSC_BANCO, FLG_TIPO, STS_BANCO, NRO_DIAS) VALUES (@B, @N, 'B', 'A', 0) " +
                "INSERT INTO TB_DADOS_BANCO (IDE_DADOS_BANCO, COD_LOJA, COD_BANCO, NRO_AGENCIA, DIG_AGENCIA, NRO_CONTA, DIG_CONTA, NRO_CARTEIRA, STS_DADOS, FLG_TIPO) " +
                "VALUES ('1', '011', @B, '1234', '5', '98765', '0', '17', 'A', 'B')", "@B", sBanco, "@N", sNome);
        }

        /// <summary>Collection opened from its menu; F2 (generate) leads to the steps given.</summary>
        static void Cobranca(params Func<Form, bool>[] aPassos)
        {
            // _oTela gets a bare Form as the calling screen the menu would pass.
            var oEscolha = new FormEscolha { _oTela = new Form() };
            // The F2 step goes first, then the caller's steps in the order given.
            Passos.Executar(() => oEscolha.ShowDialog(),
                new[] { Passos.Em<FormEscolha>(f => { Passos.Tecla(f, Keys.F2); return true; }) }.Concat(aPassos).ToArray());
        }

        /// <summary>
        /// FormGerar once its accounts are loaded: the titles from sDe on, of every customer or of the
        /// one whose name starts with sCliente (picked in the search), Enter on each field as the user does.
        /// </summary>
        static Func<Form, bool>[] Titulos(string sDe, string sCliente = "") => new[]
        {
            Passos.Em<FormGerar>(f =>
            {
                // An empty account combo means FormGerar has not finished loading, so the step
                // reports it is not ready.
                if (Passos.Controle<ComboBox>(f, "comboBoxBancoConta").Items.Count == 0) return false;
                // An empty text makes Enter ask whether to list every open title. Any text opens
                // the FormClienteGrid search instead, which is why the next step depends on
                // sCliente.
                Passos.Controle<Control>(f, "tb_cliente").Text = sCliente;
                Passos.Controle<Control>(f, "tb_cliente").Focus();
                Passos.Tecla(f, Keys.Enter);
                return true;
            }),
            sCliente == "" ? Passos.Responde("Consultar TODOS os Títulos em Aberto ?", "Yes") : Passos.Em<FormClienteGrid>(f =>
            {
                // The search must find exactly one customer; "MARIA" matches only C11, not C12.
                var oGrade = Passos.Controle<DataGridView>(f, "dtg_Cliente");
                if (oGrade.Rows.Count == 0) return false;
                Assert.Equal(1, oGrade.Rows.Count);
                Passos.Tecla(f, Keys.Enter);
                return true;
            }),
            Passos.Em<FormGerar>(f =>
            {
                // A dd/MM/yyyy start date; the end date keeps whatever the form filled in, and
                // Enter leaving tEditDataAte loads the grid.
                Passos.Controle<Control>(f, "tEditDataDe").Text = sDe;
                Passos.Controle<Control>(f, "tEditDataAte").Focus();
                Passos.Tecla(f, Keys.Enter);
                return true;
            })
        };

        /// <summary>F12 on the loaded grid, the remittance confirmed, and its notice, whose file path goes to arquivo.</summary>
        static Func<Form, bool>[] Gerar(Action<string> arquivo) => new[]
        {
            Passos.Em<FormGerar>(f =>
            {
                // F12 is pressed only once the grid has loaded titles.
                if (Passos.Controle<DataGridView>(f, "dtGrid").Rows.Count == 0) return false;
                Passos.Tecla(f, Keys.F12);
                return true;
            }),
            f => Passos.Mensagem(f)?.StartsWith("Gerar Remessa para:") == true && Clica(f, "Yes"),
            f =>
            {
                string sTexto = Passos.Mensagem(f);
                // No message box yet, so the step waits.
                if (sTexto == null) return false;
                Assert.True(sTexto.StartsWith("Arquivo Gerado com Sucesso !\n"), sTexto);
                // The second line of the notice is the relative path, for example
                // REMESSA\R001032001.REM, which the tests compare with Path.Combine.
                arquivo(sTexto.Split('\n')[1]);
                return Clica(f, "OK");
            }
        };

        static Func<Form, bool>[] Sair() => new[]
        {
            Passos.Em<FormGerar>(f =>
            {
                // Leaving also waits for a loaded grid, then F9 and the abandon confirmation close
                // FormGerar.
                if (Passos.Controle<DataGridView>(f, "dtGrid").Rows.Count == 0) return false;
                Passos.Tecla(f, Keys.F9);
                return true;
            }),
            Passos.Responde("Confirma Abandono ?", "Yes")
        };

        static bool Clica(Form f, string sBotao)
        {
            // Accelerator ampersands are removed before comparing, so "&Yes" matches "Yes"; First
            // throws when no button has that text.
            f.Controls.OfType<Button>().First(b => b.Text.Replace("&", "") == sBotao).PerformClick();
            return true;
        }

        /// <summary>
        /// ISNULL turns a never-sent title into "" instead of DBNull; only the first matching row
        /// is read, and Rows[0] throws when the filter matches nothing.
        /// </summary>
        string Remessa(string sFiltro) => (string)Executar("SELECT ISNULL(FLG_REMESSA, '') FROM TB_TITULO_FINANCEIRO WHERE " + sFiltro).Rows[0][0];

        /// <summary>
        /// Runs the literal SQL on the fixture's connection and loads the whole result; callers
        /// build their filters from constants.
        /// </summary>
        DataTable Executar(string sSql)
        {
            var dt = new DataTable();
            using (var oCmd = new System.Data.SqlClient.SqlCommand(sSql, oBanco.Conexao))
            using (var oLeitor = oCmd.ExecuteReader()) dt.Load(oLeitor);
            return dt;
        }

        [Fact]
        public void RemessaCnab240DoBancoDoBrasil()
        {
            // Bank 001 takes the 240-column layout asserted below.
            Conta("001", "BANCO DO BRASIL");
            // An accented address takes one byte a letter, as the bank's fixed columns count them.
            Pasta.Executar(oBanco.Conexao, "UPDATE TB_CLIENTE SET NOME_LOGRADOURO = 'PRAÇA DAS FLORES' WHERE COD_CLIENTE = 'C11'");
            string sArquivo = null;
            // F4 first: the account's agreement number, saved by F12 in its settings.
            var aConvenio = new[]
            {
                Passos.Em<FormGerar>(f =>
                {
                    // F4 opens the account's settings (FormCadBanco) before any title is listed.
                    if (Passos.Controle<ComboBox>(f, "comboBoxBancoConta").Items.Count == 0) return false;
                    Passos.Tecla(f, Keys.F4);
                    return true;
                }),
                Passos.Em<FormCadBanco>(f =>
                {
                    Passos.Controle<TextBox>(f, "sConvenio").Text = "7654321";
                    Passos.Tecla(f, Keys.F12);
                    return true;
                })
            };
            // Order matters: the agreement must be saved before generation, because it is written
            // into the header and the P segments.
            Cobranca(aConvenio.Concat(Titulos("01/01/2024")).Concat(Gerar(s => sArquivo = s)).Concat(Sair()).ToArray());
            Assert.Equal("7654321", Executar("SELECT DSC_VALOR FROM TB_CONFIGURACAO WHERE COD_LOJA = '011' AND DSC_SECAO = 'COBRANCA_001_17_1234_98765' AND DSC_CHAVE = 'CONVENIO'").Rows[0][0]);

            // Sequence 1, billing date 20/03: R + bank + MMDD + sequence.
            Assert.Equal(Path.Combine("REMESSA", "R001032001.REM"), sArquivo);
            // ISO-8859-1 keeps Ç as one character, so the 240-column check counts bytes. Ten
            // elements from Split('\n') means the file has no trailing newline, and 240-character
            // lines mean no carriage returns either.
            string[] aLinhas = File.ReadAllText(Path.Combine(oPasta.Caminho, "REMESSA", "R001032001.REM"), System.Text.Encoding.GetEncoding("ISO-8859-1")).Split('\n');
            // File header, lot header, P/Q/R per title, lot trailer, file trailer: 240 columns each.
            Assert.Equal(10, aLinhas.Length);
            Assert.All(aLinhas, s => Assert.Equal(240, s.Length));
            // Bank 001, lot 0000 and record type 0.
            Assert.Equal("00100000", aLinhas[0].Substring(0, 8));
            // Inscription type 2 and the company CNPJ, then agreement 7654321 padded with zeros to
            // nine digits.
            Assert.Equal("211222333000181" + "007654321", aLinhas[0].Substring(17, 24));
            // Agency 01234 and digit 5, account 000000098765 and digit 0.
            Assert.Equal("01234" + "5" + "000000098765" + "0", aLinhas[0].Substring(52, 19));
            Assert.Equal("FARMACIA CENTRO LTDA", aLinhas[0].Substring(72, 30).Trim());
            // File sequence 000001, matching the 01 that ends the file name.
            Assert.Equal("000001", aLinhas[0].Substring(157, 6));
            // Bank 001, lot 0001, record type 1 and operation R at column 8; column 7 is not
            // checked.
            Assert.Equal("0010001R", aLinhas[1].Substring(0, 7) + aLinhas[1].Substring(8, 1));
            string sP = aLinhas[2];
            // Detail record type 3, record number 00001 in the lot and segment P.
            Assert.Equal("0010001300001P", sP.Substring(0, 14));
            // The agreement followed by title 1101 padded to ten digits.
            Assert.Equal("7654321" + "0000001101", sP.Substring(37, 17));
            Assert.Equal("1101", sP.Substring(62, 15).Trim());
            // Due date 10/04/2024 as DDMMYYYY.
            Assert.Equal("10042024", sP.Substring(77, 8));
            // 150.5 in cents is 15050, padded to 15 digits.
            Assert.Equal("000000000015050", sP.Substring(85, 15));
            string sQ = aLinhas[3];
            Assert.Equal("Q", sQ.Substring(13, 1));
            // Type 1 for a CPF, then the 11-digit CPF padded to 15.
            Assert.Equal("1" + "000012345678909", sQ.Substring(17, 16));
            Assert.Equal("MARIA DA SILVA", sQ.Substring(33, 40).Trim());
            // Street and number joined by a comma with no space; the accented street from the
            // UPDATE fits its character count.
            Assert.Equal("PRAÇA DAS FLORES,45", sQ.Substring(73, 40).Trim());
            // CEP, city padded to 15 columns, then UF.
            Assert.Equal("01310100SAO PAULO      SP", sQ.Substring(128, 25));
            Assert.Equal("R", aLinhas[4].Substring(13, 1));
            Assert.Equal("000000000008000", aLinhas[5].Substring(85, 15));
            // Lot trailer: bank 001, lot 0001, type 5.
            Assert.Equal("00100015", aLinhas[8].Substring(0, 8));
            // File trailer: lot 9999, type 9.
            Assert.Equal("00199999", aLinhas[9].Substring(0, 8));
            Assert.Equal("E", Remessa("NRO_TITULO_FINANCEIRO = '1101'"));
            Assert.Equal("E", Remessa("NRO_TITULO_FINANCEIRO = '1102'"));
            // Title 1103 belongs to store 012, so it was neither listed nor flagged.
            Assert.Equal("", Remessa("NRO_TITULO_FINANCEIRO = '1103'"));
        }

        [Fact]
        public void RemessaCnab400DoItau()
        {
            // Bank 341 takes the 400-column layout.
            Conta("341", "ITAU");
            // Another customer's title, left out by the search for MARIA.
            Pasta.Executar(oBanco.Conexao,
                "INSERT INTO TB_CLIENTE (COD_CLIENTE, RAZAO_SOCIAL, NOME_FANTASIA, CNPJ_CPF, DTA_INCLUSAO, COD_TIPO_CLIENTE, STATUS_CLIENTE, SENHA, FLAG_GERA_COD_DEPENDENTE) " +
                "VALUES ('C12', 'JOSE PEREIRA', 'JOSE', '98765432100', '20240101', 1, 'A', '', 'N') " +
                "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, COD_LOJA, COD_RELACIONADO, FLG_TITULO_FINANCEIRO, STS_TITULO_FINANCEIRO, COD_ESTADO_TITULO, FLG_CTA, " +
                "DTA_TITULO_FINANCEIRO, DTA_VENCIMENTO, VLR_TITULO, VLR_PAGAMENTO, VLR_JUROS, VLR_DESCONTO, NRO_PARCELA_ATUAL) VALUES " +
                "('1201', '011', 'C12', 'C', 'A', 'T', 'R', '20240301', '20240410', 10, 0, 0, 0, 1)");
            string sArquivo = null;
            // The search for "MARIA" picks C11 only, leaving C12's title 1201 out of the grid.
            Cobranca(Titulos("01/01/2024", "MARIA").Concat(Gerar(s => sArquivo = s)).Concat(Sair()).ToArray());

            // IT + sequence + MMDD of the billing date.
            Assert.Equal(Path.Combine("REMESSA", "IT010320.REM"), sArquivo);
            // Read with the default encoding. TrimEnd drops the final newline before splitting, so
            // 4 lines remain: header, two details and trailer.
            string[] aLinhas = File.ReadAllText(Path.Combine(oPasta.Caminho, "REMESSA", "IT010320.REM")).TrimEnd('\n').Split('\n');
            Assert.Equal(4, aLinhas.Length);
            Assert.All(aLinhas, s => Assert.Equal(400, s.Length));
            // Record type 0, operation 1, REMESSA, service 01, COBRANCA padded to 15, then agency
            // 1234, "00", account 98765 and digit 0.
            Assert.Equal("01REMESSA01COBRANCA       123400987650", aLinhas[0].Substring(0, 38));
            Assert.Equal("FARMACIA CENTRO LTDA", aLinhas[0].Substring(46, 30).Trim());
            // Bank code, bank name padded to 15, then the billing date 20/03/24 as DDMMYY.
            Assert.Equal("341ITAU           200324", aLinhas[0].Substring(76, 24));
            Assert.Equal("000001", aLinhas[0].Substring(394));
            string sD = aLinhas[1];
            // Detail type 1, inscription 02 for a CNPJ, company CNPJ, agency, "00", account and
            // digit.
            Assert.Equal("1" + "02" + "11222333000181" + "1234" + "00" + "98765" + "0", sD.Substring(0, 29));
            Assert.Equal("1101", sD.Substring(37, 25).Trim());
            // Title 1101 padded to eight digits.
            Assert.Equal("00001101", sD.Substring(62, 8));
            // Wallet 17 padded to three digits.
            Assert.Equal("017", sD.Substring(83, 3));
            // Document number padded to ten, due date 100424, 150.5 as 13 digits of cents, and
            // bank 341.
            Assert.Equal("1101      " + "100424" + "0000000015050" + "341", sD.Substring(110, 32));
            // The issue date is the billing date 20/03/24, not the title's own date of 01/03/2024.
            Assert.Equal("200324", sD.Substring(150, 6));
            // 01 for a CPF, the CPF padded to 14, then the start of the name.
            Assert.Equal("01" + "00012345678909" + "MARIA DA SILVA", sD.Substring(218, 30));
            // Unlike the 240-column file, this layout puts a space after the comma.
            Assert.Equal("RUA DAS FLORES, 45", sD.Substring(274, 40).Trim());
            // District padded to 12, CEP, city padded to 15, UF.
            Assert.Equal("CENTRO      01310100SAO PAULO      SP", sD.Substring(314, 37));
            // Each record carries its line number at column 394: the header is 1, this detail 2
            // and the trailer 4.
            Assert.Equal("000002", sD.Substring(394));
            // Title 1102: due 10/05/24 and 80.00 as 8000.
            Assert.Equal("100524" + "0000000008000", aLinhas[2].Substring(120, 19));
            Assert.Equal("9", aLinhas[3].Substring(0, 1));
            Assert.Equal("000004", aLinhas[3].Substring(394));
            Assert.Equal("E", Remessa("NRO_TITULO_FINANCEIRO = '1102'"));
            // C12's title stays unflagged because it was never in the grid.
            Assert.Equal("", Remessa("NRO_TITULO_FINANCEIRO = '1201'"));
        }

        /// <summary>
        /// F3 on the chosen customer's titles issues one slip each through the cloud service
        /// (stubs/BoletoApi), on the account whose bank, address and token F4 sets: the PDFs land
        /// under BOLETO and the titles are marked with their slip.
        /// </summary>
        [Fact]
        public void BoletosDosTitulosDoCliente()
        {
            Conta("001", "BANCO DO BRASIL");
            // The service runs only while the screens are open; it is killed before the database
            // and files are checked.
            using (var oServico = new Servico())
            {
                var aPassos = new[]
                {
                    Passos.Em<FormGerar>(f =>
                    {
                        if (Passos.Controle<ComboBox>(f, "comboBoxBancoConta").Items.Count == 0) return false;
                        Passos.Tecla(f, Keys.F4);
                        return true;
                    }),
                    Passos.Em<FormCadBanco>(f =>
                    {
                        // The account is pointed at the bank code, the service address, a token
                        // and wallet 17 before any title is listed.
                        foreach (var aCampo in new[] { new[] { "sBanco", "001" }, new[] { "sEndereco", oServico.sEndereco }, new[] { "sToken", "conta011" }, new[] { "sCodCarteira", "17" } })
                            Passos.Controle<TextBox>(f, aCampo[0]).Text = aCampo[1];
                        Passos.Tecla(f, Keys.F12);
                        return true;
                    })
                }.Concat(Titulos("01/01/2024", "MARIA")).Concat(new[]
                {
                    Passos.Em<FormGerar>(f =>
                    {
                        if (Passos.Controle<DataGridView>(f, "dtGrid").Rows.Count == 0) return false;
                        // F3 issues a slip for each listed title.
                        Passos.Tecla(f, Keys.F3);
                        return true;
                    }),
                    // The grid reloaded after the slips has every row checked again, as each load does.
                    Passos.Em<FormGerar>(f =>
                    {
                        var oGrade = Passos.Controle<DataGridView>(f, "dtGrid");
                        if (oGrade.Rows.Count == 0) return false;
                        // Waits for the reloaded grid, then requires the seleciona column to be
                        // true on every row.
                        Assert.All(oGrade.Rows.Cast<DataGridViewRow>(), r => Assert.Equal(true, r.Cells["seleciona"].Value));
                        return true;
                    })
                }).Concat(Sair());
                Cobranca(aPassos.ToArray());
            }
            // Both of C11's store 011 titles, in title order 1101 then 1102, are flagged with a
            // slip.
            Assert.Equal(new object[] { "S", "S" }, Executar("SELECT ISNULL(FLG_BOLETO, '') FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO = 'C11' AND COD_LOJA = '011' ORDER BY NRO_TITULO_FINANCEIRO").Rows.Cast<DataRow>().Select(r => r[0]));
            // The PDF is read as ISO-8859-1 text and searched for the service's field lines.
            string sPdf = File.ReadAllText(Path.Combine(oPasta.Caminho, "BOLETO", "1101.PDF"), System.Text.Encoding.GetEncoding("ISO-8859-1"));
            // The value is written with a dot and two decimals, the due date as yyyy-MM-dd and the
            // CPF punctuated, whatever the pt-BR culture.
            foreach (string sCampo in new[] { "boleto.documento: 1101", "boleto.valor: 150.50", "boleto.vencimento: 2024-04-10", "boleto.pagador.nome: MARIA",
                                              "boleto.pagador.cprf: 123.456.789-09", "boleto.conta.banco: 001", "boleto.beneficiario.nome: FARMACIA CENTRO" })
                Assert.Contains(sCampo, sPdf);
            // For 1102 only the file's existence is checked.
            Assert.True(File.Exists(Path.Combine(oPasta.Caminho, "BOLETO", "1102.PDF")));
        }

        /// <summary>
        /// F2 joins the customer's checked titles (230.50) into new slips in FormBoleto: 10% added, in 2
        /// instalments 30 days apart. The old titles are settled; the addition is split over the slips, and
        /// the slip counter moves past every number this run used.
        /// </summary>
        [Fact]
        public void UnificarTitulosEmParcelas()
        {
            Conta("001", "BANCO DO BRASIL");
            Cobranca(Titulos("01/01/2024", "MARIA").Concat(new[]
            {
                Passos.Em<FormGerar>(f =>
                {
                    if (Passos.Controle<DataGridView>(f, "dtGrid").Rows.Count == 0) return false;
                    Passos.Tecla(f, Keys.F2);
                    return true;
                }),
                Passos.Em<FormBoleto>(f =>
                {
                    // Under pt-BR "10,00" is ten percent.
                    Passos.Controle<TextBox>(f, "AcrescimotextBox").Text = "10,00";
                    Passos.Controle<TextBox>(f, "ParcelatextBox").Text = "2";
                    Passos.Controle<TextBox>(f, "PeriodotextBox").Text = "30";
                    Passos.Controle<TextBox>(f, "PeriodotextBox").Focus();
                    // Enter on the period field spreads the total into the instalment grid; the
                    // next step waits for its rows.
                    Passos.Tecla(Passos.Controle<TextBox>(f, "PeriodotextBox"), Keys.Enter);
                    return true;
                }),
                Passos.Em<FormBoleto>(f =>
                {
                    if (Passos.Controle<DataGridView>(f, "TitulosdataGridView").Rows.Count == 0) return false;
                    // F12 saves the new slips.
                    Passos.Tecla(f, Keys.F12);
                    return true;
                })
            }).Concat(Sair()).ToArray());

            // Both joined titles end with status Q.
            Assert.Equal(new object[] { "Q", "Q" }, Executar("SELECT STS_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO WHERE NRO_TITULO_FINANCEIRO IN ('1101', '1102')").Rows.Cast<DataRow>().Select(r => r[0]));
            DataTable dtNovos = Executar("SELECT NRO_TITULO_FINANCEIRO, VLR_ACRESCIMO FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO = 'C11' AND COD_LOJA = '011' AND STS_TITULO_FINANCEIRO = 'A' ORDER BY NRO_TITULO_FINANCEIRO");
            // The new open titles come back in NRO_TITULO_FINANCEIRO order as "000021" and "22".
            Assert.Equal(new object[] { "000021", "22" }, dtNovos.Rows.Cast<DataRow>().Select(r => r[0]));
            // 230.50 × 10% = 23.05, split over 2 slips = 11.525 each, compared to two decimal
            // places.
            Assert.All(dtNovos.Rows.Cast<DataRow>(), r => Assert.Equal(11.525m, Convert.ToDecimal(r[1]), 2));
            // The next run starts at 23.
            Assert.Equal("3", Executar("SELECT DSC_VALOR FROM TB_CONFIGURACAO WHERE COD_LOJA = '011' AND DSC_SECAO = 'BOLETO' AND DSC_CHAVE = 'ESCRITORIO SEQUENCIA'").Rows[0][0]);
        }

        /// <summary>F3 (return file) asks first for the bank, from the store's accounts; leaving it with F9 reads nothing.</summary>
        [Fact]
        public void RetornoPedeOBancoDaLoja()
        {
            Conta("001", "BANCO DO BRASIL");
            string sBanco = null;
            // Opened directly rather than through Cobranca, because this test presses F3 instead
            // of F2.
            var oEscolha = new FormEscolha { _oTela = new Form() };
            Passos.Executar(() => oEscolha.ShowDialog(),
                Passos.Em<FormEscolha>(f => { Passos.Tecla(f, Keys.F3); return true; }),
                Passos.Em<FormBanco>(f =>
                {
                    var oBancos = Passos.Controle<ComboBox>(f, "BancocomboBox");
                    if (oBancos.Items.Count == 0) return false;
                    // The combo's text is the bank chosen by default from the store's accounts.
                    sBanco = oBancos.Text;
                    Passos.Controle<Button>(f, "F9Button").PerformClick();
                    return true;
                }));
            Assert.Equal("BANCO DO BRASIL", sBanco);
            // ShowDialog has returned, and the choice screen is hidden after leaving the bank
            // prompt.
            Assert.False(oEscolha.Visible);
        }

        /// <summary>Without a bank account of the store the screen says so and closes.</summary>
        [Fact]
        public void SemContaDoBancoNaoAbre()
        {
            // No Conta call, so store 011 has no account after the constructor's DELETE; the F2
            // step is followed only by this message.
            Cobranca(Passos.Responde("Necessário Cadastrar Bancos/Contas !", "OK"));
        }

        /// <summary>
        /// The period is checked (start after end, no title in it); titles already sent go again only
        /// when confirmed one by one, and with none left nothing is written.
        /// </summary>
        [Fact]
        public void PeriodoETitulosJaEnviados()
        {
            Conta("001", "BANCO DO BRASIL");
            // Both of C11's titles start out flagged as already sent.
            Pasta.Executar(oBanco.Conexao, "UPDATE TB_TITULO_FINANCEIRO SET FLG_REMESSA = 'E' WHERE COD_RELACIONADO = 'C11'");
            // Repeats the last step of Titulos with another start date, on the FormGerar already
            // open.
            Func<string, Func<Form, bool>> Periodo = sDe => Passos.Em<FormGerar>(f =>
            {
                Passos.Controle<Control>(f, "tEditDataDe").Text = sDe;
                Passos.Controle<Control>(f, "tEditDataAte").Focus();
                Passos.Tecla(f, Keys.Enter);
                return true;
            });
            // Answers No for one title already sent; it appears twice, once for 1101 and once for
            // 1102.
            Func<Form, bool> Duplicado = f => Passos.Mensagem(f)?.Contains("consta como GERADO, A Geração Pode Causar DUPLICIDADE") == true && Clica(f, "No");
            // A start of 01/04/2024 is later than the end date the form holds, which brings up the
            // first message.
            Cobranca(Titulos("01/04/2024").Concat(new[]
            {
                Passos.Responde("Data Inicial Maior que Data Final !", "OK"),
                Periodo("05/03/2024"),
                Passos.Responde("Não foram Localizados Títulos para os Clientes Selecionados !", "OK"),
                Periodo("01/01/2024"),
                Passos.Em<FormGerar>(f =>
                {
                    if (Passos.Controle<DataGridView>(f, "dtGrid").Rows.Count == 0) return false;
                    Passos.Tecla(f, Keys.F12);
                    return true;
                }),
                Duplicado, Duplicado,
                Passos.Responde("É Necessário Selecionar Título !", "OK")
            }).Concat(Sair()).ToArray());
            // With both titles refused nothing is generated, so not even the REMESSA folder
            // exists.
            Assert.False(Directory.Exists(Path.Combine(oPasta.Caminho, "REMESSA")));
        }
    }

    /// <summary>The bank-slip service stand-in (stubs/BoletoApi) on a free loopback port.</summary>
    sealed class Servico : IDisposable
    {
        public readonly string sEndereco;
        readonly System.Diagnostics.Process oProcesso;

        public Servico()
        {
            // Binding to port 0 lets the system pick a free loopback port. It is read and released
            // so the child process can bind it.
            var oLivre = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            oLivre.Start();
            int iPorta = ((System.Net.IPEndPoint)oLivre.LocalEndpoint).Port;
            oLivre.Stop();
            string sDll = null;
            // Walks up from the test binaries' folder until it finds the built BoletoApi.dll; the
            // assertion fails when no ancestor has it.
            for (var oDir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory); oDir != null && sDll == null; oDir = oDir.Parent)
                if (File.Exists(Path.Combine(oDir.FullName, "stubs", "BoletoApi", "bin", "BoletoApi.dll"))) sDll = Path.Combine(oDir.FullName, "stubs", "BoletoApi", "bin", "BoletoApi.dll");
            Assert.NotNull(sDll);
            oProcesso = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("dotnet", "\"" + sDll + "\" " + iPorta) { UseShellExecute = false, RedirectStandardOutput = true });
            // Blocks until the process's first output line, which must contain "listening", so no
            // screen calls the service before it accepts requests.
            Assert.Contains("listening", oProcesso.StandardOutput.ReadLine());
            sEndereco = "http://127.0.0.1:" + iPorta;
        }

        public void Dispose()
        {
            // Kill throws InvalidOperationException when the process has already exited; that case
            // is ignored.
            try { oProcesso.Kill(); oProcesso.WaitForExit(5000); } catch (InvalidOperationException) { }
        }
    }
}
