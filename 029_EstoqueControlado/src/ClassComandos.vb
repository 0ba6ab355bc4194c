Public Class ClassComandos

    ''' <summary>
    ''' Prepares a value for a single-quoted T-SQL literal by doubling every apostrophe, so a name
    ''' such as O'NEIL becomes O''NEIL and the quote inside no longer ends the literal early. A
    ''' Nothing argument comes back as Nothing, which then concatenates as an empty string, so an
    ''' absent structure field produces '' in the command rather than an exception. Callers still
    ''' write the surrounding quotes themselves; Texto only escapes what goes between them, and only
    ''' values passed through it get this treatment.
    ''' </summary>
    Private Shared Function Texto(sValor As String) As String
        ' The Is Nothing test comes first because calling Replace on a Nothing string throws
        ' NullReferenceException; the If operator evaluates only the branch it selects, so Replace
        ' never runs on Nothing.
        Return If(sValor Is Nothing, sValor, sValor.Replace("'", "''"))
    End Function

#Region "- ATUALIZAÇÃO DE CONTROLADO -"

    ''' <summary>
    ''' Returns one T-SQL batch that either inserts the controlled-drug record for a movement item
    ''' or overwrites the existing one, and in both branches marks the matching
    ''' TB_ITENS_MOVIMENTACAO row as controlled and stores sCR in its NRO_CRM. The branch is chosen
    ''' by the server when the batch runs, so the caller sends the text once without knowing whether
    ''' the record already exists. bLote matters only in the update branch; a new row always
    ''' receives sLote. bLote is declared ByRef but is only read.
    ''' </summary>
    Public Shared Function AtualizaControlados(strAtualiza As EstruturaControlados.AtualizaControlados, ByRef bLote As Boolean) As String
        'objetivo montar comando pra atualizar um novo controlado ou atualizar o existente
        'parametros Atualização estrutura
        'Data   : 20/02/2013
        'Retorno String Comando

        Dim sComando As String = ""

        Try
            ' The existence test uses the six columns that identify the item in every WHERE clause
            ' of this batch: store, product, IDE_SEQFIS, movement flag, movement number and
            ' movement date. Keeping the same six everywhere means the branch that runs and the
            ' rows it touches are decided by the same key; dropping one column here but not below
            ' would let the insert add a row that the later updates also match. The check reads
            ' with NOLOCK, so it does not wait on locks held by other sessions.
            sComando = " IF NOT EXISTS(SELECT COD_PRODUTO                                " & vbCrLf
            sComando = sComando & "                FROM TB_ITENS_CONTROLADO (NOLOCK) IC                " & vbCrLf
            sComando = sComando & "                WHERE                                               " & vbCrLf
            ' Text key values go through Texto before being quoted, so a store or product code
            ' holding an apostrophe still gives a well-formed literal; the same escaped value is
            ' repeated wherever that key appears later in the batch, keeping every comparison
            ' identical.
            sComando = sComando & "                IC.COD_LOJA = '" & Texto(strAtualiza.sLoja) & "' AND                  " & vbCrLf
            sComando = sComando & "                IC.COD_PRODUTO = '" & Texto(strAtualiza.sProduto) & "' AND               " & vbCrLf
            sComando = sComando & "                IC.IDE_SEQFIS = " & strAtualiza.iSeqfis & " AND                   " & vbCrLf
            sComando = sComando & "                IC.FLG_MOVIMENTACAO ='" & Texto(strAtualiza.sFlg) & "' AND           " & vbCrLf
            sComando = sComando & "                IC.NRO_MOVIMENTACAO = '" & Texto(strAtualiza.sMovimentacao) & "' AND  " & vbCrLf
            ' DTA_MOVIMENTACAO is compared for equality with the text sDataMovimentacao, which SQL
            ' Server converts to a date-time, so the value must carry the full date and time
            ' stored on the item; a date-only value matches only items recorded exactly at
            ' midnight.
            sComando = sComando & "                IC.DTA_MOVIMENTACAO = '" & Texto(strAtualiza.sDataMovimentacao) & "') " & vbCrLf

            ' Insert branch, run only when no TB_ITENS_CONTROLADO row has those six key values.
            ' The column list here and the VALUES list below are positional, so a column added or
            ' moved in one must be added or moved at the same position in the other; otherwise
            ' data lands in the wrong column, or the counts differ and SQL Server rejects the
            ' whole batch.
            sComando = sComando & " BEGIN                                     " & vbCrLf
            sComando = sComando & " INSERT INTO  TB_ITENS_CONTROLADO(            " & vbCrLf
            sComando = sComando & " COD_PRODUTO,                                 " & vbCrLf
            sComando = sComando & " COD_LOJA,                                    " & vbCrLf
            sComando = sComando & " NRO_MOVIMENTACAO,                            " & vbCrLf
            sComando = sComando & " DTA_MOVIMENTACAO,                            " & vbCrLf
            sComando = sComando & " COD_MS,                                      " & vbCrLf
            sComando = sComando & " FLG_MOVIMENTACAO,                            " & vbCrLf
            sComando = sComando & " IDE_SEQFIS,                                  " & vbCrLf
            sComando = sComando & " DTA_RECEITA,                                 " & vbCrLf
            sComando = sComando & " DSC_NOTIFICACAO,                             " & vbCrLf
            sComando = sComando & " QTD_RECEITA,                                 " & vbCrLf
            sComando = sComando & " NRO_LOTE,                                    " & vbCrLf
            sComando = sComando & " COD_CID,                                     " & vbCrLf
            sComando = sComando & " FLG_PROLONGADO,                              " & vbCrLf
            sComando = sComando & " DSC_OBSERVACAO,                              " & vbCrLf
            sComando = sComando & " DSC_COMPRADOR,                               " & vbCrLf
            sComando = sComando & " NRO_DOCUMENTO,                               " & vbCrLf
            sComando = sComando & " COD_TIPO_DOCUMENTO,                          " & vbCrLf
            sComando = sComando & " COD_UF,                                      " & vbCrLf
            sComando = sComando & " COD_ORGAO,                                   " & vbCrLf
            sComando = sComando & " DSC_PACIENTE,                                " & vbCrLf
            sComando = sComando & " NRO_IDADE,                                   " & vbCrLf
            sComando = sComando & " FLG_SEXO,                                    " & vbCrLf
            sComando = sComando & " MUNICIPIO,                                   " & vbCrLf
            sComando = sComando & " BAIRRO,                                      " & vbCrLf
            sComando = sComando & " NOME_LOGRADOURO,                             " & vbCrLf
            sComando = sComando & " NRO_IMOVEL,                                  " & vbCrLf
            sComando = sComando & " NRO_CEP,                                     " & vbCrLf
            sComando = sComando & " NRO_FONE)                                    " & vbCrLf

            sComando = sComando & " VALUES (                                     " & vbCrLf
            ' VALUES follow the column list one for one, starting with product then store, so the
            ' order differs from the existence test above. Each text value is quoted after Texto,
            ' so an empty or Nothing structure field is stored as an empty string, never as NULL.
            sComando = sComando & " '" & Texto(strAtualiza.sProduto) & "',                         " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sLoja) & "',                            " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sMovimentacao) & "',                    " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sDataMovimentacao) & "',                " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sMs) & "',                              " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sFlg) & "',                             " & vbCrLf
            ' IDE_SEQFIS is written without quotes, as in the existence test and the later WHERE
            ' clauses, so iSeqfis becomes a numeric literal; a value of 3 is written as 3.
            sComando = sComando & "  " & strAtualiza.iSeqfis & ",                           " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sDataRec) & "',                         " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sNotificacao) & "',                     " & vbCrLf
            ' dQtdReceita is concatenated through its default ToString form and then quoted, so
            ' SQL Server converts the text to the QTD_RECEITA column type; it is not passed
            ' through Texto.
            sComando = sComando & " '" & strAtualiza.dQtdReceita & "',                      " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sLote) & "',                            " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sCid) & "',                             " & vbCrLf
            ' FLG_PROLONGADO is filled from the sUsu field of the structure; the update branch
            ' below and both branches of AtualizaControladosNew use the same pairing, so renaming
            ' either side means changing all four places.
            sComando = sComando & " '" & Texto(strAtualiza.sUsu) & "',                             " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sObservacao) & "',                      " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sComprador) & "',                       " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sDocumento) & "',                       " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sTipoDoc) & "',                         " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sUF) & "',                              " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sOrgao) & "',                           " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sPaciente) & "',                        " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sIdade) & "',                           " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sSexo) & "',                            " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sMunicipio) & "',                       " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sBairro) & "',                          " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sLogradouro) & "',                      " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sNumImovel) & "',                       " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sCep) & "',                             " & vbCrLf
            sComando = sComando & " '" & Texto(strAtualiza.sFone) & "')                            " & vbCrLf

            ' Still inside the insert branch: the movement row with the same six key values gets
            ' NRO_CRM from sCR and FLG_CONTROLE 'S'. The list queries treat FLG_CONTROLE 'S' as
            ' controlled, and ListaMovimentacao marks rows with FLG_CONTROLE 'N' or NULL with '*',
            ' so without this step a newly registered item could still appear as not controlled
            ' there.
            sComando = sComando & " UPDATE TB_ITENS_MOVIMENTACAO SET          " & vbCrLf
            sComando = sComando & " NRO_CRM ='" & Texto(strAtualiza.sCR) & "',                     " & vbCrLf
            sComando = sComando & " FLG_CONTROLE = 'S' " & vbCrLf
            sComando = sComando & " WHERE                                        " & vbCrLf
            sComando = sComando & " COD_LOJA ='" & Texto(strAtualiza.sLoja) & "' AND               " & vbCrLf
            sComando = sComando & " COD_PRODUTO ='" & Texto(strAtualiza.sProduto) & "' AND         " & vbCrLf
            sComando = sComando & " NRO_MOVIMENTACAO ='" & Texto(strAtualiza.sMovimentacao) & "' AND " & vbCrLf
            sComando = sComando & " IDE_SEQFIS =" & strAtualiza.iSeqfis & " AND               " & vbCrLf
            sComando = sComando & " FLG_MOVIMENTACAO ='" & Texto(strAtualiza.sFlg) & "' AND           " & vbCrLf
            sComando = sComando & " DTA_MOVIMENTACAO ='" & Texto(strAtualiza.sDataMovimentacao) & "' " & vbCrLf
            ' The END closing the insert branch is appended without a line break; the ELSE text
            ' that follows begins with spaces, so the batch reads END and ELSE on one line
            ' separated by blanks, which T-SQL accepts. Any edit here must keep at least one space
            ' between the two keywords.
            sComando = sComando & "END         "

            sComando = sComando & " ElSE                                      " & vbCrLf
            sComando = sComando & " BEGIN                                        " & vbCrLf
            ' Update branch: the record already exists, so every editable prescription, buyer,
            ' patient and address column is overwritten with the structure's current values,
            ' including blanks, which means a field left empty in the structure clears what was
            ' stored before.
            sComando = sComando & " UPDATE TB_ITENS_CONTROLADO SET               " & vbCrLf
            sComando = sComando & " DSC_OBSERVACAO ='" & Texto(strAtualiza.sObservacao) & "',      " & vbCrLf
            sComando = sComando & " DTA_RECEITA = '" & Texto(strAtualiza.sDataRec) & "' ,          " & vbCrLf
            sComando = sComando & " QTD_RECEITA ='" & strAtualiza.dQtdReceita & "',         " & vbCrLf
            ' NRO_LOTE joins the SET list only when bLote is True. It sits between assignments
            ' that all end with a comma, so including or leaving it out never leaves a dangling
            ' comma before the next column.
            If bLote Then
                sComando = sComando & " NRO_LOTE ='" & Texto(strAtualiza.sLote) & "' ,           " & vbCrLf
            End If
            sComando = sComando & " DSC_NOTIFICACAO ='" & Texto(strAtualiza.sNotificacao) & "' ,   " & vbCrLf
            sComando = sComando & " COD_CID = '" & Texto(strAtualiza.sCid) & "' ,                  " & vbCrLf
            sComando = sComando & " FLG_PROLONGADO='" & Texto(strAtualiza.sUsu) & "',              " & vbCrLf
            sComando = sComando & " DSC_COMPRADOR ='" & Texto(strAtualiza.sComprador) & "',        " & vbCrLf
            sComando = sComando & " NRO_DOCUMENTO ='" & Texto(strAtualiza.sDocumento) & "',        " & vbCrLf
            sComando = sComando & " COD_TIPO_DOCUMENTO ='" & Texto(strAtualiza.sTipoDoc) & "',     " & vbCrLf
            sComando = sComando & " COD_UF = '" & Texto(strAtualiza.sUF) & "' ,                    " & vbCrLf
            sComando = sComando & " COD_ORGAO =  '" & Texto(strAtualiza.sOrgao) & "' ,             " & vbCrLf
            sComando = sComando & " DSC_PACIENTE='" & Texto(strAtualiza.sPaciente) & "' ,          " & vbCrLf
            sComando = sComando & " NRO_IDADE ='" & Texto(strAtualiza.sIdade) & "' ,                 " & vbCrLf
            sComando = sComando & " FLG_SEXO ='" & Texto(strAtualiza.sSexo) & "' ,                 " & vbCrLf
            sComando = sComando & " MUNICIPIO = '" & Texto(strAtualiza.sMunicipio) & "',           " & vbCrLf
            sComando = sComando & " BAIRRO =    '" & Texto(strAtualiza.sBairro) & "',              " & vbCrLf
            sComando = sComando & " NOME_LOGRADOURO = '" & Texto(strAtualiza.sLogradouro) & "',    " & vbCrLf
            sComando = sComando & " NRO_IMOVEL = '" & Texto(strAtualiza.sNumImovel) & "',          " & vbCrLf
            sComando = sComando & " NRO_CEP = '" & Texto(strAtualiza.sCep) & "',                   " & vbCrLf
            sComando = sComando & " NRO_FONE = '" & Texto(strAtualiza.sFone) & "'                  " & vbCrLf
            ' The WHERE repeats the six key columns of the existence test, so the rows updated are
            ' exactly the ones that made NOT EXISTS false, and IDE_SEQFIS keeps separate items of
            ' the same movement apart.
            sComando = sComando & " WHERE                                        " & vbCrLf
            sComando = sComando & " COD_LOJA ='" & Texto(strAtualiza.sLoja) & "' AND               " & vbCrLf
            sComando = sComando & " COD_PRODUTO ='" & Texto(strAtualiza.sProduto) & "' AND         " & vbCrLf
            sComando = sComando & " NRO_MOVIMENTACAO ='" & Texto(strAtualiza.sMovimentacao) & "' AND  " & vbCrLf
            sComando = sComando & " FLG_MOVIMENTACAO ='" & Texto(strAtualiza.sFlg) & "' AND           " & vbCrLf
            sComando = sComando & " DTA_MOVIMENTACAO = '" & Texto(strAtualiza.sDataMovimentacao) & "'" & vbCrLf
            sComando = sComando & " AND  IDE_SEQFIS =" & strAtualiza.iSeqfis & "          " & vbCrLf

            ' Same movement-row update as in the insert branch, repeated because each branch of
            ' IF...ELSE is its own BEGIN...END block; editing a controlled record therefore also
            ' refreshes NRO_CRM from sCR and marks the movement row with FLG_CONTROLE 'S' again.
            sComando = sComando & " UPDATE TB_ITENS_MOVIMENTACAO SET           " & vbCrLf
            sComando = sComando & " NRO_CRM ='" & Texto(strAtualiza.sCR) & "',                        " & vbCrLf
            sComando = sComando & " FLG_CONTROLE = 'S' " & vbCrLf
            sComando = sComando & " WHERE                                          " & vbCrLf
            sComando = sComando & " COD_LOJA ='" & Texto(strAtualiza.sLoja) & "' AND                 " & vbCrLf
            sComando = sComando & " COD_PRODUTO ='" & Texto(strAtualiza.sProduto) & "' AND           " & vbCrLf
            sComando = sComando & " FLG_MOVIMENTACAO ='" & Texto(strAtualiza.sFlg) & "' AND           " & vbCrLf
            sComando = sComando & " NRO_MOVIMENTACAO ='" & Texto(strAtualiza.sMovimentacao) & "'     " & vbCrLf
            sComando = sComando & " AND IDE_SEQFIS =" & strAtualiza.iSeqfis & "           " & vbCrLf
            sComando = sComando & " AND DTA_MOVIMENTACAO ='" & Texto(strAtualiza.sDataMovimentacao) & "' " & vbCrLf
            ' Closes the ELSE block; the returned batch ends at this END with no trailing line
            ' break.
            sComando = sComando & "END                             "
        Catch ex As Exception
            sComando = False
        End Try
        Return sComando
    End Function

    ''' <summary>
    ''' Builds the same insert-if-absent batch as AtualizaControlados, but splits the update branch
    ''' in three. Prescription fields change only for this one item, while buyer fields and patient
    ''' fields change on every controlled row of the same movement (store, flag, number, date) whose
    ''' current DSC_COMPRADOR equals sKeyDscComprador, or whose DSC_PACIENTE equals sKeyDscPaciente,
    ''' ignoring product and IDE_SEQFIS. The caller passes the values as stored before editing.
    ''' bLote is ByVal here, and failures are shown to the user and an empty string is returned
    ''' instead of an exception.
    ''' </summary>
    Public Shared Function AtualizaControladosNew(strAtualiza As EstruturaControlados.AtualizaControlados, bLote As Boolean, sKeyDscComprador As String, sKeyDscPaciente As String) As String
        Dim sComando As String = ""

        Try
            ' Same existence test and positional column and VALUES lists as AtualizaControlados:
            ' the test and every later WHERE use store, product, IDE_SEQFIS, movement flag, number
            ' and date, and each VALUES entry has to stay at the same position as its column in
            ' the list above it.
            sComando &= " IF NOT EXISTS(SELECT COD_PRODUTO " & vbCrLf & _
                        "                FROM TB_ITENS_CONTROLADO (NOLOCK) IC " & vbCrLf & _
                        "                WHERE " & vbCrLf & _
                        "                IC.COD_LOJA = '" + Texto(strAtualiza.sLoja) + "' AND " & vbCrLf & _
                        "                IC.COD_PRODUTO = '" + Texto(strAtualiza.sProduto) + "' AND " & vbCrLf & _
                        "                IC.IDE_SEQFIS = " & strAtualiza.iSeqfis & " AND " & vbCrLf & _
                        "                IC.FLG_MOVIMENTACAO ='" + Texto(strAtualiza.sFlg) + "' AND " & vbCrLf & _
                        "                IC.NRO_MOVIMENTACAO = '" & Texto(strAtualiza.sMovimentacao) & "' AND " & vbCrLf & _
                        "                IC.DTA_MOVIMENTACAO = '" & Texto(strAtualiza.sDataMovimentacao) & "') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " INSERT INTO  TB_ITENS_CONTROLADO( " & vbCrLf & _
                        " COD_PRODUTO, " & vbCrLf & _
                        " COD_LOJA, " & vbCrLf & _
                        " NRO_MOVIMENTACAO, " & vbCrLf & _
                        " DTA_MOVIMENTACAO, " & vbCrLf & _
                        " COD_MS, " & vbCrLf & _
                        " FLG_MOVIMENTACAO, " & vbCrLf & _
                        " IDE_SEQFIS, " & vbCrLf & _
                        " DTA_RECEITA, " & vbCrLf & _
                        " DSC_NOTIFICACAO, " & vbCrLf & _
                        " QTD_RECEITA, " & vbCrLf & _
                        " NRO_LOTE, " & vbCrLf & _
                        " COD_CID, " & vbCrLf & _
                        " FLG_PROLONGADO, " & vbCrLf & _
                        " DSC_OBSERVACAO, " & vbCrLf & _
                        " DSC_COMPRADOR, " & vbCrLf & _
                        " NRO_DOCUMENTO, " & vbCrLf & _
                        " COD_TIPO_DOCUMENTO, " & vbCrLf & _
                        " COD_UF, " & vbCrLf & _
                        " COD_ORGAO, " & vbCrLf & _
                        " DSC_PACIENTE, " & vbCrLf & _
                        " NRO_IDADE, " & vbCrLf & _
                        " FLG_SEXO, " & vbCrLf & _
                        " MUNICIPIO, " & vbCrLf & _
                        " BAIRRO, " & vbCrLf & _
                        " NOME_LOGRADOURO, " & vbCrLf & _
                        " NRO_IMOVEL, " & vbCrLf & _
                        " NRO_CEP, " & vbCrLf & _
                        " NRO_FONE) " & vbCrLf & _
                        " VALUES ( " & vbCrLf & _
                        " '" & Texto(strAtualiza.sProduto) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sLoja) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sMovimentacao) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sDataMovimentacao) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sMs) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sFlg) & "', " & vbCrLf & _
                        " " & strAtualiza.iSeqfis & ", " & vbCrLf & _
                        " '" & Texto(strAtualiza.sDataRec) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sNotificacao) & "', " & vbCrLf & _
                        " '" & strAtualiza.dQtdReceita & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sLote) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sCid) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sUsu) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sObservacao) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sComprador) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sDocumento) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sTipoDoc) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sUF) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sOrgao) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sPaciente) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sIdade) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sSexo) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sMunicipio) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sBairro) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sLogradouro) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sNumImovel) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sCep) & "', " & vbCrLf & _
                        " '" & Texto(strAtualiza.sFone) & "') " & vbCrLf

            ' Still inside the insert branch: marks the movement row for this item as controlled
            ' and stores sCR in NRO_CRM, so a freshly inserted record and its movement row agree
            ' before the END closes the block.
            sComando &= " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbCrLf & _
                        " NRO_CRM = '" & Texto(strAtualiza.sCR) & "', " & vbCrLf & _
                        " FLG_CONTROLE = 'S' " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " COD_LOJA = '" & Texto(strAtualiza.sLoja) & "' AND " & vbCrLf & _
                        " COD_PRODUTO = '" & Texto(strAtualiza.sProduto) & "' AND " & vbCrLf & _
                        " NRO_MOVIMENTACAO = '" & Texto(strAtualiza.sMovimentacao) & "' AND " & vbCrLf & _
                        " IDE_SEQFIS = " & strAtualiza.iSeqfis & " AND " & vbCrLf & _
                        " FLG_MOVIMENTACAO = '" & Texto(strAtualiza.sFlg) & "' AND " & vbCrLf & _
                        " DTA_MOVIMENTACAO = '" & Texto(strAtualiza.sDataMovimentacao) & "' " & vbCrLf

            ' Ends the insert branch and opens the update branch with the start of its SET list;
            ' the first assignment is appended next, which is why the optional lot assignment is
            ' placed before the fixed list below.
            sComando &= "END " & vbCrLf & _
                        " ElSE " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " UPDATE TB_ITENS_CONTROLADO SET " & vbCrLf

            ' NRO_LOTE is written first so that the fixed assignments after it keep their commas
            ' unchanged; when bLote is False the SET list simply starts with DSC_OBSERVACAO and
            ' the stored lot stays as it was.
            If bLote Then
                sComando &= " NRO_LOTE = '" & Texto(strAtualiza.sLote) & "', " & vbCrLf
            End If

            ' Prescription data for this single item, keyed by all six identifying columns.
            ' FLG_PROLONGADO is the last assignment and has no trailing comma, so anything added
            ' after it needs one. Buyer, patient and address columns are absent from this
            ' statement because the next two statements write them across the movement.
            sComando &= " DSC_OBSERVACAO = '" & Texto(strAtualiza.sObservacao) & "', " & vbCrLf & _
                        " DTA_RECEITA = '" & Texto(strAtualiza.sDataRec) & "', " & vbCrLf & _
                        " QTD_RECEITA = '" & strAtualiza.dQtdReceita & "', " & vbCrLf & _
                        " DSC_NOTIFICACAO = '" & Texto(strAtualiza.sNotificacao) & "', " & vbCrLf & _
                        " COD_CID = '" & Texto(strAtualiza.sCid) & "', " & vbCrLf & _
                        " FLG_PROLONGADO= '" & Texto(strAtualiza.sUsu) & "' " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " COD_LOJA = '" & Texto(strAtualiza.sLoja) & "' AND " & vbCrLf & _
                        " COD_PRODUTO = '" & Texto(strAtualiza.sProduto) & "' AND " & vbCrLf & _
                        " FLG_MOVIMENTACAO = '" & Texto(strAtualiza.sFlg) & "' AND " & vbCrLf & _
                        " NRO_MOVIMENTACAO = '" & Texto(strAtualiza.sMovimentacao) & "' AND " & vbCrLf & _
                        " DTA_MOVIMENTACAO = '" & Texto(strAtualiza.sDataMovimentacao) & "' " & vbCrLf & _
                        " AND IDE_SEQFIS = " & strAtualiza.iSeqfis & " " & vbCrLf

            ' Copies buyer, document and address data to every controlled row of the same movement
            ' whose buyer still equals sKeyDscComprador. Example: a sale with three controlled
            ' products all stored with buyer A, edited to buyer B with sKeyDscComprador set to A,
            ' leaves all three rows showing B. If sKeyDscComprador matches no stored buyer, the
            ' buyer and address fields stay as they were on every row, including the row being
            ' edited.
            sComando &= "    UPDATE " & vbCrLf & _
                        "       TB_ITENS_CONTROLADO SET " & vbCrLf & _
                        "          DSC_COMPRADOR = '" & Texto(strAtualiza.sComprador) & "', " & vbCrLf & _
                        "          NRO_DOCUMENTO = '" & Texto(strAtualiza.sDocumento) & "', " & vbCrLf & _
                        "          COD_TIPO_DOCUMENTO = '" & Texto(strAtualiza.sTipoDoc) & "', " & vbCrLf & _
                        "          COD_UF = '" & Texto(strAtualiza.sUF) & "', " & vbCrLf & _
                        "          COD_ORGAO = '" & Texto(strAtualiza.sOrgao) & "', " & vbCrLf & _
                        "          MUNICIPIO = '" & Texto(strAtualiza.sMunicipio) & "', " & vbCrLf & _
                        "          BAIRRO = '" & Texto(strAtualiza.sBairro) & "', " & vbCrLf & _
                        "          NOME_LOGRADOURO = '" & Texto(strAtualiza.sLogradouro) & "', " & vbCrLf & _
                        "          NRO_IMOVEL = '" & Texto(strAtualiza.sNumImovel) & "', " & vbCrLf & _
                        "          NRO_CEP = '" & Texto(strAtualiza.sCep) & "', " & vbCrLf & _
                        "          NRO_FONE = '" & Texto(strAtualiza.sFone) & "' " & vbCrLf & _
                        "       WHERE " & vbCrLf & _
                        "          COD_LOJA = '" & Texto(strAtualiza.sLoja) & "' AND " & vbCrLf & _
                        "          FLG_MOVIMENTACAO = '" & Texto(strAtualiza.sFlg) & "' AND " & vbCrLf & _
                        "          NRO_MOVIMENTACAO = '" & Texto(strAtualiza.sMovimentacao) & "' AND " & vbCrLf & _
                        "          DTA_MOVIMENTACAO = '" & Texto(strAtualiza.sDataMovimentacao) & "' AND " & vbCrLf & _
                        "          DSC_COMPRADOR = '" & Texto(sKeyDscComprador) & "' " & vbCrLf

            ' Same propagation for patient name, age and sex, matched on the previous patient name
            ' in sKeyDscPaciente instead of the buyer; address columns are written only by the
            ' buyer statement above, so a patient change alone does not move them.
            sComando &= "    UPDATE " & vbCrLf & _
                        "       TB_ITENS_CONTROLADO SET " & vbCrLf & _
                        "          DSC_PACIENTE = '" & Texto(strAtualiza.sPaciente) & "', " & vbCrLf & _
                        "          NRO_IDADE = '" & Texto(strAtualiza.sIdade) & "', " & vbCrLf & _
                        "          FLG_SEXO = '" & Texto(strAtualiza.sSexo) & "' " & vbCrLf & _
                        "       WHERE " & vbCrLf & _
                        "          COD_LOJA = '" & Texto(strAtualiza.sLoja) & "' AND " & vbCrLf & _
                        "          FLG_MOVIMENTACAO = '" & Texto(strAtualiza.sFlg) & "' AND " & vbCrLf & _
                        "          NRO_MOVIMENTACAO = '" & Texto(strAtualiza.sMovimentacao) & "' AND " & vbCrLf & _
                        "          DTA_MOVIMENTACAO = '" & Texto(strAtualiza.sDataMovimentacao) & "' AND " & vbCrLf & _
                        "          DSC_PACIENTE = '" & Texto(sKeyDscPaciente) & "' " & vbCrLf

            ' Marks the movement row for this item as controlled and stores sCR, as the insert
            ' branch does; the six-column key limits it to this one item even though the two
            ' statements above may have changed other rows of the movement.
            sComando &= " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbCrLf & _
                        " NRO_CRM = '" & Texto(strAtualiza.sCR) & "', " & vbCrLf & _
                        " FLG_CONTROLE = 'S' " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " COD_LOJA = '" & Texto(strAtualiza.sLoja) & "' AND " & vbCrLf & _
                        " COD_PRODUTO = '" & Texto(strAtualiza.sProduto) & "' AND " & vbCrLf & _
                        " FLG_MOVIMENTACAO = '" & Texto(strAtualiza.sFlg) & "' AND " & vbCrLf & _
                        " NRO_MOVIMENTACAO = '" & Texto(strAtualiza.sMovimentacao) & "' AND " & vbCrLf & _
                        " DTA_MOVIMENTACAO = '" & Texto(strAtualiza.sDataMovimentacao) & "' " & vbCrLf & _
                        " AND IDE_SEQFIS = " & strAtualiza.iSeqfis & " " & vbCrLf

            ' Closes the update branch; unlike AtualizaControlados, this batch ends with a line
            ' break after END.
            sComando &= "END " & vbCrLf
        Catch ex As Exception
            ' On any exception the partly built text is discarded and an empty string is returned,
            ' so callers have to treat an empty result as a failure rather than send half a batch
            ' to the server.
            sComando = ""
            ' The error is shown to the user here, so the caller receives no exception to catch
            ' and only sees the empty string.
            MessageBox.Show(ex.Message, "Erro AtualizaControladosNew", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return sComando
    End Function

#End Region

#Region "- ATUALIZAÇÃO DE UM FARMACEUTICO -"

    ''' <summary>
    ''' Builds an UPDATE that rewrites name, CPF and CRF of one TB_USUARIO_SISTEMA row found by
    ''' COD_USUARIO_SISTEMA. All four values pass through Texto. Empty arguments are written as
    ''' empty strings rather than skipped, so the caller must supply every field as it should end
    ''' up, not only the ones that changed.
    ''' </summary>
    Public Shared Function AtualizaFarmaceutico(sCodUsu As String, sDscNome As String, sCpf As String, sCRF As String) As String
        'objetivo montar comando pra atualizar os dados do farmaceutico
        'parametros Codigo do usuario, nome, cpf, crf
        'Data   : 19/02/2013
        'Retorno String Comando

        Dim sComando As String = ""
        sComando = " UPDATE TB_USUARIO_SISTEMA SET " & vbCrLf
        sComando = sComando & " DSC_USUARIO_SISTEMA = '" & Texto(sDscNome) & "', " & vbCrLf
        sComando = sComando & " NRO_CGCPF = '" & Texto(sCpf) & "', " & vbCrLf
        ' The CRF value is stored in CD_MAT, which ListaFarmaceutico reads back under the alias
        ' CRF; renaming either side means changing both methods.
        sComando = sComando & " CD_MAT = '" & Texto(sCRF) & "' " & vbCrLf
        sComando = sComando & " WHERE " & vbCrLf
        ' The key comparison is the only condition, so a code that matches no user updates nothing
        ' and raises no error; the caller learns that only from the affected row count.
        sComando = sComando & " COD_USUARIO_SISTEMA = '" & Texto(sCodUsu) & "'" & vbCrLf
        Return sComando
    End Function

#End Region

#Region "- ATUALIZAÇÃO DE UMA LOJA -"

    ''' <summary>
    ''' Builds an UPDATE of one TB_EMPRESAS row selected by COD_LOJA, overwriting company names,
    ''' address, state registration, CNPJ and licence. Every argument passes through Texto, and
    ''' empty values replace what was stored rather than being skipped. sNroMovel is written to
    ''' NRO_IMOVEL. The columns written are a subset of those PsqLoja reads, so phone, fax and
    ''' DSC_LOJA are left untouched.
    ''' </summary>
    Public Shared Function AtualizaLoja(sCodLoja As String, sRazao As String, sFantasia As String, _
                                        sEndereco As String, sNroMovel As String, sBairro As String, _
                                        sMunicipio As String, sUf As String, sInscricao As String, _
                                        sCNPJ As String, sLicenca As String) As String
        'objetivo montar comando pra atualizar uma loja
        'Parametros 
        'Data   : 18/02/2013
        'Retorno String Comando

        Dim sComando As String = ""
        sComando = " UPDATE TB_EMPRESAS SET " & vbCrLf
        sComando = sComando & " DSC_RAZAO_SOCIAL = '" & Texto(sRazao) & "', " & vbCrLf
        sComando = sComando & " DSC_FANTASIA ='" & Texto(sFantasia) & "', " & vbCrLf
        sComando = sComando & " DSC_ENDERECO = '" & Texto(sEndereco) & "', " & vbCrLf
        sComando = sComando & " NRO_IMOVEL = '" & Texto(sNroMovel) & "', " & vbCrLf
        sComando = sComando & " DSC_BAIRRO = '" & Texto(sBairro) & "', " & vbCrLf
        sComando = sComando & " DSC_MUNICIPIO = '" & Texto(sMunicipio) & "', " & vbCrLf
        sComando = sComando & " UF = '" & Texto(sUf) & "', " & vbCrLf
        sComando = sComando & " DSC_INSCRICAO_ESTADUAL = '" & Texto(sInscricao) & "', " & vbCrLf
        sComando = sComando & " NRO_CNPJ = '" & Texto(sCNPJ) & "', " & vbCrLf
        ' NRO_LICENCA is the last SET item and carries no comma; a column appended after it needs
        ' one added here.
        sComando = sComando & " NRO_LICENCA = '" & Texto(sLicenca) & "' " & vbCrLf
        sComando = sComando & " WHERE " & vbCrLf
        ' COD_LOJA is the only key, so one store row is changed per call; a code that matches
        ' nothing changes nothing and raises no error.
        sComando = sComando & " COD_LOJA = '" & Texto(sCodLoja) & "' " & vbCrLf
        Return sComando
    End Function

