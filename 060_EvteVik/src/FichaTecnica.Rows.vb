' Gives the FichaTecnica typed data set typed access to its tables: typed rows, typed tables and
' typed row change events, with every column read and written as String. A table creates its rows
' through NewRowFromBuilder, so each row it makes or loads is the matching typed row, and that
' row's constructor caches its owning typed table. Each row property then reaches its cell through
' one of that table's cached DataColumn fields, which InitClass fills when the table is built and
' InitVars looks up again by name after a Clone. A cell holding DBNull makes a property getter
' throw StrongTypingException, so callers test the IsXNull method first and clear a cell with
' SetXNull. Row changes raise the base DataTable events first and then the typed events, whose
' arguments carry the typed row and its DataRowAction.
Option Strict Off
Option Explicit On

''' <summary>
''' The typed data set's members that its other files leave out: each table's construction,
''' columns, typed rows and change events, as the data set's own files write them for the others.
''' </summary>
Partial Public Class FichaTecnica

    ''' <summary>
    ''' Each delegate is the handler signature for one table's typed row events; sender is the table
    ''' that raises the event, as the OnRow overrides pass Me, and e carries the typed row and the
    ''' DataRowAction that fired.
    ''' </summary>
    Public Delegate Sub MAIORVDARowChangeEventHandler(ByVal sender As Object, ByVal e As MAIORVDARowChangeEvent)
    Public Delegate Sub PAGAMENTORowChangeEventHandler(ByVal sender As Object, ByVal e As PAGAMENTORowChangeEvent)
    Public Delegate Sub tbDemonstrativoRowChangeEventHandler(ByVal sender As Object, ByVal e As tbDemonstrativoRowChangeEvent)
    ''' <summary>
    ''' Signature of TB_CURVADataTable's four events (Changing, Changed, Deleting, Deleted), all
    ''' raised from its OnRow overrides with a TB_CURVARowChangeEvent built around the cast row.
    ''' </summary>
    Public Delegate Sub TB_CURVARowChangeEventHandler(ByVal sender As Object, ByVal e As TB_CURVARowChangeEvent)
    Public Delegate Sub EstoqueLinhaRowChangeEventHandler(ByVal sender As Object, ByVal e As EstoqueLinhaRowChangeEvent)
    Public Delegate Sub LUCRATIVIDADERowChangeEventHandler(ByVal sender As Object, ByVal e As LUCRATIVIDADERowChangeEvent)
    ''' <summary>
    ''' Signature of EstoqueDataTable's row events; EstoqueRowDeleted and the three events raised in
    ''' its OnRow overrides all pass an EstoqueRowChangeEvent.
    ''' </summary>
    Public Delegate Sub EstoqueRowChangeEventHandler(ByVal sender As Object, ByVal e As EstoqueRowChangeEvent)
    ''' <summary>
    ''' Signature shared by ProdNaoVendidoDataTable's Changing, Changed and Deleting events.
    ''' </summary>
    Public Delegate Sub ProdNaoVendidoRowChangeEventHandler(ByVal sender As Object, ByVal e As ProdNaoVendidoRowChangeEvent)
    Public Delegate Sub PerformaceVdaRowChangeEventHandler(ByVal sender As Object, ByVal e As PerformaceVdaRowChangeEvent)
    Public Delegate Sub AlteracaoPrecoRowChangeEventHandler(ByVal sender As Object, ByVal e As AlteracaoPrecoRowChangeEvent)
    Public Delegate Sub FichaTecnicaRowChangeEventHandler(ByVal sender As Object, ByVal e As FichaTecnicaRowChangeEvent)

    Partial Public Class MAIORVDARow
        Inherits Global.System.Data.DataRow
        ''' <summary>
        ''' The row's table, already cast to the typed table, so each property reaches MAIORVDA's
        ''' column objects directly instead of looking a column up by name on every read or write.
        ''' </summary>
        Private tableMAIORVDA As MAIORVDADataTable

        ''' <summary>
        ''' Friend, so code outside the assembly gets rows only from the table, which hands over the
        ''' DataRowBuilder when it creates a row; MyBase.New attaches the row to that table, so
        ''' Me.Table is set before the cast that follows.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' If the row's table is not a MAIORVDADataTable this CType throws
            ' InvalidCastException, so the class works only when a MAIORVDADataTable builds it.
            Me.tableMAIORVDA = CType(Me.Table, MAIORVDADataTable)
        End Sub

        ''' <summary>
        ''' Reads the cell's current version and returns it as a String. Text comes back unchanged;
        ''' DBNull fails the CType and is reported as StrongTypingException, so code that may meet
        ''' an empty cell calls IsDSC_VENDANull first. The setter writes straight into the cell with
        ''' no conversion or check of its own.
        ''' </summary>
        Public Property DSC_VENDA() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.DSC_VENDAColumn), String)
                Catch e As Global.System.InvalidCastException
                    ' The original InvalidCastException is kept as the inner exception; any cast
                    ' failure in this getter is reported with this same DBNull message.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_VENDA' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                ' For a row already in a table, the old value becomes the Original version until
                ' AcceptChanges, and RejectChanges puts it back; outside BeginEdit each such
                ' assignment raises the table's RowChanging and RowChanged with action Change.
                Me(Me.tableMAIORVDA.DSC_VENDAColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' True only when the cell holds DBNull; an empty string is a value, so for "" this returns
        ''' False and the getter returns "".
        ''' </summary>
        Public Function IsDSC_VENDANull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.DSC_VENDAColumn)
        End Function

        ''' <summary>
        ''' Convert.DBNull is DBNull.Value; after this call IsDSC_VENDANull returns True and the
        ''' DSC_VENDA getter throws until a string is assigned again.
        ''' </summary>
        Public Sub SetDSC_VENDANull()
            Me(Me.tableMAIORVDA.DSC_VENDAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The sale number is held as text, so leading zeros are kept and a sort on this column is
        ''' by characters: "100" comes before "99". Parse it before comparing numbers.
        ''' </summary>
        Public Property NRO_VENDA() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.NRO_VENDAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_VENDA' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.NRO_VENDAColumn) = value
            End Set
        End Property

        Public Function IsNRO_VENDANull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.NRO_VENDAColumn)
        End Function

        Public Sub SetNRO_VENDANull()
            Me(Me.tableMAIORVDA.NRO_VENDAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Date and time are held as text in whatever format the filler wrote; sorting or filtering
        ''' by this column compares characters, which follows date order only when the text puts the
        ''' year first.
        ''' </summary>
        Public Property DTA_HRA_VENDA() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.DTA_HRA_VENDAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DTA_HRA_VENDA' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.DTA_HRA_VENDAColumn) = value
            End Set
        End Property

        Public Function IsDTA_HRA_VENDANull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.DTA_HRA_VENDAColumn)
        End Function

        Public Sub SetDTA_HRA_VENDANull()
            Me(Me.tableMAIORVDA.DTA_HRA_VENDAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Like the other MAIORVDA properties, the register code is a plain string; no lookup ties
        ''' it to DSC_CAIXA, so the two must be filled together by whoever loads the row.
        ''' </summary>
        Public Property COD_CAIXA() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.COD_CAIXAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_CAIXA' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.COD_CAIXAColumn) = value
            End Set
        End Property

        Public Function IsCOD_CAIXANull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.COD_CAIXAColumn)
        End Function

        Public Sub SetCOD_CAIXANull()
            Me(Me.tableMAIORVDA.COD_CAIXAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property COD_VENDEDOR() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.COD_VENDEDORColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_VENDEDOR' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.COD_VENDEDORColumn) = value
            End Set
        End Property

        Public Function IsCOD_VENDEDORNull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.COD_VENDEDORColumn)
        End Function

        Public Sub SetCOD_VENDEDORNull()
            Me(Me.tableMAIORVDA.COD_VENDEDORColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' With Option Strict Off, row.QTD_ITENS + row.QTD_PRODUTOS on two strings concatenates:
        ''' "2" + "3" yields "23", not 5. Convert each with CInt or CDec before adding.
        ''' </summary>
        Public Property QTD_ITENS() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.QTD_ITENSColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_ITENS' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.QTD_ITENSColumn) = value
            End Set
        End Property

        Public Function IsQTD_ITENSNull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.QTD_ITENSColumn)
        End Function

        Public Sub SetQTD_ITENSNull()
            Me(Me.tableMAIORVDA.QTD_ITENSColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property QTD_PRODUTOS() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.QTD_PRODUTOSColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_PRODUTOS' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.QTD_PRODUTOSColumn) = value
            End Set
        End Property

        Public Function IsQTD_PRODUTOSNull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.QTD_PRODUTOSColumn)
        End Function

        Public Sub SetQTD_PRODUTOSNull()
            Me(Me.tableMAIORVDA.QTD_PRODUTOSColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Money held as text: CDec(row.VLR_VENDA) parses with the current culture, so the decimal
        ''' separator inside the stored string has to match the culture of the machine that reads
        ''' it.
        ''' </summary>
        Public Property VLR_VENDA() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.VLR_VENDAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_VENDA' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.VLR_VENDAColumn) = value
            End Set
        End Property

        Public Function IsVLR_VENDANull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.VLR_VENDAColumn)
        End Function

        Public Sub SetVLR_VENDANull()
            Me(Me.tableMAIORVDA.VLR_VENDAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property COD_LOJA() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.COD_LOJAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_LOJA' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.COD_LOJAColumn) = value
            End Set
        End Property

        Public Function IsCOD_LOJANull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.COD_LOJAColumn)
        End Function

        Public Sub SetCOD_LOJANull()
            Me(Me.tableMAIORVDA.COD_LOJAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The discount amount and PER_DESC_CAIXA are separate cells; setting one leaves the other
        ''' unchanged, since the row derives neither from the other.
        ''' </summary>
        Public Property VLR_DESC_CAIXA() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.VLR_DESC_CAIXAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_DESC_CAIXA' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.VLR_DESC_CAIXAColumn) = value
            End Set
        End Property

        Public Function IsVLR_DESC_CAIXANull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.VLR_DESC_CAIXAColumn)
        End Function

        Public Sub SetVLR_DESC_CAIXANull()
            Me(Me.tableMAIORVDA.VLR_DESC_CAIXAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Percentage held as text, independent of VLR_DESC_CAIXA; both are read and written only
        ''' as the strings stored.
        ''' </summary>
        Public Property PER_DESC_CAIXA() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.PER_DESC_CAIXAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PER_DESC_CAIXA' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.PER_DESC_CAIXAColumn) = value
            End Set
        End Property

        Public Function IsPER_DESC_CAIXANull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.PER_DESC_CAIXAColumn)
        End Function

        Public Sub SetPER_DESC_CAIXANull()
            Me(Me.tableMAIORVDA.PER_DESC_CAIXAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Register description, paired by the loader with COD_CAIXA; reading it while DBNull
        ''' throws StrongTypingException like every getter here.
        ''' </summary>
        Public Property DSC_CAIXA() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.DSC_CAIXAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_CAIXA' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.DSC_CAIXAColumn) = value
            End Set
        End Property

        Public Function IsDSC_CAIXANull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.DSC_CAIXAColumn)
        End Function

        Public Sub SetDSC_CAIXANull()
            Me(Me.tableMAIORVDA.DSC_CAIXAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Last MAIORVDA column property; SetDSC_VENDEDORNull below clears it to DBNull.
        ''' </summary>
        Public Property DSC_VENDEDOR() As String
            Get
                Try
                    Return CType(Me(Me.tableMAIORVDA.DSC_VENDEDORColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_VENDEDOR' in table 'MAIORVDA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableMAIORVDA.DSC_VENDEDORColumn) = value
            End Set
        End Property

        Public Function IsDSC_VENDEDORNull() As Boolean
            Return Me.IsNull(Me.tableMAIORVDA.DSC_VENDEDORColumn)
        End Function

        Public Sub SetDSC_VENDEDORNull()
            Me(Me.tableMAIORVDA.DSC_VENDEDORColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Argument object for MAIORVDA's typed row events: the row and the DataRowAction, both fixed
    ''' when the table builds the object and only readable afterwards.
    ''' </summary>
    Public Class MAIORVDARowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' ReadOnly, so a handler cannot swap the row in the argument; the row it points to stays
        ''' fully editable.
        ''' </summary>
        Private ReadOnly eventRow As MAIORVDARow
        Private ReadOnly eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' No check is made: a Nothing row is stored as is and handed back as Nothing by Row.
        ''' </summary>
        Public Sub New(ByVal row As MAIORVDARow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        ''' <summary>
        ''' The typed row, so handlers read its String properties without casting e.Row themselves.
        ''' </summary>
        Public ReadOnly Property Row() As MAIORVDARow
            Get
                Return Me.eventRow
            End Get
        End Property

        ''' <summary>
        ''' Tells which operation fired, for example Add when the row entered the table, Change for
        ''' an edit, Delete, or Commit from AcceptChanges; handlers branch on it to ignore actions
        ''' they do not care about.
        ''' </summary>
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Partial Public Class PAGAMENTORow
        Inherits Global.System.Data.DataRow
        ''' <summary>
        ''' PAGAMENTO's typed table, cast once when the row is built and then used by each property
        ''' for its column.
        ''' </summary>
        Private tablePAGAMENTO As PAGAMENTODataTable

        ''' <summary>
        ''' Only a PAGAMENTODataTable may build this row: the cast in the constructor throws
        ''' InvalidCastException for any other table.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tablePAGAMENTO = CType(Me.Table, PAGAMENTODataTable)
        End Sub

        ''' <summary>
        ''' Payment method code as text; "" is a value here and differs from DBNull, which only
        ''' IsCOD_MEIO_PAGAMENTONull reports.
        ''' </summary>
        Public Property COD_MEIO_PAGAMENTO() As String
            Get
                Try
                    Return CType(Me(Me.tablePAGAMENTO.COD_MEIO_PAGAMENTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_MEIO_PAGAMENTO' in table 'PAGAMENTO' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePAGAMENTO.COD_MEIO_PAGAMENTOColumn) = value
            End Set
        End Property

        Public Function IsCOD_MEIO_PAGAMENTONull() As Boolean
            Return Me.IsNull(Me.tablePAGAMENTO.COD_MEIO_PAGAMENTOColumn)
        End Function

        Public Sub SetCOD_MEIO_PAGAMENTONull()
            Me(Me.tablePAGAMENTO.COD_MEIO_PAGAMENTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property DSC_MEIO_PAGAMENTO() As String
            Get
                Try
                    Return CType(Me(Me.tablePAGAMENTO.DSC_MEIO_PAGAMENTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_MEIO_PAGAMENTO' in table 'PAGAMENTO' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePAGAMENTO.DSC_MEIO_PAGAMENTOColumn) = value
            End Set
        End Property

        Public Function IsDSC_MEIO_PAGAMENTONull() As Boolean
            Return Me.IsNull(Me.tablePAGAMENTO.DSC_MEIO_PAGAMENTOColumn)
        End Function

        Public Sub SetDSC_MEIO_PAGAMENTONull()
            Me(Me.tablePAGAMENTO.DSC_MEIO_PAGAMENTOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Amount paid, held as text; parse it with CDec before summing, because adding two such
        ''' strings with + concatenates them.
        ''' </summary>
        Public Property VLR_PAGAMENTO() As String
            Get
                Try
                    Return CType(Me(Me.tablePAGAMENTO.VLR_PAGAMENTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_PAGAMENTO' in table 'PAGAMENTO' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePAGAMENTO.VLR_PAGAMENTOColumn) = value
            End Set
        End Property

        Public Function IsVLR_PAGAMENTONull() As Boolean
            Return Me.IsNull(Me.tablePAGAMENTO.VLR_PAGAMENTOColumn)
        End Function

        Public Sub SetVLR_PAGAMENTONull()
            Me(Me.tablePAGAMENTO.VLR_PAGAMENTOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Settlement value, separate from VLR_PAGAMENTO; the row keeps no rule linking the two, so
        ''' each holds exactly what was assigned.
        ''' </summary>
        Public Property VLR_QUITACAO() As String
            Get
                Try
                    Return CType(Me(Me.tablePAGAMENTO.VLR_QUITACAOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_QUITACAO' in table 'PAGAMENTO' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePAGAMENTO.VLR_QUITACAOColumn) = value
            End Set
        End Property

        Public Function IsVLR_QUITACAONull() As Boolean
            Return Me.IsNull(Me.tablePAGAMENTO.VLR_QUITACAOColumn)
        End Function

        Public Sub SetVLR_QUITACAONull()
            Me(Me.tablePAGAMENTO.VLR_QUITACAOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Count held as text, so it sorts by characters ("10" before "9") unless converted first.
        ''' </summary>
        Public Property QTD_VENDAS() As String
            Get
                Try
                    Return CType(Me(Me.tablePAGAMENTO.QTD_VENDASColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_VENDAS' in table 'PAGAMENTO' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePAGAMENTO.QTD_VENDASColumn) = value
            End Set
        End Property

        Public Function IsQTD_VENDASNull() As Boolean
            Return Me.IsNull(Me.tablePAGAMENTO.QTD_VENDASColumn)
        End Function

        Public Sub SetQTD_VENDASNull()
            Me(Me.tablePAGAMENTO.QTD_VENDASColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property COD_LOJA() As String
            Get
                Try
                    Return CType(Me(Me.tablePAGAMENTO.COD_LOJAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_LOJA' in table 'PAGAMENTO' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePAGAMENTO.COD_LOJAColumn) = value
            End Set
        End Property

        Public Function IsCOD_LOJANull() As Boolean
            Return Me.IsNull(Me.tablePAGAMENTO.COD_LOJAColumn)
        End Function

        Public Sub SetCOD_LOJANull()
            Me(Me.tablePAGAMENTO.COD_LOJAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Percentage held as text; nothing in the row computes it from VLR_PAGAMENTO or VLR_TOTAL,
        ''' so a change to either leaves it as it was.
        ''' </summary>
        Public Property PER_PAGAMENTO() As String
            Get
                Try
                    Return CType(Me(Me.tablePAGAMENTO.PER_PAGAMENTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PER_PAGAMENTO' in table 'PAGAMENTO' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePAGAMENTO.PER_PAGAMENTOColumn) = value
            End Set
        End Property

        Public Function IsPER_PAGAMENTONull() As Boolean
            Return Me.IsNull(Me.tablePAGAMENTO.PER_PAGAMENTOColumn)
        End Function

        Public Sub SetPER_PAGAMENTONull()
            Me(Me.tablePAGAMENTO.PER_PAGAMENTOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Total held as text; like the other PAGAMENTO columns it can be DBNull, which makes this
        ''' getter throw rather than return "".
        ''' </summary>
        Public Property VLR_TOTAL() As String
            Get
                Try
                    Return CType(Me(Me.tablePAGAMENTO.VLR_TOTALColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_TOTAL' in table 'PAGAMENTO' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePAGAMENTO.VLR_TOTALColumn) = value
            End Set
        End Property

        Public Function IsVLR_TOTALNull() As Boolean
            Return Me.IsNull(Me.tablePAGAMENTO.VLR_TOTALColumn)
        End Function

        Public Sub SetVLR_TOTALNull()
            Me(Me.tablePAGAMENTO.VLR_TOTALColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Argument for PAGAMENTO's typed row events, carrying the typed row and the DataRowAction,
    ''' both set once in the constructor.
    ''' </summary>
    Public Class PAGAMENTORowChangeEvent
        Inherits Global.System.EventArgs

        Private ReadOnly eventRow As PAGAMENTORow
        Private ReadOnly eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As PAGAMENTORow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As PAGAMENTORow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Partial Public Class tbDemonstrativoRow
        Inherits Global.System.Data.DataRow
        ''' <summary>
        ''' tbDemonstrativo's typed table, set in the constructor and used by every property to find
        ''' its column.
        ''' </summary>
        Private tabletbDemonstrativo As tbDemonstrativoDataTable

        ''' <summary>
        ''' Built by the table from a DataRowBuilder; the cast that follows throws
        ''' InvalidCastException if the row's table is of another type.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tabletbDemonstrativo = CType(Me.Table, tbDemonstrativoDataTable)
        End Sub

        ''' <summary>
        ''' Store code as text; reading it while the cell is DBNull throws StrongTypingException, so
        ''' check IsCOD_LOJANull first.
        ''' </summary>
        Public Property COD_LOJA() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.COD_LOJAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_LOJA' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.COD_LOJAColumn) = value
            End Set
        End Property

        Public Function IsCOD_LOJANull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.COD_LOJAColumn)
        End Function

        Public Sub SetCOD_LOJANull()
            Me(Me.tabletbDemonstrativo.COD_LOJAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property DSC_LOJA() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.DSC_LOJAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_LOJA' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.DSC_LOJAColumn) = value
            End Set
        End Property

        Public Function IsDSC_LOJANull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.DSC_LOJAColumn)
        End Function

        Public Sub SetDSC_LOJANull()
            Me(Me.tabletbDemonstrativo.DSC_LOJAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A date held as text, so any comparison between DATA values compares characters; it
        ''' follows date order only when the text puts the year first.
        ''' </summary>
        Public Property DATA() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.DATAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DATA' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.DATAColumn) = value
            End Set
        End Property

        Public Function IsDATANull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.DATAColumn)
        End Function

        Public Sub SetDATANull()
            Me(Me.tabletbDemonstrativo.DATAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Second date of the row, stored independently of DATA; nothing here checks that one falls
        ''' before the other.
        ''' </summary>
        Public Property DATA2() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.DATA2Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DATA2' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.DATA2Column) = value
            End Set
        End Property

        Public Function IsDATA2Null() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.DATA2Column)
        End Function

        Public Sub SetDATA2Null()
            Me(Me.tabletbDemonstrativo.DATA2Column) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Gross amount held as text; CDec reads it with the current culture's decimal separator.
        ''' </summary>
        Public Property BRUTO() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.BRUTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'BRUTO' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.BRUTOColumn) = value
            End Set
        End Property

        Public Function IsBRUTONull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.BRUTOColumn)
        End Function

        Public Sub SetBRUTONull()
            Me(Me.tabletbDemonstrativo.BRUTOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Discount held as text; the row does not subtract it from BRUTO, so any net figure comes
        ''' from the value stored in TOTAL_LIQUIDO.
        ''' </summary>
        Public Property DESCONTO() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.DESCONTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DESCONTO' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.DESCONTOColumn) = value
            End Set
        End Property

        Public Function IsDESCONTONull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.DESCONTOColumn)
        End Function

        Public Sub SetDESCONTONull()
            Me(Me.tabletbDemonstrativo.DESCONTOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Sales amount held as text, independent of BRUTO and DESCONTO inside the row.
        ''' </summary>
        Public Property VENDA() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.VENDAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VENDA' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.VENDAColumn) = value
            End Set
        End Property

        Public Function IsVENDANull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.VENDAColumn)
        End Function

        Public Sub SetVENDANull()
            Me(Me.tabletbDemonstrativo.VENDAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Cost held as text; a margin needs CDec on both this and VENDA, since VENDA - CUSTO on
        ''' raw strings depends on Option Strict Off's late conversion.
        ''' </summary>
        Public Property CUSTO() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.CUSTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'CUSTO' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.CUSTOColumn) = value
            End Set
        End Property

        Public Function IsCUSTONull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.CUSTOColumn)
        End Function

        Public Sub SetCUSTONull()
            Me(Me.tabletbDemonstrativo.CUSTOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Returns amount held as text, read and written without any link to the other value
        ''' columns.
        ''' </summary>
        Public Property DEVOLUCAO() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.DEVOLUCAOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DEVOLUCAO' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.DEVOLUCAOColumn) = value
            End Set
        End Property

        Public Function IsDEVOLUCAONull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.DEVOLUCAOColumn)
        End Function

        Public Sub SetDEVOLUCAONull()
            Me(Me.tabletbDemonstrativo.DEVOLUCAOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property COMPRA() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.COMPRAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COMPRA' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.COMPRAColumn) = value
            End Set
        End Property

        Public Function IsCOMPRANull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.COMPRAColumn)
        End Function

        Public Sub SetCOMPRANull()
            Me(Me.tabletbDemonstrativo.COMPRAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property RECEBIDO() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.RECEBIDOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'RECEBIDO' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.RECEBIDOColumn) = value
            End Set
        End Property

        Public Function IsRECEBIDONull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.RECEBIDOColumn)
        End Function

        Public Sub SetRECEBIDONull()
            Me(Me.tabletbDemonstrativo.RECEBIDOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property FORNECEDOR() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.FORNECEDORColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FORNECEDOR' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.FORNECEDORColumn) = value
            End Set
        End Property

        Public Function IsFORNECEDORNull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.FORNECEDORColumn)
        End Function

        Public Sub SetFORNECEDORNull()
            Me(Me.tabletbDemonstrativo.FORNECEDORColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tax amount held as text; DBNull here makes the getter throw StrongTypingException, so a
        ''' report treating missing tax as zero checks IsIMPOSTONull first.
        ''' </summary>
        Public Property IMPOSTO() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.IMPOSTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IMPOSTO' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.IMPOSTOColumn) = value
            End Set
        End Property

        Public Function IsIMPOSTONull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.IMPOSTOColumn)
        End Function

        Public Sub SetIMPOSTONull()
            Me(Me.tabletbDemonstrativo.IMPOSTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property DESPESAS() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.DESPESASColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DESPESAS' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.DESPESASColumn) = value
            End Set
        End Property

        Public Function IsDESPESASNull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.DESPESASColumn)
        End Function

        Public Sub SetDESPESASNull()
            Me(Me.tabletbDemonstrativo.DESPESASColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Fixed expense value held as text, separate from VARIAVEL and DESPESAS; the row sums none
        ''' of them.
        ''' </summary>
        Public Property FIXA() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.FIXAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FIXA' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.FIXAColumn) = value
            End Set
        End Property

        Public Function IsFIXANull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.FIXAColumn)
        End Function

        Public Sub SetFIXANull()
            Me(Me.tabletbDemonstrativo.FIXAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property VARIAVEL() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.VARIAVELColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VARIAVEL' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.VARIAVELColumn) = value
            End Set
        End Property

        Public Function IsVARIAVELNull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.VARIAVELColumn)
        End Function

        Public Sub SetVARIAVELNull()
            Me(Me.tabletbDemonstrativo.VARIAVELColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Stored, not computed: the table holds no expression linking this to BRUTO, DESCONTO or
        ''' the expense columns, so each is assigned on its own and can disagree with the others.
        ''' </summary>
        Public Property TOTAL_LIQUIDO() As String
            Get
                Try
                    Return CType(Me(Me.tabletbDemonstrativo.TOTAL_LIQUIDOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TOTAL_LIQUIDO' in table 'tbDemonstrativo' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tabletbDemonstrativo.TOTAL_LIQUIDOColumn) = value
            End Set
        End Property

        Public Function IsTOTAL_LIQUIDONull() As Boolean
            Return Me.IsNull(Me.tabletbDemonstrativo.TOTAL_LIQUIDOColumn)
        End Function

        Public Sub SetTOTAL_LIQUIDONull()
            Me(Me.tabletbDemonstrativo.TOTAL_LIQUIDOColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Argument for tbDemonstrativo's typed row events: the typed row plus the DataRowAction,
    ''' readable but never replaced after construction.
    ''' </summary>
    Public Class tbDemonstrativoRowChangeEvent
        Inherits Global.System.EventArgs

        Private ReadOnly eventRow As tbDemonstrativoRow
        Private ReadOnly eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As tbDemonstrativoRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As tbDemonstrativoRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Partial Public Class TB_CURVADataTable

        ''' <summary>
        ''' Copies a table's settings into a new TB_CURVA table; it adds no columns and copies no
        ''' rows. The source must belong to a DataSet, since table.DataSet is read unguarded and a
        ''' table without one throws NullReferenceException.
        ''' </summary>
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            ' Copied only when it differs from the data set's setting, so a table that followed
            ' its data set keeps doing so instead of pinning the value.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Cultures are compared by name: two CultureInfo objects both named pt-BR count as
            ' equal and leave Locale inherited.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            ' Same rule as for case sensitivity: a namespace equal to the data set's stays
            ' inherited rather than set on the table.
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            ' Prefix and MinimumCapacity are copied as they are, with no comparison against the
            ' data set.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Returns the field set by InitClass or InitVars; after InitVars on a table without a
        ''' column of this name it is Nothing, and the row property using it then fails.
        ''' </summary>
        Public ReadOnly Property COD_LINHA_PRODUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_LINHA_PRODUTO
            End Get
        End Property

        Public ReadOnly Property DSC_LINHA_PRODUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_LINHA_PRODUTO
            End Get
        End Property

        Public ReadOnly Property QTD_ITENSColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_ITENS
            End Get
        End Property

        Public ReadOnly Property QTD_PRODUTOSColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_PRODUTOS
            End Get
        End Property

        Public ReadOnly Property QTD_ZEROSColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_ZEROS
            End Get
        End Property

        Public ReadOnly Property CURVA_ABCQColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCURVA_ABCQ
            End Get
        End Property

        Public ReadOnly Property PER_ABCColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPER_ABC
            End Get
        End Property

        Public ReadOnly Property PER_NIVELColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPER_NIVEL
            End Get
        End Property

        Public ReadOnly Property PER_GERALColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPER_GERAL
            End Get
        End Property

        ''' <summary>
        ''' Hidden from designers' property grids; it is the same number as Rows.Count.
        ''' </summary>
        <Global.System.ComponentModel.Browsable(False)>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Default property, so table(i) gives the typed row; an index outside 0 to Count - 1
        ''' throws IndexOutOfRangeException from the row collection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As TB_CURVARow
            Get
                Return CType(Me.Rows(index), TB_CURVARow)
            End Get
        End Property

        ''' <summary>
        ''' Raised from OnRowChanging before the change is applied; an exception thrown by a handler
        ''' propagates to the code making the change.
        ''' </summary>
        Public Event TB_CURVARowChanging As TB_CURVARowChangeEventHandler

        ''' <summary>
        ''' Raised from OnRowChanged once the change is in place, after the base RowChanged handlers
        ''' have run.
        ''' </summary>
        Public Event TB_CURVARowChanged As TB_CURVARowChangeEventHandler

        ''' <summary>
        ''' Raised before a row is marked deleted, while its current values can still be read.
        ''' </summary>
        Public Event TB_CURVARowDeleting As TB_CURVARowChangeEventHandler

        ''' <summary>
        ''' Raised after deletion; reading a typed property of e.Row then throws
        ''' DeletedRowInaccessibleException, which the getters do not catch, so handlers read the
        ''' Original version through the base indexer instead.
        ''' </summary>
        Public Event TB_CURVARowDeleted As TB_CURVARowChangeEventHandler

        ''' <summary>
        ''' The row must come from this table's NewTB_CURVARow: a row already in this or another
        ''' table makes Rows.Add throw ArgumentException.
        ''' </summary>
        Public Overloads Sub AddTB_CURVARow(ByVal row As TB_CURVARow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' NewRow builds the row through NewRowFromBuilder, so the cast always succeeds. The row
        ''' stays detached until AddTB_CURVARow, and InitClass gives the columns no default value,
        ''' so its cells start as DBNull and every getter throws until set.
        ''' </summary>
        Public Function NewTB_CURVARow() As TB_CURVARow
            Return CType(Me.NewRow, TB_CURVARow)
        End Function

        ''' <summary>
        ''' Rows.Remove deletes the row and accepts the change at once, so no Deleted row remains
        ''' for a later update; call Delete on the row when the deletion has to stay pending.
        ''' </summary>
        Public Sub RemoveTB_CURVARow(ByVal row As TB_CURVARow)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Copies the structure, not the rows.
        ''' </summary>
        Public Overrides Function Clone() As Global.System.Data.DataTable
            ' Base Clone makes the new table with CreateInstance, so the cast holds, and gives it
            ' copies of this table's columns.
            Dim cln As TB_CURVADataTable = CType(MyBase.Clone, TB_CURVADataTable)
            ' The clone's cached column fields must point at its own copied columns; without
            ' InitVars its row properties would use fields that do not belong to the clone's
            ' columns.
            cln.InitVars
            Return cln
        End Function

        ''' <summary>
        ''' Clone and Copy call this, so their result is a TB_CURVADataTable rather than a plain
        ''' DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New TB_CURVADataTable()
        End Function

        ''' <summary>
        ''' Rebinds each cached field to the column of the same name; a name not found gives Nothing
        ''' rather than an error, so a renamed column shows up only when a row property uses it.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnCOD_LINHA_PRODUTO = MyBase.Columns("COD_LINHA_PRODUTO")
            Me.columnDSC_LINHA_PRODUTO = MyBase.Columns("DSC_LINHA_PRODUTO")
            Me.columnQTD_ITENS = MyBase.Columns("QTD_ITENS")
            Me.columnQTD_PRODUTOS = MyBase.Columns("QTD_PRODUTOS")
            Me.columnQTD_ZEROS = MyBase.Columns("QTD_ZEROS")
            Me.columnCURVA_ABCQ = MyBase.Columns("CURVA_ABCQ")
            Me.columnPER_ABC = MyBase.Columns("PER_ABC")
            Me.columnPER_NIVEL = MyBase.Columns("PER_NIVEL")
            Me.columnPER_GERAL = MyBase.Columns("PER_GERAL")
        End Sub

        ''' <summary>
        ''' Builds the schema: nine String columns in this order, which sets their ordinals
        ''' (COD_LINHA_PRODUTO is 0, PER_GERAL is 8). Each column's field is set before it is added,
        ''' so InitVars afterwards finds the same objects by name.
        ''' </summary>
        Private Sub InitClass()
            ' Nothing as the expression keeps the column stored rather than computed;
            ' MappingType.Element writes it as a child element in XML.
            Me.columnCOD_LINHA_PRODUTO = New Global.System.Data.DataColumn("COD_LINHA_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_LINHA_PRODUTO)
            Me.columnDSC_LINHA_PRODUTO = New Global.System.Data.DataColumn("DSC_LINHA_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_LINHA_PRODUTO)
            ' Even counts are String, so a DataView sort by QTD_ITENS orders "100" before "20".
            Me.columnQTD_ITENS = New Global.System.Data.DataColumn("QTD_ITENS", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_ITENS)
            Me.columnQTD_PRODUTOS = New Global.System.Data.DataColumn("QTD_PRODUTOS", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_PRODUTOS)
            Me.columnQTD_ZEROS = New Global.System.Data.DataColumn("QTD_ZEROS", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_ZEROS)
            ' The curve class is text, set by whoever fills the table; the table computes nothing
            ' for it.
            Me.columnCURVA_ABCQ = New Global.System.Data.DataColumn("CURVA_ABCQ", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCURVA_ABCQ)
            ' The three percentages are text too; Compute or Select comparisons on them work on
            ' characters, not numbers.
            Me.columnPER_ABC = New Global.System.Data.DataColumn("PER_ABC", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPER_ABC)
            Me.columnPER_NIVEL = New Global.System.Data.DataColumn("PER_NIVEL", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPER_NIVEL)
            Me.columnPER_GERAL = New Global.System.Data.DataColumn("PER_GERAL", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPER_GERAL)
        End Sub

        ''' <summary>
        ''' DataTable calls this for every row it creates, from NewRow or while loading, which is
        ''' what lets Item and the event overrides cast rows to TB_CURVARow without failing.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New TB_CURVARow(builder)
        End Function

        ''' <summary>
        ''' The DataTable uses this type when it builds arrays of its rows, so those arrays can be
        ''' cast to TB_CURVARow arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(TB_CURVARow)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' Base first: handlers on the plain RowChanged event run before the typed
            ' TB_CURVARowChanged handlers below.
            MyBase.OnRowChanged(e)
            ' e.Action passes through unchanged, so typed handlers see the same Add, Change,
            ' Commit or other action as the base event.
            RaiseEvent TB_CURVARowChanged(Me, New TB_CURVARowChangeEvent(CType(e.Row, TB_CURVARow), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' The base RowChanging handlers run first; if one throws, the typed event is not
            ' raised and the exception reaches the caller making the change.
            MyBase.OnRowChanging(e)
            RaiseEvent TB_CURVARowChanging(Me, New TB_CURVARowChangeEvent(CType(e.Row, TB_CURVARow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' Raised after the row is marked deleted, so both the base and typed handlers see a
            ' row whose current values can no longer be read.
            MyBase.OnRowDeleted(e)
            RaiseEvent TB_CURVARowDeleted(Me, New TB_CURVARowChangeEvent(CType(e.Row, TB_CURVARow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' Deleting handlers can still read e.Row's typed properties, because the row has not
            ' yet been marked deleted.
            MyBase.OnRowDeleting(e)
            RaiseEvent TB_CURVARowDeleting(Me, New TB_CURVARowChangeEvent(CType(e.Row, TB_CURVARow), e.Action))
        End Sub
    End Class

    Partial Public Class TB_CURVARow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' TB_CURVA rows are built only through the table's NewRowFromBuilder, which passes the
        ''' builder tying the row to this table.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' Cached typed table; the cast throws InvalidCastException if the row's table is of
            ' another type.
            Me.tableTB_CURVA = CType(Me.Table, TB_CURVADataTable)
        End Sub

        ''' <summary>
        ''' Product line code as text; a DBNull cell makes this getter throw StrongTypingException,
        ''' so test IsCOD_LINHA_PRODUTONull first.
        ''' </summary>
        Public Property COD_LINHA_PRODUTO() As String
            Get
                Try
                    Return CType(Me(Me.tableTB_CURVA.COD_LINHA_PRODUTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_LINHA_PRODUTO' in table 'TB_CURVA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableTB_CURVA.COD_LINHA_PRODUTOColumn) = value
            End Set
        End Property

        Public Function IsCOD_LINHA_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableTB_CURVA.COD_LINHA_PRODUTOColumn)
        End Function

        Public Sub SetCOD_LINHA_PRODUTONull()
            Me(Me.tableTB_CURVA.COD_LINHA_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property DSC_LINHA_PRODUTO() As String
            Get
                Try
                    Return CType(Me(Me.tableTB_CURVA.DSC_LINHA_PRODUTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_LINHA_PRODUTO' in table 'TB_CURVA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableTB_CURVA.DSC_LINHA_PRODUTOColumn) = value
            End Set
        End Property

        Public Function IsDSC_LINHA_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableTB_CURVA.DSC_LINHA_PRODUTOColumn)
        End Function

        Public Sub SetDSC_LINHA_PRODUTONull()
            Me(Me.tableTB_CURVA.DSC_LINHA_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Count held as text: adding QTD_ITENS and QTD_PRODUTOS with + on the raw strings
        ''' concatenates them, so "4" + "6" gives "46".
        ''' </summary>
        Public Property QTD_ITENS() As String
            Get
                Try
                    Return CType(Me(Me.tableTB_CURVA.QTD_ITENSColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_ITENS' in table 'TB_CURVA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableTB_CURVA.QTD_ITENSColumn) = value
            End Set
        End Property

        Public Function IsQTD_ITENSNull() As Boolean
            Return Me.IsNull(Me.tableTB_CURVA.QTD_ITENSColumn)
        End Function

        Public Sub SetQTD_ITENSNull()
            Me(Me.tableTB_CURVA.QTD_ITENSColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property QTD_PRODUTOS() As String
            Get
                Try
                    Return CType(Me(Me.tableTB_CURVA.QTD_PRODUTOSColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_PRODUTOS' in table 'TB_CURVA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableTB_CURVA.QTD_PRODUTOSColumn) = value
            End Set
        End Property

        Public Function IsQTD_PRODUTOSNull() As Boolean
            Return Me.IsNull(Me.tableTB_CURVA.QTD_PRODUTOSColumn)
        End Function

        Public Sub SetQTD_PRODUTOSNull()
            Me(Me.tableTB_CURVA.QTD_PRODUTOSColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Count held as text; IsQTD_ZEROSNull tells DBNull apart from "0", which is an ordinary
        ''' value.
        ''' </summary>
        Public Property QTD_ZEROS() As String
            Get
                Try
                    Return CType(Me(Me.tableTB_CURVA.QTD_ZEROSColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_ZEROS' in table 'TB_CURVA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableTB_CURVA.QTD_ZEROSColumn) = value
            End Set
        End Property

        Public Function IsQTD_ZEROSNull() As Boolean
            Return Me.IsNull(Me.tableTB_CURVA.QTD_ZEROSColumn)
        End Function

        ''' <summary>
        ''' Class letter or code as stored by the filler; reading it while DBNull throws
        ''' StrongTypingException, and DataRow.IsNull on the table's CURVA_ABCQColumn tells that
        ''' case apart.
        ''' </summary>
        Public Property CURVA_ABCQ() As String
            Get
                Try
                    Return CType(Me(Me.tableTB_CURVA.CURVA_ABCQColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'CURVA_ABCQ' in table 'TB_CURVA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableTB_CURVA.CURVA_ABCQColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Percentage held as text; the row does not derive it from PER_NIVEL or PER_GERAL, each
        ''' holding only what was assigned.
        ''' </summary>
        Public Property PER_ABC() As String
            Get
                Try
                    Return CType(Me(Me.tableTB_CURVA.PER_ABCColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PER_ABC' in table 'TB_CURVA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableTB_CURVA.PER_ABCColumn) = value
            End Set
        End Property

        Public Property PER_NIVEL() As String
            Get
                Try
                    Return CType(Me(Me.tableTB_CURVA.PER_NIVELColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PER_NIVEL' in table 'TB_CURVA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableTB_CURVA.PER_NIVELColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Last TB_CURVA column, read and written as a plain string like the rest.
        ''' </summary>
        Public Property PER_GERAL() As String
            Get
                Try
                    Return CType(Me(Me.tableTB_CURVA.PER_GERALColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PER_GERAL' in table 'TB_CURVA' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableTB_CURVA.PER_GERALColumn) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Argument for TB_CURVA's four typed events, built by the table's OnRow overrides with the
    ''' cast row and the base event's action.
    ''' </summary>
    Public Class TB_CURVARowChangeEvent
        Inherits Global.System.EventArgs

        Private ReadOnly eventRow As TB_CURVARow
        Private ReadOnly eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As TB_CURVARow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As TB_CURVARow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Partial Public Class EstoqueLinhaDataTable

        ''' <summary>
        ''' Builds a fresh EstoqueLinha table with its own columns, unlike the copy constructor that
        ''' follows.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.TableName = "EstoqueLinha"
            ' BeginInit and EndInit bracket InitClass, so the column additions are handled as one
            ' initialization finished by EndInit.
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub

        ''' <summary>
        ''' Copies name, capacity and prefix from an existing table and inherits case sensitivity,
        ''' locale and namespace from the data set unless the source overrode them; columns are not
        ''' created here.
        ''' </summary>
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            ' Set only when it differs from the data set's setting, so a table that followed its
            ' data set keeps following it.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Compares culture names, so equal names such as pt-BR leave Locale inherited even if
            ' the objects differ.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Cached column for the store description; the property returns whatever field InitClass
        ''' or InitVars last stored.
        ''' </summary>
        Public ReadOnly Property DSC_LOJAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_LOJA
            End Get
        End Property

        Public ReadOnly Property DSC_LINHA_PRODUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_LINHA_PRODUTO
            End Get
        End Property

        ''' <summary>
        ''' Stock quantity column, held as text like the other columns this table's rows read.
        ''' </summary>
        Public ReadOnly Property QTA_ESTOQUEColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTA_ESTOQUE
            End Get
        End Property

        ''' <summary>
        ''' Purchase value column; VALOR_PMU beside it is a separate column, and the table links no
        ''' expression between them.
        ''' </summary>
        Public ReadOnly Property VALOR_COMPRAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_COMPRA
            End Get
        End Property

        Public ReadOnly Property VALOR_PMUColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_PMU
            End Get
        End Property

        Public ReadOnly Property VENDASColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVENDAS
            End Get
        End Property

        ''' <summary>
        ''' Days column; no expression ties it to other columns here, so it holds what was loaded.
        ''' </summary>
        Public ReadOnly Property DIASColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDIAS
            End Get
        End Property

        ''' <summary>
        ''' The one mixed-case column name here; name lookups on a DataColumnCollection ignore case
        ''' unless two names differ only by case, so "TOTAL" also finds it.
        ''' </summary>
        Public ReadOnly Property TotalColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTotal
            End Get
        End Property

        Public ReadOnly Property VALOR_VENDAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA
            End Get
        End Property

        Public ReadOnly Property QTD_ITENSColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_ITENS
            End Get
        End Property

        Public ReadOnly Property CURVA_ABCQColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCURVA_ABCQ
            End Get
        End Property

        ''' <summary>
        ''' Hidden from designers' property grids; equal to Rows.Count.
        ''' </summary>
        <Global.System.ComponentModel.Browsable(False)>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Default property: table(i) returns the typed row, and an out-of-range index throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As EstoqueLinhaRow
            Get
                Return CType(Me.Rows(index), EstoqueLinhaRow)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Argument for EstoqueLinha's typed row events, pairing the typed row with the action that
    ''' fired.
    ''' </summary>
    Public Class EstoqueLinhaRowChangeEvent
        Inherits Global.System.EventArgs

        Private ReadOnly eventRow As EstoqueLinhaRow
        Private ReadOnly eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As EstoqueLinhaRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As EstoqueLinhaRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Partial Public Class LUCRATIVIDADERow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' True only for DBNull in the sale value; an empty string is not null and returns False.
        ''' </summary>
        Public Function IsVLR_VENDANull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.VLR_VENDAColumn)
        End Function

        ''' <summary>
        ''' Clears the sale value to DBNull; a typed read of that column then throws
        ''' StrongTypingException until a string is set again.
        ''' </summary>
        Public Sub SetVLR_VENDANull()
            Me(Me.tableLUCRATIVIDADE.VLR_VENDAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVLR_PMUNull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.VLR_PMUColumn)
        End Function

        Public Sub SetVLR_PMUNull()
            Me(Me.tableLUCRATIVIDADE.VLR_PMUColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Gross profit can be set to DBNull on its own; nothing here recomputes it from VLR_VENDA
        ''' or VLR_PMU.
        ''' </summary>
        Public Function IsVLR_LUCRO_BRUTONull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.VLR_LUCRO_BRUTOColumn)
        End Function

        Public Sub SetVLR_LUCRO_BRUTONull()
            Me(Me.tableLUCRATIVIDADE.VLR_LUCRO_BRUTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVLR_DESCONTONull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.VLR_DESCONTOColumn)
        End Function

        Public Sub SetVLR_DESCONTONull()
            Me(Me.tableLUCRATIVIDADE.VLR_DESCONTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVLR_IMPOSTONull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.VLR_IMPOSTOColumn)
        End Function

        Public Sub SetVLR_IMPOSTONull()
            Me(Me.tableLUCRATIVIDADE.VLR_IMPOSTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVLR_COMISSAONull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.VLR_COMISSAOColumn)
        End Function

        Public Sub SetVLR_COMISSAONull()
            Me(Me.tableLUCRATIVIDADE.VLR_COMISSAOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Net profit is cleared and tested on its own; it is not derived from gross profit,
        ''' discount, tax or commission inside the row.
        ''' </summary>
        Public Function IsVLR_LUCRO_LIQUIDONull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.VLR_LUCRO_LIQUIDOColumn)
        End Function

        Public Sub SetVLR_LUCRO_LIQUIDONull()
            Me(Me.tableLUCRATIVIDADE.VLR_LUCRO_LIQUIDOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Product code null test; with the product code null, DSC_PRODUTO is left as it was.
        ''' </summary>
        Public Function IsCOD_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.COD_PRODUTOColumn)
        End Function

        Public Sub SetCOD_PRODUTONull()
            Me(Me.tableLUCRATIVIDADE.COD_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsDSC_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.DSC_PRODUTOColumn)
        End Function

        Public Sub SetDSC_PRODUTONull()
            Me(Me.tableLUCRATIVIDADE.DSC_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsDSC_GRUPO_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.DSC_GRUPO_PRODUTOColumn)
        End Function

        Public Sub SetDSC_GRUPO_PRODUTONull()
            Me(Me.tableLUCRATIVIDADE.DSC_GRUPO_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Purchase value held as text; DBNull makes this getter throw StrongTypingException, so
        ''' test IsVLR_COMPRANull first.
        ''' </summary>
        Public Property VLR_COMPRA() As String
            Get
                Try
                    Return CType(Me(Me.tableLUCRATIVIDADE.VLR_COMPRAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_COMPRA' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableLUCRATIVIDADE.VLR_COMPRAColumn) = value
            End Set
        End Property

        Public Function IsVLR_COMPRANull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.VLR_COMPRAColumn)
        End Function

        Public Sub SetVLR_COMPRANull()
            Me(Me.tableLUCRATIVIDADE.VLR_COMPRAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Profit percentage held as text and not computed from VLR_COMPRA or the sale value here;
        ''' parse it with CDec to compare.
        ''' </summary>
        Public Property PER_LUCRO() As String
            Get
                Try
                    Return CType(Me(Me.tableLUCRATIVIDADE.PER_LUCROColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PER_LUCRO' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableLUCRATIVIDADE.PER_LUCROColumn) = value
            End Set
        End Property

        Public Function IsPER_LUCRONull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.PER_LUCROColumn)
        End Function

        Public Sub SetPER_LUCRONull()
            Me(Me.tableLUCRATIVIDADE.PER_LUCROColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Ordered quantity held as text, so numeric sorting or totals need a conversion first.
        ''' </summary>
        Public Property QTD_PEDIDO() As String
            Get
                Try
                    Return CType(Me(Me.tableLUCRATIVIDADE.QTD_PEDIDOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_PEDIDO' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableLUCRATIVIDADE.QTD_PEDIDOColumn) = value
            End Set
        End Property

        Public Function IsQTD_PEDIDONull() As Boolean
            Return Me.IsNull(Me.tableLUCRATIVIDADE.QTD_PEDIDOColumn)
        End Function

        Public Sub SetQTD_PEDIDONull()
            Me(Me.tableLUCRATIVIDADE.QTD_PEDIDOColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Argument for LUCRATIVIDADE's typed row events: the typed row and its DataRowAction, both
    ''' fixed at construction.
    ''' </summary>
    Public Class LUCRATIVIDADERowChangeEvent
        Inherits Global.System.EventArgs

        Private ReadOnly eventRow As LUCRATIVIDADERow
        Private ReadOnly eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As LUCRATIVIDADERow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As LUCRATIVIDADERow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Partial Public Class EstoqueDataTable

        ''' <summary>
        ''' Raised from OnRowDeleted after the row is marked deleted; typed property reads on e.Row
        ''' then throw DeletedRowInaccessibleException.
        ''' </summary>
        Public Event EstoqueRowDeleted As EstoqueRowChangeEventHandler

        ''' <summary>
        ''' Adds a row made by NewEstoqueRow; a row already in this or another table makes Rows.Add
        ''' throw ArgumentException.
        ''' </summary>
        Public Overloads Sub AddEstoqueRow(ByVal row As EstoqueRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' The cast always succeeds because NewRow goes through NewRowFromBuilder; the row stays
        ''' detached, raising no table row events, until AddEstoqueRow.
        ''' </summary>
        Public Function NewEstoqueRow() As EstoqueRow
            Return CType(Me.NewRow, EstoqueRow)
        End Function

        ''' <summary>
        ''' Removes at once rather than leaving the row in Deleted state, so the removal is not kept
        ''' as a pending change.
        ''' </summary>
        Public Sub RemoveEstoqueRow(ByVal row As EstoqueRow)
            Me.Rows.Remove(row)
        End Sub

        Public Overrides Function Clone() As Global.System.Data.DataTable
            ' CreateInstance makes the clone an EstoqueDataTable, so this cast holds; the clone
            ' gets copies of the columns but no rows.
            Dim cln As EstoqueDataTable = CType(MyBase.Clone, EstoqueDataTable)
            ' Points the clone's cached column fields at its own copied columns instead of leaving
            ' them on fields that are not its columns.
            cln.InitVars
            Return cln
        End Function

        ''' <summary>
        ''' Used by Clone and Copy so copies stay typed.
        ''' </summary>
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New EstoqueDataTable()
        End Function

        ''' <summary>
        ''' Finds each column by name; a name not present gives Nothing, which later surfaces when a
        ''' row property uses that column.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnCOD_LOJA = MyBase.Columns("COD_LOJA")
            Me.columnCOD_PRODUTO = MyBase.Columns("COD_PRODUTO")
            Me.columnDSC_PRODUTO = MyBase.Columns("DSC_PRODUTO")
            Me.columnDSC_LOJA = MyBase.Columns("DSC_LOJA")
            Me.columnQTD_EMBALAGEM = MyBase.Columns("QTD_EMBALAGEM")
            Me.columnQTD_ESTOQUE_LOCAL = MyBase.Columns("QTD_ESTOQUE_LOCAL")
            Me.columnQTD_ESTOQUE_ONLINE = MyBase.Columns("QTD_ESTOQUE_ONLINE")
        End Sub

        ''' <summary>
        ''' Seven String columns in this order, setting their ordinals from COD_LOJA at 0 to
        ''' QTD_ESTOQUE_ONLINE at 6; each field is assigned before Columns.Add so InitVars later
        ''' finds the same objects by name.
        ''' </summary>
        Private Sub InitClass()
            Me.columnCOD_LOJA = New Global.System.Data.DataColumn("COD_LOJA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_LOJA)
            Me.columnCOD_PRODUTO = New Global.System.Data.DataColumn("COD_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO)
            Me.columnDSC_PRODUTO = New Global.System.Data.DataColumn("DSC_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO)
            Me.columnDSC_LOJA = New Global.System.Data.DataColumn("DSC_LOJA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_LOJA)
            ' Pack quantity is text, so sorting or filtering by it compares characters.
            Me.columnQTD_EMBALAGEM = New Global.System.Data.DataColumn("QTD_EMBALAGEM", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_EMBALAGEM)
            ' Local and online stock are two independent text columns; the table keeps no rule
            ' between them, so a difference shows only what was loaded into each.
            Me.columnQTD_ESTOQUE_LOCAL = New Global.System.Data.DataColumn("QTD_ESTOQUE_LOCAL", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_ESTOQUE_LOCAL)
            Me.columnQTD_ESTOQUE_ONLINE = New Global.System.Data.DataColumn("QTD_ESTOQUE_ONLINE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_ESTOQUE_ONLINE)
        End Sub

        ''' <summary>
        ''' Every row the table creates, whether by NewRow or while loading, becomes an EstoqueRow,
        ''' which lets the casts in Item and the event overrides succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New EstoqueRow(builder)
        End Function

        ''' <summary>
        ''' Used by the table when it builds arrays of its rows, so those arrays hold EstoqueRow
        ''' elements.
        ''' </summary>
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(EstoqueRow)
        End Function

        ''' <summary>
        ''' Base RowChanged handlers run first, then typed EstoqueRowChanged handlers with the same
        ''' action.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent EstoqueRowChanged(Me, New EstoqueRowChangeEvent(CType(e.Row, EstoqueRow), e.Action))
        End Sub

        ''' <summary>
        ''' Base RowChanging first; an exception from any handler stops the typed event and
        ''' propagates to the code making the change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent EstoqueRowChanging(Me, New EstoqueRowChangeEvent(CType(e.Row, EstoqueRow), e.Action))
        End Sub

        ''' <summary>
        ''' After the deletion; both events see a row whose current values can no longer be read.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent EstoqueRowDeleted(Me, New EstoqueRowChangeEvent(CType(e.Row, EstoqueRow), e.Action))
        End Sub

        ''' <summary>
        ''' Before the deletion, so handlers can still read e.Row's typed properties.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent EstoqueRowDeleting(Me, New EstoqueRowChangeEvent(CType(e.Row, EstoqueRow), e.Action))
        End Sub
    End Class

    Partial Public Class EstoqueRow
        Inherits Global.System.Data.DataRow
        ''' <summary>
        ''' Estoque's typed table, cached once so each property uses its column field directly.
        ''' </summary>
        Private tableEstoque As EstoqueDataTable

        ''' <summary>
        ''' The builder comes from the table's NewRowFromBuilder; the cast that follows throws
        ''' InvalidCastException if the row sits in another type of table.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableEstoque = CType(Me.Table, EstoqueDataTable)
        End Sub

        ''' <summary>
        ''' Store code as text; reading DBNull throws StrongTypingException, so check IsCOD_LOJANull
        ''' first.
        ''' </summary>
        Public Property COD_LOJA() As String
            Get
                Try
                    Return CType(Me(Me.tableEstoque.COD_LOJAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_LOJA' in table 'Estoque' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableEstoque.COD_LOJAColumn) = value
            End Set
        End Property

        Public Function IsCOD_LOJANull() As Boolean
            Return Me.IsNull(Me.tableEstoque.COD_LOJAColumn)
        End Function

        Public Sub SetCOD_LOJANull()
            Me(Me.tableEstoque.COD_LOJAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property COD_PRODUTO() As String
            Get
                Try
                    Return CType(Me(Me.tableEstoque.COD_PRODUTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_PRODUTO' in table 'Estoque' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableEstoque.COD_PRODUTOColumn) = value
            End Set
        End Property

        Public Function IsCOD_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableEstoque.COD_PRODUTOColumn)
        End Function

        Public Sub SetCOD_PRODUTONull()
            Me(Me.tableEstoque.COD_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property DSC_PRODUTO() As String
            Get
                Try
                    Return CType(Me(Me.tableEstoque.DSC_PRODUTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_PRODUTO' in table 'Estoque' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableEstoque.DSC_PRODUTOColumn) = value
            End Set
        End Property

        Public Function IsDSC_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableEstoque.DSC_PRODUTOColumn)
        End Function

        Public Sub SetDSC_PRODUTONull()
            Me(Me.tableEstoque.DSC_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property DSC_LOJA() As String
            Get
                Try
                    Return CType(Me(Me.tableEstoque.DSC_LOJAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_LOJA' in table 'Estoque' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableEstoque.DSC_LOJAColumn) = value
            End Set
        End Property

        Public Function IsDSC_LOJANull() As Boolean
            Return Me.IsNull(Me.tableEstoque.DSC_LOJAColumn)
        End Function

        Public Sub SetDSC_LOJANull()
            Me(Me.tableEstoque.DSC_LOJAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Pack quantity as text; converting "12" with CInt gives 12, but an empty string fails to
        ''' convert, and IsQTD_EMBALAGEMNull reports only DBNull, not "".
        ''' </summary>
        Public Property QTD_EMBALAGEM() As String
            Get
                Try
                    Return CType(Me(Me.tableEstoque.QTD_EMBALAGEMColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_EMBALAGEM' in table 'Estoque' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableEstoque.QTD_EMBALAGEMColumn) = value
            End Set
        End Property

        Public Function IsQTD_EMBALAGEMNull() As Boolean
            Return Me.IsNull(Me.tableEstoque.QTD_EMBALAGEMColumn)
        End Function

        Public Sub SetQTD_EMBALAGEMNull()
            Me(Me.tableEstoque.QTD_EMBALAGEMColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Local stock as text; parse it before comparing with QTD_ESTOQUE_ONLINE, since "9"
        ''' compares greater than "10" as strings.
        ''' </summary>
        Public Property QTD_ESTOQUE_LOCAL() As String
            Get
                Try
                    Return CType(Me(Me.tableEstoque.QTD_ESTOQUE_LOCALColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_ESTOQUE_LOCAL' in table 'Estoque' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableEstoque.QTD_ESTOQUE_LOCALColumn) = value
            End Set
        End Property

        Public Function IsQTD_ESTOQUE_LOCALNull() As Boolean
            Return Me.IsNull(Me.tableEstoque.QTD_ESTOQUE_LOCALColumn)
        End Function

        Public Sub SetQTD_ESTOQUE_LOCALNull()
            Me(Me.tableEstoque.QTD_ESTOQUE_LOCALColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Online stock as text, stored and read without any tie to the local figure.
        ''' </summary>
        Public Property QTD_ESTOQUE_ONLINE() As String
            Get
                Try
                    Return CType(Me(Me.tableEstoque.QTD_ESTOQUE_ONLINEColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_ESTOQUE_ONLINE' in table 'Estoque' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableEstoque.QTD_ESTOQUE_ONLINEColumn) = value
            End Set
        End Property

        Public Function IsQTD_ESTOQUE_ONLINENull() As Boolean
            Return Me.IsNull(Me.tableEstoque.QTD_ESTOQUE_ONLINEColumn)
        End Function

        Public Sub SetQTD_ESTOQUE_ONLINENull()
            Me(Me.tableEstoque.QTD_ESTOQUE_ONLINEColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Argument for Estoque's typed row events, carrying the typed row and the base event's
    ''' DataRowAction.
    ''' </summary>
    Public Class EstoqueRowChangeEvent
        Inherits Global.System.EventArgs

        Private ReadOnly eventRow As EstoqueRow
        Private ReadOnly eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As EstoqueRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As EstoqueRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Partial Public Class ProdNaoVendidoDataTable

        ''' <summary>
        ''' Builds a new ProdNaoVendido table with its columns; the copy constructor after it
        ''' creates none.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.TableName = "ProdNaoVendido"
            ' BeginInit and EndInit bracket InitClass so the columns are added as one
            ' initialization.
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub

        ''' <summary>
        ''' Copies settings from a table that belongs to a data set; a table without a DataSet makes
        ''' the comparisons throw NullReferenceException.
        ''' </summary>
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            ' Only a setting that differs from the data set's is copied, leaving the rest
            ' inherited.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Returns the cached column, which row properties use to reach the product code cell.
        ''' </summary>
        Public ReadOnly Property COD_PRODUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO
            End Get
        End Property

        Public ReadOnly Property DSC_PRODUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO
            End Get
        End Property

        Public ReadOnly Property COD_LINHA_PRODUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_LINHA_PRODUTO
            End Get
        End Property

        Public ReadOnly Property DSC_LINHA_PRODUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_LINHA_PRODUTO
            End Get
        End Property

        Public ReadOnly Property QTA_EMBALAGEMColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTA_EMBALAGEM
            End Get
        End Property

        ''' <summary>
        ''' The quantity and value rank columns are separate; the table ranks nothing itself and
        ''' holds only what was loaded.
        ''' </summary>
        Public ReadOnly Property CURVA_RANKQColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCURVA_RANKQ
            End Get
        End Property

        Public ReadOnly Property CURVA_RANKVColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCURVA_RANKV
            End Get
        End Property

        ''' <summary>
        ''' Calculated and informed demand are two independent columns, neither derived from the
        ''' other here.
        ''' </summary>
        Public ReadOnly Property QTA_DEMANDA_CALCULADAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTA_DEMANDA_CALCULADA
            End Get
        End Property

        Public ReadOnly Property QTA_DEMANDA_INFORMADAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTA_DEMANDA_INFORMADA
            End Get
        End Property

        Public ReadOnly Property QTA_ESTOQUE_MINIMOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTA_ESTOQUE_MINIMO
            End Get
        End Property

        ''' <summary>
        ''' Days without sale and days without purchase are stored values, not computed from
        ''' DTA_ULTIMA_VENDA or DTA_ULTIMA_COMPRA.
        ''' </summary>
        Public ReadOnly Property NRO_DIAS_SEM_VENDAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNRO_DIAS_SEM_VENDA
            End Get
        End Property

        Public ReadOnly Property NRO_DIAS_SEM_COMPRASColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNRO_DIAS_SEM_COMPRAS
            End Get
        End Property

        ''' <summary>
        ''' Last sale date column; its rows expose it as text.
        ''' </summary>
        Public ReadOnly Property DTA_ULTIMA_VENDAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDTA_ULTIMA_VENDA
            End Get
        End Property

        Public ReadOnly Property DTA_ULTIMA_COMPRAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDTA_ULTIMA_COMPRA
            End Get
        End Property

        Public ReadOnly Property QTA_ESTOQUEColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTA_ESTOQUE
            End Get
        End Property

        Public ReadOnly Property NRO_DIAS_VENDAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNRO_DIAS_VENDA
            End Get
        End Property

        Public ReadOnly Property NRO_DIAS_COMPRAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNRO_DIAS_COMPRA
            End Get
        End Property

        ''' <summary>
        ''' Product status column, the last of the table's columns.
        ''' </summary>
        Public ReadOnly Property STATUS_PRODUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTATUS_PRODUTO
            End Get
        End Property

        ''' <summary>
        ''' Hidden from designers' property grids; same number as Rows.Count.
        ''' </summary>
        <Global.System.ComponentModel.Browsable(False)>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Default property for typed indexed access; an out-of-range index throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As ProdNaoVendidoRow
            Get
                Return CType(Me.Rows(index), ProdNaoVendidoRow)
            End Get
        End Property

        ''' <summary>
        ''' Typed event raised before a row change is applied; handlers receive a
        ''' ProdNaoVendidoRowChangeEvent.
        ''' </summary>
        Public Event ProdNaoVendidoRowChanging As ProdNaoVendidoRowChangeEventHandler

        Public Event ProdNaoVendidoRowChanged As ProdNaoVendidoRowChangeEventHandler

        ''' <summary>
        ''' Typed event raised before a row is marked deleted, while its values can still be read.
        ''' </summary>
        Public Event ProdNaoVendidoRowDeleting As ProdNaoVendidoRowChangeEventHandler
    End Class

    Partial Public Class ProdNaoVendidoRow
        Inherits Global.System.Data.DataRow
        ''' <summary>
        ''' ProdNaoVendido's typed table, cast once in the constructor for use by every property.
        ''' </summary>
        Private tableProdNaoVendido As ProdNaoVendidoDataTable

        ''' <summary>
        ''' Built from the table's DataRowBuilder; the cast that follows fails with
        ''' InvalidCastException for a table of another type.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableProdNaoVendido = CType(Me.Table, ProdNaoVendidoDataTable)
        End Sub

        ''' <summary>
        ''' Product code as text; a DBNull cell makes the getter throw StrongTypingException, so
        ''' test IsCOD_PRODUTONull first.
        ''' </summary>
        Public Property COD_PRODUTO() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.COD_PRODUTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_PRODUTO' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.COD_PRODUTOColumn) = value
            End Set
        End Property

        Public Function IsCOD_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.COD_PRODUTOColumn)
        End Function

        Public Sub SetCOD_PRODUTONull()
            Me(Me.tableProdNaoVendido.COD_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property DSC_PRODUTO() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.DSC_PRODUTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_PRODUTO' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.DSC_PRODUTOColumn) = value
            End Set
        End Property

        Public Function IsDSC_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.DSC_PRODUTOColumn)
        End Function

        Public Sub SetDSC_PRODUTONull()
            Me(Me.tableProdNaoVendido.DSC_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property COD_LINHA_PRODUTO() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.COD_LINHA_PRODUTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_LINHA_PRODUTO' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.COD_LINHA_PRODUTOColumn) = value
            End Set
        End Property

        Public Function IsCOD_LINHA_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.COD_LINHA_PRODUTOColumn)
        End Function

        Public Sub SetCOD_LINHA_PRODUTONull()
            Me(Me.tableProdNaoVendido.COD_LINHA_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property DSC_LINHA_PRODUTO() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.DSC_LINHA_PRODUTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_LINHA_PRODUTO' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.DSC_LINHA_PRODUTOColumn) = value
            End Set
        End Property

        Public Function IsDSC_LINHA_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.DSC_LINHA_PRODUTOColumn)
        End Function

        Public Sub SetDSC_LINHA_PRODUTONull()
            Me(Me.tableProdNaoVendido.DSC_LINHA_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property QTA_EMBALAGEM() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.QTA_EMBALAGEMColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTA_EMBALAGEM' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.QTA_EMBALAGEMColumn) = value
            End Set
        End Property

        Public Function IsQTA_EMBALAGEMNull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.QTA_EMBALAGEMColumn)
        End Function

        Public Sub SetQTA_EMBALAGEMNull()
            Me(Me.tableProdNaoVendido.QTA_EMBALAGEMColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Rank held as text, so sorting by it orders "10" before "2" unless the values are
        ''' converted first.
        ''' </summary>
        Public Property CURVA_RANKQ() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.CURVA_RANKQColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'CURVA_RANKQ' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.CURVA_RANKQColumn) = value
            End Set
        End Property

        Public Function IsCURVA_RANKQNull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.CURVA_RANKQColumn)
        End Function

        Public Sub SetCURVA_RANKQNull()
            Me(Me.tableProdNaoVendido.CURVA_RANKQColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property CURVA_RANKV() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.CURVA_RANKVColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'CURVA_RANKV' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.CURVA_RANKVColumn) = value
            End Set
        End Property

        Public Function IsCURVA_RANKVNull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.CURVA_RANKVColumn)
        End Function

        Public Sub SetCURVA_RANKVNull()
            Me(Me.tableProdNaoVendido.CURVA_RANKVColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Calculated demand as text; CDec reads it using the current culture's decimal separator.
        ''' </summary>
        Public Property QTA_DEMANDA_CALCULADA() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.QTA_DEMANDA_CALCULADAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTA_DEMANDA_CALCULADA' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.QTA_DEMANDA_CALCULADAColumn) = value
            End Set
        End Property

        Public Function IsQTA_DEMANDA_CALCULADANull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.QTA_DEMANDA_CALCULADAColumn)
        End Function

        Public Sub SetQTA_DEMANDA_CALCULADANull()
            Me(Me.tableProdNaoVendido.QTA_DEMANDA_CALCULADAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property QTA_DEMANDA_INFORMADA() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.QTA_DEMANDA_INFORMADAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTA_DEMANDA_INFORMADA' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.QTA_DEMANDA_INFORMADAColumn) = value
            End Set
        End Property

        Public Function IsQTA_DEMANDA_INFORMADANull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.QTA_DEMANDA_INFORMADAColumn)
        End Function

        Public Sub SetQTA_DEMANDA_INFORMADANull()
            Me(Me.tableProdNaoVendido.QTA_DEMANDA_INFORMADAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property QTA_ESTOQUE_MINIMO() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.QTA_ESTOQUE_MINIMOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTA_ESTOQUE_MINIMO' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.QTA_ESTOQUE_MINIMOColumn) = value
            End Set
        End Property

        Public Function IsQTA_ESTOQUE_MINIMONull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.QTA_ESTOQUE_MINIMOColumn)
        End Function

        Public Sub SetQTA_ESTOQUE_MINIMONull()
            Me(Me.tableProdNaoVendido.QTA_ESTOQUE_MINIMOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Day count as text; the row does not compute it from DTA_ULTIMA_VENDA, so the two can
        ''' disagree if only one is updated.
        ''' </summary>
        Public Property NRO_DIAS_SEM_VENDA() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.NRO_DIAS_SEM_VENDAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_DIAS_SEM_VENDA' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.NRO_DIAS_SEM_VENDAColumn) = value
            End Set
        End Property

        Public Function IsNRO_DIAS_SEM_VENDANull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.NRO_DIAS_SEM_VENDAColumn)
        End Function

        Public Sub SetNRO_DIAS_SEM_VENDANull()
            Me(Me.tableProdNaoVendido.NRO_DIAS_SEM_VENDAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property NRO_DIAS_SEM_COMPRAS() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.NRO_DIAS_SEM_COMPRASColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_DIAS_SEM_COMPRAS' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.NRO_DIAS_SEM_COMPRASColumn) = value
            End Set
        End Property

        Public Function IsNRO_DIAS_SEM_COMPRASNull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.NRO_DIAS_SEM_COMPRASColumn)
        End Function

        Public Sub SetNRO_DIAS_SEM_COMPRASNull()
            Me(Me.tableProdNaoVendido.NRO_DIAS_SEM_COMPRASColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Last sale date held as text; comparing two such strings follows date order only when the
        ''' text puts the year first.
        ''' </summary>
        Public Property DTA_ULTIMA_VENDA() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.DTA_ULTIMA_VENDAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DTA_ULTIMA_VENDA' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.DTA_ULTIMA_VENDAColumn) = value
            End Set
        End Property

        Public Function IsDTA_ULTIMA_VENDANull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.DTA_ULTIMA_VENDAColumn)
        End Function

        Public Sub SetDTA_ULTIMA_VENDANull()
            Me(Me.tableProdNaoVendido.DTA_ULTIMA_VENDAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property DTA_ULTIMA_COMPRA() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.DTA_ULTIMA_COMPRAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DTA_ULTIMA_COMPRA' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.DTA_ULTIMA_COMPRAColumn) = value
            End Set
        End Property

        Public Function IsDTA_ULTIMA_COMPRANull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.DTA_ULTIMA_COMPRAColumn)
        End Function

        Public Sub SetDTA_ULTIMA_COMPRANull()
            Me(Me.tableProdNaoVendido.DTA_ULTIMA_COMPRAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Stock quantity as text; "" is not null, so IsQTA_ESTOQUENull returns False for it while
        ''' CInt("") fails.
        ''' </summary>
        Public Property QTA_ESTOQUE() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.QTA_ESTOQUEColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTA_ESTOQUE' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.QTA_ESTOQUEColumn) = value
            End Set
        End Property

        Public Function IsQTA_ESTOQUENull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.QTA_ESTOQUEColumn)
        End Function

        Public Sub SetQTA_ESTOQUENull()
            Me(Me.tableProdNaoVendido.QTA_ESTOQUEColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property NRO_DIAS_VENDA() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.NRO_DIAS_VENDAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_DIAS_VENDA' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.NRO_DIAS_VENDAColumn) = value
            End Set
        End Property

        Public Function IsNRO_DIAS_VENDANull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.NRO_DIAS_VENDAColumn)
        End Function

        Public Sub SetNRO_DIAS_VENDANull()
            Me(Me.tableProdNaoVendido.NRO_DIAS_VENDAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property NRO_DIAS_COMPRA() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.NRO_DIAS_COMPRAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_DIAS_COMPRA' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.NRO_DIAS_COMPRAColumn) = value
            End Set
        End Property

        Public Function IsNRO_DIAS_COMPRANull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.NRO_DIAS_COMPRAColumn)
        End Function

        Public Sub SetNRO_DIAS_COMPRANull()
            Me(Me.tableProdNaoVendido.NRO_DIAS_COMPRAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Status as stored text; SetSTATUS_PRODUTONull clears it to DBNull, after which this
        ''' getter throws.
        ''' </summary>
        Public Property STATUS_PRODUTO() As String
            Get
                Try
                    Return CType(Me(Me.tableProdNaoVendido.STATUS_PRODUTOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STATUS_PRODUTO' in table 'ProdNaoVendido' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableProdNaoVendido.STATUS_PRODUTOColumn) = value
            End Set
        End Property

        Public Function IsSTATUS_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableProdNaoVendido.STATUS_PRODUTOColumn)
        End Function

        Public Sub SetSTATUS_PRODUTONull()
            Me(Me.tableProdNaoVendido.STATUS_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Argument for ProdNaoVendido's typed row events: the typed row and its DataRowAction, both
    ''' set once.
    ''' </summary>
    Public Class ProdNaoVendidoRowChangeEvent
        Inherits Global.System.EventArgs

        Private ReadOnly eventRow As ProdNaoVendidoRow
        Private ReadOnly eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As ProdNaoVendidoRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As ProdNaoVendidoRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Partial Public Class PerformaceVdaRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' Built from the table's DataRowBuilder; the cast that follows throws InvalidCastException
        ''' unless the row's table is a PerformaceVdaDataTable.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tablePerformaceVda = CType(Me.Table, PerformaceVdaDataTable)
        End Sub

        ''' <summary>
        ''' User code as text; reading DBNull throws StrongTypingException, and DataRow.IsNull on
        ''' the table's column tells that case apart.
        ''' </summary>
        Public Property COD_USUARIO_SISTEMA() As String
            Get
                Try
                    Return CType(Me(Me.tablePerformaceVda.COD_USUARIO_SISTEMAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_USUARIO_SISTEMA' in table 'PerformaceVda' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePerformaceVda.COD_USUARIO_SISTEMAColumn) = value
            End Set
        End Property

        Public Property DSC_USUARIO_SISTEMA() As String
            Get
                Try
                    Return CType(Me(Me.tablePerformaceVda.DSC_USUARIO_SISTEMAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_USUARIO_SISTEMA' in table 'PerformaceVda' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePerformaceVda.DSC_USUARIO_SISTEMAColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Item value as text; no PerformaceVda property converts or totals values, so sums need
        ''' CDec on each row.
        ''' </summary>
        Public Property VLR_ITEM() As String
            Get
                Try
                    Return CType(Me(Me.tablePerformaceVda.VLR_ITEMColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_ITEM' in table 'PerformaceVda' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePerformaceVda.VLR_ITEMColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Net value as text, stored independently of VLR_ITEM.
        ''' </summary>
        Public Property VLR_LIQUIDO() As String
            Get
                Try
                    Return CType(Me(Me.tablePerformaceVda.VLR_LIQUIDOColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_LIQUIDO' in table 'PerformaceVda' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePerformaceVda.VLR_LIQUIDOColumn) = value
            End Set
        End Property

        Public Property VLR_PMU() As String
            Get
                Try
                    Return CType(Me(Me.tablePerformaceVda.VLR_PMUColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_PMU' in table 'PerformaceVda' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePerformaceVda.VLR_PMUColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Margin as text, not derived from VLR_PMU or VLR_COMPRA inside the row, so it holds only
        ''' what was assigned.
        ''' </summary>
        Public Property VLR_MARGEM() As String
            Get
                Try
                    Return CType(Me(Me.tablePerformaceVda.VLR_MARGEMColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_MARGEM' in table 'PerformaceVda' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePerformaceVda.VLR_MARGEMColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Purchase value, last PerformaceVda property; it throws StrongTypingException for DBNull
        ''' like the others.
        ''' </summary>
        Public Property VLR_COMPRA() As String
            Get
                Try
                    Return CType(Me(Me.tablePerformaceVda.VLR_COMPRAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_COMPRA' in table 'PerformaceVda' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePerformaceVda.VLR_COMPRAColumn) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Argument for PerformaceVda's typed row events, the typed row plus the action that fired.
    ''' </summary>
    Public Class PerformaceVdaRowChangeEvent
        Inherits Global.System.EventArgs

        Private ReadOnly eventRow As PerformaceVdaRow
        Private ReadOnly eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As PerformaceVdaRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As PerformaceVdaRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Partial Public Class AlteracaoPrecoRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' Clears the line code to DBNull; the row's typed read of that column then throws until a
        ''' string is set.
        ''' </summary>
        Public Sub SetCOD_LINHA_PRODUTONull()
            Me(Me.tableAlteracaoPreco.COD_LINHA_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' True only for DBNull; an empty description returns False.
        ''' </summary>
        Public Function IsDSC_LINHA_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.DSC_LINHA_PRODUTOColumn)
        End Function

        Public Sub SetDSC_LINHA_PRODUTONull()
            Me(Me.tableAlteracaoPreco.DSC_LINHA_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Attribute code null test; attribute 1 and attribute 2 each have their own code and
        ''' description cells, tested independently.
        ''' </summary>
        Public Function IsCOD_ATRIBUTO_1Null() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.COD_ATRIBUTO_1Column)
        End Function

        Public Sub SetCOD_ATRIBUTO_1Null()
            Me(Me.tableAlteracaoPreco.COD_ATRIBUTO_1Column) = Global.System.Convert.DBNull
        End Sub

        Public Function IsDSC_ATRIBUTO_1Null() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.DSC_ATRIBUTO_1Column)
        End Function

        Public Sub SetDSC_ATRIBUTO_1Null()
            Me(Me.tableAlteracaoPreco.DSC_ATRIBUTO_1Column) = Global.System.Convert.DBNull
        End Sub

        Public Function IsCOD_ATRIBUTO_2Null() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.COD_ATRIBUTO_2Column)
        End Function

        Public Sub SetCOD_ATRIBUTO_2Null()
            Me(Me.tableAlteracaoPreco.COD_ATRIBUTO_2Column) = Global.System.Convert.DBNull
        End Sub

        Public Function IsDSC_ATRIBUTO_2Null() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.DSC_ATRIBUTO_2Column)
        End Function

        Public Sub SetDSC_ATRIBUTO_2Null()
            Me(Me.tableAlteracaoPreco.DSC_ATRIBUTO_2Column) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Manufacturer code null test; DSC_FANTASIA is a separate cell with its own test and
        ''' clear.
        ''' </summary>
        Public Function IsCOD_FABRICANTENull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.COD_FABRICANTEColumn)
        End Function

        Public Sub SetCOD_FABRICANTENull()
            Me(Me.tableAlteracaoPreco.COD_FABRICANTEColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsDSC_FANTASIANull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.DSC_FANTASIAColumn)
        End Function

        Public Sub SetDSC_FANTASIANull()
            Me(Me.tableAlteracaoPreco.DSC_FANTASIAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Classification code null test; clearing it leaves DSC_CLASSIFICACAO as it was.
        ''' </summary>
        Public Function IsCOD_CLASSIFICACAONull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.COD_CLASSIFICACAOColumn)
        End Function

        Public Sub SetCOD_CLASSIFICACAONull()
            Me(Me.tableAlteracaoPreco.COD_CLASSIFICACAOColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsDSC_CLASSIFICACAONull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.DSC_CLASSIFICACAOColumn)
        End Function

        Public Sub SetDSC_CLASSIFICACAONull()
            Me(Me.tableAlteracaoPreco.DSC_CLASSIFICACAOColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Argument for AlteracaoPreco's typed row events: typed row and DataRowAction, fixed at
    ''' construction.
    ''' </summary>
    Public Class AlteracaoPrecoRowChangeEvent
        Inherits Global.System.EventArgs

        Private ReadOnly eventRow As AlteracaoPrecoRow
        Private ReadOnly eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As AlteracaoPrecoRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As AlteracaoPrecoRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Partial Public Class FichaTecnicaRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' True only when the store code cell is DBNull; "" counts as a value.
        ''' </summary>
        Public Function IsCOD_LOJANull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.COD_LOJAColumn)
        End Function

        Public Sub SetCOD_LOJANull()
            Me(Me.tableFichaTecnica.COD_LOJAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsDSC_LOJANull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.DSC_LOJAColumn)
        End Function

        Public Sub SetDSC_LOJANull()
            Me(Me.tableFichaTecnica.DSC_LOJAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsCOD_LINHANull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.COD_LINHAColumn)
        End Function

        Public Sub SetCOD_LINHANull()
            Me(Me.tableFichaTecnica.COD_LINHAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsDSC_LINHANull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.DSC_LINHAColumn)
        End Function

        Public Sub SetDSC_LINHANull()
            Me(Me.tableFichaTecnica.DSC_LINHAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Sales quantity null test; QTD_VENDA1 is a distinct column with its own test.
        ''' </summary>
        Public Function IsQTD_VENDANull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.QTD_VENDAColumn)
        End Function

        Public Sub SetQTD_VENDANull()
            Me(Me.tableFichaTecnica.QTD_VENDAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The sale, discount and net value cells are tested and cleared independently; nothing
        ''' here computes VAL_LIQUIDO from the other two.
        ''' </summary>
        Public Function IsVAL_VENDANull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.VAL_VENDAColumn)
        End Function

        Public Sub SetVAL_VENDANull()
            Me(Me.tableFichaTecnica.VAL_VENDAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVAL_DESCNull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.VAL_DESCColumn)
        End Function

        Public Sub SetVAL_DESCNull()
            Me(Me.tableFichaTecnica.VAL_DESCColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVAL_LIQUIDONull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.VAL_LIQUIDOColumn)
        End Function

        Public Sub SetVAL_LIQUIDONull()
            Me(Me.tableFichaTecnica.VAL_LIQUIDOColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Line goal and user goal are separate cells, each with its own null test.
        ''' </summary>
        Public Function IsVAL_META_LINHANull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.VAL_META_LINHAColumn)
        End Function

        Public Sub SetVAL_META_LINHANull()
            Me(Me.tableFichaTecnica.VAL_META_LINHAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVAL_DEVNull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.VAL_DEVColumn)
        End Function

        Public Sub SetVAL_DEVNull()
            Me(Me.tableFichaTecnica.VAL_DEVColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Null test for the second sales quantity column, independent of QTD_VENDA.
        ''' </summary>
        Public Function IsQTD_VENDA1Null() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.QTD_VENDA1Column)
        End Function

        Public Sub SetQTD_VENDA1Null()
            Me(Me.tableFichaTecnica.QTD_VENDA1Column) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVAL_META_USUNull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.VAL_META_USUColumn)
        End Function

        Public Sub SetVAL_META_USUNull()
            Me(Me.tableFichaTecnica.VAL_META_USUColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsDSC_USUARIO_SISTEMANull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.DSC_USUARIO_SISTEMAColumn)
        End Function

        Public Sub SetDSC_USUARIO_SISTEMANull()
            Me(Me.tableFichaTecnica.DSC_USUARIO_SISTEMAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Line quantity as text; with Option Strict Off, + on two such strings concatenates rather
        ''' than adds, so convert first.
        ''' </summary>
        Public Property QTD_LINHA() As String
            Get
                Try
                    Return CType(Me(Me.tableFichaTecnica.QTD_LINHAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_LINHA' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableFichaTecnica.QTD_LINHAColumn) = value
            End Set
        End Property

        Public Function IsQTD_LINHANull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.QTD_LINHAColumn)
        End Function

        Public Sub SetQTD_LINHANull()
            Me(Me.tableFichaTecnica.QTD_LINHAColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property QTD_VENDEDOR() As String
            Get
                Try
                    Return CType(Me(Me.tableFichaTecnica.QTD_VENDEDORColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_VENDEDOR' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableFichaTecnica.QTD_VENDEDORColumn) = value
            End Set
        End Property

        Public Function IsQTD_VENDEDORNull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.QTD_VENDEDORColumn)
        End Function

        Public Sub SetQTD_VENDEDORNull()
            Me(Me.tableFichaTecnica.QTD_VENDEDORColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Store goal as text; CDec parses it with the current culture's decimal separator.
        ''' </summary>
        Public Property META_LOJA() As String
            Get
                Try
                    Return CType(Me(Me.tableFichaTecnica.META_LOJAColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'META_LOJA' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableFichaTecnica.META_LOJAColumn) = value
            End Set
        End Property

        Public Function IsMETA_LOJANull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.META_LOJAColumn)
        End Function

        Public Sub SetMETA_LOJANull()
            Me(Me.tableFichaTecnica.META_LOJAColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Other values and their returns sit in separate cells; the row nets nothing, so
        ''' VAL_OUTROS keeps the gross figure assigned.
        ''' </summary>
        Public Property VAL_OUTROS() As String
            Get
                Try
                    Return CType(Me(Me.tableFichaTecnica.VAL_OUTROSColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VAL_OUTROS' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableFichaTecnica.VAL_OUTROSColumn) = value
            End Set
        End Property

        Public Function IsVAL_OUTROSNull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.VAL_OUTROSColumn)
        End Function

        Public Sub SetVAL_OUTROSNull()
            Me(Me.tableFichaTecnica.VAL_OUTROSColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property VAL_DEV_OUTROS() As String
            Get
                Try
                    Return CType(Me(Me.tableFichaTecnica.VAL_DEV_OUTROSColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VAL_DEV_OUTROS' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableFichaTecnica.VAL_DEV_OUTROSColumn) = value
            End Set
        End Property

        Public Function IsVAL_DEV_OUTROSNull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.VAL_DEV_OUTROSColumn)
        End Function

        Public Sub SetVAL_DEV_OUTROSNull()
            Me(Me.tableFichaTecnica.VAL_DEV_OUTROSColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Freight held as text, with returned freight in VAL_DEV_FRETE as a separate cell that is
        ''' never subtracted here.
        ''' </summary>
        Public Property VAL_FRETE() As String
            Get
                Try
                    Return CType(Me(Me.tableFichaTecnica.VAL_FRETEColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VAL_FRETE' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableFichaTecnica.VAL_FRETEColumn) = value
            End Set
        End Property

        Public Function IsVAL_FRETENull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.VAL_FRETEColumn)
        End Function

        Public Sub SetVAL_FRETENull()
            Me(Me.tableFichaTecnica.VAL_FRETEColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property VAL_DEV_FRETE() As String
            Get
                Try
                    Return CType(Me(Me.tableFichaTecnica.VAL_DEV_FRETEColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VAL_DEV_FRETE' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableFichaTecnica.VAL_DEV_FRETEColumn) = value
            End Set
        End Property

        Public Function IsVAL_DEV_FRETENull() As Boolean
            Return Me.IsNull(Me.tableFichaTecnica.VAL_DEV_FRETEColumn)
        End Function

        Public Sub SetVAL_DEV_FRETENull()
            Me(Me.tableFichaTecnica.VAL_DEV_FRETEColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Argument for FichaTecnica's typed row events: the typed row and the DataRowAction, both
    ''' readable but fixed once built.
    ''' </summary>
    Public Class FichaTecnicaRowChangeEvent
        Inherits Global.System.EventArgs

        Private ReadOnly eventRow As FichaTecnicaRow
        Private ReadOnly eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As FichaTecnicaRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As FichaTecnicaRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

End Class
