Imports System.IO
Imports Auxiliares.Publicas
Imports ClassNota
Imports Xunit

Namespace P008

    Partial Public Class NotaTests

        ''' <summary>
        ''' A store whose integrator is the connector (kprnfeintegrador.ini beside the program): the note is dropped
        ''' as a file into the connector's request folder and its answer awaited as -ret.xml; the note is authorised,
        ''' and its XML and DANFE stay among the connector's files (c:\ConectorInvoicy\Arquivos, here in the working
        ''' folder, which the stand-in shares), where the NF-e reprint looks for them.
        ''' </summary>
        <Fact>
        Public Sub NotaPeloConector()
            Dim sConector As String = Path.Combine(oLoja.Pasta, "conector")
            Dim sArquivos As String = "c:\ConectorInvoicy\Arquivos\"
            Dim sIni As String = Path.Combine(oLoja.Pasta, "kprnfeintegrador.ini")
            For Each aValor As String() In {({"InvoicyWS", "EMPPK", "PARCEIRO01"}), ({"InvoicyWS", "EMPCA", "CHAVE01"}), ({"InvoicyWS", "Tipo Ambiente", "2"}),
                                            ({"InvoicyWS", "PathXMLPDF", "NFE"}), ({"InvoicyWS Conector", "Envio", Path.Combine(sConector, "Envio")}),
                                            ({"InvoicyWS Conector", "Resposta", Path.Combine(sConector, "Retorno")}), ({"InvoicyWS Conector", "TimeOut Resposta", "60"})}
                objINI.VarIni(aValor(0), aValor(1), aValor(2), sIni, "W")
            Next
            Dim oProcesso As Process = P021Banco.StandIn.Iniciar("Invoicy", "conector """ & Path.Combine(sConector, "Envio") & """ """ & Path.Combine(sConector, "Retorno") & """ """ &
                                                                 Path.Combine(sArquivos, "XML") & """ """ & Path.Combine(sArquivos, "PDF") & """ PARCEIRO01 " & Servico.CNPJ & ":CHAVE01")
            Try
                ' The connector, as the NF-e reprint screen's start leaves it for the process once it has read the store's integrator.
                clsInvoicy._enumTipoIntegracao = clsInvoicy.enumIntegracao.ConectorInvoicy
                Dim oNota As Nota.DadosNota
                Assert.True(Emite(oNota, "1", "CAMPINAS", NaoImprime))
                Dim sChave As String = CStr(oLoja.Ler("SELECT KEY_ELETRONICA FROM TB_NOTA WHERE NRO_NOTA = @N", "@N", oNota.sNrNfe).Rows(0)(0)).Trim
                Assert.Equal(44, sChave.Length)
                ' Request and answer are gone; the note's files are where, and named as, the reprint looks for them.
                Assert.Empty(Directory.GetFiles(sConector, "*.xml", SearchOption.AllDirectories))
                Dim sId As String = Servico.CNPJ & oNota.sNrNfe.PadLeft(9, "0"c) & "00001" & "00000000"
                Assert.True(File.Exists(Path.Combine(sArquivos, "XML", sId & ".xml")))
                Assert.True(File.Exists(Path.Combine(sArquivos, "PDF", sId & ".pdf")))
            Finally
                clsInvoicy._enumTipoIntegracao = clsInvoicy.enumIntegracao.InvoicyWS
                oProcesso.Kill()
                oProcesso.WaitForExit(5000)
            End Try
        End Sub

    End Class

End Namespace
