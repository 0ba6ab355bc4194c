' Helpers for the client registration form: deciding whether edits are saved, stepping through
' clients, looking up group, promotion, transporter and postal-code data, and handling keys on the
' form's fields. Verifica and VerificaCliente both work on drpesquisar, the current client row;
' VerificaCliente replaces it and refills the screen through PreencheForm. Database calls share
' the form-level oComando, so each method sets its command text and parameters before reading.
' Long steps show the oMsg alert and close it through Auxiliar.FechaShow in a Finally block.
' ENTER_keydown runs per-field checks and lookups on Enter and then moves focus, unless a check
' cleared blSelect.
Imports Conexao.SQL
Imports Conexao.ADOSeven
Imports System.Data.SqlClient
Imports Conexao
Imports Auxiliares.clsObjSTR
Imports Auxiliares
Imports TorneRia
Imports Almevik
Partial Public Class FormCli001
  Inherits Form

  ''' <summary>
  ''' Lertela runs first; a difference between sTela and sTabela is the only thing that leads to the
  ''' save prompt. With no difference nothing happens here except the Finally steps.
  ''' </summary>
  Private Sub Verifica()

    Try

      oMsg = New FrmShowAlert
      Call Lertela()
      If sTela <> sTabela Then
        ' Any answer other than Yes, Cancel included, falls through to the ElseIf branches.
        If MessageBox.Show("Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3) = Windows.Forms.DialogResult.Yes Then
          ' An empty cod_cliente on the current row selects Inserir; any non-empty code selects
          ' Atualizar. Either way LerTabela runs afterwards.
          If drpesquisar("cod_cliente").ToString = "" AndAlso drpesquisar("cod_cliente").ToString = String.Empty Then
            oMsg.lblMSG.Text = "Aguarde..."
            oMsg.Show(Me)
            ' Refresh paints the wait alert before the save blocks the UI thread.
            oMsg.Refresh()
            Threading.Thread.Sleep(50)
            ' The group combo is set back to _sDscGrupoCad only when that value is set and
            ' differs, before Inserir runs.
            If _sDscGrupoCad <> String.Empty AndAlso GrupoComboBox.Text <> _sDscGrupoCad Then
              GrupoComboBox.Text = _sDscGrupoCad
            End If
            Call Inserir()
            Call LerTabela()
          Else
            oMsg.lblMSG.Text = "Aguarde..."
            oMsg.Show(Me)
            oMsg.Refresh()
            Threading.Thread.Sleep(50)
            ' Same group restore as the insert branch, using _sDscGrupoAlt, before Atualizar runs.
            If _sDscGrupoAlt <> String.Empty AndAlso GrupoComboBox.Text <> _sDscGrupoAlt Then
              GrupoComboBox.Text = _sDscGrupoAlt
            End If
            Call Atualizar()
            Call LerTabela()
          End If
        ElseIf drpesquisar("cod_cliente").ToString <> "" AndAlso drpesquisar("cod_cliente").ToString <> String.Empty AndAlso _
          bF4 = False Then
          ' Refusing the save for an existing client without bF4 refills the form from
          ' drpesquisar, so the unsaved edits on screen are replaced.
          Call PreencheForm(drpesquisar)

        ElseIf bF4 = True Then
          ' When bF4 is set, refusing only clears the flag and leaves the screen as it is.
          bF4 = False
        End If
      End If

    Catch ex As Exception
      ' The error is rethrown with the method name prefixed, so the caller must handle it.
      Throw New Exception("Erro Verifica " & vbNewLine & ex.Message)
    Finally
      ' This Finally block runs after every path, errors included; it closes the alert and also
      ' closes the form whenever bIden is true.
      Call Auxiliar.FechaShow(oMsg)
      If bIden Then
        Close()
      End If
    End Try
  End Sub

  ''' <summary>
  ''' bProximo chooses the direction: True moves to the next row and False to the previous one.
  ''' bConsultas forces a fresh query; without it the cached _dtCliente is reused unless it is
  ''' empty.
  ''' </summary>
  Private Sub VerificaCliente(ByVal bConsultas As Boolean, ByVal bProximo As Boolean)
    Dim oFuncoes As New SFuncoes
    Dim iPosCliente As Integer = -1
    Try
      ' An alert left open by an earlier call is closed before a new one is created.
      Call Auxiliar.FechaShow(oMsg)
      oMsg = New FrmShowAlert
      oMsg.lblMSG.Text = "Verificando Cliente"
      oMsg.Show(Me)
      oMsg.Refresh()
      If bConsultas OrElse _dtCliente.Rows.Count = 0 Then
        ' CommandText is reset from ComandoTxt.Conferencia on each reload, so the ORDER BY below
        ' is never appended twice.
        oComando.CommandText = ComandoTxt.Conferencia
        ' If any of the four filters from Formrelcli is set, the text and the filters go to
        ' SFuncoes.Consulta. Otherwise the list is only sorted by NOME_FANTASIA.
        If Formrelcli.sGrupo <> String.Empty OrElse Formrelcli.sSetor <> String.Empty OrElse Formrelcli.sTipo <> String.Empty OrElse _
              Formrelcli.sSexo <> String.Empty Then
          With oFuncoes
            .Consulta(oComando.CommandText, Formrelcli.sGrupo, Formrelcli.sSetor, Formrelcli.sTipo, Formrelcli.sSexo)
          End With
        Else
          oComando.CommandText &= " ORDER BY NOME_FANTASIA"
        End If
        _dtCliente = New DataTable
        Call _oADO.GenericReadSql(_dtCliente, oComando, "Cliente")
      End If
      If _dtCliente.Rows.Count > 0 Then
        If Not drpesquisar Is Nothing Then
          ' Linear search for the current client code; iPosCliente stays -1 when it is not in the
          ' list.
          For iCont As Integer = 0 To _dtCliente.Rows.Count - 1
            With _dtCliente.Rows(iCont)
              If drpesquisar("cod_cliente") = .Item("COD_CLIENTE") Then
                iPosCliente = iCont
                Exit For
              End If
            End With
          Next

          ' Worked example with 5 rows: at index 4, next gives 5, which is over 4, so the row
          ' stays the same. At index 0, previous gives -1, which is refused. A code that was not
          ' found (-1) makes next go to row 0, while previous stays put.
          If bProximo Then
            If iPosCliente + 1 <= (_dtCliente.Rows.Count - 1) Then
              drpesquisar = _dtCliente.Rows(iPosCliente + 1)
            End If
          ElseIf iPosCliente - 1 >= 0 Then
            drpesquisar = _dtCliente.Rows(iPosCliente - 1)
          End If
        Else
          ' With no current client, the first row of the list is used.
          drpesquisar = _dtCliente.Rows(0)
        End If
        ' The form is refilled whenever the list has rows, even if the position did not change.
        PreencheForm(drpesquisar)
      End If
    Catch ex As Exception
      Throw New Exception("VerificacLIENTE" & vbNewLine & ex.Message)
    Finally
      Call Auxiliar.FechaShow(oMsg)
    End Try
  End Sub

  Private Sub VerificaComboAberta()
    If TypeOf Me.ActiveControl Is ComboBox Then
      If DirectCast(Me.ActiveControl, ComboBox).DroppedDown Then
        DirectCast(Me.ActiveControl, ComboBox).DroppedDown = False
      End If
    End If
  End Sub

  ''' <summary>
  ''' Both arguments are ByRef. On a hit, sDscGrupo receives the trimmed DSC_GRUPO and the result is
  ''' True. On a failed read or no rows, sCodGrupo is cleared and the result is False.
  ''' </summary>
  Private Function verificagrupo(ByRef sCodGrupo As String, ByRef sDscGrupo As String) As Boolean
    Dim dtGrupo As New DataTable
    Try
      verificagrupo = False
      ' The description is cleared first, so callers never see a value from an earlier lookup.
      sDscGrupo = String.Empty
      oComando.CommandText = ClassComando.Grupo(sCodGrupo)
      If _oAdo.GenericReadSql(dtGrupo, oComando, "Grupo") AndAlso dtGrupo.Rows.Count > 0 Then
        sDscGrupo = dtGrupo.Rows(0)("DSC_GRUPO").ToString.Trim
        verificagrupo = True
      Else
        sCodGrupo = String.Empty
      End If
    Catch ex As Exception
      Throw New Exception("Erro VerificaGrupo" & vbNewLine & ex.Message)
    End Try
  End Function

  ''' <summary>
  ''' The dialog answer in msg is turned into a flag letter on a label. msg is only read here.
  ''' Values of verifica other than the three cases change nothing.
  ''' </summary>
  Private Sub Verificalabel(ByVal verifica As String, ByRef msg As MsgBoxResult)
    Select Case verifica
      Case "prom"
        If msg = MsgBoxResult.Yes Then
          PromocaosnLabel.Text = "S"
        Else
          PromocaosnLabel.Text = "N"
        End If
      Case "sobr"
        If msg = MsgBoxResult.Yes Then
          SobrepoeLabel.Text = "S"
        Else
          SobrepoeLabel.Text = "N"
        End If
      Case "desc"
        ' The "desc" meaning depends on the discount. With "0,00", Yes gives S and No gives N.
        ' With any other discount, Yes gives L and No gives S.
        If Trim(DescontoMaskedTextBox.Text) = "0,00" Then
          If msg = MsgBoxResult.Yes Then
            LimitadorLabel.Text = "S"
          Else
            LimitadorLabel.Text = "N"
          End If
        Else
          If msg = MsgBoxResult.Yes Then
            LimitadorLabel.Text = "L"
          Else
            LimitadorLabel.Text = "S"
          End If
        End If
    End Select
  End Sub

  Private Sub VerificaPromocao()
    Dim dtPromocao As New DataTable
    Try
      oMsg = New FrmShowAlert
      oMsg.lblMSG.Text = "Verificando Promoção..."
      oMsg.Show(Me)
      oMsg.lblMSG.Refresh()
      oMsg.Refresh()
      ' An empty or blank code skips the query and just clears both fields.
      If Trim(PromocaoTextBox.Text) <> String.Empty Then
        oComando.CommandText = ComandoTxt.Codigo_Promocao()
        With oComando.Parameters
          .Clear()
          .AddWithValue("@CODPROMOCAO", Trim(PromocaoTextBox.Text))
          ' The lookup is limited to the store in Auxiliares.Publicas.drEmpresa("COD_LOJA").
          .AddWithValue("@CODLOJA", Auxiliares.Publicas.drEmpresa("COD_LOJA"))
        End With

        If _oAdo.GenericReadSql(dtPromocao, oComando, "") AndAlso dtPromocao.Rows.Count > 0 Then
          ' On a hit, the text box is rewritten with the stored code, and the description label is
          ' filled.
          PromocaoTextBox.Text = dtPromocao.Rows(0)("COD_PROMOCAO").ToString
          PromocaoDescricaoLabel.Text = dtPromocao.Rows(0)("DSC_PROMOCAO").ToString
        Else
          ' The alert is closed before the message box so the box is not shown alongside it.
          Call Auxiliar.FechaShow(oMsg)
          MessageBox.Show("Promoção Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
          PromocaoTextBox.Text = String.Empty
          PromocaoDescricaoLabel.Text = String.Empty
        End If
      Else
        PromocaoTextBox.Text = String.Empty
        PromocaoDescricaoLabel.Text = String.Empty
      End If

    Catch ex As Exception
      ' Unlike Verifica, errors are shown here and not rethrown.
      MessageBox.Show(ex.Message, "Erro VerificaPromocao", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      Call Auxiliar.FechaShow(oMsg)
    End Try
  End Sub

  ''' <summary>
  ''' sUFSigla is ByRef and always receives the code that GetCodTab returns for the selected state.
  ''' The IE indicator combo is only filled in when a CNPJ/CPF is present and no indicator is chosen
  ''' yet.
  ''' </summary>
  Private Sub VerificarDadosAdicionais(ByRef sUFSigla As String)

    sUFSigla = CStr(Diversos.GetCodTab(EstadoComboBox.Text, "UF", ""))

    If CnpjCpfTextBox.Text.Trim <> "" Then

      ' A selected value of -99 is treated the same as no selection.
      If ComboBoxFlagindIEDest.SelectedIndex < 0 OrElse CType(clsEnum.GetSelectedValue(Of clsEnumeradores.enumindIEDest)(ComboBoxFlagindIEDest), Integer) = -99 Then

        ' Count counts every character of the trimmed text, punctuation included. For example, 11
        ' characters such as 12345678901 take the CPF path, while anything longer takes the CNPJ
        ' path.
        If CnpjCpfTextBox.Text.Trim.Count() <= 11 Then   'CPF
          clsEnum.SetSelectedValue(Of clsEnumeradores.enumindIEDest)(ComboBoxFlagindIEDest, clsEnumeradores.enumindIEDest.NFeNaoContribuinteISENTO)

        Else
          ' A blank registration, or one containing "isento" in any letter case, counts as exempt.
          ' The state's membership in the semicolon-separated sUFsContribIsentos list then picks
          ' between the two ISENTO values.
          If InscricaoTextBox.Text.Trim = "" OrElse InscricaoTextBox.Text.Trim.IndexOf("isento", StringComparison.InvariantCultureIgnoreCase) > -1 Then
            If Auxiliares.Publicas.objSTR.InList(sUFSigla, sUFsContribIsentos, ";") Then
              clsEnum.SetSelectedValue(Of clsEnumeradores.enumindIEDest)(ComboBoxFlagindIEDest, clsEnumeradores.enumindIEDest.NFeNaoContribuinteISENTO)
            Else
              clsEnum.SetSelectedValue(Of clsEnumeradores.enumindIEDest)(ComboBoxFlagindIEDest, clsEnumeradores.enumindIEDest.NFeContribuinteISENTO)
            End If
          Else
            ' A filled, non-exempt state registration marks the client as an ICMS contributor.
            clsEnum.SetSelectedValue(Of clsEnumeradores.enumindIEDest)(ComboBoxFlagindIEDest, clsEnumeradores.enumindIEDest.NFeContribuinteICMS)

          End If
        End If

      End If

    End If

  End Sub

  Private Sub UpdateMilhagem(ByVal sStatus As Char)
    Try
      ' The command text is always built with "D". sStatus only reaches the query as @status, and
      ' the client code comes from drpesquisar, which must be loaded.
      oComando.CommandText = ComandoTxt.Atualiza_Milhagem("D")
      oComando.Connection = GenericCommand.GenericConnection
      oComando.Parameters.Clear()
      With oComando.Parameters
        .AddWithValue("@status", sStatus)
        .AddWithValue("@codcli", drpesquisar("cod_cliente"))
      End With

      ' A False result shows a notice, while exceptions are rethrown to the caller.
      If Not _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
        MessageBox.Show("Não Foi Possivel Atualizar Milhagem !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If

    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' Only Enter is handled. Each control can clear blSelect to keep focus where it is; otherwise
  ''' focus moves to the next control. Any exception raised here is shown in a message.
  ''' </summary>
  Private Sub ENTER_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
 Handles ComissaodeEntregaMaskedTextBox.KeyDown, ComissaodevendaMaskedTextBox.KeyDown, EncargosMaskedTextBox.KeyDown, JurosdiaMaskedTextBox.KeyDown,
FaturaMaskedTextBox.KeyDown, NumeroTextBox.KeyDown, LimiteMaskedTextBox.KeyDown, DocumentoTextBox.KeyDown, SetorComboBox.KeyDown, ContatoTextBox.KeyDown,
GrupoComboBox.KeyDown, FaxTextBox.KeyDown, CelularTextBox.KeyDown, DataMaskedTextBox.KeyDown, EstadoComboBox.KeyDown, CidadeTextBox.KeyDown,
BairroTextBox.KeyDown, ComplementoTextBox.KeyDown, EnderecoTextBox.KeyDown, CepTextBox.KeyDown, CnpjCpfTextBox.KeyDown, TicketSimplificadoCheckBox.KeyDown,
ResponsavelTextBox.KeyDown, DebitonoCupomCheckBox.KeyDown, ValorCorrigidoCheckBox.KeyDown, LimiteCreditoCheckBox.KeyDown, PromocaoTextBox.KeyDown,
SobreComboBox.KeyDown, VencimentoMaskedTextBox.KeyDown, BloqueadoCheckBox.KeyDown, TipoClienteComboBox.KeyDown, CodigoTextBox.KeyDown,
ClienteTextBox.KeyDown, DiasBackupTextBox.KeyDown, DiasdeCarenciaTextBox.KeyDown, DescontoMaskedTextBox.KeyDown, TipoContatoComboBox.KeyDown,
DDDTextBox.KeyDown, TipoDocumentoComboBox.KeyDown, OnLineTextBox.KeyDown, MilhagemCheckBox.KeyDown, FemininoRadioButton.KeyDown,
MasculinoRadioButton.KeyDown, TransportadorTextBox.KeyDown, FoneTextBox.KeyDown, SuframaTextBox.KeyDown, ComboBoxRisco.KeyDown,
ComboBoxCondicao.KeyDown, InscricaoTextBox.KeyDown, ComboBoxFlagindIEDest.KeyDown


    Try

      Dim blSelect As Boolean = True
      Select Case e.KeyValue

        Case Keys.Enter

          ' The branch is chosen by the sender control's Name. Controls with no case only get the
          ' focus move below.
          Select Case sender.name

            Case "CepTextBox"
              ' A fresh postal-code dialog is built on every Enter, and _strCep is reset so no
              ' earlier result is reused.
              If _frmCep IsNot Nothing Then _frmCep.Dispose()
              _frmCep = New Almevik.FormCep001
              _strCep = Nothing
              If _sCep.ToUpper = "S" Then
                ' The online lookup runs only when _sCep is "S" and either no client is loaded or
                ' the typed code differs from the stored NRO_CEP.
                If drpesquisar Is Nothing OrElse drpesquisar IsNot Nothing AndAlso CepTextBox.Text <> drpesquisar("NRO_CEP").ToString Then
                  If CepTextBox.Text.Trim <> String.Empty Then
                    Try
                      ' The API lookup is tried first. The XML lookup is used only when the API
                      ' result reports an error in sErro. Exceptions from either are ignored.
                      _strCep = Auxiliares.Publicas.objAUX.VerificaCep_API(Me, CepTextBox.Text.Trim)

                      If _strCep.sErro <> String.Empty Then
                        _strCep = Auxiliares.Publicas.objAUX.VerificaCep_XML(Me, CepTextBox.Text.Trim)
                      End If

                    Catch ex As Exception
                    End Try
                    If Not _strCep.sCep Is Nothing AndAlso _strCep.sCep <> String.Empty Then

                      ' Only blank fields are filled from the lookup, so text the user already
                      ' typed is kept.
                      If EnderecoTextBox.Text.Trim = String.Empty Then
                        EnderecoTextBox.Text = Auxiliares.Publicas.objSTR.PadL(_strCep.sRua, 50, " "c).Trim
                      End If
                      If CidadeTextBox.Text.Trim = String.Empty Then
                        CidadeTextBox.Text = Auxiliares.Publicas.objSTR.PadL(_strCep.sCidade, 30, " "c).Trim
                      End If
                      If EstadoComboBox.Text.Trim = String.Empty Then
                        EstadoComboBox.Text = ProPublicas.GetNomeTab(_strCep.sUf, "UF", String.Empty)
                      End If
                      If BairroTextBox.Text.Trim = String.Empty Then
                        BairroTextBox.Text = Auxiliares.Publicas.objSTR.PadL(_strCep.sBairro, 25, " "c).Trim
                      End If
                    End If
                  End If
                End If
              End If

              ' The dialog gets the code without hyphens, plus the current address, city and
              ' state.
              _frmCep.CepTextBox.Text = Trim(CepTextBox.Text).Replace("-", "")
              _frmCep.EnderecoTextBox.Text = Trim(EnderecoTextBox.Text)
              _frmCep.MunicipioTextBox.Text = Trim(CidadeTextBox.Text)
              _frmCep._sEstado = EstadoComboBox.Text

              ' With no postal code, focus goes to the address. Exit Sub skips the focus move and
              ' SuppressKeyPress at the end of the handler.
              If Trim(CepTextBox.Text) = String.Empty Then
                EnderecoTextBox.Focus()
                EnderecoTextBox.Select()
                Exit Sub
              Else
                _frmCep.ShowDialog(Me)
                ' After the dialog, its values are copied back only into fields that are still
                ' blank.
                If Trim(EnderecoTextBox.Text) = String.Empty Then
                  EnderecoTextBox.Text = _frmCep.EnderecoTextBox.Text
                End If
                If Trim(CidadeTextBox.Text) = String.Empty Then
                  CidadeTextBox.Text = _frmCep.MunicipioTextBox.Text
                End If
                If Trim(EstadoComboBox.Text) = String.Empty Then
                  EstadoComboBox.Text = _frmCep.EstadoComboBox.Text
                End If
              End If
            Case "ClienteTextBox"
              If ClienteTextBox.Text = String.Empty Then
                MessageBox.Show("Informe Nome do Cliente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                blSelect = False
              End If
            Case "CodigoTextBox"
              ' An empty code is accepted when the box is disabled.
              If CodigoTextBox.Text = String.Empty AndAlso CodigoTextBox.Enabled = True Then
                MessageBox.Show("Informe Código !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                blSelect = False
              End If
            Case "GrupoComboBox"
              ' "ADICIONAR..." is the last item of the list. It is added again after the refill,
              ' and the combo goes back to the loaded client's value, or is cleared when none is loaded.
              If GrupoComboBox.Text = "ADICIONAR..." Then
                frmTab = New FormTab001.AlterForm
                frmTab.sCad = "GRUPO"
                frmTab.ShowDialog()
                Diversos.FillCombo(GrupoComboBox, "GRUPO")
                GrupoComboBox.Items.Add("ADICIONAR...")
                If drpesquisar IsNot Nothing Then GrupoComboBox.Text = drpesquisar("DSC_GRUPO").ToString Else GrupoComboBox.Text = String.Empty
                e.SuppressKeyPress = True
                blSelect = False
              End If
            Case "LimiteCreditoCheckBox"
              ' Enter re-runs the checkbox's CheckedChanged logic without toggling the box.
              LimiteCreditoCheckBox_CheckedChanged(sender, New System.EventArgs)
            Case "PromocaoTextBox"
              ' The promotion is checked only when cConvenio is "O". bValPromocao is set after the
              ' lookup even when no promotion was found.
              If CType(cConvenio, String) = "O" Then
                If Trim(PromocaoTextBox.Text) <> "" AndAlso PromocaoTextBox.Text <> String.Empty Then
                  Call VerificaPromocao()
                  bValPromocao = True
                End If
              End If
            Case "SetorComboBox"
              ' Same add-item flow as the group combo, for SETOR.
              If SetorComboBox.Text = "ADICIONAR..." Then
                frmTab = New FormTab001.AlterForm
                frmTab.sCad = "SETOR"
                frmTab.ShowDialog()
                Diversos.FillCombo(SetorComboBox, "SETOR")
                SetorComboBox.Items.Add("ADICIONAR...")
                If drpesquisar IsNot Nothing Then SetorComboBox.Text = drpesquisar("DSC_SETOR").ToString Else SetorComboBox.Text = String.Empty
                blSelect = False
              End If
            Case "TipoContatoComboBox"
              If TipoContatoComboBox.Text = "ADICIONAR..." Then
                frmTab = New FormTab001.AlterForm
                frmTab.sCad = "TIPO_CONTATO"
                frmTab.ShowDialog()
                ' The fill key passed here ("CONTATO") differs from the table name given to the
                ' dialog ("TIPO_CONTATO").
                Diversos.FillCombo(TipoContatoComboBox, "CONTATO")
                TipoContatoComboBox.Items.Add("ADICIONAR...")
                If drpesquisar IsNot Nothing Then TipoContatoComboBox.Text = drpesquisar("DSC_TIPO_CONTATO").ToString Else TipoContatoComboBox.Text = String.Empty
                blSelect = False
              End If
            Case "TipoDocumentoComboBox"
              If TipoDocumentoComboBox.Text = "ADICIONAR..." Then
                frmTab = New FormTab001.AlterForm
                frmTab.sCad = "TIPO_DOCUMENTO"
                frmTab.ShowDialog()
                ' The fill key is "DOCUMENTO", while the dialog edits "TIPO_DOCUMENTO".
                Diversos.FillCombo(TipoDocumentoComboBox, "DOCUMENTO")
                TipoDocumentoComboBox.Items.Add("ADICIONAR...")
                If drpesquisar IsNot Nothing Then TipoDocumentoComboBox.Text = drpesquisar("DSC_TIPO_DOCUMENTO").ToString Else TipoDocumentoComboBox.Text = String.Empty
                blSelect = False
              End If
            Case "TransportadorTextBox"
              ' An empty transporter skips the lookup, and focus moves on.
              If TransportadorTextBox.Text <> String.Empty Then
                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = ComandoTxt.Transportador("A", TransportadorTextBox.Text)
                _dtTrans = New DataTable
                _drTRans = Nothing
                _oBrowser = New Almevik.FormbrowsePrd

                If _oAdo.GenericReadSql(_dtTrans, oComando, "Transportador") AndAlso _dtTrans.Rows.Count > 0 Then
                  ' The matches are shown in a browse window. Picking one puts its DSC_FANTASIA in
                  ' the box; leaving with Escape (_bEsc) keeps focus here.
                  _drTRans = _oBrowser.BrowseTable(_dtTrans, "Transportador", "F", False, False, False, True, True, False, False)

                  If Not _drTRans Is Nothing Then
                    TransportadorTextBox.Text = _drTRans("DSC_FANTASIA").ToString
                  End If
                  If _oBrowser._bEsc Then
                    blSelect = False
                  End If
                Else
                  ' No match clears the box and keeps focus on it.
                  MessageBox.Show(Me, "Não foi Possível Encontrar um Transportador Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                  blSelect = False
                  TransportadorTextBox.Text = String.Empty
                End If
              End If

          End Select

          If blSelect Then
            SelectNextControl(Me.ActiveControl, True, True, True, True)
          End If
          ' Enter is suppressed for every handled control, so it does not also reach the control
          ' itself.
          e.SuppressKeyPress = True
      End Select

    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro ENTER_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  Private Sub CelulartextBox_keyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
   Handles CelularTextBox.KeyPress
    Try
      ' Only digits and control characters such as Backspace reach the phone box.
      If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then
        e.Handled = True

      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro CelulartextBox_keyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  Private Sub CepTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CepTextBox.KeyPress
    Try
      ' Digits and control characters pass the first test. Enter (char 13) is a control character,
      ' so the second test swallows it to keep it out of the box.
      If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then
        e.Handled = True
      End If
      If e.KeyChar = Convert.ToChar(13) Then
        e.Handled = True
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro CepTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  Private Sub CodigoTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
   Handles CodigoTextBox.KeyPress
    Try
      ' Only letters and the four listed punctuation marks are blocked; digits and any other
      ' symbol are accepted.
      If Char.IsLetter(e.KeyChar) OrElse _
      e.KeyChar = "/" OrElse e.KeyChar = "-" OrElse e.KeyChar = "." OrElse e.KeyChar = "," Then
        e.Handled = True
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro CodigoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub
End Class
