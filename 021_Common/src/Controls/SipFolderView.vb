' Shows one folder's contents in a grid as icon-and-name rows: a ".." entry first, then
' subfolders, then files. ShowFolderContent rebuilds itemList with sequential integer Ids, and
' each row is keyed by its item's Id so the click handlers can map a row back to its item. A
' single click raises the focus events and a double click raises the selection events. Selecting a
' folder, including "..", lists that folder's contents in place. InitView must run before clicks
' are handled, because it creates itemList.
Option Strict On

Imports Common.FileSystem
Imports System.Windows.Forms
Namespace Controls
	Public Class SipFolderView
		Inherits SipExtendedView


		Public Event FileFocused(ByVal file As Common.FileSystem.SipFile)
		Public Event FolderFocused(ByVal folder As Common.FileSystem.SipFolder)
		Public Event FileSystemItemFocused(ByVal item As Common.FileSystem.SipFileSystemItem)

		Public Event FileSelected(ByVal file As Common.FileSystem.SipFile)
		Public Event FolderSelected(ByVal folder As Common.FileSystem.SipFolder)
		Public Event FileSystemItemSelected(ByVal item As Common.FileSystem.SipFileSystemItem)


		Public Event ItemAdded(ByVal row As SipViewRow, ByVal fileSystemItem As Common.FileSystem.SipFileSystemItem)

		Private meActiveFolder As SipFolder
		''' <summary>
		''' Keyed by item Id, from 0 to Count-1 in insertion order; it is Nothing until a folder has
		''' been shown.
		''' </summary>
		Private itemList As Hashtable


#Region " Contructors "
		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal folder As String)
			MyBase.New()
		End Sub
