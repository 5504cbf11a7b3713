Imports System.Globalization
Imports System.Windows.Data

Namespace Projects
''' <summary>
''' A width less the ConverterParameter (0 when none), never below 0: the room left beside a
''' control of that width.
''' </summary>
Public Class ParamWidthConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim width As Double = System.Convert.ToDouble(value, CultureInfo.InvariantCulture)
        Dim less As Double = If(parameter Is Nothing, 0, System.Convert.ToDouble(parameter, CultureInfo.InvariantCulture))
        Return Math.Max(0, width - less)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
