' Checks whether a fiscal note may be cancelled or voided, then asks the user to confirm, with
' every dialog owned by the given window. Each function returns True only after the user confirms.
' The row it works on is passed back through the ByRef drNFe. The Finally block sets drNFe to
' Nothing whenever the result is False, so a False result never leaves a stale row for the caller.
' Any exception is rethrown as a new Exception whose message is prefixed with the function name.
Imports System.Windows.Forms
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports Auxiliares
Imports Almevik.ProPublicas

Partial Public Class Nota

    ''' <summary>
    ''' Looks up the note by number, model and series, letting the user pick one when several match.
    ''' It then applies the blocking rules and asks for two confirmations, returning True only if
    ''' both are answered Yes.
    ''' </summary>
    Public Shared Function IniciarCancelamento(ByVal wTela As System.Windows.Forms.IWin32Window, ByVal sNro_nfe As String,
                                               ByVal sNro_serie As String, ByVal sNro_modelo As String,
                                               ByRef drNFe As DataRow) As Boolean

        Dim cGenSql As New GenericSql      'instancia classe sql
        Dim cmd As New GenericCommand      'instancia classe para executar comandos

        IniciarCancelamento = False
        Try
            drNFe = Nothing

            Dim dR As DataTable = New DataTable
            Dim sMSG As String = ""

            cmd.Connection = GenericCommand.GenericConnection
            ' The second argument is passed empty, and the store filter comes from sCodLoja rather
            ' than a parameter.
            cmd.CommandText = ClassComando.SelectNFe(sNro_nfe, "", sCodLoja, sNro_modelo, sNro_serie)
            If cGenSql.GenericReadSql(dR, cmd, "TB_NOTA", Nothing, True) AndAlso dR.Rows.Count > 0 Then
                If dR.Rows.Count > 1 Then                 'mais de uma nota encontrada
                    ' With more than one match, the browser dialog decides which row continues. If
                    ' its selection has no rows, no message is shown and the function returns
                    ' False.
                    Dim fBrow As New Formbrowser With {._sTipo = "N", ._sTitulo = "NFe Cancelamento",
                                                       ._objData = dR}
                    fBrow.ShowDialog(wTela)

                    dR = New DataTable                    'limpa tabela
                    dR = fBrow._dtSel                       'carrega selecao
                End If

                'mensagem de autorizacao
                If dR.Rows.Count > 0 Then
                    drNFe = dR.AsEnumerable.ElementAtOrDefault(0)

                    ' The checks run in order and only the first match sets a message: status C,
                    ' then D, then I, then age. For example, a note issued 25 hours ago with
                    ' another status gives TotalHours 25, which is over 24, so it is blocked.
                    If drNFe("FLAG_SITUACAO") = "C" Then
                        sMSG = "Nota já Cancelada !"
                    ElseIf drNFe("FLAG_SITUACAO") = "D" Then
                        sMSG = "Venda Devolvida, não Permitido Cancelar !"
                    ElseIf drNFe("FLAG_SITUACAO") = "I" Then
                        sMSG = "Nota Inutilizada, não Permitido Cancelar !"
                    ElseIf Date.Now.Subtract(CDate(drNFe("DTA_HRA_NOTA"))).TotalHours > 24 Then
                        sMSG = ("Conforme Ato COTEPE 35/10:" & vbCrLf & "Nota " & drNFe("NRO_NOTA") &
                               " Excedeu o Tempo Limite de 24 Horas." & vbCrLf & "Cancelamento não Autorizado !")
                    End If

                    If sMSG <> String.Empty Then
                        MessageBox.Show(wTela, sMSG, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' Button2 (No) is the default, so pressing Enter declines.
                        IniciarCancelamento = MessageBox.Show(wTela, "Confirma Cancelamento da Nota " & drNFe("NRO_NOTA") & " ?",
                                                       "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes
                        ' AndAlso shows the second warning only after a Yes to the first.
                        ' Declining it turns the result back to False.
                        If IniciarCancelamento AndAlso MessageBox.Show(wTela, "Cancelamento não irá Retornar Valores de Caixa, " & vbCr &
                                                                       "Títulos ou Estoque, Confirma Mesmo Assim ?",
                                                                       "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
                            IniciarCancelamento = False
                        End If
                    End If
                End If
            Else
                ' Also reached when GenericReadSql returns False, not only when the query returns
                ' zero rows.
                MessageBox.Show(wTela, "Nota Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            IniciarCancelamento = False
            Throw New Exception("Nota.IniciarCancelamento: " & ex.Message & vbCr)
        Finally
            ' Runs on success, refusal and exception alike.
            If IniciarCancelamento = False Then drNFe = Nothing
        End Try
    End Function

    Public Shared Function IniciarInutilizacao(ByVal wTela As System.Windows.Forms.IWin32Window, ByVal sNro_nfe As String,
                                               ByVal sNro_serie As String, ByVal sNro_modelo As String,
                                               ByRef drNFe As DataRow) As Boolean

        IniciarInutilizacao = False
        Try
            drNFe = Nothing

            ' A blank STS_NFE allows voiding, "I" means it was already voided, and any other
            ' status is described by VerStatusNfe and blocked. After these checks, the final
            ' Yes/No dialog listing model, series and number is shown only if the result is still
            ' True.
            If VerificaNfe(sNro_nfe, sNro_serie, GenericCommand.GenericConnection, drNFe) Then
                If drNFe("STS_NFE").ToString.Trim = "I" Then
                    MessageBox.Show(wTela, "Nota Fiscal já Inutilizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf drNFe("STS_NFE").ToString.Trim <> String.Empty Then
                    MessageBox.Show(wTela, "Nota Fiscal " & VerStatusNfe(drNFe("STS_NFE").ToString.Trim) & ", não Pode ser Inutilizada !",
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    IniciarInutilizacao = True
                End If
            Else
                IniciarInutilizacao = True    'True para que proceda a Inutilizacao pois ainda não foi emitido
            End If

            'mensagem de autorizacao
            IniciarInutilizacao = IniciarInutilizacao AndAlso
                                  MessageBox.Show(wTela, "Confirma Inutilização da Nota:" & vbCr &
                                  "Modelo" & vbTab & ": " & sNro_modelo & vbCr &
                                  "Série " & vbTab & ": " & sNro_serie & vbCr &
                                  "Número" & vbTab & ": " & sNro_nfe,
                                  "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes
        Catch ex As Exception
            IniciarInutilizacao = False
            ' The original exception's message is kept, but it now carries this function's name as
            ' a prefix.
            Throw New Exception("Nota.IniciarInutilizacao: " & ex.Message & vbCr)
        Finally
            If IniciarInutilizacao = False Then drNFe = Nothing
        End Try
    End Function

End Class