#End Region

		Public Overrides Sub Init()
			MyBase.Init()

		End Sub

		Public Sub InitView(ByVal folder As String)
			meActiveFolder = New SipFolder(folder)
			InitView(meActiveFolder)
		End Sub

		Public Sub InitView(ByVal folder As SipFolder)
			' A Nothing folder leaves the columns, rows and active folder unchanged.
			If Not folder Is Nothing Then
				InitList()
				ShowFolderContent(folder)
			End If
		End Sub

		Private Sub InitList()
			Columns.Clear()
			Dim col1 As New DataGridViewImageColumn()
			col1.Name = "colImg"
			col1.Width = 25
			col1.HeaderText = ""

			Columns.Clear()

			Columns.Add(col1)
			' Columns.Add returns the new column's index, so ResizeColumn gets 1, the name column.
			Me.ResizeColumn = Columns.Add("colName", "Name")
		End Sub

		Private Sub ShowFolderContent(ByVal folder As SipFolder)
			meActiveFolder = folder
			itemList = New Hashtable

			' The call order fixes the Ids: for example ".." gets 0, two subfolders get 1 and 2,
			' and a file gets 3.
			AddBackFolder(itemList)
			AddFolder(itemList)
			AddFiles(itemList)
			AddItemsToList(itemList)
		End Sub

		Private Sub AddItemsToList(ByVal itemList As Hashtable)
			Dim objItem As SipFileSystemItem
			Dim row(1) As Object
			Me.Rows.Clear()
			' Walks Ids in order and depends on them being contiguous; ItemAdded lets listeners
			' adjust each new row.
			For i As Integer = 0 To itemList.Count - 1
				objItem = DirectCast(itemList.Item(i), SipFileSystemItem)
				row(0) = objItem.Icon
				row(1) = objItem.Name
				Me.Rows.Add(objItem.Id, row)
				RaiseEvent ItemAdded(Me.Rows(objItem.Id), objItem)
			Next
		End Sub

		Private Sub AddBackFolder(ByRef itemList As Hashtable)
			Try
				If meActiveFolder Is Nothing Then Exit Sub
				' The rename to ".." applies to this new object or to its parent, never to
				' meActiveFolder; at a root, where Parent is Nothing, ".." redisplays the same
				' folder.
				Dim folder As New SipFolder(meActiveFolder.FullPath)
				Dim parentFolder As SipFolder = DirectCast(folder.Parent, SipFolder)
				If parentFolder Is Nothing Then
					folder.Name = ".."
					AddToItemList(itemList, folder)
				Else
					parentFolder.Name = ".."
					AddToItemList(itemList, parentFolder)
				End If
			Catch ex As Exception
				' On failure the listing simply has no ".." entry.
				Common.Diagnostics.ErrorReporting.ReportError(ex)
			End Try
		End Sub

		Private Sub AddFolder(ByRef itemList As Hashtable)
			Dim folder As SipFolder

			Dim folders() As SipFolder = meActiveFolder.GetDirectories
			For Each folder In folders
				AddToItemList(itemList, folder)
			Next
		End Sub

		Private Sub AddFiles(ByRef itemList As Hashtable)
			Dim file As SipFile

			Dim files() As SipFile = meActiveFolder.GetFiles
			For Each file In files
				AddToItemList(itemList, file)
			Next
		End Sub

		Private Sub AddToItemList(ByRef itemList As Hashtable, ByVal inItem As SipFileSystemItem)
			' Using the count before insertion as the Id keeps Ids unique and gap-free within one
			' listing.
			Dim index As Integer = itemList.Count
			inItem.Id = index
			itemList.Add(index, inItem)
		End Sub


		Public Shared ReadOnly Property StandartPath() As String
			Get
				Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
			End Get
		End Property


		Protected Overrides Sub OnCellClick(ByVal e As DataGridViewCellEventArgs)
			MyBase.OnCellClick(e)
			' RowIndex is -1 for header clicks, which have no item.
			If e.RowIndex > -1 Then
				OnFileSystemItemFocused(DirectCast(itemList.Item(Convert.ToInt32(Me.Rows.ItemByIndex(e.RowIndex).Key)), SipFileSystemItem))
			End If
		End Sub

		Protected Overrides Sub OnCellDoubleClick(ByVal e As DataGridViewCellEventArgs)
			MyBase.OnCellDoubleClick(e)
			If e.RowIndex > -1 Then
				OnFileSystemItemSelected(DirectCast(itemList.Item(Convert.ToInt32(Me.Rows.ItemByIndex(e.RowIndex).Key)), SipFileSystemItem))
			End If
		End Sub

		Protected Sub OnFileSystemItemSelected(ByVal item As Common.FileSystem.SipFileSystemItem)
			RaiseEvent FileSystemItemSelected(item)
			' The general event is raised first, then the file or folder event; any other item
			' type raises only the general one.
			If TypeOf item Is SipFile Then
				OnFileSelected(DirectCast(item, Common.FileSystem.SipFile))
			ElseIf TypeOf item Is SipFolder Then
				OnFolderSelected(DirectCast(item, Common.FileSystem.SipFolder))
			End If
		End Sub

		Protected Sub OnFolderSelected(ByVal folder As Common.FileSystem.SipFolder)
			RaiseEvent FolderSelected(folder)
			' FolderSelected fires before the list is rebuilt, so handlers still see the old
			' ActiveFolder.
			ShowFolderContent(folder)
		End Sub

		Protected Sub OnFileSelected(ByVal file As Common.FileSystem.SipFile)
			RaiseEvent FileSelected(file)
		End Sub

		Protected Sub OnFileSystemItemFocused(ByVal item As Common.FileSystem.SipFileSystemItem)
			RaiseEvent FileSystemItemFocused(item)
			If TypeOf item Is SipFile Then
				OnFileFocused(DirectCast(item, Common.FileSystem.SipFile))
			ElseIf TypeOf item Is SipFolder Then
				OnFolderFocused(DirectCast(item, Common.FileSystem.SipFolder))
			End If
		End Sub

		Protected Sub OnFolderFocused(ByVal folder As Common.FileSystem.SipFolder)
			RaiseEvent FolderFocused(folder)
		End Sub

		Protected Sub OnFileFocused(ByVal file As Common.FileSystem.SipFile)
			RaiseEvent FileFocused(file)
		End Sub

		Public Function Contains(ByVal inFileName As String) As Boolean
			Dim result As Boolean = False
			Dim files() As SipFile = meActiveFolder.GetFiles
			For Each file As SipFile In files
				' The match ignores case and checks files only, not subfolders; it re-reads the
				' folder instead of itemList, so it sees files added since the last listing.
				If file.Name.ToLower.Equals(inFileName.ToLower) Then
					result = True
					Exit For
				End If
			Next
			Return result
		End Function

		Public Property ActiveFolder() As SipFolder
			Get
				Return meActiveFolder
			End Get
			Set(ByVal value As SipFolder)
				' Until the base class sets initDone, assigned folders are ignored.
				If initDone Then
					InitView(value)
				End If
			End Set
		End Property

	End Class
End Namespace
