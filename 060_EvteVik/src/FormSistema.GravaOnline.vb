' Gathers changed configuration settings from the system form and returns them as one block of
' text per settings group. Each of the three functions walks a fixed list of section/key pairs and
' passes each pair, with its trimmed text box value, to Alterou. For every pair where Alterou
' returns True, it appends one line made by LandeZaOn.GravaConfig, adding the store code from
' ProPublicas.sCodLoja and the user from ProPublicas.sUser. GravaOnline and GravaOBDALIN pass an
' empty terminal, while GravaCheckout passes a terminal code parsed from TerminalComboBox and held
' in the shared field _sTerminal only while it runs.
Imports System.Text
Imports Almevik
Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form

#Region "Rotinas"

    ''' <summary>
    ''' Builds the lines for the store-wide online settings, all with the constant 5 and an empty
    ''' terminal, so they are not tied to any checkout. Returns an empty string when Alterou reports
    ''' no change for any pair.
    ''' </summary>
    Private Function GravaOnline() As String

        ' Each AppendLine adds a line terminator, so the result holds one GravaConfig line per
        ' changed setting, in the order the checks appear below.
        Dim sSql As New StringBuilder
        Dim sAux As String = New String(CType(String.Empty, Char()))

        Try

            ' Alterou and GravaConfig get the same section, key, constant, terminal and trimmed
            ' value, so the value tested is the value written. Surrounding spaces are never
            ' stored, for example "  100 " is saved as "100".
            If Alterou("CLIENTE", "CODIGO INICIAL", 5, String.Empty, CodIniCliTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CLIENTE", "CODIGO INICIAL", 5, String.Empty, CodIniCliTextBox.Text.Trim, ProPublicas.sUser))
            If Alterou("CLIENTE", "GRUPO DE ALTERACAO", 5, String.Empty, GrupoAltTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CLIENTE", "GRUPO DE ALTERACAO", 5, String.Empty, GrupoAltTextBox.Text.Trim, ProPublicas.sUser))
            If Alterou("CLIENTE", "GRUPO DE CADASTRO", 5, String.Empty, GrupoCadTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CLIENTE", "GRUPO DE CADASTRO", 5, String.Empty, GrupoCadTextBox.Text.Trim, ProPublicas.sUser))

            If Alterou("Compra", "QtdMes", 5, String.Empty, OnlineQtdMesTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compra", "QtdMes", 5, String.Empty, OnlineQtdMesTextBox.Text.Trim, ProPublicas.sUser))

            If Alterou("DEMANDA", "ESPECIAL", 5, String.Empty, DEspecialTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "DEMANDA", "ESPECIAL", 5, String.Empty, DEspecialTextBox.Text.Trim, ProPublicas.sUser))

            If Alterou("Log", "Mes", 5, String.Empty, OnlineMesTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Log", "Mes", 5, String.Empty, OnlineMesTextBox.Text.Trim, ProPublicas.sUser))

            If Alterou("Ping", "Timeout", 5, String.Empty, OnlineTimeoutTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Ping", "Timeout", 5, String.Empty, OnlineTimeoutTextBox.Text.Trim, ProPublicas.sUser))

            ' Settings of one section sit together; a new setting is added by repeating this
            ' pattern with its own section, key and text box, keeping both calls' arguments
            ' identical.
            If Alterou("PRECO", "IP", 5, String.Empty, IPTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "PRECO", "IP", 5, String.Empty, IPTextBox.Text.Trim, ProPublicas.sUser))

            If Alterou("PRODUTO", "ARQUIVO TEXTO", 5, String.Empty, ArqProdTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "PRODUTO", "ARQUIVO TEXTO", 5, String.Empty, ArqProdTextBox.Text.Trim, ProPublicas.sUser))
            If Alterou("PRODUTO", "CODIGO INICIAL", 5, String.Empty, CodIniProdTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "PRODUTO", "CODIGO INICIAL", 5, String.Empty, CodIniProdTextBox.Text.Trim, ProPublicas.sUser))

            If Alterou("Verbco", "Maq", 5, String.Empty, OnlineMaqTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Verbco", "Maq", 5, String.Empty, OnlineMaqTextBox.Text.Trim, ProPublicas.sUser))
            If Alterou("Verbco", "Data", 5, String.Empty, OnlineDataTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Verbco", "Data", 5, String.Empty, OnlineDataTextBox.Text.Trim, ProPublicas.sUser))
            If Alterou("Verbco", "MaqLocal", 5, String.Empty, OnlineMaqLocalTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Verbco", "MaqLocal", 5, String.Empty, OnlineMaqLocalTextBox.Text.Trim, ProPublicas.sUser))
            If Alterou("Verbco", "DataLocal", 5, String.Empty, OnlineDataLocalTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Verbco", "DataLocal", 5, String.Empty, OnlineDataLocalTextBox.Text.Trim, ProPublicas.sUser))


            If Alterou("WEB", "Empresa", 5, String.Empty, WebTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "WEB", "Empresa", 5, String.Empty, WebTextBox.Text.Trim, ProPublicas.sUser))
            If Alterou("WEB", "URL", 5, String.Empty, UrlTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "WEB", "URL", 5, String.Empty, UrlTextBox.Text.Trim, ProPublicas.sUser))

            If Alterou("XML", "PATH", 5, String.Empty, CaminhoxmlTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "XML", "PATH", 5, String.Empty, CaminhoxmlTextBox.Text.Trim, ProPublicas.sUser))
            If Alterou("XML", "CERTIFICADO", 5, String.Empty, CertificadoTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "XML", "CERTIFICADO", 5, String.Empty, CertificadoTextBox.Text.Trim, ProPublicas.sUser))

            ' The text is only returned here; this function writes nothing itself and leaves any
            ' execution to the caller.
            Return sSql.ToString

        Catch ex As Exception
            ' Only the original message is carried into the new exception, prefixed with the
            ' function name and a line break, so callers see which group failed.
            Throw New Exception("Erro GravaOnline - " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds the lines for per-terminal checkout settings, all with the constant 2 and the
    ''' terminal code taken from TerminalComboBox. If the combo text is blank, nothing is checked
    ''' and an empty string is returned.
    ''' </summary>
    Private Function GravaCheckout() As String

        Dim sSql As New StringBuilder
        Dim sTerminal As String = New String(CType(String.Empty, Char()))

        Try

            ' Only the trimmed text is tested for blankness, but the untrimmed combo text is
            ' parsed below.
            If TerminalComboBox.Text.Trim <> String.Empty Then

                sTerminal = TerminalComboBox.Text
                ' The terminal code is the text before the first hyphen, so "03-Caixa 3" gives
                ' "03". Text with no hyphen makes IndexOf return -1, Substring throws, and the
                ' Catch below reports it as a GravaCheckout error.
                sTerminal = sTerminal.Substring(0, sTerminal.IndexOf("-")).Replace("-", "")

                ' _sTerminal is parsed again from the combo when it is empty or differs from the
                ' trimmed code just read, so the settings below always use the terminal currently
                ' selected.
                If _sTerminal.Trim = String.Empty OrElse _sTerminal.Trim <> sTerminal.Trim Then

                    _sTerminal = TerminalComboBox.Text
                    _sTerminal = _sTerminal.Substring(0, _sTerminal.IndexOf("-")).Replace("-", "")

                End If

                ' A combo text that starts with a hyphen, such as "-Caixa", yields an empty code,
                ' and then no terminal setting is checked or written.
                If _sTerminal <> String.Empty Then

                    ' Every checkout setting is keyed by _sTerminal, so changing the combo
                    ' selection directs the same text boxes to another terminal's configuration.
                    If Alterou("BOLETO", "BANCO", 2, _sTerminal, CodigoBancoTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "BOLETO", "BANCO", 2, _sTerminal, CodigoBancoTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("BOLETO", "AGENCIA", 2, _sTerminal, AgenciaTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "BOLETO", "AGENCIA", 2, _sTerminal, AgenciaTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("BOLETO", "CONTA", 2, _sTerminal, ContaTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "BOLETO", "CONTA", 2, _sTerminal, ContaTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("BOLETO", "CARTEIRA", 2, _sTerminal, CarteiraTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "BOLETO", "CARTEIRA", 2, _sTerminal, CarteiraTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("BOLETO", "ENDERECO", 2, _sTerminal, EnderecoApiTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "BOLETO", "ENDERECO", 2, _sTerminal, EnderecoApiTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("BOLETO", "TOKEN", 2, _sTerminal, TokenTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "BOLETO", "TOKEN", 2, _sTerminal, TokenTextBox.Text.Trim, ProPublicas.sUser))

                    If Alterou("CHECK-OUT", "HORARIO REDUCAO Z", 2, _sTerminal, HorarioReducaozTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CHECK-OUT", "HORARIO REDUCAO Z", 2, _sTerminal, HorarioReducaozTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("CHECK-OUT", "IDENTIFICACAO DE CPF", 2, _sTerminal, IdentificacaocpfTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CHECK-OUT", "IDENTIFICACAO DE CPF", 2, _sTerminal, IdentificacaocpfTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("CHECK-OUT", "QTDE VALOR TOTAL PESO", 2, _sTerminal, QtdeValorTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CHECK-OUT", "QTDE VALOR TOTAL PESO", 2, _sTerminal, QtdeValorTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("CHECK-OUT", "VENDA CARTAO COM AUTORIZACAO", 2, _sTerminal, VendaCartaoTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CHECK-OUT", "VENDA CARTAO COM AUTORIZACAO", 2, _sTerminal, VendaCartaoTextBox.Text.Trim, ProPublicas.sUser))

                    If Alterou("CHECK-OUT", "PBM COM RECEITA", 2, _sTerminal, PbmReceitaTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CHECK-OUT", "PBM COM RECEITA", 2, _sTerminal, PbmReceitaTextBox.Text.Trim, ProPublicas.sUser))


                    ' Alterou compares the raw trimmed text, before the normalisation below, so a
                    ' change is detected even when the entry later collapses to a value already
                    ' stored.
                    If Alterou("CHECK-OUT", "ATUALIZAR IBPT", 2, _sTerminal, TextBoxImpostoIBPT.Text.Trim) Then
                        TextBoxImpostoIBPT.Text = TextBoxImpostoIBPT.Text.Trim.ToUpper
                        ' Normalises the entry to the two accepted answers and shows the result in
                        ' the text box: "s" becomes "S", while "x" or an empty box becomes "N".
                        If Not TextBoxImpostoIBPT.Text = "S" Then
                            TextBoxImpostoIBPT.Text = "N"
                        End If
                        ' The normalised value is saved, not the text that Alterou checked.
                        sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CHECK-OUT", "ATUALIZAR IBPT", 2, _sTerminal, TextBoxImpostoIBPT.Text.Trim, ProPublicas.sUser))
                    End If

                    If Alterou("CODIGO DE BARRA", "TIPO DE BARRA", 2, _sTerminal, BarraTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CODIGO DE BARRA", "TIPO DE BARRA", 2, _sTerminal, BarraTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("F3", "INFORMA PRODUTO", 2, _sTerminal, InformaProdutoTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "F3", "INFORMA PRODUTO", 2, _sTerminal, InformaProdutoTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("GERAL", "VENDA SEM ESTOQUE", 2, _sTerminal, VSemEstoqueTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "GERAL", "VENDA SEM ESTOQUE", 2, _sTerminal, VSemEstoqueTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("SANGRIA", "VALOR MAXIMO", 2, _sTerminal, ValorMaxTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "SANGRIA", "VALOR MAXIMO", 2, _sTerminal, ValorMaxTextBox.Text.Trim, ProPublicas.sUser))

                    If Alterou("TELAS AUXILIARES", "EXECUTAR NO CHECKOUT", 2, _sTerminal, ExecutaNoCheckoutTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "TELAS AUXILIARES", "EXECUTAR NO CHECKOUT", 2, _sTerminal, ExecutaNoCheckoutTextBox.Text.Trim, ProPublicas.sUser))
                    If Alterou("TELAS AUXILIARES", "ENTREGA", 2, _sTerminal, EntregaTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "TELAS AUXILIARES", "ENTREGA", 2, _sTerminal, EntregaTextBox.Text.Trim, ProPublicas.sUser))

                    ' Clearing the field after use means the next call starts empty and parses the
                    ' terminal from the combo again, rather than reusing this call's terminal.
                    _sTerminal = String.Empty

                End If

            End If

            ' Reached with an empty string when the combo is blank or the parsed terminal is
            ' empty.
            Return sSql.ToString

        Catch ex As Exception
            ' Parsing errors from the terminal text arrive here too and come out with this prefix
            ' and only their original message.
            Throw New Exception("Erro GravaCheckout - " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds the lines for the timer and transfer settings, all with the constant 6 and an empty
    ''' terminal, following the same check-then-append pattern as GravaOnline.
    ''' </summary>
    Private Function GravaOBDALIN() As String

        Dim sSql As New StringBuilder

        Try

            ' The three Timer keys and the Transferencia key are each checked on their own, so any
            ' subset of them can appear in the result.
            If Alterou("Timer", "Alteracao", 6, String.Empty, ObdalinAlteracaoTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Timer", "Alteracao", 6, String.Empty, ObdalinAlteracaoTextBox.Text.Trim, ProPublicas.sUser))
            If Alterou("Timer", "Data", 6, String.Empty, ObdalinDataTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Timer", "Data", 6, String.Empty, ObdalinDataTextBox.Text.Trim, ProPublicas.sUser))
            If Alterou("Timer", "Transferencia", 6, String.Empty, ObdalinTransferenciaTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Timer", "Transferencia", 6, String.Empty, ObdalinTransferenciaTextBox.Text.Trim, ProPublicas.sUser))
            If Alterou("Transferencia", "Notificacao", 6, String.Empty, ObdalinNotificacaoTextBox.Text.Trim) Then sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Transferencia", "Notificacao", 6, String.Empty, ObdalinNotificacaoTextBox.Text.Trim, ProPublicas.sUser))

            ' Returns an empty string when none of the four values is reported as changed.
            Return sSql.ToString

        Catch ex As Exception
            ' The prefix spells the name as "GravaObdaLin", which is the text that appears in the
            ' message shown to callers.
            Throw New Exception("Erro GravaObdaLin - " & vbCrLf & ex.Message)
        End Try

    End Function

#End Region

End Class
