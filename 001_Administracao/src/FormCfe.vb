' Dialog that finds a sale's fiscal coupon record in TB_CFEC for the current store and hands its
' identifiers back to the caller through public fields. The caller sets _bSat and _strImpr before
' showing the form. Pressing Enter in a search box normalizes that box and runs PesquisaCfe, which
' queries with every box's value, lets the user pick one row when several match, and fills all
' boxes from that row. F12 then copies the boxes into _strSat, _strNfcE and _strVdaNfcE and
' closes, while F9 sets _strSat and _strNfcE to Nothing and closes. In SAT mode a sale that is not
' found can still be confirmed, which switches the form into manual entry where Enter only moves
' focus.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares.Publicas
Imports Almevik

Public Class FormCfe
    '' ############################################################
    '' ### Classes/Constructors/Properties/Variables
    '' ############################################################
    Private _oAdo As New GenericSql
    ''' <summary>
    ''' Single command shared by PesquisaCfe and PesquisaVenda. Its connection is assigned in
    ''' FormCfe_Load and each search overwrites CommandText, so neither search may run before Load.
    ''' </summary>
    Private _oComando As New GenericCommand
    ''' <summary>
    ''' STS_CFEC and the converted sale date of the row last loaded by PesquisaCfe, which F12 copies
    ''' into _strNfcE and _strVdaNfcE. Neither is cleared when a later search finds nothing, so they
    ''' keep the last loaded values, or stay empty if no row was ever loaded.
    ''' </summary>
    Private _StsVenda As String = String.Empty
    Private _sDtavDa As String = String.Empty
    ''' <summary>
    ''' Set once the user confirms a sale that was not found in SAT mode, and never reset. From then
    ''' on Enter only moves focus and F12 skips the search, accepting the typed values.
    ''' </summary>
    Private _bNaoPuxou As Boolean = False
    ''' <summary>
    ''' Results read by the caller after the form closes: F12 fills them, and F9 sets _strSat and
    ''' _strNfcE to Nothing.
    ''' </summary>
    Public _strSat As ClassSAT.SAT.RetornoSat = Nothing
    Public _strNfcE As ProPublicas.DadosNfcE = Nothing
    Public _strVdaNfcE As ProPublicas.VendaNfcE = Nothing
    ''' <summary>
    ''' Set by the caller before showing. In SAT mode the protocol box is hidden, the access key and
    ''' control number are required on F12, and a missing sale may be confirmed anyway.
    ''' </summary>
    Public _bSat As Boolean
    Public _sTipo As String
    ''' <summary>
    ''' Its sTerminal selects the terminal whose last sale PesquisaVenda fetches.
    ''' </summary>
    Public _strImpr As ClassSAT.SAT.ImpressoraSat = Nothing

