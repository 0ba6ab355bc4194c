Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports ZenreRa

Namespace P081

    ''' <summary>
    ''' The numeric box of the screens (TEdit) as a user types into it: each key goes through the
    ''' control's own key handling (key down, character, key up), in the Brazilian number format the
    ''' program runs with, after the box was entered with Tab, which selects its text.
    ''' </summary>
    Public Class TEditTests

        Private Class Caixa
            Inherits TEdit

            Public Sub New(ByVal eTipo As _ITipo, ByVal iDecimais As Integer, ByVal bNegativo As Boolean)
                Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
                CreateControl()
                InputType = eTipo
                Decimais = iDecimais
                Negativo = bNegativo
                SelectAll()
            End Sub

            ''' <summary>Each character as one key; Chr(8) is Backspace.</summary>
            Public Sub Teclar(ByVal sTeclas As String)
                For Each c As Char In sTeclas
                    Dim eTecla As Keys
                    Select Case c
                        Case "-"c : eTecla = Keys.OemMinus
                        Case ","c : eTecla = Keys.Oemcomma
                        Case ChrW(8) : eTecla = Keys.Back
                        Case Else : eTecla = CType(AscW(Char.ToUpper(c)), Keys)
                    End Select
                    Dim oDown As New KeyEventArgs(eTecla)
                    OnKeyDown(oDown)
                    If Not oDown.SuppressKeyPress Then
                        Dim oPress As New KeyPressEventArgs(c)
                        OnKeyPress(oPress)
                        If Not oPress.Handled AndAlso oPress.KeyChar <> ChrW(0) Then
                            If oPress.KeyChar = ChrW(8) Then
                                If SelectionLength = 0 AndAlso SelectionStart > 0 Then SelectionStart -= 1 : SelectionLength = 1
                                SelectedText = ""
                            ElseIf TextLength - SelectionLength < MaxLength Then
                                SelectedText = oPress.KeyChar
                            End If
                        End If
                    End If
                    OnKeyUp(New KeyEventArgs(eTecla))
                Next
            End Sub

            ''' <summary>Ctrl with the key, down and up.</summary>
            Public Sub Atalho(ByVal eTecla As Keys)
                OnKeyDown(New KeyEventArgs(Keys.Control Or eTecla))
                OnKeyUp(New KeyEventArgs(Keys.Control Or eTecla))
            End Sub
        End Class

        <Fact>
        Public Sub DigitarValorDecimal()
            Dim oCaixa As New Caixa(TEdit._ITipo.Decimal, 2, False)
            Assert.Equal("0,00", oCaixa.Text)
            oCaixa.Teclar("12,5")
            Assert.Equal("12,50", oCaixa.Text)
        End Sub

        <Fact>
        Public Sub CasasDecimaisNaoAumentamNemSomem()
            Dim oCaixa As New Caixa(TEdit._ITipo.Decimal, 2, False)
            ' Past the comma a digit overwrites, and at the end it replaces the last place.
            oCaixa.Teclar("12,579")
            Assert.Equal("12,59", oCaixa.Text)
            ' Backspace on a decimal place zeroes the digit instead of removing it.
            oCaixa.Teclar(ChrW(8))
            Assert.Equal("12,50", oCaixa.Text)
            Assert.Equal(4, oCaixa.SelectionStart)
        End Sub

        <Fact>
        Public Sub SinalSoQuandoAceitaNegativoESoForaDoZero()
            Dim oSemSinal As New Caixa(TEdit._ITipo.Decimal, 2, False)
            oSemSinal.Teclar("5-")
            Assert.Equal("5,00", oSemSinal.Text)

            Dim oComSinal As New Caixa(TEdit._ITipo.Decimal, 2, True)
            oComSinal.Teclar("-")
            Assert.Equal("0,00", oComSinal.Text)
            oComSinal.Teclar("5-")
            Assert.Equal("-5,00", oComSinal.Text)
            ' The sign takes its own place, so the digits keep their room.
            Assert.Equal(18, oComSinal.MaxLength)
            oComSinal.Teclar("-")
            Assert.Equal("5,00", oComSinal.Text)
            Assert.Equal(17, oComSinal.MaxLength)
        End Sub

        <Fact>
        Public Sub InteiroTrocaOZeroPeloPrimeiroDigito()
            Dim oCaixa As New Caixa(TEdit._ITipo.Integer, 0, False)
            Assert.Equal("0", oCaixa.Text)
            oCaixa.Teclar("42")
            Assert.Equal("42", oCaixa.Text)
        End Sub

        ''' <summary>
        ''' Edits that leave a box without its comma or its text: Ctrl+C on an empty box copies
        ''' nothing and goes on; a value whose comma was cut away is formatted again on key up; a
        ''' decimal box turned to Integer keeps the integer part.
        ''' </summary>
        <Fact>
        Public Sub CopiaVaziaVirgulaCortadaETrocaParaInteiro()
            Dim oVazia As New Caixa(TEdit._ITipo.SomenteNumero, 0, False)
            oVazia.Atalho(Keys.C)
            Assert.Equal("", oVazia.Text)

            Dim oCaixa As New Caixa(TEdit._ITipo.Decimal, 2, False)
            oCaixa.Teclar("12,5")
            oCaixa.SelectionStart = 1
            oCaixa.SelectionLength = 3
            oCaixa.SelectedText = ""
            oCaixa.Atalho(Keys.X)
            Assert.Equal("10,00", oCaixa.Text)

            oCaixa.Text = "12,50"
            oCaixa.InputType = TEdit._ITipo.Integer
            Assert.Equal("12", oCaixa.Text)
        End Sub

        <Fact>
        Public Sub SomenteNumeroRecusaOQueNaoEDigito()
            Dim oCaixa As New Caixa(TEdit._ITipo.SomenteNumero, 0, True)
            Assert.Equal("", oCaixa.Text)
            Assert.False(oCaixa.Negativo)
            oCaixa.Teclar("1a-2,3")
            Assert.Equal("123", oCaixa.Text)
        End Sub

    End Class

End Namespace
