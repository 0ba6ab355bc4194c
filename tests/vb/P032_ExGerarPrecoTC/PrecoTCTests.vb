Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Almevik
Imports Tests.P043
Imports Xunit

Namespace P032

    ''' <summary>
    ''' The price table for the price-checker terminal (ExGerarPrecoTC, a program of its own): the
    ''' store's products and sale prices written to PRICETAB.txt in the folder of the Leitor/Path
    ''' setting, or kept in the database as a view, against the SQL Server stand-in.
    ''' </summary>
    Public Class PrecoTCTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly sSaida As String
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            oLoja = New P042.Loja(oFixture)
            sSaida = Path.Combine(oLoja.Pasta, "leitor")
            oLoja.Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO LIKE '32%' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO LIKE '32%' " &
                          "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0002') " &
                          "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0002', 'BAIRRO', 'F', 'SP') " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('3201', 'DIPIRONA 500MG') " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('3202', 'AMOXICILINA 500MG') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA) VALUES ('3201', '0001', 12.5) " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA) VALUES ('3202', '0001', 30) " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA) VALUES ('3201', '0002', 99)")
            ' The terminal's folder, as the store's settings give it.
            ProPublicas.Configuracao(Nothing, "Leitor", "Path", sSaida, 6, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.OracleNativo, "W")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>Started with "S", the program writes the store's table with no one at the screen, and ends.</summary>
        <Fact>
        Public Sub SemTelaGravaPricetabDaLoja()
            ' The program is run where it was built, beside the parts it loads.
            Dim oInicio As New ProcessStartInfo("mono", """" & New Uri(GetType(ExGerarPrecoTC.FormGerarPreco).Assembly.CodeBase).LocalPath & """ S") With {
                .WorkingDirectory = oLoja.Pasta, .UseShellExecute = False}
            oInicio.EnvironmentVariables("LANG") = "pt_BR.ISO-8859-1"
            Using oPrograma As Process = Process.Start(oInicio)
                If Not oPrograma.WaitForExit(60000) Then
                    oPrograma.Kill()
                    Assert.True(False, "o programa não terminou")
                End If
            End Using

            Dim aLinhas As String() = File.ReadAllLines(Path.Combine(sSaida, "PRICETAB.txt"), Text.Encoding.Default).Where(Function(s) s <> String.Empty).ToArray
            ' By description, the store's own prices only.
            Assert.Equal({"3202|AMOXICILINA 500MG|30,000|", "3201|DIPIRONA 500MG|12,500|"}, aLinhas)
        End Sub

        ''' <summary>The database option creates the store's view once; a second time it says the view is there.</summary>
        <Fact>
        Public Sub BancoDeDadosCriaAVisaoDaLojaUmaVez()
            Dim oGerar As Func(Of Form, Boolean) =
                Function(oTopo)
                    If Not TypeOf oTopo Is ExGerarPrecoTC.FormGerarPreco OrElse Passos.Controle(Of ComboBox)(oTopo, "cb_Loja").Items.Count = 0 Then Return False
                    Assert.Equal("0001", Passos.Controle(Of ComboBox)(oTopo, "cb_Loja").SelectedValue.ToString)
                    Passos.Controle(Of RadioButton)(oTopo, "rdBancoDeDados").Checked = True
                    Passos.Clica(oTopo, "btn_Gerar")
                    Return True
                End Function
            Using oForm As New ExGerarPrecoTC.FormGerarPreco
                Passos.Executar(Sub() oForm.ShowDialog(),
                                oGerar, Passos.Responde("Tabela Criada !", "OK"),
                                oGerar, Passos.Responde(" Tabela Já Existente no Banco de Dados !", "OK"),
                                Passos.Em(Of ExGerarPrecoTC.FormGerarPreco)(Sub(f) f.Close()))
            End Using

            Dim dt As DataTable = oLoja.Ler("SELECT COD_PRODUTO, VALOR_VENDA FROM VW_PRODUTOS_0001 WHERE COD_PRODUTO LIKE '32%' ORDER BY COD_PRODUTO")
            Assert.Equal({"3201", "3202"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("COD_PRODUTO").ToString))
            Assert.Equal(12.5D, CDec(dt.Rows(0)("VALOR_VENDA")))
        End Sub

    End Class

End Namespace
