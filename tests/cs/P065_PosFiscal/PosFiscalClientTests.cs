using PosFiscal;
using Xunit;

namespace Tests.P065
{
    public class PosFiscalClientTests
    {
        // Job: the DF-e notice for a state.
        [Fact]
        public void Executar_DFeMensagem_GivesTheRjNoticeAndNothingElsewhere()
        {
            var pos = new PosFiscalClient();
            var rj = pos.Executar(eFuncao.fncDFeMensagem, "RJ", "0001|20") as string;
            Assert.StartsWith("PROCON-RJ: TEL 151", rj);

            Assert.Equal("", pos.Executar(eFuncao.fncDFeMensagem, "", "0001|20"));
            Assert.Equal("SP", pos.UF);
        }

        // Job: whether a contract is a SAT test install, with the warning the caller must show.
        [Fact]
        public void GetRetorno_SATHomologacao_MatchesListedContractAndSetsWarning()
        {
            var pos = new PosFiscalClient();
            Assert.True(pos.GetRetorno(eFuncao.fncSATHomologacao, "MG", "0293|20"));
            Assert.Equal("VERSÃO HOMOLOGAÇÃO, USO EXCLUSIVO PARA TESTES !", pos.MensagemObrigatoria);

            // The warning of the earlier call does not survive a call that matches nothing.
            Assert.False(pos.GetRetorno(eFuncao.fncSATHomologacao, "MG", "0293|10"));
            Assert.Equal("", pos.MensagemObrigatoria);
            Assert.Equal("", pos.Mensagem);
        }

        [Fact]
        public void NoFunction_IsRefusedWithMessage()
        {
            var pos = new PosFiscalClient();
            Assert.Null(pos.Executar());
            Assert.Equal("Função Não Localizada", pos.Mensagem);
            Assert.False(pos.GetRetorno());
            Assert.Equal("Função Não Localizada", pos.Mensagem);
        }

        [Fact]
        public void EachEntryPoint_AnswersOnlyItsOwnFunction()
        {
            var pos = new PosFiscalClient();
            Assert.Equal(false, pos.Executar(eFuncao.fncSATHomologacao, "SP", "2222|1"));
            Assert.False(pos.GetRetorno(eFuncao.fncDFeMensagem, "RJ", "0001|20"));
        }

        [Fact]
        public void SATHomologacao_EmptyContract_ReportsMissingContract()
        {
            var pos = new PosFiscalClient();
            Assert.False(pos.GetRetorno(eFuncao.fncSATHomologacao, "SP", ""));
            Assert.Equal("Nr. do Contrato do Cliente, Não Informado", pos.Mensagem);
        }

        [Fact]
        public void SATHomologacao_MissingTypeWhereStateReadsIt_IsCaughtAsFalse()
        {
            var pos = new PosFiscalClient();
            Assert.False(pos.GetRetorno(eFuncao.fncSATHomologacao, "BA", "0016"));
            Assert.NotEqual("", pos.Mensagem);
            Assert.Equal("", pos.MensagemObrigatoria);
        }

        [Fact]
        public void SATHomologacao_StateRules()
        {
            var pos = new PosFiscalClient();
            // RS and SC guard the type field: type-free contracts still match without it.
            Assert.True(pos.GetRetorno(eFuncao.fncSATHomologacao, "RS", "1737"));
            Assert.True(pos.GetRetorno(eFuncao.fncSATHomologacao, "SC", "0041"));
            // An empty UF is taken as SP; SP's general list needs no type.
            Assert.True(pos.GetRetorno(eFuncao.fncSATHomologacao, "", "8888"));
            Assert.Equal("SP", pos.UF);
            // Contracts compare as exact strings.
            Assert.True(pos.GetRetorno(eFuncao.fncSATHomologacao, "SP", "690|5"));
            Assert.False(pos.GetRetorno(eFuncao.fncSATHomologacao, "SP", "0690|5"));
            // Type 99 opens every contract in PR and in states without their own rule.
            Assert.True(pos.GetRetorno(eFuncao.fncSATHomologacao, "PR", "9999|99"));
            Assert.True(pos.GetRetorno(eFuncao.fncSATHomologacao, "AM", "9999|99"));
            Assert.False(pos.GetRetorno(eFuncao.fncSATHomologacao, "AM", "9999|20"));
        }
    }
}
