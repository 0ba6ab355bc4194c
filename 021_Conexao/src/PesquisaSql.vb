' Looks up store customer records by building one large SELECT over TB_CLIENTE, left-joined to its
' lookup tables, then narrowing it by a search mode and by optional group, sector and type
' filters. Conferencia picks the mode from tpchar and asks Consulta to append a WHERE clause for
' the filters. It then adds the mode's own condition, joined with where or and, and runs the text
' through GenericSql.GenericReadSql on a GenericCommand. When rows come back,
' browseForm.BrowseTable lets the user pick one, and that row is returned. TextoSql escapes every
' user value placed in the SQL.
Imports Auxiliares
Imports ADOSeven
Imports System.Windows.Forms

Public Class PesquisaSql

    ''' <summary>
    ''' Reset at the start of each Conferencia call and refilled by the chosen search mode. The
    ''' final row selection reads from it.
    ''' </summary>
    Private objTable As New DataTable

    Private drPesquisar As DataRow

    ''' <summary>
    ''' Usado pra pesquisar itens particulares da loja
    ''' com as tabelas e chaves digitada por input do usuario
    ''' </summary>
    ''' <param name="pesquisaString"></param>
    ''' <param name="tpchar"></param>
    ''' <param name="GenericConnection"></param>
    ''' <returns></returns>
    Public Function Conferencia(ByVal pesquisaString As String, ByVal tpchar As String, ByVal GenericConnection As SqlClient.SqlConnection, Optional ByRef sGrupo As String = "", _
                                              Optional ByRef sSetor As String = "", Optional ByRef sTipo As String = "", Optional ByRef Objtabela As DataRow = Nothing, Optional status As String = "") As DataRow
        ' Returns the chosen customer row or Nothing. sGrupo, sSetor and sTipo are ByRef but are
        ' only read here. Objtabela receives the returned row only on the path that ends the
        ' Select. Any error becomes a message box and a Nothing result.
        Dim _ADO As New GenericSql
        Dim _browse As New browseForm

        Dim con, consultaStringsql As String

        con = Nothing
        consultaStringsql = Nothing

        ' One command object is reused for every query in the call, and only its CommandText
        ' changes between them.
        Dim command As New GenericCommand()

        ' Row position picked in the browse form. It stays 0 for atualizar, so the first row of
        ' that result is used.
        Dim index As Integer = 0
        ' Because this fresh table is empty, an unrecognised tpchar falls through the Select with
        ' no rows, and the call returns Nothing.
        objTable = New DataTable
        command.Connection = GenericConnection
        Dim comm As String
        Try
            ' Base query text with no WHERE, so every condition is appended after it. It ends with
            ' a space and starts with the six letters SELECT, and the empty mode relies on that.
            comm = "SELECT TB_CLIENTE.COD_CLIENTE, TB_CLIENTE.RAZAO_SOCIAL, " &
                   "TB_CLIENTE.CNPJ_CPF, TB_CLIENTE.NOME_FANTASIA, " &
                   "TB_CLIENTE.NRO_CEP, TB_CLIENTE.NOME_LOGRADOURO, " &
                   "TB_CLIENTE.NRO_IMOVEL, TB_CLIENTE.COMPLEMENTO, " &
                   "TB_CLIENTE.BAIRRO, TB_CLIENTE.MUNICIPIO, TB_CLIENTE.UF, " &
                   "TB_CLIENTE.PAIS, TB_CLIENTE.DTA_INCLUSAO, " &
                   "TB_CLIENTE.INSC_ESTADUAL, " &
                   "TB_CLIENTE.COD_TIPO_DOCUMENTO, TB_CLIENTE.NRO_DOCUMENTO, " &
                   "TB_CLIENTE.COD_GRUPO, TB_CLIENTE.COD_SETOR, " &
                   "TB_CLIENTE.COD_TIPO_CLIENTE, " &
                   "TB_CLIENTE.STATUS_CLIENTE, " & "TB_CLIENTE.DTA_VENCIMENTO, " _
                   & "TB_CLIENTE.DIAS_CARENCIA, " & "TB_CLIENTE.PERCT_FATURA, " _
                   & "TB_CLIENTE.DESCONTO, " & "TB_CLIENTE.COD_TIPO_DESCONTO, " _
                   & "TB_CLIENTE.COD_LIMITADOR_DESCONTO, " &
                   "TB_CLIENTE.COD_PROMOCAO, " & "TB_CLIENTE.COD_SOBREPOSICAO_DESCONTO, " _
                   & "TB_CLIENTE.JUROS_DIA, " & "TB_CLIENTE.ENCARGOS, " & "TB_CLIENTE.FLAG_LIMITE_CREDITO, " _
                   & "TB_CLIENTE.VLR_LIMITE_CREDITO, " & "TB_CLIENTE.FLAG_VALOR_CORRIGIDO, " _
                   & "TB_CLIENTE.FLAG_DEBITO_CUPOM, " & "TB_CLIENTE.DIAS_BACKUP, " & "TB_CLIENTE.COD_RESPONSAVEL, " _
                   & "TB_CLIENTE.COMISSAO_VENDA, " & "TB_CLIENTE.COMISSAO_ENTREGA, " _
                   & "TB_CLIENTE.FLAG_TICKET_SIMPLIFICADO, " & "TB_CLIENTE.SENHA, " _
                   & "TB_CLIENTE.NRO_FONE, " & "TB_CLIENTE.NRO_FAX, " & "TB_CLIENTE.NRO_CELULAR, " _
                   & "TB_CLIENTE.NRO_DDD, " & "TB_CLIENTE.DTA_NASCIMENTO, " & "TB_CLIENTE.COD_EXTERNO, " _
                   & "TB_CONTATO.NOME_CONTATO, " & "TB_CONTATO.DSC_CONTATO, " & "TB_CONTATO.NS_CONTATO, " _
                   & "TB_CONTATO.COD_TIPO_CONTATO, " & "TB_TIPO_CONTATO.DSC_TIPO_CONTATO, " _
                   & "TB_PROMOCAO.DSC_PROMOCAO, " & "TB_TIPO_DESCONTO.DSC_TIPO_DESCONTO, " _
                   & "TB_TIPO_DESCONTO.COD_TIPO_DESCONTO, " & "TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " _
                   & "TB_UF.DSC_UF, " & "TB_GRUPO.DSC_GRUPO, " & "TB_SETOR.DSC_SETOR, " _
                   & "TB_TIPO_DOCUMENTO.DSC_TIPO_DOCUMENTO " &
                   "FROM TB_CLIENTE LEFT OUTER JOIN TB_CONTATO ON " _
                   & "TB_CLIENTE.COD_CLIENTE = TB_CONTATO.COD_CLIENTE LEFT OUTER JOIN TB_TIPO_CONTATO ON " _
                   & "TB_CONTATO.COD_TIPO_CONTATO = TB_TIPO_CONTATO.COD_TIPO_CONTATO LEFT OUTER JOIN TB_PROMOCAO ON " _
                   & "TB_CLIENTE.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO LEFT OUTER JOIN TB_TIPO_DESCONTO ON " _
                   & "TB_CLIENTE.COD_TIPO_DESCONTO = TB_TIPO_DESCONTO.COD_TIPO_DESCONTO LEFT OUTER JOIN TB_TIPO_CLIENTE ON " _
                   & "TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE LEFT OUTER JOIN TB_UF ON " _
                   & "TB_CLIENTE.UF = TB_UF.UF LEFT OUTER JOIN TB_GRUPO ON " _
                   & "TB_CLIENTE.COD_GRUPO = TB_GRUPO.COD_GRUPO LEFT OUTER JOIN TB_SETOR ON " _
                   & "TB_CLIENTE.COD_SETOR = TB_SETOR.COD_SETOR LEFT OUTER JOIN TB_TIPO_DOCUMENTO ON " &
                   "TB_CLIENTE.COD_TIPO_DOCUMENTO = TB_TIPO_DOCUMENTO.COD_TIPO_DOCUMENTO "

            ' Consulta runs only when a filter is set, and it rewrites comm in place so that it
            ' ends in a WHERE clause. Every mode condition must then be joined with and; with no
            ' filter, the mode adds where itself. Example: with only sGrupo "01", comm ends in
            ' where tb_cliente.cod_grupo = '01', and codigo then appends and
            ' TB_CLIENTE.COD_CLIENTE = '...'.
            If sGrupo <> "" OrElse sSetor <> "" OrElse sTipo <> "" Then
                Call Consulta(comm, sGrupo, sSetor, sTipo)
            End If

            ' The mode is matched case-insensitively. An empty mode means there is no search key
            ' and only one row is wanted.
            Select Case tpchar.ToLower
                Case ""
                    If sGrupo <> "" OrElse sSetor <> "" OrElse sTipo <> "" Then
                        ' Substring(6) drops the leading SELECT so TOP 1 can be put in front of
                        ' the column list. Any WHERE that Consulta appended stays ahead of the
                        ' ORDER BY. Example: "SELECT TB_CLIENTE.COD_CLIENTE, ..." becomes "select
                        ' top 1  TB_CLIENTE.COD_CLIENTE, ...".
                        consultaStringsql = "select top 1 " & comm.Substring(6, comm.Length - 6) & " order by nome_fantasia"
                    Else
                        consultaStringsql = "select top 1 " & comm.Substring(6, comm.Length - 6) & " order by nome_fantasia"
                    End If

                    command.CommandText = consultaStringsql
                    ' When the read reports success, the first row, or Nothing, is returned at
                    ' once. This skips the browse form and leaves Objtabela untouched.
                    If _ADO.GenericReadSql(objTable, command, "CLIENTE", Nothing, True) Then
                        If objTable.Rows.Count > 0 Then
                            drPesquisar = objTable.Rows(0)
                            Return drPesquisar
                        Else
                            Return Nothing
                        End If
                    Else
                        ' If the TOP 1 read does not succeed, the query is tried again without TOP
                        ' 1, and the first row of the full result is taken.
                        consultaStringsql = comm & "order by nome_fantasia"
                        command.CommandText = consultaStringsql
                        If _ADO.GenericReadSql(objTable, command, "CLIENTE", Nothing, True) Then
                            If objTable.Rows.Count > 0 Then
                                drPesquisar = objTable.Rows(0)
                                Return drPesquisar
                            Else
                                Return Nothing
                            End If
                        End If
                    End If
                Case "atualizar"
                    '-------Seleçao para atulizar cliente atual--------------------
                    objTable = New DataTable
                    ' Reloads one known customer by code without browsing. The where/and choice
                    ' follows the filter rule, and index is reset to 0 so the first match is
                    ' returned.
                    consultaStringsql = comm & If(sGrupo = "" AndAlso sSetor = "" AndAlso sTipo = "", "where", "and") & " TB_CLIENTE.COD_CLIENTE = '" & TextoSql(pesquisaString) & "' Order by nome_fantasia"

                    command.CommandText = consultaStringsql
                    command.Connection = GenericConnection
                    Call _ADO.GenericReadSql(objTable, command, "CLIENTE", Nothing, True)

                    index = 0
                Case "codigo"
                    '-------Seleçao para codigo de cliente-------------------------
                    objTable = Nothing
                    If sGrupo = "" AndAlso sSetor = "" AndAlso sTipo = "" Then
                        consultaStringsql = comm & "where TB_CLIENTE.COD_CLIENTE = '" & TextoSql(pesquisaString) & "' Order by nome_fantasia"
                    Else
                        consultaStringsql = comm & "and TB_CLIENTE.COD_CLIENTE = '" & TextoSql(pesquisaString) & "' ORDER BY NOME_FANTASIA"
                    End If

                    command.CommandText = consultaStringsql
                    command.Connection = GenericConnection
                    Call _ADO.GenericReadSql(objTable, command, "CLIENTE", Nothing, True)

                    ' Any number of matches, even one, goes to the browse form. Its returned index
                    ' selects the row used after the Select.
                    If objTable.Rows.Count > 0 Then
                        index = _browse.BrowseTable(Nothing, objTable, "Clientes", "C"c)
                    Else
                        ' With no match, index stays 0, but the final check finds no rows and
                        ' returns Nothing.
                        MessageBox.Show("Cliente não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                Case "cep"
                    '-------------Seleçao para cep de cliente----------------------
                    objTable = Nothing
                    If sGrupo = "" AndAlso sSetor = "" AndAlso sTipo = "" Then
                        ' The CEP key is trimmed and its hyphen removed, then matched as a prefix.
                        ' Example: " 12345-678" becomes LIKE '12345678%'.
                        consultaStringsql = comm & "where TB_CLIENTE.NRO_CEP LIKE '" & TextoSql(pesquisaString.Trim.Replace("-", "")) & _
                                                    "%'ORDER BY NOME_FANTASIA"
                    Else
                        consultaStringsql = comm & "and TB_CLIENTE.NRO_CEP LIKE '" & TextoSql(pesquisaString.Trim.Replace("-", "")) & _
                                                    "%'ORDER BY NOME_FANTASIA"
                    End If

                    objTable = Nothing
                    command.CommandText = consultaStringsql
                    command.Connection = GenericConnection
                    Call _ADO.GenericReadSql(objTable, command, "CLIENTE", Nothing, True)

                    If objTable.Rows.Count > 0 Then
                        index = _browse.BrowseTable(Nothing, objTable, "Clientes", "C"c)
                    Else
                        MessageBox.Show("Não foi Possível Encontrar Cep Para Clientes Ativos.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                Case "cliente"
                    '------------Seleçao para nome fantasia de cliente-------------
                    objTable = Nothing

                    If (sGrupo = "") AndAlso (sSetor = "") AndAlso (sTipo = "") Then

                        ' Only this mode can also filter on status_cliente. A Nothing or empty
                        ' status leaves that condition out.
                        If status Is Nothing OrElse status = "" Then
                            consultaStringsql = comm & "where TB_CLIENTE.NOME_FANTASIA LIKE '" & TextoSql(pesquisaString) & "%'" _
                                                   & "Order by nome_fantasia"
                        Else
                            consultaStringsql = comm & "where TB_CLIENTE.NOME_FANTASIA LIKE '" & TextoSql(pesquisaString) & "%'" _
                             & " and TB_CLIENTE.status_cliente = '" & TextoSql(status) & "'" & "Order by nome_fantasia"
                        End If

                    Else
                        If status Is Nothing OrElse status = "" Then
                            consultaStringsql = comm & " and TB_CLIENTE.NOME_FANTASIA LIKE '" & TextoSql(pesquisaString) & _
                                "%' ORDER BY NOME_FANTASIA"
                        Else
                            consultaStringsql = comm & " and TB_CLIENTE.NOME_FANTASIA LIKE '" & TextoSql(pesquisaString) & _
                               "%' and TB_CLIENTE.status_cliente = '" & TextoSql(status) & "' ORDER BY NOME_FANTASIA"
                        End If
                    End If
                    command.CommandText = consultaStringsql
                    command.Connection = GenericConnection
                    Call _ADO.GenericReadSql(objTable, command, "CLIENTE", Nothing, True)

                    If objTable.Rows.Count > 0 Then
                        index = _browse.BrowseTable(Nothing, objTable, "Clientes", "C"c)
                    Else
                        MessageBox.Show("Cliente não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                Case "rua"
                    '-------------Seleçao para nome rua de cliente------------------
                    If (sGrupo = "") AndAlso (sSetor = "") AndAlso (sTipo = "") Then

                        ' Street names are matched as a prefix of NOME_LOGRADOURO, escaped the
                        ' same way as the other keys.
                        consultaStringsql = comm & "where TB_CLIENTE.NOME_LOGRADOURO LIKE '" & _
                                       TextoSql(pesquisaString) & "%'ORDER BY NOME_FANTASIA"
                    Else

                        consultaStringsql = comm & "and TB_CLIENTE.NOME_LOGRADOURO LIKE '" & _
                                    TextoSql(pesquisaString) & "%'ORDER BY NOME_FANTASIA"
                    End If

                    objTable = Nothing
                    command.CommandText = consultaStringsql
                    command.Connection = GenericConnection
                    Call _ADO.GenericReadSql(objTable, command, "CLIENTE", Nothing, True)

                    If objTable.Rows.Count > 0 Then
                        ' This mode passes "E"c to BrowseTable, where the other modes pass "C"c.
                        index = _browse.BrowseTable(Nothing, objTable, "Clientes", "E"c)
                    Else
                        MessageBox.Show("Não foi Possível Encontrar o Endereço Para Clientes Ativos.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If

            End Select

            ' An empty result or a negative index gives Nothing. Otherwise the same row is both
            ' returned and written to the ByRef Objtabela, so the caller gets it either way.
            If objTable.Rows.Count > 0 AndAlso index >= 0 Then
                drPesquisar = objTable.Rows(index)
                Objtabela = objTable.Rows(index)
                Return drPesquisar
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ' Any exception is shown to the user and reaches the caller only as a Nothing result.
            MessageBox.Show(ex.Message, "Erro Conferencia", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends a WHERE clause to the ByRef stringdepesquisa for whichever of grupo, setor and
    ''' cliente are non-empty, where cliente filters cod_tipo_cliente. Each of the seven non-empty
    ''' combinations has its own branch. When all three are empty the string is unchanged, and a
    ''' Nothing argument counts as empty in these VB comparisons. Example: setor "02" with cliente
    ''' "A" gives where tb_cliente.cod_tipo_cliente ='A' and tb_cliente.cod_setor = '02'.
    ''' </summary>
    Public Sub Consulta(ByRef stringdepesquisa As String, ByVal grupo As String, ByVal setor As String, ByVal cliente As String)
        Try
            If grupo = String.Empty AndAlso setor = String.Empty AndAlso Not cliente = String.Empty Then
                stringdepesquisa = (stringdepesquisa & " where tb_cliente.cod_tipo_cliente = '" & TextoSql(cliente) & "'")
            ElseIf grupo = String.Empty AndAlso Not setor = String.Empty AndAlso cliente = String.Empty Then
                stringdepesquisa = (stringdepesquisa & " where tb_cliente.cod_setor ='" & TextoSql(setor) & "' ")
            ElseIf Not grupo = String.Empty AndAlso setor = String.Empty And cliente = String.Empty Then
                stringdepesquisa = (stringdepesquisa & " where tb_cliente.cod_grupo = '" & TextoSql(grupo) & "' ")
            ElseIf Not grupo = String.Empty AndAlso Not setor = String.Empty AndAlso Not cliente = String.Empty Then
                stringdepesquisa = (stringdepesquisa & " where tb_cliente.cod_setor ='" & TextoSql(setor) & _
                                    "' and tb_cliente.cod_grupo = '" & TextoSql(grupo) & "' and tb_cliente.cod_tipo_cliente = '" & TextoSql(cliente) & "' ")
            ElseIf Not grupo = String.Empty AndAlso Not setor = String.Empty AndAlso cliente = String.Empty Then
                stringdepesquisa = (stringdepesquisa & " where tb_cliente.cod_setor ='" & TextoSql(setor) & _
                                    "' and tb_cliente.cod_grupo = '" & TextoSql(grupo) & "' ")
            ElseIf Not grupo = String.Empty AndAlso setor = String.Empty AndAlso Not cliente = String.Empty Then
                stringdepesquisa = stringdepesquisa & " where tb_cliente.cod_tipo_cliente ='" & TextoSql(cliente) & _
                                   "' and tb_cliente.cod_grupo = '" & TextoSql(grupo) & "' "
            ElseIf grupo = String.Empty And Not setor = String.Empty AndAlso Not cliente = String.Empty Then
                stringdepesquisa = (stringdepesquisa & " where tb_cliente.cod_tipo_cliente ='" & TextoSql(cliente) & _
                                    "' and tb_cliente.cod_setor = '" & TextoSql(setor) & "' ")
            End If
        Catch ex As Exception
            ' An error only shows a message, and the caller's string keeps whatever it held, so
            ' Conferencia carries on with it.
            MessageBox.Show(ex.Message, "Erro Consulta", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted SQL literal. Example: O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Shared Function TextoSql(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function
End Class
