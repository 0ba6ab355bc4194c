namespace clseCommerce.Classes
{
    /// <summary>The SQL texts with which the settings screen checks a platform's default contact type and salesman.</summary>
    class ClassComando
    {
        public static string SelectVerificaTipoContato()
        {
            return " SELECT COD_TIPO_CONTATO, DSC_TIPO_CONTATO \n" +
                   "   FROM TB_TIPO_CONTATO \n" +
                   "  WHERE COD_TIPO_CONTATO = @CODTIPOCONTATO \n";
        }

        /// <summary>The active user @CODUSUARIOSISTEMA and, as MODULO, the access of @CODLOJA's user to @IDMODULO.</summary>
        public static string SelectVerificaUsuario()
        {
            return " SELECT COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, \n" +
                   "        (SELECT ACESSO_TOTAL FROM TB_ACESSOS \n" +
                   "          WHERE COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA AND COD_LOJA = @CODLOJA AND ID_MODULO = @IDMODULO) AS MODULO \n" +
                   "   FROM TB_USUARIO_SISTEMA \n" +
                   "  WHERE COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA AND ST_REG = 'A' \n";
        }
    }
}
