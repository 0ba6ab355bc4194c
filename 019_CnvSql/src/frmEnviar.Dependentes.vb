' Copies reference data read through ClassDbf into the SQL Server database reached through
' _sqlAdapter, as private members of the frmEnviar form. ArquivoMagnetico and Bancos go through
' each source row. They look up the target by key with the form-level oComando, switch the command
' text to an update or an insert, and execute it, retrying a row after a connection loss. Bancos
' then hands each bank's accounts to Contas. CadastraDep and CadastraDepDep execute no write: they
' return text built by CommandCnvsql.Inserir_Dependente and share a ByRef consumer-code counter
' that the caller keeps across calls, starting at 0.
Imports System.Data.SqlClient
Imports Almevik.FuncSerial
Imports Auxiliares.Publicas
Imports Almevik.FuncFiliais
Imports Almevik.FuncProduto
Imports Almevik.FuncFornecedor
Imports Almevik.FuncConfigura
Imports Conexao
Imports Conexao.GenericExecSQL
Imports Almevik.FuncTrunfo
Imports Almevik.StringConexao

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes each magnetic-file entry of the cd_ted table for the store in drEmpresa("COD_LOJA").
    ''' The result is only the outcome of the last executed write: with no source rows it stays
    ''' False, and a row that fails with a handled SqlException leaves the previous row's result in
    ''' place. It returns False at once when the outer block fails or a reconnect fails.
    ''' </summary>
    Private Function ArquivoMagnetico() As Boolean

        '***
        Dim sdta As String

        Dim dtDbf As New DataTable  'Tabela retornada do oracle
        Dim dtMil As New DataTable  'Tabela retornada do mil

        Try

            '***
            sdta = String.Empty

            MostrarNatela("Arquivo Magnetico", 0, 0)

            'Busca no oracle
            dtDbf = ClassDbf.BuscaTabdiv("cd_ted", sdta)

            '***
            oComando.CommandText = String.Empty

            ' IND is changed inside the loop by the retry cases below; a VB For loop re-reads its
            ' variable on each pass, so decrementing it makes the next pass repeat the same row.
            For IND = 0 To dtDbf.Rows.Count - 1

                ' Progress is passed as last index and current index, e.g. 10 source rows give (9,
                ' 0) through (9, 9).
                MostrarNatela("Arquivo Magnetico", dtDbf.Rows.Count - 1, IND)

                Try

                    'Limpa a ultima tabela
                    dtMil = New DataTable

                    '***
                    oComando.CommandText = ArquivoMagneticoLoja()

                    ' Lookup by magnetic-file code plus store code; the list is cleared first
                    ' because oComando still holds the parameters of the previous row's write.
                    With oComando.Parameters

                        .Clear()
                        .AddWithValue("@CODARQUIVOMAGNETICO", Trim(dtDbf.Rows(IND).Item("tp_tab")))   'Cod_arquivo_magnetico
                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA").trim)  'cod_loja

                    End With

                    ' A found row selects the update; a failed read and an empty result both lead
                    ' to the insert.
                    If _sqlAdapter.GenericReadSql(dtMil, oComando, "ArquivoMagnetico", Nothing, False) AndAlso _
                        dtMil.Rows.Count > 0 Then

                        '***
                        oComando.CommandText = ArquivoMagneticoUpdate()

                    Else

                        oComando.CommandText = ArqMagneticaoInsert()

                    End If

                    '***
                    With oComando.Parameters

                        ' The write gets its own parameter list, cleared again, and the same list
                        ' is supplied whichever text was chosen.
                        .Clear()
                        .AddWithValue("@CODARQUIVOMAGNETICO", Trim(dtDbf.Rows(IND).Item("tp_tab")))
                        .AddWithValue("@DSCARQUIVOMAGNETICO", Trim(dtDbf.Rows(IND).Item("ds_tab")))
                        .AddWithValue("@STATUSMAGNETICO", Trim(dtDbf.Rows(IND).Item("cd_aux1")))  'status_magnetico
                        ' The company's billing date is stored as the change date, not the current
                        ' clock.
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))   'dta_ult_alteracao
                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA").trim)  'cod_loja

                    End With

                    '***
                    ArquivoMagnetico = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch exSql As SqlException

                    ' Each case decides whether the row is retried, skipped or reported; unless
                    ' IND was stepped back, the loop goes on with the next row.
                    Select Case exSql.Number

                        ' Number -1 shows the connection-drop message in _sMsgQueda and retries
                        ' the same row.
                        Case -1

                            Mensagem("ARQUIVO MAGNETICO -->" & vbNewLine &
                                    "Cod_Arquivo_Magnetico = " & Trim(dtDbf.Rows(IND).Item("tp_tab")) & vbNewLine &
                                    "Mensagem : " & vbNewLine & _sMsgQueda & vbNewLine, True)

                            IND -= 1

                        ' Numbers 0 and -2 try to reconnect; a failed reconnect ends the whole
                        ' function with False, a successful one retries the row.
                        Case 0, -2

                            If Not Conectar("ARQUIVO_MAGNETICO") Then Return False

                            IND -= 1

                        ' 2627 is SQL Server's primary or unique key violation; the row is skipped
                        ' without a message.
                        Case 2627 'Se codigo já existe

                        ' Any other SQL error is reported with its number and the loop moves on.
                        Case Else

                            Mensagem("ARQUIVO MAGNETICO -->" & vbNewLine &
                                    "Cod_Arquivo_Magnetico = " & Trim(dtDbf.Rows(IND).Item("tp_tab")) & vbNewLine &
                                    "Mensagem : " & vbNewLine & exSql.Message & vbNewLine & "Numero: " & exSql.Number, False)

                    End Select

                Catch ex As Exception

                    ' Non-SQL errors are reported for this row without a retry.
                    Mensagem("ARQUIVO MAGNETICO -->" & vbNewLine &
                            "Cod_Arquivo_Magnetico = " & Trim(dtDbf.Rows(IND).Item("tp_tab")) & vbNewLine &
                            "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)

                End Try

            Next

        Catch ex As Exception

            ' Reached on failures outside the per-row handling, such as reading the source table.
            Mensagem("ERRO ARQUIVO MAGNETICO -->" & vbNewLine &
                    "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)

            '***
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Writes every bank from ClassDbf.BuscaBancos, enriched with address and phone data from
    ''' ClassDbf.DadosBanco, then sends the accounts of banks whose code starts with "0" through
    ''' Contas. Like ArquivoMagnetico, it returns the last write's result: False with no banks, and
    ''' False on an outer failure or a failed reconnect. The account pass does not change the
    ''' result.
    ''' </summary>
    Private Function Bancos() As Boolean

        Dim dtDbf As New DataTable  'Tabela retornada do oracle
        Dim dtMil As New DataTable  'Tabela retornada do mil
        Dim dtMil1 As New DataTable  'Tabela retornada do mil 1
        Dim dtConta As New DataTable ' DataTable retornado por Conta

        ' Cod_Banco first holds the raw code for the detail lookup, then is replaced by the
        ' possibly shortened key.
        Dim Cod_Banco As New String(String.Empty) 'Aux  codigo do banco que esta sendo
        Dim st_reg As New String(String.Empty) 'Aux  status do registro do banco que esta sendo

        ' Holds the trimmed length of the detail row's phone, which drives the split into area
        ' code and number below.
        Dim iAux As Integer = 0

        Try

            MostrarNatela("Bancos", 0, 0)

            'Busca no oracle
            dtDbf = ClassDbf.BuscaBancos()

            '***
            oComando.CommandText = String.Empty

            'Tratamento para a tabela dos bancos
            If dtDbf.Rows.Count > 0 Then

                'Percorre todos os bancos do oracle
                For IND = 0 To dtDbf.Rows.Count - 1

                    MostrarNatela("Bancos", dtDbf.Rows.Count - 1, IND)

                    ' estou armazenando o Cod_Banco e Status_reg em uma Variavel para passar dentro de function DadoBanco 
                    Cod_Banco = dtDbf.Rows(IND).Item("cd_bco")
                    st_reg = dtDbf.Rows(IND).Item("st_reg")
                    ' The detail lookup uses the raw cd_bco, before a four-character code is
                    ' shortened below.
                    dtMil1 = ClassDbf.DadosBanco(Cod_Banco, st_reg)

                    ' iAux is only refreshed when details exist; the phone block that reads it
                    ' runs under the same condition.
                    If dtMil1.Rows.Count > 0 Then ' se  retorna valor , vou pegar o tamanho dos campos
                        iAux = Len(Trim(dtMil1.Rows(0).Item("nr_fone")))
                    End If

                    ' A four-character code loses its first character, e.g. "0341" becomes "341";
                    ' other lengths are only trimmed. The shortened code is the key for both
                    ' lookup and write.
                    If dtDbf.Rows(IND).Item("cd_bco").ToString.Trim.Length = 4 Then
                        Cod_Banco = (dtDbf.Rows(IND).Item("cd_bco").ToString.Trim).Substring(1, 3)
                    Else
                        Cod_Banco = dtDbf.Rows(IND).Item("cd_bco").ToString.Trim
                    End If

                    Try

                        'Limpa a ultima tabela
                        dtMil = New DataTable

                        '***
                        oComando.CommandText = CommandCnvsql.SelectBanco()

                        ' Existence is checked by the bank code alone.
                        With oComando.Parameters

                            .Clear()
                            .AddWithValue("@CODBANCO", Cod_Banco)

                        End With

                        'Verifica se existe algum banco com mesmo cod_banco
                        If _sqlAdapter.GenericReadSql(dtMil, oComando, "Bancos", Nothing, False) AndAlso _
                            dtMil.Rows.Count > 0 Then

                            '***
                            oComando.CommandText = CommandCnvsql.UpdateBanco()

                        Else

                            oComando.CommandText = CommandCnvsql.InsertBanco()

                        End If

                        '***
                        With oComando.Parameters

                            .Clear()
                            .AddWithValue("@CODBANCO", Cod_Banco)
                            .AddWithValue("@DSCBANCO", (Trim(dtDbf.Rows(IND).Item("ds_adm"))))
                            .AddWithValue("@NROCGCPF", Trim(dtDbf.Rows(IND).Item("nr_cgcpf")))
                            .AddWithValue("@NRODIAS", Trim(dtDbf.Rows(IND).Item("nr_dias")))
                            .AddWithValue("@NRODIAPRC", Trim(dtDbf.Rows(IND).Item("nr_diaprc")))
                            .AddWithValue("@NROMAQUINA", Trim(dtDbf.Rows(IND).Item("nr_maq")))

                            ' An empty rate or limit becomes 0; a non-numeric value makes
                            ' Convert.ToDecimal throw, which the generic catch reports for this
                            ' bank.
                            If Not Trim(dtDbf.Rows(IND).Item("pc_txfin")) = String.Empty Then
                                .AddWithValue("@PERTAXAFINANCEIRA", Convert.ToDecimal(dtDbf.Rows(IND).Item("pc_txfin")))
                            Else
                                .AddWithValue("@PERTAXAFINANCEIRA", 0)
                            End If

                            If Not Trim(dtDbf.Rows(IND).Item("vl_lim")) = String.Empty Then
                                .AddWithValue("@VLRLIMITE", Convert.ToDecimal(dtDbf.Rows(IND).Item("vl_lim")))
                            Else
                                .AddWithValue("@VLRLIMITE", 0)
                            End If

                            .AddWithValue("@STATUSBANCO", Trim(dtDbf.Rows(IND).Item("st_reg")))
                            .AddWithValue("@IDETRANSACAO", Trim(dtDbf.Rows(IND).Item("id_trans")))
                            ' The type flag comes from the original cd_bco: a leading "0" gives
                            ' "B", anything else "A". The same test picks which banks get accounts
                            ' in the second loop.
                            If Trim(dtDbf.Rows(IND).Item("cd_bco")).Substring(0, 1) = "0" Then
                                .AddWithValue("@FLAGTIPO", "B")
                            Else
                                .AddWithValue("@FLAGTIPO", "A")
                            End If
                            ' Address, contact and phone parameters are only added when DadosBanco
                            ' returned a row.
                            If dtMil1.Rows.Count > 0 Then
                                .AddWithValue("@DSCBAIRRO", Trim(dtMil1.Rows(0).Item("ds_bair")))
                                .AddWithValue("@DSCCIDADE", Trim(dtMil1.Rows(0).Item("ds_munic")))
                                ' Contact and e-mail both come from ds_contt, taken by
                                ' objSTR.RetString with "/" as separator at positions 1 and 2.
                                .AddWithValue("@DSCCONTATO", objSTR.RetString(Trim(dtMil1.Rows(0).Item("ds_contt")), "/", 1))
                                .AddWithValue("@DSCCOMPLEMENTO", Trim(dtMil1.Rows(0).Item("ds_compl")))
                                .AddWithValue("@DSCEMAIL", objSTR.RetString(Trim(dtMil1.Rows(0).Item("ds_contt")), "/", 2))
                                .AddWithValue("@DSCENDERECO", Trim(dtMil1.Rows(0).Item("ds_end")))
                                .AddWithValue("@INSCRICAOESTADUAL", Trim(dtMil1.Rows(0).Item("nr_doc2")))
                                .AddWithValue("@NROCEP", Trim(dtMil1.Rows(0).Item("nr_cep")))

                                ' An area code is only taken from a phone longer than eight
                                ' characters that starts with "0". It is everything before the
                                ' last eight characters, e.g. "01133334444" (iAux 11) gives "011".
                                If iAux > 8 AndAlso dtMil1.Rows(0).Item("nr_fone") <> String.Empty AndAlso _
                                    Trim(dtMil1.Rows(0).Item("nr_fone")).Substring(0, 1) = "0" Then ' nroDDD
                                    .AddWithValue("@NRODDD", Trim(dtMil1.Rows(0).Item("nr_fone").Substring(0, iAux - 8)))
                                Else
                                    .AddWithValue("@NRODDD", "")
                                End If

                                ' NroFone o tamanho é de 8 digito

                                If iAux > 8 Then
                                    ' The number is the last eight characters, "33334444" in the
                                    ' example above; phones of eight characters or fewer are sent
                                    ' whole.
                                    .AddWithValue("@NROFONE", Trim(dtMil1.Rows(0).Item("nr_fone").substring(iAux - 8, 8)))
                                Else
                                    .AddWithValue("@NROFONE", Trim(dtMil1.Rows(0).Item("nr_fone")))
                                End If

                                ' An empty state code is sent as DBNull rather than an empty
                                ' string.
                                If Not Trim(dtMil1.Rows(0).Item("cd_uf")) = String.Empty Then
                                    .AddWithValue("@CODUF", Trim(dtMil1.Rows(0).Item("cd_uf")))
                                Else
                                    .AddWithValue("@CODUF", DBNull.Value)
                                End If
                            End If
                            ' The billing date is added for every bank, with or without details.
                            .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))   'dta_ult_alteracao
                        End With

                        '***
                        Bancos = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                    Catch exSql As SqlException

                        ' Same handling as in ArquivoMagnetico: -1 and 0/-2 step IND back so the
                        ' bank is retried (its detail lookup runs again too), 2627 skips, and
                        ' other errors are reported.
                        Select Case exSql.Number

                            Case -1

                                Mensagem("BANCOS -->" & vbNewLine &
                                        "Cod_Banco = " & Trim(dtDbf.Rows(IND).Item("cd_bco")) & vbNewLine &
                                        "Mensagem : " & vbNewLine & _sMsgQueda & vbNewLine, True)

                                IND -= 1

                            Case 0, -2

                                ' A failed reconnect returns False before the account pass runs.
                                If Not Conectar("BANCOS") Then Return False

                                IND -= 1

                            Case 2627 'Se codigo já existe

                            Case Else

                                Mensagem("BANCOS -->" & vbNewLine &
                                        "Cod_Banco = " & Trim(dtDbf.Rows(IND).Item("cd_bco")) & vbNewLine &
                                        "Mensagem : " & vbNewLine & exSql.Message & vbNewLine & "Numero: " & exSql.Number, False)

                        End Select

                    Catch ex As Exception

                        Mensagem("BANCOS -->" & vbNewLine &
                                "Cod_Banco = " & Trim(dtDbf.Rows(IND).Item("cd_bco")) & vbNewLine &
                                "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)

                    End Try

                Next

                'Percorre todos os bancos do oracle
                For IND = 0 To dtDbf.Rows.Count - 1

                    ' This pass starts only after the write loop has gone over every bank. Only
                    ' codes beginning with "0" have accounts fetched.
                    If Trim(dtDbf.Rows(IND).Item("cd_bco")).Substring(0, 1) = "0" Then

                        dtConta = ClassDbf.Contas(Trim(dtDbf.Rows(IND).Item("cd_bco")))

                        If dtConta.Rows.Count > 0 Then

                            ' Contas receives this bank's account table; its result is not used.
                            Call Contas(dtConta)

                        End If

                    End If

                Next

            End If
        Catch ex As Exception

            ' Reached on failures outside the per-bank handling, including the account pass.
            Mensagem("ERRO BANCOS -->" & vbNewLine &
                    "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)

            '***
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Builds, without executing, the text for one dependent by joining two Inserir_Dependente
    ''' calls, "A" then "B", each followed by a line break. iCons is the running consumer code
    ''' shared with the caller: pass 0 on the first call to load it from the database. A Nothing row
    ''' gives an empty string. iCons is the second parameter here but the third in CadastraDepDep.
    ''' </summary>
    Private Function CadastraDep(drDep As DataRow, ByRef iCons As Integer, sCodCliente As String) As String

        Dim dtCons As New DataTable

        Dim sCodigo As New String("")
        Dim Cod_Consumidor As New String(String.Empty)

        Try

            CadastraDep = String.Empty

            If drDep Is Nothing Then Exit Function

            ' Thanks to AndAlso, the consumer-code query only runs while iCons is 0.
            oComando.CommandText = TorneRia.ComandoTxt.Codigo_Consumidor()
            dtCons = New DataTable
            Cod_Consumidor = String.Empty

            'Se ainda não passou por aqui, consulta a tabela no mil
            If iCons = 0 AndAlso _
                _sqlAdapter.GenericReadSql(dtCons, oComando, "Cons", Nothing, False) AndAlso _
                dtCons.Rows.Count > 0 Then

                ' The first call uses the queried code as is: CODIGO "150" gives this dependent
                ' 150 and sets iCons to 150.
                Cod_Consumidor = dtCons.Rows(0).Item("CODIGO")
                iCons = Convert.ToInt64(Cod_Consumidor)

            Else

                ' Later calls add one, so after 150 the next dependent gets 151; a first call
                ' whose read fails or returns nothing also lands here and yields 1.
                iCons += 1

                Cod_Consumidor = iCons

            End If

            If Cod_Consumidor = String.Empty Then

                '***
                CadastraDep = String.Empty

            Else
                With drDep
                    ' The dependent's own code is cd_depn with single quotes removed; when blank,
                    ' the consumer code is used instead.
                    If (.Item("cd_depn").ToString.Replace("'", "").Trim = String.Empty) Then
                        sCodigo = Cod_Consumidor
                    Else
                        sCodigo = .Item("cd_depn").ToString.Replace("'", "").Trim()
                    End If
                    ' An empty credit limit is written back into the caller's row as "0", so the
                    ' row is changed and Convert.ToDecimal below gets a number.
                    If (.Item("vl_limcr").ToString = String.Empty) Then
                        .Item("vl_limcr") = "0"
                    End If
                    ' Part "A" carries only the customer, consumer code, dependent type and
                    ' dependent code; the other positions are DBNull.
                    CadastraDep = CommandCnvsql.Inserir_Dependente("A", False, sCodCliente, Cod_Consumidor, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    .Item("tp_depn").ToString().Trim.Replace("'", ""), _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    sCodigo) & vbNewLine

                    ' Part "B" adds the consumer code again, the description, the credit limit as
                    ' Decimal and the record status. Text values lose single quotes, while st_reg
                    ' is only trimmed.
                    CadastraDep += CommandCnvsql.Inserir_Dependente("B", False, sCodCliente, Cod_Consumidor, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    DBNull.Value, _
                                                    .Item("tp_depn").ToString().Trim.Replace("'", ""), _
                                                    Cod_Consumidor, _
                                                    .Item("ds_depn").ToString.Trim.Replace("'", ""), _
                                                    DBNull.Value, _
                                                    Convert.ToDecimal(.Item("vl_limcr").ToString), _
                                                    DBNull.Value, _
                                                    .Item("st_reg").ToString.Trim(), _
                                                    sCodigo) & vbNewLine
                End With
            End If

        Catch exsql As SqlException

            ' SQL errors go to the caller unchanged; other errors are wrapped with an "Erro
            ' CadastraDep" prefix.
            Throw exsql

        Catch ex As Exception

            CadastraDep = String.Empty

            Throw New Exception("Erro CadastraDep" & vbNewLine & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Builds the single "B" text, with the True flag, for a dependent's dependent of customer
    ''' sCodCli, using the same ByRef counter as CadastraDep. Unlike CadastraDep, it looks up the
    ''' parent dependent's cod_consumidor and passes it in the position after the type. The new code
    ''' goes only in the fourth argument, and cd_depn1 is the last.
    ''' </summary>
    Private Function CadastraDepDep(drDep As DataRow, sCodCli As String, ByRef iCons As Integer) As String

        Dim dtCons As New DataTable

        Dim Cod_Consumidor As New String(String.Empty)
        Dim cod_cons As New String(String.Empty)

        Try

            CadastraDepDep = String.Empty

            If drDep Is Nothing Then Exit Function

            ' Same counter rule as CadastraDep: query only when iCons is 0, otherwise add one.
            oComando.CommandText = TorneRia.ComandoTxt.Codigo_Consumidor()
            dtCons = New DataTable

            'Se ainda não passou por aqui, consulta a tabela no mil
            If iCons = 0 AndAlso _
                _sqlAdapter.GenericReadSql(dtCons, oComando, "Cons", Nothing, False) AndAlso _
                dtCons.Rows.Count > 0 Then

                Cod_Consumidor = dtCons.Rows(0).Item("CODIGO")
                iCons = Convert.ToInt64(Cod_Consumidor)

            Else

                iCons += 1

                Cod_Consumidor = iCons

            End If

            dtCons = New DataTable
            ' This lookup reuses oComando, so it must come after the counter query has been read.
            ' It matches by customer and cd_depn.
            oComando.CommandText = CommandCnvsql.SelectDep(sCodCli, drDep.Item("cd_depn").ToString.Trim)
            If _sqlAdapter.GenericReadSql(dtCons, oComando, "Dep", Nothing, False) AndAlso _
                    dtCons.Rows.Count > 0 Then

                ' With no match, cod_cons stays an empty string and is passed as such.
                cod_cons = dtCons.Rows(0).Item("cod_consumidor")

            End If

            If Cod_Consumidor = String.Empty Then

                '***
                CadastraDepDep = String.Empty

            Else
                With drDep
                    ' The credit limit defaults to 0 inline, so unlike CadastraDep the caller's
                    ' row is left unchanged; the type is trimmed but keeps any quotes.
                    CadastraDepDep = CommandCnvsql.Inserir_Dependente("B", True, sCodCli, Cod_Consumidor, _
                                                   DBNull.Value, _
                                                   DBNull.Value, _
                                                   DBNull.Value, _
                                                   DBNull.Value, _
                                                   DBNull.Value, _
                                                   DBNull.Value, _
                                                   DBNull.Value, _
                                                   DBNull.Value, _
                                                   DBNull.Value, _
                                                   DBNull.Value, _
                                                   DBNull.Value, _
                                                   DBNull.Value, _
                                                   .Item("tp_depn").ToString().Trim, _
                                                   cod_cons, _
                                                   .Item("ds_depn").ToString.Trim.Replace("'", ""), _
                                                   DBNull.Value, _
                                                   Convert.ToDecimal(If(.Item("vl_limcr").ToString = String.Empty, "0", .Item("vl_limcr").ToString)), _
                                                   DBNull.Value, _
                                                   .Item("st_reg").ToString.Trim(), _
                                                   .Item("cd_depn1").ToString.Trim()) & vbNewLine
                End With
            End If

        Catch exsql As SqlException

            ' As in CadastraDep, SQL errors propagate unchanged, while others are wrapped with
            ' "Erro CadastraDepDep".
            Throw exsql

        Catch ex As Exception

            CadastraDepDep = String.Empty

            Throw New Exception("Erro CadastraDepDep" & vbNewLine & ex.Message)

        End Try

    End Function

End Class
