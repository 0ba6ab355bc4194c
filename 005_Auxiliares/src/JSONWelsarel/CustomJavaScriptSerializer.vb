Imports System.Reflection
Namespace JSONWelsarel
''' <summary>
''' Base for types that serialize themselves. Each subclass is its own JavaScriptConverter, and
''' constructing any instance registers that subclass for JsonSerialize and JsonDeserialize.
''' </summary>
Public MustInherit Class CustomJavaScriptSerializer
    Inherits System.Web.Script.Serialization.JavaScriptConverter

    Private _ClassAttribute As JsonClassAttribute
    Private Shared dicconvertersToRegister As New Dictionary(Of Type, CustomJavaScriptSerializer)
    Private Shared ReadOnly sync As New Object

    Public Shared ReadOnly Property ConvertersToRegister As IEnumerable(Of CustomJavaScriptSerializer)
        Get
            SyncLock sync
                Return dicconvertersToRegister.Values.ToList()
            End SyncLock
        End Get
    End Property

    Protected Property ClassAttribute() As JsonClassAttribute
        Get
            Return _ClassAttribute
        End Get
        Set(value As JsonClassAttribute)
            _ClassAttribute = value
        End Set
    End Property

    ''' <summary>
    ''' Only the first instance of each subclass is registered and used as its converter; later
    ''' instances return early. A type that was never instantiated has no converter.
    ''' </summary>
    Public Sub New()
        Dim converterType = Me.GetType()

        SyncLock sync
            ' Checked under the lock so that two threads constructing the same type register a single
            ' instance, and no thread reads the dictionary while another writes it.
            If dicconvertersToRegister.ContainsKey(converterType) Then
                Return
            End If

            ' Looked up with inheritance, so a JsonClassAttribute on a base class applies to
            ' subclasses. Without one, the defaults apply: the first letter is lower-cased and
            ' null values are skipped.
            Me.ClassAttribute = TryCast(Me.GetType().GetCustomAttributes(GetType(JsonClassAttribute), True).FirstOrDefault(), JsonClassAttribute)
            If Me.ClassAttribute Is Nothing Then
                Me.ClassAttribute = New JsonClassAttribute()
            End If

            dicconvertersToRegister.Item(converterType) = Me
        End SyncLock
    End Sub

#Region "--- Public Shared Serialization / Deserialization Methods ---"

    Public Shared Function JsonSerialize(ByVal obj As Object) As String
        ' Tenter de registrer tous les convertir disponible dans le serialiser
        Dim serializer As New System.Web.Script.Serialization.JavaScriptSerializer
        serializer.RegisterConverters(CustomJavaScriptSerializer.ConvertersToRegister)
        'A ne pas oubliez : Attriber une valeur max de la taille Json
        serializer.MaxJsonLength = Int32.MaxValue

        Return serializer.Serialize(obj)
    End Function

    Public Shared Function JsonDeserialize(ByVal input As String, ByVal targetType As Type) As Object
        ' Tenter de registrer tous les convertir disponible dans le serialiser
        Dim serializer As New System.Web.Script.Serialization.JavaScriptSerializer
        serializer.RegisterConverters(CustomJavaScriptSerializer.ConvertersToRegister)
		'A ne pas oubliez : Attriber une valeur max de la taille Json
        serializer.MaxJsonLength = Int32.MaxValue

        Return serializer.Deserialize(input, targetType)
    End Function

    Public Shared Function JsonDeserialize(Of T)(ByVal input As String) As T
        Return CType(JsonDeserialize(input, GetType(T)), T)
    End Function

#End Region

