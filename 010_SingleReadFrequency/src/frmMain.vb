' Drives a data-acquisition driver through the meIDS wrapper to list frequency-input subdevices
' and take single frequency readings from them. When the form is shown, the driver is opened and
' every device is checked. Each subdevice of type &H18000A is then stored in subdeviceList and
' listed in coBoxSubDevs in the same order, so a combo index also indexes the list. Choosing a
' subdevice fills the channel combo. A single read configures the channel, reads a total tick
' count and a first-phase tick count, converts both to seconds, and prints period, frequency and
' duty cycle. openErrSuccess gates closing, so meClose runs at most once per successful open,
' either when no subdevices are found or when the form closes.
Imports System.Text
Imports System.Windows.Forms

Public Class frmMain

    ''' <summary>
    ''' Holds the result of meOpen. Only ME_ERRNO_SUCCESS means the driver is open, and
    ''' CloseMEiDSDriver resets it to ME_IDS_NOTOPENED.
    ''' </summary>
    Private openErrSuccess As Integer = Constants.ME_IDS_NOTOPENED
    ''' <summary>
    ''' Running count of printed reads, shown as a two-digit prefix (7 gives "07") and reset to zero
    ''' by btnClearHwInfo.
    ''' </summary>
    Private lineNumber As Integer
    ''' <summary>
    ''' Kept in step with coBoxSubDevs.Items: both are appended together in AddFiSubdevice and
    ''' cleared together in CloseMEiDSDriver, so the combo's SelectedIndex picks the matching entry.
    ''' </summary>
    Private subdeviceList As New List(Of FiSubdevice)

    Private Sub frmMain_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        OpenMEiDSDriver()
    End Sub

    Private Sub frmMain_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Does nothing when the driver was never opened, or was already closed because no
        ' subdevices were found.
        CloseMEiDSDriver()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub


    Private Sub OpenMEiDSDriver()
        Dim numDevices As Integer

        Try
            textBoxInfo.AppendText("Opening Maindriver..." & Environment.NewLine)
            ' Versions, device count and the subdevice scan run only on success. Any other code is
            ' printed with its driver message and stays in openErrSuccess, so CloseMEiDSDriver
            ' will not call meClose.
            openErrSuccess = meIDS.meOpen(0)
            If openErrSuccess = Constants.ME_ERRNO_SUCCESS Then
                DisplayVersionLibrary()
                DisplayVersionMainDriver()

                textBoxInfo.AppendText(Environment.NewLine)

                meIDS.meQueryNumberDevices(numDevices)
                textBoxInfo.AppendText("Number of devices found: " + numDevices.ToString() + Environment.NewLine)
                GetFiSubdevices(numDevices)
            Else
                DisplayErrorMessage("meOpen - Error: ", openErrSuccess)
            End If
        Catch ex As DllNotFoundException
            ' If the exception comes from meOpen itself, the assignment never happens and
            ' openErrSuccess keeps ME_IDS_NOTOPENED.
            textBoxInfo.AppendText("The ME-iDS is not properly installed." & Environment.NewLine)
            textBoxInfo.AppendText(ex.Message & Environment.NewLine)
        End Try
    End Sub

    Private Sub GetFiSubdevices(numDevices As Integer)

        ' The guard also covers zero devices. Either way DisplaySubdevices runs afterwards, and
        ' with an empty list it closes the driver again.
        If openErrSuccess = Constants.ME_ERRNO_SUCCESS AndAlso numDevices > 0 Then
            textBoxInfo.AppendText("Retrieving subdevices of type ME_TYPE_FI (Frequency In)..." & Environment.NewLine)
            Dim devState As Integer
            Dim ret As Integer
            Dim i As Integer

            For i = 0 To numDevices - 1
                ret = GetDevicePlugged(i, devState)
                ' A device is scanned only when the info query succeeds and its state equals
                ' &H1B0001. Any other state, or a failed query, is reported as not plugged in.
                ' &H18000A is the code GetSubDevTypeName names ME_TYPE_FI.
                If ret = Constants.ME_ERRNO_SUCCESS AndAlso devState = &H1B0001 Then
                    GetSubdevicesByType(i, &H18000A)
                Else
                    textBoxInfo.AppendText("Device " + i.ToString() + " not plugged in" & Environment.NewLine)
                End If
            Next
        End If

        DisplaySubdevices()
    End Sub

    Private Sub GetSubdevicesByType(idxDevice As Integer, subdeviceType As Integer)
        Dim idxSubdevice As Integer
        Dim numSubdevices As Integer
        Dim devName As StringBuilder
        Dim ret As Integer
        Dim i As Integer

        ret = meIDS.meQueryNumberSubdevices(idxDevice, numSubdevices)
        If ret = Constants.ME_ERRNO_SUCCESS Then
            ' The buffer's capacity is passed along so the name query has its size limit.
            devName = New StringBuilder(64)
            meIDS.meQueryNameDevice(idxDevice, devName, devName.Capacity)
            i = 0
            ' meQuerySubdeviceByType searches from index i and returns the first match in
            ' idxSubdevice, and restarting at idxSubdevice + 1 finds each match once. With five
            ' subdevices and matches at 1 and 3: the search from 0 gives 1, from 2 gives 3, and
            ' from 4 returns a non-success code, which ends the scan.
            Do While i < numSubdevices
                ret = meIDS.meQuerySubdeviceByType(idxDevice, i, subdeviceType, &H190004, idxSubdevice)
                If ret = Constants.ME_ERRNO_SUCCESS Then
                    AddFiSubdevice(devName.ToString(), idxDevice, idxSubdevice, subdeviceType)
                    i = idxSubdevice + 1
                Else
                    Exit Sub
                End If
            Loop
        End If
    End Sub

    Private Sub AddFiSubdevice(devName As String, idxDevice As Integer, idxSubdevice As Integer, subdeviceType As Integer)
        Dim numOfChannels As Integer

        ' The channel count is stored with the subdevice so channel choices can be listed later
        ' without another driver query.
        meIDS.meQueryNumberChannels(idxDevice, idxSubdevice, numOfChannels)

        subdeviceList.Add(New FiSubdevice(devName, idxDevice, idxSubdevice, numOfChannels))

        ' The type is shown through GetSubDevTypeName, so it appears as a name or, when unknown,
        ' in hex.
        coBoxSubDevs.Items.Add(devName + ",  Device " + idxDevice.ToString() + ",  Subdevice " + idxSubdevice.ToString() + ",  Type: " & GetSubDevTypeName(subdeviceType) & ",  Channels: " & numOfChannels.ToString())
    End Sub

    Private Sub btnResetSubdev_Click(sender As Object, e As EventArgs) Handles btnResetSubdev.Click
        Dim fiSubdevice As FiSubdevice = subdeviceList(coBoxSubDevs.SelectedIndex)
        Dim ret As Integer

        ret = meIDS.meIOResetSubdevice(fiSubdevice.deviceIndex, fiSubdevice.subdevIndex, 0)
        If ret = Constants.ME_ERRNO_SUCCESS Then
            textBoxInfo.AppendText("Reset Device " + fiSubdevice.deviceIndex.ToString() + ", Subdevice " + fiSubdevice.subdevIndex.ToString() + Environment.NewLine)
        Else
            DisplayErrorMessage("Error resetting Subdevice", ret)
        End If
    End Sub

    Private Sub coBoxSubDevs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles coBoxSubDevs.SelectedIndexChanged
        Dim fiSubDev As FiSubdevice

        ' Clearing first leaves the channel list empty when nothing is selected (index -1).
        ' Otherwise it gets numOfChannels entries numbered from 0, and the first is selected so a
        ' read has a channel whenever one exists.
        coBoxChannel.Items.Clear()

        If coBoxSubDevs.SelectedIndex >= 0 Then
            fiSubDev = subdeviceList(coBoxSubDevs.SelectedIndex)
            For idxChannel As Integer = 0 To fiSubDev.numOfChannels - 1
                coBoxChannel.Items.Add(idxChannel.ToString())
            Next
        End If

        If coBoxChannel.Items.Count > 0 Then
            coBoxChannel.SelectedIndex = 0
        End If

    End Sub


    Private Sub btnSingleRead_Click(sender As Object, e As EventArgs) Handles btnSingleRead.Click
        Dim fiSubdevice As FiSubdevice
        Dim idxChannel As Integer
        Dim timeout As Integer
        Dim flags As Integer
        Dim ret As Integer
        Dim valueTotal As Integer
        Dim value1stPhase As Integer

        If coBoxSubDevs.SelectedIndex >= 0 Then
            ' Controls stay disabled during the driver calls, and Finally re-enables them even if
            ' a call throws.
            EnableUI(False)
            Try
                fiSubdevice = subdeviceList(coBoxSubDevs.SelectedIndex)
                idxChannel = coBoxChannel.SelectedIndex
                timeout = Convert.ToInt32(numUpDownTimeout.Value)

                ' The steps run in order and stop at the first failure, whose code falls through
                ' to the single error report below. The read with flags &H400 fills valueTotal and
                ' the read with &HA00 fills value1stPhase, both on the same channel and timeout.
                ret = ConfigureSubdeviceForInput(fiSubdevice, idxChannel)
                If ret = Constants.ME_ERRNO_SUCCESS Then
                    flags = &H400
                    ret = ReadSingleValue(fiSubdevice, idxChannel, timeout, flags, valueTotal)
                    If ret = Constants.ME_ERRNO_SUCCESS Then
                        flags = &HA00
                        ret = ReadSingleValue(fiSubdevice, idxChannel, timeout, flags, value1stPhase)

                        If ret = Constants.ME_ERRNO_SUCCESS Then
                            ret = DisplayValues(fiSubdevice, idxChannel, valueTotal, value1stPhase)
                        End If
                    End If
                End If
                If ret <> Constants.ME_ERRNO_SUCCESS Then
                    DisplayErrorMessage("Error: ", ret)
                End If
            Finally
                EnableUI(True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Configures the chosen channel with fixed values. It is called on every read, so each read
    ''' starts from this configuration.
    ''' </summary>
    Private Function ConfigureSubdeviceForInput(fiSubdevice As FiSubdevice, idxChannel As Integer) As Integer
        Dim ret As Integer

        ret = meIDS.meIOSingleConfig(fiSubdevice.deviceIndex, fiSubdevice.subdevIndex, idxChannel, _
                &H1E0001, 0, &H70001, _
                0, 0, 0)

        Return ret
    End Function

    Private Function ReadSingleValue(fiSubdevice As FiSubdevice, idxChannel As Integer, timeout As Integer, flags As Integer, ByRef value As Integer) As Integer
        Dim singleIo(1) As meIDS.meIOSingle_t
        Dim ret As Integer

        ' Only element 0 is filled and sent, with a count of 1. iValue starts at 0, and after
        ' meIOSingle returns it is handed back to the caller through value.
        singleIo(0).iDevice = fiSubdevice.deviceIndex
        singleIo(0).iSubdevice = fiSubdevice.subdevIndex
        singleIo(0).iChannel = idxChannel
        singleIo(0).iDir = &HF0001
        singleIo(0).iValue = 0
        singleIo(0).iTimeOut = timeout
        singleIo(0).iFlags = flags

        ret = meIDS.meIOSingle(singleIo(0), 1, 0)

        value = singleIo(0).iValue

        Return ret
    End Function

    Private Function DisplayValues(fiSubdevice As FiSubdevice, idxChannel As Integer, valueTotal As Integer, value1stPhase As Integer) As Integer
        Dim time1stPhase As Double
        Dim timeTotal As Double
        Dim ret As Integer

        time1stPhase = 0
        timeTotal = 0

        ' The first-phase count is converted with timer &HA0005 and the total with &HA0004. The
        ' total is converted only if the first conversion succeeded, and nothing is printed unless
        ' both did.
        ret = CalculateTime(fiSubdevice, value1stPhase, &HA0005, time1stPhase)

        If ret = Constants.ME_ERRNO_SUCCESS Then
            ret = CalculateTime(fiSubdevice, valueTotal, &HA0004, timeTotal)
        End If

        If ret = Constants.ME_ERRNO_SUCCESS Then
            ' Frequency is the reciprocal of the total time: 0.001 s gives 1000 Hz. Duty cycle
            ' divides the tick counts: 250 of 1000 ticks prints 25%. The / operator yields a
            ' Double, so the integer counts are not truncated.
            lineNumber += 1
            textBoxInfo.AppendText(String.Format("{0:00}", lineNumber) + " Read from " + fiSubdevice.deviceName + ",  Device: " + fiSubdevice.deviceIndex.ToString() + ",  Subdevice: " + fiSubdevice.subdevIndex.ToString() + ",  Channel: " + idxChannel.ToString())
            textBoxInfo.AppendText("  Ticks total: " + valueTotal.ToString() + String.Format(",  Seconds: {0:0.##########},  Hz: {1:0.##########}", timeTotal, 1.0 / timeTotal))
            textBoxInfo.AppendText(",  Ticks 1st phase: " + value1stPhase.ToString() + String.Format(",  Seconds: {0:0.##########},  Duty Cycle: {1:0.###}%", time1stPhase, value1stPhase / valueTotal * 100))
            textBoxInfo.AppendText(Environment.NewLine)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Converts a tick count to seconds through the driver for the given timer code. The result
    ''' comes back in time ByRef, and the driver's status code is returned.
    ''' </summary>
    Private Function CalculateTime(fiSubdevice As FiSubdevice, valueDigital As Integer, timer As Integer, ByRef time As Double)
        Dim ret As Integer
        ret = meIDS.meIOSingleTicksToTime(fiSubdevice.deviceIndex, fiSubdevice.subdevIndex, timer, valueDigital, 0, time, 0)
        Return ret
    End Function

    Private Sub CloseMEiDSDriver()
        If openErrSuccess = Constants.ME_ERRNO_SUCCESS Then
            meIDS.meClose(0)
            openErrSuccess = Constants.ME_IDS_NOTOPENED

            ' Buttons are disabled, and the list and combo are cleared together, so they stay
            ' aligned and no entry refers to a closed driver.
            btnSingleRead.Enabled = False
            btnResetSubdev.Enabled = False

            subdeviceList.Clear()
            coBoxSubDevs.Items.Clear()

        End If
    End Sub

    ''' <summary>
    ''' Maps known type codes to names. Any other code is shown in hex, e.g. &amp;H18000C gives
    ''' "&amp;H18000C".
    ''' </summary>
    Private Function GetSubDevTypeName(subdeviceType As Integer) As Object
        Dim subdeviceTypeName As String

        Select Case subdeviceType
            Case 0
                subdeviceTypeName = "ME_TYPE_INVALID"
            Case &H180002
                subdeviceTypeName = "ME_TYPE_AI"
            Case &H180001
                subdeviceTypeName = "ME_TYPE_AO"
            Case &H180003
                subdeviceTypeName = "ME_TYPE_DIO"
            Case &H180004
                subdeviceTypeName = "ME_TYPE_DO"
            Case &H180005
                subdeviceTypeName = "ME_TYPE_DI"
            Case &H180006
                subdeviceTypeName = "ME_TYPE_CTR"
            Case &H180007
                subdeviceTypeName = "ME_TYPE_EXT_IRQ"
            Case &H180008
                subdeviceTypeName = "ME_TYPE_FIO"
            Case &H180009
                subdeviceTypeName = "ME_TYPE_FO"
            Case &H18000A
                subdeviceTypeName = "ME_TYPE_FI"
            Case &H18000B
                subdeviceTypeName = "ME_TYPE_FPGA"
            Case Else
                subdeviceTypeName = String.Format("&H{0:X}", subdeviceType)
        End Select

        Return subdeviceTypeName
    End Function


    Private Sub DisplayErrorMessage(message As String, meError As Integer)
        Dim buffer As New StringBuilder(256)

        textBoxInfo.AppendText(message + meError.ToString() + Environment.NewLine)
        ' The 256 passed matches the StringBuilder's capacity, bounding the text the driver writes
        ' into it.
        meIDS.meErrorGetMessage(meError, buffer, 256)
        textBoxInfo.AppendText("ErrorMessage: " + buffer.ToString() + Environment.NewLine)
    End Sub

    Private Sub EnableUI(isEnabled As Boolean)
        coBoxSubDevs.Enabled = isEnabled
        coBoxChannel.Enabled = isEnabled
        btnSingleRead.Enabled = isEnabled
        numUpDownTimeout.Enabled = isEnabled
    End Sub

    Private Sub DisplaySubdevices()
        If coBoxSubDevs.Items.Count > 0 Then
            textBoxInfo.AppendText("Number of FI subdevices found: " + coBoxSubDevs.Items.Count.ToString() + Environment.NewLine)
            For i As Integer = 0 To coBoxSubDevs.Items.Count - 1
                textBoxInfo.AppendText(coBoxSubDevs.Items(i) & Environment.NewLine)
            Next
            textBoxInfo.AppendText(Environment.NewLine)

            ' Setting index 0 raises SelectedIndexChanged, which fills the channel combo before
            ' the buttons are enabled.
            coBoxSubDevs.SelectedIndex = 0

            btnResetSubdev.Enabled = True
            btnSingleRead.Enabled = True
        Else
            textBoxInfo.AppendText("No FI subdevices found in system." + Environment.NewLine)

            ' With no subdevice of the wanted type, the driver is closed right away, and
            ' CloseMEiDSDriver leaves both action buttons disabled.
            CloseMEiDSDriver()
        End If
    End Sub

    Private Sub DisplayVersionLibrary()
        Dim meVersion As Integer
        meIDS.meQueryVersionLibrary(meVersion)
        textBoxInfo.AppendText("Library version: " & MeVersionToString(meVersion) & Environment.NewLine)
    End Sub

    Private Sub DisplayVersionMainDriver()
        Dim meVersion As Integer
        meIDS.meQueryVersionMainDriver(meVersion)
        textBoxInfo.AppendText("Maindriver version: " & MeVersionToString(meVersion) & Environment.NewLine)
    End Sub

    Private Function GetDevicePlugged(idxDevice As Integer, ByRef plugged As Integer) As Integer
        Dim ret As Integer
        Dim idVendor As Integer
        Dim idProduct As Integer
        Dim serialNo As Integer
        Dim busType As Integer
        Dim busNo As Integer
        Dim devNo As Integer
        Dim funcNo As Integer

        ' Only the plugged state is handed back; vendor, product, serial and bus details are
        ' discarded.
        ret = meIDS.meQueryInfoDevice(idxDevice, idVendor, idProduct, serialNo, busType, busNo, devNo, funcNo, plugged)
        Return ret
    End Function

    Private Function MeVersionToString(version As Integer) As String
        Return String.Format("{0}.{1}.{2}.{3}", (version >> 24), (&HFF And (version >> 16)), (&HFF And (version >> 8)), (&HFF And version))
    End Function

    Private Sub btnClearHwInfo_Click(sender As Object, e As EventArgs) Handles btnClearHwInfo.Click
        textBoxInfo.Clear()
        ' Resetting the counter restarts the numbering at 01 for the next read.
        lineNumber = 0
    End Sub

    Private Sub btnAbout_Click(sender As Object, e As EventArgs) Handles btnAbout.Click
        AboutBox1.ShowDialog()
    End Sub
End Class
