' A dialog that gathers client filters (group, sector, client type, sex) and stores the values in
' shared fields, then either closes at once or builds and runs a filtered client query. Load
' prepares the connection and fills the combo boxes. F12 hands the shared values to Consulta,
' which adds WHERE/AND clauses to the query text. The shared F9 flag records whether the dialog
' ended through F9, a failed connection or an empty result, and FormClosing copies it into the
' instance field bF9 for the caller.
Imports Conexao.ADOSeven
Imports Conexao

Public Class Formrelcli
#Region "Variaveis"
    Private OPublica As New publica
    Private GenericSql As New GenericCommand
    Private ObjTable As New DataTable
#End Region

#Region "Properties"
    ''' <summary>
    ''' Copied from the shared F9 flag when the form closes, so the caller can read the outcome from
    ''' the instance after the dialog ends.
    ''' </summary>
    Public bF9 As Boolean = False
    Private oFuncao As New SFuncoes
    ''' <summary>
    ''' "O" makes Load call ConfigHost; any other value means strConexao must be filled before the
    ''' form loads.
    ''' </summary>
    Public cConvenio As Char = "O"c
    Public strConexao As publica.DadosHost = Nothing
    Dim ObjAdoGeneric As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' When True, F12 only stores the filter values and closes, without querying.
    ''' </summary>
    Public Shared relatorio As Boolean = False
    ''' <summary>
    ''' Shared, so it outlives each form instance; Load resets it to False.
    ''' </summary>
    Public Shared F9 As Boolean = False
    Dim oAux As New Auxiliares.Auxiliar
