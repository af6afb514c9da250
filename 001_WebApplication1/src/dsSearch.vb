' Defines a typed DataSet with one Movie table of six string columns, together with its typed row
' and event-argument classes. The set builds the table in InitClass, or rebuilds it from an XML
' schema during deserialization and in ReadXmlSerializable. Each rebuild ends in InitVars, which
' binds the cached table and column fields that the row properties read through. This table has no
' primary key, so it offers no lookup by key and accepts duplicate MovID values. Actor and
' Director are the only nullable columns, and the row class guards their getters and adds null
' test and set helpers for them.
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
Public Class dsSearch
    Inherits DataSet

    ''' <summary>
    ''' Cached typed reference to the "Movie" table, set by InitClass or InitVars; it is Nothing
    ''' when the set holds no table of that name.
    ''' </summary>
    Private tableMovie As MovieDataTable

    Public Sub New()
        MyBase.New()
        'This section is required by the Component Designer
        InitClass()
        ' Removals from either collection reach SchemaChanged, which re-reads the cached table
        ' field.
        AddHandler Tables.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
        AddHandler Relations.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
    End Sub

    ''' <summary>
    ''' With an "XmlSchema" string present, the schema is read into a scratch DataSet, its Movie
    ''' table is recreated as a typed table and set-level settings are copied; without one the
    ''' InitClass defaults apply. GetSerializationData then fills whichever schema results.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        If Not (strSchema Is Nothing) Then
            Dim ds As New DataSet
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If Not (ds.Tables("Movie") Is Nothing) Then
                ' Only table-level settings are copied here; the six columns come in with the
                ' Merge below.
                Me.Tables.Add(New MovieDataTable(ds.Tables("Movie")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' MissingSchemaAction.Add merges the scratch schema's columns into the typed table,
            ' and InitVars must follow so the column fields are bound.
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


    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> Public ReadOnly Property Movie() As MovieDataTable
        Get
            ' Returns the cached field, so callers get Nothing if InitVars found no "Movie" table.
            Return Me.tableMovie
        End Get
    End Property

    ''' <summary>
    ''' Base Clone gives a new dsSearch with the same schema; InitVars points the copy's cached
    ''' fields at its own tables.
    ''' </summary>
    Public Overrides Function Clone() As DataSet
        Dim cln As dsSearch = CType(MyBase.Clone(), dsSearch)
        cln.InitVars()
        Return cln
    End Function
    ''' <summary>
    ''' False for tables and relations keeps design-time serialization from writing them out.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Clears the set with Reset, reads the XML into a scratch DataSet, then repeats the
    ''' constructor's steps: recreate the typed table, copy settings, merge schema and data, re-bind
    ''' fields.
    ''' </summary>
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        Me.Reset()
        Dim ds As New DataSet
        ds.ReadXml(reader)
        If Not (ds.Tables("Movie") Is Nothing) Then
            Me.Tables.Add(New MovieDataTable(ds.Tables("Movie")))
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
        ' Rewinds the stream so XmlSchema.Read parses the schema just written instead of starting
        ' at its end.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    Friend Sub InitVars()
        ' A "Movie" table that is a plain DataTable rather than a MovieDataTable would make this
        ' CType throw InvalidCastException.
        Me.tableMovie = CType(Me.Tables("Movie"), MovieDataTable)
        If Not (Me.tableMovie Is Nothing) Then
            Me.tableMovie.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Default schema: case-insensitive, en-US culture, constraints enforced, and the typed Movie
    ''' table with its columns.
    ''' </summary>
    Private Sub InitClass()
        Me.DataSetName = "dsSearch"
        Me.Prefix = ""
        Me.Namespace = "http://www.tempuri.org/dsSearch.xsd"
        Me.Locale = New System.Globalization.CultureInfo("en-US")
        Me.CaseSensitive = False
        Me.EnforceConstraints = True
        Me.tableMovie = New MovieDataTable
        Me.Tables.Add(Me.tableMovie)
    End Sub
    Private Function ShouldSerializeMovie() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Only removals trigger a re-bind, so the cached field cannot keep pointing at a table that
    ''' has left the set.
    ''' </summary>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    Public Delegate Sub MovieRowChangeEventHandler(ByVal sender As Object, ByVal e As MovieRowChangeEvent)
    ''' <summary>
    ''' Typed table that keeps its six columns in fields for MovieRow and raises typed row events.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Public Class MovieDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Bound by InitClass or InitVars; a field stays Nothing if its column is missing, and the
        ''' matching row property then fails.
        ''' </summary>
        Private columnMovID As DataColumn
        Private columnMovTitle As DataColumn
        Private columnActor As DataColumn
        Private columnDirector As DataColumn
        Private columnProducer As DataColumn
        Private columnProdID As DataColumn

        Friend Sub New()
            MyBase.New("Movie")
            InitClass()
        End Sub

        ''' <summary>
        ''' CaseSensitive, Locale and Namespace are taken only where they differ from the source's
        ''' DataSet, otherwise they follow the set this table joins. The source must belong to a
        ''' DataSet, because that set's settings are read.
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

        Friend ReadOnly Property MovIDColumn() As DataColumn
            Get
                Return Me.columnMovID
            End Get
        End Property

        Friend ReadOnly Property MovTitleColumn() As DataColumn
            Get
                Return Me.columnMovTitle
            End Get
        End Property

        Friend ReadOnly Property ActorColumn() As DataColumn
            Get
                Return Me.columnActor
            End Get
        End Property

        Friend ReadOnly Property DirectorColumn() As DataColumn
            Get
                Return Me.columnDirector
            End Get
        End Property

        Friend ReadOnly Property ProducerColumn() As DataColumn
            Get
                Return Me.columnProducer
            End Get
        End Property

        Friend ReadOnly Property ProdIDColumn() As DataColumn
            Get
                Return Me.columnProdID
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at that position; an index outside 0 to Count - 1 throws from the Rows
        ''' collection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As MovieRow
            Get
                Return CType(Me.Rows(index), MovieRow)
            End Get
        End Property

        Public Event MovieRowChanged As MovieRowChangeEventHandler
        Public Event MovieRowChanging As MovieRowChangeEventHandler
        Public Event MovieRowDeleted As MovieRowChangeEventHandler
        Public Event MovieRowDeleting As MovieRowChangeEventHandler

        Public Overloads Sub AddMovieRow(ByVal row As MovieRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' ItemArray order follows the column order in InitClass: MovID, MovTitle, Actor, Director,
        ''' Producer, ProdID. With no unique constraint, calling AddMovieRow("M1", "T", "A", "D",
        ''' "P", "P1") twice adds two rows.
        ''' </summary>
        Public Overloads Function AddMovieRow(ByVal MovID As String, ByVal MovTitle As String, ByVal Actor As String, ByVal Director As String, ByVal Producer As String, ByVal ProdID As String) As MovieRow
            Dim rowMovieRow As MovieRow = CType(Me.NewRow, MovieRow)
            rowMovieRow.ItemArray = New Object() {MovID, MovTitle, Actor, Director, Producer, ProdID}
            Me.Rows.Add(rowMovieRow)
            Return rowMovieRow
        End Function

        Public Function GetEnumerator() As  _
            System.Collections.IEnumerator Implements  _
            System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        ''' <summary>
        ''' Base Clone copies the columns; InitVars re-binds the column fields to the copy's
        ''' columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As MovieDataTable = CType(MyBase.Clone, MovieDataTable)
            cln.InitVars()
            Return cln
        End Function


        ''' <summary>
        ''' Looks each column up by name, so renaming a column in InitClass without changing it here
        ''' leaves that field Nothing.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnMovID = Me.Columns("MovID")
            Me.columnMovTitle = Me.Columns("MovTitle")
            Me.columnActor = Me.Columns("Actor")
            Me.columnDirector = Me.Columns("Director")
            Me.columnProducer = Me.Columns("Producer")
            Me.columnProdID = Me.Columns("ProdID")
        End Sub

        Private Sub InitClass()
            Me.columnMovID = New DataColumn("MovID", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnMovID)
            Me.columnMovTitle = New DataColumn("MovTitle", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnMovTitle)
            Me.columnActor = New DataColumn("Actor", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnActor)
            Me.columnDirector = New DataColumn("Director", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnDirector)
            Me.columnProducer = New DataColumn("Producer", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnProducer)
            Me.columnProdID = New DataColumn("ProdID", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnProdID)
            ' MovID, MovTitle, Producer and ProdID reject DBNull; Actor and Director keep the
            ' default of allowing it, which is why only those two have null helpers in MovieRow.
            Me.columnMovID.AllowDBNull = False
            Me.columnMovTitle.AllowDBNull = False
            ' Actor and Director are the only read-only columns.
            Me.columnActor.ReadOnly = True
            Me.columnDirector.ReadOnly = True
            Me.columnProducer.AllowDBNull = False
            Me.columnProdID.AllowDBNull = False
        End Sub

        Public Function NewMovieRow() As MovieRow
            Return CType(Me.NewRow, MovieRow)
        End Function

        ''' <summary>
        ''' NewRow creates rows through this override, so the MovieRow casts in Item, NewMovieRow
        ''' and the event overrides succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New MovieRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(MovieRow)
        End Function

        ''' <summary>
        ''' Each event override calls the base first, then raises the typed event only when it has
        ''' subscribers, passing the row cast to MovieRow and the base action.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.MovieRowChangedEvent) Is Nothing) Then
                RaiseEvent MovieRowChanged(Me, New MovieRowChangeEvent(CType(e.Row, MovieRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.MovieRowChangingEvent) Is Nothing) Then
                RaiseEvent MovieRowChanging(Me, New MovieRowChangeEvent(CType(e.Row, MovieRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.MovieRowDeletedEvent) Is Nothing) Then
                RaiseEvent MovieRowDeleted(Me, New MovieRowChangeEvent(CType(e.Row, MovieRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.MovieRowDeletingEvent) Is Nothing) Then
                RaiseEvent MovieRowDeleting(Me, New MovieRowChangeEvent(CType(e.Row, MovieRow), e.Action))
            End If
        End Sub

        Public Sub RemoveMovieRow(ByVal row As MovieRow)
            Me.Rows.Remove(row)
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThrough()> Public Class MovieRow
        Inherits DataRow

        Private tableMovie As MovieDataTable

        ''' <summary>
        ''' Caches the owning table so each property can reach its column field directly.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableMovie = CType(Me.Table, MovieDataTable)
        End Sub

        Public Property MovID() As String
            Get
                Return CType(Me(Me.tableMovie.MovIDColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.MovIDColumn) = Value
            End Set
        End Property

        Public Property MovTitle() As String
            Get
                Return CType(Me(Me.tableMovie.MovTitleColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.MovTitleColumn) = Value
            End Set
        End Property

        Public Property Actor() As String
            Get
                ' Casting a DBNull value to String throws InvalidCastException, which is rethrown
                ' as StrongTypingException with the original as inner exception; callers can check
                ' IsActorNull first to avoid it.
                Try
                    Return CType(Me(Me.tableMovie.ActorColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.ActorColumn) = Value
            End Set
        End Property

        Public Property Director() As String
            Get
                Try
                    ' Same guard as Actor: a DBNull Director surfaces as StrongTypingException,
                    ' and IsDirectorNull tests for it beforehand.
                    Return CType(Me(Me.tableMovie.DirectorColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.DirectorColumn) = Value
            End Set
        End Property

        Public Property Producer() As String
            Get
                ' Producer, like MovID, MovTitle and ProdID, has no DBNull guard because the
                ' column disallows nulls.
                Return CType(Me(Me.tableMovie.ProducerColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.ProducerColumn) = Value
            End Set
        End Property

        Public Property ProdID() As String
            Get
                Return CType(Me(Me.tableMovie.ProdIDColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.ProdIDColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Tests the Actor field for DBNull without casting it, so unlike the getter it never
        ''' throws on a null value.
        ''' </summary>
        Public Function IsActorNull() As Boolean
            Return Me.IsNull(Me.tableMovie.ActorColumn)
        End Function

        Public Sub SetActorNull()
            ' Stores DBNull directly, since a String property cannot carry a database null.
            Me(Me.tableMovie.ActorColumn) = System.Convert.DBNull
        End Sub

        Public Function IsDirectorNull() As Boolean
            Return Me.IsNull(Me.tableMovie.DirectorColumn)
        End Function

        Public Sub SetDirectorNull()
            Me(Me.tableMovie.DirectorColumn) = System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Arguments for the typed movie row events: the affected row and the DataRowAction reported by
    ''' the base table.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Public Class MovieRowChangeEvent
        Inherits EventArgs

        Private eventRow As MovieRow
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As MovieRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As MovieRow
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
