' Runs when the form is first shown. It puts up a wait alert and reads an optional path from
' debug.ini. When a store code is set, it loads the technical-description setting, works out the
' cut-off date for new products from the billing date, and sets up the controls according to
' sTipo. Without a store code it reports the error and calls F9Button_Click.
Imports Conexao
Imports Auxiliares
Imports Almevik

Partial Public Class FrmSel001
    Inherits System.Windows.Forms.Form

    Private Sub FrmSel001_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim sAux As New String(Chr(32), 0)
        Dim sAvulso As New String(Chr(32), 0)
        Dim dtEmpresa As Date = Nothing

        Try
            oMsg = New Auxiliares.FrmShowAlert
            oMsg.lblMSG.Text = "Aguarde..."
            oMsg.Show(Me)
            oMsg.Refresh()
            oMsg.lblMSG.Refresh()

            If System.IO.File.Exists(CurDir() & "\debug.ini") Then
                objINI.VarIni("Geral", "Path", sAux, CurDir() & "\debug.ini", "R")
            End If

            ' The debug.ini path wins when present; otherwise the current directory is used.
            If sAux = String.Empty Then sAux = CurDir()

            If sCodLoja <> String.Empty Then

                GC.Connection = GenericCommand.GenericConnection


                ' Presetting N keeps _bTecnica False unless the setting read back is S, in any
                ' case.
                sAvulso = "N"
                Configuracao(Me, "GERAL", "Descricao Tecnica", sAvulso, 1, String.Empty, sCodLoja, 1, "R")
                _bTecnica = (sAvulso.ToUpper = "S")

                dtEmpresa = drEmpresa("DTA_FATURAMENTO")

                ' The cut-off is the start of the current half-month. Day 10 gives AddDays(-9),
                ' the 1st. Day 20 gives AddDays(-4), the 16th. Days 15, 30 and 31 fall to Else,
                ' AddDays(-14): day 15 gives the 1st and day 30 gives the 16th.
                If (dtEmpresa.Day < 15) Then
                    _sDtNovo = _oData.DToS(dtEmpresa.AddDays((dtEmpresa.Day * -1) + 1))
                    NovoCheckBox.Text = "Produtos Novos, Até " & dtEmpresa.Day & " Dias, Estoque 0"
                ElseIf (dtEmpresa.Day > 15) And (dtEmpresa.Day < 30) Then
                    _sDtNovo = _oData.DToS(dtEmpresa.AddDays(((dtEmpresa.Day - 15) * -1) + 1))
                    NovoCheckBox.Text = "Produtos Novos, Até " & dtEmpresa.Day - 15 & " Dias, Estoque 0"
                Else
                    _sDtNovo = _oData.DToS(dtEmpresa.AddDays(-14))
                    NovoCheckBox.Text = "Produtos Novos, Até 15 Dias, Estoque 0"
                End If

                habilita(True, sTipo)
                IniciaVar()
                SendKeys.Send("{TAB}")

                ' Types A and T focus TipoTextBox; the others listed focus the description box,
                ' and R also presets Status to ATIVO.
                Select Case sTipo.ToUpper
                    Case "A", "T"
                        TipoTextBox.Select()
                        TipoTextBox.SelectAll()
                    Case "C", "I", "M", "P", "P1", "R"
                        DescricaodeTextBox.Select()
                        DescricaodeTextBox.SelectAll()

                        If sTipo.ToUpper = "R" Then
                            StatusComboBox.Text = "ATIVO"
                        End If

                End Select
                Sair = False

            Else
                MessageBox.Show(Me, "Não Foi Possivel Localizar a Loja : " & sCodLoja,
                                          "Erro Loja",
                                          MessageBoxButtons.OK,
                                          MessageBoxIcon.Stop,
                                          MessageBoxDefaultButton.Button1)
                F9Button_Click(sender, New System.EventArgs)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Form_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally runs on success and on error alike, so the alert is always closed and Timer1
            ' always enabled.
            FechaShow(oMsg)
            Timer1.Enabled = True
        End Try

    End Sub

End Class
