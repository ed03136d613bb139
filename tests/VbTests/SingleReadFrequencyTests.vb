''' <summary>
''' Checks the frequency input window: a read of channel 0 turns the described signal into ticks,
''' frequency and duty cycle, and a read of a channel without a signal ends in a timeout error after
''' the chosen wait. In both cases the controls stay usable afterwards.
''' </summary>
Public Class SingleReadFrequencyTests

    <Fact>
    Public Sub ReadsPeriodAndFirstPhaseOfTheInputSignal()
        Using driver As New FormDriver("010", FormDriver.Plugged & FormDriver.Subdevices & FormDriver.Unplugged & FormDriver.Subdevices)
            Assert.Contains("Device 1 not plugged in" & vbLf & "Number of FI subdevices found: 1" & vbLf &
                            "Test Board,  Device 0,  Subdevice 1,  Type: ME_TYPE_FI,  Channels: 2" & vbLf, driver.Output)
            ' Channel 0's signal has a 0.001 s period and a 0.00025 s first phase; with a timer
            ' base of 1000000 these are 1000 and 250 ticks, 1000 Hz and 25%.
            Assert.EndsWith("01 Read from Test Board,  Device: 0,  Subdevice: 1,  Channel: 0" &
                            String.Format("  Ticks total: 1000,  Seconds: {0},  Hz: 1000,  Ticks 1st phase: 250,  Seconds: {1},  Duty Cycle: 25%", 0.001, 0.00025) &
                            vbLf, driver.Click("btnSingleRead"))
            Assert.True(driver.Get(Of Button)("btnSingleRead").Enabled)
            Assert.EndsWith("Reset Device 0, Subdevice 1" & vbLf, driver.Click("btnResetSubdev"))
            Assert.Equal("reset device 0 subdevice 1" & vbLf, driver.Log)
        End Using
    End Sub

    <Fact>
    Public Sub AChannelWithoutInputSignalTimesOut()
        Using driver As New FormDriver("010", FormDriver.Plugged & FormDriver.Subdevices)
            driver.Get(Of ComboBox)("coBoxChannel").SelectedIndex = 1
            driver.Get(Of NumericUpDown)("numUpDownTimeout").Value = 300
            Dim clock As Stopwatch = Stopwatch.StartNew()
            Assert.EndsWith("Error: 11" & vbLf & "ErrorMessage: Timeout: no input signal" & vbLf, driver.Click("btnSingleRead"))
            ' The read must last at least the 300 ms timeout set above; the upper bound only
            ' guards against a hang.
            Assert.InRange(clock.ElapsedMilliseconds, 300, 10000)
            Assert.True(driver.Get(Of Button)("btnSingleRead").Enabled)
            Assert.True(driver.Get(Of ComboBox)("coBoxChannel").Enabled)
        End Using
    End Sub

End Class
