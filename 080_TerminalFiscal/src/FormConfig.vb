' Lets the user pick and confirm the device of one kind (scale, cash drawer or cheque printer) and
' the port it uses, with the kind set in _sTipo before the form loads. On load, the port list is
' filled with the fixed values 1 to 6, and the device rows are read from the database into
' _dtDados. Those rows are copied into _dicDados, which is bound to DadosComboBox. F12 stores the
' chosen row, port and port type in the public fields, which the caller can read once the form has
' closed. Diagnostico, shown only for scales, copies the chosen row into the shared scale settings
' and runs a test.
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Almevik


Public Class FormConfig
    Public _sTipo As String = String.Empty                  'Tipo do dispositivo - Código no Banco de dados
    Public _sPorta As String = String.Empty                'Porta de comunicação
    Public _sTipoPorta As String = String.Empty            'C - Com ou U - USB
    Public _sDescricao As String = String.Empty            'Descrição do Dispositivo
    Public _sCampoCodigo As String = String.Empty          'Coluna do Codigo no dataRow
    Public _sCampoDescricao As String = String.Empty       'Coluna da Descrição no dataRow
    Public _drConfig As DataRow = Nothing                  'Linha escolhida no DataTable
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private _dtDados As New DataTable
    ''' <summary>
    ''' Maps device code to description, built from _dtDados; the combo's SelectedValue is therefore
    ''' a code that can be looked up back in _dtDados.
    ''' </summary>
    Private _dicDados As New Dictionary(Of String, String)        'Dicionario de Dados
    Public _sTerminal As String = String.Empty
    Private Sub DiagnosticoButton_Click(sender As Object, e As EventArgs) Handles DiagnosticoButton.Click
        Try
            ' Each handler disables its button and re-enables it in Finally; since the F9/F12 keys
            ' call these handlers directly, this check also ignores a key press while the handler
            ' is already running.
            If DiagnosticoButton.Enabled Then
                DiagnosticoButton.Enabled = False
                If DadosComboBox.SelectedItem IsNot Nothing AndAlso
                   Not String.IsNullOrEmpty(DadosComboBox.Text) AndAlso
                   Not String.IsNullOrEmpty(PortaComboBox.Text) Then
                    'Tem algum Item Selecionado na Combo e informou Porta
                    Dim drDados As DataRow() = _dtDados.Select(_sCampoCodigo & " = '" & DadosComboBox.SelectedValue & "'")
                    If drDados IsNot Nothing AndAlso drDados.Count > 0 Then
                        ' Only scales ("B") have a diagnostic; for other kinds nothing happens,
                        ' and the button is hidden on load anyway.
                        Select Case _sTipo.ToUpper
                            Case "B"
                                'Balança
                                ' The scale settings are static and must all be set before
                                ' Diagnostico runs.
                                clsBalanca.Balanca._CodBalanca = drDados(0).Item("COD_BALANCA")
                                clsBalanca.Balanca._DscBalanca = drDados(0).Item("DSC_BALANCA")
                                clsBalanca.Balanca._EnviarPreco = drDados(0).Item("FLG_PADRAO")
                                clsBalanca.Balanca._FoxCfg = drDados(0).Item("DSC_AUXILIAR")
                                ' The port comes from the text typed or chosen in the combo, not
                                ' from the row.
                                clsBalanca.Balanca._Port = PortaComboBox.Text.Trim
                                clsBalanca.Balanca._FoxCfg = drDados(0).Item("DSC_AUXILIAR")
                                clsBalanca.Balanca._Terminal = _sTerminal
                                ' Diagnostico reads the static values set just above, so they are
                                ' assigned first.
                                clsBalanca.Balanca.Diagnostico()
                        End Select



                    End If
                Else
                    'Não Tem nada selecionado na Combo
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DiagnosticoButton", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not DiagnosticoButton.Enabled Then
                DiagnosticoButton.Enabled = True
            End If
        End Try
    End Sub


    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not F9Button.Enabled Then
                F9Button.Enabled = True
            End If
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim bContinua As Boolean = True
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                ' Cleared first so that a port-validation failure or an exception leaves the
                ' caller with no row.
                _drConfig = Nothing
                If DadosComboBox.SelectedItem Is Nothing OrElse DadosComboBox.Text = String.Empty Then
                    'Não Tem nada selecionado na Combo - Grava tudo nulo
                    SelecionaNenhuma(_sTipo, _dtDados)
                    PortaComboBox.Text = String.Empty
                Else
                    'Tem algum Item Selecionado na Combo
                    If String.IsNullOrEmpty(PortaComboBox.Text) Then
                        ' Leaves the form open so the user can enter a port.
                        bContinua = False
                        MessageBox.Show(Me, "Necessário Informar a Porta", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' Indexing (0) throws when no row matches; the Catch below shows the
                        ' message and the form stays open.
                        _drConfig = _dtDados.Select(_sCampoCodigo & " = '" & DadosComboBox.SelectedValue & "'")(0)
                    End If
                End If
                If bContinua Then
                    ' The port type is set to C in every confirmed case, including when no device
                    ' was chosen.
                    _sTipoPorta = "C"        'Porta com Fio
                    _sPorta = PortaComboBox.Text
                    Sair()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not F12Button.Enabled Then
                F12Button.Enabled = True
            End If
        End Try
    End Sub

    Private Sub Balanca()
        Try
            'Pega a Informação do Banco
            _dtDados = New DataTable
            ' Scales and cheque printers are filtered by the store code ProPublicas.sCodLoja,
            ' while drawers are not.
            _oComando.CommandText = ClassComando.SelecionaBalanca(ProPublicas.sCodLoja)
            ' A failed read or an empty result both clear the device combo instead of binding it.
            If _oAdo.GenericReadSql(_dtDados, _oComando, "Balanca") AndAlso _dtDados.Rows.Count > 0 Then
                CarregaCombo(_sTipo, _dtDados)
            Else
                LimpaCombo()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Balança", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CarregaCombo(sTipo As String, dtDados As DataTable)
        'Carrega as Combos de Porta e de Dados
        Try
            ' Kind A only fills the port list with 1 to 6; any other kind leaves the port list
            ' alone and binds the device list.
            Select Case sTipo.ToUpper

                Case "A"        'Aguarde
                    PortaComboBox.Items.Clear()
                    PortaComboBox.Items.Add("1")
                    PortaComboBox.Items.Add("2")
                    PortaComboBox.Items.Add("3")
                    PortaComboBox.Items.Add("4")
                    PortaComboBox.Items.Add("5")
                    PortaComboBox.Items.Add("6")
            End Select
            ' Runs for every kind, before DataSource is set.
            DadosComboBox.Items.Clear()
            If sTipo.ToUpper <> "A" Then
                'Carrega a Combo para tudo igual a Aguarde

                For i As Integer = 0 To dtDados.Rows.Count - 1
                    With dtDados.Rows(i)
                        ' Rows are appended to _dicDados without clearing it, and a repeated code
                        ' makes Dictionary.Add throw; the error is rewrapped below.
                        _dicDados.Add(.Item(_sCampoCodigo), .Item(_sCampoDescricao))
                    End With
                Next
                ' Wrapping the dictionary in a BindingSource makes each item a KeyValuePair, which
                ' DisplayMember Value and ValueMember Key, set in the Load handler, rely on.
                DadosComboBox.DataSource = New BindingSource(_dicDados, Nothing)
            End If

        Catch ex As Exception
            ' Errors get the method name and a line break added, then go up to the caller's
            ' handler, which shows them in a message box.
            Throw New Exception("CarregaCombo-" & Chr(13) & Chr(10) & ex.Message)
        End Try
    End Sub
    Private Sub FormConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The command must have its connection before Balanca, Gaveta or Impressora run a
            ' query.
            _oComando.Connection = GenericConnection

            DadosComboBox.DisplayMember = "Value"
            DadosComboBox.ValueMember = "Key"
            CarregaCombo("A", New DataTable)        'Carrega a Porta
            ' The match here is case-sensitive, so _sTipo must be an upper-case B, G or I; any
            ' other value loads the ports but no devices.
            Select Case _sTipo
                Case "B"        'Balança
                    DescricaoLabel.Text = "Balança"
                    DiagnosticoButton.Visible = True
                    _sCampoCodigo = "COD_BALANCA"
                    _sCampoDescricao = "DSC_BALANCA"
                    Balanca()

                Case "G"
                    DescricaoLabel.Text = "Gaveta"
                    DiagnosticoButton.Visible = False
                    _sCampoCodigo = "COD_GAVETAS"
                    _sCampoDescricao = "DSC_GAVETAS"
                    Gaveta()

                Case "I"        'Impressora de Cheque
                    DescricaoLabel.Text = "Impressora Cheque"
                    DiagnosticoButton.Visible = False
                    _sCampoCodigo = "COD_IMPRESSORAS_CHEQUE"
                    _sCampoDescricao = "DSC_IMPRESSORAS_CHEQUE"
                    Impressora()

            End Select
            ' Putting the caller's saved description and port into the combo text picks the
            ' matching item when one exists, restoring the earlier choice.
            DadosComboBox.Text = _sDescricao
            PortaComboBox.Text = _sPorta
            DadosComboBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormConfig_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub Gaveta()
        Try
            'Pega a Informação do Banco
            _dtDados = New DataTable
            _oComando.CommandText = ClassComando.SelecionaGaveta()
            If _oAdo.GenericReadSql(_dtDados, _oComando, "Gaveta") AndAlso _dtDados.Rows.Count > 0 Then
                CarregaCombo(_sTipo, _dtDados)
            Else
                LimpaCombo()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Gaveta", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Impressora()
        Try
            'Pega a Informação do Banco
            _dtDados = New DataTable
            _oComando.CommandText = ClassComando.SelecionaCheque(ProPublicas.sCodLoja)
            If _oAdo.GenericReadSql(_dtDados, _oComando, "Cheque") AndAlso _dtDados.Rows.Count > 0 Then
                CarregaCombo(_sTipo, _dtDados)
            Else
                LimpaCombo()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Impressora", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub LimpaCombo()
        Try
            DadosComboBox.Items.Clear()
        Catch ex As Exception
            Throw New Exception("LimpaCombo -" & Chr(13) & Chr(10) & ex.Message)
        End Try


    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SelecionaNenhuma(sTipo As String, dtDados As DataTable)
        'Carrega as Combos de Porta e de Dados
        Try
            If dtDados.Rows.Count > 0 Then
                _drConfig = dtDados.Rows(0)        'Pega o Primeiro Registro
                ' This changes the row inside _dtDados itself, so the caller gets the first
                ' device's row with its code and description set to empty strings.
                _drConfig.Item(_sCampoCodigo) = String.Empty    'Deixa o Codigo e a Descrição Vazio
                _drConfig.Item(_sCampoDescricao) = String.Empty
            End If
        Catch ex As Exception
            Throw New Exception("SelecionaNenhuma-" & Chr(13) & Chr(10) & ex.Message)
        End Try
    End Sub

    Private Sub FormConfig_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F9 closes the form without changing the public fields, while F12 runs the same
        ' check-and-save path as its button.
        Select Case e.KeyValue
            Case Keys.F9
                F9Button_Click(sender, New EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New EventArgs)
        End Select
    End Sub
End Class
