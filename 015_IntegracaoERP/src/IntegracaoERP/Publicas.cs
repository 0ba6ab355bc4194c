/*
 * Declares the callback delegates and the contract an implementer exposes to its host. The
 * contract has three events for list-view messages, task log lines and status-bar text, an F5
 * flag, and thread control calls to start with a parameter, suspend, resume and abort. It also
 * loads or returns a default configuration record. The namespace adds delegates for status text
 * with an error flag and for the list of active integrations.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using ZenreRa;

public delegate void DisplayListViewMensagemEvent(string sCampo, string sItem, string sSubItem, string sTexto);
public delegate void DisplayLogTarefaEvent(Auxiliares.Publicas.enumERPParceiros enumERPParceiros, string sTexto, string sSubItem, string sFuncao);
public delegate void DisplayStatusBarEvent(string sTexto);

public interface IInterface
{
    event DisplayListViewMensagemEvent DisplayListViewMensagem;
    event DisplayLogTarefaEvent DisplayLogTarefa;
    event DisplayStatusBarEvent DisplayStatusBar;

    bool bF5 { get; set; }

    void AbortThread();
    void AtualizarDadosConfiguracao(IntegracaoERP.IntegracoesCadastradas poDadosNexus);
    IntegracaoERP.IntegracoesCadastradas DadosConfiguracaoDefault();
    void ExibirLog(string sDsIntegracao, string sDsTipo);
    void ResumeThread();
    void SuspendThread(bool bAbort);
    void THStart(object poParam);
}


namespace IntegracaoERP
{
    public delegate void DisplayStatusEvent(string sTexto, bool bErro);

    public delegate void ThreadAtivasEvent(IList<IntegracoesCadastradas> oIntegracoesCadastradas);

}
