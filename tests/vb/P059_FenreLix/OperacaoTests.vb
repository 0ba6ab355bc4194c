Imports System.Reflection
Imports FenreLix
Imports Tests.P043
Imports Xunit

Namespace P059

    ''' <summary>
    ''' The point of sale's Operação screen (FormOperacao, as FormCaixa opens it for a user with the
    ''' Caixa module) and the screens its buttons reach, on a store in the SQL Server stand-in.
    ''' </summary>
    Partial Public Class OperacaoTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            oLoja.Executa("DELETE FROM TB_TERMINAL")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Auxiliares.Publicas.drEmpresa = Nothing
            TorneRia.publica.oCliDataRow = Nothing
            oLoja.Dispose()
        End Sub

        ''' <summary>Operação opens, sBotao is clicked, the screens it opens follow; then Operação is left with F9.</summary>
        Private Shared Sub Opera(ByVal sBotao As String, ByVal ParamArray aTela() As Func(Of Form, Boolean))
            Passos.Executar(Sub() Call New FormOperacao().ShowDialog(),
                            {Passos.Em(Of FormOperacao)(Sub(f) Passos.Clica(f, sBotao))}.Concat(aTela).
                            Concat({Passos.Em(Of FormOperacao)(Sub(f) Passos.Clica(f, "F9Button"))}).ToArray)
        End Sub

        Private Shared Function Fecha(Of T As Form)() As Func(Of Form, Boolean)
            Return Passos.Em(Of T)(Sub(f) f.BeginInvoke(New Action(Sub() f.Close())))
        End Function

        ''' <summary>The NF-e button's choice: the row iLinha of the list, confirmed with Enter.</summary>
        Private Shared Function Escolhe(ByVal iLinha As Integer) As Func(Of Form, Boolean)
            Return Passos.Em(Of Auxiliares.FormSelecionar)(
                Sub(f)
                    Dim oGrade = Passos.Controle(Of DataGridView)(f, "dgvSelecao")
                    oGrade.CurrentCell = oGrade.Rows(iLinha).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                    oGrade.Rows(iLinha).Selected = True
                    Passos.Tecla(oGrade, Keys.Enter)
                End Sub)
        End Function

        ''' <summary>
        ''' The program's file dialog (Mono's own form): sArquivo typed as the file name and confirmed. The
        ''' form goes into lsDialogos, for the test to dispose, since nothing in the program does.
        ''' </summary>
        Friend Shared Function Arquivo(ByVal sArquivo As String, ByVal lsDialogos As List(Of Form)) As Func(Of Form, Boolean)
            Return Function(oTopo)
                       Dim oDono As FieldInfo = oTopo.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
                       Dim oDialogo As FileDialog = TryCast(oDono?.GetValue(oTopo), FileDialog)
                       If oDialogo Is Nothing Then Return False
                       lsDialogos.Add(oTopo)
                       Dim oCampo = Function(sNome As String) GetType(FileDialog).GetField(sNome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oDialogo)
                       CType(oCampo("fileNameComboBox"), ComboBox).Text = sArquivo
                       Dim oBotao As Button = CType(oCampo("openSaveButton"), Button)
                       oTopo.BeginInvoke(New Action(Sub() oBotao.PerformClick()))
                       Return True
                   End Function
        End Function

        <Fact>
        Public Sub AdmAbreAAdministracao()
            Opera("AdmButtonRedim", Passos.Responde("Não Existem Terminais Cadastrados, Verifique !", "OK"))
        End Sub

        <Fact>
        Public Sub TerminaisAbreOCadastroDeTerminais()
            Opera("TerminaisButtonRedim", Passos.Em(Of TerminalFiscal.FormImp001)(Sub(f) Passos.Tecla(f, Keys.F9)),
                  Passos.Responde("Deseja Abandonar o Cadastro do Terminal?", "Yes"),
                  Passos.Responde("Por Favor Informe um Número de Terminal?", "OK"))
        End Sub

        <Fact>
        Public Sub LiberarAbreALiberacao()
            Opera("LiberarButtonRedim", Fecha(Of FormLiberar)())
        End Sub

        ''' <summary>
        ''' Histórico de Vendas: the period, the store's sale in it, and, for a sale with no customer,
        ''' the customer's identification (056) for its NF-e; leaving it names no customer and ends.
        ''' </summary>
        <Fact>
        Public Sub HistoricoDeVendasIdentificaOCliente()
            oLoja.Executa("DELETE FROM TB_VENDAS WHERE COD_LOJA = '0001' " &
                          "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('5901', '20240410 10:00:00', '0001', 'A', 25)")
            TorneRia.publica.oCliDataRow = Nothing
            Opera("NfeButtonRedim", AteOCliente.Concat({
                  Passos.Em(Of Identificacao.FormCli005)(Sub(f) Passos.Tecla(f, Keys.F9)),
                  Passos.Responde("Cliente Não Identificado!", "OK")}).ToArray)
        End Sub

        ''' <summary>Relatórios: the quotes of the period not yet sold, read into the report.</summary>
        <Fact>
        Public Sub RelatorioDeOrcamentos()
            Dim dtRelatorio As DataTable = Nothing
            oLoja.Executa("DELETE FROM TB_ORCAMENTOS WHERE COD_LOJA = '0001' " &
                          "INSERT INTO TB_ORCAMENTOS (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO, STS_ORCAMENTO, VLR_ORCAMENTO, COD_ATENDENTE) VALUES ('0001', '0005901', @DATA, 'O', 42, 'ADMIN')",
                          "@DATA", Date.Today.AddHours(10))
            Opera("RelatoriosButtonRedim",
                  Passos.Em(Of FormRelatorio)(Sub(f)
                                                  Passos.Controle(Of ComboBox)(f, "RelatorioComboBox").SelectedIndex = FormRelatorio.Relatorio.Orcamento
                                                  Passos.Tecla(f, Keys.F12)
                                              End Sub),
                  Passos.Em(Of FormReport)(Sub(f)
                                               dtRelatorio = f._dtReport
                                               f.BeginInvoke(New Action(Sub() f.Close()))
                                           End Sub),
                  Fecha(Of FormRelatorio)())
            Assert.Equal({"0005901"}, dtRelatorio.Rows.Cast(Of DataRow).Select(Function(r) r("NRO_ORCAMENTO").ToString.Trim).ToArray)
        End Sub

        ''' <summary>
        ''' Fechamento, off the database server and with neither VALNEVIK nor OBDALIN running: both
        ''' are reported, the billing date is kept as the closing date and the daily closing opens.
        ''' </summary>
        <Fact>
        Public Sub FechamentoAbreOFechamentoDiario()
            Opera("FechamentoButtonRedim",
                  Passos.Responde("Essa Função deve ser Executada Somente no " & vbNewLine & "Servidor do Banco de Dados !" & vbNewLine & "Continuar ?", "Yes"),
                  Passos.Responde("VALNEVIK Não Localizado Neste Computador, Para Executar o Fechamento o VALNEVIK Deve Ser Fechado no Computador em que Estiver Ativo !", "OK"),
                  Passos.Responde("OBDALIN Não Localizado Neste Computador, Para Executar o Fechamento o OBDALIN Deve Ser Fechado no Computador em que Estiver Ativo !", "OK"),
                  Passos.Em(Of Almevik.FormFechamentoDiario)(Sub(f) Passos.Tecla(f, Keys.F9)))
        End Sub

        ''' <summary>
        ''' Backup writes the store's database to the file chosen; a sale deleted afterwards is back
        ''' once Restauração reads that file in again through the master connection.
        ''' </summary>
        <Fact>
        Public Sub BackupERestauracaoDevolvemOBanco()
            Dim sArquivo As String = IO.Path.Combine(oLoja.Pasta, "copia.bak")
            Dim sDados As String = IO.Path.Combine(oLoja.Pasta, "Dados.cfg")
            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "UserMaster", Auxiliares.Publicas.objAUX.Cript("sa", "X"c), sDados, "W")
            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "SenhaMaster", Auxiliares.Publicas.objAUX.Cript("senha", "X"c), sDados, "W")
            oLoja.Executa("DELETE FROM TB_ITENS_MOVIMENTACAO DELETE FROM TB_VENDAS WHERE NRO_VENDA = '5902' " &
                          "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('5902', '20240428 10:00:00', '0001', 'A', 25) " &
                          "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO_ANTERIOR = '20240428' WHERE COD_LOJA = '0001'")
            Dim lsDialogos As New List(Of Form)
            Const sServidor As String = "Esta Função deve ser Executada Somente no Servidor do Banco De Dados !" & vbNewLine & "Continuar ?"
            Try
                Opera("BackupButtonRedim", Passos.Responde(sServidor, "Yes"),
                      Passos.Responde("Somente será Efetuado Backup do Banco de Dados Local !" & vbCrLf & "Continuar ?", "Yes"),
                      Arquivo(sArquivo, lsDialogos))
                Assert.True(IO.File.Exists(sArquivo))

                oLoja.Executa("DELETE FROM TB_VENDAS WHERE NRO_VENDA = '5902'")
                Opera("RestauracaoButtonRedim", Passos.Responde(sServidor, "Yes"),
                      Passos.Responde("Esta Função SOBREPÕE a Data do Sistema." & vbNewLine & "Certifique-se da Necessidade de Executá-la !", "OK"),
                      Passos.Responde("Confirma RESTAURAÇÃO ?" & vbNewLine & "O uso Indevido desta Função Causa Dados Irreversíveis.", "Yes"),
                      Passos.Responde("Para esta Função o Usuário do Banco tem que ter" & vbCrLf & "Acesso ao Banco Master !" & vbCrLf & "Continuar ?", "Yes"),
                      Passos.Responde("Você Perderá todas as Informações Efetuadas após esse Backup !" & vbCrLf & "Continuar ?", "Yes"),
                      Passos.Responde("Somente será Restaurado o Backup do Banco de Dados Local !" & vbCrLf & "Continuar ?", "Yes"),
                      Arquivo(sArquivo, lsDialogos))
            Finally
                lsDialogos.ForEach(Sub(f) f.Dispose())
            End Try
            Assert.Equal(1, oLoja.Ler("SELECT NRO_VENDA FROM TB_VENDAS WHERE NRO_VENDA = '5902'").Rows.Count)
        End Sub

        ''' <summary>A user the store does not know is refused the backup, and no file is written.</summary>
        <Fact>
        Public Sub BackupRecusadoSemPermissao()
            Almevik.ProPublicas.sUser = "NINGUEM"
            Try
                Opera("BackupButtonRedim", Passos.Responde("Usuário Não Autorizado !", "OK"))
            Finally
                Almevik.ProPublicas.sUser = "ADMIN"
            End Try
            Assert.Empty(IO.Directory.GetFiles(oLoja.Pasta, "*.bak"))
        End Sub

    End Class

End Namespace