#End Region

#Region "- EXCLUIR UMA MOVIMENTAÇÃO -"

    ''' <summary>
    ''' Builds a two-statement batch that undoes the controlled registration of one movement item:
    ''' the movement row gets FLG_CONTROLE 'N' and a new change date, and the matching
    ''' TB_ITENS_CONTROLADO row is deleted. Both statements filter on the same six key columns so
    ''' they act on the same item. sIdeSeq arrives as a string and is quoted, and SQL Server
    ''' converts it when comparing with IDE_SEQFIS. These values are placed between quotes as
    ''' passed, without Texto.
    ''' </summary>
    Public Shared Function Exclusao(sCodLoja As String, sCodProd As String, sNroMov As String, _
                                     sFlgMov As String, sDtMov As String, sIdeSeq As String) As String
        'objetivo montar comando pra deletar um registro de controlado e atualizar sua flag
        'parametros codigo da loja, do produto, numero da movimentação, Flag da movimentação, data da movimentação, sequencial
        'Data   : 21/02/2013
        'Retorno String/ null

        Dim sComando As String = ""
        ' With FLG_CONTROLE 'N' the item shows STS_CONTROLADO '*' in ListaMovimentacao and drops
        ' out of that list and of PsqDataMovimentacao when bExcluido is False, because their
        ' shared CASE marks items whose FLG_CONTROLE is 'N' or NULL.
        sComando = " UPDATE TB_ITENS_MOVIMENTACAO Set " & vbCrLf
        sComando = sComando & " FLG_CONTROLE = 'N', " & vbCrLf
        ' DTA_ULT_ALTERACAO is set with GETDATE(), the database server's clock, so the recorded
        ' change time does not depend on the workstation that builds the command.
        sComando = sComando & " DTA_ULT_ALTERACAO = GETDATE()  " & vbCrLf
        sComando = sComando & " WHERE " & vbCrLf
        sComando = sComando & " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf
        sComando = sComando & " COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf
        sComando = sComando & " NRO_MOVIMENTACAO = '" & sNroMov & "' AND " & vbCrLf
        sComando = sComando & " FLG_MOVIMENTACAO = '" & sFlgMov & "' AND " & vbCrLf
        sComando = sComando & " DTA_MOVIMENTACAO = '" & sDtMov & "' AND " & vbCrLf
        sComando = sComando & " IDE_SEQFIS = '" & sIdeSeq & "'  " & vbCrLf

        ' Removes the controlled-drug details for the item. Afterwards the LEFT JOINs to
        ' TB_ITENS_CONTROLADO in the search queries return NULLs for it, and SNGPC_Saida and
        ' SNGPC_SaidaGroup, which require ICO.NRO_MOVIMENTACAO IS NOT NULL, no longer report it.
        sComando = sComando & " DELETE TB_ITENS_CONTROLADO  " & vbCrLf
        sComando = sComando & " WHERE " & vbCrLf
        sComando = sComando & " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf
        sComando = sComando & " COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf
        sComando = sComando & " NRO_MOVIMENTACAO = '" & sNroMov & "' AND " & vbCrLf
        sComando = sComando & " FLG_MOVIMENTACAO = '" & sFlgMov & "' AND " & vbCrLf
        sComando = sComando & " DTA_MOVIMENTACAO = '" & sDtMov & "' AND " & vbCrLf
        sComando = sComando & " IDE_SEQFIS = '" & sIdeSeq & "'  " & vbCrLf
        Return sComando
    End Function

#End Region

#Region "- PSQ NOVO IDE SEQFIS -"

    ''' <summary>
    ''' Builds a one-value SELECT giving the next IDE_SEQFIS for a movement identified by store,
    ''' flag, number and date. Product is not part of the filter, so the number continues the
    ''' sequence shared by every item of that movement. The result is always a number, even for a
    ''' movement that has no items yet.
    ''' </summary>
    Public Shared Function NovoIde(sCodLoja As String, sFlgMov As String, sNroMov As String, sDtMov As String) As String
        'objetivo montar comando para trazer um novo sequencial de uma movimentação
        'parametros cod loja, flg da movimentação, numero da mov e data da mov
        'retornando um int
        Dim sComando As String = ""
        sComando = " SELECT " & vbCrLf
        ' MAX returns NULL when no row matches, so ISNULL turns it into 0 and the result is 1.
        ' Example: items with IDE_SEQFIS 1, 2 and 5 give 6; the gaps at 3 and 4 are not reused.
        sComando = sComando & " ISNULL(MAX(IDE_SEQFIS),0) + 1 " & vbCrLf
        sComando = sComando & " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf
        sComando = sComando & " WHERE " & vbCrLf
        sComando = sComando & " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf
        sComando = sComando & " FLG_MOVIMENTACAO = '" & sFlgMov & "' AND " & vbCrLf
        sComando = sComando & " NRO_MOVIMENTACAO = '" & sNroMov & "' AND " & vbCrLf
        sComando = sComando & " DTA_MOVIMENTACAO = '" & sDtMov & "' AND " & vbCrLf
        ' Rows whose IDE_SEQFIS fails ISNUMERIC are left out of the maximum.
        sComando = sComando & " ISNUMERIC(IDE_SEQFIS) = 1 " & vbCrLf
        Return sComando
    End Function

#End Region

#Region "- PESQUISA CONTROLADOS -"
    Public Shared Function PsqControlados(strMovControl As EstruturaControlados.MovimentacaoControlados) As String
        'Objetivo retornar um comando para pesquisa de produtos
        'parametros ESTRUTURA
        'Data   : 18/02/2013
        Dim sComando As String = ""

        Try
            ' @QTDANT takes QTD_ESTOQUE_ANTERIOR from the earliest item of this product and store
            ' on that day, so every item of the day shows the stock as it stood before the day's
            ' first movement, not before its own. If nothing matches, the assignment stores NULL
            ' and the SELECTs fall back to the item's own QTD_ESTOQUE_ANTERIOR through ISNULL.
            sComando &= " DECLARE @QTDANT AS DECIMAL(12,4)                            " & vbCrLf
            sComando &= " SELECT @QTDANT = (SELECT TOP(1) I.QTD_ESTOQUE_ANTERIOR      " & vbCrLf
            sComando &= "	                FROM TB_ITENS_MOVIMENTACAO (NOLOCK) I     " & vbCrLf
            sComando &= "	                WHERE                                     " & vbCrLf
            sComando &= "	                I.COD_PRODUTO ='" & strMovControl.sProduto & "' AND    " & vbCrLf
            sComando &= "	                I.COD_LOJA = '" & strMovControl.sLoja & "' AND         " & vbCrLf
            ' sDataMovimentacao must be a date without a time part, because ' 00:00:00' and '
            ' 23:59:59' are appended to bound the whole day; a value that already holds a time
            ' would produce text SQL Server cannot convert. A yyyymmdd value works here, which
            ' matters because the 'V' branch compares the same field with the style 112 form.
            sComando &= "	                I.DTA_MOVIMENTACAO  >= '" & strMovControl.sDataMovimentacao & " 00:00:00' AND " & vbCrLf
            sComando &= "	                I.DTA_MOVIMENTACAO  <= '" & strMovControl.sDataMovimentacao & " 23:59:59' AND  " & vbCrLf
            ' Items with IDE_SEQFIS 0 or below are ignored when picking the day's first stock, and
            ' ORDER BY DTA_MOVIMENTACAO ASC makes TOP(1) take the earliest time; items sharing
            ' that exact time have no further order, so which of them supplies the value is not
            ' fixed.
            sComando &= "	                I.IDE_SEQFIS > 0                   	     " & vbCrLf
            sComando &= "	                ORDER BY I.DTA_MOVIMENTACAO ASC)           " & vbCrLf

            ' 'M' variant: the occurrence description comes from TB_MOVIMENTACAO joined on store,
            ' exact date and number, then TB_OCORRENCIA_ESTOQUE, and is upper-cased. The lot
            ' prefers the controlled record's NRO_LOTE and falls back to the movement's. Unlike
            ' 'T' and 'V', no date filter is applied to the item, so it is found by store,
            ' product, IDE_SEQFIS and movement number alone.
            If strMovControl.sFlag = "M" Then 'CASO TENHA SIDO MOVIMENTADO
                sComando &= "SELECT	" & vbCrLf & _
                            "	IM.DTA_MOVIMENTACAO,                                    	" & vbCrLf & _
                            "	IM.IDE_SEQFIS,                                          	" & vbCrLf & _
                            "	IM.COD_PRODUTO,                                         	" & vbCrLf & _
                            "	CO.COD_MS,                                              	" & vbCrLf & _
                            "	IM.DSC_PRODUTO,                                         	" & vbCrLf & _
                            "   ICO.NRO_MOVIMENTACAO AS NRO_CONTROLADO,                  " & vbCrLf & _
                            "	IM.COD_LOJA,                                            	" & vbCrLf & _
                            "	IM.NRO_MOVIMENTACAO,                                    	" & vbCrLf & _
                            "	IM.DTA_MOVIMENTACAO,                                    	" & vbCrLf & _
                            "	ISNULL(ICO.NRO_LOTE,IM.NRO_LOTE) AS NRO_LOTE,           	" & vbCrLf & _
                            "	IM.FLG_CONTROLE,                                        	" & vbCrLf & _
                            "	IM.FLG_MOVIMENTACAO AS FLG_MOV,                         	" & vbCrLf & _
                            "	UPPER(OCE.DSC_OCORRENCIA_ESTOQUE) AS MOVIMENTACAO,   	   " & vbCrLf & _
                            "	ISNULL(@QTDANT, IM.QTD_ESTOQUE_ANTERIOR ) AS QTD_ESTOQUE_ANTERIOR,    	" & vbCrLf & _
                            "	IM.QTD_PEDIDO AS QTD_PEDIDO,           	               " & vbCrLf & _
                            "	CO.COD_RECEITUARIO,                                     	" & vbCrLf & _
                            "	UPPER(RE.DSC_RECEITUARIO) AS RECEITA, 	                  " & vbCrLf & _
                            "   ISNULL(F.DSC_FANTASIA,'') AS DSC_FABRICANTE " & vbCrLf & _
                            "FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM 	                  " & vbCrLf & _
                            "LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) ICO ON         " & vbCrLf & _
                            "	ICO.COD_LOJA = IM.COD_LOJA And                           " & vbCrLf & _
                            "	ICO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And           " & vbCrLf & _
                            "	ICO.COD_PRODUTO = IM.COD_PRODUTO And                     " & vbCrLf & _
                            "	ICO.IDE_SEQFIS = IM.IDE_SEQFIS                        	" & vbCrLf & _
                            "LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON           " & vbCrLf & _
                            "	PE.COD_LOJA = IM.COD_LOJA And                            " & vbCrLf & _
                            "	PE.COD_PRODUTO = IM.COD_PRODUTO                       	" & vbCrLf & _
                            "LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON                " & vbCrLf & _
                            "	CO.COD_LOJA = PE.COD_LOJA And                            " & vbCrLf & _
                            "	CO.COD_PRODUTO = PE.COD_PRODUTO                       	" & vbCrLf & _
                            "LEFT OUTER JOIN TB_MOVIMENTACAO (NOLOCK) MO ON              " & vbCrLf & _
                            "	MO.COD_LOJA = IM.COD_LOJA And                            " & vbCrLf & _
                            "	MO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And            " & vbCrLf & _
                            "	MO.NRO_MOVIMENTACAO = IM.NRO_MOVIMENTACAO                " & vbCrLf & _
                            "LEFT OUTER JOIN TB_OCORRENCIA_ESTOQUE (NOLOCK) OCE ON       " & vbCrLf & _
                            "	OCE.COD_OCORRENCIA_ESTOQUE = MO.COD_OCORRENCIA_ESTOQUE 	" & vbCrLf & _
                            "LEFT OUTER JOIN TB_RECEITUARIO (NOLOCK) RE ON                     	" & vbCrLf & _
                            "	RE.COD_RECEITUARIO = CO.COD_RECEITUARIO  	               " & vbCrLf & _
                            "  LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                            "  PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
                            "	LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) F ON " & vbCrLf & _
                            "	 F.COD_FABRICANTE = PB.COD_FABRICANTE " & vbCrLf & _
                            " WHERE                                                      " & vbCrLf & _
                            "  IM.COD_LOJA = '" & strMovControl.sLoja & "' AND                        " & vbCrLf & _
                            "  IM.COD_PRODUTO ='" & strMovControl.sProduto & "' AND                   " & vbCrLf & _
                            "  IM.IDE_SEQFIS = '" & strMovControl.iSeqfis & "' AND                    " & vbCrLf & _
                            "  IM.NRO_MOVIMENTACAO = '" & strMovControl.sMovimentacao & "' AND        " & vbCrLf & _
                            "  (ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND           " & vbCrLf & _
                            "   ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D')             " & vbCrLf
            ElseIf strMovControl.sFlag = "T" Then
                ' 'T' variant: TB_MOVIMENTACAO is matched by calendar day, both dates converted
                ' with style 112, and by NRO_TRANSLOJA equal to the item's movement number, and
                ' the occurrence must also match the item's FLG_OPERACAO. The store name read
                ' through TB_TRANSLOJA, destination when MO.FLG_OPERACAO is 'E' and origin
                ' otherwise, is returned in DSC_FABRICANTE. An empty controlled lot falls back to
                ' the movement lot, which ISNULL alone would not do since it keeps ''.
                sComando &= "SELECT " & vbCrLf & _
                            " IM.DTA_MOVIMENTACAO, " & vbCrLf & _
                            " IM.IDE_SEQFIS, " & vbCrLf & _
                            " IM.COD_PRODUTO, " & vbCrLf & _
                            " CO.COD_MS, " & vbCrLf & _
                            " IM.DSC_PRODUTO, " & vbCrLf & _
                            " ICO.NRO_MOVIMENTACAO AS NRO_CONTROLADO, " & vbCrLf & _
                            " IM.COD_LOJA, " & vbCrLf & _
                            " IM.NRO_MOVIMENTACAO, " & vbCrLf & _
                            " IM.DTA_MOVIMENTACAO, " & vbCrLf & _
                            " CASE WHEN ISNULL(ICO.NRO_LOTE,'') = '' THEN ISNULL(IM.NRO_LOTE,'') ELSE ISNULL(ICO.NRO_LOTE,'') END AS NRO_LOTE, " & vbCrLf & _
                            " IM.FLG_CONTROLE, " & vbCrLf & _
                            " IM.FLG_MOVIMENTACAO AS FLG_MOV, " & vbCrLf & _
                            " UPPER(OCE.DSC_OCORRENCIA_ESTOQUE) AS MOVIMENTACAO, " & vbCrLf & _
                            " ISNULL(@QTDANT, IM.QTD_ESTOQUE_ANTERIOR ) AS QTD_ESTOQUE_ANTERIOR, " & vbCrLf & _
                            " IM.QTD_PEDIDO AS QTD_PEDIDO, " & vbCrLf & _
                            " CO.COD_RECEITUARIO, " & vbCrLf & _
                            " UPPER(RE.DSC_RECEITUARIO) AS RECEITA, " & vbCrLf & _
                            " ISNULL(E.DSC_FANTASIA,'') AS DSC_FABRICANTE " & vbCrLf & _
                            " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf & _
                            " LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) ICO ON " & vbCrLf & _
                            " ICO.COD_LOJA = IM.COD_LOJA AND " & vbCrLf & _
                            " ICO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And           " & vbCrLf & _
                            " ICO.COD_PRODUTO = IM.COD_PRODUTO And                     " & vbCrLf & _
                            " ICO.IDE_SEQFIS = IM.IDE_SEQFIS                        	" & vbCrLf & _
                            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON           " & vbCrLf & _
                            " PE.COD_LOJA = IM.COD_LOJA And                            " & vbCrLf & _
                            " PE.COD_PRODUTO = IM.COD_PRODUTO                       	" & vbCrLf & _
                            " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON                " & vbCrLf & _
                            " CO.COD_LOJA = PE.COD_LOJA And                            " & vbCrLf & _
                            " CO.COD_PRODUTO = PE.COD_PRODUTO                       	" & vbCrLf & _
                            " LEFT OUTER JOIN TB_MOVIMENTACAO (NOLOCK) MO ON              " & vbCrLf & _
                            " MO.COD_LOJA = IM.COD_LOJA And                            " & vbCrLf & _
                            " CONVERT(VARCHAR,MO.DTA_MOVIMENTACAO,112) = CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) And            " & vbCrLf & _
                            " MO.NRO_TRANSLOJA = IM.NRO_MOVIMENTACAO                " & vbCrLf & _
                            " LEFT OUTER JOIN TB_OCORRENCIA_ESTOQUE (NOLOCK) OCE ON       " & vbCrLf & _
                            " OCE.COD_OCORRENCIA_ESTOQUE = MO.COD_OCORRENCIA_ESTOQUE AND	" & vbCrLf & _
                            " OCE.TIP_OCORRENCIA_ESTOQUE = IM.FLG_OPERACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_TRANSLOJA (NOLOCK) T ON " & vbCrLf & _
                            " T.NRO_TRANSLOJA = MO.NRO_TRANSLOJA " & vbCrLf & _
                            " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf & _
                            " E.COD_LOJA = (CASE WHEN MO.FLG_OPERACAO = 'E' THEN T.COD_LOJA_DESTINO ELSE COD_LOJA_ORIGEM END) " & vbCrLf & _
                            " LEFT OUTER JOIN TB_RECEITUARIO (NOLOCK) RE ON                     	" & vbCrLf & _
                            " RE.COD_RECEITUARIO = CO.COD_RECEITUARIO  	               " & vbCrLf & _
                            " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                            " PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
                            " WHERE                                                      " & vbCrLf & _
                            " IM.COD_LOJA = '" & strMovControl.sLoja & "' AND                        " & vbCrLf & _
                            " IM.COD_PRODUTO ='" & strMovControl.sProduto & "' AND                   " & vbCrLf & _
                            " IM.IDE_SEQFIS = '" & strMovControl.iSeqfis & "' AND                    " & vbCrLf & _
                            " IM.NRO_MOVIMENTACAO = '" & strMovControl.sMovimentacao & "' AND        " & vbCrLf & _
                            " IM.DTA_MOVIMENTACAO  >= '" & strMovControl.sDataMovimentacao & " 00:00:00' AND " & vbCrLf & _
                            " IM.DTA_MOVIMENTACAO  <= '" & strMovControl.sDataMovimentacao & " 23:59:59' AND  " & vbCrLf & _
                            " (ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND           " & vbCrLf & _
                            "  ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D')             " & vbCrLf
            ElseIf strMovControl.sFlag = "R" Then
                ' 'R' variant: the invoice is found in TB_NOTA by number equal to the movement
                ' number, same store and exact date-time, and the supplier name comes from
                ' TB_FABRICANTE through the invoice's COD_RELACIONA. TB_FABRICANTE is joined a
                ' second time as FAB for the product's manufacturer, so the aliases F and FAB must
                ' not be swapped. MOVIMENTACAO is always the fixed text 'COMPRA/ENTRADA'.
                sComando &= "SELECT 	                                 " & vbCrLf & _
                            "	IM.COD_LOJA,                           " & vbCrLf & _
                            "	IM.DTA_MOVIMENTACAO,	                  " & vbCrLf & _
                            "	IM.NRO_MOVIMENTACAO,                   " & vbCrLf & _
                            "	N.NRO_NOTA,                            " & vbCrLf & _
                            "	IM.IDE_SEQFIS,	                        " & vbCrLf & _
                            "	CO.COD_MS,  	                        " & vbCrLf & _
                            "  ICO.NRO_MOVIMENTACAO AS NRO_CONTROLADO,                  " & vbCrLf & _
                            "	IM.COD_PRODUTO,                        " & vbCrLf & _
                            "	IM.DSC_PRODUTO,                        " & vbCrLf & _
                            "	ISNULL(@QTDANT,IM.QTD_ESTOQUE_ANTERIOR) AS QTD_ESTOQUE_ANTERIOR,	" & vbCrLf & _
                            "	IM.QTD_PEDIDO,	                        " & vbCrLf & _
                            "	ISNULL(ICO.NRO_LOTE,IM.NRO_LOTE) AS NRO_LOTE, " & vbCrLf & _
                            "	IM.FLG_MOVIMENTACAO AS FLG_MOV,        " & vbCrLf & _
                            "	'COMPRA/ENTRADA'  AS MOVIMENTACAO,     " & vbCrLf & _
                            "	IM.FLG_OPERACAO,                       " & vbCrLf & _
                            "	IM.FLG_CONTROLE ,                      " & vbCrLf & _
                            "	F.DSC_FANTASIA,                        " & vbCrLf & _
                            "	CO.COD_RECEITUARIO,                    " & vbCrLf & _
                            "	RE.DSC_RECEITUARIO,                     " & vbCrLf & _
                            "  ISNULL(FAB.DSC_FANTASIA,'') AS DSC_FABRICANTE " & vbCrLf & _
                            "FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM 	" & vbCrLf & _
                            "	LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) ICO ON  " & vbCrLf & _
                            "	 ICO.COD_LOJA = IM.COD_LOJA And  " & vbCrLf & _
                            "	 ICO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And      " & vbCrLf & _
                            "	 ICO.COD_PRODUTO = IM.COD_PRODUTO And                " & vbCrLf & _
                            "	 ICO.IDE_SEQFIS = IM.IDE_SEQFIS 	" & vbCrLf & _
                            "LEFT OUTER JOIN TB_NOTA (NOLOCK)  N ON   " & vbCrLf & _
                            "	N.NRO_NOTA = IM.NRO_MOVIMENTACAO And   " & vbCrLf & _
                            "	N.COD_LOJA = IM.COD_LOJA AND	         " & vbCrLf & _
                            "	N.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO  	" & vbCrLf & _
                            "LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON  " & vbCrLf & _
                            "	PE.COD_LOJA = IM.COD_LOJA And          " & vbCrLf & _
                            "	PE.COD_PRODUTO = IM.COD_PRODUTO     	" & vbCrLf & _
                            "LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                            "	CO.COD_LOJA = PE.COD_LOJA And          " & vbCrLf & _
                            "	CO.COD_PRODUTO = PE.COD_PRODUTO     	" & vbCrLf & _
                            "LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) F ON  " & vbCrLf & _
                            "	F.COD_FABRICANTE = N.COD_RELACIONA  	 " & vbCrLf & _
                            "  LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                            "  PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
                            "	LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FAB ON " & vbCrLf & _
                            "	 FAB.COD_FABRICANTE = PB.COD_FABRICANTE " & vbCrLf & _
                            "LEFT OUTER JOIN TB_RECEITUARIO (NOLOCK) RE ON      " & vbCrLf & _
                            "	RE.COD_RECEITUARIO = CO.COD_RECEITUARIO " & vbCrLf & _
                            " WHERE                                    " & vbCrLf & _
                            "  IM.COD_LOJA = '" & strMovControl.sLoja & "' AND      " & vbCrLf & _
                            "  IM.COD_PRODUTO ='" & strMovControl.sProduto & "' AND " & vbCrLf & _
                            "  IM.IDE_SEQFIS = '" & strMovControl.iSeqfis & "' AND  " & vbCrLf & _
                            "  IM.NRO_MOVIMENTACAO = '" & strMovControl.sMovimentacao & "' AND " & vbCrLf & _
                            "  (ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND " & vbCrLf & _
                            "   ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D') " & vbCrLf
            ElseIf strMovControl.sFlag = "V" Then
                ' 'V' variant: returns the prescription, buyer, patient and address data of
                ' TB_ITENS_CONTROLADO for editing. FLG_CON is 'C' when a controlled record exists
                ' and 'I' otherwise. The prescriber comes from type 'O' TB_FABRICANTE rows with
                ' COD_INTERNO equal to NRO_CRM; an empty NRO_CRM is turned into NULL, so it
                ' matches no prescriber stored with an empty code. The day is compared in style
                ' 112, so sDataMovimentacao must be yyyymmdd, for example 20130228, for this
                ' branch to find the item.
                sComando &= "	SELECT                     	" & vbCrLf & _
                            "	 IM.COD_LOJA, 	               " & vbCrLf & _
                            "	 IM.DTA_MOVIMENTACAO,	      " & vbCrLf & _
                            "	 IM.NRO_MOVIMENTACAO,	      " & vbCrLf & _
                            "   ICO.NRO_MOVIMENTACAO AS NRO_CONTROLADO, " & vbCrLf & _
                            "	 IM.COD_PRODUTO,              " & vbCrLf & _
                            "	 IM.DSC_PRODUTO,	            " & vbCrLf & _
                            "	 CO.COD_MS,                   " & vbCrLf & _
                            "	 IM.IDE_SEQFIS,             	" & vbCrLf & _
                            "	 IM.FLG_CONTROLE,         	   " & vbCrLf & _
                            "	CASE WHEN ICO.NRO_MOVIMENTACAO  IS NOT NULL  THEN " & vbCrLf & _
                            "	 'C' ELSE 'I' END AS FLG_CON,  " & vbCrLf & _
                            "	 IM.FLG_MOVIMENTACAO AS FLG_MOV,  " & vbCrLf & _
                            " ' VENDA/SAÍDA' AS MOVIMENTACAO, " & vbCrLf & _
                            "	 IM.FLG_OPERACAO, 	          " & vbCrLf & _
                            "	 ISNULL(@QTDANT ,IM.QTD_ESTOQUE_ANTERIOR) AS QTD_ESTOQUE_ANTERIOR,        	" & vbCrLf & _
                            "	 ISNULL(IM.QTD_PEDIDO,0) AS QTD_PEDIDO ,                " & vbCrLf & _
                            "	 ISNULL(ICO.NRO_LOTE, IM.NRO_LOTE) AS NRO_LOTE,           	" & vbCrLf & _
                            "	 IM.NRO_CRM,                    " & vbCrLf & _
                            "	 FA.DSC_FANTASIA,               " & vbCrLf & _
                            "	 FA.DSC_ESPECIALISTA ,          " & vbCrLf & _
                            "	 FA.COD_ORGAO AS CR,            " & vbCrLf & _
                            "	 ICO.DTA_RECEITA,               " & vbCrLf & _
                            "	 CO.COD_RECEITUARIO,            " & vbCrLf & _
                            "	 ISNULL(ICO.QTD_RECEITA,0) AS QTD_RECEITA,               " & vbCrLf & _
                            "	 ICO.DSC_NOTIFICACAO,           " & vbCrLf & _
                            "	 ICO.DSC_OBSERVACAO,            " & vbCrLf & _
                            "	 ICO.DSC_COMPRADOR ,            " & vbCrLf & _
                            "	 ICO.NRO_DOCUMENTO,             " & vbCrLf & _
                            "	 ICO.COD_UF,                    " & vbCrLf & _
                            "	 ICO.COD_TIPO_DOCUMENTO,        " & vbCrLf & _
                            "	 ICO.COD_ORGAO AS ORIGEM,       " & vbCrLf & _
                            "	 ICO.DSC_PACIENTE,              " & vbCrLf & _
                            "	 ICO.NRO_IDADE,                 " & vbCrLf & _
                            "	 ICO.FLG_SEXO,                  " & vbCrLf & _
                            "	 ICO.COD_CID,                   " & vbCrLf & _
                            "	 ICO.FLG_PROLONGADO,            " & vbCrLf & _
                            "	 ICO.NOME_LOGRADOURO,           " & vbCrLf & _
                            "	 ICO.NRO_IMOVEL,                " & vbCrLf & _
                            "	 ICO.NRO_CEP,                   " & vbCrLf & _
                            "	 ICO.BAIRRO,                    " & vbCrLf & _
                            "	 ICO.MUNICIPIO,                 " & vbCrLf & _
                            "	 ICO.NRO_FONE,         	        " & vbCrLf & _
                            "   ISNULL(F.DSC_FANTASIA,'') AS DSC_FABRICANTE " & vbCrLf & _
                            "	FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM  	           " & vbCrLf & _
                            "	LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) ICO ON  " & vbCrLf & _
                            "	 ICO.COD_LOJA = IM.COD_LOJA And  " & vbCrLf & _
                            "	 ICO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And      " & vbCrLf & _
                            "	 ICO.COD_PRODUTO = IM.COD_PRODUTO And                " & vbCrLf & _
                            "	 ICO.IDE_SEQFIS = IM.IDE_SEQFIS 	" & vbCrLf & _
                            "	LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON    " & vbCrLf & _
                            "	 PE.COD_LOJA = IM.COD_LOJA And   " & vbCrLf & _
                            "	 PE.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
                            "	LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON          " & vbCrLf & _
                            "	 CO.COD_LOJA = PE.COD_LOJA And                        " & vbCrLf & _
                            "	 CO.COD_PRODUTO = PE.COD_PRODUTO 	                  " & vbCrLf & _
                            "	LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON           " & vbCrLf & _
                            "	 FA.COD_INTERNO = CASE WHEN IM.NRO_CRM = '' THEN NULL ELSE IM.NRO_CRM END AND                      " & vbCrLf & _
                            "	 FA.COD_TIPO_FABRICANTE ='O'                          " & vbCrLf & _
                            "  LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                            "  PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
                            "	LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) F ON " & vbCrLf & _
                            "	 F.COD_FABRICANTE = PB.COD_FABRICANTE " & vbCrLf & _
                            "	LEFT OUTER JOIN TB_TIPO_DOCUMENTO (NOLOCK) TDO ON     " & vbCrLf & _
                            "	 TDO.COD_TIPO_DOCUMENTO = ICO.COD_TIPO_DOCUMENTO   	" & vbCrLf & _
                            " WHERE                                                  " & vbCrLf & _
                            "   IM.COD_LOJA = '" & strMovControl.sLoja & "' AND                   " & vbCrLf & _
                            "   CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) = '" + strMovControl.sDataMovimentacao + "' AND" & vbCrLf & _
                            "   IM.NRO_MOVIMENTACAO = '" & strMovControl.sMovimentacao & "' AND   " & vbCrLf & _
                            "   IM.COD_PRODUTO ='" & strMovControl.sProduto & "' AND              " & vbCrLf & _
                            "   IM.IDE_SEQFIS = " & strMovControl.iSeqfis & " AND                 " & vbCrLf & _
                            "   (ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND      " & vbCrLf & _
                            "   ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D')      " & vbCrLf
            End If
        Catch exc As Exception
            ' Exceptions raised while building the text are rethrown with a fixed prefix and the
            ' caught exception's message only; the caught exception itself is not attached as
            ' InnerException.
            Throw New Exception("PsqDataMovimentacao -" & vbCrLf & exc.Message)
        End Try
        Return sComando
    End Function

