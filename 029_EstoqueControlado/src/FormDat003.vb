' Asks for a month and year typed as "MM/YYYY" and turns them into the first and last day of that
' month. Enter runs Periodo, which checks the month (1 to 12) and the year (1951 to 2999). Periodo
' then calls SelData to fill sDtaInicio and sDtaFim as "dd/MM/yyyy" text, and then closes. F9 and
' Escape close without filling them, so the caller can treat empty fields as no period chosen.
' Errors are wrapped in new exceptions whose messages start with the method name.
Imports Auxiliares
Imports System

Public Class FormDat003

#Region "Declaração de Variáveis/Objetos/Classes"

    Public bF9 As Boolean = False
    ''' <summary>
    ''' Both stay empty unless a valid period has been confirmed with Enter.
    ''' </summary>
    Public sDtaInicio As String = String.Empty
    Public sDtaFim As String = String.Empty

    Private oData As New Auxiliares.Data

#End Region

#Region "Métodos e Funções"

    ''' <summary>
    ''' AndAlso binds tighter than Or, so the test reads (divisible by 4 and not by 100) or
    ''' divisible by 400. For example 2024 gives True, 1900 gives False and 2000 gives True.
    ''' </summary>
    Public Shared Function AnoBissexto(iAno As Integer) As Boolean

        Try
            Return iAno Mod 4 = 0 AndAlso iAno Mod 100 <> 0 Or iAno Mod 400 = 0
        Catch ex As Exception
            Throw New Exception("AnoBissexto" & vbCrLf & ex.Message)
        End Try

    End Function

#End Region

#Region "Eventos"

    Private Sub FormDat003_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

            txtDtaMaskrt.Select()

        Catch ex As Exception

            Throw New Exception("FormDat003_Load -" & vbCrLf & ex.Message)

        End Try

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try
            Sair()
        Catch ex As Exception
            Throw New Exception("F9Button_Click -" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Splits the text on "/": the first part is the month and the second the year. Each failed
    ''' check shows a warning and leaves the form open.
    ''' </summary>
    Protected Sub Periodo()

        Dim sAux(1) As String

        Dim iMes As Integer = 0
        Dim iAno As Integer = 0

        Try

            sAux = txtDtaMaskrt.Text.Split("/")

            If Not String.IsNullOrEmpty(Convert.ToString(sAux(0)).Trim) Then

                ' Non-numeric month text such as "ab" throws here, and the Catch re-raises it
                ' prefixed with "Periodo".
                iMes = Convert.ToInt32(sAux(0))

                If iMes >= 1 AndAlso iMes <= 12 Then

                    iAno = 0

                    ' TryParse leaves iAno at 0 on failure, which then fails the range check
                    ' below.
                    Integer.TryParse(sAux(1), iAno)

                    ' Both bounds are exclusive, so 1951 through 2999 are accepted.
                    If iAno > 1950 AndAlso iAno < 3000 Then

                        ' The parsed month is passed as two-digit text; the year text is passed as typed.
                        SelData(iMes.ToString("00"), sAux(1))

                        Sair()

                    Else

                        MessageBox.Show("Formato Incorreto Para o Ano !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' Leaving without Sair keeps the form open so the entry can be corrected.
                        Exit Sub

                    End If

                Else

                    MessageBox.Show("Formato Incorreto Para o Mês !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub

                End If

            Else

                ' Reached when the month part is blank, for example when nothing was typed.
                MessageBox.Show("Informe o Período !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If

        Catch ex As Exception

            Throw New Exception("Periodo" & vbCrLf & ex.Message)

        End Try

    End Sub

    Protected Sub Sair()

        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Sair -" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Needs a two-digit month from "01" to "12"; any other text matches no Case and leaves both
    ''' fields unchanged. For example "02" with "2024" gives "01/02/2024" and "29/02/2024".
    ''' </summary>
    Protected Sub SelData(ByRef sMes As String, ByRef sAno As String)

        Try

            Select Case sMes

                Case "01"

                    sDtaInicio = "01/01/" & sAno
                    sDtaFim = "31/01/" & sAno

                Case "02"

                    ' The year text is converted implicitly to the Integer parameter; "2023"
                    ' yields False, so February ends on day 28.
                    If AnoBissexto(sAno) Then
                        sDtaInicio = "01/02/" & sAno
                        sDtaFim = "29/02/" & sAno
                    Else
                        sDtaInicio = "01/02/" & sAno
                        sDtaFim = "28/02/" & sAno
                    End If

                Case "03"

                    sDtaInicio = "01/03/" & sAno
                    sDtaFim = "31/03/" & sAno

                Case "04"

                    sDtaInicio = "01/04/" & sAno
                    sDtaFim = "30/04/" & sAno

                Case "05"

                    sDtaInicio = "01/05/" & sAno
                    sDtaFim = "31/05/" & sAno

                Case "06"

                    sDtaInicio = "01/06/" & sAno
                    sDtaFim = "30/06/" & sAno

                Case "07"

                    sDtaInicio = "01/07/" & sAno
                    sDtaFim = "31/07/" & sAno

                Case "08"

                    sDtaInicio = "01/08/" & sAno
                    sDtaFim = "31/08/" & sAno

                Case "09"

                    sDtaInicio = "01/09/" & sAno
                    sDtaFim = "30/09/" & sAno

                Case "10"

                    sDtaInicio = "01/10/" & sAno
                    sDtaFim = "31/10/" & sAno

                Case "11"

                    sDtaInicio = "01/11/" & sAno
                    sDtaFim = "30/11/" & sAno

                Case "12"

                    sDtaInicio = "01/12/" & sAno
                    sDtaFim = "31/12/" & sAno

            End Select

        Catch ex As Exception
            Throw New Exception("SelData" & vbCrLf & ex.Message)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Enter validates and may close the form; F9 and Escape both close it at once, with the date
    ''' fields left as they were.
    ''' </summary>
    Private Sub txtDtaMaskrt_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDtaMaskrt.KeyDown

        Try

            Select Case True

                Case e.KeyData = Keys.Enter

                    Periodo()

                Case e.KeyData = Keys.F9

                    Sair()

                Case e.KeyData = Keys.Escape

                    Sair()

            End Select

        Catch ex As Exception

            Throw New Exception("txtDtaMaskrt_KeyDown" & vbCrLf & ex.Message)

        End Try

    End Sub

End Class
