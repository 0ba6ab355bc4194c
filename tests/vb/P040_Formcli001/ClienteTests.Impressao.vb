' Adds two ClienteTests cases that reach further screens from the customer registration, using the
' class's Cliente, Cadastro, Clica and Campo helpers and its oLog. Cadastro opens the customer
' with a table of message answers and a callback that acts on whichever form is on top, returning
' False for forms it does not handle; the last argument is the first click. The first test marks
' oLog positions around leaving the date dialog to bound which messages it checks. The second
' writes layout.ini beforehand and reads it back after the layout screen saves.
Imports Tests.P043
Imports Xunit

Namespace P040

    Partial Public Class ClienteTests

        ''' <summary>
        ''' The store sales report (Chamada's case 10) left at its date dialog with F9: the report
        ''' does not run, so no message follows, and the report list stays open for another choice.
        ''' </summary>
        <Fact>
        Public Sub VendasPorLojaDeixadaNasDatasNaoRoda()
            ' -1 means not reached yet; each is later set to oLog's length at the moment its step
            ' happens.
            Dim iDeixou As Integer = -1
            Dim iFechou As Integer = -1
            Cliente("4007", "DATAS LTDA")
            Cadastro("4007", New Dictionary(Of String, DialogResult),
                     Function(f)
                         Select Case f.GetType().Name
                             Case "Formimprime"
                                 Dim oGrade As DataGridView = Passos.Controle(Of DataGridView)(f, "RelatorioDataGridView")
                                 ' Row 10 is selected on every visit, so the list points at the
                                 ' same report each time it reappears.
                                 oGrade.CurrentCell = oGrade.Rows(10).Cells(0)
                                 ' On the first visit Enter opens the report; once the date dialog
                                 ' has been left, the next visit records the end mark and closes
                                 ' the list.
                                 If iDeixou < 0 Then
                                     Passos.Tecla(oGrade, Keys.Enter)
                                 Else
                                     iFechou = oLog.Length
                                     f.Close()
                                 End If
                             Case "Formdat001"
                                 If iDeixou < 0 Then
                                     ' The start mark is taken before F9, so anything logged from
                                     ' leaving the dialog onward falls inside the checked span.
                                     iDeixou = oLog.Length
                                     Passos.Clica(f, "F9Button")
                                 End If
                             Case Else
                                 ' Other forms are not handled here.
                                 Return False
                         End Select
                         Return True
                     End Function,
                     Clica("F7Button"))
            ' Both marks were reached, in order; the log serves as the failure message.
            Assert.True(iDeixou >= 0 AndAlso iFechou >= iDeixou, oLog.ToString)
            ' No "Atenção" message was logged between leaving the dates and closing the list, so
            ' the report did not run.
            Assert.DoesNotContain("Atenção", oLog.ToString.Substring(iDeixou, iFechou - iDeixou))
        End Sub

        ''' <summary>
        ''' The card layout (F11) of a customer whose body already holds a fixed content with a slash: a date
        ''' included after it and F12 save the section with the fixed entry as it was and the date after it.
        ''' </summary>
        <Fact>
        Public Sub LeiauteComBarraNoCampoFixoGravaOCampoNovo()
            ' The layout file is kept in the current directory, and the asserts read it back from
            ' there after the save.
            Dim sArquivo As String = IO.Path.Combine(CurDir(), "layout.ini")
            Dim iPasso As Integer = 0
            Cliente("4008", "LEIAUTE LTDA")
            ' Section 4008-SAIDA-CORPO already holds field 01, fixed content A/B of size 3
            ' starting at 0, and a body of A/B.
            IO.File.WriteAllLines(sArquivo, {"[4008-SAIDA-CORPO]", "01=CAMPO FIXO|TAMANHO=3|INICIO=0|CAMPO FIXO=A/B|",
                                             "CORPO=A/B|DRIVE=A|ARQUIVO=DADOS|TOTALIZA=N|", "CAMINHO=A:\DADOS.TXT|"})
            Try
                Cadastro("4008", New Dictionary(Of String, DialogResult) From {{"Confirma Cadastrar Layout  de Saida ?", DialogResult.Yes}},
                         Function(f)
                             If f.GetType().Name <> "FormLay002" Then Return False
                             ' iPasso counts visits to FormLay002, and each visit takes one action
                             ' in turn: exit layout, body, inclusion, field choice, field details,
                             ' save and close.
                             Select Case iPasso
                                 Case 0
                                     Passos.Tecla(Campo(f, "SaidaRadioButton"), Keys.Enter)
                                 Case 1
                                     Passos.Tecla(Campo(f, "CorpoRadioButton"), Keys.Enter)
                                 Case 2
                                     Passos.Tecla(Campo(f, "InclusaoRadioButton"), Keys.Enter)
                                 Case 3
                                     Dim oLista As ListBox = Passos.Controle(Of ListBox)(f, "CamposListBox")
                                     oLista.SelectedIndex = oLista.Items.IndexOf("DATA DA COMPRA")
                                     Passos.Tecla(oLista, Keys.Enter)
                                 Case 4
                                     ' The date format, then the start the screen proposes: the body's end.
                                     Passos.Controle(Of ComboBox)(f, "DataComboBox").SelectedIndex = 1
                                     Campo(f, "TamanhoTextBox").Text = "10"
                                     ' Start 3 is where the fixed field ends: start 0 plus size 3.
                                     Campo(f, "InicioTextBox").Text = "3"
                                     Passos.Tecla(Campo(f, "InicioTextBox"), Keys.Enter)
                                 Case 5
                                     ' F12 brings up the confirmation, which the dictionary
                                     ' answers with Yes.
                                     Passos.Clica(f, "F12Button")
                                 Case Else
                                     f.Close()
                             End Select
                             iPasso += 1
                             Return True
                         End Function,
                         Clica("F11Button"))
                Dim sGravado As String = IO.File.ReadAllText(sArquivo)
                ' More than six visits means the closing branch ran after the save.
                Assert.True(iPasso > 6, oLog.ToString)
                Assert.Contains("01=CAMPO FIXO|TAMANHO=3|INICIO=0|CAMPO FIXO=A/B|", sGravado)
                Assert.Contains("02=DATA DA COMPRA|TAMANHO=10|INICIO=3|DATA=dd/mm/aaaa|", sGravado)
                ' The body keeps A/B and appends the date format with no separator between them.
                Assert.Contains("CORPO=A/Bdd/mm/aaaa|", sGravado)
            Finally
                ' The file is removed even when an assert fails.
                IO.File.Delete(sArquivo)
            End Try
        End Sub

    End Class

End Namespace
