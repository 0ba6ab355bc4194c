using clsTEF.Class;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using static clsTEF.clsTEF;
using static wfrmAguarde.frmAguarde;
using static wfrmMsgRetorno.frmMsgDisplay;

namespace clsTEF
{
    /// <summary>
    /// Facade over the payment terminal. Every public operation validates the terminal, copies
    /// identifying data into the static clsPublicas fields, runs the work inside a modal frmAguarde
    /// dialog and then shows the result. Because that state is static, two instances or overlapping
    /// calls overwrite each other's terminal and network data.
    /// </summary>
    public class clsTEF
    {
        #region Enumeradores

        /// <summary>
        /// - FUNÇÕES PROCESSADAS PELO FORMULÁRIO AGUARDE.
        /// </summary>
        public enum fncFuncoes
        {
            /// <summary>
            /// - OPERAÇÕES PROCESSADAS PELO PROCEDIMENTO DE ADMINISTRATIVAS.
            /// </summary>
            enumADM = 0x00,
            /// <summary>
            /// - OPERAÇÕES PROCESSADAS PELO PROCEDIMENTO DE FORMULÁRIO CADASTRAR_CONTAS.
            /// </summary>
            enumCadastrarContas = 0x01,
            /// <summary>
            /// - OPERAÇÕES PROCESSADAS PELO PROCEDIMENTO DE CANCELAMENTO.
            /// </summary>
            enumCNC = 0x02,
            /// <summary>
            /// - OPERAÇÕES PROCESSADAS PELO PROCEDIMENTO DE CONFIRMAÇÃO.
            /// </summary>
            enumCNF = 0x03,
            /// <summary>
            /// - OPERAÇÕES PROCESSADAS PELO PROCEDIMENTO DE VENDA.
            /// </summary>
            enumCRT = 0x04,
            /// <summary>
            /// - OPERAÇÕES PROCESSADAS NÃO CONFIRMANDO (DESFAZENDO) A TRANSAÇÃO.
            /// </summary>
            enumNCN = 0x05,
            /// <summary>
            /// - OPERAÇÕES PROCESSADAS PELO PROCEDIMENTO DE TRN PENDENTE.
            /// </summary>
            enumPendentes = 0x06
        }
        #endregion Enumeradores

        /// <summary>
        /// - CRIA INSTÂNCIA DA CLASSE clsTEF.clsTEF.
        /// </summary>
        /// <param name="formMe">Instancia do Form em uso.</param>
        public clsTEF(IWin32Window formMe = null)
        {
            // The owner window is stored statically and later cast to Form for every dialog, so a
            // non-null value must be a Form or each operation ends in the catch with code 999999.
            clsPublicas._Me = formMe;

            // Constructing a new instance clears the identifiers left over from the previous
            // transaction, so stale values never reach the next operation.
            clsPublicas._CdTef = string.Empty;
            clsPublicas._DsTef = string.Empty;
            clsPublicas._DsRede = string.Empty;
            clsPublicas._dtTEF = null;
            clsPublicas._Terminal = string.Empty;
        }

        #region PUBLIC

