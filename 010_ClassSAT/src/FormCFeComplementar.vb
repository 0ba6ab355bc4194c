' Loads a saved CF-e XML, lets the operator pick some of its items, shows their tax data in an
' editable grid and sends a new sale built from those items to the SAT device. ButtonXML_Click
' reads and deserializes the file into oXMLOrigem, SelecionarProdutos asks which items to use, and
' DGVTela fills the grid and the matching oImposto list through GetImpostos. F12 checks the
' displayed key and calls EnviarVenda, which pairs each grid row with its source item and tax
' record by nItem and passes products, one payment and a sale header to Generico. Both shared
' fields must be filled by loading before sending, and LimparTela resets them. The window closes
' only through Sair, which sets bClose.
Imports System.IO
Imports System.Xml.Serialization
Imports Auxiliares
Imports Auxiliares.Publicas
Imports SAT

Public Class FormCFeComplementar

    ''' <summary>
    ''' Deserialized source document; set only by a successful load and cleared by LimparTela, by
    ''' Sair(False) and when the operator confirms a changed key.
    ''' </summary>
    Private oXMLOrigem As envCFeCFe = Nothing
    ''' <summary>
    ''' Tax data for each row shown in the grid, tagged with the item's nItem; rebuilt by DGVTela
    ''' and looked up by nItem in EnviarVenda, not by row index.
    ''' </summary>
    Private oImposto As List(Of clsImpostos) = Nothing
    ''' <summary>
    ''' Gate read by FormClosing; while False every close request is cancelled, so Sair is the only
    ''' way out.
    ''' </summary>
    Private bClose As Boolean = False

    Public Sub New()

        ' Chamada òs-projetada requerida por cada herdeira de Windows Form.

        Call InitializeComponent()

        ControlBox = True
        ShowIcon = False
        MinimizeBox = True
        MaximizeBox = False
        Me.Text = "Chave (XML)"
        ShowInTaskbar = False
        FormBorderStyle = FormBorderStyle.FixedSingle

        ' The key box matches the form background and is read-only, so it serves as a display
        ' filled from the loaded XML rather than an input field.
        TextBoxChave.BackColor = BackColor
        TextBoxChave.ForeColor = Color.Maroon
        TextBoxChave.ReadOnly = True

        ' Add qualquer início á Inicialização apòs a chamada InitializeComponent().

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            ' &H112 is WM_SYSCOMMAND and &HF020 is SC_MINIMIZE; returning before MyBase.WndProc
            ' swallows the minimize, so the form itself is never minimized and
            ' objAUX.MostrarDesktop runs instead.
            Case &H112
                If m.WParam.ToInt32 = &HF020 Then
                    'When windows is minimized
                    objAUX.MostrarDesktop()
                    Exit Sub
                End If
        End Select
        MyBase.WndProc(m)
    End Sub

    'Remove Fechar com Alt + F4
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' &H200 is the Win32 CS_NOCLOSE class style, which disables the system menu's close
            ' command; together with the FormClosing gate it keeps the window open until Sair
            ' runs.
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            ' The Enabled check ignores a repeat call while one is still running, which matters
            ' because the F9 key calls this handler directly as well as through the button.
            If F9Button.Enabled Then

                F9Button.Enabled = False

                Sair(False)

            End If

        Catch objErro As Exception
            MessageBox.Show(Me, objErro.Message, "Erro (F9Button_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F9Button.Enabled = True
        End Try

    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Try

            If F12Button.Enabled Then

                F12Button.Enabled = False

                ' The trimmed text is written back so the length check and the comparison with
                ' PegaChave both see the same value.
                TextBoxChave.Text = TextBoxChave.Text.Trim()

                ' A key needs at least 36 characters to be accepted; anything shorter shows the
                ' invalid-key message and returns focus to the XML button.
                If TextBoxChave.Text <> String.Empty AndAlso TextBoxChave.Text.Length > 35 Then

                    ' PegaChave keeps only the leading digits of infCFe.Id, so the displayed key
                    ' must match that digit string exactly; any difference asks for confirmation,
                    ' and No returns focus without sending.
                    If oXMLOrigem IsNot Nothing AndAlso TextBoxChave.Text <> PegaChave(oXMLOrigem) Then
                        If MessageBox.Show(Me, "Chave Modificada Pelo Usuário" & vbNewLine & "Continuar Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            ButtonXML.Select()
                            Exit Try
                        End If
                        oXMLOrigem = Nothing
                    End If

                    ' Success clears the screen so the same document cannot be sent twice by a
                    ' second F12; on failure the loaded data stays for another try.
                    If EnviarVenda() Then

                        MessageBox.Show(Me, "Venda Enviada com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                        LimparTela()

                        ButtonXML.Select()

                    End If

                Else

                    MessageBox.Show(Me, "Chave Inválida", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                    ButtonXML.Select()

                End If

            End If

        Catch objErro As Exception
            MessageBox.Show(Me, objErro.Message, "Erro (F12Button_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F12Button.Enabled = True
        End Try

    End Sub

    Private Sub ButtonXML_Click(sender As Object, e As EventArgs) Handles ButtonXML.Click

        Dim frmAlerta As FrmShowAlert = Nothing
        Dim dtProd As DataTable = Nothing

        Try

            Dim sPath = ".\SAT\XML\"

            ' The XML folder comes from the "Path XML" entry of ssintg.ini in the current
            ' directory, with ".\SAT\XML\" as the default value.
            objINI.VarInis("SAT Geral", "Path XML", sPath, System.IO.Path.Combine(CurDir(), "ssintg.ini"), "R")

            ' The folder is created if absent so the dialog's InitialDirectory always points to an
            ' existing path.
            If Not Directory.Exists(sPath) Then

                Directory.CreateDirectory(sPath)

            End If

            OpenFileDialog1.AddExtension = False
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True
            OpenFileDialog1.Multiselect = False
            OpenFileDialog1.InitialDirectory = sPath
            OpenFileDialog1.FileName = ""
            If OpenFileDialog1.ShowDialog <> DialogResult.Cancel AndAlso OpenFileDialog1.FileName <> String.Empty Then

                ' The wait alert appears only after a file has been chosen; the Finally block
                ' closes it on every path, including exceptions.
                Auxiliar.IniciaShow(frmAlerta, "Aguarde, Carregando XML !", Me, 0, True)

                ' Clearing first sets oXMLOrigem to Nothing, so a failed parse below leaves no
                ' earlier document behind for F12 to send.
                LimparTela()

                Dim sXML As String = ""

                TextBoxChave.Text = ""

                sXML = File.ReadAllText(OpenFileDialog1.FileName)

                If sXML <> String.Empty Then

                    ' Both the parse result and a non-null object are required; the product picker
                    ' then decides whether the grid is filled at all, and cancelling it leaves an
                    ' empty screen.
                    If GerarXMLToClass02(sXML, oXMLOrigem) AndAlso oXMLOrigem IsNot Nothing Then

                        If SelecionarProdutos(dtProd) Then

                            DGVTela(dtProd)

                            TextBoxChave.Text = PegaChave(oXMLOrigem)

                            ' The source coupon number from ide.nCFe goes into the observation
                            ' text, which EnviarVenda sends as the promotional message line.
                            TextBoxObservacao.Text = "Cupom de Origem - " & oXMLOrigem.infCFe.ide.nCFe

                            DataGridViewProd.Focus()
                            DataGridViewProd.Select()

                        End If

                    Else

                        MessageBox.Show("Erro ao Validar Arquivo XML", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                    End If

                Else

                    MessageBox.Show("Erro ao Ler Arquivo XML", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                End If
            End If

        Catch objErro As Exception
            LimparTela()
            MessageBox.Show(objErro.Message, "Erro (ButtonXML_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Auxiliar.FechaShow(frmAlerta)
        End Try

    End Sub

    ''' <summary>
    ''' Deserializes an XML string into T with the root element forced to the name "CFe", so a file
    ''' whose root is &lt;CFe&gt; maps onto the envCFeCFe type; any exception turns into a False
    ''' result.
    ''' </summary>
    Private Function GerarXMLToClass02(Of T)(ByVal sXML As String, ByRef objeto As T) As Boolean

        GerarXMLToClass02 = False

        Try

            Dim root As XmlRootAttribute = New XmlRootAttribute()
            root.ElementName = "CFe"
            root.IsNullable = True

            Dim reader = Xml.XmlReader.Create(New StringReader(sXML))
            Dim serializer As New XmlSerializer(GetType(T), root)

            ' objeto is assigned only after Deserialize returns, so on failure the caller's
            ' variable keeps its previous value.
            objeto = serializer.Deserialize(reader)

            GerarXMLToClass02 = True

        Catch objException As Exception
            GerarXMLToClass02 = False
        End Try

    End Function

    ''' <summary>
    ''' Deserializes an infCFe fragment directly into envCFeCFeInfCFe with namespace processing
    ''' switched off.
    ''' </summary>
    Private Function Convert(sXML As String) As envCFeCFeInfCFe

        Using oSR As TextReader = New StringReader(sXML)

            Using reader = New Xml.XmlTextReader(oSR)

                ' With Namespaces off, the XmlTextReader treats xmlns attributes as ordinary
                ' attributes, so a fragment without the serializer's expected namespace still
                ' matches the type's element names.
                reader.Namespaces = False

                Dim serializer As New XmlSerializer(GetType(envCFeCFeInfCFe))

                Convert = serializer.Deserialize(reader)

            End Using

        End Using

    End Function

    ''' <summary>
    ''' Rebuilds the product grid from the rows chosen in SelecionarProdutos, pulling each item's
    ''' data from oXMLOrigem by its ide_seq value and its taxes from GetImpostos; columns from CFOP
    ''' onward are editable so the operator can adjust tax codes before sending.
    ''' </summary>
    Private Sub DGVTela(dtSelecao As DataTable)

        Try

            DataGridViewProd.Font = New Font("Courier New", 9, FontStyle.Regular)
            ' Columns and rows are recreated on every call so loading another file never stacks a
            ' second set of columns.
            DataGridViewProd.Columns.Clear()
            DataGridViewProd.Rows.Clear()
            DataGridViewProd.RowHeadersVisible = False
            DataGridViewProd.EditMode = DataGridViewEditMode.EditOnEnter
            DataGridViewProd.AllowUserToAddRows = False

            DataGridViewProd.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            DataGridViewProd.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            DataGridViewProd.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridViewProd.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' The column names here are the keys EnviarVenda uses to read the cells back, so
            ' renaming one means changing both methods.
            DataGridViewProd.Columns.Add("ide_seq", "SEQ")
            DataGridViewProd.Columns("ide_seq").Width = 50
            DataGridViewProd.Columns("ide_seq").ReadOnly = True

            DataGridViewProd.Columns.Add("cod_produto", "Código")
            DataGridViewProd.Columns("cod_produto").Width = 110
            DataGridViewProd.Columns("cod_produto").ReadOnly = True

            DataGridViewProd.Columns.Add("cod_gtinean", "GTIN/EAN")
            DataGridViewProd.Columns("cod_gtinean").Width = 110
            DataGridViewProd.Columns("cod_gtinean").ReadOnly = True

            DataGridViewProd.Columns.Add("dsc_produto", "Descrição")
            DataGridViewProd.Columns("dsc_produto").Width = 290
            DataGridViewProd.Columns("dsc_produto").ReadOnly = True

            DataGridViewProd.Columns.Add("cod_cfop", "CFOP")
            DataGridViewProd.Columns("cod_cfop").Width = 50
            DataGridViewProd.Columns("cod_cfop").ReadOnly = False

            DataGridViewProd.Columns.Add("cod_cst", "CST")
            DataGridViewProd.Columns("cod_cst").Width = 50
            DataGridViewProd.Columns("cod_cst").ReadOnly = False

            DataGridViewProd.Columns.Add("per_tributo", "T (%)")
            DataGridViewProd.Columns("per_tributo").Width = 50
            DataGridViewProd.Columns("per_tributo").ReadOnly = False

            DataGridViewProd.Columns.Add("vBC", "Base ICMS")
            DataGridViewProd.Columns("vBC").Width = 100
            DataGridViewProd.Columns("vBC").ReadOnly = False

            DataGridViewProd.Columns.Add("cod_cest", "CEST")
            DataGridViewProd.Columns("cod_cest").Width = 75
            DataGridViewProd.Columns("cod_cest").ReadOnly = False

            DataGridViewProd.Columns.Add("cod_ncm", "NCM")
            DataGridViewProd.Columns("cod_ncm").Width = 75
            DataGridViewProd.Columns("cod_ncm").ReadOnly = False

            DataGridViewProd.Columns.Add("cod_pis", "PIS")
            DataGridViewProd.Columns("cod_pis").Width = 50
            DataGridViewProd.Columns("cod_pis").ReadOnly = False

            DataGridViewProd.Columns.Add("per_pis", "PIS (%)")
            DataGridViewProd.Columns("per_pis").Width = 50
            DataGridViewProd.Columns("per_pis").ReadOnly = False

            DataGridViewProd.Columns.Add("cod_cofins", "COFINS")
            DataGridViewProd.Columns("cod_cofins").Width = 50
            DataGridViewProd.Columns("cod_cofins").ReadOnly = False

            DataGridViewProd.Columns.Add("per_cofins", "COFINS (%)")
            DataGridViewProd.Columns("per_cofins").Width = 50
            DataGridViewProd.Columns("per_cofins").ReadOnly = False


            ' Rows were cleared above, so iCont is 0 and both loops run once for each selected
            ' row; with three selected items, three blank rows are added and then filled by index
            ' 0 to 2.
            Dim iCont As Integer = DataGridViewProd.Rows.Count

            For iSeq As Integer = 0 To (dtSelecao.Rows.Count - 1) - iCont

                DataGridViewProd.Rows.Add()

            Next iSeq

            Dim oItem As envCFeCFeInfCFeDet = Nothing
            Dim oImp As clsImpostos = Nothing

            ' The tax list is recreated here, so it always describes only the rows of the current
            ' grid.
            oImposto = New List(Of clsImpostos)

            For iSeq As Integer = 0 To (dtSelecao.Rows.Count - 1) - iCont

                Dim sSeq As String = dtSelecao.Rows(iSeq)("ide_seq").ToString()

                ' Selection rows hold nItem as text, so each one is matched back to its det entry;
                ' a row with no match stays blank and gets no tax record.
                oItem = oXMLOrigem.infCFe.det.FirstOrDefault(Function(oItem1) oItem1.nItem = sSeq)

                If oItem IsNot Nothing Then

                    GetImpostos(oItem, oImp)

                    ' The tax record is tagged with the item number so EnviarVenda can find it
                    ' with FindIndex regardless of row order.
                    oImp.nItem = sSeq

                    DataGridViewProd.Rows(iSeq).Cells("ide_seq").Value = oItem.nItem
                    DataGridViewProd.Rows(iSeq).Cells("cod_produto").Value = oItem.prod.cProd
                    DataGridViewProd.Rows(iSeq).Cells("cod_gtinean").Value = oItem.prod.cEAN
                    DataGridViewProd.Rows(iSeq).Cells("dsc_produto").Value = oItem.prod.xProd
                    DataGridViewProd.Rows(iSeq).Cells("dsc_produto").Style.Alignment = DataGridViewContentAlignment.MiddleLeft

                    DataGridViewProd.Rows(iSeq).Cells("cod_cfop").Value = oItem.prod.CFOP
                    DataGridViewProd.Rows(iSeq).Cells("cod_cst").Value = oImp.CST

                    ' The Base ICMS column starts with the item's vItem and becomes the item value
                    ' actually sent, since EnviarVenda takes svItem from this cell.
                    DataGridViewProd.Rows(iSeq).Cells("vBC").Value = oItem.prod.vItem
                    DataGridViewProd.Rows(iSeq).Cells("per_tributo").Value = oImp.pICMS

                    DataGridViewProd.Rows(iSeq).Cells("cod_cest").Value = oImp.CEST
                    DataGridViewProd.Rows(iSeq).Cells("cod_ncm").Value = oItem.prod.NCM

                    DataGridViewProd.Rows(iSeq).Cells("cod_pis").Value = oImp.PISCST
                    DataGridViewProd.Rows(iSeq).Cells("per_pis").Value = oImp.pPIS

                    DataGridViewProd.Rows(iSeq).Cells("cod_cofins").Value = oImp.COFINSCST
                    DataGridViewProd.Rows(iSeq).Cells("per_cofins").Value = oImp.pCOFINS

                    oImposto.Add(oImp)

                End If

            Next iSeq

        Catch ex As Exception
            ' Errors are rethrown with the method name in front so the caller's message box shows
            ' which step failed.
            Throw New Exception("DGVTela: " & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the SAT sale from the grid and oXMLOrigem and passes it to Generico; returns True
    ''' only if _bRealizou is True after that call, and rethrows any exception with its own name as
    ''' prefix.
    ''' </summary>
    Private Function EnviarVenda() As Boolean

        Dim objCluster As ImpressoraSat
        Dim lstFormassPgt As List(Of PagamentoSat)
        Dim objFormaPgt As PagamentoSat
        Dim lstProds As List(Of ProdutoSat)
        Dim objProd As ProdutoSat
        Dim objVenda As VendaSat
        Dim objRetorno As RetornoSat

        EnviarVenda = False

        Try

            objCluster = New ImpressoraSat
            lstFormassPgt = New List(Of PagamentoSat)
            objFormaPgt = New PagamentoSat

            lstProds = New List(Of ProdutoSat)
            objProd = New ProdutoSat

            objVenda = New VendaSat
            objRetorno = New RetornoSat

            Dim iNroCFOP, [iN], iProd As Integer
            Dim dVlDescontos, dVlAcrescimos As Decimal
            Dim sVl As String

            [iN] = 1
            iNroCFOP = 0
            dVlDescontos = 0
            dVlAcrescimos = 0

            'GRAVA CLUSTER PARA IMPRESSORA
            If String.IsNullOrEmpty(sWinDir) Then
                ' sWinDir is looked up only when empty, so a value set elsewhere is kept and both
                ' 7shop.ini reads below use the same folder.
                sWinDir = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
            End If

            sVl = ""
            objINI.VarIni("SAT", "Impressora", sVl, System.IO.Path.Combine(sWinDir, "7shop.ini"), "R")
            objCluster.sTerminal = "999"
            ' The printer port is the third ";"-separated field of the "Impressora" entry, trimmed
            ' and upper-cased.
            objCluster.sPorta = objSTR.RetString(sVl, ";", 3).Trim.ToUpper

            sVl = "115200"
            ' The speed is read with 115200 as its default value and sent with a trailing ";" as
            ' the port configuration.
            objINI.VarIni("SAT", "Impressora Velocidade", sVl, System.IO.Path.Combine(sWinDir, "7shop.ini"), "RW")
            objCluster.sPortaCfg = sVl & ";"

            objVenda.lsMsgPromocional = New List(Of String)

            objVenda.lsMsgPromocional.Add(TextBoxObservacao.Text.Trim)

            objVenda.sAcrDesc = "D$"
            objVenda.sCnpj = ""
            objVenda.sDtaVda = objDATA.DToST(drEmpresa("dta_faturamento"), True)
            objVenda.sInfo = ""
            objVenda.sNome = ""
            ' The sale number is the second space-separated field of the formatted current time
            ' with colons removed, cut to six characters and prefixed with 9; a field of
            ' "14:05:33" gives "140533" and then "9140533".
            objVenda.sNroVda = objSTR.RetString(objDATA.DToST(Now), " ", 2).Replace(":", "").Substring(0, 6)
            objVenda.sNroVda = 9 & objVenda.sNroVda
            objVenda.sNrSerie = "99"

            objVenda.sStReg = "R"
            objVenda.sValorAcrDesc = "0,00"
            objVenda.sValorLei12741 = "0,00"

            Dim iPosO As Integer = -1
            Dim iPosI As Integer = -1
            'grava formas pagamentos

            iProd = 0

            ' One cash payment with form code "01" is built; its value grows as each product is
            ' added below.
            objFormaPgt.dValor = 0
            objFormaPgt.sFormaPgt = "01"
            objFormaPgt.sAdmC = ""

            For Each oItem As DataGridViewRow In DataGridViewProd.Rows

                Dim sSeq As String = oItem.Cells("ide_seq").Value.ToString()

                ' Each grid row must match both a det entry and a tax record by nItem; a row
                ' missing either is skipped and adds nothing to the products or the payment total.
                iPosO = oXMLOrigem.infCFe.det.ToList().FindIndex(Function(oProd) oProd.nItem = sSeq)

                iPosI = oImposto.FindIndex(Function(oImp) oImp.nItem = sSeq)

                If iPosO > -1 AndAlso
                   iPosI > -1 Then

                    objProd = New ProdutoSat

                    iProd += 1

                    ' Null strings get defaults first so the Replace and Parse calls below do not
                    ' fail on missing optional fields.
                    oXMLOrigem.infCFe.det(iPosO).prod.cProd = If(oXMLOrigem.infCFe.det(iPosO).prod.cProd, "")
                    oXMLOrigem.infCFe.det(iPosO).prod.cEAN = If(oXMLOrigem.infCFe.det(iPosO).prod.cEAN, "")

                    oXMLOrigem.infCFe.det(iPosO).prod.vDesc = If(oXMLOrigem.infCFe.det(iPosO).prod.vDesc, "")
                    oXMLOrigem.infCFe.det(iPosO).prod.vRatDesc = If(oXMLOrigem.infCFe.det(iPosO).prod.vRatDesc, "0,0")
                    oXMLOrigem.infCFe.det(iPosO).prod.vRatAcr = If(oXMLOrigem.infCFe.det(iPosO).prod.vRatAcr, "0,0")

                    ' Replacing "." with "," lets Decimal.Parse read the XML's point decimals
                    ' under a culture that uses a comma; "1.50" becomes "1,50" and adds 1.50 to
                    ' the discount total.
                    dVlDescontos += Decimal.Parse(oXMLOrigem.infCFe.det(iPosO).prod.vRatDesc.Replace(".", ","))
                    dVlAcrescimos += Decimal.Parse(oXMLOrigem.infCFe.det(iPosO).prod.vRatAcr.Replace(".", ","))

                    ' sSeq is reused here for the CST code padded to three digits, so "41" from an
                    ' ICMS40 record becomes "041" and falls into the case below.
                    sSeq = oItem.Cells("cod_cst").Value.ToString().PadLeft(3, "0")

                    objProd.sCodSitIcms = sSeq

                    ' When an EAN exists it replaces the product code, so the code sent is the EAN
                    ' whenever one is present.
                    If oXMLOrigem.infCFe.det(iPosO).prod.cEAN <> String.Empty Then
                        oXMLOrigem.infCFe.det(iPosO).prod.cProd = oXMLOrigem.infCFe.det(iPosO).prod.cEAN
                    End If

                    ' The ICMS code comes from the grid's possibly edited CST cell, not from the
                    ' sCodTributacao GetImpostos computed: 041 or 300 give N, 060 or 500 give FF,
                    ' 040 gives I, and every other code gives T.
                    Select Case sSeq
                        Case "041", "300"
                            objProd.sIcms = "N"
                        Case "060", "500"
                            objProd.sIcms = "FF"
                        Case "040"
                            objProd.sIcms = "I"
                        Case Else
                            objProd.sIcms = "T"
                    End Select

                    ' An empty rate cell becomes "0" and is reformatted with two decimals, which
                    ' also writes the formatted value back into the grid.
                    oItem.Cells("per_tributo").Value = objAUX.FormatDec((If(oItem.Cells("per_tributo").Value, "0")).ToString, 2, True)

                    ' A positive rate is appended without separators and padded to four digits, so
                    ' a formatted rate of 7,00 becomes 700, then 0700, and a T code becomes T0700;
                    ' a zero rate leaves the bare letter code.
                    If oItem.Cells("per_tributo").Value > 0 Then
                        objProd.sIcms &= oItem.Cells("per_tributo").Value.ToString.Replace(".", "").Replace(",", "").PadLeft(4, "0")
                    End If

                    oItem.Cells("per_pis").Value = objAUX.FormatDec((If(oItem.Cells("per_pis").Value, "0")).ToString, 2, True)
                    oItem.Cells("per_cofins").Value = objAUX.FormatDec((If(oItem.Cells("per_cofins").Value, "0")).ToString, 2, True)

                    ' Empty CEST and NCM cells are replaced with empty strings so the ToString and
                    ' Trim calls below do not fail.
                    oItem.Cells("cod_cest").Value = objAUX.GetValueNothing(oItem.Cells("cod_cest").Value, "")
                    oItem.Cells("cod_ncm").Value = objAUX.GetValueNothing(oItem.Cells("cod_ncm").Value, "")

                    objProd.sCest = oItem.Cells("cod_cest").Value.ToString.Trim()
                    objProd.sCfop = oItem.Cells("cod_cfop").Value.ToString.Trim()
                    objProd.sCodCofins = oItem.Cells("cod_cofins").Value.ToString.Trim()
                    objProd.sCodPis = oItem.Cells("cod_pis").Value.ToString.Trim()

                    objProd.sCodPrd = oXMLOrigem.infCFe.det(iPosO).prod.cProd

                    objProd.sDesconto = oXMLOrigem.infCFe.det(iPosO).prod.vDesc.Replace(".", ",")

                    objProd.sDscPrd = oXMLOrigem.infCFe.det(iPosO).prod.xProd
                    objProd.sIndRegra = oXMLOrigem.infCFe.det(iPosO).prod.indRegra
                    objProd.sLeiImposto = "0,00"
                    objProd.sModBc = "0"

                    objProd.sNcm = oItem.Cells("cod_ncm").Value.ToString.Trim
                    objProd.sOrigemIcms = oImposto(iPosI).Origem

                    ' PIS and COFINS rates are sent as digit strings with the separators removed,
                    ' as done for the ICMS rate above.
                    objProd.sPerCofins = oItem.Cells("per_cofins").Value.ToString.Replace(".", "").Replace(",", "")
                    objProd.sPerPis = oItem.Cells("per_pis").Value.ToString.Replace(".", "").Replace(",", "")

                    objProd.sQtd = oXMLOrigem.infCFe.det(iPosO).prod.qCom.Replace(".", ",")
                    ' The quantity sent is the fixed string "0,00" and the unit price below is
                    ' "0,000"; the item's amount travels only in svItem.
                    objProd.sQtd = "0,00"

                    objProd.sSeq = iProd.ToString
                    objProd.sUnidade = oXMLOrigem.infCFe.det(iPosO).prod.uCom

                    ' svItem is taken from the editable Base ICMS cell, and an empty value becomes
                    ' "0,00" before it is added to the payment total.
                    objProd.svItem = oItem.Cells("vBC").Value
                    objProd.svItem = If(objProd.svItem, "").Replace(".", ",")

                    objProd.sVlrUnitario = oXMLOrigem.infCFe.det(iPosO).prod.vUnCom.Replace(".", ",")
                    objProd.sVlrUnitario = "0,000"

                    If objProd.svItem = "" Then
                        objProd.svItem = "0,00"
                    End If

                    ' The single payment equals the sum of all item values, so 10,00 and 5,50 give
                    ' a payment of 15,50.
                    objFormaPgt.dValor += CDbl(objProd.svItem)

                    lstProds.Add(objProd)

                End If

            Next oItem

            ' The payment is added once, after the loop, holding the final total.
            objFormaPgt.sValorPgt = objAUX.FormatDec(objFormaPgt.dValor, 2, True)
            lstFormassPgt.Add(objFormaPgt)

            ' Discounts take precedence: with any discount the type stays "D$" and the value is
            ' written with a point; acrescimos are sent only when there is no discount, and with
            ' neither the header keeps "D$" and "0,00".
            If dVlDescontos > 0 Then
                objVenda.sValorAcrDesc = objAUX.FormatDec(dVlDescontos, 2, True).Replace(",", ".")
            ElseIf dVlAcrescimos > 0 Then
                objVenda.sAcrDesc = "A"
                objVenda.sValorAcrDesc = objAUX.FormatDec(dVlAcrescimos, 2, True).Replace(",", ".")
            End If

            ' _bRealizou is cleared before the call so a True left by an earlier sale cannot
            ' report this one as sent.
            _bRealizou = False
            Generico(Me, TipoSat.EnviarDadosVenda, objCluster, lstFormassPgt, lstProds, objVenda, Nothing, objRetorno)

            EnviarVenda = _bRealizou

        Catch objException As Exception
            ' Rethrows with the method name so F12Button_Click's message box shows where the send
            ' failed.
            Throw New Exception("EnviarVenda: " & vbNewLine & objException.Message)
        End Try

    End Function

    ''' <summary>
    ''' Shared handler for Enter, Leave, KeyPress and KeyUp/KeyDown of both text boxes; it finds
    ''' which event raised it by walking the current call stack from the innermost frame and acting
    ''' on the first frame named OnEnter, OnKeyUp, OnLeave or OnKeyPress.
    ''' </summary>
    Private Sub EventTextBoxBackColor(sender As Object, e As EventArgs)

        For Each st As StackFrame In New StackTrace(True).GetFrames()
            If st.GetMethod().Name.ToLower = "onenter" OrElse st.GetMethod().Name.ToLower = "onkeyup" Then
                ' Entering a box, or releasing a key while it is empty, highlights it in blue with
                ' white text and selects its contents.
                If st.GetMethod().Name.ToLower = "onenter" OrElse CType(sender, Control).Text = String.Empty Then
                    If CType(sender, Control).BackColor <> Color.CornflowerBlue Then
                        CType(sender, Control).BackColor = Color.CornflowerBlue
                        CType(sender, Control).ForeColor = Color.White
                    End If
                    If sender.GetType Is GetType(TextBox) Then
                        CType(sender, TextBox).SelectAll()
                    End If
                ElseIf e.GetType Is GetType(KeyEventArgs) AndAlso
                    CType(e, KeyEventArgs).Modifiers = Nothing AndAlso
                    CType(e, KeyEventArgs).KeyData <> Keys.ShiftKey AndAlso
                    CType(e, KeyEventArgs).KeyData <> Keys.Tab AndAlso
                    CType(e, KeyEventArgs).KeyData <> Keys.Return AndAlso
                    CType(sender, Control).BackColor <> Color.White Then
                    ' Releasing an ordinary key with no modifier, other than Shift, Tab or Return,
                    ' turns a highlighted box back to white as soon as the operator starts typing.
                    CType(sender, Control).BackColor = Color.White
                    CType(sender, Control).ForeColor = Color.Black
                End If
                Exit For
            ElseIf st.GetMethod().Name.ToLower = "onleave" OrElse st.GetMethod().Name.ToLower = "onkeypress" Then
                If CType(sender, Control).BackColor <> Color.White Then
                    CType(sender, Control).BackColor = Color.White
                    CType(sender, Control).ForeColor = Color.Black
                End If
                If sender.GetType Is GetType(TextBox) Then
                    ' In the key box only digits and control characters such as Backspace get
                    ' through; any other character is marked handled and dropped.
                    If CType(sender, TextBox).Name = TextBoxChave.Name AndAlso e.GetType() = GetType(KeyPressEventArgs) AndAlso
                        Not Char.IsDigit(CType(e, KeyPressEventArgs).KeyChar) AndAlso
                        Not Char.IsControl(CType(e, KeyPressEventArgs).KeyChar) Then
                        CType(e, KeyPressEventArgs).Handled = True
                    End If
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds a fresh clsImpostos for one item by testing the runtime type of each tax choice
    ''' element: ICMS gives origin, CST or CSOSN, rate and a letter code; PIS and COFINS give their
    ''' CST and, where the variant carries one, the rate.
    ''' </summary>
    Private Sub GetImpostos(oDet As envCFeCFeInfCFeDet, ByRef oImp As clsImpostos)

        oImp = New clsImpostos

        Dim oImpostoICMS As envCFeCFeInfCFeDetImpostoICMS = Nothing
        Dim iPos As Int16 = Nothing

        ' Items without an ICMS element leave the ICMS fields at their defaults, and PIS and
        ' COFINS are still read.
        If oDet.imposto.Item IsNot Nothing Then

            'Det.Imposto.ICMS
            If CType(oDet.imposto.Item, Object).GetType() = GetType(envCFeCFeInfCFeDetImpostoICMS) Then

                oImpostoICMS = CType(oDet.imposto.Item, envCFeCFeInfCFeDetImpostoICMS)
                ' Only the ICMS00, ICMS40, ICMSSN102 and ICMSSN900 variants are recognised; any
                ' other type leaves the ICMS fields unset.
                Select Case CType(oImpostoICMS.Item, Object).GetType()

                    Case GetType(envCFeCFeInfCFeDetImpostoICMSICMS00)
                        Dim Item = CType(oImpostoICMS.Item, envCFeCFeInfCFeDetImpostoICMSICMS00)
                        oImp.Origem = Item.Orig
                        oImp.CST = Item.CST
                        oImp.pICMS = CDec(Item.pICMS.Replace(".", ","))
                        oImp.sCodTributacao = "T"

                    Case GetType(envCFeCFeInfCFeDetImpostoICMSICMS40)
                        Dim Item = CType(oImpostoICMS.Item, envCFeCFeInfCFeDetImpostoICMSICMS40)
                        oImp.Origem = Item.Orig
                        oImp.CST = Item.CST
                        oImp.sCodTributacao = "I"
                        If oImp.CST = "41" Then
                            oImp.sCodTributacao = "N"
                        ElseIf oImp.CST = "60" Then
                            oImp.sCodTributacao = "FF"
                        End If

                    ' For Simples Nacional the CSOSN is stored in the CST field; it defaults to T
                    ' and becomes FF for 500 or N for 300.
                    Case GetType(envCFeCFeInfCFeDetImpostoICMSICMSSN102)
                        Dim Item = CType(oImpostoICMS.Item, envCFeCFeInfCFeDetImpostoICMSICMSSN102)
                        oImp.Origem = Item.Orig
                        oImp.CST = Item.CSOSN
                        oImp.sCodTributacao = "T"
                        If oImp.CST = "500" Then
                            oImp.sCodTributacao = "FF"
                        ElseIf oImp.CST = "300" Then
                            oImp.sCodTributacao = "N"
                        End If

                    Case GetType(envCFeCFeInfCFeDetImpostoICMSICMSSN900)
                        Dim Item = CType(oImpostoICMS.Item, envCFeCFeInfCFeDetImpostoICMSICMSSN900)
                        oImp.Origem = Item.Orig
                        oImp.CST = Item.CSOSN
                        oImp.pICMS = CDec(Item.pICMS.Replace(".", ","))
                        oImp.sCodTributacao = "T"

                End Select
            End If

        End If

        'Det.Imposto.COFINS
        If oDet.imposto.COFINS IsNot Nothing Then
            ' Only the Aliq variant and the Outr variant carry a rate here; NT, Qtde and SN supply
            ' just the CST.
            Select Case CType(oDet.imposto.COFINS.Item, Object).GetType()
            Case GetType(envCFeCFeInfCFeDetImpostoCOFINSCOFINSAliq)
                    With CType(oDet.imposto.COFINS.Item, envCFeCFeInfCFeDetImpostoCOFINSCOFINSAliq)
                        oImp.COFINSCST = CType(oDet.imposto.COFINS.Item, envCFeCFeInfCFeDetImpostoCOFINSCOFINSAliq).CST
                        oImp.pCOFINS = CDec(CType(oDet.imposto.COFINS.Item, envCFeCFeInfCFeDetImpostoCOFINSCOFINSAliq).pCOFINS.Replace(".", ","))
                    End With

            Case GetType(envCFeCFeInfCFeDetImpostoCOFINSCOFINSNT)
                    oImp.COFINSCST = CType(oDet.imposto.COFINS.Item, envCFeCFeInfCFeDetImpostoCOFINSCOFINSNT).CST

            Case GetType(envCFeCFeInfCFeDetImpostoCOFINSCOFINSOutr)
                    With CType(oDet.imposto.COFINS.Item, envCFeCFeInfCFeDetImpostoCOFINSCOFINSOutr)
                        oImp.COFINSCST = .CST
                        If .ItemsElementName IsNot Nothing Then
                            ' ItemsElementName and Items are parallel arrays, so the position of
                            ' pCOFINS in the names gives the index of its value; -1 means the rate
                            ' is absent and it stays unset.
                            iPos = CShort(.ItemsElementName.ToList().IndexOf(ItemsChoiceType2.pCOFINS))
                            If iPos > -1 Then
                                oImp.pCOFINS = CDec(.Items(iPos).Replace(".", ","))
                            End If
                        End If
                    End With

            Case GetType(envCFeCFeInfCFeDetImpostoCOFINSCOFINSQtde)
                    oImp.COFINSCST = CType(oDet.imposto.COFINS.Item, envCFeCFeInfCFeDetImpostoCOFINSCOFINSQtde).CST

            Case GetType(envCFeCFeInfCFeDetImpostoCOFINSCOFINSSN)
                    oImp.COFINSCST = CType(oDet.imposto.COFINS.Item, envCFeCFeInfCFeDetImpostoCOFINSCOFINSSN).CST

            End Select
        End If

        'Det.Imposto.PIS
        If oDet.imposto.PIS IsNot Nothing Then

            ' PIS follows the same pattern as COFINS, with the rate found through
            ' ItemsChoiceType.pPIS in the Outr variant.
            Select Case CType(oDet.imposto.PIS.Item, Object).GetType()
            Case GetType(envCFeCFeInfCFeDetImpostoPISPISAliq)

                    With CType(oDet.imposto.PIS.Item, envCFeCFeInfCFeDetImpostoPISPISAliq)
                        oImp.PISCST = .CST
                        oImp.pPIS = CDec(.pPIS.Replace(".", ","))
                    End With

                Case GetType(envCFeCFeInfCFeDetImpostoPISPISNT)
                    oImp.PISCST = CType(oDet.imposto.PIS.Item, envCFeCFeInfCFeDetImpostoPISPISNT).CST

                Case GetType(envCFeCFeInfCFeDetImpostoPISPISOutr)
                    With CType(oDet.imposto.PIS.Item, envCFeCFeInfCFeDetImpostoPISPISOutr)
                        oImp.PISCST = .CST
                        If .ItemsElementName IsNot Nothing Then
                            iPos = CShort(.ItemsElementName.ToList().IndexOf(ItemsChoiceType.pPIS))
                            If iPos > -1 Then
                                oImp.pPIS = CDec(.Items(iPos).Replace(".", ","))
                            End If
                        End If
                    End With

            Case GetType(envCFeCFeInfCFeDetImpostoPISPISQtde)
                    oImp.PISCST = CType(oDet.imposto.PIS.Item, envCFeCFeInfCFeDetImpostoPISPISQtde).CST

            Case GetType(envCFeCFeInfCFeDetImpostoPISPISSN)
                    oImp.PISCST = CType(oDet.imposto.PIS.Item, envCFeCFeInfCFeDetImpostoPISPISSN).CST

            End Select

        End If

        'Formata Valores
        oImp.pICMS = CDec(objAUX.FormatDec(oImp.pICMS, 2, True))
        oImp.pPIS = CDec(objAUX.FormatDec(oImp.pPIS, 2, True))
        oImp.pCOFINS = CDec(objAUX.FormatDec(oImp.pCOFINS, 2, True))

    End Sub

    Private Sub FormCFeComplementarChaveXML_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' Cancel is the default result, which a close through F9 also leaves in place.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel

            ' All these events share EventTextBoxBackColor, which tells them apart from the call
            ' stack rather than from the event arguments.
            AddHandler TextBoxChave.Enter, AddressOf EventTextBoxBackColor
            AddHandler TextBoxChave.Leave, AddressOf EventTextBoxBackColor
            AddHandler TextBoxChave.KeyPress, AddressOf EventTextBoxBackColor
            AddHandler TextBoxChave.KeyUp, AddressOf EventTextBoxBackColor

            AddHandler TextBoxObservacao.Enter, AddressOf EventTextBoxBackColor
            AddHandler TextBoxObservacao.Leave, AddressOf EventTextBoxBackColor
            AddHandler TextBoxObservacao.KeyPress, AddressOf EventTextBoxBackColor
            AddHandler TextBoxObservacao.KeyDown, AddressOf EventTextBoxBackColor

            ButtonXML.Focus()
            ButtonXML.Select()

        Catch objErro As Exception
            MessageBox.Show(Me, objErro.Message, "Erro (FormCFeComplementarChaveXML_Load)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Resets the screen and clears the source document, so F12 has nothing from an earlier file to
    ''' send.
    ''' </summary>
    Private Sub LimparTela()

        oXMLOrigem = Nothing
        TextBoxChave.Text = ""
        TextBoxObservacao.Text = ""
        DataGridViewProd.Rows.Clear()

    End Sub

    ''' <summary>
    ''' Extracts the numeric key from an envCFeCFe (its infCFe.Id), from a string, or from a
    ''' control's text: lower-cases it, removes every "cfe" and keeps the digits up to the first
    ''' non-digit; "CFe123abc" gives "123", and anything else or Nothing gives "".
    ''' </summary>
    Private Function PegaChave(oObject As Object) As String

        Dim sChave As String = ""
        Dim sRetorno As String = ""

        'XML CFe
        If oObject IsNot Nothing Then
            If oObject.GetType() = GetType(envCFeCFe) Then
                If CType(oObject, envCFeCFe).infCFe.Id IsNot Nothing Then
                    sRetorno = CType(oObject, envCFeCFe).infCFe.Id
                End If

                'TextBox
            ElseIf oObject.GetType() = GetType(String) Then
                sRetorno = oObject

                'Control
            ElseIf oObject.GetType() = GetType(Control) Then
                sRetorno = CType(oObject, Control).Text
            End If
        End If

        'Pega número chave
        If sRetorno <> String.Empty Then

            sRetorno = sRetorno.ToLower.Replace("cfe", "")
            ' Only the leading digit run counts; digits after the first non-digit character are
            ' ignored.
            For i = 0 To sRetorno.Length - 1
                If Char.IsDigit(sRetorno.Substring(i, 1)) Then
                    sChave &= sRetorno.Substring(i, 1)
                Else
                    Exit For
                End If
            Next

        End If

        Return sChave

    End Function

    Private Sub Sair(bF12 As Boolean)

        ' Set first: the DialogResult below closes the form (on Mono at once), and FormClosing
        ' refuses any close before it.
        bClose = True

        ' F9 discards the loaded document and returns Cancel.
        If bF12 = False Then
            oXMLOrigem = Nothing
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    ''' <summary>
    ''' Shows the document's items in a checkbox grid dialog and returns the chosen rows through
    ''' dtSelecao; returns True only when at least one row comes back.
    ''' </summary>
    Private Function SelecionarProdutos(ByRef dtSelecao As DataTable) As Boolean

        Dim frmSelecao As FormGridCheckBox = Nothing
        Dim lstColumnsVisible As List(Of Nota.clsColumnsVisible)
        Dim dt As DataTable = Nothing

        SelecionarProdutos = False

        Try

            frmSelecao = New FormGridCheckBox
            dt = New DataTable

            dt.Columns.Add("ide_seq", GetType(String))
            dt.Columns.Add("cod_produto", GetType(String))
            dt.Columns.Add("cod_gtinean", GetType(String))
            dt.Columns.Add("dsc_produto", GetType(String))
            dt.Columns.Add("checkbox_produto", GetType(Boolean))

            ' One row per det item, all unchecked; ide_seq holds nItem as text, which DGVTela
            ' later uses to find the item again.
            For Each oItem In oXMLOrigem.infCFe.det
                dt.Rows.Add(oItem.nItem.ToString,
                            oItem.prod.cProd,
                            oItem.prod.cEAN,
                            oItem.prod.xProd,
                            False)

            Next

            lstColumnsVisible = New List(Of Nota.clsColumnsVisible)

            lstColumnsVisible.Add(New Nota.clsColumnsVisible("CHECKBOX_PRODUTO", "", 30, True))
            lstColumnsVisible.Add(New Nota.clsColumnsVisible("IDE_PRODUTO", "Seq", 30, False))
            lstColumnsVisible.Add(New Nota.clsColumnsVisible("COD_PRODUTO", "Código", 120, False))
            lstColumnsVisible.Add(New Nota.clsColumnsVisible("COD_EAN", "EAN", 120, False))
            lstColumnsVisible.Add(New Nota.clsColumnsVisible("DSC_PRODUTO", "Descrição", 250, False))

            frmSelecao._objData = New DataTable
            ' The dialog gets a copy, so any changes it makes to its table do not reach dt.
            frmSelecao._objData = dt.Copy
            frmSelecao._lstColumn = lstColumnsVisible
            frmSelecao.ShowDialog(Me)

            SelecionarProdutos = If(frmSelecao._dtSel IsNot Nothing AndAlso
                   frmSelecao._dtSel.Rows.Count > 0, True, False)

            ' dtSelecao receives the dialog's table even when it is Nothing or empty; callers
            ' should rely on the return value first.
            dtSelecao = frmSelecao._dtSel

        Catch objException As Exception
            Throw New Exception("SelecionarProdutos: " & vbNewLine & objException.Message)
        End Try

    End Function

    Private Sub Enter_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxChave.KeyPress

        Try

            Select Case e.KeyChar

                Case ChrW(Keys.Enter)


            End Select

        Catch objException As Exception
            MessageBox.Show(Me, objException.Message, "Erro (Enter_KeyPress)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormCFeComplementarChaveXML_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Every close is refused until Sair sets bClose, including the Windows close command and
        ' the X button.
        If bClose = False Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Keyboard driver for the form: Enter moves focus along the tab order, or to the F12 button
    ''' from a filled observation box, while F9 and F12 run the button handlers.
    ''' </summary>
    Private Sub FormCFeComplementarChaveXML_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Try

            ' Keys are handled only without Ctrl, Alt or Shift, so a modified Enter or function
            ' key does nothing here.
            If e.Modifiers = Nothing Then

                Select Case e.KeyValue

                    Case Keys.Enter

                        e.Handled = True

                        Dim bTab As Boolean = True

                        If sender.GetType Is GetType(FormCFeComplementar) Then

                            Dim oControl As Control = CType(sender, FormCFeComplementar).ActiveControl
                            ' Suppressing the key stops the Enter from also reaching the focused
                            ' control, such as a grid cell or button.
                            e.SuppressKeyPress = True

                            Select Case oControl.Name

                                Case TextBoxObservacao.Name

                                    ' With an observation typed, Enter jumps to the send button;
                                    ' an empty box just moves on like Tab.
                                    If TextBoxObservacao.Text <> String.Empty Then
                                        bTab = False
                                        F12Button.Select()
                                    End If

                            End Select

                            If bTab Then

                                ' Moves forward through tab-stop controls, including nested ones,
                                ' and wraps from the last control back to the first.
                                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                            End If

                        End If

                    ' The handlers are called directly, and their Enabled check keeps a held-down
                    ' key from starting a second run while one is in progress.
                    Case Keys.F9 'F9
                        F9Button_Click(sender, New System.EventArgs)

                    Case Keys.F12 'F12
                        F12Button_Click(sender, New System.EventArgs)


                End Select

            End If

        Catch objErro As Exception
            MessageBox.Show(Me, objErro.Message, "Erro (FormCFeComplementarChaveXML_KeyDown)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
