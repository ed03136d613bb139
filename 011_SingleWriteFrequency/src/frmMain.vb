' Opens the ME-iDS driver, finds every frequency-output subdevice on the plugged-in devices, and
' lets the user configure a channel, write a total period and a first-phase time, and read both
' back as ticks. Startup fills the port-configuration list, then opens the driver, then enumerates
' devices and subdevices. Each subdevice found is added to subdeviceList and to coBoxSubDevs
' together, so one combo index selects the matching list entry. Choosing a subdevice refills the
' channel combo, and the configure, write, read and reset handlers all act on the current
' subdevice and channel selection. openErrSuccess records whether the driver is open, so it is
' closed once, either when no subdevice is found or when the form closes.
Imports Meilhaus.ME_iDS
Imports System.Text

Namespace Single_Write_Frequency
Public Class frmMain

#Region "local data"
    ''' <summary>
    ''' Holds the meOpen result, where 0 means the driver is open. It goes back to ME_IDS_NOTOPENED
    ''' when the driver is closed, and CloseMEiDSDriver checks it so meClose runs at most once per
    ''' open.
    ''' </summary>
    Dim openErrSuccess As Integer = ME_IDS_NOTOPENED
    ''' <summary>
    ''' Running counter shared by the read and write log entries. It is reset to zero when the info
    ''' box is cleared.
    ''' </summary>
    Dim lineNumber As Integer
    ''' <summary>
    ''' Kept in step with coBoxSubDevs.Items by adding and clearing both together, because handlers
    ''' index this list with coBoxSubDevs.SelectedIndex.
    ''' </summary>
    Dim subdeviceList As New List(Of FoSubdevice)
#End Region

#Region "Event processing"
    ''' <summary>
    ''' The first-phase default is formatted with the current culture, so the later Double.Parse
    ''' reads it back under the same rules. The port list is filled before the driver opens, so
    ''' GetSingleConfigParam always finds a selected item.
    ''' </summary>
    Private Sub frmMain_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        txtBoxFirstPhase.Text = String.Format("{0:G}", 0.2)
        FillPortConfiguration()
        OpenMEiDSDriver()
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        CloseMEiDSDriver()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

