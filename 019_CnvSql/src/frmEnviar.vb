' Windows form that starts a conversion run sending DBF data to a SQL Server database, and also
' loads the PRDPSI DBF table into SQL row by row with a resumable checkpoint. The send button
' checks the date ranges that the selected tables in chkLstTabelas need, writes a header
' describing the run into rtError and _sErro, calls GravaLog, and then starts EnviaSql on a
' background thread. Controlado reads PRDPSI.dbf into a DataTable built by Construcao, inserts
' each row through CommandCnvsql.InsertControladoDbf, and stores the last inserted product code in
' online.ini so an interrupted load can restart from it. The send button reads strDados, _bLocal
' and _bParametro but never assigns them itself.
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports Auxiliares
Imports Conexao.Util
Imports System.Data.SqlClient
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connection target. The send button requires both sIP and sBD to be non-empty and writes them
    ''' into the run header.
    ''' </summary>
    Dim strDados As Server = Nothing
    ''' <summary>
    ''' Alert form closed in the Finally of the send validation block.
    ''' </summary>
    Dim oMsg As New FrmShowAlert
    ''' <summary>
    ''' Thread that runs EnviaSql. The send button builds a fresh Thread on each run, because a
    ''' Thread object that has already started cannot be started again.
    ''' </summary>
    Dim thSql As New System.Threading.Thread(Sub() EnviaSql())
    ''' <summary>
    ''' Text handed to GravaLog. It is set to the run header just before the background thread
    ''' starts.
    ''' </summary>
    Dim _sErro As String
    Dim _sCodLoja() As String
    Dim drDados As DataRow = Nothing
    Private _frmOnline As FormBanco = New FormBanco()
    Private _sMsgQueda As String = "Problema de Conexão Com Banco de Dados."
    ''' <summary>
    ''' When False, ticking the budget table (item 49) blocks the send and asks for the local base
    ''' to be configured.
    ''' </summary>
    Dim _bLocal As Boolean
    ''' <summary>
    ''' When True, the send skips the confirmation question about billing dates.
    ''' </summary>
    Dim _bParametro As Boolean
    Dim _dlResult As DialogResult = Nothing

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label3 As Label
    Friend WithEvents DataEstoqueMaskedTextBox As MaskedTextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents DataInativoMaskedTextBox As MaskedTextBox
    Friend WithEvents ProdInativoCheckBox As CheckBox
    Friend WithEvents ProdAtvioCheckBox As CheckBox
    Friend WithEvents CnpjCheckBox As CheckBox
    Friend WithEvents InativoCheckBox As CheckBox
    Friend WithEvents AtivoCheckBox As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents DataMaskedTextBox As MaskedTextBox
    Friend WithEvents AtualizarCheckBox As CheckBox
    Friend WithEvents pbTabela As ProgressBar
    Friend WithEvents chkTodos As CheckBox
    Friend WithEvents chkLstTabelas As CheckedListBox
    Friend WithEvents rtError As RichTextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents CaminhoTextBox As TextBox
    Friend WithEvents TabelaLabel As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents VendadeMaskedTextBox As MaskedTextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents VendaAteMaskedTextBox As MaskedTextBox
    Friend WithEvents OrcamentoAteMaskedTextBox As MaskedTextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents OrcamentoDeMaskedTextBox As MaskedTextBox
    Friend WithEvents CompraateMaskedTextBox As MaskedTextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents CompradeMaskedTextBox As MaskedTextBox
    Friend WithEvents InserirCheckBox As CheckBox
    Friend WithEvents VdaExisteCheckBox As CheckBox

    ''' <summary>
    ''' Shared fields are common to every instance of the form. Controlado declares its own local
    ''' oComando, which hides the one here inside that function.
    ''' </summary>
    Private Shared _sqlAdapter As New GenericSql
    Private Shared oComando As New GenericCommand
    Private Shared _oComandoLocal As New GenericCommand
    Private Shared oConexao As New SqlConnection()
    ''' <summary>
    ''' Formats the start time in the run header.
    ''' </summary>
    Private Shared oData As New Data

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Wired to Click rather than CheckedChanged. The check state is read through late binding on
    ''' sender, and any error is ignored.
    ''' </summary>
    Private Sub AtivoCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles AtivoCheckBox.Click
        Try
            If sender.Checked Then
                sender.ForeColor = Color.Red
            Else
                sender.ForeColor = Color.Black
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnEnviar_Click(sender As Object, e As EventArgs) Handles btnEnviar.Click
        Try
            ' Testing Enabled and then disabling the button at once keeps a double click from
            ' starting a second run. Each early return below re-enables it, but after the thread
            ' starts the button stays disabled here.
            If btnEnviar.Enabled Then
                btnEnviar.Select()
                btnEnviar.Enabled = False

                ' _bParametro skips the confirmation. Otherwise, answering No ends the click with
                ' the button re-enabled.
                If _bParametro OrElse MessageBox.Show(Me, "Foi Verificado as Data de Faturamento Tanto do DBF Quanto da Base Online?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    If strDados.sIP <> String.Empty AndAlso strDados.sBD <> String.Empty Then
                        Try
                            ' Checked-list items are addressed by position, so these indexes
                            ' depend on the item order in chkLstTabelas. Items 14, 7 and 51 all
                            ' need the general data date.
                            If chkLstTabelas.GetItemChecked(14) OrElse chkLstTabelas.GetItemChecked(7) OrElse chkLstTabelas.GetItemChecked(51) Then
                                ' Removing the slashes and trimming means a mask that shows only
                                ' its "/" literals counts as empty.
                                If DataMaskedTextBox.Text.Replace("/", "").Trim = String.Empty Then
                                    MessageBox.Show(Me, "Por Favor Digite Uma Data Para A Conversão De Dados.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                    btnEnviar.Enabled = True
                                    Return
                                End If
                            End If

                            If chkLstTabelas.GetItemChecked(48) Then
                                If VendadeMaskedTextBox.Text.Replace("/", "").Trim = String.Empty OrElse VendaAteMaskedTextBox.Text.Replace("/", "").Trim = String.Empty Then
                                    MessageBox.Show(Me, "Por Favor Digite Uma Data Para A Conversão De Vendas.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                    btnEnviar.Enabled = True
                                    Return
                                End If
                            End If

                            ' Item 49 needs both a connected local base and a full budget date
                            ' range. Without the local base, the send stops whatever dates are
                            ' typed.
                            If chkLstTabelas.GetItemChecked(49) Then
                                If _bLocal Then
                                    If OrcamentoDeMaskedTextBox.Text.Replace("/", "").Trim = String.Empty OrElse OrcamentoAteMaskedTextBox.Text.Replace("/", "").Trim = String.Empty Then
                                        MessageBox.Show(Me, "Por Favor Digite Uma Data Para A Conversão De Orcamento.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                        btnEnviar.Enabled = True
                                        Return
                                    End If
                                Else
                                    MessageBox.Show(Me, "Base Local Não Conectada. Desmarque Orçamento ou Configure Base Local.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                    btnEnviar.Enabled = True
                                    Return
                                End If
                            End If

                            If chkLstTabelas.GetItemChecked(50) Then
                                If CompradeMaskedTextBox.Text.Replace("/", "").Trim = String.Empty OrElse CompraateMaskedTextBox.Text.Replace("/", "").Trim = String.Empty Then
                                    MessageBox.Show(Me, "Por Favor Digite Uma Data Para A Conversão De Compras.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                    btnEnviar.Enabled = True
                                    Return
                                End If
                            End If
                        Catch ex As Exception
                        Finally
                            ' Runs on every exit from the validation block, including the early
                            ' Returns, so oMsg is closed before the method leaves.
                            Auxiliar.FechaShow(oMsg)
                        End Try

                        ' The DBF folder is taken from the text box, only trimmed, and stored in
                        ' the shared ClassDbf path before the thread is started.
                        ClassDbf._sPath = CaminhoTextBox.Text.Trim

                        rtError.Text = "Versão: VERSÃO 2.0" + vbNewLine
                        rtError.Text += "Conectado no Ip = " & strDados.sIP & " Banco " & strDados.sBD & vbNewLine
                        rtError.Text += "Pasta DBF = " & ClassDbf._sPath & vbNewLine
                        rtError.Text += "Dados = " & DataMaskedTextBox.Text & vbNewLine

                        rtError.Text += "Venda = " & VendadeMaskedTextBox.Text & " ate " & VendaAteMaskedTextBox.Text & vbNewLine
                        rtError.Text += "orcamento = " & OrcamentoDeMaskedTextBox.Text & " ate " & OrcamentoAteMaskedTextBox.Text & vbNewLine
                        rtError.Text += "Compras = " & CompradeMaskedTextBox.Text & " ate " & CompraateMaskedTextBox.Text & vbNewLine

                        ' The header ends with "Inicio --> " plus the current time formatted by
                        ' oData.DToCT. _sErro then receives the whole header and one extra line
                        ' break.
                        rtError.Text += "Inicio --> " & oData.DToCT(DateTime.Now) & vbNewLine
                        _sErro = rtError.Text & vbNewLine
                        GravaLog()

                        ' IsBackground lets the process end even if EnviaSql is still running.
                        thSql = New Threading.Thread(Sub() EnviaSql())
                        thSql.IsBackground = True
                        thSql.Start()
                    Else
                        ' Reached when either sIP or sBD is empty.
                        rtError.Text = "Não Esta Conectado"
                        btnEnviar.Enabled = True
                    End If
                Else
                    btnEnviar.Enabled = True
                End If
            End If
        Catch ex As Exception
            ' Any exception re-enables the button so the user can retry.
            MessageBox.Show(Me, ex.Message, "Erro btnEnviar_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            btnEnviar.Enabled = True
        End Try
    End Sub

    Private Sub btnSair_Click(sender As Object, e As EventArgs) Handles btnSair.Click
        Try
            If btnSair.Enabled Then
                btnSair.Select()
                btnSair.Enabled = False
                ' The button is disabled while Sair(True) runs, to avoid re-entry, and is enabled
                ' again afterwards.
                Sair(True)
                btnSair.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro btnSair_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            btnSair.Enabled = True
        End Try
    End Sub

    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.Click
        Try
            ' Does nothing while btnEnviar is disabled. Ticking chkTodos checks every item and
            ' locks the list. Unticking it only unlocks the list and leaves all items checked.
            If btnEnviar.Enabled Then
                If chkTodos.Checked Then
                    chkLstTabelas.Enabled = False
                    For iIndex As Integer = 0 To chkLstTabelas.Items.Count - 1
                        chkLstTabelas.SetItemChecked(iIndex, chkTodos.Checked)
                    Next
                Else
                    chkLstTabelas.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro chkTodos_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the loop reaches the last row. It returns False when the file cannot
    ''' be opened, when the file holds no rows, or when the user stops after a failed insert. Errors
    ''' are rethrown with the prefix "Erro CadastraDbf".
    ''' </summary>
    Private Function Controlado() As Boolean
        Dim iRegPrd As Integer
        Dim sTemp As New String("")
        Dim sProduto As String = New String("")
        Dim dt As New DataTable
        Dim oComando As New GenericCommand
        Dim oSql As New GenericSql
        Dim oAlert As New FrmShowAlert

        Try
            ' -1 means no DBF handle was obtained. Finally checks this before closing.
            iRegPrd = -1
            oComando.Connection = GenericCommand.GenericConnection
            Controlado = False

            oAlert.lblMSG.Text = "Verificando Arquivo PRDPSI"
            oAlert.Show(Me)

            ' Removes any leftover PRDPSI.cdx, so it is not present when the table is opened and
            ' indexed below.
            If IO.File.Exists(Publicas.sPathDBF & "PRDPSI.cdx") Then IO.File.Delete(Publicas.sPathDBF & "PRDPSI.cdx")

            'Abro o Arquivo PRDPSI.DBF
            If DBF.Used("PSI1", iRegPrd) Then DBF.CloseDBF(iRegPrd)

            If DBF.SvAbreArq(iRegPrd, "PSI1", Publicas.sPathDBF & "PRDPSI.dbf", Publicas.sPathDBF, False, False, False) = True Then
                DBF.Index(iRegPrd, "psi1")
                DBF.RFirst(iRegPrd)

                ' Construcao replaces dt by reference with a table whose 13 columns match, in
                ' order, the positional values passed to Rows.Add below.
                Call Construcao(dt)

                oAlert.lblMSG.Text = "Lendo Arquivo PRDPSI"
                oAlert.lblMSG.Refresh()
                oAlert.Refresh()
                While DBF.EOF(iRegPrd) = False
                    ' Quotes are stripped from the two description fields. qt_padrao is the only
                    ' field left untrimmed.
                    dt.Rows.Add(
                        DBF.FieldAsString(iRegPrd, "cd_prd").Trim,
                        DBF.FieldAsString(iRegPrd, "cd_prdms").Trim,
                        DBF.FieldAsString(iRegPrd, "cd_dcb").Trim,
                        DBF.FieldAsString(iRegPrd, "ds_apresen").Trim.Replace("'", ""),
                          DBF.FieldAsString(iRegPrd, "ds_substan").Trim.Replace("'", ""),
                          DBF.FieldAsString(iRegPrd, "cd_tprec").Trim,
                          DBF.FieldAsString(iRegPrd, "livro").Trim,
                          DBF.FieldAsString(iRegPrd, "lista").Trim,
                          DBF.FieldAsString(iRegPrd, "rel_prd").Trim,
                          DBF.FieldAsString(iRegPrd, "rel_men").Trim,
                          DBF.FieldAsString(iRegPrd, "st_reg").Trim,
                          DBF.FieldAsString(iRegPrd, "qt_padrao"),
                          DBF.FieldAsString(iRegPrd, "id_sngpc").Trim)
                    DBF.RNext(iRegPrd)
                End While

                DBF.CloseDBF(iRegPrd)
            Else
                Call Auxiliar.FechaShow(oAlert)

                MessageBox.Show(Me, "Não Foi Possível Abrir o Arquivo PRDPSI.DBF!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

            If dt.Rows.Count > 0 Then
                ' Reads the checkpoint product code from online.ini in the current directory.
                ' Answering No discards it, and the load starts from the first row.
                Publicas.objINI.VarIni("Controlado", "Produto", sProduto, CurDir() & "\online.ini", "R")
                If sProduto <> String.Empty Then
                    If MessageBox.Show(Me, "Existe Cadastro Pendente, Produto " & sProduto & ". Continue Apartir Desse Produto?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                        sProduto = String.Empty
                    End If
                End If

                ' Example: with rows A, B and C and B saved, A is skipped while showing
                ' "Localizando Produto!", B is inserted again and the code is cleared, then C is
                ' inserted.
                For Each dr As DataRow In dt.Rows
                    ' Resume rule: while sProduto holds a saved code, rows are skipped until
                    ' CD_PRD equals it. Once matched, sProduto stays set until the insert succeeds
                    ' or the user chooses to continue, and is then cleared, so every later row is processed.
                    If sProduto = String.Empty OrElse sProduto = dr("CD_PRD").ToString.Trim Then
                        oAlert.lblMSG.Text = "Gravando Dados Produto " & dr("CD_PRD").ToString.Trim
                        oAlert.lblMSG.Refresh()
                        oAlert.Refresh()
                        sProduto = dr("CD_PRD").ToString.Trim
                        ' Flag mapping: rel_prd or rel_men equal to "1" becomes "N" and any other
                        ' value becomes "S". id_sngpc equal to "0" becomes "S" and any other value
                        ' becomes "N". "CD_PRD" and "cd_prd" reach the same column, because
                        ' DataTable column names match case-insensitively.
                        oComando.CommandText = CommandCnvsql.InsertControladoDbf(dr("cd_prd").ToString, dr("cd_prdms").ToString, dr("cd_dcb").ToString, dr("ds_apresen").ToString, dr("ds_substan").ToString, dr("cd_tprec").ToString, dr("livro").ToString, dr("lista").ToString,
                                                                                 IIf(dr("rel_prd").ToString = "1", "N", "S"), IIf(dr("rel_men").ToString = "1", "N", "S"), dr("st_reg").ToString, dr("qt_padrao").ToString, IIf(dr("id_sngpc").ToString = "0", "S", "N"), ProPublicas.sCodLoja)

                        If oSql.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                            ' The checkpoint is written after each successful insert, so the ini
                            ' holds the last product that went in, and a resumed run inserts that
                            ' product again.
                            Publicas.objINI.VarIni("Controlado", "Produto", sProduto, CurDir() & "\online.ini", "W")
                            sProduto = String.Empty
                        Else
                            If MessageBox.Show(Me, "Não Foi Possível Cadastrar Produto " & sProduto & ". Continue?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                                ' Stopping here leaves the checkpoint in online.ini, so the next
                                ' run offers to resume from it.
                                Exit Function
                            End If
                            sProduto = String.Empty
                        End If
                    Else
                        oAlert.lblMSG.Text = "Localizando Produto!"
                        oAlert.lblMSG.Refresh()
                        oAlert.Refresh()
                    End If
                Next

                ' The key is removed only after the whole table has been walked, including rows
                ' whose failed insert the user chose to pass over.
                Publicas.objINI.DelChave("Controlado", "Produto", CurDir() & "\online.ini")
                Controlado = True
            Else
                Call Auxiliar.FechaShow(oAlert)

                MessageBox.Show(Me, "Não Foi Encontrado Nenhum Cadastro de Produto!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If
        Catch ex As Exception
            Throw New Exception("Erro CadastraDbf" & vbNewLine & ex.Message)
        Finally
            ' Runs on every exit from the function, and closes the DBF only when a handle was
            ' obtained.
            If iRegPrd >= 0 Then DBF.CloseDBF(iRegPrd)
            Call Auxiliar.FechaShow(oAlert)
        End Try
    End Function

    ''' <summary>
    ''' Every column is a String column, since Add with only a name uses the default data type.
    ''' </summary>
    Private Sub Construcao(ByRef dtPrdpsi As DataTable)
        Try
            dtPrdpsi = New DataTable
            With dtPrdpsi.Columns
                .Add("cd_prd")
                .Add("cd_prdms")
                .Add("cd_dcb")
                .Add("ds_apresen")
                .Add("ds_substan")
                .Add("cd_tprec")
                .Add("livro")
                .Add("lista")
                .Add("rel_prd")
                .Add("rel_men")
                .Add("st_reg")
                .Add("qt_padrao")
                .Add("id_sngpc")
            End With
        Catch ex As Exception
            Throw New Exception("Erro Contrucao" & vbNewLine & ex.Message)
        End Try
    End Sub

End Class
