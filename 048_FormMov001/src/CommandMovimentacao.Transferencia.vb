' Builds the SQL text for a transfer note but does not run it: one INSERT into TB_NOTA for the
' header, then one INSERT into TB_ITENS_MOVIMENTACAO for each product line, all joined into one
' string. First, every text field of the note, the customer, the store and each product is
' rewritten in place as a SQL literal. That literal is either a quoted string with its apostrophes
' doubled or the bare word NULL. The INSERT text then splices those fields in as they are, and
' writes numbers with a dot as the decimal mark whatever the current culture. The caller gets the
' whole batch back and must run it.
Imports System.Data.SqlClient
Imports Almevik

Partial Public Class CommandMovimentacao

    ''' <summary>
    ''' strLoja supplies only its code, which becomes COD_LOJA in both tables and in the item
    ''' subquery. strCliente supplies the destination's code, bairro, CEP, CNPJ and UF. strNota
    ''' carries the header strings and totals. The order of strProduto sets each line's sequence
    ''' number. The conversions assign the quoted text back to the same members, so after the call
    ''' those members hold SQL literals rather than the raw values.
    ''' </summary>
    Public Shared Function InsertTransfNota(ByVal strNota As Nota, ByVal strCliente As ClassNota.Nota.NotaCliente, ByVal strLoja As ClassNota.Nota.NotaCliente, ByVal strProduto() As ClassNota.Nota.NotaProduto) As String
        ' Holds the header INSERT once it is fully built. Each item INSERT is then appended after
        ' it, in array order, separated only by line breaks.
        Dim strRetorno As String
        ' Stays empty when strProduto has no elements, so the header's NRO_CFOP is then written as
        ' a quoted empty value.
        Dim sCFOP As String = String.Empty

        Try

            ' Each note string becomes a finished SQL literal: a value such as it's turns into
            ' 'it''s', with outer quotes added and the inner apostrophe doubled, while Nothing
            ' becomes the unquoted word NULL. The quotes are now part of the field, so the VALUES
            ' lists below concatenate these fields without adding quotes of their own. An empty
            ' string is not Nothing, so it becomes '' rather than NULL.
            If strNota.sCOD_FRETE IsNot Nothing Then strNota.sCOD_FRETE = "'" & strNota.sCOD_FRETE.Replace("'", "''") & "'" Else strNota.sCOD_FRETE = "NULL"
            If strNota.sDTA_EMISSAO IsNot Nothing Then strNota.sDTA_EMISSAO = "'" & strNota.sDTA_EMISSAO.Replace("'", "''") & "'" Else strNota.sDTA_EMISSAO = "NULL"
            ' Besides DTA_HRA_NOTA in the header, this converted value is reused as
            ' DTA_MOVIMENTACAO in every item row. It is plain text, so whatever date format the
            ' caller put in the string is what the statement carries.
            If strNota.sDTA_HRA_NOTA IsNot Nothing Then strNota.sDTA_HRA_NOTA = "'" & strNota.sDTA_HRA_NOTA.Replace("'", "''") & "'" Else strNota.sDTA_HRA_NOTA = "NULL"
            If strNota.sDTA_VENCIMENTO IsNot Nothing Then strNota.sDTA_VENCIMENTO = "'" & strNota.sDTA_VENCIMENTO.Replace("'", "''") & "'" Else strNota.sDTA_VENCIMENTO = "NULL"
            If strNota.sFLAG_RELACIONA IsNot Nothing Then strNota.sFLAG_RELACIONA = "'" & strNota.sFLAG_RELACIONA.Replace("'", "''") & "'" Else strNota.sFLAG_RELACIONA = "NULL"
            If strNota.sFLAG_SITUACAO IsNot Nothing Then strNota.sFLAG_SITUACAO = "'" & strNota.sFLAG_SITUACAO.Replace("'", "''") & "'" Else strNota.sFLAG_SITUACAO = "NULL"
            If strNota.sKEY_ELETRONICA IsNot Nothing Then strNota.sKEY_ELETRONICA = "'" & strNota.sKEY_ELETRONICA.Replace("'", "''") & "'" Else strNota.sKEY_ELETRONICA = "NULL"
            If strNota.sKEY_VALIDACAO IsNot Nothing Then strNota.sKEY_VALIDACAO = "'" & strNota.sKEY_VALIDACAO.Replace("'", "''") & "'" Else strNota.sKEY_VALIDACAO = "NULL"
            If strNota.sNRO_CFOP IsNot Nothing Then strNota.sNRO_CFOP = "'" & strNota.sNRO_CFOP.Replace("'", "''") & "'" Else strNota.sNRO_CFOP = "NULL"
            If strNota.sDSC_ADICIONAL IsNot Nothing Then strNota.sDSC_ADICIONAL = "'" & strNota.sDSC_ADICIONAL.Replace("'", "''") & "'" Else strNota.sDSC_ADICIONAL = "NULL"
            If strNota.sNRO_MODELO IsNot Nothing Then strNota.sNRO_MODELO = "'" & strNota.sNRO_MODELO.Replace("'", "''") & "'" Else strNota.sNRO_MODELO = "NULL"
            ' The converted note number fills NRO_NOTA in the header and NRO_MOVIMENTACAO in every
            ' item row, so header and items share the same number literal.
            If strNota.sNRO_NOTA IsNot Nothing Then strNota.sNRO_NOTA = "'" & strNota.sNRO_NOTA.Replace("'", "''") & "'" Else strNota.sNRO_NOTA = "NULL"
            If strNota.sNRO_SERIE IsNot Nothing Then strNota.sNRO_SERIE = "'" & strNota.sNRO_SERIE.Replace("'", "''") & "'" Else strNota.sNRO_SERIE = "NULL"

            ' The customer fields get the same literal conversion. Of these, sCodCliente fills
            ' COD_RELACIONA, sBairro fills DSC_BAIRRO, sNroCep fills NRO_CEP and sUF fills UF_NOTA
            ' in the header. sNroCnpj goes into the header's NRO_CNPJ and is repeated in each item
            ' row as NRO_CGCPF.
            If strCliente.sBairro IsNot Nothing Then strCliente.sBairro = "'" & strCliente.sBairro.ToString.Replace("'", "''") & "'" Else strCliente.sBairro = "NULL"
            If strCliente.sCodCliente IsNot Nothing Then strCliente.sCodCliente = "'" & strCliente.sCodCliente.ToString.Replace("'", "''") & "'" Else strCliente.sCodCliente = "NULL"
            If strCliente.sComplemento IsNot Nothing Then strCliente.sComplemento = "'" & strCliente.sComplemento.ToString.Replace("'", "''") & "'" Else strCliente.sComplemento = "NULL"
            If strCliente.sDependente IsNot Nothing Then strCliente.sDependente = "'" & strCliente.sDependente.ToString.Replace("'", "''") & "'" Else strCliente.sDependente = "NULL"
            If strCliente.sDscEndereco IsNot Nothing Then strCliente.sDscEndereco = "'" & strCliente.sDscEndereco.ToString.Replace("'", "''") & "'" Else strCliente.sDscEndereco = "NULL"
            If strCliente.sDscEstadual IsNot Nothing Then strCliente.sDscEstadual = "'" & strCliente.sDscEstadual.ToString.Replace("'", "''") & "'" Else strCliente.sDscEstadual = "NULL"
            If strCliente.sDscRazao IsNot Nothing Then strCliente.sDscRazao = "'" & strCliente.sDscRazao.ToString.Replace("'", "''") & "'" Else strCliente.sDscRazao = "NULL"
            If strCliente.sEmail IsNot Nothing Then strCliente.sEmail = "'" & strCliente.sEmail.ToString.Replace("'", "''") & "'" Else strCliente.sEmail = "NULL"
            If strCliente.sFlagCliente IsNot Nothing Then strCliente.sFlagCliente = "'" & strCliente.sFlagCliente.ToString.Replace("'", "''") & "'" Else strCliente.sFlagCliente = "NULL"
            If strCliente.sMunicipio IsNot Nothing Then strCliente.sMunicipio = "'" & strCliente.sMunicipio.ToString.Replace("'", "''") & "'" Else strCliente.sMunicipio = "NULL"
            If strCliente.sNroCep IsNot Nothing Then strCliente.sNroCep = "'" & strCliente.sNroCep.ToString.Replace("'", "''") & "'" Else strCliente.sNroCep = "NULL"
            If strCliente.sNroCnpj IsNot Nothing Then strCliente.sNroCnpj = "'" & strCliente.sNroCnpj.ToString.Replace("'", "''") & "'" Else strCliente.sNroCnpj = "NULL"
            If strCliente.sNroDDD IsNot Nothing Then strCliente.sNroDDD = "'" & strCliente.sNroDDD.ToString.Replace("'", "''") & "'" Else strCliente.sNroDDD = "NULL"
            If strCliente.sNroImovel IsNot Nothing Then strCliente.sNroImovel = "'" & strCliente.sNroImovel.ToString.Replace("'", "''") & "'" Else strCliente.sNroImovel = "NULL"
            If strCliente.sNroTel IsNot Nothing Then strCliente.sNroTel = "'" & strCliente.sNroTel.ToString.Replace("'", "''") & "'" Else strCliente.sNroTel = "NULL"
            If strCliente.sUF IsNot Nothing Then strCliente.sUF = "'" & strCliente.sUF.ToString.Replace("'", "''") & "'" Else strCliente.sUF = "NULL"


            ' The store fields take the same conversion. Its sCodCliente is spliced into COD_LOJA
            ' of the header, COD_LOJA of each item and the WHERE clause of the FLAG_CONTROLE
            ' subquery, so it must be converted before any of those strings are built. If it was
            ' Nothing, those places receive NULL, and the subquery's COD_LOJA = NULL test matches
            ' no row under default ANSI null handling.
            If strLoja.sBairro IsNot Nothing Then strLoja.sBairro = "'" & strLoja.sBairro.ToString.Replace("'", "''") & "'" Else strLoja.sBairro = "NULL"
            If strLoja.sCodCliente IsNot Nothing Then strLoja.sCodCliente = "'" & strLoja.sCodCliente.ToString.Replace("'", "''") & "'" Else strLoja.sCodCliente = "NULL"
            If strLoja.sComplemento IsNot Nothing Then strLoja.sComplemento = "'" & strLoja.sComplemento.ToString.Replace("'", "''") & "'" Else strLoja.sComplemento = "NULL"
            If strLoja.sDependente IsNot Nothing Then strLoja.sDependente = "'" & strLoja.sDependente.ToString.Replace("'", "''") & "'" Else strLoja.sDependente = "NULL"
            If strLoja.sDscEndereco IsNot Nothing Then strLoja.sDscEndereco = "'" & strLoja.sDscEndereco.ToString.Replace("'", "''") & "'" Else strLoja.sDscEndereco = "NULL"
            If strLoja.sDscEstadual IsNot Nothing Then strLoja.sDscEstadual = "'" & strLoja.sDscEstadual.ToString.Replace("'", "''") & "'" Else strLoja.sDscEstadual = "NULL"
            If strLoja.sDscRazao IsNot Nothing Then strLoja.sDscRazao = "'" & strLoja.sDscRazao.ToString.Replace("'", "''") & "'" Else strLoja.sDscRazao = "NULL"
            If strLoja.sEmail IsNot Nothing Then strLoja.sEmail = "'" & strLoja.sEmail.ToString.Replace("'", "''") & "'" Else strLoja.sEmail = "NULL"
            If strLoja.sFlagCliente IsNot Nothing Then strLoja.sFlagCliente = "'" & strLoja.sFlagCliente.ToString.Replace("'", "''") & "'" Else strLoja.sFlagCliente = "NULL"
            If strLoja.sMunicipio IsNot Nothing Then strLoja.sMunicipio = "'" & strLoja.sMunicipio.ToString.Replace("'", "''") & "'" Else strLoja.sMunicipio = "NULL"
            If strLoja.sNroCep IsNot Nothing Then strLoja.sNroCep = "'" & strLoja.sNroCep.ToString.Replace("'", "''") & "'" Else strLoja.sNroCep = "NULL"
            If strLoja.sNroCnpj IsNot Nothing Then strLoja.sNroCnpj = "'" & strLoja.sNroCnpj.ToString.Replace("'", "''") & "'" Else strLoja.sNroCnpj = "NULL"
            If strLoja.sNroDDD IsNot Nothing Then strLoja.sNroDDD = "'" & strLoja.sNroDDD.ToString.Replace("'", "''") & "'" Else strLoja.sNroDDD = "NULL"
            If strLoja.sNroImovel IsNot Nothing Then strLoja.sNroImovel = "'" & strLoja.sNroImovel.ToString.Replace("'", "''") & "'" Else strLoja.sNroImovel = "NULL"
            If strLoja.sNroTel IsNot Nothing Then strLoja.sNroTel = "'" & strLoja.sNroTel.ToString.Replace("'", "''") & "'" Else strLoja.sNroTel = "NULL"
            If strLoja.sUF IsNot Nothing Then strLoja.sUF = "'" & strLoja.sUF.ToString.Replace("'", "''") & "'" Else strLoja.sUF = "NULL"

            ' The header's CFOP comes from the first product only. It is read here, before the
            ' loop turns sCfop into a quoted literal. If this moved after the loop, a raw 1234
            ' would already be '1234', and the header's own quoting would produce '''1234''',
            ' storing the apostrophes as part of the value.
            If strProduto.Length > 0 Then
                sCFOP = CStr(strProduto(0).sCfop)
            End If

            ' The VALUES list is positional: the Nth value fills the Nth column, so adding or
            ' removing a column means editing both lists at the same place. Columns the transfer
            ' does not supply get literals. COD_MAQ, IDE_PEDIDO and the carrier (..._TRANS) text,
            ' phone, CNPJ and UF fields get NULL. NRO_PERIODO, QTA_PARCELA, QTA_TRANS, both
            ' weights and VLR_FRETE_TRANS get 0. FLAG_SITUACAO is always 'F'. COD_USUARIO_SISTEMA
            ' is ProPublicas.sUser quoted on the spot, and DTA_ULT_ALTERACAO is the server's
            ' GETDATE().
            strRetorno = " INSERT INTO TB_NOTA( " & vbCrLf & _
            " COD_LOJA, " & vbCrLf & _
            " COD_RELACIONA, " & vbCrLf & _
            " COD_FRETE, " & vbCrLf & _
            " COD_MAQ, " & vbCrLf & _
            " DSC_ADICIONAL, " & vbCrLf & _
            " DSC_BAIRRO, " & vbCrLf & _
            " DSC_COMPLEMENTO_TRANS, " & vbCrLf & _
            " DSC_ENDERECO_TRANS, " & vbCrLf & _
            " DSC_FANTASIA_TRANS, " & vbCrLf & _
            " DSC_INSCRICAO_TRANS, " & vbCrLf & _
            " DSC_MARCA_TRANS, " & vbCrLf & _
            " DSC_MUNICIPIO_TRANS, " & vbCrLf & _
            " DTA_EMISSAO, " & vbCrLf & _
            " DTA_HRA_NOTA, " & vbCrLf & _
            " DTA_VENCIMENTO, " & vbCrLf & _
            " FLAG_SITUACAO, " & vbCrLf & _
            " FLAG_RELACIONA, " & vbCrLf & _
            " IDE_PEDIDO, " & vbCrLf & _
            " KEY_ELETRONICA, " & vbCrLf & _
            " KEY_VALIDACAO, " & vbCrLf & _
            " NRO_CEP, " & vbCrLf & _
            " NRO_CFOP, " & vbCrLf & _
            " NRO_CNPJ, " & vbCrLf & _
            " NRO_CNPJ_TRANS, " & vbCrLf & _
            " NRO_FONE_TRANS, " & vbCrLf & _
            " NRO_MODELO, " & vbCrLf & _
            " NRO_NOTA, " & vbCrLf & _
            " NRO_PERIODO, " & vbCrLf & _
            " NRO_SERIE, " & vbCrLf & _
            " NRO_SSERIE, " & vbCrLf & _
            " NRO_TRANS, " & vbCrLf & _
            " PLC_VEICULO, " & vbCrLf & _
            " QTA_PRODUTO, " & vbCrLf & _
            " QTA_ITENS, " & vbCrLf & _
            " QTA_PARCELA, " & vbCrLf & _
            " QTA_TRANS, " & vbCrLf & _
            " QTA_PESO_LIQUIDO, " & vbCrLf & _
            " QTA_PESO_BRUTO, " & vbCrLf & _
            " UF_NOTA, " & vbCrLf & _
            " UF_TRANS, " & vbCrLf & _
            " UF_ENDERECO, " & vbCrLf & _
            " VLR_BASE, " & vbCrLf & _
            " VLR_BASE_RETIDA, " & vbCrLf & _
            " VLR_BRUTO, " & vbCrLf & _
            " VLR_DESCONTO, " & vbCrLf & _
            " VLR_DESPESAS, " & vbCrLf & _
            " VLR_FRETE, " & vbCrLf & _
            " VLR_FRETE_TRANS, " & vbCrLf & _
            " VLR_LIQUIDO, " & vbCrLf & _
            " VLR_ICMS, " & vbCrLf & _
            " VLR_ISENTO, " & vbCrLf & _
            " VLR_NOTA, " & vbCrLf & _
            " VLR_OUTROS, " & vbCrLf & _
            " VLR_PARCELA, " & vbCrLf & _
            " VLR_REPASSE, " & vbCrLf & _
            " VLR_SUBSTITUICAO, " & vbCrLf & _
            " VLR_SEGU, " & vbCrLf & _
            " VLR_SUBSTITUIDO, " & vbCrLf & _
            " COD_USUARIO_SISTEMA, " & vbCrLf & _
            " DTA_ULT_ALTERACAO, " & vbCrLf & _
            " VLR_DESCONTO_GERAL, " & vbCrLf & _
            " VLR_IPI) " & vbCrLf & _
            " VALUES( " & vbCrLf & _
            strLoja.sCodCliente & "," & vbCrLf & _
            strCliente.sCodCliente & ", " & vbCrLf & _
            strNota.sCOD_FRETE & ", " & vbCrLf & _
            " NULL, " & vbCrLf & _
            strNota.sDSC_ADICIONAL & ", " & vbCrLf & _
            strCliente.sBairro & ", " & vbCrLf & _
            " NULL, " & vbCrLf & _
            " NULL, " & vbCrLf & _
            " NULL, " & vbCrLf & _
            " NULL, " & vbCrLf & _
            " NULL, " & vbCrLf & _
            " NULL, " & vbCrLf & _
            strNota.sDTA_EMISSAO & ", " & vbCrLf & _
            strNota.sDTA_HRA_NOTA & ", " & vbCrLf & _
            strNota.sDTA_VENCIMENTO & ", " & vbCrLf & _
            " 'F', " & vbCrLf & _
            strNota.sFLAG_RELACIONA & ", " & vbCrLf & _
            " NULL, " & vbCrLf & _
            strNota.sKEY_ELETRONICA & ", " & vbCrLf & _
            strNota.sKEY_VALIDACAO & ", " & vbCrLf & _
            strCliente.sNroCep & ", " & vbCrLf & _
            "'" & Replace(sCFOP, "'", "''") & "', " & vbCrLf & _
            strCliente.sNroCnpj & ", " & vbCrLf & _
            " NULL, " & vbCrLf & _
            " NULL, " & vbCrLf & _
            strNota.sNRO_MODELO & ", " & vbCrLf & _
            strNota.sNRO_NOTA & ", " & vbCrLf & _
            " 0, " & vbCrLf & _
            strNota.sNRO_SERIE & ", " & vbCrLf & _
            " NULL, " & vbCrLf & _
            " NULL, " & vbCrLf & _
            " NULL, " & vbCrLf & _
            strNota.dQTA_PRODUTO.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dQTA_ITENS.ToString.Replace(",", ".") & ", " & vbCrLf & _
            " 0, " & vbCrLf & _
            " 0, " & vbCrLf & _
            " 0, " & vbCrLf & _
            " 0, " & vbCrLf & _
            strCliente.sUF & ", " & vbCrLf & _
            " NULL , " & vbCrLf & _
            " NULL , " & vbCrLf & _
            strNota.dVLR_BASE.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_BASE_RETIDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_BRUTO.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_DESCONTO.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_DESPESAS.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_FRETE.ToString.Replace(",", ".") & ", " & vbCrLf & _
            " 0, " & vbCrLf & _
            strNota.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_ICMS.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_ISENTO.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_NOTA.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_OUTROS.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_PARCELA.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_REPASSE.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & " , " & vbCrLf & _
            strNota.dVLR_SEGU.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_SUBSTITUIDO.ToString.Replace(",", ".") & ", " & vbCrLf & _
            "'" & Replace(ProPublicas.sUser, "'", "''") & "', " & vbCrLf & _
            " GETDATE(), " & vbCrLf & _
            strNota.dVLR_DESCONTO_GERAL.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strNota.dVLR_IPI.ToString.Replace(",", ".") & " ) " & vbCrLf

            ' For an empty array the body never runs and the batch holds only the header INSERT.
            ' Otherwise there is exactly one item INSERT per element, in index order.
            For i As Integer = 0 To strProduto.Length - 1
                ' The With block targets the array element itself, so the conversions below change
                ' the caller's array. Passing the same array in again would quote its text fields
                ' a second time.
                With strProduto(i)

                    ' The same literal conversion as for the header is applied to each product. It
                    ' has to come before the item string below, because that string splices these
                    ' members in without adding quotes.
                    If .sCdCofins IsNot Nothing Then .sCdCofins = "'" & .sCdCofins.ToString.Replace("'", "''") & "'" Else .sCdCofins = "NULL"
                    If .sCdCrm IsNot Nothing Then .sCdCrm = "'" & .sCdCrm.ToString.Replace("'", "''") & "'" Else .sCdCrm = "NULL"
                    If .sCdOrigem IsNot Nothing Then .sCdOrigem = "'" & .sCdOrigem.ToString.Replace("'", "''") & "'" Else .sCdOrigem = "NULL"
                    If .sCdPis IsNot Nothing Then .sCdPis = "'" & .sCdPis.ToString.Replace("'", "''") & "'" Else .sCdPis = "NULL"
                    If .sCdRcta IsNot Nothing Then .sCdRcta = "'" & .sCdRcta.ToString.Replace("'", "''") & "'" Else .sCdRcta = "NULL"
                    If .sCdSecao IsNot Nothing Then .sCdSecao = "'" & .sCdSecao.ToString.Replace("'", "''") & "'" Else .sCdSecao = "NULL"
                    If .sCdUnidade IsNot Nothing Then .sCdUnidade = "'" & .sCdUnidade.ToString.Replace("'", "''") & "'" Else .sCdUnidade = "NULL"
                    If .sCdUsu IsNot Nothing Then .sCdUsu = "'" & .sCdUsu.ToString.Replace("'", "''") & "'" Else .sCdUsu = "NULL"
                    ' The quoted sCfop written here feeds the item's NRO_CFOP. The header already
                    ' took the first product's raw value before this loop.
                    If .sCfop IsNot Nothing Then .sCfop = "'" & .sCfop.ToString.Replace("'", "''") & "'" Else .sCfop = "NULL"
                    If .sCodBarra IsNot Nothing Then .sCodBarra = "'" & .sCodBarra.ToString.Replace("'", "''") & "'" Else .sCodBarra = "NULL"
                    If .sCodClassificacao IsNot Nothing Then .sCodClassificacao = "'" & .sCodClassificacao.ToString.Replace("'", "''") & "'" Else .sCodClassificacao = "NULL"
                    ' The converted product code is used twice: as COD_PRODUTO and inside the
                    ' FLAG_CONTROLE subquery's WHERE clause. If it was Nothing, both receive NULL,
                    ' and the subquery finds no row.
                    If .sCodProduto IsNot Nothing Then .sCodProduto = "'" & .sCodProduto.ToString.Replace("'", "''") & "'" Else .sCodProduto = "NULL"
                    If .sCodSituacao IsNot Nothing Then .sCodSituacao = "'" & .sCodSituacao.ToString.Replace("'", "''") & "'" Else .sCodSituacao = "NULL"
                    If .sCodTipoProduto IsNot Nothing Then .sCodTipoProduto = "'" & .sCodTipoProduto.ToString.Replace("'", "''") & "'" Else .sCodTipoProduto = "NULL"
                    If .sControle IsNot Nothing Then .sControle = "'" & .sControle.ToString.Replace("'", "''") & "'" Else .sControle = "NULL"
                    If .sDesVen IsNot Nothing Then .sDesVen = "'" & .sDesVen.ToString.Replace("'", "''") & "'" Else .sDesVen = "NULL"
                    If .sDscCfop IsNot Nothing Then .sDscCfop = "'" & .sDscCfop.ToString.Replace("'", "''") & "'" Else .sDscCfop = "NULL"
                    If .sDscClassificacao IsNot Nothing Then .sDscClassificacao = "'" & .sDscClassificacao.ToString.Replace("'", "''") & "'" Else .sDscClassificacao = "NULL"
                    If .sDscProduto IsNot Nothing Then .sDscProduto = "'" & .sDscProduto.ToString.Replace("'", "''") & "'" Else .sDscProduto = "NULL"
                    If .sDtFab IsNot Nothing Then .sDtFab = "'" & .sDtFab.ToString.Replace("'", "''") & "'" Else .sDtFab = "NULL"
                    If .sDtRcta IsNot Nothing Then .sDtRcta = "'" & .sDtRcta.ToString.Replace("'", "''") & "'" Else .sDtRcta = "NULL"
                    If .sDtVal IsNot Nothing Then .sDtVal = "'" & .sDtVal.ToString.Replace("'", "''") & "'" Else .sDtVal = "NULL"
                    If .sNroLote IsNot Nothing Then .sNroLote = "'" & .sNroLote.ToString.Replace("'", "''") & "'" Else .sNroLote = "NULL"
                    If .sNroVenda IsNot Nothing Then .sNroVenda = "'" & .sNroVenda.ToString.Replace("'", "''") & "'" Else .sNroVenda = "NULL"
                    If .sOperacao IsNot Nothing Then .sOperacao = "'" & .sOperacao.ToString.Replace("'", "''") & "'" Else .sOperacao = "NULL"
                    ' sTributado ends up in COD_TRIBUTACAO. Similarly, sCdUnidade fills
                    ' COD_UNIDADE, sCodSituacao fills COD_SITUACAO, sCdOrigem fills COD_ORIGEM,
                    ' sOperacao fills DSC_OPERACAO, and sCdPis and sCdCofins fill COD_PIS and
                    ' COD_COFINS.
                    If .sTributado IsNot Nothing Then .sTributado = "'" & .sTributado.ToString.Replace("'", "''") & "'" Else .sTributado = "NULL"

                    ' Values are again positional against the column list. IDE_SEQFIS is i + 1, so
                    ' the first product is 1. VLR_DESC_TOTAL is the sum of the three discounts
                    ' plus the cash discount: 1.5 + 2 + 0 + 0.5 gives 4.0, which a comma culture
                    ' prints as 4,0 and the Replace turns into 4.0. dVlPro fills VLR_ITEM,
                    ' VLR_LIQUIDO and VLR_BASE, and dQtde goes to QTD_PEDIDO. FLG_MOVIMENTACAO is
                    ' fixed at 'N', and FLG_PIS, FLG_COFINS and FLG_OPERACAO are fixed at 'E'.
                    ' FLG_CONTROLE is a scalar subquery on TB_PRODUTO_ESTOQUE for this store and
                    ' product. It yields NULL when no row matches and makes SQL Server raise an
                    ' error when more than one row does.
                    strRetorno = strRetorno & " INSERT INTO TB_ITENS_MOVIMENTACAO( " & vbCrLf & _
                    " COD_LOJA, " & vbCrLf & _
                    " COD_PRODUTO, " & vbCrLf & _
                    " NRO_MOVIMENTACAO, " & vbCrLf & _
                    " FLG_MOVIMENTACAO, " & vbCrLf & _
                    " DTA_MOVIMENTACAO, " & vbCrLf & _
                    " IDE_SEQFIS, " & vbCrLf & _
                    " DSC_PRODUTO, " & vbCrLf & _
                    " PER_DESC_1, " & vbCrLf & _
                    " PER_DESC_2, " & vbCrLf & _
                    " PER_DESC_3, " & vbCrLf & _
                    " VLR_DESC_1, " & vbCrLf & _
                    " VLR_DESC_2, " & vbCrLf & _
                    " VLR_DESC_3, " & vbCrLf & _
                    " VLR_DESC_CAIXA, " & vbCrLf & _
                    " VLR_DESC_TOTAL, " & vbCrLf & _
                    " COD_VENDEDOR, " & vbCrLf & _
                    " VLR_ITEM, " & vbCrLf & _
                    " VLR_LIQUIDO, " & vbCrLf & _
                    " QTD_ESTOQUE, " & vbCrLf & _
                    " QTD_ESTOQUE_ANTERIOR, " & vbCrLf & _
                    " NRO_CRM, " & vbCrLf & _
                    " COD_OCORRENCIA_ESTOQUE, " & vbCrLf & _
                    " FLG_PREMIO, " & vbCrLf & _
                    " STS_ITEM_MOVIMENTACAO, " & vbCrLf & _
                    " DIA_DURACAO, " & vbCrLf & _
                    " DTA_DURACAO, " & vbCrLf & _
                    " IDE_MAQUINA, " & vbCrLf & _
                    " VLR_PMU, " & vbCrLf & _
                    " VLR_COMPRA, " & vbCrLf & _
                    " QTD_EMBALAGEM, " & vbCrLf & _
                    " DSC_CLASSIFICACAO, " & vbCrLf & _
                    " NRO_CFOP, " & vbCrLf & _
                    " VLR_IPI, " & vbCrLf & _
                    " COD_TRIBUTACAO, " & vbCrLf & _
                    " COD_UNIDADE, " & vbCrLf & _
                    " COD_SITUACAO, " & vbCrLf & _
                    " PER_TRIBUTACAO, " & vbCrLf & _
                    " PER_SITUACAO, " & vbCrLf & _
                    " VLR_ICMS, " & vbCrLf & _
                    " COD_MVA, " & vbCrLf & _
                    " VLR_MVA, " & vbCrLf & _
                    " NRO_CGCPF, " & vbCrLf & _
                    " QTD_ATENDIDO, " & vbCrLf & _
                    " QTD_PEDIDO, " & vbCrLf & _
                    " QTD_RECEBIDO, " & vbCrLf & _
                    " COD_ORIGEM, " & vbCrLf & _
                    " FLG_CGCPF, " & vbCrLf & _
                    " DSC_OPERACAO, " & vbCrLf & _
                    " COD_PIS, " & vbCrLf & _
                    " FLG_PIS, " & vbCrLf & _
                    " COD_COFINS, " & vbCrLf & _
                    " FLG_COFINS, " & vbCrLf & _
                    " FLG_OPERACAO, " & vbCrLf & _
                    " VLR_BASE, " & vbCrLf & _
                    " VLR_SUBSTITUICAO, " & vbCrLf & _
                    " DTA_ULT_ALTERACAO, " & vbCrLf & _
                    " FLG_PRIMEIRO, " & vbCrLf & _
                    " FLG_CONTROLE, " & vbCrLf & _
                    " NRO_LOTE, " & vbCrLf & _
                    " COD_ADMINISTRADOR, " & vbCrLf & _
                    " FLG_KIT, " & vbCrLf & _
                    " VLR_TROCA) " & vbCrLf & _
                    " VALUES( " & vbCrLf & _
                    strLoja.sCodCliente & "," & vbCrLf & _
                    strProduto(i).sCodProduto & ", " & vbCrLf & _
                    strNota.sNRO_NOTA & ", " & vbCrLf & _
                    " 'N', " & vbCrLf & _
                    strNota.sDTA_HRA_NOTA & ", " & vbCrLf & _
                    i + 1 & ", " & vbCrLf & _
                    .sDscProduto & ", " & vbCrLf & _
                    "0, " & vbCrLf & _
                    "0, " & vbCrLf & _
                    "0, " & vbCrLf & _
                    .dDesc1.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    .dDesc2.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    .dDesc3.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    .dDescCx.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    Decimal.Add(Decimal.Add(Decimal.Add(.dDesc1, .dDesc2), .dDesc3), .dDescCx).ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    .dVlPro.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    .dVlPro.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " 0, " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    .dVlPmc.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    .dVlrCpa.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    .dEmbalagem.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    .sDscClassificacao & ", " & vbCrLf & _
                    .sCfop & ", " & vbCrLf & _
                    .dVlrIpi.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    .sTributado & ", " & vbCrLf & _
                    .sCdUnidade & ", " & vbCrLf & _
                    .sCodSituacao & ", " & vbCrLf & _
                    .dTributacao.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    .dSituacao.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " 0, " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " 0, " & vbCrLf & _
                    strCliente.sNroCnpj & ", " & vbCrLf & _
                    " 0, " & vbCrLf & _
                    .dQtde.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " 0, " & vbCrLf & _
                    .sCdOrigem & ", " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    .sOperacao & " , " & vbCrLf & _
                    .sCdPis & ", " & vbCrLf & _
                    " 'E', " & vbCrLf & _
                    .sCdCofins & ", " & vbCrLf & _
                    " 'E', " & vbCrLf & _
                    " 'E', " & vbCrLf & _
                    .dVlPro.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    .dSubs.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " GETDATE(), " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " (SELECT FLAG_CONTROLE FROM TB_PRODUTO_ESTOQUE " & _
                    " WHERE " & _
                    " COD_LOJA =" & strLoja.sCodCliente & _
                    " AND " & _
                    " COD_PRODUTO = " & .sCodProduto & "), " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " NULL, " & vbCrLf & _
                    " 0 ) " & vbCrLf
                End With
            Next
        Catch ex As Exception
            ' Any failure while the text is built, such as a missing argument object, leaves this
            ' method through the exception. No partial batch is ever returned.
            Throw ex
        End Try

        ' The result is a single string in which the header INSERT comes first and each item
        ' INSERT follows. The header must go in before the items if the database ties
        ' TB_ITENS_MOVIMENTACAO rows to the note.
        Return strRetorno
    End Function

End Class
