' Builds, without running it, the text of one SQL INSERT into TB_NOTA from the fields of a TB_NOTA
' record. InserirNota first rewrites the string fields of the record into SQL literals. Each
' becomes either an unquoted NULL or a single-quoted value with its quotes doubled. It then joins
' those literals, the numeric fields and a server-side getdate() against a fixed column list. The
' caller gets the statement as a string and must execute it itself. A failure while building it
' comes back as a new exception whose message starts with the method name.
Imports System.Data.SqlClient
Imports Apoio
Imports TorneRia
Imports AlmeVik
Imports Conexao

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

#Region "Notas Fiscais"
    ''' <summary>
    ''' Shared, so it reads no form state and everything it emits comes from strNota. The string
    ''' fields of strNota are reassigned during the call. After the conversion blocks each one holds
    ''' SQL text rather than the raw value, and the concatenation at the end relies on that.
    ''' </summary>
    Public Shared Function InserirNota(ByVal strNota As frmEnviar.TB_NOTA) As String
        ' Every conversion and the final concatenation sit inside this Try, so a failure anywhere
        ' reaches the Catch below. One such failure is strNota being Nothing.
        Try

            ' This is the rule for most string fields: Nothing or an empty string becomes the
            ' keyword NULL, and anything else becomes a quoted literal with each single quote
            ' doubled.
            If strNota.sCOD_FRETE Is Nothing OrElse strNota.sCOD_FRETE = String.Empty Then
                ' The surrounding spaces only keep the keyword apart from neighbouring text. In
                ' VALUES it is followed by ", ", so the spaces do not change the statement.
                strNota.sCOD_FRETE = " NULL "
            Else
                ' Doubling the quotes keeps a value from closing the literal early. For example,
                ' A'B becomes 'A''B'.
                strNota.sCOD_FRETE = "'" + strNota.sCOD_FRETE.Replace("'", "''") + "'"
            End If

            ' COD_LOJA uses the same null-or-empty rule, and its literal is the first entry in
            ' VALUES, matching COD_LOJA as the first column.
            If strNota.sCOD_LOJA Is Nothing OrElse strNota.sCOD_LOJA = String.Empty Then
                strNota.sCOD_LOJA = " NULL "
            Else
                strNota.sCOD_LOJA = "'" + strNota.sCOD_LOJA.Replace("'", "''") + "'"
            End If

            ' None of these blocks trims the value. A single space therefore counts as non-empty
            ' and is stored as ' ' instead of NULL.
            If strNota.sCOD_MAQ Is Nothing OrElse strNota.sCOD_MAQ = String.Empty Then
                strNota.sCOD_MAQ = " NULL "
            Else
                strNota.sCOD_MAQ = "'" + strNota.sCOD_MAQ.Replace("'", "''") + "'"
            End If

            ' Unlike most fields, only Nothing is tested here. Nothing becomes the empty literal
            ' '', and an empty string also ends up as '' through the Else branch. So COD_RELACIONA
            ' never receives NULL from this method.
            If strNota.sCOD_RELACIONA Is Nothing Then
                strNota.sCOD_RELACIONA = "''"
            Else
                strNota.sCOD_RELACIONA = "'" + strNota.sCOD_RELACIONA.Replace("'", "''") + "'"
            End If

            ' COD_USUARIO_SISTEMA is converted here but sits near the end of VALUES, just before
            ' getdate(). The position of each value follows the column list, not the order of
            ' these blocks.
            If strNota.sCOD_USUARIO_SISTEMA Is Nothing OrElse strNota.sCOD_USUARIO_SISTEMA = String.Empty Then
                strNota.sCOD_USUARIO_SISTEMA = " NULL "
            Else
                strNota.sCOD_USUARIO_SISTEMA = "'" + strNota.sCOD_USUARIO_SISTEMA.Replace("'", "''") + "'"
            End If


            ' The descriptive fields below follow the general rule, so a missing text goes in as
            ' NULL rather than as an empty string.
            If strNota.sDSC_ADICIONAL Is Nothing OrElse strNota.sDSC_ADICIONAL = String.Empty Then
                strNota.sDSC_ADICIONAL = " NULL "
            Else
                strNota.sDSC_ADICIONAL = "'" + strNota.sDSC_ADICIONAL.Replace("'", "''") + "'"
            End If

            If strNota.sDSC_BAIRRO Is Nothing OrElse strNota.sDSC_BAIRRO = String.Empty Then
                strNota.sDSC_BAIRRO = " NULL "
            Else
                strNota.sDSC_BAIRRO = "'" + strNota.sDSC_BAIRRO.Replace("'", "''") + "'"
            End If

            If strNota.sDSC_COMPLEMENTO_TRANS Is Nothing OrElse strNota.sDSC_COMPLEMENTO_TRANS = String.Empty Then
                strNota.sDSC_COMPLEMENTO_TRANS = " NULL "
            Else
                strNota.sDSC_COMPLEMENTO_TRANS = "'" + strNota.sDSC_COMPLEMENTO_TRANS.Replace("'", "''") + "'"
            End If

            ' The carrier address parts are converted independently. Any subset of them may end up
            ' NULL, and nothing checks that they are filled together.
            If strNota.sDSC_ENDERECO_TRANS Is Nothing OrElse strNota.sDSC_ENDERECO_TRANS = String.Empty Then
                strNota.sDSC_ENDERECO_TRANS = " NULL "
            Else
                strNota.sDSC_ENDERECO_TRANS = "'" + strNota.sDSC_ENDERECO_TRANS.Replace("'", "''") + "'"
            End If

            If strNota.sDSC_FANTASIA_TRANS Is Nothing OrElse strNota.sDSC_FANTASIA_TRANS = String.Empty Then
                strNota.sDSC_FANTASIA_TRANS = " NULL "
            Else
                strNota.sDSC_FANTASIA_TRANS = "'" + strNota.sDSC_FANTASIA_TRANS.Replace("'", "''") + "'"
            End If

            If strNota.sDSC_INSCRICAO_TRANS Is Nothing OrElse strNota.sDSC_INSCRICAO_TRANS = String.Empty Then
                strNota.sDSC_INSCRICAO_TRANS = " NULL "
            Else
                strNota.sDSC_INSCRICAO_TRANS = "'" + strNota.sDSC_INSCRICAO_TRANS.Replace("'", "''") + "'"
            End If

            If strNota.sDSC_MARCA_TRANS Is Nothing OrElse strNota.sDSC_MARCA_TRANS = String.Empty Then
                strNota.sDSC_MARCA_TRANS = " NULL "
            Else
                strNota.sDSC_MARCA_TRANS = "'" + strNota.sDSC_MARCA_TRANS.Replace("'", "''") + "'"
            End If

            If strNota.sDSC_MUNICIPIO_TRANS Is Nothing OrElse strNota.sDSC_MUNICIPIO_TRANS = String.Empty Then
                strNota.sDSC_MUNICIPIO_TRANS = " NULL "
            Else
                strNota.sDSC_MUNICIPIO_TRANS = "'" + strNota.sDSC_MUNICIPIO_TRANS.Replace("'", "''") + "'"
            End If

            ' Dates arrive as text and are neither parsed nor reformatted here. The string goes
            ' verbatim between quotes, so the database has to interpret whatever format the caller
            ' produced.
            If strNota.sDTA_EMISSAO Is Nothing OrElse strNota.sDTA_EMISSAO = String.Empty Then
                strNota.sDTA_EMISSAO = " NULL "
            Else
                strNota.sDTA_EMISSAO = "'" + strNota.sDTA_EMISSAO.Replace("'", "''") + "'"
            End If

            If strNota.sDTA_HRA_NOTA Is Nothing OrElse strNota.sDTA_HRA_NOTA = String.Empty Then
                strNota.sDTA_HRA_NOTA = " NULL "
            Else
                strNota.sDTA_HRA_NOTA = "'" + strNota.sDTA_HRA_NOTA.Replace("'", "''") + "'"
            End If

            If strNota.sDTA_ULT_ALTERACAO Is Nothing OrElse strNota.sDTA_ULT_ALTERACAO = String.Empty Then
                strNota.sDTA_ULT_ALTERACAO = " NULL "
            Else
                strNota.sDTA_ULT_ALTERACAO = "'" + strNota.sDTA_ULT_ALTERACAO.Replace("'", "''") + "'"
            End If

            If strNota.sDTA_VENCIMENTO Is Nothing OrElse strNota.sDTA_VENCIMENTO = String.Empty Then
                strNota.sDTA_VENCIMENTO = " NULL "
            Else
                strNota.sDTA_VENCIMENTO = "'" + strNota.sDTA_VENCIMENTO.Replace("'", "''") + "'"
            End If


            ' Flags use the same rule, so an empty flag is stored as NULL and not as a blank
            ' character.
            If strNota.sFLAG_RELACIONA Is Nothing OrElse strNota.sFLAG_RELACIONA = String.Empty Then
                strNota.sFLAG_RELACIONA = " NULL "
            Else
                strNota.sFLAG_RELACIONA = "'" + strNota.sFLAG_RELACIONA.Replace("'", "''") + "'"
            End If

            If strNota.sFLAG_SITUACAO Is Nothing OrElse strNota.sFLAG_SITUACAO = String.Empty Then
                strNota.sFLAG_SITUACAO = " NULL "
            Else
                strNota.sFLAG_SITUACAO = "'" + strNota.sFLAG_SITUACAO.Replace("'", "''") + "'"
            End If


            ' The key fields are spliced exactly as given, with no trimming or length check.
            ' Leading or trailing spaces therefore reach the database inside the quotes.
            If strNota.sKEY_ELETRONICA Is Nothing OrElse strNota.sKEY_ELETRONICA = String.Empty Then
                strNota.sKEY_ELETRONICA = " NULL "
            Else
                strNota.sKEY_ELETRONICA = "'" + strNota.sKEY_ELETRONICA.Replace("'", "''") + "'"
            End If

            If strNota.sKEY_VALIDACAO Is Nothing OrElse strNota.sKEY_VALIDACAO = String.Empty Then
                strNota.sKEY_VALIDACAO = " NULL "
            Else
                strNota.sKEY_VALIDACAO = "'" + strNota.sKEY_VALIDACAO.Replace("'", "''") + "'"
            End If

            ' Codes such as NRO_CEP and NRO_CFOP stay quoted strings, and nothing here checks that
            ' they contain only digits.
            If strNota.sNRO_CEP Is Nothing OrElse strNota.sNRO_CEP = String.Empty Then
                strNota.sNRO_CEP = " NULL "
            Else
                strNota.sNRO_CEP = "'" + strNota.sNRO_CEP.Replace("'", "''") + "'"
            End If

            If strNota.sNRO_CFOP Is Nothing OrElse strNota.sNRO_CFOP = String.Empty Then
                strNota.sNRO_CFOP = " NULL "
            Else
                strNota.sNRO_CFOP = "'" + strNota.sNRO_CFOP.Replace("'", "''") + "'"
            End If

            ' Like COD_RELACIONA, NRO_CNPJ tests only Nothing, so a missing value becomes '' and
            ' never NULL. Every other string block in this method maps an empty value to NULL.
            If strNota.sNRO_CNPJ Is Nothing Then
                strNota.sNRO_CNPJ = "''"
            Else
                strNota.sNRO_CNPJ = "'" + strNota.sNRO_CNPJ.Replace("'", "''") + "'"
            End If

            ' Unlike NRO_CNPJ just above, NRO_CNPJ_TRANS does map an empty string to NULL.
            If strNota.sNRO_CNPJ_TRANS Is Nothing OrElse strNota.sNRO_CNPJ_TRANS = String.Empty Then
                strNota.sNRO_CNPJ_TRANS = " NULL "
            Else
                strNota.sNRO_CNPJ_TRANS = "'" + strNota.sNRO_CNPJ_TRANS.Replace("'", "''") + "'"
            End If

            If strNota.sNRO_FONE_TRANS Is Nothing OrElse strNota.sNRO_FONE_TRANS = String.Empty Then
                strNota.sNRO_FONE_TRANS = " NULL "
            Else
                strNota.sNRO_FONE_TRANS = "'" + strNota.sNRO_FONE_TRANS.Replace("'", "''") + "'"
            End If

            If strNota.sNRO_MODELO Is Nothing OrElse strNota.sNRO_MODELO = String.Empty Then
                strNota.sNRO_MODELO = " NULL "
            Else
                strNota.sNRO_MODELO = "'" + strNota.sNRO_MODELO.Replace("'", "''") + "'"
            End If


            ' NRO_NOTA follows the general rule, so an empty note number produces NULL in the
            ' statement.
            If strNota.sNRO_NOTA Is Nothing OrElse strNota.sNRO_NOTA = String.Empty Then
                strNota.sNRO_NOTA = " NULL "
            Else
                strNota.sNRO_NOTA = "'" + strNota.sNRO_NOTA.Replace("'", "''") + "'"
            End If


            If strNota.sNRO_SERIE Is Nothing OrElse strNota.sNRO_SERIE = String.Empty Then
                strNota.sNRO_SERIE = " NULL "
            Else
                strNota.sNRO_SERIE = "'" + strNota.sNRO_SERIE.Replace("'", "''") + "'"
            End If

            If strNota.sNRO_SSERIE Is Nothing OrElse strNota.sNRO_SSERIE = String.Empty Then
                strNota.sNRO_SSERIE = " NULL "
            Else
                strNota.sNRO_SSERIE = "'" + strNota.sNRO_SSERIE.Replace("'", "''") + "'"
            End If

            If strNota.sNRO_TRANS Is Nothing OrElse strNota.sNRO_TRANS = String.Empty Then
                strNota.sNRO_TRANS = " NULL "
            Else
                strNota.sNRO_TRANS = "'" + strNota.sNRO_TRANS.Replace("'", "''") + "'"
            End If

            If strNota.sPLC_VEICULO Is Nothing OrElse strNota.sPLC_VEICULO = String.Empty Then
                strNota.sPLC_VEICULO = " NULL "
            Else
                strNota.sPLC_VEICULO = "'" + strNota.sPLC_VEICULO.Replace("'", "''") + "'"
            End If

            ' The three UF fields appear in VALUES in the order UF_NOTA, UF_TRANS, UF_ENDERECO,
            ' which differs from the order of these blocks.
            If strNota.sUF_ENDERECO Is Nothing OrElse strNota.sUF_ENDERECO = String.Empty Then
                strNota.sUF_ENDERECO = " NULL "
            Else
                strNota.sUF_ENDERECO = "'" + strNota.sUF_ENDERECO.Replace("'", "''") + "'"
            End If

            If strNota.sUF_NOTA Is Nothing OrElse strNota.sUF_NOTA = String.Empty Then
                strNota.sUF_NOTA = " NULL "
            Else
                strNota.sUF_NOTA = "'" + strNota.sUF_NOTA.Replace("'", "''") + "'"
            End If

            ' After this last block, every string field used in VALUES holds SQL text. Reading
            ' these fields as raw values after this point would return the quoted form.
            If strNota.sUF_TRANS Is Nothing OrElse strNota.sUF_TRANS = String.Empty Then
                strNota.sUF_TRANS = " NULL "
            Else
                strNota.sUF_TRANS = "'" + strNota.sUF_TRANS.Replace("'", "''") + "'"
            End If


            ' Values are matched to columns by position only. Adding a column means adding it to
            ' both lists at the same place. The integer fields iIDE_PEDIDO, iNRO_PERIODO and
            ' iQTA_PARCELA are concatenated bare. Each decimal field is turned to text in the
            ' current culture and has its comma replaced by a point, so 1234,5 becomes 1234.5.
            ' DTA_ULT_ALTERACAO receives getdate(), the database server's current date and time.
            ' The vbCrLf breaks only make the text readable.
            Return _
                " INSERT INTO TB_NOTA( " & vbCrLf _
                & " COD_LOJA, " & vbCrLf _
                & " COD_RELACIONA, " & vbCrLf _
                & " COD_FRETE, " & vbCrLf _
                & " COD_MAQ, " & vbCrLf _
                & " DSC_ADICIONAL, " & vbCrLf _
                & " DSC_BAIRRO, " & vbCrLf _
                & " DSC_COMPLEMENTO_TRANS, " & vbCrLf _
                & " DSC_ENDERECO_TRANS, " & vbCrLf _
                & " DSC_FANTASIA_TRANS, " & vbCrLf _
                & " DSC_INSCRICAO_TRANS, " & vbCrLf _
                & " DSC_MARCA_TRANS, " & vbCrLf _
                & " DSC_MUNICIPIO_TRANS, " & vbCrLf _
                & " DTA_EMISSAO, " & vbCrLf _
                & " DTA_HRA_NOTA, " & vbCrLf _
                & " DTA_VENCIMENTO, " & vbCrLf _
                & " FLAG_SITUACAO, " & vbCrLf _
                & " FLAG_RELACIONA, " & vbCrLf _
                & " IDE_PEDIDO, " & vbCrLf _
                & " KEY_ELETRONICA, " & vbCrLf _
                & " KEY_VALIDACAO, " & vbCrLf _
                & " NRO_CEP, " & vbCrLf _
                & " NRO_CFOP, " & vbCrLf _
                & " NRO_CNPJ, " & vbCrLf _
                & " NRO_CNPJ_TRANS, " & vbCrLf _
                & " NRO_FONE_TRANS, " & vbCrLf _
                & " NRO_MODELO, " & vbCrLf _
                & " NRO_NOTA, " & vbCrLf _
                & " NRO_PERIODO, " & vbCrLf _
                & " NRO_SERIE, " & vbCrLf _
                & " NRO_SSERIE, " & vbCrLf _
                & " NRO_TRANS, " & vbCrLf _
                & " PLC_VEICULO, " & vbCrLf _
                & " QTA_PRODUTO, " & vbCrLf _
                & " QTA_ITENS, " & vbCrLf _
                & " QTA_PARCELA, " & vbCrLf _
                & " QTA_TRANS, " & vbCrLf _
                & " QTA_PESO_LIQUIDO, " & vbCrLf _
                & " QTA_PESO_BRUTO, " & vbCrLf _
                & " UF_NOTA, " & vbCrLf _
                & " UF_TRANS, " & vbCrLf _
                & " UF_ENDERECO, " & vbCrLf _
                & " VLR_BASE, " & vbCrLf _
                & " VLR_BASE_RETIDA, " & vbCrLf _
                & " VLR_BRUTO, " & vbCrLf _
                & " VLR_DESCONTO, " & vbCrLf _
                & " VLR_DESPESAS, " & vbCrLf _
                & " VLR_FRETE, " & vbCrLf _
                & " VLR_FRETE_TRANS, " & vbCrLf _
                & " VLR_LIQUIDO, " & vbCrLf _
                & " VLR_ICMS, " & vbCrLf _
                & " VLR_ISENTO, " & vbCrLf _
                & " VLR_NOTA, " & vbCrLf _
                & " VLR_OUTROS, " & vbCrLf _
                & " VLR_PARCELA, " & vbCrLf _
                & " VLR_REPASSE, " & vbCrLf _
                & " VLR_SUBSTITUICAO, " & vbCrLf _
                & " VLR_SEGU, " & vbCrLf _
                & " VLR_SUBSTITUIDO, " & vbCrLf _
                & " COD_USUARIO_SISTEMA, " & vbCrLf _
                & " DTA_ULT_ALTERACAO, " & vbCrLf _
                & " VLR_DESCONTO_GERAL, " & vbCrLf _
                & " VLR_IPI) " & vbCrLf _
                & " VALUES( " & vbCrLf _
                & strNota.sCOD_LOJA & ", " & vbCrLf _
                & strNota.sCOD_RELACIONA & ", " & vbCrLf _
                & strNota.sCOD_FRETE & ", " & vbCrLf _
                & strNota.sCOD_MAQ & ", " & vbCrLf _
                & strNota.sDSC_ADICIONAL & ", " & vbCrLf _
                & strNota.sDSC_BAIRRO & ", " & vbCrLf _
                & strNota.sDSC_COMPLEMENTO_TRANS & ", " & vbCrLf _
                & strNota.sDSC_ENDERECO_TRANS & ", " & vbCrLf _
                & strNota.sDSC_FANTASIA_TRANS & ", " & vbCrLf _
                & strNota.sDSC_INSCRICAO_TRANS & ", " & vbCrLf _
                & strNota.sDSC_MARCA_TRANS & ", " & vbCrLf _
                & strNota.sDSC_MUNICIPIO_TRANS & ", " & vbCrLf _
                & strNota.sDTA_EMISSAO & ", " & vbCrLf _
                & strNota.sDTA_HRA_NOTA & ", " & vbCrLf _
                & strNota.sDTA_VENCIMENTO & ", " & vbCrLf _
                & strNota.sFLAG_SITUACAO & ", " & vbCrLf _
                & strNota.sFLAG_RELACIONA & ", " & vbCrLf _
                & strNota.iIDE_PEDIDO & ", " & vbCrLf _
                & strNota.sKEY_ELETRONICA & ", " & vbCrLf _
                & strNota.sKEY_VALIDACAO & ", " & vbCrLf _
                & strNota.sNRO_CEP & ", " & vbCrLf _
                & strNota.sNRO_CFOP & ", " & vbCrLf _
                & strNota.sNRO_CNPJ & ", " & vbCrLf _
                & strNota.sNRO_CNPJ_TRANS & ", " & vbCrLf _
                & strNota.sNRO_FONE_TRANS & ", " & vbCrLf _
                & strNota.sNRO_MODELO & ", " & vbCrLf _
                & strNota.sNRO_NOTA & ", " & vbCrLf _
                & strNota.iNRO_PERIODO & ", " & vbCrLf _
                & strNota.sNRO_SERIE & ", " & vbCrLf _
                & strNota.sNRO_SSERIE & ", " & vbCrLf _
                & strNota.sNRO_TRANS & ", " & vbCrLf _
                & strNota.sPLC_VEICULO & ", " & vbCrLf _
                & strNota.dQTA_PRODUTO.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dQTA_ITENS.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.iQTA_PARCELA & ", " & vbCrLf _
                & strNota.dQTA_TRANS.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dQTA_PESO_LIQUIDO.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dQTA_PESO_BRUTO.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.sUF_NOTA & ", " & vbCrLf _
                & strNota.sUF_TRANS & ", " & vbCrLf _
                & strNota.sUF_ENDERECO & ", " & vbCrLf _
                & strNota.dVLR_BASE.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_BASE_RETIDA.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_BRUTO.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_DESCONTO.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_DESPESAS.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_FRETE.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_FRETE_TRANS.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_LIQUIDO.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_ICMS.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_ISENTO.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_NOTA.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_OUTROS.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_PARCELA.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_REPASSE.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_SUBSTITUICAO.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_SEGU.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_SUBSTITUIDO.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.sCOD_USUARIO_SISTEMA & ", " & vbCrLf _
                & "getdate()" & ", " & vbCrLf _
                & strNota.dVLR_DESCONTO_GERAL.ToString().Replace(",", ".") & ", " & vbCrLf _
                & strNota.dVLR_IPI.ToString().Replace(",", ".") & ") " & vbCrLf
        Catch ex As Exception
            ' The new exception carries only the method name and the original message. The
            ' original exception type and stack trace are not passed on to the caller.
            Throw New Exception("InserirNota - " & vbCrLf & ex.Message)
        End Try
    End Function
#End Region
End Class
