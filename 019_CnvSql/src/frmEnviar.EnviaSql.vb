Imports System.Net.Mail
Imports System.Threading
Imports Auxiliares
Imports Conexao
Imports TorneRia
Imports Almevik
Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region

#Region "Carregando"


#End Region

#Region "Funções"

    ''' <summary>
    ''' Runs every table the operator checked, in a fixed order, and records in cnvsql.ini which
    ''' step is running so an interrupted run can resume there. Each step has a resume marker from
    ''' "2" to "52" and a checkbox index, and the two do not map one to one.
    ''' </summary>
    Private Function EnviaSql() As Boolean
        Dim sTabelas As String = New String("")
        Dim sCodigo As String = New String("")
        Dim sNome As String = New String("")
        Dim sUltimo As String = New String("")
        Dim dtTemp As New DataTable
        Dim dtEmpre As New DataTable
        Dim sResposta As DialogResult = New DialogResult
        Try
            ' Starts the store list from Nothing so codes from an earlier run in this form are
            ' never kept.
            _sCodLoja = Nothing
            ' Both classes get the same trimmed folder before anything in this run reads from it.
            ClassDbf._sPath = CaminhoTextBox.Text.Trim
            ClassCaixa._sPath = CaminhoTextBox.Text.Trim
            drDados = ClassDbf.DadosLoja("0000000", "P")
            'Checando qual foi a Ultima Tabela que roudou
            objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "R")

            'Gravando Log
            Try
                ' A failure while building or writing this first log entry, including CDate on
                ' DTA_FATURAMENTO, is caught by the inner Try. It only shows a message, and the
                ' conversion goes on.
                Util.Registra_Ocor("Rodou CnvSql " & My.Computer.Name & " Data " & DataMaskedTextBox.Text & " Ultimo " & sUltimo & " Versao: VERSÃO 2.0" & vbCrLf,
                                     oData.DToST(CDate(drEmpresa("DTA_FATURAMENTO")), False),
                                     sCodLoja, "B", sCodLoja, sUser, GenericCommand.GenericConnection)
            Catch ex As Exception
                MessageBox.Show(Me, "Não Foi Possível Gravar Log",
                                    "Erro Grava Log",
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' With _bParametro set, any saved marker is dropped without asking and every checked
            ' table runs from the first one. The ini section is not deleted here; the first
            ' checked step overwrites the marker.
            If _bParametro Then
                If sUltimo <> String.Empty Then
                    sUltimo = String.Empty
                End If
            End If

            ' The marker comes from cnvsql.ini in the process's current directory (CurDir), not
            ' the executable's folder. A resume is offered only when the program starts from the
            ' same working directory.
            If sUltimo <> String.Empty Then
                Mensagem2("Na Ultima Execução do CNVSQL Não Foi concluida o Processo." & vbCrLf &
                                         "Deseja Continuar de Onde Parou?", sResposta)
                ' Cancel leaves without converting anything and keeps the marker. Yes keeps
                ' sUltimo so the run skips ahead to that step. No clears it so the run starts from
                ' the first table.
                If sResposta <> DialogResult.Cancel Then
                    If sResposta = DialogResult.No Then
                        sUltimo = String.Empty
                        ' Starting over also removes these two keys from the same ini file, so
                        ' they do not carry into the fresh run.
                        objINI.DelChave("Cliente", "Codigo", CurDir() & "\cnvsql.ini")
                        objINI.DelChave("Produtos", "codigo", CurDir() & "\cnvsql.ini")
                    End If
                    ' If the saved step's box is now unchecked, resume at the next checked step.
                    Dim iMarca As Integer
                    If Integer.TryParse(sUltimo, iMarca) Then
                        While iMarca <= 52 AndAlso Not MarcadorMarcado(iMarca)
                            iMarca += 1
                        End While
                        sUltimo = CStr(iMarca)
                    End If
                Else
                    ' Nothing has been converted yet. The Finally block still calls F12Botao.
                    Exit Function
                End If
            End If

            'COLOCA EMPRESA PARA RODAR
            GravaLog()
            Empresa()
            GravaLog()

            'CODIGO DO CNVSQL
            oComando.CommandText = CommandCnvsql.SelectLojas()
            ' A failed read or an empty store list stops the run before any table, and the resume
            ' marker stays as it was.
            If Not _sqlAdapter.GenericReadSql(dtTemp, oComando, "Loja", Nothing, True) OrElse dtTemp.Rows.Count = 0 Then
                Mensagem("Não Existe Nenhuma Loja Cadastrada", False)
                Exit Function
            End If
            ' Grows the store code array one element per row, in row order. With 3 rows its length
            ' goes 1, 2, 3.
            For iCont As Integer = 0 To dtTemp.Rows.Count - 1
                If _sCodLoja Is Nothing Then
                    ReDim _sCodLoja(0)
                Else
                    ' The new upper bound equals the old length, so the array grows by exactly
                    ' one. Length 2 becomes ReDim (2), length 3, and the new code goes into index
                    ' 2.
                    ReDim Preserve _sCodLoja(_sCodLoja.Length)
                End If
                _sCodLoja(_sCodLoja.Length - 1) = CStr(dtTemp.Rows(iCont)("COD_LOJA"))
            Next iCont
            GravaLog()

            ' COLOCA TABELAS PARA RODAR
            GravaLog()
            'Atributo
            If sUltimo = String.Empty OrElse sUltimo = "2" Then
                ' Every step below follows the same pattern. While sUltimo holds a marker, each
                ' step whose marker differs is skipped. The step whose marker matches writes its
                ' marker to the ini before it runs. An interruption inside the step therefore
                ' leaves that marker saved, and the next resume runs the whole step again from its
                ' start.
                If chkLstTabelas.GetItemChecked(0) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "2"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    ' Clearing the marker here lets every later checked step run. This happens
                    ' only inside the checked branch. A resumed marker whose box is unchecked is
                    ' moved on to the next checked step before this point.
                    sUltimo = String.Empty
                    Atributo1()
                    ' The name is added only after the step returns. sTabelas lists, in order, the
                    ' steps that finished in this run, for the final log, each followed by ", ".
                    ' Steps skipped during a resume are not listed.
                    sTabelas += "Atributo1, "
                End If
            End If
            GravaLog()
            'Atributo2
            If sUltimo = String.Empty OrElse sUltimo = "3" Then
                If chkLstTabelas.GetItemChecked(1) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "3"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Atributo2()
                    sTabelas += "Atributo2, "
                End If
            End If
            GravaLog()
            'GRUPO
            If sUltimo = String.Empty OrElse sUltimo = "4" Then
                If chkLstTabelas.GetItemChecked(2) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "4"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Grupo()
                    sTabelas += "Grupo, "
                End If
            End If
            GravaLog()
            'PRODUTO_FILIAL 

            If sUltimo = String.Empty OrElse sUltimo = "5" Then
                If chkLstTabelas.GetItemChecked(3) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "5"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty

                    Acomp_Produto()
                    sTabelas += "Acomp_Produto, "
                End If
            End If
            GravaLog()
            'APRESENTACAO
            If sUltimo = String.Empty OrElse sUltimo = "6" Then
                If chkLstTabelas.GetItemChecked(4) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "6"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    APresentacao()
                    sTabelas += "APresentacao, "
                End If
            End If
            GravaLog()
            'CFOP
            If sUltimo = String.Empty OrElse sUltimo = "7" Then
                If chkLstTabelas.GetItemChecked(5) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "7"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    CFOP()
                    sTabelas += "CFOP, "
                End If
            End If
            GravaLog()
            'Classificação
            If sUltimo = String.Empty OrElse sUltimo = "8" Then
                If chkLstTabelas.GetItemChecked(6) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "8"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty

                    Classificacao()
                    sTabelas += "Classificação, "
                End If
            End If
            GravaLog()
            'VENDAS
            If sUltimo = String.Empty OrElse sUltimo = "9" Then
                ' Vendas runs in the ninth position with marker "9" but reads checkbox 48. Moving
                ' it in the list needs the index changed here, not the marker.
                If chkLstTabelas.GetItemChecked(48) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "9"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty

                    EnviaArquivo()
                    sTabelas += "Vendas, "
                End If
            End If
            GravaLog()
            'CLIENTE
            If sUltimo = String.Empty OrElse sUltimo = "10" Then
                ' From Cliente on, the checkbox index is the marker minus 3 (marker "10" reads box
                ' 7). The gap comes from Vendas using box 48 out of sequence.
                If chkLstTabelas.GetItemChecked(7) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "10"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Cliente()
                    sTabelas += "Cliente, "
                End If
            End If
            GravaLog()
            'Endereço
            If sUltimo = String.Empty OrElse sUltimo = "11" Then
                If chkLstTabelas.GetItemChecked(8) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "11"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Endereco()
                    sTabelas += "Endereco, "
                End If
            End If
            GravaLog()
            If sUltimo = String.Empty OrElse sUltimo = "12" Then
                If chkLstTabelas.GetItemChecked(9) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "12"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Icms_Entrada()
                    sTabelas += "ICMS_ENTRADA, "
                End If
            End If
            GravaLog()
            'ICMS_SAIDA
            If sUltimo = String.Empty OrElse sUltimo = "13" Then
                If chkLstTabelas.GetItemChecked(10) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "13"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Icms_Saida()
                    sTabelas += "ICMS_SAIDA, "
                End If
            End If
            GravaLog()
            'LINHA
            If sUltimo = String.Empty OrElse sUltimo = "14" Then
                If chkLstTabelas.GetItemChecked(11) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "14"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Linha()
                    sTabelas += "Linha, "
                End If
            End If
            GravaLog()
            'MVA
            If sUltimo = String.Empty OrElse sUltimo = "15" Then
                If chkLstTabelas.GetItemChecked(12) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "15"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    MVA()
                    sTabelas += "MVA, "
                End If
            End If
            GravaLog()
            'TIPO_FORNECEDOR
            If sUltimo = String.Empty OrElse sUltimo = "16" Then
                If chkLstTabelas.GetItemChecked(13) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "16"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Tipo_Fornecedor()
                    sTabelas += "Tipo_Fornecedor, "
                End If
            End If
            GravaLog()
            'FINANCEIRO
            If sUltimo = String.Empty OrElse sUltimo = "17" Then
                If chkLstTabelas.GetItemChecked(14) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "17"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Financeiro()
                    sTabelas += "Financeiro, "
                End If
            End If
            GravaLog()
            'FABRICANTE
            If sUltimo = String.Empty OrElse sUltimo = "18" Then
                If chkLstTabelas.GetItemChecked(15) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "18"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Fabricante()
                    sTabelas += "Fabricante, "
                End If
            End If

            GravaLog()
            'TIPO_PRODUTO
            'UNIDADE_PRODUTO
            If sUltimo = String.Empty OrElse sUltimo = "19" Then
                ' Tipo_Produto and Unidade_Produto share one checkbox and one marker. A resume at
                ' "19" runs both again, even if the first had already finished.
                If chkLstTabelas.GetItemChecked(16) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "19"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Tipo_Produto()
                    Unidade_Produto()
                    sTabelas += "Tipo Produto, Unidade Produto, "
                End If
            End If
            GravaLog()
            'PRODUTO
            '-- PRODUTO_BASICO
            '-- PRODUTO_ESTOQUE
            If sUltimo = String.Empty OrElse sUltimo = "20" Then
                ' Boxes 17 and 18 share marker "20" and a single Produto() call. Produto() is
                ' called the same way whichever of them is checked; only the names added to
                ' sTabelas differ. After this step the index returns to the marker minus 2 (marker
                ' "21" reads box 19).
                If chkLstTabelas.GetItemChecked(17) OrElse chkLstTabelas.GetItemChecked(18) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "20"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Produto()
                    ' Checks each box again so the log names only the parts the operator selected.
                    If chkLstTabelas.GetItemChecked(17) Then
                        sTabelas += "Produto Basico, "
                    End If
                    If chkLstTabelas.GetItemChecked(18) Then
                        sTabelas += "Produto Estoque, "
                    End If
                End If
            End If
            GravaLog()
            'KIT
            If sUltimo = String.Empty OrElse sUltimo = "21" Then
                If chkLstTabelas.GetItemChecked(19) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "21"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Kit()
                    sTabelas += "Kit, "
                End If
            End If
            GravaLog()
            'ALTERNATIVO
            If sUltimo = String.Empty OrElse sUltimo = "22" Then
                If chkLstTabelas.GetItemChecked(20) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "22"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Alternativo()
                    sTabelas += "Alternativo, "
                End If
            End If
            GravaLog()
            'DETALHE
            If sUltimo = String.Empty OrElse sUltimo = "23" Then
                If chkLstTabelas.GetItemChecked(21) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "23"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Detalhe()
                    sTabelas += "Detalhe, "
                End If
            End If
            GravaLog()
            'PROMOCAO
            If sUltimo = String.Empty OrElse sUltimo = "24" Then
                If chkLstTabelas.GetItemChecked(22) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "24"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Promocao()
                    sTabelas += "Promocao, "
                End If
            End If
            GravaLog()
            'ARQUIVO_MAGNETICO
            If sUltimo = String.Empty OrElse sUltimo = "25" Then
                If chkLstTabelas.GetItemChecked(23) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "25"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    ArquivoMagnetico()
                    sTabelas += "Arquivo Magnetico, "
                End If
            End If
            GravaLog()
            'BANCO
            If sUltimo = String.Empty OrElse sUltimo = "26" Then
                If chkLstTabelas.GetItemChecked(24) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "26"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Bancos()
                    sTabelas += "Banco, "
                End If
            End If
            GravaLog()
            'CONSULTA_CHEQUE
            If sUltimo = String.Empty OrElse sUltimo = "27" Then
                If chkLstTabelas.GetItemChecked(25) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "27"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    ConsCheque()
                    sTabelas += "Consulta Cheque, "
                End If
            End If
            GravaLog()
            'Curvas
            If sUltimo = String.Empty OrElse sUltimo = "28" Then
                If chkLstTabelas.GetItemChecked(26) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "28"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Curvas()
                    sTabelas += "Curvas, "
                End If
            End If
            GravaLog()
            'GAVETA
            If sUltimo = String.Empty OrElse sUltimo = "29" Then
                If chkLstTabelas.GetItemChecked(27) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "29"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Gavetas()
                    sTabelas += "Gavetas, "
                End If
            End If
            GravaLog()
            'GERENCIADOR_TEF
            If sUltimo = String.Empty OrElse sUltimo = "30" Then
                If chkLstTabelas.GetItemChecked(28) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "30"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    GerenciadorTef()
                    sTabelas += "Gerenciador Tef, "
                End If
            End If
            GravaLog()
            'GRUPO_COMISSAO
            If sUltimo = String.Empty OrElse sUltimo = "31" Then
                If chkLstTabelas.GetItemChecked(29) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "31"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    GrupoComissao()
                    sTabelas += "Grupo Comissão, "
                End If
            End If
            GravaLog()
            'IMP_CHEQUE
            If sUltimo = String.Empty OrElse sUltimo = "32" Then
                If chkLstTabelas.GetItemChecked(30) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "32"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty

                    ImpCheques()
                    sTabelas += "Impressora Cheque, "
                End If
            End If
            GravaLog()
            'IMP_FISCAL
            If sUltimo = String.Empty OrElse sUltimo = "33" Then
                If chkLstTabelas.GetItemChecked(31) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "33"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    ImpFiscais()
                    sTabelas += "Impressoras Fiscais, "
                End If
            End If
            GravaLog()
            'MILHA_PREMIO
            If sUltimo = String.Empty OrElse sUltimo = "34" Then
                If chkLstTabelas.GetItemChecked(32) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "34"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    MilhaPremio()
                    sTabelas += "Milha Premio, "
                End If
            End If
            GravaLog()
            'MOTIVO_ESTORNO
            If sUltimo = String.Empty OrElse sUltimo = "35" Then
                If chkLstTabelas.GetItemChecked(33) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "35"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    MotivoEstorno()
                    sTabelas += "Motivo Estorno, "
                End If
            End If
            GravaLog()
            'PARAMETRO
            If sUltimo = String.Empty OrElse sUltimo = "36" Then
                If chkLstTabelas.GetItemChecked(34) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "36"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Parametros()
                    sTabelas += "Parametros, "
                End If
            End If
            GravaLog()
            'PARCELA_CREDIARIO
            If sUltimo = String.Empty OrElse sUltimo = "37" Then
                If chkLstTabelas.GetItemChecked(35) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "37"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Crediario()
                    sTabelas += "Parcela Crediario, "
                End If
            End If
            GravaLog()
            'PBM
            If sUltimo = String.Empty OrElse sUltimo = "38" Then
                If chkLstTabelas.GetItemChecked(36) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "38"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    PBM()
                    sTabelas += "PBM, "
                End If
            End If
            GravaLog()
            'PSICOTROPICO
            If sUltimo = String.Empty OrElse sUltimo = "39" Then
                If chkLstTabelas.GetItemChecked(37) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "39"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Psicotropico()
                    sTabelas += "Psicotropico, "
                End If
            End If
            GravaLog()
            'PLANO_CONTAS
            If sUltimo = String.Empty OrElse sUltimo = "40" Then
                If chkLstTabelas.GetItemChecked(38) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "40"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    PlanoContas()
                    sTabelas += "Plano Contas, "
                End If
            End If
            GravaLog()
            'TIPO_LIVRO
            If sUltimo = String.Empty OrElse sUltimo = "41" Then
                If chkLstTabelas.GetItemChecked(39) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "41"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    TipoLivro()
                    sTabelas += "Tipo Livro, "
                End If
            End If
            GravaLog()
            'TIPO_RECEITUARIO
            If sUltimo = String.Empty OrElse sUltimo = "42" Then
                If chkLstTabelas.GetItemChecked(40) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "42"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    TipoReceituario()
                    sTabelas += "Tipo Receituario, "
                End If
            End If
            GravaLog()
            'USUARIOS
            If sUltimo = String.Empty OrElse sUltimo = "43" Then
                If chkLstTabelas.GetItemChecked(41) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "43"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Usuarios()
                    sTabelas += "Usuarios, "
                End If
            End If
            GravaLog()
            'VIA_INJETAVEL
            If sUltimo = String.Empty OrElse sUltimo = "44" Then
                If chkLstTabelas.GetItemChecked(42) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "44"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    ViaInjetavel()
                    sTabelas += "Via Injetável, "
                End If
            End If
            GravaLog()
            'MILHAS
            If sUltimo = String.Empty OrElse sUltimo = "45" Then
                If chkLstTabelas.GetItemChecked(43) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "45"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    Milhas()
                    sTabelas += "Milhas, "
                End If
            End If
            GravaLog()
            'LOTE_VENCIMENTO
            If sUltimo = String.Empty OrElse sUltimo = "46" Then
                If chkLstTabelas.GetItemChecked(44) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "46"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    'vai rodar
                    Lote_Vencimento()
                    sTabelas += "Lote\Vencimento, "
                End If
            End If
            GravaLog()

            'CONTROLADO
            If sUltimo = String.Empty OrElse sUltimo = "47" Then
                If chkLstTabelas.GetItemChecked(45) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "47"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    'vai rodar
                    Controlado()
                    sTabelas += "Controlado, "
                End If
            End If
            GravaLog()

            'CEP
            If sUltimo = String.Empty OrElse sUltimo = "48" Then
                If chkLstTabelas.GetItemChecked(46) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "48"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    'vai rodar
                    CEP()
                    sTabelas += "CEP, "
                End If
            End If
            GravaLog()

            'COMISSAO
            If sUltimo = String.Empty OrElse sUltimo = "49" Then
                If chkLstTabelas.GetItemChecked(47) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "49"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    'vai rodar
                    DadosComissao()
                    sTabelas += "Dados Comissão, "
                End If
            End If
            GravaLog()
            'ORCAMENTOS
            If sUltimo = String.Empty OrElse sUltimo = "50" Then
                ' Box 48 was used by Vendas, so Orçamentos reads box 49 with marker "50" (marker
                ' minus 1 from here on). The date range is read from the two masked boxes when
                ' this step starts. It is not checked earlier in the run.
                If chkLstTabelas.GetItemChecked(49) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "50"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    'vai rodar
                    OrcamentoLocal(oData.CToS(OrcamentoDeMaskedTextBox.Text), oData.CToS(OrcamentoAteMaskedTextBox.Text))
                    sTabelas += "Orçamentos, "
                End If
            End If
            GravaLog()
            If sUltimo = String.Empty OrElse sUltimo = "51" Then
                ' Compras uses marker "51" and box 50.
                If chkLstTabelas.GetItemChecked(50) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "51"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    'vai rodar
                    SobeCompra()
                    sTabelas += "COMPRAS, "
                End If
            End If
            GravaLog()
            'PEDIDOS
            If sUltimo = String.Empty OrElse sUltimo = "52" Then
                ' Last step, marker "52" and box 51. GetItemChecked throws
                ' ArgumentOutOfRangeException for a missing index, so the list must hold at least
                ' 52 items for a run to reach this point.
                If chkLstTabelas.GetItemChecked(51) Then
                    'Checando qual foi a Ultima Tabela que roudou
                    sUltimo = "52"
                    'gravando
                    objINI.VarInis("Conversor", "Ultimo", sUltimo, CurDir() & "\cnvsql.ini", "W")
                    sUltimo = String.Empty
                    'vai rodar
                    Pedidos()
                    sTabelas += "Pedidos, "
                End If
            End If

            ' Reached only when no step threw. Removing the whole section clears the marker, so
            ' the next run does not offer a resume. A saved marker that matches no step also ends
            ' up here after everything was skipped, and is cleared the same way.
            objINI.DelSecao("Conversor", CurDir() & "\cnvsql.ini")
            EnviaSql = True


            F12Botao()
            ' F12Botao is called here and again in Finally, so it runs twice on a successful run.
            Mensagem("Final --> " & oData.DToCT(Now) & vbCrLf, False)

            Mensagem("Gravando Log" & vbCrLf, False)
            'gravando Log
            GravaLog()
            Mensagem("Log Gravado", False)
            MostrarNatela(String.Empty, 0, 0)
            'Gravando Log
            Try
                ' The closing entry holds the machine name, the names collected in sTabelas and
                ' the text returned by PegaMsg. Unlike the opening entry it passes Nothing as the
                ' last argument.
                Util.Registra_Ocor("Rodou CnvSql " & My.Computer.Name & vbCrLf &
                                   sTabelas & vbCrLf & PegaMsg(),
                                   oData.DToST(CDate(drEmpresa("DTA_FATURAMENTO")), False),
                                   sCodLoja, "B", sCodLoja, sUser, Nothing)
            Catch ex As Exception
                ' A failure writing the closing entry is only reported and logged. The conversion
                ' has already finished and the marker is already deleted.
                MensagemErro(ex.Message, "Erro Grava Log")
                GravaLog()
            End Try

        Catch exThread As Threading.ThreadAbortException

        Catch ex As Exception
            ' Any exception from a step lands here with the marker still in the ini. The next run
            ' offers to resume at that step. The closing entry with sTabelas is not written on
            ' this path.
            EnviaSql = False
            MensagemErro(ex.Message, "Erro EnviaSql")
            Mensagem("Final --> " & oData.DToCT(Now) & vbCrLf, False)
            GravaLog()
        Finally
            ' Runs on every exit path: success, Cancel, no stores, an exception, or a thread
            ' abort. The ThreadAbortException catch above is empty, so an abort shows no message
            ' and keeps the marker. The runtime raises the abort again after that catch unless
            ' Thread.ResetAbort is called.
            F12Botao()
        End Try

    End Function

    Private Function MarcadorMarcado(ByVal iMarca As Integer) As Boolean
        Select Case iMarca
            Case 2 To 8
                Return chkLstTabelas.GetItemChecked(iMarca - 2)
            Case 9
                Return chkLstTabelas.GetItemChecked(48)
            Case 10 To 19
                Return chkLstTabelas.GetItemChecked(iMarca - 3)
            Case 20
                Return chkLstTabelas.GetItemChecked(17) OrElse chkLstTabelas.GetItemChecked(18)
            Case 21 To 49
                Return chkLstTabelas.GetItemChecked(iMarca - 2)
            Case 50 To 52
                Return chkLstTabelas.GetItemChecked(iMarca - 1)
        End Select
        Return True
    End Function

#End Region

End Class