#End Region

#Region "- PESQUISA POR DATA -"

    ''' <summary>
    ''' Builds the list of the latest days on which the store has sale, purchase, occurrence or
    ''' transfer items ('V','R','M','T') that count as controlled, through either the product's
    ''' stock flag or the item's FLG_CONTROLE. sDataMov narrows the list to one day. With bExcluido
    ''' False, items flagged '*' are removed before grouping, so a day whose only items are flagged
    ''' disappears. sCodLoja is ByRef but only read.
    ''' </summary>
    Public Shared Function PsqDataMovimentacao(ByRef sCodLoja As String, Optional sDataMov As String = "", Optional bExcluido As Boolean = True) As String
        'Objetivo Pesquisar o grid 
        'Parametros Código loja
        'Data   : 20/02/2013
        Dim sComando As String
        Try
            ' TOP(20) is applied after GROUP BY and ORDER BY, so it keeps the twenty latest
            ' distinct days, not twenty item rows. Each day is returned as text in style 103,
            ' dd/mm/yyyy.
            sComando = "	SELECT TOP(20) " & vbCrLf & _
                       "	CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,103) AS DTA_MOVIMENTACAO	" & vbCrLf & _
                       "	FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM	" & vbCrLf & _
                       " LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) ICO ON " & vbCrLf & _
                       " ICO.COD_LOJA = IM.COD_LOJA AND " & vbCrLf & _
                       " ICO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO AND " & vbCrLf & _
                       " ICO.COD_PRODUTO = IM.COD_PRODUTO AND " & vbCrLf & _
                       " ICO.IDE_SEQFIS = IM.IDE_SEQFIS " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON " & vbCrLf & _
                       "	PE.COD_PRODUTO = IM.COD_PRODUTO AND " & vbCrLf & _
                       "	PE.COD_LOJA = IM.COD_LOJA " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                       "	CO.COD_PRODUTO = PE.COD_PRODUTO " & vbCrLf & _
                       "	WHERE " & vbCrLf & _
                       "	IM.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf & _
                       "	IM.FLG_MOVIMENTACAO IN ('V','R','M','T') AND " & vbCrLf & _
                       "	(PE.FLAG_CONTROLE ='S' OR IM.FLG_CONTROLE = 'S') AND " & vbCrLf & _
                       "	ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND " & vbCrLf & _
                       "	ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D' " & vbCrLf
            ' With a date, only that day is searched, from 00:00:00 to 23:59:59, so sDataMov must
            ' be a date without time; Nothing or an empty string leaves the range open and the
            ' twenty latest days are returned instead.
            If Not String.IsNullOrEmpty(sDataMov) Then
                sComando &= " AND IM.DTA_MOVIMENTACAO >='" & sDataMov & " 00:00:00' " & vbCrLf & _
                            " AND IM.DTA_MOVIMENTACAO <='" & sDataMov & " 23:59:59' " & vbCrLf
            End If
            ' bExcluido False removes sales without a TB_ITENS_CONTROLADO record and items whose
            ' FLG_CONTROLE is 'N' or NULL. It is the same expression ListaMovimentacao returns as
            ' STS_CONTROLADO, so the day list and the item list agree on which items count.
            If Not bExcluido Then
                sComando &= " AND (CASE WHEN ISNULL(ICO.NRO_MOVIMENTACAO,'') = '' AND IM.FLG_MOVIMENTACAO = 'V' THEN '*' WHEN ISNULL(IM.FLG_CONTROLE,'N') = 'N' THEN '*' ELSE '' END) <> '*' " & vbCrLf
            End If
            ' Both the style 103 and style 112 forms are grouped because SQL Server requires ORDER
            ' BY expressions of a grouped query to be grouped too. Ordering on the style 112 text
            ' sorts by date: 05/03/2013 becomes 20130305 and comes before 28/02/2013, which is
            ' 20130228, whereas sorting the dd/mm/yyyy text descending would put 28/02 first.
            sComando &= " GROUP BY                                                          " & vbCrLf & _
                        "  CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,103),                    " & vbCrLf & _
                        "  CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112)                     " & vbCrLf & _
                        " ORDER BY                                                          " & vbCrLf & _
                        "  CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) DESC                " & vbCrLf
        Catch exc As Exception
            Throw New Exception("PsqDataMovimentacao -" & vbCrLf & exc.Message)
        End Try

        Return sComando

    End Function

#End Region

#Region "- PESQUISA LOJA -"

    ''' <summary>
    ''' Builds the store query used to fill the grid or fetch one store. All TB_EMPRESAS rows come
    ''' back when sCodLoja is Nothing or empty; otherwise a WHERE on COD_LOJA is appended. TB_UF is
    ''' LEFT joined, so a store whose UF has no match still appears, with DSC_UF NULL. sCodLoja is
    ''' ByRef but only read.
    ''' </summary>
    Public Shared Function PsqLoja(Optional ByRef sCodLoja As String = "") As String
        'Objetivo retornar um comando para pesquisa de lojas para abertura do grid ou pesquisa por codigo
        'parametros codigo loja
        'Data   : 15/02/2013
        Dim sComando As String
        Try
            sComando = "SELECT                                            " & vbCrLf & _
                        " E.COD_LOJA,                                      " & vbCrLf & _
                        " E.DSC_LOJA,                                      " & vbCrLf & _
                        " E.DSC_RAZAO_SOCIAL,                              " & vbCrLf & _
                        " E.DSC_FANTASIA,                                  " & vbCrLf & _
                        " E.NRO_CNPJ,                                      " & vbCrLf & _
                        " E.DSC_ENDERECO,                                  " & vbCrLf & _
                        " E.NRO_IMOVEL,                                    " & vbCrLf & _
                        " E.DSC_BAIRRO,                                    " & vbCrLf & _
                        " E.DSC_MUNICIPIO,                                 " & vbCrLf & _
                        " E.UF,                                            " & vbCrLf & _
                        " U.DSC_UF,                                        " & vbCrLf & _
                        " E.DSC_INSCRICAO_ESTADUAL,                        " & vbCrLf & _
                        " E.NRO_DDD,                                       " & vbCrLf & _
                        " E.NRO_TELEFONE,                                  " & vbCrLf & _
                        " E.DDD_FAX,                                       " & vbCrLf & _
                        " E.NRO_FAX,                                       " & vbCrLf & _
                        " E.NRO_LICENCA                                    " & vbCrLf & _
                        " FROM TB_EMPRESAS E                               " & vbCrLf & _
                        " LEFT OUTER JOIN TB_UF (NOLOCK) U ON " & vbCrLf & _
                        " U.UF = E.UF                                      " & vbCrLf

            ' The base query has no WHERE, so this branch starts one; any condition appended later
            ' would need WHERE or AND depending on whether this branch ran.
            If Not String.IsNullOrEmpty(sCodLoja) Then
                sComando &= " WHERE E.COD_LOJA ='" & sCodLoja & "' " & vbCrLf
            End If
        Catch exc As Exception
            Throw New Exception("PsqLoja -" & vbCrLf & exc.Message)
        End Try

        Return sComando
    End Function

#End Region

#Region "- PESQUISA DADOS LOTE MOVIMENTADO -"

    ''' <summary>
    ''' Builds a batch returning two result sets for one movement item: first the full
    ''' TB_ITENS_MOVIMENTACAO row with discounts, values and stock defaulted by ISNULL, then its
    ''' TB_ITENS_CONTROLADO record. Both filter on store, exact DTA_MOVIMENTACAO, product, movement
    ''' number, IDE_SEQFIS and flag, so sDataMovimentacao must hold the item's full date and time,
    ''' not only the day. The caller reads the sets in that order.
    ''' </summary>
    Public Shared Function PsqLoteMovimentado(strMovimentacao As EstruturaControlados.MovimentacaoControlados) As String
        'Objetivo Pesquisar o lote quando so vem 1 registro
        'Parametros estrutura
        'Data   : 22/02/2013

        Dim sComando As String
        Try
            ' QTD_EMBALAGEM defaults to 1 rather than 0 when NULL, unlike the value columns, so
            ' quantity times packaging keeps the quantity. The column list is the same set that
            ' LoteItensMovimentacao copies when it clones an item.
            sComando = " SELECT                " & vbCrLf & _
                        "   I.COD_LOJA,	      " & vbCrLf & _
                        "   I.COD_PRODUTO,	   " & vbCrLf & _
                        "   I.NRO_MOVIMENTACAO,	" & vbCrLf & _
                        "   I.FLG_MOVIMENTACAO,	" & vbCrLf & _
                        "   I.DTA_MOVIMENTACAO,	" & vbCrLf & _
                        "   I.IDE_SEQFIS,	      " & vbCrLf & _
                        "   I.DSC_PRODUTO,	   " & vbCrLf & _
                        "   ISNULL(I.PER_DESC_1,0) AS PER_DESC_1,	      " & vbCrLf & _
                        "	 ISNULL(I.PER_DESC_2,0) AS PER_DESC_2,	      " & vbCrLf & _
                        "	 ISNULL(I.PER_DESC_3,0) AS PER_DESC_3,	      " & vbCrLf & _
                        "	 ISNULL(I.VLR_DESC_1,0) AS VLR_DESC_1,    	" & vbCrLf & _
                        "	 ISNULL(I.VLR_DESC_2,0) AS VLR_DESC_2,	      " & vbCrLf & _
                        "	 ISNULL(I.VLR_DESC_3,0) AS VLR_DESC_3,    	" & vbCrLf & _
                        "	 ISNULL(I.VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA,	" & vbCrLf & _
                        "	 ISNULL(I.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL,	" & vbCrLf & _
                        "	 I.COD_VENDEDOR,	   " & vbCrLf & _
                        "	 ISNULL(I.VLR_ITEM,0) AS VLR_ITEM,	      " & vbCrLf & _
                        "	 ISNULL(I.VLR_LIQUIDO,0) AS VLR_LIQUIDO,	   " & vbCrLf & _
                        "	 ISNULL(I.QTD_ESTOQUE,0) AS QTD_ESTOQUE,	   " & vbCrLf & _
                        "	 ISNULL(I.QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR,	" & vbCrLf & _
                        "	 I.NRO_CRM,	         " & vbCrLf & _
                        "	 I.COD_OCORRENCIA_ESTOQUE,	" & vbCrLf & _
                        "	 I.FLG_PREMIO,	      " & vbCrLf & _
                        "	 I.STS_ITEM_MOVIMENTACAO,	" & vbCrLf & _
                        "	 I.DIA_DURACAO,	   " & vbCrLf & _
                        "	 I.DTA_DURACAO,	   " & vbCrLf & _
                        "	 I.IDE_MAQUINA,	   " & vbCrLf & _
                        "	 I.VLR_PMU,	         " & vbCrLf & _
                        "	 ISNULL(I.VLR_COMPRA,0) AS VLR_COMPRA,	      " & vbCrLf & _
                        "	 ISNULL(I.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM,	   " & vbCrLf & _
                        "	 I.DSC_CLASSIFICACAO,	" & vbCrLf & _
                        "	 I.NRO_CFOP,	      " & vbCrLf & _
                        "	 I.VLR_IPI,	         " & vbCrLf & _
                        "	 I.COD_TRIBUTACAO,	" & vbCrLf & _
                        "	 I.COD_UNIDADE,	   " & vbCrLf & _
                        "	 I.COD_SITUACAO,	   " & vbCrLf & _
                        "	 I.PER_TRIBUTACAO,	" & vbCrLf & _
                        "	 I.PER_SITUACAO,	   " & vbCrLf & _
                        "	 I.VLR_ICMS,	      " & vbCrLf & _
                        "	 I.COD_MVA,	         " & vbCrLf & _
                        "	 I.VLR_MVA,	         " & vbCrLf & _
                        "	 I.NRO_CGCPF,	      " & vbCrLf & _
                        "	 I.QTD_ATENDIDO,	   " & vbCrLf & _
                        "	 I.QTD_PEDIDO,	      " & vbCrLf & _
                        "	 I.QTD_RECEBIDO,	   " & vbCrLf & _
                        "	 I.COD_ORIGEM,	      " & vbCrLf & _
                        "	 I.FLG_CGCPF,	      " & vbCrLf & _
                        "	 I.DSC_OPERACAO,	   " & vbCrLf & _
                        "	 I.COD_PIS,	         " & vbCrLf & _
                        "	 I.FLG_PIS,	         " & vbCrLf & _
                        "	 I.COD_COFINS,	      " & vbCrLf & _
                        "	 I.FLG_COFINS,	      " & vbCrLf & _
                        "	 I.FLG_OPERACAO,	   " & vbCrLf & _
                        "	 I.VLR_BASE,	      " & vbCrLf & _
                        "	 I.VLR_SUBSTITUICAO,	" & vbCrLf & _
                        "	 I.FLG_PRIMEIRO,  	" & vbCrLf & _
                        "	 I.FLG_CONTROLE,  	" & vbCrLf & _
                        "	 I.NRO_LOTE,	      " & vbCrLf & _
                        "	 I.DTA_ULT_ALTERACAO," & vbCrLf & _
                        "	 I.COD_ADMINISTRADOR," & vbCrLf & _
                        "	 I.FLG_KIT,	         " & vbCrLf & _
                        "	 I.VLR_TROCA,	      " & vbCrLf & _
                        "	 I.CURVA_ABCQ,	      " & vbCrLf & _
                        "	 I.CURVA_ABCV,	      " & vbCrLf & _
                        "	 I.CURVA_RANKQ,	   " & vbCrLf & _
                        "	 I.CURVA_RANKV,	   " & vbCrLf & _
                        "	 I.FLG_TROCA,	      " & vbCrLf & _
                        "	 I.VLR_DESPESAS,	   " & vbCrLf & _
                        "	 I.COD_PROMOCAO,	   " & vbCrLf & _
                        "	 I.COD_LINHA_PRODUTO," & vbCrLf & _
                        "	 I.COD_ENDERECO_PRODUTO	" & vbCrLf & _
                        "  FROM TB_ITENS_MOVIMENTACAO (NOLOCK) I" & vbCrLf & _
                        "  WHERE                " & vbCrLf & _
                        "   I.COD_LOJA ='" & strMovimentacao.sLoja & "' AND                     " & vbCrLf & _
                        "   I.DTA_MOVIMENTACAO ='" & strMovimentacao.sDataMovimentacao & "' AND " & vbCrLf & _
                        "   I.COD_PRODUTO = '" & strMovimentacao.sProduto & "' AND              " & vbCrLf & _
                        "   I.NRO_MOVIMENTACAO ='" & strMovimentacao.sMovimentacao & "' AND     " & vbCrLf & _
                        "   I.IDE_SEQFIS =" & strMovimentacao.iSeqfis & " AND                   " & vbCrLf & _
                        "   I.FLG_MOVIMENTACAO IN ('" & strMovimentacao.sFlag & "')  AND        " & vbCrLf & _
                        "   (ISNULL(I.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' OR       " & vbCrLf & _
                        "    ISNULL(I.STS_ITEM_MOVIMENTACAO,'Q') <> 'D')         " & vbCrLf & vbCrLf
            ' Second result set. sFlag is placed inside IN ('...') as one literal, so it is
            ' matched as a single flag value. When no controlled record exists this set is empty
            ' while the first set still returns the movement row.
            sComando &= "	SELECT ICO.COD_LOJA	             " & vbCrLf & _
                       "	      ,ICO.COD_PRODUTO	       " & vbCrLf & _
                       "	      ,ICO.COD_MS	             " & vbCrLf & _
                       "	      ,ICO.NRO_MOVIMENTACAO	 " & vbCrLf & _
                       "	      ,ICO.FLG_MOVIMENTACAO	 " & vbCrLf & _
                       "	      ,ICO.DTA_MOVIMENTACAO	 " & vbCrLf & _
                       "	      ,ICO.IDE_SEQFIS	       " & vbCrLf & _
                       "	      ,ICO.DTA_RECEITA	       " & vbCrLf & _
                       "	      ,ICO.COD_CID	          " & vbCrLf & _
                       "	      ,ICO.COD_TIPO_DOCUMENTO	 " & vbCrLf & _
                       "	      ,ICO.COD_ORGAO	          " & vbCrLf & _
                       "	      ,ICO.DSC_PACIENTE	       " & vbCrLf & _
                       "	      ,ICO.DSC_NOTIFICACAO	    " & vbCrLf & _
                       "	      ,ICO.NRO_DOCUMENTO	    " & vbCrLf & _
                       "	      ,ICO.COD_UF	             " & vbCrLf & _
                       "	      ,ICO.NRO_IDADE	          " & vbCrLf & _
                       "	      ,ICO.FLG_SEXO	          " & vbCrLf & _
                       "	      ,ICO.FLG_PROLONGADO	    " & vbCrLf & _
                       "	      ,ICO.DSC_OBSERVACAO	    " & vbCrLf & _
                       "	      ,ICO.DSC_COMPRADOR	    " & vbCrLf & _
                       "	      ,ICO.QTD_RECEITA	       " & vbCrLf & _
                       "	      ,ICO.NRO_LOTE	          " & vbCrLf & _
                       "	      ,ICO.NRO_CEP	          " & vbCrLf & _
                       "	      ,ICO.NOME_LOGRADOURO	    " & vbCrLf & _
                       "	      ,ICO.NRO_IMOVEL	       " & vbCrLf & _
                       "	      ,ICO.BAIRRO	             " & vbCrLf & _
                       "	      ,ICO.MUNICIPIO	          " & vbCrLf & _
                       "	      ,ICO.NRO_FONE	          " & vbCrLf & _
                       " FROM TB_ITENS_CONTROLADO (NOLOCK) ICO	 " & vbCrLf & _
                       " WHERE                           " & vbCrLf & _
                       "        ICO.COD_LOJA ='" & strMovimentacao.sLoja & "' AND                      " & vbCrLf & _
                       "        ICO.DTA_MOVIMENTACAO ='" & strMovimentacao.sDataMovimentacao & "' AND  " & vbCrLf & _
                       "        ICO.NRO_MOVIMENTACAO ='" & strMovimentacao.sMovimentacao & "' AND      " & vbCrLf & _
                       "        ICO.COD_PRODUTO ='" & strMovimentacao.sProduto & "' AND                " & vbCrLf & _
                       "        ICO.IDE_SEQFIS =" & strMovimentacao.iSeqfis & " AND                    " & vbCrLf & _
                       "        ICO.FLG_MOVIMENTACAO IN ('" & strMovimentacao.sFlag & "')                " & vbCrLf & _
                       " " & vbCrLf

        Catch
            ' Any failure returns String.Empty instead of throwing, so callers detect failure by
            ' an empty command.
            sComando = String.Empty
        End Try

        Return sComando

    End Function

#End Region

