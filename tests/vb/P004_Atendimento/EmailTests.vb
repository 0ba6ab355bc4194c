Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' The quote's e-mail settings typed on the Sistema screen (tab Terminais): the proposal valid for 15 days and a
        ''' copy to the store. The quote of 01/03/2024 e-mailed as the counter's Email button sends it (FuncoesClass.EnviaOrc),
        ''' the recipient typed in FormEmail, through the store's mail server (stubs/Smtp): its text gives 16/03/2024 and
        ''' the store's address has the copy, and the message goes as HTML (its item table a table, not tags to read).
        ''' </summary>
        <Fact>
        Public Sub OrcamentoPorEmailLeValidadeECopiaDoSistema()
            Using oCorreio As New P024.Correio
                Try
                    oLoja.Executa("UPDATE TB_EMPRESAS SET SMTP_EMAIL = '127.0.0.1', NRO_PORTA = @P, DSC_EMAIL = 'loja@loja.test', PWD_EMAIL = CONVERT(VARBINARY(50), 'segredo') WHERE COD_LOJA = '0001'", "@P", oCorreio.Porta)
                    Faturamento(Date.Today)
                    NoSistema({"MsgValidadeTextBox", "15"}, {"MsgCopiaTextBox", "S"})
                    Dim drVendedor As DataRow = oLoja.Ler("SELECT * FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)
                    Dim oOrcamento As New Almevik.ClassEstrutura.TB_ORCAMENTOS With {.sNRO_ORCAMENTO = "77", .sDTA_ORCAMENTO = "20240301"}
                    Dim bConfig As Boolean
                    Assert.True(Durante(Function() Atendimento.FuncoesClass.EnviaOrc(Nothing, Nothing, drVendedor, oOrcamento, New DataGridView, bConfig),
                                        Quando(Of Almevik.FormEmail)(AddressOf Mostrada,
                                            Sub(f)
                                                Controle(Of TextBox)(f, "EmailTextBox").Focus()
                                                Teclado.Digita(f, "cliente@cliente.test")
                                                Teclado.Tecla(f, "F12")
                                            End Sub)))
                    Assert.Contains("Proposta Valida.: 16/03/2024", File.ReadAllText(Path.Combine(oLoja.Pasta, "EMAIL", "TVDV1.TXT")))
                    Dim sRecebido As String = oCorreio.Recebidos().Single
                    Assert.Contains("X-Envelope-To: cliente@cliente.test, loja@loja.test", sRecebido)
                    Assert.Matches("(?i)content-type: text/html;", sRecebido)
                Finally
                    oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'EMAIL'")
                End Try
            End Using
        End Sub

    End Class

End Namespace
