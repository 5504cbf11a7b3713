' Turns a string into a usable file name by replacing / * ? " < > | with underscores. Backslashes
' and colons are kept, so a full path with drive and folders survives the call.
Namespace BELTETO.TextHighlighting
Public Class FileTools
    Public Shared Function CleanFilename(ByVal fileName As String) As String
        Dim retVal As String = fileName
        retVal = retVal.Replace("/"c, "_"c)
        retVal = retVal.Replace("*"c, "_"c)
        retVal = retVal.Replace("?"c, "_"c)
        retVal = retVal.Replace(""""c, "_"c)
        retVal = retVal.Replace("<"c, "_"c)
        retVal = retVal.Replace(">"c, "_"c)
        retVal = retVal.Replace("|"c, "_"c)
        Return retVal
    End Function
End Class
End Namespace
