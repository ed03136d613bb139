''' <summary>
''' Opens one of the Visual Basic windows in process and drives it as its user does (needs an X
''' display), on a device description written for the test; DEVICE_LOG catches what the device is
''' told to output.
''' </summary>
Public Class FormDriver
    Implements IDisposable

    ''' <summary>
    ''' The tests always put Plugged first and Unplugged after it, so Test Board is device 0 and the
    ''' windows report device 1 as not plugged in; timer_base 1000000 is what turns seconds into
    ''' ticks in the frequency tests.
    ''' </summary>
    Public Const Plugged As String = "device Test Board" & vbLf & "description Board for the tests" & vbLf & "driver testdrv" & vbLf &
        "driver_version 0x01020304" & vbLf & "info 1 2 3 4 5 6 7 0x1B0001" & vbLf & "timer_base 1000000" & vbLf
    Public Const Unplugged As String = "device Spare Board" & vbLf & "description Board that is not plugged in" & vbLf & "driver testdrv" & vbLf &
        "driver_version 0x01020304" & vbLf & "info 1 2 3 4 5 6 7 0x1B0002" & vbLf & "timer_base 1000000" & vbLf
    ''' <summary>Sub-devices for every window: AI 0, FI 1, FO 2 (port configuration) and FO 3.</summary>
    Public Const Subdevices As String = "subdevice 0x180002 0x190004 2 0" & vbLf & "range 0x170001 -10 10 65535" & vbLf &
        "range 0x170001 0 10 65535" & vbLf & "voltages 1 2.5" & vbLf &
        "subdevice 0x18000A 0x190004 2 0" & vbLf & "signal 0 0.001 0.00025" & vbLf &
        "subdevice 0x180009 0x190004 2 16" & vbLf & "subdevice 0x180009 0x190004 1 0" & vbLf

    ''' <summary>
    ''' GetTempFileName creates both files; the constructor deletes the log again, so Log reads
    ''' empty until the device is told something.
    ''' </summary>
    Private ReadOnly descriptionFile As String = Path.GetTempFileName()
    Private ReadOnly logFile As String = Path.GetTempFileName()
    Public ReadOnly Form As Form

    ''' <summary>
    ''' The environment variables are process-wide and are set before the window is created and
    ''' shown, so its device search at start-up already reads this description.
    ''' </summary>
    Public Sub New(window As String, description As String)
        File.WriteAllText(descriptionFile, description)
        File.Delete(logFile)
        Environment.SetEnvironmentVariable("DEVICE_DESCRIPTION", descriptionFile)
        Environment.SetEnvironmentVariable("DEVICE_LOG", logFile)
        ' Any code other than 009 and 010 opens the frequency output window.
        Select Case window
            Case "009"
                Form = New Single_Read_Analog.frmMain()
            Case "010"
                Form = New Single_Read_Frequency.frmMain()
            Case Else
                Form = New Single_Write_Frequency.frmMain()
        End Select
        Form.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Searches all nested controls by name; a missing name throws on the (0) index, and a control
    ''' of another type fails the cast.
    ''' </summary>
    Public Function [Get](Of T As Control)(name As String) As T
        Return CType(Form.Controls.Find(name, True)(0), T)
    End Function

    Public ReadOnly Property Output As String
        Get
            ' Carriage returns are dropped so expected texts can use vbLf alone.
            Return [Get](Of TextBox)("textBoxInfo").Text.Replace(vbCr, "")
        End Get
    End Property

    Public ReadOnly Property Log As String
        Get
            Return If(File.Exists(logFile), File.ReadAllText(logFile), "")
        End Get
    End Property

    Public Function Click(button As String) As String
        [Get](Of Button)(button).PerformClick()
        Application.DoEvents()
        Return Output
    End Function

    ''' <summary>Clicks Info, answers the box it opens with OK and returns that box.</summary>
    Public Function ClickInfo() As Form
        ' The timer starts before the click so it can tick while Info is being handled; each tick
        ' takes any open form other than the window as the about box, presses its OK button and
        ' stops, and if no box appeared, Nothing is returned.
        Dim about As Form = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each open As Form In Application.OpenForms
                    If open IsNot Form Then about = open
                Next
                If about IsNot Nothing Then
                    timer.Stop()
                    CType(about.Controls.Find("btnOK", True)(0), Button).PerformClick()
                End If
            End Sub
        timer.Start()
        Click("btnAbout")
        Return about
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' One test closes the window itself, so it is closed here only if still open; the
        ' temporary files are removed either way.
        If Not Form.IsDisposed Then Form.Close()
        File.Delete(descriptionFile)
        File.Delete(logFile)
    End Sub

End Class
