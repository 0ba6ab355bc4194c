using System.Collections.Generic;

namespace clsTEF
{
    /// <summary>
    /// - Responsável Nas informações a respeito do retorno do Processamento da Biblioteca.
    /// </summary>
    public class clsRetornoComprovante
    {
        #region Constantes
        /// <summary>
        /// - Const para operação normal.
        /// </summary>
        public const string CdOk = "000000";

        /// <summary>
        /// - Const para retorno positivo sem a necessidade de exibição de valor em tela como em um saque efetuado apenas, ou uma venda efetuada apenas.
        /// </summary>
        public const string CdOkEr = "000001";

        /// <summary>
        /// - Const de Erro para Terminal Vazio
        /// </summary>
        public const string CdErTerminal = "000005";

        /// <summary>
        /// - Const de Erro para Configuração Inválida
        /// </summary>
        public const string CdErConfiguracao = "000010";

        /// <summary>
        /// - Const para outro tipo de erro não documentado.
        /// </summary>
        public const string CdEr = "800000";

        /// <summary>
        /// - Const de Informação Não Fornecida.
        /// </summary>
        public const string CdEr1 = "800001";

        /// <summary>
        /// - Const de Erro no Processamento do TEF.
        /// </summary>
        public const string CdErTEF = "800010";

        /// <summary>
        /// - Const Transação Pendente de Confirmação, contida dentro do _MsgTefRet - "Existe Transação Pendente, Será Solicitado a Confirmação Dessa Transação."
        /// </summary>
        public const string CdErTEFPendente = "800011";

        /// <summary>
        /// - Const Erro Operador OPT_NCN Quando Operador Selecionou para Executar e Processo Deu Erro.
        /// </summary>
        public const string CdErTEFPendenteExecutar = "800012";

        /// <summary>
        /// - Const de Erro no Processamento do TEF.
        /// </summary>
        public const string CdErPUB = "800020";

        /// <summary>
        /// - Const para Exception Não Tratada Durante a Operação.
        /// </summary>
        public const string CdErExTEF = "990001";

        /// <summary>
        /// - Const para Exception Não Tratada Durante a Operação.
        /// </summary>
        public const string CdErExPUB = "990002";

        /// <summary>
        /// - Const para Exception Não Tratada Durante a Operação.
        /// </summary>
        public const string CdErEx = "999999";
        #endregion Constantes

        #region ESTÁTICAS
        public const string cstMsgAbandonado = "Abandonado Pelo Operador";
        public const string cstMsgVerifiqueConfiguracoes = "Verifique as Configurações !";
        #endregion  ESTÁTICAS

        #region DECALRAÇÕES

        #region PRIMARY
        public string _CdTef { get; set; }
        public string _CdTEFRet { get; set; }
        public string _DsRede { get; set; }
        public string _DsTef { get; set; }
        public double _dVlrTrn { get; set; }
        public string _FileTrn { get; set; }
        public string _Funcao { get; set; }
        public string _Mensagem { get; set; }
        public string _MsgTEFRet { get; set; }
        public string _NSU { get; set; }
        public object _oRetornoGeneric { get; set; }
        public bool _RequerConfirmacao { get; set; }
        public string _Resultado { get; set; }
        public string _SistemaCodigoAdm { get; set; }
        public string _SistemaDebCredAdm { get; set; }
        public string _SistemaDescAdm { get; set; }
        public int _SistemaNrPeriodo { get; set; }
        public string _TEFCNPJCartaoOuAdministradora { get; set; }
        public string _TEFCodigoAutorizacao { get; set; }
        public string _TEFCodigoControle { get; set; }
        public string _TEFDataComprovante { get; set; }
        public string _TEFDocumentoFiscal { get; set; }
        public string _TEFHoraComprovante { get; set; }
        public string _TEFNomeCartaoOuAdministradora { get; set; }
        public string _TEFNumeroCartao { get; set; }
        public int _TEFQtdeParcelas { get; set; }
        public string _TEFRedeAdquirente { get; set; }
        public string _TEFTipoTransacao { get; set; }
        public bool _TrnFinalizado { get; set; }
        public List<string> _lsImprimir { get; set; }
        public List<string> _lsMsg { get; set; }
        #endregion PRIMARY

        #endregion DECLARAÇÕES

        #region CONSTROTOR
        /// <summary>
        /// - Cria instância da CLASSE / Propriedade desta biblioteca nativa.
        /// </summary>
        public clsRetornoComprovante()
        {
            _CdTef = string.Empty;
            _CdTEFRet = string.Empty;
            _DsRede = string.Empty;
            _DsTef = string.Empty;
            _dVlrTrn = 0;
            _FileTrn = string.Empty;
            _Funcao = string.Empty;
            _Mensagem = string.Empty;
            // Every string starts empty rather than null, so the IsNullOrEmpty checks in clsTEF
            // treat an unset field the same as a blank one.
            _MsgTEFRet = string.Empty;
            _NSU = string.Empty;
            _RequerConfirmacao = false;
            // An empty _Resultado means no outcome was set. ExibirMensagem ignores it, and the
            // list overload of TEF_FimTransacao never reads it as success.
            _Resultado = string.Empty;
            _SistemaCodigoAdm = string.Empty;
            _SistemaDebCredAdm = string.Empty;
            _SistemaDescAdm = string.Empty;
            // Defaults that are not zero: a period of 30 and 1 instalment.
            _SistemaNrPeriodo = 30;
            _TEFCNPJCartaoOuAdministradora = string.Empty;
            _TEFCodigoAutorizacao = string.Empty;
            _TEFCodigoControle = string.Empty;
            _TEFDataComprovante = string.Empty;
            _TEFDocumentoFiscal = string.Empty;
            _TEFHoraComprovante = string.Empty;
            _TEFNomeCartaoOuAdministradora = string.Empty;
            _TEFNumeroCartao = string.Empty;
            _TEFQtdeParcelas = 1;
            _TEFRedeAdquirente = string.Empty;
            _TEFTipoTransacao = string.Empty;
            _TrnFinalizado = false;
            // The lists start empty rather than null, so callers can append without checking.
            _lsImprimir = new List<string>();
            _lsMsg = new List<string>();
        }
        #endregion CONSTROTOR
    }//CLASS
}//NAMESPACE
