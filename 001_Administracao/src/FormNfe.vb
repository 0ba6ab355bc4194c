' Drives a dialog that either cancels one issued NF-e or voids ("inutiliza") a range of NF-e
' numbers, depending on the mode passed in _sIdeTipo. Load configures the inputs for that mode and
' fills the series combo from dtTerminais, plus an optional office series. F12 (button, key or
' Enter on the last field) validates the inputs and then calls AtualizaNfe. AtualizaNfe looks up
' or checks the note, asks for confirmation and hands the work to GravaNotaFiscal. MensagemRetorno
' reports the outcome, and the form closes only when AtualizaNfe returns True.
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports ClassNota.Nota

Public Class FormNfe
    ''' <summary>
    ''' The callers compare _sIdeTipo against the integer of these members as text, so "0" selects
    ''' cancellation and "1" selects inutilização.
    ''' </summary>
    Public Enum Tipo
        CancelamentoNfe
        InutilizacaoNfe
    End Enum
    ''' <summary>
    ''' Operation code set in Load from the mode ("C" or "X"); only the cancellation path forwards
    ''' it, as sCodOperacao.
    ''' </summary>
    Dim _sOperacao As String
    ''' <summary>
    ''' Guards OnShown so its work runs only on the first show.
    ''' </summary>
    Dim bShow As Boolean
    ''' <summary>
    ''' Must be filled by the caller before Load. Each row needs nro_serie, dsc_terminal and
    ''' cod_terminal to build the series combo.
    ''' </summary>
    Public dtTerminais As DataTable

    ''' <summary>
    ''' Terminal code whose row is preselected in the combo; also sent as sCodMaq when cancelling.
    ''' </summary>
    Public _sTerminal As String = New String(String.Empty)
    ''' <summary>
    ''' Note model; a Nothing or blank value is replaced by "55" before GravaNotaFiscal is called.
    ''' </summary>
    Public _sNroModelo As String = New String(String.Empty)
    ''' <summary>
    ''' Mode selector holding the Tipo value as a string; any other value makes Load, AtualizaNfe
    ''' and MensagemRetorno skip their mode-specific work.
    ''' </summary>
    Public _sIdeTipo As String = New String(String.Empty)
    Public _sSerie As String = New String(String.Empty)

    Public Sub New()

        ' Esta chamada é requerida pelo designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        TEditNroNota.MaxLength = 15
        ' Both number fields share one length limit, so the range end can hold any value the start
        ' can.
        TEditNroNotaFinal.MaxLength = TEditNroNota.MaxLength

        ' With no anchor, these centred inputs keep their relative position when the form resizes
        ' instead of sticking to an edge.
        LabelData.Anchor = AnchorStyles.None
        TEditDataCFe.Anchor = LabelData.Anchor
        LabelNroNota.Anchor = LabelData.Anchor
        TEditNroNota.Anchor = LabelData.Anchor
        LabelNroNotaFinal.Anchor = LabelData.Anchor
        TEditNroNotaFinal.Anchor = LabelData.Anchor
        LabelNroSerie.Anchor = LabelData.Anchor
        ComboBoxNroSerie.Anchor = LabelData.Anchor

        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom

        ' The flags are distinct bits, so adding them combines them just as Or would.
        Label1.Anchor = AnchorStyles.Top + AnchorStyles.Left + AnchorStyles.Right
        Label6.Anchor = AnchorStyles.Top + AnchorStyles.Bottom + AnchorStyles.Left
        Label7.Anchor = AnchorStyles.Top + AnchorStyles.Bottom + AnchorStyles.Right
        Label8.Anchor = AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right
        Label2.Anchor = AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right


    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        If Not bShow Then
            bShow = True
            ' Runs once, before the base OnShown, and sends a window message to the series combo
            ' handle; on later shows neither this nor the base handler runs.
            clsWin32.SendMessage(ComboBoxNroSerie.Handle, 296UI, clsWin32.MakeParam(2, 1), 0)

            MyBase.OnShown(e)
        End If
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Call Sair()
    End Sub

    ''' <summary>
    ''' Validation and submit. The button is disabled on entry so repeated clicks or key presses
    ''' can't start a second run, and every path that does not close the form enables it again.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                Dim cFocus As Control = Nothing
                Dim sMsgErro As String = ""

                ' A blank or non-numeric start number is treated as invalid, since it must convert
                ' to at least 1. Errors are collected with line breaks, and focus goes to the
                ' first control that failed.
                If objAUX.IXROVELStrToInt64(TEditNroNota.Text.Trim) < 1 Then
                    sMsgErro = "Nota Inválida !"
                    cFocus = TEditNroNota
                End If
                ' The final number is enabled only in inutilização mode; in cancellation mode the
                ' range checks are skipped.
                If TEditNroNotaFinal.Enabled Then
                    If objAUX.IXROVELStrToInt64(TEditNroNotaFinal.Text.Trim) < 1 Then
                        ' An empty or zero final number defaults to the start, so one number is
                        ' voided. If the start is also invalid, the final number becomes invalid
                        ' too and the "Nota Final Inválida" branch reports it.
                        TEditNroNotaFinal.Text = TEditNroNota.Text.Trim
                    End If
                    If objAUX.IXROVELStrToInt64(TEditNroNota.Text.Trim) > objAUX.IXROVELStrToInt64(TEditNroNotaFinal.Text.Trim) Then
                        sMsgErro = sMsgErro & If(sMsgErro <> String.Empty, vbCrLf, "") & "Nota Inicial Maior que Nota Final !"
                        If cFocus Is Nothing Then cFocus = TEditNroNotaFinal
                    ElseIf objAUX.IXROVELStrToInt64(TEditNroNotaFinal.Text.Trim) < 1 Then
                        sMsgErro = sMsgErro & If(sMsgErro <> String.Empty, vbCrLf, "") & "Nota Final Inválida !"
                        If cFocus Is Nothing Then cFocus = TEditNroNotaFinal
                    Else
                        ' Allows at most 50 numbers: 100 to 149 gives 49 and passes, while 100 to
                        ' 150 gives 50 and is rejected with "Número Máximo 50".
                        Dim nIntervalo As Integer = 49
                        If objAUX.IXROVELStrToInt64(TEditNroNotaFinal.Text.Trim) - objAUX.IXROVELStrToInt64(TEditNroNota.Text.Trim) > nIntervalo Then
                            sMsgErro = sMsgErro & If(sMsgErro <> String.Empty, vbCrLf, "") & "Excedido o Intervalo de Inutilização de Notas !" & vbCrLf & "Número Máximo " & (nIntervalo + 1).ToString
                            If cFocus Is Nothing Then cFocus = TEditNroNotaFinal
                        End If
                    End If
                End If
                ' The date is enabled only in cancellation mode. It must have a non-empty AMD
                ' value and pass TestData.
                If TEditDataCFe.Enabled Then
                    If TEditDataCFe.ValueAMD.Trim = String.Empty OrElse Not objAUX.TestData(TEditDataCFe.Text) Then
                        sMsgErro = sMsgErro & If(sMsgErro <> String.Empty, vbCrLf, "") & "Data Inválida !"
                        If cFocus Is Nothing Then cFocus = TEditDataCFe
                    End If
                End If

                If sMsgErro <> String.Empty Then
                    MessageBox.Show(Me, sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                ' Any recorded focus target means validation failed, so nothing is written. A
                ' failed AtualizaNfe keeps the dialog open for another try.
                If cFocus IsNot Nothing Then
                    F12Button.Enabled = True
                    cFocus.Focus()
                    cFocus.Select()
                Else
                    If AtualizaNfe() Then
                        Call Sair()
                    Else
                        F12Button.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            F12Button.Enabled = True
            MessageBox.Show(Me, "F12Button_Click: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Performs the selected operation and returns True only when GravaNotaFiscal succeeded;
    ''' aborts, refusals and exceptions return False.
    ''' </summary>
    Private Function AtualizaNfe() As Boolean
        Dim oCmd As New GenericCommand
        Dim oDados As New GenericSql
        Dim dtBusca As New DataTable
        Dim oBrowser As New Formbrowser
        Dim vDatas As New Auxiliares.Data
        Dim oNota As New ClassNota.Nota.NotaCliente
        Dim oNotaSai As New ClassNota.Nota.NotaCliente
        Dim oNotaAux As New ClassNota.Nota.DadosNota
        Dim oServer As New Conexao.Util.Server
        Dim oTransporte As New ClassNota.Nota.Transportador
        Dim TpCon As TipoConexao = TipoConexao.Comercial
        Dim sDataCancela As String = New String(String.Empty)
        Dim sNotaCancela As String = New String(String.Empty)
        Dim sMsgErro As String = New String(String.Empty)
        Dim sSerie As String = New String(String.Empty)
        Dim bCancela As Boolean = False
        Dim drVerNota As DataRow = Nothing

        AtualizaNfe = False

        Try

            ' Items added in Load end with a tab and "(L)" or "(O)". The "(O)" office entry
            ' switches the database connection to TipoConexao.Escritorio, and every other entry
            ' uses Comercial.
            If objSTR.RetString(ComboBoxNroSerie.Text, vbTab, 2).Trim = "(O)" Then
                TpCon = TipoConexao.Escritorio
            End If

            With oCmd
                ' Opens the connection on oCmd for the chosen connection type; the queries below
                ' and GravaNotaFiscal rely on it.
                If Not VerDadosInicial(Nothing, oServer, .Connection, False, False, sCodLoja, False, False, False, TpCon, False) Then Throw New Exception("Erro ao Conectar na Base de Dados !")

                ' The date is filtered on only when it was enabled, which happens in cancellation
                ' mode; otherwise sDataCancela stays empty.
                If TEditDataCFe.Enabled Then
                    sDataCancela = TEditDataCFe.ValueAMD.Trim
                End If

                ' Fills the issuer data from the company row drEmpresa. Both operations pass it to
                ' GravaNotaFiscal.
                With oNota
                    .sBairro = drEmpresa.Item("DSC_BAIRRO").ToString
                    .sCodCliente = drEmpresa.Item("COD_LOJA")
                    .sComplemento = drEmpresa.Item("DSC_COMPLEMENTO").ToString
                    .sDscEndereco = drEmpresa.Item("DSC_ENDERECO").ToString
                    .sDscEstadual = drEmpresa.Item("DSC_INSCRICAO_ESTADUAL").ToString
                    .sDscRazao = drEmpresa.Item("DSC_RAZAO_SOCIAL").ToString
                    .sEmail = drEmpresa.Item("DSC_EMAIL").ToString
                    .sMunicipio = drEmpresa.Item("DSC_MUNICIPIO").ToString
                    .sNroCep = drEmpresa.Item("NRO_CEP").ToString
                    .sNroCnpj = drEmpresa.Item("NRO_CNPJ").ToString
                    .sNroDDD = drEmpresa.Item("NRO_DDD").ToString
                    .sNroImovel = drEmpresa.Item("NRO_IMOVEL").ToString
                    .sNroTel = drEmpresa.Item("NRO_TELEFONE").ToString
                    .sUF = drEmpresa.Item("UF").ToString
                End With

                ' The series is the text before the first "-", so an item like "  5 - Caixa…"
                ' gives "5".
                sSerie = objSTR.RetString(ComboBoxNroSerie.Text, "-", 1).Trim

                Select Case _sIdeTipo
                    Case CInt(Tipo.CancelamentoNfe).ToString
                        .CommandText = ClassAdm.SelectNfeC(TEditNroNota.Text.Trim, sDataCancela, sCodLoja, _sNroModelo, sSerie)
                        ' A failed read and an empty result lead to the same path. The table's
                        ' columns tell them apart: with no columns there is no row to fill in, so
                        ' the search is abandoned.
                        If Not oDados.GenericReadSql(dtBusca, oCmd, "TB_NOTA", Nothing, True) OrElse dtBusca.Rows.Count < 1 Then
                            If dtBusca Is Nothing OrElse dtBusca.Columns Is Nothing OrElse dtBusca.Columns.Count < 1 Then
                                MessageBox.Show(Me, "Não foi Possível Localizar Nota !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                dtBusca = Nothing
                            Else
                                ' The default button is No. If the user confirms, a placeholder
                                ' row is made from the typed data, with the fixed ide_nota
                                ' -999999, an empty status and the current time, and the decision
                                ' is logged with code "7".
                                If MessageBox.Show(Me, "Nota " & TEditNroNota.Text.Trim & " não Localizada !" & vbCrLf & "Continua mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                    dtBusca.Rows.Add()
                                    dtBusca.Rows(0).Item("cod_loja") = sCodLoja
                                    dtBusca.Rows(0).Item("nro_serie") = sSerie
                                    dtBusca.Rows(0).Item("nro_nota") = TEditNroNota.Text.Trim
                                    dtBusca.Rows(0).Item("flag_situacao") = String.Empty
                                    dtBusca.Rows(0).Item("dta_hra_nota") = Date.Now
                                    dtBusca.Rows(0).Item("ide_nota") = -999999
                                    Registra_Ocor("Usuário Confirmou Cancelamento da Nota " & TEditNroNota.Text.Trim & " - Serie " & sSerie & " (Não Localizada no Sistema)", vDatas.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO"))), sCodLoja, "7", sCodLoja, ProPublicas.sUser, .Connection)
                                Else
                                    dtBusca = Nothing
                                End If
                            End If
                        End If
                        If Not dtBusca Is Nothing AndAlso dtBusca.Rows.Count > 0 Then
                            ' Several matches, for example the same number on different dates, let
                            ' the user pick one in Formbrowser. Only the first row of its
                            ' selection is used.
                            If dtBusca.Rows.Count > 1 Then
                                With New Formbrowser
                                    ._sTipo = "N"
                                    ._sTitulo = "Nfe Movimentação"
                                    ._objData = dtBusca
                                    .ShowDialog(Me)
                                    dtBusca = New DataTable
                                    dtBusca = ._dtSel
                                End With
                            End If
                            If dtBusca.Rows.Count > 0 Then
                                sNotaCancela = dtBusca.Rows(0).Item("NRO_NOTA")
                                ' Status C (already cancelled), D (returned sale) or I (voided)
                                ' blocks cancellation. Any other status, including the
                                ' placeholder's empty one, goes on to confirmation.
                                If dtBusca.Rows(0).Item("FLAG_SITUACAO") = "C" Then
                                    sMsgErro = "Nota já Cancelada !"
                                ElseIf dtBusca.Rows(0).Item("FLAG_SITUACAO") = "D" Then
                                    sMsgErro = "Venda Devolvida, não Permitido Cancelar !"
                                ElseIf dtBusca.Rows(0).Item("FLAG_SITUACAO") = "I" Then
                                    sMsgErro = "Nota Inutilizada, não Permitido Cancelar !"
                                End If
                                If sMsgErro <> String.Empty Then
                                    MessageBox.Show(Me, sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Return False
                                End If

                                ' Two Yes/No prompts, both defaulting to No. The second warns that
                                ' cash, receivables and stock are not reversed, so the user must
                                ' agree twice.
                                bCancela = (MessageBox.Show(Me, "Confirma Cancelamento da Nota " & sNotaCancela & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
                                If bCancela Then
                                    bCancela = (MessageBox.Show(Me, "Cancelamento não irá Retornar Valores de " & vbCrLf & "Caixa, Títulos ou Estoque !" & vbCrLf & "Confirma mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
                                End If
                                If bCancela Then
                                    oNotaAux.sUsuario = ProPublicas.sUser
                                    oNotaAux.sCodOperacao = _sOperacao
                                    oNotaAux.sCodMaq = _sTerminal
                                    oNotaAux.sIdePedido = String.Empty
                                    oNotaAux.sIdeNota = dtBusca.Rows(0).Item("IDE_NOTA")
                                    oNotaAux.sNroSerie = dtBusca.Rows(0).Item("NRO_SERIE")
                                    oNotaAux.sNroModelo = (If(_sNroModelo Is Nothing, "55", _sNroModelo)).Trim
                                    If oNotaAux.sNroModelo = String.Empty Then oNotaAux.sNroModelo = "55"
                                    oNotaAux.sNroNota = sNotaCancela
                                    oNotaAux.sData = dtBusca.Rows(0).Item("DTA_HRA_NOTA")
                                    oNotaAux.sNrNfe = sNotaCancela
                                    oNotaAux.sOperacao = String.Empty
                                    oNotaAux.sChave = String.Empty
                                    oNotaAux.sMsg = String.Empty

                                    ' The result of GravaNotaFiscal becomes the function's result;
                                    ' the user sees it through MensagemRetorno.
                                    AtualizaNfe = GravaNotaFiscal(Me, oNota, oNotaSai, Nothing, oNotaAux, oTransporte, TpCon, Nothing, "N", "", Nothing, "7", False, "", 0)

                                    Call MensagemRetorno(sNotaCancela, AtualizaNfe)

                                End If
                            End If
                        End If
                    Case CInt(Tipo.InutilizacaoNfe).ToString
                        ' A single number is checked first; a range gets only one confirmation
                        ' with no check of each number.
                        If TEditNroNota.Text.Trim = TEditNroNotaFinal.Text.Trim Then
                            ' VerificaNfe leaves drVerNota as Nothing when no record exists for
                            ' that number and series, and an unknown number can be voided
                            ' directly.
                            Call VerificaNfe(TEditNroNota.Text.Trim, sSerie, .Connection, drVerNota)
                            If drVerNota Is Nothing Then
                                GoTo Inutilizar
                            Else
                                If drVerNota.Item("STS_NFE").ToString.Trim = "I" Then
                                    MessageBox.Show(Me, "Nota Fiscal já Inutilizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Function
                                ElseIf drVerNota.Item("STS_NFE").ToString.Trim = "M" Then
                                    If MessageBox.Show(Me, "Nota sendo Utilizado por Outro Usuário/Terminal !" & vbCrLf & "Inutilizar mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.No Then
                                        GoTo Inutilizar
                                    Else
                                        Exit Function
                                    End If
                                ElseIf drVerNota.Item("STS_NFE").ToString.Trim = String.Empty Then
                                    GoTo Inutilizar
                                Else
                                    MessageBox.Show(Me, "Nota Fiscal " & VerStatusNfe(drVerNota.Item("STS_NFE").ToString.Trim) & ", não Pode ser Inutilizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Function
                                End If
                            End If
                        Else
                            If MessageBox.Show(Me, "Inutilizar notas da Série " & sSerie & vbCrLf & "De " & TEditNroNota.Text.Trim & " Até " & TEditNroNotaFinal.Text.Trim & vbCrLf & "Confirmar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                Exit Function
                            End If
                        End If
' Reached by falling through from a confirmed range or by the GoTo jumps above. Operation "X" with
' start and end numbers asks GravaNotaFiscal to void the whole range.
Inutilizar:
                        oNotaAux.sUsuario = ProPublicas.sUser
                        oNotaAux.sCodOperacao = "X"
                        oNotaAux.sIdePedido = String.Empty
                        oNotaAux.sNroSerie = sSerie
                        oNotaAux.sNroModelo = (If(_sNroModelo Is Nothing, "55", _sNroModelo)).Trim
                        If oNotaAux.sNroModelo = String.Empty Then oNotaAux.sNroModelo = "55"
                        oNotaAux.sNroNota = TEditNroNota.Text.Trim
                        oNotaAux.sNroNotaFinal = TEditNroNotaFinal.Text.Trim
                        oNotaAux.sNrNfe = String.Empty
                        oNotaAux.sData = String.Empty
                        oNotaAux.sOperacao = String.Empty
                        oNotaAux.sChave = String.Empty

                        ' A fresh NotaCliente is passed as the second argument, so nothing is
                        ' carried over from a previous call.
                        AtualizaNfe = GravaNotaFiscal(Me, oNota, New ClassNota.Nota.NotaCliente, Nothing, oNotaAux, oTransporte, TpCon, Nothing, "N", "", Nothing, "7", False, "", 0)

                        Call MensagemRetorno(sNotaCancela, AtualizaNfe)

                End Select

            ' Leaves with whatever the branch above set; with an unknown mode it returns the
            ' initial False.
            Exit Function
            End With
        Catch ex As System.Exception
            AtualizaNfe = False
            MessageBox.Show(Me, "AtualizaNfe: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Configures the inputs for the mode and fills the series list.
    ''' </summary>
    Private Sub FormCfe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim drTerm As DataRow
        Dim sSerie As String
        Try
            bShow = False
            Select Case _sIdeTipo
                Case CInt(Tipo.CancelamentoNfe).ToString
                    TEditNroNotaFinal.Enabled = False
                    _sOperacao = "C"
                Case CInt(Tipo.InutilizacaoNfe).ToString
                    LabelNroNota.Text = "Nota Inicial"
                    TEditDataCFe.Enabled = False
                    _sOperacao = "X"
            End Select
            ' The date defaults to the company billing date from drEmpresa.
            TEditDataCFe.Text = objDATA.DToC(CDate(drEmpresa.Item("DTA_FATURAMENTO").ToString))

            ComboBoxNroSerie.Items.Clear()
            ' Widened so the description padded to 100 characters and the tab-separated tag fit in
            ' the open list.
            ComboBoxNroSerie.DropDownWidth = ComboBoxNroSerie.DropDownWidth + 150
            For Each drTerm In dtTerminais.Rows
                ' Item format is "series padded to 3 - description padded to 100<TAB>(L)".
                ' AtualizaNfe parses this text later, so changing it breaks the series and
                ' connection lookup.
                ComboBoxNroSerie.Items.Add(drTerm("nro_serie").ToString.PadLeft(3) & " - " & drTerm("dsc_terminal").ToString.PadRight(100) & vbTab & "(L)")
                ' Preselects the row for the caller's terminal; if more than one matches, the last
                ' one wins.
                If drTerm("cod_terminal").ToString.Trim = _sTerminal.Trim Then
                    ComboBoxNroSerie.SelectedIndex = ComboBoxNroSerie.Items.Count - 1
                End If
            Next

            ' When VerBancos returns False, the office series stored per computer under
            ' "Convenio"/"SERIE" is added as an "(O)" entry. A blank setting adds nothing.
            If Not VerBancos() Then
                sSerie = String.Empty
                Configuracao(Me, "Convenio", "SERIE", sSerie, ConfiguracaoEnum.PorComputador, String.Empty, sCodLoja, TipoConexao.Escritorio, "R")
                sSerie = If(sSerie Is Nothing, "", sSerie).Trim

                If sSerie <> String.Empty Then
                    ComboBoxNroSerie.Items.Add(sSerie.PadLeft(3) & " - " & "Escritório/NFe Avulsas".PadRight(100) & vbTab & "(O)")
                End If
            End If

        Catch ex As System.Exception
            MessageBox.Show(Me, "FormCfe_Load: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a success or failure text for the mode. In inutilização mode the number argument is
    ''' ignored.
    ''' </summary>
    Private Sub MensagemRetorno(ByVal sNroNota As String, ByVal bRealizou As String)
        Try
            Dim sMsg As String = ""
            Select Case _sIdeTipo
                Case CInt(Tipo.CancelamentoNfe).ToString
                    sMsg = "Nota " & sNroNota & " " & IIf(bRealizou, "Cancelada com Sucesso !", "não Cancelada !")
                Case CInt(Tipo.InutilizacaoNfe).ToString
                    sMsg = IIf(bRealizou, "Nota(s) Inutilizada(s) com Sucesso !", "Erro ao Inutilizar Nota(s), Verifique !")
            End Select
            If sMsg <> String.Empty Then
                MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "MensagemRetorno: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Call Me.Close()
    End Sub

    ''' <summary>
    ''' Shared Enter handler for the inputs. The key is suppressed so it neither beeps nor reaches
    ''' the control.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles TEditNroNota.KeyDown, TEditDataCFe.KeyDown, ComboBoxNroSerie.KeyDown, TEditNroNotaFinal.KeyDown
        Dim acControl As Control

        Try
            If e.KeyValue = Windows.Forms.Keys.Enter Then
                e.Handled = True
                acControl = Me.ActiveControl
                e.SuppressKeyPress = True
                ' Enter on the last enabled input submits. That input is the final number in
                ' inutilização mode, where the date is disabled, and the date in cancellation
                ' mode. Elsewhere Enter moves to the next control in tab order.
                If acControl Is TEditNroNotaFinal AndAlso Not TEditDataCFe.Enabled Then
                    F12Button.Select()
                    F12Button_Click(sender, Nothing)
                ElseIf acControl Is TEditDataCFe Then
                    F12Button.Select()
                    F12Button_Click(sender, Nothing)
                Else
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End If
            End If
        Catch ex As System.Exception
            MessageBox.Show(Me, "Enter_KeyDown: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Form-level shortcuts: F9 closes and F12 runs the same validation and submit as the button,
    ''' including its disabled-button guard.
    ''' </summary>
    Private Sub FormNfe_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Windows.Forms.Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Windows.Forms.Keys.F12
                    Call F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, "FormNfe_KeyDown: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