        /// <summary>
        /// - REALIZA AS OPERAÇÕES ADMINISTRATIVAS COMO RESUMO DE VENDAS OU OUTRAS. 
        /// - O PARAMETRO "TefADMSolicitarOperadorInf" DO 'REQ' DEve ser alimentado com 0 (false) nessa transação. 
        /// - COM ISSO O TEF SOLICITARÁ QUE O OPERADOR VALIDE O PROCEDIMENTO E PRESSIONE ALGUMA TECLA PARA CONFIRMAR.
        /// - ESSE PROCEDIMENTO DEve ser EXECUTADO ANTES DE SUA APLICAÇÃO COMEÇAR A INTERACIONAR COM O TEF.
        /// </summary>
        /// <param name="sTerminal">Identificação do Terminal do usuário.</param>
        /// <returns>Retorna Valor para mensagem tratada na propriedade "_Mensagem" e se aconteceu algum erro o objeto "_Resultado" será alimentado com algum valor de erro.</returns>
        /// <example>Exemplo: clsRetornoComprovante oTEFresult = oTEF.TEF_Administrativas();</example>
        public clsRetornoComprovante TEF_Administrativas(string sTerminal)
        {
            #region Variável
            clsRetornoComprovante clsResult = new clsRetornoComprovante();
            wfrmAguarde.frmAguarde frmAguarde;
            #endregion Variável

            try
            {
                #region Configurações Terminal
                // Null and empty are both rejected. Whitespace passes the check and is stored as
                // the terminal.
                bool bVerificaTerminal = !string.IsNullOrEmpty(sTerminal);
                #endregion Configurações Terminal

                if (bVerificaTerminal)
                {
                    //Alimenta a variável Pública do Terminal
                    clsPublicas._Terminal = sTerminal;

                    #region Chama Formulário aguarde.
                    // The dialog runs the operation chosen by _fncFuncoes and hands back its own
                    // result object. Only that returned object is used after the dialog closes.
                    frmAguarde = new wfrmAguarde.frmAguarde((Form)clsPublicas._Me)
                    {
                        _fncFuncoes = fncFuncoes.enumADM,
                        _clsResult = clsResult
                    };
                    frmAguarde.ShowDialog(clsPublicas._Me);
                    clsResult = frmAguarde._clsResult;
                    frmAguarde.Dispose();
                    #endregion Chama Formulário aguarde.
                }
                else
                    SetMensagem(ref clsResult, "000005", "(AC) Nao foi Informado o Terminal, Verifique !", "");

            }
            catch (Exception ex)
            {
                // The "%1" placeholder is replaced by the method name, so the message reads
                // "TEF_Administrativas: <exception text>".
                SetMensagem(ref clsResult, "999999", "%1: " + ex.Message, "TEF_Administrativas");
            }
            finally
            {
                // The result is shown to the operator on every path, including the empty-terminal
                // and exception paths, before it is returned.
                ExibirMensagem(clsResult);
            }

            return clsResult;
        }//F:TEF_Administrativas

        /// <summary>
        /// - REALIZA A EXCLUSÃO DO ARQUIVO QUE ARMAZENA INFORMAÇÕES DA TRANSAÇÃO, 
        /// - UTILIZADO PARA FINALIZAR O TEF (CONCLUIR OU DESFAZER) QUANDO JÁ FOI ARMAZENADO A TRANSAÇÃO.
        /// </summary>
        /// <param name="sTerminal">Identificação do Terminal do usuário.</param>
        /// <param name="lstDados">Lista das transações cujos arquivos serão excluídos.</param>
        /// <returns>Retorna Valor para mensagem tratada na propriedade "_Mensagem" e se aconteceu algum erro o objeto "_Resultado" será alimentado com algum valor de erro.</returns>
        /// <example>Exemplo: clsRetornoComprovante oTEFresult = oTEF.TEF_ApagarArquivos(sTerminal, lstDados);</example>
        public clsRetornoComprovante TEF_ApagarArquivos(string sTerminal, List<clsRetornoComprovante> lstDados)
        {
            // This starts as CdOk because nothing in the loop reports per-file failures. Only the
            // terminal check or an exception changes the code. This method is also the only public
            // operation that shows no message.
            clsRetornoComprovante clsResult = new clsRetornoComprovante() { _Resultado = clsRetornoComprovante.CdOk };

            try
            {
                #region Configurações Terminal
                bool bVerificaTerminal = !string.IsNullOrEmpty(sTerminal);
                #endregion Configurações Terminal

                if (bVerificaTerminal)
                {
                    //Alimenta a variável Pública do Terminal
                    clsPublicas._Terminal = sTerminal;

                    // A null list throws here and comes back as 999999. Fields that are empty in
                    // an item keep the value set by the previous item.
                    foreach (var oDados in lstDados)
                    {
                        //Seta CDTEF
                        if (!string.IsNullOrEmpty(oDados._CdTef))
                            clsPublicas._CdTef = oDados._CdTef;

                        //Seta Mensagem
                        if (!string.IsNullOrEmpty(oDados._DsTef))
                            clsPublicas._DsTef = oDados._DsTef;

                        //Seta Rede
                        if (!string.IsNullOrEmpty(oDados._DsRede))
                            clsPublicas._DsRede = oDados._DsRede;

                        // Files are removed in list order. An exception stops the loop, so later
                        // files stay on disk.
                        clsPublicas.DeletarArquivosFimTransacao(oDados._FileTrn);
                    }
                }
                else
                    SetMensagem(ref clsResult, "000005", "(AC) Nao foi Informado o Terminal, Verifique !", "");
            }
            catch (Exception ex)
            {
                SetMensagem(ref clsResult, "999999", "%1: " + ex.Message, "TEF_ApagarArquivos");
            }
            return clsResult;
        }//F:TEF_ApagarArquivos