#Region "- LOTES E ITENS CONTROLADOS PARA VENDA -"

    ''' <summary>
    ''' Builds an insert-or-update of the lot for one controlled item: when TB_ITENS_CONTROLADO
    ''' already has the record only NRO_LOTE changes, otherwise a placeholder record is inserted
    ''' with the movement keys, the lot and blanks elsewhere. Only sLote passes through Texto. The
    ''' structure is passed ByRef but is not modified.
    ''' </summary>
    Public Shared Function LoteItensControlado(ByRef strMovimentacao As EstruturaControlados.MovimentacaoControlados) As String
        'Objetivo montar comandos para atualizar lote e itens na tabela controlado
        'parametro estrutura da movimentação
        'Data   : 22/0/2013
        Dim sComando As String
        Try
            ' The IF EXISTS is followed directly by the UPDATE, which is the single statement of
            ' its true branch; a second statement added here without BEGIN...END would separate
            ' the ELSE from its IF and the batch would fail to compile.
            sComando = "	IF EXISTS(SELECT COD_PRODUTO                                  " & vbCrLf & _
                 "           FROM TB_ITENS_CONTROLADO (NOLOCK)                   " & vbCrLf & _
                 "			    WHERE                                               " & vbCrLf & _
                 "			    COD_LOJA ='" & strMovimentacao.sLoja & "' AND                      " & vbCrLf & _
                 "		   	 DTA_MOVIMENTACAO ='" & strMovimentacao.sDataMovimentacao & "' AND  " & vbCrLf & _
                 "		   	 NRO_MOVIMENTACAO ='" & strMovimentacao.sMovimentacao & "' AND      " & vbCrLf & _
                 "		   	 IDE_SEQFIS =" & strMovimentacao.iSeqfis & " AND                    " & vbCrLf & _
                 "		   	 COD_PRODUTO ='" & strMovimentacao.sProduto & "' AND                " & vbCrLf & _
                 "		   	 FLG_MOVIMENTACAO IN ('" & strMovimentacao.sFlag & "'))				  " & vbCrLf & _
                 "                                                               " & vbCrLf & _
                 " UPDATE TB_ITENS_CONTROLADO                                    " & vbCrLf & _
                 "        SET NRO_LOTE = '" & Texto(strMovimentacao.sLote) & "'                        " & vbCrLf & _
                 "  WHERE                                                        " & vbCrLf & _
                 "        COD_LOJA ='" & strMovimentacao.sLoja & "' AND                         " & vbCrLf & _
                 "        DTA_MOVIMENTACAO ='" & strMovimentacao.sDataMovimentacao & "' AND     " & vbCrLf & _
                 "        NRO_MOVIMENTACAO ='" & strMovimentacao.sMovimentacao & "' AND         " & vbCrLf & _
                 "        IDE_SEQFIS =" & strMovimentacao.iSeqfis & " AND                       " & vbCrLf & _
                 "        COD_PRODUTO ='" & strMovimentacao.sProduto & "' AND                   " & vbCrLf & _
                 "        FLG_MOVIMENTACAO IN ('" & strMovimentacao.sFlag & "')                 " & vbCrLf & _
                 "  ELSE                                                         " & vbCrLf
            ' Placeholder insert: COD_MS comes from sMs, DTA_RECEITA is set to the movement date,
            ' QTD_RECEITA to 1 and NRO_LOTE to sLote, while every prescription, patient and
            ' address field is ''. When AtualizaControlados or AtualizaControladosNew later
            ' receives the same key values, their NOT EXISTS test fails and they take the update
            ' branch, which keeps this lot when bLote is False.
            sComando &= "	INSERT INTO TB_ITENS_CONTROLADO				                    " & vbCrLf & _
                        "		           (COD_LOJA			                                " & vbCrLf & _
                        "		           ,COD_PRODUTO		                           	  " & vbCrLf & _
                        "		           ,COD_MS			                                " & vbCrLf & _
                        "		           ,NRO_MOVIMENTACAO			                       " & vbCrLf & _
                        "		           ,FLG_MOVIMENTACAO			                       " & vbCrLf & _
                        "		           ,DTA_MOVIMENTACAO			                       " & vbCrLf & _
                        "		           ,IDE_SEQFIS			                             " & vbCrLf & _
                        "		           ,DTA_RECEITA		                           	  " & vbCrLf & _
                        "		           ,COD_CID			                                " & vbCrLf & _
                        "		           ,COD_TIPO_DOCUMENTO			                    " & vbCrLf & _
                        "		           ,COD_ORGAO			                             " & vbCrLf & _
                        "		           ,DSC_PACIENTE			                          " & vbCrLf & _
                        "		           ,DSC_NOTIFICACAO			                       " & vbCrLf & _
                        "		           ,NRO_DOCUMENTO			                          " & vbCrLf & _
                        "		           ,COD_UF			                                " & vbCrLf & _
                        "		           ,NRO_IDADE			                             " & vbCrLf & _
                        "		           ,FLG_SEXO			                                " & vbCrLf & _
                        "		           ,FLG_PROLONGADO			                          " & vbCrLf & _
                        "		           ,DSC_OBSERVACAO			                          " & vbCrLf & _
                        "		           ,DSC_COMPRADOR			                          " & vbCrLf & _
                        "		           ,QTD_RECEITA			                             " & vbCrLf & _
                        "		           ,NRO_LOTE			                                " & vbCrLf & _
                        "		           ,NRO_CEP			                                " & vbCrLf & _
                        "		           ,NOME_LOGRADOURO			                       " & vbCrLf & _
                        "		           ,NRO_IMOVEL			                             " & vbCrLf & _
                        "		           ,BAIRRO			                                " & vbCrLf & _
                        "		           ,MUNICIPIO			                             " & vbCrLf & _
                        "		           ,NRO_FONE)			                             " & vbCrLf & _
                        "	VALUES			                                               " & vbCrLf & _
                        "		   ('" & strMovimentacao.sLoja & "',		                                " & vbCrLf & _
                        "		    '" & strMovimentacao.sProduto & "',		                             " & vbCrLf & _
                        "		    '" & strMovimentacao.sMs & "',	                                      " & vbCrLf & _
                        "		    '" & strMovimentacao.sMovimentacao & "',		                          " & vbCrLf & _
                        "		    '" & strMovimentacao.sFlag & "',		                                " & vbCrLf & _
                        "		    '" & strMovimentacao.sDataMovimentacao & "',		                    " & vbCrLf & _
                        "		     " & strMovimentacao.iSeqfis & " ,		                                " & vbCrLf & _
                        "	 	    '" & strMovimentacao.sDataMovimentacao & "',		                    " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '',	                                          	  " & vbCrLf & _
                        "		      '',	                                          	  " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '',	                                          	  " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '',	                                          	  " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      1,		                                               " & vbCrLf & _
                        "		      '" & Texto(strMovimentacao.sLote) & "',		                                " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '',		                                            " & vbCrLf & _
                        "		      '')		                                            " & vbCrLf
        Catch exc As Exception
            Throw New Exception("Lote_Itens_Controlado -" & vbCrLf & exc.Message)
        End Try

        Return sComando
    End Function

    ''' <summary>
    ''' Builds an insert-or-update for one TB_ITENS_MOVIMENTACAO item. An existing item with the
    ''' given IDE_SEQFIS gets new cash discount, total discount, net value, quantity and base value;
    ''' otherwise a new item is cloned from another item of the same movement and product, carrying
    ''' the given IDE_SEQFIS and those new figures. Keys are compared on exact date-time, so
    ''' sDataMovimentacao must hold the full stored value.
    ''' </summary>
    Public Shared Function LoteItensMovimentacao(strMovimentacao As EstruturaControlados.MovimentacaoControlados) As String

        Dim sComando As String

        Try
            ' Decimal values are formatted with ToString() and any comma replaced by a dot, so the
            ' literal is numeric T-SQL when the current culture writes decimals with a comma: 12,5
            ' becomes 12.5. They are written unquoted. VLR_BASE is set from dVlrLiquido, the same
            ' figure as VLR_LIQUIDO.
            sComando = " IF EXISTS(SELECT COD_PRODUTO	                                          " & vbCrLf & _
                    "           FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf & _
                    "           WHERE	                                                         " & vbCrLf & _
                    "           COD_LOJA ='" & strMovimentacao.sLoja & "' AND                                 " & vbCrLf & _
                    "           DTA_MOVIMENTACAO ='" & strMovimentacao.sDataMovimentacao & "' AND             " & vbCrLf & _
                    "           NRO_MOVIMENTACAO ='" & strMovimentacao.sMovimentacao & "' AND                 " & vbCrLf & _
                    "           IDE_SEQFIS = " & strMovimentacao.iSeqfis & " AND                              " & vbCrLf & _
                    "           COD_PRODUTO ='" & strMovimentacao.sProduto & "' AND                           " & vbCrLf & _
                    "           FLG_MOVIMENTACAO IN ('" & strMovimentacao.sFlag & "'))	                     " & vbCrLf & _
                    "	" & vbCrLf & _
                    " UPDATE TB_ITENS_MOVIMENTACAO	                                          " & vbCrLf & _
                    "	  SET 	                                                               " & vbCrLf & _
                    "	   VLR_DESC_CAIXA = " & strMovimentacao.dVlrDescCaixa.ToString().Replace(",", ".") & ",  " & vbCrLf & _
                    "	   VLR_DESC_TOTAL = " & strMovimentacao.dVlrDescTotal.ToString().Replace(",", ".") & ",  " & vbCrLf & _
                    "	   VLR_LIQUIDO    = " & strMovimentacao.dVlrLiquido.ToString().Replace(",", ".") & ",    " & vbCrLf & _
                    "	   QTD_PEDIDO     = " & strMovimentacao.dQuantidade.ToString().Replace(",", ".") & ",    " & vbCrLf & _
                    "     VLR_BASE       = " & strMovimentacao.dVlrLiquido.ToString().Replace(",", ".") & "     " & vbCrLf & _
                    " WHERE                                                                    " & vbCrLf & _
                    "	   COD_LOJA ='" & strMovimentacao.sLoja & "' AND                                       " & vbCrLf & _
                    "	   DTA_MOVIMENTACAO ='" & strMovimentacao.sDataMovimentacao & "' AND                   " & vbCrLf & _
                    "	   NRO_MOVIMENTACAO ='" & strMovimentacao.sMovimentacao & "' AND                       " & vbCrLf & _
                    "	   IDE_SEQFIS =" & strMovimentacao.iSeqfis & " AND                                    " & vbCrLf & _
                    "	   COD_PRODUTO ='" & strMovimentacao.sProduto & "' AND                                 " & vbCrLf & _
                    "	   FLG_MOVIMENTACAO IN ('" & strMovimentacao.sFlag & "')                               " & vbCrLf & _
                    "	" & vbCrLf & _
                    "	ELSE	                                                                  " & vbCrLf
            ' INSERT ... SELECT TOP(1) copies every column of an existing item with the same
            ' store, exact date, number, product and flag, overriding IDE_SEQFIS, VLR_DESC_CAIXA,
            ' VLR_DESC_TOTAL, VLR_LIQUIDO and QTD_PEDIDO; VLR_BASE is copied from the source row,
            ' unlike the update branch. The source filter has no IDE_SEQFIS and no ORDER BY, so
            ' which item is copied is not fixed when several exist, and with none nothing is
            ' inserted and no error is raised. Column and SELECT lists are positional and must
            ' stay aligned.
            sComando &= "	INSERT INTO TB_ITENS_MOVIMENTACAO 	                                    " & vbCrLf & _
                        "	           (COD_LOJA	                                                   " & vbCrLf & _
                        "	           ,COD_PRODUTO	                                                " & vbCrLf & _
                        "	           ,NRO_MOVIMENTACAO                                            " & vbCrLf & _
                        "	           ,FLG_MOVIMENTACAO     	                                    " & vbCrLf & _
                        "	           ,DTA_MOVIMENTACAO	                                          " & vbCrLf & _
                        "	           ,IDE_SEQFIS	                                                " & vbCrLf & _
                        "	           ,DSC_PRODUTO	                                                " & vbCrLf & _
                        "	           ,PER_DESC_1	                                                " & vbCrLf & _
                        "	           ,PER_DESC_2	                                                " & vbCrLf & _
                        "	           ,PER_DESC_3                                                  " & vbCrLf & _
                        "	           ,VLR_DESC_1           	                                    " & vbCrLf & _
                        "	           ,VLR_DESC_2	                                                " & vbCrLf & _
                        "	           ,VLR_DESC_3	                                                " & vbCrLf & _
                        "	           ,VLR_DESC_CAIXA	                                             " & vbCrLf & _
                        "	           ,VLR_DESC_TOTAL       	                                    " & vbCrLf & _
                        "	           ,COD_VENDEDOR	                                             " & vbCrLf & _
                        "	           ,VLR_ITEM             	                                    " & vbCrLf & _
                        "	           ,VLR_LIQUIDO	                                                " & vbCrLf & _
                        "	           ,QTD_ESTOQUE                                                 " & vbCrLf & _
                        "	           ,QTD_ESTOQUE_ANTERIOR                                  	   " & vbCrLf & _
                        "	           ,NRO_CRM                                                     " & vbCrLf & _
                        "	           ,COD_OCORRENCIA_ESTOQUE	                                    " & vbCrLf & _
                        "	           ,FLG_PREMIO                                                  " & vbCrLf & _
                        "	           ,STS_ITEM_MOVIMENTACAO	                                    " & vbCrLf & _
                        "	           ,DIA_DURACAO          	                                    " & vbCrLf & _
                        "	           ,DTA_DURACAO	                                                " & vbCrLf & _
                        "	           ,IDE_MAQUINA          	                                    " & vbCrLf & _
                        "	           ,VLR_PMU	                                                   " & vbCrLf & _
                        "	           ,VLR_COMPRA	                                                " & vbCrLf & _
                        "	           ,QTD_EMBALAGEM                                               " & vbCrLf & _
                        "	           ,DSC_CLASSIFICACAO	                                          " & vbCrLf & _
                        "	           ,NRO_CFOP	                                                   " & vbCrLf & _
                        "	           ,VLR_IPI	                                                   " & vbCrLf & _
                        "	           ,COD_TRIBUTACAO	                                             " & vbCrLf & _
                        "	           ,COD_UNIDADE	                                                " & vbCrLf & _
                        "	           ,COD_SITUACAO	                                             " & vbCrLf & _
                        "	           ,PER_TRIBUTACAO	                                             " & vbCrLf & _
                        "	           ,PER_SITUACAO	                                             " & vbCrLf & _
                        "	           ,VLR_ICMS	                                                   " & vbCrLf & _
                        "	           ,COD_MVA	                                                   " & vbCrLf & _
                        "	           ,VLR_MVA	                                                   " & vbCrLf & _
                        "	           ,NRO_CGCPF	                                                " & vbCrLf & _
                        "	           ,QTD_ATENDIDO                                             	" & vbCrLf & _
                        "	           ,QTD_PEDIDO	                                                " & vbCrLf & _
                        "	           ,QTD_RECEBIDO	                                             " & vbCrLf & _
                        "	           ,COD_ORIGEM	                                                " & vbCrLf & _
                        "	           ,FLG_CGCPF                                                   " & vbCrLf & _
                        "	           ,DSC_OPERACAO	                                             " & vbCrLf & _
                        "	           ,COD_PIS                                                     " & vbCrLf & _
                        "	           ,FLG_PIS	                                                   " & vbCrLf & _
                        "	           ,COD_COFINS                                             	   " & vbCrLf & _
                        "	           ,FLG_COFINS                                          	      " & vbCrLf & _
                        "	           ,FLG_OPERACAO	                                             " & vbCrLf & _
                        "	           ,VLR_BASE	                                                   " & vbCrLf & _
                        "	           ,VLR_SUBSTITUICAO	                                          " & vbCrLf & _
                        "	           ,FLG_PRIMEIRO	                                             " & vbCrLf & _
                        "	           ,FLG_CONTROLE	                                             " & vbCrLf & _
                        "	           ,NRO_LOTE	                                                   " & vbCrLf & _
                        "	           ,DTA_ULT_ALTERACAO                                           " & vbCrLf & _
                        "	           ,COD_ADMINISTRADOR	                                          " & vbCrLf & _
                        "	           ,FLG_KIT	                                                   " & vbCrLf & _
                        "	           ,VLR_TROCA	                                                " & vbCrLf & _
                        "	           ,CURVA_ABCQ	                                                " & vbCrLf & _
                        "	           ,CURVA_ABCV                                                  " & vbCrLf & _
                        "	           ,CURVA_RANKQ	                                                " & vbCrLf & _
                        "	           ,CURVA_RANKV	                                                " & vbCrLf & _
                        "	           ,FLG_TROCA	                                                " & vbCrLf & _
                        "	           ,VLR_DESPESAS	                                             " & vbCrLf & _
                        "	           ,COD_PROMOCAO	                                             " & vbCrLf & _
                        "	           ,COD_LINHA_PRODUTO	                                          " & vbCrLf & _
                        "	           ,COD_ENDERECO_PRODUTO)	                                    " & vbCrLf & _
                        "	SELECT TOP(1) COD_LOJA,	                                                " & vbCrLf & _
                        "	       COD_PRODUTO,	                                                   " & vbCrLf & _
                        "	       NRO_MOVIMENTACAO,	                                             " & vbCrLf & _
                        "	       FLG_MOVIMENTACAO,	                                             " & vbCrLf & _
                        "	       DTA_MOVIMENTACAO,	                                             " & vbCrLf & _
                        "	       " & strMovimentacao.iSeqfis & ",                                                  " & vbCrLf & _
                        "	       DSC_PRODUTO ,	                                                   " & vbCrLf & _
                        "	       PER_DESC_1,           	                                          " & vbCrLf & _
                        "	       PER_DESC_2,	                                                   " & vbCrLf & _
                        "	       PER_DESC_3,           	                                          " & vbCrLf & _
                        "	       VLR_DESC_1,           	                                          " & vbCrLf & _
                        "	       VLR_DESC_2,           	                                          " & vbCrLf & _
                        "	       VLR_DESC_3,                                                      " & vbCrLf & _
                        "	      " & strMovimentacao.dVlrDescCaixa.ToString().Replace(",", ".") & ", 	               " & vbCrLf & _
                        "	      " & strMovimentacao.dVlrDescTotal.ToString().Replace(",", ".") & ", 	               " & vbCrLf & _
                        "	       COD_VENDEDOR,	                                                   " & vbCrLf & _
                        "	       VLR_ITEM,	                                                      " & vbCrLf & _
                        "	      " & strMovimentacao.dVlrLiquido.ToString().Replace(",", ".") & ",    	            " & vbCrLf & _
                        "	      QTD_ESTOQUE,                                                      " & vbCrLf & _
                        "	      QTD_ESTOQUE_ANTERIOR,                                  	         " & vbCrLf & _
                        "	       NRO_CRM,	                                                      " & vbCrLf & _
                        "	       COD_OCORRENCIA_ESTOQUE,	                                       " & vbCrLf & _
                        "	       FLG_PREMIO,	                                                   " & vbCrLf & _
                        "	       STS_ITEM_MOVIMENTACAO,	                                          " & vbCrLf & _
                        "	       DIA_DURACAO,	                                                   " & vbCrLf & _
                        "	       DTA_DURACAO,	                                                   " & vbCrLf & _
                        "	       IDE_MAQUINA,	                                                   " & vbCrLf & _
                        "	       VLR_PMU,	                                                      " & vbCrLf & _
                        "	       VLR_COMPRA,                                                      " & vbCrLf & _
                        "	       QTD_EMBALAGEM,	                                                " & vbCrLf & _
                        "	       DSC_CLASSIFICACAO,	                                             " & vbCrLf & _
                        "	       NRO_CFOP,	                                                      " & vbCrLf & _
                        "	       VLR_IPI,	                                                      " & vbCrLf & _
                        "	       COD_TRIBUTACAO,	                                                " & vbCrLf & _
                        "	       COD_UNIDADE,                                                     " & vbCrLf & _
                        "	       COD_SITUACAO,	                                                   " & vbCrLf & _
                        "	       PER_TRIBUTACAO,	                                                " & vbCrLf & _
                        "	       PER_SITUACAO,	                                                   " & vbCrLf & _
                        "	       VLR_ICMS,	                                                      " & vbCrLf & _
                        "	       COD_MVA,	                                                      " & vbCrLf & _
                        "	       VLR_MVA,	                                                      " & vbCrLf & _
                        "	       NRO_CGCPF,	                                                      " & vbCrLf & _
                        "	       QTD_ATENDIDO,	                                                   " & vbCrLf & _
                        "	       " & strMovimentacao.dQuantidade.ToString().Replace(",", ".") & ",	               " & vbCrLf & _
                        "	       QTD_RECEBIDO,	                                                   " & vbCrLf & _
                        "	       COD_ORIGEM,	                                                   " & vbCrLf & _
                        "	       FLG_CGCPF,	                                                      " & vbCrLf & _
                        "	       DSC_OPERACAO,	                                                   " & vbCrLf & _
                        "	       COD_PIS,	                                                      " & vbCrLf & _
                        "	       FLG_PIS ,	                                                      " & vbCrLf & _
                        "	       COD_COFINS,	                                                   " & vbCrLf & _
                        "	       FLG_COFINS,	                                                   " & vbCrLf & _
                        "	       FLG_OPERACAO,	                                                   " & vbCrLf & _
                        "	       VLR_BASE,	                                                      " & vbCrLf & _
                        "	       VLR_SUBSTITUICAO,                                                " & vbCrLf & _
                        "	       FLG_PRIMEIRO,	                                                   " & vbCrLf & _
                        "	       FLG_CONTROLE,	                                                   " & vbCrLf & _
                        "	       NRO_LOTE,	                                                      " & vbCrLf & _
                        "	       DTA_ULT_ALTERACAO,	                                             " & vbCrLf & _
                        "	       COD_ADMINISTRADOR,	                                             " & vbCrLf & _
                        "	       FLG_KIT,	                                                      " & vbCrLf & _
                        "	       VLR_TROCA,	                                                      " & vbCrLf & _
                        "	       CURVA_ABCQ,	                                                   " & vbCrLf & _
                        "	       CURVA_ABCV,	                                                   " & vbCrLf & _
                        "	       CURVA_RANKQ,	                                                   " & vbCrLf & _
                        "	       CURVA_RANKV,	                                                   " & vbCrLf & _
                        "	       FLG_TROCA,	                                                      " & vbCrLf & _
                        "	       VLR_DESPESAS,	                                                   " & vbCrLf & _
                        "	       COD_PROMOCAO,	                                                   " & vbCrLf & _
                        "	       COD_LINHA_PRODUTO,	                                             " & vbCrLf & _
                        "	       COD_ENDERECO_PRODUTO 	                                          " & vbCrLf & _
                        "	       FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf & _
                        " WHERE                                                                    " & vbCrLf & _
                        "        COD_LOJA ='" & strMovimentacao.sLoja & "' AND                                    " & vbCrLf & _
                        "        DTA_MOVIMENTACAO ='" & strMovimentacao.sDataMovimentacao & "' AND                " & vbCrLf & _
                        "        NRO_MOVIMENTACAO ='" & strMovimentacao.sMovimentacao & "' AND                    " & vbCrLf & _
                        "        COD_PRODUTO ='" & strMovimentacao.sProduto & "' AND                              " & vbCrLf & _
                        "        FLG_MOVIMENTACAO IN ('" & strMovimentacao.sFlag & "')                            " & vbCrLf
        Catch exc As Exception
            Throw New Exception("LoteItensMovimentacao -" & vbCrLf & exc.Message)
        End Try

        Return sComando

    End Function

#End Region

#Region "- PESQUISA DOCUMENTO -"

    ''' <summary>
    ''' Builds the document-type query: with sCodDoc it returns that type, otherwise every type
    ''' ordered by code. In Visual Basic a Nothing string compares equal to String.Empty, so Nothing
    ''' also returns the full list. Only the unfiltered list gets an ORDER BY.
    ''' </summary>
    Public Shared Function ListaDocumento(Optional ByVal sCodDoc As String = "") As String
        'Data   : 18/02/2013
        Dim sComando As String
        Try

            sComando = " SELECT                      " & vbCrLf & _
                       " DO.COD_TIPO_DOCUMENTO,      " & vbCrLf & _
                       " DO.DSC_TIPO_DOCUMENTO       " & vbCrLf & _
                       " FROM TB_TIPO_DOCUMENTO (NOLOCK) DO   " & vbCrLf

            ' The code is quoted as given, without Texto.
            If sCodDoc <> String.Empty Then
                sComando &= " WHERE " & vbCrLf & _
                            " DO.COD_TIPO_DOCUMENTO  = '" & sCodDoc & "'" & vbCrLf

            Else
                sComando &= " order by " & vbCrLf & _
                            "    DO.COD_TIPO_DOCUMENTO" & vbCrLf & _
                            " " & vbCrLf
            End If

        Catch exc As Exception
            Throw New Exception("ListaDocumento -" & vbCrLf & exc.Message)
        End Try

        Return sComando
    End Function

#End Region

#Region "- PESQUISA DE FARMACEUTICOS -"

    ''' <summary>
    ''' Builds the pharmacist search over TB_USUARIO_SISTEMA: users linked in TB_ACESSOS to module
    ''' '487' who have a non-empty PWD_SNGPC, optionally narrowed by store, by code or name, and by
    ''' bResp. CD_MAT is returned as CRF, the column AtualizaFarmaceutico writes, so the two stay
    ''' paired.
    ''' </summary>
    Public Shared Function ListaFarmaceutico(Optional ByVal sCodLoja As String = "", Optional ByVal sFarmaceutico As String = "", Optional bResp As Boolean = False) As String
        'Objetivo retornar um comando para pesquisa de farmaceuticos
        'parametros codigo loja
        'Data   : 19/02/2013
        Dim sComando As String
        ' DISTINCT removes repeats caused by the TB_ACESSOS join when a user has more than one
        ' access row for the module. The join is LEFT OUTER, but the WHERE on A.ID_MODULO rejects
        ' users with no matching access row, so it filters like an inner join. The base text ends
        ' without a line break, and each appended condition starts with a space.
        Try
            'lista farmaceutico
            sComando = " SELECT DISTINCT                              " & vbCrLf & _
                       " U.COD_USUARIO_SISTEMA,                         " & vbCrLf & _
                       " U.DSC_USUARIO_SISTEMA,                         " & vbCrLf & _
                       " U.CD_MAT AS CRF,                               " & vbCrLf & _
                       " U.NRO_CGCPF,                                   " & vbCrLf & _
                       " U.EMAIL,                                       " & vbCrLf & _
                       " U.PWD_SNGPC,                                   " & vbCrLf & _
                       " U.DSC_LOJAS                                    " & vbCrLf & _
                       " FROM TB_USUARIO_SISTEMA (NOLOCK) U " & vbCrLf & _
                       " LEFT OUTER JOIN TB_ACESSOS (NOLOCK) A ON " & vbCrLf & _
                       " A.COD_USUARIO_SISTEMA = U.COD_USUARIO_SISTEMA  " & vbCrLf & _
                       " WHERE                                          " & vbCrLf & _
                       " A.ID_MODULO ='487' AND " & vbCrLf & _
                       " ISNULl(U.PWD_SNGPC,'') <> '' "
            ' DSC_LOJAS is searched as text with LIKE '%code%', so a user is listed whenever the
            ' store code appears anywhere in that column; with code 1, a value containing 12 also
            ' matches.
            If Not String.IsNullOrEmpty(sCodLoja) Then
                sComando &= " AND U.DSC_LOJAS LIKE '%" & Texto(sCodLoja) & "%'" & vbCrLf
            End If

            If sFarmaceutico <> String.Empty Then
                ' A numeric entry is taken as a user code and matched exactly; any other text is
                ' taken as the start of a name, so ANA finds ANA PAULA but not MARIANA.
                If IsNumeric(sFarmaceutico) Then
                    sComando &= " AND U.COD_USUARIO_SISTEMA ='" & Texto(sFarmaceutico) & "'  " & vbCrLf
                Else
                    sComando &= " AND U.DSC_USUARIO_SISTEMA LIKE '" & Texto(sFarmaceutico) & "%'  " & vbCrLf
                End If
            End If

            'Retornando apenas os que podem ser Responsavel/Tecnico
            If bResp Then
                ' bResp additionally requires a non-empty EMAIL; both NULL and empty strings are
                ' rejected.
                sComando &= " AND U.EMAIL IS NOT NULL AND U.EMAIL <> ''          " & vbCrLf & _
                            " AND U.PWD_SNGPC IS NOT NULL AND U.PWD_SNGPC <> ''  " & vbCrLf
            End If
        Catch exc As Exception
            Throw New Exception("ListaFarmaceutico -" & vbCrLf & exc.Message)
        End Try

        Return sComando
    End Function

#End Region

#Region "- PESQUISA DE LISTAS -"

    ''' <summary>
    ''' Builds the list of distinct DSC_LISTA values in TB_CONTROLADO. Both columns carry the same
    ''' text, so code and description are identical. NULL and empty lists collapse into a single ''
    ''' row through ISNULL in GROUP BY and ORDER BY, and that row sorts first.
    ''' </summary>
    Public Shared Function Lista() As String
        'Objetivo retornar um comando para pesquisa de todas as Lista para inserção do produto
        'parametros Vazio
        'Data   : 19/02/2013
        Dim sComando As String
        sComando = " SELECT" & vbCrLf & _
                    " ISNULL(DSC_LISTA,'') AS COD_LISTA," & vbCrLf & _
                    " ISNULL(DSC_LISTA,'') AS DSC_LISTA" & vbCrLf & _
                    " FROM TB_CONTROLADO (NOLOCK) " & vbCrLf & _
                    " GROUP BY ISNULL(DSC_LISTA,'') " & vbCrLf & _
                    " ORDER BY ISNULL(DSC_LISTA,'') " & vbCrLf

        Return sComando
    End Function

#End Region

#Region "- PESQUISA DE TIPO DE LIVROS -"

    ''' <summary>
    ''' Builds the book-type query with upper-cased descriptions; no ORDER BY is given, so row order
    ''' is whatever the server returns.
    ''' </summary>
    Public Shared Function ListaLivro() As String
        'Objetivo Pesquisar todos os tipo de livro
        'Data   : 18/02/2013
        Dim sComando As String
        Try
            sComando = " SELECT                                      " & vbCrLf & _
                       " TL.COD_TIPO_LIVRO,                          " & vbCrLf & _
                       " UPPER(TL.DSC_TIPO_LIVRO) AS DSC_TIPO_LIVRO  " & vbCrLf & _
                       " FROM TB_TIPO_LIVRO (NOLOCK) TL " & vbCrLf
        Catch exc As Exception
            Throw New Exception("ListaLivro -" & vbCrLf & exc.Message)
        End Try
        Return sComando
    End Function

#End Region

#Region "- PESQUISA ROTINA DE LOTES -"

    ''' <summary>
    ''' Builds the lot query for one store and product from TB_LOTE, earliest expiry first, with a
    ''' NULL QTA_LOTE returned as 0. Any exception yields String.Empty rather than being thrown.
    ''' </summary>
    Public Shared Function ListaLote(ByVal sCodLoja As String, ByVal sCodProd As String) As String
        Dim sComando As String

        Try
            ' DTA_VENCIMENTO is followed by no line break, but the FROM text starts with a space,
            ' so the words stay apart. Ascending order puts lots with a NULL expiry first in SQL
            ' Server.
            sComando = " SELECT                             " & vbCrLf & _
                        " COD_PRODUTO,                       " & vbCrLf & _
                        " NRO_MOVIMENTACAO,                  " & vbCrLf & _
                        " DTA_MOVIMENTACAO,                  " & vbCrLf & _
                        " COD_LOJA,                          " & vbCrLf & _
                        " NRO_LOTE,                          " & vbCrLf & _
                        " ISNULL(QTA_LOTE,0) AS QTA_LOTE,    " & vbCrLf & _
                        " DTA_FABRICACAO,                    " & vbCrLf & _
                        " STATUS_LOTE,                       " & vbCrLf & _
                        " DTA_VENCIMENTO" & _
                        " FROM TB_LOTE (NOLOCK) " & vbCrLf & _
                       " WHERE                              " & vbCrLf & _
                       " COD_LOJA='" & sCodLoja & "' AND    " & vbCrLf & _
                       " COD_PRODUTO ='" & sCodProd & "'    " & vbCrLf & _
                       " ORDER BY DTA_VENCIMENTO ASC        " & vbCrLf
        Catch
            sComando = String.Empty
        End Try

        Return sComando

    End Function

#End Region

#Region "- PESQUISA MÉDICOS -"

    ''' <summary>
    ''' Builds the prescriber search over TB_FABRICANTE rows of type 'O', returning COD_INTERNO as
    ''' CR, DSC_FANTASIA as PRESCRITOR, DSC_ESPECIALISTA as ESPECIALIDADE and COD_ORGAO as ORGAO.
    ''' Every prescriber join in this class uses the same type 'O' filter, so rows of other types
    ''' never appear as prescribers.
    ''' </summary>
    Public Shared Function ListaMedico(Optional ByVal sCR As String = "") As String
        'Objetivo Pesquisar os médicos
        'Parametros codigo do medico
        'Data   : 18/02/2013
        Dim sComando As String
        Try

            sComando = " SELECT                                 " & vbCrLf & _
                       " FA.COD_INTERNO AS CR,                  " & vbCrLf & _
                       " FA.DSC_FANTASIA AS PRESCRITOR,         " & vbCrLf & _
                       " FA.DSC_ESPECIALISTA AS ESPECIALIDADE,  " & vbCrLf & _
                       " FA.COD_ORGAO AS ORGAO                  " & vbCrLf & _
                       " FROM                                   " & vbCrLf & _
                       " TB_FABRICANTE (NOLOCK) FA " & vbCrLf & _
                       " WHERE FA.COD_TIPO_FABRICANTE ='O'      " & vbCrLf

            If sCR <> String.Empty Then
                ' A numeric entry is matched exactly on COD_INTERNO; other text is used as a name
                ' prefix. An empty or Nothing sCR adds no condition and returns all prescribers.
                If IsNumeric(sCR) Then
                    sComando &= " AND FA.COD_INTERNO = '" & Texto(sCR) & "'" & vbCrLf
                Else
                    sComando &= "AND FA.DSC_FANTASIA LIKE '" & Texto(sCR) & "%'" & vbCrLf
                End If
            End If

        Catch exc As Exception
            Throw New Exception("ListaMedico -" & vbCrLf & exc.Message)
        End Try

        Return sComando

    End Function

#End Region

#Region "- PESQUISA MOVIMENTAÇÃO -"

    ''' <summary>
    ''' Builds the item list for one store and one day: each sale, purchase, occurrence or transfer
    ''' item counted as controlled, with lot, patient age and sex, document, PBM data and
    ''' STS_CONTROLADO. INDICE numbers rows by product description descending, independent of the
    ''' final ORDER BY. Each optional argument adds one condition only when set: sNroMov, sCodProd,
    ''' iIdeSeqfis above 0 and sFlgMov; bExcluido False drops '*' rows. sData must be a date without
    ''' time.
    ''' </summary>
    Public Shared Function ListaMovimentacao(sData As String, sCodLoja As String, Optional sNroMov As String = "", _
                                             Optional sCodProd As String = "", Optional iIdeSeqfis As Integer = -1, _
                                             Optional sFlgMov As String = "", Optional bExcluido As Boolean = True) As String
        'Objetivo Pesquisar a movimentação
        'Data   : 18/02/2013
        Dim sComando As String
        Try
            ' MOVIMENTACAO labels V, R and T with fixed words and uses the occurrence description
            ' for M. STS_CONTROLADO is '*' for a sale without a controlled record or for any item
            ' whose FLG_CONTROLE is 'N' or NULL, and '' otherwise; for example a purchase with
            ' FLG_CONTROLE 'S' shows '' even without a controlled record.
            sComando = " SELECT	                                                   " & vbCrLf & _
                       "  ROW_NUMBER() OVER(ORDER BY IM.DSC_PRODUTO DESC) AS INDICE, " & vbCrLf & _
                       "  IM.NRO_MOVIMENTACAO,                                       " & vbCrLf & _
                       "  IM.COD_PRODUTO,                                            " & vbCrLf & _
                       "  ICO.NRO_MOVIMENTACAO AS NRO_CONTROLADO,                    " & vbCrLf & _
                       "  IM.DSC_PRODUTO,	                                          " & vbCrLf & _
                       "  IM.DTA_MOVIMENTACAO,                                       " & vbCrLf & _
                       "  IM.FLG_MOVIMENTACAO AS FLG_MOV,   	                        " & vbCrLf & _
                       " CASE                                                        " & vbCrLf & _
                       "    WHEN IM.FLG_MOVIMENTACAO ='V' THEN  'VENDA'        " & vbCrLf & _
                       "    WHEN IM.FLG_MOVIMENTACAO ='R' THEN  'COMPRA'     " & vbCrLf & _
                       "    WHEN IM.FLG_MOVIMENTACAO ='T' THEN  'TRANSFERÊNCIA'      " & vbCrLf & _
                       "    WHEN IM.FLG_MOVIMENTACAO ='M' THEN UPPER(OCE.DSC_OCORRENCIA_ESTOQUE)  	" & vbCrLf & _
                       "    END AS MOVIMENTACAO,                                     " & vbCrLf & _
                       "  IM.IDE_SEQFIS,                                             " & vbCrLf & _
                       "  IM.COD_LOJA,	                                             " & vbCrLf & _
                       "  ISNULL(ICO.NRO_LOTE, IM.NRO_LOTE) AS NRO_LOTE, 	         " & vbCrLf & _
                       "	 ICO.NRO_IDADE, " & vbCrLf & _
                       "	 ICO.FLG_SEXO, " & vbCrLf & _
                       "	 TDO.COD_TIPO_DOCUMENTO, " & vbCrLf & _
                       "	 TDO.DSC_TIPO_DOCUMENTO, " & vbCrLf & _
                       "	 ICO.NRO_DOCUMENTO, " & vbCrLf & _
                       "  PBM.COD_PBM, " & vbCrLf & _
                       "  PBM.DSC_PBM, " & vbCrLf & _
                       "  (CASE WHEN ISNULL(ICO.NRO_MOVIMENTACAO,'') = '' AND IM.FLG_MOVIMENTACAO = 'V' THEN '*' WHEN ISNULL(IM.FLG_CONTROLE,'N') = 'N' THEN '*' ELSE '' END) AS STS_CONTROLADO " & vbCrLf & _
                       " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                   	" & vbCrLf & _
                       " LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) ICO ON         " & vbCrLf & _
                       "  ICO.COD_LOJA = IM.COD_LOJA And                             " & vbCrLf & _
                       "  ICO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And             " & vbCrLf & _
                       "  ICO.COD_PRODUTO = IM.COD_PRODUTO And                       " & vbCrLf & _
                       "  ICO.IDE_SEQFIS = IM.IDE_SEQFIS                           	" & vbCrLf & _
                       " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON           " & vbCrLf & _
                       "   PE.COD_LOJA = IM.COD_LOJA And                             " & vbCrLf & _
                       "   PE.COD_PRODUTO = IM.COD_PRODUTO 	                        " & vbCrLf & _
                       " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON                " & vbCrLf & _
                       "   CO.COD_LOJA = PE.COD_LOJA And                             " & vbCrLf & _
                       "   CO.COD_PRODUTO = PE.COD_PRODUTO 	                        " & vbCrLf & _
                       " LEFT OUTER JOIN TB_MOVIMENTACAO (NOLOCK) MO ON              " & vbCrLf & _
                       "   MO.COD_LOJA = IM.COD_LOJA And                             " & vbCrLf & _
                       "   MO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And             " & vbCrLf & _
                       "   MO.NRO_MOVIMENTACAO = IM.NRO_MOVIMENTACAO                 " & vbCrLf & _
                       " LEFT OUTER JOIN TB_OCORRENCIA_ESTOQUE (NOLOCK) OCE ON       " & vbCrLf & _
                       "   OCE.COD_OCORRENCIA_ESTOQUE = MO.COD_OCORRENCIA_ESTOQUE  	" & vbCrLf & _
                       " LEFT OUTER JOIN TB_PBM (NOLOCK) PBM ON " & vbCrLf & _
                       " PBM.COD_PBM = IM.COD_ADMINISTRADOR " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_TIPO_DOCUMENTO (NOLOCK) TDO ON " & vbCrLf & _
                       "	 TDO.COD_TIPO_DOCUMENTO = ICO.COD_TIPO_DOCUMENTO " & vbCrLf & _
                       " WHERE                                                       " & vbCrLf & _
                       "	 IM.COD_LOJA = '" & sCodLoja & "' AND                     	" & vbCrLf & _
                       "	 (PE.FLAG_CONTROLE ='S' OR IM.FLG_CONTROLE = 'S') AND       " & vbCrLf & _
                       "	 IM.FLG_MOVIMENTACAO IN ('V','R','M','T') AND                   " & vbCrLf & _
                       "  IM.DTA_MOVIMENTACAO >='" & sData & " 00:00:00' AND         " & vbCrLf & _
                       "  IM.DTA_MOVIMENTACAO <='" & sData & " 23:59:59' AND         " & vbCrLf & _
                       "	 ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND            " & vbCrLf & _
                       "	 ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D'                " & vbCrLf
            ' Reuses the STS_CONTROLADO expression as a filter, so with bExcluido False only rows
            ' that would show '' remain.
            If Not bExcluido Then
                sComando &= " AND (CASE WHEN ISNULL(ICO.NRO_MOVIMENTACAO,'') = '' AND IM.FLG_MOVIMENTACAO = 'V' THEN '*' WHEN ISNULL(IM.FLG_CONTROLE,'N') = 'N' THEN '*' ELSE '' END) <> '*' " & vbCrLf
            End If
            ' This condition is appended without a trailing line break; the next appended
            ' condition starts with a space, so the text still separates correctly.
            If sNroMov <> String.Empty Then    'Numero de movimentação
                sComando &= " AND IM.NRO_MOVIMENTACAO = '" & Texto(sNroMov) & "'"
            End If
            If sCodProd <> String.Empty Then    'Codigo do produto
                sComando &= " AND IM.COD_PRODUTO = '" & Texto(sCodProd) & "' " & vbCrLf
            End If
            ' Zero and negative values, including the default -1, mean no sequence filter;
            ' iIdeSeqfis is written as an unquoted number.
            If iIdeSeqfis > 0 Then   'Sequencial
                sComando &= " AND IM.IDE_SEQFIS = " & iIdeSeqfis & vbCrLf
            End If
            If sFlgMov <> String.Empty Then   'Flag
                sComando &= " AND IM.FLG_MOVIMENTACAO = '" & sFlgMov & "' " & vbCrLf
            End If
            ' Sorting is by flag, then by movement number as a number where possible. ISNUMERIC
            ' accepts texts such as 1,5 or 1.5 that CONVERT to BIGINT rejects, so those, like any
            ' non-numeric number, sort as 0. Example: 00123 sorts as 123, after 99, while A12 and
            ' 1.5 both sort as 0 ahead of them; IDE_SEQFIS breaks the remaining ties.
            sComando &= " ORDER BY IM.FLG_MOVIMENTACAO ASC, " & vbCrLf & _
                        " CASE WHEN ISNUMERIC(IM.NRO_MOVIMENTACAO) = 0 OR " & vbCrLf & _
                        " CHARINDEX(',',IM.NRO_MOVIMENTACAO,1) > 0 OR " & vbCrLf & _
                        " CHARINDEX('.',IM.NRO_MOVIMENTACAO,1) > 0 " & vbCrLf & _
                        " THEN 0 ELSE CONVERT(BIGINT,IM.NRO_MOVIMENTACAO) END , " & vbCrLf & _
                        " IM.IDE_SEQFIS "
        Catch exc As Exception
            Throw New Exception("ListaMovimentacao -" & vbCrLf & exc.Message)
        End Try

        Return sComando

    End Function

#End Region

#Region "- PESQUISA DE ORGÃO -"

    ''' <summary>
    ''' Builds the query for the document-issuing bodies in TB_ORIGEM_DOCUMENTO, ordered by code.
    ''' </summary>
    Public Shared Function ListaOrgao() As String
        'Objetivo Pesquisar os orgaos de emissao do documento
        'Parametros null
        'Data   : 18/02/2013
        Dim sComando As String
        Try
            sComando = " SELECT                             " & vbCrLf & _
                       " ODC.COD_ORIGEM_DOCUMENTO,         " & vbCrLf & _
                       " ODC.DSC_ORIGEM_DOCUMENTO          " & vbCrLf & _
                       " FROM TB_ORIGEM_DOCUMENTO (NOLOCK) ODC      " & vbCrLf & _
                       " ORDER BY COD_ORIGEM_DOCUMENTO ASC " & vbCrLf
        Catch exc As Exception
            Throw New Exception("ListaOrgao -" & vbCrLf & exc.Message)
        End Try

        Return sComando
    End Function

