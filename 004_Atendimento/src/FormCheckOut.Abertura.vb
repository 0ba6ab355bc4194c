' Code for the checkout form's opening and closing: when it loads, it reads station, store and
' company settings into form fields and marks the register as in use, and when it closes, it
' returns the register or the quote to a free state. Load runs first and fills the flags that
' later checkout handlers read. Shown then runs one time to add the barcode, stock and display
' settings, and to label the title bar for fiscal or manual mode. Resize keeps the grid and totals
' laid out. FormClosing undoes the status change made at load.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Math
Imports Almevik.ClassEstrutura
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.Permissao
Imports Conexao.ADOSeven
Imports Almevik
Imports Auxiliares.Auxiliar
Imports System.Drawing
Imports Conexao.GenericCommand
Imports GeraPaf
Imports FuncoesClass
Imports Microsoft.Reporting.WinForms
Imports Atendimento.Quitacao
Imports TorneRia

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Enable Warning BC42105 ' A função não retorna um valor em todos os caminhos do código
#Enable Warning BC42105 ' A função não retorna um valor em todos os caminhos do código


#Disable Warning BC40056
#Enable Warning BC40056


    ''' <summary>
    ''' Inserts a space before every fourth character after the first, so "12345678" becomes "1234
    ''' 5678" and a 9-character input ends with its last character alone after a space.
    ''' </summary>
    Private Function FormataChaveAcesso(ByVal sString As String) As String
        Dim sRetorno As String = ""
        For i As Integer = 0 To sString.Count() - 1
            If i <> 0 AndAlso i Mod 4 = 0 Then
                sRetorno &= " "
            End If
            sRetorno &= sString.Substring(i, 1)
        Next
        Return sRetorno
    End Function

    ''' <summary>
    ''' A close not started by the form itself runs the F9 handler, which may set _bCancelClose to
    ''' keep the form open. So that flag is reset first and then copied into e.Cancel.
    ''' </summary>
    Private Sub FormCheckOut_FormClosing(ByVal sender As Object,
    ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            _bCancelClose = False

            If Not _bFecha Then
                F9Button_Click(sender, New EventArgs)
                e.Cancel = _bCancelClose
                ' This runs only when the close goes ahead, so the register stays in use while the
                ' form stays open.
                If Not e.Cancel Then AlteraStsCaixa("A", _drCaixa, _oComandoLocal)
            Else
                ' Load switches status "A" to "U". When the form closes itself, a register in
                ' either state goes back to "A". With no register, or one in another state, the
                ' quote is released through VoltaStsOrcamento instead.
                If _drCaixa IsNot Nothing AndAlso (_drCaixa("STS_CAIXA") = "A" OrElse _drCaixa("STS_CAIXA") = "U") Then
                    AlteraStsCaixa("A", _drCaixa, _oComandoLocal)
                Else
                    VoltaStsOrcamento(_strOrcamento, True, _sComanda)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCheckOut_FormClosing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each setting variable is given a preset just before its Configuracao call. The code treats
    ''' that preset as the value in force when no setting is found, and the later checks fall back
    ''' to fixed values when the result is not usable.
    ''' </summary>
    Private Sub FormCheckOut_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sSangria As New String(String.Empty)
        Dim sQtdConfig As New String(String.Empty)
        Dim sValorConfig As New String(String.Empty)
        Dim sConfig As New String(String.Empty)
        Dim sForcaCpf As New String(String.Empty)
        Dim sIdMaquina As New String(String.Empty)
        Dim sTeste As New String(String.Empty)
        Dim sDebug As New String(String.Empty)
        Dim sMaquina As New String(String.Empty)
        Dim sSsl As New String(String.Empty)
        Dim sPbmReceita As New String(String.Empty)
        Dim sSeVazio As New String(String.Empty)
        Dim sObserva As New String(String.Empty)
        Dim sTecnica As New String(String.Empty)

        _bPopKeyAll = True 'inicializo o fechamento de todas as telas com ESC...

        Try
            _bGaveta = False

            _sDemoLabelFiscal = ""

            ' The form can't work without the local database, so a failed or closed connection
            ' marks the form for a self-close (_bFecha), which skips the F9 step in FormClosing.
            If Not ConectarLocal(_oComandoLocal) OrElse _oComandoLocal.Connection.state = ConnectionState.Closed Then
                MessageBox.Show(Me, "Conexão com a Base Local Fechada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bFecha = True
                sair()
            End If

            ' Manual mode is accepted only on a terminal whose fiscal printer code is "M".
            If _bManual AndAlso _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper <> "M" Then
                MessageBox.Show(Me, "Terminal Diferente de Homologação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bFecha = True
                sair()
            End If

            _bMesmoBco = ProPublicas.VerBancos

            'todo o codigo abaixo é padrao no load det/sub/chec...
            If drEmpresa IsNot Nothing AndAlso ProPublicas._bPaf AndAlso Not GeraPaf.Permite.Funcao("CHECKOUT", "F3") Then
                F3Button.Visible = False
            End If

            ' The machine record pairs the register user's code with the computer name and with
            ' this window's handle as an integer. If it cannot be saved, loading stops here, but
            ' the Finally block still runs.
            sTeste = Trim(_drCaixa("COD_USUARIO_SISTEMA") & My.Computer.Name)
            sMaquina = CStr(CInt(Me.Handle))

            _oComandoLocal.CommandText = ComandoClass.UpdateMaq(ProPublicas.sCodLoja, _drCaixa("COD_USUARIO_SISTEMA"), sTeste, sMaquina)

            If Not _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True) Then
                MessageBox.Show(Me, "Não foi Possível Gravar Informação da Máquina !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            'Atualiza Status Para Uso do Caixa
            If _drCaixa("STS_CAIXA") = "A" Then AlteraStsCaixa("U", _drCaixa, _oComandoLocal)


            ' Values are truncated unless the company's rounding flag is "S".
            _bTrunca = Trim(drEmpresa("FLG_ARREDONDAMENTO").ToString.ToUpper) <> "S"

            LimpaTela1(True, False)


            ' If InformacoesCaixa fails, the rest of the setup, including the sale start, is
            ' skipped.
            If Not InformacoesCaixa() Then Exit Sub

            ' Branch "M" shows the substance button and shows PBM only when the terminal is not
            ' manual (printer code "M"). Every other branch shows the detail button, disables F10
            ' and hides PBM.
            If drEmpresa("COD_RAMO").ToString.ToUpper = "M" Then
                SubsDetalheButton.Text = "&Substância"
                SubsDetalheButton.Image = My.Resources.tubo1
                If _drCaixa IsNot Nothing AndAlso _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "M" Then
                    PbmButton.Visible = False
                    PbmLabel.Visible = False
                Else
                    PbmButton.Visible = True
                    PbmLabel.Visible = True
                End If
            Else
                SubsDetalheButton.Text = "&Detalhe"
                SubsDetalheButton.Image = My.Resources.det1
                F10Button.Enabled = False
                PbmButton.Visible = False
            End If

            objLogERR.Terminal = _drCaixa("cod_terminal").ToString
            objLogERR.Caixa = _drCaixa("cod_usuario_sistema").ToString


            F7Button.Enabled = _drCaixa("FLG_ALTERA_VENDEDOR").ToString = "S"


            sSeVazio = "N"
            ProPublicas.Configuracao(Nothing, "TELAS AUXILIARES", "EXECUTAR NO CHECKOUT", sSeVazio, ProPublicas.ConfiguracaoEnum.Estacao, _sTerminal, sCodLoja)
            ' Only the exact value "CCARTAO" (any letter case) turns on card handling for quotes.
            ' Any other value leaves the flag as it was.
            If sSeVazio.ToUpper = "CCARTAO" Then _bCartaoOrcamento = True

            'Está dentro do Check para Poder usar o _sTerminal
            sSeVazio = "N"
            ProPublicas.Configuracao(Nothing, "TELAS AUXILIARES", "ENTREGA", sSeVazio, ProPublicas.ConfiguracaoEnum.Estacao, _sTerminal, sCodLoja)
            _bTelaEntrega = sSeVazio.ToUpper = "S"

            _sAlteraValorInf = "N"
            ProPublicas.Configuracao(Nothing, "VALOR", "ALTERACAO DE VALOR", _sAlteraValorInf)
            ' The Nothing check keeps the Trim and ToUpper calls below from failing. Both "S" and
            ' "A" allow value changes.
            If _sAlteraValorInf Is Nothing Then _sAlteraValorInf = "N"
            _sAlteraValorInf = _sAlteraValorInf.ToString.Trim.ToUpper
            _bAlteracaoValor = (_sAlteraValorInf = "S") OrElse (_sAlteraValorInf = "A")

            'Configurações do Checkout
            sConfig = "100;1000;100000;1;"
            ' The preset holds four fields, but only the first two are read here. Field 1 gives
            ' the quantity limit and field 2 the value limit. A non-numeric field falls back to
            ' the preset's own 100 or 1000, so "50;abc;..." gives 50 and 1000.
            ProPublicas.Configuracao(Nothing, "CHECK-OUT", "QTDE VALOR TOTAL PESO", sConfig, ProPublicas.ConfiguracaoEnum.Estacao, _sTerminal, sCodLoja)
            sQtdConfig = objSTR.RetString(sConfig, ";".ToCharArray()(0), 1)
            If Not IsNumeric(sQtdConfig) Then sQtdConfig = "100"
            _dQtdConfig = CDec(sQtdConfig)
            sValorConfig = objSTR.RetString(sConfig, ";".ToCharArray()(0), 2)
            If Not IsNumeric(sValorConfig) Then sValorConfig = "1000"
            _dValorConfig = CDec(sValorConfig)

            sPbmReceita = "S"
            ProPublicas.Configuracao(Nothing, "CHECK-OUT", "PBM COM RECEITA", sPbmReceita, ProPublicas.ConfiguracaoEnum.Estacao, _sTerminal, sCodLoja)
            _bPbmReceita = sPbmReceita.ToUpper = "S"

            _sInfProd = "N"
            ProPublicas.Configuracao(Nothing, "F3", "INFORMA PRODUTO", _sInfProd, ProPublicas.ConfiguracaoEnum.Estacao, _sTerminal, sCodLoja)

            sSeVazio = "N"
            ProPublicas.Configuracao(Nothing, "NOTA FISCAL", "Pedido Dadosadicionais", sSeVazio)
            _bPedAdic = sSeVazio.ToUpper = "S"

            sObserva = "N"
            ProPublicas.Configuracao(Nothing, "NOTA FISCAL", "Observacao Dadosadicionais", sObserva)
            _bObsAdic = sObserva.ToUpper = "S"

            Dim s As String = ""

            ProPublicas.Configuracao(Nothing, "DESCONTO", "Limitador de Desconto Sobre Custo", s)
            _bDescCusto = (s.ToUpper = "S")

            s = ""
            ProPublicas.Configuracao(Nothing, "DESCONTO", "Margem Sobre Custo", s)

            ' The margin is used only when it is a whole number. Anything else, including an empty
            ' value, gives 0.
            If objAUX.TestNumeroInt(s) Then
                _dDescMargem = CInt(s)
            Else
                _dDescMargem = 0
            End If

            ProPublicas.Configuracao(Nothing, "DESCONTO", "Exeto para Linhas", _sDescLinha)

            ProPublicas.Configuracao(Nothing, "NOTA FISCAL", "Dados Especiais", _sDespecial)

            'Carrego os dados da fidelidade na Estrutura....
            ProPublicas.Configuracao(Nothing, "Fidelidade", "Tipo", _sFidel, ProPublicas.ConfiguracaoEnum.Empresa, , ProPublicas.sCodLoja)
            _strFidel.sTipo = _sFidel

            ' The fidelity folder starts as the current directory. If the setting comes back
            ' empty, it becomes the BRPOUPA subfolder there instead.
            _sPathFidel = CurDir()
            ProPublicas.Configuracao(Nothing, "Fidelidade", "Pasta", _sPathFidel, , , ProPublicas.sCodLoja)

            If _sPathFidel = String.Empty Then
                _sPathFidel = CurDir() & "\BRPOUPA\"
            End If

            objAUX.AjeitaPath(_sPathFidel, "\")
            _strFidel.sPasta = _sPathFidel

            ProPublicas.Configuracao(Nothing, "Fidelidade", "CODIGO", _sCodFidel, , , ProPublicas.sCodLoja)
            _strFidel.sCodigo = _sCodFidel

            _strFidel.sUrl = "127.0.0.1:8000"
            ProPublicas.Configuracao(Nothing, "Fidelidade", "URL", _strFidel.sUrl, , , ProPublicas.sCodLoja)

            _strFidel.sCupom = "N"
            ProPublicas.Configuracao(Nothing, "Fidelidade", "CUPOM", _strFidel.sCupom, , , ProPublicas.sCodLoja)
            _strFidel.sCupom = _strFidel.sCupom.ToUpper

            ProPublicas.Configuracao(Nothing, "Fidelidade", "BANDEIRA", _strFidel.sBandeira, , , ProPublicas.sCodLoja)

            ProPublicas.Configuracao(Nothing, "GERAL", "FORCA CPF", sForcaCpf, ProPublicas.ConfiguracaoEnum.Estacao, , ProPublicas.sCodLoja)
            'FINALIZADOR
            ProPublicas.Configuracao(Nothing, "GERAL", "MENSAGEM DE ECONOMIA NO CUPOM", _sMsgEconomiaCupom, , , ProPublicas.sCodLoja)

            _sProdutoPertenceOrcamento = "S"
            ProPublicas.Configuracao(Nothing, "CHECK-OUT", "MENSAGEM PRODUTO PERTENCE AO ORCAMENTO", _sProdutoPertenceOrcamento, , , ProPublicas.sCodLoja)

            _sEnderecoDependente = "N"
            ProPublicas.Configuracao(Nothing, "Ticket", "Endereco Dependente", _sEnderecoDependente)

            _sDadosdoDependente = "N"
            ProPublicas.Configuracao(Nothing, "Nota Fiscal", "Dados do Dependente", _sDadosdoDependente)

            ' The cash-withdrawal limit ends as 0 when it is empty, not numeric, or cannot be
            ' turned into a Decimal; the inner Try catches the overflow and format cases that
            ' TestNumero lets through.
            _sSangria = 0
            ProPublicas.Configuracao(Nothing, "SANGRIA", "VALOR MAXIMO", _sSangria, ProPublicas.ConfiguracaoEnum.Estacao, _sTerminal, sCodLoja, , "R")
            If Not objAUX.TestNumero(_sSangria) OrElse _sSangria = String.Empty Then _sSangria = 0
            Try
                Convert.ToDecimal(_sSangria)
            Catch ex As Exception
                _sSangria = 0
            End Try

            ' An empty or non-numeric forced-CPF setting gives 0.
            If sForcaCpf <> String.Empty AndAlso objAUX.TestNumero(sForcaCpf) Then
                _dForcaCpf = CDec(sForcaCpf)
            Else
                _dForcaCpf = 0
            End If

            ' _strFidel.sCodigo was copied above, so this default of "1" reaches only _sCodFidel.
            If _sCodFidel = String.Empty Then
                _sCodFidel = "1"
            End If

            ProPublicas.Configuracao(Me, "Email", "SSL", _sSsl, ProPublicas.ConfiguracaoEnum.Estacao, , , , "R")

            VerificaPaf(True)

            Vias()

            VerificaPbm(False)

            ' The two permission results for the register's user decide whether F4 and F8 are
            ' available in the rest of the checkout.
            _bHabF4 = Conexao.Permissao.Autoriza_Modulo_Funcao(357, _drCaixa("COD_USUARIO_SISTEMA").ToString, ProPublicas.sCodLoja, _oComandoLocal.Connection, False, , False)
            _bHabF8 = Conexao.Permissao.Autoriza_Modulo_Funcao(358, _drCaixa("COD_USUARIO_SISTEMA").ToString, ProPublicas.sCodLoja, _oComandoLocal.Connection, False, , False)

            ' Screen setup runs only after the sale starts, and only if IniciaOrcamento succeeds.
            If Not IniciaOrcamento() Then Exit Sub
            IniciaTelaCheck(True, True)

            ' Focus goes first to the sale number. When the seller field is active instead, the
            ' substance/detail and missing-item buttons stay off until a seller is set. Otherwise
            ' the product field gets focus.
            If NroVendaTextBox.Enabled Then
                NroVendaTextBox.Select()
            ElseIf VendedorTextBox.Enabled Then
                SubsDetalheButton.Enabled = False
                FaltaButton.Enabled = False
            Else
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
            End If

            sDebug = "N"
            ' Debug mode is read from online.ini in the current directory in "RW" mode, with "N"
            ' as the preset.
            objINI.VarIni("CheckOut", "Debug", sDebug, CurDir() & "\online.ini", "RW")
            _bDebug = sDebug.ToUpper = "S"


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCheckOut_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This runs even after an error or early exit, so the grid-row handler refreshes the
            ' screen for the current rows and the ESC close-all flag set at the start is cleared.
            ProdutoDataGridView_RowsAdded(sender, Nothing)
            _bPopKeyAll = False
        End Try

    End Sub

    Private Sub FormCheckOut_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Try

            ' A grid with no columns is not yet built, so sizing and totals are skipped.
            If ProdutoDataGridView.ColumnCount > 0 Then
                If ProdutoDataGridView.Rows.Count > 0 Then
                    For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        If ProdutoDataGridView.Rows(i).Cells(7).Value = "C" Then
                            Exit For
                        End If

                    Next
                End If

                SizeGrid(ProdutoDataGridView, True)

                LabelTotais()

            End If

            ' Heights above 700 show the logo and hide Label11, and heights below 700 do the
            ' reverse. At exactly 700 nothing changes, and each branch acts only when the
            ' visibility would actually flip.
            If Me.Size.Height > "700" AndAlso Not LogoPictureBox.Visible Then
                LogoPictureBox.Visible = True
                Label11.Visible = False
            ElseIf Me.Size.Height < "700" AndAlso LogoPictureBox.Visible Then
                LogoPictureBox.Visible = False
                Label11.Visible = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCheckOut_Resize", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormCheckOut_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' bShow stops the setup below from running again if Shown is raised more than once.
        If bShow Then Exit Sub
        bShow = True

        _bPopKeyAll = True 'inicializo o fechamento de todas as telas com ESC...

        Try
            Dim sDados As New String(String.Empty)
            Dim sValor As New String(String.Empty)

            If Not ConectarLocal(_oComandoLocal) Then
                MessageBox.Show(Me, "Conexão com a Base Local Fechada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bFecha = True
                sair()
            End If

            ProPublicas.Configuracao(Me, "CODIGO DE BARRA", "TIPO DE BARRA", _sBarra, ProPublicas.ConfiguracaoEnum.Estacao, _sTerminal, sCodLoja, , "R")

            sDados = "N"
            ProPublicas.Configuracao(Me, "GERAL", "VENDA SEM ESTOQUE", sDados, ProPublicas.ConfiguracaoEnum.Estacao, _sTerminal, sCodLoja, , "R")
            ' Any value other than "N" allows selling without stock, and "P" also sets the
            ' separate _bSemEstPsi mode.
            _bSemEstoque = Not (sDados.ToUpper = "N")
            _bSemEstPsi = (sDados.ToUpper = "P")

            ' The title-bar suffix tells the operator whether the fiscal menu shortcut applies or
            ' the terminal is manual. With a fiscal printer, a sale left open is checked right
            ' away.
            If ProPublicas._bPaf Then
                Text += " (ALT + F - MENU FISCAL)"
                If _bEcf Then VerificaVenda() 'verifica estado de venda ao abrir o formulário
            ElseIf _bManual Then
                Text += " (MANUAL)"
            End If

            sValor = "N"
            ProPublicas.Configuracao(Me, "GERAL", "Descricao Tecnica", sValor)
            ' The technical description is used only when the setting is "S".
            _bTecnica = (sValor.ToUpper = "S")

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCheckOut_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            _bPopKeyAll = False
        End Try

    End Sub

End Class
