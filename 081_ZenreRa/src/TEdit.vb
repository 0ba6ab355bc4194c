' Turns free typing into digits-only, integer or fixed-decimal text that uses a comma as the
' decimal separator, for any type set in InputType except Texto and its aliases, which the per-key
' filtering leaves alone. The InputType, Decimais and Negativo setters rewrite the current Text to
' fit the chosen mode. OnKeyDown handles Ctrl+C, Ctrl+V, Backspace and Delete, OnKeyPress filters
' and places each typed character, OnKeyUp repairs text left empty or holding only a minus, and
' OnLeave normalises it again. These handlers share _IniciarEntrada, _Decimais, _Negativo and
' MaxLength, which grows by one while a leading minus is shown and shrinks when the minus goes.
' FormatDec and IXROVELStrToFloat are the two conversions that nearly every path runs through.
Partial Public Class TEdit

    ''' <summary>
    ''' When True, the control is at the start of entry: the next digit replaces the placeholder
    ''' zero instead of being added beside it. It is set True whenever the text is rebuilt as zero,
    ''' and OnKeyUp clears it after each key release.
    ''' </summary>
    Private _IniciarEntrada As Boolean = True

    Private _MaskDecimal As String = ""
    ''' <summary>
    ''' Slot 0 is marked "S" by the Decimais setter and slot 1 by the InputType setter. The per-type
    ''' normalisation in both setters runs only once both slots read "S", so whichever property is
    ''' assigned first is not normalised until the other has been assigned too.
    ''' </summary>
    Private _FormatarDadosEntrada As Char() = {"N", "N"}
    ''' <summary>
    ''' Number of digits kept after the comma. The setters force it to 0 for Integer and
    ''' SomenteNumero. For Decimal it is raised to 1 when Decimais is set and defaults to 2 when
    ''' InputType is set.
    ''' </summary>
    Private _Decimais As Integer

    ''' <summary>
    ''' Starts as SomenteNumero, the enum's zero value, until InputType is assigned.
    ''' </summary>
    Private _InputType As _ITipo
    ''' <summary>
    ''' Whether a leading minus may be typed, pasted or kept; both the InputType and Negativo
    ''' setters force it back to False for SomenteNumero.
    ''' </summary>
    Private _Negativo As Boolean
    ''' <summary>
    ''' Every member maps onto one of four values: 0, 1, 2 or 3. The handlers branch only on
    ''' SomenteNumero, Integer and Decimal, so Texto and its aliases get none of the per-key
    ''' filtering in OnKeyPress's Select Case, though they still pass through the numeric formatting
    ''' used by every type other than SomenteNumero.
    ''' </summary>
    Public Enum _ITipo
        SomenteNumero = 0
        [Integer] = 1
        [Decimal] = 2
        ' The volume label screen's counts, digits only.
        Type_Cpf_01_SemOutras = SomenteNumero
        ' The note screens' fields (008): free text takes no restriction, the others the ones above.
        Texto = 3
        iTexto = Texto
        ' The point of sale's instalment grid (004): free text.
        GERAL = Texto
        ' The point of sale's exchange screen (004): digits.
        Numerico = SomenteNumero
        Telefone = SomenteNumero
        Numeros = SomenteNumero
        Inteiro = [Integer]
        Inteiro_Positivo = [Integer]
        iInteger = [Integer]
        tInteger = [Integer]
        ' The delivery receipt's latitude and longitude (008): four places and a sign.
        Numero = [Decimal]
        iCurrency = [Decimal]
        tFloat = [Decimal]
        Porcentagem = [Decimal]
    End Enum
    ''' <summary>
    ''' Designer constructor: it runs the normal construction first and then registers the control
    ''' with the container, so the control is disposed along with that container.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()
        Container.Add(Me)
    End Sub


    Public Sub New()
        InitializeComponent()

        _MaskDecimal = ""
        ' Default limit of 17 characters. The limit is raised by one while a minus is present and
        ' lowered again when the minus is removed, so the digits always get the same room.
        MaxLength = 17

        TextAlign = System.Windows.Forms.HorizontalAlignment.Left
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
    End Sub

    ''' <summary>
    ''' Setting this marks the decimals slot as assigned. If InputType is also set, the value is
    ''' clamped for the type, and Integer or Decimal text is reformatted to the new number of
    ''' places. For example, with Decimal and an empty Text, setting 3 gives "0" and then "0,000".
    ''' For other types, a value of zero blanks the text.
    ''' </summary>
    <System.ComponentModel.Browsable(True),
    System.ComponentModel.Description("Usado Para Números Decimais."),
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
    System.ComponentModel.Category("Behavior")>
    Public Property Decimais() As Integer
        Get
            Return _Decimais
        End Get
        Set(ByVal value As Integer)
            _Decimais = value
            _FormatarDadosEntrada(0) = "S"
            ' Only applies once InputType has also been assigned; before that, the raw value is
            ' stored as given.
            If _FormatarDadosEntrada(0) = "S" AndAlso _FormatarDadosEntrada(1) = "S" Then
                If _InputType = _ITipo.Integer Then
                    _Decimais = 0
                ElseIf _InputType = _ITipo.Decimal Then
                    ' A Decimal field needs at least one place, so 0 or a negative value becomes
                    ' 1.
                    If _Decimais <= 0 Then
                        _Decimais = 1
                    End If
                ElseIf _InputType = _ITipo.SomenteNumero Then
                    _Decimais = 0
                End If
            End If
            If _InputType = _ITipo.Integer OrElse _InputType = _ITipo.Decimal Then
                ' FormatDec needs a number to format, so an empty field starts from zero.
                If String.IsNullOrEmpty(Text) Then
                    Text = "0"
                End If

                Text = FormatDec(Text, _Decimais)

                ' PadRight(250) stops Substring from throwing when the text is shorter than
                ' MaxLength, and Trim removes the padding again; together they cut the text to at
                ' most MaxLength characters, as long as MaxLength does not exceed 250.
                Text = Text.PadRight(250).Substring(0, MaxLength).Trim
                FormatarMaskDescimal()
            Else
                ' IXROVELStrToFloat returns 0 for blank or unparsable text as well as for a real
                ' zero, so all of these cases leave the field empty rather than showing "0".
                If IXROVELStrToFloat(Text) = 0 Then
                    Text = ""
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter rewrites the current Text so that it fits the new type and sets the alignment:
    ''' digits-only text is left-aligned and numbers are right-aligned. Types other than
    ''' SomenteNumero end with Text formatted to _Decimais places and the mask rebuilt.
    ''' </summary>
    <System.ComponentModel.Browsable(True),
    System.ComponentModel.Description("Tipo aceito para o Numeral."),
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
    System.ComponentModel.Category("Behavior")>
    Public Property InputType() As _ITipo
        Get
            Return _InputType
        End Get
        Set(ByVal value As _ITipo)
            ' Leaving Decimal, the value is cut to its integer part before the integer conversion.
            If _InputType = _ITipo.Decimal AndAlso value <> _ITipo.Decimal Then
                ' Unparsable text reads as 0 and so becomes "0".
                Text = CInt(MyTrunc(CDec(IXROVELStrToFloat(Text)))).ToString
            End If
            _InputType = value
            ' Marks the type slot as assigned; from here on the Decimais setter also normalises.
            _FormatarDadosEntrada(1) = "S"
            If _FormatarDadosEntrada(0) = "S" AndAlso _FormatarDadosEntrada(1) = "S" Then
                If _InputType = _ITipo.SomenteNumero Then
                    ' The leading minus had added one character to MaxLength; since the minus is
                    ' stripped below, that extra room is taken back.
                    If Text <> String.Empty AndAlso Text.Substring(0, 1) = "-" Then
                        MaxLength = MaxLength - 1
                    End If
                    _Decimais = 0
                    _Negativo = False
                    ' A zero value clears the field; a nonzero one keeps only its digits, so
                    ' "-12,5" becomes "125".
                    If IXROVELStrToFloat(Text) = 0 Then
                        Text = ""
                    End If
                    Text = Text.Replace(",", "").Replace(".", "").Replace("-", "")
                    Text = Text.PadRight(250).Substring(0, MaxLength).Trim
                    TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                ElseIf _InputType = _ITipo.Integer Then
                    _Decimais = 0
                    ' The separators are dropped but the sign is kept, so "1.234" becomes "1234".
                    Text = Text.Replace(",", "").Replace(".", "")
                    Text = Text.PadRight(250).Substring(0, MaxLength).Trim
                    TextAlign = System.Windows.Forms.HorizontalAlignment.Right
                ElseIf _InputType = _ITipo.Decimal Then
                    TextAlign = System.Windows.Forms.HorizontalAlignment.Right
                End If
            End If
            If Not _InputType = _ITipo.SomenteNumero Then

                If String.IsNullOrEmpty(Text) Then
                    Text = "0"
                End If
                If _InputType = _ITipo.Decimal Then
                    ' A Decimal field with no places set defaults to two.
                    If _Decimais <= 0 Then _Decimais = 2
                    ' The integer part is cut short enough to leave room for the comma and the
                    ' decimals that FormatDec appends: with MaxLength 17 and two places, at most
                    ' 14 characters stay before ",dd".
                    Text = Text.PadRight(250).Substring(0, MaxLength - _Decimais - 1).Trim
                Else
                    Text = Text.PadRight(250).Substring(0, MaxLength - _Decimais).Trim
                End If

                Text = FormatDec(Text, _Decimais)
                FormatarMaskDescimal()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Turning negatives off on a numeric field flips a negative value to positive and gives back
    ''' the extra MaxLength character the minus held; the text is then reformatted. On a
    ''' SomenteNumero field the flag cannot be set.
    ''' </summary>
    <System.ComponentModel.Browsable(True),
    System.ComponentModel.Description("Aceita Negativo ou Não. Para Tipo SomenteNumero não aceita Negativo."),
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
    System.ComponentModel.Category("Behavior")>
    Public Property Negativo() As Boolean
        Get
            Return _Negativo
        End Get
        Set(ByVal value As Boolean)
            _Negativo = value

            If Not _InputType = _ITipo.SomenteNumero Then

                If String.IsNullOrEmpty(Text) Then
                    Text = "0"
                End If

                If Not _Negativo AndAlso IXROVELStrToFloat(Text) < 0 Then

                    ' The flipped value is turned back into text with the current culture;
                    ' FormatDec below accepts either separator and reformats it.
                    Text = (IXROVELStrToFloat(Text) * -1).ToString
                    MaxLength = MaxLength - 1
                End If
                Text = FormatDec(Text, _Decimais)

                FormatarMaskDescimal()
            Else
                If _Negativo Then
                    _Negativo = False
                End If
            End If
        End Set
    End Property



    ''' <summary>
    ''' Leading zeros are removed before reformatting, so "007" becomes "7". "0,50" becomes ",50",
    ''' which FormatDec reads back as 0.5 and turns into "0,50". A leading minus stops TrimStart, so
    ''' "-05" keeps its zero.
    ''' </summary>
    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)

        If _InputType = _ITipo.Decimal OrElse _InputType = _ITipo.Integer Then
            Text = Text.TrimStart("0")

            Text = FormatDec(Text, _Decimais)
        End If

        MyBase.OnLeave(e)
    End Sub

    ''' <summary>
    ''' Ctrl+C copies the whole Text, whatever is selected. Ctrl+V replaces the whole Text with the
    ''' clipboard's numeric content after it has been rebuilt for the current type. Backspace and
    ''' Delete are redirected so that the comma, the decimal count and the leading minus survive
    ''' editing. Any error is rethrown with the method name added.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        Try


            ' Modifiers must equal Control exactly, so Ctrl+Shift+C or Ctrl+Shift+V fall through
            ' to the plain-key branch.
            If e.Modifiers = Windows.Forms.Keys.Control Then
                Select Case e.KeyCode
                    Case Asc("C")
                        If Text <> String.Empty Then Windows.Forms.Clipboard.SetText(Text)
                        ' Suppressed so that the base control does not also act on the key.
                        e.SuppressKeyPress = True
                    Case Asc("V")
                        'VALIDAR O QUE PODE SER COLADO DENTRO DO BOX

                        Dim sData As String
                        Dim sTemp As String
                        Dim sAuxN As String
                        Dim lAux As Integer
                        sData = ""
                        sTemp = ""
                        sAuxN = ""
                        ' Returns "" unless the clipboard holds numeric text. Otherwise it holds
                        ' only digits, commas and at most a leading minus, and the minus is
                        ' already removed when negatives are not allowed.
                        sData = GetClipBoardText()
                        If sData <> String.Empty Then
                            Text = Text.Trim
                            '/////////TEM QUE PODER COLAR NOS NEGATIVOS COM BASE PURA
                            If Text <> String.Empty AndAlso Text.Substring(0, 1) = "-" Then
                                MaxLength = MaxLength - 1
                            End If
                            ' A nonzero negative paste keeps its sign aside in sAuxN and claims
                            ' the extra character again; a pasted "-0" loses its sign.
                            If sData.Substring(0, 1) = "-" AndAlso IXROVELStrToFloat(sData) <> 0 Then
                                sAuxN = "-"
                                MaxLength = MaxLength + 1
                            End If

                            sData = sData.Replace("-", "")

                            If InputType = _ITipo.SomenteNumero Then
                                'TIRAR OS PONTOS E VIRGULAS
                                Text = sData.Replace(",", "").Replace(".", "").Replace("-", "")
                                Text = Text.PadRight(250).Substring(0, MaxLength).Trim

                            ElseIf InputType = _ITipo.Integer Then
                                ' GetClipBoardText has already turned dots into commas, so
                                ' dropping the commas removes all grouping: "1.234" arrives as
                                ' "1,234" and becomes "1234". The digits are then cut to leave
                                ' room for the sign before it is prepended.
                                Text = sData.Replace(",", "")
                                Text = Text.PadRight(250).Substring(0, MaxLength - sAuxN.Length).Trim
                                Text = sAuxN & Text

                            ElseIf InputType = _ITipo.Decimal Then
                                ' The last comma is taken as the decimal separator, and every
                                ' earlier comma, which came from grouping, is dropped. For
                                ' example, "1.234,56" arrives as "1,234,56" and becomes "1234,56".
                                ' The comma is then removed so the digits can be cut to length,
                                ' and it is put back before the last Decimais digits.
                                lAux = sData.LastIndexOf(",")

                                Text = ""
                                If lAux > -1 Then

                                    For i As Integer = 0 To sData.Count - 1
                                        sTemp = sData.Substring(i, 1)
                                        If i <> lAux AndAlso sTemp = "," Then
                                            sTemp = ""
                                        End If

                                        Text = Text & sTemp

                                    Next
                                    Text = FormatDec(Text, Decimais)
                                    Text = Text.Replace(",", "")
                                    Text = Text.PadRight(250).Substring(0, MaxLength - sAuxN.Length - 1).Trim
                                    Text = Text.Insert(Text.Count - Decimais, ",")
                                Else
                                    ' Without a comma, the pasted digits become the integer part,
                                    ' and FormatDec below adds the decimals, so "42" becomes
                                    ' "42,00".
                                    Text = sData
                                    Text = Text.PadRight(250).Substring(0, MaxLength - sAuxN.Length - 1).Trim
                                End If
                                Text = FormatDec(Text, Decimais)
                                Text = sAuxN & Text

                                FormatarMaskDescimal()

                            End If
                        End If

                        ' After a paste, only an empty result counts as the start of entry.
                        _IniciarEntrada = Text = String.Empty
                        e.SuppressKeyPress = True
                End Select


            Else

                ' KeyData includes modifiers, so Shift+Backspace or Ctrl+Delete do not match these
                ' cases.
                Select Case e.KeyData
                    Case Keys.Back, Keys.Delete
                        Dim sNeg As String
                        sNeg = ""

                        If Text <> String.Empty AndAlso Text.Substring(0, 1) = "-" Then
                            sNeg = "-"
                        End If

                        ' With the caret before a minus, Delete would erase the sign, so the caret
                        ' is moved past it and the key is swallowed.
                        If sNeg = "-" AndAlso SelectionStart = 0 Then
                            SelectionStart = 1
                            e.SuppressKeyPress = True
                        End If


                        ' GetIniciarDigitacao is True when the selection covers every digit. If
                        ' only part of the digits is selected, a Decimal field swallows the key to
                        ' keep its fixed layout, while other types let the base control delete. If
                        ' every digit is selected, a Decimal field is emptied; for Delete, the key
                        ' is also swallowed, and calling OnKeyPress with a null character makes it
                        ' rebuild the zero placeholder straight away. For Backspace, OnKeyUp does
                        ' that rebuild.
                        If SelectionLength > 0 Then
                            If Not GetIniciarDigitacao(Text, SelectionStart, SelectionLength) Then
                                If InputType = _ITipo.Decimal Then
                                    e.SuppressKeyPress = True
                                End If
                                Exit Select
                            Else
                                If InputType = _ITipo.Decimal Then
                                    Text = ""
                                    If e.KeyData = Keys.Delete Then
                                        e.SuppressKeyPress = True
                                        OnKeyPress(New System.Windows.Forms.KeyPressEventArgs(Chr(0)))
                                    End If
                                End If
                            End If

                        ElseIf Text <> String.Empty Then
                            If _InputType = _ITipo.Decimal Then
                                Dim iPosPonto As Integer
                                iPosPonto = Text.IndexOf(",")

                                If e.KeyData = Keys.Delete Then

                                    ' Delete on the comma jumps over it instead of removing it.
                                    If SelectionStart = iPosPonto Then
                                        e.SuppressKeyPress = True
                                        SelectionStart = iPosPonto + 1
                                    ElseIf SelectionStart > iPosPonto Then : If SelectionStart < Text.Count Then : Dim iCurSel As Integer
                                            iCurSel = SelectionStart
                                            Text = Text.Remove(SelectionStart, 1).Insert(SelectionStart, "0")
                                            e.SuppressKeyPress = True
                                            SelectionStart = iCurSel + 1
                                        End If

                                    End If

                                    ' The caret is never left in front of the minus.
                                    If Text.Substring(0, 1) = "-" AndAlso SelectionStart = 0 Then
                                        SelectionStart = 1
                                    End If

                                ElseIf e.KeyData = Keys.Back Then

                                    ' Backspace just after the comma steps left over it instead of
                                    ' deleting it.
                                    If SelectionStart - 1 = iPosPonto Then
                                        e.SuppressKeyPress = True
                                        SelectionStart -= 1
                                    ElseIf SelectionStart > iPosPonto Then : Dim iCurSel As Integer : iCurSel = SelectionStart : Text = Text.Remove(SelectionStart - 1, 1).Insert(SelectionStart - 1, "0")
                                        e.SuppressKeyPress = True
                                        SelectionStart = iCurSel - 1
                                    End If

                                    ' Backspace with the caret just after the minus would erase
                                    ' the sign, so it is swallowed.
                                    If Text.Substring(0, 1) = "-" AndAlso SelectionStart = 1 Then
                                        e.SuppressKeyPress = True
                                    End If
                                End If

                                If SelectionLength = Text.Length Then

                                    If Text.Substring(0, 1) = "-" Then
                                        MaxLength = MaxLength - 1
                                    End If

                                    Text = "0"
                                    Text = FormatDec(Text, Decimais)
                                    Text = Text
                                    FormatarMaskDescimal()
                                    _IniciarEntrada = True
                                    SelectionStart = 1
                                    e.Handled = True
                                ElseIf Text.Substring(0, 1) = "-" AndAlso SelectionStart = 0 Then
                                    SelectionStart = 1
                                    If SelectionLength > 0 Then
                                        SelectionLength = SelectionLength - 1
                                    End If
                                End If
                            ElseIf _InputType = _ITipo.Integer Then
                                If SelectionLength = Text.Length Then

                                    If Text.Substring(0, 1) = "-" Then
                                        MaxLength = MaxLength - 1
                                    End If

                                    Text = "0"
                                    Text = FormatDec(Text, Decimais)
                                    Text = Text
                                    FormatarMaskDescimal()
                                    _IniciarEntrada = True
                                    SelectionStart = 1
                                    e.Handled = True

                                ElseIf Text.Substring(0, 1) = "-" Then
                                    If SelectionStart = 0 Then
                                        SelectionStart = 1
                                        If SelectionLength > 0 Then
                                            SelectionLength = SelectionLength - 1
                                        End If
                                    ElseIf e.KeyData = Keys.Back AndAlso SelectionStart = 1 Then
                                        e.SuppressKeyPress = True
                                    End If

                                End If
                            End If
                        End If
                End Select
            End If

            ' The base control processes the key unless SuppressKeyPress was set above.
            MyBase.OnKeyDown(e)
        Catch ex As Exception
            Throw New Exception("OnKeyDown: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Decides, for each typed character, whether the base control inserts it, or whether the
    ''' method rewrites Text itself and marks the event handled. A Decimal field works largely in
    ''' overwrite mode right of the comma, while a minus typed into a numeric field toggles the
    ''' sign. Any error is rethrown with the method name added.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Try
            Dim iCurSelA As Integer
            Dim iCurSelL As Integer

            ' The caret is saved first, because the rewrites of Text below move it, and the sign
            ' toggles and leading-zero checks need the position as it was when the key was
            ' pressed.
            iCurSelA = SelectionStart
            iCurSelL = SelectionLength

            Dim sNeg As String
            sNeg = ""

            If _InputType <> _ITipo.SomenteNumero Then
                ' Numeric text is never allowed to be empty: it is rebuilt as the zero
                ' placeholder, for example "0,00" with two places, and entry starts over.
                If Text = String.Empty Then
                    Text = FormatDec(Text, Decimais)
                    FormatarMaskDescimal()
                    _IniciarEntrada = True
                End If
                sNeg = IIf(Text.Substring(0, 1) = "-", Text.Substring(0, 1), "")
                ' With a negative value fully selected, the typed character replaces everything
                ' and the sign is lost. A digit 7 with two places gives "7,00", while a non-digit
                ' reads as 0 through Val.
                If sNeg = "-" AndAlso SelectionLength = Text.Count Then
                    Text = FormatDec(e.KeyChar, _Decimais)
                    SelectionStart += 1
                    SelectionLength = 0
                    e.KeyChar = ""
                    e.Handled = True
                ElseIf sNeg = "-" AndAlso iCurSelA = 0 Then
                    SelectionStart = Text.Length
                End If
            End If


            Select Case _InputType
                Case _ITipo.SomenteNumero
                    ' Char.IsNumber also accepts non-ASCII numeric characters; every other
                    ' character except Backspace is discarded.
                    If e.KeyChar <> Chr(Keys.Back) AndAlso Char.IsNumber(e.KeyChar) = False Then
                        e.Handled = True
                    End If
                Case _ITipo.Decimal
                    If e.KeyChar <> Chr(Keys.Back) Then

                        If Char.IsNumber(e.KeyChar) Then

                            Dim iCurSelStartOLD As Integer
                            iCurSelStartOLD = SelectionStart

                            ' Because OnKeyUp clears the flag after every key, this recheck is the
                            ' usual path. Entry starts over only when nothing is selected, the
                            ' caret is on the integer side and the value is zero. In that case the
                            ' first "0" is removed and the caret is placed where it was, so typing
                            ' 7 into "0,00" at position 0 gives "7,00".
                            If Not _IniciarEntrada Then
                                _IniciarEntrada = (SelectionLength = 0) AndAlso Not (SelectionStart > Text.IndexOf(","))

                                If _IniciarEntrada Then
                                    Dim sTMPNumeric As String
                                    sTMPNumeric = ""

                                    If IXROVELStrToFloat(Text) < 0 Then
                                        sTMPNumeric = Text.Substring(1, Text.IndexOf(","))
                                    Else
                                        sTMPNumeric = Text.Substring(0, Text.IndexOf(","))
                                    End If

                                    _IniciarEntrada = IXROVELStrToFloat(Text) = 0

                                    If _IniciarEntrada Then
                                        Dim iAuxChar As Integer
                                        iAuxChar = Text.IndexOf("0")

                                        If iAuxChar > -1 Then
                                            Text = Text.Remove(iAuxChar, 1)
                                            SelectionStart = iAuxChar
                                        End If
                                        _IniciarEntrada = False
                                    End If
                                End If
                            End If


                            ' A fully selected field is replaced by the typed digit formatted to
                            ' the field's places, with the caret right after that digit.
                            If SelectionLength = Text.Count Then
                                Text = FormatDec(e.KeyChar, _Decimais)
                                SelectionStart += 1
                                SelectionLength = 0
                                e.KeyChar = ""
                                e.Handled = True
                                Exit Select
                            End If

                            ' With the caret on the comma and the field full, or with a selection,
                            ' the digit overwrites the first decimal: full "12,34" with the caret
                            ' at 2 and 9 typed gives "12,94", with the caret at 4.
                            If SelectionStart = Text.IndexOf(",") Then
                                If MaxLength = Text.Count OrElse SelectionLength > 0 Then
                                    Text = Text.Remove(SelectionStart + 1, 1).Insert(SelectionStart + 1, e.KeyChar)
                                    SelectionStart = iCurSelStartOLD + 2
                                    SelectionLength = 0
                                    e.KeyChar = ""
                                    e.Handled = True
                                    Exit Select
                                End If
                            End If

                            ' Right of the comma, a digit overwrites the one under the caret, or
                            ' the last one when the caret is at the end. "12,34" with the caret at
                            ' 3 gives "12,94", and at the end "12,39" with the caret staying put.
                            If SelectionStart > Text.IndexOf(",") Then

                                If SelectionStart = Text.Count Then
                                    Text = Text.Remove(SelectionStart - 1, 1).Insert(SelectionStart - 1, e.KeyChar)
                                    SelectionStart = iCurSelStartOLD
                                    e.KeyChar = ""
                                    e.Handled = True
                                Else
                                    Text = Text.Remove(SelectionStart, 1).Insert(SelectionStart, e.KeyChar)
                                    SelectionStart = iCurSelStartOLD + 1
                                    e.KeyChar = ""
                                    e.Handled = True
                                End If
                                Exit Select
                            End If
                            ' A selection that reaches into the decimals is not overwritten; the
                            ' key is dropped and the caret goes to the comma.
                            If SelectionLength > 0 AndAlso SelectionStart + SelectionLength > Text.IndexOf(",") Then
                                'SE ESTA PINTADO E PASSA DO INICIARENTRADA
                                SelectionLength = 0
                                SelectionStart = Text.IndexOf(",")
                                e.KeyChar = ""
                                e.Handled = True

                            ElseIf e.KeyChar = "0" AndAlso IXROVELStrToFloat(Text) <> 0 Then
                                If sNeg = "-" AndAlso iCurSelA = 1 Then
                                    e.Handled = True
                                ElseIf sNeg <> "-" AndAlso iCurSelA = 0 Then
                                    e.Handled = True
                                End If
                            End If
                        Else
                            Select Case e.KeyChar
                                Case "-"
                                    ' A minus toggles the sign only when negatives are allowed and
                                    ' the value is not zero; MaxLength changes by one with the
                                    ' sign, and the caret shifts along with the text.
                                    If _Negativo Then
                                        If IXROVELStrToFloat(Text) <> 0 Then
                                            If Text.Substring(0, 1) = "-" Then
                                                MaxLength = MaxLength - 1
                                                Text = Text.Remove(0, 1)
                                                iCurSelA -= 1
                                            Else
                                                MaxLength = MaxLength + 1
                                                Text = Text.Insert(0, "-")
                                                iCurSelA += 1
                                            End If
                                            SelectionStart = If(iCurSelA < 0, 0, iCurSelA)
                                            e.Handled = True
                                        ElseIf SelectionLength = Text.Count Then
                                            e.Handled = True
                                        Else
                                            e.Handled = True
                                            e.KeyChar = ""
                                        End If
                                    Else
                                        e.Handled = True
                                        e.KeyChar = ""
                                    End If
                                ' Comma or dot inserts nothing; it moves the caret to the first
                                ' decimal digit and ends the start of entry.
                                Case ",", "."
                                    SelectionLength = 0
                                    SelectionStart = Text.IndexOf(",") + 1
                                    _IniciarEntrada = False
                                    e.Handled = True
                                    e.KeyChar = ""
                                Case Else
                                    e.Handled = True
                            End Select
                        End If
                    ElseIf SelectionLength <> Text.Length AndAlso iCurSelA = 2 AndAlso Text.Substring(0, 1) = "-" Then
                        Text = Text.Remove(iCurSelA - 1, 1)
                        If Text = String.Empty OrElse IXROVELStrToFloat(Text) = 0 OrElse Text = "-" Then
                            If Text.Substring(0, 1) = "-" Then
                                MaxLength = MaxLength - 1
                            End If

                            Text = FormatDec(Text, Decimais)
                            FormatarMaskDescimal()
                            _IniciarEntrada = True
                            e.Handled = True
                        Else
                            SelectionStart = 2
                            e.Handled = True
                        End If

                    End If
                Case _ITipo.Integer
                    If e.KeyChar <> Chr(Keys.Back) Then
                        If Char.IsNumber(e.KeyChar) Then
                            ' An integer field is at the start of entry when its value is zero and
                            ' nothing is selected; then the placeholder zero is removed so the
                            ' typed digit takes its place.
                            If Not _IniciarEntrada Then
                                _IniciarEntrada = IXROVELStrToFloat(Text) = 0 AndAlso SelectionLength = 0
                            End If
                            If _IniciarEntrada Then
                                Dim iAuxChar As Integer
                                iAuxChar = Text.IndexOf("0")

                                If iAuxChar > -1 Then
                                    Text = Text.Remove(iAuxChar, 1)
                                    SelectionStart = iAuxChar
                                End If
                                _IniciarEntrada = False
                            ElseIf iCurSelL = Text.Count OrElse GetIniciarDigitacao(Text, iCurSelA, iCurSelL) Then
                                Text = FormatDec(e.KeyChar, _Decimais)
                                SelectionStart += 1
                                SelectionLength = 0
                                e.KeyChar = ""
                                e.Handled = True
                            ElseIf e.KeyChar = "0" AndAlso IXROVELStrToFloat(Text) <> 0 Then
                                If sNeg = "-" AndAlso iCurSelA = 1 Then
                                    e.Handled = True
                                ElseIf sNeg <> "-" AndAlso iCurSelA = 0 Then
                                    e.Handled = True
                                End If
                            End If

                        Else
                            ' A minus toggles the sign only when negatives are allowed and the
                            ' value is nonzero, and MaxLength changes with the sign; any other
                            ' non-digit is discarded.
                            If e.KeyChar = "-" AndAlso _Negativo AndAlso IXROVELStrToFloat(Text) <> 0 Then
                                If Text.Substring(0, 1) = "-" Then
                                    MaxLength = MaxLength - 1
                                    Text = Text.Remove(0, 1)
                                    iCurSelA -= 1
                                Else
                                    MaxLength = MaxLength + 1
                                    Text = Text.Insert(0, "-")
                                    iCurSelA += 1
                                End If
                                SelectionStart = If(iCurSelA < 0, 0, iCurSelA)
                                e.Handled = True

                            Else
                                e.Handled = True
                            End If
                        End If
                    ElseIf SelectionLength <> Text.Length AndAlso iCurSelA = 2 AndAlso Text.Substring(0, 1) = "-" Then
                        Text = Text.Remove(iCurSelA - 1, 1)
                        If Text = String.Empty OrElse Text = "-" Then
                            If Text = "-" Then
                                MaxLength = MaxLength - 1
                            End If

                            Text = FormatDec(Text, Decimais)
                            FormatarMaskDescimal()
                            _IniciarEntrada = True
                            e.Handled = True
                        Else
                            SelectionStart = 2
                            e.Handled = True
                        End If
                    End If
            End Select

            ' The base control inserts the character unless Handled was set above.
            MyBase.OnKeyPress(e)
        Catch ex As Exception
            Throw New Exception("OnKeyPress: " & ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Runs after each key to repair Decimal and Integer text that editing left empty, holding only
    ''' a minus, or with an integer part missing before the comma. Any error is rethrown with the
    ''' method name added.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)

        Try

            If e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right Then
                _IniciarEntrada = False
            End If

            ' The start-of-entry flag lasts only until the key is released, unless the rebuild
            ' below sets it again.
            _IniciarEntrada = False

            If _InputType = _ITipo.Decimal Then
                Dim sNeg As String
                Dim bZerar As Boolean = False
                sNeg = ""

                ' Empty text or a bare minus is rebuilt as the zero placeholder. The sign's extra
                ' character is given back, and the caret is placed on the comma so that the next
                ' digit goes into the integer part.
                If Text = String.Empty OrElse Text = "-" Then
                    If Text = "-" Then
                        MaxLength = MaxLength - 1
                    End If
                    bZerar = True
                End If

                If bZerar Then
                    Text = FormatDec(Text, Decimais)
                    FormatarMaskDescimal()
                    _IniciarEntrada = True
                    SelectionStart = Text.IndexOf(",")
                    SelectionLength = 0
                ElseIf SelectionLength = Text.Count OrElse Text.IndexOf(",") < 0 Then
                    Text = FormatDec(Text, _Decimais)
                Else
                    ' The text is rebuilt from sign, integer part and decimals, and a missing
                    ' integer digit becomes "0", so ",50" becomes "0,50" and "-,50" becomes
                    ' "-0,50".
                    Dim sInteiro As String
                    Dim sDecimal As String
                    sInteiro = Text.Substring(0, Text.IndexOf(",")).Replace("-", "")
                    sDecimal = Text.Substring(Text.IndexOf(",") + 1)

                    If Text.Substring(0, 1) = "-" Then
                        sNeg = "-"
                    End If

                    If sInteiro = String.Empty Then
                        sInteiro = "0"
                    End If

                    Text = sNeg & sInteiro & "," & sDecimal
                End If
            ElseIf _InputType = _ITipo.Integer Then
                ' An integer field left empty or holding only a minus becomes zero again, with the
                ' caret after the digit.
                If Text = String.Empty OrElse Text = "-" Then
                    If Text = "-" Then
                        MaxLength = MaxLength - 1
                    End If

                    Text = FormatDec(Text, Decimais)
                    FormatarMaskDescimal()
                    _IniciarEntrada = True
                    SelectionStart = 1
                End If
            End If

            MyBase.OnKeyUp(e)
        Catch ex As Exception
            Throw New Exception("OnKeyUp: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds _MaskDecimal from Text with every "0" replaced by "A", then pads it on the left with
    ''' "A" up to MaxLength: "0,00" with MaxLength 17 gives thirteen A's followed by "A,AA".
    ''' </summary>
    Private Sub FormatarMaskDescimal()
        _MaskDecimal = Text.Replace("0", "A")


        ' MaxLength must leave room for at least one integer digit besides the comma and the
        ' decimals: with two places, a limit of 3 is raised to 4.
        If Decimais > 0 AndAlso MaxLength <= (Decimais + 1) Then
            MaxLength = Decimais + 1 + 1
        End If

        For i As Integer = 0 To (MaxLength - _MaskDecimal.Length) - 1
            _MaskDecimal = "A" & _MaskDecimal
        Next
    End Sub


    ''' <summary>
    ''' Returns ten to the given power, for example 100 for 2. Zero or a negative count gives 1, and
    ''' more than nine places exceeds the Integer range.
    ''' </summary>
    Private Function DivDecimal(ByVal QtCDecimais As Integer) As Integer
        Dim iDiv As Integer
        iDiv = 1
        For i = 1 To QtCDecimais
            iDiv = iDiv * 10
        Next

        Return iDiv
    End Function


    ''' <summary>
    ''' Converts text to a number with exactly decimalInt places, cutting off extra digits unless
    ''' bTrunca is False, in which case Format rounds. The "." in the pattern is the culture's
    ''' decimal separator, so the output is "12,34"-style under a comma culture, as the rest of the
    ''' control expects. If anything throws, the input is returned unchanged.
    ''' </summary>
    Private Function FormatDec(ByVal numeroString As String, ByVal decimalInt As Integer, Optional ByVal bTrunca As Boolean = True) As String
        Dim sNumero As String
        Dim sNumeric As String
        Dim iContador As Integer
        Dim sDefault As String
        sDefault = numeroString
        Try

            sNumero = String.Empty

            ' Val reads only "." as a decimal point and stops at the first character it cannot
            ' read, so commas are turned into dots first. "12,345" with two places becomes 12.345,
            ' then 12.34 after Trunca, and "12,34" once formatted. Text that is not a number reads
            ' as 0 and gives "0,00".
            numeroString = numeroString.Replace(",", ".")

            For iContador = 1 To decimalInt
                sNumero = sNumero & "0"
            Next iContador

            ' Builds a pattern such as "0.00" for two places, or "0." for none.
            sNumero = "0." & sNumero
            If bTrunca Then
                sNumeric = Trim(Format(Trunca(CDec(Val(numeroString)), decimalInt), sNumero))
            Else
                sNumeric = Trim(Format(Val(numeroString), sNumero))
            End If
            numeroString = numeroString.Replace(".", ",")

            Return sNumeric
        Catch ex As Exception
            Return sDefault
        End Try

    End Function


    ''' <summary>
    ''' Edits a separate TextBox holding a value with casas decimal places, either for one key press
    ''' in e or, when e is Nothing and bfocus is set, as a focus-time cleanup. It writes the text
    ''' and caret itself and marks the key handled, so the box never receives the raw character.
    ''' Errors are rethrown as they are.
    ''' </summary>
    Private Sub FormatValor(ByRef e As System.Windows.Forms.KeyPressEventArgs, ByRef ValorTextBox As System.Windows.Forms.TextBox, ByVal bfocus As Boolean, Optional ByVal casas As Integer = 2)

        Dim sInicio As String = String.Empty
        Dim sFinal As String = String.Empty
        Dim sTemp As String = String.Empty
        Dim lPosicao As Integer = 0
        Dim lPosicaoVirgula As Integer = 0

        Try
            If Not e Is Nothing Then
                ' Accepted keys are comma, digits, Backspace, character 127, space and minus;
                ' anything else is swallowed, and Exit Try skips the rest of the editing.
                If e.KeyChar <> "," AndAlso Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> Chr(Keys.Back) AndAlso _
                       e.KeyChar <> Chr(127) AndAlso e.KeyChar <> " " AndAlso e.KeyChar <> "-" Then
                    e.Handled = True

                    Exit Try
                End If
            End If

            ' Space resets the value to "0"; a lone "0" is cleared, so the first digit replaces it
            ' rather than following it.
            If Not e Is Nothing AndAlso e.KeyChar = " " Then
                ValorTextBox.Text = "0"
            ElseIf ValorTextBox.Text = "0" Then
                ValorTextBox.Text = String.Empty
            End If

            ' Minus flips the sign of a nonzero value read with Convert.ToDecimal in the current
            ' culture; for a blank or zero value it gives "0".
            If Not e Is Nothing AndAlso e.KeyChar = "-" Then
                If Not ValorTextBox.Text.Trim = String.Empty AndAlso Not Convert.ToDecimal(ValorTextBox.Text) = 0 Then : ValorTextBox.Text = Convert.ToDecimal(ValorTextBox.Text) * -1
                Else
                    ValorTextBox.Text = "0"
                End If
            End If


            ValorTextBox.Text = Trim(ValorTextBox.Text)

            ' Outside focus handling, a fully selected box is cleared when a digit is pressed, so
            ' the digit starts a fresh value; any other key resets it to "0".
            If Not bfocus AndAlso ValorTextBox.SelectionLength = ValorTextBox.Text.Length Then

                If Not Char.IsDigit(e.KeyChar) Then

                    ValorTextBox.Text = "0"
                Else
                    ValorTextBox.Text = String.Empty
                End If
            ElseIf bfocus AndAlso ValorTextBox.Text = String.Empty Then
                ValorTextBox.Text = "0"
            Else
                ' Otherwise the selection is collapsed, and the caret goes to the end, or, if it
                ' sat at 0 in text with a comma, just after the comma.
                ValorTextBox.SelectionLength = 0
                If ValorTextBox.Text.IndexOf(",") < 0 Then
                    ValorTextBox.SelectionStart = ValorTextBox.Text.Length
                Else
                    lPosicaoVirgula = ValorTextBox.Text.IndexOf(",") + 1
                    If ValorTextBox.SelectionStart = 0 Then : ValorTextBox.SelectionStart = lPosicaoVirgula
                    End If
                End If
                sTemp = String.Empty

            End If

            lPosicao = 0
            lPosicao = ValorTextBox.SelectionStart

            ' A comma typed into text without one appends the comma and casas zeros, with the
            ' caret on the first decimal: "12" becomes "12,00", with the caret at 3.
            If Not e Is Nothing AndAlso e.KeyChar = "," AndAlso casas > 0 Then
                If ValorTextBox.Text.IndexOf(",") < 0 Then
                    ValorTextBox.Text &= ","
                    For i As Integer = 0 To casas - 1
                        ValorTextBox.Text &= "0"
                    Next
                    ValorTextBox.SelectionStart = ValorTextBox.Text.IndexOf(",") + 1
                End If
            ElseIf Not e Is Nothing AndAlso Char.IsNumber(e.KeyChar) Then

                If ValorTextBox.Text.IndexOf(",") >= 0 Then
                    sInicio = ValorTextBox.Text.Substring(0, ValorTextBox.Text.IndexOf(","))
                    sFinal = ValorTextBox.Text.Substring(ValorTextBox.Text.IndexOf(",") + 1, ValorTextBox.Text.Length - (ValorTextBox.Text.IndexOf(",") + 1))

                    ' Right of the comma, the digit overwrites the decimal under the caret, or the
                    ' last decimal when the caret is at the end. Left of the comma, it replaces
                    ' the character before the caret: "12,00" with the caret at 1 and 5 typed
                    ' gives "52,00".
                    If lPosicao >= ValorTextBox.Text.IndexOf(",") + 1 Then
                        lPosicao = ValorTextBox.SelectionStart - (ValorTextBox.Text.IndexOf(",") + 1)
                        If ValorTextBox.SelectionStart < ValorTextBox.Text.Length Then
                            sFinal = sFinal.Substring(0, lPosicao) & e.KeyChar & sFinal.Substring(lPosicao + 1, sFinal.Length - (lPosicao + 1))
                        Else
                            sFinal = sFinal.Substring(0, sFinal.Length - 1) & e.KeyChar
                        End If
                    Else
                        sInicio = sInicio.Substring(0, lPosicao - 1) & e.KeyChar & sInicio.Substring(lPosicao, sInicio.Length - lPosicao)
                    End If


                    ValorTextBox.Text = sInicio & "," & sFinal

                    ' On the decimal side, the offset inside the decimals plus the comma position
                    ' plus one puts the caret just after the changed digit; the result is clamped
                    ' to the text length.
                    lPosicao = lPosicao + (ValorTextBox.Text.IndexOf(",") + 1) + 1 'ADICIONAR NA POSICAO +1 POR SER VIRGULA E QUERER O PROXIMO CARACTER PARA MUDAR SEU VALOR
                    If lPosicao > ValorTextBox.Text.Length - 1 Then : lPosicao = ValorTextBox.Text.Length
                    End If
                    ValorTextBox.SelectionStart = lPosicao
                Else

                    ' Without a comma, the digit is appended while there is room, a MaxLength of 0
                    ' counting as no limit; when the box is full, the digit replaces the last
                    ' character instead.
                    If ValorTextBox.Text.Length < ValorTextBox.MaxLength OrElse ValorTextBox.MaxLength = 0 Then
                        ValorTextBox.Text &= e.KeyChar
                    Else
                        ValorTextBox.Text = ValorTextBox.Text.Substring(0, ValorTextBox.Text.Length - 1)
                        ValorTextBox.Text &= e.KeyChar
                    End If

                    ValorTextBox.SelectionStart = ValorTextBox.Text.Length
                End If
            Else

                ' Backspace or character 127 on text without a comma drops the last character. If
                ' the text ends in a comma with the caret on it, the comma goes. Right of the
                ' first decimal, the digit before the caret becomes "0", so "12,34" gives "12,30".
                ' Otherwise the decimals are dropped, so "12,34" with the caret at 3 gives "12",
                ' and a single integer digit gives "0". An empty result becomes "0".
                If Not e Is Nothing AndAlso (Char.IsControl(e.KeyChar)) AndAlso (e.KeyChar = Chr(Keys.Back) OrElse e.KeyChar = Chr(127)) Then

                    If Trim(ValorTextBox.Text) <> String.Empty Then
                        If ValorTextBox.Text.IndexOf(",") < 0 Then
                            ValorTextBox.Text = ValorTextBox.Text.Substring(0, ValorTextBox.Text.Length - 1)
                            If ValorTextBox.SelectionStart > 0 Then
                                ValorTextBox.SelectionStart = ValorTextBox.SelectionStart - 1
                            End If
                        Else
                            lPosicaoVirgula = ValorTextBox.Text.IndexOf(",")
                            lPosicao = ValorTextBox.SelectionStart

                            If ValorTextBox.SelectionStart = lPosicaoVirgula AndAlso ValorTextBox.Text.Length = ValorTextBox.Text.Substring(0, lPosicaoVirgula + 1).Length Then
                                ValorTextBox.Text = ValorTextBox.Text.Substring(0, ValorTextBox.Text.Length - 1)
                                If ValorTextBox.SelectionStart > 0 Then
                                    ValorTextBox.SelectionStart = ValorTextBox.SelectionStart - 1
                                End If
                            ElseIf lPosicao > lPosicaoVirgula + 1 Then
                                sTemp = ValorTextBox.Text.Substring(0, lPosicao - 1) & "0"
                                If lPosicao < ValorTextBox.Text.Length Then
                                    ValorTextBox.Text = sTemp & ValorTextBox.Text.Substring(lPosicao, ValorTextBox.Text.Length - lPosicao)
                                Else
                                    ValorTextBox.Text = sTemp
                                End If
                                If ValorTextBox.SelectionStart > 0 Then
                                    ValorTextBox.SelectionStart = ValorTextBox.SelectionStart - 1
                                End If
                            Else
                                sInicio = ValorTextBox.Text.Substring(0, lPosicaoVirgula)
                                If sInicio.Length > 1 Then
                                    sInicio = sInicio.Substring(0, sInicio.Length)
                                Else
                                    sInicio = "0"
                                End If
                                ValorTextBox.Text = sInicio

                                ValorTextBox.SelectionStart = sInicio.Length - 1

                            End If
                        End If
                        If Trim(ValorTextBox.Text = String.Empty) Then
                            ValorTextBox.Text = "0"
                        End If
                    End If

                ElseIf bfocus AndAlso casas > 0 Then

                    If Trim(ValorTextBox.Text) <> String.Empty Then
                        If ValorTextBox.Text.IndexOf(",") < 0 AndAlso casas > 0 Then
                            If ValorTextBox.Text.Length = ValorTextBox.MaxLength - 1 Then

                                ValorTextBox.Text = ValorTextBox.Text.Substring(0, ValorTextBox.Text.Length - casas) & "," & ValorTextBox.Text.Substring(ValorTextBox.Text.Length - casas, casas)
                            ElseIf ValorTextBox.Text.Length = ValorTextBox.MaxLength - (casas + 1) OrElse ValorTextBox.Text.Length + (casas + 1) < ValorTextBox.MaxLength Then
                                ValorTextBox.Text &= ","
                                For i As Integer = 0 To casas - 1
                                    ValorTextBox.Text &= "0"
                                Next
                            ElseIf ValorTextBox.Text.Length = 0 Then
                                ValorTextBox.Text = 0
                                For i As Integer = 0 To casas - 1
                                    ValorTextBox.Text &= "0"
                                Next
                            Else
                                ValorTextBox.Text &= ","
                                For i As Integer = 0 To casas - 1
                                    ValorTextBox.Text &= "0"
                                Next
                            End If


                        ElseIf ValorTextBox.Text.IndexOf(",") >= 0 Then


                            ' With a comma present, the decimals are padded or cut to exactly
                            ' casas digits: "12,5" becomes "12,50" and "12,345" becomes "12,34".
                            lPosicao = ValorTextBox.Text.IndexOf(",") + 1

                            sInicio = ValorTextBox.Text.Substring(0, ValorTextBox.Text.IndexOf(","))
                            sFinal = ValorTextBox.Text.Substring(ValorTextBox.Text.IndexOf(",") + 1, ValorTextBox.Text.Length - (ValorTextBox.Text.IndexOf(",") + 1))

                            'Se a quantidade de casas compactas le digitar incompletas colocando zeros á direita,
                            ' para isso cortamos as casas excedentes
                            If sFinal.Length < casas Then
                                For i As Integer = 0 To casas - sFinal.Length - 1
                                    sFinal = sFinal & "0"
                                Next
                            ElseIf sFinal.Length > casas Then
                                sFinal = sFinal.Substring(0, casas)
                            End If

                            ValorTextBox.Text = sInicio & "," & sFinal

                        End If
                    Else
                        ' Blank text becomes zero with casas decimals, such as "0,00".
                        ValorTextBox.Text = "0"
                        ValorTextBox.Text &= ","
                        For i As Integer = 0 To casas - 1
                            ValorTextBox.Text &= "0"
                        Next
                    End If
                ElseIf bfocus AndAlso casas = 0 AndAlso Trim(ValorTextBox.Text) = String.Empty Then
                    ValorTextBox.Text = "0"

                ElseIf bfocus AndAlso casas = 0 AndAlso lPosicaoVirgula > 0 Then
                    ValorTextBox.Text = ValorTextBox.Text.Substring(0, lPosicaoVirgula - 1)

                End If


            End If

            ' A blank or zero result is always replaced by the canonical zero from FormatDec.
            If Trim(ValorTextBox.Text) = String.Empty OrElse IXROVELStrToFloat(ValorTextBox.Text) = 0 Then
                ValorTextBox.Text = FormatDec("0", casas)
            End If

            ' The key was applied by hand above, so the box must not insert it a second time.
            If Not e Is Nothing Then e.Handled = True


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns the integer part by text, cutting toward zero: 12.75 gives 12 and -3.9 gives -3.
    ''' Commas are mapped to dots first, so the cut finds the decimal point whichever separator the
    ''' current culture writes.
    ''' </summary>
    Private Function MyTrunc(ByVal Valor As Decimal) As Decimal
        Dim sValor As String
        sValor = Convert.ToString(Valor).Replace(",", ".")
        Dim lPos As Integer
        lPos = InStr(sValor, ".")

        If lPos > 0 Then
            sValor = Mid(sValor, 1, lPos - 1)
        End If

        Return CDec(Val(sValor))
    End Function

    ''' <summary>
    ''' Returns "" unless the clipboard holds text that IsNumeric accepts once spaces are removed.
    ''' That text is rebuilt from ASCII digits, a minus in the first position only, and dots or
    ''' commas all turned into commas; every other character is dropped. When negatives are not
    ''' allowed, the minus of a negative value is removed, so "-12,5" gives "12,5".
    ''' </summary>
    Private Function GetClipBoardText() As String
        Dim sData As String
        sData = ""
        If Windows.Forms.Clipboard.ContainsText Then

            Dim sClipboard As String
            Dim sTokenTemp As String
            Dim iAux As Integer

            sClipboard = Windows.Forms.Clipboard.GetText.Trim.Replace(" ", "")
            If IsNumeric(sClipboard) Then
                For iAux = 0 To sClipboard.Count - 1
                    sTokenTemp = sClipboard.Substring(iAux, 1)
                    ' Characters outside the range 48 to 57, the ASCII digits, need handling here.
                    If Asc(sTokenTemp) < 48 OrElse Asc(sTokenTemp) > 57 Then
                        'PODERÁ SER ALGUM CARACTER " "
                        If sTokenTemp = "-" Then
                            If Not iAux = 0 Then
                                sTokenTemp = ""
                            End If
                        ElseIf (sTokenTemp = "." OrElse sTokenTemp = ",") Then
                            sTokenTemp = ","
                        Else
                            sTokenTemp = ""
                        End If
                    End If
                    sData = sData & sTokenTemp
                Next
                If IXROVELStrToFloat(sData) < 0 AndAlso Not _Negativo Then : sData = sData.Replace("-", "")
                End If
            End If
        End If
        Return sData
    End Function

    ''' <summary>
    ''' True when the selection from iPosStart over iPosLen characters holds every digit of sNumero,
    ''' or when sNumero has no digits left after removing commas, dots and minus. For "12,34", start
    ''' 0 and length 5 collect "1234" and give True, while start 1 and length 4 collect "234" and
    ''' give False. A start past the end collects nothing and gives False whenever digits exist.
    ''' </summary>
    Private Function GetIniciarDigitacao(ByVal sNumero As String, ByVal iPosStart As Integer, ByVal iPosLen As Integer) As Boolean
        Dim bResult As Boolean
        bResult = False
        Dim sValue As String
        Dim sFinal As String
        sFinal = ""
        sValue = (sNumero & "").Replace(",", "").Replace(".", "").Replace("-", "").Trim
        If Not sValue = "" Then
            If iPosStart > -1 AndAlso iPosLen > 0 Then
                Dim i As Integer
                For i = iPosStart To sNumero.Count - 1
                    If iPosLen < 1 Then
                        Exit For
                    Else
                        If Char.IsDigit(sNumero.Substring(i, 1)) Then
                            sFinal = sFinal & sNumero.Substring(i, 1)
                        End If
                        iPosLen -= 1
                    End If
                Next i
                bResult = sValue = sFinal
            End If
        Else
            bResult = True
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Reads text as a number whether it uses "." or "," as its decimal point, by mapping both to
    ''' the current culture's separator, so "12.5" and "12,5" both give 12.5. Blank text gives 0,
    ''' and any parse failure also gives 0, so callers treat invalid text exactly like zero. The
    ''' value is parsed as Decimal and returned as Double.
    ''' </summary>
    Private Function IXROVELStrToFloat(ByVal sNumero As String) As Double
        Try
            Dim sSeparador As String

            sSeparador = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

            sNumero = sNumero.Replace(".", sSeparador).Replace(",", sSeparador)
            sNumero = Trim(sNumero)

            If sNumero = String.Empty Then : sNumero = "0"
            End If

            Dim dAux As Double

            dAux = Decimal.Parse(sNumero)


            Return dAux

        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Truncates to iCasas places by shifting the point, cutting toward zero and shifting back:
    ''' 12.349 with two places gives 1234.9, then 1234, then 12.34, and -1.239 gives -1.23.
    ''' </summary>
    Private Function Trunca(ByVal iValor As Decimal, Optional ByVal iCasas As Integer = 2) As Decimal
        Return MyTrunc(iValor * DivDecimal(iCasas)) / DivDecimal(iCasas)
    End Function

End Class
