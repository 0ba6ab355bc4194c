' Opens the controlled-product register the way the product screen does and checks what F12 saves
' and refuses. The constructor seeds two products: Produto, not yet controlled, and Outro, already
' controlled with its own MS code. It also ensures the prescription type and book rows the combo
' boxes need, and sets pt-BR culture, which Dispose restores. Abrir hands Produto's row to the
' form and runs a responder on each window shown, Preencher fills every field, Depois posts a key
' after the responder returns, and Controlado reads back the saved row joined to its stock flag.
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports FormControl001
Imports Xunit

Namespace P042

    ''' <summary>
    ''' The controlled-product register as the product screen opens it (053 FormPro001.Comandos): the
    ''' product's code and row handed in, the dialog filled and saved with F12, bExiste read back.
    ''' </summary>
    Public Class CadControladosTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        ''' <summary>
        ''' Starts with FLAG_CONTROLE 'N' and no TB_CONTROLADO row; every test registers this one.
        ''' </summary>
        Private Const Produto As String = "7891000000011"
        ''' <summary>
        ''' Already controlled, holding MS code 1008501230017, which the refusal test reuses for
        ''' Produto.
        ''' </summary>
        Private Const Outro As String = "7891000000028"
        Private ReadOnly oLoja As Loja
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New Loja(oFixture)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            ' The products are deleted and inserted again in one batch; the prescription type and
            ' book rows are only added when missing, so a later run finds them already there.
            oLoja.Executa("DELETE FROM TB_CONTROLADO WHERE COD_PRODUTO IN (@P1, @P2) " &
                          "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN (@P1, @P2) " &
                          "DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN (@P1, @P2) " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@P1, 'DIAZEPAM 10MG 30 CP') " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@P2, 'CLONAZEPAM 2MG 20 CP') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, FLAG_CONTROLE, QTA_ESTOQUE) VALUES (@P1, '0001', 'N', 0) " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, FLAG_CONTROLE, QTA_ESTOQUE) VALUES (@P2, '0001', 'S', 0) " &
                          "INSERT INTO TB_CONTROLADO (COD_PRODUTO, COD_MS, COD_LOJA) VALUES (@P2, '1008501230017', '0001') " &
                          "IF NOT EXISTS (SELECT COD_RECEITUARIO FROM TB_RECEITUARIO WHERE COD_RECEITUARIO = 'B1') " &
                          "INSERT INTO TB_RECEITUARIO (COD_RECEITUARIO, DSC_RECEITUARIO) VALUES ('B1', 'Notificacao Azul') " &
                          "IF NOT EXISTS (SELECT COD_TIPO_LIVRO FROM TB_TIPO_LIVRO WHERE COD_TIPO_LIVRO = '1') " &
                          "INSERT INTO TB_TIPO_LIVRO (COD_TIPO_LIVRO, DSC_TIPO_LIVRO) VALUES ('1', 'Psicotropicos')",
                          "@P1", Produto, "@P2", Outro)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>Opens the register for the product as FormPro001 does; responder plays the user on each window shown.</summary>
        Private Function Abrir(ByVal responder As Action(Of Form)) As FormCadControlados
            ' Rows(0) assumes the constructor's insert exists.
            Dim dr As DataRow = oLoja.Ler("SELECT COD_PRODUTO, DSC_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @P", "@P", Produto).Rows(0)
            Dim oForm As New FormCadControlados
            With oForm
                ' Set before ShowDialog, as FormPro001 would; the form reads them once it is
                ' shown.
                ._bAdmin = True
                ._drControlados = dr
                ._sCodProduto = dr("COD_PRODUTO").ToString.Trim
            End With
            P003.Tela.Durante(Function() oForm.ShowDialog(), responder)
            Return oForm
        End Function

        ''' <summary>The key pressed once the responder has returned, so a message box it opens is answered on a later turn.</summary>
        Private Shared Sub Depois(ByVal f As Form, ByVal eTecla As Keys)
            ' Posting the key keeps the form from acting while the responder is still running.
            f.BeginInvoke(New Action(Sub() P003.Tela.Tecla(f, eTecla)))
        End Sub

        Private Shared Sub Preencher(ByVal f As Form, ByVal sMS As String)
            P003.Tela.Controle(Of TextBox)(f, "MSTextBox").Text = sMS
            P003.Tela.Controle(Of TextBox)(f, "DcbTextBox").Text = "02915"
            P003.Tela.Controle(Of TextBox)(f, "SubstanciaTextBox").Text = "DIAZEPAM"
            P003.Tela.Controle(Of TextBox)(f, "ApresentacaoTextBox").Text = "10 MG COM CT BL X 30"
            P003.Tela.Controle(Of TextBox)(f, "ListaTextBox").Text = "B1"
            P003.Tela.Controle(Of ComboBox)(f, "ReceitaComboBox").SelectedValue = "B1"
            P003.Tela.Controle(Of ComboBox)(f, "LivroComboBox").SelectedValue = "1"
            ' Typed with a decimal comma, which the pt-BR culture parses as 2.5.
            P003.Tela.Controle(Of TextBox)(f, "QtdPadraoTextBox").Text = "2,5"
            P003.Tela.Controle(Of CheckBox)(f, "BmpoCheckBox").Checked = True
        End Sub

        Private Function Controlado() As DataTable
            ' The join brings the store's FLAG_CONTROLE, so one read shows both the saved register
            ' and the stock flag.
            Return oLoja.Ler("SELECT C.*, E.FLAG_CONTROLE FROM TB_CONTROLADO C INNER JOIN TB_PRODUTO_ESTOQUE E ON E.COD_PRODUTO = C.COD_PRODUTO AND E.COD_LOJA = C.COD_LOJA WHERE C.COD_PRODUTO = @P", "@P", Produto)
        End Function

        <Fact>
        Public Sub ControladoCadastradoComF12MarcaOEstoque()
            Dim oForm = Abrir(Sub(f)
                                  ' An empty MS box marks the first pass; after saving, the box is
                                  ' filled, so later passes do nothing.
                                  If TypeOf f Is FormCadControlados AndAlso P003.Tela.Controle(Of TextBox)(f, "MSTextBox").Text = String.Empty Then
                                      Preencher(f, "1008501230025")
                                      Depois(f, Keys.F12)
                                  End If
                              End Sub)

            ' bExiste is what FormPro001 reads back after the dialog closes.
            Assert.True(oForm.bExiste)
            Dim dt As DataTable = Controlado()
            Assert.Equal(1, dt.Rows.Count)
            With dt.Rows(0)
                Assert.Equal("1008501230025", .Item("COD_MS").ToString)
                Assert.Equal("02915", .Item("COD_DCB").ToString)
                Assert.Equal("DIAZEPAM", .Item("DSC_SUBSTANCIA").ToString)
                Assert.Equal("B1", .Item("COD_RECEITUARIO").ToString)
                Assert.Equal("1", .Item("COD_TIPO_LIVRO").ToString)
                Assert.Equal("S", .Item("FLG_BMPO").ToString)
                ' 'N' because Preencher never ticks the monthly box.
                Assert.Equal("N", .Item("FLG_MENSAL").ToString)
                Assert.Equal(2.5D, CDec(.Item("QTD_PADRAO")))
                Assert.Equal("0001", .Item("COD_LOJA").ToString)
                ' Saving switches the stock flag from 'N' to 'S'.
                Assert.Equal("S", .Item("FLAG_CONTROLE").ToString)
            End With
        End Sub

        <Fact>
        Public Sub ControladoReabertoMostraOGravadoETrocaORegistroMS()
            ' The first opening saves the register, so the second opens on existing data.
            Abrir(Sub(f)
                      If TypeOf f Is FormCadControlados AndAlso P003.Tela.Controle(Of TextBox)(f, "MSTextBox").Text = String.Empty Then
                          Preencher(f, "1008501230025")
                          Depois(f, Keys.F12)
                      End If
                  End Sub)
            Dim sLido As String = Nothing, sReceita As Object = Nothing
            Dim oForm = Abrir(Sub(f)
                                  ' sLido gates the reads, so the values are captured once, before
                                  ' the new MS code is typed.
                                  If TypeOf f Is FormCadControlados AndAlso sLido Is Nothing Then
                                      sLido = P003.Tela.Controle(Of TextBox)(f, "MSTextBox").Text
                                      sReceita = P003.Tela.Controle(Of ComboBox)(f, "ReceitaComboBox").SelectedValue
                                      P003.Tela.Controle(Of TextBox)(f, "MSTextBox").Text = "1008501230033"
                                      Depois(f, Keys.F12)
                                  End If
                              End Sub)

            ' The saved MS code and prescription type are loaded back into the form.
            Assert.Equal("1008501230025", sLido)
            Assert.Equal("B1", sReceita)
            Assert.True(oForm.bExiste)
            Dim dt As DataTable = Controlado()
            Assert.Equal(1, dt.Rows.Count)
            Assert.Equal("1008501230033", dt.Rows(0)("COD_MS").ToString)
            ' Still one row, so changing the MS code updates the register rather than adding
            ' another.
            Assert.Equal("DIAZEPAM", dt.Rows(0)("DSC_SUBSTANCIA").ToString)
        End Sub

        <Fact>
        Public Sub RegistroMSVazioOuDeOutroProdutoNaoGrava()
            Dim lAvisos As New List(Of String)
            Dim iPasso As Integer = 0
            Dim oForm = Abrir(Sub(f)
                                  If TypeOf f Is FormCadControlados Then
                                      ' iPasso moves on before each key, so every pass performs
                                      ' the next step.
                                      Select Case iPasso
                                          Case 0
                                              Preencher(f, String.Empty)
                                              iPasso = 1
                                              Depois(f, Keys.F12)
                                          Case 1
                                              ' The MS code another product of the store already carries.
                                              P003.Tela.Controle(Of TextBox)(f, "MSTextBox").Text = "1008501230017"
                                              iPasso = 2
                                              Depois(f, Keys.F12)
                                          ' After both refusals, Escape closes without saving.
                                          Case 2
                                              iPasso = 3
                                              Depois(f, Keys.Escape)
                                      End Select
                                  Else
                                      lAvisos.Add(f.Text)
                                      ' No is given to every box, including any that offers to go
                                      ' on.
                                      f.DialogResult = DialogResult.No
                                  End If
                              End Sub)

            ' 3 means all three steps ran.
            Assert.Equal(3, iPasso)
            ' One warning each for the empty MS code and for the MS code that Outro already holds.
            Assert.Equal({"Atenção", "Atenção"}, lAvisos)
            Assert.False(oForm.bExiste)
            Assert.Equal(0, Controlado().Rows.Count)
            ' With nothing saved, the stock flag stays 'N'.
            Assert.Equal("N", oLoja.Ler("SELECT FLAG_CONTROLE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @P", "@P", Produto).Rows(0)(0).ToString)
        End Sub

    End Class

End Namespace
