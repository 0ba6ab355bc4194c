' Defines plain data classes that the .NET XmlSerializer, in SOAP-encoded mode, turns into message
' elements and reads back from them. Each class holds only private backing fields behind
' read-write properties, with no validation, conversion or computation. Convenio, Subsidio,
' RegistroCliente, Dependente and Autorizacao are the element types of arrays inside the request
' and response classes. Every request and response class derives from the abstract
' BaseConversationData, whose SoapInclude list lets the serializer recognise each derived type
' wherever the base type is declared. A caller fills a request, and the serializer fills a
' response; nothing here checks one object against another.
Option Strict On
Option Explicit On


Namespace wsUltraCardV2
    
    ''' <summary>
    ''' Serializable allows runtime serialization of instances. DebuggerStepThrough makes the
    ''' debugger step over these accessors instead of into them. SoapType fixes the XML namespace
    ''' written for this type, so changing it stops the type from matching what the other side of
    ''' the exchange expects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class IdentificacaoEstabelecimento
        
        ''' <summary>
        ''' An Integer field defaults to 0, and without a nullable SoapElement marking its element
        ''' is always written, so an instance whose codigo was never set sends 0 rather than leaving
        ''' the value out.
        ''' </summary>
        Private codigoField As Integer
        
        Private nomeAdministradoraField As String
        
        Private senhaField As String
        
        ''' <summary>
        ''' The serializer uses the property name as the element name, and XML names are
        ''' case-sensitive. Renaming codigo, even changing its case to Codigo, changes the element
        ''' the other side sees.
        ''' </summary>
        Public Property codigo() As Integer
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable:=true marks the element nillable, so a Nothing string is written as an
        ''' explicit nil element rather than dropped. The string, array and Nullable properties here
        ''' carry this marking; plain Integer, Long, Double and Boolean properties do not, because
        ''' they can never hold Nothing.
        ''' </summary>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nomeAdministradora() As String
            Get
                Return Me.nomeAdministradoraField
            End Get
            Set
                Me.nomeAdministradoraField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property senha() As String
            Get
                Return Me.senhaField
            End Get
            Set
                Me.senhaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' DesignerCategory("code") makes the designer open this class as code instead of a visual
    ''' surface. Instances are the items of ConsultarTabelaConveniosResponse.convenios. On reading,
    ''' the serializer creates one instance per array item and sets only the properties whose
    ''' elements are present, so the rest stay Nothing or zero.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class Convenio
        
        Private bairroField As String
        
        Private cepField As String
        
        Private cidadeField As String
        
        Private cnpjField As String
        
        ''' <summary>
        ''' The serializer applies no range check, so any Integer the message carries, including 0
        ''' or a negative number, is stored as is, and a missing element reads as 0.
        ''' </summary>
        Private diaFechamentoField As Integer
        
        Private diaPagamentoField As Integer
        
        Private enderecoField As String
        
        Private estadoField As String
        
        Private inscricaoEstadualField As String
        
        Private mensagemVendaField As String
        
        Private nomeConvenioField As String
        
        Private numeroMaximoParcelasField As Integer
        
        ''' <summary>
        ''' As a binary Double, a decimal such as 0.1 is held only approximately. Comparing it with
        ''' an exact constant using = can fail where a small tolerance would succeed.
        ''' </summary>
        Private porcentagemDescontoBalcaoField As Double
        
        Private tipoPlanoField As String
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property bairro() As String
            Get
                Return Me.bairroField
            End Get
            Set
                Me.bairroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property cep() As String
            Get
                Return Me.cepField
            End Get
            Set
                Me.cepField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property cidade() As String
            Get
                Return Me.cidadeField
            End Get
            Set
                Me.cidadeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property cnpj() As String
            Get
                Return Me.cnpjField
            End Get
            Set
                Me.cnpjField = value
            End Set
        End Property
        
        ''' <summary>
        ''' diaFechamento and diaPagamento are independent Integers, and nothing in the class
        ''' relates them. For example, diaFechamento 25 with diaPagamento 5 is stored exactly as
        ''' given.
        ''' </summary>
        Public Property diaFechamento() As Integer
            Get
                Return Me.diaFechamentoField
            End Get
            Set
                Me.diaFechamentoField = value
            End Set
        End Property
        
        Public Property diaPagamento() As Integer
            Get
                Return Me.diaPagamentoField
            End Get
            Set
                Me.diaPagamentoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property endereco() As String
            Get
                Return Me.enderecoField
            End Get
            Set
                Me.enderecoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property estado() As String
            Get
                Return Me.estadoField
            End Get
            Set
                Me.estadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property inscricaoEstadual() As String
            Get
                Return Me.inscricaoEstadualField
            End Get
            Set
                Me.inscricaoEstadualField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property mensagemVenda() As String
            Get
                Return Me.mensagemVendaField
            End Get
            Set
                Me.mensagemVendaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nomeConvenio() As String
            Get
                Return Me.nomeConvenioField
            End Get
            Set
                Me.nomeConvenioField = value
            End Set
        End Property
        
        ''' <summary>
        ''' ConsultaClienteResponse has a property with the same name and type. The two are filled
        ''' by different messages and never synchronised.
        ''' </summary>
        Public Property numeroMaximoParcelas() As Integer
            Get
                Return Me.numeroMaximoParcelasField
            End Get
            Set
                Me.numeroMaximoParcelasField = value
            End Set
        End Property
        
        Public Property porcentagemDescontoBalcao() As Double
            Get
                Return Me.porcentagemDescontoBalcaoField
            End Get
            Set
                Me.porcentagemDescontoBalcaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property tipoPlano() As String
            Get
                Return Me.tipoPlanoField
            End Get
            Set
                Me.tipoPlanoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Instances are the items of ConsultaClienteResponse.subsidios. codigo is an Integer that is
    ''' always written, while nome may be nil.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class Subsidio
        
        Private codigoField As Integer
        
        Private nomeField As String
        
        Public Property codigo() As Integer
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Instances are the items of ConsultaClienteResponse.selecaoPorNome. Here codigo is a String,
    ''' whereas Subsidio and Dependente use an Integer codigo, so moving a value between them under
    ''' Option Strict On needs an explicit conversion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class RegistroCliente
        
        Private codigoField As String
        
        Private convenioField As String
        
        ''' <summary>
        ''' matricula is an Integer here but a String in Autorizacao. Converting text such as "007"
        ''' into this field yields 7 and loses the leading zeros, and text with non-digits cannot be
        ''' converted at all.
        ''' </summary>
        Private matriculaField As Integer
        
        Private nomeField As String
        
        Private statusField As String
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property convenio() As String
            Get
                Return Me.convenioField
            End Get
            Set
                Me.convenioField = value
            End Set
        End Property
        
        Public Property matricula() As Integer
            Get
                Return Me.matriculaField
            End Get
            Set
                Me.matriculaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Instances are the items of ConsultaClienteResponse.dependentes. Dependente has the same
    ''' shape as Subsidio but is a separate type, so the serializer labels each array's items with
    ''' their own type name, and one type cannot stand in for the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class Dependente
        
        Private codigoField As Integer
        
        Private nomeField As String
        
        Public Property codigo() As Integer
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Instances are the items of ConsultaAutorizacaoResponse.autorizacoes. Every member except
    ''' valor can be absent: data is Nullable and the rest are nillable strings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class Autorizacao
        
        ''' <summary>
        ''' Because data is Nullable, a nil or missing date leaves HasValue False instead of forcing
        ''' Date.MinValue. Reading .Value while HasValue is False throws InvalidOperationException,
        ''' so test HasValue first.
        ''' </summary>
        Private dataField As System.Nullable(Of Date)
        
        Private empresaField As String
        
        Private matriculaField As String
        
        Private nomeFuncionarioField As String
        
        Private numeroAutorizacaoField As String
        
        Private numeroNotaField As String
        
        Private statusField As String
        
        ''' <summary>
        ''' Unlike data, valor is a plain Double. A missing element deserializes as 0.0, which
        ''' cannot be told apart from a genuine zero amount.
        ''' </summary>
        Private valorField As Double
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property data() As System.Nullable(Of Date)
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property empresa() As String
            Get
                Return Me.empresaField
            End Get
            Set
                Me.empresaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property matricula() As String
            Get
                Return Me.matriculaField
            End Get
            Set
                Me.matriculaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nomeFuncionario() As String
            Get
                Return Me.nomeFuncionarioField
            End Get
            Set
                Me.nomeFuncionarioField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property numeroAutorizacao() As String
            Get
                Return Me.numeroAutorizacaoField
            End Get
            Set
                Me.numeroAutorizacaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property numeroNota() As String
            Get
                Return Me.numeroNotaField
            End Get
            Set
                Me.numeroNotaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        Public Property valor() As Double
            Get
                Return Me.valorField
            End Get
            Set
                Me.valorField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' id is Nullable(Of Integer), the same type as ProdutoV2.idGrupoProduto. Comparing the two
    ''' with = in Visual Basic yields a Nullable Boolean that is Nothing when either side is empty,
    ''' and an If treats that as False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class GrupoProduto
        
        Private descricaoField As String
        
        ''' <summary>
        ''' Nothing means the id element was nil or absent. That differs from 0, which is a real
        ''' value and serializes as such.
        ''' </summary>
        Private idField As System.Nullable(Of Integer)
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                Me.descricaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property id() As System.Nullable(Of Integer)
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' ProdutoV2 mixes plain value types, which are always written and default to zero, with
    ''' Nullable ones, which can be absent. For the nullable price and subtotal members, a reader
    ''' must treat HasValue False as "not supplied" rather than as 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class ProdutoV2
        
        ''' <summary>
        ''' codigoBarra is a Long because Integer.MaxValue, 2147483647, has only 10 digits. A
        ''' 13-digit number such as 7891234567890 overflows Integer but fits in Long, whose ceiling
        ''' has 19 digits. As a number, leading zeros are not kept.
        ''' </summary>
        Private codigoBarraField As Long
        
        ''' <summary>
        ''' codigoFabricante is a plain Integer, so it is always written and reads 0 when the
        ''' element is absent.
        ''' </summary>
        Private codigoFabricanteField As Integer
        
        Private descricaoField As String
        
        Private fabricanteField As String
        
        Private idGrupoProdutoField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' porcentagemDesconto is the only Nullable Double here that is not a price or subtotal. A
        ''' missing value stays Nothing instead of becoming 0.
        ''' </summary>
        Private porcentagemDescontoField As System.Nullable(Of Double)
        
        ''' <summary>
        ''' precoBrutoLoja is a plain Double, unlike the three nullable precoLiquido members, so it
        ''' is always sent even when it was never set.
        ''' </summary>
        Private precoBrutoLojaField As Double
        
        Private precoLiquidoAdministradoraField As System.Nullable(Of Double)
        
        Private precoLiquidoFinalField As System.Nullable(Of Double)
        
        Private precoLiquidoLojaField As System.Nullable(Of Double)
        
        ''' <summary>
        ''' quantidade is a Double rather than an Integer, so a fractional quantity such as 1.5
        ''' passes through unchanged.
        ''' </summary>
        Private quantidadeField As Double
        
        Private statusProdutoField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' The class computes nothing. For example, quantidade 2 with precoLiquidoFinal 10 does not
        ''' set subTotalLiquidoFinal to 20; each subtotal holds only what was assigned or received.
        ''' </summary>
        Private subTotalLiquidoAdministradoraField As System.Nullable(Of Double)
        
        Private subTotalLiquidoFinalField As System.Nullable(Of Double)
        
        Private subTotalLiquidoLojaField As System.Nullable(Of Double)
        
        ''' <summary>
        ''' Assigning codigoBarra from text under Option Strict On needs an explicit conversion such
        ''' as CLng. A value outside the Long range throws OverflowException.
        ''' </summary>
        Public Property codigoBarra() As Long
            Get
                Return Me.codigoBarraField
            End Get
            Set
                Me.codigoBarraField = value
            End Set
        End Property
        
        Public Property codigoFabricante() As Integer
            Get
                Return Me.codigoFabricanteField
            End Get
            Set
                Me.codigoFabricanteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                Me.descricaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property fabricante() As String
            Get
                Return Me.fabricanteField
            End Get
            Set
                Me.fabricanteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property idGrupoProduto() As System.Nullable(Of Integer)
            Get
                Return Me.idGrupoProdutoField
            End Get
            Set
                Me.idGrupoProdutoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property porcentagemDesconto() As System.Nullable(Of Double)
            Get
                Return Me.porcentagemDescontoField
            End Get
            Set
                Me.porcentagemDescontoField = value
            End Set
        End Property
        
        Public Property precoBrutoLoja() As Double
            Get
                Return Me.precoBrutoLojaField
            End Get
            Set
                Me.precoBrutoLojaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property precoLiquidoAdministradora() As System.Nullable(Of Double)
            Get
                Return Me.precoLiquidoAdministradoraField
            End Get
            Set
                Me.precoLiquidoAdministradoraField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property precoLiquidoFinal() As System.Nullable(Of Double)
            Get
                Return Me.precoLiquidoFinalField
            End Get
            Set
                Me.precoLiquidoFinalField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property precoLiquidoLoja() As System.Nullable(Of Double)
            Get
                Return Me.precoLiquidoLojaField
            End Get
            Set
                Me.precoLiquidoLojaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No relation between quantidade and the subtotal properties is enforced when values are
        ''' assigned.
        ''' </summary>
        Public Property quantidade() As Double
            Get
                Return Me.quantidadeField
            End Get
            Set
                Me.quantidadeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property statusProduto() As System.Nullable(Of Integer)
            Get
                Return Me.statusProdutoField
            End Get
            Set
                Me.statusProdutoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property subTotalLiquidoAdministradora() As System.Nullable(Of Double)
            Get
                Return Me.subTotalLiquidoAdministradoraField
            End Get
            Set
                Me.subTotalLiquidoAdministradoraField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property subTotalLiquidoFinal() As System.Nullable(Of Double)
            Get
                Return Me.subTotalLiquidoFinalField
            End Get
            Set
                Me.subTotalLiquidoFinalField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property subTotalLiquidoLoja() As System.Nullable(Of Double)
            Get
                Return Me.subTotalLiquidoLojaField
            End Get
            Set
                Me.subTotalLiquidoLojaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' BaseConversationData is MustInherit and has no members. It serves as the common declared
    ''' type for the request and response classes. Each SoapInclude names a derived type that the
    ''' serializer must know in advance. A new class used through this base must be added to the
    ''' list; otherwise serialization fails with an InvalidOperationException saying the type was
    ''' not expected. The SoapType namespace here differs from the one on the other classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS"),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(ConsultarTabelaConveniosResponse)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(CancelarTransacaoResponse)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(CancelarTransacaoRequest)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(ConsultaClienteResponse)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(ConsultaClienteRequest)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(ConfirmarVendaResponseV2)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(ConfirmarVendaRequestV2)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(ConsultaAutorizacaoResponse)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(ConsultaAutorizacaoRequest)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(ConsultarTabelaGruposProdutoResponse)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(AutorizacaoResponseV2)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(AutorizacaoRequestV2)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(EncerrarTransacaoResponse)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(EncerrarTransacaoRequestV2))>  _
    Public MustInherit Class BaseConversationData
    End Class
    
    ''' <summary>
    ''' The convenios array can arrive as Nothing when its element is nil or missing, or as a
    ''' zero-length array. Test for both before indexing or reading Length.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class ConsultarTabelaConveniosResponse
        Inherits BaseConversationData
        
        ''' <summary>
        ''' The property stores and returns this array reference as is. A caller who changes an item
        ''' changes it for every holder of the same response object.
        ''' </summary>
        Private conveniosField() As Convenio
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property convenios() As Convenio()
            Get
                Return Me.conveniosField
            End Get
            Set
                Me.conveniosField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class CancelarTransacaoResponse
        Inherits BaseConversationData
        
        ''' <summary>
        ''' sucesso is a plain Boolean, so a response without this element deserializes as False. A
        ''' missing value therefore reads the same as an explicit False.
        ''' </summary>
        Private sucessoField As Boolean
        
        Public Property sucesso() As Boolean
            Get
                Return Me.sucessoField
            End Get
            Set
                Me.sucessoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class CancelarTransacaoRequest
        Inherits BaseConversationData
        
        ''' <summary>
        ''' Both members are nillable strings, and the class requires neither. An instance with both
        ''' left Nothing still serializes, as two nil elements.
        ''' </summary>
        Private motivoField As String
        
        ''' <summary>
        ''' nsuAutorizacao is a String, the same type as ConfirmarVendaResponseV2.nsuAutorizacao, so
        ''' that value can be assigned here directly without conversion.
        ''' </summary>
        Private nsuAutorizacaoField As String
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property motivo() As String
            Get
                Return Me.motivoField
            End Get
            Set
                Me.motivoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nsuAutorizacao() As String
            Get
                Return Me.nsuAutorizacaoField
            End Get
            Set
                Me.nsuAutorizacaoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' ConsultaClienteResponse is a flat record with three nested arrays and two Boolean flags.
    ''' Each member is filled independently from its own element, and nothing ties the array
    ''' contents to the flags or the numeric fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class ConsultaClienteResponse
        Inherits BaseConversationData
        
        Private cartaoFidelidadeField As String
        
        ''' <summary>
        ''' cnpjFilialConvenio is a Long, while Convenio.cnpj is a String. As a number, leading
        ''' zeros disappear: the text "0123" and the Long 123 hold the same digits. To compare the
        ''' two forms, format the Long to a fixed width instead of calling a plain ToString.
        ''' </summary>
        Private cnpjFilialConvenioField As Long
        
        Private codigoClienteField As String
        
        Private codigoConvenioField As Integer
        
        Private codigoFilialConvenioField As Integer
        
        Private cpfField As String
        
        ''' <summary>
        ''' dependentes is the same array reference received from the serializer. It may be Nothing
        ''' or empty, and changing its items affects every holder of this response.
        ''' </summary>
        Private dependentesField() As Dependente
        
        Private enderecoBairroField As String
        
        Private enderecoCEPField As String
        
        Private enderecoCidadeField As String
        
        Private enderecoComplementoField As String
        
        Private enderecoEstadoField As String
        
        Private enderecoLogradouroField As String
        
        Private enderecoLogradouroNumeroField As String
        
        ''' <summary>
        ''' integradoFidelidade has three states: True, False, or Nothing when the element is nil or
        ''' absent. An If on it treats Nothing as False, so test HasValue when the difference
        ''' matters.
        ''' </summary>
        Private integradoFidelidadeField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' limite and saldoDisponivel are separate Doubles with no relation enforced. For example,
        ''' saldoDisponivel 500 with limite 300 is stored without complaint.
        ''' </summary>
        Private limiteField As Double
        
        Private matriculaClienteField As String
        
        Private mensagemUsuarioField As String
        
        Private nomeClienteField As String
        
        Private nomeConvenioField As String
        
        Private nomeFilialConvenioField As String
        
        Private numeroMaximoParcelasField As Integer
        
        ''' <summary>
        ''' porcentagemPagamentoVista is a plain Double, so it reads 0.0 when the element is absent,
        ''' and its decimal values are held only approximately.
        ''' </summary>
        Private porcentagemPagamentoVistaField As Double
        
        Private saldoDisponivelField As Double
        
        ''' <summary>
        ''' selecaoNomesPossuiMais is a plain Boolean that defaults to False when its element is
        ''' missing, and it is not derived from the length of selecaoPorNome.
        ''' </summary>
        Private selecaoNomesPossuiMaisField As Boolean
        
        ''' <summary>
        ''' selecaoPorNome may be Nothing even when solicitarSelecaoNome is True, because the two
        ''' are set independently. Check the array before iterating it.
        ''' </summary>
        Private selecaoPorNomeField() As RegistroCliente
        
        ''' <summary>
        ''' solicitarSelecaoNome is a plain Boolean, so a response without this element reads as
        ''' False.
        ''' </summary>
        Private solicitarSelecaoNomeField As Boolean
        
        ''' <summary>
        ''' subsidios can be Nothing, empty or filled. The property returns the stored array
        ''' reference itself, not a copy.
        ''' </summary>
        Private subsidiosField() As Subsidio
        
        Private telefoneComplementoField As String
        
        Private telefoneDDDField As String
        
        Private telefoneNumeroField As String
        
        Private telefoneRamalField As String
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property cartaoFidelidade() As String
            Get
                Return Me.cartaoFidelidadeField
            End Get
            Set
                Me.cartaoFidelidadeField = value
            End Set
        End Property
        
        Public Property cnpjFilialConvenio() As Long
            Get
                Return Me.cnpjFilialConvenioField
            End Get
            Set
                Me.cnpjFilialConvenioField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property codigoCliente() As String
            Get
                Return Me.codigoClienteField
            End Get
            Set
                Me.codigoClienteField = value
            End Set
        End Property
        
        Public Property codigoConvenio() As Integer
            Get
                Return Me.codigoConvenioField
            End Get
            Set
                Me.codigoConvenioField = value
            End Set
        End Property
        
        Public Property codigoFilialConvenio() As Integer
            Get
                Return Me.codigoFilialConvenioField
            End Get
            Set
                Me.codigoFilialConvenioField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property cpf() As String
            Get
                Return Me.cpfField
            End Get
            Set
                Me.cpfField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dependentes() As Dependente()
            Get
                Return Me.dependentesField
            End Get
            Set
                Me.dependentesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property enderecoBairro() As String
            Get
                Return Me.enderecoBairroField
            End Get
            Set
                Me.enderecoBairroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property enderecoCEP() As String
            Get
                Return Me.enderecoCEPField
            End Get
            Set
                Me.enderecoCEPField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property enderecoCidade() As String
            Get
                Return Me.enderecoCidadeField
            End Get
            Set
                Me.enderecoCidadeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property enderecoComplemento() As String
            Get
                Return Me.enderecoComplementoField
            End Get
            Set
                Me.enderecoComplementoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property enderecoEstado() As String
            Get
                Return Me.enderecoEstadoField
            End Get
            Set
                Me.enderecoEstadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property enderecoLogradouro() As String
            Get
                Return Me.enderecoLogradouroField
            End Get
            Set
                Me.enderecoLogradouroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property enderecoLogradouroNumero() As String
            Get
                Return Me.enderecoLogradouroNumeroField
            End Get
            Set
                Me.enderecoLogradouroNumeroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property integradoFidelidade() As System.Nullable(Of Boolean)
            Get
                Return Me.integradoFidelidadeField
            End Get
            Set
                Me.integradoFidelidadeField = value
            End Set
        End Property
        
        Public Property limite() As Double
            Get
                Return Me.limiteField
            End Get
            Set
                Me.limiteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property matriculaCliente() As String
            Get
                Return Me.matriculaClienteField
            End Get
            Set
                Me.matriculaClienteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property mensagemUsuario() As String
            Get
                Return Me.mensagemUsuarioField
            End Get
            Set
                Me.mensagemUsuarioField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nomeCliente() As String
            Get
                Return Me.nomeClienteField
            End Get
            Set
                Me.nomeClienteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nomeConvenio() As String
            Get
                Return Me.nomeConvenioField
            End Get
            Set
                Me.nomeConvenioField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nomeFilialConvenio() As String
            Get
                Return Me.nomeFilialConvenioField
            End Get
            Set
                Me.nomeFilialConvenioField = value
            End Set
        End Property
        
        ''' <summary>
        ''' numeroMaximoParcelas is a plain Integer that reads 0 when its element is absent. It is
        ''' not checked against ConfirmarVendaRequestV2.numeroParcelas anywhere in these classes.
        ''' </summary>
        Public Property numeroMaximoParcelas() As Integer
            Get
                Return Me.numeroMaximoParcelasField
            End Get
            Set
                Me.numeroMaximoParcelasField = value
            End Set
        End Property
        
        Public Property porcentagemPagamentoVista() As Double
            Get
                Return Me.porcentagemPagamentoVistaField
            End Get
            Set
                Me.porcentagemPagamentoVistaField = value
            End Set
        End Property
        
        Public Property saldoDisponivel() As Double
            Get
                Return Me.saldoDisponivelField
            End Get
            Set
                Me.saldoDisponivelField = value
            End Set
        End Property
        
        Public Property selecaoNomesPossuiMais() As Boolean
            Get
                Return Me.selecaoNomesPossuiMaisField
            End Get
            Set
                Me.selecaoNomesPossuiMaisField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property selecaoPorNome() As RegistroCliente()
            Get
                Return Me.selecaoPorNomeField
            End Get
            Set
                Me.selecaoPorNomeField = value
            End Set
        End Property
        
        Public Property solicitarSelecaoNome() As Boolean
            Get
                Return Me.solicitarSelecaoNomeField
            End Get
            Set
                Me.solicitarSelecaoNomeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property subsidios() As Subsidio()
            Get
                Return Me.subsidiosField
            End Get
            Set
                Me.subsidiosField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property telefoneComplemento() As String
            Get
                Return Me.telefoneComplementoField
            End Get
            Set
                Me.telefoneComplementoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property telefoneDDD() As String
            Get
                Return Me.telefoneDDDField
            End Get
            Set
                Me.telefoneDDDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property telefoneNumero() As String
            Get
                Return Me.telefoneNumeroField
            End Get
            Set
                Me.telefoneNumeroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property telefoneRamal() As String
            Get
                Return Me.telefoneRamalField
            End Get
            Set
                Me.telefoneRamalField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Both members are optional strings, and neither is required. A request with both left Nothing
    ''' serializes as two nil elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class ConsultaClienteRequest
        Inherits BaseConversationData
        
        Private codigoClienteField As String
        
        Private identificacaoClienteField As String
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property codigoCliente() As String
            Get
                Return Me.codigoClienteField
            End Get
            Set
                Me.codigoClienteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property identificacaoCliente() As String
            Get
                Return Me.identificacaoClienteField
            End Get
            Set
                Me.identificacaoClienteField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' linhasComprovante holds one String per item. String.Join throws ArgumentNullException when
    ''' given a Nothing array, so check the array before joining its lines for display.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class ConfirmarVendaResponseV2
        Inherits BaseConversationData
        
        Private linhasComprovanteField() As String
        
        Private nsuAutorizacaoField As String
        
        ''' <summary>
        ''' nsuPreAutorizacao is a String, the same type as
        ''' ConfirmarVendaRequestV2.nsuPreAutorizacao, so the value can be copied between the two
        ''' without conversion.
        ''' </summary>
        Private nsuPreAutorizacaoField As String
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property linhasComprovante() As String()
            Get
                Return Me.linhasComprovanteField
            End Get
            Set
                Me.linhasComprovanteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nsuAutorizacao() As String
            Get
                Return Me.nsuAutorizacaoField
            End Get
            Set
                Me.nsuAutorizacaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nsuPreAutorizacao() As String
            Get
                Return Me.nsuPreAutorizacaoField
            End Get
            Set
                Me.nsuPreAutorizacaoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' numeroCupomFiscal and numeroParcelas are plain Integers and valorTotalVenda is a plain
    ''' Double. All three are always written and send 0 if never assigned; only the three strings
    ''' can be nil.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class ConfirmarVendaRequestV2
        Inherits BaseConversationData
        
        Private codigoClienteField As String
        
        Private nsuPreAutorizacaoField As String
        
        Private numeroCupomFiscalField As Integer
        
        ''' <summary>
        ''' numeroParcelas is not checked against any maximum here. For example, 12 can be set even
        ''' when a prior ConsultaClienteResponse carried numeroMaximoParcelas 6.
        ''' </summary>
        Private numeroParcelasField As Integer
        
        Private senhaClienteField As String
        
        ''' <summary>
        ''' valorTotalVenda is a binary Double. Adding 0.1 and 0.2 gives 0.30000000000000004, so a
        ''' total built by summing amounts may differ slightly from the exact decimal.
        ''' </summary>
        Private valorTotalVendaField As Double
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property codigoCliente() As String
            Get
                Return Me.codigoClienteField
            End Get
            Set
                Me.codigoClienteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nsuPreAutorizacao() As String
            Get
                Return Me.nsuPreAutorizacaoField
            End Get
            Set
                Me.nsuPreAutorizacaoField = value
            End Set
        End Property
        
        Public Property numeroCupomFiscal() As Integer
            Get
                Return Me.numeroCupomFiscalField
            End Get
            Set
                Me.numeroCupomFiscalField = value
            End Set
        End Property
        
        Public Property numeroParcelas() As Integer
            Get
                Return Me.numeroParcelasField
            End Get
            Set
                Me.numeroParcelasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property senhaCliente() As String
            Get
                Return Me.senhaClienteField
            End Get
            Set
                Me.senhaClienteField = value
            End Set
        End Property
        
        Public Property valorTotalVenda() As Double
            Get
                Return Me.valorTotalVendaField
            End Get
            Set
                Me.valorTotalVendaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' ConsultaAutorizacaoResponse wraps a single array of Autorizacao. Summing valor across its
    ''' items carries Double rounding, and any sort by data must decide where items without a date
    ''' belong.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Public Class ConsultaAutorizacaoResponse
        Inherits BaseConversationData
        
        ''' <summary>
        ''' autorizacoes may be Nothing or zero-length, and the property hands back this same array
        ''' reference rather than a copy.
        ''' </summary>
        Private autorizacoesField() As Autorizacao
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property autorizacoes() As Autorizacao()
            Get
                Return Me.autorizacoesField
            End Get
            Set
                Me.autorizacoesField = value
            End Set
        End Property
    End Class
    
End Namespace
