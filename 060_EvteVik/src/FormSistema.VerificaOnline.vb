' Fills the configuration controls of FormSistema from one configuration DataTable, with one
' method per group of keys: the Cliente-type keys, the ObdaLin keys, the ValneVik keys and the
' Terminais keys. Each lookup finds one section/key pair, either through RetornaRow or through a
' DataTable.Select filter on store code, section, key, type and an empty COD_TERMINAL. It then
' copies DSC_VALOR from the first matching row into a control, or writes a fixed default when
' nothing matches. No method reads anything another one writes, and each sets its own controls, so
' the four can run in any order. VerificaOnline stores its lookups in the class-level _drConfig
' array, while the other three keep theirs in a local array, and each method rethrows any failure
' as a new Exception whose message starts with the method's name.
Imports Almevik
Imports Auxiliares

Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the Cliente-type keys for the current store (ProPublicas.sCodLoja) into the form's
    ''' text boxes. Each lookup overwrites the class field _drConfig, so when the method returns,
    ''' the field holds the result of the last lookup, XML/CERTIFICADO, and none of the earlier
    ''' ones. A missing key leaves blank text, except CODIGO INICIAL for clients and products, which
    ''' falls back to "1", and DEMANDA/ESPECIAL, which falls back to "0".
    ''' </summary>
    Private Sub VerificaOnline(dtConfig As DataTable)
        Try
            ' Only row 0 of the result is read. If the table holds two rows for the same key, the
            ' one returned first decides the text, and the other is ignored without any error.
            _drConfig = RetornaRow(dtConfig, "CLIENTE", "CODIGO INICIAL", eConf_Valor.Cliente, String.Empty)
            If _drConfig.Length > 0 Then
                CodIniCliTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ' A missing starting client code shows "1" rather than a blank box, so a later
                ' save of this screen would store "1" for a store that never had the key.
                CodIniCliTextBox.Text = "1"
            End If

            _drConfig = RetornaRow(dtConfig, "CLIENTE", "GRUPO DE ALTERACAO", eConf_Valor.Cliente, String.Empty)
            If _drConfig.Length > 0 Then
                GrupoAltTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                GrupoAltTextBox.Text = ""
            End If

            _drConfig = RetornaRow(dtConfig, "CLIENTE", "GRUPO DE CADASTRO", eConf_Valor.Cliente, String.Empty)
            If _drConfig.Length > 0 Then
                GrupoCadTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                GrupoCadTextBox.Text = ""
            End If

            ' This key is matched inline: store code, section Compra, key QtdMes, the Cliente type
            ' and an empty COD_TERMINAL must all match, so a row saved for a specific terminal is
            ' not picked up here. DataTable string comparison ignores case unless the table's
            ' CaseSensitive is set, so 'compra' would also match.
            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Compra' AND DSC_CHAVE = 'QtdMes' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                OnlineQtdMesTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                OnlineQtdMesTextBox.Text = String.Empty
            End If

            _drConfig = RetornaRow(dtConfig, "DEMANDA", "ESPECIAL", eConf_Valor.Cliente, String.Empty)
            If _drConfig.Length > 0 Then
                DEspecialTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ' A missing DEMANDA/ESPECIAL key shows "0", where most keys in this method show an
                ' empty box.
                DEspecialTextBox.Text = "0"
            End If

            '--------------------------------------------------------------------------------------------------
            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Log' AND DSC_CHAVE = 'Mes' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                OnlineMesTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                OnlineMesTextBox.Text = String.Empty
            End If

            ' Ping/Timeout is copied as raw text. Nothing here checks that it is numeric, so
            ' whatever DSC_VALOR holds is shown as is.
            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Ping' AND DSC_CHAVE = 'Timeout' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                OnlineTimeoutTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                OnlineTimeoutTextBox.Text = String.Empty
            End If

            '--------------------------------------------------------------------------------------------------
            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'PRECO' AND DSC_CHAVE = 'IP' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            ' PRECO/IP is read with the same store-wide filter as the other inline lookups. An
            ' empty result leaves the box blank.
            If _drConfig.Length > 0 Then
                IPTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                IPTextBox.Text = String.Empty
            End If
            '--------------------------------------------------------------------------------------------------

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'PRODUTO' AND DSC_CHAVE = 'ARQUIVO TEXTO' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ArqProdTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ArqProdTextBox.Text = String.Empty
            End If

            ' The product starting code uses the same RetornaRow path and the same "1" fallback as
            ' the client starting code.
            _drConfig = RetornaRow(dtConfig, "PRODUTO", "CODIGO INICIAL", eConf_Valor.Cliente, String.Empty)
            If _drConfig.Length > 0 Then
                CodIniProdTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                CodIniProdTextBox.Text = "1"
            End If

            '--------------------------------------------------------------------------------------------------

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Verbco' AND DSC_CHAVE = 'Maq' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            ' Verbco holds four separate keys: Maq, Data, MaqLocal and DataLocal. Each is looked
            ' up on its own, so a store can have any subset of them, and each missing one blanks
            ' only its own box.
            If _drConfig.Length > 0 Then
                OnlineMaqTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                OnlineMaqTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Verbco' AND DSC_CHAVE = 'Data' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                OnlineDataTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                OnlineDataTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Verbco' AND DSC_CHAVE = 'MaqLocal' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                OnlineMaqLocalTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                OnlineMaqLocalTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Verbco' AND DSC_CHAVE = 'DataLocal' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                OnlineDataLocalTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                OnlineDataLocalTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'WEB' AND DSC_CHAVE = 'EMPRESA' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ' WEB/EMPRESA and WEB/URL below share a section but are independent rows. One can
                ' exist without the other.
                WebTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                WebTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'WEB' AND DSC_CHAVE = 'URL' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                UrlTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                UrlTextBox.Text = String.Empty
            End If
            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'XML' AND DSC_CHAVE = 'PATH' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ' The XML keys PATH and CERTIFICADO are the last lookups in this method. The
                ' CERTIFICADO result is what remains in _drConfig afterwards.
                CaminhoxmlTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                CaminhoxmlTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'XML' AND DSC_CHAVE = 'CERTIFICADO' AND FLG_TIPO = '" & eConf_Valor.Cliente & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                CertificadoTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                CertificadoTextBox.Text = String.Empty
            End If

        Catch ex As Exception
            ' Only ex.Message is carried over, after the method name and a line break, so the
            ' caller sees for example "VerificaOnline" followed by the original text on the next
            ' line. The original exception is not attached as InnerException.
            Throw New Exception("VerificaOnline" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the ObdaLin timer and transfer keys, store-wide rows only (COD_TERMINAL = ''). The local
    ''' _drConfig hides the class field, so this method leaves the field untouched.
    ''' </summary>
    Private Sub VerificaObdaLin(dtConfig As DataTable)
        Try

            ' Same store-wide filter as the Cliente lookups, but with the ObdaLin type. A row with
            ' the same section and key under another type is not matched.
            Dim _drConfig() As DataRow = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Timer' AND DSC_CHAVE = 'Alteracao' AND FLG_TIPO = '" & eConf_Valor.ObdaLin & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ObdalinAlteracaoTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ObdalinAlteracaoTextBox.Text = String.Empty
            End If

            ' Timer/Data is copied as plain text. No date parsing happens here, so any stored
            ' format is shown unchanged.
            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Timer' AND DSC_CHAVE = 'Data' AND FLG_TIPO = '" & eConf_Valor.ObdaLin & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ObdalinDataTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ObdalinDataTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Timer' AND DSC_CHAVE = 'Transferencia' AND FLG_TIPO = '" & eConf_Valor.ObdaLin & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ObdalinTransferenciaTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ObdalinTransferenciaTextBox.Text = String.Empty
            End If

            ' Notificacao sits in section Transferencia, not Timer. A row saved under
            ' Timer/Notificacao would not appear here.
            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Transferencia' AND DSC_CHAVE = 'Notificacao' AND FLG_TIPO = '" & eConf_Valor.ObdaLin & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ObdalinNotificacaoTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ObdalinNotificacaoTextBox.Text = String.Empty
            End If

        Catch ex As Exception
            ' The method name is rebuilt with a trailing " - " before the line break, so the
            ' message reads "VerificaOBDALIN - " on its first line.
            Throw New Exception("VerificaOBDALIN - " & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the ValneVik keys: error file, general options, loyalty (FIDELIDADE) and integration
    ''' (INTEGRACAO) endpoints, and the TLS choice. All are store-wide rows only.
    ''' </summary>
    Private Sub VerificaValneVik(dtConfig As DataTable)
        Try

            ' Erro/Arquivo is the first ValneVik lookup. An exception from any lookup skips every
            ' key after it, so the boxes further down keep whatever text they had before.
            Dim _drConfig() As DataRow = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Erro' AND DSC_CHAVE = 'Arquivo' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ValnevikArquivoTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ValnevikArquivoTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Geral' AND DSC_CHAVE = 'Grava Orcamento' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                GravaOrcTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                GravaOrcTextBox.Text = String.Empty
            End If

            ' LOGTRACE and Obdalin under Geral are read as raw text. Each missing key blanks only
            ' its own box.
            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Geral' AND DSC_CHAVE = 'LOGTRACE' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                valnevikLogTraceTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                valnevikLogTraceTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Geral' AND DSC_CHAVE = 'Obdalin' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ValnevikObdalinTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ValnevikObdalinTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'FIDELIDADE' AND DSC_CHAVE = 'TIPO' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ' The stored value is a zero-based combo index, so "0" selects the first item. A
                ' blank value, or one failing TestNumeroInt, clears the text instead. A number
                ' outside the item range makes SelectedIndex throw, which skips every key after
                ' this one and surfaces as a VerificaVALNEVIK error.
                If _drConfig(0).Item("DSC_VALOR").ToString <> String.Empty AndAlso objAUX.TestNumeroInt(_drConfig(0).Item("DSC_VALOR").ToString) Then
                    TipoFidelComboBox.SelectedIndex = Convert.ToInt32(_drConfig(0).Item("DSC_VALOR").ToString)
                Else
                    TipoFidelComboBox.Text = ""
                End If
            Else
                TipoFidelComboBox.Text = ""
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'FIDELIDADE' AND DSC_CHAVE = 'ENDERECO' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                EndFideTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                EndFideTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'FIDELIDADE' AND DSC_CHAVE = 'TOKEN' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                TokenFideTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                TokenFideTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'FIDELIDADE' AND DSC_CHAVE = 'TRACE' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                FidelidadeLogTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                FidelidadeLogTextBox.Text = String.Empty
            End If


            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'INTEGRACAO' AND DSC_CHAVE = 'TIPO' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ' Same rule as the FIDELIDADE TIPO combo above: a blank or non-integer value
                ' clears the text, and a number with no matching item makes SelectedIndex throw.
                If _drConfig(0).Item("DSC_VALOR").ToString <> String.Empty AndAlso objAUX.TestNumeroInt(_drConfig(0).Item("DSC_VALOR").ToString) Then
                    TipoIntegracaoComboBox.SelectedIndex = Convert.ToInt32(_drConfig(0).Item("DSC_VALOR").ToString)
                Else
                    TipoIntegracaoComboBox.Text = ""
                End If
            Else
                TipoIntegracaoComboBox.Text = ""
            End If


            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'INTEGRACAO' AND DSC_CHAVE = 'ENDERECO' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                EndIntegracaoTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                EndIntegracaoTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'INTEGRACAO' AND DSC_CHAVE = 'TOKEN' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                TokenIntegracaoTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                TokenIntegracaoTextBox.Text = String.Empty
            End If


            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'INTEGRACAO' AND DSC_CHAVE = 'TRACE' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                IntegracaoLogTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                IntegracaoLogTextBox.Text = String.Empty
            End If

            _drConfig = dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'INTEGRACAO' AND DSC_CHAVE = 'TLS' AND FLG_TIPO = '" & eConf_Valor.ValneVik & "' AND COD_TERMINAL = ''")
            If _drConfig.Length > 0 Then
                ' The stored value becomes the zero-based index through CInt, with no
                ' TestNumeroInt check first. A blank or non-numeric DSC_VALOR, or an index past
                ' the last item, raises an exception that surfaces as a VerificaVALNEVIK error.
                TlsComboBox.SelectedIndex = CInt(_drConfig(0).Item("DSC_VALOR").ToString)
            Else
                TlsComboBox.Text = String.Empty
            End If

        Catch ex As Exception
            ' Like the other methods, only the message survives, after "VerificaVALNEVIK - " and a
            ' line break.
            Throw New Exception("VerificaVALNEVIK - " & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the Terminais-type keys through RetornaRow, always with String.Empty as the last
    ''' argument: barcode type, e-mail texts, SSL, automatic card settlement, general flags,
    ''' printing by address, quote search and ticket discount. A missing key leaves the box blank,
    ''' except ORCAMENTO/PESQUISA ORCAMENTO and Ticket/Desconto, which fall back to "S". One key,
    ''' MENSAGEM DE ECONOMIA NO CUPOM, is read with the Loja type instead.
    ''' </summary>
    Private Sub VerificaTerminais(dtConfig As DataTable)
        Try

            Dim _drConfig() As DataRow = RetornaRow(dtConfig, "CODIGO DE BARRA", "TIPO DE BARRA", eConf_Valor.Terminais, String.Empty)
            If _drConfig.Length > 0 Then
                TipoBarraTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                TipoBarraTextBox.Text = String.Empty
            End If

            ' The three EMAIL text keys, Mensagem Padrao, Com Copia and Validade da Proposta, are
            ' read one at a time. Each missing key blanks only its own box.
            _drConfig = RetornaRow(dtConfig, "EMAIL", "Mensagem Padrao", eConf_Valor.Terminais, String.Empty)
            If _drConfig.Length > 0 Then
                MsgPadraoTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                MsgPadraoTextBox.Text = String.Empty
            End If

            _drConfig = RetornaRow(dtConfig, "EMAIL", "Com Copia", eConf_Valor.Terminais, String.Empty)
            If _drConfig.Length > 0 Then
                MsgCopiaTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                MsgCopiaTextBox.Text = String.Empty
            End If

            _drConfig = RetornaRow(dtConfig, "EMAIL", "Validade da Proposta", eConf_Valor.Terminais, String.Empty)
            If _drConfig.Length > 0 Then
                MsgValidadeTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                MsgValidadeTextBox.Text = String.Empty
            End If

            _drConfig = RetornaRow(dtConfig, "EMAIL", "SSL", eConf_Valor.Terminais, String.Empty)
            If _drConfig.Length > 0 Then
                SSLTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                SSLTextBox.Text = String.Empty
            End If

            _drConfig = RetornaRow(dtConfig, "FINANCEIRO", "Cartao Quitado Automaticamente", eConf_Valor.Terminais, String.Empty)
            If _drConfig.Length > 0 Then
                CartaoQuitadoTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                CartaoQuitadoTextBox.Text = String.Empty
            End If

            _drConfig = RetornaRow(dtConfig, "GERAL", "ATENDIMENTO SEM ESTOQUE", eConf_Valor.Terminais, String.Empty)
            If _drConfig.Length > 0 Then
                ASemEstoqueTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ASemEstoqueTextBox.Text = String.Empty
            End If

            ' The section is passed here as "Geral", but as "GERAL" a few lines above. The two
            ' spellings are passed to RetornaRow exactly as written.
            _drConfig = RetornaRow(dtConfig, "Geral", "Identifica Dependente", eConf_Valor.Terminais, String.Empty)
            If _drConfig.Length > 0 Then
                GeralIdentificaTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                GeralIdentificaTextBox.Text = String.Empty
            End If

            _drConfig = RetornaRow(dtConfig, "Geral", "FORCA CPF", eConf_Valor.Terminais, String.Empty)
            If _drConfig.Length > 0 Then
                ValorCpfTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ValorCpfTextBox.Text = ""
            End If
            ' The FORCA CPF text always goes through FormatDec with 2 decimals and True, even when
            ' the key was missing and the text is "". The box therefore shows FormatDec's form of
            ' the value rather than the raw DSC_VALOR.
            ValorCpfTextBox.Text = objAUX.FormatDec(ValorCpfTextBox.Text, 2, True)

            ' This key uses the Loja type, not Terminais. A row saved for it under the Terminais
            ' type is not found here, and the box stays blank.
            _drConfig = RetornaRow(dtConfig, "GERAL", "MENSAGEM DE ECONOMIA NO CUPOM", eConf_Valor.Loja, String.Empty)
            If _drConfig.Length > 0 Then
                TextBoxEconomiaCupom.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                TextBoxEconomiaCupom.Text = String.Empty
            End If

            ' This RetornaRow call passes the section but no key, and the loop below treats each
            ' returned row as one printing entry. The grid is cleared first, so reloading replaces
            ' the rows instead of appending them. With no rows returned, the grid stays empty.
            _drConfig = RetornaRow(dtConfig, "Impressao Por Endereco", eConf_Valor.Terminais, String.Empty)
            ImpressaoDataGridView.Rows.Clear()
            If _drConfig.Length > 0 Then
                For c As Integer = 0 To _drConfig.Count - 1
                    With _drConfig(c)
                        ' Each grid row gets three cells: the fixed section name, the row's
                        ' DSC_CHAVE and its DSC_VALOR. The grid must therefore have at least three
                        ' columns, in that order.
                        ImpressaoDataGridView.Rows.Add("Impressao Por Endereco", .Item("DSC_CHAVE").ToString, .Item("DSC_VALOR").ToString)
                    End With
                Next
            End If

            _drConfig = RetornaRow(dtConfig, "ORCAMENTO", "PESQUISA ORCAMENTO", eConf_Valor.Terminais, String.Empty)
            If _drConfig.Length > 0 Then
                PesquisaOrcTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                ' A missing PESQUISA ORCAMENTO shows "S" rather than a blank box, and
                ' Ticket/Desconto below has the same "S" default.
                PesquisaOrcTextBox.Text = "S"
            End If

            _drConfig = RetornaRow(dtConfig, "Ticket", "Desconto", eConf_Valor.Terminais, String.Empty)
            If _drConfig.Length > 0 Then
                TicketDescTextBox.Text = _drConfig(0).Item("DSC_VALOR").ToString
            Else
                TicketDescTextBox.Text = "S"
            End If

        Catch ex As Exception
            ' The rethrown message starts with "VerificaTerminais - " and a line break, then the
            ' original message. The remaining boxes after the failing lookup keep their previous
            ' text.
            Throw New Exception("VerificaTerminais - " & vbNewLine & ex.Message)
        End Try
    End Sub
End Class
