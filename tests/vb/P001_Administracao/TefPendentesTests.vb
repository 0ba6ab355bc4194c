' Seeds four active TEF rows, each with a configuration section holding request and response
' folders, a file name and a timer. It then opens FormAdm on the first TEF administrative entry
' and posts an F12 click. Passos counts the rows of the TEF chooser and cancels it, closes the
' message display and cancels FormAdm. The Finally removes the TEF rows and every "TEF "
' configuration section even when a step fails, and the count is asserted only after that cleanup.
Imports System.IO
Imports Administracao
Imports Tests.P043
Imports Xunit

Namespace P001

    Partial Public Class AdministracaoTests

        ''' <summary>
        ''' TEF → Administrativo with SiTef, PayGo, ConvCard and VPOSPIX active, F12 clicked on the display: 018's pending
        ''' check goes through every active TEF (VPOSPIX, which has no pending transactions, last) and its waiting window
        ''' ends, so the administrative function offers the four TEFs to choose from.
        ''' </summary>
        <Fact>
        Public Sub TefPendentesDeVariosTefsTerminaEOfereceOsTefs()
            Terminal("0", "S")
            oLoja.Executa("DELETE FROM TB_TEF")
            ' Each pair is a TEF code and its name. The name also names the configuration section
            ' ("TEF " plus the name) and the folder under the store folder.
            For Each aTef As String() In {({"C", "SITEF"}), ({"D", "PAYGO"}), ({"V", "CONVCARD"}), ({"P", "VPOSPIX"})}
                oLoja.Executa("INSERT INTO TB_TEF (COD_LOJA, COD_TEF, DSC_TEF, STATUS_TEF, DSC_DESCRICAO, DTA_ULT_ALTERACAO) VALUES ('0001', @C, @D, 'A', 'REDE TESTE', GETDATE())", "@C", aTef(0), "@D", aTef(1))
                Dim sPasta As String = Path.Combine(oLoja.Pasta, aTef(1)) & Path.DirectorySeparatorChar
                For Each aChave As String() In {({"REQ", sPasta & "req" & Path.DirectorySeparatorChar}), ({"RESP", sPasta & "resp" & Path.DirectorySeparatorChar}), ({"ARQUIVO", "intpos.001"}), ({"TIMER", "10"})}
                    ' Only the resp folder is created; the call repeats on every inner pass but
                    ' changes nothing once the folder exists.
                    Directory.CreateDirectory(sPasta & "resp")
                    ' With "W" the four keys are written. The Finally later deletes them from
                    ' TB_CONFIGURACAO by the "TEF %" section pattern.
                    Almevik.ProPublicas.Configuracao(Nothing, "TEF " & aTef(1), aChave(0), aChave(1), Almevik.ProPublicas.ConfiguracaoEnum.SeteShop, "", "0001", Auxiliares.Auxiliar.TipoConexao.Local, "W")
                Next
            Next
            ' -1 remains if the chooser never opens, so the final assert fails on a value no grid
            ' can produce.
            Dim iTefs As Integer = -1
            Try
                Passos.Executar(Sub() Call New FormAdm().ShowDialog(),
                                Passos.Em(Of FormAdm)(Sub(f)
                                                          Passos.Controle(Of ComboBox)(f, "AdmComboBox").SelectedItem = "TEF"
                                                          Passos.Controle(Of ListBox)(f, "AdmListBox").SelectedIndex = 0
                                                          Dim oBotao As Button = Passos.Controle(Of Button)(f, "F12Button")
                                                          ' The click is posted with BeginInvoke, so this step
                                                          ' returns before the pending check and its modal
                                                          ' windows start. A direct click would block here
                                                          ' until they closed.
                                                          f.BeginInvoke(New Action(Sub() Teclado.Clica(oBotao, oBotao.ClientRectangle)))
                                                      End Sub),
                                Passos.Em(Of wfrmBrowse.frmBrowse)(Sub(f)
                                                                       ' The grid is counted before the cancel is posted,
                                                                       ' while it still holds one row per active TEF.
                                                                       iTefs = f.dtGrid.Rows.Count
                                                                       f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))
                                                                   End Sub),
                                Passos.Em(Of wfrmMsgRetorno.frmMsgDisplay)(Sub(f) f.BeginInvoke(New Action(Sub() f.Close()))),
                                Passos.Em(Of FormAdm)(Sub(f) f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))))
            Finally
                oLoja.Executa("DELETE FROM TB_TEF DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO LIKE 'TEF %'")
            End Try
            ' All four seeded TEFs must be offered; a count of -1 means the chooser never
            ' appeared.
            Assert.Equal(4, iTefs)
        End Sub

    End Class

End Namespace
