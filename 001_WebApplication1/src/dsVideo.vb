Option Strict Off
Option Explicit On

''' <summary>
''' Typed container for videos. Its single table, Video, is keyed by VideoID.
''' </summary>
<Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThrough()> _
Public Class dsVideo
    Inherits DataSet

    ''' <summary>
    ''' The one Video table this set owns, created in the constructor and added to Tables, so the
    ''' Video property and Tables("Video") give the same object.
    ''' </summary>
    Private tableVideo As VideoDataTable

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "dsVideo"
        Me.Namespace = "http://www.tempuri.org/dsVideo.xsd"
        ' The en-US locale sets the culture for string comparison and sorting in the Video table,
        ' VideoID lookups included.
        Me.Locale = New System.Globalization.CultureInfo("en-US")
        Me.tableVideo = New VideoDataTable
        Me.Tables.Add(Me.tableVideo)
    End Sub

    Public ReadOnly Property Video() As VideoDataTable
        Get
            Return Me.tableVideo
        End Get
    End Property

    ''' <summary>
    ''' Typed video table; VideoID is the primary key, which Rows.Find needs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Public Class VideoDataTable
        Inherits DataTable

        ''' <summary>
        ''' Friend column fields let VideoRow index cells by DataColumn object. Their ordinals are
        ''' VideoID 0, MovID 1, Format 2, Price 3.
        ''' </summary>
        Friend columnVideoID As DataColumn
        Friend columnMovID As DataColumn
        Friend columnFormat As DataColumn
        Friend columnPrice As DataColumn

        Friend Sub New()
            MyBase.New("Video")
            Me.columnVideoID = New DataColumn("VideoID", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnVideoID)
            ' MovID holds a movie id, but this set declares no relation to any Movie table, so no
            ' value is checked against movies.
            Me.columnMovID = New DataColumn("MovID", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnMovID)
            Me.columnFormat = New DataColumn("Format", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnFormat)
            ' Price is the only numeric column, stored as Decimal, so amounts keep exact decimal
            ' digits.
            Me.columnPrice = New DataColumn("Price", GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnPrice)
            ' This is the primary key on VideoID, which FindByVideoID needs. A repeated VideoID
            ' throws ConstraintException, and a missing one is refused because of the next line.
            Me.Constraints.Add(New UniqueConstraint("Constraint1", New DataColumn() {Me.columnVideoID}, True))
            Me.columnVideoID.AllowDBNull = False
        End Sub

        ''' <summary>
        ''' Returns Nothing for an unknown id. The key compares without regard to case unless
        ''' CaseSensitive is set on the table.
        ''' </summary>
        Public Function FindByVideoID(ByVal VideoID As String) As VideoRow
            Return CType(Me.Rows.Find(New Object() {VideoID}), VideoRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' Makes every row of this table a VideoRow.
            Return New VideoRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(VideoRow)
        End Function
    End Class

    <System.Diagnostics.DebuggerStepThrough()> Public Class VideoRow
        Inherits DataRow

        Private tableVideo As VideoDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableVideo = CType(Me.Table, VideoDataTable)
        End Sub

        Public Property VideoID() As String
            Get
                Return CType(Me(Me.tableVideo.columnVideoID), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableVideo.columnVideoID) = Value
            End Set
        End Property

        Public Property MovID() As String
            Get
                Return CType(Me(Me.tableVideo.columnMovID), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableVideo.columnMovID) = Value
            End Set
        End Property

        Public Property Format() As String
            Get
                Return CType(Me(Me.tableVideo.columnFormat), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableVideo.columnFormat) = Value
            End Set
        End Property

        ''' <summary>
        ''' Reading a DBNull Price makes CType throw InvalidCastException, so check IsNull before
        ''' reading.
        ''' </summary>
        Public Property Price() As Decimal
            Get
                Return CType(Me(Me.tableVideo.columnPrice), Decimal)
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.tableVideo.columnPrice) = Value
            End Set
        End Property
    End Class
End Class
