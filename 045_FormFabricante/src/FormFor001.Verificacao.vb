' Compares the edited screen fields of FormFor001 against the stored fabricante row in
' _drFabricante and confirms saving before Atualizar is called. It also holds keyboard handlers
' for the form's inputs. Typing in a field resets its highlight colour to white. Some fields
' accept only digits, or digits plus a few separators. Enter moves focus to the next control.
' Several text boxes are wired to more than one KeyPress handler here (for example CodigoTextBox
' gets both Campos_KeyPress and CodigoTextBox_KeyPress), so one keystroke both clears the colour
' and passes through a character filter.
Imports DaoDados
Imports Auxiliares
Imports Conexao
Imports Almevik

Partial Public Class FormFor001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a change report with one line per field whose screen value differs from the stored
    ''' row, each line giving the old value, then the new value, ending in vbCrLf. The result is an
    ''' empty string when nothing differs. For example, if DSC_FANTASIA holds "ACME" and
    ''' DescricaoTextBox shows "ACM", the result gains " Descrição ACME Alterada Para ACM" plus a
    ''' line break.
    ''' </summary>
    Private Function VerificaTela() As String
        ' Starts empty so every check can simply append, and so an unchanged screen returns an
        ' empty string.
        VerificaTela = String.Empty
        ' The flag variables start as Nothing, which for Char is Chr(0). Each is overwritten with
        ' "S" or "N" before it is compared.
        Dim StatusPreco As Char = Nothing
        Dim StatusPreco_Sistema As Char = Nothing
        Dim StatusPedido As Char = Nothing
        Dim StatusPedido_Sistema As Char = Nothing
        Dim StatusNota As Char = Nothing
        Dim StatusNota_Sistema As Char = Nothing
        Dim StatusConsignado As Char = Nothing
        Try

            ' Only the stored value is trimmed, not the box text. Trailing spaces typed into a box
            ' therefore count as a change, while trailing spaces padding the stored column do not.
            If CodigoTextBox.Text <> Trim(_drFabricante("COD_FABRICANTE")) Then
                VerificaTela = VerificaTela & " Código  " & Trim(_drFabricante("COD_FABRICANTE")) & " Alterado Para " & CodigoTextBox.Text & vbCrLf
            End If
            If DescricaoTextBox.Text <> Trim(_drFabricante("DSC_FANTASIA")) Then
                VerificaTela = VerificaTela & " Descrição " & Trim(_drFabricante("DSC_FANTASIA")) & " Alterada Para " & DescricaoTextBox.Text & vbCrLf
            End If
            ' The combo shows a name, not the stored code. The code in COD_TIPO_FABRICANTE is
            ' turned into text with ProPublicas.GetNomeTab for the TIPO_FABRICANTE table, and that
            ' text is compared with the combo's text.
            If Not (TipoFabComboBox.Text = ProPublicas.GetNomeTab(_drFabricante("COD_TIPO_FABRICANTE").ToString, "TIPO_FABRICANTE", "")) Then
                VerificaTela = VerificaTela & " Tipo do Fabricante  " & ProPublicas.GetNomeTab(_drFabricante("COD_TIPO_FABRICANTE").ToString, "TIPO_FABRICANTE", "") & " Alterado Para " & TipoFabComboBox.Text & vbCrLf
            End If
            If RazaoTextBox.Text <> Trim(_drFabricante("DSC_RAZAO")) Then
                VerificaTela = VerificaTela & " Razão Social " & Trim(_drFabricante("DSC_RAZAO")) & " Alterada Para " & RazaoTextBox.Text & vbCrLf
            End If
            ' Columns read through .ToString turn a database null into an empty string, so an
            ' empty box matches a null column and no change is reported.
            If CInternoTextBox.Text <> Trim(_drFabricante("COD_INTERNO").ToString) Then
                VerificaTela = VerificaTela & " Código Interno " & Trim(_drFabricante("COD_INTERNO").ToString) & " Alterado Para " & CInternoTextBox.Text & vbCrLf
            End If
            If EspecialidadeTextBox.Text <> Trim(_drFabricante("DSC_ESPECIALISTA")) Then
                VerificaTela = VerificaTela & " Especialidade " & Trim(_drFabricante("DSC_ESPECIALISTA")) & " Alterada Para  " & EspecialidadeTextBox.Text & vbCrLf
            End If
            If FaxdddTextBox.Text <> Trim(_drFabricante("DDD_FAX").ToString) Then
                VerificaTela = VerificaTela & " DDD do Fax " & Trim(_drFabricante("DDD_FAX").ToString) & " Alterado Para  " & FaxdddTextBox.Text & vbCrLf
            End If
            If FaxNroTextBox.Text <> Trim(_drFabricante("NRO_FAX").ToString) Then
                VerificaTela = VerificaTela & " Número do Fax " & Trim(_drFabricante("NRO_FAX").ToString) & " Alterado Para " & FaxNroTextBox.Text & vbCrLf
            End If
            If TeldddTextBox.Text <> Trim(_drFabricante("DDD_TELEFONE").ToString) Then
                VerificaTela = VerificaTela & " DDD do Telefone " & Trim(_drFabricante("DDD_TELEFONE").ToString) & " Alterado Para  " & TeldddTextBox.Text & vbCrLf
            End If
            If TelNroTextBox.Text <> Trim(_drFabricante("NRO_TELEFONE").ToString) Then
                VerificaTela = VerificaTela & " Número do Telefone " & Trim(_drFabricante("NRO_TELEFONE").ToString) & " Alterado Para " & TelNroTextBox.Text & vbCrLf
            End If
            If CeldddTextBox.Text <> Trim(_drFabricante("DDD_CELULAR").ToString) Then
                VerificaTela = VerificaTela & " DDD do Celular " & Trim(_drFabricante("DDD_CELULAR").ToString) & " Alterado Para  " & CeldddTextBox.Text & vbCrLf
            End If
            If CelNroTextBox.Text <> Trim(_drFabricante("NRO_CELULAR").ToString) Then
                VerificaTela = VerificaTela & " Número de Celular " & Trim(_drFabricante("NRO_CELULAR").ToString) & " Alterado Para  " & CelNroTextBox.Text & vbCrLf
            End If
            If BancoTextBox.Text <> Trim(_drFabricante("NRO_BANCO").ToString) Then
                VerificaTela = VerificaTela & " Banco  " & Trim(_drFabricante("NRO_BANCO").ToString) & " Alterado Para  " & BancoTextBox.Text & vbCrLf
            End If
            If ContaCorrenteTextBox.Text <> Trim(_drFabricante("NRO_CONTA").ToString) Then
                VerificaTela = VerificaTela & " Conta Corrente " & Trim(_drFabricante("NRO_CONTA").ToString) & " Alterada Para  " & ContaCorrenteTextBox.Text & vbCrLf
            End If
            If AgenciaTextBox.Text <> Trim(_drFabricante("NRO_AGENCIA").ToString) Then
                VerificaTela = VerificaTela & " Agência       " & Trim(_drFabricante("NRO_AGENCIA").ToString) & " Alterada Para " & AgenciaTextBox.Text & vbCrLf
            End If
            If CpfCnpjTextBox.Text <> Trim(_drFabricante("CNPJCPF").ToString) Then
                VerificaTela = VerificaTela & " Cnpf/Cpf  " & Trim(_drFabricante("CNPJCPF").ToString) & " Alterado Para  " & CpfCnpjTextBox.Text & vbCrLf
            End If
            If IeCcmTextBox.Text <> Trim(_drFabricante("INSCRICAO_ESTADUAL").ToString) Then
                VerificaTela = VerificaTela & " Inscrição Estadual " & Trim(_drFabricante("INSCRICAO_ESTADUAL").ToString) & " Alterada Para " & IeCcmTextBox.Text & vbCrLf
            End If
            If OrgaoTextBox.Text <> Trim(_drFabricante("COD_ORGAO").ToString) Then
                VerificaTela = VerificaTela & " Órgão  " & Trim(_drFabricante("COD_ORGAO").ToString) & " Alterado Para " & OrgaoTextBox.Text & vbCrLf
            End If
            If EstadoTextBox.Text <> Trim(_drFabricante("COD_ORGAOUF").ToString) Then
                VerificaTela = VerificaTela & " UF " & Trim(_drFabricante("COD_ORGAOUF").ToString) & " Alterado Para " & EstadoTextBox.Text & vbCrLf
            End If
            If EnderecoTextBox.Text <> Trim(_drFabricante("DSC_ENDERECO").ToString) Then
                VerificaTela = VerificaTela & " Endereço " & Trim(_drFabricante("DSC_ENDERECO").ToString) & " Alterado Para " & EnderecoTextBox.Text & vbCrLf
            End If
            If BairroTextBox.Text <> Trim(_drFabricante("DSC_BAIRRO").ToString) Then
                VerificaTela = VerificaTela & " Bairro " & Trim(_drFabricante("DSC_BAIRRO").ToString) & " Alterado Para " & BairroTextBox.Text & vbCrLf
            End If
            If CepTextBox.Text <> Trim(_drFabricante("NRO_CEP").ToString) Then
                VerificaTela = VerificaTela & " Cep " & Trim(_drFabricante("NRO_CEP").ToString) & " Alterado Para" & CepTextBox.Text & vbCrLf
            End If
            If CidadeTextBox.Text <> Trim(_drFabricante("DSC_MUNICIPIO").ToString) Then
                VerificaTela = VerificaTela & " Cidade " & Trim(_drFabricante("DSC_MUNICIPIO").ToString) & " Alterada Para " & CidadeTextBox.Text & vbCrLf
            End If
            ' Same name-lookup comparison as the fabricante type, here using the UF table for the
            ' state combo.
            If Not (EstadoComboBox.Text = ProPublicas.GetNomeTab(_drFabricante("UF").ToString, "UF", "")) Then
                VerificaTela = VerificaTela & " Estado " & ProPublicas.GetNomeTab(_drFabricante("UF").ToString, "UF", "") & " Alterado Para " & EstadoComboBox.Text & vbCrLf
            End If
            If EmailTextBox.Text <> Trim(_drFabricante("DSC_EMAIL").ToString) Then
                VerificaTela = VerificaTela & " Email " & Trim(_drFabricante("DSC_EMAIL").ToString) & " Alterado Para" & EmailTextBox.Text & vbCrLf
            End If
            If SiteTextBox.Text <> Trim(_drFabricante("DSC_SITE").ToString) Then
                VerificaTela = VerificaTela & " Site " & Trim(_drFabricante("DSC_SITE").ToString) & " Alterado Para" & SiteTextBox.Text & vbCrLf
            End If
            If PrecoTextBox.Text <> Trim(_drFabricante("DSC_PRECO").ToString) Then
                VerificaTela = VerificaTela & " Caminho Preço " & Trim(_drFabricante("DSC_PRECO").ToString) & " Alterado Para" & PrecoTextBox.Text & vbCrLf
            End If
            If PedidoEnviarTextBox.Text <> Trim(_drFabricante("DSC_PEDIDO_ENVIAR").ToString) Then
                VerificaTela = VerificaTela & " Caminho Pedido Enviar  " & Trim(_drFabricante("DSC_PEDIDO_ENVIAR").ToString) & " Alterado Para " & PedidoEnviarTextBox.Text & vbCrLf
            End If
            If ParamEnviarTextBox.Text <> Trim(_drFabricante("DSC_PARAMETRO_ENVIAR").ToString) Then
                VerificaTela = VerificaTela & " Caminho Parametro Enviar  " & Trim(_drFabricante("DSC_PARAMETRO_ENVIAR").ToString) & " Alterado Para " & ParamEnviarTextBox.Text & vbCrLf
            End If
            If PedidoReceberTextBox.Text <> Trim(_drFabricante("DSC_PEDIDO_RECEBER").ToString) Then
                VerificaTela = VerificaTela & " Caminho Pedido Receber " & Trim(_drFabricante("DSC_PEDIDO_RECEBER").ToString) & " Alterado Para " & PedidoReceberTextBox.Text & vbCrLf
            End If
            If ParamReceberTextBox.Text <> Trim(_drFabricante("DSC_PARAMETRO_RECEBER").ToString) Then
                VerificaTela = VerificaTela & " Caminho Parametro Receber  " & Trim(_drFabricante("DSC_PARAMETRO_RECEBER").ToString) & " Alterado Para " & ParamReceberTextBox.Text & vbCrLf
            End If
            If NotaTextBox.Text <> Trim(_drFabricante("DSC_NOTA").ToString) Then
                VerificaTela = VerificaTela & " Caminho Nota " & Trim(_drFabricante("DSC_NOTA").ToString) & " Alterado Para  " & NotaTextBox.Text & vbCrLf
            End If
            ' Only the "sim" button of each pair is read: if it is not checked the flag becomes
            ' "N", whatever the "não" button shows. Any stored flag value other than exactly "S"
            ' or "N" is therefore always reported as changed.
            If PrecosimRadioButton.Checked = True Then
                StatusPreco = "S"
            Else
                StatusPreco = "N"
            End If
            ' Compares a Char with a row column of type Object, which relies on late-bound
            ' comparison (Option Strict Off).
            If Not (StatusPreco = _drFabricante("FLAG_PRECO")) Then
                VerificaTela = VerificaTela & " Preço  " & _drFabricante("FLAG_PRECO") & " Alterado Para" & StatusPreco & vbCrLf
            End If
            If PrecoCsimRadioButton.Checked = True Then
                StatusPreco_Sistema = "S"
            Else
                StatusPreco_Sistema = "N"
            End If
            If Not (StatusPreco_Sistema = _drFabricante("FLAG_SISTEMA_PRECO")) Then
                VerificaTela = VerificaTela & " Preço Sistema " & _drFabricante("FLAG_SISTEMA_PRECO").ToString & " Alterado Para " & StatusPreco_Sistema & vbCrLf
            End If

            ' The pedido flag is checked before StatusPedido is reused for the TXT flag below;
            ' reversing these blocks would compare FLAG_PEDIDO against the TXT radio choice.
            If PedidoSimRadioButton.Checked = True Then
                StatusPedido = "S"
            Else
                StatusPedido = "N"
            End If
            If Not (StatusPedido = _drFabricante("FLAG_PEDIDO")) Then
                VerificaTela = VerificaTela & " Pedido " & _drFabricante("FLAG_PEDIDO").ToString & " Alterado Para" & StatusPedido & vbCrLf
            End If
            ' StatusPedido is overwritten here for FLAG_PEDIDO_TXT; its earlier value has already
            ' been used.
            If TxtSimRadioButton.Checked = True Then
                StatusPedido = "S"
            Else
                StatusPedido = "N"
            End If
            If Not (StatusPedido = _drFabricante("FLAG_PEDIDO_TXT")) Then
                VerificaTela = VerificaTela & " Txt no Pedido " & _drFabricante("FLAG_PEDIDO_TXT").ToString & " Alterado Para" & StatusPedido & vbCrLf
            End If
            If PedidoCsimRadioButton.Checked = True Then
                StatusPedido_Sistema = "S"
            Else
                StatusPedido_Sistema = "N"
            End If
            If Not (StatusPedido_Sistema = _drFabricante("FLAG_SISTEMA_PEDIDO")) Then
                VerificaTela = VerificaTela & " Pedido Sistema  " & _drFabricante("FLAG_SISTEMA_PEDIDO").ToString & " Alterado Para   " & StatusPedido_Sistema & vbCrLf
            End If
            If NotaSimRadioButton.Checked = True Then
                StatusNota = "S"
            Else
                StatusNota = "N"
            End If
            If Not (StatusNota = _drFabricante("FLAG_NOTA")) Then
                VerificaTela = VerificaTela & " Nota  " & _drFabricante("FLAG_NOTA").ToString & " Alterada Para  " & StatusNota & vbCrLf
            End If
            If NotaCsimRadioButton.Checked = True Then
                StatusNota_Sistema = "S"
            Else
                StatusNota_Sistema = "N"
            End If
            If Not (StatusNota_Sistema = _drFabricante("FLAG_SISTEMA_NOTA")) Then
                VerificaTela = VerificaTela & " Nota Sistema " & _drFabricante("FLAG_SISTEMA_NOTA") & " Alterada Para  " & StatusNota_Sistema & vbCrLf
            End If
            ' Consignado follows the same S/N rule. The Estoque radio buttons are not compared
            ' anywhere in this method.
            If ConsignadoSimRadioButton.Checked = True Then
                StatusConsignado = "S"
            Else
                StatusConsignado = "N"
            End If
            If Not (StatusConsignado = _drFabricante("FLAG_CONSIGNADO")) Then
                VerificaTela = VerificaTela & " Consignado  " & _drFabricante("FLAG_CONSIGNADO").ToString & " Alterado Para  " & StatusConsignado & vbCrLf
            End If
            ' Unlike the other text fields, the stored program value is not trimmed, so trailing
            ' spaces in the column show up as a difference.
            If Not (ProgramaTextBox.Text = _drFabricante("DSC_PEDIDO_PROGRAMA").ToString) Then
                VerificaTela = VerificaTela & " Programa " & _drFabricante("DSC_PEDIDO_PROGRAMA").ToString & " Alterado Para " & ProgramaTextBox.Text & vbCrLf
            End If

            ' A blank status label skips the check; otherwise only its first character is
            ' compared. For example, a label reading "Ativo" is compared as "A" against
            ' STATUS_FABRICANTE.
            If Trim(StatusLabel.Text) <> String.Empty Then
                If Not (StatusLabel.Text.Substring(0, 1) = _drFabricante("STATUS_FABRICANTE")) Then
                    VerificaTela = VerificaTela & " Status " & _drFabricante("STATUS_FABRICANTE").ToString & " Alterado Para " & StatusLabel.Text.Substring(0, 1) & vbCrLf
                End If
            End If
        Catch ex As Exception
            ' On an exception the message is appended to the changes found so far instead of
            ' discarding them, so the result is non-empty even if no field differed.
            VerificaTela = VerificaTela & "Erro " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Calls Lertela and then compares _sTela with _sTabela. Only when they differ does it ask for
    ''' confirmation, and only a Yes answer calls Atualizar. No and Cancel leave the data untouched,
    ''' and the VerificaTela report is not used here.
    ''' </summary>
    Private Sub VerMudanca()
        ' Any exception raised in this block, including one from Atualizar, is shown in an error
        ' message.
        Try
            Call Lertela()
            If _sTela <> _sTabela Then
                ' Button3 is Cancel, so pressing Enter on the prompt neither saves nor does
                ' anything else.
                If MessageBox.Show("Confirma Alterações ? ", "Atenção", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3) = Windows.Forms.DialogResult.Yes Then
                    ' Atualizar returns a Boolean; False produces the support message, while an
                    ' exception is shown by the Catch below.
                    If Not Atualizar() Then
                        MessageBox.Show("Não Foi Possivel Efetuar Atualização ! " & vbCrLf & "Entre em Contato Com Seu Suporte !.", "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerMudanca", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


#Region "Miscelanea"

    ''' <summary>
    ''' Any character typed into one of these fields resets its background to white, clearing a
    ''' highlight colour that may have been set on it. sender is an Object, so BackColor is reached
    ''' through late binding.
    ''' </summary>
    Private Sub Campos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles EspecialidadeTextBox.KeyPress, NotaTextBox.KeyPress, CInternoTextBox.KeyPress, RazaoTextBox.KeyPress, CodigoTextBox.KeyPress, PedidoReceberTextBox.KeyPress, PedidoEnviarTextBox.KeyPress, PrecoTextBox.KeyPress, FaxdddTextBox.KeyPress, FaxNroTextBox.KeyPress, TelNroTextBox.KeyPress, TeldddTextBox.KeyPress, CelNroTextBox.KeyPress, CeldddTextBox.KeyPress, BancoTextBox.KeyPress, ContaCorrenteTextBox.KeyPress, AgenciaTextBox.KeyPress, CpfCnpjTextBox.KeyPress, IeCcmTextBox.KeyPress, OrgaoTextBox.KeyPress, EstadoTextBox.KeyPress, CepTextBox.KeyPress, BairroTextBox.KeyPress, EnderecoTextBox.KeyPress, CidadeTextBox.KeyPress, EmailTextBox.KeyPress, SiteTextBox.KeyPress, DescricaoTextBox.KeyPress, ProgramaTextBox.KeyPress, ParamEnviarTextBox.KeyPress, ParamReceberTextBox.KeyPress
        Try
            ' Compares before assigning, so the colour is set only when it actually differs.
            If CType(sender.BackColor, Color) <> Color.White Then
                sender.BackColor = Color.White
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Digit filter for the fax DDD, mobile DDD and bank fields. Enter (Chr(13)) falls into an
    ''' empty Select and is left alone. Any other key passes only if it is a digit or a control
    ''' character such as Backspace.
    ''' </summary>
    Private Sub CeldddTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles FaxdddTextBox.KeyPress, CeldddTextBox.KeyPress, BancoTextBox.KeyPress
        Try
            ' Enter_KeyDown does not suppress the key, so Chr(13) still arrives here and must be
            ' let through rather than rejected as a non-digit.
            If e.KeyChar = Chr(13) Then
                Select Case sender.name
                    Case "CeldddTextBox"
                    Case "FaxdddTextBox"
                    Case "BancoTextBox"

                End Select
            Else
                ' Setting e.Handled drops the character before it reaches the box. For example,
                ' "1a2" typed into BancoTextBox leaves "12". The filter acts only on typed
                ' characters. Any exception in this handler is swallowed, leaving e.Handled as it
                ' was.
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    'Codigo para setar o teclado como se fosse a tecla tab
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles PedidoCnaoRadioButton.KeyDown, NotaCnaoRadioButton.KeyDown, NotaCsimRadioButton.KeyDown, PrecoCsimRadioButton.KeyDown, EspecialidadeTextBox.KeyDown, NotaNaoRadioButton.KeyDown, PedidoNaoRadioButton.KeyDown, PedidoSimRadioButton.KeyDown, PedidoCsimRadioButton.KeyDown, NotaSimRadioButton.KeyDown, EstoqueNaoRadioButton.KeyDown, EstoqueSimRadioButton.KeyDown, ConsignadoNaoRadioButton.KeyDown, ConsignadoSimRadioButton.KeyDown, PrecoCnaoRadioButton.KeyDown, NotaTextBox.KeyDown, CInternoTextBox.KeyDown, RazaoTextBox.KeyDown, TipoFabComboBox.KeyDown, CodigoTextBox.KeyDown, PedidoReceberTextBox.KeyDown, PedidoEnviarTextBox.KeyDown, PrecoTextBox.KeyDown, PreconaoRadioButton.KeyDown, PrecosimRadioButton.KeyDown, FaxdddTextBox.KeyDown, FaxNroTextBox.KeyDown, TelNroTextBox.KeyDown, TeldddTextBox.KeyDown, CelNroTextBox.KeyDown, CeldddTextBox.KeyDown, BancoTextBox.KeyDown, ContaCorrenteTextBox.KeyDown, AgenciaTextBox.KeyDown, CpfCnpjTextBox.KeyDown, IeCcmTextBox.KeyDown, OrgaoTextBox.KeyDown, EstadoTextBox.KeyDown, CepTextBox.KeyDown, BairroTextBox.KeyDown, EnderecoTextBox.KeyDown, CidadeTextBox.KeyDown, EstadoComboBox.KeyDown, EmailTextBox.KeyDown, SiteTextBox.KeyDown, DescricaoTextBox.KeyDown, CadastroCheckBox.KeyDown, AtualizarCheckBox.KeyDown, ProgramaTextBox.KeyDown, TxtNaoRadioButton.KeyDown, TxtSimRadioButton.KeyDown, ParamEnviarTextBox.KeyDown, ParamReceberTextBox.KeyDown
        ' Enter moves focus the same way Tab does. The call's arguments are forward, tab-stop
        ' controls only, nested containers included, and wrap from the last control to the first.
        ' It starts from ActiveControl rather than from sender. The key is not suppressed, so
        ' KeyPress handlers still receive Chr(13).
        If e.KeyValue = Keys.Enter Then
            Me.SelectNextControl(ActiveControl, True, True, True, True)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Filter for code, phone number, account, branch, CPF/CNPJ and CEP fields. Enter passes
    ''' through an empty Select, exactly as in CeldddTextBox_KeyPress. Other keys must be a digit, a
    ''' control character or "-", and CpfCnpjTextBox additionally accepts "." and "/".
    ''' </summary>
    Private Sub CodigoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CodigoTextBox.KeyPress, FaxNroTextBox.KeyPress, TelNroTextBox.KeyPress, CelNroTextBox.KeyPress, ContaCorrenteTextBox.KeyPress, AgenciaTextBox.KeyPress, CpfCnpjTextBox.KeyPress, CepTextBox.KeyPress
        Try
            ' Chr(13) is checked first so Enter is never treated as an invalid character; focus
            ' movement is left to Enter_KeyDown.
            If e.KeyChar = Chr(13) Then
                Select Case sender.Name
                    Case "CodigoTextBox"
                    Case "FaxNroTextBox"
                    Case "TelNroTextBox"
                    Case "CelNroTextBox"

                    Case "ContaCorrenteTextBox"
                    Case "CpfCnpjTextBox"
                    Case "CepTextBox"
                    Case "AgenciaTextBox"
                End Select
            Else
                ' A character reaches the inner test only if it is not a digit, not a control
                ' character and not "-". For example, in CepTextBox "01234-567" is accepted whole,
                ' but a "." is dropped.
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" Then
                    ' CpfCnpjTextBox gets two extra separators so masked input such as
                    ' "12.345.678/0001-90" or "123.456.789-00" can be typed. Every other field in
                    ' this handler rejects them.
                    If sender.name = "CpfCnpjTextBox" Then
                        If e.KeyChar <> "." AndAlso e.KeyChar <> "/" Then
                            e.Handled = True
                        End If
                    Else
                        e.Handled = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' Unlike CeldddTextBox_KeyPress, an exception here is shown to the user rather than
            ' ignored.
            MessageBox.Show(ex.Message, "Erro CodigoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
