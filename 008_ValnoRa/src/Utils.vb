' Reads the passphrase from app settings, preferring OGP_PASSPHRASE, then OGI_PASSPHRASE, then the
' caller's defaultValue. A setting that is missing or empty is skipped, and an empty string is
' returned when none of them is set.
Imports System.Configuration

Public Class Utils

    Public Shared Function GetPassPhrase(Optional ByVal defaultValue As String = "") As String
        Dim result As String
        Dim ogpPassPhrase As String = ConfigurationManager.AppSettings("OGP_PASSPHRASE")
        If Not String.IsNullOrEmpty(ogpPassPhrase) Then
            result = ogpPassPhrase
        Else
            Dim ogiPassPhrase As String = ConfigurationManager.AppSettings("OGI_PASSPHRASE")
            If Not String.IsNullOrEmpty(ogiPassPhrase) Then
                result = ogiPassPhrase
            ElseIf Not String.IsNullOrEmpty(defaultValue) Then
                result = defaultValue
            Else
                result = ""
            End If
        End If
        Return result
    End Function

End Class
