''' <summary>
''' The menu's background jobs (FormEvteVik.APIs queues DadosGerais): the partner ERP
''' integration's settings-watching thread (015 ThreadIntegracoes), which runs in the queued task.
''' </summary>
Public Class ClassAPIFuncoes

    Public Sub DadosGerais(ByVal iTipo As Integer)
        Call New IntegracaoERP.ThreadIntegracoes().THStart(iTipo)
    End Sub

End Class
