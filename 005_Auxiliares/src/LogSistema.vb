Imports System.IO

''' <summary>
''' The program's trace file: one line per entry, with the time in front, in Log\yyyyMMdd.log
''' under the working folder.
''' </summary>
Public Class LogSistema

    ''' <summary>The terminal, cashier, sale, quote and card the entries belong to (set by 004's checkout).</summary>
    Public Terminal, Caixa, NroVenda, NroOrcamento, Comanda As String

    ''' <summary>Appends sTexto to the day's log, after those of the identifiers that are set; a log that cannot be written is let go.</summary>
    Public Sub LogSimples(ByVal sTexto As String)
        Try
            For Each sIdent As String In {Comanda, NroOrcamento, NroVenda, Caixa, Terminal}
                If Not String.IsNullOrEmpty(sIdent) Then sTexto = sIdent & " " & sTexto
            Next
            Dim sPasta As String = Path.Combine(CurDir(), "Log")
            Directory.CreateDirectory(sPasta)
            File.AppendAllText(Path.Combine(sPasta, Date.Now.ToString("yyyyMMdd") & ".log"),
                               Date.Now.ToString("dd/MM/yyyy HH:mm:ss.fff") & " " & sTexto & vbCrLf, System.Text.Encoding.Default)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The same entry as LogSimples, under the name the reports call.</summary>
    Public Sub LogSistema(ByVal sTexto As String)
        LogSimples(sTexto)
    End Sub

End Class
