Imports System.IO
Imports System.Web
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography


''' <summary>
''' Gets station and authorisation strings either from gbasmsb_library.dll, looked up by export
''' name, or from gerdnae.bat, whose output is captured in a file. Most failures do not throw: they
''' return an empty string and leave the reason in UltimaMensagem.
''' </summary>
Public Class gbas

#Region "Estrutura"

    ' Para Identificar uma Estação de Trabalho.
    ' Description: Retorna o Identificador da Estação de Trabalho
    ' Uso: IdentificarEstacao
    ' Parametro: Nenhum
    ' Retorno: Identificador da Estação de Trabalho
    <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
    Private Delegate Function IdentificaEstacao() As IntPtr

    ' Para Pegar a Confirmação após Emissão da Nota Fiscal.
    ' Description: Retorna a Confirmação da Nota Fiscal.
    ' Uso: PegarConfirmacao
    ' Parametro: CNPJ da Empresa, Número de Autorizaça e Número do Cupom Fiscal
    ' Retorno: A Mensagem de Confirmação.
    <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
    Private Delegate Function PegaConfirmacao(ByVal sCNPJ As String, ByVal sNumAutorizacao As String, ByVal sCupomFiscal As String) As IntPtr

    ' Retorna a Mensagem Comprovante de Recusa de Autorização
    ' Description: Retorna Confirmação para Aprovação.
    ' Uso: PegarSolicitacao
    ' Parametro: CNPJ da Empresa, CPF do Beneficiario, CRM do Médico, UF do CRM e Data de Emissão
    ' Retorno: A Mensagem de Aprovação.
    <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
    Private Delegate Function PegaSolicitacao(ByVal CNPJ As String, ByVal CPF As String, ByVal CRM As String, ByVal UF_CRM As String, ByVal DT_EMISSAO As String) As IntPtr

#End Region

#Region "Variaveis"

    'Variaveis da Classe
    Private ipIdentificaEstacao As IntPtr
    Private ipPegaConfirmacao As IntPtr
    Private ipPegaSolicitacao As IntPtr
    Private ipModulo As IntPtr

    Private sBatName As String
    Private sDLLName As String
    Private sExeName As String
    Private sFiledna As String
    Private sMensagem As String

#End Region

#Region "Contrutor"

    Public Sub New()
        'Inicializando a Classe
        Call IniciarClasse()
    End Sub

    Public Sub Dispose()
        GC.SuppressFinalize(Me)
        Call Finalize()
    End Sub

#End Region

#Region "Funções"

    Public ReadOnly Property UltimaMensagem As String
        Get
            UltimaMensagem = Me.sMensagem
        End Get
    End Property

    ''' <summary>
    ''' The DLL is loaded at most once per instance, and ipModulo stays non-zero afterwards. The
    ''' name is relative, so the existence check depends on the working directory and the load
    ''' depends on the DLL search order.
    ''' </summary>
    Private Function CarregarBiblioteca() As Boolean
        CarregarBiblioteca = 0
        'Carregando o Modulo
        CarregarBiblioteca = Me.ipModulo <> IntPtr.Zero
        If Not CarregarBiblioteca Then
            'Validando se existe a DLL
            If IO.File.Exists(sDLLName) Then
                'Carregando a DLL
                ipModulo = Auxiliares.cppInterop.LoadLibrary(Me.sDLLName)
                'Validando Retorno
                CarregarBiblioteca = Me.ipModulo <> IntPtr.Zero
                If Not CarregarBiblioteca Then Me.sMensagem = "Erro ao Carregar DLL (" & sDLLName & ")"
            Else
                Me.sMensagem = "DLL Não Instalada (" & sDLLName & ")"
            End If
        End If
    End Function

    ''' <summary>
    ''' ipMetodo is cleared first, so after any failure the caller's pointer is zero. The export is
    ''' looked up again on every call.
    ''' </summary>
    Private Function CarregarMetodo(ByRef ipMetodo As IntPtr, ByVal sMetodos As String) As Boolean
        'Inicializando o Metodo
        CarregarMetodo = False
        ipMetodo = IntPtr.Zero
        'Carregando a Biblioteca
        If CarregarBiblioteca() Then
            'Carregando o Metodo
            ipMetodo = Auxiliares.cppInterop.GetProcAddress(ipModulo, sMetodos)
            'Validando Retorno
            CarregarMetodo = ipMetodo <> IntPtr.Zero
            If Not CarregarMetodo Then Me.sMensagem = "Erro ao Carregar Metodo (" & sMetodos & ")"
        End If
    End Function

    Private Sub IniciarClasse()

        'Inicializando as Varaiveis da Class

        Me.ipModulo = IntPtr.Zero
        Me.ipIdentificaEstacao = IntPtr.Zero
        Me.ipPegaConfirmacao = IntPtr.Zero
        Me.ipPegaSolicitacao = IntPtr.Zero

        Me.sDLLName = "gbasmsb_library.dll"
        Me.sExeName = "gbasmsb.exe"
        Me.sMensagem = String.Empty

        Me.sBatName = "gerdnae.bat"
        ' The batch output is redirected to this file in the user's temporary folder, which a
        ' standard user can write, and GetDNAInFile reads it back from there.
        Me.sFiledna = Path.Combine(Path.GetTempPath(), "testegerdna.txt")

    End Sub

