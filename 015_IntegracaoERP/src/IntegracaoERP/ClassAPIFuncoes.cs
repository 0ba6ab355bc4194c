namespace Auxiliares
{
    /// <summary>
    /// The menus' background jobs (060 FormEvteVik.APIs and 059 FormCaixa.APIs queue DadosGerais):
    /// the partner ERP integration's settings-watching thread, which runs in the queued task.
    /// </summary>
    public class ClassAPIFuncoes
    {
        public void DadosGerais(int iTipo)
        {
            new IntegracaoERP.ThreadIntegracoes().THStart(iTipo);
        }
    }
}
