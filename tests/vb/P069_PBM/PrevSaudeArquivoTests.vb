' Checks the sale request file that PrevSaude writes for one item: the constructor points the send
' and reply folders into the test store's folder, the test places one medicine on the
' authorisation confirmation, and it cuts the written file's second line into fields to confirm
' that the price is stored in cents.
Imports System.IO
Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>
    ''' PrevSaude's file form (PBM "S"): the sale request that FormPrevSaude writes into the terminal's send folder,
    ''' set under PREVSAUDE / ENVIO and RESPOSTA.
    ''' </summary>
    Public Class PrevSaudeArquivoTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            For Each sChave As String In {"ENVIO", "RESPOSTA"}
                ' Each key gets its own subfolder named after it, so the request lands in
                ' Pasta\ENVIO, the folder the test reads back.
                Almevik.ProPublicas.Configuracao(Nothing, "PREVSAUDE", sChave, Path.Combine(oLoja.Pasta, sChave), Almevik.ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, "01", "0001", Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Removes every PREVSAUDE setting so the folders of this store do not leak into
            ' another test class.
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) = 'PREVSAUDE'")
            oLoja.Dispose()
        End Sub

        ''' <summary>An item sold at a whole price, 12: its line carries the price in cents, 0001200.</summary>
        <Fact>
        Public Sub VendaLevaOPrecoEmCentavos()
            PrevSaude.Configuracao("01")
            Dim oItem As New ClassPBM.Medicamento
            oItem.strItemPrevSaude.sCOD_EAN = "7891000000019"
            oItem.strItemPrevSaude.dQTDE = 1D
            oItem.strItemPrevSaude.dPRD_PLOJA = 12D
            oItem.strItemPrevSaude.sPRD_CAT_COD = "1"
            oItem.strItemPrevSaude.sDsPrd = "LOSARTANA 50MG"
            PrevSaude._strConfirmacaoAutorizacao = New ClassPBM.ConfirmacaoAutorizacao
            PrevSaude._strConfirmacaoAutorizacao.strPrevSaude.strItem = New List(Of ClassPBM.Medicamento) From {oItem}
            PrevSaude._strEnvio = New PrevSaude.GeralEnvio With {.sIdeFuncao = CStr(PrevSaude.IdeFuncao.Venda)}
            Assert.True(PrevSaude.SolicitacaoPrevSaude())
            ' Index 1 is the file's second line, the item line; the file name is the one the
            ' request left in _sNomeArquivo.
            Dim sItem As String = File.ReadAllLines(Path.Combine(oLoja.Pasta, "ENVIO", PrevSaude._sNomeArquivo))(1)
            ' The first 13 characters are the EAN and the next two read "01"; the price 12 becomes
            ' 12 × 100 = 1200 cents, padded with zeros to seven characters, 0001200, at offset 15.
            Assert.Equal("7891000000019 01 0001200", sItem.Substring(0, 13) & " " & sItem.Substring(13, 2) & " " & sItem.Substring(15, 7))
        End Sub

    End Class

End Namespace
