using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using IntegracaoERP;
using IntegracaoERP.Conexao;

namespace Auxiliares
{
    /// <summary>
    /// The menus' background jobs (060 FormEvteVik.APIs and 059 FormCaixa.APIs queue DadosGerais):
    /// the partner ERP integration's settings-watching thread, which runs in the queued task. Each
    /// pass's list of partners drives their workers, one thread a job ("partner|Produtos",
    /// "partner|Vendas"): started for an active partner, handed its settings again on each pass,
    /// suspended while the partner is inactive and ended when its settings are gone.
    /// </summary>
    public class ClassAPIFuncoes
    {
        private readonly Dictionary<string, IInterface> oTarefas = new Dictionary<string, IInterface>();

        public void DadosGerais(int iTipo)
        {
            ThreadIntegracoes oThreadIntegracoes = new ThreadIntegracoes();
            oThreadIntegracoes.ThreadAtivas += ThreadAtivas;
            oThreadIntegracoes.THStart(iTipo);
        }

        private void ThreadAtivas(IList<IntegracoesCadastradas> oIntegracoesCadastradas)
        {
            IList<IntegracoesCadastradas> oLista = oIntegracoesCadastradas ?? new List<IntegracoesCadastradas>();
            foreach (string sItem in oTarefas.Keys.Where(s => !oLista.Any(o => s.StartsWith(o.Descricao + "|"))).ToList())
            {
                oTarefas[sItem].AbortThread();
                oTarefas.Remove(sItem);
            }
            foreach (IntegracoesCadastradas oDados in oLista)
            {
                foreach (string sItem in new[] { oDados.Descricao + "|Produtos", oDados.Descricao + "|Vendas" })
                {
                    IInterface oTarefa;
                    if (oTarefas.TryGetValue(sItem, out oTarefa))
                    {
                        oTarefa.AtualizarDadosConfiguracao(oDados);
                        if (oDados.Ativo == "S") oTarefa.ResumeThread(); else oTarefa.SuspendThread(false);
                    }
                    else if (oDados.Ativo == "S" && oDados.Descricao == Publicas.enumERPParceiros.Nexus.ToString())
                    {
                        oTarefa = new Nexus.clsNexus(new clsConexao(), oDados, Path.Combine(Environment.CurrentDirectory, "TXT", "IntegracaoERP.ini"));
                        oTarefas.Add(sItem, oTarefa);
                        new Thread(oTarefa.THStart) { IsBackground = true }.Start(sItem);
                    }
                }
            }
        }
    }
}
