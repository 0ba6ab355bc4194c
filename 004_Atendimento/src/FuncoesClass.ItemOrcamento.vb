' Fills order-item and prescription records from one DataGridView row, and updates the status of a
' cash register and of an order in the local database. AlimentaStructItemOrcamento reads the row
' by fixed column positions, together with the order header and the PBM authorization, into a
' TB_ITENS_ORCAMENTO. AlimentaStructItemReceita copies its keys from that item and reads the
' prescription fields from the same row, so it must run after the item is built for that row. The
' two AlteraStsOrcamento overloads turn a requested status into a final code. A final code of "X"
' runs the ComandoClass.UpdateOrcamentoDelete command, and any other code runs UpdateOrcamento
' with that code, with the same parameter set either way. Each method rethrows failures wrapped
' with its own name.
Imports System.Math
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports ImpressoraFiscal
Imports clsBarrasQrCode
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.Net.Mime
Imports AlmeVik
Imports ClassNota
Imports Conexao
Imports Auxiliares
Imports TorneRia
Imports TorneRia.UtilPedido
Imports AlmeVik.ClassEstrutura
Imports ZenreRa

Partial Public Class FuncoesClass

    ''' <summary>
    ''' Builds one item from row icount, treating cell indexes as a fixed column layout. Order
    ''' number, date, store and default status come from strOrcamento, and card data comes from
    ''' strPbm. Returns True whenever it reaches the end; any conversion failure is rethrown naming
    ''' the last field attempted.
    ''' </summary>
    Public Shared Function AlimentaStructItemOrcamento(ByVal icount As Integer, ByVal dgvAux As DataGridView, ByVal strOrcamento As TB_ORCAMENTOS, ByRef strItensOrc As TB_ITENS_ORCAMENTO, ByVal strPbm As PBM.ClassPBM.ConfirmacaoAutorizacao) As Boolean
        Dim bRet As Boolean
        ' Set before each assignment, so the wrapped exception message names the field whose cell
        ' could not be converted.
        Dim cUltimoCampo As String = String.Empty
        Try
            bRet = True
            Dim dQtdCaixa As Decimal = 0
            Dim dQtdCalculo As Decimal = 0
            Dim VadePack As Boolean = False
            ' Resets the ByRef structure so nothing from a previously processed row carries over
            ' into this item.
            strItensOrc = Nothing

            With dgvAux.Rows(icount)
                cUltimoCampo = "COD_PRODUTO"
                strItensOrc.sCOD_PRODUTO = .Cells(2).Value

                cUltimoCampo = "DSC_PRODUTO"
                strItensOrc.sDSC_PRODUTO = .Cells(3).Value

                cUltimoCampo = "STS_ITEM"

                ' Only "C" or "T" in column 7 keeps a per-item status, compared case-insensitively
                ' here. Any other value gives the item the order's status.
                If .Cells(7).Value.ToString.ToUpper() <> "C" AndAlso .Cells(7).Value.ToString.ToUpper() <> "T" Then
                    strItensOrc.sSTS_ITEM_ORCAMENTO = strOrcamento.sSTS_ORCAMENTO
                Else
                    strItensOrc.sSTS_ITEM_ORCAMENTO = .Cells(7).Value
                End If

                cUltimoCampo = "NRO_ORCAMENTO"
                strItensOrc.sNRO_ORCAMENTO = strOrcamento.sNRO_ORCAMENTO

                cUltimoCampo = "DIA_DURACAO"
                strItensOrc.iDIA_DURACAO = 0

                ' Non-"T" rows with a quantity in column 14 take it as ordered quantity, with zero
                ' delivered. "T" rows take it as both. An empty column 14 skips both branches,
                ' leaving both quantities at zero.
                If Convert.ToString(.Cells(7).Value).Trim() <> "T" AndAlso .Cells(14).Value.ToString() <> String.Empty Then
                    cUltimoCampo = "QTD_ATENDIDO"
                    strItensOrc.dQTD_ATENDIDO = Convert.ToDecimal(0)

                    cUltimoCampo = "QTD_PEDIDO"
                    strItensOrc.dQTD_PEDIDO = Convert.ToDecimal(.Cells(14).Value)

                    ' Duration in days is worked out only when column 71 holds a positive number.
                    ' VerificaQtdCaixa fills the units per box and the VadePack flag by reference.
                    If Auxiliares.Publicas.objAUX.TestNumero(.Cells(71).Value) AndAlso .Cells(71).Value > 0 Then
                        dQtdCalculo = .Cells(71).Value

                        Call Global.PBM.ClassPBM.VerificaQtdCaixa(strItensOrc.sCOD_PRODUTO, dQtdCaixa, VadePack)

                        ' From here dQtdCaixa is the total number of units for the ordered
                        ' quantity. Example: 2 boxes of 30 units gives 60.
                        dQtdCaixa = strItensOrc.dQTD_PEDIDO * dQtdCaixa 'dQtdCaixa deixa de ser unitário!!

                        ' With VadePack the usage is divided by 20, so a usage of 20 becomes 1.
                        ' Example: 60 units / 2 usage = 30 days, passed through FormatDec with
                        ' zero decimals.
                        If VadePack Then dQtdCalculo = dQtdCalculo / 20
                        strItensOrc.iDIA_DURACAO = Auxiliares.Publicas.objAUX.FormatDec(dQtdCaixa / dQtdCalculo, 0, False)
                    End If
                ElseIf Convert.ToString(.Cells(7).Value).Trim() = "T" AndAlso .Cells(14).Value.ToString() <> String.Empty Then
                    strItensOrc.dQTD_ATENDIDO = Convert.ToDecimal(.Cells(14).Value)
                    strItensOrc.dQTD_PEDIDO = Convert.ToDecimal(.Cells(14).Value)
                End If

                cUltimoCampo = "DTA_DURACAO"
                ' Due date is the company's DTA_FATURAMENTO plus iDIA_DURACAO days. When no
                ' duration was computed, this is the billing date itself.
                strItensOrc.sDTA_DURACAO = _oData.DToST(DateAdd(DateInterval.Day, strItensOrc.iDIA_DURACAO, Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), False) 'OK

                cUltimoCampo = "DTA_ORCAMENTO"
                strItensOrc.sDTA_ORCAMENTO = strOrcamento.sDTA_ORCAMENTO

                cUltimoCampo = "COD_LOJA"
                strItensOrc.sCOD_LOJA = strOrcamento.sCOD_LOJA

                cUltimoCampo = "COD_ADMINISTRADORA"
                strItensOrc.sCOD_ADMINISTRADOR = Convert.ToString(.Cells(32).Value).Trim()

                cUltimoCampo = "COD_PROMOCAO"
                strItensOrc.sCOD_PROMOCAO = Convert.ToString(.Cells(17).Value).Trim()

                cUltimoCampo = "COD_VENDEDOR"
                strItensOrc.sCOD_VENDEDOR = Convert.ToString(.Cells(31).Value).Trim()

                cUltimoCampo = "COD_UNIDADE"
                strItensOrc.sCOD_UNIDADE = Convert.ToString(.Cells(4).Value).Trim()

                cUltimoCampo = "DSC_CLASSIFICACAO"
                strItensOrc.sDSC_CLASSIFICACAO = Convert.ToString(.Cells(40).Value).Trim()

                cUltimoCampo = "NOME_FANTASIA"
                strItensOrc.sNOME_FANTASIA = .Cells(105).Value

                cUltimoCampo = "IDE_SEQFIS"
                strItensOrc.sIDE_SEQFIS = .Cells(23).Value

                cUltimoCampo = "NRO_LOTE"
                strItensOrc.sNRO_LOTE = Convert.ToString(.Cells(74).Value).Trim()

                cUltimoCampo = "DTA_FABRICACAO"
                strItensOrc.sDTA_FABRICACAO = Convert.ToString(.Cells(76).Value).Trim()

                cUltimoCampo = "DTA_VENDIMENTO"
                strItensOrc.sDTA_VENCIMENTO = Convert.ToString(.Cells(75).Value).Trim()

                cUltimoCampo = "PER_DESC_1"
                strItensOrc.dPER_DESC_1 = .Cells(24).Value

                cUltimoCampo = "PER_DESC_2"
                strItensOrc.dPER_DESC_2 = .Cells(25).Value

                cUltimoCampo = "PER_DESC_3"
                strItensOrc.dPER_DESC_3 = .Cells(26).Value

                cUltimoCampo = "VLR_DESC_1"
                strItensOrc.dVLR_DESC_1 = .Cells(27).Value

                cUltimoCampo = "VLR_DESC_2"
                strItensOrc.dVLR_DESC_2 = .Cells(28).Value

                cUltimoCampo = "VLR_DESC_3"
                strItensOrc.dVLR_DESC_3 = .Cells(29).Value

                cUltimoCampo = "VLR_REEMBOLSO"
                strItensOrc.dVLR_REEMBOLSO = .Cells(33).Value

                cUltimoCampo = "VLR_ITEM"
                strItensOrc.dVLR_ITEM = .Cells(12).Value     'OK

                cUltimoCampo = "PER_TRIBUTACAO"
                strItensOrc.dTributacao = CType(.Cells(37).Value, Decimal)

                cUltimoCampo = "VLR_TOTAL_FINAL"
                ' With no exchange value on the order, the net value comes from column 30, or 0 if
                ' that cell is empty. Otherwise it is recomputed as (unit value col 12 minus
                ' discount values cols 27–29) times quantity col 14. Example: (10.00 − 1.00 − 0.50
                ' − 0) × 2 = 17.00.
                If strOrcamento.dVLR_TROCA = 0 Then
                    If .Cells(30).Value.ToString() <> "" Then
                        strItensOrc.dVLR_LIQUIDO = Convert.ToString(.Cells(30).Value)
                    Else
                        strItensOrc.dVLR_LIQUIDO = 0
                    End If
                Else
                    ' Empty discount cells are written back to the grid as 0 before the
                    ' subtraction, which also changes the row the caller sees.
                    If .Cells(27).Value Is Nothing Then .Cells(27).Value = 0
                    If .Cells(28).Value Is Nothing Then .Cells(28).Value = 0
                    If .Cells(29).Value Is Nothing Then .Cells(29).Value = 0
                    strItensOrc.dVLR_LIQUIDO = (.Cells(12).Value - .Cells(27).Value - .Cells(28).Value - .Cells(29).Value) * .Cells(14).Value
                End If

                cUltimoCampo = "NRO_TROCA"
                strItensOrc.sNRO_TROCA = Convert.ToString(.Cells(70).Value).Trim()

                cUltimoCampo = "DTA_TROCA"
                strItensOrc.sDTA_TROCA = Convert.ToString(.Cells(101).Value).Trim()

                cUltimoCampo = "COD_LOJA_TROCA"
                strItensOrc.sCOD_LOJA_TROCA = Convert.ToString(.Cells(102).Value).Trim()

                ' Authorization data is copied only when column 32 (the administrator code) has a
                ' value. Each field is copied only if the PBM value is not Nothing, so the
                ' remaining fields keep their defaults.
                If (.Cells(32).Value IsNot Nothing) AndAlso (.Cells(32).Value <> String.Empty) Then
                    If Not (strPbm.sDscOperadora Is Nothing) Then strItensOrc.sDSC_OPERADORA = strPbm.sDscOperadora
                    If Not (strPbm.sNroAutorizacao Is Nothing) Then strItensOrc.sNRO_AUTORIZACAO = strPbm.sNroAutorizacao
                    If Not (strPbm.sNsu Is Nothing) Then strItensOrc.sNRO_NSU = strPbm.sNsu
                    If Not (strPbm.sCartao Is Nothing) Then strItensOrc.sNRO_CARTAO = strPbm.sCartao
                End If

                cUltimoCampo = "QTD_IMPRIME"
                ' These cells are assigned without explicit conversion, so their content must
                ' already fit the target field types.
                strItensOrc.dQTD_IMPRIME = .Cells(107).Value     'OK

                cUltimoCampo = "NRO_MOVIMENTACAO"
                strItensOrc.sNRO_MOV_LOTE = .Cells(108).Value     'OK

                cUltimoCampo = "DTA_MOVIMENTACAO"
                strItensOrc.sDTA_MOV_LOTE = .Cells(109).Value     'OK

            End With
        Catch ex As Exception
            Throw New Exception("AlimentaStructItemOrcamento (" & cUltimoCampo & ") - " & vbNewLine & ex.Message)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Builds the prescription record for the same row. Store, product, date, fiscal sequence and
    ''' order number come from strItensOrc, so that item must be built first. Returns True on
    ''' success and rethrows failures wrapped.
    ''' </summary>
    Public Shared Function AlimentaStructItemReceita(ByVal icount As Integer, ByVal dgvAux As DataGridView, ByVal strItensOrc As TB_ITENS_ORCAMENTO, ByRef strItensRec As TB_ITENS_RECEITA) As Boolean

        Dim bRet As Boolean
        Try
            bRet = False
            ' Cleared first, so a row without a prescription yields a record holding only the five
            ' keys copied below.
            strItensRec = Nothing

            With dgvAux.Rows(icount)

                strItensRec.sCOD_LOJA = strItensOrc.sCOD_LOJA
                strItensRec.sCOD_PRODUTO = strItensOrc.sCOD_PRODUTO
                strItensRec.sDTA_ORCAMENTO = strItensOrc.sDTA_ORCAMENTO
                strItensRec.sIDE_SEQFIS = strItensOrc.sIDE_SEQFIS 'OK
                strItensRec.sNRO_ORCAMENTO = strItensOrc.sNRO_ORCAMENTO

                ' Prescription fields are read only when column 78 (prescription date) has
                ' non-blank text.
                If (.Cells(78).Value IsNot Nothing) AndAlso (Convert.ToString(.Cells(78).Value).Trim <> String.Empty) Then
                    strItensRec.sCOD_CLIENTE = Convert.ToString(.Cells(98).Value).Trim
                    strItensRec.sCOD_DEPENDENTE = Convert.ToString(.Cells(99).Value).Trim

                    strItensRec.sDTA_RECEITA = Convert.ToString(.Cells(78).Value).Trim 'OK
                    strItensRec.sCOD_CID = Convert.ToString(.Cells(79).Value).Trim 'OK

                    strItensRec.sDSC_COMPRADOR = Convert.ToString(.Cells(88).Value).Trim 'OK

                    strItensRec.sDSC_PACIENTE = Convert.ToString(.Cells(82).Value).Trim 'OK
                    strItensRec.sFLG_PROLONGADO = Convert.ToString(.Cells(87).Value).Trim 'OK
                    strItensRec.sFLG_SEXO = Convert.ToString(.Cells(86).Value).Trim 'OK

                    strItensRec.sNRO_DOCUMENTO = Convert.ToString(.Cells(83).Value).Trim 'OK
                    strItensRec.sNRO_CRM = Convert.ToString(.Cells(77).Value).Trim 'OK

                    strItensRec.sDSC_NOTIFICACAO = Convert.ToString(.Cells(89).Value).Trim 'OK
                    strItensRec.sNRO_IDADE = Convert.ToString(.Cells(85).Value).Trim 'OK

                    strItensRec.sCOD_UF = Convert.ToString(.Cells(84).Value).Trim 'OK

                    strItensRec.sCOD_ORGAO = Convert.ToString(.Cells(81).Value).Trim        'Novo
                    strItensRec.sCOD_TIPO_DOCUMENTO = Convert.ToString(.Cells(80).Value).Trim        'Novo

                    strItensRec.sNRO_CEP = Convert.ToString(.Cells(92).Value).Trim        'Novo
                    strItensRec.sNOME_LOGRADOURO = Convert.ToString(.Cells(93).Value).Trim        'Novo
                    strItensRec.sNRO_IMOVEL = Convert.ToString(.Cells(94).Value).Trim        'Novo
                    strItensRec.sBAIRRO = Convert.ToString(.Cells(95).Value).Trim        'Novo
                    strItensRec.sMUNICIPIO = Convert.ToString(.Cells(96).Value).Trim        'Novo
                    strItensRec.sNRO_FONE = Convert.ToString(.Cells(97).Value).Trim        'Novo
                    strItensRec.sIDE_RECEITA = Convert.ToString(.Cells(91).Value).Trim        'Novo
                    strItensRec.sDSC_OBSERVACAO = Convert.ToString(.Cells(100).Value).Trim        'Novo


                    ' Quantity falls back to the item's ordered quantity when column 90 is DBNull,
                    ' blank or zero. OrElse makes the numeric comparison run only on non-empty
                    ' values. Example: ordered 3 with column 90 empty gives 3.
                    If (.Cells(90).Value Is System.DBNull.Value) OrElse
                            (Convert.ToString(.Cells(90).Value).Trim() = String.Empty) OrElse
                            (.Cells(90).Value = 0) Then
                        strItensRec.dQTD_RECEITA = strItensOrc.dQTD_PEDIDO
                    Else
                        strItensRec.dQTD_RECEITA = .Cells(90).Value 'OK
                    End If
                End If

            End With

            bRet = True
        Catch ex As Exception
            Throw New Exception("AlimentaStructItemReceita - " & vbNewLine & ex.Message)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Sets the status of the cash register belonging to drCaixa's COD_USUARIO_SISTEMA in the
    ''' current store. With drCaixa Nothing, no command runs and False is returned. The caller's
    ''' command object has its CommandText overwritten and is executed through the shared _oAdo.
    ''' </summary>
    Public Shared Function AlteraStsCaixa(ByVal sStatus As String, ByVal drCaixa As DataRow, ByVal oComando As Conexao.GenericCommand) As Boolean
        Dim sComando As String
        Dim bRet As Boolean

        Try
            bRet = False
            If Not (drCaixa Is Nothing) Then
                sComando = ComandoClass.UpdateCaixaSts(drCaixa.Item("COD_USUARIO_SISTEMA").ToString().Trim(), ProPublicas.sCodLoja, sStatus)

                oComando.CommandText = sComando
                bRet = _oAdo.GenericExecSqlNonQuery(oComando, False, False, True, True)
            End If
        Catch ex As Exception
            Throw New Exception("AlteraStsCaixa - " & vbNewLine & ex.Message)
        End Try

        Return bRet
    End Function


    ''' <summary>
    ''' Updates an order, identified by number and date in the current store, through its own local
    ''' connection. It returns False without touching the database when number or date is empty or
    ''' the connection fails.
    ''' </summary>
    Public Shared Function AlteraStsOrcamento(ByVal sStsOrc As String, sNroOrc As String, sDtaOrc As String, bCanc As Boolean,
                                              sComanda As String, bCheckout As Boolean, sCodUso As String) As Boolean
        Dim sCancela As String = ""
        Dim sErro As String = ""
        Dim bRet As Boolean

        Dim oCmd = New GenericCommand
        Dim oADO = New GenericSql
        Dim dt = New DataTable

        Try
            bRet = False

            sErro = "Conectar"
            If String.IsNullOrEmpty(sNroOrc) OrElse String.IsNullOrEmpty(sDtaOrc) OrElse
                                    Not ConectarLocal(oCmd) Then Return bRet

            ' Parameters are bound before any command text is set, because the item check and the
            ' final update both run on this same command object.
            With oCmd.Parameters
                .Clear()
                .AddWithValue("@NROORCAMENTO", sNroOrc)
                .AddWithValue("@DTAORCAMENTO", sDtaOrc)
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)

                .AddWithValue("@NROCOMANDA", sComanda)
                ' Only status "U" records usage: FLGUSO is "C" for checkout and "A" otherwise,
                ' with CODUSO from the caller. Every other status sends DBNull for both.
                If sStsOrc.ToUpper = "U" Then
                    If bCheckout Then
                        .AddWithValue("@FLGUSO", "C")
                    Else
                        .AddWithValue("@FLGUSO", "A")
                    End If

                    .AddWithValue("@CODUSO", sCodUso)
                Else
                    .AddWithValue("@FLGUSO", DBNull.Value)
                    .AddWithValue("@CODUSO", DBNull.Value)
                End If
            End With

            ' "Q" and "A" become "V" unless bCanc is set, so a cancellation keeps the original
            ' code.
            If sStsOrc = "Q" OrElse sStsOrc = "A" Then
                If Not bCanc Then sStsOrc = "V"
            End If

            ' "D" and "I" always map to "X". "V" also becomes "X" when the item query fails or
            ' returns no rows, so an order without items is sent to the delete command instead.
            Select Case sStsOrc
                Case "D", "I"
                    sStsOrc = "X"

                Case "V"
                    sErro = sErro & "Verifica Itens"
                    oCmd.CommandText = ComandoClass.VerificaItensOrc()
                    If Not oADO.GenericReadSql(dt, oCmd, "TB_ITENS_ORCAMENTO", Nothing, True) OrElse dt.Rows.Count = 0 Then sStsOrc = "X"
            End Select

            sCancela = sStsOrc
            ' The final code decides the statement: "X" uses UpdateOrcamentoDelete, and anything
            ' else uses UpdateOrcamento with that code.
            If sCancela = "X" Then
                oCmd.CommandText = ComandoClass.UpdateOrcamentoDelete()
            Else
                oCmd.CommandText = ComandoClass.UpdateOrcamento(sCancela, String.Empty)
            End If

            sErro = "Executa comando " & sCancela
            bRet = oADO.GenericExecSqlNonQuery(oCmd, False, False, True, True)
            ' A failed update also shows a warning, worded for update or clearing according to the
            ' final code, before False is returned.
            If Not bRet Then
                If sCancela <> "X" Then
                    MessageBox.Show("Não Foi Possível Atualizar Orçamento " & sNroOrc & " .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    MessageBox.Show("Não Foi Possível Limpar Orçamento " & sNroOrc & " .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("AlteraStsOrcamento - " & vbNewLine & sErro & vbNewLine & ex.Message)
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Works from the order record itself. An empty or missing order number returns True with no
    ''' database update. On a usage conflict the caller's record is cleared through ByRef.
    ''' </summary>
    Public Shared Function AlteraStsOrcamento(ByVal sStsOrc As String, ByRef strOrcamento As TB_ORCAMENTOS,
                                              bCheck As Boolean, sComanda As String, sCodUso As String) As Boolean
        Dim sCancela As String = String.Empty
        Dim bRet As Boolean

        Dim oCmd = New GenericCommand
        Dim oADO = New GenericSql
        Dim dt = New DataTable

        Try
            ConectarLocal(oCmd)

            If strOrcamento.sNRO_ORCAMENTO Is Nothing OrElse strOrcamento.sNRO_ORCAMENTO.Trim() = String.Empty Then
                bRet = True
                Return bRet
            End If

            bRet = False

            ' "C" is kept. "U" and "M" are kept only if SelectOrcamentoUso finds no row for the
            ' order. "D" and "I" become "X". Any other request keeps the order's current "O" or
            ' "Q" status, becomes "X" when bCheck is False and the order has no status, and
            ' becomes "V" otherwise.
            Select Case sStsOrc
                Case "C"
                    sCancela = sStsOrc
                Case "U", "M"
                    oCmd.CommandText = ComandoClass.SelectOrcamentoUso(strOrcamento.sNRO_ORCAMENTO, strOrcamento.sDTA_ORCAMENTO, ProPublicas.sCodLoja)
                    If _oAdo.GenericReadSql(dt, oCmd, "TB_ORCAMENTOS", Nothing, True) AndAlso (dt.Rows.Count > 0) Then
                        MessageBox.Show("Não Foi Atualizar Orçamento " & strOrcamento.sNRO_ORCAMENTO & " ." & vbNewLine &
                                    "VENDA em USO ! Verifique.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        ' The order was found in use: the caller's record is wiped and False
                        ' returned before any parameters are bound or any update runs.
                        strOrcamento = Nothing
                        Return bRet
                    Else
                        sCancela = sStsOrc
                    End If
                Case "D", "I"
                    sCancela = "X"
                Case Else
                    If (bCheck = False) AndAlso (strOrcamento.sSTS_ORCAMENTO Is Nothing) Then
                        sCancela = "X"
                    Else
                        If (Not strOrcamento.sSTS_ORCAMENTO Is Nothing) Then
                            If strOrcamento.sSTS_ORCAMENTO = "O" OrElse
                                               strOrcamento.sSTS_ORCAMENTO = "Q" Then
                                sCancela = strOrcamento.sSTS_ORCAMENTO
                                ' Exit Select skips the "V" assignment below, so "O" and "Q"
                                ' survive unchanged.
                                Exit Select
                            End If
                        End If
                        sCancela = "V"
                    End If
            End Select

            If sCancela = String.Empty Then
                MessageBox.Show("Status Vazio", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            With oCmd.Parameters
                .Clear()
                .AddWithValue("@NROORCAMENTO", strOrcamento.sNRO_ORCAMENTO)
                .AddWithValue("@DTAORCAMENTO", strOrcamento.sDTA_ORCAMENTO)
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)

                .AddWithValue("@NROCOMANDA", sComanda)
                ' Same usage rule as the other overload, with bCheck choosing "C" or "A". Non-"U"
                ' requests send DBNull.
                If sStsOrc.ToUpper = "U" Then
                    If bCheck Then
                        .AddWithValue("@FLGUSO", "C")
                    Else
                        .AddWithValue("@FLGUSO", "A")
                    End If

                    .AddWithValue("@CODUSO", sCodUso)
                Else
                    .AddWithValue("@FLGUSO", DBNull.Value)
                    .AddWithValue("@CODUSO", DBNull.Value)
                End If
            End With

            ' As in the other overload, "X" goes to the delete command and any other code goes to
            ' UpdateOrcamento.
            If sCancela = "X" Then
                oCmd.CommandText = ComandoClass.UpdateOrcamentoDelete()
            Else
                oCmd.CommandText = ComandoClass.UpdateOrcamento(sCancela, String.Empty)
            End If
            bRet = oADO.GenericExecSqlNonQuery(oCmd, False, False, True, True)

            ' A failed execution warns the user with the order number and returns False.
            If Not bRet Then
                If sCancela <> "X" Then
                    MessageBox.Show("Não Foi Possível Atualizar Orçamento " & strOrcamento.sNRO_ORCAMENTO & " .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    MessageBox.Show("Não Foi Possível Limpar Orçamento " & strOrcamento.sNRO_ORCAMENTO & " .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("AlteraStsOrcamento - " & vbNewLine & ex.Message)
        End Try
        Return bRet
    End Function

End Class
