' Looks up electronic invoices (NF-e) and products, checks how many days of system access remain,
' and builds status updates for the sales linked to a title, all as shared functions on
' ProPublicas. Each lookup runs SQL text from StringConexao through a GenericCommand and
' ADOSeven.GenericSql into a DataTable. A single returned row is taken as it is; several rows
' either go to a browse for the user to pick from (VerificaNfe) or produce a warning
' (VerificaProduto). VerificaSenha reads and changes the class's shared drEmpresa row and uses the
' shared sCodLoja; when drEmpresa is Nothing or sCodLoja is empty it skips every check and returns
' True. The rest of the file declares structures and enums passed around the program, several of
' whose enums give many names to one value.
Imports System.Data.SqlClient
Imports System.Web
Imports System.EventArgs
Imports Conexao
Imports Auxiliares
Imports System.Runtime.CompilerServices
Imports System.IO.StringReader
Imports ZenreRa

Partial Public Class ProPublicas

#Region "Variaveis"

#End Region

#Region "Functions"

#Region "Publicas"


    ''' <summary>
    ''' Finds an NF-e by number and series for the class's shared store code, fills drNfe and
    ''' returns True only when a row is settled on. A single row is taken directly. Several rows
    ''' open a browse over dtNfe so the user picks one, and a Nothing from that browse leaves the
    ''' result False. A query that fails or returns no rows also gives False.
    ''' </summary>
    Public Shared Function VerificaNfe(ByVal sNroNfe As String, ByVal sSerie As String, ByVal oConexao As Object, ByRef drNfe As DataRow) As Boolean
        Dim dtNfe As New DataTable
        Dim bRetorno As Boolean
        Dim frmBrw As New FormbrowsePrd
        Dim dsGeneric As New ADOSeven.GenericSql
        Dim cmdGeneric As New GenericCommand

        Try
            bRetorno = False
            ' drNfe is ByRef, so it is cleared first; otherwise a failed or empty lookup would
            ' hand back the row from an earlier call.
            drNfe = Nothing

            cmdGeneric.Connection = oConexao
            If sSerie <> String.Empty Then
                ' A numeric series goes through Int32 and back to String, so "001" becomes "1"
                ' before it reaches the SQL text. A non-numeric or empty series passes through
                ' unchanged.
                If objAUX.TestNumeroInt(sSerie) Then
                    sSerie = Convert.ToInt32(sSerie)
                End If
            End If
            ' sCodLoja here is the class's shared store code, not a parameter, and the last
            ' argument is passed as String.Empty.
            cmdGeneric.CommandText = StringConexao.VerificaNfe(sCodLoja, sNroNfe, sSerie, String.Empty)
            If dsGeneric.GenericReadSql(dtNfe, cmdGeneric, "Nfe", Nothing, True) Then
                If dtNfe.Rows.Count > 0 Then
                    If dtNfe.Rows.Count = 1 Then
                        drNfe = dtNfe.Rows(0)
                    Else
                        drNfe = frmBrw.BrowseTable(dtNfe, "Nota Fiscal Eletronica", "N1", False, False, False, True, True, False, False)
                    End If
                    If Not drNfe Is Nothing Then
                        bRetorno = True
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any error, including one from the browse, is rethrown as a plain Exception with the
            ' function name in front, so the original exception type is lost.
            Throw New Exception("VerificaNfe" & vbNewLine & ex.Message)
        End Try

        Return bRetorno

    End Function

    ''' <summary>
    ''' Verifica um Produto
    ''' </summary>
    ''' <returns>produto</returns>
    ''' <remarks>Somente Verificar</remarks>
    Public Shared Function VerificaProduto(ByVal sCod As String, ByVal sDsc As String, ByVal sCodFab As String, ByVal bAlternativo As Boolean, ByVal sStatus As String, sCodLoja As String, ByVal bTop As Boolean) As DataRow

        ' Holds the row returned. The search runs by code first and then by description, and a
        ' query that returns exactly one row ends the loop, so a unique code match wins over the
        ' description search. Errors are not passed to the caller: they are shown in a message box
        ' and Nothing is returned.
        Dim dr As DataRow
        Dim dt As New DataTable
        Dim cmdGeneric As GenericCommand
        Dim dsGeneric As New ADOSeven.GenericSql
        Dim iContador As Integer

        Try
            dr = Nothing
            cmdGeneric = New GenericCommand
            cmdGeneric.CommandText = String.Empty
            ' The connection comes from GenericCommand's shared GenericConnection, not from a
            ' parameter as in VerificaNfe.
            cmdGeneric.Connection = GenericCommand.GenericConnection

            ' A blank store code falls back to the class's shared sCodLoja. A Nothing argument
            ' makes .Trim throw, which ends in the Catch below, shows the error and returns
            ' Nothing.
            If sCodLoja.Trim = String.Empty Then
                sCodLoja = ProPublicas.sCodLoja
            End If

            ' Pass 1 searches sCod with mode "C" and pass 2 searches sDsc with mode "D". An empty
            ' search value blanks the command text, so that pass runs no query.
            For iContador = 1 To 2
                Select Case iContador
                    Case 1
                        If sCod <> String.Empty Then
                            cmdGeneric.CommandText = StringConexao.RecProduto(sCodLoja, sCod, bAlternativo, sCodFab, "C", sStatus, 1, False, False)
                        Else
                            cmdGeneric.CommandText = String.Empty
                        End If
                    Case 2
                        If sDsc <> String.Empty Then
                            cmdGeneric.CommandText = StringConexao.RecProduto(sCodLoja, sDsc, bAlternativo, sCodFab, "D", sStatus, 1, False, False)
                        Else
                            cmdGeneric.CommandText = String.Empty
                        End If
                End Select

                ' A new table for each pass keeps pass 1's rows out of pass 2's row count.
                dt = New DataTable

                If cmdGeneric.CommandText <> String.Empty Then
                    If dsGeneric.GenericReadSql(dt, cmdGeneric, "Produto", Nothing, True) Then
                        ' Exactly one row counts as a definite match and stops both passes.
                        If dt.Rows.Count = 1 Then
                            dr = dt.Rows(0)
                            Exit For
                        Else
                            ' With bTop False, more than one row is ambiguous: the user is told,
                            ' naming sDsc and sCod joined by "-", and the pass yields Nothing.
                            ' With bTop True the first row is kept and the loop still goes on to
                            ' the next pass.
                            If Not bTop Then
                                If dt.Rows.Count > 1 Then
                                    MessageBox.Show("Foi Encontrada Mais de um Produto Para " & sDsc & "-" & sCod & ". Por Favor Verifique e Tente Novamente.", "Atenção Verifica Produto", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                dr = Nothing
                            ElseIf dt.Rows.Count > 0 Then
                                dr = dt.Rows(0)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The Catch returns Nothing as well, so a caller gets the same result for an error as
            ' for no match.
            dr = Nothing
            MessageBox.Show(ex.Message, "Erro Verifica Produto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return dr

    End Function

    ''' <summary>
    ''' Checks the days of access left in drEmpresa("QTD_FALTA") and, when few or none are left,
    ''' offers to fetch a new password through Pegasenha. It returns True unless the days have run
    ''' out and no new grant was obtained. bBloqueado tells the caller whether the system must stay
    ''' locked. A progress window is shown over wtela during the checks, and the Finally hands it to
    ''' FechaShow on every exit.
    ''' </summary>
    Public Shared Function VerificaSenha(ByVal wtela As IWin32Window, ByRef bBloqueado As Boolean) As Boolean
        Dim iMaxUsuarioNew As Integer
        Dim iDiasFatarar As Integer
        Dim sMsg, sConteudo As New String(String.Empty)
        Dim objServer As New Util.Server
        Dim cmdGeneric As New GenericCommand
        Dim dsGeneric As New ADOSeven.GenericSql
        Dim frmShowAlert As New FrmShowAlert
        Dim objData As New Data

        Try
            ' Assigning to the function name sets the default result. Only the two paths below
            ' where the days are used up set it to False.
            VerificaSenha = True

            FechaShow(frmShowAlert)

            frmShowAlert = New FrmShowAlert
            frmShowAlert.lblMSG.Text = "Verificando Senha"
            frmShowAlert.Show(wtela)
            frmShowAlert.Refresh()
            ' The half-second pause keeps "Verificando Senha" on screen before the checks run.
            Threading.Thread.Sleep(500)

            If Not drEmpresa Is Nothing Then
                If sCodLoja <> String.Empty Then
                    ' Examples: QTD_FALTA 3 builds "Acesso ao Sistema Será Bloqueado em 3
                    ' Dia(s)!"; 0 or less builds the blocked message; 6 or more runs the block
                    ' check in the Else branch and builds no message unless that check blocks.
                    If drEmpresa("QTD_FALTA") > 0 AndAlso drEmpresa("QTD_FALTA") <= 5 Then
                        sMsg = "Acesso ao Sistema Será Bloqueado em " & drEmpresa("QTD_FALTA") & " Dia(s)!"
                    ElseIf drEmpresa("QTD_FALTA") <= 0 Then
                        sMsg = "Sistema Com Acesso Bloqueado!"
                    Else
                        sConteudo = String.Empty
                        ' online.ini in the current directory keeps, under section EvteVik and key
                        ' Bloqueio, the last billing date found unblocked. "R" reads that date
                        ' into sConteudo.
                        objINI.VarIni("EvteVik", "Bloqueio", sConteudo, CurDir() & "\online.ini", "R")
                        ' The block check runs only when VerDadosInicial succeeds. A QTD_DIAS of
                        ' zero then counts as blocked with no further checks.
                        If VerDadosInicial(wtela, objServer, cmdGeneric.Connection, False, False, sCodLoja, False, False, False, Auxiliar.TipoConexao.Padrao, False) Then
                            bBloqueado = (drEmpresa("QTD_DIAS") = 0)
                            If Not bBloqueado Then
                                ' VerificaBloqueio runs only when the cached date differs from
                                ' DTA_FATURAMENTO as formatted by DToS. Once the date has been
                                ' written back, later calls with the same billing date skip it.
                                If sConteudo <> objData.DToS(drEmpresa("DTA_FATURAMENTO")) Then
                                    bBloqueado = VerificaBloqueio()
                                    If bBloqueado Then
                                        ' A positive block is saved with the AtualizaBloqueio
                                        ' statement for the store. The INI file is left unchanged,
                                        ' so the next call checks again.
                                        cmdGeneric.CommandText = StringConexao.AtualizaBloqueio(ProPublicas.sCodLoja)
                                        dsGeneric.GenericExecSqlNonQuery(cmdGeneric, True, False, True, True)
                                    Else
                                        sConteudo = objData.DToS(drEmpresa("DTA_FATURAMENTO"))
                                        ' "W" writes the billing date back, so the next call with
                                        ' the same date skips VerificaBloqueio.
                                        objINI.VarIni("EvteVik", "Bloqueio", sConteudo, CurDir() & "\online.ini", "W")
                                    End If
                                End If
                            End If
                        End If
                        If bBloqueado Then
                            sMsg = "Sistema Com Acesso Bloqueado!"
                            ' Skips the renewal prompt. A lock found here returns True with
                            ' bBloqueado True, and the blocked message is never shown.
                            GoTo Sai
                        End If

                    End If
                    ' The prompt is offered only when five or fewer days remain. sMsg then holds
                    ' either the warning or the blocked text built above.
                    If drEmpresa("QTD_FALTA") <= 5 Then

                        ' Cleared before asking, so only the outcome of the prompt decides the
                        ' lock.
                        bBloqueado = False

                        ' The progress window is closed before the modal question, and a fresh one
                        ' is opened only if the user agrees.
                        FechaShow(frmShowAlert)

                        If MessageBox.Show(wtela, sMsg & vbNewLine & "Deseja Fazer a Comunicação Agora?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            Try

                                frmShowAlert = New FrmShowAlert
                                frmShowAlert.lblMSG.Text = "Comunicando Senha"
                                frmShowAlert.Show(wtela)
                                frmShowAlert.Refresh()

                                ' After Pegasenha succeeds, the values of iMaxUsuarioNew and
                                ' iDiasFatarar are copied into the row. The new day count becomes
                                ' both QTD_DIAS and QTD_FALTA, so a grant of 0 days still leaves
                                ' the system locked.
                                If Pegasenha(drEmpresa, iMaxUsuarioNew, iDiasFatarar) Then
                                    drEmpresa("QTD_DIAS") = iDiasFatarar
                                    drEmpresa("QTD_USUARIOS") = iMaxUsuarioNew
                                    drEmpresa("QTD_FALTA") = iDiasFatarar
                                    bBloqueado = drEmpresa("QTD_FALTA") <= 0
                                ElseIf drEmpresa("QTD_FALTA") = 0 Then
                                    VerificaSenha = False
                                    bBloqueado = True
                                End If
                            Catch ex As Exception
                                FechaShow(frmShowAlert)
                                MessageBox.Show(wtela, ex.Message, "Erro Solicita Senha", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                ' An error whose upper-cased message contains "PENDÊNCIA" locks
                                ' the system. Any other error leaves it unlocked after the message
                                ' is shown.
                                bBloqueado = (ex.Message.ToString.ToUpper.IndexOf("PENDÊNCIA") >= 0)
                            End Try
                        Else
                            ' Declining with no days left returns False and locks. Declining with
                            ' 1 to 5 days left keeps access.
                            If drEmpresa("QTD_FALTA") <= 0 Then
                                VerificaSenha = False
                                bBloqueado = True
                            End If
                        End If
                    End If
                End If
            End If
Sai:

        Catch ex As Exception
            ' Errors outside the inner Try are rethrown with the function name in front. The
            ' Finally still closes the window.
            Throw New Exception("VerificaSenha - " & vbNewLine & ex.Message)
        Finally
            FechaShow(frmShowAlert)
        End Try

    End Function

    ''' <summary>
    ''' Builds, but does not run, a batch of UpdateSTS statements, one for each sale row that VdaTit
    ''' finds for the title number, the sCodRel code and the title date in the shared store.
    ''' sDtPagto is used only in the updates. An empty result means no sale was found or the read
    ''' failed.
    ''' </summary>
    Public Shared Function VerificaVendaTitulo(ByVal oConexao As Object, ByVal sNroTit As String, ByVal sCodRel As String, ByVal sDtPagto As String, ByVal sDtaTit As String) As String
        Dim sSql As String = String.Empty
        Dim dsTemp As New DataSet
        Dim dtCollate As New DataTable
        Dim sCollate As New String(Chr(32), 0)
        Dim cmdGeneric As New GenericCommand
        Dim objData As New Data
        Dim dsGeneric As New ADOSeven.GenericSql

        Try

            VerificaVendaTitulo = String.Empty

            cmdGeneric.Connection = oConexao
            ' The database collation is read first and passed into the VdaTit text. If it cannot
            ' be read, or no row comes back, SQL_Latin1_General_CP850_CI_AI is used instead.
            cmdGeneric.CommandText = StringConexao.Collate
            If dsGeneric.GenericReadSql(dtCollate, cmdGeneric, "Collate", Nothing, True) AndAlso dtCollate.Rows.Count > 0 Then
                sCollate = dtCollate.Rows(0)("COLLATION_NAME").ToString
            Else
                sCollate = "SQL_Latin1_General_CP850_CI_AI"
            End If

            cmdGeneric.CommandText = StringConexao.VdaTit(sNroTit, sCodRel, sDtaTit, sCodLoja, sCollate)
            If dsGeneric.GenericReadSql(dsTemp, cmdGeneric, "VdaTit", Nothing, True) Then
                If dsTemp.Tables.Count > 0 Then
                    ' VdaTit may return several result sets. Every row of every table adds one
                    ' statement, in table order and then row order. Each statement uses the sale
                    ' number, the sale date and time formatted by DToST, and the sale's own
                    ' COD_LOJA.
                    For iCont1 As Integer = 0 To dsTemp.Tables.Count - 1 Step 1
                        With dsTemp.Tables(iCont1)
                            For iCont2 As Integer = 0 To .Rows.Count - 1 Step 1
                                With .Rows(iCont2)
                                    sSql &= StringConexao.UpdateSTS(.Item("NRO_VENDA").ToString, objData.DToST(.Item("DTA_HRA_VENDA"), False), .Item("COD_LOJA").ToString, sNroTit, sDtPagto)
                                End With
                            Next
                        End With
                    Next
                End If
            End If
            ' The statements are joined with &= and no separator is added here.
            VerificaVendaTitulo = sSql

        Catch ex As Exception
            Throw New Exception("Erro VerificaVendaTitulo" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Turns a one-letter NF-e status into its label. Only "I", "M" and "Q" are known; any other
    ''' value, including Nothing, gives an empty string.
    ''' </summary>
    Public Shared Function VerStatusNfe(ByVal sStatus As String) As String

        Try
            VerStatusNfe = String.Empty

            Select Case sStatus
                Case "I"
                    VerStatusNfe = "Inutilizada"
                Case "M"
                    VerStatusNfe = "Em Uso Por Outro Usuário"
                Case "Q"
                    VerStatusNfe = "Finalizada"
            End Select

        Catch ex As Exception
            Throw New Exception("VerStatusNfe" & vbNewLine & ex.Message)
        End Try

    End Function

#End Region

#End Region

    ''' <summary>
    ''' Settings for one database connection, with a master login kept beside the normal one. The
    ''' port is stored as text and the two timers as Integer.
    ''' </summary>
    Public Structure Banco
        Dim sIp As String
        Dim sBanco As String
        Dim sUsuario As String
        Dim sSenha As String
        Dim sPorta As String
        Dim sUserMaster As String
        Dim sSenhaMaster As String
        Dim sLocal As String
        Dim iTimer As Integer
        Dim iTimerConexao As Integer
    End Structure

    ''' <summary>
    ''' One scanned item: a product code with a quantity and two money values. Using Decimal keeps
    ''' the base-10 amounts exact.
    ''' </summary>
    Public Structure Barra
        Dim sCodProd As String
        Dim dQtd As Decimal
        Dim dValor As Decimal
        Dim dVenda As Decimal
    End Structure

    ''' <summary>
    ''' Inputs and result of the suggestion calculation for one product and store. The earlier
    ''' minimum stock and the earlier informed demand are kept beside the current values, so a
    ''' change can be compared.
    ''' </summary>
    Public Structure CalcSugestao
        Dim sCodLoja As String
        Dim sCodProd As String
        Dim sCodUnidade As String
        Dim dCalcSug As Decimal
        Dim dEstMinAnt As Decimal
        Dim dEstMin As Decimal
        Dim dEstoque As Decimal
        Dim dPendente As Decimal
        Dim dDemCalc As Decimal
        Dim dDemInf As Decimal
        Dim dDemInfAnt As Decimal
        Dim dEmbalagem As Decimal
        Dim dSugestao As Decimal
        Dim dCompra As Decimal
        Dim dQtdEncomenda As Decimal
        Dim dQtdFalta As Decimal
        Dim dQtdVenda As Decimal
        Dim dQtdOrcamento As Decimal
        Dim iDias As Integer
    End Structure

    ''' <summary>
    ''' Members take the values 0 to 6 in declaration order, so reordering them changes any value
    ''' that is stored or compared.
    ''' </summary>
    Public Enum Campos

        COD_LINHA_PRODUTO
        STATUS_PRODUTO
        COD_PRODUTO
        VALOR_VENDA
        VALOR_COMPRA
        DSC_COR
        COD_TAMANHO

    End Enum

    ''' <summary>
    ''' Has one String field for each member of ProdutoEnum, with the same names in the same order,
    ''' 19 in each list.
    ''' </summary>
    Public Structure Comunicacao

        '------Processos em Funçoes
        Dim tp000_000 As String  'Importa Obs Vendidos-Click Comercial 
        Dim tp000_001 As String  'Cria Tabelas
        Dim tp000_002 As String  'Atualiza
        Dim tp001_000 As String  'Apotheke Online
        Dim tp002_000 As String  'Inventario Atualiza
        Dim tp002_001 As String  'Inventario envia demanda
        Dim tp004_000 As String  'Grupo de Preço Produto
        Dim tp004_001 As String  'Grade Grupo Preço Lojas
        Dim tp004_002 As String  'Grade Codigo PromoLoja Produto
        Dim tp004_003 As String  'Grade CodPromoLojaClassificacao
        Dim tp004_004 As String  'Grade CodPromoLojFabricante
        Dim tp004_005 As String  'Grade CodPromoLojaLinha
        Dim tp004_006 As String  'Grade CodPromoLojPrdNovo
        Dim tp004_007 As String  'Grade CodPromoLojaCarnê
        Dim tp009_000 As String  'Pedido Compra
        Dim tp030_000 As String  'Apotheke Prd Sae
        Dim tp031_000 As String  'Apotheke Entregar Cartas
        Dim tp033_000 As String  'Exclui Na Sae
        Dim tp099_999 As String  'Teste

    End Structure
    ''' <summary>
    ''' Only eight distinct values exist: 1, 2, 4, 5, 6, 7, 8 and 9, with 3 unused; every other
    ''' member is an alias of one of them. Because aliases share a value, a Select Case matches the
    ''' first case listed for that value, and ToString on a value may return any of its names.
    ''' Compare values, not names.
    ''' </summary>
    Public Enum ConfiguracaoEnum

        ''' <summary>
        ''' Most aliases take this value, so changing it moves all of them together.
        ''' </summary>
        Apotheke = 1
        SeteShop = 2
        Clien = 4
        Online = 5
        Obdalin = 6
        Valnevik = 7
        Cobranca = 8
        Comissao = 9
        ' Other names callers give the program's own settings (FLG_TIPO 1, as FormSistema writes them)
        ConfiguraçãoLocal = Apotheke
        Indivudual = Apotheke
        RetornarConfiguracao = Apotheke
        Client_Regional = Apotheke
        [String] = Apotheke
        Ler = Apotheke
        Funcionalidade = Apotheke
        ConfigLocal = Apotheke
        ConexaoSistema = Online ' 035 reads the XML folder and certificate that 060 FormSistema writes as type 5
        ckSisRecursive = Apotheke
        tpString = Apotheke
        LerTexto = Apotheke
        Caracter = Apotheke
        strTabela = Apotheke
        Gravar = Apotheke
        Leitura = Apotheke
        ' The external reports' parameters: TorneRia writes the order of the same section as type 4
        strExterno = Clien
        ' The e-commerce part (014) reads its settings under these names
        Ambos = Apotheke
        AppConfig = Apotheke
        CharBox = Apotheke
        CharBox1 = Apotheke
        Configurar = Apotheke
        IP = Apotheke
        Senha = Apotheke
        Usuario_Local = Apotheke
        ' The benefit programs (069) read and write their settings under these names
        Geral = Apotheke
        EstacaoTrabalho = Apotheke
        Local = Apotheke
        Terminal = Apotheke
        Convencional = Apotheke
        enumAguarde = Apotheke
        ModuloSistemaOnLineWC = Apotheke
        ConfigTabela = Apotheke
        Vendedor = Apotheke
        TB_CONFIGURACAO = Apotheke
        ' The administration's NF-e screens (001) read the office series under these names
        Convenio = Apotheke
        PorComputador = Apotheke
        ' The point of sale (004) reads and writes its settings under these names
        BANCO = Apotheke
        [BOOLEAN] = Apotheke
        ConfigAll = Apotheke
        DefinirValor = Apotheke
        GeralLoja = Apotheke
        HD = Apotheke
        INI = Apotheke
        ManutencaoDeDados = SeteShop ' the e-mail settings, which 060 FormSistema writes as type 2
        Parametro = Apotheke
        SISTEMA_PDV_EMPRESA = Apotheke
        ServidorLocal = SeteShop ' the print-by-address section, which 060 FormSistema writes as type 2
        SimNao = Apotheke
        ClassDll = Apotheke
        ' The receiving screen (025) reads its settings under these names, the price server's IP (ADICIONAR) as 060 FormSistema writes it (5)
        StringConf = Apotheke
        Str1 = Apotheke
        MultiLoja = Apotheke
        ADICIONAR = Online
        Empresa = Apotheke
        ChaveSimples = Apotheke
        Usuario = Apotheke
        ' The customer identification (056) reads its settings under these names
        tpStr = Apotheke
        tpNumerico = Apotheke
        ConfiguracaoCodLoja = Apotheke
        Tipo = Apotheke
        VARCHAR = Apotheke
        FlagOnOff = SeteShop ' this and the next: Identifica Dependente, which 060 FormSistema writes as type 2
        Configuração_do_Sistema = SeteShop
        ConfigRegEditAtendLocal = Apotheke
        ConfigRegEditLocal = Apotheke
        [Texto] = Apotheke
        Grava = Apotheke
        DiretorioCmd = Apotheke
        ' The profitability screen (073) reads its settings under this name
        Variavel = Apotheke
        ' The upload program (078): its own settings, the commission rules, the web machine's
        ' settings and the NF-e send date under these names
        cfgStr = Valnevik
        Fronte = Valnevik
        Inteiro = Apotheke ' the commission rules, as 060 FormSistema writes them (type 1)
        ''' <summary>
        ''' TabelaMemoria takes Comissao, which is 9.
        ''' </summary>
        TabelaMemoria = Comissao
        USUARIO_MAQUINA = Online
        Alfa = Apotheke
        ' The card payment part (018) reads the TEF folders and URL that 060 FormConfigTEF writes as type 2,
        ' and the checkout (004) the settings that 060 FormSistema writes per terminal as type 2
        Arquivo = SeteShop
        Estacao = SeteShop
        LojaMaquina = SeteShop
        Acesso = SeteShop
        Computador = SeteShop
        ' The receiving screen (025) reads the identification by code that 060 FormSistema writes as type 2
        BoolConf = SeteShop
        ' The integrations (057) read the TLS protocol of the product API, which 060 FormSistema writes as type 7, under this name
        yandeh_Protocolo = Valnevik
        ' The stock movements (048) read their settings under this name
        SolnoviaString = Apotheke
        ' The notes (008) read and write their settings under these names
        Loja = Apotheke
        sConfig = Apotheke
        chave_ini = Apotheke
        Escrita = Apotheke
        CanaisTerminais = Apotheke
        CanaisLoja = Apotheke
        BD = Apotheke
        TEXTO_ESTATICO = Online ' the XML folder, as 060 FormSistema writes it (type 5)
        PATHs = Apotheke
        ' The customer register (040) reads its settings under these names, its starting code and groups (Value, User_String) as 060 FormSistema writes them (5)
        Value = Online
        Loja_String = Apotheke
        Machine_String = Apotheke
        User_String = Online
        Configuracao = Apotheke
        ConfigWindows = Apotheke
        INT = Apotheke
        ' The collection part (011) reads its settings under these names
        iString = Apotheke
        CampoSql = SeteShop ' the e-mail SSL, which 060 FormSistema writes as type 2
        TabelaLoja = Apotheke
        ' The back office (060) reads its own settings under these names, and the web portal's under Campo
        CadastroLoja = Apotheke
        Integracao = Apotheke
        cValor = Apotheke
        ComboBox = Apotheke
        sConfiguracaoN = Apotheke
        HABILITADO = Apotheke
        Campo = Online
        ' The settlement (072) reads its settings under these names
        Codigo = Apotheke
        Numerico = Apotheke
        CadSetor = Apotheke
        ' The store synchroniser (077 OBDALIN) keeps its timer and closing settings as its own type, as 059 writes the closing date
        ConfiguracaoInt = Obdalin
        ''' <summary>
        ''' Data here is only a member name. It is unrelated to the Data type whose DToS and DToST
        ''' the functions above call.
        ''' </summary>
        Data = Obdalin
        cfgGeral = Apotheke
        ' The order maintenance (024) reads its settings under this name
        Registro = Apotheke
        ' The point of sale's office screens (059): the shipping settings and the note number
        Participante = Apotheke
        Numero = Apotheke

    End Enum

    ''' <summary>
    ''' The values 0 to 5 are set explicitly, so they stay fixed if the members are reordered.
    ''' </summary>
    Public Enum ControlarExecucao
        AtualizacaoBDSistema = 0
        BackUp = 1
        FechamentoDiario = 2
        IBPT = 3
        UsuarioLogin = 4
        Reorganizacao = 5
    End Enum

    ''' <summary>
    ''' Every field is text, including the note number, series and model, so leading zeros are kept
    ''' as given.
    ''' </summary>
    Public Structure DadosNfcE
        Dim sArredondarTruncar As String
        Dim sNumNfceCancel As String
        Dim sNumNfce As String
        Dim sNumSerie As String
        Dim sNumModelo As String
        Dim sChaveAcesso As String
        Dim sProtocolo As String
        Dim sTpGav As String
        Dim stpImp As String
        Dim sTpMov As String
        Dim sTpPagamento As String
        Dim sJustificativa As String
    End Structure

    ''' <summary>
    ''' Holds the address, SMTP host and password as plain strings.
    ''' </summary>
    Public Structure Email
        Dim sEmail As String
        Dim sSmtp As String
        Dim sSenha As String
    End Structure

    ''' <summary>
    ''' Implicit values run from 0 to 16, funcCAT being 0 and funcNULL 16. Inserting a member shifts
    ''' every value after it.
    ''' </summary>
    Public Enum FuncEnum
        funcCAT
        funcCPA
        funcCOM
        funcCPM
        funcEST
        funcFAB
        funcINV
        funcMOC
        funcMOV
        funcPAD
        funcPRE
        funcPRO
        funcREC
        funcSAI
        funcTAB
        func999
        funcNULL
    End Enum

    ''' <summary>
    ''' Tax data for one product. The early fields are text, while the later fields hold the PIS,
    ''' COFINS, FCP, reduction and desonerado percentages as Decimal. spReducaoSt (text) and
    ''' dReducaoSt (Decimal) are separate fields, so setting one does not set the other.
    ''' </summary>
    Public Structure Calrelia
        Dim sCodProduto As String
        Dim sDescricao As String
        Dim sCST As String
        Dim sNcm As String
        Dim svVenda As String
        Dim sPisEntrada As String
        Dim sPisSaida As String
        Dim sCofinsEntrada As String
        Dim sCofinsSaida As String
        Dim spMVAST As String
        Dim svPautaST As String
        Dim sNatureza As String
        Dim spIPI As String
        Dim sIcms As String
        Dim spIcms As String
        Dim spIcmsST As String
        Dim spReducao As String
        Dim spReducaoSt As String
        Dim sIsento As String
        Dim sCFOPCompra As String
        Dim sCFOPVenda As String
        Dim sCest As String
        Dim sCodGrupo As String
        Dim sCFOPVendaFora As String
        Dim sCFOPCompraFora As String
        Dim dPerPis As Decimal
        Dim dPerCofins As Decimal
        Dim dEntPis As Decimal
        Dim dEntCofins As Decimal
        Dim dPerFCP As Decimal
        Dim dReducaoSt As Decimal
        Dim dPerDesonerado As Decimal
    End Structure

    ''' <summary>
    ''' Header of an inventory. Its dates and codes are strings, while DIdeInventario and the stock
    ''' and informed totals are Decimal.
    ''' </summary>
    Public Structure InvCab
        Dim sNroInevtario As String
        Dim sStatusInventario As String
        Dim sTipInventario As String
        Dim sDtaMovimentacao As String
        Dim sCodUsuario As String
        Dim sCodLoja As String
        Dim sDtaUltAlteracao As String
        Dim DIdeInventario As Decimal
        Dim dVlrEstoque As Decimal
        Dim dVlrInformado As Decimal
    End Structure

    ''' <summary>
    ''' One product line of an inventory, holding the stock quantity beside the informed quantity
    ''' and the minimum stock, all as Decimal.
    ''' </summary>
    Public Structure InvPrd
        Dim sCodProduto As String
        Dim sDscProduto As String
        Dim sStatusProd As String
        Dim sDtUltAlteracao As String
        Dim dCodInventario As Decimal
        Dim dQtaEstoque As Decimal
        Dim dQtaEstoqueMinimo As Decimal
        Dim dNroeq As Decimal
        Dim dQtaInformado As Decimal
    End Structure

    ''' <summary>
    ''' Header of an order or note layout. Fields starting with s are text and fields starting with
    ''' d are Decimal base values.
    ''' </summary>
    Public Structure LayoutCabecalho

        Dim sDTA_EMISSAO As String
        Dim sCNPJ_CPF_CLIENTE As String
        Dim sCOD_PEDIDO_FORNECEDOR As String
        Dim sCOD_INTERNO As String
        Dim sCOD_PEDIDO_CLIENTE As String
        Dim sDTA_PROCESSAMENTO As String
        Dim sCOD_CLIENTE As String
        Dim sCOD_FABRICANTE As String
        Dim sCNPJ_CPF_FORNECEDOR As String
        Dim sUF_FORNECEDOR As String
        Dim sNRO_NOTA As String
        Dim sNRO_SERIE As String
        Dim sNRO_MODELO As String
        Dim dVLR_BASE_SUBSTITUICAO As Decimal
        Dim dVLR_BASE As Decimal

    End Structure

    ''' <summary>
    ''' One item line: product identity plus reason and situation codes as text, with quantities
    ''' ordered and received and the ICMS, discount, net, gross, sale and purchase values as
    ''' Decimal.
    ''' </summary>
    Public Structure LayoutCorpo

        Dim sCOD_FABRICANTE As String
        Dim sDSC_FANTASIA As String
        Dim sCOD_TIPO_PRODUTO As String
        Dim sCOD_PRODUTO As String
        Dim sCOD_ALTERNATIVO As String
        Dim sDSC_PRODUTO As String
        Dim sCOD_MOTIVO As String
        Dim sCOD_SITUACAO As String
        Dim dQTA_PEDIDO As Decimal
        Dim dQTA_RECEBIDO As Decimal
        Dim dVLR_ICMS As Decimal
        Dim dPER_ICMS As Decimal
        Dim dVLR_DESCONTO As Decimal
        Dim dVLR_LIQUIDO As Decimal
        Dim dVLR_BRUTO As Decimal
        Dim dVLR_VENDA As Decimal
        Dim dVLR_COMPRA As Decimal

    End Structure

    ''' <summary>
    ''' Header of a promotion; the start and end of validity are kept as strings.
    ''' </summary>
    Public Structure LayoutPromoCabecalho

        Dim sTPO_PROMOCAO As String
        Dim sCODIGO_PROMOCAO As String
        Dim sDESCRICAO_PROMOCAO As String
        Dim sINICIO_VALIDADE As String
        Dim sFINAL_VALIDADE As String

    End Structure

    ''' <summary>
    ''' One product in a promotion, with room for a discount percentage and a fixed discount value.
    ''' </summary>
    Public Structure LayoutPromoCorpo

        Dim sCODIGO_PRODUTO As String
        Dim sSTATUS_PRODUTO As String
        Dim dPORCENTO_DESCONTO As Decimal
        Dim dVALOR_DESCONTO As Decimal

    End Structure

    ''' <summary>
    ''' Closing totals that set what was ordered against what was received, in items, units and
    ''' value, plus discount, ICMS and base.
    ''' </summary>
    Public Structure LayoutRodape

        Dim dTOTAL_ITENS_PEDIDO As Decimal
        Dim dTOTAL_ITENS_RECEBIDO As Decimal
        Dim dTOTAL_UNIDADE_PEDIDO As Decimal
        Dim dTOTAL_UNIDADE_RECEBIDO As Decimal
        Dim dVALOR_PEDIDO As Decimal
        Dim dVALOR_RECEBIDO As Decimal
        Dim dVALOR_TOTAL_DESCONTO As Decimal
        Dim dVALOR_ICMS As Decimal
        Dim dVALOR_ICMS_RETIDO As Decimal
        Dim dBASE_CALCULO As Decimal

    End Structure

    ''' <summary>
    ''' Table, order, payment and related fields of a layout, all held as text.
    ''' </summary>
    Public Structure LayoutTabela

        Dim sTABELA As String
        Dim sNUMERO_PEDIDO As String
        Dim sPAGAMENTO As String
        Dim sZONA As String
        Dim sRETIRADA As String
        Dim sOBSERVACAO As String

    End Structure
#Region "Seleçao produto eetepe"

    ''' <summary>
    ''' Product selection filters. Ranges come in pairs with de and ate suffixes, and the price
    ''' range is kept both as Decimal (dPrecode, dPrecoate) and as text (sPrecode, sPrecoate).
    ''' </summary>
    Public Structure PadraoSelecao

        Dim bVenda As Boolean
        Dim bOrcamento As Boolean
        Dim bCompra As Boolean
        Dim dPrecode As Decimal
        Dim dPrecoate As Decimal
        Dim dValoripi As Decimal
        Dim dEmb As Decimal
        Dim dMin As Decimal
        Dim dRankingvalorde As Decimal
        Dim dRankingvalorate As Decimal
        Dim dDias As Decimal
        Dim cCurva As Char
        Dim iDiasNVda As Integer
        Dim iDiasNCpa As Integer
        Dim iRankingqtdde As Integer
        Dim iRankingqtdate As Integer
        Dim sDescricaode As String
        Dim sDescricaoate As String
        Dim sSubstancia As String
        Dim sFabricante As String
        Dim sFornecedor As String
        Dim sLinha As String
        Dim sAtributo1 As String
        Dim sAtributo2 As String
        Dim sCurvaqtd As String
        Dim sCurvavalor As String
        Dim sKit As String
        Dim sTipo As String
        Dim sEndereco As String
        Dim sGrupo As String
        Dim sClassificacao As String
        Dim sTributacao As String
        Dim sTributacaoporcentagen As String
        Dim sSituacao As String
        Dim sStatus As String
        Dim sVencimento As String
        Dim sMenorque As String
        Dim sMaiorque As String
        Dim sDataprecode As String
        Dim sDataprecoate As String
        Dim sCodLoja As String
        Dim sVendade As String
        Dim sVendaate As String
        Dim sPbm As String
        Dim sPrecode As String
        Dim sPrecoate As String
        Dim sCodPromo As String
        Dim sTipoPromo As String
        Dim sEstDe As String
        Dim sEstAte As String
        Dim sDtNovo As String
        Dim bFiltraStatus As Boolean
        ' The empty selection, with no filter, that the till's product searches use (004).
        Public Shared ReadOnly PadraoTerminal As PadraoSelecao

    End Structure

#End Region

    ''' <summary>
    ''' Implicit values run from 0 to 18, so tp099_999 is 18, not 99999.
    ''' </summary>
    Public Enum ProdutoEnum

        tp000_000
        tp000_001
        tp000_002
        tp001_000
        tp002_000
        tp002_001
        tp004_000
        tp004_001
        tp004_002
        tp004_003
        tp004_004
        tp004_005
        tp004_006
        tp004_007
        tp009_000
        tp030_000
        tp031_000
        tp033_000
        tp099_999

    End Enum

    ''' <summary>
    ''' One product line keyed by sNroTransLoja and product code. The requested, attended and
    ''' received quantities are kept apart, beside the sale, purchase and dVlrPmu values.
    ''' </summary>
    Public Structure Trans_Prod

        Dim sNroTransLoja As String
        Dim sCodProduto As String
        Dim sFlgPrimeiro As String
        Dim dQtePedido As Decimal
        Dim dQteAtendido As Decimal
        Dim dQteRecebido As Decimal
        Dim dVlrVenda As Decimal
        Dim dVlrCompra As Decimal
        Dim dVlrPmu As Decimal

    End Structure

    ''' <summary>
    ''' Sale and buyer data for an NFC-e, all held as strings, including the date, number and
    ''' address fields.
    ''' </summary>
    Public Structure VendaNfcE
        Dim sDtaVda As String
        Dim sNroVda As String
        Dim sFlgAcrDesc As String
        Dim sVlrAcrDesc As String
        Dim sCnpjCpf As String
        Dim sNome As String
        Dim sEndereco As String
        Dim sNumero As String
        Dim sBairro As String
        Dim sCodMun As String
        Dim sMunicipio As String
        Dim sUF As String
        Dim sCEP As String
        Dim sInfoComercial As String
        Dim sEmail As String
        Dim indPres As String
    End Structure

    ''' <summary>
    ''' retOk to retLim take 0 to 4 implicitly. The error codes are fixed at 900, 905 and 999, so
    ''' they sit apart from the normal results.
    ''' </summary>
    Public Enum retEnum
        retOk
        retNOk
        retSai
        retPrz
        retLim
        retFncInexistente = 900
        retSqlDesconect = 905
        retErrodoSistema = 999
    End Enum

    ''' <summary>
    ''' Values start at 1, so an unset Uso variable, which is 0, matches none of the members.
    ''' </summary>
    Public Enum Uso
        Atualiza = 1
        Grava = 2
        Verifica = 3
        ' The same three under the names the sale screen (004) gives them: releasing the
        ' user's module clears it, locking or marking it in use records it.
        Libera = Atualiza
        Uso_Libera = Atualiza
        FECHAMENTO = Atualiza
        Fechamento_Tela = Atualiza
        Bloqueia = Grava
        Usando = Grava
    End Enum

End Class
