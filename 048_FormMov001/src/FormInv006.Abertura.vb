' Implements part of a stock-movement form: it loads a picked product into the entry fields,
' merges a typed quantity into the matching grid line, and runs the form's startup and occurrence
' list. Every branch is chosen by the selected occurrence row _drOcor, mainly its FLAG_OPERACAO
' and TIP_OCORRENCIA_ESTOQUE values. CarregaProd writes the price, expenses and Base ST boxes that
' Existe later reads together with the quantity and lot boxes. Existe matches _drProduto against
' ProdMovDataGridView by code and lot. The Load handler settles the store (_sLoja, _drEmpresa)
' before running the setup calls and filling the occurrence combo.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports CColetor.XmlDown
Imports Conexao
Imports Auxiliares
Imports Auxiliares.DGVPrinter
Imports Auxiliares.Auxiliar
Imports Almevik
Imports Almevik.StringConexao
Imports Conexao.Util
Imports Conexao.ADOSeven
Imports Auxiliares.Util

Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

#Region " Variaveis "

#Region " Variaveis Conexao "

#End Region

#End Region

#Region " Variaveis Conexao "
#End Region

    ''' <summary>
    ''' Shows drProduto in the entry fields and moves focus to quantity. Each return path sets bSair
    ''' to True, including rejections. bSair stays False only when an exception is caught and shown.
    ''' </summary>
    Private Sub CarregaProd(ByRef bSair As Boolean, ByVal drProduto As DataRow)
        Dim sMsg As String = String.Empty
        Try
            ' Reset first so that an exception thrown before any exit leaves the caller seeing
            ' False.
            bSair = False
            'fecha exibição de mensagem
            If _oMsg.Visible Then
                _oMsg.Close()
            End If

            ' A null row is treated as nothing to load, and the caller is told to stop.
            If drProduto Is Nothing Then
                bSair = True
                Exit Sub
            End If
            ' These totals start at zero and are only handed to VerificaProd on the "D" path.
            ' Otherwise the expenses and Base ST boxes are written as zero formatted values.
            Dim dblBaseST As Decimal = 0
            Dim dblBaseICMS As Decimal = 0
            Dim dblTotalDespesas As Decimal = 0

            ' On a "D" operation the product must pass VerificaProd. A failure clears the local
            ' row, selects the description text for retyping and stops.
            If _drOcor("FLAG_OPERACAO").ToString = "D" Then
                If VerificaProd(drProduto, dblTotalDespesas, dblBaseST, dblBaseICMS) = False Then
                    MessageBox.Show(Me, "Produto Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    drProduto = Nothing
                    DescricaoTextBox.SelectAll()
                    bSair = True
                    Exit Sub
                End If
            End If

            If Not drProduto Is Nothing Then
                ' Controlled products ("S") need an occurrence with FLAG_PSICO "S", or the
                ' movement is refused.
                If Not drProduto("FLAG_CONTROLE").ToString Is Nothing Then
                    If drProduto("FLAG_CONTROLE").ToString = "S" Then
                        If _drOcor("FLAG_PSICO").ToString = "S" Then
                            If Not Publicas.drEmpresa Is Nothing Then
                                ' The extra ProPublicas.Farmaceutico call runs only when
                                ' Publicas.drEmpresa exists and the form's chosen store _drEmpresa
                                ' is in UF "SP". The message it fills in sMsg is not used here.
                                If _drEmpresa("UF").ToString.ToUpper = "SP" Then
                                    ProPublicas.Farmaceutico(487, _drEmpresa("COD_LOJA").ToString, sMsg, _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString, GenericCommand.GenericConnection)
                                End If
                            End If
                        Else
                            MessageBox.Show(Me, "O Tipo de Ocorrência Não Permite Movimentação Para Produto Controlado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            bSair = True
                            Exit Sub
                        End If
                    End If
                End If

                ' _bTecnica picks the technical description over the commercial one.
                If _bTecnica = True Then
                    DescricaoTextBox.Text = drProduto("DSC_TECNICO").ToString
                Else
                    DescricaoTextBox.Text = drProduto("DSC_PRODUTO").ToString
                End If

                ' Sale price is used only for a non-"T" operation whose stock type is "S".
                ' Otherwise the unit cost is the package cost divided by QTA_EMBALAGEM, preferring
                ' VALOR_COMPRA1 when that column exists. For example, 12 / 6 gives 2.
                If Not _drOcor("FLAG_OPERACAO").ToString = "T" AndAlso _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper = "S" Then
                    PrecoTextBox.Text = Publicas.objAUX.FormatDec(drProduto("VALOR_VENDA").ToString, Almevik.ProPublicas.iCasasVlr, True)
                ElseIf Not drProduto.Table.Columns.IndexOf("VALOR_COMPRA1") < 0 Then
                    PrecoTextBox.Text = Publicas.objAUX.FormatDec((drProduto("VALOR_COMPRA1") / drProduto("QTA_EMBALAGEM")).ToString, Almevik.ProPublicas.iCasasVlr, True)
                Else
                    PrecoTextBox.Text = Publicas.objAUX.FormatDec((drProduto("VALOR_COMPRA") / drProduto("QTA_EMBALAGEM")).ToString, Almevik.ProPublicas.iCasasVlr, True)
                End If

                ' Reformats the box just filled to the configured number of value decimals.
                FormatVal.Valor(Nothing, PrecoTextBox, True, Almevik.ProPublicas.iCasasVlr)

                AliquotaTextBox.Text = drProduto("TRIBUTACAO")
                FormatVal.Valor(Nothing, AliquotaTextBox, True, 2)
                ' Stock is shown with the quantity decimals, not the value decimals used for
                ' prices.
                EstoqueLabel.Text = Publicas.objAUX.FormatDec(drProduto("QTA_ESTOQUE"), Almevik.ProPublicas.iCasasQtd, True)
                DespesasTextBox.Text = Publicas.objAUX.FormatDec(dblTotalDespesas, Almevik.ProPublicas.iCasasVlr, True)
                BaseSTTextBox.Text = Publicas.objAUX.FormatDec(dblBaseST, Almevik.ProPublicas.iCasasVlr, True)

                QtdeTextBox.[Select]()

                ' Quantity now has focus; signalling the caller that loading is finished.
                bSair = True
            End If
        Catch ex As Exception
            ' Errors are only shown, so bSair keeps the False set at the top.
            MessageBox.Show(Me, ex.Message, "Erro CarregaProd", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Looks for grid lines with the current product code and the trimmed lot, then adds the typed
    ''' quantity to the right column. Returns True only when a line was updated. No match returns
    ''' False, which leaves adding a new line to the caller.
    ''' </summary>
    Private Function Existe() As Boolean
        Dim bAchou As Boolean
        Dim dtProdMov As New DataTable()
        Dim iPosition As Integer = -1
        Dim drBusca As DataRow = Nothing
        Dim dblQtde As Decimal = 0
        Dim dblCompra As Decimal = 0

        Try
            bAchou = False
            ' A scratch table with one column per grid column, named after the grid columns, so
            ' BrowseTable can list the candidate lines.
            For iCol As Integer = 0 To (ProdMovDataGridView.Columns.Count - 1)
                dtProdMov.Columns.Add(ProdMovDataGridView.Columns(iCol).Name)
            Next

            ' Each matching line is copied. iPosition keeps the index of the last match, which is
            ' the only one when there is exactly one.
            For iCont As Integer = 0 To ProdMovDataGridView.Rows.Count - 1
                If _drProduto("COD_PRODUTO").ToString() = ProdMovDataGridView.Rows(iCont).Cells("CODIGO").Value.ToString() Then
                    If LoteTextBox.Text.Trim = ProdMovDataGridView.Rows(iCont).Cells("LOTE").Value.ToString() Then
                        ' Copies cells 0 to 15 by position, so the grid needs at least sixteen
                        ' columns in the same order as the table.
                        dtProdMov.Rows.Add(ProdMovDataGridView.Rows(iCont).Cells(0).Value, ProdMovDataGridView.Rows(iCont).Cells(1).Value, _
                                           ProdMovDataGridView.Rows(iCont).Cells(2).Value, ProdMovDataGridView.Rows(iCont).Cells(3).Value, _
                                           ProdMovDataGridView.Rows(iCont).Cells(4).Value, ProdMovDataGridView.Rows(iCont).Cells(5).Value, _
                                           ProdMovDataGridView.Rows(iCont).Cells(6).Value, ProdMovDataGridView.Rows(iCont).Cells(7).Value, _
                                           ProdMovDataGridView.Rows(iCont).Cells(8).Value, ProdMovDataGridView.Rows(iCont).Cells(9).Value, _
                                           ProdMovDataGridView.Rows(iCont).Cells(10).Value, ProdMovDataGridView.Rows(iCont).Cells(11).Value, _
                                           ProdMovDataGridView.Rows(iCont).Cells(12).Value, ProdMovDataGridView.Rows(iCont).Cells(13).Value, _
                                           ProdMovDataGridView.Rows(iCont).Cells(14).Value, ProdMovDataGridView.Rows(iCont).Cells(15).Value)
                        iPosition = iCont
                    End If
                End If
            Next

            ' Blank expenses or Base ST boxes become the comma-decimal zero so the
            ' Convert.ToDecimal calls below get a number.
            If BaseSTTextBox.Text = String.Empty Then
                BaseSTTextBox.Text = "0,00"
            End If

            If DespesasTextBox.Text = String.Empty Then
                DespesasTextBox.Text = "0,00"
            End If

            ' A purchase price is taken only from an enabled, non-blank price box. Otherwise
            ' dblCompra stays 0 and COMPRA is left untouched.
            If PrecoTextBox.Enabled = True Then
                If PrecoTextBox.Text.Trim <> String.Empty Then
                    dblCompra = Convert.ToDecimal(PrecoTextBox.Text)
                End If
            End If

            ' A single match is updated directly. Several matches are resolved by the browse
            ' below.
            If dtProdMov.Rows.Count = 1 Then
                ' Typed quantities are read with Val after swapping comma for dot, so "1,5"
                ' becomes 1.5 and non-numeric text becomes 0.
                If _drOcor("FLAG_OPERACAO").ToString = "T" AndAlso _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString = "E" Then
                    dblQtde = Val(QtdeTextBox.Text.Replace(",", "."))
                    If dblQtde > 0 Then
                        ' For "T" lines, the first typed entry replaces the preloaded amount and
                        ' marks DIGITADO "S"; later entries add to it. With RECEBIDO at 10, typing
                        ' 3 gives 3, and typing 2 afterwards gives 5. A zero or negative entry is
                        ' written as is.
                        If ProdMovDataGridView.Rows(iPosition).Cells("DIGITADO").Value = "S" Then
                            dblQtde += ProdMovDataGridView.Rows(iPosition).Cells("RECEBIDO").Value
                        End If
                    End If

                    ProdMovDataGridView.Rows(iPosition).Cells("RECEBIDO").Value = Convert.ToDecimal(Publicas.objAUX.FormatDec(dblQtde, Almevik.ProPublicas.iCasasQtd, True))
                    ProdMovDataGridView.Rows(iPosition).Cells("DIGITADO").Value = "S"

                    bAchou = True
                ElseIf _drOcor("FLAG_OPERACAO").ToString = "T" AndAlso _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString = "P" Then
                    dblQtde = Val(QtdeTextBox.Text.Replace(",", "."))
                    If dblQtde > 0 Then
                        If ProdMovDataGridView.Rows(iPosition).Cells("DIGITADO").Value = "S" Then
                            dblQtde += ProdMovDataGridView.Rows(iPosition).Cells("PEDIDO").Value
                        End If
                    End If

                    ProdMovDataGridView.Rows(iPosition).Cells("PEDIDO").Value = Convert.ToDecimal(Publicas.objAUX.FormatDec(dblQtde, Almevik.ProPublicas.iCasasQtd, True))
                    ProdMovDataGridView.Rows(iPosition).Cells("DIGITADO").Value = "S"

                    bAchou = True
                ElseIf _drOcor("FLAG_OPERACAO").ToString = "T" AndAlso _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString = "S" Then
                    dblQtde = Val(QtdeTextBox.Text.Replace(",", "."))
                    If dblQtde > 0 Then
                        If ProdMovDataGridView.Rows(iPosition).Cells("DIGITADO").Value = "S" Then
                            dblQtde += ProdMovDataGridView.Rows(iPosition).Cells("ATENDIDO").Value
                        End If
                    End If

                    ProdMovDataGridView.Rows(iPosition).Cells("ATENDIDO").Value = Convert.ToDecimal(Publicas.objAUX.FormatDec(dblQtde, Almevik.ProPublicas.iCasasQtd, True))
                    ProdMovDataGridView.Rows(iPosition).Cells("DIGITADO").Value = "S"

                    bAchou = True
                ElseIf _drOcor("FLAG_OPERACAO").ToString = "D" Then
                    dblQtde = Val(QtdeTextBox.Text.Replace(",", "."))
                    If dblQtde > 0 Then
                        dblQtde += ProdMovDataGridView.Rows(iPosition).Cells("DEVOLVIDO").Value
                    End If

                    ProdMovDataGridView.Rows(iPosition).Cells("DEVOLVIDO").Value = Convert.ToDecimal(Publicas.objAUX.FormatDec(dblQtde, Almevik.ProPublicas.iCasasQtd, True))


                    ' These values come from _drProduto and the entry boxes, which overwrite
                    ' whatever the line held.
                    ProdMovDataGridView.Rows(iPosition).Cells("CODUN").Value = _drProduto("COD_UNIDADE").ToString
                    ProdMovDataGridView.Rows(iPosition).Cells("PSICO").Value = _drProduto("FLAG_CONTROLE").ToString
                    ProdMovDataGridView.Rows(iPosition).Cells("LOTE").Value = LoteTextBox.Text.Trim
                    ProdMovDataGridView.Rows(iPosition).Cells("DESPESAS").Value = Convert.ToDecimal(DespesasTextBox.Text)
                    ProdMovDataGridView.Rows(iPosition).Cells("BASEST").Value = Convert.ToDecimal(BaseSTTextBox.Text)
                    If dblCompra > 0 Then
                        ProdMovDataGridView.Rows(iPosition).Cells("COMPRA").Value = dblCompra
                    End If

                    bAchou = True
                Else
                    dblQtde = Val(QtdeTextBox.Text.Replace(",", "."))
                    If dblQtde > 0 Then
                        dblQtde += ProdMovDataGridView.Rows(iPosition).Cells("QTDE").Value
                    End If

                    ProdMovDataGridView.Rows(iPosition).Cells("QTDE").Value = Convert.ToDecimal(Publicas.objAUX.FormatDec(dblQtde, Almevik.ProPublicas.iCasasQtd, True))

                    bAchou = True
                End If
            ElseIf dtProdMov.Rows.Count > 1 Then
                drBusca = _oBrow.BrowseTable(dtProdMov, "Produto", "T1", False, False, False, True, True, False, False)

                If Not drBusca Is Nothing Then
                    For iCont As Integer = 0 To ProdMovDataGridView.Rows.Count - 1
                        ' In this path, "T" adds to RECEBIDO or ATENDIDO whenever the entry is
                        ' positive, without touching DIGITADO. Other stock types, "P" included,
                        ' update nothing and leave the result False.
                        If _drOcor("FLAG_OPERACAO").ToString() = "T" AndAlso drBusca("seq") = ProdMovDataGridView.Rows(iCont).Cells("SEQ").Value Then
                            dblQtde = Val(QtdeTextBox.Text.Replace(",", "."))
                            If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString = "E" Then
                                If dblQtde > 0 Then
                                    dblQtde += ProdMovDataGridView.Rows(iCont).Cells("RECEBIDO").Value
                                End If

                                ProdMovDataGridView.Rows(iCont).Cells("RECEBIDO").Value = Convert.ToDecimal(Publicas.objAUX.FormatDec(dblQtde, Almevik.ProPublicas.iCasasQtd, True))
                                bAchou = True
                            ElseIf _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString = "S" Then
                                If dblQtde > 0 Then
                                    dblQtde += ProdMovDataGridView.Rows(iCont).Cells("ATENDIDO").Value
                                End If

                                ProdMovDataGridView.Rows(iCont).Cells("ATENDIDO").Value = Convert.ToDecimal(Publicas.objAUX.FormatDec(dblQtde, Almevik.ProPublicas.iCasasQtd, True))
                                bAchou = True
                            End If
                        ElseIf _drOcor("FLAG_OPERACAO").ToString() = "D" AndAlso drBusca("seq") = ProdMovDataGridView.Rows(iCont).Cells("SEQ").Value Then
                            dblQtde = Val(QtdeTextBox.Text.Replace(",", "."))
                            If dblQtde > 0 Then
                                dblQtde += ProdMovDataGridView.Rows(iCont).Cells("DEVOLVIDO").Value
                            End If

                            ProdMovDataGridView.Rows(iCont).Cells("DEVOLVIDO").Value = Convert.ToDecimal(Publicas.objAUX.FormatDec(dblQtde, Almevik.ProPublicas.iCasasQtd, True))
                            ProdMovDataGridView.Rows(iCont).Cells("CODUN").Value = _drProduto("COD_UNIDADE").ToString
                            ProdMovDataGridView.Rows(iCont).Cells("PSICO").Value = _drProduto("FLAG_CONTROLE").ToString
                            ProdMovDataGridView.Rows(iCont).Cells("LOTE").Value = LoteTextBox.Text.Trim
                            If dblCompra > 0 Then
                                ProdMovDataGridView.Rows(iCont).Cells("COMPRA").Value = dblCompra
                            End If

                            bAchou = True
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            ' After a caught error, the result is whatever bAchou held when it was thrown.
            MessageBox.Show(Me, ex.Message, "Erro Existe", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bAchou
    End Function

    ''' <summary>
    ''' Startup: verifies the database connection, picks the working store, then runs the screen
    ''' setup and fills the occurrence list.
    ''' </summary>
    Private Sub FormInv002_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtLoja As New DataTable
        Dim cSevidor As Server

        Try
            ' _iAux starts at -1 on every load.
            _iAux = -1

            If ProPublicas.VerDadosInicial(Me, cSevidor, _oComando.Connection, False, False, ProPublicas.sCodLoja, True, True, False, TipoConexao.Conexao, False) = True Then
                ' In multi-store mode, FormLoja is opened with bUnico set, and the first returned
                ' code is used.
                If ProPublicas.bMultiloja = True Then
                    _frmLojas = New FormLoja
                    _frmLojas.bUnico = True
                    _frmLojas.ShowDialog(Me)

                    ' Closing the store picker without a choice falls back to the default store
                    ' and company row.
                    If _frmLojas.arrCodLojas.Count > 0 Then
                        _sLoja = _frmLojas.arrCodLojas(0)
                        _oComando.CommandText = StringConexao.Empresas(_sLoja)

                        ' The company row is read for the chosen store. A failed read or an empty
                        ' result warns and calls Sair.
                        If _oAdo.GenericReadSql(dtLoja, _oComando, "Loja", Nothing, True) = True AndAlso dtLoja.Rows.Count > 0 Then
                            _drEmpresa = dtLoja.Rows(0)
                        Else
                            MessageBox.Show(Me, "Não Foi Possível Verificar os Dados da Loja " + _sLoja + "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Call Sair()
                        End If
                    Else
                        _sLoja = ProPublicas.sCodLoja
                        _drEmpresa = Publicas.drEmpresa
                    End If
                Else
                    _sLoja = ProPublicas.sCodLoja
                    _drEmpresa = Publicas.drEmpresa
                End If

                ' The store and company row are settled before the setup calls below run.
                _bPrimeiro = True

                InicializaRow()

                VerIni()
                Habilita()
                InicializaTela()

                FillCombo()
            Else
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco de Dados!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Call Sair()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInv002_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the occurrence combo from the "OCORRENCIA" list.
    ''' </summary>
    Private Sub FillCombo()
        Try
            ' Clearing first keeps repeated calls from duplicating entries.
            OcorrenciaComboBox.Items.Clear()
            ProPublicas.FillCombo(OcorrenciaComboBox, "OCORRENCIA", False, "", Nothing)
            ' "Adicionar" is appended last, after every loaded occurrence.
            OcorrenciaComboBox.Items.Add("Adicionar")

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FillCombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
