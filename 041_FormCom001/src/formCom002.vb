' Lists orders in a read-only grid and runs actions from four buttons: F5 and F6 call Marcar with
' False and True, F9 sets _bSair and calls sair, and F12 calls ExecutarPedido or Executar and then
' sair. Each handler disables its button while it works, so a repeated click is ignored.
' AdicionaEntrada opens FormTabela for one grid row and appends a record for it. Alimenta_Dados
' groups rows and data under the file name left in the current _frmTabela, so it depends on a
' dialog having run first.
Imports Conexao.ADOSeven
Imports Auxiliares

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormCom002
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are disposed only on explicit disposal; the Finally block makes the base
            ' Dispose run even if that throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCom002))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PedidosDataGridView = New System.Windows.Forms.DataGridView()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        CType(Me.PedidosDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(551, 2)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 255)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(551, 2)
        Me.Label2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 250)
        Me.Label3.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(557, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 250)
        Me.Label4.TabIndex = 3
        '
        'PedidosDataGridView
        '
        Me.PedidosDataGridView.AllowUserToAddRows = False
        Me.PedidosDataGridView.AllowUserToDeleteRows = False
        Me.PedidosDataGridView.AllowUserToOrderColumns = True
        Me.PedidosDataGridView.AllowUserToResizeRows = False
        Me.PedidosDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.PedidosDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PedidosDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PedidosDataGridView.Location = New System.Drawing.Point(13, 12)
        Me.PedidosDataGridView.MultiSelect = False
        Me.PedidosDataGridView.Name = "PedidosDataGridView"
        Me.PedidosDataGridView.RowHeadersVisible = False
        Me.PedidosDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PedidosDataGridView.Size = New System.Drawing.Size(535, 191)
        Me.PedidosDataGridView.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(6, 211)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(551, 2)
        Me.Label5.TabIndex = 5
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(369, 218)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(78, 30)
        Me.F12Button.TabIndex = 4
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = False
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(275, 218)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(78, 30)
        Me.F9Button.TabIndex = 3
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = False
        '
        'F6Button
        '
        Me.F6Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F6Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.Location = New System.Drawing.Point(182, 218)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(78, 30)
        Me.F6Button.TabIndex = 2
        Me.F6Button.Text = "F6"
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = False
        '
        'F5Button
        '
        Me.F5Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F5Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5Button.Location = New System.Drawing.Point(88, 218)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(78, 30)
        Me.F5Button.TabIndex = 1
        Me.F5Button.Text = "F5"
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = False
        '
        'FormCom002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(564, 262)
        Me.ControlBox = False
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PedidosDataGridView)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.Name = "FormCom002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pedido(s)"
        CType(Me.PedidosDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PedidosDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F6Button As System.Windows.Forms.Button
    Friend WithEvents F5Button As System.Windows.Forms.Button

    ''' <summary>
    ''' Supplies COD_FABRICANTE to FormTabela in AdicionaEntrada, so it must be set before that
    ''' method runs.
    ''' </summary>
    Public _drFabricante As DataRow
    Public _drLoja As DataRow
    Public _drCoteFacil As DataRow
    Dim _oComando As New Conexao.GenericCommand
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' The F9 handler sets this before calling sair; it is public so other code can read it.
    ''' </summary>
    Public _bSair As Boolean = False
    Dim _oData As New Auxiliares.Data
    Dim _dtGeracao As Date = #1/1/0001#
    ''' <summary>
    ''' AdicionaEntrada replaces this with a new FormTabela on each call, and Alimenta_Dados reads
    ''' strInfo.sArquivo from whichever instance is current.
    ''' </summary>
    Dim _frmTabela As New FormTabela
    Dim _oMsg As New Auxiliares.FrmShowAlert
    Public _arrCodLoja As New ArrayList
    ''' <summary>
    ''' A non-empty value sends F12 down the ExecutarPedido path instead of Executar.
    ''' </summary>
    Public _sNroPedido As New String(String.Empty)

    Private Sub F5Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F5Button.Click
        Try
            ' The button is disabled for the duration of the work, so a second click arriving
            ' meanwhile fails this test and does nothing.
            If F5Button.Enabled = True Then
                F5Button.Enabled = False
                Marcar(False)
                PedidosDataGridView.Select()
                F5Button.Enabled = True
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F6Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F6Button.Click
        Try
            If F6Button.Enabled = True Then
                F6Button.Enabled = False
                Marcar(True)
                PedidosDataGridView.Select()
                F6Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled = True Then
                F9Button.Enabled = False
                ' The flag is already True before sair is called.
                _bSair = True
                sair()
                F9Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled = True Then
                F12Button.Enabled = False
                ' An order number set by the opener selects ExecutarPedido; an empty one selects
                ' Executar.
                If _sNroPedido <> String.Empty Then
                    ExecutarPedido()
                Else
                    Executar()
                End If
                sair()
                F12Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The button is re-enabled after a failure so the user can retry.
            F12Button.Enabled = True
        End Try
    End Sub


    Private Sub PedidosDataGridView_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PedidosDataGridView.CellContentClick
        ' Any content click in the grid calls Marcar(False), the same call F5 makes.
        Marcar(False)
    End Sub

    Private Sub AdicionaEntrada(ByVal iPosicao As Integer, ByRef sRecArq() As String)
        Try
            _frmTabela = New FormTabela
            ' Cells are read by column name, so the grid must have the COD_LOJA, NRO_PEDIDO and
            ' DTA_EMISSAO2 columns.
            _frmTabela.sCodLoja = Me.PedidosDataGridView.Rows(iPosicao).Cells("COD_LOJA").Value
            _frmTabela.sNroPedido = Me.PedidosDataGridView.Rows(iPosicao).Cells("NRO_PEDIDO").Value
            _frmTabela.sCodFab = _drFabricante("COD_FABRICANTE")
            _frmTabela.sTipo = "B"
            _frmTabela.sDtPedido = Me.PedidosDataGridView.Rows(iPosicao).Cells("DTA_EMISSAO2").Value
            ' ShowDialog blocks until FormTabela closes, so strInfo.sArquivo below holds the
            ' result of this dialog.
            _frmTabela.ShowDialog(Me)

            ' The array grows by one slot. Nothing becomes length 1. Because ReDim takes an upper
            ' bound, length 2 becomes ReDim Preserve(2), which is length 3, and the new last slot
            ' is index 2.
            If sRecArq Is Nothing Then
                ReDim sRecArq(0)
            Else
                ReDim Preserve sRecArq(sRecArq.Length)
            End If
            ' The record is built as file;row;order;. For example, file A, row 3 and order 77 give
            ' "A;3;77;".
            sRecArq(sRecArq.Length - 1) = _frmTabela.strInfo.sArquivo & ";" & iPosicao & ";" & _frmTabela.sNroPedido & ";"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro AdicionaEntrada", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps sEnvArq and sEnvDados parallel: entry i of sEnvArq holds a file name followed by row
    ''' indexes, and entry i of sEnvDados holds those rows' data joined by newlines.
    ''' </summary>
    Private Sub Alimenta_Dados(ByRef sEnvArq() As String, ByRef sEnvDados() As String, ByVal iRow As Integer, ByVal sDados As String)
        Dim x As Integer = -1
        Try
            ' On the first call, both arrays are created with one entry.
            If sEnvArq Is Nothing Then
                ReDim sEnvArq(0)
                ReDim sEnvDados(0)
                sEnvArq(0) = _frmTabela.strInfo.sArquivo & ";" & iRow & ";"
                sEnvDados(0) = sDados
            Else
                x = -1
                For iEnvia As Integer = 0 To sEnvArq.Length - 1
                    ' Matches the current file name against the field RetString returns for each
                    ' entry, with semicolons stripped.
                    If _frmTabela.strInfo.sArquivo = Publicas.objSTR.RetString(sEnvArq(iEnvia), ";", 1).Replace(";", "") Then
                        x = iEnvia
                        Exit For
                    End If
                Next
                If x >= 0 Then
                    ' For a known file, the row and data are appended: "A;3;" with row 5 becomes
                    ' "A;3;5;".
                    sEnvArq(x) &= iRow & ";"
                    sEnvDados(x) &= vbNewLine & sDados
                Else
                    ' Both arrays grow together so their indexes stay aligned.
                    ReDim Preserve sEnvArq(sEnvArq.Length)
                    ReDim Preserve sEnvDados(sEnvDados.Length)
                    x = sEnvArq.Length - 1
                    sEnvArq(x) = _frmTabela.strInfo.sArquivo & ";" & iRow & ";"
                    sEnvDados(x) = sDados
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Alimenta Dados", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
