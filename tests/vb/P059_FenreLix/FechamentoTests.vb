' Runs the daily closing from the operation menu and checks what it leaves behind. It seeds one
' open register with a cash supply movement, answers the screen's warnings and confirmation, then
' reads back the billing dates, the register statuses and balance, the backup file and the cash
' report. The backup folder is prepared at the root of the drive holding the store folder. The
' Finally removes that folder only if this test created it and it is left empty.
Imports FenreLix
Imports Tests.P043
Imports Xunit

Namespace P059

    Partial Public Class OperacaoTests

        ''' <summary>
        ''' Fechamento run with F12 and confirmed: the open register is closed into the store's own
        ''' (LOJA) register, the database is backed up to the server's c:\backup\, the day's cash report
        ''' is written and the billing date moves on a day. The program makes that folder on the
        ''' machine it runs on, the database server's; the test makes it where the stand-in reads it.
        ''' </summary>
        <Fact>
        Public Sub FechamentoDiarioFechaOsCaixasEPassaOFaturamento()
            ' The LOJA user is inserted only if missing, so its register can take the closed
            ' totals. The open register carries 100 in cash and 50 in cheques, which sum to the
            ' 150 LOJA balance asserted below. The SUPRIMENTO movement of 30 is what the report
            ' check looks for.
            oLoja.Executa("DELETE FROM TB_DADOS_CAIXA DELETE FROM TB_CAIXA " &
                          "IF NOT EXISTS (SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'LOJA') " &
                          "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG) VALUES ('LOJA', 'LOJA', 'A') " &
                          Almevik.CommandFechamentoDiario.InsertCaixa("0001", "ADMIN") &
                          " UPDATE TB_DADOS_CAIXA SET STS_CAIXA = 'A', VLR_DINHEIRO_VENDAS = 100, VLR_CHEQUE_VENDAS = 50 " &
                          "INSERT INTO TB_CAIXA (COD_LOJA, DTA_HRA_VENDA, DTA_HRA_MOVCAIXA, COD_CAIXA, DSC_MOVCAIXA, TIPO_MOVCAIXA, VLR_MOVCAIXA, COD_MEIO_PAGAMENTO) " &
                          "VALUES ('0001', '20240429 10:00:00', '20240429 10:00:00', 'ADMIN', 'SUPRIMENTO', 'E', 30, 1)")
            ' GetPathRoot gives the drive root of the store folder, so the copies folder is
            ' "backup" directly under it.
            Dim sCopias As String = IO.Path.Combine(IO.Path.GetPathRoot(oLoja.Pasta), "backup")
            Dim sCopia As String = IO.Path.Combine(sCopias, "20240429.bak")
            ' Recorded before creating the folder, so the cleanup never deletes a folder that
            ' existed before the test.
            Dim bCriada As Boolean = Not IO.Directory.Exists(sCopias)
            IO.Directory.CreateDirectory(sCopias)
            ' Removing any earlier copy means the Exists check below can only pass on a file this
            ' run wrote.
            IO.File.Delete(sCopia)
            Try
                ' The two "not found" messages are acknowledged with OK, F12 starts the closing,
                ' the confirmation is accepted, and F9 leaves the screen.
                Opera("FechamentoButtonRedim",
                      Passos.Responde("Essa Função deve ser Executada Somente no " & vbNewLine & "Servidor do Banco de Dados !" & vbNewLine & "Continuar ?", "Yes"),
                      Passos.Responde("VALNEVIK Não Localizado Neste Computador, Para Executar o Fechamento o VALNEVIK Deve Ser Fechado no Computador em que Estiver Ativo !", "OK"),
                      Passos.Responde("OBDALIN Não Localizado Neste Computador, Para Executar o Fechamento o OBDALIN Deve Ser Fechado no Computador em que Estiver Ativo !", "OK"),
                      Passos.Em(Of Almevik.FormFechamentoDiario)(Sub(f) Passos.Tecla(f, Keys.F12)),
                      Passos.Responde("Confirma o Fechamento do Dia 29/04/2024 ?", "Yes"),
                      Passos.Em(Of Almevik.FormFechamentoDiario)(Sub(f) Passos.Tecla(f, Keys.F9)))
                Dim drLoja As DataRow = oLoja.Ler("SELECT DTA_FATURAMENTO, DTA_FATURAMENTO_ANTERIOR FROM TB_EMPRESAS WHERE COD_LOJA = '0001'").Rows(0)
                ' The billing date advances one day, and the previous-date column keeps the day
                ' just closed.
                Assert.Equal(New Date(2024, 4, 30), CDate(drLoja("DTA_FATURAMENTO")))
                Assert.Equal(New Date(2024, 4, 29), CDate(drLoja("DTA_FATURAMENTO_ANTERIOR")))
                Dim dtCaixas As DataTable = oLoja.Ler("SELECT COD_USUARIO_SISTEMA, STS_CAIXA, VLR_SALDO FROM TB_DADOS_CAIXA WHERE COD_LOJA = '0001'")
                ' Select filters the in-memory table by user, so each assertion reads that user's
                ' own register row.
                Assert.Equal("F", dtCaixas.Select("COD_USUARIO_SISTEMA = 'ADMIN'")(0)("STS_CAIXA").ToString)
                Assert.Equal(150D, CDec(dtCaixas.Select("COD_USUARIO_SISTEMA = 'LOJA'")(0)("VLR_SALDO")))
                Assert.True(IO.File.Exists(sCopia))
                Assert.Contains("SUPRIMENTO", IO.File.ReadAllText(IO.Path.Combine(oLoja.Pasta, "Fechamento", "Caixa20240429.html")))
            Finally
                ' Clears the register tables even on failure, so later tests start without these
                ' rows.
                oLoja.Executa("DELETE FROM TB_DADOS_CAIXA DELETE FROM TB_CAIXA")
                IO.File.Delete(sCopia)
                If bCriada AndAlso Not IO.Directory.EnumerateFileSystemEntries(sCopias).Any Then IO.Directory.Delete(sCopias)
            End Try
        End Sub

    End Class

End Namespace
