''' <summary>
''' What the three Visual Basic windows share: Clear Output, Info and Close, and the message when
''' no plugged-in device has the sub-devices they look for.
''' </summary>
Public Class WindowTests

    <Theory>
    <InlineData("009", "btnSingleRead", "01 Read from Test Board")>
    <InlineData("010", "btnSingleRead", "01 Read from Test Board")>
    <InlineData("011", "btnWriteData", "01 Write to Test Board")>
    Public Sub ClearInfoAndCloseWork(window As String, button As String, firstLine As String)
        ' Clear Output must empty the text box entirely, and a read or write afterwards must still
        ' work.
        Using driver As New FormDriver(window, FormDriver.Plugged & FormDriver.Subdevices)
            driver.Click(button)
            Assert.Equal("", driver.Click("btnClearHwInfo"))
            Assert.Contains(firstLine, driver.Click(button))
            Assert.Equal("AboutBox1", driver.ClickInfo().Name)
            driver.Get(Of Button)("btnClose").PerformClick()
            Application.DoEvents()
            Assert.True(driver.Form.IsDisposed)
            Dim devices As Integer
            ' After the window has closed, the device count query is expected to return a nonzero
            ' code.
            Assert.NotEqual(0, Meilhaus.ME_iDS.meIDS.meQueryNumberDevices(devices))
        End Using
    End Sub

    <Theory>
    <InlineData("009", "btnSingleRead", "No AI sub-devices found in system.")>
    <InlineData("010", "btnSingleRead", "No FI subdevices found in system.")>
    <InlineData("011", "btnWriteData", "No Frequency-Out subdevices found.")>
    Public Sub WithoutTheirSubdevicesOnAPluggedInDeviceTheButtonsStayDisabled(window As String, button As String, message As String)
        ' The plugged device gets only one sub-device, of a type none of the windows lists, while
        ' the unplugged device carries all of them, so no usable sub-device is found and the
        ' buttons stay disabled.
        Using driver As New FormDriver(window, FormDriver.Plugged & "subdevice 0x180006 0x190003 1 0" & vbLf & FormDriver.Unplugged & FormDriver.Subdevices)
            Assert.EndsWith("Device 1 not plugged in" & vbLf & message & vbLf, driver.Output)
            Assert.False(driver.Get(Of Button)(button).Enabled)
            Assert.False(driver.Get(Of Button)("btnResetSubdev").Enabled)
        End Using
    End Sub

End Class
