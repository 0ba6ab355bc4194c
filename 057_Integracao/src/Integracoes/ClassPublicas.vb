' Shared helpers for the integration routines: store-scoped database lookups, XML generation from
' objects, two-decimal truncation and cleanup of a daily-control INI file. Most lookups follow one
' pattern: build parallel lists of parameter names and values, usually starting with @codloja from
' ProPublicas.sCodLoja, and pass them with a command from ClassComandosSQL to
' ClassConexao.GetDadosBD. Each lookup then either returns a first-row value or hands back the
' DataTable through a ByRef argument, with a Boolean saying whether any row came back. On failure
' every lookup resets its results and rethrows the original exception, so callers must catch.
' Gerar serializes with XmlSerializer and then runs the text through LimpaXML to flatten it.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Almevik
Imports System.Text
Imports Integracao.API.ClassRetornoEnvioVendaSistema

Namespace Integracoes
    Public Class ClassPublicas

#Region "Variaveis"

        ''' <summary>
        ''' Section-name prefix. GetIntegracoes queries with this same text followed by % as a
        ''' literal, not through this constant, so a change here has to be repeated there.
        ''' </summary>
        Public Const cstSecao As String = "INTEGRACOESOUTRAS_"
        ''' <summary>
        ''' Starts with the same text as cstSecao, so product sections also fall under the pattern
        ''' GetIntegracoes passes.
        ''' </summary>
        Public Const cstSecaoProduto As String = "INTEGRACOESOUTRAS_PRODUTOS_"

#End Region

