' Uploads a store's daily sales items, purchase items, payable titles and stock snapshot to a
' remote endpoint, with an INI file as a ledger of records already accepted. Executar runs a pass
' only after the due time set by IniciarNovoTimer; ExecutarUP picks the date range and calls
' UP_Vendas, UP_Compras, UP_ContasPagar and UP_Estoque in turn. Each step queries rows, batches
' them per day, skips keys ControlarINI reports as "O", and hands each batch to an Enviar method
' that posts it and marks every sent key "O". Each step rewrites the shared range fields, and a
' tsStatus above StatusProcessando stops all loops.
Imports System.Collections.Generic
Imports System.IO
Imports System.Security.Cryptography

Imports Integracao.Integracoes
Imports Auxiliares
Imports Auxiliares.Publicas
Imports RestSharp
Imports System.Data.SqlClient


Public Class ClassFarmaciasAPP

  ''' <summary>
  ''' Default upload interval in seconds: GetValoresDefault seeds TimeOutUP with it, and
  ''' IniciarNovoTimer substitutes it for a zero TimeOutUP, so an upload pass then repeats every
  ''' 7200 s, two hours.
  ''' </summary>
  Private Const cstiTimeOutUP As Integer = 7200       'tempo em segundos
  ''' <summary>
  ''' Default download interval in seconds, substituted by IniciarNovoTimer when TimeOutDN is zero.
  ''' </summary>
  Private Const cstiTimeOutDN As Integer = 30       'tempo em segundos

  ''' <summary>
  ''' Shared integration context: processing status, message display, the F6 date list and the base
  ''' path for the ledger file.
  ''' </summary>
  Private oClassIntegracoes As ClassIntegracoes
  ''' <summary>
  ''' Configuration of this integration: the intervals read by IsTimeOut, the description that names
  ''' the ledger file and the code used to find a manual F6 range.
  ''' </summary>
  Private oIntegracoesDados As ClassIntegracoes.IntegracoesAtivas
  Private oIntegracoesDadosProdutos As List(Of ClassIntegracoes.IntegracoesDadosProdutos)
  ''' <summary>
  ''' API client built in the constructor from the same context; every Enviar method posts through
  ''' it.
  ''' </summary>
  Private oClassFarmaciasAPPAPI As ClassFarmaciasAPPAPI
  Private oJSON As clsXMLJSonClass

  ''' <summary>
  ''' Path of the INI ledger: section "&lt;type&gt; &lt;day&gt;" holds one key per record, set to
  ''' "O" once posted, and section "Geral" lists those day sections so VerificarControleDiario can
  ''' purge old ones.
  ''' </summary>
  Private FileINIInt As String
  Private FileClientesTXT As String

  ''' <summary>
  ''' "U" selects the upload pass in Executar and the TimeOutUP interval; other values take the
  ''' download branch.
  ''' </summary>
  Private sQuemChama As String
  ''' <summary>
  ''' Moment after which the next pass is due; the constructor sets it to the creation time, so the
  ''' first Executar call after that runs a pass.
  ''' </summary>
  Private dTimerTH As DateTime

  ''' <summary>
  ''' Shared range state: prDtMovimento is the day returned by the current step's last-date query,
  ''' and prDtInicio and prDtFim are the inclusive day range it queries; each UP_ method may rewrite
  ''' all three.
  ''' </summary>
  Private prDtMovimento As String
  Private prDtInicio As String
  Private prDtFim As String

  ''' <summary>
  ''' Exposes the shared field; after a pass it holds the day chosen by the last UP_ method that
  ''' found one.
  ''' </summary>
  Public Property DtMovimento As String
    Get
      Return prDtMovimento
    End Get
    Set(value As String)
      prDtMovimento = value
    End Set
  End Property

  Public Property DtInicio As String
    Get
      Return prDtInicio
    End Get
    Set(value As String)
      prDtInicio = value
    End Set
  End Property

  Public Property DtFim As String
    Get
      Return prDtFim
    End Get
    Set(value As String)
      prDtFim = value
    End Set
  End Property

  ''' <summary>
  ''' Stores the context objects, builds the API client from them and derives the ledger path, e.g.
  ''' a description X under the integration path gives X.ini in that folder.
  ''' </summary>
  Sub New(ByVal psQuemChama As String,
          ByVal poClassIntegracoes As ClassIntegracoes,
          ByVal poIntegracaoDados As ClassIntegracoes.IntegracoesAtivas,
          ByVal poIntegracoesDadosProdutos As List(Of ClassIntegracoes.IntegracoesDadosProdutos))

    sQuemChama = psQuemChama

    oClassIntegracoes = poClassIntegracoes
    oIntegracoesDados = poIntegracaoDados
    oIntegracoesDadosProdutos = poIntegracoesDadosProdutos

    oClassFarmaciasAPPAPI = New ClassFarmaciasAPPAPI(oClassIntegracoes, oIntegracoesDados)

    FileINIInt = Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao) & ".ini"
    FileClientesTXT = Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao) & "_ClientesTXT.txt"

    prDtMovimento = ""
    prDtInicio = ""
    prDtFim = ""

    dTimerTH = DateTime.Now

  End Sub


  ''' <summary>
  ''' Returns the commission amount for one sale item row and outputs through dPer_Comissao the
  ''' percentage actually applied; the branches are tried in order and the first match wins, so the
  ''' quantity flag outranks every per-row override below it.
  ''' </summary>
  Private Function CalcularComissao(ByVal oRow As DataRow, ByRef dPer_Comissao As Double) As Double

    Dim dVlrLiq As Double = 0
    Dim dComissao As Double = 0
    dPer_Comissao = 0
    Dim dPer_Desc As Double = 0
    Dim iQtdItens As Integer

    Try

      dVlrLiq = oRow("vlr_liquido")
      dPer_Comissao = oRow("vl_perc_comissao")
      dPer_Desc = oRow("per_desconto")
      iQtdItens = oRow("qtd_pedido")

      ' The quantity flag applies the row's own percentage straight to the net value, e.g. net 100
      ' at 5 percent gives 5.
      If oRow("flg_produto_quantidade").ToString.Trim = "S" Then         'Comissao por Quantidade 
        dComissao = dVlrLiq * dPer_Comissao / 100
      ElseIf oRow("per_responsavel") > 0 Then                            'Comissao por Responsavel
        dPer_Comissao = oRow("per_responsavel")
        dComissao = dVlrLiq * dPer_Comissao / 100
      ElseIf oRow("flg_sobre_promocao").ToString.Trim = "N" AndAlso oRow("per_desc_3") > 0 Then                  'Desconto antes da comissao sem comissao sobre promocao
        dComissao = 0
      ElseIf oRow("per_endereco") > 0 Then                               'Comissao por Endereco de Entrega
        dPer_Comissao = oRow("per_endereco")
        ' Dividing by the quantity and multiplying back gives net times percent, e.g. 100 / 4 * 3
        ' / 100 * 4 = 3.
        dComissao = dVlrLiq / iQtdItens * oRow("per_endereco") / 100 * iQtdItens
      ElseIf oRow("per_margem") > 0 Then                                 'Comissao por Margem
        dPer_Comissao = oRow("per_margem")
        dComissao = dVlrLiq / iQtdItens * oRow("per_margem") / 100 * iQtdItens
      ElseIf dPer_Desc > 0 Then                                          'Busca Calculo normal do Desconto
        ' Commission on the net value, reduced by per_desconto percent of itself, e.g. net 100,
        ' quantity 4, 5 percent, 10 percent discount: 5 - 0.5 = 4.5.
        dComissao = dVlrLiq / iQtdItens * dPer_Comissao / 100 * iQtdItens - dVlrLiq / iQtdItens * dPer_Comissao / 100 * iQtdItens * dPer_Desc / 100
      Else                                                               'Calculo padrao da Comissao
        dComissao = dVlrLiq / iQtdItens * dPer_Comissao / 100 * iQtdItens
      End If

    Catch ex As Exception
      ' Only the message is kept, prefixed with this method's name, for the caller's Catch to
      ' display.
      Throw New Exception("CalcularComissao: " & vbNewLine & ex.Message)

    Finally

      ' Runs on success and on failure; a zero or negative amount clears the percentage, so
      ' UP_Vendas sends neither commission field for that item.
      If dComissao <= 0 Then
        dPer_Comissao = 0
      End If

    End Try

    Return dComissao

  End Function

  ''' <summary>
  ''' Looks up the ledger mark for key sChave in section "&lt;sFuncao&gt; &lt;sSecao&gt;", e.g.
  ''' "dados_vendas " plus the day string, and returns sDefault when nothing is stored, never
  ''' Nothing; callers pass "T" and treat "O" as already sent.
  ''' </summary>
  Public Function ControlarINI(ByVal sSecao As String, ByVal sFuncao As String, ByVal sChave As String, ByVal sDefault As String) As String

    ControlarINI = sDefault
    ' This "Geral" entry is what VerificarControleDiario later scans to find and purge old day
    ' sections.
    objINI.VarInis("Geral", sFuncao & " " & sSecao, "V", FileINIInt, "RW")
    objINI.VarInis(sFuncao & " " & sSecao, sChave, ControlarINI, FileINIInt, "RW")

    ControlarINI = If(ControlarINI, "")

  End Function

  ''' <summary>
  ''' Serializes one day's purchase batch and posts it under the store CNPJ; only when PostDados
  ''' returns True is each id_compra written as "O" in "&lt;sSecao&gt; &lt;sData&gt;", so a failed
  ''' post leaves the rows to be picked up again on the next pass.
  ''' </summary>
  Public Sub EnviarDadosCompra(ByVal oEnvio_dados_compras As ClassEnvioFarmaciasAPP.Dados_Compras, ByVal sSecao As String, sData As String)

    Dim sJson As String

    Try
      sJson = oEnvio_dados_compras.ToJson()
      sJson = If(sJson, "")

      ' An empty or Nothing serialization posts nothing and marks nothing.
      If sJson <> String.Empty Then
        If oClassFarmaciasAPPAPI.PostDados(sJson, oEnvio_dados_compras.cnpj) Then
          For Each oLinha In oEnvio_dados_compras.dados
            objINI.VarInis(sSecao & " " & sData, oLinha.id_compra, "O", FileINIInt, "W")
          Next
        End If
      End If

    Catch ex As Exception
      ' Errors are shown and swallowed, so the calling UP_ loop goes on with the next day.
      oClassIntegracoes.onDisplayMessageClasses("FarmaciasAPP-EnviarDadosCompra:  " & vbNewLine & ex.Message, True)
    Finally
    End Try

  End Sub

  ''' <summary>
  ''' Same post-then-mark flow as EnviarDadosCompra, for payable titles.
  ''' </summary>
  Public Sub EnviarDadosContasPagar(ByVal oEnvio_dados_contaspagar As ClassEnvioFarmaciasAPP.Dados_Contas_Pagar, ByVal sSecao As String, sData As String)

    Dim sJson As String

    Try
      sJson = oEnvio_dados_contaspagar.ToJson()
      sJson = If(sJson, "")

      If sJson <> String.Empty Then
        ' Marks only after a successful post, under IdControleWelsarel, which must match the
        ' status-prefixed key checked in UP_ContasPagar.
        If oClassFarmaciasAPPAPI.PostDados(sJson, oEnvio_dados_contaspagar.cnpj) Then
          For Each oLinha In oEnvio_dados_contaspagar.dados
            objINI.VarInis(sSecao & " " & sData, oLinha.IdControleWelsarel, "O", FileINIInt, "W")
          Next
        End If
      End If

    Catch ex As Exception
      oClassIntegracoes.onDisplayMessageClasses("FarmaciasAPP-EnviarDadosContasPagar:  " & vbNewLine & ex.Message, True)
    Finally
    End Try

  End Sub

  ''' <summary>
  ''' Posts the stock snapshot; each cod_barra marked here is the same cod_produto key UP_Estoque
  ''' looks up, under the section for the snapshot day.
  ''' </summary>
  Public Sub EnviarDadosEstoque(oEnvio_dados_estoque As ClassEnvioFarmaciasAPP.Dados_Estoque, sSecao As String, sDtFatat As String)
    Dim sJson As String

    Try
      sJson = oEnvio_dados_estoque.ToJson()
      sJson = If(sJson, "")

      If sJson <> String.Empty Then
        If oClassFarmaciasAPPAPI.PostDados(sJson, oEnvio_dados_estoque.cnpj) Then
          For Each oLinha In oEnvio_dados_estoque.dados
            objINI.VarInis(sSecao & " " & sDtFatat, oLinha.cod_barra, "O", FileINIInt, "W")
          Next
        End If
      End If

    Catch ex As Exception
      oClassIntegracoes.onDisplayMessageClasses("FarmaciasAPP-EnviarDadosEstoque:  " & vbNewLine & ex.Message, True)
    Finally
    End Try
  End Sub

  ''' <summary>
  ''' Same post-then-mark flow for sales; id_vendas carries the sIdControle key that UP_Vendas
  ''' checks, so a marked item stays skipped until its day section is deleted.
  ''' </summary>
  Public Sub EnviarDadosVenda(ByVal oEnvio_dados_venda As ClassEnvioFarmaciasAPP.Dados_Venda, ByVal sSecao As String, sData As String)

    Dim sJson As String

    Try
      sJson = oEnvio_dados_venda.ToJson()
      sJson = If(sJson, "")

      If sJson <> String.Empty Then
        If oClassFarmaciasAPPAPI.PostDados(sJson, oEnvio_dados_venda.cnpj) Then
          For Each oLinha In oEnvio_dados_venda.dados
            objINI.VarInis(sSecao & " " & sData, oLinha.id_vendas, "O", FileINIInt, "W")
          Next
        End If
      End If

    Catch ex As Exception
      oClassIntegracoes.onDisplayMessageClasses("FarmaciasAPP-EnviarDadosVenda:  " & vbNewLine & ex.Message, True)
    Finally
    End Try

  End Sub

  ''' <summary>
  ''' Each call only logs the time until IsTimeOut reports that the due time has passed; then it
  ''' runs one pass and sets the next due time, so the interval counts from the end of the pass.
  ''' </summary>
  Public Sub Executar()

    If IsTimeOut() Then

      If sQuemChama = "U" Then
        oClassIntegracoes.onDisplayMessageClasses("Executando FarmaciasAPP-Envio", oClassIntegracoes.bDebugDSV)
        ExecutarUP()
      Else
        oClassIntegracoes.onDisplayMessageClasses("Executando FarmaciasAPP-Retorno", oClassIntegracoes.bDebugDSV)
        ExecutarDN()
      End If

      ' Rescheduling happens after the pass returns even when it reported errors, since ExecutarUP
      ' catches its own exceptions.
      IniciarNovoTimer()

    Else
      oClassIntegracoes.onDisplayMessageClasses("Timer: " & DateTime.Now.ToString("HH:mm:ss"), oClassIntegracoes.bDebugDSV)
    End If

  End Sub

  Private Sub ExecutarDN()

  End Sub

  ''' <summary>
  ''' Runs the upload steps either in automatic mode, where each step picks its own last-movement
  ''' day, or over a manual range registered for this integration's Codigo in olstKeyF6Datas.
  ''' </summary>
  Private Sub ExecutarUP()

    Dim iPosKeyF6Datas As Integer = -1
    Dim sDtFatat As String

    Try

      'Controle de inicio das datas, caso for via tecla F6.
      iPosKeyF6Datas = oClassIntegracoes.FindIndexKeyF6Datas(oIntegracoesDados.Codigo)

      'Evita a data pendente de faturamento.
      drEmpresa("dta_faturamento") = ClassPublicas.GetDataFaturamento(Auxiliar.TipoConexao.SQLServer)
      ' The billing date is refreshed in drEmpresa before being read; sDtFatat is the
      ' eight-character day string every step takes as its reference day.
      sDtFatat = objDATA.DToS(drEmpresa("dta_faturamento"))

      ' A manual range with only one end set becomes a single day, e.g. a start with an empty end
      ' gives end = start.
      If iPosKeyF6Datas > -1 Then
        prDtInicio = oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtInicio
        prDtFim = oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtFim

        If prDtFim = String.Empty Then
          prDtFim = prDtInicio
        End If

        If prDtInicio = String.Empty Then
          prDtInicio = prDtFim
        End If

      End If

      ' Progress messages are shown only for manual ranges.
      If iPosKeyF6Datas > -1 Then
        oClassIntegracoes.onDisplayMessageClasses("(NORDENOR-Inicio) " & DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"), True)
        oClassIntegracoes.onDisplayMessageClasses("(NORDENOR-Periodo) De: " & objDATA.SToC(prDtInicio) & " Ate: " & objDATA.SToC(prDtFim), True)
      End If


      ' Order matters for the shared range fields: in automatic mode each step overwrites
      ' prDtInicio and prDtFim with its own last day, while UP_Estoque works from sDtFatat minus
      ' one day.
      UP_Vendas(iPosKeyF6Datas, sDtFatat)
      UP_Compras(iPosKeyF6Datas, sDtFatat)
      UP_ContasPagar(iPosKeyF6Datas, sDtFatat)

      UP_Estoque(iPosKeyF6Datas, sDtFatat)

    Catch ex As Exception
      oClassIntegracoes.onDisplayMessageClasses("FarmaciasAPP-ExecutarUP:  " & vbNewLine & ex.Message, True)

    Finally
      ' Clearing the manual range makes it run once; the next pass falls back to automatic mode,
      ' even when a step failed.
      If iPosKeyF6Datas > -1 Then
        oClassIntegracoes.onDisplayMessageClasses("(NORDENOR-Fim) " & DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"), True)

        oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtInicio = ""
        oClassIntegracoes.olstKeyF6Datas(iPosKeyF6Datas).DtFim = ""
      End If
    End Try

  End Sub

  ''' <summary>
  ''' Builds a fresh configuration with the production endpoint and the two-hour upload interval,
  ''' with credentials and owner CNPJ empty; the local object shadows the field of the same name,
  ''' which stays untouched.
  ''' </summary>
  Public Function GetValoresDefault(oenumIntegracao As ClassIntegracoes.enumIntegracao) As ClassIntegracoes.IntegracoesAtivas

    Dim oIntegracoesDados As New ClassIntegracoes.IntegracoesAtivas

    Try
      oIntegracoesDados.URL = "https://gateway.farmaciasapp.com.br/seller/sellout"
      oIntegracoesDados.Chave = ""
      oIntegracoesDados.ClientId = ""

      oIntegracoesDados.TimeOutUP = cstiTimeOutUP
      oIntegracoesDados.ProprietarioCNPJCPF = "" 'NAO ALTERAR

      ' When either of these source files exists two directories above the working directory, a
      ' different gateway endpoint is used instead.
      If File.Exists("..\..\FormEvteVik.vb") OrElse File.Exists("..\..\FormVALNEVIK.vb") Then
        oIntegracoesDados.URL = "https://gateway.fappdev.com/seller/sellout"
        oIntegracoesDados.Chave = ""
        oIntegracoesDados.ClientId = ""
      End If

    Catch ex As Exception
      oIntegracoesDados = Nothing
      Throw
    End Try

    Return oIntegracoesDados

  End Function

  ''' <summary>
  ''' True only when the due time is strictly earlier than now and the interval for this direction
  ''' is positive; a zero or negative interval keeps the pass from running, and any exception yields
  ''' False.
  ''' </summary>
  Private Function IsTimeOut() As Boolean

    Dim bIsTimeOut As Boolean = False

    Try

      If DateTime.Compare(dTimerTH, DateTime.Now) < 0 Then

        If sQuemChama = "U" Then
          bIsTimeOut = oIntegracoesDados.TimeOutUP > 0
        Else
          bIsTimeOut = oIntegracoesDados.TimeOutDN > 0
        End If

      End If

    Catch ex As Exception

    End Try

    Return bIsTimeOut

  End Function

  ''' <summary>
  ''' Sets the next due time to now plus the direction's interval, e.g. TimeOutUP 7200 gives two
  ''' hours from now; a zero interval is replaced by the default and written back into the
  ''' configuration, and values other than "U" and "D" leave the due time unchanged.
  ''' </summary>
  Private Sub IniciarNovoTimer()

    Try
      If sQuemChama = "U" Then

        If oIntegracoesDados.TimeOutUP = 0 Then
          oIntegracoesDados.TimeOutUP = cstiTimeOutUP
        End If

        dTimerTH = DateTime.Now.AddSeconds(oIntegracoesDados.TimeOutUP)

      ElseIf sQuemChama = "D" Then

        If oIntegracoesDados.TimeOutDN = 0 Then
          oIntegracoesDados.TimeOutDN = cstiTimeOutDN
        End If

        dTimerTH = DateTime.Now.AddSeconds(oIntegracoesDados.TimeOutDN)

      End If

    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Sends purchase items for the range, one post per calendar day of dta_hra_nota, skipping items
  ''' already marked in the ledger.
  ''' </summary>
  Private Sub UP_Compras(iPosKeyF6Datas As Integer, sDtFatat As String)

    Dim dtsvTable As DataTable

    Dim drsvRow As DataRow

    Dim sDtMovimento As String = ""
    Dim sRecnoOrder As String = ""
    Dim sIdControle As String = ""
    Dim oEnvioFarmaciasAPP_dados_compras As ClassEnvioFarmaciasAPP.Dados_Compras
    Dim sChave As String

    Dim sSECCompras As String = "dados_compras"

    Try
      ' A status above StatusProcessando means a stop was requested; it is checked again before
      ' the query and on every row.
      If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
        Exit Sub
      End If

      oClassIntegracoes.onDisplayMessageClasses("(NORDENOR) Compras", True)

      ' Last purchase day relative to the billing day; an empty result means there is nothing to
      ' send.
      prDtMovimento = ClassPublicas.GetDataUltimaCompra(sDtFatat, Auxiliar.TipoConexao.Firebird)

      ' In manual mode the range stays as chosen and this day is only a fallback; in automatic
      ' mode the range collapses to that single day.
      If iPosKeyF6Datas > -1 Then
        If prDtMovimento = String.Empty Then
          prDtMovimento = prDtFim
        End If
      Else
        If prDtMovimento <> String.Empty Then
          prDtInicio = prDtMovimento
          prDtFim = prDtInicio
        End If
      End If

      If prDtMovimento = String.Empty Then
        Exit Sub
      End If

      ' In manual mode this deletes the ledger sections for every day in the range, so everything
      ' in it is sent again; in both modes it purges sections older than ten days.
      VerificarControleDiario(sSECCompras, prDtInicio, prDtFim, prDtMovimento, iPosKeyF6Datas > -1)

      If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
        Exit Sub
      End If

      dtsvTable = Nothing
      ' The range covers whole days, from midnight of the start to 23:59:59 of the end.
      If ClassPublicas.GetComprasItensSolleNix(dtsvTable, prDtInicio & " 00:00:00", prDtFim & " 23:59:59", Auxiliar.TipoConexao.Firebird) Then

        If iPosKeyF6Datas > -1 Then
          oClassIntegracoes.onDisplayMessageClasses("(NORDENOR) Compras", True)
        End If

        oJSON = New clsXMLJSonClass()
        oEnvioFarmaciasAPP_dados_compras = Nothing
        Dim sAux As String = ""

        ' The outer loop starts a day; the inner Do takes every following row of the same day by
        ' advancing iLin by hand, so rows must come ordered by date or a day is split into several
        ' posts.
        For iLin = 0 To dtsvTable.Rows.Count - 1

          If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
            oEnvioFarmaciasAPP_dados_compras = Nothing
            Exit For
          End If

          drsvRow = dtsvTable.Rows(iLin)
          ' Date of the group's first row; the Do compares only its Date part, so different times
          ' within a day stay in one batch.
          Dim dDtMovimento As DateTime = drsvRow("dta_hra_nota")
          sDtMovimento = objDATA.DToS(dDtMovimento)

          If iPosKeyF6Datas > -1 Then
            If sAux <> sDtMovimento Then
              oClassIntegracoes.onDisplayMessageClasses("(NORDENOR) " & objDATA.SToC(sDtMovimento), True)
            End If
          End If

          oEnvioFarmaciasAPP_dados_compras = Nothing
          Do While dDtMovimento.Date = CDate(drsvRow("dta_hra_nota")).Date

            If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
              oEnvioFarmaciasAPP_dados_compras = Nothing
              Exit Do
            End If

            ' Note number plus its time as hhmmss: the second space-separated token of the
            ' date-time text, cut to eight characters with colons removed, e.g. note 123 at
            ' 14:05:09 gives 123140509.
            sRecnoOrder = drsvRow("nro_nota").ToString.Trim & objSTR.RetString(objDATA.DToST(drsvRow("dta_hra_nota"), False).Trim, " ", 2).Substring(0, 8).Replace(":", "")
            ' The ledger key adds series, supplier CNPJ, product and fiscal sequence, so each note
            ' line gets its own key, e.g. 123140509_1_<cnpj>_789_2.
            sIdControle = sRecnoOrder & "_" & drsvRow("nro_serie").ToString.Trim & "_" & drsvRow("nro_cnpj").ToString.Trim & "_" & drsvRow("cod_produto").ToString.Trim & "_" & drsvRow("ide_seqfis").ToString.Trim

            'Empresa+Data+Controle
            sChave = sIdControle
            ' An "O" mark means an earlier pass posted this row; GoTo skips building it but still
            ' advances to the next row.
            If ControlarINI(sDtMovimento, sSECCompras, sChave, "T") = "O" Then
              GoTo ProximoRegistro
            End If

            ' The batch is created lazily, so a day whose rows were all sent before produces no
            ' post.
            If oEnvioFarmaciasAPP_dados_compras Is Nothing Then
              oEnvioFarmaciasAPP_dados_compras = New ClassEnvioFarmaciasAPP.Dados_Compras
              oEnvioFarmaciasAPP_dados_compras.cnpj = drEmpresa("nro_cnpj").ToString.Trim
              oEnvioFarmaciasAPP_dados_compras.tipo = sSECCompras
              oEnvioFarmaciasAPP_dados_compras.dados = New List(Of ClassEnvioFarmaciasAPP.Dados_Compras.Dado)
            End If

            Dim sNom_produto = drsvRow("descricao").ToString.Trim
            ' Package factors of zero or less are forced to 1 in the row so the cost divisions
            ' below never divide by them.
            If drsvRow("qtd_embalagem_compra") <= 0 Then
              drsvRow("qtd_embalagem_compra") = 1
            End If
            If drsvRow("qtd_embalagem") <= 0 Then
              drsvRow("qtd_embalagem") = 1
            End If
            ' vlr_custo is net total / quantity / purchase factor, e.g. 120 / 10 / 6 = 2.00, and
            ' vlr_unitliq is net total / quantity, 12.00; nom_fornec takes the client name when
            ' flag_relaciona is "C"; CInt on the note number raises for non-numeric text, ending
            ' this method through the outer Catch.
            oEnvioFarmaciasAPP_dados_compras.dados.Add(New ClassEnvioFarmaciasAPP.Dados_Compras.Dado With {
                                           .cfop = drsvRow("nro_cfop").ToString.Trim,
                                           .cnpj_fornecedor = drsvRow("nro_cnpj").ToString.Trim,
                                           .codigo_barras = drsvRow("cod_produto").ToString.Trim,
                                           .cod_tributacao = drsvRow("cod_situacao").ToString.Trim,
                                           .dat_entrada = sDtMovimento.Insert(4, "-").Insert(7, "-"),
                                           .estoque_atualizado = "S",
                                           .fator_compra = drsvRow("qtd_embalagem_compra"),
                                           .id_compra = sIdControle,
                                           .nom_fornec = If(drsvRow("flag_relaciona").ToString.Trim = "C", drsvRow("cliente_descricao").ToString.Trim, drsvRow("fornecedor_descricao").ToString.Trim),
                                           .nom_grupo = drsvRow("dsc_grupo_produto").ToString.Trim,
                                           .nom_laborat = drsvRow("fab_dsc_fantasia").ToString.Trim,
                                           .nom_produto = sNom_produto,
                                           .num_cnpj = drEmpresa("nro_cnpj").ToString.Trim,
                                           .num_nota = CInt(drsvRow("nro_nota").ToString.Trim),
                                           .num_seqnota = drsvRow("ide_seqfis"),
                                           .qtd_produto = drsvRow("qtd_pedido"),
                                           .raz_social = drEmpresa("dsc_razao_social").ToString.Trim,
                                           .registro = "COMPRAS",
                                           .tipoentrada = "ENTRADA",
                                           .vlr_custo = objAUX.FormatDec(Math.Round(drsvRow("vlr_liquido") / drsvRow("qtd_pedido") / drsvRow("qtd_embalagem_compra"), 2).ToString, 2, True),
                                           .vlr_custo_unitario = objAUX.FormatDec(Math.Round(drsvRow("vlr_compra") / drsvRow("qtd_embalagem"), 2).ToString, 2, True),
                                           .vlr_descto = objAUX.FormatDec(Math.Round(drsvRow("vlr_desconto"), 2).ToString, 2, True),
                                           .vlr_despacess = objAUX.FormatDec(Math.Round(drsvRow("vlr_despesas"), 2).ToString, 2, True),
                                           .vlr_fcpst = objAUX.FormatDec(Math.Round(drsvRow("vlr_fcp"), 2).ToString, 2, True),
                                           .vlr_frete = objAUX.FormatDec(Math.Round(drsvRow("vlr_frete"), 2).ToString, 2, True),
                                           .vlr_icms = objAUX.FormatDec(Math.Round(drsvRow("vlr_icms"), 2).ToString, 2, True),
                                           .vlr_icmsdeson = objAUX.FormatDec(Math.Round(drsvRow("vlr_desoneracao"), 2).ToString, 2, True),
                                           .vlr_ipi = objAUX.FormatDec(drsvRow("vlr_ipi").ToString, 2, True),
                                           .vlr_seguro = objAUX.FormatDec(Math.Round(drsvRow("vlr_outros"), 2).ToString, 2, True),
                                           .vlr_total = objAUX.FormatDec(drsvRow("vlr_liquido").ToString, 2, True),
                                           .vlr_unitario = objAUX.FormatDec(Math.Round(drsvRow("vlr_item"), 2).ToString, 2, True),
                                           .vlr_unitliq = objAUX.FormatDec(Math.Round(drsvRow("vlr_liquido") / drsvRow("qtd_pedido"), 2).ToString, 2, True)
                                           })

ProximoRegistro:
            ' Manual advance inside the day group, reached for built and skipped rows alike.
            iLin += 1

            ' Past the last row, a stop request discards the batch and leaves both loops;
            ' otherwise the Do ends and the batch is posted below.
            If iLin > dtsvTable.Rows.Count - 1 Then
              If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
                oEnvioFarmaciasAPP_dados_compras = Nothing
                Exit For
              Else
                Exit Do
              End If
            Else
              drsvRow = dtsvTable.Rows(iLin)
            End If

          Loop

          'Enviar
          If Not (oEnvioFarmaciasAPP_dados_compras Is Nothing) Then
            If Not (oEnvioFarmaciasAPP_dados_compras.dados Is Nothing) Then
              If oEnvioFarmaciasAPP_dados_compras.dados.Count > 0 Then
                ' Once posted, the batch is released so the next day starts empty.
                EnviarDadosCompra(oEnvioFarmaciasAPP_dados_compras, sSECCompras, sDtMovimento)
                oEnvioFarmaciasAPP_dados_compras = Nothing
              End If
            End If
          End If

          ' Remembers the day so manual mode shows each day heading once.
          sAux = sDtMovimento

          ' Compensates for Next: iLin already points to the next day's first row or past the end,
          ' e.g. days A, A, B end the group with iLin = 2, this makes it 1, and Next resumes at 2.
          iLin -= 1

        Next

      End If

    Catch ex As Exception
      ' The message names the day and note of the row being processed at the failure; the
      ' remaining days are not sent in this pass.
      oClassIntegracoes.onDisplayMessageClasses("FarmaciasAPP-UP_Compras: " & vbNewLine & If(sDtMovimento <> "", objDATA.SToC(sDtMovimento) & " - ", "") & If(sRecnoOrder <> "", sRecnoOrder, "") & vbNewLine & ex.Message, True)

    Finally

    End Try

  End Sub

  ''' <summary>
  ''' Sends payable titles grouped by the day of dta_titulo_financeiro, with the same range choice
  ''' and loop shape as UP_Compras.
  ''' </summary>
  Private Sub UP_ContasPagar(iPosKeyF6Datas As Integer, sDtFatat As String)

    Dim dtsvTable As DataTable

    Dim drsvRow As DataRow

    Dim sDtMovimento As String = ""
    Dim sRecnoOrder As String = ""
    Dim sIdControle As String = ""
    Dim oEnvioFarmaciasAPP_dados_contaspagar As ClassEnvioFarmaciasAPP.Dados_Contas_Pagar
    Dim sChave As String

    Dim sSECContasPagar As String = "dados_contas_pagar"

    Try
      If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
        Exit Sub
      End If

      oClassIntegracoes.onDisplayMessageClasses("(NORDENOR) Contas Pagar", True)

      prDtMovimento = ClassPublicas.GetDataUltimaTitulosPagar(sDtFatat, Auxiliar.TipoConexao.Firebird)

      If iPosKeyF6Datas > -1 Then
        If prDtMovimento = String.Empty Then
          prDtMovimento = prDtFim
        End If
      Else
        If prDtMovimento <> String.Empty Then
          prDtInicio = prDtMovimento
          prDtFim = prDtInicio
        End If
      End If

      If prDtMovimento = String.Empty Then
        Exit Sub
      End If

      VerificarControleDiario(sSECContasPagar, prDtInicio, prDtFim, prDtMovimento, iPosKeyF6Datas > -1)

      If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
        Exit Sub
      End If

      dtsvTable = Nothing
      If ClassPublicas.GetTitulosPagarSolleNix(dtsvTable, prDtInicio & " 00:00:00", prDtFim & " 23:59:59", Auxiliar.TipoConexao.Firebird) Then

        If iPosKeyF6Datas > -1 Then
          oClassIntegracoes.onDisplayMessageClasses("(NORDENOR) Contas Pagar", True)
        End If

        oJSON = New clsXMLJSonClass()
        oEnvioFarmaciasAPP_dados_contaspagar = Nothing
        Dim sAux As String = ""

        For iLin = 0 To dtsvTable.Rows.Count - 1

          If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
            oEnvioFarmaciasAPP_dados_contaspagar = Nothing
            Exit For
          End If

          drsvRow = dtsvTable.Rows(iLin)
          Dim dDtMovimento As DateTime = drsvRow("dta_titulo_financeiro")
          sDtMovimento = objDATA.DToS(dDtMovimento)

          If iPosKeyF6Datas > -1 Then
            If sAux <> sDtMovimento Then
              oClassIntegracoes.onDisplayMessageClasses("(NORDENOR) " & objDATA.SToC(sDtMovimento), True)
            End If
          End If

          oEnvioFarmaciasAPP_dados_contaspagar = Nothing
          Do While dDtMovimento.Date = CDate(drsvRow("dta_titulo_financeiro")).Date

            If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
              oEnvioFarmaciasAPP_dados_contaspagar = Nothing
              Exit Do
            End If

            ' Title number plus hhmmss built as in UP_Compras; the control id adds the related
            ' party code and the installment number.
            sRecnoOrder = drsvRow("nro_titulo_financeiro").ToString.Trim & objSTR.RetString(objDATA.DToST(drsvRow("dta_titulo_financeiro"), False).Trim, " ", 2).Substring(0, 8).Replace(":", "")
            sIdControle = sRecnoOrder & "_" & drsvRow("cod_relacionado").ToString.Trim & "_" & drsvRow("nro_parcela_atual").ToString.Trim

            'Empresa+Data+Controle
            sChave = drsvRow("sts_titulo_financeiro").ToString.Trim & "_" & sIdControle

            ' The ledger key is prefixed with the title status, so a title whose status changes
            ' gets a new key and is sent again.
            If ControlarINI(sDtMovimento, sSECContasPagar, sChave, "T") = "O" Then
              GoTo ProximoRegistro
            End If

            If oEnvioFarmaciasAPP_dados_contaspagar Is Nothing Then
              oEnvioFarmaciasAPP_dados_contaspagar = New ClassEnvioFarmaciasAPP.Dados_Contas_Pagar
              oEnvioFarmaciasAPP_dados_contaspagar.cnpj = drEmpresa("nro_cnpj").ToString.Trim
              oEnvioFarmaciasAPP_dados_contaspagar.tipo = sSECContasPagar
              oEnvioFarmaciasAPP_dados_contaspagar.dados = New List(Of ClassEnvioFarmaciasAPP.Dados_Contas_Pagar.Dado)
            End If

            ' The payment date falls back to the due date when the title has none, so an open
            ' title reports its due date in dat_pagto.
            Dim sDtPgto As String = If(drsvRow("dta_pagamento") IsNot DBNull.Value, objDATA.DToS(drsvRow("dta_pagamento")).Insert(4, "-").Insert(7, "-"), "")
            If sDtPgto = "" Then
              sDtPgto = objDATA.DToS(drsvRow("dta_vencimento")).Insert(4, "-").Insert(7, "-")
            End If
            ' IdControleWelsarel repeats the status-prefixed ledger key while chave_pagar carries
            ' the unprefixed id; tipo_despesa takes the purchase-supplier label when nro_pedido
            ' has text, and a DBNull nro_pedido converts to an empty string, giving DESPESA.
            oEnvioFarmaciasAPP_dados_contaspagar.dados.Add(New ClassEnvioFarmaciasAPP.Dados_Contas_Pagar.Dado With {
                                             .IdControleWelsarel = drsvRow("sts_titulo_financeiro").ToString.Trim & "_" & sIdControle,
                                             .chave_pagar = sIdControle,
                                             .cnpj_fornec = drsvRow("nro_cgcpf").ToString.Trim,
                                             .cnpj_loja = drEmpresa("nro_cnpj").ToString.Trim,
                                             .codigo_despesa = 0,
                                             .dat_emissao = objDATA.DToS(drsvRow("dta_emissao")).Insert(4, "-").Insert(7, "-"),
                                             .dat_pagto = sDtPgto,
                                             .dat_vencto = objDATA.DToS(drsvRow("dta_vencimento")).Insert(4, "-").Insert(7, "-"),
                                             .desc_despesa = objSTR.SemAcento(drsvRow("dsc_plano_contas").ToString.Trim),
                                             .nom_fornec = drsvRow("dsc_fantasia").ToString.Trim,
                                             .num_documento = CInt(drsvRow("nro_titulo_financeiro")),
                                             .num_seqnota = CInt(drsvRow("nro_parcela_atual")),
                                             .raz_social = drEmpresa("dsc_razao_social").ToString.Trim,
                                             .registro = "Ctas Pagar",
                                             .tipo_despesa = If(drsvRow("nro_pedido").ToString <> "", "FORNECEDOR DE COMPRA", "DESPESA"),
                                             .vlr_pagar = objAUX.FormatDec(Math.Round(drsvRow("vlr_titulo"), 2).ToString, 2, True),
                                             .vlr_pago = objAUX.FormatDec(Math.Round(drsvRow("vlr_pagamento"), 2).ToString, 2, True)
                                             })

ProximoRegistro:
            ' Manual advance inside the day group, as in UP_Compras.
            iLin += 1

            If iLin > dtsvTable.Rows.Count - 1 Then
              If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
                oEnvioFarmaciasAPP_dados_contaspagar = Nothing
                Exit For
              Else
                Exit Do
              End If
            Else
              drsvRow = dtsvTable.Rows(iLin)
            End If

          Loop

          'Enviar
          If Not (oEnvioFarmaciasAPP_dados_contaspagar Is Nothing) Then
            If Not (oEnvioFarmaciasAPP_dados_contaspagar.dados Is Nothing) Then
              If oEnvioFarmaciasAPP_dados_contaspagar.dados.Count > 0 Then
                EnviarDadosContasPagar(oEnvioFarmaciasAPP_dados_contaspagar, sSECContasPagar, sDtMovimento)
                oEnvioFarmaciasAPP_dados_contaspagar = Nothing
              End If
            End If
          End If

          sAux = sDtMovimento

          ' Same Next compensation as in UP_Compras.
          iLin -= 1

        Next

      End If

    Catch ex As Exception
      oClassIntegracoes.onDisplayMessageClasses("FarmaciasAPP-UP_ContasPagar: " & vbNewLine & If(sDtMovimento <> "", objDATA.SToC(sDtMovimento) & " - ", "") & If(sRecnoOrder <> "", sRecnoOrder, "") & vbNewLine & ex.Message, True)

    Finally

    End Try

  End Sub
  ''' <summary>
  ''' Sends one snapshot of products with positive stock, dated the day before the billing day, as a
  ''' single post rather than one per day.
  ''' </summary>
  Private Sub UP_Estoque(iPosKeyF6Datas As Integer, sDtFatat As String)
    Dim dtsvTable As DataTable

    Dim drsvRow As DataRow

    Dim sDtMovimento As String
    Dim oEnvioFarmaciasAPP_dados_estoque As ClassEnvioFarmaciasAPP.Dados_Estoque

    Dim sSEC As String = "dados_estoque"
    Dim dDtMovimento As DateTime
    Dim sDtMovimentoAux As String
    Try
      If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
        Exit Sub
      End If

      oClassIntegracoes.onDisplayMessageClasses("(NORDENOR) Estoque", True)

      sDtMovimento = objDATA.DToS(objDATA.SToD(sDtFatat).AddDays(-1))
      ' Manual mode clears ledger sections for the whole manual range; automatic mode passes only
      ' the snapshot day with no deletion, so products already sent for it are skipped.
      VerificarControleDiario(sSEC, If(iPosKeyF6Datas > -1, prDtInicio, sDtMovimento), If(iPosKeyF6Datas > -1, prDtFim, sDtMovimento), sDtMovimento, iPosKeyF6Datas > -1)

      dtsvTable = Nothing
      If ClassPublicas.GetEstoquePositivo(dtsvTable, Auxiliar.TipoConexao.Firebird) Then

        oJSON = New clsXMLJSonClass()

        oEnvioFarmaciasAPP_dados_estoque = New ClassEnvioFarmaciasAPP.Dados_Estoque
        oEnvioFarmaciasAPP_dados_estoque.cnpj = drEmpresa("nro_cnpj").ToString.Trim
        oEnvioFarmaciasAPP_dados_estoque.tipo = sSEC
        oEnvioFarmaciasAPP_dados_estoque.dados = New List(Of ClassEnvioFarmaciasAPP.Dados_Estoque.Dado)

        For Each drsvRow In dtsvTable.Rows
          If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
            oEnvioFarmaciasAPP_dados_estoque = Nothing
            Exit For
          End If

          ' Products already marked for the snapshot day are left out; cod_produto is also the key
          ' EnviarDadosEstoque marks.
          If ControlarINI(sDtMovimento, sSEC, CStr(drsvRow("cod_produto")), "T") <> "O" Then
            If drsvRow("qta_embalagem") <= 0 Then drsvRow("qta_embalagem") = 1

            ' Nothing gives DateTime.MinValue, so any real date below compares later and replaces
            ' it.
            dDtMovimento = Nothing
            sDtMovimentoAux = ""

            ' dat_ultmovimento becomes the latest of last sale, last purchase and stock-zeroed
            ' dates; with none of them, the snapshot day is used.
            If Not (drsvRow("dta_ultima_venda") Is DBNull.Value) Then
              dDtMovimento = drsvRow("dta_ultima_venda")
              sDtMovimentoAux = objDATA.DToS(dDtMovimento)
            End If

            If Not (drsvRow("dta_ultima_compra") Is DBNull.Value) Then
              If dDtMovimento < drsvRow("dta_ultima_compra") Then
                dDtMovimento = drsvRow("dta_ultima_compra")
                sDtMovimentoAux = objDATA.DToS(dDtMovimento)
              End If
            End If

            If Not (drsvRow("dta_estoque_zerado") Is DBNull.Value) Then
              If dDtMovimento < drsvRow("dta_estoque_zerado") Then
                dDtMovimento = drsvRow("dta_estoque_zerado")
                sDtMovimentoAux = objDATA.DToS(dDtMovimento)
              End If
            End If

            If sDtMovimentoAux = "" Then
              sDtMovimentoAux = sDtMovimento
            End If

            ' The name prefers dsc_tecnico; vlr_custo_estoq is purchase price per package unit,
            ' e.g. 30 / 6 = 5.00; CInt rounds a fractional stock quantity.
            oEnvioFarmaciasAPP_dados_estoque.dados.Add(New ClassEnvioFarmaciasAPP.Dados_Estoque.Dado With {
                                                         .num_cnpj = oEnvioFarmaciasAPP_dados_estoque.cnpj,
                                                         .cod_barra = CStr(drsvRow("cod_produto")),
                                                         .id_estoque = CStr(drsvRow("cod_produto")),
                                                         .nom_produto = If(drsvRow("dsc_tecnico").ToString.Trim <> String.Empty, drsvRow("dsc_tecnico").ToString.Trim, drsvRow("dsc_produto").ToString.Trim),
                                                         .qtd_estoque = CInt(drsvRow("qta_estoque")),
                                                         .vlr_custo_estoq = objAUX.FormatDec(Math.Round(drsvRow("valor_compra") / drsvRow("qta_embalagem"), 2).ToString, 2, True),
                                                         .data_estoque = sDtMovimento.Insert(4, "-").Insert(7, "-"),
                                                         .dat_ultmovimento = If(sDtMovimentoAux <> String.Empty, sDtMovimentoAux.Insert(4, "-").Insert(7, "-"), Nothing),
                                                         .registro = "Estoque"
                                                     })
          End If
        Next
        ' A stop request has set the batch to Nothing and an all-skipped table leaves an empty
        ' list; neither case posts.
        If (Not (oEnvioFarmaciasAPP_dados_estoque Is Nothing) AndAlso Not (oEnvioFarmaciasAPP_dados_estoque.dados Is Nothing) AndAlso oEnvioFarmaciasAPP_dados_estoque.dados.Count > 0) Then
          EnviarDadosEstoque(oEnvioFarmaciasAPP_dados_estoque, sSEC, sDtMovimento)
        End If
      End If
    Catch exception As Exception
      oClassIntegracoes.onDisplayMessageClasses("FarmaciasAPP-UP-Estoque:  " & vbNewLine & exception.Message, True)
    End Try
  End Sub

  ''' <summary>
  ''' Sends sale items grouped by the day of dta_hra_venda, deriving per row the item sequence,
  ''' commission, payment condition and partner code.
  ''' </summary>
  Private Sub UP_Vendas(iPosKeyF6Datas As Integer, sDtFatat As String)

    Dim dtsvTable As DataTable

    Dim drsvRow As DataRow

    Dim sDtMovimento As String = ""

    Dim sRecnoOrder As String = ""
    Dim sIdControle As String = ""
    Dim oEnvioFarmaciasAPP_dados_venda As ClassEnvioFarmaciasAPP.Dados_Venda
    Dim sChave As String

    Dim sSECVendas As String = "dados_vendas"

    Try
      If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
        Exit Sub
      End If

      oClassIntegracoes.onDisplayMessageClasses("(NORDENOR) Vendas", True)

      ' Read from SQL Server, like the item query below, while purchases and payables come from
      ' Firebird.
      prDtMovimento = ClassPublicas.GetDataUltimoMovimento(sDtFatat, Auxiliar.TipoConexao.SQLServer)

      If iPosKeyF6Datas > -1 Then
        If prDtMovimento = String.Empty Then
          prDtMovimento = prDtFim
        End If
      Else
        If prDtMovimento <> String.Empty Then
          prDtInicio = prDtMovimento
          prDtFim = prDtInicio
        End If
      End If

      If prDtMovimento = String.Empty Then
        Exit Sub
      End If

      VerificarControleDiario(sSECVendas, prDtInicio, prDtFim, prDtMovimento, iPosKeyF6Datas > -1)

      If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
        Exit Sub
      End If

      dtsvTable = Nothing
      If ClassPublicas.GetVendasItensSolleNix(dtsvTable, prDtInicio & " 00:00:00", prDtFim & " 23:59:59", Auxiliar.TipoConexao.SQLServer) Then

        If iPosKeyF6Datas > -1 Then
          oClassIntegracoes.onDisplayMessageClasses("(NORDENOR) Vendas", True)
        End If

        oJSON = New clsXMLJSonClass()
        oEnvioFarmaciasAPP_dados_venda = Nothing
        Dim sAuxIdControleItens As String = ""
        Dim sAux As String = ""
        Dim iSeq As Integer = 0

        For iLin = 0 To dtsvTable.Rows.Count - 1

          If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
            oEnvioFarmaciasAPP_dados_venda = Nothing
            Exit For
          End If

          drsvRow = dtsvTable.Rows(iLin)
          Dim dDtMovimento As DateTime = drsvRow("dta_hra_venda")
          sDtMovimento = objDATA.DToS(dDtMovimento)

          If iPosKeyF6Datas > -1 Then
            If sAux <> sDtMovimento Then
              oClassIntegracoes.onDisplayMessageClasses("(NORDENOR) " & objDATA.SToC(sDtMovimento), True)
            End If
          End If

          oEnvioFarmaciasAPP_dados_venda = Nothing
          sAuxIdControleItens = ""

          Dim dPer_Comissao As Double
          Dim dComissaoVenda As Double
          Do While dDtMovimento.Date = CDate(drsvRow("dta_hra_venda")).Date

            If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
              oEnvioFarmaciasAPP_dados_venda = Nothing
              Exit Do
            End If

            dPer_Comissao = 0
            ' Commission is computed before the status mapping below, so it is based on the
            ' positive net value even for returns.
            dComissaoVenda = CalcularComissao(drsvRow, dPer_Comissao)

            ' Q and A count as sales; D and C become returns with a negated net value, so
            ' vlr_total is sent negative for them.
            If drsvRow("sts_item").ToString.Trim = "Q" OrElse drsvRow("sts_item").ToString.Trim = "A" Then
              drsvRow("sts_item") = "V"
            ElseIf drsvRow("sts_item").ToString.Trim = "D" OrElse drsvRow("sts_item").ToString.Trim = "C" Then
              drsvRow("sts_item") = "D"
              drsvRow("vlr_liquido") = drsvRow("vlr_liquido") * -1
            End If

            sRecnoOrder = drsvRow("nro_venda").ToString.Trim & objSTR.RetString(objDATA.DToST(drsvRow("dta_hra_venda"), False).Trim, " ", 2).Substring(0, 8).Replace(":", "")

            ' iSeq restarts at 1 whenever status, sale-plus-time or terminal changes, numbering
            ' the items of one sale, e.g. items 789 and 790 of sale 55 at 10:00:00 on terminal 3
            ' give V_55100000_3_789_1 and V_55100000_3_790_2; keys thus rely on the same row order
            ' on every pass.
            If sAuxIdControleItens <> drsvRow("sts_item").ToString.Trim & "_" & sRecnoOrder & "_" & drsvRow("cod_terminal").ToString.Trim & "_" Then
              iSeq = 0
            End If
            iSeq += 1

            sAuxIdControleItens = drsvRow("sts_item").ToString.Trim & "_" & sRecnoOrder & "_" & drsvRow("cod_terminal").ToString.Trim & "_"
            sIdControle = sAuxIdControleItens & drsvRow("cod_produto").ToString.Trim & "_" & iSeq.ToString.Trim

            'Empresa+Data+Controle
            sChave = sIdControle
            ' iSeq has already been incremented for a skipped row, so the numbering of the
            ' remaining items matches earlier passes.
            If ControlarINI(sDtMovimento, sSECVendas, sChave, "T") = "O" Then
              GoTo ProximoRegistro
            End If

            If oEnvioFarmaciasAPP_dados_venda Is Nothing Then
              oEnvioFarmaciasAPP_dados_venda = New ClassEnvioFarmaciasAPP.Dados_Venda
              oEnvioFarmaciasAPP_dados_venda.cnpj = drEmpresa("nro_cnpj").ToString.Trim
              oEnvioFarmaciasAPP_dados_venda.tipo = sSECVendas
              oEnvioFarmaciasAPP_dados_venda.dados = New List(Of ClassEnvioFarmaciasAPP.Dados_Venda.Dado)
            End If

            Dim sNom_produto = drsvRow("dsc_tecnico").ToString.Trim
            If sNom_produto = "" Then
              sNom_produto = drsvRow("dsc_produto").ToString.Trim
            End If

            ' Prescriber council codes shrink to one letter; any other value clears number, type
            ' and state, so no prescriber is sent.
            If drsvRow("cod_crm").ToString = "CRM" Then
              drsvRow("cod_crm") = "M"
            ElseIf drsvRow("cod_crm").ToString = "CRMO" Then
              drsvRow("cod_crm") = "O"
            ElseIf drsvRow("cod_crm").ToString = "CRMV" Then
              drsvRow("cod_crm") = "V"
            Else
              drsvRow("nro_crm") = ""
              drsvRow("cod_crm") = ""
              drsvRow("cod_crmuf") = ""
            End If

            ' Document model: cfec_modelo, else ntf_modelo, else "2D".
            Dim sModeloVenda As String = drsvRow("cfec_modelo").ToString.Trim
            If sModeloVenda = "" Then
              sModeloVenda = drsvRow("ntf_modelo").ToString.Trim
            End If
            If sModeloVenda = "" Then
              sModeloVenda = "2D"
            End If

            ' Any tipopgto other than "-1", an empty one included, means card; otherwise the
            ' customer's payment means decides: 4, 9 or 10 is convenio, 11 is credit, and any
            ' other value except "-1" becomes empty.
            Dim sCondPag As String = drsvRow("tipopgto").ToString.Trim
            If sCondPag <> "-1" Then
              sCondPag = "CARTAO"
            Else
              sCondPag = drsvRow("cliente_cod_meio_pagamento").ToString.Trim
              If sCondPag <> "-1" Then
                If sCondPag = "4" OrElse sCondPag = "9" OrElse sCondPag = "10" Then
                  sCondPag = "CONVENIO"
                ElseIf sCondPag = "11" Then
                  sCondPag = "CREDIARIO"
                Else
                  sCondPag = ""
                End If
              End If
            End If
            ' Still undecided, the sale's own means applies: 12 PIX, 2 or 7 cheque, anything else
            ' cash; e.g. tipopgto -1, customer means 5 and sale means 12 give PIX.
            If sCondPag = "" OrElse sCondPag = "-1" Then
              sCondPag = drsvRow("cod_meio_pagamento").ToString.Trim
              If sCondPag = "12" Then
                sCondPag = "PIX"
              ElseIf sCondPag = "2" OrElse sCondPag = "7" Then
                sCondPag = "CHEQUE"
              Else
                sCondPag = "A VISTA"
              End If
            End If

            ' The coupon number comes from the first non-empty of three sources; CInt below raises
            ' when all are empty, ending the method through the outer Catch.
            Dim sNroCfeCoo As String = drsvRow("cfec_coo").ToString.Trim
            If sNroCfeCoo = "" Then
              sNroCfeCoo = drsvRow("ntf_coo").ToString.Trim
            End If
            If sNroCfeCoo = "" Then
              sNroCfeCoo = drsvRow("ecf_coo").ToString.Trim
            End If

            ' cod_pbm letters map to a numeric partner code and a name; an unknown letter and an
            ' empty code both end as "0" with NAO INFORMADO, which also sets flg_itemparceiro to
            ' N.
            Dim sCodParceiro As String = drsvRow("cod_pbm").ToString.Trim
            Dim sNomeParceiro As String = ""
            If sCodParceiro <> "" Then
              Select Case sCodParceiro
                Case "4", "V"                                                                                                         'Nome: VidaLink - 5
                  sCodParceiro = "5"
                  sNomeParceiro = "VIDALINK"

                Case "B"                                                                                                          'Nome: BIG CONVENIOS - 16
                  sCodParceiro = "16"
                  sNomeParceiro = "BIG CONVENIOS"

                Case "C", "N"
                  sCodParceiro = "12"
                  sNomeParceiro = "FUNCIONAL CARD"

                Case "D", "S"
                  sCodParceiro = "14"
                  sNomeParceiro = "PREVSAUDE"

                Case "E"
                  sCodParceiro = "6"
                  sNomeParceiro = "E-PHARMA"

                Case "F"                                                                                                          'Farmacia Popular
                  sCodParceiro = "9"
                  sNomeParceiro = "FARMACIA POPULAR"

                Case "T"                                                                                                          'Portal da Drogaria TRN Centre
                  sCodParceiro = "8"
                  sNomeParceiro = "PORTAL DA DROGARIA TRN CENTRE (NOVARTIS)"

                Case Else
                  sCodParceiro = ""
              End Select
            End If

            If sCodParceiro = "" Then
              sCodParceiro = "0"
              sNomeParceiro = "NAO INFORMADO"
            End If

            ' prc_comissao and vlr_comissao are Nothing when CalcularComissao returned zero;
            ' tipo_venda reads the status mapped above.
            oEnvioFarmaciasAPP_dados_venda.dados.Add(New ClassEnvioFarmaciasAPP.Dados_Venda.Dado With {
                                           .cod_barras = drsvRow("cod_produto").ToString.Trim,
                                           .cod_parceiro = sCodParceiro,
                                           .cod_unidade = drsvRow("cod_unidade").ToString.Trim,
                                           .cod_vendedor = drsvRow("cod_vendedor").ToString.Trim,
                                           .crm = drsvRow("nro_crm").ToString.Trim,
                                           .dat_emissao = sDtMovimento.Insert(4, "-").Insert(7, "-"),
                                           .est_crm = drsvRow("cod_crmuf").ToString.Trim,
                                           .flg_itemparceiro = If(sCodParceiro = "0", "N", "S"),
                                           .hor_emissao = objSTR.RetString(objDATA.DToST(drsvRow("dta_hra_venda"), False).Trim, " ", 2).Trim,
                                           .id_vendas = sIdControle,
                                           .modelo_venda = sModeloVenda,
                                           .nom_categoria = drsvRow("dsc_linha_produto").ToString.Trim,
                                           .nom_condpag = sCondPag,
                                           .nom_departamento = drsvRow("dsc_atributo_1").ToString.Trim,
                                           .nom_filial = drEmpresa("dsc_loja").ToString.Trim,
                                           .nom_grupo = drsvRow("dsc_grupo_produto").ToString.Trim,
                                           .nom_laborat = drsvRow("fab_dsc_fantasia").ToString.Trim,
                                           .nom_parceiro = sNomeParceiro,
                                           .nom_produto = sNom_produto,
                                           .num_cnpj = drEmpresa("nro_cnpj").ToString.Trim,
                                           .num_nota = CInt(sNroCfeCoo),
                                           .prc_comissao = If(dPer_Comissao > 0, objAUX.FormatDec(dPer_Comissao.ToString, 2, True), Nothing),
                                           .prc_icms = objAUX.FormatDec(drsvRow("per_tributacao").ToString, 2, True),
                                           .qtd_produto = drsvRow("qtd_pedido"),
                                           .raz_social = drEmpresa("dsc_razao_social").ToString.Trim,
                                           .tip_crm = drsvRow("cod_crm").ToString.Trim,
                                           .tipo_venda = If(drsvRow("sts_item").ToString = "D", "DEVOLUCAO", "VENDAS"),
                                           .venda_delivery = "N",
                                           .vlr_comissao = If(dComissaoVenda > 0, objAUX.FormatDec(dComissaoVenda.ToString, 2, True), Nothing),
                                           .vlr_custo = objAUX.FormatDec(drsvRow("valor_compra").ToString, 2, True),
                                           .vlr_desconto = objAUX.FormatDec(drsvRow("vlr_desc_total").ToString, 2, True),
                                           .vlr_pmc = objAUX.FormatDec(drsvRow("valor_venda").ToString, 2, True),
                                           .vlr_unitario = objAUX.FormatDec(drsvRow("vlr_item").ToString, 2, True),
                                           .vlr_total = objAUX.FormatDec(drsvRow("vlr_liquido").ToString, 2, True)
                                           })

ProximoRegistro:
            ' Manual advance inside the day group, as in UP_Compras.
            iLin += 1

            If iLin > dtsvTable.Rows.Count - 1 Then
              If oClassIntegracoes.tsStatus > ToolStripStatusLabelEnumStatus.StatusProcessando Then
                oEnvioFarmaciasAPP_dados_venda = Nothing
                Exit For
              Else
                Exit Do
              End If

            Else
              drsvRow = dtsvTable.Rows(iLin)
            End If

          Loop

          'Enviar
          If Not (oEnvioFarmaciasAPP_dados_venda Is Nothing) Then
            If Not (oEnvioFarmaciasAPP_dados_venda.dados Is Nothing) Then
              If oEnvioFarmaciasAPP_dados_venda.dados.Count > 0 Then
                EnviarDadosVenda(oEnvioFarmaciasAPP_dados_venda, sSECVendas, sDtMovimento)
                oEnvioFarmaciasAPP_dados_venda = Nothing
              End If
            End If
          End If

          sAux = sDtMovimento

          ' Same Next compensation as in UP_Compras.
          iLin -= 1

        Next

      End If

    Catch ex As Exception
      oClassIntegracoes.onDisplayMessageClasses("FarmaciasAPP-UP_Vendas: " & vbNewLine & If(sDtMovimento <> "", objDATA.SToC(sDtMovimento) & " - ", "") & If(sRecnoOrder <> "", sRecnoOrder, "") & vbNewLine & ex.Message, True)

    Finally

    End Try

  End Sub

  ''' <summary>
  ''' Maintains the ledger for one record type: optionally deletes the day sections of a range, then
  ''' always deletes sections older than ten days before sDtFatAt.
  ''' </summary>
  Private Sub VerificarControleDiario(sSecao As String, sDtInicio As String, sDtFim As String, sDtFatAt As String, bApagar As Boolean)

    'bApagar para forçar a apagar e controlar pelo Key quando for a chamada
    Dim dDtIni As DateTime
    Dim dDtFim As DateTime
    Dim dVarLoopData As Double
    Dim sData As String
    Dim sValorRet As String

    If bApagar Then
      dDtIni = objDATA.SToD(sDtInicio)
      dDtFim = objDATA.SToD(sDtFim)
      ' Steps one OLE Automation day at a time, so each calendar day from start to end inclusive
      ' loses both its section and its entry in "Geral".
      For dVarLoopData = dDtIni.ToOADate To dDtFim.ToOADate
        sData = objDATA.DToS(DateTime.FromOADate(dVarLoopData)).Trim
        If sData <> "" Then
          objINI.DelSecao(sSecao & " " & sData, FileINIInt)
          objINI.DelChave("Geral", sSecao & " " & sData, FileINIInt)
        End If
      Next
    End If

    sValorRet = ""
    ' The whole "Geral" section is read with no key; the result is split on null characters, each
    ' entry expected to be a "<type> <day>" name written by ControlarINI.
    objINI.VarInis("Geral", Nothing, sValorRet, FileINIInt, "R")
    sValorRet = If(sValorRet, "").Trim

    If sValorRet <> String.Empty Then

      For Each sLinha As String In sValorRet.Split(New Char(0) {})

        sData = sLinha
        If sData <> String.Empty Then
          ' Entries match by substring, ignoring case, and the day is the text after the space.
          If sData.IndexOf(sSecao, StringComparison.InvariantCultureIgnoreCase) > -1 Then
            sData = objSTR.RetString(sData, " ", 2).Trim
            ' Only sections strictly older than ten days before the reference day go; the day
            ' exactly ten days before stays.
            If objDATA.SToD(sData) < objDATA.SToD(sDtFatAt).AddDays(-10) Then
              objINI.DelSecao(sSecao & " " & sData, FileINIInt)
              objINI.DelChave("Geral", sSecao & " " & sData, FileINIInt)
            End If
          End If
        End If
      Next

    End If

  End Sub

  ''' <summary>The dispatcher's running state: a status above it asks the pass to stop.</summary>
  Private Enum ToolStripStatusLabelEnumStatus
    ''' <summary>
    ''' Comparisons with tsStatus use the numeric value of ThreadStatus.Started, so any status
    ''' valued above it stops the upload loops.
    ''' </summary>
    StatusProcessando = ClassIntegracoes.ThreadStatus.Started
  End Enum

End Class
