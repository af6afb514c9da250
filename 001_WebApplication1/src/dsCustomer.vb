Option Strict Off
Option Explicit On

''' <summary>
''' Typed container for customers. Its single table, Customer, is keyed by CustID.
''' </summary>
<Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThrough()> _
Public Class dsCustomer
    Inherits DataSet

    ''' <summary>
    ''' The one Customer table this set owns. The constructor creates it and adds it to Tables, so
    ''' the Customer property and Tables("Customer") give the same object.
    ''' </summary>
    Private tableCustomer As CustomerDataTable

    Public Sub New()
        MyBase.New()
        ' The set name and the namespace set here are the root element name and XML namespace of
        ' what WriteXml and WriteXmlSchema produce for this set.
        Me.DataSetName = "dsCustomer"
        Me.Namespace = "http://www.tempuri.org/dsCustomer.xsd"
        ' Fixing the locale to en-US makes string comparison and sorting in this set's table,
        ' CustID key lookups included, follow that culture rather than the server's current
        ' culture.
        Me.Locale = New System.Globalization.CultureInfo("en-US")
        Me.tableCustomer = New CustomerDataTable
        Me.Tables.Add(Me.tableCustomer)
    End Sub

    ''' <summary>
    ''' Read-only, so callers can use the table but cannot swap it out; the field and the Tables
    ''' entry always stay the same object.
    ''' </summary>
    Public ReadOnly Property Customer() As CustomerDataTable
        Get
            Return Me.tableCustomer
        End Get
    End Property

    ''' <summary>
    ''' Typed customer table; CustID is the primary key, which Rows.Find needs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Public Class CustomerDataTable
        Inherits DataTable

        ''' <summary>
        ''' The columns are Friend fields so CustomerRow can index cells by DataColumn object rather
        ''' than by name. Each is assigned once, in the table's constructor.
        ''' </summary>
        Friend columnCustID As DataColumn
        Friend columnFirstName As DataColumn
        Friend columnLastName As DataColumn
        Friend columnAddress As DataColumn
        Friend columnCity As DataColumn
        Friend columnState As DataColumn
        Friend columnZip As DataColumn
        Friend columnPhone As DataColumn
        Friend columnEMail As DataColumn
        Friend columnDOB As DataColumn
        Friend columnCreditCardNum As DataColumn
        Friend columnCreditCardValidUpto As DataColumn

        ''' <summary>
        ''' Friend, so only code in this assembly can build the table; here that is dsCustomer's
        ''' constructor. Columns are added in this order, which fixes their ordinals: CustID 0,
        ''' FirstName 1, through CreditCardNum 10 and CreditCardValidUpto 11. In each DataColumn,
        ''' Nothing means no computed expression and MappingType.Element writes the value as a child
        ''' element in XML.
        ''' </summary>
        Friend Sub New()
            MyBase.New("Customer")
            Me.columnCustID = New DataColumn("CustID", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnCustID)
            Me.columnFirstName = New DataColumn("FirstName", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnFirstName)
            Me.columnLastName = New DataColumn("LastName", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnLastName)
            Me.columnAddress = New DataColumn("Address", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnAddress)
            Me.columnCity = New DataColumn("City", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnCity)
            Me.columnState = New DataColumn("State", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnState)
            Me.columnZip = New DataColumn("Zip", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnZip)
            Me.columnPhone = New DataColumn("Phone", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnPhone)
            Me.columnEMail = New DataColumn("EMail", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnEMail)
            ' DOB and CreditCardValidUpto are the only DateTime columns; every other column holds
            ' strings.
            Me.columnDOB = New DataColumn("DOB", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnDOB)
            Me.columnCreditCardNum = New DataColumn("CreditCardNum", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnCreditCardNum)
            Me.columnCreditCardValidUpto = New DataColumn("CreditCardValidUpto", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnCreditCardValidUpto)
            ' The True argument makes this unique constraint the primary key on CustID, which
            ' Rows.Find in FindByCustID needs. Adding or editing a row so that it repeats an
            ' existing CustID throws ConstraintException.
            Me.Constraints.Add(New UniqueConstraint("Constraint1", New DataColumn() {Me.columnCustID}, True))
            ' A row whose CustID is DBNull is refused with NoNullAllowedException when it is added
            ' to the table.
            Me.columnCustID.AllowDBNull = False
        End Sub

        ''' <summary>
        ''' Returns Nothing when no row has that key, because CType on Nothing gives Nothing. Keys
        ''' compare by the table's CaseSensitive setting, which is false unless changed, so
        ''' FindByCustID("c001") finds a row stored as "C001".
        ''' </summary>
        Public Function FindByCustID(ByVal CustID As String) As CustomerRow
            Return CType(Me.Rows.Find(New Object() {CustID}), CustomerRow)
        End Function

        ''' <summary>
        ''' Overriding the row factory makes NewRow, Rows.Add with values and Fill all produce
        ''' CustomerRow, so casting any row of this table to CustomerRow succeeds.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New CustomerRow(builder)
        End Function

        ''' <summary>
        ''' The table uses this type when it builds row arrays, such as the result of Select, so
        ''' those arrays can be cast to CustomerRow().
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(CustomerRow)
        End Function
    End Class

    <System.Diagnostics.DebuggerStepThrough()> Public Class CustomerRow
        Inherits DataRow

        ''' <summary>
        ''' A typed reference to the owning table, through which every property reaches its column
        ''' object.
        ''' </summary>
        Private tableCustomer As CustomerDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The base constructor sets Me.Table from the builder. The cast holds because these
            ' rows come only from CustomerDataTable.NewRowFromBuilder.
            Me.tableCustomer = CType(Me.Table, CustomerDataTable)
        End Sub

        ''' <summary>
        ''' Each getter casts the stored cell. A cell holding DBNull, which every column but CustID
        ''' allows, makes CType throw InvalidCastException, so check IsNull on the column before
        ''' reading. Setters write straight into the cell, where the table's constraints apply.
        ''' </summary>
        Public Property CustID() As String
            Get
                Return CType(Me(Me.tableCustomer.columnCustID), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableCustomer.columnCustID) = Value
            End Set
        End Property

        Public Property FirstName() As String
            Get
                Return CType(Me(Me.tableCustomer.columnFirstName), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableCustomer.columnFirstName) = Value
            End Set
        End Property

        Public Property LastName() As String
            Get
                Return CType(Me(Me.tableCustomer.columnLastName), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableCustomer.columnLastName) = Value
            End Set
        End Property

        Public Property Address() As String
            Get
                Return CType(Me(Me.tableCustomer.columnAddress), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableCustomer.columnAddress) = Value
            End Set
        End Property

        Public Property City() As String
            Get
                Return CType(Me(Me.tableCustomer.columnCity), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableCustomer.columnCity) = Value
            End Set
        End Property

        Public Property State() As String
            Get
                Return CType(Me(Me.tableCustomer.columnState), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableCustomer.columnState) = Value
            End Set
        End Property

        Public Property Zip() As String
            Get
                Return CType(Me(Me.tableCustomer.columnZip), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableCustomer.columnZip) = Value
            End Set
        End Property

        Public Property Phone() As String
            Get
                Return CType(Me(Me.tableCustomer.columnPhone), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableCustomer.columnPhone) = Value
            End Set
        End Property

        Public Property EMail() As String
            Get
                Return CType(Me(Me.tableCustomer.columnEMail), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableCustomer.columnEMail) = Value
            End Set
        End Property

        ''' <summary>
        ''' DOB comes back as a Date. A null DOB makes the getter throw rather than return a default
        ''' date.
        ''' </summary>
        Public Property DOB() As Date
            Get
                Return CType(Me(Me.tableCustomer.columnDOB), Date)
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableCustomer.columnDOB) = Value
            End Set
        End Property

        Public Property CreditCardNum() As String
            Get
                Return CType(Me(Me.tableCustomer.columnCreditCardNum), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tableCustomer.columnCreditCardNum) = Value
            End Set
        End Property

        ''' <summary>
        ''' Returned as a Date. Converting it to text for display or storage follows whatever
        ''' culture that code uses.
        ''' </summary>
        Public Property CreditCardValidUpto() As Date
            Get
                Return CType(Me(Me.tableCustomer.columnCreditCardValidUpto), Date)
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableCustomer.columnCreditCardValidUpto) = Value
            End Set
        End Property
    End Class
End Class
