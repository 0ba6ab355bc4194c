' Lets the user choose a label layout from a combo box, previews its field lines and its image,
' and closes on F9 or F12. Load attaches the command to the shared connection, fills the combo,
' and then preselects the store's saved default layout. F12 saves the chosen layout number as the
' new default for sCodLoja and puts that layout's first row into _drEtq. F9 sets _bF9 before
' closing. The caller should set _bPromo before the form loads, because every layout query
' receives it.
Imports Conexao
Imports Conexao.ADOSeven
Imports System.IO
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas

Public Class FormEtq002
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql

    ''' <summary>
    ''' Holds the field rows of the layout being previewed. The NRO_ETIQUETA of its first row is
    ''' compared with the new selection so the same layout is not queried again.
    ''' </summary>
    Private _dtEtq As New DataTable
    ''' <summary>
    ''' Default layout number kept in the configuration under Etiqueta/Padrao for store sCodLoja.
    ''' </summary>
    Private _sPadrao As New String(String.Empty)
    Private _sAux As New String(String.Empty)
    ''' <summary>
    ''' Becomes True only when the form is closed through F9.
    ''' </summary>
    Public _bF9 As Boolean = False
    ''' <summary>
    ''' Stays Nothing unless F12 found a row for the selected layout.
    ''' </summary>
    Public _drEtq As DataRow = Nothing
    Public _bPromo As Boolean

    Private Sub EtiquetaComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EtiquetaComboBox.SelectedIndexChanged
        Dim sNumeroEtiqueta As New String(String.Empty)
        Dim sImagem As New String(String.Empty)
        Dim bAux As Boolean = False
        Try
            If EtiquetaComboBox.Items.Count > 0 Then
                If EtiquetaComboBox.Text <> String.Empty Then
                    ' Takes the first dash-separated piece of the item text, which CarregaCombo
                    ' builds from NRO_ETIQUETA.
                    sNumeroEtiqueta = objSTR.RetString(EtiquetaComboBox.Text, "-", 1)
                    sImagem = sNumeroEtiqueta
                    If _dtEtq.Rows.Count > 0 Then
                        ' A layout that returned no field rows leaves _dtEtq empty, so selecting
                        ' it again always repeats the query.
                        If _dtEtq.Rows(0)("NRO_ETIQUETA") <> sNumeroEtiqueta Then
                            bAux = True
                        End If
                    Else
                        bAux = True
                    End If
                    If bAux Then
                        _dtEtq = New DataTable
                        CamposTextBox.Text = String.Empty
                        _oComando.CommandText = ComandoEtq.Etiqueta_Campos(sNumeroEtiqueta)
                        If _oAdo.GenericReadSql(_dtEtq, _oComando, "Campos") Then
                            ' If the layout has no field rows, the text box stays empty.
                            If _dtEtq.Rows.Count > 0 Then
                                ' The variable is reused here to build the text, one DSC_LINHA per
                                ' line with a newline after each.
                                sNumeroEtiqueta = String.Empty
                                For iCont As Integer = 0 To _dtEtq.Rows.Count - 1
                                    With _dtEtq.Rows(iCont)
                                        sNumeroEtiqueta = sNumeroEtiqueta &
                                                          .Item("DSC_LINHA").ToString & vbNewLine
                                    End With
                                Next
                                If sNumeroEtiqueta <> String.Empty Then
                                    CamposTextBox.Text = sNumeroEtiqueta
                                End If
                            End If
                        End If
                        If sImagem <> String.Empty Then
                            ' The image is looked up by layout number under the current directory.
                            ' For example, layout 12 maps to CurDir\Etiqueta\12.jpg.
                            sImagem = CurDir() & "\Etiqueta\" & sImagem & ".jpg"
                            ' The old image is disposed only after the box holds the new bitmap or
                            ' Nothing, so the box never shows a disposed image.
                            Dim oImagemAnterior As Image = EtiquetaPictureBox.Image
                            If File.Exists(sImagem) Then
                                ' Read through a stream, as Mono's GDI+ does not map the backslashes of the path; the copy leaves the file free.
                                Using oArquivo As New FileStream(sImagem, FileMode.Open, FileAccess.Read), oImagem As New Bitmap(oArquivo)
                                    EtiquetaPictureBox.Image = New Bitmap(oImagem)
                                End Using
                                EtiquetaPictureBox.Refresh()
                            Else
                                ' When the image file is missing, the preview is cleared.
                                EtiquetaPictureBox.Image = Nothing
                                EtiquetaPictureBox.Refresh()
                            End If
                            If oImagemAnterior IsNot Nothing Then
                                oImagemAnterior.Dispose()
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EtiquetaComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            _bF9 = True
            Sair()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim dtEtq As New DataTable
        Try
            Configuracao(Me, "Etiqueta", "Padrao", _sPadrao, ConfiguracaoEnum.String,, sCodLoja)
            _sAux = objSTR.RetString(EtiquetaComboBox.Text, "-", 1).Trim
            ' The setting is written only when it is empty or differs from the selection. For
            ' example, stored "7" with "12" selected writes "12".
            If _sPadrao = String.Empty Or _sPadrao <> _sAux Then
                _sPadrao = _sAux
                Configuracao(Me, "Etiqueta", "Padrao", _sPadrao, ConfiguracaoEnum.String,, sCodLoja, , "W")
            End If

            If _sAux <> String.Empty Then

                ' Fetches the selected layout, filtered by _bPromo. Only the first returned row is
                ' kept.
                _oComando.CommandText = ComandoEtq.Etiqueta(_sAux, _bPromo)
                If _oAdo.GenericReadSql(dtEtq, _oComando, "Etiqueta") Then
                    If dtEtq.Rows.Count > 0 Then
                        _drEtq = dtEtq.Rows(0)
                    End If
                End If
            End If
            ' The form closes even when nothing was selected or found, and in that case _drEtq
            ' keeps its previous value.
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CarregaCombo()
        Dim dtEtq As New DataTable
        Dim sEtiqueta As String = String.Empty
        Try
            ' An empty number asks for all layouts.
            _oComando.CommandText = ComandoEtq.Etiqueta("", _bPromo)

            If _oAdo.GenericReadSql(dtEtq, _oComando, "Etiqueta") Then
                If dtEtq.Rows.Count > 0 Then
                    ' The items are cleared only when the query returns rows. Otherwise the
                    ' existing items stay.
                    EtiquetaComboBox.Items.Clear()
                    For iCont As Integer = 0 To dtEtq.Rows.Count - 1
                        With dtEtq.Rows(iCont)
                            ' Each item reads number-size-BARRA or NORMAL-printer. FLG_BARRA "S"
                            ' gives BARRA, and any other value gives NORMAL.
                            sEtiqueta = .Item("NRO_ETIQUETA") & "-" & .Item("DSC_TAMANHO")
                            If .Item("FLG_BARRA") = "S" Then
                                sEtiqueta = sEtiqueta & "-BARRA"
                            Else
                                sEtiqueta = sEtiqueta & "-NORMAL"
                            End If
                            sEtiqueta = sEtiqueta & "-" & .Item("DSC_IMPRESSORA").ToString
                            EtiquetaComboBox.Items.Add(sEtiqueta)
                        End With
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaCombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormEtq002_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The command needs its connection before CarregaCombo queries. VerificaEtq must run
            ' after the combo is filled, because it searches the items.
            _oComando.Connection = GenericCommand.GenericConnection
            CarregaCombo()
            VerificaEtq()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormEtq002_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub VerificaEtq()
        Try
            Configuracao(Me, "Etiqueta", "Padrao", _sPadrao, ConfiguracaoEnum.String,, sCodLoja, , "R")
            If _sPadrao <> String.Empty Then
                For iCont As Integer = 0 To EtiquetaComboBox.Items.Count - 1
                    _sAux = objSTR.RetString(EtiquetaComboBox.Items(iCont), "-", 1).Trim
                    If _sPadrao = _sAux Then
                        ' Setting the text to an existing item selects that item, and the
                        ' selection change loads the preview.
                        EtiquetaComboBox.Text = EtiquetaComboBox.Items(iCont).ToString
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaEtq", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormEtq002_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F9 and F12 run the same handlers as their buttons. Errors here are swallowed without
            ' a message.
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)

            End Select
        Catch ex As Exception
            'não exibe erro
        End Try
    End Sub

End Class
