' Declares a WCF client contract for the wsconvenio SOAP service. Each method maps one request
' message type to one response message type under an explicit action of the form wsconvenio/
' followed by the operation name, and a channel or proxy built on this interface turns each call
' into one synchronous request-reply exchange. Many unprefixed operations, such as AbrirTransacao
' and ConsultarCartao, have an M-prefixed twin. Each twin is a separate operation with its own
' action and message types, so the two families cannot be swapped. The contract holds no state and
' declares no session or initiating and terminating operations, so it enforces no call order.
Namespace wsWSConvenio
    
    ''' <summary>
    ''' An endpoint's contract setting must match ConfigurationName to bind to this interface, and
    ''' the namespace wsconvenio qualifies the contract's XML. Neither string changes if the VB type
    ''' is renamed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="wsconvenio", ConfigurationName:="wsWSConvenio.wsconvenioSoap")>  _
    Public Interface wsconvenioSoap
        
        ''' <summary>
        ''' Every operation has the same shape. The SOAPAction header carries the explicit Action,
        ''' not the VB method name, and ReplyAction "*" lets the client accept the reply under any
        ''' action. All inputs travel in the single request object, so adding an input means
        ''' changing MObterEmpresasIncCartRequest rather than this signature.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterEmpresasIncCart", ReplyAction:="*")>  _
        Function MObterEmpresasIncCart(ByVal request As MObterEmpresasIncCartRequest) As MObterEmpresasIncCartResponse
        
        ''' <summary>
        ''' A SOAP fault returned by the service surfaces as an exception thrown from this call
        ''' instead of a MAdicionarConveniadoResponse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MAdicionarConveniado", ReplyAction:="*")>  _
        Function MAdicionarConveniado(ByVal request As MAdicionarConveniadoRequest) As MAdicionarConveniadoResponse
        
        ''' <summary>
        ''' MObterGruposProd and ObterGruposProd further down are two operations with different
        ''' actions and message types, so a request built for one cannot be sent through the other.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterGruposProd", ReplyAction:="*")>  _
        Function MObterGruposProd(ByVal request As MObterGruposProdRequest) As MObterGruposProdResponse
        
        ''' <summary>
        ''' This operation is distinct from MConsultarEmpresas and MConsultarEmpresa below, and each
        ''' has its own Action, so choosing the wrong method reaches a different service operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MListarEmpresas", ReplyAction:="*")>  _
        Function MListarEmpresas(ByVal request As MListarEmpresasRequest) As MListarEmpresasResponse
        
        ''' <summary>
        ''' MConsultarCartoes and MConsultarCartoesPorData take different request types, so moving
        ''' between them means building a different request object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConsultarCartoes", ReplyAction:="*")>  _
        Function MConsultarCartoes(ByVal request As MConsultarCartoesRequest) As MConsultarCartoesResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConsultarCartoesPorData", ReplyAction:="*")>  _
        Function MConsultarCartoesPorData(ByVal request As MConsultarCartoesPorDataRequest) As MConsultarCartoesPorDataResponse
        
        ''' <summary>
        ''' No method in this contract has a Task-returning twin, so each call occupies the calling
        ''' thread until the reply or a fault arrives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConsultarVendasPontos", ReplyAction:="*")>  _
        Function MConsultarVendasPontos(ByVal request As MConsultarVendasPontosRequest) As MConsultarVendasPontosResponse
        
        ''' <summary>
        ''' MAbrirTransacao, MValidarProdutos, MFecharTransacao and MConfirmarTransacao each have an
        ''' unprefixed twin further down. Nothing in the contract links them, so whatever ties one
        ''' call to the next has to travel inside the request and response objects.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MAbrirTransacao", ReplyAction:="*")>  _
        Function MAbrirTransacao(ByVal request As MAbrirTransacaoRequest) As MAbrirTransacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MValidarProdutos", ReplyAction:="*")>  _
        Function MValidarProdutos(ByVal request As MValidarProdutosRequest) As MValidarProdutosResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MFecharTransacao", ReplyAction:="*")>  _
        Function MFecharTransacao(ByVal request As MFecharTransacaoRequest) As MFecharTransacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConfirmarTransacao", ReplyAction:="*")>  _
        Function MConfirmarTransacao(ByVal request As MConfirmarTransacaoRequest) As MConfirmarTransacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterTransacoesPendentes", ReplyAction:="*")>  _
        Function MObterTransacoesPendentes(ByVal request As MObterTransacoesPendentesRequest) As MObterTransacoesPendentesResponse
        
        ''' <summary>
        ''' MCancelarTransacao and MCancelarProdTrans are separate from MCancelarAutorizacao further
        ''' down, and each has its own Action and message pair.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MCancelarTransacao", ReplyAction:="*")>  _
        Function MCancelarTransacao(ByVal request As MCancelarTransacaoRequest) As MCancelarTransacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MCancelarProdTrans", ReplyAction:="*")>  _
        Function MCancelarProdTrans(ByVal request As MCancelarProdTransRequest) As MCancelarProdTransResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MSolicitarResgate", ReplyAction:="*")>  _
        Function MSolicitarResgate(ByVal request As MSolicitarResgateRequest) As MSolicitarResgateResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MValidarFormasPagto", ReplyAction:="*")>  _
        Function MValidarFormasPagto(ByVal request As MValidarFormasPagtoRequest) As MValidarFormasPagtoResponse
        
        ''' <summary>
        ''' MConsultarTransacao and MConsultarTransacaoSimples are distinct operations with separate
        ''' message types, and neither has an unprefixed twin.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConsultarTransacao", ReplyAction:="*")>  _
        Function MConsultarTransacao(ByVal request As MConsultarTransacaoRequest) As MConsultarTransacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConsultarTransacaoSimples", ReplyAction:="*")>  _
        Function MConsultarTransacaoSimples(ByVal request As MConsultarTransacaoSimplesRequest) As MConsultarTransacaoSimplesResponse
        
        ''' <summary>
        ''' MConsultarCartao and MConsultarCartaoSeg differ only by the Seg suffix yet map to
        ''' different Actions. Any edit must keep the suffix in step on both the method and the
        ''' Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConsultarCartao", ReplyAction:="*")>  _
        Function MConsultarCartao(ByVal request As MConsultarCartaoRequest) As MConsultarCartaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConsultarCartaoSeg", ReplyAction:="*")>  _
        Function MConsultarCartaoSeg(ByVal request As MConsultarCartaoSegRequest) As MConsultarCartaoSegResponse
        
        ''' <summary>
        ''' MInformarNF pairs with the unprefixed InformarNF, while InformarNFHist below has no
        ''' M-prefixed twin.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MInformarNF", ReplyAction:="*")>  _
        Function MInformarNF(ByVal request As MInformarNFRequest) As MInformarNFResponse
        
        ''' <summary>
        ''' MSolicitarAutorizacao and MCancelarAutorizacao mirror SolicitarAutorizacao and
        ''' CancelarAutorizacao further down. ConsultarAutorizacao exists only in unprefixed form.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MSolicitarAutorizacao", ReplyAction:="*")>  _
        Function MSolicitarAutorizacao(ByVal request As MSolicitarAutorizacaoRequest) As MSolicitarAutorizacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MCancelarAutorizacao", ReplyAction:="*")>  _
        Function MCancelarAutorizacao(ByVal request As MCancelarAutorizacaoRequest) As MCancelarAutorizacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConsultarFormasPagto", ReplyAction:="*")>  _
        Function MConsultarFormasPagto(ByVal request As MConsultarFormasPagtoRequest) As MConsultarFormasPagtoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConsultarRegrasDesc", ReplyAction:="*")>  _
        Function MConsultarRegrasDesc(ByVal request As MConsultarRegrasDescRequest) As MConsultarRegrasDescResponse
        
        ''' <summary>
        ''' MConsultarEmpresa and MConsultarEmpresas differ by one letter in both method name and
        ''' Action. Each expects its own request type, so a mix-up fails to compile instead of
        ''' reaching the wrong operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConsultarEmpresa", ReplyAction:="*")>  _
        Function MConsultarEmpresa(ByVal request As MConsultarEmpresaRequest) As MConsultarEmpresaResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MConsultarEmpresas", ReplyAction:="*")>  _
        Function MConsultarEmpresas(ByVal request As MConsultarEmpresasRequest) As MConsultarEmpresasResponse
        
        ''' <summary>
        ''' No two operations in this contract share a request or response type, so each reply can
        ''' be read only through its own response type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterSaldoRestante", ReplyAction:="*")>  _
        Function MObterSaldoRestante(ByVal request As MObterSaldoRestanteRequest) As MObterSaldoRestanteResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterProdutosBloqueados", ReplyAction:="*")>  _
        Function MObterProdutosBloqueados(ByVal request As MObterProdutosBloqueadosRequest) As MObterProdutosBloqueadosResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterPagamentos", ReplyAction:="*")>  _
        Function MObterPagamentos(ByVal request As MObterPagamentosRequest) As MObterPagamentosResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterDetalhePagto", ReplyAction:="*")>  _
        Function MObterDetalhePagto(ByVal request As MObterDetalhePagtoRequest) As MObterDetalhePagtoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterAutorizacoesPagto", ReplyAction:="*")>  _
        Function MObterAutorizacoesPagto(ByVal request As MObterAutorizacoesPagtoRequest) As MObterAutorizacoesPagtoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MInformarProdutos", ReplyAction:="*")>  _
        Function MInformarProdutos(ByVal request As MInformarProdutosRequest) As MInformarProdutosResponse
        
        ''' <summary>
        ''' MObterPesquisaPorChapaCpfNome ends the first M-prefixed block, and the unprefixed
        ''' operations begin below.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterPesquisaPorChapaCpfNome", ReplyAction:="*")>  _
        Function MObterPesquisaPorChapaCpfNome(ByVal request As MObterPesquisaPorChapaCpfNomeRequest) As MObterPesquisaPorChapaCpfNomeResponse
        
        ''' <summary>
        ''' AbrirTransacao through InformarProdutos mostly duplicate earlier M-prefixed operations
        ''' under their own Actions and message types, so changing one family leaves the other
        ''' untouched.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/AbrirTransacao", ReplyAction:="*")>  _
        Function AbrirTransacao(ByVal request As AbrirTransacaoRequest) As AbrirTransacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ValidarProdutos", ReplyAction:="*")>  _
        Function ValidarProdutos(ByVal request As ValidarProdutosRequest) As ValidarProdutosResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/FecharTransacao", ReplyAction:="*")>  _
        Function FecharTransacao(ByVal request As FecharTransacaoRequest) As FecharTransacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ConfirmarTransacao", ReplyAction:="*")>  _
        Function ConfirmarTransacao(ByVal request As ConfirmarTransacaoRequest) As ConfirmarTransacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ValidarFormasPagto", ReplyAction:="*")>  _
        Function ValidarFormasPagto(ByVal request As ValidarFormasPagtoRequest) As ValidarFormasPagtoResponse
        
        ''' <summary>
        ''' ConsultarAutorizacao has no M-prefixed twin in this contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ConsultarAutorizacao", ReplyAction:="*")>  _
        Function ConsultarAutorizacao(ByVal request As ConsultarAutorizacaoRequest) As ConsultarAutorizacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ConsultarCartao", ReplyAction:="*")>  _
        Function ConsultarCartao(ByVal request As ConsultarCartaoRequest) As ConsultarCartaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ConsultarCartaoSeg", ReplyAction:="*")>  _
        Function ConsultarCartaoSeg(ByVal request As ConsultarCartaoSegRequest) As ConsultarCartaoSegResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/InformarNF", ReplyAction:="*")>  _
        Function InformarNF(ByVal request As InformarNFRequest) As InformarNFResponse
        
        ''' <summary>
        ''' InformarNFHist is separate from InformarNF with its own Action and message pair, and it
        ''' has no M-prefixed counterpart.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/InformarNFHist", ReplyAction:="*")>  _
        Function InformarNFHist(ByVal request As InformarNFHistRequest) As InformarNFHistResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/SolicitarAutorizacao", ReplyAction:="*")>  _
        Function SolicitarAutorizacao(ByVal request As SolicitarAutorizacaoRequest) As SolicitarAutorizacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/CancelarAutorizacao", ReplyAction:="*")>  _
        Function CancelarAutorizacao(ByVal request As CancelarAutorizacaoRequest) As CancelarAutorizacaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ListarEmpresas", ReplyAction:="*")>  _
        Function ListarEmpresas(ByVal request As ListarEmpresasRequest) As ListarEmpresasResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ConsultarCartoes", ReplyAction:="*")>  _
        Function ConsultarCartoes(ByVal request As ConsultarCartoesRequest) As ConsultarCartoesResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ObterGruposProd", ReplyAction:="*")>  _
        Function ObterGruposProd(ByVal request As ObterGruposProdRequest) As ObterGruposProdResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ConsultarFormasPagto", ReplyAction:="*")>  _
        Function ConsultarFormasPagto(ByVal request As ConsultarFormasPagtoRequest) As ConsultarFormasPagtoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ConsultarRegrasDesc", ReplyAction:="*")>  _
        Function ConsultarRegrasDesc(ByVal request As ConsultarRegrasDescRequest) As ConsultarRegrasDescResponse
        
        ''' <summary>
        ''' ConsultarEmpresa and ConsultarEmpresas also differ by one letter, and their distinct
        ''' request types stop a mix-up from compiling.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ConsultarEmpresa", ReplyAction:="*")>  _
        Function ConsultarEmpresa(ByVal request As ConsultarEmpresaRequest) As ConsultarEmpresaResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ConsultarEmpresas", ReplyAction:="*")>  _
        Function ConsultarEmpresas(ByVal request As ConsultarEmpresasRequest) As ConsultarEmpresasResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ObterSaldoRestante", ReplyAction:="*")>  _
        Function ObterSaldoRestante(ByVal request As ObterSaldoRestanteRequest) As ObterSaldoRestanteResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ObterProdutosBloqueados", ReplyAction:="*")>  _
        Function ObterProdutosBloqueados(ByVal request As ObterProdutosBloqueadosRequest) As ObterProdutosBloqueadosResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ObterPagamentos", ReplyAction:="*")>  _
        Function ObterPagamentos(ByVal request As ObterPagamentosRequest) As ObterPagamentosResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ObterDetalhePagto", ReplyAction:="*")>  _
        Function ObterDetalhePagto(ByVal request As ObterDetalhePagtoRequest) As ObterDetalhePagtoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ObterAutorizacoesPagto", ReplyAction:="*")>  _
        Function ObterAutorizacoesPagto(ByVal request As ObterAutorizacoesPagtoRequest) As ObterAutorizacoesPagtoResponse
        
        ''' <summary>
        ''' InformarProdutos closes the unprefixed block, and the operations after it have no
        ''' unprefixed twins.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/InformarProdutos", ReplyAction:="*")>  _
        Function InformarProdutos(ByVal request As InformarProdutosRequest) As InformarProdutosResponse
        
        ''' <summary>
        ''' MObterDadosBig and MObterDadosBigLoja share a stem but are separate operations with
        ''' separate message types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterDadosBig", ReplyAction:="*")>  _
        Function MObterDadosBig(ByVal request As MObterDadosBigRequest) As MObterDadosBigResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterDadosBigLoja", ReplyAction:="*")>  _
        Function MObterDadosBigLoja(ByVal request As MObterDadosBigLojaRequest) As MObterDadosBigLojaResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterDadosOff", ReplyAction:="*")>  _
        Function MObterDadosOff(ByVal request As MObterDadosOffRequest) As MObterDadosOffResponse
        
        ''' <summary>
        ''' MObterCartoesImpressao and MObterCartoesImpressaoPorData split the same way as
        ''' MConsultarCartoes and MConsultarCartoesPorData, with two Actions and two request types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterCartoesImpressao", ReplyAction:="*")>  _
        Function MObterCartoesImpressao(ByVal request As MObterCartoesImpressaoRequest) As MObterCartoesImpressaoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/MObterCartoesImpressaoPorData", ReplyAction:="*")>  _
        Function MObterCartoesImpressaoPorData(ByVal request As MObterCartoesImpressaoPorDataRequest) As MObterCartoesImpressaoPorDataResponse
        
        ''' <summary>
        ''' The lowercase initial in validaTransacaoPromocao is part of the wire name, and WCF
        ''' matches actions as exact strings, so the Action must keep the service's spelling
        ''' character for character.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/validaTransacaoPromocao", ReplyAction:="*")>  _
        Function validaTransacaoPromocao(ByVal request As validaTransacaoPromocaoRequest) As validaTransacaoPromocaoResponse
        
        ''' <summary>
        ''' ValidarLogin has the same single-request, single-response shape as the rest, and it has
        ''' no M-prefixed twin.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="wsconvenio/ValidarLogin", ReplyAction:="*")>  _
        Function ValidarLogin(ByVal request As ValidarLoginRequest) As ValidarLoginResponse
    End Interface
    
End Namespace
