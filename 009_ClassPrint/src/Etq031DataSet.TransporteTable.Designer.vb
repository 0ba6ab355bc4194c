Option Strict Off
Option Explicit On

Partial Public Class Etq031DataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class TransporteDataTable
        Inherits Global.System.Data.TypedTableBase(Of TransporteRow)
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event TransporteRowChanged As TransporteRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event TransporteRowDeleting As TransporteRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event TransporteRowDeleted As TransporteRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddTransporteRow(ByVal row As TransporteRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddTransporteRow( _
                    ByVal NOME_CLIENTE1 As String,  _
                    ByVal DSC_ENDERECO1 As String,  _
                    ByVal DSC_BAIRRO1 As String,  _
                    ByVal NRO_CEP1 As String,  _
                    ByVal DSC_MUNICIPIO1 As String,  _
                    ByVal UF1 As String,  _
                    ByVal NRO_FISCAL1 As String,  _
                    ByVal NRO_VOLUME1 As String,  _
                    ByVal DTA_EMISSAO1 As String,  _
                    ByVal DSC_TRANSPORTE1 As String,  _
                    ByVal NOME_REMETENTE1 As String,  _
                    ByVal DSC_ENDERECO_REMETENTE1 As String,  _
                    ByVal DSC_BAIRRO_REMETENTE1 As String,  _
                    ByVal DSC_MUNICIPIO_REMETENTE1 As String,  _
                    ByVal UF_REMETENTE1 As String,  _
                    ByVal NOME_CLIENTE2 As String,  _
                    ByVal DSC_ENDERECO2 As String,  _
                    ByVal DSC_BAIRRO2 As String,  _
                    ByVal NRO_CEP2 As String,  _
                    ByVal DSC_MUNICIPIO2 As String,  _
                    ByVal UF2 As String,  _
                    ByVal NRO_FISCAL2 As String,  _
                    ByVal NRO_VOLUME2 As String,  _
                    ByVal DTA_EMISSAO2 As String,  _
                    ByVal DSC_TRANSPORTE2 As String,  _
                    ByVal NOME_REMETENTE2 As String,  _
                    ByVal DSC_ENDERECO_REMETENTE2 As String,  _
                    ByVal DSC_MUNICIPIO_REMETENTE2 As String,  _
                    ByVal UF_REMETENTE2 As String,  _
                    ByVal DSC_BAIRRO_REMETENTE2 As String,  _
                    ByVal NRO_REMETENTE_CEP1 As String,  _
                    ByVal NRO_REMETENTE_CEP2 As String) As TransporteRow
            Dim rowTransporteRow As TransporteRow = CType(Me.NewRow,TransporteRow)
            Dim columnValuesArray() As Object = New Object() {NOME_CLIENTE1, DSC_ENDERECO1, DSC_BAIRRO1, NRO_CEP1, DSC_MUNICIPIO1, UF1, NRO_FISCAL1, NRO_VOLUME1, DTA_EMISSAO1, DSC_TRANSPORTE1, NOME_REMETENTE1, DSC_ENDERECO_REMETENTE1, DSC_BAIRRO_REMETENTE1, DSC_MUNICIPIO_REMETENTE1, UF_REMETENTE1, NOME_CLIENTE2, DSC_ENDERECO2, DSC_BAIRRO2, NRO_CEP2, DSC_MUNICIPIO2, UF2, NRO_FISCAL2, NRO_VOLUME2, DTA_EMISSAO2, DSC_TRANSPORTE2, NOME_REMETENTE2, DSC_ENDERECO_REMETENTE2, DSC_MUNICIPIO_REMETENTE2, UF_REMETENTE2, DSC_BAIRRO_REMETENTE2, NRO_REMETENTE_CEP1, NRO_REMETENTE_CEP2}
            rowTransporteRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowTransporteRow)
            Return rowTransporteRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As TransporteDataTable = CType(MyBase.Clone,TransporteDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New TransporteDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnNOME_CLIENTE1 = MyBase.Columns("NOME_CLIENTE1")
            Me.columnDSC_ENDERECO1 = MyBase.Columns("DSC_ENDERECO1")
            Me.columnDSC_BAIRRO1 = MyBase.Columns("DSC_BAIRRO1")
            Me.columnNRO_CEP1 = MyBase.Columns("NRO_CEP1")
            Me.columnDSC_MUNICIPIO1 = MyBase.Columns("DSC_MUNICIPIO1")
            Me.columnUF1 = MyBase.Columns("UF1")
            Me.columnNRO_FISCAL1 = MyBase.Columns("NRO_FISCAL1")
            Me.columnNRO_VOLUME1 = MyBase.Columns("NRO_VOLUME1")
            Me.columnDTA_EMISSAO1 = MyBase.Columns("DTA_EMISSAO1")
            Me.columnDSC_TRANSPORTE1 = MyBase.Columns("DSC_TRANSPORTE1")
            Me.columnNOME_REMETENTE1 = MyBase.Columns("NOME_REMETENTE1")
            Me.columnDSC_ENDERECO_REMETENTE1 = MyBase.Columns("DSC_ENDERECO_REMETENTE1")
            Me.columnDSC_BAIRRO_REMETENTE1 = MyBase.Columns("DSC_BAIRRO_REMETENTE1")
            Me.columnDSC_MUNICIPIO_REMETENTE1 = MyBase.Columns("DSC_MUNICIPIO_REMETENTE1")
            Me.columnUF_REMETENTE1 = MyBase.Columns("UF_REMETENTE1")
            Me.columnNOME_CLIENTE2 = MyBase.Columns("NOME_CLIENTE2")
            Me.columnDSC_ENDERECO2 = MyBase.Columns("DSC_ENDERECO2")
            Me.columnDSC_BAIRRO2 = MyBase.Columns("DSC_BAIRRO2")
            Me.columnNRO_CEP2 = MyBase.Columns("NRO_CEP2")
            Me.columnDSC_MUNICIPIO2 = MyBase.Columns("DSC_MUNICIPIO2")
            Me.columnUF2 = MyBase.Columns("UF2")
            Me.columnNRO_FISCAL2 = MyBase.Columns("NRO_FISCAL2")
            Me.columnNRO_VOLUME2 = MyBase.Columns("NRO_VOLUME2")
            Me.columnDTA_EMISSAO2 = MyBase.Columns("DTA_EMISSAO2")
            Me.columnDSC_TRANSPORTE2 = MyBase.Columns("DSC_TRANSPORTE2")
            Me.columnNOME_REMETENTE2 = MyBase.Columns("NOME_REMETENTE2")
            Me.columnDSC_ENDERECO_REMETENTE2 = MyBase.Columns("DSC_ENDERECO_REMETENTE2")
            Me.columnDSC_MUNICIPIO_REMETENTE2 = MyBase.Columns("DSC_MUNICIPIO_REMETENTE2")
            Me.columnUF_REMETENTE2 = MyBase.Columns("UF_REMETENTE2")
            Me.columnDSC_BAIRRO_REMETENTE2 = MyBase.Columns("DSC_BAIRRO_REMETENTE2")
            Me.columnNRO_REMETENTE_CEP1 = MyBase.Columns("NRO_REMETENTE_CEP1")
            Me.columnNRO_REMETENTE_CEP2 = MyBase.Columns("NRO_REMETENTE_CEP2")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnNOME_CLIENTE1 = New Global.System.Data.DataColumn("NOME_CLIENTE1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNOME_CLIENTE1)
            Me.columnDSC_ENDERECO1 = New Global.System.Data.DataColumn("DSC_ENDERECO1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_ENDERECO1)
            Me.columnDSC_BAIRRO1 = New Global.System.Data.DataColumn("DSC_BAIRRO1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_BAIRRO1)
            Me.columnNRO_CEP1 = New Global.System.Data.DataColumn("NRO_CEP1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_CEP1)
            Me.columnDSC_MUNICIPIO1 = New Global.System.Data.DataColumn("DSC_MUNICIPIO1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_MUNICIPIO1)
            Me.columnUF1 = New Global.System.Data.DataColumn("UF1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUF1)
            Me.columnNRO_FISCAL1 = New Global.System.Data.DataColumn("NRO_FISCAL1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_FISCAL1)
            Me.columnNRO_VOLUME1 = New Global.System.Data.DataColumn("NRO_VOLUME1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_VOLUME1)
            Me.columnDTA_EMISSAO1 = New Global.System.Data.DataColumn("DTA_EMISSAO1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDTA_EMISSAO1)
            Me.columnDSC_TRANSPORTE1 = New Global.System.Data.DataColumn("DSC_TRANSPORTE1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_TRANSPORTE1)
            Me.columnNOME_REMETENTE1 = New Global.System.Data.DataColumn("NOME_REMETENTE1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNOME_REMETENTE1)
            Me.columnDSC_ENDERECO_REMETENTE1 = New Global.System.Data.DataColumn("DSC_ENDERECO_REMETENTE1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_ENDERECO_REMETENTE1)
            Me.columnDSC_BAIRRO_REMETENTE1 = New Global.System.Data.DataColumn("DSC_BAIRRO_REMETENTE1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_BAIRRO_REMETENTE1)
            Me.columnDSC_MUNICIPIO_REMETENTE1 = New Global.System.Data.DataColumn("DSC_MUNICIPIO_REMETENTE1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_MUNICIPIO_REMETENTE1)
            Me.columnUF_REMETENTE1 = New Global.System.Data.DataColumn("UF_REMETENTE1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUF_REMETENTE1)
            Me.columnNOME_CLIENTE2 = New Global.System.Data.DataColumn("NOME_CLIENTE2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNOME_CLIENTE2)
            Me.columnDSC_ENDERECO2 = New Global.System.Data.DataColumn("DSC_ENDERECO2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_ENDERECO2)
            Me.columnDSC_BAIRRO2 = New Global.System.Data.DataColumn("DSC_BAIRRO2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_BAIRRO2)
            Me.columnNRO_CEP2 = New Global.System.Data.DataColumn("NRO_CEP2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_CEP2)
            Me.columnDSC_MUNICIPIO2 = New Global.System.Data.DataColumn("DSC_MUNICIPIO2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_MUNICIPIO2)
            Me.columnUF2 = New Global.System.Data.DataColumn("UF2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUF2)
            Me.columnNRO_FISCAL2 = New Global.System.Data.DataColumn("NRO_FISCAL2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_FISCAL2)
            Me.columnNRO_VOLUME2 = New Global.System.Data.DataColumn("NRO_VOLUME2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_VOLUME2)
            Me.columnDTA_EMISSAO2 = New Global.System.Data.DataColumn("DTA_EMISSAO2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDTA_EMISSAO2)
            Me.columnDSC_TRANSPORTE2 = New Global.System.Data.DataColumn("DSC_TRANSPORTE2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_TRANSPORTE2)
            Me.columnNOME_REMETENTE2 = New Global.System.Data.DataColumn("NOME_REMETENTE2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNOME_REMETENTE2)
            Me.columnDSC_ENDERECO_REMETENTE2 = New Global.System.Data.DataColumn("DSC_ENDERECO_REMETENTE2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_ENDERECO_REMETENTE2)
            Me.columnDSC_MUNICIPIO_REMETENTE2 = New Global.System.Data.DataColumn("DSC_MUNICIPIO_REMETENTE2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_MUNICIPIO_REMETENTE2)
            Me.columnUF_REMETENTE2 = New Global.System.Data.DataColumn("UF_REMETENTE2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUF_REMETENTE2)
            Me.columnDSC_BAIRRO_REMETENTE2 = New Global.System.Data.DataColumn("DSC_BAIRRO_REMETENTE2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_BAIRRO_REMETENTE2)
            Me.columnNRO_REMETENTE_CEP1 = New Global.System.Data.DataColumn("NRO_REMETENTE_CEP1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_REMETENTE_CEP1)
            Me.columnNRO_REMETENTE_CEP2 = New Global.System.Data.DataColumn("NRO_REMETENTE_CEP2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_REMETENTE_CEP2)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewTransporteRow() As TransporteRow
            Return CType(Me.NewRow,TransporteRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New TransporteRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(TransporteRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.TransporteRowChangedEvent) Is Nothing) Then
                RaiseEvent TransporteRowChanged(Me, New TransporteRowChangeEvent(CType(e.Row,TransporteRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.TransporteRowChangingEvent) Is Nothing) Then
                RaiseEvent TransporteRowChanging(Me, New TransporteRowChangeEvent(CType(e.Row,TransporteRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.TransporteRowDeletedEvent) Is Nothing) Then
                RaiseEvent TransporteRowDeleted(Me, New TransporteRowChangeEvent(CType(e.Row,TransporteRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.TransporteRowDeletingEvent) Is Nothing) Then
                RaiseEvent TransporteRowDeleting(Me, New TransporteRowChangeEvent(CType(e.Row,TransporteRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveTransporteRow(ByVal row As TransporteRow)
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            Dim ds As Etq031DataSet = New Etq031DataSet()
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
            attribute2.FixedValue = "TransporteDataTable"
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
    Partial Public Class DataTable1Row
        Inherits Global.System.Data.DataRow
        
        Private tableDataTable1 As DataTable1DataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableDataTable1 = CType(Me.Table,DataTable1DataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_LOJA() As String
            Get
                Try 
                    Return CType(Me(Me.tableDataTable1.DSC_LOJAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_LOJA' in table 'DataTable1' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableDataTable1.DSC_LOJAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VALOR_VENDA2() As String
            Get
                Try 
                    Return CType(Me(Me.tableDataTable1.VALOR_VENDA2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VALOR_VENDA2' in table 'DataTable1' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableDataTable1.VALOR_VENDA2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property COD_PRODUTO2() As String
            Get
                Try 
                    Return CType(Me(Me.tableDataTable1.COD_PRODUTO2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_PRODUTO2' in table 'DataTable1' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableDataTable1.COD_PRODUTO2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_PRODUTO2() As String
            Get
                Try 
                    Return CType(Me(Me.tableDataTable1.DSC_PRODUTO2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_PRODUTO2' in table 'DataTable1' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableDataTable1.DSC_PRODUTO2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VALOR_VENDA3() As String
            Get
                Try 
                    Return CType(Me(Me.tableDataTable1.VALOR_VENDA3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VALOR_VENDA3' in table 'DataTable1' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableDataTable1.VALOR_VENDA3Column) = value
            End Set
        End Property
        
    End Class
    
End Class
