Imports System.IO
Imports Auxiliares.Publicas
Imports ClassNota
Imports Xunit

Namespace P008

    Partial Public Class NotaTests

        ''' <summary>
        ''' A store whose integrator is the connector (7Shop.ini in the Windows folder, off Windows the working folder; kprnfeintegrador.ini beside the
        ''' program): the note is dropped as a file into the connector's request folder and its answer awaited as
        ''' -ret.xml; the Adm menu's NF-e reprint (FormReimprimirNFe) then finds its XML and DANFE among the
        ''' connector's files (c:\ConectorInvoicy\Arquivos, here in the working folder, which the stand-in shares).
        ''' </summary>
        <Fact>
        Public Sub ReimpressaoPeloConector()
            Dim sConector As String = Path.Combine(oLoja.Pasta, "conector")
            Dim sArquivos As String = "c:\ConectorInvoicy\Arquivos\"
            Dim sIni As String = Path.Combine(oLoja.Pasta, "kprnfeintegrador.ini")
            Dim oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            oLoja.Executa("DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = '000072' " &
                          "INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, COD_TIPO_CLIENTE, DTA_INCLUSAO, FLAG_GERA_COD_DEPENDENTE, SENHA, STATUS_CLIENTE, CNPJ_CPF) " &
                          "VALUES ('000072', 'PADARIA SOL', 'PADARIA SOL LTDA', 2, '20240101', 'N', '', 'A', '11444777000161')")
            objINI.VarIni("NFe Migrate", "Exe Integrador", "kprnfeintegrador ConectorInvoicy", Path.Combine(oLoja.Pasta, "7Shop.ini"), "W")
            For Each aValor As String() In {({"InvoicyWS", "EMPPK", "PARCEIRO01"}), ({"InvoicyWS", "EMPCA", "CHAVE01"}), ({"InvoicyWS", "Tipo Ambiente", "2"}),
                                            ({"InvoicyWS", "PathXMLPDF", "NFE"}), ({"InvoicyWS Conector", "Envio", Path.Combine(sConector, "Envio")}),
                                            ({"InvoicyWS Conector", "Resposta", Path.Combine(sConector, "Retorno")}), ({"InvoicyWS Conector", "TimeOut Resposta", "60"})}
                objINI.VarIni(aValor(0), aValor(1), aValor(2), sIni, "W")
            Next
            Dim oProcesso As Process = P021Banco.StandIn.Iniciar("Invoicy", "conector """ & Path.Combine(sConector, "Envio") & """ """ & Path.Combine(sConector, "Retorno") & """ """ &
                                                                 Path.Combine(sArquivos, "XML") & """ """ & Path.Combine(sArquivos, "PDF") & """ PARCEIRO01 " & Servico.CNPJ & ":CHAVE01")
            Dim sXml As String = Nothing
            Dim sPdf As String = Nothing
            Try
                ' The connector, as the reprint screen's start leaves it for the process once it has read the store's integrator.
                clsInvoicy._enumTipoIntegracao = clsInvoicy.enumIntegracao.ConectorInvoicy
                Dim oNota As Nota.DadosNota
                Assert.True(Emite(oNota, "1", "CAMPINAS", NaoImprime))
                ' Request and answer are gone once the note is authorised.
                Assert.Empty(Directory.GetFiles(sConector, "*.xml", SearchOption.AllDirectories))

                ' The screen's dates are the store's (dd/MM/yyyy).
                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
                Dim oSai As Action(Of Form) = Sub(f) P043.Passos.Clica(f, "F9Button")
                Dim oRelogio As Stopwatch = Stopwatch.StartNew
                Using oTela As New FormReimprimirNFe With {.sTerminal = "999"}, oGuarda As New Timer With {.Interval = 1000}
                    ' Past the steps' own time limit, whose way out both screens refuse, F9 ends them.
                    AddHandler oGuarda.Tick, Sub() If oRelogio.Elapsed.TotalSeconds > 100 Then Application.OpenForms.OfType(Of Form).Where(Function(f) TypeOf f Is FormReimprimirDanfe OrElse TypeOf f Is FormReimprimirNFe).ToList.ForEach(oSai)
                    oGuarda.Start()
                    P043.Passos.Executar(Sub() oTela.ShowDialog(),
                        P043.Passos.Em(Of FormReimprimirNFe)(Sub(f)
                                                                 P043.Passos.Controle(Of Control)(f, "TEditNumero").Text = oNota.sNrNfe
                                                                 P043.Passos.Controle(Of Control)(f, "TEditSerie").Text = "1"
                                                                 P043.Passos.Clica(f, "F12Button")
                                                             End Sub),
                        Function(f)
                            If P043.Passos.Mensagem(f) IsNot Nothing Then Throw New Exception(P043.Passos.Mensagem(f))
                            If Not TypeOf f Is FormReimprimirDanfe Then Return False
                            Dim oLinha As DataGridViewRow = P043.Passos.Controle(Of DataGridView)(f, "dgvDados").Rows.Cast(Of DataGridViewRow).SingleOrDefault
                            If oLinha Is Nothing Then Return False
                            sXml = CStr(oLinha.Cells("file_xml").Value)
                            sPdf = CStr(oLinha.Cells("file_pdf").Value)
                            oSai(f)
                            Return True
                        End Function,
                        P043.Passos.Em(Of FormReimprimirNFe)(oSai))
                End Using
                Dim sId As String = Servico.CNPJ & oNota.sNrNfe.PadLeft(9, "0"c) & "00001" & "00000000"
                Assert.Equal(Path.Combine(sArquivos, "XML", sId & ".xml"), sXml)
                Assert.Equal(Path.Combine(sArquivos, "PDF", sId & ".pdf"), sPdf)
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = oCultura
                clsInvoicy._enumTipoIntegracao = clsInvoicy.enumIntegracao.InvoicyWS
                oProcesso.Kill()
                oProcesso.WaitForExit(5000)
            End Try
        End Sub

        ''' <summary>
        ''' The note's overall discount and freight spread over its items by their net value (clsInvoicy.RatearValores,
        ''' as the Invoicy note is built): two items of 50,00 take half of each, once.
        ''' </summary>
        <Fact>
        Public Sub DescontoEFreteRateadosPelosItens()
            Dim oEnvio As New Invoicy.Envio With {.det = {New Invoicy.EnvioDetItem With {.prod = New Invoicy.EnvioDetItemProd With {.vProd = 50D}},
                                                          New Invoicy.EnvioDetItem With {.prod = New Invoicy.EnvioDetItemProd With {.vProd = 50D}}}}
            clsInvoicy.RatearValores(oEnvio, New Nota.Transportador With {.dFreteValor = 6D}, 100D, 10D)
            Assert.Equal({5D, 5D}, oEnvio.det.Select(Function(d) d.prod.vDesc))
            Assert.Equal({3D, 3D}, oEnvio.det.Select(Function(d) d.prod.vFrete))
        End Sub

    End Class

End Namespace
