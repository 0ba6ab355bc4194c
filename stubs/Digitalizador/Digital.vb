' Stand-in for the fingerprint reader facade Digitalizador: the Digital class that the login screen
' FormLogSql in 021 drives, and the clsPublicas state it shares with the reader wrapper in 026.
' The reader and its vendor SDKs can't be had on this machine, so Digital reports that no reader
' is attached: Ativo is False, the screen hides its fingerprint option and the login goes through
' user and password. Executar does nothing but say so, and the status is never OK. Only the
' members that 021 and 026 call are here.

Public Class clsPublicas

    Public Enum eFuncoes
        Identificar
        Cadastrar
    End Enum

    Public Enum eStatus
        None
        OK
        NaoCadastrado
        NoIDs
        DigScan
        NoScan
    End Enum

    Public Shared _Admin As Boolean
    Public Shared _Status As eStatus = eStatus.None

End Class

Public Class Digital

    Public Property Tela As Form
    Public Property Funcao As String = String.Empty
    Public Property FileDB As String = String.Empty
    Public Property Terminal As String = String.Empty
    Public Property Usuario As String = String.Empty
    Public Property MsgErro As String = String.Empty
    Public Property CdStatus As String = String.Empty

    Public Property Admin As Boolean
        Get
            Return clsPublicas._Admin
        End Get
        Set(value As Boolean)
            clsPublicas._Admin = value
        End Set
    End Property

    Public ReadOnly Property Status As clsPublicas.eStatus
        Get
            Return clsPublicas._Status
        End Get
    End Property

    ''' <summary>No reader is attached.</summary>
    Public ReadOnly Property Ativo As Boolean
        Get
            Return False
        End Get
    End Property

    Public Sub Executar()
        IniciarDados()
        CdStatus = "-1"
        MsgErro = "Nenhum leitor de digitais conectado."
    End Sub

    Public Sub IniciarDados()
        clsPublicas._Status = clsPublicas.eStatus.None
        MsgErro = String.Empty
        CdStatus = String.Empty
    End Sub

End Class
