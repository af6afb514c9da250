Option Strict Off
Option Explicit On

''' <summary>
''' Container for the director list of AddNewMovies. Its single table, Director, holds DirID and
''' the display name Director that the adapter's select builds.
''' </summary>
<System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThrough()> _
Public Class dsDirector_New2
    Inherits DataSet

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "dsDirector_New2"
        Dim tableDirector As New DataTable("Director")
        tableDirector.Columns.Add("DirID", GetType(System.String))
        tableDirector.Columns.Add("Director", GetType(System.String))
        Me.Tables.Add(tableDirector)
    End Sub
End Class
