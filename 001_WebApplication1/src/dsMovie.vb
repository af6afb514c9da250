Option Strict Off
Option Explicit On

''' <summary>
''' Movie container of AddNewMovies; the page only creates and initialises it.
''' </summary>
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class dsMovie
    Inherits DataSet
End Class
