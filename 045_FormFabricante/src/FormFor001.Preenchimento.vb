' Loads one manufacturer row into the form and keeps the form's buttons in step with it. Preenche
' copies the DataRow held in _drFabricante into the text boxes, combo boxes, radio buttons and
' check boxes. Primeiro queries either the first manufacturer or the one whose code is typed in,
' lets the user choose when several rows come back, and then calls Preenche. VerificaBotao and
' VerificaCadastro read F4Button.Enabled; a disabled F4Button is treated as an unfinished
' registration. VerificaCodigo checks a typed code, or generates one, against the manufacturers
' already stored, using the shared _oComando and _database.
Imports Conexao.ADOSeven
Imports Almevik
Imports System.Math
Partial Public Class FormFor001
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' PreENCHE OS DADOS DO FORMULÁRIO
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Private Sub Preenche()
        ' _drFabricante must already point to a row that has every column read below. A missing
        ' column raises an exception, which is rethrown with the "Erro Preenche" prefix, so
        ' callers have to catch it.
        Dim sProduto As String = String.Empty
        Try

            ' ToString turns DBNull into an empty string, so a null column shows as a blank field
            ' instead of failing; Trim removes padding from fixed-width columns.
            CodigoTextBox.Text = Trim(_drFabricante("COD_FABRICANTE").ToString) 'PK
            DescricaoTextBox.Text = Trim(_drFabricante("DSC_FANTASIA").ToString)
            ' Unlike the plain text fields, the combo text is not the raw column value: it is
            ' whatever GetNomeTab returns for the stored code and the table name
            ' "TIPO_FABRICANTE".
            TipoFabComboBox.Text = ProPublicas.GetNomeTab(_drFabricante("COD_TIPO_FABRICANTE").ToString, "TIPO_FABRICANTE", "")
            RazaoTextBox.Text = Trim(_drFabricante("DSC_RAZAO").ToString)
            CInternoTextBox.Text = Trim(_drFabricante("COD_INTERNO").ToString)
            EspecialidadeTextBox.Text = Trim(_drFabricante("DSC_ESPECIALISTA").ToString)
            FaxdddTextBox.Text = Trim(_drFabricante("DDD_FAX").ToString)
            FaxNroTextBox.Text = Trim(_drFabricante("NRO_FAX").ToString)
            TeldddTextBox.Text = Trim(_drFabricante("DDD_TELEFONE").ToString)
            TelNroTextBox.Text = Trim(_drFabricante("NRO_TELEFONE").ToString)
            CeldddTextBox.Text = Trim(_drFabricante("DDD_CELULAR").ToString)
            CelNroTextBox.Text = Trim(_drFabricante("NRO_CELULAR").ToString)
            BancoTextBox.Text = Trim(_drFabricante("NRO_BANCO").ToString)
            ContaCorrenteTextBox.Text = Trim(_drFabricante("NRO_CONTA").ToString)
            AgenciaTextBox.Text = Trim(_drFabricante("NRO_AGENCIA").ToString)
            CpfCnpjTextBox.Text = Trim(_drFabricante("CNPJCPF").ToString)
            IeCcmTextBox.Text = Trim(_drFabricante("INSCRICAO_ESTADUAL").ToString)
            OrgaoTextBox.Text = Trim(_drFabricante("COD_ORGAO").ToString)
            EstadoTextBox.Text = Trim(_drFabricante("COD_ORGAOUF").ToString)
            EnderecoTextBox.Text = Trim(_drFabricante("DSC_ENDERECO").ToString)
            BairroTextBox.Text = Trim(_drFabricante("DSC_BAIRRO").ToString)
            CepTextBox.Text = Trim(_drFabricante("NRO_CEP").ToString)
            CidadeTextBox.Text = Trim(_drFabricante("DSC_MUNICIPIO").ToString)
            EstadoComboBox.Text = ProPublicas.GetNomeTab(_drFabricante("UF").ToString, "UF", "")
            EmailTextBox.Text = Trim(_drFabricante("DSC_EMAIL").ToString)
            SiteTextBox.Text = Trim(_drFabricante("DSC_SITE").ToString)
            PrecoTextBox.Text = Trim(_drFabricante("DSC_PRECO").ToString)
            ProgramaTextBox.Text = Trim(_drFabricante("DSC_PEDIDO_PROGRAMA").ToString)
            PedidoEnviarTextBox.Text = Trim(_drFabricante("DSC_PEDIDO_ENVIAR").ToString)
            PedidoReceberTextBox.Text = Trim(_drFabricante("DSC_PEDIDO_RECEBER").ToString)
            NotaTextBox.Text = Trim(_drFabricante("DSC_NOTA").ToString)
            ParamEnviarTextBox.Text = Trim(_drFabricante("DSC_PARAMETRO_ENVIAR").ToString)
            ParamReceberTextBox.Text = Trim(_drFabricante("DSC_PARAMETRO_RECEBER").ToString)

            ' Every S/N flag below follows the same rule: only an exact "S" selects the "sim"
            ' button. Null, "N", lowercase "s" or any other value selects the "nao" button. Both
            ' buttons are set each time so that nothing from the previously shown record remains.
            If _drFabricante("FLAG_PRECO") IsNot DBNull.Value AndAlso _drFabricante("FLAG_PRECO").ToString = "S" Then
                PrecosimRadioButton.Checked = True
                PreconaoRadioButton.Checked = False
            Else
                PreconaoRadioButton.Checked = True
                PrecosimRadioButton.Checked = False
            End If
            ' Both check boxes are reset to unchecked and black before FLAG_CADASTRO is read, so
            ' marks from an earlier record do not carry over. "T" marks both boxes in red, "C"
            ' marks only Cadastro, "A" marks only Atualizar, and null or any other value leaves
            ' both cleared.
            CadastroCheckBox.Checked = False
            CadastroCheckBox.ForeColor = Color.Black
            AtualizarCheckBox.Checked = False
            AtualizarCheckBox.ForeColor = Color.Black
            If _drFabricante("FLAG_CADASTRO") IsNot DBNull.Value Then
                If _drFabricante("FLAG_CADASTRO").ToString = "T" Then
                    CadastroCheckBox.Checked = True
                    CadastroCheckBox.ForeColor = Color.Red
                    AtualizarCheckBox.Checked = True
                    AtualizarCheckBox.ForeColor = Color.Red
                Else
                    If _drFabricante("FLAG_CADASTRO").ToString = "C" Then
                        CadastroCheckBox.Checked = True
                        CadastroCheckBox.ForeColor = Color.Red
                    Else
                        If _drFabricante("FLAG_CADASTRO").ToString = "A" Then
                            AtualizarCheckBox.Checked = True
                            AtualizarCheckBox.ForeColor = Color.Red
                        End If
                    End If
                End If
            End If
            If _drFabricante("FLAG_SISTEMA_PRECO") IsNot DBNull.Value AndAlso _drFabricante("FLAG_SISTEMA_PRECO").ToString = "S" Then
                PrecoCsimRadioButton.Checked = True
                PrecoCnaoRadioButton.Checked = False
            Else
                PrecoCnaoRadioButton.Checked = True
                PrecoCsimRadioButton.Checked = False
            End If
            If _drFabricante("FLAG_PEDIDO") IsNot DBNull.Value AndAlso _drFabricante("FLAG_PEDIDO").ToString = "S" Then
                PedidoSimRadioButton.Checked = True
                PedidoNaoRadioButton.Checked = False
            Else
                PedidoNaoRadioButton.Checked = True
                PedidoSimRadioButton.Checked = False
            End If
            If _drFabricante("FLAG_SISTEMA_PEDIDO") IsNot DBNull.Value AndAlso _drFabricante("FLAG_SISTEMA_PEDIDO").ToString = "S" Then
                PedidoCsimRadioButton.Checked = True
                PedidoCnaoRadioButton.Checked = False
            Else
                PedidoCnaoRadioButton.Checked = True
                PedidoCsimRadioButton.Checked = False
            End If
            If _drFabricante("FLAG_NOTA") IsNot DBNull.Value AndAlso _drFabricante("FLAG_NOTA").ToString = "S" Then
                NotaSimRadioButton.Checked = True
                NotaNaoRadioButton.Checked = False
            Else
                NotaNaoRadioButton.Checked = True
                NotaSimRadioButton.Checked = False
            End If
            If _drFabricante("FLAG_SISTEMA_NOTA") IsNot DBNull.Value AndAlso _drFabricante("FLAG_SISTEMA_NOTA").ToString = "S" Then
                NotaCsimRadioButton.Checked = True
                NotaCnaoRadioButton.Checked = False
            Else
                NotaCnaoRadioButton.Checked = True
                NotaCsimRadioButton.Checked = False
            End If
            ' The consignment flag also controls ProdutosButton, which is enabled only when
            ' FLAG_CONSIGNADO is "S".
            If _drFabricante("FLAG_CONSIGNADO") IsNot DBNull.Value AndAlso _drFabricante("FLAG_CONSIGNADO").ToString = "S" Then
                ConsignadoSimRadioButton.Checked = True
                ConsignadoNaoRadioButton.Checked = False
                ProdutosButton.Enabled = True
            Else
                ConsignadoNaoRadioButton.Checked = True
                ConsignadoSimRadioButton.Checked = False
                ProdutosButton.Enabled = False
            End If
            ' Only status "A" counts as active. An active record can be excluded but not
            ' activated, and any other status, including null, gives the reverse.
            If _drFabricante("STATUS_FABRICANTE") IsNot DBNull.Value AndAlso _drFabricante("STATUS_FABRICANTE").ToString = "A" Then
                StatusLabel.Text = "ATIVO"
                AtivaButton.Enabled = False
                ExcluirButton.Enabled = True
            Else
                StatusLabel.Text = "INATIVO"
                AtivaButton.Enabled = True
                ExcluirButton.Enabled = False
            End If
            ' A DataTable looks up column names without regard to case, so this reads the same
            ' column as the "COD_TIPO_FABRICANTE" test below. Type "O" shows "Especialidade" and
            ' also shows the internal code field, while every other type shows "Contato" and hides
            ' it.
            If _drFabricante("cod_tipo_fabricante").ToString() <> "O" Then
                EspecialidadeLabel.Text = "Contato"
            Else
                EspecialidadeLabel.Text = "Especialidade"
            End If

            If _drFabricante("COD_TIPO_FABRICANTE").ToString() = "O" Then
                CinternoLabel.Visible = True
                CInternoTextBox.Visible = True
            Else
                CinternoLabel.Visible = False
                CInternoTextBox.Visible = False
            End If
            ' Only the "sim" button is written here. Setting it to False does not select any other
            ' button in this code.
            If _drFabricante("FLAG_ESTOQUE") IsNot DBNull.Value AndAlso _drFabricante("FLAG_ESTOQUE").ToString = "S" Then
                EstoqueSimRadioButton.Checked = True
            Else
                EstoqueSimRadioButton.Checked = False
            End If

            If _drFabricante("FLAG_PEDIDO_TXT") IsNot DBNull.Value AndAlso _drFabricante("FLAG_PEDIDO_TXT").ToString = "S" Then
                TxtSimRadioButton.Checked = True
                TxtNaoRadioButton.Checked = False
            Else
                TxtSimRadioButton.Checked = False
                TxtNaoRadioButton.Checked = True
            End If


            ' LerTabela runs after every field is filled. The code box is then locked so the key
            ' of the loaded record cannot be edited, and focus moves to the description.
            LerTabela()
            CodigoTextBox.Enabled = False
            DescricaoTextBox.Select()

        Catch ex As Exception

            ' Only the message of the original exception goes into the new one. Primeiro shows
            ' that message in a message box.
            Throw New Exception("Erro Preenche" & vbCrLf & ex.Message)

        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------------------------------
    Private Sub Primeiro(ByVal bprimeiro As Boolean)

        ' bEnable is always True here, so the inner Select always takes its single branch.
        Dim bEnable As Boolean = True

        ' A new DataTable is created on each call so that rows from an earlier query are not mixed
        ' with this read.
        _dtTable = New DataTable

        Try

            ' When bprimeiro is True, the generic query is narrowed to its first record. Otherwise
            ' it searches by the trimmed typed code; for example, " 12 " is sent as "12".
            Select Case bprimeiro

                Case True

                    Select Case bEnable

                        Case True

                            ' String.Replace is case-sensitive and changes every "SELECT" in the
                            ' command text, so each one becomes " SELECT TOP 1 ".
                            _oComando.CommandText = CommandFabricante.Fabricante("", "C"c, "", _bPessoas).Replace("SELECT", " SELECT TOP 1 ")
                    End Select

                Case Else
                    _oComando.CommandText = CommandFabricante.Fabricante(Trim(CodigoTextBox.Text), "C"c, "", _bPessoas)

            End Select

            ' The connection is attached after the command text is set and before the read that
            ' uses both.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            ' When the read succeeds, the row count decides the path. More than one row opens the
            ' browser, exactly one row is loaded directly, and zero rows hand off to
            ' F4Button_Click. When the read fails, LerTabela runs first and then F4Button_Click.
            If _database.GenericReadSql(_dtTable, _oComando, "Fabricante", Nothing, True) Then
                If _dtTable.Rows.Count > 1 Then
                    Dim drEscolhido As DataRow = _oBrowser.BrowseTable(_dtTable, "FABRICANTE", "F", False, False, False, True, True, False, False)
                    ' If the browser returns Nothing, _drFabricante and the form keep the record
                    ' that was shown before.
                    If drEscolhido IsNot Nothing Then
                        _drFabricante = drEscolhido
                        Preenche()
                    End If
                Else
                    If _dtTable.Rows.Count = 1 Then
                        _drFabricante = _dtTable.Rows(0)
                        Preenche()

                    Else
                        ' F4Button_Click is invoked with placeholder sender and arguments, and
                        ' Exit Sub returns at once.
                        Call F4Button_Click(New Object, New EventArgs)
                        Exit Sub
                    End If
                End If
            Else
                LerTabela()
                Call F4Button_Click(New Object, New EventArgs)
                Exit Sub
            End If

        Catch ex As Exception

            ' Errors from this method, including those rethrown by Preenche, end here in a message
            ' box and are not passed to the caller.
            MessageBox.Show(ex.Message, "Erro Primeiro", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub
    '---------------------------------------------------------------------------------------------------------------------------------
    Private Sub VerificaBotao()
        Try
            ' These three buttons copy F4Button's enabled state. When this runs after Preenche, it
            ' replaces the consignment-based ProdutosButton state that Preenche set.
            DescontoButton.Enabled = F4Button.Enabled
            F5Button.Enabled = F4Button.Enabled
            ProdutosButton.Enabled = F4Button.Enabled
            ' Only when F4Button is enabled and a record is loaded is one of Excluir or Ativa
            ' enabled, chosen by status. The other button, and both buttons when F4Button is
            ' disabled, keep their current state.
            If F4Button.Enabled = True Then
                If _drFabricante IsNot Nothing Then
                    If _drFabricante("STATUS_FABRICANTE").ToString = "A" Then
                        ExcluirButton.Enabled = F4Button.Enabled
                    Else
                        AtivaButton.Enabled = F4Button.Enabled
                    End If
                End If
            End If
        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro VerificaBotoes", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    '----------------------------------------------------------------------------------------------------------------------------------
    Private Function VerificaCadastro() As Boolean
        Try
            ' Returns True when no registration is pending or when the user confirms the cancel.
            ' Returns False when the user declines or an error occurs.
            VerificaCadastro = True
            If F4Button.Enabled = False Then
                If MessageBox.Show("Cancela  Cadastro de Fabricante ?", "Atenção", _
                 MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' F4Button is re-enabled before reloading. The form then shows the loaded
                    ' record again, or fetches the first record if none is loaded.
                    F4Button.Enabled = True
                    If _drFabricante IsNot Nothing Then
                        Preenche()
                    Else
                        Call Primeiro(True)
                    End If
                Else
                    VerificaCadastro = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaCadastro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            VerificaCadastro = False
        End Try
    End Function
    '----------------------------------------------------------------------------------------------------------------------------------
    Private Function VerificaCodigo(ByVal bAuto As Boolean) As Boolean

        ' Returns True only when the code left in CodigoTextBox matches no stored manufacturer.
        Dim dtTable As New DataTable
        Dim sAuxiliar As String = String.Empty
        Try

            VerificaCodigo = False

            ' In automatic mode, each pass takes a new value from CodMaxFabricante(1) and repeats
            ' until that value is free. In manual mode, the loop exits after a single check.
            Do

                If bAuto Then

                    ' An alert is shown while the code query runs. It is closed after the read and
                    ' again in Finally.
                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.lblMSG.Text = "Selecionando Código."
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    _oComando.CommandText = CommandFabricante.CodMaxFabricante(1)
                    dtTable = New DataTable
                    If _database.GenericReadSql(dtTable, _oComando, "Codigo", Nothing, True) Then
                        If dtTable.Rows.Count > 0 Then
                            ' The first row's COD_FABRICANTE is placed in the box. If the read
                            ' fails or returns no rows, the code starts at "1".
                            CodigoTextBox.Text = dtTable.Rows(0).Item("COD_FABRICANTE")
                        Else
                            CodigoTextBox.Text = "1"
                        End If
                    Else
                        CodigoTextBox.Text = "1"
                    End If
                    Auxiliares.Auxiliar.FechaShow(_oMsg)

                Else
                    ' In manual mode, a blank code is rejected immediately and focus returns to
                    ' the code box.
                    If Trim(CodigoTextBox.Text) = String.Empty Then
                        MessageBox.Show("Código de Fabricante Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        CodigoTextBox.Select()
                        VerificaCodigo = False
                        Exit Function
                    End If

                End If

                dtTable = New DataTable
                ' Any row returned for this code means the code is taken. A failed read is treated
                ' as a free code.
                _oComando.CommandText = CommandFabricante.Fabricante(Trim(CodigoTextBox.Text), "S"c, "", False)
                If _database.GenericReadSql(dtTable, _oComando, "Fabricante", Nothing, True) Then
                    If dtTable.Rows.Count > 0 Then
                        If Not bAuto Then
                            ' Only manual mode tells the user which manufacturer already owns the
                            ' code; automatic mode retries silently.
                            MessageBox.Show("Código Já Utilizado Para " & dtTable.Rows(0).Item("DSC_FANTASIA").ToString & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                        VerificaCodigo = False
                    Else
                        VerificaCodigo = True
                    End If
                Else
                    VerificaCodigo = True
                End If
                ' A taken code in manual mode leaves the loop with False instead of looping on the
                ' same typed value.
                If Not (VerificaCodigo) AndAlso Not (bAuto) Then
                    Exit Do
                End If

            Loop Until (VerificaCodigo)

        Catch ex As Exception

            ' After an exception, the function returns the last value assigned to VerificaCodigo,
            ' which is False unless a check had already passed.
            MessageBox.Show(ex.Message, "Erro VerificaCodigo", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            ' FechaShow runs on every exit path, including the early exit for a blank code and
            ' manual calls that opened no alert.
            Auxiliares.Auxiliar.FechaShow(_oMsg)

        End Try
    End Function
    '---------------------------------------------------------------------------------------------------------------------------------
End Class
