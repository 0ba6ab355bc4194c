' Loads a doctor's data by registration number, copies the company billing date into the
' prescription field, fills the form from a saved prescription, prints the prescription text file
' and checks the form before it is saved. PreencheReceita takes a row index into _dtReceita, sets
' CRTextBox and then calls PreencheCR, so the doctor's fields are filled from the lookup and not
' from the prescription row. Printing depends on shared state: _ReadFileImprimir must already be
' open on the generated file when prtDoc.Print runs, and prtDoc_PrintPage reads that one reader
' across all pages. VerificaCampos reads _dtPrdReceita, drEmpresa and the form's controls, stops
' at the first failed check and moves focus to the field concerned.
Imports Auxiliares.Publicas
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Auxiliares.Alteradores
Imports System.IO
Imports Entregas
Imports Entregas.ClasseConsDocument
Imports Almevik.ProPublicas
Imports Quitacao
Imports Auxiliares.AcsFunc
Imports TorneRia
Imports TorneRia.PadFormatacao
Imports Almevik
Imports PBM.ClasseTaxaServicos
Imports PBM.ClasseTransacao
Imports Administracao


Partial Public Class FormReceita
    Inherits System.Windows.Forms.Form

#Region "Definicoes"
#End Region

    ''' <summary>
    ''' bAchou becomes True whenever the query returns rows, but the function returns True only when
    ''' a row is actually used. Found rows with no row chosen in the browse therefore give bAchou
    ''' True and a False result, with the doctor fields left unchanged.
    ''' </summary>
    Private Function PreencheCR(ByRef bAchou As Boolean) As Boolean
        Dim _dt As New DataTable
        Dim dr As DataRow

        Dim Brw As New FormbrowsePrd

        Dim FrmPrd As New Almevik.Formsl001
        Try
            ' Both outputs are reset before the query so a failed read reports nothing found.
            PreencheCR = False
            bAchou = False


            ' The lookup uses the trimmed CR text, so leading or trailing spaces typed by the user
            ' do not affect the match.
            _oComandoLocal.CommandText = SelectCR(Trim(CRTextBox.Text))
            If _oAdo.GenericReadSql(_dt, _oComandoLocal, "TB_FABRICANTE") Then
                If _dt.Rows.Count > 0 Then
                    bAchou = True
                    ' A single match is used directly. Several matches open a browse so the user
                    ' can pick one.
                    If _dt.Rows.Count = 1 Then
                        dr = _dt.Rows(0)
                    Else
                        dr = Brw.BrowseTable(_dt, "CRM", "F1", False, False, False, True, True, False, False)
                    End If


                    If dr IsNot Nothing Then
                        With dr
                            CRTextBox.Text = .Item("COD_INTERNO")
                            ' The issuing body is set in upper case, whatever case it was stored
                            ' in.
                            OrgaoCRComboBox.SelectedValue = .Item("COD_ORGAO").ToString.ToUpper
                            ' An empty stored UF keeps the current UF selection instead of
                            ' clearing it. The address UF below follows the same rule.
                            If Trim(.Item("COD_ORGAOUF").ToString) <> String.Empty Then
                                UfCRComboBox.SelectedValue = .Item("COD_ORGAOUF").ToString
                            End If
                            NomeCRTextBox.Text = .Item("DSC_FANTASIA").ToString
                            CEPCRTextBox.Text = .Item("NRO_CEP").ToString
                            EnderecoCrTextBox.Text = .Item("DSC_ENDERECO").ToString
                            CidadeCRTextBox.Text = .Item("DSC_MUNICIPIO").ToString
                            BairroCRTextBox.Text = .Item("DSC_BAIRRO").ToString
                            DDDCRTextBox.Text = .Item("DDD_TELEFONE").ToString
                            TelefoneCRTextBox.Text = .Item("NRO_TELEFONE").ToString
                            If Trim(.Item("UF").ToString) <> String.Empty Then
                                UfCrEnderecoComboBox.SelectedValue = .Item("UF").ToString
                            End If
                            EspecialidadeTextBox.Text = .Item("DSC_ESPECIALISTA").ToString
                        End With
                        PreencheCR = True
                    End If

                End If
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheCR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' When the company billing date is empty, the prescription date field is left as it was.
    ''' </summary>
    Private Sub PreencheData()
        Try
            If drEmpresa.Item("DTA_FATURAMENTO").ToString <> String.Empty Then
                PrescricaoMaskedTextBox.Text = _oData.DToC(CDate(drEmpresa.Item("DTA_FATURAMENTO").ToString))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheData", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' icount is used directly as a row index into _dtReceita, so the caller's index must line up
    ''' with that table's row order. An index outside the table goes to the catch.
    ''' </summary>
    Private Sub PreencheReceita(ByRef icount As Integer)
        Dim dr As DataRow
        Dim _dt As New DataTable
        Dim bAchou As Boolean

        Try

            dr = _dtReceita.Rows(icount)
            With dr
                ' The CR is set first because PreencheCR reads it from CRTextBox. Its result is
                ' ignored, so a CR with no match leaves the doctor fields unfilled.
                CRTextBox.Text = .Item("NRO_CRM")
                PreencheCR(bAchou)

                NroTextBox.Text = Trim(.Item("NRO_IMOVEL").ToString)
                BairroTextBox.Text = Trim(.Item("BAIRRO").ToString)
                CidadeTextBox.Text = Trim(.Item("MUNICIPIO").ToString)
                CepTextBox.Text = Trim(.Item("NRO_CEP").ToString)
                CompradorTextBox.Text = Trim(.Item("DSC_COMPRADOR").ToString)
                DocumentoTextBox.Text = Trim(.Item("NRO_DOCUMENTO").ToString)
                EnderecoTextBox.Text = Trim(.Item("NOME_LOGRADOURO").ToString)
                TelefoneTextBox.Text = Trim(.Item("NRO_FONE").ToString)

                OrgaoComboBox.SelectedValue = .Item("COD_ORGAO").ToString

                ' The stored prescription date goes through _oData.SToC before it is shown in the
                ' masked field.
                PrescricaoMaskedTextBox.Text = _oData.SToC(.Item("DTA_RECEITA"))
                NotificacaoTextBox.Text = .Item("DSC_NOTIFICACAO")
                UFComboBox.SelectedValue = objAUX.GetValueDBNull(.Item("COD_UF"), drEmpresa("UF"))

                ' The patient name is copied only into an enabled patient field, the same
                ' condition PreencheComprador uses.
                If PacienteTextBox.Enabled Then
                    PacienteTextBox.Text = .Item("DSC_PACIENTE")
                End If

                CIDTextBox.Text = .Item("COD_CID")
                IdadeTextBox.Text = .Item("NRO_IDADE")
                SexoComboBox.SelectedValue = .Item("FLG_SEXO").ToString
                TipoDocComboBox.SelectedValue = Trim(.Item("COD_TIPO_DOCUMENTO").ToString)
                UsoComboBox.SelectedValue = .Item("FLG_PROLONGADO").ToString
                ObsTextBox.Text = .Item("DSC_OBSERVACAO").ToString


            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheReceita", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#Region "Impressao"

    ''' <summary>
    ''' Each call prints one page from _ReadFileImprimir, continuing from where the previous page
    ''' stopped. The font, size, bold flag and left margin come from online.ini in the current
    ''' directory. Companies whose COD_RAMO is "R" use the Ticket-Restaurante section and all others
    ''' use Ticket.
    ''' </summary>
    Private Sub prtDoc_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles prtDoc.PrintPage
        Dim sBuffer As New String(""), sMargemE As New String("")
        Dim sFonteTR As New String(""), sTamanhoTR As New String(""), sFonte As New String(""), sTamanho As New String(""), sNegritoTR As New String(""), sNegrito As New String("")

        Dim nFont As Font = New Font("Courier New", 11)

        Try

            sFonteTR = "Courier New"
            sTamanhoTR = "7"
            sFonte = "Courier New"
            sTamanho = "11"
            sMargemE = "5"
            sNegritoTR = "N"
            sNegrito = "N"
            'Ticket_Restaurante
            objINI.VarInis("Ticket-Restaurante", "Fonte", sFonteTR, CurDir() + "\online.ini", "RW")
            objINI.VarInis("Ticket-Restaurante", "Tamanho", sTamanhoTR, CurDir() + "\online.ini", "RW")
            objINI.VarInis("Ticket-Restaurante", "Negrito", sNegritoTR, CurDir() + "\online.ini", "RW")
            'Ticket
            objINI.VarInis("Ticket", "Fonte", sFonte, CurDir() + "\online.ini", "RW")
            objINI.VarInis("Ticket", "Tamanho", sTamanho, CurDir() + "\online.ini", "RW")
            objINI.VarInis("Ticket", "Negrito", sNegrito, CurDir() + "\online.ini", "RW")

            objINI.VarInis("Ticket", "Margem Esquerda", sMargemE, CurDir() + "\online.ini", "RW")

            ' A size that fails TestNumero is replaced by its default, 7 or 11, before
            ' Convert.ToInt32 runs on it.
            If Not objAUX.TestNumero(sTamanhoTR) Then
                sTamanhoTR = "7"
            End If

            If Not objAUX.TestNumero(sTamanho) Then
                sTamanho = "11"
            End If

            ' The placeholder font is disposed before the configured font replaces it, so only one
            ' font is held at a time.
            nFont.Dispose()
            If drEmpresa("COD_RAMO") = "R" Then
                nFont = New Font(sFonteTR, Convert.ToInt32(sTamanhoTR))
            Else
                nFont = New Font(sFonte, Convert.ToInt32(sTamanho))
            End If
            Dim iLinha As Integer = 1
            Dim count As Integer
            ' The number of lines per page is the margin height divided by the larger of 15 and
            ' the font height. For example, a height of 1000 with a font 12 high gives 1000 / 15 =
            ' 66.67, rounded to 67. Since iLinha starts at 1, the loop then draws at most 66
            ' lines.
            count = CInt(e.MarginBounds.Height / Math.Max(15.0F, nFont.GetHeight(e.Graphics)))

            Dim yo1 As Single = 0.0



            ' A blank line is drawn at the top, and every following line is placed 15 units lower
            ' regardless of the font height.
            e.Graphics.DrawString(" " & vbCrLf, nFont, System.Drawing.Brushes.Black, CType(sMargemE, Single), yo1)
            yo1 = 15.0

            While (iLinha < count)
                sBuffer = _ReadFileImprimir.ReadLine()
                ' The loop ends once ReadLine returns Nothing at the end of the file.
                If (sBuffer Is Nothing AndAlso _ReadFileImprimir.EndOfStream) Then
                    Exit While
                End If
                ' The font is rebuilt for each line. Lines containing "Total da Compra" or
                ' "Total...." are drawn bold when the matching Negrito setting is "S".
                nFont.Dispose()
                If (sBuffer.IndexOf("Total da Compra") >= 0 OrElse sBuffer.IndexOf("Total....") >= 0) Then
                    If drEmpresa("COD_RAMO") = "R" Then
                        If (sNegritoTR.ToUpper = "S") Then
                            nFont = New Font(sFonteTR, Convert.ToInt32(sTamanhoTR), FontStyle.Bold)
                        Else
                            nFont = New Font(sFonteTR, Convert.ToInt32(sTamanhoTR))
                        End If
                    Else
                        If (sNegrito.ToUpper = "S") Then
                            nFont = New Font(sFonte, Convert.ToInt32(sTamanho), FontStyle.Bold)
                        Else
                            nFont = New Font(sFonte, Convert.ToInt32(sTamanho))
                        End If
                    End If
                Else
                    If drEmpresa("COD_RAMO") = "R" Then
                        nFont = New Font(sFonteTR, Convert.ToInt32(sTamanhoTR))
                    Else
                        nFont = New Font(sFonte, Convert.ToInt32(sTamanho))
                    End If
                End If
                e.Graphics.DrawString(sBuffer, nFont, System.Drawing.Brushes.Black, CType(sMargemE, Single), yo1)

                iLinha = iLinha + 1
                yo1 = yo1 + 15
            End While

            ' When the reader still has text, HasMorePages makes the printing raise this event
            ' again, and the next page continues from the same reader position.
            If (sBuffer Is Nothing OrElse _ReadFileImprimir.EndOfStream) Then
                e.HasMorePages = False
            Else
                e.HasMorePages = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro prtDoc_PrintPage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The last font created in the loop is disposed here, on both normal and failed exits.
            nFont.Dispose()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Checks the doctor, the prescription date, the buyer, the notification, the validity periods
    ''' and the product assignment, in that order. Each failure shows a message, focuses the field
    ''' and returns False. Only a prescription date later than the billing date can be accepted
    ''' anyway, by answering Yes.
    ''' </summary>
    Private Function VerificaCampos() As Boolean
        Dim _par As String = String.Empty
        Dim n As Boolean
        Dim Vl_Validade, Vl_Controlado As Integer

        Dim Vl_Antimicrobiano As Integer

        Try
            VerificaCampos = False

            If Trim(CRTextBox.Text) = String.Empty Then
                MessageBox.Show(Me, "Informe o Registro/CR .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CRTextBox.Focus()
                Return VerificaCampos
            End If

            If Trim(NomeCRTextBox.Text) = String.Empty Then
                MessageBox.Show(Me, "Informe o Nome .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                NomeCRTextBox.Focus()
                Return VerificaCampos
            End If

            If Trim(PrescricaoMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                MessageBox.Show(Me, "Informe a Data da Prescrição .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                PrescricaoMaskedTextBox.Focus()
                Return VerificaCampos
            End If

            If Not objAUX.TestData(PrescricaoMaskedTextBox.Text) Then
                MessageBox.Show(Me, "Informe uma Data Válida.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                PrescricaoMaskedTextBox.Focus()
                Return VerificaCampos
            End If

            If _oData.CToS(PrescricaoMaskedTextBox.Text) > _oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))) Then
                If MessageBox.Show(Me, "Data da Prescrição Maior que Data do Faturamento." & vbNewLine & _
                                       "Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then

                    PrescricaoMaskedTextBox.Focus()
                    Return VerificaCampos
                End If
            End If


            ' The parameter holds three semicolon-separated day counts: general validity,
            ' controlled products and antimicrobials. A missing, non-numeric or zero field falls
            ' back to 365, 30 or 10. For example, "180;;7" gives 180, 30 and 7.
            _par = "365;30;10"
            Configuracao(Me, "F10", "VALIDADE DA RECEITA", _par, ConfiguracaoEnum.Parametro,,, , "RW")
            If _par <> String.Empty Then
                If IsNumeric(objSTR.RetString(_par, ";", 1)) Then
                    Vl_Validade = Convert.ToInt32(objSTR.RetString(_par, ";", 1))
                End If
                If IsNumeric(objSTR.RetString(_par, ";", 2)) Then
                    Vl_Controlado = Convert.ToInt32(objSTR.RetString(_par, ";", 2))
                End If
                If IsNumeric(objSTR.RetString(_par, ";", 3)) Then
                    Vl_Antimicrobiano = Convert.ToInt32(objSTR.RetString(_par, ";", 3))
                End If
            End If
            If Vl_Validade = 0 Then
                Vl_Validade = 365
            End If
            If Vl_Controlado = 0 Then
                Vl_Controlado = 30
            End If
            If Vl_Antimicrobiano = 0 Then
                Vl_Antimicrobiano = 10
            End If

            If _dtPrdReceita.Rows.Count > 0 Then
                For i As Integer = 0 To _dtPrdReceita.Rows.Count - 1
                    ' The buyer name and the document are required when any product has a
                    ' receituario code other than "05".
                    If Trim(CompradorTextBox.Text) = String.Empty AndAlso _dtPrdReceita.Rows(i).Item("COD_RECEITUARIO").ToString.Trim <> "05" Then
                        MessageBox.Show(Me, "Informe o Comprador .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        CompradorTextBox.Focus()
                        Return VerificaCampos
                    End If

                    If Trim(DocumentoTextBox.Text) = String.Empty AndAlso _dtPrdReceita.Rows(i).Item("COD_RECEITUARIO").ToString.Trim <> "05" Then
                        MessageBox.Show(Me, "Informe o Documento .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        DocumentoTextBox.Focus()
                        Return VerificaCampos
                    End If

                    ' A notification number is required for receituario codes "02" and "04" and
                    ' for any product with FLG_CONTROLE "S".
                    If _dtPrdReceita.Rows(i).Item("COD_RECEITUARIO").ToString.Trim = "02" OrElse _
                       _dtPrdReceita.Rows(i).Item("COD_RECEITUARIO").ToString.Trim = "04" OrElse _
                       _dtPrdReceita.Rows(i).Item("FLG_CONTROLE").ToString.Trim = "S" Then
                        If Trim(NotificacaoTextBox.Text) = String.Empty Then
                            MessageBox.Show(Me, "Informe a Notificação .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            NotificacaoTextBox.Focus()
                            Return VerificaCampos
                        End If
                    End If
                    ' Code "05" products are checked only against the antimicrobial limit, even
                    ' when their control flag is also "S". The comparison is strict: with a limit
                    ' of 10 and a prescription dated the 1st, a billing date on the 11th passes
                    ' and one on the 12th is rejected.
                    If _dtPrdReceita.Rows(i).Item("COD_RECEITUARIO").ToString.Trim = "05" Then
                        If drEmpresa("DTA_FATURAMENTO") > DateAdd(DateInterval.Day, Vl_Antimicrobiano, _oData.CToDT(PrescricaoMaskedTextBox.Text)) Then
                            MessageBox.Show(Me, "Verifique a Data da Prescrição !" & vbNewLine & _
                                                "Produto ANTIMICROBIANO :" & vbNewLine & _
                                                _dtPrdReceita.Rows(i).Item("COD_PRODUTO") & " - " & _dtPrdReceita.Rows(i).Item("DSC_PRODUTO") & "  ." & vbNewLine & _
                                                "Receita Válida Por " & Vl_Antimicrobiano.ToString & " Dias .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            PrescricaoMaskedTextBox.Focus()
                            Return VerificaCampos
                        End If
                    ElseIf _dtPrdReceita.Rows(i).Item("FLG_CONTROLE").ToString.Trim = "S" Then
                        If drEmpresa("DTA_FATURAMENTO") > DateAdd(DateInterval.Day, Vl_Controlado, _oData.CToDT(PrescricaoMaskedTextBox.Text)) Then
                            MessageBox.Show(Me, "Verifique a Data da Prescrição !" & vbNewLine & _
                                                "Produto CONTROLADO :" & vbNewLine & _
                                                _dtPrdReceita.Rows(i).Item("COD_PRODUTO") & " - " & _dtPrdReceita.Rows(i).Item("DSC_PRODUTO") & " ." & vbNewLine & _
                                                "Receita Válida Por " & Vl_Controlado.ToString & " Dias .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            PrescricaoMaskedTextBox.Focus()
                            Return VerificaCampos
                        End If
                    End If
                Next
            End If
            ' The general validity limit applies to every prescription, including one with no
            ' products.
            If drEmpresa("DTA_FATURAMENTO") > DateAdd(DateInterval.Day, Vl_Validade, _oData.CToDT(PrescricaoMaskedTextBox.Text)) Then
                MessageBox.Show(Me, "Verifique a Data da Prescrição !" & vbNewLine & _
                                    "Receita Válida Por " & Vl_Validade.ToString & " Dias .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                PrescricaoMaskedTextBox.Focus()
                Return VerificaCampos
            End If

            ' When _bVerProdutos is set, at least one product must have a non-empty IDE_RECEITA.
            ' Otherwise the F5 handler is called directly so the user can choose the products, and
            ' the check fails.
            If _bVerProdutos AndAlso _dtPrdReceita.Rows.Count > 0 Then
                For i As Integer = 0 To _dtPrdReceita.Rows.Count - 1
                    If n = False AndAlso _dtPrdReceita.Rows(i).Item("IDE_RECEITA").ToString <> String.Empty Then
                        n = True
                    End If
                Next
                If n = False Then
                    MessageBox.Show(Me, "Por Favor Selecione os Produtos da Receita .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    F5Button_Click(New Object, New EventArgs)
                    Return VerificaCampos
                End If
            End If
            VerificaCampos = True
        Catch ex As Exception
            VerificaCampos = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function


#Region "SAIR"
    ''' <summary>
    ''' Closes the form. The Load handler calls it when a required database connection cannot be
    ''' made.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    Private Sub FormReceita_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Single quote and percent characters are discarded from key presses handled here.
            If e.KeyChar = "'" OrElse e.KeyChar = "%" Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormReceita_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
