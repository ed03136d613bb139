''' <summary>
''' Checks the frequency output window: writing times as ticks and reading them back, how the write
''' mode sets the write flags, and which sub-device lets the port be chosen in a configuration. It
''' also checks how a time that is no number, or that the device refuses, is reported. The device
''' log shows exactly which calls reached the device.
''' </summary>
Public Class SingleWriteFrequencyTests

    <Fact>
    Public Sub WritesTicksOfTheTimesAndReadsThemBack()
        Using driver As New FormDriver("011", FormDriver.Plugged & FormDriver.Subdevices & FormDriver.Unplugged & FormDriver.Subdevices)
            Assert.Contains("Device 1 not plugged in" & vbLf & "Number of Frequency-Out subdevices found: 2" & vbLf &
                            "Test Board,  Device 0,  Subdevice 2,  Type: ME_TYPE_FO,  Channels: 2" & vbLf &
                            "Test Board,  Device 0,  Subdevice 3,  Type: ME_TYPE_FO,  Channels: 1" & vbLf, driver.Output)
            driver.Get(Of ComboBox)("coBoxChannel").SelectedIndex = 1
            driver.Get(Of TextBox)("txtBoxTotalTime").Text = 0.5.ToString()
            ' With a timer base of 1000000, 0.5 s is 500000 ticks and 2 Hz, and 0.2000004 s is
            ' 200000.4 ticks, which comes out as 200000; the output then shows 0.2 s, the time
            ' those ticks stand for.
            driver.Get(Of TextBox)("txtBoxFirstPhase").Text = 0.2000004.ToString()
            Assert.EndsWith("01 Write to Test Board,  Device: 0,  Subdevice: 2,  Channel: 1" & vbLf &
                            String.Format("  Total time: {0} sec, frequency: 2 Hz,  Ticks: 500000", 0.5) & vbLf &
                            String.Format("  First phase time: {0} sec,  Ticks: 200000", 0.2) & vbLf, driver.Click("btnWriteData"))
            ' The total is written before the first phase, and only the first-phase write carries
            ' flag 0x800.
            Assert.Equal("write device 0 subdevice 2 channel 1 total ticks 500000 flags 0x0" & vbLf &
                         "write device 0 subdevice 2 channel 1 first phase ticks 200000 flags 0x800" & vbLf, driver.Log)
            Assert.EndsWith("02 Read from Test Board,  Device: 0,  Subdevice: 2,  Channel: 1" & vbLf & "  Ticks total: 500000" & vbLf &
                            "  Ticks first phase: 200000" & vbLf, driver.Click("btnReadData"))
            Assert.EndsWith("Reset Device 0, Subdevice 2" & vbLf, driver.Click("btnResetSubdev"))
            Assert.EndsWith("reset device 0 subdevice 2" & vbLf, driver.Log)
            ' After the reset both tick counts read back as 0.
            Assert.EndsWith("  Ticks total: 0" & vbLf & "  Ticks first phase: 0" & vbLf, driver.Click("btnReadData"))
            ' The write mode, not the FO configuration, sets the synchronous write flags.
            driver.Get(Of RadioButton)("rBtnWriteModeSynchronous").Checked = True
            driver.Click("btnWriteData")
            Assert.EndsWith("total ticks 500000 flags 0x610" & vbLf & "write device 0 subdevice 2 channel 1 first phase ticks 200000 flags 0x810" & vbLf, driver.Log)
        End Using
    End Sub

    <Fact>
    Public Sub SetConfigTakesThePortChoiceOnlyFromASubdeviceThatCanSetIt()
        Using driver As New FormDriver("011", FormDriver.Plugged & FormDriver.Subdevices)
            Dim ports As ComboBox = driver.Get(Of ComboBox)("coBoxPortConfiguration")
            Assert.True(ports.Enabled)
            ports.SelectedIndex = 2
            driver.Get(Of RadioButton)("rBtnSynchronousOutput").Checked = True
            Assert.EndsWith("Set Config" & vbLf & "Config: Device 0, Subdevice 2, Channel 0, Synchronous output" & vbLf, driver.Click("btnSetConfig"))
            driver.Get(Of ComboBox)("coBoxSubDevs").SelectedIndex = 1
            Assert.False(ports.Enabled)
            driver.Get(Of RadioButton)("rBtnImmediateOutput").Checked = True
            Assert.EndsWith("Config: Device 0, Subdevice 3, Channel 0, Immediate output" & vbLf, driver.Click("btnSetConfig"))
            ' The second configuration logs a different port code although the port list, now
            ' disabled, still holds index 2, so the port for sub-device 3 does not come from that
            ' list.
            Assert.Equal("config device 0 subdevice 2 channel 0 port 0x1E0004 output 0x70002" & vbLf &
                         "config device 0 subdevice 3 channel 0 port 0x1E0002 output 0x70001" & vbLf, driver.Log)
        End Using
    End Sub

    <Fact>
    Public Sub WriteShowsTimesThatAreNoNumberOrThatTheDeviceRefuses()
        Using driver As New FormDriver("011", FormDriver.Plugged & FormDriver.Subdevices)
            Dim message As String = Nothing
            Try
                ' The parse message is taken from Double.Parse itself so the expected text fits
                ' the current culture.
                Double.Parse("abc")
            Catch e As FormatException
                message = e.Message
            End Try
            driver.Get(Of TextBox)("txtBoxTotalTime").Text = "abc"
            Assert.EndsWith("Write Data" & vbLf & "Error: " & message, driver.Click("btnWriteData"))
            driver.Get(Of TextBox)("txtBoxTotalTime").Text = "-1"
            Assert.EndsWith("Write Data" & vbLf & "Error: 6" & vbLf & "ErrorMessage: Invalid value" & vbLf, driver.Click("btnWriteData"))
            ' The log stays empty, so neither the text that is no number nor -1, which is answered
            ' with error 6, was written to the device.
            Assert.Equal("", driver.Log)
        End Using
    End Sub

End Class
