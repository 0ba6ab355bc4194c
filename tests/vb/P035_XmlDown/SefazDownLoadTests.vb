Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Almevik
Imports Auxiliares.Publicas
Imports Conexao
Imports Tests.P043
Imports XmlDown
Imports Xunit

Namespace P035

    ''' <summary>
    ''' Starts the SEFAZ stand-in (stubs/Sefaz) on a free loopback port with a data folder of its own,
    ''' and points the WSSEFAZ_SERVIDOR setting at it.
    ''' </summary>
    Public Class ServicoSefaz
        Implements IDisposable

        Public ReadOnly sNotas As String = Path.Combine(Path.GetTempPath(), "sefaz_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly oProcesso As Process

        Public Sub New()
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            oProcesso = P021Banco.StandIn.Iniciar("Sefaz", iPorta & " """ & sNotas & """")
            Environment.SetEnvironmentVariable("WSSEFAZ_SERVIDOR", "http://127.0.0.1:" & iPorta)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Environment.SetEnvironmentVariable("WSSEFAZ_SERVIDOR", Nothing)
            Try
                oProcesso.Kill()
                oProcesso.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            If Directory.Exists(sNotas) Then Directory.Delete(sNotas, True)
        End Sub

    End Class

    ''' <summary>
    ''' The supplier NF-e download by access key as the purchase and stock-entry screens reach it
    ''' (FormDown, "Kuiper" option: SefazDownLoad.DownLoadXMLNFeWelsarel with the store's CNPJ and UF
    ''' code): the certificate and XML folder come from the store's settings in the SQL Server
    ''' stand-in, the SEFAZ is the stand-in holding the NF-e issued to the store.
    ''' </summary>
    Public Class SefazDownLoadTests
        Implements IClassFixture(Of P021Banco.StandIn), IClassFixture(Of ServicoSefaz), IDisposable

        Private Const Cnpj As String = "12345678000190"
        Private Const Uf As String = "35"
        Private Const Pfx As String = "MIIJgQIBAzCCCUcGCSqGSIb3DQEHAaCCCTgEggk0MIIJMDCCA+cGCSqGSIb3DQEHBqCCA9gwggPUAgEAMIIDzQYJKoZIhvcNAQcBMBwGCiqGSIb3DQEMAQMwDgQI/ilNLTlv1egCAggAgIIDoPEcyfxzN8wHdqmj8RJ2+YtavTmiVbRhYeMnCuKYGa2i1CiDWiYRSLrtTQNAwWThB4PllgGd58mWk0ifR0vZUfk6Xv1OUsLBBxF5Le49+B3SWs67qvkmplFrB43oBO3wKTkzyQHKyXFwBlpU8zP3HbTz7iNehwde9kgGyod4GEEM3loX54BAn+D1wcL3HLV7bKyaitTHLL4cdadGybtLw+osDEGGZ4oPt28CA/PVSpzywvWmWMflGelbdLYeUuPySDcZV/KFZK6EeKyW4CwBS2x/pUnjH2lG2VHIydrDF/YqkE116Ltnx3ZQEtcW/6d/xIGlsERn3ugpMR1kU08NL/tt6rkgDaA9bBO3Tb4j+oMKwLMLLXqiVBuj2SPkphNwrYcDd2snfZWj5l+FevM7Gc+1uApIFqmIOJQGSaJU9uY2jyDQ3RomLQZlAkGh61Wo3e5i4jIYuWfKsyUjdwwucflMco9cMkjTC2Mc//ENY3tLUkrTKsHc7z0pxu0QoRqe8AbUaNQPxwF4jartX9DjFeJaJCIjYhbJ1JjRofVtue1vLdBNOAwlPd74rEyZdo+kKsi5PPW1iafE70wegYIT4FiHZ+Ga2cElCqyb0SXETOnrkXhb6UmNBNY0nVp1FH96Ye5l0+mXl23VTBccjr7WwBwwu4K4Wa6+xGVYKsOKPh1VlBSN8WIRhTZ5k6rbFufzuajk7P0qzJDxSA1C8I8rSn1NnmZ0B7ANIaHFl7XSd1c2LnRGgCQtzyuLqO4lWx5ckafB0arbAGf3ftbdcAx+RCH+38pl4R6ZxPzKKaVxWzHzjaENzSQIpEJP8kwxXW9iN4/SNoy4YYH57mRiD8zKs+izHf2IcLBSsnbvyVE9Y6MjSonJiqjn8NbgbUZJllvzL8l33ofGDukVGjzKq/XseEa7Sm/6vAH9vFwYSlojMqOwrJHVhFGv9F0gn6l4ufSbUh+p6aXlHGpjn8R65+czxOi0NTfSkJUt4Jdo9Yxet8/vbDc1F7cCYFY/8Ams1Rcyjla/cSRyzDS2oz+QYwR729/XHvLmDhZ27el1HSPvgxnuIlFj0i7G57ft6kIYYW/yTyuSQJIdbmKyqSUoBwMViEHpbT7aMGKNkiykPBrrE22+kvCFhEZEWK1ULOeHoaSzo/FuLyVp+OaFp6lbLbGwa37IytrVNy1LPwdVvPlLyeyvdIrNlwyIIOhnjKBaGUz0gcbR9Z0GQT2vsnJ8j7sgGPgwggVBBgkqhkiG9w0BBwGgggUyBIIFLjCCBSowggUmBgsqhkiG9w0BDAoBAqCCBO4wggTqMBwGCiqGSIb3DQEMAQMwDgQIpEaZYwRIKkwCAggABIIEyEcj+B6edqeM6f1nekEMwEvV7scxu4Kot4gA4fcZstOndwj0UJBjpYBUi92nScE7IvWi53rC/kTOP/qwcq81ojj6hy+v4SveYZzaFjOvrvPKwGEHIpgm4lR44kwePGL0RtpRTaonJBjQqXWWo5FnZpX7KObwIaNYrqnU0B780Gv4ugse0C7JdOZ31AqF8cUMEfFLsobkf4fjni8KrWzyB8CiIyAfCt0YtlXjITAddAiiWn1IYVm4M9t30d60+TZTeKkfYGN13pQrJ29tuIwg+eJBfgcjpAMgDMIjaYgXuKBgGleNrpno+17wxR/IwEZMoX0m0bFFXQJ7QAIbd58zYHja/4BUYuHp69f6+n/9l2buNPM+isGL2RSfXC2bgck6Frr4US7hWvxGwHPuuWN69x6tDEd746rAlDui/470oNfnPvb8ctFPqcyvZXXhz/p+VmOFiuiF5m/whdI2xhfSB8+5AZHQ1+edZL5U86P80BZcQDwyGOnQcPx5QvJPTGp0N59XF5N3Aune4JJ45bGIlX2INFGYKNUUrrK9fn4c1gTA03jFeFbyB21jpjXikxUGy373Xb6BOTbWSiT6ulM499YlH7AT9ByoNe64AkUFiiilvm2gTB3CK3ihz7jcsypmDarUb8VEvTjJNWuhToTyQpBlPf9Oaai8Ehrom0++OzvdkbUsKYw+XlakJFpeO/gYISbeXZp6hNk5QYTwItTqfvxjBUL3fbFiBl2oCKfojbftG7BHsyAESetZuse2XJNmY2DbHUeLgOZz6iGibpVNXRfYLu+zv+cvkryK50PGDjrqykSEPiZYaNLAgEVcmXi7os/DnIdlg9/A7EIkY1d502VnW6aezV5FdMx5kzS7Tb5P26guV3/lWTZ73DJNpYoADdZY8705yjKlTTxrbJXGu1aG+BprQhPN2ikSCzfLbekzAy+J/rgv742+fgmQaSsfGt8+FyPwRuKX7u9G75eLW54Vn9RSVEGsasTFBRL/GfkUtTGBtA1rk9dsqQagMee5A/QSH5PIDeceVJUtAtdqyPrScXlcQlyJHnuLBpsAQGRKQPmPxOFtd2UAj6WzIrAKUxnz2jdUUqZq1FOR7uSudFncuZkqi02onHGtNxuRpKwCiXHfOnDLjvbczqGbivA4dbmQ4Ud7NNoteqMXygtv8qjAf0oVLERzdNHQEZYgAaAfNVVNt0NOuykdQ1KueBZj10npLZZHPSlrkI3fch0MmcKe5WNcPcR7fhUeTKeNgrQlf6mD7krP3Yw7F1VHtwZgJ4/MwUE4W9hdI+88drS0BeHJiNJd9hClAaTdM2vah0J4+h9OpX7UtJhX7qxr3ZlS1/5ZRtw8xo49fVUopw5raFjVJIIB/Lo6Clh8umvkJS7gZ2YcQqB7FuUnVV+kNJT438UldrLXWL8MKN76MwOJPBQ2DhfIS+xuK08sbY058S6GBslR5OlTY8Z+MJf3iEeEsD23vl850H3Eny6WSgjqjb1ycg9M/Y93cwFZByexJGGXY7LHJHpTWNwCy4hvwBsvD/uUNC7SEK9fR8jm/9fYgWX1rvHQftjU3M69aq6oa1w5OmPzjGTmnGzFLlrFlzOrmr1aSirIcmwZ/kK8t7XySy4aNP5M+uII2jElMCMGCSqGSIb3DQEJFTEWBBR2fewmOKAgWn13Wj25csHiPpgT0TAxMCEwCQYFKw4DAhoFAAQU1+9XyjtqEm7oBzOa9QYgYP0hjRoECOiG1hFLwBnFAgIIAA=="
        Private ReadOnly oBanco As P021Banco.StandIn
        Private ReadOnly oSefaz As ServicoSefaz
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "xmldown_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly sAnterior As String = Environment.CurrentDirectory
        Private ReadOnly sCertificado As String
        Private ReadOnly oSql As New ADOSeven.GenericSql
        Private Shared ReadOnly oSorte As New Random

        Public Sub New(ByVal oBanco As P021Banco.StandIn, ByVal oSefaz As ServicoSefaz)
            Me.oBanco = oBanco
            Me.oSefaz = oSefaz
            drEmpresa = Nothing
            Assert.True(oBanco.Estruturar())
            Directory.CreateDirectory(sPasta)
            Environment.CurrentDirectory = sPasta
            Dim sDados As String = Path.Combine(sPasta, "Dados.cfg")
            For Each sSecao As String In {"IXROVEL", "Online"}
                For Each aChave As String() In {({"IP", "127.0.0.1," & oBanco.Porta}), ({"Porta", CStr(oBanco.Porta)}), ({"User", "sa"}), ({"Senha", "senha"}), ({"Banco", P021Banco.StandIn.Loja})}
                    objINI.VarIni(sSecao, aChave(0), objAUX.Cript(aChave(1), "X"c), sDados, "W")
                Next
            Next
            objINI.VarIni("Contrato", "Loja", "0001", sDados, "W")
            objINI.VarIni("PING", "Verifica", "N", Path.Combine(sPasta, "online.ini"), "W")
            objINI.VarIni("CONTRATO", "IP", "127.0.0.1", Path.Combine(sPasta, "online.ini"), "W")
            ProPublicas.sUser = "ADMIN"
            ProPublicas.sCodLoja = "0001"
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                oSql.GenericExecSqlNonQuery(New GenericCommand("IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                    "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO IN ('DLXMLNFEWELSAREL', 'XML')", oCn), False, False, True, False)
            End Using
            sCertificado = Path.Combine(sPasta, "a1.pfx")
            File.WriteAllBytes(sCertificado, Convert.FromBase64String(Pfx))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ProPublicas.sCodLoja = String.Empty
            Environment.CurrentDirectory = sAnterior
            Try
                Directory.Delete(sPasta, True)
            Catch ex As IOException
            End Try
        End Sub

        ''' <summary>A new access key, and the SEFAZ stand-in holding its authorized NF-e, issued to sDestino.</summary>
        Private Function Nota(ByRef sTexto As String, Optional ByVal sDestino As String = Cnpj) As String
            Dim sChave As String = "3524041122233300018155001"
            While sChave.Length < 44
                sChave &= CStr(oSorte.Next(10))
            End While
            sTexto = "<?xml version=""1.0"" encoding=""UTF-8""?><nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><NFe><infNFe Id=""NFe" & sChave & """ versao=""4.00"">" &
                "<ide><cUF>35</cUF><nNF>1234</nNF><dhEmi>2024-04-29T10:00:00-03:00</dhEmi></ide><emit><CNPJ>11222333000181</CNPJ><xNome>DISTRIBUIDORA DE MEDICAMENTOS</xNome></emit>" &
                "<dest><CNPJ>" & sDestino & "</CNPJ><xNome>FARMACIA MODELO</xNome></dest><total><ICMSTot><vNF>150.00</vNF></ICMSTot></total></infNFe></NFe>" &
                "<protNFe versao=""4.00""><infProt><chNFe>" & sChave & "</chNFe><nProt>135240000000001</nProt><cStat>100</cStat></infProt></protNFe></nfeProc>"
            File.WriteAllText(Path.Combine(oSefaz.sNotas, sChave & ".xml"), sTexto)
            Return sChave
        End Function

        ''' <summary>The store's A1 certificate stored as the configuration screen stores it.</summary>
        Private Sub Certificar()
            SefazDownLoad.GetConfiguracao(Nothing, New DadosCertificado With {.Tipo = "A1", .Arquivo = sCertificado, .Senha = "1234"}, Auxiliares.Auxiliar.TipoConexao.ConnSISTEMA, "W")
        End Sub

        Private Shared Function Lida() As DadosCertificado
            Dim oDados As New DadosCertificado
            SefazDownLoad.GetConfiguracao(Nothing, oDados, Auxiliares.Auxiliar.TipoConexao.ConnSISTEMA, "R")
            Return oDados
        End Function

        ''' <summary>The download as FormDown calls it, with the user playing aPassos on the dialogs it opens.</summary>
        Private Shared Function Baixar(ByVal sChave As String, ByRef sArquivo As String, ByVal ParamArray aPassos() As Func(Of Form, Boolean)) As Boolean
            Dim bBaixou As Boolean
            Dim sRetorno As String = "?"
            Passos.Executar(Sub() bBaixou = SefazDownLoad.DownLoadXMLNFeWelsarel(Nothing, sChave, Cnpj, Uf, sRetorno, Auxiliares.Auxiliar.TipoConexao.ConnSISTEMA), aPassos)
            sArquivo = sRetorno
            Return bBaixou
        End Function

        Private Shared Function Certificado(ByVal sArquivo As String, ByVal sSenha As String) As Func(Of Form, Boolean)
            Return Passos.Em(Of FormConfigurarCertificado)(
                Sub(oForm)
                    Passos.Controle(Of TextBox)(oForm, "TextBoxArquivo").Text = sArquivo
                    Passos.Controle(Of TextBox)(oForm, "TextBoxSenha").Text = sSenha
                    Passos.Clica(oForm, "F12Button")
                End Sub)
        End Function

        ' Job: the NF-e is confirmed to the SEFAZ with the store's certificate, downloaded by its key and
        ' stored as <key>.xml in the XML folder typed on the Sistema screen.
        <Fact>
        Public Sub BaixaPelaChave_ManifestaEGuardaNaPastaDoXml()
            Certificar()
            Dim sNotas As String = Path.Combine(sPasta, "NOTAS")
            Assert.True(ProPublicas.VerDadosInicial(Nothing, New Util.Server, GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, True))
            P004.AtendimentoTests.NoSistema({"CaminhoxmlTextBox", sNotas})
            oSql.GenericDisconnect(GenericCommand.GenericConnection)
            Dim sTexto As String = Nothing
            Dim sChave As String = Nota(sTexto)
            Dim sArquivo As String = Nothing

            Assert.True(Baixar(sChave, sArquivo))

            Assert.Equal(Path.Combine(sNotas, sChave & ".xml"), sArquivo)
            Assert.Equal(sTexto, File.ReadAllText(sArquivo))
        End Sub

        ' A file already in the XML folder whose name holds the key is given back without asking the SEFAZ
        ' (which doesn't hold this key) or for a certificate; with no setting the folder is XML under the
        ' working folder.
        <Fact>
        Public Sub NotaJaNaPasta_VoltaSemConsultar()
            Dim sChave As String = "35240411222333000181550010000012341000000019"
            Directory.CreateDirectory(Path.Combine(sPasta, "XML"))
            File.WriteAllText(Path.Combine(sPasta, "XML", "NFe" & sChave & "-procNFe.xml"), "<nfeProc/>")
            Dim sArquivo As String = Nothing

            Assert.True(Baixar(sChave, sArquivo))

            Assert.Equal(Path.Combine(CurDir(), "XML", "NFe" & sChave & "-procNFe.xml"), sArquivo)
        End Sub

        ' A key the SEFAZ holds no NF-e for, or an NF-e issued to another CNPJ, downloads nothing.
        <Fact>
        Public Sub NotaQueASefazNaoEntrega_FalsoSemArquivo()
            Certificar()
            Dim sTexto As String = Nothing
            Dim sOutra As String = Nota(sTexto, "99888777000166")
            Dim sArquivo As String = Nothing

            Assert.False(Baixar("35240411222333000181550010000099999000000019", sArquivo))
            Assert.Equal("", sArquivo)
            Assert.False(Baixar(sOutra, sArquivo))
            Assert.Empty(Directory.GetFiles(Path.Combine(sPasta, "XML")))
        End Sub

        ' With no certificate stored, the configuration screen opens; what the user gives there is stored
        ' and the download goes on with it.
        <Fact>
        Public Sub SemCertificado_PedeAConfiguracaoEBaixa()
            Dim sTexto As String = Nothing
            Dim sChave As String = Nota(sTexto)
            Dim sArquivo As String = Nothing

            Assert.True(Baixar(sChave, sArquivo, Certificado(sCertificado, "1234")))

            Assert.Equal(sTexto, File.ReadAllText(sArquivo))
            Dim oDados As DadosCertificado = Lida()
            Assert.Equal({"A1", sCertificado, "1234"}, {oDados.Tipo, oDados.Arquivo, oDados.Senha})
        End Sub

        ' An A1 certificate needs file and password: without the password the screen ends as cancelled,
        ' storing nothing of what was typed, and nothing is downloaded.
        <Fact>
        Public Sub CertificadoA1SemSenha_CancelaSemBaixar()
            Dim sTexto As String = Nothing
            Dim sChave As String = Nota(sTexto)
            Dim sArquivo As String = Nothing

            Assert.False(Baixar(sChave, sArquivo, Certificado(sCertificado, "")))

            Assert.Equal("", sArquivo)
            Dim oDados As DadosCertificado = Lida()
            Assert.Equal({"", "", ""}, {oDados.Tipo, oDados.Arquivo, oDados.Senha})
        End Sub

        ' The configuration screen (FormDown's "Configurar") shows what is stored; choosing A3 stores no file
        ' or password, and the download then looks for the CNPJ's certificate among the installed ones.
        <Fact>
        Public Sub ConfiguracaoA3_SemArquivo_UsaOCertificadoInstalado()
            Certificar()
            Dim bOk As Boolean
            Passos.Executar(Sub() bOk = SefazDownLoad.ConfigurarCertificado(Nothing, Nothing, Auxiliares.Auxiliar.TipoConexao.ConnSISTEMA),
                Passos.Em(Of FormConfigurarCertificado)(
                    Sub(oForm)
                        Assert.Equal(sCertificado, Passos.Controle(Of TextBox)(oForm, "TextBoxArquivo").Text)
                        Dim oA3 As RadioButton = Passos.Controle(Of RadioButton)(oForm, "RadioButtonA3")
                        GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oA3, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
                        Assert.False(Passos.Controle(Of TextBox)(oForm, "TextBoxArquivo").Enabled)
                        Passos.Clica(oForm, "F12Button")
                    End Sub))
            Assert.True(bOk)
            Dim oDados As DadosCertificado = Lida()
            Assert.Equal({"A3", "", ""}, {oDados.Tipo, oDados.Arquivo, oDados.Senha})

            Dim sTexto As String = Nothing
            Dim sArquivo As String = Nothing
            Assert.False(Baixar(Nota(sTexto), sArquivo,
                Passos.Responde("DownLoadXMLNFeWelsarel: " & vbCrLf & "Certificado do CNPJ " & Cnpj & " não instalado.", "OK")))
        End Sub

        ' UF code, CNPJ and key are checked before anything else; each fault is shown and nothing is done.
        <Fact>
        Public Sub DadosInvalidos_MostraOErro()
            Dim sArquivo As String = Nothing
            For Each aCaso As String() In {({"3", Cnpj, "35240411222333000181550010000012341000000019", New ArgumentException("O Código da UF deve ter dois Algarismos", "cUF").Message}),
                                          ({Uf, "1234567800019", "35240411222333000181550010000012341000000019", New ArgumentException("O CNPJ deve ter 14 Algarismos", "CNPJCPF").Message}),
                                          ({Uf, Cnpj, "3524041122233300018155001000001234100000001", New ArgumentException("A Chave deve ter 44 Algarismos", "Chave").Message})}
                Dim bBaixou As Boolean = True
                Passos.Executar(Sub() bBaixou = SefazDownLoad.DownLoadXMLNFeWelsarel(Nothing, aCaso(2), aCaso(1), aCaso(0), sArquivo, Auxiliares.Auxiliar.TipoConexao.ConnSISTEMA),
                    Passos.Responde("DownLoadXMLNFeWelsarel: " & vbCrLf & aCaso(3), "OK"))
                Assert.False(bBaixou)
            Next
            Assert.False(Directory.Exists(Path.Combine(sPasta, "XML")))
        End Sub

    End Class

End Namespace
