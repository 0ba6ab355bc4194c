Imports System.IO
Imports Auxiliares.Publicas
Imports Tests.P043
Imports Xunit

Namespace P036

    ''' <summary>
    ''' The NCM import (CadNcm, a program of its own): the sheet PLANILHA1 of each file that the
    ''' CadastraNcm/Path setting lists is read, and each row registers its NCM and CEST and sets the
    ''' product's NCM and group, against the SQL Server stand-in.
    ''' </summary>
    Public Class CadNcmTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            oLoja.Executa("DELETE FROM TB_CEST DELETE FROM TB_CLASSIFICACAO DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO LIKE '36%' " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_GRUPO_PRODUTO) VALUES ('3601', 'ZINCO', 'XX') " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_GRUPO_PRODUTO) VALUES ('3602', 'ACIDO FOLICO', 'XX') " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_GRUPO_PRODUTO) VALUES ('3603', 'VITAMINA C', 'XX')")
            ' Codes 00 to 09 are taken, so the next ones are 0A, 0B, 0C.
            For i As Integer = 0 To 9
                oLoja.Executa("INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO) VALUES (@COD, @DSC)", "@COD", "0" & i, "@DSC", "OUTRA" & i)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oLoja.Dispose()
        End Sub

        Private Sub Importar(ByVal sArquivo As String, ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            objINI.VarIni("CadastraNcm", "Path", sArquivo, Path.Combine(oLoja.Pasta, "online.ini"), "W")
            Using oForm As New CadNcm.FormCadNcm
                Passos.Executar(Sub() oForm.ShowDialog(), aPassos)
            End Using
        End Sub

        Private Function Produto(ByVal sCodigo As String) As String
            Dim dt As DataTable = oLoja.Ler("SELECT COD_CLASSIFICACAO, COD_GRUPO_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @P", "@P", sCodigo)
            Return dt.Rows(0)(0).ToString & "/" & dt.Rows(0)(1).ToString
        End Function

        <Fact>
        Public Sub ImportaNcmCestEGrupoDosProdutos()
            Using oPlanilha As Stream = GetType(CadNcmTests).Assembly.GetManifestResourceStream("P036.ncm.xlsx"),
                  oCopia As Stream = File.Create(Path.Combine(oLoja.Pasta, "ncm.xlsx"))
                oPlanilha.CopyTo(oCopia)
            End Using

            Importar("ncm.xlsx")

            ' New NCMs take the next free codes in the order of the descriptions (ACIDO FOLICO,
            ' DESCONHECIDO, VITAMINA C); the row without a barcode is left out.
            Dim dt As DataTable = oLoja.Ler("SELECT DSC_CLASSIFICACAO, COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO NOT LIKE 'OUTRA%' ORDER BY COD_CLASSIFICACAO")
            Assert.Equal({"30049011=0A", "30041011=0B", "30049099=0C"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "=" & r(1).ToString))
            ' "N" is group NE, "+" PO; an unknown mark leaves the product's group.
            Assert.Equal("0A/NE", Produto("3602"))
            Assert.Equal("0C/PO", Produto("3601"))
            Assert.Equal("0C/XX", Produto("3603"))
            dt = oLoja.Ler("SELECT COD_CEST, DSC_CEST, COD_CLASSIFICACAO FROM TB_CEST")
            Assert.Equal({"1|1300100|0C"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & r(1).ToString & "|" & r(2).ToString))
        End Sub

        <Fact>
        Public Sub ArquivoAusenteAvisaEFecha()
            Importar("nada.xlsx", Passos.Responde("Não Foi Possível Encontrar o Arquivo:" & vbCrLf & CurDir() & "\nada.xlsx", "OK"))

            Assert.Equal(0, oLoja.Ler("SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO NOT LIKE 'OUTRA%'").Rows.Count)
        End Sub

    End Class

End Namespace
