' Converts a SegmentPermissionType into its display text for WPF bindings, in one direction only.
Imports System.Globalization
Imports System.Windows.Data
Imports VelneZa

Namespace Projects
    Public Class FolderPermissionStringConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            ' DirectCast requires the value to be a boxed SegmentPermissionType; any other value
            ' makes it throw InvalidCastException.
            Select Case DirectCast(value, SegmentPermissionType)
                Case SegmentPermissionType.Admin
                    Return "Admin"
                Case SegmentPermissionType.Assign
                    Return "Assign"
                Case SegmentPermissionType.None
                    Return "None"
                Case SegmentPermissionType.Read
                    Return "Read"
                Case SegmentPermissionType.Super
                    Return "Super"
                Case SegmentPermissionType.Write
                    Return "Write"
                ' Values outside the six listed members show as an empty string.
                Case Else
                    Return ""
            End Select
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' Converting back always throws, so bindings that use this converter must not write
            ' values back to their source.
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
