' Loads, edits and saves one detail record in tb_detalhe_fabricante for the fabricante whose code
' the caller places in sCodFab. On load the form fills the UF list, reads the record into
' drPesquisa, copies it into the fields, and snapshots the field values into sTabela. When F9 or
' F12 is pressed, verifica compares a fresh snapshot with sTabela and, after the user confirms,
' calls Atualizar if a record was read or Inserir if none was. All queries share the one oComando,
' whose connection is set only in FormFor003_Load.
Imports System.Data.SqlClient
Imports Conexao
Imports Auxiliares
Imports Almevik.ProPublicas

Public Class FormFor003

    ''' <summary>
    ''' Snapshots compared by verifica: sTela holds the fields as they are now, and sTabela holds
    ''' them as last loaded or saved.
    ''' </summary>
    Private sTela As String = String.Empty.ToCharArray
    Private sTabela As String = String.Empty.ToCharArray

    ''' <summary>
    ''' Reused by every query in the form; each method replaces CommandText and clears Parameters
    ''' before adding its own.
    ''' </summary>
    Dim oComando As New GenericCommand
    Dim oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' Must be set before the form loads, because FormFor003_Load queries with it to decide whether
    ''' a record exists.
    ''' </summary>
    Public sCodFab As String = String.Empty
    ''' <summary>
    ''' Holds the record read at load. Non-Nothing selects UPDATE in verifica, and Nothing selects
    ''' INSERT.
    ''' </summary>
    Dim drPesquisa As DataRow = Nothing


    ''' <summary>
    ''' Progress popup, replaced with a new instance at the start of each long step and closed in
    ''' that step's Finally.
    ''' </summary>
    Dim oMsg As New Auxiliares.FrmShowAlert

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Saves if needed, then closes the form whether or not the user confirmed. Disabling the
    ''' button while it runs stops a second trigger from the F9 key from re-entering.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled = True Then
                F9Button.Select()
                F9Button.Enabled = False
                verifica()
                Me.Close()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "F9button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Same as F9 but leaves the form open, so the user can keep editing after a save.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled = True Then
                F12Button.Select()
                F12Button.Enabled = False
                verifica()
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "F12button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the trimmed field values over the existing row for sCodFab. It returns the result of
    ''' GenericExecSqlNonQuery, or False if an exception is raised, and the popup is always closed
    ''' in Finally.
    ''' </summary>
    Private Function Atualizar() As Boolean
        Try
            oMsg = New FrmShowAlert()
            oMsg.lblMSG.Text = "Atualizando Base de Dados"
            oMsg.Show(Me)
            oMsg.Refresh()
            oMsg.lblMSG.Refresh()

            oComando.CommandText = "Update tb_detalhe_fabricante set dsc_alvara = @alvara, dsc_licenca = @licenca, dsc_autorizacao = @autorizacao, dsc_representante = @representante, dsc_responsavel = @responsavel, dsc_conselho = @conselho,uf = @uf where cod_fabricante = @cdofab "
            With oComando.Parameters
                .Clear()

                .AddWithValue("@alvara", Trim(AlvaraTextBox.Text))
                .AddWithValue("@licenca", Trim(LicencaTextBox.Text))
                .AddWithValue("@autorizacao", Trim(AutorizacaoTextBox.Text))
                .AddWithValue("@representante", Trim(RepresentanteTextBox.Text))
                .AddWithValue("@responsavel", Trim(ResponsavelTextBox.Text))
                .AddWithValue("@conselho", Trim(conselhoTextBox.Text))

                ' An empty UF selection is stored as NULL. Otherwise GetCodTab converts the
                ' displayed text into the value stored in the uf column.
                If UfComboBox.Text <> String.Empty Then
                    .AddWithValue("@UF", Almevik.ProPublicas.GetCodTab(Me.UfComboBox.Text, "UF", "", Nothing))
                Else
                    .AddWithValue("@UF", System.DBNull.Value)
                End If

                .AddWithValue("@cdofab", sCodFab)

            End With

            If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Atualizar = False
            MessageBox.Show(Me, ex.Message, "Atualizar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try

    End Function

    ''' <summary>
    ''' The connection must be assigned before inicial runs its query. lertabela runs last so that
    ''' sTabela captures the values preenche just loaded, and it captures empty fields when no
    ''' record was found.
    ''' </summary>
    Private Sub FormFor003_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            oMsg = New FrmShowAlert()
            oMsg.lblMSG.Text = "Verificando Configurações !"
            oMsg.Show(Me)
            oMsg.Refresh()
            oMsg.lblMSG.Refresh()


            oComando.Connection = GenericCommand.GenericConnection
            FillCombo(UfComboBox, "UF", False, "", Nothing)

            inicial()
            lertabela()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormFor003_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the detail row for sCodFab into a new table. Only when GenericReadSql reports success
    ''' is the first row kept in drPesquisa and shown in the fields.
    ''' </summary>
    Private Sub inicial()
        Dim dt As New DataTable

        Try
            oComando.CommandText = "Select * from tb_detalhe_fabricante where cod_fabricante = @cdofab"
            oComando.Parameters.Clear()
            oComando.Parameters.AddWithValue("@cdofab", Trim(sCodFab))

            If oAdo.GenericReadSql(dt, oComando, "Detalhe", Nothing, True) Then
                drPesquisa = dt.Rows(0)
                preenche()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Inicial", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the detail row for sCodFab, using the same parameters as Atualizar. The same return
    ''' and popup handling applies.
    ''' </summary>
    Private Function Inserir() As Boolean
        Try
            oMsg = New FrmShowAlert()
            oMsg.lblMSG.Text = "Gravando Informações na Base de Dados"
            oMsg.Show(Me)
            oMsg.Refresh()
            oMsg.lblMSG.Refresh()

            oComando.CommandText = "insert into tb_detalhe_fabricante( dsc_alvara, dsc_licenca, dsc_autorizacao, dsc_representante, dsc_responsavel, dsc_conselho, uf, cod_fabricante )" &
                                   "Values( @alvara, @licenca, @autorizacao, @representante, @responsavel, @conselho,@uf, @cdofab )"
            With oComando.Parameters
                .Clear()

                .AddWithValue("@alvara", Trim(AlvaraTextBox.Text))
                .AddWithValue("@licenca", Trim(LicencaTextBox.Text))
                .AddWithValue("@autorizacao", Trim(AutorizacaoTextBox.Text))
                .AddWithValue("@representante", Trim(RepresentanteTextBox.Text))
                .AddWithValue("@responsavel", Trim(ResponsavelTextBox.Text))
                .AddWithValue("@conselho", Trim(conselhoTextBox.Text))

                If UfComboBox.Text <> String.Empty Then
                    .AddWithValue("@UF", Almevik.ProPublicas.GetCodTab(Me.UfComboBox.Text, "UF", "", Nothing))
                Else
                    .AddWithValue("@UF", System.DBNull.Value)
                End If

                .AddWithValue("@cdofab", sCodFab)
            End With

            If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Inserir = False
            MessageBox.Show(Me, ex.Message, "Inserir", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        Finally
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Concatenates the trimmed values of all seven fields in a fixed order. For example, alvara
    ''' "A1", licenca "L2", the rest empty and UF "SP" give "A1L2SP".
    ''' </summary>
    Private Sub lertabela()
        sTabela = Trim(AlvaraTextBox.Text) & Trim(LicencaTextBox.Text) & Trim(AutorizacaoTextBox.Text) & Trim(RepresentanteTextBox.Text) & Trim(ResponsavelTextBox.Text) & Trim(conselhoTextBox.Text) & Trim(UfComboBox.Text)

    End Sub

    ''' <summary>
    ''' Builds the same concatenation as lertabela, in the same order, so the two strings are
    ''' directly comparable.
    ''' </summary>
    Private Sub lertela()
        sTela = Trim(AlvaraTextBox.Text) & Trim(LicencaTextBox.Text) & Trim(AutorizacaoTextBox.Text) & Trim(RepresentanteTextBox.Text) & Trim(ResponsavelTextBox.Text) & Trim(conselhoTextBox.Text) & Trim(UfComboBox.Text)

    End Sub

    ''' <summary>
    ''' Copies the stored columns into the fields. The uf value is turned back into display text
    ''' with GetNomeTab, the reverse of the GetCodTab used when saving.
    ''' </summary>
    Private Sub preenche()
        Try
            If drPesquisa IsNot Nothing Then
                AlvaraTextBox.Text = drPesquisa("dsc_alvara")
                LicencaTextBox.Text = drPesquisa("dsc_licenca")
                AutorizacaoTextBox.Text = drPesquisa("dsc_autorizacao")
                RepresentanteTextBox.Text = drPesquisa("dsc_representante")
                ResponsavelTextBox.Text = drPesquisa("dsc_responsavel")
                conselhoTextBox.Text = drPesquisa("dsc_conselho")
                Me.UfComboBox.Text = Almevik.ProPublicas.GetNomeTab(drPesquisa("UF").ToString, "UF", "")
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless the concatenated snapshot changed. Continuing the example, changing
    ''' licenca to "L3" gives "A1L3SP", which differs from "A1L2SP", so the user is asked to
    ''' confirm. After a successful save, sTabela is refreshed so a repeated F12 finds no change.
    ''' </summary>
    Private Sub verifica()
        Try

            lertela()

            If sTela <> sTabela Then
                If MessageBox.Show(Me, "Confirma Alterações ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    If drPesquisa IsNot Nothing Then
                        If Atualizar() = False Then
                            MessageBox.Show(Me, "Não Foi Possivel Atualizar Banco !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Else
                            lertabela()
                        End If
                    Else
                        If Inserir() = False Then
                            MessageBox.Show(Me, "Dados Não Gravados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Else
                            lertabela()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Verifica", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Enter moves focus through the fields in form order, and UfComboBox wraps back to
    ''' AlvaraTextBox. The choice is made on the late-bound control name, so renaming a control
    ''' silently breaks its step.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles AlvaraTextBox.KeyDown, UfComboBox.KeyDown, ResponsavelTextBox.KeyDown, RepresentanteTextBox.KeyDown, LicencaTextBox.KeyDown, conselhoTextBox.KeyDown, AutorizacaoTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Select Case sender.name
                    Case "AlvaraTextBox"
                        LicencaTextBox.Select()
                    Case "LicencaTextBox"
                        AutorizacaoTextBox.Select()
                    Case "AutorizacaoTextBox"
                        RepresentanteTextBox.Select()
                    Case "RepresentanteTextBox"
                        ResponsavelTextBox.Select()
                    Case "ResponsavelTextBox"
                        conselhoTextBox.Select()
                    Case "conselhoTextBox"
                        UfComboBox.Select()
                    Case "UfComboBox"
                        AlvaraTextBox.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Routes the F9 and F12 keys to the same handlers as the buttons, so the keys and buttons
    ''' behave identically.
    ''' </summary>
    Private Sub FormFor003_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue

                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs())
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs())

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormFor003_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Converts each letter that reaches this handler to upper case before it is inserted, so typed
    ''' text is stored in upper case.
    ''' </summary>
    Private Sub FormFor003_KeyPress(sender As System.Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            If Char.IsLetter(e.KeyChar) Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormFor003_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try
    End Sub


End Class
