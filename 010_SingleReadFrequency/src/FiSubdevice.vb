''' <summary>
''' One frequency input sub-device as found during enumeration.
''' </summary>
Public Class FiSubdevice

    Public deviceName As String
    Public deviceIndex As Integer
    Public subdevIndex As Integer
    Public numOfChannels As Integer

    Public Sub New(deviceName As String, deviceIndex As Integer, subdevIndex As Integer, numOfChannels As Integer)
        Me.deviceName = deviceName
        Me.deviceIndex = deviceIndex
        Me.subdevIndex = subdevIndex
        Me.numOfChannels = numOfChannels
    End Sub

End Class
