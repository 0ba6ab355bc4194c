' Builds the data tables behind several product label layouts from the products ticked in
' ProdutoDataGridView, then passes each table to a FormPrint dialog for printing. Each method adds
' numbered column groups to FormPrint.dtEtiqueta, one group per label position in a sheet row. It
' fills these slot by slot, repeating a product once per unit in its QTD cell. A slot counter
' (iItem) and a row index (iLine) decide where each copy goes: once the last slot of a row is
' used, a new row is added and the copy goes into slot 1. The shared _oMsg alert shows progress
' during the grid walk. FormPrint.iEtiqueta tells the dialog which layout to render and is set
' only when at least one label was placed.
Imports Auxiliares
Imports Conexao
Imports System.IO
Imports ClassPrint
Imports System.Drawing.Imaging
Imports Sel001
Imports Almevik

Partial Public Class FormEtq001
    Inherits System.Windows.Forms.Form

#Region "Etiqueta"
    ''' <summary>
    ''' Five labels per sheet row, each with DSC_FANTASIA, description, code, formatted price and a
    ''' barcode image stored as bytes; the dialog is opened with layout 4.
    ''' </summary>
    Private Sub Etiqueta_004()
        Dim _form As New FormPrint
        Dim _TemDado As Boolean = False
        Dim iItem As Int32
        Dim iLine As Int32
        Dim _Graf As Graphics
        ' This is opened before the Try, so a missing or unreadable barra.jpg raises to the caller
        ' instead of reaching the error box below. Its pixels are never used: it is disposed on
        ' the first line of the Try, and every later use loads a fresh bitmap.
        Dim _Img As New Bitmap(CurDir() + "\barra.jpg")
        Dim TxtBarraAuxLoad As New TextBox

        Try
            _Img.Dispose()
            Dim fs As FileStream
            ' Barcode images are written here as code plus copy index plus .jpeg, so code 7891234
            ' at copy ii = 2 becomes c:\Barra\78912342.jpeg.
            Dim TxtCaminho As String = "c:\Barra\"

            '*Mensagem de Aguarde...
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' The COD_BARRA columns are typed as Byte arrays so the dialog receives image bytes;
            ' the other columns, added by name only, default to String.
            With _form.dtEtiqueta     'inclui o label para imprimir os dados do formulario
                .Columns.Add("DSC_FANTASIA1")
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("COD_BARRA1")
                .Columns("COD_BARRA1").DataType = GetType(System.Byte())
                .Columns.Add("DSC_FANTASIA2")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("COD_BARRA2")
                .Columns("COD_BARRA2").DataType = GetType(System.Byte())
                .Columns.Add("DSC_FANTASIA3")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("COD_BARRA3")
                .Columns("COD_BARRA3").DataType = GetType(System.Byte())
                .Columns.Add("DSC_FANTASIA4")
                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
                .Columns.Add("COD_BARRA4")
                .Columns("COD_BARRA4").DataType = GetType(System.Byte())
                .Columns.Add("DSC_FANTASIA5")
                .Columns.Add("DSC_PRODUTO5")
                .Columns.Add("COD_PRODUTO5")
                .Columns.Add("VALOR_VENDA5")
                .Columns.Add("COD_BARRA5")
                .Columns("COD_BARRA5").DataType = GetType(System.Byte())
            End With

            ' Row 0 exists before the loop so the first copies can be written straight into it
            ' with iLine still 0.
            _form.dtEtiqueta.Rows.Add()

            ' iItem is the next free slot (1 to 5) in row iLine, and a value of 6 means the row is
            ' full.
            iItem = 1
            iLine = 0

            ' FileStream cannot create a file in a folder that does not exist, so the folder is
            ' made here before any barcode is saved.
            If Not (Directory.Exists(TxtCaminho)) Then
                Directory.CreateDirectory(TxtCaminho)
            End If


            LimpaImg()


            Dim _Item As String
            ' Grid rows are counted from 1 for the progress text "Produto i De n", so every row
            ' lookup uses i - 1.
            For i As Int32 = 1 To Me.ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & Me.ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' Only ticked rows with a positive QTD produce labels. _TemDado records that at
                ' least one did, and it later gates the print dialog.
                If Me.ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value AndAlso Me.ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    _TemDado = True
                    ' One label per unit: a QTD of 3 gives copies ii = 0, 1 and 2. The value of ii
                    ' also makes each copy's barcode file name distinct.
                    For ii As Int32 = 0 To (Me.ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1)
                        _Item = String.Empty
                        With Me.ProdutoDataGridView.Rows(i - 1)
                            ' At 6 the current row is full, so a new row is added, this copy takes
                            ' slot 1 and iItem becomes 2. For example, seven copies fill slots 1
                            ' to 5 of row 0 and slots 1 and 2 of row 1.
                            If iItem > 5 Then
                                _form.dtEtiqueta.Rows.Add()
                                iItem = 2
                                iLine = _form.dtEtiqueta.Rows.Count - 1
                                _form.dtEtiqueta.Rows(iLine).Item("DSC_FANTASIA1") = .Cells("DSC_FANTASIA").Value
                                _form.dtEtiqueta.Rows(iLine).Item("COD_PRODUTO1") = .Cells("CODIGO").Value
                                _form.dtEtiqueta.Rows(iLine).Item("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                _form.dtEtiqueta.Rows(iLine).Item("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)

                                ' The code length picks the template only in this branch: more
                                ' than 8 characters uses barra.jpg, otherwise barra2.jpg. Slots 2
                                ' to 5 always use barra.jpg.
                                If .Cells("CODIGO").Value.ToString.Length > 8 Then
                                    _Img = New Bitmap(CurDir() + "\barra.jpg")
                                Else
                                    _Img = New Bitmap(CurDir() + "\barra2.jpg") 'se menor que oito cria imagem menor para o objetodo relatorio
                                End If

                                _Graf = Graphics.FromImage(_Img)
                                ' _Item is always empty here, so the barcode encodes the CODIGO
                                ' value alone, drawn onto the template bitmap through _Graf.
                                Call GeraBarra((.Cells("CODIGO").Value & _Item), _Graf, 1, 1, 200, 100, Nothing)

                                ' An older file of the same name is removed first, because
                                ' OpenOrCreate does not truncate and would leave stale trailing
                                ' bytes after a shorter new JPEG.
                                If (File.Exists(TxtCaminho & .Cells("CODIGO").Value & ii & ".jpeg")) Then
                                    File.Delete(TxtCaminho & .Cells("CODIGO").Value & ii & ".jpeg")
                                End If
                                fs = New FileStream(TxtCaminho & .Cells("CODIGO").Value & ii & ".jpeg", FileMode.OpenOrCreate)
                                _Img.Save(fs, ImageFormat.Jpeg)
                                ' The stream is closed before the file is read back, so the JPEG
                                ' is complete on disk when Image.FromFile opens it.
                                _Graf.Dispose()
                                _Img.Dispose()
                                fs.Close()

                                ' The saved JPEG is reloaded and converted to bytes for slot 1.
                                ' Image.FromFile keeps the file locked until Using disposes the
                                ' image, so a later copy with the same name can then delete it.
                                Using _ImgArq As Image = Image.FromFile(TxtCaminho & .Cells("CODIGO").Value & ii & ".jpeg")
                                    _form.dtEtiqueta.Rows(iLine).Item("COD_BARRA1") = ImageToByteArray(_ImgArq)
                                End Using

                                ' Each label waits 50 ms, so 100 labels add about 5 seconds to the
                                ' run.
                                System.Threading.Thread.Sleep(50)
                            Else

                                ' Slot columns are addressed by name suffix, so iItem must be 1 to
                                ' 5 here or the column lookup throws; the If above keeps it in
                                ' range.
                                _form.dtEtiqueta.Rows(iLine).Item("DSC_FANTASIA" & iItem) = .Cells("DSC_FANTASIA").Value
                                _form.dtEtiqueta.Rows(iLine).Item("COD_PRODUTO" & iItem) = .Cells("CODIGO").Value
                                _form.dtEtiqueta.Rows(iLine).Item("DSC_PRODUTO" & iItem) = .Cells("DESCRICAO").Value
                                _form.dtEtiqueta.Rows(iLine).Item("VALOR_VENDA" & iItem) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)

                                _Img = New Bitmap(CurDir() + "\barra.jpg")
                                _Graf = Graphics.FromImage(_Img)
                                Call GeraBarra((.Cells("CODIGO").Value & _Item), _Graf, 1, 1, 200, 100, Nothing)
                                If (File.Exists(TxtCaminho & .Cells("CODIGO").Value & ii & ".jpeg")) Then
                                    File.Delete(TxtCaminho & .Cells("CODIGO").Value & ii & ".jpeg")
                                End If
                                fs = New FileStream(TxtCaminho & .Cells("CODIGO").Value & ii & ".jpeg", FileMode.OpenOrCreate)
                                _Img.Save(fs, ImageFormat.Jpeg)
                                _Graf.Dispose()
                                _Img.Dispose()
                                fs.Close()
                                ' Same reload as in the new-row branch, but the bytes go to the
                                ' COD_BARRA column of the current slot.
                                Using _ImgArq As Image = Image.FromFile(TxtCaminho & .Cells("CODIGO").Value & ii & ".jpeg")
                                    _form.dtEtiqueta.Rows(iLine).Item("COD_BARRA" & iItem) = ImageToByteArray(_ImgArq)
                                End Using

                                System.Threading.Thread.Sleep(50)
                                ' Only this branch advances iItem; the new-row branch sets it to 2
                                ' directly after filling slot 1.
                                iItem += 1
                            End If
                        End With
                    Next ii
                End If
            Next i

            ' The alert is closed before the modal dialog opens; Finally calls FechaShow on it
            ' again on every path.
            Auxiliar.FechaShow(_oMsg)

            If _TemDado Then
                ' Layout 4 in FormPrint matches the five-slot table with barcode bytes built
                ' above.
                _form.iEtiqueta = 4

                _form.ShowDialog()
                ' The table and form are disposed here after the dialog closes, and the form is
                ' disposed once more in Finally.
                _form.dtEtiqueta.Dispose()
                System.Threading.Thread.Sleep(100)
                _form.Dispose()
            End If

        Catch ex As Exception
            ' Any failure while building labels, such as a file write under c:\Barra, is shown
            ' titled with the method name. No dialog appears if the failure came before
            ' ShowDialog.
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_004", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            _form.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Five labels per row with description, code and price only, and no barcode or DSC_FANTASIA;
    ''' the dialog is opened with layout 1.
    ''' </summary>
    Private Sub Etiqueta_013()
        Dim _Form As New FormPrint
        Dim iItem As Int32
        Dim iLine As Int32
        Dim _TemDado As Boolean = False
        Try
            '*Mensagem de Aguarde...
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With _Form.dtEtiqueta     'inclui o label para imprimir os dados do formulario
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
                .Columns.Add("DSC_PRODUTO5")
                .Columns.Add("COD_PRODUTO5")
                .Columns.Add("VALOR_VENDA5")
            End With

            ' As in Etiqueta_004, row 0 is added up front so the first five copies land in it with
            ' iLine 0.
            _Form.dtEtiqueta.Rows.Add()

            iItem = 1
            iLine = 0

            For i As Int32 = 1 To Me.ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & Me.ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                If Me.ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value AndAlso Me.ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    _TemDado = True
                    For ii As Int32 = 0 To (Me.ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1)
                        With Me.ProdutoDataGridView.Rows(i - 1)
                            ' Same slot rule as Etiqueta_004 without images: a full row spawns a
                            ' new one, the copy takes slot 1 and iItem restarts at 2.
                            If iItem > 5 Then
                                _Form.dtEtiqueta.Rows.Add()
                                iItem = 2
                                iLine = _Form.dtEtiqueta.Rows.Count - 1
                                _Form.dtEtiqueta.Rows(iLine).Item("COD_PRODUTO1") = .Cells("CODIGO").Value
                                _Form.dtEtiqueta.Rows(iLine).Item("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                ' VALOR_VENDA receives the text 0 in both branches, not the grid's
                                ' VENDA cell.
                                _Form.dtEtiqueta.Rows(iLine).Item("VALOR_VENDA1") = "0"
                            Else
                                _Form.dtEtiqueta.Rows(iLine).Item("COD_PRODUTO" & iItem) = .Cells("CODIGO").Value
                                _Form.dtEtiqueta.Rows(iLine).Item("DSC_PRODUTO" & iItem) = .Cells("DESCRICAO").Value
                                _Form.dtEtiqueta.Rows(iLine).Item("VALOR_VENDA" & iItem) = "0"
                                iItem += 1
                            End If
                        End With
                    Next ii
                End If
            Next i

            Auxiliar.FechaShow(_oMsg)

            ' With nothing ticked, or every QTD at zero or below, no dialog opens and the empty
            ' table is just disposed in Finally.
            If _TemDado Then
                _Form.iEtiqueta = 1
                _Form.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_013", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            _Form.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Five labels per row plus one DSC_LOJA column per row for the store name. iEtq goes straight
    ''' to FormPrint.iEtiqueta, so the caller picks which of the layouts sharing this table is
    ''' rendered.
    ''' </summary>
    Private Sub Etiqueta_014_015(iEtq As Int32)
        Dim _Form As New FormPrint
        Dim iItem As Int32
        Dim iLine As Int32
        Dim _TemDado As Boolean = False
        Dim _NomeLoja As String = String.Empty
        Try
            '*Mensagem de Aguarde...
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With _Form.dtEtiqueta     'inclui o label para imprimir os dados do formulario
                .Columns.Add("DSC_LOJA")
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
                .Columns.Add("DSC_PRODUTO5")
                .Columns.Add("COD_PRODUTO5")
                .Columns.Add("VALOR_VENDA5")
            End With

            _Form.dtEtiqueta.Rows.Add()

            iItem = 1
            iLine = 0

            ' Read once from drEmpresa before the loop; ToString turns a DBNull value into an
            ' empty name instead of failing.
            _NomeLoja = drEmpresa.Item("DSC_LOJA").ToString

            For i As Int32 = 1 To Me.ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & Me.ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                If Me.ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value AndAlso Me.ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    _TemDado = True
                    ' Row 0 gets the store name only once a qualifying product is found, and later
                    ' rows get it when created below. This way every row holding labels carries
                    ' the name.
                    _Form.dtEtiqueta.Rows(iLine).Item("DSC_LOJA") = _NomeLoja
                    For ii As Int32 = 0 To (Me.ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1)
                        With Me.ProdutoDataGridView.Rows(i - 1)
                            If iItem > 5 Then
                                _Form.dtEtiqueta.Rows.Add()
                                iItem = 2
                                iLine = _Form.dtEtiqueta.Rows.Count - 1
                                ' Each new row needs the store name set again, because DSC_LOJA
                                ' lives on the row and is not shared across rows.
                                _Form.dtEtiqueta.Rows(iLine).Item("DSC_LOJA") = _NomeLoja
                                _Form.dtEtiqueta.Rows(iLine).Item("COD_PRODUTO1") = .Cells("CODIGO").Value
                                _Form.dtEtiqueta.Rows(iLine).Item("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                _Form.dtEtiqueta.Rows(iLine).Item("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            Else
                                _Form.dtEtiqueta.Rows(iLine).Item("COD_PRODUTO" & iItem) = .Cells("CODIGO").Value
                                _Form.dtEtiqueta.Rows(iLine).Item("DSC_PRODUTO" & iItem) = .Cells("DESCRICAO").Value
                                _Form.dtEtiqueta.Rows(iLine).Item("VALOR_VENDA" & iItem) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                                iItem += 1
                            End If
                        End With
                    Next ii
                End If

            Next i

            Auxiliar.FechaShow(_oMsg)

            If _TemDado Then
                _Form.iEtiqueta = iEtq
                _Form.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_014_015", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            _Form.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Three labels per row instead of five, with description, code and formatted price; the dialog
    ''' is opened with layout 16.
    ''' </summary>
    Private Sub Etiqueta_016()
        Dim _Form As New FormPrint
        Dim iItem As Int32
        Dim iLine As Int32
        Dim _TemDado As Boolean = False

        Try
            '*Mensagem de Aguarde...
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With _Form.dtEtiqueta     'inclui o label para imprimir os dados do formulario
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
            End With

            _Form.dtEtiqueta.Rows.Add()

            iItem = 1
            iLine = 0

            For i As Int32 = 1 To Me.ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & Me.ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                If Me.ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value AndAlso Me.ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    _TemDado = True
                    For ii As Int32 = 0 To (Me.ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1)
                        With Me.ProdutoDataGridView.Rows(i - 1)
                            ' The threshold is 3 here. For example, four copies fill slots 1 to 3
                            ' of row 0 and slot 1 of row 1, leaving slots 2 and 3 of that row as
                            ' DBNull.
                            If iItem > 3 Then
                                _Form.dtEtiqueta.Rows.Add()
                                iItem = 2
                                iLine = _Form.dtEtiqueta.Rows.Count - 1
                                _Form.dtEtiqueta.Rows(iLine).Item("COD_PRODUTO1") = .Cells("CODIGO").Value
                                _Form.dtEtiqueta.Rows(iLine).Item("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                _Form.dtEtiqueta.Rows(iLine).Item("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            Else
                                _Form.dtEtiqueta.Rows(iLine).Item("COD_PRODUTO" & iItem) = .Cells("CODIGO").Value
                                _Form.dtEtiqueta.Rows(iLine).Item("DSC_PRODUTO" & iItem) = .Cells("DESCRICAO").Value
                                _Form.dtEtiqueta.Rows(iLine).Item("VALOR_VENDA" & iItem) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                                iItem += 1
                            End If
                        End With
                    Next ii
                End If
            Next i


            Auxiliar.FechaShow(_oMsg)

            If _TemDado Then
                ' Layout 16 in FormPrint must match this three-slot table, since the columns for
                ' slots 4 and 5 are never added.
                _Form.iEtiqueta = 16
                _Form.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_016", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            _Form.Dispose()
        End Try
    End Sub
#End Region

End Class
