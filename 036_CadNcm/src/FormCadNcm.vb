' Loads NCM, CEST and product-group assignments from spreadsheets into the database on a
' background thread started when the form opens. Load checks the connection, obtains a
' semicolon-separated workbook list, confirms every file exists and then starts Cadastrar.
' Cadastrar reads each workbook, turns rows into SQL via ClassComando.AtualizaProd and executes it
' in batches. All UI updates go through GravaMsg, and the worker always ends by asking it to close
' the form.
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik
Imports System.Data.OleDb

Public Class FormCadNcm

  ''' <summary>
  ''' Matches GravaMsg so it can re-invoke itself on the UI thread.
  ''' </summary>
  Public Delegate Sub _msg(ByVal sMesnagem As String, ByVal bError As Boolean, ByVal bSair As Boolean)

  ''' <summary>
  ''' Load hands its Connection to VerDadosInicial, and Cadastrar later executes through it.
  ''' </summary>
  Private _oCommand As New Conexao.GenericCommand
  Private _oAdo As New Conexao.ADOSeven.GenericSql
  ''' <summary>
  ''' Semicolon-separated workbook paths; Load sets the default and passes it to objINI.VarIni
  ''' before checking the files.
  ''' </summary>
  Private _sPath As String = New String(String.Empty)
  Private _sPath2 As String = New String(String.Empty)


  Private _thCadastra As New Threading.Thread(AddressOf Cadastrar)

  ''' <summary>
  ''' Positions by index, not name, so the sheet's columns must keep this order; index 4 is read
  ''' only when the sheet has at least five columns.
  ''' </summary>
  Public Enum colunas
    COD_PRODUTO = 0
    DSC_PRODUTO = 1
    DSC_CLASSIFICACAO = 2
    DSC_CEST = 3
    COD_GRUPO_PRODUTO = 4
  End Enum

  Private Sub Cadastrar()

    Dim sPath As String = New String(String.Empty)
    Dim sDirName As String = New String(String.Empty)
    Dim sSql As String = New String(String.Empty)
    Dim sNovoCod As String = New String(String.Empty)
    Dim sMaxLinhaUpdate As String = New String(String.Empty)
    Dim sGrpProd As String = New String(String.Empty)

    Dim dtExcel As New DataTable()
    Dim sb As New Text.StringBuilder
    Dim bInicio As Boolean = True


    Try

      objAUX.AjeitaPath(_sPath, ";")
      ' Batch size; the loop converts it to 30 on every row.
      sMaxLinhaUpdate = "30"

      For n As Integer = 0 To objSTR.Occurs(_sPath, ";") - 1
        sPath = objSTR.RetString(_sPath, ";", n + 1)

        sDirName = IO.Path.GetDirectoryName(sPath)

        ' A bare file name is resolved against the current directory.
        If sDirName = String.Empty Then sPath = CurDir() & "\" & sPath

          ' The sheet PLANILHA1 is read through ExcelDataReader: its first row names the columns.
          dtExcel = New DataTable()
          Using oLeitor = ExcelDataReader.ExcelReaderFactory.CreateReader(IO.File.OpenRead(sPath))
            Do
              If oLeitor.Name.ToUpper = "PLANILHA1" AndAlso oLeitor.Read() Then
                ' A Nothing header becomes an empty name, which DataTable renames automatically;
                ' repeated header names make Columns.Add throw.
                For c As Integer = 0 To oLeitor.FieldCount - 1 : dtExcel.Columns.Add("" & oLeitor.GetValue(c)) : Next
                While oLeitor.Read() : dtExcel.Rows.Add(Enumerable.Range(0, dtExcel.Columns.Count).Select(Function(c) oLeitor.GetValue(c)).ToArray()) : End While
              End If
            Loop While oLeitor.NextResult()
          End Using
          ' Rows without a barcode are dropped; a missing sheet or column fails here.
          dtExcel = New DataView(dtExcel, "[CODIGO DE BARRAS] IS NOT NULL", "DESCRICAO", DataViewRowState.CurrentRows).ToTable()

          ' The surviving rows are ordered by DESCRICAO, so statements are generated in that
          ' order.
          If dtExcel.Rows.Count > 0 Then

            For i As Integer = 0 To dtExcel.Rows.Count - 1

              GravaMsg("Verificando Dados " & (i + 1), False, False)

              With dtExcel.Rows(i)

                If dtExcel.Columns.Count >= 5 Then
                  ' Example: "+" gives PO, "-" gives NE and "0" gives OU. Anything else leaves the
                  ' group empty, so AtualizaProd omits the group update.
                  Select Case .Item(colunas.COD_GRUPO_PRODUTO).ToString.ToUpper
                    Case "P", "PO", "+" : sGrpProd = "PO"
                    Case "N", "NE", "-" : sGrpProd = "NE"
                    Case "0", "OU" : sGrpProd = "OU"
                    Case Else : sGrpProd = String.Empty
                  End Select
                End If

                ' A row with no code or NCM adds no SQL but still counts toward the batch
                ' position.
                If .Item(colunas.COD_PRODUTO).ToString <> String.Empty AndAlso
                   .Item(colunas.DSC_CLASSIFICACAO).ToString <> String.Empty Then
                  sb.AppendLine(ClassComando.AtualizaProd(.Item(colunas.COD_PRODUTO).ToString, .Item(colunas.DSC_CLASSIFICACAO).ToString, .Item(colunas.DSC_CEST).ToString, sGrpProd, bInicio))
                End If

                ' Sends the batch at each nonzero multiple of 30, so the first batch holds rows 0
                ' to 30. On failure, sb and bInicio are kept and the same statements are resent
                ' with the next batch.
                If i > 0 AndAlso i Mod Convert.ToInt32(sMaxLinhaUpdate) = 0 Then

                  _oCommand.CommandText = sb.ToString()

                  GravaMsg("Gravando Dados " & (i + 1), False, False)

                  If _oAdo.GenericExecSqlNonQuery(_oCommand, True, False, True, True) Then
                    sb.Clear()
                    bInicio = True
                  Else
                    Continue For
                  End If

                End If

              End With

            Next

            ' Sends any rows left after the last multiple of 30.
            If sb.Length > 0 Then
              _oCommand.CommandText = sb.ToString()
              GravaMsg("Gravando Dados " & dtExcel.Rows.Count, False, False)
              If _oAdo.GenericExecSqlNonQuery(_oCommand, True, False, True, True) Then
                sb.Clear()
                bInicio = True
              End If
            End If

          End If

      Next

    Catch ex As Exception
      ' Any exception stops the remaining files and is shown as an error dialog.
      GravaMsg("Erro Cadastrar" & ControlChars.NewLine & ex.Message, True, False)
    Finally
      ' Runs on success and on error alike, closing the form through the UI thread.
      GravaMsg("Finalizado!", False, True)
    End Try

  End Sub

  Private Sub FormCadNcm_Load(sender As Object, e As EventArgs) Handles Me.Load

    Dim oServer As Conexao.Util.Server = Nothing

    Dim bExist As Boolean
    Dim sDirName As String = New String(String.Empty)
    Dim sFile As String = New String(String.Empty)
    Dim sPath As String = New String(String.Empty)

    Try
      bExist = False

      ' Default list, used unless objINI.VarIni supplies another.
      _sPath = CurDir() & "\SULMED.XLSX;" & CurDir() & "\MEDSUL.XLSX"

      InfoLabel.Text = "Verificando Conexão!"

      If VerDadosInicial(Me, oServer, _oCommand.Connection, False, False, sCodLoja, True, True, False, Auxiliar.TipoConexao.Online) Then

        objINI.VarIni("CadastraNcm", "Path", _sPath, CurDir() & "\online.ini", "RW")

        If _sPath <> String.Empty Then
          ' The first missing file ends the check with bExist False; an empty list also leaves it
          ' False.
          If objSTR.Occurs(_sPath, ";") > 0 Then
            For i As Integer = 0 To objSTR.Occurs(_sPath, ";") - 1
              sFile = objSTR.RetString(_sPath, ";", i + 1)
              sDirName = IO.Path.GetDirectoryName(sFile)
              If sDirName = String.Empty Then sFile = CurDir() & "\" & sFile
              bExist = IO.File.Exists(sFile)
              If Not bExist Then Exit For
            Next
          Else
            sDirName = IO.Path.GetDirectoryName(_sPath)
            ' A single path has no separator, so it is checked on its own and made absolute in
            ' place.
            If sDirName = String.Empty Then _sPath = CurDir() & "\" & _sPath
            bExist = IO.File.Exists(_sPath)
          End If
        End If

        ' Any missing file shows the whole list and closes the form. Otherwise a fresh background
        ' thread runs Cadastrar, so it does not keep the process alive.
        If Not bExist Then
          MessageBox.Show(Me, "Não Foi Possível Encontrar o Arquivo:" & ControlChars.NewLine & _sPath, _
                             "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
          Sair()
        Else
          _thCadastra = New Threading.Thread(AddressOf Cadastrar)
          _thCadastra.IsBackground = True
          _thCadastra.Start()
        End If

      Else
        MessageBox.Show(Me, "Não Foi Possível Conectar a Base Online!", _
                           "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Sair()
      End If

    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, _
                    "Erro FormCadNcm_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

#Region "Métodos de Acesso ao Formulario"

  ''' <summary>
  ''' Called from the worker, it calls itself again through Invoke on the UI thread and waits.
  ''' There, bErro shows a dialog and ignores bSair; otherwise bSair closes the form, or else the
  ''' label is updated and DoEvents repaints it. Exceptions are caught here.
  ''' </summary>
  Public Sub GravaMsg(sTexto As String, bErro As Boolean, bSair As Boolean)
    Dim objMsg As _msg = Nothing
    Try
      If Me.InvokeRequired Then
        objMsg = New _msg(AddressOf GravaMsg)
        Me.Invoke(objMsg, New Object() {sTexto, bErro, bSair})
      Else
        If bErro Then
          MessageBox.Show(Me, sTexto, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
          If Not bSair Then
            InfoLabel.Text = sTexto
            Application.DoEvents()
          Else
            Sair()
          End If
        End If
      End If
    Catch ex As Threading.ThreadAbortException

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Wraps any error from Close in a new exception prefixed with "Erro Sair".
  ''' </summary>
  Private Sub Sair()
    Try
      Close()
    Catch ex As Exception
      Throw New Exception("Erro Sair" & ControlChars.NewLine & ex.Message)
    End Try
  End Sub
#End Region

End Class
