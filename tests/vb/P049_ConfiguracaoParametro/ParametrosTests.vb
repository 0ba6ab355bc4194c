' Drives the store parameter screen FormPar001 into its Preço Fornecedor screen, FormPre003,
' through scripted steps, and checks what the screens leave in TB_PRECO_FORNECEDOR. xUnit makes a
' new instance for each test, so each test gets fresh random store and manufacturer codes and its
' rows never meet another test's. The constructor points the program's shared connection and store
' code at those codes and inserts the manufacturer. Dispose removes the price rows first and then
' the manufacturer. Abrir places a test's steps between an F2 click and an F9 click on FormPar001.
Imports Almevik
Imports Conexao
Imports Tests.P021Banco
Imports Tests.P043
Imports Xunit

Namespace P049

    ''' <summary>
    ''' The store parameters as the Manutenção menu opens them (FormPar001 → F2 Preço Fornecedor),
    ''' against the SQL Server stand-in, on a store of its own.
    ''' </summary>
    Public Class ParametrosTests
        Implements IClassFixture(Of StandIn), IDisposable

        Private ReadOnly oCn As Object
        Private ReadOnly oSql As New ADOSeven.GenericSql
        ''' <summary>
        ''' "P" plus six hex digits gives a seven-character store code; Fornecedores and Dispose
        ''' filter by it.
        ''' </summary>
        Private ReadOnly sLoja As String = "P" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Private ReadOnly sFab As String = Guid.NewGuid.ToString("N").Substring(0, 7)

        Public Sub New(ByVal oBanco As StandIn)
            Assert.True(oBanco.Estruturar())
            oCn = oBanco.Conectar(StandIn.Loja)
            ' The connection is set before any form opens, so code that reads
            ' GenericCommand.GenericConnection uses the same connection as these checks.
            GenericCommand.GenericConnection = oCn
            ' Rows the screen saves are keyed by this store code, which is why Fornecedores can
            ' find them.
            ProPublicas.sCodLoja = sLoja
            ProPublicas.sUser = "00001"
            ' DSC_FANTASIA and DSC_RAZAO both get "DISTRIB " plus the code, which is the name the
            ' lookup test types.
            Executar("INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO) VALUES (@COD, @DSC, @DSC)", sFab, "DISTRIB " & sFab)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The price rows that name the manufacturer are deleted before the manufacturer
            ' itself.
            Executar("DELETE FROM TB_PRECO_FORNECEDOR WHERE COD_LOJA = @COD", sLoja, "")
            Executar("DELETE FROM TB_FABRICANTE WHERE COD_FABRICANTE = @COD", sFab, "")
            oCn.Dispose()
        End Sub

        Private Sub Executar(ByVal sSql As String, ByVal sCod As String, ByVal sDsc As String)
            Dim oCmd As New GenericCommand(sSql, oCn)
            oCmd.Parameters.AddWithValue("@COD", sCod)
            oCmd.Parameters.AddWithValue("@DSC", sDsc)
            Assert.True(oSql.GenericExecSqlNonQuery(oCmd, False))
        End Sub

        Private Function Fornecedores() As String()
            Dim dt As New DataTable
            Dim oCmd As New GenericCommand("SELECT COD_FABRICANTE FROM TB_PRECO_FORNECEDOR WHERE COD_LOJA = @COD", oCn)
            oCmd.Parameters.AddWithValue("@COD", sLoja)
            oSql.GenericReadSql(dt, oCmd, "Preco", Nothing, True)
            ' The codes are trimmed so they compare equal to sFab.
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)).Trim).ToArray
        End Function

        Private Shared Function Grade(ByVal oForm As Form) As DataGridView
            Return Passos.Controle(Of DataGridView)(oForm, "FornecedorDataGridView")
        End Function

        ''' <summary>Opens the parameters as the menu does, goes to Preço Fornecedor and plays the steps there.</summary>
        Private Shared Sub Abrir(ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            Dim lsPassos As New List(Of Func(Of Form, Boolean))
            lsPassos.Add(Passos.Em(Of Configuracao_Parametro.FormPar001)(Sub(oForm) Passos.Clica(oForm, "F2Button")))
            lsPassos.AddRange(aPassos)
            ' F9 is added last so that FormPar001 closes once the test's own steps are done.
            lsPassos.Add(Passos.Em(Of Configuracao_Parametro.FormPar001)(Sub(oForm) Passos.Clica(oForm, "F9Button")))
            Using oForm As New Configuracao_Parametro.FormPar001
                Passos.Executar(Sub() oForm.ShowDialog(), lsPassos.ToArray)
            End Using
        End Sub

        ''' <summary>A supplier looked up by name, saved with F12, is read back when the screen opens again.</summary>
        <Fact>
        Public Sub FornecedorGravadoEReaberto()
            Abrir(Passos.Em(Of Configuracao_Parametro.FormPre003)(
                      Sub(oForm)
                          Passos.Clica(oForm, "F4Button")
                      End Sub),
                  Passos.Em(Of Configuracao_Parametro.FormPre003)(
                      Sub(oForm)
                          Dim oCaixa As TextBox = Passos.Controle(Of TextBox)(oForm, "FornecedorTextBox")
                          oCaixa.Text = "DISTRIB " & sFab
                          ' Enter in the name box runs the lookup; the next step expects exactly
                          ' one matching row.
                          Passos.Tecla(oCaixa, Keys.Enter)
                      End Sub),
                  Passos.Em(Of Configuracao_Parametro.FormPre003)(
                      Sub(oForm)
                          Assert.Equal(1, Grade(oForm).Rows.Count)
                          Passos.Clica(oForm, "F12Button")
                      End Sub),
                  Passos.Em(Of Configuracao_Parametro.FormPre003)(
                      Sub(oForm)
                          ' After F12 the table holds only this manufacturer for the store.
                          Assert.Equal({sFab}, Fornecedores())
                          ' Reloaded from the table: the row is no longer new.
                          Assert.Equal("N", Grade(oForm).Rows(0).Cells("NOVO").Value)
                          Passos.Clica(oForm, "F9Button")
                      End Sub))

            ' The second opening shows that the saved row is read back with its description.
            Abrir(Passos.Em(Of Configuracao_Parametro.FormPre003)(
                      Sub(oForm)
                          Assert.Equal("DISTRIB " & sFab, Grade(oForm).Rows(0).Cells("Descricao").Value)
                          Passos.Clica(oForm, "F9Button")
                      End Sub))
        End Sub

        ''' <summary>F8 drops the suppliers marked on the list and keeps the others.</summary>
        <Fact>
        Public Sub FornecedorMarcadoExcluido()
            ' Executar's two parameters put the store code in COD_LOJA (@COD) and the manufacturer
            ' code in COD_FABRICANTE (@DSC).
            Executar("INSERT INTO TB_PRECO_FORNECEDOR (COD_LOJA, COD_FABRICANTE) VALUES (@COD, @DSC)", sLoja, sFab)
            Abrir(Passos.Em(Of Configuracao_Parametro.FormPre003)(
                      Sub(oForm)
                          ' Setting the first row's CHK value marks it; F8 then deletes the marked
                          ' rows.
                          Grade(oForm).Rows(0).Cells("CHK").Value = True
                          Passos.Clica(oForm, "F8Button")
                      End Sub),
                  Passos.Em(Of Configuracao_Parametro.FormPre003)(
                      Sub(oForm)
                          Assert.Empty(Fornecedores())
                          Passos.Clica(oForm, "F9Button")
                      End Sub))
        End Sub

        ''' <summary>A supplier marked and the screen left with F9: the change is confirmed and the marked supplier is dropped.</summary>
        <Fact>
        Public Sub FornecedorMarcadoExcluidoAoSair()
            Executar("INSERT INTO TB_PRECO_FORNECEDOR (COD_LOJA, COD_FABRICANTE) VALUES (@COD, @DSC)", sLoja, sFab)
            Abrir(Passos.Em(Of Configuracao_Parametro.FormPre003)(
                      Sub(oForm)
                          Grade(oForm).Rows(0).Cells("CHK").Value = True
                          ' F9 is pressed with a mark still pending and no F8, so the confirmation
                          ' answered below is what drops the row.
                          Passos.Clica(oForm, "F9Button")
                      End Sub),
                  Passos.Responde("Confirma Alterações ?", "Yes"))
            ' The check runs after Abrir returns, when both forms have closed.
            Assert.Empty(Fornecedores())
        End Sub

    End Class

End Namespace
