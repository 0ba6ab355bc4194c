' Code-behind for a purchase-order form. On load it ties the shared command object `_oComando` to
' the shared connection, loads the store row and the orders, and opens the current order when one
' is set. `Formata` turns one raw value into an aligned, padded field, with separate rules for
' date, decimal, hour and text values. `InsertPedido` writes an order header from rows of
' shortages, reads the header back, then sends all item inserts as one batch. Every method
' replaces `_oComando`'s CommandText and Parameters, so no command state carries over between
' calls.
Imports System.Data.SqlClient
Imports Almevik
Imports Almevik.ProPublicas
Imports Almevik.Produtos
Imports Almevik.Compras
Imports Auxiliares.Publicas
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms
Imports Conexao

Partial Public Class FormCom002
  Inherits System.Windows.Forms.Form

  Private Sub FormCom002_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Try
      ' The connection must be set before `Loja` and `CarregaPedido`, because both run queries
      ' through `_oComando`.
      _oComando.Connection = GenericCommand.GenericConnection
      Call Desenhar()
      Call Loja()
      Call LimpaGrid()
      Call CarregaPedido()
      ' When an order number is already known, the F12 handler is called directly, with a new
      ' empty EventArgs, as if the key had been pressed.
      If _sNroPedido <> String.Empty Then F12Button_Click(sender, New System.EventArgs)
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Erro FormCom002_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  Private Sub FormCom002_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    Try
      Visible = True
      objAUX.WinTop000(CInt(Me.Handle))
      WindowState = FormWindowState.Normal
      StartPosition = FormStartPosition.CenterScreen
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Erro FormCom002_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Builds one field by value type. "A" is a date, "D" a decimal, "H" an hour, and any other value
  ''' is text. The result is then aligned to `iTamanho` with `sComplemento` and trimmed if `sEspaco`
  ''' is "S". `iInicio` is used with `Mid`, so it counts from 1.
  ''' </summary>
  Public Function Formata(iInicio As Integer, iFinal As Integer, iTamanho As Integer, sComplemento As String, sAlinha As String, iCasas As Integer, sTipo As String, sSeparador As String, sDescricao As String, sConteudo As String, sEspaco As String) As String
    Dim sRetorno As String
    Dim iTamanhoComp As Integer = 1
    Try
      sRetorno = String.Empty
      ' Date formats read `sConteudo` by position: characters 0–3 are the year, 4–5 the month and
      ' 6–7 the day. Two-digit years come from characters 2–3. A format not listed leaves the
      ' result empty before padding.
      If sTipo = "A" Then ' Se Tipo Data
        Select Case sDescricao.ToUpper
          Case "DDMMAAAA"
            sRetorno = sConteudo.Substring(6, 2) + sConteudo.Substring(4, 2) + sConteudo.Substring(0, 4)
          Case "AAAAMMDD"
            sRetorno = sConteudo.Substring(0, 4) + sConteudo.Substring(4, 2) + sConteudo.Substring(6, 2)
          Case "DD/MM/AAAA"
            sRetorno = sConteudo.Substring(6, 2) + "/" + sConteudo.Substring(4, 2) + "/" + sConteudo.Substring(0, 4)
          Case "DDMMAA"
            sRetorno = sConteudo.Substring(6, 2) + sConteudo.Substring(4, 2) + sConteudo.Substring(2, 2)
          Case "DD/MM/AA"
            sRetorno = sConteudo.Substring(6, 2) + "/" + sConteudo.Substring(4, 2) + "/" + sConteudo.Substring(2, 2)
          Case "MMAAAA"
            sRetorno = sConteudo.Substring(4, 2) + sConteudo.Substring(0, 4)
          Case "AAAAMM"
            sRetorno = sConteudo.Substring(0, 4) + sConteudo.Substring(4, 2)
          Case "MM/AAAA"
            sRetorno = sConteudo.Substring(4, 2) + "/" + sConteudo.Substring(0, 4)
          Case "MMAA"
            sRetorno = sConteudo.Substring(4, 2) + sConteudo.Substring(2, 2)
          Case "MM/AA"
            sRetorno = sConteudo.Substring(4, 2) + "/" + sConteudo.Substring(2, 2)
          Case "DDMM"
            sRetorno = sConteudo.Substring(6, 2) + sConteudo.Substring(4, 2)
          Case "DD/MM"
            sRetorno = sConteudo.Substring(6, 2) + "/" + sConteudo.Substring(4, 2)
        End Select
      ElseIf sTipo = "D" Then ' Se Tipo Decimal
        ' The whole value is used when it is no longer than the size or the start, or shorter than
        ' the end. Otherwise `iTamanho` characters are cut from `iInicio`.
        If sConteudo.Length <= iTamanho OrElse sConteudo.Length <= iInicio OrElse sConteudo.Length < iFinal Then
          If iCasas = 0 Then
            ' Convert.ToInt32 on a decimal rounds to the nearest whole number, with ties going to
            ' even. The integer is then stored back into the string.
            sRetorno = Convert.ToInt32(Convert.ToDecimal(sConteudo))
          Else
            sRetorno = sConteudo
          End If
        Else
          sRetorno = Mid(sConteudo, iInicio, iTamanho)
          If iCasas = 0 Then sRetorno = Convert.ToInt32(Convert.ToDecimal(sRetorno))
          ' A slice shorter than the field is left-filled with spaces here. Alignment further down
          ' may pad it again.
          If sRetorno.Length < iTamanho Then sRetorno = objSTR.PadL(sRetorno, iTamanho, " "c)
        End If
        ' Divides by 10^`iCasas` to place implied decimals. For example, "12345" with `iCasas` 2
        ' gives 12345 / 100 = 123.45. ToString uses the current culture's decimal separator.
        If iCasas > 0 Then
          For i As Integer = 0 To iCasas - 1
            iTamanhoComp *= 10
          Next
          Dim decValor As Decimal = Convert.ToDecimal(sRetorno) / iTamanhoComp
          sRetorno = decValor.ToString()
        Else
          ' With no decimals wanted, anything from the first comma, or else the first dot, onward
          ' is dropped.
          If sRetorno.IndexOf(",") >= 0 Then
            sRetorno = sRetorno.Substring(0, sRetorno.IndexOf(","))
          ElseIf sRetorno.IndexOf(".") >= 0 Then
            sRetorno = sRetorno.Substring(0, sRetorno.IndexOf("."))
          End If
        End If
        ' "N" removes commas and "P" turns commas into dots. Any other code keeps the separator
        ' that ToString produced.
        Select Case sSeparador
          Case "N"
            sRetorno = sRetorno.Replace(",", "")
          Case "P"
            sRetorno = sRetorno.Replace(",", ".")
        End Select
      ElseIf sTipo = "H" Then ' Se Hora
        ' The time is read starting at character 9 of `sConteudo`, after an 8-character date and
        ' one separator. For example, the 8 characters there are "HH:MM:SS". The compact forms
        ' strip the colons, so "HHMMSSMM" keeps 11 characters minus 3 colons, which is 8 digits.
        Select Case sDescricao.ToUpper
          Case "HH:MM:SS:MM"
            sRetorno = sConteudo.Substring(9, 8) + ":00"
          Case "HH:MM:SS"
            sRetorno = sConteudo.Substring(9, 8)
          Case "HH:MM"
            sRetorno = sConteudo.Substring(9, 5)
          Case "HHMMSSMM"
            sRetorno = sConteudo.Substring(9, 11).Replace(":", "")
          Case "HHMMSS"
            sRetorno = sConteudo.Substring(9, 8).Replace(":", "")
          Case "HHMM"
            sRetorno = sConteudo.Substring(9, 5).Replace(":", "")
        End Select
      Else
        ' Text follows the same length test as decimals, but compares the end with `<=`. A short
        ' value is kept whole, otherwise only its first `iTamanho` characters are kept.
        If sConteudo.Length <= iTamanho OrElse sConteudo.Length <= iInicio OrElse sConteudo.Length <= iFinal Then
          Try
            If sConteudo.Length <= iTamanho Then
              sRetorno = sConteudo
            Else
              sRetorno = Mid(sConteudo, 1, iTamanho)
            End If
          Catch ex As Exception
            sRetorno = sConteudo
          End Try
        Else
          sRetorno = Mid(sConteudo, iInicio, iTamanho)
        End If
      End If
      ' An empty fill falls back to a space, so CChar always receives a character.
      If sComplemento = String.Empty Then sComplemento = " "
      ' "C", "D" and "E" select `objSTR.PadC`, `PadR` and `PadL`. Any other code leaves the value
      ' unpadded.
      Select Case sAlinha
        Case "C"
          sRetorno = objSTR.PadC(sRetorno, iTamanho, CChar(sComplemento))
        Case "D"
          sRetorno = objSTR.PadR(sRetorno, iTamanho, CChar(sComplemento))
        Case "E"
          sRetorno = objSTR.PadL(sRetorno, iTamanho, CChar(sComplemento))
      End Select
      ' Trimming removes the padding just added, so the result can be shorter than `iTamanho`.
      If sEspaco.ToUpper = "S" Then
        sRetorno = sRetorno.Trim
      End If

    Catch ex As Exception
      sRetorno = String.Empty
      ' Every failure, such as a `Substring` on a value that is too short, reaches the caller as a
      ' new exception prefixed "Erro Formata". The empty assignment before it is never returned.
      Throw New Exception("Erro Formata" + vbCrLf + ex.Message)
    End Try
    Return sRetorno
  End Function

  ''' <summary>
  ''' Returns False only when dtFalta is empty, no order number is read, or the header insert fails. With rows present it
  ''' returns True even when the totals are zero and nothing is written.
  ''' </summary>
  Private Function InsertPedido(dtFalta As DataTable, sCodLoja As String) As Boolean
    Dim decTotalLiquido, decTotalBruto, decTotalTemp As Decimal
    Dim dtPedidoNovo As New DataTable
    Dim bNewPedido As Boolean
    Dim sPedidoPed As String

    Dim drPedidoInsert As DataRow = Nothing
    Dim dtHoje As DateTime
    Try
      InsertPedido = False
      bNewPedido = False
      dtHoje = Util.PegaData()
      If dtFalta.Rows.Count > 0 Then
        sPedidoPed = String.Empty
        InsertPedido = True
        ' The next order number is read for this store and manufacturer. A successful read with no
        ' rows gives 1.
        _oComando.CommandText = StringConexao.NextPed
        _oComando.Parameters.Clear()
        _oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)
        _oComando.Parameters.AddWithValue("@CODRELACIONA", _drFabricante("COD_FABRICANTE"))
        If _oAdo.GenericReadSql(dtPedidoNovo, _oComando, "Pedido", Nothing, True) AndAlso sPedidoPed = String.Empty Then
          If dtPedidoNovo.Rows.Count > 0 Then
            sPedidoPed = dtPedidoNovo.Rows(0)("NRO_PEDIDO")
          Else
            sPedidoPed = 1
          End If
        End If
        ' A failed read leaves no number, so nothing is written.
        If sPedidoPed = String.Empty Then Return False
        _oComando.CommandText = StringConexao.InsertPedido

        ' The total is the sum of VALOR_COMPRA × QTD_PEDIDO. `Val` reads the leading number and
        ' gives 0 for text. For example, rows 10.5×3 and 4×2 give 39.5. Gross and net are equal
        ' because no discounts are applied.
        For i As Integer = 0 To dtFalta.Rows.Count - 1
          decTotalTemp = Val(dtFalta.Rows(i)("VALOR_COMPRA"))
          decTotalTemp = decTotalTemp * Val(dtFalta.Rows(i)("QTD_PEDIDO"))
          decTotalBruto += decTotalTemp
          decTotalLiquido += decTotalTemp
        Next
        If decTotalBruto > 0 AndAlso decTotalLiquido > 0 Then
          With _oComando.Parameters
            .Clear()
            .AddWithValue("@NROPEDIDO", sPedidoPed)
            .AddWithValue("@CODRELACIONA", _drFabricante("cod_fabricante"))
            .AddWithValue("@CODUSER", sUser)
            .AddWithValue("@DTAEMISSAO", _oData.DToS(dtHoje))
            .AddWithValue("@DSCCABECARIO", "FALTAS/COMUNICAÇÃO")
            .AddWithValue("@DTAENTREGA", DBNull.Value)
            .AddWithValue("@FLAGTAB", "G")
            .AddWithValue("@STATUSPEDIDO", "G")
            .AddWithValue("@PERDESF", 0)
            .AddWithValue("@PERDES1", 0)
            .AddWithValue("@PERDES2", 0)
            .AddWithValue("@PERDES3", 0)
            .AddWithValue("@VLRFRETE", 0)
            .AddWithValue("@VLRRETIDO", 0)
            .AddWithValue("@VLROUTROS", 0)
            .AddWithValue("@VLRSUBSTITUICAO", 0)
            .AddWithValue("@VLRBRUTO", decTotalBruto)
            .AddWithValue("@VLRLIQUIDO", decTotalLiquido)
            .AddWithValue("@VLRIPI", 0)
            .AddWithValue("@VLRREPASSE", 0)
            .AddWithValue("@VLRDESF", 0)
            .AddWithValue("@VLRDES1", 0)
            .AddWithValue("@VLRDES2", 0)
            .AddWithValue("@VLRDES3", 0)
            .AddWithValue("@FLAGPEDIDO", "G")
            .AddWithValue("@CODLOJA", sCodLoja)
            .AddWithValue("@FLAGRELACIONA", "F")
            .AddWithValue("@DTAPRAZOENTREGA", DBNull.Value)
          End With
          If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
            InsertPedido = False
          Else
            ' The header is read back by manufacturer, flag "F", store and the new number, to
            ' obtain the IDE_PEDIDO and STATUS_PEDIDO that the item rows need.
            _oComando.CommandText = StringConexao.Pedido(_drFabricante("COD_FABRICANTE"), "F", sCodLoja, String.Empty, False)
            _oComando.CommandText += " AND NRO_PEDIDO = '" & sPedidoPed & "' "
            dtPedidoNovo = New DataTable
            If _oAdo.GenericReadSql(dtPedidoNovo, _oComando, "Pedido", Nothing, True) Then
              If dtPedidoNovo.Rows.Count > 0 Then
                drPedidoInsert = dtPedidoNovo.Rows(0)
              End If
            End If
            If drPedidoInsert IsNot Nothing Then
              _oComando.CommandText = String.Empty
              ' Item inserts are concatenated into a single command text, with the row index `i`
              ' passed as each item's sequence, and run in one call.
              For i As Integer = 0 To (dtFalta.Rows.Count - 1)
                With dtFalta.Rows(i)
                  _oComando.CommandText += CommandComunicacao.InsertPedidoProduto(.Item("COD_PRODUTO"), .Item("DSC_PRODUTO"), i, drPedidoInsert("IDE_PEDIDO"), drPedidoInsert("STATUS_PEDIDO"), drPedidoInsert("NRO_PEDIDO"), sCodLoja, "1102", 0, Val(.Item("QTA_EMBALAGEM")), Val(.Item("QTD_PEDIDO")), Val(.Item("QTD_PEDIDO")), 0, 0, 0, Val(.Item("VALOR_COMPRA")))
                End With
              Next
              ' If the item batch fails, the header is deleted through `GenericReadSql`. The
              ' function still returns True in that case.
              If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                _oComando.CommandText = CommandComunicacao.Delete_Pedido(CInt(drPedidoInsert("IDE_PEDIDO")))
                _oAdo.GenericReadSql(dtPedidoNovo, _oComando, "Pedido", Nothing, True)
              End If
            End If
          End If
        End If
      End If
    Catch ex As SqlException
      ' Database and other errors are rethrown unchanged, so the caller decides how to report
      ' them.
      Throw ex
    Catch ex As Exception
      Throw ex
    End Try
    Return InsertPedido
  End Function

  ''' <summary>
  ''' After clearing, `Refresh` and `DoEvents` let the grid repaint at once, before the slower
  ''' loading that follows in `Load`.
  ''' </summary>
  Private Sub LimpaGrid()
    Try
      If PedidosDataGridView.RowCount > 0 Then _
        PedidosDataGridView.Rows.Clear()
      PedidosDataGridView.Refresh()
      Application.DoEvents()
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Loads the first matching row for `sCodLoja` into `_drLoja`. Errors are swallowed, and
  ''' `_drLoja` keeps its old value when no row comes back.
  ''' </summary>
  Private Sub Loja()
    Dim dtRetorno As New DataTable
    Try
      _oComando.CommandText = CommandComunicacao.DadosLojas("A")
      With _oComando.Parameters
        .Clear()
        .AddWithValue("@CODLOJA", sCodLoja)
      End With
      If _oAdo.GenericReadSql(dtRetorno, _oComando, "Pedido", Nothing, True) AndAlso dtRetorno.Rows.Count > 0 Then
        _drLoja = dtRetorno.Rows(0)
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Toggles the SEL check box, either on the current row or on every row. `CBool` of an empty cell
  ''' is False, so an unset cell becomes checked.
  ''' </summary>
  Private Sub Marcar(bTodos As Boolean)
    Dim iLinha As Integer = -1
    Dim bAtual As Boolean = False
    Try
      If PedidosDataGridView.Rows.Count <= 0 Then Return
      If bTodos Then
        iLinha = 0
        ' Every row takes the opposite of the first row's value, so mixed selections become
        ' uniform. For example, if the first row is checked, all rows end unchecked.
        bAtual = CBool(PedidosDataGridView.Rows(0).Cells("SEL").Value)
        For i As Integer = 0 To PedidosDataGridView.Rows.Count - 1
          PedidosDataGridView.Rows(i).Cells("SEL").Value = Not bAtual
        Next
      Else
        ' With no current row this throws, and the error is shown in the message box below.
        iLinha = PedidosDataGridView.CurrentRow.Index
        bAtual = CBool(PedidosDataGridView.Rows(iLinha).Cells("SEL").Value)
        PedidosDataGridView.Rows(iLinha).Cells("SEL").Value = Not bAtual
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Erro Marcar", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

End Class
