' Builds, as plain text, a T-SQL script that seeds lookup and default rows into many tables; these
' methods only produce the text and do not run it. Alimenta_Tabelas calls each generator in a
' fixed order and joins their fragments end to end, adding one more fragment when its flag is set.
' Most generators here write INSERT statements by hand and wrap them in IF guards, so the script
' can run again on a database that already holds the rows. Alimenta_Tef instead builds its rows
' from an enumeration through UpdateInsertDefault, and its SQL uses a @CODLOJA variable that the
' script never declares. An exception anywhere under Alimenta_Tabelas turns its whole result into
' an empty string.
Partial Public Class Script


  ''' <summary>
  ''' Returns the full seeding script: each generator's fragment joined in the order called, so the
  ''' statements run in that order when the text is executed. There is no separator between
  ''' fragments, so each one must end in whitespace, as the ones in this file do with vbNewLine.
  ''' Otherwise the last token of one fragment, such as END, would fuse with the first token of the
  ''' next, such as IF.
  ''' </summary>
  Public Shared Function Alimenta_Tabelas(ByVal bOperacao As Boolean) As String
    Try
      ' Starting from an empty string lets every line below use &= the same way. The function name
      ' is the result variable, so whatever it holds when the method exits is what the caller
      ' receives.
      Alimenta_Tabelas = String.Empty

      ' Position in this list is execution order. Alimenta_Tipo_Plano_Contas comes before
      ' Alimenta_Plano_Contas, and Alimenta_Etiqueta before Alimenta_Etiqueta_Campos. When
      ' reordering, keep any generator whose rows refer to another table's rows after that table's
      ' generator.
      Alimenta_Tabelas &= Alimenta_Ocorrencia_Estoque()
      Alimenta_Tabelas &= Alimenta_Tipo_Ocorrencia()
      Alimenta_Tabelas &= Alimenta_Uf()
      Alimenta_Tabelas &= Alimenta_Unidade()
      Alimenta_Tabelas &= Alimenta_Tipo_Fabricante()
      Alimenta_Tabelas &= Alimenta_Tipo_Produto()
      Alimenta_Tabelas &= Alimenta_Tributacao()
      Alimenta_Tabelas &= Alimenta_Situacao()
      Alimenta_Tabelas &= Alimenta_CFOP()
      Alimenta_Tabelas &= Alimenta_Web()
      Alimenta_Tabelas &= Alimenta_Tipo_Cliente()
      Alimenta_Tabelas &= Alimenta_MeioPagto()
      Alimenta_Tabelas &= Alimenta_Tipo_Desconto()
      Alimenta_Tabelas &= Alimenta_Estado_Titulo()
      Alimenta_Tabelas &= Alimenta_Modulo_Ixrovel()
      Alimenta_Tabelas &= Alimenta_Modulos()
      Alimenta_Tabelas &= Alimenta_NFe_CAD()
      Alimenta_Tabelas &= Alimenta_Tipo_Endereco()
      Alimenta_Tabelas &= Alimenta_Campos()
      Alimenta_Tabelas &= Alimenta_Origem()
      Alimenta_Tabelas &= Alimenta_Layout_Conciliacao()
      Alimenta_Tabelas &= Alimenta_Tipo_Operacao()
      Alimenta_Tabelas &= Alimenta_Tipo_Documento()
      Alimenta_Tabelas &= Alimenta_Curva()
      Alimenta_Tabelas &= Alimenta_Ramo()
      Alimenta_Tabelas &= Alimenta_Usuario()
      Alimenta_Tabelas &= Alimenta_Etiqueta()
      Alimenta_Tabelas &= Alimenta_Etiqueta_Campos()
      Alimenta_Tabelas &= Alimenta_Receituario()
      Alimenta_Tabelas &= Alimenta_Tipo_Obs()
      Alimenta_Tabelas &= Alimenta_Origem_Documento()
      Alimenta_Tabelas &= Alimenta_Impressora()
      Alimenta_Tabelas &= Alimenta_Tipo_Deletado()
      Alimenta_Tabelas &= Alimenta_Down()
      ' Alimenta_Tef has no Try of its own, so a failure while building the TB_TEF rows is caught
      ' by this method's handler and empties the whole script, not only that table's part.
      Alimenta_Tabelas &= Alimenta_Tef()
      Alimenta_Tabelas &= Alimenta_Tipo_Servico()
      Alimenta_Tabelas &= Alimenta_Tipo_Plano_Contas()
      Alimenta_Tabelas &= Alimenta_Plano_Contas()
      Alimenta_Tabelas &= Alimenta_Tipo_Configuracao()
      Alimenta_Tabelas &= Alimenta_Regime()
      Alimenta_Tabelas &= Alimenta_PBM()
      Alimenta_Tabelas &= Alimenta_Dados_Sangria()
      Alimenta_Tabelas &= Alimenta_Classificacao()
      Alimenta_Tabelas &= Alimenta_Promocao_Basico()
      Alimenta_Tabelas &= Alimenta_ICMS()
      Alimenta_Tabelas &= Alimenta_Tipo_Sequencial()
      Alimenta_Tabelas &= Alimenta_Tipo_Terminal()
      Alimenta_Tabelas &= Alimenta_Grupo_Comissao()
      Alimenta_Tabelas &= Alimenta_Grupo_Produto()
      ' Alimenta_Tipo_Cupom also has no Try, so an error in it reaches the same handler below.
      Alimenta_Tabelas &= Alimenta_Tipo_Cupom()
      Alimenta_Tabelas &= Alimenta_Tipo_Fidelidade()
      Alimenta_Tabelas &= Alimenta_eCommerce_Config()
      Alimenta_Tabelas &= Alimenta_Tipo_Frete()
      Alimenta_Tabelas &= Alimenta_Cofins()
      Alimenta_Tabelas &= Alimenta_Pis()
      ' The flag only decides whether the fiscal-operation fragment is added. It changes nothing
      ' in the generators above.
      If bOperacao Then
        ' Placed after every other call, so its statements are the last to run in the script.
        Alimenta_Tabelas &= Alimenta_Operacao_Fiscal()
      End If
    Catch ex As Exception
      ' Every exception from a generator ends here. The text gathered so far is discarded and an
      ' empty string is returned, so the caller cannot tell a failure from a script with nothing
      ' in it, and nothing records which generator threw.
      Alimenta_Tabelas = String.Empty
    End Try
  End Function

  Public Shared Function Alimenta_Tef() As String

    ' Collects one UpdateInsertDefault per enumeration member. The whole list goes to StringInsert
    ' in a single call at the end.
    Dim _tef As New List(Of UpdateInsertDefault)
    ' System.Enum.GetValues returns the members sorted by their underlying values, so rows are
    ' built in that order. An enumeration with no members leaves the list empty, and the empty
    ' list is still passed to StringInsert.
    For Each _i As Publicas.enumTEF In System.Enum.GetValues(GetType(Publicas.enumTEF))
      ' Each pass appends a fresh object. The lines below always reach it as the last item,
      ' _tef(_tef.Count - 1), so an Add must stay at the top of the loop.
      _tef.Add(New UpdateInsertDefault)
      ' COD_TEF takes the member's description, quoted, not its name. The third argument attaches
      ' a condition that matches both the store and that same quoted code. Two members with equal
      ' descriptions would therefore produce identical conditions.
      _tef(_tef.Count - 1).AddRegistro("COD_TEF", Publicas.objSTR.QuotedStr(Publicas.EnumDescription(_i), True), "COD_LOJA = @CODLOJA AND COD_TEF = " & Publicas.objSTR.QuotedStr(Publicas.EnumDescription(_i), True))
      ' The description comes from the member's name instead, upper-cased with underscores turned
      ' into spaces: a member named Abc_Def gives 'ABC DEF'. The name is wrapped in plain quotes
      ' without QuotedStr, and an identifier cannot contain an apostrophe that would break the
      ' literal.
      _tef(_tef.Count - 1).AddRegistro("DSC_TEF", "'" & _i.ToString.ToUpper.Replace("_", " ") & "'")
      ' Every row gets STATUS_TEF 'I' and an empty DSC_DESCRICAO literal, whatever the member.
      _tef(_tef.Count - 1).AddRegistro("STATUS_TEF", "'I'")
      _tef(_tef.Count - 1).AddRegistro("DSC_DESCRICAO", "''")
      ' @CODLOJA is written as a variable reference, not a value, so the store code is resolved
      ' only when the script runs.
      _tef(_tef.Count - 1).AddRegistro("COD_LOJA", "@CODLOJA")
      ' GETDATE() is also sent as text, so the timestamp is taken on the server at execution time,
      ' not when this string is built.
      _tef(_tef.Count - 1).AddRegistro("DTA_ULT_ALTERACAO", "GETDATE()")
    Next

    ' Passes StringInsert the table name, a store filter matching the one in each row's condition,
    ' a flag and all the rows. Its returned text becomes this method's result unchanged.
    Alimenta_Tef = UpdateInsertDefault.StringInsert("TB_TEF", "COD_LOJA = @CODLOJA", True, _tef)

  End Function

  ''' <summary>
  ''' Seeds the six customer types, codes 1 to 6, into TB_TIPO_CLIENTE. One row-count guard covers
  ''' all six inserts, so they run only when the table is completely empty. If even one row exists
  ''' nothing is inserted, so a code added to this list later never reaches a database that was
  ''' already seeded.
  ''' </summary>
  Public Shared Function Alimenta_Tipo_Cliente() As String

    Try
      ' The codes are written as bare numeric literals here, unlike the quoted codes of the other
      ' tables in this file. The vbTab and vbNewLine pieces only lay out the text; SQL ignores
      ' that whitespace, so re-indenting is harmless. The leading space sits in front of IF.
      Alimenta_Tipo_Cliente = " IF((SELECT COUNT(*) FROM TB_TIPO_CLIENTE) = 0 ) " & vbNewLine &
                              "BEGIN " & vbNewLine &
                              vbTab & vbTab & "INSERT INTO TB_TIPO_CLIENTE  " & vbNewLine &
                              vbTab & vbTab & "(COD_TIPO_CLIENTE, " & vbNewLine &
                              vbTab & vbTab & "DSC_TIPO_CLIENTE)  " & vbNewLine &
                              "         VALUES " & vbNewLine &
                              vbTab & vbTab & "(1, " & vbNewLine &
                              "      'Normal') " & vbNewLine &
                              " " & vbNewLine &
                              vbTab & vbTab & "INSERT INTO TB_TIPO_CLIENTE  " & vbNewLine &
                              vbTab & vbTab & "(COD_TIPO_CLIENTE, " & vbNewLine &
                              vbTab & vbTab & "DSC_TIPO_CLIENTE)  " & vbNewLine &
                              "         VALUES " & vbNewLine &
                              vbTab & vbTab & "(2, " & vbNewLine &
                              "      'Crediário') " & vbNewLine &
                              " " & vbNewLine &
                              vbTab & vbTab & "INSERT INTO TB_TIPO_CLIENTE  " & vbNewLine &
                              vbTab & vbTab & "(COD_TIPO_CLIENTE, " & vbNewLine &
                              vbTab & vbTab & "DSC_TIPO_CLIENTE)  " & vbNewLine &
                              "         VALUES " & vbNewLine &
                              vbTab & vbTab & "(3, " & vbNewLine &
                              "      'Conta Corrente') " & vbNewLine &
                              " " & vbNewLine &
                              vbTab & vbTab & "INSERT INTO TB_TIPO_CLIENTE  " & vbNewLine &
                              vbTab & vbTab & "(COD_TIPO_CLIENTE, " & vbNewLine &
                              vbTab & vbTab & "DSC_TIPO_CLIENTE)  " & vbNewLine &
                              "         VALUES " & vbNewLine &
                              vbTab & vbTab & "(4, " & vbNewLine &
                              "      'Convênio') " & vbNewLine &
                              " " & vbNewLine &
                              vbTab & vbTab & "INSERT INTO TB_TIPO_CLIENTE  " & vbNewLine &
                              vbTab & vbTab & "(COD_TIPO_CLIENTE, " & vbNewLine &
                              vbTab & vbTab & "DSC_TIPO_CLIENTE)  " & vbNewLine &
                              "         VALUES " & vbNewLine &
                              vbTab & vbTab & "(5, " & vbNewLine &
                              "     'PBM') " & vbNewLine &
                              " " & vbNewLine &
                              vbTab & vbTab & "INSERT INTO TB_TIPO_CLIENTE  " & vbNewLine &
                              vbTab & vbTab & "(COD_TIPO_CLIENTE, " & vbNewLine &
                              vbTab & vbTab & "DSC_TIPO_CLIENTE)  " & vbNewLine &
                              "         VALUES " & vbNewLine &
                              vbTab & vbTab & "(6, " & vbNewLine &
                              "      'Convênio On-Line') " & vbNewLine &
                              "End " & vbNewLine
    Catch ex As Exception
      ' A constant string can hardly fail to build, but if it did, the method would return an
      ' empty string and nothing would be added for TB_TIPO_CLIENTE.
      Alimenta_Tipo_Cliente = String.Empty
    End Try

  End Function

  ''' <summary>
  ''' Adds nine TB_TIPO_CONFIGURACAO rows with codes '1' to '9', each behind its own IF NOT EXISTS
  ''' on that code. Each row is checked separately, so re-running the script fills in only the
  ''' missing codes and never duplicates one. An existing row is left untouched, so changing a
  ''' description here does not update databases that already have that code.
  ''' </summary>
  Public Shared Function Alimenta_Tipo_Configuracao() As String

    Try
      ' The code is compared and inserted as the string literal '1', not the number 1. The guard
      ' and the VALUES list must hold the same literal, or the check would test one key while
      ' inserting another and a rerun could insert a duplicate.
      Alimenta_Tipo_Configuracao = " IF NOT EXISTS(SELECT COD_TIPO_CONFIGURACAO FROM TB_TIPO_CONFIGURACAO WHERE COD_TIPO_CONFIGURACAO = '1') " & vbNewLine &
                                   " BEGIN " & vbNewLine &
                                   " " & vbTab & vbTab & "INSERT INTO TB_TIPO_CONFIGURACAO( " & vbNewLine &
                                   " " & vbTab & vbTab & vbTab & "COD_TIPO_CONFIGURACAO, " & vbNewLine &
                                   " " & vbTab & vbTab & vbTab & "DSC_TIPO_CONFIGURACAO, " & vbNewLine &
                                   " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                                   " " & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                                   " " & vbTab & vbTab & vbTab & "'1', " & vbNewLine &
                                   " " & vbTab & vbTab & vbTab & "'APOTHEKE', " & vbNewLine &
                                   " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                   " END " & vbNewLine

      ' Each later block repeats the same template with the next code. To add a code, copy a whole
      ' block and keep its trailing vbNewLine so the next IF starts on a fresh line.
      Alimenta_Tipo_Configuracao &= " IF NOT EXISTS(SELECT COD_TIPO_CONFIGURACAO FROM TB_TIPO_CONFIGURACAO WHERE COD_TIPO_CONFIGURACAO = '2') " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    " " & vbTab & vbTab & "INSERT INTO TB_TIPO_CONFIGURACAO( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "COD_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DSC_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'2', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'7SHOP', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine

      ' Only the code and the description differ from block to block. The column list and
      ' GETDATE() timestamp stay the same in all nine.
      Alimenta_Tipo_Configuracao &= " IF NOT EXISTS(SELECT COD_TIPO_CONFIGURACAO FROM TB_TIPO_CONFIGURACAO WHERE COD_TIPO_CONFIGURACAO = '3') " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    " " & vbTab & vbTab & "INSERT INTO TB_TIPO_CONFIGURACAO( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "COD_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DSC_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'3', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'NOTAS', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine

      Alimenta_Tipo_Configuracao &= " IF NOT EXISTS(SELECT COD_TIPO_CONFIGURACAO FROM TB_TIPO_CONFIGURACAO WHERE COD_TIPO_CONFIGURACAO = '4') " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    " " & vbTab & vbTab & "INSERT INTO TB_TIPO_CONFIGURACAO( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "COD_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DSC_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'4', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'CLIEN', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine

      Alimenta_Tipo_Configuracao &= " IF NOT EXISTS(SELECT COD_TIPO_CONFIGURACAO FROM TB_TIPO_CONFIGURACAO WHERE COD_TIPO_CONFIGURACAO = '5') " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    " " & vbTab & vbTab & "INSERT INTO TB_TIPO_CONFIGURACAO( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "COD_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DSC_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'5', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'ONLINE', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine

      Alimenta_Tipo_Configuracao &= " IF NOT EXISTS(SELECT COD_TIPO_CONFIGURACAO FROM TB_TIPO_CONFIGURACAO WHERE COD_TIPO_CONFIGURACAO = '6') " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    " " & vbTab & vbTab & "INSERT INTO TB_TIPO_CONFIGURACAO( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "COD_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DSC_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'6', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'OBDALIN', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine

      Alimenta_Tipo_Configuracao &= " IF NOT EXISTS(SELECT COD_TIPO_CONFIGURACAO FROM TB_TIPO_CONFIGURACAO WHERE COD_TIPO_CONFIGURACAO = '7') " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    " " & vbTab & vbTab & "INSERT INTO TB_TIPO_CONFIGURACAO( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "COD_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DSC_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'7', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'VALNEVIK', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine

      Alimenta_Tipo_Configuracao &= " IF NOT EXISTS(SELECT COD_TIPO_CONFIGURACAO FROM TB_TIPO_CONFIGURACAO WHERE COD_TIPO_CONFIGURACAO = '8') " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    " " & vbTab & vbTab & "INSERT INTO TB_TIPO_CONFIGURACAO( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "COD_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DSC_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'8', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'COBRANCA', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine

      ' '9' is the last code. The blocks are written in code order, but each guard is independent
      ' of the others, so their order does not affect the result.
      Alimenta_Tipo_Configuracao &= " IF NOT EXISTS(SELECT COD_TIPO_CONFIGURACAO FROM TB_TIPO_CONFIGURACAO WHERE COD_TIPO_CONFIGURACAO = '9') " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    " " & vbTab & vbTab & "INSERT INTO TB_TIPO_CONFIGURACAO( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "COD_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DSC_TIPO_CONFIGURACAO, " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'9', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "'COMISSAO', " & vbNewLine &
                                    " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine
    Catch ex As Exception
      ' On an exception, the text already appended for earlier codes is thrown away too, and an
      ' empty string is returned.
      Alimenta_Tipo_Configuracao = String.Empty
    End Try

  End Function

  ''' <summary>
  ''' Adds five TB_TIPO_CUPOM rows keyed by the two-letter codes RV, CC, CN, NC and RG, each guarded
  ''' by IF NOT EXISTS on its own code, so only missing codes are inserted. With no Try here, an
  ''' error propagates to Alimenta_Tabelas, whose handler empties the whole script.
  ''' </summary>
  Public Shared Function Alimenta_Tipo_Cupom() As String

    ' This fragment starts directly with IF, with no leading space. It relies on the previous
    ' generator's text ending in whitespace.
    Alimenta_Tipo_Cupom = "IF NOT EXISTS(SELECT COD_TIPO_CUPOM FROM TB_TIPO_CUPOM WHERE COD_TIPO_CUPOM = 'RV') " & vbNewLine &
                          " BEGIN " & vbNewLine &
                          vbTab & vbTab & "INSERT INTO TB_TIPO_CUPOM( " & vbNewLine &
                          vbTab & vbTab & vbTab & vbTab & vbTab & " COD_TIPO_CUPOM, " & vbNewLine &
                          vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_TIPO_CUPOM, " & vbNewLine &
                          vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ULT_ALTERACAO) " & vbNewLine &
                          vbTab & vbTab & vbTab & vbTab & vbTab & " VALUES( " & vbNewLine &
                          vbTab & vbTab & vbTab & vbTab & vbTab & " 'RV', " & vbNewLine &
                          vbTab & vbTab & vbTab & vbTab & vbTab & " 'CONFERÊNCIA DE MESA CM REGISTRO DE VENDA', " & vbNewLine &
                          vbTab & vbTab & vbTab & vbTab & vbTab & " GETDATE()) " & vbNewLine &
                          " END " & vbNewLine

    Alimenta_Tipo_Cupom &= "IF NOT EXISTS(SELECT COD_TIPO_CUPOM FROM TB_TIPO_CUPOM WHERE COD_TIPO_CUPOM = 'CC') " & vbNewLine &
                           " BEGIN " & vbNewLine &
                           vbTab & vbTab & "INSERT INTO TB_TIPO_CUPOM( " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " COD_TIPO_CUPOM, " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_TIPO_CUPOM, " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ULT_ALTERACAO) " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " VALUES( " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " 'CC', " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " 'COMPROVANTE DE CRÉDITO OU DÉBITO', " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " GETDATE()) " & vbNewLine &
                           " END " & vbNewLine

    ' CN and NC use the same two letters in different order. They are separate keys, each with its
    ' own guard and row, so a typo swapping them would test one code and insert the other.
    Alimenta_Tipo_Cupom &= "IF NOT EXISTS(SELECT COD_TIPO_CUPOM FROM TB_TIPO_CUPOM WHERE COD_TIPO_CUPOM = 'CN') " & vbNewLine &
                           " BEGIN " & vbNewLine &
                           vbTab & vbTab & "INSERT INTO TB_TIPO_CUPOM( " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " COD_TIPO_CUPOM, " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_TIPO_CUPOM, " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ULT_ALTERACAO) " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " VALUES( " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " 'CN', " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " 'COMPROVANTE NÃO-FISCAL', " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " GETDATE()) " & vbNewLine &
                           " END " & vbNewLine

    Alimenta_Tipo_Cupom &= "IF NOT EXISTS(SELECT COD_TIPO_CUPOM FROM TB_TIPO_CUPOM WHERE COD_TIPO_CUPOM = 'NC') " & vbNewLine &
                           " BEGIN " & vbNewLine &
                           vbTab & vbTab & "INSERT INTO TB_TIPO_CUPOM( " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " COD_TIPO_CUPOM, " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_TIPO_CUPOM, " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ULT_ALTERACAO) " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " VALUES( " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " 'NC', " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " 'COMPROVANTE NÃO-FISCAL CANCELAMENTO', " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " GETDATE()) " & vbNewLine &
                           " END " & vbNewLine


    ' This block starts with a space, unlike the four before it. The space makes no difference to
    ' the SQL.
    Alimenta_Tipo_Cupom &= " IF NOT EXISTS(SELECT COD_TIPO_CUPOM FROM TB_TIPO_CUPOM WHERE COD_TIPO_CUPOM = 'RG') " & vbNewLine &
                           " BEGIN " & vbNewLine &
                           vbTab & vbTab & "INSERT INTO TB_TIPO_CUPOM( " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " COD_TIPO_CUPOM, " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_TIPO_CUPOM, " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ULT_ALTERACAO) " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " VALUES( " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " 'RG', " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " 'RELATÓRIO GERENCIAL', " & vbNewLine &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " GETDATE()) " & vbNewLine &
                           " END " & vbNewLine


  End Function

  ''' <summary>
  ''' Adds TB_TIPO_DELETADO rows for fourteen single-letter codes: A, B, C, D, E, F, G, H, I, K, M,
  ''' P, T and U. Each row is inserted only when its code is missing, so a rerun adds new codes
  ''' without duplicating old ones. The letters are not consecutive, so code that reads this table
  ''' must match exactly the letters listed here.
  ''' </summary>
  Public Shared Function Alimenta_Tipo_Deletado() As String

    Try
      ' Every block uses the same template. The guard and the VALUES list must hold the same
      ' letter; the description is only stored and plays no part in the check.
      Alimenta_Tipo_Deletado = " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'A') " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                               vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                               vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                               vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                               vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                               vbTab & vbTab & vbTab & vbTab & "    'A', " & vbNewLine &
                               vbTab & vbTab & vbTab & vbTab & "    'GRUPO COMISSÃO', " & vbNewLine &
                               vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                               " END " & vbNewLine


      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'B') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'B', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'PLANO DE CONTA', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'C') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'C', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'CREDIÁRIO', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'D') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'D', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'BANCO', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'E') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'E', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'CODIGO ALTERNATIVO', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'F') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'F', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'FABRICANTE', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'G') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'G', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'CONFIGURACAO', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'H') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'H', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'FCP', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'I') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'I', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'IMPRESSORA', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'K') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'K', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'KIT', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'M') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'M', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'PROMOÇÃO', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'P') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'P', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'PRODUTO', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      ' T and U are the last two blocks. Each, like the others, runs whether or not the blocks
      ' before it inserted anything.
      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'T') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'T', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'TABELAS AUXILIARES', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine


      ' U is the last code. A new letter belongs in a new block after this one, before the Catch.
      Alimenta_Tipo_Deletado &= " IF NOT EXISTS (SELECT COD_TIPO_DELETADO FROM TB_TIPO_DELETADO WHERE COD_TIPO_DELETADO = 'U') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_DELETADO( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    COD_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DSC_TIPO_DELETADO, " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    DTA_ULT_ALTERACAO) " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    VALUES( " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'U', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    'USUÁRIO', " & vbNewLine &
                                vbTab & vbTab & vbTab & vbTab & "    GETDATE()) " & vbNewLine &
                                " END " & vbNewLine
    Catch ex As Exception
      ' An exception discards all fourteen fragments at once, and the method returns an empty
      ' string.
      Alimenta_Tipo_Deletado = String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Seeds three discount types, codes '1', '2' and '3', into TB_TIPO_DESCONTO. Like
  ''' Alimenta_Tipo_Cliente, it uses a single COUNT(*) = 0 guard, so all three rows go in together
  ''' on an empty table and none go in otherwise. A fourth type added here later would not reach a
  ''' database that already holds any row.
  ''' </summary>
  Public Shared Function Alimenta_Tipo_Desconto() As String

    Try
      ' Lowercase insert and values behave exactly like upper case in T-SQL. The vbTab after each
      ' code and the varying indentation are only layout.
      Alimenta_Tipo_Desconto = "IF ((SELECT COUNT(*) FROM TB_TIPO_DESCONTO) = 0 ) " & vbNewLine &
                               "BEGIN " & vbNewLine &
                               vbTab & vbTab & "insert into TB_TIPO_DESCONTO( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_DESCONTO, " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_DESCONTO) " & vbNewLine &
                               vbTab & vbTab & "values( " & vbNewLine &
                               "         '1'," & vbTab & " " & vbNewLine &
                               "         'Sobre Todos') " & vbNewLine &
                               " " & vbNewLine &
                               vbTab & vbTab & "insert into TB_TIPO_DESCONTO( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_DESCONTO, " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_DESCONTO) " & vbNewLine &
                               vbTab & vbTab & "values( " & vbNewLine &
                               "        '2'," & vbTab & " " & vbNewLine &
                               "        'Sobre Ítens Menores') " & vbNewLine &
                               " " & vbNewLine &
                               vbTab & vbTab & "insert into TB_TIPO_DESCONTO( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_DESCONTO, " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_DESCONTO) " & vbNewLine &
                               vbTab & vbTab & "values( " & vbNewLine &
                               "         '3'," & vbTab & " " & vbNewLine &
                               "         'Sobre Zeros') " & vbNewLine &
                               "END " & vbNewLine
    Catch ex As Exception
      ' As in the other generators, a failure yields an empty string, which Alimenta_Tabelas
      ' appends as though this table needed no rows.
      Alimenta_Tipo_Desconto = String.Empty
    End Try

  End Function

End Class
