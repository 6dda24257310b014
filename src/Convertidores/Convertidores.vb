' Supplies WPF binding converters. Two turn a numeric value into a Boolean against a fixed
' threshold, one reports whether a sequence has any items, and one turns a byte array into a
' frozen bitmap and back. Each converter keeps no state, so one instance can serve any number of
' bindings. Only the image converter does work in ConvertBack; the others hand the value back
' unchanged.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media.Imaging
Imports System.IO

Namespace Convertidores
Public Class ExistenLineasConverter
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' The value must be a sequence of reference-type items so it can be viewed as
        ' IEnumerable(Of Object). Count then walks the sequence to decide whether any line exists.
        Dim lineas As IEnumerable(Of Object) = value
        Return (lineas.Count > 0)
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return value
    End Function
End Class


Public Class MenorCeroConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' Late-bound comparison that is True for anything below 30: 29 gives True and 30 gives
        ' False.
        Return (value < 30)
    End Function
    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return value
    End Function
End Class

Public Class deduccionesMayorCero
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' True only for values strictly above zero, so 0 and negative values give False.
        Return (value > 0)
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return value
    End Function
End Class


Public Class ImagenConverter
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Try
            If value Is Nothing Then Return Nothing
            Dim ImagenBase As Byte() = value

            Dim ms As New MemoryStream(ImagenBase)
            Dim bi0 As New BitmapImage()
            bi0.BeginInit()

            bi0.StreamSource = ms
            ' OnLoad makes EndInit read the whole stream into the bitmap, which lets the stream be
            ' closed below without losing the image. Freeze then makes the bitmap immutable and
            ' usable from other threads.
            bi0.CacheOption = BitmapCacheOption.OnLoad
            bi0.EndInit()
            bi0.Freeze()
            ms.Close()
            ms.Dispose()
            Return (bi0)
        Catch ex As Exception
            ' Bytes that cannot be decoded yield no image rather than a binding error.
            Return Nothing
        End Try
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Try
            If value Is Nothing Then Return Nothing
            Dim bi0 As BitmapImage = value
            ' This relies on the bitmap having been built from a MemoryStream, as Convert does.
            ' Any failure is rethrown with the original exception kept as the inner exception.
            Dim ms As MemoryStream = bi0.StreamSource
            Return ms.ToArray

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
End Class

End Namespace