        /// <summary>
        /// - REALIZA O CANCELAMENTO DE UMA TRANSAÇÃO SEM CHAMAR O PROCEDIMENTO DE FIM DE TRANSAÇÃO.
        /// </summary>
        /// <param name="sTerminal">Identificação do Terminal do usuário.</param>
        /// <param name="oDados">Objeto contendo de cada uma das propriedades para serem usadas na transação, como: Código do Produto, Denominação do Produto,  Qtde e entre outros - ** Somente da ação caso esteja vasio **</param>
        /// <returns>Retorna Valor para mensagem tratada na propriedade "_Mensagem" e se aconteceu algum erro o objeto "_Resultado" será alimentado com algum valor de erro.</returns>
        /// <example>Exemplo: clsRetornoComprovante oTEFresult = oTEF.TEF_Cancelamento();</example>
        public clsRetornoComprovante TEF_Cancelamento(string sTerminal, clsRetornoComprovante oDados)
        {
            #region Variável
            // Unlike TEF_FimTransacao, no file is deleted here, even when the cancellation
            // succeeds.
            clsRetornoComprovante clsResult = new clsRetornoComprovante();
            wfrmAguarde.frmAguarde frmAguarde;
            #endregion Variável

            try
            {
                #region Configurações Terminal
                bool bVerificaTerminal = !string.IsNullOrEmpty(sTerminal);
                #endregion Configurações Terminal

                if (bVerificaTerminal)
                {
                    //Alimenta a variável Pública do Terminal
                    clsPublicas._Terminal = sTerminal;

                    //Seta CDTEF
                    if (!string.IsNullOrEmpty(oDados._CdTef))
                        clsPublicas._CdTef = oDados._CdTef;

                    //Seta Mensagem
                    if (!string.IsNullOrEmpty(oDados._DsTef))
                        clsPublicas._DsTef = oDados._DsTef;

                    //Seta Rede
                    if (!string.IsNullOrEmpty(oDados._DsRede))
                        clsPublicas._DsRede = oDados._DsRede;

                    #region Chama Formulário aguarde.
                    frmAguarde = new wfrmAguarde.frmAguarde((Form)clsPublicas._Me)
                    {
                        _clsDadosTrn = oDados,
                        _fncFuncoes = fncFuncoes.enumCNC,
                        _clsResult = clsResult
                    };
                    frmAguarde.ShowDialog(clsPublicas._Me);
                    clsResult = frmAguarde._clsResult;
                    frmAguarde.Dispose();
                    #endregion Chama Formulário aguarde.
                }
                else
                    SetMensagem(ref clsResult, "000005", "(AC) Nao foi Informado o Terminal, Verifique !", "");
            }
            catch (Exception ex)
            {
                SetMensagem(ref clsResult, "999999", "%1: " + ex.Message, "TEF_Cancelamento");
            }
            finally
            {
                ExibirMensagem(clsResult);
            }
            return clsResult;
        }//F:TEF_Cancelamento

