' Pulls company, customer-address, product-location and pending stock-movement data from the
' online database and writes it into the local store through ClassLocal, as part of a Windows
' Forms form class. Each routine reuses the shared _oComandoOnline command, replacing its
' CommandText and parameters, and reads rows into a DataTable with _oAdo.GenericReadSql. It maps
' each row into a ClassEstrutura record and hands it to a ClassLocal check or update, stopping at
' the first record the local side rejects. Every routine appends progress and errors to the
' caller's sLinha log and shows progress through Mensagem. The company and stock routines then
' stamp a download marker online through CommandSql.Update_Down with sGetdate and _sVersao, and
' failures other than thread aborts are logged and rethrown wrapped in a new Exception naming the
' routine.
Imports System.ServiceModel
Imports Auxiliares.Criptografia
Imports System.Threading
Imports Conexao.GenericParameter
Imports System.Security.AccessControl
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik

Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

#Region " Atualiza"

    ''' <summary>
    ''' Copies the company rows for the current store (ProPublicas.sCodLoja), filtered by sDtOnline,
    ''' into the local company table. Returns False when VerOn reports no connection or a record is
    ''' rejected locally, and True whenever it was online, including when the read returns no rows.
    ''' sLinha is ByRef, so every line appended here reaches the caller even when the function ends
    ''' by throwing.
    ''' </summary>
    Private Function AtuEmpresa(ByRef sLinha As String, sGetdate As String, sDtOnline As String) As Boolean
        Try
            Dim sAux As New String(String.Empty)
            Dim oDt As New DataTable
            Dim fEmpresas As ClassEstrutura.TB_EMPRESAS = Nothing
            Try
                AtuEmpresa = False
                Mensagem("Empresa", False, False)
                _strGeral = Nothing
                sLinha &= "Verificando Banco AtuEmpresa." + vbNewLine
                ' VerOn's result is kept in the shared _bOnline field and decides whether anything
                ' is read at all; when offline the function returns False without throwing.
                _bOnline = VerOn(_oComandoOnline, False)
                sLinha &= "Conectado Banco AtuEmpresa Online = " & _bOnline & vbCrLf
                If _bOnline Then
                    sLinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbCrLf
                    _oComandoOnline.CommandText = CommandSql.Empresa(ProPublicas.sCodLoja, sDtOnline)
                    ' When GenericReadSql returns False the rows block is skipped and the function
                    ' still returns True.
                    If _oAdo.GenericReadSql(oDt, _oComandoOnline, "Empresas", Nothing, True) Then
                        If oDt.Rows.Count > 0 Then
                            sLinha &= "Dado(s) Encontrado(s) " & oDt.Rows.Count & "." + vbNewLine
                            For J As Integer = 0 To oDt.Rows.Count - 1
                                ' Progress text has no space before the counter, so the third of
                                ' five rows shows "AtuEmpresa3 De 5".
                                Mensagem("AtuEmpresa" & (J + 1) & " De " & oDt.Rows.Count, False, False)
                                With oDt.Rows(J)
                                    ' Clearing the record for each row matters because the date
                                    ' fields below are only assigned when not DBNull; without the
                                    ' reset a null date would keep the previous row's value.
                                    fEmpresas = Nothing
                                    ' Text columns mostly go through ToString, which turns DBNull
                                    ' into an empty string, but the CInt and CDec columns below
                                    ' must hold values: a DBNull there throws, and the Catch turns
                                    ' it into the wrapped "Erro AtuEmpresa" exception.
                                    fEmpresas.sCOD_LOJA = .Item("COD_LOJA").trim
                                    fEmpresas.sDSC_LOJA = CStr(.Item("DSC_LOJA"))
                                    fEmpresas.sCOD_REGIME = .Item("COD_REGIME").ToString
                                    fEmpresas.sCOD_DESCONTO_VENDEDOR = .Item("COD_DESCONTO_VENDEDOR").ToString
                                    fEmpresas.sCOD_GRUPO = .Item("COD_GRUPO").ToString
                                    fEmpresas.sCOD_RAMO = .Item("COD_RAMO").ToString
                                    fEmpresas.sCOD_TABELA_PADRAO = .Item("COD_TABELA_PADRAO").ToString
                                    fEmpresas.sCOD_USUARIO = .Item("COD_USUARIO").ToString
                                    fEmpresas.sCOD_VERSAO = .Item("COD_VERSAO").ToString
                                    fEmpresas.sDSC_RAZAO_SOCIAL = .Item("DSC_RAZAO_SOCIAL").ToString
                                    fEmpresas.sNRO_CNPJ = .Item("NRO_CNPJ").ToString
                                    fEmpresas.sNRO_IMOVEL = .Item("NRO_IMOVEL").ToString.Trim
                                    fEmpresas.sDSC_BAIRRO = .Item("DSC_BAIRRO").ToString
                                    fEmpresas.sDSC_BANCO = .Item("DSC_BANCO").ToString
                                    fEmpresas.sDSC_USUARIO = .Item("DSC_USUARIO").ToString
                                    fEmpresas.sDSC_ENDERECO = .Item("DSC_ENDERECO").ToString
                                    fEmpresas.sNRO_CEP = .Item("NRO_CEP").ToString
                                    fEmpresas.sDSC_MUNICIPIO = .Item("DSC_MUNICIPIO").ToString
                                    fEmpresas.sNRO_DDD = .Item("NRO_DDD").ToString
                                    fEmpresas.sNRO_TELEFONE = .Item("NRO_TELEFONE").ToString
                                    fEmpresas.sUf = .Item("UF").ToString
                                    fEmpresas.sDSC_INSCRICAO_ESTADUAL = .Item("DSC_INSCRICAO_ESTADUAL").ToString
                                    fEmpresas.sDSC_EMAIL = .Item("DSC_EMAIL").ToString
                                    fEmpresas.sDSC_FANTASIA = .Item("DSC_FANTASIA").ToString
                                    fEmpresas.sDSC_COMPLEMENTO = .Item("DSC_COMPLEMENTO").ToString
                                    fEmpresas.sDSC_AVISTA = .Item("DSC_AVISTA").ToString
                                    fEmpresas.sDSC_PRAZO = .Item("DSC_PRAZO").ToString
                                    ' Dates are converted by _oData.DToST before storage, and only
                                    ' non-null dates are converted.
                                    If .Item("DTA_FATURAMENTO") IsNot DBNull.Value Then fEmpresas.sDTA_FATURAMENTO = _oData.DToST(CDate(.Item("DTA_FATURAMENTO")), False)
                                    If .Item("DTA_FATURAMENTO_ANTERIOR") IsNot DBNull.Value Then fEmpresas.sDTA_FATURAMENTO_ANTERIOR = _oData.DToST(CDate(.Item("DTA_FATURAMENTO_ANTERIOR")), False)
                                    fEmpresas.sFLG_ACRESCIMO = .Item("FLG_ACRESCIMO").ToString
                                    fEmpresas.sFLG_TIPO_ACRESCIMO = .Item("FLG_TIPO_ACRESCIMO").ToString
                                    fEmpresas.dPER_ACRESCIMO = CDec(.Item("PER_ACRESCIMO"))
                                    fEmpresas.sFLG_ARREDONDAMENTO = .Item("FLG_ARREDONDAMENTO").ToString
                                    fEmpresas.sFLG_ATUALIZA_LOJAS = .Item("FLG_ATUALIZA_LOJAS").ToString
                                    fEmpresas.sFLG_CADASTRO_PRODUTO = .Item("FLG_CADASTRO_PRODUTO").ToString
                                    fEmpresas.sFLG_CODIGO_CLIENTE = .Item("FLG_CODIGO_CLIENTE").ToString
                                    fEmpresas.sFLG_CODIGO_DEPENDENTE = .Item("FLG_CODIGO_DEPENDENTE").ToString
                                    fEmpresas.sFLG_CODIGO_FORNECEDOR = .Item("FLG_CODIGO_FORNECEDOR").ToString
                                    fEmpresas.sFLG_CODIGO_ORCAMENTO = .Item("FLG_CODIGO_ORCAMENTO").ToString
                                    fEmpresas.sFLG_CODIGO_PRODUTO = .Item("FLG_CODIGO_PRODUTO").ToString
                                    fEmpresas.sFLG_COMISSAO = .Item("FLG_COMISSAO").ToString
                                    fEmpresas.sFLG_COMPRA_CLIENTE = .Item("FLG_COMPRA_CLIENTE").ToString
                                    fEmpresas.sFLG_CONFIRMA_ORCAMENTO = .Item("FLG_CONFIRMA_ORCAMENTO").ToString
                                    fEmpresas.sFLG_ESTOQUE = .Item("FLG_ESTOQUE").ToString
                                    fEmpresas.sFLG_MARGEM_FIXO = .Item("FLG_MARGEM_FIXO").ToString
                                    fEmpresas.sFLG_RECEPCAO = .Item("FLG_RECEPCAO").ToString
                                    fEmpresas.sFLG_QUANTIDADE = .Item("FLG_QUANTIDADE").ToString
                                    fEmpresas.sFLG_PRECO = .Item("FLG_PRECO").ToString
                                    fEmpresas.sFLG_SEM_ESTOQUE = .Item("FLG_SEM_ESTOQUE").ToString
                                    fEmpresas.sFLG_SOBRE_DESCONTO = .Item("FLG_SOBRE_DESCONTO").ToString
                                    fEmpresas.sFLG_SOMA_QUANTIDADE = .Item("FLG_SOMA_QUANTIDADE").ToString
                                    fEmpresas.sFLG_TROCO = .Item("FLG_TROCO").ToString
                                    fEmpresas.sFLG_KIT = .Item("FLG_KIT").ToString
                                    fEmpresas.sMTS_LOJA = .Item("MTS_LOJA").ToString
                                    fEmpresas.sNRO_INICIAL = .Item("NRO_INICIAL").ToString
                                    fEmpresas.sNRO_IP = .Item("NRO_IP").ToString
                                    fEmpresas.sNRO_PORTA = .Item("NRO_PORTA").ToString
                                    fEmpresas.sPWD_EMAIL = .Item("PWD_EMAIL").ToString
                                    fEmpresas.sSMTP_EMAIL = .Item("SMTP_EMAIL").ToString
                                    fEmpresas.sPWD_BANCO = .Item("PWD_BANCO").ToString
                                    fEmpresas.iIDE_CASAS_QUANTIDADE = CInt(.Item("IDE_CASAS_QUANTIDADE"))
                                    fEmpresas.iIDE_CASAS_VALOR = CInt(.Item("IDE_CASAS_VALOR"))
                                    fEmpresas.iNRO_DIAS_BACKUP = CInt(.Item("NRO_DIAS_BACKUP"))
                                    fEmpresas.iNRO_DIAS_ORCAMENTO = CInt(.Item("NRO_DIAS_ORCAMENTO"))
                                    fEmpresas.iQTD_FUNCIONARIOS = CInt(.Item("QTD_FUNCIONARIOS"))
                                    fEmpresas.iQTD_PARCELAS = CInt(.Item("QTD_PARCELAS"))
                                    fEmpresas.dPER_MAXIMO_PRECO = CDec(.Item("PER_MAXIMO_PRECO"))
                                    fEmpresas.sFLG_FISCAL = .Item("FLG_FISCAL").ToString
                                    fEmpresas.sFLG_ORCAMENTO = .Item("FLG_ORCAMENTO").ToString
                                    If .Item("DTA_SENHA") IsNot DBNull.Value Then fEmpresas.sDTA_SENHA = _oData.DToST(CDate(.Item("DTA_SENHA")), False)
                                    fEmpresas.iQTD_DIAS = CInt(.Item("QTD_DIAS"))
                                    fEmpresas.iQTD_USUARIOS = CInt(.Item("QTD_USUARIOS"))

                                    ' The first rejected company stops the loop and leaves with
                                    ' False, so later rows are not stored and the Update_Down
                                    ' marker is not written; rows stored before it remain.
                                    If Not ClassLocal.VerificaEmpresas(fEmpresas) Then
                                        sLinha &= "Verifica Empresas ERRO" + vbCrLf
                                        Exit Function
                                    End If
                                End With
                            Next
                            ' The marker is only written for an incremental run (non-empty
                            ' sDtOnline) that actually found rows; its result is not checked and
                            ' does not change the return value.
                            If sDtOnline <> String.Empty Then
                                _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "EMPBAS", sGetdate, _sVersao)
                                _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)
                            End If
                        End If
                    End If
                    ' Reached whenever the connection was up, whether or not rows were found.
                    AtuEmpresa = True
                End If
            Catch ex As ThreadAbortException
            Catch ex As Exception
                ' The inner handler wraps the error and the outer handler catches that wrapper,
                ' logs it and wraps it again, so a cast failure with message "X" reaches the
                ' caller as "Erro AtuEmpresa", "Erro AtuEmpresa", "X" on three lines.
                Throw New Exception("Erro AtuEmpresa" + vbCrLf + ex.Message)
            End Try
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' Only the outer handler writes to sLinha, so the logged text already carries the
            ' inner wrapper.
            sLinha &= "ERRO AtuEmpresa: " & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuEmpresa" + vbCrLf + ex.Message)
        End Try
Fim:
    End Function

    ''' <summary>
    ''' Copies customer addresses selected by CommandSql.Enderecos(sDtOnline) into the local store;
    ''' unlike AtuEmpresa it does not test _bOnline before reading and writes no Update_Down marker.
    ''' The result only turns False once rows are found, so an empty result or a False from
    ''' GenericReadSql returns True, and only a locally rejected address returns False.
    ''' </summary>
    Private Function AtuEnderecos(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim oDt As New DataTable
        Dim fEnderecos As ClassEstrutura.TB_ENDERECOS = Nothing
        Try
            AtuEnderecos = True
            Mensagem("Endereços de Clientes", False, False)
            ' This line reads _strGeral before VerOn is called, so it shows whatever connection
            ' details were last set.
            sLinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbCrLf
            ' VerOn's result is stored but not tested; the read below runs either way.
            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Enderecos(sDtOnline)
            If _oAdo.GenericReadSql(oDt, _oComandoOnline, "TB_ENDERECOS", Nothing, True) Then
                If oDt.Rows.Count > 0 Then
                    AtuEnderecos = False
                    sLinha &= "Dado(s) Encontrado(s) " & oDt.Rows.Count & "." + vbNewLine
                    For J As Integer = 0 To oDt.Rows.Count - 1
                        Mensagem("Endereços de Clientes " & (J + 1) & " De " & oDt.Rows.Count, False, False)
                        ' On every tenth row (J = 0, 10, 20, ...) the loop sleeps 10 ms and pumps
                        ' the message queue so the form keeps repainting; 25 rows give three
                        ' pauses.
                        If (J Mod 10) = 0 Then
                            Threading.Thread.Sleep(10)
                            Application.DoEvents()
                        End If
                        With oDt.Rows(J)
                            fEnderecos = Nothing
                            ' These two keys are assigned straight from the column objects without
                            ' ToString, so a null key throws and the call ends in the wrapped
                            ' "Erro AtuEnderecos" exception.
                            fEnderecos.sCOD_CLIENTE = .Item("COD_CLIENTE")
                            fEnderecos.sCOD_TIPO_ENDERECO = .Item("COD_TIPO_ENDERECO")
                            fEnderecos.sCOD_LOJA = .Item("COD_LOJA").ToString
                            ' Single quotes are stripped from the free-text fields, so a district
                            ' "D'Ouro" is stored as "DOuro".
                            fEnderecos.sBAIRRO = .Item("BAIRRO").ToString.Replace("'", "")
                            fEnderecos.sCOMPL_LOGR = .Item("COMPL_LOGR").ToString.Replace("'", "")
                            fEnderecos.sMUNICIPIO = .Item("MUNICIPIO").ToString.Replace("'", "")
                            fEnderecos.sNOME_LOGRADOURO = .Item("NOME_LOGRADOURO").ToString.Replace("'", "")
                            fEnderecos.sNRO_CEP = .Item("NRO_CEP").ToString
                            fEnderecos.sNRO_FONE = .Item("NRO_FONE").ToString
                            fEnderecos.sNRO_IMOVEL = .Item("NRO_IMOVEL").ToString.Replace("'", "").ToString.Trim

                            ' On rejection the log names both key columns, and Exit Function
                            ' returns the False set when rows were found; addresses already stored
                            ' stay stored.
                            If Not ClassLocal.VerificaEnderecos(fEnderecos) Then
                                sLinha &= "Verifica TB_ENDERECOS ERRO COD_CLIENTE: " & fEnderecos.sCOD_CLIENTE & vbCrLf & "COD_TIPO_ENDERECO: " & fEnderecos.sCOD_TIPO_ENDERECO & vbCrLf
                                Exit Function
                            End If
                        End With
                    Next
                End If
            End If
            ' Sets True again on the normal path; a rejection leaves earlier through Exit Function
            ' and never reaches this line.
            AtuEnderecos = True

        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha &= "ERRO AtuEnderecos: " & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuEnderecos" + vbCrLf + ex.Message)
        End Try
Fim:
    End Function

    ''' <summary>
    ''' Copies product-location records into the local store, either those selected by sDtOnline or,
    ''' when sDtOnline is empty, the whole table. Returns True when the loop finishes, including
    ''' empty reads or a False from GenericReadSql, and False when a record is rejected locally.
    ''' </summary>
    Private Function AtuEnderecoPrd(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim oDt As New DataTable
        Dim fEnderecoPrd As ClassEstrutura.TB_ENDERECO_PRODUTO = Nothing
        Try
            AtuEnderecoPrd = False
            Mensagem("Endereço", False, False)
            sLinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbCrLf
            _bOnline = VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Endereco_Produto()
            ' An incremental run binds sDtOnline to @DTAULTALTERACAO after clearing parameters
            ' left on the shared command by earlier calls.
            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            Else
                ' A full run cuts the query at its first WHERE, found case-insensitively, so
                ' "SELECT ... FROM T WHERE X > @DTAULTALTERACAO" becomes "SELECT ... FROM T " and
                ' the date parameter is no longer referenced.
                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
            End If
            If _oAdo.GenericReadSql(oDt, _oComandoOnline, "TB_ENDERECO_PRODUTO", Nothing, True) Then
                If oDt.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & oDt.Rows.Count & "." + vbNewLine
                    For J As Integer = 0 To oDt.Rows.Count - 1
                        Mensagem("Endereço " & (J + 1) & " De " & oDt.Rows.Count, False, False)
                        If (J Mod 10) = 0 Then
                            Threading.Thread.Sleep(10)
                            Application.DoEvents()
                        End If
                        With oDt.Rows(J)
                            fEnderecoPrd = Nothing
                            ' Rows with a null COD_ENDERECO_PRODUTO are skipped silently rather
                            ' than stored or logged.
                            If Not .Item("COD_ENDERECO_PRODUTO") Is DBNull.Value Then
                                fEnderecoPrd.sCOD_ENDERECO_PRODUTO = .Item("COD_ENDERECO_PRODUTO")
                                fEnderecoPrd.sDSC_ENDERECO_PRODUTO = .Item("DSC_ENDERECO_PRODUTO").ToString
                                If Not ClassLocal.VerificaEnderecoPrd(fEnderecoPrd) Then
                                    sLinha &= "Verifica TB_ENDERECO_PRODUTO ERRO  => COD_ENDERECO_PRODUTO:" & fEnderecoPrd.sCOD_ENDERECO_PRODUTO + vbCrLf
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            AtuEnderecoPrd = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            sLinha &= "Erro AtuEnderecoPrd:" & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuEnderecoPrd" + vbCrLf + ex.Message)
        End Try
Fim:
    End Function

    ''' <summary>
    ''' Applies pending stock movements recorded online for the current store to the local stock
    ''' quantities. It reads movements with status "A" and, for each product found locally, computes
    ''' the new quantity, updates the online movement with status "Q", and only if that write
    ''' succeeds stores the new quantity locally. Returns False only when offline, and True
    ''' otherwise even when single local updates fail.
    ''' </summary>
    Private Function AtuEst(ByRef sLinha As String, sGetdate As String, sDtOnline As String) As Boolean
        Dim oDt As New DataTable
        Dim oDtSql As New DataTable
        Dim nQta As Decimal = CDec(0)
        Try
            AtuEst = False
            Mensagem("AtuEst", False, False)
            _strGeral = Nothing
            sLinha &= "Verificando Banco Atuest." & vbCrLf
            _bOnline = VerOn(_oComandoOnline, False)
            sLinha &= "Conexao AtuEst " & _bOnline & vbCrLf
            If _bOnline Then
                sLinha &= "Data Da Ultima Verificação " & sDtOnline & vbCrLf
                sLinha &= "Banco = " & _strGeral.sBD & "IP = " & _strGeral.sIP & vbCrLf
                ' The read is filtered by store code and status "A"; these parameters are cleared
                ' per row further down, after the read has finished.
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    .AddWithValue("@FLGSTATUS", "A")
                End With
                _oComandoOnline.CommandText = CommandSql.Info_Estoque()
                If _oAdo.GenericReadSql(oDt, _oComandoOnline, "Info", Nothing, True) Then
                    If oDt.Rows.Count > 0 Then
                        sLinha &= "Dado(s) Encontrado(s) " & oDt.Rows.Count & vbCrLf
                        For J As Integer = 0 To oDt.Rows.Count - 1
                            With oDt.Rows(J)
                                oDtSql = New DataTable
                                ' Products not present locally are skipped: no quantity is
                                ' computed and the online movement is left untouched.
                                oDtSql = ClassLocal.PesquisaProdutoEst(Trim(.Item("COD_PRODUTO")))
                                If oDtSql.Rows.Count > 0 Then
                                    ' The starting quantity is re-read from the local store for
                                    ' each movement, so several movements for one product build on
                                    ' each other once each result has been stored.
                                    nQta = CDec(oDtSql.Rows(0).Item("QTA_ESTOQUE"))
                                    ' "S" always subtracts, "M" subtracts only when
                                    ' FLG_INFO_ESTOQUE is "D", and "E" and "A" add. Any other
                                    ' combination, such as "M" with another flag, leaves the
                                    ' quantity unchanged but still runs both updates. With 10 in
                                    ' stock and a movement of 3, "S" gives 7 and "E" gives 13.
                                    If (.Item("FLG_MOVIMENTACAO") = "S") OrElse (.Item("FLG_INFO_ESTOQUE") = "D" AndAlso .Item("FLG_MOVIMENTACAO") = "M") Then
                                        nQta -= .Item("QTA_INFO_ESTOQUE")
                                    ElseIf (.Item("FLG_MOVIMENTACAO") = "E") Then
                                        nQta += .Item("QTA_INFO_ESTOQUE")
                                    ElseIf (.Item("FLG_MOVIMENTACAO") = "A") Then
                                        nQta += .Item("QTA_INFO_ESTOQUE")
                                    End If
                                    _oComandoOnline.CommandText = CommandSql.Update_Info_Estoque()
                                    With oDt.Rows(J)
                                        _oComandoOnline.Parameters.Clear()
                                        _oComandoOnline.Parameters.AddWithValue("@CODPRODUTO", .Item("COD_PRODUTO"))
                                        _oComandoOnline.Parameters.AddWithValue("@DTAINFOESTOQUE", .Item("DTA_INFO_ESTOQUE"))
                                        _oComandoOnline.Parameters.AddWithValue("@FLGMOVIMENTACAO", .Item("FLG_MOVIMENTACAO"))
                                        _oComandoOnline.Parameters.AddWithValue("@CODLOJA", .Item("COD_LOJA"))
                                        _oComandoOnline.Parameters.AddWithValue("@FLGINFOESTOQUE", .Item("FLG_INFO_ESTOQUE"))
                                        _oComandoOnline.Parameters.AddWithValue("@QTAINFOESTOQUE", .Item("QTA_INFO_ESTOQUE"))
                                        ' @FLGSTATUS is bound to "Q" here while the read selected
                                        ' "A"; the other values repeat the movement row's own
                                        ' columns.
                                        _oComandoOnline.Parameters.AddWithValue("@FLGSTATUS", "Q")
                                        _oComandoOnline.Parameters.AddWithValue("@CODUSUARIO", .Item("COD_USUARIO"))
                                        ' The machine name is padded to 100 characters and trimmed
                                        ' again, so the value sent is the name without surrounding
                                        ' spaces.
                                        _oComandoOnline.Parameters.AddWithValue("@DSCMAQUINA", objSTR.PadL(My.Computer.Name, 100, " "c).Trim)
                                    End With


                                    ' The local quantity is written only after the online update
                                    ' reports success, so a failed online write leaves local stock
                                    ' as it was.
                                    If _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True) Then
                                        If ClassLocal.AtualizaEstoque(Trim(.Item("COD_PRODUTO")), nQta) Then
                                            sLinha &= "Atualiza_Estoque AtuEst OK." & vbCrLf
                                        Else
                                            ' A local failure is only logged; the loop goes on to
                                            ' the next movement and the function still returns
                                            ' True.
                                            sLinha &= "Atualiza_Estoque AtuEst Erro Ixrovel." & vbCrLf
                                        End If
                                    End If
                                End If
                            End With
                        Next
                        ' The ESTOQUE marker is written once after all movements, only when some
                        ' were read, whatever their single outcomes; the parameters still on the
                        ' command are those of the last movement.
                        _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "ESTOQUE", sGetdate, _sVersao)
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)
                    End If
                End If
                AtuEst = True
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' There is a single handler here, so unlike AtuEmpresa the exception is wrapped only
            ' once.
            sLinha &= "Erro AtuEst: " & vbCrLf & ex.Message & vbCrLf
            Throw New Exception("Erro AtuEst" + vbCrLf + ex.Message)
        End Try
Fim:
    End Function
#End Region

End Class
