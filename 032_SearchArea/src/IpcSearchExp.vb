' Wraps a fixed string as an ISearchExpr that reports case-insensitive matching, no whole-word
' marking and not being from the user's query.
Option Strict On
Imports SipTextSearch

Public Class IpcSearchExp
    Implements ISearchExpr

    ''' <summary>
    ''' Set only in the constructor, so Expression returns the same string for the object's whole
    ''' lifetime.
    ''' </summary>
    Private mExp As String

    Public Sub New(inExp As String)
        ' Stored as given, with no check, so Nothing or an empty string passes through unchanged.
        mExp = inExp
    End Sub

    Public ReadOnly Property CaseSensitive As Boolean Implements ISearchExpr.CaseSensitive
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Expression As String Implements ISearchExpr.Expression
        Get
            Return Me.mExp
        End Get
    End Property

    Public ReadOnly Property MarkWholeWord As Boolean Implements ISearchExpr.MarkWholeWord
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' False: an IPC expression is not a term of the user's search query.
    ''' </summary>
    Public ReadOnly Property IsFromSearch As Boolean Implements ISearchExpr.IsFromSearch
        Get
            Return False
        End Get
    End Property
End Class
