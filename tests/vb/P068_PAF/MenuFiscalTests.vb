' Runs the identified-sales export the way a user reaches it. The test turns store 0001 into a São
' Paulo store with one customer and one finished sale on 2 April 2024, installs a fresh signing
' key through PafTests.Chaves and picks terminal 01 in online.ini. It then presses Alt+F, takes
' the menu item second from the bottom, types April 2024 into the period form and presses F12. The
' file is checked byte for byte as ISO-8859-1 and against the key's modulus.
Imports System.IO
Imports System.Numerics
Imports System.Text
Imports Tests.P043
Imports Xunit

Namespace P068

    ''' <summary>The fiscal menu opened from the program's menu by a store of a PAF-ECF state (SP).</summary>
    Public Class MenuFiscalTests
        Inherits P060.Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' Alt+F, the terminal of online.ini [MENU FISCAL] taken, Vendas Identificadas pelo CPF/CNPJ chosen and April 2024 typed on the
        ''' display: the file of the month's identified sales, in one byte a character with no byte-order mark, signed.
        ''' </summary>
        <Fact>
        Public Sub AltFGeraAsVendasIdentificadas()
            ' The modulus is taken before generation, so the check uses the same key written into
            ' the working folder.
            Dim n As BigInteger = PafTests.Chaves(sPasta)
            Executa("UPDATE TB_EMPRESAS SET UF = 'SP', NRO_CNPJ = '11222333000181', DSC_RAZAO_SOCIAL = 'FARMÁCIA CENTRO', DSC_INSCRICAO_ESTADUAL = '123456' WHERE COD_LOJA = '0001' " &
                    "INSERT INTO TB_TERMINAL (COD_TERMINAL, COD_LOJA, DSC_TERMINAL, FLG_TIPO_TERMINAL, COD_IMPRESSORA_FISCAL) VALUES ('01', '0001', 'CAIXA 1', 'F', '1') " &
                    "INSERT INTO TB_PAF (COD_LOJA, COD_TERMINAL, NRO_CNPJ_DESENVOLVEDOR, DSC_DENOMINACAO_DESENVOLVEDORA, NRO_LAUDO_PAF, DSC_LAUDO_PAF, DSC_VERSAO_PAF) VALUES ('0001', '01', '99888777000166', 'DESENVOLVEDORA', 'LAUDO01', 'SISTEMA', '2.0') " &
                    "INSERT INTO TB_CLIENTE (COD_CLIENTE, RAZAO_SOCIAL, NOME_FANTASIA, DTA_INCLUSAO, COD_TIPO_CLIENTE, STATUS_CLIENTE, SENHA, FLAG_GERA_COD_DEPENDENTE, CNPJ_CPF) VALUES ('0000001', 'MARIA', 'MARIA', @DATA, 1, 'A', '', 'N', '12345678909') " &
                    "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_TERMINAL) VALUES ('0000001', '20240402 10:00:00', '0001', 'F', 10.5, '01') " &
                    "INSERT INTO TB_DADOS_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, FLG_DADOS_VENDAS, COD_CLIENTE) VALUES ('0000001', '20240402 10:00:00', '0001', 'F', 'V', '0000001')", "@DATA", Date.Today)
            ' Writes Terminal=01 under [MENU FISCAL], matching the terminal inserted above.
            Auxiliares.Publicas.objINI.VarIni("MENU FISCAL", "Terminal", "01", Arquivo("online.ini"), "W")
            ' The first step waits until the menu's list is filled, then End, Up and Return choose
            ' the item second from the bottom.
            Abrir(Liberado(), Teclas("alt+f"),
                  Function(oTopo) TypeOf oTopo Is PAF.FormMenuFiscal AndAlso Passos.Controle(Of ListBox)(oTopo, "MenuListBox").Items.Count > 0 AndAlso
                                  Passos.Em(Of Form)(Sub(f) Teclado.Envia(f, "End", "Up", "Return"))(oTopo),
                  Passos.Em(Of PAF.FormPaf022)(Sub(f) Teclado.Envia(f, "End", "shift+Home", "BackSpace", "0", "4", "2", "0", "2", "4", "F12")),
                  Passos.Responde("Arquivo " & sPasta & "\COTEPE\VDACPF2024040120240430.TXT Gerado!", "OK"),
                  Passos.Em(Of PAF.FormMenuFiscal)(Sub(f) Passos.Clica(f, "F9Button")),
                  SairSob())
            Dim sArquivo As String = Arquivo(Path.Combine("COTEPE", "VDACPF2024040120240430.TXT"))
            ' Read as ISO-8859-1 so that "Á" in FARMÁCIA is one byte, as the export writes it; the
            ' split is on CRLF only.
            Dim aLinhas() As String = Encoding.GetEncoding("ISO-8859-1").GetString(File.ReadAllBytes(sArquivo)).Split({vbCrLf}, StringSplitOptions.None)
            Assert.Equal("Z111222333000181" & "123456".PadRight(14) & Space(14) & "FARMÁCIA CENTRO".PadRight(50), aLinhas(0))
            ' The first 46 characters are Z4, CPF 12345678909 padded to 14 digits, 10.5 written as
            ' 1050 padded to 14 digits, and the first and last sale dates (both 2 April).
            Assert.Equal("Z40001234567890900000000001050" & "2024040220240402", aLinhas(3).Substring(0, 46))
            Assert.StartsWith("Z911222333000181", aLinhas(4))
            PafTests.ConfereEAD(sArquivo, n)
        End Sub

    End Class

End Namespace
