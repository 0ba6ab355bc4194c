' Loads the system form's combo boxes from the database and from fixed lists, runs a one-time
' control setup when the form is first activated, and saves the edited configuration as a series
' of SQL batches. On load, the shared _oComando gets its connection before IniciarComponentes,
' CarregaCombo and Preenche(False) run, in that order. On save, GravaDados calls each Grava*
' builder in turn and runs the text it returns through _oComando and _oAdo.GenericExecSqlNonQuery.
' The bShow flag links Load and Activated so the control setup is done only once.
Imports System.Text
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util

Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The terminal list is read only when ProPublicas.VerDadosInicial returns True, and that is
    ''' also the only place oCommandComboBox gets a connection, which the address query later
    ''' reuses.
    ''' </summary>
    Private Sub CarregaCombo()
        Dim oTable As New DataTable
        Dim oCommandComboBox As New GenericCommand
        Dim oAuxConn As Object = New Object
        Dim stmpConnect As String = New String(String.Empty)
        Dim oServer As Server
        Dim oDados As New Auxiliares.Data
        Dim sAviso As Boolean
        Try
            If ProPublicas.VerDadosInicial(Me, oServer, oAuxConn, False, False, stmpConnect, sAviso) Then
                oCommandComboBox.Connection = oAuxConn
                oCommandComboBox.CommandText = LandeZaOn.Terminal(ProPublicas.sCodLoja)
                If _oAdo.GenericReadSql(oTable, oCommandComboBox, "Terminal") Then
                    ' The combo is cleared and refilled only when rows come back, so an empty
                    ' result leaves any existing items in place.
                    If oTable.Rows.Count > 0 Then
                        TerminalComboBox.Items.Clear()
                        TerminalComboBox.Items.Add("")
                        Dim oRow As DataRow
                        For Each oRow In oTable.Rows
                            ' Each item is "code-description"; for example, code 3 and description
                            ' CAIXA become "3-CAIXA". Index 0 is the blank entry added above, so
                            ' nothing is selected by default.
                            TerminalComboBox.Items.Add(oRow.Item("COD_TERMINAL").ToString & "-" & oRow.Item("DSC_TERMINAL").ToString)
                        Next
                        TerminalComboBox.SelectedIndex = 0
                    End If
                End If
            End If
            ' These fixed lists are appended without Clear, so a second call would add their
            ' entries again.
            TipoIntegracaoComboBox.Items.Add("")
            TipoIntegracaoComboBox.Items.Add("INTEGRAFARMA")
            ' Unlike the other fixed lists, this one puts its blank entry last.
            TlsComboBox.Items.Add("SSL")
            TlsComboBox.Items.Add("TLS")
            TlsComboBox.Items.Add("TLS 1.1")
            TlsComboBox.Items.Add("TLS 1.2")
            TlsComboBox.Items.Add("")
            TipoFidelComboBox.Items.Add("")
            TipoFidelComboBox.Items.Add("ELLOMAIS")

            oCommandComboBox.CommandText = LandeZaOn.EnderecoProduto()
            ' A fresh table keeps the terminal rows out of the address result.
            oTable = New DataTable
            If _oAdo.GenericReadSql(oTable, oCommandComboBox, "Endereco") Then
                If oTable.Rows.Count > 0 Then
                    EndProdComboBox.Items.Clear()
                    EndProdComboBox.Items.Add("")
                    EnderecoComboBox.Items.Clear()
                    EnderecoComboBox.Items.Add("")
                    Dim oRow As DataRow
                    For Each oRow In oTable.Rows
                        EndProdComboBox.Items.Add(oRow.Item("COD_ENDERECO_PRODUTO").ToString & "-" & oRow.Item("DSC_ENDERECO_PRODUTO").ToString)
                        ' The same "code-description" text goes into both address combos, but only
                        ' EndProdComboBox gets a default selection.
                        EnderecoComboBox.Items.Add(oRow.Item("COD_ENDERECO_PRODUTO").ToString & "-" & oRow.Item("DSC_ENDERECO_PRODUTO").ToString)
                    Next
                    EndProdComboBox.SelectedIndex = 0
                End If
            End If
            FidelidadeComboBox.Items.Add("")
            FidelidadeComboBox.Items.Add("BRPOUPA")
            FidelidadeComboBox.Items.Add("SOLLENIX")
        Catch ex As Exception
            ' Only the inner message is kept in the rethrown exception; FormSistema_Load displays
            ' it.
            Throw New Exception("Erro CarregaCombo" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the control tree depth first and sends each control the same message with MakeParam(2,
    ''' 1). Reading Handle creates the window handle if it does not yet exist.
    ''' </summary>
    Private Sub DotComponents(ByRef oControls As Control.ControlCollection)
        For Each oItem As Control In oControls
            clsWin32.SendMessage(oItem.Handle, &H128, clsWin32.MakeParam(2, 1), 0)
            If Not oItem.Controls Is Nothing AndAlso oItem.Controls.Count > 0 Then
                DotComponents(oItem.Controls)
            End If
        Next
    End Sub

    Private Sub FormSistema_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' bShow stays True after a successful first pass, so the setup below runs once per form.
        If Not bShow Then
            bShow = True
            If Me.ActiveControl Is Nothing Then
                ' Without an active control the flag is reset, so the setup is retried on the next
                ' activation.
                bShow = False
                Exit Sub
            End If
            ' Pending window messages are processed before the control tree is walked.
            Application.DoEvents()
            DotComponents(Me.Controls)
            If TerminalComboBox.Enabled Then
                TabControl1.SelectedTab = Checkout
                TerminalComboBox.Focus()
                TerminalComboBox.Select()
            End If
        Else
            ' On later activations, a visible form that lost focus is brought back to the front
            ' and focused.
            If Me.Focused = False AndAlso Me.Visible Then
                Me.Activate()
                Me.Focus()
            End If
        End If
    End Sub

    Private Sub FormSistema_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Resetting the flag makes sure the first Activated event runs the control setup.
            bShow = False
            ' The connection must be set before anything below uses _oComando.
            _oComando.Connection = GenericCommand.GenericConnection
            IniciarComponentes()
            CarregaCombo()
            Preenche(False)
        Catch ex As Exception
            ' A load failure is shown to the user and the form stays open.
            MessageBox.Show(Me, ex.Message, "Erro FormSistema_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one GravaConfig statement per grid row for the three commission sections, using cell
    ''' 1 as the key and cell 2 as the value, typed TpN. Empty grids add nothing, so the result can
    ''' be an empty string.
    ''' </summary>
    Private Function GravaComissao() As String
        Dim SqlBuild As New StringBuilder
        Try
            If MargemDataGridView.RowCount > 0 Then
                For iLin As Integer = 0 To MargemDataGridView.RowCount - 1
                    Dim oRow As DataGridViewRow = MargemDataGridView.Rows(iLin)
                    SqlBuild.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COMISSAO - MARGEM", oRow.Cells(1).Value, ClasseConfiguracao.TipoCampo.TpN, String.Empty, oRow.Cells(2).Value, ProPublicas.sUser))
                Next
            End If
            If DescontoDataGridView.RowCount > 0 Then
                For iLin As Integer = 0 To DescontoDataGridView.RowCount - 1
                    Dim oRow As DataGridViewRow = DescontoDataGridView.Rows(iLin)
                    SqlBuild.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COMISSAO - DESCONTO", oRow.Cells(1).Value, ClasseConfiguracao.TipoCampo.TpN, String.Empty, oRow.Cells(2).Value, ProPublicas.sUser))
                Next
            End If
            If EnderecoDataGridView.RowCount > 0 Then
                For iLin As Integer = 0 To EnderecoDataGridView.RowCount - 1
                    Dim oRow As DataGridViewRow = EnderecoDataGridView.Rows(iLin)
                    SqlBuild.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COMISSAO - ENDERECO", oRow.Cells(1).Value, ClasseConfiguracao.TipoCampo.TpN, String.Empty, oRow.Cells(2).Value, ProPublicas.sUser))
                Next
            End If

            Return SqlBuild.ToString
        Catch ex As Exception
            Throw New Exception("Erro GravaEmpresa" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs each section's SQL as its own batch, in the order checkout, company, terminals, online,
    ''' OBDALIN, VALNEVIK, commission, then the default directory. An alert window shows progress
    ''' throughout.
    ''' </summary>
    Private Function GravaDados() As Boolean
        Dim SqlBuild As New StringBuilder
        Dim bRet As Boolean
        Dim oFrm As New FrmShowAlert
        Try
            bRet = False
            oFrm.lblMSG.Text = "Gravando Informações"
            oFrm.Show(Me)
            oFrm.Refresh()
            oFrm.lblMSG.Refresh()
            ' The builder runs before the label changes, so the label shows the step name while
            ' that step's batch executes.
            SqlBuild.AppendLine(GravaCheckout())
            oFrm.lblMSG.Text = "Gravando Checkout"
            oFrm.Refresh()
            oFrm.lblMSG.Refresh()
            _oComando.CommandText = SqlBuild.ToString
            bRet = _oAdo.GenericExecSqlNonQuery(_oComando)
            ' The buffer is cleared only on success. A failed batch stays in it and is sent again,
            ' ahead of the next section's statements.
            If bRet Then SqlBuild.Clear()
            oFrm.lblMSG.Refresh()
            SqlBuild.AppendLine(GravaEmpresa())
            oFrm.lblMSG.Text = "Gravando Empresa"
            oFrm.Refresh()
            oFrm.lblMSG.Refresh()
            _oComando.CommandText = SqlBuild.ToString
            bRet = _oAdo.GenericExecSqlNonQuery(_oComando)
            If bRet Then SqlBuild.Clear()
            SqlBuild.AppendLine(GravaTerminais())
            oFrm.lblMSG.Text = "Gravando Terminal"
            oFrm.Refresh()
            oFrm.lblMSG.Refresh()
            _oComando.CommandText = SqlBuild.ToString
            bRet = _oAdo.GenericExecSqlNonQuery(_oComando)
            If bRet Then SqlBuild.Clear()
            oFrm.lblMSG.Refresh()
            SqlBuild.AppendLine(GravaOnline())
            oFrm.lblMSG.Text = "Gravando Online"
            oFrm.Refresh()
            oFrm.lblMSG.Refresh()
            _oComando.CommandText = SqlBuild.ToString
            bRet = _oAdo.GenericExecSqlNonQuery(_oComando)
            If bRet Then SqlBuild.Clear()
            oFrm.lblMSG.Refresh()
            SqlBuild.AppendLine(GravaOBDALIN())
            oFrm.lblMSG.Text = "Gravando OBDALIN"
            oFrm.Refresh()
            oFrm.lblMSG.Refresh()
            _oComando.CommandText = SqlBuild.ToString
            bRet = _oAdo.GenericExecSqlNonQuery(_oComando)
            If bRet Then SqlBuild.Clear()
            oFrm.lblMSG.Refresh()
            SqlBuild.AppendLine(GravaVALNEVIK())
            oFrm.lblMSG.Text = "Gravando VALNEVIK"
            oFrm.Refresh()
            oFrm.lblMSG.Refresh()
            _oComando.CommandText = SqlBuild.ToString
            bRet = _oAdo.GenericExecSqlNonQuery(_oComando)
            If bRet Then SqlBuild.Clear()
            oFrm.lblMSG.Refresh()
            SqlBuild.AppendLine(GravaComissao())
            oFrm.lblMSG.Text = "Gravando COMISSÃO"
            oFrm.Refresh()
            oFrm.lblMSG.Refresh()
            _oComando.CommandText = SqlBuild.ToString
            bRet = _oAdo.GenericExecSqlNonQuery(_oComando)
            If bRet Then SqlBuild.Clear()
            ' The default directory is written only when Alterou reports that the trimmed text
            ' differs from the stored value.
            If Alterou("Diretorio", "Diretorio Default", 8, String.Empty, DiretorioDefaultTextBox.Text.Trim) Then
                SqlBuild.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Diretorio", "Diretorio Default", ClasseConfiguracao.TipoCampo.TpC, String.Empty, DiretorioDefaultTextBox.Text.Trim, ProPublicas.sUser))
                _oComando.CommandText = SqlBuild.ToString
                bRet = _oAdo.GenericExecSqlNonQuery(_oComando)
                If bRet Then SqlBuild.Clear()
            End If
        Catch ex As Exception
            Throw New Exception("Erro GravaDados - " & vbCrLf & ex.Message)
        Finally
            ' The alert is closed even when a step throws.
            Auxiliar.FechaShow(oFrm)
        End Try
        ' bRet reflects only the last batch that was executed, not every step.
        Return bRet
    End Function

End Class
