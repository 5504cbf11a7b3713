''' <summary>
''' simple file cache. Just stores images in a folder image cache. 
''' </summary>
Public Class FileCache
    ''' <summary>
    ''' Upper bound on tracked cache files; once meFileList holds more entries than this,
    ''' DeleteFiles removes the oldest before the next file is registered.
    ''' </summary>
    Private Const MAX_FILE_COUNT = 10000

    ''' <summary>
    ''' Resolved lazily by ImagePath; an empty value means the directory has not been read yet.
    ''' </summary>
    Private Shared meImagePath As String = ""
    ''' <summary>
    ''' Shared by all documents: maps an increasing insertion number to a written file path, so the
    ''' smallest key is always the oldest file.
    ''' </summary>
    Private Shared meFileList As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Last insertion number handed out; it only grows, so keys start at 1 and are never reused.
    ''' </summary>
    Private Shared meFileIndex As Integer = 0


    ''' <summary>
    ''' Writes the bytes to the page's path, replacing any earlier file, and registers the path only
    ''' after the write succeeds; any failure is reported and the page is then simply not cached.
    ''' </summary>
    Public Shared Sub AddPage(ByVal doc As Document, ByVal page As Integer, ByVal data As Byte())
        Try
            Dim fl As String = GetFilePath(doc, page)
            System.IO.File.WriteAllBytes(fl, data)
            AddFileToList(fl)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for an empty range (pgFrom greater than pgTo) and stops at the first missing
    ''' page.
    ''' </summary>
    Public Shared Function PagesAvailable(ByVal doc As Document, ByVal pgFrom As Integer, ByVal pgTo As Integer) As Boolean
        PagesAvailable = True
        For page As Integer = pgFrom To pgTo
            If Not IsPageAvailable(doc, page) Then
                PagesAvailable = False
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns one element per page from pgFrom to pgTo inclusive; a missing or unreadable page
    ''' leaves an empty array in its slot rather than shortening the result, so index i always
    ''' belongs to page pgFrom + i.
    ''' </summary>
    Public Shared Function GetPages(ByVal doc As Document, ByVal pgFrom As Integer, ByVal pgTo As Integer) As Byte()()
        Dim ret As List(Of Byte()) = New List(Of Byte())
        For page As Integer = pgFrom To pgTo
            ret.Add(GetPage(doc, page))
        Next

        Return ret.ToArray
    End Function

    Public Shared Function GetPage(ByVal doc As Document, ByVal page As Integer) As Byte()
        Try
            If IsPageAvailable(doc, page) Then
                Return System.IO.File.ReadAllBytes(GetFilePath(doc, page))
            Else
                Return New Byte() {}
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return New Byte() {}
        End Try
    End Function

    ''' <summary>
    ''' The MemoryStream is left open because Image.FromStream needs its stream for the image's
    ''' lifetime; an empty array from GetPage makes FromStream throw, which is reported and returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetPageImage(ByVal doc As Document, ByVal page As Integer) As Image
        Try
            If IsPageAvailable(doc, page) Then
                Return Image.FromStream(New System.IO.MemoryStream(GetPage(doc, page)))
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only the file is removed; its path stays in meFileList, and later eviction copes with that
    ''' because DeleteFile checks that the file exists.
    ''' </summary>
    Public Shared Sub DeletePage(ByVal doc As Document, ByVal page As Integer)
        Try
            If IsPageAvailable(doc, page) Then
                System.IO.File.Delete(GetFilePath(doc, page))
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After an exception is reported the function falls through and returns the default value
    ''' False.
    ''' </summary>
    Public Shared Function IsPageAvailable(ByVal doc As Document, ByVal page As Integer) As Boolean
        Try
            Return System.IO.File.Exists(GetFilePath(doc, page))
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)

        End Try
    End Function

#Region "helper function"
    ''' <summary>
    ''' The name is CC, DocNo and KD joined without separators, then an underscore and the page
    ''' number, so page 3 gives a name ending in _3; no extension is added.
    ''' </summary>
    Private Shared Function GetFilePath(ByVal doc As Document, ByVal page As Integer) As String
        Return ImagePath & "\" & doc.CC & doc.DocNo & doc.KD & "_" & page.ToString
    End Function

    ''' <summary>
    ''' Read once from the temp-directory options and kept for later calls; if that directory comes
    ''' back empty it is read again on the next call.
    ''' </summary>
    Private Shared ReadOnly Property ImagePath() As String
        Get
            If meImagePath.Length = 0 Then
                Dim opt As INavOptions.TempDirectory = New INavOptions.TempDirectory
                meImagePath = opt.ImageDirectory
            End If
            Return meImagePath
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Eviction runs before the new entry is added: with 10001 entries the oldest file is deleted
    ''' first, then the new path is stored under the next insertion number.
    ''' </summary>
    Private Shared Sub AddFileToList(ByVal fl As String)
        DeleteFiles()
        meFileIndex += 1
        meFileList.Add(meFileIndex, fl)
    End Sub

    Private Shared Sub DeleteFiles()
        Try
            Dim diffCount As Integer = meFileList.Count - MAX_FILE_COUNT
            If diffCount > 0 Then
                Dim ind As Integer = GetFirstIndex()
                ' The ind check stops the loop on an empty list; each pass deletes the oldest
                ' file, drops its key and then looks up the new oldest key.
                While diffCount > 0 And ind > -1
                    diffCount -= 1
                    DeleteFile(meFileList(ind))
                    meFileList.Remove(ind)
                    ind = GetFirstIndex()
                End While
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Shared Sub DeleteFile(ByVal fl As String)
        Try
            If System.IO.File.Exists(fl) Then
                System.IO.File.Delete(fl)
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Linear scan for the smallest key, or -1 when the list is empty; -1 also marks that nothing
    ''' has been found yet, which works because keys are always positive.
    ''' </summary>
    Private Shared Function GetFirstIndex()
        Dim ret As Integer = -1
        For Each i As Integer In meFileList.Keys
            If i < ret Or ret = -1 Then
                ret = i
            End If
        Next
        Return ret
    End Function
End Class