#End Region

#Region "DNA por MS-DOS BATCH"

    ''' <summary>
    ''' All lines are joined with no separator, so multi-line output becomes one string. An empty
    ''' file or a read error returns an empty string and sets the message.
    ''' </summary>
    Private Function GetDNAInFile(ByVal sFile As String) As String
        Try
            Dim sr As StreamReader = New StreamReader(sFile)
            Dim line As String

            GetDNAInFile = String.Empty
            ' Read lines from the file until the end of the file is reached.
            Do
                line = sr.ReadLine()

                If line IsNot Nothing Then
                    GetDNAInFile += line
                End If

            Loop Until line Is Nothing
            sr.Close()

            If GetDNAInFile = String.Empty Then Me.sMensagem = "Arquivo Invalido (" & sFile & ")"

        Catch e As Exception
            GetDNAInFile = String.Empty
            sMensagem = e.Message
        End Try

    End Function

    ''' <summary>
    ''' Keeps only letters, digits, '/', '-' and '.', so each value stays one argument on the batch
    ''' command line. For example "SP " becomes "SP", and "a&amp;b" becomes "ab".
    ''' </summary>
    Private Shared Function ArgSeguro(ByVal sValor As String) As String
        If String.IsNullOrEmpty(sValor) Then Return String.Empty
        Return New String(sValor.Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = "/"c OrElse c = "-"c OrElse c = "."c).ToArray())
    End Function

#End Region

