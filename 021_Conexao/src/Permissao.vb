Imports ADOSeven
Imports Auxiliares

Public Class Permissao

    Private Shared _dtUsuario As New DataTable
    Private Shared _oAdo As New GenericSql
    Private Shared _oComando As New GenericCommand

#Region "Funções estáticas"

    ''' <summary>
    ''' Retorna se o usuário tem acesso ao módulo selecionado
    ''' </summary>
    ''' <param name="iModulo">Módulo para verificação</param>
    ''' <param name="sUsuario">Login do usuário</param>
    ''' <param name="bOnlyMaster">True = Só permite acesso ao usuário master
    ''' Default=FALSE</param>
    ''' <param name="sDscUser">Nome do usuário que é autorizado</param>
    ''' <param name="bOnlyModulo">caso necessário o acesso apenas a verificação de modulo</param>
    ''' <returns>True= autorizado</returns>
    ''' <remarks></remarks>
    Public Shared Function Autoriza_Modulo_Funcao(ByVal iModulo As Integer, ByVal sUsuario As String, ByVal sCodLoja As String,
                                                  ByVal oConexao As SqlClient.SqlConnection, Optional ByVal bOnlyMaster As Boolean = False,
                                                  Optional ByRef sDscUser As String = "", Optional ByVal bOnlyModulo As Boolean = False) As Boolean

        Try

            _oAdo = New GenericSql
            _dtUsuario = New DataTable
            _oComando = New GenericCommand

            '-----------------Variáveis de retorno do método-------------------------
            Autoriza_Modulo_Funcao = False
            '------------------Conexão------------------------------------------------
            _oComando.Connection = oConexao
            With _oComando.Parameters
                .Clear()

                .AddWithValue("@CODUSUARIOSISTEMA", sUsuario)
                .AddWithValue("@IDMODULO", iModulo)
                .AddWithValue("@CODLOJA", sCodLoja)
            End With

            '----------------Executa comando para retornar os dados do usuário------
            _oComando.CommandText = ComandoConexao.Autoriza_Modulo()

            '-------------------------Verifica módulo do usuário------------------
            If _oAdo.GenericReadSql(_dtUsuario, _oComando, "Usuario", Nothing, True) AndAlso _dtUsuario.Rows.Count > 0 Then

                If bOnlyModulo AndAlso _dtUsuario.Rows(0)("MODULO") IsNot DBNull.Value Then
                    Autoriza_Modulo_Funcao = True

                '-------------------------Verifica o usuário master-------------------
                ElseIf (_dtUsuario.Rows(0)("MASTER")).ToString.ToUpper = "S" Then
                    Autoriza_Modulo_Funcao = True

                '----------------------Verifica se o usuário tem acesso total---------
                ElseIf Not bOnlyMaster AndAlso (_dtUsuario.Rows(0)("ACESSO_TOTAL")).ToString.ToUpper = "S" Then
                    Autoriza_Modulo_Funcao = True

                '----------------------Verifica se o usuário possui o Módulo----------
                ElseIf Not bOnlyMaster AndAlso _dtUsuario.Rows(0)("MODULO") IsNot DBNull.Value Then
                    Autoriza_Modulo_Funcao = True

                Else
                    '-----------------------Retorna falso caso não atenda as condições----
                    Autoriza_Modulo_Funcao = False
                End If

                sDscUser = _dtUsuario.Rows(0)("DSC_USUARIO_SISTEMA").ToString.ToUpper()

            Else
                '------Retorna falso caso não tenha permissão para o módulo ou caso não tenha encontrado usuário
                Autoriza_Modulo_Funcao = False
            End If

        Catch ex As Exception
            Autoriza_Modulo_Funcao = False
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Valida o usuário e senha.
    ''' </summary>
    ''' <param name="sUsuario">Login do usuário</param>
    ''' <param name="sSenha">Senha digitada</param>
    ''' <param name="sCodLoja">Código da loja corrente</param>
    ''' <param name="sModulo">Código do módulo corrente</param>
    ''' <param name="drUsuario">Dados do usuário encontrado no banco </param>
    ''' <returns>int: 0=Erro na execução
    ''' 1=Usuário Não encontrado
    ''' 2="Senha Incorreta
    ''' 3=Usuário não possui módulo ou acesso total
    ''' 4=Usuário Master, acesso total
    ''' 5=Usuário possui acesso ao módulo
    ''' 6=Acesso total.</returns>
    ''' <remarks></remarks>
    Public Shared Function Usuario_Senha(ByVal sUsuario As String, ByVal sSenha As String, ByVal sCodLoja As String, ByVal sModulo As String,
                                         ByVal oConexao As SqlClient.SqlConnection, Optional ByRef drUsuario As DataRow = Nothing, Optional ByVal bVerSenha As Boolean = True) As Integer

        Try

            _oAdo = New GenericSql
            _dtUsuario = New DataTable
            _oComando = New GenericCommand

            _oComando.Connection = oConexao
            _oComando.CommandText = ComandoConexao.VerificaUsuario()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODUSUARIOSISTEMA", sUsuario)
                .AddWithValue("@CODLOJA", sCodLoja)
                .AddWithValue("@IDMODULO", sModulo)
            End With

            If _oAdo.GenericReadSql(_dtUsuario, _oComando, "Usuario", Nothing, True) AndAlso _dtUsuario.Rows.Count > 0 Then
                With _dtUsuario.Rows(0)

                    If bVerSenha AndAlso .Item("CD_SENHA") <> objSTR.PadL(Trim(objAUX.Cript(objSTR.PadL(sSenha, 5, CChar(" ")), "X"c)), 5, CChar(" ")) Then
                        Usuario_Senha = 2 'Senha incorreta
                    ElseIf .Item("MASTER").ToString.ToUpper = "S" Then
                        Usuario_Senha = 4 'Master, acesso total
                    ElseIf .Item("ACESSO_TOTAL").ToString.Trim = "S" Then
                        Usuario_Senha = 6 'Acesso ao módulo inteiro
                    ElseIf Not .Item("MODULO") Is DBNull.Value Then
                        If .Item("MODULO").ToString.ToUpper = "S" Then
                            Usuario_Senha = 6 'Acesso aos programas do módulo
                        Else
                            Usuario_Senha = 5 'Possui acesso ao módulo
                        End If
                    Else
                        Usuario_Senha = 3 'não possui permissões no módulo
                    End If

                End With

                If Usuario_Senha >= 4 OrElse objAUX.TestNumeroInt(sModulo) AndAlso Convert.ToInt32(sModulo) < 0 Then
                    drUsuario = _dtUsuario.Rows(0)
                End If

            Else
                Usuario_Senha = 1 'usuário não encontrado
            End If

        Catch ex As Exception
            Usuario_Senha = 0 'erro ao encontrar usuário
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Realiza o Login do usuário 
    ''' </summary>
    ''' <param name="iModulo">Módulo do usuário</param>
    ''' <param name="sUser">Login do usuário</param>
    ''' <param name="bMaster">Master</param>
    ''' <param name="drUsuario">Dados do usuário no banco e permissões</param>
    ''' <param name="oConexao">Objetos para a consulta</param>
    ''' <returns>true: se a combinação "usuário + senha + Módulo" está certa
    ''' false: em qualquer outra situação</returns>
    ''' <remarks></remarks>
    Public Shared Function Login(ByVal iModulo As Integer, ByRef sUser As String, ByRef bMaster As Boolean, ByVal sCodloja As String,
                                 ByVal oConexao As SqlClient.SqlConnection, Optional ByRef drUsuario As DataRow = Nothing) As Boolean

        Dim fLogin As New FormLogSql()
        Try
            With fLogin
                ._iModulo = iModulo
                ._sCodLoja = sCodloja
                .ShowDialog()
                sUser = .UsuarioTextBox.Text
                bMaster = ._bMaster
                drUsuario = ._drUsuario
                Return ._bAcesso
            End With
        Catch ex As Exception
            Login = False
            Throw ex
        Finally
            fLogin.Dispose()
        End Try

    End Function

#End Region

End Class

''' <summary>The module codes (TB_MODULOS_IXROVEL) that the point of sale's menu (059) checks by name.</summary>
Public Enum Modules
    Caixa = 300
    Check_Out = 301
End Enum
