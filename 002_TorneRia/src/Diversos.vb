' Shared helpers for a client-and-dependent register. They fill combo boxes from lookup tables,
' convert between lookup codes and descriptions, compute a client's or dependent's debit and
' remaining credit, insert a client row, and run the interactive client and dependent searches.
' Each database method builds its SQL through a ComandoTxt builder, wraps it in a
' Conexao.GenericCommand and reads it through a Conexao.ADOSeven.GenericSql, on either the shared
' GenericConnection or the connection the caller passes in. The search methods chain several
' queries in a fixed order; when more than one row comes back they pass the table to
' browseForm.browseTable and treat a negative index as no choice. Most failures are rethrown as a
' new Exception whose message is the method name plus the inner message, while GetCodConsumidor,
' PesquisarCPF and the code-generation step of InsertCli report or swallow the error and return
' False.
Option Explicit On

Imports Auxiliares
Imports System.Data.SqlClient
Imports System.Windows.Forms
''' <summary>
''' Every member except DiasPrazo is Shared, so DiasPrazo alone needs an instance of Diversos. The
''' path fields are exposed through the read-only properties at the end, and winDir is the only
''' member that fills its own field.
''' </summary>
Public Class Diversos
#Region " Variaveis Locais "

    ''' <summary>
    ''' Backing fields for the read-only path properties. Within this class only winDir assigns any
    ''' of them, filling winDirString and SysDirString on first use.
    ''' </summary>
    Private Shared secaoString As String
    Private Shared secaoDadosString As String
    Private Shared pathEnvString As String
    Private Shared pathResString As String
    Private Shared fileRespString As String
    Private Shared fileComuString As String
    Private Shared FileWRKString As String
    Private Shared iniClienString As String
    Private Shared envFileString As String
    Private Shared SysDirString As String
    ''' <summary>
    ''' winDir compares this with String.Empty to decide whether the directory lookup is still
    ''' pending; once it holds a non-empty value, later reads return it unchanged.
    ''' </summary>
    Private Shared winDirString As String = String.Empty
    Private Shared oFuncao As New SFuncoes
#End Region
#Region " Criptografia "
    ''' <summary>
    ''' Subtracts 23 from the UTF-16 code of each character, undoing Encrypt; for example "X" (code
    ''' 88) becomes "A" (code 65). The result is built by concatenation with one output character
    ''' per input character, so its length equals the input length. data must not be Nothing,
    ''' because its Length is read first.
    ''' </summary>
    Public Shared Function Decrypt(ByVal data As String) As String
        Dim Pos As Integer = 0
        Dim arrCharac() As Char = Nothing
        Dim Result As String = ""
        Array.Resize(arrCharac, data.Length)
        arrCharac = data.ToCharArray()
        For Pos = 0 To arrCharac.Length - 1
            Result &= ChrW(AscW(arrCharac(Pos)) - 23)
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Adds 23 to each character code, the inverse of Decrypt, so Decrypt(Encrypt(s)) gives back s;
    ''' "A" (65) becomes "X" (88). Input characters must stay at or below code 65512, because ChrW
    ''' rejects codes above 65535, and data must not be Nothing.
    ''' </summary>
    Public Shared Function Encrypt(ByVal data As String) As String
        Dim Pos As Integer = 0
        Dim arrCharac() As Char = Nothing
        Dim Result As String = ""
        Array.Resize(arrCharac, data.Length)
        arrCharac = data.ToCharArray()
        For Pos = 0 To arrCharac.Length - 1
            Result &= ChrW(AscW(arrCharac(Pos)) + 23)
        Next
        Return Result
    End Function
