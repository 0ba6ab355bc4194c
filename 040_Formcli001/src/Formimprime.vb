' A report window built by the designer: a read-only grid, a 700 ms timer and a hidden "Milhagem"
' checkbox, plus helpers that total values per store and work out a client's current balance.
' AlimentaLoja adds a decimal into the DataTable row whose LOJA_QUI matches, creating that row the
' first time the store appears. AtualizaValores takes the client from the row passed in, or from
' drPesquisa at the form-level index i. It queries stored amounts by client code through the
' shared oComando and oAdo, adds interest for overdue days, and writes a two-decimal balance
' string into its ByRef argument. The Shared fields datainicio, datafinal and dias are common to
' every instance of the form.
Imports System.Windows.Forms
Imports TorneRia
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports FormDep001
Imports FormTab001
Imports Microsoft.VisualBasic
Imports Sel001

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Formimprime
    Inherits System.Windows.Forms.Form

#Region "Variaveis"
    'Conexao
    Dim oAdo As New GenericSql,
        oComando As New GenericCommand

    'Auxiliares
    Dim oData As New Data
    Public oSfile As New SFiles
    Dim oShowAlert As New FrmShowAlert

    'TorneRia
    Dim oFuncao As New SFuncoes,
        oUtil As New Util,
        oJuros As New Juros

    'Variaveis
    Dim sAuxValor As String = String.Empty,
        sAuxItens As String = String.Empty,
        sPesPro As String = String.Empty,
        sNomPro As String = String.Empty,
        sImp As String = String.Empty,
        sPath As String = String.Empty,
        sRelatorio As String = String.Empty,
        sLinha As String = String.Empty,
        sTotalGeral As String = String.Empty,
        sItensGeral As String = String.Empty,
        sCodCli As String = String.Empty,
        sDscCli As String = String.Empty,
        _sCodLoja As String = String.Empty

    ''' <summary>
    ''' i is also the row index into drPesquisa that AtualizaValores uses when no client row is
    ''' passed, so it must point at the wanted row before that call.
    ''' </summary>
    Dim iSomPro As Integer,
        iAuxCount As Integer,
        iLinha As Integer,
        i As Integer,
        x As Integer

    Dim dAuxSoma As Decimal,
        dDias As Decimal,
        dValor As Decimal

    Dim dtTable As New DataTable,
        dtTababc As New DataTable,
        dtOffline As New DataTable

    'Datarows
    Public drPesquisa As DataRow() = Nothing,
        drCliente As DataRow = Nothing,
        drDepe As DataRow() = Nothing

    'classes
    Dim _frmDat As New Formdat001,
        _frmDia As New Formdia003,
        arrSelCon As New ArrayList


    'Selecao
    Dim _oSele As New Almevik.ProPublicas.PadraoSelecao,
        _frmSel As New FrmSel001

    Public sNome As String = String.Empty,
        sDep As String = String.Empty

    'Form
    Public bgrava As Boolean = False, bVenci As Boolean = False, bImpri As Boolean = False

    ''' <summary>
    ''' These are Shared, so a value set by one instance is seen by all instances and outlives any
    ''' single form.
    ''' </summary>
    Public Shared datainicio As String = String.Empty,
        datafinal As String = String.Empty,
        dias As Integer = 0
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components holds the Timer, so disposing it releases the timer; the grid and checkbox
        ' are released by MyBase.Dispose through the Controls collection.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Formimprime))
        Me.RelatorioDataGridView = New System.Windows.Forms.DataGridView()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ckMilhagem = New System.Windows.Forms.CheckBox()
        CType(Me.RelatorioDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RelatorioDataGridView
        '
        Me.RelatorioDataGridView.AllowUserToAddRows = False
        Me.RelatorioDataGridView.AllowUserToDeleteRows = False
        Me.RelatorioDataGridView.AllowUserToResizeColumns = False
        Me.RelatorioDataGridView.AllowUserToResizeRows = False
        Me.RelatorioDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RelatorioDataGridView.BackgroundColor = System.Drawing.SystemColors.Control
        Me.RelatorioDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.RelatorioDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.RelatorioDataGridView.Location = New System.Drawing.Point(3, 4)
        Me.RelatorioDataGridView.Name = "RelatorioDataGridView"
        Me.RelatorioDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RelatorioDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.RelatorioDataGridView.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.RelatorioDataGridView.Size = New System.Drawing.Size(321, 339)
        Me.RelatorioDataGridView.TabIndex = 1
        '
        'Timer1
        '
        Me.Timer1.Interval = 700
        '
        'ckMilhagem
        '
        Me.ckMilhagem.AutoSize = True
        Me.ckMilhagem.Location = New System.Drawing.Point(212, 349)
        Me.ckMilhagem.Name = "ckMilhagem"
        Me.ckMilhagem.Size = New System.Drawing.Size(101, 23)
        Me.ckMilhagem.TabIndex = 2
        Me.ckMilhagem.Text = "Milhagem"
        Me.ckMilhagem.UseVisualStyleBackColor = True
        Me.ckMilhagem.Visible = False
        '
        'Formimprime
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(325, 380)
        Me.ControlBox = False
        Me.Controls.Add(Me.ckMilhagem)
        Me.Controls.Add(Me.RelatorioDataGridView)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(341, 371)
        Me.Name = "Formimprime"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Relatório"
        CType(Me.RelatorioDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents RelatorioDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ckMilhagem As CheckBox

    ''' <summary>
    ''' Rows.Add(sLojaQui) fills only the first column, so dtLoja must have LOJA_QUI as its first
    ''' column. The value column is sCodLoja, or "Column1" when that is empty. Two calls with store
    ''' "01", adding 10 and then 5, leave one row holding 15. Any error, such as a missing column,
    ''' is swallowed and leaves the table as it stood at that point.
    ''' </summary>
    Private Sub AlimentaLoja(ByVal sLojaQui As String, ByVal dtLoja As DataTable,
                             ByVal sCodLoja As String, ByVal dValor As Decimal)
        Dim bInsere As Boolean = True,
            iPosition As Integer = -1
        Try

            For i As Integer = 0 To dtLoja.Rows.Count - 1
                ' The loop stops at the first matching row, so if a store appears more than once,
                ' only its earliest row accumulates.
                If dtLoja.Rows(i).Item("LOJA_QUI") = sLojaQui Then
                    bInsere = False
                    iPosition = i
                    Exit For
                End If
            Next

            ' sCodLoja is ByVal, so this default changes only the local copy.
            If sCodLoja = String.Empty Then
                sCodLoja = "Column1"
            End If

            If bInsere Then
                dtLoja.Rows.Add(sLojaQui)
                dtLoja.Rows(dtLoja.Rows.Count - 1)(sCodLoja) = dValor
            Else
                ' A DBNull cell cannot be added to, so it is assigned instead.
                If dtLoja.Rows(iPosition)(sCodLoja) IsNot DBNull.Value Then
                    dtLoja.Rows(iPosition)(sCodLoja) += dValor
                Else
                    dtLoja.Rows(iPosition)(sCodLoja) = dValor
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns True on success. Any failure, including a Decimal.Parse error on a returned column,
    ''' is rethrown with the method name in front, so callers never receive False.
    ''' </summary>
    Function AtualizaValores(ByRef saldo As String, Optional ByVal cliente As DataRow = Nothing) As Boolean
        Try


            Dim dtCliente As New DataTable,
                drCliente As DataRow() = Nothing,
                sSql As String = String.Empty,
                dVlrLiquido As Decimal = 0,
                dSaldoAtual As Decimal = 0,
                dJuros As Decimal = 0,
                iVencido As Integer = 0,
                objvlr As vlrStruct = New vlrStruct

            dtCliente = Nothing
            objvlr.dCompra = 0
            objvlr.dSaldo = 0
            objvlr.dEncargo = 0

            ' Both branches do the same work. Without cliente, the data comes from drPesquisa(i)
            ' and the query uses command variant "A"; with cliente, it comes from that row and
            ' uses variant "B".
            If cliente Is Nothing Then

                If True Then
                    If drPesquisa(i).Item("dta_vencimento") IsNot DBNull.Value Then
                        ' DateDiff counts day boundaries from the due date to now. A future due
                        ' date gives a negative count, which the later iVencido > 0 test ignores.
                        iVencido = DateDiff(DateInterval.Day, CDate(drPesquisa(i).Item("dta_vencimento")), System.DateTime.Now)
                    End If

                    If drPesquisa.Length > 0 Then
                        Dim encargos As Decimal = GetValueDBNull(drPesquisa(i).Item("ENCARGOS"), 0)
                        dJuros = GetValueDBNull(drPesquisa(i).Item("JUROS_DIA"), 0)
                    End If

                    sSql = ComandoTxt.Atualiza_Valores("A")

                    With oComando.Parameters

                        ' oComando is shared across calls, so the previous @CODCLIENTE must be
                        ' cleared before adding the new one.
                        .Clear()
                        .AddWithValue("@CODCLIENTE", drPesquisa(i).Item("cod_cliente"))

                    End With

                    oComando.Connection = GenericCommand.GenericConnection
                    oComando.CommandText = sSql

                    oAdo.GenericReadSql(dtCliente, oComando, "Cliente")

                    ' Only the first returned row is read. Empty Valor, desconto or titulo values
                    ' become zero.
                    drCliente = dtCliente.Select()

                    If drCliente IsNot Nothing AndAlso drCliente.Length > 0 Then

                        If (drCliente(0).Item("Valor").ToString <> "") Then
                            objvlr.dSaldo = Decimal.Parse(drCliente(0).Item("Valor").ToString)
                        Else
                            objvlr.dSaldo = Decimal.Parse("0")
                        End If

                        If drCliente(0).Item("desconto").ToString <> "" Then
                            objvlr.dEncargo = Decimal.Parse(drCliente(0).Item("desconto").ToString)
                        Else
                            objvlr.dEncargo = Decimal.Parse("0")
                        End If

                        If drCliente(0).Item("titulo").ToString <> "" Then
                            objvlr.dTitulo = Decimal.Parse(drCliente(0).Item("Titulo").ToString)
                        Else
                            objvlr.dTitulo = Decimal.Parse("0")
                        End If

                    End If

                    If iVencido > 0 Then
                        ' At this point dVlrLiquido is the daily rate times the overdue days;
                        ' below it is treated as a percentage of the balance.
                        dVlrLiquido = dJuros * iVencido
                    End If

                End If
            Else

                If cliente.Item("dta_vencimento") IsNot DBNull.Value Then
                    iVencido = DateDiff(DateInterval.Day, CDate(cliente.Item("dta_vencimento")), System.DateTime.Now)
                End If

                Dim object1 As Decimal = GetValueDBNull(cliente.Item("ENCARGOS"), 0)
                dJuros = GetValueDBNull(cliente.Item("JUROS_DIA"), 0)

                sSql = ComandoTxt.Atualiza_Valores("B")

                With oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODCLIENTE", cliente.Item("cod_cliente"))
                End With


                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = sSql


                oAdo.GenericReadSql(dtCliente, oComando, "Cliente")

                drCliente = dtCliente.Select()

                If drCliente IsNot Nothing AndAlso drCliente.Length > 0 Then

                    If (drCliente(0).Item("Valor").ToString <> "") Then
                        objvlr.dSaldo = Decimal.Parse(drCliente(0).Item("Valor").ToString)
                    Else
                        objvlr.dSaldo = Decimal.Parse("0")
                    End If

                    If drCliente(0).Item("desconto").ToString <> "" Then
                        objvlr.dEncargo = Decimal.Parse(drCliente(0).Item("desconto").ToString)
                    Else
                        objvlr.dEncargo = Decimal.Parse("0")
                    End If

                    If drCliente(0).Item("titulo").ToString <> "" Then
                        objvlr.dTitulo = Decimal.Parse(drCliente(0).Item("Titulo").ToString)
                    Else
                        objvlr.dTitulo = Decimal.Parse("0")
                    End If

                End If

                If iVencido > 0 Then
                    dVlrLiquido = dJuros * iVencido
                End If

            End If


            ' dCompra was set to 0 above, so dSaldoAtual equals the queried Valor.
            dSaldoAtual = objvlr.dCompra + objvlr.dSaldo

            ' Example: JUROS_DIA 0.5 and 10 overdue days give 5; with a saldo of 200, (5 / 100) *
            ' 200 truncates to 10.00.
            dVlrLiquido = Auxiliares.Publicas.objAUX.Trunca((dVlrLiquido / 100) * dSaldoAtual, 2)

            ' The surcharge and the discount are truncated to two decimals rather than rounded;
            ' the discount applies to interest plus surcharge, not to the saldo.
            objvlr.dAcresc = Auxiliares.Publicas.objAUX.Trunca(dSaldoAtual * (objvlr.dAcrescPc / 100), 2)

            objvlr.dDesc = Auxiliares.Publicas.objAUX.Trunca(((dVlrLiquido + objvlr.dAcresc) * (objvlr.dDescPc / 100)), 2)

            objvlr.dTotal = Auxiliares.Publicas.objAUX.Trunca(((dVlrLiquido + objvlr.dAcresc) - objvlr.dDesc), 2)

            ' Continuing the example with both percentages at zero, dTotal is 10; with titulo 50
            ' and desconto 20 the result is 200 + 10 + 50 - 20 = 240, formatted to two decimals.
            saldo = Auxiliares.Publicas.objAUX.FormatDec(Str(objvlr.dSaldo + objvlr.dTotal + objvlr.dTitulo - objvlr.dEncargo), 2, True)
            Return True

        Catch ex As Exception
            ' Only the inner message is kept, with "AtualizaValores" and a newline in front, so
            ' the original stack trace is not carried along.
            Throw New Exception("AtualizaValores" & vbNewLine & ex.Message)
        End Try
    End Function

End Class
