''' <summary>
''' Values read from the licence file (company, serial, major, minor, expiry, modules ...), filled
''' by the start-up licence check.
''' </summary>
Public Class clsGlobalProperties
    Public Shared LicenceFileValues As New Dictionary(Of String, String)

    ''' <summary>
    ''' The ways a conductor tension can be given, as the tension object (APICommon) reads them.
    ''' </summary>
    Public ReadOnly Property Tensiontypes As String()
        Get
            Return APICommon.clsTensionObject.TensionTypes
        End Get
    End Property
End Class
