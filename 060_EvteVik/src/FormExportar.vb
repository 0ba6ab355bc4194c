' Writes export text files for a chosen period. Arquivos maps the chosen type to one or more
' queries, and F12 runs each one with the store code and the two dates. Each query's rows go to a
' file placed through dPastas or the folder box. The shared command gets its connection in
' FormExportar_Load, before F12 can use it.
Imports System.IO
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik

''' <summary>
''' Manutenção, Exportar: the store's file of the type picked (CloseUp, FEBRAFAR, IMS Health or
''' LinkedFarma) for the period asked on F12, from ClassExportar's queries. Each query gives one file
''' in the folder that the store's settings (FormSistema) give it, else in the folder typed on the
''' screen, one line per row with the columns in the query's order separated by ";", its result sets
''' one after the other.
''' </summary>
Public Class FormExportar
    ''' <summary>
    ''' One command and one reader serve every query of every export, and each query only replaces
    ''' CommandText.
    ''' </summary>
    Private _oComando As GenericCommand = New GenericCommand
    Private _oAdo As GenericSql = New GenericSql

    ''' <summary>The files of each type: the name each one takes and the query that fills it.</summary>
    Private Shared Function Arquivos(ByVal sTipo As String) As Dictionary(Of String, Func(Of String, String, String, String))
        Dim dArquivos As New Dictionary(Of String, Func(Of String, String, String, String))
        ' A type not listed here yields an empty dictionary, so F12 writes nothing and reports
        ' that there is no data.
        Select Case sTipo
            Case "CloseUp"
                dArquivos.Add("CLOSEUP", AddressOf ClassExportar.SelectCloseuP)
            Case "FEBRAFAR"
                dArquivos.Add("FEBRAFAR", AddressOf ClassExportar.SelectFEBRAFARV)
            Case "IMS Health"
                dArquivos.Add("IMS_PRODUTO", AddressOf ClassExportar.SelectIMSHEALTH)
                dArquivos.Add("IMS_CLIENTE", AddressOf ClassExportar.SelectIMSHEALTHC)
                dArquivos.Add("IMS_VENDA", AddressOf ClassExportar.SelectIMSHEALTHV)
                dArquivos.Add("IMS_ESTOQUE", AddressOf ClassExportar.SelectIMSHEALTHEST)
                dArquivos.Add("IMS_PEDIDO", AddressOf ClassExportar.SelectIMSHEALTHPE)
                dArquivos.Add("IMS_ENTRADA", AddressOf ClassExportar.SelectIMSHEALTHR)
            Case "LinkedFarma"
                dArquivos.Add("LINKEDFARMA", AddressOf ClassExportar.SelectLinkedFarma)
        End Select
        Return dArquivos
    End Function

    ''' <summary>The file's destination folder in the settings, as FormSistema saves them: section and key.</summary>
    Private Shared ReadOnly dPastas As New Dictionary(Of String, String()) From {
        {"FEBRAFAR", {"FEBRAFAR", "DIRETORIO DESTINO DO ARQUIVO GERADO"}},
        {"IMS_PRODUTO", {"IMSHEALTH", "Diretorio Arquivo Produto"}},
        {"IMS_CLIENTE", {"IMSHEALTH", "Diretorio Arquivo Cliente"}},
        {"IMS_VENDA", {"IMSHEALTH", "Diretorio Arquivo Venda"}},
        {"IMS_ESTOQUE", {"IMSHEALTH", "Diretorio Arquivo Estoque"}},
        {"IMS_PEDIDO", {"IMSHEALTH", "Diretorio Arquivo Pedido"}},
        {"IMS_ENTRADA", {"IMSHEALTH", "Diretorio Arquivo Entrada"}},
        {"LINKEDFARMA", {"LINKEDFARMA", "PATH"}}}

    Private Sub FormExportar_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            _oComando.Connection = GenericCommand.GenericConnection
            Me.Text = "Exportar Arquivos (" & ProPublicas.sCodLoja & ")"
            TipoComboBox.Items.AddRange({"CloseUp", "FEBRAFAR", "IMS Health", "LinkedFarma"})
            TipoComboBox.SelectedIndex = 0
            ' The folder box starts as the process's current directory, which is the fallback for
            ' any file whose settings give no folder.
            PastaTextBox.Text = CurDir()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormExportar_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim oPeriodo As New FormDat002
        Dim lGerados As New List(Of String)
        Try
            oPeriodo.ShowDialog(Me)
            ' _bF9 set on the period dialog means it was cancelled, so no query runs.
            If oPeriodo._bF9 Then Exit Sub
            For Each oArquivo As KeyValuePair(Of String, Func(Of String, String, String, String)) In Arquivos(TipoComboBox.Text)
                Dim dsDados As New DataSet
                Dim lLinhas As New List(Of String)
                ' Each query function takes the store code, start date and end date in that order
                ' and returns the SQL text that becomes the command.
                _oComando.CommandText = oArquivo.Value(ProPublicas.sCodLoja, oPeriodo.sDtInicio, oPeriodo.sDtFinal)
                _oAdo.GenericReadSql(dsDados, _oComando, "Exportar", Nothing, False)
                For Each dtDados As DataTable In dsDados.Tables
                    For Each drDados As DataRow In dtDados.Rows
                        ' Each value becomes text and is trimmed, then the values are joined with
                        ' ';'. A row of 12, ' ABC ' and DBNull becomes '12;ABC;', since DBNull
                        ' gives an empty string.
                        lLinhas.Add(String.Join(";", drDados.ItemArray.Select(Function(o) o.ToString.Trim)))
                    Next
                Next
                ' A query with no rows writes no file, while files of the same type that have rows
                ' are still written.
                If lLinhas.Count > 0 Then
                    Dim sPasta As String = String.Empty
                    ' Only keys in dPastas read a setting, so the CLOSEUP file always goes to the
                    ' folder typed on screen.
                    If dPastas.ContainsKey(oArquivo.Key) Then ProPublicas.Configuracao(Me, dPastas(oArquivo.Key)(0), dPastas(oArquivo.Key)(1), sPasta, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, ProPublicas.sCodLoja)
                    ' An empty result, from a missing key or an unset setting, falls back to the
                    ' folder box.
                    If sPasta = String.Empty Then sPasta = PastaTextBox.Text
                    ' The name joins key, store code and both dates with '_'. Key IMS_VENDA and
                    ' store 01 give IMS_VENDA_01_<start>_<end>.txt, with the dates as FormDat002
                    ' returns them.
                    lGerados.Add(Path.Combine(sPasta, oArquivo.Key & "_" & ProPublicas.sCodLoja & "_" & oPeriodo.sDtInicio & "_" & oPeriodo.sDtFinal & ".txt"))
                    ' WriteAllLines replaces any file already at that path. An exception ends the
                    ' loop, keeping the files already written but showing only the error.
                    File.WriteAllLines(lGerados.Last, lLinhas)
                End If
            Next
            If lGerados.Count = 0 Then
                MessageBox.Show(Me, "Não Há Dados Para Exportação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(Me, "Arquivo Gerado:" & vbNewLine & String.Join(vbNewLine, lGerados), "Exportar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub

    Private Sub FormExportar_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyValue
            Case Keys.F9
                Call F9Button_Click(sender, New EventArgs())
            Case Keys.F12
                Call F12Button_Click(sender, New EventArgs())
        End Select
    End Sub

End Class
