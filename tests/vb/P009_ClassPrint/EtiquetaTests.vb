' Tests ClassPrint.ImpLayLbl's four label writers (PPLA and PPLB, with and without a barcode)
' against text files instead of a printer. The constructor sets up a fresh store, points WINDIR at
' its folder, stores the output path with Debug on, and writes a layout of two sections. Each test
' fills a label table with Etiquetas and compares the output file byte for byte. Dispose undoes
' the settings, the environment variable and the culture in reverse, so the next test starts
' clean.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Almevik
Imports Xunit

Namespace P009

    ''' <summary>
    ''' The label text ImpLayLbl builds from Etiqueta.ini (in the working folder) and a table of
    ''' labels, sent to the output that the store's settings name ([Etiqueta] of 7shop, kept in
    ''' TB_CONFIGURACAO), as the volume-label and product-label screens call it.
    ''' </summary>
    Public Class EtiquetaTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja
        ''' <summary>
        ''' Field initializers run before the constructor body, so this and the culture below hold
        ''' the values from before the test changed them, and Dispose restores them.
        ''' </summary>
        Private ReadOnly sWinDir As String = Environment.GetEnvironmentVariable("WINDIR")
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        Private ReadOnly sSaida As String
        ''' <summary>
        ''' xUnit builds a new instance per test, so each test gets its own writer.
        ''' </summary>
        Private ReadOnly oLay As New ClassPrint.ImpLayLbl

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' The label masks format with the current culture: under pt-BR, VALOR 12.5 with M=2,2
            ' comes out as 12,50.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            ' The writer looks for 7shop.ini in the Windows folder, so test mode can only come
            ' from this store's own folder.
            Environment.SetEnvironmentVariable("WINDIR", oLoja.Pasta)
            sSaida = Path.Combine(oLoja.Pasta, "impressora.prn")
            ' Debug S also makes the writer keep ETIQUETA.TXT, which the first and last tests
            ' read.
            Configurar("Saida da Impressora", sSaida)
            Configurar("Debug", "S")
            ' VOL spreads labels over two columns: VOL_01 holds name, masked value and a fixed
            ' text; VOL_02 holds only the name cut to three letters. PRECO has one column with a
            ' name field and a barcode field.
            File.WriteAllLines(Path.Combine(oLoja.Pasta, "Etiqueta.ini"), {
                "[VOL]", "Columns=2", "CMDIMPRESSORA1=T=L;", "CMDIMPRESSORA2=T=D11;",
                "[VOL_RP]", "CMDIMPRESSORA1=T=E;",
                "[VOL_01]", "Campo1=C=NOME;X=1911A1200500020;", "Campo2=C=VALOR;M=2,2;X=1911A1200300020;", "Texto1=C=VOLUME;X=1911A1200100020;",
                "[VOL_02]", "Campo1=C=NOME;M=C,1,3;X=1911A1200500220;",
                "[PRECO]", "Columns=1", "CMDIMPRESSORA1=T=N;",
                "[PRECO_RP]", "CMDIMPRESSORA1=T=P1;",
                "[PRECO_01]", "Campo1=C=NOME;X=A50,10,0,3,1,1,N,;", "Campo2=C=COD_PRODUTO13;X=B50,60,0,E30,2,4,50,B,;"})
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'ETIQUETA'")
            Environment.SetEnvironmentVariable("WINDIR", sWinDir)
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>Stores a key of the store's [Etiqueta] settings as the settings screen does.</summary>
        Private Shared Sub Configurar(ByVal sChave As String, ByVal sValor As String)
            ProPublicas.Configuracao(Nothing, "Etiqueta", sChave, sValor, ProPublicas.ConfiguracaoEnum.SeteShop, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "W")
        End Sub

        ''' <summary>
        ''' Each row gives NOME, VALOR, COD_PRODUTO and QTD in that order. QTD is how many copies of
        ''' the label the row fills.
        ''' </summary>
        Private Shared Function Etiquetas(ParamArray aLinhas()() As Object) As DataTable
            Dim dt As New DataTable
            For Each sColuna As String In {"NOME", "VALOR", "COD_PRODUTO", "QTD"}
                dt.Columns.Add(sColuna)
            Next
            For Each aLinha As Object() In aLinhas
                dt.Rows.Add(aLinha)
            Next
            Return dt
        End Function

        <Fact>
        Public Sub EtiquetaPplaSaiComComandosCamposDeCadaColunaERodape()
            ' ANA fills column 1 and BRUNO fills column 2. Only the header commands get the Chr(2)
            ' prefix; the VOL_RP footer "E" has none.
            Assert.True(oLay.Ppla_Sem_Barra(Nothing, Etiquetas({"ANA", "12.5", "", "1"}, {"BRUNO", "3", "", "1"}), "VOL", Auxiliares.Auxiliar.TipoConexao.Local))

            ' Column 2 shows only BRUNO's name, cut to "BRU" by M=C,1,3, because VOL_02 has no
            ' value or text field.
            Dim sEtiqueta As String = Chr(2) & "L" & vbCrLf & Chr(2) & "D11" & vbCrLf &
                "1911A1200500020ANA" & vbCrLf & "1911A120030002012,50" & vbCrLf & "1911A1200100020VOLUME" & vbCrLf &
                "1911A1200500220BRU" & vbCrLf & "E" & vbCrLf
            Assert.Equal(sEtiqueta, File.ReadAllText(sSaida))
            ' Debug "S" keeps what was sent, followed by where it went.
            Assert.Equal(sEtiqueta & vbCrLf & vbCrLf & sSaida & Environment.NewLine, File.ReadAllText(Path.Combine(oLoja.Pasta, "ETIQUETA.TXT")))
            ' The writer's temporary file must be gone after a successful send.
            Assert.False(File.Exists(Path.Combine(oLoja.Pasta, "tempPrint.txt")))
        End Sub

        <Fact>
        Public Sub EtiquetaPplbLevaOTextoEntreAspasSemPrefixoNosComandos()
            ' CARLA's QTD 2 fills both columns, so DORA never prints.
            Assert.True(oLay.Pplb_Sem_Barra(Nothing, Etiquetas({"CARLA", "1", "", "2"}, {"DORA", "1", "", "0"}), "VOL", Auxiliares.Auxiliar.TipoConexao.Local))

            ' The row's QTD repeats the label in the next column; QTD 0 gives none.
            Assert.Equal("L" & vbCrLf & "D11" & vbCrLf &
                         "1911A1200500020""CARLA""" & vbCrLf & "1911A1200300020""1,00""" & vbCrLf & "1911A1200100020""VOLUME""" & vbCrLf &
                         "1911A1200500220""CAR""" & vbCrLf & "E" & vbCrLf, File.ReadAllText(sSaida))
        End Sub

        <Fact>
        Public Sub EtiquetaPplaComBarraSoImprimeOCodigoDoTamanhoDoTipo()
            ' COD_PRODUTO13 takes the COD_PRODUTO column and prints it only when it is 13
            ' characters long.
            Assert.True(oLay.Ppla_Com_Barra(Nothing, Etiquetas({"DIPIRONA", "", "7891000000011", "1"}), "PRECO", Auxiliares.Auxiliar.TipoConexao.Local))
            Assert.Equal(Chr(2) & "N" & vbCrLf & "A50,10,0,3,1,1,N,DIPIRONA" & vbCrLf & "B50,60,0,E30,2,4,50,B,7891000000011" & vbCrLf & "P1" & vbCrLf, File.ReadAllText(sSaida))

            ' A code that is not 13 digits long leaves the bar out of the label.
            File.Delete(sSaida)
            ' The output file is deleted first, so this read shows only the second send.
            Assert.True(oLay.Ppla_Com_Barra(Nothing, Etiquetas({"DIPIRONA", "", "123", "1"}), "PRECO", Auxiliares.Auxiliar.TipoConexao.Local))
            Assert.Equal(Chr(2) & "N" & vbCrLf & "A50,10,0,3,1,1,N,DIPIRONA" & vbCrLf & "P1" & vbCrLf, File.ReadAllText(sSaida))
        End Sub

        <Fact>
        Public Sub EtiquetaPplbComBarraLevaOCodigoEntreAspas()
            Assert.True(oLay.Pplb_Com_Barra(Nothing, Etiquetas({"DIPIRONA", "", "7891000000011", "1"}), "PRECO", Auxiliares.Auxiliar.TipoConexao.Local))
            Assert.Equal("N" & vbCrLf & "A50,10,0,3,1,1,N,""DIPIRONA""" & vbCrLf & "B50,60,0,E30,2,4,50,B,""7891000000011""" & vbCrLf & "P1" & vbCrLf, File.ReadAllText(sSaida))
        End Sub

        <Fact>
        Public Sub SemSaidaOuSecaoDaColunaNadaEEnviado()
            ' Three labels need a third column section, which the layout lacks once Columns says 3.
            File.WriteAllText(Path.Combine(oLoja.Pasta, "Etiqueta.ini"), File.ReadAllText(Path.Combine(oLoja.Pasta, "Etiqueta.ini")).Replace("Columns=2", "Columns=3"))
            ' QTD 3 asks for a third column, and VOL_03 is missing, so the writer throws and names
            ' that section.
            Dim oErro As Exception = Assert.ThrowsAny(Of Exception)(Function() oLay.Ppla_Sem_Barra(Nothing, Etiquetas({"ANA", "1", "", "3"}), "VOL", Auxiliares.Auxiliar.TipoConexao.Local))
            Assert.Contains("VOL_03", oErro.Message)
            ' An unknown layout section fails. The message starts with the method's name and a
            ' line break, then names the section.
            oErro = Assert.ThrowsAny(Of Exception)(Function() oLay.Pplb_Sem_Barra(Nothing, Etiquetas({"ANA", "1", "", "1"}), "CAIXA", Auxiliares.Auxiliar.TipoConexao.Local))
            Assert.StartsWith("Pplb_Sem_Barra" & vbCrLf, oErro.Message)
            Assert.Contains("CAIXA", oErro.Message)

            ' Test mode (7shop.ini in the Windows folder) builds the labels and keeps the debug copy only.
            File.WriteAllLines(Path.Combine(oLoja.Pasta, "7shop.ini"), {"[Etiqueta]", "Teste=s"})
            ' With Teste=s the writer still builds the labels and writes the debug copy, but the
            ' output file stays absent.
            Assert.True(oLay.Ppla_Sem_Barra(Nothing, Etiquetas({"ANA", "1", "", "1"}), "VOL", Auxiliares.Auxiliar.TipoConexao.Local))
            Assert.Contains("1911A1200500020ANA", File.ReadAllText(Path.Combine(oLoja.Pasta, "ETIQUETA.TXT")))
            Assert.False(File.Exists(sSaida))

            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'ETIQUETA'")
            ' Once the settings rows are gone, the send fails even though 7shop.ini still sets
            ' test mode. The error names the missing key, and nothing is written.
            oErro = Assert.ThrowsAny(Of Exception)(Function() oLay.Ppla_Sem_Barra(Nothing, Etiquetas({"ANA", "1", "", "1"}), "VOL", Auxiliares.Auxiliar.TipoConexao.Local))
            Assert.Contains("Saida da Impressora", oErro.Message)
            Assert.False(File.Exists(sSaida))
        End Sub

    End Class

End Namespace
