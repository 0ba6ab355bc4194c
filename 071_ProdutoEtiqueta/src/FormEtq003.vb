' Builds a list of products and label quantities for printing. Each product is found by
' description or numeric code, its details are shown, and a quantity to print is entered. Enter in
' the description box runs selecionarProduto, which queries the store's products and fills the
' screen through PreencheCampos. Enter in the quantity box either appends the code to the parallel
' public arrays and to sQuery, or adds the quantity to an existing entry through VerificaProd. F12
' turns sQuery into a multi-product query and closes the form, and F9 closes after a confirmation.
' dtProduto holds the last selected product and is read by the quantity handlers, so a product
' must be chosen before its quantity is entered.
Imports Almevik
Imports Auxiliares
Imports Auxiliares.Auxiliar

Public Class FormEtq003


    ''' <summary>
    ''' Holds the product rows from the latest search or detail query; the quantity handlers and
    ''' tbx_Imp_TextChanged always read row 0 of it.
    ''' </summary>
    Dim dtProduto As New DataTable
    Dim oMsg As New Auxiliares.FrmShowAlert
    Dim oADOSeven As New Conexao.ADOSeven.GenericSql
    Dim oBrowser As New Almevik.FormbrowsePrd
    Dim ComandoEtq As New ComandoEtq

    Dim GC As New Conexao.GenericCommand
    Dim strDados As New Conexao.Util.Server
    ''' <summary>
    ''' Connection object handed to VerDadosInicial at load and assigned to GC.Connection before
    ''' every query.
    ''' </summary>
    Dim objConn = New Object

    Dim bVer As Boolean
    ''' <summary>
    ''' True when the description box held a number, so the search is treated as a lookup by product
    ''' code.
    ''' </summary>
    Dim bPesqPorCod As Boolean
    Public sCodProd As String
    Public sQuery As String
    ''' <summary>
    ''' Parallel arrays indexed by iAux: arrProdutos holds the product code, arrEtiquetas the label
    ''' count as text, and arrSeq the 1-based sequence number of the same entry.
    ''' </summary>
    Public arrEtiquetas(1), arrProdutos(1), arrSeq(1), arrPromo(2) As String
    ''' <summary>
    ''' Field initializers run in declaration order, so this takes the length of arrEtiquetas(1),
    ''' which is 2, and is used as the current capacity.
    ''' </summary>
    Private iQtdEtq As Integer = arrEtiquetas.Length
    ''' <summary>
    ''' iAux is the next free slot in the parallel arrays; iQuery selects the query shape in
    ''' SelecaoIndividual (1 for one product, 2 for the final list).
    ''' </summary>
    Private iAux, iQuery As Integer
    Private objAux As Auxiliares.Auxiliar
    Private bF12 As Boolean
    Private bQuantidade As Boolean
    Dim drPromo As DataRow = Nothing
    Public bPromo, bSair As Boolean

