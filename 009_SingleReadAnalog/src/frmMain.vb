Imports System.Text

Public Class frmMain

#Region "Private variables"

  ''' <summary>
  ''' Zero means the driver is open. Any other value means it is not, and CloseMEiDSDriver then does
  ''' nothing.
  ''' </summary>
  Private openErrSuccess As Integer = Constants.ME_IDS_NOTOPENED
  ''' <summary>
  ''' This counts readings shown in the output box and is reset by Clear Output.
  ''' </summary>
  Private dataLine As Integer
  ''' <summary>
  ''' Each entry here matches the coBoxSubDevs item at the same index, because AddAiSubdevice adds
  ''' to both and CloseMEiDSDriver clears both. Code that indexes this list by
  ''' coBoxSubDevs.SelectedIndex depends on that match.
  ''' </summary>
  Private subdeviceList As New List(Of AiSubdevice)

#End Region

#Region "Form handling procedures"

  ''' <summary>
  ''' Executed when the form is opened.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub frmMain_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
    ' Shown runs after the form is first displayed, so the driver messages go into a text box that
    ' is already on screen.
    OpenMEiDSDriver()
  End Sub

  ''' <summary>
  ''' Executes when the form close button is clicked
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Executes just before the form is closed
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    CloseMEiDSDriver()
  End Sub

#End Region

