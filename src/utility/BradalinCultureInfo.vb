' Wraps a CultureInfo created from a culture name. It keeps the name as given for later use and
' returns the culture's display name from ToString.
Imports System
Imports System.Globalization

Namespace utility
Public Class BradalinCultureInfo
    Private _culture As CultureInfo
    Private _cultureString As String

    Public Sub New(ByVal uCultureString As String)
        ' The CultureInfo constructor throws for a name the system does not recognise, so no
        ' instance is created in that case.
        _culture = New CultureInfo(uCultureString)
        _cultureString = uCultureString
    End Sub

    Public Overrides Function ToString() As String
        Return _culture.DisplayName
    End Function

    Public Function getCulture() As CultureInfo
        Return _culture
    End Function

    Public Function getCultureString() As String
        Return _cultureString
    End Function
End Class
End Namespace
