' Declares indexed value access and the positions used for inserting nodes.
Option Explicit On 
Option Strict On

Public Interface IGetValue
    Function GetValue(ByVal idx As Integer) As Object
End Interface

Public Enum InsertPos
    into
    after
    before
    parent = 4
End Enum