#End Region

#Region "- PESQUISA RECEITUARIO -"

    ''' <summary>
    ''' Builds the prescription-type query with upper-cased descriptions in alphabetical order.
    ''' </summary>
    Public Shared Function ListaReceituario() As String
        'Objetivo Pesquisar todos os receituarios
        'Parametros null
        'Data   : 18/02/2013
        Dim sComando As String
        Try
            sComando = " SELECT                         " & vbCrLf & _
                       " R.COD_RECEITUARIO,             " & vbCrLf & _
                       " UPPER(R.DSC_RECEITUARIO) AS DSC_RECEITUARIO " & vbCrLf & _
                       " FROM TB_RECEITUARIO (NOLOCK) R         " & vbCrLf & _
                       " ORDER BY R.DSC_RECEITUARIO ASC " & vbCrLf

        Catch exc As Exception
            sComando = False
        End Try

        Return sComando
    End Function

#End Region

#Region "- PESQUSA DE UF -"

    ''' <summary>
    ''' Builds the state list with UF renamed COD_UF and DSC_UF renamed ESTADO; ORDER BY can use the
    ''' alias COD_UF because SQL Server resolves SELECT aliases in ORDER BY.
    ''' </summary>
    Public Shared Function ListaUF() As String
        'Objetivo Pesquisar as UF
        'Parametro null
        'Data   : 18/02/2013
        Dim sComando As String
        Try
            sComando = " SELECT	UF AS COD_UF," & vbCrLf & _
                       " DSC_UF AS ESTADO      " & vbCrLf & _
                       " FROM   TB_UF (NOLOCK) " & vbCrLf & _
                       " ORDER BY COD_UF ASC   " & vbCrLf
        Catch exc As Exception
            Throw New Exception("ListaUF -" & vbCrLf & exc.Message)
        End Try

        Return sComando
    End Function

#End Region

#Region "- VERIFICAR SE A A MOVIMENTACAO GEROU UMA OCORRENCIA -"

    ''' <summary>
    ''' Builds a search in TB_OCORRENCIA for type 'V' occurrences of one store and product whose
    ''' free-text description mentions the movement number, IDE_SEQFIS and movement date. Matching
    ''' is by LIKE on fragments such as 'MOVIMENTACAO : ' followed by the number, so it depends on
    ''' the exact wording used in the stored descriptions. There is no Try: an sDtaVda shorter than
    ''' eight characters makes Substring throw ArgumentOutOfRangeException to the caller.
    ''' </summary>
    Public Shared Function ListaOcorrencia(sCodProd As String, sCodLoja As String, sNroVda As String, sDtaVda As String, iIdeSeqFis As Integer) As String
        'objetivo montar comando para pesquisar uma ocorencia a partir de uma venda/movimentação
        'parametros codigo do produto, loja, numero da venda, data da venda, sequencial
        'data 28/02/2013
        'retorno String Comando
        Dim sComando As String

        ' The date is searched in two forms, the full sDtaVda and its first eight characters,
        ' inside the same 'DATA DA MOVIMENTACAO : ' fragment, and either one satisfies the OR.
        sComando = " SELECT " & vbCrLf & _
                   "       DTA_OCORRENCIA, " & vbCrLf & _
                   "       CONVERT(VARCHAR,DTA_OCORRENCIA,103) AS DATA, " & vbCrLf & _
                   "       DSC_OCORRENCIA, " & vbCrLf & _
                   "       COD_USUARIO " & vbCrLf & _
                   "    FROM " & vbCrLf & _
                   "       TB_OCORRENCIA (NOLOCK) " & vbCrLf & _
                   "    WHERE " & vbCrLf & _
                   "       ( " & vbCrLf & _
                   "          (COD_LOJA = '" & sCodLoja & "') AND " & vbCrLf & _
                   "          (COD_RELACIONADO = '" & sCodProd & "') AND " & vbCrLf & _
                   "          (COD_TIPO_OCORRENCIA = 'V') AND " & vbCrLf & _
                   "          (CONVERT(VARCHAR,DSC_OCORRENCIA) <> 'ATUALIZAÇÃO DE CONTROLADO REALIZADA.') AND " & vbCrLf & _
                   "          (DSC_OCORRENCIA LIKE '%MOVIMENTACAO : " & sNroVda & "%') AND " & vbCrLf & _
                   "          (DSC_OCORRENCIA LIKE '%SEQFIS : " & iIdeSeqFis & "%') AND " & vbCrLf & _
                   "          ( " & vbCrLf & _
                   "             (DSC_OCORRENCIA LIKE '%DATA DA MOVIMENTACAO : " & sDtaVda & "%') OR " & vbCrLf & _
                   "             (DSC_OCORRENCIA LIKE '%DATA DA MOVIMENTACAO : " & sDtaVda.Substring(0, 8) & "%') " & vbCrLf & _
                   "          ) " & vbCrLf & _
                   "       ) " & vbCrLf & _
                   " " & vbCrLf

        Return sComando
    End Function

#End Region

#Region "- RELATORIO DE BMPO -"

    Public Shared Function RelatBMPO(bEstoque As Boolean) As String
        Dim sComando As String

        Try

            ' Each branch builds complete statements rather than sharing pieces, so the entry
            ' query exists twice here and again in RelatBMPOMensal; a change to it has to be made
            ' in every copy.
            If Not bEstoque Then

                ' Entry list: purchases ('R') and incoming transfers ('T' with FLG_OPERACAO 'E')
                ' of BMPO products with positive quantity. Purchases take supplier, CNPJ and
                ' invoice from TB_NOTA and TB_FABRICANTE; transfers take store name and CNPJ from
                ' TB_EMPRESAS, destination store when FLG_OPERACAO is 'E', origin otherwise.
                ' TB_TRANSLOJA is keyed by '' for non-transfers so purchases do not pick up a
                ' transfer sharing their number. NOTA joins number and dd/mm/yyyy date, so 123 and
                ' 28/02/2013 give '123/  28/02/2013'. Transfers have NULL invoice dates, which
                ' sort last in this DESC order.
                sComando = " SELECT                                       " & vbCrLf & _
                           "   CO.COD_PRODUTO,                            " & vbCrLf & _
                           "   CO.COD_DCB ,                               " & vbCrLf & _
                           "   CO.DSC_APRESENTACAO AS DSC_CONCENTRACAO,   " & vbCrLf & _
                           "   IM.DSC_PRODUTO,                            " & vbCrLf & _
                           "   PB.DSC_TECNICO, " & vbCrLf & _
                           "   CO.DSC_SUBSTANCIA,                         " & vbCrLf & _
                           "   CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN F.DSC_FANTASIA ELSE E.DSC_FANTASIA END AS DSC_FANTASIA, " & vbCrLf & _
                           "   CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN F.CNPJCPF ELSE E.NRO_CNPJ END AS CNPJCPF," & vbCrLf & _
                           "   CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN (N.NRO_NOTA +'/  ' + CONVERT(VARCHAR,N.DTA_HRA_NOTA, 103)) ELSE (IM.NRO_MOVIMENTACAO +'/  ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO, 103)) END AS NOTA," & vbCrLf & _
                           "   IM.QTD_PEDIDO                              " & vbCrLf & _
                           " FROM  TB_ITENS_MOVIMENTACAO (NOLOCK) IM      " & vbCrLf & _
                           " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                           " PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
                           " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON  " & vbCrLf & _
                           "   PE.COD_LOJA = IM.COD_LOJA And              " & vbCrLf & _
                           "   PE.COD_PRODUTO = IM.COD_PRODUTO            " & vbCrLf & _
                           " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                           "   CO.COD_LOJA = PE.COD_LOJA And              " & vbCrLf & _
                           "   CO.COD_PRODUTO = PE.COD_PRODUTO            " & vbCrLf & _
                           " LEFT OUTER JOIN TB_NOTA (NOLOCK)  N ON       " & vbCrLf & _
                           "   N.COD_LOJA = IM.COD_LOJA And               " & vbCrLf & _
                           "   N.NRO_NOTA = IM.NRO_MOVIMENTACAO And       " & vbCrLf & _
                           "   N.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO       " & vbCrLf & _
                           " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) F ON           " & vbCrLf & _
                           "   F.COD_FABRICANTE = N.COD_RELACIONA         " & vbCrLf & _
                           " LEFT OUTER JOIN TB_TRANSLOJA (NOLOCK) T ON " & vbCrLf & _
                           " T.NRO_TRANSLOJA = CASE WHEN IM.FLG_MOVIMENTACAO = 'T' THEN IM.NRO_MOVIMENTACAO ELSE '' END " & vbCrLf & _
                           " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf & _
                           " E.COD_LOJA = (CASE WHEN IM.FLG_OPERACAO = 'E' THEN T.COD_LOJA_DESTINO ELSE COD_LOJA_ORIGEM END) " & vbCrLf & _
                           " WHERE                                        " & vbCrLf & _
                           "   IM.COD_LOJA =@CODLOJA AND                  " & vbCrLf & _
                           "   ISNULL(IM.FLG_CONTROLE,'') ='S' AND                  " & vbCrLf & _
                           "   (IM.FLG_MOVIMENTACAO ='R' OR (IM.FLG_MOVIMENTACAO = 'T' AND IM.FLG_OPERACAO = 'E') ) AND               " & vbCrLf & _
                           "   IM.DTA_MOVIMENTACAO >= @DTAMOVINICIAL AND  " & vbCrLf & _
                           "   IM.DTA_MOVIMENTACAO <= @DTAMOVFINAL   AND  " & vbCrLf & _
                           "   (ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND " & vbCrLf & _
                           "   ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D') AND  " & vbCrLf & _
                           "   CO.FLG_BMPO ='S' AND                          " & vbCrLf & _
                           "   ISNULL(IM.QTD_PEDIDO,0) > 0                " & vbCrLf & _
                           " ORDER BY CONVERT(VARCHAR(10), N.DTA_HRA_NOTA,112) DESC " & vbCrLf
            Else
                ' Inventory snapshot: items with flag 'I' stamped exactly at midnight within the
                ' period, restricted to the first such inventory number by date, with positive
                ' QTD_ESTOQUE and BMPO products only. Empty text and 0 fill the supplier, CNPJ,
                ' invoice and quantity columns so the set matches the entry list. A product
                ' qualifies as controlled if any of its movements in the period has FLG_CONTROLE
                ' 'S'; otherwise the product's stock FLAG_CONTROLE decides.
                sComando = " SELECT " & vbCrLf & _
                            " I.COD_PRODUTO," & vbCrLf & _
                            " CO.COD_DCB, " & vbCrLf & _
                            " CO.DSC_APRESENTACAO AS DSC_CONCENTRACAO, " & vbCrLf & _
                            " I.DSC_PRODUTO, " & vbCrLf & _
                            " PB.DSC_TECNICO, " & vbCrLf & _
                            " CO.DSC_SUBSTANCIA, " & vbCrLf & _
                            " '' DSC_FANTASIA, " & vbCrLf & _
                            " '' AS CNPJCPF," & vbCrLf & _
                            " '' AS NOTA," & vbCrLf & _
                            " 0 AS QTD_PEDIDO                              " & vbCrLf & _
                            " FROM TB_ITENS_MOVIMENTACAO I " & vbCrLf & _
                            " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                            " PB.COD_PRODUTO = I.COD_PRODUTO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                            " CO.COD_LOJA = I.COD_LOJA And              " & vbCrLf & _
                            " CO.COD_PRODUTO = I.COD_PRODUTO            " & vbCrLf & _
                            " WHERE" & vbCrLf & _
                            " I.COD_LOJA = @CODLOJA AND" & vbCrLf & _
                            " I.FLG_MOVIMENTACAO = 'I' AND" & vbCrLf & _
                            " I.DTA_MOVIMENTACAO >= @DTAMOVINICIAL AND" & vbCrLf & _
                            " I.DTA_MOVIMENTACAO <= @DTAMOVFINAL AND" & vbCrLf & _
                            " CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,108) = '00:00:00' AND" & vbCrLf & _
                            " I.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO WHERE FLG_MOVIMENTACAO = 'I' AND" & vbCrLf & _
                            "								DTA_MOVIMENTACAO >= @DTAMOVINICIAL AND" & vbCrLf & _
                            "								DTA_MOVIMENTACAO  <= @DTAMOVFINAL AND" & vbCrLf & _
                            "								CONVERT(VARCHAR,DTA_MOVIMENTACAO,108) = '00:00:00' ORDER BY DTA_MOVIMENTACAO) AND" & vbCrLf & _
                            " I.QTD_ESTOQUE > 0 AND" & vbCrLf & _
                            " CO.FLG_BMPO ='S' AND  " & vbCrLf & _
                            " ISNULL((SELECT TOP 1 FLG_CONTROLE FROM TB_ITENS_MOVIMENTACAO WHERE DTA_MOVIMENTACAO >= @DTAMOVINICIAL AND DTA_MOVIMENTACAO <= @DTAMOVFINAL AND COD_PRODUTO = I.COD_PRODUTO AND COD_LOJA = I.COD_LOJA AND ISNULL(FLG_CONTROLE,'N') = 'S'),(SELECT FLAG_CONTROLE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = I.COD_PRODUTO AND COD_LOJA = I.COD_LOJA)) ='S'" & vbCrLf & _
                            " ORDER BY DSC_PRODUTO" & vbCrLf

                ' Second result set in this branch: the same entry list as the bEstoque False
                ' text, appended to the same command so one execution returns both sets.
                sComando &= " SELECT                                       " & vbCrLf & _
                   "   CO.COD_PRODUTO,                            " & vbCrLf & _
                   "   CO.COD_DCB ,                               " & vbCrLf & _
                   "   CO.DSC_APRESENTACAO AS DSC_CONCENTRACAO,   " & vbCrLf & _
                   "   IM.DSC_PRODUTO,                            " & vbCrLf & _
                   "   PB.DSC_TECNICO, " & vbCrLf & _
                   "   CO.DSC_SUBSTANCIA,                         " & vbCrLf & _
                   "   CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN F.DSC_FANTASIA ELSE E.DSC_FANTASIA END AS DSC_FANTASIA, " & vbCrLf & _
                   "   CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN F.CNPJCPF ELSE E.NRO_CNPJ END AS CNPJCPF," & vbCrLf & _
                   "   CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN (N.NRO_NOTA +'/  ' + CONVERT(VARCHAR,N.DTA_HRA_NOTA, 103)) ELSE (IM.NRO_MOVIMENTACAO +'/  ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO, 103)) END AS NOTA," & vbCrLf & _
                   "   IM.QTD_PEDIDO                              " & vbCrLf & _
                   " FROM  TB_ITENS_MOVIMENTACAO (NOLOCK) IM      " & vbCrLf & _
                   " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                   " PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
                   " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON  " & vbCrLf & _
                   "   PE.COD_LOJA = IM.COD_LOJA And              " & vbCrLf & _
                   "   PE.COD_PRODUTO = IM.COD_PRODUTO            " & vbCrLf & _
                   " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                   "   CO.COD_LOJA = PE.COD_LOJA And              " & vbCrLf & _
                   "   CO.COD_PRODUTO = PE.COD_PRODUTO            " & vbCrLf & _
                   " LEFT OUTER JOIN TB_NOTA (NOLOCK)  N ON       " & vbCrLf & _
                   "   N.COD_LOJA = IM.COD_LOJA And               " & vbCrLf & _
                   "   N.NRO_NOTA = IM.NRO_MOVIMENTACAO And       " & vbCrLf & _
                   "   N.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO       " & vbCrLf & _
                   " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) F ON           " & vbCrLf & _
                   "   F.COD_FABRICANTE = N.COD_RELACIONA         " & vbCrLf & _
                   " LEFT OUTER JOIN TB_TRANSLOJA (NOLOCK) T ON " & vbCrLf & _
                   " T.NRO_TRANSLOJA = CASE WHEN IM.FLG_MOVIMENTACAO = 'T' THEN IM.NRO_MOVIMENTACAO ELSE '' END " & vbCrLf & _
                   " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf & _
                   " E.COD_LOJA = (CASE WHEN IM.FLG_OPERACAO = 'E' THEN T.COD_LOJA_DESTINO ELSE COD_LOJA_ORIGEM END) " & vbCrLf & _
                   " WHERE                                        " & vbCrLf & _
                   "   IM.COD_LOJA =@CODLOJA AND                  " & vbCrLf & _
                   "   ISNULL(IM.FLG_CONTROLE,'') ='S' AND                  " & vbCrLf & _
                   "   (IM.FLG_MOVIMENTACAO ='R' OR (IM.FLG_MOVIMENTACAO = 'T' AND IM.FLG_OPERACAO = 'E') ) AND               " & vbCrLf & _
                   "   IM.DTA_MOVIMENTACAO >= @DTAMOVINICIAL AND  " & vbCrLf & _
                   "   IM.DTA_MOVIMENTACAO <= @DTAMOVFINAL   AND  " & vbCrLf & _
                   "   (ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND " & vbCrLf & _
                   "   ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D') AND  " & vbCrLf & _
                   "   CO.FLG_BMPO ='S' AND                          " & vbCrLf & _
                   "   ISNULL(IM.QTD_PEDIDO,0) > 0                " & vbCrLf & _
                   " ORDER BY CONVERT(VARCHAR(10), N.DTA_HRA_NOTA,112) DESC " & vbCrLf
            End If

        Catch exc As Exception
            Throw New Exception("RelatBMPO -" & vbCrLf & exc.Message)
        End Try

        Return sComando

    End Function

    'Relatorio mensal
    Public Shared Function RelatBMPOMensal() As String
        ' Builds the monthly entry list: same columns, joins and filters as the entry query of
        ' RelatBMPO, except that products are chosen by TB_CONTROLADO.FLG_MENSAL 'S', NULL
        ' counting as 'N', instead of FLG_BMPO, and TB_TRANSLOJA is joined on the movement number
        ' for every row, not only transfers. The caller must add @CODLOJA, @DTAMOVINICIAL and
        ' @DTAMOVFINAL.
        Dim sComando As String

        Try
            sComando = " SELECT                                       " & vbCrLf & _
                       "   CO.COD_PRODUTO,                            " & vbCrLf & _
                       "   CO.COD_DCB ,                               " & vbCrLf & _
                       "   CO.DSC_APRESENTACAO AS DSC_CONCENTRACAO,   " & vbCrLf & _
                       "   IM.DSC_PRODUTO,                            " & vbCrLf & _
                       "   PB.DSC_TECNICO, " & vbCrLf & _
                       "   CO.DSC_SUBSTANCIA,                         " & vbCrLf & _
                       "   CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN F.DSC_FANTASIA ELSE E.DSC_FANTASIA END AS DSC_FANTASIA, " & vbCrLf & _
                       "   CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN F.CNPJCPF ELSE E.NRO_CNPJ END AS CNPJCPF," & vbCrLf & _
                       "   CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN (N.NRO_NOTA +'/  ' + CONVERT(VARCHAR,N.DTA_HRA_NOTA, 103)) ELSE (IM.NRO_MOVIMENTACAO +'/  ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO, 103)) END AS NOTA," & vbCrLf & _
                       "   IM.QTD_PEDIDO                              " & vbCrLf & _
                       " FROM  TB_ITENS_MOVIMENTACAO (NOLOCK) IM      " & vbCrLf & _
                       " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                       " PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
                       " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON  " & vbCrLf & _
                       "   PE.COD_LOJA = IM.COD_LOJA And              " & vbCrLf & _
                       "   PE.COD_PRODUTO = IM.COD_PRODUTO            " & vbCrLf & _
                       " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                       "   CO.COD_LOJA = PE.COD_LOJA And              " & vbCrLf & _
                       "   CO.COD_PRODUTO = PE.COD_PRODUTO            " & vbCrLf & _
                       " LEFT OUTER JOIN TB_NOTA (NOLOCK)  N ON       " & vbCrLf & _
                       "   N.COD_LOJA = IM.COD_LOJA And               " & vbCrLf & _
                       "   N.NRO_NOTA = IM.NRO_MOVIMENTACAO And       " & vbCrLf & _
                       "   N.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO       " & vbCrLf & _
                       " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) F ON " & vbCrLf & _
                       "   F.COD_FABRICANTE = N.COD_RELACIONA         " & vbCrLf & _
                       " LEFT OUTER JOIN TB_TRANSLOJA (NOLOCK) T ON " & vbCrLf & _
                       " T.NRO_TRANSLOJA = IM.NRO_MOVIMENTACAO " & vbCrLf & _
                       " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf & _
                       " E.COD_LOJA = (CASE WHEN IM.FLG_OPERACAO = 'E' THEN T.COD_LOJA_DESTINO ELSE COD_LOJA_ORIGEM END) " & vbCrLf & _
                       " WHERE                                        " & vbCrLf & _
                       "   IM.COD_LOJA =@CODLOJA AND                  " & vbCrLf & _
                       "   ISNULL(IM.FLG_CONTROLE,'') ='S' AND                  " & vbCrLf & _
                       "   (IM.FLG_MOVIMENTACAO ='R' OR (IM.FLG_MOVIMENTACAO = 'T' AND IM.FLG_OPERACAO = 'E')) AND               " & vbCrLf & _
                       "   IM.DTA_MOVIMENTACAO >= @DTAMOVINICIAL AND  " & vbCrLf & _
                       "   IM.DTA_MOVIMENTACAO <= @DTAMOVFINAL   AND  " & vbCrLf & _
                       "   (ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND " & vbCrLf & _
                       "   ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D') AND  " & vbCrLf & _
                       "   ISNULL(CO.FLG_MENSAL,'N') ='S' AND                          " & vbCrLf & _
                       "   ISNULL(IM.QTD_PEDIDO,0) > 0                " & vbCrLf & _
                       " ORDER BY CONVERT(VARCHAR(10), N.DTA_HRA_NOTA,112) DESC " & vbCrLf
        Catch exc As Exception
            Throw New Exception("RelatBMPOMensal -" & vbCrLf & exc.Message)
        End Try

        Return sComando
    End Function

#End Region

