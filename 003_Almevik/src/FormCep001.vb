' Maintains a register of postal codes (CEP) on a Windows Forms screen. It looks codes up, fills
' the address fields from the local database or from an IBGE municipality lookup, saves a code
' with an optional IBGE municipality code, and deletes codes that no customer or manufacturer
' uses. On Shown, a task fetches the IBGE code of the company's own municipality, and Grava later
' compares it with the typed code. Most queries share _oComando, and each helper overwrites its
' parameters and CommandText, so Primeiro must run right before a search read reuses it. F9
' decides whether to ask about saving by comparing two snapshots built by Ler: sTabela (last
' loaded or saved) and sTela (current).
Imports System.Data.SqlClient
Imports Auxiliares
Imports Conexao

Public Class FormCep001

    ''' <summary>
    ''' Started and awaited in Shown; Grava reads its Result, and a Nothing result skips the
    ''' mismatch warning.
    ''' </summary>
    Dim oTask As Task(Of DadosIBGE)
    ''' <summary>
    ''' Shared by the helpers for local queries; its connection is assigned in Load.
    ''' </summary>
    Dim _oComando As New GenericCommand
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Rows of the latest search; Primeiro and VerificaCEP replace it with a new table, and
    ''' Preenche reads from it.
    ''' </summary>
    Dim _dtCep As New DataTable
    ''' <summary>
    ''' sTela and sTabela hold the concatenated field text built by Ler; they differ only when a
    ''' field changed since the last load or save.
    ''' </summary>
    Dim sTela As String = String.Empty
    Dim sTabela As String = String.Empty
    ''' <summary>
    ''' Passed to PesquisaCep. It is set True on Shown and when the user confirms a search with an
    ''' empty CEP, and False for an Enter search with a CEP typed.
    ''' </summary>
    Dim bCepAll As Boolean
    ''' <summary>
    ''' When True, Shown goes straight to new-record mode, and Enter in MunicipioTextBox may look up
    ''' the IBGE code.
    ''' </summary>
    Public bF4 As Boolean
    ''' <summary>
    ''' These public values are copied into their fields on Shown, but only when non-empty.
    ''' </summary>
    Public _sEnd As String = String.Empty
    Public _sMunic As String = String.Empty
    Public _sEstado As String = String.Empty
    Public _sCodIbge As String = String.Empty
    Public _sCep As String = String.Empty

    ''' <summary>
    ''' Deletion needs a non-empty CEP and a Yes on a prompt that defaults to No.
    ''' </summary>
    Private Sub ExcluirButton_Click(sender As Object, e As EventArgs) Handles ExcluirButton.Click
        Try
            If CepTextBox.Text = String.Empty Then Exit Sub
            If MessageBox.Show(Me, "Confirma Exclusão ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            ' UsoCEP returns True only when the code is unused, so deletion is blocked for codes
            ' still referenced.
            If UsoCEP() = True Then
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@NROCEP", CepTextBox.Text.Trim)
                End With
                _oComando.CommandText = StringConexao.DeleteCEP

                If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = True Then
                    ' After a successful delete the fields are cleared, so Primeiro searches with
                    ' a blank @NROCEP and the current bCepAll; the first row found, if any, is
                    ' shown.
                    LimpaTela()
                    Primeiro()
                    If _oAdo.GenericReadSql(_dtCep, _oComando, "Pesquisa", Nothing, True) AndAlso _dtCep.Rows.Count > 0 Then Preenche(0)
                End If
            Else
                MessageBox.Show(Me, "Cadastro de CEP Já Utilizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Enters search mode. Leaving the address fields disabled is what makes Enter in CepTextBox
    ''' run Pesquisa instead of moving focus.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        Try
            If F3Button.Enabled = False Then Exit Sub
            ' The button stays disabled while the work runs, so a repeated click or F3 keypress
            ' exits at the guard above.
            F3Button.Enabled = False : If F4Button.Enabled = False Then F4Button.Enabled = True
            ExcluirButton.Enabled = False
            LimpaTela()
            AtivaCampos(False)
            CepTextBox.Select()
            F3Button.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Enters new-record mode: fields are cleared and enabled, and Delete and F4 are disabled until
    ''' something is loaded or saved.
    ''' </summary>
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        Try
            If F4Button.Enabled = False Then Exit Sub
            LimpaTela() : VerificaBotoes(False) : AtivaCampos(True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Saves only when all four required fields are filled, the snapshot differs from sTabela and
    ''' the user confirms. It then closes the form, including when required fields are missing or
    ''' nothing changed.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled = False Then Exit Sub
            F9Button.Enabled = False
            If Trim(CepTextBox.Text) <> String.Empty AndAlso Trim(EnderecoTextBox.Text) <> String.Empty AndAlso Trim(MunicipioTextBox.Text) <> String.Empty AndAlso Trim(EstadoComboBox.Text) <> String.Empty Then
                Ler(sTela)
                If sTabela <> sTela AndAlso MessageBox.Show(Me, "Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' A failed save keeps the form open and re-enables the button so the user can
                    ' retry.
                    If Grava(False) = False Then
                        F9Button.Enabled = True
                        Exit Sub
                    End If
                End If
            End If
            Sair()
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Saves unconditionally and closes on success. On failure the form stays open with Delete and
    ''' F4 enabled again.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled = False Then Exit Sub
            F12Button.Enabled = False
            ' Code, state and address are all required here; CodigoTextBox may be empty.
            If Trim(CepTextBox.Text) <> String.Empty AndAlso Trim(EnderecoTextBox.Text) <> String.Empty AndAlso Trim(MunicipioTextBox.Text) <> String.Empty AndAlso Trim(EstadoComboBox.Text) <> String.Empty Then
                If Grava(True) = True Then
                    Sair()
                Else
                    VerificaBotoes(True)
                End If
            Else
                MessageBox.Show(Me, "Necessário Informar Todos os Campos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            F12Button.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F12Button.Enabled = True
        End Try

    End Sub
    ''' <summary>
    ''' CepTextBox is left out, so it stays enabled in every mode; the KeyDown handler tests
    ''' EnderecoTextBox.Enabled to tell the modes apart.
    ''' </summary>
    Private Sub AtivaCampos(bStatus As Boolean)
        Try
            EnderecoTextBox.Enabled = bStatus : MunicipioTextBox.Enabled = bStatus : CodigoTextBox.Enabled = bStatus : EstadoComboBox.Enabled = bStatus
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtivaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormCep001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _oComando.Connection = GenericCommand.GenericConnection
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Formcep_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the store's IBGE code, loads the state list and applies the caller's preset values.
    ''' It then either loads the preset CEP, starts registering an unknown one, or shows the first
    ''' stored CEP, and takes the snapshot last.
    ''' </summary>
    Private Sub FormCep001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim bCepSearch As Boolean = False
        Try

            Dim oDadosIBGEConsulta As New Almevik.DadosIBGE
            oDadosIBGEConsulta.xMun = Publicas.drEmpresa("DSC_MUNICIPIO")
            oDadosIBGEConsulta.xUF = Publicas.drEmpresa("UF")
            ' The task uses the company's municipality and UF. Waiting right away means the lookup
            ' has finished, on _oComando, before this method issues its own queries.
            oTask = Task(Of DadosIBGE).Factory.StartNew(Function() Me.GetIBGE(oDadosIBGEConsulta))
            oTask.Wait()

            If EstadoComboBox.Items.Count = 0 Then
                ' An empty item is added after the UF list so the state can be left blank.
                ProPublicas.FillCombo(EstadoComboBox, "UF", False, "", Nothing) : EstadoComboBox.Items.Add("")
            End If
            bCepAll = True
            If _sCep <> String.Empty Then CepTextBox.Text = _sCep
            If _sEnd <> String.Empty Then EnderecoTextBox.Text = _sEnd
            If _sMunic <> String.Empty Then MunicipioTextBox.Text = _sMunic
            If _sCodIbge <> String.Empty Then CodigoTextBox.Text = _sCodIbge
            If _sEstado <> String.Empty Then EstadoComboBox.Text = _sEstado
            If bF4 = False Then
                ' A preset CEP found by VerificaCEP fills only the still-empty fields. A CEP that
                ' is not found opens editing with Delete and F4 disabled, and bCepSearch keeps
                ' them disabled below.
                If VerificaCEP() = True Then
                    Preenche()
                Else
                    If Trim(CepTextBox.Text) <> String.Empty Then
                        bCepSearch = True
                        VerificaBotoes(False) : AtivaCampos(True)
                    Else
                        Primeiro()
                        If _oAdo.GenericReadSql(_dtCep, _oComando, "Pesquisa", Nothing, True) AndAlso _dtCep.Rows.Count > 0 Then Preenche(0)
                    End If
                End If
                ' The snapshot is taken after filling, so F9 reacts only to edits made by the
                ' user.
                Ler(sTabela)
                EnderecoTextBox.Select()
                If CepTextBox.Text.Trim = String.Empty Then
                    VerificaBotoes(False)
                Else
                    If bCepSearch = False Then VerificaBotoes(True)
                End If
            Else
                F4Button_Click(sender, New EventArgs)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormCep001_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the task thread. It trims the inputs, queries the local IBGE table by UF and
    ''' municipality, and takes COD_MUNICIPIO from the first row. Any exception returns Nothing,
    ''' which Grava treats as "no check".
    ''' </summary>
    Private Function GetIBGE(ByVal oDadosIBGEConsulta As DadosIBGE) As DadosIBGE
        Dim oDadosIBGERetorno As New DadosIBGE
        Try
            If Not oDadosIBGEConsulta Is Nothing Then
                oDadosIBGERetorno.xMun = If(oDadosIBGEConsulta.xMun, "").Trim
                oDadosIBGERetorno.xUF = If(oDadosIBGEConsulta.xUF, "").Trim

                _oComando.Parameters.Clear()
                _oComando.CommandText = StringConexao.SelectIbgeLocal(oDadosIBGERetorno.xUF, oDadosIBGERetorno.xMun)
                Dim _dt As New DataTable
                If _oAdo.GenericReadSql(_dt, _oComando, "tb_ibge_loja", Nothing, True) AndAlso _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then
                    oDadosIBGERetorno.cMun = _dt.Rows(0)("COD_MUNICIPIO")
                End If

                ' Coalescing to an empty string keeps cMun and cUF non-null. cUF is never read
                ' from the query, so it ends as an empty string.
                oDadosIBGERetorno.cMun = If(oDadosIBGERetorno.cMun, "").Trim
                oDadosIBGERetorno.cUF = If(oDadosIBGERetorno.cUF, "").Trim
            End If

        Catch ex As Exception
            oDadosIBGERetorno = Nothing
        End Try

        Return oDadosIBGERetorno
    End Function
    ''' <summary>
    ''' Shows a progress alert, converts the state name to its code, warns on an IBGE code mismatch,
    ''' then writes the CEP, and the IBGE row when code and UF are present, in one command. It
    ''' returns True only when the write succeeds.
    ''' </summary>
    Private Function Grava(bf12 As Boolean) As Boolean
        Dim sUF As String = String.Empty
        Grava = False
        Auxiliar.FechaShowAndNull(_oMsg)
        Try
            _oMsg = New FrmShowAlert : _oMsg.lblMSG.Text = "Gravando CEP..." : _oMsg.lblMSG.Refresh() : _oMsg.Show(Me) : _oMsg.Refresh()

            sUF = ProPublicas.GetCodTab(EstadoComboBox.Text, "UF", DBNull.Value, Nothing)
            sUF = If(sUF, "").Trim()

            Dim oDadosIBGE As DadosIBGE = oTask.Result
            If Not oDadosIBGE Is Nothing Then
                ' Warns only when UF and accent-free municipality match the store's, the store
                ' code is non-empty, and it differs from the typed code. For example, store code
                ' 1234567 and typed 7654321 for the same city raise the prompt; declining returns
                ' False.
                If oDadosIBGE.xUF = sUF.Trim AndAlso Publicas.objSTR.SemAcento(oDadosIBGE.xMun) = Publicas.objSTR.SemAcento(MunicipioTextBox.Text.Trim) AndAlso oDadosIBGE.cMun <> String.Empty AndAlso oDadosIBGE.cMun <> CodigoTextBox.Text.Trim Then
                    If MessageBox.Show(Me, "Código IBGE Informado " & CodigoTextBox.Text.Trim & ", Difere do Código Usado na Loja " & oDadosIBGE.cMun & ". Isso Pode Causar ERRO na Venda" & Chr(13) & Chr(10) & "Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then
                        Exit Function
                    End If
                End If
            End If

            _oComando.CommandText = StringConexao.GravaCep
            ' GravaIBGE is appended to the same command text only when an IBGE code and a state
            ' code exist; otherwise only the CEP is written.
            If Trim(CodigoTextBox.Text) <> String.Empty AndAlso Trim(CodigoTextBox.Text) <> String.Empty AndAlso sUF.Trim <> String.Empty Then
                _oComando.CommandText += StringConexao.GravaIBGE
            End If

            With _oComando.Parameters
                .Clear()
                .AddWithValue("@NROCEP", Trim(CepTextBox.Text))
                .AddWithValue("@DSCENDERECO", Trim(EnderecoTextBox.Text))
                .AddWithValue("@DSCMUNICIPIO", Trim(MunicipioTextBox.Text))
                ' The municipality is sent twice: as typed and without accents.
                .AddWithValue("@DSCMUNICIPIO1", Publicas.objSTR.SemAcento(Trim(MunicipioTextBox.Text)))
                .AddWithValue("@CODMUNICIPIO", Trim(CodigoTextBox.Text))
                .AddWithValue("@UF", sUF)
                .AddWithValue("@CODUSUARIO", ProPublicas.sUser)
            End With

            ' On success sTabela is refreshed, so a following F9 sees no pending change.
            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = True Then
                Ler(sTabela)
                Grava = True
            Else
                MessageBox.Show(Me, "CEP Não Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Grava = False
            End If
        Catch ex As Exception
            Grava = False
            MessageBox.Show(Me, ex.Message, "Grava", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every exit path, including the Exit Function after a declined warning, so
            ' the alert is always closed.
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
    End Function
    ''' <summary>
    ''' Writes into whichever snapshot is passed, by reference. The field order is fixed so that
    ''' sTela and sTabela compare like for like.
    ''' </summary>
    Private Sub Ler(ByRef sLer As String)
        Try
            sLer = Trim(EnderecoTextBox.Text) & Trim(MunicipioTextBox.Text) & Trim(CodigoTextBox.Text) & Trim(EstadoComboBox.Text) & Trim(CepTextBox.Text)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "ler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub LimpaTela()
        Try
            EnderecoTextBox.Text = String.Empty : CepTextBox.Text = String.Empty : MunicipioTextBox.Text = String.Empty : CodigoTextBox.Text = String.Empty : EstadoComboBox.Text = ""
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the search with Primeiro and reads it. With several rows the Browse picker chooses
    ''' the index; with one row index 0 is used. The result is displayed and snapshotted. With no
    ''' rows the user may register the typed CEP or return to search mode.
    ''' </summary>
    Private Sub Pesquisa()
        Dim oBrowse As New Browse, iRow As Integer = -1
        Try
            Primeiro()
            If _oAdo.GenericReadSql(_dtCep, _oComando, "Pesquisa", Nothing, True) AndAlso _dtCep.Rows.Count > 0 Then
                If _dtCep.Rows.Count > 1 Then : oBrowse.Pesquisa(_dtCep) : iRow = oBrowse.ObjIndex : Else : iRow = 0 : End If : Preenche(iRow) : Ler(sTabela)
            Else
                If MessageBox.Show(Me, "CEP Não Encontrado, Deseja Cadastrar ?", "Informação", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    AtivaCampos(True) : VerificaBotoes(True) : EnderecoTextBox.Select()
                Else
                    F3Button.Enabled = True : LimpaTela() : AtivaCampos(False)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Pesquisa", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Primeiro()
        Try
            _dtCep = New DataTable : With _oComando.Parameters
                .Clear()
                .AddWithValue("@NROCEP", Trim(CepTextBox.Text))
            End With
            _oComando.CommandText = StringConexao.PesquisaCep(bCepAll)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Primeiro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' The default of -1 selects row 0. Address, municipality, state and CEP are filled only when
    ''' empty, so caller presets and typed values survive, but CodigoTextBox is always overwritten.
    ''' The state is converted from code to name through GetNomeTab.
    ''' </summary>
    Private Sub Preenche(Optional ByVal isel As Integer = -1)
        Try
            If _dtCep.Rows.Count > 0 Then : If isel = -1 Then : isel = 0 : End If
                If EnderecoTextBox.Text.Trim = String.Empty Then EnderecoTextBox.Text = _dtCep.Rows(isel)("DSC_ENDERECO").ToString
                If MunicipioTextBox.Text.Trim = String.Empty Then MunicipioTextBox.Text = _dtCep.Rows(isel)("DSC_MUNICIPIO").ToString
                CodigoTextBox.Text = _dtCep.Rows(isel)("COD_MUNICIPIO").ToString
                If EstadoComboBox.Text.Trim = String.Empty Then EstadoComboBox.Text = ProPublicas.GetNomeTab(_dtCep.Rows(isel)("UF").ToString, "UF", String.Empty)
                If CepTextBox.Text = String.Empty Then CepTextBox.Text = _dtCep.Rows(isel)("NRO_CEP").ToString
                AtivaCampos(True)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Sair()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns True, meaning the code may be deleted, only when the usage query returns a row whose
    ''' CLIENTE and FABRICANTE values are both 0. No row, or an error, returns False.
    ''' </summary>
    Private Function UsoCEP() As Boolean
        Dim _dt As New DataTable
        Try
            UsoCEP = False : With _oComando.Parameters
                .Clear()
                .AddWithValue("@NROCEP", CepTextBox.Text.Trim)
            End With
            _oComando.CommandText = StringConexao.UsoCEP()
            If _oAdo.GenericReadSql(_dt, _oComando, "UsoCEP", Nothing, True) AndAlso _dt.Rows.Count > 0 Then
                If _dt.Rows(0)("CLIENTE") = 0 AndAlso _dt.Rows(0)("FABRICANTE") = 0 Then
                    UsoCEP = True : Exit Function
                End If
            End If
            UsoCEP = False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro UsoCEP", MessageBoxButtons.OK, MessageBoxIcon.Error)
            UsoCEP = False
        End Try
    End Function
    Private Sub VerificaBotoes(bButton As Boolean)
        Try
            ' Delete and F4 are always toggled together.
            ExcluirButton.Enabled = bButton : F4Button.Enabled = bButton
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaBotoes", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Checks in three stages and stops at the first that returns rows: the local CEP table, then
    ''' the local IBGE table by state and municipality, then the IBGE table in the Fiscal catalog.
    ''' _dtCep keeps the rows found for Preenche. An empty CEP returns False without querying.
    ''' </summary>
    Private Function VerificaCEP() As Boolean
        Dim objConexao As New SqlConnection, sIp As String = String.Empty, oCmd As New GenericCommand
        VerificaCEP = False
        Auxiliar.FechaShowAndNull(_oMsg)
        Try
            _oMsg = New FrmShowAlert : _oMsg.lblMSG.Text = "Verificando Dados." : _oMsg.lblMSG.Refresh() : _oMsg.Show(Me) : _oMsg.Refresh()
            If Trim(CepTextBox.Text) <> String.Empty Then
                _dtCep = New DataTable : _oComando.CommandText = StringConexao.PesquisaCep(False) : With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@NROCEP", Trim(CepTextBox.Text))
                End With
                _oMsg.lblMSG.Text = "Verificando Cep Banco Local." : _oMsg.lblMSG.Refresh() : _oMsg.Refresh()
                If _oAdo.GenericReadSql(_dtCep, _oComando, "cep", Nothing, True) AndAlso _dtCep.Rows.Count > 0 Then
                    VerificaCEP = True
                ElseIf EstadoComboBox.Text.Trim <> String.Empty AndAlso MunicipioTextBox.Text.Trim <> String.Empty Then
                    _oMsg.lblMSG.Text = "Verificando Municipio Banco Local." : _oMsg.lblMSG.Refresh() : _oMsg.Refresh()

                    _oComando.CommandText = StringConexao.SelectIbgeLocal(ProPublicas.GetCodTab(EstadoComboBox.Text.Trim, "UF", "", Nothing), MunicipioTextBox.Text.Trim)
                    _dtCep = New DataTable
                    If _oAdo.GenericReadSql(_dtCep, _oComando, "cep", Nothing, True) AndAlso _dtCep.Rows.Count > 0 Then
                        VerificaCEP = True
                    Else
                        sIp = "203.0.113.10"
                        ' sIp is passed to VarIni with ONLINE.INI in the current directory before
                        ' it is used as the server address.
                        Publicas.objINI.VarIni("CONTRATO", "IP", sIp, CurDir() & "\ONLINE.INI", "RW")

                        ' Open errors are swallowed here; the State check below decides whether
                        ' the fiscal query runs.
                        Try : objConexao.ConnectionString = "Data Source=" & Chr(39) & sIp & Chr(39) & ";Initial Catalog=" & Chr(39) & "Fiscal" & Chr(39) & ";User Id=" & Chr(39) & "<USER_ID>" & Chr(39) & ";Password=" & Chr(39) & "<PASSWORD>" & Chr(39) & ";" : objConexao.Open() : Catch ex As Exception : End Try

                        If objConexao.State Then
                            _oMsg.lblMSG.Text = "Verificando Código Ibge Base Fiscal." : _oMsg.lblMSG.Refresh() : _oMsg.Refresh()
                            oCmd.Connection = objConexao
                            oCmd.CommandText = StringConexao.SelectIbgeFiscal(ProPublicas.GetCodTab(EstadoComboBox.Text.Trim, "UF", "", Nothing), MunicipioTextBox.Text.Trim)
                            _dtCep = New DataTable
                            ' The fiscal query uses the separate oCmd, so _oComando keeps its
                            ' local text.
                            If _oAdo.GenericReadSql(_dtCep, oCmd, "cep", Nothing, True) AndAlso _dtCep.Rows.Count > 0 Then
                                VerificaCEP = True
                            Else
                                VerificaCEP = False
                            End If
                        Else
                            VerificaCEP = False
                        End If
                    End If
                Else
                    VerificaCEP = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaCep", MessageBoxButtons.OK, MessageBoxIcon.Error) : VerificaCEP = False
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
            ' The alert and any opened fiscal connection are closed on every path.
            If objConexao.State Then objConexao.Close()
        End Try
    End Function
    ''' <summary>
    ''' One handler serves five controls and dispatches on sender.name. Enter moves focus through
    ''' address, municipality, code and state, and back to CEP when it is enabled.
    ''' </summary>
    Private Sub CepTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles CepTextBox.KeyDown, EstadoComboBox.KeyDown, EnderecoTextBox.KeyDown, MunicipioTextBox.KeyDown, CodigoTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    Select Case sender.name
                        Case "CepTextBox"
                            ' An enabled address field means edit mode, so the CEP is padded to 8
                            ' digits and focus moves on. Otherwise Enter searches; an empty CEP
                            ' asks before listing all codes with bCepAll True.
                            If EnderecoTextBox.Enabled Then
                                If Trim(CepTextBox.Text) <> String.Empty Then
                                    ' Left-padded with zeros, for example "1310100" becomes
                                    ' "01310100".
                                    CepTextBox.Text = Publicas.objSTR.PadL(Trim(CepTextBox.Text), 8, "0"c)
                                End If
                                EnderecoTextBox.Select()
                            Else
                                bCepAll = False
                                If Trim(CepTextBox.Text) = String.Empty Then
                                    If MessageBox.Show(Me, "Sem Informações a Pesquisa Pode Demorar, " & Chr(13) & Chr(10) & "Continua Mesmo Assim ?", "Informação", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                                        bCepAll = True
                                    Else
                                        CepTextBox.Select()
                                        Exit Sub
                                    End If
                                End If
                                Pesquisa()
                            End If

                        Case "CodigoTextBox"
                            EstadoComboBox.Select()
                        Case "EnderecoTextBox"
                            MunicipioTextBox.Select()
                        Case "EstadoComboBox"
                            If CepTextBox.Enabled Then
                                CepTextBox.Select()
                            Else
                                EnderecoTextBox.Select()
                            End If
                        Case "MunicipioTextBox"
                            If CodigoTextBox.Enabled Then
                                ' In new-record mode with municipality and state filled but no
                                ' code, VerificaCEP looks up the IBGE code and Preenche fills
                                ' CodigoTextBox from the row found.
                                If bF4 = True AndAlso MunicipioTextBox.Text.Trim <> String.Empty AndAlso EstadoComboBox.Text.Trim <> String.Empty AndAlso CodigoTextBox.Text.Trim = String.Empty AndAlso VerificaCEP() = True Then
                                    Preenche()
                                End If
                                CodigoTextBox.Select()
                            Else
                                EstadoComboBox.Select()
                            End If

                    End Select
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "ceptextbox_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' F3, F4, F9 and F12 call the matching button handlers, so the Enabled guards in those
    ''' handlers apply to keypresses too.
    ''' </summary>
    Private Sub FormCep001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F3
                    F3Button_Click(sender, New EventArgs)
                Case Keys.F4
                    F4Button_Click(sender, New EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
                Case Keys.Escape
                    ' Escape reloads from the current CEP field and bCepAll, fills empty fields
                    ' from the first row, resets the buttons, and retakes the snapshot, so pending
                    ' edits no longer count as changes for F9.
                    Primeiro()
                    If _oAdo.GenericReadSql(_dtCep, _oComando, "Pesquisa", Nothing, True) AndAlso _dtCep.Rows.Count > 0 Then Preenche(0)
                    If CepTextBox.Text.Trim = String.Empty Then
                        VerificaBotoes(False)
                    Else
                        VerificaBotoes(True)
                    End If
                    Ler(sTabela)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormCep001_KeyDoen", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormCep001_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Letters typed on the form are converted to upper case.
            If Char.IsLetter(e.KeyChar) = True Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormCep001_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Leaving the CEP field applies the same 8-digit zero padding as Enter, for example "123"
    ''' becomes "00000123".
    ''' </summary>
    Private Sub CepTextBox_Validated(sender As Object, e As EventArgs) Handles CepTextBox.Validated
        Try
            If Trim(CepTextBox.Text) <> String.Empty Then
                CepTextBox.Text = Publicas.objSTR.PadL(Trim(CepTextBox.Text), 8, "0"c)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "CepTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


End Class
