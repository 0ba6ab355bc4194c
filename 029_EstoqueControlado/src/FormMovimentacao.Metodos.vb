' Manages the screen for movements of controlled products: it loads a selected movement into
' shared state, lets the user edit it, page through the day's movements or delete it, and logs
' each change. Most methods share the current record _drPesquisa, the command objects _oComando
' and _ocomandoLocal, and the lot-change state _bTrocou and _dtLote. Pesquisa builds and runs the
' query for a one-letter lookup code and replaces _oComando on every call, so any command text
' read later belongs to the last command set. PageIndice gets the day's list from the browse form
' kept in _oBrowse, reloads the neighbouring row through Pesquisa, and refreshes the screen with
' LimpaCampos, PreencheTela and Habilita. Helpers rethrow failures with their method name prefixed
' to the message, while the load event shows them in a message box.
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Conexao
Imports Conexao.Util
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

Partial Public Class FormMovimentacao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Método para carregar a estrutura de atualização dos controlados
    ''' </summary>
    Protected Sub CarregaEstrutura(Optional ByRef iSeq As Integer = 0)
        ' Fills strAtualiza from the loaded record _drPesquisa and the screen fields. A nonzero
        ' iSeq replaces the record's IDE_SEQFIS, so iSeq 3 stores 3 whatever the row holds.
        ' Patient, document and address fields are read only for movements flagged "V".
        Try

            ' Reset first, so any field the branches below skip keeps its default instead of a
            ' value from an earlier record.
            strAtualiza = Nothing
            With strAtualiza
                .sLoja = _drPesquisa("COD_LOJA").ToString
                .sProduto = _drPesquisa("COD_PRODUTO").ToString
                ' Key fields come from the loaded row rather than the screen, and the movement
                ' date is formatted through DToST.
                .sDataMovimentacao = _oData.DToST(CDate(_drPesquisa("DTA_MOVIMENTACAO").ToString), False)
                If iSeq = 0 Then
                    .iSeqfis = CInt(_drPesquisa("IDE_SEQFIS"))
                Else
                    .iSeqfis = iSeq
                End If

                .sMovimentacao = _drPesquisa("NRO_MOVIMENTACAO").ToString
                .sMs = _drPesquisa("COD_MS").ToString
                .sFlg = _drPesquisa("FLG_MOV").ToString
                ' A received date that holds only slashes, apart from surrounding spaces, counts
                ' as empty and falls back to the movement date.
                If txt_DataRec.Text.Replace("/", "").Trim = String.Empty Then
                    .sDataRec = .sDataMovimentacao
                Else
                    .sDataRec = _oData.CToST(txt_DataRec.Text.Trim)
                End If

                ' An empty prescription quantity becomes 0, and any other text goes through
                ' FormatDec.
                If (txt_QtdReceita.Text = String.Empty) Then
                    .dQtdReceita = 0
                Else
                    .dQtdReceita = objAUX.FormatDec(txt_QtdReceita.Text.Trim, 0, True)
                End If
                If .sFlg = "V" Then
                    .sObservacao = txt_Observacao.Text.ToUpper.Trim
                    .sNotificacao = txt_Notificacao.Text.Trim
                    .sComprador = txt_Comprador.Text.Trim
                    .sDocumento = txt_Doc.Text.Trim
                    ' Each combo supplies its SelectedValue only when it has items and shows text.
                    ' Otherwise the field is an empty string, so an empty list never reaches
                    ' SelectedValue.
                    If cb_Tipo.Items.Count > 0 Then
                        If cb_Tipo.Text <> String.Empty Then
                            .sTipoDoc = cb_Tipo.SelectedValue.ToString
                        Else
                            .sTipoDoc = String.Empty
                        End If
                    Else
                        .sTipoDoc = String.Empty
                    End If
                    If cb_UF.Items.Count > 0 Then
                        If cb_UF.Text <> String.Empty Then
                            .sUF = cb_UF.SelectedValue.ToString
                        Else
                            .sUF = String.Empty
                        End If
                    Else
                        .sUF = String.Empty
                    End If
                    If cb_Orgao.Items.Count > 0 Then
                        If cb_Orgao.Text <> String.Empty Then
                            .sOrgao = cb_Orgao.SelectedValue.ToString
                        Else
                            .sOrgao = String.Empty
                        End If
                    Else
                        .sOrgao = String.Empty
                    End If

                    .sPaciente = txt_Paciente.Text.ToUpper.Trim
                    ' Age text that is present but not numeric leaves sIdade as reset above;
                    ' numeric text is copied, and empty text gives an empty string.
                    If Not String.IsNullOrEmpty(txt_Idade.Text) Then
                        If IsNumeric(txt_Idade.Text) Then
                            .sIdade = txt_Idade.Text.Trim
                        End If
                    Else
                        .sIdade = String.Empty
                    End If

                    ' Sex is mapped by position: index 0 gives empty, 1 gives "M", and any other
                    ' index gives "F".
                    If cb_Sexo.SelectedIndex = 0 Then
                        .sSexo = String.Empty
                    ElseIf cb_Sexo.SelectedIndex = 1 Then
                        .sSexo = "M"
                    Else
                        .sSexo = "F"
                    End If

                    ' Use index 0 stores "S", and every other index stores "N".
                    If cb_Uso.SelectedIndex = 0 Then
                        .sUsu = "S"
                    Else
                        .sUsu = "N"
                    End If

                    .sCid = txt_CID.Text.Trim
                    .sCR = txt_CR.Text.Trim
                    .sMunicipio = txt_Cidade.Text.Trim
                    .sBairro = txt_Bairro.Text.Trim
                    .sLogradouro = txt_Endereco.Text.Trim
                    .sNumImovel = txt_NumEnd.Text.Trim
                    .sCep = txt_Cep.Text.Trim
                    .sFone = txt_Telefone.Text.Trim
                End If

                ' After a lot change, the lot text is taken only when _dtLote holds exactly one
                ' row; with none or several, sLote stays as reset.
                If _bTrocou Then
                    If _dtLote.Rows.Count = 1 Then
                        .sLote = txt_Lote.Text.Trim
                    End If
                Else
                    .sLote = txt_Lote.Text.Trim
                End If


            End With

        Catch ex As Exception
            ' The error is rethrown with the method name prepended to the message text.
            Throw New Exception("CarregaEstrutura -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the loaded movement after two confirmations and returns True only when the main
    ''' delete command succeeds. It acts only when a record is loaded and the product description on
    ''' screen still matches that record.
    ''' </summary>
    Private Function Exclusao() As Boolean
        Exclusao = False

        Dim strExMovimentacao As EstruturaControlados.MovimentacaoControlados
        strExMovimentacao = Nothing

        Try
            Dim bExcluiu As Boolean = False
            If Not _drPesquisa Is Nothing Then
                If _drPesquisa("DSC_PRODUTO").ToString = txt_Produto.Text Then
                    If MessageBox.Show(Me, "Deseja Excluir a Movimentação do Produto" & vbNewLine & _drPesquisa("COD_PRODUTO").ToString & ", do Registro de Controlado ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        If MessageBox.Show(Me, "Confirma Exclusão ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            bExcluiu = True
                        End If
                    End If

                    ' The key values for the delete and for the log come from the loaded row, not
                    ' from the screen.
                    If bExcluiu Then

                        strExMovimentacao.sLoja = _drPesquisa("COD_LOJA").ToString
                        strExMovimentacao.sDscProduto = _drPesquisa("DSC_PRODUTO").ToString
                        strExMovimentacao.sProduto = _drPesquisa("COD_PRODUTO").ToString
                        strExMovimentacao.sMovimentacao = _drPesquisa("NRO_MOVIMENTACAO").ToString
                        strExMovimentacao.sDataMovimentacao = _oData.DToST(CDate(_drPesquisa("DTA_MOVIMENTACAO").ToString), False)
                        strExMovimentacao.iSeqfis = CInt(_drPesquisa("IDE_SEQFIS"))
                        strExMovimentacao.sFlag = _drPesquisa("FLG_MOV").ToString
                        ' The log call comes before the delete runs, so it happens whether or not
                        ' the delete succeeds afterwards.
                        Registra_Ocor("Movimentação de Controlado Excluida Movimentação: " & strExMovimentacao.sMovimentacao & " " & "Data: " & strExMovimentacao.sDataMovimentacao & " Produto: " & strExMovimentacao.sDscProduto & " Ide_seqfis: " & CStr(strExMovimentacao.iSeqfis) & " Tipo: " & strExMovimentacao.sFlag & "!", strExMovimentacao.sDataMovimentacao, sCodLoja, "V", strExMovimentacao.sProduto, Almevik.ProPublicas.sUser, Nothing)
                        _oComando.CommandText = ClassComandos.Exclusao(strExMovimentacao.sLoja, strExMovimentacao.sProduto, strExMovimentacao.sMovimentacao, strExMovimentacao.sFlag, strExMovimentacao.sDataMovimentacao, CStr(strExMovimentacao.iSeqfis))
                        ' When VerBancos returns False, the same delete is also prepared on the
                        ' local command.
                        If Not VerBancos() Then
                            _ocomandoLocal.CommandText = ClassComandos.Exclusao(strExMovimentacao.sLoja, strExMovimentacao.sProduto, strExMovimentacao.sMovimentacao, strExMovimentacao.sFlag, strExMovimentacao.sDataMovimentacao, CStr(strExMovimentacao.iSeqfis))
                        End If

                        ' The local delete runs only after the main one succeeds and only when it
                        ' has command text. Its result does not change the return value.
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                            If _ocomandoLocal.CommandText <> String.Empty Then
                                _oAdo.GenericExecSqlNonQuery(_ocomandoLocal, True, False, True, True)
                            End If
                            Exclusao = True
                            ' On success the form is cleared, including the loaded record, then
                            ' locked, and focus returns to the date field for the next search.
                            LimpaCampos(True)
                            Habilita(False)
                            txt_Data.Clear()
                            txt_Data.SelectionStart = 0
                            txt_Data.Select()
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro Exclusao" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Both connections are bound before any query can run. The form then starts empty and locked,
    ''' the combo lists are filled, and focus goes to the date field.
    ''' </summary>
    Private Sub FormMovimentacao_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _ocomandoLocal.Connection = _oConexaoLocal
            _oComando.Connection = GenericCommand.GenericConnection
            LimpaCampos(True)
            Habilita(False)
            InicializaCampos()
            txt_Data.SelectionStart = 0
            txt_Data.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMovimentacao_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Sets which editing fields are enabled. A loaded record whose FLG_MOV is not "V" forces bHab
    ''' to False, so only sale movements can have these fields unlocked.
    ''' </summary>
    Protected Sub Habilita(bHab As Boolean)
        Dim bExclusao As Boolean = False
        Try
            If Not _drPesquisa Is Nothing Then
                If Not _drPesquisa("FLG_MOV") = "V" Then
                    bExclusao = True
                End If
            End If
            If bExclusao Then
                bHab = False
            End If
            txt_Bairro.Enabled = bHab
            txt_Cep.Enabled = bHab
            txt_Cidade.Enabled = bHab
            txt_CID.Enabled = bHab
            txt_Comprador.Enabled = bHab
            txt_Doc.Enabled = bHab
            txt_DataRec.Enabled = bHab
            txt_Endereco.Enabled = bHab
            txt_EstoqueIni.Enabled = bHab
            txt_Especialidade.Enabled = bHab
            txt_Idade.Enabled = bHab
            txt_Notificacao.Enabled = bHab
            txt_CR.Enabled = bHab
            txt_NumEnd.Enabled = bHab
            txt_Observacao.Enabled = bHab
            txt_Paciente.Enabled = bHab
            txt_Prescritor.Enabled = bHab
            txt_QtdReceita.Enabled = bHab
            txt_Telefone.Enabled = bHab
            cb_Tipo.Enabled = bHab
            cb_Orgao.Enabled = bHab
            cb_UF.Enabled = bHab
            cb_Sexo.Enabled = bHab
            cb_Uso.Enabled = bHab
            ' The lot stays editable for a non-sale record even though the other fields are
            ' locked.
            If bHab OrElse bExclusao Then
                txt_Lote.Enabled = True
            Else
                txt_Lote.Enabled = False
            End If

            ' Supplier and invoice are enabled only when a non-sale record is loaded. For "M" they
            ' are then set to bHab, which was already forced to False above, so they end disabled.
            ' Other non-"V" flags leave them enabled.
            txt_Fornecedor.Enabled = bExclusao
            txt_NF.Enabled = bExclusao
            If Not _drPesquisa Is Nothing Then
                If _drPesquisa("FLG_MOV") = "M" Then
                    txt_Fornecedor.Enabled = bHab
                    txt_NF.Enabled = bHab
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Habilita -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the browse form modally in report mode "R". The instance stays in _oBrowse, which
    ''' PageIndice later uses for its movement query.
    ''' </summary>
    Protected Sub Imprimir()
        Try
            _oBrowse = New FormBrowse
            _oBrowse.Size = New Size(250, 340)
            _oBrowse.Text = "Relatórios"
            _oBrowse._sOpcao = "R"
            _oBrowse.ShowDialog(Me)

        Catch ex As Exception
            Throw New Exception("Imprimir -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each call widens the type dropdown by a further 100 pixels. The load event calls this once
    ''' before the lists are filled.
    ''' </summary>
    Private Sub InicializaCampos()
        Try
            cb_Tipo.DropDownWidth = cb_Tipo.DropDownWidth + 100

            Lista_Documento()
            Lista_Orgao()
            Lista_Receita()
            Lista_UF()
        Catch ex As Exception
            Throw New Exception("InicializaCampos -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears every field. Age and ordered quantity reset to "0" and prescription quantity to "1".
    ''' With bDados True the loaded record is dropped too, so Habilita, Exclusao and PageIndice then
    ''' treat the form as holding no record.
    ''' </summary>
    Protected Sub LimpaCampos(bDados As Boolean)
        Try
            txt_Bairro.Text = String.Empty
            txt_Cep.Text = String.Empty
            txt_CID.Text = String.Empty
            txt_Cidade.Text = String.Empty
            txt_Comprador.Text = String.Empty
            txt_DigCR.Text = String.Empty
            txt_Doc.Text = String.Empty
            txt_Codigo.Text = String.Empty
            FabricanteTextBox.Text = String.Empty
            TextBoxCodMS.Text = String.Empty
            txt_DataRec.Text = String.Empty
            txt_Endereco.Text = String.Empty
            txt_Especialidade.Text = String.Empty
            txt_EstoqueIni.Text = String.Empty
            txt_Fornecedor.Text = String.Empty
            txt_Idade.Text = "0"
            txt_Produto.Text = String.Empty
            txt_Lote.Text = String.Empty
            txt_DscMovimentacao.Text = String.Empty
            txt_NF.Text = String.Empty
            txt_Notificacao.Text = String.Empty
            txt_NroMovimentacao.Text = String.Empty
            txt_CR.Text = String.Empty
            txt_NumEnd.Text = String.Empty
            txt_Observacao.Text = String.Empty
            txt_Paciente.Text = String.Empty
            txt_Prescritor.Text = String.Empty
            txt_QtdPedido.Text = "0"
            txt_QtdReceita.Text = "1"
            txt_Telefone.Text = String.Empty
            txt_Cidade.Text = String.Empty
            txt_Bairro.Text = String.Empty
            txt_Endereco.Text = String.Empty
            txt_NumEnd.Text = String.Empty
            txt_Cep.Text = String.Empty
            cb_UF.Text = String.Empty
            cb_Tipo.Text = String.Empty
            cb_Orgao.Text = String.Empty
            cb_Sexo.Text = String.Empty
            cb_Uso.Text = String.Empty
            If bDados Then
                _drPesquisa = Nothing
            End If

        Catch ex As Exception
            Throw New Exception("LimpaCampos -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets all per-record state, including the lot-change flag and a fresh empty lot table, so
    ''' the next record starts with no pending lot change.
    ''' </summary>
    Private Sub LimpaVariaveis()
        Try
            _drPesquisa = Nothing
            _bTrocou = False
            strMovimentacao = Nothing
            strAtualiza = Nothing
            _dtLote = New DataTable
            _bValLote = False
            _strUltimo = Nothing

        Catch ex As Exception
            Throw New Exception("Erro LimpaVariaveis" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes log entries for an update using the loaded record and the current _oComando text. It
    ''' therefore needs _drPesquisa still set and the update command already assigned.
    ''' </summary>
    Private Sub Ocorrencia()
        Try
            Dim sData As String
            ' The current time is turned into text here and parsed back with CDate for each entry,
            ' so all entries from one call carry the same date.
            sData = Date.Now.ToString

            Dim sMsg As String
            ' With a lot change, each row in _dtLote gets two entries: a line from the original
            ' lot to the new one, then the command text. If _dtLote has no rows, nothing is
            ' logged.
            If _bTrocou Then
                If _dtLote.Rows.Count > 0 Then
                    For Each drow As DataRow In _dtLote.Rows
                        sMsg = String.Empty
                        sMsg = "L ORIGEM : " & _drPesquisa("NRO_LOTE").ToString & " Alterado Para L  : " & drow("NRO_LOTE").ToString

                        ' A row is marked EXISTENTE only when the table has an EXISTE column and
                        ' that row's value is true; otherwise it is marked INEXISTENTE.
                        If _dtLote.Columns.IndexOf("EXISTE") >= 0 AndAlso CBool(drow("EXISTE")) Then
                            sMsg = (sMsg & " EXISTENTE")
                        Else
                            sMsg = (sMsg & " INEXISTENTE")
                        End If

                        sMsg = sMsg & ", QUANTIDADE : " & drow("QUANTIDADE").ToString & ", " & "MOVIMENTACAO : " & _drPesquisa("NRO_MOVIMENTACAO").ToString &
                               ", " & "TIPO : " & _drPesquisa("FLG_MOV").ToString & "  DATA DA MOVIMENTACAO : " & _oData.DToST(CDate(_drPesquisa("DTA_MOVIMENTACAO").ToString), False) & "  SEQFIS : " & _drPesquisa("IDE_SEQFIS").ToString.Trim

                        Registra_Ocor(sMsg, _oData.DToST(CDate(sData), False), _sLoja, "V", _drPesquisa("COD_PRODUTO").ToString, Almevik.ProPublicas.sUser, Nothing)
                        Registra_Ocor(_oComando.CommandText, _oData.DToST(CDate(sData), False), _sLoja, "V", _drPesquisa("COD_PRODUTO").ToString, Almevik.ProPublicas.sUser, Nothing)

                        drow = Nothing
                    Next
                End If
            Else
                ' Without a lot change, one fixed message and the command text are logged.
                Registra_Ocor("Atualização de Controlado Realizada.", _oData.DToST(CDate(sData), False), _sLoja, "V", _drPesquisa("COD_PRODUTO").ToString, Almevik.ProPublicas.sUser, Nothing)
                Registra_Ocor(_oComando.CommandText, _oData.DToST(CDate(sData), False), _sLoja, "V", _drPesquisa("COD_PRODUTO").ToString, Almevik.ProPublicas.sUser, Nothing)
            End If

        Catch ex As Exception
            Throw New Exception("Ocorrencia -" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves to the next or previous movement of the day given in txt_Data, wrapping around at both
    ''' ends. It needs a loaded record and an _oBrowse instance, because the list comes from
    ''' _oBrowse.PsqMovimentacao.
    ''' </summary>
    Protected Sub PageIndice(bNext As Boolean)
        Try
            If _drPesquisa Is Nothing Then
                Exit Sub
            End If
            ' The progress alert shown here is closed in the Finally block.
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Produto"
            _oMsg.Show()
            _oMsg.lblMSG.Refresh()

            _dtMovimentacoes = New DataTable

            _bPage = True
            Dim sData As String
            Dim bUltimo As Boolean = False
            Dim bPrimeiro As Boolean = False
            Dim drow As DataRow
            Dim iRowAtu As Integer = 0
            Dim iRow As Integer = -1


            ' A valid date is converted with CToS. Otherwise the raw text is used with slashes and
            ' underscores stripped. An empty result skips the query, which leaves the fresh empty
            ' table and ends the method.
            If objAUX.TestData(txt_Data.Text.Trim) Then
                sData = _oData.CToS(txt_Data.Text.Trim)
            Else
                sData = txt_Data.Text.Replace("/", "").Replace("_", "")
            End If

            If Not String.IsNullOrEmpty(sData) Then
                _dtMovimentacoes = _oBrowse.PsqMovimentacao(sData, _bPage)
            End If

            If _dtMovimentacoes.Rows.Count > 0 AndAlso Not _drPesquisa Is Nothing Then
                ' Finds the current row by product, movement number, date and lot. Going forward,
                ' the loop keeps scanning through consecutive matches, so iRow ends on the last of
                ' them; going back, it stops at the first. The first non-matching row after a
                ' match ends the search.
                For i As Integer = 0 To _dtMovimentacoes.Rows.Count - 1
                    If _drPesquisa("COD_PRODUTO").ToString = _dtMovimentacoes.Rows(i)("COD_PRODUTO").ToString AndAlso _drPesquisa("NRO_MOVIMENTACAO").ToString = _dtMovimentacoes.Rows(i)("NRO_MOVIMENTACAO").ToString AndAlso _drPesquisa("DTA_MOVIMENTACAO").ToString = _dtMovimentacoes.Rows(i)("DTA_MOVIMENTACAO").ToString AndAlso _drPesquisa("NRO_LOTE").ToString = _dtMovimentacoes.Rows(i)("NRO_LOTE").ToString Then
                        iRow = i
                        If bNext Then
                            Continue For
                        Else
                            Exit For
                        End If
                    ElseIf iRow > -1 Then
                        Exit For
                    End If
                Next

                If iRow > -1 Then
                    ' _drPesquisa is cleared here, so if the reload below throws, the form is left
                    ' with no loaded record.
                    _drPesquisa = Nothing
                    drow = Nothing
                    ' Example with 5 rows: next from index 4 wraps to 0, previous from index 0
                    ' wraps to 4, and otherwise the index moves by one.
                    If iRow = _dtMovimentacoes.Rows.Count - 1 Then
                        bUltimo = True
                    End If
                    If iRow = 0 Then
                        bPrimeiro = True
                    End If

                    iRowAtu = -1
                    If bNext Then
                        If bUltimo Then
                            iRowAtu = 0
                        Else
                            iRowAtu = iRow + 1
                        End If
                    Else
                        If bPrimeiro Then
                            iRowAtu = _dtMovimentacoes.Rows.Count - 1
                        Else
                            iRowAtu = iRow - 1
                        End If
                    End If

                    If iRowAtu > -1 Then
                        drow = _dtMovimentacoes.Rows(iRowAtu)
                        LimpaCampos(True)
                        Habilita(False)

                        ' The chosen row is queried again through Pesquisa "P" to get its full
                        ' details. The result table is copied and its first row kept; an empty
                        ' result makes Rows(0) throw, and that error is wrapped below.
                        _drPesquisa = Pesquisa("P", String.Empty, drow).Copy.Rows(0)
                        PreencheTela(_drPesquisa)
                        Habilita(True)
                    End If
                    If Not _drPesquisa Is Nothing Then
                        ' The record now shown is stored in _strUltimo.
                        _strUltimo.sCodLoja = _drPesquisa("COD_LOJA").ToString
                        _strUltimo.sNroMov = _drPesquisa("NRO_MOVIMENTACAO").ToString
                        _strUltimo.sCodProd = _drPesquisa("COD_PRODUTO").ToString
                        _strUltimo.sDtaMov = _oData.DToS(CDate(_drPesquisa("DTA_MOVIMENTACAO")))
                        _strUltimo.iSeqfis = CInt(_drPesquisa("IDE_SEQFIS").ToString)
                    End If
                End If
            End If


        Catch ex As Exception
            Throw New Exception("PageIndice -" & vbNewLine & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the lookup chosen by a one-letter code and reads its rows into a table named "TB_" plus
    ''' the code. Each call replaces _oComando with a new command on the shared connection, so the
    ''' command text afterwards is this query's. The read runs only when a command text has been
    ''' set.
    ''' </summary>
    Protected Function Pesquisa(ByRef sTipo As String, Optional sAux As String = "", Optional drow As DataRow = Nothing) As DataTable
        Pesquisa = New DataTable
        Try
            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection

            Select Case sTipo
                Case "L"
                    _oComando.CommandText = ClassComandos.ListaLote(_sLoja, sAux)
                Case "M"
                    _oComando.CommandText = ClassComandos.ListaMedico(sAux)
                Case "O"
                    _oComando.CommandText = ClassComandos.ListaOrgao()
                Case "P"
                    ' For "P" the key comes from the row passed in, so drow must not be Nothing.
                    ' After a lot change, an empty lot is passed instead of the row's lot.
                    strMovimentacao = Nothing
                    With strMovimentacao
                        .sLoja = drow("COD_LOJA").ToString
                        .sMovimentacao = drow("NRO_MOVIMENTACAO").ToString
                        .sProduto = drow("COD_PRODUTO").ToString
                        .sDataMovimentacao = _oData.CToS(drow("DTA_MOVIMENTACAO").ToString)
                        .sFlag = drow("FLG_MOV").ToString
                        .iSeqfis = CInt(drow("IDE_SEQFIS"))
                        If _bTrocou Then
                            .sLote = String.Empty
                        Else
                            .sLote = drow("NRO_LOTE").ToString
                        End If

                    End With
                    _oComando.CommandText = ClassComandos.PsqControlados(strMovimentacao)
                Case "R"
                    _oComando.CommandText = ClassComandos.ListaReceituario
                Case "T"
                    _oComando.CommandText = ClassComandos.ListaDocumento("")
                Case "U"
                    _oComando.CommandText = ClassComandos.ListaUF
            End Select
            If _oComando.CommandText <> String.Empty Then
                If _oAdo.GenericReadSql(Pesquisa, _oComando, "TB_" & sTipo.Trim, Nothing, True) Then
                    Dim i As Integer = Pesquisa.Rows.Count
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Pesquisa -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks up a prescriber by CR and copies the first match into the CR, name, specialty and
    ''' council fields. The result is True whenever Pesquisa returns without throwing, because
    ''' Pesquisa always returns a DataTable. An unmatched CR therefore also gives True and leaves
    ''' the fields untouched.
    ''' </summary>
    Protected Function PreencheMedico(sCR As String) As Boolean
        Try
            Dim dtMed As New DataTable
            Dim drow As DataRow
            dtMed = Pesquisa("M", sCR, Nothing)
            If dtMed.Rows.Count > 0 Then
                drow = dtMed.Rows(0)
                txt_CR.Text = dtMed.Rows(0)("CR").ToString
                txt_Prescritor.Text = dtMed.Rows(0)("PRESCRITOR").ToString
                txt_Especialidade.Text = dtMed.Rows(0)("ESPECIALIDADE").ToString
                txt_DigCR.Text = dtMed.Rows(0)("ORGAO").ToString
            End If
            PreencheMedico = dtMed IsNot Nothing
        Catch ex As Exception
            Throw New Exception("PreencheMedico -" & vbNewLine & ex.Message)
        End Try
    End Function

End Class
