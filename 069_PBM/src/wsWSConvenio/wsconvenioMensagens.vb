' Declares the SOAP message shapes that the wsconvenio client proxy exchanges with the service.
' For each operation in use, a request contract holds a body class with one string field to send,
' and a response contract holds a body class with one string field to read back. Every populated
' contract is unwrapped, so its body class becomes the element directly under the SOAP Body. That
' element is named after the operation for requests and after the operation plus Response for
' replies, and the field is its only child, in the wsconvenio namespace. Data goes out by filling
' a request body, setting it on the request's Body and sending it; the result comes back in the
' reply's Body field, and the classes share no state.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization
Imports System.ServiceModel

''' <summary>
''' The message contracts of the wsconvenio operations. Each operation the program calls carries one
''' XML document as text: the request body holds it in xml (an M_* class serialized), and the
''' response body returns the M_*_RET document in &lt;Operation&gt;Result. The operations the
''' program does not call keep empty contracts, so the proxy builds without them.
''' </summary>
Namespace wsWSConvenio

    ''' <summary>
    ''' Same single-string shape as the other request bodies. The DataContract namespace sets the
    ''' namespace of the child element, so it has to match what the service expects for the field
    ''' itself, not only for the operation element.
    ''' </summary>
    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MObterEmpresasIncCartRequestBody

        ''' <summary>
        ''' String defaults to Nothing, so with EmitDefaultValue False a Nothing value writes no xml
        ''' element at all and the service sees an empty operation element. An empty string is not
        ''' the default, so it is still sent, as an empty xml element.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    ''' <summary>
    ''' With IsWrapped False no extra element named after this class is added, so the
    ''' MObterGruposProd element sits directly under the SOAP Body. Turning wrapping on would push
    ''' it one level down and change what the service receives.
    ''' </summary>
    <MessageContract(IsWrapped:=False)> _
    Public Class MObterGruposProdRequest

        ''' <summary>
        ''' The element name and namespace given here are what appear on the wire, not the class
        ''' name. This Name must stay equal to the operation's element name.
        ''' </summary>
        <MessageBodyMember(Name:="MObterGruposProd", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MObterGruposProdRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MObterGruposProdRequestBody

        ''' <summary>
        ''' No Name is set on the DataMember, so the serializer names the element after the field.
        ''' Renaming the field changes the element from xml, and the service would no longer find
        ''' its input.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MObterGruposProdResponse

        ''' <summary>
        ''' The reply is matched on this element name and namespace, so the body is read from an
        ''' element called MObterGruposProdResponse in wsconvenio.
        ''' </summary>
        <MessageBodyMember(Name:="MObterGruposProdResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MObterGruposProdResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MObterGruposProdResponseBody

        ''' <summary>
        ''' IsRequired is not set, so it is false. If the reply omits this element, the field stays
        ''' Nothing instead of raising an error, and code that parses it gets Nothing rather than a
        ''' document.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MObterGruposProdResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MListarEmpresasRequest

        ''' <summary>
        ''' Example of what goes out: with xml set to &lt;a/&gt;, the body is a MListarEmpresas
        ''' element in wsconvenio whose xml child holds the text &amp;lt;a/&amp;gt;. The document
        ''' travels as an escaped string, not as nested XML elements.
        ''' </summary>
        <MessageBodyMember(Name:="MListarEmpresas", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MListarEmpresasRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MListarEmpresasRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MListarEmpresasResponse

        <MessageBodyMember(Name:="MListarEmpresasResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MListarEmpresasResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MListarEmpresasResponseBody

        ''' <summary>
        ''' On the way back the serializer unescapes the text content, so this field holds the
        ''' returned document as plain XML text, ready to be loaded.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MListarEmpresasResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MConsultarCartoesRequest

        ''' <summary>
        ''' Order only matters once a body has more than one member. The serializer reads members in
        ''' sequence, so any second field added to a body needs an Order that matches the sequence
        ''' the service sends or expects.
        ''' </summary>
        <MessageBodyMember(Name:="MConsultarCartoes", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MConsultarCartoesRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MConsultarCartoesRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MConsultarCartoesResponse

        <MessageBodyMember(Name:="MConsultarCartoesResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MConsultarCartoesResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MConsultarCartoesResponseBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MConsultarCartoesResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MAbrirTransacaoRequest

        ''' <summary>
        ''' Nothing in the transaction contracts, from this one through the cancel contracts, links
        ''' one call to another. Each body has only its xml string, so any value that ties an
        ''' opening to later validate, close, confirm or cancel calls has to be carried inside that
        ''' text.
        ''' </summary>
        <MessageBodyMember(Name:="MAbrirTransacao", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MAbrirTransacaoRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MAbrirTransacaoRequestBody

        ''' <summary>
        ''' Setting xml to Nothing here sends an MAbrirTransacao element with no children, because
        ''' EmitDefaultValue False drops the field. The contract itself does not reject it.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MAbrirTransacaoResponse

        <MessageBodyMember(Name:="MAbrirTransacaoResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MAbrirTransacaoResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MAbrirTransacaoResponseBody

        ''' <summary>
        ''' The string is whatever the service writes in MAbrirTransacaoResult. No parsing or
        ''' checking of the returned document happens at this level.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MAbrirTransacaoResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MValidarProdutosRequest

        ''' <summary>
        ''' The request element is MValidarProdutos and the reply element is
        ''' MValidarProdutosResponse. Both names are written literally in the attributes, so a typo
        ''' in either string still compiles but breaks matching at run time.
        ''' </summary>
        <MessageBodyMember(Name:="MValidarProdutos", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MValidarProdutosRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MValidarProdutosRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MValidarProdutosResponse

        <MessageBodyMember(Name:="MValidarProdutosResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MValidarProdutosResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MValidarProdutosResponseBody

        ''' <summary>
        ''' Like the other result fields, this is declared As String, so the returned document is
        ''' not checked against any schema when it is read.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MValidarProdutosResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MFecharTransacaoRequest

        ''' <summary>
        ''' The Body field is typed to this operation's own body class, so the compiler rejects a
        ''' body built for a different operation, such as a confirm body placed in this close
        ''' request.
        ''' </summary>
        <MessageBodyMember(Name:="MFecharTransacao", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MFecharTransacaoRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MFecharTransacaoRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MFecharTransacaoResponse

        <MessageBodyMember(Name:="MFecharTransacaoResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MFecharTransacaoResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MFecharTransacaoResponseBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MFecharTransacaoResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MConfirmarTransacaoRequest

        <MessageBodyMember(Name:="MConfirmarTransacao", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MConfirmarTransacaoRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MConfirmarTransacaoRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MConfirmarTransacaoResponse

        <MessageBodyMember(Name:="MConfirmarTransacaoResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MConfirmarTransacaoResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MConfirmarTransacaoResponseBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MConfirmarTransacaoResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MObterTransacoesPendentesRequest

        ''' <summary>
        ''' Any selection this query needs has to be written into the xml text, since the body
        ''' exposes no other field.
        ''' </summary>
        <MessageBodyMember(Name:="MObterTransacoesPendentes", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MObterTransacoesPendentesRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MObterTransacoesPendentesRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MObterTransacoesPendentesResponse

        <MessageBodyMember(Name:="MObterTransacoesPendentesResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MObterTransacoesPendentesResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MObterTransacoesPendentesResponseBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MObterTransacoesPendentesResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MCancelarTransacaoRequest

        ''' <summary>
        ''' MCancelarTransacao and MCancelarProdTrans are separate operations with separate element
        ''' names. Which one the service runs is decided only by which request class is sent.
        ''' </summary>
        <MessageBodyMember(Name:="MCancelarTransacao", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MCancelarTransacaoRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MCancelarTransacaoRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MCancelarTransacaoResponse

        <MessageBodyMember(Name:="MCancelarTransacaoResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MCancelarTransacaoResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MCancelarTransacaoResponseBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MCancelarTransacaoResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MCancelarProdTransRequest

        <MessageBodyMember(Name:="MCancelarProdTrans", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MCancelarProdTransRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MCancelarProdTransRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MCancelarProdTransResponse

        <MessageBodyMember(Name:="MCancelarProdTransResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MCancelarProdTransResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MCancelarProdTransResponseBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MCancelarProdTransResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MValidarFormasPagtoRequest

        ''' <summary>
        ''' This is the populated contract for validating payment forms. ValidarFormasPagtoRequest
        ''' and ConsultarFormasPagtoRequest further down are memberless and carry nothing.
        ''' </summary>
        <MessageBodyMember(Name:="MValidarFormasPagto", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MValidarFormasPagtoRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MValidarFormasPagtoRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MValidarFormasPagtoResponse

        <MessageBodyMember(Name:="MValidarFormasPagtoResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MValidarFormasPagtoResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MValidarFormasPagtoResponseBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MValidarFormasPagtoResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MConsultarTransacaoRequest

        ''' <summary>
        ''' MConsultarTransacao and the memberless MConsultarTransacaoSimples below are different
        ''' operations, and only this one sends the xml field.
        ''' </summary>
        <MessageBodyMember(Name:="MConsultarTransacao", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MConsultarTransacaoRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MConsultarTransacaoRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MConsultarTransacaoResponse

        <MessageBodyMember(Name:="MConsultarTransacaoResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MConsultarTransacaoResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MConsultarTransacaoResponseBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MConsultarTransacaoResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MObterPagamentosRequest

        ''' <summary>
        ''' The M-prefixed MObterPagamentos contracts are the ones with the xml field. The
        ''' ObterPagamentos pair without the prefix below is empty.
        ''' </summary>
        <MessageBodyMember(Name:="MObterPagamentos", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MObterPagamentosRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MObterPagamentosRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MObterPagamentosResponse

        <MessageBodyMember(Name:="MObterPagamentosResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MObterPagamentosResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MObterPagamentosResponseBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MObterPagamentosResult As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MObterAutorizacoesPagtoRequest

        ''' <summary>
        ''' The request element is MObterAutorizacoesPagto. Its result text comes back in
        ''' MObterAutorizacoesPagtoResult and is read from Body like every other reply here.
        ''' </summary>
        <MessageBodyMember(Name:="MObterAutorizacoesPagto", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MObterAutorizacoesPagtoRequestBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MObterAutorizacoesPagtoRequestBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public xml As String
    End Class

    <MessageContract(IsWrapped:=False)> _
    Public Class MObterAutorizacoesPagtoResponse

        <MessageBodyMember(Name:="MObterAutorizacoesPagtoResponse", [Namespace]:="wsconvenio", Order:=0)> _
        Public Body As MObterAutorizacoesPagtoResponseBody
    End Class

    <DataContract([Namespace]:="wsconvenio")> _
    Public Class MObterAutorizacoesPagtoResponseBody

        <DataMember(EmitDefaultValue:=False, Order:=0)> _
        Public MObterAutorizacoesPagtoResult As String
    End Class

    ' The operations the program does not call.
    <MessageContract()> Public Class MObterEmpresasIncCartResponse : End Class
    ''' <summary>
    ''' Contracts like this one have no header or body members, so a message built from them carries
    ''' no data from the program, and no result can be read from it.
    ''' </summary>
    <MessageContract()> Public Class MAdicionarConveniadoRequest : End Class
    <MessageContract()> Public Class MAdicionarConveniadoResponse : End Class
    <MessageContract()> Public Class MConsultarCartoesPorDataRequest : End Class
    <MessageContract()> Public Class MConsultarCartoesPorDataResponse : End Class
    <MessageContract()> Public Class MConsultarVendasPontosRequest : End Class
    <MessageContract()> Public Class MConsultarVendasPontosResponse : End Class
    <MessageContract()> Public Class MSolicitarResgateRequest : End Class
    <MessageContract()> Public Class MSolicitarResgateResponse : End Class
    <MessageContract()> Public Class MConsultarTransacaoSimplesRequest : End Class
    <MessageContract()> Public Class MConsultarTransacaoSimplesResponse : End Class
    <MessageContract()> Public Class MConsultarCartaoRequest : End Class
    <MessageContract()> Public Class MConsultarCartaoResponse : End Class
    <MessageContract()> Public Class MConsultarCartaoSegRequest : End Class
    <MessageContract()> Public Class MConsultarCartaoSegResponse : End Class
    <MessageContract()> Public Class MInformarNFRequest : End Class
    <MessageContract()> Public Class MInformarNFResponse : End Class
    <MessageContract()> Public Class MSolicitarAutorizacaoRequest : End Class
    <MessageContract()> Public Class MSolicitarAutorizacaoResponse : End Class
    <MessageContract()> Public Class MCancelarAutorizacaoRequest : End Class
    <MessageContract()> Public Class MCancelarAutorizacaoResponse : End Class
    <MessageContract()> Public Class MConsultarFormasPagtoRequest : End Class
    <MessageContract()> Public Class MConsultarFormasPagtoResponse : End Class
    <MessageContract()> Public Class MConsultarRegrasDescRequest : End Class
    <MessageContract()> Public Class MConsultarRegrasDescResponse : End Class
    <MessageContract()> Public Class MConsultarEmpresaRequest : End Class
    <MessageContract()> Public Class MConsultarEmpresaResponse : End Class
    <MessageContract()> Public Class MConsultarEmpresasRequest : End Class
    <MessageContract()> Public Class MConsultarEmpresasResponse : End Class
    <MessageContract()> Public Class MObterSaldoRestanteRequest : End Class
    <MessageContract()> Public Class MObterSaldoRestanteResponse : End Class
    <MessageContract()> Public Class MObterProdutosBloqueadosRequest : End Class
    <MessageContract()> Public Class MObterProdutosBloqueadosResponse : End Class
    <MessageContract()> Public Class MObterDetalhePagtoRequest : End Class
    <MessageContract()> Public Class MObterDetalhePagtoResponse : End Class
    <MessageContract()> Public Class MInformarProdutosRequest : End Class
    <MessageContract()> Public Class MInformarProdutosResponse : End Class
    <MessageContract()> Public Class MObterPesquisaPorChapaCpfNomeRequest : End Class
    <MessageContract()> Public Class MObterPesquisaPorChapaCpfNomeResponse : End Class
    ''' <summary>
    ''' These un-prefixed classes differ from the populated ones only by the leading M. Picking
    ''' AbrirTransacaoRequest instead of MAbrirTransacaoRequest still compiles but sends a message
    ''' with nothing in it.
    ''' </summary>
    <MessageContract()> Public Class AbrirTransacaoRequest : End Class
    <MessageContract()> Public Class AbrirTransacaoResponse : End Class
    <MessageContract()> Public Class ValidarProdutosRequest : End Class
    <MessageContract()> Public Class ValidarProdutosResponse : End Class
    <MessageContract()> Public Class FecharTransacaoRequest : End Class
    <MessageContract()> Public Class FecharTransacaoResponse : End Class
    <MessageContract()> Public Class ConfirmarTransacaoRequest : End Class
    <MessageContract()> Public Class ConfirmarTransacaoResponse : End Class
    <MessageContract()> Public Class ValidarFormasPagtoRequest : End Class
    <MessageContract()> Public Class ValidarFormasPagtoResponse : End Class
    <MessageContract()> Public Class ConsultarAutorizacaoRequest : End Class
    <MessageContract()> Public Class ConsultarAutorizacaoResponse : End Class
    <MessageContract()> Public Class ConsultarCartaoRequest : End Class
    <MessageContract()> Public Class ConsultarCartaoResponse : End Class
    <MessageContract()> Public Class ConsultarCartaoSegRequest : End Class
    <MessageContract()> Public Class ConsultarCartaoSegResponse : End Class
    <MessageContract()> Public Class InformarNFRequest : End Class
    <MessageContract()> Public Class InformarNFResponse : End Class
    <MessageContract()> Public Class InformarNFHistRequest : End Class
    <MessageContract()> Public Class InformarNFHistResponse : End Class
    <MessageContract()> Public Class SolicitarAutorizacaoRequest : End Class
    <MessageContract()> Public Class SolicitarAutorizacaoResponse : End Class
    <MessageContract()> Public Class CancelarAutorizacaoRequest : End Class
    <MessageContract()> Public Class CancelarAutorizacaoResponse : End Class
    <MessageContract()> Public Class ListarEmpresasRequest : End Class
    <MessageContract()> Public Class ListarEmpresasResponse : End Class
    <MessageContract()> Public Class ConsultarCartoesRequest : End Class
    <MessageContract()> Public Class ConsultarCartoesResponse : End Class
    <MessageContract()> Public Class ObterGruposProdRequest : End Class
    <MessageContract()> Public Class ObterGruposProdResponse : End Class
    <MessageContract()> Public Class ConsultarFormasPagtoRequest : End Class
    <MessageContract()> Public Class ConsultarFormasPagtoResponse : End Class
    <MessageContract()> Public Class ConsultarRegrasDescRequest : End Class
    <MessageContract()> Public Class ConsultarRegrasDescResponse : End Class
    <MessageContract()> Public Class ConsultarEmpresaRequest : End Class
    <MessageContract()> Public Class ConsultarEmpresaResponse : End Class
    <MessageContract()> Public Class ConsultarEmpresasRequest : End Class
    <MessageContract()> Public Class ConsultarEmpresasResponse : End Class
    <MessageContract()> Public Class ObterSaldoRestanteRequest : End Class
    <MessageContract()> Public Class ObterSaldoRestanteResponse : End Class
    <MessageContract()> Public Class ObterProdutosBloqueadosRequest : End Class
    <MessageContract()> Public Class ObterProdutosBloqueadosResponse : End Class
    <MessageContract()> Public Class ObterPagamentosRequest : End Class
    <MessageContract()> Public Class ObterPagamentosResponse : End Class
    <MessageContract()> Public Class ObterDetalhePagtoRequest : End Class
    <MessageContract()> Public Class ObterDetalhePagtoResponse : End Class
    <MessageContract()> Public Class ObterAutorizacoesPagtoRequest : End Class
    <MessageContract()> Public Class ObterAutorizacoesPagtoResponse : End Class
    <MessageContract()> Public Class InformarProdutosRequest : End Class
    <MessageContract()> Public Class InformarProdutosResponse : End Class
    ''' <summary>
    ''' The M prefix alone does not mean a contract carries data: MObterDadosBig and the classes
    ''' after it are memberless too.
    ''' </summary>
    <MessageContract()> Public Class MObterDadosBigRequest : End Class
    <MessageContract()> Public Class MObterDadosBigResponse : End Class
    <MessageContract()> Public Class MObterDadosBigLojaRequest : End Class
    <MessageContract()> Public Class MObterDadosBigLojaResponse : End Class
    <MessageContract()> Public Class MObterDadosOffRequest : End Class
    <MessageContract()> Public Class MObterDadosOffResponse : End Class
    <MessageContract()> Public Class MObterCartoesImpressaoRequest : End Class
    <MessageContract()> Public Class MObterCartoesImpressaoResponse : End Class
    <MessageContract()> Public Class MObterCartoesImpressaoPorDataRequest : End Class
    <MessageContract()> Public Class MObterCartoesImpressaoPorDataResponse : End Class
    ''' <summary>
    ''' Visual Basic identifiers are case-insensitive, so a class spelled
    ''' ValidaTransacaoPromocaoRequest in this namespace would collide with this one.
    ''' </summary>
    <MessageContract()> Public Class validaTransacaoPromocaoRequest : End Class
    <MessageContract()> Public Class validaTransacaoPromocaoResponse : End Class
    ''' <summary>
    ''' Like every contract in this block, ValidarLogin has no members to fill, so no login data can
    ''' be sent through it.
    ''' </summary>
    <MessageContract()> Public Class ValidarLoginRequest : End Class
    <MessageContract()> Public Class ValidarLoginResponse : End Class

End Namespace
