Imports System.IO.Ports
Imports System.Text

''' <summary>
''' The USB/serial layer XPVn_Support calls: a SerialPort on the port GetSerialPortNames finds.
''' One byte is one Char through code page 1252, the ANSI page VB's Chr and Asc use here. Calls
''' come from timer ticks, so nothing waits for the device.
''' </summary>
Module USBLayer

    Public USBPortName As String = ""
    Private Port As SerialPort
    Private ReadOnly PortEncoding As Encoding = Encoding.GetEncoding(1252)
    ' The reset line stays high (device running) unless USB_Reset_Line drives it low.
    Private ResetLineLevel As Boolean = True

    Public Function Open_USB_Device(ByVal BaudRate As Integer) As String
        If Port IsNot Nothing AndAlso Port.IsOpen AndAlso Port.BaudRate = BaudRate Then Return USBisOpen
        Close_USB_Port()
        GetSerialPortNames()
        If USBPortName = "" Then Return "No USB interface device found."
        Try
            Port = New SerialPort(USBPortName, BaudRate, Parity.None, 8, StopBits.One)
            Port.Handshake = Handshake.None
            Port.ReadTimeout = 50
            Port.WriteTimeout = 50
            Port.DtrEnable = ResetLineLevel
            Port.Open()
            Return USBisOpen
        Catch ex As Exception
            Port = Nothing
            Return "USB device " & USBPortName & " could not be opened at " & BaudRate & " baud: " & ex.Message
        End Try
    End Function

    Public Sub USB_write(ByVal Data As String)
        If Port Is Nothing OrElse Not Port.IsOpen OrElse String.IsNullOrEmpty(Data) Then Exit Sub
        Try
            Dim bytes As Byte() = PortEncoding.GetBytes(Data)
            Port.Write(bytes, 0, bytes.Length)
        Catch ex As TimeoutException
        Catch ex As Exception
            PortLost()
        End Try
    End Sub

    ''' <summary>Status 0 = read OK (also when nothing waits), 1 = no port open, 2 = the device has gone.</summary>
    Public Function USB_read(ByRef Status As Integer) As String
        Status = 0
        If Port Is Nothing OrElse Not Port.IsOpen Then
            Status = 1
            Return ""
        End If
        Try
            Dim count As Integer = Port.BytesToRead
            If count = 0 Then Return ""
            Dim bytes(count - 1) As Byte
            count = Port.Read(bytes, 0, count)
            Return PortEncoding.GetString(bytes, 0, count)
        Catch ex As Exception
            PortLost()
            Status = 2
            Return ""
        End Try
    End Function

    Public Sub USB_Purge()
        If Port Is Nothing OrElse Not Port.IsOpen Then Exit Sub
        Try
            Port.DiscardInBuffer()
            Port.DiscardOutBuffer()
        Catch ex As Exception
            PortLost()
        End Try
    End Sub

    ''' <summary>Drives DTR, the device's reset line: True = high (asserted), False = low.</summary>
    Public Sub USB_Reset_Line(ByVal Level As Boolean)
        ResetLineLevel = Level
        If Port Is Nothing OrElse Not Port.IsOpen Then Exit Sub
        Try
            Port.DtrEnable = Level
        Catch ex As Exception
            PortLost()
        End Try
    End Sub

    Public Sub Close_USB_Port()
        If Port Is Nothing Then Exit Sub
        Try
            Port.Close()
        Catch ex As Exception
        End Try
        Port.Dispose()
        Port = Nothing
    End Sub

    ''' <summary>
    ''' "!!!" first when no interface device is listed. An open port that is no longer listed has
    ''' been unplugged: it is closed and USBDisconnection is set.
    ''' </summary>
    Public Function Is_USB_Device_Connected() As String
        Dim openPort As String = ""
        If Port IsNot Nothing AndAlso Port.IsOpen Then openPort = Port.PortName
        GetSerialPortNames()
        If openPort <> "" AndAlso USBPortName <> openPort Then PortLost()
        If USBPortName = "" Then Return "!!! No USB interface device found."
        Return "USB interface device found on " & USBPortName & "."
    End Function

    Private Sub PortLost()
        USBDisconnection = True
        Close_USB_Port()
    End Sub
End Module
