' Turns a TaskStatusOption into its localized label for display, with one resource string for each
' of three options and an empty string for any other value. The conversion is one way only, and
' ConvertBack throws.
Imports VelneZa.Tasks

Namespace Tasks
Public Class TaskStatOptConverter
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' The value must be a boxed TaskStatusOption; a boxed value of any other type makes
        ' DirectCast throw InvalidCastException.
        Dim taskStatOpt As TaskStatusOption = DirectCast(value, TaskStatusOption)

        If taskStatOpt = TaskStatusOption.AllUser Then Return LngSelect.My.Resources.strings.allUsers
        If taskStatOpt = TaskStatusOption.AnyUser Then Return LngSelect.My.Resources.strings.anyUser
        If taskStatOpt = TaskStatusOption.AnyUserAllProject Then Return LngSelect.My.Resources.strings.anyUserAllOrganisationUnit

        Return ""
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class
End Namespace