#Region "Button Click/FormLoad"

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            _strSat = Nothing
            _strNfcE = Nothing
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Try
            ' F12 can also arrive from FormCfe_KeyDown, which calls this handler directly even
            ' while the button is disabled. The search is therefore repeated with the current box
            ' values, and its result decides whether to continue. In manual mode the search is
            ' skipped and the enabled state set by Enter_KeyDown is used.
            If Not _bNaoPuxou Then
                F12Button.Enabled = PesquisaCfe()
            End If

            If F12Button.Enabled Then
                If _bSat Then
                    If ChaveMaskTextBox.Text.Trim = String.Empty Then
                        MessageBox.Show(Me, "Por Favor Informe o Chave de Acesso .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ChaveMaskTextBox.Select()
                        Exit Sub
                    End If

                    If ControleTextBox.Text.Trim = String.Empty Then
                        ' Offsets are taken after the mask's separator spaces are removed, so
                        ' digits 31..36 of the key hold the six-digit control number. The
                        ' 37-digit guard keeps Substring inside the text.
                        If ChaveMaskTextBox.Text.Replace(" ", String.Empty).Length >= 37 Then
                            ControleTextBox.Text = ChaveMaskTextBox.Text.Replace(" ", String.Empty).Substring(31, 6)
                        End If

                        If ControleTextBox.Text.Trim = String.Empty Then
                            MessageBox.Show(Me, "Por Favor Informe o Controle .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            ControleTextBox.Select()
                            Exit Sub
                        End If
                    End If
                End If

                ' Copies the boxes into the caller's structures. The access key is stored with its
                ' mask spaces removed in both _strSat and _strNfcE.
                With _strSat
                    .sNrNum = ControleTextBox.Text.Trim
                    .sChAcesso = ChaveMaskTextBox.Text.Replace(" ", "")
                    .sCdCnpjCpf = CpfCnpjTextBox.Text.Trim
                End With

                With _strNfcE
                    .sNumNfce = ControleTextBox.Text.Trim
                    .sChaveAcesso = ChaveMaskTextBox.Text.Replace(" ", "")
                    .sProtocolo = ProtocoloTextBox.Text.Trim
                    .sNumSerie = SerieTextBox.Text.Trim
                    .sTpMov = _StsVenda
                End With

                With _strVdaNfcE
                    .sNroVda = VendaTextBox.Text.Trim
                    .sDtaVda = _sDtavDa
                End With


                Sair()
            End If
        Catch ex As Exception
            ' Re-enabled so the user can press F12 again after an error.
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCfe_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            _oComando.Connection = GenericCommand.GenericConnection

            ' The protocol is only collected outside SAT mode.
            ProtocoloTextBox.Visible = Not _bSat
            ProtocoloLabel.Visible = Not _bSat

            ' F12 stays disabled until a search succeeds or a missing sale is confirmed.
            F12Button.Enabled = False
            VendaTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCfe_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Pesquisas/Sair Etc..."


    ''' <summary>
    ''' Returns True when a row was loaded into the boxes, or when the user in SAT mode confirmed a
    ''' sale that was not found. Every box, including empty ones, is passed to ClassAdm.SelectCfec
    ''' together with the store code.
    ''' </summary>
    Private Function PesquisaCfe() As Boolean

        Dim dt As New DataTable
        Dim b As Formbrowser = Nothing
        Dim objData As New Auxiliares.Data

        Try
            PesquisaCfe = False

            _oComando.CommandText =
                ClassAdm.SelectCfec(VendaTextBox.Text,
                                    ControleTextBox.Text,
                                    ChaveMaskTextBox.Text.Replace(" ", String.Empty),
                                    CpfCnpjTextBox.Text,
                                    ProPublicas.sCodLoja,
                                    ProtocoloTextBox.Text,
                                    SerieTextBox.Text)

            ' A failed read and an empty result are treated alike, as a sale not found.
            If _oAdo.GenericReadSql(dt, _oComando, "TB_CFEC", Nothing, True) AndAlso dt.Rows.Count > 0 Then

                ' Several matches open a grid browser, and its _dtSel replaces the result. If the
                ' selection holds no rows, the function returns False without a message.
                If dt.Rows.Count > 1 Then
                    b = New Formbrowser() With {._sTipo = "G", ._sTitulo = "Vendas Cfe", ._objData = dt}
                    b.ShowDialog(Me)
                    dt = New DataTable
                    dt = b._dtSel
                End If

                If dt.Rows.Count > 0 Then
                    ' Only the first row is used. DTA_HRA_VENDA is parsed with CDate and converted
                    ' by objData.DToST into the text that F12 later stores in _strVdaNfcE.sDtaVda.
                    With dt.Rows(0)
                        ChaveMaskTextBox.Text = .Item("KEY_ACESSO").ToString.Trim
                        CpfCnpjTextBox.Text = .Item("NRO_CNPJ").ToString.Trim
                        ControleTextBox.Text = .Item("NRO_CONTROLE").ToString.Trim
                        VendaTextBox.Text = .Item("NRO_VENDA").ToString.Trim
                        ProtocoloTextBox.Text = .Item("NRO_PROTOCOLO").ToString.Trim
                        SerieTextBox.Text = .Item("NRO_SERIE").ToString.Trim
                        _StsVenda = .Item("STS_CFEC").ToString.Trim
                        _sDtavDa = objData.DToST(CDate(.Item("DTA_HRA_VENDA").ToString.Trim), False)
                        PesquisaCfe = True
                    End With
                End If
            ElseIf _bSat AndAlso MessageBox.Show(Me, "Venda Não Localizada ! Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                ' Reached only in SAT mode after the user answers Yes. A No, or any miss outside
                ' SAT mode, falls to the plain message below and returns False.
                _bNaoPuxou = True
                PesquisaCfe = True
            Else
                MessageBox.Show(Me, "Venda Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed, so the calling handler shows them
            ' in its own message box.
            Throw New Exception("Erro PesquisaCfe - " & ex.Message)
        Finally
            ' The browser is disposed even when an error occurs after it was shown.
            If b IsNot Nothing Then b.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the NRO_VENDA of the first row that the ClassAdm.PuxaUltimaVenda query yields for
    ''' this store and _strImpr.sTerminal. It returns an empty string when nothing is found or the
    ''' read fails. Errors are shown here rather than rethrown, so Enter_KeyDown simply falls back
    ''' to moving focus.
    ''' </summary>
    Private Function PesquisaVenda() As String

        Dim dt As New DataTable

        Try
            PesquisaVenda = String.Empty

            _oComando.CommandText =
                ClassAdm.PuxaUltimaVenda(ProPublicas.sCodLoja, _strImpr.sTerminal)

            If _oAdo.GenericReadSql(dt, _oComando, "TB_VENDAS", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                PesquisaVenda = dt.Rows(0).Item("NRO_VENDA").ToString.Trim
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaVenda", MessageBoxButtons.OK, MessageBoxIcon.Error)
            PesquisaVenda = String.Empty
        End Try
    End Function

    Private Sub Sair()
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter handler for all six search boxes. The boxes are told apart by the control's
    ''' upper-cased Name through late binding, so renaming a control silently stops its case from
    ''' matching.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles ChaveMaskTextBox.KeyDown, ControleTextBox.KeyDown, CpfCnpjTextBox.KeyDown, VendaTextBox.KeyDown, SerieTextBox.KeyDown, ProtocoloTextBox.KeyDown
        Dim bPesqCfe As Boolean = False
        Try
            If e.KeyValue = Keys.Enter Then
                ' Manual mode: each non-empty box passes focus along the chain Venda, CpfCnpj,
                ' Serie, Controle, Protocolo, Chave and finally F12. An empty box keeps focus.
                If _bNaoPuxou Then
                    F12Button.Enabled = _bNaoPuxou
                    Select Case sender.name.ToString.ToUpper
                        Case "CHAVEMASKTEXTBOX"
                            If ChaveMaskTextBox.Text.Trim <> String.Empty Then
                                F12Button.Select()
                            End If
                        Case "CONTROLETEXTBOX"
                            If ControleTextBox.Text.Trim <> String.Empty Then
                                ProtocoloTextBox.Select()
                            End If
                        Case "CPFCNPJTEXTBOX"
                            If CpfCnpjTextBox.Text.Trim <> String.Empty Then
                                SerieTextBox.Select()
                            End If
                        Case "PROTOCOLOTEXTBOX"
                            If ProtocoloTextBox.Text.Trim <> String.Empty Then
                                ChaveMaskTextBox.Select()
                            End If
                        Case "SERIETEXTBOX"
                            If SerieTextBox.Text.Trim <> String.Empty Then
                                ControleTextBox.Select()
                            End If
                        Case "VENDATEXTBOX"
                            If VendaTextBox.Text.Trim <> String.Empty Then
                                CpfCnpjTextBox.Select()
                            End If
                    End Select


                Else
                    ' Search mode: a non-empty box is normalized and triggers PesquisaCfe. An
                    ' empty box passes focus along the same chain, except that an empty key leads
                    ' to F9.
                    Select Case sender.name.ToString.ToUpper
                        Case "CHAVEMASKTEXTBOX"
                            If ChaveMaskTextBox.Text.Trim <> String.Empty Then
                                ChaveMaskTextBox.Text = ChaveMaskTextBox.Text.Replace(" ", String.Empty)
                                bPesqCfe = True
                            Else
                                F9Button.Select()
                            End If
                        Case "CONTROLETEXTBOX"
                            If ControleTextBox.Text.Trim <> String.Empty Then
                                ControleTextBox.Text = ControleTextBox.Text.Trim
                                bPesqCfe = True
                            Else
                                ProtocoloTextBox.Select()
                            End If
                        Case "CPFCNPJTEXTBOX"
                            If CpfCnpjTextBox.Text.Trim <> String.Empty Then
                                CpfCnpjTextBox.Text = CpfCnpjTextBox.Text.Trim
                                bPesqCfe = True
                            Else
                                SerieTextBox.Select()
                            End If
                        Case "PROTOCOLOTEXTBOX"
                            If ProtocoloTextBox.Text.Trim <> String.Empty Then
                                ProtocoloTextBox.Text = ProtocoloTextBox.Text.Trim
                                bPesqCfe = True
                            Else
                                ChaveMaskTextBox.Select()
                            End If
                        Case "SERIETEXTBOX"
                            If SerieTextBox.Text.Trim <> String.Empty Then
                                SerieTextBox.Text = objSTR.PadL(SerieTextBox.Text.Trim, 3, "0"c)
                                bPesqCfe = True
                            Else
                                ControleTextBox.Select()
                            End If
                        Case "VENDATEXTBOX"
                            If VendaTextBox.Text.Trim = String.Empty Then
                                ' An empty sale number is first filled with the terminal's last
                                ' sale, so Enter on a blank box searches for the latest sale.
                                ' Focus moves on only if that also yields nothing.
                                VendaTextBox.Text = PesquisaVenda()
                            End If

                            If VendaTextBox.Text.Trim <> String.Empty Then
                                ' Sale numbers go to objSTR.PadL with width 7 and '0', just as
                                ' series numbers go with width 3 above.
                                VendaTextBox.Text = objSTR.PadL(VendaTextBox.Text.Trim, 7, "0"c)
                                bPesqCfe = True
                            Else
                                CpfCnpjTextBox.Select()
                            End If
                    End Select

                    ' The search result decides whether F12 is usable.
                    If bPesqCfe Then F12Button.Enabled = PesquisaCfe()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Maps F9 and F12 to the button handlers. These calls do not check whether the buttons are
    ''' enabled.
    ''' </summary>
    Private Sub FormCfe_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9 : F9Button_Click(sender, New EventArgs)
                Case Keys.F12 : F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCfe_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Only digits and control keys such as Backspace reach the sale, control and CPF/CNPJ boxes.
    ''' Any other character is discarded by marking the key as handled.
    ''' </summary>
    Private Sub SomenteNumero_KeyPress(sender As Object, e As KeyPressEventArgs) Handles VendaTextBox.KeyPress, ControleTextBox.KeyPress, CpfCnpjTextBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SomenteNumero_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
