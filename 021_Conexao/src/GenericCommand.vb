''' <summary>
''' Bundles a SQL text, a connection object and a GenericParameter list into one command that
''' callers fill in and hand to query code. One connection object is shared by every instance
''' through GenericConnection. Dispose leaves that shared object alone and disposes any other
''' disposable connection set on the command.
''' </summary>
Public Class GenericCommand

    Private Shared GenConnection As New Object()
    Public Parameters As New GenericParameter

    Public Sub New()
        Parameters = New GenericParameter
    End Sub

    Public Sub New(ByVal CmdText As String, ByVal Connection As Object)
        Parameters = New GenericParameter
        Me.CommandText = CmdText
        Me.Connection = Connection
    End Sub
    Public Sub New(ByVal CmdText As String, ByVal Connection As Object, ByVal Parameter As GenericParameter)
        Parameters = New GenericParameter
        ' The caller's GenericParameter object itself becomes this command's list, so later
        ' changes made through either reference are seen by both.
        Parameters = Parameter
        Me.CommandText = CmdText

        Me.Connection = Connection
    End Sub


    Private Text As String
    Public Property CommandText() As String
        Get
            Return Text
        End Get
        Set(ByVal Value As String)
            Text = Value
        End Set
    End Property

    Private Cn As Object
    Public Property Connection() As Object
        Get
            Return Cn
        End Get
        Set(ByVal Value As Object)
            Cn = Value
        End Set
    End Property

    Public Shared Property GenericConnection() As Object
        Get
            Return GenConnection
        End Get
        Set(value As Object)
            GenConnection = value
        End Set
    End Property

    ''' <summary>Closes the connection this command was given, unless it is the shared one.</summary>
    Public Sub Dispose()
        If TypeOf Cn Is IDisposable AndAlso Cn IsNot GenConnection Then CType(Cn, IDisposable).Dispose()
        ' Clearing Cn makes a second Dispose call do nothing, because Nothing is never
        ' IDisposable.
        Cn = Nothing
    End Sub


End Class
