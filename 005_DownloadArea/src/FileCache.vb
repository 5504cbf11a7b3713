' Stores downloaded page images as files in a temporary image directory and caps how many it
' tracks. All state is shared: AddPage writes the bytes, then AddFileToList trims the oldest
' tracked files before recording the new path under the next sequence number. Errors show a
' message box instead of reaching the caller.
Imports System.IO
Imports INavOptions
Public Class FileCache
    Public Sub New()

    End Sub
    Private Const MAX_FILE_COUNT As Integer = 10000

    Private Shared meImagePath As String = ""

    ''' <summary>
    ''' Keys only increase, so the smallest key is the oldest file.
    ''' </summary>
    Private Shared meFileList As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    Private Shared meFileIndex As Integer = 0

    Public Shared Sub AddPage(ByVal doc As Document, ByVal page As Integer, ByVal data() As Byte)
        Try
            Dim filepath As String = GetFilePath(doc, page)

            File.WriteAllBytes(filepath, data)

            AddFileToList(filepath)

        Catch ex As Exception
            MsgBox("Error in method AddPage: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' CC "EP", DocNo "1", KD "A" and page 3 give ImagePath\EP1A_3, with no extension; writing the
    ''' same page again overwrites that file.
    ''' </summary>
    Private Shared Function GetFilePath(ByVal doc As Document, ByVal page As Integer) As String
        Return ImagePath & "\" & doc.CC & doc.DocNo & doc.KD & "_" & page.ToString
    End Function

    Private Shared ReadOnly Property ImagePath() As String
        Get
            ' Fetched once and cached; an empty result is fetched again on the next access.
            If meImagePath.Length = 0 Then
                Dim tmpDir As New INavOptions.TempDirectory
                meImagePath = tmpDir.ImageDirectory
            End If
            Return meImagePath
        End Get
    End Property

    Private Shared Sub AddFileToList(ByVal f As String)

        ' Trimming comes before the add, so up to MAX_FILE_COUNT + 1 paths stay tracked: at 10000
        ' nothing is removed, and the add then makes 10001.
        DeleteFiles()

        meFileIndex += 1

        meFileList.Add(meFileIndex, f)

    End Sub

    Private Shared Sub DeleteFiles()
        Try

            Dim DeleteCount As Integer = meFileList.Count - MAX_FILE_COUNT

            If DeleteCount > 0 Then
                Dim idx As Integer = GetFirstIndex()

                While DeleteCount > 0 And idx > -1

                    DeleteCount -= 1

                    DeleteFile(meFileList(idx))

                    meFileList.Remove(idx)
                    idx = GetFirstIndex()

                End While
            End If

        Catch ex As Exception
            MsgBox("Error in method DeleteFiles: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Shared Sub DeleteFile(ByVal f As String)
        Try
            If IO.File.Exists(f) Then
                IO.File.Delete(f)
            End If

        Catch ex As Exception
            MsgBox("Error in method DeleteFile: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Returns -1 when the list is empty.
    ''' </summary>
    Private Shared Function GetFirstIndex() As Integer
        GetFirstIndex = -1

        For Each key As Integer In meFileList.Keys
            If key < GetFirstIndex Or GetFirstIndex = -1 Then GetFirstIndex = key
        Next

    End Function

End Class
