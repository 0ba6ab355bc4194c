' Shows the rows of _dtPesq in a grid, and returns the first-column value of the row the user
' picks. The caller fills _dtPesq before the form loads, because the Load handler calls
' DesenhaResponsavelTecnico, which binds a copy of that table. The drawing switches the culture
' through oData with "A" and always switches back with "V". After the form closes, the caller
' reads _sResult, which holds the chosen value after Enter and is empty after Escape.
Imports ZenreRa.sintegra
Imports ZenreRa
Imports Almevik
Imports Conexao.ADOSeven
Imports System.Windows.Forms

Imports Auxiliares

Public Class FormBrowseRT

#Region "Declaração de Variáveis/Objetos/Classes"

    ''' <summary>
    ''' Index 0 is the grid's first column, which DesenhaResponsavelTecnico hides; the value is read
    ''' from it anyway.
    ''' </summary>
    Public Enum Responsavel
        ID = 0
    End Enum

    ''' <summary>
    ''' The result read by the caller after the form closes; it is reset on every key press.
    ''' </summary>
    Public _sResult As String
    Dim sAux As String = String.Empty
    ''' <summary>
    ''' Must be filled before Load, since DesenhaResponsavelTecnico runs from the Load handler.
    ''' </summary>
    Public _dtPesq As New DataTable
    Public _drResult As DataRow
    Public bSair As Boolean = False

    Dim sCodLoja As String = ProPublicas.sCodLoja
    Dim _oAdo As New GenericSql
    Dim _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Stays -1 until the first key press in the grid.
    ''' </summary>
    Dim iCurrenRow As Integer = -1

    Dim col As New DataGridViewTextBoxColumn
    Dim oData As New Auxiliares.Data
#End Region

#Region "Métodos e Funções"

    ''' <summary>
    ''' Hides every column, then shows only the name and login columns. The column names used here
    ''' must exist in _dtPesq.
    ''' </summary>
    Protected Sub DesenhaResponsavelTecnico()
        Dim sSql As New String(String.Empty)

        Try

            ' Paired with CultureChange("V") in Finally, so the culture is restored even when
            ' binding throws.
            oData.CultureChange("A")

            ' With zero rows the grid is left as designed and nothing is bound.
            If _dtPesq.Rows.Count > 0 Then

                DGBrowseRT.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 11, FontStyle.Bold)
                ' Clearing first keeps columns from an earlier binding from staying beside the new
                ' ones.
                DGBrowseRT.Columns.Clear()

                'preenche dat com cabecalho e linhas em branco
                DGBrowseRT.DataSource = _dtPesq.Copy
                'esconde todas as colunas
                For f As Integer = 1 To DGBrowseRT.Columns.Count
                    ' Columns are addressed by the index minus one, because the loop counts from
                    ' 1.
                    DGBrowseRT.Columns(f - 1).Visible = False
                Next

                'mostra as colunas importantes
                DGBrowseRT.Columns("DSC_USUARIO_SISTEMA").Visible = True
                ' A name absent from the table makes this line throw; the error reaches the Load
                ' handler's message box.
                DGBrowseRT.Columns("DSC_USUARIO_SISTEMA").HeaderText = "Responsável"
                DGBrowseRT.Columns("DSC_USUARIO_SISTEMA").Width = 180
                DGBrowseRT.Columns("DSC_USUARIO_SISTEMA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                DGBrowseRT.Columns("EMAIL").Visible = True
                DGBrowseRT.Columns("EMAIL").HeaderText = "Login"
                DGBrowseRT.Columns("EMAIL").Width = 230
                DGBrowseRT.Columns("EMAIL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                ' Configured but kept hidden, like DSC_LOJAS below.
                DGBrowseRT.Columns("PWD_SNGPC").Visible = False
                DGBrowseRT.Columns("PWD_SNGPC").HeaderText = "Senha"
                DGBrowseRT.Columns("PWD_SNGPC").Width = 70
                DGBrowseRT.Columns("PWD_SNGPC").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                DGBrowseRT.Columns("DSC_LOJAS").Visible = False
                DGBrowseRT.Columns("DSC_LOJAS").HeaderText = "Lojas"
                DGBrowseRT.Columns("DSC_LOJAS").Width = 70
                DGBrowseRT.Columns("DSC_LOJAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            End If

        Catch ex As Exception

            Throw ex

        Finally

            ' Runs on both success and error.
            oData.CultureChange("V")

        End Try
    End Sub

#End Region

#Region "Eventos"

    Private Sub FormBrowseRT_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

            DesenhaResponsavelTecnico()

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FormBrowseRT_Load",
                            MessageBoxButtons.OK, MessageBoxIcon.Stop)

        End Try

    End Sub

    Private Sub DGBrowseRT_KeyDown(sender As Object, e As KeyEventArgs) Handles DGBrowseRT.KeyDown

        Try

            ' Any key other than Enter or Escape also leaves _sResult empty.
            sAux = String.Empty
            _sResult = String.Empty

            ' With no rows, CurrentRow is Nothing, and the exception is shown by the Catch below.
            iCurrenRow = DGBrowseRT.CurrentRow.Index

            Select Case True

                Case e.KeyData = Keys.Enter

                    ' Reads column 0 of the current row as text; this value is what the caller
                    ' receives.
                    _sResult = DGBrowseRT.Rows(iCurrenRow).Cells(Responsavel.ID).Value.ToString

                    Me.Close()

                Case e.KeyData = Keys.Escape

                    ' Escape marks the dialog as cancelled and leaves _sResult empty.
                    Me.DialogResult = DialogResult.Cancel

                    Me.Close()

            End Select

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro DGBrowse_KeyDown",
                MessageBoxButtons.OK, MessageBoxIcon.Stop)

        End Try

    End Sub

#End Region

End Class
