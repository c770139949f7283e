Imports Microsoft
Imports Microsoft.Win32
Imports System.IO
Public Class Settings
    Shared regPath As String = "Software\Fi2Express"
    Private Shared _licpath As String = Nothing
    ''' <summary>
    ''' Only a path that passed the licence check is kept; otherwise every read consults the current
    ''' user's registry, falling back to fi2express.lic in the working directory.
    ''' </summary>
    Shared Property LicensePath() As String
        Get
            If _licpath Is Nothing Then
                Dim rkey As RegistryKey = Registry.CurrentUser.OpenSubKey(regPath)
                If rkey IsNot Nothing Then
                    Dim dir = rkey.GetValue("LicenseDirectory")
                    Dim name = rkey.GetValue("LicenseName")
                    If (Not String.IsNullOrEmpty(dir)) And (Not String.IsNullOrEmpty(name)) Then
                        Return Path.Combine(dir, name)
                    End If
                End If
                Return Path.Combine(Directory.GetCurrentDirectory, "fi2express.lic")
            Else
                Return _licpath
            End If
        End Get
        Set(ByVal value As String)
            ' Stored before the check runs, and cleared again if the check fails.
            _licpath = value
            If Not IBLicenseProvider.ValidateLicens() Then
                _licpath = Nothing
            End If
        End Set
    End Property
End Class
