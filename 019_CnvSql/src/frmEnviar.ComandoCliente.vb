' Builds and runs SQL commands that copy legacy customer rows and check-consultation codes into
' the target database, working through the form's shared oComando, drEmpresa and _sqlAdapter.
' ComandoCliente fills oComando with a customer insert batch and binds all of its parameters from
' one source DataRow, but it does not execute the command itself. The batch gains dependent
' inserts when bCliente is False, and an email insert when the contact field holds an address.
' ConsCheque walks the "cd_cec" rows one at a time. For each row it looks up the code for the
' store, then updates or inserts and executes at once, retrying the same row after connection
' errors.
Imports CnvSql.ClassDbf
Imports CnvSql.CommandCnvsql
Imports System.Data.SqlClient
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports TorneRia
Imports Almevik

Partial Public Class frmEnviar
    Inherits Form

    '-- Geral --


    Private Sub ComandoCliente(ByVal drCliente As DataRow, ByVal sCodCons As String, ByVal bCliente As Boolean)
        Dim sFone As String = New String("")
        Dim sDDD As String = New String("")
        ' sEmail stays empty unless DS_CONTT passes the address check further down, and that alone
        ' decides whether the email insert joins the batch.
        Dim sEmail As String = New String("")

        Try

            ' The text is replaced rather than appended, and the parameters are cleared below, so
            ' whatever oComando held before is discarded and the batch is rebuilt for each
            ' customer.
            oComando.CommandText = InsertCliente() & vbCrLf

            If bCliente = False Then
                ' The two dependent statements go into the same batch text. Every parameter below
                ' is bound whether or not they are present, so all statements share one parameter
                ' collection.
                oComando.CommandText += ComandoTxt.Inserir_Dependente("A") & vbCrLf & ComandoTxt.Inserir_Dependente("B") & vbCrLf
            End If

            With oComando.Parameters
                .Clear()
                .AddWithValue("@FLGPBM", "N")
                ' CD_CLI is bound under several names (@COD_CLIENTE, @CODCLIENTE, @SENHA, @CODCLI,
                ' @DEPE), so each statement in the batch can use its own name for the same value.
                .AddWithValue("@COD_CLIENTE", Trim(drCliente("CD_CLI")))
                ' COLUNA = CD_CLI, TIPO = C, TAMANHO = 9 
                .AddWithValue("@CODCLIENTE", Trim(drCliente("CD_CLI")))
                ' COLUNA = DS_RAZSC, TIPO = C, TAMANHO = 50 
                .AddWithValue("@RAZAO_SOCIAL", Trim(CStr(drCliente("DS_RAZSC"))).Replace("'", ""))
                ' COLUNA = NR_CGCPF, TIPO = C, TAMANHO = 14 
                .AddWithValue("@CNPJ_CPF", Trim(CStr(drCliente("NR_CGCPF"))))
                ' COLUNA = DS_FANTA, TIPO = C, TAMANHO = 25 
                .AddWithValue("@NOME_FANTASIA", Trim(CStr(drCliente("DS_FANTA"))).Replace("'", ""))
                ' COLUNA = NR_CEP, TIPO = C, TAMANHO = 10 
                .AddWithValue("@NRO_CEP", Trim(CStr(drCliente("NR_CEP"))).Replace("-", "").Replace(".", ""))
                ' COLUNA = DS_END, TIPO = C, TAMANHO = 40 
                .AddWithValue("@NOME_LOGRADOURO", Trim(CStr(drCliente("DS_END"))).Replace("'", ""))
                ' No source column is read for the building number, so it is always sent as NULL.
                .AddWithValue("@NRO_IMOVEL", DBNull.Value)
                ' COLUNA = DS_COMPL, TIPO = C, TAMANHO = 20 
                .AddWithValue("@COMPLEMENTO", Trim(CStr(drCliente("DS_COMPL"))).Replace("'", ""))
                ' COLUNA = DS_BAIR, TIPO = C, TAMANHO = 20 
                .AddWithValue("@BAIRRO", Trim(CStr(drCliente("DS_BAIR"))).Replace("'", ""))
                ' COLUNA = DS_MUNIC, TIPO = C, TAMANHO = 25 
                .AddWithValue("@MUNICIPIO", Trim(CStr(drCliente("DS_MUNIC"))).Replace("'", ""))
                ' COLUNA = CD_UF, TIPO = C, TAMANHO = 2
                If Trim(CStr(drCliente("CD_UF"))) <> String.Empty Then
                    ' A blank state code becomes NULL rather than an empty string.
                    .AddWithValue("@UF", Trim(CStr(drCliente("CD_UF"))))
                Else
                    .AddWithValue("@UF", DBNull.Value)
                End If
                .AddWithValue("@PAIS", "BRASIL")
                ' COLUNA = NR_DOC2, TIPO = C, TAMANHO = 20 
                .AddWithValue("@INSC_ESTADUAL", Trim(CStr(drCliente("NR_DOC2"))).Replace("'", ""))
                .AddWithValue("@COD_TIPO_DOCUMENTO", 1)
                ' COLUNA = NR_DOC, TIPO = C, TAMANHO = 15 
                .AddWithValue("@NRO_DOCUMENTO", Trim(drCliente("NR_DOC")))
                .AddWithValue("@COD_GRUPO", DBNull.Value)
                ' COLUNA = CD_SETOR, TIPO = C, TAMANHO = 4 
                .AddWithValue("@COD_SETOR", VerificaSetor(Trim(drCliente("CD_SETOR")).Replace("'", "")))
                ' COLUNA = tp_cli, TIPO = C, TAMANHO = 2 

                Select Case Trim(drCliente("tp_cli")).ToUpper
                    ' After Trim and ToUpper, "CC"→3, "CN"→4 and "RE"→2. "NO" and any other value
                    ' fall to 1. For example, " re " becomes "RE" and maps to 2.
                    Case "CC"
                        .AddWithValue("@COD_TIPO_CLIENTE", 3)
                    Case "CN"
                        .AddWithValue("@COD_TIPO_CLIENTE", 4)
                    Case "NO"
                        .AddWithValue("@COD_TIPO_CLIENTE", 1)
                    Case "RE"
                        .AddWithValue("@COD_TIPO_CLIENTE", 2)
                    Case Else
                        .AddWithValue("@COD_TIPO_CLIENTE", 1)
                End Select
                ' A blank ST_REG defaults to "A". @BLOQUEIO, further down, receives the trimmed
                ' ST_REG as is, blank included.
                If Trim(drCliente("ST_REG")) = String.Empty Then
                    .AddWithValue("@STATUS_CLIENTE", "A")
                Else
                    .AddWithValue("@STATUS_CLIENTE", Trim(drCliente("ST_REG")))
                End If

                ' COLUNA = DT_VENC, TIPO = D, TAMANHO = 8 
                If Trim(drCliente("DT_VENC")) <> String.Empty AndAlso objAUX.TestData(oData.SToD(CStr(drCliente("DT_VENC")))) = True Then
                    .AddWithValue("@DTA_VENCIMENTO", oData.SToD(Trim(CStr(drCliente("DT_VENC")))))
                Else
                    .AddWithValue("@DTA_VENCIMENTO", DBNull.Value)
                End If
                ' COLUNA = NR_CARENC, TIPO = N, TAMANHO = 3 
                .AddWithValue("@DIAS_CARENCIA", Val(drCliente("NR_CARENC")))
                .AddWithValue("@PERCT_FATURA", 100)
                ' COLUNA = PC_DSC, TIPO = N, TAMANHO = 6 
                If Trim(drCliente("PC_DSC")) <> String.Empty Then
                    ' Each numeric field (PC_DSC, PC_ACRESC, PC_ENCG, VL_LIMCR, NR_BKPINF, PC_CMS)
                    ' goes through Convert.ToDecimal when non-blank and becomes 0 when blank. A
                    ' non-numeric value throws, and the catch reports it with the customer code.
                    .AddWithValue("@DESCONTO", Convert.ToDecimal(drCliente("PC_DSC")))
                Else
                    .AddWithValue("@DESCONTO", 0)
                End If
                ' COLUNA = id_acucli, TIPO = C, TAMANHO = 3 
                If drCliente("id_acucli").ToString.Trim <> String.Empty Then
                    ' The three discount codes (id_acucli, id_dsc, id_forca) are sent trimmed, or
                    ' NULL when blank.
                    .AddWithValue("@COD_TIPO_DESCONTO", drCliente("id_acucli").ToString.Trim)
                Else
                    .AddWithValue("@COD_TIPO_DESCONTO", DBNull.Value)
                End If
                ' COLUNA = id_dsc, TIPO = C, TAMANHO = 3 
                If drCliente("id_dsc").ToString.Trim <> String.Empty Then
                    .AddWithValue("@COD_LIMITADOR_DESCONTO", drCliente("id_dsc").ToString.Trim)
                Else
                    .AddWithValue("@COD_LIMITADOR_DESCONTO", DBNull.Value)
                End If
                ' COLUNA = id_forca, TIPO = C, TAMANHO = 3 
                If drCliente("id_forca").ToString.Trim <> String.Empty Then
                    .AddWithValue("@COD_SOBREPOSICAO_DESCONTO", drCliente("id_forca").ToString.Trim)
                Else
                    .AddWithValue("@COD_SOBREPOSICAO_DESCONTO", DBNull.Value)
                End If
                .AddWithValue("@COD_PROMOCAO", DBNull.Value)
                ' COLUNA = PC_ACRESC, TIPO = N, TAMANHO = 6 
                If Trim(drCliente("PC_ACRESC")) <> String.Empty Then
                    .AddWithValue("@JUROS_DIA", Convert.ToDecimal(drCliente("PC_ACRESC")))
                Else
                    .AddWithValue("@JUROS_DIA", 0)
                End If
                ' COLUNA = PC_ENCG, TIPO = N, TAMANHO = 6 
                If Trim(drCliente("PC_ENCG")) <> String.Empty Then
                    .AddWithValue("@ENCARGOS", Convert.ToDecimal(drCliente("PC_ENCG")))
                Else
                    .AddWithValue("@ENCARGOS", 0)
                End If
                ' COLUNA = ID_LIMCR, TIPO = C, TAMANHO = 1 
                .AddWithValue("@FLAG_LIMITE_CREDITO", Trim(drCliente("ID_LIMCR")))
                ' COLUNA = VL_LIMCR, TIPO = N, TAMANHO = 9 
                If Trim(drCliente("VL_LIMCR")) <> String.Empty Then
                    .AddWithValue("@VLR_LIMITE_CREDITO", Convert.ToDecimal(drCliente("VL_LIMCR")))
                Else
                    .AddWithValue("@VLR_LIMITE_CREDITO", 0)
                End If
                ' COLUNA = ID_CORR, TIPO = C, TAMANHO = 1 
                .AddWithValue("@FLAG_VALOR_CORRIGIDO", Trim(drCliente("ID_CORR")))
                ' COLUNA = ID_TKDEB, TIPO = C, TAMANHO = 1 
                .AddWithValue("@FLAG_DEBITO_CUPOM", Trim(drCliente("ID_TKDEB")))
                ' COLUNA = NR_BKPINF, TIPO = N, TAMANHO = 3 
                If Trim(drCliente("NR_BKPINF")) <> String.Empty Then
                    .AddWithValue("@DIAS_BACKUP", Convert.ToDecimal(drCliente("NR_BKPINF")))
                Else
                    .AddWithValue("@DIAS_BACKUP", 0)
                End If
                ' COLUNA = CD_VEND, TIPO = C, TAMANHO = 4 
                .AddWithValue("@COD_RESPONSAVEL", Trim(drCliente("CD_VEND")))
                ' COLUNA = PC_CMS, TIPO = N, TAMANHO = 6 
                If Trim(drCliente("PC_CMS")) <> String.Empty Then
                    .AddWithValue("@COMISSAO_VENDA", Convert.ToDecimal(drCliente("PC_CMS")))
                Else
                    .AddWithValue("@COMISSAO_VENDA", 0)
                End If

                .AddWithValue("@COMISSAO_ENTREGA", 0)
                ' COLUNA = ID_TKSIM, TIPO = C, TAMANHO = 1 
                .AddWithValue("@FLAG_TICKET_SIMPLIFICADO", Trim(drCliente("ID_TKSIM")))

                ' COLUNA = CD_CLI, TIPO = C, TAMANHO = 9 
                .AddWithValue("@SENHA", Trim(drCliente("CD_CLI")))
                ' COLUNA = NR_FONE, TIPO = C, TAMANHO = 15 
                sFone = Trim(CStr(drCliente("NR_FONE")))
                ' Only parentheses, hyphens and dots are removed. Inner spaces stay and count
                ' toward the length tests below.
                sFone = sFone.Replace("(", "").Replace(")", "").Replace("-", "").Replace(".", "").Trim()
                ' The digit count decides the area-code split. Here are four traced cases.
                ' "(11)3456-7890" becomes "1134567890", 10 digits, so DDD "11" and phone
                ' "34567890". "11912345678" has 11 digits with no leading zero, so DDD "11" and
                ' phone "912345678". "01134567890" has 11 digits starting with 0, so DDD "011" and
                ' phone "34567890". An 8- or 9-digit number, or any other shorter length, keeps no
                ' DDD.
                If sFone.Length = 8 OrElse sFone.Length = 9 Then
                    sDDD = String.Empty
                ElseIf sFone.Length = 10 Then
                    sDDD = sFone.Substring(0, 2)
                    sFone = sFone.Substring(2, sFone.Length - 2)
                ElseIf sFone.Length = 11 AndAlso Not sFone.StartsWith("0") Then
                    sDDD = sFone.Substring(0, 2)
                    sFone = sFone.Substring(2, sFone.Length - 2)
                ElseIf sFone.Length >= 11 Then
                    sDDD = sFone.Substring(0, 3)
                    sFone = sFone.Substring(3, sFone.Length - 3)
                Else
                    sDDD = String.Empty
                End If
                ' The split values go to @NRO_FONE and @NRO_DDD, while @FONE later receives the
                ' raw trimmed NR_FONE.
                .AddWithValue("@NRO_FONE", sFone)
                .AddWithValue("@NRO_DDD", sDDD)
                .AddWithValue("@NRO_FAX", Trim(drCliente("NR_FAX")))
                .AddWithValue("@NRO_CELULAR", Trim(drCliente("NR_CEL")))
                ' COLUNA = DT_NASC, TIPO = D, TAMANHO = 8 
                If Trim(drCliente("DT_NASC")) <> String.Empty AndAlso objAUX.TestData(oData.SToD(CStr(drCliente("DT_NASC")))) = True Then
                    .AddWithValue("@DTA_NASCIMENTO", oData.SToD(Trim(CStr(drCliente("DT_NASC")))))
                Else
                    .AddWithValue("@DTA_NASCIMENTO", DBNull.Value)
                End If
                .AddWithValue("@FLAG_GERA_COD_DEPENDENTE", "S")
                ' COLUNA = CD_CLIREL, TIPO = C, TAMANHO = 3 
                .AddWithValue("@COD_EXTERNO", Trim(drCliente("CD_CLIREL")))

                .AddWithValue("@CODCLI", Trim(drCliente("CD_CLI")))
                .AddWithValue("@CODCONS", sCodCons)
                ' The registration date comes from the company row drEmpresa, not from the
                ' customer row.
                .AddWithValue("@DTACAD", drEmpresa("DTA_FATURAMENTO"))
                ' This second address group keeps apostrophes, unlike @NOME_LOGRADOURO and the
                ' others above, which strip them.
                .AddWithValue("@ENDERECO", Trim(CStr(drCliente("DS_END"))))
                .AddWithValue("@NUMERO", DBNull.Value)
                .AddWithValue("@COMPL", Trim(CStr(drCliente("DS_COMPL"))))
                .AddWithValue("@BAIR", Trim(CStr(drCliente("DS_BAIR"))))
                .AddWithValue("@ESTADO", DBNull.Value)
                .AddWithValue("@MUN", Trim(CStr(drCliente("DS_MUNIC"))))

                ' Take "01310-100" as an example. @NRO_CEP keeps the string "01310100", but @CEP
                ' becomes the Int64 1310100, so the leading zero is lost in the numeric copy.
                If Trim(CStr(drCliente("NR_CEP"))) <> String.Empty Then
                    ' The CEP value, without "-" and ".", must convert to Int64. If it does not,
                    ' the record fails and is reported through the catch below.
                    .AddWithValue("@CEP", Convert.ToInt64(Trim(CStr(drCliente("NR_CEP"))).Replace("-", "").Replace(".", "")))
                Else
                    .AddWithValue("@CEP", DBNull.Value)
                End If

                .AddWithValue("@FONE", Trim(CStr(drCliente("NR_FONE"))))
                .AddWithValue("@CPF", Trim(CStr(drCliente("NR_CGCPF"))))
                .AddWithValue("@GRUPO", DBNull.Value)
                .AddWithValue("@SETOR", DBNull.Value)
                .AddWithValue("@DTAGEN", DBNull.Value)
                .AddWithValue("@TIPO", DBNull.Value)
                .AddWithValue("@CODCONSREL", sCodCons)

                .AddWithValue("@CONSUMIDOR", Trim(CStr(drCliente("DS_FANTA"))).Replace("'", ""))
                .AddWithValue("@TIPOCONSUMIDOR", "")
                .AddWithValue("@VLRLIMITE", 0)
                .AddWithValue("@OBSERVACAO", DBNull.Value)

                .AddWithValue("@BLOQUEIO", Trim(CStr(drCliente("ST_REG"))))

                .AddWithValue("@DEPE", Trim(drCliente("CD_CLI")))
                'EMAIL
                If Trim(drCliente("DS_CONTT")) <> String.Empty Then
                    ' The address is accepted only when "@" appears after the first character.
                    ' "a@b" qualifies, while "@b" (index 0) and a value with no "@" (index -1) do
                    ' not. An accepted value is cut to its first 50 characters.
                    If Trim(drCliente("DS_CONTT")).IndexOf("@") > 0 Then
                        sEmail = Trim(drCliente("DS_CONTT"))
                        If sEmail.Length > 50 Then
                            sEmail = sEmail.Substring(0, 50)
                        End If
                    End If
                End If
                ' When DT_EXC is blank or fails the date test, the inclusion date falls back to
                ' the company's billing date instead of NULL.
                If Trim(drCliente("DT_EXC")) <> String.Empty AndAlso objAUX.TestData(oData.SToD(CStr(drCliente("DT_EXC")))) = True Then
                    .AddWithValue("@DTA_INCLUSAO", oData.SToD(Trim(CStr(drCliente("DT_EXC")))))
                Else
                    .AddWithValue("@DTA_INCLUSAO", drEmpresa("DTA_FATURAMENTO"))
                End If

                ' The email statement goes at the end of the batch, and its three parameters are
                ' added only here. They exist in the collection only when that statement is
                ' present.
                If sEmail <> String.Empty Then
                    oComando.CommandText += Inserir_Email()
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    .AddWithValue("@NOMECONTATO", sEmail)
                    .AddWithValue("@DSCCONTATO", "EMAIL")
                End If
            End With

        Catch ex As Exception

            ' Any failure is rethrown as a new exception carrying the method name, the customer
            ' code when the row exists, and the original message text.
            If Not drCliente Is Nothing Then
                Throw New Exception("ComandoCliente" & vbCrLf _
                & " Cliente: " & Trim(drCliente("CD_CLI")) & vbCrLf _
                                    & ex.Message)
            Else
                Throw New Exception("ComandoCliente" & vbCrLf _
                & ex.Message)
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Returns the result of the last executed row, so an earlier row's failure is overwritten by
    ''' later successes. With no rows it returns the default False. It returns False only when the
    ''' outer catch runs.
    ''' </summary>
    Private Function ConsCheque() As Boolean
        Dim tbChequeT47 As New DataTable
        Dim oChequeApo As New DataTable
        Try
            MostrarNatela("Consulta Cheque", 0, 0)
            ' Each returned row supplies tp_tab as the code, ds_tab as the description and cd_aux1
            ' as the status.
            tbChequeT47 = BuscaTabdiv("cd_cec", String.Empty)
            oComando.CommandText = String.Empty

            ' The catch blocks lower i to retry a row. Next then brings the counter back to the
            ' same index.
            For i = 0 To tbChequeT47.Rows.Count - 1
                ' Progress is reported as the current index against Count - 1.
                MostrarNatela("Consulta Cheque", tbChequeT47.Rows.Count - 1, i)
                Try
                    ' A fresh table is used per row, so rows found for an earlier code cannot make
                    ' this code look existing.
                    oChequeApo = New DataTable

                    'CONSULTA PARA VERIFICAR SE JA EXISTE
                    oComando.CommandText = StringConexao.SelectConsultaCheque()
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODCONSULTACHEQUE", Trim(tbChequeT47.Rows(i)("tp_tab")))
                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA").trim)
                    End With

                    ' The update is chosen only when the read succeeds and returns at least one
                    ' row. A failed read falls through to the insert.
                    If _sqlAdapter.GenericReadSql(oChequeApo, oComando, "ConsultaCheque", Nothing, False) AndAlso oChequeApo.Rows.Count > 0 Then
                        oComando.CommandText = StringConexao.ConsultaChequeUpdate()
                    Else
                        oComando.CommandText = StringConexao.InsertConsultaCheque()
                    End If

                    ' The lookup bound only code and store, so the parameters are rebuilt with the
                    ' full field set the update or insert statement uses.
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODCONSULTACHEQUE", Trim(tbChequeT47.Rows(i)("tp_tab")))
                        .AddWithValue("@DSCCONSULTACHEQUE", Trim(tbChequeT47.Rows(i)("ds_tab")))
                        .AddWithValue("@STATUSCONSULTACHEQUE", Trim(tbChequeT47.Rows(i)("cd_aux1")))
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA").trim)
                    End With

                    ' Each row is executed on its own immediately, unlike ComandoCliente, which
                    ' only prepares its batch.
                    ConsCheque = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch ex As SqlException
                    ' For number -1, the _sMsgQueda text is shown and the row is retried. For 0 or
                    ' -2, Conectar is called and the row is retried; if reconnecting fails, the
                    ' function exits with whatever ConsCheque holds. Number 2627 is passed over
                    ' silently, and any other number is reported.
                    If ex.Number = -1 Then
                        Mensagem("CONSULTA CHEQUE -->" & vbCrLf & "Cod_Consulta_Cheque = " & Trim(tbChequeT47.Rows(i)("tp_tab")) & vbCrLf & "Mensagem : " & vbCrLf & _sMsgQueda & vbCrLf, True)
                        i = i - 1
                    ElseIf ex.Number = 0 OrElse ex.Number = -2 Then
                        If Not Conectar("CONSULTA CHEQUE") Then Exit Function
                        i = i - 1
                    ElseIf ex.Number <> 2627 Then
                        Mensagem("CONSULTA CHEQUE -->" & vbCrLf & "Cod_Consulta_Cheque = " & Trim(tbChequeT47.Rows(i)("tp_tab")) & vbCrLf & "Mensagem : " & vbCrLf & ex.Message & vbCrLf & "Numero: " & ex.Number, False)
                    End If
                Catch ex As Exception
                    ' Non-SQL errors are reported with the check code, and the loop moves on to
                    ' the next row.
                    Mensagem("CONSULTA CHEQUE -->" & vbCrLf & "Cod_Consulta_Cheque = " & Trim(tbChequeT47.Rows(i)("tp_tab")) & vbCrLf & "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
                End Try
            Next

        Catch ex As Exception
            ' This catch covers failures outside the per-row handling, such as loading the source
            ' table, and makes the function return False.
            Mensagem("ERRO CONSULTA CHEQUE -->" & vbCrLf & "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
            Return False
        End Try
    End Function

End Class
