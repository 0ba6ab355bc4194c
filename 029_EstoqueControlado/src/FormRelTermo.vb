' Collects store and pharmacist data on a form and prints either a book opening/closing term or a
' cover report from it. On load, Inicializa fills the UF and book combos, reads the store row
' through Pesquisa, picks a default pharmacist, and stores a snapshot of the store fields in
' _sTabela. On print (button or F7), VerificaDados compares a fresh snapshot with that baseline;
' if they differ, it writes the store fields back to the database, logs the changes and resets the
' baseline. Only then does ImprimiTermo copy the fields into _strRelatorio and open RelTermo or
' RelCapa, chosen by _opcao. Every query goes through Pesquisa, which selects the command by a
' one-letter code.
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports Auxiliares

Public Class FormRelTermo

    ''' <summary>
    ''' Chooses the output. "0" shows RelTermo; "1" shows RelCapa and changes which controls
    ''' Inicializa enables. Any other value makes ImprimiTermo show nothing. It must be set before
    ''' the form loads, because Inicializa reads it.
    ''' </summary>
    Public _opcao As String

    ''' <summary>
    ''' Pesquisa replaces _oComando with a new command on every call, so VerificaDados must set
    ''' CommandText again after any Pesquisa call before it executes anything.
    ''' </summary>
    Private _oAdo As New ADOSeven.GenericSql
    Private _oComando As New Conexao.GenericCommand
    Private _oBrowse As New FormBrowse

    Private _dtAux As New DataTable
    ''' <summary>
    ''' Holds at most one pharmacist row, added by ListaFarmaceutico. The Enter handlers of the
    ''' pharmacist and CRF fields compare against row 0 of this table.
    ''' </summary>
    Private _dtFarmaceutico As New DataTable
    ''' <summary>
    ''' Captured from sCodLoja when the form instance is constructed, so later changes to sCodLoja
    ''' do not affect pharmacist filtering here.
    ''' </summary>
    Private _sLoja As String = sCodLoja
    ''' <summary>
    ''' Filled field by field in ImprimiTermo; VerAno writes sAno into it directly.
    ''' </summary>
    Private _strRelatorio As Relatorios
    Dim bAchou = False
    Private _drFarmaceutico As DataRow
    ''' <summary>
    ''' Store row as last read from the database; VerificaDados uses it as the "from" side of each
    ''' change message.
    ''' </summary>
    Private _drLoja As DataRow

    ''' <summary>
    ''' _sTela is the current screen snapshot and _sTabela the snapshot that matches the database.
    ''' Both are built by VerTela, and a difference between them triggers an update.
    ''' </summary>
    Private _sTela As String = String.Empty
    Private _sTabela As String = String.Empty
    Private _oData As New Auxiliares.Data

    ''' <summary>
    ''' Disabling the button blocks a second run. Because of the Enabled check, the F7 shortcut that
    ''' calls this handler does nothing while the button is disabled. Printing happens only when
    ''' VerificaDados returns True.
    ''' </summary>
    Private Sub btnImpressao_Click(sender As Object, e As EventArgs) Handles btnImpressao.Click
        Try
            If btnImpressao.Enabled Then
                btnImpressao.Enabled = False
                If VerificaDados() Then
                    ImprimiTermo()
                End If
                btnImpressao.Enabled = True
            End If
        Catch ex As Exception
            ' Re-enables the button before rethrowing, so an error does not leave printing locked.
            ' Only the inner message text is carried into the new exception, prefixed with the
            ' method name, as in every handler here.
            btnImpressao.Enabled = True
            Throw New Exception("btnImpressao_Click -" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub btnSair_Click(sender As Object, e As EventArgs) Handles btnSair.Click
        Try
            Sair()
        Catch ex As Exception
            Throw New Exception("btnSair_Click -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When the store query returns no rows, the store fields keep whatever they already held.
    ''' </summary>
    Private Sub DadosLoja()
        Dim dt As New DataTable
        Try
            dt = Pesquisa("E", _sLoja)
            If dt.Rows.Count > 0 Then
                PreencheTermo(dt)
            End If
        Catch ex As Exception
            Throw New Exception("DadosLoja -" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub FormRelatTermos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Inicializa()
        Catch ex As Exception
            Throw New Exception("FormRelatTermos_Load -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Requires a pharmacist name; otherwise nothing is printed and only a warning is shown. The
    ''' date keeps the untrimmed text when objAUX.TestData accepts it, and falls back to today via
    ''' DToC otherwise. Any state other than Abertura checked is printed as ENCERRAMENTO.
    ''' </summary>
    Protected Sub ImprimiTermo()
        Dim reltermo As New RelTermo
        Dim relcapa As New RelCapa
        Dim objData As New Auxiliares.Data

        Try
            If txt_Farmaceutico.Text.Trim <> String.Empty Then
                With _strRelatorio
                    .sEmpresa = txt_Empresa.Text.Trim
                    .sFarmacia = txt_Farmacia.Text.Trim
                    .sFarmaceutico = txt_Farmaceutico.Text.Trim
                    .sCrf = txt_Registro.Text.Trim
                    .sCPF = txt_CPF.Text.Trim
                    .sEndereco = txt_Endereco.Text.Trim
                    .sNumEnd = txt_NumEnd.Text.Trim
                    .sBairro = txt_Bairro.Text.Trim
                    .sCidade = txt_Municipio.Text.Trim
                    .sUF = cb_UF.Text.Trim
                    .sTelefone = txt_Telefone.Text.Trim
                    .sFax = txt_Fax.Text.Trim
                    .sInsEst = txt_InscEst.Text.Trim
                    .sCnpj = txt_CNPJ.Text.Trim
                    .sLivro = cb_Livro.Text.Trim
                    .sNumero = txt_Numero.Text.Trim
                    If objAUX.TestData(txt_Data.Text.Trim) Then
                        .sDta = txt_Data.Text
                    Else
                        .sDta = objData.DToC(Date.Now)
                    End If

                    .sQtdFolhas = txt_QtdFolhas.Text.Trim
                    ' VerTrimestre returns an empty string when the period combo text is none of
                    ' its five values. For option "1", that empty value blocks the cover report
                    ' below.
                    .sPeriodo = VerTrimestre()
                    .sNroLicenca = txt_NroLicenca.Text.Trim
                    If rb_Abertura.Checked = True Then
                        .sTipo = "ABERTURA"
                    Else
                        .sTipo = "ENCERRAMENTO"
                    End If
                    If cb_AntiMicrobiano.Checked Then
                        .sPortaria = "RDC 44/10"
                    Else
                        .sPortaria = "Portaria 344/98"
                    End If

                    Select Case _opcao
                        Case "0"
                            reltermo.str = _strRelatorio
                            reltermo.ShowDialog()
                        Case "1"
                            ' VerAno clears sAno and sets it again only for a numeric year,
                            ' showing its own warning otherwise. With year "abc", the user sees
                            ' "Valor Inválido!" and then "Selecione Período !" from the check
                            ' below.
                            VerAno()
                            If .sAno <> String.Empty AndAlso .sPeriodo <> String.Empty Then
                                relcapa._strRelatorio = _strRelatorio
                                relcapa.ShowDialog()
                            Else
                                MessageBox.Show("Selecione Período !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                    End Select

                End With
            Else
                MessageBox.Show("Preecha o Campo Farmaceutico !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            Throw New Exception("ImprimiTermo -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' ListaUF must run before DadosLoja, because PreencheTermo sets cb_UF.Text or SelectedIndex 0
    ''' and needs the combo already bound. VerTela runs last so the baseline snapshot includes every
    ''' field filled above.
    ''' </summary>
    Protected Sub Inicializa()
        Try
            ListaUF()
            DadosLoja()
            ListaLivro()
            ListaFarmaceutico()

            ' Cover mode turns on the period group (which VerAno requires) and locks the controls
            ' used only by the term.
            If _opcao = "1" Then
                gPeríodo.Enabled = True
                gTipo.Enabled = False
                txt_QtdFolhas.Enabled = False
                txt_Numero.Enabled = False
                cb_AntiMicrobiano.Enabled = False
            End If

            VerTela(_sTabela)
        Catch ex As Exception
            Throw New Exception("Inicializa -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new, column-less DataTable when the code is unknown, the read fails or no rows
    ''' come back, so callers test Rows.Count rather than Nothing. sTipo is passed ByRef but is
    ''' never changed. Each call builds a fresh command on the shared
    ''' GenericCommand.GenericConnection.
    ''' </summary>
    Protected Function Pesquisa(ByRef sTipo As String, Optional ByVal sAux As String = "",
                                Optional sAux2 As String = "") As DataTable
        Dim dt As New DataTable
        Dim bAchou = False
        Try
            Dim dt1 As New DataTable
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            Select Case sTipo
                Case "E"
                    _oComando.CommandText = ClassComandos.PsqLoja(sAux)
                    If _oAdo.GenericReadSql(dt1, _oComando, "Loja", Nothing, True) Then
                        If dt1.Rows.Count > 0 Then
                            bAchou = True
                        End If
                    End If
                Case "F"
                    _oComando.CommandText = ClassComandos.ListaFarmaceutico(sAux, sAux2, False)
                    If _oAdo.GenericReadSql(dt1, _oComando, "Farmaceutico", Nothing, True) Then
                        If dt1.Rows.Count > 0 Then
                            bAchou = True
                        End If
                    End If
                Case "L"
                    _oComando.CommandText = ClassComandos.ListaLivro()
                    If _oAdo.GenericReadSql(dt1, _oComando, "Livro", Nothing, True) Then
                        If dt1.Rows.Count > 0 Then
                            bAchou = True
                        End If
                    End If
                Case "U"
                    _oComando.CommandText = ClassComandos.ListaUF()
                    If _oAdo.GenericReadSql(dt1, _oComando, "UF", Nothing, True) Then
                        If dt1.Rows.Count > 0 Then
                            bAchou = True
                        End If
                    End If
            End Select
            ' dt1 is handed back only when at least one row was read. Otherwise the empty dt
            ' declared above is returned.
            If bAchou Then
                dt = dt1
            End If
        Catch ex As Exception
            Throw New Exception("Pesquisa -" & vbNewLine & ex.Message)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Searches the store's pharmacists with sFarmaceutico as the second filter. One match fills
    ''' the name, CRF and CPF fields directly. Several matches open FormBrowse and use the code it
    ''' returns. It returns False when nothing matches or the chosen code is not found. It sets
    ''' _drFarmaceutico but never _dtFarmaceutico, so later Enter comparisons still use the row from
    ''' ListaFarmaceutico.
    ''' </summary>
    Protected Function PesquisaFarmaceutico(ByRef sFarmaceutico As String) As Boolean
        Try
            _oBrowse = New FormBrowse
            Dim dt As New DataTable
            Dim dr As DataRow() = Nothing
            Dim bEncontrado As Boolean = False

            PesquisaFarmaceutico = False
            dt = Pesquisa("F", _sLoja, sFarmaceutico)

            If dt.Rows.Count > 0 Then
                ' A single row needs no choice; bEncontrado defers the filling to the shared block
                ' after the Else.
                If dt.Rows.Count = 1 Then
                    bEncontrado = True
                Else
                    _oBrowse._dtPesquisa = dt
                    _oBrowse.Size = New Size(450, 200)
                    _oBrowse.Text = "Farmacêutico"
                    _oBrowse._sOpcao = "F"
                    _oBrowse.ShowDialog(Me)
                    sFarmaceutico = String.Empty
                    ' The browse form returns the selected COD_USUARIO_SISTEMA. If nothing is
                    ' chosen, the Select below finds no row and the function stays False.
                    sFarmaceutico = _oBrowse._sResultado
                    dr = Nothing
                    dr = dt.Select("COD_USUARIO_SISTEMA='" & sFarmaceutico & "'")

                    If Not dr Is Nothing AndAlso dr.Length > 0 Then
                        _drFarmaceutico = dr(0)
                        With dr(0)
                            txt_Farmaceutico.Text = .Item("DSC_USUARIO_SISTEMA").ToString
                            txt_Registro.Text = .Item("CRF").ToString
                            txt_CPF.Text = .Item("NRO_CGCPF").ToString
                            PesquisaFarmaceutico = True
                        End With
                    End If
                End If
                If bEncontrado Then
                    With dt.Rows(0)
                        _drFarmaceutico = dt.Rows(0)
                        txt_Farmaceutico.Text = .Item("DSC_USUARIO_SISTEMA").ToString
                        txt_Registro.Text = .Item("CRF").ToString
                        txt_CPF.Text = .Item("NRO_CGCPF").ToString
                        PesquisaFarmaceutico = True
                    End With
                End If
            End If
        Catch ex As Exception
            Throw New Exception("PesquisaFarmaceutico -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses only the first row. The address box shows street and number joined by " - ", for
    ''' example DSC_ENDERECO "Rua A" and NRO_IMOVEL "10" give "Rua A - 10". VerificaDados later cuts
    ''' at " - " to recover the street.
    ''' </summary>
    Protected Sub PreencheTermo(dtTermo As DataTable)
        Try
            _drLoja = dtTermo.Rows(0)
            With dtTermo.Rows(0)
                txt_Empresa.Text = .Item("DSC_RAZAO_SOCIAL").ToString
                txt_Farmacia.Text = .Item("DSC_FANTASIA").ToString
                txt_Endereco.Text = .Item("DSC_ENDERECO").ToString & " - " & .Item("NRO_IMOVEL").ToString
                txt_NumEnd.Text = .Item("NRO_IMOVEL").ToString
                txt_Bairro.Text = .Item("DSC_BAIRRO").ToString
                txt_Municipio.Text = .Item("DSC_MUNICIPIO").ToString
                ' Tests the UF column but displays DSC_UF. When UF is empty, the first combo item
                ' is selected instead.
                If .Item("UF").ToString <> String.Empty Then
                    cb_UF.Text = .Item("DSC_UF").ToString
                Else
                    cb_UF.SelectedIndex = 0
                End If
                ' Always adds the parentheses, so an empty DDD still yields "() " followed by the
                ' number.
                txt_Telefone.Text = "(" & .Item("NRO_DDD").ToString & ") " & .Item("NRO_TELEFONE").ToString
                txt_Fax.Text = "(" & .Item("DDD_FAX").ToString & ") " & .Item("NRO_FAX").ToString
                txt_InscEst.Text = .Item("DSC_INSCRICAO_ESTADUAL").ToString
                txt_CNPJ.Text = .Item("NRO_CNPJ").ToString
                txt_NroLicenca.Text = .Item("NRO_LICENCA").ToString
            End With
        Catch ex As Exception
            Throw New Exception("PreencheTermo -" & vbNewLine & ex.Message)
        End Try

    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Sair -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the period group is enabled. Otherwise _strRelatorio.sAno keeps its previous
    ''' value. sAno ends up non-empty only for a non-blank numeric year.
    ''' </summary>
    Protected Sub VerAno()
        Dim bAchou As Boolean = False
        Try
            If gPeríodo.Enabled Then
                _strRelatorio.sAno = String.Empty
                If Trim(txt_Ano.Text) <> String.Empty Then
                    If Not IsNumeric(Trim(txt_Ano.Text)) Then
                        MessageBox.Show("Valor Inválido!", "Atenção", MessageBoxButtons.OK,
                                        MessageBoxIcon.Exclamation)
                    Else
                        bAchou = True
                    End If
                End If
                If Trim(txt_Ano.Text) = String.Empty Then
                    MessageBox.Show("Preencha o Ano de Exercicio ! ", "Atenção", MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
                Else
                    If bAchou Then
                        _strRelatorio.sAno = txt_Ano.Text.Trim
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("VerAno -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When the screen snapshot equals _sTabela, it returns True with no database work. Otherwise
    ''' it builds a "from → to" message for each differing store field and an AtualizaLoja command,
    ''' executes it, and on success logs the message, resets the baseline and reloads _drLoja.
    ''' Telephone and fax count in the snapshot but are neither compared nor sent, so a phone-only
    ''' edit runs the update with an empty message.
    ''' </summary>
    Private Function VerificaDados() As Boolean
        Dim sMsg As String = New String(String.Empty)
        Try
            VerificaDados = False
            ' Cleared first so that, with no _drLoja, the empty text below makes the method return
            ' True without executing anything.
            _oComando.CommandText = String.Empty
            VerTela(_sTela)
            If _sTela <> _sTabela Then
                If Not _drLoja Is Nothing Then
                    With _drLoja
                        If txt_Empresa.Text <> .Item("DSC_RAZAO_SOCIAL").ToString Then
                            sMsg &= " Razao Social De " & .Item("DSC_RAZAO_SOCIAL").ToString & " Para " & txt_Empresa.Text.Trim & vbNewLine
                        End If

                        If txt_Farmacia.Text <> .Item("DSC_FANTASIA").ToString Then
                            sMsg &= " NOME FAntasia De " & .Item("DSC_FANTASIA").ToString & " Para " & txt_Farmacia.Text.Trim & vbNewLine
                        End If
                        ' Compares the street only when " - " appears after position 0. For "Rua A
                        ' - 10", IndexOf is 5 and the compared street is "Rua A".
                        If txt_Endereco.Text.IndexOf(" - ") > 0 Then
                            If txt_Endereco.Text.Substring(0, txt_Endereco.Text.IndexOf(" - ")) <> .Item("DSC_ENDERECO").ToString Then
                                sMsg &= " Endereco De " & .Item("DSC_ENDERECO").ToString & " Para " & txt_Endereco.Text.Substring(0, txt_Endereco.Text.IndexOf(" - ")) & vbNewLine
                            End If
                        End If
                        If txt_NumEnd.Text <> .Item("NRO_IMOVEL").ToString Then
                            sMsg &= " Numero De " & .Item("NRO_IMOVEL").ToString & " Para " & txt_NumEnd.Text.Trim & vbNewLine
                        End If
                        If txt_Bairro.Text <> .Item("DSC_BAIRRO").ToString Then
                            sMsg &= " Bairro De " & .Item("DSC_BAIRRO").ToString & " Para " & txt_Bairro.Text.Trim & vbNewLine
                        End If
                        If txt_Municipio.Text <> .Item("DSC_MUNICIPIO").ToString Then
                            sMsg &= " Municipio De " & .Item("DSC_MUNICIPIO").ToString & " Para " & txt_Municipio.Text.Trim & vbNewLine
                        End If
                        If cb_UF.Text <> .Item("DSC_UF").ToString Then
                            sMsg &= " UF De " & .Item("DSC_UF").ToString & " Para " & cb_UF.Text.Trim & vbNewLine
                        End If
                        If txt_InscEst.Text <> .Item("DSC_INSCRICAO_ESTADUAL").ToString Then
                            sMsg &= " Inscrição De " & .Item("DSC_INSCRICAO_ESTADUAL").ToString & " Para " & txt_InscEst.Text.Trim & vbNewLine
                        End If
                        If txt_CNPJ.Text <> .Item("NRO_CNPJ").ToString Then
                            sMsg &= " CNPJ De " & .Item("NRO_CNPJ").ToString & " Para " & txt_CNPJ.Text.Trim & vbNewLine
                        End If
                        If txt_NroLicenca.Text <> .Item("NRO_LICENCA").ToString Then
                            sMsg &= " LICENCA De " & .Item("NRO_LICENCA").ToString & " Para " & txt_NroLicenca.Text.Trim & vbNewLine
                        End If
                    End With
                    ' For the update, a missing separator sends the whole address text as the
                    ' street. The number is sent separately from txt_NumEnd.
                    Dim sEndereco As String = txt_Endereco.Text
                    If sEndereco.IndexOf(" - ") >= 0 Then
                        sEndereco = sEndereco.Substring(0, sEndereco.IndexOf(" - "))
                    End If
                    ' The UF goes as cb_UF.SelectedValue, which is the COD_UF bound in ListaUF,
                    ' not the displayed text.
                    _oComando.CommandText = ClassComandos.AtualizaLoja(sCodLoja, txt_Empresa.Text, txt_Farmacia.Text,
                                              sEndereco,
                                              txt_NumEnd.Text, txt_Bairro.Text, txt_Municipio.Text,
                                              cb_UF.SelectedValue, txt_InscEst.Text, txt_CNPJ.Text, txt_NroLicenca.Text)

                End If
                If _oComando.CommandText <> String.Empty Then
                    ' On False, nothing is printed and _sTabela stays old, so the next print
                    ' attempt tries the update again.
                    VerificaDados = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                    If VerificaDados Then
                        Conexao.Util.Registra_Ocor(sMsg, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "V", sCodLoja, sUser, Nothing)
                        ' The new baseline is set before the reload, so the next click skips the
                        ' update unless the screen changes again.
                        _sTabela = _sTela
                        Dim dtLoja As DataTable = Pesquisa("E", sCodLoja)
                        If dtLoja.Rows.Count > 0 Then
                            _drLoja = dtLoja.Rows(0)
                        End If
                    End If
                Else
                    VerificaDados = True
                End If
            Else
                VerificaDados = True
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaDados" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Joins the trimmed store fields without separators, so different splits give the same string.
    ''' For example, Empresa "AB" with Farmacia "C" and Empresa "A" with Farmacia "BC" both give
    ''' "ABC".
    ''' </summary>
    Private Sub VerTela(ByRef sTela As String)
        Try
            sTela = String.Empty
            sTela &= txt_Empresa.Text.Trim
            sTela &= txt_Farmacia.Text.Trim
            sTela &= txt_Endereco.Text.Trim
            sTela &= txt_NumEnd.Text.Trim
            sTela &= txt_Bairro.Text.Trim
            sTela &= txt_Municipio.Text.Trim
            sTela &= cb_UF.Text.Trim
            sTela &= txt_Telefone.Text.Trim
            sTela &= txt_Fax.Text.Trim
            sTela &= txt_InscEst.Text.Trim
            sTela &= txt_CNPJ.Text.Trim
            sTela &= txt_NroLicenca.Text.Trim
        Catch ex As Exception
            Throw New Exception("Erro VerTela" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the period combo text to a single letter code; any other text, including blank, returns
    ''' "".
    ''' </summary>
    Protected Function VerTrimestre() As String
        Dim sPeriodo As String = ""
        Try
            Select Case cb_Periodo.Text
                Case "Primeiro"
                    sPeriodo = "P"
                Case "Segundo"
                    sPeriodo = "S"
                Case "Terceiro"
                    sPeriodo = "T"
                Case "Quarto"
                    sPeriodo = "Q"
                Case "Anual"
                    sPeriodo = "A"
            End Select
            Return sPeriodo
        Catch ex As Exception
            Throw New Exception("VerTrimestre -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads every pharmacist for the store, then keeps the rows whose semicolon-separated
    ''' DSC_LOJAS contains _sLoja. The loop runs once per ";" counted by objSTR.Occurs and compares
    ''' each piece from objSTR.RetString with the store code. The first match is preferred; without
    ''' any match, the first row of the whole result is used.
    ''' </summary>
    Private Sub ListaFarmaceutico()
        Dim sResultado As String = New String(String.Empty)
        Try
            Dim dt As New DataTable
            Dim dt1 As New DataTable
            dt = Pesquisa("F", _sLoja)

            If dt.Rows.Count > 0 Then
                dt1 = dt.Clone
                ' The clone has the query's columns but no rows. Rows.Add below fills columns by
                ' position, so the query's first three columns must be code, name and CRF, in that
                ' order.
                _dtFarmaceutico = dt.Clone
                For i As Integer = 0 To dt.Rows.Count - 1
                    For j As Int32 = 0 To objSTR.Occurs(dt.Rows(i).Item("DSC_LOJAS").ToString, ";") - 1
                        If objSTR.RetString(dt.Rows(i).Item("DSC_LOJAS").ToString, ";", j + 1) = _sLoja Then
                            dt1.ImportRow(dt.Rows(i))
                        End If
                    Next
                Next
                If dt1.Rows.Count > 0 Then
                    With dt1.Rows(0)
                        txt_Farmaceutico.Text = .Item("DSC_USUARIO_SISTEMA").ToString
                        txt_Registro.Text = .Item("CRF").ToString
                        txt_CPF.Text = .Item("NRO_CGCPF").ToString
                        _dtFarmaceutico.Rows.Add(.Item("COD_USUARIO_SISTEMA").ToString,
                                                 .Item("DSC_USUARIO_SISTEMA").ToString, .Item("CRF").ToString)
                    End With
                Else
                    With dt.Rows(0)
                        txt_Farmaceutico.Text = .Item("DSC_USUARIO_SISTEMA").ToString
                        txt_Registro.Text = .Item("CRF").ToString
                        txt_CPF.Text = .Item("NRO_CGCPF").ToString
                        _dtFarmaceutico.Rows.Add(.Item("COD_USUARIO_SISTEMA").ToString,
                                                 .Item("DSC_USUARIO_SISTEMA").ToString, .Item("CRF").ToString)
                    End With
                End If
            End If
            ' _drFarmaceutico points into _dtFarmaceutico here. PesquisaFarmaceutico later
            ' repoints it at a row of its own result.
            If _dtFarmaceutico.Rows.Count > 0 Then
                _drFarmaceutico = _dtFarmaceutico.Rows(0)
            End If

        Catch ex As Exception
            Throw New Exception("DadosLoja -" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub ListaLivro()
        Dim dt As New DataTable
        Try
            ' Binds only when the combo is empty, so a second Inicializa call does not rebind or
            ' reset the selection.
            If cb_Livro.Items.Count = 0 Then
                dt = Pesquisa("L")
                If dt.Rows.Count > 0 Then
                    cb_Livro.DataSource = dt
                    cb_Livro.DisplayMember = dt.Columns("DSC_TIPO_LIVRO").ToString
                    cb_Livro.ValueMember = dt.Columns("COD_TIPO_LIVRO").ToString
                    cb_Livro.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            Throw New Exception("ListaLivro -" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub ListaUF()
        Dim dt As New DataTable
        Try
            ' Same guard as ListaLivro. DisplayMember is ESTADO, while PreencheTermo sets the text
            ' from DSC_UF, so the two values must match for the store's state to be selected.
            If cb_UF.Items.Count = 0 Then
                dt = Pesquisa("U")
                If dt.Rows.Count > 0 Then
                    cb_UF.DataSource = dt
                    cb_UF.DisplayMember = dt.Columns("ESTADO").ToString
                    cb_UF.ValueMember = dt.Columns("COD_UF").ToString
                    cb_UF.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            Throw New Exception("ListaUF -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus around a fixed cycle, with TXT_NUMERO wrapping back to TXT_EMPRESA. The
    ''' control is found by its upper-cased Name through late binding. The pharmacist and CRF boxes
    ''' are not in the Handles list; their own handlers move focus instead.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_UF.KeyDown,
                txt_Empresa.KeyDown, txt_Farmacia.KeyDown, txt_Telefone.KeyDown, cb_Livro.KeyDown, txt_Fax.KeyDown,
                txt_InscEst.KeyDown, txt_CNPJ.KeyDown, txt_NroLicenca.KeyDown, txt_QtdFolhas.KeyDown,
                 txt_Data.KeyDown, txt_Numero.KeyDown, txt_Endereco.KeyDown, txt_NumEnd.KeyDown, txt_Bairro.KeyDown,
                 txt_Municipio.KeyDown, txt_CPF.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Select Case sender.name.ToString.ToUpper
                    Case "TXT_EMPRESA"
                        txt_Farmacia.Focus()
                        txt_Farmacia.Select()
                    Case "TXT_FARMACIA"
                        txt_Farmaceutico.Focus()
                        txt_Farmaceutico.Select()
                    Case "TXT_FARMACEUTICO"
                        txt_Registro.Focus()
                        txt_Registro.Select()
                    Case "TXT_REGISTRO"
                        txt_CPF.Focus()
                        txt_CPF.Select()
                    Case "TXT_CPF"
                        txt_Endereco.Focus()
                        txt_Endereco.Select()
                    Case "TXT_ENDERECO"
                        txt_NumEnd.Focus()
                        txt_NumEnd.Select()
                    Case "TXT_NUMEND"
                        txt_Bairro.Focus()
                        txt_Bairro.Select()
                    Case "TXT_BAIRRO"
                        txt_Municipio.Focus()
                        txt_Municipio.Select()
                    Case "TXT_MUNICIPIO"
                        cb_UF.Focus()
                        cb_UF.Select()
                    Case "CB_UF"
                        txt_Telefone.Focus()
                        txt_Telefone.Select()
                    Case "TXT_TELEFONE"
                        cb_Livro.Focus()
                        cb_Livro.Select()
                    Case "CB_LIVRO"
                        txt_Fax.Focus()
                        txt_Fax.Select()
                    Case "TXT_FAX"
                        txt_InscEst.Focus()
                        txt_InscEst.Select()
                    Case "TXT_INSCEST"
                        txt_CNPJ.Focus()
                        txt_CNPJ.Select()
                    Case "TXT_CNPJ"
                        txt_NroLicenca.Focus()
                        txt_NroLicenca.Select()
                    Case "TXT_NROLICENCA"
                        txt_QtdFolhas.Focus()
                        txt_QtdFolhas.Select()
                    Case "TXT_QTDFOLHAS"
                        txt_Data.Focus()
                        txt_Data.Select()
                    Case "TXT_DATA"
                        txt_Numero.Focus()
                        txt_Numero.Select()
                    Case "TXT_NUMERO"
                        txt_Empresa.Focus()
                        txt_Empresa.Select()
                End Select
            End If
        Catch ex As Exception
            Throw New Exception("Enter_KeyDown -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' F7 runs the print handler, so it follows the same Enabled guard; F9 and Escape both close
    ''' the form.
    ''' </summary>
    Private Sub FormRelatTermos_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.F7
                    btnImpressao_Click(sender, New System.EventArgs)
                Case Keys.F9
                    btnSair_Click(sender, New System.EventArgs)
                Case Keys.Escape
                    Sair()
            End Select
        Catch ex As Exception
            Throw New Exception("FormRelatTermos_KeyDown -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enter searches when the name is blank, differs from the loaded pharmacist's name, or no
    ''' pharmacist was loaded. If the search fails, answering No clears the box and Yes keeps the
    ''' typed text. Focus moves on to the CRF box only when no search was needed.
    ''' </summary>
    Private Sub txt_Farmaceutico_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Farmaceutico.KeyDown
        Dim bPesquisa As Boolean = False

        Try
            Select Case e.KeyData
                Case Keys.Enter
                    If Trim(txt_Farmaceutico.Text) = String.Empty Then
                        bPesquisa = True
                    Else
                        If _dtFarmaceutico.Rows.Count > 0 Then
                            If (_dtFarmaceutico.Rows(0).Item("DSC_USUARIO_SISTEMA").ToString <> Trim(txt_Farmaceutico.Text)) Then
                                bPesquisa = True
                            End If
                        ElseIf _dtFarmaceutico.Rows.Count = 0 Then
                            bPesquisa = True
                        End If
                    End If
                    If bPesquisa Then
                        If Not PesquisaFarmaceutico(txt_Farmaceutico.Text.Trim) Then
                            If MessageBox.Show("Farmacêutico Não Localizado, Manter ? ",
                                               "Atenção", MessageBoxButtons.YesNo,
                                               MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Else
                                txt_Farmaceutico.Text = String.Empty
                            End If
                        End If
                    End If
                    If Not bPesquisa Then
                        txt_Registro.Select()
                    End If
                Case Keys.Escape
                    ' Marking Escape as handled keeps the key inside this box.
                    e.Handled = True
            End Select
        Catch ex As Exception
            Throw New Exception("txt_Farmaceutico_KeyDown -" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors the pharmacist handler, but compares the CRF column and passes the typed CRF as the
    ''' search filter. Focus moves to CPF only when the CRF matches the loaded row.
    ''' </summary>
    Private Sub txt_Registro_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Registro.KeyDown
        Dim bPesquisa As Boolean = False
        Try
            Select Case e.KeyData
                Case Keys.Enter
                    If Trim(txt_Registro.Text) = String.Empty Then
                        bPesquisa = True
                    Else
                        If _dtFarmaceutico.Rows.Count > 0 Then
                            If _dtFarmaceutico.Rows(0).Item("CRF").ToString <> Trim(txt_Registro.Text) Then
                                bPesquisa = True
                            End If
                        ElseIf _dtFarmaceutico.Rows.Count = 0 Then
                            bPesquisa = True
                        End If

                    End If
                    If bPesquisa Then
                        If Not PesquisaFarmaceutico(txt_Registro.Text.Trim) Then
                            If MessageBox.Show("CRF Não Localizado, Manter ? ", "Atenção", MessageBoxButtons.YesNo,
                                               MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Else
                                txt_Registro.Text = String.Empty
                            End If
                        End If
                    End If
                    If Not bPesquisa Then
                        txt_CPF.Select()
                    End If

                Case Keys.Escape
                    e.Handled = True
            End Select
        Catch ex As Exception
            Throw New Exception("txt_Registro_KeyDown -" & vbNewLine & ex.Message)
        End Try
    End Sub


End Class
