Imports System.IO
Imports Almevik
Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>
    ''' The ElloMais program (PBM "M") as the point of sale runs it through ClassPBM, against the
    ''' service stand-in (stubs/ElloMais) started on a free loopback port for each test, with two
    ''' customers named SILVA and one product at 20 % off; the section "ElloMais" points the program at it.
    ''' </summary>
    Public Class ElloMaisTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private Const COBERTO As String = "7891000000031"
        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oServico As Process
        ''' <summary>
        ''' A GUID in the name keeps concurrent or repeated runs from sharing one file.
        ''' </summary>
        Private ReadOnly sPrograma As String = Path.Combine(Path.GetTempPath(), "ellomais_" & Guid.NewGuid.ToString("N") & ".json")

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            ' Two of the three customer names contain SILVA, so a search for "silva" expects
            ' exactly two matches. The second match carries the CPF that the first test expects
            ' back as the card.
            File.WriteAllText(sPrograma, "{""clientes"":[{""nome"":""ANA SILVA"",""numero_cartao"":""5000001"",""cpf"":""52998224725"",""telefone"":"""",""endereco"":""""}," &
                              "{""nome"":""JOSE DA SILVA"",""numero_cartao"":""5000002"",""cpf"":""11144477735"",""telefone"":""1133334444"",""endereco"":""RUA A, 1""}," &
                              "{""nome"":""PEDRO SOUZA"",""numero_cartao"":""5000003"",""cpf"":""39053344705"",""telefone"":"""",""endereco"":""""}]," &
                              """produtos"":[{""ean"":""" & COBERTO & """,""desconto"":20}]}")
            ' Arguments are the port, the token saved below and the quoted path of the customer
            ' file; the quotes keep a path with spaces as one argument.
            oServico = P021Banco.StandIn.Iniciar("ElloMais", iPorta & " tk-ello """ & sPrograma & """")

            ' As the settings screen (FormConfigPBM) saves them.
            Grava("URL", "http://127.0.0.1:" & iPorta & "/")
            Grava("Token", "tk-ello")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                oServico.Kill()
                oServico.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            ' Deleted only after the process is stopped, once the process no longer uses the file.
            File.Delete(sPrograma)
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) = 'ELLOMAIS'")
            oLoja.Dispose()
        End Sub

        Private Shared Sub Grava(ByVal sChave As String, ByVal sValor As String)
            ' Writes one key of the store's ElloMais section with mode "W" over the conWSPBM
            ' connection.
            ProPublicas.Configuracao(Nothing, "ElloMais", sChave, sValor, ProPublicas.ConfiguracaoEnum.enumAguarde, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.conWSPBM, "W")
        End Sub

        ''' <summary>The pre-authorisation of a sale with no card given, which opens the customer search.</summary>
        Private Shared Function PreAutoriza(ByVal ParamArray aPassos() As Func(Of Form, Boolean)) As ClassPBM.ConfirmacaoAutorizacao
            ' No card is given, which sends the pre-authorisation to the customer search; the
            ' terminal and the seller are fixed.
            Dim strPar As New ClassPBM.Solicitacao With {.sCodTerminal = "1", .sCodVendedorSistema = "ADMIN", .strItemPadrao = New List(Of ClassPBM.MedicamentoPadrao)}
            strPar.strItemPadrao.Add(New ClassPBM.MedicamentoPadrao With {.sCodEAN = COBERTO, .sCodPrd = COBERTO, .sDscPrd = "LOSARTANA 50MG", .iSequencial = 1,
                                     .dQtdSolicitada = 2, .dVlrPrcAtUnit = 10D, .dVlrPrdDscUnit = 10D})
            Dim strAut As New ClassPBM.ConfirmacaoAutorizacao
            ' PreAutorizacao fills strAut by reference, and strAut is returned whether the sale
            ' was authorised or abandoned.
            P043.Passos.Executar(Sub() Call New ClassPBM().PreAutorizacao(Nothing, ClassPBM.ELLOMAIS, strPar, strAut, ""), aPassos)
            Return strAut
        End Function

        Private Shared Function Busca(ByVal sNome As String) As Func(Of Form, Boolean)
            ' Step for the customer search screen: types the name and confirms with F12.
            Return P043.Passos.Em(Of FormPSBuscarCliente)(Sub(f)
                                                              P043.Passos.Controle(Of TextBox)(f, "TextBoxBeneficiario").Text = sNome
                                                              P043.Passos.Clica(f, "F12Button")
                                                          End Sub)
        End Function

        ''' <summary>
        ''' A search by name lists the customers found; the second one chosen opens the sale on his
        ''' card, and the product gets the program's discount.
        ''' </summary>
        <Fact>
        Public Sub BuscaPorNomeAbreAVendaDoClienteEscolhido()
            Dim lsNomes As New List(Of String)
            Dim strAut = PreAutoriza(Busca("silva"),
                                     P043.Passos.Em(Of FormBuscarClienteExibir)(Sub(f)
                                                                                    Dim oCombo = P043.Passos.Controle(Of ComboBox)(f, "ComboBoxConveniado")
                                                                                    ' Captured before the choice, so the assertion sees
                                                                                    ' every customer the search listed.
                                                                                    lsNomes.AddRange(oCombo.Items.Cast(Of String))
                                                                                    ' Index 1 picks the second match, whose CPF comes
                                                                                    ' back as sCartao.
                                                                                    oCombo.SelectedIndex = 1
                                                                                    P043.Passos.Clica(f, "F12Button")
                                                                                End Sub),
                                     P043.Passos.Responde("Pagamento em Crediário/Convênio ?", "No"),
                                     P043.Passos.Em(Of FormAutorizarVendaExibir)(Sub(f) P043.Passos.Clica(f, "F12Button")))
            Assert.Equal({"ANA SILVA", "JOSE DA SILVA"}, lsNomes)
            Assert.True(strAut.bTrnOk, strAut.sMsg)
            Assert.Equal("7001", strAut.sNroAutorizacao)
            Assert.Equal("11144477735", strAut.sCartao)
            Dim oItem = strAut.strItemPadrao.Single
            Assert.Equal({"M", "0"}, {oItem.sCOD_ADMINISTRADOR, oItem.sStatus})
            ' Worked example: 2 units at 10 make 20, the 20 % discount is 4, and the net is 20 − 4
            ' = 16.
            Assert.Equal({20D, 4D, 16D}, {oItem.dDescontoPercentual, oItem.dDescontoValor, oItem.dVlrPrdLiq})
        End Sub

        ''' <summary>A name nobody holds: the search says so and stays open; leaving it abandons the sale, as the operator is told.</summary>
        <Fact>
        Public Sub NomeSemClienteDizQueNaoAchou()
            Dim lsMsg As New List(Of String)
            Dim strAut = PreAutoriza(Busca("oliveira"),
                                     P043.Passos.Em(Of FormMsg)(Sub(f)
                                                                    ' The first message comes from the empty search; the
                                                                    ' search screen stays open afterwards until F9
                                                                    ' leaves it.
                                                                    lsMsg.Add(f.rtMensagem.Text)
                                                                    f.DialogResult = DialogResult.OK
                                                                End Sub),
                                     P043.Passos.Em(Of FormPSBuscarCliente)(Sub(f) P043.Passos.Clica(f, "F9Button")),
                                     P043.Passos.Em(Of FormMsg)(Sub(f)
                                                                    lsMsg.Add(f.rtMensagem.Text)
                                                                    f.DialogResult = DialogResult.OK
                                                                End Sub))
            ' The second message reports the abandonment, code -2, and the same text ends up in
            ' sMsg.
            Assert.Equal({"Nenhum Beneficiário Localizado !", "-2 - Abandonado Pelo Usuário"}, lsMsg)
            Assert.False(strAut.bTrnOk)
            Assert.Equal("-2 - Abandonado Pelo Usuário", strAut.sMsg)
        End Sub

    End Class

End Namespace
