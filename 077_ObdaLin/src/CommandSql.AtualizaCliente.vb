' Builds SQL Server upsert batches as strings, one function per table, each checking whether a row
' with the given key exists and then running either an UPDATE or an INSERT. Most functions return
' text with named @ parameters, so the caller must bind every name before executing it.
' UpdateCliObs and UpdateConsumidorPrinc instead write the values straight into the text as quoted
' literals, doubling any single quote. The functions share no state and can be called in any
' order. Each one returns String.Empty from its Catch, so an empty result is how failure shows up.
Imports Conexao
Imports Auxiliares

Partial Public Class CommandSql

    Public Shared Function UpdateClassificacao() As String
        Dim strSql As String
        Try
            ' The branch is chosen by matching the code, and the UPDATE targets the row
            ' with that same code.
            strSql = " IF EXISTS(SELECT DSC_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO=@CODCLASSIFICACAO)
  BEGIN
       UPDATE TB_CLASSIFICACAO SET 
          DSC_CLASSIFICACAO=@DSCCLASSIFICACAO,
           DTA_ULT_ALTERACAO=GETDATE()
       WHERE COD_CLASSIFICACAO=@CODCLASSIFICACAO
  END
  ELSE
  BEGIN
          INSERT INTO TB_CLASSIFICACAO 
             (COD_CLASSIFICACAO, DSC_CLASSIFICACAO, DTA_ULT_ALTERACAO)
             VALUES
             (@CODCLASSIFICACAO, @DSCCLASSIFICACAO, GETDATE())
  END"
            Return strSql
        Catch ex As Exception
            ' Failure is signalled by an empty string rather than by a thrown exception, so
            ' callers must test for it.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns one batch with two statements: a promotion check followed by the client upsert. The
    ''' caller must bind every @ name used in either branch, because SQL Server compiles the whole
    ''' batch before it picks a branch.
    ''' </summary>
    Public Shared Function UpdateCliente() As String
        Dim strSql As String
        Try
            ' If @CODPROMOCAO has no matching TB_PROMOCAO row, the parameter is reassigned to
            ' NULL. The subqueries below also yield NULL in that case, so an unknown code such as
            ' 'X' is stored as NULL rather than failing a reference check. If TB_PROMOCAO had two
            ' rows with the same code, those scalar subqueries would raise an error.
            strSql = "IF NOT EXISTS(SELECT COD_PROMOCAO FROM TB_PROMOCAO WHERE COD_PROMOCAO=@CODPROMOCAO)
  BEGIN
     SELECT @CODPROMOCAO=NULL 
  END
"
            ' The leading space and the newline at the end of the first string keep the two
            ' statements apart. On update, DTA_INCLUSAO is overwritten with the caller's value,
            ' while DTA_ALTERACAO is always set to server time in both branches.
            strSql = strSql & " IF EXISTS(SELECT COD_CLIENTE FROM TB_CLIENTE WHERE COD_CLIENTE=@CODCLIENTE)
  BEGIN
     UPDATE TB_CLIENTE SET 
        COD_LOJA=@CODLOJA,
        RAZAO_SOCIAL=@RAZAOSOCIAL,
        CNPJ_CPF=@CNPJCPF,
        NOME_FANTASIA=@NOMEFANTASIA,
        NRO_CEP=@NROCEP,
        NOME_LOGRADOURO=@NOMELOGRADOURO,
        NRO_IMOVEL=@NROIMOVEL,
        COMPLEMENTO=@COMPLEMENTO,
        BAIRRO=@BAIRRO,
        MUNICIPIO=@MUNICIPIO,
        UF=@UF,
        PAIS=@PAIS,
        DTA_INCLUSAO=@DTAINCLUSAO,
        INSC_ESTADUAL = @INSCESTADUAL,
        COD_TIPO_DOCUMENTO=@CODTIPODOCUMENTO,
        NRO_DOCUMENTO=@NRODOCUMENTO,
        COD_GRUPO=@CODGRUPO,
        COD_SETOR=@CODSETOR,
        COD_TIPO_CLIENTE=@CODTIPOCLIENTE,
        STATUS_CLIENTE=@STATUSCLIENTE,
        DTA_VENCIMENTO=@DTAVENCIMENTO,
        DIAS_CARENCIA=@DIASCARENCIA,
        PERCT_FATURA=@PERCTFATURA,
        DESCONTO=@DESCONTO,
        COD_TIPO_DESCONTO=@CODTIPODESCONTO,
        COD_LIMITADOR_DESCONTO=@CODLIMITADORDESCONTO,
        COD_PROMOCAO= (SELECT COD_PROMOCAO FROM TB_PROMOCAO WHERE COD_PROMOCAO = @CODPROMOCAO),
        COD_SOBREPOSICAO_DESCONTO=@CODSOBREPOSICAODESCONTO,
        JUROS_DIA=@JUROSDIA,
        ENCARGOS=@ENCARGOS,
        FLAG_LIMITE_CREDITO=@FLAGLIMITECREDITO,
        VLR_LIMITE_CREDITO=@VLRLIMITECREDITO,
        FLAG_VALOR_CORRIGIDO=@FLAGVALORCORRIGIDO,
        FLAG_DEBITO_CUPOM=@FLAGDEBITOCUPOM,
        DIAS_BACKUP=@DIASBACKUP,
        COD_RESPONSAVEL=@CODRESPONSAVEL,
        COMISSAO_VENDA=@COMISSAOVENDA,
        COMISSAO_ENTREGA=@COMISSAOENTREGA,
        FLAG_TICKET_SIMPLIFICADO=@FLAGTICKETSIMPLIFICADO,
        SENHA=@SENHA,
        NRO_FONE=@NROFONE,
        NRO_FAX=@NROFAX,
        NRO_CELULAR=@NROCELULAR,
        NRO_DDD=@NRODDD,
        DTA_NASCIMENTO=@DTANASCIMENTO,
        FLAG_FIXA_PROMOCAO=@FLAGFIXAPROMOCAO,
        FLAG_MILHAGEM=@FLAGMILHAGEM,
        COD_USER=@CODUSER,
        FLAG_SEXO=@FLAGSEXO,
        FLAG_GERA_COD_DEPENDENTE=@FLAGGERACODDEPENDENTE,
        COD_EXTERNO=@CODEXTERNO,
        FLG_PBM=@FLGPBM,
        COD_SUFRAMA = @CODSUFRAMA, 
        DTA_ALTERACAO=GETDATE()
     WHERE COD_CLIENTE=@CODCLIENTE
  END
  ELSE
  BEGIN
     INSERT INTO TB_CLIENTE 
        (COD_CLIENTE, COD_LOJA,
         RAZAO_SOCIAL, CNPJ_CPF,
         NOME_FANTASIA, NRO_CEP,
         NOME_LOGRADOURO, NRO_IMOVEL,
         COMPLEMENTO, BAIRRO,
         MUNICIPIO, UF,
         PAIS, DTA_INCLUSAO, 
         INSC_ESTADUAL, COD_TIPO_DOCUMENTO, 
         NRO_DOCUMENTO, COD_GRUPO,
         COD_SETOR, COD_TIPO_CLIENTE,
         STATUS_CLIENTE, DTA_VENCIMENTO,
         DIAS_CARENCIA, PERCT_FATURA,
         DESCONTO, COD_TIPO_DESCONTO,
         COD_LIMITADOR_DESCONTO, COD_PROMOCAO,
         COD_SOBREPOSICAO_DESCONTO, JUROS_DIA,
         ENCARGOS, FLAG_LIMITE_CREDITO,
         VLR_LIMITE_CREDITO, FLAG_VALOR_CORRIGIDO,
         FLAG_DEBITO_CUPOM, DIAS_BACKUP,
         COD_RESPONSAVEL, COMISSAO_VENDA,
         COMISSAO_ENTREGA, FLAG_TICKET_SIMPLIFICADO,
         SENHA, NRO_FONE,
         NRO_FAX, NRO_CELULAR,
         NRO_DDD, DTA_NASCIMENTO,
         FLAG_FIXA_PROMOCAO, FLAG_MILHAGEM,
         COD_USER, FLAG_SEXO,
         FLAG_GERA_COD_DEPENDENTE, COD_EXTERNO,
         FLG_PBM, COD_SUFRAMA, DTA_ALTERACAO)
        VALUES
        (@CODCLIENTE, @CODLOJA,
         @RAZAOSOCIAL, @CNPJCPF,
         @NOMEFANTASIA, @NROCEP,
         @NOMELOGRADOURO, @NROIMOVEL,
         @COMPLEMENTO, @BAIRRO,
         @MUNICIPIO, @UF,
         @PAIS, @DTAINCLUSAO,
         @INSCESTADUAL, @CODTIPODOCUMENTO,
         @NRODOCUMENTO, @CODGRUPO,
         @CODSETOR, @CODTIPOCLIENTE,
         @STATUSCLIENTE, @DTAVENCIMENTO,
         @DIASCARENCIA, @PERCTFATURA,
         @DESCONTO, @CODTIPODESCONTO,
         @CODLIMITADORDESCONTO, 
         (SELECT COD_PROMOCAO FROM TB_PROMOCAO WHERE COD_PROMOCAO = @CODPROMOCAO),
         @CODSOBREPOSICAODESCONTO, @JUROSDIA,
         @ENCARGOS, @FLAGLIMITECREDITO,
         @VLRLIMITECREDITO, @FLAGVALORCORRIGIDO,
         @FLAGDEBITOCUPOM, @DIASBACKUP,
         @CODRESPONSAVEL, @COMISSAOVENDA,
         @COMISSAOENTREGA, @FLAGTICKETSIMPLIFICADO,
         @SENHA, @NROFONE,
         @NROFAX, @NROCELULAR,
         @NRODDD, @DTANASCIMENTO,
         @FLAGFIXAPROMOCAO, @FLAGMILHAGEM,
         @CODUSER, @FLAGSEXO,
         @FLAGGERACODDEPENDENTE, @CODEXTERNO,
         @FLGPBM, @CODSUFRAMA, GETDATE())
  END"
            ' The two branches write the same column set, so a field added to one branch must be
            ' added to the other as well.
            Return strSql
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' No parameters are used here: each field of strObs is embedded as a literal with quotes
    ''' doubled, so a text like O'Neil becomes 'O''Neil'. The row key is the pair COD_CLIENTE and
    ''' COD_TIPO_OBS; COD_LOJA and TEXTO are overwritten on update.
    ''' </summary>
    Public Shared Function UpdateCliObs(strObs As ClassEstrutura.TB_CLI_OBS) As String
        Dim strSql As String
        Try
            ' The same Replace call is repeated for every use of a value, so a change to the
            ' escaping must be made at each occurrence.
            strSql = " IF EXISTS(SELECT COD_CLIENTE FROM TB_CLI_OBS 
                 WHERE COD_CLIENTE='" & Replace(strObs.sCOD_CLIENTE, "'", "''") & "' 
                 AND COD_TIPO_OBS='" & Replace(strObs.sCOD_TIPO_OBS, "'", "''") & "')
  BEGIN
     UPDATE TB_CLI_OBS SET 
        COD_LOJA='" & Replace(strObs.sCOD_LOJA, "'", "''") & "',
        TEXTO='" & Replace(strObs.sTEXTO, "'", "''") & "',
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE  COD_CLIENTE='" & Replace(strObs.sCOD_CLIENTE, "'", "''") & "' 
        AND COD_TIPO_OBS='" & Replace(strObs.sCOD_TIPO_OBS, "'", "''") & "'
  END
  ELSE
  BEGIN
     INSERT INTO TB_CLI_OBS 
        (COD_CLIENTE,         COD_TIPO_OBS, 
         COD_LOJA,         TEXTO, DTA_ULT_ALTERACAO)
        VALUES
        ('" & Replace(strObs.sCOD_CLIENTE, "'", "''") & "',         '" & Replace(strObs.sCOD_TIPO_OBS, "'", "''") & "', 
         '" & Replace(strObs.sCOD_LOJA, "'", "''") & "',         '" & Replace(strObs.sTEXTO, "'", "''") & "', GETDATE())
  END"
            Return strSql
        Catch
            ' As in the other builders, an exception yields an empty string instead of a partial
            ' batch.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The key is four columns: product, alternative code, manufacturer and store. The same
    ''' alternative code under another manufacturer or store therefore becomes a separate row rather
    ''' than an update.
    ''' </summary>
    Public Shared Function UpdateCodigoAlternativo() As String
        Dim strSql As String
        Try
            strSql = " IF EXISTS(SELECT COD_PRODUTO FROM TB_CODIGO_ALTERNATIVO WHERE COD_PRODUTO=@CODPRODUTO AND
                    COD_ALTERNATIVO=@CODALTERNATIVO AND COD_FABRICANTE=@CODFABRICANTE AND COD_LOJA=@CODLOJA)
  BEGIN
     UPDATE TB_CODIGO_ALTERNATIVO SET 
        DSC_ALTERNATIVO=@DSCALTERNATIVO,
        STATUS_ALTERNATIVO=@STATUSALTERNATIVO,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_PRODUTO=@CODPRODUTO AND COD_ALTERNATIVO=@CODALTERNATIVO 
        AND COD_FABRICANTE=@CODFABRICANTE AND COD_LOJA=@CODLOJA
  END
  ELSE
  BEGIN
     INSERT INTO TB_CODIGO_ALTERNATIVO 
        (COD_PRODUTO, COD_ALTERNATIVO, DSC_ALTERNATIVO, COD_FABRICANTE, STATUS_ALTERNATIVO, COD_LOJA, DTA_ULT_ALTERACAO)
        VALUES
        (@CODPRODUTO, @CODALTERNATIVO, @DSCALTERNATIVO, @CODFABRICANTE, @STATUSALTERNATIVO, @CODLOJA, GETDATE())
  END"
            Return strSql
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' A COFINS code is matched together with its flag, so code 1 with flag A and code 1 with flag
    ''' B are distinct rows. Only PER_COFINS and the date change on update.
    ''' </summary>
    Public Shared Function UpdateCofins() As String
        Dim strSql As String
        Try
            strSql = " IF EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS=@CODCOFINS AND FLAG_COFINS=@FLAGCOFINS)
  BEGIN
     UPDATE TB_COFINS SET 
        PER_COFINS=@PERCOFINS,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_COFINS=@CODCOFINS AND FLAG_COFINS=@FLAGCOFINS 
  END
  ELSE
  BEGIN
     INSERT INTO TB_COFINS 
        (COD_COFINS, PER_COFINS, FLAG_COFINS,  DTA_ULT_ALTERACAO)
        VALUES
        (@CODCOFINS, @PERCOFINS, @FLAGCOFINS,  GETDATE())
  END"
            Return strSql
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' A configuration row is identified by five values: store, section, key, type flag and
    ''' terminal. Updating a value for one terminal never touches the same key on another terminal.
    ''' On update, the value and COD_USUARIO_SISTEMA are replaced.
    ''' </summary>
    Public Shared Function UpdateConfiguracao() As String
        Dim strSql As String
        Try
            strSql = " IF EXISTS(SELECT DSC_SECAO FROM TB_CONFIGURACAO  WHERE  COD_LOJA=@CODLOJA AND  DSC_SECAO=@DSCSECAO AND 
 DSC_CHAVE=@DSCCHAVE AND  FLG_TIPO=@FLGTIPO AND  COD_TERMINAL=@CODTERMINAL)
  BEGIN
     UPDATE TB_CONFIGURACAO SET 
        DSC_VALOR=@DSCVALOR,
        COD_USUARIO_SISTEMA=@CODUSUARIOSISTEMA,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE  DSC_SECAO=@DSCSECAO AND
        COD_LOJA=@CODLOJA AND
        DSC_CHAVE=@DSCCHAVE AND
        DSC_SECAO=@DSCSECAO AND 
        FLG_TIPO=@FLGTIPO AND
        COD_TERMINAL=@CODTERMINAL
  END
  ELSE
  BEGIN
     INSERT INTO TB_CONFIGURACAO 
        (DSC_SECAO, COD_LOJA, DSC_CHAVE, FLG_TIPO, COD_TERMINAL, COD_USUARIO_SISTEMA, DSC_VALOR, DTA_ULT_ALTERACAO)
        VALUES
        (@DSCSECAO, @CODLOJA, @DSCCHAVE, @FLGTIPO, @CODTERMINAL, @CODUSUARIOSISTEMA, @DSCVALOR, GETDATE())
  END"
            Return strSql
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The key is only COD_CONSULTA_CHEQUE. COD_LOJA is in the SET list, so an update can move an
    ''' existing row to another store instead of creating a new one.
    ''' </summary>
    Public Shared Function UpdateConsultaCheque() As String
        Dim strSql As String
        Try
            strSql = " IF EXISTS(SELECT COD_CONSULTA_CHEQUE FROM TB_CONSULTA_CHEQUE 
              WHERE COD_CONSULTA_CHEQUE=@CODCONSULTACHEQUE)
  BEGIN
     UPDATE TB_CONSULTA_CHEQUE SET 
        DSC_CONSULTA_CHEQUE=@DSCCONSULTACHEQUE,
        STATUS_CONSULTA_CHEQUE=@STATUSCONSULTACHEQUE,
        COD_LOJA=@CODLOJA,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_CONSULTA_CHEQUE=@CODCONSULTACHEQUE 
  END
  ELSE
  BEGIN
     INSERT INTO TB_CONSULTA_CHEQUE 
        (COD_CONSULTA_CHEQUE, DSC_CONSULTA_CHEQUE, 
         STATUS_CONSULTA_CHEQUE, COD_LOJA,
         DTA_ULT_ALTERACAO)
        VALUES
        (@CODCONSULTACHEQUE, @DSCCONSULTACHEQUE, 
         @STATUSCONSULTACHEQUE, @CODLOJA,
         GETDATE())
  END"
            Return strSql
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Reassigns strDep's fields in place with their SQL literal form before concatenating them. If
    ''' the type is a reference type, the caller's instance is changed too, and building again from
    ''' it would quote the already quoted values.
    ''' </summary>
    Public Shared Function UpdateConsumidorPrinc(strDep As ClassEstrutura.TB_CONSUMIDOR_PRINC) As String
        Dim strSql As String
        Try
            ' Each optional field follows one rule: Nothing or empty becomes the bare keyword
            ' NULL, and any other value becomes a quoted literal. For example, "" gives NULL, and
            ' "Centro" gives 'Centro'.
            If strDep.sBAIRRO Is Nothing OrElse strDep.sBAIRRO = String.Empty Then
                strDep.sBAIRRO = "NULL"
            Else
                strDep.sBAIRRO = "'" & Replace(strDep.sBAIRRO, "'", "''") & "'"
            End If
            If strDep.sCOD_GRUPO Is Nothing OrElse strDep.sCOD_GRUPO = String.Empty Then
                strDep.sCOD_GRUPO = "NULL"
            Else
                strDep.sCOD_GRUPO = "'" & Replace(strDep.sCOD_GRUPO, "'", "''") & "'"
            End If
            If strDep.sCOD_SETOR Is Nothing OrElse strDep.sCOD_SETOR = String.Empty Then
                strDep.sCOD_SETOR = "NULL"
            Else
                strDep.sCOD_SETOR = "'" & Replace(strDep.sCOD_SETOR, "'", "''") & "'"
            End If
            If strDep.sCOMPL_LOGR Is Nothing OrElse strDep.sCOMPL_LOGR = String.Empty Then
                strDep.sCOMPL_LOGR = "NULL"
            Else
                strDep.sCOMPL_LOGR = "'" & Replace(strDep.sCOMPL_LOGR, "'", "''") & "'"
            End If
            If strDep.sCPF Is Nothing OrElse strDep.sCPF = String.Empty Then
                strDep.sCPF = "NULL"
            Else
                strDep.sCPF = "'" & Replace(strDep.sCPF, "'", "''") & "'"
            End If
            ' Dates arrive as text and are embedded as quoted strings, so SQL Server converts them
            ' using the session's date format settings.
            If strDep.sDTA_ADMISSAO Is Nothing OrElse strDep.sDTA_ADMISSAO = String.Empty Then
                strDep.sDTA_ADMISSAO = "NULL"
            Else
                strDep.sDTA_ADMISSAO = "'" & Replace(strDep.sDTA_ADMISSAO, "'", "''") & "'"
            End If
            If strDep.sDTA_CADASTRO Is Nothing OrElse strDep.sDTA_CADASTRO = String.Empty Then
                strDep.sDTA_CADASTRO = "NULL"
            Else
                strDep.sDTA_CADASTRO = "'" & Replace(strDep.sDTA_CADASTRO, "'", "''") & "'"
            End If
            If strDep.sDTA_GENERICA Is Nothing OrElse strDep.sDTA_GENERICA = String.Empty Then
                strDep.sDTA_GENERICA = "NULL"
            Else
                strDep.sDTA_GENERICA = "'" & Replace(strDep.sDTA_GENERICA, "'", "''") & "'"
            End If
            ' The flag is treated like text: an empty flag becomes NULL rather than a default
            ' value.
            If strDep.sFLAG_MILHAGEM Is Nothing OrElse strDep.sFLAG_MILHAGEM = String.Empty Then
                strDep.sFLAG_MILHAGEM = "NULL"
            Else
                strDep.sFLAG_MILHAGEM = "'" & Replace(strDep.sFLAG_MILHAGEM, "'", "''") & "'"
            End If
            If strDep.sMUNICIPIO Is Nothing OrElse strDep.sMUNICIPIO = String.Empty Then
                strDep.sMUNICIPIO = "NULL"
            Else
                strDep.sMUNICIPIO = "'" & Replace(strDep.sMUNICIPIO, "'", "''") & "'"
            End If
            If strDep.sNOME_LOGRADOURO Is Nothing OrElse strDep.sNOME_LOGRADOURO = String.Empty Then
                strDep.sNOME_LOGRADOURO = "NULL"
            Else
                strDep.sNOME_LOGRADOURO = "'" & Replace(strDep.sNOME_LOGRADOURO, "'", "''") & "'"
            End If
            If strDep.sNRO_CEP Is Nothing OrElse strDep.sNRO_CEP = String.Empty Then
                strDep.sNRO_CEP = "NULL"
            Else
                strDep.sNRO_CEP = "'" & Replace(strDep.sNRO_CEP, "'", "''") & "'"
            End If
            If strDep.sNRO_FONE Is Nothing OrElse strDep.sNRO_FONE = String.Empty Then
                strDep.sNRO_FONE = "NULL"
            Else
                strDep.sNRO_FONE = "'" & Replace(strDep.sNRO_FONE, "'", "''") & "'"
            End If
            If strDep.sNRO_IMOVEL Is Nothing OrElse strDep.sNRO_IMOVEL = String.Empty Then
                strDep.sNRO_IMOVEL = "NULL"
            Else
                strDep.sNRO_IMOVEL = "'" & Replace(strDep.sNRO_IMOVEL, "'", "''") & "'"
            End If
            If strDep.sTIPO_DATA Is Nothing OrElse strDep.sTIPO_DATA = String.Empty Then
                strDep.sTIPO_DATA = "NULL"
            Else
                strDep.sTIPO_DATA = "'" & Replace(strDep.sTIPO_DATA, "'", "''") & "'"
            End If
            If strDep.sUF Is Nothing OrElse strDep.sUF = String.Empty Then
                strDep.sUF = "NULL"
            Else
                strDep.sUF = "'" & Replace(strDep.sUF, "'", "''") & "'"
            End If

            ' The two key fields are quoted without the empty check, so an empty code becomes the
            ' literal '' instead of NULL, and the rows are matched against that.
            strDep.sCOD_CLIENTE = "'" & Replace(strDep.sCOD_CLIENTE, "'", "''") & "'"
            strDep.sCOD_CONSUMIDOR = "'" & Replace(strDep.sCOD_CONSUMIDOR, "'", "''") & "'"
            ' Outer guard: when the client code has no TB_CLIENTE row, the whole upsert is skipped
            ' and the batch completes without error or any row change.
            strSql = " IF EXISTS(SELECT COD_CLIENTE FROM TB_CLIENTE 
                 WHERE COD_CLIENTE=" & strDep.sCOD_CLIENTE & ") 
 BEGIN 
"
            ' Inner upsert keyed by client plus consumer. Unlike the other tables here, no
            ' GETDATE() stamp is written; DTA_CADASTRO comes only from the caller.
            strSql = strSql & " IF EXISTS(SELECT COD_CONSUMIDOR FROM TB_CONSUMIDOR_PRINC 
                 WHERE COD_CLIENTE=" & strDep.sCOD_CLIENTE & "
                 AND COD_CONSUMIDOR=" & strDep.sCOD_CONSUMIDOR & ")
  BEGIN
     UPDATE TB_CONSUMIDOR_PRINC SET 
        DTA_CADASTRO=" & strDep.sDTA_CADASTRO & ",
        NRO_IMOVEL=" & strDep.sNRO_IMOVEL & ",
        COMPL_LOGR=" & strDep.sCOMPL_LOGR & ",
        BAIRRO=" & strDep.sBAIRRO & ",
        MUNICIPIO=" & strDep.sMUNICIPIO & ",
        UF=" & strDep.sUF & ",
        NRO_CEP=" & strDep.sNRO_CEP & ",
        NRO_FONE=" & strDep.sNRO_FONE & ", 
        CPF=" & strDep.sCPF & ",
        COD_GRUPO=" & strDep.sCOD_GRUPO & ",
        COD_SETOR=" & strDep.sCOD_SETOR & ",
        DTA_GENERICA=" & strDep.sDTA_GENERICA & ",
        DTA_ADMISSAO=" & strDep.sDTA_ADMISSAO & ",
        FLAG_MILHAGEM=" & strDep.sFLAG_MILHAGEM & ", 
        NOME_LOGRADOURO=" & strDep.sNOME_LOGRADOURO & ", 
        TIPO_DATA=" & strDep.sTIPO_DATA & "
     WHERE COD_CLIENTE=" & strDep.sCOD_CLIENTE & "
        AND COD_CONSUMIDOR=" & strDep.sCOD_CONSUMIDOR & "
  END
  ELSE
  BEGIN
     INSERT INTO TB_CONSUMIDOR_PRINC 
        (COD_CLIENTE,         COD_CONSUMIDOR, 
         DTA_CADASTRO,         NOME_LOGRADOURO,
         NRO_IMOVEL,         COMPL_LOGR, 
         BAIRRO,         MUNICIPIO,
         UF,         NRO_CEP,
         COD_SETOR,         COD_GRUPO,
         DTA_GENERICA,         DTA_ADMISSAO, 
         FLAG_MILHAGEM,         TIPO_DATA,
         NRO_FONE,         CPF)
        VALUES
        (" & strDep.sCOD_CLIENTE & ",         " & strDep.sCOD_CONSUMIDOR & ", 
         " & strDep.sDTA_CADASTRO & ",         " & strDep.sNOME_LOGRADOURO & ",
         " & strDep.sNRO_IMOVEL & ",         " & strDep.sCOMPL_LOGR & ",
         " & strDep.sBAIRRO & ",         " & strDep.sMUNICIPIO & ",
         " & strDep.sUF & ",         " & strDep.sNRO_CEP & ",
         " & strDep.sCOD_SETOR & ",         " & strDep.sCOD_GRUPO & ",
         " & strDep.sDTA_GENERICA & ",         " & strDep.sDTA_ADMISSAO & ",
         " & strDep.sFLAG_MILHAGEM & ",         " & strDep.sTIPO_DATA & ",
         " & strDep.sNRO_FONE & ",         " & strDep.sCPF & ")
  END 
"
            ' Closes the BEGIN opened by the client guard; without it, the batch does not parse.
            strSql = strSql & " END 
"
            Return strSql

        Catch ex As Exception
            ' Returning an empty string here also covers any failure while the fields of strDep
            ' are being rewritten.
            Return String.Empty
        End Try
    End Function

End Class
