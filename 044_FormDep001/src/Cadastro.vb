' Opens the dependent registration form FormDep001 as a modal dialog, and decides from an
' authorization code whether a missing dependent may be registered. Cadastrardep checks or
' upgrades the authorization, asks the user, then builds a FormHandle whose constructor sets up
' and shows the form. The constructor writes the code the form ends with back through a ByRef
' argument. That code is then passed to pesquisadepe to fill the caller's dependent row.
Imports System.Data.SqlClient
Public Class FormHandle
    ''' <summary>
    ''' Constructing the object is the whole operation. ShowDialog is modal, so the copy back into
    ''' codDepString runs only after the form closes. The limit flag is set only for positive
    ''' limits, so 0 means no limit, and both the F8 button and bTipo follow cadDepdoDep.
    ''' </summary>
    Sub New(ByVal wTela As System.Windows.Forms.IWin32Window, ByVal codigoClienteString As String, ByRef codDepString As String, ByVal modoString As String, ByVal user As String, Optional ByVal dVlrLimite As Decimal = 0, Optional cadDepdoDep As Boolean = True, Optional bMilha As Boolean = False, Optional ByVal cConvenio As Char = "O"c)
        Dim Tela As New FormDep001
        Try
            Tela.cConvenio = cConvenio
            Tela.sCodCli = codigoClienteString
            Tela.sCodDep = codDepString
            Tela.f8Button.Enabled = cadDepdoDep
            Tela.sModo = modoString
            Tela.bTipo = cadDepdoDep
            Tela.bLimite = dVlrLimite > 0
            Tela._dLimite = dVlrLimite
            Almevik.ProPublicas.sUser = user
            Tela.bMilha = bMilha
            If wTela IsNot Nothing Then
                Tela.ShowDialog(wTela)
            Else
                Tela.ShowDialog()
            End If

            codDepString = Tela.sCodDep
        Catch ex As Exception
            ' Any failure is rethrown with a fixed prefix and only the inner message, so the inner
            ' exception and its stack trace are not kept.
            Throw New Exception("Hanlde" & vbNewLine & ex.Message)
        End Try


    End Sub
    Public Sub tipo(ByVal cli001 As String)
        Dim oBuscaTipo As New FormDep001
        Dim sTipo As String = cli001
        oBuscaTipo.bTipo = sTipo
    End Sub
End Class
Public Class Cadastro


    ''' <summary>
    ''' Returns True unless the user declines, registration is refused or an exception occurs, and
    ''' an empty search string returns True at once. sAutorizacao is a ByRef state code: S and P
    ''' allow registration and 2 means refused. After a registration, any value but P becomes T.
    ''' </summary>
    Public Function Cadastrardep(ByVal wTela As System.Windows.Forms.IWin32Window, ByRef sAutorizacao As String, ByVal codClienteString As String, ByVal pesquisaDepString As String, ByRef objDataRowDepGlobal As DataRow, ByVal cn As SqlConnection) As Boolean

        Dim ObjAUX As New TorneRia.Diversos
        Dim sCPFTeste As String = String.Empty
        Try

            Cadastrardep = True
            If pesquisaDepString <> String.Empty Then
                ' Example: N first becomes 2. If login 352 succeeds it becomes P, otherwise it
                ' stays 2 and reaches the refusal message below.
                If sAutorizacao = "N" Then
                    sAutorizacao = "2"
                    sCPFTeste = ""
                    Dim blnAchouSenha = False
                    If Conexao.Permissao.Login(352, sCPFTeste, blnAchouSenha, Almevik.ProPublicas.sCodLoja, CType(Conexao.GenericCommand.GenericConnection, SqlConnection), Nothing) = True Then
                        sAutorizacao = "P"
                    End If
                End If
                If sAutorizacao = "S" OrElse sAutorizacao = "P" Then
                    If MessageBox.Show("Dependente Não Localizado, Cadastrar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        sCPFTeste = Trim(pesquisaDepString)
                        Try
                            ' The limit comes from the loaded client row. A DBNull limit opens the
                            ' form with limit 0, and when there is no row the user name passed is
                            ' also empty.
                            If TorneRia.publica.oCliDataRow IsNot Nothing Then

                                If TorneRia.publica.oCliDataRow("vlr_limite_credito") IsNot DBNull.Value Then
                                    Dim oHandle As New FormHandle(wTela, codClienteString, sCPFTeste, "", Almevik.ProPublicas.sUser, CDec(TorneRia.publica.oCliDataRow("vlr_limite_credito")), True, False, "O"c)
                                Else
                                    Dim oHandle As New FormHandle(wTela, codClienteString, sCPFTeste, "", Almevik.ProPublicas.sUser, 0, True, False, "O"c)
                                End If
                            Else
                                Dim oHandle As New FormHandle(wTela, codClienteString, sCPFTeste, "", "", 0, True, False, "O"c)
                            End If
                        Catch ex As Exception
                            ' Any exception above, including one raised while the dialog was open,
                            ' opens the form again with limit 0 and no user name.
                            Dim oHandle As New FormHandle(wTela, codClienteString, sCPFTeste, "", "", 0, True, False, "O"c)
                        End Try

                        ' sCPFTeste now holds the code the form returned through ByRef. If it is
                        ' empty, no search runs and the function still returns True.
                        If sCPFTeste <> String.Empty Then
                            If sAutorizacao <> "P" Then sAutorizacao = "T"
                            Call TorneRia.Diversos.pesquisadepe(codClienteString, Trim(sCPFTeste), objDataRowDepGlobal, cn, sCPFTeste, False)
                        End If
                    Else
                        Cadastrardep = False
                    End If
                End If
                If sAutorizacao = "2" Then
                    MessageBox.Show("Cadastro de Dependente Não Permitido.", "Atenção", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Cadastrardep = False
                End If
            End If

        Catch ex As Exception
            Cadastrardep = False
        End Try
    End Function

End Class
