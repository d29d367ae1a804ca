''' <summary>
''' Lets the user pick one of the enabled entries of the shared Sensoren array, then read it or
''' switch it. Load and the Neu button both reread the sensors and rebuild comboBox1. Nummern keeps,
''' for each combo position, the matching index into Sensoren, and the selection handler copies that
''' index into the shared SelectedSensor. Every action button returns at once when SelectedSensor is
''' negative; otherwise it passes SelectedSensor to a read or switch routine and shows any result in
''' Anzeige.
''' </summary>
Public Class hauptform

    Private Nummern As New List(Of Integer) 'Nummern der in comboBox1 gelisteten Sensoren

    Private Sub hauptform_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        sensorenlesen()
        Liste_fuellen()
    End Sub

    Private Sub Neu_Click(sender As Object, e As EventArgs) Handles Neu.Click
        inzwischen_sensorenlesen()
        Liste_fuellen()
    End Sub

    Private Sub Liste_fuellen() 'listet die gefundenen Sensoren in comboBox1
        comboBox1.Items.Clear()
        Nummern.Clear()
        ' Reset because rebuilding shifts the positions, so an old index could point at a removed
        ' or different sensor; the buttons stay idle until a new choice is made.
        SelectedSensor = -1
        ' Disabled entries are skipped, so with only Sensoren(1) and Sensoren(3) enabled, Nummern
        ' becomes {1, 3} and combo position 1 means sensor 3.
        For x = 0 To Sensoren.Length - 1
            If Sensoren(x).Enabled Then
                Nummern.Add(x)
                comboBox1.Items.Add(Sensoren(x).Typestring & "  Nr. " & Sensoren(x).Seriennummer & "  Version " & Sensoren(x).Version)
            End If
        Next
    End Sub

    Private Sub comboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboBox1.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is picked, and that case leaves SelectedSensor as it
        ' is.
        If comboBox1.SelectedIndex >= 0 Then SelectedSensor = Nummern(comboBox1.SelectedIndex)
    End Sub

    Private Sub Temperatur_Click(sender As Object, e As EventArgs) Handles Temperatur.Click
        If SelectedSensor < 0 Then Return
        Sensoren(SelectedSensor).Value = ReadTemp(SelectedSensor)
        Anzeige.Text = "Temperatur: " & Sensoren(SelectedSensor).Value
    End Sub

    Private Sub Feuchte_Click(sender As Object, e As EventArgs) Handles Feuchte.Click
        If SelectedSensor < 0 Then Return
        Sensoren(SelectedSensor).Value = ReadHumidity(SelectedSensor)
        Anzeige.Text = "Feuchte: " & Sensoren(SelectedSensor).Value
    End Sub

    Private Sub Ein_Click(sender As Object, e As EventArgs) Handles Ein.Click
        If SelectedSensor < 0 Then Return
        SwitchOn(SelectedSensor, CShort(Kanal.Value))
    End Sub

    Private Sub Aus_Click(sender As Object, e As EventArgs) Handles Aus.Click
        If SelectedSensor < 0 Then Return
        SwitchOff(SelectedSensor, CShort(Kanal.Value))
    End Sub

    Private Sub Zustand_Click(sender As Object, e As EventArgs) Handles Zustand.Click
        If SelectedSensor < 0 Then Return
        Anzeige.Text = "Kanal " & Kanal.Value & ": " & GetSwitch(SelectedSensor, CInt(Kanal.Value))
    End Sub

    Private Sub AlleKanaele_Click(sender As Object, e As EventArgs) Handles AlleKanaele.Click
        If SelectedSensor < 0 Then Return
        Anzeige.Text = GetMultiSwitch(SelectedSensor)
    End Sub

End Class
