' Changes a product's code in every registered store, and sets one calculated demand for every
' product in the current selection. Each action runs only after Yes/No confirmations. AlteraCodigo
' builds one SQL batch on the shared _oComando and runs it through _oAdo. The batch holds the code
' update, then an alternate-code statement and a deleted-record statement for each store. On
' success it logs the change, moves _drPesquisa to the new code and reloads through LerTabela.
' AlteraDemandaC runs one update over the selection in _oSele and logs the selection's text.
Imports Almevik.ProPublicas
Imports Conexao.Util
Imports System.Data.SqlClient
Imports Conexao
Imports TorneRia
Imports TorneRia.AplicacaoBase
Imports Almevik
Imports System.Windows.Forms
Imports FormTab001
Imports FormControl001
Imports Auxiliares
Imports Conexao.ADOSeven
Imports FormFabricante
Imports ZenreRa
Imports Sel001


Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

#Region "Auxiliares"


    ''' <summary>
    ''' Returns True only after the batch has run successfully. A False VerificaAlternativo, a
    ''' declined prompt, a missing store or a failed update all leave it False. An exception first
    ''' restores the stored code in the text box and is then rethrown with the method name in front
    ''' of its message.
    ''' </summary>
    Private Function AlteraCodigo() As Boolean
        Dim tTable As New DataTable
        Dim sMsg As New String("")
        Dim xIndex As Integer
        Try
            AlteraCodigo = False

            ' Any earlier alert is closed before a new one is created. The Finally block closes
            ' this one on every path.
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New FrmShowAlert

            If VerificaAlternativo() = True Then
                sMsg = "Ao utilizar esta função, OBRIGATORIAMENTE, devem ser seguidas as seguintes REGRAS " & vbCrLf & _
                 " 1 - Atualizar As COMUNICAÇÕES entre Escritório e Caixa (VALNEVIK/OBDALIN)! " & vbCrLf & _
                 " 2 - Não VENDER o produto ! " & vbCrLf & _
                 " 3 - NÃO DESLIGAR, DESCONECTAR ou ENCERRAR o PROCESSO !" & vbCrLf & _
                 " 4 - Não Fazer Recepção De Mercadorias !" & vbCrLf & "Continua?"

                ' The two prompts come in sequence and both default to No. The rules in sMsg
                ' appear only after the first Yes.
                If MessageBox.Show(Me, "Altera Codigo Do Produto?", "Atenção", MessageBoxButtons.YesNo, _
                 MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                    If MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.YesNo, _
                   MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                        _oMsg.lblMSG.Text = "Aguarde, Alterado Dados do Produto !"
                        _oMsg.Show(Me)
                        _oMsg.Refresh()
                        _oMsg.lblMSG.Refresh()


                        ' The timer runs only while the change is in progress. The Finally block
                        ' switches it off again.
                        AlteraTimer.Enabled = True
                        _oComando.CommandText = StringConexao.Loja("")
                        tTable = New DataTable
                        ' The store list is read first because each store needs its own
                        ' statements. With no stores, Exit Function returns False before anything
                        ' runs, and the text box keeps the new code.
                        If _oAdo.GenericReadSql(tTable, _oComando, "Loja", Nothing, True) AndAlso tTable.Rows.Count > 0 Then
                            ' The old code comes from _drPesquisa and the new one from the text
                            ' box. For example, with three stores the batch holds the update plus
                            ' six appended statements, two per store.
                            _oComando.CommandText = CommandProduto.AlteraCodigo(_drPesquisa.Item("COD_PRODUTO"), CodigoTextBox.Text.Trim)
                            For xIndex = 0 To tTable.Rows.Count - 1

                                _oComando.CommandText += CommandProduto.Codigo_Alternativo(CodigoTextBox.Text.Trim, _drPesquisa.Item("COD_PRODUTO"), "Alteracao de Codigo", "", _drPesquisa.Item("COD_PRODUTO"), "", tTable.Rows(xIndex).Item("COD_LOJA"))
                                _oComando.CommandText += CommandProduto.Deletado(_drPesquisa.Item("COD_PRODUTO"), "P", CodigoTextBox.Text.Trim, tTable.Rows(xIndex).Item("COD_LOJA").ToString, 0, "Usuário " & ProPublicas.sUser & " Trocou Codigo do Produto")
                            Next
                        Else
                            MessageBox.Show(Me, "Não Foi Possível Encontrar Loja Cadastrada!", "ATenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Function
                        End If


                        ' The whole batch runs in one call. The log is written before _drPesquisa
                        ' takes the new code, so the message still names the old one.
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True) Then
                            Registra_Ocor("Usuario " & ProPublicas.sUser & " Alterou Codigo " & _drPesquisa.Item("COD_PRODUTO") & " Para " & CodigoTextBox.Text.Trim, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                            _drPesquisa.Item("COD_PRODUTO") = CodigoTextBox.Text.Trim
                            LerTabela()
                            AlteraCodigo = True

                        Else
                            Registra_Ocor("Usuario Tentou Alterou Codigo " & _drPesquisa.Item("COD_PRODUTO") & " Para " & CodigoTextBox.Text.Trim, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                            MessageBox.Show(Me, "Não Foi Possivel Alterar Codigo!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            CodigoTextBox.Text = _drPesquisa.Item("COD_PRODUTO")

                        End If
                    Else
                        CodigoTextBox.Text = _drPesquisa.Item("COD_PRODUTO")
                    End If
                Else
                    CodigoTextBox.Text = _drPesquisa.Item("COD_PRODUTO")
                End If
            End If
        Catch ex As Exception
            CodigoTextBox.Text = _drPesquisa.Item("COD_PRODUTO")
            Throw New Exception("AlteraCodigo" & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShow(_oMsg)
            AlteraTimer.Enabled = False
        End Try
    End Function


    ''' <summary>
    ''' Runs only when VerSelecaoBasica passes. Unlike AlteraCodigo, errors here are shown in a
    ''' message box and not rethrown. An empty or non-numeric demand box makes Convert.ToDecimal
    ''' throw, which ends up in that message box.
    ''' </summary>
    Private Sub AlteraDemandaC()
        Dim sCodLojaTransf As New String("")
        Try
            If VerSelecaoBasica() Then
                ' _sData is refreshed here so the log entry carries the moment of this change.
                _sData = _oData.DToST(PegaData(), False)
                If MessageBox.Show(Me, "Alterar Demanda Calculada ,Para Todos os Produtos da Mesma Seleção ?", _
                   "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    _oComando.CommandText = CommandProduto.Altera_DemandaC(Convert.ToDecimal(DcalculadaTextBox.Text), _oSele, sCodLoja)
                    If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                        MessageBox.Show(Me, "Demanda Não Alterada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        Dim sCB As New String("")
                        ' sCB is handed to RetornaSelecao and is then written into the log as the
                        ' selection's description.
                        StringConexao.RetornaSelecao(sCB, _oSele, False)
                        If sCodLojaTransf = String.Empty Then
                            sCodLojaTransf = sCodLoja
                        End If
                        Registra_Ocor("Alterada Demanda Calculada " & Auxiliares.Publicas.objAUX.FormatDec(DcalculadaTextBox.Text, iCasasQtd, True) & " Para Todos Produtos da Seleção :" & vbCrLf & sCB, _
                                      _sData, sCodLojaTransf, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlteraDemandaC", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region

 End Class
