''' <summary>
''' One measuring range of an analog sub-device and the texts that show it.
''' </summary>
Public Class AnalogRange

  Public physicalMin As Double
  Public physicalMax As Double
  Public digitalMax As Integer
  Public displayUnit As String
  Public displayRange As String

  Public Sub New(ByVal unit As Integer, ByVal digitalMax As Integer, ByVal physicalMin As Double, ByVal physicalMax As Double)
    Me.physicalMin = physicalMin
    Me.physicalMax = physicalMax
    Me.digitalMax = digitalMax
    ' The volt unit code shows as V; the other unit the devices report is the ampere.
    displayUnit = If(unit = &H170001, "V", "A")
    displayRange = String.Format("{0:0.000} {2} ... {1:0.000} {2}", physicalMin, physicalMax, displayUnit)
  End Sub

End Class
