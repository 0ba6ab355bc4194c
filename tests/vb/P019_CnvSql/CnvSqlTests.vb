' Drives the converter's frmEnviar screen end to end with xUnit, then checks the rows it leaves in
' the database that the class fixture provides. The constructor builds a temporary folder for each
' test with a dbf subfolder and an encoded Dados.cfg, switches the working directory and the
' culture, and clears the shared tables. Each test writes its DBF files with Dbf.Grava and may set
' the screen's date fields. It then calls Converte, which scripts the screen through Passos, and
' reads the results back with Le as pipe-joined strings. The last few tests call the converter's
' SQL builders directly through Executa, without the screen.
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

        ''' <summary>
        ''' The fixture is one object shared by every test in the class, so rows persist between
        ''' tests; that is why each test deletes what it later counts.
        ''' </summary>
        Private ReadOnly oBanco As P021Banco.StandIn
        ''' <summary>
        ''' xUnit builds a new class instance for each test, so each test gets its own folder; the
        ''' "N" format gives 32 hex digits with no hyphens, which keeps the name plain.
        ''' </summary>
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "cnvsql_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly sDbf As String
        ''' <summary>
        ''' Field initializers run before the body of Sub New, so this and the culture below hold
        ''' the values from before the constructor changed them, and Dispose puts them back.
        ''' </summary>
        Private ReadOnly sAnterior As String = Environment.CurrentDirectory
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        ''' <summary>
        ''' Shared by Executa and Le, which open a fresh connection on each call and dispose it at
        ''' the end.
        ''' </summary>
        Private ReadOnly oSql As New ADOSeven.GenericSql
        ''' <summary>The date typed on the screen, from which titles and customers are converted.</summary>
        Private sDataConversao As String = String.Empty
        ''' <summary>The sales range typed on the screen (Venda de and até).</summary>
        Private sVendas As String = String.Empty
        ''' <summary>The purchases range typed on the screen (Compra de and até).</summary>
        Private sCompras As String = String.Empty

        ''' <summary>
        ''' The steps run in order: the native library is made available, the culture is set, the
        ''' schema is built, then the folders, configuration files and table cleanup follow.
        ''' Estruturar must succeed before any SQL below runs.
        ''' </summary>
        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
            ' The runner loads the assemblies from a shadow copy, where Mono looks for the DBF library.
            Dim sCopia As String = Path.Combine(Path.GetDirectoryName(GetType(ADOSeven).Assembly.Location), "libIxrovelDBF.so")
            ' The library is copied next to the loaded ADOSeven assembly only when it is missing
            ' there, because File.Copy without overwrite throws when the target already exists.
            If Not File.Exists(sCopia) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "libIxrovelDBF.so"), sCopia)
            ' pt-BR gives the decimal comma and dd/MM dates, so expected strings such as "70,5"
            ' and "30/06/2025" depend on this line.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            Assert.True(oBanco.Estruturar())
            sDbf = Path.Combine(sPasta, "dbf")
            Directory.CreateDirectory(sDbf)
            ' The converter is run from this folder, so the tests place cnvsql.ini and the store's
            ' daily files in sPasta and the DBF tables in the dbf subfolder.
            Environment.CurrentDirectory = sPasta
            Dim sDados As String = Path.Combine(sPasta, "Dados.cfg")
            ' IP carries host and port joined by a comma, the host,port form the SQL Server client
            ' accepts; the port is also written on its own. Each value goes through objAUX.Cript
            ' with "X"c before it is stored.
            For Each aChave As String() In {({"IP", "127.0.0.1," & oBanco.Porta}), ({"Porta", CStr(oBanco.Porta)}), ({"User", "sa"}), ({"Senha", "senha"}), ({"Banco", P021Banco.StandIn.Loja})}
                objINI.VarIni("IXROVEL", aChave(0), objAUX.Cript(aChave(1), "X"c), sDados, "W")
            Next
            ' Store 0001 here matches the COD_LOJA that every query below filters on and the store
            ' the constructor inserts next.
            objINI.VarIni("Contrato", "Loja", "0001", sDados, "W")
            objINI.VarIni("PING", "Verifica", "N", Path.Combine(sPasta, "online.ini"), "W")
            ' This one batch empties the tables that tests count whole and adds store 0001 only if
            ' it is absent, so a repeated construction never duplicates it. The UPDATE has no
            ' WHERE and sets every store's billing date to 15/03/2024, which the titles test
            ' relies on.
            Executa("DELETE FROM TB_CURVAS DELETE FROM TB_KIT DELETE FROM TB_TITULO_FINANCEIRO DELETE FROM TB_OCORRENCIA " &
                    "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                    "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = '20240315', QTD_DIAS = 30, DTA_SENHA = GETDATE()")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The working directory and culture are per process and per thread, so leaving them
            ' changed would affect the tests that run after this one.
            Environment.CurrentDirectory = sAnterior
            Thread.CurrentThread.CurrentCulture = oCultura
            Try
                ' The recursive delete throws IOException if a file in the folder is still open.
                ' Only that exception is swallowed, so the test's own result stands and other
                ' exceptions still surface.
                Directory.Delete(sPasta, True)
            Catch ex As IOException
            End Try
        End Sub

        ''' <summary>
        ''' Each call opens its own connection and asserts that the non-query reports success, so a
        ''' bad setup statement fails the test at once.
        ''' </summary>
        Private Sub Executa(ByVal sTexto As String)
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(sTexto, oCn), False, False, True, False))
            End Using
        End Sub

        ''' <summary>
        ''' The read's result is not asserted, so a query that matches nothing comes back as a table
        ''' with zero rows rather than failing here.
        ''' </summary>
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
            ' The closing step updates this variable on every poll. If the run fails, the catch
            ' below reports the latest text the screen showed.
            Dim sLog As String = Nothing
            ' The first step fills the screen and clicks btnEnviar. The second answers the
            ' billing-date confirmation with Yes. The caller's answers follow, and the closing
            ' step added below ends the list.
            Dim lPassos As New List(Of Func(Of Form, Boolean)) From {
                Passos.Em(Of CnvSql.frmEnviar)(Sub(f)
                                                   Passos.Controle(Of TextBox)(f, "CaminhoTextBox").Text = sDbf
                                                   ' These fields hold String.Empty unless a test set
                                                   ' them first, so most runs leave the date masks
                                                   ' blank.
                                                   Passos.Controle(Of MaskedTextBox)(f, "DataMaskedTextBox").Text = sDataConversao
                                                   Passos.Controle(Of MaskedTextBox)(f, "VendadeMaskedTextBox").Text = sVendas
                                                   ' The same value goes into both the "from" and "to"
                                                   ' boxes, so a typed sales or purchases range always
                                                   ' covers exactly one day.
                                                   Passos.Controle(Of MaskedTextBox)(f, "VendaAteMaskedTextBox").Text = sVendas
                                                   Passos.Controle(Of MaskedTextBox)(f, "CompradeMaskedTextBox").Text = sCompras
                                                   Passos.Controle(Of MaskedTextBox)(f, "CompraateMaskedTextBox").Text = sCompras
                                                   ' Indices are positions in chkLstTabelas; an index
                                                   ' beyond the list's items makes SetItemChecked
                                                   ' throw.
                                                   For Each iItem As Integer In aItens
                                                       Passos.Controle(Of CheckedListBox)(f, "chkLstTabelas").SetItemChecked(iItem, True)
                                                   Next
                                                   Passos.Clica(f, "btnEnviar")
                                               End Sub),
                Passos.Responde("Foi Verificado as Data de Faturamento Tanto do DBF Quanto da Base Online?", "Yes")}
            ' Steps are given to Passos.Executar in list order, so extra answers such as the
            ' resume prompt must come after the billing confirmation.
            lPassos.AddRange(aRespostas)
            Using oForm As New CnvSql.frmEnviar
                ' oTopo is the window on top at each poll. Returning False keeps polling;
                ' returning True ends the script once btnSair has been clicked.
                lPassos.Add(Function(oTopo)
                                ' The two-argument If returns the message text when
                                ' Passos.Mensagem finds one on oTopo. Otherwise it falls back to
                                ' the rtError log box, so sLog shows a dialog while one is open
                                ' and the log at other times.
                                sLog = If(Passos.Mensagem(oTopo), Passos.Controle(Of RichTextBox)(oForm, "rtError").Text)
                                ' The run counts as finished only when the screen itself is back
                                ' on top and btnEnviar is enabled again.
                                If Not TypeOf oTopo Is CnvSql.frmEnviar OrElse Not Passos.Controle(Of Button)(oTopo, "btnEnviar").Enabled Then Return False
                                ' The run gives the button back before it writes its closing log entry: wait for its thread too.
                                If CType(GetType(CnvSql.frmEnviar).GetField("thSql", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oTopo), Thread).IsAlive Then Return False
                                ' Clicking btnSair closes the dialog, so ShowDialog returns and
                                ' Passos.Executar can finish.
                                Passos.Clica(oTopo, "btnSair")
                                Return True
                            End Function)
                Try
                    Passos.Executar(Sub() oForm.ShowDialog(), lPassos.ToArray)
                Catch ex As Exception
                    ' The original exception is kept as the inner one, and its message gets the
                    ' last captured log appended so a failure shows what the converter wrote.
                    Throw New Exception(ex.Message & vbLf & sLog, ex)
                End Try
            End Using
            ' This is the text from the last poll, the one that saw the finished screen and
            ' clicked btnSair.
            Return sLog
        End Function

        <Fact>
        Public Sub CurvasDoDbfEntramNaBaseEAsExistentesSaoAtualizadas()
            ' Row A already exists with 1 percent, so the expected 70,5 proves that the run
            ' updates it and does not add a second A.
            Executa("INSERT INTO TB_CURVAS (IDE_ABC, FLG_ABC, PER_ABC, COD_LOJA) VALUES ('A', 'V', 1, '0001')")
            ' Field specs are "name,type,length[,decimals]", and numbers are written with a
            ' decimal point, as dBASE stores them.
            Dbf.Grava(Path.Combine(sDbf, "TABABC.dbf"), {"ID_ABC,C,1", "TP_ABC,C,1", "PC_ABC,N,6,2"},
                      {"A", "V", "70.5"}, {"B", "V", "20"}, {"C", "Q", "9.75"})
            ' Only item 26 is ticked, so the result depends on that one item's run.
            Dim sLog As String = Converte({26})
            ' The log names the table of a step that failed, so a mention of CURVA means the
            ' curves step went wrong; the log is the assertion's message.
            Assert.False(sLog.Contains("CURVA"), sLog)
            Dim dt = Le("SELECT IDE_ABC, FLG_ABC, PER_ABC FROM TB_CURVAS WHERE COD_LOJA = '0001' ORDER BY IDE_ABC")
            ' "0.##" drops trailing zeros under pt-BR: 70.50 gives "70,5", 20.00 gives "20" and
            ' 9.75 gives "9,75".
            Assert.Equal({"A|V|70,5", "B|V|20", "C|Q|9,75"},
                         dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & CDec(r(2)).ToString("0.##")).ToArray)
            ' The closing log entry names the steps that ran.
            Assert.Equal(1, Le("SELECT DSC_OCORRENCIA FROM TB_OCORRENCIA WHERE DSC_OCORRENCIA LIKE '%Curvas, %'").Rows.Count)
            ' A run that ends leaves no step to resume.
            Dim sUltimo As String = String.Empty
            ' VarInis in "R" mode reads the key into sUltimo; an empty result means the run
            ' cleared its resume marker.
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
            ' "0.###" keeps up to three decimals: 1.500 gives "1,5" and 2.000 gives "2".
            Assert.Equal({"900|100|2", "900|200|1,5"},
                         dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & CDec(r(2)).ToString("0.###")).ToArray)
        End Sub

        <Fact>
        Public Sub RetomadaPulaAsTabelasAnterioresAEtapaInterrompida()
            ' The last run stopped in the curves step (marker 28); the kits (marker 21) come before it.
            objINI.VarInis("Conversor", "Ultimo", "28", Path.Combine(sPasta, "cnvsql.ini"), "W")
            ' Both files are written so that a skipped step shows as a missing row and not as a
            ' missing file.
            Dbf.Grava(Path.Combine(sDbf, "PRDKIT.dbf"), {"CD_KIT,C,13", "CD_PRD,C,13", "QT_PED,N,8,3"}, {"900", "100", "2"})
            Dbf.Grava(Path.Combine(sDbf, "TABABC.dbf"), {"ID_ABC,C,1", "TP_ABC,C,1", "PC_ABC,N,6,2"}, {"A", "V", "70.5"})
            ' Both items are ticked and the resume prompt is answered Yes. The kits, which come
            ' before marker 28, must then stay at zero rows while the curves go in.
            Converte({19, 26}, Passos.Responde("Na Ultima Execução do CNVSQL Não Foi concluida o Processo." & vbCrLf & "Deseja Continuar de Onde Parou?", "Yes"))
            Assert.Equal(0, Le("SELECT COD_KIT FROM TB_KIT").Rows.Count)
            Assert.Equal(1, Le("SELECT IDE_ABC FROM TB_CURVAS").Rows.Count)
            ' Cancel leaves the marker and converts nothing.
            objINI.VarInis("Conversor", "Ultimo", "28", Path.Combine(sPasta, "cnvsql.ini"), "W")
            ' The curves table is emptied so that any conversion after Cancel would show as a row.
            Executa("DELETE FROM TB_CURVAS")
            Converte({26}, Passos.Responde("Na Ultima Execução do CNVSQL Não Foi concluida o Processo." & vbCrLf & "Deseja Continuar de Onde Parou?", "Cancel"))
            Assert.Equal(0, Le("SELECT IDE_ABC FROM TB_CURVAS").Rows.Count)
            Dim sUltimo As String = String.Empty
            objINI.VarInis("Conversor", "Ultimo", sUltimo, Path.Combine(sPasta, "cnvsql.ini"), "R")
            ' After Cancel the marker still reads "28", so the next run can still offer to resume.
            Assert.Equal("28", sUltimo)
        End Sub

        <Fact>
        Public Sub RetomadaDeEtapaDesmarcadaSegueNaProximaEtapaMarcada()
            ' The last run stopped in the curves step (marker 28), whose box is now unchecked; the
            ' psychotropics (marker 39) come after it and are checked.
            objINI.VarInis("Conversor", "Ultimo", "28", Path.Combine(sPasta, "cnvsql.ini"), "W")
            ' Product 900100 is reset to FLAG_CONTROLE 'N' first, so an 'S' afterwards can only
            ' come from this run.
            Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '900100' " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, FLAG_CONTROLE) VALUES ('900100', '0001', 'N')")
            Dbf.Grava(Path.Combine(sDbf, "PRDPSI.dbf"), {"CD_PRD,C,13", "ST_REG,C,1"}, {"900100", "A"})
            ' Only item 37 is ticked while the marker points at the unticked curves step. The 'S'
            ' asserted next shows the run moved on to the next ticked step instead of stopping.
            Converte({37}, Passos.Responde("Na Ultima Execução do CNVSQL Não Foi concluida o Processo." & vbCrLf & "Deseja Continuar de Onde Parou?", "Yes"))
            Assert.Equal("S", Le("SELECT FLAG_CONTROLE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '900100'").Rows(0)(0))
        End Sub

        <Fact>
        Public Sub PsicotropicosDoDbfMarcamOProdutoComoControladoNaLoja()
            ' Two products start uncontrolled, but only 900100 is listed in PRDPSI.dbf.
            Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN ('900100', '900200') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, FLAG_CONTROLE) VALUES ('900100', '0001', 'N') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, FLAG_CONTROLE) VALUES ('900200', '0001', 'N')")
            Dbf.Grava(Path.Combine(sDbf, "PRDPSI.dbf"), {"CD_PRD,C,13", "ST_REG,C,1"}, {"900100", "A"})
            Dim sLog As String = Converte({37})
            Assert.False(sLog.Contains("PSICOTROPICO"), sLog)
            Dim dt = Le("SELECT COD_PRODUTO, FLAG_CONTROLE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN ('900100', '900200') ORDER BY COD_PRODUTO")
            ' 900200 stays 'N', so the run marks only the products in the file and does not
            ' rewrite the rest.
            Assert.Equal({"900100|S", "900200|N"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1)).ToArray)
        End Sub

        <Fact>
        Public Sub UsuariosDoDbfEntramComAComissaoDoArquivo()
            ' Access rows for U1 and U2 are removed before the users themselves.
            Executa("DELETE FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA IN ('U1', 'U2') DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA IN ('U1', 'U2')")
            ' The commission is written with a decimal point, as dBASE keeps it.
            ' U1 is granted the first module of group 300 in the first flag string alone: it takes its group with it.
            Dbf.Grava(Path.Combine(sDbf, "dbUser.dbf"), {"CD_USER,C,5", "DS_FANTA,C,30", "CD_SENHA,C,10", "PC_CMS,N,5,2", "ST_REG,C,1", "TP_FUN,C,1", "CD_AUTORI,C,149"},
                      {"U1", "ANA", "1", "12.50", "A", "N", "S" & New String("N"c, 148)}, {"U2", "BIA", "2", "2.5", "A", "N", ""})
            Dim sLog As String = Converte({41})
            Assert.False(sLog.ToUpper.Contains("DBUSER"), sLog)
            ' 12.50 and 2.5 in the file must come out as 12,5 and 2,5, so the commission is read
            ' as a decimal number and not as text.
            Assert.Equal({"U1|12,5", "U2|2,5"}, Le("SELECT COD_USUARIO_SISTEMA, PC_CMS FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA IN ('U1', 'U2') ORDER BY COD_USUARIO_SISTEMA").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & CDec(r(1)).ToString("0.##")).ToArray)
            ' Only U1 has access rows, 300 and 320, ordered by module.
            Assert.Equal({"U1|300", "U1|320"}, Le("SELECT COD_USUARIO_SISTEMA, ID_MODULO FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA IN ('U1', 'U2') ORDER BY ID_MODULO").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & r(1)).ToArray)
        End Sub

        <Fact>
        Public Sub LotesDoDbfEntramComAProximaMovimentacaoEOsExistentesSaoAtualizados()
            ' Lot L1 already exists with quantity 1 and movement number 41, the highest number in
            ' the emptied table.
            Executa("DELETE FROM TB_LOTE " &
                    "INSERT INTO TB_LOTE (NRO_LOTE, COD_PRODUTO, COD_LOJA, STATUS_LOTE, QTA_LOTE, NRO_MOVIMENTACAO) VALUES ('L1', '100', '0001', 'A', 1, '41')")
            ' prdvenc is one of the daily files, read from the program's folder; only active lots are sent.
            Dbf.Grava(Path.Combine(sPasta, "PRDVENC.dbf"), {"CD_PRD,C,13", "CD_AMD,C,8", "QT_EST,N,6", "NR_LOTE,C,20", "ST_REG,C,1", "DT_FAB,C,8"},
                      {"100", "20250630", "5", "L1", "A", "20240101"}, {"400", "20251399", "1", "L4", "A", ""},
                      {"200", "20251231", "3", "L2", "A", ""}, {"300", "20251231", "2", "L3", "I", ""})
            ' A lot whose date the database refuses is logged, and the ones after it still go in.
            Dim sLog As String = Converte({44})
            ' The log names the lot and product of the refused row, and the L2 row asserted next
            ' shows that processing went on after it.
            Assert.Contains("Lote = L4 e Produto = 400", sLog)
            Dim dt = Le("SELECT NRO_LOTE, COD_PRODUTO, QTA_LOTE, NRO_MOVIMENTACAO, DTA_VENCIMENTO, DTA_FABRICACAO FROM TB_LOTE WHERE COD_LOJA = '0001' ORDER BY NRO_LOTE")
            ' L1 keeps 41 and takes quantity 5 and both dates. New L2 gets 42, one past the
            ' highest existing 41. Its empty DT_FAB leaves DBNull, which is shown as "".
            Assert.Equal({"L1|100|5|41|30/06/2025|01/01/2024", "L2|200|3|42|31/12/2025|"},
                         dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & CDec(r(2)).ToString("0.###") & "|" & r(3) & "|" &
                                                             CDate(r(4)).ToString("dd/MM/yyyy") & "|" & If(IsDBNull(r(5)), "", CDate(r(5)).ToString("dd/MM/yyyy"))).ToArray)
        End Sub

        <Fact>
        Public Sub FabricantesEProdutosDoFornecedorEntramNaBaseEOsExistentesSaoAtualizados()
            ' F01 exists under an old name, and product 100 is already linked to F02 with status
            ' 'I'.
            Executa("DELETE FROM TB_PRODUTO_FORNECEDOR DELETE FROM TB_FABRICANTE WHERE COD_FABRICANTE IN ('F01', 'F02') " &
                    "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA) VALUES ('F01', 'VELHO') " &
                    "INSERT INTO TB_PRODUTO_FORNECEDOR (COD_PRODUTO, COD_FABRICANTE, COD_LOJA, STATUS_PROFAB) VALUES ('100', 'F02', '0001', 'I')")
            Dbf.Grava(Path.Combine(sDbf, "FORBAS.dbf"), {"CD_FOR,C,7", "DS_FANTA,C,30", "TP_FOR,C,1", "NR_FONE,C,15", "ST_REG,C,1"},
                      {"F01", "EMS", "F", "01133334444", "A"}, {"F02", "MEDLEY", "F", "", "A"})
            ' PRDFOR links product 100 to both suppliers, both active.
            Dbf.Grava(Path.Combine(sDbf, "PRDFOR.dbf"), {"CD_FOR,C,7", "CD_PRD,C,13", "ST_REG,C,1"}, {"F01", "100", "A"}, {"F02", "100", "A"})
            Dim sLog As String = Converte({15})
            Assert.False(sLog.Contains("FABRICANTE") OrElse sLog.Contains("FORNECEDOR"), sLog)
            Dim dt = Le("SELECT COD_FABRICANTE, DSC_FANTASIA, DDD_TELEFONE, NRO_TELEFONE FROM TB_FABRICANTE WHERE COD_FABRICANTE IN ('F01', 'F02') ORDER BY COD_FABRICANTE")
            ' 01133334444 splits into DDD "011" and number "33334444", the first three and last
            ' eight of its eleven digits. MEDLEY's empty phone leaves both columns empty, and
            ' ToString turns DBNull into "".
            Assert.Equal({"F01|EMS|011|33334444", "F02|MEDLEY||"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & r(2).ToString & "|" & r(3).ToString).ToArray)
            dt = Le("SELECT COD_FABRICANTE, STATUS_PROFAB FROM TB_PRODUTO_FORNECEDOR WHERE COD_PRODUTO = '100' AND COD_LOJA = '0001' ORDER BY COD_FABRICANTE")
            ' F01's link is new, and F02's existing link moves from 'I' to 'A' with no duplicate
            ' row.
            Assert.Equal({"F01|A", "F02|A"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1)).ToArray)
        End Sub

        <Fact>
        Public Sub LinhasDoTabdivEntramNaBaseEAsExistentesSaoAtualizadas()
            ' U1 is deleted and queried too, so the check can show that the unit row from
            ' tabdiv.dbf never becomes a product line.
            Executa("DELETE FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO IN ('L1', 'L2', 'U1') " &
                    "INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('L1', 'VELHA')")
            ' tabdiv.dbf holds other tables too (here a unit), under another field name.
            Dbf.Grava(Path.Combine(sDbf, "TABDIV.dbf"), {"CD_TAB,C,10", "TP_TAB,C,5", "DS_TAB,C,30", "CD_AUX1,C,10", "CD_AUX2,C,10"},
                      {"cd_linpr", "L1", "GENERICOS", "12.5", "S"}, {"cd_linpr", "L2", "PERFUMARIA", "", "N"}, {"cd_unva", "U1", "CAIXA", "", ""})
            Dim sLog As String = Converte({11})
            Assert.False(sLog.Contains("LINHA"), sLog)
            Dim dt = Le("SELECT COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO, PER_DESCONTO, FLAG_DESCONTO FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO IN ('L1', 'L2', 'U1') ORDER BY COD_LINHA_PRODUTO")
            Assert.Equal({"L1|GENERICOS|12,5|S", "L2|PERFUMARIA|0|N"},
                         dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & CDec(r(2)).ToString("0.##") & "|" & r(3)).ToArray)
        End Sub

        <Fact>
        Public Sub TitulosDoDbfEntramNoFinanceiroEOJaGravadoSoMudaDeStatus()
            ' T1 already exists with status 'X' and value 99, so the expected row can show that
            ' only its status changes.
            Executa("INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, COD_RELACIONADO, COD_LOJA, DTA_TITULO_FINANCEIRO, NRO_PARCELA_ATUAL, STS_TITULO_FINANCEIRO, VLR_TITULO) " &
                    "VALUES ('T1', 'C01', '0001', '20240301', 1, 'X', 99)")
            ' A title due by the billing date (15/03/2024) and not yet paid is entered as paid in full.
            ' Titles issued before the typed date stay out, as does a record with no title number.
            sDataConversao = "01/02/2024"
            ' T2 is due on 01/03/2024, on or before the billing date of 15/03/2024 set in the
            ' constructor, and has no payment. It should therefore enter with status 'Q' and a
            ' payment of 50, its full value. T1 is due on 01/04/2024, after that date.
            Dbf.Grava(Path.Combine(sDbf, "TABCTA.dbf"), {"NR_TIT,C,10", "CD_CLI,C,7", "DT_EMIS,C,8", "DT_VENC,C,8", "TP_SERV,C,2", "TP_PGT,C,1", "VL_NMTIT,N,10,2", "VL_PGT,N,10,2", "NR_PARATU,N,2"},
                      {"T1", "C01", "20240301", "20240401", "CR", "", "100.50", "", "1"}, {"T2", "C02", "20240201", "20240301", "CR", "", "50", "", "1"},
                      {"", "C03", "20240201", "20240301", "CR", "", "10", "", "1"}, {"T0", "C04", "20240131", "20240301", "CR", "", "10", "", "1"})
            Dim sLog As String = Converte({14})
            Assert.False(sLog.Contains("FINANCEIRO"), sLog)
            Dim dt = Le("SELECT NRO_TITULO_FINANCEIRO, COD_RELACIONADO, STS_TITULO_FINANCEIRO, VLR_TITULO, VLR_PAGAMENTO, FLG_SERVICO FROM TB_TITULO_FINANCEIRO ORDER BY NRO_TITULO_FINANCEIRO")
            ' T1 keeps its 99 and its null payment but moves to status 'A'. The blank-numbered
            ' record and T0 do not appear at all.
            Assert.Equal({"T1|C01|A|99|", "T2|C02|Q|50|50"},
                         dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & r(2) & "|" & CDec(r(3)).ToString("0.##") & "|" & If(IsDBNull(r(4)), "", CDec(r(4)).ToString("0.##"))).ToArray)
        End Sub

        <Fact>
        Public Sub VendasDoDiaEntramComItensPagamentoENota()
            ' Every sales table is emptied, because the assertions below read
            ' TB_ITENS_MOVIMENTACAO and TB_PAGAMENTOS without filters.
            Executa("DELETE FROM TB_VENDAS DELETE FROM TB_ITENS_MOVIMENTACAO DELETE FROM TB_PAGAMENTOS DELETE FROM TB_NOTA DELETE FROM TB_DADOS_VENDAS")
            ' A past day (10/03/2024, the 70th of the year) is read from the store's daily archives in
            ' the program's folder; products and invoices from the DBF folder.
            sVendas = "10/03/2024"
            ' The register file holds sales 123, 124 and 125 plus a supply entry with no document.
            ' Sale 125 has both an 'E' entry and a 'D' entry, and the 'D' entry's history is cut
            ' to the field's 10 characters.
            Dbf.Grava(Path.Combine(sPasta, "CXME0001.070"), {"CD_USER,C,20", "NR_DOC,C,20", "ST_REG,C,1", "TP_MVCX,C,1", "TP_OPCX,C,2", "VL_MVCX,N,15,2", "DS_HIST,C,10", "HR_STAMP,C,6"},
                      {"CX1", "123", "A", "E", "DN", "20", "VENDA", ""}, {"CX1", "", "A", "E", "DN", "50", "SUPRIMENTO", ""},
                      {"CX1", "124", "A", "E", "DN", "10", "VENDA", ""}, {"CX1", "125", "A", "E", "DN", "10", "VENDA", ""}, {"CX1", "125", "A", "D", "DN", "10", "Cancelamen", ""})
            ' NR_VDA is right-aligned in its 7-character field ("    123"), and the expected
            ' results show the stored sale numbers without the padding.
            Dbf.Grava(Path.Combine(sPasta, "VDAE0001.070"), {"NR_VDA,C,7", "DT_EMIS,D,8", "HR_MOV,C,8", "CD_USER2,C,20", "ST_REG,C,1", "TP_PGT,C,2", "VL_DSCCX,N,10", "PC_DSCF,N,6", "CD_MAQ,N,3", "NR_CGCPF,C,14", "ID_ACUCLI,C,1"},
                      {"    123", "20240310", "10:15:00", "CX1", "Q", "DN", "0", "0", "1", "", "1"}, {"    124", "20240310", "10:20:00", "CX1", "Q", "DN", "0", "0", "1", "", "1"},
                      {"    125", "20240310", "10:30:00", "CX1", "Q", "DN", "0", "0", "1", "", "1"})
            ' Sale 124's item can't be read: that sale is logged and left out, the others still go in.
            Dbf.Grava(Path.Combine(sPasta, "VDRE0001.070"), {"NR_VDA,C,7", "CD_PRD,C,13", "ID_SEQFIS,N,3", "CD_USER,C,20", "ST_REG,C,1", "VL_VDA,N,10,2", "VL_LIQ,N,10,2", "QT_ATEN,N,8,3"},
                      {"    123", "100", "1", "V1", "Q", "10", "10", "2"}, {"    124", "100", "X", "V1", "Q", "10", "10", "1"}, {"    125", "100", "1", "V1", "Q", "10", "10", "1"})
            Dbf.Grava(Path.Combine(sPasta, "PRDESTD.070"), {"CD_PRD,C,13", "QT_EST,N,8", "QT_PEND,N,8"}, {"          100", "5", "0"})
            Dbf.Grava(Path.Combine(sDbf, "PRDBAS.dbf"), {"ST_REG,C,1", "CD_PRD,C,13", "DS_PRD,C,30", "PC_MARK,N,6", "CD_CLASFIS,C,5"}, {"A", "          100", "DIPIRONA", "0", "01"})
            ' The product's fiscal class in tabdiv.dbf gives the item its PIS and COFINS codes and CFOP.
            Dbf.Grava(Path.Combine(sDbf, "TABDIV.dbf"), {"CD_TAB,C,10", "TP_TAB,C,5", "DS_TAB,C,30", "CD_AUX1,C,10", "CD_AUX2,C,20"}, {"cd_clasfis", "01", "MEDICAMENTO", "5102/5405", "S;01;02"})
            ' Only sale 123 has an invoice, number 555.
            Dbf.Grava(Path.Combine(sDbf, "DB_NOTAS.dbf"), {"NR_VDA,C,7", "DT_EMIS,D,8", "NR_NOTA,C,9", "QT_ITENS,N,3", "QT_PRD,N,8", "VL_BRT,N,10", "VL_DSC,N,10", "VL_LIQ,N,10", "VL_DESP,N,10",
                                                       "VL_FRET,N,10", "VL_SEGU,N,10", "VL_PARC,N,10", "QT_PARC,N,3", "NR_PERIO,N,3"},
                      {"    123", "20240310", "555", "1", "2", "20", "0", "20", "0", "0", "0", "0", "0", "0"})
            Dim sLog As String = Converte({48})
            Assert.Contains("Venda = 124", sLog)
            ' Sale 125 was cancelled later the same day: the cancellation takes the sale's date and marks it.
            Assert.Equal({"123|Q|10/03/2024 10:15|CX1", "125|C|10/03/2024 10:30|CX1"}, Le("SELECT NRO_VENDA, STS_VENDA, DTA_HRA_VENDA, COD_CAIXA FROM TB_VENDAS WHERE COD_LOJA = '0001' ORDER BY NRO_VENDA").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & r(1) & "|" & CDate(r(2)).ToString("dd/MM/yyyy HH:mm") & "|" & r(3)).ToArray)
            ' Item quantities come from QT_ATEN, 2 and 1, and 125's item follows its sale into
            ' status 'C'.
            Assert.Equal({"123|100|2|V1|Q|01|02|5102", "125|100|1|V1|C|01|02|5102"}, Le("SELECT NRO_MOVIMENTACAO, COD_PRODUTO, QTD_PEDIDO, COD_VENDEDOR, STS_ITEM_MOVIMENTACAO, COD_PIS, COD_COFINS, NRO_CFOP FROM TB_ITENS_MOVIMENTACAO ORDER BY NRO_MOVIMENTACAO").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & r(1) & "|" & CDec(r(2)).ToString("0.###") & "|" & r(3) & "|" & r(4) & "|" & r(5) & "|" & r(6) & "|" & r(7)).ToArray)
            ' Each converted sale gets one payment whose status matches the sale's. 123's value of
            ' 20 equals its register entry and its item total of 2 × 10.
            Assert.Equal({"123|1|20|Q", "125|1|10|C"}, Le("SELECT NRO_PAGAMENTO, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, STS_PAGAMENTO FROM TB_PAGAMENTOS ORDER BY NRO_PAGAMENTO").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & r(1) & "|" & CDec(r(2)).ToString("0.##") & "|" & r(3)).ToArray)
            ' Exactly one note 555 for store 0001 shows the invoice went in once.
            Assert.Equal(1, Le("SELECT NRO_NOTA FROM TB_NOTA WHERE NRO_NOTA = '555' AND COD_LOJA = '0001'").Rows.Count)
        End Sub

        <Fact>
        Public Sub VendaNoCartaoGeraOTituloDoCartao()
            ' The setup repeats the cash sale test with one sale of 20 paid with TP_OPCX and
            ' TP_PGT "CA".
            Executa("DELETE FROM TB_VENDAS DELETE FROM TB_ITENS_MOVIMENTACAO DELETE FROM TB_PAGAMENTOS DELETE FROM TB_NOTA DELETE FROM TB_DADOS_VENDAS")
            sVendas = "10/03/2024"
            Dbf.Grava(Path.Combine(sPasta, "CXME0001.070"), {"CD_USER,C,20", "NR_DOC,C,20", "ST_REG,C,1", "TP_MVCX,C,1", "TP_OPCX,C,2", "VL_MVCX,N,15,2", "DS_HIST,C,10", "HR_STAMP,C,6"},
                      {"CX1", "123", "A", "E", "CA", "20", "VENDA", ""})
            Dbf.Grava(Path.Combine(sPasta, "VDAE0001.070"), {"NR_VDA,C,7", "DT_EMIS,D,8", "HR_MOV,C,8", "CD_USER2,C,20", "ST_REG,C,1", "TP_PGT,C,2", "VL_DSCCX,N,10", "PC_DSCF,N,6", "CD_MAQ,N,3", "NR_CGCPF,C,14", "ID_ACUCLI,C,1"},
                      {"    123", "20240310", "10:15:00", "CX1", "Q", "CA", "0", "0", "1", "", "1"})
            Dbf.Grava(Path.Combine(sPasta, "VDRE0001.070"), {"NR_VDA,C,7", "CD_PRD,C,13", "ID_SEQFIS,N,3", "CD_USER,C,20", "ST_REG,C,1", "VL_VDA,N,10,2", "VL_LIQ,N,10,2", "QT_ATEN,N,8,3"},
                      {"    123", "100", "1", "V1", "Q", "10", "10", "2"})
            Dbf.Grava(Path.Combine(sPasta, "PRDESTD.070"), {"CD_PRD,C,13", "QT_EST,N,8", "QT_PEND,N,8"}, {"          100", "5", "0"})
            Dbf.Grava(Path.Combine(sDbf, "PRDBAS.dbf"), {"ST_REG,C,1", "CD_PRD,C,13", "DS_PRD,C,30", "PC_MARK,N,6", "CD_CLASFIS,C,5"}, {"A", "          100", "DIPIRONA", "0", "01"})
            ' The card's slip in the store's daily register archive keeps the sale number padded to its field.
            Dbf.Grava(Path.Combine(sDbf, "CXCE0001.070"), {"NR_VDA,C,7", "TP_OPCX,C,2", "CD_USER,C,20", "VL_DOC,N,10,2", "NR_FONE,C,20", "TP_CAR,C,1", "DT_VENC,C,8", "ST_REG,C,1"},
                      {"    123", "CA", "CX1", "20", "VISA", "C", "20240410", "A"})
            Dim sLog As String = Converte({48})
            ' The log must not contain "Pagamento (".
            Assert.False(sLog.Contains("Pagamento ("), sLog)
            ' The single title carries sale 123 as NRO_PAGAMENTO, "CA" as FLG_SERVICO, VISA taken
            ' from the slip's NR_FONE and the slip's value of 20. The card name is trimmed because
            ' it may come back padded.
            Assert.Equal({"123|CA|VISA|20"}, Le("SELECT NRO_PAGAMENTO, FLG_SERVICO, DSC_CARTAO, VLR_TITULO FROM TB_TITULO_FINANCEIRO").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & r(1) & "|" & r(2).ToString.Trim & "|" & CDec(r(3)).ToString("0.##")).ToArray)
        End Sub

        <Fact>
        Public Sub ClienteDoDbfEntraComOTicketDeDebitoEOEmailNoProximoContato()
            ' C01 already has contacts 9 and 10.
            Executa("DELETE FROM TB_CONTATO WHERE COD_CLIENTE = 'C01' DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = 'C01' " &
                    "INSERT INTO TB_CONTATO (COD_CLIENTE, NS_CONTATO, NOME_CONTATO) VALUES ('C01', '9', 'FONE') " &
                    "INSERT INTO TB_CONTATO (COD_CLIENTE, NS_CONTATO, NOME_CONTATO) VALUES ('C01', '10', 'CELULAR')")
            ' CD_CLI is padded to 7 characters, and C01 must still be found and stored without the
            ' padding.
            Dbf.Grava(Path.Combine(sDbf, "CLIBAS.dbf"), {"CD_CLI,C,7", "ST_REG,C,1", "DS_RAZSC,C,50", "CD_UF,C,2"}, {"    C01", "A", "MARIA DA SILVA", "SP"})
            sDataConversao = "01/01/2024"
            ' The detail is sought by status and code.
            Dbf.Grava(Path.Combine(sDbf, "CLIDET.dbf"), {"ST_REG,C,1", "CD_CLI,C,7", "NR_CGCPF,C,14", "ID_TKDEB,C,1", "DS_CONTT,C,50"}, {"A", "    C01", "12345678909", "S", "maria@exemplo.com.br"})
            Dim sLog As String = Converte({7})
            Assert.False(sLog.Contains("CLIENTE"), sLog)
            Assert.Equal({"C01|S"}, Le("SELECT COD_CLIENTE, FLAG_DEBITO_CUPOM FROM TB_CLIENTE WHERE COD_CLIENTE = 'C01'").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1)).ToArray)
            ' The e-mail gets 11, one past the numerically highest 10, although "9" sorts last as
            ' text, as the expected order 10, 11, 9 shows.
            Assert.Equal({"10|CELULAR", "11|maria@exemplo.com.br", "9|FONE"}, Le("SELECT NS_CONTATO, NOME_CONTATO FROM TB_CONTATO WHERE COD_CLIENTE = 'C01' ORDER BY NS_CONTATO").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & r(1)).ToArray)
        End Sub

        <Fact>
        Public Sub PedidoDeCompraEntraPorLojaEPrendeSoASuaNota()
            ' Another store already holds an order with the same number, supplier and date.
            Executa("DELETE FROM TB_PEDIDO DELETE FROM TB_NOTA " &
                    "INSERT INTO TB_PEDIDO (NRO_PEDIDO, COD_RELACIONA, DTA_EMISSAO, COD_LOJA) VALUES ('77', 'F01', '20240301', '0002')")
            ' Two notes from F01 for store 0001, both issued on the order's date, so only the note
            ' number tells them apart.
            For Each sNota As String In {"N1", "N2"}
                Executa("INSERT INTO TB_NOTA (COD_LOJA, COD_RELACIONA, DTA_EMISSAO, DTA_HRA_NOTA, DTA_VENCIMENTO, NRO_CNPJ, NRO_NOTA, FLAG_RELACIONA) " &
                        "VALUES ('0001', 'F01', '20240301', '20240301', '20240331', '1', '" & sNota & "', 'F')")
            Next
            ' The builders' SQL text runs through Executa, so the screen is not involved here.
            Executa(CnvSql.ClassCommand.InsertPedido(New CnvSql.ClassCommand.Pedido With {.sNROPEDIDO = "77", .sCODRELACIONA = "F01", .IssueDate = "20240301", .sCODLOJA = "0001"}))
            Executa(CnvSql.ClassCommand.AtualizaNota("N1", "20240331", "0001", "77", "20240301", "F01"))
            ' The IDE_PEDIDO of store 0001's order is read here, so the next assertion can check
            ' that N1 points to it and not to store 0002's order.
            Dim sPedido As String = Le("SELECT IDE_PEDIDO FROM TB_PEDIDO WHERE COD_LOJA = '0001' AND NRO_PEDIDO = '77'").Rows(0)(0).ToString
            ' N2 must stay without an order: the update ties only the note it names.
            Assert.Equal({"N1|" & sPedido, "N2|"}, Le("SELECT NRO_NOTA, IDE_PEDIDO FROM TB_NOTA ORDER BY NRO_NOTA").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1).ToString).ToArray)
        End Sub

        <Fact>
        Public Sub TituloDeSaldoLevaValoresEmFormatoBrasileiroETextoComAspas()
            ' Amounts come from the DBF in the Brazilian form; a missing due date takes the generation date.
            Dim sSql As String = CnvSql.CommandCnvsql.Inserir_Saldo("123", "20240310 00:00:00", "", DBNull.Value, "12,5", "C'01", "01", "0", DBNull.Value,
                                                                    "1,25", DBNull.Value, "D'AGUA", "S", "123", "S", DBNull.Value, "0001", "C", "2")
            Executa(sSql)
            Dim r As DataRow = Le("SELECT VLR_TITULO, VLR_ACRESCIMO, VLR_ENCARGOS, COD_RELACIONADO, DSC_OBSERVACAO, DTA_VENCIMENTO, NRO_PARCELA_ATUAL FROM TB_TITULO_FINANCEIRO").Rows(0)
            ' "12,5" and "1,25" must come back as 12.5 and 1.25, which shows the comma was read as
            ' the decimal mark.
            Assert.Equal({12.5D, 1.25D, 0D}, {CDec(r(0)), CDec(r(1)), CDec(r(2))})
            Assert.Equal({"C'01", "D'AGUA"}, {CStr(r(3)), CStr(r(4))})
            ' The empty due date became 10/03/2024, the generation date passed in "20240310
            ' 00:00:00".
            Assert.Equal(New Date(2024, 3, 10), CDate(r(5)))
            Assert.Equal(2, CInt(r(6)))
            ' The same open title ("S") of the customer, date and amount is not written twice.
            Executa(sSql)
            Assert.Equal(1, Le("SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO").Rows.Count)
            ' An amount with a thousands mark can't be read, and no command comes out.
            Assert.Equal(String.Empty, CnvSql.CommandCnvsql.Inserir_Saldo("124", "20240310 00:00:00", "", DBNull.Value, "1.234,56", "C01", "01", "0", DBNull.Value,
                                                                          DBNull.Value, DBNull.Value, "X", "A", "124", "S", DBNull.Value, "0001", "C", DBNull.Value))
        End Sub

        <Fact>
        Public Sub TituloDoFinanceiroLevaObservacaoComAspas()
            ' Only the key fields, the date, the parcel and the observation are set, and the
            ' observation has an apostrophe that must survive into the stored text.
            Executa(CnvSql.ClassCommand.InsertFinanceiro(New CnvSql.ClassEstrutura.TB_TITULO_FINANCEIRO With {.sNRO_TITULO_FINANCEIRO = "88", .sCOD_RELACIONADO = "C01", .sCOD_LOJA = "0001",
                                                         .sDTA_TITULO_FINANCEIRO = "20240310", .sDSC_OBSERVACAO = "PAGO NA D'AJUDA", .iNRO_PARCELA_ATUAL = 1}))
            Assert.Equal("PAGO NA D'AJUDA", Le("SELECT DSC_OBSERVACAO FROM TB_TITULO_FINANCEIRO WHERE NRO_TITULO_FINANCEIRO = '88'").Rows(0)(0).ToString)
        End Sub

    End Class

End Namespace