#End Region
#Region " Busca Combo/Codigo/Nome "

    ''' <summary>
    ''' Replaces the combo's items with the trimmed description column of one lookup table, chosen
    ''' by tipoString. Each case sets three things together: the table name given to GenericReadSql,
    ''' the column whose text is shown, and the ComandoTxt query built with an empty first argument.
    ''' Only descriptions are added, not codes. GetCodTab accepts every tipo listed here and returns
    ''' a code column from its matching query.
    ''' </summary>
    Public Shared Sub FillCombo(ByRef objComboBox As ComboBox,
                                ByVal tipoString As String)
        Dim ConexTmp As New Conexao.ADOSeven.GenericSql
        Dim CmdGen As New Conexao.GenericCommand
        Dim dataGen As New DataTable
        Dim CampoDesc As New String("")
        Dim Campo As New String("")
        Dim Pos As Integer = 0
        Try
            ' Items are cleared before the query, so a failed or empty read leaves the combo empty
            ' instead of keeping an earlier list.
            If objComboBox.Items.Count > 0 Then
                objComboBox.Items.Clear()
            End If
            CmdGen.Connection = Conexao.GenericCommand.GenericConnection
            ' UCase makes the match case-insensitive, so "uf" and "UF" both select the UF list.
            ' The read below uses Campo, CampoDesc and CommandText, so each case sets all three.
            Select Case UCase(tipoString)
                Case "UF"
                    Campo = "UF"
                    CampoDesc = "DSC_UF"
                    CmdGen.CommandText = ComandoTxt.UF("")
                Case "CONTATO"
                    Campo = "TPCONT"
                    CampoDesc = "DSC_TIPO_CONTATO"
                    CmdGen.CommandText = ComandoTxt.Tipo_Contato("")
                Case "DOCUMENTO"
                    Campo = "TPDOC"
                    CampoDesc = "DSC_TIPO_DOCUMENTO"
                    CmdGen.CommandText = ComandoTxt.Tipo_Documento("")
                Case "SETOR"
                    Campo = "SETOR"
                    CampoDesc = "DSC_SETOR"
                    CmdGen.CommandText = ComandoTxt.Setor("")
                Case "GRUPO"
                    Campo = "GRUPO"
                    CampoDesc = "DSC_GRUPO"
                    CmdGen.CommandText = ComandoTxt.Grupo("")
                Case "ENDERECO"
                    Campo = "TPEND"
                    CampoDesc = "DSC_TIPO_ENDERECO"
                    CmdGen.CommandText = ComandoTxt.Tipo_Endereco("")
                Case "CLIENTE"
                    Campo = "TPCLI"
                    CampoDesc = "DSC_TIPO_CLIENTE"
                    CmdGen.CommandText = ComandoTxt.Tipo_Cliente("")
                Case "PBM"
                    Campo = "PBM"
                    CampoDesc = "DSC_PBM"
                    ' PBM is the only list whose builder takes three arguments. The quoted 'A' is
                    ' passed as literal SQL text. The two empty strings here contrast with
                    ' GetCodTab and GetNomeTab, which pass the search text and a mode letter in
                    ' those positions.
                    CmdGen.CommandText = ComandoTxt.PBM("'A'", "", "")
                Case "SOBRE"
                    Campo = "TPSOBRE"
                    CampoDesc = "DSC_TIPO_DESCONTO"
                    CmdGen.CommandText = ComandoTxt.Tipo_Desconto("")
                Case "OBSERVACAO"
                    Campo = "OBS"
                    CampoDesc = "DESC_TIPO_OBS"
                    CmdGen.CommandText = ComandoTxt.Tipo_Obs("")
            End Select

            ' Rows are added in the order the query returns them. When the read reports failure or
            ' brings no rows, nothing is added.
            If ConexTmp.GenericReadSql(dataGen, CmdGen, Campo) Then
                If dataGen.Rows.Count > 0 Then
                    For Pos = 0 To dataGen.Rows.Count - 1
                        objComboBox.Items.Add(dataGen.Rows(Pos).Item(CampoDesc).ToString.Trim)
                    Next
                End If
            End If
        Catch ex As Exception
            ' Any failure, including a missing CampoDesc column, is rethrown with the method name
            ' prefixed; only the inner message text is carried into the new exception.
            Throw New Exception("Erro FillCombo - " & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns sDefault only when sConteudo is DBNull.Value; Nothing and every other value pass
    ''' through unchanged. For example, a DEBITO column holding DBNull with default 0 yields 0,
    ''' while 12.5 yields 12.5. IIf evaluates both branches before choosing, which is harmless here
    ''' because both are plain values. The result is Object, so callers receive the column's own
    ''' boxed value and not a converted one.
    ''' </summary>
    Public Shared Function GetValueDBNull(ByVal sConteudo As Object, _
                                        Optional ByVal sDefault As Object = "") As Object
        Try
            GetValueDBNull = IIf(Not sConteudo Is DBNull.Value, sConteudo, sDefault)
        Catch exGVDBN As Exception
            GetValueDBNull = sDefault
        End Try
    End Function

    Public Shared Sub FillRow(ByRef objDataRow As DataRow, ByVal TipoString As String, Optional ByVal codigoClienteString As String = "")

        Dim ConexTmp As New Conexao.ADOSeven.GenericSql
        Dim CmdGen As New Conexao.GenericCommand
        Dim CampoDesc As String
        Dim dataGen As New DataTable

        Try
            CampoDesc = ""
            objDataRow = Nothing
            CmdGen.Connection = Conexao.GenericCommand.GenericConnection
            Select Case UCase(TipoString)
                Case "PROMOCAO"
                    CampoDesc = "PRM"
                    CmdGen.CommandText = ComandoTxt.Promocao("")
                Case "DESCONTO"
                    CampoDesc = "DSC"
                    CmdGen.CommandText = ComandoTxt.Desconto()
                Case "CONTATO"
                    CampoDesc = "CTT"
                    CmdGen.CommandText = ComandoTxt.Contato()
                Case Else
            End Select

            ' The parameter is added whichever tipo was chosen; with the default argument it binds
            ' an empty string.
            CmdGen.Parameters.AddWithValue("@codCliente", codigoClienteString)

            If ConexTmp.GenericReadSql(dataGen, CmdGen, CampoDesc) Then
                ' Only row 0 is kept; any further rows returned by the query are ignored.
                objDataRow = dataGen.Rows(0)
            End If

        Catch ex As Exception
            Throw New Exception("Erro FillRow - " & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the consumer code for a client/dependent pair on the caller's connection cn and
    ''' writes it to CodConsumidor, returning True once the read succeeds. A single row is used
    ''' directly. With several rows, cProcura picks the row: "D" keeps a row whose
    ''' COD_CONSUMIDOR_RELAC equals COD_CONSUMIDOR, and "E" keeps a row where the two differ. Any
    ''' other cProcura leaves CodConsumidor as the caller passed it, yet the function still returns
    ''' True.
    ''' </summary>
    Public Shared Function GetCodConsumidor(ByVal codCliente As String, ByVal codDependente As String, _
                                            ByRef CodConsumidor As String, ByVal cProcura As Char, _
                                            ByVal cn As Object) As Boolean
        Dim sql As New String("")
        Dim cmd As New Conexao.GenericCommand
        Dim dataGen As New DataTable
        Dim conexaoLoc As New Conexao.ADOSeven.GenericSql
        Dim i As Integer

        Try
            GetCodConsumidor = False
            sql = ComandoTxt.Codigo_Dependente()
            cmd.CommandText = sql
            cmd.Connection = cn
            cmd.Parameters.AddWithValue("@codCliente", codCliente)
            cmd.Parameters.AddWithValue("@codDependente", codDependente)

            ' The table is requested under the name "CONSUMIDOR". When only one row comes back,
            ' the branch below takes row 0 without looking at cProcura.
            If conexaoLoc.GenericReadSql(dataGen, cmd, "CONSUMIDOR") Then
                If dataGen.Rows.Count > 1 Then
                    ' The loops never exit early, so the last matching row wins. For example, with
                    ' rows (RELAC 10, CONS 10), (10, 11) and (10, 12), "D" yields 10 and "E"
                    ' yields 12.
                    Select Case cProcura
                        Case "D"c
                            For i = 0 To dataGen.Rows.Count - 1
                                If dataGen.Rows(i)("COD_CONSUMIDOR_RELAC") = dataGen.Rows(i)("COD_CONSUMIDOR") Then
                                    CodConsumidor = dataGen.Rows(i)("COD_CONSUMIDOR")
                                End If
                            Next
                        Case "E"c
                            For i = 0 To dataGen.Rows.Count - 1
                                If dataGen.Rows(i)("COD_CONSUMIDOR_RELAC") <> dataGen.Rows(i)("COD_CONSUMIDOR") Then
                                    CodConsumidor = dataGen.Rows(i)("COD_CONSUMIDOR")
                                End If
                            Next
                    End Select
                Else
                    CodConsumidor = dataGen.Rows(0)("COD_CONSUMIDOR")
                End If
                GetCodConsumidor = True
            End If

        Catch ex As Exception
            ' Errors are not rethrown. The message is shown in a hand-icon dialog and the function
            ' returns the False set at the start; this covers any exception raised while building
            ' the command or reading the rows.
            MessageBox.Show(ex.Message, "Erro GetCodConsumidor", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try

    End Function

    Public Shared Function GetCodTab(ByVal pesquisaString As String, _
                                     ByVal tipoString As String, _
                                     Optional ByVal objDefault As Object = "") As Object
        Dim ConexTmp As New Conexao.ADOSeven.GenericSql
        Dim CmdGen As New Conexao.GenericCommand
        Dim dataGen As New DataTable
        Dim CampoDesc As New String("")
        Dim Campo As New String("")
        Try

            CmdGen.Connection = Conexao.GenericCommand.GenericConnection
            If Not pesquisaString Is Nothing Then
                Select Case UCase(tipoString)
                    Case "CONTATO"
                        CampoDesc = "cod_tipo_contato"
                        Campo = "TPCONT"
                        CmdGen.CommandText = ComandoTxt.Tipo_Contato("D")
                    Case "DOCUMENTO"
                        CampoDesc = "cod_tipo_documento"
                        Campo = "TPDOC"
                        CmdGen.CommandText = ComandoTxt.Tipo_Documento("D")
                    Case "GRUPO"
                        CampoDesc = "cod_grupo"
                        Campo = "GRUPO"
                        CmdGen.CommandText = ComandoTxt.Grupo("D")
                    Case "PBM"
                        CampoDesc = "COD_PBM"
                        Campo = "PBM"
                        ' PBM is the only case that also passes the search text into the builder,
                        ' together with the "D" mode; the quoted 'A' goes in as literal SQL text.
                        CmdGen.CommandText = ComandoTxt.PBM("'A'", pesquisaString, "D")
                    Case "UF"
                        CampoDesc = "uf"
                        Campo = "UF"
                        CmdGen.CommandText = ComandoTxt.UF("D")
                    Case "SETOR"
                        CampoDesc = "cod_setor"
                        Campo = "SETOR"
                        CmdGen.CommandText = ComandoTxt.Setor("D")
                    Case "ENDERECO"
                        CampoDesc = "cod_tipo_endereco"
                        Campo = "ENDERECO"
                        CmdGen.CommandText = ComandoTxt.Tipo_Endereco("D")
                    Case "CLIENTE"
                        CampoDesc = "cod_tipo_cliente"
                        Campo = "CLIENTE"
                        CmdGen.CommandText = ComandoTxt.Tipo_Cliente("D")
                    Case "PROMOCAO"
                        CampoDesc = "cod_promocao"
                        Campo = "PROMOCAO"
                        CmdGen.CommandText = ComandoTxt.Promocao("D")
                    Case "SOBRE"
                        CampoDesc = "cod_tipo_desconto"
                        Campo = "DESCONTO"
                        CmdGen.CommandText = ComandoTxt.Tipo_Desconto("D")
                    Case "OBSERVACAO"
                        CampoDesc = "cod_tipo_obs"
                        Campo = "OBSERVACAO"
                        CmdGen.CommandText = ComandoTxt.Tipo_Obs("D")
                    Case "TRANSPORTADOR"
                        CampoDesc = "COD_FABRICANTE"
                        Campo = "TRANSPORTADOR"
                        ' TRANSPORTADOR uses the builder's "B" form here and its "A" form in
                        ' GetNomeTab, and it returns COD_FABRICANTE rather than a cod_ column.
                        CmdGen.CommandText = ComandoTxt.Transportador("B")
                End Select

                ' The parameter is bound after the Select Case, so it is added for every tipo.
                CmdGen.Parameters.AddWithValue("@PESQUISA", pesquisaString)

                If ConexTmp.GenericReadSql(dataGen, CmdGen, Campo) Then
                    ' The value comes back as Object and can be DBNull.Value when the column is
                    ' null in that row; only a failed read maps to objDefault.
                    Return dataGen.Rows(0).Item(CampoDesc)
                Else
                    Return objDefault
                End If
            Else
                Return objDefault
            End If
        Catch ex As Exception
            Throw New Exception("Erro GetCodTab - " & vbCrLf & ex.Message)
        End Try
    End Function

    Public Shared Function GetNomeTab(ByVal pesquisaString As String, _
                                      ByVal tipoString As String, _
                                      Optional ByVal objDefault As Object = "") As Object

        Dim ConexTmp As New Conexao.ADOSeven.GenericSql
        Dim CmdGen As New Conexao.GenericCommand
        Dim dataGen As New DataTable
        Dim CampoDesc As New String("")
        Dim Campo As New String("")


        Try

            CmdGen.Connection = Conexao.GenericCommand.GenericConnection
            If Not pesquisaString Is Nothing Then

                Select Case UCase(tipoString)
                    Case "CONTATO"
                        CampoDesc = "DSC_TIPO_CONTATO"
                        Campo = "TPCONT"
                        CmdGen.CommandText = ComandoTxt.Tipo_Contato("C")
                    Case "DOCUMENTO"
                        CampoDesc = "dsc_tipo_documento"
                        Campo = "TPDOC"
                        CmdGen.CommandText = ComandoTxt.Tipo_Documento("C")
                    Case "GRUPO"
                        CampoDesc = "dsc_grupo"
                        Campo = "GRUPO"
                        CmdGen.CommandText = ComandoTxt.Grupo("C")
                    Case "UF"
                        CampoDesc = "DSC_UF"
                        Campo = "UF"
                        CmdGen.CommandText = ComandoTxt.UF("C")
                    Case "PBM"
                        CampoDesc = "DSC_PBM"
                        Campo = "PBM"
                        CmdGen.CommandText = ComandoTxt.PBM("'A'", pesquisaString, "C")
                    Case "SETOR"
                        CampoDesc = "dsc_setor"
                        Campo = "SETOR"
                        CmdGen.CommandText = ComandoTxt.Setor("C")
                    Case "ENDERECO"
                        CampoDesc = "dsc_tipo_endereco"
                        Campo = "ENDERECO"
                        CmdGen.CommandText = ComandoTxt.Tipo_Endereco("C")
                    Case "CLIENTE"
                        CampoDesc = "dsc_tipo_cliente"
                        Campo = "CLIENTE"
                        CmdGen.CommandText = ComandoTxt.Tipo_Cliente("C")
                    Case "PROMOCAO"
                        CampoDesc = "dsc_promocao"
                        Campo = "PROMOCAO"
                        CmdGen.CommandText = ComandoTxt.Promocao("C")
                    Case "SOBRE"
                        CampoDesc = "dsc_tipo_desconto"
                        Campo = "DESCONTO"
                        CmdGen.CommandText = ComandoTxt.Tipo_Desconto("C")
                    Case "OBSERVACAO"
                        CampoDesc = "desc_tipo_obs"
                        Campo = "OBSERVACAO"
                        CmdGen.CommandText = ComandoTxt.Tipo_Obs("C")
                    Case "TRANSPORTADOR"
                        CampoDesc = "DSC_FANTASIA"
                        Campo = "TRANSPORTADOR"
                        CmdGen.CommandText = ComandoTxt.Transportador("A")
                End Select

                CmdGen.Parameters.AddWithValue("@pesquisa", pesquisaString)

                If ConexTmp.GenericReadSql(dataGen, CmdGen, Campo) Then
                    Return dataGen.Rows(0).Item(CampoDesc)
                Else
                    Return objDefault
                End If
            Else
                Return objDefault
            End If

        Catch ex As Exception
            Throw New Exception("Erro GetNomeTab - " & vbCrLf & ex.Message)
        End Try
    End Function

#End Region
#Region " Rotinas De Saldo/Debito "

    ''' <summary>
    ''' Computes a client's debit from two queries and its balance against limiteCliente, returning
    ''' both as formatted strings through the ByRef arguments. The first query, Debito("A"), runs on
    ''' the caller's cn with status "A" plus "S" and "E", and supplies a starting total from DEBITO
    ''' in row 0. The second query, Debito("B"), adjusts that total row by row. The function either
    ''' returns True or throws; it never returns False.
    ''' </summary>
    Public Shared Function GetDebitoSaldoCliente(ByVal codCliente As String, ByVal limiteCliente As Decimal, _
                                                 ByRef debitoCliente As String, ByRef saldoCliente As String, ByVal cn As Object) As Boolean

        Dim conexaoLoc As New Conexao.ADOSeven.GenericSql
        Dim aAux As New Auxiliares.Auxiliar
        Dim cmd As New Conexao.GenericCommand
        Dim dataSet As New DataTable
        Dim sql As New String("")
        Dim debitoVar As New Decimal(0)
        Dim stsTitFin As New String("A")

        Try

            sql = ComandoTxt.Debito("A")

            cmd.Parameters.Clear()
            cmd.CommandText = sql
            cmd.Connection = cn
            With cmd.Parameters
                .AddWithValue("@CODRELACIONADO", codCliente)
                .AddWithValue("@STSTITULOFINANCEIRO", stsTitFin)
                .AddWithValue("@STSTITULOFINANCEIRO2", "S")
                .AddWithValue("@STSTITULOFINANCEIRO3", "E")
            End With
            If conexaoLoc.GenericReadSql(dataSet, cmd, "Debito") Then
                debitoVar = Diversos.GetValueDBNull(dataSet.Rows(0).Item("DEBITO"), 0)
            End If

            ' The second query binds different parameter names (@codCliente, @stsVenda,
            ' @stsVenda2, @flagFaturavel) and runs on the shared GenericConnection, not on cn.
            sql = ComandoTxt.Debito("B")

            ' Clear removes the first query's rows but keeps its columns before the same table is
            ' reused for the second read.
            dataSet.Clear()

            cmd.Parameters.Clear()
            cmd.CommandText = sql
            cmd.Connection = Conexao.GenericCommand.GenericConnection
            With cmd.Parameters
                .AddWithValue("@codCliente", codCliente)
                .AddWithValue("@stsVenda", stsTitFin)
                .AddWithValue("@stsVenda2", "D")
                .AddWithValue("@flagFaturavel", "S")
            End With
            If conexaoLoc.GenericReadSql(dataSet, cmd, "DEBITO") Then
                ' Rows with sts_venda "A" add their DEBITO, and rows with sts_venda "D" or
                ' sts_devolucao "D" subtract it; other rows are ignored and null amounts count as
                ' 0. Both tests ignore case. A row with sts_venda "A" is added even if its
                ' sts_devolucao is "D", because that test comes first. Example: a first query of
                ' 100, then rows A 50 and D 20, gives 130; with limiteCliente 500 the balance is
                ' 370.
                For i = 0 To dataSet.Rows.Count - 1
                    If dataSet.Rows(i)("sts_venda").ToString.ToUpper = "A" Then
                        debitoVar += Diversos.GetValueDBNull(dataSet.Rows(i).Item("DEBITO"), 0)
                    ElseIf dataSet.Rows(i)("sts_venda").ToString.ToUpper = "D" OrElse dataSet.Rows(i)("sts_devolucao").ToString.ToUpper = "D" Then
                        debitoVar -= Diversos.GetValueDBNull(dataSet.Rows(i).Item("DEBITO"), 0)
                    End If
                Next
            End If

            ' Str always uses a period as the decimal separator and puts a leading space before
            ' non-negative numbers; both strings then go through FormatDec. A limit of zero or
            ' less gives a balance of "0" instead of a remainder.
            debitoCliente = Str(debitoVar)
            If limiteCliente > 0 Then
                saldoCliente = Str(limiteCliente - debitoVar)
            Else
                saldoCliente = "0"
            End If

            debitoCliente = aAux.FormatDec(debitoCliente, 2, True)
            saldoCliente = aAux.FormatDec(saldoCliente, 2, True)
            GetDebitoSaldoCliente = True

        Catch ex As Exception
            Throw (New Exception("Erro GetDebitoSaldoCliente - " & vbCrLf & ex.Message))

        End Try

    End Function

    Public Shared Function GetDebitoSaldoDependente(ByVal codCliente As String, _
                                                    ByVal codDependente As String, _
                                                    ByVal LimiteDependente As Decimal, _
                                                    ByRef DebitoDependente As String, _
                                                    ByRef SaldoDependente As String, _
                                                    ByVal cn As Object, _
                                                    ByVal bSaldo As Boolean) As Boolean
        Dim conexaoLoc As New Conexao.ADOSeven.GenericSql
        Dim aAux As New Auxiliares.Auxiliar
        Dim cmd As New Conexao.GenericCommand
        Dim dataSet As New DataTable
        Dim sql As New String("")
        Dim debitoVar As New Decimal(0)
        Dim stsTitFin As New String("A")

        Try

            ' bSaldo only changes which SQL text ComandoTxt.Saldo returns; the parameters and the
            ' arithmetic below are the same either way.
            sql = ComandoTxt.Saldo(bSaldo)

            cmd.Parameters.Clear()
            cmd.CommandText = sql
            cmd.Connection = cn
            With cmd.Parameters
                .AddWithValue("@codCliente", codCliente)
                .AddWithValue("@codConsumidor", codDependente)
                .AddWithValue("@stsVenda", stsTitFin)
                .AddWithValue("@stsVenda2", "D")
                .AddWithValue("@flagFaturavel", "S")
            End With
            If conexaoLoc.GenericReadSql(dataSet, cmd, "DEBITO") Then
                debitoVar = Diversos.GetValueDBNull(dataSet.Rows(0).Item("DEBITO"), 0) + Diversos.GetValueDBNull(dataSet.Rows(0).Item("SALDO"), 0) _
                            - Diversos.GetValueDBNull(dataSet.Rows(0).Item("DEVOLUCAO"), 0)

            End If

            ' As for clients, a limit of zero or less reports a balance of "0" rather than the
            ' subtraction.
            If LimiteDependente > 0 Then
                SaldoDependente = Str(LimiteDependente - debitoVar)
            Else
                SaldoDependente = "0"
            End If

            DebitoDependente = aAux.FormatDec(Str(debitoVar), 2, True)
            SaldoDependente = aAux.FormatDec(SaldoDependente, 2, True)
            GetDebitoSaldoDependente = True

        Catch ex As Exception
            Throw (New Exception("Erro GetDebitoSaldoDependente - " & vbCrLf & ex.Message))

        End Try

    End Function
#End Region

#Region "Funções Genericas"
    ''' <summary>
    ''' Adds interest to dPrazo once the difference DifData returns between sDataVenda and the
    ''' converted sDataAtual exceeds dDcarencia. Each unit beyond dDcarencia costs dJurosDia percent
    ''' of dValor. Example: difference 40, dDcarencia 30, rate 0.5, value 200 give (40 - 30) * 0.5 *
    ''' 200 / 100 = 10, which is stored in dPrazoVda and added to dPrazo. At or below dDcarencia
    ''' neither ByRef argument changes, so dPrazoVda keeps whatever the caller passed in. Unlike the
    ''' other members, this one is not Shared.
    ''' </summary>
    Public Sub DiasPrazo(ByRef dPrazo As Decimal, ByVal dDcarencia As Decimal, ByVal sDataAtual As String,
    ByVal sDataVenda As Date, ByVal dJurosDia As Decimal, ByVal dValor As Decimal, Optional ByRef dPrazoVda As Decimal = 0)

        Dim Dif As Integer
        Dim dtTemp As New Auxiliares.Data
        Dim dtAtual As New Auxiliares.Data

        Try
            ' sDataAtual arrives as a string and is converted with SToD, while the sale date is
            ' already a Date; DifData receives the sale date first.
            Dif = dtTemp.DifData(sDataVenda, dtAtual.SToD(sDataAtual))
            If Dif > dDcarencia Then
                dPrazoVda = (Dif - dDcarencia) * dJurosDia * dValor / 100
                dPrazo = dPrazo + dPrazoVda
            End If
        Catch ex As Exception
            Throw New Exception("Erro DiasPrazo - " & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one client row with ComandoTxt.Inserir_Cliente("A", False) on the caller's
    ''' connection, binding each argument to the parameter of the same name. The arguments are
    ''' Object, and AddWithValue infers each parameter's SQL type from the value that arrives,
    ''' DBNull.Value included. The function returns whatever GenericExecSqlNonQuery reports, with
    ''' bDispMsg passed along; other exceptions are rethrown with the method name.
    ''' </summary>
    Public Shared Function InsertCli(ByVal cod_cliente As Object, ByVal razao_social As Object, ByVal cnpj_cpf As Object, _
                                     ByVal nome_fantasia As Object, ByVal nro_cep As Object, ByVal nome_logradouro As Object, _
                                     ByVal nro_imovel As Object, ByVal complemento As Object, ByVal bairro As Object, _
                                     ByVal municipio As Object, ByVal uf As Object, ByVal pais As Object, _
                                     ByVal dta_inclusao As Object, ByVal insc_estadual As Object, ByVal cod_tipo_documento As Object, _
                                     ByVal nro_documento As Object, ByVal cod_grupo As Object, ByVal cod_setor As Object, _
                                     ByVal cod_tipo_cliente As Object, ByVal status_cliente As Object, ByVal dta_vencimento As Object, _
                                     ByVal dias_carencia As Object, ByVal perct_fatura As Object, ByVal desconto As Object, _
                                     ByVal cod_tipo_desconto As Object, ByVal cod_limitador_desconto As Object, ByVal cod_promocao As Object, _
                                     ByVal cod_sobreposicao_desconto As Object, ByVal juros_dia As Object, ByVal encargos As Object, _
                                     ByVal flag_limite_credito As Object, ByVal vlr_limite_credito As Object, ByVal flag_valor_corrigido As Object, _
                                     ByVal flag_debito_cupom As Object, ByVal dias_backup As Object, ByVal cod_responsavel As Object, _
                                     ByVal comissao_venda As Object, ByVal comissao_entrega As Object, ByVal flag_ticket_simplificado As Object, _
                                     ByVal senha As Object, ByVal nro_fone As Object, ByVal nro_fax As Object, _
                                     ByVal nro_celular As Object, ByVal nro_ddd As Object, ByVal dta_nascimento As Object, _
                                     ByVal flag_gera_cod_dependente As Object, ByVal cod_externo As Object, ByVal sPbm As Object,
                                     ByVal cn As Object, ByVal bDispMsg As Boolean) As Boolean

        Dim conexaoLoc As New Conexao.ADOSeven.GenericSql
        Dim dataLoc As New DataTable
        Dim cmdGen As New Conexao.GenericCommand

        Try
            ' A Nothing or blank code triggers generation. GeraCodCliente takes a String ByRef, so
            ' the Object is copied into a String, filled in on cn and copied back. Any exception
            ' from generation returns False without attempting the insert.
            If cod_cliente Is Nothing OrElse cod_cliente.ToString.Trim = String.Empty Then
                Try
                    '--Gera codigo do cliente
                    Dim codClientetmp As String = cod_cliente
                    Publicas.GeraCodCliente(codClientetmp, cn, False)
                    cod_cliente = codClientetmp
                Catch ex As Exception
                    Return False
                End Try
            End If
            cmdGen.Connection = cn
            cmdGen.CommandText = ComandoTxt.Inserir_Cliente("A", False)
            With cmdGen.Parameters
                .AddWithValue("@COD_CLIENTE", cod_cliente)
                .AddWithValue("@RAZAO_SOCIAL", razao_social)
                .AddWithValue("@CNPJ_CPF", cnpj_cpf)
                .AddWithValue("@NOME_FANTASIA", nome_fantasia)
                .AddWithValue("@NRO_CEP", nro_cep)
                .AddWithValue("@NOME_LOGRADOURO", nome_logradouro)
                .AddWithValue("@NRO_IMOVEL", nro_imovel)
                .AddWithValue("@COMPLEMENTO", complemento)
                .AddWithValue("@BAIRRO", bairro)
                .AddWithValue("@MUNICIPIO", municipio)
                .AddWithValue("@UF", uf)
                .AddWithValue("@PAIS", pais)
                .AddWithValue("@DTA_INCLUSAO", dta_inclusao)
                .AddWithValue("@INSC_ESTADUAL", insc_estadual)
                .AddWithValue("@COD_TIPO_DOCUMENTO", cod_tipo_documento)
                .AddWithValue("@NRO_DOCUMENTO", nro_documento)
                .AddWithValue("@COD_GRUPO", cod_grupo)
                .AddWithValue("@COD_SETOR", cod_setor)
                .AddWithValue("@COD_TIPO_CLIENTE", cod_tipo_cliente)
                .AddWithValue("@STATUS_CLIENTE", status_cliente)
                .AddWithValue("@DTA_VENCIMENTO", dta_vencimento)
                .AddWithValue("@DIAS_CARENCIA", dias_carencia)
                .AddWithValue("@PERCT_FATURA", perct_fatura)
                .AddWithValue("@DESCONTO", desconto)
                .AddWithValue("@COD_TIPO_DESCONTO", cod_tipo_desconto)
                .AddWithValue("@COD_LIMITADOR_DESCONTO", cod_limitador_desconto)
                .AddWithValue("@COD_PROMOCAO", cod_promocao)
                .AddWithValue("@COD_SOBREPOSICAO_DESCONTO", cod_sobreposicao_desconto)
                .AddWithValue("@JUROS_DIA", juros_dia)
                .AddWithValue("@ENCARGOS", encargos)
                .AddWithValue("@FLAG_LIMITE_CREDITO", flag_limite_credito)
                .AddWithValue("@VLR_LIMITE_CREDITO", vlr_limite_credito)
                .AddWithValue("@FLAG_VALOR_CORRIGIDO", flag_valor_corrigido)
                .AddWithValue("@FLAG_DEBITO_CUPOM", flag_debito_cupom)
                .AddWithValue("@DIAS_BACKUP", dias_backup)
                .AddWithValue("@COD_RESPONSAVEL", cod_responsavel)
                .AddWithValue("@COMISSAO_VENDA", comissao_venda)
                .AddWithValue("@COMISSAO_ENTREGA", comissao_entrega)
                .AddWithValue("@FLAG_TICKET_SIMPLIFICADO", flag_ticket_simplificado)
                .AddWithValue("@SENHA", senha)
                .AddWithValue("@NRO_FONE", nro_fone)
                .AddWithValue("@NRO_FAX", nro_fax)
                .AddWithValue("@NRO_CELULAR", nro_celular)
                .AddWithValue("@NRO_DDD", nro_ddd)
                .AddWithValue("@DTA_NASCIMENTO", dta_nascimento)
                .AddWithValue("@FLAG_GERA_COD_DEPENDENTE", flag_gera_cod_dependente)
                .AddWithValue("@COD_EXTERNO", cod_externo)
                .AddWithValue("FLGPBM", sPbm)
                ' @CODFABRICANTE is always sent as DBNull.Value; no argument feeds it.
                .AddWithValue("@CODFABRICANTE", DBNull.Value)
            End With

            ' The three trailing flags are passed unchanged, and the function's result is exactly
            ' the execute call's result.
            If conexaoLoc.GenericExecSqlNonQuery(cmdGen, bDispMsg, False, True, True) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception("Erro InsertCli - " + vbCrLf +
                                ex.Message)
        End Try
    End Function

#End Region

#Region " Pesquisas basicas "

    ''' <summary>
    ''' Resolves text typed by the user into one client row, returned in objDatarowCliGlobal with
    ''' its COD_CLIENTE in codClienteString; the result is True only when a row was actually taken.
    ''' bEncontrou is separate and turns True as soon as any query returns rows, so cancelling the
    ''' browse list leaves bEncontrou True and the result False. Empty text lists all clients.
    ''' Digits (dashes ignored) go through code, length-based and fallback lookups. Other text
    ''' containing a dash uses the part before it as a code, and the rest searches by name. Every
    ''' selectClienteProperty call gets status "AB" and sSetor.
    ''' </summary>
    Public Shared Function PesquisaCliente(ByVal wTela As IWin32Window, ByVal pesquisaString As String, _
                                           ByRef objDatarowCliGlobal As System.Data.DataRow, ByVal cn As SqlConnection, _
                                           Optional ByRef codClienteString As String = "", _
                                           Optional ByRef indice As Integer = -1, Optional ByVal sSetor As String = "", _
                                           Optional ByRef bEncontrou As Boolean = False) As Boolean

        Dim conexaoLoc As New Conexao.ADOSeven.GenericSql
        Dim cmd As Conexao.GenericCommand
        Dim aAux As New Auxiliares.Auxiliar
        Dim sAux As New Auxiliares.SStrings
        Dim aForm As New Auxiliares.browseForm
        Dim objRowCliente As System.Data.DataRow
        Dim dataSet As New DataTable
        Dim linha As Integer = -1
        Dim bPesquisarExterno As Boolean = True
        Dim complete As New String("")

        ' The outputs are reset first, so any route that finds nothing leaves the caller with
        ' False, an empty code, Nothing and indice -1.
        PesquisaCliente = False
        bEncontrou = False
        objRowCliente = Nothing
        indice = -1

        Try
            codClienteString = String.Empty

            objDatarowCliGlobal = Nothing

            ' Empty or whitespace text: the "T" query lists every client for the browse window.
            ' The chosen row is then read again in "C" mode by its COD_CLIENTE and STATUS_CLIENTE,
            ' so the row returned comes from that second query and not from the list.
            If Trim(pesquisaString) = String.Empty Then

                cmd = New Conexao.GenericCommand
                cmd.Connection = cn
                cmd.CommandText = ComandoTxt.selectClienteProperty("", "AB", "T", sSetor)

                If conexaoLoc.GenericReadSql(dataSet, cmd, "Clientes") Then
                    If dataSet.Rows.Count > 0 Then
                        bEncontrou = True
                        ' browseTable receives the wTela owner window, and the index it returns
                        ' refers to rows of this same table.
                        linha = aForm.browseTable(wTela, dataSet, "Clientes", "C")
                        If linha >= 0 Then
                            objRowCliente = dataSet.Rows(linha)
                            dataSet = Nothing
                            cmd = New Conexao.GenericCommand
                            cmd.Connection = cn
                            cmd.CommandText = ComandoTxt.selectClienteProperty(objRowCliente("COD_CLIENTE"), objRowCliente("STATUS_CLIENTE"), "C", sSetor)
                            If conexaoLoc.GenericReadSql(dataSet, cmd, "Clientes") Then
                                If dataSet.Rows.Count > 0 Then
                                    objDatarowCliGlobal = dataSet.Rows(0)
                                    codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                                    PesquisaCliente = True
                                End If
                            End If
                        Else
                            PesquisaCliente = False
                        End If
                    End If
                End If
            ElseIf aAux.TestNumero(pesquisaString.Replace("-", ""), "C", "N") Then
                ' Up to 7 characters: exact code lookup in "C" mode. If the read fails or finds
                ' nothing, PesquisaCodExterno looks for an exact external-code match (the True
                ' argument) using the same select with no mode letter. The ElseIf test always
                ' passes at that point, because bPesquisarExterno is cleared only after a hit.
                If Trim(pesquisaString).Length <= 7 Then
                    cmd = New Conexao.GenericCommand
                    cmd.Connection = cn
                    cmd.CommandText = ComandoTxt.selectClienteProperty(Trim(pesquisaString), "AB", "C", sSetor)

                    If conexaoLoc.GenericReadSql(dataSet, cmd, "Clientes") AndAlso dataSet.Rows.Count > 0 Then
                        bEncontrou = True
                        objDatarowCliGlobal = dataSet.Rows(0)
                        codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                        PesquisaCliente = True
                        bPesquisarExterno = False
                    ElseIf bPesquisarExterno Then
                        dataSet = New DataTable
                        ' PesquisaCodExterno returns an empty table rather than Nothing when
                        ' nothing matches, so Rows.Count can be tested directly.
                        dataSet = PesquisaCodExterno(ComandoTxt.selectClienteProperty(Trim(pesquisaString), "AB", Nothing, sSetor), Trim(pesquisaString), True)
                        If dataSet.Rows.Count > 0 Then
                            bEncontrou = True
                            objDatarowCliGlobal = dataSet.Rows(0)
                            codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                            PesquisaCliente = True
                            bPesquisarExterno = False
                        End If
                    End If
                ElseIf Trim(pesquisaString).Length >= 11 AndAlso Trim(pesquisaString).Length <= 14 Then
                    cmd = New Conexao.GenericCommand
                    cmd.Connection = cn
                    cmd.CommandText = ComandoTxt.selectClienteProperty(pesquisaString, "AB", "P", sSetor)

                    If conexaoLoc.GenericReadSql(dataSet, cmd, "Clientes") Then
                        If dataSet.Rows.Count > 0 Then
                            bEncontrou = True
                            objDatarowCliGlobal = dataSet.Rows(0)
                            codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                            PesquisaCliente = True
                        End If
                    End If
                ElseIf Trim(pesquisaString).Length > 7 Then
                    cmd = New Conexao.GenericCommand
                    cmd.Connection = cn
                    cmd.CommandText = ComandoTxt.selectClienteProperty(pesquisaString, "AB", "O", sSetor)

                    If conexaoLoc.GenericReadSql(dataSet, cmd, "Clientes") AndAlso dataSet.Rows.Count > 0 Then
                        bEncontrou = True
                        If dataSet.Rows.Count > 1 Then
                            linha = aForm.browseTable(wTela, dataSet, "Clientes", "C")
                            If linha >= 0 Then
                                objDatarowCliGlobal = dataSet.Rows(linha)
                                codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                                PesquisaCliente = True
                            End If
                        Else
                            objDatarowCliGlobal = dataSet.Rows(0)
                            codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                            PesquisaCliente = True
                        End If
                    Else
                        cmd = New Conexao.GenericCommand
                        cmd.Connection = cn
                        cmd.CommandText = ComandoTxt.selectClienteProperty(pesquisaString, "AB", "E", sSetor)
                        If conexaoLoc.GenericReadSql(dataSet, cmd, "Clientes") AndAlso dataSet.Rows.Count > 0 Then
                            bEncontrou = True
                            If dataSet.Rows.Count > 1 Then
                                linha = aForm.browseTable(wTela, dataSet, "Clientes", "C")
                                If linha >= 0 Then
                                    objDatarowCliGlobal = dataSet.Rows(linha)
                                    codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                                    PesquisaCliente = True
                                Else
                                    PesquisaCliente = False
                                End If

                            Else
                                objDatarowCliGlobal = dataSet.Rows(0)
                                codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                                PesquisaCliente = True
                            End If
                        Else
                            cmd = New Conexao.GenericCommand
                            cmd.Connection = cn
                            cmd.CommandText = ComandoTxt.selectClienteProperty(pesquisaString, "AB", "F", sSetor)
                            If conexaoLoc.GenericReadSql(dataSet, cmd, "Clientes") Then
                                If dataSet.Rows.Count > 0 Then
                                    bEncontrou = True
                                    If dataSet.Rows.Count > 1 Then
                                        linha = aForm.browseTable(wTela, dataSet, "Clientes", "C")
                                        If linha >= 0 Then
                                            objDatarowCliGlobal = dataSet.Rows(linha)
                                            codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                                            PesquisaCliente = True
                                        Else
                                            PesquisaCliente = False
                                        End If

                                    Else
                                        objDatarowCliGlobal = dataSet.Rows(0)
                                        codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                                        PesquisaCliente = True
                                    End If
                                End If


                            End If

                        End If

                    End If
                End If

                ' Still on the numeric route: if no earlier query returned a row, a last "A" query
                ' is tried, with the same browse-or-take-one handling. A cancelled browse earlier
                ' already set bEncontrou, so this fallback does not run in that case.
                If Not bEncontrou Then
                    cmd = New Conexao.GenericCommand
                    cmd.Connection = cn
                    cmd.CommandText = ComandoTxt.selectClienteProperty(pesquisaString, "AB", "A", sSetor)
                    If conexaoLoc.GenericReadSql(dataSet, cmd, "Clientes") Then
                        If dataSet.Rows.Count > 0 Then
                            bEncontrou = True
                            If dataSet.Rows.Count > 1 Then
                                linha = aForm.browseTable(wTela, dataSet, "Clientes", "C")
                                If linha >= 0 Then
                                    objDatarowCliGlobal = dataSet.Rows(linha)
                                    codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                                    PesquisaCliente = True
                                Else
                                    PesquisaCliente = False
                                End If
                            Else
                                objDatarowCliGlobal = dataSet.Rows(0)
                                codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                                PesquisaCliente = True
                            End If
                        End If
                    End If
                End If
            ElseIf pesquisaString.IndexOf("-") > -1 Then
                cmd = New Conexao.GenericCommand
                cmd.Connection = cn
                cmd.CommandText = ComandoTxt.selectClienteProperty(Mid(pesquisaString, 1, pesquisaString.IndexOf("-") - 1), "AB", "C", sSetor)
                If conexaoLoc.GenericReadSql(dataSet, cmd, "Clientes") Then
                    If dataSet.Rows.Count > 0 Then
                        bEncontrou = True
                        objDatarowCliGlobal = dataSet.Rows(0)
                        codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                        PesquisaCliente = True
                    End If
                End If
            Else
                cmd = New Conexao.GenericCommand
                cmd.Connection = cn
                cmd.CommandText = ComandoTxt.selectClienteProperty(pesquisaString, "AB", "N", sSetor)
                If conexaoLoc.GenericReadSql(dataSet, cmd, "Clientes") AndAlso dataSet.Rows.Count > 0 Then
                    bEncontrou = True
                    pesquisaString = String.Empty
                    linha = aForm.browseTable(wTela, dataSet, "Clientes", "C")
                    indice = linha
                    If linha >= 0 Then
                        objRowCliente = dataSet.Rows(linha)
                        ' The chosen row is found again in the same table through DataTable.Select
                        ' on COD_CLIENTE, and the first match is returned.
                        objDatarowCliGlobal = dataSet.Select(String.Concat("COD_CLIENTE='", Trim(objRowCliente("COD_CLIENTE")), "'"))(0)
                        codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                        PesquisaCliente = True
                    Else
                        PesquisaCliente = False
                    End If
                ElseIf bPesquisarExterno Then
                    dataSet = New DataTable
                    cmd.CommandText = ComandoTxt.selectClienteProperty(Trim(pesquisaString), "AB", "A", sSetor)
                    If conexaoLoc.GenericReadSql(dataSet, cmd, "Clientes") Then
                        If dataSet.Rows.Count > 0 Then
                            bEncontrou = True
                            objDatarowCliGlobal = dataSet.Rows(0)
                            codClienteString = objDatarowCliGlobal.Item("COD_CLIENTE")
                            PesquisaCliente = True
                            bPesquisarExterno = False
                        End If
                    End If
                End If
            End If

            If Not PesquisaCliente Then
                If pesquisaString <> String.Empty Then
                    PesquisaCliente = False
                End If
            End If

        Catch ex As Exception
            Throw (New Exception("PesquisaCliente - " & vbCrLf &
                                ex.Message))
        End Try
    End Function

    Public Shared Function PesquisaCodExterno(ByVal sPesquisa As String, ByRef sParametro As String, ByRef bNumerico As Boolean) As DataTable
        Dim cmd As New Conexao.GenericCommand
        Dim dataSet As New DataTable
        Dim oConexao As New Conexao.ADOSeven.GenericSql
        Try
            PesquisaCodExterno = New DataTable
            Dim sP As String = sPesquisa
            sP += " WHERE                          " & vbCrLf
            If bNumerico Then
                sP += (" TB_CLIENTE.COD_EXTERNO=@CODEXTERNO AND ") & vbCrLf
            Else
                sP += (" TB_CLIENTE.COD_EXTERNO LIKE '%' + @CODEXTERNO + '%' AND ") & vbCrLf
            End If
            sP += (" ((TB_CLIENTE.STATUS_CLIENTE='A' OR  TB_CLIENTE.STATUS_CLIENTE='B'))  " & vbCrLf)
            sP += " ORDER BY NOME_FANTASIA" + vbCrLf
            cmd.CommandText = sP
            cmd.Connection = Conexao.GenericCommand.GenericConnection
            ' If(..., String.Empty) binds an empty string in place of Nothing; with the contains
            ' form, an empty string matches any non-null COD_EXTERNO.
            cmd.Parameters.AddWithValue("@CODEXTERNO", If(sParametro, String.Empty))
            If oConexao.GenericReadSql(dataSet, cmd, "CLIENTE") AndAlso dataSet.Rows.Count > 0 Then
                PesquisaCodExterno = dataSet
            End If
        Catch ex As Exception
            Throw (New Exception("PesquisaCodExterno -" & ControlChars.CrLf & ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Runs the "P" lookup for searchCpf with statuses "ABE" (PesquisaCliente uses "AB") on the
    ''' shared connection and returns row 0 through dr. Unlike the other searches, every exception
    ''' is swallowed: dr becomes Nothing and the result is False.
    ''' </summary>
    Public Shared Function PesquisarCPF(ByVal searchCpf As String, ByRef dr As DataRow, ByVal sSetor As String) As Boolean
        Dim cmd As New Conexao.GenericCommand
        Dim dataGen As New DataTable
        Dim conexaoLoc As New Conexao.ADOSeven.GenericSql
        Dim searchString As String

        Try
            ' The search text is passed into the builder rather than bound as a parameter; no
            ' parameters are added to this command.
            searchString = ComandoTxt.selectClienteProperty(searchCpf, "ABE", "P", sSetor)
            cmd.CommandText = searchString
            cmd.Connection = Conexao.GenericCommand.GenericConnection

            If conexaoLoc.GenericReadSql(dataGen, cmd, "cpf") Then
                dr = dataGen.Rows(0)
                PesquisarCPF = True
            Else
                dr = Nothing
                PesquisarCPF = False
            End If

        Catch ex As Exception
            dr = Nothing
            Return False
        End Try

    End Function

#End Region

#Region " pesquisaDep "

    ''' <summary>
    ''' Dependent counterpart of PesquisaCliente for one client. It returns the chosen dependent row
    ''' in objDataRowDepGlobal and its COD_DEPENDENTE in codDepString, with the same split between
    ''' bEncontrou (rows came back) and the result (a row was taken). Empty text lists all
    ''' dependents ("T") in a browse window with no owner. Text starting with a digit does an exact
    ''' "C" lookup, text with a dash uses the part before it, and anything else searches by name
    ''' ("N"). Every query uses status "AB" and the caller's cn.
    ''' </summary>
    Public Shared Function pesquisadepe(ByVal codClienteString As String, _
                                        ByVal pesquisaDepString As String, _
                                        ByRef objDataRowDepGlobal As System.Data.DataRow, _
                                        ByVal cn As SqlConnection, _
                                        Optional ByRef codDepString As String = "", _
                                        Optional ByRef bEncontrou As Boolean = False) As Boolean

        Dim conexaoLoc As New Conexao.ADOSeven.GenericSql
        Dim cmd As New Conexao.GenericCommand
        Dim aAux As New Auxiliares.Auxiliar
        Dim sAux As New Auxiliares.SStrings
        Dim aForm As New Auxiliares.browseForm
        Dim objRowDep As System.Data.DataRow
        Dim dataSet As New DataTable
        Dim encontrou As Boolean = False
        Dim linha As Integer = -1

        Try
            bEncontrou = False
            pesquisadepe = False
            codDepString = String.Empty

            objDataRowDepGlobal = Nothing
            objRowDep = Nothing

            '--Pesquisar Todos os Dependentes
            If Trim(pesquisaDepString) = String.Empty Then
                cmd.Connection = cn
                cmd.CommandText = ComandoTxt.selectDependProperty(codClienteString, pesquisaDepString, "T", "AB")
                ' The browse list opens only when the read succeeds and returned rows; encontrou
                ' records whether a row was then chosen.
                If conexaoLoc.GenericReadSql(dataSet, cmd, "Dep") AndAlso dataSet.Rows.Count > 0 Then
                    bEncontrou = True
                    linha = aForm.browseTable(Nothing, dataSet, "Dependentes", "D")
                    encontrou = linha >= 0
                Else
                    pesquisaDepString = "xpto"
                End If
                ' A fresh command is created for the second query. When a row was chosen, it is
                ' read again in "C" mode by its COD_DEPENDENTE, so the row returned comes from
                ' that query and not from the list.
                cmd = New Conexao.GenericCommand
                If encontrou Then
                    objRowDep = dataSet.Rows(linha)
                    dataSet = Nothing
                    cmd.Connection = cn
                    cmd.CommandText = ComandoTxt.selectDependProperty(codClienteString, objRowDep("COD_DEPENDENTE"), "C", "AB")
                    If conexaoLoc.GenericReadSql(dataSet, cmd, "Dep") Then
                        objDataRowDepGlobal = dataSet.Rows(0)
                        codDepString = objDataRowDepGlobal("COD_DEPENDENTE")
                        pesquisadepe = True
                    End If
                End If
            ElseIf aAux.TestNumero(pesquisaDepString.Substring(0, 1), "C", "N") Then
                cmd = New Conexao.GenericCommand
                cmd.Connection = cn
                cmd.CommandText = ComandoTxt.selectDependProperty(codClienteString, Trim(pesquisaDepString), "C", "AB")
                If conexaoLoc.GenericReadSql(dataSet, cmd, "Dep") Then
                    If dataSet.Rows.Count > 0 Then
                        bEncontrou = True
                        linha = 0
                        objDataRowDepGlobal = dataSet.Rows(linha)
                        codDepString = objDataRowDepGlobal("COD_DEPENDENTE")
                        encontrou = True
                        pesquisadepe = True
                    End If

                End If
            ElseIf pesquisaDepString.IndexOf("-") > -1 Then
                ' Mid takes IndexOf("-") - 1 characters, so "AB03 - ANA" (dash at index 5) becomes
                ' "AB03".
                pesquisaDepString = Mid(pesquisaDepString, 1, pesquisaDepString.IndexOf("-") - 1)
                cmd = New Conexao.GenericCommand
                cmd.Connection = cn
                cmd.CommandText = ComandoTxt.selectDependProperty(codClienteString, pesquisaDepString, "C", "AB")
                If conexaoLoc.GenericReadSql(dataSet, cmd, "Dependentes") Then
                    If dataSet.Rows.Count > 0 Then
                        bEncontrou = True
                        linha = 0
                        objDataRowDepGlobal = dataSet.Rows(linha)
                        codDepString = objDataRowDepGlobal("COD_DEPENDENTE")
                        pesquisadepe = True
                        encontrou = True
                    End If
                End If
            Else
                ' Name search always opens the browse list, even for one row. A choice is read
                ' again in "C" mode by its code; a cancel clears encontrou and the text, leaving
                ' the result False while bEncontrou stays True.
                cmd = New Conexao.GenericCommand
                cmd.Connection = cn
                cmd.CommandText = ComandoTxt.selectDependProperty(codClienteString, pesquisaDepString, "N", "AB")
                If conexaoLoc.GenericReadSql(dataSet, cmd, "dep") Then
                    If dataSet.Rows.Count > 0 Then
                        bEncontrou = True
                        encontrou = True
                        linha = aForm.browseTable(Nothing, dataSet, "Dependentes", "D")
                        If linha >= 0 Then
                            objRowDep = dataSet.Rows(linha)
                            dataSet = Nothing
                            pesquisaDepString = objRowDep("COD_DEPENDENTE")
                            cmd = New Conexao.GenericCommand
                            cmd.Connection = cn
                            cmd.CommandText = ComandoTxt.selectDependProperty(codClienteString, pesquisaDepString, "C", "AB")
                            If conexaoLoc.GenericReadSql(dataSet, cmd, "DEP") Then
                                objDataRowDepGlobal = dataSet.Rows(0)
                                codDepString = objDataRowDepGlobal("COD_DEPENDENTE")
                                pesquisadepe = True
                            End If

                        Else
                            encontrou = False
                            pesquisaDepString = String.Empty
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw (New Exception("PesquisaDep - " & vbCrLf &
                                ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Finds a dependent of a dependent for the given client and dependent, using the GenericSql
    ''' the caller passes instead of a new one. Empty text loads all rows ("A") into a browse list
    ''' and reads the chosen row again in "C" mode. Digits-only text up to 10 characters is read
    ''' directly in "C" mode and row 0 is returned. Any other text returns False without a query.
    ''' </summary>
    Public Shared Function pesquisaDepDep(ByVal codClienteString As String, ByVal codigoDependenteString As String, _
                                          ByVal pesquisaString As String, _
                                          ByRef objDataRowDepDepGlobal As System.Data.DataRow, ByVal cn As SqlConnection, ByVal oConexao As Conexao.ADOSeven.GenericSql, _
                                          Optional ByVal temDepDep As Boolean = False, _
                                          Optional ByRef codDepDepString As String = "") As Boolean

        Dim cmd As Conexao.GenericCommand
        Dim aAux As New Auxiliares.Auxiliar
        Dim aForm As New Auxiliares.browseForm
        Dim objRowDepDep As System.Data.DataRow
        Dim dataSet As New DataTable
        Dim linha As Integer = -1

        ' The outputs are reset before the Try, so they are already cleared if the first query
        ' throws.
        pesquisaDepDep = False
        temDepDep = False
        codDepDepString = String.Empty
        objDataRowDepDepGlobal = Nothing
        objRowDepDep = Nothing

        Try
            '--Pesquisar Todos os Dependentes
            If Trim(pesquisaString) = String.Empty Then
                cmd = New Conexao.GenericCommand
                cmd.Connection = cn
                cmd.CommandText = ComandoTxt.selectDepDepProperty(codClienteString, codigoDependenteString, pesquisaString, "A")
                If oConexao.GenericReadSql(dataSet, cmd, "DepDep") Then
                    ' browseTable is called whenever the read succeeds, without checking the row
                    ' count; if the read fails, linha stays -1 and the second query is skipped.
                    linha = aForm.browseTable(Nothing, dataSet, "Dependente do Dependente", "D")
                End If
                If linha >= 0 Then
                    objRowDepDep = dataSet.Rows(linha)
                    dataSet = Nothing
                    cmd = New Conexao.GenericCommand
                    cmd.Connection = cn
                    cmd.CommandText = ComandoTxt.selectDepDepProperty(codClienteString, codigoDependenteString, objRowDepDep("COD_DEPENDENTE"), "C")
                    If oConexao.GenericReadSql(dataSet, cmd, "DepDep") Then
                        objDataRowDepDepGlobal = dataSet.Rows(0)
                        pesquisaDepDep = True
                    End If
                End If
            ElseIf aAux.TestNumero(pesquisaString, "C", "N") AndAlso pesquisaString.Length <= 10 Then
                cmd = New Conexao.GenericCommand
                cmd.Connection = cn
                cmd.CommandText = ComandoTxt.selectDepDepProperty(codClienteString, codigoDependenteString, pesquisaString, "C")
                If oConexao.GenericReadSql(dataSet, cmd, "DepDep") Then
                    objDataRowDepDepGlobal = dataSet.Rows(0)
                    pesquisaDepDep = True
                End If
            Else
                pesquisaDepDep = False
            End If
        Catch ex As Exception
            Throw (New Exception("pesquisaDepDep - " & vbCrLf &
                                ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Table overload. Instead of choosing a row, it hands the caller the whole result in objTable,
    ''' which is replaced by a new DataTable first so it is not Nothing when the call returns. Empty
    ''' text loads all rows in "A" mode. Digits-only text up to 10 characters loads the "C" match,
    ''' with the digit test done through the shared Auxiliares.Publicas.objAUX. The result is the
    ''' read's success flag.
    ''' </summary>
    Public Shared Function pesquisaDepDep(ByVal codClienteString As String, ByVal codigoDependenteString As String, _
                                          ByVal pesquisaString As String, _
                                          ByRef objTable As DataTable, ByVal cn As SqlConnection, ByVal oConexao As Conexao.ADOSeven.GenericSql, _
                                          Optional ByVal temDepDep As Boolean = False, _
                                          Optional ByRef codDepDepString As String = "") As Boolean
        Dim cmd As New Conexao.GenericCommand
        Try
            temDepDep = False
            codDepDepString = String.Empty

            objTable = New DataTable
            '--Pesquisar Todos os Dependentes
            If Trim(pesquisaString) = String.Empty Then

                cmd.Connection = cn
                cmd.CommandText = ComandoTxt.selectDepDepProperty(codClienteString, codigoDependenteString, pesquisaString, "A")
                If oConexao.GenericReadSql(objTable, cmd, "DepDep") Then
                    Return True
                Else
                    Return False
                End If
            ElseIf Auxiliares.Publicas.objAUX.TestNumero(pesquisaString, "C", "N") AndAlso pesquisaString.Length <= 10 Then
                cmd = New Conexao.GenericCommand
                cmd.Connection = cn
                cmd.CommandText = ComandoTxt.selectDepDepProperty(codClienteString, codigoDependenteString, pesquisaString, "C")
                ' When this read fails, the function reaches its end without a Return and yields
                ' the Boolean default, False.
                If oConexao.GenericReadSql(objTable, cmd, "DepDep") Then
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Throw (New Exception("pesquisaDepDep - " & vbCrLf &
                                ex.Message))
        End Try

    End Function

#End Region

#Region " Rotinas/Variaveis auxiliadoras "

    ''' <summary>
    ''' Read-only accessors over the shared path fields declared at the top; each one returns its
    ''' field as it stands.
    ''' </summary>
    Public Shared ReadOnly Property PathEnv() As String
        Get
            PathEnv = pathEnvString
        End Get
    End Property


    Public Shared ReadOnly Property PathRes() As String
        Get
            PathRes = pathResString
        End Get
    End Property


    Public Shared ReadOnly Property fileResp() As String
        Get
            fileResp = fileRespString
        End Get
    End Property


    Public Shared ReadOnly Property FileComu() As String
        Get
            FileComu = fileComuString
        End Get
    End Property


    Public Shared ReadOnly Property FileWRK() As String
        Get
            FileWRK = FileWRKString
        End Get
    End Property


    Public Shared ReadOnly Property iniClien() As String
        Get
            iniClien = iniClienString
        End Get
    End Property


    Public Shared ReadOnly Property envFile() As String
        Get
            envFile = envFileString
        End Get
    End Property

    ''' <summary>
    ''' On first use, GetWindowsDir fills winDirString and SysDirString, and the directory is then
    ''' passed with "\" to AjeitaPath. Later calls return the stored string without another lookup,
    ''' unless that string is still empty.
    ''' </summary>
    Public Shared ReadOnly Property winDir() As String
        Get
            If winDirString = String.Empty Then
                Dim aAux As New Auxiliares.Auxiliar
                aAux.GetWindowsDir(winDirString, SysDirString)
                aAux.AjeitaPath(winDirString, "\")
            End If
            winDir = winDirString
            Exit Property
        End Get

    End Property
#End Region

End Class
