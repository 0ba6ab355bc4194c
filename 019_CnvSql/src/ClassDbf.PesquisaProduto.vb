' Looks up product, customer and seller records in dBase tables through ADOSeven.DBF and copies
' the matching records into DataTables or a DataRow. Each function first resolves the shared base
' path with VerificaPath. It then opens each table under an alias unless that alias is already in
' use, selects an index, and seeks or walks the records. In Finally it closes every table handle
' that ended up at zero or above. PesquisaProduto pairs each product record with its detail record
' through cd_prd, and when several rows match it lets the user pick one through
' browseForm.BrowseTable.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Partial Public Class ClassDbf

#Region "PRODUTO"

    'FUNCAO PARA PESQUISAR PRODUTO DENTRO DE TABELA DE PRODUTO E RETORNA UMA DATATABLE.
    Public Shared Function PesquisaProduto(ByVal sdescricao As String, ByVal bPrimeiro As Boolean) As DataTable
        ' The browse form is only used when more than one product matches, to let the user choose
        ' which row is returned.
        Dim objbro As New browseForm     'OBJETO CLASSE METODO DE PESQUISA NA TABELA
        ' Working table that collects every match; the caller only receives a copy of the single
        ' chosen row.
        Dim dt As New DataTable         'CRIA UMA TABELA TEMPORARIA PARA CAMINHO DA FUNCAO
        Dim dtUser As New DataTable      'CRIA UMA TABELA DE USUARIO PARA O RETORNO FINAL
        Dim numero As Integer = 0       'NUMERO DA TABELA DE PRODUTO
        Dim bEncontrado As Boolean = False
        Dim numeroDet As Integer = 0      'NUMERO DA TABELA DE PRODUTO DETALHE
        Dim bEncontradoDet As Boolean = False
        ' Width of the key field; codes are left-padded to this width so the seek key matches the
        ' fixed-width index entries.
        Dim lCol As Integer = 0             'VARIAVEL QUE INDICA O LENGTH CAMPO QUE SERA CHAVE DA PESQUISA
        Dim sTabela As String = New String(CType(String.Empty, Char()))        'CAMPO DA CHAVE
        Dim sOrig As String = New String(CType(String.Empty, Char()))
        Dim schv As String = New String(CType(String.Empty, Char()))     'CHAVE PARA PESQUISA
        ' Row index returned by the browse form; a negative value means no row was chosen.
        Dim nNumero As Integer = -1
        Try
            PesquisaProduto = New DataTable()
            ' Starting the handles at -1 matters: if neither Used nor SvAbreArq assigns a handle,
            ' the >= 0 checks skip the search and Finally closes nothing.
            numero = -1     'ZERAR NUMERO DA TABELA
            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)
            bEncontrado = ADOSeven.DBF.Used("PR1", numero) 'VERIFICAR SE A TABELA ESTA ABERTA
            numeroDet = -1     'ZERAR NUMERO DA TABELA
            ' The detail table is needed for stock, tax and location fields, so the search below
            ' only runs when both handles are valid.
            Dim bAbertoDet As Boolean = ADOSeven.DBF.Used("PR2", numeroDet) 'VERIFICAR SE A TABELA ESTA ABERTA
            'SE A TABELA DE PRODUTO NAO ESTIVER ABERTA, ABRIR
            If bEncontrado = False Then
                bEncontrado = ADOSeven.DBF.SvAbreArq(numero, "PR1", sPathDBF & "PRDBAS.dbf", sPathDBF, False, False, False) 'ABRIR TABELA DE PRODUTO
            End If
            If bAbertoDet = False Then
                ADOSeven.DBF.SvAbreArq(numeroDet, "PR2", sPathDBFE & "PRDEST.dbf", sPathDBF, False, False, False) 'ABRIR TABELA DE PRODUTO DETALHE
            End If
            'SE A TABELA DE PRODUTO ESTIVER ABERTA E A DETALHE, PESQUISAR
            If numero >= 0 AndAlso numeroDet >= 0 Then
                ' The index must be chosen before RFirst and Find, because the seek key format
                ' depends on which index is active.
                ADOSeven.DBF.Index(numero, "pr11") 'USAR PRODUTO
                ADOSeven.DBF.Index(numeroDet, "pr21") 'USAR PRODUTO DETALHE
                ADOSeven.DBF.RFirst(numero) 'IR PARA O PRIMEIRO PRODUTO
                ' When objAUX.TestNumero accepts the input, it is treated as a code and sought by
                ' index; otherwise it is treated as a description and found by scanning.
                If objAUX.TestNumero(sdescricao) Then

                    lCol = ADOSeven.DBF.LengthCampo(numero, "cd_prd")
                    schv = objSTR.PadL(sdescricao.Trim, lCol, " "c) 'CRIAR CHAVE PARA PESQUISA
                    ' The key is the status letter followed by the padded code. With a field width
                    ' of 6 and input "123", the key is "A   123". Active ("A") records are tried
                    ' first and "E" records only as a fallback.
                    bEncontrado = ADOSeven.DBF.Find(numero, "A" & schv, True, False) 'PESQUISAR PRODUTO
                    If bEncontrado Then
                        ' bEncontradoDet serves as the overall "something matched" flag, and
                        ' sTabela records which field matched so the Select Case below can rescan
                        ' on it.
                        bEncontradoDet = True
                        sTabela = "cd_prd"
                        bEncontrado = True
                    End If
                    If bEncontradoDet = False Then
                        bEncontrado = ADOSeven.DBF.Find(numero, "E" & schv, True, False) 'PESQUISAR PRODUTO
                        If bEncontrado Then
                            bEncontradoDet = True
                            sTabela = "cd_prd"
                            bEncontrado = True
                        End If
                    End If
                    ' If no product code matched, the same input is retried as a barcode on the
                    ' pr13 index. It is padded to the cd_eanpr width, which can differ from the
                    ' cd_prd width.
                    If bEncontrado = False Then
                        ADOSeven.DBF.Index(numero, "pr13") 'USAR PRODUTO
                        lCol = ADOSeven.DBF.LengthCampo(numero, "cd_eanpr")
                        schv = objSTR.PadL(sdescricao.Trim, lCol, " "c) 'CRIAR CHAVE PARA PESQUISA
                        bEncontrado = ADOSeven.DBF.Find(numero, "A" & schv, True, False) 'PESQUISAR PRODUTO
                        If bEncontrado Then
                            bEncontradoDet = True
                            sTabela = "cd_eanpr"
                            bEncontrado = True
                        End If
                        If bEncontradoDet = False Then
                            bEncontrado = ADOSeven.DBF.Find(numero, "E" & schv, True, False) 'PESQUISAR PRODUTO
                            If bEncontrado Then
                                bEncontradoDet = True
                                sTabela = "cd_eanpr"
                                bEncontrado = True
                            End If
                        End If
                    End If
                Else
                    'INDEX E PESQUISAR PELA CONDICAO ESCOLHIDA
                    ADOSeven.DBF.Index(numero, "pr12") 'USAR PRODUTO
                    ' A description search always goes on to the full scan below; no seek is done,
                    ' so the index only sets the scan order.
                    bEncontradoDet = True
                    sTabela = "ds_prd"
                End If

                'SE ENCONTROU, PESQUISAR NA DETALHE
                If bEncontradoDet Then
                    'PESQUISAR PRODUTO NA DETALHE E PREENCHER DATATABLE
                    ADOSeven.DBF.Find(numeroDet, ADOSeven.DBF.FieldAsString(numero, "cd_prd"), True, False) 'PESQUISA DE PRODUTO DETALHE
                    ' Construcaofuncao defines the columns of dt. Every Rows.Add below passes
                    ' values positionally, so their order must match the columns it creates.
                    Construcaofuncao(dt)
                    Select Case sTabela
                        Case "ds_prd"
                            ' Description scan: a record is kept only when its status is "A" and
                            ' its trimmed, upper-cased description equals the trimmed, upper-cased
                            ' input exactly, so a partial description never matches.
                            ADOSeven.DBF.RFirst(numero) 'IR PARA O PRIMEIRO PRODUTO
                            'ITERAR ENQUANTO NAO FOR FIM DE ARQUIVO
                            While ADOSeven.DBF.EOF(numero) = False
                                'SE ENCONTRAR PRODUTO ATIVO COM A DESCRICAO ENTAO PREENCHER TABELA
                                If ADOSeven.DBF.FieldAsString(numero, "St_reg") = "A" AndAlso Trim(ADOSeven.DBF.FieldAsString(numero, sTabela).ToUpper) = Trim(sdescricao.ToUpper) Then
                                    ' The detail cursor is moved to the current product's code so
                                    ' that the detail fields added in this row belong to this
                                    ' product.
                                    ADOSeven.DBF.Find(numeroDet, ADOSeven.DBF.FieldAsString(numero, "cd_prd"), True, False) 'PESQUISA DE PRODUTO DETALHE
                                    ' When FieldCampo reports false for cd_orig, the column still
                                    ' gets "0", so the column count stays fixed.
                                    sOrig = "0"
                                    If ADOSeven.DBF.FieldCampo(numeroDet, "cd_orig") Then
                                        sOrig = ADOSeven.DBF.FieldAsString(numeroDet, "cd_orig")
                                    End If
                                    ' qt_est and qt_pend are parsed into Decimal. Text that does
                                    ' not parse throws, and the Catch below rewraps the error.
                                    dt.Rows.Add(ADOSeven.DBF.FieldAsString(numero, "cd_prd"), ADOSeven.DBF.FieldAsString(numero, "cd_eanpr"), ADOSeven.DBF.FieldAsString(numero, "ds_prd"), ADOSeven.DBF.FieldAsString(numero, "st_reg"), ADOSeven.DBF.FieldAsString(numero, "vl_cpa"), ADOSeven.DBF.FieldAsString(numero, "cd_unva"), ADOSeven.DBF.FieldAsString(numero, "vl_prcat"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_endpr"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_sittrib"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_clasfis"), ADOSeven.DBF.FieldAsString(numeroDet, "gr_fis"), CDec(Decimal.Parse(ADOSeven.DBF.FieldAsString(numeroDet, "qt_est"))), CDec(Decimal.Parse(ADOSeven.DBF.FieldAsString(numeroDet, "qt_pend"))), ADOSeven.DBF.FieldAsString(numeroDet, "vl_ipi"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_secao"), sOrig, ADOSeven.DBF.FieldAsString(numeroDet, "vl_pmu"), ADOSeven.DBF.FieldAsString(numero, "pc_cnvcp"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_mva"))
                                    ' With bPrimeiro, the scan stops at the first match instead of
                                    ' collecting every product with that description.
                                    If bPrimeiro AndAlso dt.Rows.Count > 0 Then
                                        Exit While
                                    End If
                                End If
                                ' When a full pass over the description field ends with no rows,
                                ' the scan restarts once on ds_tec. sTabela is then no longer
                                ' "ds_prd", so the switch cannot repeat, and there are at most two
                                ' passes.
                                ADOSeven.DBF.RNext(numero)
                                'SE NAO ENCONTRAR PELA DESCRICAO, ALTERAR CAMPO PARA BUSCA POR DS_TEC
                                If sTabela = "ds_prd" AndAlso ADOSeven.DBF.EOF(numero) AndAlso dt.Rows.Count = 0 Then
                                    sTabela = "ds_tec"
                                    ADOSeven.DBF.RFirst(numero) 'IR PARA O PRIMEIRO PRODUTO
                                End If
                            End While

                            ' When neither pass matched, the result stays an empty table with no
                            ' columns.
                            If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                                PesquisaProduto = New DataTable()
                            End If
                        Case Else
                            ' A code or barcode match with bPrimeiro adds the record the seek
                            ' landed on. The product cursor is still on it, and the detail cursor
                            ' was positioned just above.
                            If bPrimeiro Then
                                sOrig = "0"
                                If ADOSeven.DBF.FieldCampo(numeroDet, "cd_orig") Then
                                    sOrig = ADOSeven.DBF.FieldAsString(numeroDet, "cd_orig")
                                End If
                                dt.Rows.Add(ADOSeven.DBF.FieldAsString(numero, "cd_prd"), ADOSeven.DBF.FieldAsString(numero, "cd_eanpr"), ADOSeven.DBF.FieldAsString(numero, "ds_prd"), ADOSeven.DBF.FieldAsString(numero, "st_reg"), ADOSeven.DBF.FieldAsString(numero, "vl_cpa"), ADOSeven.DBF.FieldAsString(numero, "cd_unva"), ADOSeven.DBF.FieldAsString(numero, "vl_prcat"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_endpr"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_sittrib"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_clasfis"), ADOSeven.DBF.FieldAsString(numeroDet, "gr_fis"), CDec(Decimal.Parse(ADOSeven.DBF.FieldAsString(numeroDet, "qt_est"))), CDec(Decimal.Parse(ADOSeven.DBF.FieldAsString(numeroDet, "qt_pend"))), ADOSeven.DBF.FieldAsString(numeroDet, "vl_ipi"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_secao"), sOrig, ADOSeven.DBF.FieldAsString(numeroDet, "vl_pmu"), ADOSeven.DBF.FieldAsString(numero, "pc_cnvcp"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_mva"))
                            Else
                                ' Without bPrimeiro, the whole table is rescanned for every active
                                ' record whose trimmed code or barcode equals the trimmed input.
                                ' For example, " 123 " matches a stored "   123". If the seek only
                                ' found an "E" record, this scan can add nothing.
                                ADOSeven.DBF.RFirst(numero) 'IR PARA O PRIMEIRO PRODUTO
                                'ITERAR ENQUANTO NAO FOR FIM DE ARQUIVO
                                While ADOSeven.DBF.EOF(numero) = False
                                    'SE ENCONTRAR PRODUTO ATIVO COM A CHAVE ENTAO PREENCHER TABELA
                                    If Trim(ADOSeven.DBF.FieldAsString(numero, "St_reg")) = "A" AndAlso Trim(ADOSeven.DBF.FieldAsString(numero, sTabela)) = Trim(sdescricao) Then
                                        ADOSeven.DBF.Find(numeroDet, ADOSeven.DBF.FieldAsString(numero, "cd_prd"), True, False) 'PESQUISA DE PRODUTO DETALHE
                                        sOrig = "0"
                                        If ADOSeven.DBF.FieldCampo(numeroDet, "cd_orig") Then
                                            sOrig = ADOSeven.DBF.FieldAsString(numeroDet, "cd_orig")
                                        End If
                                        dt.Rows.Add(ADOSeven.DBF.FieldAsString(numero, "cd_prd"), ADOSeven.DBF.FieldAsString(numero, "cd_eanpr"), ADOSeven.DBF.FieldAsString(numero, "ds_prd"), ADOSeven.DBF.FieldAsString(numero, "st_reg"), ADOSeven.DBF.FieldAsString(numero, "vl_cpa"), ADOSeven.DBF.FieldAsString(numero, "cd_unva"), ADOSeven.DBF.FieldAsString(numero, "vl_prcat"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_endpr"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_sittrib"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_clasfis"), ADOSeven.DBF.FieldAsString(numeroDet, "gr_fis"), CDec(Decimal.Parse(ADOSeven.DBF.FieldAsString(numeroDet, "qt_est"))), CDec(Decimal.Parse(ADOSeven.DBF.FieldAsString(numeroDet, "qt_pend"))), ADOSeven.DBF.FieldAsString(numeroDet, "vl_ipi"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_secao"), sOrig, ADOSeven.DBF.FieldAsString(numeroDet, "vl_pmu"), ADOSeven.DBF.FieldAsString(numero, "pc_cnvcp"), ADOSeven.DBF.FieldAsString(numeroDet, "cd_mva"))
                                    End If
                                    ' Advancing happens outside the match test, so every record is
                                    ' visited once.
                                    ADOSeven.DBF.RNext(numero)
                                End While
                            End If
                    End Select

                End If


                'E ENTAO MONTAR A TABELA DE RETORNO PARA APRESENTAR NO GRID
                If bEncontradoDet AndAlso dt.Rows.Count > 0 Then
                    ' The result gets the same columns as dt, so a row can be copied field by
                    ' field by column name.
                    Construcaofuncao(PesquisaProduto)
                    ' A single match is returned directly, without showing the browse form.
                    If dt.Rows.Count = 1 Then
                        PesquisaProduto.Rows.Add(dt.Rows(0)("cd_prd"), dt.Rows(0)("cd_eanpr"), dt.Rows(0)("ds_prd"), dt.Rows(0)("st_reg"), dt.Rows(0)("vl_cpa"), dt.Rows(0)("cd_unva"), dt.Rows(0)("vl_prcat"), dt.Rows(0)("cd_endpr"), dt.Rows(0)("cd_sittrib"), dt.Rows(0)("cd_clasfis"), dt.Rows(0)("gr_fis"), dt.Rows(0)("qt_est"), dt.Rows(0)("qt_pend"), dt.Rows(0)("vl_ipi"), dt.Rows(0)("cd_secao"), dt.Rows(0)("cd_orig"), dt.Rows(0)("vl_pmu"), dt.Rows(0)("pc_cnvcp"), dt.Rows(0)("cd_mva"))
                    Else
                        ' BrowseTable shows all collected rows. A non-negative return is taken as
                        ' the index of the chosen row in dt.
                        nNumero = objbro.BrowseTable(Nothing, dt, "PRODUTO", "O"c)
                        ' When nothing is chosen, the result keeps its columns but has no rows.
                        If nNumero >= 0 Then
                            PesquisaProduto.Rows.Add(dt.Rows(nNumero)("cd_prd"), dt.Rows(nNumero)("cd_eanpr"), dt.Rows(nNumero)("ds_prd"), dt.Rows(nNumero)("st_reg"), dt.Rows(nNumero)("vl_cpa"), dt.Rows(nNumero)("cd_unva"), dt.Rows(nNumero)("vl_prcat"), dt.Rows(nNumero)("cd_endpr"), dt.Rows(nNumero)("cd_sittrib"), dt.Rows(nNumero)("cd_clasfis"), dt.Rows(nNumero)("gr_fis"), dt.Rows(nNumero)("qt_est"), dt.Rows(nNumero)("qt_pend"), dt.Rows(nNumero)("vl_ipi"), dt.Rows(nNumero)("cd_secao"), dt.Rows(nNumero)("cd_orig"), dt.Rows(nNumero)("vl_pmu"), dt.Rows(nNumero)("pc_cnvcp"), dt.Rows(nNumero)("cd_mva"))
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure, including a parse error, is rethrown with the function name prefixed to
            ' the message.
            Throw New Exception("Erro PesquisaProduto" & vbNewLine & ex.Message)
        Finally
            ' Both tables are closed whenever their handle is valid, including when the alias was
            ' already open before this call.
            If numero >= 0 Then ADOSeven.DBF.CloseDBF(numero) 'FECHAR PRODUTO
            If numeroDet >= 0 Then ADOSeven.DBF.CloseDBF(numeroDet) 'FECHAR PRODUTO DETALHE
        End Try
    End Function

#End Region

#Region "CLIENTE"

    'FUNCAO PARA VERIFICAR SE O CPF/CNPJ ESTA CADASTRADO, RETORNA BOOLEAN
    Public Shared Function VerificaCliente(ByVal sCpf As String) As Boolean
        ' Handle of the customer table under alias CBS; -1 means it is not open.
        Dim inum As Integer   'NUMERO DA TABELA DE CLIENTE
        Dim ilen As Integer     'TAMANHO DO CAMPO CPF/CNPJ
        Try
            VerificaCliente = False
            inum = -1
            VerificaPath()
            '1. ABRIR TABELA CBS
            inum = -1
            ' 15 is only a starting value; it is replaced by the real field width once the table
            ' is open.
            ilen = 15
            If ADOSeven.DBF.Used("CBS", inum) = False Then
                ADOSeven.DBF.SvAbreArq(inum, "CBS", sPathDBF & "Clibas.dbf", sPathDBF, False, False, False)
            End If
            If inum >= 0 Then
                ADOSeven.DBF.Index(inum, "cbs2")
                ' The CPF/CNPJ is left-padded to this width so it lines up with the stored
                ' fixed-width values in the cbs2 index.
                ilen = ADOSeven.DBF.LengthCampo(inum, "nr_cgcpf")
                'BUSCANDO CLIENTE
                ADOSeven.DBF.RFirst(inum) 'IR PARA O PRIMEIRO CLIENTE
                ' The result is simply whether the seek succeeded. With width 15, "12345678901"
                ' becomes four spaces followed by the 11 digits. When the table cannot be opened,
                ' the result stays False.
                VerificaCliente = ADOSeven.DBF.Find(inum, objSTR.PadL(sCpf, ilen, " "c), True, False)
            End If
        Catch ex As Exception
            ' Whatever value is set here, the exception still propagates to the caller.
            VerificaCliente = False
            Throw ex
        Finally
            'FECHAR TABELA
            If inum >= 0 Then ADOSeven.DBF.CloseDBF(inum)
        End Try
    End Function

    'FUNCAO PARA LISTAR CLIENTES CONFORME A SITUACAO, RETORNA DATATABLE
    Public Shared Function VerificaCliente(ByVal bAtivo As Boolean, ByVal bInativo As Boolean, ByVal bCpf As Boolean) As DataTable
        ' Handles start invalid again at -1 below; the zero here is overwritten before any use.
        Dim inum As Integer = 0   'NUMERO DA TABELA DE CLIENTE
        Dim inumDet As Integer = 0 'NUMERO DA TABELA DE CLIENTE DETALHE
        ' Per-record flag that decides whether the current customer is added to the result.
        Dim bEncontrouDet As Boolean
        Dim dtUser As DataTable = New DataTable      'CRIA UMA TABELA DE CLIENTES PARA O RETORNO FINAL
        Try
            'INICIALIZAR VARIAVEIS
            VerificaCliente = New DataTable()
            inum = -1
            inumDet = -1
            VerificaPath()
            bEncontrouDet = False
            '1. ABRE TABELA CLIENTE E CLIENTE DETALHE
            ContrucaoCliente(dtUser)
            If ADOSeven.DBF.Used("CBS", inum) = False Then
                ADOSeven.DBF.SvAbreArq(inum, "CBS", sPathDBF & "Clibas.dbf", sPathDBF, False, False, False)
            End If
            If ADOSeven.DBF.Used("CDT", inumDet) = False Then
                ADOSeven.DBF.SvAbreArq(inumDet, "CDT", sPathDBF & "Clidet.dbf", sPathDBF, False, False, False)
            End If
            ' Customers are listed only when both the base and the detail table are open;
            ' otherwise the empty, column-only table is returned.
            If inum >= 0 AndAlso inumDet >= 0 Then
                ADOSeven.DBF.Index(inum, "cbs1")
                ADOSeven.DBF.Index(inumDet, "cdt1")
                'ALIMENTAR DATATABLE COM OS CLIENTES
                ADOSeven.DBF.RFirst(inum) 'IR PARA O PRIMEIRO CLIENTE
                ' Every customer record is visited, and the flags below decide which ones are
                ' kept.
                While ADOSeven.DBF.EOF(inum) = False
                    'VALIDAR A SITUACAO DO CLIENTE (ATIVO/INATIVO)
                    If bAtivo AndAlso bInativo Then
                        bEncontrouDet = True
                    ElseIf bAtivo AndAlso Trim(ADOSeven.DBF.FieldAsString(inum, "st_reg")) = "A" Then
                        bEncontrouDet = True
                    ElseIf bInativo AndAlso Trim(ADOSeven.DBF.FieldAsString(inum, "st_reg")) = "E" Then
                        bEncontrouDet = True
                    Else
                        bEncontrouDet = False
                    End If
                    'VERIFICANDO SE É UM CLIENTE QUE SERÁ CONSTRUIDO PARA PASSAR A DATATABLE
                    If bEncontrouDet Then
                        'PESQUISAR SE ENCONTRA NA TABELA DETALHE
                        ADOSeven.DBF.RFirst(inumDet) 'PRIMEIRO REGISTRO
                        ' The detail is sought by status followed by customer code, both
                        ' untrimmed, so the key keeps the stored field widths. A customer without
                        ' a detail record is skipped.
                        If ADOSeven.DBF.Find(inumDet, ADOSeven.DBF.FieldAsString(inum, "st_reg") & ADOSeven.DBF.FieldAsString(inum, "cd_cli"), True, False) Then
                            'VERIFICAR SE PRECISA CPF/CNPJ PREENCHIDO 
                            If bCpf Then bEncontrouDet = ADOSeven.DBF.FieldAsString(inumDet, "nr_cgcpf").Trim <> String.Empty
                            'SE CONSISTIR CPF/CNPJ PREENCHIDO 
                            If bEncontrouDet Then
                                ' Values are added positionally, so their order must match the
                                ' columns made by ContrucaoCliente. nr_cgcpf is taken from the
                                ' detail table, not the base table.
                                dtUser.Rows.Add(ADOSeven.DBF.FieldAsString(inum, "cd_bco"), ADOSeven.DBF.FieldAsString(inum, "cd_cart"), ADOSeven.DBF.FieldAsString(inum, "cd_cli"), ADOSeven.DBF.FieldAsString(inum, "cd_sqent"), ADOSeven.DBF.FieldAsString(inum, "cd_tprc"), ADOSeven.DBF.FieldAsString(inum, "cd_trans"), ADOSeven.DBF.FieldAsString(inum, "cd_uf"), ADOSeven.DBF.FieldAsString(inum, "ds_bair"), ADOSeven.DBF.FieldAsString(inum, "ds_compl"), ADOSeven.DBF.FieldAsString(inum, "ds_end"), ADOSeven.DBF.FieldAsString(inum, "ds_munic"), ADOSeven.DBF.FieldAsString(inum, "ds_pais"), ADOSeven.DBF.FieldAsString(inum, "ds_razsc"), ADOSeven.DBF.FieldAsString(inum, "dt_exc"), ADOSeven.DBF.FieldAsString(inum, "gr_blq"), ADOSeven.DBF.FieldAsString(inum, "id_hist"), ADOSeven.DBF.FieldAsString(inum, "nr_cep"), ADOSeven.DBF.FieldAsString(inumDet, "nr_cgcpf"), ADOSeven.DBF.FieldAsString(inum, "nr_doc"), ADOSeven.DBF.FieldAsString(inum, "nr_doc2"), ADOSeven.DBF.FieldAsString(inum, "nr_fax"), ADOSeven.DBF.FieldAsString(inum, "tp_doc"), ADOSeven.DBF.FieldAsString(inum, "tp_doc2"), ADOSeven.DBF.FieldAsString(inum, "hr_stamp"), ADOSeven.DBF.FieldAsString(inum, "st_reg"), ADOSeven.DBF.FieldAsString(inumDet, "cd_clirel"), ADOSeven.DBF.FieldAsString(inumDet, "cd_setor"), ADOSeven.DBF.FieldAsString(inumDet, "cd_vend"), ADOSeven.DBF.FieldAsString(inumDet, "ds_contt"), ADOSeven.DBF.FieldAsString(inumDet, "ds_fanta"), ADOSeven.DBF.FieldAsString(inumDet, "dt_nasc"), ADOSeven.DBF.FieldAsString(inumDet, "dt_venc"), ADOSeven.DBF.FieldAsString(inumDet, "gr_cli"), ADOSeven.DBF.FieldAsString(inumDet, "id_dsc"), ADOSeven.DBF.FieldAsString(inumDet, "id_blqm"), ADOSeven.DBF.FieldAsString(inumDet, "id_clipr"), ADOSeven.DBF.FieldAsString(inumDet, "id_corr"), ADOSeven.DBF.FieldAsString(inumDet, "id_limcr"), ADOSeven.DBF.FieldAsString(inumDet, "id_arqsai"), ADOSeven.DBF.FieldAsString(inumDet, "id_arqent"), ADOSeven.DBF.FieldAsString(inumDet, "id_acucli"), ADOSeven.DBF.FieldAsString(inumDet, "id_forca"), ADOSeven.DBF.FieldAsString(inumDet, "id_tkdeb"), ADOSeven.DBF.FieldAsString(inumDet, "id_tksim"), ADOSeven.DBF.FieldAsString(inumDet, "id_entr"), ADOSeven.DBF.FieldAsString(inumDet, "nr_cel"), ADOSeven.DBF.FieldAsString(inumDet, "nr_fone"), ADOSeven.DBF.FieldAsString(inumDet, "nr_bkpinf"), ADOSeven.DBF.FieldAsString(inumDet, "nr_carenc"), ADOSeven.DBF.FieldAsString(inumDet, "pc_dsc"), ADOSeven.DBF.FieldAsString(inumDet, "pc_cms"), ADOSeven.DBF.FieldAsString(inumDet, "pc_acresc"), ADOSeven.DBF.FieldAsString(inumDet, "pc_pgtdp"), ADOSeven.DBF.FieldAsString(inumDet, "pc_encg"), ADOSeven.DBF.FieldAsString(inumDet, "tab_pad"), ADOSeven.DBF.FieldAsString(inumDet, "tp_cli"), ADOSeven.DBF.FieldAsString(inumDet, "tp_pgt"), ADOSeven.DBF.FieldAsString(inumDet, "vl_penpg"), ADOSeven.DBF.FieldAsString(inumDet, "vl_limcr"), ADOSeven.DBF.FieldAsString(inumDet, "vl_entr"))
                            End If
                        End If
                    End If
                    ' The base cursor advances whether or not the record was kept.
                    ADOSeven.DBF.RNext(inum)
                End While
            End If
            ' The returned table has the columns even when no customer passed the filters.
            VerificaCliente = dtUser
        Catch ex As Exception
            VerificaCliente = New DataTable()
            Throw ex
        Finally
            'FECHAR TABELAS
            If inum >= 0 Then ADOSeven.DBF.CloseDBF(inum) 'FECHAR CLIENTE
            ' Both handles are closed whenever valid, including after an exception.
            If inumDet >= 0 Then ADOSeven.DBF.CloseDBF(inumDet) 'FECHAR CLIENTE DETALHE
        End Try
    End Function

#End Region

#Region "VENEDORES"

    'FUNCAO PARA VERIFICAR O CAMINHO DAS TABELAS
    Public Shared Sub VerificaPath()
        ' Resolves the base path used by ADOSeven.DBF.Iniciar.
        Try
            ' An empty path falls back to the process's current directory with a trailing
            ' backslash.
            If _sPath = String.Empty Then
                _sPath = CurDir & "\"
            Else
                ' A non-empty path is handed to objAUX.AjeitaPath together with the separator.
                objAUX.AjeitaPath(_sPath, "\")
            End If
        Catch ex As Exception
            ' The error message gets the routine name as a prefix.
            Throw New Exception("Erro VerificaPath" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first seller record whose trimmed cd_user equals sUser, or Nothing when there is
    ''' none.
    ''' </summary>
    Public Shared Function Venestr(ByVal sUser As Object) As DataRow
        ' Handle of the seller table; -1 means it is not open.
        Dim inum As Integer = 0   'NUMERO DA TABELA DE VENDEDORES
        ' Collects every record for the user; only its first row is returned.
        Dim dtUser As New DataTable   'CRIA UMA TABELA DE USUARIO PARA O RETORNO FINAL
        Try
            inum = -1
            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)
            ConstrucaoVenestr(dtUser)
            If ADOSeven.DBF.Used("ven", inum) = False Then
                ' This open passes True for the two flags that the product and customer opens pass
                ' as False.
                ADOSeven.DBF.SvAbreArq(inum, "ven", sPathDBF & "VENESTR.dbf", sPathDBF, False, True, True)
            End If
            If inum >= 0 Then
                ADOSeven.DBF.Index(inum, "VEN1")

                'ALIMENTAR DATATABLE COM OS DADOS DO VENDEDOR DO USUARIO
                ADOSeven.DBF.RFirst(inum) 'IR PARA O PRIMEIRO REGISTRO
                While ADOSeven.DBF.EOF(inum) = False
                    ' sUser is an Object, so under Option Strict Off this is a late-bound
                    ' comparison. Only the stored value is trimmed; the argument is compared as
                    ' given.
                    If Trim(ADOSeven.DBF.FieldAsString(inum, "cd_user")) = sUser Then
                        ' Columns are filled positionally, so this order must match the columns
                        ' created by ConstrucaoVenestr.
                        dtUser.Rows.Add(ADOSeven.DBF.FieldAsString(inum, "cd_user"), ADOSeven.DBF.FieldAsString(inum, "cd_regvd"), ADOSeven.DBF.FieldAsString(inum, "gr_com_v"), ADOSeven.DBF.FieldAsString(inum, "id_altvl"), ADOSeven.DBF.FieldAsString(inum, "pc_limd1"), ADOSeven.DBF.FieldAsString(inum, "id_vdpra"), ADOSeven.DBF.FieldAsString(inum, "hr_stamp"), ADOSeven.DBF.FieldAsString(inum, "vl_accom"), ADOSeven.DBF.FieldAsString(inum, "vl_acvda"), ADOSeven.DBF.FieldAsString(inum, "vl_pgcom"))
                    End If
                    ' The whole table is scanned, so every record for the user is collected even
                    ' though only the first is used.
                    ADOSeven.DBF.RNext(inum)
                End While
            End If
            ' With no matching record, or when the table could not be opened, the function returns
            ' Nothing.
            If dtUser.Rows.Count > 0 Then
                ' The returned row still belongs to dtUser, so its columns can be read by name.
                Venestr = dtUser.Rows(0)
            Else
                Venestr = Nothing
            End If
        Catch ex As Exception
            ' Errors are rethrown with the function name prefixed to the message.
            Throw New Exception("Erro Venestr" & vbNewLine & ex.Message)
        Finally
            'FECHAR TABELA
            If inum >= 0 Then ADOSeven.DBF.CloseDBF(inum)
        End Try
    End Function

#End Region

End Class
