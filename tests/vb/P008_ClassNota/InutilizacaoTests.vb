' Runs the voiding path of clsInvoicy.Executar_ADM through its screen for number 60, answering
' each dialog in the order it comes up, then checks the row written to TB_NFE. The row for 60 is
' deleted first, so the final single-row check depends on this run alone.
Imports ClassNota
Imports Xunit

Namespace P008

    Partial Public Class NotaTests

        ''' <summary>
        ''' Adm → Inutilização of a number the store never issued, typed on FormCancelInutiNFe: the
        ''' service voids it and the number is recorded in TB_NFE with the voided status.
        ''' </summary>
        <Fact>
        Public Sub NumeroInutilizadoGravadoNaNfe()
            Dim strResposta As New ClassPublicas.strResposta With {.Status = "", .Msg = ""}
            Dim oEnvio As ClassPublicas.strEnvio = Envio("", "", "")
            oLoja.Executa("DELETE FROM TB_NFE WHERE NRO_NFE = '60'")
            ' Two responders are listed for the success message, one for each time it appears. The
            ' confirmation text must match exactly, tabs and carriage returns included.
            P043.Passos.Executar(Sub() clsInvoicy.Executar_ADM(Nothing, Auxiliares.clsEnum.ToDescriptionFromEnum(clsInvoicy.enum_ADM.Inutilizacao), 3, oEnvio, strResposta),
                P043.Passos.Em(Of FormCancelInutiNFe)(Sub(f)
                                                          P043.Passos.Controle(Of TextBox)(f, "NotaInicialTextBox").Text = "60"
                                                          P043.Passos.Clica(f, "F12Button")
                                                      End Sub),
                P043.Passos.Responde("Confirma Inutilização da Nota:" & vbCr & "Modelo" & vbTab & ": 55" & vbCr & "Série " & vbTab & ": 1" & vbCr & "Número" & vbTab & ": 60", "Yes"),
                P043.Passos.Responde("Inutilização Efetuada com Sucesso !", "OK"),
                P043.Passos.Responde("Inutilização Efetuada com Sucesso !", "OK"),
                P043.Passos.Em(Of FormCancelInutiNFe)(Sub(f) P043.Passos.Clica(f, "F9Button")))
            Dim drNfe As DataRow = Assert.Single(oLoja.Ler("SELECT STS_NFE, NRO_SERIE, NRO_MODELO FROM TB_NFE WHERE NRO_NFE = '60'").Rows.Cast(Of DataRow))
            ' Status, series and model are trimmed and joined so that one comparison checks all
            ' three: I, 1 and 55.
            Assert.Equal("I|1|55", drNfe(0).ToString.Trim & "|" & drNfe(1).ToString.Trim & "|" & drNfe(2).ToString.Trim)
        End Sub

    End Class

End Namespace
