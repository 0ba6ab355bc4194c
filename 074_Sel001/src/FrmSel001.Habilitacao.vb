' Switches the product selection form's filter controls on or off according to a one- or
' two-letter screen code, and fills the form's combo boxes with their option lists. habilita takes
' an enable flag and a code. For each recognised code it sets Enabled on a fixed set of text
' boxes, masked boxes, combo boxes and function-key buttons, sometimes Visible too, then moves
' focus to a starting field. After that it reads a configuration entry to decide whether the
' budget option may stay enabled, and falls back to the sales option if not. IniciaVar loads the
' combo lists so that the filters habilita enables have values to offer.
Imports System.Data.SqlClient
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.FormatVal
#Disable Warning BC42016 ' A conversão de "Double" para "Date" é implícita.
#Disable Warning BC42016 ' A conversão de "String" para "Date" é implícita.

Partial Public Class FrmSel001
    Inherits Form


    ''' <summary>
    ''' The code is upper-cased first, so "p1" and "P1" behave the same. A code that matches no Case
    ''' changes no control, but the budget check after the Select still runs on whatever state the
    ''' radio button already had. Controls assigned hab follow the flag, and controls assigned False
    ''' stay disabled even when hab is True. Calling with hab False therefore turns off everything
    ''' the chosen code would have turned on. A Nothing code fails on ToUpper, and the Catch below
    ''' turns that into an "Erro Habilita" exception.
    ''' </summary>
    Private Sub habilita(ByVal hab As Boolean, ByVal tela As String)
        ' If this is still empty when it is compared below, it does not equal "S", so the budget
        ' option is switched off.
        Dim varRetorno2 As String = New String(String.Empty)
        Try
            Select Case tela.ToUpper
                ' Code A enables almost every filter. Only the packaging box and the status combo
                ' are forced off. It is also the only code that touches NovoCheckBox.
                Case "A"


                    ' Description range, manufacturer and price range follow hab in every code
                    ' handled here, so they are the filters common to all screens.
                    DescricaodeTextBox.Enabled = hab
                    descricaoateTextBox.Enabled = hab
                    DiaTextBox.Enabled = hab
                    ' The packaging box is set to False in every Case, so this method never
                    ' enables it.
                    EmbalagemTextBox.Enabled = False
                    EstoquedeTextBox.Enabled = hab
                    EstoqueateTextBox.Enabled = hab
                    FabricanteTextBox.Enabled = hab
                    MaiorTextBox.Enabled = hab
                    MenorTextBox.Enabled = hab
                    MinimoTextBox.Enabled = hab
                    PrecodeTextBox.Enabled = hab
                    PrecoateTextBox.Enabled = hab
                    RankingdeTextBox.Enabled = hab
                    RankingAteTextBox.Enabled = hab
                    TipoTextBox.Enabled = hab
                    TributacaoTextBox.Enabled = hab
                    ValorIpiTextBox.Enabled = hab
                    ValordeTextBox.Enabled = hab
                    ValorateTextBox.Enabled = hab
                    VendasMaskedTextBox.Enabled = hab
                    VendasRadioButton.Enabled = hab

                    OrcamentosRadioButton.Enabled = hab
                    AteMaskedTextBox.Enabled = hab
                    DatadeMaskedTextBox.Enabled = hab
                    DataAteMaskedTextBox.Enabled = hab
                    VencimentoMaskedTextBox.Enabled = hab

                    Atributo1ComboBox.Enabled = hab
                    Atributo2ComboBox.Enabled = hab
                    ClassificacaoComboBox.Enabled = hab
                    CurvaqtdeComboBox.Enabled = hab
                    CurvaValorComboBox.Enabled = hab
                    EnderecoComboBox.Enabled = hab
                    GrupoComboBox.Enabled = hab
                    KitComboBox.Enabled = hab
                    LinhaComboBox.Enabled = hab
                    SituacaoComboBox.Enabled = hab
                    ' Status stays locked in code A, while codes B, C, I, P, P1, R and T let it
                    ' follow hab.
                    StatusComboBox.Enabled = False
                    TipoComboBox.Enabled = hab
                    TributacaoComboBox.Enabled = hab

                    ' Visible follows hab as well as Enabled, so calling code A with False hides
                    ' the check box. Other codes leave it as it was.
                    NovoCheckBox.Visible = hab
                    NovoCheckBox.Enabled = hab
                    ' F9 and F12 follow hab in every code. F5 to F8 are enabled only in codes A,
                    ' C, I, M and T, and in code R for F6 alone.
                    F5Button.Enabled = hab
                    F6Button.Enabled = hab
                    F7Button.Enabled = hab
                    F8Button.Enabled = hab
                    F9Button.Enabled = hab
                    F12Button.Enabled = hab
                    ' SelectAll after Select highlights the current contents, so the first
                    ' keystroke replaces them instead of appending.
                    TipoTextBox.Select()
                    TipoTextBox.SelectAll()

                ' Code B is a narrow screen. It keeps description, manufacturer, price,
                ' attributes, classification, group, line, status and type, and forces every
                ' stock, ranking, value, date and sales-period field off.
                Case "B"
                    DescricaodeTextBox.Enabled = hab
                    descricaoateTextBox.Enabled = hab
                    DiaTextBox.Enabled = False
                    EmbalagemTextBox.Enabled = False
                    EstoquedeTextBox.Enabled = False
                    EstoqueateTextBox.Enabled = False
                    FabricanteTextBox.Enabled = hab
                    MaiorTextBox.Enabled = False
                    MenorTextBox.Enabled = False
                    MinimoTextBox.Enabled = False
                    PrecodeTextBox.Enabled = hab
                    PrecoateTextBox.Enabled = hab
                    RankingdeTextBox.Enabled = False
                    RankingAteTextBox.Enabled = False
                    TipoTextBox.Enabled = False
                    TributacaoTextBox.Enabled = False
                    ValorIpiTextBox.Enabled = False
                    ValordeTextBox.Enabled = False
                    ValorateTextBox.Enabled = False
                    VendasMaskedTextBox.Enabled = False
                    VendasRadioButton.Enabled = False
                    OrcamentosRadioButton.Enabled = False
                    DatadeMaskedTextBox.Enabled = False
                    DataAteMaskedTextBox.Enabled = False
                    VencimentoMaskedTextBox.Enabled = False
                    AteMaskedTextBox.Enabled = False
                    Atributo1ComboBox.Enabled = hab
                    Atributo2ComboBox.Enabled = hab
                    ClassificacaoComboBox.Enabled = hab
                    CurvaqtdeComboBox.Enabled = False
                    CurvaValorComboBox.Enabled = False
                    EnderecoComboBox.Enabled = False
                    GrupoComboBox.Enabled = hab
                    KitComboBox.Enabled = False
                    LinhaComboBox.Enabled = hab
                    SituacaoComboBox.Enabled = False
                    StatusComboBox.Enabled = hab
                    TipoComboBox.Enabled = hab
                    TributacaoComboBox.Enabled = False
                    F5Button.Enabled = False
                    F6Button.Enabled = False
                    F7Button.Enabled = False
                    F8Button.Enabled = False
                    F9Button.Enabled = hab
                    F12Button.Enabled = hab
                    ' Focus goes to the start of the description range, because the type text box
                    ' is disabled in this code.
                    DescricaodeTextBox.Select()
                    DescricaodeTextBox.SelectAll()
                ' Code C enables stock, size, ranking, tax, IPI, value and date filters plus every
                ' combo, including status. The day, minimum, type text, sales period, radio
                ' buttons and AteMaskedTextBox stay off.
                Case "C"
                    DescricaodeTextBox.Enabled = hab
                    descricaoateTextBox.Enabled = hab
                    DiaTextBox.Enabled = False
                    EmbalagemTextBox.Enabled = False
                    EstoquedeTextBox.Enabled = hab
                    EstoqueateTextBox.Enabled = hab
                    FabricanteTextBox.Enabled = hab
                    MaiorTextBox.Enabled = hab
                    MenorTextBox.Enabled = hab
                    MinimoTextBox.Enabled = False
                    PrecodeTextBox.Enabled = hab
                    PrecoateTextBox.Enabled = hab
                    RankingdeTextBox.Enabled = hab
                    RankingAteTextBox.Enabled = hab
                    TipoTextBox.Enabled = False
                    TributacaoTextBox.Enabled = hab
                    ValorIpiTextBox.Enabled = hab
                    ValordeTextBox.Enabled = hab
                    ValorateTextBox.Enabled = hab
                    VendasMaskedTextBox.Enabled = False
                    VendasRadioButton.Enabled = False
                    OrcamentosRadioButton.Enabled = False
                    DatadeMaskedTextBox.Enabled = hab
                    DataAteMaskedTextBox.Enabled = hab
                    VencimentoMaskedTextBox.Enabled = hab
                    AteMaskedTextBox.Enabled = False
                    Atributo1ComboBox.Enabled = hab
                    Atributo2ComboBox.Enabled = hab
                    ClassificacaoComboBox.Enabled = hab
                    CurvaqtdeComboBox.Enabled = hab
                    CurvaValorComboBox.Enabled = hab
                    EnderecoComboBox.Enabled = hab
                    GrupoComboBox.Enabled = hab
                    KitComboBox.Enabled = hab
                    LinhaComboBox.Enabled = hab
                    SituacaoComboBox.Enabled = hab
                    StatusComboBox.Enabled = hab
                    TipoComboBox.Enabled = hab
                    TributacaoComboBox.Enabled = hab
                    F5Button.Enabled = hab
                    F6Button.Enabled = hab
                    F7Button.Enabled = hab
                    F8Button.Enabled = hab
                    F9Button.Enabled = hab
                    F12Button.Enabled = hab
                    DescricaodeTextBox.Select()
                    DescricaodeTextBox.SelectAll()
                Case "I"
                    DescricaodeTextBox.Enabled = hab
                    descricaoateTextBox.Enabled = hab
                    DiaTextBox.Enabled = False
                    DiaTextBox.Text = 0
                    EmbalagemTextBox.Enabled = False
                    EstoquedeTextBox.Enabled = hab
                    EstoqueateTextBox.Enabled = hab
                    FabricanteTextBox.Enabled = hab
                    MaiorTextBox.Enabled = hab
                    MenorTextBox.Enabled = hab
                    MinimoTextBox.Enabled = False
                    PrecodeTextBox.Enabled = hab
                    PrecoateTextBox.Enabled = hab
                    RankingdeTextBox.Enabled = hab
                    RankingAteTextBox.Enabled = hab
                    TipoTextBox.Enabled = False
                    TributacaoTextBox.Enabled = hab
                    ValorIpiTextBox.Enabled = hab
                    ValordeTextBox.Enabled = hab
                    ValorateTextBox.Enabled = hab
                    VendasMaskedTextBox.Enabled = False
                    VendasRadioButton.Enabled = False
                    OrcamentosRadioButton.Enabled = hab
                    AteMaskedTextBox.Enabled = hab
                    DatadeMaskedTextBox.Enabled = hab
                    DataAteMaskedTextBox.Enabled = hab
                    VencimentoMaskedTextBox.Enabled = hab
                    Atributo1ComboBox.Enabled = hab
                    Atributo2ComboBox.Enabled = hab
                    ClassificacaoComboBox.Enabled = hab
                    CurvaqtdeComboBox.Enabled = hab
                    CurvaValorComboBox.Enabled = hab
                    EnderecoComboBox.Enabled = hab
                    GrupoComboBox.Enabled = hab
                    KitComboBox.Enabled = hab
                    LinhaComboBox.Enabled = hab
                    SituacaoComboBox.Enabled = hab
                    StatusComboBox.Enabled = hab
                    TipoComboBox.Enabled = hab
                    TributacaoComboBox.Enabled = hab
                    F5Button.Enabled = hab
                    F6Button.Enabled = hab
                    F7Button.Enabled = hab
                    F8Button.Enabled = hab
                    F9Button.Enabled = hab
                    F12Button.Enabled = hab
                    ' The day-count labels and boxes take both Visible and Enabled from hab, so
                    ' calling with False hides them completely. Only codes I, M and T touch them;
                    ' other codes leave them as the last call set them.
                    MsgNDiasLabel.Visible = hab
                    NDiasLabel.Visible = hab
                    DiasNVdaTextBox.Visible = hab
                    DiasNVdaTextBox.Enabled = hab
                    MsgNCpaDiasLabel.Visible = hab
                    DiasLabel.Visible = hab
                    DiasCpaTextBox.Visible = hab
                    DiasCpaTextBox.Enabled = hab

                    ' Unlike most cases, this one does not call SelectAll, so any existing
                    ' description text is not highlighted.
                    DescricaodeTextBox.Select()
                ' Code M has the same enabled set as code C and shows the day-count fields.
                ' Status, however, is locked and forced to ATIVO, so this screen always filters on
                ' that status.
                Case "M"
                    DescricaodeTextBox.Enabled = hab
                    descricaoateTextBox.Enabled = hab
                    DiaTextBox.Enabled = False
                    EmbalagemTextBox.Enabled = False
                    EstoquedeTextBox.Enabled = hab
                    EstoqueateTextBox.Enabled = hab
                    FabricanteTextBox.Enabled = hab
                    MaiorTextBox.Enabled = hab
                    MenorTextBox.Enabled = hab
                    MinimoTextBox.Enabled = False
                    PrecodeTextBox.Enabled = hab
                    PrecoateTextBox.Enabled = hab
                    RankingdeTextBox.Enabled = hab
                    RankingAteTextBox.Enabled = hab
                    TipoTextBox.Enabled = False
                    TributacaoTextBox.Enabled = hab
                    ValorIpiTextBox.Enabled = hab
                    ValordeTextBox.Enabled = hab
                    ValorateTextBox.Enabled = hab
                    VendasMaskedTextBox.Enabled = False
                    VendasRadioButton.Enabled = False
                    OrcamentosRadioButton.Enabled = False
                    DatadeMaskedTextBox.Enabled = hab
                    DataAteMaskedTextBox.Enabled = hab
                    VencimentoMaskedTextBox.Enabled = hab
                    AteMaskedTextBox.Enabled = False
                    Atributo1ComboBox.Enabled = hab
                    Atributo2ComboBox.Enabled = hab
                    ClassificacaoComboBox.Enabled = hab
                    CurvaqtdeComboBox.Enabled = hab
                    CurvaValorComboBox.Enabled = hab
                    EnderecoComboBox.Enabled = hab
                    GrupoComboBox.Enabled = hab
                    KitComboBox.Enabled = hab
                    LinhaComboBox.Enabled = hab
                    SituacaoComboBox.Enabled = hab
                    StatusComboBox.Enabled = False
                    ' The text is set regardless of hab, so even a call that disables the screen
                    ' leaves the status combo showing ATIVO. IniciaVar adds ATIVO to this combo's
                    ' list, so the text corresponds to one of its entries.
                    StatusComboBox.Text = "ATIVO"
                    TipoComboBox.Enabled = hab
                    TributacaoComboBox.Enabled = hab
                    F5Button.Enabled = hab
                    F6Button.Enabled = hab
                    F7Button.Enabled = hab
                    F8Button.Enabled = hab
                    F9Button.Enabled = hab
                    F12Button.Enabled = hab
                    DescricaodeTextBox.Select()
                    MsgNDiasLabel.Visible = hab
                    NDiasLabel.Visible = hab
                    DiasNVdaTextBox.Visible = hab
                    DiasNVdaTextBox.Enabled = hab
                    MsgNCpaDiasLabel.Visible = hab
                    DiasLabel.Visible = hab
                    DiasCpaTextBox.Visible = hab
                    DiasCpaTextBox.Enabled = hab
                    ' Focus is requested again after the day-count fields change visibility, so
                    ' the description box remains the active control.
                    DescricaodeTextBox.Select()
                ' Code P keeps description, manufacturer, price and the Datade/DataAte date pair,
                ' without the due-date box. It also keeps attribute, classification, group, kit,
                ' line, status and type combos, and only F9 and F12 among the buttons.
                Case "P"
                    DescricaodeTextBox.Enabled = hab
                    descricaoateTextBox.Enabled = hab
                    DiaTextBox.Enabled = False
                    EmbalagemTextBox.Enabled = False
                    EstoquedeTextBox.Enabled = False
                    EstoqueateTextBox.Enabled = False
                    FabricanteTextBox.Enabled = hab
                    MaiorTextBox.Enabled = False
                    MenorTextBox.Enabled = False
                    MinimoTextBox.Enabled = False
                    PrecodeTextBox.Enabled = hab
                    PrecoateTextBox.Enabled = hab
                    RankingdeTextBox.Enabled = False
                    RankingAteTextBox.Enabled = False
                    TipoTextBox.Enabled = False
                    TributacaoTextBox.Enabled = False
                    ValorIpiTextBox.Enabled = False
                    ValordeTextBox.Enabled = False
                    ValorateTextBox.Enabled = False
                    VendasMaskedTextBox.Enabled = False
                    VendasRadioButton.Enabled = False
                    OrcamentosRadioButton.Enabled = False
                    DatadeMaskedTextBox.Enabled = hab
                    DataAteMaskedTextBox.Enabled = hab
                    VencimentoMaskedTextBox.Enabled = False
                    AteMaskedTextBox.Enabled = False
                    Atributo1ComboBox.Enabled = hab
                    Atributo2ComboBox.Enabled = hab
                    ClassificacaoComboBox.Enabled = hab
                    CurvaqtdeComboBox.Enabled = False
                    CurvaValorComboBox.Enabled = False
                    EnderecoComboBox.Enabled = False
                    GrupoComboBox.Enabled = hab
                    KitComboBox.Enabled = hab
                    LinhaComboBox.Enabled = hab
                    SituacaoComboBox.Enabled = False
                    StatusComboBox.Enabled = hab
                    TipoComboBox.Enabled = hab
                    TributacaoComboBox.Enabled = False
                    F5Button.Enabled = False
                    F6Button.Enabled = False
                    F7Button.Enabled = False
                    F8Button.Enabled = False
                    F9Button.Enabled = hab
                    F12Button.Enabled = hab
                    DescricaodeTextBox.Select()
                    DescricaodeTextBox.SelectAll()
                ' Code P1 is code P plus the tax text box and the situation and tax combos.
                Case "P1"
                    DescricaodeTextBox.Enabled = hab
                    descricaoateTextBox.Enabled = hab
                    DiaTextBox.Enabled = False
                    EmbalagemTextBox.Enabled = False
                    EstoquedeTextBox.Enabled = False
                    EstoqueateTextBox.Enabled = False
                    FabricanteTextBox.Enabled = hab
                    MaiorTextBox.Enabled = False
                    MenorTextBox.Enabled = False
                    MinimoTextBox.Enabled = False
                    PrecodeTextBox.Enabled = hab
                    PrecoateTextBox.Enabled = hab
                    RankingdeTextBox.Enabled = False
                    RankingAteTextBox.Enabled = False
                    TipoTextBox.Enabled = False
                    TributacaoTextBox.Enabled = hab
                    ValorIpiTextBox.Enabled = False
                    ValordeTextBox.Enabled = False
                    ValorateTextBox.Enabled = False
                    VendasMaskedTextBox.Enabled = False
                    VendasRadioButton.Enabled = False
                    OrcamentosRadioButton.Enabled = False
                    DatadeMaskedTextBox.Enabled = hab
                    DataAteMaskedTextBox.Enabled = hab
                    VencimentoMaskedTextBox.Enabled = False
                    AteMaskedTextBox.Enabled = False
                    Atributo1ComboBox.Enabled = hab
                    Atributo2ComboBox.Enabled = hab
                    ClassificacaoComboBox.Enabled = hab
                    CurvaqtdeComboBox.Enabled = False
                    CurvaValorComboBox.Enabled = False
                    EnderecoComboBox.Enabled = False
                    GrupoComboBox.Enabled = hab
                    KitComboBox.Enabled = hab
                    LinhaComboBox.Enabled = hab
                    SituacaoComboBox.Enabled = hab
                    StatusComboBox.Enabled = hab
                    TipoComboBox.Enabled = hab
                    TributacaoComboBox.Enabled = hab
                    F5Button.Enabled = False
                    F6Button.Enabled = False
                    F7Button.Enabled = False
                    F8Button.Enabled = False
                    F9Button.Enabled = hab
                    F12Button.Enabled = hab
                    DescricaodeTextBox.Select()
                    DescricaodeTextBox.SelectAll()

                ' Code R differs from code P in three ways: it adds the stock range and the F6
                ' button, and it disables the classification combo.
                Case "R"
                    DescricaodeTextBox.Enabled = hab
                    descricaoateTextBox.Enabled = hab
                    DiaTextBox.Enabled = False
                    EmbalagemTextBox.Enabled = False
                    EstoquedeTextBox.Enabled = hab
                    EstoqueateTextBox.Enabled = hab
                    FabricanteTextBox.Enabled = hab
                    MaiorTextBox.Enabled = False
                    MenorTextBox.Enabled = False
                    MinimoTextBox.Enabled = False
                    PrecodeTextBox.Enabled = hab
                    PrecoateTextBox.Enabled = hab
                    RankingdeTextBox.Enabled = False
                    RankingAteTextBox.Enabled = False
                    TipoTextBox.Enabled = False
                    TributacaoTextBox.Enabled = False
                    ValorIpiTextBox.Enabled = False
                    ValordeTextBox.Enabled = False
                    ValorateTextBox.Enabled = False
                    VendasMaskedTextBox.Enabled = False
                    VendasRadioButton.Enabled = False
                    OrcamentosRadioButton.Enabled = False
                    DatadeMaskedTextBox.Enabled = hab
                    DataAteMaskedTextBox.Enabled = hab
                    VencimentoMaskedTextBox.Enabled = False
                    AteMaskedTextBox.Enabled = False
                    Atributo1ComboBox.Enabled = hab
                    Atributo2ComboBox.Enabled = hab
                    ClassificacaoComboBox.Enabled = False
                    CurvaqtdeComboBox.Enabled = False
                    CurvaValorComboBox.Enabled = False
                    EnderecoComboBox.Enabled = False
                    GrupoComboBox.Enabled = hab
                    KitComboBox.Enabled = hab
                    LinhaComboBox.Enabled = hab
                    SituacaoComboBox.Enabled = False
                    StatusComboBox.Enabled = hab
                    TipoComboBox.Enabled = hab
                    TributacaoComboBox.Enabled = False
                    F5Button.Enabled = False
                    F6Button.Enabled = hab
                    F7Button.Enabled = False
                    F8Button.Enabled = False
                    F9Button.Enabled = hab
                    F12Button.Enabled = hab
                    DescricaodeTextBox.Select()
                    DescricaodeTextBox.SelectAll()
                ' Code T enables every control in the method except the packaging box, including
                ' status, the sales period, both radio buttons and the day-count fields. Focus
                ' starts on the type text box, as in code A.
                Case "T"
                    DescricaodeTextBox.Enabled = hab
                    descricaoateTextBox.Enabled = hab
                    DiaTextBox.Enabled = hab
                    EmbalagemTextBox.Enabled = False
                    EstoquedeTextBox.Enabled = hab
                    EstoqueateTextBox.Enabled = hab
                    FabricanteTextBox.Enabled = hab
                    MaiorTextBox.Enabled = hab
                    MenorTextBox.Enabled = hab
                    MinimoTextBox.Enabled = hab
                    PrecodeTextBox.Enabled = hab
                    PrecoateTextBox.Enabled = hab
                    RankingdeTextBox.Enabled = hab
                    RankingAteTextBox.Enabled = hab
                    TipoTextBox.Enabled = hab
                    TributacaoTextBox.Enabled = hab
                    ValorIpiTextBox.Enabled = hab
                    ValordeTextBox.Enabled = hab
                    ValorateTextBox.Enabled = hab
                    VendasMaskedTextBox.Enabled = hab
                    VendasRadioButton.Enabled = hab

                    OrcamentosRadioButton.Enabled = hab
                    AteMaskedTextBox.Enabled = hab
                    DatadeMaskedTextBox.Enabled = hab
                    DataAteMaskedTextBox.Enabled = hab
                    VencimentoMaskedTextBox.Enabled = hab

                    Atributo1ComboBox.Enabled = hab
                    Atributo2ComboBox.Enabled = hab
                    ClassificacaoComboBox.Enabled = hab
                    CurvaqtdeComboBox.Enabled = hab
                    CurvaValorComboBox.Enabled = hab
                    EnderecoComboBox.Enabled = hab
                    GrupoComboBox.Enabled = hab
                    KitComboBox.Enabled = hab
                    LinhaComboBox.Enabled = hab
                    SituacaoComboBox.Enabled = hab
                    StatusComboBox.Enabled = hab
                    TipoComboBox.Enabled = hab
                    TributacaoComboBox.Enabled = hab

                    F5Button.Enabled = hab
                    F6Button.Enabled = hab
                    F7Button.Enabled = hab
                    F8Button.Enabled = hab
                    F9Button.Enabled = hab
                    F12Button.Enabled = hab

                    MsgNDiasLabel.Visible = hab
                    NDiasLabel.Visible = hab
                    DiasNVdaTextBox.Visible = hab
                    DiasNVdaTextBox.Enabled = hab
                    MsgNCpaDiasLabel.Visible = hab
                    DiasLabel.Visible = hab
                    DiasCpaTextBox.Visible = hab
                    DiasCpaTextBox.Enabled = hab
                    TipoTextBox.Select()
                    TipoTextBox.SelectAll()

            End Select

            'cadeado de orcamento
            If OrcamentosRadioButton.Enabled = True Then
                Call Configuracao(Me, "GERAL", "Grava Orcamento", varRetorno2, ConfiguracaoEnum.Valnevik, String.Empty, sCodLoja, Auxiliar.TipoConexao.SERVIDOR, "R")
                ' The comparison ignores case, so "s" also keeps the budget option. Any other
                ' value, including an empty answer, disables it. For example, "N" disables and
                ' unchecks the budget radio and checks the sales radio.
                If varRetorno2.ToUpper <> "S" Then
                    OrcamentosRadioButton.Enabled = False
                    OrcamentosRadioButton.Checked = False
                    ' Checking the sales radio keeps one of the two period options selected after
                    ' the budget one is cleared, so the screen is never left with neither chosen.
                    VendasRadioButton.Checked = True
                End If
            End If

        Catch ex As Exception
            ' Only the original message is carried into the new exception, after the "Erro
            ' Habilita" heading and a line break. The original exception is not attached as an
            ' inner exception, so the caller receives the combined text.
            Throw New Exception("Erro Habilita" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the status, kit and curve combos with fixed entries and the lookup combos through
    ''' FillCombo. Each list gets a blank choice so a filter can be left unset. Errors are shown in
    ''' a message box and not rethrown, so the form keeps running with whatever lists were filled
    ''' before the failure.
    ''' </summary>
    Private Sub IniciaVar()
        Try
            ' Status and kit start with a single-space entry as their blank choice, whereas the
            ' lookup combos below get String.Empty appended at the end.
            StatusComboBox.Items.Add(" ")
            StatusComboBox.Items.Add("ATIVO")
            StatusComboBox.Items.Add("INATIVO")

            KitComboBox.Items.Add(" ")
            KitComboBox.Items.Add("SIM")
            KitComboBox.Items.Add("NÃO")

            ' Only the lookup combos are cleared before filling. The status, kit and curve combos
            ' are appended to without clearing, so a second call would repeat their fixed entries.
            LinhaComboBox.Items.Clear()
            Atributo1ComboBox.Items.Clear()
            Atributo2ComboBox.Items.Clear()
            TipoComboBox.Items.Clear()
            EnderecoComboBox.Items.Clear()
            TributacaoComboBox.Items.Clear()
            GrupoComboBox.Items.Clear()
            SituacaoComboBox.Items.Clear()
            ClassificacaoComboBox.Items.Clear()
            ' Each lookup combo is filled by FillCombo with its own upper-case list name. All nine
            ' calls pass the same remaining arguments.
            FillCombo(LinhaComboBox, "LINHA", False, "", Nothing)
            FillCombo(Atributo1ComboBox, "ATRIBUTO1", False, "", Nothing)
            FillCombo(Atributo2ComboBox, "ATRIBUTO2", False, "", Nothing)
            FillCombo(TipoComboBox, "TIPO", False, "", Nothing)
            FillCombo(EnderecoComboBox, "ENDERECO", False, "", Nothing)
            FillCombo(TributacaoComboBox, "TRIBUTACAO", False, "", Nothing)
            FillCombo(GrupoComboBox, "GRUPO", False, "", Nothing)
            FillCombo(SituacaoComboBox, "SITUACAO", False, "", Nothing)
            FillCombo(ClassificacaoComboBox, "CLASSIFICACAO", False, "", Nothing)

            ' Quantity and value curves both offer the letters A through G, followed by an empty
            ' string as the no-filter choice.
            CurvaqtdeComboBox.Items.Add("A")
            CurvaqtdeComboBox.Items.Add("B")
            CurvaqtdeComboBox.Items.Add("C")
            CurvaqtdeComboBox.Items.Add("D")
            CurvaqtdeComboBox.Items.Add("E")
            CurvaqtdeComboBox.Items.Add("F")
            CurvaqtdeComboBox.Items.Add("G")
            CurvaqtdeComboBox.Items.Add("")

            CurvaValorComboBox.Items.Add("A")
            CurvaValorComboBox.Items.Add("B")
            CurvaValorComboBox.Items.Add("C")
            CurvaValorComboBox.Items.Add("D")
            CurvaValorComboBox.Items.Add("E")
            CurvaValorComboBox.Items.Add("F")
            CurvaValorComboBox.Items.Add("G")
            CurvaValorComboBox.Items.Add("")

            ' The blank entry is added after FillCombo runs, so it comes after the looked-up items
            ' rather than first as in the status and kit lists.
            LinhaComboBox.Items.Add(String.Empty)
            Atributo1ComboBox.Items.Add(String.Empty)
            Atributo2ComboBox.Items.Add(String.Empty)
            TipoComboBox.Items.Add(String.Empty)
            EnderecoComboBox.Items.Add(String.Empty)
            TributacaoComboBox.Items.Add(String.Empty)
            GrupoComboBox.Items.Add(String.Empty)
            SituacaoComboBox.Items.Add(String.Empty)
            ClassificacaoComboBox.Items.Add(String.Empty)

            ' The minimum and packaging boxes both go through Valor with the same iCasasQtd
            ' argument. habilita enables the minimum box only for codes A and T, and never enables
            ' the packaging box.
            Valor(Nothing, MinimoTextBox, True, iCasasQtd)
            Valor(Nothing, EmbalagemTextBox, True, iCasasQtd)

        Catch ex As Exception
            ' The form is passed as the owner, so the box appears over the selection window. The
            ' caption is fixed, so only the message text changes between errors.
            MessageBox.Show(Me, ex.Message, "Erro IniciVar", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
