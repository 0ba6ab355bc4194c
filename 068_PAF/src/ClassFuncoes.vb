Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports Almevik
Imports Auxiliares
Imports Conexao

''' <summary>
''' PAF-ECF functions the other parts and the fiscal menu call: Executar runs the requirement that
''' a code names ("REQUISITOVII|terminal;descrição" opens the fiscal menu), the menu's items, the
''' PAF identification (DadosKuiper) and the files of the menu, signed through clsEAD.
''' </summary>
Public Class ClassFuncoes

    ''' <summary>
    ''' The fiscal menu's items. FormMenuFiscal lists them in value order and takes the list index
    ''' as the value, so the values run from 0 without gaps.
    ''' </summary>
    Public Enum enumMenuFiscal
        <Description("LX")> LX = 0
        <Description("LMF")> LMF = 1
        <Description("Arq. MF")> Arq_MF = 2
        <Description("Arq. MFD")> Arq_MFD = 3
        <Description("Arq. AC 1704")> Arq_AC_1704 = 4
        <Description("Identificação do PAF-ECF")> Identificação_do_PAF_ECF = 5
        <Description("Tab. Índice Técnico Produção")> Tab_Indice_Tecnico_Producao = 6
        <Description("Parâmetros de Configuração")> Parametros_de_Configuracao = 7
        <Description("Registros do PAF-ECF")> Registros_do_PAF_ECF = 8
        <Description("Espelho MFD")> Espelho_MFD = 9
        <Description("Envio ao FISCO - Redução Z")> Envio_FISCO_REDUÇÃOZ = 10
        <Description("Envio ao FISCO - Estoque")> Envio_FISCO_ESTOQUE = 11
        <Description("Vendas Identificadas pelo CPF/CNPJ")> Vendas_Identificadas_CPFCNPJ = 12
        <Description("Bloco X")> Bloco_X = 13
    End Enum

    Public Enum BlocoX
        <Description("Consultar Pendências do Contribuinte")> fPAFConsultarPendenciasContribuinte = 1
        <Description("Redução Z / Estoque")> fBLOCOXReducaoZEstoque = 2
    End Enum

    ''' <summary>Identification of the PAF-ECF and of its developer, read once by AlimentaKuiper.</summary>
    Public Class DadosKuiper
        Public sCNPJ As String
        Public sInscricaoEst As String
        Public sInscricaoMun As String
        Public sRazaoSocial As String
        Public sSistemaNome As String
        Public sPAFLaudo As String
        Public sPAFCotepeVersao As String
        Public sMD5 As String
        Public sExePrincipal As String
    End Class

    Public Shared _oKuiper As New DadosKuiper
    ''' <summary>The same identification under the name 008 and ConfigMenu use.</summary>
    Public Shared ReadOnly Property _oWelsarel As DadosKuiper
        Get
            Return _oKuiper
        End Get
    End Property

    ''' <summary>
    ''' Fills oKp from online.ini, section PAF (keys CNPJ, IE, IM, RAZAO, NOME, LAUDO, VERSAO, MD5),
    ''' beside the main program EvteVik.exe. A missing key leaves an empty text, so sCNPJ is never
    ''' Nothing afterwards.
    ''' </summary>
    Public Shared Sub AlimentaKuiper(ByRef oKp As DadosKuiper)
        Dim sIni As String = CurDir() & "\online.ini"
        Dim aCampos() As String = {"CNPJ", "IE", "IM", "RAZAO", "NOME", "LAUDO", "VERSAO", "MD5"}
        Dim aValores(aCampos.Length - 1) As String
        For i As Integer = 0 To aCampos.Length - 1
            aValores(i) = String.Empty
            Publicas.objINI.VarIni("PAF", aCampos(i), aValores(i), sIni, "R")
        Next
        oKp.sCNPJ = aValores(0)
        oKp.sInscricaoEst = aValores(1)
        oKp.sInscricaoMun = aValores(2)
        oKp.sRazaoSocial = aValores(3)
        oKp.sSistemaNome = aValores(4)
        oKp.sPAFLaudo = aValores(5)
        oKp.sPAFCotepeVersao = aValores(6)
        oKp.sMD5 = aValores(7)
        oKp.sExePrincipal = Path.Combine(Application.StartupPath, "EvteVik.exe")
    End Sub

    Public Shared Sub AlimentaWelsarel(ByRef oKp As DadosKuiper)
        AlimentaKuiper(oKp)
    End Sub

    ''' <summary>The Description of an enum value, or its name when it has none.</summary>
    Public Shared Function GetEnumDescription(ByVal oValor As [Enum]) As String
        Dim oCampo As Reflection.FieldInfo = oValor.GetType.GetField(oValor.ToString)
        Dim aAtributos() As Object = If(oCampo Is Nothing, New Object() {}, oCampo.GetCustomAttributes(GetType(DescriptionAttribute), False))
        If aAtributos.Length > 0 Then Return CType(aAtributos(0), DescriptionAttribute).Description
        Return oValor.ToString
    End Function

    ''' <summary>
    ''' Runs the requirement sRequisito names: the code before "|", its fields after it separated by
    ''' ";". REQUISITOVII opens the fiscal menu for the terminal and description given (blank: the
    ''' menu finds the terminal itself). Codes with no screen here do nothing.
    ''' </summary>
    Public Shared Sub Executar(ByVal oTela As IWin32Window, ByVal sRequisito As String)
        Dim aPartes() As String = ("" & sRequisito).Split("|"c)
        Dim aCampos() As String = If(aPartes.Length > 1, aPartes(1).Split(";"c), New String() {})
        Select Case aPartes(0).Trim.ToUpper
            Case "REQUISITOVII"
                Tela.MenuFiscal(oTela, If(aCampos.Length > 0, aCampos(0), ""), If(aCampos.Length > 1, aCampos(1), ""))
        End Select
    End Sub

    ''' <summary>Opens a connection for oComando the way the fiscal menu does, from the program's settings.</summary>
    Private Shared Function Conectar(ByVal oTela As IWin32Window, ByVal oComando As GenericCommand) As Boolean
        Return ProPublicas.VerDadosInicial(oTela, New Util.Server, oComando.Connection, False, False, ProPublicas.sCodLoja)
    End Function

    ''' <summary>Text cut or filled with spaces on the right to iTam characters.</summary>
    Private Shared Function Alfa(ByVal oValor As Object, ByVal iTam As Integer) As String
        Return Left(("" & oValor.ToString).Trim, iTam).PadRight(iTam)
    End Function

    ''' <summary>Digits only, cut or filled with zeros on the left to iTam characters.</summary>
    Private Shared Function Numero(ByVal oValor As Object, ByVal iTam As Integer) As String
        Dim sDigitos As String = New String(("" & oValor.ToString).Where(Function(c) Char.IsDigit(c)).ToArray)
        Return Right(sDigitos.PadLeft(iTam, "0"c), iTam)
    End Function

    ''' <summary>
    ''' Vendas identificadas pelo CPF/CNPJ: writes, under CurDir\COTEPE, the file of the period's
    ''' sales totals per customer (records Z1 establishment, Z2 developer, Z3 PAF-ECF, one Z4 per
    ''' customer, Z9 totals), signs it with the EAD record and tells the user where it is. Dates
    ''' come as yyyyMMdd; sCnpjCpf blank takes every identified customer.
    ''' </summary>
    Public Shared Function VdaCpf(ByVal oTela As IWin32Window, ByVal sDtInicio As String, ByVal sDtFinal As String, ByVal sCnpjCpf As String, ByVal sTerminal As String) As Boolean
        Dim oComando As New GenericCommand
        Dim oAdo As New ADOSeven.GenericSql
        Dim dsDados As New DataSet
        Dim sbArquivo As New StringBuilder

        If Not Conectar(oTela, oComando) Then Return False
        Try
            oComando.CommandText = ClassComando.VendaCpf(ProPublicas.sCodLoja, sDtInicio, sDtFinal & " 23:59:59", sTerminal, sCnpjCpf)
            If Not oAdo.GenericReadSql(dsDados, oComando, "VendaCpf") OrElse dsDados.Tables(0).Rows.Count = 0 Then
                MessageBox.Show(oTela, "Estabelecimento Não Encontrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            If dsDados.Tables(1).Rows.Count = 0 Then
                MessageBox.Show(oTela, "Dados do PAF Não Cadastrados Para o Terminal: " & sTerminal & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Dim drLoja As DataRow = dsDados.Tables(0).Rows(0)
            Dim drPaf As DataRow = dsDados.Tables(1).Rows(0)

            sbArquivo.Append("Z1" & Numero(drLoja("NRO_CNPJ"), 14) & Alfa(drLoja("DSC_INSCRICAO_ESTADUAL"), 14) & Alfa(drLoja("DSC_INSCRICAO_MUNICIPAL"), 14) & Alfa(drLoja("DSC_RAZAO_SOCIAL"), 50) & vbCrLf)
            sbArquivo.Append("Z2" & Numero(drPaf("NRO_CNPJ_DESENVOLVEDOR"), 14) & Alfa(drPaf("DSC_ESTADUAL_DESENVOLVEDOR"), 14) & Alfa(drPaf("DSC_MUNICIPAL_DESENVOLVEDOR"), 14) & Alfa(drPaf("DSC_DENOMINACAO_DESENVOLVEDORA"), 50) & vbCrLf)
            sbArquivo.Append("Z3" & Alfa(drPaf("NRO_LAUDO_PAF"), 10) & Alfa(drPaf("DSC_LAUDO_PAF"), 50) & Alfa(drPaf("DSC_VERSAO_PAF"), 10) & vbCrLf)
            For Each drVenda As DataRow In dsDados.Tables(2).Rows
                ' The total goes in cents; dates as yyyyMMdd and the generation time as HHmmss.
                sbArquivo.Append("Z4" & Numero(drVenda("CNPJ_CPF"), 14) & Numero(Math.Round(CDec(drVenda("VLR_TOTAL_VDA")) * 100), 14) &
                                 CDate(drVenda("DTA_PRIMEIRO")).ToString("yyyyMMdd") & CDate(drVenda("DTA_ULTIMO")).ToString("yyyyMMdd") &
                                 CDate(drVenda("DTA_GERACAO")).ToString("yyyyMMdd") & CDate(drVenda("DTA_GERACAO")).ToString("HHmmss") & vbCrLf)
            Next
            sbArquivo.Append("Z9" & Numero(drLoja("NRO_CNPJ"), 14) & Alfa(drLoja("DSC_INSCRICAO_ESTADUAL"), 14) & Numero(dsDados.Tables(2).Rows.Count, 6) & vbCrLf)

            Dim sArquivo As String = CurDir() & "\COTEPE\VDACPF" & sDtInicio & sDtFinal & ".TXT"
            Directory.CreateDirectory(Path.GetDirectoryName(sArquivo))
            ' The fiscal layouts are MS-DOS text: one byte a character (Latin-1), no byte-order mark.
            File.WriteAllText(sArquivo, sbArquivo.ToString, Encoding.GetEncoding("ISO-8859-1"))

            VdaCpf = clsEAD.AssinaturaEAD(sArquivo, True, "")
            If VdaCpf Then
                MessageBox.Show(oTela, "Arquivo " & sArquivo & " Gerado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(oTela, "Não Foi Possível Assinar Arquivo " & sArquivo & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            Throw New Exception("Erro VdaCpf" & vbNewLine & ex.Message)
        Finally
            oAdo.GenericDisconnect(oComando.Connection)
        End Try
    End Function

    ' Not written yet: the menu's ECF printouts (identification, configuration), the production
    ' index table, the PAF registers file and the Bloco X web service (sending files, pending
    ' items). Each answers as the menu does for a function not developed.
    Public Shared Function IdentificacaoPAF(ByVal oTela As IWin32Window, ByVal sTipo As String, ByVal sTerminal As String) As Boolean
        Throw New Exception("Função Não Desenvolvida !")
    End Function

    Public Shared Function PerfilPAF(ByVal oTela As IWin32Window, ByVal sTipo As String, ByVal sTerminal As String, ByVal sUf As String) As Boolean
        Throw New Exception("Função Não Desenvolvida !")
    End Function

    Public Shared Function Kit(ByVal oTela As IWin32Window) As Boolean
        Throw New Exception("Função Não Desenvolvida !")
    End Function

    Public Shared Function VerificaPerfil(ByVal sUf As String, ByVal iPerfil As Integer) As Boolean
        ' No file of the program gives a state's PAF profiles (1, sale without an ECF), so no state allows one.
        Return False
    End Function

    Public Shared Function RegistroPaf(ByVal oTela As IWin32Window, ByVal sTipo As String, ByVal sCodLoja As String, ByVal sTerminal As String, ByVal sDtInicio As String, ByVal sDtFinal As String,
                                       ByVal sCodProd As String, ByVal sDataAtual As String, ByVal bEstoque As Boolean, ByVal bAssina As Boolean, ByVal bArquivo As Boolean) As Boolean
        Throw New Exception("Função Não Desenvolvida !")
    End Function

    Public Shared Function FISCO_Enviar(ByVal oTela As IWin32Window, ByVal sUf As String, ByVal sFuncao As String) As Integer
        Throw New Exception("Função Não Desenvolvida !")
    End Function

    Public Shared Function WS_ConsultarPendenciasContribuinte(ByVal sTerminal As String) As Boolean
        Throw New Exception("Função Não Desenvolvida !")
    End Function

End Class