#Region "Functions"

    ''' <summary>
    ''' Resets the detail labels and the quantity box after an entry is added, and returns focus to
    ''' the description box for the next product.
    ''' </summary>
    Private Sub LimpaTela()
        Try

            ' Clearing tbx_Imp fires tbx_Imp_TextChanged, which writes lbl_Final from the previous
            ' product, so lbl_Final must be cleared later in this method.
            tbx_Imp.Text = String.Empty
            tbx_Imp.Enabled = False
            lbl_Atrib1.Text = String.Empty
            lbl_Atrib2.Text = String.Empty
            lbl_cod.Text = String.Empty
            lbl_conv.Text = String.Empty
            tbx_Desc.Text = String.Empty
            lbl_desTec.Text = String.Empty
            lbl_dtaAtu.Text = String.Empty
            lbl_emb.Text = String.Empty
            lbl_End.Text = String.Empty
            lbl_estq.Text = String.Empty
            lbl_Fab.Text = String.Empty
            lbl_margem.Text = String.Empty
            lbl_precCompra.Text = String.Empty
            lbl_precVend.Text = String.Empty
            lbl_Tipo.Text = String.Empty
            lbl_Tot.Text = String.Empty
            lbl_uni.Text = String.Empty
            lbl_Final.Text = String.Empty
            tbx_Desc.Select()
        Catch ex As Exception
            Throw New Exception("LimpaTela-" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the full record for sCodProd in the current store and copies it into the labels. A
    ''' missing row shows a message instead, and the wait alert is closed in every case.
    ''' </summary>
    Private Sub PreencheCampos()

        Try
            dtProduto = New DataTable
            ' Mode 1 asks SelecaoIndividual for the single-product query.
            iQuery = 1
            GC.CommandText = ComandoEtq.SelecaoIndividual(sCodProd, ProPublicas.sCodLoja, iQuery)
            GC.Parameters.Clear()
            GC.Connection = objConn

            ' The optional text columns are checked for DBNull one by one; the numeric columns
            ' after them are converted directly with CStr.
            If oADOSeven.GenericReadSql(dtProduto, GC, "ProdutoIndividual", Nothing, True) AndAlso dtProduto.Rows.Count > 0 Then
                If IsDBNull(dtProduto.Rows(0)("DSC_TECNICO")) Then
                    lbl_desTec.Text = String.Empty
                Else
                    lbl_desTec.Text = CStr(dtProduto.Rows(0)("DSC_TECNICO"))
                End If
                If IsDBNull(dtProduto.Rows(0)("ATRIBUTO1")) Then
                    lbl_Atrib1.Text = String.Empty
                Else
                    lbl_Atrib1.Text = CStr(dtProduto.Rows(0)("ATRIBUTO1"))
                End If
                If IsDBNull(dtProduto.Rows(0)("ATRIBUTO2")) Then
                    lbl_Atrib2.Text = String.Empty
                Else
                    lbl_Atrib2.Text = CStr(dtProduto.Rows(0)("ATRIBUTO2"))
                End If
                If IsDBNull(dtProduto.Rows(0)("FABRICANTE")) Then
                    lbl_Fab.Text = String.Empty
                Else
                    lbl_Fab.Text = CStr(dtProduto.Rows(0)("FABRICANTE"))
                End If
                If IsDBNull(dtProduto.Rows(0)("TIPO")) Then
                    lbl_Tipo.Text = String.Empty
                Else
                    lbl_Tipo.Text = CStr(dtProduto.Rows(0)("TIPO"))
                End If
                If IsDBNull(dtProduto.Rows(0)("ENDERECO")) Then
                    lbl_End.Text = String.Empty
                Else
                    lbl_End.Text = CStr(dtProduto.Rows(0)("ENDERECO"))
                End If
                If IsDBNull(dtProduto.Rows(0)("CONVERSOR")) Then
                    lbl_conv.Text = String.Empty
                Else
                    lbl_conv.Text = CStr(dtProduto.Rows(0)("CONVERSOR"))
                End If

                lbl_margem.Text = CStr(dtProduto.Rows(0)("PER_MARGEM"))
                lbl_cod.Text = CStr(dtProduto.Rows(0)("COD_PRODUTO"))
                lbl_precCompra.Text = CStr(dtProduto.Rows(0)("VALOR_COMPRA"))
                lbl_precVend.Text = CStr(dtProduto.Rows(0)("VALOR_VENDA"))
                lbl_uni.Text = CStr(dtProduto.Rows(0)("UNITARIO"))
                lbl_emb.Text = CStr(dtProduto.Rows(0)("QTA_EMBALAGEM"))
                lbl_estq.Text = CStr(dtProduto.Rows(0)("QTA_ESTOQUE"))
                ' A code lookup defaults the quantity to 1 and replaces the typed code with the
                ' product name; a description search defaults the quantity to the stock on hand.
                If bPesqPorCod Then
                    tbx_Desc.Text = dtProduto.Rows(0)("DSC_PRODUTO").ToString()
                    tbx_Imp.Text = "1"
                Else
                    tbx_Imp.Text = CStr(dtProduto.Rows(0)("QTA_ESTOQUE"))
                End If
                lbl_dtaAtu.Text = DateTime.Now().ToString("dd/MM/yyyy")
                ' Both label texts go through CDec, so fractional values are kept when
                ' multiplying, e.g. 4 × 12 = 48.
                lbl_Tot.Text = CStr(CDec(lbl_estq.Text) * CDec(lbl_uni.Text))
                ' Shows the product name with the quantity to print; tbx_Imp_TextChanged rebuilds
                ' the same text as the user edits the quantity.
                lbl_Final.Text = CStr(dtProduto.Rows(0)("DSC_PRODUTO") + "   IMPRIME : " + tbx_Imp.Text)
            Else
                MessageBox.Show(Me, "Não Foram Encontrados Dados Para Este Produto !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            End If


        Catch ex As Exception
            Throw New Exception("PreencheCampos-" & vbNewLine & ex.Message)
        Finally
            FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Searches active products of the current store by the typed text and returns the chosen
    ''' product's name, which the caller puts back into the description box. It returns an empty
    ''' string when nothing is chosen, and sets sCodProd for PreencheCampos.
    ''' </summary>
    Public Function selecionarProduto(ByVal sDescricao As String) As String

        Dim drItem As DataRow = Nothing
        Dim bTodos As Boolean = True
        Try
            selecionarProduto = String.Empty
            bPesqPorCod = False
            sCodProd = String.Empty

            ' An empty search lists every product, so the user is asked first. Answering No skips
            ' the query and the method returns an empty string.
            If sDescricao = String.Empty Then
                If MessageBox.Show(Me, "Sem Informações a Pesquisa Pode Demorar," + vbNewLine + Space(12) + "Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                    bTodos = False
                End If
            End If

            ' Reads the box itself rather than the parameter; the caller passes the same text,
            ' trimmed.
            If IsNumeric(Trim(tbx_Desc.Text)) Then
                bPesqPorCod = True
            End If

            If bTodos Then
                dtProduto = New DataTable

                oMsg = New Auxiliares.FrmShowAlert
                oMsg.lblMSG.Text = "Aguarde..."
                oMsg.Show(Me)
                oMsg.Refresh()
                oMsg.lblMSG.Refresh()

                GC.CommandText = Almevik.StringConexao.RecProduto(ProPublicas.sCodLoja, sDescricao, False, String.Empty, String.Empty, "A", 1, False, False)
                GC.Parameters.Clear()
                GC.Connection = objConn

                If oADOSeven.GenericReadSql(dtProduto, GC, "Produto", Nothing, True) AndAlso dtProduto.Rows.Count > 0 Then
                    FechaShow(oMsg)
                    ' A single match is taken directly; with several matches the user picks one in
                    ' the browser, and cancelling leaves sCodProd empty and returns an empty
                    ' string.
                    If dtProduto.Rows.Count = 1 Then
                        selecionarProduto = dtProduto.Rows(0)("DSC_PRODUTO").ToString
                        sCodProd = dtProduto.Rows(0)("COD_PRODUTO").ToString
                        PreencheCampos()
                        tbx_Imp.Enabled = True
                        tbx_Imp.Select()
                    Else
                        drItem = oBrowser.BrowseTable(dtProduto, "Produtos", "P", False, False, False, True, True, False, False)
                        If drItem Is Nothing = False Then
                            selecionarProduto = drItem("DSC_Produto")
                            sCodProd = drItem("COD_PRODUTO")
                            PreencheCampos()
                            tbx_Imp.Enabled = True
                            tbx_Imp.Select()
                        End If
                    End If
                Else
                    ' A blank search with no results stays silent; only a typed search that found
                    ' nothing shows a message.
                    If Not sDescricao = String.Empty Then
                        MessageBox.Show(Me, "Produto Não Encontrado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("selecionarProduto-" & vbNewLine & ex.Message)
        Finally
            FechaShow(oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Looks for sCodProd among the products already listed. When found, it adds iQtdProd to that
    ''' entry's label count and returns -1, otherwise 0. Example: an entry holding "5" plus 3
    ''' becomes "8". Callers test it with Not, where Not 0 is -1 (true, add a new entry) and Not -1
    ''' is 0 (false, already merged).
    ''' </summary>
    Private Function VerificaProd(ByVal sCodProd As String, ByVal iQtdProd As Integer) As Integer

        Try
            VerificaProd = 0
            For i = 0 To arrProdutos.Length - 1
                If Not arrProdutos(i) Is Nothing Then
                    If arrProdutos(i).ToString = sCodProd Then
                        ' The count is stored back as text because arrEtiquetas is a String array.
                        arrEtiquetas(i) = CStr(Convert.ToInt32(arrEtiquetas(i).ToString) + iQtdProd)
                        VerificaProd = -1
                        Exit For
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("VerificaProd-" & vbNewLine & ex.Message)
        End Try

    End Function

#End Region

#Region "ControlFuncEvents"

    ''' <summary>
    ''' Prepares the store and connection data, clears the screen, and asks once whether quantities
    ''' will be typed by hand.
    ''' </summary>
    Private Sub FormEtq003_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ProPublicas.VerDadosInicial(Me, strDados, objConn, False, False, ProPublicas.sCodLoja, bVer, False, False, Auxiliares.Auxiliar.TipoConexao.SqlServer, False)

            tbx_Imp.Text = String.Empty
            tbx_Imp.Enabled = False
            lbl_Atrib1.Text = String.Empty
            lbl_Atrib2.Text = String.Empty
            lbl_cod.Text = String.Empty
            lbl_conv.Text = String.Empty
            lbl_desTec.Text = String.Empty
            lbl_dtaAtu.Text = String.Empty
            lbl_emb.Text = String.Empty
            lbl_End.Text = String.Empty
            lbl_estq.Text = String.Empty
            lbl_Fab.Text = String.Empty
            lbl_Final.Text = String.Empty
            lbl_margem.Text = String.Empty
            lbl_precCompra.Text = String.Empty
            lbl_precVend.Text = String.Empty
            lbl_Tipo.Text = String.Empty
            lbl_Tot.Text = String.Empty
            lbl_uni.Text = String.Empty

            tbx_Desc.Select()
            ' With No, a successful code lookup adds the product at once with quantity 1, without
            ' waiting for Enter in the quantity box.
            bQuantidade = MessageBox.Show(Me, "Informa Quantidade ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormEtq003_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Enter searches with the trimmed text and replaces it with the selected product's name, or
    ''' with an empty string when nothing was chosen.
    ''' </summary>
    Private Sub tbx_Desc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbx_Desc.KeyDown

        Try
            Select Case e.KeyData
                Case System.Windows.Forms.Keys.Enter
                    tbx_Desc.Text = selecionarProduto(Trim(tbx_Desc.Text))
                    ' Reuses the same KeyEventArgs, whose KeyData is Enter, so the quantity
                    ' handler adds the product with the 1 that PreencheCampos set for code
                    ' lookups.
                    If bQuantidade = False AndAlso bPesqPorCod AndAlso Not tbx_Desc.Text.Trim = String.Empty Then
                        tbx_Imp_KeyDown(sender, e)
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro tbx_Desc_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Enter commits the current product and quantity to the list, then clears the screen for the
    ''' next one.
    ''' </summary>
    Private Sub tbx_Imp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbx_Imp.KeyDown

        Try
            Select Case e.KeyData
                Case System.Windows.Forms.Keys.Enter


                    ' An empty box counts as 0, so the product can be listed with no labels.
                    If tbx_Imp.Text = String.Empty Then
                        tbx_Imp.Text = 0
                    End If

                    If IsNumeric(tbx_Imp.Text) Then
                        ' The arrays are full when iAux reaches the capacity. Example: with
                        ' capacity 2 they grow by 3 to length 5, and arrPromo grows by 4.
                        If iAux = iQtdEtq Then
                            Array.Resize(arrEtiquetas, arrEtiquetas.Length + 3)
                            Array.Resize(arrProdutos, arrProdutos.Length + 3)
                            Array.Resize(arrSeq, arrSeq.Length + 3)
                            Array.Resize(arrPromo, arrPromo.Length + 4)
                            iQtdEtq = arrEtiquetas.Length
                        End If
                        ' Only a product not yet listed gets a new slot and is appended to sQuery
                        ' as a quoted code with a trailing comma, e.g. 'ABC',; a repeated code
                        ' only raises its count.
                        If Not VerificaProd(CStr(dtProduto.Rows(0)("COD_PRODUTO")), CInt(tbx_Imp.Text)) Then
                            sQuery &= "'" + dtProduto.Rows(0)("COD_PRODUTO") + "',"
                            arrProdutos(iAux) = dtProduto.Rows(0)("COD_PRODUTO")
                            arrEtiquetas(iAux) = tbx_Imp.Text
                            arrSeq(iAux) = iAux + 1
                            iAux += 1
                        End If
                        ' Clearing also empties tbx_Imp, which bt_F12_Click uses to tell that the
                        ' last product was already added.
                        LimpaTela()
                    Else
                        MessageBox.Show("Valor inválido no campo 'Imprimir'", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If


            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro tbx_Imp_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


#End Region

#Region "ControlsEvents"

    Private Sub bt_F9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_F9.Click

        Try
            If SMessages.MsgDefault("F9") = DialogResult.Yes Then
                Me.Close()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro bt_F9_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Finalizes the list after confirmation. sQuery is completed into the mode-2 query for every
    ''' listed code, and the form closes with bF12 set.
    ''' </summary>
    Private Sub bt_F12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_F12.Click

        Try
            If MessageBox.Show("Confirma Seleção de Produtos ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' An empty quantity box means the last product was already added, so only the
                ' trailing comma is removed, e.g. 'A','B', becomes 'A','B'.
                If tbx_Imp.Text = String.Empty Then
                    sQuery = sQuery.Substring(0, sQuery.Length - 1)
                ElseIf IsNumeric(tbx_Imp.Text) Then
                    ' The product still on screen is added the same way as in tbx_Imp_KeyDown,
                    ' except its code is appended without a trailing comma because it is the last
                    ' one.
                    If iAux = iQtdEtq Then
                        Array.Resize(arrEtiquetas, arrEtiquetas.Length + 3)
                        Array.Resize(arrProdutos, arrProdutos.Length + 3)
                        Array.Resize(arrSeq, arrSeq.Length + 3)
                        iQtdEtq = arrEtiquetas.Length
                    End If
                    If Not VerificaProd(CStr(dtProduto.Rows(0)("COD_PRODUTO")), CInt(tbx_Imp.Text)) Then
                        sQuery &= "'" + dtProduto.Rows(0)("COD_PRODUTO") + "'"
                        arrProdutos(iAux) = dtProduto.Rows(0)("COD_PRODUTO")
                        arrEtiquetas(iAux) = tbx_Imp.Text
                        arrSeq(iAux) = iAux + 1
                    Else
                        ' The on-screen product was merged into an existing entry, so the comma
                        ' left by the previous product is removed instead.
                        sQuery = sQuery.Substring(0, sQuery.Length - 1)
                    End If
                Else
                    MessageBox.Show("Valor inválido no campo 'Imprimir'", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                ' Mode 2 asks SelecaoIndividual for the query over the comma-separated code list,
                ' and its result replaces sQuery.
                iQuery = 2
                sQuery = ComandoEtq.SelecaoIndividual(sQuery, ProPublicas.sCodLoja, iQuery)
                bF12 = True
                Me.Close()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro bt_F12_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the F9 and F12 keys to their buttons so both exit paths work from the keyboard.
    ''' </summary>
    Private Sub FormEtq003_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Try
            Select Case e.KeyData
                Case System.Windows.Forms.Keys.F9
                    bt_F9_Click(sender, e)
                Case System.Windows.Forms.Keys.F12
                    bt_F12_Click(sender, e)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormEtq003_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps lbl_Final in step with the quantity being typed, showing 0 for an empty box;
    ''' non-numeric text leaves the label unchanged.
    ''' </summary>
    Private Sub tbx_Imp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbx_Imp.TextChanged

        Try
            If IsNumeric(tbx_Imp.Text) Then
                lbl_Final.Text = CStr(dtProduto.Rows(0)("DSC_PRODUTO") + "   IMPRIME : " + tbx_Imp.Text)
            ElseIf tbx_Imp.Text = String.Empty Then
                lbl_Final.Text = CStr(dtProduto.Rows(0)("DSC_PRODUTO") + "   IMPRIME : 0")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro tbx_Imp_TextChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

End Class
