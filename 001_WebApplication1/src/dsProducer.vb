' Defines a typed DataSet with one table, Producer, keyed by a string ProdID and holding a
' required string Name, along with its typed row and event-argument classes. The set creates the
' table in InitClass, or rebuilds it from an XML schema during deserialization and in
' ReadXmlSerializable. Every rebuild must end with InitVars so the cached table and column fields
' point at the live objects. Row properties read columns through those cached fields, so they rely
' on the table's InitVars having run. The table turns the base row events into typed events that
' carry a ProducerRow.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml

<Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.ComponentModel.ToolboxItem(True)> _
Public Class dsProducer
    Inherits DataSet

    ''' <summary>
    ''' Cached typed reference to the "Producer" table, refreshed by InitVars; it is Nothing while
    ''' the set holds no table of that name.
    ''' </summary>
    Private tableProducer As ProducerDataTable

    Public Sub New()
        MyBase.New()
        'This section is required by the Component Designer
        InitClass()
        ' Both collections report to SchemaChanged so the cached table field is re-read after a
        ' table or relation is removed.
        AddHandler Tables.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
        AddHandler Relations.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
    End Sub

    ''' <summary>
    ''' When the stream carries an "XmlSchema" string, the schema is loaded into a scratch DataSet,
    ''' its Producer table is recreated as a typed table and the set-level settings are copied;
    ''' otherwise the default schema from InitClass is used. Either way GetSerializationData then
    ''' loads the serialized data into that schema.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        If Not (strSchema Is Nothing) Then
            Dim ds As New DataSet
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If Not (ds.Tables("Producer") Is Nothing) Then
                ' The table copy constructor takes only table-level settings, not columns; the
                ' columns arrive through the Merge below.
                Me.Tables.Add(New ProducerDataTable(ds.Tables("Producer")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' MissingSchemaAction.Add lets the merge bring in the scratch table's columns and
            ' constraints, filling the typed table added above, which is why InitVars must come
            ' after it.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            Me.InitClass()
        End If
        Me.GetSerializationData(info, context)
        'This section is required by the Component Designer

        AddHandler Tables.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
        AddHandler Relations.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
    End Sub


    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> Public ReadOnly Property Producer() As ProducerDataTable
        Get
            ' Returns the cached field rather than looking the table up, so it is Nothing whenever
            ' InitVars found no "Producer" table.
            Return Me.tableProducer
        End Get
    End Property

    ''' <summary>
    ''' The base Clone copies the schema into a new dsProducer; InitVars then binds the clone's
    ''' cached fields to its own tables.
    ''' </summary>
    Public Overrides Function Clone() As DataSet
        Dim cln As dsProducer = CType(MyBase.Clone(), dsProducer)
        cln.InitVars()
        Return cln
    End Function
    ''' <summary>
    ''' Returning False for tables and relations keeps design-time serialization from writing them
    ''' out.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Reset empties the set first; the XML is then read into a scratch DataSet and goes through
    ''' the same steps as the deserialization constructor: recreate the typed table, copy settings,
    ''' merge schema and data, re-bind fields.
    ''' </summary>
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        Me.Reset()
        Dim ds As New DataSet
        ds.ReadXml(reader)
        If Not (ds.Tables("Producer") Is Nothing) Then
            Me.Tables.Add(New ProducerDataTable(ds.Tables("Producer")))
        End If
        Me.DataSetName = ds.DataSetName
        Me.Prefix = ds.Prefix
        Me.Namespace = ds.Namespace
        Me.Locale = ds.Locale
        Me.CaseSensitive = ds.CaseSensitive
        Me.EnforceConstraints = ds.EnforceConstraints
        Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
        Me.InitVars()
    End Sub
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As New System.IO.MemoryStream
        WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        ' Rewinds after writing; without it the reader would start at the end of the stream and
        ' find no schema to parse.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    Friend Sub InitVars()
        ' If a "Producer" table exists but is a plain DataTable rather than a ProducerDataTable,
        ' this CType throws InvalidCastException.
        Me.tableProducer = CType(Me.Tables("Producer"), ProducerDataTable)
        If Not (Me.tableProducer Is Nothing) Then
            Me.tableProducer.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Default schema for a new set: case-insensitive comparisons under the en-US culture,
    ''' constraints enforced, and the typed table with its columns.
    ''' </summary>
    Private Sub InitClass()
        Me.DataSetName = "dsProducer"
        Me.Prefix = ""
        Me.Namespace = "http://www.tempuri.org/dsProducer.xsd"
        Me.Locale = New System.Globalization.CultureInfo("en-US")
        Me.CaseSensitive = False
        Me.EnforceConstraints = True
        Me.tableProducer = New ProducerDataTable
        Me.Tables.Add(Me.tableProducer)
    End Sub
    Private Function ShouldSerializeProducer() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Only removals are handled: InitVars re-reads the table so the cached field does not keep
    ''' pointing at a table no longer in the set.
    ''' </summary>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    Public Delegate Sub ProducerRowChangeEventHandler(ByVal sender As Object, ByVal e As ProducerRowChangeEvent)
    ''' <summary>
    ''' Typed table that keeps its columns in fields for the row class and raises typed row events.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Public Class ProducerDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        Private columnProdID As DataColumn
        Private columnName As DataColumn

        Friend Sub New()
            MyBase.New("Producer")
            InitClass()
        End Sub

        ''' <summary>
        ''' CaseSensitive, Locale and Namespace are copied only when they differ from the source's
        ''' DataSet, so otherwise they are inherited from whichever set this table joins. The source
        ''' table must belong to a DataSet, because that set's settings are read here.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If

            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity

            Me.DisplayExpression = table.DisplayExpression
        End Sub

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        Friend ReadOnly Property ProdIDColumn() As DataColumn
            Get
                Return Me.columnProdID
            End Get
        End Property

        Friend ReadOnly Property NameColumn() As DataColumn
            Get
                Return Me.columnName
            End Get
        End Property

        ''' <summary>
        ''' An index outside 0 to Count - 1 throws from the Rows collection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As ProducerRow
            Get
                Return CType(Me.Rows(index), ProducerRow)
            End Get
        End Property

        Public Event ProducerRowChanged As ProducerRowChangeEventHandler
        Public Event ProducerRowChanging As ProducerRowChangeEventHandler
        Public Event ProducerRowDeleted As ProducerRowChangeEventHandler
        Public Event ProducerRowDeleting As ProducerRowChangeEventHandler

        Public Overloads Sub AddProducerRow(ByVal row As ProducerRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Values go into ItemArray in column order, ProdID then Name. Rows.Add checks the primary
        ''' key, so adding "P1" twice throws ConstraintException.
        ''' </summary>
        Public Overloads Function AddProducerRow(ByVal ProdID As String, ByVal Name As String) As ProducerRow
            Dim rowProducerRow As ProducerRow = CType(Me.NewRow, ProducerRow)
            rowProducerRow.ItemArray = New Object() {ProdID, Name}
            Me.Rows.Add(rowProducerRow)
            Return rowProducerRow
        End Function

        ''' <summary>
        ''' Relies on the primary key set in InitClass and returns Nothing when no row matches. The
        ''' table inherits CaseSensitive False from the set, so looking up "p1" finds a row stored
        ''' as "P1".
        ''' </summary>
        Public Function FindByProdID(ByVal ProdID As String) As ProducerRow
            Return CType(Me.Rows.Find(New Object() {ProdID}), ProducerRow)
        End Function

        Public Function GetEnumerator() As  _
            System.Collections.IEnumerator Implements  _
            System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        ''' <summary>
        ''' The base Clone copies the columns; InitVars then binds the column fields to the copy's
        ''' own columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As ProducerDataTable = CType(MyBase.Clone, ProducerDataTable)
            cln.InitVars()
            Return cln
        End Function


        ''' <summary>
        ''' Binds the fields by column name; a missing column leaves its field Nothing, and the row
        ''' property that uses it then fails.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnProdID = Me.Columns("ProdID")
            Me.columnName = Me.Columns("Name")
        End Sub

        Private Sub InitClass()
            Me.columnProdID = New DataColumn("ProdID", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnProdID)
            Me.columnName = New DataColumn("Name", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnName)
            ' The final True makes this constraint the table's primary key on ProdID, which
            ' FindByProdID and the duplicate check depend on.
            Me.Constraints.Add(New UniqueConstraint("Constraint1", New DataColumn() {Me.columnProdID}, True))
            Me.columnProdID.AllowDBNull = False
            Me.columnProdID.Unique = True
            Me.columnName.AllowDBNull = False
        End Sub

        Public Function NewProducerRow() As ProducerRow
            Return CType(Me.NewRow, ProducerRow)
        End Function

        ''' <summary>
        ''' NewRow goes through here, so every row this table creates is a ProducerRow and the casts
        ''' in Item, NewProducerRow and the event overrides succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ProducerRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ProducerRow)
        End Function

        ''' <summary>
        ''' Each of these overrides lets the base raise the untyped event first, then raises the
        ''' typed event only if it has subscribers, wrapping the row and its action.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.ProducerRowChangedEvent) Is Nothing) Then
                RaiseEvent ProducerRowChanged(Me, New ProducerRowChangeEvent(CType(e.Row, ProducerRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.ProducerRowChangingEvent) Is Nothing) Then
                RaiseEvent ProducerRowChanging(Me, New ProducerRowChangeEvent(CType(e.Row, ProducerRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.ProducerRowDeletedEvent) Is Nothing) Then
                RaiseEvent ProducerRowDeleted(Me, New ProducerRowChangeEvent(CType(e.Row, ProducerRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.ProducerRowDeletingEvent) Is Nothing) Then
                RaiseEvent ProducerRowDeleting(Me, New ProducerRowChangeEvent(CType(e.Row, ProducerRow), e.Action))
            End If
        End Sub

        Public Sub RemoveProducerRow(ByVal row As ProducerRow)
            Me.Rows.Remove(row)
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThrough()> Public Class ProducerRow
        Inherits DataRow

        Private tableProducer As ProducerDataTable

        ''' <summary>
        ''' Caches the owning table so the properties can reach its column fields without a lookup
        ''' by name.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableProducer = CType(Me.Table, ProducerDataTable)
        End Sub

        Public Property ProdID() As String
            Get
                Return CType(Me(Me.tableProducer.ProdIDColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableProducer.ProdIDColumn) = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return CType(Me(Me.tableProducer.NameColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableProducer.NameColumn) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Arguments for the typed row events: the affected row and the DataRowAction reported by the
    ''' base table.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Public Class ProducerRowChangeEvent
        Inherits EventArgs

        Private eventRow As ProducerRow
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As ProducerRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As ProducerRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class
