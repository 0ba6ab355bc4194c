' Builds the SQL text the conversion runs against the destination SQL Server tables. Every member
' is Shared and no state is kept between calls. Some builders return fixed INSERT templates with
' @-named placeholders, and whoever executes them must bind parameters with those exact names. The
' others write their arguments into the text as literals: they double single quotes through
' EscaparAspas and turn the culture's comma decimal separator into a dot. Several wrap the write
' in IF EXISTS or IF NOT EXISTS, so running the same batch twice for one key skips the row or
' updates it instead of inserting a duplicate.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Almevik.Auxiliar
Imports Conexao.Conexao
Imports Auxiliares.SQL


Partial Public Class CommandCnvsql

    Public Shared Function InsertForbas() As String

        Try

            ' The last column and the last placeholder carry no trailing comma. Add a comma to the
            ' old last item before appending, or the statement will not parse.
            Dim cText As String =
                      "INSERT INTO TB_FABRICANTE ( " + _
                      " COD_FABRICANTE, " + _
                      " DSC_FANTASIA, " + _
                      " COD_TIPO_FABRICANTE, " + _
                      " DSC_RAZAO, " + _
                      " COD_INTERNO, " + _
                      " DSC_ESPECIALISTA, " + _
                      " DDD_FAX, " + _
                      " NRO_FAX, " + _
                      " DDD_TELEFONE, " + _
                      " NRO_TELEFONE, " + _
                      " DDD_CELULAR, " + _
                      " NRO_CELULAR, " + _
                      " NRO_BANCO, " + _
                      " NRO_CONTA, " + _
                      " NRO_AGENCIA, " + _
                      " CNPJCPF, " + _
                      " INSCRICAO_ESTADUAL, " + _
                      " COD_ORGAO, " + _
                      " COD_ORGAOUF, " + _
                      " DSC_ENDERECO, " + _
                      " DSC_BAIRRO, " + _
                      " NRO_CEP, " + _
                      " DSC_MUNICIPIO, " + _
                      " UF, " + _
                      " DSC_EMAIL, " + _
                      " DSC_SITE, " + _
                      " STATUS_FABRICANTE, " + _
                      " FLAG_PRECO, " + _
                      " FLAG_SISTEMA_PRECO, " + _
                      " DSC_PRECO, " + _
                      " FLAG_PEDIDO, " + _
                      " FLAG_SISTEMA_PEDIDO, " + _
                      " DSC_PEDIDO_ENVIAR, " + _
                      " DSC_PEDIDO_RECEBER, " + _
                      " FLAG_NOTA, " + _
                      " DSC_NOTA, " + _
                      " FLAG_CONSIGNADO, " + _
                      " FLAG_SISTEMA_NOTA " + _
                      " ) Values ( " + _
                      " @CODFABRICANTE, " + _
                      " @DSCFANTASIA, " + _
                      " @CODTIPOFABRICANTE, " + _
                      " @DSCRAZAO, " + _
                      " @CODINTERNO, " + _
                      " @DSCESPECIALISTA, " + _
                      " @DDDFAX, " + _
                      " @NROFAX, " + _
                      " @DDDTELEFONE, " + _
                      " @NROTELEFONE, " + _
                      " @DDDCELULAR, " + _
                      " @NROCELULAR, " + _
                      " @NROBANCO, " + _
                      " @NROCONTA, " + _
                      " @NROAGENCIA, " + _
                      " @CNPJ, " + _
                      " @INSCRICAOESTADUAL, " + _
                      " @CODORGAO, " + _
                      " @CODORGAOUF, " + _
                      " @DSCENDERECO, " + _
                      " @DSCBAIRRO, " + _
                      " @NROCEP, " + _
                      " @DSCMUNICIPIO, " + _
                      " @CODUF, " + _
                      " @DSCEMAIL, " + _
                      " @DSCSITE, " + _
                      " @STATUSFABRICANTE, " + _
                      " @FLAGPRECO, " + _
                      " @FLAGSISTEMAPRECO, " + _
                      " @DSCPRECO, " + _
                      " @FLAGPEDIDO, " + _
                      " @FLAGSISTEMAPEDIDO, " + _
                      " @DSCPEDIDOENVIAR, " + _
                      " @DSCPEDIDORECEBER, " + _
                      " @FLAGNOTA, " + _
                      " @DSCNOTA, " + _
                      " @FLAGCONSIGNADO, " + _
                      " @FLAGSISTEMANOTA" + _
                      " ) "
            Return cText

        Catch ex As Exception
            ' Any failure yields an empty string instead of an exception, so callers must treat an
            ' empty result as "no command".
            Return String.Empty
        End Try

    End Function

    Public Shared Function InsertGrupo() As String
        Dim s As String

        s = " INSERT INTO TB_GRUPO( " + _
            " COD_GRUPO, " + _
            " DSC_GRUPO) " + _
            " VALUES( " + _
            " @CODGRUPO," + _
            " @DSCGRUPO)"

        Return s

    End Function

    ''' <summary>
    ''' Upserts a commission rate for one store, commission group and product line, writing every
    ''' value into the SQL text. The two decimals go through ToString in the current culture, and
    ''' any comma becomes a dot so SQL Server reads a numeric literal. For example, 12,5 under a
    ''' comma-decimal culture becomes 12.5. Default decimal formatting has no group separators, so
    ''' the only comma replaced is the decimal one.
    ''' </summary>
    Public Shared Function InsertGrupoComissaoLinha(sCOD_LOJA As String, sCOD_GRUPO_COMISSAO As String, sCOD_LINHA_PRODUTO As String, dVL_PERC_COMISSAO As Decimal, dPER_LIMITADOR As Decimal) As String
        Dim s As String

        ' The existence check and the UPDATE's WHERE use the same three keys, so the update
        ' touches exactly the row the check found. DTA_ULT_ALTERACAO is stamped with the server's
        ' GETDATE() in both branches. The UPDATE branch writes the two numbers inside quotes,
        ' which leaves their conversion to SQL Server.
        s = " IF NOT EXISTS(SELECT COD_LOJA FROM TB_GRUPO_COMISSAO_LINHA  " + vbCrLf + _
            " 							  WHERE  " + vbCrLf + _
            " 							  COD_LOJA = '" & EscaparAspas(sCOD_LOJA) & "' AND  " + vbCrLf + _
            " 							  COD_GRUPO_COMISSAO = '" & EscaparAspas(sCOD_GRUPO_COMISSAO) & "' AND  " + vbCrLf + _
            " 							  COD_LINHA_PRODUTO = '" & EscaparAspas(sCOD_LINHA_PRODUTO) & "') " + vbCrLf + _
            " BEGIN " + vbCrLf + _
            " 		INSERT INTO TB_GRUPO_COMISSAO_LINHA( " + vbCrLf + _
            " 					COD_GRUPO_COMISSAO,  " + vbCrLf + _
            " 					COD_LINHA_PRODUTO, " + vbCrLf + _
            " 					VL_PERC_COMISSAO, " + vbCrLf + _
            " 					PER_LIMITADOR, " + vbCrLf + _
            " 					COD_LOJA, " + vbCrLf + _
            " 					DTA_ULT_ALTERACAO) " + vbCrLf + _
            " 					VALUES( " + vbCrLf + _
            " 					'" & EscaparAspas(sCOD_GRUPO_COMISSAO) & "',  " + vbCrLf + _
            " 					'" & EscaparAspas(sCOD_LINHA_PRODUTO) & "', " + vbCrLf + _
            " 					" & dVL_PERC_COMISSAO.ToString.Replace(",", ".") & ", " + vbCrLf + _
            " 					" & dPER_LIMITADOR.ToString.Replace(",", ".") & ", " + vbCrLf + _
            " 					'" & EscaparAspas(sCOD_LOJA) & "', " + vbCrLf + _
            " 					GETDATE()) " + vbCrLf + _
            " END " + vbCrLf + _
            " ELSE " + vbCrLf + _
            " BEGIN " + vbCrLf + _
            " 		UPDATE TB_GRUPO_COMISSAO_LINHA SET " + vbCrLf + _
            " 			   VL_PERC_COMISSAO = '" & dVL_PERC_COMISSAO.ToString.Replace(",", ".") & "', " + vbCrLf + _
            " 		       PER_LIMITADOR = '" & dPER_LIMITADOR.ToString.Replace(",", ".") & "', " + vbCrLf + _
            " 			   DTA_ULT_ALTERACAO = GETDATE() " + vbCrLf + _
            " 		WHERE  " + vbCrLf + _
            " 		COD_LOJA = '" & EscaparAspas(sCOD_LOJA) & "' AND  " + vbCrLf + _
            " 		COD_GRUPO_COMISSAO = '" & EscaparAspas(sCOD_GRUPO_COMISSAO) & "' AND  " + vbCrLf + _
            " 		COD_LINHA_PRODUTO = '" & EscaparAspas(sCOD_LINHA_PRODUTO) & "' " + vbCrLf + _
            " END " + vbCrLf

        ' The returned batch is one IF/ELSE block separated by CRLFs, and it must run as a single
        ' command so the check and the write see the same data.
        Return s
    End Function


    ''' <summary>
    ''' A template for TB_INTER_ESTADUAL. DTA_ULT_ALTERACAO comes from GETDATE() on the server, so
    ''' the caller binds only the five @-parameters.
    ''' </summary>
    Public Shared Function InsertIcms() As String

        Try

            Dim cText As String = " INSERT INTO TB_INTER_ESTADUAL ( " + _
                                  " COD_INTER_ESTADUAL, " + _
                                  " DSC_INTER_ESTADUAL, " + _
                                  " PER_ALIQUOTA, " + _
                                  " FLAG_INTER_ESTADUAL, " + _
                                  " COD_LOJA, " + _
                                  " DTA_ULT_ALTERACAO" + _
                                  ") " + _
                                  " VALUES ( " + _
                                  " @CODINTERESTADUAL, " + _
                                  " @DSCINTERESTADUAL, " + _
                                  " @PERALIQUOTA, " + _
                                  " @FLAGINTERESTADUAL, " + _
                                  " @CODLOJA, " + _
                                  " GETDATE()" + _
                                  ") "

            Return cText
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds one conditional INSERT for a movement item, with every argument written into the
    ''' text. The row is written only when the product exists in TB_PRODUTO_BASICO and no item
    ''' already matches the same movement number, day, store, product, movement flag and CPF/CNPJ.
    ''' Calling it again for the same item therefore adds nothing.
    ''' </summary>
    Public Shared Function InsertItens(sNroMov As String, sDtMov As String, sCodLoja As String, sCodProd As String, sFlgMov As String, sFlgOper As String, dQtdPed As Decimal, dVlItem As Decimal, sFlgFirst As String, sFlgControl As String, sNrCgcpf As String, sCodRelaciona As String, sFlgRel As String, sDscProduto As String) As String

        Dim s As String

        Try

            ' sDtMov.Substring(0, 8) needs at least eight characters in yyyyMMdd order, because
            ' CONVERT style 112 renders the stored date as yyyymmdd. For example, "202401151030"
            ' is compared as "20240115". A string shorter than eight characters throws
            ' ArgumentOutOfRangeException, which the Catch turns into an empty result.
            s = "IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '" & EscaparAspas(sCodProd) & "') AND " & vbCrLf & _
                "   NOT EXISTS(SELECT NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO  " + vbCrLf + _
                "									  WHERE  " + vbCrLf + _
                "									  NRO_MOVIMENTACAO = '" & EscaparAspas(sNroMov) & "' AND  " + vbCrLf + _
                "									  CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & EscaparAspas(sDtMov.Substring(0, 8)) & "' AND  " + vbCrLf + _
                "									  COD_LOJA = '" & EscaparAspas(sCodLoja) & "' AND  " + vbCrLf + _
                "									  COD_PRODUTO = '" & EscaparAspas(sCodProd) & "' AND  " + vbCrLf + _
                "									  FLG_MOVIMENTACAO = '" & EscaparAspas(sFlgMov) & "' AND " + vbCrLf + _
                "                             NRO_CGCPF = '" & EscaparAspas(sNrCgcpf) & "') " + vbCrLf + _
                "BEGIN " + vbCrLf + _
                "		INSERT INTO TB_ITENS_MOVIMENTACAO( " + vbCrLf + _
                "					COD_LOJA, " + vbCrLf + _
                "					NRO_MOVIMENTACAO, " + vbCrLf + _
                "					DTA_MOVIMENTACAO, " + vbCrLf + _
                "					COD_PRODUTO, " + vbCrLf + _
                "               DSC_PRODUTO, " + vbCrLf + _
                "					FLG_MOVIMENTACAO, " + vbCrLf + _
                "					QTD_PEDIDO, " + vbCrLf + _
                "					VLR_ITEM, " + vbCrLf + _
                "					VLR_COMPRA, " + vbCrLf + _
                "					VLR_LIQUIDO, " + vbCrLf + _
                "					FLG_OPERACAO, " + vbCrLf + _
                "					FLG_PRIMEIRO, " + vbCrLf + _
                "					FLG_CONTROLE, " + vbCrLf + _
                "					DTA_ULT_ALTERACAO, " + vbCrLf + _
                "					DSC_OPERACAO, " + vbCrLf + _
                "               IDE_SEQFIS, " + vbCrLf + _
                "               NRO_CGCPF) " + vbCrLf + _
                "					values( " + vbCrLf + _
                "               '" & EscaparAspas(sCodLoja) & "', " + vbCrLf + _
                "					'" & EscaparAspas(sNroMov) & "', " + vbCrLf + _
                "					(SELECT DTA_HRA_NOTA FROM TB_NOTA  " + vbCrLf + _
                "							           WHERE  " + vbCrLf + _
                "							           COD_LOJA = '" & EscaparAspas(sCodLoja) & "' AND  " + vbCrLf + _
                "							           COD_RELACIONA = '" & EscaparAspas(sCodRelaciona) & "' AND  " + vbCrLf + _
                "							           CONVERT(VARCHAR,DTA_HRA_NOTA,112) = '" & EscaparAspas(sDtMov.Substring(0, 8)) & "' AND  " + vbCrLf + _
                "							           NRO_CNPJ = '" & EscaparAspas(sNrCgcpf) & "' AND  " + vbCrLf + _
                "							           NRO_NOTA = '" & EscaparAspas(sNroMov) & "' AND " + vbCrLf + _
                "							           FLAG_RELACIONA = '" & EscaparAspas(sFlgRel) & "'), " + vbCrLf + _
                "					'" & EscaparAspas(sCodProd) & "', " + vbCrLf + _
                "               '" & EscaparAspas(sDscProduto) & "', " + vbCrLf + _
                "					'" & EscaparAspas(sFlgMov) & "', " + vbCrLf + _
                "					" & dQtdPed.ToString.Replace(",", ".") & ", " + vbCrLf + _
                "					" & dVlItem.ToString.Replace(",", ".") & ", " + vbCrLf + _
                "					" & dVlItem.ToString.Replace(",", ".") & ", " + vbCrLf + _
                "					" & (dVlItem * dQtdPed).ToString.Replace(",", ".") & ", " + vbCrLf + _
                "					'" & EscaparAspas(sFlgOper) & "', " + vbCrLf + _
                "					'" & EscaparAspas(sFlgFirst) & "', " + vbCrLf + _
                "					'" & EscaparAspas(sFlgControl) & "', " + vbCrLf + _
                "					GETDATE(), " + vbCrLf + _
                "					'CNVSQL', " + vbCrLf + _
                "               0, " + vbCrLf + _
                "               '" & EscaparAspas(sNrCgcpf) & "') " + vbCrLf + _
                " END " + vbCrLf

            Return s

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' The parameters are untyped, so each one can be DBNull or a plain value. Each is rewritten in
    ''' place into ready-to-paste SQL text before the batch is built.
    ''' </summary>
    Public Shared Function InsertPgt(SNRO_PAGAMENTO, SCOD_LOJA, SDTA_HRA_MOVIMENTACAO, SIDE_SEQFIS, SCOD_MEIO_PAGAMENTO, SCOD_CLIENTE, SCOD_CONSUMIDOR, SVLR_PAGAMENTO, SQTD_PARCELAS, SCOD_USUARIO_SISTEMA, SSTS_PAGAMENTO) As String

        Try


            ' Text values become quoted, escaped literals and DBNull becomes the bare word NULL.
            ' The same variable then serves the VALUES list, the existence check and the UPDATE's
            ' WHERE.
            If SNRO_PAGAMENTO Is DBNull.Value Then SNRO_PAGAMENTO = "NULL" Else SNRO_PAGAMENTO = "'" & EscaparAspas(CStr(SNRO_PAGAMENTO)) & "'"
            If SCOD_LOJA Is DBNull.Value Then SCOD_LOJA = "NULL" Else SCOD_LOJA = "'" & EscaparAspas(CStr(SCOD_LOJA)) & "'"
            ' This one value is both inserted into DTA_HRA_MOVIMENTACAO and compared with
            ' CONVERT(..., 112). For the duplicate check to match, it has to be in yyyyMMdd form,
            ' which SQL Server stores as midnight of that day.
            If SDTA_HRA_MOVIMENTACAO Is DBNull.Value Then SDTA_HRA_MOVIMENTACAO = "NULL" Else SDTA_HRA_MOVIMENTACAO = "'" & EscaparAspas(CStr(SDTA_HRA_MOVIMENTACAO)) & "'"
            ' IDE_SEQFIS, COD_MEIO_PAGAMENTO and QTD_PARCELAS are written without quotes, so their
            ' values must already be valid numeric literals.
            If SIDE_SEQFIS Is DBNull.Value Then SIDE_SEQFIS = "NULL"
            If SCOD_MEIO_PAGAMENTO Is DBNull.Value Then SCOD_MEIO_PAGAMENTO = "NULL"
            If SCOD_CLIENTE Is DBNull.Value Then SCOD_CLIENTE = "NULL" Else SCOD_CLIENTE = "'" & EscaparAspas(CStr(SCOD_CLIENTE)) & "'"
            ' OrElse stops at DBNull before the empty-string comparison runs. An empty consumer
            ' code therefore also becomes NULL instead of ''.
            If SCOD_CONSUMIDOR Is DBNull.Value OrElse SCOD_CONSUMIDOR = String.Empty Then SCOD_CONSUMIDOR = "NULL" Else SCOD_CONSUMIDOR = "'" & EscaparAspas(CStr(SCOD_CONSUMIDOR)) & "'"
            ' The payment value gets the same comma-to-dot rewrite as the decimals in the other
            ' builders, and no quotes.
            If SVLR_PAGAMENTO Is DBNull.Value Then SVLR_PAGAMENTO = "NULL" Else SVLR_PAGAMENTO = SVLR_PAGAMENTO.ToString.Replace(",", ".")
            If SQTD_PARCELAS Is DBNull.Value Then SQTD_PARCELAS = "NULL"
            If SCOD_USUARIO_SISTEMA Is DBNull.Value Then SCOD_USUARIO_SISTEMA = "NULL" Else SCOD_USUARIO_SISTEMA = "'" & EscaparAspas(CStr(SCOD_USUARIO_SISTEMA)) & "'"
            If SSTS_PAGAMENTO Is DBNull.Value Then SSTS_PAGAMENTO = "NULL" Else SSTS_PAGAMENTO = "'" & EscaparAspas(CStr(SSTS_PAGAMENTO)) & "'"

            ' If any key is NULL, the "= NULL" comparisons cannot match under SQL Server's default
            ' ANSI_NULLS setting, so the check finds nothing and the INSERT branch runs.
            Dim cText As String = " IF NOT EXISTS (SELECT TOP 1 NRO_PAGAMENTO FROM TB_PAGAMENTOS " + _
                                  " WHERE " + _
                                  " NRO_PAGAMENTO = " & SNRO_PAGAMENTO & " AND " + _
                                  " COD_LOJA = " & SCOD_LOJA & " AND " + _
                                  " COD_MEIO_PAGAMENTO = " & SCOD_MEIO_PAGAMENTO & " AND " + _
                                  " IDE_SEQFIS = " & SIDE_SEQFIS & " AND " + _
                                  " CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) = " & SDTA_HRA_MOVIMENTACAO & " ) " + vbCrLf + _
                                  " BEGIN " + vbCrLf + _
                                  " INSERT INTO TB_PAGAMENTOS(" + _
                                  " NRO_PAGAMENTO, " + _
                                  "COD_LOJA, " + _
                                  "DTA_HRA_MOVIMENTACAO, " + _
                                  "IDE_SEQFIS, " + _
                                  "COD_MEIO_PAGAMENTO, " + _
                                  "COD_CLIENTE, " + _
                                  "COD_CONSUMIDOR, " + _
                                  "VLR_PAGAMENTO, " + _
                                  "QTD_PARCELAS, " + _
                                  "COD_USUARIO_SISTEMA, " + _
                                  "STS_PAGAMENTO" + _
                                  ") VALUES( " & _
                                  SNRO_PAGAMENTO & ", " & _
                                  SCOD_LOJA & ", " & _
                                  SDTA_HRA_MOVIMENTACAO & ", " & _
                                  SIDE_SEQFIS & ", " & _
                                  SCOD_MEIO_PAGAMENTO & ", " & _
                                  SCOD_CLIENTE & ", " & _
                                  SCOD_CONSUMIDOR & ", " & _
                                  SVLR_PAGAMENTO & ", " & _
                                  SQTD_PARCELAS & ", " & _
                                  SCOD_USUARIO_SISTEMA & ", " & _
                                  SSTS_PAGAMENTO & _
                                  " ) " + vbCrLf + _
                                  " END " + vbCrLf

            ' When the payment already exists, the ELSE branch updates only client, consumer and
            ' status, and only if the current status is neither 'Q' nor 'T'. A NULL status makes
            ' NOT IN evaluate to unknown, so that row is left unchanged as well.
            cText += " ELSE" + _
                     " IF (SELECT TOP 1 STS_PAGAMENTO FROM TB_PAGAMENTOS " + _
                     " WHERE " + _
                     " NRO_PAGAMENTO = " & SNRO_PAGAMENTO & " AND " + _
                     " COD_LOJA = " & SCOD_LOJA & " AND " + _
                     " COD_MEIO_PAGAMENTO = " & SCOD_MEIO_PAGAMENTO & " AND " + _
                     " IDE_SEQFIS = " & SIDE_SEQFIS & " AND " + _
                     " CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) = " & SDTA_HRA_MOVIMENTACAO & " ) NOT IN ('Q','T') " + vbCrLf + _
                     " BEGIN " + vbCrLf + _
                     " UPDATE TB_PAGAMENTOS SET " + _
                     " COD_CLIENTE = " & SCOD_CLIENTE & ", " + vbCrLf + _
                     " COD_CONSUMIDOR = " & SCOD_CONSUMIDOR & "," + vbCrLf + _
                     " STS_PAGAMENTO = " & SSTS_PAGAMENTO & " " + vbCrLf + _
                     " WHERE " + _
                     " NRO_PAGAMENTO = " & SNRO_PAGAMENTO & " AND " + _
                     " COD_LOJA = " & SCOD_LOJA & " AND " + _
                     " COD_MEIO_PAGAMENTO = " & SCOD_MEIO_PAGAMENTO & " AND " + _
                     " IDE_SEQFIS = " & SIDE_SEQFIS & " AND " + _
                     " CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) = " & SDTA_HRA_MOVIMENTACAO & vbCrLf + _
                     " END " + vbCrLf

            Return cText

        Catch ex As Exception
            ' Unlike most builders here, failures reach the caller instead of becoming an empty
            ' string.
            Throw ex
        End Try

    End Function

    Public Shared Function InsertIdprdsp() As String
        Try

            Dim cText As String = " INSERT INTO TB_TIPO_PRODUTO ( " + _
                                  " COD_TIPO_PRODUTO, " + _
                                  " DSC_TIPO_PRODUTO, " + _
                                  " DTA_ULT_ALTERACAO" + _
                                  ") " + _
                                  " VALUES ( " + _
                                  " @CODTIPOPRODUTO, " + _
                                  " @DSCTIPOPRODUTO, " + _
                                  " GETDATE()" + _
                                  ") "
            Return cText

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' A template for TB_LINHA_PRODUTO with four bound parameters and a GETDATE() change date.
    ''' Binding must match the placeholder names exactly.
    ''' </summary>
    Public Shared Function InsertLinpr() As String

        Try

            Dim cText As String = " INSERT INTO TB_LINHA_PRODUTO ( " + _
                                  " COD_LINHA_PRODUTO, " + _
                                  " DSC_LINHA_PRODUTO, " + _
                                  " PER_DESCONTO, " + _
                                  " FLAG_DESCONTO, " + _
                                  " DTA_ULT_ALTERACAO" + _
                                  ") " + _
                                  " VALUES ( " + _
                                  " @CODLINHAPRODUTO, " + _
                                  " @DSCLINHAPRODUTO, " + _
                                  " @PERDESCONTO, " + _
                                  " @FLAGDESCONTO, " + _
                                  " GETDATE()" + _
                                  ") "
            Return cText
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' A template for TB_EMPRESAS. The eighth value is GETDATE() rather than a placeholder, so the
    ''' positional pairing of columns and values skips DTA_ULT_ALTERACAO when binding. Each
    ''' remaining placeholder is its column name without underscores.
    ''' </summary>
    Public Shared Function InsertLojaSimples() As String

        Try

            Dim cText As String

            cText = " INSERT INTO TB_EMPRESAS ( " + _
                    " COD_LOJA, " + _
                    " DSC_LOJA, " + _
                    " FLAG_EMPRESA, " + _
                    " DSC_RAZAO_SOCIAL, " + _
                    " NRO_CNPJ, " + _
                    " DSC_BAIRRO, " + _
                    " DSC_FANTASIA, " + _
                    " DTA_ULT_ALTERACAO, " + _
                    " COD_DESCONTO_VENDEDOR," + _
                    " FLG_ACRESCIMO, " + _
                    " FLG_ARREDONDAMENTO, " + _
                    " FLG_CADASTRO_PRODUTO, " + _
                    " FLG_CODIGO_CLIENTE, " + _
                    " FLG_CODIGO_FORNECEDOR, " + _
                    " FLG_CODIGO_PRODUTO, " + _
                    " FLG_CODIGO_ORCAMENTO, " + _
                    " FLG_CODIGO_DEPENDENTE, " + _
                    " FLG_COMISSAO, " + _
                    " FLG_COMPRA_CLIENTE, " + _
                    " FLG_CONFIRMA_ORCAMENTO, " + _
                    " FLG_ESTOQUE, " + _
                    " FLG_QUANTIDADE, " + _
                    " FLG_MARGEM_FIXO, " + _
                    " FLG_SEM_ESTOQUE, " + _
                    " FLG_SOBRE_DESCONTO, " + _
                    " FLG_SOMA_QUANTIDADE, " + _
                    " FLG_TROCO, " + _
                    " IDE_CASAS_QUANTIDADE," + _
                    " IDE_CASAS_VALOR," + _
                    " NRO_DIAS_BACKUP," + _
                    " NRO_DIAS_ORCAMENTO," + _
                    " PER_MAXIMO_PRECO," + _
                    " DTA_FATURAMENTO," + _
                    " DTA_FATURAMENTO_ANTERIOR" + _
                    ") VALUES ( " + _
                    " @CODLOJA, " + _
                    " @DSCLOJA, " + _
                    " @FLAGEMPRESA, " + _
                    " @DSCRAZAOSOCIAL, " + _
                    " @NROCNPJ, " + _
                    " @DSCBAIRRO, " + _
                    " @DSCFANTASIA, " + _
                    " GETDATE(), " + _
                    " @CODDESCONTOVENDEDOR," + _
                    " @FLGACRESCIMO, " + _
                    " @FLGARREDONDAMENTO, " + _
                    " @FLGCADASTROPRODUTO, " + _
                    " @FLGCODIGOCLIENTE, " + _
                    " @FLGCODIGOFORNECEDOR, " + _
                    " @FLGCODIGOPRODUTO, " + _
                    " @FLGCODIGOORCAMENTO, " + _
                    " @FLGCODIGODEPENDENTE, " + _
                    " @FLGCOMISSAO, " + _
                    " @FLGCOMPRACLIENTE, " + _
                    " @FLGCONFIRMAORCAMENTO, " + _
                    " @FLGESTOQUE, " + _
                    " @FLGQUANTIDADE, " + _
                    " @FLGMARGEMFIXO, " + _
                    " @FLGSEMESTOQUE, " + _
                    " @FLGSOBREDESCONTO, " + _
                    " @FLGSOMAQUANTIDADE, " + _
                    " @FLGTROCO, " + _
                    " @IDECASASQUANTIDADE," + _
                    " @IDECASASVALOR," + _
                    " @NRODIASBACKUP," + _
                    " @NRODIASORCAMENTO," + _
                    " @PERMAXIMOPRECO," + _
                    " @DTAFATURAMENTO," + _
                    " @DTAFATURAMENTOANTERIOR" + _
                    ")"

            Return cText
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Inserts one TB_BRINDE row with the points written as a dot-decimal literal. There is no
    ''' existence check, so each call adds another row for the same client and consumer.
    ''' </summary>
    Public Shared Function InsertMilhas(sCodCliente As String, sCodConsumidor As String, dPonto As Decimal) As String

        Try


            Dim cText As String = " INSERT INTO TB_BRINDE ( " + _
                                  " COD_CLIENTE, " + _
                                  " COD_CONSUMIDOR, " + _
                                  " QTD_PONTO" + _
                                  ")  " + _
                                  " VALUES(" + _
                                  " '" & EscaparAspas(sCodCliente) & "', " + _
                                  "'" & EscaparAspas(sCodConsumidor) & "'," & _
                                  dPonto.ToString.Replace(",", ".") & _
                                  ") " + vbCrLf

            Return cText
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Doubles every single quote so the value stays inside a T-SQL string literal; for example,
    ''' it's becomes it''s. Nothing becomes an empty string, so the generated literal is '' rather
    ''' than NULL.
    ''' </summary>
    Private Shared Function EscaparAspas(valor As String) As String
        If valor Is Nothing Then Return String.Empty
        Return valor.Replace("'", "''")
    End Function

End Class
