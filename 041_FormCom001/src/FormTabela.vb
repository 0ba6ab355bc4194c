' Edits the file-name settings and extra order fields for one store and one code, and saves them
' as configuration entries through ProPublicas.Configuracao. The caller fills sCodLoja,
' sNroPedido, sCodFab, sTipo and sDtPedido before the form loads. sTipo "A" uses the "...Env" keys
' and all fields, and "B" uses the "...Rec" keys with only the file name and two flags. Load reads
' the settings and appends the order number and compact order date to the name. The radio handlers
' add or strip those suffixes as the user toggles them. F12 strips them again so that only the
' base name is stored, copies the inputs into strInfo and closes the form.
Option Explicit On

Imports Almevik
Imports Auxiliares
Imports System.IO

Public Class FormTabela

    ''' <summary>
    ''' Holds the values gathered on save. Each field stays Nothing until the F12 handler sets it or
    ''' replaces Nothing with an empty string, or with "N" for the two flags.
    ''' </summary>
    Public Structure InfoTela
        Public sTabela As String
        Public sPagamento As String
        Public sEstadual As String
        Public sVencimento As String
        Public sRetirada As String
        Public sCodigo As String
        Public sArquivo As String
        Public sData As String
        Public sNroPed As String
    End Structure

    ''' <summary>
    ''' This is a structure held in a field, so the assignments and the With block in the F12
    ''' handler change this instance directly. It is not reset between saves, so a field whose text
    ''' box is blank keeps its earlier value.
    ''' </summary>
    Public strInfo As New InfoTela
    ''' <summary>
    ''' sCodLoja forms the section name "Loja" &amp; sCodLoja for every configuration read and
    ''' write.
    ''' </summary>
    Public sCodLoja As New String(CType(String.Empty, Char()))
    ''' <summary>
    ''' The order number is appended to or removed from the file name as plain text. Replace removes
    ''' every occurrence of it in the name, not only the suffix.
    ''' </summary>
    Public sNroPedido As New String(CType(String.Empty, Char()))
    ''' <summary>
    ''' sCodFab is the suffix of every key name, for example "ArquivoEnv" &amp; sCodFab.
    ''' </summary>
    Public sCodFab As New String(CType(String.Empty, Char()))
    ''' <summary>
    ''' Only "A" and "B" (in any case) are handled. Any other value reads and writes nothing, and
    ''' the form shows no data.
    ''' </summary>
    Public sTipo As New String(CType(String.Empty, Char()))
    ''' <summary>
    ''' Every use first removes colons and spaces. For example, "ab:cd ef" becomes "abcdef" before
    ''' it is searched for in, added to or removed from the file name.
    ''' </summary>
    Public sDtPedido As New String(CType(String.Empty, Char()))

    Private _oData As New Auxiliares.Data