        /// <summary>
        /// - REALIZA OU A CONFIRMAÇÃO OU CANCELAMENTO DE UMA TRANSAÇÃO FANCELADA CORRETAMENTE.
        /// - APÓS A CONFIRMAÇÃO COM SUCESSO O ARQUIVO .TRN DE TRANSAÇÃO É EXCLUIDO.
        /// </summary>
        /// <param name="sTerminal">Identificação do Terminal do usuário.</param>
        /// <param name="bConfirmar">Preencha <see langword="true"/> para confirmar e <see langword="false"/> para desfazer a transação atual.</param>
        /// <param name="oDados">Objeto contendo de cada uma das propriedades para serem usadas na transação, como: Código do Produto, Denominação do Produto,  Qtde e entre outros.</param>
        /// <returns>Retorna Valor para mensagem tratada na propriedade "_Mensagem" e se aconteceu algum erro o objeto "_Resultado" será alimentado com algum valor de erro.</returns>
        /// <example>Exemplo: clsRetornoComprovante oTEFresult = oTEF.TEF_FimTransacao(sTerminal, false, oDadosTEF);</example>
        public clsRetornoComprovante TEF_FimTransacao(string sTerminal, bool bConfirmar, clsRetornoComprovante oDados)
        {
            #region Variável
            //Usado para guarda retorno do processo    
            clsRetornoComprovante clsResult = new clsRetornoComprovante();
            //Instancia do Formulário Aguarde
            wfrmAguarde.frmAguarde frmAguarde;
            #endregion Variável

            try
            {
                #region Configurações Terminal
                bool bVerificaTerminal = !string.IsNullOrEmpty(sTerminal);
                #endregion Configurações Terminal

                if (bVerificaTerminal)
                {
                    //Alimenta a variável Pública do Terminal
                    clsPublicas._Terminal = sTerminal;

                    //Seta CDTEF
                    if (!string.IsNullOrEmpty(oDados._CdTef))
                        clsPublicas._CdTef = oDados._CdTef;

                    //Seta Mensagem
                    if (!string.IsNullOrEmpty(oDados._DsTef))
                        clsPublicas._DsTef = oDados._DsTef;

                    //Seta Rede
                    if (!string.IsNullOrEmpty(oDados._DsRede))
                        clsPublicas._DsRede = oDados._DsRede;

                    #region Chama Formulário aguarde.
                    frmAguarde = new wfrmAguarde.frmAguarde((Form)clsPublicas._Me)
                    {
                        _clsDadosTrn = oDados,
                        _fncFuncoes = bConfirmar ? fncFuncoes.enumCNF : fncFuncoes.enumNCN,
                        _clsResult = clsResult
                    };
                    frmAguarde.ShowDialog(clsPublicas._Me);
                    clsResult = frmAguarde._clsResult;
                    frmAguarde.Dispose();
                    #endregion Chama Formulário aguarde.

                    // The .TRN file is deleted only after a confirm or undo that returned CdOk. On
                    // any other code the file stays, so the operation can be retried.
                    if (clsResult._Resultado == clsRetornoComprovante.CdOk)
                    {
                        //Seta Transação Finalizada
                        clsResult._TrnFinalizado = true;
                        // Marking the caller's object lets the list overload skip it later as
                        // already finished.
                        oDados._TrnFinalizado = true;
                        clsPublicas.DeletarArquivosFimTransacao(oDados._FileTrn);
                    }

                }
                else
                    SetMensagem(ref clsResult, "000005", "(AC) Nao foi Informado o Terminal, Verifique !", "");

            }
            catch (Exception ex)
            {
                SetMensagem(ref clsResult, "999999", "%1: " + ex.Message, "TEF_FimTransacao");
            }
            finally
            {
                ExibirMensagem(clsResult);
            }
            return clsResult;
        }//F:TEF_FimTransacao

