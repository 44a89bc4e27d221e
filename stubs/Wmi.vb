' Stand-in for WMI (the winmgmts: moniker of GetObject), which a machine without Windows lacks.
' It serves this machine alone ("." or its own name); any other host fails as real WMI does for a
' machine it cannot reach. Its one class, Win32_SystemEnclosure, takes ChassisTypes from the SMBIOS
' chassis type that Linux publishes: the file that the environment variable DMI_CHASSIS_TYPE names,
' else /sys/class/dmi/id/chassis_type (numbers separated by white space).
Friend Module Wmi

    Friend Function GetObject(ByVal pathName As String) As Object
        Dim host As String = pathName.Substring(pathName.IndexOf("\\") + 2).Split("\"c)(0)
        If host <> "." AndAlso Not String.Equals(host, Environment.MachineName, StringComparison.OrdinalIgnoreCase) Then
            Throw New System.Runtime.InteropServices.COMException("The RPC server is unavailable.", &H800706BA)
        End If
        Return New SWbemServices
    End Function

End Module

Friend Class SWbemServices

    Public Function ExecQuery(ByVal query As String) As Object
        Return New Win32_SystemEnclosure() {New Win32_SystemEnclosure}
    End Function

End Class

Friend Class Win32_SystemEnclosure

    Public ReadOnly ChassisTypes As Integer() = Array.ConvertAll(IO.File.ReadAllText(If(Environment.GetEnvironmentVariable("DMI_CHASSIS_TYPE"), "/sys/class/dmi/id/chassis_type")).Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries), AddressOf Integer.Parse)

End Class
