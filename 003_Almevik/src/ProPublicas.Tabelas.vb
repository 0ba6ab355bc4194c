' Translates between the code and the description of rows in a set of lookup tables, in both
' directions, for the search grid. GetCodTab takes a description (for CFOP, a code) and returns
' the key column of the first match. GetNomeTab takes a code and returns the description as text.
' Both pick the SQL, the result column and a table label from an upper-cased type key, bind the
' search value as @pesquisa, run it through GenericReadSql and read row 0. Failures, from a thrown
' error to a query that finds nothing, end in the caller's objDefault rather than an exception.
Partial Public Class ProPublicas

    '-Retorna o valor por Int (COD_...) para o grid de pesquisa 
    Public Shared Function GetCodTab(ByVal pesquisaString As String,
                                     ByVal tipoString As String,
                                     Optional objDefault As Object = "",
                                     Optional oConexao As Object = Nothing) As Object
        ' Each call builds its own command and DataTable, so calls share nothing but the
        ' connection they borrow. The result is objDefault when pesquisaString is Nothing or
        ' empty, when GenericReadSql reports False, or when any step throws.
        Dim oSQL As New Conexao.ADOSeven.GenericSql
        Dim oSelect As New Conexao.GenericCommand

        Dim dta As New DataTable
        Try
            Dim column As String = ""
            Dim tableName As String = ""
            Try
                ' oConexao is a late-bound Object. With the default Nothing, the .state access
                ' throws and the Catch falls back to GenericConnection. A caller can pass its own
                ' open connection to keep this read on it.
                If oConexao.state <> ConnectionState.Closed Then
                    oSelect.Connection = oConexao
                Else
                    ' A closed connection is not reopened; the shared GenericConnection is used in
                    ' its place.
                    oSelect.Connection = Conexao.GenericCommand.GenericConnection
                End If
            Catch ex As Exception
                oSelect.Connection = Conexao.GenericCommand.GenericConnection
            End Try

            If Not pesquisaString Is Nothing Then
                ' Keys are matched case-insensitively, and a Nothing tipoString throws here and
                ' returns objDefault through the outer Catch. A key with no Case leaves column,
                ' tableName and CommandText at their defaults, and if the read then throws, the
                ' result is objDefault.
                Select Case tipoString.ToUpper
                    Case "ATRIBUTO1"
                        column = "COD_ATRIBUTO_1"
                        tableName = "ATRIBUTO1"
                        ' Most cases search by the DSC_ description and return the COD_ column.
                        ' For example, tipoString "grupo" with pesquisaString "Bebidas" runs the
                        ' TB_GRUPO_PRODUTO query and returns COD_GRUPO_PRODUTO from the first row
                        ' whose DSC_GRUPO_PRODUTO equals "Bebidas".
                        oSelect.CommandText = "SELECT COD_ATRIBUTO_1, DSC_ATRIBUTO_1 FROM TB_ATRIBUTO_1 WHERE DSC_ATRIBUTO_1=@pesquisa"
                    Case "ATRIBUTO2"
                        column = "COD_ATRIBUTO_2"
                        tableName = "ATRIBUTO2"
                        oSelect.CommandText = "SELECT COD_ATRIBUTO_2, DSC_ATRIBUTO_2 FROM TB_ATRIBUTO_2 WHERE DSC_ATRIBUTO_2=@pesquisa"
                    Case "CFOP"
                        column = "IDE_CFOP"
                        tableName = "TB_CFOP"
                        ' Unlike the other cases, CFOP filters on COD_CFOP and returns IDE_CFOP,
                        ' so the caller passes a code here, not a description.
                        oSelect.CommandText = "SELECT COD_CFOP, IDE_CFOP, DSC_CFOP FROM TB_CFOP WHERE COD_CFOP=@pesquisa"

                    Case "CLASSIFICACAO"
                        column = "COD_CLASSIFICACAO"
                        tableName = "CLASSIFICACAO"
                        oSelect.CommandText = "SELECT COD_CLASSIFICACAO, DSC_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO=@pesquisa"

                    Case "ENDERECO"
                        column = "COD_ENDERECO_PRODUTO"
                        tableName = "ENDERECO"
                        oSelect.CommandText = "SELECT COD_ENDERECO_PRODUTO, DSC_ENDERECO_PRODUTO FROM TB_ENDERECO_PRODUTO WHERE DSC_ENDERECO_PRODUTO=@pesquisa"
                    Case "ENTREGADOR"
                        tableName = "ENTREGADOR"
                        column = "COD_USUARIO_SISTEMA"
                        ' Only users whose FLG_ENTREGADOR is 'S' qualify; ISNULL turns a NULL flag
                        ' into '', so those users are excluded.
                        oSelect.CommandText = " SELECT  COD_USUARIO_SISTEMA,
 DSC_USUARIO_SISTEMA 
 FROM TB_USUARIO_SISTEMA  WHERE 
 ISNULL(FLG_ENTREGADOR,'') = 'S' AND 
 DSC_USUARIO_SISTEMA = @pesquisa"
                    Case "FABRICANTE"
                        column = "COD_FABRICANTE"
                        tableName = "FABRICANTE"
                        oSelect.CommandText = "SELECT COD_FABRICANTE, DSC_FANTASIA FROM TB_FABRICANTE WHERE DSC_FANTASIA = @pesquisa"
                    Case "GRUPO"
                        column = "COD_GRUPO_PRODUTO"
                        tableName = "GRUPO"
                        oSelect.CommandText = "SELECT COD_GRUPO_PRODUTO, DSC_GRUPO_PRODUTO FROM TB_GRUPO_PRODUTO WHERE DSC_GRUPO_PRODUTO=@pesquisa"
                    Case "LINHA"
                        column = "COD_LINHA_PRODUTO"
                        tableName = "LINHA"
                        oSelect.CommandText = "SELECT COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO FROM TB_LINHA_PRODUTO WHERE DSC_LINHA_PRODUTO=@pesquisa"
                    Case "LOJA"
                        column = "COD_LOJA"
                        tableName = "LOJA"
                        oSelect.CommandText = "SELECT COD_LOJA, DSC_LOJA FROM TB_EMPRESAS WHERE DSC_LOJA=@pesquisa"
                    Case "MEDIDA"
                        tableName = "MEDIDA"
                        column = "COD_UNIDADE_MEDIDA"
                        ' SELECT * still serves here because the value is read by name, as long as
                        ' TB_UNIDADE_MEDIDA has a COD_UNIDADE_MEDIDA column; the same holds for
                        ' the other SELECT * cases below.
                        oSelect.CommandText = "SELECT * FROM TB_UNIDADE_MEDIDA WHERE DSC_UNIDADE_MEDIDA =@pesquisa"
                    Case "MVA"
                        tableName = "MVA"
                        column = "COD_MVA"
                        oSelect.CommandText = "SELECT * FROM TB_MVA WHERE DSC_MVA =@pesquisa AND COD_LOJA =@codLoja"
                        ' MVA rows are filtered by store as well as description, using sCodLoja; a
                        ' Nothing sCodLoja is bound as an empty string rather than left unbound.
                        oSelect.Parameters.AddWithValue("@codLoja", If(sCodLoja, ""))
                    Case "OCORRENCIA_ESTOQUE"
                        tableName = "OCORRENCIA_ESTOQUE"
                        column = "COD_OCORRENCIA_ESTOQUE"
                        oSelect.CommandText = "SELECT * FROM TB_OCORRENCIA_ESTOQUE WHERE DSC_OCORRENCIA_ESTOQUE =@pesquisa"
                    Case "ORIGEM"
                        tableName = "ORIGEM"
                        column = "COD_ORIGEM"
                        oSelect.CommandText = "SELECT * FROM TB_ORIGEM WHERE DSC_ORIGEM =@pesquisa"

                    Case "PROMOCAO"
                        column = "COD_PROMOCAO"
                        tableName = "PROMOCAO"
                        oSelect.CommandText = "SELECT COD_PROMOCAO, DSC_PROMOCAO FROM TB_PROMOCAO WHERE DSC_PROMOCAO = @pesquisa"

                    Case "REGIME"
                        column = "COD_REGIME"
                        tableName = "REGIME"
                        oSelect.CommandText = " SELECT COD_REGIME, DSC_REGIME FROM TB_REGIME  WHERE DSC_REGIME = @pesquisa"

                    Case "SITUACAO"
                        column = "COD_SITUACAO"
                        tableName = "SITUACAO"
                        oSelect.CommandText = "SELECT COD_SITUACAO, DSC_SITUACAO FROM TB_SITUACAO WHERE DSC_SITUACAO=@pesquisa"
                    Case "TIPO"
                        column = "COD_TIPO_PRODUTO"
                        tableName = "TIPO"
                        oSelect.CommandText = "SELECT COD_TIPO_PRODUTO, DSC_TIPO_PRODUTO FROM TB_TIPO_PRODUTO WHERE DSC_TIPO_PRODUTO=@pesquisa"
                    Case "TIPO_FABRICANTE"
                        column = "COD_TIPO_FABRICANTE"
                        tableName = "TIPO_FABRICANTE"
                        oSelect.CommandText = "SELECT COD_TIPO_FABRICANTE, DSC_TIPO_FABRICANTE FROM TB_TIPO_FABRICANTE WHERE DSC_TIPO_FABRICANTE=@pesquisa"
                    Case "TIPO_HISTORICO"
                        column = "COD_TIPO_HISTORICO"
                        tableName = "TIPO_HISTORICO"
                        oSelect.CommandText = "SELECT COD_TIPO_HISTORICO, DSC_TIPO_HISTORICO FROM TB_TIPO_HISTORICO WHERE DSC_TIPO_HISTORICO=@pesquisa"
                    Case "TIPO_OPERACAO"
                        column = "COD_TIPO_OPERACAO"
                        tableName = "TB_TIPO_OPERACAO"
                        oSelect.CommandText = "SELECT COD_TIPO_OPERACAO, DSC_TIPO_OPERACAO FROM TB_TIPO_OPERACAO WHERE DSC_TIPO_OPERACAO=@pesquisa"
                    Case "TRIBUTACAO"
                        column = "COD_TRIBUTACAO"
                        tableName = "TRIBUTACAO"
                        oSelect.CommandText = "SELECT COD_TRIBUTACAO, DSC_TRIBUTACAO FROM TB_TRIBUTACAO WHERE DSC_TRIBUTACAO = @pesquisa"
                    Case "UF"
                        ' Lower-case "uf" still finds the UF column, because DataRow lookup by
                        ' name falls back to a case-insensitive match.
                        column = "uf"
                        tableName = "UF"
                        oSelect.CommandText = "select * from tb_uf where dsc_uf=@pesquisa"
                    Case "UNIDADE"
                        column = "COD_UNIDADE"
                        tableName = "UNIDADE"
                        oSelect.CommandText = "SELECT COD_UNIDADE, DSC_UNIDADE FROM TB_UNIDADE WHERE DSC_UNIDADE = @pesquisa"

                End Select

                ' @pesquisa is added after the Select so it binds to whichever query was chosen;
                ' for MVA it sits beside @codLoja, which was added earlier.
                oSelect.Parameters.AddWithValue("@pesquisa", pesquisaString)

                ' An empty search string skips the database round trip entirely.
                If pesquisaString <> String.Empty Then
                    If oSQL.GenericReadSql(dta, oSelect, tableName, Nothing, True) Then
                        ' Only the first row counts when several rows match. The value comes back
                        ' as the raw column Object with no conversion, so a DBNull stays DBNull.
                        ' If GenericReadSql returns True with an empty table, Rows(0) throws and
                        ' the Catch returns objDefault.
                        Return dta.Rows(0).Item(column)
                    End If
                End If

                ' Reached when GenericReadSql reports False.
                Return objDefault

            Else
                Return objDefault
            End If
        Catch ex As Exception
            ' Exceptions from any step are swallowed, so a caller can tell a failure from a
            ' missing row only by passing an objDefault that no real code can equal.
            Return objDefault
        End Try

    End Function

    '-Retorna o valor por String(DSC-...) para o grid de pesquisa 
    Public Shared Function GetNomeTab(ByVal pesquisaString As String,
                                      ByVal tipoString As String,
                                      Optional objDefault As Object = "") As Object

        ' Performs the reverse lookup, code in and description out. There is no empty-string
        ' guard, and the found value is converted to text.
        Dim oSQL As New Conexao.ADOSeven.GenericSql
        Dim oSelect As New Conexao.GenericCommand

        Dim dta As New DataTable
        Try
            Dim coluna As String = ""
            Dim nomeTabela As String = ""

            ' No caller-supplied connection is accepted, so this read always goes through
            ' GenericConnection.
            oSelect.Connection = Conexao.GenericCommand.GenericConnection

            If Not pesquisaString Is Nothing Then

                ' UCase matches keys case-insensitively. CFOP, OCORRENCIA_ESTOQUE and REGIME,
                ' which GetCodTab accepts, have no case here, so they leave the query at its
                ' defaults and end in objDefault if the read throws.
                Select Case UCase(tipoString)
                    Case "ATRIBUTO1"
                        coluna = "DSC_ATRIBUTO_1"
                        nomeTabela = "ATRIBUTO1"
                        oSelect.CommandText = "SELECT COD_ATRIBUTO_1, DSC_ATRIBUTO_1 FROM TB_ATRIBUTO_1 WHERE COD_ATRIBUTO_1=@pesquisa"
                    Case "ATRIBUTO2"
                        coluna = "DSC_ATRIBUTO_2"
                        nomeTabela = "ATRIBUTO2"
                        oSelect.CommandText = "SELECT COD_ATRIBUTO_2, DSC_ATRIBUTO_2 FROM TB_ATRIBUTO_2 WHERE COD_ATRIBUTO_2=@pesquisa"
                    Case "CLASSIFICACAO"
                        coluna = "DSC_CLASSIFICACAO"
                        nomeTabela = "CLASSIFICACAO"
                        oSelect.CommandText = "SELECT COD_CLASSIFICACAO, DSC_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO=@pesquisa"
                    Case "ENDERECO"
                        coluna = "DSC_ENDERECO_PRODUTO"
                        nomeTabela = "ENDERECO"
                        oSelect.CommandText = "SELECT COD_ENDERECO_PRODUTO, DSC_ENDERECO_PRODUTO FROM TB_ENDERECO_PRODUTO WHERE COD_ENDERECO_PRODUTO=@pesquisa"
                    Case "ENTREGADOR"
                        nomeTabela = "ENTREGADOR"
                        coluna = "DSC_USUARIO_SISTEMA"
                        oSelect.CommandText = " SELECT  COD_USUARIO_SISTEMA,
 DSC_USUARIO_SISTEMA 
 FROM TB_USUARIO_SISTEMA  WHERE 
 ISNULL(FLG_ENTREGADOR,'') = 'S' AND 
 COD_USUARIO_SISTEMA = @pesquisa"
                    Case "FABRICANTE"
                        coluna = "DSC_FANTASIA"
                        nomeTabela = "FABRICANTE"
                        oSelect.CommandText = "SELECT COD_FABRICANTE, DSC_FANTASIA FROM TB_FABRICANTE WHERE COD_FABRICANTE=@pesquisa"
                    Case "GRUPO"
                        coluna = "DSC_GRUPO_PRODUTO"
                        nomeTabela = "GRUPO"
                        oSelect.CommandText = "SELECT COD_GRUPO_PRODUTO, DSC_GRUPO_PRODUTO FROM TB_GRUPO_PRODUTO WHERE COD_GRUPO_PRODUTO=@pesquisa"
                    Case "LINHA"
                        coluna = "DSC_LINHA_PRODUTO"
                        nomeTabela = "LINHA"
                        oSelect.CommandText = "SELECT COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO=@pesquisa"
                    Case "LOJA"
                        coluna = "DSC_LOJA"
                        nomeTabela = "LOJA"
                        oSelect.CommandText = "SELECT COD_LOJA, DSC_LOJA FROM TB_EMPRESAS WHERE COD_LOJA=@pesquisa"
                    Case "MEDIDA"
                        coluna = "DSC_UNIDADE_MEDIDA"
                        nomeTabela = "MEDIDA"
                        oSelect.CommandText = " SELECT COD_UNIDADE_MEDIDA, DSC_UNIDADE_MEDIDA  FROM TB_UNIDADE_MEDIDA WHERE COD_UNIDADE_MEDIDA = @pesquisa "
                    Case "MVA"
                        coluna = "DSC_MVA"
                        nomeTabela = "MVA"
                        ' As in GetCodTab, the MVA code is looked up only within the store held in
                        ' sCodLoja.
                        oSelect.CommandText = " SELECT COD_MVA, DSC_MVA  FROM TB_MVA WHERE COD_MVA = @pesquisa AND COD_LOJA = @codLoja "
                        oSelect.Parameters.AddWithValue("@codLoja", If(sCodLoja, ""))
                    Case "ORIGEM"
                        nomeTabela = "ORIGEM"
                        coluna = "DSC_ORIGEM"
                        oSelect.CommandText = "SELECT * FROM TB_ORIGEM WHERE COD_ORIGEM =@pesquisa"
                    Case "PROMOCAO"
                        coluna = "DSC_PROMOCAO"
                        nomeTabela = "PROMOCAO"
                        oSelect.CommandText = " SELECT COD_PROMOCAO, DSC_PROMOCAO  FROM TB_PROMOCAO WHERE COD_PROMOCAO = @pesquisa "
                    Case "SITUACAO"
                        coluna = "DSC_SITUACAO"
                        nomeTabela = "SITUACAO"
                        oSelect.CommandText = "SELECT COD_SITUACAO, DSC_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO=@pesquisa"
                    Case "TIPO"
                        coluna = "DSC_TIPO_PRODUTO"
                        nomeTabela = "TIPO"
                        oSelect.CommandText = "SELECT COD_TIPO_PRODUTO, DSC_TIPO_PRODUTO FROM TB_TIPO_PRODUTO WHERE COD_TIPO_PRODUTO=@pesquisa"
                    Case "TIPO_FABRICANTE"
                        coluna = "DSC_TIPO_FABRICANTE"
                        nomeTabela = "TIPO_FABRICANTE"
                        oSelect.CommandText = "SELECT COD_TIPO_FABRICANTE, DSC_TIPO_FABRICANTE FROM TB_TIPO_FABRICANTE WHERE COD_TIPO_FABRICANTE=@pesquisa"
                    Case "TIPO_HISTORICO"
                        coluna = "DSC_TIPO_HISTORICO"
                        nomeTabela = "TIPO_FABRICANTE"
                        oSelect.CommandText = "SELECT COD_TIPO_HISTORICO, DSC_TIPO_HISTORICO FROM TB_TIPO_HISTORICO WHERE COD_TIPO_HISTORICO=@pesquisa"
                    Case "TIPO_OPERACAO"
                        coluna = "DSC_TIPO_OPERACAO"
                        nomeTabela = "TB_TIPO_OPERACAO"
                        oSelect.CommandText = "SELECT COD_TIPO_OPERACAO, DSC_TIPO_OPERACAO FROM TB_TIPO_OPERACAO WHERE COD_TIPO_OPERACAO=@pesquisa"
                    Case "TRIBUTACAO"
                        coluna = "DSC_TRIBUTACAO"
                        nomeTabela = "TRIBUTACAO"
                        oSelect.CommandText = "SELECT COD_TRIBUTACAO, DSC_TRIBUTACAO FROM TB_TRIBUTACAO WHERE COD_TRIBUTACAO=@pesquisa"
                    Case "UF"
                        coluna = "DSC_UF"
                        nomeTabela = "UF"
                        ' UF is searched by its own UF column, so the code passed in is the same
                        ' value GetCodTab returns for this key.
                        oSelect.CommandText = "SELECT UF, DSC_UF FROM TB_UF WHERE UF=@pesquisa"

                    Case "UNIDADE"
                        coluna = "DSC_UNIDADE"
                        nomeTabela = "UNIDADE"
                        oSelect.CommandText = "SELECT COD_UNIDADE, DSC_UNIDADE FROM TB_UNIDADE WHERE COD_UNIDADE=@pesquisa"
                End Select

                ' MEDIDA codes are bound as numbers. The comma is swapped for a dot because Val
                ' reads only a dot as the decimal separator, so "2,5" becomes 2.5. Val stops at
                ' the first character it cannot read, so "12x" gives 12 and "" or "abc" gives 0.
                If UCase(tipoString) = "MEDIDA" Then
                    oSelect.Parameters.AddWithValue("@pesquisa", Val((pesquisaString.Replace(",", "."))))
                Else
                    ' Every other key binds the text unchanged, including an empty string, which
                    ' still reaches the database here.
                    oSelect.Parameters.AddWithValue("@pesquisa", pesquisaString)
                End If

                If oSQL.GenericReadSql(dta, oSelect, nomeTabela, Nothing, True) Then
                    ' ToString makes the result a String on success, and a DBNull description
                    ' becomes an empty string. Only the first row is used; if GenericReadSql
                    ' returns True with an empty table, Rows(0) throws and the Catch returns
                    ' objDefault.
                    Return dta.Rows(0).Item(coluna).ToString
                Else
                    Return objDefault
                End If

            Else
                Return objDefault
            End If
        Catch ex As Exception
            ' Errors from the connection, the query or the row access all end here, so the caller
            ' sees only objDefault.
            Return objDefault
        End Try


    End Function


End Class
