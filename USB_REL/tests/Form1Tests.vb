Imports System.Windows.Forms
Imports TALLELIN
Imports Xunit

' Mono's Windows Forms wants one UI thread at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets a fresh instance, so the constructor's form and preset apply to one test only,
''' and Dispose closes that form afterwards.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The form under test. ReadTempShowsDegreesAndBytes replaces it in mid-test, so Dispose always
    ''' closes whichever form is current.
    ''' </summary>
    Private Form As Form1

    Public Sub New()
        Start("4D=08 00;49=13 80")
    End Sub

    ' Starts the program on a board whose sensors read as the preset says.
    Private Sub Start(preset As String)
        ' This is a process-wide variable, which is another reason the tests must not run in
        ' parallel. It is set before the form is built.
        Environment.SetEnvironmentVariable("USBLRBX_I2C", preset)
        Form = New Form1
        Form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub

    ' The form's control of that name, late bound.
    Private Function F(name As String) As Object
        ' The search is recursive, so controls nested in tab pages are found. The first match is
        ' taken, and a name that matches nothing throws on the index. The result is Object, so
        ' callers use it late bound.
        Return Form.Controls.Find(name, True)(0)
    End Function

    Private Function Ax() As AxTALLELIN.AxUSBLRBX
        Return F("AxUSBRELX1")
    End Function

    ' Clicks a button on its tab, as a user would.
    Private Sub Click(name As String)
        ' PerformClick does nothing for a button that cannot be selected, and a button on a tab
        ' that is not showing cannot be, so its tab is shown first.
        CType(F("TabControl1"), TabControl).SelectedTab = F(name).Parent
        F(name).PerformClick()
    End Sub

    ' What the board's bus gives back for a stream line.
    Private Function Bus(line As String, count As Integer) As String
        Dim response As Object = ""
        ' The response comes back as space-separated hex bytes, one for each counted byte, such as
        ' "41 42 00" for a count of 3.
        Ax.I2C_Stream(line, count, response)
        Return response
    End Function

    <Fact>
    Public Sub StartShowsBothTabsNoDeviceAndNormalSpeed()
        Assert.Equal("USB REL demo", Form.Text)
        Assert.Equal("REL demo", F("TabPage1").Text)
        Assert.Equal("I²C (TWI) demo", F("TabPage2").Text)
        ' Before any choice is made, no device is selected.
        Assert.Equal(-1, Ax.REL_DeviceNo)
        Assert.Equal(TxI2C_Speed.Normal100kHz, Ax.I2C_Speed)
    End Sub

    <Fact>
    Public Sub DeviceChoiceSetsIndexLessOne()
        F("ComboBox1").SelectedIndex = 3
        ' Index 3 gives device 2. Only index 1, device 0, reaches the board in these tests.
        Assert.Equal(2, Ax.REL_DeviceNo)
    End Sub

    <Fact>
    Public Sub AllRelaysOnAndOff()
        F("ComboBox1").SelectedIndex = 1
        Click("Button1")
        Assert.Equal(&HFF, Ax.REL_Status)
        Click("Button3")
        Assert.Equal(0, Ax.REL_Status)
    End Sub

    <Fact>
    Public Sub ToggleAllKeepsToTheEightRelays()
        F("ComboBox1").SelectedIndex = 1
        Click("Button4")
        ' If the toggle used more than eight bits, the first click would not give exactly &HFF,
        ' and the second click would not return to 0.
        Assert.Equal(&HFF, Ax.REL_Status)
        Click("Button4")
        Assert.Equal(0, Ax.REL_Status)
    End Sub

    <Fact>
    Public Sub ToggleRel1FlipsOnlyTheFirstRelay()
        F("ComboBox1").SelectedIndex = 1
        Click("Button1")
        Click("Button5")
        ' &HFE is 254, which is all relays on except bit 0.
        Assert.Equal(&HFE, Ax.REL_Status)
        Click("Button5")
        Assert.Equal(&HFF, Ax.REL_Status)
    End Sub

    <Fact>
    Public Sub RelayStatusChangeShowsTheStatus()
        F("ComboBox1").SelectedIndex = 1
        Click("Button1")
        Assert.Equal("Status = 255", F("Label1").Text)
        Click("Button5")
        Assert.Equal("Status = 254", F("Label1").Text)
    End Sub

    <Fact>
    Public Sub LedBlinkWalksOneBitAndWraps()
        F("ComboBox1").SelectedIndex = 1
        ' The lit bit walks from bit 7 down to bit 0, and the ninth click wraps it back to bit 7.
        For Each expected As String In {"80", "40", "20", "10", "08", "04", "02", "01", "80"}
            Click("Button11")
            Assert.Equal(expected, Bus("40 09", 1))
        Next
        Assert.Equal("00", Bus("40 00", 1))
    End Sub

    <Fact>
    Public Sub WriteEepromWritesTheTextsBytes()
        F("ComboBox1").SelectedIndex = 1
        F("TextBox1").Text = "AB"
        Click("Button13")
        ' The third byte reads 00, so nothing past the text's two bytes was written.
        Assert.Equal("41 42 00", Bus("A0 00", 3))
    End Sub

    <Fact>
    Public Sub ReadEepromShowsSevenBytes()
        F("ComboBox1").SelectedIndex = 1
        F("TextBox1").Text = "AB"
        Click("Button13")
        Click("Button12")
        Assert.Equal("41 42 00 00 00 00 00", F("Label4").Text)
    End Sub

    <Fact>
    Public Sub ReadAdcShowsVolts()
        F("ComboBox1").SelectedIndex = 1
        Click("Button14")
        Assert.Equal("2.505612 V", F("Label5").Text)
    End Sub

    <Fact>
    Public Sub SweepDacEndsAtFullScale()
        F("ComboBox1").SelectedIndex = 1
        Click("Button15")
        Assert.Equal("100%", F("Label3").Text)
        Assert.Equal("FF C0", Bus("90 00", 2))
    End Sub

    <Fact>
    Public Sub ReadTempShowsDegreesAndBytes()
        F("ComboBox1").SelectedIndex = 1
        Click("Button2")
        ' Byte 13 hex is 19 degrees, and 80 hex in the low byte adds the half, giving 19.50.
        Assert.Equal("19.50°C 13 80hex", F("Label6").Text)
        ' Below zero the high byte's sign bit is set.
        Form.Dispose()
        Start("49=FF 80")
        F("ComboBox1").SelectedIndex = 1
        Click("Button2")
        ' FF read as a signed byte is -1, and the half from 80 brings it to -0.50.
        Assert.Equal("-0.50°C FF 80hex", F("Label6").Text)
    End Sub

    <Fact>
    Public Sub SpeedListSetsTheSpeedInItsOrder()
        F("ComboBox2").SelectedIndex = 3
        Assert.Equal(TxI2C_Speed.High750kHz, Ax.I2C_Speed)
        F("ComboBox2").SelectedIndex = 0
        Assert.Equal(TxI2C_Speed.Slow20kHz, Ax.I2C_Speed)
    End Sub

    <Fact>
    Public Sub ButtonsChangeNothingWithoutABoard()
        For Each device As Integer In {0, 2}
            F("ComboBox1").SelectedIndex = device
            Click("Button1")
            Click("Button13")
            Click("Button12")
            ' Label1 still shows its starting text, so no status change was raised.
            Assert.Equal("DAC A", F("Label1").Text)
            Assert.Equal("", F("Label4").Text)
        Next
        F("ComboBox1").SelectedIndex = 1
        Assert.Equal(0, Ax.REL_Status)
        ' Device 0 is still untouched, which shows that clicks on indices 0 and 2 never reached
        ' it.
        Assert.Equal("00", Bus("A0 00", 1))
    End Sub

    <Fact>
    Public Sub WriteEepromTakesOneDigitBytesAndNoByteForEmptyText()
        F("ComboBox1").SelectedIndex = 1
        F("TextBox1").Text = vbTab & "A"
        Click("Button13")
        ' A tab character is written as the single byte 09 and shown padded to two digits.
        Assert.Equal("09 41", Bus("A0 00", 2))
        F("TextBox1").Text = ""
        Click("Button13")
        ' An empty text writes no byte, so the earlier contents remain.
        Assert.Equal("09 41", Bus("A0 00", 2))
    End Sub
End Class
