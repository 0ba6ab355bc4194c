' Drives the layout form for one client, holding entries in the armazena list before anything is
' done with them. Load fills the client labels from drClien, disables every input through desativa
' and starts in the output (Saida) direction. entrada and corpo then re-enable only the controls
' their step needs. Grava works out the next two-digit key for a section, from the ini section or
' from the last entry in armazena, and appends a "section/key/values/path/W" entry. Checkcodmax
' and Deldep query the database through the shared oComando and GenericConnection.
Imports System.Data
Imports System.Data.OleDb
Imports Conexao
Imports Conexao.GenericCommand

Partial Public Class FormLay002
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs once when the form loads, so drClien must already hold the client row; its COD_CLIENTE
    ''' and NOME_FANTASIA fill the labels. Any exception is shown in a message box and the form
    ''' stays open.
    ''' </summary>
    Private Sub FormLay002_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' A new helper and empty lists on each load mean armazena starts with no entries, so
            ' Grava's first key comes from the ini section.
            oADOGeneric = New Conexao.ADOSeven.GenericSql
            armazena = New ArrayList
            consu = New ArrayList
            ' CurDir is the process working directory, so which layout.ini is used depends on
            ' where the program was started from. Its "/" (Mono's folders) turn into "\", which
            ' Mono maps back, so the "/" that splits F12's saved entries stays out of the path.
            arq = CurDir().Replace("/", "\")
            sConteudo = String.Empty
            sExistente = String.Empty
            exist = False
            fecha = False
            despreza = 0
            sDesprezalinha = String.Empty

            ajeita.AjeitaPath(arq, "\")

            ' The file name is added straight after the folder, giving the full path that Grava
            ' stores as the fourth field of each entry.
            arq &= "layout.ini"

            sSecao = Trim([NumeroLabel].Text)

            limpaform()
            carregadata()
            carregahorario()
            ' desativa leaves the direction radio buttons out of its list, so they stay usable
            ' while every other input is off.
            desativa()

            [NumeroLabel].Text = drClien("COD_CLIENTE")
            [DescricaoLabel].Text = drClien("NOME_FANTASIA")


            cont = 0
            [CamposListBox].Items.Clear()
            ' Output is the default direction, and Grava uses the direction to choose which ini
            ' item holds the last key.
            [EntradaRadioButton].Checked = False
            [SaidaRadioButton].Checked = True


            [SaidaRadioButton].Select()
            [SaidaRadioButton].Focus()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormLay002_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' The schaves argument is ignored. It is cleared and rebuilt as the next two-digit key, the
    ''' entry is added to armazena, and then the step for the checked part runs.
    ''' </summary>
    Private Sub Grava(ByVal conteudo As String, ByVal ssecao As String, ByVal svalores As String, ByVal schaves As String)

        Try

            Dim i As Integer
            Dim z As Integer
            Dim contab As Integer

            i = 0
            contab = 0
            schaves = String.Empty

            ' The code below treats each lerlist item as a two-character key, one separator
            ' character and then the value, so an item such as "07 ABC" yields key "07" and value
            ' "ABC".
            objini.oldLerSecao(ssecao, lerlist, arq, True)

            If lerlist.Count > 0 Then
                ' The ini section supplies the key only while nothing is stored yet. After that
                ' the last armazena entry is the source, so keys keep rising across several Grava
                ' calls.
                If armazena.Count <= 0 Then

                    ' For output the last key is read from the third-last item, and for input from
                    ' the second-last; a key of "07" there becomes "08".
                    If SaidaRadioButton.Checked = True Then
                        schaves = lerlist.Item(lerlist.Count - 3).ToString.Substring(0, 2)
                        schaves = (Val(schaves) + 1).ToString
                        ' The ini items are copied into armazena only inside this check, that is,
                        ' when the incremented key needed padding (up to "09").
                        If Trim(schaves).Length < 2 Then
                            schaves = "0" & Trim(schaves)
                            consu = New ArrayList
                            ' Items 0 through Count-3 are copied, each split into key and value
                            ' and given the same section, path and W flag as a new entry.
                            For z = 0 To lerlist.Count - 3
                                armazena.Add(ssecao & "/" & lerlist.Item(z).ToString.Substring(0, 2) & "/" & lerlist.Item(z).ToString.Substring(3, lerlist.Item(z).ToString.Length - 3) & "/" & arq & "/" & "W")
                            Next
                        End If
                    Else
                        schaves = lerlist.Item(lerlist.Count - 2).ToString.Substring(0, 2)
                        schaves = (Val(schaves) + 1).ToString
                        If Trim(schaves).Length < 2 Then
                            schaves = "0" & Trim(schaves)
                            consu = New ArrayList
                            For z = 0 To lerlist.Count - 2
                                armazena.Add(ssecao & "/" & lerlist.Item(z).ToString.Substring(0, 2) & "/" & lerlist.Item(z).ToString.Substring(3, lerlist.Item(z).ToString.Length - 3) & "/" & arq & "/" & "W")
                            Next
                        End If
                    End If

                Else
                    If armazena.Count <> 0 Then
                        ' Scans the last stored entry by skipping the characters before the first
                        ' "/" and then collecting characters until two are gathered, so
                        ' "12/07/..." gives "07". The loop relies on the key being exactly two
                        ' characters.
                        Do While schaves.ToString.Length < 2

                            If armazena.Item(armazena.Count - 1).ToString.Substring(i, 1) <> "/" Then

                                If contab = 0 Then
                                    i += 1

                                ElseIf contab = 1 Then
                                    schaves += armazena.Item(armazena.Count - 1).ToString.Substring(i, 1)
                                    i += 1

                                End If
                            Else
                                contab += 1
                                i += 1
                            End If
                        Loop
                    End If

                    ' Val turns the key into a number, so "07" becomes 8 and is padded back to
                    ' "08". A key of "99" gives "100", which stays three characters.
                    schaves = (Val(schaves) + 1).ToString

                    If Trim(schaves).Length < 2 Then
                        schaves = "0" & Trim(schaves)
                    End If


                End If
            ElseIf lerlist.Count <= 0 Then

                ' With an empty ini section and nothing stored, schaves stays empty, Val gives 0
                ' and the first key is "01".
                If armazena.Count <> 0 Then
                    Do While schaves.ToString.Length < 2

                        If armazena.Item(armazena.Count - 1).ToString.Substring(i, 1) <> "/" Then

                            If contab = 0 Then
                                i += 1

                            ElseIf contab = 1 Then
                                schaves += armazena.Item(armazena.Count - 1).ToString.Substring(i, 1)
                                i += 1

                            End If
                        Else
                            contab += 1
                            i += 1
                        End If
                    Loop
                End If

                schaves = (Val(schaves) + 1).ToString

                If Trim(schaves).Length < 2 Then
                    schaves = "0" & Trim(schaves)
                End If

            End If

            ' conteudo is joined to the values with "|". The "/" fields of the entry stay apart
            ' only if neither svalores nor conteudo contains "/".
            svalores += "|" & conteudo
            armazena.Add(ssecao & "/" & schaves & "/" & svalores & "/" & arq & "/W")

            ' After storing, control passes to the routine of whichever part is checked; if none
            ' is checked, nothing more happens.
            If [CorpoRadioButton].Checked = True Then
                corpo()

            ElseIf [CabecalhoRadioButton].Checked = True Then
                cabecalho()

            ElseIf [RodapeRadioButton].Checked = True Then
                rodape()

            End If

        Catch ex As Exception
            ' Errors are rethrown with the method name in front, so the caller's message shows
            ' where they arose.
            Throw New Exception("Grava" & vbNewLine & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Disables the input controls. Callers run it first and then enable only what their step
    ''' needs.
    ''' </summary>
    Private Sub desativa()

        [ArquivoTextBox].Enabled = False
        [CabecalhoPanel].Enabled = False
        [CabecalhoTextBox].Enabled = False
        [CasaDecimalPanel].Enabled = False
        [CamposListBox].Enabled = False
        [CorpoTextBox].Enabled = False
        [ConteudoTextBox].Enabled = False
        [DataComboBox].Enabled = False
        [HorarioComboBox].Enabled = False
        [DriveTextBox].Enabled = False
        [F6Button].Enabled = False
        [F12Button].Enabled = False
        [InicioTextBox].Enabled = False
        [OpcaoPanel].Enabled = False
        [RodapeTextBox].Enabled = False
        [TabelaPanel].Enabled = False
        [TamanhoTextBox].Enabled = False
        [ZerosPanel].Enabled = False
        [ArquivoExternoTextBox].Enabled = False
        [ParametroTextBox].Enabled = False

    End Sub


    ''' <summary>
    ''' Writes the next numeric consumer code into codconsumidor; a highest stored code of 41 gives
    ''' "42".
    ''' </summary>
    Public Sub Checkcodmax(ByRef codconsumidor As String)

        Dim sSql As String = New String("")
        Dim Dr As DataRow()
        Dim TbBuscaUFcod As DataTable

        TbBuscaUFcod = New DataTable

        Try
            TbBuscaUFcod.Clear()
            ' ISNUMERIC and the digit-only pattern keep non-numeric codes out of the BIGINT
            ' conversion. ISNULL makes an empty table report 0, so the first generated code is 1.
            sSql = " SELECT " & vbNewLine &
                " ISNULL(MAX(CONVERT(BIGINT,cod_consumidor)),0) AS CODIGO " & vbNewLine &
                " FROM TB_CONSUMIDOR_PRINC " & vbNewLine &
                " WHERE " & vbNewLine &
                " ISNUMERIC(COD_CONSUMIDOR) = 1 AND COD_CONSUMIDOR NOT LIKE '%[^0-9]%'"

            oComando.Connection = GenericConnection
            oComando.CommandText = sSql
            If (oADOGeneric.GenericReadSql(TbBuscaUFcod, oComando, "dep")) Then
                Dr = TbBuscaUFcod.Select()
                ' Only the first row is read, which is enough because the aggregate query returns
                ' one row. Val gives a Double, and the incremented value is converted to text on
                ' assignment.
                codconsumidor = (Val(Dr(0).Item("codigo"))) + 1
            Else
                ' A failed read yields an empty code. An exception also yields an empty code
                ' and shows a message.
                codconsumidor = ""
            End If

        Catch ex As Exception
            codconsumidor = ""
            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Switches the form to input: it re-reads sSecao from the label, calls Lerini for the three
    ''' ENTRADA parts, then leaves only the drive, file and header-choice controls enabled.
    ''' </summary>
    Private Sub entrada()

        Try
            sSecao = Trim([NumeroLabel].Text)

            [SaidaRadioButton].Checked = False
            [EntradaRadioButton].Checked = True

            Lerini(sSecao, "CORPO", "ENTRADA", False, 0)
            Lerini(sSecao, "CABECALHO", "ENTRADA", False, 0)
            Lerini(sSecao, "RODAPE", "ENTRADA", False, 0)

            desativa()

            [DriveTextBox].Enabled = True
            [ArquivoTextBox].Enabled = True
            [TabelaPanel].Enabled = False
            [CabecalhoPanel].Enabled = True
            pfase = True

            ' pfase is set just above, so the drive box gets focus whenever sfase is still False.
            ' Within this code, sfase is set only by corpo.
            If pfase = True AndAlso sfase = False Then
                [DriveTextBox].Focus()

            ElseIf sfase = True AndAlso tfase = False Then
                [CabecalhoRadioButton].Focus()

            ElseIf tfase = True Then
                [CamposListBox].Focus()

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Selects the body part and loads its field list. For output, a Sim or Nao answer is required
    ''' first; without one it only moves focus to Sim.
    ''' </summary>
    Private Sub corpo()

        Try

            If ([RespostasimRadioButton].Checked = False AndAlso [RespostanaoRadioButton].Checked = False) AndAlso [SaidaRadioButton].Checked = True Then
                [RespostasimRadioButton].Focus()
            Else

                [CabecalhoRadioButton].Checked = False
                [CorpoRadioButton].Checked = True
                [RodapeRadioButton].Checked = False

                sCampo = "CORPO"

                If [EntradaRadioButton].Checked = True Then
                    objAcrescenta("ENTRADACORPO")
                    [CamposListBox].Enabled = True

                    ' desativa also disables CamposListBox, which is why the list is enabled again
                    ' after it.
                    desativa()

                    [CamposListBox].Enabled = True
                    [CamposListBox].Focus()
                    ' SetSelected(0) throws if objAcrescenta left the list empty, and the
                    ' exception comes back wrapped with "Corpo".
                    [CamposListBox].SetSelected(0, True)
                    sfase = True

                ElseIf [SaidaRadioButton].Checked = True Then
                    objAcrescenta("SAIDACORPO")
                    [CamposListBox].Enabled = True

                    desativa()

                    [CamposListBox].Enabled = True
                    [CamposListBox].Focus()
                    [CamposListBox].SetSelected(0, True)
                    sfase = True

                End If

                ' CorpoRadioButton was just checked, so this first branch decides: F12 and F6 are
                ' enabled only when CorpoTextBox already has text.
                If [CorpoRadioButton].Checked = True Then

                    If [CorpoTextBox].Text <> String.Empty Then
                        [F12Button].Enabled = True
                        [F6Button].Enabled = True
                    End If

                ElseIf [CabecalhoRadioButton].Checked = True Then

                    If [CabecalhoTextBox].Text <> String.Empty Then
                        [F12Button].Enabled = True
                        [F6Button].Enabled = True
                    End If

                ElseIf [RodapeRadioButton].Checked = True Then

                    If [RodapeTextBox].Text <> String.Empty Then
                        [F12Button].Enabled = True
                        [F6Button].Enabled = True
                    End If

                End If


            End If

        Catch ex As Exception
            Throw New Exception("Corpo" & vbNewLine & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Reads the client's rows using the DepDep("A") and DepDep("B") commands. It then runs
    ''' DepDep("C") for each row whose nro_venda is null, passing that row's cod_cliente and
    ''' cod_consumidor.
    ''' </summary>
    Private Sub Deldep()

        Try

            Dim sSql As String = New String("")
            Dim dex As DataTable

            dex = New DataTable

            oComando.Connection = GenericConnection

            sSql = TorneRia.ComandoTxt.DepDep("A")

            oComando.CommandText = TorneRia.ComandoTxt.DepDep("B", sSql, Trim([NumeroLabel].Text))

            If oADOGeneric.GenericReadSql(dex, oComando, "Dependente") Then

                sSql = String.Empty
                oComando.CommandText = String.Empty

                For i As Integer = 0 To dex.Rows.Count - 1

                    ' A failure on one row is shown in a message box and the loop goes on with the
                    ' next row.
                    Try

                        If dex.Rows(i).Item("nro_venda") Is System.DBNull.Value Then

                            oComando.CommandText = TorneRia.ComandoTxt.DepDep("C")
                            ' oComando is shared, so parameters left from earlier rows or calls
                            ' are cleared before each run.
                            oComando.Parameters.Clear()
                            With oComando.Parameters
                                .AddWithValue("@CODCLI", dex.Rows(i).Item("cod_cliente"))
                                .AddWithValue("@consumidor", dex.Rows(i).Item("cod_consumidor"))
                            End With

                            oADOGeneric.GenericExecSqlNonQuery(oComando)

                        End If

                    Catch ex As Exception
                        MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                Next
            End If

            ' del is set even when the read returned False and no row was processed.
            del = True

        Catch ex As Exception
            Throw New Exception("Deldep" & vbNewLine & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Warns and returns to the drive box when it is left empty, unless fecha is set or the focus
    ''' went to F9.
    ''' </summary>
    Private Sub drivetextbox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DriveTextBox.Validated
        If fecha = False Then
            If [DriveTextBox].Text = String.Empty AndAlso [DriveTextBox].Enabled = True AndAlso [F9Button].Focused = False Then
                MessageBox.Show(Me, "Drive inválido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' BeginInvoke delays the Select until the current focus change has finished;
                ' selecting here directly would be overridden by the control taking focus.
                BeginInvoke(New MethodInvoker(AddressOf [DriveTextBox].Select))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs after the form is first shown. A null DSC_EXTERNO gives empty text, so SimRadioButton
    ''' is checked only when that column holds non-blank text.
    ''' </summary>
    Private Sub FormLay002_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Timer1.Enabled = True
        ArquivoExternoTextBox.Text = drClien.Item("DSC_EXTERNO").ToString
        ParametroTextBox.Text = drClien.Item("DSC_PARAMETRO").ToString
        SimRadioButton.Checked = Trim(drClien.Item("DSC_EXTERNO").ToString) <> String.Empty
    End Sub

End Class
