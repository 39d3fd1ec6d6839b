' Button and combo box handlers that drive the AxUSBRELX1 control: they set relay states, send I2C
' writes and byte streams, read and write EEPROM text, and turn two-byte responses into a voltage
' or temperature. Form load picks the combo box entries, which pushes the device number and bus
' speed to the control before any button is used. Ledstatus is the only value kept between clicks.
Imports TALLELIN

Public Class Form1

    Private SweepDir As Boolean
    ''' <summary>
    ''' Holds one set bit that moves right on each Button11 click: 128, 64 … 1, then back to 128. It
    ''' starts at 0, so the first click gives 128.
    ''' </summary>
    Dim Ledstatus As Int64

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Setting SelectedIndex raises SelectedIndexChanged, so both handlers below run once at
        ' startup.
        ComboBox1.SelectedIndex = 0
        ComboBox2.SelectedIndex = 1

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        ' Combo box entry 0 maps to -1 and entry n maps to n-1.
        AxUSBRELX1.REL_DeviceNo = ComboBox1.SelectedIndex - 1

    End Sub

 
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        AxUSBRELX1.I2C_Write(32, 0, 0)    ' SLAVE ADDRESS 20, DEVCONFIG register = "0"
        If Ledstatus < 2 Then
            Ledstatus = 128
        Else
            ' Halves the bit, for example 64 becomes 32; powers of two divide exactly, so no
            ' rounding occurs.
            Ledstatus = Ledstatus / 2
        End If


        AxUSBRELX1.I2C_Write(32, &H9, CInt(Ledstatus))
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        Dim X As Object
        X = ""
        ' X is an Object so the control can fill it in by reference.
        AxUSBRELX1.I2C_ReadEEPROM(1, 0, 7, X)      ' 1 byte wide EEprom type, start address 0 , 7 byte length


        Label4.Text = CStr(X)

    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Dim R, X As String
        Dim I As Integer
        R = TextBox1.Text
        X = ""
        For I = 1 To Len(R)
            ' Each character becomes its hex code and a space, so "AB" gives "41 42 ". Codes below
            ' 16 get no leading zero.
            X = X & Hex(Asc(Mid(R, I, 1))) & " "
        Next I

        AxUSBRELX1.I2C_WriteEEPROM(1, 0, X)
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click

        Dim ADC_HB As Object
        Dim H As Int64
        Dim N As Int64
        Dim LL As Int64
        Dim ADC_LB As Object
        Dim LineStream As Object
        Dim Response As Object
        LineStream = "9A"
        Response = ""
        AxUSBRELX1.I2C_Stream(LineStream, 2, Response)

        ' The response is read as text in the form "HH LL": characters 1-2 and 4-5, skipping the
        ' separator.
        ADC_HB = Mid(CStr(Response), 1, 2)
        ADC_LB = Mid(CStr(Response), 4, 2)

        AxUSBRELX1.HexToValue(ADC_HB, H)
        AxUSBRELX1.HexToValue(ADC_LB, N)

        ' For example, H=8 and N=0 give 2048, which scales to about 2.506 V.
        LL = (H * 256) + N
        Dim Va As Single
        Va = ((LL * 5.01) / 4095)

        Label5.Text = Va.ToString + " V"
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click

        Dim L As Int64
        Dim G As Int64
        Dim DAC_HB, DAC_LB As Byte
        Dim LineStream, Response As Object
        For L = 0 To 1023
            ' Scales 0..1023 to 0..65472 in steps of 64. For example, L=1023 gives &HFFC0, so the
            ' high byte is FF and the low byte is C0.
            G = L * 64
            DAC_HB = CByte((G And &HFF00&) / 256)
            DAC_LB = CByte(G And &HFF)

            ' Hex adds no padding, so a zero byte is sent as "0", not "00".
            LineStream = "90 00 " & Hex(DAC_HB) & " " & Hex(DAC_LB)

            Response = ""
            AxUSBRELX1.I2C_Stream(LineStream, _
                      0, Response)    ' 0 bytes responds
            Label3.Text = Format((L / 1023) * 100, "000") & "%"
            ' Forces a repaint because the loop keeps the UI thread busy until the ramp ends.
            Label3.Update()

        Next L

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("http://www.vendor.example/product_info.php?pName=microchip-ic-board-p-17&cName=hardware-ic-twi-c-2_13&language=en")
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' The index is cast straight to the enum, so the combo box items must be in the same order
        ' as TxI2C_Speed.
        AxUSBRELX1.I2C_Speed = CType(Me.ComboBox2.SelectedIndex, TxI2C_Speed)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim D, D1 As Int64
        Dim LineStream, Response, T_MI, T_LS As Object

        AxUSBRELX1.I2C_Write(73, 1, &H20)
        LineStream = "92 00"


        Response = ""
        AxUSBRELX1.I2C_Stream(LineStream, _
                   2, Response)

        T_MI = Mid(CStr(Response), 1, 2)
        T_LS = Mid(CStr(Response), 4, 2)

        AxUSBRELX1.HexToValue(T_MI, D)
        AxUSBRELX1.HexToValue(T_LS, D1)
        ' Treats the high byte as two's complement, so 230 becomes -26.
        If D > 127 Then D = D - 256

        Dim TempInC As Single
        ' Signed whole degrees plus the second byte as 1/256 fractions; e.g. 19 and 128 give 19.50,
        ' 255 and 128 give -0.50.
        TempInC = (D + (D1 / 256))
        Label6.Text = Format(TempInC, "0.00") + "°C" + " " + Response + "hex"

    End Sub

    Private Sub AxUSBRELX1_OnRelayStatusChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles AxUSBRELX1.OnRelayStatusChange
        ' Refreshes the label whenever the control reports a relay change, including changes made
        ' by the buttons below.
        Label1.Text = "Status = " + AxUSBRELX1.REL_Status.ToString
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        AxUSBRELX1.REL_Status = &HFF
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        AxUSBRELX1.REL_Status = &H0
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        AxUSBRELX1.REL_Status = Not (AxUSBRELX1.REL_Status)
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Any nonzero REL_1 turns relay 1 off and zero turns it on, so each click toggles it.
        If (AxUSBRELX1.REL_1) Then
            AxUSBRELX1.REL_1 = 0
        Else
            AxUSBRELX1.REL_1 = 1
        End If
    End Sub
End Class
