' Builds shared preparation pieces for sales and title handling: column layouts for product,
' client and dependent tables, field values read from the module's sNotaFiscal text, Yes/No
' authorization prompts, a filled Titulo record for SQL or TXT output, separators for SQL field
' lists, report query text, and the mapping from table field codes to clienteEnum.
' PreencheStruturaTitulo and SelectRelatorio read module-level state from publica (client and
' dependent rows, codes, date range) and ProPublicas.sCodLoja instead of taking it as parameters,
' so that state must be set before they run. MontaTabelas, Nota and StrToEnumCli turn errors into
' False, an empty string or a default enum value. PreencheStruturaTitulo and PrepararCampos
' rethrow errors with the routine name added to the message.
Option Explicit On
Option Infer Off

Imports System.Drawing.Printing
Imports System.Math
Imports System.Data.OleDb
Imports ZenreRa.ZenreRa
Imports Conexao.GenericCommand
Imports Almevik
Imports Auxiliares.Publicas
Imports System.Data.SqlClient
Imports TorneRia.LogOperacoes

Partial Public Module Publicas

    ''' <summary>
    ''' Adds three tables to the caller's DataSet, each with columns named by numeric codes;
    ''' DataColumnCollection.Add with only a name creates String columns. Returns True only when
    ''' every table and column was added. Any exception, such as a table name already in the DataSet
    ''' when this runs twice, gives False and leaves the set partly built.
    ''' </summary>
    Private Function MontaTabelas(ByRef dttabelas As DataSet) As Boolean
        Try
            dttabelas.Tables.Add("Produto")
            ' The table was added as "Produto" but is looked up as "produto"; DataTableCollection
            ' falls back to a case-insensitive match when only one table fits, so the lookup finds
            ' it.
            dttabelas.Tables("produto").Columns.Add("300-000")
            dttabelas.Tables("produto").Columns.Add("300-001")
            dttabelas.Tables("produto").Columns.Add("300-002")
            dttabelas.Tables("produto").Columns.Add("300-003")
            dttabelas.Tables("produto").Columns.Add("300-004")
            dttabelas.Tables("produto").Columns.Add("300-005")
            dttabelas.Tables("produto").Columns.Add("300-006")
            dttabelas.Tables("produto").Columns.Add("300-007")
            dttabelas.Tables("produto").Columns.Add("300-008")
            dttabelas.Tables("produto").Columns.Add("300-009")
            dttabelas.Tables("produto").Columns.Add("300-010")
            dttabelas.Tables("produto").Columns.Add("300-011")
            dttabelas.Tables("produto").Columns.Add("300-012")
            dttabelas.Tables("produto").Columns.Add("300-013")
            dttabelas.Tables("produto").Columns.Add("300-014")
            dttabelas.Tables("produto").Columns.Add("300-015")
            dttabelas.Tables("produto").Columns.Add("300-016")
            ' "300-999" comes after the unbroken run 300-000 to 300-016, giving 18 product columns
            ' in all.
            dttabelas.Tables("produto").Columns.Add("300-999")

            'Cliente'
            dttabelas.Tables.Add("Cliente")
            ' Client columns run from 500-001 to 500-049 with no gaps, 49 in all; StrToEnumCli
            ' turns names of this form into clienteEnum members.
            dttabelas.Tables("Cliente").Columns.Add("500-001")
            dttabelas.Tables("Cliente").Columns.Add("500-002")
            dttabelas.Tables("Cliente").Columns.Add("500-003")
            dttabelas.Tables("Cliente").Columns.Add("500-004")
            dttabelas.Tables("Cliente").Columns.Add("500-005")
            dttabelas.Tables("Cliente").Columns.Add("500-006")
            dttabelas.Tables("Cliente").Columns.Add("500-007")
            dttabelas.Tables("Cliente").Columns.Add("500-008")
            dttabelas.Tables("Cliente").Columns.Add("500-009")
            dttabelas.Tables("Cliente").Columns.Add("500-010")
            dttabelas.Tables("Cliente").Columns.Add("500-011")
            dttabelas.Tables("Cliente").Columns.Add("500-012")
            dttabelas.Tables("Cliente").Columns.Add("500-013")
            dttabelas.Tables("Cliente").Columns.Add("500-014")
            dttabelas.Tables("Cliente").Columns.Add("500-015")
            dttabelas.Tables("Cliente").Columns.Add("500-016")
            dttabelas.Tables("Cliente").Columns.Add("500-017")
            dttabelas.Tables("Cliente").Columns.Add("500-018")
            dttabelas.Tables("Cliente").Columns.Add("500-019")
            dttabelas.Tables("Cliente").Columns.Add("500-020")
            dttabelas.Tables("Cliente").Columns.Add("500-021")
            dttabelas.Tables("Cliente").Columns.Add("500-022")
            dttabelas.Tables("Cliente").Columns.Add("500-023")
            dttabelas.Tables("Cliente").Columns.Add("500-024")
            dttabelas.Tables("Cliente").Columns.Add("500-025")
            dttabelas.Tables("Cliente").Columns.Add("500-026")
            dttabelas.Tables("Cliente").Columns.Add("500-027")
            dttabelas.Tables("Cliente").Columns.Add("500-028")
            dttabelas.Tables("Cliente").Columns.Add("500-029")
            dttabelas.Tables("Cliente").Columns.Add("500-030")
            dttabelas.Tables("Cliente").Columns.Add("500-031")
            dttabelas.Tables("Cliente").Columns.Add("500-032")
            dttabelas.Tables("Cliente").Columns.Add("500-033")
            dttabelas.Tables("Cliente").Columns.Add("500-034")
            dttabelas.Tables("Cliente").Columns.Add("500-035")
            dttabelas.Tables("Cliente").Columns.Add("500-036")
            dttabelas.Tables("Cliente").Columns.Add("500-037")
            dttabelas.Tables("Cliente").Columns.Add("500-038")
            dttabelas.Tables("Cliente").Columns.Add("500-039")
            dttabelas.Tables("Cliente").Columns.Add("500-040")
            dttabelas.Tables("Cliente").Columns.Add("500-041")
            dttabelas.Tables("Cliente").Columns.Add("500-042")
            dttabelas.Tables("Cliente").Columns.Add("500-043")
            dttabelas.Tables("Cliente").Columns.Add("500-044")
            dttabelas.Tables("Cliente").Columns.Add("500-045")
            dttabelas.Tables("Cliente").Columns.Add("500-046")
            dttabelas.Tables("Cliente").Columns.Add("500-047")
            dttabelas.Tables("Cliente").Columns.Add("500-048")
            dttabelas.Tables("Cliente").Columns.Add("500-049")

            'Dependente'
            dttabelas.Tables.Add("Dependente")
            ' Dependent columns run from 600-001 to 600-026 with no gaps, 26 in all.
            dttabelas.Tables("Dependente").Columns.Add("600-001")
            dttabelas.Tables("Dependente").Columns.Add("600-002")
            dttabelas.Tables("Dependente").Columns.Add("600-003")
            dttabelas.Tables("Dependente").Columns.Add("600-004")
            dttabelas.Tables("Dependente").Columns.Add("600-005")
            dttabelas.Tables("Dependente").Columns.Add("600-006")
            dttabelas.Tables("Dependente").Columns.Add("600-007")
            dttabelas.Tables("Dependente").Columns.Add("600-008")
            dttabelas.Tables("Dependente").Columns.Add("600-009")
            dttabelas.Tables("Dependente").Columns.Add("600-010")
            dttabelas.Tables("Dependente").Columns.Add("600-011")
            dttabelas.Tables("Dependente").Columns.Add("600-012")
            dttabelas.Tables("Dependente").Columns.Add("600-013")
            dttabelas.Tables("Dependente").Columns.Add("600-014")
            dttabelas.Tables("Dependente").Columns.Add("600-015")
            dttabelas.Tables("Dependente").Columns.Add("600-016")
            dttabelas.Tables("Dependente").Columns.Add("600-017")
            dttabelas.Tables("Dependente").Columns.Add("600-018")
            dttabelas.Tables("Dependente").Columns.Add("600-019")
            dttabelas.Tables("Dependente").Columns.Add("600-020")
            dttabelas.Tables("Dependente").Columns.Add("600-021")
            dttabelas.Tables("Dependente").Columns.Add("600-022")
            dttabelas.Tables("Dependente").Columns.Add("600-023")
            dttabelas.Tables("Dependente").Columns.Add("600-024")
            dttabelas.Tables("Dependente").Columns.Add("600-025")
            dttabelas.Tables("Dependente").Columns.Add("600-026")

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads one value from the module's sNotaFiscal text. The value starts a fixed 8 characters
    ''' after the start of sCampo, whatever sCampo's length, and ends just before the next "|". For
    ''' example, if sCampo is found at index 10, the value begins at index 18.
    ''' </summary>
    Private Function Nota(ByVal sCampo As String) As String
        Try
            ' When sCampo does not occur, an empty string comes back without any substring work.
            If sNotaFiscal.IndexOf(sCampo) >= 0 Then
                Dim aux As String = String.Empty
                aux = sNotaFiscal.Substring(sNotaFiscal.IndexOf(sCampo) + 8, (sNotaFiscal.Length - (sNotaFiscal.IndexOf(sCampo) + 8)))
                ' When no "|" follows, IndexOf gives -1 and Substring throws. The catch then
                ' returns an empty string, so a missing delimiter looks the same to the caller as
                ' a missing field.
                Return aux.Substring(0, aux.IndexOf("|"))
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Asks the operator to authorise a case identified by a short code, such as "D" for a discount
    ''' above the configured one. Returns True only when Yes is clicked. A code not listed leaves
    ''' the message empty, so the function returns False without showing any dialog.
    ''' </summary>
    Private Function PedeAutorizacao(ByVal cFuncao As String) As Boolean

        Dim cMessage As String = String.Empty

        PedeAutorizacao = False

        Select Case cFuncao
            Case "B"
                cMessage = "Valor de Venda Supera Limite!"
            Case "D"
                cMessage = "Desconto Maior Que Configurado !"
            Case "L"
                cMessage = "Cliente Com Débitos Vencidos !"
            Case "CC"
                cMessage = "Cliente Inexistente, Usuário Não Autorizado a Cadastrar !"
            Case "CD"
                cMessage = "Dependente Não Localizado, Usuário Não Autorizado a Cadastrar !"
            Case "GE"
                cMessage = " Desconto Inválido, Usuário Não Autorizado a Dar Desconto !"
            Case "V"
                cMessage = " Cliente Com Data de Vencimento Menor Que Data Atual !"
        End Select

        ' ----- Só será apresentada uma MessageBox, se contiver alguma mensagem
        If cMessage.Trim = String.Empty Then Exit Function
        ' Chr(13) puts the "Autoriza ?" question on its own line below the reason.
        PedeAutorizacao = (MessageBox.Show(cMessage & Chr(13) & "Autoriza ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes)

    End Function

    ''' <summary>
    ''' Fills the caller's Titulo in place for the target chosen by modoString. "SQL" stores typed
    ''' values and DBNull; "TXT" stores text, with "000" for zero amounts and "?" placeholders.
    ''' tipoChar chooses the amounts: "E" takes the charge in dEncargoTit, "S" the balance in
    ''' dSaldoTit, and "T" the full payment with interest, surcharge and discount. Any other
    ''' modoString leaves oTitulo untouched.
    ''' </summary>
    Sub PreencheStruturaTitulo(ByRef oTitulo As Titulo,
                                    ByVal tipoChar As Char,
                                    ByVal TituloVendas As List(Of String),
                                    ByVal dDtaVenc As Object,
                                    ByVal dDtaGeracao As Object,
                                    ByVal bCheckOut As Boolean,
                                    ByVal dVlrPago As Decimal,
                                    ByVal dVlrEncargo As Decimal,
                                    ByVal dEncargoTit As Decimal,
                                    ByVal dSaldoTit As Decimal,
                                    ByVal dVlrJuros As Decimal,
                                    ByVal dVlrAcrescimo As Decimal,
                                    ByVal dVlrDesconto As Decimal,
                                    ByVal dVlrTotal As Decimal,
                                    ByVal modoString As String,
                                    ByVal sCodCaixa As String,
                                    Optional ByRef nroTitulo As String = "0",
                                    Optional ByVal cConvenio As Char = "O")
        'caso seja um header ser gravado em txt, CONSIDERA o modoString como TXT, e caso seja um header ser gravado em SQL, CONSIDERA 'modoString como SQL.
        Dim Venda As String = New String(String.Empty)
        ' Collects the sale numbers from TituloVendas, each followed by a space; Trim later drops
        ' the last space, so {"12","34"} gives "12 34".
        Dim Titulo As String = New String(String.Empty)
        Dim dt As New Auxiliares.Data

        Try


            Select Case modoString
                Case "SQL"
                    oTitulo.nroParcAtu = 1
                    oTitulo.flagCta = "R"
                    ' The client code seeds nroTitulo before GeraNroTitulo runs with it, and a
                    ' False result aborts the call with an exception. This branch has no Nothing
                    ' check on publica.oCliDataRow, so a missing row throws and the outer catch
                    ' rethrows it.
                    oTitulo.nroTitulo = publica.oCliDataRow("COD_CLIENTE")
                    If Not GeraNroTitulo(oTitulo.nroTitulo, Conexao.GenericCommand.GenericConnection) Then Throw New Exception("Não Foi Possível Gerar Número de Titulo !" & vbNewLine & " Função PreencheStruturaTitulo")
                    oTitulo.dtaVenc = dt.DToS(dDtaVenc)
                    ' A given generation date is joined with the current time from DToHS. Without
                    ' one, DToST formats the current moment on its own.
                    If dDtaGeracao IsNot Nothing Then
                        oTitulo.dtaGeracao = dDtaGeracao & " " & dt.DToHS(Date.Now)
                    Else
                        oTitulo.dtaGeracao = dt.DToST(Date.Now)
                    End If
                    oTitulo.dtaPgt = DBNull.Value
                    oTitulo.codCliente = publica.oCliDataRow("COD_CLIENTE")
                    oTitulo.valorPgt = 0
                    oTitulo.valorEncargo = 0
                    oTitulo.flagAtualizado = "N"
                    oTitulo.NroTituloGerado = DBNull.Value
                    ' cConvenio "O", the default, marks an ordinary sale. Any other value gives
                    ' status "Q" instead of "A", and caixa "CENTR" instead of sCodCaixa.
                    If cConvenio = "O" Then
                        oTitulo.Statustitulo = "A"
                    Else
                        oTitulo.Statustitulo = "Q"
                    End If
                    oTitulo.codLojaGeracao = ProPublicas.sCodLoja
                    If cConvenio <> "O" Then
                        oTitulo.codCaixa = "CENTR"
                    Else
                        oTitulo.codCaixa = sCodCaixa
                    End If
                    oTitulo.codEstTit = tipoChar
                    If TituloVendas IsNot Nothing Then
                        For Each Venda In TituloVendas
                            Titulo = Titulo & Venda & " "
                        Next
                    End If
                    ' The observation starts with a phrase for quitação or fechamento. Case "E"
                    ' wraps this phrase and "S" extends it, while "T" appends the caixa code or
                    ' replaces the whole text.
                    If bCheckOut Then
                        oTitulo.observacao = " na Quitação "
                    Else
                        oTitulo.observacao = " no Fechamento "
                    End If
                    Try
                        Select Case tipoChar
                            Case "E"
                                ' The dependent code is used when publica.sCodDependente is
                                ' non-empty; otherwise DBNull.
                                oTitulo.CodConsumidor = IIf(publica.sCodDependente <> String.Empty, publica.sCodDependente, DBNull.Value)
                                oTitulo.ValorJuros = 0
                                oTitulo.ValorAcrescimo = 0
                                oTitulo.ValorDesconto = 0
                                oTitulo.valorTotal = dEncargoTit
                                oTitulo.observacao = "Encargo Gerado " & oTitulo.observacao & " do Título/Venda : " & Titulo.Trim
                            Case "S"
                                oTitulo.CodConsumidor = IIf(publica.sCodDependente <> String.Empty, publica.sCodDependente, DBNull.Value)
                                oTitulo.ValorJuros = 0
                                oTitulo.ValorAcrescimo = 0
                                oTitulo.ValorDesconto = 0
                                Try
                                    ' For a balance title the paid amount is the sale total, while
                                    ' valorTotal holds the remaining balance.
                                    oTitulo.valorPgt = dVlrTotal
                                Catch ex As Exception
                                End Try
                                oTitulo.valorTotal = dSaldoTit
                                oTitulo.observacao = oTitulo.observacao & " Tít/Ven: " & Titulo.Trim
                            Case "T"
                                oTitulo.CodConsumidor = DBNull.Value
                                oTitulo.ValorJuros = dVlrJuros
                                oTitulo.ValorAcrescimo = dVlrAcrescimo
                                oTitulo.ValorDesconto = dVlrDesconto
                                oTitulo.valorTotal = dVlrTotal
                                oTitulo.valorPgt = dVlrTotal
                                ' For a convênio payment the observation is replaced outright, and
                                ' the store code "0000" overrides the ProPublicas.sCodLoja value
                                ' set above.
                                If cConvenio = "O" Then
                                    oTitulo.observacao &= sCodCaixa
                                Else
                                    oTitulo.observacao = "Central de Convênio"
                                    oTitulo.codLojaGeracao = "0000"
                                End If
                        End Select
                    Catch ex As Exception
                        ' In SQL mode, an error while filling amounts is shown to the user and
                        ' filling goes on; the TXT branch below ignores such errors without a
                        ' message.
                        MessageBox.Show(ex.Message)
                    Finally
                        ' This runs even when the amounts failed. An observation longer than 82
                        ' characters is passed through objSTR.PadL with width 82.
                        If oTitulo.observacao IsNot Nothing Then
                            If oTitulo.observacao.ToString.Length > 82 Then
                                oTitulo.observacao = Auxiliares.Publicas.objSTR.PadL(oTitulo.observacao, 82)
                            End If
                        End If
                    End Try
                Case "TXT"
                    ' "0", the default, means a new number is generated, seeded from the client
                    ' row when one exists. Any other text must be an integer string, since
                    ' Convert.ToInt32 throws otherwise.
                    If nroTitulo = "0" Then
                        If publica.oCliDataRow IsNot Nothing Then oTitulo.nroTitulo = publica.oCliDataRow("COD_CLIENTE")
                        If Not GeraNroTitulo(oTitulo.nroTitulo, Conexao.GenericCommand.GenericConnection) Then Throw New Exception("Não Foi Possível Gerar Número de Titulo !" & vbNewLine & " Função PreencheStruturaTitulo")
                    Else
                        oTitulo.nroTitulo = Convert.ToInt32(nroTitulo)
                    End If
                    ' TXT keeps the due and generation dates as given instead of converting them
                    ' through DToS. dDtaGeracao is joined unchecked, so Nothing becomes empty text
                    ' before the time.
                    oTitulo.dtaVenc = dDtaVenc
                    oTitulo.dtaGeracao = dDtaGeracao & " " & dt.DToHS(Date.Now)
                    oTitulo.dtaPgt = "?"
                    oTitulo.codCliente = publica.sCodCliente
                    oTitulo.valorPgt = "000"
                    oTitulo.valorEncargo = "000"
                    oTitulo.flagAtualizado = "N"
                    oTitulo.NroTituloGerado = "?"
                    oTitulo.Statustitulo = "A"
                    oTitulo.codLojaGeracao = ProPublicas.sCodLoja
                    oTitulo.codCaixa = sCodCaixa
                    oTitulo.codEstTit = tipoChar
                    If TituloVendas IsNot Nothing Then
                        For Each Venda In TituloVendas
                            Titulo = Titulo & Venda & " "
                        Next
                    End If
                    ' Type "T" gets no quitação or fechamento phrase, because its observation is
                    ' set to "?" below.
                    If tipoChar <> "T" Then
                        If bCheckOut Then
                            oTitulo.observacao = " na Quitação"
                        Else
                            oTitulo.observacao = " no Fechamento"
                        End If
                    End If
                    Try
                        Select Case tipoChar
                            Case "E"
                                oTitulo.CodConsumidor = IIf(publica.sCodDependente <> String.Empty, publica.sCodDependente, DBNull.Value)
                                oTitulo.ValorJuros = "000"
                                oTitulo.ValorAcrescimo = "000"
                                oTitulo.ValorDesconto = "000"
                                ' Amounts are written in cents, as the zeros above: the
                                ' format has no group separator and the decimal comma is
                                ' removed, so 1234.5 becomes "1234,50" and then "123450".
                                oTitulo.valorTotal = Format(dEncargoTit, "########0.00").Replace(",", String.Empty)
                                oTitulo.observacao = "Encargo Gerado " & oTitulo.observacao & " do Título/Venda : " & Titulo.Trim
                            Case "S"
                                oTitulo.CodConsumidor = IIf(publica.sCodDependente <> String.Empty, publica.sCodDependente, DBNull.Value)
                                oTitulo.ValorJuros = "000"
                                oTitulo.ValorAcrescimo = "000"
                                oTitulo.ValorDesconto = "000"
                                ' Uses the same cents format as the charge above: 50 becomes
                                ' "50,00" and then "5000". Dropping the comma assumes the current
                                ' culture writes decimals with a comma.
                                oTitulo.valorTotal = Format(dSaldoTit, "########0.00").Replace(",", String.Empty)
                                oTitulo.observacao = "Saldo Gerado " & oTitulo.observacao & " do Título/Venda : " & Titulo.Trim
                            Case "T"
                                oTitulo.CodConsumidor = "?"
                                ' Among the TXT titles, only "T" carries a payment date, which is
                                ' today's date formatted by DToS.
                                oTitulo.dtaPgt = dt.DToS(Now.Date)
                                oTitulo.ValorJuros = Format(dVlrJuros, "########0.00").Replace(",", String.Empty)
                                oTitulo.ValorAcrescimo = Format(dVlrAcrescimo, "########0.00").Replace(",", String.Empty)
                                oTitulo.ValorDesconto = Format(dVlrDesconto, "########0.00").Replace(",", String.Empty)
                                oTitulo.valorTotal = Format(dVlrTotal, "########0.00").Replace(",", String.Empty)
                                oTitulo.observacao = "?"
                        End Select
                    Catch ex As Exception
                    Finally
                        If oTitulo.observacao IsNot Nothing Then
                            If oTitulo.observacao.ToString.Length > 82 Then
                                oTitulo.observacao = Auxiliares.Publicas.objSTR.PadL(oTitulo.observacao, 82)
                            End If
                        End If
                    End Try
            End Select


        Catch ex As Exception
            ' Any failure, including a failed number generation, reaches the caller as a new
            ' exception whose message starts with the routine name.
            Throw New Exception("Erro PreencheStruturaTitulo - " & vbNewLine & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Handles ", " separators in a field list built one name at a time. "N" is called before the
    ''' next name is appended and adds ", " only when the list already has content, so the first
    ''' name gets no leading comma. "F" finishes the list by removing a trailing ", ". Any other
    ''' tipo changes nothing.
    ''' </summary>
    Private Sub PrepararCampos(ByRef sCampos As String, ByVal tipo As Char)

        ' ----- Função para preparação da string com os nomes dos campos visando diminuir erros nas instruções SQL
        Try
            Select Case tipo
                Case "N"
                    If sCampos <> String.Empty Then sCampos &= ", "
                Case "F"
                    ' Trimming needs more than three characters: "AB, " becomes "AB", but "A, " is
                    ' left as it is.
                    If (sCampos.Length > 3) Then
                        If sCampos.Substring(sCampos.Length - 2, 2) = ", " Then
                            sCampos = sCampos.Remove(sCampos.Length - 2, 2)
                        End If
                    End If
            End Select
        Catch ex As Exception
            Throw New Exception("Erro PrepararCampos - " & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Puts the query text for a report code into sSQL, starting from ComandoTxt.Relatorio for the
    ''' same code. For an unknown code it returns False and leaves sSQL unchanged. Parameters named
    ''' with @ get no values here, so the code that runs sSQL must supply them.
    ''' </summary>
    Private Function SelectRelatorio(ByVal sCodigoRelatorio As String,
                                     ByRef sSQL As String,
                                     ByRef oTela As IWin32Window) As Boolean

        ' ----- Rotina para criastrução dos SELECT's dos relatórios
        Dim oMsg As New Auxiliares.SMessages

        With oMsg
            Select Case sCodigoRelatorio
                Case "PRA101"
                    sSQL = ComandoTxt.Relatorio("PRA101")
                Case "PRA102"
                    sSQL = ComandoTxt.Relatorio("PRA102")
                    ' A Date compared with Nothing is compared with its default value, so each
                    ' bound is added only when publica.dateDe or dateAte has been set. The added
                    ' text begins with AND, so the base query must already contain a WHERE clause.
                    If publica.dateDe <> Nothing Then
                        sSQL &= " AND TB_VENDAS.DTA_HRA_VENDA >= @SDATAINICIO " ' Campo DTA_HRA_VENDA usado para considerar também a hora da venda
                    End If
                    If publica.dateAte <> Nothing Then
                        sSQL &= " AND TB_VENDAS.DTA_HRA_VENDA <= @SDATAFIM " ' Campo DTA_HRA_VENDA usado para considerar também a hora da venda
                    End If
                    sSQL &= " ORDER BY  TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"
                ' This case matches only the code written with a leading space, and the same text
                ' is the key passed to ComandoTxt.Relatorio.
                Case " PRA103" ' Consulta de Compras
                    sSQL = ComandoTxt.Relatorio(" PRA103")
                    ' These fragments carry no WHERE or leading AND, so the base text must end
                    ' where a condition can begin. The consumer filter ends in "AND ", and the
                    ' status filter that always follows completes the condition.
                    If publica.oDepDataRow IsNot Nothing AndAlso GetValueDBNull(publica.oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                        sSQL &= "TB_DADOS_VENDAS.COD_CONSUMIDOR = @CODCONSUMIDOR AND "
                    End If
                    ' Yes widens the status filter to four parameters so settled sales are
                    ' included; No keeps two. This prompt, shown with oTela as owner, is the only
                    ' use of oMsg.
                    If .SvMsgBox("Atenção", "Apresenta Vendas Quitadas?", MessageBoxIcon.Question, MsgBoxResult.Yes & ";" & MsgBoxResult.No & ";", "&Sim;&Não;", oTela, DialogResult.None, ContentAlignment.MiddleCenter) = DialogResult.Yes Then
                        sSQL &= "TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO IN (@status1, @status2, @status3, @status4) "
                    Else
                        sSQL &= "TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO IN (@status1, @status2) "
                    End If

                    sSQL &= "ORDER BY TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, TB_DADOS_VENDAS.COD_CONSUMIDOR, TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, TB_ITENS_MOVIMENTACAO.DSC_PRODUTO"
                Case "PRA104"
                    sSQL = ComandoTxt.Relatorio("PRA104")
                Case "PRA105"
                    sSQL = ComandoTxt.Relatorio("PRA105")
                Case "PRA106"
                    sSQL = ComandoTxt.Relatorio("PRA106")
                Case Else
                    Return False
            End Select
        End With
        Return True

    End Function

    ''' <summary>
    ''' Converts a column name such as "500-001" into the enum name "tp500_001" and parses it. A
    ''' name with no matching member, or any other parse error, gives clienteEnum.tp999_999.
    ''' </summary>
    Public Function StrToEnumCli(campoString As String) As clienteEnum
        Try

            '  ----- Troca o simbolo '-' do nome do campo da tabela por uma '_' 
            ' adicionando o prefixo "tp" no inicio, para corresponder com o nome da enumeração
            campoString = "tp" & campoString.Replace("-", "_")
            Return [Enum].Parse(GetType(clienteEnum), campoString)
        Catch ex As Exception
            ' ----- retorna nulo caso a string nao corresponda com nehum nome de enum
            Return clienteEnum.tp999_999
        End Try
    End Function
End Module
