' Defines a SOAP-serialized request object that holds prescription and pharmacy data together with
' an array of medicine entries. Each property reads and writes one private backing field, and
' every setter raises PropertyChanged with the property's own name, so any listener sees each
' change. All properties are marked nullable, so an unset value is serialized as an explicit nil
' element rather than being left out.
Namespace wsFPopular

#Region "Classes"

    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://service.datasus.org/")>
    Partial Public Class SolicitacaoDTO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Medicine entries. Replacing the array raises a change event, but changing an element
        ''' inside it does not.
        ''' </summary>
        Private arrMedicamentoDTOField() As MedicamentoDTO

        Private coSolicitacaoFarmaciaField As String

        Private dnaEstacaoField As String

        ''' <summary>
        ''' The emission date is held twice, as a nullable Date and as text, and nothing here keeps
        ''' the two in step.
        ''' </summary>
        Private dtEmissaoReceitaField As System.Nullable(Of Date)

        Private dtEmissaoReceitaAsStringField As String

        Private nuCnpjField As String

        Private nuCpfField As String

        Private nuCrmField As String

        Private sgUfCrmField As String

        ''' <summary>
        ''' IsNullable makes a Nothing array go out as a nil element instead of being omitted.
        ''' </summary>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=True)>
        Public Property arrMedicamentoDTO() As MedicamentoDTO()
            Get
                Return Me.arrMedicamentoDTOField
            End Get
            Set(value As MedicamentoDTO())
                Me.arrMedicamentoDTOField = value
                ' The event is raised after the field is stored, so handlers that read the
                ' property see the new value.
                Me.RaisePropertyChanged("arrMedicamentoDTO")
            End Set
        End Property

        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=True)>
        Public Property coSolicitacaoFarmacia() As String
            Get
                Return Me.coSolicitacaoFarmaciaField
            End Get
            Set(value As String)
                Me.coSolicitacaoFarmaciaField = value
                Me.RaisePropertyChanged("coSolicitacaoFarmacia")
            End Set
        End Property

        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=True)>
        Public Property dnaEstacao() As String
            Get
                Return Me.dnaEstacaoField
            End Get
            Set(value As String)
                Me.dnaEstacaoField = value
                Me.RaisePropertyChanged("dnaEstacao")
            End Set
        End Property

        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=True)>
        Public Property dtEmissaoReceita() As System.Nullable(Of Date)
            Get
                Return Me.dtEmissaoReceitaField
            End Get
            Set(value As System.Nullable(Of Date))
                Me.dtEmissaoReceitaField = value
                Me.RaisePropertyChanged("dtEmissaoReceita")
            End Set
        End Property

        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=True)>
        Public Property dtEmissaoReceitaAsString() As String
            Get
                Return Me.dtEmissaoReceitaAsStringField
            End Get
            Set(value As String)
                Me.dtEmissaoReceitaAsStringField = value
                Me.RaisePropertyChanged("dtEmissaoReceitaAsString")
            End Set
        End Property

        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=True)>
        Public Property nuCnpj() As String
            Get
                Return Me.nuCnpjField
            End Get
            Set(value As String)
                Me.nuCnpjField = value
                Me.RaisePropertyChanged("nuCnpj")
            End Set
        End Property

        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=True)>
        Public Property nuCpf() As String
            Get
                Return Me.nuCpfField
            End Get
            Set(value As String)
                Me.nuCpfField = value
                Me.RaisePropertyChanged("nuCpf")
            End Set
        End Property

        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=True)>
        Public Property nuCrm() As String
            Get
                Return Me.nuCrmField
            End Get
            Set(value As String)
                Me.nuCrmField = value
                Me.RaisePropertyChanged("nuCrm")
            End Set
        End Property

        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=True)>
        Public Property sgUfCrm() As String
            Get
                Return Me.sgUfCrmField
            End Get
            Set(value As String)
                Me.sgUfCrmField = value
                Me.RaisePropertyChanged("sgUfCrm")
            End Set
        End Property

        ''' <summary>
        ''' Raised for every property set, even when the new value equals the old one.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' With no handler attached, RaiseEvent does nothing, so the setters work without
        ''' listeners.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

#End Region

End Namespace
