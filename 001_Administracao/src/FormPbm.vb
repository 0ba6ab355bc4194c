' Looks up the authorization typed into the masked box, loads the matching sale and budget rows
' and their items, and passes them to the PBM items form, closing afterwards. F12 or Enter runs
' the lookup, and F9 or Escape closes the form. If no authorization is found, the user may go on
' after a permission check and a cancellation dialog that supplies the items. The shared command
' gets its connection in Load and is then reused for every query and permission call.
Partial Public Class FormPbm
    Inherits System.Windows.Forms.Form

    Public _sTerminal As String = New String(String.Empty)
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _oComando As New Conexao.GenericCommand
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim _Data As New Auxiliares.Data
        Dim _dtOrcamento As New DataTable
        Dim _dtItens As New DataTable

        Try

            ' The button doubles as a busy flag. It is disabled while this runs, so repeated Enter
            ' or F12 presses, which call this handler directly, are ignored until it is enabled
            ' again.
            If F12Button.Enabled = True Then

                F12Button.Enabled = False

                Dim _lDadosOK As Boolean = False

                If AutorizacaoMaskedTextBox.Text.Trim <> String.Empty Then

                    ' "C" marks a found authorization, and the fallback path changes it to "CF".
                    ' The items form receives it as its type.
                    Dim _sTipo As String = "C"

                    ' Spaces left by the mask are removed before the lookup.
                    _oComando.CommandText = ClassAdm.SelectAutorizacaoPbm(Almevik.ProPublicas.sCodLoja, AutorizacaoMaskedTextBox.Text.Replace(" ", "").Trim)

                    If _oAdo.GenericReadSql(_dtOrcamento, _oComando, "TB_VENDA_TB_ORCAMENTOS") = True AndAlso _dtOrcamento.Rows.Count > 0 Then

                        ' Only the first matching row is used. Its sale and budget numbers, their
                        ' dates (converted with DToST) and the authorization number select the
                        ' items.
                        _oComando.CommandText = ClassAdm.SelectItensPbm(
                            _dtOrcamento.Rows(0)("NRO_VENDA").ToString,
                            _Data.DToST(CDate(_dtOrcamento.Rows(0)("DTA_HRA_VENDA").ToString)),
                            _dtOrcamento.Rows(0)("NRO_ORCAMENTO").ToString,
                            _Data.DToST(CDate(_dtOrcamento.Rows(0)("DTA_ORCAMENTO").ToString)),
                            _dtOrcamento.Rows(0)("NRO_AUTORIZACAO").ToString,
                            Almevik.ProPublicas.sCodLoja)

                        If _oAdo.GenericReadSql(_dtItens, _oComando, "TB_VENDA_TB_ORCAMENTOS") = True AndAlso _dtItens.Rows.Count > 0 Then

                            _lDadosOK = True

                        Else
                            MessageBox.Show(Me, "Itens Não Localizados .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If

                    Else
                        ' No is the default button, so pressing Enter here declines to continue.
                        If MessageBox.Show(Me, "Autorização Não Localizada !" & Chr(13) & Chr(10) & "Continuar Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                            ' A user without the module permission must pass AutorizaAcessoTotal
                            ' with function 341, whose text names the typed authorization. A user
                            ' with the permission continues directly.
                            If Conexao.Permissao.Autoriza_Modulo_Funcao(0, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, _oComando.Connection, True) = False Then
                                _lDadosOK = Administracao.ClassAdm.AutorizaAcessoTotal(Me, 341, "Continuar, sem Localizar a Autorizacao " & AutorizacaoMaskedTextBox.Text.Replace(" ", "").Trim, True, True, _oComando)
                            Else
                                _lDadosOK = True
                            End If
                            ' This is set even when permission was refused, but it is only used
                            ' when _lDadosOK is True.
                            _sTipo = "CF"
                            If _lDadosOK = True Then

                                Dim _FormPbmCancelamento As New PBM.FormPbmCancelamento
                                _lDadosOK = (_FormPbmCancelamento.ShowDialog(Me) = Windows.Forms.DialogResult.OK)


                                If _lDadosOK = True Then

                                    ' A one-row table with only NRO_AUTORIZACAO is built. Its
                                    ' value is what RetString returns for the typed text with
                                    ' separator "|" and position 1.
                                    _dtOrcamento = New DataTable
                                    _dtOrcamento.Rows.Add()
                                    _dtOrcamento.Columns.Add("NRO_AUTORIZACAO")
                                    _dtOrcamento.Rows(0)("NRO_AUTORIZACAO") = Auxiliares.Publicas.objSTR.RetString(AutorizacaoMaskedTextBox.Text.Replace(" ", "").Trim, "|", 1)
                                    ' On this path the items come from the cancellation dialog
                                    ' instead of the database.
                                    _dtItens = _FormPbmCancelamento._dtItens

                                End If
                                ' The dialog is disposed only after its item table has been taken.
                                _FormPbmCancelamento.Dispose()

                            End If

                        End If

                    End If

                    ' Both paths meet here. After the items dialog the form closes, so F12 is only
                    ' enabled again when nothing was shown.
                    If _lDadosOK = True Then
                        Dim _FormPbmItens As New PBM.FormPbmItens
                        _FormPbmItens._sTipo = _sTipo
                        _FormPbmItens._sTipoPbm = "F"
                        _FormPbmItens._dtVenda = _dtOrcamento
                        _FormPbmItens._dtItens = _dtItens
                        _FormPbmItens.ShowDialog()
                        _FormPbmItens.Dispose()
                        Sair()
                    End If

                End If

                ' This is reached when the lookup failed or was declined, leaving the user free to
                ' edit the authorization and retry.
                F12Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try

    End Sub

    Private Sub FormPbm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' The connection must be set before any query or permission call uses _oComando.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            ' The form is shown before Select so that the masked box can actually take focus.
            Me.Show()
            AutorizacaoMaskedTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPbm_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub Sair()
        Try

            Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AdmButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPbm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9, Keys.Escape
                    F9Button_Click(sender, New System.EventArgs)
                ' Enter is mapped to F12, so confirming the typed authorization starts the lookup.
                Case Keys.F12, Keys.Enter
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPbm_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
