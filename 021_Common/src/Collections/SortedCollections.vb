' Takes a sequence, sorts a copy of it once by one named field or property read through
' reflection, and then walks the copy with a cursor. SortedListOf(Of T) and SortedObjectList work
' the same way, except for the element type. Each copies its input into its own array and sorts it
' with a private comparer that reads the member from every element. First, Next, Previous and Last
' move one shared cursor and return the element under it, or Nothing when the cursor is outside
' the array.
Imports System
Imports System.Collections.Generic
Imports System.Linq

Namespace Collections
    Public MustInherit Class SortedListOf
        ''' <summary>
        ''' Each value equals a BindingFlags member, so the comparer can cast it directly to choose
        ''' between reading a field and reading a property.
        ''' </summary>
        Public Enum AttributeType
            field = System.Reflection.BindingFlags.GetField
            prop = System.Reflection.BindingFlags.GetProperty
        End Enum
    End Class

    Public Class SortedListOf(Of T)
        Private mComparer As ObjectComparer = Nothing
        Private mObjectList() As T = {}
        ''' <summary>
        ''' Starts at -1, before the first element, so calling Next before First returns index 0.
        ''' </summary>
        Private mActPos As Long = -1


        Public Sub New(inObjToSort() As T, inAttributeName As String, inAttributeType As SortedListOf.AttributeType)
            mComparer = New ObjectComparer(inAttributeName, inAttributeType)
            Me.Init(inObjToSort)
        End Sub

        ''' <summary>
        ''' Sorting the array built by ToArray leaves the caller's array in its original order.
        ''' Array.Sort is not stable, so elements with equal keys can come out in any order.
        ''' </summary>
        Private Sub Init(inObjToSort() As T)
            Dim outList As New List(Of T)
            For Each vObject As Object In inObjToSort
                outList.Add(vObject)
            Next
            mObjectList = outList.ToArray
            Array.Sort(mObjectList, mComparer)
        End Sub


        Public ReadOnly Property Count As Long
            Get
                Return mObjectList.Count
            End Get
        End Property

        Public Function First() As T
            mActPos = 0
            Return Me.GetObjectFromIdx(mActPos)
        End Function

        ''' <summary>
        ''' The cursor is not clamped. With 3 items, Last sets it to 2, and Next moves it to 3 and
        ''' returns Nothing. Previous then moves it back to 2, so Next does not need to be undone
        ''' twice.
        ''' </summary>
        Public Function [Next]() As T
            mActPos += 1
            Return Me.GetObjectFromIdx(mActPos)
        End Function

        Public Function Previous() As T
            mActPos -= 1
            Return Me.GetObjectFromIdx(mActPos)
        End Function

        Public Function Last() As T
            mActPos = mObjectList.Count - 1
            Return Me.GetObjectFromIdx(mActPos)
        End Function

        Private Function GetObjectFromIdx(idx As Long) As T
            ' Only indexes 0 to Count-1 are read. For a value-type T, Nothing becomes the default
            ' value, so a stored default cannot be told apart from running off the end.
            If (idx > -1) And (idx < mObjectList.Count) Then
                Return mObjectList(idx)
            Else
                Return Nothing
            End If
        End Function

        Private Class ObjectComparer
            Inherits Comparer(Of Object)

            Private meAttributeName As String
            Private meAttributeType As SortedListOf.AttributeType

            Public Sub New(inAttributeName As String, inAttributeType As SortedListOf.AttributeType)
                meAttributeName = inAttributeName
                meAttributeType = inAttributeType
            End Sub

            ''' <summary>
            ''' Comparison is late-bound on the key's own CompareTo. Both keys must therefore be
            ''' comparable with each other, and a Nothing element or a Nothing key makes the sort
            ''' throw.
            ''' </summary>
            Public Overrides Function Compare(x As Object, y As Object) As Integer
                Return Me.GetValue(x).CompareTo(Me.GetValue(y))
            End Function

            Private Function GetValue(inObj As Object) As Object
                Return inObj.GetType.InvokeMember(meAttributeName, CType(meAttributeType, System.Reflection.BindingFlags), Nothing, inObj, Nothing)
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Untyped counterpart of SortedListOf(Of T). It accepts any object that For Each can iterate
    ''' at run time and has its own AttributeType enum.
    ''' </summary>
    Public Class SortedObjectList
        Private mComparer As ObjectComparer = Nothing
        Private mObjectList() As Object = {}
        Private mActPos As Long = -1

        Public Enum AttributeType
            field = System.Reflection.BindingFlags.GetField
            prop = System.Reflection.BindingFlags.GetProperty
        End Enum

        Public Sub New(inObjToSort As Object, inAttributeName As String, inAttributeType As AttributeType)
            mComparer = New ObjectComparer(inAttributeName, inAttributeType)
            Me.Init(inObjToSort)
        End Sub

        Private Sub Init(inObjToSort As Object)
            Dim outList As New List(Of Object)
            Dim vObject As Object
            For Each vObject In inObjToSort
                outList.Add(vObject)
            Next
            mObjectList = outList.ToArray
            Array.Sort(mObjectList, mComparer)
        End Sub


        Public ReadOnly Property Count As Long
            Get
                Return mObjectList.Count
            End Get
        End Property

        Public Function First() As Object
            mActPos = 0
            Return Me.GetObjectFromIdx(mActPos)
        End Function

        Public Function [Next]() As Object
            mActPos += 1
            Return Me.GetObjectFromIdx(mActPos)
        End Function

        Public Function Previous() As Object
            mActPos -= 1
            Return Me.GetObjectFromIdx(mActPos)
        End Function

        Public Function Last() As Object
            ' On an empty list this sets the cursor to -1 and returns Nothing.
            mActPos = mObjectList.Count - 1
            Return Me.GetObjectFromIdx(mActPos)
        End Function

        Private Function GetObjectFromIdx(idx As Long) As Object
            If (idx > -1) And (idx < mObjectList.Count) Then
                Return mObjectList(idx)
            Else
                Return Nothing
            End If
        End Function

        Private Class ObjectComparer
            Inherits Comparer(Of Object)

            Private meAttributeName As String
            Private meAttributeType As AttributeType

            Public Sub New(inAttributeName As String, inAttributeType As AttributeType)
                meAttributeName = inAttributeName
                meAttributeType = inAttributeType
            End Sub

            Public Overrides Function Compare(x As Object, y As Object) As Integer
                Return Me.GetValue(x).CompareTo(Me.GetValue(y))
            End Function

            Private Function GetValue(inObj As Object) As Object
                Return inObj.GetType.InvokeMember(meAttributeName, CType(meAttributeType, Reflection.BindingFlags), Nothing, inObj, Nothing)
            End Function
        End Class
    End Class
End Namespace
