Option Explicit On

Module Module1

    Public USBObject As Integer
    Public DeviceCount As Short
    Public DeviceType As Short
    Public DeviceTypeString As String
    Public SelectedSensor As Integer

    Public Structure Sensorentype 'beinhaltet die Liste der am USB gefundenen Thermoelemente
        Dim Seriennummer As Integer 'Nummer des Thermoelements
        ''' <summary>
        ''' Holds the Integer returned by ClewareGetVersion.
        ''' </summary>
        Dim Version As Object 'Verzicht auf Byte-Array da dies noch komplizierter zu vergleichen sein könnte. Version wird unifizert
        Dim Type As Short 'Typ der Einheit
        Dim Typestring As String 'Typbezeichnung
        Dim Value As Double 'abgefragter Wert, meist Temperatur
        Dim Realname_Short As String 'Name der Einheit
        Dim Realname_Long As String 'langer Name (kurz + Ort)
        Dim Enabled As Boolean 'wird in comboBox1 aufgelistet
    End Structure
    ''' <summary>
    ''' Indices 0..254 give 255 entries.
    ''' </summary>
    Public Sensoren(254) As Sensorentype 'Liste der Temperatursensoren

    ' Data output Pins (Control)
    Public Const SWITCH_0 As Short = 16
    Public Const SWITCH_1 As Short = 17
    Public Const SWITCH_2 As Short = 18
    Public Const SWITCH_3 As Short = 19

    Public Declare Function ClewareInit Lib "usbaccess.dll" Alias "_FCWInitObject@0" () As Integer ' LIBRARY_INIT
    Public Declare Function ClewareUnInit Lib "usbaccess.dll" Alias "_FCWUnInitObject@4" (ByVal USBObject As Integer) As Integer ' LIBRARY_INIT
    Public Declare Function ClewareOpen Lib "usbaccess.dll" Alias "_FCWOpenCleware@4" (ByVal USBObject As Integer) As Integer ' SEARCH_DEVICE
    Public Declare Function ClewareClose Lib "usbaccess.dll" Alias "_FCWCloseCleware@4" (ByVal USBObject As Integer) As Integer ' CLOSE_DEVICE

    Public Declare Function ClewareGetType Lib "usbaccess.dll" Alias "_FCWGetUSBType@8" (ByVal USBObject As Integer, ByVal deviceNo As Short) As Integer ' READ_STATE
    Public Declare Function ClewareStartDevice Lib "usbaccess.dll" Alias "_FCWStartDevice@8" (ByVal USBObject As Integer, ByVal deviceNo As Short) As Integer
    Public Declare Function ClewareGetSerial Lib "usbaccess.dll" Alias "_FCWGetSerialNumber@8" (ByVal USBObject As Integer, ByVal deviceNo As Short) As Integer
    Public Declare Function ClewareGetVersion Lib "usbaccess.dll" Alias "_FCWGetVersion@8" (ByVal USBObject As Integer, ByVal deviceNo As Short) As Integer
    Public Declare Function ClewareRecover Lib "usbaccess.dll" Alias "_FCWRecover@8" (ByVal USBObject As Integer, ByVal deviceNo As Short) As Integer ' reset the device
    Public Declare Function ClewareReset Lib "usbaccess.dll" Alias "_FCWResetDevice@8" (ByVal USBObject As Integer, ByVal deviceNo As Short) As Integer ' reset the controler
    Public Declare Function ClewareGetDLLVersion Lib "usbaccess.dll" Alias "_FCWGetDLLVersion@0" () As Integer


    'UsbTempHumVolt
    Public Declare Function ClewareTemp Lib "usbaccess.dll" Alias "_FCWDGetTemperature@8" (ByVal USBObject As Integer, ByVal deviceNo As Short) As Double ' READ_DATA
    Public Declare Function ClewareHumidity Lib "usbaccess.dll" Alias "_FCWDGetHumidity@8" (ByVal USBObject As Integer, ByVal deviceNo As Short) As Double ' READ_DATA

    'UsbSwitch
    Public Declare Function ClewareSetSwitch Lib "usbaccess.dll" Alias "_FCWSetSwitch@16" (ByVal USBObject As Integer, ByVal deviceNo As Short, ByVal Switch_ID As Short, ByVal onoff As Short) As Short
    Public Declare Function ClewareGetSwitch Lib "usbaccess.dll" Alias "_FCWGetSwitch@12" (ByVal USBObject As Integer, ByVal deviceNo As Short, ByVal SWITCH_IDs As Integer) As Short
    Public Declare Function ClewareGetCounter Lib "usbaccess.dll" Alias "_FCWGetCounter@12" (ByVal USBObject As Integer, ByVal deviceNo As Short, ByVal Counter As Integer) As Short
    Public Declare Function ClewareGetMultiSwitch Lib "usbaccess.dll" Alias "_FCWGetMultiSwitch@20" (ByVal USBObject As Integer, ByVal deviceNo As Short, ByRef Mask As Integer, ByRef Value As Integer, ByVal Seq As Integer) As Short

    <STAThread()>
    Sub Main()
        SelectedSensor = -1
        USBObject = ClewareInit()
        DeviceCount = CShort(ClewareOpen(USBObject))

        hauptform.ShowDialog()

        ' Close comes before UnInit, while the library object still exists. End then stops the
        ' process.
        ClewareClose(USBObject)
        ClewareUnInit(USBObject)
        End
    End Sub

    Public Sub inzwischen_sensorenlesen()

        ' Close and reopen so DeviceCount comes from a fresh open before the list is rebuilt.
        ClewareClose(USBObject)
        DeviceCount = CShort(ClewareOpen(USBObject))
        sensorenlesen()

    End Sub

    Public Sub sensorenlesen()
        Dim x

        'Bestimmen, welche Sensoren angeschlossen sind
        Array.Clear(Sensoren, 0, Sensoren.Length)
        If DeviceCount > 0 Then
            ' The entries of the last scan are cleared first, then entries 0..DeviceCount-1 are
            ' rewritten. A count above 255 runs past the end of Sensoren.
            For x = 0 To DeviceCount - 1
                DeviceTypeString = ""
                DeviceType = CShort(ClewareGetType(USBObject, CShort(x)))

                ' A type code not listed here leaves DeviceTypeString empty.
                If DeviceType = 48 Then
                    DeviceTypeString = "USB Contact"
                End If
                If DeviceType = 40 Then
                    DeviceTypeString = "USB Switch 4"
                End If
                If DeviceType = 16 Then
                    DeviceTypeString = "USB Temp"
                End If
                If DeviceType = 32 Then
                    DeviceTypeString = "USB Humidity"
                End If
                If DeviceType = 8 Then
                    DeviceTypeString = "USB Switch"
                End If
                'start the humidity sensors
                If DeviceType = 32 Then
                    ClewareStartDevice(USBObject, CShort(x))
                End If

                With Sensoren(x)
                    .Enabled = True
                    .Type = DeviceType
                    .Typestring = DeviceTypeString
                    .Seriennummer = ClewareGetSerial(USBObject, CShort(x))
                    .Version = ClewareGetVersion(USBObject, CShort(x))
                End With

            Next
        End If

    End Sub

    ''' <summary>
    ''' The controller is reset and the code waits before every switch command.
    ''' </summary>
    Public Sub SwitchOn(ByRef Sensor As Integer, ByRef device As Short)
        ClewareReset(USBObject, CShort(Sensor))
        warte(2)

        ' Values outside 1..4 switch nothing, but the controller has already been reset.
        Select Case device
            Case 1
                ClewareSetSwitch(USBObject, CShort(Sensor), SWITCH_0, 1)
            Case 2
                ClewareSetSwitch(USBObject, CShort(Sensor), SWITCH_1, 1)
            Case 3
                ClewareSetSwitch(USBObject, CShort(Sensor), SWITCH_2, 1)

            Case 4
                ClewareSetSwitch(USBObject, CShort(Sensor), SWITCH_3, 1)
        End Select
    End Sub

    Public Sub SwitchOff(ByRef Sensor As Integer, ByRef device As Short)
        ClewareReset(USBObject, CShort(Sensor))
        warte(2)

        Select Case device

            Case 1
                ClewareSetSwitch(USBObject, CShort(Sensor), SWITCH_0, 0)
            Case 2
                ClewareSetSwitch(USBObject, CShort(Sensor), SWITCH_1, 0)
            Case 3
                ClewareSetSwitch(USBObject, CShort(Sensor), SWITCH_2, 0)
            Case 4
                ClewareSetSwitch(USBObject, CShort(Sensor), SWITCH_3, 0)
        End Select
    End Sub

    Public Function ReadTemp(ByRef Sensor As Integer) As Double
        Dim Sollwert As Double = 0
        Dim readtemp_counter As Integer = 0

read100:
        Sollwert = ClewareTemp(USBObject, CShort(Sensor))

        ' -200 is treated as a failed read. Each failure resets the controller and waits before
        ' retrying, up to four reads.
        If Sollwert = -200 Then
            ClewareReset(USBObject, CShort(Sensor))
            warte(2)

            readtemp_counter += 1
            If readtemp_counter < 4 Then GoTo read100

        Else
            ReadTemp = Sollwert
            If readtemp_counter = 4 Then ReadTemp = -1
            Exit Function
        End If

        ClewareRecover(USBObject, CShort(Sensor))
        warte(2)
        ClewareReset(USBObject, CShort(Sensor))
        warte(2)
        ReadTemp = ClewareTemp(USBObject, CShort(Sensor))
        ' This line is only reached after four failed reads; if the read after the recovery fails
        ' too, the result is -1.
        If ReadTemp = -200 Then ReadTemp = -1

    End Function

    Public Function ReadHumidity(ByRef Sensor As Integer) As Double
        Dim Sollwert As Double = 0
        Dim readhumidity_counter As Integer = 0

read200:
        Sollwert = ClewareHumidity(USBObject, CShort(Sensor))

        ' Unlike ReadTemp, humidity retries have no reset or wait between reads.
        If Sollwert = -200 Then
            readhumidity_counter += 1
            If readhumidity_counter < 4 Then GoTo read200

        Else
            ReadHumidity = Sollwert
            If readhumidity_counter = 4 Then ReadHumidity = -1
            Exit Function
        End If

        Sollwert = ClewareHumidity(USBObject, CShort(Sensor))
        ReadHumidity = Sollwert
        ' This is only reached after four -200 results; if the fifth read fails too, -1 is returned.
        If Sollwert = -200 Then ReadHumidity = -1

    End Function

    Public Sub warte(ByRef zeit) 'wartet die in sekunden angegebene Zeitspanne
        Dim jetzt As Double 'Zeitpunkt des Aufrufs
        Dim warte1 As Double 'die zu wartende Zeitspanne

        ' Dividing by 3 makes the wait a third of the argument, so warte(2) waits about 0.67 s.
        ' DoEvents keeps handling form events during the wait, so handlers can run in the middle
        ' of any caller. Timer counts the seconds since midnight, so the time passed is taken modulo
        ' a day.
        warte1 = CDbl(zeit / 3)
        jetzt = Microsoft.VisualBasic.DateAndTime.Timer

        Do Until (Microsoft.VisualBasic.DateAndTime.Timer - jetzt + 86400) Mod 86400 >= warte1
            System.Windows.Forms.Application.DoEvents()
        Loop

    End Sub

    Public Function GetSwitch(ByRef Sensor As Integer, ByRef SwitchID As Integer) As Short
        Dim SWITCH_IDs As Integer
        ' Maps channel 1..4 to 16..19, the same IDs as SWITCH_0..SWITCH_3. For example, SwitchID 3
        ' gives 18.
        SWITCH_IDs = 15 + SwitchID
        GetSwitch = ClewareGetSwitch(USBObject, CShort(Sensor), SWITCH_IDs)
    End Function

    Public Function GetMultiSwitch(ByRef Sensor As Integer) As String
        Dim Mask As Integer
        Dim Value As Integer
        Dim Seq As Integer
        Seq = 0
        ClewareGetMultiSwitch(USBObject, CShort(Sensor), Mask, Value, Seq)
        ' Str puts a leading space before non-negative numbers. Value 5 with Mask 15 gives "Value=
        ' 5   Mask= 15".
        Return "Value=" & Str(Value) & "   Mask=" & Str(Mask)
    End Function


End Module
