''' <summary>
''' Syntax Prüfung der benutzer query.
''' </summary>
Public Class SipQueryParser

    ''' <summary>
    ''' Prüft die benutzereingabe auf gültigeds format.
    ''' </summary>
    ''' <param name="errPos">Indes des fehlers</param>
    ''' <param name="errDsc">Fehlerbeschreibung</param>
    Public Shared Function CheckSyntax(ByVal queryIn As String, ByRef errPos As Long, ByRef errDsc As String) As Boolean
        ' A parser exception is reported and the query counted as valid, so a parser failure
        ' never blocks a search. errPos is narrowed to Integer; a larger value overflows and
        ' ends up in the same catch.
        Try
            Dim Pars As SipTextSearch.QueryParsing = New SipTextSearch.QueryParsing()
            Dim iPos As Integer = errPos
            CheckSyntax = Pars.Parse(queryIn, iPos, errDsc)
            errPos = iPos
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            CheckSyntax = True
        End Try
    End Function


End Class
