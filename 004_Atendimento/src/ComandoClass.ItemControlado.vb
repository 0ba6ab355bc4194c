' Builds T-SQL text for registering a client and recording a sale. It covers a query for the next
' numeric consumer code, a three-insert batch that registers a client with its consumer rows, and
' inserts for a sale header, its controlled-item records and its commission lines. No method here
' opens a connection or executes anything; each only returns a string for a caller to run. Text
' values are embedded as literals after EscaparAspas doubles their single quotes. The sale, item
' and commission inserts leave @CODLOJA, @NROVENDA and @DTAHRAVENDA as named parameters, so one
' set of bound values can tie the rows together when their texts run in one command.
Imports System.Data.SqlClient
Imports Conexao.ConexaoBanco
Imports Auxiliares.Util
Imports Componentes.wcl

Partial Public Class ComandoClass

    ''' <summary>
    ''' Returns a query whose single column CODIGO holds the next free consumer code, computed on
    ''' the server when the query runs rather than here.
    ''' </summary>
    Public Shared Function CodigoConsumidor() As String
        Try

            ' The NOT LIKE '%[^0-9]%' filter keeps only codes with no non-digit character, so CAST
            ' AS INT is not applied to alphanumeric codes. For codes '7', '12' and 'A3', 'A3' is
            ' dropped, MAX is 12 and CODIGO is 13. With no qualifying rows MAX yields NULL, ISNULL
            ' turns it into 0, and CODIGO is 1.
            Return " SELECT " & vbCrLf &
 " ISNULL(MAX(CAST(COD_CONSUMIDOR AS INT)),0) +1 AS CODIGO " & vbCrLf &
 " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
 " WHERE " & vbCrLf &
 " LTRIM(RTRIM(COD_CONSUMIDOR)) NOT LIKE '%[^0-9]%' "

        Catch ex As Exception
            ' An empty string here stands for failure, so a caller that gets an empty result has
            ' no query to run.
            Return String.Empty
        End Try


    End Function
    ''' <summary>
    ''' Returns one batch of three INSERT statements, for TB_CLIENTE, TB_CONSUMIDOR_PRINC and
    ''' TB_CONSUMIDOR_SEC, that registers a client and its consumer entries together. sCodConsumidor
    ''' is taken as given and is not checked against existing codes here.
    ''' </summary>
    Public Shared Function InsertCliente(ByVal sCliente As String, ByVal sCnpjCpf As String, ByVal sCodConsumidor As String, ByVal sCodloja As String) As String
        Try

            ' Each argument is escaped before use, so a name like D'Avila is written as 'D''Avila'
            ' and stored as D'Avila. A Nothing argument stays Nothing, and VB's & operator joins
            ' it as empty text, so it becomes the literal '' rather than NULL, unlike in the other
            ' builders.
            sCliente = EscaparAspas(sCliente)
            sCnpjCpf = EscaparAspas(sCnpjCpf)
            sCodConsumidor = EscaparAspas(sCodConsumidor)
            sCodloja = EscaparAspas(sCodloja)

            ' sCliente fills COD_CLIENTE, SENHA, RAZAO_SOCIAL and NOME_FANTASIA alike. Status 'A',
            ' type '1' and flag 'S' are fixed, and both dates are stamped by the server with
            ' GETDATE().
            Dim sSQL As String = " INSERT INTO TB_CLIENTE (" & vbCrLf &
                                 "     COD_CLIENTE," & vbCrLf &
                                 "     SENHA," & vbCrLf &
                                 "     CNPJ_CPF," & vbCrLf &
                                 "     STATUS_CLIENTE," & vbCrLf &
                                 "     COD_TIPO_CLIENTE," & vbCrLf &
                                 "     RAZAO_SOCIAL," & vbCrLf &
                                 "     NOME_FANTASIA," & vbCrLf &
                                 "     COD_LOJA," & vbCrLf &
                                 "     FLAG_GERA_COD_DEPENDENTE," & vbCrLf &
                                 "     DTA_INCLUSAO," & vbCrLf &
                                 "     DTA_ALTERACAO)" & vbCrLf &
                                 "  VALUES (" & vbCrLf &
                                 "     '" & sCliente & "'," & vbCrLf &
                                 "     '" & sCliente & "'," & vbCrLf &
                                 "     '" & sCnpjCpf & "', " & vbCrLf &
                                 "     'A'," & vbCrLf &
                                 "     '1'," & vbCrLf &
                                 "     '" & sCliente & "'," & vbCrLf &
                                 "     '" & sCliente & "'," & vbCrLf &
                                 "     '" & sCodloja & "'," & vbCrLf &
                                 "     'S'," & vbCrLf &
                                 "     GETDATE()," & vbCrLf &
                                 "     GETDATE())"

            ' No separator is placed between statements. The leading space after the previous
            ' statement's closing parenthesis is enough for T-SQL to read them as separate INSERTs
            ' in one batch.
            sSQL += " INSERT INTO TB_CONSUMIDOR_PRINC " & vbCrLf &
                    "   (COD_CLIENTE," & vbCrLf &
                    "    COD_CONSUMIDOR," & vbCrLf &
                    "    CPF," & vbCrLf &
                    "    DTA_CADASTRO" & vbCrLf &
                    "    ) VALUES (" & vbCrLf &
                    "   '" & sCliente & "'," & vbCrLf &
                    "   '" & sCodConsumidor & "'," & vbCrLf &
                    "     '" & sCnpjCpf & "', " & vbCrLf &
                    "   GETDATE())"

            ' sCodConsumidor goes into both COD_CONSUMIDOR and COD_CONSUMIDOR_RELAC, so the
            ' secondary row points at itself. sCliente doubles as COD_DEPENDENTE and
            ' NOME_CONSUMIDOR, and the limit starts at 0.
            sSQL += " INSERT INTO TB_CONSUMIDOR_SEC " & vbCrLf &
                    "   (COD_CLIENTE," & vbCrLf &
                    "    COD_CONSUMIDOR," & vbCrLf &
                    "    COD_CONSUMIDOR_RELAC," & vbCrLf &
                    "    COD_DEPENDENTE," & vbCrLf &
                    "    FLAG_BLOQUEIO, COD_TIPO_CONSUMIDOR," & vbCrLf &
                    "    VLR_LIMITE, NOME_CONSUMIDOR" & vbCrLf &
                    "    ) VALUES (" & vbCrLf &
                    "   '" & sCliente & "'," & vbCrLf &
                    "   '" & sCodConsumidor & "'," & vbCrLf &
                    "   '" & sCodConsumidor & "'," & vbCrLf &
                    "   '" & sCliente & "'," & vbCrLf &
                    "   'A','X', 0," & vbCrLf &
                    "   '" & sCliente & "')" & vbCrLf

            ' The three INSERTs are returned as one string, so a caller that runs them in one
            ' command sends them to the server as a single batch.
            Return sSQL

        Catch ex As Exception
            Return String.Empty
        End Try


    End Function
    Public Shared Function InsertDadosVendas(ByVal strDados As Almevik.ClassEstrutura.TB_DADOS_VENDAS) As String
        Try

            ' Each optional field is rewritten in place before concatenation. Nothing or empty
            ' becomes the bare keyword NULL, and any other value becomes a quoted, escaped
            ' literal, so client code 123 becomes '123' and an empty one becomes NULL in the
            ' VALUES list.
            If strDados.sCOD_CLIENTE Is Nothing OrElse strDados.sCOD_CLIENTE = String.Empty Then
                strDados.sCOD_CLIENTE = "NULL"
            Else
                strDados.sCOD_CLIENTE = "'" & EscaparAspas(strDados.sCOD_CLIENTE) & "'"
            End If

            If strDados.sCOD_CONSUMIDOR Is Nothing OrElse strDados.sCOD_CONSUMIDOR = String.Empty Then
                strDados.sCOD_CONSUMIDOR = "NULL"
            Else
                strDados.sCOD_CONSUMIDOR = "'" & EscaparAspas(strDados.sCOD_CONSUMIDOR) & "'"
            End If

            If strDados.sFLG_DADOS_VENDAS Is Nothing OrElse strDados.sFLG_DADOS_VENDAS = String.Empty Then
                strDados.sFLG_DADOS_VENDAS = "NULL"
            Else
                strDados.sFLG_DADOS_VENDAS = "'" & EscaparAspas(strDados.sFLG_DADOS_VENDAS) & "'"
            End If

            If strDados.sNRO_CGCPF Is Nothing OrElse strDados.sNRO_CGCPF = String.Empty Then
                strDados.sNRO_CGCPF = "NULL"
            Else
                strDados.sNRO_CGCPF = "'" & EscaparAspas(strDados.sNRO_CGCPF) & "'"
            End If

            If strDados.sSTS_VENDA Is Nothing OrElse strDados.sSTS_VENDA = String.Empty Then
                strDados.sSTS_VENDA = "NULL"
            Else
                strDados.sSTS_VENDA = "'" & EscaparAspas(strDados.sSTS_VENDA) & "'"
            End If

            ' The VALUES order must mirror the column list exactly. STS_VENDA precedes
            ' FLG_DADOS_VENDAS in both lists, although the fields were prepared in a different
            ' order above.
            Return " INSERT INTO TB_DADOS_VENDAS (" & vbCrLf &
                   " NRO_VENDA, " & vbCrLf &
                   " DTA_HRA_VENDA, " & vbCrLf &
                   " COD_LOJA, " & vbCrLf &
                   " COD_CLIENTE, " & vbCrLf &
                   " COD_CONSUMIDOR, " & vbCrLf &
                   " STS_VENDA, " & vbCrLf &
                   " FLG_DADOS_VENDAS, " & vbCrLf &
                   " NRO_CGCPF)" & vbCrLf &
                   " VALUES (" & vbCrLf &
                   " @NROVENDA, " & vbCrLf &
                   " @DTAHRAVENDA, " & vbCrLf &
                   " @CODLOJA, " & vbCrLf &
                   strDados.sCOD_CLIENTE & ",  " & vbCrLf &
                   strDados.sCOD_CONSUMIDOR & "," & vbCrLf &
                   strDados.sSTS_VENDA & ", " & vbCrLf &
                   strDados.sFLG_DADOS_VENDAS & ", " & vbCrLf &
                   strDados.sNRO_CGCPF & ")" & vbCrLf

        Catch ex As Exception
            Return String.Empty
        End Try


    End Function
    Public Shared Function InsertItemControlado(ByVal strControlado As Almevik.ClassEstrutura.TB_ITENS_CONTROLADO) As String
        Try

            ' Every text field of the record goes through the same rule. Nothing or empty gives
            ' the keyword NULL, and anything else gives a quoted literal with doubled single
            ' quotes. Fields that look numeric, such as NRO_IDADE or NRO_CEP, are therefore also
            ' sent as quoted text.
            If strControlado.sCOD_CID Is Nothing OrElse strControlado.sCOD_CID = String.Empty Then
                strControlado.sCOD_CID = "NULL"
            Else
                strControlado.sCOD_CID = "'" & EscaparAspas(strControlado.sCOD_CID) & "'"
            End If

            If strControlado.sCOD_MS Is Nothing OrElse strControlado.sCOD_MS = String.Empty Then
                strControlado.sCOD_MS = "NULL"
            Else
                strControlado.sCOD_MS = "'" & EscaparAspas(strControlado.sCOD_MS) & "'"
            End If

            If strControlado.sCOD_ORGAO Is Nothing OrElse strControlado.sCOD_ORGAO = String.Empty Then
                strControlado.sCOD_ORGAO = "NULL"
            Else
                strControlado.sCOD_ORGAO = "'" & EscaparAspas(strControlado.sCOD_ORGAO) & "'"
            End If

            If strControlado.sCOD_PRODUTO Is Nothing OrElse strControlado.sCOD_PRODUTO = String.Empty Then
                strControlado.sCOD_PRODUTO = "NULL"
            Else
                strControlado.sCOD_PRODUTO = "'" & EscaparAspas(strControlado.sCOD_PRODUTO) & "'"
            End If

            If strControlado.sCOD_TIPO_DOCUMENTO Is Nothing OrElse strControlado.sCOD_TIPO_DOCUMENTO = String.Empty Then
                strControlado.sCOD_TIPO_DOCUMENTO = "NULL"
            Else
                strControlado.sCOD_TIPO_DOCUMENTO = "'" & EscaparAspas(strControlado.sCOD_TIPO_DOCUMENTO) & "'"
            End If

            If strControlado.sCOD_UF Is Nothing OrElse strControlado.sCOD_UF = String.Empty Then
                strControlado.sCOD_UF = "NULL"
            Else
                strControlado.sCOD_UF = "'" & EscaparAspas(strControlado.sCOD_UF) & "'"
            End If

            If strControlado.sDSC_COMPRADOR Is Nothing OrElse strControlado.sDSC_COMPRADOR = String.Empty Then
                strControlado.sDSC_COMPRADOR = "NULL"
            Else
                strControlado.sDSC_COMPRADOR = "'" & EscaparAspas(strControlado.sDSC_COMPRADOR) & "'"
            End If

            If strControlado.sDSC_NOTIFICACAO Is Nothing OrElse strControlado.sDSC_NOTIFICACAO = String.Empty Then
                strControlado.sDSC_NOTIFICACAO = "NULL"
            Else
                strControlado.sDSC_NOTIFICACAO = "'" & EscaparAspas(strControlado.sDSC_NOTIFICACAO) & "'"
            End If

            If strControlado.sDSC_PACIENTE Is Nothing OrElse strControlado.sDSC_PACIENTE = String.Empty Then
                strControlado.sDSC_PACIENTE = "NULL"
            Else
                strControlado.sDSC_PACIENTE = "'" & EscaparAspas(strControlado.sDSC_PACIENTE) & "'"
            End If

            ' The prescription date is passed through as the caller's text inside quotes, so its
            ' format must be one the server can convert for the column.
            If strControlado.sDTA_RECEITA Is Nothing OrElse strControlado.sDTA_RECEITA = String.Empty Then
                strControlado.sDTA_RECEITA = "NULL"
            Else
                strControlado.sDTA_RECEITA = "'" & EscaparAspas(strControlado.sDTA_RECEITA) & "'"
            End If

            If strControlado.sFLG_MOVIMENTACAO Is Nothing OrElse strControlado.sFLG_MOVIMENTACAO = String.Empty Then
                strControlado.sFLG_MOVIMENTACAO = "NULL"
            Else
                strControlado.sFLG_MOVIMENTACAO = "'" & EscaparAspas(strControlado.sFLG_MOVIMENTACAO) & "'"
            End If

            If strControlado.sFLG_PROLONGADO Is Nothing OrElse strControlado.sFLG_PROLONGADO = String.Empty Then
                strControlado.sFLG_PROLONGADO = "NULL"
            Else
                strControlado.sFLG_PROLONGADO = "'" & EscaparAspas(strControlado.sFLG_PROLONGADO) & "'"
            End If

            If strControlado.sFLG_SEXO Is Nothing OrElse strControlado.sFLG_SEXO = String.Empty Then
                strControlado.sFLG_SEXO = "NULL"
            Else
                strControlado.sFLG_SEXO = "'" & EscaparAspas(strControlado.sFLG_SEXO) & "'"
            End If

            If strControlado.sIDE_SEQFIS Is Nothing OrElse strControlado.sIDE_SEQFIS = String.Empty Then
                strControlado.sIDE_SEQFIS = "NULL"
            Else
                strControlado.sIDE_SEQFIS = "'" & EscaparAspas(strControlado.sIDE_SEQFIS) & "'"
            End If

            If strControlado.sNRO_DOCUMENTO Is Nothing OrElse strControlado.sNRO_DOCUMENTO = String.Empty Then
                strControlado.sNRO_DOCUMENTO = "NULL"
            Else
                strControlado.sNRO_DOCUMENTO = "'" & EscaparAspas(strControlado.sNRO_DOCUMENTO) & "'"
            End If

            If strControlado.sNRO_IDADE Is Nothing OrElse strControlado.sNRO_IDADE = String.Empty Then
                strControlado.sNRO_IDADE = "NULL"
            Else
                strControlado.sNRO_IDADE = "'" & EscaparAspas(strControlado.sNRO_IDADE) & "'"
            End If

            If strControlado.sNRO_IMOVEL Is Nothing OrElse strControlado.sNRO_IMOVEL = String.Empty Then
                strControlado.sNRO_IMOVEL = "NULL"
            Else
                strControlado.sNRO_IMOVEL = "'" & EscaparAspas(strControlado.sNRO_IMOVEL) & "'"
            End If

            If strControlado.sNRO_CEP Is Nothing OrElse strControlado.sNRO_CEP = String.Empty Then
                strControlado.sNRO_CEP = "NULL"
            Else
                strControlado.sNRO_CEP = "'" & EscaparAspas(strControlado.sNRO_CEP) & "'"
            End If

            If strControlado.sNRO_LOTE Is Nothing OrElse strControlado.sNRO_LOTE = String.Empty Then
                strControlado.sNRO_LOTE = "NULL"
            Else
                strControlado.sNRO_LOTE = "'" & EscaparAspas(strControlado.sNRO_LOTE) & "'"
            End If

            If strControlado.sNOME_LOGRADOURO Is Nothing OrElse strControlado.sNOME_LOGRADOURO = String.Empty Then
                strControlado.sNOME_LOGRADOURO = "NULL"
            Else
                strControlado.sNOME_LOGRADOURO = "'" & EscaparAspas(strControlado.sNOME_LOGRADOURO) & "'"
            End If

            If strControlado.sBAIRRO Is Nothing OrElse strControlado.sBAIRRO = String.Empty Then
                strControlado.sBAIRRO = "NULL"
            Else
                strControlado.sBAIRRO = "'" & EscaparAspas(strControlado.sBAIRRO) & "'"
            End If

            If strControlado.sMUNICIPIO Is Nothing OrElse strControlado.sMUNICIPIO = String.Empty Then
                strControlado.sMUNICIPIO = "NULL"
            Else
                strControlado.sMUNICIPIO = "'" & EscaparAspas(strControlado.sMUNICIPIO) & "'"
            End If

            If strControlado.sNRO_FONE Is Nothing OrElse strControlado.sNRO_FONE = String.Empty Then
                strControlado.sNRO_FONE = "NULL"
            Else
                strControlado.sNRO_FONE = "'" & EscaparAspas(strControlado.sNRO_FONE) & "'"
            End If

            If strControlado.sDSC_OBSERVACAO Is Nothing OrElse strControlado.sDSC_OBSERVACAO = String.Empty Then
                strControlado.sDSC_OBSERVACAO = "NULL"
            Else
                strControlado.sDSC_OBSERVACAO = "'" & EscaparAspas(strControlado.sDSC_OBSERVACAO) & "'"
            End If


            ' Column names and values are listed in the same order, and adding a field means
            ' adding it at the matching position in both lists. The quantity is the only field not
            ' quoted. Its ToString follows the current culture, so the comma is replaced by a dot:
            ' under a comma-decimal culture 2.5 prints as "2,5" and becomes 2.5. Without the
            ' replacement the comma would split the value into two list entries.
            Return "   INSERT INTO TB_ITENS_CONTROLADO (" & vbCrLf &
                   "     COD_LOJA," & vbCrLf &
                   "     NRO_MOVIMENTACAO," & vbCrLf &
                   "     DTA_MOVIMENTACAO," & vbCrLf &
                   "     COD_PRODUTO," & vbCrLf &
                   "     COD_MS," & vbCrLf &
                   "     FLG_MOVIMENTACAO," & vbCrLf &
                   "     IDE_SEQFIS," & vbCrLf &
                   "     DTA_RECEITA," & vbCrLf &
                   "     COD_CID," & vbCrLf &
                   "     COD_TIPO_DOCUMENTO," & vbCrLf &
                   "     COD_ORGAO," & vbCrLf &
                   "     DSC_PACIENTE," & vbCrLf &
                   "     DSC_NOTIFICACAO," & vbCrLf &
                   "     NRO_DOCUMENTO," & vbCrLf &
                   "     COD_UF," & vbCrLf &
                   "     NRO_IDADE," & vbCrLf &
                   "     FLG_SEXO," & vbCrLf &
                   "     FLG_PROLONGADO," & vbCrLf &
                   "     DSC_COMPRADOR," & vbCrLf &
                   "     QTD_RECEITA," & vbCrLf &
                   "     NRO_CEP, " & vbCrLf &
                   "     NOME_LOGRADOURO, " & vbCrLf &
                   "     NRO_IMOVEL, " & vbCrLf &
                   "     BAIRRO, " & vbCrLf &
                   "     NRO_LOTE, " & vbCrLf &
                   "     MUNICIPIO, " & vbCrLf &
                   "     NRO_FONE," & vbCrLf &
                   "     DSC_OBSERVACAO" & vbCrLf &
                   "  )VALUES (" & vbCrLf &
                   "     @CODLOJA," & vbCrLf &
                   "     @NROVENDA," & vbCrLf &
                   "     @DTAHRAVENDA," & vbCrLf &
                   "     " & strControlado.sCOD_PRODUTO & "," & vbCrLf &
                   "     " & strControlado.sCOD_MS & "," & vbCrLf &
                   "     " & strControlado.sFLG_MOVIMENTACAO & "," & vbCrLf &
                   "     " & strControlado.sIDE_SEQFIS & "," & vbCrLf &
                   "     " & strControlado.sDTA_RECEITA & "," & vbCrLf &
                   "     " & strControlado.sCOD_CID & "," & vbCrLf &
                   "     " & strControlado.sCOD_TIPO_DOCUMENTO & "," & vbCrLf &
                   "     " & strControlado.sCOD_ORGAO & "," & vbCrLf &
                   "     " & strControlado.sDSC_PACIENTE & "," & vbCrLf &
                   "     " & strControlado.sDSC_NOTIFICACAO & "," & vbCrLf &
                   "     " & strControlado.sNRO_DOCUMENTO & "," & vbCrLf &
                   "     " & strControlado.sCOD_UF & "," & vbCrLf &
                   "     " & strControlado.sNRO_IDADE & "," & vbCrLf &
                   "     " & strControlado.sFLG_SEXO & "," & vbCrLf &
                   "     " & strControlado.sFLG_PROLONGADO & "," & vbCrLf &
                   "     " & strControlado.sDSC_COMPRADOR & "," & vbCrLf &
                   "     " & strControlado.dQTD_RECEITA.ToString.Replace(",", ".") & "," & vbCrLf &
                   "     " & strControlado.sNRO_CEP & ", " & vbCrLf &
                   "     " & strControlado.sNOME_LOGRADOURO & ", " & vbCrLf &
                   "     " & strControlado.sNRO_IMOVEL & ", " & vbCrLf &
                   "     " & strControlado.sBAIRRO & ", " & vbCrLf &
                   "     " & strControlado.sNRO_LOTE & ", " & vbCrLf &
                   "     " & strControlado.sMUNICIPIO & ", " & vbCrLf &
                   "     " & strControlado.sNRO_FONE & "," & vbCrLf &
                   "     " & strControlado.sDSC_OBSERVACAO & ")" & vbCrLf


        Catch ex As Exception
            ' Any exception while building the text is swallowed here, and the caller receives an
            ' empty string instead of an INSERT.
            Return String.Empty
        End Try


    End Function
    Public Shared Function InsertComissao(ByVal strComissao As Almevik.ClassEstrutura.TB_ITENS_COMISSAO) As String
        Try

            ' Text fields become NULL when Nothing or empty and quoted escaped literals otherwise.
            ' The integer fields iIDE_SEQFIS and iNRO_DIAS_CARTAO skip this step and are
            ' concatenated unquoted as their numeric text.
            If strComissao.sCOD_PRODUTO Is Nothing OrElse strComissao.sCOD_PRODUTO = String.Empty Then
                strComissao.sCOD_PRODUTO = "NULL"
            Else
                strComissao.sCOD_PRODUTO = "'" & EscaparAspas(strComissao.sCOD_PRODUTO) & "'"
            End If

            If strComissao.sCOD_RESPONSAVEL Is Nothing OrElse strComissao.sCOD_RESPONSAVEL = String.Empty Then
                strComissao.sCOD_RESPONSAVEL = "NULL"
            Else
                strComissao.sCOD_RESPONSAVEL = "'" & EscaparAspas(strComissao.sCOD_RESPONSAVEL) & "'"
            End If

            If strComissao.sDSC_FORMA_PAGTO Is Nothing OrElse strComissao.sDSC_FORMA_PAGTO = String.Empty Then
                strComissao.sDSC_FORMA_PAGTO = "NULL"
            Else
                strComissao.sDSC_FORMA_PAGTO = "'" & EscaparAspas(strComissao.sDSC_FORMA_PAGTO) & "'"
            End If

            If strComissao.sFLG_CARTAO Is Nothing OrElse strComissao.sFLG_CARTAO = String.Empty Then
                strComissao.sFLG_CARTAO = "NULL"
            Else
                strComissao.sFLG_CARTAO = "'" & EscaparAspas(strComissao.sFLG_CARTAO) & "'"
            End If

            If strComissao.sFLG_MOVIMENTACAO Is Nothing OrElse strComissao.sFLG_MOVIMENTACAO = String.Empty Then
                strComissao.sFLG_MOVIMENTACAO = "NULL"
            Else
                strComissao.sFLG_MOVIMENTACAO = "'" & EscaparAspas(strComissao.sFLG_MOVIMENTACAO) & "'"
            End If

            If strComissao.sFLG_PRODUTO_QUANTIDADE Is Nothing OrElse strComissao.sFLG_PRODUTO_QUANTIDADE = String.Empty Then
                strComissao.sFLG_PRODUTO_QUANTIDADE = "NULL"
            Else
                strComissao.sFLG_PRODUTO_QUANTIDADE = "'" & EscaparAspas(strComissao.sFLG_PRODUTO_QUANTIDADE) & "'"
            End If

            If strComissao.sFLG_SOBRE_PROMOCAO Is Nothing OrElse strComissao.sFLG_SOBRE_PROMOCAO = String.Empty Then
                strComissao.sFLG_SOBRE_PROMOCAO = "NULL"
            Else
                strComissao.sFLG_SOBRE_PROMOCAO = "'" & EscaparAspas(strComissao.sFLG_SOBRE_PROMOCAO) & "'"
            End If

            If strComissao.sFLG_TAXA_CARTAO Is Nothing OrElse strComissao.sFLG_TAXA_CARTAO = String.Empty Then
                strComissao.sFLG_TAXA_CARTAO = "NULL"
            Else
                strComissao.sFLG_TAXA_CARTAO = "'" & EscaparAspas(strComissao.sFLG_TAXA_CARTAO) & "'"
            End If

            ' STS_COMISSAO is the one field that never becomes NULL. A missing status defaults to
            ' the literal 'A', while a supplied one is quoted and escaped like the rest.
            If strComissao.sSTS_COMISSAO Is Nothing OrElse strComissao.sSTS_COMISSAO = String.Empty Then
                strComissao.sSTS_COMISSAO = "'A'"
            Else
                strComissao.sSTS_COMISSAO = "'" & EscaparAspas(strComissao.sSTS_COMISSAO) & "'"
            End If

            ' The tabs and spaces only lay out the SQL text and do not affect execution. Each
            ' percentage is rendered with ToString and its comma swapped for a dot, so a
            ' PER_DESCONTO of 12.5 under a comma-decimal culture becomes 12.5 and not 12,5.
            ' DTA_ULT_ALTERACAO is filled by the server's GETDATE().
            Return " " & vbTab & vbTab & vbTab & "INSERT INTO TB_ITENS_COMISSAO( " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_MOVIMENTACAO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_MOVIMENTACAO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PRODUTO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_MOVIMENTACAO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "IDE_SEQFIS, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PRODUTO_QUANTIDADE, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_TAXA_CARTAO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_CARTAO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_DIAS_CARTAO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RESPONSAVEL, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_RESPONSAVEL, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_SOBRE_PROMOCAO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_FORMA_PAGTO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_MARGEM, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_DESCONTO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_ENDERECO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "STS_COMISSAO) " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "@CODLOJA, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "@NROVENDA, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "@DTAHRAVENDA, " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.sCOD_PRODUTO & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.sFLG_MOVIMENTACAO & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.iIDE_SEQFIS & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.sFLG_PRODUTO_QUANTIDADE & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.sFLG_TAXA_CARTAO & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.sFLG_CARTAO & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.iNRO_DIAS_CARTAO & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.sCOD_RESPONSAVEL & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.dPER_RESPONSAVEL.ToString.Replace(",", ".") & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.sFLG_SOBRE_PROMOCAO & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.sDSC_FORMA_PAGTO & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.dPER_MARGEM.ToString.Replace(",", ".") & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.dPER_DESCONTO.ToString.Replace(",", ".") & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.dPER_ENDERECO.ToString.Replace(",", ".") & ", " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbNewLine &
                   " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & strComissao.sSTS_COMISSAO & ") " & vbNewLine


        Catch ex As Exception
            ' A failure is rethrown as a new exception whose message is "InsertComissao - " plus a
            ' line break and the original message. The original exception is not attached as the
            ' inner exception, so its type and stack trace do not travel with it.
            Throw New Exception("InsertComissao - " & vbNewLine & ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a T-SQL string literal without ending
    ''' it. O'Neil becomes O''Neil, and the server stores O'Neil. The caller adds the surrounding
    ''' quotes.
    ''' </summary>
    Private Shared Function EscaparAspas(ByVal sValor As String) As String
        ' Nothing is returned unchanged instead of calling Replace on it. The builders above check
        ' for Nothing before calling, except InsertCliente, where the Nothing later joins as empty
        ' text.
        If sValor Is Nothing Then Return sValor
        ' Only single quotes are changed. Other characters, including the comma and line breaks,
        ' pass through as they are.
        Return sValor.Replace("'", "''")
    End Function

End Class
