' Exports the IMS Health orders file through Manutenção → Exportar and checks the lines written
' for one seeded order. The setup writes an order dated today with one item, fully received, and
' two notes on the next two days, each with its own key. It also saves an IMSHEALTH setting that
' points at the test folder. The export then runs for today only, its closing message must name
' the generated file, and that file is read back.
Imports System.IO
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Manutenção → Exportar: the files for the market surveys, made for a period and written in their setting's folder.</summary>
    Public Class ExportarTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' IMS Health: the orders' file of the day holds the order received by two notes issued on later days,
        ''' each note's key in its own header, and the order's item once, with the quantity received.
        ''' </summary>
        <Fact>
        Public Sub ImsPedidoListaOItemUmaVezPorPedido()
            ' Random.Next excludes its upper bound, so the number lies between P100000 and
            ' P999998.
            Dim sPedido As String = "P" & New Random().Next(100000, 999999)
            Dim sDia As String = Date.Today.ToString("yyyyMMdd")
            ' The setting's SQL from GravaConfig is appended to the same batch as the order
            ' insert.
            Executa("INSERT INTO TB_PEDIDO (COD_LOJA, COD_RELACIONA, NRO_PEDIDO, DTA_EMISSAO, FLAG_RELACIONA) VALUES ('0001', '1', @PED, @DATA, 'F') " &
                    EvteVik.LandeZaOn.GravaConfig("0001", "IMSHEALTH", "Diretorio Arquivo Pedido", "1", "", Arquivo("ims"), Usuario),
                    "@PED", sPedido, "@DATA", Date.Today)
            ' IDE_PEDIDO is not given by the insert, so it is read back to link the items and
            ' notes to the order.
            Dim sIde As String = Ler("SELECT IDE_PEDIDO FROM TB_PEDIDO WHERE NRO_PEDIDO = '" & sPedido & "'").Rows(0)(0).ToString
            ' Both notes fall after the exported period, yet the test expects both keys in the
            ' file.
            Executa("INSERT INTO TB_PEDIDO_PRODUTO (COD_LOJA, IDE_PEDIDO, NRO_PEDIDO, COD_PRODUTO, DSC_PRODUTO, QTA_PEDIDA, QTA_ATENDIDA, QTA_PENDENTE, QTA_EMBALAGEM, NRO_CFOP) " &
                    "VALUES ('0001', @IDE, @PED, '7891000000615', 'PEDIDO TESTE', 10, 10, 0, 1, '1102') " &
                    "INSERT INTO TB_NOTA (COD_LOJA, COD_RELACIONA, NRO_NOTA, NRO_CNPJ, DTA_HRA_NOTA, DTA_EMISSAO, IDE_PEDIDO, KEY_ELETRONICA) VALUES " &
                    "('0001', '1', @PED, '1', @D1, @D1, @IDE, 'CHAVE1'), ('0001', '1', @PED2, '1', @D2, @D2, @IDE, 'CHAVE2')",
                    "@IDE", CInt(sIde), "@PED", sPedido, "@PED2", sPedido & "B", "@D1", Date.Today.AddDays(1), "@D2", Date.Today.AddDays(2))
            ' The expected name is the store code followed by the period's start and end as
            ' yyyyMMdd, both today here.
            Dim sGerado As String = Path.Combine(Arquivo("ims"), "IMS_PEDIDO_0001_" & sDia & "_" & sDia & ".txt")
            Directory.CreateDirectory(Arquivo("ims"))
            Try
                Abrir(Liberado(), Botao("ConfiguracaoButton"), Pronta(Of EvteVik.FormManutencao)(Sub(f) Passos.Clica(f, "ExportarButtonRedim")),
                      Pronta(Of EvteVik.FormExportar)(Sub(oTela)
                                                          Passos.Controle(Of ComboBox)(oTela, "TipoComboBox").SelectedItem = "IMS Health"
                                                          Passos.Tecla(oTela, Keys.F12)
                                                      End Sub),
                      Passos.Em(Of Almevik.FormDat002)(Sub(oData)
                                                           oData.InicioMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                           oData.FinalMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                           Passos.Tecla(oData.FinalMaskedTextBox, Keys.Enter)
                                                       End Sub),
                      Function(oTopo)
                          ' Returning False here leaves the step waiting until a message box is on
                          ' top.
                          If Passos.Mensagem(oTopo) Is Nothing Then Return False
                          Assert.Contains(sGerado, Passos.Mensagem(oTopo))
                          Return Passos.Responde(Passos.Mensagem(oTopo), "OK")(oTopo)
                      End Function,
                      Fecha(Of EvteVik.FormExportar)(), Fecha(Of EvteVik.FormManutencao)(), Sair())
                ' Only lines that start with this order's number and IDE are checked, so other
                ' data in the file is ignored.
                Dim aLinhas As String() = File.ReadAllLines(sGerado).Where(Function(l) l.StartsWith(sPedido & ";" & sIde & ";")).ToArray
                ' Header lines hold ";PDV;" and end in a note key. Sorting means the notes' order
                ' in the file does not matter.
                Assert.Equal({"CHAVE1", "CHAVE2"}, aLinhas.Where(Function(l) l.Contains(";PDV;")).Select(Function(l) l.Split(";"c).Last).OrderBy(Function(s) s))
                ' The item must appear once even though two notes point at the order.
                Assert.Single(aLinhas, Function(l) l.EndsWith(";7891000000615;PEDIDO TESTE"))
            Finally
                ' All IMSHEALTH settings are removed along with the order's notes, items and
                ' header.
                Executa("DELETE FROM TB_NOTA WHERE IDE_PEDIDO = @IDE DELETE FROM TB_PEDIDO_PRODUTO WHERE IDE_PEDIDO = @IDE DELETE FROM TB_PEDIDO WHERE IDE_PEDIDO = @IDE " &
                        "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'IMSHEALTH'", "@IDE", CInt(sIde))
            End Try
        End Sub

    End Class

End Namespace
