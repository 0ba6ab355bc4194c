' Offers a store-scoped menu of catalog, print and inventory actions. From the catalog path it
' builds product SQL from a selection wizard and either hands it to a report form or turns the
' query result into a fixed-width text file. On load the form reads configuration, optionally
' picks one store and swaps the shared store code, then hides itself behind a four-choice message
' box. The catalog choice builds _sSelecao through SelecaoProd and fills an eight-row grid; Enter
' on a row opens FormCat002 or, for the last row, runs GeraArquivoDAT, which picks a builder
' method by the configured external-file type and writes the result with CriaEGrava. The command,
' ADO helper and progress alert fields are shared by every step, and closing the form restores the
' shared store code saved during load.
Imports System.IO
Imports System.Text
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.clsWin32
Imports Conexao
Imports Almevik
Imports Almevik.ProPublicas

Public Class FormCat001

    ''' <summary>
    ''' Member order matches the row order added in Preenche, so a grid row index can be compared
    ''' directly with these values; for example row 7, the last row, equals Arquivo_Texto.
    ''' Reordering or adding members without changing Preenche in step changes what the Enter
    ''' handler does for each row.
    ''' </summary>
    Public Enum Selecao
        Normal_Com_Quantidade
        Normal_Sem_Quantidade
        Colunas_Normal_Com_Quantidade
        Colunas_Normal_Sem_Quantidade
        Registro_Normal_Compra
        Registro_Normal_Custo
        Quantidades_Lotes
        Arquivo_Texto
    End Enum

    ''' <summary>
    ''' Passed unchanged to FormCat002, FormInv001 and FormImprimi; nothing in this class assigns
    ''' it, so it holds whatever the caller set before showing the form.
    ''' </summary>
    Public _bFechaInv As Boolean
    ''' <summary>
    ''' SQL text produced by SelecaoProd during Catalogo; GeraArquivoDAT runs it as the product
    ''' query and the Enter handler forwards it to FormCat002, so it has to be built before the grid
    ''' is used.
    ''' </summary>
    Dim _sSelecao As String = String.Empty
    ''' <summary>
    ''' Holds one generated SQL fragment per wizard row in SelecaoProd before it is appended to the
    ''' caller's string.
    ''' </summary>
    Dim _sAux As String = String.Empty
    Dim _sCodLoja As String = String.Empty
    ''' <summary>
    ''' Keeps the shared store code as it was before Load overwrote it on the multistore path;
    ''' FormClosing restores it only when this is non-empty.
    ''' </summary>
    Dim _sCodAux As String = String.Empty
    ''' <summary>
    ''' One command object reused for the product query, the tax lookups and the monthly movement
    ''' query; each use replaces CommandText and clears Parameters first, so parameters from an
    ''' earlier query do not carry into the next.
    ''' </summary>
    Dim _oComando As New GenericCommand()
    Dim _oAdo As New Conexao.ADOSeven.GenericSql()
    ''' <summary>
    ''' Progress alert shared between GeraArquivoDAT and the builder methods; each builder assigns a
    ''' new instance, so after a builder returns this field refers to the builder's alert rather
    ''' than the one GeraArquivoDAT first showed.
    ''' </summary>
    Dim _oMsg As New FrmShowAlert()
    Dim _oData As New Auxiliares.Data()
    ''' <summary>
    ''' True when the Descricao Tecnica setting read in Load is S in either case; forwarded to
    ''' FormCat002 and FormImprimi.
    ''' </summary>
    Dim _bTecnica As Boolean
    ''' <summary>
    ''' Criteria structure handed to StringConexao.SelectSelecao; rebuilt for each wizard row in
    ''' SelecaoProd.
    ''' </summary>
    Dim _strSelecao As ProPublicas.PadraoSelecao
    ''' <summary>
    ''' Selection wizard; Catalogo replaces it with a fresh instance before each use, and
    ''' SelecaoProd reads bTodos and dtSel from that instance after the dialog closes.
    ''' </summary>
    Dim _frmSEL As New Sel001.FrmSel001
    ''' <summary>
    ''' Guards the one-time setup in the Activated handler; cleared again when no control is active
    ''' yet so the setup is retried on the next activation.
    ''' </summary>
    Dim bShow As Boolean

    ''' <summary>
    ''' Both keys only close the form; the close goes through FormClosing, which restores the shared
    ''' store code.
    ''' </summary>
    Private Sub FormList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try
            Select Case e.KeyValue
                Case 27        ' -- ESC --
                    sair()

                Case 120       ' -- F9 --
                    sair()

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormList_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter on the report grid acts on the current row index. Row 7 writes the text file and
    ''' closes the form. Rows 4 and 5 first ask for a month and year and derive the report date and
    ''' period bounds; every other row goes straight to FormCat002 with those values empty. After
    ''' FormCat002 closes this form closes too, so each catalog run produces one report.
    ''' </summary>
    Private Sub ListaDataGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListaDataGridView.KeyDown

        Dim oFrm As New FormCat002
        Dim oMesAno As New FormMesAno
        Dim iSel As Integer = -1
        Dim sData As String = String.Empty
        Dim sDtIni As String = String.Empty
        Dim sDtFim As String = String.Empty
        Dim dDtAtual As Date = Nothing

        Try
            If e.KeyValue = 13 Then        ' -- Enter --
                ' The form is hidden while Load shows the menu and while the file is generated, so
                ' Enter is ignored unless the grid is on screen.
                If Me.Visible = True Then

                    With ListaDataGridView
                        iSel = .CurrentRow.Index

                        Select Case iSel
                            Case Selecao.Arquivo_Texto
                                GeraArquivoDAT()
                                sair()

                            Case Else
                                ' Indexes 4 and 5 are Registro_Normal_Compra and
                                ' Registro_Normal_Custo; only these rows ask for a period.
                                If iSel = 4 OrElse iSel = 5 Then
                                    oMesAno.ShowDialog(Me)

                                    ' Leaving the month dialog stops here and keeps this form open
                                    ' on the grid.
                                    If oMesAno._bSair = True Then
                                        Exit Sub
                                    End If

                                    sData = oMesAno._sData
                                    dDtAtual = _oData.SToD(sData)

                                    ' The date given to FormCat002 is the month after the chosen
                                    ' one, formatted by DToST; the period bounds below still use
                                    ' the chosen date itself.
                                    sData = _oData.DToST(dDtAtual.AddMonths(1), False)

                                    sDtIni = _oData.DToS(dDtAtual)
                                    ' The end bound keeps the first six characters of the start
                                    ' string and appends the number of days in the chosen month;
                                    ' for a chosen date in a 30-day month the suffix is 30, and
                                    ' for February of a leap year it is 29.
                                    sDtFim = Mid(sDtIni, 1, 6) & Date.DaysInMonth(dDtAtual.Year, dDtAtual.Month)
                                End If

                                With New FormCat002

                                    ._sDataRelat = sData
                                    ' The row index goes as _iSel, so FormCat002 receives the same
                                    ' numbering as the Selecao enum.
                                    ._iSel = ListaDataGridView.CurrentRow.Index
                                    ._sSelecao = _sSelecao
                                    ._sCodloja = _sCodLoja
                                    ._bFechaInv = _bFechaInv
                                    ._sDtIni = sDtIni
                                    ._sDtFim = sDtFim
                                    ._bTecnica = _bTecnica

                                    .ShowDialog(Me)
                                End With

                                sair()

                        End Select

                    End With
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ListaDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Startup runs in a fixed order: read the technical-description setting, resolve the store,
    ''' hide the form, then show a four-button choice. Only the catalog choice leaves the form open
    ''' afterwards; print and inventory run their modal forms and then fall through to sair, and
    ''' cancel or any other result closes at once.
    ''' </summary>
    Private Sub FormList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iResult As DialogResult = Nothing
        Dim oMsg As New SMessages()
        Dim oLoj As New FormLoja

        Try
            Dim sTecnica As String = "N"

            ' The setting is read into sTecnica, which starts as N, so a setting that leaves it
            ' unchanged keeps _bTecnica False.
            ProPublicas.Configuracao(Me, "GERAL", "Descricao Tecnica", sTecnica, ProPublicas.ConfiguracaoEnum.String, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Coringa, "R")
            _bTecnica = (sTecnica.ToUpper = "S")

            ' On a multistore install the user must pick a single store; the previous shared store
            ' code is saved in _sCodAux and the shared code is overwritten, so calls that read
            ' ProPublicas.sCodLoja see the picked store until the form closes.
            If ProPublicas.bMultiloja Then
                oLoj.bUnico = True
                oLoj.ShowDialog()

                ' Cancelling the picker or returning no store closes the form before the menu
                ' appears.
                If oLoj.bSair = False AndAlso oLoj.arrCodLojas.Count > 0 Then
                    _sCodLoja = oLoj.arrCodLojas(0)
                    _sCodAux = ProPublicas.sCodLoja
                    ProPublicas.sCodLoja = _sCodLoja

                Else
                    sair()

                    Exit Sub
                End If

            Else
                _sCodLoja = ProPublicas.sCodLoja

            End If

            ' Hidden so only the message box is visible; Catalogo makes the form visible again
            ' when there is data to list.
            Me.Hide()

            ' Button captions map in order to OK, Yes, No and Cancel, so OK means catalog, Yes
            ' print, No inventory and Cancel exit.
            iResult = oMsg.SvMsgBox("Atenção", "Por Favor Escolha Uma Das Alternativas:", MessageBoxIcon.Information, "OK;Yes;No;Cancel", _
            "&Catálogo;&Imprimir;I&nventário;&Sair;", Me, DialogResult.OK, ContentAlignment.MiddleCenter)

            Select Case iResult
                Case Windows.Forms.DialogResult.OK
                    Catalogo()

                    ' Returning here skips sair, keeping the form open with the grid that Catalogo
                    ' filled.
                    Exit Sub

                Case Windows.Forms.DialogResult.Yes
                    Imprimir()

                Case Windows.Forms.DialogResult.No
                    Inventario()

            End Select

            sair()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormList_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Closing raises FormClosing, which puts back the shared store code when Load replaced it.
    ''' </summary>
    Private Sub sair()
        Try

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid with a single Relatorio column; Preenche depends on this column existing
    ''' because each Rows.Add call supplies one cell value.
    ''' </summary>
    Private Sub Desenhar()
        Try

            With ListaDataGridView
                .Rows.Clear()
                .Columns.Clear()
                .Columns.Add("Relatorio", "Relatório")
                .Columns("Relatorio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("Relatorio").Width = 280
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the eight report options in the same order as the Selecao enum; the Enter handler
    ''' treats each row index as its enum value, so a new option must go in at the same position in
    ''' both places.
    ''' </summary>
    Private Sub Preenche()
        Try

            With ListaDataGridView.Rows
                .Add("Normal Com Quantidade")
                .Add("Normal Sem Quantidade")
                .Add("Duas Colunas Com Quantidade")
                .Add("Duas Colunas Sem Quantidade")
                .Add("Registro Normal / Compra")
                .Add("Registro Normal / Custo")
                .Add("Quantidades+Lotes")
                .Add("Arquivo Texto")
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Appends generated SQL to sSelecao, so callers pass an empty string. When the wizard marks
    ''' all products, one call is made with status A and whatever criteria _strSelecao already
    ''' holds; otherwise each wizard row becomes its own criteria structure and its SQL is
    ''' concatenated in row order. bAlter is passed through to SelectSelecao unchanged. Any
    ''' exception is rethrown with the method name prefixed, so the caller's message box shows where
    ''' it failed.
    ''' </summary>
    Private Sub SelecaoProd(ByRef sSelecao As String, ByVal bAlter As Boolean)
        'Monta a selecao passando o codigo do assistente 
        'Retorna em sSelecao a String Montada

        Try

            If _frmSEL.bTodos = True Then
                _strSelecao.sStatus = "A"

                StringConexao.SelectSelecao(sSelecao, _strSelecao, _sCodLoja, bAlter, True, "", True, False, "", False)

            Else

                For x As Integer = 0 To _frmSEL.dtSel.Rows.Count - 1
                    ' A fresh structure per row stops values from one row carrying over into the
                    ' next.
                    _strSelecao = New ProPublicas.PadraoSelecao
                    _sAux = String.Empty

                    With _frmSEL.dtSel
                        _strSelecao.dDias = CDec(.Rows(x)("NRO_DIA"))
                        ' Stock bounds are stored as text with the dot replaced by a comma, so a
                        ' value read as 1.5 is passed on as 1,5.
                        _strSelecao.sEstDe = .Rows(x)("ESTOQUE_DE").ToString.Replace(".", ",")
                        _strSelecao.sEstAte = .Rows(x)("ESTOQUE_ATE").ToString.Replace(".", ",")

                        ' CDec and CInt in this block throw on DBNull or non-numeric text, which
                        ' ends the whole selection through the Catch below.
                        _strSelecao.dPrecode = CDec(.Rows(x)("PRECO_DE"))
                        _strSelecao.dPrecoate = CDec(.Rows(x)("PRECO_ATE"))
                        _strSelecao.dEmb = CDec(.Rows(x)("QTA_EMBALAGEM"))
                        _strSelecao.dMin = CDec(.Rows(x)("ESTOQUE_MINIMO"))
                        _strSelecao.dValoripi = CDec(.Rows(x)("VALOR_IPI"))
                        _strSelecao.cCurva = CChar(.Rows(x)("CURVA").ToString)
                        _strSelecao.sDescricaode = .Rows(x)("DESCRICAO_DE").ToString
                        _strSelecao.sDescricaoate = .Rows(x)("DESCRICAO_ATE").ToString
                        _strSelecao.sSubstancia = .Rows(x)("COD_SUBSTANCIA").ToString
                        _strSelecao.sFabricante = .Rows(x)("COD_FABRICANTE").ToString
                        _strSelecao.sFornecedor = .Rows(x)("COD_FORNECEDOR").ToString
                        _strSelecao.sLinha = .Rows(x)("COD_LINHA").ToString
                        _strSelecao.sAtributo1 = .Rows(x)("COD_ATRIBUTO_1").ToString
                        _strSelecao.sAtributo2 = .Rows(x)("COD_ATRIBUTO_2").ToString
                        _strSelecao.sCurvaqtd = .Rows(x)("CURVA_ABCQ").ToString
                        _strSelecao.sCurvavalor = .Rows(x)("CURVA_ABCV").ToString
                        _strSelecao.sKit = .Rows(x)("FLAG_KIT").ToString
                        _strSelecao.sTipo = .Rows(x)("COD_TIPO_PRODUTO").ToString
                        _strSelecao.sEndereco = .Rows(x)("COD_ENDERECO_PRODUTO").ToString
                        _strSelecao.sGrupo = .Rows(x)("COD_GRUPO_PRODUTO").ToString
                        _strSelecao.sClassificacao = .Rows(x)("COD_CLASSIFICACAO").ToString
                        _strSelecao.sTributacao = .Rows(x)("COD_TRIBUTACAO").ToString
                        _strSelecao.sTributacaoporcentagen = .Rows(x)("PER_TRIBUTACAO").ToString
                        _strSelecao.sSituacao = .Rows(x)("COD_SITUACAO").ToString

                        ' An empty status defaults to A, the same value used in the all-products
                        ' case.
                        If .Rows(x)("FLAG_STATUS").ToString = String.Empty Then
                            _strSelecao.sStatus = "A"

                        Else
                            _strSelecao.sStatus = .Rows(x)("FLAG_STATUS").ToString

                        End If

                        _strSelecao.sVencimento = .Rows(x)("DTA_VENCIMENTO").ToString
                        _strSelecao.iRankingqtdde = CInt(.Rows(x)("RANKING_QDE"))
                        _strSelecao.iRankingqtdate = CInt(.Rows(x)("RANKING_QATE"))
                        _strSelecao.dRankingvalorde = CDec(.Rows(x)("RANKING_VDE").ToString)
                        _strSelecao.dRankingvalorate = CDec(.Rows(x)("RANKING_VATE").ToString)

                        _strSelecao.sMenorque = .Rows(x)("MENOR_QUE").ToString
                        _strSelecao.sMaiorque = .Rows(x)("MAIOR_QUE").ToString
                        _strSelecao.sPrecode = .Rows(x)("DTA_PRECODE").ToString
                        _strSelecao.sPrecoate = .Rows(x)("DTA_PRECOATE").ToString
                        ' Each row overwrites the shared store code, leaving the last row's
                        ' COD_LOJA in it after the loop; FormClosing puts an earlier value back
                        ' only when Load saved one in _sCodAux.
                        ProPublicas.sCodLoja = .Rows(x)("COD_LOJA").ToString
                        _strSelecao.sVendade = .Rows(x)("VENDA_DE").ToString
                        _strSelecao.sVendaate = .Rows(x)("VENDA_ATE").ToString
                        _strSelecao.sCodPromo = .Rows(x)("COD_PROMOCAO").ToString

                    End With

                    ' _sAux was reset at the top of this iteration, so each call yields just this
                    ' row's SQL; two wizard rows give two fragments back to back in sSelecao.
                    StringConexao.SelectSelecao(_sAux, _strSelecao, _sCodLoja, bAlter, True, "", True, False, "", False)
                    sSelecao &= _sAux

                Next

            End If

        Catch ex As Exception
            Throw New Exception("Erro SelecaoProd" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the catalog path: a new wizard of type C and a fresh criteria structure are created for
    ''' each run, the wizard is shown modally, and if the user did not leave it the product SQL is
    ''' built into _sSelecao. Non-empty SQL makes the form visible with the eight options and the
    ''' first row selected; empty SQL or leaving the wizard closes the form.
    ''' </summary>
    Private Sub Catalogo()

        Dim oFrm As New FormCat002

        _strSelecao = New ProPublicas.PadraoSelecao
        _frmSEL = New Sel001.FrmSel001

        Try

            _frmSEL.sTipo = "C"
            _frmSEL.ShowDialog(Me)
            ' Cleared before SelecaoProd because that method appends to the string it receives.
            _sSelecao = String.Empty

            If _frmSEL.Sair = False Then
                SelecaoProd(_sSelecao, False)
                Me.Visible = True
                Me.Focus()

                If _sSelecao <> String.Empty Then

                    Desenhar()

                    Preenche()

                    ListaDataGridView.Focus()
                    ListaDataGridView.Select()
                    ' Selecting row 0 gives the Enter handler a CurrentRow to read straight away.
                    ListaDataGridView.Rows(0).Selected = True

                Else
                    MessageBox.Show(Me, "Não Existe Dados Para Essa Seleção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    sair()

                End If

            Else
                sair()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Catalogo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Writes sConteudo to sNomeArq and returns True only when the write finished. A name with a
    ''' directory part creates that directory if needed; a bare name is placed in the current
    ''' directory. An existing file is deleted first, so the new content replaces it entirely.
    ''' WriteLine adds a line break after the content. Errors show a message box and return False.
    ''' </summary>
    Private Function CriaEGrava(ByVal sNomeArq As String, ByVal sConteudo As String) As Boolean
        Dim bRetorno As Boolean
        Dim sArquivo As String
        Dim sDiretorio As String
        Dim oGrava As StreamWriter = Nothing

        Try
            bRetorno = False

            sDiretorio = sNomeArq
            sDiretorio = Path.GetDirectoryName(sDiretorio)

            If sDiretorio <> String.Empty Then
                If Not Directory.Exists(sDiretorio) Then
                    Directory.CreateDirectory(sDiretorio)
                End If

                sArquivo = sNomeArq

            Else
                sArquivo = CurDir() & "\" & sNomeArq

            End If

            If File.Exists(sArquivo) Then
                File.Delete(sArquivo)
            End If

            ' Encoding.Default is the machine's ANSI code page on .NET Framework, so the bytes
            ' written depend on that machine's settings.
            oGrava = New StreamWriter(New FileStream(sArquivo, FileMode.OpenOrCreate), Encoding.Default)
            oGrava.WriteLine(sConteudo)
            oGrava.Close()

            bRetorno = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CriaEGrava", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRetorno = False

        Finally
            ' Closes the writer when the write threw; after a successful write the second Close
            ' has no further effect.
            If oGrava IsNot Nothing Then
                oGrava.Close()
            End If

        End Try

        Return bRetorno

    End Function

    ''' <summary>
    ''' Asks whether the inventory is manual, with No as the default button, and opens FormInv001
    ''' with _bManual set from the answer; both branches pass the same flag and store code.
    ''' </summary>
    Private Sub Inventario()
        Dim oFrm As New FormInv001

        Try

            If MessageBox.Show(Me, "Inventário Manual?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                oFrm._bFechaInv = _bFechaInv
                oFrm._sCodLoja = _sCodLoja
                oFrm._bManual = False
                oFrm.ShowDialog(Me)

            Else
                oFrm._bFechaInv = _bFechaInv
                oFrm._sCodLoja = _sCodLoja
                oFrm._bManual = True
                oFrm.ShowDialog(Me)

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Inventario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the print form modally with _bPesquisa set and this form's store, flag and
    ''' technical-description values; Load closes this form once it returns.
    ''' </summary>
    Private Sub Imprimir()

        Dim oFrm As New FormImprimi

        Try
            oFrm._bPesquisa = True
            oFrm._sCodLoja = _sCodLoja
            oFrm._bFechaInv = _bFechaInv
            oFrm._bTecnico = _bTecnica
            oFrm.ShowDialog()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Imprimir", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Generates the text file for the Arquivo Texto row. It runs _sSelecao for the store with
    ''' status A, reads the Arquivo Externo setting (preset to COLETOR) to choose a format, resolves
    ''' the target path, asks before replacing an existing file, then calls the matching builder,
    ''' which fills sLinha with the file body and, for two formats, sCritica with product codes that
    ''' were rejected. The body is written with CriaEGrava, a configured executable may be launched,
    ''' and rejected codes go to CRITICAINV.TXT.
    ''' </summary>
    Private Sub GeraArquivoDAT()
        'gera o arquivo dat de acordo com o layout selecionado
        Dim dtProduto As New DataTable
        Dim sArq As String = String.Empty
        Dim sLayOut As String = String.Empty
        Dim sArqExterno As String = String.Empty
        Dim sExecutavel As String = String.Empty
        Dim sCritica As String = String.Empty
        Dim sDrive As String = String.Empty
        Dim sPath As String = String.Empty
        Dim sLinha As String = String.Empty

        Try

            With _oComando
                .Connection = Conexao.GenericCommand.GenericConnection
                .CommandText = _sSelecao

                With .Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", _sCodLoja)
                    .AddWithValue("@STATUSPRODUTO", "A")
                End With
            End With

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            ' The no-product message is shown only when the read reports failure and returns no
            ' rows; other outcomes continue, and an empty result is caught after the builder runs
            ' by the empty sLinha check.
            If _oAdo.GenericReadSql(dtProduto, _oComando, "Produto", Nothing, True) = False AndAlso dtProduto.Rows.Count = 0 Then
                MessageBox.Show(Me, "Não Existe Produto Para Essa Seleção.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                sair()
            Else

                'Seleciona o Path atual para colocar o txt de produtos, assim como os dados sobre o coletor
                sDrive = CurDir()

                sArqExterno = "COLETOR"

                ProPublicas.Configuracao(Me, "INVENTARIO", "Arquivo Externo", sArqExterno, ProPublicas.ConfiguracaoEnum.String, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Coringa, "RW")

                ' Only three values are recognised; any other setting shows a warning and stops
                ' without writing. COLETOR reads its layout (preset 0) and writes INVENT.dat in
                ' the current directory; the third value reads its layout (preset 1), a file name
                ' that falls back to TXITENS.TXT when blank, and an executable path; the second
                ' value uses a fixed full path.
                Select Case sArqExterno.ToString.ToUpper.Trim
                    Case "COLETOR"
                        sLayOut = "0"
                        ProPublicas.Configuracao(Me, "COLETOR", "LayOut Saida", sLayOut, ProPublicas.ConfiguracaoEnum.String, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Coringa, "RW")
                        sArq = "INVENT.dat"

                    Case "FILIZOLA"
                        sArq = "C:\FILIZOLA\CADTXT.TXT"

                    Case "TOLEDO"
                        sLayOut = "1"
                        ProPublicas.Configuracao(Me, "TOLEDO", "LAYOUT", sLayOut, ProPublicas.ConfiguracaoEnum.String, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Coringa, "RW")
                        ProPublicas.Configuracao(Me, "TOLEDO", "Arquivo de Produtos", sArq, ProPublicas.ConfiguracaoEnum.String, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Coringa, "R")
                        If sArq.Trim = String.Empty Then
                            sArq = "TXITENS.TXT"
                        End If
                        ProPublicas.Configuracao(Me, "TOLEDO", "Executavel", sExecutavel, ProPublicas.ConfiguracaoEnum.String, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Coringa, "R")

                    Case Else
                        MessageBox.Show(Me, "Arquivo Externo " & sArqExterno.ToString.ToUpper.Trim & vbNewLine & "Não Homologado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        Exit Sub

                End Select

                ' sDrive becomes the file's own directory when sArq contains one and stays the
                ' current directory otherwise, so the existence check and the success message name
                ' the place CriaEGrava writes to.
                sPath = Path.GetDirectoryName(sArq)

                If sPath <> String.Empty Then
                    sDrive = sPath
                    objAUX.AjeitaPath(sDrive, "\")
                End If

                If File.Exists(sDrive & "\" & Path.GetFileName(sArq)) Then
                    ' Answering No stops before any builder runs; the Finally block still closes
                    ' the alert.
                    If MessageBox.Show(Me, "Arquivo Texto Já Existe, Substitui?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then

                        Exit Sub
                    End If

                End If

                ' The first alert is closed here because each builder opens its own; the Finally
                ' below then closes whichever alert _oMsg holds at that point.
                Auxiliar.FechaShow(_oMsg)

                Select Case sArqExterno.ToString.ToUpper.Trim
                    Case "COLETOR"
                        ' sArq and sLayOut are passed by reference; layout 7 replaces sArq with a
                        ' month-name file name that the write below then uses.
                        AlimentaStringCOLETOR(dtProduto, sLinha, sArq, sLayOut)

                    Case "FILIZOLA"

                        AlimentaStringFilizola(dtProduto, sLinha, sCritica)

                    Case "TOLEDO"

                        AlimentaStringTOLEDO(dtProduto, sLinha, sLayOut, sCritica)

                End Select

                ' Ends here when there is neither a body nor a rejection list; a builder whose
                ' error is caught before it adds any line also lands here.
                If sLinha = String.Empty AndAlso sCritica = String.Empty Then
                    MessageBox.Show(Me, "Não Há Informação Para Está Seleção .", _
                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    sair()

                    Exit Sub
                End If

                If sLinha <> String.Empty Then

                    Me.Hide()

                    ' The success message appears only when CriaEGrava returned True; a failed
                    ' write has already shown its own error.
                    If CriaEGrava(sArq, sLinha) Then
                        MessageBox.Show(Me, "Arquivo " & sDrive & "\" & Path.GetFileName(sArq) & " Gerado .", _
                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                    'Executa o programa associado ao arquivo gerado
                    If sExecutavel <> String.Empty AndAlso File.Exists(sExecutavel) Then
                        ' Started without waiting and without taking focus, and only when the
                        ' configured path exists as a file.
                        Shell(sExecutavel, AppWinStyle.NormalNoFocus, False, -1)
                    End If

                End If

                ' Rejected codes are written trimmed to CRITICAINV.TXT; with no directory in that
                ' name CriaEGrava places it in the current directory, matching the path in the
                ' message.
                If sCritica.Trim <> String.Empty Then
                    sArq = "CRITICAINV.TXT"
                    If CriaEGrava(sArq, sCritica.Trim) Then
                        MessageBox.Show(Me, "Arquivo de Crítica " & CurDir() & "\" & sArq & " Gerado .", _
                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GeraArquivoTxt", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the COLETOR body in sLinha according to sLayout, one product per line ending in a
    ''' line break. Layouts 0 or blank, 1, 2 and 3, and 4 write fixed columns from dtProduto; 5 adds
    ''' tax lookups per product; 6 writes a header plus stock lines; 7 queries one month's movement
    ''' per product and renames the output file; 8 runs its own SQL and merges result tables. Any
    ''' other layout leaves sLinha empty, and an exception is reported by the Catch with sLinha left
    ''' as built so far.
    ''' </summary>
    Private Sub AlimentaStringCOLETOR(ByVal dtProduto As DataTable, ByRef sLinha As String, ByRef sArquivo As String, ByRef sLayout As String)
        Dim dtMov As New DataTable
        Dim sLinhaAut As String = String.Empty
        Dim sMes As String = String.Empty
        Dim sAux As String = String.Empty
        Dim sNomeMes As String = String.Empty
        Dim sCodPisCofins As String = String.Empty
        Dim sSelecao As String = String.Empty
        Dim sLinhaLot As String = String.Empty
        Dim oData As New Auxiliares.Data
        Dim dCusto As Decimal = 0
        Dim dAtual As Decimal = 0
        Dim iMesInt As Integer
        Dim iAno As Integer
        Dim bMultiloja As Boolean = False
        Dim ds As New DataSet
        Dim dtInv As New DataTable

        Try
            sLinha = String.Empty

            'Pode Ter o LayOut em Branco
            If sLayout <> String.Empty Then
                ' Assigning the Integer back to the String parameter drops leading zeros and
                ' surrounding spaces, so 05 matches Case 5; non-numeric text throws and ends in
                ' the Catch.
                sLayout = Convert.ToInt32(sLayout)
            End If

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde"
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            Select Case sLayout
                Case "0", String.Empty
                    'todas as informações

                    For x As Integer = 0 To dtProduto.Rows.Count - 1
                        ' Layout 0 writes the code twice, the description, then purchase price,
                        ' sale price and stock with the decimal comma removed; a formatted 12,50
                        ' becomes 1250 before PadL with width 8 and fill 0 gives 00001250.
                        _oMsg.lblMSG.Text = "Verificando Produto " & (x + 1) & " De " & dtProduto.Rows.Count
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        With dtProduto.Rows(x)
                            sLinha &= objSTR.PadL(.Item("COD_PRODUTO"), 13, " ") & _
                                        objSTR.PadL(.Item("COD_PRODUTO"), 13, " ") & _
                                        objSTR.PadR(.Item("DSC_PRODUTO"), 30, " ") & _
                                        objSTR.PadL(objAUX.FormatDec(.Item("VALOR_COMPRA"), 2, True).ToString.Replace(",", ""), 8, "0") & _
                                        objSTR.PadL(objAUX.FormatDec(.Item("VALOR_VENDA"), 2, True).ToString.Replace(",", ""), 8, "0") & _
                                        objSTR.PadL(objAUX.FormatDec(.Item("QTA_ESTOQUE"), ProPublicas.iCasasQtd, True).ToString.Replace(",", ""), 8, "0") & vbNewLine
                        End With

                    Next

                Case "1"
                    'Somente o codigo 
                    For x As Integer = 0 To dtProduto.Rows.Count - 1
                        _oMsg.lblMSG.Text = "Verificando Produto " & (x + 1) & " De " & dtProduto.Rows.Count
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        With dtProduto.Rows(x)
                            ' Layout 1 writes only the product code, width 13.
                            sLinha &= objSTR.PadL(.Item("COD_PRODUTO"), 13, " ") & vbNewLine
                        End With

                    Next

                Case "2", "3"
                    'Apenas o Produto e a Descrição
                    For x As Integer = 0 To dtProduto.Rows.Count - 1
                        _oMsg.lblMSG.Text = "Verificando Produto " & (x + 1) & " De " & dtProduto.Rows.Count
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        With dtProduto.Rows(x)
                            ' Layouts 2 and 3 share this code-plus-description format.
                            sLinha &= objSTR.PadL(.Item("COD_PRODUTO"), 13, " ") & _
                                        objSTR.PadR(.Item("DSC_PRODUTO"), 30, " ") & vbNewLine
                        End With

                    Next

                Case "4"
                    '2 colunas
                    'cod + cod barra

                    For x As Integer = 0 To dtProduto.Rows.Count - 1
                        _oMsg.lblMSG.Text = "Verificando Produto " & (x + 1) & " De " & dtProduto.Rows.Count
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        With dtProduto.Rows(x)
                            ' Layout 4 repeats the code in two 20-wide columns before a 70-wide
                            ' description.
                            sLinha &= objSTR.PadL(.Item("COD_PRODUTO"), 20, " ") & _
                                        objSTR.PadL(.Item("COD_PRODUTO"), 20, " ") & _
                                        objSTR.PadR(.Item("DSC_PRODUTO"), 70, " ") & vbNewLine

                        End With

                    Next

                Case "5"
                    'cod + descricao com a classificação e o Pis/Cofins de entrada e saida

                    For x As Integer = 0 To dtProduto.Rows.Count - 1
                        _oMsg.lblMSG.Text = "Verificando Produto " & (x + 1) & " De " & dtProduto.Rows.Count
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        sLinhaAut = String.Empty

                        'Cab
                        If x = 0 Then
                            ' The column header line is written once, before the first product.
                            sLinha &= objSTR.PadR("EAN", 14, " ") & _
                                        objSTR.PadR("Produto", 31, " ") & _
                                        objSTR.PadR("NCM", 8, " ") & _
                                        "E-PIS      % COF     % S-PIS    % COF     %" & vbNewLine

                        End If

                        With dtProduto.Rows(x)
                            sLinhaAut &= objSTR.PadR(.Item("COD_PRODUTO"), 14, " ")
                            sLinhaAut &= objSTR.PadR(.Item("DSC_PRODUTO"), 31, " ")

                            ' Products with a classification look up entry tax codes first with
                            ' the product-specific query and then with the generic one; products
                            ' without a classification get the blank and zero columns in the Else
                            ' branch.
                            If .Item("COD_CLASSIFICACAO").ToString <> String.Empty Then
                                sLinhaAut &= objSTR.PadR(.Item("DSC_CLASSIFICACAO".ToString), 9, " ")

                                dtMov = New DataTable
                                ' Here bMultiloja only records whether a lookup returned a row; it
                                ' is reset before the entry lookup and again before the exit
                                ' lookup.
                                bMultiloja = False

                                'pega do produto na entrada
                                _oComando.CommandText = SelectPisCofins("E", True, False)
                                With _oComando.Parameters
                                    .Clear()
                                    .AddWithValue("@CODLOJA", _sCodLoja)
                                    .AddWithValue("@CODCLASSIFICACAO", dtProduto.Rows(x)("COD_CLASSIFICACAO").ToString)
                                End With

                                ' When the first query returns no row, the same parameters are
                                ' reused with the generic query text.
                                If _oAdo.GenericReadSql(dtMov, _oComando, "Pis_Cofins", Nothing, True) AndAlso dtMov.Rows.Count > 0 Then
                                    bMultiloja = True
                                Else
                                    'pega os genericos
                                    _oComando.CommandText = SelectPisCofins("E", False, False)

                                    If _oAdo.GenericReadSql(dtMov, _oComando, "Pis_Cofins", Nothing, True) AndAlso dtMov.Rows.Count > 0 Then
                                        bMultiloja = True

                                    End If
                                End If

                                ' The first returned row supplies the PIS and COFINS codes and
                                ' rates; without a row the columns keep their widths with blank
                                ' codes and a formatted zero.
                                If bMultiloja = True Then
                                    sLinhaAut &= objSTR.PadL(dtMov.Rows(0)("COD_PIS").ToString, 4, " ")
                                    sLinhaAut &= objSTR.PadC(objAUX.FormatDec(dtMov.Rows(0)("PER_PIS"), 4, True), 7, " ")
                                    sLinhaAut &= objSTR.PadL(dtMov.Rows(0)("COD_COFINS").ToString, 3, " ")
                                    sLinhaAut &= objSTR.PadC(objAUX.FormatDec(dtMov.Rows(0)("PER_COFINS"), 4, True), 7, " ")

                                Else
                                    sLinhaAut &= objSTR.PadL("", 4, " ")
                                    sLinhaAut &= objSTR.PadC(objAUX.FormatDec(0, 4, True), 7, " ")
                                    sLinhaAut &= objSTR.PadL("", 3, " ")
                                    sLinhaAut &= objSTR.PadC(objAUX.FormatDec(0, 4, True), 7, " ")

                                End If

                                bMultiloja = False 'pega do produto

                                ' The exit lookup uses different flags from the entry lookup; its
                                ' fallback is the generic query with type S.
                                _oComando.CommandText = SelectPisCofins("S", False, True)
                                With _oComando.Parameters
                                    .Clear()
                                    .AddWithValue("@CODLOJA", _sCodLoja)
                                    .AddWithValue("@CODCLASSIFICACAO", dtProduto.Rows(x)("COD_CLASSIFICACAO").ToString)
                                End With

                                If _oAdo.GenericReadSql(dtMov, _oComando, "Pis_Cofins", Nothing, True) AndAlso dtMov.Rows.Count > 0 Then
                                    bMultiloja = True
                                Else
                                    'pega os genericos
                                    _oComando.CommandText = SelectPisCofins("S", False, False)
                                    If _oAdo.GenericReadSql(dtMov, _oComando, "Pis_Cofins", Nothing, True) AndAlso dtMov.Rows.Count > 0 Then
                                        bMultiloja = True

                                    End If

                                End If

                                ' The line is added to sLinha only after both lookups, so a
                                ' product's entry and exit columns always appear together.
                                If bMultiloja = True Then

                                    sLinha &= sLinhaAut
                                    sLinha &= objSTR.PadL(dtMov.Rows(0)("COD_PIS").ToString, 4, " ")
                                    sLinha &= objSTR.PadC(objAUX.FormatDec(dtMov.Rows(0)("PER_PIS"), 4, True), 7, " ")
                                    sLinha &= objSTR.PadL(dtMov.Rows(0)("COD_COFINS").ToString, 3, " ")
                                    sLinha &= objSTR.PadC(objAUX.FormatDec(dtMov.Rows(0)("PER_COFINS"), 4, True), 7, " ")
                                    sLinha &= vbNewLine

                                Else
                                    sLinha &= sLinhaAut
                                    sLinha &= objSTR.PadL("", 4, " ")
                                    sLinha &= objSTR.PadC(objAUX.FormatDec(0, 4, True), 7, " ")
                                    sLinha &= objSTR.PadL("", 3, " ")
                                    sLinha &= objSTR.PadC(objAUX.FormatDec(0, 4, True), 7, " ")
                                    sLinha &= vbNewLine

                                End If
                            Else
                                ' With no classification, a 13-wide blank covers the 9-wide
                                ' classification and the 4-wide entry code, followed by zero
                                ' rates, so the row lines up with the other branches.
                                sLinha &= sLinhaAut
                                sLinha &= objSTR.PadL("", 13, " ")
                                sLinha &= objSTR.PadC(objAUX.FormatDec(0, 4, True), 7, " ")
                                sLinha &= objSTR.PadL("", 3, " ")
                                sLinha &= objSTR.PadC(objAUX.FormatDec(0, 4, True), 7, " ")
                                sLinha &= objSTR.PadL("", 4, " ")
                                sLinha &= objSTR.PadC(objAUX.FormatDec(0, 4, True), 7, " ")
                                sLinha &= objSTR.PadL("", 3, " ")
                                sLinha &= objSTR.PadC(objAUX.FormatDec(0, 4, True), 7, " ")
                                sLinha &= vbNewLine

                            End If
                        End With

                    Next

                Case "6"

                    For x As Integer = 0 To dtProduto.Rows.Count - 1
                        _oMsg.lblMSG.Text = "Verificando Produto " & (x + 1) & " De " & dtProduto.Rows.Count
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        With dtProduto.Rows(x)
                            'Desprezar
                            sLinhaAut &= objSTR.PadL("", 6, "0")

                            ' Layout 6 collects all detail lines in sLinhaAut, which is not reset
                            ' per product, and writes them after a header. Each line is six zeros,
                            ' the code zero-filled to 13, the stock as an integer in 9, then seven
                            ' zeros.
                            sLinhaAut &= objSTR.PadL(dtProduto.Rows(x)("COD_PRODUTO"), 13, "0")

                            ' Convert.ToInt32 rounds to the nearest integer with ties to even, so
                            ' a stock of 2.5 is written as 2 and 3.5 as 4.
                            sLinhaAut &= objSTR.PadL(Convert.ToInt32(dtProduto.Rows(x)("QTA_ESTOQUE")).ToString.Replace(",", ""), 9, "0")
                            sLinhaAut &= objSTR.PadL("0", 7, "0") & vbNewLine

                            ' The header total is the sum of stock times purchase price over all
                            ' products, computed with late-bound multiplication of the column
                            ' values.
                            dCusto += (dtProduto.Rows(x)("QTA_ESTOQUE") * dtProduto.Rows(x)("VALOR_COMPRA"))

                        End With

                    Next

                    sMes = oData.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))

                    ' The DToS string is reordered by position: characters 5-6, then 7-8, then
                    ' 3-4, so an eight-character string ABCDEFGH becomes EFGHCD.
                    sAux = sMes.Substring(4, 2)
                    sAux &= sMes.Substring(6, 2)
                    sAux &= sMes.Substring(2, 2)

                    ' Header: store code zero-filled to 5, the reordered date, and the cost total
                    ' zero-filled to 6, followed by the detail block and an extra line break.
                    sLinha &= objSTR.PadL(_sCodLoja, 5, "0") & sAux & objSTR.PadL(dCusto, 6, "0") & vbNewLine
                    sLinha &= sLinhaAut & vbNewLine

                Case "7"
                    'Movimentação do mes escolhido

                    Dim oFrmM As New FormMes

                    'pede o Mes não pede o ano 

                    iMesInt = 0
                    ' Layout 7 asks for a month only, preloaded from characters 5-6 of the
                    ' DTA_FATURAMENTO string. The year is the current one unless the chosen month
                    ' is the current month or later, then the previous year: with the current
                    ' month 3, choosing 2 gives this year while 3 or 5 give last year.
                    iAno = 0

                    sMes = oData.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))

                    oFrmM._sMes = sMes.Substring(4, 2)

                    ' Hidden so only the month dialog shows; an empty month from the dialog skips
                    ' the layout and leaves sLinha empty.
                    Me.Hide()
                    oFrmM.ShowDialog()

                    If oFrmM._sMes <> String.Empty Then
                        iMesInt = Convert.ToInt32(oFrmM._sMes)
                        sNomeMes = oData.NomeMes(iMesInt).ToUpper

                        ' Changing the ByRef sArquivo makes GeraArquivoDAT write to the upper-case
                        ' month name with a .txt extension in the current directory.
                        sArquivo = sNomeMes & ".txt"
                        iAno = Year(Date.Now)

                        If iMesInt >= Month(Date.Now) Then
                            iAno = iAno - 1

                        End If

                        For y As Integer = 0 To dtProduto.Rows.Count - 1

                            _oMsg.lblMSG.Text = "Verificando Produto " & (y + 1) & " De " & dtProduto.Rows.Count
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()

                            sLinhaAut = String.Empty
                            dtMov = New DataTable

                            ' One query per product, with month and year built into the SQL text
                            ' and store and product as parameters; products with no movement row
                            ' are left out, and only the first row is used.
                            _oComando.CommandText = SelectProdMes(iMesInt, iAno)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", _sCodLoja)
                                .AddWithValue("@CODPRODUTO", dtProduto.Rows(y)("COD_PRODUTO"))
                            End With

                            If _oAdo.GenericReadSql(dtMov, _oComando, "MovMes", Nothing, False) AndAlso dtMov.Rows.Count > 0 Then

                                With dtMov.Rows(0)

                                    sLinhaAut &= oData.DToC(CDate(.Item("DTA_MOVIMENTACAO").ToString))

                                    sLinhaAut &= objSTR.PadR(.Item("COD_PRODUTO"), 14, " ") 'Codigo de Barras
                                    sLinhaAut &= objSTR.PadR(.Item("DSC_PRODUTO").ToString, 30, " ")
                                    sLinhaAut &= objSTR.PadR(.Item("DSC_CLASSIFICACAO").ToString, 8, " ")

                                    sLinhaAut &= objSTR.PadR(.Item("COD_UNIDADE").ToString, 2, " ")

                                    sLinhaAut &= objSTR.PadL(objAUX.FormatDec(.Item("QTD_ESTOQUE"), ProPublicas.iCasasQtd, True).ToString.Replace(",", ""), 8, "0")
                                    sLinhaAut &= objSTR.PadL(objAUX.FormatDec(.Item("VALOR_VENDA"), 2, True), 8, "0")

                                    ' dAtual is never assigned in this method, so this 8-wide
                                    ' field is built from its initial 0.
                                    sLinhaAut &= objSTR.PadL(dAtual.ToString.Replace(",", ""), 8, "0")

                                    sLinhaAut &= "MERCADORIA PARA REVENDA"

                                    'Codigo Pis e Codigo Cofins
                                    sLinhaAut &= objSTR.PadL(.Item("COD_PIS").ToString, 2, " ")
                                    sLinhaAut &= objSTR.PadL(.Item("COD_COFINS").ToString, 2, " ")

                                    sCodPisCofins = String.Empty

                                    ' The Codigo Contabil setting is read for every product; when
                                    ' it comes back blank a fixed account code is appended
                                    ' instead.
                                    ProPublicas.Configuracao(Me, "COLETOR", "Codigo Contabil", sCodPisCofins, ProPublicas.ConfiguracaoEnum.String, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Coringa, "R")

                                    If sCodPisCofins <> String.Empty Then
                                        sLinha &= sLinhaAut & sCodPisCofins & vbNewLine

                                    Else
                                        sLinha &= sLinhaAut & "1.0.10.30.0001" & vbNewLine

                                    End If
                                End With
                            End If
                        Next
                    End If

                Case "8"
                    'Quantidades + Lote

                    SelecaoProd(sSelecao, True)
                    ' Layout 8 ignores dtProduto and builds its own SQL with bAlter True; the
                    ' resulting DataSet may hold one table per wizard row.
                    _oComando.CommandText = sSelecao

                    _oMsg.lblMSG.Text = "Verificando Produtos"
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    If _oAdo.GenericReadSql(ds, _oComando, "Produto", Nothing, True) AndAlso ds.Tables(0).Rows.Count > 0 Then

                        ' Table 0 is the base; rows from later tables are imported only when no
                        ' row with the same product and alternative code pair is present yet, so
                        ' repeats across wizard rows collapse to one.
                        For x As Integer = 0 To ds.Tables.Count - 1
                            If x = 0 Then
                                dtInv = ds.Tables(0)

                            Else
                                For y As Integer = 0 To ds.Tables(x).Rows.Count - 1
                                    If dtInv.Select("COD_PRODUTO = '" & ds.Tables(x).Rows(y)("COD_PRODUTO") & "' AND " & _
                                                    "COD_ALTERNATIVO = '" & ds.Tables(x).Rows(y)("COD_ALTERNATIVO") & "'").Count = 0 Then
                                        dtInv.ImportRow(ds.Tables(x).Rows(y))

                                    End If

                                Next

                            End If

                        Next

                        ' Rows sorted by description are walked in order; sOldGrupo holds the last
                        ' product code written, so a product's main line is emitted once and
                        ' following rows with the same code add only their alternative code line.
                        ' A code counts as already written only when it immediately follows a row
                        ' with that code. Codes are zero-filled to 13 and descriptions
                        ' space-filled to 40.
                        Dim danbSQL() As DataRow = dtInv.Select("", "DSC_PRODUTO")
                        Dim sOldGrupo As String = String.Empty

                        For x As Integer = 0 To danbSQL.Count - 1
                            _oMsg.lblMSG.Text = "Verificando Produto " & (x + 1) & " De " & danbSQL.Count
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()

                            With danbSQL(x)
                                If sOldGrupo <> .Item("COD_PRODUTO") Then
                                    sLinhaLot &= objSTR.PadL(.Item("COD_PRODUTO"), 13, "0") & "00000001000" & vbNewLine

                                    sLinha &= objSTR.PadL(.Item("COD_PRODUTO"), 13, "0") & objSTR.PadR(.Item("DSC_PRODUTO"), 40, " ") & vbNewLine
                                    If .Item("COD_ALTERNATIVO") IsNot System.DBNull.Value AndAlso .Item("COD_ALTERNATIVO").ToString <> String.Empty Then
                                        sLinha &= objSTR.PadL(.Item("COD_ALTERNATIVO"), 13, "0") & objSTR.PadR(.Item("DSC_PRODUTO"), 40, " ") & vbNewLine
                                        sLinhaLot &= objSTR.PadL(.Item("COD_ALTERNATIVO"), 13, "0") & "00000001000" & vbNewLine

                                    End If

                                    sOldGrupo = .Item("COD_PRODUTO")

                                Else
                                    If .Item("COD_ALTERNATIVO") IsNot System.DBNull.Value AndAlso .Item("COD_ALTERNATIVO").ToString <> String.Empty Then
                                        sLinha &= objSTR.PadL(.Item("COD_ALTERNATIVO"), 13, "0") & objSTR.PadR(.Item("DSC_PRODUTO"), 40, " ") & vbNewLine
                                    End If

                                    sLinhaLot &= objSTR.PadL(.Item("COD_ALTERNATIVO"), 13, "0") & "00000001000" & vbNewLine

                                End If

                            End With

                        Next

                    Else
                        MessageBox.Show(Me, "Não Existe Dados Para a Seleção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaStringCOLETOR", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Auxiliar.FechaShow(_oMsg)

        End Try

    End Sub

    ''' <summary>
    ''' Builds fixed records from dtProduto for the second recognised external-file value. Codes
    ''' longer than 6 characters are not written but appended to sCritica, one per line, for the
    ''' rejection file. Each accepted record is the code zero-filled to 6, a one-letter key flag, 22
    ''' characters of description, the sale price without its comma in 7 digits, and a trailing 000.
    ''' Records are separated by line breaks with none after the last.
    ''' </summary>
    Private Sub AlimentaStringFilizola(ByVal dtProduto As DataTable, ByRef sLinha As String, ByRef sCritica As String)
        Dim sLinhaFilizola As String = String.Empty
        Dim sTecPro As String = String.Empty
        'Filizola
        '   Linha
        '1-6 CODIGO DO PRODUTO
        '7   TECLADO
        '    U = COM UNIDADE
        '8-29 DESCRICAO (22)
        '30-36 PRECO UNITARIO (7 COM 2)

        Try
            sLinha = String.Empty

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde"
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            'todas as informações
            sLinhaFilizola = String.Empty

            For x As Integer = 0 To dtProduto.Rows.Count - 1
                _oMsg.lblMSG.Text = "Verificando Produto " & (x + 1) & " De " & dtProduto.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                sLinhaFilizola = String.Empty

                With dtProduto.Rows(x)

                    If .Item("COD_PRODUTO").ToString.Length > 6 Then
                        sCritica &= .Item("COD_PRODUTO") & vbNewLine

                    Else
                        ' The separator goes before each record except the first, so rejected
                        ' codes never leave empty lines.
                        If sLinha <> String.Empty Then
                            sLinha &= vbNewLine

                        End If

                        ' Type P gives key flag P; every other type, including blank, gives U.
                        If .Item("COD_TIPO_PRODUTO").ToString.Trim = "P" Then
                            sTecPro = "P"

                        Else
                            sTecPro = "U"

                        End If

                        'Cod Produto (6)
                        sLinhaFilizola &= objSTR.PadL(.Item("COD_PRODUTO"), 6, "0")

                        'Adicionar Flag(Tecla) (1)
                        sLinhaFilizola &= sTecPro

                        'Descricao.Texto Produto (22)
                        If .Item("DSC_TECNICO").ToString.Trim = String.Empty Then
                            ' The technical description is preferred; the product description is
                            ' used only when it is blank.
                            sLinhaFilizola &= objSTR.PadR(.Item("DSC_PRODUTO").ToString.Trim, 22, " ")

                        Else
                            sLinhaFilizola &= objSTR.PadR(.Item("DSC_TECNICO").ToString.Trim, 22, " ")

                        End If

                        'Preco Venda (7)
                        sLinhaFilizola &= objSTR.PadL(objAUX.FormatDec(.Item("VALOR_VENDA").ToString, 2, True).Replace(",", ""), 7, "0")

                        ' Three zeros close each record after the price.
                        sLinhaFilizola &= "000"

                        sLinha &= sLinhaFilizola

                    End If
                End With

            Next

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaStringTOLEDO", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Auxiliar.FechaShow(_oMsg)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the body for the third recognised value in layout 1 or 2; any other layout leaves
    ''' sLinha empty. Codes longer than 6 characters go to sCritica. Each record holds the attribute
    ''' zero-filled to 2, then 00, a type digit (0 for type P, 1 otherwise), the code in 6, the
    ''' price without its comma in 6, a 3-character group or duration, 50 characters of description
    ''' and a 250-character observation.
    ''' </summary>
    Private Sub AlimentaStringTOLEDO(ByVal dtProduto As DataTable, ByRef sLinha As String, ByRef sLayout As String, ByRef sCritica As String)
        Dim sLinhaToledo As String = String.Empty
        Dim sTecPro As String = String.Empty
        Dim sDSCProd As String = String.Empty
        Dim sGrupo As String = String.Empty
        Dim iTamDSC As Integer
        Dim iResto As Integer
        Dim iPos As Integer

        'Linha
        '   (2).Atributo
        '   (2).Zeros
        '   (1).Tipo (0 = peso, 1 = unidade)
        '   (6).Codigo do Produto
        '   (6).Preco
        '   (3).Grupo (layout 1) ou Duracao (layout 2)
        '  (50).Descricao
        ' (250).Observacao

        Try
            sLinha = String.Empty

            'Pode Ter o LayOut em Branco
            If sLayout <> String.Empty Then
                ' Normalised the same way as in the COLETOR builder, so 01 matches Case 1.
                sLayout = Convert.ToInt32(sLayout)
            End If

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde"
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            Select Case sLayout
                Case "1"
                    'Descricao do Produto
                    sLinhaToledo = String.Empty

                    For x As Integer = 0 To dtProduto.Rows.Count - 1
                        _oMsg.lblMSG.Text = "Verificando Produto " & (x + 1) & " De " & dtProduto.Rows.Count
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        sLinhaToledo = String.Empty
                        sDSCProd = String.Empty

                        iTamDSC = 0
                        iResto = 0

                        With dtProduto.Rows(x)

                            If .Item("COD_PRODUTO").ToString.Length > 6 Then
                                sCritica &= .Item("COD_PRODUTO") & vbNewLine

                            Else
                                If sLinha <> String.Empty Then
                                    sLinha &= vbNewLine

                                End If

                                If .Item("COD_TIPO_PRODUTO").ToString.Trim = "P" Then
                                    sTecPro = "0"

                                Else
                                    sTecPro = "1"

                                End If

                                sLinhaToledo &= objSTR.PadL(.Item("COD_ATRIBUTO_1").ToString.Trim, 2, "0")
                                sLinhaToledo &= "00"
                                sLinhaToledo &= sTecPro

                                'codigo produto (6)
                                sLinhaToledo &= objSTR.PadL(.Item("COD_PRODUTO"), 6, "0")

                                sLinhaToledo &= objSTR.PadL(objAUX.FormatDec(.Item("VALOR_VENDA").ToString, 2, True).Replace(",", ""), 6, "0")

                                sGrupo = .Item("DSC_GRUPO_PRODUTO").ToString.Trim

                                ' The group description is cut to its first three characters or
                                ' zero-filled to three, then used only if TestNumero accepts it;
                                ' for example 12 becomes 012, while ABCD becomes ABC and fails the
                                ' test, so zeros are written.
                                If sGrupo.Trim.Length >= 3 Then
                                    sGrupo = sGrupo.Trim.Substring(0, 3)

                                Else
                                    sGrupo = objSTR.PadL(sGrupo.Trim, 3, "0")

                                End If

                                If sGrupo.Length >= 3 AndAlso objAUX.TestNumero(sGrupo) Then
                                    sLinhaToledo &= objSTR.PadL(sGrupo, 3, "0")

                                Else
                                    sLinhaToledo &= objSTR.PadL(0, 3, "0")

                                End If

                                If .Item("DSC_TECNICO").ToString.Trim = String.Empty Then
                                    sLinhaToledo &= objSTR.PadR(.Item("DSC_PRODUTO").ToString.Trim, 50, " ")

                                Else
                                    sLinhaToledo &= objSTR.PadR(.Item("DSC_TECNICO").ToString.Trim, 50, " ")

                                End If

                                'Mais 250 campos obrigatorios
                                If .Item("DSC_OBSERVACAO").ToString.Trim <> String.Empty Then

                                    ' The observation is copied in 50-character chunks after
                                    ' removing line breaks and trimming: a 120-character text
                                    ' gives iResto 20, the loop takes chunks at 0 and 50, and the
                                    ' last 20 characters come from position 100, reproducing the
                                    ' whole text before it is padded to 250.
                                    iTamDSC = (.Item("DSC_OBSERVACAO").Replace(vbNewLine, "").ToString.Trim.Length)

                                    iResto = iTamDSC Mod 50

                                    For iCont2 As Integer = 0 To ((iTamDSC - iResto) / 50) - 1
                                        If iCont2 > 0 Then
                                            iPos = iCont2 * 50

                                        Else
                                            iPos = 0

                                        End If

                                        sDSCProd &= .Item("DSC_OBSERVACAO").ToString.Replace(vbNewLine, "").Trim.Substring(iPos, 50)

                                    Next

                                    If iResto > 0 Then
                                        sDSCProd &= .Item("DSC_OBSERVACAO").ToString.Replace(vbNewLine, "").Trim.Substring(iTamDSC - iResto, iResto)

                                    End If

                                End If

                                sLinhaToledo &= objSTR.PadR(sDSCProd, 250, " ")

                                sLinha &= sLinhaToledo

                            End If
                        End With

                    Next

                Case "2"
                    'Descricao do Produto e Validade

                    sLinhaToledo = String.Empty

                    For x As Integer = 0 To dtProduto.Rows.Count - 1
                        _oMsg.lblMSG.Text = "Verificando Produto " & (x + 1) & " De " & dtProduto.Rows.Count
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        sLinhaToledo = String.Empty
                        sDSCProd = String.Empty

                        iTamDSC = 0
                        iResto = 0

                        With dtProduto.Rows(x)

                            If .Item("COD_PRODUTO").ToString.Length > 6 Then
                                sCritica &= .Item("COD_PRODUTO") & vbNewLine

                            Else
                                If sLinha <> String.Empty Then
                                    sLinha &= vbNewLine

                                End If

                                If .Item("COD_TIPO_PRODUTO").ToString.Trim = "P" Then
                                    sTecPro = "0"

                                Else
                                    sTecPro = "1"

                                End If

                                ' Layout 2 differs from layout 1 only in the 3-character field
                                ' after the price, which here is QTD_DURACAO zero-filled instead
                                ' of the group code.
                                sLinhaToledo &= objSTR.PadL(.Item("COD_ATRIBUTO_1").ToString.Trim, 2, "0")
                                sLinhaToledo &= "00"
                                sLinhaToledo &= sTecPro

                                'codigo produto (6)
                                sLinhaToledo &= objSTR.PadL(.Item("COD_PRODUTO"), 6, "0")

                                sLinhaToledo &= objSTR.PadL(objAUX.FormatDec(.Item("VALOR_VENDA").ToString, 2, True).Replace(",", ""), 6, "0")

                                'qtd 3
                                sLinhaToledo &= objSTR.PadL(.Item("QTD_DURACAO").ToString.Trim, 3, "0")

                                If .Item("DSC_TECNICO").ToString.Trim = String.Empty Then
                                    sLinhaToledo &= objSTR.PadR(.Item("DSC_PRODUTO").ToString.Trim, 50, " ")

                                Else
                                    sLinhaToledo &= objSTR.PadR(.Item("DSC_TECNICO").ToString.Trim, 50, " ")

                                End If

                                'Mais 250 campos obrigatorios
                                If .Item("DSC_OBSERVACAO").ToString.Trim <> String.Empty Then

                                    ' Same chunking as layout 1; a text of exactly 100 characters
                                    ' gives iResto 0, two full chunks and no remainder step.
                                    iTamDSC = (.Item("DSC_OBSERVACAO").Replace(vbNewLine, "").ToString.Trim.Length)

                                    iResto = iTamDSC Mod 50

                                    For iCont2 As Integer = 0 To ((iTamDSC - iResto) / 50) - 1
                                        If iCont2 > 0 Then
                                            iPos = iCont2 * 50

                                        Else
                                            iPos = 0

                                        End If

                                        sDSCProd &= .Item("DSC_OBSERVACAO").ToString.Replace(vbNewLine, "").Trim.Substring(iPos, 50)

                                    Next

                                    If iResto > 0 Then
                                        sDSCProd &= .Item("DSC_OBSERVACAO").ToString.Replace(vbNewLine, "").Trim.Substring(iTamDSC - iResto, iResto)

                                    End If

                                End If

                                sLinhaToledo &= objSTR.PadR(sDSCProd, 250, " ")

                                sLinha &= sLinhaToledo

                            End If
                        End With

                    Next

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaStringTOLEDO", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Auxiliar.FechaShow(_oMsg)

        End Try

    End Sub

    ''' <summary>
    ''' Sends the same window message with the same parameters to every control in the collection
    ''' and, recursively, to each control's children, so nested containers receive it too.
    ''' </summary>
    Private Sub DotComponents(ByRef oControls As Control.ControlCollection)

        For Each ct As Control In oControls
            Call clsWin32.SendMessage(ct.Handle, &H128, clsWin32.MakeParam(2, 1), CInt(0))
            If Not ct.Controls Is Nothing AndAlso ct.Controls.Count > 0 Then DotComponents(ct.Controls)

        Next

    End Sub

    ''' <summary>
    ''' The first activation applies DotComponents to the whole form and focuses the grid when it is
    ''' enabled; if no control is active yet the flag is cleared so the setup runs again later.
    ''' Later activations bring back focus to a visible form that lost it.
    ''' </summary>
    Private Sub FormCat001_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If bShow = False Then

            bShow = True

            DotComponents(Controls)

            If Me.ActiveControl Is Nothing Then
                bShow = False

                Exit Sub

            End If

            If ListaDataGridView.Enabled = True Then
                ListaDataGridView.Focus()
                ListaDataGridView.Select()
            End If

        Else

            If Me.Focused = False AndAlso Me.Visible = True Then
                Me.Activate()
                Me.Focus()
            End If

        End If

    End Sub

    Private Sub FormCat001_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs only on the multistore path of Load, which saved the earlier shared store code, so
        ' other screens get back the store that was selected before this form opened.
        If _sCodAux <> String.Empty Then
            'Multiloja
            ProPublicas.sCodLoja = _sCodAux

        End If

    End Sub

End Class