        /// <summary>
        /// - REALIZA A CONFIRMAÇÃO DA PRIMEIRA TRANSAÇÃO PENDENTE DA LISTA.
        /// - APÓS A EXECUÇÃO SEM ERROS OS ARQUIVOS .TRN DE TRANSAÇÃO SÃO EXCLUIDOS.
        /// </summary>
        /// <param name="sTerminal">Identificação do Terminal do usuário.</param>
        /// <param name="lstDados">Lista das transações contendo de cada uma das propriedades para serem usadas na transação, como: Código do Produto, Denominação do Produto,  Qtde e entre outros.</param>
        /// <returns>Retorna Valor para mensagem tratada na propriedade "_Mensagem" e se aconteceu algum erro o objeto "_Resultado" será alimentado com algum valor de erro.</returns>
        public clsRetornoComprovante TEF_FimTransacao(string sTerminal, ref List<clsRetornoComprovante> lstDados)
        {
            #region Variável
            // If the list holds no item that needs confirmation, this stays CdOk from the
            // assignment below, and every listed file is deleted without contacting the terminal.
            clsRetornoComprovante clsResultRet = new clsRetornoComprovante();

            wfrmAguarde.frmAguarde frmAguarde = null;
            #endregion Variável

            try
            {
                #region Configurações Terminal
                bool bVerificaTerminal = !string.IsNullOrEmpty(sTerminal);
                #endregion Configurações Terminal

                if (bVerificaTerminal)
                {
                    //Alimenta a variável Pública do Terminal
                    clsPublicas._Terminal = sTerminal;

                    //Alimental com sucesso para o While
                    clsResultRet._Resultado = clsRetornoComprovante.CdOk;

                    //Executa Trn Pendente - Procura a primeira TRN que não foi Confirmada/Desfeita Pelo Operador, executa a confirmação e, havendo sucesso, deleta todos os arquivos TRN gerados.
                    for (int i = 0; i <= lstDados.Count() - 1; i++)
                    {
                        // Only entries that are unfinished and require confirmation are sent. The
                        // loop stops at the first one, whether it succeeds or fails.
                        if (!lstDados[i]._TrnFinalizado && lstDados[i]._RequerConfirmacao)
                        {
                            //Reseta a variável de informações
                            clsResultRet = new clsRetornoComprovante();

                            //Seta CDTEF
                            if (!string.IsNullOrEmpty(lstDados[i]._CdTef))
                                clsPublicas._CdTef = lstDados[i]._CdTef;

                            //Seta Mensagem
                            if (!string.IsNullOrEmpty(lstDados[i]._DsTef))
                                clsPublicas._DsTef = lstDados[i]._DsTef;

                            //Seta Rede
                            if (!string.IsNullOrEmpty(lstDados[i]._DsRede))
                                clsPublicas._DsRede = lstDados[i]._DsRede;

                            #region Chama Formulário aguarde.

                            // One dialog instance is created lazily and reused for the attempt,
                            // with its inputs reset before each ShowDialog.
                            if (frmAguarde == null)
                                frmAguarde = new wfrmAguarde.frmAguarde((Form)clsPublicas._Me);

                            frmAguarde._fncFuncoes = fncFuncoes.enumCNF;
                            frmAguarde._clsDadosTrn = lstDados[i];
                            frmAguarde._clsResult = clsResultRet;

                            frmAguarde.ShowDialog(clsPublicas._Me);
                            clsResultRet = frmAguarde._clsResult;
                            #endregion Chama Formulário aguarde.

                            #region Houve sucesso na continuidade da troca da transação
                            if (clsResultRet._Resultado == clsRetornoComprovante.CdOk)
                            {
                                //Seta Transação Finalizada
                                clsResultRet._TrnFinalizado = true;
                                lstDados[i]._TrnFinalizado = true;
                                clsPublicas.DeletarArquivosFimTransacao(lstDados[i]._FileTrn);

                                //Processa somente a primeira TRN pendente encontrada
                                break;
                            }
                            #endregion Houve sucesso na continuidade da troca da transação

                            #region Encontrou uma TRN pendente executando da erro no processo
                            else
                            {
                                //UMA TRN PENDENTE EXISTE E O OPERADOR SOLICITOU A EXECUÇÃO E OCORREU UM ERRO COM A MESMA, LOGO PODE SER QUE EXISTA INFORMAÇÃO VÁLIDA NO ARQUIVO TRN DA TRN PENDENTE, DEIXA OS DADOS DELA INTACTOS NO ARQUIVO PARA O USUÁRIO TENTAR NOVAMENTE O PROCESSO.
                                break;
                            }
                            #endregion Encontrou uma TRN pendente executando da erro no processo
                        }
                    }

                    #region Se após a execução o resultado foi sem erros elimina os arquivos TRN gerados
                    // On success this deletes the files of every entry, including the one already
                    // deleted inside the loop. After a failed confirmation nothing is deleted, so
                    // the pending data survives for another attempt.
                    if (clsResultRet._Resultado == clsRetornoComprovante.CdOk)
                    {
                        //Deleta todos os arquivos TRN do cdVenda.
                        foreach (var oDados in lstDados)
                            clsPublicas.DeletarArquivosFimTransacao(oDados._FileTrn);
                    }
                    #endregion Se após a execução o resultado foi sem erros elimina os arquivos TRN gerados

                }
                else
                    SetMensagem(ref clsResultRet, "000005", "(AC) Nao foi Informado o Terminal, Verifique !", "");
            }
            catch (Exception ex)
            {
                SetMensagem(ref clsResultRet, "999999", "%1: " + ex.Message, "TEF_FimTransacao");
            }
            finally
            {
                frmAguarde?.Dispose();
                ExibirMensagem(clsResultRet);
            }
            return clsResultRet;
        }//F:TEF_FimTransacao()

