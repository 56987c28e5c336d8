''' <summary>
''' The licence-type checks under the names the start-up (clsStartup) and the activation window (Activation)
''' call. The machine binding itself is licencing's (licencing.clsLicence and its serial readers).
''' </summary>
Public Module modTypeChecks
    ''' <summary>
    ''' The licence type (option misc/licencetype), set by the start-up before the activation code
    ''' is checked.
    ''' </summary>
    Public LicenceTypeValue As Short

    ''' <summary>
    ''' The activation code of this machine: the volume serial of the fixed drive whose root is
    ''' DriveRoot (e.g. "C:\"), or "" where there is none.
    ''' </summary>
    Public Function GetCodeFromHardDrive(DriveRoot As String) As String
        Return licencing.modGetSerials.GetVolNumber(DriveRoot)
    End Function

    ''' <summary>
    ''' True when the licence's activation code fits this machine for the licence type.
    ''' </summary>
    Public Function CheckLicenceByType(ActivationCode As String) As Boolean
        Return New licencing.clsLicence().ValidLicence(ActivationCode)
    End Function

    ''' <summary>
    ''' The licence.dat on the first removable drive that holds one (licence types 1 and 7), or ""
    ''' when no such drive is there.
    ''' </summary>
    Public Function USBLicence() As String
        For Each Di As IO.DriveInfo In IO.DriveInfo.GetDrives()
            If Di.DriveType = IO.DriveType.Removable AndAlso IO.File.Exists(Di.Name & "licence.dat") Then Return Di.Name & "licence.dat"
        Next
        Return ""
    End Function
End Module
