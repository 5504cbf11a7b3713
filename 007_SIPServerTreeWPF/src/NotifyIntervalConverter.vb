' Turns a NotifyInterval value into its localised display text for WPF bindings, looking the text
' up in LocalisationDb by index. Conversion works in one direction only.
Imports System.Globalization
Imports System.Windows.Data
Imports VelneZa
Imports LngSelect

Public Class NotifyIntervalConverter
    Implements IValueConverter

    Public Function Convert(valueObj As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim value = DirectCast(valueObj, NotifyInterval)
        ' Minutes, Day and Week each map to their own text entry, and any other value yields an
        ' empty string. valueObj must be a NotifyInterval, or DirectCast throws.
        If value = NotifyInterval.Minutes Then
            Return LocalisationDb.GetLng(2224)
        ElseIf value = NotifyInterval.Week Then
            Return LocalisationDb.GetLng(2226)
        ElseIf value = NotifyInterval.Day Then
            Return LocalisationDb.GetLng(2225)
        Else
            Return ""
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
