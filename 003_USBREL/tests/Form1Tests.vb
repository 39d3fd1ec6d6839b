Imports System.Windows.Forms
Imports TALLELIN
Imports Xunit

' Mono's Windows Forms wants one UI thread at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly Form As Form1

    Public Sub New()
        Environment.SetEnvironmentVariable("USBLRBX_I2C", "4D=08 00;49=13 80")
        Form = New Form1
        Form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub

    ' The form's control of that name, late bound.
    Private Function F(name As String) As Object
        Return Form.Controls.Find(name, True)(0)
    End Function

    Private Function Ax() As AxTALLELIN.AxUSBLRBX
        Return F("AxUSBRELX1")
    End Function

    ' Clicks a button on its tab, as a user would.
    Private Sub Click(name As String)
        CType(F("TabControl1"), TabControl).SelectedTab = F(name).Parent
        F(name).PerformClick()
    End Sub

    ' What the board's bus gives back for a stream line.
    Private Function Bus(line As String, count As Integer) As String
        Dim response As Object = ""
        Ax.I2C_Stream(line, count, response)
        Return response
    End Function

    <Fact>
    Public Sub J1_StartShowsBothTabsNoDeviceAndNormalSpeed()
        Assert.Equal("USB REL demo", Form.Text)
        Assert.Equal("REL demo", F("TabPage1").Text)
        Assert.Equal("I²C (TWI) demo", F("TabPage2").Text)
        Assert.Equal(-1, Ax.REL_DeviceNo)
        Assert.Equal(TxI2C_Speed.Normal100kHz, Ax.I2C_Speed)
    End Sub
End Class
