' Looks up controlled-product movements and loads the chosen one into the form. It also handles
' the lot, doctor, occurrence and combo-list lookups that go with it. ListaDataMovimentacao
' chooses a browse mode from the typed date and calls PsqMovimentacao. That method stores the
' chosen row in the shared _drPesquisa and passes it to PreencheTela. TrocaLote, PsqMedico and
' VerificaOcorrencia later read that same _drPesquisa. Several methods replace or reuse the shared
' _oComando and _oBrowse, so each query or browse overwrites what the previous one left there.
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas

Partial Public Class FormMovimentacao
    Inherits System.Windows.Forms.Form

#Region " Procedimentos do Formulário "

    ''' <summary>
    ''' Preenchimento da Tela com o Resultado da Pesquisa ou o Digitado
    ''' </summary>
    Private Sub PreencheTela(ByVal drPesquisa As DataRow)
        ' Only used by the document-type fallback query further down; every other field comes
        ' straight from the row.
        Dim dtDados As New DataTable

        Try

            ' With a Nothing row the method does nothing, so every control keeps whatever text it
            ' already had.
            If drPesquisa IsNot Nothing Then

                With drPesquisa

                    ' The date column is passed through _oData.DToC for display, while the other
                    ' text fields take the raw column text via ToString.
                    txt_Data.Text = _oData.DToC(.Item("DTA_MOVIMENTACAO"))
                    txt_Codigo.Text = .Item("COD_PRODUTO").ToString()
                    txt_Produto.Text = .Item("DSC_PRODUTO").ToString()
                    FabricanteTextBox.Text = .Item("DSC_FABRICANTE").ToString()
                    TextBoxCodMS.Text = .Item("COD_MS").ToString()
                    txt_NroMovimentacao.Text = .Item("NRO_MOVIMENTACAO").ToString()
                    txt_DscMovimentacao.Text = .Item("MOVIMENTACAO").ToString()
                    txt_QtdPedido.Text = objAUX.FormatDec(.Item("QTD_PEDIDO"), 0)
                    txt_EstoqueIni.Text = objAUX.FormatDec(.Item("QTD_ESTOQUE_ANTERIOR").ToString(), 0)
                    ' The receipt combo is only set once it has been loaded with items, so calling
                    ' this before the lists are filled leaves it untouched.
                    If cb_Receita.Items.Count > 0 Then
                        cb_Receita.SelectedValue = .Item("COD_RECEITUARIO").ToString()
                    End If
                    txt_Lote.Text = .Item("NRO_LOTE").ToString()
                    ' The row is not read here, so an empty quantity defaults to "1"; the sale
                    ' branch below overwrites it from QTD_RECEITA.
                    If txt_QtdReceita.Text.Trim() = String.Empty Then
                        txt_QtdReceita.Text = "1"
                    End If

                    ' Only a sale (FLG_MOV "V") whose FLG_CON is "I" is labelled as an inclusion;
                    ' every other combination, receipts included, is shown as a consultation.
                    If .Item("FLG_MOV").ToString() = "V" AndAlso .Item("FLG_CON").ToString() = "I" Then
                        txt_Operacao.Text = "Inclusão"
                    Else
                        txt_Operacao.Text = "Consulta"
                    End If

                    'Se Recebimento ou Devolução
                    If .Item("FLG_MOV") = "R" Then
                        ' Only movements flagged "R" fill supplier and invoice; for other flags
                        ' these two boxes keep their previous text.
                        txt_Fornecedor.Text = .Item("DSC_FANTASIA").ToString()
                        txt_NF.Text = .Item("NRO_NOTA").ToString()
                    End If

                    ' The sale branch fills prescription, buyer, patient and address data, all
                    ' from the same row.
                    If .Item("FLG_MOV") = "V" Then

                        'Venda
                        txt_Notificacao.Text = .Item("DSC_NOTIFICACAO").ToString()
                        txt_CR.Text = .Item("NRO_CRM").ToString()
                        txt_Observacao.Text = .Item("DSC_OBSERVACAO").ToString()

                        ' The doctor lookup runs only when a CRM number is present after trimming,
                        ' so blank CRMs leave the prescriber fields as they are.
                        If Not String.IsNullOrEmpty(txt_CR.Text.Trim()) Then
                            PreencheMedico(txt_CR.Text)
                        End If

                        txt_DataRec.Text = .Item("DTA_RECEITA").ToString()
                        txt_Comprador.Text = .Item("DSC_COMPRADOR").ToString()
                        txt_Doc.Text = .Item("NRO_DOCUMENTO").ToString()
                        ' A stored document code selects the combo entry directly. When the code
                        ' is empty, the description of the first row returned by
                        ' ListaDocumento("2") is written as the combo text instead.
                        If cb_Tipo.Items.Count > 0 AndAlso .Item("COD_TIPO_DOCUMENTO").ToString() <> String.Empty Then
                            cb_Tipo.SelectedValue = .Item("COD_TIPO_DOCUMENTO").ToString()
                        ElseIf cb_Tipo.Items.Count > 0 AndAlso .Item("COD_TIPO_DOCUMENTO").ToString() = String.Empty AndAlso cb_Tipo.Items.Count > 0 Then
                            ' Reuses the shared _oComando, so it runs on whatever connection the
                            ' last method that created the command assigned.
                            _oComando.CommandText = ClassComandos.ListaDocumento("2")
                            If _oAdo.GenericReadSql(dtDados, _oComando, "Documento") Then
                                If dtDados.Rows.Count > 0 Then
                                    cb_Tipo.Text = dtDados.Rows(0)("DSC_TIPO_DOCUMENTO").ToString()
                                End If
                            End If
                        End If
                        If cb_Receita.Items.Count > 0 Then
                            cb_Receita.SelectedValue = .Item("COD_RECEITUARIO").ToString()
                        End If
                        ' Only "S" maps to index 0; any other value, including null, selects index
                        ' 1.
                        If .Item("FLG_PROLONGADO").ToString() = "S" Then
                            cb_Uso.SelectedIndex = 0
                        Else
                            cb_Uso.SelectedIndex = 1
                        End If
                        txt_Paciente.Text = .Item("DSC_PACIENTE").ToString()
                        txt_CID.Text = .Item("COD_CID").ToString()
                        txt_Idade.Text = .Item("NRO_IDADE").ToString()
                        If .Item("ORIGEM").ToString() <> String.Empty Then
                            cb_Orgao.SelectedValue = .Item("ORIGEM").ToString()
                        End If
                        ' Blank sex selects index 0, "M" selects index 1, and anything else falls
                        ' to index 2.
                        If .Item("FLG_SEXO").ToString().Trim() = String.Empty Then
                            cb_Sexo.SelectedIndex = 0
                        ElseIf .Item("FLG_SEXO").ToString() = "M" Then
                            cb_Sexo.SelectedIndex = 1
                        Else
                            cb_Sexo.SelectedIndex = 2
                        End If
                        ' A stored state code is selected by value; without one, the last item of
                        ' a non-empty list is chosen.
                        If .Item("COD_UF").ToString() <> String.Empty Then
                            cb_UF.SelectedValue = .Item("COD_UF").ToString()
                        ElseIf cb_UF.Items.Count > 0 Then
                            cb_UF.SelectedIndex = cb_UF.Items.Count - 1
                        End If
                        ' FormatDec is asked for zero decimals, so the recipe quantity is shown as
                        ' a whole number.
                        txt_QtdReceita.Text = objAUX.FormatDec(.Item("QTD_RECEITA"), 0)
                        txt_Cidade.Text = .Item("MUNICIPIO").ToString()
                        txt_Bairro.Text = .Item("BAIRRO").ToString()
                        txt_Endereco.Text = .Item("NOME_LOGRADOURO").ToString()
                        txt_NumEnd.Text = .Item("NRO_IMOVEL").ToString()
                        txt_Cep.Text = .Item("NRO_CEP").ToString()
                        txt_Telefone.Text = .Item("NRO_FONE").ToString()
                        ' The recipe date may hold only mask slashes, e.g. "  /  /    ", which
                        ' becomes empty after removing "/" and trimming; in that case the movement
                        ' date is copied in as the recipe date.
                        If txt_DataRec.Text.Replace("/", "").Trim() = String.Empty AndAlso (.Item("DTA_MOVIMENTACAO").ToString() <> String.Empty) Then txt_DataRec.Text = .Item("DTA_MOVIMENTACAO").ToString()
                        If txt_QtdReceita.Text.Trim() = String.Empty Then
                            txt_QtdReceita.Text = "1"
                        End If
                    End If

                End With

            End If

        Catch ex As Exception
            ' Only the message text travels on, prefixed with the method name and a new line, so
            ' callers see which routine failed.
            Throw New Exception("PreencheTela -" & vbNewLine & ex.Message)
        End Try

    End Sub

#End Region

#Region " Procedimentos Genéricos "

    ''' <summary>
    ''' Carrega Tabela de Lote
    ''' </summary>
    Protected Function PsqLoteMovimentacao(ByVal strMovimentacao As EstruturaControlados.MovimentacaoControlados) As DataSet

        ' The result starts as an empty DataSet, and only a successful read that yields at least
        ' one table replaces it.
        Dim dsDados As New DataSet
        PsqLoteMovimentacao = New DataSet

        Try

            ' Replaces the shared _oComando, so later users of _oComando, such as PreencheTela's
            ' fallback, run on this new command.
            _oComando = New Conexao.GenericCommand

            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oComando.CommandText = ClassComandos.PsqLoteMovimentado(strMovimentacao)

            ' The result table is named after the movement items table so callers can find it by
            ' that name.
            If _oAdo.GenericReadSql(dsDados, _oComando, "TB_ITENS_MOVIMENTACAO_CONTROLADOS") Then
                If dsDados.Tables.Count > 0 Then
                    PsqLoteMovimentacao = dsDados
                End If
            End If

        Catch ex As Exception
            Throw New Exception("PsqLoteMovimentacao -" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Lists doctors filtered by sCodigo in a browse, copies the chosen doctor into the prescriber
    ''' fields, and returns True only when a matching CR row was found and shown.
    ''' </summary>
    Protected Function PsqMedico(Optional ByVal sCodigo As String = "") As Boolean

        Dim dtDados As New DataTable
        Dim drDados() As DataRow = Nothing

        Try

            PsqMedico = False

            ' A new browse is created on each call, so the Esc flag checked below belongs to this
            ' search only.
            _oBrowse = New FormBrowse

            'monta o array de medico
            dtDados = Pesquisa("M", sCodigo)

            If dtDados.Rows.Count > 0 Then

                _oBrowse._dtPesquisa = dtDados
                _oBrowse.Size = New Size(535, 220)
                _oBrowse.Text = "Médico"
                _oBrowse._sOpcao = "M"
                _oBrowse.ShowDialog(Me)

                'Captura Interna do Formulário, a mesma da externa
                sCodigo = _oBrowse._sResultado

                If Not _oBrowse._bSEsc AndAlso Not String.IsNullOrEmpty(sCodigo) Then

                    ' The code picked in the browse is matched back to its full row with an
                    ' equality filter on the CR column.
                    drDados = dtDados.Select("CR=" & "'" & sCodigo & "'")

                    If Not drDados Is Nothing AndAlso drDados.Length > 0 Then

                        dtDados = New DataTable
                        ' Copying the matched rows into a fresh table lets the first match be read
                        ' through Rows(0).
                        dtDados = drDados.CopyToDataTable()

                        With dtDados.Rows(0)

                            txt_CR.Text = .Item("CR").ToString()
                            txt_Prescritor.Text = .Item("PRESCRITOR").ToString()
                            txt_Especialidade.Text = .Item("ESPECIALIDADE").ToString()
                            txt_DigCR.Text = .Item("ORGAO").ToString()

                        End With

                    Else

                        ' A code that is not found shows a message and leaves with the result
                        ' still False; the prescriber fields are not touched.
                        MessageBox.Show("Código CR não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Exit Function

                    End If

                End If

            End If

            ' When the browse reports Esc, the doctor of the currently loaded movement is restored
            ' from its NRO_CRM. This needs _drPesquisa to be set.
            If _oBrowse._bSEsc Then

                PreencheMedico(_drPesquisa.Item("NRO_CRM").ToString())

            End If

            ' drDados stays Nothing when nothing was listed or the browse was escaped, so both
            ' cases return False.
            PsqMedico = Not drDados Is Nothing

        Catch ex As Exception
            Throw New Exception("PsqMedico -" & vbNewLine & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Pesquisa Movimentação
    ''' </summary>
    Protected Function PsqMovimentacao(ByRef sData As String, ByRef sTipo As String) As Boolean

        Dim dtDados As New DataTable
        Dim sShow As FrmShowAlert = Nothing
        Dim bExcluido As String = String.Empty

        Try

            PsqMovimentacao = False

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            ' The alert shows the date in display form only when one was supplied, so type "A"
            ' searches show no date.
            IniciaShow(sShow, "Verificando Movimentações" & If(sData <> String.Empty, " dia " & objDATA.SToC(sData), "") & " !", Me, 0, True)

            ' bExcluido starts as "S" and is handed to objINI.VarIni with Online.ini in the
            ' current directory. Its upper-cased value is then passed on as a Boolean (= "S") to
            ' both the query and the browse.
            bExcluido = "S"
            objINI.VarIni("Controlado", "Excluido", bExcluido, CurDir() & "\Online.ini", "RW")


            bExcluido = bExcluido.ToUpper


            ' "A" (no date) lists dates in a browse of its own query. "B" (date given) lets the
            ' browse run its own movement search. Any other type changes nothing, and the previous
            ' _drPesquisa is kept.
            Select Case sTipo.ToUpper

                Case "A"

                    _oComando.CommandText = ClassComandos.PsqDataMovimentacao(_sLoja, sData, bExcluido = "S")

                    If _oAdo.GenericReadSql(dtDados, _oComando, "Data") AndAlso dtDados.Rows.Count > 0 Then

                        ' The progress alert is closed before the modal browse opens, so it does
                        ' not sit over the dialog.
                        FechaShowAndNull(sShow)

                        _oBrowse = New FormBrowse

                        _oBrowse._sOpcao = "D"
                        _oBrowse._dtPesquisa = dtDados
                        _oBrowse.Text = "Período"

                        _oBrowse._strUltimo = _strUltimo
                        _oBrowse._bExcluido = bExcluido = "S"
                        _oBrowse.ShowDialog(Me)

                        ' Only a confirmed choice clears the state and copies back the result
                        ' table, the chosen row and the last-position marker. On Esc the previous
                        ' _drPesquisa stays and is reloaded below.
                        If Not _oBrowse._bSEsc Then
                            LimpaVariaveis()
                            _dtMovimentacoes = _oBrowse._dtPesquisa
                            _drPesquisa = _oBrowse._drResultado
                            _strUltimo = _oBrowse._strUltimo
                        End If

                    End If

                Case "B"

                    _oBrowse = New FormBrowse
                    _oBrowse._strUltimo = _strUltimo
                    _oBrowse._bExcluido = bExcluido = "S"
                    _oBrowse.PsqMovimentacao(sData, False)

                    If Not _oBrowse._bSEsc Then
                        LimpaVariaveis()
                        _dtMovimentacoes = _oBrowse._dtPesquisa
                        _drPesquisa = _oBrowse._drResultado
                        _strUltimo = _oBrowse._strUltimo
                    End If

            End Select

            'Carrega a Tela
            If Not _drPesquisa Is Nothing Then

                ' A second alert covers the screen fill; the Finally block closes it.
                IniciaShow(sShow, "Verificando Informações !", Me, 0, True)

                ' AndAlso binds tighter than OrElse, so this reads as "N" OrElse ("S" and sale and
                ' no controlled number). Both branches run the same clear, enable and fill
                ' sequence.
                If _drPesquisa("FLG_CONTROLE").ToString() = "N" OrElse _drPesquisa("FLG_CONTROLE").ToString() = "S" AndAlso _drPesquisa("FLG_MOV").ToString() = "V" AndAlso _drPesquisa("NRO_CONTROLADO") Is DBNull.Value Then

                    Call LimpaCampos(False)

                    Call Habilita(True)

                    'Preenche os Campos
                    Call PreencheTela(_drPesquisa)

                Else

                    Call LimpaCampos(False)

                    Call Habilita(True)

                    'Preenche os Campos
                    Call PreencheTela(_drPesquisa)

                End If

            ElseIf Not _oBrowse._bSEsc AndAlso _drPesquisa Is Nothing Then

                ' The "no movements" message appears only when the browse was not escaped and no
                ' row is loaded.
                FechaShowAndNull(sShow)

                Call MessageBox.Show("Não há Movimentação de Produtos Controlados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            End If

            ' True whenever a row is loaded, including a row kept from an earlier search after an
            ' escaped browse.
            PsqMovimentacao = Not _drPesquisa Is Nothing

            ' Focus goes to the first enabled field in the order supplier, invoice, lot, and
            ' otherwise to the recipe quantity.
            If PsqMovimentacao Then

                If txt_Fornecedor.Enabled Then
                    txt_Fornecedor.Focus()
                    txt_Fornecedor.Select()

                ElseIf txt_NF.Enabled Then
                    txt_NF.Focus()
                    txt_NF.Select()

                ElseIf txt_Lote.Enabled Then
                    txt_Lote.Focus()
                    txt_Lote.Select()

                Else
                    txt_QtdReceita.Focus()
                    txt_QtdReceita.Select()

                End If

            End If

        Catch ex As Exception
            Throw New Exception("PsqMovimentacao -" & vbNewLine & ex.Message)
        Finally
            ' Runs on every path, including errors, so no progress alert is left open.
            FechaShowAndNull(sShow)
        End Try

    End Function

    ''' <summary>
    ''' Sai do Sistema
    ''' </summary>
    Protected Sub Sair()
        Dim sData As String

        Try

            If MessageBox.Show("Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                ' Removing the mask characters "_" and "/" turns an untouched date box into an
                ' empty string.
                sData = txt_Data.Text.Replace("_", "").Replace("/", "").Trim()

                LimpaVariaveis()
                LimpaCampos(True)

                ' Exiting works in two steps. With no date typed the form closes; with a date
                ' typed the screen is cleared and disabled, and focus returns to an empty date box
                ' for a new search.
                If String.IsNullOrEmpty(sData) Then
                    Me.Close()
                Else

                    LimpaCampos(True)
                    Habilita(False)

                    txt_Data.Clear()
                    txt_Data.Select(0, 0)
                    ' After the box is cleared and the caret placed at position 0, a Backspace
                    ' keystroke is sent to the active control, and the caret is then set back to
                    ' the start.
                    SendKeys.Send("{BACKSPACE}")
                    Me.txt_Data.SelectionStart = 0
                    txt_Data.Select()

                End If

            End If

        Catch ex As Exception
            Throw New Exception("Sair -" & vbNewLine & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Troca do Lote
    ''' </summary>
    Protected Function TrocaLote() As Boolean
        ' objTroca serves both as the lot-picker dialog and as the builder of the lot table layout
        ' through DesenhaTableLote.
        Dim objTroca As New FormTrocaLote
        Dim drLote() As DataRow = Nothing
        Dim bInclui As Boolean = False
        Dim sLotes As String = String.Empty

        Try

            ' _bValLote gates the body and is flipped at the end. Starting False, one call runs
            ' the checks and sets it True, and the next call skips them and sets it back to False.
            ' The early Exit Function paths skip the flip and leave it False.
            TrocaLote = False

            If Not _bValLote Then

                'Pesquisa os Lotes 
                _dtLote = Pesquisa("L", _drPesquisa("COD_PRODUTO").ToString())

                ' An empty lot box opens the lot picker. A different lot number is checked against
                ' stock. The same lot number simply restores the text and returns False.
                If txt_Lote.Text.Trim() = String.Empty Then

                    bInclui = True

                ElseIf txt_Lote.Text <> _drPesquisa("NRO_LOTE").ToString() Then

                    'Quando Altera Vai Relacionar 
                    'Verifica se Existe Apenas a Troca do Lote e Estoque Suficiente para a Troca
                    drLote = _dtLote.Select("NRO_LOTE = '" & txt_Lote.Text.Trim() & "' AND STATUS_LOTE = 'A'", "DTA_VENCIMENTO ASC")
                    If drLote Is Nothing OrElse drLote.Count = 0 Then 'Lote Existe e Está Inativo 
                        drLote = _dtLote.Select("NRO_LOTE = '" & txt_Lote.Text.Trim() & "' AND STATUS_LOTE = 'E'", "DTA_VENCIMENTO DESC")
                    End If
                    If drLote IsNot Nothing AndAlso drLote.Length > 0 Then

                        ' The order quantity is compared with the lot's stock. With QTD_PEDIDO 3
                        ' and QTA_LOTE 5 the swap is accepted, and _dtLote is rebuilt as a single
                        ' row for the typed lot with the full order quantity.
                        If _drPesquisa("QTD_PEDIDO") <= drLote(0)("QTA_LOTE") Then 'Qtd de Estoque do Lote Alterado é Suficiente
                            TrocaLote = True

                            _dtLote = New DataTable
                            _dtLote = objTroca.DesenhaTableLote()

                            _dtLote.Rows.Add(New Object() {txt_Lote.Text.Trim(), _drPesquisa("QTD_PEDIDO"), False, True})
                            Exit Function
                        ElseIf drLote(0)("STATUS_LOTE") = "E" Then    'Qtd de Estoque do Lote Novo Não é Suficiente e Está Inativo
                            ' An inactive lot without enough stock is accepted only if the user
                            ' answers Yes; No is the default button. The one-row table is built
                            ' either way, with False as its last flag.
                            TrocaLote = MessageBox.Show(Me, "O Lote Digitado está Inativo !" & vbNewLine & "Deseja Continuar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes

                            _dtLote = New DataTable
                            _dtLote = objTroca.DesenhaTableLote()

                            _dtLote.Rows.Add(New Object() {txt_Lote.Text.Trim(), _drPesquisa("QTD_PEDIDO"), False, False})
                            Exit Function
                        Else
                            ' An active lot without enough stock is refused, and the box goes back
                            ' to the movement's original lot.
                            MessageBox.Show(Me, "Quantidade para Realizar a Troca Insuficiente" & vbNewLine & "Realize Inventário !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            txt_Lote.Text = _drPesquisa("NRO_LOTE").ToString().Trim()
                            Exit Function
                        End If

                    Else

                        ' A lot number absent from the table needs explicit confirmation. No
                        ' restores the original lot, while Yes builds the one-row table and
                        ' carries on to the flag flip.
                        TrocaLote = MessageBox.Show(Me, "Lote Alterado NÃO Existe,  Isso deverá causar DIVERGÊNCIA entre Quantidade de Estoque e Quantidade de Lote ! Confirma MESMO Assim ?",
                                                            "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes

                        If Not TrocaLote Then
                            MessageBox.Show(Me, "Realize Inventário !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            txt_Lote.Text = _drPesquisa("NRO_LOTE").ToString().Trim()
                        Else

                            _dtLote = New DataTable
                            _dtLote = objTroca.DesenhaTableLote()

                            _dtLote.Rows.Add(New Object() {txt_Lote.Text.Trim(), _drPesquisa("QTD_PEDIDO"), False, False})

                        End If

                    End If

                Else    'Não Pode Alterar Caso seja Inclusão
                    txt_Lote.Text = _drPesquisa("NRO_LOTE").ToString()
                    TrocaLote = False
                    Exit Function
                End If

                If bInclui Then

                    ' The picker receives the movement row and the order quantity, and its result
                    ' table replaces _dtLote.
                    objTroca._drAux = _drPesquisa
                    objTroca._dQtdPed = _drPesquisa("QTD_PEDIDO")
                    objTroca.ShowDialog(Me)

                    'Armazena a Pesquisa que Já Foi Realizada
                    _dtLote = New DataTable
                    _dtLote = objTroca._dtLoteResultado

                    ' Esc or an empty result restores the original lot. Otherwise the chosen lots
                    ' are joined with ";" (e.g. rows L1 and L2 give "L1;L2") and the method
                    ' returns True.
                    If objTroca._bEsc OrElse (_dtLote.Rows.Count = 0) Then
                        txt_Lote.Text = _drPesquisa("NRO_LOTE").ToString()
                    Else
                        If _dtLote.Rows.Count > 0 Then
                            For iLot As Integer = 0 To (_dtLote.Rows.Count - 1)
                                If (sLotes <> String.Empty) Then
                                    sLotes &= ";"
                                End If
                                sLotes &= _dtLote.Rows(iLot)("NRO_LOTE").ToString()
                            Next
                            txt_Lote.Text = sLotes
                        End If
                        TrocaLote = True
                    End If

                End If

            End If

            _bValLote = Not _bValLote

        Catch ex As Exception

            Throw New Exception("TrocaLote -" & vbNewLine & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Carrega a Tela do Caso a Venda Tenha Outra Ocorrência de Pagamento
    ''' </summary>
    Private Sub VerificaOcorrencia()

        Dim dtDados As New DataTable
        Dim sShow As New FrmShowAlert

        Try

            ' The occurrence lookup runs only when the loaded row carries all five key columns;
            ' any other row is silently skipped.
            If Not _drPesquisa Is Nothing AndAlso _
               _drPesquisa.Table.Columns.IndexOf("COD_PRODUTO") >= 0 AndAlso _
               _drPesquisa.Table.Columns.IndexOf("COD_LOJA") >= 0 AndAlso _
               _drPesquisa.Table.Columns.IndexOf("NRO_MOVIMENTACAO") >= 0 AndAlso _
               _drPesquisa.Table.Columns.IndexOf("DTA_MOVIMENTACAO") >= 0 AndAlso _
               _drPesquisa.Table.Columns.IndexOf("IDE_SEQFIS") >= 0 Then

                sShow.lblMSG.Text = "Verificando Ocorrência"
                sShow.Show(Me)
                sShow.Refresh()

                With _drPesquisa

                    ' The query keys are product, store, movement number, the movement date
                    ' formatted by DToST, and IDE_SEQFIS as Integer. A non-numeric IDE_SEQFIS
                    ' makes CInt throw, and the error is wrapped below.
                    _oComando.CommandText = ClassComandos.ListaOcorrencia(.Item("COD_PRODUTO").ToString(), .Item("COD_LOJA").ToString(), .Item("NRO_MOVIMENTACAO").ToString(), _oData.DToST(CDate(.Item("DTA_MOVIMENTACAO")), False), CInt(.Item("IDE_SEQFIS").ToString()))

                End With

                If _oAdo.GenericReadSql(dtDados, _oComando, "Ocorrencia") Then
                    If dtDados.Rows.Count > 0 Then

                        _oBrowse = New FormBrowse

                        _oBrowse._dtPesquisa = dtDados

                        _oBrowse.Size = New Size(535, 220)
                        _oBrowse.Text = "Ocorrência"
                        _oBrowse._sOpcao = "O"

                        ' The alert is closed before the modal occurrence browse ("O" mode) is
                        ' shown. The browse opens only when at least one occurrence exists.
                        FechaShowAndNull(sShow)

                        _oBrowse.ShowDialog(Me)
                    End If
                End If

            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaOcorrencia" & vbNewLine & ex.Message)
        Finally
            ' The alert is closed again on every path, including errors and the case where the row
            ' lacks the key columns.
            FechaShowAndNull(sShow)
        End Try

    End Sub

    ''' <summary>
    ''' Faz a Validação da Entrada da Data de Movimentação (Mostra ou Não a Tela com o Filtro)
    ''' </summary>
    Private Sub ListaDataMovimentacao()

        Dim sData As String = String.Empty
        Dim sTipo As String = String.Empty

        Try

            ' A date box that is empty once slashes are removed starts a type "A" search, which
            ' browses dates. A typed date must pass TestData and convert to a non-empty value
            ' through CToS before a type "B" search runs for that day.
            If Not String.IsNullOrEmpty(txt_Data.Text.Replace("/", "").Trim()) Then

                If Not objAUX.TestData(txt_Data.Text.Trim()) Then
                    MessageBox.Show("Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                sData = _oData.CToS(txt_Data.Text.Trim())

                If Not String.IsNullOrEmpty(sData) Then

                    sTipo = "B"
                    Call PsqMovimentacao(sData, sTipo)

                End If

            Else

                sData = String.Empty
                sTipo = "A"
                Call PsqMovimentacao(sData, sTipo)

            End If

        Catch ex As Exception
            Throw New Exception("ListaDataMovimentacao -" & vbNewLine & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Lista o Tipo do Documento 
    ''' </summary>
    Private Sub Lista_Documento()

        Dim dtDados As New DataTable
        Dim drTipoO As List(Of EstruturaControlados.st_tipodocumento)

        Try

            ' The list is loaded only once; later calls find the combo already filled and do
            ' nothing.
            If cb_Tipo.Items.Count = 0 Then

                dtDados = Pesquisa("T")

                If dtDados.Rows.Count > 0 Then

                    drTipoO = New List(Of EstruturaControlados.st_tipodocumento)

                    For Each drDocumento As DataRow In dtDados.Rows

                        drTipoO.Add(New EstruturaControlados.st_tipodocumento() With {
                                .Codigo = drDocumento("cod_tipo_documento").ToString(),
                                .Descricao = drDocumento("dsc_tipo_documento").ToString(),
                                .Ordem = 9999
                                })

                        ' Code "2" gets order 0, code "3" gets order 1, and all others get 9999.
                        ' For example, codes 5 "Atestado", 2 "Nota", 3 "Receita" and 4 "B" are
                        ' listed as Nota, Receita, Atestado, B.
                        If drDocumento("cod_tipo_documento").ToString() = "2" Then
                            drTipoO(drTipoO.Count - 1).Ordem = 0
                        ElseIf drDocumento("cod_tipo_documento").ToString() = "3" Then
                            drTipoO(drTipoO.Count - 1).Ordem = 1
                        End If


                    Next

                    'Tipo_Documento ,Ordena por Codigo deixando 2 e 3 no inicio , para depois ordenar pelo texto e garantir que a busca pelo codigo ou texto nunca vai falhar 

                    drTipoO = drTipoO.OrderBy(Function(x) x.Ordem).ThenBy(Function(x) x.Descricao).ToList

                    With cb_Tipo
                        ' The sorted list is bound with Descricao shown and Codigo as value, which
                        ' is what PreencheTela matches through SelectedValue. Index 0 picks code
                        ' "2" whenever it exists.
                        .DataSource = drTipoO
                        .DisplayMember = "Descricao"
                        .ValueMember = "Codigo"

                        .SelectedIndex = 0          'Primeiro: Nota Fiscal/ Notificação
                    End With
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Lista_Documento -" & vbNewLine & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Loads the origin list once, using the same column for both display and value. The combo
    ''' therefore shows the codes themselves, and PreencheTela selects them by the ORIGEM value.
    ''' </summary>
    Private Sub Lista_Orgao()

        Dim dtDados As New DataTable

        Try
            If cb_Orgao.Items.Count = 0 Then

                dtDados = Pesquisa("O")

                If dtDados.Rows.Count > 0 Then
                    With cb_Orgao
                        .DataSource = dtDados
                        .DisplayMember = dtDados.Columns("COD_ORIGEM_DOCUMENTO").ToString()
                        .ValueMember = dtDados.Columns("COD_ORIGEM_DOCUMENTO").ToString()

                        ' The first origin is preselected so that a new entry never starts with an
                        ' empty origin.
                        .SelectedIndex = 0
                    End With
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Lista_Orgao -" & vbNewLine & ex.Message)
        End Try

    End Sub
#End Region


End Class
