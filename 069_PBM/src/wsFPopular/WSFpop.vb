' Defines six SOAP-encoded data-transfer classes that carry medication line items and the
' container objects built around them. MedicamentoDTO is the item type, and each of the other five
' classes holds an array of MedicamentoDTO next to its own string and date fields, so one
' container object owns a list of items. Every class keeps each value in a private backing field
' and exposes it through a property whose setter writes the field and then raises PropertyChanged
' with that property's name. The classes share no base type or state, and no member needs a
' particular call order. XmlSerializer with SOAP encoding reads and writes them through the public
' properties.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace wsFPopular
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute(Namespace:="http://service.datasus.org/")>  _
    Public Partial Class MedicamentoDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing fields hold all state. String fields start as Nothing and Double fields start at
        ''' 0 until a setter or the serializer assigns them. Every String property in this class is
        ''' marked IsNullable, so a Nothing value is written as a nil-marked element instead of
        ''' being left out.
        ''' </summary>
        Private coCodigoBarraField As String
        
        ''' <summary>
        ''' Kept as a String, so the text is passed exactly as received and no parsing or validation
        ''' happens here.
        ''' </summary>
        Private dsUnidApresentacaoField As String
        
        Private inAutorizacaoEstornoField As String
        
        Private inAutorizacaoMedicamentoField As String
        
        ''' <summary>
        ''' The Double members carry no IsNullable attribute and cannot hold Nothing. An unset
        ''' quantity or value is therefore sent as 0, and a receiver cannot tell a real 0 from a
        ''' value that was never assigned.
        ''' </summary>
        Private qtAutorizadaField As Double
        
        Private qtDevolvidaField As Double
        
        Private qtEstornadaField As Double
        
        Private qtPrescritaField As Double
        
        Private qtSolicitadaField As Double
        
        ''' <summary>
        ''' A plain String and not an enum, so any value the service returns is accepted as it
        ''' stands. Any check against expected codes belongs to the caller.
        ''' </summary>
        Private statusTransacaoField As String
        
        Private vlPrecoSubsidiadoMSField As Double
        
        Private vlPrecoSubsidiadoPacienteField As Double
        
        Private vlPrecoSubsidiadoPacientePosEstornoField As Double
        
        Private vlPrecoVendaField As Double
        
        Private vlrSubsidiadoMSPosEstornoField As Double
        
        Private vlrTotalVendaPosEstornoField As Double
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property coCodigoBarra() As String
            Get
                ' SoapElementAttribute names no ElementName, so the property name itself becomes
                ' the element name on the wire. Renaming this property changes the message format
                ' exchanged with the service.
                Return Me.coCodigoBarraField
            End Get
            Set
                ' This setter pattern repeats throughout the document. The field is written first
                ' and the change is announced second, so a PropertyChanged handler that reads the
                ' property already sees the new value.
                Me.coCodigoBarraField = value
                ' The literal must match the property name exactly. If the property is renamed
                ' without updating this string, listeners bound by name wait for a name that never
                ' fires.
                Me.RaisePropertyChanged("coCodigoBarra")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dsUnidApresentacao() As String
            Get
                Return Me.dsUnidApresentacaoField
            End Get
            Set
                Me.dsUnidApresentacaoField = value
                Me.RaisePropertyChanged("dsUnidApresentacao")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property inAutorizacaoEstorno() As String
            Get
                Return Me.inAutorizacaoEstornoField
            End Get
            Set
                Me.inAutorizacaoEstornoField = value
                Me.RaisePropertyChanged("inAutorizacaoEstorno")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property inAutorizacaoMedicamento() As String
            Get
                Return Me.inAutorizacaoMedicamentoField
            End Get
            Set
                Me.inAutorizacaoMedicamentoField = value
                Me.RaisePropertyChanged("inAutorizacaoMedicamento")
            End Set
        End Property
        
        '''<remarks/>
        Public Property qtAutorizada() As Double
            Get
                Return Me.qtAutorizadaField
            End Get
            Set
                ' The setter never compares the new value with the old one. For example, setting
                ' qtAutorizada to 2 and then to 2 again raises PropertyChanged twice, both times
                ' with the name "qtAutorizada".
                Me.qtAutorizadaField = value
                Me.RaisePropertyChanged("qtAutorizada")
            End Set
        End Property
        
        '''<remarks/>
        Public Property qtDevolvida() As Double
            Get
                Return Me.qtDevolvidaField
            End Get
            Set
                Me.qtDevolvidaField = value
                Me.RaisePropertyChanged("qtDevolvida")
            End Set
        End Property
        
        '''<remarks/>
        Public Property qtEstornada() As Double
            Get
                Return Me.qtEstornadaField
            End Get
            Set
                Me.qtEstornadaField = value
                Me.RaisePropertyChanged("qtEstornada")
            End Set
        End Property
        
        '''<remarks/>
        Public Property qtPrescrita() As Double
            Get
                Return Me.qtPrescritaField
            End Get
            Set
                Me.qtPrescritaField = value
                Me.RaisePropertyChanged("qtPrescrita")
            End Set
        End Property
        
        '''<remarks/>
        Public Property qtSolicitada() As Double
            Get
                Return Me.qtSolicitadaField
            End Get
            Set
                Me.qtSolicitadaField = value
                Me.RaisePropertyChanged("qtSolicitada")
            End Set
        End Property
        
        '''<remarks/>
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
        
        '''<remarks/>
        Public Property vlPrecoSubsidiadoMS() As Double
            Get
                Return Me.vlPrecoSubsidiadoMSField
            End Get
            Set
                Me.vlPrecoSubsidiadoMSField = value
                ' Each assignment raises its own event. Filling several price fields in a row
                ' produces one notification per property, never a single batched one.
                Me.RaisePropertyChanged("vlPrecoSubsidiadoMS")
            End Set
        End Property
        
        '''<remarks/>
        Public Property vlPrecoSubsidiadoPaciente() As Double
            Get
                Return Me.vlPrecoSubsidiadoPacienteField
            End Get
            Set
                Me.vlPrecoSubsidiadoPacienteField = value
                Me.RaisePropertyChanged("vlPrecoSubsidiadoPaciente")
            End Set
        End Property
        
        '''<remarks/>
        Public Property vlPrecoSubsidiadoPacientePosEstorno() As Double
            Get
                Return Me.vlPrecoSubsidiadoPacientePosEstornoField
            End Get
            Set
                Me.vlPrecoSubsidiadoPacientePosEstornoField = value
                Me.RaisePropertyChanged("vlPrecoSubsidiadoPacientePosEstorno")
            End Set
        End Property
        
        '''<remarks/>
        Public Property vlPrecoVenda() As Double
            Get
                Return Me.vlPrecoVendaField
            End Get
            Set
                Me.vlPrecoVendaField = value
                Me.RaisePropertyChanged("vlPrecoVenda")
            End Set
        End Property
        
        '''<remarks/>
        Public Property vlrSubsidiadoMSPosEstorno() As Double
            Get
                Return Me.vlrSubsidiadoMSPosEstornoField
            End Get
            Set
                ' Values after the estorno live in separate fields and are not derived from the
                ' other fields anywhere in this class. Setting one of them leaves the related
                ' fields unchanged.
                Me.vlrSubsidiadoMSPosEstornoField = value
                Me.RaisePropertyChanged("vlrSubsidiadoMSPosEstorno")
            End Set
        End Property
        
        '''<remarks/>
        Public Property vlrTotalVendaPosEstorno() As Double
            Get
                Return Me.vlrTotalVendaPosEstornoField
            End Get
            Set
                Me.vlrTotalVendaPosEstornoField = value
                Me.RaisePropertyChanged("vlrTotalVendaPosEstorno")
            End Set
        End Property
        
        ''' <summary>
        ''' This instance event satisfies INotifyPropertyChanged for observers such as data binding.
        ''' It only fires from the setters of this class, and only through RaisePropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a subclass or another part of this partial class can raise the event for
        ''' extra members. The name is passed through without any check, so any string reaches the
        ''' handlers, including one that names no property.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached. Objects the serializer builds
            ' have no subscribers yet while their properties are filled in, so those setter calls
            ' raise nothing, and no error occurs.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute(Namespace:="http://service.datasus.org/")>  _
    Public Partial Class ConfirmacaoRecebimentoDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Each container class declares its own copy of this array field and its own event. Code
        ''' that handles several of these classes has no shared base type to rely on.
        ''' </summary>
        Private arrMedicamentoDTOField() As MedicamentoDTO
        
        Private codigoRetornoField As String
        
        Private cupomVinculadoField As String
        
        Private mensagemRetornoField As String
        
        Private nuAutorizacaoField As String
        
        Private statusRecebimentoField As String
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property arrMedicamentoDTO() As MedicamentoDTO()
            Get
                ' The getter returns the stored array reference itself, not a copy. Changing an
                ' element through it alters this object's contents without raising this object's
                ' PropertyChanged.
                Return Me.arrMedicamentoDTOField
            End Get
            Set
                ' The container's event fires only when a whole array is assigned here. .NET
                ' arrays have fixed length, so adding or removing items means building a new array
                ' and setting it through this property.
                Me.arrMedicamentoDTOField = value
                Me.RaisePropertyChanged("arrMedicamentoDTO")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property codigoRetorno() As String
            Get
                Return Me.codigoRetornoField
            End Get
            Set
                Me.codigoRetornoField = value
                ' Codes and messages are plain Strings. Any value the service sends passes through
                ' without parsing, and interpreting them is left to the caller.
                Me.RaisePropertyChanged("codigoRetorno")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property cupomVinculado() As String
            Get
                Return Me.cupomVinculadoField
            End Get
            Set
                Me.cupomVinculadoField = value
                Me.RaisePropertyChanged("cupomVinculado")
            End Set
        End Property
        
        '''<remarks/>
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
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property statusRecebimento() As String
            Get
                Return Me.statusRecebimentoField
            End Get
            Set
                Me.statusRecebimentoField = value
                Me.RaisePropertyChanged("statusRecebimento")
            End Set
        End Property
        
        ''' <summary>
        ''' A handler attached to this object receives only this object's property names. It never
        ''' receives changes raised by the MedicamentoDTO items held in its array.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' This raiser duplicates the one in MedicamentoDTO, because the classes have no shared
            ' base where it could live.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute(Namespace:="http://service.datasus.org/")>  _
    Public Partial Class RecebimentoDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same array member and nuAutorizacao field as the other containers, but declared
        ''' separately. A change to the pattern has to be made in each class.
        ''' </summary>
        Private arrMedicamentoDTOField() As MedicamentoDTO
        
        Private nuAutorizacaoField As String
        
        ''' <summary>
        ''' Stored as a String, so leading zeros and any non-digit characters are kept exactly as
        ''' assigned.
        ''' </summary>
        Private nuCupomFiscalField As String
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property arrMedicamentoDTO() As MedicamentoDTO()
            Get
                Return Me.arrMedicamentoDTOField
            End Get
            Set
                ' Assigning an empty array differs from assigning Nothing. The empty array
                ' serializes as an array element with no items, while Nothing becomes a nil
                ' element because of IsNullable.
                Me.arrMedicamentoDTOField = value
                Me.RaisePropertyChanged("arrMedicamentoDTO")
            End Set
        End Property
        
        '''<remarks/>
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
        
        '''<remarks/>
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
        
        ''' <summary>
        ''' The event and raiser again repeat the MedicamentoDTO pattern, with one event instance
        ''' per object.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute(Namespace:="http://service.datasus.org/")>  _
    Public Partial Class ConfirmacaoEstornoDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The item array has the same element type as in the other containers. Items of one
        ''' container can therefore be placed in another, and they carry every MedicamentoDTO field
        ''' along.
        ''' </summary>
        Private arrMedicamentoDTOField() As MedicamentoDTO
        
        Private descMensagemErroField As String
        
        ''' <summary>
        ''' A String and not an enum, so situation codes are neither checked nor mapped here.
        ''' </summary>
        Private inSituacaoEstornoField As String
        
        Private nuEstornoField As String
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property arrMedicamentoDTO() As MedicamentoDTO()
            Get
                Return Me.arrMedicamentoDTOField
            End Get
            Set
                ' As in the other containers, replacing the array is the only change to the item
                ' list that this object reports.
                Me.arrMedicamentoDTOField = value
                Me.RaisePropertyChanged("arrMedicamentoDTO")
            End Set
        End Property
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property inSituacaoEstorno() As String
            Get
                Return Me.inSituacaoEstornoField
            End Get
            Set
                Me.inSituacaoEstornoField = value
                Me.RaisePropertyChanged("inSituacaoEstorno")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuEstorno() As String
            Get
                Return Me.nuEstornoField
            End Get
            Set
                Me.nuEstornoField = value
                Me.RaisePropertyChanged("nuEstorno")
            End Set
        End Property
        
        ''' <summary>
        ''' A separate event from the one on each contained MedicamentoDTO. Observers that need
        ''' item-level changes must subscribe to each item as well.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Raised once per setter call, and only with the literal names used in this class's
            ' setters.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute(Namespace:="http://service.datasus.org/")>  _
    Public Partial Class EstornoDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Besides the item array, this container holds only two String fields, and both serialize
        ''' as nil elements when left as Nothing.
        ''' </summary>
        Private arrMedicamentoDTOField() As MedicamentoDTO
        
        Private nuAutorizacaoField As String
        
        ''' <summary>
        ''' Kept as a String, so punctuation and leading zeros survive unchanged. No format check is
        ''' made.
        ''' </summary>
        Private nuCnpjField As String
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property arrMedicamentoDTO() As MedicamentoDTO()
            Get
                Return Me.arrMedicamentoDTOField
            End Get
            Set
                ' The assigned array is stored by reference. Later changes made to that array by
                ' the caller show up in this object without any notification.
                Me.arrMedicamentoDTOField = value
                Me.RaisePropertyChanged("arrMedicamentoDTO")
            End Set
        End Property
        
        '''<remarks/>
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
        
        '''<remarks/>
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
        
        ''' <summary>
        ''' Implements the same INotifyPropertyChanged contract as the other classes, here for the
        ''' three properties of this class.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' With no subscribers the call is harmless, so setting properties before any handler
            ' is attached is allowed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute(Namespace:="http://service.datasus.org/")>  _
    Public Partial Class ItemPesquisaDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the widest set of fields among the containers: the item array, several String
        ''' identifiers and three optional dates.
        ''' </summary>
        Private arrMedicamentoDTOField() As MedicamentoDTO
        
        Private coSolicitacaoFarmaciaField As String
        
        ''' <summary>
        ''' The date fields are Nullable(Of Date), so unlike the Double members of MedicamentoDTO
        ''' they can record that no date was given. HasValue stays False until a date is assigned.
        ''' </summary>
        Private dtAutorizacaoField As System.Nullable(Of Date)
        
        Private dtRecebimentoField As System.Nullable(Of Date)
        
        Private dtSolicitacaoField As System.Nullable(Of Date)
        
        Private nuAutorizacaoField As String
        
        ''' <summary>
        ''' Identifier fields such as this one are Strings, so formatting and leading zeros are kept
        ''' as assigned.
        ''' </summary>
        Private nuCpfField As String
        
        Private nuCrmField As String
        
        Private nuCupomFiscalField As String
        
        Private sgUfCrmField As String
        
        '''<remarks/>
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
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dtAutorizacao() As System.Nullable(Of Date)
            Get
                ' Callers must check HasValue, or compare with Nothing, before reading .Value,
                ' because .Value throws InvalidOperationException when no date is set.
                Return Me.dtAutorizacaoField
            End Get
            Set
                ' For example, assigning Nothing sets HasValue to False and still raises
                ' PropertyChanged with "dtAutorizacao". On serialization that value becomes a nil
                ' element.
                Me.dtAutorizacaoField = value
                Me.RaisePropertyChanged("dtAutorizacao")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dtRecebimento() As System.Nullable(Of Date)
            Get
                Return Me.dtRecebimentoField
            End Get
            Set
                ' Each of the three dates is independent. No ordering between solicitation,
                ' authorization and receipt dates is enforced here.
                Me.dtRecebimentoField = value
                Me.RaisePropertyChanged("dtRecebimento")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dtSolicitacao() As System.Nullable(Of Date)
            Get
                Return Me.dtSolicitacaoField
            End Get
            Set
                Me.dtSolicitacaoField = value
                Me.RaisePropertyChanged("dtSolicitacao")
            End Set
        End Property
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuCpf() As String
            Get
                Return Me.nuCpfField
            End Get
            Set
                Me.nuCpfField = value
                Me.RaisePropertyChanged("nuCpf")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nuCrm() As String
            Get
                Return Me.nuCrmField
            End Get
            Set
                Me.nuCrmField = value
                Me.RaisePropertyChanged("nuCrm")
            End Set
        End Property
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property sgUfCrm() As String
            Get
                Return Me.sgUfCrmField
            End Get
            Set
                Me.sgUfCrmField = value
                ' Stored as given, with no length or case check.
                Me.RaisePropertyChanged("sgUfCrm")
            End Set
        End Property
        
        ''' <summary>
        ''' The event covers all ten properties of this class, each reported under its own name.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected for the same reason as in the other classes, so additional partial or derived
        ''' members can reuse it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' A new PropertyChangedEventArgs is built for each call, even when no handler is
            ' attached.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
