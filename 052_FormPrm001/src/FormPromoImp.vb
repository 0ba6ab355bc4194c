' Prints a promotion either as a plain text file or as the formatted PRE103 listing, taking the
' promotion header from drPromoImp and the detail rows from dgProduto. The public fields
' drPromoImp, dgProduto and sTipo must be filled before the form loads. Load sorts the grid and
' then draws a two-row menu. Enter on a menu row runs Arquivo or Pre103, chosen by the row index.
' Both build the whole text in memory, write it under the Promo folder of the current directory,
' and close the shared FileStream and progress alert in Finally.
Imports System.IO
Imports Auxiliares.Publicas

Public Class FormPromoImp

    ''' <summary>
    ''' The values 0 and 1 match the order of the rows added in Desenhar, because KeyDown compares
    ''' CurrentRow.Index with them. A new menu row needs an enum member at the same position.
    ''' </summary>
    Public Enum Relatorio
        Arquivo_Texto
        Lista_De_Promocao
    End Enum

    ''' <summary>
    ''' Promotion row read for DSC_PROMOCAO, COD_PROMOCAO, dta_inival and dta_fimval. While it is
    ''' Nothing, both reports do nothing.
    ''' </summary>
    Public drPromoImp As DataRow = Nothing
    ''' <summary>
    ''' Rows exported by both reports. In product layout the grid needs the columns CODIGO, PRODUTO,
    ''' VENDA and FINAL, and Pre103 also reads DESCONTO and FABRICANTE. In line layout it needs
    ''' CODIGO, LINHA and DESCONTO. Load sorts this grid in place.
    ''' </summary>
    Public dgProduto As New DataGridView
    ''' <summary>
    ''' Progress alert, replaced by a new instance at the start of each report. It is closed by
    ''' FechaShow on the normal path and again in Finally.
    ''' </summary>
    Private oMsg As New Auxiliares.FrmShowAlert
    Private oData As New Auxiliares.Data
    Private oGrava As New Auxiliares.SFiles
    ''' <summary>
    ''' Shared by Arquivo and Pre103, and reset to Nothing at the start of each. It is closed after
    ''' writing and again in Finally, which FileStream allows.
    ''' </summary>
    Private oFile As FileStream = Nothing
    ''' <summary>
    ''' "L" selects the line layout (Linha and discount). Any other value, including empty, selects
    ''' the product layout.
    ''' </summary>
    Public sTipo As String = String.Empty

    ''' <summary>
    ''' Desenha Grade
    ''' </summary>
    Private Sub Desenhar()

        Try

            With Me.RelDataGridView

                ' Columns and rows are cleared first, so drawing again does not duplicate the menu
                ' entries.
                .Columns.Clear()
                .Columns.Add("REL", "Relatório")
                .Columns.Item("REL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns.Item("REL").Width = 200

                .Rows.Clear()
                ' The order of these rows defines the index that KeyDown maps to a report.
                .Rows.Add(New Object() {"Arquivo Texto"})
                .Rows.Add(New Object() {"Lista De Promoção"})

            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub FormPromoImp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' The sort runs before Desenhar inside the same Try. If the sort throws, the error is
            ' shown and the menu is not drawn.
            If sTipo <> "L" Then
                dgProduto.Sort(dgProduto.Columns("Produto"), System.ComponentModel.ListSortDirection.Ascending)
            Else
                dgProduto.Sort(dgProduto.Columns("Linha"), System.ComponentModel.ListSortDirection.Ascending)
            End If
            Desenhar()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPromoImp_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Sai do formulário
    ''' </summary>
    Private Sub Sair()

        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub RelDataGridView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RelDataGridView.KeyDown

        Try

            Select Case e.KeyValue

                Case Keys.Enter

                    ' The return values of Arquivo and Pre103 are not used here. Failures are
                    ' reported by their own message boxes.
                    Select Case Me.RelDataGridView.CurrentRow.Index
                        Case Relatorio.Arquivo_Texto 'Arquivo Texto
                            Arquivo()
                        Case Relatorio.Lista_De_Promocao 'Lista de Promoção
                            Pre103()
                    End Select

                Case Keys.F9
                    Sair()

                Case Keys.Escape
                    Sair()

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro RelDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ' The menu is read only (EditProgrammatically): Mono opened an editing box on a typed key or a click on the current
    ' row all the same, which took Enter and Escape from RelDataGridView_KeyDown, so no edit begins.
    Private Sub RelDataGridView_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles RelDataGridView.CellBeginEdit
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Gera Arquivo Texto
    ''' </summary>
    Private Function Arquivo() As Boolean

        Dim sCabec As String = New String(String.Empty)
        Dim sNomeArq As String = New String(String.Empty)
        Dim sVldIni As String = New String(String.Empty)
        Dim sVldFim As String = New String(String.Empty)

        Try

            oFile = Nothing

            ' With no promotion row or an empty grid, the method returns without creating a file
            ' or showing any message.
            If Not Me.drPromoImp Is Nothing AndAlso dgProduto.Rows.Count > 0 Then

                oMsg = New Auxiliares.FrmShowAlert()

                ' Placeholders that stay in the heading when the matching validity date is DBNull.
                sVldIni = "__/__/____"
                sVldFim = "__/__/____"

                oMsg.lblMSG.Text = "Gerando Arquivo..."
                oMsg.Show(Me)
                oMsg.lblMSG.Refresh()
                oMsg.Refresh()

                'Monta Nome Arquivo
                If Not Directory.Exists(CurDir() & "\Promo\") Then
                    Directory.CreateDirectory(CurDir() & "\Promo\")
                End If
                ' The file name is the trimmed promotion description plus .TXT. Pre103 builds the
                ' same path, so each report replaces the file the other produced.
                sNomeArq = CurDir() & "\Promo\" & Trim(drPromoImp("DSC_PROMOCAO")) & ".TXT"

                ' The old file is deleted so the file is rebuilt rather than appended to.
                If File.Exists(sNomeArq) Then
                    File.Delete(sNomeArq)
                End If

                ' On failure, GoTo Quit jumps to the label just before Catch. This skips the
                ' writing, but Finally still closes the alert.
                If oGrava.CriarArquivo(sNomeArq, oFile, 1000) = False Then
                    MessageBox.Show(Me, "Não Foi Possível Criar Arquivo " & sNomeArq & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    GoTo Quit
                End If

                'Validade
                If Not drPromoImp("dta_inival") Is DBNull.Value Then
                    sVldIni = oData.DToC(drPromoImp("dta_inival"))
                End If
                If Not drPromoImp("dta_fimval") Is DBNull.Value Then
                    sVldFim = oData.DToC(drPromoImp("dta_fimval"))
                End If

                ' Example: with description "NATAL " and both dates null, this yields "Tabela
                ' NATAL De __/__/____ Ate __/__/____" followed by a blank line.
                sCabec = "Tabela " & Trim(drPromoImp("DSC_PROMOCAO")) & " De " & Trim(sVldIni) & " Ate " & Trim(sVldFim) & vbCrLf & vbCrLf

                If Me.sTipo <> "L" Then

                    ' "Codigo" plus nine spaces spans 15 characters, the width of the 14-character
                    ' code field plus its separating space.
                    sCabec &= "Codigo" & Space(9) & "Produto" & Space(37) & "DE" & Space(8) & "Por" & vbCrLf

                    For i As Integer = 0 To dgProduto.Rows.Count - 1

                        oMsg.lblMSG.Text = "Produto " & i + 1 & " De " & dgProduto.Rows.Count
                        oMsg.lblMSG.Refresh()
                        oMsg.Refresh()

                        With dgProduto.Rows(i)

                            ' Each product row uses objSTR.PadR at widths 14 and 35 and PadL at
                            ' width 10 for VENDA and FINAL, with one space between fields, for 72
                            ' characters in total.
                            sCabec &= objSTR.PadR(.Cells("CODIGO").Value, 14, " "c) & Space(1)
                            sCabec &= objSTR.PadR(.Cells("PRODUTO").Value, 35, " "c) & Space(1)
                            sCabec &= objSTR.PadL(.Cells("VENDA").Value, 10, " "c) & Space(1)
                            sCabec &= objSTR.PadL(.Cells("FINAL").Value, 10, " "c)

                        End With

                        ' A CRLF is added between rows but not after the last one, so the text
                        ' ends without a trailing newline.
                        If i <> dgProduto.Rows.Count - 1 Then
                            sCabec &= vbCrLf
                        End If

                    Next

                Else

                    ' In line layout each row carries only code, line name and discount.
                    sCabec &= "Codigo" & Space(9) & "Linha" & Space(37) & "%" & Space(8) & vbCrLf

                    For i As Integer = 0 To dgProduto.Rows.Count - 1

                        oMsg.lblMSG.Text = "Linha " & i + 1 & " De " & dgProduto.Rows.Count
                        oMsg.lblMSG.Refresh()
                        oMsg.Refresh()

                        With dgProduto.Rows(i)

                            sCabec &= objSTR.PadR(.Cells("CODIGO").Value, 14, " "c) & Space(1)
                            sCabec &= objSTR.PadR(.Cells("LINHA").Value, 35, " "c) & Space(1)
                            sCabec &= objSTR.PadL(.Cells("DESCONTO").Value, 10, " "c)

                        End With

                        If i <> dgProduto.Rows.Count - 1 Then
                            sCabec &= vbCrLf
                        End If

                    Next

                End If

                ' The text is written in a single call after the loop, so an exception during the
                ' loop leaves the new file empty.
                oGrava.AddText(oFile, sCabec)

                ' The file is closed before the success message so it is complete on disk while
                ' the user reads it.
                If Not oFile Is Nothing Then
                    oFile.Close()
                End If

                Auxiliares.Auxiliar.FechaShow(oMsg)

                MessageBox.Show(Me, "Arquivo " & sNomeArq & " Gerado com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            End If

' Reached both by normal flow and by the GoTo after a failed file creation.
Quit:
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Arquivo", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        Finally
            If Not oFile Is Nothing Then
                oFile.Close()
            End If
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Gera Pre103
    ''' </summary>
    Private Function Pre103() As Boolean

        ' Builds the PRE103 listing: three CAB= lines of heading, a CAB= column line, then one
        ' fixed-width row per grid row. The resulting file is passed to Auxiliares.SReport.EnvImp.
        Dim sCabec As String = New String(String.Empty)
        Dim sNomeArq As String = New String(String.Empty)
        Dim sVldIni As String = New String(String.Empty)
        Dim sVldFim As String = New String(String.Empty)

        Try

            oFile = Nothing

            If Not Me.drPromoImp Is Nothing AndAlso dgProduto.Rows.Count > 0 Then

                oMsg = New Auxiliares.FrmShowAlert()

                ' Only the end date gets a placeholder, because the heading prints only
                ' "Validade:" with sVldFim.
                sVldFim = "__/__/____"

                oMsg.lblMSG.Text = "Gerando Lista De Promoção..."
                oMsg.Show(Me)
                oMsg.lblMSG.Refresh()
                oMsg.Refresh()

                'Monta Nome Arquivo
                If Not Directory.Exists(CurDir() & "\Promo\") Then
                    Directory.CreateDirectory(CurDir() & "\Promo\")
                End If
                sNomeArq = CurDir() & "\Promo\" & Trim(drPromoImp("DSC_PROMOCAO")) & ".TXT"

                If File.Exists(sNomeArq) Then
                    File.Delete(sNomeArq)
                End If

                If oGrava.CriarArquivo(sNomeArq, oFile, 1000) = False Then
                    MessageBox.Show(Me, "Não Foi Possível Criar Arquivo " & sNomeArq & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    GoTo Quit
                End If

                'Validade
                If Not drPromoImp("dta_inival") Is DBNull.Value Then
                    sVldIni = oData.DToC(drPromoImp("dta_inival"))
                End If
                If Not drPromoImp("dta_fimval") Is DBNull.Value Then
                    sVldFim = oData.DToC(drPromoImp("dta_fimval"))
                End If

                'Cabeçalho
                sCabec = "CAB=" & objSTR.PadR(drEmpresa("DSC_FANTASIA").ToString, 50, " "c) & Space(25) & "Geração: " & oData.DToC(drEmpresa("DTA_FATURAMENTO")) & " " & oData.DToHS(Date.Now) & vbCrLf
                ' The promotion code and description, joined by "-", are formatted at width 25.
                ' For example, code 7 with description NATAL gives "7-NATAL" followed by the fill.
                sCabec &= "CAB=SISTEMA WELSAREL" & Space(24) & " >PRE103< " & Space(3) & objSTR.PadR(drPromoImp("COD_PROMOCAO").ToString & "-" & drPromoImp("DSC_PROMOCAO").ToString, 25, " "c) & Space(3) & "Validade: " & sVldFim & vbCrLf
                ' Rule line of 103 underscores after the "CAB=" prefix.
                sCabec &= "CAB=" & objSTR.PadR("_", 103, "_"c) & vbCrLf

                If Me.sTipo <> "L" Then

                    sCabec &= "CAB=Codigo" & Space(9) & "Produto" & Space(34) & "Venda" & Space(3) & "Desconto" & Space(6) & "Final" & Space(1) & "Fabricante" & vbCrLf

                    For i As Integer = 0 To dgProduto.Rows.Count - 1

                        oMsg.lblMSG.Text = "Produto " & i + 1 & " De " & dgProduto.Rows.Count
                        oMsg.lblMSG.Refresh()
                        oMsg.Refresh()

                        With dgProduto.Rows(i)

                            ' The product row adds DESCONTO and FABRICANTE to the Arquivo layout.
                            ' Widths are 14, 35, 10, 10, 10 and 25 with single spaces between
                            ' fields, for 109 characters.
                            sCabec &= objSTR.PadR(.Cells("CODIGO").Value, 14, " "c) & Space(1)
                            sCabec &= objSTR.PadR(.Cells("PRODUTO").Value, 35, " "c) & Space(1)
                            sCabec &= objSTR.PadL(.Cells("VENDA").Value, 10, " "c) & Space(1)
                            sCabec &= objSTR.PadL(.Cells("DESCONTO").Value, 10, " "c) & Space(1)
                            sCabec &= objSTR.PadL(.Cells("FINAL").Value, 10, " "c) & Space(1)
                            sCabec &= objSTR.PadR(.Cells("FABRICANTE").Value, 25, " "c)

                        End With

                        If i <> dgProduto.Rows.Count - 1 Then
                            sCabec &= vbCrLf
                        End If

                    Next

                Else

                    sCabec &= "CAB=Codigo" & Space(9) & "Linha" & Space(34) & "Desconto" & Space(6) & vbCrLf

                    For i As Integer = 0 To dgProduto.Rows.Count - 1

                        oMsg.lblMSG.Text = "Produto " & i + 1 & " De " & dgProduto.Rows.Count
                        oMsg.lblMSG.Refresh()
                        oMsg.Refresh()

                        With dgProduto.Rows(i)

                            ' Line rows end with a space after the discount field, unlike the last
                            ' field of a product row.
                            sCabec &= objSTR.PadR(.Cells("CODIGO").Value, 14, " "c) & Space(1)
                            sCabec &= objSTR.PadR(.Cells("LINHA").Value, 35, " "c) & Space(1)
                            sCabec &= objSTR.PadL(.Cells("DESCONTO").Value, 10, " "c) & Space(1)

                        End With

                        If i <> dgProduto.Rows.Count - 1 Then
                            sCabec &= vbCrLf
                        End If

                    Next

                End If

                ' As in Arquivo, the whole listing is written at once after every row has been
                ' appended.
                oGrava.AddText(oFile, sCabec)

                If Not oFile Is Nothing Then
                    oFile.Close()
                End If

                ' The file and the alert are closed before EnvImp receives sNomeArq, so the file
                ' is complete when it is handed over.
                Auxiliares.Auxiliar.FechaShow(oMsg)

                'Envia Imp
                Auxiliares.SReport.EnvImp("Relatório Gerado com Suceso !", "CLI001", sNomeArq, Me, "")

            End If

' Reached by normal flow and by the GoTo after CriarArquivo returns False, in which case EnvImp is
' not called.
Quit:
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Pre103", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        Finally
            If Not oFile Is Nothing Then
                oFile.Close()
            End If
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Gera Pre104
    ''' </summary>
    Private Function Pre104() As Boolean

    End Function

    ''' <summary>
    ''' Gera Pre106
    ''' </summary>
    Private Function Pre106() As Boolean

    End Function

End Class
