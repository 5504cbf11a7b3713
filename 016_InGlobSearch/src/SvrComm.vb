' Passes request XML to VelneZa.SimpleInterface.ExecuteProcess and turns the outcome into a
' Boolean, a status code or the reply string. The shared ExecuteSearchAction6 sends to the
' jLinkSbox server object and is the only method SearchManager6 calls. The instance methods send
' to the Search server object instead. Every method catches exceptions, passes them to ReportError
' and returns its failure value, so callers never see a throw. No state is kept between calls.
Imports Common.Diagnostics

Public Class SvrComm

    Public Shared Function ExecuteSearchAction6(ByVal xmlStr As String, ByRef resStr As String) As Boolean
        Try
            Return VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.jLinkSbox, xmlStr, resStr)
        Catch ex As Exception
            ReportError(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 on success and -1 on failure or exception; the reply reaches the caller only
    ''' through resStr.
    ''' </summary>
    Public Function UploadSearch(ByVal xmlStr As String, ByRef resStr As String) As Long
        Try
            If VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.Search, xmlStr, resStr) Then
                Return 0
            End If
            Return -1
        Catch ex As Exception
            ReportError(ex)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Declares no return type, so it returns Object; an empty string stands both for failure and
    ''' for an empty reply.
    ''' </summary>
    Public Function GetSearch(ByVal xmlStr As String)
        Dim resStr As String = ""
        Try
            If VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.Search, xmlStr, resStr) Then
                Return resStr
            End If
            Return ""
        Catch ex As Exception
            ReportError(ex)
            Return ""
        End Try
    End Function

    Public Function RenameSearch(ByVal xmlStr As String)
        Dim resStr As String = ""
        Try
            If VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.Search, xmlStr, resStr) Then
                Return resStr
            End If
            Return ""
        Catch ex As Exception
            ReportError(ex)
            Return ""
        End Try
    End Function

    Public Function DeleteSearch(ByVal xmlStr As String, ByRef resStr As String) As Boolean
        Try
            If VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.Search, xmlStr, resStr) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ReportError(ex)
            Return False
        End Try
    End Function
    Public Function GetUsrPms(ByVal xmlStr As String)
        Dim resStr As String = ""
        Try
            If VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.Search, xmlStr, resStr) Then
                Return resStr
            End If
            Return ""
        Catch ex As Exception
            ReportError(ex)
            Return ""
        End Try
    End Function

End Class