#Region "- RELATORIO BMPO COMPLETO -"

    ''' <summary>
    ''' Builds the complete BMPO report as one batch of five result sets, marked 1 to 5 in the code:
    ''' products with initial stock, per-product opening stock from history, acquisitions, exits and
    ''' losses for the period. Store and dates are written into the text, not passed as parameters,
    ''' and sDataInicio and sDataFim must be dates without time because ' 00:00:00' and ' 23:59:59'
    ''' are appended. The caller must read the sets in this order.
    ''' </summary>
    Public Shared Function RelatBMPOCompleto(sLoja As String, sDataInicio As String, sDataFim As String, bEstoque As Boolean) As String
        Dim sComando As String

        ' Set 1: BMPO products of the store with stock FLAG_CONTROLE 'S', returning PE.QTA_ESTOQUE
        ' as QTD_ESTOQUE_INICIAL and the midnight inventory quantity in the period as
        ' QTD_ESTOQUE_INICIAL_INV. A product is included when it has a sale, purchase, occurrence
        ' or transfer with positive quantity in the period; the parenthesis opened before that
        ' subquery is closed by whichever branch below runs.
        Try
            '1
            sComando = " SELECT 					                        " & vbCrLf & _
                       "	CO.COD_PRODUTO,		                     " & vbCrLf & _
                       "	CO.COD_DCB,				                     " & vbCrLf & _
                       "	PB.DSC_PRODUTO,		                     " & vbCrLf & _
                       "   PB.DSC_TECNICO, " & vbCrLf & _
                       "	CO.DSC_APRESENTACAO,	                     " & vbCrLf & _
                       "	CO.DSC_SUBSTANCIA,	                     " & vbCrLf & _
                       "	PE.QTA_ESTOQUE  AS QTD_ESTOQUE_INICIAL,	   " & vbCrLf & _
                       "(SELECT TOP 1 QTD_ESTOQUE FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf & _
                       " WHERE " & vbCrLf & _
                       " COD_PRODUTO = CO.COD_PRODUTO And " & vbCrLf & _
                       " COD_LOJA = CO.COD_LOJA And " & vbCrLf & _
                       " DTA_MOVIMENTACAO >= '" + sDataInicio + " 00:00:00' AND " & vbCrLf & _
                       " DTA_MOVIMENTACAO <= '" + sDataFim + " 23:59:59' AND " & vbCrLf & _
                       " FLG_MOVIMENTACAO IN ('I') AND " & vbCrLf & _
                       " CONVERT(VARCHAR,DTA_MOVIMENTACAO,108) = '00:00:00' ) AS QTD_ESTOQUE_INICIAL_INV " & vbCrLf & _
                       " FROM TB_CONTROLADO (NOLOCK) CO " & vbCrLf & _
                       "   LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                       "	 PB.COD_PRODUTO = CO.COD_PRODUTO		      " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON " & vbCrLf & _
                       "	 PE.COD_PRODUTO = CO.COD_PRODUTO AND		" & vbCrLf & _
                       "    PE.COD_LOJA = CO.COD_LOJA	               " & vbCrLf & _
                       "	WHERE						                        " & vbCrLf & _
                       "  	 PE.COD_LOJA ='" & sLoja & "' AND		   " & vbCrLf & _
                       "	 PE.FLAG_CONTROLE ='S' AND				      " & vbCrLf & _
                       "	 CO.FLG_BMPO ='S'	AND   	               " & vbCrLf & _
                       "    ((SELECT TOP 1 COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf & _
                       " WHERE " & vbCrLf & _
                       " COD_PRODUTO = CO.COD_PRODUTO AND " & vbCrLf & _
                       " COD_LOJA = CO.COD_LOJA And " & vbCrLf & _
                       " DTA_MOVIMENTACAO >= '" + sDataInicio + " 00:00:00' AND " & vbCrLf & _
                       " DTA_MOVIMENTACAO <= '" + sDataFim + " 23:59:59' AND " & vbCrLf & _
                       " FLG_MOVIMENTACAO IN ('V','R','M','T') AND ISNULL(QTD_PEDIDO,0) > 0 ) IS NOT NULL	" & vbCrLf
            ' With bEstoque True a product also qualifies when its midnight inventory quantity in
            ' the period is above zero, so stocked products without movements appear; this text
            ' closes both the inner and the outer parenthesis with ') > 0 )'.
            If bEstoque Then
                sComando &= " OR (SELECT TOP 1 QTD_ESTOQUE FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf & _
                       " WHERE " & vbCrLf & _
                       " COD_PRODUTO = CO.COD_PRODUTO And " & vbCrLf & _
                       " COD_LOJA = CO.COD_LOJA And " & vbCrLf & _
                       " DTA_MOVIMENTACAO >= '" + sDataInicio + " 00:00:00' AND " & vbCrLf & _
                       " DTA_MOVIMENTACAO <= '" + sDataFim + " 23:59:59' AND " & vbCrLf & _
                       " FLG_MOVIMENTACAO IN ('I') AND " & vbCrLf & _
                       " CONVERT(VARCHAR,DTA_MOVIMENTACAO,108) = '00:00:00' ) > 0 )	" & vbCrLf
            Else
                ' Without bEstoque only the outer parenthesis around the movement test is still
                ' open, and it is closed here; dropping either closing text would leave the WHERE
                ' unbalanced.
                sComando &= ") " & vbCrLf
            End If

            ' Ends set 1. Set 2, appended next, gives each moved product's opening stock:
            ' QTD_ESTOQUE of its latest movement at or before the start (latest date, FLG_PRIMEIRO
            ' 'S' before 'N', highest IDE_SEQFIS), else QTD_ESTOQUE_ANTERIOR of its first movement
            ' from the start on, else PE.QTA_ESTOQUE. Flag 'N' movements are ignored. Example: a
            ' product whose last earlier movement left 40 reports 40; one with no earlier movement
            ' whose first period movement shows 15 before it reports 15.
            sComando &= " ORDER BY PB.DSC_PRODUTO " & vbCrLf
            '1 F
            '2
            sComando &= " SELECT DISTINCT									               " & vbCrLf & _
                           " IM.COD_PRODUTO, 									 	   " & vbCrLf & _
                           " CO.COD_DCB,				                            " & vbCrLf & _
                           " IM.DSC_PRODUTO, 									      	 " & vbCrLf & _
                           " CO.DSC_APRESENTACAO,                           " & vbCrLf & _
                           " CO.DSC_SUBSTANCIA,                             " & vbCrLf & _
                           " CASE WHEN  (SELECT TOP 1 ISNULL(QTD_ESTOQUE,0) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) 	" & vbCrLf & _
                           "	       	      WHERE 								                                                 " & vbCrLf & _
                           "		            TB_ITENS_MOVIMENTACAO.COD_PRODUTO = PE.COD_PRODUTO  And 			      " & vbCrLf & _
                           "		            TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA And 						   " & vbCrLf & _
                           "		            TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  <= '" + sDataInicio + " 00:00:00' AND " & vbCrLf & _
                           "                  TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE IS NOT NULL AND " & vbCrLf & _
                           "                  TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO NOT IN ('N') " & vbCrLf & _
                           "		            ORDER BY DTA_MOVIMENTACAO DESC, ISNULL(FLG_PRIMEIRO,'N') DESC, IDE_SEQFIS DESC) Is Not NULL Then 					      " & vbCrLf & _
                           "          (Select TOP 1 ISNULL(QTD_ESTOQUE,0) FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)   " & vbCrLf & _
                           "			         WHERE 										                                            " & vbCrLf & _
                           "			         TB_ITENS_MOVIMENTACAO.COD_PRODUTO = PE.COD_PRODUTO  And 			      " & vbCrLf & _
                           "			         TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA And 						   " & vbCrLf & _
                           "			         TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  <= '" + sDataInicio + " 00:00:00' AND " & vbCrLf & _
                           "                  TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE IS NOT NULL AND " & vbCrLf & _
                           "                  TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO NOT IN ('N') " & vbCrLf & _
                           "			         ORDER BY DTA_MOVIMENTACAO DESC, ISNULL(FLG_PRIMEIRO,'N') DESC, IDE_SEQFIS DESC)  			" & vbCrLf & _
                           "    WHEN  (SELECT TOP 1 ISNULL(QTD_ESTOQUE_ANTERIOR,0) FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)    " & vbCrLf & _
                           "		            WHERE 									                                             " & vbCrLf & _
                           "		            TB_ITENS_MOVIMENTACAO.COD_PRODUTO = PE.COD_PRODUTO  AND 	  	      " & vbCrLf & _
                           "		            TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND 						   " & vbCrLf & _
                           "		            TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" + sDataInicio + " 00:00:00' AND " & vbCrLf & _
                           "                  TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE IS NOT NULL AND " & vbCrLf & _
                           "                  TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO NOT IN ('N') " & vbCrLf & _
                           "		            ORDER BY DTA_MOVIMENTACAO ASC) IS NOT NULL THEN  			   " & vbCrLf & _
                           "		  (SELECT TOP 1 ISNULL(QTD_ESTOQUE_ANTERIOR,0) FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)		" & vbCrLf & _
                           "			         WHERE 									                                             " & vbCrLf & _
                           "			         TB_ITENS_MOVIMENTACAO.COD_PRODUTO = PE.COD_PRODUTO  AND 		   " & vbCrLf & _
                           "			         TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND 						   " & vbCrLf & _
                           "			         TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" + sDataInicio + " 00:00:00' AND " & vbCrLf & _
                           "                  TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE IS NOT NULL AND " & vbCrLf & _
                           "                  TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO NOT IN ('N') " & vbCrLf & _
                           "			         ORDER BY DTA_MOVIMENTACAO ASC)								            " & vbCrLf & _
                           "	ELSE PE.QTA_ESTOQUE END AS QTD_ESTOQUE_INICIAL								      " & vbCrLf & _
                           " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf & _
                           " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON " & vbCrLf & _
                           " PE.COD_LOJA = IM.COD_LOJA AND								               " & vbCrLf & _
                           " PE.COD_PRODUTO = IM.COD_PRODUTO 								            " & vbCrLf & _
                           " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                           " CO.COD_LOJA = PE.COD_LOJA And                                        " & vbCrLf & _
                           " CO.COD_PRODUTO = PE.COD_PRODUTO                                      " & vbCrLf & _
                           " WHERE                                                                           " & vbCrLf & _
                           " IM.COD_LOJA ='" & sLoja & "' AND                                           " & vbCrLf & _
                           " CO.FLG_BMPO='S' AND                                                        " & vbCrLf & _
                           " ISNULL(IM.FLG_CONTROLE,'') ='S' AND                                                  " & vbCrLf & _
                           " IM.DTA_MOVIMENTACAO >='" + sDataInicio + " 00:00:00' AND                   " & vbCrLf & _
                           " IM.DTA_MOVIMENTACAO <='" + sDataFim + " 23:59:59' AND                      " & vbCrLf

            ' Set 2 lists only items with positive quantity, IDE_SEQFIS above 0, status not 'C' or
            ' 'D', FLG_CONTROLE 'S' and a BMPO product; DISTINCT collapses a product's several
            ' movements into one row as long as their descriptions are the same.
            sComando &= " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D')  AND                          " & vbCrLf & _
                           " IM.IDE_SEQFIS > 0  AND                                                     " & vbCrLf & _
                           " ISNULL(IM.QTD_PEDIDO,0) > 0                                                   " & vbCrLf & _
                           " ORDER BY IM.DSC_PRODUTO                                                         " & vbCrLf
            '2 F 
            '3
            sComando &= " SELECT 					                  " & vbCrLf & _
                       " IM.COD_PRODUTO,		                  " & vbCrLf & _
                       " IM.DSC_PRODUTO,  		               " & vbCrLf & _
                       " SUM(QTD_PEDIDO) AS AQUISICAO	         " & vbCrLf & _
                       " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf & _
                       " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON " & vbCrLf & _
                       " PE.COD_LOJA = IM.COD_LOJA AND		 	   " & vbCrLf & _
                       " PE.COD_PRODUTO = IM.COD_PRODUTO 	      " & vbCrLf & _
                       " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                       " CO.COD_LOJA = PE.COD_LOJA And          " & vbCrLf & _
                       " CO.COD_PRODUTO = PE.COD_PRODUTO        " & vbCrLf & _
                       " WHERE					                     " & vbCrLf & _
                       " IM.COD_LOJA ='" & sLoja & "' AND		" & vbCrLf & _
                       " ISNULL(IM.FLG_CONTROLE,'') ='S' AND					" & vbCrLf & _
                       " CO.FLG_BMPO ='S' AND                 " & vbCrLf
            ' Set 3, AQUISICAO: total QTD_PEDIDO per product of purchases and incoming transfers
            ' ('T' with FLG_OPERACAO 'E') in the period. Example: purchases of 10 and 5 and an
            ' incoming transfer of 2 give 17. Quantities are summed as stored, without
            ' QTD_EMBALAGEM.
            sComando &= " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') AND        " & vbCrLf & _
                       " IM.DTA_MOVIMENTACAO >='" & sDataInicio & " 00:00:00' AND	" & vbCrLf & _
                       " IM.DTA_MOVIMENTACAO <='" & sDataFim & " 23:59:59' AND	" & vbCrLf & _
                       " (IM.FLG_MOVIMENTACAO = 'R' OR (IM.FLG_MOVIMENTACAO = 'T' AND IM.FLG_OPERACAO = 'E')) AND " & vbCrLf & _
                       " ISNULL(IM.QTD_PEDIDO,0) > 0          " & vbCrLf & _
                       " GROUP BY					                  " & vbCrLf & _
                       " IM.COD_PRODUTO,				         " & vbCrLf & _
                       " IM.DSC_PRODUTO				         " & vbCrLf
            '3 F
            '4
            sComando &= " SELECT 					               " & vbCrLf & _
                       " IM.COD_PRODUTO,				         " & vbCrLf & _
                       " IM.DSC_PRODUTO,  				         " & vbCrLf & _
                       " SUM(QTD_PEDIDO) AS SAIDA					" & vbCrLf & _
                       " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf & _
                       " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON " & vbCrLf & _
                       " PE.COD_LOJA = IM.COD_LOJA AND				" & vbCrLf & _
                       " PE.COD_PRODUTO = IM.COD_PRODUTO 			" & vbCrLf & _
                       " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                       " CO.COD_LOJA = PE.COD_LOJA And          " & vbCrLf & _
                       " CO.COD_PRODUTO = PE.COD_PRODUTO        " & vbCrLf & _
                       " WHERE						                     " & vbCrLf & _
                       " IM.COD_LOJA ='" & sLoja & "' AND					   " & vbCrLf & _
                       " ISNULL(IM.FLG_CONTROLE,'') ='S' AND						" & vbCrLf & _
                       " CO.FLG_BMPO ='S' AND                 " & vbCrLf & _
                       " IM.DTA_MOVIMENTACAO >='" & sDataInicio & " 00:00:00' AND	" & vbCrLf & _
                       " IM.DTA_MOVIMENTACAO <='" & sDataFim & " 23:59:59' AND	" & vbCrLf & _
                       " (IM.FLG_MOVIMENTACAO ='V' OR (IM.FLG_MOVIMENTACAO = 'T' AND IM.FLG_OPERACAO = 'S')) AND " & vbCrLf

            ' Set 4, SAIDA: total QTD_PEDIDO per product of sales and outgoing transfers ('T' with
            ' FLG_OPERACAO 'S'), with the same controlled, BMPO, status and positive-quantity
            ' filters as set 3.
            sComando &= " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') AND  " & vbCrLf & _
                       " ISNULL(IM.QTD_PEDIDO,0) > 0              " & vbCrLf & _
                       " GROUP BY					                     " & vbCrLf & _
                       " IM.COD_PRODUTO,				            " & vbCrLf & _
                       " IM.DSC_PRODUTO				               " & vbCrLf
            '4 F
            '5 P
            sComando &= " SELECT 					               " & vbCrLf & _
                       " IM.COD_PRODUTO,				         " & vbCrLf & _
                       " IM.DSC_PRODUTO,  				         " & vbCrLf & _
                       " SUM(QTD_PEDIDO) AS PERDA					" & vbCrLf & _
                       " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf & _
                       " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON " & vbCrLf & _
                       " PE.COD_LOJA = IM.COD_LOJA AND				" & vbCrLf & _
                       " PE.COD_PRODUTO = IM.COD_PRODUTO 			" & vbCrLf & _
                       " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                       " CO.COD_LOJA = PE.COD_LOJA And         " & vbCrLf & _
                       " CO.COD_PRODUTO = PE.COD_PRODUTO       " & vbCrLf & _
                       " WHERE					                     " & vbCrLf & _
                       " IM.COD_LOJA ='" & sLoja & "' AND			" & vbCrLf & _
                       " ISNULL(IM.FLG_CONTROLE,'') ='S' AND					" & vbCrLf & _
                       " CO.FLG_BMPO ='S' AND                   " & vbCrLf & _
                       " IM.DTA_MOVIMENTACAO >='" & sDataInicio & " 00:00:00' AND	" & vbCrLf & _
                       " IM.DTA_MOVIMENTACAO <='" & sDataFim & " 23:59:59' AND	" & vbCrLf & _
                       " IM.FLG_MOVIMENTACAO ='M' AND					" & vbCrLf & _
                       " IM.FLG_OPERACAO ='S' AND					" & vbCrLf

            ' Set 5, PERDA: total QTD_PEDIDO per product of occurrences ('M') with FLG_OPERACAO
            ' 'S'; occurrences with any other operation are counted in none of sets 3 to 5.
            sComando &= " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') AND " & vbCrLf & _
                       " ISNULL(IM.QTD_PEDIDO,0) > 0                " & vbCrLf & _
                       " GROUP BY					                     " & vbCrLf & _
                       " IM.COD_PRODUTO,				            " & vbCrLf & _
                       " IM.DSC_PRODUTO				               " & vbCrLf
            '5 F

        Catch exc As Exception
            Throw New Exception("RelatBMPOCompleto -" & vbCrLf & exc.Message)
        End Try

        Return sComando

    End Function

#End Region

#Region "- PESQUISA Relatorio de estoque -"

    Public Shared Function RelatEstoque() As String
        Dim sComando As String

        Try

            ' The query starts from TB_CONTROLADO and LEFT joins stock, product, unit and store,
            ' but the WHERE on PE columns drops any controlled product without a stock row for the
            ' store.
            sComando = " Select                                   " & vbCrLf & _
                       " E.DSC_LOJA,                              " & vbCrLf & _
                       " PB.COD_PRODUTO,                          " & vbCrLf & _
                       " PB.DSC_PRODUTO,                          " & vbCrLf & _
                       " CO.DSC_APRESENTACAO,                     " & vbCrLf & _
                       " CO.DSC_SUBSTANCIA,                       " & vbCrLf & _
                       " CO.DSC_LISTA,                            " & vbCrLf & _
                       " U.DSC_UNIDADE As UNIDADE,                " & vbCrLf & _
                       " CONVERT(Integer,PE.QTA_ESTOQUE) As QTA_ESTOQUE " & vbCrLf & _
                       " FROM TB_CONTROLADO (NOLOCK) CO " & vbCrLf & _
                       " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON " & vbCrLf & _
                       " PE.COD_PRODUTO = CO.COD_PRODUTO And            " & vbCrLf & _
                       " PE.COD_LOJA = CO.COD_LOJA                      " & vbCrLf & _
                       " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                       " PB.COD_PRODUTO = CO.COD_PRODUTO                " & vbCrLf & _
                       " LEFT OUTER JOIN TB_UNIDADE (NOLOCK) U ON " & vbCrLf & _
                       " U.COD_UNIDADE = PB.COD_UNIDADE                 " & vbCrLf & _
                       " LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) E ON " & vbCrLf & _
                       " E.COD_LOJA = CO.COD_LOJA                 " & vbCrLf & _
                       " WHERE                                    " & vbCrLf & _
                       " PE.FLAG_CONTROLE ='S' AND                " & vbCrLf & _
                       " PE.STATUS_PRODUTO ='A' AND               " & vbCrLf & _
                       " CO.COD_LOJA =@CODLOJA                    " & vbCrLf & _
                       " ORDER BY PB.DSC_PRODUTO ASC              " & vbCrLf

        Catch exc As Exception
            Throw New Exception("RelatEstoque -" & vbCrLf & exc.Message)
        End Try

        Return sComando

    End Function

#End Region

#Region "- RELATORIO LIVRO -"

    ''' <summary>
    ''' Builds the controlled-book report for a store and period: one row per movement with lot,
    ''' counterpart, document and address, summed entry, exit and loss quantities, and the product's
    ''' stock before the first movement of that day. sDataInicio and sDataFim are used as given with
    ''' no time appended, so a date-only end value stops at midnight of that day. sLivro and sLista
    ''' filter when not blank and must not be Nothing, since ToString is called on them.
    ''' </summary>
    Public Shared Function RelatLivro(sLoja As String, sDataInicio As String, sDataFim As String, sLivro As String, sLista As String) As String
        ' Counterpart is the invoice supplier for purchases, otherwise the controlled record's
        ' patient or else the sale customer's name; CPF and address are filled only for sales,
        ' preferring the controlled record over TB_CLIENTE. QTD_ENTRADA multiplies purchases and
        ' incoming transfers by QTD_EMBALAGEM, so 2 boxes of 20 give 40, while exits and losses
        ' use QTD_PEDIDO. Lines starting with -- are SQL comments ending at their vbCrLf; removing
        ' that line break would comment out the columns that follow.
        Dim sComando As String = " SELECT" & vbCrLf & _
                                    " I.COD_LOJA," & vbCrLf & _
                                    " E.DSC_LOJA, " & vbCrLf & _
                                    " I.NRO_MOVIMENTACAO, " & vbCrLf & _
                                    " I.DTA_MOVIMENTACAO, " & vbCrLf & _
                                    " I.FLG_MOVIMENTACAO, " & vbCrLf & _
                                    " CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) AS DTA_MOV," & vbCrLf & _
                                    " I.COD_PRODUTO," & vbCrLf & _
                                    " I.DSC_PRODUTO," & vbCrLf & _
                                    " ISNULL(ISNULL(I.NRO_LOTE,IC.NRO_LOTE),'') AS NRO_LOTE," & vbCrLf & _
                                    " ISNULL(CASE WHEN I.FLG_MOVIMENTACAO = 'R' THEN F.DSC_FANTASIA ELSE ISNULL(IC.DSC_PACIENTE,CLI.NOME_FANTASIA) END,'') AS DSC_FANTASIA," & vbCrLf & _
                                    " ISNULL(CASE WHEN I.FLG_MOVIMENTACAO = 'V' THEN ISNULL(IC.NRO_DOCUMENTO,CLI.CNPJ_CPF) ELSE '' END,'') AS NRO_CPF, " & vbCrLf & _
                                    " ISNULL(CASE WHEN I.FLG_MOVIMENTACAO = 'V' THEN ISNULL(IC.NOME_LOGRADOURO,CLI.NOME_LOGRADOURO) ELSE '' END,'') AS DSC_LOGRADOURO, " & vbCrLf & _
                                    " ISNULL(SUM(CASE WHEN I.FLG_MOVIMENTACAO = 'R' OR (I.FLG_MOVIMENTACAO = 'T' AND I.FLG_OPERACAO = 'E') THEN (QTD_PEDIDO * QTD_EMBALAGEM) ELSE 0 END),0) AS QTD_ENTRADA," & vbCrLf & _
                                    " ISNULL(SUM(CASE WHEN (I.FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C') OR (I.FLG_MOVIMENTACAO = 'T' AND I.FLG_OPERACAO = 'S') THEN QTD_PEDIDO ELSE 0 END),0) AS QTD_SAIDA," & vbCrLf & _
                                    " --SUM(CASE WHEN I.FLG_MOVIMENTACAO NOT IN ('R','V') AND FLG_OPERACAO = 'E' THEN QTD_PEDIDO ELSE 0 END) AS QTD_OUTRAS_ENTRADAS," & vbCrLf & _
                                    " --SUM(CASE WHEN I.FLG_MOVIMENTACAO NOT IN ('R','V') AND FLG_OPERACAO = 'S' THEN QTD_PEDIDO ELSE 0 END) AS QTD_OUTRAS_SAIDAS," & vbCrLf & _
                                    " --0 AS QTD_PERDA, " & vbCrLf & _
                                    " ISNULL(SUM(CASE WHEN I.FLG_MOVIMENTACAO = 'M' AND I.FLG_OPERACAO = 'S' THEN QTD_PEDIDO ELSE 0 END),0) AS QTD_PERDA, " & vbCrLf & _
                                    " ISNULL(IC.DSC_OBSERVACAO,'') AS DSC_OBSERVACAO, " & vbCrLf & _
                                    " ISNULL((SELECT TOP 1 QTD_ESTOQUE_ANTERIOR FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & _
                                    " WHERE " & _
                                    " COD_LOJA = I.COD_LOJA AND " & _
                                    " COD_PRODUTO = I.COD_PRODUTO AND " & _
                                    " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) " & _
                                    " ORDER BY DTA_MOVIMENTACAO),0) AS QTD_ESTOQUE, " & vbCrLf & _
                                    " ISNULL(C.DSC_LISTA,'') AS DSC_LISTA " & vbCrLf & _
                                    " FROM TB_CONTROLADO C (NOLOCK)" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON" & vbCrLf & _
                                    " I.COD_PRODUTO = C.COD_PRODUTO And" & vbCrLf & _
                                    " I.COD_LOJA = C.COD_LOJA" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_LOTE L (NOLOCK) ON" & vbCrLf & _
                                    " L.NRO_MOVIMENTACAO = I.NRO_MOVIMENTACAO And" & vbCrLf & _
                                    " L.COD_PRODUTO = I.COD_PRODUTO And" & vbCrLf & _
                                    " L.DTA_MOVIMENTACAO = I.DTA_MOVIMENTACAO" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_NOTA N (NOLOCK) ON" & vbCrLf & _
                                    " N.DTA_HRA_NOTA = I.DTA_MOVIMENTACAO And" & vbCrLf & _
                                    " N.NRO_NOTA = I.NRO_MOVIMENTACAO And" & vbCrLf & _
                                    " N.COD_LOJA = I.COD_LOJA" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_ITENS_CONTROLADO IC (NOLOCK) ON" & vbCrLf & _
                                    " IC.NRO_MOVIMENTACAO = I.NRO_MOVIMENTACAO And" & vbCrLf & _
                                    " IC.DTA_MOVIMENTACAO = I.DTA_MOVIMENTACAO And" & vbCrLf & _
                                    " IC.FLG_MOVIMENTACAO = I.FLG_MOVIMENTACAO And" & vbCrLf & _
                                    " IC.COD_LOJA = I.COD_LOJA And" & vbCrLf & _
                                    " IC.COD_PRODUTO = I.COD_PRODUTO And" & vbCrLf & _
                                    " IC.IDE_SEQFIS = I.IDE_SEQFIS" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON" & vbCrLf & _
                                    " F.COD_FABRICANTE = N.COD_RELACIONA" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_DADOS_VENDAS DV (NOLOCK) ON" & vbCrLf & _
                                    " DV.NRO_VENDA = I.NRO_MOVIMENTACAO And" & vbCrLf & _
                                    " DV.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO And" & vbCrLf & _
                                    " DV.COD_LOJA = I.COD_LOJA And" & vbCrLf & _
                                    " DV.FLG_DADOS_VENDAS = 'I'" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_CLIENTE CLI (NOLOCK) ON" & vbCrLf & _
                                    " CLI.COD_CLIENTE = DV.COD_CLIENTE" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON  " & vbCrLf & _
                                    " E.COD_LOJA = I.COD_LOJA " & vbCrLf & _
                                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbCrLf & _
                                    " PE.COD_PRODUTO = I.COD_PRODUTO AND " & vbCrLf & _
                                    " PE.COD_LOJA = I.COD_LOJA " & vbCrLf & _
                                    " WHERE" & vbCrLf & _
                                    " I.COD_LOJA = '" & sLoja & "' AND" & vbCrLf & _
                                    " I.DTA_MOVIMENTACAO >= '" & sDataInicio & "' AND" & vbCrLf & _
                                    " I.DTA_MOVIMENTACAO <= '" & sDataFim & "' AND " & vbCrLf & _
                                    " I.IDE_SEQFIS > 0 AND " & vbCrLf & _
                                    " ISNULL(I.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') AND " & vbCrLf & _
                                    " ISNULL(I.QTD_PEDIDO,0) > 0 AND " & vbCrLf & _
                                    " ISNULL(I.FLG_CONTROLE,'N') = 'S' AND " & vbCrLf & _
                                    " (I.FLG_MOVIMENTACAO IN ('R','V') OR (I.FLG_MOVIMENTACAO = 'M' AND I.FLG_OPERACAO = 'S') OR (I.FLG_MOVIMENTACAO = 'T' AND I.FLG_OPERACAO = 'S') ) " & vbCrLf


        ' Filters on the product's book type in TB_CONTROLADO; text that is empty or only spaces
        ' adds no filter because of Trim.
        If sLivro.ToString().Trim() <> String.Empty Then
            sComando &= " AND C.COD_TIPO_LIVRO = '" & sLivro & "' " & vbCrLf
        End If

        ' List filter on DSC_LISTA, skipped for blank text in the same way as the book filter.
        If sLista.ToString().Trim() <> String.Empty Then
            sComando &= " AND C.DSC_LISTA = '" & sLista & "' " & vbCrLf
        End If

        ' Every non-aggregated SELECT expression must be grouped or built on a grouped expression,
        ' which is why the CASE and ISNULL forms are repeated here; changing one in the SELECT
        ' without matching it here makes SQL Server reject the query. Grouping on the full date
        ' and movement number keeps each movement on its own row.
        sComando &= " GROUP BY I.COD_LOJA," & vbCrLf & _
                    "          E.DSC_LOJA, " & vbCrLf & _
                    " 	  	    CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112)," & vbCrLf & _
                    " 		    I.COD_PRODUTO," & vbCrLf & _
                    "		    I.DSC_PRODUTO," & vbCrLf & _
                    "		    ISNULL(I.NRO_LOTE,IC.NRO_LOTE)," & vbCrLf & _
                    "		    CASE WHEN I.FLG_MOVIMENTACAO = 'R' THEN F.DSC_FANTASIA ELSE ISNULL(IC.DSC_PACIENTE,CLI.NOME_FANTASIA) END, " & vbCrLf & _
                    "          ISNULL(C.DSC_LISTA,''), " & vbCrLf & _
                    "          ISNULL(IC.DSC_OBSERVACAO,''), " & vbCrLf & _
                    "          I.NRO_MOVIMENTACAO, " & vbCrLf & _
                    "          I.DTA_MOVIMENTACAO, " & vbCrLf & _
                    "          I.FLG_MOVIMENTACAO, " & vbCrLf & _
                    "          ISNULL(CASE WHEN I.FLG_MOVIMENTACAO = 'V' THEN ISNULL(IC.NRO_DOCUMENTO,CLI.CNPJ_CPF) ELSE '' END,''), " & vbCrLf & _
                    "          ISNULL(CASE WHEN I.FLG_MOVIMENTACAO = 'V' THEN ISNULL(IC.NOME_LOGRADOURO,CLI.NOME_LOGRADOURO) ELSE '' END,'') " & vbCrLf & _
                    " ORDER BY I.COD_LOJA," & vbCrLf & _
                    "          I.DSC_PRODUTO, " & vbCrLf & _
                    "          I.DTA_MOVIMENTACAO, " & vbCrLf & _
                    "          CONVERT(DATETIME,CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112)), " & vbCrLf & _
                    "		    CASE WHEN I.FLG_MOVIMENTACAO = 'R' THEN F.DSC_FANTASIA ELSE ISNULL(IC.DSC_PACIENTE,CLI.NOME_FANTASIA) END " & vbCrLf

        Return sComando
    End Function

#End Region

