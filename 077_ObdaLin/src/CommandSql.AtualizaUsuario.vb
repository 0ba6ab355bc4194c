' Builds T-SQL "update or insert" command text for a user-account table and an application-route
' table, and declares an enum of numbered categories. Each shared function returns one command
' string. In that string, an IF EXISTS check on the key parameter picks UPDATE when the row is
' present and INSERT otherwise. Callers must bind every named @ parameter before executing the
' text, because nothing here opens a connection or runs a query.
Partial Public Class CommandSql

    ''' <summary>
    ''' Members carry explicit numbers from 0 to 14, so each stored or compared integer stays fixed
    ''' even if members are reordered; a new member needs its own unused number.
    ''' </summary>
    Public Enum TipoDeletado

        BANCO = 0
        CONFIGURACAO = 1
        CREDIARIO = 2
        FABRICANTE = 3
        IMPRESSORA = 4
        KIT = 5
        PLANO_DE_CONTA = 6
        PRODUTO = 7
        PRODUTO_PROMOCAO = 8
        PROMOCAO = 9
        TABELAS_AUXILIARES = 10
        USUARIO = 11
        CODIGO_ALTERNATIVO = 12
        FCP = 13
        Grupo_Comissao_Linha = 14

    End Enum

    Public Shared Function UpdateUsuario() As String

        Try

            ' Both branches key on @CODUSUARIOSISTEMA, so one parameter set serves both creating
            ' and editing. Columns are listed separately in the UPDATE SET list and in the INSERT
            ' column and value lists, and the two INSERT lists must stay in matching order. In the
            ' UPDATE branch, DTA_ULT_ALTERACAO comes from the server clock rather than from a
            ' parameter.
            UpdateUsuario = " IF EXISTS(SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA=@CODUSUARIOSISTEMA)
  BEGIN
     UPDATE TB_USUARIO_SISTEMA SET 
        DSC_USUARIO_SISTEMA=@DSCUSUARIOSISTEMA,
        CD_SENHA=@CDSENHA,
        CD_MAT=@CDMAT,
        HR_STAMP=@HRSTAMP,
        ID_LOGON=@IDLOGON,
        ID_TERMCX=@IDTERMCX,
        DT_TERMCX=@DTTERMCX,
        PC_CMS=@PCCMS, 
        ST_REG=@STREG, 
        COD_GRUPO_COMISSAO=@CODGRUPOCOMISSAO, 
        EMAIL=@EMAIL, 
        COD_FABRICANTE= @CODFABRICANTE, 
        COD_CLIENTE= @CODCLIENTE, 
        MASTER=@MASTER, 
        ID_MODULO_LOGADO=@IDMODULOLOGADO,
        COD_LOJA_LOGADO=@CODLOJALOGADO,
        FLAG_DESCONTO_PRAZO=@FLAGDESCONTOPRAZO, 
        ID_ALTERA_VALORES=@IDALTERAVALORES, 
        FLG_ENTREGADOR = @FLGENTREGADOR,
        FLG_CONTROLADOS_SEM_RECEITA = @FLGCONTROLADOSSEMRECEITA,
        NRO_CGCPF = @NROCGCPF,
        LIM_DESC_DIGITADO=@LIMDESCDIGITADO, 
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_USUARIO_SISTEMA=@CODUSUARIOSISTEMA 
  END
  ELSE
  BEGIN
     INSERT INTO TB_USUARIO_SISTEMA 
        (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, CD_SENHA, CD_MAT, HR_STAMP,
        ID_LOGON, ID_TERMCX, DT_TERMCX, PC_CMS, ST_REG,
         COD_GRUPO_COMISSAO, EMAIL, COD_FABRICANTE, COD_CLIENTE,
         MASTER, ID_MODULO_LOGADO, FLAG_DESCONTO_PRAZO, ID_ALTERA_VALORES, FLG_ENTREGADOR,
         FLG_CONTROLADOS_SEM_RECEITA, NRO_CGCPF, LIM_DESC_DIGITADO)
        VALUES
        (@CODUSUARIOSISTEMA, @DSCUSUARIOSISTEMA, @CDSENHA, @CDMAT, @HRSTAMP,
         @IDLOGON, @IDTERMCX, @DTTERMCX, @PCCMS, @STREG,
         @CODGRUPOCOMISSAO, @EMAIL, @CODFABRICANTE, @CODCLIENTE,
         @MASTER, @IDMODULOLOGADO, @FLAGDESCONTOPRAZO, @IDALTERAVALORES, @FLGENTREGADOR,
         @FLGCONTROLADOSSEMRECEITA, @NROCGCPF, @LIMDESCDIGITADO)
  END"


        Catch ex As Exception
            UpdateUsuario = String.Empty
        End Try

    End Function
    Public Shared Function UpdateViaInjetavel() As String

        Try

            ' Same exists-then-update-or-insert pattern, keyed on @CODTBVIAAPLICACAO. Here both
            ' branches stamp DTA_ULT_ALTERACAO with GETDATE(), so only the code and the
            ' description need binding.
            UpdateViaInjetavel = " IF EXISTS(SELECT COD_TB_VIA_APLICACAO FROM TB_VIA_APLICACAO WHERE COD_TB_VIA_APLICACAO=@CODTBVIAAPLICACAO)
  BEGIN
     UPDATE TB_VIA_APLICACAO SET 
        DSC_TB_VIA_APLICACAO=@DSCTBVIAAPLICACAO,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_TB_VIA_APLICACAO=@CODTBVIAAPLICACAO
  END
  ELSE
  BEGIN
     INSERT INTO TB_VIA_APLICACAO  
        (COD_TB_VIA_APLICACAO, DSC_TB_VIA_APLICACAO, DTA_ULT_ALTERACAO)
        VALUES
        (@CODTBVIAAPLICACAO, @DSCTBVIAAPLICACAO, GETDATE())
  END  "


        Catch ex As Exception
            UpdateViaInjetavel = String.Empty
        End Try

    End Function

End Class
