''' <summary>
''' Opens the analog input window on a plugged and an unplugged device with the same sub-devices,
''' and checks three things: only the plugged device's AI sub-device is listed, a single read
''' converts the channel voltage in whichever range is chosen, and a reset reaches the device.
''' </summary>
Public Class SingleReadAnalogTests

    <Fact>
    Public Sub ReadsTheChannelVoltageInTheChosenRange()
        Using driver As New FormDriver("009", FormDriver.Plugged & FormDriver.Subdevices & FormDriver.Unplugged & FormDriver.Subdevices)
            Assert.Contains("Library version: 2.1.0.0" & vbLf & "Maindriver version: 2.1.0.3" & vbLf & vbLf & "Number of devices found: 2" & vbLf, driver.Output)
            Assert.Contains("Device 1 not plugged in" & vbLf & "Number of AI sub-devices found: 1" & vbLf &
                            "Test Board,  Device 0,  Subdevice 0,  Type: ME_TYPE_AI,  Channels: 2,  Ranges: 2" & vbLf, driver.Output)
            Dim ranges As ComboBox = driver.Get(Of ComboBox)("coBoxRange")
            Assert.Equal(2, driver.Get(Of ComboBox)("coBoxChannel").Items.Count)
            Assert.Equal(String.Format("Range 1: {0:0.000} V ... {1:0.000} V", 0, 10), ranges.Items(1))
            driver.Get(Of ComboBox)("coBoxChannel").SelectedIndex = 1
            ' Channel 1 is given 2.5 V; over -10 to 10 V with 65535 steps, 12.5/20 × 65535 =
            ' 40959.375 gives 40959, and over 0 to 10 V, 2.5/10 × 65535 = 16383.75 gives 16384.
            Assert.EndsWith("01 Read from Test Board,  Device: 0,  Subdevice: 0,  Channel: 1,  Digital value: 40959,  Physical value: " &
                            String.Format("{0:0.000}", 2.5) & " V" & vbLf, driver.Click("btnSingleRead"))
            ranges.SelectedIndex = 1
            Assert.EndsWith("02 Read from Test Board,  Device: 0,  Subdevice: 0,  Channel: 1,  Digital value: 16384,  Physical value: " &
                            String.Format("{0:0.000}", 2.5) & " V" & vbLf, driver.Click("btnSingleRead"))
            Assert.EndsWith("Reset Device 0, Subdevice 0" & vbLf, driver.Click("btnResetSubdev"))
            Assert.Equal("reset device 0 subdevice 0" & vbLf, driver.Log)
        End Using
    End Sub

End Class
