<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class hauptform
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.comboBox1 = New System.Windows.Forms.ComboBox()
        Me.Neu = New System.Windows.Forms.Button()
        Me.Temperatur = New System.Windows.Forms.Button()
        Me.Feuchte = New System.Windows.Forms.Button()
        Me.Kanal = New System.Windows.Forms.NumericUpDown()
        Me.Ein = New System.Windows.Forms.Button()
        Me.Aus = New System.Windows.Forms.Button()
        Me.Zustand = New System.Windows.Forms.Button()
        Me.AlleKanaele = New System.Windows.Forms.Button()
        Me.Anzeige = New System.Windows.Forms.Label()
        CType(Me.Kanal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'comboBox1
        '
        Me.comboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBox1.Location = New System.Drawing.Point(12, 12)
        Me.comboBox1.Size = New System.Drawing.Size(300, 21)
        '
        'Neu
        '
        Me.Neu.Location = New System.Drawing.Point(318, 11)
        Me.Neu.Size = New System.Drawing.Size(100, 23)
        Me.Neu.Text = "Neu einlesen"
        '
        'Temperatur
        '
        Me.Temperatur.Location = New System.Drawing.Point(12, 45)
        Me.Temperatur.Size = New System.Drawing.Size(100, 23)
        Me.Temperatur.Text = "Temperatur"
        '
        'Feuchte
        '
        Me.Feuchte.Location = New System.Drawing.Point(118, 45)
        Me.Feuchte.Size = New System.Drawing.Size(100, 23)
        Me.Feuchte.Text = "Feuchte"
        '
        'Kanal
        '
        Me.Kanal.Location = New System.Drawing.Point(12, 81)
        Me.Kanal.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.Kanal.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Kanal.Size = New System.Drawing.Size(48, 20)
        Me.Kanal.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Ein
        '
        Me.Ein.Location = New System.Drawing.Point(66, 79)
        Me.Ein.Size = New System.Drawing.Size(80, 23)
        Me.Ein.Text = "Ein"
        '
        'Aus
        '
        Me.Aus.Location = New System.Drawing.Point(152, 79)
        Me.Aus.Size = New System.Drawing.Size(80, 23)
        Me.Aus.Text = "Aus"
        '
        'Zustand
        '
        Me.Zustand.Location = New System.Drawing.Point(238, 79)
        Me.Zustand.Size = New System.Drawing.Size(80, 23)
        Me.Zustand.Text = "Zustand"
        '
        'AlleKanaele
        '
        Me.AlleKanaele.Location = New System.Drawing.Point(324, 79)
        Me.AlleKanaele.Size = New System.Drawing.Size(94, 23)
        Me.AlleKanaele.Text = "Alle Kanäle"
        '
        'Anzeige
        '
        Me.Anzeige.AutoSize = True
        Me.Anzeige.Location = New System.Drawing.Point(12, 117)
        '
        'hauptform
        '
        Me.ClientSize = New System.Drawing.Size(430, 145)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.comboBox1, Me.Neu, Me.Temperatur, Me.Feuchte, Me.Kanal, Me.Ein, Me.Aus, Me.Zustand, Me.AlleKanaele, Me.Anzeige})
        Me.Text = "USB-Sensoren und Schalter"
        CType(Me.Kanal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents comboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Neu As System.Windows.Forms.Button
    Friend WithEvents Temperatur As System.Windows.Forms.Button
    Friend WithEvents Feuchte As System.Windows.Forms.Button
    Friend WithEvents Kanal As System.Windows.Forms.NumericUpDown
    Friend WithEvents Ein As System.Windows.Forms.Button
    Friend WithEvents Aus As System.Windows.Forms.Button
    Friend WithEvents Zustand As System.Windows.Forms.Button
    Friend WithEvents AlleKanaele As System.Windows.Forms.Button
    Friend WithEvents Anzeige As System.Windows.Forms.Label
End Class