        /// <summary>
        /// - INICIA A PROCEDURE DE PAGAMENTOS VIA CARTÃO.
        /// </summary>
        /// <param name="sTerminal">Identificação do Terminal do usuário.</param>
        /// <param name="clsCRT">Classe para prencher informações separado da lógica de chamada do parametro.</param>
        /// <returns>Retorna Valor para mensagem tratada na propriedade "_Mensagem" e se aconteceu algum erro o objeto "_Resultado" será alimentado com algum valor de erro.</returns>
        /// <example>Exemplo: clsRetornoComprovante oTEFresult = oTEF.TEF_VenderCartao();</example>
        public clsRetornoComprovante TEF_VenderCartao(string sTerminal, clsVenderCartao clsCRT)
        {
            #region Variável
            // The sale never deletes its .TRN file. Finishing it is left to TEF_FimTransacao or
            // TEF_ApagarArquivos.
            clsRetornoComprovante clsResult = new clsRetornoComprovante();
            wfrmAguarde.frmAguarde frmAguarde;
            #endregion Variável

            try
            {
                #region Configurações Terminal
                bool bVerificaTerminal = !string.IsNullOrEmpty(sTerminal);
                #endregion Configurações Terminal

                if (bVerificaTerminal)
                {
                    //Alimenta a variável Pública do Terminal
                    clsPublicas._Terminal = sTerminal;

                    #region Chama Formulário aguarde.
                    frmAguarde = new wfrmAguarde.frmAguarde((Form)clsPublicas._Me)
                    {
                        _fncFuncoes = fncFuncoes.enumCRT,
                        _clsCRT = clsCRT,
                        _clsResult = clsResult
                    };
                    frmAguarde.ShowDialog(clsPublicas._Me);
                    clsResult = frmAguarde._clsResult;
                    frmAguarde.Dispose();
                    #endregion Chama Formulário aguarde.
                }
                else
                    SetMensagem(ref clsResult, "000005", "(AC) Nao foi Informado o Terminal, Verifique !", "");
            }
            catch (Exception ex)
            {
                SetMensagem(ref clsResult, "999999", "%1: " + ex.Message, "TEF_VenderCartao");
            }
            finally
            {
                ExibirMensagem(clsResult);
            }
            return clsResult;
        }//F:TEF_VenderCartao

