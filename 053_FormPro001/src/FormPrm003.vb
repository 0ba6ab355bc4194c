' Lets the user view, change, add or remove one product's entry in a promotion table for a store.
' On load, Primeiro reads the product's first active promotion into drPesquisa and Preencher shows
' it. F3 picks another promotion, and F4 switches to insert mode, where Enter on the table code
' runs VerificaTabela to choose a promotion. F12 and F9 both call verifica to write changes, and
' F9 then closes the form. One shared command, oComando, gets new text and parameters before every
' query. Edits are detected by comparing two joined snapshots of the input boxes, and price and
' discount are derived from each other against dVenda.
Imports Conexao
Imports Almevik
Imports Auxiliares

Public Class FormPrm003

    Public sCodPrd As String = String.Empty
    Public sCodLoja As String = String.Empty

    ''' <summary>
    ''' Base sale price that the two Validated handlers derive price and discount from; the
    ''' price-to-discount step divides by it.
    ''' </summary>
    Public dVenda As Decimal = 0


    ''' <summary>
    ''' Snapshots of table code, price and discount text, joined without separators. Lertela fills
    ''' sTela just before saving, and lertabela fills sTabela after loading or saving. verifica
    ''' saves an edit only when the two differ.
    ''' </summary>
    Private sTela As String = String.Empty
    Private sTabela As String = String.Empty

    ''' <summary>
    ''' Single command reused by every query here; each use replaces CommandText and clears
    ''' Parameters first, so two queries must never be built on it at once.
    ''' </summary>
    Dim oComando As New GenericCommand
    Dim oAdo As New Conexao.ADOSeven.GenericSql


    ''' <summary>
    ''' True while in insert mode, from F4 until a successful insert in verifica; it makes
    ''' VerificaTabela act and steers verifica to its insert branch.
    ''' </summary>
    Private bF4 As Boolean
    ''' <summary>
    ''' Product-promotion row currently shown; Nothing when none is loaded, which skips the edit
    ''' branch of verifica and keeps the Finally of the delete handler from re-enabling Excluir.
    ''' </summary>
    Private drPesquisa As DataRow = Nothing
    Dim dtPesquisa As New DataTable

    ''' <summary>
    ''' Browser that VerificaTabela opens when several promotions match the typed code.
    ''' </summary>
    Dim oBrowser As New Almevik.FormbrowsePrd
    ''' <summary>
    ''' Promotion row chosen by VerificaTabela in insert mode; verifica reads its FLAG_TABELA as
    ''' Me.drAux because a local of the same name hides it there.
    ''' </summary>
    Private drAux As DataRow = Nothing
    Dim oMsg As New FrmShowAlert

    ''' <summary>
    ''' Store entries; each becomes an InsertPromoLoja statement placed ahead of the product insert
    ''' or update in the same batch.
    ''' </summary>
    Public _drLoja As New ArrayList

    ''' <summary>
    ''' Removes the product from the promotion after confirmation. A first read with the promotion
    ''' code decides the stores: when the first result's FLAG_SHARE is "M", every COD_LOJA of the
    ''' second result is used. Any other outcome (no rows, no tables, failed read) uses only
    ''' ProPublicas.sCodLoja. DelPromoProd then builds the delete for those stores, and on success
    ''' Primeiro reloads the screen.
    ''' </summary>
    Private Sub ExcluirButton_Click(sender As Object, e As EventArgs) Handles ExcluirButton.Click
        Dim Dts As New DataSet
        Dim vRepeat() As String = Nothing
        Try
            ' Disabling the button first stops a second click from starting another delete; the
            ' Finally decides whether it comes back.
            If ExcluirButton.Enabled = True Then
                ExcluirButton.Enabled = False
                If MessageBox.Show(Me, "Confirma Exclusão de Produto " & vbNewLine & "da Tabela de Promoção ?" _
                                   , "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
                                   MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' A new alert is created for each delete and painted with Refresh before the
                    ' blocking database work; Finally closes it through Auxiliar.FechaShow.
                    oMsg = New FrmShowAlert
                    oMsg.lblMSG.Text = "Aguarde..."
                    oMsg.Show(Me)
                    oMsg.lblMSG.Refresh()
                    oMsg.Refresh()

                    With oComando
                        .CommandText = CommandProduto.Promocao
                        With .Parameters
                            .Clear()
                            .AddWithValue("@CODPROMO", Trim(TabelaTextBox.Text))
                        End With
                        If oAdo.GenericReadSql(Dts, oComando, "Excluir", Nothing, True) Then
                            If Dts.Tables.Count > 0 Then
                                If Dts.Tables(0).Rows.Count > 0 AndAlso Dts.Tables(0).Rows(0)("FLAG_SHARE") = "M" Then
                                    ' vRepeat grows by one slot per row: the first pass creates
                                    ' one element and ReDim Preserve keeps the earlier codes, so
                                    ' three rows give indexes 0 to 2.
                                    For I As Integer = 0 To Dts.Tables(1).Rows.Count - 1
                                        If I = 0 Then
                                            ReDim vRepeat(0)
                                        Else
                                            ReDim Preserve vRepeat(I)
                                        End If
                                        vRepeat(I) = Dts.Tables(1).Rows(I)("COD_LOJA").ToString
                                    Next
                                Else
                                    ReDim vRepeat(0)
                                    vRepeat(0) = ProPublicas.sCodLoja
                                End If
                            Else
                                ReDim vRepeat(0)
                                vRepeat(0) = ProPublicas.sCodLoja
                            End If
                        Else
                            ReDim vRepeat(0)
                            vRepeat(0) = ProPublicas.sCodLoja
                        End If
                        ' The second argument is True only when the first read returned a row
                        ' whose FLAG_TABELA is "Q", so Dts must still hold that read here.
                        .CommandText = CommandProduto.DelPromoProd(vRepeat, Dts.Tables.Count > 0 AndAlso Dts.Tables(0).Rows.Count > 0 AndAlso Dts.Tables(0).Rows(0)("FLAG_TABELA") = "Q")
                        With .Parameters
                            .Clear()
                            .AddWithValue("@CODPRO", sCodPrd)
                            .AddWithValue("@CODPROMO", Trim(TabelaTextBox.Text))
                            ' The quantities come from the row being deleted, so drPesquisa must
                            ' be loaded before Excluir is used.
                            .AddWithValue("@QTDCOMPRE", drPesquisa("QTD_COMPRE").ToString)
                            .AddWithValue("@QTDPAGUE", drPesquisa("QTD_PAGUE").ToString)
                        End With
                        If Not oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                            ExcluirButton.Enabled = True
                            Exit Sub
                        Else
                            ' Clearing the row before Primeiro means the Finally sees Nothing
                            ' unless Primeiro loads another active promotion.
                            drPesquisa = Nothing
                            Call Primeiro()
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Excluir", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ExcluirButton.Enabled = True
        Finally
            ' Runs on every path, including a No at the confirmation, and re-enables the button
            ' only while an active row is loaded.
            Call Auxiliar.FechaShow(oMsg)
            If Not drPesquisa Is Nothing Then
                If drPesquisa("status_produto").ToString.ToUpper = "A" Then
                    ExcluirButton.Enabled = True
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the selection form for this product in mode "M". Unless the user leaves it (bSair),
    ''' its chosen row becomes drPesquisa and is shown. The button is off during the dialog and
    ''' comes back afterwards or on error.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        Dim oBrowse As New Almevik.Formsl001
        Try
            If F3Button.Enabled = True Then
                F3Button.Select()
                F3Button.Enabled = False

                oBrowse.sCodPrd = sCodPrd
                oBrowse.cOpcao = "M"c
                oBrowse.ShowDialog()

                If oBrowse.bSair = False Then
                    drPesquisa = oBrowse.drPesquisa
                    Call Preencher()
                End If

                F3Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F3Button.Enabled = True
        Finally
            ' Disposed on every path, because a form shown with ShowDialog is not disposed when it
            ' closes.
            oBrowse.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Switches to insert mode: clears the screen and focuses the table code so that Enter runs
    ''' VerificaTabela. The button stays disabled until verifica inserts successfully, or comes back
    ''' with bF4 reset if this handler fails.
    ''' </summary>
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        Dim dTable As New DataTable
        Try
            If F4Button.Enabled = True Then
                F4Button.Select()
                F4Button.Enabled = False
                bF4 = True
                Call limpatela()

                TabelaTextBox.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F4Button.Enabled = True
            bF4 = False
        End Try
    End Sub

    ''' <summary>
    ''' Saves any pending change through verifica and then closes. verifica shows its own failures
    ''' and never throws, so the form closes whether or not a save happened.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled = True Then
                F9Button.Select()
                F9Button.Enabled = False

                Call verifica()
                Close()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Saves without closing, but only when a table code is typed and the price or discount is
    ''' above zero; otherwise the key does nothing.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled = True AndAlso Trim(TabelaTextBox.Text) <> String.Empty Then
                ' The comma is swapped for a point first, so Val reads the decimal part too. For
                ' example, "0,50" reads as 0.5.
                If Val(DescontoTextBox.Text.Replace(",", ".")) > 0 OrElse Val(PrecoTextBox.Text.Replace(",", ".")) > 0 Then
                    F12Button.Select()
                    F12Button.Enabled = False
                    Call verifica()
                    F12Button.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Sets STATUS_PRODUTO to "A" for this product, store and promotion. On success it re-enables
    ''' Excluir and marks drPesquisa active too, so the screen agrees with the database. drPesquisa
    ''' must be loaded before this is called.
    ''' </summary>
    Private Function Ativar() As Boolean
        Try
            With oComando
                .CommandText = "UPDATE TB_PROMO_PRODUTO SET " _
                                & "STATUS_PRODUTO = @STATUS " _
                                & "WHERE COD_PRODUTO = @CODPRO AND COD_LOJA = @CODLOJA AND COD_PROMOCAO = @CODPROMO"
                With .Parameters
                    .Clear()
                    .AddWithValue("@STATUS", "A")
                    .AddWithValue("@CODPRO", sCodPrd)
                    .AddWithValue("@CODLOJA", Trim(sCodLoja))
                    .AddWithValue("@CODPROMO", Trim(TabelaTextBox.Text))
                End With
                If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                    ExcluirButton.Enabled = True
                    drPesquisa("status_produto") = "A"
                    Return True
                Else
                    Return False
                End If

            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Ativo", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Starts with both value boxes disabled; Preencher or VerificaTabela enable one of them once a
    ''' promotion is known, and Primeiro may go straight to insert mode or close the form.
    ''' </summary>
    Private Sub FormPrm003_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Call habilita(False)
            TabelaTextBox.Select()
            Call Primeiro()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FomrPrm003_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Timer1 starts only once the form is visible, not at Load.
    ''' </summary>
    Private Sub FormPrm003_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Enables or disables the price and discount boxes together; the Object argument is converted
    ''' to Boolean on assignment.
    ''' </summary>
    Private Sub habilita(bHab As Object)
        Try
            PrecoTextBox.Enabled = bHab
            DescontoTextBox.Enabled = bHab
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro habilita", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Records the saved-state snapshot in sTabela; it runs after Preencher and after each
    ''' successful save, so verifica sees no change until the user edits. For example, code 10 with
    ''' price "9,90" and discount "0,00" gives "109,900,00".
    ''' </summary>
    Private Sub lertabela()
        Try
            sTabela = Trim(TabelaTextBox.Text) & Trim(PrecoTextBox.Text) &
                Trim(DescontoTextBox.Text)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the current-screen snapshot in sTela the same way as sTabela, so verifica can compare
    ''' the two strings directly; on an error the previous value stays.
    ''' </summary>
    Private Sub Lertela()
        Try
            sTela = Trim(TabelaTextBox.Text) & Trim(PrecoTextBox.Text) &
                Trim(DescontoTextBox.Text)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resets the inputs to an empty code and amounts of "0,00", written with a comma decimal to
    ''' match how the KeyPress and Validated handlers read values.
    ''' </summary>
    Private Sub limpatela()
        Try
            TabelaTextBox.Text = String.Empty
            PrecoTextBox.Text = "0,00"
            DescontoTextBox.Text = "0,00"
            PromocaoLabel.Text = String.Empty
            StatusLabel.Text = String.Empty

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Shows drPesquisa on screen and ends by taking the saved-state snapshot. A status of "A"
    ''' shows ATIVO and any other shows EXCLUIDO. When flag_tabela or flag_promocao is "F", only the
    ''' price box is editable; otherwise only the discount box is, and focus moves to the editable
    ''' one.
    ''' </summary>
    Private Sub Preencher()
        Try
            If drPesquisa Is Nothing Then Exit Sub
            Call limpatela()
            With drPesquisa
                TabelaTextBox.Text = .Item("cod_promocao")
                PromocaoLabel.Text = .Item("dsc_promocao")
                If .Item("status_produto") = "A" Then
                    StatusLabel.Text = "ATIVO"
                Else
                    StatusLabel.Text = "EXCLUIDO"
                End If
                If .Item("flag_tabela") = "F" OrElse .Item("flag_promocao") = "F" Then
                    DescontoTextBox.Enabled = False
                    PrecoTextBox.Enabled = True
                    PrecoTextBox.Select()
                Else
                    DescontoTextBox.Enabled = True
                    PrecoTextBox.Enabled = False
                    DescontoTextBox.Select()
                End If

                ' Both amounts are formatted to ProPublicas.iCasasVlr places, the same count the
                ' KeyPress handlers pass to FormatVal.Valor.
                DescontoTextBox.Text = objAUX.FormatDec(.Item("nro_desconto"), ProPublicas.iCasasVlr, True)
                PrecoTextBox.Text = objAUX.FormatDec(.Item("vlr_final"), ProPublicas.iCasasVlr, True)

            End With

            Call lertabela()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Peenche", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the product's row for the typed table code and makes it drPesquisa only when exactly
    ''' one row comes back; zero or several rows return False and leave drPesquisa as it was.
    ''' </summary>
    Private Function Pesquisa() As Boolean
        Try

            dtPesquisa = New DataTable
            oComando.CommandText = StringConexao.PromoProduto(TabelaTextBox.Text, False)
            With oComando.Parameters
                .Clear()
                .AddWithValue("@codloja", Trim(sCodLoja))
                .AddWithValue("@codpro", Trim(sCodPrd))
                .AddWithValue("@codpromo", Trim(TabelaTextBox.Text))
            End With
            If oAdo.GenericReadSql(dtPesquisa, oComando, "Cliente", Nothing, True) Then
                If dtPesquisa.Rows.Count = 1 Then
                    drPesquisa = dtPesquisa.Rows(0)
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Pesquisa", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads and shows the first active promotion for this product and store. If there is none, it
    ''' counts the promotions of the store in ProPublicas.sCodLoja. With some, it offers to add one
    ''' (the F4 path) or else runs the F9 path, which saves nothing here and closes. With none, it
    ''' says so and closes.
    ''' </summary>
    Private Sub Primeiro()
        Dim Tb_aux As New DataTable
        Try

            ' The shared connection is assigned to oComando here, ahead of the first query the
            ' form runs.
            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = StringConexao.PesqPromo("", True)

            oComando.Parameters.Clear()
            With oComando.Parameters
                .AddWithValue("@status", "A")
                .AddWithValue("@codpro", Trim(sCodPrd))
                .AddWithValue("@codloja", Trim(sCodLoja))
            End With
            dtPesquisa = New DataTable
            ' Cleared before the read so that a failed or empty result leaves no stale row for
            ' verifica or Excluir.
            drPesquisa = Nothing

            If oAdo.GenericReadSql(dtPesquisa, oComando, "Promocao", Nothing, True) AndAlso dtPesquisa.Rows.Count > 0 Then
                drPesquisa = dtPesquisa.Rows(0)
                Call Preencher()
            Else
                oComando.CommandText = StringConexao.VerificaPromo(True)
                With oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                End With
                ' Reads column QTD of the first row; a failed read or an empty result is handled
                ' like a count of zero.
                If oAdo.GenericReadSql(Tb_aux, oComando, "Promo", Nothing, True) AndAlso Tb_aux.Rows.Count > 0 AndAlso Tb_aux.Rows(0)("QTD") > 0 Then
                    If MessageBox.Show(Me, "Não Existe Tabela Para Esse Produto. Deseja Incluir Uma Nova Tabela?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        Call F4Button_Click(New Object, New EventArgs)
                    Else
                        Call F9Button_Click(New Object, New EventArgs)
                    End If
                Else
                    MessageBox.Show(Me, "Não Existe Promoção Cadastrada Para a Loja.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Close()
                End If
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Primeiro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the screen to the database in one of two ways. In edit mode, with a loaded row and a
    ''' changed snapshot, it asks for confirmation and runs the store inserts plus UpdateProdPromo
    ''' as one batch. In insert mode, with a table code and a positive price or discount, it first
    ''' rejects a product already in that table, then runs the store inserts plus InsertProdPromo.
    ''' In any other state it does nothing.
    ''' </summary>
    Private Sub verifica()
        ' This local DataTable hides the drAux field inside verifica, which is why the insert
        ' branch reaches the field as Me.drAux.
        Dim drAux As DataTable = New DataTable
        Try
            Call Lertela()

            If bF4 = False AndAlso sTabela <> sTela AndAlso drPesquisa IsNot Nothing Then
                If MessageBox.Show(Me, "Confirma Alterações ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    oComando.CommandText = String.Empty
                    ' Each store statement ends with a newline and the product statement is
                    ' appended last, so the whole batch runs as one command.
                    If Not _drLoja Is Nothing Then
                        For I As Integer = 0 To _drLoja.Count - 1
                            With oComando
                                .CommandText &= StringConexao.InsertPromoLoja(_drLoja.Item(I)) & vbNewLine
                            End With
                        Next
                    End If
                    oComando.CommandText &= StringConexao.UpdateProdPromo()
                    With oComando
                        With .Parameters
                            .Clear()
                            .AddWithValue("@codloja", (Trim(sCodLoja)))
                            .AddWithValue("@codpro", Trim(sCodPrd))
                            .AddWithValue("@codpromo", Trim(TabelaTextBox.Text))
                            ' @codpromo1 is the code of the loaded row and @codpromo the code now
                            ' typed; the two differ when the table box was edited.
                            .AddWithValue("@codpromo1", drPesquisa.Item("cod_promocao"))
                            .AddWithValue("@vlrfinal", Val(PrecoTextBox.Text.Replace(",", ".")))
                            .AddWithValue("@nrodesc", Val(DescontoTextBox.Text.Replace(",", ".")))
                            ' Quantity tables ("Q") store 1 to buy and 1 to pay; every other table
                            ' stores 0 for both.
                            If drPesquisa("FLAG_TABELA") = "Q" Then
                                .AddWithValue("@QTDCOMPRE", 1)
                                .AddWithValue("@QTDPAGUE", 1)
                            Else
                                .AddWithValue("@QTDCOMPRE", 0)
                                .AddWithValue("@QTDPAGUE", 0)
                            End If
                        End With
                        If Not oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                            MessageBox.Show(Me, "Não Foi Possivel Atualizar Promoção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        Else
                            ' Refreshing sTabela after the save means a following F9 or F12 sees
                            ' no change and does not ask again.
                            Call lertabela()
                        End If
                    End With
                Else
                    Exit Sub
                End If
            ElseIf bF4 = True AndAlso Trim(TabelaTextBox.Text) <> String.Empty Then
                If Val(DescontoTextBox.Text.Replace(",", ".")) > 0 OrElse Val(PrecoTextBox.Text.Replace(",", ".")) > 0 Then
                    oComando.CommandText = StringConexao.PromoProduto(Trim(TabelaTextBox.Text), False)
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@codloja", Trim(sCodLoja))
                        .AddWithValue("@codpro", Trim(sCodPrd))
                        .AddWithValue("@codpromo", Trim(TabelaTextBox.Text))
                    End With
                    ' Any returned row means the product is already in this table, so nothing is
                    ' inserted.
                    If oAdo.GenericReadSql(drAux, oComando, "PromoProd", Nothing, True) AndAlso drAux.Rows.Count > 0 Then
                        MessageBox.Show(Me, "Produto já Cadastrado na Tabela : " & TabelaTextBox.Text & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    oComando.CommandText = String.Empty
                    If Not _drLoja Is Nothing Then
                        For I As Integer = 0 To _drLoja.Count - 1
                            With oComando
                                .CommandText &= StringConexao.InsertPromoLoja(_drLoja.Item(I)) & vbNewLine
                            End With
                        Next
                    End If
                    oComando.CommandText &= StringConexao.InsertProdPromo
                    With oComando
                        With .Parameters
                            .Clear()
                            .AddWithValue("@codpro", Trim(sCodPrd))
                            .AddWithValue("@codpromo", Trim(TabelaTextBox.Text))
                            .AddWithValue("@STATUS", "A")
                            .AddWithValue("@vlrfinal", Val(PrecoTextBox.Text.Replace(",", ".")))
                            .AddWithValue("@nrodesc", Val(DescontoTextBox.Text.Replace(",", ".")))
                            ' The change date comes from DTA_FATURAMENTO of Publicas.drEmpresa,
                            ' not from the system clock.
                            .AddWithValue("@DTAULTALTERACAO", Publicas.drEmpresa("DTA_FATURAMENTO"))
                            ' The table chosen in VerificaTabela is checked for Nothing because
                            ' none may have been resolved.
                            If Not Me.drAux Is Nothing AndAlso Me.drAux("FLAG_TABELA") = "Q" Then
                                .AddWithValue("@QTDCOMPRE", 1)
                                .AddWithValue("@QTDPAGUE", 1)
                            Else
                                .AddWithValue("@QTDCOMPRE", 0)
                                .AddWithValue("@QTDPAGUE", 0)
                            End If
                        End With
                        If Not oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                            MessageBox.Show(Me, "Não Foi Possivel Inserir Promoção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            Exit Sub
                        Else
                            ' Leaving insert mode sends later saves to the edit branch, and
                            ' Pesquisa loads the new row into drPesquisa so that branch has a row
                            ' to work with.
                            bF4 = False
                            F4Button.Enabled = True
                            If Not Pesquisa() Then
                                MessageBox.Show(Me, "Promoção Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            End If
                            Call lertabela()
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Verifica", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the typed table code to a promotion, but only in insert mode. It searches with
    ''' StringConexao.Promocao using True and, if nothing is found, again with False. Several
    ''' matches open the browser to pick one, and a single match is taken directly. The amounts are
    ''' then reset, the editable box follows the same "F" rule as Preencher, and the labels are
    ''' filled. Outside insert mode it returns False, so the caller clears the code.
    ''' </summary>
    Private Function VerificaTabela() As Boolean
        Dim bRetorno As Boolean = Nothing
        Dim bAchouTab As Boolean = False

        Try

            If bF4 = True Then
                bRetorno = False
                drAux = Nothing
                oComando.CommandText = StringConexao.Promocao(Trim(TabelaTextBox.Text), True, ProPublicas.sCodLoja)
                dtPesquisa = New DataTable
                bAchouTab = oAdo.GenericReadSql(dtPesquisa, oComando, "Promocao", Nothing, True) AndAlso dtPesquisa.Rows.Count > 0
                If bAchouTab = False Then
                    oComando.CommandText = StringConexao.Promocao(Trim(TabelaTextBox.Text), False, ProPublicas.sCodLoja)
                    dtPesquisa = New DataTable
                    bAchouTab = oAdo.GenericReadSql(dtPesquisa, oComando, "Promocao", Nothing, True) AndAlso dtPesquisa.Rows.Count > 0
                End If
                If bAchouTab Then
                    If dtPesquisa.Rows.Count > 1 Then
                        drAux = oBrowser.BrowseTable(dtPesquisa, "Promoção", "M", False, False, False, True, True, False, False)
                        ' Closing the browser without a choice returns False, so the caller clears
                        ' the code.
                        If drAux Is Nothing Then
                            Exit Function
                        End If
                    ElseIf dtPesquisa.Rows.Count = 1 Then
                        drAux = dtPesquisa.Rows(0)
                    Else
                        MessageBox.Show(Me, "Promoção Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk,
                                        MessageBoxDefaultButton.Button1)
                        Exit Function
                    End If

                    DescontoTextBox.Text = "0,00"
                    PrecoTextBox.Text = "0,00"
                    If drAux.Item("flag_tabela") = "F" OrElse drAux.Item("flag_promocao") = "F" Then
                        DescontoTextBox.Enabled = False
                        PrecoTextBox.Enabled = True
                        PrecoTextBox.Select()
                    Else
                        DescontoTextBox.Enabled = True
                        PrecoTextBox.Enabled = False
                        DescontoTextBox.Select()
                    End If

                    bRetorno = True

                    PromocaoLabel.Text = Trim(drAux.Item("dsc_promocao"))
                    ' The box is rewritten with the chosen row's trimmed code, so it holds the
                    ' stored code of the promotion picked.
                    TabelaTextBox.Text = Trim(drAux.Item("cod_promocao"))

                Else
                    TabelaTextBox.Text = String.Empty
                    DescontoTextBox.Text = "0,00"
                    PrecoTextBox.Text = "0,00"
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaTabela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Lets through only digits, control keys, Enter and the comma. Other keys are swallowed by
    ''' setting Handled, and accepted ones go to FormatVal.Valor with ProPublicas.iCasasVlr places.
    ''' </summary>
    Private Sub DescontoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DescontoTextBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> Chr(Keys.Return) AndAlso e.KeyChar <> ","c Then
                e.Handled = True
                e.Handled = True
            Else
                Call FormatVal.Valor(e, DescontoTextBox, False, ProPublicas.iCasasVlr)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DesconoTextbox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Maps F3, F4, F9 and F12 to their buttons; each handler checks its own button's Enabled
    ''' state, so the key of a disabled button does nothing.
    ''' </summary>
    Private Sub FormPrm003_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F3
                    Call F3Button_Click(sender, New EventArgs)
                Case Keys.F4
                    Call F4Button_Click(sender, New EventArgs)
                Case Keys.F9
                    Call F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    Call F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPrm003_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Same key filter as the discount box, passing accepted keys to FormatVal.Valor for the price
    ''' box.
    ''' </summary>
    Private Sub PrecoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PrecoTextBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> Chr(Keys.Return) AndAlso e.KeyChar <> ","c Then
                e.Handled = True
            Else
                Call FormatVal.Valor(e, PrecoTextBox, False, ProPublicas.iCasasVlr)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecoTextbox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter on the table code runs VerificaTabela; when it returns False, the box is emptied and
    ''' focused for another try.
    ''' </summary>
    Private Sub TabelaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TabelaTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Return Then
                If Not VerificaTabela() Then
                    TabelaTextBox.Text = String.Empty
                    TabelaTextBox.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "TabelaTextbox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Formats the discount to 2 places, caps it at 100, and rewrites the price as dVenda less that
    ''' percentage. For example, dVenda 50 with discount 10 gives 50 - 5 = 45, and a typed 120
    ''' becomes 100, giving a price of 0.
    ''' </summary>
    Private Sub DescontoTextBox_Validated(sender As Object, e As EventArgs) Handles DescontoTextBox.Validated
        Dim dResult As Decimal = 0

        Try
            Call FormatVal.Valor(Nothing, DescontoTextBox, True, 2)

            If Val(DescontoTextBox.Text.Replace(",", ".")) > 100 Then
                DescontoTextBox.Text = "100,00"
            End If
            dResult = Convert.ToDouble(dVenda) * Val(DescontoTextBox.Text.Replace(",", ".")) / 100
            dResult = dVenda - dResult

            PrecoTextBox.Text = objAUX.FormatDec(dResult, ProPublicas.iCasasVlr, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescontoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Formats the price and rewrites the discount as the percentage it lies below dVenda. For
    ''' example, dVenda 50 with price 45 gives 100 * 45 / 50 = 90, so the discount is 10. With
    ''' dVenda at zero, the Double division gives infinity or NaN, and storing that in the Decimal
    ''' throws, which the Catch shows.
    ''' </summary>
    Private Sub PrecoTextBox_Validated(sender As Object, e As EventArgs) Handles PrecoTextBox.Validated
        Dim dResult As Decimal = 0

        Try
            Call FormatVal.Valor(Nothing, PrecoTextBox, True, ProPublicas.iCasasVlr)

            dResult = (100 * Val(PrecoTextBox.Text.Replace(",", "."))) / Convert.ToDouble(dVenda)
            dResult = 100 - dResult
            'Ordem Inversa para gerar a Taxa não Arrendodar
            DescontoTextBox.Text = objAUX.FormatDec(dResult, 2, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