#Region " - PESQUISA DE NOTIFICAÇÃO RECEITAS - "

    'Pesquisa de nitificação de receitas
    Public Shared Function RelatNotificacao(ByRef sLoja As String, Optional ByRef mes As String = "", Optional ByRef ano As String = "", Optional ByRef sLivro As String = "", Optional ByRef sLista As String = "") As String
        ' Builds the notification report: controlled sales ('V') of the store with positive
        ' quantity, with notification number, prescription date and quantity, prescriber and
        ' product list data. mes and ano filter on MONTH and YEAR of the movement date, sLivro and
        ' sLista on TB_CONTROLADO; each is skipped when Nothing or empty. All parameters are ByRef
        ' but only read.
        Dim sComando As String
        Try

            ' DSC_NOTIFICACAO shows 'N/D' when absent, and DTA_RECEITA is formatted dd/mm/yyyy
            ' with an absent date replaced by 19000101, so such a sale shows 01/01/1900 while
            ' DTA_RECIETA1 keeps the raw NULL. The prescriber join picks one TB_FABRICANTE row
            ' through TOP 1, so several prescribers sharing a register number do not multiply the
            ' sale rows.
            sComando = "	SELECT 						 " & vbCrLf & _
                       " IM.DTA_MOVIMENTACAO,    " & vbCrLf & _
                       " CO.COD_DCB,             " & vbCrLf & _
                       " CO.DSC_SUBSTANCIA,      " & vbCrLf & _
                       " IM.COD_PRODUTO,         " & vbCrLf & _
                       " IM.DSC_PRODUTO,         " & vbCrLf & _
                       " CO.DSC_APRESENTACAO,  	 " & vbCrLf & _
                       " CO.DSC_LISTA,           " & vbCrLf & _
                       "	CO.COD_RECEITUARIO,     " & vbCrLf & _
                       "	CO.COD_TIPO_LIVRO,      " & vbCrLf & _
                       "	ISNULL(IC.DSC_NOTIFICACAO,'N/D') AS DSC_NOTIFICACAO,	 " & vbCrLf & _
                       "	IC.DTA_RECEITA AS DTA_RECIETA1,         " & vbCrLf & _
                       " CONVERT(VARCHAR,ISNULL(IC.DTA_RECEITA,'19000101'),103) AS DTA_RECEITA, " & vbCrLf & _
                       "	IM.NRO_CRM,        	    " & vbCrLf & _
                       "	FA.DSC_FANTASIA,        " & vbCrLf & _
                       "	ISNULL(IC.QTD_RECEITA,0) AS QTD_RECEITA,  " & vbCrLf & _
                       "	ISNULL(IM.QTD_PEDIDO,0) AS QTD_PEDIDO     " & vbCrLf & _
                       "	FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON " & vbCrLf & _
                       "	PE.COD_LOJA = IM.COD_LOJA And   			    " & vbCrLf & _
                       "	PE.COD_PRODUTO = IM.COD_PRODUTO            " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                       "	CO.COD_LOJA = PE.COD_LOJA And              " & vbCrLf & _
                       "	CO.COD_PRODUTO = PE.COD_PRODUTO            " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) IC ON " & vbCrLf & _
                       "	IC.COD_PRODUTO = IM.COD_PRODUTO And    	 " & vbCrLf & _
                       "	IC.COD_LOJA = IM.COD_LOJA And    			 " & vbCrLf & _
                       "	IC.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And  	 " & vbCrLf & _
                       "	IC.NRO_MOVIMENTACAO = IM.NRO_MOVIMENTACAO And  	 " & vbCrLf & _
                       "	IC.FLG_MOVIMENTACAO = IM.FLG_MOVIMENTACAO  AND " & vbCrLf & _
                       " IC.IDE_SEQFIS = IM.IDE_SEQFIS " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON " & vbCrLf & _
                       "	FA.COD_INTERNO  = IM.NRO_CRM AND    	 " & vbCrLf & _
                       " FA.COD_FABRICANTE = (SELECT TOP 1 COD_FABRICANTE FROM TB_FABRICANTE (NOLOCK) WHERE COD_INTERNO = IM.NRO_CRM AND COD_TIPO_FABRICANTE = 'O') AND " & vbCrLf & _
                       "	FA.COD_TIPO_FABRICANTE ='O'   " & vbCrLf & _
                       " WHERE                                         " & vbCrLf & _
                       " IM.COD_LOJA ='" & sLoja & "' AND            " & vbCrLf & _
                       " ISNULL(IM.FLG_CONTROLE,'') ='S' AND                   " & vbCrLf & _
                       " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') AND " & vbCrLf & _
                       " IM.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf & _
                       " ISNULL(IM.QTD_PEDIDO,0) > 0 " & vbCrLf

            ' Book and list filters compare TB_CONTROLADO columns, so sales of products without a
            ' TB_CONTROLADO row drop out whenever either filter is set.
            If Not String.IsNullOrEmpty(sLivro) Then
                sComando &= " AND CO.COD_TIPO_LIVRO ='" & sLivro & "'" & vbCrLf
            End If

            If Not String.IsNullOrEmpty(sLista) Then
                sComando &= " AND CO.DSC_LISTA ='" & sLista & "'" & vbCrLf
            End If

            ' MONTH returns an integer, so SQL Server converts the quoted mes; '3' and '03' both
            ' select March. The year filter below works the same way.
            If Not String.IsNullOrEmpty(mes) Then
                sComando &= " AND MONTH(IM.DTA_MOVIMENTACAO) = '" & mes & "'" & vbCrLf
            End If

            If Not String.IsNullOrEmpty(ano) Then
                sComando &= " AND YEAR(IM.DTA_MOVIMENTACAO) = '" & ano & "'" & vbCrLf
            End If

            sComando &= " ORDER BY IM.DSC_PRODUTO " & vbCrLf

        Catch exc As Exception
            Throw New Exception("RelatNotificacao -" & vbCrLf & exc.Message)
        End Try

        Return sComando

    End Function

#End Region

#Region "- RELATÓRIO DE MOVIMENTAÇÃO -"

    ''' <summary>
    ''' Builds the movement report for a store and period: items with FLG_CONTROLE 'S', excluding
    ''' status 'C' or 'D', returned sales (V.STS_DEVOLUCAO 'D'), zero quantities and flag 'N'.
    ''' bTodos True keeps every other flag; bTodos False also drops purchases and sales and fills
    ''' quantity, lot, expiry and manufacturing date from TB_LOTE. sDtInicio and sDtFinal are used
    ''' as given, with no time appended.
    ''' </summary>
    Public Shared Function RelatMovimentacao(sCodLoja As String, sDtInicio As String, sDtFinal As String, bTodos As Boolean) As String
        Dim sComando As String

        ' Each branch is a complete statement, so a change to the shared filters has to be made in
        ' both.
        If bTodos Then
            ' Expiry: when the controlled record's lot equals the movement's, both blanks counting
            ' as equal, the movement's DTA_VENCIMENTO is used; otherwise the earliest expiry of
            ' that lot in TB_LOTE for the store and product. DTA_VENCIMENTO2 always holds the
            ' movement's own date, so with movement lot A and controlled lot B the first column
            ' shows B's earliest expiry and the second shows the movement's date.
            sComando = " SELECT" & vbCrLf & _
                        " I.COD_LOJA," & vbCrLf & _
                        " E.DSC_LOJA," & vbCrLf & _
                        " ISNULL(V.NRO_VENDA, I.NRO_MOVIMENTACAO) AS NRO_VENDA," & vbCrLf & _
                        " ISNULL(V.DTA_HRA_VENDA,I.DTA_MOVIMENTACAO) AS DTA_HRA_VENDA," & vbCrLf & _
                        " CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,103) AS DTA_MOVIMENTACAO," & vbCrLf & _
                        " I.FLG_MOVIMENTACAO," & vbCrLf & _
                        " I.COD_PRODUTO," & vbCrLf & _
                        " I.DSC_PRODUTO," & vbCrLf & _
                        " I.QTD_PEDIDO," & vbCrLf & _
                        " ISNULL(I.NRO_LOTE,'') AS NRO_LOTE, " & vbCrLf & _
                        " (CASE WHEN ISNULL(IC.NRO_LOTE,'') = ISNULL(I.NRO_LOTE,'') THEN I.DTA_VENCIMENTO ELSE (SELECT TOP 1 DTA_VENCIMENTO FROM TB_LOTE WHERE COD_LOJA = ISNULL(IC.COD_LOJA,I.COD_LOJA) AND COD_PRODUTO = ISNULL(IC.COD_PRODUTO,I.COD_PRODUTO) AND NRO_LOTE = ISNULL(IC.NRO_LOTE,I.NRO_LOTE) ORDER BY DTA_VENCIMENTO) END) AS DTA_VENCIMENTO, " & vbCrLf & _
                        " I.DTA_VENCIMENTO AS DTA_VENCIMENTO2, " & vbCrLf & _
                        " I.DTA_FABRICACAO " & vbCrLf & _
                        " FROM TB_ITENS_MOVIMENTACAO I" & vbCrLf & _
                        " LEFT OUTER JOIN TB_ITENS_CONTROLADO IC ON " & vbCrLf & _
                        " IC.NRO_MOVIMENTACAO = I.NRO_MOVIMENTACAO And " & vbCrLf & _
                        " IC.DTA_MOVIMENTACAO = I.DTA_MOVIMENTACAO AND" & vbCrLf & _
                        " IC.COD_PRODUTO = I.COD_PRODUTO And " & vbCrLf & _
                        " IC.IDE_SEQFIS = I.IDE_SEQFIS AND" & vbCrLf & _
                        " IC.FLG_MOVIMENTACAO = I.FLG_MOVIMENTACAO And " & vbCrLf & _
                        " IC.COD_LOJA = I.COD_LOJA " & vbCrLf & _
                        " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbCrLf & _
                        " E.COD_LOJA = I.COD_LOJA " & vbCrLf & _
                        " LEFT OUTER JOIN TB_VENDAS V ON" & vbCrLf & _
                        " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND" & vbCrLf & _
                        " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO AND" & vbCrLf & _
                        " V.COD_LOJA = I.COD_LOJA" & vbCrLf & _
                        " WHERE" & vbCrLf & _
                        " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND" & vbCrLf & _
                        " I.DTA_MOVIMENTACAO <= '" & sDtFinal & "' AND" & vbCrLf & _
                        " I.COD_LOJA = '" & sCodLoja & "' AND" & vbCrLf & _
                        " FLG_CONTROLE = 'S' AND" & vbCrLf & _
                        " ISNULL(I.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') AND" & vbCrLf & _
                        " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' AND " & vbCrLf & _
                        " ISNULL(I.QTD_PEDIDO,0) <> 0 AND " & vbCrLf & _
                        " ISNULL(I.FLG_MOVIMENTACAO,'') NOT IN ('N') " & vbCrLf & _
                        " ORDER BY I.DSC_PRODUTO" & vbCrLf
        Else
            ' Lot data comes from L, the TB_LOTE row of this movement and lot, falling back to L1,
            ' the lot's row chosen by lowest STATUS_LOTE then earliest movement date; values
            ' already on the movement take precedence over both. For 'I' items the quantity is L's
            ' QTA_ENTRADA when L exists, else QTD_PEDIDO.
            sComando = " SELECT" & vbCrLf & _
                        " I.COD_LOJA," & vbCrLf & _
                        " E.DSC_LOJA," & vbCrLf & _
                        " ISNULL(V.NRO_VENDA, I.NRO_MOVIMENTACAO) AS NRO_VENDA," & vbCrLf & _
                        " ISNULL(V.DTA_HRA_VENDA,I.DTA_MOVIMENTACAO) AS DTA_HRA_VENDA," & vbCrLf & _
                        " CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,103) AS DTA_MOVIMENTACAO," & vbCrLf & _
                        " I.FLG_MOVIMENTACAO," & vbCrLf & _
                        " I.COD_PRODUTO," & vbCrLf & _
                        " I.DSC_PRODUTO," & vbCrLf & _
                        " CASE WHEN I.FLG_MOVIMENTACAO IN ('R','I') THEN ISNULL(L.QTA_ENTRADA,I.QTD_PEDIDO) ELSE I.QTD_PEDIDO END AS QTD_PEDIDO," & vbCrLf & _
                        " ISNULL(ISNULL(I.NRO_LOTE,L.NRO_LOTE),'') AS NRO_LOTE, " & vbCrLf & _
                        " ISNULL(ISNULL(I.DTA_VENCIMENTO,L.DTA_VENCIMENTO),L1.DTA_VENCIMENTO) AS DTA_VENCIMENTO,  " & vbCrLf & _
                        " ISNULL(ISNULL(I.DTA_FABRICACAO, L.DTA_FABRICACAO),L1.DTA_FABRICACAO) AS DTA_FABRICACAO " & vbCrLf & _
                        " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) I" & vbCrLf & _
                        " LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) E ON " & vbCrLf & _
                        " E.COD_LOJA = I.COD_LOJA " & vbCrLf & _
                        " LEFT OUTER JOIN TB_VENDAS (NOLOCK) V ON " & vbCrLf & _
                        " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND" & vbCrLf & _
                        " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO AND" & vbCrLf & _
                        " V.COD_LOJA = I.COD_LOJA" & vbCrLf & _
                        " LEFT OUTER JOIN TB_LOTE (NOLOCK) L ON " & vbCrLf & _
                        " L.NRO_MOVIMENTACAO = I.NRO_MOVIMENTACAO AND " & vbCrLf & _
                        " L.DTA_MOVIMENTACAO = I.DTA_MOVIMENTACAO AND " & vbCrLf & _
                        " L.COD_LOJA = I.COD_LOJA AND " & vbCrLf & _
                        " L.NRO_LOTE = I.NRO_LOTE " & vbCrLf & _
                        " LEFT OUTER JOIN TB_LOTE (NOLOCK) L1 ON " & vbCrLf & _
                        " L1.NRO_LOTE = I.NRO_LOTE AND " & vbCrLf & _
                        " L1.COD_LOJA = I.COD_LOJA AND " & vbCrLf & _
                        " L1.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_LOTE (NOLOCK) WHERE NRO_LOTE = I.NRO_LOTE ORDER BY STATUS_LOTE,DTA_MOVIMENTACAO) AND " & vbCrLf & _
                        " L1.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE (NOLOCK) WHERE NRO_LOTE = I.NRO_LOTE ORDER BY STATUS_LOTE,DTA_MOVIMENTACAO) " & vbCrLf & _
                        " WHERE" & vbCrLf & _
                        " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND" & vbCrLf & _
                        " I.DTA_MOVIMENTACAO <= '" & sDtFinal & "' AND" & vbCrLf & _
                        " I.COD_LOJA = '" & sCodLoja & "' AND" & vbCrLf & _
                        " FLG_CONTROLE = 'S' AND" & vbCrLf & _
                        " ISNULL(I.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') AND" & vbCrLf & _
                        " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' AND " & vbCrLf & _
                        " ISNULL(I.QTD_PEDIDO,0) <> 0 AND " & vbCrLf & _
                        " ISNULL(I.FLG_MOVIMENTACAO,'') NOT IN ('N','R','V') " & vbCrLf & _
                        " ORDER BY I.DSC_PRODUTO" & vbCrLf
        End If

        Return sComando
    End Function

#End Region

#Region "- MENSAGEM QUANDO NÃO HÁ Dados a Serem Alterados sem o Prazo -"

    ''' <summary>
    ''' Builds two count queries returned as two result sets, both grouped by flag over sales,
    ''' purchases and occurrences ('V','R','M') of the store and period that have no
    ''' TB_ITENS_CONTROLADO record. The first counts items already marked FLG_CONTROLE 'S'; the
    ''' second counts unmarked items, NULL counting as 'N', whose product has stock FLAG_CONTROLE
    ''' 'S'. Example: three unregistered sales and one purchase in the first case give rows V 3 and
    ''' R 1. Dates must be given without time.
    ''' </summary>
    Public Shared Function SemDados(sCodloja As String, sDtInicial As String, sDtFinal As String) As String
        'Retorna um comando sql onde contem todos os registros sem o prazo de validade
        'por tipo de operação de movimentação.
        'Parametros Código da Loja, Data's
        'Data   : 10/03/2014
        Dim sComando As String = String.Empty

        Try

            ' A flag with no matching items produces no row rather than a row with 0, so callers
            ' must treat an absent flag as zero.
            sComando = " SELECT " & vbCrLf & _
                        " I.FLG_MOVIMENTACAO, " & vbCrLf & _
                        " COUNT(*) AS QTD_ITEM " & vbCrLf & _
                        " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) I " & vbCrLf & _
                        " LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) IC ON " & vbCrLf & _
                        " IC.COD_LOJA = I.COD_LOJA AND " & vbCrLf & _
                        " IC.FLG_MOVIMENTACAO = I.FLG_MOVIMENTACAO AND " & vbCrLf & _
                        " IC.NRO_MOVIMENTACAO = I.NRO_MOVIMENTACAO AND " & vbCrLf & _
                        " IC.DTA_MOVIMENTACAO = I.DTA_MOVIMENTACAO AND " & vbCrLf & _
                        " IC.IDE_SEQFIS = I.IDE_SEQFIS AND " & vbCrLf & _
                        " IC.COD_PRODUTO = I.COD_PRODUTO " & vbCrLf & _
                        " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON " & vbCrLf & _
                        " PE.COD_PRODUTO = I.COD_PRODUTO AND " & vbCrLf & _
                        " PE.COD_LOJA = I.COD_LOJA " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " ISNULL(I.FLG_CONTROLE,'N') = 'S' AND  " & vbCrLf & _
                        " IC.NRO_MOVIMENTACAO IS NULL AND " & vbCrLf & _
                        " I.DTA_MOVIMENTACAO >= '" & sDtInicial & " 00:00:00' AND " & vbCrLf & _
                        " I.DTA_MOVIMENTACAO <= '" & sDtFinal & " 23:59:59' AND " & vbCrLf & _
                        " I.COD_LOJA = '" & sCodloja & "' AND " & vbCrLf & _
                        " I.FLG_MOVIMENTACAO IN ('V','R','M') " & vbCrLf & _
                        " GROUP BY I.FLG_MOVIMENTACAO " & vbCrLf
            ' Second set: items not yet marked controlled although the product's stock record is;
            ' the table hint after the alias, PE (NOLOCK), is accepted by T-SQL as well as before
            ' it.
            sComando &= " SELECT " & vbCrLf & _
                        " I.FLG_MOVIMENTACAO, " & vbCrLf & _
                        " COUNT(*) AS QTD_ITEM " & vbCrLf & _
                        " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) I " & vbCrLf & _
                        " LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) IC ON " & vbCrLf & _
                        " IC.COD_LOJA = I.COD_LOJA AND " & vbCrLf & _
                        " IC.FLG_MOVIMENTACAO = I.FLG_MOVIMENTACAO AND " & vbCrLf & _
                        " IC.NRO_MOVIMENTACAO = I.NRO_MOVIMENTACAO AND " & vbCrLf & _
                        " IC.DTA_MOVIMENTACAO = I.DTA_MOVIMENTACAO AND " & vbCrLf & _
                        " IC.IDE_SEQFIS = I.IDE_SEQFIS AND " & vbCrLf & _
                        " IC.COD_PRODUTO = I.COD_PRODUTO " & vbCrLf & _
                        " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbCrLf & _
                        " PE.COD_PRODUTO = I.COD_PRODUTO AND " & vbCrLf & _
                        " PE.COD_LOJA = I.COD_LOJA " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " ISNULL(I.FLG_CONTROLE,'N') = 'N' AND  " & vbCrLf & _
                        " ISNULL(PE.FLAG_CONTROLE,'')  = 'S' AND  " & vbCrLf & _
                        " IC.NRO_MOVIMENTACAO IS NULL AND " & vbCrLf & _
                        " I.DTA_MOVIMENTACAO >= '" & sDtInicial & " 00:00:00' AND " & vbCrLf & _
                        " I.DTA_MOVIMENTACAO <= '" & sDtFinal & " 23:59:59' AND " & vbCrLf & _
                        " I.COD_LOJA = '" & sCodloja & "' AND " & vbCrLf & _
                        " I.FLG_MOVIMENTACAO IN ('V','R','M') " & vbCrLf & _
                        " GROUP BY I.FLG_MOVIMENTACAO " & vbCrLf


        Catch exc As Exception
            sComando = String.Empty
        End Try

        Return sComando
    End Function

#End Region

#Region "SNGPC"

#Region "Entrada"

    ''' <summary>
    ''' Builds the SNGPC entry query for the store in ProPublicas.sCodLoja and the given period,
    ''' filtered to one flag and one operation, controlled items of SNGPC products with a COD_MS and
    ''' a status other than 'C' or 'D'. Dates are used as given, the ByRef parameters are only read,
    ''' and rows are ordered by invoice number.
    ''' </summary>
    Public Shared Function SNGPC_Entrada(ByRef sDtaInicial As String, ByRef sDtaFinal As String, sOperacao As String, sFlgMov As String) As String
        'Objetivo Gerar comando SQL para alimentar uma table com as entradas da loja por
        'Data's e Loja em variavel publica.
        'Parametros Date Inicial, Date Final, tipo Operação
        Dim sComando As String
        Try

            ' CLASSE_TEP maps COD_RECEITUARIO 05 to 1 and anything else to 2; UNIDADE_MEDIDA maps
            ' unit 'LT' to 2 and anything else to 1. For purchases QTA_ENTRADA multiplies
            ' QTD_PEDIDO by QTD_EMBALAGEM, NULL counting as 1, so 3 packs of 12 give 36; other
            ' flags use QTD_PEDIDO. Dates use style 120 cut to ten characters, yyyy-mm-dd. Invoice
            ' number and date are NULL when TB_NOTA has no match.
            sComando = "	SELECT	                                    " & vbCrLf & _
                        "	 IM.COD_LOJA,                                " & vbCrLf & _
                        "	 N.NRO_NOTA,                                 " & vbCrLf & _
                        "	 IM.COD_PRODUTO, 	                           " & vbCrLf & _
                        "  IM.IDE_SEQFIS,                              " & vbCrLf & _
                        "	 '1' AS TIPO_OPERACAO,                       " & vbCrLf & _
                        "	 CONVERT(VARCHAR(10),N.DTA_HRA_NOTA,120) AS DTA_NOTA_FISCAL, 	" & vbCrLf & _
                        "	 F.DSC_FANTASIA,                             " & vbCrLf & _
                        "	 F.CNPJCPF AS CNPJ_ORI,                      " & vbCrLf & _
                        "	 E.NRO_CNPJ AS CNPJ_DST,                     " & vbCrLf & _
                        "	  CASE CO.COD_RECEITUARIO                    " & vbCrLf & _
                        "	  WHEN 05 THEN 1                             " & vbCrLf & _
                        "	  ELSE 2 END AS CLASSE_TEP,                  " & vbCrLf & _
                        "	 CO.COD_MS,	                                 " & vbCrLf & _
                        "	 ISNULL(ICO.NRO_LOTE,IM.NRO_LOTE) AS NRO_LOTE, " & vbCrLf & _
                        "	 CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN IM.QTD_PEDIDO * ISNULL(IM.QTD_EMBALAGEM,1) ELSE IM.QTD_PEDIDO END AS QTA_ENTRADA,	            " & vbCrLf & _
                        "	 IM.FLG_OPERACAO,                            " & vbCrLf & _
                        "	  CASE PB.COD_UNIDADE                        " & vbCrLf & _
                        "	  WHEN 'LT' THEN 2                           " & vbCrLf & _
                        "	  ELSE 1                                     " & vbCrLf & _
                        "	 END AS UNIDADE_MEDIDA,                      " & vbCrLf & _
                        "	 CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,120) AS DTA_RECEBIMENTO  " & vbCrLf & _
                        "	FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM 	   " & vbCrLf & _
                        " LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) ICO ON         " & vbCrLf & _
                        "	 ICO.COD_LOJA = IM.COD_LOJA And                           " & vbCrLf & _
                        "	 ICO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And           " & vbCrLf & _
                        "	 ICO.COD_PRODUTO = IM.COD_PRODUTO And                     " & vbCrLf & _
                        "	 ICO.IDE_SEQFIS = IM.IDE_SEQFIS                        	" & vbCrLf & _
                        "	LEFT OUTER JOIN TB_NOTA (NOLOCK)  N ON    	" & vbCrLf & _
                        "	 N.NRO_NOTA = IM.NRO_MOVIMENTACAO And     	" & vbCrLf & _
                        "	 N.COD_LOJA = IM.COD_LOJA AND             	" & vbCrLf & _
                        "	 N.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO  	   " & vbCrLf & _
                        "	LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON   	" & vbCrLf & _
                        "	 PE.COD_LOJA = IM.COD_LOJA And           	   " & vbCrLf & _
                        "	 PE.COD_PRODUTO = IM.COD_PRODUTO     	      " & vbCrLf & _
                        "	LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                        "	 CO.COD_LOJA = PE.COD_LOJA And           	   " & vbCrLf & _
                        "	 CO.COD_PRODUTO = PE.COD_PRODUTO          	" & vbCrLf & _
                        "	LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                        "	 PB.COD_PRODUTO = CO.COD_PRODUTO 	         " & vbCrLf & _
                        "	LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) F ON  " & vbCrLf & _
                        "	 F.COD_FABRICANTE = N.COD_RELACIONA  	      " & vbCrLf & _
                        "	LEFT OUTER JOIN TB_RECEITUARIO (NOLOCK) RE ON " & vbCrLf & _
                        "	 RE.COD_RECEITUARIO = CO.COD_RECEITUARIO  	" & vbCrLf & _
                        "	LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) E ON    " & vbCrLf & _
                        "	 E.COD_LOJA = IM.COD_LOJA   	               " & vbCrLf & _
                        " WHERE                                        " & vbCrLf & _
                        " IM.COD_LOJA = '" & Almevik.ProPublicas.sCodLoja & "' AND " & vbCrLf & _
                        " IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & "' AND " & vbCrLf & _
                        " IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & "'   AND  " & vbCrLf & _
                        " IM.FLG_MOVIMENTACAO = '" & sFlgMov & "' AND               " & vbCrLf & _
                        " ISNULL(IM.FLG_CONTROLE,'') = 'S' AND " & vbCrLf & _
                        " CO.FLG_SNGPC ='S' AND " & vbCrLf & _
                        " (ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND " & vbCrLf & _
                        "  ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D') AND " & vbCrLf & _
                        " IM.FLG_OPERACAO = '" & sOperacao & "' AND " & vbCrLf & _
                        " CO.COD_MS IS NOT NULL                        " & vbCrLf & _
                        " ORDER BY N.NRO_NOTA ASC                       " & vbCrLf
        Catch exc As Exception
            ' As in the other SNGPC builders, any exception yields String.Empty, so an empty
            ' command means the build failed.
            sComando = String.Empty
        End Try

        Return sComando
    End Function

#End Region

#Region "Inventario"

    ''' <summary>
    ''' Builds the SNGPC inventory query: active, controlled, SNGPC products of the shared store
    ''' with positive stock, one row per product and active lot. Without an active lot in TB_LOTE
    ''' the lot is NULL and the quantity is the product's stock; with lots each row carries its own
    ''' QTA_LOTE. Example: stock 10 with active lots A of 6 and B of 4 gives rows A 6 and B 4; with
    ''' no lots, one row of 10.
    ''' </summary>
    Public Shared Function SNGPC_Inventario() As String
        'Objetivo montar um comando para registro dos itens para inventario 
        'Parametros null
        'Data   : 19/02/2013
        Dim sComando As String
        ' CONVERT to INT truncates each lot quantity before summing, so 2.5 and 1.5 give 3, not 4.
        ' COD_RECEITUARIO is reported as '1' for '05' and '2' otherwise. The lot CASE in the
        ' SELECT is repeated exactly in GROUP BY, as a grouped query requires.
        Try

            'PESQUISA PRODUTOS
            sComando = "	SELECT 						                  " & vbCrLf & _
                       "		EM.NRO_CNPJ,                           " & vbCrLf & _
                       "		CASE WHEN  CO.COD_RECEITUARIO = '05' THEN	 " & vbCrLf & _
                       "		'1' ELSE '2' END AS COD_RECEITUARIO,   " & vbCrLf & _
                       "		CO.COD_MS,  					            " & vbCrLf & _
                       "		PE.COD_PRODUTO,					         " & vbCrLf & _
                       "		PB.DSC_PRODUTO,					         	" & vbCrLf & _
                       "		CASE WHEN ISNULL(PE.QTA_ESTOQUE,0) = 0 THEN '' ELSE L.NRO_LOTE END AS NRO_LOTE, " & vbCrLf & _
                       "		SUM(CONVERT(INT,CASE WHEN ISNULL(PE.QTA_ESTOQUE,0) = 0 THEN 0 ELSE ISNULL(L.QTA_LOTE,PE.QTA_ESTOQUE) END)) AS QTA_LOTE, " & vbCrLf & _
                       "		CASE PB.COD_UNIDADE                    " & vbCrLf & _
                       "		WHEN 'LT' THEN 2                       " & vbCrLf & _
                       "		ELSE 1                                 " & vbCrLf & _
                       "		END AS UNIDADE_MEDIDA	               " & vbCrLf & _
                       "	FROM TB_PRODUTO_ESTOQUE (NOLOCK) PE       " & vbCrLf & _
                       "	LEFT OUTER JOIN  TB_CONTROLADO (NOLOCK) CO ON   " & vbCrLf & _
                       "		CO.COD_LOJA = PE.COD_LOJA And          " & vbCrLf & _
                       "		CO.COD_PRODUTO = PE.COD_PRODUTO        " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                       "	PB.COD_PRODUTO = PE.COD_PRODUTO	         " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_LOTE (NOLOCK) L ON     " & vbCrLf & _
                       "		L.COD_LOJA = PE.COD_LOJA AND           " & vbCrLf & _
                       "		L.COD_PRODUTO = PE.COD_PRODUTO AND     " & vbCrLf & _
                       "		L.STATUS_LOTE ='A'                     " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) EM ON " & vbCrLf & _
                       "		EM.COD_LOJA = PE.COD_LOJA              " & vbCrLf & _
                       "	WHERE						                     " & vbCrLf & _
                       "		PE.COD_LOJA ='" & Almevik.ProPublicas.sCodLoja & "' AND	 " & vbCrLf & _
                       "		PE.STATUS_PRODUTO ='A' AND 			   " & vbCrLf & _
                       "		PE.FLAG_CONTROLE ='S' AND					" & vbCrLf & _
                       "		CO.FLG_SNGPC='S' AND					      " & vbCrLf & _
                       "		ISNULL(PE.QTA_ESTOQUE,0) > 0           " & vbCrLf & _
                       "	GROUP BY					                 	   " & vbCrLf & _
                       "		EM.NRO_CNPJ,                           " & vbCrLf & _
                       "		CO.COD_RECEITUARIO,					      " & vbCrLf & _
                       "		CO.COD_MS,  			          		   " & vbCrLf & _
                       "		PE.COD_PRODUTO,				         	" & vbCrLf & _
                       "		PB.DSC_PRODUTO,					         " & vbCrLf & _
                       "		CASE WHEN ISNULL(PE.QTA_ESTOQUE,0) = 0 THEN '' ELSE L.NRO_LOTE END," & vbCrLf & _
                       "		PB.COD_UNIDADE                         " & vbCrLf & _
                       "	ORDER BY CO.COD_MS ASC						   " & vbCrLf
        Catch exc As Exception
            sComando = String.Empty
        End Try

        Return sComando
    End Function

