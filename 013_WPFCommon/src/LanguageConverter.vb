' Reads the binding's converter parameter as a 64-bit number and returns what
' LngSelect.LocalisationDb.GetLng gives for it. The bound value is ignored, and conversion runs
' one way only.
Imports System.Globalization
Imports System.Windows.Data

Namespace WPFCommon
    Public Class LanguageConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object _
            Implements IValueConverter.Convert
            ' The parameter must be set and must parse as a whole number, such as "42". Otherwise
            ' ToString or Parse throws.
            Dim _par As Int64 = Int64.Parse(parameter.ToString)
            Return LngSelect.LocalisationDb.GetLng(_par)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As _
            Object Implements IValueConverter.ConvertBack
            Throw New NotSupportedException("This method should never be called")
        End Function
    End Class
End Namespace