        /// <summary>
        /// - EXECUTA O PROCEDIDMENTO DE TRANSAÇÃO PENDENTE.
        /// </summary>
        /// <param name="sTerminal">Identificação do Terminal do usuário.</param>
        /// <param name="lstPendentes">Retorna a lista das transações pendentes.</param>
        /// <returns>Retorna Valor para mensagem tratada na propriedade "_Mensagem" e se aconteceu algum erro o objeto "_Resultado" será alimentado com algum valor de erro.</returns>
        /// <example>Exemplo: clsRetornoComprovante oTEFresult = oTEF.TEF_VerificarPendentes();</example>
        public clsRetornoComprovante TEF_VerificarPendentes(string sTerminal, ref List<clsRetornoComprovante> lstPendentes)
        {
            #region Variável
            wfrmAguarde.frmAguarde frmAguarde;
            clsRetornoComprovante clsResult = new clsRetornoComprovante();
            #endregion Variável

            try
            {
                #region Configurações Terminal
                bool bVerificaTerminal = !string.IsNullOrEmpty(sTerminal);
                #endregion Configurações Terminal

                if (bVerificaTerminal)
                {
                    //Alimenta a variável Pública do Terminal
                    clsPublicas._Terminal = sTerminal;

                    //Força o null
                    lstPendentes = null;

                    #region Chama Formulário aguarde.
                    frmAguarde = new wfrmAguarde.frmAguarde((Form)clsPublicas._Me)
                    {
                        _fncFuncoes = fncFuncoes.enumPendentes,
                        _lstPendentes = lstPendentes,
                        _clsResult = clsResult,
                    };
                    frmAguarde.ShowDialog(clsPublicas._Me);
                    clsResult = frmAguarde._clsResult;
                    // This copies back whatever list the dialog produced, which may still be null
                    // when no pending transaction was found.
                    lstPendentes = frmAguarde._lstPendentes;
                    frmAguarde.Dispose();
                    #endregion Chama Formulário aguarde.
                }
                else
                    SetMensagem(ref clsResult, "000005", "(AC) Nao foi Informado o Terminal, Verifique !", "");
            }
            catch (Exception ex)
            {
                SetMensagem(ref clsResult, "999999", "%1: " + ex.Message, "TEF_VerificarPendentes");
            }
            finally
            {
                ExibirMensagem(clsResult);
            }
            return clsResult;
        }//TEF_VerificarPendentes

        #endregion PÚBLIC

        #region PRIVATE METHODS

