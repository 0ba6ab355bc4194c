' Builds a quote email from an order record, the salesperson and client rows, and the product
' grid, then sends it over the company's SMTP account. The company row drEmpresa and the
' formatting helpers objSTR, objAUX and _oData come from outside the method, as do the store code
' and the decimal counts iCasasQtd and iCasasVlr. The "Email" settings are read first. Two
' renderings are then built side by side: an HTML body and a fixed-width text body, and the text
' body is written to a .TXT attachment. The user can edit the subject, the recipients and the
' message in FormEmail before the send is attempted.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Ports
Imports Microsoft.Reporting.WinForms
Imports System.Xml.Serialization
Imports Almevik.ProPublicas
Imports Auxiliares.Auxiliar
Imports ClassSAT
Imports ClassNota
Imports Auxiliares.Publicas
Imports Identificacao.ClassIdentifica
Partial Public Class FuncoesClass

    ''' <summary>
    ''' Returns True when the company has no email account set up, so callers can tell "nothing to
    ''' send" apart from a failure through bConfig (False in that case). Otherwise it returns
    ''' EnviarEmail's result, or False if no send was attempted. Any exception is rethrown with a
    ''' prefix.
    ''' </summary>
    Public Shared Function EnviaOrc(ByVal wTela As System.Windows.Forms.IWin32Window, _
                                    ByVal drCliente As DataRow, _
                                    ByVal drVendedor As DataRow, _
                                    ByVal strOrcamento As Almevik.ClassEstrutura.TB_ORCAMENTOS, _
                                    ByVal ProdutoDataGridView As System.Windows.Forms.DataGridView, _
                                    ByRef bConfig As Boolean) As Boolean

        ' Each of these initializers yields a zero-length string, because the repeat count is 0.
        Dim sBody As String = New String(Chr(32), 0)
        Dim sMsgText As String = New String(Chr(32), 0)
        Dim sAnexo As String = New String(Chr(32), 0)
        Dim sAssunto As String = New String(Chr(32), 0)
        Dim sMsgPadrao As String = New String(Chr(32), 0)
        Dim sComCopia As String = New String(Chr(32), 0)
        Dim sEmail As String = New String(Chr(32), 0)
        Dim sVlrTotal As String = New String(Chr(32), 0)
        Dim sValidadeProp As String = New String(Chr(32), 0)
        Dim sSSL As String = New String(Chr(32), 0)
        Dim ofrmEmail As New Almevik.FormEmail
        Dim bSSL As Boolean
        Dim lstEmails As ArrayList = New ArrayList
        Dim frmShow As New Auxiliares.FrmShowAlert

        Try

            ' Stays False unless the email is actually sent, or the company has no email setup.
            EnviaOrc = False

            ' The address, password and SMTP server must all be non-empty. If any one is blank,
            ' nothing is built or written, and the method returns True with bConfig False.
            If drEmpresa("DSC_EMAIL").ToString <> String.Empty AndAlso _
                drEmpresa("PWD_EMAIL").ToString <> String.Empty AndAlso _
                drEmpresa("SMTP_EMAIL").ToString <> String.Empty Then

                bConfig = True

                ' Each setting variable is preset before its Configuracao call and passed in.
                ' Whatever the call leaves in it is the value used below, so the preset acts as
                ' the fallback.
                sMsgPadrao = "S"
                Configuracao(wTela, "Email", "Mensagem Padrao", sMsgPadrao, ConfiguracaoEnum.ManutencaoDeDados, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.Torsavex, "R")

                sComCopia = "N"
                Configuracao(wTela, "Email", "Com Copia", sComCopia, ConfiguracaoEnum.ManutencaoDeDados, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.Torsavex, "R")
                ' bSSL is True only when the "Com Copia" setting is "S" in any case. It is passed
                ' to EnviarEmail just ahead of the flag taken from the "SSL" setting.
                bSSL = (sComCopia.ToUpper = "S")

                sValidadeProp = "10"
                Configuracao(wTela, "Email", "Validade da Proposta", sValidadeProp, ConfiguracaoEnum.ManutencaoDeDados, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.Torsavex, "R")

                ' sSSL has no preset, so it starts empty. The last EnviarEmail flag is True only
                ' if this setting comes back as "S" in any case.
                Configuracao(wTela, "Email", "SSL", sSSL, ConfiguracaoEnum.ManutencaoDeDados, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.Torsavex, "R")
                ' A non-numeric validity falls back to 10. The string is later handed to AddDays,
                ' so "15" gives the emission day plus 15 days.
                If Not objAUX.TestNumero(sValidadeProp) Then
                    sValidadeProp = "10"
                End If

                ' The folder sits under the process's current directory (CurDir), so its location
                ' depends on where the program was started from.
                If Directory.Exists(CurDir() & "\EMAIL\") = False Then
                    Directory.CreateDirectory(CurDir() & "\EMAIL\")
                End If

                ' There is one attachment file per salesperson; for example, user code 7 gives
                ' EMAIL\TVD7.TXT. It is rewritten on every send.
                sAnexo = CurDir() & "\EMAIL\" & "TVD" & drVendedor("COD_USUARIO_SISTEMA") & ".TXT"

                sAssunto = "Orçamento de " & _oData.SToC(strOrcamento.sDTA_ORCAMENTO)

                ' The "S" layout adds a heading block before the product table: company,
                ' salesperson, client, validity, delivery, freight, payment terms and observation.
                ' The other layout has only the table and the observation.
                If sMsgPadrao.ToString = "S" Then

                    ' sMsgText (HTML body) and sBody (text attachment) are built side by side. The
                    ' HTML version pads with "&nbsp" because plain spaces collapse in HTML.
                    sMsgText = "<P>Orcamento No.: " & _
                                    strOrcamento.sNRO_ORCAMENTO & _
                                    objSTR.PadCw("", 9, "&nbsp") & " Dt.Emissão.:  " & _
                                    _oData.SToC(strOrcamento.sDTA_ORCAMENTO) & _
                                    objSTR.PadCw("", 5, "&nbsp") & " Horario.: " & _
                                    _oData.DToHS(_oData.SToDT(strOrcamento.sDTA_ORCAMENTO)) & vbCrLf
                    sBody = "Orcamento No.: " & _
                                    strOrcamento.sNRO_ORCAMENTO & _
                                    Space(9) & " Dt.Emissão.:  " & _
                                    _oData.SToC(strOrcamento.sDTA_ORCAMENTO) & _
                                    Space(5) & " Horario.: " & _
                                    _oData.DToHS(_oData.SToDT(strOrcamento.sDTA_ORCAMENTO)) & vbCrLf

                    ' The 97-character rules and centred titles match the width of the text
                    ' product table.
                    sMsgText = sMsgText & "<P>" & objSTR.PadL("*", 97, "*") & vbCrLf
                    sBody = sBody & objSTR.PadL("*", 97, "*") & vbCrLf

                    sMsgText = sMsgText & "<P>" & objSTR.PadCw("IDENTIFICAÇÃO DO ESTABELECIMENTO EMITENTE", 97, "&nbsp") & vbCrLf
                    sBody = sBody & objSTR.PadC("IDENTIFICAÇÃO DO ESTABELECIMENTO EMITENTE", 97, Chr(32)) & vbCrLf

                    sMsgText = sMsgText & "<P>" & objSTR.PadRw(drEmpresa("DSC_RAZAO_SOCIAL").ToString, 91, "&nbsp") & _
                                      " C.N.P.J: " & drEmpresa("NRO_CNPJ").ToString & vbCrLf
                    sBody = sBody & objSTR.PadR(drEmpresa("DSC_RAZAO_SOCIAL").ToString, 91, Chr(32)) & _
                                      " C.N.P.J: " & drEmpresa("NRO_CNPJ").ToString & vbCrLf

                    sMsgText = sMsgText & "<P>Vendedor.: " & drVendedor("COD_USUARIO_SISTEMA") & " - " & drVendedor("DSC_USUARIO_SISTEMA") & _
                    objSTR.PadCw("", 3, "&nbsp") & " Fone : " & drEmpresa("NRO_DDD") & " " & drEmpresa("NRO_TELEFONE") & vbCrLf & vbCrLf
                    sBody = sBody & "Vendedor.: " & drVendedor("COD_USUARIO_SISTEMA") & " - " & drVendedor("DSC_USUARIO_SISTEMA") & _
                    Space(3) & " Fone : " & drEmpresa("NRO_DDD") & " " & drEmpresa("NRO_TELEFONE") & vbCrLf & vbCrLf

                    ' The client row is optional. The address box is prefilled from NOME_CONTATO,
                    ' the same column printed after "E-mail.:", so it starts empty when no client
                    ' is given.
                    If Not drCliente Is Nothing Then
                        sEmail = drCliente("NOME_CONTATO").ToString
                        sMsgText = sMsgText & "<P>" & objSTR.PadCw("IDENTIFICAÇÃO DO DESTINATÁRIO", 97, "&nbsp") & vbCrLf
                        sBody = sBody & objSTR.PadC("IDENTIFICAÇÃO DO DESTINATÁRIO", 97, Chr(32)) & vbCrLf

                        sMsgText = sMsgText & "<P>" & objSTR.PadRw("Cliente: " & drCliente("NOME_FANTASIA"), 91, "&nbsp") & _
                        " CNPJ/CPF: " & drCliente("CNPJ_CPF") & vbCrLf
                        sBody = sBody & objSTR.PadR("Cliente: " & drCliente("NOME_FANTASIA"), 91, Chr(32)) & _
                        " CNPJ/CPF: " & drCliente("CNPJ_CPF") & vbCrLf

                        sMsgText = sMsgText & "<P>Fone.: " & drCliente("NRO_DDD").ToString & " " & drCliente("NRO_FONE").ToString & _
                                              " E-mail.: " & drCliente("NOME_CONTATO").ToString & vbCrLf & vbCrLf
                        sBody = sBody & "Fone.: " & drCliente("NRO_DDD").ToString & " " & drCliente("NRO_FONE").ToString & _
                           " E-mail.: " & drCliente("NOME_CONTATO").ToString & vbCrLf & vbCrLf

                    End If

                    ' Validity is the emission date plus sValidadeProp days; the default "10"
                    ' gives the emission day plus ten days.
                    sMsgText = sMsgText & "<P>Proposta Valida.: " & _oData.DToC(_oData.SToD(strOrcamento.sDTA_ORCAMENTO).AddDays(sValidadeProp))
                    sBody = sBody & "Proposta Valida.: " & _oData.DToC(_oData.SToD(strOrcamento.sDTA_ORCAMENTO).AddDays(sValidadeProp))

                    ' A delivery term of zero or less prints the label with no date.
                    If strOrcamento.iNRO_DIAS_ENTREGA > 0 Then
                        sMsgText = sMsgText & "<p>Prazo de Entrega: " & _oData.DToC(_oData.SToD(strOrcamento.sDTA_ORCAMENTO).AddDays(strOrcamento.iNRO_DIAS_ENTREGA)) & vbCrLf & vbCrLf
                        sBody = sBody & " Prazo de Entrega: " & _oData.DToC(_oData.SToD(strOrcamento.sDTA_ORCAMENTO).AddDays(strOrcamento.iNRO_DIAS_ENTREGA)) & vbCrLf & vbCrLf
                    Else
                        sMsgText = sMsgText & "<p>Prazo de Entrega: " & vbCrLf & vbCrLf
                        sBody = sBody & " Prazo de Entrega: " & vbCrLf & vbCrLf
                    End If

                    ' The freight line appears only for a positive amount. The code-description
                    ' prefix is added only when a freight description exists.
                    If strOrcamento.dVLR_FRETE > 0 Then
                        If strOrcamento.sDSC_TIPO_FRETE IsNot Nothing AndAlso strOrcamento.sDSC_TIPO_FRETE <> String.Empty Then
                            sMsgText = sMsgText & "<P>Código Frete.: " & strOrcamento.sCOD_TIPO_FRETE & "-" & strOrcamento.sDSC_TIPO_FRETE & "<p>Frete: " & objAUX.FormatDec(strOrcamento.dVLR_FRETE, iCasasVlr) & vbCrLf & vbCrLf
                            sBody = sBody & "Código Frete.: " & strOrcamento.sCOD_TIPO_FRETE & "-" & strOrcamento.sDSC_TIPO_FRETE & " Frete: " & objAUX.FormatDec(strOrcamento.dVLR_FRETE, iCasasVlr) & vbCrLf & vbCrLf
                        Else
                            sMsgText = sMsgText & "<p>Frete: " & objAUX.FormatDec(strOrcamento.dVLR_FRETE, iCasasVlr) & vbCrLf & vbCrLf
                            sBody = sBody & "Frete: " & objAUX.FormatDec(strOrcamento.dVLR_FRETE, iCasasVlr) & vbCrLf & vbCrLf
                        End If

                    End If

                    sMsgText = sMsgText & "<P>" & objSTR.PadR("-", 97, "-") & vbCrLf
                    sBody = sBody & objSTR.PadR("-", 97, "-") & vbCrLf

                    ' Separate totals are kept for the text and HTML loops. Both sum the same
                    ' cells 30 and 14 over the same rows, so the two pairs end up equal.
                    Dim dTValorTotal As Decimal = 0
                    Dim dTQuantidadeTotal As Decimal = 0
                    Dim dTValorTotalHtml As Decimal = 0
                    Dim dTQuantidadeTotalHtml As Decimal = 0
                    ' Each item line follows this header. The field widths are 10, 30, 8, 10, 3,
                    ' 10, 10, 5 and 3, with single spaces between most fields.
                    sBody = sBody & "Quantidade Descrição                      NCM      Fabricante Un  Unitario        Total  ICMS ST " & Chr(13) & Chr(10)
                    ' In this layout, rows are walked from the last grid row to the first. Rows
                    ' whose quantity cell 14 is not above zero are skipped, which also keeps the
                    ' unit-price division below from dividing by zero.
                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1

                        Dim dgvRow As DataGridViewRow = ProdutoDataGridView.Rows(ProdutoDataGridView.RowCount - 1 - i)
                        If (dgvRow.Cells(14).Value > 0) Then
                            ' Cell 105 fills the "Fabricante" column. When empty, ten asterisks
                            ' keep the column width.
                            sVlrTotal = dgvRow.Cells(105).Value
                            If sVlrTotal = String.Empty Then
                                sVlrTotal = "**********"
                            End If

                            ' The cells map as follows: 14 is quantity, 3 is description, 40 is
                            ' NCM, 4 is unit, 30 is the line total, 37 is ICMS (two decimals) and
                            ' 38 is ST. The unit price is derived as total divided by quantity;
                            ' for example, 30.00 / 4 gives 7.50.
                            sBody = sBody & _
                                    objSTR.PadR(objAUX.FormatDec(dgvRow.Cells(14).Value, iCasasQtd), 10, Chr(32)) & Space(1) & _
                                    objSTR.PadR(dgvRow.Cells(3).Value, 30, Chr(32)) & Space(1) & _
                                    objSTR.PadR(dgvRow.Cells(40).Value.ToString, 8, Chr(32)) & Space(1) & _
                                    objSTR.PadR(sVlrTotal, 10, Chr(32)) & Space(1) & _
                                    objSTR.PadR(dgvRow.Cells(4).Value.ToString, 3, Chr(32)) & _
                                    Space(1) & objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(30).Value / dgvRow. _
                                                                Cells(14).Value, iCasasVlr), 10, Chr(32)) & Space(1) & _
                                    objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(30).Value, _
                                                                iCasasVlr), 10, Chr(32)) & Space(1) & _
                                    objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(37).Value, 2), 5, Chr(32)) & _
                                    Space(1) & objSTR.PadR(dgvRow.Cells(38).Value.ToString, 3, Chr(32)) & vbCrLf

                            dTValorTotal = dTValorTotal + dgvRow.Cells(30).Value
                            dTQuantidadeTotal = dTQuantidadeTotal + dgvRow.Cells(14).Value

                        End If

                    Next

                    ' The quantity total is padded to 10, then 67 spaces follow. That places the
                    ' value total at column 77, where the "Total" field begins in the item lines
                    ' (10+1+30+1+8+1+10+1+3+1+10+1 = 77).
                    sBody = sBody & vbCrLf & objSTR.PadR(objAUX.FormatDec(dTQuantidadeTotal, iCasasQtd), 10) & Space(67) & _
                                   objSTR.PadL(objAUX.FormatDec(dTValorTotal, iCasasVlr), 10) & vbCrLf & vbCrLf

                    ' The HTML table repeats the text columns. Padding spaces inside cells
                    ' collapse when rendered, so only the cell text shows.
                    sMsgText = sMsgText & "</BR><TABLE  border=""1"">" & vbCrLf
                    sMsgText = sMsgText & "<tr><td width=80 align=""center"" valign=""middle"">Quantidade</TD><td width=300 align=""center"" valign=""middle"" > Descrição</TD>" & _
                    "<td width=80 align=""center"" valign=""middle"">NCM</TD><td width=120 align=""center"" valign=""middle"">Fabricante</TD><td width=40 align=""center"" valign=""middle"">Un</TD>" & _
                    "<td width=80 align=""center"" valign=""middle"">Unitario</TD><td width=80 align=""center"" valign=""middle"">Total</TD>" & _
                    "<td width=40 align=""center"" valign=""middle"">ICMS</TD><td width =30>ST</TD></tr>" & vbCrLf

                    ' Uses the same reverse row order as the text loop, so both renderings list
                    ' the items identically.
                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1

                        Dim dgvRow As DataGridViewRow = ProdutoDataGridView.Rows(ProdutoDataGridView.RowCount - 1 - i)
                        If (dgvRow.Cells(14).Value > 0) Then

                            sVlrTotal = dgvRow.Cells(105).Value
                            If sVlrTotal = String.Empty Then
                                sVlrTotal = "**********"
                            End If
                            sMsgText = sMsgText & "<tr><td align=""right"" valign=""middle"">" & objSTR.PadR(objAUX.FormatDec(dgvRow.Cells(14).Value, iCasasQtd), 10, Chr(32)) & Space(1) & "</td>" & _
                            "<td border=""1"">" & objSTR.PadR(dgvRow.Cells(3).Value, 30, Chr(32)) & Space(1) & "</td>" & _
                            "<td border=""1"">" & objSTR.PadR(dgvRow.Cells(40).Value.ToString, 8, Chr(32)) & Space(1) & "</td>" & _
                            "<td border=""1"">" & objSTR.PadR(sVlrTotal, 10, Chr(32)) & Space(1) & "</td>" & _
                            "<td border=""1"">" & objSTR.PadR(dgvRow.Cells(4).Value.ToString, 3, Chr(32)) & Space(1) & "</td>" & _
                            "<td border=""1"" align=""right"" valign=""middle"">" & objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(30).Value / dgvRow.Cells(14).Value, iCasasVlr), 10, Chr(32)) & Space(1) & "</td>" & _
                            "<td border=""1"" align=""right"" valign=""middle"">" & objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(30).Value, iCasasVlr), 10, Chr(32)) & Space(1) & "</td>" & _
                            "<td border=""1"" align=""right"" valign=""middle"">" & objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(37).Value, 2), 5, Chr(32)) & Space(1) & "</td>" & _
                            "<td border=""1"">" & objSTR.PadR(dgvRow.Cells(38).Value.ToString, 3, Chr(32)) & "</td></tr>" & vbCrLf
                            dTValorTotalHtml = dTValorTotalHtml + dgvRow.Cells(30).Value
                            dTQuantidadeTotalHtml = dTQuantidadeTotalHtml + dgvRow.Cells(14).Value
                        End If
                    Next

                    ' An empty row is followed by the totals row. Quantity goes in the first cell,
                    ' then five empty cells, and the value total lands in the seventh cell, under
                    ' "Total".
                    sMsgText = sMsgText & "<tr></tr>" & vbCrLf & _
                    "<tr><td align=""right"" valign=""middle"">" & objSTR.PadR(objAUX.FormatDec(dTQuantidadeTotalHtml, iCasasQtd), 10, Chr(32)) & "</td>" & _
                    "<td> </td><td></td><td></td><td></td><td></td>" & _
                    "<td align=""right"" valign=""middle"">" & objSTR.PadL(objAUX.FormatDec(dTValorTotalHtml, (iCasasVlr)), 10, Chr(32)) & "</td></tr>" & vbCrLf & vbCrLf


                    sMsgText = sMsgText & "</TABLE>" & vbCrLf

                    ' The cash-terms text takes precedence. The instalment-terms text is used only
                    ' when the cash text is empty, and neither prints if both are blank.
                    If drEmpresa("DSC_AVISTA").ToString <> String.Empty Then
                        sMsgText = sMsgText & "</br><p>" & drEmpresa("DSC_AVISTA").ToString() & vbCrLf
                        sBody = sBody & drEmpresa("DSC_AVISTA").ToString() & vbCrLf
                    ElseIf drEmpresa("DSC_PRAZO").ToString <> String.Empty Then
                        sMsgText = sMsgText & "</br><p>" & drEmpresa("DSC_PRAZO").ToString() & vbCrLf
                        sBody = sBody & drEmpresa("DSC_PRAZO").ToString() & vbCrLf
                    End If

                    If Not strOrcamento.sDSC_PAGAMENTO Is Nothing AndAlso strOrcamento.sDSC_PAGAMENTO <> String.Empty Then
                        sMsgText = sMsgText & "</br><p><b>" & "Pagamento " & strOrcamento.sDSC_PAGAMENTO & "</b>" & vbCrLf
                        sBody = sBody & "Pagamento " & strOrcamento.sDSC_PAGAMENTO & vbCrLf
                    End If

                    If Not strOrcamento.sDSC_OBSERVACAO Is Nothing AndAlso strOrcamento.sDSC_OBSERVACAO <> String.Empty Then
                        sMsgText = sMsgText & "</br><p><b>" & "Obs: " & strOrcamento.sDSC_OBSERVACAO & "</b>" & vbCrLf
                        sBody = sBody & "Obs: " & strOrcamento.sDSC_OBSERVACAO & vbCrLf
                    End If

                Else

                    ' The short layout has no heading block and walks the grid rows in forward
                    ' order, unlike the "S" layout.
                    sMsgText = sMsgText & "<P>" & objSTR.PadR("-", 97, "-") & vbCrLf
                    sBody = sBody & objSTR.PadR("-", 97, "-") & vbCrLf

                    Dim dTValorTotal As Decimal = 0
                    Dim dTQuantidadeTotal As Decimal = 0
                    Dim dTValorTotalHtml As Decimal = 0
                    Dim dTQuantidadeTotalHtml As Decimal = 0

                    sBody = sBody & "Quantidade Descrição                      NCM      Fabricante Un  Unitario        Total  ICMS ST " & Chr(13) & Chr(10)

                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        Dim dgvRow As DataGridViewRow = ProdutoDataGridView.Rows(i)
                        If (dgvRow.Cells(14).Value > 0) Then
                            ' The manufacturer column is left as ten blanks in the text body of
                            ' this layout.
                            sBody = sBody & _
                                   objSTR.PadR(objAUX.FormatDec(dgvRow.Cells(14).Value, iCasasQtd), 10, Chr(32)) & Space(1) & _
                                   objSTR.PadR(dgvRow.Cells(3).Value, 30, Chr(32)) & Space(1) & _
                                   objSTR.PadR(dgvRow.Cells(40).Value.ToString, 8, Chr(32)) & Space(1) & _
                                   objSTR.PadR(Space(0), 10, Chr(32)) & Space(1) & _
                                   objSTR.PadR(dgvRow.Cells(4).Value.ToString, 3, Chr(32)) & _
                                   Space(1) & objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(30).Value / dgvRow.Cells(14).Value, iCasasVlr), 10, Chr(32)) & Space(1) & _
                                   objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(30).Value, iCasasVlr), 10, Chr(32)) & Space(1) & _
                                   objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(37).Value, 2), 5, Chr(32)) & _
                                   Space(1) & objSTR.PadR(dgvRow.Cells(38).Value.ToString, 3, Chr(32)) & vbCrLf

                            dTValorTotal = dTValorTotal + dgvRow.Cells(30).Value
                            dTQuantidadeTotal = dTQuantidadeTotal + dgvRow.Cells(14).Value
                        End If

                    Next

                    sBody = sBody & vbCrLf & objSTR.PadR(objAUX.FormatDec(dTQuantidadeTotal, iCasasQtd), 10) & Space(67) & _
                                   objSTR.PadL(objAUX.FormatDec(dTValorTotal, iCasasVlr), 10) & vbCrLf & vbCrLf

                    sMsgText = sMsgText & "</BR><TABLE  border=""1"">" & vbCrLf
                    sMsgText = sMsgText & "<tr><td width=80 align=""center"" valign=""middle"">Quantidade</TD><td width=300 align=""center"" valign=""middle"" > Descrição</TD>" & _
                    "<td width=80 align=""center"" valign=""middle"">NCM</TD><td width=120 align=""center"" valign=""middle"">Fabricante</TD><td width=40 align=""center"" valign=""middle"">Un</TD>" & _
                    "<td width=80 align=""center"" valign=""middle"">Unitario</TD><td width=80 align=""center"" valign=""middle"">Total</TD>" & _
                    "<td width=40 align=""center"" valign=""middle"">ICMS</TD><td width =30>ST</TD></tr>" & vbCrLf

                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        Dim dgvRow As DataGridViewRow = ProdutoDataGridView.Rows(i)
                        If (dgvRow.Cells(14).Value > 0) Then
                            sMsgText = sMsgText & "<tr><td align=""right"" valign=""middle"">" & objSTR.PadR(objAUX.FormatDec(dgvRow.Cells(14).Value, iCasasQtd), 10, Chr(32)) & Space(1) & "</td>" & _
                            "<td>" & objSTR.PadR(dgvRow.Cells(3).Value, 30, Chr(32)) & Space(1) & "</td>" & _
                            "<td>" & objSTR.PadR(dgvRow.Cells(40).Value.ToString, 8, Chr(32)) & Space(1) & "</td>" & _
                            "<td>" & objSTR.PadR(Space(0), 10, "*") & Space(1) & "</td>" & _
                            "<td>" & objSTR.PadR(dgvRow.Cells(4).Value.ToString, 3, Chr(32)) & Space(1) & "</td>" & _
                            "<td align=""right"" valign=""middle"">" & objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(30).Value / dgvRow.Cells(14).Value, iCasasVlr), 10, Chr(32)) & Space(1) & "</td>" & _
                            "<td align=""right"" valign=""middle"">" & objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(30).Value, iCasasVlr), 10, Chr(32)) & Space(1) & "</td>" & _
                            "<td align=""right"" valign=""middle"">" & objSTR.PadL(objAUX.FormatDec(dgvRow.Cells(37).Value, 2), 5, Chr(32)) & Space(1) & "</td>" & _
                              "<td>" & objSTR.PadR(dgvRow.Cells(38).Value.ToString, 3, Chr(32)) & "</td></tr>" & vbCrLf

                            dTValorTotalHtml = dTValorTotalHtml + dgvRow.Cells(30).Value
                            dTQuantidadeTotalHtml = dTQuantidadeTotalHtml + dgvRow.Cells(14).Value
                        End If
                    Next

                    sMsgText = sMsgText & "<tr></tr>" & vbCrLf & _
                    "<tr><td align=""right"" valign=""middle"">" & objSTR.PadR(objAUX.FormatDec(dTQuantidadeTotalHtml, iCasasQtd), 10, Chr(32)) & "</td>" & _
                    "<td> </td><td></td><td></td><td></td><td></td>" & _
                    "<td align=""right"" valign=""middle"">" & objSTR.PadL(objAUX.FormatDec(dTValorTotalHtml, iCasasVlr), 10, Chr(32)) & "</td></tr>" & vbCrLf & vbCrLf

                    sMsgText = sMsgText & "</TABLE>" & vbCrLf

                    If Not strOrcamento.sDSC_OBSERVACAO Is Nothing AndAlso strOrcamento.sDSC_OBSERVACAO <> String.Empty Then
                        sMsgText = sMsgText & "</br><p><b>" & "Obs: " & strOrcamento.sDSC_OBSERVACAO & "</b>" & vbCrLf
                        sBody = sBody & "Obs: " & strOrcamento.sDSC_OBSERVACAO & vbCrLf
                    End If

                End If

                ' The attachment's folder is checked again from the final path before writing.
                If Not Directory.Exists(Path.GetDirectoryName(sAnexo)) Then
                    Directory.CreateDirectory(Path.GetDirectoryName(sAnexo))
                End If

                ' The old file is removed, so the attachment holds only the current quote.
                If File.Exists(sAnexo) Then
                    File.Delete(sAnexo)
                End If

                Dim oWrite As IO.StreamWriter
                ' The text is written in the system's default ANSI encoding, so accented labels
                ' such as "Descrição" follow the machine's code page.
                oWrite = New StreamWriter(New FileStream(sAnexo, FileMode.Create), System.Text.Encoding.Default)

                oWrite.Write(sBody)
                oWrite.Close()
                oWrite.Dispose()

                ' The dialog is prefilled with the generated subject and address. _bMsg is True
                ' only for the short layout.
                ofrmEmail.AssuntoTextBox.Text = sAssunto
                ofrmEmail.EmailTextBox.Text = sEmail
                ofrmEmail._bMsg = sMsgPadrao.ToString <> "S"
                ofrmEmail.ShowDialog(wTela)

                sEmail = ofrmEmail.EmailTextBox.Text
                sAssunto = ofrmEmail.AssuntoTextBox.Text
                ' Text typed in the dialog replaces the whole generated HTML body. The text
                ' attachment was already written, so it keeps the generated content.
                If ofrmEmail.MsgTextBox.Text <> String.Empty Then
                    sMsgText = ofrmEmail.MsgTextBox.Text
                End If

                ' For several addresses, AjeitaPath is first called with ";". The loop then runs
                ' once per ";" counted afterwards and takes the piece numbered i+1 each time.
                If sEmail.IndexOf(";") >= 0 Then

                    objAUX.AjeitaPath(sEmail, Chr(59))

                    For i As Integer = 0 To objSTR.Occurs(sEmail, ";") - 1
                        lstEmails.Add(objSTR.RetString(sEmail, ";", i + 1))
                    Next

                Else
                    ' A single address, possibly empty, becomes the only list entry.
                    lstEmails.Add(sEmail)
                End If

                ' iporta stays 0 when NRO_PORTA is empty or not an integer, and that 0 is passed
                ' to EnviarEmail.
                Dim iporta As Integer
                If drEmpresa("NRO_PORTA").ToString() <> String.Empty Then
                    If objAUX.TestNumeroInt(drEmpresa("NRO_PORTA").ToString()) Then
                        iporta = CInt(drEmpresa("NRO_PORTA").ToString())
                    End If
                End If

                ' If the user leaves the subject or the address empty, nothing is sent and the
                ' method returns False.
                If sAssunto <> String.Empty AndAlso sEmail <> String.Empty Then
                    ' A progress alert stays on screen during the send. Refresh paints it before
                    ' the blocking call starts.
                    frmShow.lblMSG.Text = "Enviando Email"
                    frmShow.Show(wTela)
                    frmShow.Refresh()

                    ' Sends the HTML body, the recipient list, the company credentials, the
                    ' attachment path, the port and both flags. Its Boolean becomes the method's
                    ' return.
                    EnviaOrc = objAUX.EnviarEmail(sAssunto, sMsgText, lstEmails, drEmpresa("DSC_EMAIL"), drEmpresa("PWD_EMAIL"), drEmpresa("SMTP_EMAIL"), sAnexo, iporta, bSSL, (sSSL.ToUpper = "S"))

                    ' Closing here hides the alert once the send returns. The Finally block closes
                    ' it again in every path, including when it was never shown.
                    Auxiliares.Auxiliar.FechaShow(frmShow)
                End If

            Else

                bConfig = False
                EnviaOrc = True

            End If

        Catch ex As Exception
            ' Only the original message text is carried into the new exception, behind the "Erro
            ' EnviaEmail" line.
            Throw New Exception("Erro EnviaEmail" & vbCrLf & ex.Message)

        Finally
            ' Runs on success, early exit and exception alike, so the progress alert never stays
            ' open.
            Auxiliares.Auxiliar.FechaShow(frmShow)

        End Try

    End Function

End Class