#Region "Funções e Métodos"



        ''' <summary>
        ''' Função que Gera um XML com a classe enviada.
        ''' </summary>
        ''' <param name="objeto">Onjeto para geração do XML.</param>
        ''' <typeparam name="T">Classe enviada na Propriedade Objeto</typeparam>
        ''' <returns>Retorna um XML da Classe passada na Propriedade "objeto"</returns>
        Public Shared Function Gerar(Of T)(ByVal objeto As T) As String
            Dim result As XElement = Nothing
            Try
                Dim serializador As XmlSerializer = New XmlSerializer(GetType(T))
                ' The reader wraps the same stream that the serializer writes into, so it reads
                ' back exactly the bytes just produced.
                Using ms = New MemoryStream
                    Using reader As TextReader = New StreamReader(ms, Encoding.UTF8)
                        serializador.Serialize(ms, objeto)
                        ' Rewinds the stream after writing; without this, XElement.Load would
                        ' start at the end and find no XML to read.
                        ms.Position = 0
                        result = XElement.Load(reader)
                        ' Drops the xmlns:xsi and xmlns:xsd declarations that XmlSerializer adds
                        ' to the root by default, matching on the local name "xsi" or "xsd".
                        result.Attributes().Where(Function(x)
                                                      Return (x.Name.LocalName.Equals("xsi") OrElse x.Name.LocalName.Equals("xsd"))
                                                  End Function).Remove()
                    End Using
                End Using
            Catch ex As Exception
                ' Wraps any failure in a plain Exception whose message carries the full original
                ' text and stack. Callers cannot catch by the original exception type.
                Throw New Exception("Gerar-XML: " & ControlChars.Cr & ex.ToString)
            End Try

            ' XElement.ToString returns indented text with line breaks, so the result always goes
            ' through LimpaXML before being returned.
            If Not result Is Nothing Then
                Return LimpaXML(result.ToString)
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Retorna o ID do cliente de acordo com o CNPJ ou CPF Passado
        ''' </summary>
        ''' <param name="sCNPJCPF">CNPF ou CPF para conulta do ID</param>
        ''' <param name="tpConexao">Tipo da Conexão (Local/Remoto)</param>
        ''' <returns>ID do Cliente conforme CNPj ou CPF Passado</returns>
        Public Shared Function GetCodClienteByCNPJCPF(ByVal sCNPJCPF As String,
                                                      ByVal tpConexao As TipoConexao) As String
            Dim sResultado As String = Nothing
            Dim sSql As String
            Dim dtDados As DataTable

            Try
                ' The CNPJ/CPF is merged into the SQL text by Parametro instead of going through
                ' parameter lists, which is why both lists passed below are Nothing.
                sSql = ClassComandosSQL.SelectGetCodClienteByCNPJCPF().Parametro("cnpjcpf", sCNPJCPF, False)
                dtDados = ClassConexao.GetDadosBD(sSql, Nothing, Nothing, tpConexao)

                If Not dtDados Is Nothing Then
                    If dtDados.Rows.Count > 0 Then
                        ' Only the first row is read. When the table is Nothing or empty, the
                        ' function returns Nothing.
                        sResultado = dtDados.Rows(0).Item("cod_cliente").ToString
                    End If
                End If

            Catch ex As Exception
                sResultado = Nothing
                Throw
            End Try

            Return sResultado
        End Function

        ''' <summary>
        ''' Retorna a data atual do banco do Sistema
        ''' </summary>
        Public Shared Function GetDataFaturamento(ByVal tpConexao As TipoConexao) As Date
            ' Starts at the machine's current date and time, so a missing or empty result returns
            ' Date.Now and the caller cannot tell it from a database value.
            Dim dResultado As Date = Date.Now
            Dim dtDados As DataTable
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            Try
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)

                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectGetDataFaturamento, lstParam, lstValores, tpConexao)

                If Not dtDados Is Nothing Then
                    If dtDados.Rows.Count > 0 Then
                        ' CDate raises an InvalidCastException if dta_faturamento is DBNull in the
                        ' first row.
                        dResultado = CDate(dtDados.Rows(0).Item("dta_faturamento"))
                    End If
                End If

            Catch ex As Exception
                dResultado = Date.Now
                Throw
            End Try

            Return dResultado
        End Function

        ''' <summary>
        ''' Retorna o estoque de produtos maior que Zero
        ''' </summary>
        ''' <param name="dtDados">Tabela com os produtos (Retorno)</param>
        ''' <param name="tpConexao">Tipo da conexão Local/Remota</param>
        ''' <returns></returns>
        Public Shared Function GetEstoquePositivo(ByRef dtDados As DataTable, ByVal tpConexao As TipoConexao) As Boolean
            Dim result As Boolean = False
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            ' Clears the caller's table first, so a table from an earlier call never survives a
            ' failed or empty lookup.
            dtDados = Nothing

            Try
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)

                ' The stock filter is passed to SelectEstoque as condition text, so only rows with
                ' quantity above zero are returned.
                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectEstoque("est.qta_estoque > 0"), lstParam, lstValores, tpConexao)

                If Not dtDados Is Nothing Then
                    ' The table is handed back even when it has no rows; only the Boolean tells
                    ' the caller whether anything was found.
                    result = (dtDados.Rows.Count > 0)
                End If

            Catch ex As Exception
                result = False
                dtDados = Nothing
                Throw
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Loads the configuration rows from SelectTBConfiguracao for the current store and section
        ''' pattern. It returns True when at least one row exists, and the table goes back through
        ''' dtAtivos.
        ''' </summary>
        Public Shared Function GetIntegracoes(ByRef dtAtivos As DataTable, ByVal tpConexao As TipoConexao) As Boolean
            Dim result As Boolean = False
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            dtAtivos = Nothing

            Try
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)
                lstParam.Add("@dscsecao")
                ' The same text as cstSecao followed by %, written out literally.
                lstValores.Add("INTEGRACOESOUTRAS_%")

                dtAtivos = ClassConexao.GetDadosBD(ClassComandosSQL.SelectTBConfiguracao, _
                                                   lstParam, _
                                                   lstValores, _
                                                   tpConexao)

                result = (Not dtAtivos Is Nothing AndAlso dtAtivos.Rows.Count > 0)

            Catch ex As Exception
                result = False
                dtAtivos = Nothing
                Throw
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Retorna a Data da ultima Venda a partir da Data do Movimento passada.
        ''' </summary>
        ''' <param name="sData">Data para Referência</param>
        ''' <param name="tpConexao">Tipo da Conexão (Local/Remoto)</param>
        ''' <returns>Data da Última venda</returns>
        Public Shared Function GetDataUltimaCompra(ByVal sData As String,
                                                   ByVal tpConexao As TipoConexao) As String
            ' Empty string is the "not found" value when the query returns no row.
            Dim sResultado As String = ""
            Dim dtDados As DataTable = Nothing
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            Try
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)
                lstParam.Add("@dtahramovimentacao")
                lstValores.Add(sData)

                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectGetDataUltimaCompra, _
                                                  lstParam, _
                                                  lstValores, _
                                                  tpConexao)

                If Not dtDados Is Nothing Then
                    If dtDados.Rows.Count > 0 Then
                        ' Turns the first row's dta_movimento_anterior into the string form from
                        ' Publicas.objDATA.DToS. The two sibling functions below read the same
                        ' column and differ only in the command and parameters they send.
                        sResultado = Publicas.objDATA.DToS(CDate(dtDados.Rows(0).Item("dta_movimento_anterior")))
                    End If
                End If

            Catch ex As Exception
                sResultado = ""
                Throw
            End Try

            Return sResultado
        End Function

        ''' <summary>
        ''' Retorna a Data da ultima Venda a partir da Data do Movimento passada.
        ''' </summary>
        ''' <param name="sData">Data para Referência</param>
        ''' <param name="tpConexao">Tipo da Conexão (Local/Remoto)</param>
        ''' <returns>Data da Última venda</returns>
        Public Shared Function GetDataUltimoMovimento(ByVal sData As String,
                                                      ByVal tpConexao As TipoConexao) As String

            ' Same flow as GetDataUltimaCompra, with the same two parameters, but it runs
            ' SelectGetDataUltimoMovimento instead.
            Dim sResultado As String = ""
            Dim dtDados As DataTable = Nothing
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            Try
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)
                lstParam.Add("@dtahramovimentacao")
                lstValores.Add(sData)

                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectGetDataUltimoMovimento, _
                                                  lstParam, _
                                                  lstValores, _
                                                  tpConexao)

                If Not dtDados Is Nothing Then
                    If dtDados.Rows.Count > 0 Then
                        sResultado = Publicas.objDATA.DToS(CDate(dtDados.Rows(0).Item("dta_movimento_anterior")))
                    End If
                End If

            Catch ex As Exception
                sResultado = ""
                Throw
            End Try

            Return sResultado
        End Function

        ''' <summary>
        ''' Retorna a Data da ultima Venda a partir da Data do Movimento passada.
        ''' </summary>
        ''' <param name="sData">Data para Referência</param>
        ''' <param name="tpConexao">Tipo da Conexão (Local/Remoto)</param>
        ''' <returns>Data da Última venda</returns>
        Public Shared Function GetDataUltimaTitulosPagar(ByVal sData As String,
                                                         ByVal tpConexao As TipoConexao) As String
            Dim sResultado As String = ""
            Dim dtDados As DataTable = Nothing
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            Try
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)
                lstParam.Add("@dtahramovimentacao")
                lstValores.Add(sData)
                ' Fixed flag sent to the titles query. GetTitulosPagarSolleNix sends the same
                ' value, so both functions filter titles the same way.
                lstParam.Add("@flgcta")
                lstValores.Add("P")

                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectGetDataUltimaTitulos, _
                                                  lstParam, _
                                                  lstValores, _
                                                  tpConexao)

                If Not dtDados Is Nothing Then
                    If dtDados.Rows.Count > 0 Then
                        sResultado = Publicas.objDATA.DToS(CDate(dtDados.Rows(0).Item("dta_movimento_anterior")))
                    End If
                End If

            Catch ex As Exception
                sResultado = ""
                Throw
            End Try

            Return sResultado

        End Function

        ''' <summary>
        ''' Loads payment rows for reconciliation in a sale date range. The dates are passed as
        ''' strings without conversion, so their format must be what the query expects.
        ''' </summary>
        Public Shared Function GetVendasConciliacao(ByRef dtDados As DataTable, ByVal sDtInicio As String, ByVal sDtFim As String, ByVal tpConexao As TipoConexao) As Boolean
            Dim result As Boolean = False
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            dtDados = Nothing

            Try
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)
                lstParam.Add("@dtahravendai")
                lstValores.Add(sDtInicio)
                lstParam.Add("@dtahravendaf")
                lstValores.Add(sDtFim)

                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectTBVendasPagamentosConciliacao, _
                                                  lstParam, _
                                                  lstValores, _
                                                  tpConexao)

                result = (Not dtDados Is Nothing AndAlso dtDados.Rows.Count > 0)

            Catch ex As Exception
                result = False
                dtDados = Nothing
                Throw
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Seleciona os movimentos de compra para Exportação para o SolleNix
        ''' </summary>
        ''' <param name="dtDados">DataTable com os Itens da venda</param>
        ''' <param name="sDtInicio">Data inicial para pesquisa</param>
        ''' <param name="sDtFim">Date final para pesquisa</param>
        ''' <param name="tpConexao">Tipo da Conexão (Local/Remoto)</param>
        ''' <returns>Booleana se algum item foi retornado e preenche a Oata Table com DtDados.</returns>
        Public Shared Function GetComprasItensSolleNix(ByRef dtDados As DataTable, _
                                                         ByVal sDtInicio As String, _
                                                         ByVal sDtFim As String, _
                                                         ByVal tpConexao As TipoConexao _
                                                       ) As Boolean
            Dim result As Boolean = False
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            dtDados = Nothing
            Try

                ' Same parameter set as GetComprasItensWSRalsaNex. The two functions differ only
                ' in the command they run, so a parameter change in one usually needs the other
                ' too.
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)
                lstParam.Add("@dtahramovimentoi")
                lstValores.Add(sDtInicio)
                lstParam.Add("@dtahramovimentof")
                lstValores.Add(sDtFim)

                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectComprasItensSolleNix, _
                                                  lstParam, _
                                                  lstValores, _
                                                  tpConexao)

                result = (Not dtDados Is Nothing AndAlso dtDados.Rows.Count > 0)

            Catch ex As Exception
                result = False
                dtDados = Nothing
                Throw
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Seleciona os movimentos de compra para Exportação para o SolleNix
        ''' </summary>
        ''' <param name="dtDados">DataTable com os Itens da venda</param>
        ''' <param name="sDtInicio">Data inicial para pesquisa</param>
        ''' <param name="sDtFim">Date final para pesquisa</param>
        ''' <param name="tpConexao">Tipo da Conexão (Local/Remoto)</param>
        ''' <returns>Booleana se algum item foi retornado e preenche a Oata Table com DtDados.</returns>
        Public Shared Function GetComprasItensWSRalsaNex(ByRef dtDados As DataTable, _
                                                         ByVal sDtInicio As String, _
                                                         ByVal sDtFim As String, _
                                                         ByVal tpConexao As TipoConexao _
                                                       ) As Boolean
            Dim result As Boolean = False
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            dtDados = Nothing
            Try

                ' Parameter names must match the placeholders inside SelectComprasItensWSRalsaNex,
                ' since GetDadosBD pairs names and values by position in the two lists.
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)
                lstParam.Add("@dtahramovimentoi")
                lstValores.Add(sDtInicio)
                lstParam.Add("@dtahramovimentof")
                lstValores.Add(sDtFim)

                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectComprasItensWSRalsaNex, _
                                                  lstParam, _
                                                  lstValores, _
                                                  tpConexao)

                result = (Not dtDados Is Nothing AndAlso dtDados.Rows.Count > 0)

            Catch ex As Exception
                result = False
                dtDados = Nothing
                Throw
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Seleciona os Itens de Venda a partir da Data da Venda para Exportação para o SolleNix 
        ''' </summary>
        ''' <param name="dtDados">DataTable com os Itens da venda</param>
        ''' <param name="sDtInicio">Data inicial para pesquisa</param>
        ''' <param name="sDtFim">Date final para pesquisa</param>
        ''' <param name="tpConexao">Tipo da Conexão (Local/Remoto)</param>
        ''' <returns>Booleana se algum item foi retornado e preenche a Oata Table com DtDados.</returns>
        Public Shared Function GetVendasItensSolleNix(ByRef dtDados As DataTable,
                                                       ByVal sDtInicio As String,
                                                       ByVal sDtFim As String,
                                                       ByVal tpConexao As TipoConexao
                                                       ) As Boolean

            Dim result As Boolean = False
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            dtDados = Nothing
            Try

                ' The sale range uses @dtahravendai and @dtahravendaf, the same names as
                ' GetVendasConciliacao, not the movement-date names used by the purchase queries.
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)
                lstParam.Add("@dtahravendai")
                lstValores.Add(sDtInicio)
                lstParam.Add("@dtahravendaf")
                lstValores.Add(sDtFim)

                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectVendasItensSolleNix, _
                                                  lstParam, _
                                                  lstValores, _
                                                  tpConexao)

                result = (Not dtDados Is Nothing AndAlso dtDados.Rows.Count > 0)

            Catch ex As Exception
                result = False
                dtDados = Nothing
                Throw
            End Try

            Return result

        End Function

        ''' <summary>
        ''' Seleciona os Itens de Venda a partir da Data da Venda para Exportação para o SolleNix 
        ''' </summary>
        ''' <param name="dtDados">DataTable com os Itens da venda</param>
        ''' <param name="sDtInicio">Data inicial para pesquisa</param>
        ''' <param name="sDtFim">Date final para pesquisa</param>
        ''' <param name="tpConexao">Tipo da Conexão (Local/Remoto)</param>
        ''' <returns>Booleana se algum item foi retornado e preenche a Oata Table com DtDados.</returns>
        Public Shared Function GetVendasItensWSRalsaNex(ByRef dtDados As DataTable,
                                                       ByVal sDtInicio As String,
                                                       ByVal sDtFim As String,
                                                       ByVal tpConexao As TipoConexao
                                                       ) As Boolean

            Dim result As Boolean = False
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            dtDados = Nothing
            Try

                ' Identical to GetVendasItensSolleNix apart from the command,
                ' SelectVendasItensWSRalsaNex.
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)
                lstParam.Add("@dtahravendai")
                lstValores.Add(sDtInicio)
                lstParam.Add("@dtahravendaf")
                lstValores.Add(sDtFim)

                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectVendasItensWSRalsaNex, _
                                                  lstParam, _
                                                  lstValores, _
                                                  tpConexao)

                result = (Not dtDados Is Nothing AndAlso dtDados.Rows.Count > 0)

            Catch ex As Exception
                result = False
                dtDados = Nothing
                Throw
            End Try

            Return result

        End Function

        ''' <summary>
        ''' Loads clients, then their contacts and observations, using the last-send date. That date
        ''' is built into each command's text, so no store or date parameters are sent and the lists
        ''' stay empty.
        ''' </summary>
        Public Shared Function GetClientesContatos(ByRef dtDados As DataTable, _
                                                   ByRef dtDadosContatos As DataTable, _
                                                   ByRef dtDadosObservacoes As DataTable, _
                                                   ByVal sDtaUltEnvio As String, _
                                                   ByVal tpConexao As TipoConexao) As Boolean

            Dim result As Boolean = False
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            ' Only dtDados is reset here. When no client row comes back, dtDadosContatos and
            ' dtDadosObservacoes keep whatever the caller passed in.
            dtDados = Nothing

            Try

                lstParam.Clear()
                lstValores.Clear()

                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectTBClientes(sDtaUltEnvio), _
                                                  lstParam, _
                                                  lstValores, _
                                                  tpConexao)

                result = (Not dtDados Is Nothing AndAlso dtDados.Rows.Count > 0)

                ' Contacts and observations are queried only when at least one client was found,
                ' which saves two round trips when nothing changed.
                If result Then
                    dtDadosContatos = ClassConexao.GetDadosBD(ClassComandosSQL.SelectTBContatos(sDtaUltEnvio), _
                                                              lstParam, _
                                                              lstValores, _
                                                              tpConexao)

                    dtDadosObservacoes = ClassConexao.GetDadosBD(ClassComandosSQL.SelectTBCliObs(sDtaUltEnvio), _
                                                                 lstParam, _
                                                                 lstValores, _
                                                                 tpConexao)

                End If

            Catch ex As Exception
                ' On failure the clients and contacts results are cleared before the exception is
                ' rethrown.
                result = False
                dtDados = Nothing
                dtDadosContatos = Nothing

                Throw
            End Try

            Return result
        End Function

        Public Shared Function GetTitulosPagarSolleNix(ByRef dtDados As DataTable, _
                                                          ByVal sDtInicio As String, _
                                                          ByVal sDtFim As String, _
                                                          ByVal tpConexao As TipoConexao) As Boolean
            Dim result As Boolean = False
            Dim lstParam As New List(Of String)
            Dim lstValores As New List(Of Object)

            dtDados = Nothing

            Try
                lstParam.Add("@codloja")
                lstValores.Add(ProPublicas.sCodLoja)
                lstParam.Add("@dtahramovimentoi")
                lstValores.Add(sDtInicio)
                lstParam.Add("@dtahramovimentof")
                lstValores.Add(sDtFim)
                lstParam.Add("@flgcta")
                lstValores.Add("P")

                dtDados = ClassConexao.GetDadosBD(ClassComandosSQL.SelectTitulosSolleNix, _
                                                  lstParam, _
                                                  lstValores, _
                                                  tpConexao)

                result = (Not dtDados Is Nothing AndAlso dtDados.Rows.Count > 0)

            Catch ex As Exception
                result = False
                dtDados = Nothing
                Throw
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Função que Limpa um XML gerado pela função <see cref="Gerar"/>.
        ''' Os caracteres removidos são retorno de carro(CR) e quebras de linha(LF), além de espaçamentos entre as tags.
        ''' </summary>
        ''' <param name="xml">XML para ser limpo.</param>
        ''' <returns>String contendo um XML Limpo.</returns>
        Private Shared Function LimpaXML(ByVal xml As String) As String
            ' Order matters. Line feeds, tabs and carriage returns are removed first, so the
            ' indentation spaces end up directly between ">" and "<". Then runs of 2 to 18 spaces
            ' between tags are collapsed. With XElement's two-space indentation, this covers
            ' nesting up to nine levels deep. Line breaks and tabs are removed everywhere,
            ' including inside element text.
            Dim caracteres() As String = New String() {vbLf, _
                                                       ControlChars.Tab, _
                                                       ControlChars.Cr, _
                                                       ">  <", _
                                                       ">    <", _
                                                       ">      <", _
                                                       ">        <", _
                                                       ">          <", _
                                                       ">            <", _
                                                       ">              <", _
                                                       ">                <", _
                                                       ">                  <"}

            ' Example: "<A>\r\n  <B>1</B>\r\n</A>" loses its line feeds and carriage returns and
            ' becomes "<A>  <B>1</B></A>". Then ">  <" turns into "><", giving "<A><B>1</B></A>".
            Dim resultado As String = xml.Trim
            For x As Integer = 0 To caracteres.Length - 1
                ' Replace already handles every non-overlapping match in one pass. The loop
                ' repeats until the pattern no longer appears anywhere.
                While resultado.Contains(caracteres(x))
                    ' Patterns that contain ">" are spaces between tags, so they are replaced by
                    ' "><" to keep both tag ends. The single control characters are deleted
                    ' outright.
                    If caracteres(x).IndexOf(">"c) <> -1 Then
                        resultado = resultado.Replace(caracteres(x), "><")
                    Else
                        resultado = resultado.Replace(caracteres(x), "")
                    End If
                End While
            Next
            Return resultado
        End Function

        ''' <summary>
        ''' Efetua o Truncamento de um Decimal para 2 casas decimais.
        ''' </summary>
        ''' <param name="valor">Valor para ser truncado.</param>
        ''' <returns>Retorna o parâmetro truncado.</returns>
        Public Shared Function Truncar(ByVal valor As Decimal) As Decimal
            ' Scales by 100, drops the fraction toward zero and scales back. For example, 12.349
            ' becomes 1234.9, then 1234, then 12.34, and -12.349 becomes -12.34 rather than
            ' -12.35. An input above about one hundredth of Decimal.MaxValue overflows here.
            valor = valor * 100
            valor = Math.Truncate(valor)
            valor = valor / 100
            Return valor
        End Function

        ''' <summary>
        ''' Limpa as chaves e seções antigas do controle diário no arquivo INI.
        ''' </summary>
        ''' <param name="sDtFatAt">Data Atual para Verificação</param>
        ''' <param name="sINIFile">Arquivo,INI para Limpar</param>
        ''' <remarks></remarks>
        Public Shared Sub VerificarControleDiario(ByVal sDtFatAt As String, _
                                                  ByVal sINIFile As String)
            ' The key names of section "Geral" are the names of the daily sections. If(sSecoes,
            ' "") guards against VarInis leaving the value Nothing.
            Dim sSecoes As String = "" : Publicas.objINI.VarInis("Geral", Nothing, sSecoes, sINIFile, "R") : sSecoes = If(sSecoes, "").Trim
            If sSecoes <> String.Empty Then
                Dim sChaves As String
                Dim limpar As Boolean
                ' The code expects the names to come back separated by null characters. Empty
                ' pieces, such as those from trailing separators, are skipped below.
                Dim arrSecoes() As String = sSecoes.Split(CChar(vbNullChar))
                For Each sSecao As String In arrSecoes
                    If sSecao <> String.Empty Then
                        ' Reads the key names inside each daily section, split the same way.
                        sChaves = "" : Publicas.objINI.VarInis(sSecao, Nothing, sChaves, sINIFile, "R")
                        Dim arrChaves() As String = sChaves.Split(CChar(vbNullChar))
                        For Each sChave As String In arrChaves
                            ' The keys "lote" and "quantidade" are kept in every section, compared
                            ' without regard to case.
                            If sChave <> String.Empty _
                            AndAlso sChave.ToLower <> "lote" _
                            AndAlso sChave.ToLower <> "quantidade" Then
                                limpar = False
                                ' Exact string match against sDtFatAt: only the current day's
                                ' section keeps all its keys, and every other section loses all
                                ' keys except the two kept ones.
                                If sSecao = sDtFatAt Then
                                    'A seção do dia atual não é limpa, pois limpar os arquivos do dia
                                    'iria atrapalhar o processo do dia.
                                Else
                                    'Se a Seção for Antigo então Limpa!
                                    limpar = True
                                End If
                                If limpar Then Publicas.objINI.DelChave(sSecao, sChave, sINIFile)
                            End If
                        Next
                        'Se a Data do Controle Diario for menor que TimeStamp da data atual
                        If Publicas.objDATA.SToD(sSecao) < Publicas.objDATA.SToD(sDtFatAt).AddDays(-10) Then
                            'Apaga todas as Seções e Chaves adicionais
                            Publicas.objINI.DelSecao(sSecao, sINIFile)
                            ' Also removes the section's entry from "Geral", so later runs do not
                            ' list a section that no longer exists.
                            Publicas.objINI.DelChave("Geral", sSecao, sINIFile)
                        End If
                    End If
                Next
            End If
        End Sub

#End Region

    End Class

End Namespace