#Region "--- Public Instance Serialization Methods ---"

    ''' <summary>
    ''' This works because constructing Me registered this type's converter.
    ''' </summary>
    Public Function ToJson() As String
        Return JsonSerialize(Me)
    End Function

#End Region

#Region "--- Inherited From JavaScriptConverter ---"
    ''' <summary>
    ''' Marked so this property of the converter counts as ignored and is not written into the
    ''' object's JSON.
    ''' </summary>
    <System.Web.Script.Serialization.ScriptIgnore>
    Public Overrides ReadOnly Property SupportedTypes() As IEnumerable(Of Type)
        Get
            ' The converter handles only its own exact type, not subclasses or other types.
            Return New System.Collections.ObjectModel.ReadOnlyCollection(Of Type)(New List(Of Type)(New Type() {Me.GetType()}))
        End Get
    End Property

    ''' <summary>
    ''' Serialize an object
    ''' </summary>
    ''' <param name="obj">Object to serialize</param>
    ''' <param name="serializer">JavaScriptSerializer that is serializing this object</param>
    ''' <returns>Dictionary of Values indexed by Property Name for the Object to be serialized </returns>
    ''' <remarks>Based on the JavaScript Serializer Base object
    ''' This implementation uses reflection against all of the public
    ''' properties in the object and serializes both object and property
    ''' name based on the attributes.
    ''' </remarks>
    Public Overrides Function Serialize(ByVal obj As Object, ByVal serializer As System.Web.Script.Serialization.JavaScriptSerializer) As System.Collections.Generic.IDictionary(Of String, Object)

        Dim results = New Dictionary(Of String, Object)()

        ' A null object yields an empty dictionary, which is written as "{}".
        If obj Is Nothing Then
            Return results
        End If

        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.[Public]
        ' Properties come from the converter's type. SupportedTypes is that same type, so they are
        ' the object's own properties.
        Dim properties = Me.GetType().GetProperties(flags)
        For Each [property] In properties
            Dim serializedProperty = GetSerializedProperty(obj, [property])
            If Not String.IsNullOrEmpty(serializedProperty.Key) Then
                ' Skipped properties come back with a Nothing key. If two properties map to the
                ' same name, the later one wins.
                results.Item(serializedProperty.Key) = serializedProperty.Value
            End If
        Next
        Return results
    End Function

    ''' <summary>
    ''' Deserialize a set of name/value pairs to your object
    ''' </summary>
    ''' <param name="dictionary">Name/value pair object</param>
    ''' <param name="type">The type of the object to be deserialized</param>
    ''' <param name="serializer">JsonSerializer invoking this method</param>
    ''' <returns>De-serialized object</returns>
    ''' <remarks>Based on the JavaScript Serializer Base object
    ''' This implementation uses reflection against all of the public
    ''' properties in object and de-serializes both object and property
    ''' based on the attributes.
    ''' </remarks>
    Public Overrides Function Deserialize(ByVal dictionary As System.Collections.Generic.IDictionary(Of String, Object), ByVal type As System.Type, ByVal serializer As System.Web.Script.Serialization.JavaScriptSerializer) As Object
        If dictionary Is Nothing Then
            Throw New ArgumentNullException("dictionary")
        End If
        If type Is Nothing Then
            Throw New ArgumentNullException("type")
        End If
        If serializer Is Nothing Then
            Throw New ArgumentNullException("serializer")
        End If

        ' This needs a public parameterless constructor, and creating the instance also runs the
        ' registering constructor.
        Dim result = Activator.CreateInstance(type)

        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.[Public]
        Dim properties = Me.GetType().GetProperties(flags)

        For Each [property] In properties
            SetDerializedProperty(result, [property], dictionary, serializer)
        Next

        Return result
    End Function

    Protected Overridable Function GetSerializedProperty(ByVal obj As Object, ByVal [property] As PropertyInfo) As KeyValuePair(Of String, Object)
        Dim emptyKvp As New KeyValuePair(Of String, Object)
        If [property] Is Nothing OrElse Not [property].CanRead Then
            Return emptyKvp
        End If

        Dim propertyValue As Object = [property].GetValue(obj)

        ' Nulls are dropped before the attribute is read. When SerializeNullValues is True, a null
        ' still passes through the Ignored check and is written as null.
        If propertyValue Is Nothing AndAlso Not ClassAttribute.SerializeNullValues Then
            Return emptyKvp
        End If

        Dim propertyAttribute As JsonPropertyAttribute = GetJsonPropertyAttribute([property])
        If propertyAttribute Is Nothing OrElse propertyAttribute.Ignored Then
            Return emptyKvp
        End If

        ' Only a non-null value is converted, so a null stays null.
        If propertyValue IsNot Nothing AndAlso propertyAttribute.UseToString Then
            propertyValue = propertyValue.ToString()
        End If

        Dim propertyKey As String = propertyAttribute.PropertyName

        Return New KeyValuePair(Of String, Object)(propertyKey, propertyValue)
    End Function

    Public Overridable Sub SetDerializedProperty(ByVal obj As Object, ByVal [property] As PropertyInfo, ByVal dictionary As IDictionary(Of String, Object), ByVal serializer As System.Web.Script.Serialization.JavaScriptSerializer)
        If obj Is Nothing OrElse [property] Is Nothing OrElse Not [property].CanWrite OrElse
           dictionary Is Nothing OrElse serializer Is Nothing Then

            Return

        End If

        Dim propertyAttribute As JsonPropertyAttribute = GetJsonPropertyAttribute([property])
        ' UseToString works one way only. Such properties are never read back, because the string
        ' form cannot be converted to the property type.
        If propertyAttribute Is Nothing OrElse propertyAttribute.Ignored OrElse propertyAttribute.UseToString Then
            Return
        End If

        Dim propertyKey As String = propertyAttribute.PropertyName
        ' A missing key leaves the value set by the constructor.
        If Not dictionary.ContainsKey(propertyKey) Then
            Return
        End If

        Dim valueFromJson = dictionary.Item(propertyKey)

        ' ConvertToType goes through the same serializer, so nested registered types use their own
        ' converters.
        Dim convertedValue = serializer.ConvertToType(valueFromJson, [property].PropertyType)

        [property].SetValue(obj, convertedValue)
    End Sub