#End Region

#Region "TRANSFERENCIA/DEVOLUCAO/MANIPULACAO/PERDA/INVENTARIO NEGATIVO/CONTAGEM DE QUEBRA/DEVOLUCAO DE DISPENSACAO/REGULARIZACAO/FURTO"

    ''' <summary>
    ''' Builds the SNGPC query for the flag and operation chosen by the caller, returning controlled
    ''' items of SNGPC products of the shared store in the period with lot, quantity, unit, date,
    ''' movement number and a numeric TIPO_MOVIMENTACAO. For occurrences ('M') whose operation is
    ''' not 'S', only items with a TB_ITENS_CONTROLADO record are returned.
    ''' </summary>
    Public Shared Function SNGPC_Outros(ByRef sDtaInicial As String, ByRef sDtaFinal As String, sOperacao As String, sFlgMov As String) As String
        'Objetivo Pesquisar as movimentações feita com transferencia ou devolução ou manipulacao..
        'Parametros Date Inicial, Date Final, operação
        'Data   : 19/02/2013
        Dim sComando As String
        Try

            ' TIPO_MOVIMENTACAO turns the occurrence code from TB_MOVIMENTACAO into the numbers 1
            ' to 9 listed in the CASE; a code not listed, or no occurrence at all, becomes 3
            ' through ISNULL. Purchase quantities are multiplied by QTD_EMBALAGEM as in
            ' SNGPC_Entrada. The controlled record is joined on store, product, flag, date and
            ' IDE_SEQFIS, without the movement number.
            sComando = "	SELECT  	                                                 " & vbCrLf & _
                       "	  IM.COD_LOJA , 	                                        " & vbCrLf & _
                       "	  IM.COD_PRODUTO,  	                                     " & vbCrLf & _
                       "	  CO.COD_MS,     	                                        " & vbCrLf & _
                       "	  IM.DSC_PRODUTO,  	                                     " & vbCrLf & _
                       "	  ISNULL(ICO.NRO_LOTE,IM.NRO_LOTE) AS NRO_LOTE,           " & vbCrLf & _
                       "	  CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN IM.QTD_PEDIDO * ISNULL(IM.QTD_EMBALAGEM,1) ELSE IM.QTD_PEDIDO END AS QTD_PEDIDO, " & vbCrLf & _
                       "	  IM.FLG_OPERACAO, 	                                     " & vbCrLf & _
                       "	  ISNULL(Case OCE.COD_OCORRENCIA_ESTOQUE                  " & vbCrLf & _
                       "	  WHEN 'FUR' THEN 1                                       " & vbCrLf & _
                       "	  WHEN 'AVA' THEN 2                                       " & vbCrLf & _
                       "	  WHEN 'VAL' THEN 3                                       " & vbCrLf & _
                       "	  WHEN 'APR' THEN 4                                       " & vbCrLf & _
                       "	  WHEN 'PNP' THEN 5                                       " & vbCrLf & _
                       "	  WHEN 'CCQ' THEN 6	                                     " & vbCrLf & _
                       "	  WHEN 'PEP' THEN 7	                                     " & vbCrLf & _
                       "	  WHEN 'DDQ' THEN 8	                                     " & vbCrLf & _
                       "	  WHEN 'RCF' THEN 9	                                     " & vbCrLf & _
                       "	  END,3) AS TIPO_MOVIMENTACAO,	                         " & vbCrLf & _
                       "	  CASE PB.COD_UNIDADE                                     " & vbCrLf & _
                       "	  WHEN 'LT' THEN 2 	                                     " & vbCrLf & _
                       "	  ELSE 1           	                                     " & vbCrLf & _
                       "	  END AS UNIDADE_MEDIDA, 	                               " & vbCrLf & _
                       "	  CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,120) AS DTA_MOVIMENTACAO,	" & vbCrLf & _
                       "	  IM.NRO_MOVIMENTACAO                                     " & vbCrLf & _
                       "	FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                    " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) ICO ON " & vbCrLf & _
                       "	  ICO.COD_LOJA = IM.COD_LOJA And                          " & vbCrLf & _
                       "	  ICO.COD_PRODUTO = IM.COD_PRODUTO And                    " & vbCrLf & _
                       "	  ICO.FLG_MOVIMENTACAO = IM.FLG_MOVIMENTACAO And          " & vbCrLf & _
                       "	  ICO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And          " & vbCrLf & _
                       "	  ICO.IDE_SEQFIS = IM.IDE_SEQFIS                          " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON         " & vbCrLf & _
                       "	  PE.COD_LOJA = IM.COD_LOJA And                           " & vbCrLf & _
                       "	  PE.COD_PRODUTO = IM.COD_PRODUTO                         " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON              " & vbCrLf & _
                       "	  CO.COD_PRODUTO = PE.COD_PRODUTO And                     " & vbCrLf & _
                       "    CO.COD_LOJA = PE.COD_LOJA	                            " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON  	       " & vbCrLf & _
                       "	  PB.COD_PRODUTO = CO.COD_PRODUTO                         " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_MOVIMENTACAO (NOLOCK)  M ON       	    " & vbCrLf & _
                       "	  M.COD_LOJA = IM.COD_LOJA And   	                      " & vbCrLf & _
                       "	  M.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And            " & vbCrLf & _
                       "	  M.NRO_MOVIMENTACAO = IM.NRO_MOVIMENTACAO                " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_OCORRENCIA_ESTOQUE (NOLOCK) OCE ON     " & vbCrLf & _
                       "	  OCE.COD_OCORRENCIA_ESTOQUE = M.COD_OCORRENCIA_ESTOQUE   " & vbCrLf & _
                       "	WHERE                                                     " & vbCrLf & _
                       "	IM.COD_LOJA ='" & Almevik.ProPublicas.sCodLoja & "' AND 	       " & vbCrLf & _
                       "	IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & "' AND          " & vbCrLf & _
                       "	IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & "' AND            " & vbCrLf & _
                       "	ISNULL(IM.FLG_CONTROLE,'') ='S'  AND	                               " & vbCrLf & _
                       "	CO.FLG_SNGPC ='S'    AND                                  " & vbCrLf & _
                       "	IM.FLG_MOVIMENTACAO ='" & sFlgMov & "' AND                              " & vbCrLf & _
                       "	(ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND 	       " & vbCrLf & _
                       "	ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D') AND 	       " & vbCrLf & _
                       "  IM.FLG_OPERACAO = '" & sOperacao & "'  " & vbCrLf

            ' Appended only for flag 'M' with an operation other than 'S', so those occurrence
            ' items are reported only after being registered as controlled.
            If sFlgMov = "M" AndAlso sOperacao <> "S" Then
                sComando &= "  AND ICO.NRO_MOVIMENTACAO IS NOT NULL                          " & vbCrLf
            End If
        Catch exc As Exception
            sComando = String.Empty
        End Try

        Return sComando
    End Function

#End Region

#Region "Saida"

    ''' <summary>
    ''' Builds the SNGPC sale query: one row per sold item of the shared store in the period that
    ''' has a TB_ITENS_CONTROLADO record, with prescription, prescriber, buyer, patient and lot
    ''' data. FLG_SEXO 'M' and 'F' become 1 and 2, and UNIDADE_IDADE is always '1'. Rows are ordered
    ''' by day, newest first, then product description.
    ''' </summary>
    Public Shared Function SNGPC_Saida(ByRef sDtaInicial As String, ByRef sDtaFinal As String, sOperacao As String, sFlgMov As String) As String
        'Objetivo Pesquisar as Saidas feitas em vendas no generico
        'Date Inicial, Date Final, operação
        Dim sComando As String
        Try

            ' The prescriber join matches NRO_CRM and also requires the TOP 1 type 'O' entry with
            ' that register, so each item gets at most one prescriber row even when several share
            ' the register. QTD_MEDICAMENTO converts QTD_PEDIDO to an integer, dropping any
            ' fraction. ICO.NRO_MOVIMENTACAO IS NOT NULL turns the LEFT JOIN into a requirement,
            ' so items never registered as controlled are left out.
            sComando = "	SELECT	" & vbCrLf & _
                       "	 IM.COD_LOJA,                                                	" & vbCrLf & _
                       "	 CONVERT(INTEGER,CO.COD_RECEITUARIO) AS TIPO_RECEITUARIO,    	" & vbCrLf & _
                       "	 ICO.DSC_NOTIFICACAO AS NRO_NOTIFICACAO,                     	" & vbCrLf & _
                       "	 CONVERT(VARCHAR(10),ICO.DTA_RECEITA,120) AS DTA_PRESCRICAO, 	" & vbCrLf & _
                       "	 FA.DSC_FANTASIA AS PREESCRITOR,                             	" & vbCrLf & _
                       "	 IM.NRO_CRM AS NRO_REGISTRO,                                 	" & vbCrLf & _
                       "	 FA.COD_ORGAO AS CONSELHO,                                   	" & vbCrLf & _
                       "	 FA.COD_ORGAOUF AS UF_CONSELHO,                              	" & vbCrLf & _
                       "	 ICO.DSC_COMPRADOR AS COMPRADOR,                             	" & vbCrLf & _
                       "	 ICO.COD_TIPO_DOCUMENTO AS TIPO_DOCUMENTO,                   	" & vbCrLf & _
                       "	 ICO.NRO_DOCUMENTO AS NRO_DOCUMENTO,                         	" & vbCrLf & _
                       "	 ICO.COD_ORGAO AS ORGAO,                                     	" & vbCrLf & _
                       "	 ICO.COD_UF AS UF_EMISSAO,                                   	" & vbCrLf & _
                       "	 ICO.DSC_PACIENTE,                                           	" & vbCrLf & _
                       "	 ICO.NRO_IDADE,	                                             " & vbCrLf & _
                       "  '1' AS UNIDADE_IDADE,                                          " & vbCrLf & _
                       "	 CASE ICO.FLG_SEXO                                           	" & vbCrLf & _
                       "	 WHEN 'M' THEN 1                                             	" & vbCrLf & _
                       "	 WHEN 'F' THEN 2                                             	" & vbCrLf & _
                       "	 ELSE ' '  END AS FLG_SEXO,                                  	" & vbCrLf & _
                       "	 ICO.COD_CID,                                                	" & vbCrLf & _
                       "	 ICO.FLG_PROLONGADO,                                         	" & vbCrLf & _
                       "	 CO.COD_MS AS REGISTRO_MS,                                   	" & vbCrLf & _
                       "	 ISNULL(ICO.NRO_LOTE, IM.NRO_LOTE) AS LOTE,                  	" & vbCrLf & _
                       "	 CONVERT(INTEGER,IM.QTD_PEDIDO) AS QTD_MEDICAMENTO,          	" & vbCrLf & _
                       "	 CASE PB.COD_UNIDADE                                         	" & vbCrLf & _
                       "	 WHEN 'LT' THEN 2                                            	" & vbCrLf & _
                       "	 ELSE 1                                                      	" & vbCrLf & _
                       "	 END AS UNIDADE_MEDIDA,                                      	" & vbCrLf & _
                       "	 CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,120) AS DTA_MOVIMENTACAO,		" & vbCrLf & _
                       "	 IM.DSC_PRODUTO                                              	" & vbCrLf & _
                       "	FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                       	" & vbCrLf & _
                       "	LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) ICO ON         	" & vbCrLf & _
                       "   ICO.NRO_MOVIMENTACAO = IM.NRO_MOVIMENTACAO AND " & vbCrLf & _
                       "	 ICO.COD_LOJA = IM.COD_LOJA And                                	" & vbCrLf & _
                       "	 ICO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And       	         " & vbCrLf & _
                       "	 ICO.COD_PRODUTO = IM.COD_PRODUTO And                        	" & vbCrLf & _
                       "	 ICO.IDE_SEQFIS = IM.IDE_SEQFIS AND                            " & vbCrLf & _
                       "   ICO.FLG_MOVIMENTACAO = IM.FLG_MOVIMENTACAO                    " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON     	      " & vbCrLf & _
                       "	 PE.COD_LOJA = IM.COD_LOJA And    	                           " & vbCrLf & _
                       "	 PE.COD_PRODUTO = IM.COD_PRODUTO                             	" & vbCrLf & _
                       "	LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON           	      " & vbCrLf & _
                       "	 CO.COD_LOJA = PE.COD_LOJA And                         	      " & vbCrLf & _
                       "	 CO.COD_PRODUTO = PE.COD_PRODUTO 	                           " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON              	" & vbCrLf & _
                       "	 PB.COD_PRODUTO = CO.COD_PRODUTO 	                           " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON            	      " & vbCrLf & _
                       "	 FA.COD_INTERNO = IM.NRO_CRM AND                       	      " & vbCrLf & _
                       "   FA.COD_FABRICANTE = (SELECT TOP 1 COD_FABRICANTE " & vbCrLf & _
                       " FROM TB_FABRICANTE (NOLOCK) " & vbCrLf & _
                       " WHERE " & vbCrLf & _
                       " COD_TIPO_FABRICANTE = 'O' AND " & vbCrLf & _
                       " COD_INTERNO = IM.NRO_CRM) AND   " & vbCrLf & _
                       "	 FA.COD_TIPO_FABRICANTE ='O'                           	      " & vbCrLf & _
                       "	LEFT OUTER JOIN TB_TIPO_DOCUMENTO (NOLOCK) TDO ON           	" & vbCrLf & _
                       "	 TDO.COD_TIPO_DOCUMENTO = ICO.COD_TIPO_DOCUMENTO   	         " & vbCrLf & _
                       " WHERE                                                           " & vbCrLf & _
                       "   IM.COD_LOJA ='" & Almevik.ProPublicas.sCodLoja & "' AND               " & vbCrLf & _
                       "   IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & "' AND              " & vbCrLf & _
                       "   IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & "'  AND               " & vbCrLf & _
                       "   ISNULL(IM.FLG_CONTROLE,'') ='S'  AND                                    " & vbCrLf & _
                       "   CO.FLG_SNGPC ='S'    AND                                      " & vbCrLf & _
                       "   IM.FLG_MOVIMENTACAO ='" & sFlgMov & "' AND                                  " & vbCrLf & _
                       "   (ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND               " & vbCrLf & _
                       "   ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D') AND              " & vbCrLf & _
                       "   IM.FLG_OPERACAO = '" & sOperacao & "' AND " & vbCrLf & _
                       "   ICO.NRO_MOVIMENTACAO IS NOT NULL                              " & vbCrLf & _
                       " ORDER BY                                                        " & vbCrLf & _
                       "    CONVERT(VARCHAR(20), IM.DTA_MOVIMENTACAO,112) DESC,          " & vbCrLf & _
                       "    IM.DSC_PRODUTO                                               " & vbCrLf
        Catch exc As Exception
            sComando = String.Empty
        End Try

        Return sComando
    End Function

#End Region

    ''' <summary>
    ''' Same selection and columns as SNGPC_Saida, but items with identical prescription,
    ''' prescriber, buyer, patient, lot, unit, day and product merge into one row with
    ''' QTD_MEDICAMENTO summed. Example: two sale lines of 1 and 2 units on the same prescription
    ''' and lot give one row of 3. A NULL COD_CID becomes '' so it groups with empty values.
    ''' </summary>
    Public Shared Function SNGPC_SaidaGroup(ByRef sDtaInicial As String, ByRef sDtaFinal As String, sOperacao As String, sFlgMov As String) As String
        'Objetivo Pesquisar as Saidas feitas em vendas no generico
        'Date Inicial, Date Final, operação
        Dim sComando As String = ""
        Try

            ' The GROUP BY repeats each SELECT expression, including the CONVERT and CASE forms,
            ' because a grouped query may only return grouped expressions or aggregates; a column
            ' added to the SELECT must be added there too. Each quantity is converted to INTEGER
            ' before summing.
            sComando &= " SELECT " & vbCrLf & _
                        "       IM.COD_LOJA, " & vbCrLf & _
                        "       CONVERT(INTEGER,CO.COD_RECEITUARIO) AS TIPO_RECEITUARIO, " & vbCrLf & _
                        "       ICO.DSC_NOTIFICACAO AS NRO_NOTIFICACAO, " & vbCrLf & _
                        "       CONVERT(VARCHAR(10),ICO.DTA_RECEITA,120) AS DTA_PRESCRICAO, " & vbCrLf & _
                        "       FA.DSC_FANTASIA AS PREESCRITOR, " & vbCrLf & _
                        "       IM.NRO_CRM AS NRO_REGISTRO, " & vbCrLf & _
                        "       FA.COD_ORGAO AS CONSELHO, " & vbCrLf & _
                        "       FA.COD_ORGAOUF AS UF_CONSELHO, " & vbCrLf & _
                        "       ICO.DSC_COMPRADOR AS COMPRADOR, " & vbCrLf & _
                        "       ICO.COD_TIPO_DOCUMENTO AS TIPO_DOCUMENTO, " & vbCrLf & _
                        "       ICO.NRO_DOCUMENTO AS NRO_DOCUMENTO, " & vbCrLf & _
                        "       ICO.COD_ORGAO AS ORGAO, " & vbCrLf & _
                        "       ICO.COD_UF AS UF_EMISSAO, " & vbCrLf & _
                        "       ICO.DSC_PACIENTE, " & vbCrLf & _
                        "       ICO.NRO_IDADE, " & vbCrLf & _
                        "       '1' AS UNIDADE_IDADE, " & vbCrLf & _
                        "       CASE ICO.FLG_SEXO " & vbCrLf & _
                        "       WHEN 'M' THEN 1 " & vbCrLf & _
                        "       WHEN 'F' THEN 2 " & vbCrLf & _
                        "       ELSE ' '  END AS FLG_SEXO, " & vbCrLf & _
                        "       isnull(ICO.COD_CID, '') AS COD_CID, " & vbCrLf & _
                        "       ICO.FLG_PROLONGADO, " & vbCrLf & _
                        "       CO.COD_MS AS REGISTRO_MS, " & vbCrLf & _
                        "       ISNULL(ICO.NRO_LOTE, IM.NRO_LOTE) AS LOTE, " & vbCrLf & _
                        "       SUM(CONVERT(INTEGER,IM.QTD_PEDIDO)) AS QTD_MEDICAMENTO, " & vbCrLf & _
                        "       CASE PB.COD_UNIDADE " & vbCrLf & _
                        "       WHEN 'LT' THEN 2 " & vbCrLf & _
                        "       ELSE 1 " & vbCrLf & _
                        "       END AS UNIDADE_MEDIDA, " & vbCrLf & _
                        "       CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,120) AS DTA_MOVIMENTACAO, " & vbCrLf & _
                        "       IM.DSC_PRODUTO " & vbCrLf & _
                        "    FROM " & vbCrLf & _
                        "          TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf & _
                        "    LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) ICO ON " & vbCrLf & _
                        "       ICO.NRO_MOVIMENTACAO = IM.NRO_MOVIMENTACAO AND " & vbCrLf & _
                        "       ICO.COD_LOJA = IM.COD_LOJA And " & vbCrLf & _
                        "       ICO.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO And " & vbCrLf & _
                        "       ICO.COD_PRODUTO = IM.COD_PRODUTO And " & vbCrLf & _
                        "       ICO.IDE_SEQFIS = IM.IDE_SEQFIS AND " & vbCrLf & _
                        "       ICO.FLG_MOVIMENTACAO = IM.FLG_MOVIMENTACAO " & vbCrLf & _
                        "    LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON " & vbCrLf & _
                        "       PE.COD_LOJA = IM.COD_LOJA And " & vbCrLf & _
                        "       PE.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
                        "    LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON " & vbCrLf & _
                        "       CO.COD_LOJA = PE.COD_LOJA And " & vbCrLf & _
                        "       CO.COD_PRODUTO = PE.COD_PRODUTO " & vbCrLf & _
                        "    LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf & _
                        "       PB.COD_PRODUTO = CO.COD_PRODUTO " & vbCrLf & _
                        "    LEFT OUTER JOIN TB_FABRICANTE (NOLOCK)FA ON " & vbCrLf & _
                        "       FA.COD_INTERNO = IM.NRO_CRM AND " & vbCrLf & _
                        "       FA.COD_FABRICANTE = (SELECT TOP 1 COD_FABRICANTE " & vbCrLf & _
                        " FROM TB_FABRICANTE (NOLOCK) " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " COD_TIPO_FABRICANTE = 'O' AND " & vbCrLf & _
                        " COD_INTERNO = IM.NRO_CRM) AND " & vbCrLf & _
                        "       FA.COD_TIPO_FABRICANTE = 'O' " & vbCrLf & _
                        "    LEFT OUTER JOIN TB_TIPO_DOCUMENTO (NOLOCK) TDO ON " & vbCrLf & _
                        "       TDO.COD_TIPO_DOCUMENTO = ICO.COD_TIPO_DOCUMENTO " & vbCrLf & _
                        "    WHERE " & vbCrLf & _
                        "       IM.COD_LOJA ='" & Almevik.ProPublicas.sCodLoja & "' AND " & vbCrLf & _
                        "       IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & "' AND " & vbCrLf & _
                        "       IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & "' AND " & vbCrLf & _
                        "       ISNULL(IM.FLG_CONTROLE,'') ='S' AND " & vbCrLf & _
                        "       CO.FLG_SNGPC ='S' AND " & vbCrLf & _
                        "       IM.FLG_MOVIMENTACAO ='" & sFlgMov & "' AND " & vbCrLf & _
                        "       (ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND " & vbCrLf & _
                        "       ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D') AND " & vbCrLf & _
                        "       IM.FLG_OPERACAO = '" & sOperacao & "' AND " & vbCrLf & _
                        "       ICO.NRO_MOVIMENTACAO IS NOT NULL " & vbCrLf & _
                        "    group by " & vbCrLf & _
                        "       IM.COD_LOJA, " & vbCrLf & _
                        "       CONVERT(INTEGER,CO.COD_RECEITUARIO), " & vbCrLf & _
                        "       ICO.DSC_NOTIFICACAO, " & vbCrLf & _
                        "       CONVERT(VARCHAR(10),ICO.DTA_RECEITA,120), " & vbCrLf & _
                        "       FA.DSC_FANTASIA, " & vbCrLf & _
                        "       IM.NRO_CRM, " & vbCrLf & _
                        "       FA.COD_ORGAO, " & vbCrLf & _
                        "       FA.COD_ORGAOUF, " & vbCrLf & _
                        "       ICO.DSC_COMPRADOR, " & vbCrLf & _
                        "       ICO.COD_TIPO_DOCUMENTO, " & vbCrLf & _
                        "       ICO.NRO_DOCUMENTO, " & vbCrLf & _
                        "       ICO.COD_ORGAO, " & vbCrLf & _
                        "       ICO.COD_UF, " & vbCrLf & _
                        "       ICO.DSC_PACIENTE, " & vbCrLf & _
                        "       ICO.NRO_IDADE, " & vbCrLf & _
                        "       FLG_SEXO, " & vbCrLf & _
                        "       isnull(ICO.COD_CID, ''), " & vbCrLf & _
                        "       ICO.FLG_PROLONGADO, " & vbCrLf & _
                        "       CO.COD_MS, " & vbCrLf & _
                        "       ISNULL(ICO.NRO_LOTE, IM.NRO_LOTE), " & vbCrLf & _
                        "       CASE PB.COD_UNIDADE WHEN 'LT' THEN 2 ELSE 1 END, " & vbCrLf & _
                        "       CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,120), " & vbCrLf & _
                        "       IM.DSC_PRODUTO " & vbCrLf & _
                        "    ORDER BY " & vbCrLf & _
                        "       CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,120) DESC, " & vbCrLf & _
                        "       IM.DSC_PRODUTO " & vbCrLf & _
                        " " & vbCrLf
        Catch exc As Exception
            sComando = String.Empty
        End Try

        Return sComando
    End Function

#End Region

#Region "MOVIMENTACAO NO DIA PARA ALETERAR O ESTOQUE"

    ''' <summary>
    ''' Builds the daily totals used to adjust stock: for the shared store, per day, flag and
    ''' operation, the sums of sales, purchases and occurrence or transfer quantities of SNGPC
    ''' controlled products. Rows are grouped by flag, so each row has at most one of the three sums
    ''' non-zero. Dates are used as given.
    ''' </summary>
    Public Shared Function MovimentacaoControlados(sDtaInicial As String, sDtaFinal As String) As String
        'Objetivo Pesquisar os dados de movimentação para alterar estoque
        'Parametro Data Inicial, data final
        'Data   : 10/01/2014
        Dim sComando As String
        Try

            ' COMPRA multiplies by QTD_EMBALAGEM with both NULL and 0 treated as 1, so 4 packs
            ' with packaging 0 count 4 and 4 packs of 10 count 40. The last condition yields the
            ' controlled record's number for sales and 'X' otherwise, so sales need a
            ' TB_ITENS_CONTROLADO record while other flags pass regardless. Days are style 112,
            ' yyyymmdd, which sorts correctly as text.
            sComando = "	SELECT                                                            	   " & vbCrLf & _
                        "	  IM.COD_LOJA,                                                       	" & vbCrLf & _
                        "	  E.NRO_CNPJ,                                                        	" & vbCrLf & _
                        "	  CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) AS DTA_MOVIMENTACAO,  	" & vbCrLf & _
                        "	  IM.FLG_MOVIMENTACAO,                                               	" & vbCrLf & _
                        "	  IM.FLG_OPERACAO,                                                   	" & vbCrLf & _
                        "	  SUM((CASE WHEN IM.FLG_MOVIMENTACAO ='V' THEN IM.QTD_PEDIDO ELSE 0 END)) AS VENDAS," & vbCrLf & _
                        "	  SUM((CASE WHEN IM.FLG_MOVIMENTACAO ='R' THEN IM.QTD_PEDIDO * CASE WHEN ISNULL(IM.QTD_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(IM.QTD_EMBALAGEM,1) END ELSE 0 END)) AS COMPRA," & vbCrLf & _
                        "	  SUM((CASE WHEN IM.FLG_MOVIMENTACAO IN ('M','T') THEN IM.QTD_PEDIDO ELSE 0 END)) AS MOVIMENTACAO 	" & vbCrLf & _
                        "	FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                             	" & vbCrLf & _
                        " 	LEFT OUTER JOIN TB_ITENS_CONTROLADO (NOLOCK) IC ON " & vbCrLf & _
                        " 	IC.COD_PRODUTO = IM.COD_PRODUTO AND  " & vbCrLf & _
                        " 	IC.COD_LOJA = IM.COD_LOJA AND  " & vbCrLf & _
                        "   IC.FLG_MOVIMENTACAO = IM.FLG_MOVIMENTACAO AND " & vbCrLf & _
                        " 	IC.NRO_MOVIMENTACAO = IM.NRO_MOVIMENTACAO AND  " & vbCrLf & _
                        " 	IC.DTA_MOVIMENTACAO = IM.DTA_MOVIMENTACAO AND  " & vbCrLf & _
                        " 	IC.IDE_SEQFIS = IM.IDE_SEQFIS " & vbCrLf & _
                        " 	LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON                          	" & vbCrLf & _
                        "	  PE.COD_LOJA = IM.COD_LOJA And                                     	" & vbCrLf & _
                        "	  PE.COD_PRODUTO = IM.COD_PRODUTO                                   	" & vbCrLf & _
                        "	LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) CO ON                                	" & vbCrLf & _
                        "	  CO.COD_LOJA = PE.COD_LOJA And                                     	" & vbCrLf & _
                        "	  CO.COD_PRODUTO = PE.COD_PRODUTO                                    " & vbCrLf & _
                        "	LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) E ON                                   	" & vbCrLf & _
                        "	  E.COD_LOJA = IM.COD_LOJA                                        	" & vbCrLf & _
                        "	WHERE                                                              	" & vbCrLf & _
                        "	  IM.COD_LOJA = '" & Almevik.ProPublicas.sCodLoja & "'  AND	               " & vbCrLf & _
                        "	  PE.FLAG_CONTROLE ='S' AND                                         	" & vbCrLf & _
                        "	  IM.FLG_MOVIMENTACAO IN ('V','R','M','T') AND                          	" & vbCrLf & _
                        "	  CO.FLG_SNGPC ='S' AND                                    	         " & vbCrLf & _
                        "	  (ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND                 	" & vbCrLf & _
                        "	  ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'D')   AND              	" & vbCrLf & _
                        "	  IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & "' AND  	               " & vbCrLf & _
                        "	  IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & "'  AND                    " & vbCrLf & _
                        "     (CASE WHEN IM.FLG_MOVIMENTACAO = 'V' THEN IC.NRO_MOVIMENTACAO ELSE 'X' END) IS NOT NULL " & vbCrLf & _
                        "	GROUP BY                                                          	" & vbCrLf & _
                        "	  IM.COD_LOJA,                                                     	" & vbCrLf & _
                        "     E.NRO_CNPJ,                                                      	" & vbCrLf & _
                        "	  Convert(VARCHAR(10), IM.DTA_MOVIMENTACAO, 112),                  	" & vbCrLf & _
                        "	  IM.FLG_OPERACAO,                                                 	" & vbCrLf & _
                        "	  IM.FLG_MOVIMENTACAO                                             	" & vbCrLf & _
                        "	ORDER BY                                                          	" & vbCrLf & _
                        "	  IM.FLG_MOVIMENTACAO ASC,                                         	" & vbCrLf & _
                        "	  CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) ASC    	            " & vbCrLf

        Catch exc As Exception
            sComando = String.Empty
        End Try
        Return sComando
    End Function

#End Region

End Class
