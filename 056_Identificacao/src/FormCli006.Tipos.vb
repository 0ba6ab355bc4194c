' Partial form code for a customer screen that toggles which fields can be edited, seeds lookup
' tables and checks edited fields against a loaded customer. Customer, discount and observation
' types are inserted from fixed code/description pairs, while address types and states (TB_UF) are
' read over one connection and inserted over another. The loaded customer row and the customer,
' dependent and sub-dependent codes live in the shared TorneRia.publica object. The enable/disable
' and change-detection methods read that row, and clearing the form empties the shared codes.
Partial Public Class FormCli006
    Inherits System.Windows.Forms.Form

#Region "Métodos"

    ''' <summary>
    ''' Sets Enabled on every editable input to the flag. Sector and group are handled separately:
    ''' when a customer row is loaded and it already holds a sector (or group) code, that combo is
    ''' reset to index 0 and locked whatever the flag says.
    ''' </summary>
    Private Sub HabilitaDesabilitaCampo(ByVal paramBoolean As Boolean)
        nr_cfcpfTextBox.Enabled = paramBoolean
        nr_cepTextBox.Enabled = paramBoolean
        ds_endTextBox.Enabled = paramBoolean
        ds_complTextBox.Enabled = paramBoolean
        ds_bairTextBox.Enabled = paramBoolean
        ds_municTextBox.Enabled = paramBoolean
        nr_foneTextBox.Enabled = paramBoolean
        nr_doc2TextBox.Enabled = paramBoolean
        nr_docTextBox.Enabled = paramBoolean
        ufComboBox.Enabled = paramBoolean
        tpDocComboBox.Enabled = paramBoolean
        contatoTextBox.Enabled = paramBoolean
        dt_nscMaskedTextBox.Enabled = paramBoolean
        nr_celTextBox.Enabled = paramBoolean
        nr_faxTextBox.Enabled = paramBoolean
        nr_DDDTextBox.Enabled = paramBoolean
        nro_imovelTextBox.Enabled = paramBoolean
        tpContComboBox.Enabled = paramBoolean
        MilhagemCheckBox.Enabled = paramBoolean
        SexoComboBox.Enabled = paramBoolean
        If Not TorneRia.publica.oCliDataRow Is Nothing Then
            ' A DBNull value fails both tests, because DBNull's ToString is empty. So the lock
            ' branch runs whenever the column is not DBNull, even if it holds an empty string.
            If TorneRia.publica.oCliDataRow.Item("COD_SETOR") IsNot System.DBNull.Value OrElse _
            TorneRia.publica.oCliDataRow.Item("COD_SETOR").ToString <> String.Empty Then
                setComboDefault(setorComboBox, 0)
                setorComboBox.Enabled = False
            Else
                setorComboBox.Enabled = paramBoolean
            End If
            If TorneRia.publica.oCliDataRow.Item("COD_GRUPO") IsNot System.DBNull.Value OrElse _
            TorneRia.publica.oCliDataRow.Item("COD_GRUPO").ToString <> String.Empty Then
                setComboDefault(grupoComboBox, 0)
                grupoComboBox.Enabled = False
            Else
                grupoComboBox.Enabled = paramBoolean
            End If
        Else
            ' With no customer row loaded, both combos simply follow the flag.
            setorComboBox.Enabled = paramBoolean
            grupoComboBox.Enabled = paramBoolean
        End If
    End Sub

#End Region

#Region "Eventos Forms"

    ''' <summary>
    ''' Inserts six fixed rows whose code is the loop counter, so each code is tied to its
    ''' description only by the order of the Case arms. No existence check is made before inserting.
    ''' The result of each execution is ignored, so a failed insert does not stop the loop.
    ''' </summary>
    Private Sub GravarTiposDeCliente(ByVal cn As Object)
        Dim oCmd As Conexao.GenericCommand = New Conexao.GenericCommand
        Dim oSql As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql
        Dim i As Integer = CInt(0)
        oCmd.Connection = cn
        For i = 1 To 6
            Dim sDsctTpCliente As String = ""
            Select Case i
                Case 1
                    sDsctTpCliente = "Normal"
                Case 2
                    sDsctTpCliente = "Crediário"
                Case 3
                    sDsctTpCliente = "Conta Corrente"
                Case 4
                    sDsctTpCliente = "Convênio"
                Case 5
                    sDsctTpCliente = "PBM"
                Case 6
                    sDsctTpCliente = "Convênio On-Line"
            End Select
            ' The command text is identical on every pass. Clearing the parameters first means
            ' each execution carries only the current code/description pair.
            oCmd.CommandText = "Insert Into TB_TIPO_CLIENTE " & _
                                      "(COD_TIPO_CLIENTE, DSC_TIPO_CLIENTE )" & _
                                      "Values(@COD_TIPO_CLIENTE, @DSC_TIPO_CLIENTE )"

            With oCmd.Parameters
                .Clear()
                .AddWithValue("@COD_TIPO_CLIENTE", i)
                .AddWithValue("@DSC_TIPO_CLIENTE", sDsctTpCliente)
            End With
            oSql.GenericExecSqlNonQuery(oCmd, False, False, True, True)
        Next
    End Sub

    ''' <summary>
    ''' Seeds three discount types with codes 1 to 3. The count r bounds the loop, so adding a type
    ''' needs both a larger r and a new Case arm.
    ''' </summary>
    Private Sub GravarTiposDeDesconto(ByVal cn As Object)
        Dim oCmd As Conexao.GenericCommand = New Conexao.GenericCommand
        Dim i As Integer
        Dim sDsctTpDesc As String = CType("", Char())
        Dim oSql As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql
        Dim r As Integer = 3
        oCmd.Connection = cn
        For i = 1 To r
            Select Case i
                Case 1
                    sDsctTpDesc = "Sobre Todos"
                Case 2
                    sDsctTpDesc = "Sobre Ítens Menores"
                Case 3
                    sDsctTpDesc = "Sobre Zeros"
            End Select
            ' As with customer types, the parameters are cleared before each insert and the result
            ' of each execution is discarded.
            oCmd.CommandText = "Insert Into TB_TIPO_DESCONTO " & _
                                      "(COD_TIPO_DESCONTO, DSC_TIPO_DESCONTO )" & _
                                      "Values(@COD_TIPO_DESCONTO, @DSC_TIPO_DESCONTO)"
            With oCmd.Parameters
                .Clear()
                .AddWithValue("@COD_TIPO_DESCONTO", i)
                .AddWithValue("@DSC_TIPO_DESCONTO", sDsctTpDesc)
            End With
            oSql.GenericExecSqlNonQuery(oCmd, False, False, True, True)
        Next i
    End Sub

    ''' <summary>
    ''' Copies address types from the remote connection to the local one, reusing a single command
    ''' object. All rows are first read into dt through remoteCn, then the connection and SQL are
    ''' switched for the inserts. If the read reports False nothing is inserted, and an empty table
    ''' inserts nothing.
    ''' </summary>
    Private Sub GravarTiposDeEndereco(ByVal remoteCn As Object, ByVal localCn As Object)
        Dim oSql As New Conexao.ADOSeven.GenericSql
        Dim oCmd As New Conexao.GenericCommand
        Dim dt As New DataTable
        Dim dr As DataRow = Nothing
        oCmd.CommandText = "Select * from TB_TIPO_ENDERECO"
        oCmd.Connection = remoteCn
        If oSql.GenericReadSql(dt, oCmd, "tpEnd", Nothing, True) Then
            oCmd.Connection = localCn
            oCmd.CommandText = "Insert Into TB_TIPO_ENDERECO " & _
                                  "(COD_TIPO_ENDERECO, " & _
                                  "DSC_TIPO_ENDERECO )" & _
                                  "Values(@COD_TIPO_ENDERECO, " & _
                                  "@DSC_TIPO_ENDERECO )"
            For Each dr In dt.Rows
                oCmd.Parameters.AddWithValue("@COD_TIPO_ENDERECO", dr("COD_TIPO_ENDERECO"))
                oCmd.Parameters.AddWithValue("@DSC_TIPO_ENDERECO", dr("DSC_TIPO_ENDERECO"))
                oSql.GenericExecSqlNonQuery(oCmd, False, False, True, True)
                ' The parameters are cleared after each insert. Without this, the next row would
                ' add a second pair of parameters with the same names to the command.
                oCmd.Parameters.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Inserts the two observation types, codes 1 and 2. Returns True only if every insert reports
    ''' success.
    ''' </summary>
    Private Function GravarTipoObservacao(ByVal cn As Object) As Boolean
        Dim oCmd As Conexao.GenericCommand = New Conexao.GenericCommand
        Dim oSql As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql
        Dim i As Integer = CInt(0)
        Dim sDsctTpObs As String = CType("", Char())
        Dim boolRet As Boolean = True
        oCmd.Connection = cn
        For i = 1 To 2
            Select Case i
                Case 1
                    sDsctTpObs = "Observação"
                Case 2
                    sDsctTpObs = "Referência"
            End Select
            oCmd.CommandText = "INSERT INTO TB_TIPO_OBS (" & _
                      "COD_TIPO_OBS, " & _
                      "DESC_TIPO_OBS )" & _
                      "Values(@COD_TIPO_OBS, " & _
                      "@DESC_TIPO_OBS)"

            With oCmd.Parameters
                .Clear()
                .AddWithValue("@COD_TIPO_OBS", i)
                .AddWithValue("@DESC_TIPO_OBS", sDsctTpObs)
            End With
            ' And rather than AndAlso means every insert still runs after a failure. For example,
            ' if insert 1 fails, boolRet becomes False, insert 2 is still executed and the
            ' function returns False.
            boolRet = boolRet And oSql.GenericExecSqlNonQuery(oCmd, False, False, True, True)
        Next
        Return boolRet
    End Function

    ''' <summary>
    ''' Same read-then-insert copy as the address types, here for TB_UF: rows are read over remoteCn
    ''' and inserted over localCn. When the read reports False no states are copied.
    ''' </summary>
    Private Sub GravarUf(ByVal remoteCn As Object, ByVal localCn As Object)
        Dim oCmd As Conexao.GenericCommand = New Conexao.GenericCommand
        Dim oSql As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql
        Dim dr As DataRow
        Dim dt As New DataTable
        oCmd.CommandText = "Select * from TB_UF"
        oCmd.Connection = remoteCn
        If oSql.GenericReadSql(dt, oCmd, "UF", Nothing, True) Then
            oCmd.Connection = localCn
            oCmd.CommandText = "Insert Into TB_UF " & _
                                      "(UF, DSC_UF )" & _
                                      "Values(@UF, " & _
                                      "@DSC_UF )"
            For Each dr In dt.Rows
                With oCmd.Parameters
                    .AddWithValue("@UF", dr("UF"))
                    .AddWithValue("@DSC_UF", dr("DSC_UF"))
                End With
                ' Insert results are not checked, so a duplicate or failed state row does not stop
                ' the copy.
                oSql.GenericExecSqlNonQuery(oCmd, False, False, True, True)
                oCmd.Parameters.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Resets every field to its blank state and clears the customer, dependent and sub-dependent
    ''' codes shared through TorneRia.publica. Other screens reading them will then see no customer
    ''' selected.
    ''' </summary>
    Private Sub LimpaForm()
        Try
            clienteTextBox.Text = String.Empty
            nr_cfcpfTextBox.Text = String.Empty
            nr_cepTextBox.Text = String.Empty
            ds_endTextBox.Text = String.Empty
            ds_complTextBox.Text = String.Empty
            ds_bairTextBox.Text = String.Empty
            nr_faxTextBox.Text = String.Empty
            nr_celTextBox.Text = String.Empty
            ds_municTextBox.Text = String.Empty
            dt_vencLabel.Text = String.Empty
            pc_acrescLabel.Text = String.Empty
            pc_pgtdpLabel.Text = String.Empty
            nr_foneTextBox.Text = String.Empty
            dt_incLabel.Text = String.Empty
            nr_doc2TextBox.Text = String.Empty
            nr_docTextBox.Text = String.Empty
            tipo_cliLabel.Text = String.Empty
            nr_tabLabel.Text = String.Empty
            ds_prmLabel.Text = String.Empty
            dependTextBox.Text = String.Empty
            funDebLabel.Text = String.Empty
            funSldLabel.Text = String.Empty
            nro_imovelTextBox.Text = String.Empty
            nr_DDDTextBox.Text = String.Empty
            contatoTextBox.Text = String.Empty
            ' Counters and amounts are reset to zero text with a comma as decimal separator rather
            ' than left empty. pc_acrescLabel and pc_pgtdpLabel end as "0,00" even though they
            ' were blanked above.
            nr_carencLabel.Text = "0"
            empLimLabel.Text = "0,00"
            empDebLabel.Text = "0,00"
            empSldLabel.Text = "0,00"
            pc_dscLabel.Text = "0,00"
            pc_acrescLabel.Text = "0,00"
            pc_pgtdpLabel.Text = "0,00"
            id_dscLabel.Text = "N"

            setComboDefault(ufComboBox, 0)
            setComboDefault(grupoComboBox, 0)
            setComboDefault(setorComboBox, 0)
            setComboDefault(tpDocComboBox, 0)
            setComboDefault(tpContComboBox, 0)
            setComboDefault(tpContComboBox, 0)
            ' SelectedIndex -1 leaves no sex chosen at all, unlike the other combos, which
            ' setComboDefault moves to index 0.
            SexoComboBox.SelectedIndex = -1
            MilhagemCheckBox.Checked = False
            TorneRia.publica.sCodCliente = String.Empty
            TorneRia.publica.sCodDependente = String.Empty
            TorneRia.publica.sCodDepDep = String.Empty
            dt_nscMaskedTextBox.Clear()
            _bLimite = False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaForm", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as any on-screen value differs from the loaded customer row in
    ''' TorneRia.publica.oCliDataRow. Returns False when no row is loaded, when nothing differs or
    ''' when an error occurs.
    ''' </summary>
    Private Function NeedUpdate() As Boolean
        Dim boolRet As Boolean
        Try
            boolRet = False
            If Not TorneRia.publica.oCliDataRow Is Nothing Then
                Dim s1 As String = nr_cfcpfTextBox.Text
                Dim s3 As String = nr_cepTextBox.Text
                Dim sTmp1 As String
                Dim sTmp3 As String
                ' Mask punctuation is removed so the text compares with the stored digits. For
                ' example, "123.456.789-09" becomes "12345678909" and a CEP of "12345-678" becomes
                ' "12345678".
                sTmp1 = s1.Replace(".", "").Replace("-", "").Replace("/", "")
                sTmp3 = s3.Replace("-", "").Replace(".", "")
                With TorneRia.publica.oCliDataRow
                    ' Both sides are trimmed, so padding in a stored column does not count as a
                    ' change. ToString turns a DBNull column into an empty string, so a null
                    ' column matches an empty box. Combo values are compared as returned by
                    ' oPub.GetValuecbo, and the mileage flag as VerMilha's result converted to
                    ' text.
                    If Trim(sTmp1) <> Trim(.Item("CNPJ_CPF").ToString) OrElse _
                    Trim(nr_foneTextBox.Text) <> Trim(.Item("NRO_FONE").ToString) OrElse _
                    Trim(nr_DDDTextBox.Text) <> Trim(.Item("NRO_DDD").ToString) OrElse _
                    Trim(nr_celTextBox.Text) <> Trim(.Item("NRO_CELULAR").ToString) OrElse _
                    Trim(nr_faxTextBox.Text) <> Trim(.Item("NRO_FAX").ToString) OrElse _
                    Trim(sTmp3) <> Trim(.Item("NRO_CEP").ToString) OrElse _
                    Trim(ds_endTextBox.Text) <> Trim(.Item("NOME_LOGRADOURO").ToString) OrElse _
                    Trim(nro_imovelTextBox.Text) <> Trim(.Item("NRO_IMOVEL").ToString) OrElse _
                    Trim(ds_complTextBox.Text) <> Trim(.Item("COMPLEMENTO").ToString) OrElse _
                    Trim(ds_bairTextBox.Text) <> Trim(.Item("BAIRRO").ToString) OrElse _
                    Trim(ds_municTextBox.Text) <> Trim(.Item("MUNICIPIO").ToString) OrElse _
                    Trim(CType(oPub.GetValuecbo(CType(ufComboBox.SelectedItem, String), ""), String)) <> Trim(.Item("DSC_UF").ToString) OrElse _
                    Trim(CType(oPub.GetValuecbo(CType(grupoComboBox.SelectedItem, String), ""), String)) <> Trim(.Item("DSC_GRUPO").ToString) OrElse _
                    Trim(nr_doc2TextBox.Text) <> Trim(.Item("INSC_ESTADUAL").ToString) OrElse _
                    Trim(nr_docTextBox.Text) <> Trim(.Item("NRO_DOCUMENTO").ToString) OrElse _
                    Trim(contatoTextBox.Text) <> Trim(.Item("NOME_CONTATO").ToString) OrElse _
                    Trim(CType(oPub.GetValuecbo(CType(tpDocComboBox.SelectedItem, String), ""), String)) <> Trim(.Item("DSC_TIPO_DOCUMENTO").ToString) OrElse _
                    Trim(CType(oPub.GetValuecbo(CType(setorComboBox.SelectedItem, String), ""), String)) <> Trim(.Item("DSC_SETOR").ToString) OrElse _
                    Trim(CType(oPub.GetValuecbo(CType(tpContComboBox.SelectedItem, String), ""), String)) <> Trim(.Item("DSC_TIPO_CONTATO").ToString) OrElse _
                    Trim(CType(oPub.GetValuecbo(CType(SexoComboBox.SelectedItem, String), ""), String)) <> Trim(.Item("FLAG_SEXO").ToString) OrElse _
                    CType(VerMilha(), String) <> Trim(.Item("FLAG_MILHAGEM").ToString) Then
                        boolRet = True
                        ' Exit Try skips the rest of the block and goes straight to the Return
                        ' with True.
                        Exit Try
                    End If
                    boolRet = False
                End With
            End If
        Catch ex As Exception
            ' After showing the error, the result is forced to False, so a failed comparison reads
            ' as no changes.
            MessageBox.Show(Me, ex.Message, "Erro NeedUpdate", MessageBoxButtons.OK, MessageBoxIcon.Error)
            boolRet = False
        End Try

        Return boolRet
    End Function

#End Region

End Class
