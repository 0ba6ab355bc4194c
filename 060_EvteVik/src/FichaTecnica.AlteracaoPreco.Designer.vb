Option Strict Off
Option Explicit On

Partial Public Class FichaTecnica
    Inherits Global.System.Data.DataSet
    
    Partial Public Class AlteracaoPrecoDataTable
        Inherits Global.System.Data.TypedTableBase(Of AlteracaoPrecoRow)
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event AlteracaoPrecoRowDeleting As AlteracaoPrecoRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event AlteracaoPrecoRowDeleted As AlteracaoPrecoRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddAlteracaoPrecoRow(ByVal row As AlteracaoPrecoRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddAlteracaoPrecoRow(ByVal COD_PRODUTO As String, ByVal DSC_PRODUTO As String, ByVal DSC_TECNICO As String, ByVal VALOR_VENDA_ANTERIOR As String, ByVal VALOR_VENDA As String, ByVal DTA_ALTERACAO_VENDA As String, ByVal COD_LINHA_PRODUTO As String, ByVal DSC_LINHA_PRODUTO As String, ByVal COD_ATRIBUTO_1 As String, ByVal DSC_ATRIBUTO_1 As String, ByVal COD_ATRIBUTO_2 As String, ByVal DSC_ATRIBUTO_2 As String, ByVal COD_FABRICANTE As String, ByVal DSC_FANTASIA As String, ByVal COD_CLASSIFICACAO As String, ByVal DSC_CLASSIFICACAO As String) As AlteracaoPrecoRow
            Dim rowAlteracaoPrecoRow As AlteracaoPrecoRow = CType(Me.NewRow,AlteracaoPrecoRow)
            Dim columnValuesArray() As Object = New Object() {COD_PRODUTO, DSC_PRODUTO, DSC_TECNICO, VALOR_VENDA_ANTERIOR, VALOR_VENDA, DTA_ALTERACAO_VENDA, COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO, COD_ATRIBUTO_1, DSC_ATRIBUTO_1, COD_ATRIBUTO_2, DSC_ATRIBUTO_2, COD_FABRICANTE, DSC_FANTASIA, COD_CLASSIFICACAO, DSC_CLASSIFICACAO}
            rowAlteracaoPrecoRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowAlteracaoPrecoRow)
            Return rowAlteracaoPrecoRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As AlteracaoPrecoDataTable = CType(MyBase.Clone,AlteracaoPrecoDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New AlteracaoPrecoDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnCOD_PRODUTO = MyBase.Columns("COD_PRODUTO")
            Me.columnDSC_PRODUTO = MyBase.Columns("DSC_PRODUTO")
            Me.columnDSC_TECNICO = MyBase.Columns("DSC_TECNICO")
            Me.columnVALOR_VENDA_ANTERIOR = MyBase.Columns("VALOR_VENDA_ANTERIOR")
            Me.columnVALOR_VENDA = MyBase.Columns("VALOR_VENDA")
            Me.columnDTA_ALTERACAO_VENDA = MyBase.Columns("DTA_ALTERACAO_VENDA")
            Me.columnCOD_LINHA_PRODUTO = MyBase.Columns("COD_LINHA_PRODUTO")
            Me.columnDSC_LINHA_PRODUTO = MyBase.Columns("DSC_LINHA_PRODUTO")
            Me.columnCOD_ATRIBUTO_1 = MyBase.Columns("COD_ATRIBUTO_1")
            Me.columnDSC_ATRIBUTO_1 = MyBase.Columns("DSC_ATRIBUTO_1")
            Me.columnCOD_ATRIBUTO_2 = MyBase.Columns("COD_ATRIBUTO_2")
            Me.columnDSC_ATRIBUTO_2 = MyBase.Columns("DSC_ATRIBUTO_2")
            Me.columnCOD_FABRICANTE = MyBase.Columns("COD_FABRICANTE")
            Me.columnDSC_FANTASIA = MyBase.Columns("DSC_FANTASIA")
            Me.columnCOD_CLASSIFICACAO = MyBase.Columns("COD_CLASSIFICACAO")
            Me.columnDSC_CLASSIFICACAO = MyBase.Columns("DSC_CLASSIFICACAO")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnCOD_PRODUTO = New Global.System.Data.DataColumn("COD_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO)
            Me.columnDSC_PRODUTO = New Global.System.Data.DataColumn("DSC_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO)
            Me.columnDSC_TECNICO = New Global.System.Data.DataColumn("DSC_TECNICO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_TECNICO)
            Me.columnVALOR_VENDA_ANTERIOR = New Global.System.Data.DataColumn("VALOR_VENDA_ANTERIOR", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA_ANTERIOR)
            Me.columnVALOR_VENDA = New Global.System.Data.DataColumn("VALOR_VENDA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA)
            Me.columnDTA_ALTERACAO_VENDA = New Global.System.Data.DataColumn("DTA_ALTERACAO_VENDA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDTA_ALTERACAO_VENDA)
            Me.columnCOD_LINHA_PRODUTO = New Global.System.Data.DataColumn("COD_LINHA_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_LINHA_PRODUTO)
            Me.columnDSC_LINHA_PRODUTO = New Global.System.Data.DataColumn("DSC_LINHA_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_LINHA_PRODUTO)
            Me.columnCOD_ATRIBUTO_1 = New Global.System.Data.DataColumn("COD_ATRIBUTO_1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_ATRIBUTO_1)
            Me.columnDSC_ATRIBUTO_1 = New Global.System.Data.DataColumn("DSC_ATRIBUTO_1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_ATRIBUTO_1)
            Me.columnCOD_ATRIBUTO_2 = New Global.System.Data.DataColumn("COD_ATRIBUTO_2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_ATRIBUTO_2)
            Me.columnDSC_ATRIBUTO_2 = New Global.System.Data.DataColumn("DSC_ATRIBUTO_2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_ATRIBUTO_2)
            Me.columnCOD_FABRICANTE = New Global.System.Data.DataColumn("COD_FABRICANTE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_FABRICANTE)
            Me.columnDSC_FANTASIA = New Global.System.Data.DataColumn("DSC_FANTASIA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_FANTASIA)
            Me.columnCOD_CLASSIFICACAO = New Global.System.Data.DataColumn("COD_CLASSIFICACAO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_CLASSIFICACAO)
            Me.columnDSC_CLASSIFICACAO = New Global.System.Data.DataColumn("DSC_CLASSIFICACAO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_CLASSIFICACAO)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewAlteracaoPrecoRow() As AlteracaoPrecoRow
            Return CType(Me.NewRow,AlteracaoPrecoRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New AlteracaoPrecoRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(AlteracaoPrecoRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.AlteracaoPrecoRowChangedEvent) Is Nothing) Then
                RaiseEvent AlteracaoPrecoRowChanged(Me, New AlteracaoPrecoRowChangeEvent(CType(e.Row,AlteracaoPrecoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.AlteracaoPrecoRowChangingEvent) Is Nothing) Then
                RaiseEvent AlteracaoPrecoRowChanging(Me, New AlteracaoPrecoRowChangeEvent(CType(e.Row,AlteracaoPrecoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.AlteracaoPrecoRowDeletedEvent) Is Nothing) Then
                RaiseEvent AlteracaoPrecoRowDeleted(Me, New AlteracaoPrecoRowChangeEvent(CType(e.Row,AlteracaoPrecoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.AlteracaoPrecoRowDeletingEvent) Is Nothing) Then
                RaiseEvent AlteracaoPrecoRowDeleting(Me, New AlteracaoPrecoRowChangeEvent(CType(e.Row,AlteracaoPrecoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveAlteracaoPrecoRow(ByVal row As AlteracaoPrecoRow)
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            Dim ds As FichaTecnica = New FichaTecnica()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "AlteracaoPrecoDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class FichaTecnicaRow
        Inherits Global.System.Data.DataRow
        
        Private tableFichaTecnica As FichaTecnicaDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableFichaTecnica = CType(Me.Table,FichaTecnicaDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property COD_LOJA() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.COD_LOJAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_LOJA' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.COD_LOJAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_LOJA() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.DSC_LOJAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_LOJA' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.DSC_LOJAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property COD_LINHA() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.COD_LINHAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_LINHA' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.COD_LINHAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_LINHA() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.DSC_LINHAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_LINHA' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.DSC_LINHAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property QTD_VENDA() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.QTD_VENDAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_VENDA' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.QTD_VENDAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VAL_VENDA() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.VAL_VENDAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VAL_VENDA' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.VAL_VENDAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VAL_DESC() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.VAL_DESCColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VAL_DESC' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.VAL_DESCColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VAL_LIQUIDO() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.VAL_LIQUIDOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VAL_LIQUIDO' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.VAL_LIQUIDOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VAL_META_LINHA() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.VAL_META_LINHAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VAL_META_LINHA' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.VAL_META_LINHAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VAL_DEV() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.VAL_DEVColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VAL_DEV' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.VAL_DEVColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property QTD_VENDA1() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.QTD_VENDA1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_VENDA1' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.QTD_VENDA1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VAL_META_USU() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.VAL_META_USUColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VAL_META_USU' in table 'FichaTecnica' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.VAL_META_USUColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_USUARIO_SISTEMA() As String
            Get
                Try 
                    Return CType(Me(Me.tableFichaTecnica.DSC_USUARIO_SISTEMAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_USUARIO_SISTEMA' in table 'FichaTecnica' is"& _ 
                            " DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFichaTecnica.DSC_USUARIO_SISTEMAColumn) = value
            End Set
        End Property
        
    End Class
    
End Class