#Region "DNA por DLL"

    Public Function IdentificarEstacao() As String

        'Inicializando o Retorno
        IdentificarEstacao = String.Empty
        If CarregarMetodo(ipIdentificaEstacao, "IdentificaEstacao") Then
            Dim MetodoIdentificaEstacao As IdentificaEstacao = DirectCast(Marshal.GetDelegateForFunctionPointer(Me.ipIdentificaEstacao, GetType(IdentificaEstacao)), IdentificaEstacao)
            Dim ipRetorno As IntPtr = IntPtr.Zero

            ' PtrToStringAnsi gives Nothing for a zero pointer, and the next line turns that into
            ' an empty string. The native buffer is not released here.
            IdentificarEstacao = Marshal.PtrToStringAnsi(MetodoIdentificaEstacao())
            IdentificarEstacao = IIf(String.IsNullOrEmpty(IdentificarEstacao), "", IdentificarEstacao)

        End If

    End Function

    Public Function PegarConfirmacao(ByVal sCNPJ As String, ByVal sNumAutorizacao As String, ByVal sCupomFiscal As String) As String

        'Inicializando o Retorno
        PegarConfirmacao = String.Empty
        If CarregarMetodo(ipPegaConfirmacao, "PegaConfirmacao") Then
            Dim MetodoPegaConfirmacao As PegaConfirmacao = DirectCast(Marshal.GetDelegateForFunctionPointer(Me.ipPegaConfirmacao, GetType(PegaConfirmacao)), PegaConfirmacao)
            Dim ipRetorno As IntPtr = IntPtr.Zero

            PegarConfirmacao = Marshal.PtrToStringAnsi(MetodoPegaConfirmacao(sCNPJ, sNumAutorizacao, sCupomFiscal))
            PegarConfirmacao = IIf(String.IsNullOrEmpty(PegarConfirmacao), "", PegarConfirmacao)

        End If
    End Function

    ''' <summary>
    ''' Unlike the other DLL calls, exceptions from marshalling or from the native call are rethrown
    ''' with a "PegarSolicitacao: " prefix.
    ''' </summary>
    Public Function PegarSolicitacao(ByVal sCNPJ As String, ByVal sCPF As String, ByVal sCRM As String, ByVal sUFCRM As String, ByVal sDTEMISSAO As String) As String
        Try

            PegarSolicitacao = String.Empty
            If CarregarMetodo(ipPegaSolicitacao, "PegaSolicitacao") Then
                Dim MetodoPegaSolicitacao As PegaSolicitacao = DirectCast(Marshal.GetDelegateForFunctionPointer(Me.ipPegaSolicitacao, GetType(PegaSolicitacao)), PegaSolicitacao)
                Dim ipRetorno As IntPtr = IntPtr.Zero

                PegarSolicitacao = Marshal.PtrToStringAnsi(MetodoPegaSolicitacao(sCNPJ, sCPF, sCRM, sUFCRM, sDTEMISSAO))
                PegarSolicitacao = IIf(String.IsNullOrEmpty(PegarSolicitacao), "", PegarSolicitacao)
            End If
        Catch ex As Exception
            Throw New Exception("PegarSolicitacao: " & ex.Message)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Only the presence of gbasmsb.exe and gerdnae.bat is checked. Shell waits without a time
    ''' limit (-1), and the window is hidden.
    ''' </summary>
    Public Function PegarSolicitacaoExe(ByVal sCNPJ As String, ByVal sCPF As String, ByVal sCRM As String, ByVal sUFCRM As String, ByVal sDTEMISSAO As String) As String
        Dim iErr As Integer = -1

        PegarSolicitacaoExe = String.Empty
        'Validando se Existe o Arquivo
        If IO.File.Exists(sExeName) Then
            'Validando se existe o Script
            If IO.File.Exists(sBatName) Then
                ' The script receives CPF before CNPJ, which is not the order of this method's
                ' parameters.
                Try
                    'Executando o Script
                    iErr = Shell(sBatName & " " & ArgSeguro(sCPF) & " " & ArgSeguro(sCNPJ) & " " & ArgSeguro(sCRM) & " " & ArgSeguro(sUFCRM) & " " & ArgSeguro(sDTEMISSAO) & " > """ & sFiledna & """", AppWinStyle.Hide, True, -1)
                    'Verificando se foi Criado o Arquivo com o DNA
                    PegarSolicitacaoExe = GetDNAInFile(sFiledna)

                Catch e As System.Exception
                    ' iErr still holds -1 when Shell itself threw.
                    sMensagem = e.Message() & " (" & sBatName & ": " & iErr & ")"
                End Try
            Else
                sMensagem = "Arquivo Inexistente (" & sBatName & ")"
            End If
        Else
            sMensagem = "Arquivo Inexistente (" & sExeName & ")"
        End If

    End Function

End Class
