''' <summary>
''' One analog input sub-device as found during enumeration, with its ranges in driver order, so
''' that a range's list index is also its range number.
''' </summary>
Public Class AiSubdevice

  Public deviceName As String
  Public deviceIndex As Integer
  Public subdevIndex As Integer
  Public numOfChannels As Integer
  Private ranges As New List(Of AnalogRange)

  Public Sub New(ByVal deviceName As String, ByVal deviceIndex As Integer, ByVal subdevIndex As Integer, ByVal numOfChannels As Integer)
    Me.deviceName = deviceName
    Me.deviceIndex = deviceIndex
    Me.subdevIndex = subdevIndex
    Me.numOfChannels = numOfChannels
  End Sub

  Public Sub AddRange(ByVal unit As Integer, ByVal digitalMax As Integer, ByVal physicalMin As Double, ByVal physicalMax As Double)
    ranges.Add(New AnalogRange(unit, digitalMax, physicalMin, physicalMax))
  End Sub

  Public Function GetRangeCount() As Integer
    Return ranges.Count
  End Function

  Public Function GetAnalogRange(ByVal idxRange As Integer) As AnalogRange
    Return ranges(idxRange)
  End Function

End Class
