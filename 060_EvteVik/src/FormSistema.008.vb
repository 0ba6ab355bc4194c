Imports Auxiliares
Imports ClassNota.ClassPublicas
Imports ClassNota.clsInvoicy

Partial Class FormSistema
    Private Sub llblConfigurarNFe_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblConfigurarNFe.LinkClicked

        Dim dtLoja As New DataTable
        Dim _xEnvio As New strEnvio
        Dim _xResposta As New strResposta

        _oComando.CommandText = Almevik.StringConexao.SelectGerenciadorNFe("S;T;")
        With _oComando.Parameters

            ' _oComando is a form field reused by several handlers, so its parameters must be
            ' cleared before new ones are added.
            .Clear()
            .AddWithValue("@codloja", Almevik.ProPublicas.sCodLoja)
            .AddWithValue("@statusnfe", "A")
            .AddWithValue("@codnfe", "I")

        End With

        Dim dtNFe As New DataTable()

        ' If the read returns False or finds no active row, nothing opens and no message is shown.
        ' Only the first row returned is used.
        If _oAdo.GenericReadSql(dtNFe, _oComando, "TB_NFE_CAD") Then
            If dtNFe.Rows.Count > 0 Then
                _xEnvio.sCodInt = dtNFe.Rows(0)("COD_NFE").ToString.Trim
                _xEnvio.sDscInt = dtNFe.Rows(0)("DSC_NFE").ToString.Trim
                _xEnvio.tpConexao = Auxiliares.Auxiliar.TipoConexao.Local
                Executar_Configuracao(Me, 0, _xEnvio, _xResposta)
            End If
        End If

    End Sub

    Private Sub llblConfigurarNFeTerminal_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblConfigurarNFeTerminal.LinkClicked

        Dim dtLoja As New DataTable
        Dim _xEnvio As New strEnvio
        Dim _xResposta As New strResposta

        ' The terminal code is the text before the first "-", and it is not trimmed here. For
        ' example, "01 - Caixa 1" gives "01 ". Text starting with "-" gives an empty code.
        If Me.TerminalComboBox.Text <> String.Empty AndAlso Me.TerminalComboBox.Text.IndexOf("-") >= 0 Then
            _sTerminal = Me.TerminalComboBox.Text
            _sTerminal = _sTerminal.Substring(0, _sTerminal.IndexOf("-")).Replace("-", "")
        Else
            _sTerminal = ""
        End If

        ' An empty terminal does not stop the flow. Configuration continues with an empty
        ' sCodTerminal, which the message describes as the default for operations without a
        ' terminal.
        If _sTerminal = "" Then
            MessageBox.Show("As Informações Cadastradas, serão Utilizadas nas" & vbNewLine &
                        "Operações que não Possuírem Identificação de Terminal !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        _oComando.CommandText = Almevik.StringConexao.SelectGerenciadorNFe("S;T;")
        With _oComando.Parameters

            .Clear()
            .AddWithValue("@codloja", Almevik.ProPublicas.sCodLoja)
            .AddWithValue("@statusnfe", "A")
            .AddWithValue("@codnfe", "I")

        End With

        Dim dtNFeEmit As DataTable = New DataTable()

        If _oAdo.GenericReadSql(dtNFeEmit, _oComando, "TB_NFE_CAD") Then
            If dtNFeEmit.Rows.Count > 0 Then
                _xEnvio.sCodInt = dtNFeEmit.Rows(0)("COD_NFE").ToString.Trim
                _xEnvio.sDscInt = dtNFeEmit.Rows(0)("DSC_NFE").ToString.Trim
                _xEnvio.sCodTerminal = _sTerminal
                _xEnvio.tpConexao = Auxiliares.Auxiliar.TipoConexao.Local
                Executar_ConfiguracaoAdicionais(Me, 0, _xEnvio, _xResposta)
            End If
        End If

    End Sub

End Class
