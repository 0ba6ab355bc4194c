' Edits a controlled-product movement on a Windows form, working on the row held in _drPesquisa.
' The F12 handler checks the inputs, copies key columns of that row into strMovimentacao, then
' builds one SQL batch from the lot, item and controlled-product update helpers and runs it
' through _oAdo. When the batch succeeds it may repeat it on the local command, log an occurrence,
' run Conciliacao if the lot was changed, and then reload the row so the screen shows the stored
' state. _bTrocou and _dtLote carry the lot change from the rest of the form into this save path.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports System.Data.SqlClient
Imports Almevik

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormMovimentacao
    Inherits System.Windows.Forms.Form

    Public _bPage As Boolean
    Private _oAdo As New GenericSql
    Private _oComando As New GenericCommand
    Private _ocomandoLocal As New GenericCommand

    ''' <summary>
    ''' Used to turn the movement date into the string form the SQL helpers and the occurrence log
    ''' expect.
    ''' </summary>
    Private _oData As New Auxiliares.Data 'conversões e manipulações com datas
    ''' <summary>
    ''' Current movement row; F12 does nothing while it is Nothing, and it is cleared when the row
    ''' can no longer be found after saving.
    ''' </summary>
    Private _drPesquisa As DataRow 'dataRow que contém o resultado da pesquisa
    Private _sLoja As String = ProPublicas.sCodLoja 'loja
    Dim _oBrowse As New FormBrowse
    Private _bSair As Boolean = False
    ''' <summary>
    ''' Signals that the lot was changed, which adds the item and lot updates to the save and makes
    ''' success depend on Conciliacao; it is reset after a successful reload.
    ''' </summary>
    Private _bTrocou As Boolean = False
    Dim _oMsg As New FrmShowAlert
    Dim strMovimentacao As EstruturaControlados.MovimentacaoControlados
    Dim strAtualiza As EstruturaControlados.AtualizaControlados
    Private _dtLote As New DataTable
    Private _dtMovimentacoes As New DataTable
    Private _bValLote As Boolean = False

    Public _oConexaoLocal = New Object
    Private _strUltimo As EstruturaControlados.Ultimo = Nothing

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Disabling the button while ListaDataMovimentacao runs ignores repeated clicks; the Catch
    ''' turns it back on so an error cannot leave F3 dead.
    ''' </summary>
    Private Sub bt_F3_Click(sender As Object, e As EventArgs) Handles bt_F3.Click
        Try
            If Not bt_F3.Enabled Then Exit Sub
            bt_F3.Enabled = False
            ListaDataMovimentacao()
            bt_F3.Enabled = True
        Catch ex As Exception
            bt_F3.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro bt_F3_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same re-entry guard as F3, around Imprimir.
    ''' </summary>
    Private Sub bt_F7_Click(sender As Object, e As EventArgs) Handles bt_F7.Click
        Try
            If Not bt_F7.Enabled Then Exit Sub
            bt_F7.Enabled = False
            Imprimir()
            bt_F7.Enabled = True
        Catch ex As Exception
            bt_F7.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro bt_F7_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub bt_F9_Click(sender As Object, e As EventArgs) Handles bt_F9.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro bt_F9_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "BT_F12_Click"
    Private Sub bt_F12_Click(sender As Object, e As EventArgs) Handles bt_F12.Click
        Dim sLote As String
        Dim sUpdate As String
        Dim bPsq As Boolean = False
        Dim dt1 As New DataTable
        Try
            If Not bt_F12.Enabled Then Exit Sub
            If _drPesquisa Is Nothing Then Exit Sub
            ' An empty quantity is refused and refilled with "1" so the user can confirm and press
            ' F12 again.
            If txt_QtdReceita.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Quantidade da Receita Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txt_QtdReceita.Text = "1"
                txt_QtdReceita.Select()
                bt_F12.Enabled = True
                Exit Sub
            End If

            ' Rows flagged "V" also need a prescription date, which defaults to the movement date
            ' when it is blank.
            If _drPesquisa("FLG_MOV").ToString = "V" Then
                If txt_DataRec.Text.Replace("/", "").Trim = String.Empty Then
                    MessageBox.Show(Me, "Data da Receita Inválida !", "Atenção", MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
                    txt_DataRec.Text = txt_Data.Text
                    txt_DataRec.Select()
                    bt_F12.Enabled = True
                    Exit Sub
                End If
            End If

            ' Key columns are copied once so every SQL builder and the later search work from the
            ' same values.
            With strMovimentacao
                .sLoja = _drPesquisa("COD_LOJA").ToString
                .sProduto = _drPesquisa("COD_PRODUTO").ToString
                .sMovimentacao = _drPesquisa("NRO_MOVIMENTACAO").ToString
                .sDataMovimentacao = _oData.DToST(_drPesquisa("DTA_MOVIMENTACAO").ToString, False)
                .iSeqfis = _drPesquisa("IDE_SEQFIS")
                .sFlag = _drPesquisa("FLG_MOV").ToString
            End With

            ' Item and lot changes are added to the batch only when the lot was changed, lot rows
            ' were loaded and a lot is typed in; the lot update itself applies only to "V" rows.
            If _bTrocou AndAlso _dtLote.Rows.Count > 0 AndAlso Trim(txt_Lote.Text) <> String.Empty Then
                sUpdate &= Atualiza_TB_ITEM(_dtLote, strMovimentacao)
                If _drPesquisa("FLG_MOV").ToString = "V" Then
                    ' sLote is passed here and is tested later to decide whether a lot occurrence
                    ' is logged.
                    sUpdate &= AtualizaLote(_dtLote, strMovimentacao, sLote)
                End If
            End If

            ' The controlled-product update is always last in the batch, so one call to
            ' GenericExecSqlNonQuery runs all pieces in order.
            sUpdate &= AtualizaControlados()

            _oComando.CommandText = sUpdate
            bPsq = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)
            If bPsq AndAlso _drPesquisa("FLG_MOV").ToString = "V" Then
                ' The occurrence records the lot text together with the movement number, date,
                ' product and IDE_SEQFIS, stamped with the company billing date and the current
                ' user.
                If sLote <> String.Empty Then
                    Util.Registra_Ocor(("Movimentação de Controlado " & vbCrLf & sLote & vbCrLf & " Movimentacao: " & _drPesquisa("NRO_MOVIMENTACAO") & " Data: " & _oData.DToST(_drPesquisa("DTA_MOVIMENTACAO"), False) & " PRODUTO: " & _drPesquisa("COD_PRODUTO") & " IDE_SEQFIS: " & _drPesquisa("IDE_SEQFIS")),
                          _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "V", _drPesquisa("COD_PRODUTO"), ProPublicas.sUser, Nothing)
                End If
                ' When VerBancos is False the same batch is run again on the local command, and
                ' its result replaces bPsq.
                If Not ProPublicas.VerBancos Then
                    _ocomandoLocal.CommandText = sUpdate
                    bPsq = _oAdo.GenericExecSqlNonQuery(_ocomandoLocal, False, False, True, True)
                End If
            ElseIf bPsq Then
                sUpdate = String.Empty
                If Not String.IsNullOrEmpty(sUpdate) Then
                    _ocomandoLocal.CommandText = sUpdate
                    bPsq = _oAdo.GenericExecSqlNonQuery(_ocomandoLocal, False, False, True, True)
                End If
            End If

            If Not bPsq Then
                MessageBox.Show("Não foi Possível Efetuar Alterações !", "Atenção", MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            Else
                ' A lot change counts as saved only if Conciliacao succeeds afterwards.
                If _bTrocou Then
                    bPsq = False
                    If Conciliacao(strMovimentacao) Then
                        bPsq = True
                    End If
                End If
            End If

            'Tela msg
            If bPsq Then
                _oMsg = Nothing
                Dim sData As String
                ' The search takes only the first 8 characters of the movement date, so the full
                ' value is kept in sData and put back once the row is found again.
                If strMovimentacao.sDataMovimentacao IsNot Nothing AndAlso strMovimentacao.sMovimentacao IsNot Nothing AndAlso strMovimentacao.sProduto IsNot Nothing Then
                    sData = strMovimentacao.sDataMovimentacao
                    strMovimentacao.sDataMovimentacao = sData.Substring(0, 8)
                    _oComando.CommandText = ClassComandos.PsqControlados(strMovimentacao)
                    ' The reloaded first row refreshes the screen; when no row comes back,
                    ' _drPesquisa is cleared so the form resets below.
                    If _oAdo.GenericReadSql(dt1, _oComando, "Controlado", Nothing, True) AndAlso dt1.Rows.Count > 0 Then
                        _drPesquisa = dt1.Rows(0)
                        PreencheTela(_drPesquisa)
                        strMovimentacao.sDataMovimentacao = sData
                        _bTrocou = False
                    Else
                        _drPesquisa = Nothing
                    End If
                End If

                Auxiliar.IniciaShow(_oMsg, "Alterações Realizadas com Sucesso !", Me, 1500, True)
                Ocorrencia()
                ' With no current row the fields are cleared and disabled, and focus returns to
                ' the date to start a new search.
                If _drPesquisa Is Nothing Then
                    LimpaCampos(False)
                    Habilita(False)
                    InicializaCampos()
                    txt_Data.SelectionStart = 0
                    txt_Data.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro bt_F12_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Re-enabled after an error so the user can try saving again.
            bt_F12.Enabled = True
        End Try
    End Sub
#End Region 'BT_F12_Click

End Class
