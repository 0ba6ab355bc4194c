' Reads a text file produced by a data collector into the shared DataTable _dtArq and opens
' FormVisualiza as a modal dialog to show it. F12Button_Click is the entry point. It checks the
' path, then reads the "LayOut Entrada" setting through ProPublicas.Configuracao. A setting of "0"
' or empty goes to LayoutPadrao; any other value goes to LerArquivo and then LayoutIni. Layout 5
' also matches the read codes against the database and creates an inventory through PegaNroInv and
' GeraInventario, which share the form-level _oComando and _oAdo. The _oMsg alert is replaced
' before long work and closed in Finally blocks, and F12Button_Click closes it again.
Imports System.Data.OleDb
Imports System.IO
Imports Almevik
Imports Ado = Conexao.ADOSeven
Imports Ini = Auxiliares.ClassIni
Imports Str = Auxiliares.ClassString
Imports Aux = Auxiliares.Auxiliar
Public Class FormColetor
    ''' <summary>
    ''' Rows read from the file, shared by the reading methods and handed to FormVisualiza.
    ''' F12Button_Click replaces it on each run, so nothing carries over between files.
    ''' </summary>
    Dim _dtArq As New DataTable
    ''' <summary>
    ''' Progress alert. Long operations close it with Aux.FechaShow and create a new instance before
    ''' updating lblMSG.
    ''' </summary>
    Dim _oMsg As New Auxiliares.FrmShowAlert
    ''' <summary>
    ''' Set on load to the current directory with a trailing backslash, then to the trimmed text box
    ''' value when F12 runs. The file dialog also uses it as its initial directory.
    ''' </summary>
    Dim _sPath As String = String.Empty
    ''' <summary>
    ''' Public store code, set from outside this form. It is forwarded to ProPublicas.Configuracao
    ''' and to FormVisualiza.
    ''' </summary>
    Public _sLoja As String
    ''' <summary>
    ''' A single command object reused by every query here. Its connection is assigned in the Load
    ''' handler, and its parameters are cleared before each use.
    ''' </summary>
    Dim _oComando As New Conexao.GenericCommand
    Dim _oAdo As New Ado.GenericSql
    Dim _oData As New Auxiliares.Data
    ''' <summary>
    ''' F9 button and the F9 key both close the form through Sair.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CancelButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Main action. It validates the file, picks the reader from the configured layout and opens
    ''' the viewer.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim sLayout As String = ""
        Dim sNroInv As String = ""
        Try
            'Regra da Função
            If F12Button.Enabled = True Then
                F12Button.Enabled = False
                _sPath = Trim(PesquisaTextBox.Text)
                ' An empty path and a missing file both stop here with focus returned to the text
                ' box. The Finally block still re-enables the button.
                If _sPath = String.Empty Then
                    MessageBox.Show(Me, "Informe o Caminho do Arquivo !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    PesquisaTextBox.Focus()
                    Return
                ElseIf Not IO.File.Exists(_sPath) Then
                    MessageBox.Show(Me, "Arquivo Não Encontrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    PesquisaTextBox.Focus()
                    Return
                End If

                ' Starts with a fresh table so columns and rows from a previous file do not mix
                ' with the new one.
                _dtArq = New DataTable
                ' The "0" preset goes to Configuracao by reference with mode "RW", and after the
                ' call sLayout holds the configured layout.
                sLayout = "0"
                Almevik.ProPublicas.Configuracao(Me, "COLETOR", "LayOut Entrada", sLayout,
                                                    Almevik.ProPublicas.ConfiguracaoEnum.ConfiguraçãoLocal,
                                                    String.Empty, _sLoja, Auxiliares.Auxiliar.TipoConexao.ViaArquivoIni, "RW")
                ' "0" or empty selects the fixed 60-column standard layout handled by
                ' LayoutPadrao.
                If sLayout = "0" Or sLayout = String.Empty Then
                    LayoutPadrao()
                Else
                    ' LerArquivo returns False for an unknown layout after writing "0" back to the
                    ' setting, so this message appears once and the next run falls to
                    ' LayoutPadrao.
                    If LerArquivo(sLayout, sNroInv) Then
                        ' A successful read can still leave no rows, for example when the file
                        ' holds only blank lines.
                        If _dtArq.Rows.Count > 0 Then
                            ' Only layout 5 fills sNroInv, through GeraInventario; with other
                            ' layouts it reaches the viewer empty.
                            LayoutIni(sNroInv)
                        Else
                            MessageBox.Show(Me, "Arquivo Vazio !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        MessageBox.Show(Me, "Não é Possível Ler o Arquivo !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniciarButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If F12Button.Enabled = False Then F12Button.Enabled = True
            ' Closes any alert left open by the reader, including after an exception.
            Aux.FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Wired to ArquivoButton. It opens a file dialog for one existing file and accepts only the
    ''' TXT extension.
    ''' </summary>
    Private Sub PesquisaButton_Click(sender As Object, e As EventArgs) Handles ArquivoButton.Click
        Dim rResultado As New DialogResult
        Dim sTipo As String = String.Empty
        Dim sArquivo As String = String.Empty
        Try
            If ArquivoButton.Enabled = True Then
                ArquivoButton.Enabled = False
                sTipo = "TXT"
                ' The initial directory is set only once a path is known; the Load handler always
                ' sets one.
                If _sPath <> String.Empty Then
                    OpenFileDialog.InitialDirectory = _sPath
                    If sArquivo <> String.Empty Then OpenFileDialog.FileName = sArquivo
                    If sTipo <> String.Empty Then OpenFileDialog.DefaultExt = sTipo
                End If
                OpenFileDialog.CheckFileExists = True
                OpenFileDialog.CheckPathExists = True
                OpenFileDialog.Multiselect = False
                rResultado = OpenFileDialog.ShowDialog
                ' The chosen name is upper-cased and its extension taken without the dot. For
                ' example, "C:\dados\inv.txt" gives "TXT" and is accepted, while "inv.csv" gives
                ' "CSV" and shows the invalid-file message. A cancelled dialog matches neither
                ' branch.
                If sTipo <> String.Empty AndAlso rResultado <> DialogResult.Cancel AndAlso sTipo <> Trim(Path.GetExtension(OpenFileDialog.FileName.ToUpper)).Replace(".", "") Then
                    MessageBox.Show(Me, "Arquivo " & sTipo & " Inválido !",
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information,
                                    MessageBoxDefaultButton.Button1)
                ElseIf OpenFileDialog.FileName <> String.Empty AndAlso rResultado <> DialogResult.Cancel Then
                    PesquisaTextBox.Text = OpenFileDialog.FileName
                    ' Moves focus to F12 so the next step is to run the import.
                    F12Button.Focus()
                End If
                ArquivoButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Creates an inventory for layout 5. It gets a number from PegaNroInv, updates the header with
    ''' UpdateCabInventario, then inserts one line per product row in batches. The number is
    ''' returned through ByRef sNroInv. The result is False when no number is found or the header
    ''' update fails; otherwise it is the outcome of the last batch executed.
    ''' </summary>
    Private Function GeraInventario(ByRef sNroInv As String, dtProd As DataTable) As Boolean
        Dim sbComando As New Text.StringBuilder
        Try
            ' Defaults to False, so an empty inventory number skips every write and returns
            ' failure.
            GeraInventario = False
            Aux.FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Número do Inventário!"
            _oMsg.lblMSG.Refresh()
            sNroInv = PegaNroInv()
            If sNroInv <> String.Empty Then

                ' Header fields: status "A", type "E", zero values, typing code "1", and the
                ' movement date taken from the company row's DTA_FATURAMENTO through DToS.
                _oComando.CommandText = ClassComando.UpdateCabInventario
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@NROINVENTARIO", sNroInv)
                    .AddWithValue("@STATUSINVENTARIO", "A")
                    .AddWithValue("@TIPINVENTARIO", "E")
                    .AddWithValue("@DTAMOVIMENTACAO", _oData.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")))
                    .AddWithValue("@CODUSUARIO", ProPublicas.sUser)
                    .AddWithValue("@VLRESTOQUE", 0)
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    .AddWithValue("@VLRINFORMADO", 0)
                    .AddWithValue("@CODTIPODIGITACAO", "1")
                End With
                ' Product lines are written only when the header update succeeds.
                If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                    For x As Integer = 0 To dtProd.Rows.Count - 1
                        _oMsg.lblMSG.Text = "Produtos " & x + 1 & " de " & dtProd.Rows.Count & "!"
                        _oMsg.lblMSG.Refresh()
                        With dtProd.Rows(x)
                            ' Appends one InsertProdInventario statement per row with the code,
                            ' the stock quantity, the sequence x + 1 and the constants 0 and 1.
                            ' Single quotes are removed from the description before it goes into
                            ' the statement text.
                            sbComando.AppendLine(ClassComando.InsertProdInventario(.Item("COD_PRODUTO"), .Item("DSC_PRODUTO").Replace("'", ""), .Item("QTD_ESTOQUE"), x + 1, 0, 1))
                        End With
                        ' Flushes whenever x is a nonzero multiple of 50. With 120 rows, the first
                        ' batch at x = 50 holds 51 statements (indices 0 to 50), the batch at x =
                        ' 100 holds 50, and the remaining 19 are sent after the loop.
                        If x > 0 Then
                            If x Mod 50 = 0 Then
                                ' The parameters are cleared and re-added before each batch, so
                                ' the header's parameters do not remain on the command.
                                With _oComando.Parameters
                                    .Clear()
                                    .AddWithValue("@NROINVENTARIO", sNroInv)
                                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                    .AddWithValue("@STATUSINVENTARIOPRODUTO", "A")
                                    .AddWithValue("@QTDINFORMADO", 0)
                                End With
                                _oComando.CommandText = sbComando.ToString
                                _oMsg.lblMSG.Text = "Gravando Produto " & x + 1 & "!"
                                _oMsg.lblMSG.Refresh()
                                GeraInventario = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                If GeraInventario Then
                                    sbComando.Clear()
                                Else
                                    MessageBox.Show(Me, "Não Foi Possível Gravar Produto do Catalogo " & sNroInv & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    ' Stops at the first failed batch and returns False; batches
                                    ' already executed are not undone here.
                                    Exit Function
                                End If
                            End If
                        End If
                    Next
                    ' Sends whatever is left after the last multiple of 50.
                    If sbComando.ToString <> String.Empty Then
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@NROINVENTARIO", sNroInv)
                            .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                            .AddWithValue("@STATUSINVENTARIOPRODUTO", "A")
                            .AddWithValue("@QTDINFORMADO", 0)
                        End With
                        _oComando.CommandText = sbComando.ToString
                        GeraInventario = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                    End If
                End If

            End If
        Catch ex As Exception
            ' Rethrows with a prefix. LerArquivo's handler catches it and shows the message.
            Throw New Exception("Erro GeraInventario" & vbNewLine & ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Viewer for configured layouts: operation flag "A", not alternative, and the inventory number
    ''' from layout 5 if there is one. This form stays hidden while the dialog is modal and
    ''' reappears when it closes.
    ''' </summary>
    Private Sub LayoutIni(sNroinv As String)
        Dim [oF] As New FormVisualiza
        Try
            [oF]._dtArq = _dtArq
            [oF]._bAlternativo = False
            [oF]._sFlgOpe = "A"
            [oF]._sNroInv = sNroinv
            Me.Hide()
            [oF]._sLoja = _sLoja
            [oF].ShowDialog(Me)
            Me.Show()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GravaSql", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the fixed standard layout. The first non-blank line must carry an operation flag at
    ''' position 47. Each line supplies code, date, history, a quantity with implied decimals, an
    ''' inventory number and a numeric field at 48 to 53. The flag from the first line decides how
    ''' FormVisualiza is configured.
    ''' </summary>
    Private Sub LayoutPadrao()
        Dim [oF] As New FormVisualiza
        Dim sField As String = String.Empty
        Dim sCodProd As String = String.Empty
        Dim sData As String = String.Empty
        Dim sDscHist As String = String.Empty
        Dim sFlgOp As String = String.Empty
        Dim sNroInv As String = String.Empty
        Dim sLinha As String = String.Empty
        Dim sTam As String = String.Empty
        Dim iLin As Integer = 0
        Dim nQtdUni As Decimal = 0
        Dim nQtd As Decimal = 0
        ' Opened before Try with the system default ANSI encoding; the Finally block closes it on
        ' every exit, including Exit Sub.
        Dim sr As New StreamReader(New FileStream(_sPath, FileMode.Open), System.Text.Encoding.Default)
        Try
            _dtArq = New DataTable
            With _dtArq.Columns
                .Add("COD_PRODUTO")
                .Add("QTD_CONTADA")
                .Add("COD_USUARIO")
                .Add("HIS_MOVIMENTACAO")
                .Add("DTA_MOVIMENTACAO")
            End With
            Do While sr.EndOfStream = False
                sField = sr.ReadLine
                If sField.Trim <> String.Empty Then
                    ' The line is padded with PadR to 60 characters before the fixed positions are
                    ' sliced.
                    sLinha = Auxiliares.Publicas.objSTR.PadR(sField, 60, " ")
                    ' Only the first non-blank line is checked for the flag; a blank flag there
                    ' aborts without opening the viewer.
                    If iLin = 0 Then
                        sFlgOp = Trim(sLinha.Substring(47, 1))
                        If sFlgOp.Trim = String.Empty Then
                            MessageBox.Show(Me, "Layout do Arquivo Não Localizado, " & vbNewLine &
                                            "Verifique Arquivo Selecionado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                    iLin += 1
                    _oMsg.lblMSG.Text = "Lendo Produto " & iLin & " do Arquivo ... "
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    If sLinha.Trim <> String.Empty Then
                        If sLinha.Length < 54 Then
                            MessageBox.Show(Me, "Linha de Arquivo Invalida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Do
                        End If
                        sCodProd = Trim(sLinha.Substring(0, 13))
                        sData = Trim(sLinha.Substring(13, 5))
                        sDscHist = Trim(sLinha.Substring(18, 10))
                        ' Builds a divisor of "1" followed by iCasasQtd zeros. With iCasasQtd = 3
                        ' it is 1000, so the field "00000012500" at positions 28 to 38 becomes
                        ' 12.5.
                        nQtdUni = "1" & Auxiliares.Publicas.objSTR.PadL("0", ProPublicas.iCasasQtd, "0")
                        nQtd = Convert.ToDecimal(sLinha.Substring(28, 11)) / nQtdUni
                        sNroInv = Trim(sLinha.Substring(39, 8))
                        sTam = sLinha.Substring(48, 6)
                        ' Digits at positions 48 to 53 go through Int64 to drop leading zeros, so
                        ' "000123" becomes "123". A blank or non-numeric value leaves it empty.
                        ' The result becomes the viewer's _sNroInv.
                        If sTam.Trim <> String.Empty AndAlso Auxiliares.Publicas.objAUX.TestNumeroInt(sTam) Then
                            sTam = Convert.ToInt64(sTam)
                        Else
                            sTam = String.Empty
                        End If
                        _dtArq.Rows.Add(sCodProd, nQtd, sData, sDscHist, sNroInv)
                    End If
                End If
            Loop
            If _dtArq.Rows.Count > 0 Then
                ' sDscHist holds the history of the last line read, not the first.
                [oF]._sDscHist = sDscHist
                [oF]._dtArq = _dtArq
                ' Flag mapping: "A" gives operation "E" with alternative codes, "S" gives "S"
                ' without them, and "O" gives "A" with them. Any other flag leaves these viewer
                ' fields unset.
                Select Case sFlgOp.ToUpper
                    Case "A"
                        [oF]._sFlgOpe = "E"
                        [oF]._sNroInv = sTam
                        [oF]._bAlternativo = True
                    Case "S"
                        [oF]._sFlgOpe = "S"
                        [oF]._sNroInv = sTam
                        [oF]._bAlternativo = False
                    Case "O"
                        [oF]._sFlgOpe = "A"
                        [oF]._sNroInv = sTam
                        [oF]._bAlternativo = True
                End Select
                Me.Hide()
                [oF]._sLoja = _sLoja
                [oF].ShowDialog(Me)
                Me.Show()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LayoutPadrao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the alert and the reader even when the loop ends early or an exception was
            ' shown.
            Aux.FechaShow(_oMsg)
            If sr IsNot Nothing Then
                sr.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Attaches the shared GenericConnection to the command and prefills the path with the current
    ''' directory. The caret is placed at the end so the user can type the file name directly.
    ''' </summary>
    Private Sub LerXlxsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _sPath = CurDir() & "\"
            If _sPath <> String.Empty Then
                PesquisaTextBox.Text = _sPath
            End If
            PesquisaTextBox.Select()
            PesquisaTextBox.SelectionStart = PesquisaTextBox.TextLength

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CnvXlxsForm_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Reads layouts 1 to 5 and 10 into _dtArq with columns COD_PRODUTO, QTD_CONTADA, DTA_GERACAO,
    ''' DSC_PRODUTO and QTD_ESTOQUE. Any accepted layout that finishes without an exception returns
    ''' True. Layout 5 can also return False when GeraInventario fails. Exceptions are shown here
    ''' and return False.
    ''' </summary>
    Private Function LerArquivo(ByRef sLayout As String, ByRef sNroInv As String) As Boolean
        Dim sField As String = String.Empty
        Dim sCodProd As String = String.Empty
        Dim sData As String = String.Empty
        Dim sDscHist As String = String.Empty
        Dim sLinha As String = String.Empty
        Dim sr As New StreamReader(New FileStream(_sPath, FileMode.Open), System.Text.Encoding.Default)
        Dim iLin As Integer = 0, iTQtdUni As Integer = 1
        Dim nQtd As Decimal = 0
        Dim bJaLido As Boolean
        Dim oD As New Auxiliares.Data
        Dim sbUpdates As New System.Text.StringBuilder
        Dim sbProduto As New System.Text.StringBuilder
        Dim dtTxt As New DataTable
        Dim dtw As New DataTable
        Dim dr() As DataRow
        Try
            LerArquivo = False
            bJaLido = False
            iLin = 0
            iTQtdUni = 1
            sNroInv = String.Empty
            ' iTQtdUni becomes 10 to the power iCasasQtd, for example 100 for two decimals or 1
            ' for none. Only layout 5 uses it.
            For iC = 0 To ProPublicas.iCasasQtd - 1
                iTQtdUni = iTQtdUni * 10
            Next

            ' The accepted layouts are compared as strings, so a value such as "05" falls to the
            ' Else branch and resets the setting.
            If sLayout = "1" Or sLayout = "2" Or sLayout = "3" Or sLayout = "4" Or sLayout = "5" Or sLayout = "10" Then
                _dtArq.Columns.Clear()
                With _dtArq.Columns
                    .Add("COD_PRODUTO")
                    .Add("QTD_CONTADA")
                    .Add("DTA_GERACAO")
                    .Add("DSC_PRODUTO")
                    .Add("QTD_ESTOQUE")
                End With
                ' dtTxt has the same columns and holds layout 5's raw lines before they are
                ' matched against the database.
                dtTxt.Columns.Clear()
                With dtTxt.Columns
                    .Add("COD_PRODUTO")
                    .Add("QTD_CONTADA")
                    .Add("DTA_GERACAO")
                    .Add("DSC_PRODUTO")
                    .Add("QTD_ESTOQUE")
                End With
                Aux.FechaShow(_oMsg)
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Aguarde... "
                _oMsg.Show(Me)
                ' The string is round-tripped through Int32. Select Case then compares it with the
                ' numeric Case values through Visual Basic's implicit conversion, and with "10" as
                ' a string.
                If sLayout <> String.Empty Then sLayout = Convert.ToInt32(sLayout)
                Select Case sLayout
                    ' Layout 1: code in positions 0 to 19 and quantity in 20 to 25, one row per
                    ' non-blank line with no merging of duplicates.
                    Case 1
                        Do While sr.EndOfStream = False
                            sField = sr.ReadLine
                            If sField.Trim <> String.Empty Then
                                sLinha = Auxiliares.Publicas.objSTR.PadR(sField, 30, " ")
                                sCodProd = Trim(sLinha.Substring(0, 20))
                                nQtd = Trim(Convert.ToDecimal(sLinha.Substring(20, 6)))
                                _dtArq.Rows.Add(sCodProd, nQtd)
                                iLin += 1
                                _oMsg.lblMSG.Text = "Lendo Produto " & iLin & " do Arquivo..."
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()
                            End If
                        Loop
                    ' Layout 2: code in positions 0 to 12 and quantity in 13 to 19, one row per
                    ' non-blank line.
                    Case 2
                        Do While sr.EndOfStream = False
                            sField = sr.ReadLine
                            If sField.Trim <> String.Empty Then
                                sLinha = String.Empty
                                sLinha = Auxiliares.Publicas.objSTR.PadR(sField, 22, " ")
                                sCodProd = Trim(sLinha.Substring(0, 13))
                                nQtd = Trim(Convert.ToDecimal(sLinha.Substring(13, 7)))
                                _dtArq.Rows.Add(sCodProd, nQtd)
                                iLin += 1
                                _oMsg.lblMSG.Text = "Lendo Produto " & iLin & " do Arquivo... "
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()
                            End If
                        Loop
                    ' Layout 3: each line is one scan of a 13-character code counting as 1. A
                    ' repeated code raises the existing row's count through a linear search, so
                    ' three lines of the same code give one row with quantity 3.
                    Case 3
                        Do While sr.EndOfStream = False
                            sField = sr.ReadLine
                            If sField.Trim <> String.Empty Then
                                sLinha = Auxiliares.Publicas.objSTR.PadR(sField, 14, " ")
                                sCodProd = Trim(sLinha.Substring(0, 13))
                                nQtd = 1
                                bJaLido = False
                                If _dtArq.Rows.Count > 0 Then
                                    For x As Integer = 0 To _dtArq.Rows.Count - 1
                                        If _dtArq.Rows(x).Item("COD_PRODUTO").ToString = sCodProd Then
                                            nQtd = Convert.ToDecimal(_dtArq.Rows(x).Item("QTD_CONTADA")) + 1
                                            _dtArq.Rows(x).Item("QTD_CONTADA") = nQtd
                                            bJaLido = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                If bJaLido = False Then
                                    _dtArq.Rows.Add(sCodProd, nQtd)
                                    sCodProd = String.Empty
                                End If
                                iLin += 1
                                _oMsg.lblMSG.Text = "Lendo Produto " & iLin & " do Arquivo... "
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()
                            End If
                        Loop
                        If _dtArq.Rows.Count = 0 Then
                            If sCodProd <> String.Empty Then
                                _dtArq.Rows.Add(sCodProd, nQtd)
                            End If
                        End If
                    ' Layout 4: a six-character date built from positions 6 to 11, code from 12 to
                    ' 24 and quantity from 47 to 54.
                    Case 4
                        Do While sr.EndOfStream = False
                            sField = sr.ReadLine
                            If sField.Trim <> String.Empty Then
                                sLinha = Auxiliares.Publicas.objSTR.PadR(sField, 30, " ")
                                sData = Trim(sLinha.Substring(6, 2))
                                sData &= Trim(sLinha.Substring(8, 2))
                                sData &= Trim(sLinha.Substring(10, 2))
                                sCodProd = Trim(sLinha.Substring(12, 13))
                                nQtd = Trim(Convert.ToDecimal(sLinha.Substring(47, 8)))
                                _dtArq.Rows.Add(sCodProd, nQtd, sData)
                                iLin += 1
                                _oMsg.lblMSG.Text = "Lendo Produto " & iLin & " do Arquivo... "
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()
                            End If
                        Loop
                    ' Layout 5: the batch size for database lookups comes from [COLETOR] CONTADOR
                    ' in ONLINE.INI in the current directory, default 1000. A non-integer value is
                    ' rewritten as "1000".
                    Case 5
                        sDscHist = "1000"
                        Auxiliares.Publicas.objINI.VarIni("COLETOR", "CONTADOR", sDscHist, CurDir() & "\ONLINE.INI", "RW")
                        If Auxiliares.Publicas.objAUX.TestNumeroInt(sDscHist) = False Then
                            sDscHist = "1000"
                            Auxiliares.Publicas.objINI.VarIni("COLETOR", "CONTADOR", sDscHist, CurDir() & "\ONLINE.INI", "W")
                        End If
                        iLin = 0
                        Do While sr.EndOfStream = False
                            iLin += 1
                            _oMsg.lblMSG.Text = "Lendo Produto " & iLin & " do Arquivo... "
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()
                            ' Lines are read inside PadR, so iLin counts blank lines too, but only
                            ' non-blank lines become rows.
                            sLinha = Auxiliares.Publicas.objSTR.PadR(sr.ReadLine, 30, " ")
                            If sLinha.Trim <> String.Empty Then
                                sCodProd = Trim(sLinha.Substring(0, 13))
                                ' The integer at positions 13 to 23 is divided by iTQtdUni. With
                                ' iCasasQtd = 3, "00000002500" gives 2.5. The date of every row is
                                ' the company's billing date.
                                nQtd = Trim(Convert.ToInt32(sLinha.Substring(13, 11)) / iTQtdUni)
                                sData = oD.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))
                                If sbProduto.ToString <> String.Empty Then sbProduto.Append(",")
                                sbProduto.AppendLine("'" & sCodProd & "'")
                                dtTxt.Rows.Add(sCodProd, nQtd, sData)
                            End If
                        Loop
                        If dtTxt.Rows.Count > 0 Then
                            If sbProduto.ToString <> String.Empty Then
                                For x As Integer = 0 To dtTxt.Rows.Count - 1
                                    With dtTxt.Rows(x)
                                        If sbUpdates.ToString <> String.Empty Then sbUpdates.Append(",")
                                        ' Quotes in the code are doubled because the codes are
                                        ' joined into a quoted, comma-separated list for
                                        ' SelectProdAlt.
                                        sbUpdates.AppendLine("'" & .Item("COD_PRODUTO").ToString.Replace("'", "''") & "'")
                                        If x > 0 Then
                                            ' Queries whenever x is a nonzero multiple of
                                            ' CONTADOR. With 1000, the first query at x = 1000
                                            ' carries 1001 codes and later ones carry 1000 each;
                                            ' the remainder is sent after the loop.
                                            If x Mod Convert.ToInt32(sDscHist) = 0 Then
                                                _oMsg.lblMSG.Text = "Verificando Produto " & x & " de " & dtTxt.Rows.Count - 1
                                                _oMsg.lblMSG.Refresh()
                                                _oMsg.Refresh()
                                                _oComando.CommandText = ClassComando.SelectProdAlt(sbUpdates.ToString, ProPublicas.sCodLoja)
                                                _oAdo.GenericReadSql(dtw, _oComando, "Produto", Nothing, True)
                                                sbUpdates.Clear()
                                            End If
                                        End If
                                    End With
                                Next
                                If sbUpdates.ToString <> String.Empty Then
                                    _oMsg.lblMSG.Text = "Verificando Produto "
                                    _oMsg.lblMSG.Refresh()
                                    _oMsg.Refresh()
                                    _oComando.CommandText = ClassComando.SelectProdAlt(sbUpdates.ToString, ProPublicas.sCodLoja)
                                    _oAdo.GenericReadSql(dtw, _oComando, "Produto", Nothing, True)
                                End If
                            End If
                            If dtw.Rows.Count > 0 Then
                                For i As Integer = 0 To dtTxt.Rows.Count - 1
                                    _oMsg.lblMSG.Text = "Verificando Produto " & dtTxt.Rows(i).Item("COD_PRODUTO")
                                    _oMsg.lblMSG.Refresh()
                                    _oMsg.Refresh()
                                    ' Each file code is looked up first as COD_PRODUTO, then as
                                    ' COD_PRODUTO1, then as COD_ALTERNATIVO1. A code with no match
                                    ' in any of them is dropped.
                                    dr = dtw.Select("COD_PRODUTO = '" & dtTxt.Rows(i).Item("COD_PRODUTO") & "'")
                                    If dr.Count = 0 Then
                                        dr = dtw.Select("COD_PRODUTO1 = '" & dtTxt.Rows(i).Item("COD_PRODUTO") & "'")
                                    End If
                                    If dr.Count = 0 Then
                                        dr = dtw.Select("COD_ALTERNATIVO1 = '" & dtTxt.Rows(i).Item("COD_PRODUTO") & "'")
                                    End If
                                    If dr.Count > 0 Then
                                        ' Matches are merged under the primary COD_PRODUTO, so
                                        ' different codes for the same product add into one row.
                                        If _dtArq.Select("COD_PRODUTO = '" & dr(0).Item("COD_PRODUTO") & "'").Count > 0 Then
                                            For j As Integer = 0 To _dtArq.Rows.Count - 1
                                                If _dtArq.Rows(j).Item("COD_PRODUTO") = dr(0).Item("COD_PRODUTO") Then
                                                    _dtArq.Rows(j).Item("QTD_CONTADA") = Convert.ToDecimal(_dtArq.Rows(j).Item("QTD_CONTADA")) + Convert.ToDecimal(dtTxt.Rows(i).Item("QTD_CONTADA"))
                                                    Exit For
                                                End If
                                            Next
                                        Else
                                            ' A new row takes its description, and stock from
                                            ' QTA_ESTOQUE, out of the query result.
                                            _dtArq.Rows.Add(dr(0).Item("COD_PRODUTO"), dtTxt.Rows(i).Item("QTD_CONTADA"), dtTxt.Rows(i).Item("DTA_GERACAO"), dr(0).Item("DSC_PRODUTO").ToString, dr(0).Item("QTA_ESTOQUE"))
                                        End If
                                    End If
                                Next
                                If _dtArq.Rows.Count > 0 Then
                                    ' GeraInventario returns the inventory number through sNroInv,
                                    ' which F12Button_Click passes on to LayoutIni.
                                    If Not GeraInventario(sNroInv, _dtArq) Then Return False
                                End If
                            End If
                        End If

                    ' Layout 10: code in the first 20 characters and the rest read as the
                    ' quantity. Dots become commas before Decimal.TryParse, which follows the
                    ' current culture.
                    Case "10"
                        Dim ltTxt As New List(Of ProdutosTXT)
                        Dim idx As Integer
                        iLin = 0
                        Do While sr.EndOfStream = False
                            iLin += 1
                            If iLin > 0 Then
                                If iLin Mod 20 = 0 Then
                                    _oMsg.lblMSG.Text = "Lendo Produto " & iLin & " do Arquivo..."
                                    _oMsg.lblMSG.Refresh()
                                    _oMsg.Refresh()
                                End If
                            End If
                            sField = sr.ReadLine
                            If sField.Trim <> String.Empty Then
                                sField = sField.PadRight(255)
                                sCodProd = sField.Substring(0, 20).Trim
                                sField = sField.Substring(20).Trim.Replace(".", ",")
                                nQtd = 0
                                If sField <> String.Empty Then
                                    Decimal.TryParse(sField, nQtd)
                                End If
                                ' An unparseable, missing or zero quantity counts as 1. For
                                ' example, a code read with "2.5" and again with a blank quantity
                                ' totals 3.5.
                                If nQtd = 0 Then nQtd = 1
                                idx = ltTxt.FindIndex(Function(oItem) oItem.CodProduto = sCodProd)
                                If idx > -1 Then
                                    ltTxt(idx).Quantidade += nQtd
                                Else
                                    ltTxt.Add(New ProdutosTXT() With {.CodProduto = sCodProd, .Quantidade = nQtd})
                                End If
                            End If
                        Loop
                        ' Rows go into _dtArq in the order each code first appeared.
                        For Each oTxt As ProdutosTXT In ltTxt
                            _dtArq.Rows.Add(oTxt.CodProduto, oTxt.Quantidade)
                        Next
                End Select
                LerArquivo = True
            Else
                ' For an unknown layout the setting is rewritten as "0" with mode "W" and the
                ' function returns False.
                sLayout = "0"
                Almevik.ProPublicas.Configuracao(Me, "COLETOR", "LayOut Entrada", sLayout,
                                                    Almevik.ProPublicas.ConfiguracaoEnum.ConfiguraçãoLocal,
                                                    String.Empty, _sLoja, Auxiliares.Auxiliar.TipoConexao.ViaArquivoIni, "W")
            End If
        Catch ex As Exception
            LerArquivo = False
            MessageBox.Show(Me, ex.Message, "Erro LerArquivo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The alert and reader are closed on success, on failure and on early return.
            Aux.FechaShow(_oMsg)
            If sr IsNot Nothing Then
                sr.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns NRO_INVENTARIO for the current store only when the query yields exactly one row.
    ''' Zero or several rows give an empty string, and GeraInventario then writes nothing.
    ''' </summary>
    Private Function PegaNroInv() As String
        Dim dtw As New DataTable
        Try
            PegaNroInv = String.Empty
            _oComando.CommandText = ClassComando.NroInventario

            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
            If _oAdo.GenericReadSql(dtw, _oComando, "Inventario", Nothing, True) Then
                If dtw.Rows.Count = 1 Then
                    PegaNroInv = dtw.Rows(0).Item("NRO_INVENTARIO").ToString
                End If
            End If
        Catch ex As Exception
            PegaNroInv = String.Empty
            MessageBox.Show(Me, ex.Message, "Erro PegaNroInv", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Keyboard shortcuts: F9 (120) closes the form, F12 (123) runs the import, and Enter (13)
    ''' opens the file dialog only when the box is blank. Each calls the button handler directly
    ''' with the text box as sender.
    ''' </summary>
    Private Sub PesquisaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PesquisaTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case 120
                    F9Button_Click(sender, New EventArgs)
                Case 13
                    If PesquisaTextBox.Text.Trim = String.Empty Then
                        PesquisaButton_Click(sender, New EventArgs)
                    End If
                Case 123
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
