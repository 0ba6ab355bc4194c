' Looks up clients, builds SQL filter text, formats typed currency values, records sales
' commissions, generates dependent codes and purges old titles, sales, clients and dependents for
' a Windows Forms front end. Statement text comes from ComandoTxt and runs on
' Conexao.GenericCommand objects over the shared GenericConnection, through the
' ADOSeven.GenericSql read and exec calls. The fncFiltroSQL* builders append to a caller's
' StringBuilder after the base statement is in place, and they rely on prcVerWhere to choose
' between Where, And and Or. Lookup and formatting errors are mostly shown in message boxes or
' returned as False or in sMSGEx, while the cleanup routines rethrow them wrapped with the method
' name.
Imports System.Text
Imports Auxiliares.Publicas

''' <summary>
''' Instance fields hold per-object helpers, while ObjAux and objStr are Shared, so every instance
''' and the Shared methods use the same helper objects.
''' </summary>
Public Class SFuncoes
      ''' <summary>
      ''' Members are numbered explicitly from 1 instead of the default 0, and their names stay as
      ''' written.
      ''' </summary>
      Public Enum Cep
         nr_cep = 1
         ds_end = 2
         ds_munic = 3
         cd_uf = 4
         cd_minuc = 5
         bMunic = 6
      End Enum

   ''' <summary>
   ''' Separator for the status list read by fncFiltroSQLStatus, so "A|B" stands for two status
   ''' values.
   ''' </summary>
   Public ReadOnly cstSepCampos As String = "|"
   Private oFormat As New Auxiliares.SStrings
   Private oUtil As New Conexao.Util
   Private oVar As New Auxiliares.ClassINI
   Private oData As New Auxiliares.Data
   Public Shared x As Integer = 0
   ''' <summary>
   ''' Shared helper that supplies TestNumero, Trunca and Arred to RetornaUser, LerLinha and
   ''' Comissao.
   ''' </summary>
   Friend Shared ObjAux As New Auxiliares.Auxiliar
   ''' <summary>
   ''' Shared helper that supplies Occurs, RetString and QuotedStr to the SQL filter builders.
   ''' </summary>
   Public Shared objStr As New Auxiliares.SStrings

   ' ------------------------------------------------------------------------------------------
   ' Public code defined
   ' ------------------------------------------------------------------------------------------

   '--- Function section ---

#Region "Functions"

   ''***********************************************************************************************************************************************
   ''* Procedimento que retorna determinado cliente caso o cliente possua mais de um cadastro.
   ''* Data Original: 27/11/2010
   '''************************************************************************************************************************************************
   Public Function Conferencia(ByRef dtObjtable As DataTable, ByRef drPesquisar As DataRow, ByVal sPesquisa As String, ByVal sTpchar As String, ByVal sGrupo As String, ByVal sSetor As String, ByVal sTipo As String, ByVal sSexo As String, Optional ByRef Objtabela As DataRow = Nothing, Optional ByVal status As String = "") As Object

      ' Conferencia takes the base statement from ComandoTxt.Conferencia, adds any group, sector,
      ' type or sex filters through Consulta, strips the ordering, then lets sTpchar pick the
      ' search kind. Each branch appends its own WHERE/AND condition and ORDER BY. The chosen row
      ' comes back through drPesquisar, and also through Objtabela when the common exit at the end
      ' is reached.
      Dim objFrmBrowse As New Auxiliares.browseForm
      Dim GenericSql As New Conexao.ADOSeven.GenericSql
      Dim ObjCmd As New Conexao.GenericCommand
      Dim Auxiliar As Auxiliares.Auxiliar
      Dim sSQLComando As String = vbNullString
      Dim strstring As String = Nothing
      Dim iopcao As Integer = 0
      ' The caller's ByRef table is always replaced. Several branches set it to Nothing before
      ' reading, so their later Rows.Count needs GenericReadSql to have supplied a table through
      ' its ByRef argument. Otherwise the access throws and the Catch returns False.
      dtObjtable = New DataTable
      ' All statements in this method run on the shared connection. The branches assign it again
      ' before each read.
      ObjCmd.Connection = (Conexao.GenericCommand.GenericConnection)

      ' bprimeiro starts True and is only set False after a browse that found rows, so within one
      ' call the else branches below always reach the external-code fallback.
      Dim bprimeiro As Boolean = True
      Try

         strstring = ComandoTxt.Conferencia()

         ' Consulta appends filter conditions and a trailing ORDER BY NOME_FANTASIA. It runs only
         ' when at least one of the four filters is non-empty.
         If sGrupo <> String.Empty Or sSetor <> String.Empty Or sTipo <> String.Empty Or sSexo <> String.Empty Then
            Consulta(strstring, sGrupo, sSetor, sTipo, sSexo)
         End If

         ' Both ORDER BY forms are removed so that conditions appended below land before the
         ' ordering, and each branch adds it back. Example: "... WHERE TB_CLIENTE.COD_GRUPO = '01'
         ' ORDER BY NOME_FANTASIA" loses its ordering and is trimmed on the next step.
         strstring = strstring.Replace("ORDER BY TB_CLIENTE.NOME_FANTASIA", " ")
         strstring = strstring.Replace("ORDER BY NOME_FANTASIA", " ")

         ' Trimming matters for the empty search type, which cuts exactly six characters from the
         ' start of the text.
         strstring = Trim(strstring)

         ' The comparison is lower-cased, so "Codigo" and "codigo" match. An unrecognised kind
         ' runs no query, leaves the empty table from above and returns False.
         Select Case sTpchar.ToLower
            Case ""
               ' The first six characters are replaced by "SELECT TOP 1 ", so only one row is
               ' read. Example: "SELECT A FROM T" becomes "SELECT TOP 1  A FROM T".
               sSQLComando = "SELECT TOP 1 " & strstring.Substring(6, strstring.Length - 6)
               ' A code or a name (passed in status) is bound as a parameter. With neither, the
               ' search is limited to clients whose STATUS_CLIENTE is 'A'.
               If Trim(sPesquisa) <> String.Empty OrElse Trim(status) <> String.Empty Then
                  ' IndexOf <= 0 means no "WHERE TB_" was found, so the condition must open a
                  ' WHERE clause. Otherwise it is joined with AND.
                  If sSQLComando.ToUpper.IndexOf("WHERE TB_") <= 0 Then
                     If Trim(sPesquisa) <> String.Empty AndAlso Trim(status) <> String.Empty Then
                        sSQLComando &= " WHERE  TB_CLIENTE.COD_CLIENTE = @CODCLI AND  TB_CLIENTE.NOME_FANTASIA = @NOME"
                        ' The command's parameters are cleared before each set of values, so only
                        ' the values for the clause just appended are bound.
                        ObjCmd.Parameters.Clear()
                        With ObjCmd.Parameters
                           .AddWithValue("@CODCLI", sPesquisa)
                           .AddWithValue("@NOME", status)
                        End With
                     ElseIf Trim(sPesquisa) <> String.Empty Then
                        sSQLComando &= " WHERE  TB_CLIENTE.COD_CLIENTE = @CODCLI "
                        ObjCmd.Parameters.Clear()
                        ObjCmd.Parameters.AddWithValue("@CODCLI", sPesquisa)
                     Else
                        sSQLComando &= " WHERE  TB_CLIENTE.NOME_FANTASIA = @NOME"
                        ObjCmd.Parameters.Clear()
                        ObjCmd.Parameters.AddWithValue("@NOME", status)
                     End If
                  ElseIf Trim(sPesquisa) <> String.Empty AndAlso Trim(status) <> String.Empty Then
                     sSQLComando &= " AND TB_CLIENTE.COD_CLIENTE = @CODCLI AND  TB_CLIENTE.NOME_FANTASIA = @NOME"
                     ObjCmd.Parameters.Clear()
                     With ObjCmd.Parameters
                        .AddWithValue("@codcli", sPesquisa)
                        .AddWithValue("@nome", status)
                     End With
                  ElseIf Trim(sPesquisa) <> String.Empty Then
                     sSQLComando &= " AND TB_CLIENTE.COD_CLIENTE = @CODCLI"
                     ObjCmd.Parameters.Clear()
                     ObjCmd.Parameters.AddWithValue("@codcli", sPesquisa)
                  Else
                     sSQLComando &= " AND TB_CLIENTE.NOME_FANTASIA = @NOME"
                     ObjCmd.Parameters.Clear()
                     ObjCmd.Parameters.AddWithValue("@nome", status)
                  End If
               ElseIf sSQLComando.ToUpper.IndexOf("WHERE TB_") <= 0 Then
                  ' With neither a code nor a name given, only active clients are read, and the
                  ' statement opens its own WHERE when none exists yet.
                  sSQLComando &= " WHERE TB_CLIENTE.STATUS_CLIENTE = 'A'"
               Else
                  sSQLComando &= " AND TB_CLIENTE.STATUS_CLIENTE = 'A'"
               End If

               ' After the stripping above, ORDER BY is usually absent and is added back here.
               If sSQLComando.ToUpper.IndexOf("ORDER BY") < 0 Then
                  sSQLComando &= " ORDER BY NOME_FANTASIA"
               End If

               ObjCmd.CommandText = sSQLComando
               ' On a successful read, the first row is returned directly through drPesquisar and
               ' Objtabela is left untouched. A successful read with zero rows returns False
               ' without reaching the common exit.
               If GenericSql.GenericReadSql(dtObjtable, ObjCmd, "CLIENTE") Then
                  If dtObjtable.Rows.Count > 0 Then
                     drPesquisar = dtObjtable.Rows(0)
                     Return True
                  End If
                  Return False
               End If

               ' When the first read reports failure, the command is read again with its
               ' CommandText unchanged. If that also fails, the check after the Select decides the
               ' result.
               If sSQLComando.ToUpper.IndexOf("ORDER BY") < 0 Then
                  sSQLComando = strstring & " order by nome_fantasia"
               End If

               If GenericSql.GenericReadSql(dtObjtable, ObjCmd, "CLIENTE") Then
                  If dtObjtable.Rows.Count > 0 Then
                     drPesquisar = dtObjtable.Rows(0)
                     Return True
                  End If
                  Return False
               End If

            ' Exact lookup by COD_CLIENTE with no browse form. iopcao stays 0, so the common exit
            ' returns the first row. Quotes are doubled, so O'NEIL is sent as 'O''NEIL'.
            Case "atualizar"
               dtObjtable = New DataTable
               If strstring.ToUpper.IndexOf("WHERE TB_CLIENTE.") >= 0 Then
                  ' The test looks for "WHERE TB_CLIENTE." to decide whether the condition extends
                  ' an existing clause or opens one.
                  sSQLComando = strstring & " AND TB_CLIENTE.COD_CLIENTE = '" & Replace(sPesquisa, "'", "''") & "' Order by nome_fantasia"
               Else
                  sSQLComando = strstring & " WHERE TB_CLIENTE.COD_CLIENTE = '" & Replace(sPesquisa, "'", "''") & "' Order by nome_fantasia"
               End If
               ObjCmd.CommandText = sSQLComando
               ObjCmd.Connection = (Conexao.GenericCommand.GenericConnection)
               GenericSql.GenericReadSql(dtObjtable, ObjCmd, "CLIENTE")
               iopcao = 0
            ' Without filters, a value of 11 or more characters is matched against CNPJ_CPF and a
            ' shorter one against COD_CLIENTE. For example, "12345678901" is matched on CNPJ_CPF
            ' and "1234" on COD_CLIENTE. With filters, COD_CLIENTE is always used, joined with AND
            ' after the WHERE that Consulta opened.
            Case "codigo"
               dtObjtable = Nothing

               If sGrupo = String.Empty And sSetor = String.Empty And sTipo = String.Empty And sSexo = String.Empty Then
                  If sPesquisa.Length >= 11 Then
                     sSQLComando = strstring & " where TB_CLIENTE.CNPJ_CPF = '" & Replace(sPesquisa, "'", "''") & "' Order by nome_fantasia"
                  Else
                     sSQLComando = strstring & " where TB_CLIENTE.COD_CLIENTE = '" & Replace(sPesquisa, "'", "''") & "' Order by nome_fantasia"
                  End If
               Else
                  sSQLComando = strstring & " and TB_CLIENTE.COD_CLIENTE = '" & Replace(sPesquisa, "'", "''") & "' ORDER BY NOME_FANTASIA"
               End If
               ObjCmd.CommandText = sSQLComando
               ObjCmd.Connection = (Conexao.GenericCommand.GenericConnection)
               GenericSql.GenericReadSql(dtObjtable, ObjCmd, "CLIENTE")

               If dtObjtable.Rows.Count > 0 Then
                  ' The browse form's result is used below as the row index. A negative value
                  ' makes the method return False.
                  iopcao = objFrmBrowse.BrowseTable(Nothing, dtObjtable, "Clientes", "C")
                  bprimeiro = False
               Else
                  If bprimeiro = True Then
                     dtObjtable = New DataTable
                     ' The fallback passes the full statement to PesquisaCodExterno, which swaps
                     ' the COD_CLIENTE comparison for COD_EXTERNO. When the statement compared
                     ' CNPJ_CPF, the swap finds nothing to change and the same query runs again.
                     dtObjtable = PesquisaCodExterno(sSQLComando, True)
                     If dtObjtable.Rows.Count > 0 Then
                        iopcao = objFrmBrowse.BrowseTable(Nothing, dtObjtable, "Clientes", "C")
                     Else
                        MessageBox.Show("Cliente Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                     End If
                  Else
                     MessageBox.Show("Cliente Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                  End If
               End If
            ' Prefix match on the postal code. For example, "01310" becomes LIKE '01310%'. There
            ' is no external-code fallback in this branch.
            Case "cep"
               dtObjtable = Nothing
               If sGrupo = String.Empty And sSetor = String.Empty And sTipo = String.Empty And sSexo = String.Empty Then
                  sSQLComando = strstring & " where TB_CLIENTE.NRO_CEP LIKE '" & Replace(sPesquisa, "'", "''") & "%'ORDER BY NOME_FANTASIA"
               Else
                  sSQLComando = strstring & " and TB_CLIENTE.NRO_CEP LIKE '" & Replace(sPesquisa, "'", "''") & "%'ORDER BY NOME_FANTASIA"
               End If
               dtObjtable = Nothing
               ObjCmd.CommandText = sSQLComando
               ObjCmd.Connection = (Conexao.GenericCommand.GenericConnection)
               GenericSql.GenericReadSql(dtObjtable, ObjCmd, "CLIENTE")
               If dtObjtable.Rows.Count > 0 Then
                  iopcao = objFrmBrowse.BrowseTable(Nothing, dtObjtable, "Clientes", "C")

               Else
                  MessageBox.Show("Cep Não Encontrado Para Clientes Ativos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

               End If
            ' Prefix match on NOME_FANTASIA. A non-empty status adds an exact status_cliente
            ' condition, so "MAR" with status "A" lists only active names starting with MAR.
            Case "cliente"
               dtObjtable = Nothing
               If sGrupo = String.Empty And sSetor = String.Empty And sTipo = String.Empty And sSexo = String.Empty Then
                  If status.ToString = "" Or status Is Nothing Then
                     sSQLComando = strstring & " where TB_CLIENTE.NOME_FANTASIA LIKE '" & Replace(sPesquisa, "'", "''") & "%' Order by nome_fantasia"
                  Else
                     sSQLComando = strstring & " where TB_CLIENTE.NOME_FANTASIA LIKE '" & Replace(sPesquisa, "'", "''") & "%' and TB_CLIENTE.status_cliente = '" & Replace(status, "'", "''") & "'Order by nome_fantasia"
                  End If
               Else
                  If status.ToString = "" Or status Is Nothing Then
                     sSQLComando = strstring & " and TB_CLIENTE.NOME_FANTASIA LIKE '" & Replace(sPesquisa, "'", "''") & "%' " & "ORDER BY NOME_FANTASIA"
                  Else
                     sSQLComando = strstring & " and TB_CLIENTE.NOME_FANTASIA LIKE '" & Replace(sPesquisa, "'", "''") & "%' and TB_CLIENTE.status_cliente = '" & Replace(status, "'", "''") & "' ORDER BY NOME_FANTASIA"
                  End If
               End If
               ObjCmd.CommandText = sSQLComando
               ObjCmd.Connection = (Conexao.GenericCommand.GenericConnection)
               GenericSql.GenericReadSql(dtObjtable, ObjCmd, "CLIENTE")

               If dtObjtable.Rows.Count > 0 Then
                  iopcao = objFrmBrowse.BrowseTable(Nothing, dtObjtable, "Clientes", "C")
                  bprimeiro = False
               Else
                  If bprimeiro = True Then
                     dtObjtable = New DataTable
                     ' The fallback with bNumerico False rewrites "NOME_FANTASIA LIKE " into
                     ' "COD_EXTERNO LIKE ", so the same typed prefix is tried against the external
                     ' code.
                     dtObjtable = PesquisaCodExterno(sSQLComando, False)
                     If dtObjtable.Rows.Count > 0 Then
                        iopcao = objFrmBrowse.BrowseTable(Nothing, dtObjtable, "Clientes", "C")
                     Else
                        MessageBox.Show("Cliente Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                     End If
                  Else
                     MessageBox.Show("Cliente Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                  End If
               End If
            ' Prefix match on the street name. It opens the browse form in mode "E" rather than
            ' the "C" used by the other branches.
            Case "rua"
               If sGrupo = String.Empty And sSetor = String.Empty And sTipo = String.Empty And sSexo = String.Empty Then
                  sSQLComando = strstring & " where TB_CLIENTE.NOME_LOGRADOURO LIKE '" & Replace(sPesquisa, "'", "''") & "%' ORDER BY NOME_FANTASIA"
               Else
                  sSQLComando = strstring & " and TB_CLIENTE.NOME_LOGRADOURO LIKE '" & Replace(sPesquisa, "'", "''") & "%' ORDER BY NOME_FANTASIA"
               End If
               dtObjtable = Nothing
               ObjCmd.CommandText = sSQLComando
               ObjCmd.Connection = (Conexao.GenericCommand.GenericConnection)
               GenericSql.GenericReadSql(dtObjtable, ObjCmd, "CLIENTE")
               If dtObjtable.Rows.Count > 0 Then
                  iopcao = objFrmBrowse.BrowseTable(Nothing, dtObjtable, "Clientes", "E")
               Else
                  MessageBox.Show("Endereço Não Encontrado Para Clientes Ativos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
               End If
         End Select

         ' Every branch that reaches this point returns the selected row through both ByRef
         ' outputs. For example, a browse result of 2 returns the third row, and an empty table
         ' returns False.
         If dtObjtable.Rows.Count > 0 AndAlso iopcao >= 0 Then
            drPesquisar = dtObjtable.Rows(iopcao)
            Objtabela = dtObjtable.Rows(iopcao)
            Return True
         Else
            Return False
         End If

      Catch ex As Exception
         ' Any exception, including a read that leaves the table as Nothing, is shown to the user
         ' and reported as False.
         MessageBox.Show(ex.Message, "Erro Conferencia", MessageBoxButtons.OK, MessageBoxIcon.Error)
         Return False
      End Try

   End Function

   '***********************************************************************************************************************************************
   '* Procedimento que Retorna String de Consulta
   '* Data Original: 26/10/2004
   '************************************************************************************************************************************************
   Public Sub Consulta(ByRef stringdepesquisa As String, ByVal sGrupo As String, ByVal sSetor As String, ByVal sTipo As String, ByVal sSexo As String)

      Dim ofncConferencia As New SFuncoes

      ' Each filter checks the text for "WHERE TB_" to choose between WHERE and AND, so the first
      ' non-empty filter opens the clause and later filters extend it. A WHERE not directly
      ' followed by TB_ is not recognised. Example: group 01 plus sex Masculino gives "... WHERE
      ' TB_CLIENTE.COD_GRUPO = '01'  AND TB_CLIENTE.FLAG_SEXO = 'M'  ORDER BY NOME_FANTASIA".
      Try

         If sGrupo <> String.Empty Then
            If stringdepesquisa.ToUpper.IndexOf("WHERE TB_") >= 0 Then
               stringdepesquisa &= " AND TB_CLIENTE.COD_GRUPO = '" & Replace(sGrupo, "'", "''") & "' "
            Else
               stringdepesquisa &= " WHERE TB_CLIENTE.COD_GRUPO = '" & Replace(sGrupo, "'", "''") & "' "
            End If
         End If

         If sSetor <> String.Empty Then
            If stringdepesquisa.ToUpper.IndexOf("WHERE TB_") >= 0 Then
               stringdepesquisa &= " AND TB_CLIENTE.COD_SETOR = '" & Replace(sSetor, "'", "''") & "' "
            Else
               stringdepesquisa &= " WHERE TB_CLIENTE.COD_SETOR = '" & Replace(sSetor, "'", "''") & "' "
            End If
         End If

         If sTipo <> String.Empty Then
            If stringdepesquisa.ToUpper.IndexOf("WHERE TB_") >= 0 Then
               stringdepesquisa &= " AND TB_CLIENTE.COD_TIPO_CLIENTE = '" & Replace(sTipo, "'", "''") & "' "
            Else
               stringdepesquisa &= " WHERE TB_CLIENTE.COD_TIPO_CLIENTE = '" & Replace(sTipo, "'", "''") & "' "
            End If
         End If

         If sSexo <> String.Empty Then
            If stringdepesquisa.ToUpper.IndexOf("WHERE TB_") >= 0 Then
               ' Only the first character of sSexo is compared, so "Feminino" filters on 'F'.
               stringdepesquisa &= " AND TB_CLIENTE.FLAG_SEXO = '" & Replace(sSexo.Substring(0, 1), "'", "''") & "' "
            Else
               stringdepesquisa &= " WHERE TB_CLIENTE.FLAG_SEXO = '" & Replace(sSexo.Substring(0, 1), "'", "''") & "' "
            End If
         End If

         ' The ordering is appended whether or not any filter was added, so callers that add
         ' further conditions must strip it first, as Conferencia does.
         stringdepesquisa &= " ORDER BY NOME_FANTASIA"

      Catch ex As Exception
         ' After an error the string keeps whatever was appended before it, and the caller
         ' continues with that text.
         MessageBox.Show(ex.Message, "Erro Consulta", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try

   End Sub

#End Region


#Region "Functions"

   ''***********************************************************************************************************************************************
   ''* Procedimento interno que retorna determinado cliente através de um cod_externo que diverge do cod_cliente digitado.
   ''* Data Original: 30/08/2011
   ''************************************************************************************************************************************************
   Protected Function PesquisaCodExterno(ByVal sPesquisa As String, ByRef bNumerico As Boolean) As DataTable
      ' PesquisaCodExterno receives a complete SQL statement, not a search value, and edits its
      ' text before running it.
      Dim CmDCliente As New Conexao.GenericCommand
      Dim GenericSql As New Conexao.ADOSeven.GenericSql
      Dim dtConfereExt As DataTable

      Try
         ' The function's return value starts as an empty table, so a failed read or a read with
         ' no rows gives callers an empty table rather than Nothing, and they can test Rows.Count
         ' directly.
         PesquisaCodExterno = New DataTable
         dtConfereExt = New DataTable
         ' The replacement is literal text including the trailing space. For example,
         ' "TB_CLIENTE.COD_CLIENTE = '123'" becomes "TB_CLIENTE.COD_EXTERNO = '123'". The name
         ' form turns "NOME_FANTASIA LIKE 'AB%'" into "COD_EXTERNO LIKE 'AB%'".
         If bNumerico Then
            sPesquisa = sPesquisa.Replace("TB_CLIENTE.COD_CLIENTE = ", "TB_CLIENTE.COD_EXTERNO = ")
         Else
            sPesquisa = sPesquisa.Replace("TB_CLIENTE.NOME_FANTASIA LIKE ", "TB_CLIENTE.COD_EXTERNO LIKE ")
         End If
         CmDCliente.CommandText = sPesquisa
         CmDCliente.Connection = (Conexao.GenericCommand.GenericConnection)
         If GenericSql.GenericReadSql(dtConfereExt, CmDCliente, "CLIENTE") Then
            If dtConfereExt.Rows.Count > 0 Then
               Return dtConfereExt
            End If
         End If
      Catch ex As Exception
         ' Errors are rethrown with the method name prefixed. In Conferencia they land in its
         ' Catch and are shown there.
         Throw New Exception("PesquisaCodExterno -" & vbCrLf & ex.Message)
      End Try
   End Function

   '***********************************************************************************************************************************************
   '* Procedimento que retira o primeiro caracter de um usuário para que seja possível chavear com o cadastro da móbile.
   '* Data Original: 04/11/2004
   '* Data Ultimo Update: 24/01/2005
   '************************************************************************************************************************************************
   Public Function RetornaUser(sUsuario As String) As String

      ' RetornaUser keeps only the characters that ObjAux.TestNumero accepts, in order. For
      ' example, "a12b3" gives "123".
      Dim sUserAux = String.Empty

      Try
         For ind = 0 To sUsuario.Length - 1
            If ObjAux.TestNumero(sUsuario.Substring(ind, 1)) Then
               sUserAux &= sUsuario.Substring(ind, 1)
            End If
         Next

         ' With no digits at all, the first five characters are upper-cased instead, so
         ' "joaosilva" gives "JOAOS".
         If sUserAux = String.Empty Then

            For x As Integer = 0 To 4
               sUserAux &= sUsuario.Substring(x, 1).ToUpper
            Next
         End If
         Return sUserAux
      Catch ex As Exception
         ' A digit-free name shorter than five characters makes Substring throw, and the caller
         ' then gets an empty string. A Nothing input gives the same result.
         Return ""
      End Try

   End Function


   ''***********************************************************************************************************************************************
   ''* Procedimento que transforma qualquer controle txtbox para Valores
   ''* Data Original: 08/09/2010
   '************************************************************************************************************************************************
   Public Sub Valor(ByRef e As System.Windows.Forms.KeyPressEventArgs, ByRef valorstring As String, ByVal iTamanho As Integer, Optional casas As Integer = 2)
      Dim Auxsemzero As String = Nothing
      Dim SepDecimal, Milhar As String
      Dim iPosVirg As Integer = 0

      Try

         ' Only digits and control keys are processed. A call with e as Nothing reformats
         ' valorstring without a key press, and any other key goes to the Else branch at the end.
         If e Is Nothing OrElse Char.IsDigit(e.KeyChar) _
            OrElse Char.IsControl(e.KeyChar) Then

            'Localizacao do sistema para identificar o divisor
            SepDecimal = My.Application.UICulture.NumberFormat.CurrencyDecimalSeparator
            ' Both separators come from the UI culture. Under pt-BR, for example, the decimal
            ' separator is "," and the group separator is ".".
            Milhar = My.Application.UICulture.NumberFormat.CurrencyGroupSeparator

            'contar a qtd. de itens e checar se esta maior que os das casas sendo assim derruba os excessos do txtbox.
            If valorstring = "" OrElse valorstring = String.Empty Then
               ' An empty value starts as zero with the configured decimals, so casas 2 gives
               ' "0,00" under a comma culture.
               valorstring = "0" & SepDecimal
               For indCasas As Integer = 0 To casas - 1
                  valorstring &= "0"
               Next
            ElseIf valorstring.IndexOf(SepDecimal) > 0 Then

               ' Extra decimals are cut from the end. For example, "12,345" with casas 2 has three
               ' digits after the separator, loses one and becomes "12,34".
               iPosVirg = (valorstring.Split(SepDecimal)(1).Length)
               If iPosVirg > casas Then valorstring = valorstring.Substring(0, valorstring.Length - (iPosVirg - casas))
               iPosVirg = 0
            End If

            'da um caracter de valor caso não haja posição no txtbox
            If e Is Nothing And valorstring = String.Empty Then
               valorstring = String.Empty

               While iPosVirg < iTamanho
                  valorstring &= "0"
                  iPosVirg += 1

               End While

               'cai na condição de enter
            ElseIf e Is Nothing OrElse e.KeyChar = Chr(13) Then

               'separa a string removendo os pontos e as virgulas, deixando apenas numeros
               valorstring = Trim(valorstring).Replace(",", "").Replace(".", "")


               'caso seja digitado numeros
            ElseIf Char.IsNumber(e.KeyChar) Then

               'Transforma o valor em formato string ja com o separador adicionado em numero
               Auxsemzero = Val(valorstring.Replace(".", "").Replace(",", ""))

               'De acordo com a alteração do numero em outras posições trata o dado caso seja digitado antes 
               'do existencia do ponto
               If Auxsemzero.Length < iTamanho Then
                  ' Val of the digits-only string drops leading zeros, then the typed digit is
                  ' appended. "0,05" gives "005", then 5, and typing 3 gives "53", which is shown
                  ' as "0,53". Once the digits reach iTamanho, the key is ignored.
                  valorstring = Auxsemzero & e.KeyChar
               Else
                  valorstring = Auxsemzero
               End If

               'cai na condição de delete
            ElseIf e.KeyChar = Chr(8) Then

               'separa a string removendo os pontos e as virgulas, deixando apenas numeros
               valorstring = Trim(valorstring.Replace(",", "").Replace(".", ""))

               ' Backspace strips the separators and removes the last digit. For example, "12,34"
               ' becomes "1234", then "123", which is shown as "1,23".
               valorstring = Trim(valorstring.Substring(0, valorstring.Length - 1))

            End If

            ' Left zero padding keeps at least one integer digit. With casas 2, "5" becomes "005"
            ' and is shown as "0,05".
            If valorstring.Length < (casas + 1) Then
               While valorstring.Length < (casas + 1)
                  valorstring = "0" & valorstring
               End While
            End If

            ' With casas 0 no decimal separator is written, and group separators are inserted
            ' every three digits up to nine digits. For example, "1234567" becomes "1.234.567"
            ' under a dot group separator.
            If casas = 0 Then
               If Trim(valorstring).Length < (casas + 4) Then
                  valorstring = valorstring.Substring(0, valorstring.Length - casas)
                  'Em centenas de milhares
               ElseIf valorstring.Length >= (casas + 4) And _
                   valorstring.Length < (casas + 7) Then
                  valorstring = valorstring.Substring(0, valorstring.Length - (casas + 3)) & _
                                  Milhar & valorstring.Substring(valorstring.Length - (casas + 3), 3)

                  'Em milhares de milhões
               ElseIf valorstring.Length >= (casas + 7) And _
                  valorstring.Length < (casas + 10) Then
                  valorstring = valorstring.Substring(0, valorstring.Length - (casas + 6)) & _
                                  Milhar & valorstring.Substring(valorstring.Length - (casas + 6), 3) & _
                                  Milhar & valorstring.Substring(valorstring.Length - (casas + 3), 3)

               End If
            Else
               'Insere o separador para quando existir 1 caracter
               If Trim(valorstring).Length < (casas + 4) Then
                  ' This branch handles fewer than casas+4 digits, where only the decimal
                  ' separator is inserted. For example, "12345" with casas 2 becomes "123,45".
                  valorstring = valorstring.Substring(0, valorstring.Length - casas) & SepDecimal & valorstring.Substring(valorstring.Length - casas, casas)
                  'Em centenas de milhares
               ElseIf valorstring.Length >= (casas + 4) And _
                   valorstring.Length < (casas + 7) Then
                  ' One group separator is added here. For example, "1234567" with casas 2 becomes
                  ' "12.345,67".
                  valorstring = valorstring.Substring(0, valorstring.Length - (casas + 3)) & _
                                  Milhar & valorstring.Substring(valorstring.Length - (casas + 3), 3) & _
                                  SepDecimal & valorstring.Substring(valorstring.Length - casas, casas)

                  'Em milhares de milhões
               ElseIf valorstring.Length >= (casas + 7) And _
                  valorstring.Length < (casas + 10) Then
                  ' Two group separators are added here. For example, "123456789" with casas 2
                  ' becomes "1.234.567,89". With casas+10 or more digits no branch applies, and
                  ' the digits stay without separators.
                  valorstring = valorstring.Substring(0, valorstring.Length - (casas + 6)) & _
                                  Milhar & valorstring.Substring(valorstring.Length - (casas + 6), 3) & _
                                  Milhar & valorstring.Substring(valorstring.Length - (casas + 3), 3) & _
                                  SepDecimal & valorstring.Substring(valorstring.Length - casas, casas)

               End If
            End If

            'Evento para Verificar Perca de Foco
            If Not e Is Nothing Then
               ' The key is marked handled and cleared, and the method writes to no control, so
               ' the caller must assign valorstring back to the text box.
               e.Handled = True
               e.KeyChar = Nothing
            End If

         Else
            ' Here e is never Nothing, because that case entered the first branch. The key is
            ' replaced by the null character and Handled is not set.
            e.KeyChar = Nothing
         End If
      Catch ex As Exception
         MessageBox.Show(ex.Message, "Erro Valor", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try

   End Sub

   ''' <summary>
   ''' ApagaTitulo runs ComandoTxt.Apagar_Titulo once per row, binding the title number, COD_CLIENTE
   ''' and a date. DTA_GERACAO_TITULO is used when that column exists, otherwise
   ''' DTA_TITULO_FINANCEIRO, so rows shaped either way are accepted. Each row's failure is shown
   ''' and the loop goes on. The caller's command is reused, so its text and parameters are
   ''' overwritten.
   ''' </summary>
   Private Sub ApagaTitulo(dtTitulo As DataTable, objcommand As Conexao.GenericCommand, ObjAdoGeneric As Conexao.ADOSeven.GenericSql)
      Try
         Dim sSQLApaga As String
         For i = 0 To dtTitulo.Rows.Count - 1
            Try
               sSQLApaga = ComandoTxt.Apagar_Titulo()
               objcommand.CommandText = sSQLApaga

               objcommand.Parameters.Clear()
               With objcommand.Parameters
                  .AddWithValue("@titulo", dtTitulo.Rows(i)("NRO_TITULO_FINANCEIRO"))
                  .AddWithValue("@CODRELACIONADO", dtTitulo.Rows(i)("COD_CLIENTE"))
                  If dtTitulo.Columns.IndexOf("DTA_GERACAO_TITULO") >= 0 Then
                     .AddWithValue("@dta", dtTitulo.Rows(i)("DTA_GERACAO_TITULO"))
                  Else
                     .AddWithValue("@dta", dtTitulo.Rows(i)("DTA_TITULO_FINANCEIRO"))
                  End If
               End With
               ObjAdoGeneric.GenericExecSqlNonQuery(objcommand, False, False, False)

            Catch ex As Exception
               MessageBox.Show(ex.Message, "Erro ApagaTitulo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
         Next
      Catch ex As Exception
         Throw (New Exception("Erro ApagaTitulo" & vbCrLf & ex.Message))
      End Try
   End Sub

   ''' <summary>
   ''' Comissao runs only when drEmpresa exists and FLG_COMISSAO is "S". For each grid row it reads
   ''' the seller's commission for the product, computes an amount and writes it with the
   ''' Grava_Comissao and Atualiza_Comissao statements. Rows whose amount is not positive are not
   ''' written and make the result False, but later rows are still processed.
   ''' </summary>
   Public Function Comissao(ByVal dgProduto As DataGridView) As Boolean
      Dim bExecuta As Boolean
      Dim sSQLAux As String
      Dim Statustitulo As Boolean
      Dim iPos As Integer
      Dim vlrcomissao As Decimal = New Decimal
      Dim vlrlucro As Decimal = New Decimal
      Dim vlrvenda As Decimal = New Decimal
      Dim vlrdescontoadicional As Decimal = New Decimal
      Dim vlrdesconto As Decimal = New Decimal
      Dim vlrdesccaixaadd As Decimal = New Decimal
      Dim vlrdescaddnew As Decimal = New Decimal
      Dim fl_comissao As Char = "N"c
      ' casas sets the truncation or rounding precision used below. It is 0 when there is no
      ' drEmpresa.
      Dim casas As Integer = If(drEmpresa Is Nothing, 0, CInt(drEmpresa("IDE_CASAS_VALOR")))
      Dim generic As New Conexao.GenericCommand
      Dim genericsql As New Conexao.ADOSeven.GenericSql
      Dim percomissao As Decimal
      Dim vlrunitmac As Decimal
      Dim vlrdesconsist As Decimal
      Dim valitem As Decimal
      Dim vlritem As Decimal
      Dim vlrcomissaofixa As Decimal
      Dim vlradic As Decimal
      Dim valradic As Decimal
      Dim valaux As Decimal
      Dim vlrauxcomis As Decimal
      Dim mensagem As String = New String("")
      Dim msgcomissao As String = New String("")
      Dim SQLDescfixo As String = New String("")
      Dim dtcomissao As New DataTable

      Try

         generic.Connection = (Conexao.GenericCommand.GenericConnection)
         bExecuta = True

         If Not drEmpresa Is Nothing Then
            If Trim(drEmpresa("FLG_COMISSAO").ToString.ToUpper) = "S" Then

               Almevik.ProPublicas.Configuracao(Nothing, "Comissao", "Margem de Produto", fl_comissao, Almevik.ProPublicas.ConfiguracaoEnum.Leitura, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SqlServer, "RW")
               For i = 0 To dgProduto.Rows.Count - 1
                  dtcomissao = New DataTable

                  'Desconto Fixo do Markup
                  valaux = ObjAux.Trunca(dgProduto.Rows(i).Cells("desc1").Value * dgProduto.Rows(i).Cells("coluna2").Value, casas)
                  ' valaux adds the three fixed discounts, each multiplied by coluna2 and
                  ' truncated to casas, then truncates the sum to 2 places. For example, desc1
                  ' 0.335 times 3 gives 1.005, which becomes 1.00 with casas 2.
                  valaux += ObjAux.Trunca(dgProduto.Rows(i).Cells("desc2").Value * dgProduto.Rows(i).Cells("coluna2").Value, casas)
                  valaux += ObjAux.Trunca(dgProduto.Rows(i).Cells("desc3").Value * dgProduto.Rows(i).Cells("coluna2").Value, casas)

                  valaux = ObjAux.Trunca(valaux, 2)

                  ' The unit value in coluna3 goes through ObjAux.Arred when FLG_ARREDONDAMENTO is
                  ' "S" and through ObjAux.Trunca otherwise, both to 2 places.
                  If Trim(drEmpresa("FLG_ARREDONDAMENTO")) = "S" Then
                     vlrunitmac = ObjAux.Arred(dgProduto.Rows(i).Cells("coluna3").Value, 2)
                  Else
                     vlrunitmac = ObjAux.Trunca(dgProduto.Rows(i).Cells("coluna3").Value, 2)
                  End If

                  ' This net amount is sent as @VLRVENDA. For example, a unit value of 10.00 minus
                  ' valaux 1.00 minus desccaixa 0.50 gives 8.50, times coluna2 of 3 gives 25.50.
                  vlrdesconsist = ObjAux.Trunca(vlrunitmac - valaux - dgProduto.Rows(i).Cells("desccaixa").Value, 2)
                  vlrdesconsist *= dgProduto.Rows(i).Cells("coluna2").Value

                  generic.CommandText = ComandoTxt.Comissao_Vendedor()

                  With generic.Parameters
                     .Clear()
                     .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                     .AddWithValue("@CODUSUARIOSISTEMA", Trim(dgProduto.Rows(i).Cells("vendedor").Value))
                     .AddWithValue("@CODPRODUTO", Trim(dgProduto.Rows(i).Cells("codigo").Value))
                  End With

                  ' PER_COMISSAO and VALOR_VENDA come from the first row read. A failed read or an
                  ' empty result sets both to 0, which later yields no commission for that row.
                  If genericsql.GenericReadSql(dtcomissao, generic, "Comissao") Then
                     If dtcomissao.Rows.Count > 0 Then
                        vlrcomissaofixa = dtcomissao.Rows(0)("PER_COMISSAO")
                        valradic = dtcomissao.Rows(0)("VALOR_VENDA")
                     Else
                        vlrcomissaofixa = 0
                        valradic = 0
                     End If
                  Else
                     vlrcomissaofixa = 0
                     valradic = 0
                  End If

                  ' When FLAG_VALOR_CORRIGIDO is "N", the base is coluna3 times coluna2, rounded
                  ' to casas. Otherwise it is the VALOR_VENDA read above times coluna2, truncated.
                  If publica.oCliDataRow("FLAG_VALOR_CORRIGIDO").ToString = "N" Then
                     vlradic = ObjAux.Arred(dgProduto.Rows(i).Cells("coluna3").Value * dgProduto.Rows(i).Cells("coluna2").Value, casas)
                  Else
                     vlradic = ObjAux.Trunca(valradic * dgProduto.Rows(i).Cells("coluna2").Value, casas)
                  End If

                  If Trim(drEmpresa("FLG_ARREDONDAMENTO").ToString) = "S" Then
                     vlradic = ObjAux.Arred(vlradic, 2)
                  Else
                     vlradic = ObjAux.Trunca(vlradic, 2)
                  End If

                  ' The fixed discounts are taken off before the percentage is applied. For
                  ' example, a base of 30.00 minus 1.00 leaves 29.00, and at 5 percent the
                  ' commission is 1.45.
                  vlradic = ObjAux.Trunca(vlradic - valaux, casas)
                  'valradic comissão em % 
                  vlradic = ObjAux.Trunca((vlradic * vlrcomissaofixa) / 100, 2)

                  ' Only a positive amount is recorded. Zero or negative results, including a
                  ' missing commission row, set bExecuta to False.
                  If vlradic > 0 Then

                     ' Status "D" in coluna5 stores the commission as a negative amount. The same
                     ' status also goes to @STSCOMISSAO.
                     If Trim(dgProduto.Rows(i).Cells("coluna5").Value) = "D" Then
                        vlradic = -1 * vlradic
                     End If

                     ' Both statements go in one command text, separated by a line break, and
                     ' share the single parameter set bound below.
                     generic.CommandText = ComandoTxt.Grava_Comissao() & vbCrLf & ComandoTxt.Atualiza_Comissao()

                     With generic.Parameters
                        .Clear()
                        .AddWithValue("@CODUSUARIOSISTEMA", dgProduto.Rows(i).Cells("VENDEDOR").Value)
                        .AddWithValue("@DTAVENDA", dgProduto.Rows(i).Cells("DTAVENDA").Value)
                        .AddWithValue("@CODLOJA", dgProduto.Rows(i).Cells("LOJA").Value)
                        .AddWithValue("@DTAPAGAMENTO", drEmpresa("DTA_FATURAMENTO"))
                        .AddWithValue("@IDEMARK", DBNull.Value)
                        .AddWithValue("@VLRVENDA", vlrdesconsist)
                        .AddWithValue("@VLRDESCONTO", dgProduto.Rows(i).Cells("coluna4").Value)
                        .AddWithValue("@VLRCOMISSAO", vlradic)
                        .AddWithValue("@VLRLUCRO", 0)
                        .AddWithValue("@STSCOMISSAO", dgProduto.Rows(i).Cells("coluna5").Value)
                        .AddWithValue("@FLGCOMISSAO", "Q")
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                        .AddWithValue("@flag", "P")
                        .AddWithValue("@nrovenda", dgProduto.Rows(i).Cells("venda").Value)
                        .AddWithValue("@codcli", publica.oCliDataRow("COD_CLIENTE"))
                        .AddWithValue("@dta", oData.DToST(dgProduto.Rows(i).Cells("dtavenda").Value))
                     End With

                     ' A failed write is only reported to the user and does not change bExecuta.
                     If Not genericsql.GenericExecSqlNonQuery(generic, True, False) Then
                        MessageBox.Show("Não Foi Possível atualizar o Status Da Comissão da Venda.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                     End If

                  Else
                     bExecuta = False
                  End If

               Next

            Else
               bExecuta = False
            End If
         Else
            bExecuta = False
         End If

         Return bExecuta

      Catch ex As Exception
         MessageBox.Show(ex.Message, "Erro Comissão", MessageBoxButtons.OK, MessageBoxIcon.Error)
         Return False
      End Try

   End Function

   ''' <summary>
   ''' fncFiltroSQLStatus turns a "|"-separated status list into a parenthesised OR group on the
   ''' column chosen by sTipo. For example, "A|B" for CLIENTE yields roughly
   ''' "((tb_cliente.status_cliente = A) Or (tb_cliente.status_cliente = B))". The group is preceded
   ''' by Where or And, and each value is quoted by QuotedStr. An unknown sTipo appends only a
   ''' space.
   ''' </summary>
   Function fncFiltroSQLStatus(ByVal sTipo As String, ByRef sSQL As StringBuilder,
                 ByVal sStatus As String, ByRef sMSGEx As String) As Boolean

      Dim bOK As Boolean = False
      Dim iOcc As Integer = -1
      Dim sItem As String = String.Empty
      Dim sCpoStat As String = String.Empty
      Dim sPrimeiro As String = "N"

      Try
         sSQL.Append(" ")

         If sStatus Is Nothing Then sStatus = String.Empty

         Select Case sTipo
            Case "CLIENTE"
               sCpoStat = "tb_cliente.status_cliente"

            Case "DEPENDENTE"
               sCpoStat = "tb_consumidor_sec.flag_bloqueio"
         End Select

         If sCpoStat <> String.Empty Then

            ' The For bound is evaluated once before iOcc is reused as the counter, so the count
            ' returned by Occurs fixes how many pieces RetString is asked for.
            iOcc = objStr.Occurs(sStatus, cstSepCampos)

            For iOcc = 1 To iOcc
               sItem = objStr.RetString(sStatus, cstSepCampos, iOcc).Trim
               If sItem <> String.Empty Then
                  ' The first non-empty item opens the group after Where or And. Later items are
                  ' joined with Or, because prcVerWhere now finds a WHERE. Empty items are
                  ' skipped.
                  If sPrimeiro = "N" Then
                     sPrimeiro = "S"
                     prcVerWhere(sSQL, "A")
                     sSQL.Append("(")
                  Else
                     prcVerWhere(sSQL, "O")
                  End If
                  sSQL.Append("(" & sCpoStat & " = " & objStr.QuotedStr(sItem, True) & ") ")
               End If
            Next

            ' The closing parenthesis is written only when an opening one was, so a list of blanks
            ' adds nothing.
            If sPrimeiro <> "N" Then
               sSQL.Append(") ")
            End If

         End If

         bOK = True

      Catch ex As Exception
         ' On error the builder may already hold part of the filter, and the message goes back
         ' through sMSGEx.
         bOK = False
         sMSGEx = ex.Message
      End Try

      Return bOK

   End Function

   ''' <summary>
   ''' fncFiltroSQLTpCli adds one ANDed equality test per non-empty, trimmed value, in the order
   ''' type, group, sector. For example, type "1" and sector "3" on a statement without WHERE give "
   ''' Where (tb_cliente.cod_tipo_cliente = 1) And (tb_cliente.cod_Setor = 3)", with the values
   ''' quoted by QuotedStr.
   ''' </summary>
   Function fncFiltroSQLTpCli(ByRef sSQL As System.Text.StringBuilder,
                              ByVal sTpCli As String, ByVal sGrupo As String,
                              ByVal sSetor As String, ByRef sMSGEx As String) As Boolean

      Dim bOK As Boolean = False

      Try
         sSQL.Append(" ")

         If sTpCli IsNot Nothing AndAlso sTpCli <> String.Empty Then

            prcVerWhere(sSQL, "A")
            sSQL.Append("(tb_cliente.cod_tipo_cliente = " & objStr.QuotedStr(sTpCli.Trim, True) & ") ")

         End If

         If sGrupo IsNot Nothing AndAlso sGrupo <> String.Empty Then

            prcVerWhere(sSQL, "A")
            sSQL.Append("(tb_cliente.cod_Grupo = " & objStr.QuotedStr(sGrupo.Trim, True) & ") ")

         End If

         If sSetor IsNot Nothing AndAlso sSetor <> String.Empty Then

            prcVerWhere(sSQL, "A")
            sSQL.Append("(tb_cliente.cod_Setor = " & objStr.QuotedStr(sSetor.Trim, True) & ") ")

         End If

         bOK = True

      Catch ex As Exception
         bOK = False
         sMSGEx = ex.Message
      End Try

      Return bOK

   End Function

   ''' <summary>
   ''' fncFiltroSQLTpDep works like the client filter, but tests group and sector on
   ''' tb_consumidor_princ, and a Nothing or empty value adds no condition.
   ''' </summary>
   Function fncFiltroSQLTpDep(ByRef sSQL As StringBuilder, ByVal sGrupo As String,
                              ByVal sSetor As String, ByRef sMSGEx As String) As Boolean

      Dim bOK As Boolean = False

      Try
         sSQL.Append(" ")

         If sGrupo IsNot Nothing AndAlso sGrupo <> String.Empty Then

            prcVerWhere(sSQL, "A")
            sSQL.Append("(tb_consumidor_princ.cod_Grupo = " & objStr.QuotedStr(sGrupo.Trim, True) & ") ")

         End If

         If sSetor IsNot Nothing AndAlso sSetor <> String.Empty Then

            prcVerWhere(sSQL, "A")
            sSQL.Append("(tb_consumidor_princ.cod_Setor = " & objStr.QuotedStr(sSetor.Trim, True) & ") ")

         End If

         bOK = True

      Catch ex As Exception
         bOK = False
         sMSGEx = ex.Message
      End Try

      Return bOK

   End Function

   ''' <summary>
   ''' fncStringSQL appends a base statement from ComandoTxt.Fnc_Sql chosen by sTipo. ATIVO and
   ''' INATIVO also add the dependents' blocking status and the owning client code. The other types
   ''' add only the base statement and leave filtering to the fncFiltroSQL builders.
   ''' </summary>
   Function fncStringSQL(ByVal sTipo As String, ByRef sSQL As System.Text.StringBuilder,
                 ByVal sPesquisa As String, ByVal sCodigo As String, ByRef sMSGEx As String) As Boolean

      Dim bOK As Boolean = False

      Try

         If sCodigo Is Nothing Then sCodigo = String.Empty

         Select Case sTipo

            Case "ATIVO"
               sSQL.Append(ComandoTxt.Fnc_Sql("A") & _
                           "WHERE ((TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO = 'A') Or " & _
                           "(TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO = 'B')) AND " & _
                           "(TB_CONSUMIDOR_PRINC.COD_CLIENTE = " & objStr.QuotedStr(sCodigo, True) & ") ")

               ' A value counts as a dependent code when Val is positive or the value starts with
               ' "0". For example, "12" and "0" search COD_DEPENDENTE, "12abc" also counts as a
               ' code, and "Ana" becomes a name prefix. Nothing or blank becomes LIKE "%", which
               ' matches every name.
               If sPesquisa IsNot Nothing AndAlso sPesquisa.Trim <> String.Empty AndAlso _
                  (Val(sPesquisa) > 0 OrElse sPesquisa(0) = "0") Then
                  sSQL.Append("AND (TB_CONSUMIDOR_SEC.COD_DEPENDENTE = " & objStr.QuotedStr(sPesquisa, True) & ") ")
               Else
                  sSQL.Append("AND (TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR Like " & objStr.QuotedStr(sPesquisa & "%", True) & ") ")
               End If

               sSQL.Append("ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR")


            Case "INATIVO"
               sSQL.Append(ComandoTxt.Fnc_Sql("A") & _
                           "WHERE (TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO = 'E') AND " & _
                           "(TB_CONSUMIDOR_PRINC.COD_CLIENTE = " & objStr.QuotedStr(sCodigo, True) & ") ")

               If sPesquisa IsNot Nothing AndAlso sPesquisa.Trim <> String.Empty AndAlso _
                  (Val(sPesquisa) > 0 OrElse sPesquisa(0) = "0") Then
                  sSQL.Append("AND (TB_CONSUMIDOR_SEC.COD_DEPENDENTE = " & objStr.QuotedStr(sPesquisa, True) & ") ")
               Else
                  sSQL.Append("AND (TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR Like " & objStr.QuotedStr(sPesquisa & "%", True) & ") ")
               End If

               sSQL.Append("ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR")

            Case "CLIENTE_DEPENDENTE"
               sSQL.Append(ComandoTxt.Fnc_Sql("B"))

            Case "DEPENDENTE"
               sSQL.Append(ComandoTxt.Fnc_Sql("C"))

            Case "CLIENTE"
               sSQL.Append(ComandoTxt.Fnc_Sql("D"))
         End Select

         ' The builder is appended to, not cleared, so success means the combined text is
         ' non-blank. An unknown sTipo on an empty builder returns False without setting sMSGEx.
         If sSQL.ToString.Trim <> String.Empty Then
            bOK = True
         End If

      Catch ex As Exception
         bOK = False
         sMSGEx = ex.Message
      End Try

      Return bOK

   End Function

   ''' <summary>
   ''' geracodigodep draws random codes until one is found that the Codigo_Dependente query does not
   ''' return for the client and that is not "0". Only then is the code written to codigo. It is
   ''' Shared and opens its own command on the shared connection.
   ''' </summary>
   Public Shared Sub geracodigodep(ByRef codigo As String, ByVal cliente As String)
      Dim bsucesso As Boolean = True
      Dim indrand As Integer = 0
      Dim codsort As New String("")
      Dim Sql As New String("")
      Dim dt As New DataTable
      Dim genericsql As New Conexao.ADOSeven.GenericSql
      Dim generic As New Conexao.GenericCommand

      Try

         While bsucesso = True
            ' The attempt counter sets how many digits are kept after the first two characters of
            ' the Rnd() text. For example, with "0.7055475" the first attempt keeps "7" and the
            ' third keeps "705". Once the counter reaches length minus 3, every remaining
            ' character is kept.
            indrand += 1
            codsort = Rnd()
            If codsort.Length >= 9 Then
               If indrand < codsort.Length - 3 Then
                  codsort = codsort.Substring(2, indrand)
               Else
                  codsort = codsort.Substring(2, codsort.Length - 2)
               End If
            Else
               If indrand < codsort.Length - 3 Then
                  codsort = codsort.Substring(2, indrand)
               Else
                  codsort = codsort.Substring(2, codsort.Length - 2)
               End If
            End If

            Sql = ComandoTxt.Codigo_Dependente()

            ' dt is set to Nothing, so the row check below depends on the read supplying a table.
            ' If it does not, the exception is shown and codigo keeps its previous value.
            dt = Nothing
            With generic
               .Connection = (Conexao.GenericCommand.GenericConnection)
               .CommandText = Sql
               With .Parameters
                  .Clear()
                  .AddWithValue("@CODCLIENTE", Trim(cliente))
                  .AddWithValue("@CODDEPENDENTE", CStr(codsort))
               End With
            End With

            genericsql.GenericReadSql(dt, generic, "Dependente")

            ' An existing code or "0" sends the loop round for another draw, each time allowing
            ' one more digit.
            If dt.Rows.Count > 0 Or Trim(codsort) = "0" Then
               bsucesso = True
            Else
               bsucesso = False
               codigo = codsort
            End If
         End While

      Catch ex As Exception
         MessageBox.Show(ex.Message, "Erro geracodigodep", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try
   End Sub

   ''' <summary>
   ''' LerLinha rebuilds the character array as text, finds the first ":linha " ignoring case and
   ''' parses the digits right after it. For example, "Form1.vb:linha 123" gives 123.
   ''' </summary>
   Public Function LerLinha(ByVal sConteudo() As Char) As Integer
      Dim stexto As New StringBuilder
      Dim slinha As New StringBuilder
      Dim ipos As Integer = 0
      Dim iret As Integer = 0

      Try
         For ind = 0 To sConteudo.Length - 1
            stexto.Append(sConteudo.GetValue(ind))
         Next

         ' IndexOf > 0 means a marker at position 0 is ignored and yields 0.
         If stexto.ToString.ToLower.IndexOf(":linha ") > 0 Then
            ipos = 0
            ipos = stexto.ToString.ToLower.IndexOf(":linha ")
            ipos += 7

            While True
               ' Digits are read until a non-digit or the end of the text. A marker followed by no
               ' digit leaves slinha empty, the Parse throws and 0 is returned, as it is for a
               ' marker at the very end.
               If ObjAux.TestNumero(stexto(ipos)) Then
                  slinha.Append(stexto(ipos))
                  If ipos + 1 >= stexto.ToString.Length Then Exit While
                  ipos += 1
               Else
                  Exit While
               End If
            End While

            iret = Int32.Parse(slinha.ToString)
         Else
            iret = 0
         End If
      Catch ex As Exception
         iret = 0
      End Try

      Return iret

   End Function

   '***********************************************************************************************************************************************
   ' *Realiza a limpeza de titulo 
   '* Data Original: 28/02/2005
   '************************************************************************************************************************************************
   Public Function LimpezaTitulosVendas(ByVal cod_cliente As String, ByVal Cod_Usuario As String, Optional ByVal sDtFinal As String = "", Optional ByVal cConvenio As Char = "O") As Boolean

      ' LimpezaTitulosVendas works in three passes. It reads the titles in range and picks those
      ' eligible for removal. It then deals with the sales tied to those titles through statements
      ' "B" and "C", or hands the titles to ApagaTitulo. Finally it reads sales in range with "D"
      ' and runs "E" on each eligible one. Any escaping error is rethrown wrapped.
      Dim Sql As New String("")
      Dim ObjCmd1 As New Conexao.GenericCommand
      Dim DtTituloFinanceiro As New DataTable
      Dim DtVendaTituloBackup As New DataTable
      Dim dtVenda As New DataTable
      Dim DstVendaTituloBackup As New DataSet
      Dim Dta As New Auxiliares.Data
      Dim dSpar As Integer = 0
      Dim GenericSql As New Conexao.ADOSeven.GenericSql
      Dim ofncCon As New SFuncoes
      Dim Commit As Boolean
      Dim bExecutaLimpeza As Boolean
      Dim Quitacao As Boolean

      Try
         Quitacao = False

         Dim bLimite As Boolean = False

         'pega os dias setados para backup
         dSpar = CInt(drEmpresa("NRO_DIAS_BACKUP"))

         ' An 8-character date gets " 23:59:59" so the whole final day is included. Any other
         ' value, empty included, is replaced by DTA_FATURAMENTO minus NRO_DIAS_BACKUP days
         ' formatted by Dta.DToS, so with 30 backup days the cutoff is 30 days before billing.
         If sDtFinal.Length = 8 Then
            sDtFinal &= " 23:59:59"
         Else
            sDtFinal = Dta.DToS(CType(drEmpresa("DTA_FATURAMENTO"), Date).AddDays(dSpar * -1))
         End If

         Application.DoEvents()

         'executa a limpeza de títulos que estão com data vencida de pagamento e logo, entende-se como cancelados e sem baixa!
         ObjCmd1.Connection = Conexao.GenericCommand.GenericConnection
         ' Every branch below ends its appended text with ")", so the base statement "A" must
         ' leave one parenthesis open for these conditions.
         ObjCmd1.CommandText = ComandoTxt.Limpeza_Titulo_Venda("A")
         ObjCmd1.Parameters.Clear()

         'Limpeza por cliente e período
         If sDtFinal <> "" AndAlso cod_cliente.ToString <> "" Then
            ' The cutoff date is compared as text, and titles with a null DTA_TITULO_FINANCEIRO
            ' are included.
            ObjCmd1.CommandText &= " and  (DTA_TITULO_FINANCEIRO is null or  DTA_TITULO_FINANCEIRO < '" & Replace(sDtFinal, "'", "''") & "') and  TB_TITULO_FINANCEIRO.COD_RELACIONADO = @codcli )  "

            'limpeza somente por cliente
         ElseIf sDtFinal = "" AndAlso cod_cliente <> "" Then
            ObjCmd1.CommandText &= " and  TB_TITULO_FINANCEIRO.COD_RELACIONADO = @codcli ) "

            'limpeza por período
         ElseIf sDtFinal <> "" AndAlso cod_cliente = "" Then
            ObjCmd1.CommandText &= " and  (DTA_TITULO_FINANCEIRO is null or  DTA_TITULO_FINANCEIRO < '" & Replace(sDtFinal, "'", "''") & "')) "
         Else

            ObjCmd1.CommandText &= " ) "

         End If

         ObjCmd1.CommandText &= " ORDER BY STS_TITULO_FINANCEIRO "

         ' All four parameters are bound whatever branch was taken. Which of them the statement
         ' uses depends on its text.
         ObjCmd1.Parameters.AddWithValue("@codcli", cod_cliente)
         ObjCmd1.Parameters.AddWithValue("@cod", cod_cliente)
         ObjCmd1.Parameters.AddWithValue("@status", "Q")
         ObjCmd1.Parameters.AddWithValue("@status2", "T")

         If GenericSql.GenericReadSql(DtTituloFinanceiro, ObjCmd1, "TITULO", Nothing, False) Then
            ' Clone copies only the schema. This table collects the titles chosen in the loop, for
            ' later use with ApagaTitulo.
            Dim dtTituloApagar As DataTable = DtTituloFinanceiro.Clone()

            For i = 0 To DtTituloFinanceiro.Rows.Count - 1

               ' Titles with FLG_CONTROLE "S" are always skipped. Status "Q" is always eligible,
               ' and status "T" only when VerificaTituloQuitado returns True.
               If DtTituloFinanceiro.Rows(i)("FLG_CONTROLE").ToString <> "S" Then

                  If DtTituloFinanceiro.Rows(i)("STS_TITULO_FINANCEIRO") = "T" Then
                     bExecutaLimpeza = VerificaTituloQuitado(CStr(DtTituloFinanceiro.Rows(i)("NRO_TITULO_FINANCEIRO")), CStr(DtTituloFinanceiro.Rows(i)("COD_RELACIONADO")))
                  ElseIf DtTituloFinanceiro.Rows(i)("STS_TITULO_FINANCEIRO") = "Q" Then
                     bExecutaLimpeza = True
                  End If


                  If bExecutaLimpeza Then

                     Application.DoEvents()
                     dtTituloApagar.ImportRow(DtTituloFinanceiro.Rows(i))

                     ' The same command is reused for the "B" lookup of sales tied to this title.
                     ' Each title reads into the same DataSet.
                     Sql = ComandoTxt.Limpeza_Titulo_Venda("B")
                     ObjCmd1.CommandText = Sql
                     ObjCmd1.Parameters.Clear()
                     With ObjCmd1.Parameters
                        .AddWithValue("@titulo", DtTituloFinanceiro.Rows(i)("NRO_TITULO_FINANCEIRO"))
                        .AddWithValue("@CODCLI", DtTituloFinanceiro.Rows(i)("COD_RELACIONADO"))
                        .AddWithValue("@dta", DtTituloFinanceiro.Rows(i)("dta_pagamento"))
                        .AddWithValue("@dtageracao", DtTituloFinanceiro.Rows(i)("DTA_TITULO_FINANCEIRO"))
                     End With

                     'Verifica se não existem vendas com este Titulo para apagar a DadoVenda
                     If Not GenericSql.GenericReadSql(DstVendaTituloBackup, ObjCmd1, "VENDA", Nothing, False) Then

                        Dim tbVendaTituloBackup As New DataTable
                        bLimite = False
                        ' Without a cutoff date, a title is removed only when its age in days up
                        ' to DTA_FATURAMENTO exceeds DIAS_BACKUP plus NRO_DIAS_BACKUP. For
                        ' example, with DIAS_BACKUP 10 and 30 backup days, an age of 45 is over 40
                        ' and qualifies. With a cutoff date it always qualifies.
                        If sDtFinal = "" AndAlso DateDiff(DateInterval.Day, CDate(DtTituloFinanceiro.Rows(i)("DTA_TITULO_FINANCEIRO")), CDate(drEmpresa("DTA_FATURAMENTO"))) > Val(DtTituloFinanceiro.Rows(i)("DIAS_BACKUP")) + dSpar Then
                           bLimite = True
                        ElseIf sDtFinal <> "" Then
                           bLimite = True
                        End If

                        If bLimite Then
                           ' A one-row copy with the same column names gives ApagaTitulo a table
                           ' it can read by name. ApagaTitulo then overwrites ObjCmd1, which the
                           ' next iteration rebuilds.
                           For ind = 0 To DtTituloFinanceiro.Columns.Count - 1
                              tbVendaTituloBackup.Columns.Add(DtTituloFinanceiro.Columns(ind).ColumnName)
                           Next
                           tbVendaTituloBackup.Rows.Add(DtTituloFinanceiro.Rows(i).ItemArray)
                           ApagaTitulo(tbVendaTituloBackup, ObjCmd1, GenericSql)
                        End If

                     End If
                  End If

               End If

            Next
            bLimite = False

            ' Second pass over the sales read above; a table with no rows sends the titles found
            ' eligible above to ApagaTitulo instead.
            If DstVendaTituloBackup.Tables.Count > 0 Then
               ' Each sale in a non-empty table runs statement "C" when old enough, using the same
               ' age rule as the titles but measured from DTA_HRA_VENDA. A failure on one sale is
               ' shown and the loop continues.
               For indSecVenda2 = 0 To DstVendaTituloBackup.Tables.Count - 1
                  If DstVendaTituloBackup.Tables(indSecVenda2).Rows.Count > 0 Then
                     'Backup dos Dados da Venda
                     For x As Integer = 0 To DstVendaTituloBackup.Tables(indSecVenda2).Rows.Count - 1
                        With ObjCmd1
                           Try
                              If sDtFinal <> "" Then
                                 bLimite = True
                              Else
                                 If DateDiff(DateInterval.Day, CDate(DstVendaTituloBackup.Tables(indSecVenda2).Rows(x)("DTA_HRA_VENDA")), CDate(drEmpresa("DTA_FATURAMENTO"))) > Val(DstVendaTituloBackup.Tables(indSecVenda2).Rows(x)("DIAS_BACKUP")) + dSpar Then
                                    bLimite = True
                                 Else
                                    bLimite = False
                                 End If
                              End If

                              If bLimite Then
                                 Sql = ComandoTxt.Limpeza_Titulo_Venda("C")
                                 ObjCmd1.CommandText = Sql
                                 ObjCmd1.Parameters.Clear()
                                 If Not (Sql Is String.Empty) Then
                                    With ObjCmd1.Parameters
                                       .AddWithValue("@titulo", DstVendaTituloBackup.Tables(indSecVenda2).Rows(x)("NRO_TITULO"))
                                       .AddWithValue("@CODCLI", DstVendaTituloBackup.Tables(indSecVenda2).Rows(x)("COD_CLIENTE"))
                                       .AddWithValue("@nrovenda", DstVendaTituloBackup.Tables(indSecVenda2).Rows(x)("NRO_VENDA"))
                                       ' The sale and title-generation dates go through Dta.DToST
                                       ' before binding, unlike the raw values bound for the title
                                       ' lookup.
                                       .AddWithValue("@dtavenda", Dta.DToST(DstVendaTituloBackup.Tables(indSecVenda2).Rows(x)("DTA_HRA_VENDA")))
                                       .AddWithValue("@dtageracao", Dta.DToST(DstVendaTituloBackup.Tables(indSecVenda2).Rows(x)("DTA_GERACAO_TITULO")))
                                       .AddWithValue("@CODLOJA", DstVendaTituloBackup.Tables(indSecVenda2).Rows(x)("COD_LOJA"))
                                    End With
                                    GenericSql.GenericExecSqlNonQuery(ObjCmd1, False, False, False)
                                 End If
                              End If
                           Catch ex As Exception
                              MessageBox.Show(ex.Message, "Erro LimpezaTitulosVendas", MessageBoxButtons.OK, MessageBoxIcon.Error)
                           End Try
                        End With
                     Next
                  Else
                     ' For each table with no rows, the whole list collected in the first pass is
                     ' handed to ApagaTitulo.
                     ApagaTitulo(dtTituloApagar, ObjCmd1, GenericSql)
                  End If
               Next
            ElseIf DtTituloFinanceiro.Rows.Count > 0 Then
               ' With no tables at all but titles read, the collected list is handed to
               ' ApagaTitulo. An empty list makes it loop zero times.
               ApagaTitulo(dtTituloApagar, ObjCmd1, GenericSql)
            End If
         End If

         ' The final pass reads sales with statement "D". Unlike the title statement, no closing
         ' parenthesis is appended here.
         ObjCmd1.CommandText = ComandoTxt.Limpeza_Titulo_Venda("D")
         ObjCmd1.Parameters.Clear()

         'Limpeza por cliente e período
         If sDtFinal = "" Then
            ' If the cutoff is still empty, it is rebuilt from the billing date minus the backup
            ' days, and " 23:59:59" is added.
            sDtFinal = Dta.DToS(drEmpresa("DTA_FATURAMENTO").AddDays(dSpar * -1))
            sDtFinal &= " 23:59:59"
         End If

         If sDtFinal <> "" AndAlso cod_cliente.ToString <> "" Then
            ObjCmd1.CommandText &= " and TB_DADOS_VENDAS.DTA_HRA_VENDA < '" & Replace(sDtFinal, "'", "''") & "' and TB_DADOS_VENDAS.cod_cliente = @codcli "
            ObjCmd1.Parameters.AddWithValue("@codcli", cod_cliente)

            'limpeza somente por cliente
         ElseIf sDtFinal = "" AndAlso cod_cliente <> "" Then
            ObjCmd1.CommandText &= " and TB_DADOS_VENDAS.cod_cliente = @codcli "
            ObjCmd1.Parameters.AddWithValue("@codcli", cod_cliente)

            'limpeza somente por periodo
         ElseIf sDtFinal <> "" AndAlso cod_cliente = "" Then
            ObjCmd1.CommandText &= " and TB_DADOS_VENDAS.DTA_HRA_VENDA < '" & Replace(sDtFinal, "'", "''") & "' "
            ' @codcli is bound even in the period-only branch, where cod_client is empty.
            ObjCmd1.Parameters.AddWithValue("@codcli", cod_cliente)
         End If

         ObjCmd1.Parameters.AddWithValue("@status", "Q")
         ObjCmd1.Parameters.AddWithValue("@statusc", "C")

         DtTituloFinanceiro = New DataTable
         bLimite = False

         If GenericSql.GenericReadSql(DtTituloFinanceiro, ObjCmd1, "Venda", Nothing, False) Then
            'Deleta Titulos
            For i As Integer = 0 To DtTituloFinanceiro.Rows.Count - 1
               Sql = String.Empty

               If sDtFinal <> "" Then
                  bLimite = True
               Else
                  ' This is the same age rule as the titles: days from DTA_HRA_VENDA to
                  ' DTA_FATURAMENTO must exceed DIAS_BACKUP plus NRO_DIAS_BACKUP unless a cutoff
                  ' date was given.
                  If DateDiff(DateInterval.Day, CDate(DtTituloFinanceiro.Rows(i)("DTA_HRA_VENDA")), CDate(drEmpresa("DTA_FATURAMENTO"))) > Val(DtTituloFinanceiro.Rows(i)("DIAS_BACKUP")) + dSpar Then
                     bLimite = True
                  Else
                     bLimite = False
                  End If
               End If

               ' Sales flagged FLG_CONTROLE "S" are kept even when old enough.
               If bLimite AndAlso DtTituloFinanceiro.Rows(i)("FLG_CONTROLE").ToString = "S" Then
                  bLimite = False
               End If

               If bLimite Then
                  Sql = ComandoTxt.Limpeza_Titulo_Venda("E")
                  If Not (Sql Is String.Empty) Then
                     'apaga Titulo
                     ObjCmd1.CommandText = Sql
                     ObjCmd1.Parameters.Clear()
                     With ObjCmd1.Parameters
                        .AddWithValue("@CODCLI", DtTituloFinanceiro.Rows(i)("COD_CLIENTE"))
                        .AddWithValue("@nrovenda", DtTituloFinanceiro.Rows(i)("NRO_VENDA"))
                        .AddWithValue("@dtavenda", Dta.DToST(DtTituloFinanceiro.Rows(i)("DTA_HRA_VENDA")))
                        .AddWithValue("@CODLOJA", DtTituloFinanceiro.Rows(i)("COD_LOJA"))
                        Try
                           ' A failure on one sale is shown and the loop continues with the next.
                           GenericSql.GenericExecSqlNonQuery(ObjCmd1, True, False, False)
                        Catch ex As Exception
                           MessageBox.Show(ex.Message, "Erro Limpeza_Titulo_Venda", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                     End With

                  End If
               End If

            Next

         End If

         ' True only means that no error escaped. It does not mean that anything was removed.
         Return True

      Catch ex As Exception
         Throw (New Exception("Erro LimpezaTitulosVendas" & vbCrLf & ex.Message))
      End Try

   End Function

   Public Function LimpezaCliente(ByVal cod_cliente As String, ByVal cod_usuario As String, Optional ByVal bGeral As Boolean = False) As Boolean
      Dim cmd As New Conexao.GenericCommand
      Dim dtvenda As New DataTable
      Dim genericsql As New Conexao.ADOSeven.GenericSql
      Dim Commit As Boolean

      Application.DoEvents()

      Try
         dtvenda = New DataTable
         cmd.Connection = Conexao.GenericCommand.GenericConnection

         ' Two modes are handled. A single client uses statement "A" with @codcli, and the general
         ' mode uses "B" and needs an empty code. Both bind status "E".
         If Not bGeral AndAlso cod_cliente <> "" Then

            cmd.CommandText = ComandoTxt.Limpeza_Cliente("A")
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@status", "E") 'T
            cmd.Parameters.AddWithValue("@codcli", cod_cliente)

         ElseIf bGeral AndAlso cod_cliente = "" Then

            cmd.CommandText = ComandoTxt.Limpeza_Cliente("B")
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@status", "E") 'T
         End If

         If genericsql.GenericReadSql(dtvenda, cmd, "Dependente") Then
            If dtvenda.Rows.Count > 0 Then
               For x As Integer = 0 To dtvenda.Rows.Count - 1
                  Try

                     ' A row is processed only when both nro_venda and nro_titulo are null. The
                     ' first row with either value set ends the method with False, leaving the
                     ' later rows unprocessed.
                     If dtvenda.Rows(x)("nro_venda") Is DBNull.Value AndAlso _
                     dtvenda.Rows(x)("nro_titulo") Is DBNull.Value Then
                        cmd.CommandText = ComandoTxt.Limpeza_Cliente("C")
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@codcliente", dtvenda.Rows(x)("cod_cliente"))

                        ' A failed exec is reported to the user and the loop moves to the next
                        ' client.
                        If Not genericsql.GenericExecSqlNonQuery(cmd, False) Then
                           MessageBox.Show("Não Foi Possível Excluir Cliente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        End If
                     Else
                        Return False
                     End If
                  Catch ex As Exception
                     'Se nao apagou por ter vendas ou títulos, contonua pegando os outros Clientes para deletar!
                  End Try

               Next

            End If
         End If

         Return True

      Catch ex As Exception
         Throw (New Exception("Erro LimpezaCliente" & vbCrLf & ex.Message))
      End Try

   End Function

   Public Function LimpezaDependente(ByVal cod_cliente As String, ByVal cod_usuario As String, Optional ByVal cod_consumidor As String = "", Optional ByVal bGeral As Boolean = False) As Boolean
      Dim cmd As New Conexao.GenericCommand
      Dim dtvenda As New DataTable
      Dim genericsql As New Conexao.ADOSeven.GenericSql
      Dim commit As Boolean

      Application.DoEvents()
      Try

         ' Three modes are supported: "A" for all dependents, "B" for one consumer of a client and
         ' "C" for all dependents of a client. Any other combination of flags and codes returns
         ' False before any query runs.
         If bGeral AndAlso cod_consumidor = "" AndAlso cod_cliente = "" Then
            cmd.CommandText = ComandoTxt.Limpeza_Dependente("A")
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@status", "E") 'T
         ElseIf Not bGeral AndAlso cod_consumidor <> "" AndAlso cod_cliente <> "" Then
            cmd.CommandText = ComandoTxt.Limpeza_Dependente("B")
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@status", "E") 'T
            cmd.Parameters.AddWithValue("@consumidor", cod_consumidor)
            cmd.Parameters.AddWithValue("@codcli", cod_cliente)
         ElseIf Not bGeral AndAlso cod_consumidor = "" AndAlso cod_cliente <> "" Then
            cmd.CommandText = ComandoTxt.Limpeza_Dependente("C")
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@status", "E") 'T
            cmd.Parameters.AddWithValue("@codcli", cod_cliente)
         Else
            Return False
         End If

         dtvenda = New DataTable
         cmd.Connection = Conexao.GenericCommand.GenericConnection

         If genericsql.GenericReadSql(dtvenda, cmd, "Dependente") Then
            If dtvenda.Rows.Count > 0 Then
               For x As Integer = 0 To dtvenda.Rows.Count - 1
                  ' Rows with a sale are skipped and the loop continues, unlike LimpezaCliente,
                  ' which stops at the first row it cannot process.
                  If dtvenda.Rows(x)("nro_venda") Is DBNull.Value Then

                     cmd.CommandText = ComandoTxt.Limpeza_Dependente("D")
                     cmd.Parameters.Clear()
                     cmd.Parameters.AddWithValue("@cliente", dtvenda.Rows(x)("cod_cliente"))
                     cmd.Parameters.AddWithValue("@consumidor", dtvenda.Rows(x)("cod_consumidor"))

                     If genericsql.GenericExecSqlNonQuery(cmd, True) Then
                        ' The second statement "E" runs only when "D" succeeded and the consumer
                        ' is its own related consumer, with the codes compared as strings.
                        If dtvenda.Rows(x)("cod_consumidor").ToString = dtvenda.Rows(x)("cod_consumidor_relac").ToString Then
                           cmd.CommandText = ComandoTxt.Limpeza_Dependente("E")
                           cmd.Parameters.Clear()
                           cmd.Parameters.AddWithValue("@cliente", dtvenda.Rows(x)("cod_cliente"))
                           cmd.Parameters.AddWithValue("@consumidor", dtvenda.Rows(x)("cod_consumidor"))
                           genericsql.GenericExecSqlNonQuery(cmd, True)
                        End If
                     End If
                  End If
               Next
            End If
         End If

         Return True

      Catch ex As Exception
         Throw (New Exception("LimpezaDependente" & vbCrLf & ex.Message))
      End Try

   End Function

   ''' <summary>
   ''' prcDisplay updates a progress label during long work. A FontStyle of 0 (Regular) keeps the
   ''' current font, and Color.Empty keeps the current colour. The form is shown if hidden, and
   ''' DoEvents lets the change paint. Errors are ignored.
   ''' </summary>
   Public Sub prcDisplay(ByRef oForm As Form, ByRef oLabel As Label, ByVal sTexto As String, ByVal ttCOLOR As System.Drawing.Color, ByVal ttSTYLE As FontStyle)

      Try
         If Not oForm Is Nothing AndAlso Not oLabel Is Nothing Then
            oLabel.Text = sTexto
            If ttSTYLE <> 0 Then oLabel.Font = New System.Drawing.Font(oLabel.Font, ttSTYLE)
            If ttCOLOR <> Color.Empty Then oLabel.ForeColor = ttCOLOR
            If Not oForm.Visible Then oForm.Show()
            Application.DoEvents()
         End If

      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' prcVerWhere appends "Where " when the text contains no WHERE anywhere, ignoring case,
   ''' including inside a subquery or a name. Otherwise it appends "And " for "A" or "Or " for "O".
   ''' Any other sTipo adds only the leading space.
   ''' </summary>
   Public Sub prcVerWhere(ByRef sSQL As StringBuilder, ByVal sTipo As String)
      Try
         sSQL.Append(" ")

         If sSQL.ToString.ToUpper.IndexOf("WHERE") = -1 Then
            sSQL.Append("Where ")

         Else
            Select Case sTipo
               Case "A"
                  sSQL.Append("And ")

               Case "O"
                  sSQL.Append("Or ")
            End Select
         End If

      Catch ex As Exception
         Throw ex
      End Try
   End Sub

   ''' <summary>
   ''' The balance is vlr_limite_credito minus total from the first row. For example, 1000 minus 250
   ''' gives 750. No rows, a failed read or any error all give 0. The caller's command is reused, so
   ''' its text and parameters are replaced.
   ''' </summary>
   Public Function RetornaSaldo(ByVal ScodCliente As String, ByVal oConection As Conexao.GenericCommand) As Decimal
      Dim dt As New DataTable
      Dim genericsql As New Conexao.ADOSeven.GenericSql
      Dim saldo As Decimal = Decimal.Zero

      Try

         saldo = 0
         oConection.CommandText = ComandoTxt.Retorna_Saldo("A")
         oConection.Parameters.Clear()
         oConection.Parameters.AddWithValue("@codcli", ScodCliente)
         If genericsql.GenericReadSql(dt, oConection, "saldo") Then
            If dt.Rows.Count > 0 Then
               saldo = Val(dt.Rows(0)("vlr_limite_credito").ToString) - Val(dt.Rows(0)("total").ToString)
            End If
            Return saldo
         Else
            Return Decimal.Zero
         End If

      Catch ex As Exception
         Return Decimal.Zero
      End Try
   End Function

   ''' <summary>
   ''' This overload works like the client version, but reads statement "B" for one dependent and
   ''' subtracts total from vlr_limite.
   ''' </summary>
   Public Function RetornaSaldo(ByVal ScodCliente As String, ByVal sCodDep As String, ByVal oConection As Conexao.GenericCommand) As Decimal
      Dim dt As New DataTable
      Dim genericsql As New Conexao.ADOSeven.GenericSql
      Dim saldo As Decimal = Decimal.Zero

      Try

         saldo = 0
         oConection.CommandText = ComandoTxt.Retorna_Saldo("B")
         oConection.Parameters.Clear()
         With oConection.Parameters
            .AddWithValue("@codcli", ScodCliente)
            .AddWithValue("@coddep", sCodDep)
         End With
         If genericsql.GenericReadSql(dt, oConection, "saldo") Then
            If dt.Rows.Count > 0 Then
               saldo = Val(dt.Rows(0)("vlr_limite").ToString) - Val(dt.Rows(0)("total").ToString)
            End If
            Return saldo
         Else
            Return Decimal.Zero
         End If

      Catch ex As Exception
         Return Decimal.Zero
      End Try
   End Function

   ''' <summary>
   ''' PegaVendaTitulo collects the titles linked to sNroTitulo, then reads the sales for that whole
   ''' set into dtVendas. It returns the final read's result, or False on any error.
   ''' </summary>
   Public Shared Function PegaVendaTitulo(ByVal sNroTitulo As String, ByVal sCodcli As String, ByRef dtVendas As DataTable, Optional ByVal bSomenteVendas As Boolean = False) As Boolean

      Dim genericsql As New Conexao.ADOSeven.GenericSql
      Dim dt As New DataTable
      Dim generic As New Conexao.GenericCommand
      Dim i As Integer = 0

      Try

         generic.Connection = (Conexao.GenericCommand.GenericConnection)

         generic.CommandText = ComandoTxt.Venda_Titulo("A")

         With generic.Parameters
            .AddWithValue("@codcli", sCodcli)
            .AddWithValue("@titulo", sNroTitulo)
         End With

         genericsql.GenericReadSql(dt, generic, "Titulo")

         ' Each pass re-runs statement "A" for the title in row i and reads into the same dt. The
         ' loop ends when a read reports failure or an error occurs, for example when i passes the
         ' last row.
         If dt.Rows.Count > 0 Then
            While True
               Try
                  generic.CommandText = ComandoTxt.Venda_Titulo("A")
                  generic.Parameters.Clear()
                  With generic.Parameters
                     .AddWithValue("@codcli", sCodcli)
                     .AddWithValue("@titulo", dt.Rows(i)("nro_titulo"))
                  End With
                  If Not genericsql.GenericReadSql(dt, generic, "Titulo") Then Exit While
                  i += 1
               Catch ex As Exception
                  Exit While
               End Try
            End While
         End If

         If Not bSomenteVendas Then
            generic.CommandText = ComandoTxt.Venda_Titulo("B")
         Else
            generic.CommandText = ComandoTxt.Venda_Titulo("C")
         End If

         ' The title list is written inline after the base statement "B" or "C", which must end
         ' where a comma-separated list can begin. For title 10 with linked 11 and 12, the text
         ' gets "'10', '11', '12', '10')".
         If dt.Rows.Count > 0 Then
            generic.CommandText &= "'" & Replace(sNroTitulo, "'", "''") & "', "
            For i = 0 To dt.Rows.Count - 1
               generic.CommandText &= "'" & Replace(dt.Rows(i)("nro_titulo").ToString, "'", "''") & "', "
            Next
         End If

         generic.CommandText &= "'" & Replace(sNroTitulo, "'", "''") & "')"

         ' Only the full form adds the cod_meio_pagto filter and the grouping by Cod_loja.
         If Not bSomenteVendas Then generic.CommandText &= " and  tb_formas_pagto.cod_meio_pagto = 4  Group by tb_titulo_venda.Cod_loja "

         ' The parameters are cleared because the final statement carries its values inline.
         generic.Parameters.Clear()
         If genericsql.GenericReadSql(dtVendas, generic, "Venda") Then
            Return True
         Else
            Return False
         End If

      Catch ex As Exception
         Return False
      End Try

   End Function


#End Region


End Class