#End Region

#Region "GetJsonPropertyAttribute"


    Protected Function GetJsonPropertyAttribute(ByVal [property] As PropertyInfo) As JsonPropertyAttribute
        If [property] Is Nothing Then
            Throw New ArgumentNullException("property")
        End If

        Dim objAttributes() As Object = [property].GetCustomAttributes(True)
        Dim propertyAttribute As JsonPropertyAttribute = Nothing
        Dim ignoredWithScript As Boolean = False

        For Each objAttribute In objAttributes
            ' ScriptIgnore counts as Ignored, the same as JsonProperty with Ignored set to True.
            If TypeOf objAttribute Is System.Web.Script.Serialization.ScriptIgnoreAttribute Then
                ignoredWithScript = True
            End If

            If TypeOf objAttribute Is JsonPropertyAttribute Then
                propertyAttribute = DirectCast(objAttribute, JsonPropertyAttribute)
            End If
        Next

        Dim returnedAttribute = If(propertyAttribute, New JsonPropertyAttribute())

        returnedAttribute.Ignored = returnedAttribute.Ignored Or ignoredWithScript

        If String.IsNullOrWhiteSpace(returnedAttribute.PropertyName) Then
            returnedAttribute.PropertyName = [property].Name
        End If

        ' Only names taken from the property itself are lower-cased, and an explicit PropertyName
        ' is kept as written. For example, CodigoCliente becomes "codigoCliente" and X becomes
        ' "x", but JsonProperty("Nome") stays "Nome".
        If Not ClassAttribute.DoNotLowerCaseFirstLetter Then
            If propertyAttribute Is Nothing OrElse String.IsNullOrWhiteSpace(propertyAttribute.PropertyName) Then
                Dim propertyKey As String = returnedAttribute.PropertyName.Substring(0, 1).ToLowerInvariant()
                If returnedAttribute.PropertyName.Length > 1 Then
                    propertyKey += returnedAttribute.PropertyName.Substring(1)
                End If
                returnedAttribute.PropertyName = propertyKey
            End If
        End If

        Return returnedAttribute
    End Function
#End Region

End Class

<AttributeUsage(AttributeTargets.Class)>
Public Class JsonClassAttribute
    Inherits Attribute
    ''' <summary>
    ''' Indicates if First letter of the property would not be converted to the lower case
    ''' </summary>
    ''' <returns>
    ''' True if First letter of the property would not be converted to the lower case
    ''' False if First letter of the property would be converted to the lower case
    ''' </returns>
    Public Property DoNotLowerCaseFirstLetter() As Boolean

    ''' <summary>
    ''' If True, serialization of properties who's value is null is not skipped
    ''' </summary>
    ''' <returns>If True, serialization of properties who's value is null is not skipped</returns>
    Public Property SerializeNullValues() As Boolean
End Class

<AttributeUsage(AttributeTargets.[Property])>
Public Class JsonPropertyAttribute
    Inherits Attribute
    ''' <summary>
    ''' Defines if the property is ignored during
    ''' JSON serialization and deserialization.
    ''' </summary>
    ''' <returns></returns>
    Public Property Ignored() As Boolean

    ''' <summary>
    ''' Defines the name that represents the property in the JSON
    ''' content passed back and forth. If null uses the property name.
    ''' </summary>
    ''' <returns></returns>
    Public Property PropertyName() As String

    ''' <summary>
    ''' Forces ToString() to be called on the property value
    ''' and for that to be used as the property value. Applies
    ''' to serilization only.
    ''' </summary>
    ''' <returns></returns>
    Public Property UseToString() As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String)
        Me.PropertyName = name
    End Sub
End Class
End Namespace
