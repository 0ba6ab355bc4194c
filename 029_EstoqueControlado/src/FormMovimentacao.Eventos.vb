' Event handling for the stock movement form: the receipt and state combo boxes are filled once
' from Pesquisa, Enter moves the caret along a fixed chain of fields, and form-level keys dispatch
' to export, exclusion, paging and button routines. Several handlers read the shared row
' _drPesquisa, the record currently loaded. When it is Nothing, the lot and quantity checks do
' nothing. A lot change made by TrocaLote is recorded by setting _bTrocou, which these handlers
' only ever set to True. Designer component cleanup is at the end.
Imports Conexao.Conexao
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Microsoft.Reporting.WinForms
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Auxiliares.Publicas
Imports System.Web
Imports Ionic.Zip
Partial Public Class FormMovimentacao
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Private Sub Lista_Receita()
        Dim dt As New DataTable
        Try
            ' Filling happens only while the combo is empty, so later calls leave the existing
            ' list and the user's selection alone.
            If Me.cb_Receita.Items.Count = 0 Then
                dt = Pesquisa("R", "", Nothing)
                If dt.Rows.Count > 0 Then
                    ' DataSource is bound before DisplayMember and ValueMember, and only when
                    ' Pesquisa returned rows, so an empty result leaves the combo unbound and
                    ' empty.
                    Me.cb_Receita.DataSource = dt
                    Me.cb_Receita.DisplayMember = dt.Columns("DSC_RECEITUARIO").ToString
                    Me.cb_Receita.ValueMember = dt.Columns("COD_RECEITUARIO").ToString

                    Me.cb_Receita.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            ' Errors are rethrown with the routine name in front of the message, so whoever calls
            ' this shows where the load failed.
            Throw New Exception("ListaReceita -" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub Lista_UF()
        Dim dt As New DataTable
        Try
            If Me.cb_UF.Items.Count = 0 Then
                dt = Pesquisa("U", "", Nothing)
                If dt.Rows.Count > 0 Then
                    ' The blank row is appended after the query rows. This assumes a two-column
                    ' result, since Rows.Add takes one value per column in order.
                    dt.Rows.Add("", "")

                    Me.cb_UF.DataSource = dt
                    Me.cb_UF.DisplayMember = dt.Columns("ESTADO").ToString
                    Me.cb_UF.ValueMember = dt.Columns("COD_UF").ToString

                    If Me.cb_UF.Items.Count > 0 Then
                        ' Selecting the last item starts the combo on the blank row. For example,
                        ' 27 rows from Pesquisa plus the blank row give 28 items, so index 27 is
                        ' selected.
                        Me.cb_UF.SelectedIndex = Me.cb_UF.Items.Count - 1
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Lista_UF -" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub Enter_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
                    Handles _
                    txt_Notificacao.KeyDown, txt_QtdReceita.KeyDown, cb_Tipo.KeyDown, txt_Doc.KeyDown,
                    txt_NF.KeyDown, txt_Fornecedor.KeyDown, txt_CR.KeyDown, txt_Observacao.KeyDown,
                    txt_Especialidade.KeyDown, txt_Comprador.KeyDown, txt_Cidade.KeyDown, txt_Endereco.KeyDown,
                    txt_Cep.KeyDown, cb_Sexo.KeyDown, txt_CID.KeyDown, txt_Idade.KeyDown, txt_Paciente.KeyDown,
                    txt_NumEnd.KeyDown, txt_Bairro.KeyDown, txt_Prescritor.KeyDown, txt_Telefone.KeyDown,
                    cb_Receita.KeyDown, cb_Uso.KeyDown, txt_Lote.KeyDown, txt_EstoqueIni.KeyDown, cb_UF.KeyDown, txt_DataRec.KeyDown, cb_Orgao.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' The switch uses the sender's Name through late binding, upper-cased, so every
                ' case label must match a control name in capitals. A control missing from the
                ' Handles list never reaches it.
                Select Case sender.name.ToString.ToUpper
                    Case "TXT_QTDRECEITA"
                        txt_Notificacao.Focus()
                        txt_Notificacao.Select()
                    Case "TXT_NOTIFICACAO"
                        txt_Prescritor.Focus()
                        txt_Prescritor.Select()
                    Case "TXT_PRESCRITOR"
                        txt_CR.Focus()
                        txt_CR.Select()
                    Case "TXT_CR"
                        txt_Especialidade.Focus()
                        txt_Especialidade.Select()
                    Case "TXT_ESPECIALIDADE"
                        txt_Observacao.Focus()
                        txt_Observacao.Select()
                    Case "TXT_OBSERVACAO"
                        txt_Comprador.Focus()
                        txt_Comprador.Select()
                    Case "TXT_FORNECEDOR"
                        txt_NF.Focus()
                        txt_NF.Select()
                    Case "TXT_NF"
                        txt_Lote.Focus()
                        txt_Lote.Select()
                    Case "TXT_LOTE"
                        ' When the supplier box is disabled, Enter on the lot goes to the initial
                        ' stock field. Otherwise that field is skipped and the caret goes straight
                        ' to the receipt date.
                        If Me.txt_Fornecedor.Enabled = False Then
                            Me.txt_EstoqueIni.Focus()
                            Me.txt_EstoqueIni.Select()
                        Else
                            Me.txt_DataRec.Focus()
                            Me.txt_DataRec.Select()
                        End If
                    Case "TXT_ESTOQUEINI"
                        Me.txt_DataRec.Focus()
                        Me.txt_DataRec.Select()
                    Case "TXT_DATAREC"
                        cb_Receita.Focus()
                        cb_Receita.Select()
                    Case "TXT_COMPRADOR"
                        txt_Telefone.Focus()
                        txt_Telefone.Select()
                    Case "TXT_TELEFONE"
                        txt_Endereco.Focus()
                        txt_Endereco.Select()
                    Case "TXT_ENDERECO"
                        txt_NumEnd.Focus()
                        txt_NumEnd.Select()
                    Case "TXT_NUMEND"
                        txt_Bairro.Focus()
                        txt_Bairro.Select()
                    Case "TXT_BAIRRO"
                        txt_Cidade.Focus()
                        txt_Cidade.Select()
                    Case "TXT_CIDADE"
                        txt_Cep.Focus()
                        txt_Cep.Select()
                    Case "TXT_CEP"
                        cb_UF.Focus()
                        cb_UF.Select()
                    Case "CB_UF"
                        txt_Doc.Focus()
                        txt_Doc.Select()
                    Case "TXT_DOC"
                        cb_Tipo.Focus()
                        cb_Tipo.Select()
                    Case "CB_TIPO"
                        cb_Orgao.Focus()
                        cb_Orgao.Select()
                    Case "CB_ORGAO"
                        txt_Paciente.Focus()
                        txt_Paciente.Select()
                    Case "TXT_PACIENTE"
                        cb_Sexo.Focus()
                        cb_Sexo.Select()
                    Case "CB_SEXO"
                        txt_Idade.Focus()
                        txt_Idade.Select()
                    Case "TXT_IDADE"
                        cb_Uso.Focus()
                        cb_Uso.Select()
                    Case "CB_USO"
                        txt_CID.Focus()
                        txt_CID.Select()
                    Case "TXT_CID"
                        ' Putting the caret at the start of the date field lets the user type from
                        ' the first position.
                        txt_Data.SelectionStart = 0
                        txt_Data.Select()
                    Case Else
                        ' Any other handled control falls through here and the key is left
                        ' unhandled.
                        e.Handled = False
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormMovimentacao_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' These keys reach the form while a child control has focus only if the form's
            ' KeyPreview is on.
            Select Case e.KeyCode
                Case Keys.C
                    ' Comparing ModifierKeys for equality means Alt must be the only modifier
                    ' held. Ctrl+Alt+C does not match.
                    If (Control.ModifierKeys = Keys.Alt) Then
                        Dim gerar_XML As New Gerar_XML(Me) With {
                            ._opcao = "C"
                        }
                        gerar_XML.Main()
                    End If
                Case Keys.E
                    If (Control.ModifierKeys = Keys.Alt) Then
                        Me.Exclusao()
                    End If
                Case Keys.Escape
                    Me.Close()
                Case Keys.F1
                    Call VerificaOcorrencia()
                Case Keys.F3
                    bt_F3_Click(sender, New EventArgs)
                Case Keys.F7
                    bt_F7_Click(sender, New EventArgs)
                Case Keys.F9
                    bt_F9_Click(sender, New EventArgs)
                Case Keys.F12
                    ' The button is selected before its click routine runs. Focus leaves the
                    ' control being edited first, so its leave and validation events, such as the
                    ' lot and quantity checks below, run before the click logic.
                    Me.bt_F12.Select()
                    Me.bt_F12_Click(sender, New EventArgs)
                Case Keys.PageUp
                    ' PageUp passes False and PageDown passes True to the same paging routine.
                    Call PageIndice(False)
                Case Keys.PageDown
                    Call PageIndice(True)
                Case Keys.U
                    If (Control.ModifierKeys = Keys.Alt) Then
                        Dim gerar_XML = New Gerar_XML(Me) With {
                            ._opcao = "U"
                        }
                        gerar_XML.Main()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub txt_CR_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_CR.KeyDown
        Try
            ' txt_CR is also listed in Enter_KeyDown, so Enter both runs this doctor lookup and
            ' moves the caret to the specialty field.
            Select Case e.KeyData
                Case Keys.Return
                    Me.PsqMedico(Me.txt_CR.Text.Trim)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro txt_CR_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub txt_Data_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Data.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' The movement list is loaded first, because the reset below depends on
                    ' whether it left a record in _drPesquisa.
                    ListaDataMovimentacao()

                    ' Removing the slashes and trimming treats an untouched date mask as empty.
                    ' For example, "  /  /    " becomes "" here, so the field is cleared and the
                    ' caret returned to its start.
                    If Me._drPesquisa Is Nothing AndAlso txt_Data.Text.Replace("/", "").Trim = String.Empty Then
                        txt_Data.Clear()
                        txt_Data.Select(0, 0)
                        SendKeys.Send("{BACKSPACE}")
                        txt_Data.SelectionStart = 0
                        txt_Data.Select()
                    End If

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro txt_DataMov_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub txt_Lote_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Lote.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' _bTrocou is set only when TrocaLote reports success. A failed or refused
                    ' change leaves the flag as it was.
                    If TrocaLote() Then
                        _bTrocou = True
                    End If

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro txt_Lote_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub txt_Prescritor_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Prescritor.KeyDown
        Try
            Select Case e.KeyData
                Case Keys.Return
                    ' The caret jumps to the CR field only when PsqMedico returns True.
                    ' Enter_KeyDown also handles this control and sends focus there itself.
                    If Me.PsqMedico(Me.txt_Prescritor.Text.Trim) Then
                        Me.txt_CR.Focus()
                        Me.txt_CR.Select()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Prescritor_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub txt_Lote_Validated(sender As Object, e As EventArgs) Handles txt_Lote.Validated
        Try
            ' TrocaLote runs on leaving the lot field only when a record is loaded. On a new or
            ' blank entry, leaving the field does nothing.
            If Not _drPesquisa Is Nothing Then
                If TrocaLote() Then
                    _bTrocou = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro txt_Lote_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub txt_QtdReceita_Validated(sender As Object, e As EventArgs) Handles txt_QtdReceita.Validated
        Try
            ' AndAlso short-circuits in order, so the column's existence is checked before
            ' QTD_RECEITA is read, and that value must be positive before the order quantity is
            ' compared.
            If Not _drPesquisa Is Nothing AndAlso _drPesquisa.Table.Columns.IndexOf("QTD_RECEITA") >= 0 AndAlso
            _drPesquisa("QTD_RECEITA") > 0 AndAlso
                objAUX.FormatDec(CStr(_drPesquisa("QTD_PEDIDO")), 0, True) < objAUX.FormatDec(txt_QtdReceita.Text.Trim, 0, True) Then
                ' The typed receipt quantity is capped at the order quantity, both passed through
                ' objAUX.FormatDec with zero decimals. For example, with QTD_PEDIDO 10 and 15
                ' typed, if 10 compares below 15 the box is reset to the formatted 10.
                txt_QtdReceita.Text = objAUX.FormatDec(CStr(_drPesquisa("QTD_PEDIDO")), 0, True)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro txt_QtdReceita_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placing the base call in Finally means the form's own disposal still runs even if
            ' disposing the designer components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
