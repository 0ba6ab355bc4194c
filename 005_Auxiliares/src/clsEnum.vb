Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization

''' <summary>
''' Manipulação de Enumeradores
''' </summary>
Public Module clsEnum

    ''' <summary>
    ''' Fills the list with (description, value) pairs, showing Key and returning Value. With iPad
    ''' &gt;= 0 each text gets a numeric prefix: iPad 2, cCaracter "0"c, value 1 gives "01 -
    ''' Contribuinte ICMS (Informar IE)". With iPad 0 the number is not padded, and -1 turns the
    ''' prefix off.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")>
    <Extension()>
    Public Sub BindWithEnum(Of T)(ByVal comboBox As Windows.Forms.ComboBox,
                             ByVal selectedValue As T, Optional iPad As Integer = -1, Optional cCaracter As Char = " "c)

        Dim typeOfEnum = GetType(T)

        ' Only enumeration types are accepted, and the check runs before any item is built.
        If Not typeOfEnum.IsEnum Then Throw New Exception("Aceito Somente Enumeradores !")

        Dim comboData As New List(Of KeyValuePair(Of String, T))
        ' This is nullable so that "no member matched" can be told apart. In that case the first
        ' item, which binding selects, stays selected.
        Dim comboSelected? As KeyValuePair(Of String, T) = Nothing

        For Each value As T In [Enum].GetValues(typeOfEnum)
            Dim sName As String = [Enum].GetName(typeOfEnum, value)
            Dim desc As String = GetDescriptionAttributeOrName(typeOfEnum.GetField(sName))
            Dim iNd As String = If(iPad > -1, DirectCast([Enum].Parse(GetType(T), sName, True), Integer).ToString(), "")
            ' Codes of -9 or below get no prefix, so -99 shows only its description. Codes must
            ' fit in Int16, or Convert.ToInt16 throws.
            desc = If(iNd <> String.Empty AndAlso Convert.ToInt16(iNd) > -9, CStr(If(iPad > 0, iNd.PadLeft(iPad, cCaracter), iNd) + " - "), "") + desc
            Dim kvp As New KeyValuePair(Of String, T)(desc, value)
            comboData.Add(kvp)

            ' When several members share one value, the last one listed is the one selected.
            If value.Equals(selectedValue) Then comboSelected = kvp
        Next

        ' These names must match the KeyValuePair properties for the binding to find them.
        comboBox.DisplayMember = "Key"
        comboBox.ValueMember = "Value"
        comboBox.DataSource = comboData

        ' The pair is found in the list by value equality, because KeyValuePair is a structure.
        If comboSelected.HasValue Then comboBox.SelectedItem = comboSelected.Value

    End Sub

    '/// <summary>
    '/// Enum de tipo T a partir dos dados contidos no List(Of KeyValuePair(Of String, T)) e "armazenados" no ComboBox.DataSource
    '/// </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")>
    <Extension()>
    Public Function [GetSelectedValue](Of T)(ByVal comboBox As Windows.Forms.ComboBox) As T
        ' The items must come from BindWithEnum with the same T. With nothing selected the pair is
        ' the default one, so the result is the value 0 even if no member has 0.
        Dim comboSelected = CType(comboBox.SelectedItem, KeyValuePair(Of String, T))
        Return CType(Convert.ChangeType(comboSelected.Value, GetType(T)), T)
    End Function

    ''' <summary>
    ''' Matches by member name, ignoring case. If selectedValue is not a defined member, nothing
    ''' matches and the selection stays as it was.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")>
    <Extension()>
    Public Sub SetSelectedValue(Of T)(ByVal comboBox As Windows.Forms.ComboBox, ByVal selectedValue As T)
        Dim typeOfEnum As Type = GetType(T)
        Dim selectedValueName As String = [Enum].GetName(typeOfEnum, selectedValue)
        For Each item As Object In comboBox.Items
            ' Items that are not KeyValuePair(Of String, T) make this cast throw.
            Dim kvp As KeyValuePair(Of String, T) = CType(item, KeyValuePair(Of String, T))
            If [Enum].GetName(typeOfEnum, kvp.Value).Equals(selectedValueName, StringComparison.CurrentCultureIgnoreCase) Then
                comboBox.SelectedItem = item
                Return
            End If
        Next
    End Sub

    '/// <summary>
    '/// Recupera o valor na propriedade Description do DescriptionAttribute. Exemplo:
    '/// <code>Public enum MyEnum As Integer
    '///     <Description("GOOD_ONE")>
    '///     GOOD = 1
    '///     <Description("BAD_ONE")>
    '///     BAD = 0
    '/// End Enum
    '/// MsgBox(GetMyEnumValue(MyEnum.GOOD))</code>
    '/// </summary>
    <Extension()>
    Public Function GetDescriptionAttributeOrName(ByVal value As [Enum]) As String
        Dim typeOfEnum As Type = value.GetType()
        Dim enumName As String = [Enum].GetName(typeOfEnum, value)
        ' value must be a defined member, since GetName gives Nothing otherwise and GetField
        ' throws.
        Return GetDescriptionAttributeOrName(typeOfEnum.GetField(enumName))
    End Function

    <Extension()>
    Public Function GetDescriptionAttributeOrName(ByVal fieldInfo As FieldInfo) As String
        ' Only the first DescriptionAttribute is read. An empty Description is returned as it is,
        ' not replaced by the name.
        Dim attr As DescriptionAttribute() = CType(fieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
        If attr.Length > 0 Then
            Return attr(0).Description
        Else
            Return fieldInfo.Name
        End If
    End Function

    '/// <summary>
    '/// Retorna TRUE se encontrar o Atributo Description no Contéudo ENUM
    '/// Ex: Dim Habilitado1 As Boolean = clsEnum.ContainsFromDescription(Of Enumerador)("Teste")
    '/// </summary>
    Public Function ContainsFromDescription(Of T)(ByVal sDescription As String) As Boolean
        Dim type = GetType(T)

        If Not type.IsEnum Then Throw New ArgumentException()

        Dim fields = type.GetFields()

        ' The comparison is exact and case-sensitive. SingleOrDefault throws if two members share
        ' one description.
        Dim var = (From fi In fields
                   From attribute In fi.GetCustomAttributes(GetType(DescriptionAttribute), False)
                   Select Field = fi, Att = attribute
                   Where CType(Att, DescriptionAttribute).Description = sDescription).SingleOrDefault()

        Return If(var IsNot Nothing, True, False)
    End Function

    '/// <summary>
    '/// Retorna TRUE se encontrar o Atributo XmlEnum no Contéudo ENUM
    '/// Ex: Dim Habilitado As Boolean = clsEnum.ContainsFromXmlAttrName(Of Enumerador)("Sequencia")
    '/// </summary>
    Public Function ContainsFromXmlAttrName(Of T)(ByVal sAttr As String) As Boolean
        ContainsFromXmlAttrName = False
        Try
            Dim fields() As FieldInfo = GetType(T).GetFields()
            For Each field In fields
                ' IsLiteral skips the instance field value__ and keeps only the members.
                If field.IsLiteral = True Then
                    ' A member without XmlEnumAttribute gives Nothing and is skipped.
                    Dim XmlNome As XmlEnumAttribute = CType(Attribute.GetCustomAttribute(field, GetType(XmlEnumAttribute)), XmlEnumAttribute)
                    ' A Name of Nothing compares equal to "" here, so members without a name are
                    ' skipped and "" never matches.
                    If XmlNome IsNot Nothing AndAlso XmlNome.Name <> String.Empty Then
                        If XmlNome.Name = sAttr Then
                            Return True
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    '/// <summary>
    '/// Retorna a possivel resposta do Enumerador, o valor ou -1
    '/// </summary>
    '/// <param name="sValue">String com Inteiro</param>
    '/// <typeparam name="T">Enumerador Destino</typeparam>
    '/// <returns>valor do Membro no enumerador (Valor) ou -1 caso Falso</returns>
    Public Function IsEnumValue(Of T)(ByVal sValue As String) As Integer
        ' -1 is also what a member with value -1 would give. Example: "9" gives 9, while "3" or
        ' "abc" gives -1.
        IsEnumValue = -1
        Try
            Dim vValue As Integer
            'verifica se o valor passado é um número inteiro e que esteja contido no enumerador 
            If Integer.TryParse(sValue, vValue) AndAlso [System].Enum.IsDefined(GetType(T), vValue) Then
                IsEnumValue = DirectCast([System].Enum.Parse(GetType(T), vValue, True), Integer)
            End If
        Catch ex As Exception
        End Try
    End Function

    '/// <summary>
    '/// Retorna a descrição do MEMBRO do ENUMERADOR na propriedade Description do DescriptionAttribute, ou a do Nome do Membro
    '/// </summary>
    Public Function ToDescriptionOrNameFromEnum(ByVal EnumConstant As [System].Enum) As String
        Try
            ' An undefined value makes ToString give digits, so GetField returns Nothing and the
            ' Catch returns "999999". Callers must treat that string as "not found".
            Dim attr As DescriptionAttribute() = CType(EnumConstant.GetType().GetField(EnumConstant.ToString()).GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
            If attr.Length > 0 Then
                Return attr(0).Description
            Else
                Return EnumConstant.ToString()
            End If
        Catch ex As Exception
            Return "999999"
        End Try
    End Function

    '/// <summary>
    '/// Retorna a COD do MEMBRO do ENUMERADOR a partir da STRING passada.
    '/// Caso não encontre -1
    '/// </summary>
    '/// <param name="sString">STRING a ser verificada</param>
    '/// <returns>INTEIRO or -1 caso NÂO ENCONTRADO</returns>
    Public Function ToCodEnumFromString(Of T)(ByVal sString As String) As Int32
        Try
            ' Parse ignores case and also accepts numeric text, so "5" gives 5 even when no member
            ' has it. A member valued -1 cannot be told apart from a failure.
            Return DirectCast([System].Enum.Parse(GetType(T), sString, True), Integer)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    '/// <summary>
    '/// Retorna o valor do Atributo Name do Membro do XmlEnumAttribute(), se existir
    '/// </summary>
    Public Function ToNameXmlAttrNameFromEnum(Of T)(ByVal pEnumVal As T) As String
        ' Nothing is caught here: a member without XmlEnumAttribute or an undefined value throws
        ' to the caller.
        Return CType(pEnumVal.GetType().GetField(pEnumVal.ToString()).GetCustomAttributes(GetType(XmlEnumAttribute), False)(0), XmlEnumAttribute).Name
    End Function

    '/// <summary>
    '/// Retorna o valor do Atributo Name do Membro do XmlEnumAttribute(), se existir
    '/// </summary>
    '/// <param name="Enums">Tipo do enumerador (Typeof())</param>
    '/// <param name="pEnumVal">Valor Encontrado no Enumerador</param>
    Public Function ToNameXmlAttrNameFromType(ByVal Enums As Type, ByVal pEnumVal As [System].Enum) As String
        Dim fields() As FieldInfo = Enums.GetFields()
        Dim sRetorno As String = ""
        For Each field As FieldInfo In fields
            If field.IsLiteral Then
                If field.GetValue(Nothing) = pEnumVal Then
                    ' A matched member without XmlEnumAttribute throws here. The function returns
                    ' "" when no member matches.
                    Dim Xml As XmlEnumAttribute = CType(field.GetCustomAttributes(GetType(XmlEnumAttribute), False)(0), XmlEnumAttribute)
                    If Xml IsNot Nothing AndAlso Xml.Name <> String.Empty Then
                        sRetorno = Xml.Name
                        Exit For
                    End If
                End If
            End If
        Next
        Return sRetorno
    End Function

    '/// <summary>
    '/// Retorna a descrição do Membro do ENUMERADOR na propriedade Description do DescriptionAttribute, ou o 999999 caso contrário na exceção
    '/// </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToDescriptionFromEnum(ByVal EnumConstant As [System].Enum) As String
        Try
            Dim attr As DescriptionAttribute() = CType(EnumConstant.GetType().GetField(EnumConstant.ToString()).GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
            If attr.Length > 0 Then
                Return attr(0).Description
            Else
                Return EnumConstant.ToString()
            End If
        Catch ex As Exception
            Return "999999"
        End Try
    End Function

    '/// <summary>
    '/// Retorna o valor do Membro do ENUMERADOR a partir da DESCRIÇÃO(Atributo) passada.
    '/// Caso não encontre NOTHING
    '/// </summary>
    '/// <param name="sDescription">Descrição (Atributo) a ser verificado</param>
    '/// <returns>valor do Membro no enumerador (Valor)</returns>
    Public Function ToEnumFromDescription(Of T)(ByVal sDescription As String) As T
        Dim type = GetType(T)

        If Not type.IsEnum Then Throw New ArgumentException()

        Dim fields() As FieldInfo = type.GetFields()

        Dim var = (From fi In fields
                   From attribute In fi.GetCustomAttributes(GetType(DescriptionAttribute), False)
                   Select Field = fi, Att = attribute
                   Where CType(Att, DescriptionAttribute).Description = sDescription).SingleOrDefault()

        ' GetRawConstantValue gives the underlying number, which CType turns into T.
        If var IsNot Nothing Then Return CType(var.Field.GetRawConstantValue(), T)

        ' Not found gives the value 0, which cannot be told apart from a member valued 0. Example:
        ' "Não Contribuinte" gives 9.
        Return Nothing
    End Function

    '/// <summary>
    '/// Retorna o valor do Membro do ENUMERADOR a partir da STRING passada.
    '/// Caso não encontre gera o throw
    '/// </summary>
    '/// <param name="sString">STRING a ser verificada</param>
    '/// <returns>valor do Membro no enumerador (Valor)</returns>
    Public Function ToEnumFromString(Of T)(ByVal sString As String) As T
        Try
            ' Numeric text parses even when no member has that value.
            Dim [enum] As T = DirectCast([System].Enum.Parse(GetType(T), sString, True), T)
            Return [enum]
        Catch ex As Exception
            ' The message names the text that was not found.
            Throw New Exception(sString & ": Nao Encontrado no Enumerador")
        End Try
    End Function

    '/// <summary>
    '/// Retorna o valor do Membro do ENUMERADOR a partir da STRING do Atributo Name do XmlEnumAttribute().
    '/// Caso não encontre NOTHING
    '/// </summary>
    '/// <param name="sAttr">Membro pai correspondente</param>
    '/// <returns>valor do Membro no enumerador (Valor) or Nothing</returns>
    Public Function ToEnumFromXmlAttrName(Of T)(ByVal sAttr As String) As T
        ' Not found, or an exception, gives the value 0.
        ToEnumFromXmlAttrName = Nothing
        Try
            Dim fields() As FieldInfo = GetType(T).GetFields()
            For Each field In fields
                If field.IsLiteral = True Then
                    Dim XmlNome As XmlEnumAttribute = CType(Attribute.GetCustomAttribute(field, GetType(XmlEnumAttribute)), XmlEnumAttribute)
                    If XmlNome IsNot Nothing AndAlso XmlNome.Name <> String.Empty Then
                        If XmlNome.Name = sAttr Then
                            Return CType(field.GetValue(Nothing), T)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function
End Module
