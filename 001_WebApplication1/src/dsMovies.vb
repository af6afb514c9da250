Option Strict Off
Option Explicit On

''' <summary>
''' Typed container for movies. Its single table, Movie, is keyed by MovID.
''' </summary>
<Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThrough()> _
Public Class dsMovies
    Inherits DataSet

    ''' <summary>
    ''' The one Movie table this set owns. The constructor creates it and adds it to Tables, so the
    ''' Movie property and Tables("Movie") give the same object.
    ''' </summary>
    Private tableMovie As MovieDataTable

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "dsMovies"
        Me.Namespace = "http://www.tempuri.org/dsMovies.xsd"
        ' The en-US locale governs string comparison and sorting in the Movie table, MovID lookups
        ' included, whatever the server's culture is.
        Me.Locale = New System.Globalization.CultureInfo("en-US")
        Me.tableMovie = New MovieDataTable
        Me.Tables.Add(Me.tableMovie)
    End Sub

    Public ReadOnly Property Movie() As MovieDataTable
        Get
            Return Me.tableMovie
        End Get
    End Property

    ''' <summary>
    ''' Typed movie table; MovID is the primary key, which Rows.Find needs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Public Class MovieDataTable
        Inherits DataTable

        ''' <summary>
        ''' Friend column fields let MovieRow index cells by DataColumn object. They are set once,
        ''' in the constructor.
        ''' </summary>
        Friend columnMovID As DataColumn
        Friend columnMovTitle As DataColumn
        Friend columnDirID As DataColumn
        Friend columnProdID As DataColumn
        Friend columnDuration As DataColumn
        Friend columnDescription As DataColumn
        Friend columnCategory As DataColumn
        Friend columnReleaseYear As DataColumn

        ''' <summary>
        ''' The order of adding fixes the ordinals: MovID 0, MovTitle 1, DirID 2, ProdID 3, Duration
        ''' 4, Description 5, Category 6, ReleaseYear 7. Duration and ReleaseYear are Int32; all
        ''' other columns are strings.
        ''' </summary>
        Friend Sub New()
            MyBase.New("Movie")
            Me.columnMovID = New DataColumn("MovID", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnMovID)
            Me.columnMovTitle = New DataColumn("MovTitle", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnMovTitle)
            Me.columnDirID = New DataColumn("DirID", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnDirID)
            Me.columnProdID = New DataColumn("ProdID", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnProdID)
            Me.columnDuration = New DataColumn("Duration", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnDuration)
            Me.columnDescription = New DataColumn("Description", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnDescription)
            Me.columnCategory = New DataColumn("Category", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnCategory)
            Me.columnReleaseYear = New DataColumn("ReleaseYear", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnReleaseYear)
            ' This is the primary key on MovID, which FindByMovID relies on; a second row with the
            ' same MovID throws ConstraintException.
            Me.Constraints.Add(New UniqueConstraint("Constraint1", New DataColumn() {Me.columnMovID}, True))
            ' A row without a MovID is refused with NoNullAllowedException when it is added.
            Me.columnMovID.AllowDBNull = False
        End Sub

        ''' <summary>
        ''' Returns Nothing when no row has the key. The comparison ignores case unless the table's
        ''' CaseSensitive is turned on, so "m01" finds "M01".
        ''' </summary>
        Public Function FindByMovID(ByVal MovID As String) As MovieRow
            Return CType(Me.Rows.Find(New Object() {MovID}), MovieRow)
        End Function

        ''' <summary>
        ''' This factory is why every row of this table is a MovieRow and can be cast to one.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New MovieRow(builder)
        End Function

        ''' <summary>
        ''' Row arrays the table builds, such as Select results, use this type.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(MovieRow)
        End Function
    End Class

    <System.Diagnostics.DebuggerStepThrough()> Public Class MovieRow
        Inherits DataRow

        Private tableMovie As MovieDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The base constructor sets Me.Table from the builder; only MovieDataTable creates
            ' these rows, so the cast holds.
            Me.tableMovie = CType(Me.Table, MovieDataTable)
        End Sub

        Public Property MovID() As String
            Get
                Return CType(Me(Me.tableMovie.columnMovID), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.columnMovID) = Value
            End Set
        End Property

        Public Property MovTitle() As String
            Get
                Return CType(Me(Me.tableMovie.columnMovTitle), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.columnMovTitle) = Value
            End Set
        End Property

        ''' <summary>
        ''' DirID and ProdID are plain strings. This set has no other table or relation, so nothing
        ''' checks their values against other data.
        ''' </summary>
        Public Property DirID() As String
            Get
                Return CType(Me(Me.tableMovie.columnDirID), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.columnDirID) = Value
            End Set
        End Property

        Public Property ProdID() As String
            Get
                Return CType(Me(Me.tableMovie.columnProdID), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.columnProdID) = Value
            End Set
        End Property

        ''' <summary>
        ''' Duration is read as an Integer; a DBNull cell makes CType throw InvalidCastException, so
        ''' check IsNull first.
        ''' </summary>
        Public Property Duration() As Integer
            Get
                Return CType(Me(Me.tableMovie.columnDuration), Integer)
            End Get
            Set(ByVal Value As Integer)
                Me(Me.tableMovie.columnDuration) = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return CType(Me(Me.tableMovie.columnDescription), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.columnDescription) = Value
            End Set
        End Property

        Public Property Category() As String
            Get
                Return CType(Me(Me.tableMovie.columnCategory), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableMovie.columnCategory) = Value
            End Set
        End Property

        ''' <summary>
        ''' ReleaseYear is a whole number such as 1999, not a date. A DBNull cell throws on read,
        ''' just as Duration does.
        ''' </summary>
        Public Property ReleaseYear() As Integer
            Get
                Return CType(Me(Me.tableMovie.columnReleaseYear), Integer)
            End Get
            Set(ByVal Value As Integer)
                Me(Me.tableMovie.columnReleaseYear) = Value
            End Set
        End Property
    End Class
End Class
