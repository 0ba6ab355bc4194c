' Inserts a note's products as items of an existing order, and loads the text-file export settings
' for notes. InsertProdPed walks the product list once. For each item it picks a unit price by the
' shared _sValor mode, binds the one reused insert command and runs it through ExecuteSQL,
' stopping at the first failure. It rebuilds a parameter script for every item so the error
' handlers can log the values that failed. LerIni fills its ByRef arguments from Configuracao and
' NOTAS.INI.
Imports System.Data.SqlTypes
Imports System.IO
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports Conexao

Imports System.Data.SqlClient
Imports System.ServiceModel
Imports Almevik
Imports Auxiliares
Imports PAF
Imports PDVVUF

Partial Public Class Nota
#Region "Variaveis"

#End Region

    ''' <summary>
    ''' Returns True only when every item was inserted, and an empty list returns False. Both
    ''' handlers log and rethrow, so False comes back only when ExecuteSQL fails without setting
    ''' _exResult. Items inserted before a failure stay inserted.
    ''' </summary>
    Private Shared Function InsertProdPed(ByVal strProduto As List(Of NotaProduto), ByVal drPedido As DataRow, ByVal oConexao As Object,
                                          ByVal strNota As Db_Nota, ByVal strCliente As NotaCliente) As Boolean
        Dim NotaProduto As NotaProduto = New NotaProduto
        Dim oComandoInsert As New GenericCommand
        Dim sDeclare As String = ""

        Try
            InsertProdPed = False

            ' Atribui a conexão
            oComandoInsert.Connection = oConexao

            ' Atribui o comando
            oComandoInsert.CommandText = StringConexao.InsertPedidoProduto()

            ' Percorre todas as linhas, validando e inserindo um item
            For I As Integer = 0 To strProduto.Count - 1
                ' _sValor selects the price source, compared case-insensitively: "V" gives
                ' dVlrVda, "C" gives dVlrCpa and "U" gives dVlPmc. Any other value keeps the
                ' item's existing dVlrUnit.
                NotaProduto = strProduto(I)

                Select Case _sValor.ToUpper
                    Case "V"
                        NotaProduto.dVlrUnit = strProduto(I).dVlrVda
                    Case "C"
                        NotaProduto.dVlrUnit = strProduto(I).dVlrCpa
                    Case "U"
                        NotaProduto.dVlrUnit = strProduto(I).dVlPmc
                    Case Else
                End Select

                ' Stores the adjusted item back into the caller's list, so the parameters below,
                ' which read strProduto(I), see the chosen price.
                strProduto(I) = NotaProduto

                ' The command is reused for every item, so it is cleared on each pass. @NROLINDT
                ' is the zero-based index I. Ordered and attended quantities are both dQtde, with
                ' 0 pending and status "F".
                With oComandoInsert.Parameters
                    ' Limpa os parametros do comando
                    .Clear()

                    ' Atribui os produtos
                    .AddWithValue("@CODPRODUTO", Trim(strProduto(I).sCodProduto))
                    .AddWithValue("@DSCPRODUTO", Trim(strProduto(I).sDscProduto))

                    ' Atribui numero do item
                    .AddWithValue("@NROLINDT", I)

                    ' Atribui ID do pedido
                    .AddWithValue("@IDEPEDIDO", drPedido("IDE_PEDIDO"))

                    ' Atribui quantidade atendida
                    .AddWithValue("@QTAATENDIDA", strProduto.Item(I).dQtde)

                    ' Atribui Valor da Embalagem
                    .AddWithValue("@QTAEMBALAGEM", strProduto.Item(I).dEmbalagem)

                    ' Atribui quantidade pedida
                    .AddWithValue("@QTAPEDIDA", strProduto.Item(I).dQtde)

                    ' Atribui quantidade pendente
                    .AddWithValue("@QTAPENDENTE", 0)

                    ' Atribui STATUS
                    .AddWithValue("@STATUSPEDIDOPRODUTO", "F")

                    ' Atribui Desconto 1, 2 e 3
                    .AddWithValue("@VLRDESC1", strProduto.Item(I).dDesc1)
                    .AddWithValue("@VLRDES2", strProduto.Item(I).dDesc2)
                    .AddWithValue("@VLRDES3", strProduto.Item(I).dDesc3)

                    ' Atribui Valor Unitário
                    .AddWithValue("@VLRVENDA", strProduto.Item(I).dVlrUnit)

                    ' Atribui numero do pedido
                    .AddWithValue("@NROPEDIDO", drPedido("NRO_PEDIDO"))

                    ' Atribui Código da Loja
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)

                    ' Atribui o cfop
                    .AddWithValue("@NROCFOP", strProduto(I).sCfop)

                    ' Constroi Declare
                    sDeclare = ""
                    ' Writes each bound parameter as a varchar(100) declare with its quoted value,
                    ' so a failed item can be replayed from the log. Only the last attempted item
                    ' is kept.
                    For IX As Integer = 0 To oComandoInsert.Parameters.Count - 1
                        sDeclare += "declare " & oComandoInsert.Parameters.ItemName(IX) & " varchar(100) = '" & oComandoInsert.Parameters.ItemValue(IX).ToString & "'" & vbNewLine
                    Next

                End With

                ' ExecuteSQL returns success and leaves any error in the shared _exResult, which
                ' is rethrown here. A False result with no error ends the loop.
                InsertProdPed = ExecuteSQL(oComandoInsert, _enumTipoConexao)
                If _exResult IsNot Nothing Then Throw _exResult
                If Not InsertProdPed Then Exit For

            Next

        Catch exSql As SqlException
            clsInvoicy.CriaLog(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " [InsertProdPed] (exSql): " &
                     System.Environment.NewLine & exSql.ToString & System.Environment.NewLine &
                     If(sDeclare.Trim <> String.Empty, "-- variaveis" & System.Environment.NewLine & sDeclare & System.Environment.NewLine, "") &
                     If(oComandoInsert Is Nothing OrElse (oComandoInsert.CommandText Is Nothing OrElse oComandoInsert.CommandText.Trim = String.Empty), "",
                        "Comando: " & System.Environment.NewLine &
                        oComandoInsert.CommandText & System.Environment.NewLine),
                    "ERR")
            ' SQL Server error 2627 is a unique or primary key violation, reported as products
            ' already existing. The general handler below does not catch what is thrown here.
            If exSql.Number = 2627 Then
                Throw New Exception("InsertProdPed" & vbNewLine & "Número de Produtos Já Existentes !")
            Else
                Throw New Exception("InsertProdPed" & vbNewLine & "Não Foi Possivel Inserir Produto no Pedido !")
            End If
        Catch exCatch As Exception
            clsInvoicy.CriaLog(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " [InsertProdPed] (ex): " &
                         System.Environment.NewLine & exCatch.ToString & System.Environment.NewLine &
                         If(sDeclare.Trim <> String.Empty, "-- variaveis" & System.Environment.NewLine & sDeclare & System.Environment.NewLine, "") &
                         If(oComandoInsert Is Nothing OrElse (oComandoInsert.CommandText Is Nothing OrElse oComandoInsert.CommandText.Trim = String.Empty), "",
                            "Comando: " & System.Environment.NewLine &
                            oComandoInsert.CommandText & System.Environment.NewLine),
                        "ERR")
            InsertProdPed = False
            Throw New Exception("Erro InsertProdPed" & vbNewLine & exCatch.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the executable name, layout, CFOP selection and export directory from Configuracao for
    ''' the current store. The technical description comes from NOTAS.INI in the current working
    ''' directory.
    ''' </summary>
    Private Shared Sub LerIni(ByRef sDiretorio As String, ByRef sExe As String, ByRef sLayOut As String, ByRef cDescricao As String, ByRef cCfop As String, ByVal sUsuario As String,
                              ByVal tpConexao As Auxiliares.Auxiliar.TipoConexao, Optional ByRef sDespesas As String = "")
        Try
            'Le o nome do executavel
            Configuracao(Nothing, "ARQUIVO TEXTO", "PRINCIPAL", sExe, ProPublicas.ConfiguracaoEnum.sConfig, String.Empty, ProPublicas.sCodLoja, tpConexao, "RW")

            'Identifica qual o layout a ser carregado 
            Configuracao(Nothing, "ARQUIVO TEXTO", "LAYOUT", sLayOut, ProPublicas.ConfiguracaoEnum.sConfig, String.Empty, ProPublicas.sCodLoja, tpConexao, "RW")

            '- DESCRICAO TECNICA
            objINI.VarIni("GERAIS", "DESCRICAO TECNICA", cDescricao, CurDir$() & "\NOTAS.INI", "RW")

            '- SELECIONA CFOP
            Configuracao(Nothing, "NOTA FISCAL", "SELECIONA CFOP", cCfop, ProPublicas.ConfiguracaoEnum.sConfig, String.Empty, ProPublicas.sCodLoja, tpConexao, "RW")
            objAUX.Debug("LEU SELECIONA CFOP " & cCfop & vbNewLine & " WINDOWS = " & sWinDir & vbNewLine, "P", False)

            'Identifica o path onde serão gravados os arquivos de importacao 
            Configuracao(Nothing, "ARQUIVO TEXTO", "DIRETORIO", sDiretorio, ProPublicas.ConfiguracaoEnum.sConfig, String.Empty, ProPublicas.sCodLoja, tpConexao, "RW")

            ' With no export directory configured, c:\tempntf\ is used and saved with mode "W" so
            ' later reads find it.
            If sDiretorio = String.Empty Then
                sDiretorio = "c:\tempntf\"
                ' Grava o path 
                Configuracao(Nothing, "ARQUIVO TEXTO", "DIRETORIO", sDiretorio, ProPublicas.ConfiguracaoEnum.sConfig, String.Empty, ProPublicas.sCodLoja, tpConexao, "W")
            End If

            ' The CONVENIO DESPESAS setting is read only when the caller passes "S", and "N" is
            ' set first as the value handed to Configuracao.
            If sDespesas.ToUpper = "S" Then
                sDespesas = "N"
                Configuracao(Nothing, "CONVENIO", "DESPESAS", sDespesas, ProPublicas.ConfiguracaoEnum.sConfig, String.Empty, ProPublicas.sCodLoja, tpConexao, "RW")
            End If
        Catch exCatch As Exception
            Throw New Exception("Erro Lerini" & vbNewLine & exCatch.Message)
        End Try
    End Sub

End Class
