' Turns a note record and a budget record into SQL Server statement text, which it returns without
' running. Each of the two shared functions first rewrites the record's string fields into SQL
' literals, either quoted with apostrophes doubled or a bare NULL when the field is missing. It
' then joins those literals, the integer fields as they are and the other numeric fields made
' culture-neutral into one string. The note function yields a plain INSERT into TB_NOTA. The
' budget function wraps its INSERT into TB_ORCAMENTOS in an IF NOT EXISTS guard keyed on number,
' store and day.
Imports Conexao.Conexao
Imports Conexao
Imports System.Data.SqlClient


Partial Public Class ClassCommand

    ''' <summary>
    ''' Builds one INSERT for TB_NOTA from strNota and returns it as text; the caller must execute
    ''' it. Within this function each string field of strNota is overwritten by its SQL literal form
    ''' before the statement is put together, so from that point on the fields hold text such as
    ''' 'ABC' or " NULL " rather than the raw value.
    ''' </summary>
    Public Shared Function InserirNota(ByVal strNota As ClassEstrutura.TB_NOTA) As String

        ' Any exception raised while formatting or joining the fields is caught below and rethrown
        ' with the method name in front of its message.
        Try

            ' Pattern for each text column: Nothing or an empty string becomes the bare keyword
            ' NULL, and the surrounding spaces are harmless inside the VALUES list. Any other
            ' value is wrapped in single quotes, with each embedded apostrophe doubled, which is
            ' how T-SQL escapes a quote inside a literal. Example: O'Neil becomes 'O''Neil', and
            ' "" becomes NULL.
            If strNota.sCOD_FRETE Is Nothing OrElse strNota.sCOD_FRETE = String.Empty Then strNota.sCOD_FRETE = " NULL " Else strNota.sCOD_FRETE = "'" + strNota.sCOD_FRETE.Replace("'", "''") + "'"
            If strNota.sCOD_LOJA Is Nothing OrElse strNota.sCOD_LOJA = String.Empty Then strNota.sCOD_LOJA = " NULL " Else strNota.sCOD_LOJA = "'" + strNota.sCOD_LOJA.Replace("'", "''") + "'"
            If strNota.sCOD_MAQ Is Nothing OrElse strNota.sCOD_MAQ = String.Empty Then strNota.sCOD_MAQ = " NULL " Else strNota.sCOD_MAQ = "'" + strNota.sCOD_MAQ.Replace("'", "''") + "'"
            ' COD_RELACIONA departs from the pattern because only Nothing is tested. Nothing
            ' becomes the empty literal '' rather than NULL, and an empty string also ends as ''
            ' through the Else branch, so this column always receives a string from this method.
            If strNota.sCOD_RELACIONA Is Nothing Then strNota.sCOD_RELACIONA = "''" Else strNota.sCOD_RELACIONA = "'" + strNota.sCOD_RELACIONA.Replace("'", "''") + "'"
            If strNota.sCOD_USUARIO_SISTEMA Is Nothing OrElse strNota.sCOD_USUARIO_SISTEMA = String.Empty Then strNota.sCOD_USUARIO_SISTEMA = " NULL " Else strNota.sCOD_USUARIO_SISTEMA = "'" + strNota.sCOD_USUARIO_SISTEMA.Replace("'", "''") + "'"
            If strNota.sDSC_ADICIONAL Is Nothing OrElse strNota.sDSC_ADICIONAL = String.Empty Then strNota.sDSC_ADICIONAL = " NULL " Else strNota.sDSC_ADICIONAL = "'" + strNota.sDSC_ADICIONAL.Replace("'", "''") + "'"
            If strNota.sDSC_BAIRRO Is Nothing OrElse strNota.sDSC_BAIRRO = String.Empty Then strNota.sDSC_BAIRRO = " NULL " Else strNota.sDSC_BAIRRO = "'" + strNota.sDSC_BAIRRO.Replace("'", "''") + "'"
            If strNota.sDSC_COMPLEMENTO_TRANS Is Nothing OrElse strNota.sDSC_COMPLEMENTO_TRANS = String.Empty Then strNota.sDSC_COMPLEMENTO_TRANS = " NULL " Else strNota.sDSC_COMPLEMENTO_TRANS = "'" + strNota.sDSC_COMPLEMENTO_TRANS.Replace("'", "''") + "'"
            If strNota.sDSC_ENDERECO_TRANS Is Nothing OrElse strNota.sDSC_ENDERECO_TRANS = String.Empty Then strNota.sDSC_ENDERECO_TRANS = " NULL " Else strNota.sDSC_ENDERECO_TRANS = "'" + strNota.sDSC_ENDERECO_TRANS.Replace("'", "''") + "'"
            If strNota.sDSC_FANTASIA_TRANS Is Nothing OrElse strNota.sDSC_FANTASIA_TRANS = String.Empty Then strNota.sDSC_FANTASIA_TRANS = " NULL " Else strNota.sDSC_FANTASIA_TRANS = "'" + strNota.sDSC_FANTASIA_TRANS.Replace("'", "''") + "'"
            If strNota.sDSC_INSCRICAO_TRANS Is Nothing OrElse strNota.sDSC_INSCRICAO_TRANS = String.Empty Then strNota.sDSC_INSCRICAO_TRANS = " NULL " Else strNota.sDSC_INSCRICAO_TRANS = "'" + strNota.sDSC_INSCRICAO_TRANS.Replace("'", "''") + "'"
            If strNota.sDSC_MARCA_TRANS Is Nothing OrElse strNota.sDSC_MARCA_TRANS = String.Empty Then strNota.sDSC_MARCA_TRANS = " NULL " Else strNota.sDSC_MARCA_TRANS = "'" + strNota.sDSC_MARCA_TRANS.Replace("'", "''") + "'"
            If strNota.sDSC_MUNICIPIO_TRANS Is Nothing OrElse strNota.sDSC_MUNICIPIO_TRANS = String.Empty Then strNota.sDSC_MUNICIPIO_TRANS = " NULL " Else strNota.sDSC_MUNICIPIO_TRANS = "'" + strNota.sDSC_MUNICIPIO_TRANS.Replace("'", "''") + "'"
            ' Date and time fields are passed on as quoted text and are not parsed here. SQL
            ' Server therefore has to be able to convert whatever format the caller put in the
            ' string to the column's type, while an empty string stores NULL.
            If strNota.sDTA_EMISSAO Is Nothing OrElse strNota.sDTA_EMISSAO = String.Empty Then strNota.sDTA_EMISSAO = " NULL " Else strNota.sDTA_EMISSAO = "'" + strNota.sDTA_EMISSAO.Replace("'", "''") + "'"
            If strNota.sDTA_HRA_NOTA Is Nothing OrElse strNota.sDTA_HRA_NOTA = String.Empty Then strNota.sDTA_HRA_NOTA = " NULL " Else strNota.sDTA_HRA_NOTA = "'" + strNota.sDTA_HRA_NOTA.Replace("'", "''") + "'"
            ' Here the last-change date comes from the caller's value. InsertOrcamentos instead
            ' fills its DTA_ULT_ALTERACAO from the server clock.
            If strNota.sDTA_ULT_ALTERACAO Is Nothing OrElse strNota.sDTA_ULT_ALTERACAO = String.Empty Then strNota.sDTA_ULT_ALTERACAO = " NULL " Else strNota.sDTA_ULT_ALTERACAO = "'" + strNota.sDTA_ULT_ALTERACAO.Replace("'", "''") + "'"
            If strNota.sDTA_VENCIMENTO Is Nothing OrElse strNota.sDTA_VENCIMENTO = String.Empty Then strNota.sDTA_VENCIMENTO = " NULL " Else strNota.sDTA_VENCIMENTO = "'" + strNota.sDTA_VENCIMENTO.Replace("'", "''") + "'"
            If strNota.sFLAG_RELACIONA Is Nothing OrElse strNota.sFLAG_RELACIONA = String.Empty Then strNota.sFLAG_RELACIONA = " NULL " Else strNota.sFLAG_RELACIONA = "'" + strNota.sFLAG_RELACIONA.Replace("'", "''") + "'"
            If strNota.sFLAG_SITUACAO Is Nothing OrElse strNota.sFLAG_SITUACAO = String.Empty Then strNota.sFLAG_SITUACAO = " NULL " Else strNota.sFLAG_SITUACAO = "'" + strNota.sFLAG_SITUACAO.Replace("'", "''") + "'"
            If strNota.sKEY_ELETRONICA Is Nothing OrElse strNota.sKEY_ELETRONICA = String.Empty Then strNota.sKEY_ELETRONICA = " NULL " Else strNota.sKEY_ELETRONICA = "'" + strNota.sKEY_ELETRONICA.Replace("'", "''") + "'"
            If strNota.sKEY_VALIDACAO Is Nothing OrElse strNota.sKEY_VALIDACAO = String.Empty Then strNota.sKEY_VALIDACAO = " NULL " Else strNota.sKEY_VALIDACAO = "'" + strNota.sKEY_VALIDACAO.Replace("'", "''") + "'"
            If strNota.sNRO_CEP Is Nothing OrElse strNota.sNRO_CEP = String.Empty Then strNota.sNRO_CEP = " NULL " Else strNota.sNRO_CEP = "'" + strNota.sNRO_CEP.Replace("'", "''") + "'"
            If strNota.sNRO_CFOP Is Nothing OrElse strNota.sNRO_CFOP = String.Empty Then strNota.sNRO_CFOP = " NULL " Else strNota.sNRO_CFOP = "'" + strNota.sNRO_CFOP.Replace("'", "''") + "'"
            ' NRO_CNPJ follows the same rule as COD_RELACIONA: both Nothing and an empty string
            ' produce '', so this column never gets NULL from this method.
            If strNota.sNRO_CNPJ Is Nothing Then strNota.sNRO_CNPJ = "''" Else strNota.sNRO_CNPJ = "'" + strNota.sNRO_CNPJ.Replace("'", "''") + "'"
            If strNota.sNRO_CNPJ_TRANS Is Nothing OrElse strNota.sNRO_CNPJ_TRANS = String.Empty Then strNota.sNRO_CNPJ_TRANS = " NULL " Else strNota.sNRO_CNPJ_TRANS = "'" + strNota.sNRO_CNPJ_TRANS.Replace("'", "''") + "'"
            If strNota.sNRO_FONE_TRANS Is Nothing OrElse strNota.sNRO_FONE_TRANS = String.Empty Then strNota.sNRO_FONE_TRANS = " NULL " Else strNota.sNRO_FONE_TRANS = "'" + strNota.sNRO_FONE_TRANS.Replace("'", "''") + "'"
            If strNota.sNRO_MODELO Is Nothing OrElse strNota.sNRO_MODELO = String.Empty Then strNota.sNRO_MODELO = " NULL " Else strNota.sNRO_MODELO = "'" + strNota.sNRO_MODELO.Replace("'", "''") + "'"
            If strNota.sNRO_NOTA Is Nothing OrElse strNota.sNRO_NOTA = String.Empty Then strNota.sNRO_NOTA = " NULL " Else strNota.sNRO_NOTA = "'" + strNota.sNRO_NOTA.Replace("'", "''") + "'"
            If strNota.sNRO_SERIE Is Nothing OrElse strNota.sNRO_SERIE = String.Empty Then strNota.sNRO_SERIE = " NULL " Else strNota.sNRO_SERIE = "'" + strNota.sNRO_SERIE.Replace("'", "''") + "'"
            If strNota.sNRO_SSERIE Is Nothing OrElse strNota.sNRO_SSERIE = String.Empty Then strNota.sNRO_SSERIE = " NULL " Else strNota.sNRO_SSERIE = "'" + strNota.sNRO_SSERIE.Replace("'", "''") + "'"
            If strNota.sNRO_TRANS Is Nothing OrElse strNota.sNRO_TRANS = String.Empty Then strNota.sNRO_TRANS = " NULL " Else strNota.sNRO_TRANS = "'" + strNota.sNRO_TRANS.Replace("'", "''") + "'"
            If strNota.sPLC_VEICULO Is Nothing OrElse strNota.sPLC_VEICULO = String.Empty Then strNota.sPLC_VEICULO = " NULL " Else strNota.sPLC_VEICULO = "'" + strNota.sPLC_VEICULO.Replace("'", "''") + "'"
            If strNota.sUF_ENDERECO Is Nothing OrElse strNota.sUF_ENDERECO = String.Empty Then strNota.sUF_ENDERECO = " NULL " Else strNota.sUF_ENDERECO = "'" + strNota.sUF_ENDERECO.Replace("'", "''") + "'"
            If strNota.sUF_NOTA Is Nothing OrElse strNota.sUF_NOTA = String.Empty Then strNota.sUF_NOTA = " NULL " Else strNota.sUF_NOTA = "'" + strNota.sUF_NOTA.Replace("'", "''") + "'"
            ' The fields not handled above are numeric. Integer fields (iIDE_PEDIDO, iNRO_PERIODO,
            ' iQTA_PARCELA) are joined to the text unchanged, and the d-prefixed fields are
            ' formatted inline in the statement below.
            If strNota.sUF_TRANS Is Nothing OrElse strNota.sUF_TRANS = String.Empty Then strNota.sUF_TRANS = " NULL " Else strNota.sUF_TRANS = "'" + strNota.sUF_TRANS.Replace("'", "''") + "'"

            ' The VALUES list is positional: each entry must stay at the same index as its column
            ' name in the column list. The formatting lines above run in another order, which does
            ' not matter, but reordering only one of the two lists would put values into the wrong
            ' columns. Each d-prefixed field goes through ToString and then has commas replaced by
            ' dots. Under a decimal-comma culture 1234.5 prints as 1234,5, which SQL would read as
            ' two separate values; the replace turns it back into 1234.5. vbCrLf only splits the
            ' text into readable lines.
            Return " INSERT INTO TB_NOTA( " & vbCrLf &
                   " COD_LOJA, " & vbCrLf &
                   " COD_RELACIONA, " & vbCrLf &
                   " COD_FRETE, " & vbCrLf &
                   " COD_MAQ, " & vbCrLf &
                   " DSC_ADICIONAL, " & vbCrLf &
                   " DSC_BAIRRO, " & vbCrLf &
                   " DSC_COMPLEMENTO_TRANS, " & vbCrLf &
                   " DSC_ENDERECO_TRANS, " & vbCrLf &
                   " DSC_FANTASIA_TRANS, " & vbCrLf &
                   " DSC_INSCRICAO_TRANS, " & vbCrLf &
                   " DSC_MARCA_TRANS, " & vbCrLf &
                   " DSC_MUNICIPIO_TRANS, " & vbCrLf &
                   " DTA_EMISSAO, " & vbCrLf &
                   " DTA_HRA_NOTA, " & vbCrLf &
                   " DTA_VENCIMENTO, " & vbCrLf &
                   " FLAG_SITUACAO, " & vbCrLf &
                   " FLAG_RELACIONA, " & vbCrLf &
                   " IDE_PEDIDO, " & vbCrLf &
                   " KEY_ELETRONICA, " & vbCrLf &
                   " KEY_VALIDACAO, " & vbCrLf &
                   " NRO_CEP, " & vbCrLf &
                   " NRO_CFOP, " & vbCrLf &
                   " NRO_CNPJ, " & vbCrLf &
                   " NRO_CNPJ_TRANS, " & vbCrLf &
                   " NRO_FONE_TRANS, " & vbCrLf &
                   " NRO_MODELO, " & vbCrLf &
                   " NRO_NOTA, " & vbCrLf &
                   " NRO_PERIODO, " & vbCrLf &
                   " NRO_SERIE, " & vbCrLf &
                   " NRO_SSERIE, " & vbCrLf &
                   " NRO_TRANS, " & vbCrLf &
                   " PLC_VEICULO, " & vbCrLf &
                   " QTA_PRODUTO, " & vbCrLf &
                   " QTA_ITENS, " & vbCrLf &
                   " QTA_PARCELA, " & vbCrLf &
                   " QTA_TRANS, " & vbCrLf &
                   " QTA_PESO_LIQUIDO, " & vbCrLf &
                   " QTA_PESO_BRUTO, " & vbCrLf &
                   " UF_NOTA, " & vbCrLf &
                   " UF_TRANS, " & vbCrLf &
                   " UF_ENDERECO, " & vbCrLf &
                   " VLR_BASE, " & vbCrLf &
                   " VLR_BASE_RETIDA, " & vbCrLf &
                   " VLR_BRUTO, " & vbCrLf &
                   " VLR_DESCONTO, " & vbCrLf &
                   " VLR_DESPESAS, " & vbCrLf &
                   " VLR_FRETE, " & vbCrLf &
                   " VLR_FRETE_TRANS, " & vbCrLf &
                   " VLR_LIQUIDO, " & vbCrLf &
                   " VLR_ICMS, " & vbCrLf &
                   " VLR_ISENTO, " & vbCrLf &
                   " VLR_NOTA, " & vbCrLf &
                   " VLR_OUTROS, " & vbCrLf &
                   " VLR_PARCELA, " & vbCrLf &
                   " VLR_REPASSE, " & vbCrLf &
                   " VLR_SUBSTITUICAO, " & vbCrLf &
                   " VLR_SEGU, " & vbCrLf &
                   " VLR_SUBSTITUIDO, " & vbCrLf &
                   " COD_USUARIO_SISTEMA, " & vbCrLf &
                   " DTA_ULT_ALTERACAO, " & vbCrLf &
                   " VLR_DESCONTO_GERAL, " & vbCrLf &
                   " VLR_IPI) " & vbCrLf &
                   " VALUES( " & vbCrLf &
                   strNota.sCOD_LOJA & ", " & vbCrLf &
                   strNota.sCOD_RELACIONA & ", " & vbCrLf &
                   strNota.sCOD_FRETE & ", " & vbCrLf &
                   strNota.sCOD_MAQ & ", " & vbCrLf &
                   strNota.sDSC_ADICIONAL & ", " & vbCrLf &
                   strNota.sDSC_BAIRRO & ", " & vbCrLf &
                   strNota.sDSC_COMPLEMENTO_TRANS & ", " & vbCrLf &
                   strNota.sDSC_ENDERECO_TRANS & ", " & vbCrLf &
                   strNota.sDSC_FANTASIA_TRANS & ", " & vbCrLf &
                   strNota.sDSC_INSCRICAO_TRANS & ", " & vbCrLf &
                   strNota.sDSC_MARCA_TRANS & ", " & vbCrLf &
                   strNota.sDSC_MUNICIPIO_TRANS & ", " & vbCrLf &
                   strNota.sDTA_EMISSAO & ", " & vbCrLf &
                   strNota.sDTA_HRA_NOTA & ", " & vbCrLf &
                   strNota.sDTA_VENCIMENTO & ", " & vbCrLf &
                   strNota.sFLAG_SITUACAO & ", " & vbCrLf &
                   strNota.sFLAG_RELACIONA & ", " & vbCrLf &
                   strNota.iIDE_PEDIDO & ", " & vbCrLf &
                   strNota.sKEY_ELETRONICA & ", " & vbCrLf &
                   strNota.sKEY_VALIDACAO & ", " & vbCrLf &
                   strNota.sNRO_CEP & ", " & vbCrLf &
                   strNota.sNRO_CFOP & ", " & vbCrLf &
                   strNota.sNRO_CNPJ & ", " & vbCrLf &
                   strNota.sNRO_CNPJ_TRANS & ", " & vbCrLf &
                   strNota.sNRO_FONE_TRANS & ", " & vbCrLf &
                   strNota.sNRO_MODELO & ", " & vbCrLf &
                   strNota.sNRO_NOTA & ", " & vbCrLf &
                   strNota.iNRO_PERIODO & ", " & vbCrLf &
                   strNota.sNRO_SERIE & ", " & vbCrLf &
                   strNota.sNRO_SSERIE & ", " & vbCrLf &
                   strNota.sNRO_TRANS & ", " & vbCrLf &
                   strNota.sPLC_VEICULO & ", " & vbCrLf &
                   strNota.dQTA_PRODUTO.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dQTA_ITENS.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.iQTA_PARCELA & ", " & vbCrLf &
                   strNota.dQTA_TRANS.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dQTA_PESO_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dQTA_PESO_BRUTO.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.sUF_NOTA & ", " & vbCrLf &
                   strNota.sUF_TRANS & ", " & vbCrLf &
                   strNota.sUF_ENDERECO & ", " & vbCrLf &
                   strNota.dVLR_BASE.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_BASE_RETIDA.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_BRUTO.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_DESCONTO.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_DESPESAS.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_FRETE.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_FRETE_TRANS.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_ICMS.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_ISENTO.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_NOTA.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_OUTROS.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_PARCELA.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_REPASSE.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_SEGU.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_SUBSTITUIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.sCOD_USUARIO_SISTEMA & ", " & vbCrLf &
                   strNota.sDTA_ULT_ALTERACAO & ", " & vbCrLf &
                   strNota.dVLR_DESCONTO_GERAL.ToString.Replace(",", ".") & ", " & vbCrLf &
                   strNota.dVLR_IPI.ToString.Replace(",", ".") & ") " & vbCrLf

        Catch ex As Exception
            ' The new exception carries the text "InserirNota - ", a line break and the original
            ' message, so the message alone shows which builder failed.
            Throw New Exception("InserirNota - " & vbCrLf & ex.Message)
        End Try

    End Function


  ''' <summary>
  ''' Builds, without running it, a batch that inserts one TB_ORCAMENTOS row unless a row with the
  ''' same budget number, store and calendar day already exists. This method has no Try block, so
  ''' any exception reaches the caller unchanged.
  ''' </summary>
  Public Shared Function InsertOrcamentos(ByVal strOrc As ClassEstrutura.TB_ORCAMENTOS) As String

    ' Uses the same literal rules as InserirNota, except that the bare NULL is written without
    ' surrounding spaces. Missing or empty text becomes NULL; anything else is quoted with
    ' apostrophes doubled, so A'B becomes 'A''B'.
    If strOrc.sCOD_ATENDENTE Is Nothing OrElse strOrc.sCOD_ATENDENTE = String.Empty Then strOrc.sCOD_ATENDENTE = "NULL" Else strOrc.sCOD_ATENDENTE = "'" & strOrc.sCOD_ATENDENTE.Replace("'", "''") & "'"
    If strOrc.sCOD_CLIENTE Is Nothing OrElse strOrc.sCOD_CLIENTE = String.Empty Then strOrc.sCOD_CLIENTE = "NULL" Else strOrc.sCOD_CLIENTE = "'" & strOrc.sCOD_CLIENTE.Replace("'", "") & "'"
    If strOrc.sCOD_DEPENDENTE Is Nothing OrElse strOrc.sCOD_DEPENDENTE = String.Empty Then strOrc.sCOD_DEPENDENTE = "NULL" Else strOrc.sCOD_DEPENDENTE = "'" & strOrc.sCOD_DEPENDENTE.Replace("'", "''") & "'"
    If strOrc.sCOD_ENTREGADOR Is Nothing OrElse strOrc.sCOD_ENTREGADOR = String.Empty Then strOrc.sCOD_ENTREGADOR = "NULL" Else strOrc.sCOD_ENTREGADOR = "'" & strOrc.sCOD_ENTREGADOR.Replace("'", "''") & "'"
    If strOrc.sCOD_LOJA Is Nothing OrElse strOrc.sCOD_LOJA = String.Empty Then strOrc.sCOD_LOJA = "NULL" Else strOrc.sCOD_LOJA = "'" & strOrc.sCOD_LOJA.Replace("'", "''") & "'"
    If strOrc.sCOD_TERMINAL Is Nothing OrElse strOrc.sCOD_TERMINAL = String.Empty Then strOrc.sCOD_TERMINAL = "NULL" Else strOrc.sCOD_TERMINAL = "'" & strOrc.sCOD_TERMINAL.Replace("'", "''") & "'"
    ' This quoting has to happen before the statement is built. The duplicate check below strips
    ' the quotes off this value again and takes its first eight characters, so the text is
    ' expected to begin with the date in yyyyMMdd form to match the CONVERT style 112 it is
    ' compared with.
    If strOrc.sDTA_ORCAMENTO Is Nothing OrElse strOrc.sDTA_ORCAMENTO = String.Empty Then strOrc.sDTA_ORCAMENTO = "NULL" Else strOrc.sDTA_ORCAMENTO = "'" & strOrc.sDTA_ORCAMENTO.Replace("'", "''") & "'"
    If strOrc.sDTA_ULT_ALTERACAO Is Nothing OrElse strOrc.sDTA_ULT_ALTERACAO = String.Empty Then strOrc.sDTA_ULT_ALTERACAO = "NULL" Else strOrc.sDTA_ULT_ALTERACAO = "'" & strOrc.sDTA_ULT_ALTERACAO.Replace("'", "''") & "'"
    ' NRO_ORCAMENTO and COD_LOJA are each used twice, in the guard and in the VALUES list, so the
    ' same quoted form serves both places. If either is empty it becomes NULL, and under the
    ' default ANSI_NULLS setting an equality test with NULL matches no row, so the guard lets the
    ' insert run.
    If strOrc.sNRO_ORCAMENTO Is Nothing OrElse strOrc.sNRO_ORCAMENTO = String.Empty Then strOrc.sNRO_ORCAMENTO = "NULL" Else strOrc.sNRO_ORCAMENTO = "'" & strOrc.sNRO_ORCAMENTO.Replace("'", "''") & "'"
    If strOrc.sSTS_ORCAMENTO Is Nothing OrElse strOrc.sSTS_ORCAMENTO = String.Empty Then strOrc.sSTS_ORCAMENTO = "NULL" Else strOrc.sSTS_ORCAMENTO = "'" & strOrc.sSTS_ORCAMENTO.Replace("'", "''") & "'"
    If strOrc.sTIP_PAGAMENTO Is Nothing OrElse strOrc.sTIP_PAGAMENTO = String.Empty Then strOrc.sTIP_PAGAMENTO = "NULL" Else strOrc.sTIP_PAGAMENTO = "'" & strOrc.sTIP_PAGAMENTO.Replace("'", "''") & "'"
    If strOrc.sCOD_TIPO_DESCONTO Is Nothing OrElse strOrc.sCOD_TIPO_DESCONTO = String.Empty Then strOrc.sCOD_TIPO_DESCONTO = "NULL" Else strOrc.sCOD_TIPO_DESCONTO = "'" & strOrc.sCOD_TIPO_DESCONTO.Replace("'", "''") & "'"
    If strOrc.sDSC_ARQUIVO Is Nothing OrElse strOrc.sDSC_ARQUIVO = String.Empty Then strOrc.sDSC_ARQUIVO = "NULL" Else strOrc.sDSC_ARQUIVO = "'" & strOrc.sDSC_ARQUIVO.Replace("'", "") & "'"
    If strOrc.sNRO_PEDIDO Is Nothing OrElse strOrc.sNRO_PEDIDO = String.Empty Then strOrc.sNRO_PEDIDO = "NULL" Else strOrc.sNRO_PEDIDO = "'" & strOrc.sNRO_PEDIDO.Replace("'", "''") & "'"
    If strOrc.sFLG_EXPEDICAO Is Nothing OrElse strOrc.sFLG_EXPEDICAO = String.Empty Then strOrc.sFLG_EXPEDICAO = "NULL" Else strOrc.sFLG_EXPEDICAO = "'" & strOrc.sFLG_EXPEDICAO.Replace("'", "''") & "'"
    ' The guard matches on NRO_ORCAMENTO, COD_LOJA and the day part of DTA_ORCAMENTO.
    ' CONVERT(VARCHAR, ..., 112) renders the stored date as yyyyMMdd text, so two budgets with the
    ' same number and store on the same day but at different times count as the same budget. The
    ' second one is then skipped without any error. DTA_ULT_ALTERACAO is filled by GETDATE(), the
    ' server clock at execution time, and not by a value taken from strOrc. As in InserirNota, the
    ' value list is positional, and decimal fields have commas turned into dots.
    Dim strSql As String = _
         " IF NOT EXISTS(SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS  " & vbCrLf &
         " 								   WHERE  " & vbCrLf &
         " 								   NRO_ORCAMENTO = " & strOrc.sNRO_ORCAMENTO & "AND  " & vbCrLf &
         " 								   CONVERT(VARCHAR,DTA_ORCAMENTO,112) = '" & strOrc.sDTA_ORCAMENTO.Replace("'", "").Substring(0, 8) & "' AND  " & vbCrLf &
         " 								   COD_LOJA = " & strOrc.sCOD_LOJA & ") " & vbCrLf &
         " BEGIN " & vbCrLf &
         " 		INSERT INTO TB_ORCAMENTOS( " & vbCrLf &
         " 					NRO_ORCAMENTO, " & vbCrLf &
         " 					DTA_ORCAMENTO, " & vbCrLf &
         " 					COD_LOJA, " & vbCrLf &
         " 					STS_ORCAMENTO, " & vbCrLf &
         " 					COD_ATENDENTE, " & vbCrLf &
         " 					VLR_ORCAMENTO, " & vbCrLf &
         " 					VLR_TROCA, " & vbCrLf &
         " 					PER_DESCONTO, " & vbCrLf &
         " 					PER_SERVICO, " & vbCrLf &
         " 					DTA_ULT_ALTERACAO, " & vbCrLf &
         " 					VLR_TROCO, " & vbCrLf &
         " 					COD_ENTREGADOR, " & vbCrLf &
         " 					COD_TERMINAL, " & vbCrLf &
         " 					TIP_PAGAMENTO, " & vbCrLf &
         " 					COD_CLIENTE, " & vbCrLf &
         " 					COD_DEPENDENTE, " & vbCrLf &
         "              COD_TIPO_DESCONTO, " & vbCrLf &
         "              DSC_ARQUIVO, " & vbCrLf &
         "              NRO_PEDIDO, " & vbCrLf &
         "              FLG_EXPEDICAO) " & vbCrLf &
         " 					VALUES( " & vbCrLf &
         " 					" & strOrc.sNRO_ORCAMENTO & ", " & vbCrLf &
         " 					" & strOrc.sDTA_ORCAMENTO & ", " & vbCrLf &
         " 					" & strOrc.sCOD_LOJA & ", " & vbCrLf &
         " 					" & strOrc.sSTS_ORCAMENTO & ", " & vbCrLf &
         " 					" & strOrc.sCOD_ATENDENTE & ", " & vbCrLf &
         " 					" & strOrc.dVLR_ORCAMENTO.ToString.Replace(",", ".") & ", " & vbCrLf &
         " 					" & strOrc.dVLR_TROCA.ToString.Replace(",", ".") & ", " & vbCrLf &
         " 					" & strOrc.dPER_DESCONTO.ToString.Replace(",", ".") & ", " & vbCrLf &
         " 					" & strOrc.dPER_SERVICO.ToString.Replace(",", ".") & ", " & vbCrLf &
         " 					 GETDATE() , " & vbCrLf &
         " 					" & strOrc.dVLR_TROCO.ToString.Replace(",", ".") & ", " & vbCrLf &
         " 					" & strOrc.sCOD_ENTREGADOR & ", " & vbCrLf &
         " 					" & strOrc.sCOD_TERMINAL & ", " & vbCrLf &
         " 					" & strOrc.sTIP_PAGAMENTO & ", " & vbCrLf &
         " 					" & strOrc.sCOD_CLIENTE & ", " & vbCrLf &
         " 					" & strOrc.sCOD_DEPENDENTE & ", " & vbCrLf &
         "              " & strOrc.sCOD_TIPO_DESCONTO & ", " & vbCrLf &
         "              " & strOrc.sDSC_ARQUIVO & ", " & vbCrLf &
         "              " & strOrc.sNRO_PEDIDO & ", " & vbCrLf &
         "              " & strOrc.sFLG_EXPEDICAO & " ) " & vbCrLf &
         "  " & vbCrLf &
         " END " & vbCrLf

    ' The caller gets the whole IF ... BEGIN ... END batch as one string. It must be sent as a
    ' single command, because splitting it would separate the insert from the guard that protects
    ' it.
    Return strSql

  End Function


End Class
