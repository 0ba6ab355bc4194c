' Declares a WCF client contract for a SOAP service that uses Rpc style and Encoded use, with five
' operations that each come as a blocking method and a Task-returning Async twin. Every method
' takes an operation-specific request DTO as in0 and a UsuarioFarmaciaDTO as in1, and returns one
' reply DTO. A channel or proxy built on this interface sends each call with an empty SOAP action.
' The synchronous declarations make the XmlSerializer write the arguments as parts of an RPC
' wrapper and read the named return part back into the reply type. The contract holds no state and
' declares no order between operations.
Namespace wsFPopular
    
    ''' <summary>
    ''' An endpoint's contract setting must match ConfigurationName to bind to this interface. The
    ''' contract Namespace qualifies the RPC wrapper on the wire. Neither string changes if the VB
    ''' interface is renamed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://service.datasus.org/", ConfigurationName:="wsFPopular.ServicoSolicitacaoWS")>  _
    Public Interface ServicoSolicitacaoWS
        
        ''' <summary>
        ''' The empty Action sends a blank SOAPAction, so only the RPC wrapper element named after
        ''' the operation tells operations apart, and ReplyAction "*" accepts the reply under any
        ''' action. SupportFaults lets the XmlSerializer read SOAP faults as well. No parameter or
        ''' return type names the three ServiceKnownType entries, so registering them lets the
        ''' serializer map values of those types found in the encoded messages.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ItemPesquisaDTO)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(UsuarioDTO)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(MedicamentoDTO))>  _
        Function executarSolicitacao(ByVal in0 As SolicitacaoDTO, ByVal in1 As UsuarioFarmaciaDTO) As <System.ServiceModel.MessageParameterAttribute(Name:="executarSolicitacaoReturn")> AutorizacaoDTO
        
        ''' <summary>
        ''' WCF pairs this method with executarSolicitacao because the names differ only by the
        ''' Async suffix, and both describe one wire operation. Awaiting it yields the same
        ''' AutorizacaoDTO, and a fault surfaces as the task's exception.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function executarSolicitacaoAsync(ByVal in0 As SolicitacaoDTO, ByVal in1 As UsuarioFarmaciaDTO) As <System.ServiceModel.MessageParameterAttribute(Name:="executarSolicitacaoReturn")> System.Threading.Tasks.Task(Of AutorizacaoDTO)
        
        ''' <summary>
        ''' Uses the same wire setup as executarSolicitacao. The reply part must be named
        ''' confirmarAutorizacaoReturn to be bound to the result.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ItemPesquisaDTO)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(UsuarioDTO)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(MedicamentoDTO))>  _
        Function confirmarAutorizacao(ByVal in0 As ConfirmacaoDTO, ByVal in1 As UsuarioFarmaciaDTO) As <System.ServiceModel.MessageParameterAttribute(Name:="confirmarAutorizacaoReturn")> ConfirmacaoAutorizacaoDTO
        
        ''' <summary>
        ''' WCF requires this twin to keep the same Action as confirmarAutorizacao, or the pairing
        ''' with one operation fails.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function confirmarAutorizacaoAsync(ByVal in0 As ConfirmacaoDTO, ByVal in1 As UsuarioFarmaciaDTO) As <System.ServiceModel.MessageParameterAttribute(Name:="confirmarAutorizacaoReturn")> System.Threading.Tasks.Task(Of ConfirmacaoAutorizacaoDTO)
        
        ''' <summary>
        ''' Repeats the full format and known-type list because these attributes apply per operation
        ''' and are not taken from a sibling declaration.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ItemPesquisaDTO)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(UsuarioDTO)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(MedicamentoDTO))>  _
        Function pesquisarAutorizacoes(ByVal in0 As PesquisaDTO, ByVal in1 As UsuarioFarmaciaDTO) As <System.ServiceModel.MessageParameterAttribute(Name:="pesquisarAutorizacoesReturn")> RetornoPesquisaDTO
        
        ''' <summary>
        ''' The Task-returning twin of pesquisarAutorizacoes, which yields RetornoPesquisaDTO.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function pesquisarAutorizacoesAsync(ByVal in0 As PesquisaDTO, ByVal in1 As UsuarioFarmaciaDTO) As <System.ServiceModel.MessageParameterAttribute(Name:="pesquisarAutorizacoesReturn")> System.Threading.Tasks.Task(Of RetornoPesquisaDTO)
        
        ''' <summary>
        ''' In RPC style the parameter names in0 and in1 become the part names on the wire, so
        ''' renaming the VB parameters changes the message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ItemPesquisaDTO)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(UsuarioDTO)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(MedicamentoDTO))>  _
        Function executarEstorno(ByVal in0 As EstornoDTO, ByVal in1 As UsuarioFarmaciaDTO) As <System.ServiceModel.MessageParameterAttribute(Name:="executarEstornoReturn")> ConfirmacaoEstornoDTO
        
        ''' <summary>
        ''' The Task-returning twin of executarEstorno, and its Action must match the synchronous
        ''' declaration.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function executarEstornoAsync(ByVal in0 As EstornoDTO, ByVal in1 As UsuarioFarmaciaDTO) As <System.ServiceModel.MessageParameterAttribute(Name:="executarEstornoReturn")> System.Threading.Tasks.Task(Of ConfirmacaoEstornoDTO)
        
        ''' <summary>
        ''' Every operation in this contract takes a UsuarioFarmaciaDTO as its second argument, and
        ''' this one does too.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ItemPesquisaDTO)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(UsuarioDTO)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(MedicamentoDTO))>  _
        Function confirmarRecebimento(ByVal in0 As RecebimentoDTO, ByVal in1 As UsuarioFarmaciaDTO) As <System.ServiceModel.MessageParameterAttribute(Name:="confirmarRecebimentoReturn")> ConfirmacaoRecebimentoDTO
        
        ''' <summary>
        ''' The Task-returning twin of confirmarRecebimento, and the last of the five pairs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function confirmarRecebimentoAsync(ByVal in0 As RecebimentoDTO, ByVal in1 As UsuarioFarmaciaDTO) As <System.ServiceModel.MessageParameterAttribute(Name:="confirmarRecebimentoReturn")> System.Threading.Tasks.Task(Of ConfirmacaoRecebimentoDTO)
    End Interface
End Namespace
