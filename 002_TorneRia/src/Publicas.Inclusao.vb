' Builds outgoing text records and client rows. GravaTxtAtuVda and GravaTxtVdaTitulo format sale
' fields into separator-delimited, fixed-width lines appended to an open FileStream through
' osFile. IncluirProdutos appends one tagged record for a DataTable row to a caller-owned string
' through AddInTxt. InsertCli and InsertObsCli fill parameterized commands on a caller-supplied
' connection and run them through GenericSql. Shared module state (cstSepEnv, objSTR, osFile,
' oLoja, drEmpresa, ProPublicas.sUser) must already be set before any of these is called.
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports Auxiliares.Publicas

Partial Module Publicas

    ''' <summary>
    ''' Grava a Tabela de Vendas no txt em forma de vetor 
    ''' </summary>
    Public Function GravaTxtAtuVda(ByVal ListaVenda As Venda,
                              ByVal sFunc As String,
                              ByVal fs As IO.FileStream) As Boolean
        ' The result starts False and becomes True only after AddText returns. Any exception while
        ' padding or writing is swallowed, so the Boolean is the only failure signal the caller
        ' gets.
        GravaTxtAtuVda = False

        Dim s As New Auxiliares.SStrings
        Dim vAux As New Auxiliares.Auxiliar
        Try
            ' Each line is "A" plus sFunc, then six fixed-width fields, each preceded by
            ' cstSepEnv, then a trailing cstSepEnv and CRLF. Example: widths 10, 7, 7, 17, 4 and 1
            ' give 46 field characters plus seven separators.
            osFile.AddText(fs, ("A" + sFunc) & _
                         cstSepEnv & objSTR.PadL(GetValueNothing(ListaVenda.sCodConsumidor, "?"), 10, " "c) & _
                         cstSepEnv & objSTR.PadL(GetValueNothing(ListaVenda.sCodCliente, "?"), 7, " "c) & _
                         cstSepEnv & objSTR.PadR(GetValueNothing(ListaVenda.sNroVenda, "?"), 7, " "c) & _
                         cstSepEnv & objSTR.PadL(GetValueNothing(ListaVenda.sDtaHraVenda, "?"), 17, " "c) & _
                         cstSepEnv & objSTR.PadL(GetValueNothing(ListaVenda.sCodLoja, "?"), 4, " "c) & _
                         cstSepEnv & objSTR.PadL(GetValueNothing(ListaVenda.sStatusVenda, "?"), 1, " "c) & _
                         cstSepEnv & vbCrLf)

            GravaTxtAtuVda = True
        Catch ex As Exception
            GravaTxtAtuVda = False
        End Try
    End Function

    ''' <summary>
    ''' Writes one line per sale in Vendas.NVda. Each line mixes per-sale fields with the
    ''' title-level sNroTitulo and sDtaGeracaoTitulo, which repeat on every line. An empty NVda
    ''' writes nothing and still returns True.
    ''' </summary>
    Public Function GravaTxtVdaTitulo(ByVal Vendas As VdaTitulo,
                                      ByVal sFunc As String,
                                      ByVal fs As IO.FileStream) As Boolean

        GravaTxtVdaTitulo = False
        Dim s As New Auxiliares.SStrings
        Dim vAux As New Auxiliares.Auxiliar
        ' The Try surrounds the whole loop. A failure on sale i leaves the lines for sales 0 to
        ' i-1 already in the file, yet the function returns False.
        Try
            For i As Integer = 0 To Vendas.NVda.Count - 1
                ' Seven fields with widths 10, 7, 10, 17, 4, 7 and 17 give 72 characters plus
                ' eight separators after the "A"+sFunc prefix. Here sNroVenda is padded with PadL
                ' (right-aligned), whereas GravaTxtAtuVda pads it with PadR.
                osFile.AddText(fs, ("A" + sFunc) & _
                             cstSepEnv & objSTR.PadL(GetValueNothing(Vendas.NVda(i).sCodConsumidor, "?"), 10, " "c) & _
                             cstSepEnv & objSTR.PadL(GetValueNothing(Vendas.NVda(i).sCodCliente, "?"), 7, " "c) & _
                             cstSepEnv & objSTR.PadL(GetValueNothing(Vendas.sNroTitulo, "?"), 10, " "c) & _
                             cstSepEnv & objSTR.PadL(GetValueNothing(Vendas.sDtaGeracaoTitulo, "?"), 17, " "c) & _
                             cstSepEnv & objSTR.PadL(GetValueNothing(Vendas.NVda(i).sCodLoja, "?"), 4, " "c) & _
                             cstSepEnv & objSTR.PadL(GetValueNothing(Vendas.NVda(i).sNroVenda, "?"), 7, " "c) & _
                             cstSepEnv & objSTR.PadL(GetValueNothing(Vendas.NVda(i).sDtaHraVenda, "?"), 17, " "c) & _
                             cstSepEnv & vbCrLf)
            Next

            GravaTxtVdaTitulo = True
        Catch ex As Exception
            GravaTxtVdaTitulo = False
        End Try
    End Function

    ''' <summary>
    ''' Appends one record for row iConta of ttTAB to sTXT, which is passed ByRef so the caller can
    ''' collect several records in one string. Every record opens with tp300_000 carrying the
    ''' function letter and closes with tp300_999. Any cFuncao other than "T" or "V" matches no
    ''' Case, leaves sTXT untouched and still returns True.
    ''' </summary>
    Public Function IncluirProdutos(ByVal cFuncao As Char,
                                    ByRef sTXT As String,
                                    ByVal iConta As Integer,
                                    ByVal ttTAB As DataTable,
                                    Optional ByVal bseparador As Boolean = False) As Boolean
        IncluirProdutos = False

        Dim s As New Auxiliares.SStrings

        Try
            Select Case cFuncao
                Case "T"c
                    ' The title record fills only three slots: observation (002), title status
                    ' (014) and title number (016). Every other slot from 001 to 016 is still
                    ' emitted as an empty string, so each slot keeps its place.
                    AddInTxt(sTXT, clienteEnum.tp300_000, "T")

                    With ttTAB.Rows(iConta)
                        AddInTxt(sTXT, clienteEnum.tp300_001, "")
                        AddInTxt(sTXT, clienteEnum.tp300_002, .Item("DSC_OBSERVACAO").ToString)
                        AddInTxt(sTXT, clienteEnum.tp300_003, "")
                        AddInTxt(sTXT, clienteEnum.tp300_004, "")
                        AddInTxt(sTXT, clienteEnum.tp300_005, "")
                        AddInTxt(sTXT, clienteEnum.tp300_006, "")
                        AddInTxt(sTXT, clienteEnum.tp300_007, "")
                        AddInTxt(sTXT, clienteEnum.tp300_008, "")
                        AddInTxt(sTXT, clienteEnum.tp300_009, "")
                        AddInTxt(sTXT, clienteEnum.tp300_010, "")
                        AddInTxt(sTXT, clienteEnum.tp300_011, "")
                        AddInTxt(sTXT, clienteEnum.tp300_012, "")
                        AddInTxt(sTXT, clienteEnum.tp300_013, "")
                        AddInTxt(sTXT, clienteEnum.tp300_014, .Item("STS_TITULO_FINANCEIRO").ToString)
                        AddInTxt(sTXT, clienteEnum.tp300_015, "")
                        AddInTxt(sTXT, clienteEnum.tp300_016, .Item("NRO_TITULO_FINANCEIRO").ToString)
                    End With

                    AddInTxt(sTXT, clienteEnum.tp300_999, "")


                Case "V"c
                    AddInTxt(sTXT, clienteEnum.tp300_000, "V")
                    With ttTAB.Rows(iConta)
                        ' With bseparador set, cstSepEnv is appended to each of the sixteen
                        ' values, closing every field with a delimiter. Without it, the values go
                        ' in bare, and their layout rests entirely on AddInTxt and the tp300
                        ' codes.
                        If bseparador Then
                            AddInTxt(sTXT, clienteEnum.tp300_001, .Item("IDE_SEQFIS").ToString & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_002, .Item("cod_vendedor").ToString & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_003, .Item("cod_produto").ToString & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_004, .Item("dsc_produto").ToString & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_005, .Item("NRO_CRM").ToString & cstSepEnv)
                            ' The six numeric columns (three discounts, cash discount, quantity,
                            ' item value) pass through s.SetPoint with the same arguments in both
                            ' branches. Only the trailing separator differs between the two forms.
                            AddInTxt(sTXT, clienteEnum.tp300_006, s.SetPoint(.Item("vlr_desc_caixa").ToString, 3, 0, " "c) & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_007, s.SetPoint(.Item("vlr_desc_1").ToString, 3, 0, " "c) & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_008, s.SetPoint(.Item("vlr_desc_2").ToString, 3, 0, " "c) & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_009, s.SetPoint(.Item("vlr_desc_3").ToString, 3, 0, " "c) & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_010, s.SetPoint(.Item("qtd_pedido").ToString, 3, 0, " "c) & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_011, s.SetPoint(.Item("vlr_item").ToString, 3, 0, " "c) & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_012, .Item("IDE_MAQUINA").ToString & cstSepEnv)
                            ' DataRow column lookup by name falls back to a case-insensitive
                            ' match, so "idE_seqfis" reads the same column as "IDE_SEQFIS" in slot
                            ' 001. Slot 013 therefore repeats that value.
                            AddInTxt(sTXT, clienteEnum.tp300_013, .Item("idE_seqfis").ToString & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_014, .Item("STS_ITEM_MOVIMENTACAO").ToString & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_015, .Item("DIA_DURACAO").ToString & cstSepEnv)
                            AddInTxt(sTXT, clienteEnum.tp300_016, .Item("nro_MOVIMENTACAO").ToString & cstSepEnv)
                        Else
                            AddInTxt(sTXT, clienteEnum.tp300_001, .Item("IDE_SEQFIS").ToString)
                            AddInTxt(sTXT, clienteEnum.tp300_002, .Item("cod_vendedor").ToString)
                            AddInTxt(sTXT, clienteEnum.tp300_003, .Item("cod_produto").ToString)
                            AddInTxt(sTXT, clienteEnum.tp300_004, .Item("dsc_produto").ToString)
                            AddInTxt(sTXT, clienteEnum.tp300_005, .Item("NRO_CRM").ToString)
                            AddInTxt(sTXT, clienteEnum.tp300_006, s.SetPoint(.Item("vlr_desc_caixa").ToString, 3, 0, " "c))
                            AddInTxt(sTXT, clienteEnum.tp300_007, s.SetPoint(.Item("vlr_desc_1").ToString, 3, 0, " "c))
                            AddInTxt(sTXT, clienteEnum.tp300_008, s.SetPoint(.Item("vlr_desc_2").ToString, 3, 0, " "c))
                            AddInTxt(sTXT, clienteEnum.tp300_009, s.SetPoint(.Item("vlr_desc_3").ToString, 3, 0, " "c))
                            AddInTxt(sTXT, clienteEnum.tp300_010, s.SetPoint(.Item("qtd_pedido").ToString, 3, 0, " "c))
                            AddInTxt(sTXT, clienteEnum.tp300_011, s.SetPoint(.Item("vlr_item").ToString, 3, 0, " "c))
                            AddInTxt(sTXT, clienteEnum.tp300_012, .Item("IDE_MAQUINA").ToString)
                            AddInTxt(sTXT, clienteEnum.tp300_013, .Item("idE_seqfis").ToString)
                            AddInTxt(sTXT, clienteEnum.tp300_014, .Item("STS_ITEM_MOVIMENTACAO").ToString)
                            AddInTxt(sTXT, clienteEnum.tp300_015, .Item("DIA_DURACAO").ToString)
                            ' "NRO_MOVIMENTACAO" and the "nro_MOVIMENTACAO" used in the separator
                            ' branch resolve to the same column through the case-insensitive
                            ' lookup.
                            AddInTxt(sTXT, clienteEnum.tp300_016, .Item("NRO_MOVIMENTACAO").ToString)
                        End If
                    End With

                    AddInTxt(sTXT, clienteEnum.tp300_999, "")

            End Select

            ' A bad iConta or a missing column throws partway through. In that case sTXT keeps the
            ' pieces already appended, and the function returns False.
            IncluirProdutos = True

        Catch ex As Exception
            IncluirProdutos = False
        End Try

    End Function

    ''' <summary>
    ''' Uses late binding on an Object, so it needs Option Strict Off. The passed object must expose
    ''' all seven members, or assignment fails at run time. Each member is reset to Nothing, which
    ''' is the type's default value.
    ''' </summary>
    Private Sub IniStruct(ByRef oCampo As Object)
        'inicializa o Struct
        oCampo.ds_campo = Nothing
        oCampo.ds_conteudo = Nothing
        oCampo.id_tamanho = Nothing
        oCampo.id_inicio = Nothing
        oCampo.id_zeros = Nothing
        oCampo.id_decimal = Nothing
        oCampo.tp_formato = Nothing
    End Sub

    ''' <summary>
    ''' Returns what GenericExecSqlNonQuery reports. If an exception occurs, it shows an error box
    ''' and falls off the end, so the function returns its default, False. Most columns get fixed
    ''' defaults: active status "A", 100 percent invoicing, discount type 3, 180 backup days, and
    ''' zero interest, charges and credit limit.
    ''' </summary>
    Public Function InsertCli(ByVal nome As String,
                                    ByVal endereco As String,
                                    ByVal cidade As String,
                                    ByVal cep As String,
                                    ByVal Telefone As String,
                                    ByVal nroDocumento As String,
                                    ByVal tpDoc As String,
                                    ByVal uf As String,
                                    ByVal cpf As String,
                                    ByVal ddd As String,
                                    ByVal nroImovel As String,
                                    ByVal cn As Object) As Boolean

        Dim sql As New Conexao.ADOSeven.GenericSql
        Dim dt As New DataTable
        Dim cmd As New GenericCommand
        Dim sCodCliente As New String("")

        Try

            ' The client code generated here is bound twice, as @CODCLIENTE and as @SENHA, so it
            ' must exist before the parameters are added. If generation throws, the catch below
            ' handles it and nothing is inserted.
            GeraCodCliente(sCodCliente, cn, False)

            cmd.Connection = cn
            ' The SQL text comes from ComandoTxt.Inserir_Cliente("B", False). Every AddWithValue
            ' name below has to match a placeholder in that text.
            cmd.CommandText = ComandoTxt.Inserir_Cliente("B", False)

            With cmd.Parameters
                .AddWithValue("@CODCLIENTE", sCodCliente)
                ' Both the legal name and the trade name take nome. When nome is missing, both
                ' fall back to the store's oLoja.sFantasia.
                .AddWithValue("@RAZAOSOCIAL", GetValueNothing(nome, oLoja.sFantasia))
                .AddWithValue("@CNPJCPF", cpf)
                .AddWithValue("@NOMEFANTASIA", GetValueNothing(nome, oLoja.sFantasia))
                .AddWithValue("@NROCEP", GetValueNothing(cep, DBNull.Value))
                .AddWithValue("@NOMELOGRADOURO", GetValueNothing(endereco, DBNull.Value))
                .AddWithValue("@NROIMOVEL", GetValueNothing(nroImovel, DBNull.Value))
                .AddWithValue("@COMPLEMENTO", DBNull.Value)
                .AddWithValue("@BAIRRO", DBNull.Value)
                .AddWithValue("@MUNICIPIO", GetValueNothing(cidade, DBNull.Value))
                .AddWithValue("@UF", GetValueNothing(uf, DBNull.Value))
                .AddWithValue("@PAIS", DBNull.Value)
                .AddWithValue("@DTAINCLUSAO", Date.Now)
                .AddWithValue("@INSCESTADUAL", DBNull.Value)
                ' With a Nothing or empty tpDoc, the integer 1 is bound. Otherwise the string
                ' itself is bound. AddWithValue infers the parameter type from the value, so the
                ' two paths send different types.
                If tpDoc Is Nothing OrElse tpDoc = String.Empty Then
                    .AddWithValue("@CODTIPODOCUMENTO", 1)
                Else
                    .AddWithValue("@CODTIPODOCUMENTO", tpDoc)
                End If
                .AddWithValue("@NRODOCUMENTO", GetValueNothing(nroDocumento, DBNull.Value))
                .AddWithValue("@CODGRUPO", DBNull.Value)
                .AddWithValue("@CODSETOR", DBNull.Value)
                .AddWithValue("@CODTIPOCLIENTE", 1)
                .AddWithValue("@STATUSCLIENTE", "A")
                .AddWithValue("@DTAVENCIMENTO", DBNull.Value)
                .AddWithValue("@DIASCARENCIA", DBNull.Value)
                .AddWithValue("@PERCTFATURA", 100)
                .AddWithValue("@DESCONTO", 0)
                .AddWithValue("@CODTIPODESCONTO", 3)
                .AddWithValue("@CODLIMITADORDESCONTO", DBNull.Value)
                .AddWithValue("@CODPROMOCAO", DBNull.Value)
                .AddWithValue("@CODSOBREPOSICAODESCONTO", DBNull.Value)
                .AddWithValue("@JUROSDIA", 0)
                .AddWithValue("@ENCARGOS", 0)
                .AddWithValue("@FLAGLIMITECREDITO", "N")
                .AddWithValue("@VLRLIMITECREDITO", 0)
                .AddWithValue("@FLAGVALORCORRIGIDO", "N")
                .AddWithValue("@FLAGDEBITOCUPOM", "S")
                .AddWithValue("@DIASBACKUP", 180)
                .AddWithValue("@CODRESPONSAVEL", DBNull.Value)
                .AddWithValue("@COMISSAOVENDA", 0)
                .AddWithValue("@COMISSAOENTREGA", 0)
                .AddWithValue("@FLAGTICKETSIMPLIFICADO", "N")
                .AddWithValue("@SENHA", sCodCliente)
                .AddWithValue("@NROFONE", GetValueNothing(Telefone, DBNull.Value))
                .AddWithValue("@NROFAX", DBNull.Value)
                .AddWithValue("@NROCELULAR", DBNull.Value)
                .AddWithValue("@NRODDD", GetValueNothing(ddd, DBNull.Value))
                .AddWithValue("@DTANASCIMENTO", DBNull.Value)
                .AddWithValue("@FLAGGERACODDEPENDENTE", "S")
                .AddWithValue("@CODEXTERNO", DBNull.Value)
                ' In VB, comparing Nothing with "" using <> yields False. A Nothing user therefore
                ' takes the DBNull path, just as an empty user does.
                If ProPublicas.sUser <> "" Then
                    .AddWithValue("@CODUSER", ProPublicas.sUser)
                Else
                    .AddWithValue("@CODUSER", DBNull.Value)
                End If
                ' The change date comes from the company row's billing date when that row exists
                ' and the value is not null. Otherwise it is DBNull. The check reads
                ' "DTA_FATURAMENTO" and the read uses "dta_faturamento"; both hit the same column
                ' case-insensitively.
                If drEmpresa IsNot Nothing Then
                    If drEmpresa("DTA_FATURAMENTO") IsNot DBNull.Value Then
                        .AddWithValue("@DTAALTERACAO", drEmpresa("dta_faturamento"))
                    Else
                        .AddWithValue("@DTAALTERACAO", DBNull.Value)
                    End If
                Else
                    .AddWithValue("@DTAALTERACAO", DBNull.Value)
                End If
                .AddWithValue("@FLGPBM", "N") ' PBM
                .AddWithValue("@CODFABRICANTE", DBNull.Value) ' fabricante GR
            End With

            If sql.GenericExecSqlNonQuery(cmd, True, False, True, True) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro InsertCli", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Inserts one observation text of type codTipoObs for client codCliente, using SQL from
    ''' ComandoTxt.Inserir_Obs(). Exceptions are swallowed without any message, so a False result is
    ''' the only sign of failure.
    ''' </summary>
    Public Function InsertObsCli(ByVal codCliente As String,
                                  ByVal codTipoObs As String,
                                  ByVal sTexto As String,
                                  ByVal cn As Object) As Boolean
        Dim sql As New Conexao.ADOSeven.GenericSql
        Dim cmd As New GenericCommand
        Dim lstr_sql As New String("")

        InsertObsCli = False

        Try
            lstr_sql = ComandoTxt.Inserir_Obs()

            cmd.Connection = cn
            cmd.CommandText = lstr_sql

            cmd.Parameters.AddWithValue("@codCliente", codCliente)
            cmd.Parameters.AddWithValue("@codTipoObs", codTipoObs)
            cmd.Parameters.AddWithValue("@Texto", sTexto)

            ' The result becomes True only when the execution reports success. Otherwise it stays
            ' at the False set before the Try.
            If sql.GenericExecSqlNonQuery(cmd, True, False, True, True) Then
                InsertObsCli = True
            End If

        Catch ex As Exception
        End Try

    End Function

End Module
