Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Auxiliares.Publicas
Imports Conexao
Imports Tests.P043
Imports Xunit

Namespace P019

    ''' <summary>
    ''' The converter (Cnvsql.exe, screen frmEnviar) as the store runs it: it connects from Dados.cfg,
    ''' reads the legacy DBF tables of the folder typed on the screen and writes them into the SQL
    ''' Server stand-in.
    ''' </summary>
    Public Class CnvSqlTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oBanco As P021Banco.StandIn
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "cnvsql_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly sDbf As String
        Private ReadOnly sAnterior As String = Environment.CurrentDirectory
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        Private ReadOnly oSql As New ADOSeven.GenericSql

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
            ' The runner loads the assemblies from a shadow copy, where Mono looks for the DBF library.
            Dim sCopia As String = Path.Combine(Path.GetDirectoryName(GetType(ADOSeven).Assembly.Location), "libIxrovelDBF.so")
            If Not File.Exists(sCopia) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "libIxrovelDBF.so"), sCopia)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            Assert.True(oBanco.Estruturar())
            sDbf = Path.Combine(sPasta, "dbf")
            Directory.CreateDirectory(sDbf)
            Environment.CurrentDirectory = sPasta
            Dim sDados As String = Path.Combine(sPasta, "Dados.cfg")
            For Each aChave As String() In {({"IP", "127.0.0.1," & oBanco.Porta}), ({"Porta", CStr(oBanco.Porta)}), ({"User", "sa"}), ({"Senha", "senha"}), ({"Banco", P021Banco.StandIn.Loja})}
                objINI.VarIni("IXROVEL", aChave(0), objAUX.Cript(aChave(1), "X"c), sDados, "W")
            Next
            objINI.VarIni("Contrato", "Loja", "0001", sDados, "W")
            objINI.VarIni("PING", "Verifica", "N", Path.Combine(sPasta, "online.ini"), "W")
            Executa("DELETE FROM TB_CURVAS DELETE FROM TB_KIT DELETE FROM TB_TITULO_FINANCEIRO DELETE FROM TB_OCORRENCIA " &
                    "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                    "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = '20240315', QTD_DIAS = 30, DTA_SENHA = GETDATE()")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Environment.CurrentDirectory = sAnterior
            Thread.CurrentThread.CurrentCulture = oCultura
            Try
                Directory.Delete(sPasta, True)
            Catch ex As IOException
            End Try
        End Sub

        Private Sub Executa(ByVal sTexto As String)
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(sTexto, oCn), False, False, True, False))
            End Using
        End Sub

        Private Function Le(ByVal sTexto As String) As DataTable
            Dim dt As New DataTable
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                ' The read answers False when no row comes back.
                oSql.GenericReadSql(dt, New GenericCommand(sTexto, oCn), "T", Nothing, False)
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Opens the screen as Cnvsql.exe starts it, types the DBF folder, ticks the tables at aItens,
        ''' sends (F12) confirming the billing dates, gives aRespostas to the dialogs that follow,
        ''' waits for the run to end and exits (F9). Returns the run's log.
        ''' </summary>
        Private Function Converte(ByVal aItens() As Integer, ByVal ParamArray aRespostas() As Func(Of Form, Boolean)) As String
            Dim sLog As String = Nothing
            Dim lPassos As New List(Of Func(Of Form, Boolean)) From {
                Passos.Em(Of CnvSql.frmEnviar)(Sub(f)
                                                   Passos.Controle(Of TextBox)(f, "CaminhoTextBox").Text = sDbf
                                                   For Each iItem As Integer In aItens
                                                       Passos.Controle(Of CheckedListBox)(f, "chkLstTabelas").SetItemChecked(iItem, True)
                                                   Next
                                                   Passos.Clica(f, "btnEnviar")
                                               End Sub),
                Passos.Responde("Foi Verificado as Data de Faturamento Tanto do DBF Quanto da Base Online?", "Yes")}
            lPassos.AddRange(aRespostas)
            Using oForm As New CnvSql.frmEnviar
                lPassos.Add(Function(oTopo)
                                sLog = If(Passos.Mensagem(oTopo), Passos.Controle(Of RichTextBox)(oForm, "rtError").Text)
                                If Not TypeOf oTopo Is CnvSql.frmEnviar OrElse Not Passos.Controle(Of Button)(oTopo, "btnEnviar").Enabled Then Return False
                                ' The run gives the button back before it writes its closing log entry: wait for its thread too.
                                If CType(GetType(CnvSql.frmEnviar).GetField("thSql", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oTopo), Thread).IsAlive Then Return False
                                Passos.Clica(oTopo, "btnSair")
                                Return True
                            End Function)
                Try
                    Passos.Executar(Sub() oForm.ShowDialog(), lPassos.ToArray)
                Catch ex As Exception
                    Throw New Exception(ex.Message & vbLf & sLog, ex)
                End Try
            End Using
            Return sLog
        End Function

        <Fact>
        Public Sub CurvasDoDbfEntramNaBaseEAsExistentesSaoAtualizadas()
            Executa("INSERT INTO TB_CURVAS (IDE_ABC, FLG_ABC, PER_ABC, COD_LOJA) VALUES ('A', 'V', 1, '0001')")
            Dbf.Grava(Path.Combine(sDbf, "TABABC.dbf"), {"ID_ABC,C,1", "TP_ABC,C,1", "PC_ABC,N,6,2"},
                      {"A", "V", "70.5"}, {"B", "V", "20"}, {"C", "Q", "9.75"})
            Dim sLog As String = Converte({26})
            Assert.False(sLog.Contains("CURVA"), sLog)
            Dim dt = Le("SELECT IDE_ABC, FLG_ABC, PER_ABC FROM TB_CURVAS WHERE COD_LOJA = '0001' ORDER BY IDE_ABC")
            Assert.Equal({"A|V|70,5", "B|V|20", "C|Q|9,75"},
                         dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & CDec(r(2)).ToString("0.##")).ToArray)
            ' The closing log entry names the steps that ran.
            Assert.Equal(1, Le("SELECT DSC_OCORRENCIA FROM TB_OCORRENCIA WHERE DSC_OCORRENCIA LIKE '%Curvas, %'").Rows.Count)
            ' A run that ends leaves no step to resume.
            Dim sUltimo As String = String.Empty
            objINI.VarInis("Conversor", "Ultimo", sUltimo, Path.Combine(sPasta, "cnvsql.ini"), "R")
            Assert.Equal(String.Empty, sUltimo)
        End Sub

        <Fact>
        Public Sub KitsDoDbfEntramNaBasePorKitEProduto()
            Executa("INSERT INTO TB_KIT (COD_KIT, COD_PRODUTO, QTA_PEDIDO, COD_LOJA) VALUES ('900', '100', 1, '0001')")
            ' A line with no product is not a kit line.
            Dbf.Grava(Path.Combine(sDbf, "PRDKIT.dbf"), {"CD_KIT,C,13", "CD_PRD,C,13", "QT_PED,N,8,3"},
                      {"900", "100", "2"}, {"900", "200", "1.5"}, {"901", "", "3"})
            Dim sLog As String = Converte({19})
            Assert.False(sLog.Contains("KIT"), sLog)
            Dim dt = Le("SELECT COD_KIT, COD_PRODUTO, QTA_PEDIDO FROM TB_KIT WHERE COD_LOJA = '0001' ORDER BY COD_KIT, COD_PRODUTO")
            Assert.Equal({"900|100|2", "900|200|1,5"},
                         dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & CDec(r(2)).ToString("0.###")).ToArray)
        End Sub

        <Fact>
        Public Sub RetomadaPulaAsTabelasAnterioresAEtapaInterrompida()
            ' The last run stopped in the curves step (marker 28); the kits (marker 21) come before it.
            objINI.VarInis("Conversor", "Ultimo", "28", Path.Combine(sPasta, "cnvsql.ini"), "W")
            Dbf.Grava(Path.Combine(sDbf, "PRDKIT.dbf"), {"CD_KIT,C,13", "CD_PRD,C,13", "QT_PED,N,8,3"}, {"900", "100", "2"})
            Dbf.Grava(Path.Combine(sDbf, "TABABC.dbf"), {"ID_ABC,C,1", "TP_ABC,C,1", "PC_ABC,N,6,2"}, {"A", "V", "70.5"})
            Converte({19, 26}, Passos.Responde("Na Ultima Execução do CNVSQL Não Foi concluida o Processo." & vbCrLf & "Deseja Continuar de Onde Parou?", "Yes"))
            Assert.Equal(0, Le("SELECT COD_KIT FROM TB_KIT").Rows.Count)
            Assert.Equal(1, Le("SELECT IDE_ABC FROM TB_CURVAS").Rows.Count)
            ' Cancel leaves the marker and converts nothing.
            objINI.VarInis("Conversor", "Ultimo", "28", Path.Combine(sPasta, "cnvsql.ini"), "W")
            Executa("DELETE FROM TB_CURVAS")
            Converte({26}, Passos.Responde("Na Ultima Execução do CNVSQL Não Foi concluida o Processo." & vbCrLf & "Deseja Continuar de Onde Parou?", "Cancel"))
            Assert.Equal(0, Le("SELECT IDE_ABC FROM TB_CURVAS").Rows.Count)
            Dim sUltimo As String = String.Empty
            objINI.VarInis("Conversor", "Ultimo", sUltimo, Path.Combine(sPasta, "cnvsql.ini"), "R")
            Assert.Equal("28", sUltimo)
        End Sub

        <Fact>
        Public Sub TituloDeSaldoLevaValoresEmFormatoBrasileiroETextoComAspas()
            ' Amounts come from the DBF in the Brazilian form; a missing due date takes the generation date.
            Dim sSql As String = CnvSql.CommandCnvsql.Inserir_Saldo("123", "20240310 00:00:00", "", DBNull.Value, "12,5", "C'01", "01", "0", DBNull.Value,
                                                                    "1,25", DBNull.Value, "D'AGUA", "S", "123", "S", DBNull.Value, "0001", "C", "2")
            Executa(sSql)
            Dim r As DataRow = Le("SELECT VLR_TITULO, VLR_ACRESCIMO, VLR_ENCARGOS, COD_RELACIONADO, DSC_OBSERVACAO, DTA_VENCIMENTO, NRO_PARCELA_ATUAL FROM TB_TITULO_FINANCEIRO").Rows(0)
            Assert.Equal({12.5D, 1.25D, 0D}, {CDec(r(0)), CDec(r(1)), CDec(r(2))})
            Assert.Equal({"C'01", "D'AGUA"}, {CStr(r(3)), CStr(r(4))})
            Assert.Equal(New Date(2024, 3, 10), CDate(r(5)))
            Assert.Equal(2, CInt(r(6)))
            ' The same open title ("S") of the customer, date and amount is not written twice.
            Executa(sSql)
            Assert.Equal(1, Le("SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO").Rows.Count)
            ' An amount with a thousands mark can't be read, and no command comes out.
            Assert.Equal(String.Empty, CnvSql.CommandCnvsql.Inserir_Saldo("124", "20240310 00:00:00", "", DBNull.Value, "1.234,56", "C01", "01", "0", DBNull.Value,
                                                                          DBNull.Value, DBNull.Value, "X", "A", "124", "S", DBNull.Value, "0001", "C", DBNull.Value))
        End Sub

    End Class

End Namespace