#Region "open, display and close ME-iDS system"
    ''' <summary>
    ''' On success it logs the library and main-driver versions, counts devices and enumerates their
    ''' subdevices. Only DllNotFoundException is caught. When it occurs, openErrSuccess stays
    ''' not-opened and no subdevice is listed.
    ''' </summary>
    Private Sub OpenMEiDSDriver()
        Dim numOfDevices As Integer
        Try
            textBoxInfo.AppendText("Opening Maindriver..." + Environment.NewLine)
            openErrSuccess = meIDS.meOpen(0)
            If openErrSuccess = 0 Then
                DisplayVersionLibrary()
                DisplayVersionMainDriver()
                textBoxInfo.AppendText(Environment.NewLine)
                meIDS.meQueryNumberDevices(numOfDevices)
                textBoxInfo.AppendText("Number of devices found: " + numOfDevices.ToString() + Environment.NewLine)
                ' With a count of zero the device loop is skipped, and DisplaySubdevices then
                ' takes its "none found" branch.
                GetFoSubdevices(numOfDevices)
            Else
                DisplayErrorMessage("meOpen - Error: ", openErrSuccess)
            End If
        Catch ex As DllNotFoundException
            textBoxInfo.AppendText("The ME-iDS is not properly installed." + Environment.NewLine)
            textBoxInfo.AppendText(ex.Message + Environment.NewLine)
        End Try
    End Sub

    ''' <summary>
    ''' A device is searched only when its info query returns 0 and the plugged value equals
    ''' &amp;H1B0001. Any other result is logged as not plugged in. DisplaySubdevices runs even when
    ''' nothing was searched.
    ''' </summary>
    Private Sub GetFoSubdevices(ByVal numDevices As Integer)
        Dim plugged As Integer
        Dim err As Integer
        If openErrSuccess = 0 AndAlso numDevices > 0 Then
            textBoxInfo.AppendText("Retrieving subdevices of type ME_TYPE_FO (Frequency-Out)..." + Environment.NewLine)
            For idxDevice As Integer = 0 To numDevices - 1
                err = GetDevicePlugged(idxDevice, plugged)
                If err = 0 AndAlso plugged = &H1B0001 Then
                    GetSubdevicesByType(idxDevice, &H180009)
                Else
                    textBoxInfo.AppendText("Device " + idxDevice.ToString() + " not plugged in" + Environment.NewLine)
                End If
            Next
        End If
        DisplaySubdevices()
    End Sub

    ''' <summary>
    ''' The device name is read once into a 64-character buffer and shared by every subdevice found
    ''' on that device. The loop asks the driver for the next subdevice of the requested type,
    ''' starting at idxSubdev. For example, with 4 subdevices and a match at 1, the next search
    ''' starts at 2. A match at 3 makes idxSubdev 4, which ends the loop.
    ''' </summary>
    Private Sub GetSubdevicesByType(ByVal idxDevice As Integer, ByVal subdeviceType As Integer)
        Dim err As Integer
        Dim numOfSubdev As Integer

        Dim idxSubdev As Integer
        Dim idxFound As Integer

        err = meIDS.meQueryNumberSubdevices(idxDevice, numOfSubdev)

        If err = 0 Then
            Dim deviceName As New Text.StringBuilder(64)

            meIDS.meQueryNameDevice(idxDevice, deviceName, 64)

            idxSubdev = 0
            While idxSubdev < numOfSubdev
                ' The type is compared with subtype &H190004. The matching index comes back
                ' through idxFound.
                err = meIDS.meQuerySubdeviceByType(idxDevice, idxSubdev, subdeviceType, &H190004, idxFound)
                If err = 0 Then
                    AddFoSubdevice(deviceName.ToString(), idxDevice, idxFound, subdeviceType)
                    ' The matching subdevice index comes back in idxFound. Restarting one past
                    ' it keeps the same subdevice from being added twice. The first nonzero return
                    ' ends the search for this device.
                    idxSubdev = idxFound + 1
                Else
                    Exit Sub
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Queries the channel count and capability bits, then appends the same subdevice to
    ''' subdeviceList and to the combo in one step, which keeps their indexes aligned. The combo
    ''' text includes the type name from GetSubDevTypeName.
    ''' </summary>
    Private Sub AddFoSubdevice(ByVal deviceName As String, ByVal idxDevice As Integer, ByVal idxSubdevice As Integer, ByVal subdeviceType As Integer)
        Dim numOfChan As Integer
        Dim subdeviceCaps As Integer

        meIDS.meQueryNumberChannels(idxDevice, idxSubdevice, numOfChan)
        meIDS.meQuerySubdeviceCaps(idxDevice, idxSubdevice, subdeviceCaps)

        subdeviceList.Add(New FoSubdevice(deviceName.ToString(), idxDevice, idxSubdevice, numOfChan, subdeviceCaps))
        coBoxSubDevs.Items.Add(deviceName.ToString() & ",  Device " & idxDevice.ToString() & ",  Subdevice " & idxSubdevice.ToString() & ",  Type: " & GetSubDevTypeName(subdeviceType) & ",  Channels: " & numOfChan.ToString())
    End Sub

    ''' <summary>
    ''' Setting SelectedIndex to 0 raises coBoxSubDevs_SelectedIndexChanged, which fills the channel
    ''' combo before the buttons are enabled. When the list is empty the driver is closed here and
    ''' the flag is reset, so FormClosing does not close it a second time.
    ''' </summary>
    Private Sub DisplaySubdevices()
        If coBoxSubDevs.Items.Count > 0 Then
            textBoxInfo.AppendText("Number of Frequency-Out subdevices found: " + coBoxSubDevs.Items.Count.ToString() + Environment.NewLine)
            For idx As Integer = 0 To coBoxSubDevs.Items.Count - 1
                textBoxInfo.AppendText(coBoxSubDevs.Items(idx) & Environment.NewLine)
            Next
            textBoxInfo.AppendText(Environment.NewLine)
            coBoxSubDevs.SelectedIndex = 0
            btnReadData.Enabled = True
            btnResetSubdev.Enabled = True
            btnWriteData.Enabled = True
            btnSetConfig.Enabled = True
        Else
            textBoxInfo.AppendText("No Frequency-Out subdevices found." + Environment.NewLine)
            meIDS.meClose(0)
            openErrSuccess = ME_IDS_NOTOPENED
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless the driver is open. The subdevice list and the combos are cleared
    ''' together, so no stale index can reach subdeviceList.
    ''' </summary>
    Private Sub CloseMEiDSDriver()
        If openErrSuccess = 0 Then
            meIDS.meClose(0)
            openErrSuccess = ME_IDS_NOTOPENED
            btnReadData.Enabled = False
            btnResetSubdev.Enabled = False
            btnSetConfig.Enabled = False

            subdeviceList.Clear()
            coBoxSubDevs.Items.Clear()
            coBoxChannel.Items.Clear()
        End If
    End Sub

