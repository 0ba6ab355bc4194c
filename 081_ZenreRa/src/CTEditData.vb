' Implements a text box that edits a date through a fixed-width mask, "__/__/____" for
' day/month/year or "__/____" for month/year, chosen by InputType. The key handlers overwrite
' placeholder underscores in place instead of inserting or shifting characters, step over the
' slashes, and keep the text exactly as long as the mask. Leaving the box runs GetData, which
' checks the entry through ValidaData and either keeps it in dd/MM/yyyy form or resets it to the
' blank mask. ValidaData and the other conversion helpers wrap each parse between CultureChange
' "A" and "V", so parsing uses day-first patterns and the culture is put back afterward. Value and
' ValueAMD read the text through the same validation.
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Globalization

<ProvideProperty("TEditData", GetType(Control))> _
<DesignTimeVisible(True)>
<ToolboxBitmap(GetType(TEditData), "TEditData")>
<ToolboxItemFilter("System.Windows.Forms", ToolboxItemFilterType.Require)>
<PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
Public Class TEditData
    Inherits System.Windows.Forms.TextBox
    Dim components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Set when a key press starts a fresh entry, on a blank mask or with all digits selected, so
    ''' OnKeyPress writes the digit at index 0. It is cleared as soon as a digit is placed.
    ''' </summary>
    Dim _IniciarEntrada As Boolean = False
    ''' <summary>
    ''' Created culture-independent. CultureChange "A" gives it day-first patterns.
    ''' </summary>
    Dim Dif As New System.Globalization.DateTimeFormatInfo()
    ''' <summary>
    ''' Currency format that CultureChange "B" and "C" switch and restore.
    ''' </summary>
    Dim vDif As New System.Globalization.NumberFormatInfo()
    ''' <summary>
    ''' Pattern and culture-name snapshot taken by CultureChange "A" and put back by "V".
    ''' </summary>
    Dim sSDATE As String
    Dim sLDATE As String
    Dim sSTIME As String
    Dim sLTime As String
    Dim sCulture As String
    ''' <summary>
    ''' Currency snapshot taken by "B" and put back by "C". sDigi holds the digit count as text.
    ''' </summary>
    Dim sDigi As String
    Dim sSepa As String
    Dim sGrup As String

    Public Sub New(Container As IContainer)
        Me.New()
        ' Registering with the container lets it dispose this control along with its other
        ' components.
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Ten characters fits the day/month/year mask, which matches the default InputType,
        ' DiaMesAno (value 0).
        MaxLength = 10
        TextAlign = HorizontalAlignment.Center
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnLeave(e As EventArgs)
        ' Replaces the entry with its validated form: a real date stays, in dd/MM/yyyy form, and
        ' anything partial or impossible becomes the blank mask. OnKeyDown also calls this for
        ' copy and cut, so Leave handlers run then too.
        Text = GetData(Text)
        MyBase.OnLeave(e)
    End Sub

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        Dim sClipboard As String

        ' Control shortcuts return early, so none of the Delete, Backspace or End handling below
        ' runs for them.
        If e.Modifiers = Keys.Control Then
            Select Case e.KeyCode
                Case Keys.A
                    SelectAll()
                    e.SuppressKeyPress = True

                Case Keys.C
                    ' Normalizing first means the clipboard gets Value's validated date, or "//"
                    ' for an empty or invalid entry, never the raw partial text.
                    OnLeave(New System.EventArgs)
                    Clipboard.SetText(Value)
                    e.SuppressKeyPress = True

                Case Keys.V
                    ' GetClipBoardText yields digits only, so a pasted "15-03-2024" arrives here
                    ' as "15032024".
                    sClipboard = GetClipBoardText()
                    If sClipboard <> String.Empty Then
                        If _InputType = _ITipo.MesAno Then
                            ' Padding to 255 keeps Substring from failing on short input.
                            ' MaxLength - 1 is 6 here, the month and year digits: "032024" becomes
                            ' "03/2024", and "03" becomes "03/____".
                            sClipboard = sClipboard.PadRight(255).Substring(0, MaxLength - 1).Trim
                            Text = sClipboard.PadRight(6, "_"c)
                            Text = Text.Insert(2, "/")
                        Else
                            ' MaxLength - 2 is 8, the day, month and year digits, and extra digits
                            ' are dropped. "15032024" becomes "15/03/2024", while "1503" is padded
                            ' to "1503____" and shown as "15/03/____".
                            sClipboard = sClipboard.PadRight(255).Substring(0, MaxLength - 2).Trim
                            Text = sClipboard.PadRight(8, "_"c)
                            Text = Text.Insert(2, "/").
                                    Insert(5, "/")
                        End If
                    End If
                    e.SuppressKeyPress = True

                Case Keys.X
                    OnLeave(New System.EventArgs)
                    Clipboard.SetText(Value)
                    ' Cut copies the validated value, then leaves the blank mask rather than an
                    ' empty box.
                    Text = FormatData(String.Empty, _InputType)
                    e.SuppressKeyPress = True

                Case Else
            End Select
            MyBase.OnKeyDown(e)
            Return
        End If

        If e.Modifiers = 0 Then
            ' Each character that is neither a placeholder nor a slash moves the caret after it,
            ' so the last one wins: in "15/0_/____" the caret lands at 4. With no digits the key
            ' keeps its normal End behaviour.
            If e.KeyValue = Keys.End Then
                For i As Integer = 0 To Text.Length - 1
                    If Text.Substring(i, 1) <> "_" AndAlso Text.Substring(i, 1) <> "/" Then
                        e.Handled = True
                        e.SuppressKeyPress = True
                        SelectionStart = i + 1
                    End If
                Next
            End If
        End If

        If e.KeyValue = Keys.Delete OrElse e.KeyValue = Keys.Back Then
            If SelectionLength > 0 Then
                ' A whole-text selection clears to the blank mask, keeping the slashes and the
                ' length.
                If SelectionLength = Text.Length Then
                    Text = FormatData(String.Empty, _InputType)
                    e.Handled = True
                    e.SuppressKeyPress = True
                    SelectionLength = 0
                    SelectionStart = 0
                Else
                    Dim sIndexAnterior As Integer = SelectionStart
                    ' A partial selection that spans a slash is not erased. The key is swallowed
                    ' and the selection collapsed, so slashes are never removed.
                    For x As Integer = SelectionStart To SelectionStart + SelectionLength - 1
                        If Text.Substring(x, 1) = "/" Then
                            e.Handled = True
                            e.SuppressKeyPress = True
                            SelectionLength = 0
                            Exit For
                        End If
                    Next

                    If Not e.Handled Then
                        ' Replaces the selected digits with as many underscores, so length and
                        ' slash positions stay fixed: selecting "03" in "15/03/2024" gives
                        ' "15/__/2024".
                        Text = Text.Remove(SelectionStart, SelectionLength).Insert(SelectionStart, "".PadLeft(SelectionLength, "_"c))
                        e.Handled = True
                        e.SuppressKeyPress = True
                        SelectionLength = 0
                        SelectionStart = sIndexAnterior
                    End If
                End If
            Else
                Dim sIndex As Integer = SelectionStart
                If e.KeyValue = Keys.Back Then
                    If SelectionStart > 0 Then
                        ' Backspace right after a slash steps over it: with the caret at 3 in
                        ' "15/03/2024", index 1 is blanked to give "1_/03/2024" and the caret goes
                        ' to 1. At position 0 nothing is handled here.
                        If Text.Substring(sIndex - 1, 1) = "/" Then
                            sIndex = sIndex - 2
                        Else
                            sIndex = sIndex - 1
                        End If
                        Text = Text.Remove(sIndex, 1).Insert(sIndex, "_")
                        SelectionStart = sIndex
                        e.Handled = True
                        e.SuppressKeyPress = True
                    End If
                Else
                    If SelectionStart < Text.Length Then
                        ' Delete blanks the character under the caret and moves forward instead of
                        ' pulling later characters left. On a slash it only moves past it, and
                        ' after blanking it also hops a following slash.
                        If sIndex + 1 = Text.Length Then
                            Text = (Text.Remove(sIndex, 1).Insert(sIndex, "_"))
                            sIndex = sIndex + 1
                        Else
                            If Text.Substring(sIndex, 1) = "/" Then
                                sIndex = sIndex + 1
                            Else
                                Text = (Text.Remove(sIndex, 1).Insert(sIndex, "_"))
                                sIndex = sIndex + 1
                                If Text.Substring(sIndex, 1) = "/" Then sIndex = sIndex + 1
                            End If
                        End If
                        SelectionStart = sIndex
                        e.Handled = True
                        e.SuppressKeyPress = True
                    End If
                End If
            End If
        End If
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        Dim sIndexAnterior, sIndexAtual, sIndexProximo As Integer
        sIndexAnterior = SelectionStart - 1
        sIndexAtual = SelectionStart
        sIndexProximo = SelectionStart + 1
        ' This is true for text without digits, including the initial empty text, or when the
        ' selection holds every digit. The text is then reset to the mask. Enter is excluded so
        ' that confirming does not wipe the date.
        If GetIniciarDigitacao(Text, SelectionStart, SelectionLength) AndAlso e.KeyChar <> ChrW(Keys.Enter) Then
            _IniciarEntrada = True
            Text = String.Empty
            Text = FormatData(Text, _InputType)
        End If
        If e.KeyChar <> ChrW(Keys.Back) Then
            If Char.IsNumber(e.KeyChar) Then
                Dim ii As Integer = SelectionStart
                SelectionLength = 0
                If _IniciarEntrada Then ii = 0
                ' A caret at the end is pulled back onto the last character, and one on a slash
                ' moves past it, so the digit always overwrites a placeholder or a digit.
                If ii >= Text.Length Then ii = ii - 1
                If Text.Substring(ii, 1) = "/" Then ii = ii + 1
                Text = Text.Remove(ii, 1).Insert(ii, e.KeyChar)
                ' Substring(ii + 1, 1) relies on the text being exactly MaxLength long. Typing "1"
                ' then "5" into "__/__/____" gives "15/__/____", and the caret jumps from 2 to 3.
                ' On the final position the caret goes to the end.
                If ii + 1 <= MaxLength - 1 Then
                    If Text.Substring(ii + 1, 1) = "/" Then
                        SelectionStart = ii + 2
                    Else
                        SelectionStart = ii + 1
                    End If
                Else
                    SelectionStart = Text.Length
                End If
                _IniciarEntrada = False
                e.Handled = True
            Else
                Select Case e.KeyChar
                    Case "/"c
                        ' Typing "/" moves the caret past the next slash at or after it, letting
                        ' the user jump fields. Nothing is inserted.
                        Dim i As Integer = Text.IndexOf(e.KeyChar, SelectionStart)
                        If i > -1 AndAlso Text.Substring(i - 2, 2).Trim <> String.Empty Then SelectionStart = i + 1
                        e.Handled = True
                    Case Else
                        ' Letters and every other non-digit are discarded.
                        e.Handled = True
                End Select
            End If
        ElseIf _IniciarEntrada Then
            ' Backspace on a freshly reset mask just parks the caret at the start.
            e.Handled = True
            SelectionStart = 0
            SelectionLength = 0
        End If
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
    End Sub

    Public Sub ClearData()
        Text = FormatData(String.Empty, _InputType)
    End Sub

    ''' <summary>
    ''' Returns the input unchanged unless it holds nothing but slashes, underscores and spaces. In
    ''' that case it returns the blank mask, the shorter one for MesAno.
    ''' </summary>
    Private Function FormatData(sTexto As String, InputType As _ITipo) As String
        Dim sResult As String = sTexto
        If InputType = _ITipo.DiaMesAno Then
            If sResult.Replace("/", "").Replace("_", "").Trim = String.Empty Then
                sResult = "__/__/____"
            End If
        Else
            If sResult.Replace("/", "").Replace("_", "").Trim = String.Empty Then
                sResult = "__/____"
            End If
        End If
        Return sResult
    End Function

    Private Function GetClipBoardText() As String
        Dim sLetra, sText, sResult As String
        sResult = ""
        If Clipboard.ContainsText Then
            ' Separators are stripped first so dates typed with "/", "-" or spaces pass IsNumeric.
            ' The loop then keeps only 0 to 9, dropping signs or decimal points IsNumeric accepts.
            ' Non-numeric text yields an empty string, which the paste handler ignores.
            sText = Clipboard.GetText.Trim.Replace(" ", "").Replace("/", "").Replace("-", "").Replace("_", "")
            If sText <> String.Empty AndAlso IsNumeric(sText) Then
                For i As Integer = 0 To sText.Count - 1
                    sLetra = sText.Substring(i, 1)
                    If Asc(sLetra) < Asc("0") OrElse Asc(sLetra) > Asc("9") Then
                        sLetra = ""
                    End If
                    sResult = sResult & sLetra
                Next
                sResult = sResult.Trim
            End If
        End If
        Return sResult
    End Function

    Private Function GetData(sData As String) As String
        Dim sResult As String = ""
        Dim sTexto As String = sData.Trim
        If sTexto.Replace("/", "").Replace("_", "").Trim <> String.Empty Then
            ' A month/year entry becomes a full date on day 01 so the same validation applies:
            ' "03/2024" is checked as "01/03/2024" and returned as "03/2024".
            If _InputType = _ITipo.MesAno Then sTexto = "01/" & sTexto
            sTexto = sTexto.Replace("_", "")
            ' ValidaData takes sTexto by reference and rewrites it as dd/MM/yyyy, so the result
            ' below is the normalized form rather than the typed one.
            If Not ValidaData(sTexto) Then
                sResult = FormatData(String.Empty, _InputType)
            Else
                If _InputType = _ITipo.MesAno Then
                    sResult = sTexto.Substring(3)
                Else
                    sResult = sTexto
                End If
            End If
        Else
            sResult = FormatData(String.Empty, _InputType)
        End If
        Return sResult
    End Function

    Private Function GetDataAMD(sData As String) As String
        Dim sResult As String = ""
        Dim sTexto As String = sData.Trim
        If sTexto.Replace("/", "").Replace("_", "").Trim <> String.Empty Then
            If _InputType = _ITipo.MesAno Then sTexto = "01/" & sTexto
            sTexto = sTexto.Replace("_", "")
            If Not ValidaData(sTexto) Then
                sResult = FormatData(String.Empty, _InputType)
            Else
                If _InputType = _ITipo.MesAno Then
                    sResult = sTexto.Substring(3).Replace("/", "").Replace("_", "").Trim
                    ' Swaps month and year: "01/03/2024" gives "032024", then "2024" & "03" makes
                    ' "202403".
                    sResult = sResult.Substring(2) & sResult.Substring(0, 2)
                Else
                    ' CToS reorders dd/MM/yyyy into yyyyMMdd: "15/03/2024" gives "20240315".
                    sResult = CToS(sTexto)
                End If
            End If
        Else
            sResult = FormatData(String.Empty, _InputType)
        End If
        ' Stripping slashes and underscores here makes an empty or invalid entry return an empty
        ' string rather than a mask.
        sResult = sResult.Replace("/", "").Replace("_", "").Trim

        Return sResult
    End Function

    ''' <summary>
    ''' Digits are collected from iPosStart while the index stays below iPosLen, then compared with
    ''' all digits in the text. With the selection starting at 0 in "15/03/2024", selecting all of
    ''' it gives "15032024" and True, while selecting five characters gives "1503" and False. Text
    ''' holding only slashes, underscores and spaces returns True.
    ''' </summary>
    Private Function GetIniciarDigitacao(sData As String, iPosStart As Integer, iPosLen As Integer) As Boolean
        Dim bResult As Boolean = False
        Dim sTexto, sTextoAux As String

        sTexto = "" : sTextoAux = ""
        sTexto = (If(sData, "")).Replace("/", "").Replace("_", "").Trim()
        If sTexto <> "" Then
            If iPosStart > -1 AndAlso iPosLen > 0 Then
                For i As Integer = iPosStart To sData.Count - 1
                    If i > iPosLen - 1 Then Exit For
                    If Char.IsDigit(CChar(sData.Substring(i, 1))) Then
                        sTextoAux = sTextoAux + sData.Substring(i, 1)
                    End If
                Next
                bResult = sTexto = sTextoAux
            End If
        Else
            bResult = True
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' "A" saves the current patterns and culture name and applies day-first dd/MM/yyyy with
    ''' 24-hour time. "V" restores them and leaves the culture as "A" found it. The saved values live
    ''' in single fields, so every "A" must be followed by "V". A second "A" before "V" replaces what
    ''' was saved.
    ''' </summary>
    Private Function CultureChange(cFuncao As Char) As Boolean
        Dim bRetCulture As Boolean
        Try
            Select Case cFuncao
                Case "A"c
                    sSDATE = Dif.ShortDatePattern
                    sLDATE = Dif.LongDatePattern
                    sSTIME = Dif.ShortTimePattern
                    sLTime = Dif.LongTimePattern
                    sCulture = My.Application.Culture.Name
                    Dif.ShortDatePattern = "dd/MM/yyyy"
                    Dif.LongDatePattern = "dd/MM/yyyy"
                    Dif.ShortTimePattern = "HH:mm:ss"
                    Dif.LongTimePattern = "HH:mm:ss"
                ' "B" snapshots the currency settings and sets two decimals, a "." separator and
                ' no grouping. "C" puts the snapshot back.
                Case "B"c
                    sDigi = CStr(vDif.CurrencyDecimalDigits)
                    sSepa = vDif.CurrencyDecimalSeparator
                    sGrup = vDif.CurrencyGroupSeparator
                    vDif.CurrencyDecimalDigits = 2
                    vDif.CurrencyDecimalSeparator = "."
                    vDif.CurrencyGroupSeparator = ""
                Case "C"c
                    vDif.CurrencyDecimalDigits = CInt(sDigi)
                    vDif.CurrencyDecimalSeparator = sSepa
                    vDif.CurrencyGroupSeparator = sGrup
                Case "V"c
                    Dif.ShortDatePattern = sSDATE
                    Dif.LongDatePattern = sLDATE
                    Dif.ShortTimePattern = sSTIME
                    Dif.LongTimePattern = sLTime
                    My.Application.ChangeCulture(sCulture)
                    My.Application.ChangeUICulture(sCulture)
            End Select
            ' This runs for every code but "V", including "B" and "C". Any exception makes the
            ' function return False.
            If cFuncao <> "V"c Then My.Application.Culture.DateTimeFormat = Dif
            bRetCulture = True
        Catch ex As Exception
            bRetCulture = False
        End Try
        Return bRetCulture
    End Function

    ''' <summary>
    ''' Parses after ValidaData has rewritten dataString as dd/MM/yyyy by reference. A failed check
    ''' or conversion yields CDate(Nothing), the default Date of 1 January 0001 at midnight.
    ''' </summary>
    Private Function CToD(ByVal dataString As String) As DateTime
        Dim dDateAux As DateTime
        Try
            CultureChange("A"c)
            If ValidaData(dataString) Then
                dDateAux = Convert.ToDateTime(dataString)
            Else
                dDateAux = CDate(Nothing)
            End If
        Catch ex As Exception
            dDateAux = CDate(Nothing)
        End Try
        Call CultureChange("V"c)
        Return dDateAux
    End Function

    ''' <summary>
    ''' Builds yyyyMMdd by slicing the dd/MM/yyyy string ValidaData leaves behind: the year from
    ''' position 7, the month from 4 and the day from 1. An invalid date returns an empty string.
    ''' </summary>
    Private Function CToS(ByVal dataString As String) As String
        Dim sDataS As String
        Try
            sDataS = String.Empty
            If ValidaData(dataString) Then
                sDataS = Mid(dataString, 7, 4) & Mid(dataString, 4, 2) & Mid(dataString, 1, 2)
            End If
        Catch ex As Exception
            sDataS = FormatData(String.Empty, _InputType)
        End Try
        Return sDataS
    End Function

    ''' <summary>
    ''' Formats the date with the day-first patterns in place and keeps the first ten characters,
    ''' the date part. On failure it returns the blank day/month/year mask.
    ''' </summary>
    Private Function DToC(ByVal dataDate As DateTime) As String
        Dim sDataS As String
        Try
            CultureChange("A"c)
            sDataS = dataDate.ToString.Substring(0, 10)
        Catch ex As Exception
            sDataS = FormatData(String.Empty, _ITipo.DiaMesAno)
        End Try
        Call CultureChange("V"c)
        Return sDataS
    End Function

    ''' <summary>
    ''' Parses with the day-first patterns in place. On success it rewrites the caller's string as
    ''' dd/MM/yyyy. On failure the string keeps its value and False is returned. Either way the
    ''' culture is restored.
    ''' </summary>
    Private Function ValidaData(ByRef dataString As String) As Boolean
        Dim bResult As Boolean
        Try
            Call CultureChange("A"c)
            dataString = Format(Convert.ToDateTime(dataString), "dd/MM/yyyy").ToString
            bResult = True
        Catch ex As Exception
            bResult = False
        End Try
        Call CultureChange("V"c)
        Return bResult
    End Function

    ''' <summary>
    ''' Only DiaMesAno and MesAno are distinct values. Every other member equals DiaMesAno, so
    ''' wherever the code tests for MesAno the aliases behave as full dates.
    ''' </summary>
    Public Enum _ITipo
        DiaMesAno = 0
        MesAno = 1
        ' The name the controlled-drug date screen gives a full date.
        inDate = DiaMesAno
        ' The SPED period screen's date fields.
        Numerico = DiaMesAno
        ' The note screens' dates (008).
        Data = DiaMesAno
        ' The administration's NF-e screen (001).
        TData = DiaMesAno
        ' The point of sale's reference screen (004): a full date.
        AMD = DiaMesAno
        ' The product screen's validity date.
        Caracter = DiaMesAno
        ' The purchase order's delivery date.
        D = DiaMesAno
    End Enum
    Private _InputType As _ITipo

    <Browsable(True)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Description("Tipo aceito para o Data.")>
    <Category("Behavior")>
    Public Property InputType As _ITipo
        Get
            Return _InputType
        End Get
        Set(value As _ITipo)
            ' Switching types carries typed digits over: "15/03/2024" becomes "03/2024", and
            ' "03/2024" becomes "__/03/2024" with the day blank. Setting the same type converts
            ' nothing.
            If _InputType = _ITipo.DiaMesAno AndAlso value = _ITipo.MesAno Then
                If Text.Replace("/", "").Replace("_", "").Trim <> String.Empty Then Text = Text.Substring(3, 2) & "/" & Text.Substring(6, 4)
            ElseIf _InputType = _ITipo.MesAno AndAlso value = _ITipo.DiaMesAno Then
                If Text.Replace("/", "").Replace("_", "").Trim <> String.Empty Then Text = "__/" & Text.Substring(0, 2) & "/" & Text.Substring(3, 4)
            End If
            _InputType = value
            If _InputType = _ITipo.DiaMesAno Then
                If Text.Replace("/", "").Replace("_", "").Trim = String.Empty Then
                    Text = FormatData(String.Empty, _InputType)
                End If
                ' MaxLength is set after the text is converted and equals the mask length, which
                ' the key handlers depend on.
                MaxLength = 10
            ElseIf _InputType = _ITipo.MesAno Then
                If Text.Replace("/", "").Replace("_", "").Trim = String.Empty Then
                    Text = FormatData(String.Empty, _InputType)
                End If
                MaxLength = 7
            End If
        End Set
    End Property

    Private _Value As String

    <Browsable(True)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Description("Data Sem Mascara.")>
    <Category("Behavior")>
    Public ReadOnly Property Value As String
        Get
            ' Reads through GetData without changing Text. An empty or invalid entry gives the
            ' mask without its underscores: "//" for day/month/year, "/" for month/year.
            _Value = GetData(Text).Replace("_", "")
            Return _Value
        End Get
    End Property

    Private _ValueAMD As String

    <Browsable(True)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Description("Data Formato AAAAMMDD")>
    <Category("Behavior")>
    Public ReadOnly Property ValueAMD As String
        Get
            ' Returns yyyyMMdd or yyyyMM for a valid date and an empty string otherwise.
            _ValueAMD = GetDataAMD(Text).Replace("_", "")
            Return _ValueAMD
        End Get
    End Property
End Class

Friend Class resfinder
    Public Sub New()
    End Sub
End Class
