' Declares the SOAP messages and the WCF client for the reception service's Execute call.
' XmlSerializer maps the request type InvoiCy and the answer type Invoicyretorno into the InvoiCy
' XML namespace. Order attributes fix the element sequence, and each list subclass becomes a
' wrapper element holding DadosItem, MensagemItem or DocumentosItem entries.
' recepcaoSoapPortClient passes Execute straight to the channel that ClientBase builds from the
' binding and address given to its only constructor.
Option Strict Off
Option Explicit On

Imports System.ServiceModel
Imports System.Xml.Serialization

''' <summary>
''' The client of the NF-e service's SOAP reception (operation Execute): the request carries the
''' company's keys in Cabecalho and one or more documents (with their parameters) in Dados; the
''' answer lists messages, each with a code, a description and the documents that came back.
''' </summary>
Namespace wsInvoicy

    <XmlType([Namespace]:="InvoiCy")>
    Public Class InvoiCy
        <XmlElement(Order:=0)> Public Cabecalho As InvoiCyRecepcaoCabecalho
        <XmlElement(Order:=1)> Public Informacoes As InvoiCyRecepcaoInformacoes
        ''' <summary>
        ''' XmlArray writes a Dados wrapper element with one DadosItem child per entry. Order 2 puts
        ''' it after Cabecalho and Informacoes.
        ''' </summary>
        <XmlArray(Order:=2), XmlArrayItem("DadosItem")> Public Dados As DadosType

        ''' <summary>
        ''' A plain List subclass with no members of its own, so the serializer treats it as a
        ''' collection.
        ''' </summary>
        Public Class DadosType
            Inherits List(Of InvoiCyRecepcaoDadosItem)
        End Class
    End Class

    <XmlType([Namespace]:="InvoiCy")>
    Public Class InvoiCyRecepcaoCabecalho
        <XmlElement(Order:=0)> Public EmpPK As String
        <XmlElement(Order:=1)> Public EmpCK As String
        <XmlElement(Order:=2)> Public EmpCO As String
    End Class

    <XmlType([Namespace]:="InvoiCy")>
    Public Class InvoiCyRecepcaoInformacoes
        Public Texto As String
    End Class

    <XmlType([Namespace]:="InvoiCy")>
    Public Class InvoiCyRecepcaoDadosItem
        <XmlElement(Order:=0)> Public Documento As String
        <XmlElement(Order:=1)> Public Parametros As String
    End Class

    <XmlType([Namespace]:="InvoiCy")>
    Public Class Invoicyretorno
        ''' <summary>
        ''' This field has no Order, unlike the request's fields. It is read as a wrapper of
        ''' MensagemItem elements.
        ''' </summary>
        <XmlArrayItem("MensagemItem")> Public Mensagem As MensagemType

        Public Class MensagemType
            Inherits List(Of InvoiCyRetornoMensagemItem)
        End Class
    End Class

    <XmlType([Namespace]:="InvoiCy")>
    Public Class InvoiCyRetornoMensagemItem
        ''' <summary>
        ''' It is read as an Integer, so a non-numeric code in the answer makes deserialization
        ''' fail.
        ''' </summary>
        <XmlElement(Order:=0)> Public Codigo As Integer
        <XmlElement(Order:=1)> Public Descricao As String
        <XmlArray(Order:=2), XmlArrayItem("DocumentosItem")> Public Documentos As DocumentosType

        Public Class DocumentosType
            Inherits List(Of DocumentosItem)
        End Class

        ''' <summary>
        ''' Gives the nested class its own XML type name in the InvoiCy namespace.
        ''' </summary>
        <XmlType("InvoiCyRetornoMensagemItemDocumentosItem", [Namespace]:="InvoiCy")>
        Public Class DocumentosItem
            Public Documento As String
        End Class
    End Class

    <ServiceContract([Namespace]:="InvoiCy", ConfigurationName:="wsInvoicy.recepcaoSoapPort")>
    Public Interface recepcaoSoapPort
        ''' <summary>
        ''' XmlSerializerFormat makes WCF use XmlSerializer, so the attributes above decide the wire
        ''' format. ReplyAction "*" accepts a reply with any action.
        ''' </summary>
        <OperationContract(Action:="InvoiCyaction/ARECEPCAO.Execute", ReplyAction:="*"), XmlSerializerFormat(SupportFaults:=True)>
        Function Execute(Invoicyrecepcao As InvoiCy) As <MessageParameter(Name:="Invoicyretorno")> Invoicyretorno
    End Interface

    Public Class recepcaoSoapPortClient
        Inherits ClientBase(Of recepcaoSoapPort)
        Implements recepcaoSoapPort

        Public Sub New(binding As Channels.Binding, remoteAddress As EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Forwards the request unchanged to the channel opened on the binding and address given to
        ''' New.
        ''' </summary>
        Public Function Execute(Invoicyrecepcao As InvoiCy) As Invoicyretorno Implements recepcaoSoapPort.Execute
            Return MyBase.Channel.Execute(Invoicyrecepcao)
        End Function
    End Class

End Namespace
