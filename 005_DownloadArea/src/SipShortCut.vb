' Writes Internet Shortcut (.url) text files into a temporary directory and wraps their paths in a
' FileDrop DataObject for drag-and-drop or clipboard use. GetMultipleLinkData calls CreateLink
' once per item, and CreateLink delegates to CreateShortCutU. Only files that were written
' successfully end up in the drop list.
#Region "Imports"

Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports INavOptions
Imports VelneZa.XMLDB

#End Region ' Imports

Public Class SipShortCut

#Region "Definitions"

  Public Enum LinkType
    internet = 2
  End Enum

  Structure SipShortCutItem
    Dim name As String
    Dim destination As String
  End Structure

#End Region 'Definitions

#Region "Public Functions"

  Public Shared Function GetMultipleLinkData(ByVal items As SipShortCutItem()) As DataObject
    Dim tmpStr As New TempDirectory
    Dim fileCol As New System.Collections.ArrayList
    Dim linkName As String = ""
    Dim namesStr As String = ""
    For i = 0 To items.Length - 1
      linkName = tmpStr.Directory & "\" & items(i).name
      namesStr &= items(i).name & "  " & items(i).destination & Environment.NewLine
      ' linkName is passed ByRef, so the collected path already carries the ".url" suffix added by
      ' CreateShortCutU.
      If CreateLink(linkName, items(i).destination, LinkType.internet) Then
        fileCol.Add(linkName)
      End If
    Next
    ' The array is sized from the successful writes; with none, an upper bound of -1 gives an
    ' empty array.
    Dim fileStr(fileCol.Count - 1) As String
    For i = 0 To fileCol.Count - 1
      fileStr(i) = fileCol(i).ToString
    Next
    Return New DataObject(DataFormats.FileDrop, fileStr)
  End Function

  ''' <summary>
  ''' retVal starts False, so CreateShortCutU runs on every call and its result is returned.
  ''' </summary>
  Public Shared Function CreateLink(ByRef linkPath As String, ByVal linkDestination As String, ByVal lnkTpe As LinkType) As Boolean
    Dim retVal As Boolean = False
    If Not retVal Then
      If CreateShortCutU(linkPath, linkDestination) Then
        retVal = True
      Else
        retVal = False
      End If
    End If

    Return retVal
  End Function


  Public Shared Function CreateShortCutU(ByRef linkPath As String, ByVal linkDestination As String) As Boolean
    Try
      ' The check is case-sensitive, so "x.URL" becomes "x.URL.url".
      If Not Right(linkPath, 4).Equals(".url") Then
        linkPath = linkPath & ".url"
      End If
      Dim urlStr As String = "[InternetShortcut]" & Environment.NewLine
      urlStr &= "URL=" & linkDestination & Environment.NewLine
      ' An existing file at that path is overwritten.
      File.WriteAllText(linkPath, urlStr)
      Return True
    Catch ex As Exception
      ' Any write error is shown in a critical message box and reported as False rather than
      ' thrown.
      MsgBox("Error in function CreateShortCutU " & ex.Message, MsgBoxStyle.Critical)
      Return False
    End Try
  End Function

#End Region 'Public Functions

End Class