#End Region

    ''' <summary>
    ''' These four shared values are what Consulta reads; an empty string means that filter is
    ''' skipped. Being shared, they keep the last choices after the form closes.
    ''' </summary>
    Public Shared sSetor As String = String.Empty
    Public Shared sGrupo As String = String.Empty
    Public Shared sTipo As String = String.Empty
    Public Shared sSexo As String = String.Empty

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        F9 = True
        Me.Close()
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        ' This local shadows the field of the same name.
        Dim ObjAdoGeneric As New Conexao.ADOSeven.GenericSql
        Dim Str As New String("")
        Dim oSFuncao As New SFuncoes
        Dim oFormShow As New Auxiliares.FrmShowAlert

        Try
            If relatorio = False Then
                ' The results go into shared fields because Consulta is Shared and reads them
                ' there.
                sGrupo = Diversos.GetCodTab(GrupoComboBox.Text, "GRUPO", "")
                sSetor = Diversos.GetCodTab(SetorComboBox.Text, "SETOR", "")
                sTipo = Diversos.GetCodTab(TipoComboBox.Text, "CLIENTE", "")
                ' The full display text is kept; Consulta uses only its first character, so
                ' "Feminino" becomes 'F'.
                sSexo = SexoComboBox.Text

                ' If all four filters are empty, nothing is queried and the form closes with F9
                ' still False.
                If sGrupo <> String.Empty OrElse sSetor <> String.Empty OrElse sTipo <> String.Empty OrElse sSexo <> String.Empty Then
                    Str = ""
                    Str = ComandoTxt.Cliente

                    Consulta(Str)

                    GenericSql.Connection = Conexao.GenericCommand.GenericConnection
                    GenericSql.CommandText = Str

                    oFormShow.lblMSG.Text = "Selecionando Clientes..."
                    oFormShow.Show(Me)
                    oFormShow.lblMSG.Refresh()
                    oFormShow.Refresh()

                    ' F9 stays False only when the read succeeds and returns at least one row;
                    ' otherwise the user is told and F9 is set to True.
                    If ObjAdoGeneric.GenericReadSql(ObjTable, GenericSql, "Cliente", Nothing, True) AndAlso ObjTable.Rows.Count > 0 Then
                        Auxiliares.Auxiliar.FechaShow(oFormShow)
                        Me.Close()
                        Me.Refresh()
                    Else
                        Auxiliares.Auxiliar.FechaShow(oFormShow)
                        MessageBox.Show(Me, "Não Há Cliente Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                        MessageBoxDefaultButton.Button1)
                        F9 = True
                        Me.Close()

                    End If
                Else
                    Me.Close()
                    Me.Refresh()

                End If
            Else
                sGrupo = Diversos.GetCodTab(GrupoComboBox.Text, "GRUPO", "")
                sSetor = Diversos.GetCodTab(SetorComboBox.Text, "SETOR", "")
                sTipo = Diversos.GetCodTab(TipoComboBox.Text, "CLIENTE", "")
                sSexo = SexoComboBox.Text
                Me.Close()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs even after an exception, so the progress window is closed on every path.
            Auxiliares.Auxiliar.FechaShow(oFormShow)
        End Try
    End Sub

    ''' <summary>
    ''' Changes the caller's string in place. Each non-empty filter adds a clause; "WHERE" is used
    ''' only if that word appears nowhere in the uppercased text, else "AND". Quotes are doubled.
    ''' With a base query that has no WHERE, sGrupo "01" and sSexo "Masculino", it appends "WHERE
    ''' TB_CLIENTE.COD_GRUPO = '01' " then " AND TB_CLIENTE.FLAG_SEXO = 'M' " then the ORDER BY. The
    ''' group, sector and type clauses add no leading space, so the base text must end in one. If an
    ''' exception occurs, a message is shown and the string stays partly built.
    ''' </summary>
    Public Shared Sub Consulta(ByRef stringdepesquisa As String)
        Dim oSFuncao As New SFuncoes

        Try

            If sGrupo <> String.Empty Then
                If stringdepesquisa.ToUpper.IndexOf("WHERE") >= 0 Then
                    stringdepesquisa += "AND TB_CLIENTE.COD_GRUPO = '" & sGrupo.Replace("'", "''") & "' "
                Else
                    stringdepesquisa += "WHERE TB_CLIENTE.COD_GRUPO = '" & sGrupo.Replace("'", "''") & "' "
                End If
            End If

            If sSetor <> String.Empty Then
                If stringdepesquisa.ToUpper.IndexOf("WHERE") >= 0 Then
                    stringdepesquisa += "AND TB_CLIENTE.COD_SETOR = '" & sSetor.Replace("'", "''") & "' "
                Else
                    stringdepesquisa += "WHERE TB_CLIENTE.COD_SETOR = '" & sSetor.Replace("'", "''") & "' "
                End If
            End If

            If sTipo <> String.Empty Then
                If stringdepesquisa.ToUpper.IndexOf("WHERE") >= 0 Then
                    stringdepesquisa += "AND TB_CLIENTE.COD_TIPO_CLIENTE = '" & sTipo.Replace("'", "''") & "' "
                Else
                    stringdepesquisa += "WHERE TB_CLIENTE.COD_TIPO_CLIENTE = '" & sTipo.Replace("'", "''") & "' "
                End If
            End If

            If sSexo <> String.Empty Then
                If stringdepesquisa.ToUpper.IndexOf("WHERE") >= 0 Then
                    stringdepesquisa += " AND TB_CLIENTE.FLAG_SEXO = '" & sSexo.Substring(0, 1).Replace("'", "''") & "' "
                Else
                    stringdepesquisa += " WHERE TB_CLIENTE.FLAG_SEXO = '" & sSexo.Substring(0, 1).Replace("'", "''") & "' "
                End If
            End If
            ' Added even when no filter applies.
            stringdepesquisa += " ORDER BY NOME_FANTASIA"

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Consulta", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Formrelcli_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        bF9 = F9
    End Sub
    Private Sub Formrelcli_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            F9 = False
            ' A new table, so rows from an earlier query are not counted again.
            ObjTable = New DataTable

            If cConvenio = "O" Then
                OPublica.ConfigHost(OPublica.dados, "O"c)
            Else
                Me.OPublica.dados.DB = strConexao.DB
                Me.OPublica.dados.IP = strConexao.IP
                Me.OPublica.dados.PassWord = strConexao.PassWord
                Me.OPublica.dados.Port = strConexao.Port
                Me.OPublica.dados.proxy = strConexao.proxy
                Me.OPublica.dados.proxyport = strConexao.proxyport
                Me.OPublica.dados.proxypw = strConexao.proxypw
                Me.OPublica.dados.proxyuid = strConexao.proxyuid
                Me.OPublica.dados.SSL = strConexao.SSL
                Me.OPublica.dados.Table = strConexao.Table
                Me.OPublica.dados.TimeOut = strConexao.TimeOut
                Me.OPublica.dados.UID = strConexao.UID

                ' If the connection fails, the F9 handler sets the flag and closes the form, and
                ' Exit Sub skips filling the combo boxes.
                ObjAdoGeneric = New Conexao.ADOSeven.GenericSql

                'Abre conexão p/ o controle
                If Not ObjAdoGeneric.GenericConnect(Conexao.GenericCommand.GenericConnection, Me.OPublica.dados, True, True) Then
                    F9Button_Click(sender, New System.EventArgs)
                    Exit Sub
                End If
            End If

            ' After each fill an empty item is added so the user can pick "no filter";
            ' DropDownList limits the choice to listed items.
            Diversos.FillCombo(GrupoComboBox, "GRUPO")
            GrupoComboBox.DropDownStyle = ComboBoxStyle.DropDownList
            GrupoComboBox.Items.Add(String.Empty)

            Diversos.FillCombo(SetorComboBox, "SETOR")
            SetorComboBox.DropDownStyle = ComboBoxStyle.DropDownList
            SetorComboBox.Items.Add(String.Empty)

            Diversos.FillCombo(TipoComboBox, "CLIENTE")

            ' The empty first item maps to an empty sSexo, so no sex clause is added.
            SexoComboBox.Items.Add("")
            SexoComboBox.Items.Add("Masculino")
            SexoComboBox.Items.Add("Feminino")

            TipoComboBox.DropDownStyle = ComboBoxStyle.DropDownList
            TipoComboBox.Items.Add(String.Empty)
            TipoComboBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Formrelcli_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Formrelcli_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The WinTop000 call waits for this timer, so it runs only after the form has been shown.
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Disabled first so the call runs once; on an exception it is enabled again to retry on
        ' the next tick.
        Timer1.Enabled = False
        Try
            oAux.WinTop000(Me.Handle)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Timer1.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' The form gets these keys before a focused control only when KeyPreview is enabled.
    ''' </summary>
    Private Sub Formrelcli_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyValue
            Case Keys.F12
                F12Button_Click(F12Button, New EventArgs)
            Case Keys.F9
                F9 = True
                F9Button_Click(F9Button, New EventArgs)
        End Select
    End Sub
End Class
