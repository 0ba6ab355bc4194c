Partial Public Class FormPro001

    ''' <summary>
    ''' The code a new product gets when the store numbers them itself (FLG_CODIGO_PRODUTO "S", or a
    ''' reception that brings none): the first free number (StringConexao.MaxProduto); empty when it
    ''' can't be read, and the code is then typed.
    ''' </summary>
    Private Function AdicionarCodigo() As String
        Dim dtCodigo As New DataTable
        _oComando.CommandText = Almevik.StringConexao.MaxProduto(Almevik.ProPublicas.sCodLoja, "1")
        _oComando.Parameters.Clear()
        If _oAdo.GenericReadSql(dtCodigo, _oComando, "Produto", Nothing, True) AndAlso dtCodigo.Rows.Count > 0 Then Return dtCodigo.Rows(0)(0).ToString
        Return String.Empty
    End Function

End Class