        /// <summary>
        /// - EXIBE AO OPERADOR A MENSAGEM DE RETORNO DO PROCESSO.
        /// </summary>
        private static void ExibirMensagem(clsRetornoComprovante clsResult)
        {
            // Any failure while building or showing the message is swallowed, so displaying a
            // result can never mask the result returned to the caller.
            try
            {
                StringBuilder sbMensagem = new StringBuilder();
                int iTypeShow = -1;

                #region RESULTADO
                // The result code and its message are shown only for error codes. CdOk, CdOkEr and
                // an empty code skip this block. Example of the text built here: "000005 - (AC)
                // Nao foi Informado o Terminal, Verifique !".
                if (!string.IsNullOrEmpty(clsResult._Resultado) && clsResult._Resultado != clsRetornoComprovante.CdOk && clsResult._Resultado != clsRetornoComprovante.CdOkEr)
                {
                    if (!string.IsNullOrEmpty(clsResult._Resultado))
                        sbMensagem.Append(clsResult._Resultado);

                    if (!string.IsNullOrEmpty(clsResult._Mensagem))
                    {
                        if (!string.IsNullOrEmpty(sbMensagem.ToString()))
                            sbMensagem.Append(((char)32) + "-" + ((char)32));

                        sbMensagem.Append(clsResult._Mensagem);
                    }

                    if (!string.IsNullOrEmpty(sbMensagem.ToString()))
                        sbMensagem.Append(Environment.NewLine);
                }
                #endregion RESULTADO

                #region DADOS TEF RETORNO
                // The terminal's own return code and message are always added, whether or not the
                // operation succeeded.
                if (!string.IsNullOrEmpty(clsResult._CdTEFRet))
                    sbMensagem.Append(clsResult._CdTEFRet);

                if (!string.IsNullOrEmpty(clsResult._MsgTEFRet))
                {
                    if (!string.IsNullOrEmpty(sbMensagem.ToString()))
                        sbMensagem.Append(((char)32) + "-" + ((char)32));

                    sbMensagem.Append(clsResult._MsgTEFRet);
                }
                #endregion DADOS TEF RETORNO

                #region LISTA DE MENSAGENS
                //FRENTE DE CAIXA - CASO HAJA MENSAGENS COM EXCESSÃO DE CARACTER OU OUTRO TIPO DE MENSAGEM TRATA AQUI
                if (clsResult._lsMsg != null && clsResult._lsMsg.Count() > 0)
                    foreach (string vMsg in clsResult._lsMsg)
                        sbMensagem.Append(vMsg);
                #endregion LISTA DE MENSAGENS

                #region SeTa o Type de Mensagem a ser mostrado
                // A result with no text opens no dialog at all.
                if (!string.IsNullOrEmpty(sbMensagem.ToString()))
                {
                    //SE A FRENTE DE CAIXA ENVIAR UMA LISTA DE MENSAGENS ELA É MOSTRADA COMO INFORMAÇÃO
                    if (clsResult._lsMsg != null && clsResult._lsMsg.Count() > 0)
                        iTypeShow = (int)wfrmMsgRetorno.frmMsgDisplay.Type.MsgInformation;
                    else
                        iTypeShow = clsResult._Resultado == clsRetornoComprovante.CdOk ? (int)wfrmMsgRetorno.frmMsgDisplay.Type.MsgImpressao : (int)wfrmMsgRetorno.frmMsgDisplay.Type.MsgInformation;

                    //Mostra resultado para o usuário
                    if (iTypeShow != -1)
                    {
                        var frmShowDisplay = new wfrmMsgRetorno.frmMsgDisplay((Form)clsPublicas._Me) { _iShow = iTypeShow };
                        frmShowDisplay.Display(sbMensagem.ToString());
                        frmShowDisplay.ShowDialog(clsPublicas._Me);
                        frmShowDisplay.Dispose();
                    }
                }
                #endregion SeTa o Type de Mensagem a ser mostrado
            }
            catch (Exception ex)
            {
                ex.ToString();
            }

        }//F:ExibirMensagem

        /// <summary>
        /// This overwrites the code and message in place and leaves every other field of the result
        /// untouched. A missing code becomes CdEr1 ("800001"). Every "%1" in the message is
        /// replaced by sArg, and trailing spaces are trimmed.
        /// </summary>
        public static void SetMensagem(ref clsRetornoComprovante clsRC, string sResult, string sMsg, string sArg)
        {
            if (string.IsNullOrEmpty(sResult))
                sResult = clsRetornoComprovante.CdEr1;

            if (string.IsNullOrEmpty(sMsg))
                sMsg = string.Empty;

            clsRC._Resultado = sResult;
            clsRC._Mensagem = sMsg.Replace("%1", sArg).TrimEnd();
        }

        #endregion PRIVATE METHODS
    }//END CLASS
}//END NAMESPACE
