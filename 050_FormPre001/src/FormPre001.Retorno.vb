' Converts one page of a JSON price response into fixed-position text lines, and lets the user
' pick records for registration. VerRetorno extracts the "data" part with DesmontaJson, writes it
' to the XML path and reloads it into a DataSet. For each returned row it walks the layout rows in
' dtCampos, builds each field's text from a response column and places it into the line through
' AdicionaLinha. Lines are appended to the text file, so calls for successive pages accumulate in
' one file. Visualizar shows dtAtivo for selection, copies the checked rows into dtRegistro and
' hands them to price, group or promotion processing. Both report through the shared _oMsg window.
Imports System.Text
Imports System.IO

Partial Public Class FormPre001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the page was parsed and its lines written. It returns False when
    ''' DesmontaJson yields nothing, when the response carries an error message, or when the first
    ''' table has no rows; the last two cases show a dialog first. Any exception is rethrown with
    ''' the method name prefixed. dtCampos must supply DSC_CAMPO, NUM_TAMANHO, NUM_INICIO,
    ''' NUM_FINAL, QTA_CASAS, FLAG_DECIMAL and PER_ALIQUOTA.
    ''' </summary>
    Private Function VerRetorno(sPathXml As String, sPathTxt As String, sbRetorno As StringBuilder, iPagina As Integer, dtCampos As DataTable, sDebug As String) As Boolean
        Dim bRet As Boolean
        ' A single writer variable is reused for the debug dump, the XML file and the text output,
        ' so the Finally block can close whichever one an exception left open.
        Dim sw As StreamWriter = Nothing
        Dim sData As String = New String(String.Empty)
        Dim sLinha As String = New String(String.Empty)
        Dim sValor As String = New String(String.Empty)
        Dim sMenssagem As String = New String(String.Empty)
        Dim sCampoPreco As String = New String(String.Empty)
        Dim iNumInicio As Integer = Nothing
        Dim iNumTamanho As Integer = Nothing
        Dim iNumFinal As Integer = Nothing
        Dim iPosiInicial As Integer = Nothing
        Dim dPerAliquota As Decimal
        Dim dsXml As DataSet = New DataSet

        Try
            bRet = True
            _oMsg.lblMSG.Text = "Lendo Retorno Pagina " & iPagina & "!"
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            ' The XML path's folder also holds the debug dump, so it must exist before anything is
            ' written there.
            If Not Directory.Exists(Path.GetDirectoryName(sPathXml)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(sPathXml))
            End If
            ' Debug mode "S" (any case) saves the raw response for this page beside the XML file,
            ' one file per page number.
            If sDebug.ToUpper = "S" Then
                If File.Exists(Path.GetDirectoryName(sPathXml) + "\abcfarma" & iPagina & ".jso") Then
                    File.Delete(Path.GetDirectoryName(sPathXml) + "\abcfarma" & iPagina & ".jso")
                End If
                sw = New StreamWriter(New FileStream(Path.GetDirectoryName(sPathXml) + "\abcfarma" & iPagina & ".jso", FileMode.Create), Encoding.Default)
                sw.WriteLine(sbRetorno.ToString)
                sw.Close()
            End If

            _oMsg.lblMSG.Text = "Lendo Retorno " & iPagina & "!"
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            'Filtra apenas a informação data que é onde consta:
            'Base de cálculo / ICMS Retido / Preço de Fábrica / Preço Máximo Consumidor / Substituição Tributária
            'Gera uma string que vai ser utilizada para Criar um XML no Dataset.
            sData = Auxiliares.Publicas.objAUX.DesmontaJson(sbRetorno, "data")
            ' An empty result from DesmontaJson skips all file work and returns False without a
            ' message.
            If sData <> String.Empty Then
                If Not Directory.Exists(Path.GetDirectoryName(sPathXml)) Then
                    Directory.CreateDirectory(Path.GetDirectoryName(sPathXml))
                End If
                If File.Exists(sPathXml) Then
                    File.Delete(sPathXml)
                End If
                'Cria XML
                sw = New StreamWriter(New FileStream(sPathXml, FileMode.Create), Encoding.UTF8)
                sw.WriteLine(sData)
                sw.Close()
                'Carrega XML
                dsXml.ReadXml(sPathXml)
                ' Errors are detected in the raw response text, not in the DataSet. When the error
                ' object produced a row, its error_code and error_message columns fill the dialog;
                ' otherwise a generic communication message is used.
                If sbRetorno.ToString.IndexOf("error_message"":""") >= 0 Then
                    If dsXml.Tables.Item(0).Rows.Count > 0 Then
                        sMenssagem = "Código de Erro: " & vbNewLine & dsXml.Tables(0).Rows(0)("error_code").ToString & vbNewLine & vbNewLine & "Menssagem: " & vbNewLine & dsXml.Tables(0).Rows(0)("error_message").ToString & vbNewLine
                    Else
                        sMenssagem = "Erro na Comunicação Com a ABCFARMA!"
                    End If
                    ' The progress window is closed before the modal error box so the box is not
                    ' hidden behind it.
                    Auxiliares.Auxiliar.FechaShow(_oMsg)
                    MessageBox.Show(Me, sMenssagem, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    bRet = False
                Else
                    If dsXml.Tables.Item(0).Rows.Count > 0 Then
                        _oMsg.lblMSG.Text = "Verificando Pagina " & iPagina & "!"
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()
                        ' Append keeps the lines written by earlier pages; only the first page
                        ' creates the file.
                        If File.Exists(sPathTxt) Then
                            sw = New StreamWriter(New FileStream(sPathTxt, FileMode.Append), Encoding.Default)
                        Else
                            sw = New StreamWriter(New FileStream(sPathTxt, FileMode.Create), Encoding.Default)
                        End If
                        ' Each row of the first table is one product; each produces at most one
                        ' output line.
                        For i As Integer = 0 To dsXml.Tables.Item(0).Rows.Count - 1
                            _oMsg.lblMSG.Text = "Linha " & i + 1 & " de " & dsXml.Tables.Item(0).Rows.Count
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()
                            With dsXml.Tables.Item(0).Rows(i)
                                sLinha = String.Empty
                                ' Fields are processed in dtCampos row order, and each one is
                                ' placed into sLinha independently at its configured start and
                                ' end.
                                For x As Integer = 0 To dtCampos.Rows.Count - 1
                                    sValor = String.Empty
                                    Select Case dtCampos.Rows(x)("DSC_CAMPO").ToString
                                        Case "CÓDIGO DO FABRICANTE"
                                            If dsXml.Tables.Item(0).Columns.IndexOf("ID_FABRICANTE") >= 0 Then
                                                sValor = .Item("ID_FABRICANTE").ToString.ToUpper
                                            End If
                                            ' A product without a manufacturer code is dropped
                                            ' entirely. The line is cleared and the field loop is
                                            ' left, so fields already placed are discarded too and
                                            ' the empty line is not written. Example:
                                            ' ID_FABRICANTE "45" with NUM_TAMANHO 5 is left-padded
                                            ' with "0" to five characters.
                                            If sValor.Trim = String.Empty Then
                                                sLinha = String.Empty
                                                Exit For
                                            Else
                                                If (dtCampos.Rows(x)("NUM_TAMANHO") > 0) AndAlso (dtCampos.Rows(x)("NUM_TAMANHO") > sValor.Length) Then
                                                    sValor = Auxiliares.Publicas.objSTR.PadL(sValor, dtCampos.Rows(x)("NUM_TAMANHO"), "0"c)
                                                End If
                                            End If
                                        Case "CÓDIGO DO PRODUTO"
                                            If dsXml.Tables.Item(0).Columns.IndexOf("EAN") >= 0 Then
                                                sValor = .Item("EAN").ToString
                                            End If
                                        Case "CÓDIGO LINHA"
                                            If dsXml.Tables.Item(0).Columns.IndexOf("ID_TIPO_PRODUTO") >= 0 Then
                                                sValor = .Item("ID_TIPO_PRODUTO").ToString.ToUpper
                                            End If
                                        Case "DESCRIÇÃO DA LINHA"
                                            If dsXml.Tables.Item(0).Columns.IndexOf("DESCRICAO_TIPO_PRODUTO") >= 0 Then
                                                sValor = .Item("DESCRICAO_TIPO_PRODUTO").ToString.ToUpper
                                            End If
                                        Case "DESCRIÇÃO DO PRODUTO"
                                            If dsXml.Tables.Item(0).Columns.IndexOf("NOME") >= 0 Then
                                                ' Name and description are joined with a space. When
                                                ' only NOME exists the result keeps a trailing
                                                ' space.
                                                sValor = .Item("NOME").ToString.ToUpper & " "
                                            End If
                                            If dsXml.Tables.Item(0).Columns.IndexOf("DESCRICAO") >= 0 Then
                                                sValor = sValor & .Item("DESCRICAO").ToString.ToUpper
                                            End If
                                        Case "DESCRIÇÃO FABRICANTE"
                                            If dsXml.Tables.Item(0).Columns.IndexOf("NOME_FABRICANTE") >= 0 Then
                                                sValor = .Item("NOME_FABRICANTE").ToString.ToUpper
                                            End If
                                        Case "EMBALAGEM"
                                            If dsXml.Tables.Item(0).Columns.IndexOf("QTD_EMBALAGEM") >= 0 Then
                                                sValor = .Item("QTD_EMBALAGEM").ToString
                                                ' FormatDec formats to QTA_CASAS places, and commas
                                                ' become dots so the next step sees one separator.
                                                ' FLAG_DECIMAL "N" strips it (implied decimals), "V"
                                                ' turns it into a comma and "P" keeps the dot.
                                                ' Example: if the formatted text is "12,50", the
                                                ' outputs are "1250", "12,50" and "12.50".
                                                sValor = Auxiliares.Publicas.objAUX.FormatDec(Val(sValor), dtCampos.Rows(x)("QTA_CASAS"), True).Replace(",", ".")
                                                Select Case dtCampos.Rows(x)("FLAG_DECIMAL").ToString.ToUpper
                                                    Case "N"
                                                        sValor = sValor.Replace(".", "")
                                                    Case "V"
                                                        sValor = sValor.Replace(".", ",")
                                                    Case "P"
                                                End Select
                                            Else
                                                ' When the response has no QTD_EMBALAGEM column, a
                                                ' fixed default is formatted, and FLAG_DECIMAL is
                                                ' not applied to it.
                                                sValor = Auxiliares.Publicas.objAUX.FormatDec(Val("0,10"), dtCampos.Rows(x)("QTA_CASAS"), True).Replace(",", ".")
                                            End If
                                        Case "GRUPO DO PRODUTO"
                                            If dsXml.Tables.Item(0).Columns.IndexOf("DESCRICAO_LISTA") >= 0 Then
                                                sValor = .Item("DESCRICAO_LISTA").ToString.ToUpper
                                            End If
                                            ' Any value other than the two list names, including
                                            ' an absent column, is written as "N".
                                            If sValor.ToUpper = "LISTA NEGATIVA" Then
                                                sValor = "-"
                                            ElseIf sValor.ToUpper = "LISTA POSITIVA" Then
                                                sValor = "+"
                                            Else
                                                sValor = "N"
                                            End If
                                        Case "STATUS DO PRODUTO"
                                            ' Every product is written with status "A"; nothing in
                                            ' the response changes it.
                                            sValor = "A"
                                        Case "SUBSTÂNCIA"
                                            If dsXml.Tables.Item(0).Columns.IndexOf("COMPOSICAO") >= 0 Then
                                                sValor = .Item("COMPOSICAO").ToString.ToUpper
                                            End If
                                        Case "VALOR DE COMPRA"
                                            ' The response holds one purchase-price column per
                                            ' rate, named PF_ plus the rate. AndAlso keeps the row
                                            ' lookup from running when ID_TIPO_PRODUTO is absent.
                                            ' Type "G" products for a company whose UF is SP or MG
                                            ' always use PF_12, ignoring the configured
                                            ' PER_ALIQUOTA.
                                            If (dsXml.Tables.Item(0).Columns.IndexOf("ID_TIPO_PRODUTO") >= 0) AndAlso _
                                               (dsXml.Tables.Item(0).Rows(i).Item("ID_TIPO_PRODUTO").ToString.ToUpper = "G") AndAlso _
                                               ((Auxiliares.Publicas.drEmpresa("UF") = "SP") OrElse (Auxiliares.Publicas.drEmpresa("UF") = "MG")) Then
                                                sCampoPreco = "PF_12"
                                                dPerAliquota = 0
                                            Else
                                                ' The column name takes PER_ALIQUOTA formatted with
                                                ' no decimals. The remainder, the rate minus that
                                                ' whole-number text, decides whether a decimal
                                                ' suffix is added.
                                                sCampoPreco = "PF_" & Auxiliares.Publicas.objAUX.FormatDec(dtCampos.Rows(x)("PER_ALIQUOTA"), 0, True)
                                                dPerAliquota = dtCampos.Rows(x)("PER_ALIQUOTA") - Convert.ToInt32(Auxiliares.Publicas.objAUX.FormatDec(dtCampos.Rows(x)("PER_ALIQUOTA"), 0, True))
                                            End If
                                            ' A nonzero remainder is multiplied by 10 and appended
                                            ' after another underscore. Example: a remainder of
                                            ' 0.5 adds "_" plus FormatDec(5, 0), giving a name
                                            ' such as PF_<whole>_5.
                                            If dPerAliquota <> 0 Then sCampoPreco = sCampoPreco & "_" & Auxiliares.Publicas.objAUX.FormatDec(dPerAliquota * 10, 0, True)
                                            ' If no column matches the derived name, sValor stays
                                            ' empty and the field is placed blank.
                                            If dsXml.Tables.Item(0).Columns.IndexOf(sCampoPreco) >= 0 Then
                                                sValor = .Item(sCampoPreco).ToString
                                                sValor = Auxiliares.Publicas.objAUX.FormatDec(Val(sValor), dtCampos.Rows(x)("QTA_CASAS"), True).Replace(",", ".")
                                                Select Case dtCampos.Rows(x)("FLAG_DECIMAL").ToString.ToUpper
                                                    Case "N"
                                                        sValor = sValor.Replace(".", "")
                                                    Case "V"
                                                        sValor = sValor.Replace(".", ",")
                                                End Select
                                            End If
                                        Case "VALOR DE VENDA"
                                            ' The sale price follows the same column-naming rule
                                            ' as the purchase price, using the PMC_ prefix and the
                                            ' PMC_12 override.
                                            If (dsXml.Tables.Item(0).Columns.IndexOf("ID_TIPO_PRODUTO") >= 0) AndAlso _
                                               (dsXml.Tables.Item(0).Rows(i).Item("ID_TIPO_PRODUTO").ToString.ToUpper = "G") AndAlso _
                                               ((Auxiliares.Publicas.drEmpresa("UF") = "SP") OrElse (Auxiliares.Publicas.drEmpresa("UF") = "MG")) Then
                                                sCampoPreco = "PMC_12"
                                                dPerAliquota = 0
                                            Else
                                                sCampoPreco = "PMC_" & Auxiliares.Publicas.objAUX.FormatDec(dtCampos.Rows(x)("PER_ALIQUOTA"), 0, True)
                                                dPerAliquota = dtCampos.Rows(x)("PER_ALIQUOTA") - Convert.ToInt32(Auxiliares.Publicas.objAUX.FormatDec(dtCampos.Rows(x)("PER_ALIQUOTA"), 0, True))
                                            End If
                                            If dPerAliquota <> 0 Then sCampoPreco = sCampoPreco & "_" & Auxiliares.Publicas.objAUX.FormatDec(dPerAliquota * 10, 0, True)
                                            If dsXml.Tables.Item(0).Columns.IndexOf(sCampoPreco) >= 0 Then
                                                sValor = .Item(sCampoPreco).ToString
                                                sValor = Auxiliares.Publicas.objAUX.FormatDec(Val(sValor), dtCampos.Rows(x)("QTA_CASAS"), True).Replace(",", ".")
                                                Select Case dtCampos.Rows(x)("FLAG_DECIMAL").ToString.ToUpper
                                                    Case "N"
                                                        sValor = sValor.Replace(".", "")
                                                    Case "V"
                                                        sValor = sValor.Replace(".", ",")
                                                End Select
                                            End If
                                    End Select

                                    ' The position variables are reset for every field, so the
                                    ' split loop below always starts slicing the value at offset
                                    ' 0.
                                    iNumInicio = 0
                                    iNumFinal = 0
                                    iNumTamanho = 0
                                    iPosiInicial = 0
                                    ' A ";" in NUM_TAMANHO means the value is split into
                                    ' consecutive pieces, each written at its own position.
                                    ' NUM_INICIO and NUM_FINAL must then hold the same number of
                                    ' ";"-separated entries.
                                    If dtCampos.Rows(x)("NUM_TAMANHO").ToString.IndexOf(";") >= 0 Then
                                        'VAI SEPARAR O TAMANHO PROQUE SERA GRAVADO DUAS VEZES
                                        'EM DOIS LUGARES DIFERENTES
                                        For TamGrav As Integer = 1 To Auxiliares.Publicas.objSTR.Occurs(dtCampos.Rows(x)("NUM_TAMANHO").ToString, ";")
                                            iNumInicio = Convert.ToInt32(Auxiliares.Publicas.objSTR.RetString(dtCampos.Rows(x)("NUM_INICIO"), ";", TamGrav))
                                            iNumFinal = Convert.ToInt32(Auxiliares.Publicas.objSTR.RetString(dtCampos.Rows(x)("NUM_FINAL"), ";", TamGrav))
                                            iNumTamanho = Convert.ToInt32(Auxiliares.Publicas.objSTR.RetString(dtCampos.Rows(x)("NUM_TAMANHO"), ";", TamGrav))
                                            ' A value shorter than the current slice end is
                                            ' extended with PadL filler, so Substring cannot run
                                            ' past the end of the string.
                                            If sValor.Length < iPosiInicial + iNumTamanho Then
                                                sValor = sValor & Auxiliares.Publicas.objSTR.PadL(" ", iPosiInicial + iNumTamanho - sValor.Length, "")
                                            End If
                                            ' AdicionaLinha gets the slice with its start, end and
                                            ' size plus the line under construction, where the
                                            ' piece is placed.
                                            AdicionaLinha(iNumInicio, iNumFinal, iNumTamanho, sValor.Substring(iPosiInicial, iNumTamanho), sLinha)
                                            iPosiInicial = iPosiInicial + iNumTamanho
                                        Next
                                    Else
                                        iNumTamanho = dtCampos.Rows(x)("NUM_TAMANHO")
                                        iNumInicio = dtCampos.Rows(x)("NUM_INICIO")
                                        iNumFinal = dtCampos.Rows(x)("NUM_FINAL")
                                        ' A single-position field passes the whole value. Any
                                        ' length adjustment for it is left to AdicionaLinha.
                                        AdicionaLinha(iNumInicio, iNumFinal, iNumTamanho, sValor, sLinha)
                                    End If
                                Next
                                ' Lines cleared by the manufacturer-code rule are skipped, so the
                                ' file holds only products that have a manufacturer.
                                If sLinha <> String.Empty Then
                                    sw.WriteLine(sLinha)
                                End If
                            End With
                        Next
                        sw.Close()
                        ' The intermediate XML is removed only when sDebug is exactly "N". Any
                        ' other value, including lowercase, keeps it for inspection.
                        If sDebug = "N" Then File.Delete(sPathXml)
                    Else
                        ' A successful response whose first table has no rows is reported with
                        ' this warning, and the page returns False.
                        MessageBox.Show(Me, "Não Existe Layout Configurado Para Esse Fornecedor!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        bRet = False
                    End If
                End If
            Else
                bRet = False
            End If

        Catch ex As Exception
            ' Only the message text of the original exception is kept in the new one.
            Throw New Exception("Erro VerRetorno" & vbNewLine & ex.Message)
        Finally
            ' Close on a StreamWriter that is already closed has no effect, so this is harmless
            ' after the normal closes above.
            If Not sw Is Nothing Then sw.Close()
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Lets the user choose records from dtAtivo, then processes the chosen ones. The selection
    ''' always replaces dtRegistro's contents. Errors are shown in a dialog instead of being
    ''' rethrown, so callers cannot tell whether processing happened.
    ''' </summary>
    Private Sub Visualizar(ByRef dtCampos As DataTable, ByRef dtRegistro As DataTable, ByRef dtAtivo As DataTable, ByRef dtInativo As DataTable, bPreco As Boolean, sTpReg As String, bGrupo As Boolean, sTipo As String)
        Dim oFrmVisualiza As FormVisualiza = New FormVisualiza
        Dim drCadastra() As DataRow = Nothing

        Try
            dtRegistro.Rows.Clear()
            ' The dialog is modal, so the grids read below hold the user's final selection once
            ' ShowDialog returns.
            oFrmVisualiza._dtRegistro = dtAtivo
            oFrmVisualiza.ShowDialog(Me)
            If Not oFrmVisualiza.dgResult Is Nothing Then
                If oFrmVisualiza.dgResult.RowCount > 0 Then
                    For i As Integer = 0 To oFrmVisualiza.dgResult.RowCount - 1
                        ' The checkbox is read from DadosDataGridView but the values from dgResult
                        ' at the same index i, so both grids must list rows in the same order.
                        If oFrmVisualiza.DadosDataGridView.Rows(i).Cells("SELECIONA").Value Then
                            dtRegistro.Rows.Add()
                            ' The loop stops one short of the last grid column, so dtRegistro's
                            ' columns must match the grid's other columns in position and count.
                            For iCont As Integer = 0 To oFrmVisualiza.dgResult.Columns.Count - 2
                                dtRegistro.Rows(dtRegistro.Rows.Count - 1).Item(iCont) = oFrmVisualiza.dgResult.Rows(i).Cells(iCont).Value
                            Next
                        End If
                    Next
                End If
            End If
            ' Nothing is processed when no row was checked. Otherwise the progress window is
            ' closed before the work and its result dialogs.
            If dtRegistro.Rows.Count > 0 Then
                Auxiliares.Auxiliar.FechaShow(_oMsg)
                If bPreco Then
                    If Not bGrupo Then
                        ' Price processing uses only the layout rows whose FLAG_REGISTRO equals
                        ' sTpReg, ordered by DSC_TABELA.
                        drCadastra = dtCampos.Select("FLAG_REGISTRO='" & sTpReg & "'", "DSC_TABELA")
                        ' _sTempo is built around the call so the dialog shows the start and end
                        ' times of the price run.
                        _sTempo = "Inicio " & Date.Now & " Ate "
                        MontaPreco(drCadastra)
                        _sTempo &= Date.Now
                        MessageBox.Show(_sTempo, "Duração", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' The shared command's text is cleared before group registration, so that
                        ' run does not start from text left by earlier commands.
                        _oComando.CommandText = String.Empty
                        CadastraGrupo(dtRegistro)
                    End If
                Else
                    _sTempo = "Inicio " & Date.Now & " Ate "
                    ' The promotion path works from the form-level header and body tables, not
                    ' from the rows just selected into dtRegistro.
                    MontaPromocao(_dtCabecalho, _dtCorpo, dtCampos)
                    _sTempo &= Date.Now
                    MessageBox.Show(_sTempo, "Duração", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Any failure in selection or processing ends here as a dialog, and the method returns
            ' normally.
            MessageBox.Show(Me, ex.Message, "Erro Visualiza", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
