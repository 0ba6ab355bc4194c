' Defines the SOAP-encoded request and response objects exchanged with a remote service, plus a
' client that sends them. A caller fills a request object and passes it, with a
' UsuarioFarmaciaDTO, to one ServicoSolicitacaoWSClient method. That method forwards both to the
' channel that ClientBase opens and returns the matching response object. Each data class keeps
' one private backing field per property and raises PropertyChanged after each assignment. No
' class validates its values or shares state with another, so each instance carries only its own
' fields.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.ServiceModel
Imports System.Xml.Serialization


Namespace wsFPopular
    
    ''' <summary>
    ''' Response type of pesquisarAutorizacoes. It has the same six fields as PesquisaDTO plus the
    ''' ItemPesquisaDTO array, two more strings and three more Integer counters. SoapTypeAttribute
    ''' sets the XML namespace the serializer writes for this type, and DebuggerStepThrough makes
    ''' the debugger step over its trivial accessors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://service.datasus.org/")>  _
    Public Class RetornoPesquisaDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Nothing when no array was received. The property hands out this same array reference
        ''' rather than a copy, so changing an element in place raises no PropertyChanged.
        ''' </summary>
        Private arrItemPesquisaDTOField() As ItemPesquisaDTO
        
        Private codigoRetornoField As String
        
        ''' <summary>
        ''' Nullable, so a nil or absent date stays Nothing instead of turning into Date.MinValue.
        ''' </summary>
        Private dataFimField As Date?
        
        Private dataInicioField As Date?
        
        Private mensagemRetornoField As String
        
        Private nuCnpjField As String
        
        Private nuCnpjMatrizField As String
        
        ''' <summary>
        ''' Integer fields default to 0 and can never be Nothing, so a 0 here cannot be told apart
        ''' from a value that was never received.
        ''' </summary>
        Private numeroPaginaField As Integer
        
        Private quantidadePaginasField As Integer
        
        Private statusTransacaoField As String
        
        Private totalTransacoesField As Integer
        
        Private totalTransacoesPaginaField As Integer
        
        ''' <summary>
        ''' IsNullable:=true makes the SOAP serializer write a Nothing array as an element flagged
        ''' nil rather than leaving the element out.
        ''' </summary>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property arrItemPesquisaDTO() As ItemPesquisaDTO()
            Get
                Return Me.arrItemPesquisaDTOField
            End Get
            Set
                ' The field is stored before the event is raised, so a handler that reads
                ' arrItemPesquisaDTO already sees the new array.
                Me.arrItemPesquisaDTOField = value
                Me.RaisePropertyChanged("arrItemPesquisaDTO")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property codigoRetorno() As String
            Get
                Return Me.codigoRetornoField
            End Get
            Set
                Me.codigoRetornoField = value
                ' No comparison with the old value is made, so assigning the same string again
                ' still raises PropertyChanged.
                Me.RaisePropertyChanged("codigoRetorno")
            End Set
        End Property
        
        ''' <summary>
        ''' A dataFim of Nothing goes out as a nil element. A set value goes out as a date.
        ''' </summary>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dataFim() As Date?
            Get
                Return Me.dataFimField
            End Get
            Set
                Me.dataFimField = value
                Me.RaisePropertyChanged("dataFim")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dataInicio() As Date?
            Get
                Return Me.dataInicioField
            End Get
            Set
                Me.dataInicioField = value
                Me.RaisePropertyChanged("dataInicio")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property mensagemRetorno() As String
            Get
                Return Me.mensagemRetornoField
            End Get
            Set
                Me.mensagemRetornoField = value
                Me.RaisePropertyChanged("mensagemRetorno")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuCnpj() As String
            Get
                Return Me.nuCnpjField
            End Get
            Set
                Me.nuCnpjField = value
                Me.RaisePropertyChanged("nuCnpj")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuCnpjMatriz() As String
            Get
                Return Me.nuCnpjMatrizField
            End Get
            Set
                Me.nuCnpjMatrizField = value
                Me.RaisePropertyChanged("nuCnpjMatriz")
            End Set
        End Property
        
        ''' <summary>
        ''' There is no SoapElementAttribute here because an Integer cannot be Nothing. The
        ''' serializer therefore always writes numeroPagina, with 0 when it was never set.
        ''' </summary>
        Public Property numeroPagina() As Integer
            Get
                Return Me.numeroPaginaField
            End Get
            Set
                Me.numeroPaginaField = value
                Me.RaisePropertyChanged("numeroPagina")
            End Set
        End Property
        
        Public Property quantidadePaginas() As Integer
            Get
                Return Me.quantidadePaginasField
            End Get
            Set
                Me.quantidadePaginasField = value
                Me.RaisePropertyChanged("quantidadePaginas")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property statusTransacao() As String
            Get
                Return Me.statusTransacaoField
            End Get
            Set
                Me.statusTransacaoField = value
                Me.RaisePropertyChanged("statusTransacao")
            End Set
        End Property
        
        ''' <summary>
        ''' Same rule as numeroPagina: always serialized, 0 by default.
        ''' </summary>
        Public Property totalTransacoes() As Integer
            Get
                Return Me.totalTransacoesField
            End Get
            Set
                Me.totalTransacoesField = value
                Me.RaisePropertyChanged("totalTransacoes")
            End Set
        End Property
        
        Public Property totalTransacoesPagina() As Integer
            Get
                Return Me.totalTransacoesPaginaField
            End Get
            Set
                Me.totalTransacoesPaginaField = value
                Me.RaisePropertyChanged("totalTransacoesPagina")
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing until a handler attaches. The event is declared separately in every class here,
        ''' apart from UsuarioFarmaciaDTO, which inherits it.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a derived class can raise the event for its own properties. RaiseEvent
        ''' does nothing when no handler is attached. The name passed in must match the property
        ''' name exactly, because bindings compare it as text.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Request type of pesquisarAutorizacoes. Its six fields have the same names and types as the
    ''' matching fields of RetornoPesquisaDTO.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://service.datasus.org/")>  _
    Public Class PesquisaDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' dataFim and dataInicio stay Nothing until set, and then go out as nil elements rather
        ''' than as a default date.
        ''' </summary>
        Private dataFimField As Date?
        
        Private dataInicioField As Date?
        
        Private nuCnpjField As String
        
        Private nuCnpjMatrizField As String
        
        ''' <summary>
        ''' Defaults to 0, and 0 is what is sent when the caller never sets it.
        ''' </summary>
        Private numeroPaginaField As Integer
        
        Private statusTransacaoField As String
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dataFim() As Date?
            Get
                Return Me.dataFimField
            End Get
            Set
                ' The field is stored before notifying, so a handler reads the new date. Setting
                ' Nothing also notifies.
                Me.dataFimField = value
                Me.RaisePropertyChanged("dataFim")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dataInicio() As Date?
            Get
                Return Me.dataInicioField
            End Get
            Set
                Me.dataInicioField = value
                Me.RaisePropertyChanged("dataInicio")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuCnpj() As String
            Get
                Return Me.nuCnpjField
            End Get
            Set
                Me.nuCnpjField = value
                Me.RaisePropertyChanged("nuCnpj")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuCnpjMatriz() As String
            Get
                Return Me.nuCnpjMatrizField
            End Get
            Set
                Me.nuCnpjMatrizField = value
                Me.RaisePropertyChanged("nuCnpjMatriz")
            End Set
        End Property
        
        ''' <summary>
        ''' No IsNullable attribute, because a value type is always written.
        ''' </summary>
        Public Property numeroPagina() As Integer
            Get
                Return Me.numeroPaginaField
            End Get
            Set
                Me.numeroPaginaField = value
                Me.RaisePropertyChanged("numeroPagina")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property statusTransacao() As String
            Get
                Return Me.statusTransacaoField
            End Get
            Set
                Me.statusTransacaoField = value
                Me.RaisePropertyChanged("statusTransacao")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Raises the event after each store, in the same pattern as RetornoPesquisaDTO.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Response type of confirmarAutorizacao. It holds every field of AutorizacaoDTO plus
    ''' nuCupomFiscal and statusConfirmacao. All of them are strings except the MedicamentoDTO
    ''' array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://service.datasus.org/")>  _
    Public Class ConfirmacaoAutorizacaoDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Nothing when no array was received. The getter returns the stored array itself, so
        ''' element edits are not reported through PropertyChanged.
        ''' </summary>
        Private arrMedicamentoDTOField() As MedicamentoDTO
        
        Private coSolicitacaoFarmaciaField As String
        
        Private descMensagemErroField As String
        
        Private inAutorizacaoSolicitacaoField As String
        
        Private noPessoaField As String
        
        Private nuAutorizacaoField As String
        
        Private nuCupomFiscalField As String
        
        Private statusConfirmacaoField As String
        
        ''' <summary>
        ''' A Nothing array is serialized as a nil element instead of being omitted.
        ''' </summary>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property arrMedicamentoDTO() As MedicamentoDTO()
            Get
                Return Me.arrMedicamentoDTOField
            End Get
            Set
                Me.arrMedicamentoDTOField = value
                Me.RaisePropertyChanged("arrMedicamentoDTO")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property coSolicitacaoFarmacia() As String
            Get
                Return Me.coSolicitacaoFarmaciaField
            End Get
            Set
                Me.coSolicitacaoFarmaciaField = value
                Me.RaisePropertyChanged("coSolicitacaoFarmacia")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property descMensagemErro() As String
            Get
                Return Me.descMensagemErroField
            End Get
            Set
                Me.descMensagemErroField = value
                Me.RaisePropertyChanged("descMensagemErro")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property inAutorizacaoSolicitacao() As String
            Get
                Return Me.inAutorizacaoSolicitacaoField
            End Get
            Set
                Me.inAutorizacaoSolicitacaoField = value
                Me.RaisePropertyChanged("inAutorizacaoSolicitacao")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property noPessoa() As String
            Get
                Return Me.noPessoaField
            End Get
            Set
                Me.noPessoaField = value
                Me.RaisePropertyChanged("noPessoa")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuAutorizacao() As String
            Get
                Return Me.nuAutorizacaoField
            End Get
            Set
                Me.nuAutorizacaoField = value
                Me.RaisePropertyChanged("nuAutorizacao")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuCupomFiscal() As String
            Get
                Return Me.nuCupomFiscalField
            End Get
            Set
                Me.nuCupomFiscalField = value
                Me.RaisePropertyChanged("nuCupomFiscal")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property statusConfirmacao() As String
            Get
                Return Me.statusConfirmacaoField
            End Get
            Set
                ' The value is stored first and the notification sent second, with no check for an
                ' unchanged value.
                Me.statusConfirmacaoField = value
                Me.RaisePropertyChanged("statusConfirmacao")
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing until a handler attaches. Each DTO class here declares its own event.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Request type of confirmarAutorizacao: four strings. coSolicitacaoFarmacia, nuAutorizacao and
    ''' nuCupomFiscal share their names with fields of ConfirmacaoAutorizacaoDTO.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://service.datasus.org/")>  _
    Public Class ConfirmacaoDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Every field in this class is a String marked IsNullable:=true, so any field left unset
        ''' is sent as a nil element.
        ''' </summary>
        Private coSolicitacaoFarmaciaField As String
        
        Private descMensagemField As String
        
        Private nuAutorizacaoField As String
        
        Private nuCupomFiscalField As String
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property coSolicitacaoFarmacia() As String
            Get
                Return Me.coSolicitacaoFarmaciaField
            End Get
            Set
                Me.coSolicitacaoFarmaciaField = value
                Me.RaisePropertyChanged("coSolicitacaoFarmacia")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property descMensagem() As String
            Get
                Return Me.descMensagemField
            End Get
            Set
                Me.descMensagemField = value
                Me.RaisePropertyChanged("descMensagem")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuAutorizacao() As String
            Get
                Return Me.nuAutorizacaoField
            End Get
            Set
                ' Notifies after every assignment, including a repeat of the current value.
                Me.nuAutorizacaoField = value
                Me.RaisePropertyChanged("nuAutorizacao")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuCupomFiscal() As String
            Get
                Return Me.nuCupomFiscalField
            End Get
            Set
                Me.nuCupomFiscalField = value
                Me.RaisePropertyChanged("nuCupomFiscal")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent is a no-op without subscribers, so setting properties on an unbound instance
        ''' costs only the store.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Response type of executarSolicitacao. The first six members of ConfirmacaoAutorizacaoDTO
    ''' have the same names and types as the members here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://service.datasus.org/")>  _
    Public Class AutorizacaoDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Returned by reference, with no copy. Nothing means no array was received.
        ''' </summary>
        Private arrMedicamentoDTOField() As MedicamentoDTO
        
        Private coSolicitacaoFarmaciaField As String
        
        Private descMensagemErroField As String
        
        Private inAutorizacaoSolicitacaoField As String
        
        Private noPessoaField As String
        
        Private nuAutorizacaoField As String
        
        ''' <summary>
        ''' IsNullable:=true keeps a Nothing array in the SOAP output as a nil element.
        ''' </summary>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property arrMedicamentoDTO() As MedicamentoDTO()
            Get
                Return Me.arrMedicamentoDTOField
            End Get
            Set
                Me.arrMedicamentoDTOField = value
                Me.RaisePropertyChanged("arrMedicamentoDTO")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property coSolicitacaoFarmacia() As String
            Get
                Return Me.coSolicitacaoFarmaciaField
            End Get
            Set
                Me.coSolicitacaoFarmaciaField = value
                Me.RaisePropertyChanged("coSolicitacaoFarmacia")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property descMensagemErro() As String
            Get
                Return Me.descMensagemErroField
            End Get
            Set
                Me.descMensagemErroField = value
                Me.RaisePropertyChanged("descMensagemErro")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property inAutorizacaoSolicitacao() As String
            Get
                Return Me.inAutorizacaoSolicitacaoField
            End Get
            Set
                Me.inAutorizacaoSolicitacaoField = value
                Me.RaisePropertyChanged("inAutorizacaoSolicitacao")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property noPessoa() As String
            Get
                Return Me.noPessoaField
            End Get
            Set
                Me.noPessoaField = value
                Me.RaisePropertyChanged("noPessoa")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuAutorizacao() As String
            Get
                Return Me.nuAutorizacaoField
            End Get
            Set
                ' The field is stored before the notification, so handlers see the new value.
                Me.nuAutorizacaoField = value
                Me.RaisePropertyChanged("nuAutorizacao")
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing until a handler attaches.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' SoapIncludeAttribute registers UsuarioFarmaciaDTO with the SOAP serializer, so an instance
    ''' of the derived type can be written or read where a UsuarioDTO is declared. The four strings
    ''' are sent as given, without any checks or transformation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(UsuarioFarmaciaDTO)),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://service.datasus.org/")>  _
    Public Class UsuarioDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Plain String fields, held for the lifetime of the object and serialized as they are.
        ''' </summary>
        Private senhaFarmaciaField As String
        
        Private senhaVendedorField As String
        
        Private usuarioFarmaciaField As String
        
        Private usuarioVendedorField As String
        
        ''' <summary>
        ''' A Nothing value is written as a nil element.
        ''' </summary>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property senhaFarmacia() As String
            Get
                Return Me.senhaFarmaciaField
            End Get
            Set
                Me.senhaFarmaciaField = value
                Me.RaisePropertyChanged("senhaFarmacia")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property senhaVendedor() As String
            Get
                Return Me.senhaVendedorField
            End Get
            Set
                Me.senhaVendedorField = value
                Me.RaisePropertyChanged("senhaVendedor")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property usuarioFarmacia() As String
            Get
                Return Me.usuarioFarmaciaField
            End Get
            Set
                Me.usuarioFarmaciaField = value
                Me.RaisePropertyChanged("usuarioFarmacia")
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property usuarioVendedor() As String
            Get
                Return Me.usuarioVendedorField
            End Get
            Set
                Me.usuarioVendedorField = value
                Me.RaisePropertyChanged("usuarioVendedor")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so UsuarioFarmaciaDTO and any other subclass can raise the inherited event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Adds no members, but it is a separate SOAP type in the same namespace. It is the declared
    ''' type of the in1 parameter of every ServicoSolicitacaoWSClient operation. Its four String
    ''' properties and PropertyChanged come from UsuarioDTO.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://service.datasus.org/")>  _
    Public Class UsuarioFarmaciaDTO
        Inherits UsuarioDTO
    End Class
    
    ''' <summary>
    ''' ClientBase creates the channel for the ServicoSolicitacaoWS contract from the chosen
    ''' endpoint and opens it on the first call. Each operation comes as a synchronous method and a
    ''' Task-returning method, and both forward their arguments unchanged to MyBase.Channel. A
    ''' client whose channel has faulted cannot be reused. Callers close it when done, or abort it
    ''' after a communication error.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ServicoSolicitacaoWSClient
        Inherits System.ServiceModel.ClientBase(Of PBM.wsFPopular.ServicoSolicitacaoWS)
        Implements PBM.wsFPopular.ServicoSolicitacaoWS
        
        ''' <summary>
        ''' Reads the one endpoint configured for this contract from the application configuration.
        ''' This fails when there is no such endpoint or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks the configured endpoint with this name. This is needed when the configuration
        ''' holds several endpoints for the contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named endpoint with its address replaced by remoteAddress. The string must be a
        ''' valid absolute URI, or construction fails.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as above, but the address comes as an EndpointAddress object instead of a string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client from the given binding and address alone, with no configuration entry
        ''' needed.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Blocks until the reply arrives. Transport errors and SOAP faults come out of the channel
        ''' call as exceptions, and nothing here catches or translates them.
        ''' </summary>
        Public Function executarSolicitacao(ByVal in0 As PBM.wsFPopular.SolicitacaoDTO, ByVal in1 As PBM.wsFPopular.UsuarioFarmaciaDTO) As PBM.wsFPopular.AutorizacaoDTO Implements PBM.wsFPopular.ServicoSolicitacaoWS.executarSolicitacao
            Return MyBase.Channel.executarSolicitacao(in0, in1)
        End Function
        
        ''' <summary>
        ''' Returns the channel's Task directly. Awaiting it yields the AutorizacaoDTO or rethrows
        ''' the channel's exception.
        ''' </summary>
        Public Function executarSolicitacaoAsync(ByVal in0 As PBM.wsFPopular.SolicitacaoDTO, ByVal in1 As PBM.wsFPopular.UsuarioFarmaciaDTO) As System.Threading.Tasks.Task(Of PBM.wsFPopular.AutorizacaoDTO) Implements PBM.wsFPopular.ServicoSolicitacaoWS.executarSolicitacaoAsync
            Return MyBase.Channel.executarSolicitacaoAsync(in0, in1)
        End Function
        
        ''' <summary>
        ''' Like every operation, it takes a UsuarioFarmaciaDTO as in1, so the same user object can
        ''' be passed to each call.
        ''' </summary>
        Public Function confirmarAutorizacao(ByVal in0 As PBM.wsFPopular.ConfirmacaoDTO, ByVal in1 As PBM.wsFPopular.UsuarioFarmaciaDTO) As PBM.wsFPopular.ConfirmacaoAutorizacaoDTO Implements PBM.wsFPopular.ServicoSolicitacaoWS.confirmarAutorizacao
            Return MyBase.Channel.confirmarAutorizacao(in0, in1)
        End Function
        
        ''' <summary>
        ''' The Task form of confirmarAutorizacao. Faults surface when the Task is awaited.
        ''' </summary>
        Public Function confirmarAutorizacaoAsync(ByVal in0 As PBM.wsFPopular.ConfirmacaoDTO, ByVal in1 As PBM.wsFPopular.UsuarioFarmaciaDTO) As System.Threading.Tasks.Task(Of PBM.wsFPopular.ConfirmacaoAutorizacaoDTO) Implements PBM.wsFPopular.ServicoSolicitacaoWS.confirmarAutorizacaoAsync
            Return MyBase.Channel.confirmarAutorizacaoAsync(in0, in1)
        End Function
        
        ''' <summary>
        ''' Sends a PesquisaDTO and blocks until the RetornoPesquisaDTO arrives.
        ''' </summary>
        Public Function pesquisarAutorizacoes(ByVal in0 As PBM.wsFPopular.PesquisaDTO, ByVal in1 As PBM.wsFPopular.UsuarioFarmaciaDTO) As PBM.wsFPopular.RetornoPesquisaDTO Implements PBM.wsFPopular.ServicoSolicitacaoWS.pesquisarAutorizacoes
            Return MyBase.Channel.pesquisarAutorizacoes(in0, in1)
        End Function
        
        ''' <summary>
        ''' The Task-returning form of pesquisarAutorizacoes, forwarded unchanged.
        ''' </summary>
        Public Function pesquisarAutorizacoesAsync(ByVal in0 As PBM.wsFPopular.PesquisaDTO, ByVal in1 As PBM.wsFPopular.UsuarioFarmaciaDTO) As System.Threading.Tasks.Task(Of PBM.wsFPopular.RetornoPesquisaDTO) Implements PBM.wsFPopular.ServicoSolicitacaoWS.pesquisarAutorizacoesAsync
            Return MyBase.Channel.pesquisarAutorizacoesAsync(in0, in1)
        End Function
        
        ''' <summary>
        ''' Blocks on the channel call. The request and response types of this operation are
        ''' declared outside this file.
        ''' </summary>
        Public Function executarEstorno(ByVal in0 As PBM.wsFPopular.EstornoDTO, ByVal in1 As PBM.wsFPopular.UsuarioFarmaciaDTO) As PBM.wsFPopular.ConfirmacaoEstornoDTO Implements PBM.wsFPopular.ServicoSolicitacaoWS.executarEstorno
            Return MyBase.Channel.executarEstorno(in0, in1)
        End Function
        
        ''' <summary>
        ''' The Task form of executarEstorno, forwarded unchanged.
        ''' </summary>
        Public Function executarEstornoAsync(ByVal in0 As PBM.wsFPopular.EstornoDTO, ByVal in1 As PBM.wsFPopular.UsuarioFarmaciaDTO) As System.Threading.Tasks.Task(Of PBM.wsFPopular.ConfirmacaoEstornoDTO) Implements PBM.wsFPopular.ServicoSolicitacaoWS.executarEstornoAsync
            Return MyBase.Channel.executarEstornoAsync(in0, in1)
        End Function
        
        ''' <summary>
        ''' Same forwarding pattern as the other synchronous operations, with a RecebimentoDTO as
        ''' in0.
        ''' </summary>
        Public Function confirmarRecebimento(ByVal in0 As PBM.wsFPopular.RecebimentoDTO, ByVal in1 As PBM.wsFPopular.UsuarioFarmaciaDTO) As PBM.wsFPopular.ConfirmacaoRecebimentoDTO Implements PBM.wsFPopular.ServicoSolicitacaoWS.confirmarRecebimento
            Return MyBase.Channel.confirmarRecebimento(in0, in1)
        End Function
        
        ''' <summary>
        ''' Returns the channel's Task. Exceptions appear when it is awaited.
        ''' </summary>
        Public Function confirmarRecebimentoAsync(ByVal in0 As PBM.wsFPopular.RecebimentoDTO, ByVal in1 As PBM.wsFPopular.UsuarioFarmaciaDTO) As System.Threading.Tasks.Task(Of PBM.wsFPopular.ConfirmacaoRecebimentoDTO) Implements PBM.wsFPopular.ServicoSolicitacaoWS.confirmarRecebimentoAsync
            Return MyBase.Channel.confirmarRecebimentoAsync(in0, in1)
        End Function
    End Class
End Namespace
