' Builds product reports for one store or for each store in a list, after the user picks a report
' in a grid and presses Enter. The key handler may first ask for a product line, then for each
' store reads its display name, builds a query through StringConexao and lets VerificaLinha add
' line, status and ordering clauses. The rows read go to Pra101, Pre105 or Pro005, which write a
' fixed-width text file in the current directory and hand it to SReport.EnvImp. The first grid row
' launches externally configured programs instead of querying. Command, table, file stream, alert
' and line buffer are form fields reused by every step, so each report must finish before the next
' starts.
Imports System.IO
Imports Conexao.GenericCommand
Imports Almevik.ProPublicas
Imports Almevik
Imports System.Windows.Forms
Imports Auxiliares.Publicas
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Auxiliares.FuncoesGlobais
Imports ZenreRa

Public Class FormImprime
    ''' <summary>
    ''' Store code used when the multi-store mode is off; each query builder and the store-name
    ''' lookup receive it in place of an entry from arrCodLoja.
    ''' </summary>
    Public sCodPro As String = New String(String.Empty)
    Public sCodLoja As String = New String(String.Empty)
    ''' <summary>
    ''' Store codes walked in multi-store mode; each entry is trimmed before it reaches the query
    ''' builders, so padded codes still match.
    ''' </summary>
    Public arrCodLoja As New ArrayList
    ''' <summary>
    ''' Product-line picker; VerificaLinha reads its bF9 and sCodLinha, so this instance must be the
    ''' one last shown for the filter to reflect the user's choice.
    ''' </summary>
    Private frmLinha As New FormLinha
    ''' <summary>
    ''' Selection criteria handed to the query builders; its sLinha decides whether the line prompt
    ''' appears, and both sLinha and sStatus decide which clauses VerificaLinha adds.
    ''' </summary>
    Public _oSele As New ProPublicas.PadraoSelecao
    ''' <summary>
    ''' Its Connection is set once in Load, and its CommandText is overwritten for every store
    ''' lookup and report query.
    ''' </summary>
    Private oComando As New Conexao.GenericCommand
    Private oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Replaced with a new table before every read, so rows from one store or query never carry
    ''' into the next.
    ''' </summary>
    Private dtProduto As New DataTable
    ''' <summary>
    ''' Report code passed to SReport.EnvImp; each report method sets its own value before writing.
    ''' </summary>
    Private sImp As String = New String(String.Empty)
    Private sPath As String = New String(String.Empty)
    ''' <summary>
    ''' Line buffer rebuilt for every header and data line of the text file.
    ''' </summary>
    Private sAux As String = New String(String.Empty)
    Private oGrava As New Auxiliares.SFiles
    ''' <summary>
    ''' Stream that oGrava.CriarArquivo gives back and each report writes through; each report
    ''' closes it both on its normal path and in Finally.
    ''' </summary>
    Private fFile As FileStream
    Private oData As New Auxiliares.Data
    ''' <summary>
    ''' Progress alert, recreated in many places and always released through Auxiliar.FechaShow.
    ''' </summary>
    Private oMsg As New Auxiliares.FrmShowAlert

    ''' <summary>
    ''' The row order added here is the contract with Enum Rel: KeyDown compares the selected row
    ''' index with the enum values, so a row inserted or moved here must be matched there.
    ''' </summary>
    Private Sub Desenhar()
        Try
            RelDataGridView.Columns.Add("Nome", "Relatório")

            RelDataGridView.Columns("Nome").Visible = True
            RelDataGridView.Columns("Nome").Width = 240
            RelDataGridView.Columns("Nome").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

            RelDataGridView.Rows.Add("Arquivo")
            RelDataGridView.Rows.Add("Ativo")
            RelDataGridView.Rows.Add("Desconto")
            RelDataGridView.Rows.Add("Inativo")
            RelDataGridView.Rows.Add("Preço")
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormImprime_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The connection must be assigned before any key press, since every report path runs
            ' oComando through oAdo.GenericReadSql.
            oComando.Connection = Conexao.GenericCommand.GenericConnection
            Desenhar()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormImprime_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Timer1.Enabled = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Values 0 to 4 equal the grid row indexes created in Desenhar; Preco stands for the row
    ''' labelled "Preço".
    ''' </summary>
    Enum Rel
        Arquivo
        Ativo
        Desconto
        Inativo
        Preco
    End Enum

    ''' <summary>
    ''' Enter runs the report of the selected row, while Escape and F9 close the form.
    ''' </summary>
    Private Sub FormImprime_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Dim sDscLoja As String = String.Empty
        Dim oSele As New PadraoSelecao
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' A fresh alert is created here because the single-store Ativo, Desconto and
                    ' Inativo branches show this instance without creating their own.
                    oMsg = New FrmShowAlert
                    ' Row 0 launches external programs and runs no query, so the product-line
                    ' prompt is skipped for it.
                    If RelDataGridView.CurrentCell.RowIndex = 0 Then

                    Else
                        ' The prompt appears only when sLinha holds an empty string; when it is
                        ' Nothing no picker is shown.
                        If _oSele.sLinha Is Nothing Then
                        Else
                            If _oSele.sLinha = String.Empty Then
                                frmLinha = New FormLinha
                                frmLinha.sTipo = "L"
                                frmLinha.ShowDialog()
                                ' F9 in the picker cancels the whole request; Exit Sub still
                                ' passes through Finally, which closes the alert.
                                If frmLinha.bF9 Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                    ' Lets the closed picker finish repainting before the long database work
                    ' starts.
                    Application.DoEvents()
                    Select Case RelDataGridView.CurrentCell.RowIndex
                        Case Rel.Arquivo
                            Dim sPrograma As String = New String(String.Empty)
                            Dim sParametro As String = New String(String.Empty)
                            Dim psi As New ProcessStartInfo
                            Dim iOcorrencia As Integer = 0
                            Dim Z As Integer
                            ' Reads the configured program list for the "PRODUTO"/"ARQUIVO TEXTO"
                            ' entry into sPrograma.
                            Call Almevik.ProPublicas.Configuracao(Me, "PRODUTO", "ARQUIVO TEXTO", sPrograma, ProPublicas.ConfiguracaoEnum.Online, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "R")
                            If sPrograma.Trim() <> String.Empty Then
                                objAUX.AjeitaPath(sPrograma, ";")
                            End If
                            ' The count of ";" separators decides how many programs run: zero
                            ' separators means nothing is configured, and for example two
                            ' separators launch segments 1 and 2.
                            iOcorrencia = objSTR.Occurs(sPrograma, ";")
                            If iOcorrencia = 0 Then
                                MessageBox.Show(Me, "Não Há Programa Configurado Para Geração de Arquivo Texto !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            Else
                                For Z = 1 To iOcorrencia
                                    ' Each segment is trimmed and started with Shell in a normal
                                    ' focused window; the loop does not wait for any of them.
                                    Shell(Trim(objSTR.RetString(sPrograma, ";", Z)), AppWinStyle.NormalFocus)
                                Next
                            End If

                        Case Rel.Ativo
                            ' The Ativo report forces the status criterion to "A" whenever one is
                            ' present; a status of Nothing is left alone, and VerificaLinha then
                            ' adds the active filter itself.
                            oSele = Me._oSele
                            If oSele.sStatus Is Nothing Then

                            Else
                                If oSele.sStatus <> "A" Then
                                    oSele.sStatus = "A"
                                End If
                            End If
                            ' Multi-store mode runs the whole lookup, query and report cycle once
                            ' per listed store, so several files are produced and sent one after
                            ' another.
                            If bMultiloja AndAlso arrCodLoja IsNot Nothing Then
                                For X As Integer = 0 To arrCodLoja.Count - 1
                                    dtProduto = New DataTable
                                    oMsg = New FrmShowAlert
                                    oMsg.lblMSG.Text = "Aguarde, Conectando a Base..."
                                    oMsg.Show(Me)
                                    oMsg.Refresh()
                                    Application.DoEvents()
                                    oMsg.Refresh()
                                    ' First query only fetches the store description printed in
                                    ' the report header.
                                    oComando.CommandText = StringConexao.Empresas(Trim(arrCodLoja(X)))

                                    If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then

                                        ' An empty result or a failed read both fall back to the
                                        ' fixed name "APOTHEKE", so a missing store row never
                                        ' stops the report.
                                        If dtProduto.Rows.Count >= 1 Then
                                            sDscLoja = dtProduto.Rows(0).Item("dsc_loja").ToString.ToUpper
                                        Else
                                            sDscLoja = "APOTHEKE"
                                        End If

                                    Else
                                        sDscLoja = "APOTHEKE"

                                    End If
                                    dtProduto = New DataTable
                                    ' The product query for this store is built from the selection
                                    ' and then finished by VerificaLinha, which appends the
                                    ' remaining WHERE parts and ORDER BY.
                                    oComando.CommandText = StringConexao.Pra101(oSele, Trim(arrCodLoja(X)))
                                    ' CommandText is a property passed to a ByRef parameter, so
                                    ' Visual Basic writes the appended text back to the command
                                    ' once VerificaLinha returns.
                                    VerificaLinha(oComando.CommandText)
                                    If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then
                                        ' The connection alert is closed before Pra101 opens its
                                        ' own "Gerando Relatório" alert.
                                        Auxiliar.FechaShow(oMsg)
                                        Call Me.Pra101(dtProduto, True, sDscLoja)
                                    Else
                                        Auxiliar.FechaShow(oMsg)
                                        ' A store with no data only shows a message; the loop goes
                                        ' on with the next store.
                                        MessageBox.Show(Me, String.Concat("Não Há Produtos Ativos Para a Loja ", Trim(arrCodLoja(X)), ", ou Não Existem Dados Para Esta Seleção !"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    End If


                                Next
                            Else

                                ' Single-store path: the same steps as one pass of the loop above,
                                ' using sCodLoja.
                                dtProduto = New DataTable

                                oMsg.lblMSG.Text = "Aguarde, Conectando a Base !"
                                oMsg.Show(Me)
                                oMsg.Refresh()
                                Application.DoEvents()
                                oMsg.Refresh()

                                oComando.CommandText = StringConexao.Empresas(Me.sCodLoja)

                                If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then

                                    If dtProduto.Rows.Count >= 1 Then
                                        sDscLoja = dtProduto.Rows(0).Item("dsc_loja").ToString.ToUpper
                                    Else
                                        sDscLoja = "APOTHEKE"
                                    End If

                                Else
                                    sDscLoja = "APOTHEKE"

                                End If

                                dtProduto = New DataTable

                                oComando.CommandText = StringConexao.Pra101(oSele, Me.sCodLoja)
                                VerificaLinha(oComando.CommandText)
                                If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then
                                    Auxiliar.FechaShow(oMsg)
                                    Call Me.Pra101(dtProduto, True, sDscLoja)
                                Else
                                    Auxiliar.FechaShow(oMsg)
                                    MessageBox.Show(Me, "Não Há Relatório Para Essa Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                End If
                            End If

                        ' Desconto keeps the status criterion untouched and passes _oSele straight
                        ' to the query builder.
                        Case Rel.Desconto

                            ' This branch requires at least one store in the list; otherwise it
                            ' falls back to the single-store path.
                            If bMultiloja AndAlso arrCodLoja.Count >= 1 Then
                                For X As Integer = 0 To arrCodLoja.Count - 1
                                    dtProduto = New DataTable

                                    oMsg = New FrmShowAlert

                                    oMsg.lblMSG.Text = "Aguarde, Conectando a Base !"
                                    oMsg.Show(Me)
                                    Application.DoEvents()
                                    oMsg.Refresh()

                                    oComando.CommandText = StringConexao.Empresas(Trim(arrCodLoja(X)))

                                    If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then

                                        If dtProduto.Rows.Count >= 1 Then
                                            sDscLoja = dtProduto.Rows(0).Item("dsc_loja").ToString.ToUpper
                                        Else
                                            sDscLoja = "APOTHEKE"
                                        End If

                                    Else
                                        sDscLoja = "APOTHEKE"

                                    End If

                                    dtProduto = New DataTable
                                    ' StringPro005 builds the discount query; VerificaLinha then
                                    ' adds line and status filters and the ordering.
                                    oComando.CommandText = StringConexao.StringPro005(_oSele, Trim(arrCodLoja(X)))
                                    VerificaLinha(oComando.CommandText)

                                    If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then
                                        Auxiliar.FechaShow(oMsg)
                                        ' Pro005 writes PRO005.TXT, so in multi-store mode each
                                        ' store's file replaces the previous one once it has been
                                        ' sent.
                                        Call Pro005(dtProduto, sDscLoja)
                                    Else
                                        Auxiliar.FechaShow(oMsg)
                                        MessageBox.Show(Me, String.Concat("Não Há Relatório Da Loja ", Trim(arrCodLoja(X)), " Para Essa Seleção !"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                                    End If
                                Next
                            Else

                                dtProduto = New DataTable

                                oMsg.lblMSG.Text = "Aguarde, Conectando a Base !"
                                oMsg.Show(Me)
                                oMsg.Refresh()
                                Application.DoEvents()
                                oMsg.Refresh()

                                oComando.CommandText = StringConexao.Empresas(Trim(Me.sCodLoja))

                                If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then

                                    If dtProduto.Rows.Count >= 1 Then
                                        sDscLoja = dtProduto.Rows(0).Item("dsc_loja").ToString.ToUpper
                                    Else
                                        sDscLoja = "APOTHEKE"
                                    End If

                                Else
                                    sDscLoja = "APOTHEKE"

                                End If

                                dtProduto = New DataTable
                                oComando.CommandText = StringConexao.StringPro005(_oSele, Me.sCodLoja)
                                VerificaLinha(oComando.CommandText)

                                If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then
                                    Auxiliar.FechaShow(oMsg)
                                    Call Pro005(dtProduto, sDscLoja)
                                Else
                                    Auxiliar.FechaShow(oMsg)
                                    MessageBox.Show(Me, "Não Há Relatório Para Essa Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                                End If
                            End If


                        ' Inativo mirrors Ativo but forces status "E" and passes False through
                        ' both VerificaLinha and Pra101.
                        Case Rel.Inativo

                            oSele = Me._oSele
                            If oSele.sStatus Is Nothing Then

                            Else
                                If oSele.sStatus <> "E" Then
                                    oSele.sStatus = "E"
                                End If
                            End If
                            If bMultiloja AndAlso arrCodLoja IsNot Nothing Then
                                For X As Integer = 0 To arrCodLoja.Count - 1
                                    oMsg = New FrmShowAlert
                                    dtProduto = New DataTable
                                    oMsg.lblMSG.Text = "Aguarde, Conectando a Base !"
                                    oMsg.Show(Me)
                                    Application.DoEvents()
                                    oMsg.Refresh()

                                    oComando.CommandText = StringConexao.Empresas(Trim(arrCodLoja(X)))

                                    If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then

                                        If dtProduto.Rows.Count >= 1 Then
                                            sDscLoja = dtProduto.Rows(0).Item("dsc_loja").ToString.ToUpper
                                        Else
                                            sDscLoja = "APOTHEKE"
                                        End If

                                    Else
                                        sDscLoja = "APOTHEKE"

                                    End If
                                    dtProduto = New DataTable
                                    oComando.CommandText = StringConexao.Pra101(oSele, Trim(arrCodLoja(X)))
                                    ' False makes VerificaLinha default the status clause to 'E'
                                    ' when the selection carries no status.
                                    VerificaLinha(oComando.CommandText, False)
                                    If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then
                                        Auxiliar.FechaShow(oMsg)
                                        ' False selects the "INATIVO" title line in the report
                                        ' header.
                                        Call Me.Pra101(dtProduto, False, sDscLoja)
                                    Else
                                        Auxiliar.FechaShow(oMsg)
                                        MessageBox.Show(Me, String.Concat("Não Há Produtos Inativos Para a Loja ", Trim(arrCodLoja(X)), ", ou Não Existem Dados Para Essa Seleção !"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    End If

                                Next
                            Else

                                dtProduto = New DataTable
                                oMsg.lblMSG.Text = "Aguarde, Conectando a Base !"
                                oMsg.Show(Me)
                                Application.DoEvents()
                                oMsg.Refresh()

                                oComando.CommandText = StringConexao.Empresas(Me.sCodLoja)

                                If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then

                                    If dtProduto.Rows.Count >= 1 Then
                                        sDscLoja = dtProduto.Rows(0).Item("dsc_loja").ToString.ToUpper
                                    Else
                                        sDscLoja = "APOTHEKE"
                                    End If

                                Else
                                    sDscLoja = "APOTHEKE"

                                End If

                                dtProduto = New DataTable

                                oComando.CommandText = StringConexao.Pra101(oSele, Me.sCodLoja)
                                VerificaLinha(oComando.CommandText, False)

                                If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then
                                    Auxiliar.FechaShow(oMsg)
                                    Call Me.Pra101(dtProduto, False, sDscLoja)
                                Else
                                    Auxiliar.FechaShow(oMsg)
                                    MessageBox.Show(Me, "Não Há Produtos Inativos ou Não Existem Dados Para Essa Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                                End If
                            End If

                        ' Preco runs the price-list query and report; like Desconto it leaves the
                        ' status criterion as selected.
                        Case Rel.Preco
                            If bMultiloja AndAlso arrCodLoja IsNot Nothing Then
                                For X As Integer = 0 To arrCodLoja.Count - 1
                                    oMsg = New FrmShowAlert
                                    dtProduto = New DataTable
                                    oMsg.lblMSG.Text = "Aguarde, Conectando a Base !"
                                    oMsg.Show(Me)
                                    Application.DoEvents()
                                    oMsg.Refresh()
                                    oComando.CommandText = StringConexao.Empresas(Trim(arrCodLoja(X)))

                                    If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then

                                        If dtProduto.Rows.Count >= 1 Then
                                            sDscLoja = dtProduto.Rows(0).Item("dsc_loja").ToString.ToUpper
                                        Else
                                            sDscLoja = "APOTHEKE"
                                        End If

                                    Else
                                        sDscLoja = "APOTHEKE"

                                    End If

                                    dtProduto = New DataTable
                                    ' Pre105 here is the StringConexao query builder, not this
                                    ' form's method of the same name called below.
                                    oComando.CommandText = StringConexao.Pre105(_oSele, Trim(arrCodLoja(X)))
                                    VerificaLinha(oComando.CommandText)
                                    If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then
                                        Auxiliar.FechaShow(oMsg)
                                        ' Pre105 writes PRE005.TXT, one fixed name shared by every
                                        ' store and user.
                                        Call Pre105(dtProduto, sDscLoja)
                                    Else
                                        Auxiliar.FechaShow(oMsg)
                                        MessageBox.Show(Me, String.Concat("Não Há Relatório da Loja ", Trim(arrCodLoja(X)), " Para Essa Seleção !"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    End If

                                Next
                            Else
                                ' Unlike the other single-store branches, this one replaces the
                                ' alert before showing it.
                                oMsg = New FrmShowAlert
                                dtProduto = New DataTable
                                oMsg.lblMSG.Text = "Aguarde, Conectando a Base !"
                                oMsg.Show(Me)
                                Application.DoEvents()
                                oMsg.Refresh()
                                oComando.CommandText = StringConexao.Empresas(Me.sCodLoja)

                                If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then

                                    If dtProduto.Rows.Count >= 1 Then
                                        sDscLoja = dtProduto.Rows(0).Item("dsc_loja").ToString.ToUpper
                                    Else
                                        sDscLoja = "APOTHEKE"
                                    End If

                                Else
                                    sDscLoja = "APOTHEKE"

                                End If

                                dtProduto = New DataTable
                                oComando.CommandText = StringConexao.Pre105(_oSele, Me.sCodLoja)
                                VerificaLinha(oComando.CommandText)

                                If oAdo.GenericReadSql(dtProduto, oComando, "Produto") Then
                                    Auxiliar.FechaShow(oMsg)
                                    Call Pre105(dtProduto, sDscLoja)
                                Else
                                    Auxiliar.FechaShow(oMsg)
                                    MessageBox.Show(Me, "Não Há Relatório Para Essa Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                                End If
                            End If


                    End Select
                    ' Marks the Enter key as handled so it is not processed further after the
                    ' report runs.
                    e.SuppressKeyPress = True
                Case Keys.Escape
                    Me.Close()
                Case Keys.F9
                    Me.Close()
            End Select
            ' Finally still runs after Exit Sub, so the last alert referenced by oMsg is closed on
            ' every path.
            Exit Sub
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormImprime_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Appends line, status and ordering clauses to a SQL text. WHERE is matched case-sensitively
    ''' anywhere in the text, so its presence picks AND over WHERE. Example for an active report
    ''' with line "01" on text containing WHERE: it appends " AND
    ''' TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '01'", " AND STATUS_PRODUTO = 'A' " and " ORDER BY
    ''' DSC_PRODUTO ".
    ''' </summary>
    Private Sub VerificaLinha(ByRef sString As String, Optional ByVal bAtivo As Boolean = True)
        Try
            ' Visual Basic's = treats Nothing as equal to an empty string, so this test passes
            ' both when no line was set and when sLinha is Nothing.
            If _oSele.sLinha = String.Empty Then
                ' A picker closed with F9 leaves the line unfiltered.
                If frmLinha.bF9 Then
                Else
                    If sString.IndexOf("WHERE") >= 0 Then
                        If frmLinha.sCodLinha <> String.Empty Then
                            ' Single quotes in the line code are doubled so the literal stays a
                            ' valid SQL string.
                            sString &= " AND TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '" & frmLinha.sCodLinha.Replace("'", "''") & "'"
                        End If

                    Else
                        If frmLinha.sCodLinha <> String.Empty Then
                            sString &= " WHERE TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '" & frmLinha.sCodLinha.Replace("'", "''") & "' "

                        End If
                    End If
                End If
            End If

            ' The status clause is added only when the selection has no status; Nothing counts as
            ' empty here too.
            If _oSele.sStatus = String.Empty Then
                If bAtivo = True Then
                    ' A query that already contains "AND STATUS_PRODUTO" keeps its own condition,
                    ' so the status is never filtered twice.
                    If sString.IndexOf("AND STATUS_PRODUTO") >= 0 Then

                    Else
                        If sString.IndexOf("WHERE") >= 0 Then
                            sString &= " AND STATUS_PRODUTO = 'A' "
                        Else
                            sString &= " WHERE STATUS_PRODUTO = 'A' "
                        End If
                    End If
                Else
                    If sString.IndexOf("AND STATUS_PRODUTO") >= 0 Then

                    Else
                        If sString.IndexOf("WHERE") >= 0 Then
                            sString &= " AND STATUS_PRODUTO = 'E' "
                        Else
                            sString &= " WHERE STATUS_PRODUTO = 'E' "
                        End If
                    End If
                End If
            End If
            ' ORDER BY goes last, after every filter, so this method must run once per query and
            ' only after the query builder; a second call would append a second ORDER BY.
            sString &= " ORDER BY DSC_PRODUTO "

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the active or inactive product list to a per-user text file and sends it on: header
    ''' lines first, then one fixed-width line per row, closing the stream before sending so the
    ''' whole text is on disk.
    ''' </summary>
    Private Sub Pra101(ByVal dtProduto As DataTable, ByVal bAtivo As Boolean, ByVal sDscLoja As String)
        Try
            Application.DoEvents()
            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Gerando Relatório"

            oMsg.Show(Me)
            oMsg.Refresh()

            sImp = "CLI001"
            ' The user name is part of the file name, so each user has a separate PRA001 file in
            ' the current directory.
            sPath = (CurDir() & "\" & "PRA001" & sUser & ".TXT")

            ' An old file is deleted so the new report starts from an empty file.
            If File.Exists(sPath) Then File.Delete(sPath)
            oGrava.CriarArquivo(sPath, fFile, 5000)

            ' With no rows no header is written; the file is closed and only a message is shown.
            If dtProduto.Rows.Count >= 1 Then

#Region "Cabec"

                ' Every header line starts with "CAB=", which the data lines never do.
                sAux = String.Concat("CAB=", sDscLoja)
                oGrava.AddText(fFile, sAux & vbNewLine)
                If bAtivo = True Then
                    sAux = String.Concat("CAB=RELATÓRIO PRODUTOS ATIVO              >PRA001<              DATA DA GERAÇÃO ", oData.DToC(Date.Now))
                    oGrava.AddText(fFile, sAux & vbNewLine)
                Else
                    sAux = String.Concat("CAB=RELATÓRIO PRODUTOS INATIVO             >PRA001<             DATA DA GERAÇÃO ", oData.DToC(Date.Now))
                    oGrava.AddText(fFile, sAux & vbNewLine)
                End If

                sAux = String.Empty
                sAux = "CAB=______________________________________________________________________________________"
                oGrava.AddText(fFile, sAux & vbNewLine)
                sAux = String.Empty
                sAux = "CAB=CODIGO         DESCRIÇÃO                      FAB LIN ATR1 ATR2 ENDER.  COMPRA   VENDA"
                oGrava.AddText(fFile, sAux & vbNewLine)
#End Region

                For X As Integer = 0 To dtProduto.Rows.Count - 1
                    ' The counter is zero-based on both sides: 10 rows show "Produto 0 de 9"
                    ' through "Produto 9 de 9".
                    oMsg.lblMSG.Text = String.Concat("Produto ", CStr(X), " de ", CStr(dtProduto.Rows.Count - 1))
                    oMsg.lblMSG.Refresh()
                    oMsg.Refresh()
                    ' Column widths are 14, 30, 3, 3, 4, 4, 6, 7 and 7 with one space between, 86
                    ' characters in all, the same width as the column header line after "CAB=".
                    sAux = String.Concat(objSTR.PadR(Trim(CStr(dtProduto.Rows(X).Item("cod_produto"))), 14, " "c), Space(1))
                    sAux &= objSTR.PadR(Trim(CStr(dtProduto.Rows(X).Item("dsc_produto"))), 30, " "c) & Space(1)
                    ' A "?" value is written as blanks of the column width so later columns stay
                    ' aligned.
                    If dtProduto.Rows(X).Item("dsc_fantasia") = "?" Then
                        sAux &= objSTR.PadR("", 3, " "c) & Space(1)
                    Else
                        sAux &= objSTR.PadR(CStr(dtProduto.Rows(X).Item("dsc_fantasia")), 3, " "c) & Space(1)

                    End If
                    If dtProduto.Rows(X).Item("cod_linha_produto") = "?" Then
                        sAux &= objSTR.PadR("", 3, " "c) & Space(1)
                    Else
                        sAux &= objSTR.PadR(CStr(dtProduto.Rows(X).Item("cod_linha_produto")), 3, " "c) & Space(1)
                    End If
                    If dtProduto.Rows(X).Item("cod_atributo_1") = "?" Then
                        sAux &= objSTR.PadR("", 4, " "c) & Space(1)
                    Else
                        sAux &= objSTR.PadR(CStr(dtProduto.Rows(X).Item("cod_atributo_1")), 4, " "c) & Space(1)
                    End If
                    If dtProduto.Rows(X).Item("cod_atributo_2") = "?" Then
                        sAux &= objSTR.PadR("", 4, " "c) & Space(1)
                    Else
                        sAux &= objSTR.PadR(CStr(dtProduto.Rows(X).Item("cod_atributo_2")), 4, " "c) & Space(1)
                    End If
                    If dtProduto.Rows(X).Item("COD_endereco_PRODUTO") = "?" Then
                        sAux &= objSTR.PadR("", 6, " "c) & Space(1)
                    Else
                        sAux &= objSTR.PadR(CStr(dtProduto.Rows(X).Item("COD_endereco_PRODUTO")), 6, " "c) & Space(1)

                    End If

                    ' Amounts are formatted to iCasasVlr decimal places and right-aligned in 7
                    ' characters.
                    sAux &= objSTR.PadL(objAUX.FormatDec(CStr(dtProduto.Rows(X).Item("valor_compra")), iCasasVlr, True), 7, " "c) & Space(1)
                    sAux &= objSTR.PadL(objAUX.FormatDec(CStr(dtProduto.Rows(X).Item("valor_venda")), iCasasVlr, True), 7, " "c)

                    ' Only the last row is written without a line break, so the file does not end
                    ' with an empty line.
                    If X < (dtProduto.Rows.Count - 1) Then
                        oGrava.AddText(fFile, sAux & vbNewLine)
                    ElseIf X = (dtProduto.Rows.Count - 1) Then
                        oGrava.AddText(fFile, sAux)
                    End If

                Next
                fFile.Close()
                Auxiliar.FechaShow(oMsg)
                ' The file was closed two lines earlier so EnvImp receives a complete file,
                ' together with report code "CLI001".
                SReport.EnvImp("Relatório gerado com sucesso.", sImp, sPath, Me, "")

            Else

                If fFile Is Nothing Then
                Else
                    fFile.Close()
                End If
                Auxiliar.FechaShow(oMsg)
                MessageBox.Show(Me, "Não Há Relatório Para Essa Seleção.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)


            End If

            Exit Sub
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Pra101", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' Closing a FileStream that is already closed has no effect, so this second Close
            ' covers the error path without harming the normal one.
            If fFile Is Nothing Then
            Else
                fFile.Close()
            End If
            Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the price list to PRE005.TXT and sends it. There is no empty-table check, so zero
    ''' rows still give a header-only file that is passed to EnvImp.
    ''' </summary>
    Private Sub Pre105(ByVal dtProduto As DataTable, ByVal sDscLoja As String)
        Dim sAux2 As String = String.Empty

        Try
            Application.DoEvents()
            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Gerando Relatório"

            oMsg.Show(Me)
            oMsg.Refresh()

            sImp = "CLI001"
            sPath = CurDir() & "\" & "PRE005.TXT"

            If File.Exists(sPath) Then File.Delete(sPath)
            oGrava.CriarArquivo(sPath, fFile, 5000)

#Region "Cabec"
            sAux = String.Concat("CAB=", sDscLoja)
            oGrava.AddText(fFile, sAux & vbNewLine)

            sAux = String.Concat("CAB=RELATÓRIO LISTA DE PREÇO                     >PRE105<                   DATA DA GERAÇÃO ", oData.DToC(Date.Now))
            oGrava.AddText(fFile, sAux & vbNewLine)
            sAux = String.Empty
            sAux = "CAB=___________________________________________________________________________________________________"
            oGrava.AddText(fFile, sAux & vbNewLine)
            sAux = String.Empty
            ' Data columns are 14, 30, 10, 10, 7, 7, 7, 2 and 5 wide, separated by single spaces.
            sAux = "CAB=CODIGO         DESCRIÇÃO                      LINHA      FABRICANTE  COMPRA  MARGEM   VENDA TB   % "
            oGrava.AddText(fFile, sAux & vbNewLine)
#End Region
            For X As Integer = 0 To dtProduto.Rows.Count - 1
                oMsg.lblMSG.Text = String.Concat("Produto ", CStr(X), " de ", CStr(dtProduto.Rows.Count - 1))
                oMsg.lblMSG.Refresh()
                oMsg.Refresh()
                sAux = String.Concat(objSTR.PadR(Trim(CStr(dtProduto.Rows(X).Item("cod_produto"))), 14, " "c), Space(1))
                sAux &= objSTR.PadR(Trim(CStr(dtProduto.Rows(X).Item("dsc_produto"))), 30, " "c) & Space(1)
                ' "?" placeholders become blanks of the column width, as in Pra101.
                If dtProduto.Rows(X).Item("DSC_LINHA_PRODUTO") = "?" Then
                    sAux &= objSTR.PadR("", 10, " "c) & Space(1)
                Else
                    sAux &= objSTR.PadR(CStr(dtProduto.Rows(X).Item("DSC_LINHA_PRODUTO")), 10, " "c) & Space(1)
                End If
                If dtProduto.Rows(X).Item("dsc_fantasia") = "?" Then
                    sAux &= objSTR.PadR("", 10, " "c) & Space(1)
                Else
                    sAux &= objSTR.PadR(CStr(dtProduto.Rows(X).Item("dsc_fantasia")), 10, " "c) & Space(1)

                End If

                sAux &= objSTR.PadL(objAUX.FormatDec(CStr(dtProduto.Rows(X).Item("valor_compra")), iCasasVlr, True), 7, " "c) & Space(1)
                ' Margin is padded as read, without decimal formatting, unlike the purchase and
                ' sale amounts beside it.
                sAux &= objSTR.PadL(CStr(dtProduto.Rows(X).Item("PER_MARGEM")), 7, " "c) & Space(1)
                sAux &= objSTR.PadL(objAUX.FormatDec(CStr(dtProduto.Rows(X).Item("valor_venda")), iCasasVlr, True), 7, " "c) & Space(1)
                sAux &= objSTR.PadL(dtProduto.Rows(X).Item("COD_TRIBUTACAO").ToString, 2, " "c) & Space(1)
                ' Values of three or more characters are rebuilt: padded to 5, trimmed and
                ' stripped of commas and dots, then split with a comma before the last two digits.
                ' Example: "18,00" becomes "1800", then "18,00", then is formatted to 2 decimals
                ' and right-aligned in 5.
                If dtProduto.Rows(X).Item("TRIBUTACAO").ToString.Length >= 3 Then
                    sAux2 = Trim(objSTR.PadL(CStr(dtProduto.Rows(X).Item("TRIBUTACAO")), 5, " "c).ToString.Replace(",", "").Replace(".", ""))

                    ' The split takes the last two characters as decimals, so at least two
                    ' characters must remain after stripping or Substring throws.
                    sAux2 = String.Concat(sAux2.Substring(0, sAux2.Length - 2), ",", sAux2.Substring(sAux2.Length - 2, 2))
                    sAux &= objSTR.PadL(objAUX.FormatDec(sAux2, 2, True), 5, " "c)

                Else
                    ' Shorter values are formatted directly; this branch adds a trailing space
                    ' that the other one does not.
                    sAux &= objSTR.PadL(objAUX.FormatDec(CStr(dtProduto.Rows(X).Item("TRIBUTACAO")), 2, True), 5, " "c) & Space(1)

                End If

                ' The last row gets no line break, leaving no empty final line.
                If X < (dtProduto.Rows.Count - 1) Then
                    oGrava.AddText(fFile, sAux & vbNewLine)
                ElseIf X = (dtProduto.Rows.Count - 1) Then
                    oGrava.AddText(fFile, sAux)
                End If

            Next
            fFile.Close()
            Auxiliar.FechaShow(oMsg)
            SReport.EnvImp("Relatório gerado com sucesso.", sImp, sPath, Me, "")

            Exit Sub
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Pre105", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If fFile Is Nothing Then
            Else
                fFile.Close()
            End If
            Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the discount report to PRO005.TXT and sends it with report code "PRA101". Like Pre105
    ''' it has no empty-table check, so zero rows still produce and send a header-only file.
    ''' </summary>
    Private Sub Pro005(ByVal dtProduto As DataTable, ByVal sDscLoja As String)
        Try
            Application.DoEvents()
            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Gerando Relatório"

            oMsg.Show(Me)
            oMsg.Refresh()

            sImp = "PRA101"
            sPath = String.Concat(CurDir(), "\PRO005.TXT")

            If File.Exists(sPath) Then File.Delete(sPath)
            oGrava.CriarArquivo(sPath, fFile, 5000)

#Region "Cabec"

            sAux = String.Concat("CAB=", sDscLoja)
            oGrava.AddText(fFile, sAux & vbNewLine)

            sAux = String.Concat("CAB=RELATÓRIO DESCONTO                           >PRO005<                          DATA DA GERAÇÃO ", oData.DToC(Date.Now))
            oGrava.AddText(fFile, sAux & vbNewLine)

            sAux = "CAB=_________________________________________________________________________________________________________"
            oGrava.AddText(fFile, sAux & vbNewLine)

            ' Five header lines here: the extra rule after the column titles sets this layout
            ' apart from the other two reports.
            sAux = "CAB=CODIGO         DESCRIÇÃO                      LINHA                PREÇOS (VENDA) DESCONTO($) DESCONTO(%)"
            oGrava.AddText(fFile, sAux & vbNewLine)

            sAux = "CAB=_________________________________________________________________________________________________________"
            oGrava.AddText(fFile, sAux & vbNewLine)
#End Region

            For X As Integer = 0 To dtProduto.Rows.Count - 1
                oMsg.lblMSG.Text = String.Concat("Produto ", CStr(X), " de ", CStr(dtProduto.Rows.Count - 1))
                oMsg.lblMSG.Refresh()
                oMsg.Refresh()
                sAux = String.Concat(objSTR.PadR(Trim(CStr(dtProduto.Rows(X).Item("cod_produto"))), 14, " "c), Space(1))
                sAux &= objSTR.PadR(Trim(CStr(dtProduto.Rows(X).Item("dsc_produto"))), 30, " "c) & Space(1)
                If dtProduto.Rows(X).Item("DSC_LINHA_PRODUTO") = "?" Then
                    sAux &= objSTR.PadR("", 20, " "c) & Space(1)
                Else
                    sAux &= objSTR.PadR(CStr(dtProduto.Rows(X).Item("DSC_LINHA_PRODUTO")), 20, " "c) & Space(1)
                End If

                ' Data widths are 14, 30, 20, 14, 11 and 11 with single spaces, 105 characters,
                ' matching the column header after "CAB=".
                sAux &= objSTR.PadL(objAUX.FormatDec(CStr(dtProduto.Rows(X).Item("valor_venda")), iCasasVlr, True), 14, " "c) & Space(1)

                sAux &= objSTR.PadL(objAUX.FormatDec(CStr(dtProduto.Rows(X).Item("VALOR_DESCONTO")), iCasasVlr, True), 11, " "c) & Space(1)
                ' The percentage uses iCasasVlr decimal places, the same as the money columns.
                sAux &= objSTR.PadL(objAUX.FormatDec(CStr(dtProduto.Rows(X).Item("porcento_desconto")), iCasasVlr, True), 11, " "c)

                ' Only the final row is written without a trailing line break.
                If X < (dtProduto.Rows.Count - 1) Then
                    oGrava.AddText(fFile, sAux & vbNewLine)
                ElseIf X = (dtProduto.Rows.Count - 1) Then
                    oGrava.AddText(fFile, sAux)
                End If

            Next
            fFile.Close()
            Auxiliar.FechaShow(oMsg)
            ' The stream is closed before sending so EnvImp gets the complete file.
            SReport.EnvImp("Relatório gerado com sucesso.", sImp, sPath, Me, "")

            Exit Sub
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Pro105", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If fFile Is Nothing Then
            Else
                fFile.Close()

            End If
            Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Value structure grouping six text fields and three Decimal amounts under the names shown.
    ''' </summary>
    Public Structure PrdEcomm
        Dim sCd_eanpr As String
        Dim sDs_prd As String
        Dim sSt_reg As String
        Dim sNr_cgcpf As String
        Dim sCd_linpr As String
        Dim sCd_prdms As String
        Dim dVl_prcat As Decimal
        Dim dPc_dsc As Decimal
        Dim dQt_est As Decimal
    End Structure

    Private Sub FormImprime_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        Try
            ' Keeps the single report column 31 pixels narrower than the form as it is resized;
            ' any error here, such as the column not yet existing, is absorbed by the empty Catch.
            RelDataGridView.Columns("Nome").Width = Me.Size.Width - 31
        Catch ex As Exception

        End Try
    End Sub
End Class
