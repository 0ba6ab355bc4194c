Imports System.Globalization
Imports System.IO
Imports Auxiliares.Publicas

Partial Public Class FormPre001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the records sTpReg of the supplier's file by the layout dtCampos: the header ("C") from
    ''' its line QTA_REGISTRO, the items ("P") from that line on. Without bVisualiza the rows go into
    ''' dtRegistro, and a promotion's header gives its code. With it they are shown in FormVisualiza
    ''' beside the store's prices (a promotion's items at the discount CalcPromo gives them), and the
    ''' rows picked there are applied: new prices with bPreco, else the promotion.
    ''' </summary>
    Private Function PreencheTable(ByVal dtCampos As DataTable, ByVal sArquivo As String, ByVal sTpReg As String, ByRef dtRegistro As DataTable,
                                   Optional ByVal bVisualiza As Boolean = False, Optional ByVal bPreco As Boolean = False) As Boolean
        Dim drCampos() As DataRow = dtCampos.Select("FLAG_REGISTRO='" & sTpReg & "'")
        Dim dtLido As New DataTable
        Dim dtAtivo As New DataTable
        Dim dtInativo As New DataTable
        Dim iLinha As Integer = 0
        Try
            AdicionaColunas(dtRegistro, dtLido)
            For Each sLinha As String In File.ReadAllLines(sArquivo, System.Text.Encoding.Default)
                iLinha += 1
                If sLinha.Trim = String.Empty OrElse iLinha < CInt(drCampos(0)("QTA_REGISTRO")) Then Continue For
                Dim drLido As DataRow = dtLido.Rows.Add()
                For Each drCampo As DataRow In drCampos
                    drLido(drCampo("DSC_CAMPO_TABELA").ToString) = LeCampo(drCampo, sLinha, bPreco)
                Next
                If sTpReg = "C" Then Exit For
            Next

            If Not bVisualiza Then
                For Each drLido As DataRow In dtLido.Rows
                    dtRegistro.Rows.Add(drLido.ItemArray)
                Next
                If sTpReg = "C" AndAlso dtRegistro.Columns.Contains("COD_PROMOCAO") AndAlso dtRegistro.Rows.Count > 0 Then _sCodPromo = dtRegistro.Rows(0)("COD_PROMOCAO").ToString.Trim
                Return True
            End If

            ' The preview shows the product's name and registered prices; FIXA tells MontaPreco
            ' whether the margin stays (the answer to "Fixa Margem", else the product's own).
            For Each sColuna As String In {"DSC_PRODUTO", "VALOR_VENDA", "CADASTRO_VENDA", "CADASTRO_COMPRA", "FIXA"}
                If Not dtLido.Columns.Contains(sColuna) Then
                    dtLido.Columns.Add(New DataColumn(sColuna) With {.DefaultValue = String.Empty})
                    dtRegistro.Columns.Add(sColuna)
                End If
            Next
            AdicionaColunas(dtLido, dtAtivo)
            AdicionaColunas(dtLido, dtInativo)
            For i As Integer = 0 To dtLido.Rows.Count - 1
                Dim drLido As DataRow = dtLido.Rows(i)
                Dim drProd() As DataRow = _dtProdutos.Select("COD_PRODUTO = '" & drLido("COD_PRODUTO").ToString.Replace("'", "''") & "'")
                If drProd.Length > 0 Then
                    If drLido("DSC_PRODUTO").ToString = String.Empty Then drLido("DSC_PRODUTO") = drProd(0)("DSC_PRODUTO")
                    drLido("CADASTRO_VENDA") = drProd(0)("VALOR_VENDA")
                    drLido("CADASTRO_COMPRA") = drProd(0)("VALOR_COMPRA")
                End If
                drLido("FIXA") = If(_sFixa <> String.Empty, _sFixa, If(drProd.Length > 0, drProd(0)("FLG_MARGEM").ToString, "N"))
                If Not bPreco Then
                    If drProd.Length > 0 Then CalcPromo(drProd, dtAtivo, dtLido, i, If(_bRenvotra, "P", "F"))
                ElseIf dtLido.Columns.Contains("STATUS_PRODUTO") AndAlso drLido("STATUS_PRODUTO").ToString = "E" Then
                    dtInativo.ImportRow(drLido)
                Else
                    dtAtivo.ImportRow(drLido)
                End If
            Next

            ' A price file that brings no price only moves its products to another group.
            Visualizar(dtCampos, dtRegistro, dtAtivo, dtInativo, bPreco, sTpReg,
                       bPreco AndAlso dtRegistro.Columns.Contains("COD_GRUPO_PRODUTO") AndAlso
                       Not drCampos.Any(Function(dr) dr("DSC_CAMPO_TABELA").ToString.StartsWith("VALOR_")), _sTipo)
            Return True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' One field of a line: the text at its start and length (several, listed with ";", are
    ''' joined), numbers read as FLAG_DECIMAL writes them ("N" implied QTA_CASAS decimals, else
    ''' with their point or comma); a field with no position takes its fill value FLAG_COMPLETAR.
    ''' </summary>
    Private Function LeCampo(ByVal drCampo As DataRow, ByVal sLinha As String, ByVal bPreco As Boolean) As String
        Dim aInicio() As String = drCampo("NUM_INICIO").ToString.Split(";"c)
        Dim aTamanho() As String = drCampo("NUM_TAMANHO").ToString.Split(";"c)
        Dim sCampo As String = String.Empty
        Dim sCompletar As String = drCampo("FLAG_COMPLETAR").ToString

        If aInicio(0).Trim = String.Empty Then Return sCompletar
        For k As Integer = 0 To aInicio.Length - 1
            If aInicio(k).Trim <> String.Empty Then sCampo &= sLinha.Substring(CInt(aInicio(k)), CInt(aTamanho(k))).Trim & " "
        Next
        sCampo = sCampo.Trim

        If drCampo("FLAG_TIPO").ToString = "D" OrElse drCampo("FLAG_TIPO").ToString = "N" Then
            If drCampo("FLAG_DECIMAL").ToString.ToUpper = "V" OrElse drCampo("FLAG_DECIMAL").ToString.ToUpper = "P" Then
                Return Decimal.Parse(sCampo.Replace(",", "."), CultureInfo.InvariantCulture).ToString
            End If
            Return (Decimal.Parse(sCampo, CultureInfo.InvariantCulture) / CDec(10 ^ CInt(drCampo("QTA_CASAS")))).ToString
        End If

        sCampo = sCampo.Replace("'", "")
        If sCompletar = String.Empty Then sCompletar = " "
        Select Case drCampo("FLAG_ALINHAR").ToString
            Case "C"
                sCampo = objSTR.PadC(sCampo, CInt(drCampo("QTA_CAMPO")), sCompletar(0))
            Case "D"
                If Not bPreco Then sCampo = objSTR.PadR(sCampo, CInt(drCampo("QTA_CAMPO")), sCompletar(0))
            Case "E"
                If Not bPreco Then sCampo = objSTR.PadL(sCampo, CInt(drCampo("QTA_CAMPO")), sCompletar(0))
        End Select
        Return sCampo.Trim
    End Function

End Class
