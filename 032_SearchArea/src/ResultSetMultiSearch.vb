''' <summary>
''' Combines several result sets into one resSet brk, each set with its own whole-family choice.
''' </summary>
Public Class ResultSetMultiSearch
    Inherits SearchBase

    Public Structure ResultSetFam
        Public ResultSetId As Integer
        Public WholeFam As Boolean
    End Structure

    Public ResLst As List(Of ResultSetFam)

    Public Sub New()
        ResLst = New List(Of ResultSetFam)()
    End Sub

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)

        ' Builds two parallel lists in ResLst order: the ids, and 1 or 0 for each WholeFam.
        ' Entries {12, True} and {7, False} give rstsetlst "12,7" and rstsetfamlst "1,0". The
        ' object's own FullFamily goes separately into wholefam.
        Dim idList As New List(Of Integer)
        Dim fam As New List(Of Integer)

        For Each r As ResultSetFam In ResLst
            idList.Add(r.ResultSetId)
            If r.WholeFam Then fam.Add(1) Else fam.Add(0)
        Next
        searchXml.AddBrk("resSet")
        searchXml.AddCol("resultset", 0, 8)
        searchXml.AddColAttribute("rstsetlst", idList)
        searchXml.AddColAttribute("rstsetfamlst", fam)
        searchXml.AddColAttribute("wholefam", FullFamily)

    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "ResultSetMultiSearch"
        End Get
    End Property
End Class
