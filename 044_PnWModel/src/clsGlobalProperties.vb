''' <summary>
''' Values read from the licence file (company, serial, major, minor, expiry, modules ...), filled
''' by the start-up licence check.
''' </summary>
Public Class clsGlobalProperties
    Public Shared LicenceFileValues As New Dictionary(Of String, String)
End Class
