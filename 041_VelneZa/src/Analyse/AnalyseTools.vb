Namespace Analyse
    Public Class AnalyseTools
        ''' <summary>
        ''' Appends a new row to a DateType table in the XML manager and sets exactly one of its
        ''' five date flags from dteType, clearing the other four; for example, AnalyseDate.Priority
        ''' leaves only IsPrio True. The manager is passed ByRef but never reassigned, so the
        ''' caller's reference is unchanged.
        ''' </summary>
        Public Shared Sub SetXmlDate(ByRef x As Common.Data.XML.Manager, ByVal dteType As AnalyseDate)
            x.AddTable(SqlBuilder.DbTable.DateType)
            x.AddNew()

            ' A dteType that matches none of the five branches still adds the row but sets no
            ' flag, so the flags keep whatever values the manager gives a new row.
            If dteType = AnalyseDate.Filed Then
                x.ValBool(SqlBuilder.Field.DateType.IsFiled) = True
                x.ValBool(SqlBuilder.Field.DateType.IsPubDat) = False
                x.ValBool(SqlBuilder.Field.DateType.IsGranted) = False
                x.ValBool(SqlBuilder.Field.DateType.IsPrio) = False
                x.ValBool(SqlBuilder.Field.DateType.IsFirstPubdat) = False
            ElseIf dteType = AnalyseDate.Granted Then
                x.ValBool(SqlBuilder.Field.DateType.IsFiled) = False
                x.ValBool(SqlBuilder.Field.DateType.IsPubDat) = False
                x.ValBool(SqlBuilder.Field.DateType.IsGranted) = True
                x.ValBool(SqlBuilder.Field.DateType.IsPrio) = False
                x.ValBool(SqlBuilder.Field.DateType.IsFirstPubdat) = False
            ElseIf dteType = AnalyseDate.Priority Then
                x.ValBool(SqlBuilder.Field.DateType.IsFiled) = False
                x.ValBool(SqlBuilder.Field.DateType.IsPubDat) = False
                x.ValBool(SqlBuilder.Field.DateType.IsGranted) = False
                x.ValBool(SqlBuilder.Field.DateType.IsPrio) = True
                x.ValBool(SqlBuilder.Field.DateType.IsFirstPubdat) = False
            ElseIf dteType = AnalyseDate.Published Then
                x.ValBool(SqlBuilder.Field.DateType.IsFiled) = False
                x.ValBool(SqlBuilder.Field.DateType.IsPubDat) = True
                x.ValBool(SqlBuilder.Field.DateType.IsGranted) = False
                x.ValBool(SqlBuilder.Field.DateType.IsPrio) = False
                x.ValBool(SqlBuilder.Field.DateType.IsFirstPubdat) = False
            ElseIf dteType = AnalyseDate.FirstPublished Then
                x.ValBool(SqlBuilder.Field.DateType.IsFiled) = False
                x.ValBool(SqlBuilder.Field.DateType.IsPubDat) = False
                x.ValBool(SqlBuilder.Field.DateType.IsGranted) = False
                x.ValBool(SqlBuilder.Field.DateType.IsPrio) = False
                x.ValBool(SqlBuilder.Field.DateType.IsFirstPubdat) = True
            End If
        End Sub
    End Class
End Namespace
