' Records one note in the database together with its linked order and item rows, all through the
' connection object the caller passes in. InsertNota first turns missing client and note fields
' into DBNull or empty text. Unless the operation code is "X" or "V", it then creates an order and
' the order's items through InsertPedido and InsertProdPed. After that it inserts the note row,
' looks up the new note's id, saves the note's items and can record stock movement. The shared
' _exResult holds errors stored by ExecuteSQL and ExecuteSQLRead, and the Finally block calls
' DeleteProd whenever the run did not finish with Ok set.
Imports System.Windows.Forms
Imports Conexao
Imports Conexao.Conexao
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Almevik
Partial Public Class Nota

    ''' <summary>
    ''' Changes strCliente, strNota and strDadosNota in place, so the caller sees the DBNull
    ''' defaults, the cleared fields for "X", and the new order id and note id. On exceptions it
    ''' logs the error and rethrows it with a short prefix. It returns False only when a step
    ''' reports failure without raising an error.
    ''' </summary>
    Public Shared Function InsertNota(
                                ByVal wTela As IWin32Window,
                                ByVal strNota As Db_Nota,
                                ByVal strProduto As List(Of NotaProduto),
                                ByRef strCliente As NotaCliente,
                                ByVal sCodCfop As String,
                                ByRef strDadosNota As DadosNota,
                                ByRef bCheck As Boolean,
                                ByVal oConexao As Object,
                                ByVal bGravarMovimentacao As Boolean) As Boolean

        ' Stays Nothing unless InsertPedido fills it, so DeleteProd may receive Nothing for the
        ' "X" and "V" operations or when the order insert fails.
        Dim oRowPedido As DataRow = Nothing

        Dim g_SQL As New Conexao.GenericCommand

        Dim Ok As Boolean

        Dim g_Table As New DataTable

        Ok = False

        ' Remains empty until the parameters are built, so errors raised before that point log no
        ' variable block.
        Dim sPrms As String = ""

        Try

            ' Cleared first, so no order id from an earlier call can reach @IDEPEDIDO.
            strDadosNota.sIdePedido = ""

            ' Missing client values become DBNull, so the parameters bound below carry a database
            ' null instead of Nothing.
            If strCliente.sBairro Is Nothing Then strCliente.sBairro = DBNull.Value
            If strCliente.sCodCliente Is Nothing Then strCliente.sCodCliente = DBNull.Value
            If strCliente.sComplemento Is Nothing Then strCliente.sComplemento = DBNull.Value
            If strCliente.sDependente Is Nothing Then strCliente.sDependente = DBNull.Value
            If strCliente.sDscEndereco Is Nothing Then strCliente.sDscEndereco = DBNull.Value
            If strCliente.sDscEstadual Is Nothing Then strCliente.sDscEstadual = DBNull.Value
            If strCliente.sDscRazao Is Nothing Then strCliente.sDscRazao = DBNull.Value
            If strCliente.sEmail Is Nothing Then strCliente.sEmail = DBNull.Value
            If strCliente.sFlagCliente Is Nothing Then strCliente.sFlagCliente = DBNull.Value
            If strCliente.sMunicipio Is Nothing Then strCliente.sMunicipio = DBNull.Value
            If strCliente.sNroCep Is Nothing Then strCliente.sNroCep = DBNull.Value
            ' The CNPJ defaults to empty text, not DBNull, because it is later passed as a plain
            ' value to PegaIdeNota, InsertProdNota and DeleteProd.
            If strCliente.sNroCnpj Is Nothing Then strCliente.sNroCnpj = String.Empty
            If strCliente.sNroDDD Is Nothing Then strCliente.sNroDDD = DBNull.Value
            If strCliente.sNroImovel Is Nothing Then strCliente.sNroImovel = DBNull.Value
            If strCliente.sNroTel Is Nothing Then strCliente.sNroTel = DBNull.Value
            ' An empty UF is treated the same as a missing one.
            If strCliente.sUF Is Nothing OrElse strCliente.sUF = String.Empty Then strCliente.sUF = DBNull.Value

            ' Cuts the brand to at most 20 characters. Padding to 250 first keeps Substring from
            ' failing on short values. For example, "ABC" is padded, cut to "ABC" plus 17 spaces,
            ' and trimmed back to "ABC".
            If strNota.sTrMarca IsNot Nothing Then strNota.sTrMarca = strNota.sTrMarca.ToString.PadRight(250).Substring(0, 20).Trim
            If strNota.sCdMaq Is Nothing OrElse strNota.sCdMaq = String.Empty Then strNota.sCdMaq = DBNull.Value
            If strNota.sCdUf Is Nothing OrElse strNota.sCdUf = String.Empty Then strNota.sCdUf = DBNull.Value
            If strNota.sChacesso Is Nothing Then strNota.sChacesso = DBNull.Value
            If strNota.sCodFab Is Nothing Then strNota.sCodFab = DBNull.Value
            If strNota.sCodFrete Is Nothing Then strNota.sCodFrete = DBNull.Value
            If strNota.sCodRetorno Is Nothing Then strNota.sCodRetorno = DBNull.Value
            If strNota.sCodTrFrete Is Nothing Then strNota.sCodTrFrete = DBNull.Value
            ' The three additional-data lines default to empty text, not DBNull, because they are
            ' joined into one string for @DSCADICIONAL.
            If strNota.sDadAdic1 Is Nothing Then strNota.sDadAdic1 = String.Empty
            If strNota.sDadAdic2 Is Nothing Then strNota.sDadAdic2 = String.Empty
            If strNota.sDadAdic3 Is Nothing Then strNota.sDadAdic3 = String.Empty
            If strNota.sDsBair Is Nothing Then strNota.sDsBair = DBNull.Value
            If strNota.sDsEnd Is Nothing Then strNota.sDsEnd = DBNull.Value
            If strNota.sDsFanta Is Nothing Then strNota.sDsFanta = DBNull.Value
            If strNota.sDsMunic Is Nothing Then strNota.sDsMunic = DBNull.Value
            If strNota.sDtEmis Is Nothing Then strNota.sDtEmis = DBNull.Value
            If strNota.sDtParc Is Nothing Then strNota.sDtParc = DBNull.Value
            If strNota.sDtSai Is Nothing Then strNota.sDtSai = DBNull.Value
            If strNota.sIdePedido Is Nothing Then strNota.sIdePedido = DBNull.Value
            If strNota.sMensagem Is Nothing Then strNota.sMensagem = DBNull.Value
            If strNota.sNaturez Is Nothing Then strNota.sNaturez = DBNull.Value
            If strNota.sNrCep Is Nothing Then strNota.sNrCep = DBNull.Value
            If strNota.sNrCpf Is Nothing Then strNota.sNrCpf = DBNull.Value
            If strNota.sNrFone Is Nothing Then strNota.sNrFone = DBNull.Value
            If strNota.sNrNota Is Nothing Then strNota.sNrNota = DBNull.Value
            If strNota.sNrPerio Is Nothing Then strNota.sNrPerio = DBNull.Value
            If strNota.sNrVenda Is Nothing Then strNota.sNrVenda = DBNull.Value
            If strNota.sNtfMod Is Nothing Then strNota.sNtfMod = DBNull.Value
            If strNota.sNtfSer Is Nothing Then strNota.sNtfSer = DBNull.Value
            If strNota.sTrCgcpf Is Nothing Then strNota.sTrCgcpf = DBNull.Value
            If strNota.sTrDest Is Nothing Then strNota.sTrDest = DBNull.Value
            If strNota.sTrEnder Is Nothing Then strNota.sTrEnder = DBNull.Value
            If strNota.sTrEspec Is Nothing Then strNota.sTrEspec = DBNull.Value
            If strNota.sTrFone Is Nothing Then strNota.sTrFone = DBNull.Value
            If strNota.sTrFrpc Is Nothing Then strNota.sTrFrpc = DBNull.Value
            If strNota.sTrIes Is Nothing Then strNota.sTrIes = DBNull.Value
            If strNota.sTrMarca Is Nothing Then strNota.sTrMarca = DBNull.Value
            If strNota.sTrMunic Is Nothing Then strNota.sTrMunic = DBNull.Value
            If strNota.sTrNum Is Nothing Then strNota.sTrNum = DBNull.Value
            If strNota.sTrPlaca Is Nothing Then strNota.sTrPlaca = DBNull.Value
            If strNota.sTrRazSc Is Nothing Then strNota.sTrRazSc = DBNull.Value
            If strNota.sTrUfCar Is Nothing OrElse strNota.sTrUfCar = String.Empty Then strNota.sTrUfCar = DBNull.Value

            ' The command shares the caller's connection object with every helper below, since
            ' each helper receives the same oConexao.
            g_SQL.Connection = oConexao

            ' A blank note date is filled with the current date from Util.PegaData. The same value
            ' is later used to find the note id again.
            If If(strDadosNota.sData, String.Empty).Trim = String.Empty Then
                strDadosNota.sData = objDATA.DToST(Util.PegaData(), False)
            End If

            Ok = True

            ' With "X", no order is written, and the client code and CPF are blanked. With "V", no
            ' order is written either, but the client data is kept. Every other code first creates
            ' the order and its items.
            If strDadosNota.sCodOperacao <> "X" Then

                If strDadosNota.sCodOperacao <> "V" Then

                    Ok = InsertPedido(strNota, strCliente.sCodCliente, strCliente.sFlagCliente, oRowPedido, oConexao)

                    If Ok Then
                        ' The order id is taken from the row that InsertPedido returned. It later
                        ' decides @IDEPEDIDO.
                        strDadosNota.sIdePedido = oRowPedido("IDE_PEDIDO")
                    End If

                    If Ok Then Ok = InsertProdPed(strProduto, oRowPedido, oConexao, strNota, strCliente)

                    ' Leaving the Try with Ok False skips the note insert and sends control to the
                    ' Finally block, which calls DeleteProd.
                    If Not Ok Then Exit Try

                End If

            Else

                ' Não grava o ide de pedido em Notas com a operação X = Saida sem Nota

                strCliente.sCodCliente = String.Empty
                ' Blanking these fields sends empty text to @NROCNPJ and @CODRELACIONA, and to the
                ' note id lookup, which "X" skips anyway.
                strNota.sNrCpf = String.Empty

            End If

            ' Verifica data de Emissao se e em formato yyyy-mm-dd
            If strNota.sDtEmis IsNot DBNull.Value AndAlso strNota.sDtEmis IsNot Nothing AndAlso strNota.sDtEmis.ToString.Trim <> String.Empty AndAlso strNota.sDtEmis.ToString.IndexOf("-") > -1 Then
                ' An emission date containing a dash is replaced by the piece that
                ' objSTR.RetString returns for position 2 around "-", trimmed.
                strNota.sDtEmis = objSTR.RetString(strNota.sDtEmis, "-", 2).Trim
            End If

            g_SQL.CommandText = ClassComando.InserirNota()

            ' Clear is needed because g_SQL is reused later for the note id lookup, and because no
            ' parameters from an earlier command may remain.
            With g_SQL.Parameters
                .Clear()
                .AddWithValue("@CODMAQ", strNota.sCdMaq)
                ' @NROCNPJ takes the note's CPF field, not the client's CNPJ.
                .AddWithValue("@NROCNPJ", strNota.sNrCpf)
                .AddWithValue("@DSCINSCRICAOTRANS", strNota.sTrIes)
                .AddWithValue("@DTAHRANOTA", strDadosNota.sData)
                .AddWithValue("@UFNOTA", strNota.sCdUf)
                .AddWithValue("@NROMODELO", strNota.sNtfMod)
                .AddWithValue("@NROSERIE", strNota.sNtfSer)
                .AddWithValue("@NROSSERIE", DBNull.Value)
                .AddWithValue("@NRONOTA", strNota.sNrNota)

                .AddWithValue("@NROCFOP", sCodCfop)

                ' @VLRNOTA and @VLRBRUTO both carry dVlBrt. @VLRBASE and @VLRLIQUIDO both carry
                ' dVlLiq.
                .AddWithValue("@VLRNOTA", strNota.dVlBrt)

                .AddWithValue("@VLRBASE", strNota.dVlLiq)

                .AddWithValue("@VLRICMS", strNota.dVlIcms)

                .AddWithValue("@VLRISENTO", strNota.dVlIsento)
                .AddWithValue("@VLROUTROS", strNota.dVlOutros)
                .AddWithValue("@VLRFCP", strNota.dVlFCP)

                ' The situation flag is the operation code only when bCheck is set or the
                ' operation is "X". Otherwise it is always "F".
                If bCheck OrElse strDadosNota.sCodOperacao = "X" Then
                    .AddWithValue("@FLAGSITUACAO", strDadosNota.sCodOperacao)
                Else
                    .AddWithValue("@FLAGSITUACAO", "F")
                End If
                .AddWithValue("@FLAGOPERACAO", strDadosNota.sOperacao)
                .AddWithValue("@VLRBASERETIDA", 0)
                .AddWithValue("@VLRSUBSTITUICAO", strNota.dVlrSubst)
                .AddWithValue("@VLRSUBSTITUIDO", 0)
                ' The store code and the user code come from ProPublicas, not from the note. The
                ' store code is also used in the id lookup.
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                .AddWithValue("@VLRFRETE", strNota.dVlFret)
                .AddWithValue("@VLRREPASSE", 0)
                ' The order id is sent as DBNull when it is empty, which happens for "X", for "V",
                ' or when no order was created.
                .AddWithValue("@IDEPEDIDO", If(strDadosNota.sIdePedido.ToString.Trim = String.Empty, DBNull.Value, strDadosNota.sIdePedido.ToString.Trim))
                .AddWithValue("@CODRELACIONA", strCliente.sCodCliente)
                .AddWithValue("@CODFRETE", strNota.sCodFrete)
                .AddWithValue("@DSCADICIONAL", strNota.sDadAdic1 & vbCrLf & strNota.sDadAdic2 & vbCrLf & strNota.sDadAdic3)
                .AddWithValue("@DSCBAIRRO", strNota.sDsBair)
                .AddWithValue("@DSCCOMPLEMENTOTRANS", DBNull.Value)
                .AddWithValue("@DSCENDERECOTRANS", strNota.sTrEnder)
                .AddWithValue("@DSCFANTASIATRANS", strNota.sTrRazSc)
                .AddWithValue("@DSCMARCATRANS", strNota.sTrMarca)
                .AddWithValue("@DSCMUNICIPIOTRANS", strNota.sTrMunic)
                .AddWithValue("@DTAEMISSAO", strNota.sDtEmis)
                .AddWithValue("@DTAVENCIMENTO", DBNull.Value)
                ' The access key fills both the electronic key and the validation key.
                .AddWithValue("@KEYELETRONICA", strNota.sChacesso)
                .AddWithValue("@KEYVALIDACAO", strNota.sChacesso)
                .AddWithValue("@NROCEP", strNota.sNrCep)
                .AddWithValue("@NROCNPJTRANS", strNota.sTrCgcpf)
                .AddWithValue("@NROFONETRANS", strNota.sTrFone)
                .AddWithValue("@NROPERIODO", DBNull.Value)
                .AddWithValue("@NROTRANS", strNota.sTrNum)
                .AddWithValue("@PLCVEICULO", strNota.sTrPlaca)
                .AddWithValue("@QTAPRODUTO", strNota.dQtPrd)
                .AddWithValue("@QTAITENS", strNota.dQtItens)
                .AddWithValue("@QTAPARCELA", strNota.dQtParc)
                .AddWithValue("@QTATRANS", strNota.dTrQtde)
                .AddWithValue("@QTAPESOLIQUIDO", strNota.dTrPliq)
                .AddWithValue("@QTAPESOBRUTO", strNota.dTrPbrut)
                .AddWithValue("@UFTRANS", strNota.sTrUfCar)
                .AddWithValue("@UFENDERECO", strNota.sCdUf)
                .AddWithValue("@VLRBRUTO", strNota.dVlBrt)
                .AddWithValue("@VLRDESCONTO", strNota.dVlDsc)
                .AddWithValue("@VLRDESPESAS", DBNull.Value)
                .AddWithValue("@VLRFRETETRANS", strNota.dTrFrete)
                .AddWithValue("@VLRLIQUIDO", strNota.dVlLiq)
                .AddWithValue("@VLRPARCELA", strNota.dVlParc)
                .AddWithValue("@VLRSEGU", DBNull.Value)
                .AddWithValue("@FLAGRELACIONA", strCliente.sFlagCliente)
                .AddWithValue("@CODUSUARIOSISTEMA", ProPublicas.sUser)
                .AddWithValue("@NROPROTOCOLO", strNota.sNro_Protocolo)

            End With

            sPrms = ""
            ' Builds a T-SQL "declare" line for each parameter, only for the error logs. For
            ' example, @NRONOTA with value 123 becomes declare @NRONOTA varchar(100) = '123'. A
            ' DBNull value prints as empty quotes.
            For i As Int32 = 0 To g_SQL.Parameters.Count - 1
                sPrms &= "declare " & g_SQL.Parameters.ItemName(i) & " varchar(100) = '" & g_SQL.Parameters.ItemValue(i).ToString & "'" & vbCrLf
            Next

            ' ExecuteSQL reports success through its result and stores any error in the shared
            ' _exResult, which is checked right after.
            Ok = ExecuteSQL(g_SQL, _enumTipoConexao)

            ' Rethrowing the stored error sends it through the same Catch blocks, logging and
            ' cleanup as a direct exception.
            If _exResult IsNot Nothing Then Throw _exResult

            If Ok Then

                ' Notes with "X" get no id lookup, no item rows and no stock movement.
                If strDadosNota.sCodOperacao <> "X" Then

                    ' Finds the new note again by store, client code, note date, client CNPJ and
                    ' note number. These are the same values just written, so they must not change
                    ' between the insert and the lookup.
                    g_SQL.CommandText = ClassComando.PegaIdeNota(ProPublicas.sCodLoja, strCliente.sCodCliente, strDadosNota.sData, strCliente.sNroCnpj, strNota.sNrNota)

                    ' If no row comes back and no error is stored, sIdeNota stays empty, so no
                    ' previous note's id is handed on as this one's.
                    strDadosNota.sIdeNota = String.Empty
                    ' If the read succeeds but returns no rows, and no error is stored, sIdeNota
                    ' stays empty and InsertProdNota is still called.
                    If ExecuteSQLRead(g_Table, g_SQL, "TB_NOTA", _enumTipoConexao) AndAlso g_Table.Rows.Count > 0 Then
                        strDadosNota.sIdeNota = g_Table.Rows(0)("IDE_NOTA")
                    ElseIf _exResult IsNot Nothing Then
                        Throw _exResult
                    End If

                    ' InsertProdNota gets the note id through strDadosNota. If it returns False,
                    ' Ok becomes False and the Finally block calls DeleteProd.
                    Ok = InsertProdNota(strProduto, strNota, strCliente.sNroCnpj, strCliente.sCodCliente, strDadosNota, oConexao)
                    If Ok Then
                        If bGravarMovimentacao Then
                            ' A stock movement error does not change Ok. The note stays recorded,
                            ' and the user is warned in a message box owned by wTela.
                            Try
                                InsertProdMovimentacao(strNota, strProduto, oConexao)
                            Catch ex As Exception
                                MessageBox.Show(wTela, "NFe Emitida com Sucesso !" & vbCrLf & "Problemas ao Movimentar Estoque dos Produtos" & vbCrLf & "Verifique !" & vbCrLf & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        End If
                    End If
                End If

            End If

        Catch sqlEx As SqlClient.SqlException

            ' Falhou
            Ok = False

            ' The log line holds a timestamp, the full exception, the parameter declarations when
            ' they exist, and the command text when one is set.
            clsInvoicy.CriaLog(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " [InsertNota] (exSql): " & vbCrLf & sqlEx.ToString & vbCrLf & If(sPrms.Trim <> String.Empty, "-- variaveis" & vbCrLf & sPrms & vbCrLf, "") & If(g_SQL Is Nothing OrElse If(g_SQL.CommandText, String.Empty).Trim = String.Empty, "", "Comando: " & vbCrLf & g_SQL.CommandText & vbCrLf), "ERR")

            ' SQL Server error 2627 is a unique or primary key violation. Here it is reported as a
            ' note number that already exists.
            If sqlEx.Number = 2627 Then
                Throw New Exception("InsertNota" & vbCrLf & "Número de Nota Já Existente !")
            Else
                Throw New Exception("InsertNota" & vbCrLf & sqlEx.Message)
            End If

        Catch ex As Exception

            ' Falhou
            Ok = False

            clsInvoicy.CriaLog(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " [InsertNota] (ex): " & vbCrLf & ex.ToString & vbCrLf & If(sPrms.Trim <> String.Empty, "-- variaveis" & vbCrLf & sPrms & vbCrLf, "") & If(g_SQL Is Nothing OrElse If(g_SQL.CommandText, String.Empty).Trim = String.Empty, "", "Comando: " & vbCrLf & g_SQL.CommandText & vbCrLf), "ERR")

            Throw New Exception("Erro InserirNota" & vbCrLf & ex.Message)
        Finally
            ' This runs before the caller receives any rethrown exception. It also covers a plain
            ' False result from ExecuteSQL, InsertPedido, InsertProdPed or InsertProdNota.
            If Not Ok Then
                DeleteProd(strDadosNota.sCodOperacao, oRowPedido, strCliente.sCodCliente, strNota.sNrNota, strCliente.sNroCnpj, oConexao)
            End If
        End Try

        ' Reached only when no exception escaped, so False here means a step reported failure
        ' without raising one.
        Return Ok

    End Function

End Class
