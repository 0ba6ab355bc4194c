''' <summary>
''' General helpers: the cipher of the settings and passwords, value tests, paths and the closing of
''' notice forms.
''' </summary>
Public Class Auxiliar

    Public Enum TipoConexao
        Local
        ShopDono
        ' The same two databases under the other names the callers use.
        Padrao = Local
        LocalSqlServer = Local
        tcLocal = Local
        Sérver = Local
        OffLine = Local
        oOffLine = Local
        Servidor = Local
        Online = ShopDono
        oOnline = ShopDono
        tcShopOnLine = ShopDono
        ' The administration (001): the office database and the till's own.
        Escritorio = ShopDono
        Caixa = Local
        ' The point of sale (004): its settings and the store's own database.
        Comando = Local
        Flexibilizado = Local
        Integrado = Local
        LocalServer = Local
        SemWait = Local
        SomenteLeitura = Local
        SqlClient = Local
        Torsavex = Local
        sevenPdv = Local
        ' The partner ERP integration reads and writes the web database under these.
        Remota = ShopDono
        EmThread = ShopDono
        Upload = ShopDono
        Descarga = ShopDono
        ' The store's own database, as the reports name it.
        Comercial = Local
        ' The management database, as the receiving screen (025) reads its settings.
        Gerencial = Local
        SqlServer = Local
        Sql = Local
        ' The store's settings database, as the supplier register reads it.
        Regional = Local
        Coringa = Local
        RW = Local
        ' The collector import reads its layout setting under this name.
        ViaArquivoIni = Local
        ' The NF-e XML download reads its folder and certificate settings under this name.
        ConnSISTEMA = Local
        ' The controlled-drug reports read their settings under this name.
        NaoTerminado = Local
        ' The label printing reads its printer setting under this name.
        ConexaoPadrao = Local
        ' The collection part (011) reads its settings under these names.
        Fox = Local
        Empresa = Local
        OracleManagedDataAccess = Local
        ' The volume labels read their printer setting under this name.
        tc_None = Local
        ' The customer identification (056): Clien.ini OnLine picks the on-line database (the sale's
        ' Remoto, where limits are checked and customers registered), else the terminal's own.
        tcONLINE = ShopDono
        ConexaoRemota = ShopDono
        Server = ShopDono
        tcOFFLINE = Local
        ConexaoLocal = Local
        ' The note maintenance reads its tax settings under this name.
        MySql = Local
        ' The benefit programs open the store's database under this name.
        Normal = Local
        ' The ECF data screen sends its readings to the web database under this name.
        WEB = ShopDono
        ' The ECF data screen opened to look only: its fields and save are disabled.
        Consulta = 2
        ' The e-commerce part (014) names the store's database and the web one so.
        BDExclusivo = Local
        BancoLocal = Local
        ExGestaoBDLocal = Local
        NaoDefinido = Local
        ' The automatic purchase order reads its settings under this name.
        Read = Local
        Principal = Local
        PadrãoSite = Local
        Nuvem = ShopDono
        ' The back office names its own store database so (TorlaFen is the program's older name).
        TorlaFen = Local
        Ado = Local
        Automatica = Local
        BDNuvem = ShopDono
        BancoNuvem = ShopDono
        ExGestaoBDNuvem = ShopDono
        Remoto = ShopDono
        ' The upload program (078) reads the store's database and writes the web one under these.
        ModuloAtu = Local
        tcWin = Local
        ADOSeven = Local
        ADOAuto = ShopDono
        Insumo = ShopDono
        ' The price-checker export (032) reads the store's products and settings under this name.
        OracleNativo = Local
        ' The benefit programs (069) name the store's database so too.
        SgdAuxiliar = Local
        ConexaoDB2 = Local
        ConexaoCRM = Local
        Banco = Local
        Arquivo = Local
        SomenteBanco = Local
        MsSql = Local
        ADM = Local
        conWSPBM = Local
        ' The profitability screen (073) reads the store's settings under this name.
        Matricial = Local
        ' The benefit-price lookup program (066) opens the store's database under this name.
        ownDatabase = Local
        ' The notes (008) open the store's database under these names, and the web one as CONEXAO_ONLINE.
        CONEXAO_LOCAL = Local
        SisAcbr_SQLServer = Local
        DedicadaComBase = Local
        enumLocal = Local
        jPafECF = Local
        Release = Local
        Medver = Local
        Leitura = Local
        Access = Local
        LerRegistro = Local
        LerArqINI = Local
        CONEXAO_ONLINE = ShopDono
        ' The stock movements (048) open the store's database under these names.
        BdMovel = Local
        DefaultX64 = Local
        Conexao = Local
        GenericConnection = Local
        ' The PIX settings of the card payment part (018) are read from the store's database under this name.
        cnSQL = Local
        ' The integrations (057) read the store's database under these; the products screen's File mode only shows.
        Secundaria = Local
        Retaguarda = Local
        Firebird = Local
        DataBase = Local
        File = 3
        ' The customer register (040) reads the store's settings under these.
        WRITE = Local
        usuario = Local
        Origem = Local
        ' The settlement (072) reads its settings under these names.
        Geral = Local
        traz_setor = Local
        ' The store synchroniser (077) reads its billing-date setting and runs the e-commerce worker on the store's database under these.
        Cliente = Local
        ECommerce_Local = Local
        ' The order maintenance (024) reads its settings under Cpa and its cost's tax settings under CLOUD.
        Cpa = Local
        CLOUD = ShopDono
        ' The point of sale's office screens (059) name the store's database so.
        oldAccess = Local
    End Enum

    ''' <summary>Command timeout in seconds for the timed commands; 0 takes the connection's.</summary>
    Public Shared _iTimer As Integer

    ''' <summary>True when SQL Server runs on this computer (its process, sqlservr), where the backup,
    ''' the restore and the daily closing are meant to run (059 Operação).</summary>
    Public Shared Function VerificaSql() As Boolean
        Return Process.GetProcessesByName("sqlservr").Length > 0
    End Function

    ''' <summary>
    ''' Type "X" mirrors each printable character within the range space to tilde (space and tilde
    ''' swap, "0" becomes "n"), so the same call encodes and decodes; other characters stay. No other
    ''' type is known here.
    ''' </summary>
    Public Function Cript(ByVal sTexto As String, Optional ByVal cTipo As Char = "X"c) As String
        If cTipo <> "X"c Then Throw New ArgumentException("Cript: tipo '" & cTipo & "' desconhecido.")
        Dim aTexto() As Char = ("" & sTexto).ToCharArray
        For i As Integer = 0 To aTexto.Length - 1
            If aTexto(i) >= " "c AndAlso aTexto(i) <= "~"c Then aTexto(i) = ChrW(158 - AscW(aTexto(i)))
        Next
        Return New String(aTexto)
    End Function

    ''' <summary>Writes a trace line of the given kind.</summary>
    Public Sub Debug(ByVal sTexto As String, ByVal sTipo As String, ByVal bData As Boolean)
        System.Diagnostics.Trace.WriteLine(If(bData, Date.Now.ToString("dd/MM/yyyy HH:mm:ss") & " ", "") & sTipo & ": " & sTexto)
    End Sub

    ''' <summary>True when sData is a date written dd/MM/yyyy (or dd/MM/yy), with or without its time, or a date value as the culture writes it (a date passed as text).</summary>
    Public Function TestData(ByVal sData As String) As Boolean
        Return New Data().CToD(sData) <> Date.MinValue OrElse New Data().CToDT(sData) <> Date.MinValue OrElse Date.TryParseExact(("" & sData).Trim, {"d", "G"}, Nothing, Globalization.DateTimeStyles.None, New Date)
    End Function

    ''' <summary>True when sTexto is a number: digits, with decimals after one comma as amounts are typed (10,00), and a leading minus as a returned item's quantity and value carry it; callers that must refuse the comma test for it first.</summary>
    Public Function TestNumero(ByVal sTexto As String) As Boolean
        Dim aPartes() As String = System.Text.RegularExpressions.Regex.Replace(("" & sTexto).Trim, "^-", "").Split(","c)
        Return aPartes.Length <= 2 AndAlso aPartes.All(Function(p) p <> String.Empty AndAlso p.All(Function(c) Char.IsDigit(c)))
    End Function

    ''' <summary>True when sTexto is a whole number, with or without a sign.</summary>
    Public Function TestNumeroInt(ByVal sTexto As String) As Boolean
        Dim iValor As Integer
        Return Integer.TryParse(("" & sTexto).Trim, Globalization.NumberStyles.AllowLeadingSign, Globalization.CultureInfo.InvariantCulture, iValor)
    End Function

    ''' <summary>True when sTexto is a whole number that fits a Long, with or without a sign.</summary>
    Public Function TestNumeroInt64(ByVal sTexto As String) As Boolean
        Dim lValor As Long
        Return Long.TryParse(("" & sTexto).Trim, Globalization.NumberStyles.AllowLeadingSign, Globalization.CultureInfo.InvariantCulture, lValor)
    End Function

    ''' <summary>Ends sPath with sSeparador when it does not already end with it.</summary>
    Public Sub AjeitaPath(ByRef sPath As String, Optional ByVal sSeparador As String = "\")
        sPath = "" & sPath
        If Not sPath.EndsWith(sSeparador) Then sPath &= sSeparador
    End Sub

    ''' <summary>Minimizes the program's windows except the modal one, leaving the desktop in view.</summary>
    Public Sub MostrarDesktop()
        For Each oForm As Form In Application.OpenForms
            If Not oForm.Modal Then oForm.WindowState = FormWindowState.Minimized
        Next
    End Sub

    ''' <summary>
    ''' The number at the start of sValor as the program writes it in a box (10,50 or 1.234,56: a comma for
    ''' decimals, points for thousands) or as the data files and the XML write it (12.50: one point and no
    ''' comma, the decimal point); blank is zero.
    ''' </summary>
    Public Function IXROVELStrToFloat(ByVal sValor As String) As Decimal
        Return CDec(Val(PontoDecimal(sValor)))
    End Function

    ''' <summary>The whole part of the number in sValor, read as IXROVELStrToFloat reads it; blank is zero.</summary>
    Public Function IXROVELStrToInt(ByVal sValor As String) As Integer
        Return CInt(Fix(Val(PontoDecimal(sValor))))
    End Function

    ''' <summary>sValor with a point for decimals and no thousands marks, as IXROVELStrToFloat reads it.</summary>
    Friend Shared Function PontoDecimal(ByVal sValor As String) As String
        sValor = ("" & sValor).Trim
        If sValor.Contains(",") OrElse sValor.IndexOf("."c) <> sValor.LastIndexOf("."c) Then Return sValor.Replace(".", "").Replace(",", ".")
        Return sValor
    End Function

    ''' <summary>
    ''' Closes the notice form, if any. Mono leaves a modeless form open while another, modal one is
    ''' active (the screen that shows the notice), so one still open is disposed; and the keyboard that
    ''' the notice took on showing goes back to the screen under it, which Mono leaves deaf to keys.
    ''' </summary>
    Public Shared Sub FechaShow(ByVal oForm As Form)
        If oForm Is Nothing OrElse oForm.IsDisposed Then Return
        Dim bTeclado As Boolean = oForm.ContainsFocus
        oForm.Close()
        If Not oForm.IsDisposed AndAlso Not oForm.Modal Then oForm.Dispose()
        Dim oTela As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
        If bTeclado AndAlso oTela IsNot Nothing AndAlso Not oTela.ContainsFocus Then oTela.Focus()
    End Sub

    ''' <summary>Closes the notice form, if any, and clears the caller's reference.</summary>
    Public Shared Sub FechaShowAndNull(ByRef oForm As Form)
        FechaShow(oForm)
        oForm = Nothing
    End Sub

    ''' <summary>
    ''' sNumero with exactly iCasas decimals (2 when not given), cut toward zero when bTrunca, else rounded; sNumero
    ''' is read as IXROVELStrToFloat reads it, and the result uses the current culture's decimal mark. Text that
    ''' is no number comes back unchanged.
    ''' </summary>
    Public Function FormatDec(ByVal sNumero As String, Optional ByVal iCasas As Integer = 2, Optional ByVal bTrunca As Boolean = True) As String
        Dim sDefault As String = sNumero
        Try
            sNumero = PontoDecimal(sNumero)
            Dim sMascara As String = "0." & New String("0"c, Math.Max(iCasas, 0))
            If bTrunca Then Return Trim(Format(Trunca(CDec(Val(sNumero)), iCasas), sMascara))
            Return Trim(Format(Val(sNumero), sMascara))
        Catch ex As Exception
            Return sDefault
        End Try
    End Function

    ''' <summary>dValor cut toward zero to iCasas places: 1.239 with 2 gives 1.23, -1.239 gives -1.23.</summary>
    Public Function Trunca(ByVal dValor As Decimal, Optional ByVal iCasas As Integer = 2) As Decimal
        Dim dFator As Decimal = CDec(10 ^ Math.Max(iCasas, 0))
        Return Decimal.Truncate(dValor * dFator) / dFator
    End Function

    ''' <summary>dValor rounded to iCasas places, halves away from zero: 1.235 with 2 gives 1.24.</summary>
    Public Function Arred(ByVal dValor As Decimal, Optional ByVal iCasas As Integer = 2) As Decimal
        Return Math.Round(dValor, Math.Max(iCasas, 0), MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' The states (UF) whose stores run under the fiscal program (PAF-ECF) rules: Convênio ICMS
    ''' 15/08 applies in every state but BA, MT, RS and SE, and MS left it (Convênio ICMS 173/19).
    ''' </summary>
    Public ReadOnly lsPAF As New List(Of String)(Split("AC AL AM AP CE DF ES GO MA MG PA PB PE PI PR RJ RN RO RR SC SP TO"))

    ''' <summary>Brings the program's window with this handle to the front.</summary>
    Public Sub WinTop000(ByVal hWnd As IntPtr)
        Dim oControle As Control = Control.FromHandle(hWnd)
        If oControle Is Nothing Then Return
        Dim oForm As Form = oControle.FindForm
        If oForm Is Nothing Then Return
        oForm.TopMost = True
        oForm.BringToFront()
        oForm.Activate()
        oForm.TopMost = False
    End Sub

    ''' <summary>
    ''' Shows a new notice with sMsg over oTela. With iTempo above zero it stays that many
    ''' milliseconds and closes; otherwise the caller closes it through FechaShow.
    ''' </summary>
    Public Shared Sub IniciaShow(ByRef oShow As FrmShowAlert, ByVal sMsg As String, ByVal oTela As IWin32Window, Optional ByVal iTempo As Integer = 0, Optional ByVal bAtualiza As Boolean = True)
        FechaShow(oShow)
        oShow = New FrmShowAlert
        oShow.lblMSG.Text = sMsg
        oShow.Show(oTela)
        If bAtualiza Then
            oShow.Refresh()
            Application.DoEvents()
        End If
        If iTempo > 0 Then
            Threading.Thread.Sleep(iTempo)
            FechaShowAndNull(oShow)
        End If
    End Sub

    ''' <summary>
    ''' Sends a message through the sender's SMTP server to each address in aDestinos, with the files
    ''' in oAnexos (one path or a list of paths) attached; bCopia sends a copy to the sender. A message
    ''' that begins with an HTML tag goes as HTML, any other as plain text. True once the server takes it.
    ''' </summary>
    Public Function EnviarEmail(ByVal sAssunto As String, ByVal sMensagem As String, ByVal aDestinos As ArrayList, ByVal sRemetente As String,
                                ByVal sSenha As String, ByVal sSmtp As String, ByVal oAnexos As Object, ByVal iPorta As Integer,
                                ByVal bCopia As Boolean, ByVal bSsl As Boolean) As Boolean
        Using oEmail As New Net.Mail.MailMessage()
            oEmail.From = New Net.Mail.MailAddress(sRemetente)
            For Each sDestino As Object In aDestinos
                If ("" & sDestino).Trim <> String.Empty Then oEmail.To.Add(("" & sDestino).Trim)
            Next
            If bCopia Then oEmail.CC.Add(sRemetente)
            oEmail.Subject = sAssunto
            oEmail.Body = sMensagem
            oEmail.IsBodyHtml = ("" & sMensagem).TrimStart.StartsWith("<")
            Dim lAnexos As New List(Of String)
            If TypeOf oAnexos Is String Then
                lAnexos.Add(oAnexos)
            ElseIf oAnexos IsNot Nothing Then
                For Each sArquivo As Object In oAnexos
                    lAnexos.Add("" & sArquivo)
                Next
            End If
            For Each sArquivo As String In lAnexos
                If sArquivo.Trim <> String.Empty Then oEmail.Attachments.Add(New Net.Mail.Attachment(sArquivo))
            Next
            Using oSmtp As New Net.Mail.SmtpClient(sSmtp)
                If iPorta > 0 Then oSmtp.Port = iPorta
                oSmtp.EnableSsl = bSsl
                oSmtp.Credentials = New Net.NetworkCredential(sRemetente, sSenha)
                oSmtp.Send(oEmail)
            End Using
        End Using
        Return True
    End Function

    ''' <summary>Closes the notice form, if any, for the callers that pass it by reference (the C# parts).</summary>
    Public Shared Sub FechaShow(ByRef oShow As FrmShowAlert)
        FechaShow(CType(oShow, Form))
    End Sub

    ''' <summary>FechaShowAndNull for the callers that pass the notice by reference (the C# parts).</summary>
    Public Shared Sub FechaShowAndNull(ByRef oShow As FrmShowAlert)
        FechaShow(CType(oShow, Form))
        oShow = Nothing
    End Sub

    ''' <summary>
    ''' The JSON text sJson (a String or StringBuilder) as XML under a "root" element, to be read by tag or
    ''' through a DataSet: with sNo, only that member of the top object (an array gives one element per
    ''' item); without it, the whole object. Empty when the member is missing.
    ''' </summary>
    Public Function DesmontaJson(ByVal sJson As Object, ByVal sNo As String) As String
        Dim oJson As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(sJson.ToString)
        If sNo <> String.Empty Then
            If oJson(sNo) Is Nothing Then Return String.Empty
            oJson = New Newtonsoft.Json.Linq.JObject(New Newtonsoft.Json.Linq.JProperty(sNo, oJson(sNo)))
        End If
        Return Newtonsoft.Json.JsonConvert.DeserializeXmlNode(oJson.ToString, "root").OuterXml
    End Function

    ''' <summary>The web portal's address when the store's WEB/URL setting is empty; none is set here.</summary>
    Public _sURL As String = String.Empty

    ''' <summary>sTexto with the accents and the cedilla taken off the letters, as SStrings.SemAcento.</summary>
    Public Function TiraAcento(ByVal sTexto As String) As String
        Return Publicas.objSTR.SemAcento(sTexto)
    End Function

    ''' <summary>
    ''' sTexto without the characters a fiscal document's text does not take: only letters, digits,
    ''' spaces and . , - / ( ) : ; % + * stay.
    ''' </summary>
    Public Function TiraCaracter(ByVal sTexto As String) As String
        Return New String(("" & sTexto).Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = " "c OrElse ".,-/():;%+*".Contains(c)).ToArray())
    End Function

    ''' <summary>
    ''' The IBGE code of the city from the notes' table in NOTA.INI (section the UF, key the city
    ''' without accents, in capitals); "" when it holds none.
    ''' </summary>
    Public Function VerificaIbge(ByVal sCidade As String, ByVal sUf As String) As String
        Dim sCodigo As String = ""
        Publicas.objINI.VarIni(("" & sUf).Trim.ToUpper, TiraAcento(("" & sCidade).Trim).ToUpper, sCodigo, IO.Path.Combine(CurDir(), "NOTA.INI"), "R")
        Return ("" & sCodigo).Trim
    End Function

    ''' <summary>
    ''' True when sCodigo is a GTIN (EAN-8, UPC-12, EAN-13 or GTIN-14): digits only, of one of those
    ''' lengths, ending in the modulo-10 check digit (weights 3 and 1 from the right).
    ''' </summary>
    Public Shared Function ValidaEAN(ByVal sCodigo As String) As Boolean
        Dim sEan As String = ("" & sCodigo).Trim
        If Not {8, 12, 13, 14}.Contains(sEan.Length) OrElse Not sEan.All(Function(c) c >= "0"c AndAlso c <= "9"c) Then Return False
        Dim iSoma As Integer = 0
        For i As Integer = sEan.Length - 2 To 0 Step -1
            iSoma += (AscW(sEan(i)) - 48) * If((sEan.Length - 2 - i) Mod 2 = 0, 3, 1)
        Next
        Return (10 - iSoma Mod 10) Mod 10 = AscW(sEan(sEan.Length - 1)) - 48
    End Function

    ''' <summary>
    ''' True when sDocumento is a valid CPF (11 digits) or CNPJ (14 digits): digits only, both check
    ''' digits computed modulo 11 (CPF weights 10..2 and 11..2, CNPJ weights 5..2,9..2 and 6..2,9..2).
    ''' </summary>
    Public Function ValidCGCPF(ByVal sDocumento As String) As Boolean
        sDocumento = ("" & sDocumento).Trim
        If Not TestNumero(sDocumento) OrElse (sDocumento.Length <> 11 AndAlso sDocumento.Length <> 14) Then Return False
        Dim aPesos() As Integer = If(sDocumento.Length = 11, {11, 10, 9, 8, 7, 6, 5, 4, 3, 2}, {6, 5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2})
        For iDigito As Integer = sDocumento.Length - 2 To sDocumento.Length - 1
            Dim iSoma As Integer = 0
            For i As Integer = 0 To iDigito - 1
                iSoma += (AscW(sDocumento(i)) - 48) * aPesos(aPesos.Length - iDigito + i)
            Next
            Dim iResto As Integer = iSoma Mod 11
            If AscW(sDocumento(iDigito)) - 48 <> If(iResto < 2, 0, 11 - iResto) Then Return False
        Next
        Return True
    End Function

    ''' <summary>An address found for a CEP; sErro holds the failure when the look-up found none.</summary>
    Public Structure CEP
        Dim sCep As String
        Dim sRua As String
        Dim sBairro As String
        Dim sCidade As String
        Dim sUf As String
        Dim sErro As String
    End Structure

    ''' <summary>
    ''' The CEP look-up by JSON API. No API address is named in the program's settings, so it answers
    ''' with that error in sErro, and the callers go on to VerificaCep_XML.
    ''' </summary>
    Public Function VerificaCep_API(ByVal wTela As IWin32Window, ByVal sCep As String) As CEP
        Return New CEP With {.sErro = "Consulta de CEP por API não configurada."}
    End Function

    ''' <summary>
    ''' The CEP look-up through the post office's XML web service (clsCorreios), at the address its
    ''' settings give; a failure comes back in sErro.
    ''' </summary>
    Public Function VerificaCep_XML(ByVal wTela As IWin32Window, ByVal sCep As String) As CEP
        Try
            ' Awaited off the screen's thread: its continuation would wait for the thread that waits for it.
            Dim oEndereco = Threading.Tasks.Task.Run(Function() New clsCorreios.clsCorreios(TryCast(wTela, Form)).ConsultarCEP(sCep)).Result
            Return New CEP With {.sCep = oEndereco.CEP, .sRua = oEndereco.Logradouro, .sBairro = oEndereco.Bairro,
                                 .sCidade = oEndereco.Localidade, .sUf = oEndereco.UF, .sErro = String.Empty}
        Catch ex As Exception
            Return New CEP With {.sErro = If(ex.InnerException, ex).Message}
        End Try
    End Function

    ''' <summary>The customer types of TB_TIPO_CLIENTE (COD_TIPO_CLIENTE), as Script seeds them.</summary>
    Public Enum tipoClienteEnum
        Normal = 1
        Crediario = 2
        ContaCorrente = 3
        Convenio = 4
        PBM = 5
        ConvenioOnLine = 6
        ' The customer register's products-to-expire list (040) names the personal customer so.
        Fisica = Normal
        Pessoal = Normal
        ' Types a store registers beyond the six the structure script creates, as the settlement (072) names them.
        tecnologiaVenda = 7
        lojaFaturamento = 8
        FundoFixo = 9
        FundoRotativo = 10
        ' The customer identification (056) names the seeded types so: the plain consumer (no block or
        ' limit check, milhagem), the credit customer and the agreement customer, who must pick a dependant,
        ' and the agreement used on-line only (identified without a limit check).
        ConsumidorNormal = Normal
        clientePessoaFisica = Normal
        CONSUMIDOR_PRINCIPAL = Normal
        Credito = Crediario
        ConsumidorComXCB = Crediario
        ConsumidorConvenio = Convenio
        ConsumidorUsoExclusivoConvenio = ConvenioOnLine
        ' Inferred, no seed or script holds them: types a store registers beyond the seeds, each a code
        ' of its own, as the screens test them apart (same meaning, same code: employee, company).
        ConsumidorVIP = 11
        CredMutuario = 13
        ValePres = 14
        diversos = 15
        ClienteEmpresa = 16
        PESSOAJURIDICA = ClienteEmpresa
        Empregado = 17
        Funcionario = Empregado
        Filial = 18
        Dependente = 19
        PECULIAB = 20
        ENT_PALM = 21
        Rede = 22
        Prospeccao = 23
        FIDELIZADO = 24
    End Enum

    ''' <summary>
    ''' The Windows folder and its system folder, each ending in "\"; where the machine has none,
    ''' the working folder (".\") and no system folder, so that the settings files kept there are
    ''' looked for in the working folder.
    ''' </summary>
    Public Sub GetWindowsDir(ByRef sWinDir As String, Optional ByRef sSysDir As String = "")
        sWinDir = "" & Environment.GetEnvironmentVariable("WINDIR")
        sSysDir = If(sWinDir = String.Empty, String.Empty, Environment.SystemDirectory)
        If sSysDir <> String.Empty Then AjeitaPath(sSysDir)
        If sWinDir = String.Empty Then sWinDir = "."
        AjeitaPath(sWinDir)
    End Sub

    ''' <summary>Digits only, as callers that name a mode ("C": each character) and a flag ask for it.</summary>
    Public Function TestNumero(ByVal sTexto As String, ByVal sModo As String, ByVal sOpcao As String) As Boolean
        sTexto = ("" & sTexto).Trim
        Return sTexto <> String.Empty AndAlso sTexto.All(Function(c) Char.IsDigit(c))
    End Function

    ''' <summary>Moves the focus on to the next control, as the Tab key does.</summary>
    Public Shared Sub TabWindows()
        SendKeys.Send("{TAB}")
    End Sub

    ''' <summary>Enter moves the focus on as Tab does; the Enter key itself goes no further.</summary>
    Public Sub EnterTAB(ByVal e As KeyEventArgs)
        e.SuppressKeyPress = True
        TabWindows()
    End Sub

    ''' <summary>The system's temporary folder.</summary>
    Public Sub GetWindowsTemp(ByRef sPath As String)
        sPath = IO.Path.GetTempPath()
    End Sub

    ''' <summary>Lets the user pick a folder, starting at sInicial; True with the choice in sPasta, False when cancelled.</summary>
    Public Function MyOpenFolderDialog(ByVal oDono As IWin32Window, ByVal sInicial As String, ByRef sPasta As String) As Boolean
        Using oDialogo As New FolderBrowserDialog
            oDialogo.SelectedPath = sInicial
            If oDialogo.ShowDialog(oDono) <> DialogResult.OK Then Return False
            sPasta = oDialogo.SelectedPath
            Return True
        End Using
    End Function

    ''' <summary>The whole part of the number in sValor, as a Long, read as IXROVELStrToFloat reads it; blank is zero.</summary>
    Public Function IXROVELStrToInt64(ByVal sValor As String) As Long
        Return CLng(Fix(Val(PontoDecimal(sValor))))
    End Function

    ''' <summary>oValor, or oDefault when it is Nothing or a database null.</summary>
    Public Function GetValueDBNull(ByVal oValor As Object, ByVal oDefault As Object) As Object
        If oValor Is Nothing OrElse IsDBNull(oValor) Then Return oDefault
        Return oValor
    End Function

    ''' <summary>oValor read as a number as IXROVELStrToFloat reads it (a box's 1.234,56, a DBF field's 12.50), or dDefault when it isn't one.</summary>
    Public Function GetValueDecimal(ByVal oValor As Object, ByVal dDefault As Decimal) As Decimal
        Dim dRet As Decimal
        If Decimal.TryParse(PontoDecimal(Convert.ToString(oValor)), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, dRet) Then Return dRet
        Return dDefault
    End Function

    ''' <summary>oConteudo, or oDefault when it is Nothing.</summary>
    Public Function GetValueNothing(ByVal oConteudo As Object, Optional ByVal oDefault As Object = "") As Object
        Return If(oConteudo IsNot Nothing, oConteudo, oDefault)
    End Function

    ''' <summary>
    ''' The row as one JSON object, its columns as names: numbers and booleans bare when bTipado,
    ''' everything else as strings; a database null is null.
    ''' </summary>
    Public Function MontaJson(ByVal drLinha As DataRow, ByVal bTipado As Boolean) As String
        Dim oPares As New List(Of String)
        For Each dc As DataColumn In drLinha.Table.Columns
            oPares.Add(_oJson.Serialize(dc.ColumnName) & ":" & ValorJson(drLinha(dc), bTipado))
        Next
        Return "{" & String.Join(",", oPares) & "}"
    End Function

    ''' <summary>Each row of the table as a JSON object (see the row form), joined with sSeparador, or a comma when it is empty.</summary>
    Public Function MontaJson(ByVal dtDados As DataTable, ByVal sSeparador As String, ByVal bTipado As Boolean) As String
        Dim oLinhas As New List(Of String)
        For Each dr As DataRow In dtDados.Rows
            oLinhas.Add(MontaJson(dr, bTipado))
        Next
        Return String.Join(If(String.IsNullOrEmpty(sSeparador), ",", sSeparador), oLinhas)
    End Function

    Private Shared Function ValorJson(ByVal oValor As Object, ByVal bTipado As Boolean) As String
        If oValor Is Nothing OrElse IsDBNull(oValor) Then Return "null"
        If bTipado AndAlso (TypeOf oValor Is Decimal OrElse TypeOf oValor Is Integer OrElse TypeOf oValor Is Long OrElse TypeOf oValor Is Double OrElse TypeOf oValor Is Short) Then
            Return Convert.ToString(oValor, Globalization.CultureInfo.InvariantCulture)
        End If
        If bTipado AndAlso TypeOf oValor Is Boolean Then Return If(CBool(oValor), "true", "false")
        Return _oJson.Serialize(Convert.ToString(oValor, Globalization.CultureInfo.InvariantCulture))
    End Function

    Private Shared ReadOnly _oJson As New Web.Script.Serialization.JavaScriptSerializer

    ''' <summary>The point of sale's module in TB_ACESSOS, as the e-commerce part checks a default salesman.</summary>
    Public Enum ATENDIMENTO
        ID_MODULO
        ' The sale screens' modules of TB_MODULOS_IXROVEL (004): attendance, changing the
        ' salesperson (F7) and selling without stock.
        PdvNovoApoVenda = 560
        VendaF7 = 563
        ProdutoNaoemUso = 354
    End Enum

    ''' <summary>The JSON text as a DataSet read from DesmontaJson's XML: each member of the top object is a table of that name (an array gives one row per item).</summary>
    Public Function DatasetJson(ByVal sJson As String) As DataSet
        Dim dsRet As New DataSet
        dsRet.ReadXml(New IO.StringReader(DesmontaJson(sJson, String.Empty)))
        Return dsRet
    End Function

End Class
