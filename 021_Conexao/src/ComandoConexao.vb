Public Class ComandoConexao

    ''' <summary>
    ''' The LEFT OUTER JOIN keeps the user row even when no access row exists for the module; MODULO
    ''' is then NULL. ACESSO_TOTAL is 'S' if any access row for that store has 'S', and otherwise
    ''' ISNULL turns it into 'N'.
    ''' </summary>
    Public Shared Function Autoriza_Modulo() As String
        Try
            Return " SELECT
 U.DSC_USUARIO_SISTEMA,
 U.MASTER,
 A.ID_MODULO AS MODULO,
 ISNULL((SELECT TOP 1 ACESSO_TOTAL FROM TB_ACESSOS WHERE COD_LOJA = @CODLOJA AND COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA AND ACESSO_TOTAL = 'S'),'N') AS ACESSO_TOTAL
 FROM TB_USUARIO_SISTEMA U (NOLOCK)
 LEFT OUTER JOIN TB_ACESSOS A (NOLOCK) ON
 A.COD_USUARIO_SISTEMA = U.COD_USUARIO_SISTEMA AND
 A.COD_LOJA = @CODLOJA AND
 A.ID_MODULO = @IDMODULO
 WHERE
 U.COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA 
"

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Atualiza_Senha() As String
        Try
            Return " UPDATE TB_USUARIO_SISTEMA SET " &
                   " DTA_ULT_ALTERACAO = GETDATE(), " &
                   " CD_SENHA = @CDSENHA " &
                   " WHERE " &
                   " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA "

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Atu_Senha() As String
        Try
            Dim Sql As String = " IF (SELECT CD_SENHA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = @CDSENHAANT 
 BEGIN 
"
            Sql += " UPDATE TB_USUARIO_SISTEMA SET " &
                   " DTA_ULT_ALTERACAO = GETDATE(), " &
                   " CD_SENHA = @CDSENHA " &
                   " WHERE " &
                   " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA "
            Sql += " END 
"

            Return Sql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function DataComando() As String
        Try
            Return " SELECT " & "GETDATE() AS DATA "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Only active users (ST_REG = 'A') are returned, and this function has no Try/Catch.
    ''' </summary>
    Public Shared Function Usuario() As String
        Dim Sql As String = " SELECT 
 COD_USUARIO_SISTEMA, 
 CD_SENHA, 
 MASTER 
 FROM TB_USUARIO_SISTEMA (NOLOCK) 
 WHERE 
 COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA AND 
 ST_REG = 'A' 
"
        Return Sql
    End Function


    ''' <summary>
    ''' There is no ST_REG filter here, so inactive users are returned too. ISNULL supplies defaults
    ''' of 0, 'N' and '' for the commission, master, discount-limit and document columns.
    ''' </summary>
    Public Shared Function VerificaUsuario() As String
        Try
            Dim strSql As String
            strSql = " SELECT 
 COD_USUARIO_SISTEMA, 
 DSC_USUARIO_SISTEMA, 
 CD_SENHA, 
 CD_MAT, 
 HR_STAMP, 
 ID_LOGON, 
 ID_TERMCX, 
 DT_TERMCX, 
 ISNULL(PC_CMS,0) AS PC_CMS, 
 ST_REG, 
 COD_GRUPO_COMISSAO, 
 EMAIL, 
 COD_FABRICANTE, 
 COD_CLIENTE, 
 ISNULL(MASTER,'N') AS MASTER, 
 ID_MODULO_LOGADO, 
 COD_LOJA_LOGADO, 
 FLAG_DESCONTO_PRAZO, 
 FLG_CONTROLADOS_SEM_RECEITA, 
 ID_ALTERA_VALORES, 
 ISNULL(LIM_DESC_DIGITADO,0) AS LIM_DESC_DIGITADO, 
 DTA_ULT_ALTERACAO, 
 ISNULL(NRO_CGCPF, '') AS NRO_CGCPF_USUARIO, 
 ISNULL((SELECT TOP 1 ACESSO_TOTAL FROM TB_ACESSOS (NOLOCK) 
					  WHERE  
					  COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA AND  
					  COD_LOJA = @CODLOJA AND  
					  ACESSO_TOTAL = 'S'),'N') AS ACESSO_TOTAL, 
 (SELECT ACESSO_TOTAL FROM TB_ACESSOS (NOLOCK) 
					  WHERE  
					  COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA AND  
					  COD_LOJA = @CODLOJA AND  
					  ID_MODULO = @IDMODULO) AS MODULO 
 FROM TB_USUARIO_SISTEMA (NOLOCK) 
 WHERE 
 COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA 
"

            Return strSql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


End Class
