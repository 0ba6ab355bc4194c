' Event handlers for a form that maintains auxiliary tables. The table picked in TabelaComboBox,
' read as a Tb_Auxiliares value, decides how the Complemento, FlagOperacao, Descricao, Codigo and
' Auxiliar fields filter keystrokes or hand their content to FormatVal.Valor. Enter moves focus
' between fields, and function keys on the form dispatch to the button handlers. The _bMouse flag
' is set by the combo's Click, MouseClick and KeyDown handlers and read in SelectedIndexChanged.
' It decides whether a new selection runs Procurar at once or waits for Enter. Every handler traps
' exceptions and shows the message in a MessageBox.
Imports System.ComponentModel
Imports Auxiliares
Imports Almevik

Partial Public Class FormTab001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The numbers 1 to 42 are what the handlers compare against TabelaComboBox.SelectedValue, so
    ''' renumbering a member changes which table gets which input rules. The Description attributes
    ''' hold the display names.
    ''' </summary>
    Public Enum Tb_Auxiliares
        <Description("Acompanhamento")> Acompanhamento = 1
        <Description("Apresentação do Produto")> Apresentacao_do_Produto = 2
        <Description("Arquivo Magnético")> Arquivo_Magnetico = 3
        <Description("Atributo 1")> Atributo_1 = 4
        <Description("Atributo 2")> Atributo_2 = 5
        <Description("Cadastro de CEP")> Cadastro_CEP = 6
        <Description("Classificação Fiscal")> Classificacao_Fiscal = 7
        <Description("Código Fiscal de Operação CFOP")> Código_Fiscal_de_Operação_CFOP = 8

        <Description("Consulta de Cheques")> Consulta_de_Cheque = 9
        <Description("Detalhes de Produtos")> Detalhes_de_Produtos = 10
        <Description("Endereços de Produtos")> Endereços_de_Produtos = 11
        <Description("Gavetas")> Gavetas = 12
        <Description("Gerenciador Tef")> Gerenciador_Tef = 13
        <Description("Grupo de Clientes")> Grupo_de_Clientes = 14
        <Description("Grupo de Produtos")> Grupo_de_Produtos = 15
        <Description("Grupos de Comissão")> Grupos_de_Comissao = 16
        <Description("ICMS Interestadual ENTRADA")> ICMS_Interestadual_ENTRADA = 17
        <Description("ICMS Interestadual SAÍDA")> ICMS_Interestadual_SAIDA = 18
        <Description("ICMS Relacionado")> ICMS_Relacionado = 19
        <Description("Impressoras de Cheques")> Impressoras_de_Cheques = 20
        <Description("Impressoras Fiscais")> Impressoras_Fiscais = 21
        <Description("Linhas de Produto")> Linhas_de_Produto = 22
        <Description("Milhagem/Prêmios")> Milhagem_Premios = 23
        <Description("Motivo do Estorno")> Motivo_do_Estorno = 24
        <Description("MVA")> MVA = 25
        <Description("Ocorrências de Estoque")> Ocorrencias_de_Estoque = 26
        <Description("PBM")> PBM = 27
        <Description("Setor de Clientes")> Setor_de_Clientes = 28
        <Description("Situação Tributária")> Situacao_Tributaria = 29
        <Description("Tipo de Documento")> Tipo_de_Documento = 30
        <Description("Tipo de Livro")> Tipo_de_Livro = 31
        <Description("Tipo de Receituário")> Tipo_de_Receituario = 32
        <Description("Tipos de Produtos")> Tipos_de_Produtos = 33
        <Description("Tipos de Clientes")> Tipos_de_Clientes = 34
        <Description("Tipos de Fornecedor")> Tipos_de_Fornecedor = 35
        <Description("Tributos")> Tributos = 36
        <Description("Unidade do Produto")> Unidade_de_Produto = 37
        <Description("Unidades da Federação")> Unidades_da_Federacao = 38
        <Description("Via - Aplicação Injetáveis")> Via_Aplicacao_Injetaveis = 39
        <Description("Balanças")> Balancas = 40
        <Description("Gerenciador NFe")> Gerenciador_NFe = 41
        <Description("e-Commerces")> eCommerce = 42

    End Enum


    ''' <summary>
    ''' Filters the Complemento field by table. The key is upper-cased first, so lower-case letters
    ''' are accepted. Any other printable key is suppressed with e.Handled, while control keys such
    ''' as Backspace always pass. Tables with no Case here get no filtering at all.
    ''' </summary>
    Private Sub ComplementoMaskedTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ComplementoMaskedTextBox.KeyPress
        Try
            ' CInt of an empty selection (Nothing) gives 0, which matches no Case, so nothing is
            ' filtered before a table is chosen.
            Select Case CInt(TabelaComboBox.SelectedValue)
                ' Example: typing "s" becomes "S" and is kept, while "x" becomes "X" and is
                ' discarded.
                Case Tb_Auxiliares.Acompanhamento ' C=Categoria , S
                    e.KeyChar = Char.ToUpper(e.KeyChar)
                    If e.KeyChar <> "C" AndAlso e.KeyChar <> "S" AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True

                Case Tb_Auxiliares.Arquivo_Magnetico, Tb_Auxiliares.Consulta_de_Cheque, Tb_Auxiliares.Gerenciador_Tef, Tb_Auxiliares.PBM, Tb_Auxiliares.Gerenciador_NFe, Tb_Auxiliares.eCommerce ' A=Ativo , I
                    e.KeyChar = Char.ToUpper(e.KeyChar)
                    If e.KeyChar <> "A" AndAlso e.KeyChar <> "I" AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True

                Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP ' C/D/T/V/B/O
                    e.KeyChar = Char.ToUpper(e.KeyChar)
                    If e.KeyChar <> "C" AndAlso e.KeyChar <> "D" AndAlso e.KeyChar <> "T" AndAlso e.KeyChar <> "V" AndAlso e.KeyChar <> "B" AndAlso e.KeyChar <> "O" AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True

                Case Tb_Auxiliares.ICMS_Interestadual_ENTRADA, Tb_Auxiliares.ICMS_Interestadual_SAIDA, Tb_Auxiliares.MVA ' VALOR
                    ' The numeric tables pass the keystroke and the control to FormatVal.Valor
                    ' instead of checking letters here, with ProPublicas.iCasasVlr as the last
                    ' argument.
                    Call FormatVal.Valor(e, ComplementoMaskedTextBox, False, ProPublicas.iCasasVlr)

                Case Tb_Auxiliares.Impressoras_de_Cheques, Tb_Auxiliares.Impressoras_Fiscais, Tb_Auxiliares.Linhas_de_Produto, Tb_Auxiliares.Balancas ' S/N 
                    e.KeyChar = Char.ToUpper(e.KeyChar)
                    If e.KeyChar <> "S" AndAlso e.KeyChar <> "N" AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True

                Case Tb_Auxiliares.Ocorrencias_de_Estoque ' A/E/S
                    e.KeyChar = Char.ToUpper(e.KeyChar)
                    If e.KeyChar <> "A" AndAlso e.KeyChar <> "E" AndAlso e.KeyChar <> "S" AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ComplementoMaskedTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus forward. The Complemento branch is chosen by whether ComplementoLabel is
    ''' enabled, not the text box itself. If neither branch applies, focus stays in Descricao.
    ''' </summary>
    Private Sub DescricaoTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DescricaoTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                If ComplementoLabel.Enabled Then
                    ComplementoMaskedTextBox.Select()
                ElseIf CodigoTextBox.Enabled Then
                    CodigoTextBox.Select()
                Else
                    DescricaoTextBox.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescricaoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Declared with EventArgs rather than KeyPressEventArgs, so FormatVal.Valor receives e typed
    ''' as EventArgs. It acts only when the table is ICMS_Relacionado.
    ''' </summary>
    Private Sub DescricaoTextBoxx_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescricaoTextBox.KeyPress
        Try
            If TabelaComboBox.SelectedValue = Tb_Auxiliares.ICMS_Relacionado Then Call FormatVal.Valor(e, DescricaoTextBox, False, ProPublicas.iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DescricaoTextBoxx_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter skips to Codigo when it is enabled, otherwise back to Descricao.
    ''' </summary>
    Private Sub FlagOperacaoTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles FlagOperacaoTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                If CodigoTextBox.Enabled Then
                    CodigoTextBox.Select()
                Else
                    DescricaoTextBox.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FlagOperacaoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only Ocorrencias_de_Estoque restricts this field, to C, I, D or T. For the same table the
    ''' Complemento field takes A, E or S instead. Control keys pass as usual.
    ''' </summary>
    Private Sub FlagOperacaoTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles FlagOperacaoTextBox.KeyPress
        Try
            Select Case CInt(TabelaComboBox.SelectedValue)
                Case Tb_Auxiliares.Ocorrencias_de_Estoque  ' C/I/D/T
                    e.KeyChar = Char.ToUpper(e.KeyChar)
                    If e.KeyChar <> "C" AndAlso e.KeyChar <> "I" AndAlso e.KeyChar <> "D" AndAlso e.KeyChar <> "T" AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FlagOperacaoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Maps function keys to the button handlers by calling them directly with a fresh EventArgs.
    ''' F5, F6 and F8 are listed but do nothing.
    ''' </summary>
    Private Sub FormTab001_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F3 : ProcurarButton_Click(sender, New System.EventArgs)
                Case Keys.F4 : InserirButton_Click(sender, New System.EventArgs)
                Case Keys.F7 : F7Button_Click(sender, New System.EventArgs)
                Case Keys.F12 : ConfirmarButton_Click(sender, New System.EventArgs)
                ' F9 calls SairButton_Click while SairButton is enabled and F9Button_Click
                ' otherwise, so one key serves both states.
                Case Keys.F9 : If SairButton.Enabled Then SairButton_Click(sender, New System.EventArgs) Else F9Button_Click(sender, New System.EventArgs)
                Case Keys.F5
                Case Keys.F6
                Case Keys.F8
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormTab001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Any key clears _bMouse. Arrow-key moves through the list therefore do not search in
    ''' SelectedIndexChanged, and only Enter calls Procurar here. The Keys.D case does nothing.
    ''' </summary>
    Private Sub TabelaComboBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TabelaComboBox.KeyDown
        Try
            _bMouse = False
            Select Case e.KeyValue
                Case Keys.Enter : Call Procurar()
                Case Keys.D
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TabelaComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' After the Auxiliar field validates, four tables send its text to FormatVal.Valor with no key
    ''' event, True, and ProPublicas.iCasasVlr.
    ''' </summary>
    Private Sub AuxiliarTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles AuxiliarTextBox.Validated
        Try
            If TabelaComboBox.SelectedValue = Tb_Auxiliares.Linhas_de_Produto OrElse
               TabelaComboBox.SelectedValue = Tb_Auxiliares.ICMS_Interestadual_ENTRADA OrElse
               TabelaComboBox.SelectedValue = Tb_Auxiliares.ICMS_Interestadual_SAIDA OrElse
               TabelaComboBox.SelectedValue = Tb_Auxiliares.MVA Then
                ' Blank text is skipped, so FormatVal.Valor never receives an empty string from
                ' this field.
                If AuxiliarTextBox.Text <> String.Empty Then Call FormatVal.Valor(Nothing, AuxiliarTextBox.Text, True, ProPublicas.iCasasVlr)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "AuxiliarTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by five fields, it highlights the focused one. sender is Object, so BackColor is set
    ''' through late binding.
    ''' </summary>
    Private Sub Campos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodigoTextBox.GotFocus, AuxiliarTextBox.GotFocus, DescricaoTextBox.GotFocus,
                                                                                              FlagOperacaoTextBox.GotFocus, ComplementoMaskedTextBox.GotFocus
        Try
            sender.BackColor = System.Drawing.Color.CornflowerBlue
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the white background when validation starts, undoing the highlight from
    ''' Campos_GotFocus.
    ''' </summary>
    Private Sub Campos_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodigoTextBox.Validating, AuxiliarTextBox.Validating, DescricaoTextBox.Validating,
                                                                                               FlagOperacaoTextBox.Validating, ComplementoMaskedTextBox.Validating
        Try
            sender.BackColor = System.Drawing.Color.White
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' For ICMS_Relacionado the Codigo value goes to FormatVal.Valor with a fixed 2, not
    ''' ProPublicas.iCasasVlr.
    ''' </summary>
    Private Sub CodigoTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodigoTextBox.Validated
        Try
            If TabelaComboBox.SelectedValue = Tb_Auxiliares.ICMS_Relacionado Then Call FormatVal.Valor(Nothing, sender, True, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CodigoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the three tables whose Complemento keystrokes went to FormatVal.Valor,
    ''' again with a fixed 2 on validation.
    ''' </summary>
    Private Sub ComplementoMaskedTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComplementoMaskedTextBox.Validated
        Try
            If TabelaComboBox.SelectedValue = Tb_Auxiliares.ICMS_Interestadual_ENTRADA OrElse TabelaComboBox.SelectedValue = Tb_Auxiliares.ICMS_Interestadual_SAIDA OrElse
               TabelaComboBox.SelectedValue = Tb_Auxiliares.MVA Then Call FormatVal.Valor(Nothing, ComplementoMaskedTextBox, True, 2)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ComplementoMaskedTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same as Codigo for ICMS_Relacionado. Keystrokes in this field used iCasasVlr, but validation
    ''' passes 2.
    ''' </summary>
    Private Sub DescricaoTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescricaoTextBox.Validated
        Try
            If TabelaComboBox.SelectedValue = Tb_Auxiliares.ICMS_Relacionado Then Call FormatVal.Valor(Nothing, sender, True, 2)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DescricaoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Both Click and MouseClick set _bMouse, so a mouse pick is flagged before
    ''' SelectedIndexChanged reads it.
    ''' </summary>
    Private Sub TabelaComboBox_Click(sender As Object, e As EventArgs) Handles TabelaComboBox.Click
        _bMouse = True
    End Sub

    Private Sub TabelaComboBox_MouseClick(sender As Object, e As MouseEventArgs) Handles TabelaComboBox.MouseClick
        _bMouse = True
    End Sub

    ''' <summary>
    ''' Any selection change first calls SairButton_Click while SairButton is enabled, the same call
    ''' F9 makes in that state.
    ''' </summary>
    Private Sub TabelaComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabelaComboBox.SelectedIndexChanged
        Try
            If SairButton.Enabled Then SairButton_Click(sender, New System.EventArgs)
            ' Example: the user clicks and picks an item, so _bMouse is True, Procurar runs and
            ' the flag is cleared. If they arrow down instead, KeyDown has cleared the flag, no
            ' search runs, and Enter later calls Procurar.
            If _bMouse Then
                ' With empty combo text the search is skipped and _bMouse stays True for the next
                ' change.
                If TabelaComboBox.Text <> String.Empty Then
                    Call Procurar()
                    _bMouse = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TabelaComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
