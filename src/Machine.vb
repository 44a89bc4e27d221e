''' <summary>
''' Decides whether a local or remote Windows machine is portable by reading the chassis type codes
''' that WMI reports for each system enclosure. The enclosures and their codes are walked in the
''' order WMI returns them. The first code with a fixed verdict ends the search, and codes without a
''' verdict are skipped.
''' </summary>
Public Class Machine

    Public Shared Function IsLaptop(Optional ByVal remoteMachine As String = "") As Boolean
        ' Runtime errors inside this function are skipped rather than raised to the caller.
        On Error Resume Next
        Dim result As Boolean = False
        Dim objWMIService As Object
        ' An empty name uses the local machine "."; otherwise the name is placed into the WMI
        ' moniker path.
        If remoteMachine = "" Then
            objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\.\root\cimv2")
        Else
            objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & remoteMachine & "\root\cimv2")
        End If
        Dim colItems As Object = objWMIService.ExecQuery("Select * from Win32_SystemEnclosure")
        For Each objItem In colItems
            Dim intValue As Integer
            Dim strValue As String
            ' The array bounds are read from the object itself. For example, codes {2, 10} pass
            ' over 2 ("Unknown") and return True on 10.
            For i As Integer = LBound(objItem.ChassisTypes) To UBound(objItem.ChassisTypes)
                strValue = ""
                intValue = objItem.ChassisTypes(i)
                ' Codes 8, 9, 10, 12, 14 and 21 return True. Codes 3, 4, 6, 7, 15 and 23 return
                ' False. Every other code only sets the label and moves on to the next entry.
                Select Case intValue
                    Case 1
                        strValue = "Other"
                    Case 2
                        strValue = "Unknown"
                    Case 3
                        strValue = "Desktop"
                        Return False
                    Case 4
                        strValue = "Low Profile Desktop"
                        Return False
                    Case 5
                        strValue = "Pizza Box"
                    Case 6
                        strValue = "Mini Tower"
                        Return False
                    Case 7
                        strValue = "Tower"
                        Return False
                    Case 8
                        strValue = "Portable"
                        Return True
                    Case 9
                        strValue = "Laptop"
                        Return True
                    Case 10
                        strValue = "Notebook"
                        Return True
                    Case 11
                        strValue = "Handheld"
                    Case 12
                        strValue = "Docking Station"
                        Return True
                    Case 13
                        strValue = "All-in-One"
                    Case 14
                        strValue = "Sub-Notebook"
                        Return True
                    Case 15
                        strValue = "Space Saving"
                        Return False
                    Case 16
                        strValue = "Lunch Box"
                    Case 17
                        strValue = "Main System Chassis"
                    Case 18
                        strValue = "Expansion Chassis"
                    Case 19
                        strValue = "Sub-Chassis"
                    Case 20
                        strValue = "Bus Expansion Chassis"
                    Case 21
                        strValue = "Peripheral Chassis"
                        Return True
                    Case 22
                        strValue = "Storage Chassis"
                    Case 23
                        strValue = "Rack Mount Chassis"
                        Return False
                    Case 24
                        strValue = "Sealed-Case PC"
                    Case Else
                        strValue = "Unknown"
                End Select
            Next
        Next
        ' Reached only when no enclosure reports a decisive code, so the answer defaults to False.
        Return result
    End Function

End Class
