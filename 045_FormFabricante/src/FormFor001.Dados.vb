' Inserts a manufacturer record from the form and tracks whether the on-screen data differs from
' what was last saved. Inserir reads every field and option into the shared _oComando as named
' parameters, runs it through _database, and on success calls LerTabela. LerTabela and Lertela
' build the same concatenated string from the same controls in the same order: _sTabela holds the
' saved state and _sTela the current screen, so the two can be compared. LimpaTela empties the
' text fields, resets the type combo and then hands over to IniciaTela.
Imports System.Windows.Forms
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik

Partial Public Class FormFor001
    Inherits System.Windows.Forms.Form

#Region "Variaveis de Trabalho"

#End Region

#Region "Funções"

    ''' <summary>
    ''' Returns True only when the database call reports success and the saved snapshot was rebuilt
    ''' afterwards. Every failure path shows a message box and returns False, so callers never see
    ''' an exception from this method.
    ''' </summary>
    Private Function Inserir() As Boolean
        Try
            ' Creates the wait message and refreshes it before the blocking database call so the
            ' text is painted while the insert runs.
            _oMsg = New FrmShowAlert : _oMsg.lblMSG.Text = "Aguarde ..."
            _oMsg.lblMSG.Refresh() : _oMsg.Refresh()
            _oComando.CommandText = CommandFabricante.InsertFabricante
            ' _oComando is a shared field reused across commands, so old parameters are removed
            ' first; leftovers would clash with the names added below.
            _oComando.Parameters.Clear()
            With _oComando.Parameters
                .AddWithValue("@CODFABRICANTE", Trim(CodigoTextBox.Text))
                .AddWithValue("@DSCFANTASIA", Trim(DescricaoTextBox.Text))
                ' The manufacturer type is sent as the value ProPublicas.GetCodTab returns for the
                ' combo text and the "TIPO_FABRICANTE" table, not as the displayed text itself.
                .AddWithValue("@CODTIPOFABRICANTE", ProPublicas.GetCodTab(TipoFabComboBox.Text, "TIPO_FABRICANTE", "", Nothing))
                .AddWithValue("@DSCRAZAO", Trim(RazaoTextBox.Text))
                ' An empty internal code is stored as database NULL rather than an empty string;
                ' the IIf lines below apply the same rule to the optional fields.
                If CInternoTextBox.Text <> String.Empty Then
                    .AddWithValue("@CODINTERNO", Trim(CInternoTextBox.Text))
                Else
                    .AddWithValue("@CODINTERNO", DBNull.Value)
                End If

                .AddWithValue("@DSCESPECIALISTA", Trim(EspecialidadeTextBox.Text))
                ' The emptiness test runs on the raw Text before trimming, so a field holding only
                ' spaces, e.g. "  ", is not empty and is sent as "" instead of NULL.
                .AddWithValue("@DDDFAX", IIf(FaxdddTextBox.Text = String.Empty, DBNull.Value, Trim(FaxdddTextBox.Text)))
                .AddWithValue("@NROFAX", IIf(FaxNroTextBox.Text = String.Empty, DBNull.Value, Trim(FaxNroTextBox.Text)))
                .AddWithValue("@DDDTELEFONE", IIf(TeldddTextBox.Text = String.Empty, DBNull.Value, Trim(TeldddTextBox.Text)))
                .AddWithValue("@NROTELEFONE", IIf(TelNroTextBox.Text = String.Empty, DBNull.Value, Trim(TelNroTextBox.Text)))
                .AddWithValue("@DDDCELULAR", IIf(CeldddTextBox.Text = String.Empty, DBNull.Value, Trim(CeldddTextBox.Text)))
                .AddWithValue("@NROCELULAR", IIf(CelNroTextBox.Text = String.Empty, DBNull.Value, Trim(CelNroTextBox.Text)))
                .AddWithValue("@NROBANCO", IIf(BancoTextBox.Text = String.Empty, DBNull.Value, Trim(BancoTextBox.Text)))
                .AddWithValue("@NROCONTA", IIf(ContaCorrenteTextBox.Text = String.Empty, DBNull.Value, Trim(ContaCorrenteTextBox.Text)))
                .AddWithValue("@NROAGENCIA", IIf(AgenciaTextBox.Text = String.Empty, DBNull.Value, Trim(AgenciaTextBox.Text)))
                .AddWithValue("@CNPJ", IIf(CpfCnpjTextBox.Text = String.Empty, DBNull.Value, Trim(CpfCnpjTextBox.Text)))
                .AddWithValue("@INSCRICAOESTADUAL", IIf(IeCcmTextBox.Text = String.Empty, DBNull.Value, Trim(IeCcmTextBox.Text)))
                .AddWithValue("@CODORGAO", IIf(OrgaoTextBox.Text = String.Empty, DBNull.Value, Trim(OrgaoTextBox.Text)))
                .AddWithValue("@CODORGAOUF", IIf(EstadoTextBox.Text = String.Empty, DBNull.Value, Trim(EstadoTextBox.Text)))
                .AddWithValue("@DSCENDERECO", IIf(EnderecoTextBox.Text = String.Empty, DBNull.Value, Trim(EnderecoTextBox.Text)))
                .AddWithValue("@DSCBAIRRO", IIf(BairroTextBox.Text = String.Empty, DBNull.Value, Trim(BairroTextBox.Text)))
                .AddWithValue("@NROCEP", IIf(CepTextBox.Text = String.Empty, DBNull.Value, Trim(CepTextBox.Text)))
                .AddWithValue("@DSCMUNICIPIO", IIf(CidadeTextBox.Text = String.Empty, DBNull.Value, Trim(CidadeTextBox.Text)))
                .AddWithValue("@DSCNOTA", IIf(NotaTextBox.Text = String.Empty, DBNull.Value, Trim(NotaTextBox.Text)))

                ' With no state chosen the column gets NULL; otherwise the state is translated
                ' through GetCodTab with the "UF" table.
                If EstadoComboBox.Text <> String.Empty Then
                    .AddWithValue("@CODUF", ProPublicas.GetCodTab(EstadoComboBox.Text, "UF", "", Nothing))
                Else
                    .AddWithValue("@CODUF", DBNull.Value)
                End If

                .AddWithValue("@DSCEMAIL", IIf(EmailTextBox.Text = String.Empty, DBNull.Value, Trim(EmailTextBox.Text)))
                .AddWithValue("@DSCSITE", IIf(SiteTextBox.Text = String.Empty, DBNull.Value, Trim(SiteTextBox.Text)))
                .AddWithValue("@DSCPRECO", IIf(PrecoTextBox.Text = String.Empty, DBNull.Value, Trim(PrecoTextBox.Text)))
                .AddWithValue("@DSCPEDIDOENVIAR", IIf(PedidoEnviarTextBox.Text = String.Empty, DBNull.Value, Trim(PedidoEnviarTextBox.Text)))
                .AddWithValue("@DSCPEDIDORECEBER", IIf(PedidoReceberTextBox.Text = String.Empty, DBNull.Value, Trim(PedidoReceberTextBox.Text)))
                ' The parameter fields, like the trade name, company name, specialty and program
                ' fields, are always sent as trimmed strings, so an empty box stores "" and never
                ' NULL.
                .AddWithValue("@DSCPARAMETROENVIAR", Trim(ParamEnviarTextBox.Text))
                .AddWithValue("@DSCPARAMETRORECEBER", Trim(ParamReceberTextBox.Text))

                If PrecosimRadioButton.Checked Then
                    .AddWithValue("@FLAGPRECO", "S")
                Else
                    .AddWithValue("@FLAGPRECO", "N")
                End If

                ' Two checkboxes fold into one letter: both checked gives "T", only Cadastro gives
                ' "C", only Atualizar gives "A", neither gives "N". For example, Cadastro checked
                ' and Atualizar clear sends "C".
                If CadastroCheckBox.Checked And AtualizarCheckBox.Checked Then
                    .AddWithValue("@FLAGCADASTRO", "T")
                ElseIf CadastroCheckBox.Checked And AtualizarCheckBox.Checked = False Then
                    .AddWithValue("@FLAGCADASTRO", "C")
                ElseIf CadastroCheckBox.Checked = False And AtualizarCheckBox.Checked Then
                    .AddWithValue("@FLAGCADASTRO", "A")
                Else
                    .AddWithValue("@FLAGCADASTRO", "N")
                End If

                ' Each remaining Yes/No radio pair is sent as "S" when the Sim button is checked
                ' and "N" otherwise, so an unset pair counts as "N".
                If PrecoCsimRadioButton.Checked Then
                    .AddWithValue("@FLAGSISTEMAPRECO", "S")
                Else
                    .AddWithValue("@FLAGSISTEMAPRECO", "N")
                End If

                If PedidoSimRadioButton.Checked Then
                    .AddWithValue("@FLAGPEDIDO", "S")
                Else
                    .AddWithValue("@FLAGPEDIDO", "N")
                End If

                If PedidoCsimRadioButton.Checked Then
                    .AddWithValue("@FLAGSISTEMAPEDIDO", "S")
                Else
                    .AddWithValue("@FLAGSISTEMAPEDIDO", "N")
                End If

                If NotaSimRadioButton.Checked Then
                    .AddWithValue("@FLAGNOTA", "S")
                Else
                    .AddWithValue("@FLAGNOTA", "N")
                End If

                If NotaCsimRadioButton.Checked Then
                    .AddWithValue("@FLAGSISTEMANOTA", "S")
                Else
                    .AddWithValue("@FLAGSISTEMANOTA", "N")
                End If

                If ConsignadoSimRadioButton.Checked Then
                    .AddWithValue("@FLAGCONSIGNADO", "S")
                Else
                    .AddWithValue("@FLAGCONSIGNADO", "N")
                End If

                .AddWithValue("@DSCPEDIDOPROGRAMA", Trim(ProgramaTextBox.Text))

                If EstoqueSimRadioButton.Checked Then
                    .AddWithValue("@FLAGESTOQUE", "S")
                Else
                    .AddWithValue("@FLAGESTOQUE", "N")
                End If

                If TxtSimRadioButton.Checked Then
                    .AddWithValue("@FLAGPEDIDOTXT", "S")
                Else
                    .AddWithValue("@FLAGPEDIDOTXT", "N")
                End If

            End With
            ' A False result from the database helper means the row was not stored; the user is
            ' told and nothing else changes.
            If _database.GenericExecSqlNonQuery(_oComando, False, False, True, True) = False Then
                MessageBox.Show("Fábricante Não Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                ' The snapshot is rebuilt only here, after a successful insert. LerTabela rethrows
                ' its errors, so a failure there lands in the Catch below and makes Inserir return
                ' False even though the row was already stored.
                LerTabela()
                Return True
            End If
        Catch ex As Exception
            ' Any exception, from parameter building, the lookups or the database call, is shown
            ' with its message and turned into a False result.
            MessageBox.Show(ex.Message, "Erro Inserir", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        Finally
            ' The saved snapshot is refreshed only after a successful insert, so a save that did
            ' not go through still leaves the screen marked as changed.
            ' Closes the wait message opened above in every outcome.
            Auxiliar.FechaShow(_oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Records the current screen as the saved state in _sTabela. It uses raw, untrimmed Text, so
    ''' it does not match the trimmed values sent to the database, and a trailing space still counts
    ''' as a difference.
    ''' </summary>
    Private Sub LerTabela()
        Try
            ' The control values are joined with no separators. The order must stay identical to
            ' Lertela, or the two snapshots will differ even when nothing was edited.
            _sTabela = CodigoTextBox.Text & DescricaoTextBox.Text & RazaoTextBox.Text &
                       TipoFabComboBox.Text & CInternoTextBox.Text & EspecialidadeTextBox.Text &
                       FaxdddTextBox.Text & FaxNroTextBox.Text & TeldddTextBox.Text & TelNroTextBox.Text &
                       CeldddTextBox.Text & CelNroTextBox.Text & BancoTextBox.Text &
                       ContaCorrenteTextBox.Text & AgenciaTextBox.Text & CpfCnpjTextBox.Text & IeCcmTextBox.Text & OrgaoTextBox.Text &
                       EstadoTextBox.Text & EnderecoTextBox.Text & BairroTextBox.Text & CepTextBox.Text & CidadeTextBox.Text &
                       EstadoComboBox.Text & EmailTextBox.Text & SiteTextBox.Text & PrecoTextBox.Text &
                       ProgramaTextBox.Text & PedidoEnviarTextBox.Text & ParamEnviarTextBox.Text &
                       PedidoReceberTextBox.Text & ParamReceberTextBox.Text & NotaTextBox.Text

            ' Ten one-letter flags follow the text in a fixed order, using the same letters as the
            ' insert parameters. With every Sim button and both checkboxes checked the suffix is
            ' "STSSSSSSSS"; with nothing checked it is "NNNNNNNNNN".
            If PrecosimRadioButton.Checked Then
                _sTabela += "S"
            Else
                _sTabela += "N"
            End If

            ' Same four-way encoding as @FLAGCADASTRO, so this position holds T, C, A or N.
            If CadastroCheckBox.Checked And AtualizarCheckBox.Checked Then
                _sTabela += "T"
            ElseIf CadastroCheckBox.Checked And AtualizarCheckBox.Checked = False Then
                _sTabela += "C"
            ElseIf CadastroCheckBox.Checked = False And AtualizarCheckBox.Checked Then
                _sTabela += "A"
            Else
                _sTabela += "N"
            End If

            If PrecoCsimRadioButton.Checked Then
                _sTabela += "S"
            Else
                _sTabela += "N"
            End If

            If PedidoSimRadioButton.Checked Then
                _sTabela += "S"
            Else
                _sTabela += "N"
            End If

            If PedidoCsimRadioButton.Checked Then
                _sTabela += "S"
            Else
                _sTabela += "N"
            End If

            If NotaSimRadioButton.Checked Then
                _sTabela += "S"
            Else
                _sTabela += "N"
            End If

            If NotaCsimRadioButton.Checked Then
                _sTabela += "S"
            Else
                _sTabela += "N"
            End If

            If ConsignadoSimRadioButton.Checked Then
                _sTabela += "S"
            Else
                _sTabela += "N"
            End If

            If EstoqueSimRadioButton.Checked Then
                _sTabela += "S"
            Else
                _sTabela += "N"
            End If

            If TxtSimRadioButton.Checked Then
                _sTabela += "S"
            Else
                _sTabela += "N"
            End If

        Catch ex As Exception
            ' Errors are wrapped with a method label and rethrown, leaving the caller to decide
            ' how to report them.
            Throw New Exception("Erro LerTabela" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds _sTela from the current screen with exactly the same controls, order and flag letters
    ''' as LerTabela, so equal strings mean the screen matches the last saved state. Any change to
    ''' one of the two methods must be made in the other too.
    ''' </summary>
    Private Sub Lertela()
        Try
            _sTela = CodigoTextBox.Text & DescricaoTextBox.Text & RazaoTextBox.Text &
                    TipoFabComboBox.Text & CInternoTextBox.Text & EspecialidadeTextBox.Text &
                    FaxdddTextBox.Text & FaxNroTextBox.Text & TeldddTextBox.Text & TelNroTextBox.Text &
                    CeldddTextBox.Text & CelNroTextBox.Text & BancoTextBox.Text &
                    ContaCorrenteTextBox.Text & AgenciaTextBox.Text & CpfCnpjTextBox.Text & IeCcmTextBox.Text & OrgaoTextBox.Text &
                    EstadoTextBox.Text & EnderecoTextBox.Text & BairroTextBox.Text & CepTextBox.Text & CidadeTextBox.Text &
                    EstadoComboBox.Text & EmailTextBox.Text & SiteTextBox.Text & PrecoTextBox.Text &
                    ProgramaTextBox.Text & PedidoEnviarTextBox.Text & ParamEnviarTextBox.Text &
                    PedidoReceberTextBox.Text & ParamReceberTextBox.Text & NotaTextBox.Text

            If PrecosimRadioButton.Checked Then
                _sTela += "S"
            Else
                _sTela += "N"
            End If

            If CadastroCheckBox.Checked And AtualizarCheckBox.Checked Then
                _sTela += "T"
            ElseIf CadastroCheckBox.Checked And AtualizarCheckBox.Checked = False Then
                _sTela += "C"
            ElseIf CadastroCheckBox.Checked = False And AtualizarCheckBox.Checked Then
                _sTela += "A"
            Else
                _sTela += "N"
            End If

            If PrecoCsimRadioButton.Checked Then
                _sTela += "S"
            Else
                _sTela += "N"
            End If

            If PedidoSimRadioButton.Checked Then
                _sTela += "S"
            Else
                _sTela += "N"
            End If

            If PedidoCsimRadioButton.Checked Then
                _sTela += "S"
            Else
                _sTela += "N"
            End If

            If NotaSimRadioButton.Checked Then
                _sTela += "S"
            Else
                _sTela += "N"
            End If

            If NotaCsimRadioButton.Checked Then
                _sTela += "S"
            Else
                _sTela += "N"
            End If

            If ConsignadoSimRadioButton.Checked Then
                _sTela += "S"
            Else
                _sTela += "N"
            End If

            If EstoqueSimRadioButton.Checked Then
                _sTela += "S"
            Else
                _sTela += "N"
            End If

            If TxtSimRadioButton.Checked Then
                _sTela += "S"
            Else
                _sTela += "N"
            End If

        Catch ex As Exception
            ' Rethrown like LerTabela's errors; the label text reads "LerTela" even though the
            ' method is named Lertela.
            Throw New Exception("Erro LerTela" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Empties every text box and the state combo but leaves the radio buttons and checkboxes as
    ''' they are. Errors are shown to the user instead of propagating.
    ''' </summary>
    Private Sub LimpaTela()
        Try
            CodigoTextBox.Text = String.Empty
            DescricaoTextBox.Text = String.Empty
            RazaoTextBox.Text = String.Empty
            CInternoTextBox.Text = String.Empty
            EspecialidadeTextBox.Text = String.Empty
            FaxdddTextBox.Text = String.Empty
            FaxNroTextBox.Text = String.Empty
            TeldddTextBox.Text = String.Empty
            TelNroTextBox.Text = String.Empty
            CeldddTextBox.Text = String.Empty
            CelNroTextBox.Text = String.Empty
            BancoTextBox.Text = String.Empty
            ContaCorrenteTextBox.Text = String.Empty
            AgenciaTextBox.Text = String.Empty
            CpfCnpjTextBox.Text = String.Empty
            IeCcmTextBox.Text = String.Empty
            OrgaoTextBox.Text = String.Empty
            EstadoTextBox.Text = String.Empty
            EnderecoTextBox.Text = String.Empty
            BairroTextBox.Text = String.Empty
            CepTextBox.Text = String.Empty
            CidadeTextBox.Text = String.Empty
            EstadoComboBox.Text = String.Empty
            EmailTextBox.Text = String.Empty
            SiteTextBox.Text = String.Empty
            PrecoTextBox.Text = String.Empty
            PedidoEnviarTextBox.Text = String.Empty
            PedidoReceberTextBox.Text = String.Empty
            ProgramaTextBox.Text = String.Empty
            NotaTextBox.Text = String.Empty
            ParamEnviarTextBox.Text = String.Empty
            ParamReceberTextBox.Text = String.Empty

            ' The type combo is set by selecting its first item rather than clearing its text, and
            ' only when the list has items; with an empty list its text is left unchanged.
            If TipoFabComboBox.Items.Count > 0 Then
                TipoFabComboBox.SelectedIndex = 0
            End If
            TipoFabComboBox.Refresh()


            ' IniciaTela runs last, after every field has been cleared.
            IniciaTela()

        Catch ex As Exception
            ' Any failure while clearing, including one raised inside IniciaTela, ends here as a
            ' message box and is not rethrown.
            MessageBox.Show(ex.Message, "Limpa Tela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
