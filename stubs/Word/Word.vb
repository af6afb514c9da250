' Stand-in for Microsoft Word's automation classes, which are not to be had here. It holds only
' the members MyApp's Form1 calls: a document is the file read as text, one paragraph a line,
' each paragraph's text ending with the paragraph mark vbCr, and one empty final paragraph as
' Word always keeps.

Public Class ApplicationClass
    Public ReadOnly Documents As New Documents

    Public Sub Quit()
    End Sub
End Class

Public Class Documents
    ''' <summary>
    ''' A file that cannot be read throws, as Word does.
    ''' </summary>
    Public Function Open(ByVal FileName As Object) As DocumentClass
        Dim doc As New DocumentClass
        For Each line As String In System.IO.File.ReadAllLines(CStr(FileName))
            doc.Paragraphs.List.Add(New Paragraph(line & vbCr))
        Next
        doc.Paragraphs.List.Add(New Paragraph(vbCr))
        Return doc
    End Function
End Class

Public Class DocumentClass
    Public ReadOnly Paragraphs As New Paragraphs
End Class

Public Class Paragraphs
    Friend ReadOnly List As New System.Collections.Generic.List(Of Paragraph)

    Public ReadOnly Property Count() As Integer
        Get
            Return List.Count
        End Get
    End Property

    ''' <summary>
    ''' Items are 1-based.
    ''' </summary>
    Public Function Item(ByVal Index As Integer) As Paragraph
        Return List(Index - 1)
    End Function
End Class

Public Class Paragraph
    Public ReadOnly Range As Range

    Friend Sub New(ByVal text As String)
        Range = New Range(text)
    End Sub
End Class

Public Class Range
    Private ReadOnly whole As String
    Private length As Integer

    Friend Sub New(ByVal text As String)
        whole = text
        length = text.Length
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return whole.Substring(0, length)
        End Get
    End Property

    ''' <summary>
    ''' Unit 1 is a character; a negative count pulls the end back.
    ''' </summary>
    Public Sub MoveEnd(ByVal Unit As Integer, ByVal Count As Integer)
        length = Math.Max(0, Math.Min(whole.Length, length + Count))
    End Sub
End Class
