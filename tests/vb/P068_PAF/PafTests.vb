' Tests the fiscal features: the EAD signature of clsEAD, the identified-sales export, module
' permissions read from online.ini, the fiscal menu reached through REQUISITOVII, an X reading
' printed from that menu, and the period check of FormPaf022. Chaves and ConfereEAD are shared
' with MenuFiscalTests: Chaves installs a key before a file is signed and returns the modulus that
' ConfereEAD verifies against. Several tests change process-wide state, such as the current
' directory or ProPublicas._bPaf, and put it back in a Finally block so later tests see the
' original value.
Imports System.IO
Imports System.Numerics
Imports System.Security.Cryptography
Imports System.Text
Imports Almevik
Imports Auxiliares.Publicas
Imports PAF
Imports Tests.P043
Imports Xunit

Namespace P068

    Public Class PafTests
        Implements IClassFixture(Of P021Banco.StandIn)

        ''' <summary>
        ''' The fixture is shared by all tests in the class, so each test deletes the rows it
        ''' depends on before inserting its own.
        ''' </summary>
        Private ReadOnly oBanco As P021Banco.StandIn

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' Installs what signing needs in the working folder: the signing library where the program
        ''' ships it (BEMATECH) and a 1024-bit key pair in PAF\GKKUIPER.DLL. Answers modulus and
        ''' public exponent for checking.
        ''' </summary>
        Friend Shared Function Chaves(ByVal sPasta As String) As BigInteger
            Directory.CreateDirectory(Path.Combine(sPasta, "BEMATECH"))
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sign_bema.dll"), Path.Combine(sPasta, "BEMATECH", "sign_bema.dll"), True)
            Dim oParam As RSAParameters
            Using oRsa As New RSACryptoServiceProvider(1024)
                oParam = oRsa.ExportParameters(True)
            End Using
            ' ConfereEAD hard-codes 65537, so the generated key must use it.
            Assert.Equal("010001", BitConverter.ToString(oParam.Exponent).Replace("-", ""))
            Directory.CreateDirectory(Path.Combine(sPasta, "PAF"))
            File.WriteAllText(Path.Combine(sPasta, "PAF", "GKKUIPER.DLL"), "[GK]" & vbCrLf &
                              "p=" & BitConverter.ToString(oParam.Modulus).Replace("-", "") & vbCrLf &
                              "v=" & BitConverter.ToString(oParam.D).Replace("-", "") & vbCrLf)
            ' The leading "0" stops a high first hex digit from being parsed as a negative number.
            Return BigInteger.Parse("0" & BitConverter.ToString(oParam.Modulus).Replace("-", ""), Globalization.NumberStyles.HexNumber)
        End Function

        ''' <summary>The last line must be EAD plus the signature of the MD5 of everything before it (the hex digits may hold "EAD" too).</summary>
        Friend Shared Sub ConfereEAD(ByVal sArquivo As String, ByVal n As BigInteger)
            Dim aBytes() As Byte = File.ReadAllBytes(sArquivo)
            ' Searching for LF followed by "EAD" finds the start of the last line. If the LF is at
            ' index 100, iEad is 101 and the hash covers bytes 0 to 100, the LF included. When
            ' nothing is found, -1 + 1 gives 0 and the next assert fails.
            Dim iEad As Integer = Encoding.ASCII.GetString(aBytes).LastIndexOf(vbLf & "EAD") + 1
            Assert.True(iEad > 0)
            ' Skips the three letters "EAD" and trims the trailing line break.
            Dim sEad As String = Encoding.ASCII.GetString(aBytes, iEad + 3, aBytes.Length - iEad - 3).TrimEnd()
            ' 256 hex digits are 128 bytes, one 1024-bit RSA block.
            Assert.Equal(256, sEad.Length)
            Dim aMd5() As Byte = MD5.Create().ComputeHash(aBytes, 0, iEad)
            Dim m As BigInteger = BigInteger.Parse("0" & BitConverter.ToString(aMd5).Replace("-", ""), Globalization.NumberStyles.HexNumber)
            ' Raw RSA with no padding: the signature raised to 65537 modulo n must equal the MD5
            ' digest read as an unsigned integer.
            Assert.Equal(m, BigInteger.ModPow(BigInteger.Parse("0" & sEad, Globalization.NumberStyles.HexNumber), 65537, n))
        End Sub

        <Fact>
        Public Sub VendasIdentificadasGeramArquivoAssinado()
            Using oLoja As New P042.Loja(oBanco)
                Dim n As BigInteger = Chaves(oLoja.Pasta)
                oLoja.Executa("UPDATE TB_EMPRESAS SET NRO_CNPJ = '11222333000181', DSC_RAZAO_SOCIAL = 'FARMACIA CENTRO', DSC_INSCRICAO_ESTADUAL = '123456' WHERE COD_LOJA = '0001' " &
                              "DELETE FROM TB_PAF DELETE FROM TB_VENDAS DELETE FROM TB_DADOS_VENDAS DELETE FROM TB_CLIENTE " &
                              "INSERT INTO TB_PAF (COD_LOJA, COD_TERMINAL, NRO_CNPJ_DESENVOLVEDOR, DSC_DENOMINACAO_DESENVOLVEDORA, NRO_LAUDO_PAF, DSC_LAUDO_PAF, DSC_VERSAO_PAF) " &
                              "VALUES ('0001', '01', '99888777000166', 'DESENVOLVEDORA', 'LAUDO01', 'SISTEMA', '2.0')")
                oLoja.Executa("INSERT INTO TB_CLIENTE (COD_CLIENTE, RAZAO_SOCIAL, NOME_FANTASIA, DTA_INCLUSAO, COD_TIPO_CLIENTE, STATUS_CLIENTE, SENHA, FLAG_GERA_COD_DEPENDENTE, CNPJ_CPF) " &
                              "VALUES ('0000001', 'MARIA', 'MARIA', @DTA, 1, 'A', '', 'N', '12345678909')", "@DTA", Date.Today)
                ' Two sales fall inside April (10.5 and 20, the second at 18:30 on the 30th) and
                ' one falls on 1 May for 99.
                For Each aVenda As String() In {({"0000001", "20240402 10:00:00", "10.5"}), ({"0000002", "20240430 18:30:00", "20"}), ({"0000003", "20240501 09:00:00", "99"})}
                    oLoja.Executa("INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_TERMINAL) VALUES ('" & aVenda(0) & "', '" & aVenda(1) & "', '0001', 'F', " & aVenda(2) & ", '01') " &
                                  "INSERT INTO TB_DADOS_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, FLG_DADOS_VENDAS, COD_CLIENTE) VALUES ('" & aVenda(0) & "', '" & aVenda(1) & "', '0001', 'F', 'V', '0000001')")
                Next
                Dim sArquivo As String = Path.Combine(oLoja.Pasta, "COTEPE", "VDACPF2024040120240430.TXT")
                Dim bGerou As Boolean
                ' The call must return True and show the "Gerado" message, which is answered with
                ' OK.
                Passos.Executar(Sub() bGerou = ClassFuncoes.VdaCpf(Nothing, "20240401", "20240430", "", "01"),
                                Passos.Responde("Arquivo " & oLoja.Pasta & "\COTEPE\VDACPF2024040120240430.TXT Gerado!", "OK"))
                Assert.True(bGerou)

                Dim aLinhas() As String = File.ReadAllLines(sArquivo, Encoding.Default)
                ' Six lines: Z1, Z2, Z3, one Z4, Z9 and the EAD line.
                Assert.Equal(6, aLinhas.Length)
                Assert.Equal("Z111222333000181" & "123456".PadRight(14) & Space(14) & "FARMACIA CENTRO".PadRight(50), aLinhas(0))
                Assert.StartsWith("Z299888777000166", aLinhas(1))
                ' Z3 pads the report code to 10 characters, the name to 50 and the version to 10.
                Assert.Equal("Z3LAUDO01   " & "SISTEMA".PadRight(50) & "2.0       ", aLinhas(2))
                ' The sale of 1 May is outside the period; the one at 18:30 on its last day is inside.
                Assert.StartsWith("Z4000123456789090000000000305020240402" & "20240430", aLinhas(3))
                ' Expected from the trailer: the store's CNPJ, the state registration padded to 14
                ' characters, then 000001.
                Assert.Equal("Z911222333000181" & "123456".PadRight(14) & "000001", aLinhas(4))
                ConfereEAD(sArquivo, n)
            End Using
        End Sub

        <Fact>
        Public Sub AssinaturaPedeChaveBibliotecaEArquivo()
            ' A unique temporary folder is made the current directory, because clsEAD and Permite
            ' look for their files relative to it.
            Dim sPasta As String = Path.Combine(Path.GetTempPath(), "paf_" & Guid.NewGuid.ToString("N"))
            Dim sAnterior As String = Environment.CurrentDirectory
            Directory.CreateDirectory(sPasta)
            Environment.CurrentDirectory = sPasta
            Try
                Dim sArquivo As String = Path.Combine(sPasta, "ARQ.TXT")
                File.WriteAllText(sArquivo, "A1LINHA" & vbCrLf)
                ' With no key file yet, signing throws before it looks at the file to sign.
                Assert.Contains("Arquivo de Chave Não Localizado", Assert.Throws(Of Exception)(Function() clsEAD.AssinaturaEAD(sArquivo)).Message)

                Dim n As BigInteger = Chaves(sPasta)
                ' With the key present, a path that doesn't exist gives the "file not found"
                ' message.
                Assert.Contains("Arquivo Para Assinar Não Localizado", Assert.Throws(Of Exception)(Function() clsEAD.AssinaturaEAD(sArquivo & "X")).Message)
                File.Delete(Path.Combine(sPasta, "BEMATECH", "sign_bema.dll"))
                ' Removing the library makes the check named in the message fail.
                Assert.Contains("VerificaDLLAssinatura", Assert.Throws(Of Exception)(Function() clsEAD.AssinaturaEAD(sArquivo)).Message)

                ' Without writing (MF/MFD): the file stays as it was and the signature comes back.
                Chaves(sPasta)
                ' Receives the signature ByRef.
                Dim sEad As String = ""
                Assert.True(clsEAD.AssinaturaEAD(sArquivo, False, sEad))
                Assert.Equal("A1LINHA" & vbCrLf, File.ReadAllText(sArquivo))
                Assert.Equal(256, sEad.Length)

                ' A key file without the private key signs nothing.
                File.WriteAllText(Path.Combine(sPasta, "PAF", "GKKUIPER.DLL"), "[GK]" & vbCrLf & "p=00FF" & vbCrLf)
                ' A key file without v returns False instead of throwing, and the file is left
                ' unchanged.
                Assert.False(clsEAD.AssinaturaEAD(sArquivo))
                Assert.Equal("A1LINHA" & vbCrLf, File.ReadAllText(sArquivo))
            Finally
                ' Restored before the folder is deleted, so later tests resolve paths from the
                ' original folder.
                Environment.CurrentDirectory = sAnterior
                Directory.Delete(sPasta, True)
            End Try
        End Sub

        <Fact>
        Public Sub PermissaoDoModuloVemDoOnlineIni()
            Dim sPasta As String = Path.Combine(Path.GetTempPath(), "paf_" & Guid.NewGuid.ToString("N"))
            Dim sAnterior As String = Environment.CurrentDirectory
            Directory.CreateDirectory(sPasta)
            Environment.CurrentDirectory = sPasta
            Try
                ' With no online.ini every module is refused.
                Assert.False(Permite.Modulo("ATENDIMENTO"))
                File.WriteAllText(Path.Combine(sPasta, "online.ini"), "[PAF]" & vbCrLf & "ATENDIMENTO=s" & vbCrLf & "CAIXA=N" & vbCrLf &
                                  "[PAF-CAIXA]" & vbCrLf & "SANGRIA=S" & vbCrLf)
                ' "s" in lower case is taken as yes.
                Assert.True(Permite.Modulo("ATENDIMENTO"))
                Assert.False(Permite.Modulo("CAIXA"))
                ' Funcao reads the [PAF-<module>] section; ATENDIMENTO has no such section, so its
                ' SANGRIA is refused.
                Assert.True(Permite.Funcao("CAIXA", "SANGRIA"))
                Assert.False(Permite.Funcao("ATENDIMENTO", "SANGRIA"))
            Finally
                Environment.CurrentDirectory = sAnterior
                Directory.Delete(sPasta, True)
            End Try
        End Sub

        <Fact>
        Public Sub MenuFiscalAbrePeloRequisitoVII()
            Using oLoja As New P042.Loja(oBanco)
                oLoja.Executa("DELETE FROM TB_TERMINAL")
                ' _bPaf is Shared and is switched on only for this call, then restored even when
                ' the call throws.
                Dim bPaf As Boolean = ProPublicas._bPaf
                ProPublicas._bPaf = True
                Try
                    ' The terminal and its description come from the fields after "|"; one the store
                    ' doesn't have is reported and the menu closes.
                    Passos.Executar(Sub() ClassFuncoes.Executar(Nothing, "REQUISITOVII|003;CAIXA 3"),
                                    Passos.Responde("Terminal Não Cadastrado: 003!", "OK"))
                Finally
                    ProPublicas._bPaf = bPaf
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub LeituraXDoMenuSaiNoPapelDoEcf()
            Using oLoja As New P042.Loja(oBanco)
                ' Only terminal 01 is left, so the menu title must name "01 (CAIXA 1)".
                oLoja.Executa("DELETE FROM TB_TERMINAL DELETE FROM TB_PAF " &
                              "INSERT INTO TB_TERMINAL (COD_TERMINAL, COD_LOJA, DSC_TERMINAL, FLG_TIPO_TERMINAL, COD_IMPRESSORA_FISCAL) VALUES ('01', '0001', 'CAIXA 1', 'F', '1')")
                Dim bPaf As Boolean = ProPublicas._bPaf
                ProPublicas._bPaf = True
                Try
                    ' The first item of the menu is LX: its reading goes to the printer on a worker
                    ' thread, which prints it on its paper (Impressora.txt in the working folder).
                    Passos.Executar(Sub() Tela.MenuFiscal(Nothing, "01", ""),
                                    Function(oTopo)
                                        Dim oMenu As FormMenuFiscal = TryCast(oTopo, FormMenuFiscal)
                                        If oMenu Is Nothing OrElse Passos.Controle(Of ListBox)(oMenu, "MenuListBox").Items.Count = 0 Then Return False
                                        Assert.Equal("LX", Passos.Controle(Of ListBox)(oMenu, "MenuListBox").Items(0))
                                        Assert.EndsWith(" 01 (CAIXA 1)", oMenu.Text)
                                        Passos.Controle(Of ListBox)(oMenu, "MenuListBox").SelectedIndex = 0
                                        ' BeginInvoke lets this step return before the private
                                        ' KeyDown handler starts the long reading on the UI
                                        ' thread; reflection is used because the handler is not
                                        ' public.
                                        oMenu.BeginInvoke(New Action(Sub() GetType(FormMenuFiscal).GetMethod("MenuListBox_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oMenu, {oMenu, New KeyEventArgs(Keys.Enter)})))
                                        Return True
                                    End Function,
                                    Function(oTopo)
                                        ' Polled until the paper file exists and the worker has
                                        ' set _bFinaliza; returning False keeps the step waiting.
                                        If Not TypeOf oTopo Is FormMenuFiscal OrElse Not IO.File.Exists(IO.Path.Combine(oLoja.Pasta, "Impressora.txt")) Then Return False
                                        ' The paper is written before the worker ends; the menu's wait for it (which
                                        ' runs this step through its DoEvents) ends only once _bFinaliza is set.
                                        If Not CBool(GetType(FormMenuFiscal).GetField("_bFinaliza", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oTopo)) Then Return False
                                        Passos.Clica(oTopo, "F9Button")
                                        Return True
                                    End Function)
                    Assert.Contains("LEITURA X", IO.File.ReadAllText(IO.Path.Combine(oLoja.Pasta, "Impressora.txt")))
                Finally
                    ProPublicas._bPaf = bPaf
                End Try
            End Using
        End Sub

        ''' <summary>The period of the identified sales refuses month 00 and stays open.</summary>
        <Fact>
        Public Sub PeriodoDoMesZeroERecusado()
            ' The period form is shown alone, with no menu around it.
            Dim oForm As New FormPaf022
            P074.Roteiro.Durante(Function() oForm.ShowDialog(),
                                 P074.Roteiro.Na(Of FormPaf022)(Sub(f)
                                                                    ' The mask text 002024 is month 00 of 2024, which
                                                                    ' must raise "Periodo Inválido" and keep the form
                                                                    ' open.
                                                                    P074.Roteiro.Controle(Of MaskedTextBox)(f, "PeriodoMaskedTextBox").Text = "002024"
                                                                    P074.Roteiro.Tecla(f, Keys.F12)
                                                                End Sub),
                                 P074.Roteiro.Aviso("Periodo Inválido"),
                                 P074.Roteiro.Na(Of FormPaf022)(Sub(f) P074.Roteiro.Tecla(f, Keys.F9)))
            ' F9 after the refusal is what closes the form, which sets _bSair.
            Assert.True(oForm._bSair)
        End Sub

    End Class

End Namespace
