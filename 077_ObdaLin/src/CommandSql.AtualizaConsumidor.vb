' Builds T-SQL batch text for SQL Server tables; none of these functions opens a connection or
' executes anything, they only return strings. Most return a batch that updates the row matched by
' its key columns or inserts one when none exists, while the TB_DELETADO and TB_DOWN builders
' stamp dates instead. UpdateConsumidorSec, UpdateContato, both Update_Deletado overloads and
' Update_Down embed caller values directly as literals after doubling single quotes. The other
' functions return fixed text with @ placeholders that the caller binds before running. Every
' function catches any exception and returns an empty string instead, so callers detect failure by
' checking for String.Empty.
Imports System.Data.SqlClient
Imports System.Globalization
Imports ObdaLin.ClassEstrutura

Partial Public Class CommandSql
    ''' <summary>
    ''' Builds a batch that upserts one TB_CONSUMIDOR_SEC row keyed by COD_CLIENTE and
    ''' COD_CONSUMIDOR, wrapped in a check that the client exists in TB_CLIENTE; when the client is
    ''' absent the batch runs and changes nothing. The string fields of strDepDep are overwritten
    ''' below with their SQL literal forms, so after that point they hold quoted text or the NULL
    ''' keyword, not the raw values.
    ''' </summary>
    Public Shared Function UpdateConsumidorSec(strDepDep As TB_CONSUMIDOR_SEC) As String
        Dim sReturn As String
        Try
            ' Optional text columns follow one rule: Nothing or empty becomes the bare keyword
            ' NULL, anything else has each single quote doubled and is wrapped in quotes, so a'b
            ' turns into 'a''b'. The same rule repeats for the next four fields.
            If strDepDep.sCOD_LOJA Is Nothing OrElse strDepDep.sCOD_LOJA = String.Empty Then
                strDepDep.sCOD_LOJA = "NULL"
            Else
                strDepDep.sCOD_LOJA = "'" & Replace(strDepDep.sCOD_LOJA, "'", "''") & "'"
            End If
            If strDepDep.sOBSERVACAO Is Nothing OrElse strDepDep.sOBSERVACAO = String.Empty Then
                strDepDep.sOBSERVACAO = "NULL"
            Else
                strDepDep.sOBSERVACAO = "'" & Replace(strDepDep.sOBSERVACAO, "'", "''") & "'"
            End If

            If strDepDep.sFLAG_LIMITE Is Nothing OrElse strDepDep.sFLAG_LIMITE = String.Empty Then
                strDepDep.sFLAG_LIMITE = "NULL"
            Else
                strDepDep.sFLAG_LIMITE = "'" & Replace(strDepDep.sFLAG_LIMITE, "'", "''") & "'"
            End If

            If strDepDep.sFLAG_MILHAGEM Is Nothing OrElse strDepDep.sFLAG_MILHAGEM = String.Empty Then
                strDepDep.sFLAG_MILHAGEM = "NULL"
            Else
                strDepDep.sFLAG_MILHAGEM = "'" & Replace(strDepDep.sFLAG_MILHAGEM, "'", "''") & "'"
            End If

            If strDepDep.sFLAG_SEXO Is Nothing OrElse strDepDep.sFLAG_SEXO = String.Empty Then
                strDepDep.sFLAG_SEXO = "NULL"
            Else
                strDepDep.sFLAG_SEXO = "'" & Replace(strDepDep.sFLAG_SEXO, "'", "''") & "'"
            End If


            ' These key and text columns are always quoted, with no NULL branch, so Nothing or an
            ' empty value ends up as the empty string literal '' rather than NULL.
            strDepDep.sCOD_CLIENTE = "'" & Replace(strDepDep.sCOD_CLIENTE, "'", "''") & "'"
            strDepDep.sCOD_CONSUMIDOR = "'" & Replace(strDepDep.sCOD_CONSUMIDOR, "'", "''") & "'"
            strDepDep.sCOD_CONSUMIDOR_RELAC = "'" & Replace(strDepDep.sCOD_CONSUMIDOR_RELAC, "'", "''") & "'"
            strDepDep.sCOD_DEPENDENTE = "'" & Replace(strDepDep.sCOD_DEPENDENTE, "'", "''") & "'"
            strDepDep.sNOME_CONSUMIDOR = "'" & Replace(strDepDep.sNOME_CONSUMIDOR, "'", "''") & "'"
            strDepDep.sCOD_TIPO_CONSUMIDOR = "'" & Replace(strDepDep.sCOD_TIPO_CONSUMIDOR, "'", "''") & "'"
            strDepDep.sFLAG_BLOQUEIO = "'" & Replace(strDepDep.sFLAG_BLOQUEIO, "'", "''") & "'"
            ' The limit arrives as text; commas become dots, and the value is parsed and
            ' reformatted with the invariant culture, so "150,75" yields the unquoted numeric
            ' literal 150.75. A value such as "1.500,75" becomes "1.500.75", fails to parse, and
            ' the method returns an empty string through the Catch; Nothing fails the same way.
            Dim sVlrLimite As String = Decimal.Parse(strDepDep.dVLR_LIMITE.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)

            ' Opens the outer block that runs only when the client exists; its END is appended
            ' after the upsert, and the three string pieces must keep BEGIN and END matched for
            ' the batch to compile.
            sReturn = " IF EXISTS(SELECT COD_CLIENTE FROM TB_CLIENTE 
                 WHERE COD_CLIENTE=" & strDepDep.sCOD_CLIENTE & ") 
 BEGIN 
"

            ' Updates when a row with this client and consumer already exists, otherwise inserts
            ' one that also carries the two key columns; both branches stamp DTA_ULT_ALTERACAO
            ' with the server clock through GETDATE().
            sReturn = sReturn & " IF EXISTS(SELECT COD_CONSUMIDOR FROM TB_CONSUMIDOR_SEC 
                 WHERE COD_CLIENTE=" & strDepDep.sCOD_CLIENTE & "
                 AND COD_CONSUMIDOR=" & strDepDep.sCOD_CONSUMIDOR & ")
  BEGIN
     UPDATE TB_CONSUMIDOR_SEC SET 
        COD_LOJA=" & strDepDep.sCOD_LOJA & ",
        COD_CONSUMIDOR_RELAC=" & strDepDep.sCOD_CONSUMIDOR_RELAC & ",
        COD_TIPO_CONSUMIDOR=" & strDepDep.sCOD_TIPO_CONSUMIDOR & ",
        OBSERVACAO=" & strDepDep.sOBSERVACAO & ",
        VLR_LIMITE=" & sVlrLimite & ",
        FLAG_BLOQUEIO=" & strDepDep.sFLAG_BLOQUEIO & ",
        FLAG_LIMITE=" & strDepDep.sFLAG_LIMITE & ",
        FLAG_SEXO=" & strDepDep.sFLAG_SEXO & ",
        FLAG_MILHAGEM=" & strDepDep.sFLAG_MILHAGEM & ",
        NOME_CONSUMIDOR=" & strDepDep.sNOME_CONSUMIDOR & ",
        COD_DEPENDENTE=" & strDepDep.sCOD_DEPENDENTE & ",
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_CLIENTE=" & strDepDep.sCOD_CLIENTE & " 
        AND COD_CONSUMIDOR=" & strDepDep.sCOD_CONSUMIDOR & "
  END
  ELSE
  BEGIN
     INSERT INTO TB_CONSUMIDOR_SEC 
        (COD_CLIENTE,         COD_CONSUMIDOR, 
         COD_LOJA,         COD_CONSUMIDOR_RELAC,
         NOME_CONSUMIDOR,
         COD_TIPO_CONSUMIDOR,
         OBSERVACAO,         FLAG_BLOQUEIO, 
         FLAG_LIMITE,         FLAG_MILHAGEM,
         FLAG_SEXO,         COD_DEPENDENTE,         VLR_LIMITE, DTA_ULT_ALTERACAO)
        VALUES
        (" & strDepDep.sCOD_CLIENTE & ",         " & strDepDep.sCOD_CONSUMIDOR & ", 
         " & strDepDep.sCOD_LOJA & ",         " & strDepDep.sCOD_CONSUMIDOR_RELAC & ",
         " & strDepDep.sNOME_CONSUMIDOR & ",
         " & strDepDep.sCOD_TIPO_CONSUMIDOR & ",
         " & strDepDep.sOBSERVACAO & ",         " & strDepDep.sFLAG_BLOQUEIO & ",
         " & strDepDep.sFLAG_LIMITE & ",
         " & strDepDep.sFLAG_MILHAGEM & ",
         " & strDepDep.sFLAG_SEXO & ",
         " & strDepDep.sCOD_DEPENDENTE & ", 
         " & sVlrLimite & ",GETDATE())
  END 
"

            ' Closes the client-exists block opened by the first piece of the batch.
            sReturn = sReturn & " END 
"


        Catch ex As Exception
            ' Any failure above, including an unparsable limit, discards the partial text; callers
            ' see String.Empty rather than an exception.
            sReturn = String.Empty
        End Try
        Return sReturn
    End Function
    ''' <summary>
    ''' Builds a TB_CONTATO upsert keyed by COD_CLIENTE and NS_CONTATO with values embedded as
    ''' literals, quoted the same way as in UpdateConsumidorSec; unlike that method it does not
    ''' first check that the client exists.
    ''' </summary>
    Public Shared Function UpdateContato(strContato As TB_CONTATO) As String
        Dim sReturn As String
        Try
            ' COD_LOJA and COD_TIPO_CONTATO may be absent and then become NULL; the other four
            ' fields are always quoted, so Nothing or empty is written as an empty string literal.
            If strContato.sCOD_LOJA Is Nothing OrElse strContato.sCOD_LOJA = String.Empty Then
                strContato.sCOD_LOJA = "NULL"
            Else
                strContato.sCOD_LOJA = "'" & Replace(strContato.sCOD_LOJA, "'", "''") & "'"
            End If

            If strContato.sCOD_TIPO_CONTATO Is Nothing OrElse strContato.sCOD_TIPO_CONTATO = String.Empty Then
                strContato.sCOD_TIPO_CONTATO = "NULL"
            Else
                strContato.sCOD_TIPO_CONTATO = "'" & Replace(strContato.sCOD_TIPO_CONTATO, "'", "''") & "'"
            End If

            strContato.sCOD_CLIENTE = "'" & Replace(strContato.sCOD_CLIENTE, "'", "''") & "'"
            strContato.sNOME_CONTATO = "'" & Replace(strContato.sNOME_CONTATO, "'", "''") & "'"
            strContato.sDSC_CONTATO = "'" & Replace(strContato.sDSC_CONTATO, "'", "''") & "'"
            strContato.sNS_CONTATO = "'" & Replace(strContato.sNS_CONTATO, "'", "''") & "'"

            ' The existence check and the UPDATE's WHERE use the same client and NS_CONTATO pair,
            ' so a contact is identified by both together, and a pair not yet stored produces an
            ' insert.
            sReturn = " IF EXISTS(SELECT NS_CONTATO FROM TB_CONTATO 
                 WHERE COD_CLIENTE=" & strContato.sCOD_CLIENTE & "
                 AND NS_CONTATO=" & strContato.sNS_CONTATO & ")
  BEGIN
     UPDATE TB_CONTATO SET 
        COD_LOJA=" & strContato.sCOD_LOJA & ",
        NOME_CONTATO=" & strContato.sNOME_CONTATO & ",
        DSC_CONTATO=" & strContato.sDSC_CONTATO & ",
        COD_TIPO_CONTATO=" & strContato.sCOD_TIPO_CONTATO & ",
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_CLIENTE=" & strContato.sCOD_CLIENTE & " 
        AND NS_CONTATO=" & strContato.sNS_CONTATO & "
  END
  ELSE
  BEGIN
     INSERT INTO TB_CONTATO 
        (COD_CLIENTE,         NS_CONTATO, 
         COD_LOJA,         NOME_CONTATO,
         DSC_CONTATO,
         COD_TIPO_CONTATO,
         DTA_ULT_ALTERACAO)
        VALUES
        (" & strContato.sCOD_CLIENTE & ",         " & strContato.sNS_CONTATO & ", 
         " & strContato.sCOD_LOJA & ",         " & strContato.sNOME_CONTATO & ",
         " & strContato.sDSC_CONTATO & ",
         " & strContato.sCOD_TIPO_CONTATO & ",
         GETDATE())
  END"
        Catch ex As Exception
            sReturn = String.Empty
        End Try
        Return sReturn
    End Function

    Public Shared Function UpdateControlado() As String
        Dim sReturn As String
        Try
            sReturn = " IF EXISTS(SELECT COD_PRODUTO FROM TB_CONTROLADO 
              WHERE COD_PRODUTO=@CODPRODUTO AND COD_LOJA=@CODLOJA AND COD_MS=@CODMS)
  BEGIN
  
     UPDATE TB_CONTROLADO SET 
        COD_DCB=@CODDCB,
        DSC_APRESENTACAO=@DSCAPRESENTACAO,
        DSC_SUBSTANCIA=@DSCSUBSTANCIA,
        COD_RECEITUARIO=@CODRECEITUARIO,
        COD_TIPO_LIVRO=@CODTIPOLIVRO,
        DSC_LISTA=@DSCLISTA,
        FLG_BMPO=@FLGBMPO,
        FLG_MENSAL=@FLGMENSAL,
        STS_CONTROLADO=@STSCONTROLADO, 
        QTD_PADRAO=@QTDPADRAO,
        FLG_SNGPC=@FLGSNGPC,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_PRODUTO=@CODPRODUTO 
        AND COD_LOJA=@CODLOJA AND COD_MS=@CODMS
  END
  ELSE
  BEGIN
     IF EXISTS(SELECT COD_PRODUTO FROM TB_CONTROLADO 
               WHERE COD_PRODUTO=@CODPRODUTO AND COD_LOJA=@CODLOJA)
     BEGIN
        DELETE TB_CONTROLADO
               WHERE COD_PRODUTO=@CODPRODUTO AND COD_LOJA=@CODLOJA
     END
     INSERT INTO TB_CONTROLADO 
        (COD_PRODUTO, COD_MS,
         COD_DCB, COD_LOJA, 
         DSC_APRESENTACAO, DSC_SUBSTANCIA,
         COD_RECEITUARIO, COD_TIPO_LIVRO, DSC_LISTA,
         FLG_BMPO, FLG_MENSAL, STS_CONTROLADO,
         QTD_PADRAO, FLG_SNGPC, DTA_ULT_ALTERACAO)
        VALUES
        (@CODPRODUTO, @CODMS,
         @CODDCB, @CODLOJA, 
         @DSCAPRESENTACAO, @DSCSUBSTANCIA,
         @CODRECEITUARIO, @CODTIPOLIVRO, @DSCLISTA,
         @FLGBMPO, @FLGMENSAL, @STSCONTROLADO,
         @QTDPADRAO, @FLGSNGPC, GETDATE())
  END"
        Catch ex As Exception
            sReturn = String.Empty
        End Try

        Return sReturn

    End Function
    ''' <summary>
    ''' Parameterized upsert of TB_CREDIARIO keyed by COD_CREDIARIO and COD_LOJA; the caller binds
    ''' each @ value, and the update branch rewrites every listed non-key column while the keys stay
    ''' as they were.
    ''' </summary>
    Public Shared Function UpdateCrediario() As String
        Dim sReturn As String
        Try
            sReturn = " IF EXISTS(SELECT COD_CREDIARIO FROM TB_CREDIARIO WHERE
                    COD_CREDIARIO=@CODCREDIARIO AND COD_LOJA=@CODLOJA)
  BEGIN
     UPDATE TB_CREDIARIO SET 
        COD_USUARIO=@CODUSUARIO,
        NRO_INICIAL=@NROINICIAL,
        QTD_PARCELAS=@QTDPARCELAS,
        QTD_PERIODO=@QTDPERIODO,
        VLR_MINIMO=@VLRMINIMO,
        PER_JUROS=@PERJUROS,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_CREDIARIO=@CODCREDIARIO 
        AND COD_LOJA=@CODLOJA
  END
  ELSE
  BEGIN
     INSERT INTO TB_CREDIARIO 
        (COD_CREDIARIO, COD_LOJA, COD_USUARIO,
         NRO_INICIAL, QTD_PARCELAS, QTD_PERIODO, 
         VLR_MINIMO, PER_JUROS, DTA_ULT_ALTERACAO)
        VALUES
        (@CODCREDIARIO, @CODLOJA, @CODUSUARIO,
         @NROINICIAL, @QTDPARCELAS, @QTDPERIODO,
         @VLRMINIMO, @PERJUROS, GETDATE())
  END"
        Catch ex As Exception
            sReturn = String.Empty
        End Try

        Return sReturn

    End Function
    ''' <summary>
    ''' Parameterized upsert of TB_CURVAS keyed by IDE_ABC, FLG_ABC and COD_LOJA together; an
    ''' existing row only has PER_ABC and its alteration date changed.
    ''' </summary>
    Public Shared Function UpdateCurvas() As String
        Dim sReturn As String
        Try
            sReturn = " IF EXISTS(SELECT IDE_ABC FROM TB_CURVAS WHERE IDE_ABC=@IDEABC AND FLG_ABC=@FLGABC AND COD_LOJA=@CODLOJA)
  BEGIN
     UPDATE TB_CURVAS SET 
        PER_ABC=@PERABC,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE IDE_ABC=@IDEABC AND FLG_ABC=@FLGABC AND COD_LOJA=@CODLOJA
  END
  ELSE
  BEGIN
     INSERT INTO TB_CURVAS 
        (IDE_ABC, FLG_ABC, COD_LOJA, PER_ABC, DTA_ULT_ALTERACAO)
        VALUES
        (@IDEABC, @FLGABC, @CODLOJA, @PERABC, GETDATE())
  END"
        Catch ex As Exception
            sReturn = String.Empty
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Parameterized upsert of TB_DADOS_BANCO keyed by IDE_DADOS_BANCO and COD_LOJA. The insert
    ''' lists its columns in a different order from the update, ending with DIG_AGENCIA, and its
    ''' VALUES list follows that same order, so a column added here must go into both insert lists
    ''' at matching positions and into the update.
    ''' </summary>
    Public Shared Function UpdateDadosBco() As String
        Dim sReturn As String
        Try
            sReturn = " IF EXISTS(SELECT IDE_DADOS_BANCO FROM TB_DADOS_BANCO WHERE IDE_DADOS_BANCO=@IDEDADOSBANCO AND COD_LOJA=@CODLOJA)
  BEGIN
     UPDATE TB_DADOS_BANCO SET 
        COD_BANCO=@CODBANCO,
        NRO_AGENCIA=@NROAGENCIA,
        DIG_AGENCIA=@DIGAGENCIA,
        NRO_MODALIDADE=@NROMODALIDADE,
        NRO_CONTA=@NROCONTA,
        DIG_CONTA=@DIGCONTA,
        NRO_CARTEIRA=@NROCARTEIRA,
        DSC_BAIRRO=@DSCBAIRRO,
        DSC_COMPLEMENTO=@DSCCOMPLEMENTO,
        DSC_ENDERECO=@DSCENDERECO,
        DSC_MUNICIPIO=@DSCMUNICIPIO,
        NRO_CEP=@NROCEP,
        NRO_DDD=@NRODDD,
        NRO_TELEFONE=@NROTELEFONE,
        NRO_DDD_FAX=@NRODDDFAX,
        NRO_FAX=@NROFAX,
        STS_DADOS=@STSDADOS,
        DSC_EMAIL=@DSCEMAIL,
        DSC_CONTATO=@DSCCONTATO,
        VLR_SALDO=@VLRSALDO,
        NRO_DIAS=@NRODIAS,
        VLR_INICIAL=@VLRINICIAL,
        DTA_INICIAL=@DTAINICIAL,
        UF=@UF,
        FLG_TIPO=@FLGTIPO,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE IDE_DADOS_BANCO=@IDEDADOSBANCO AND COD_LOJA=@CODLOJA 
  END
  ELSE
  BEGIN
     INSERT INTO TB_DADOS_BANCO 
        (IDE_DADOS_BANCO, COD_LOJA, COD_BANCO, NRO_AGENCIA, NRO_MODALIDADE,
         NRO_CONTA, DIG_CONTA, NRO_CARTEIRA, DSC_BAIRRO, DSC_COMPLEMENTO,
         DSC_ENDERECO, DSC_MUNICIPIO, NRO_CEP, NRO_DDD, NRO_TELEFONE,
         NRO_DDD_FAX, NRO_FAX, STS_DADOS, DSC_EMAIL, DSC_CONTATO,
         VLR_SALDO, NRO_DIAS, VLR_INICIAL, DTA_INICIAL, UF,
         FLG_TIPO, DTA_ULT_ALTERACAO, DIG_AGENCIA)
        VALUES
        (@IDEDADOSBANCO, @CODLOJA, @CODBANCO, @NROAGENCIA, @NROMODALIDADE,
         @NROCONTA, @DIGCONTA, @NROCARTEIRA, @DSCBAIRRO, @DSCCOMPLEMENTO,
         @DSCENDERECO, @DSCMUNICIPIO, @NROCEP, @NRODDD, @NROTELEFONE,
         @NRODDDFAX, @NROFAX, @STSDADOS, @DSCEMAIL, @DSCCONTATO,
         @VLRSALDO, @NRODIAS, @VLRINICIAL, @DTAINICIAL, @UF,
         @FLGTIPO, GETDATE(), @DIGAGENCIA )
  END"
        Catch ex As Exception
            sReturn = String.Empty
        End Try
        Return sReturn
    End Function
    Public Shared Function UpdateDadosOperacao()
        Dim sReturn As Object
        Try
            sReturn = "  IF EXISTS (SELECT COD_CLASSIFICACAO FROM TB_DADOS_OPERACAO 
              WHERE
              COD_CLASSIFICACAO =@CODCLASSIFICACAO AND
              FLG_TIPO_OPERACAO=@FLGTIPOOPERACAO AND
              FLG_OPERACAO=@FLGOPERACAO AND
              FLG_CGCPF =@FLGCGCPF AND
              FLG_ESTADO =@FLGESTADO AND
              COD_LOJA=@CODLOJA AND
              COD_PRODUTO =@CODPRODUTO)
  BEGIN
     UPDATE TB_DADOS_OPERACAO SET 
        COD_TRIBUTACAO = @CODTRIBUTACAO,
        COD_SITUACAO = @CODSITUACAO,
        PER_TRIBUTACAO = @PERTRIBUTACAO, 
        IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = @CODCFOP),
        PER_DESONERADO = @PERDESONERADO, 
        FLG_DESONERADO = @FLGDESONERADO 
     WHERE
        COD_CLASSIFICACAO = @CODCLASSIFICACAO AND
        FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO AND
        FLG_OPERACAO = @FLGOPERACAO AND
        FLG_CGCPF = @FLGCGCPF AND 
        FLG_ESTADO = @FLGESTADO AND
        COD_LOJA = @CODLOJA AND
        COD_PRODUTO = @CODPRODUTO
  END
  ELSE
  BEGIN
     INSERT INTO TB_DADOS_OPERACAO 
       (COD_CLASSIFICACAO,
        COD_TRIBUTACAO,
        COD_SITUACAO,
        FLG_TIPO_OPERACAO,
        FLG_OPERACAO,
        PER_TRIBUTACAO,
        FLG_CGCPF,
        FLG_ESTADO,
        COD_LOJA,
        COD_PRODUTO,
        IDE_CFOP, 
        PER_DESONERADO, 
        FLG_DESONERADO) 
     VALUES
       (@CODCLASSIFICACAO,
        @CODTRIBUTACAO,
        @CODSITUACAO,
        @FLGTIPOOPERACAO,
        @FLGOPERACAO, 
        @PERTRIBUTACAO,
        @FLGCGCPF,
        @FLGESTADO, 
        @CODLOJA,
        @CODPRODUTO,
        (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = @CODCFOP), 
        @PERDESONERADO, 
        @FLGDESONERADO) 
  END
"
        Catch ex As Exception
            sReturn = String.Empty
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Stamps DTA_DOWN with the server time on the TB_DELETADO rows of this store and flag that
    ''' have no stamp yet; the DTA_DOWN IS NULL filter leaves rows stamped by an earlier run
    ''' untouched.
    ''' </summary>
    Public Shared Function Update_Deletado(ByVal sCodLoja As String, ByVal sFlgDeletado As String) As String
        Dim sReturn As String
        Try
            sCodLoja = Replace(sCodLoja, "'", "''")
            sFlgDeletado = Replace(sFlgDeletado, "'", "''")
            ' Atualiza Data sFlgDeletado
            sReturn = " UPDATE TB_DELETADO SET " & _
                      " DTA_DOWN = GETDATE() " & _
                      " WHERE " & _
                                  " COD_LOJA = '" & sCodLoja & "' AND " & _
                                  " FLG_DELETADO ='" & sFlgDeletado & "' AND " & _
                                  " DTA_DOWN IS NULL "

            ' Ends the statement with CR LF, so results appended one after another keep each
            ' statement on its own line.
            sReturn = sReturn & "" & ControlChars.CrLf
        Catch ex As Exception
            sReturn = String.Empty
        End Try

        Return sReturn

    End Function
    ''' <summary>
    ''' Stamps DTA_DOWN on the TB_DELETADO rows of one deleted item, matched by store, flag, code
    ''' and deletion day. Unlike the two-argument overload it does not require DTA_DOWN to be NULL,
    ''' so rows already stamped receive the new time.
    ''' </summary>
    Public Shared Function Update_Deletado(ByVal sCodLoja As String, ByVal sDtDeletado As String, ByVal sFlgDeletado As String, _
                                            ByVal sCodDeletado As String, Optional ByVal sCodAuxiliar As String = "") As String
        Dim sReturn As String
        Try
            sCodLoja = Replace(sCodLoja, "'", "''")
            ' Style 112 in the CONVERT below renders DTA_DELETADO as eight digits, year then month
            ' then day with no separators and no time, so sDtDeletado must use exactly that form;
            ' any other layout matches no rows rather than raising an error.
            sDtDeletado = Replace(sDtDeletado, "'", "''")
            sFlgDeletado = Replace(sFlgDeletado, "'", "''")
            sCodDeletado = Replace(sCodDeletado, "'", "''")
            ' Atualiza Data sFlgDeletado
            sReturn = " UPDATE TB_DELETADO SET " & _
                      " DTA_DOWN = GETDATE() " & _
                      " WHERE " & _
                                  " COD_LOJA = '" & sCodLoja & "' AND " & _
                                  " CONVERT(VARCHAR,DTA_DELETADO,112) = '" & sDtDeletado & "' AND " & _
                                  " FLG_DELETADO ='" & sFlgDeletado & "' AND " & _
                                  " COD_DELETADO = '" & sCodDeletado & "' "
            ' VB string comparison treats Nothing as equal to String.Empty, so both the default
            ' and Nothing leave out the COD_AUXILIAR filter; any other value adds it with quotes
            ' doubled.
            If sCodAuxiliar <> String.Empty Then
                sReturn = sReturn & " AND COD_AUXILIAR = '" & Replace(sCodAuxiliar, "'", "''") & "' "
            End If
            sReturn = sReturn & "" & ControlChars.CrLf
        Catch ex As Exception
            sReturn = String.Empty
        End Try

        Return sReturn

    End Function
    ''' <summary>
    ''' Ensures TB_DOWN has a row for the store, then writes sData into the column named DTA_
    ''' followed by sTabela and records sVersao in INF_VERSAO. For sTabela CLIENTE the column is
    ''' [DTA_CLIENTE]; closing brackets in the name are doubled so the bracketed identifier stays
    ''' whole, and a column that does not exist fails only when the batch runs.
    ''' </summary>
    Public Shared Function Update_Down(ByVal sCodLoja As String, ByVal sTabela As String, ByVal sData As String, ByVal sVersao As String) As String
        Dim sReturn As String
        Try
            sCodLoja = Replace(sCodLoja, "'", "''")
            sData = Replace(sData, "'", "''")
            ' The insert is skipped for an empty store code, so the UPDATE then reaches only rows
            ' whose COD_LOJA is already empty. sData is sent as quoted text, leaving any
            ' conversion to the column's type to SQL Server.
            sVersao = Replace(sVersao, "'", "''")
            ' Atualiza Data Touch
            sReturn = _
                " If NOT EXISTS (SELECT COD_LOJA FROM TB_DOWN WHERE COD_LOJA = '" & sCodLoja & "') AND '" & sCodLoja & "' <> '' " & ControlChars.CrLf & _
                " BEGIN " & ControlChars.CrLf & _
                "   INSERT INTO TB_DOWN (COD_LOJA) VALUES ('" & sCodLoja & "')" & ControlChars.CrLf & _
                " END " & ControlChars.CrLf & _
                " UPDATE TB_DOWN SET " & ControlChars.CrLf & _
                " [DTA_" & Replace(sTabela, "]", "]]") & "] = '" & sData & "', " & ControlChars.CrLf & _
                " INF_VERSAO = '" & sVersao & "' " & ControlChars.CrLf & _
                " WHERE " & _
                                " COD_LOJA = '" & sCodLoja & "' " & ControlChars.CrLf
        Catch ex As Exception
            sReturn = String.Empty
        End Try

        Return sReturn

    End Function

    Public Shared Function UpdateeCommerceConfig() As String
        Dim sReturn As String
        Try
            sReturn = " IF EXISTS(SELECT COD_ECOMMERCE FROM TB_ECOMMERCE_CONFIG " & _
                     " WHERE " & _
                               " COD_ECOMMERCE= @CODECOMMERCE AND " & _
                               " COD_LOJA = @CODLOJA ) " & ControlChars.CrLf & _
                     "  BEGIN" & ControlChars.CrLf & _
                     " UPDATE TB_ECOMMERCE_CONFIG SET " & ControlChars.CrLf & _
                     " DSC_ECOMMERCE=@DSCECOMMERCE," & ControlChars.CrLf & _
                     " STATUS_ECOMMERCE=@STATUSECOMMERCE," & ControlChars.CrLf & _
                     " COD_LOJA=@CODLOJA," & ControlChars.CrLf & _
                     " DTA_ULT_ALTERACAO=GETDATE()" & ControlChars.CrLf & _
                     " WHERE " & _
                              " COD_ECOMMERCE= @CODECOMMERCE AND " & _
                              " COD_LOJA = @CODLOJA  " & ControlChars.CrLf & _
                     "  END" & ControlChars.CrLf & _
                     "  ELSE" & ControlChars.CrLf & _
                     "  BEGIN" & ControlChars.CrLf & _
                     "     INSERT INTO TB_ECOMMERCE_CONFIG( " & ControlChars.CrLf & _
                     " COD_ECOMMERCE, " & _
                     " DSC_ECOMMERCE, " & _
                     " STATUS_ECOMMERCE, " & _
                     " COD_LOJA, " & _
                     " DTA_ULT_ALTERACAO)" & ControlChars.CrLf & _
                     " VALUES (" & ControlChars.CrLf & _
                     " @CODECOMMERCE, " & _
                     " @DSCECOMMERCE, " & _
                     " @STATUSECOMMERCE, " & _
                     " @CODLOJA, " & _
                     " GETDATE())" & ControlChars.CrLf & _
                     "  END " & ControlChars.CrLf

        Catch ex As Exception
            sReturn = String.Empty
        End Try
        Return sReturn

    End Function

End Class
