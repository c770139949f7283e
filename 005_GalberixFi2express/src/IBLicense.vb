<Serializable()> _
Public Class IBLicense

    Public Application As String = Nothing
    Public Customer As String = Nothing
    Public SerialNumber As String = Nothing
    ''' <summary>
    ''' Defaults to yesterday, so an object whose date is never set carries a past date.
    ''' </summary>
    Public ValidUntil As DateTime = Today.AddDays(-1)

End Class
