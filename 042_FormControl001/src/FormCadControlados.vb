' Keeps one product's controlled-substance data in TB_CONTROLADO for one or several stores. On
' load it fills the two lookup combos and then reads any existing record into the fields. Gravar
' checks the MS code, and for each store it checks whether another product already uses that code.
' It then appends one insert plus a stock update per store to a single command, which runs once at
' the end. _oComando is shared by every step, and each step resets its text and parameters before
' use.
Imports Conexao.ADOSeven
Imports Almevik

''' <summary>
''' Register of a controlled product (Portaria 344), opened by the product register when its
''' control box is ticked. It shows the product's TB_CONTROLADO data, saves it through
''' ComandoControlados.InserirControlado for the store (or each store of _arrLojas) and marks the
''' stock row as controlled. After it closes, bExiste tells whether a controlled record is in place.
''' </summary>
Public Class FormCadControlados

    Public _bAdmin As Boolean
    ''' <summary>
    ''' Optional: when it has a DSC_PRODUTO column, the product label also shows the description.
    ''' </summary>
    Public _drControlados As DataRow
    Public _sCodProduto As String = String.Empty
    ''' <summary>
    ''' The stores to save for. When empty, Gravar falls back to the current store alone.
    ''' </summary>
    Public _arrLojas As New ArrayList
    ''' <summary>
    ''' Also true when Load found an existing record, so closing with F9 still reports it.
    ''' </summary>
    Public bExiste As Boolean = False

    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New GenericSql
    ''' <summary>
    ''' The MS code as loaded. For a new record Gravar passes the typed code in its place.
    ''' </summary>
    Private _sCodMSAtual As String = String.Empty

    Private Sub FormCadControlados_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As New DataTable
        Try
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            If _drControlados IsNot Nothing AndAlso _drControlados.Table.Columns.Contains("DSC_PRODUTO") Then
                ProdutoLabel.Text = _sCodProduto & " - " & _drControlados("DSC_PRODUTO").ToString.Trim
            Else
                ProdutoLabel.Text = _sCodProduto
            End If

            ' The combos are filled before the record is read, so setting SelectedValue below can
            ' find the loaded codes.
            Combo(ReceitaComboBox, ComandoControlados.Consulta_Receita, "COD_RECEITUARIO", "DSC_RECEITUARIO")
            Combo(LivroComboBox, ComandoControlados.Consulta_Livro, "COD_TIPO_LIVRO", "DSC_TIPO_LIVRO")

            _oComando.CommandText = ComandoControlados.ValidaControlado(_sCodProduto)
            _oComando.Parameters.Clear()
            ' Only the first returned row is shown.
            If _oAdo.GenericReadSql(dt, _oComando, "Controlado", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                With dt.Rows(0)
                    _sCodMSAtual = .Item("COD_MS").ToString.Trim
                    MSTextBox.Text = _sCodMSAtual
                    DcbTextBox.Text = .Item("COD_DCB").ToString.Trim
                    SubstanciaTextBox.Text = .Item("DSC_SUBSTANCIA").ToString.Trim
                    ApresentacaoTextBox.Text = .Item("DSC_APRESENTACAO").ToString.Trim
                    ListaTextBox.Text = .Item("DSC_LISTA").ToString.Trim
                    ReceitaComboBox.SelectedValue = .Item("COD_RECEITUARIO").ToString
                    LivroComboBox.SelectedValue = .Item("COD_TIPO_LIVRO").ToString
                    QtdPadraoTextBox.Text = .Item("QTD_PADRAO").ToString
                    BmpoCheckBox.Checked = (.Item("FLG_BMPO").ToString = "S")
                    MensalCheckBox.Checked = (.Item("FLG_MENSAL").ToString = "S")
                    SngpcCheckBox.Checked = (.Item("FLG_SNGPC").ToString = "S")
                End With
                bExiste = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCadControlados_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Combo(oCombo As ComboBox, sSql As String, sValor As String, sTexto As String)
        Dim dt As New DataTable
        _oComando.CommandText = sSql
        _oComando.Parameters.Clear()
        _oAdo.GenericReadSql(dt, _oComando, "Combo", Nothing, True)
        oCombo.DisplayMember = sTexto
        oCombo.ValueMember = sValor
        oCombo.DataSource = dt
        ' Clears the selection, so a product without a record starts with both combos empty.
        oCombo.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Saves the screen for every store and closes. An empty MS code is refused; an MS code that
    ''' another product of the store already carries is saved only when the user confirms.
    ''' </summary>
    Private Function Gravar() As Boolean
        Dim strControlado As New EstruturaControlados.TB_CONTROLADOS
        Dim dtMS As New DataTable
        Dim arrLojas As New ArrayList
        Try
            Gravar = False
            If MSTextBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Informe o Registro MS !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                MSTextBox.Focus()
                Exit Function
            End If
            If _arrLojas IsNot Nothing AndAlso _arrLojas.Count > 0 Then
                arrLojas = _arrLojas
            Else
                arrLojas.Add(ProPublicas.sCodLoja)
            End If

            With strControlado
                ._sCodProduto = _sCodProduto
                ._sCodMS = MSTextBox.Text.Trim
                ' The previous MS code goes along with the new one. With no stored code both carry
                ' the typed value.
                ._sCodMSAtual = If(_sCodMSAtual = String.Empty, ._sCodMS, _sCodMSAtual)
                ._sCodDCB = DcbTextBox.Text.Trim
                ._sDscSubstancia = SubstanciaTextBox.Text.Trim
                ._sDscApre = ApresentacaoTextBox.Text.Trim
                ._sDscLista = ListaTextBox.Text.Trim
                ._sCodReceituario = If(ReceitaComboBox.SelectedValue Is Nothing, String.Empty, ReceitaComboBox.SelectedValue.ToString)
                ._sTipoLivro = If(LivroComboBox.SelectedValue Is Nothing, String.Empty, LivroComboBox.SelectedValue.ToString)
                ' An empty quantity is sent as "0".
                ._sQtdPadrao = If(QtdPadraoTextBox.Text.Trim = String.Empty, "0", QtdPadraoTextBox.Text.Trim)
                ._cFlgBMPO = If(BmpoCheckBox.Checked, "S"c, "N"c)
                ._cFlgMensal = If(MensalCheckBox.Checked, "S"c, "N"c)
                ._cFlgSNGPC = If(SngpcCheckBox.Checked, "S"c, "N"c)
            End With

            ' The command text starts empty and grows by one insert plus one stock update per
            ' store, so all stores are written in a single execution.
            _oComando.CommandText = String.Empty
            For Each sLoja As String In arrLojas
                dtMS = New DataTable
                ' The MS check uses its own command, so the text being built in _oComando is left
                ' intact.
                Dim oConsulta As New Conexao.GenericCommand(ComandoControlados.ConsultaCodMS(strControlado._sCodMS, sLoja), _oComando.Connection)
                If _oAdo.GenericReadSql(dtMS, oConsulta, "MS", Nothing, True) Then
                    For Each dr As DataRow In dtMS.Rows
                        ' Rows of this same product are ignored. Answering No for any other
                        ' product leaves Gravar before anything is executed, so no store is saved.
                        If dr("COD_PRODUTO").ToString.Trim <> _sCodProduto AndAlso
                           MessageBox.Show(Me, "Registro MS " & strControlado._sCodMS & " Já Cadastrado Para o Produto " & dr("COD_PRODUTO").ToString.Trim & " " & dr("DSC_PRODUTO").ToString.Trim & "." & vbCrLf & "Continua Mesmo Assim ?",
                                           "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                            Exit Function
                        End If
                    Next
                End If
                strControlado._sCodLoja = sLoja
                _oComando.CommandText &= ComandoControlados.InserirControlado(strControlado) &
                                         ComandoControlados.AtualizaProdutoEstoque(_sCodProduto, sLoja, "S")
            Next

            _oComando.Parameters.Clear()
            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                ' After a successful save the typed code becomes the current one for any later
                ' save.
                _sCodMSAtual = strControlado._sCodMS
                bExiste = True
                Gravar = True
            End If
        Catch ex As Exception
            Gravar = False
            MessageBox.Show(Me, ex.Message, "Erro Gravar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        ' The button stays disabled while Gravar runs and is enabled again if the form stays open.
        F12Button.Enabled = False
        If Gravar() Then Me.Close()
        F12Button.Enabled = True
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub

    Private Sub FormCadControlados_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            ' F12 calls the click handler directly, and both F9 and Escape close the form.
            Case Keys.F12 : F12Button_Click(sender, New EventArgs)
            Case Keys.F9, Keys.Escape : F9Button_Click(sender, New EventArgs)
        End Select
    End Sub

End Class
