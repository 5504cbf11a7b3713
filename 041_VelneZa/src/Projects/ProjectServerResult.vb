' Pairs a result code with a list of task strings, which starts empty.
Namespace Projects


    Public Class ProjectServerResult
        Private _result As ResultEnum
        Private _tasks As List(Of String)

        Public ReadOnly Property Result() As ResultEnum
            Get
                Return _result
            End Get
        End Property

        Public ReadOnly Property Tasks() As List(Of String)
            Get
                Return _tasks
            End Get
        End Property

        Public Enum ResultEnum As Long
            Okay = 0
            ''' <summary>
            ''' Zero means success and one means error; the constructor does not check the range.
            ''' </summary>
            Err = 1
        End Enum

        Public Sub New(ByVal inResult As Long)
            ' The Long argument is converted implicitly to ResultEnum, so any number is stored,
            ' including ones with no named member.
            _result = inResult
            _tasks = New List(Of String)
        End Sub

    End Class


End Namespace
