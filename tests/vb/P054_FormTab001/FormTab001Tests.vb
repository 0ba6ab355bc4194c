' Drives the auxiliary tables form through scripted steps and then checks the database directly.
' The constructor switches the thread to pt-BR, builds the schema, opens one connection and shares
' it through GenericCommand.GenericConnection. It also fills Publicas.drEmpresa and clears any
' rows carrying this instance's random two-character code; Dispose clears them again and restores
' the culture. Each test passes its steps to Abrir, which shows the form modally and hands the
' steps to Passos. The test then reads TB_GRUPO or TB_TIPO_PRODUTO by that code. Novo picks a
' table and fills a new record, and Fechar cancels the form so that ShowDialog returns.
Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Tests.P021Banco
Imports Tests.P043
Imports Xunit
Imports Tab = FormTab001.FormTab001.Tb_Auxiliares

Namespace P054

    ''' <summary>
    ''' The auxiliary tables screen as the Cadastro menu opens it (ShowDialog), against the SQL
    ''' Server stand-in.
    ''' </summary>
    Public Class FormTab001Tests
        Implements IClassFixture(Of StandIn), IDisposable

        ''' <summary>
        ''' The connection opened in the constructor, also installed as
        ''' GenericCommand.GenericConnection, and disposed in Dispose after the last cleanup.
        ''' </summary>
        Private ReadOnly oCn As Object
        Private ReadOnly oSql As New ADOSeven.GenericSql
        ''' <summary>
        ''' Field initializers run before the constructor body, so this captures the culture that
        ''' was current before the switch to pt-BR, and Dispose puts it back.
        ''' </summary>
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        ''' <summary>
        ''' Two uppercase hex characters taken from a new GUID, so a GUID starting "3f" gives "3F".
        ''' Inserts, Limpar and Grupo all key on this code.
        ''' </summary>
        Private ReadOnly sCodigo As String = Guid.NewGuid.ToString("N").Substring(0, 2).ToUpper

        Public Sub New(ByVal oBanco As StandIn)
            ' Set before any form opens, so text such as a rate typed as "18,00" follows pt-BR
            ' rules, with a comma as the decimal separator.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            ' The schema must build before a connection is taken; a failure stops the test here.
            Assert.True(oBanco.Estruturar())
            oCn = oBanco.Conectar(StandIn.Loja)
            GenericCommand.GenericConnection = oCn
            ' The store row the login leaves: every insert stamps the store's billing date.
            Dim dtEmpresa As New DataTable
            dtEmpresa.Columns.Add("COD_LOJA")
            dtEmpresa.Columns.Add("DTA_FATURAMENTO", GetType(Date))
            ' Rows.Add returns the new row, and that row becomes the store record the form reads.
            Publicas.drEmpresa = dtEmpresa.Rows.Add(StandIn.Loja, New Date(2026, 3, 2))
            ' Clearing at the start removes rows an earlier run left behind under the same code.
            Limpar()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Runs before oCn.Dispose because Limpar executes its command on that connection.
            Limpar()
            oCn.Dispose()
            Thread.CurrentThread.CurrentCulture = oCultura
        End Sub

        Private Sub Limpar()
            ' Both DELETEs go in one batch and share @COD. It is harmless when either table has no
            ' matching row.
            Dim oCmd As New GenericCommand("DELETE FROM TB_GRUPO WHERE COD_GRUPO = @COD DELETE FROM TB_TIPO_PRODUTO WHERE COD_TIPO_PRODUTO = @COD", oCn)
            oCmd.Parameters.AddWithValue("@COD", sCodigo)
            oSql.GenericExecSqlNonQuery(oCmd, False)
        End Sub

        Private Function Grupo() As DataTable
            Dim dt As New DataTable
            Dim oCmd As New GenericCommand("SELECT COD_GRUPO, DSC_GRUPO FROM TB_GRUPO WHERE COD_GRUPO = @COD", oCn)
            oCmd.Parameters.AddWithValue("@COD", sCodigo)
            oSql.GenericReadSql(dt, oCmd, "Grupo", Nothing, True)
            Return dt
        End Function

        ''' <summary>
        ''' Each step is a function of the active form. The form is disposed once ShowDialog
        ''' returns.
        ''' </summary>
        Private Shared Sub Abrir(ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            Using oForm As New FormTab001.FormTab001
                Passos.Executar(Sub() oForm.ShowDialog(), aPassos)
            End Using
        End Sub

        ''' <summary>Picks the table and starts a new record in it (F4).</summary>
        Private Function Novo(ByVal eTabela As Tab, ByVal sDescricao As String, Optional ByVal bComCodigo As Boolean = True) As Func(Of Form, Boolean)
            Return Passos.Em(Of FormTab001.FormTab001)(
                Sub(oForm)
                    Dim oCombo = Passos.Controle(Of ComboBox)(oForm, "TabelaComboBox")
                    oCombo.SelectedValue = eTabela
                    ' Enter on the table list searches it; an empty table goes straight to a new record.
                    oForm.BeginInvoke(New Action(Sub() GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oCombo, {New KeyEventArgs(Keys.Enter)})))
                    ' BeginInvoke calls run in the order they were queued on the UI thread, so the
                    ' fields are filled only after the Enter key has been handled and the new
                    ' record is open. With bComCodigo False, the code is left blank.
                    oForm.BeginInvoke(New Action(
                        Sub()
                            Passos.Controle(Of TextBox)(oForm, "CodigoTextBox").Text = If(bComCodigo, sCodigo, "")
                            Passos.Controle(Of TextBox)(oForm, "DescricaoTextBox").Text = sDescricao
                            Passos.Clica(oForm, "ConfirmarButton")
                        End Sub))
                End Sub)
        End Function

        Private Shared Function Fechar() As Func(Of Form, Boolean)
            ' Cancelling ends ShowDialog; every Abrir call in this class ends with this step.
            Return Passos.Em(Of FormTab001.FormTab001)(Sub(oForm) oForm.DialogResult = DialogResult.Cancel)
        End Function

        <Fact>
        Public Sub GrupoDeClientesInserido()
            ' The steps follow the form's order: the new record, then Yes to the confirmation,
            ' then OK to the success message.
            Abrir(Novo(Tab.Grupo_de_Clientes, "GRUPO TESTE"),
                  Passos.Responde("Confirma Alterações ?", "Yes"),
                  Passos.Responde("Cadastro Grupo de Clientes Inserido Com Sucesso !", "OK"),
                  Fechar())

            Dim dt = Grupo()
            Assert.Equal(1, dt.Rows.Count)
            Assert.Equal("GRUPO TESTE", CStr(dt.Rows(0)("DSC_GRUPO")).Trim)
        End Sub

        <Fact>
        Public Sub TipoDeProdutoGravaADescricao()
            Abrir(Novo(Tab.Tipos_de_Produtos, "TIPO TESTE"),
                  Passos.Responde("Confirma Alterações ?", "Yes"),
                  Passos.Responde("Cadastro Tipos de Produtos Inserido Com Sucesso !", "OK"),
                  Fechar())

            Dim dt As New DataTable
            Dim oCmd As New GenericCommand("SELECT DSC_TIPO_PRODUTO FROM TB_TIPO_PRODUTO WHERE COD_TIPO_PRODUTO = @COD", oCn)
            oCmd.Parameters.AddWithValue("@COD", sCodigo)
            oSql.GenericReadSql(dt, oCmd, "Tipo", Nothing, True)
            ' Assert.Single fails unless exactly one row came back. The description is trimmed
            ' because the stored value may carry trailing spaces.
            Assert.Equal("TIPO TESTE", CStr(Assert.Single(dt.Rows.Cast(Of DataRow))(0)).Trim)
        End Sub

        ''' <summary>In the search's list a click on a column header sorts it: the list stays open and no row is taken.</summary>
        <Fact>
        Public Sub CliqueNoCabecalhoNaoEscolhe()
            ' The group row must exist so that Enter on the table list opens the search list
            ' instead of a new record.
            Dim oCmd As New GenericCommand("INSERT INTO TB_GRUPO (COD_GRUPO, DSC_GRUPO, DTA_ULT_ALTERACAO) VALUES (@COD, 'GRUPO TESTE', GETDATE())", oCn)
            oCmd.Parameters.AddWithValue("@COD", sCodigo)
            Assert.True(oSql.GenericExecSqlNonQuery(oCmd, False))
            Abrir(Passos.Em(Of FormTab001.FormTab001)(
                      Sub(oForm)
                          Dim oCombo = Passos.Controle(Of ComboBox)(oForm, "TabelaComboBox")
                          oCombo.SelectedValue = Tab.Grupo_de_Clientes
                          Passos.Tecla(oCombo, Keys.Enter)
                      End Sub),
                  Passos.Em(Of FormTab001.FormBrowser)(
                      Sub(oForm)
                          Dim oGrade = Passos.Controle(Of DataGridView)(oForm, "BrowserDataGridView")
                          ' A left single click at y = 5 falls in the band at the top of the grid
                          ' where the column headers sit.
                          GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oGrade, {New MouseEventArgs(MouseButtons.Left, 1, 20, 5, 0)})
                      End Sub),
                  Passos.Em(Of FormTab001.FormBrowser)(Sub(oForm) oForm.DialogResult = DialogResult.Cancel),
                  Fechar())
        End Sub

        <Fact>
        Public Sub NaoConfirmarNaoGrava()
            Abrir(Novo(Tab.Grupo_de_Clientes, "GRUPO TESTE"),
                  Passos.Responde("Confirma Alterações ?", "No"),
                  Fechar())

            ' Answering No leaves TB_GRUPO without a row for the code.
            Assert.Equal(0, Grupo().Rows.Count)
        End Sub

        <Fact>
        Public Sub SemCodigoPedeCodigoENaoGrava()
            Abrir(Novo(Tab.Grupo_de_Clientes, "GRUPO TESTE", False),
                  Passos.Responde("Confirma Alterações ?", "Yes"),
                  Passos.Responde("Informe o Código!", "OK"),
                  Fechar())

            Dim dt As New DataTable
            ' The lookup is by description because the test left the code empty.
            Dim oCmd As New GenericCommand("SELECT COD_GRUPO FROM TB_GRUPO WHERE DSC_GRUPO = 'GRUPO TESTE'", oCn)
            oSql.GenericReadSql(dt, oCmd, "Grupo", Nothing, True)
            Assert.Equal(0, dt.Rows.Count)
        End Sub

    End Class

End Namespace
