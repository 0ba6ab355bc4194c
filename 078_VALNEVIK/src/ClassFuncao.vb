' Gathers database connection settings into an array of Conexao.Util.Server entries and builds
' empty DataTable layouts. PegaDados reads the ONLINE section of Dados.cfg and then numbered keys
' in the CON section of WEB.CFG, both taken from the current directory. It reports through its
' ByRef arguments the server list, the web flag left at the end, and whether only WEB.CFG entries
' were found. Each Colunas method replaces the caller's DataTable with a new one holding a fixed
' set of text columns.
Imports Auxiliares.Publicas

Public Class ClassFuncao
    ''' <summary>
    ''' strServer is reset to Nothing first, so any array the caller passed is dropped. The result
    ''' holds the ONLINE entry first, then web entries in key order, and comes back Nothing when
    ''' neither file yields an entry.
    ''' </summary>
    Public Shared Sub PegaDados(ByRef strServer() As Conexao.Util.Server, ByRef sWebGeral As String, ByRef bOnlyFranq As Boolean)
        Try
            strServer = Nothing

            Dim sIP As String
            Dim sBanco As String
            Dim sUser As String
            Dim sPwd As String
            Dim sPort As String

            Dim bExisteUmOnline As Boolean = False
            Dim bExisteUmWeb As Boolean = False

            Dim sWeb As String = "S"
            ' 30 is the value iTimer holds before VarIni reads Time-Out. The same iTimer is then
            ' given to every web entry, because WEB.CFG has no per-entry timeout read.
            Dim iTimer As Integer = 30
            Dim iCont As Integer = 1

            '###############################################################################################
            '#Conexao ONLINE
            '###############################################################################################
            sIP = String.Empty : sBanco = String.Empty : sUser = String.Empty : sPwd = String.Empty : sPort = String.Empty
            objINI.VarIni("ONLINE", "IP", sIP, CurDir() & "\Dados.cfg", "RW")
            objINI.VarIni("ONLINE", "Senha", sPwd, CurDir() & "\Dados.cfg", "RW")
            objINI.VarIni("ONLINE", "User", sUser, CurDir() & "\Dados.cfg", "RW")
            objINI.VarIni("ONLINE", "Banco", sBanco, CurDir() & "\Dados.cfg", "RW")
            objINI.VarIni("ONLINE", "Porta", sPort, CurDir() & "\Dados.cfg", "RW")
            objINI.VarIni("ONLINE", "Time-Out", iTimer, CurDir() & "\Dados.cfg", "RW")
            ' The ONLINE entry is added only when both IP and Banco were read, while User, Senha
            ' and Porta may be empty. All five values then pass through Cript before being stored.
            If sIP <> String.Empty AndAlso sBanco <> String.Empty Then
                sIP = objAUX.Cript(sIP, "X"c)
                sPort = objAUX.Cript(sPort, "X"c)
                sBanco = objAUX.Cript(sBanco, "X"c)
                sPwd = objAUX.Cript(sPwd, "X"c)
                sUser = objAUX.Cript(sUser, "X"c)

                ' Grows the array by one slot. Nothing becomes a one-element array; otherwise
                ' ReDim Preserve to upper bound Length adds a slot, so Length 2 becomes indices 0
                ' to 2 and the new Server goes at Length - 1. Because strServer was just reset,
                ' this branch always takes ReDim(0).
                If strServer Is Nothing Then
                    ReDim strServer(0)
                Else
                    ReDim Preserve strServer(strServer.Length)
                End If

                strServer(strServer.Length - 1) = New Conexao.Util.Server()
                With strServer(strServer.Length - 1)
                    .iTimer = iTimer
                    .sBD = sBanco
                    .sIP = sIP
                    .sPorta = sPort
                    .sPWD = sPwd
                    .sUser = sUser
                    ' The ONLINE entry is always marked "S", whatever WEB.CFG says.
                    .sWeb = "S"
                End With
                bExisteUmOnline = True
            End If
            '###############################################################################################
            '#Conexao WEB
            '###############################################################################################

            Do

                sIP = String.Empty : sBanco = String.Empty : sUser = String.Empty : sPwd = String.Empty : sPort = String.Empty
                ' Keys are numbered from 1 (IP1, BANCO1 and so on). All six reads come before the
                ' exit test, so the loop stops at the first index missing IP, BANCO, LOGIN or
                ' SENHA, while PORTA and WEB may be blank. A gap ends the scan: with entries 1, 2
                ' and 4, index 3 stops the loop and entry 4 is never read.
                objINI.VarIni("CON", "IP" & iCont, sIP, CurDir() & "\WEB.CFG", "R")
                objINI.VarIni("CON", "BANCO" & iCont, sBanco, CurDir() & "\WEB.CFG", "R")
                objINI.VarIni("CON", "LOGIN" & iCont, sUser, CurDir() & "\WEB.CFG", "R")
                objINI.VarIni("CON", "SENHA" & iCont, sPwd, CurDir() & "\WEB.CFG", "R")
                objINI.VarIni("CON", "PORTA" & iCont, sPort, CurDir() & "\WEB.CFG", "R")
                objINI.VarIni("CON", "WEB" & iCont, sWeb, CurDir() & "\WEB.CFG", "R")
                iCont = iCont + 1
                If sIP = String.Empty OrElse sBanco = String.Empty OrElse sUser = String.Empty OrElse sPwd = String.Empty Then
                    Exit Do
                End If

                If strServer Is Nothing Then
                    ReDim strServer(0)
                Else
                    ReDim Preserve strServer(strServer.Length)
                End If
                ' Only the web password goes through RetQuotedStr and then Cript; the IP,
                ' database, login and port are stored as read.
                sPwd = objSTR.RetQuotedStr(sPwd, False)
                sPwd = objAUX.Cript(sPwd, "X"c)

                strServer(strServer.Length - 1) = New Conexao.Util.Server()
                With strServer(strServer.Length - 1)
                    .iTimer = iTimer
                    .sBD = sBanco
                    .sIP = sIP
                    .sPorta = sPort
                    .sPWD = sPwd
                    .sUser = sUser
                    .sWeb = sWeb
                End With
                ' This runs after .sWeb was stored for the entry, so it only changes what stays in
                ' sWeb for later reads and the final sWebGeral. A lowercase "s" becomes "S" only
                ' when the incoming sWebGeral is not "S".
                If sWeb.ToUpper = "S" Then
                    If sWebGeral <> "S" Then sWeb = "S"
                End If
                bExisteUmWeb = True

            Loop

            ' sWeb holds whatever the last WEB read left in it, including the read for the index
            ' that ended the loop. An empty value falls back to "S" before being returned in
            ' sWebGeral.
            If sWeb = String.Empty Then
                sWeb = "S"
            End If

            ' bOnlyFranq is set True only when no ONLINE entry was added and at least one web
            ' entry was; in every other case the caller's value is left as it was.
            If bExisteUmOnline = False Then
                If bExisteUmWeb = True Then
                    bOnlyFranq = True
                End If
            End If

            sWebGeral = sWeb

        Catch ex As Exception
            ' Any failure, including one from the INI, string or Cript helpers, reaches the caller
            ' as a new Exception whose message is "Erro PegaDados" followed by the original
            ' message.
            Throw New Exception("Erro PegaDados" & vbCrLf & _
                                 ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Columns.Add with only a name creates String columns, so values such as Quantidade are text
    ''' in every table built here. The caller's variable is replaced with a new table, not cleared.
    ''' </summary>
    Public Shared Sub ColunasVenda(ByRef dtVenda As DataTable)
        dtVenda = New DataTable

        With dtVenda
            .Columns.Add("CNPJLoja")
            .Columns.Add("NumeroPedido")
            .Columns.Add("EAN")
            .Columns.Add("Quantidade")
            .Columns.Add("FormaPagamento")
            .Columns.Add("EnderecoEntrega")
            .Columns.Add("NumeroEntrega")
            .Columns.Add("BairroEntrega")
            .Columns.Add("CidadeEntrega")
            .Columns.Add("CEPEntrega")
            .Columns.Add("EstadoEntrega")
            .Columns.Add("NomeCliente")
            .Columns.Add("CPFCliente")
            .Columns.Add("Email")
            .Columns.Add("Telefone")
        End With
    End Sub

    Public Shared Sub ColunasProduto(ByRef dtProduto As DataTable)
        dtProduto = New DataTable

        With dtProduto
            .Columns.Add("CNPJLoja")
            .Columns.Add("EAN")
            .Columns.Add("Descricao")
            .Columns.Add("Laboratorio")
            .Columns.Add("GrupoProduto")
            .Columns.Add("RegistroMS")
            .Columns.Add("Quantidade")
            .Columns.Add("ValorProduto")
            .Columns.Add("Desconto")
        End With
    End Sub

    ''' <summary>
    ''' Matches the first eleven columns of ColunasLoja in the same order, except that this table
    ''' names the third column CNPJ_CPF where ColunasLoja uses CNPJ.
    ''' </summary>
    Public Shared Sub ColunasProprietario(ByRef dtProprietario As DataTable)
        dtProprietario = New DataTable

        With dtProprietario
            .Columns.Add("RazaoSocial")
            .Columns.Add("Fantasia")
            .Columns.Add("CNPJ_CPF")
            .Columns.Add("Endereco")
            .Columns.Add("Numero")
            .Columns.Add("Bairro")
            .Columns.Add("Cidade")
            .Columns.Add("CEP")
            .Columns.Add("UF")
            .Columns.Add("Email")
            .Columns.Add("Telefone")
        End With
    End Sub

    Public Shared Sub ColunasLoja(ByRef dtLoja As DataTable)
        dtLoja = New DataTable

        With dtLoja
            .Columns.Add("RazaoSocial")
            .Columns.Add("Fantasia")
            .Columns.Add("CNPJ")
            .Columns.Add("Endereco")
            .Columns.Add("Numero")
            .Columns.Add("Bairro")
            .Columns.Add("Cidade")
            .Columns.Add("CEP")
            .Columns.Add("UF")
            .Columns.Add("Email")
            .Columns.Add("Telefone")
            .Columns.Add("CNPJ_CPF_Proprietario")
            .Columns.Add("FarmaceuticoResp")
            .Columns.Add("NumeroCrf")
            .Columns.Add("NomeResp")
            .Columns.Add("CPFResp")
        End With
    End Sub

    ''' <summary>
    ''' Exactly the CNPJLoja, EAN, Quantidade, ValorProduto and Desconto columns of ColunasProduto,
    ''' in the same relative order.
    ''' </summary>
    Public Shared Sub ColunasEstoque(ByRef dtEstoque As DataTable)
        dtEstoque = New DataTable

        With dtEstoque
            .Columns.Add("CNPJLoja")
            .Columns.Add("EAN")
            .Columns.Add("Quantidade")
            .Columns.Add("ValorProduto")
            .Columns.Add("Desconto")
        End With
    End Sub

    ''' <summary>
    ''' CNPJLoja and NumeroPedido are the two columns shared by ColunasVenda, ColunasConfirmaVenda
    ''' and ColunasRetornaVenda.
    ''' </summary>
    Public Shared Sub ColunasConfirmaVenda(ByRef dtConfirma As DataTable)
        dtConfirma = New DataTable

        With dtConfirma
            .Columns.Add("CNPJLoja")
            .Columns.Add("NumeroPedido")
            .Columns.Add("PedidoGravado")
        End With
    End Sub

    ''' <summary>
    ''' Adds EAN and QuantidadeAtendida to the shared pair, giving one row per product line instead
    ''' of one per order.
    ''' </summary>
    Public Shared Sub ColunasRetornaVenda(ByRef dtRetorna As DataTable)
        dtRetorna = New DataTable

        With dtRetorna
            .Columns.Add("CNPJLoja")
            .Columns.Add("NumeroPedido")
            .Columns.Add("EAN")
            .Columns.Add("QuantidadeAtendida")
        End With
    End Sub

End Class
