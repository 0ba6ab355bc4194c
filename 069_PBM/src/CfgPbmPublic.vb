''' <summary>
''' Looks up and deletes configuration entries through shared state that every caller sees.
''' RetornaInf searches a caller-supplied DataTable by section, key, type and terminal.
''' DeletarInfFPVendedores builds its delete text with ClassComando and runs it through _oAdo on
''' whatever _oConexao currently holds. Iniciar clears the shared objects between uses.
''' </summary>
Public Class CfgPbmPublic

    Public Shared _oAdo As New Conexao.ADOSeven.GenericSql
    Public Shared _oComando As Conexao.GenericCommand
    Public Shared _oConexao As New Object
    Public Shared _oData As New Auxiliares.Data
    Public Shared _strServer As Conexao.Util.Server
    Public Shared _dtDados As DataTable = Nothing

    Public Shared _sTerminal As String = ""

    ''' <summary>
    ''' Leaves _oData and _sTerminal untouched, so they keep their earlier values.
    ''' </summary>
    Public Shared Sub Iniciar()
        _oAdo = New Conexao.ADOSeven.GenericSql
        _oComando = Nothing
        _oConexao = New Object
        _strServer = Nothing
        _dtDados = Nothing
    End Sub

    Public Shared Function RetornaInf(ByVal dtDados As DataTable, ByVal sSecao As String, ByVal sChave As String, ByRef sValor As String, ByVal sTipo As String, ByVal sTerminal As String) As Boolean
        Dim bRet As Boolean = False

        Try
            sValor = ""
            ' As ProPublicas.Configuracao stores them: per terminal only for SeteShop.
            If sTipo <> CStr(CInt(Almevik.ProPublicas.ConfiguracaoEnum.SeteShop)) Then sTerminal = ""

            ' Doubling single quotes keeps each value inside its quoted literal in the filter, so
            ' a key of O'Brien becomes 'O''Brien'.
            Dim dtRow() As DataRow = dtDados.Select("dsc_secao = '" & Replace(sSecao, "'", "''") & "' and dsc_chave = '" & Replace(sChave, "'", "''") & "' and flg_tipo = '" & Replace(sTipo, "'", "''") & "' and cod_terminal = '" & Replace(sTerminal, "'", "''") & "'")
            If dtRow IsNot Nothing AndAlso dtRow.Length > 0 Then
                bRet = True
                ' If several rows match, only the first one's value is returned.
                sValor = dtRow(0)("DSC_VALOR").ToString
            End If

        Catch ex As Exception
            Throw New Exception("RetornaInf - " & vbNewLine & ex.Message)
        End Try

        Return bRet
    End Function

    Public Shared Function DeletarInfFPVendedores(ByVal iIdeSeqFis As Integer, ByVal sSecao As String, ByVal sChave As String) As Boolean
        Dim bRet As Boolean = False

        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = _oConexao
            ' The store code comes from shared ProPublicas state, and the last two arguments are
            ' fixed as an empty string and "1".
            _oComando.CommandText = ClassComando.DeletaFPDadosVendedores(Almevik.ProPublicas.sCodLoja, iIdeSeqFis, sSecao, sChave, "", (1).ToString())
            bRet = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)

        Catch ex As Exception
            Throw New Exception("DeletarInfFPVendedores - " & vbNewLine & ex.Message)
        End Try

        Return bRet
    End Function

End Class
