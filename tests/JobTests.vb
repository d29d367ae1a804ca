'Jeder Test läuft durch Module1 und hauptform gegen den USB-Stand-in aus stubs/, dessen Geräte er in Datei schreibt.
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Temporary file with one device per line; tests rewrite it to change the devices, and Dispose
    ''' deletes it along with the ".tz" file written by Ortszeit.
    ''' </summary>
    Private ReadOnly Datei As String = Path.GetTempFileName()
    Private Fenster As hauptform

    'startet wie Sub Main Bibliothek und Fenster mit den angegebenen Geräten
    Private Function Starten(ParamArray geraete As String()) As hauptform
        File.WriteAllLines(Datei, geraete)
        ' The variable names the file and is set before ClewareInit and ClewareOpen are called.
        Environment.SetEnvironmentVariable("USBACCESS_DEVICES", Datei)
        USBObject = ClewareInit()
        DeviceCount = CShort(ClewareOpen(USBObject))
        ' The form is created only after USBObject and DeviceCount are set, because Show raises
        ' Load, which reads the sensors and fills comboBox1.
        Fenster = New hauptform()
        Fenster.Show()
        Return Fenster
    End Function

    ''' <summary>
    ''' Undoes Starten and Ortszeit so the next test begins with no open form, a closed library, no
    ''' files and the system time zone.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Fenster IsNot Nothing Then Fenster.Close()
        ClewareClose(USBObject)
        ClewareUnInit(USBObject)
        File.Delete(Datei)
        File.Delete(Datei & ".tz")
        Environment.SetEnvironmentVariable("TZ", Nothing)
        TimeZoneInfo.ClearCachedData()
    End Sub

    <Fact>
    Sub Start_zeigt_hauptform_und_Schliessen_beendet_das_Programm()
        File.WriteAllLines(Datei, {"16 2001 4 21.5"})
        Environment.SetEnvironmentVariable("USBACCESS_DEVICES", Datei)
        Dim wm = Process.Start("openbox") 'schließt das Fenster auf Alt+F4 wie ein Desktop
        Dim programm = Process.Start("mono", """" & GetType(Module1).Assembly.Location & """")
        ' Waits for a window titled USB-Sensoren, activates it after one second and sends Alt+F4,
        ' allowing up to 30 seconds in all.
        Process.Start("xdotool", "search --sync --name USB-Sensoren sleep 1 windowactivate key alt+F4").WaitForExit(30000)
        ' Once its window closes, the program started under mono must exit on its own within 10
        ' seconds, with exit code 0.
        Assert.True(programm.WaitForExit(10000))
        Assert.Equal(0, programm.ExitCode)
        wm.Kill()
    End Sub

    <Fact>
    Sub Liste_zeigt_die_Geraete_und_Auswahl_setzt_SelectedSensor()
        Dim f = Starten("16 2001 4 21.5", "32 3001 2 22.0 45.5")
        Assert.Equal({"USB Temp  Nr. 2001  Version 4", "USB Humidity  Nr. 3001  Version 2"}, f.comboBox1.Items.Cast(Of String)())
        f.comboBox1.SelectedIndex = 1
        ' Both devices are enabled, so Nummern is {0, 1} and combo position 1 maps directly to
        ' sensor index 1.
        Assert.Equal(1, SelectedSensor)
    End Sub

    <Fact>
    Sub Neu_einlesen_listet_ein_entferntes_Geraet_nicht_mehr()
        Dim f = Starten("16 2001 4 21.5", "40 4001 3")
        ' Only the switch is left in the file, so after Neu it is the only enabled entry and the
        ' only list line.
        File.WriteAllLines(Datei, {"40 4001 3"})
        f.Neu.PerformClick()
        Assert.Equal({"USB Switch 4  Nr. 4001  Version 3"}, f.comboBox1.Items.Cast(Of String)())
        Assert.Equal(1, Sensoren.Count(Function(s) s.Enabled))
    End Sub

    <Fact>
    Sub Temperatur_wird_gelesen_und_nach_vier_Fehlversuchen_ist_sie_minus_1()
        Dim f = Starten("16 2001 4 21.5", "40 4001 3")
        f.comboBox1.SelectedIndex = 0
        f.Temperatur.PerformClick()
        Assert.Equal(21.5, Sensoren(0).Value)
        Assert.Equal("Temperatur: " & 21.5, f.Anzeige.Text)
        f.comboBox1.SelectedIndex = 1
        f.Temperatur.PerformClick()
        Assert.Equal(-1.0, Sensoren(1).Value)
        'eine Lesung, während der die Ortszeit Mitternacht überschreitet, endet wie jede andere
        Ortszeit(23 * 60 + 59)
        Dim lesung = Task.Run(Function() ReadTemp(1))
        Threading.Thread.Sleep(1000)
        Ortszeit(24 * 60 + 1)
        ' A read that hangs while the clock passes midnight fails this wait after 10 seconds.
        Assert.True(lesung.Wait(10000))
        Assert.Equal(-1.0, lesung.Result)
    End Sub

    'stellt die Ortszeit über eine Zeitzonendatei (TZif, ein Versatz in ganzen Minuten) auf die angegebene Minute des Tages
    Private Sub Ortszeit(minute As Integer)
        ' Minute offset that makes the current UTC time show the wanted minute, kept within
        ' -720..719. For example, wanting 1439 at UTC minute 600 gives (839 Mod 1440 + 2160) Mod
        ' 1440 - 720 = -601, and 600 - 601 wraps to 23:59. Adding 2160 first keeps Mod from going
        ' negative.
        Dim versatz = ((minute - Int(Date.UtcNow.TimeOfDay.TotalMinutes)) Mod 1440 + 2160) Mod 1440 - 720
        ' The offset in seconds is reversed from BitConverter's little-endian order into
        ' big-endian on little-endian hosts.
        Dim zone = Text.Encoding.ASCII.GetBytes("TZif").Concat(New Byte(39) {}).Concat(BitConverter.GetBytes(CInt(versatz * 60)).Reverse()).Concat({0, 0, 88, 0}).ToArray()
        zone(39) = 1 : zone(43) = 2
        File.WriteAllBytes(Datei & ".tz", zone)
        Environment.SetEnvironmentVariable("TZ", Datei & ".tz")
        ' Without this, TimeZoneInfo.Local would keep the zone that was cached before TZ changed.
        TimeZoneInfo.ClearCachedData()
    End Sub

    <Fact>
    Sub Feuchte_eines_gestarteten_Sensors_wird_gelesen_und_ohne_Wert_ist_sie_minus_1()
        Dim f = Starten("32 3001 2 22.0 45.5", "16 2001 4 21.5")
        f.comboBox1.SelectedIndex = 0
        f.Feuchte.PerformClick()
        Assert.Equal(45.5, Sensoren(0).Value)
        f.comboBox1.SelectedIndex = 1
        f.Feuchte.PerformClick()
        Assert.Equal("Feuchte: -1", f.Anzeige.Text)
    End Sub

    <Fact>
    Sub Kanal_wird_ein_und_aus_geschaltet_und_sein_Zustand_gelesen()
        Dim f = Starten("40 4001 3")
        f.comboBox1.SelectedIndex = 0
        f.Kanal.Value = 3
        f.Ein.PerformClick()
        f.Zustand.PerformClick()
        Assert.Equal("Kanal 3: 1", f.Anzeige.Text)
        f.Aus.PerformClick()
        f.Zustand.PerformClick()
        Assert.Equal("Kanal 3: 0", f.Anzeige.Text)
    End Sub

    <Fact>
    Sub Alle_Kanaele_zeigen_Wert_und_Maske()
        Dim f = Starten("40 4001 3")
        f.comboBox1.SelectedIndex = 0
        f.Kanal.Value = 1
        f.Ein.PerformClick()
        f.Kanal.Value = 3
        f.Ein.PerformClick()
        f.AlleKanaele.PerformClick()
        ' With channels 1 and 3 on, the value is 5 (binary 101), one bit for each of those
        ' channels.
        Assert.Equal("Value= 5   Mask= 15", f.Anzeige.Text)
    End Sub

End Class