#End Region

#Region "Hw Info and Error Messages"
    ''' <summary>
    ''' Prints the numeric code, then the driver's text for that code, read into a 256-character
    ''' buffer.
    ''' </summary>
    Private Sub DisplayErrorMessage(ByVal message As String, ByVal meError As Integer)
        Dim sb As New StringBuilder(256)
        textBoxInfo.AppendText(message + meError.ToString() + Environment.NewLine)
        meIDS.meErrorGetMessage(meError, sb, 256)
        textBoxInfo.AppendText("ErrorMessage: " + sb.ToString() + Environment.NewLine)
    End Sub

    Private Sub DisplayVersionLibrary()
        Dim version As Integer
        meIDS.meQueryVersionLibrary(version)
        textBoxInfo.AppendText("Library version: " + MeVersionToString(version) + Environment.NewLine)
    End Sub

    Private Sub DisplayVersionMainDriver()
        Dim version As Integer
        meIDS.meQueryVersionMainDriver(version)
        textBoxInfo.AppendText("Maindriver version: " + MeVersionToString(version) + Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Only the plugged value is passed back to the caller. The vendor, bus and other fields the
    ''' query fills are discarded.
    ''' </summary>
    Private Function GetDevicePlugged(ByVal idxDevice As Integer, ByRef plugged As Integer) As Integer
        Dim err As Integer
        Dim vendorId As Integer, deviceId As Integer, serialNo As Integer
        Dim busType As Integer, busNo As Integer, devNo As Integer
        Dim funcNo As Integer
        err = meIDS.meQueryInfoDevice(idxDevice, vendorId, deviceId, serialNo, busType, busNo, devNo, funcNo, plugged)
        Return err
    End Function

    Private Function MeVersionToString(ByVal version As Integer) As String
        Dim sb As New StringBuilder
        sb.AppendFormat("{0}.{1}.{2}.{3}", version >> 24, &HFF And version >> 16, &HFF And version >> 8, &HFF And version)
        Return sb.ToString()
    End Function

    Private Sub btnClearHwInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearHwInfo.Click
        textBoxInfo.Clear()
        lineNumber = 0
    End Sub

    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click
        AboutBox1.ShowDialog()
    End Sub
#End Region

#Region "Configure and Write data"
    ''' <summary>
    ''' Configures the selected channel of the selected subdevice. The success line includes the
    ''' output-mode text from GetFoConfigText, which reads the same radio button as GetOutputParam.
    ''' </summary>
    Private Sub btnSetConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetConfig.Click
        Dim foSubdevice As FoSubdevice
        Dim err As Integer
        If coBoxSubDevs.Items.Count > 0 Then
            foSubdevice = subdeviceList(coBoxSubDevs.SelectedIndex)
            textBoxInfo.AppendText(Environment.NewLine + "Set Config" + Environment.NewLine)
            err = ConfigureFoSubdevice(foSubdevice, coBoxChannel.SelectedIndex)
            If err = 0 Then
                textBoxInfo.AppendText("Config: Device " + foSubdevice.deviceIndex.ToString() + ", Subdevice " + foSubdevice.subdevIndex.ToString() + ", Channel " + coBoxChannel.SelectedIndex.ToString() + ", " + GetFoConfigText() + Environment.NewLine)
            Else
                DisplayErrorMessage("meIOSingleConfig - Error: ", err)
            End If
        End If
    End Sub

    Private Function ConfigureFoSubdevice(ByVal foSubdevice As FoSubdevice, ByVal idxChannel As Integer) As Integer
        Dim err As Integer
        Dim singleConfig As Integer
        Dim outputParam As Integer

        singleConfig = GetSingleConfigParam(foSubdevice)
        outputParam = GetOutputParam()

        ' The value from GetSingleConfigParam is the fourth argument and the output mode is the
        ' sixth. Every remaining argument is 0.
        err = meIDS.meIOSingleConfig(foSubdevice.deviceIndex, foSubdevice.subdevIndex, idxChannel, singleConfig, 0, outputParam, 0, 0, 0)
        Return err
    End Function

    ''' <summary>
    ''' Capability bit 16 is the same test that enables coBoxPortConfiguration. With it set, the
    ''' selected port item's value is used. Otherwise the fixed &amp;H1E0002 is sent, which is the
    ''' value of the "High impedance" entry.
    ''' </summary>
    Private Function GetSingleConfigParam(ByVal foSubdevice As FoSubdevice) As Integer
        Dim res As Integer
        If (foSubdevice.subdeviceCaps And 16) = 16 Then
            res = coBoxPortConfiguration.SelectedItem.GetValue()
        Else
            res = &H1E0002
        End If
        Return res
    End Function

    ''' <summary>
    ''' The immediate-output radio button selects &amp;H70001, and any other state selects
    ''' &amp;H70002.
    ''' </summary>
    Private Function GetOutputParam() As Integer
        Dim res As Integer
        If rBtnImmediateOutput.Checked = True Then
            res = &H70001
        Else
            res = &H70002
        End If
        Return res
    End Function

    Private Function GetFoConfigText() As String
        Dim res As String
        If rBtnImmediateOutput.Checked = True Then
            res = rBtnImmediateOutput.Text
        Else
            res = rBtnSynchronousOutput.Text
        End If
        Return res
    End Function

    ''' <summary>
    ''' Reads two values from the selected channel. Flag 1024 fills the total ticks and flag 2048
    ''' fills the first-phase ticks, the same flags the write path puts on those two values. The
    ''' second read runs only if the first succeeds, and a single error report covers whichever one
    ''' failed.
    ''' </summary>
    Private Sub btnReadData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReadData.Click
        Dim foSubdevice As FoSubdevice
        Dim idxChannel As Integer
        Dim err As Integer
        Dim ticks1stPhase As Integer
        Dim ticksTotal As Integer

        If coBoxSubDevs.Items.Count > 0 Then
            foSubdevice = subdeviceList(coBoxSubDevs.SelectedIndex)
            idxChannel = coBoxChannel.SelectedIndex

            textBoxInfo.AppendText(Environment.NewLine + "Read Data" + Environment.NewLine)
            err = ReadSingleValue(foSubdevice, idxChannel, 1024, ticksTotal)
            If err = 0 Then
                err = ReadSingleValue(foSubdevice, idxChannel, 2048, ticks1stPhase)
                If err = 0 Then
                    DisplayReadBackValues(foSubdevice, idxChannel, ticks1stPhase, ticksTotal)
                End If
            End If
            If err <> 0 Then
                DisplayErrorMessage("meIOSingle - Error: ", err)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends one meIOSingle_t entry with direction &amp;HF0001, where WriteTicks uses &amp;HF0002.
    ''' iValue starts at 0, and whatever is in it after the call is copied to value even when err is
    ''' nonzero.
    ''' </summary>
    Private Function ReadSingleValue(ByVal foSubdevice As FoSubdevice, ByVal idxChannel As Integer, ByVal flags As Integer, ByRef value As Integer) As Integer
        Dim err As Integer
        Dim [single](1) As meIDS.meIOSingle_t
        [single](0).iDevice = foSubdevice.deviceIndex
        [single](0).iSubdevice = foSubdevice.subdevIndex
        [single](0).iChannel = idxChannel
        [single](0).iDir = &HF0001
        [single](0).iValue = 0 'Output value
        [single](0).iTimeOut = 0
        [single](0).iFlags = flags
        err = meIDS.meIOSingle([single](0), 1, 0)
        value = [single](0).iValue
        Return err
    End Function

    ''' <summary>
    ''' The counter prints as two digits, so the seventh entry shows as "07".
    ''' </summary>
    Private Sub DisplayReadBackValues(ByVal foSubdevice As FoSubdevice, ByVal idxChannel As Integer, ByVal value1stPhase As Integer, ByVal valueTotal As Integer)
        lineNumber = lineNumber + 1
        textBoxInfo.AppendText(String.Format("{0:00}", lineNumber) + " Read from " + foSubdevice.deviceName + ",  Device: " + foSubdevice.deviceIndex.ToString() + ",  Subdevice: " + foSubdevice.subdevIndex.ToString() + ",  Channel: " + idxChannel.ToString() + Environment.NewLine)
        textBoxInfo.AppendText("  Ticks total: " + valueTotal.ToString() + Environment.NewLine)
        textBoxInfo.AppendText("  Ticks first phase: " + value1stPhase.ToString() + Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Rebuilds the channel combo as 0 to numOfChannels-1 for the new subdevice. It enables the
    ''' port-configuration combo only when capability bit 16 is set, then selects channel 0 when
    ''' there are any channels. Clearing first keeps channels from a previous subdevice out of the
    ''' list.
    ''' </summary>
    Private Sub coBoxSubDevs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles coBoxSubDevs.SelectedIndexChanged
        Dim foSubdevice As FoSubdevice
        Dim idxChan As Integer
        coBoxChannel.Items.Clear()
        If coBoxSubDevs.SelectedIndex >= 0 Then
            foSubdevice = subdeviceList(coBoxSubDevs.SelectedIndex)
            For idxChan = 0 To foSubdevice.numOfChannels - 1
                coBoxChannel.Items.Add(idxChan.ToString())
            Next
            coBoxPortConfiguration.Enabled = (foSubdevice.subdeviceCaps And 16) = 16
        End If
        If coBoxChannel.Items.Count > 0 Then
            coBoxChannel.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Adds the same channel entries as the selection handler, but leaves the existing items in
    ''' place.
    ''' </summary>
    Private Sub FillChannels(ByVal foSubdevice As FoSubdevice)
        For idxChan As Integer = 0 To foSubdevice.numOfChannels - 1
            coBoxChannel.Items.Add(idxChan.ToString())
        Next
        If coBoxChannel.Items.Count > 0 Then
            coBoxChannel.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Each duration is converted to ticks and then written. The total time goes first and the
    ''' first phase second, and each step runs only if the one before it returned 0. Non-numeric
    ''' text makes Double.Parse throw, and the Catch block reports that without calling the driver.
    ''' </summary>
    Private Sub btnWriteData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWriteData.Click
        Dim foSubdevice As FoSubdevice
        Dim idxChannel As Integer
        Dim err As Integer
        Dim secondsFirstPhase As Double
        Dim secondsTotal As Double
        Dim ticksTotal As Integer
        Dim flagsTotalTime As Integer
        Dim ticksFirstPhase As Integer
        Dim flagsFirstPhase As Integer

        If (coBoxSubDevs.SelectedIndex >= 0) Then
            foSubdevice = subdeviceList(coBoxSubDevs.SelectedIndex)
            idxChannel = coBoxChannel.SelectedIndex
            textBoxInfo.AppendText(Environment.NewLine + "Write Data" + Environment.NewLine)
            Try
                secondsFirstPhase = Double.Parse(txtBoxFirstPhase.Text)
                secondsTotal = Double.Parse(txtBoxTotalTime.Text)

                ' The total time is converted against timer &HA0004 and the first phase against
                ' &HA0005, each just before its own write.
                err = ConvertTimeToTicks(foSubdevice, &HA0004, secondsTotal, ticksTotal)
                If err = 0 Then
                    flagsTotalTime = GetFoTotalTimeFlags()
                    err = WriteTicks(foSubdevice, idxChannel, flagsTotalTime, ticksTotal)
                    If err = 0 Then
                        err = ConvertTimeToTicks(foSubdevice, &HA0005, secondsFirstPhase, ticksFirstPhase)
                        If err = 0 Then
                            flagsFirstPhase = GetFoFirstPhaseTimeFlags()
                            err = WriteTicks(foSubdevice, idxChannel, flagsFirstPhase, ticksFirstPhase)
                            If err = 0 Then
                                DisplayTimeValues(foSubdevice, idxChannel, secondsTotal, secondsFirstPhase, ticksTotal, ticksFirstPhase)
                            End If
                        End If
                    End If
                End If
                If err <> 0 Then
                    DisplayErrorMessage("Error: ", err)
                End If
            Catch ex As Exception
                textBoxInfo.AppendText("Error: " + ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Example: with synchronous mode, low start level and software start type all selected, the
    ''' flags are 2048 Or 16 Or 128 Or 256 = 2448.
    ''' </summary>
    Private Function GetFoFirstPhaseTimeFlags() As Integer
        ' Every first-phase write carries 2048. Start level and start type add 128 and 256 only in
        ' synchronous write mode. In direct write mode those radio buttons are ignored.
        Dim flags As Integer = 2048

        If rBtnWriteModeSynchronous.Checked = True Then
            flags = flags Or 16
            If rBtnStartLevelLow.Checked = True Then
                flags = flags Or 128
            End If
            If rBtnStarttypeSoft.Checked = True Then
                flags = flags Or 256
            End If
        End If
        Return flags
    End Function

    ''' <summary>
    ''' Example: in synchronous mode the result is 16 Or 1024 Or 512 = 1552.
    ''' </summary>
    Private Function GetFoTotalTimeFlags() As Integer
        ' In direct write mode the total-time write carries no flags. Synchronous write mode adds
        ' 16, 1024 and 512.
        Dim flags As Integer = 0
        If rBtnWriteModeSynchronous.Checked = True Then
            flags = flags Or 16
            flags = flags Or 1024 Or 512
        End If
        Return flags
    End Function

    ''' <summary>
    ''' Only the low tick word is returned to the caller, and ticksHigh is dropped. The last
    ''' argument is passed as 0.
    ''' </summary>
    Private Function ConvertTimeToTicks(ByVal foSubdevice As FoSubdevice, ByVal timer As Integer, ByRef secondsAchived As Double, ByRef ticks As Integer) As Integer
        Dim err As Integer
        Dim ticksHigh As Integer
        err = meIDS.meIOSingleTimeToTicks(foSubdevice.deviceIndex, foSubdevice.subdevIndex, timer, secondsAchived, ticks, ticksHigh, 0)
        Return err
    End Function

    ''' <summary>
    ''' Sends one write entry whose value is the tick count and whose flags say which time it sets.
    ''' Unlike ReadSingleValue, nothing is copied back from the entry.
    ''' </summary>
    Private Function WriteTicks(ByVal foSubdevice As FoSubdevice, ByVal idxChannel As Integer, ByVal flags As Integer, ByVal ticks As Integer) As Integer
        Dim err As Integer
        Dim [single](1) As meIDS.meIOSingle_t

        [single](0).iDevice = foSubdevice.deviceIndex
        [single](0).iSubdevice = foSubdevice.subdevIndex
        [single](0).iChannel = idxChannel
        [single](0).iDir = &HF0002
        [single](0).iValue = ticks
        [single](0).iTimeOut = 0
        [single](0).iFlags = flags
        err = meIDS.meIOSingle([single](0), 1, 0)
        Return err
    End Function

    ''' <summary>
    ''' The frequency is 1 divided by the total time, so 0.5 s shows as 2 Hz. Values print with up
    ''' to ten decimal places. Because this is Double division, a total of 0 gives Infinity rather
    ''' than an exception.
    ''' </summary>
    Private Sub DisplayTimeValues(ByVal foSubdevice As FoSubdevice, ByVal idxChannel As Integer, ByVal secondsTotal As Double, ByVal secondsFirstPhase As Double, ByVal ticksTotal As Integer, ByVal ticksFirstPhase As Integer)
        lineNumber = lineNumber + 1
        textBoxInfo.AppendText(String.Format("{0:00}", lineNumber) + " Write to " + foSubdevice.deviceName + ",  Device: " + foSubdevice.deviceIndex.ToString() + ",  Subdevice: " + foSubdevice.subdevIndex.ToString() + ",  Channel: " + idxChannel.ToString() + Environment.NewLine)
        textBoxInfo.AppendText(String.Format("  Total time: {0:0.##########} sec, frequency: {1:0.##########} Hz", secondsTotal, 1 / secondsTotal) + ",  Ticks: " + ticksTotal.ToString() + Environment.NewLine)
        textBoxInfo.AppendText(String.Format("  First phase time: {0:0.##########} sec", secondsFirstPhase) + ",  Ticks: " + ticksFirstPhase.ToString() + Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Resets the subdevice at the current combo index and logs either the reset or the driver's
    ''' error text.
    ''' </summary>
    Private Sub btnResetSubdev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetSubdev.Click
        Dim foSubdevice As FoSubdevice = subdeviceList(coBoxSubDevs.SelectedIndex)
        Dim err As Integer

        err = meIDS.meIOResetSubdevice(foSubdevice.deviceIndex, foSubdevice.subdevIndex, 0)
        If err = 0 Then
            textBoxInfo.AppendText("Reset Device " + foSubdevice.deviceIndex.ToString() + ", Subdevice " + foSubdevice.subdevIndex.ToString() + Environment.NewLine)
        Else
            DisplayErrorMessage("Error resetting Subdevice ", err)
        End If
    End Sub

#End Region

#Region "Port configuration"

    ''' <summary>
    ''' Each item pairs a label with the configuration value that GetSingleConfigParam sends. The
    ''' first item, "High impedance", is selected by default.
    ''' </summary>
    Private Sub FillPortConfiguration()
        coBoxPortConfiguration.Items.Add(New ComboBoxItem("High impedance", &H1E0002))
        coBoxPortConfiguration.Items.Add(New ComboBoxItem("Sink", &H1E0003))
        coBoxPortConfiguration.Items.Add(New ComboBoxItem("Source", &H1E0004))
        coBoxPortConfiguration.SelectedIndex = 0
    End Sub

#End Region

    ''' <summary>
    ''' Unknown codes fall through to hex text. For example, &amp;H18000C gives "&amp;H18000C".
    ''' </summary>
    Private Function GetSubDevTypeName(subdeviceType As Integer) As Object
        Dim res As String
        Select Case subdeviceType
            Case 0
                res = "ME_TYPE_INVALID"
            Case &H180002
                res = "ME_TYPE_AI"
            Case &H180001
                res = "ME_TYPE_AO"
            Case &H180003
                res = "ME_TYPE_DIO"
            Case &H180004
                res = "ME_TYPE_DO"
            Case &H180005
                res = "ME_TYPE_DI"
            Case &H180006
                res = "ME_TYPE_CTR"
            Case &H180007
                res = "ME_TYPE_EXT_IRQ"
            Case &H180008
                res = "ME_TYPE_FIO"
            Case &H180009
                res = "ME_TYPE_FO"
            Case &H18000A
                res = "ME_TYPE_FI"
            Case &H18000B
                res = "ME_TYPE_FPGA"
            Case Else
                res = String.Format("&H{0:X}", subdeviceType)
        End Select
        Return res
    End Function

End Class
End Namespace
