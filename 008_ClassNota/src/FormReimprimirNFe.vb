' Provides a dialog for finding NF-e already issued by the current store and handing those whose
' DANFE PDF or XML still exist on disk to FormReimprimirDanfe for reprinting. On load,
' GetIntegracaoNFe reads the integration type, and a failure closes the form. Confirmar validates
' the filters, runs the query into the shared dtNFes table through PutInDtNFe and passes it to
' ExibirNFe. ExibirNFe loads the file-path settings through BuscarDadosCfg, resolves the file
' paths for each row and drops rows with no file before opening the reprint dialog.
Imports System.IO
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Auxiliares.FrmShowAlert
Imports clsInvoicy
Imports clsInvoicy.WS
Imports ApoPro = Almevik.ProPublicas

Public Class FormReimprimirNFe

    Public sTerminal As String

    Private strCfg As WSCfg

    Private dtNFes As DataTable


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Reimprimir NFe"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        ' KeyPreview is what lets FormReimprimirNFe_KeyDown see Enter, F12, Esc and F9 before the
        ' focused control does.
        Me.KeyPreview = True
        Me.ShowInTaskbar = False
        Me.TextBoxDestinatario.MaxLength = 50
        Me.TextBoxDestinatario.CharacterCasing = CharacterCasing.Upper
        Me.TEditNumero.MaxLength = 10
        Me.TEditSerie.MaxLength = 3
        Me.LabelBottom.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.LabelLeft.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Top
        Me.LabelMiddle.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        Me.LabelTop.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' A composited window double-buffers the painting of all child controls, which cuts
            ' flicker when the anchored labels resize.
            cp.ExStyle = cp.ExStyle Or &H2000000 ' COMPOSITED       
            cp.ClassStyle = cp.ClassStyle Or &H200           ' CS_DBLCLKS
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Resets strCfg to its defaults and then fills it from the _sSecaoCfg settings, so no value
    ''' from an earlier call survives. Returns False after showing the error, and ExibirNFe then
    ''' does nothing more.
    ''' </summary>
    Public Function BuscarDadosCfg() As Boolean
        Dim bRetorno As Boolean = False
        Try
            DefaultDadosWS(strCfg)
            BuscarDadosWS(Me, strCfg, _sSecaoCfg, TipoConexao.LerRegistro, "R")

            bRetorno = True
        Catch ex As Exception
            bRetorno = False
            MessageBox.Show(Me, "BuscarDadosCfg: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bRetorno
    End Function

    Private Sub Confirmar()
        Dim objShow As FrmShowAlert = Nothing

        Try
            ' Only negative results are rejected here; an empty number or series is passed on to
            ' the query unchanged.
            If objAUX.IXROVELStrToInt(Me.TEditNumero.Text) < 0 Then
                Me.TEditNumero.Focus()

                Throw New Exception("Número da NFe Inválido !")
            End If
            If objAUX.IXROVELStrToInt(Me.TEditSerie.Text) < 0 Then
                Me.TEditSerie.Focus()

                Throw New Exception("Série Inválida !")
            End If

            ' With no date given, the search starts 60 days back, for example 60 days before
            ' today's date.
            If TEditData.ValueAMD = String.Empty Then
                TEditData.Text = objDATA.DToC(DateTime.Now.AddDays(-60))
            End If

            IniciaShow(objShow, "Consultando NFes Emitidas", Me, 0, True)

            ' Cleared so that PutInDtNFe copies the new result instead of merging it into the
            ' previous search.
            dtNFes = Nothing

            Dim sSql As String = ClassComando.SelectNotaEmitidas(ApoPro.sCodLoja, Me.TextBoxDestinatario.Text.Trim, Me.TEditNumero.Text, Me.TEditSerie.Text, TEditData.ValueAMD)

            almevik.ProPublicas.VerBancos()

            Dim cmdComando As New GenericCommand
            Dim sqlConn As New SqlClient.SqlConnection
            Dim objAdo As New GenericSql
            Dim srServer As New Conexao.Util.Server

            ' When this returns False, no message is shown here and the progress window is closed
            ' only by the Finally block.
            If almevik.ProPublicas.VerDadosInicial(Me, srServer, sqlConn, False, False, ApoPro.sCodLoja, False, False, False, TipoConexao.LerArqINI, False) Then
                cmdComando.Connection = sqlConn

                cmdComando.CommandText = sSql
                Dim dtTemp As New DataTable


                If objAdo.GenericReadSql(dtTemp, cmdComando, "TB_NOTAS_EMITIDAS", Nothing, True) Then
                    If dtTemp.Rows.Count > 0 Then
                        PutInDtNFe(dtNFes, dtTemp)
                    End If
                End If

                ' Closed before any dialog so the progress window does not stay over the message
                ' or the reprint form. The Finally call covers the case where an exception skips
                ' this line.
                FechaShowAndNull(objShow)

                If Not dtNFes Is Nothing AndAlso dtNFes.Rows.Count > 0 Then
                    ExibirNFe(dtNFes)
                Else
                    MessageBox.Show(Me, "NFe não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, "Confirmar: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShowAndNull(objShow)
        End Try
    End Sub

    ''' <summary>
    ''' Expects the rows to hold key_eletronica, NRO_NOTA, NRO_SERIE, path_pdf and path_xml, and it
    ''' changes the table passed in.
    ''' </summary>
    Private Sub ExibirNFe(ByVal pdtNFes As DataTable)
        Dim sBasePath As String = ""
        Dim sBasePathXML As String = ""
        If BuscarDadosCfg() Then
            For Each oLinha As DataRow In pdtNFes.Rows

                If IsConector(_enumTipoIntegracao) Then
                    ' Connector file names join fixed-width fields: CNPJ 14, note 9, series 5,
                    ' then 8 zeros. For CNPJ "123", note "45" and series "1", the name is
                    ' "00000000000123" & "000000045" & "00001" & "00000000", which is 36
                    ' characters.
                    sBasePath = drEmpresa("NRO_CNPJ").ToString.Trim.PadLeft(14, "0"c) & oLinha("NRO_NOTA").ToString.Trim.PadLeft(9, "0"c) & oLinha("NRO_SERIE").ToString.Trim.PadLeft(5, "0"c) & "".PadLeft(6, "0"c) & "".PadLeft(2, "0"c)
                    Dim sArquivo As String = sBasePath
                    sArquivo = Path.Combine(Path.Combine(strCfg.sConectorPathXMLPDF, "XML"), sArquivo & ".xml")
                    sBasePath = Path.Combine(Path.Combine(strCfg.sConectorPathXMLPDF, "PDF"), sBasePath & ".pdf")
                    sBasePathXML = sArquivo
                Else
                    ' Other integrations name both files after the access key, as key & ".pdf" and
                    ' key & "-nfeProc.xml", in sPathXMLPDF.
                    sBasePath = oLinha("key_eletronica").ToString.Trim
                    sBasePathXML = sBasePath & "-nfeProc"
                    sBasePathXML = Path.Combine(strCfg.sPathXMLPDF, sBasePathXML & ".xml")
                    sBasePath = Path.Combine(strCfg.sPathXMLPDF, sBasePath & ".pdf")

                End If

                If File.Exists(sBasePath) Then
                    oLinha("path_pdf") = sBasePath
                Else
                    sBasePath = ""
                End If

                If File.Exists(sBasePathXML) Then
                    oLinha("path_xml") = sBasePathXML
                Else
                    sBasePathXML = ""
                End If

                ' A row stays when at least one of the two files exists. The path column of a
                ' missing file is left as it was.
                If sBasePath = String.Empty AndAlso sBasePathXML = String.Empty Then
                    oLinha.Delete()
                End If


            Next

            ' Delete only marks rows. AcceptChanges removes them, so the count below covers only
            ' rows that still have a file.
            pdtNFes.AcceptChanges()

            If pdtNFes.Rows.Count > 0 Then
                Using frmDanfe As New FormReimprimirDanfe With {._sTerminal = sTerminal, .dtNFes = pdtNFes}
                    frmDanfe.ShowDialog(Me)
                End Using
            Else
                MessageBox.Show(Me, "Danfe e/ou XML, não Localizados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The setting must contain "kprnfeintegrador" in any letter case. The part that
    ''' objSTR.RetString takes with separator " " and index 2 must then parse as an enumIntegracao
    ''' member. Any other value, or a value that fails to parse, ends in the exception below, which
    ''' the Load handler turns into a message and a closed form.
    ''' </summary>
    Private Sub GetIntegracaoNFe()
        Dim sIntegracao As String = ""

        ' Read from 7Shop.ini in the Windows folder, section "NFe Migrate", key "Exe Integrador" (the working folder
        ' where SystemRoot is unset, as off Windows).
        objINI.VarInis("NFe Migrate", "Exe Integrador", sIntegracao, Path.Combine("" & Environment.GetEnvironmentVariable("SystemRoot"), "7Shop.ini"), "R")

        sIntegracao = (sIntegracao & "").Trim

        If sIntegracao <> String.Empty Then
            If sIntegracao.ToLower.IndexOf("kprnfeintegrador") > -1 Then
                sIntegracao = objSTR.RetString(sIntegracao, " ", 2).Trim
            Else
                sIntegracao = ""
            End If

            If sIntegracao <> String.Empty Then
                Try
                    _enumTipoIntegracao = clsEnum.ToEnumFromString(Of enumIntegracao)(sIntegracao)
                Catch ex As Exception
                    sIntegracao = ""
                End Try
            End If
        End If


        If sIntegracao.Trim = String.Empty Then
            Throw New Exception("Integração NFe não Configurada Corretamente" & vbNewLine & "Verifique !")
        End If
    End Sub

    Private Sub PutInDtNFe(ByRef pdtNFes As DataTable, ByVal dtDados As DataTable)
        Dim _drCondicoes() As DataRow

        Try
            ' pdtNFes is ByRef, so the copy made here becomes the form's dtNFes when Confirmar
            ' passes that field.
            If pdtNFes Is Nothing Then
                pdtNFes = New DataTable
                pdtNFes = dtDados.Copy
            Else
                For Each dr As DataRow In dtDados.Rows
                    _drCondicoes = dtNFes.Select("key_eletronica = " & objSTR.QuotedStr(dr("key_eletronica").ToString, True))
                    If _drCondicoes Is Nothing OrElse _drCondicoes.Count < 1 Then
                        pdtNFes.Rows.Add(_drCondicoes(0))
                    End If
                Next

            End If
        Catch ex As Exception
            ' Rethrown with the method name added, so Confirmar's message shows where the failure
            ' happened.
            Throw New Exception("PutInDtNFe: " & vbNewLine & ex.Message)
        End Try
    End Sub


    Private Sub Sair()
        ' Setting DialogResult on a form shown modally closes it and returns Cancel to the caller.
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub FormReimprimirNFe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Only plain keys are handled, so Shift+Enter and similar combinations reach the controls
        ' unchanged.
        If e.Modifiers = 0 Then
            Select Case e.KeyData
                Case Keys.Enter, Keys.F12
                    Dim oControl As Windows.Forms.Control = CType(sender, Form).ActiveControl
                    Dim bConfirmar As Boolean = e.KeyData = Keys.F12

                    ' Enter works like Tab, but a focused button gets the key as usual. On the
                    ' date field, which is the last filter, Enter moves to the F12 button and also
                    ' runs the search.
                    If Not bConfirmar Then
                        e.Handled = True

                        If Not oControl.GetType Is GetType(System.Windows.Forms.Button) Then
                            e.SuppressKeyPress = True

                            bConfirmar = oControl Is TEditData
                            If Not bConfirmar Then
                                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                            Else
                                F12Button.Focus()
                                F12Button.Select()
                            End If
                        End If
                    End If

                    If bConfirmar Then
                        Confirmar()
                    End If


                Case Keys.Escape, Keys.F9
                    Sair()
            End Select
        End If

    End Sub

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Sair()
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Confirmar()
    End Sub

    ''' <summary>
    ''' Any failure in the integration check shows its message and closes the form before it can be
    ''' used.
    ''' </summary>
    Private Sub FormReimprimirNFe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            GetIntegracaoNFe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Me.Close()
        End Try

    End Sub

End Class
