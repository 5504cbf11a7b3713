' Reads classification item records one after another from a binary file into IPCItem objects
' supplied by the caller. The constructor opens the file for shared reading. A caller then loops
' on ReadValuesStream until it returns False, and can use Position and Length to report progress.
' Reset rewinds to the first record and Close releases the file. Each record carries two presence
' bitmasks, so only the fields that were written take up space, and absent fields get the "-" and
' -1 placeholders that IPCItem treats as unset.
Option Strict On

Imports System.IO

Public Class FileIPCDataReader
    Private m_fs As FileStream
    Private m_br As BinaryReader
    
    Public Sub New(ByVal ipcfile As String)
        ' The message box does not stop construction; if the path is missing, opening the
        ' FileStream on the next line throws FileNotFoundException.
        If Not File.Exists(ipcfile) Then MsgBox("file not found: " + ipcfile, MsgBoxStyle.Critical, "FileIPCDataReader")
        m_fs = New FileStream(ipcfile, FileMode.Open, FileAccess.Read, FileShare.Read)
        ' The UTF8 encoding decides how ReadString decodes Text and every optional string field,
        ' so the file must have been written with the same encoding.
        m_br = New BinaryReader(m_fs, System.Text.Encoding.UTF8)
    End Sub

    Public Sub Reset()
        ' Rewinding to byte 0 lets the same reader scan all records again, for example for a
        ' second search over the file.
        m_fs.Seek(0, SeekOrigin.Begin)
    End Sub

    ''' <summary>
    ''' Where the next record starts and the file's size, both in bytes, for progress reports.
    ''' </summary>
    Public ReadOnly Property Position() As Long
        Get
            Return m_fs.Position
        End Get
    End Property

    Public ReadOnly Property Length() As Long
        Get
            Return m_fs.Length
        End Get
    End Property

    Public Sub Close()
        m_br.Close()
    End Sub

    Public Function ReadValuesStream(ByVal itm As IPCItem) As Boolean
        ' Only the position is checked, so a file that ends partway through a record makes the
        ' BinaryReader calls throw EndOfStreamException instead of returning False.
        If m_fs.Position < m_fs.Length Then
            ReadValuesFromStream(itm)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Record layout in order: Int32 Id, Int32 ParId, length-prefixed Text, Type byte, ChildTypes
    ''' byte, two flag bytes, the optional parts C1–C15 that are flagged, Int16 Level, Int16 child
    ''' count, then that many Int32 child ids.
    ''' </summary>
    Private Sub ReadValuesFromStream(ByVal itm As IPCItem)
        itm.Id = m_br.ReadInt32
        itm.ParId = m_br.ReadInt32
        itm.Text = m_br.ReadString
        itm.Type = CType(m_br.ReadByte, IPCItemType)
        itm.ChildTypes = CType(m_br.ReadByte, IPCItemType)
        ' Bits 1 to 128 of fieldsSet flag C1–C8 and bits 1 to 64 of fieldsSet2 flag C9–C15, and
        ' the fields are read in that order. For example, fieldsSet = 7 (1+2+4) reads C1 as a
        ' string, C2 as an Int16 and C3 as a string, and marks C4–C8 unset.
        Dim fieldsSet As Byte = m_br.ReadByte
        Dim fieldsSet2 As Byte = m_br.ReadByte

        If (fieldsSet And 1) = 1 Then
            itm.C1 = m_br.ReadString
        Else
            itm.C1 = "-"
        End If

        If (fieldsSet And 2) = 2 Then
            itm.C2 = m_br.ReadInt16
        Else
            itm.C2 = -1
        End If

        If (fieldsSet And 4) = 4 Then
            itm.C3 = m_br.ReadString
        Else
            itm.C3 = "-"
        End If

        If (fieldsSet And 8) = 8 Then
            itm.C4 = m_br.ReadInt16
        Else
            itm.C4 = -1
        End If

        If (fieldsSet And 16) = 16 Then
            itm.C5 = m_br.ReadString
        Else
            itm.C5 = "-"
        End If

        If (fieldsSet And 32) = 32 Then
            itm.C6 = m_br.ReadString
        Else
            itm.C6 = "-"
        End If

        If (fieldsSet And 64) = 64 Then
            itm.C7 = m_br.ReadInt16
        Else
            itm.C7 = -1
        End If

        If (fieldsSet And 128) = 128 Then
            itm.C8 = m_br.ReadString
        Else
            itm.C8 = "-"
        End If

        If (fieldsSet2 And 1) = 1 Then
            itm.C9 = m_br.ReadInt16
        Else
            itm.C9 = -1
        End If

        If (fieldsSet2 And 2) = 2 Then
            itm.C10 = m_br.ReadString
        Else
            itm.C10 = "-"
        End If

        If (fieldsSet2 And 4) = 4 Then
            itm.C11 = m_br.ReadInt16
        Else
            itm.C11 = -1
        End If

        If (fieldsSet2 And 8) = 8 Then
            itm.C12 = m_br.ReadString
        Else
            itm.C12 = "-"
        End If

        If (fieldsSet2 And 16) = 16 Then
            itm.C13 = m_br.ReadInt16
        Else
            itm.C13 = -1
        End If

        If (fieldsSet2 And 32) = 32 Then
            itm.C14 = m_br.ReadString
        Else
            itm.C14 = "-"
        End If

        If (fieldsSet2 And 64) = 64 Then
            itm.C15 = m_br.ReadString
        Else
            itm.C15 = "-"
        End If

        ' Level and the child count always follow the optional fields, whatever the flags say.
        itm.Level = m_br.ReadInt16
        Dim children As Int16 = m_br.ReadInt16
        ' The list is cleared first because the same IPCItem may be passed for each record; a
        ' child count of zero or less adds nothing.
        itm.ChildList.Clear()
        For i As Integer = 1 To children
            itm.ChildList.Add(m_br.ReadInt32)
        Next
    End Sub
End Class