#Region "Controles"

    ''' <summary>
    ''' Validates the file name, copies the trimmed inputs into strInfo, and strips the order
    ''' suffixes so the stored name is the base name. It then writes the settings for sTipo, puts
    ''' the full on-screen name back into strInfo.sArquivo and closes the form.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F12Button.Click
        Try
            ' FormTabela_KeyDown calls this handler directly on F12. Checking Enabled and
            ' disabling the button stops a second run while one is in progress.
            If F12Button.Enabled = True Then
                F12Button.Enabled = False
                ' This check is untrimmed, so a name of only spaces passes here and is then
                ' handled by the Else branch below.
                If ArquivoTextBox.Text = String.Empty Then
                    MessageBox.Show("Insira o Nome do Arquivo !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ArquivoTextBox.Select()
                    F12Button.Enabled = True
                    Exit Sub
                End If
                If Trim(CodigoTextBox.Text) <> String.Empty Then
                    strInfo.sCodigo = Trim(CodigoTextBox.Text)
                End If
                If Trim(PromocaoTextBox.Text) <> String.Empty Then
                    strInfo.sTabela = Trim(PromocaoTextBox.Text)
                End If
                If Trim(PagamentoTextBox.Text) <> String.Empty Then
                    strInfo.sPagamento = Trim(PagamentoTextBox.Text)
                End If
                If Trim(EstadualTextBox.Text) <> String.Empty Then
                    strInfo.sEstadual = Trim(EstadualTextBox.Text)
                End If
                ' The slashes are removed first so that a mask with no digits typed counts as
                ' empty. The value stored on the next line still keeps its slashes.
                If Trim(VencimentoMaskedTextBox.Text.Replace("/", "")) <> String.Empty Then
                    strInfo.sVencimento = Trim(VencimentoMaskedTextBox.Text)
                End If
                If Trim(RetiradaTextBox.Text) <> String.Empty Then
                    strInfo.sRetirada = Trim(RetiradaTextBox.Text)
                End If
                If Trim(ArquivoTextBox.Text) <> String.Empty Then
                    strInfo.sArquivo = Trim(ArquivoTextBox.Text)
                    ' The flags are "N" or "S". With "S", the suffix is removed from the stored
                    ' name because Load appends it again for the next order. For example,
                    ' "PED123abcdef.txt" with order "123" and date "ab:cd ef" loses "abcdef" here
                    ' and "123" below, which gives "PED.txt".
                    If NaoRadioButton.Checked = True Then
                        strInfo.sData = "N"
                    Else
                        strInfo.sData = "S"
                        If sDtPedido <> String.Empty Then
                            strInfo.sArquivo = Trim(strInfo.sArquivo.Replace(sDtPedido.Replace(":", "").Replace(" ", ""), ""))
                        End If
                    End If
                    If NroPedNaoRadioButton.Checked = True Then
                        strInfo.sNroPed = "N"
                    Else
                        strInfo.sNroPed = "S"
                        If sNroPedido <> String.Empty Then
                            strInfo.sArquivo = Trim(strInfo.sArquivo.Replace(sNroPedido, ""))
                        End If
                    End If
                Else
                    ' A name of only spaces sets just the date flag. sArquivo and sNroPed keep
                    ' their earlier values, or get the defaults from the With block.
                    If NaoRadioButton.Checked = True Then
                        strInfo.sData = "N"
                    Else
                        strInfo.sData = "S"
                    End If
                End If
                ' Gives each field a string before it is written. This way, fields that were never
                ' filled are saved as empty, and flags that were never set are saved as "N".
                With strInfo
                    If .sArquivo Is Nothing Then
                        .sArquivo = String.Empty
                    End If
                    If .sCodigo Is Nothing Then
                        .sCodigo = String.Empty
                    End If
                    If .sEstadual Is Nothing Then
                        .sEstadual = String.Empty
                    End If
                    If .sPagamento Is Nothing Then
                        .sPagamento = String.Empty
                    End If
                    If .sRetirada Is Nothing Then
                        .sRetirada = String.Empty
                    End If
                    If .sTabela Is Nothing Then
                        .sTabela = String.Empty
                    End If
                    If .sVencimento Is Nothing Then
                        .sVencimento = String.Empty
                    End If
                    If .sData Is Nothing Then
                        .sData = "N"
                    End If
                    If .sNroPed Is Nothing Then
                        .sNroPed = "N"
                    End If
                End With
                ' SAVE IN DATABASE BEGIN
                Select Case sTipo.ToUpper
                    ' Output mode writes eight keys in section "Loja" & sCodLoja. The code key
                    ' takes the untrimmed CodigoTextBox text, not strInfo.sCodigo. Each call
                    ' passes "W" to write.
                    Case "A" 'arquivo de saida
                        ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "ArquivoEnv" & sCodFab, strInfo.sArquivo, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                        ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "CodigoEnv" & sCodFab, CodigoTextBox.Text, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                        ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "NumeroEnv" & sCodFab, strInfo.sNroPed, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                        ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "DataEnv" & sCodFab, strInfo.sData, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                        ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "PromoEnv" & sCodFab, strInfo.sTabela, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                        ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "PAGTOEnv" & sCodFab, strInfo.sPagamento, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                        ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "ESTADUALEnv" & sCodFab, strInfo.sEstadual, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                        ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "RETIRADAEnv" & sCodFab, strInfo.sRetirada, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                    ' Input mode writes only the file name and the two flags. The other fields are
                    ' not stored for this mode.
                    Case "B" 'arquivo de entrada
                        ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "ArquivoRec" & sCodFab, strInfo.sArquivo, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                        ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "NumeroRec" & sCodFab, strInfo.sNroPed, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                        ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "DataRec" & sCodFab, strInfo.sData, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "W")
                End Select
                ' The database keeps the base name, but strInfo.sArquivo is set back to the full
                ' on-screen name, suffixes included.
                strInfo.sArquivo = ArquivoTextBox.Text.Trim()
                ' SAVE IN DATABASE END
                sair()
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            ' The form stays open and the button is enabled again. Any Configuracao writes that
            ' finished before the error are not undone.
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Handles both date radio buttons. A toggle raises CheckedChanged for the button being cleared
    ''' and for the one being checked, so this runs twice. The IndexOf checks make the second run
    ''' change nothing.
    ''' </summary>
    Private Sub NaoRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
     Handles NaoRadioButton.CheckedChanged, SimRadioButton.CheckedChanged
        Dim sFileName As New String(CType(String.Empty, Char()))
        Try
            ' With no order date nothing is changed, whichever button is checked.
            If sDtPedido <> String.Empty Then
                If NaoRadioButton.Checked = True Then
                    If ArquivoTextBox.Text.IndexOf(sDtPedido.Replace(":", "").Replace(" ", "")) >= 0 Then
                        ArquivoTextBox.Text = ArquivoTextBox.Text.Replace(sDtPedido.Replace(":", "").Replace(" ", ""), "")
                    End If
                Else
                    If ArquivoTextBox.Text.IndexOf(sDtPedido.Replace(":", "").Replace(" ", "")) < 0 Then
                        sFileName = ArquivoTextBox.Text
                        ' Only the file name part is kept, and any folder in the text is dropped.
                        ' "C:\x\PED.txt" with date "abcdef" becomes "PEDabcdef.txt". With no
                        ' extension, ".txt" is added.
                        sFileName = Path.GetFileNameWithoutExtension(sFileName)
                        sFileName &= sDtPedido.Replace(":", "").Replace(" ", "")
                        If Path.GetExtension(ArquivoTextBox.Text) <> String.Empty Then
                            sFileName &= Path.GetExtension(ArquivoTextBox.Text)
                        Else
                            sFileName &= ".txt"
                        End If
                        ArquivoTextBox.Text = sFileName
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro NaoRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both order-number radio buttons. The name is built as base, then number, then date.
    ''' So whenever the date is shown, it is removed before the number changes and appended again
    ''' afterwards to keep that order.
    ''' </summary>
    Private Sub NroPedNaoRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles NroPedNaoRadioButton.CheckedChanged, NroPedSimRadioButton.CheckedChanged
        Dim sFileName As New String(CType(String.Empty, Char()))
        Try
            If sNroPedido <> String.Empty Then
                If NroPedNaoRadioButton.Checked = True Then
                    ' This only acts if the number is in the name. Replace removes every
                    ' occurrence of it, including matching text inside the base name.
                    If ArquivoTextBox.Text.IndexOf(sNroPedido) >= 0 Then
                        If SimRadioButton.Checked = True Then
                            ' The date is checked before it is used. If sDtPedido is empty, the
                            ' IndexOf on the next line's pattern would search for an empty string,
                            ' which always matches.
                            If sDtPedido <> String.Empty AndAlso ArquivoTextBox.Text.IndexOf(sDtPedido.Replace(":", "").Replace(" ", "")) >= 0 Then
                                ArquivoTextBox.Text = ArquivoTextBox.Text.Replace(sDtPedido.Replace(":", "").Replace(" ", ""), "")
                            End If
                            ArquivoTextBox.Text = ArquivoTextBox.Text.Replace(sNroPedido, "")
                            ' For example, "PED123abcdef.txt" becomes "PED123.txt" and then
                            ' "PED.txt", and the date is appended again to give "PEDabcdef.txt".
                            ' When sDtPedido is empty, IndexOf of an empty string returns 0, so
                            ' nothing is appended.
                            If ArquivoTextBox.Text.IndexOf(sDtPedido.Replace(":", "").Replace(" ", "")) < 0 Then
                                sFileName = ArquivoTextBox.Text
                                sFileName = Path.GetFileNameWithoutExtension(sFileName)
                                sFileName &= sDtPedido.Replace(":", "").Replace(" ", "")
                                If Path.GetExtension(ArquivoTextBox.Text) <> String.Empty Then
                                    sFileName &= Path.GetExtension(ArquivoTextBox.Text)
                                Else
                                    sFileName &= ".txt"
                                End If
                                ArquivoTextBox.Text = sFileName
                            End If
                        Else
                            ArquivoTextBox.Text = ArquivoTextBox.Text.Replace(sNroPedido, "")
                        End If
                    End If
                Else
                    ' If the date is shown, it is stripped, then the number is appended, then the
                    ' date. "PEDabcdef.txt" becomes "PED.txt", then "PED123.txt", then
                    ' "PED123abcdef.txt".
                    If SimRadioButton.Checked = True Then
                        If sDtPedido <> String.Empty AndAlso ArquivoTextBox.Text.IndexOf(sDtPedido.Replace(":", "").Replace(" ", "")) >= 0 Then
                            ArquivoTextBox.Text = ArquivoTextBox.Text.Replace(sDtPedido.Replace(":", "").Replace(" ", ""), "")
                        End If
                        If ArquivoTextBox.Text.IndexOf(sNroPedido) < 0 Then
                            sFileName = ArquivoTextBox.Text
                            sFileName = Path.GetFileNameWithoutExtension(sFileName)
                            sFileName &= sNroPedido
                            If Path.GetExtension(ArquivoTextBox.Text) <> String.Empty Then
                                sFileName &= Path.GetExtension(ArquivoTextBox.Text)
                            Else
                                sFileName &= ".txt"
                            End If
                            ArquivoTextBox.Text = sFileName
                        End If
                        ' When sDtPedido is empty, IndexOf returns 0 and this step is skipped, so
                        ' the name ends with just the number.
                        If ArquivoTextBox.Text.IndexOf(sDtPedido.Replace(":", "").Replace(" ", "")) < 0 Then
                            sFileName = ArquivoTextBox.Text
                            sFileName = Path.GetFileNameWithoutExtension(sFileName)
                            sFileName &= sDtPedido.Replace(":", "").Replace(" ", "")
                            If Path.GetExtension(ArquivoTextBox.Text) <> String.Empty Then
                                sFileName &= Path.GetExtension(ArquivoTextBox.Text)
                            Else
                                sFileName &= ".txt"
                            End If
                            ArquivoTextBox.Text = sFileName
                        End If
                    Else
                        ' If the date is not shown, only the number is appended, and ".txt" is
                        ' added when the name has no extension.
                        If ArquivoTextBox.Text.IndexOf(sNroPedido) < 0 Then
                            sFileName = ArquivoTextBox.Text
                            sFileName = Path.GetFileNameWithoutExtension(sFileName)
                            sFileName &= sNroPedido
                            If Path.GetExtension(ArquivoTextBox.Text) <> String.Empty Then
                                sFileName &= Path.GetExtension(ArquivoTextBox.Text)
                            Else
                                sFileName &= ".txt"
                            End If
                            ArquivoTextBox.Text = sFileName
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro NaoRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Tela"

    ''' <summary>
    ''' Reads the saved settings for sTipo and sets the radio buttons from the flags and order data.
    ''' It builds the displayed name as base, plus number, plus compact date, and then fills the
    ''' controls. Each "R" call receives the local that is later copied into a control.
    ''' </summary>
    Private Sub FormTabela_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim sArquivo As New String(CType(String.Empty, Char()))
        Dim sCodigo As New String(CType(String.Empty, Char()))
        Dim strTmp As New String(CType(String.Empty, Char()))
        Dim sNroPedTmp As New String(CType(String.Empty, Char()))
        Dim sDtPedTmp As New String(CType(String.Empty, Char()))
        Dim sPromoTmp As New String(CType(String.Empty, Char()))
        Dim sPAGTOTmp As New String(CType(String.Empty, Char()))
        Dim sESTADUALTmp As New String(CType(String.Empty, Char()))
        Dim sRETTmp As New String(CType(String.Empty, Char()))
        Try
            Select Case sTipo.ToUpper
                Case "A" 'arquivo de saida
                    Text = "Dados De Pedido De Saída"
                    ArquivoLabel.Text = "Arquivo Saída"
                    sArquivo = String.Empty
                    sCodigo = String.Empty
                    sDtPedTmp = String.Empty
                    sNroPedTmp = String.Empty
                    ' READ FROM DATABASE BEGIN
                    ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "ArquivoEnv" & sCodFab, sArquivo, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "CodigoEnv" & sCodFab, sCodigo, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "DataEnv" & sCodFab, sDtPedTmp, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    ' A missing flag is treated as "N", so nothing is appended.
                    If sDtPedTmp = String.Empty Then
                        sDtPedTmp = "N"
                    End If
                    ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "NumeroEnv" & sCodFab, sNroPedTmp, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    If sNroPedTmp = String.Empty Then
                        sNroPedTmp = "N"
                    End If
                    ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "PromoEnv" & sCodFab, sPromoTmp, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "PAGTOEnv" & sCodFab, sPAGTOTmp, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "ESTADUALEnv" & sCodFab, sESTADUALTmp, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "RETIRADAEnv" & sCodFab, sRETTmp, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    ' READ FROM DATABASE END
                    ' NRO PEDIDO
                    If sNroPedTmp.ToUpper = "S" AndAlso sNroPedido <> String.Empty Then
                        ' Setting Checked here raises the radio handlers, which edit
                        ' ArquivoTextBox. Those edits are overwritten when ArquivoTextBox.Text is
                        ' assigned below.
                        NroPedSimRadioButton.Checked = True
                        sArquivo = _
                         Path.GetFileNameWithoutExtension(sArquivo) & _
                         sNroPedido & _
                         Path.GetExtension(sArquivo)
                    Else
                        NroPedNaoRadioButton.Checked = True
                    End If
                    ' DATA
                    If sDtPedTmp.ToUpper = "S" AndAlso sDtPedido <> String.Empty Then
                        SimRadioButton.Checked = True
                        ' The date is appended after the number. With base "PED.txt", number "123"
                        ' and date "ab:cd ef", the name becomes "PED123abcdef.txt", which is the
                        ' order the radio handlers expect.
                        sArquivo = _
                     Path.GetFileNameWithoutExtension(sArquivo) & _
                         sDtPedido.Replace(":", "").Replace(" ", "") & _
                         Path.GetExtension(sArquivo)
                    Else
                        NaoRadioButton.Checked = True
                    End If
                    LojaLabel.Text = sCodLoja
                    PedidoLabel.Text = sNroPedido
                    ArquivoTextBox.Text = sArquivo
                    CodigoTextBox.Text = sCodigo
                    PromocaoTextBox.Text = sPromoTmp
                    PagamentoTextBox.Text = sPAGTOTmp
                    EstadualTextBox.Text = sESTADUALTmp
                    RetiradaTextBox.Text = sRETTmp
                    ArquivoTextBox.Select()
                    ' Output mode enables all extra fields. VencimentoMaskedTextBox is not filled
                    ' from the settings.
                    HabCampos(True)
                ' Input mode reads only the file name and the two flags. The extra fields stay
                ' disabled.
                Case "B" 'arquivo de entrada
                    Text = "Dados De Pedido De Entrada"
                    ArquivoLabel.Text = "Arquivo Entrada"
                    sArquivo = String.Empty
                    sCodigo = String.Empty
                    ' READ FROM DATABASE BEGIN
                    ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "ArquivoRec" & sCodFab, sArquivo, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "DataRec" & sCodFab, sDtPedTmp, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    If sDtPedTmp = String.Empty Then
                        sDtPedTmp = "N"
                    End If
                    ProPublicas.Configuracao(Me, "Loja" & sCodLoja, "NumeroRec" & sCodFab, sNroPedTmp, ProPublicas.ConfiguracaoEnum.tpString, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    If sNroPedTmp = String.Empty Then
                        sNroPedTmp = "N"
                    End If
                    ' READ FROM DATABASE END
                    ' NRO PEDIDO
                    If sNroPedTmp.ToUpper = "S" AndAlso sNroPedido <> String.Empty Then
                        NroPedSimRadioButton.Checked = True
                        sArquivo = _
                         Path.GetFileNameWithoutExtension(sArquivo) & _
                         sNroPedido & _
                         Path.GetExtension(sArquivo)
                    Else
                        NroPedNaoRadioButton.Checked = True
                    End If
                    ' DATA
                    If sDtPedTmp.ToUpper = "S" AndAlso sDtPedido <> String.Empty Then
                        SimRadioButton.Checked = True
                        sArquivo = _
                     Path.GetFileNameWithoutExtension(sArquivo) & _
                         sDtPedido.Replace(":", "").Replace(" ", "") & _
                         Path.GetExtension(sArquivo)
                    Else
                        NaoRadioButton.Checked = True
                    End If
                    LojaLabel.Text = sCodLoja
                    PedidoLabel.Text = sNroPedido
                    ArquivoTextBox.Text = sArquivo
                    ArquivoTextBox.Select()
                    HabCampos(False)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormTabela_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormTabela_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            ' Called once the form is shown, when its window handle exists.
            Publicas.objAUX.WinTop000(Handle)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormTabela_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Switches only the extra fields. ArquivoTextBox and the radio buttons stay enabled in both
    ''' modes.
    ''' </summary>
    Private Sub HabCampos(ByVal bHab As Boolean)
        CodigoTextBox.Enabled = bHab
        PromocaoTextBox.Enabled = bHab
        PagamentoTextBox.Enabled = bHab
        EstadualTextBox.Enabled = bHab
        VencimentoMaskedTextBox.Enabled = bHab
        RetiradaTextBox.Enabled = bHab
    End Sub

    Private Sub sair()
        Me.Close()
    End Sub

    ''' <summary>
    ''' F12 runs the same handler as the button, including its Enabled check.
    ''' </summary>
    Private Sub FormTabela_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormTabela_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus in a loop: file, code, promotion, payment, state, due date, pickup, and
    ''' back to file. sender.name is resolved at run time, so a control's name must match a Case
    ''' label to take part.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) _
        Handles PromocaoTextBox.KeyDown, VencimentoMaskedTextBox.KeyDown, _
                EstadualTextBox.KeyDown, PagamentoTextBox.KeyDown, _
                RetiradaTextBox.KeyDown, ArquivoTextBox.KeyDown, CodigoTextBox.KeyDown, _
                NroPedNaoRadioButton.KeyDown, NroPedSimRadioButton.KeyDown, _
                NaoRadioButton.KeyDown, SimRadioButton.KeyDown
        Try
            If e.KeyValue = CType(Keys.Enter, Integer) Then
                Select Case sender.name
                    Case "ArquivoTextBox"
                        ' In input mode the code box is disabled, so Enter on the file name goes
                        ' straight to the save button.
                        If CodigoTextBox.Enabled Then
                            CodigoTextBox.Select()
                        Else
                            F12Button.Select()
                        End If
                    Case "CodigoTextBox"
                        PromocaoTextBox.Select()
                    ' Enter on these radio buttons does nothing. SimRadioButton is not listed and
                    ' so also matches no case.
                    Case "NaoRadioButton", "NroPedNaoRadioButton", "NroPedSimRadioButton"
                    Case "PromocaoTextBox"
                        PagamentoTextBox.Select()
                    Case "PagamentoTextBox"
                        EstadualTextBox.Select()
                    Case "EstadualTextBox"
                        VencimentoMaskedTextBox.Select()
                    Case "VencimentoMaskedTextBox"
                        RetiradaTextBox.Select()
                    Case "RetiradaTextBox"
                        ArquivoTextBox.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