#Region "Procedures to get and display ME-iDS hardware"

  ''' <summary>
  ''' Open the MEiDS main driver.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub OpenMEiDSDriver()
    Dim numDevices As Integer
    Try
      textBoxInfo.AppendText("Opening Maindriver..." + Environment.NewLine)
      openErrSuccess = meIDS.meOpen(0)
      If (openErrSuccess = 0) Then
        DisplayVersionLibrary()
        DisplayVersionMainDriver()
        textBoxInfo.AppendText(Environment.NewLine)
        meIDS.meQueryNumberDevices(numDevices)
        textBoxInfo.AppendText("Number of devices found: " + numDevices.ToString + Environment.NewLine)
        GetAiSubdevices(numDevices)
      Else
        DisplayErrorMessage("meOpen - Error: ", openErrSuccess)
      End If
    Catch myEx As DllNotFoundException
      textBoxInfo.AppendText("The ME-iDS is not properly installed." + Environment.NewLine)
      textBoxInfo.AppendText(myEx.Message + Environment.NewLine)
    End Try
  End Sub

  ''' <summary>
  ''' Procedure to access the devices.
  ''' </summary>
  ''' <param name="numDevices"></param>
  ''' <remarks></remarks>
  Private Sub GetAiSubdevices(ByVal numDevices As Integer)
    Dim errorValue As Integer
    Dim plugged As Integer
    Dim i As Integer
    '
    ' Search for AI Subdevices
    If (openErrSuccess = 0) And (numDevices > 0) Then
      textBoxInfo.AppendText("Retrieving sub-devices of type ME_TYPE_AI (Analog input)..." + Environment.NewLine)
      For i = 0 To numDevices - 1
        errorValue = GetDevicePlugged(i, plugged)
        ' A device is used only when the query succeeds and plugged equals the given value. Any
        ' other result, including a failed query, is reported as not plugged in.
        If (errorValue = 0) And _
           (plugged = 1769473) Then
          ' GetSubDevTypeName maps this type value to "ME_TYPE_AI".
          GetSubdevicesByType(i, 1572866)

        Else
          textBoxInfo.AppendText("Device " + i.ToString + " not plugged in" + Environment.NewLine)
        End If
      Next i
    End If
    ' This runs even when no devices were searched. With an empty list it reports that none were
    ' found and closes the driver.
    DisplaySubdevices()
  End Sub

  ''' <summary>
  ''' Procedure to list the subdevices in list boy of AiSubdevice's
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub DisplaySubdevices()
    Dim i As Integer
    '
    If (coBoxSubDevs.Items.Count > 0) Then
      textBoxInfo.AppendText("Number of AI sub-devices found: " + coBoxSubDevs.Items.Count.ToString + Environment.NewLine)
      For i = 0 To coBoxSubDevs.Items.Count - 1
        textBoxInfo.AppendText(coBoxSubDevs.Items.Item(i) & Environment.NewLine)
      Next i
      textBoxInfo.AppendText(Environment.NewLine)
      ' Setting index 0 raises SelectedIndexChanged, which fills the channel and range boxes from
      ' subdeviceList. The list therefore has to be complete by this point.
      coBoxSubDevs.SelectedIndex = 0
      btnSingleRead.Enabled = True
      btnResetSubdev.Enabled = True
    Else
      textBoxInfo.AppendText("No AI sub-devices found in system." + Environment.NewLine)
      ' The read and reset buttons stay disabled, because only the branch above enables them.
      CloseMEiDSDriver()
    End If
  End Sub

  ''' <summary>
  ''' Gets all subdevices of a given type and device
  ''' </summary>
  ''' <param name="idxDevice"></param>
  ''' <param name="subdeviceType"></param>
  ''' <remarks></remarks>
  Private Sub GetSubdevicesByType(ByVal idxDevice As Integer, ByVal subdeviceType As Integer)
    Dim idxSubdevice As Integer
    Dim numSubdevices As Integer
    Dim errorValue As Integer
    Dim deviceName As StringBuilder
    Dim iIdx As Integer
    '
    errorValue = meIDS.meQueryNumberSubdevices(idxDevice, numSubdevices)
    If (errorValue = 0) Then
      ' The length passed to the driver matches the builder's capacity of 64.
      deviceName = New StringBuilder(64)
      errorValue = meIDS.meQueryNameDevice(idxDevice, deviceName, 64)
      iIdx = 0
      While (iIdx < numSubdevices)
        errorValue = meIDS.meQuerySubdeviceByType(idxDevice, iIdx, subdeviceType, 1638404, idxSubdevice)
        If (errorValue = 0) Then
          AddAiSubdevice(deviceName.ToString, idxDevice, idxSubdevice, subdeviceType)
          ' The search restarts just past the subdevice it found. The loop ends on the first
          ' nonzero result or when iIdx reaches numSubdevices.
          iIdx = idxSubdevice + 1
        Else
          ' A failed query ends the search for this device; subdevices found before it stay in the
          ' list.
          Exit Sub
        End If
      End While
    End If
  End Sub

  ''' <summary>
  ''' Add a new Device and display it's name in the subdevice list boy
  ''' </summary>
  ''' <param name="deviceName"></param>
  ''' <param name="idxDevice"></param>
  ''' <param name="idxSubdevice"></param>
  ''' <param name="subdeviceType"></param>
  ''' <returns>Error status</returns>
  ''' <remarks></remarks>
  Private Function AddAiSubdevice(ByVal deviceName As String, ByVal idxDevice As Integer, ByVal idxSubdevice As Integer, ByVal subdeviceType As Integer) As Integer
    Dim errorValue As Integer
    Dim aiSubdev As AiSubdevice
    Dim numOfChannels As Integer

    errorValue = meIDS.meQueryNumberChannels(idxDevice, idxSubdevice, numOfChannels)
    If (errorValue = 0) Then
      aiSubdev = New AiSubdevice(deviceName.ToString, idxDevice, idxSubdevice, numOfChannels)
      ' The subdevice is stored before its combo item is added. Selecting a combo item reads this
      ' list by the same index.
      subdeviceList.Add(aiSubdev)
      ' The ranges must be loaded before the item text is built below, since that text shows
      ' GetRangeCount.
      AddAnalogRanges(aiSubdev)

      coBoxSubDevs.Items.Add(deviceName.ToString & ",  Device " & idxDevice.ToString & ",  Subdevice " & idxSubdevice.ToString & _
                             ",  Type: " & GetSubDevTypeName(subdeviceType) & ",  Channels: " & numOfChannels.ToString & _
                             ",  Ranges: " & aiSubdev.GetRangeCount.ToString)
    End If
    Return errorValue
  End Function

  ''' <summary>
  ''' Adds all ranges for an analog input device to the ai subdevice list
  ''' </summary>
  ''' <param name="aiSubdev"></param>
  ''' <remarks></remarks>
  Private Sub AddAnalogRanges(ByVal aiSubdev As AiSubdevice)
    Dim idxRange As Integer
    Dim numRanges As Integer
    '
    meIDS.meQueryNumberRanges(aiSubdev.deviceIndex, aiSubdev.subdevIndex, 1507331, numRanges)
    idxRange = 0
    While (idxRange < numRanges)
      AddAnalogRange(aiSubdev, idxRange)
      idxRange += 1
    End While
  End Sub

  ''' <summary>
  ''' Adds a single range to the ai subdevice device list
  ''' </summary>
  ''' <param name="aiSubdev"></param>
  ''' <param name="idxRange"></param>
  ''' <remarks></remarks>
  Private Sub AddAnalogRange(ByVal aiSubdev As AiSubdevice, ByVal idxRange As Integer)
    Dim digitalMax As Integer
    Dim physicalMin As Double
    Dim physicalMax As Double
    Dim errorValue As Integer
    Dim unit As Integer
    '
    errorValue = meIDS.meQueryRangeInfo(aiSubdev.deviceIndex, aiSubdev.subdevIndex, idxRange, unit, physicalMin, physicalMax, digitalMax)
    If (errorValue = 0) Then
      aiSubdev.AddRange(unit, digitalMax, physicalMin, physicalMax)
    End If
  End Sub

#End Region

#Region "Procedure to get and display analog value"

  ''' <summary>
  ''' Reset the sub-device
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnResetSubdev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetSubdev.Click
    Dim aiSubdev As AiSubdevice
    Dim errorValue As Integer
    '
    aiSubdev = subdeviceList(coBoxSubDevs.SelectedIndex)
    errorValue = meIDS.meIOResetSubdevice(aiSubdev.deviceIndex, aiSubdev.subdevIndex, 0)
    If (errorValue = 0) Then
      textBoxInfo.AppendText("Reset Device " + aiSubdev.deviceIndex.ToString + ", Subdevice " + aiSubdev.subdevIndex.ToString + Environment.NewLine)
    Else
      DisplayErrorMessage("Error resetting Subdevice ", errorValue)
    End If
  End Sub

  ''' <summary>
  ''' Procedure to read a single voltage value from the chosen subdevice,
  ''' channel and range.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnSingleRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSingleRead.Click
    Dim analogRange As AnalogRange
    Dim aiSubdev As AiSubdevice
    Dim idxChannel As Integer
    Dim idxRange As Integer
    Dim errorValue As Integer
    Dim valDigital As Integer
    Dim valAnalog As Double
    '
    If (coBoxSubDevs.SelectedIndex >= 0) Then
      aiSubdev = subdeviceList(coBoxSubDevs.SelectedIndex)
      ' The range combo index does two jobs: it is the range number sent to the driver and the
      ' index of the stored AnalogRange. Stored ranges must therefore stay in driver order.
      analogRange = aiSubdev.GetAnalogRange(coBoxRange.SelectedIndex)
      idxChannel = coBoxChannel.SelectedIndex
      idxRange = coBoxRange.SelectedIndex
      ' The steps run in order: configure, read, convert. Each runs only if the one before it
      ' returned 0, and the message names the call that failed.
      errorValue = ConfigureSubdeviceForInput(aiSubdev, idxChannel, idxRange)
      If (errorValue = 0) Then
        errorValue = ReadSingleValue(aiSubdev, idxChannel, valDigital)
        If (errorValue = 0) Then
          errorValue = ConvertDigitalToPhysical(aiSubdev, idxRange, valDigital, valAnalog)
          If (errorValue = 0) Then
            DisplayValue(aiSubdev, idxChannel, coBoxRange.SelectedIndex, valDigital, valAnalog)
          Else
            DisplayErrorMessage("meUtilityDigitalToPhysical - Error: ", errorValue)
          End If
        Else
          DisplayErrorMessage("meIOSingle - Error: ", errorValue)
        End If
      Else
        DisplayErrorMessage("meIOSingleConfig - Error: ", errorValue)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Procedure to configure the subdevice for reading a single analog voltage.
  ''' </summary>
  ''' <param name="aiSubdev"></param>
  ''' <param name="idxChannel"></param>
  ''' <param name="idxRange"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function ConfigureSubdeviceForInput(ByVal aiSubdev As AiSubdevice, ByVal idxChannel As Integer, ByVal idxRange As Integer) As Integer
    Dim errorValue As Integer
    '
    errorValue = meIDS.meIOSingleConfig(aiSubdev.deviceIndex, aiSubdev.subdevIndex, idxChannel, idxRange, _
                                        327681, _
                                        458753, _
                                        524289, _
                                        0, _
                                        0)
    Return errorValue
  End Function

  ''' <summary>
  ''' Read a single digital value from the chosen channel and subdevice.
  ''' </summary>
  ''' <param name="aiSubdev"></param>
  ''' <param name="idxChannel"></param>
  ''' <param name="valDigital"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function ReadSingleValue(ByVal aiSubdev As AiSubdevice, ByVal idxChannel As Integer, ByRef valDigital As Integer) As Integer
    Dim singleIO(1) As meIDS.meIOSingle_t
    Dim errorValue As Integer
    '
    singleIO(0).iDevice = aiSubdev.deviceIndex
    singleIO(0).iSubdevice = aiSubdev.subdevIndex
    singleIO(0).iChannel = idxChannel
    singleIO(0).iDir = 983041 '	Input direction
    singleIO(0).iValue = 0
    singleIO(0).iTimeOut = 0 '	Timeout
    singleIO(0).iFlags = 0
    singleIO(0).iErrno = 0
    errorValue = meIDS.meIOSingle(singleIO(0), 1, 0)
    ' The value is copied back even when the call fails. The caller checks the returned error
    ' before using it.
    valDigital = singleIO(0).iValue
    Return errorValue
  End Function

  ''' <summary>
  ''' Procedure to convert the read digital value to an analog value.
  ''' </summary>
  ''' <param name="aiSubdev"></param>
  ''' <param name="idxRange"></param>
  ''' <param name="valDigital"></param>
  ''' <param name="valAnalog"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Shared Function ConvertDigitalToPhysical(ByVal aiSubdev As AiSubdevice, ByVal idxRange As Integer, ByVal valDigital As Integer, ByRef valAnalog As Double) As Integer
    Dim physicalMin As Double
    Dim physicalMax As Double
    Dim digitalMax As Integer
    Dim errorValue As Integer
    '
    physicalMin = aiSubdev.GetAnalogRange(idxRange).physicalMin
    physicalMax = aiSubdev.GetAnalogRange(idxRange).physicalMax
    digitalMax = aiSubdev.GetAnalogRange(idxRange).digitalMax

    errorValue = meIDS.meUtilityDigitalToPhysical(physicalMin, physicalMax, digitalMax, valDigital, 0, 0.0, valAnalog)
    Return errorValue
  End Function

  ''' <summary>
  ''' Displays the actual value in the infoBox text box and adds a line feed.
  ''' </summary>
  ''' <param name="aiSubdev"></param>
  ''' <param name="idxChannel"></param>
  ''' <param name="idxRange"></param>
  ''' <param name="valDigital"></param>
  ''' <param name="valAnalog"></param>
  ''' <remarks></remarks>
  Private Sub DisplayValue(ByVal aiSubdev As AiSubdevice, ByVal idxChannel As Integer, ByVal idxRange As Integer, ByVal valDigital As Integer, ByVal valAnalog As Double)
    ' The counter is incremented first, so the first reading is numbered 01.
    dataLine += 1
    '
    textBoxInfo.AppendText(String.Format("{0:00}", dataLine) + _
                           " Read from " + aiSubdev.deviceName + _
                           ",  Device: " + aiSubdev.deviceIndex.ToString + _
                           ",  Subdevice: " + aiSubdev.subdevIndex.ToString + _
                           ",  Channel: " + idxChannel.ToString + _
                           ",  Digital value: " + valDigital.ToString + _
                           ",  Physical value: " + String.Format("{0:0.000}", valAnalog) + _
                           " " + aiSubdev.GetAnalogRange(idxRange).displayUnit + Environment.NewLine)
  End Sub

  ''' <summary>
  ''' The sub device has been changed. List all the subdevice properties in the
  ''' device read panel.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub coBoxSubDevs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles coBoxSubDevs.SelectedIndexChanged
    FillSubdeviceProperties(coBoxSubDevs.SelectedIndex)
  End Sub

  ''' <summary>
  ''' Fill the channel and analog inputs for this subdevice.
  ''' </summary>
  ''' <param name="idxSelectedSubdev"></param>
  ''' <remarks></remarks>
  Private Sub FillSubdeviceProperties(ByVal idxSelectedSubdev As Integer)
    Dim aiSubdev As AiSubdevice
    '
    coBoxChannel.Items.Clear()
    coBoxRange.Items.Clear()
    ' A negative index means nothing is selected, so the channel and range boxes are left empty
    ' after clearing.
    If (Not idxSelectedSubdev < 0) Then
      aiSubdev = subdeviceList(idxSelectedSubdev)
      FillSubdeviceChannels(aiSubdev)
      FillSubdeviceRanges(aiSubdev)
    End If
  End Sub

  ''' <summary>
  ''' Fill all the subdevice channels in this subdevice.
  ''' </summary>
  ''' <param name="aiSubdev"></param>
  ''' <remarks></remarks>
  Private Sub FillSubdeviceChannels(ByVal aiSubdev As AiSubdevice)
    Dim idxChannel As Integer
    '
    For idxChannel = 0 To aiSubdev.numOfChannels - 1
      coBoxChannel.Items.Add("Channel " + idxChannel.ToString)
    Next idxChannel
    ' This requires at least one channel; setting index 0 on an empty list throws.
    coBoxChannel.SelectedIndex = 0

  End Sub

  ''' <summary>
  ''' Fill all the subdevice analog ranges in this subdevice.
  ''' </summary>
  ''' <param name="aiSubdev"></param>
  ''' <remarks></remarks>
  Private Sub FillSubdeviceRanges(ByVal aiSubdev As AiSubdevice)
    Dim analogRange As AnalogRange
    Dim idxRange As Integer
    '
    For idxRange = 0 To aiSubdev.GetRangeCount - 1
      analogRange = aiSubdev.GetAnalogRange(idxRange)
      coBoxRange.Items.Add("Range " + idxRange.ToString + ": " + analogRange.displayRange)
    Next idxRange
    ' This requires at least one stored range; setting index 0 on an empty list throws.
    coBoxRange.SelectedIndex = 0
  End Sub

  ''' <summary>
  ''' Get the name of the requested sub-device type.
  ''' </summary>
  ''' <param name="subdeviceType"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function GetSubDevTypeName(ByVal subdeviceType As Integer) As Object
    Dim name As String
    '
    Select Case subdeviceType
      Case 0
        name = "ME_TYPE_INVALID"
      Case 1572866
        name = "ME_TYPE_AI"
      Case 1572865
        name = "ME_TYPE_AO"
      Case 1572867
        name = "ME_TYPE_DIO"
      Case 1572868
        name = "ME_TYPE_DO"
      Case 1572869
        name = "ME_TYPE_DI"
      Case 1572870
        name = "ME_TYPE_CTR"
      Case 1572871
        name = "ME_TYPE_EXT_IRQ"
      Case 1572872
        name = "ME_TYPE_FIO"
      Case 1572873
        name = "ME_TYPE_FO"
      Case 1572874
        name = "ME_TYPE_FI"
      Case 1572875
        name = "ME_TYPE_FPGA"
      Case Else
        ' Unknown types are shown in hex, so 26 becomes "&H1A".
        name = String.Format("&H{0:X}", subdeviceType)
    End Select
    Return name
  End Function

  ''' <summary>
  ''' Close the Main Driver.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub CloseMEiDSDriver()
    '
    If (openErrSuccess = 0) Then
      meIDS.meClose(0)
      ' Resetting the flag makes a second close a no-op. This matters because the driver may
      ' already be closed when no AI sub-devices were found, and FormClosing calls this again.
      openErrSuccess = Constants.ME_IDS_NOTOPENED
      btnSingleRead.Enabled = False
      btnResetSubdev.Enabled = False
      subdeviceList.Clear()
      coBoxSubDevs.Items.Clear()
      coBoxChannel.Items.Clear()
      coBoxRange.Items.Clear()
    End If
  End Sub

  ''' <summary>
  ''' Returns the 'plugged' status of the device.
  ''' </summary>
  ''' <param name="idxDevice"></param>
  ''' <param name="plugged"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function GetDevicePlugged(ByVal idxDevice As Integer, ByRef plugged As Integer) As Integer
    Dim busType As Integer
    Dim vendorID As Integer
    Dim productID As Integer
    Dim serialNumber As Integer
    Dim devNo As Integer
    Dim errorValue As Integer
    Dim busNo As Integer
    Dim funcNo As Integer
    '
    errorValue = meIDS.meQueryInfoDevice(idxDevice, vendorID, productID, serialNumber, busType, busNo, devNo, funcNo, plugged)
    Return errorValue
  End Function

  ''' <summary>
  ''' Fetches and displays the Library version.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub DisplayVersionLibrary()
    Dim versionLibrary As Integer
    '
    meIDS.meQueryVersionLibrary(versionLibrary)
    textBoxInfo.AppendText("Library version: " + MeVersionToString(versionLibrary) + Environment.NewLine)
  End Sub

  ''' <summary>
  ''' Fetches and displays the Main Driver version.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub DisplayVersionMainDriver()
    Dim versionMainDriver As Integer
    '
    meIDS.meQueryVersionMainDriver(versionMainDriver)
    textBoxInfo.AppendText("Maindriver version: " + MeVersionToString(versionMainDriver) + Environment.NewLine)
  End Sub

  ''' <summary>
  ''' Display the error number and its message in the textBoxInfo box.
  ''' </summary>
  ''' <param name="message"></param>
  ''' <param name="meError"></param>
  ''' <remarks></remarks>
  Private Sub DisplayErrorMessage(ByVal message As String, ByVal meError As Integer)
    Dim errorMessage As StringBuilder
    '
    errorMessage = New StringBuilder(256)
    ' The error number is written before the message lookup, so it is shown whatever the lookup
    ' returns.
    textBoxInfo.AppendText(message + meError.ToString + Environment.NewLine)
    meIDS.meErrorGetMessage(meError, errorMessage, 256)
    textBoxInfo.AppendText("ErrorMessage: " + errorMessage.ToString + Environment.NewLine)
  End Sub

#End Region

#Region "Start about box"

  ''' <summary>
  ''' Opens the about box when pressing the Info button in the form.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click
    AboutBox1.ShowDialog()
  End Sub

  ''' <summary>
  ''' Clear the textBoxInfor box and set the line number for numbering the data back to 0
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnClearHwInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearHwInfo.Click
    textBoxInfo.Clear()
    ' Numbering of readings starts again at 01 after the output is cleared.
    dataLine = 0
  End Sub

  ''' <summary>
  ''' Converts an integer version number to a version string containing the major, minor
  ''' revision and build numbers separated by a dot.
  ''' </summary>
  ''' <param name="version">Version number to be converted.</param>
  ''' <returns>The string representation of version.</returns>
  ''' <remarks></remarks>
  Private Function MeVersionToString(ByVal version As Integer) As String
    Return [String].Format("{0}.{1}.{2}.{3}", version >> 24, &HFF And (version >> 16), &HFF And (version >> 8), &HFF And version)
  End Function

#End Region

End Class
