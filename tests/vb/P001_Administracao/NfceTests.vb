' Drives the administrative cancellation of an NFC-e from end to end. It seeds an NFC-e terminal,
' empties TB_CFEC and sets the store's state, then issues a one-item sale through FormNfce to
' obtain an access key. Passos then walks FormAdm, FormCfe, the confirmation prompts and
' FormJustificativa in the order they appear. Afterwards the test checks the sale's TB_CFEC row,
' the stored XML and the printer text file against that key. The key must be read after FormNfce
' closes, because every later assert compares against it.
Imports System.IO
Imports Administracao
Imports Tests.P043
Imports Xunit

Namespace P001

    Partial Public Class AdministracaoTests

        ''' <summary>
        ''' Operação → Adm → NFCe → Cancelamento on an NFC-e terminal (printer "0", model 65): the sale 0000123, whose NFC-e the
        ''' terminal's printer issued as 004's checkout has it (FormNfce), picked by its number in FormCfe and cancelled with a
        ''' justification: the document cancelled, the cancellation printed and the sale's TB_CFEC row marked cancelled.
        ''' </summary>
        <Fact>
        Public Sub NfceDaVendaCanceladaPelaAdm()
            ' One batch: TB_CFEC is emptied so the only row for sale 0000123 is the one FormNfce
            ' writes below. The state row is inserted only when it is missing, so a rerun against
            ' the same database does not add it twice.
            oLoja.Executa("INSERT INTO TB_TERMINAL (COD_LOJA, COD_TERMINAL, DSC_TERMINAL, COD_IMPRESSORA_FISCAL, FLG_TIPO_TERMINAL, NRO_SERIE, NRO_MODELO, IDE_PORTA, QTD_VIAS_CUPOM) " &
                          "VALUES ('0001', '01', 'CAIXA 1', '0', 'G', '001', '65', '1', 1) DELETE FROM TB_CFEC " &
                          "UPDATE TB_EMPRESAS SET UF = 'SP', NRO_CNPJ = '11222333000181' WHERE COD_LOJA = '0001' " &
                          "IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'SP') INSERT INTO TB_UF (UF, DSC_UF, COD_UF) VALUES ('SP', 'SAO PAULO', '35')")
            ' The shared store code is emptied before VerDadosInicial runs, so it starts with no
            ' store selected. The assert stops the test at this point if the initial data can't be
            ' loaded.
            Almevik.ProPublicas.sCodLoja = String.Empty
            Assert.True(Almevik.ProPublicas.VerDadosInicial(Nothing, New Conexao.Util.Server, Conexao.GenericCommand.GenericConnection, False, False, Almevik.ProPublicas.sCodLoja, True))
            Dim fNfce As New ImpressoraFiscal.FormNfce(Auxiliares.Auxiliar.TipoConexao.Local, "01")
            ' The sale number 0000123 is the one that FormCfe must find below when only "123" is
            ' typed.
            fNfce._strVenda = New Almevik.ProPublicas.VendaNfcE With {.sNroVda = "0000123", .sDtaVda = Date.Now.ToString("yyyyMMdd HH:mm:ss"), .sFlgAcrDesc = "D$", .sVlrAcrDesc = "0.00", .indPres = "1"}
            fNfce._strNfce = New Almevik.ProPublicas.DadosNfcE With {.sNumSerie = "001", .sNumModelo = "65", .sTpMov = "V"}
            fNfce._strProduto = New List(Of ImpressoraFiscal.Nfce.ProdutoNfcE) From {New ImpressoraFiscal.Nfce.ProdutoNfcE With {.sCodPrd = "400", .sDscPrd = "DIPIRONA 500MG", .sQtd = "1", .sVlrUnitario = "10,00", .sVlrDesconto = "0,00", .sUnidade = "UN"}}
            fNfce._strPagamento = New List(Of ImpressoraFiscal.Nfce.PagamentoNFCe) From {New ImpressoraFiscal.Nfce.PagamentoNFCe With {.sTpPgto = "01", .sVlrPgto = "10.00", .dValor = 10D}}
            ' Passos.Executar is given no steps, so FormNfce runs on its own. _bFinalizou must be
            ' True before its access key is worth keeping.
            Passos.Executar(Sub() fNfce.ShowDialog())
            Assert.True(fNfce._bFinalizou)
            Dim sChave As String = fNfce._strNfce.sChaveAcesso

            ' Passos handles each window or message in the listed order as it opens. The step
            ' after FormCfe waits until F12 is enabled, which shows the typed sale has been
            ' loaded, and only then clicks it. The two message answers must match the prompt texts
            ' exactly, including the line breaks.
            Passos.Executar(Sub() Call New FormAdm().ShowDialog(),
                            Passos.Em(Of FormAdm)(Sub(f)
                                                      Assert.Equal("NFCe", Passos.Controle(Of ComboBox)(f, "AdmComboBox").Text)
                                                      ' The cancellation entry is chosen through the
                                                      ' FormAdm.Nfce value, not a literal index, so the
                                                      ' selection follows that enumeration.
                                                      Passos.Controle(Of ListBox)(f, "AdmListBox").SelectedIndex = FormAdm.Nfce.CancelamentoNfe
                                                      Passos.Clica(f, "F12Button")
                                                  End Sub),
                            Passos.Em(Of FormCfe)(Sub(f)
                                                      ' Enter in VendaTextBox starts the lookup of the
                                                      ' typed number.
                                                      Passos.Controle(Of TextBox)(f, "VendaTextBox").Text = "123"
                                                      Passos.Tecla(Passos.Controle(Of TextBox)(f, "VendaTextBox"), Keys.Enter)
                                                  End Sub),
                            Function(f) TypeOf f Is FormCfe AndAlso Passos.Controle(Of Button)(f, "F12Button").Enabled AndAlso Passos.Em(Of FormCfe)(Sub(c) Passos.Clica(c, "F12Button"))(f),
                            Passos.Responde("Nesta Opção Não é Realizada o Retorno no Estoque e Valores de Caixa." & vbCrLf & "Confirma Mesmo Assim ?", "Yes"),
                            Passos.Responde("Informa Justificativa ?", "Yes"),
                            Passos.Em(Of FormJustificativa)(Sub(f)
                                                                Passos.Controle(Of TextBox)(f, "JustificativaTextBox").Text = "Cliente desistiu da compra"
                                                                Passos.Clica(f, "F12Button")
                                                            End Sub),
                            Passos.Responde("Confirma Cancelameto ?" & vbNewLine, "Yes"),
                            Passos.Em(Of FormAdm)(Sub(f) f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))))

            ' Rows(0) throws when no row exists, so this line also proves that FormNfce wrote a
            ' TB_CFEC row for the sale.
            Dim drNfce As DataRow = oLoja.Ler("SELECT STS_CFEC, KEY_CANCELAMENTO FROM TB_CFEC WHERE NRO_VENDA = '0000123'").Rows(0)
            Assert.Equal("C", drNfce("STS_CFEC").ToString.Trim)
            ' KEY_CANCELAMENTO must hold the access key that FormNfce produced, not a new one.
            Assert.Equal(sChave, drNfce("KEY_CANCELAMENTO").ToString.Trim)
            ' The XML sits under the store folder in NFCe\01, 01 being the terminal code, and is
            ' named by the access key.
            Dim sXml As String = File.ReadAllText(Path.Combine(oLoja.Pasta, "NFCe", "01", sChave & ".xml"))
            Assert.Contains("<situacao>cancelada</situacao>", sXml)
            Assert.Contains("<xJust>Cliente desistiu da compra</xJust>", sXml)
            ' The printer output is read with the system's default encoding, because the expected
            ' text is compared as the printer file holds it.
            Assert.Contains("CANCELAMENTO DE NFC-e", File.ReadAllText(Path.Combine(oLoja.Pasta, "Impressora.txt"), Text.Encoding.Default))
        End Sub

    End Class

End Namespace
