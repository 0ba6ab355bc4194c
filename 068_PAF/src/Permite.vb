' Reads permission flags from online.ini in the current directory, per module under section PAF
' and per function under section PAF-<module>.
Imports Auxiliares.Publicas

Public Class Permite

    Public Shared Function Funcao(sModulo As String, sFuncao As String) As Boolean
        Try
            Dim sPermitir As String = "N"

            objINI.VarIni("PAF-" & sModulo, sFuncao, sPermitir, CurDir() & "\online.ini", "R")

            ' Only "S" in either case grants permission. The value starts as "N", so any other
            ' value denies.
            Return sPermitir.ToUpper = "S"

        Catch ex As Exception
            Throw New Exception("Erro " & vbNewLine & ex.Message)
        End Try
    End Function

    Public Shared Function Modulo(sModulo As String) As Boolean
        Try
            Dim sPermitir As String = "N"

            objINI.VarIni("PAF", sModulo, sPermitir, CurDir() & "\online.ini", "R")

            Return sPermitir.ToUpper = "S"

        Catch ex As Exception
            Throw New Exception("Erro " & vbNewLine & ex.Message)
        End Try
    End Function

End Class
