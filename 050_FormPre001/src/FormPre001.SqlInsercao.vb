' Builds INSERT statement templates one field at a time, keeping one statement per target table in
' the INSERIR column of dtinsert. Each call takes a field description row holding a table, a
' column and a type flag. It either adds that column and its @-named placeholder to the front of
' the table's existing statement, or starts a new statement that ends with GETDATE() for
' DTA_ULT_ALTERACAO. The caller keeps two flags by reference across calls on the same dtinsert:
' bProduto switches on once a COD_PRODUTO column is seen, and bVerDtInsert makes the COD_PRODUTO
' backfill of earlier statements run only once.
Imports System.Data.SqlClient
Imports Conexao
Imports Auxiliares
Imports AlmeVik
Partial Public Class FormPre001
    Inherits System.Windows.Forms.Form


#Region "Metodos"

    ''' <summary>
    ''' dtinsert must have a string column INSERIR. drLinha supplies FLAG_TIPO, DSC_CAMPO_TABELA and
    ''' DSC_TABELA. The two Boolean flags are read and updated here, so they must live as long as
    ''' dtinsert does.
    ''' </summary>
    Private Sub StringInserir(ByRef dtinsert As DataTable,
                              ByVal drLinha As DataRow,
                              ByRef bProduto As Boolean,
                              ByRef bVerDtInsert As Boolean)

        Dim iIndice As Integer
        Dim iContLin As Integer
        Dim sCampos As String = String.Empty

        Try

            iIndice = -1
            iContLin = 0

            With drLinha

                sCampos = String.Empty

                ' Flags D and N give a bare placeholder, and any other flag wraps it in quotes.
                ' For example, a field VALOR gives "@VALOR " with N and "'@VALOR' " otherwise,
                ' each with a trailing space.
                If .Item("FLAG_TIPO") = "D" OrElse .Item("FLAG_TIPO") = "N" Then
                    sCampos = "@" + .Item("DSC_CAMPO_TABELA").ToString() + " "
                Else
                    sCampos = "'@" + .Item("DSC_CAMPO_TABELA").ToString() + "' "
                End If

                ' A blank table name skips everything below, so dtinsert is left unchanged for
                ' that field.
                If (Trim(.Item("DSC_TABELA").ToString) <> String.Empty) Then

                    If dtinsert.Rows.Count > 0 Then

                        iIndice = -1
                        ' The search looks for the first statement already built for this table.
                        ' The " ( " after the name keeps a table T from matching a statement for
                        ' TB.
                        For iContLin = 0 To dtinsert.Rows.Count - 1

                            iIndice = dtinsert.Rows(iContLin)("INSERIR").IndexOf(" INSERT INTO " + .Item("DSC_TABELA").ToString + " ( ")

                            If iIndice >= 0 Then
                                Exit For
                            End If

                        Next iContLin

                        ' When the loop ends without Exit For, iContLin is left at Rows.Count, so
                        ' it is pulled back to a valid row index.
                        If iContLin = dtinsert.Rows.Count Then
                            iContLin -= 1
                        End If

                        If iIndice >= 0 Then

                            ' 16 is the 13 characters of " INSERT INTO " plus the 3 of " ( ". For
                            ' a table T_X found at 0, this gives 19, the position just after "( ".
                            iIndice += (16 + .Item("DSC_TABELA").ToString.Length())

                            dtinsert.Rows(iContLin)("INSERIR") = dtinsert.Rows(iContLin)("INSERIR").Substring(0, iIndice) & .Item("DSC_CAMPO_TABELA").ToString() & ", " & dtinsert.Rows(iContLin)("INSERIR").Substring(iIndice, dtinsert.Rows(iContLin)("INSERIR").Length() - iIndice)
                            sCampos += ", "

                            ' 12 is the length of " ) VALUES ( ". For example, " ... ( A,
                            ' DTA_ULT_ALTERACAO ) VALUES ( @A , GETDATE() )" plus numeric field B
                            ' becomes "( B, A, ... ) VALUES ( @B , @A , GETDATE() )".
                            iIndice = dtinsert.Rows(iContLin)("INSERIR").IndexOf(" ) VALUES ( ") + 12

                            dtinsert.Rows(iContLin)("INSERIR") = dtinsert.Rows(iContLin)("INSERIR").Substring(0, iIndice) & sCampos & dtinsert.Rows(iContLin)("INSERIR").Substring(iIndice, dtinsert.Rows(iContLin)("INSERIR").Length() - iIndice)

                        Else

                            ' The table has no statement yet, so a new row is started with this
                            ' field as its only column.
                            dtinsert.Rows.Add()
                            iContLin = dtinsert.Rows.Count - 1
                            If Not bProduto Then
                                dtinsert.Rows(iContLin)("INSERIR") = " INSERT INTO " + .Item("DSC_TABELA").ToString() + " ( " +
                                    .Item("DSC_CAMPO_TABELA").ToString() + ", DTA_ULT_ALTERACAO ) VALUES ( " +
                                    sCampos.Replace(",", "") + ", GETDATE() )"
                            Else
                                ' Once bProduto is on, each new statement carries COD_PRODUTO from
                                ' the start, and TB_PRODUTO_ESTOQUE also stamps
                                ' DTA_ALTERACAO_VALOR.
                                If .Item("DSC_TABELA").ToString() = "TB_PRODUTO_ESTOQUE" Then

                                    dtinsert.Rows(iContLin)("INSERIR") = " INSERT INTO " + .Item("DSC_TABELA").ToString() + " ( " +
                                    .Item("DSC_CAMPO_TABELA").ToString() + ", COD_PRODUTO , DTA_ULT_ALTERACAO, DTA_ALTERACAO_VALOR" +
                                    " ) VALUES ( " +
                                    sCampos.Replace(",", "") + ", '@COD_PRODUTO', GETDATE(), GETDATE() )"
                                Else

                                    dtinsert.Rows(iContLin)("INSERIR") = " INSERT INTO " + .Item("DSC_TABELA").ToString() + " ( " +
                                    .Item("DSC_CAMPO_TABELA").ToString() + ", COD_PRODUTO , DTA_ULT_ALTERACAO" +
                                    " ) VALUES ( " +
                                    sCampos.Replace(",", "") + ", '@COD_PRODUTO', GETDATE() )"

                                End If
                            End If
                        End If

                    Else

                        ' The first statement in an empty dtinsert is always the plain form, even
                        ' when bProduto is already on. It only gains COD_PRODUTO through the steps
                        ' below once a second row exists.
                        dtinsert.Rows.Add()
                        iContLin = 0
                        dtinsert.Rows(iContLin)("INSERIR") = " INSERT INTO " + .Item("DSC_TABELA").ToString() + " ( " +
                                    .Item("DSC_CAMPO_TABELA").ToString() + ", DTA_ULT_ALTERACAO ) VALUES ( " +
                                    sCampos.Replace(",", "") + ", GETDATE() )"

                    End If

                    ' The flag is set after the statement is built, so the COD_PRODUTO field
                    ' itself has already gone in as an ordinary column.
                    If Not bProduto Then
                        If .Item("DSC_CAMPO_TABELA").ToString() = "COD_PRODUTO" Then
                            bProduto = True
                        End If
                    End If

                    If bProduto Then
                        If dtinsert.Rows.Count > 1 Then

                            iIndice = -1
                            ' This is a plain substring test, so any text containing COD_PRODUTO
                            ' counts as present.
                            iIndice = dtinsert.Rows(iContLin)("INSERIR").IndexOf("COD_PRODUTO")

                            If iIndice < 0 Then

                                iIndice = -1
                                iIndice = dtinsert.Rows(iContLin)("INSERIR").IndexOf(" INSERT INTO " + .Item("DSC_TABELA").ToString() + " ( ")

                                iIndice += (16 + .Item("DSC_TABELA").ToString.Length())

                                dtinsert.Rows(iContLin)("INSERIR") = dtinsert.Rows(iContLin)("INSERIR").Substring(0, iIndice) & "COD_PRODUTO, " &
                                                                     dtinsert.Rows(iContLin)("INSERIR").Substring(iIndice, dtinsert.Rows(iContLin)("INSERIR").Length() - iIndice)

                                iIndice = dtinsert.Rows(iContLin)("INSERIR").IndexOf(" ) VALUES ( ") + 12

                                dtinsert.Rows(iContLin)("INSERIR") = dtinsert.Rows(iContLin)("INSERIR").Substring(0, iIndice) & "'@COD_PRODUTO' , " &
                                                                            dtinsert.Rows(iContLin)("INSERIR").Substring(iIndice, dtinsert.Rows(iContLin)("INSERIR").Length() - iIndice)
                            End If

                            If Not bVerDtInsert Then
                                ' Earlier statements are backfilled: COD_PRODUTO and
                                ' '@COD_PRODUTO' are added after the first "( " of every other row
                                ' that lacks them.
                                For iIndex As Integer = 0 To dtinsert.Rows.Count - 1

                                    iIndice = -1
                                    iIndice = dtinsert.Rows(iIndex)("INSERIR").IndexOf("COD_PRODUTO")

                                    If iIndex <> iContLin AndAlso iIndice < 0 Then
                                        iIndice = -1
                                        iIndice = dtinsert.Rows(iIndex)("INSERIR").IndexOf("( ")
                                        If iIndice >= 0 Then
                                            iIndice = iIndice + 2
                                            dtinsert.Rows(iIndex)("INSERIR") = dtinsert.Rows(iIndex)("INSERIR").Substring(0, iIndice) & "COD_PRODUTO, " &
                                                                                dtinsert.Rows(iIndex)("INSERIR").Substring(iIndice, dtinsert.Rows(iIndex)("INSERIR").Length() - iIndice)

                                            iIndice = dtinsert.Rows(iIndex)("INSERIR").IndexOf(" ) VALUES ( ") + 12

                                            dtinsert.Rows(iIndex)("INSERIR") = dtinsert.Rows(iIndex)("INSERIR").Substring(0, iIndice) & "'@COD_PRODUTO' , " &
                                                                                dtinsert.Rows(iIndex)("INSERIR").Substring(iIndice, dtinsert.Rows(iIndex)("INSERIR").Length() - iIndice)
                                        End If
                                    End If

                                Next
                                ' Setting the flag stops later calls from scanning every row
                                ' again.
                                bVerDtInsert = True
                            End If

                        End If
                    End If

                    ' Stock rows also need COD_LOJA, added once at the front of both lists with
                    ' the placeholder '@CODLOJA'.
                    If .Item("DSC_TABELA").ToString() = "TB_PRODUTO_ESTOQUE" Then

                        iIndice = -1
                        iIndice = dtinsert.Rows(iContLin)("INSERIR").IndexOf(" INSERT INTO " + .Item("DSC_TABELA").ToString() + " ( ")
                        If dtinsert.Rows(iContLin)("INSERIR").IndexOf("COD_LOJA") < 0 Then

                            iIndice = -1
                            iIndice = dtinsert.Rows(iContLin)("INSERIR").IndexOf(" INSERT INTO " + .Item("DSC_TABELA").ToString() + " ( ")
                            If iIndice >= 0 Then
                                iIndice += (16 + .Item("DSC_TABELA").ToString.Length())
                                dtinsert.Rows(iContLin)("INSERIR") = dtinsert.Rows(iContLin)("INSERIR").Substring(0, iIndice) & " COD_LOJA, " & dtinsert.Rows(iContLin)("INSERIR").Substring(iIndice, dtinsert.Rows(iContLin)("INSERIR").Length() - iIndice)
                                iIndice = 0
                                iIndice = dtinsert.Rows(iContLin)("INSERIR").IndexOf(" ) VALUES ( ")
                                iIndice = iIndice + 12
                                dtinsert.Rows(iContLin)("INSERIR") = dtinsert.Rows(iContLin)("INSERIR").Substring(0, iIndice) & " '@CODLOJA', " & dtinsert.Rows(iContLin)("INSERIR").Substring(iIndice, dtinsert.Rows(iContLin)("INSERIR").Length() - iIndice)
                            Else
                                ' If the table header is not found in the row, the row text is
                                ' replaced by a statement that holds only COD_LOJA.
                                dtinsert.Rows(iContLin)("INSERIR") = " INSERT INTO " + .Item("DSC_TABELA").ToString() + " ( " + vbCrLf +
                                                                    " COD_LOJA ) VALUES ( " + vbCrLf +
                                                                    " '@CODLOJA' )"
                            End If

                        End If

                    End If

                End If

            End With

        Catch ex As Exception
            ' Any exception is shown in a dialog and not rethrown, so the caller carries on with
            ' dtinsert as it stood when the error happened.
            MessageBox.Show(Me, ex.Message, "Erro StringInsert", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

End Class
