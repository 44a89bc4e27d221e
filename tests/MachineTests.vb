' The chassis file is named by a process-wide environment variable, so these tests stay in one class.
Public Class MachineTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own empty temporary file, which Dispose deletes.
    ''' </summary>
    Private ReadOnly chassisFile As String = IO.Path.GetTempFileName()

    Private Sub SetChassisType(ByVal chassisType As Integer)
        IO.File.WriteAllText(chassisFile, chassisType & vbLf)
        Environment.SetEnvironmentVariable("DMI_CHASSIS_TYPE", chassisFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("DMI_CHASSIS_TYPE", Nothing)
        IO.File.Delete(chassisFile)
    End Sub

    <Fact>
    Public Sub IsLaptopFollowsTheChassisTypeOfThisMachine()
        SetChassisType(10)
        Assert.True(Machine.IsLaptop())
        SetChassisType(3)
        Assert.False(Machine.IsLaptop())
    End Sub

    <Fact>
    Public Sub IsLaptopReadsThisMachineByItsName()
        SetChassisType(9)
        Assert.True(Machine.IsLaptop(Environment.MachineName))
    End Sub

    <Fact>
    Public Sub IsLaptopIsFalseForAMachineThatCannotBeReached()
        SetChassisType(9)
        Assert.False(Machine.IsLaptop("no-such-host"))
    End Sub

End Class
