' Drives a measuring device over a serial port through a byte-coded handshake and writes the
' readings it sends into an Excel sheet. SerialPort1_DataReceived moves each incoming byte onto
' the UI thread as SerialData, and Timer1 polls that value and picks a screen state from it. Each
' state sets which buttons are visible and enabled, and several states answer the device with a
' code byte. After Messung is clicked, MessungLaeuft sends every byte to a new row in column B
' while Timer2 shows the latest value. MessungAbgeschlossen then numbers the rows, adds a line
' chart and brings Excel to the front.
Namespace MESLIB
<ComClass()> _
Public Class Form1
    'Lokale Variablen
    'Temp
    Private x As Byte
    ''' <summary>
    ''' y counts the readings written so far; reading y lands in sheet row y + 15, so the data
    ''' starts at row 16 under the header row 15.
    ''' </summary>
    Private y As Integer
    ''' <summary>
    ''' SerialData is the last byte received; the timers and every state method read it, and it is
    ''' overwritten for each byte of a batch.
    ''' </summary>
    Private SerialData As Byte
    ''' <summary>
    ''' Einstellungen is sent to the device between two F9 bytes; it stays 0 until Optionen is
    ''' confirmed with OK.
    ''' </summary>
    Private Einstellungen As Byte

    'Status
    Private MessungLaeuft As Boolean
    ''' <summary>
    ''' AbgleichLaeuft is set once an F7 has been seen and lets Timer1 treat plain value bytes as
    ''' temperatures during calibration.
    ''' </summary>
    Private AbgleichLaeuft As Boolean
    ''' <summary>
    ''' Verbindung is set only in Verbunden, so the FF byte on closing goes out only after the
    ''' device has answered Connect.
    ''' </summary>
    Private Verbindung As Boolean
    Private Exl As Excel.Application
    Private ArbMappe As Excel.Workbook
    Private Tabelle As Excel.Worksheet
    Private Graph As Excel.Chart

    ''' <summary>
    ''' FF is sent before the port closes, because it cannot be written once the port is closed.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (Verbindung = True) Then
            SerialPort1.Write(New Byte() {&HFF}, 0, 1)
            MessageBox.Show("Die Verbindung zum Messgerät wird beendet", "Wird beendet", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If
        SerialPort1.Close()
        ' The Excel instance created in Form1_Load is quit with the form.
        Exl.Quit()
    End Sub

    ''' <summary>
    ''' The port is opened before Excel starts; a port that is missing or busy only gives its
    ''' message. Excel is made visible but minimized so the sheet can be filled in the background.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComEinstellen(SerialPort1.PortName)
        Exl = CreateObject("Excel.Application")
        ArbMappe = Exl.Workbooks.Add
        Tabelle = ArbMappe.ActiveSheet
        Exl.WindowState = Excel.XlWindowState.xlMinimized
        Exl.Visible = True ' Excel anzeigen
        Init()
    End Sub

    ''' <summary>
    ''' Init resets the window to its first state, with only Connect shown, and starts the polling
    ''' timer.
    ''' </summary>
    Private Sub Init()
        TextBox1.Text = "Kein Messgerät angeschlossen"
        Timer1.Start()
        Connect.Visible = True
        ' Connect stays disabled until Timer1 sees an FC byte and Verbindungsaufbau enables it.
        Connect.Enabled = False

        Optionen.Visible = False
        Abgleich.Visible = False
        Abbruch.Visible = False
        Messung.Visible = False
        ButStop.Visible = False
        TextBox3.Visible = False

        COMPortToolStripMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' The text says "not found" until the device answers with FB, which Timer1 routes to
    ''' Verbunden.
    ''' </summary>
    Private Sub Connect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Connect.Click
        SerialPort1.Write(New Byte() {&HFB}, 0, 1)
        TextBox1.Text = "Kein Messgerät gefunden"
        Connect.Enabled = False
    End Sub

    Private Sub Optionen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Optionen.Click
        ' Einstellungen is a Byte, so Form2's text is converted implicitly; the instructions ask
        ' for 0 to 255, the range a Byte holds.
        If (System.Windows.Forms.DialogResult.OK = Form2.ShowDialog()) Then
            Einstellungen = Form2.TextBox1.Text
            Abgleich.Enabled = True
            SerialPort1.Write(New Byte() {&HFA}, 0, 1)
        End If
    End Sub


    ''' <summary>
    ''' Abgleich sends F7 and leaves only Abbruch visible, with every button disabled; the device's
    ''' answer, read by Timer1, decides what is enabled next.
    ''' </summary>
    Private Sub Abgleich_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Abgleich.Click
        SerialPort1.Write(New Byte() {&HF7}, 0, 1)

        Abbruch.Visible = True
        Abgleich.Visible = False
        Connect.Visible = False
        Messung.Visible = False
        Optionen.Visible = False
        ButStop.Visible = False

        Abbruch.Enabled = False
        Abgleich.Enabled = False
        Connect.Enabled = False
        Messung.Enabled = False
        Optionen.Enabled = False
        ButStop.Enabled = False
    End Sub

    ''' <summary>
    ''' Stopping Timer1 first means that no later byte from the device changes the screen state
    ''' after the abort.
    ''' </summary>
    Private Sub Abbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Abbruch.Click
        Timer1.Stop()
        SerialPort1.Write(New Byte() {&HFF}, 0, 1)

    End Sub

    ''' <summary>
    ''' A measurement swaps Timer1's state polling for Timer2's temperature display; DataReceived
    ''' now writes each byte to the sheet because MessungLaeuft is set.
    ''' </summary>
    Private Sub Messung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Messung.Click
        SerialPort1.Write(New Byte() {&HF4}, 0, 1)
        MessungLaeuft = True
        TextBox1.Text = "Messwerte werden in Excel geschrieben"
        Messung.Enabled = False
        ButStop.Visible = True
        ButStop.Enabled = True
        TextBox3.Visible = True
        Timer1.Stop()
        Timer2.Start()
    End Sub

    Private Sub ButStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButStop.Click
        MessungAbgeschlossen()
    End Sub

    ''' <summary>
    ''' SerialPort raises this event on a worker thread, not the UI thread. Each event reads all
    ''' bytes that have arrived and hands them to the UI thread, where each one in turn becomes
    ''' SerialData and, while a measurement runs, is written into the sheet.
    ''' </summary>
    Public Sub SerialPort1_DataReceived( _
    ByVal sender As Object, _
    ByVal e As System.IO.Ports.SerialDataReceivedEventArgs _
) Handles SerialPort1.DataReceived
        ' The buffer is sized from BytesToRead when the event fires; if that is 0 the array is
        ' empty and the loop below does nothing.
        Dim abyte(SerialPort1.BytesToRead - 1) As Byte
        ' Read may return fewer bytes than requested, so the loop uses the returned count, not the
        ' array length.
        Dim Anzahl As Integer = SerialPort1.Read(abyte, 0, abyte.Length)
        ' BeginInvoke queues the work and returns at once; the lambda captures this event's own
        ' buffer and count, so batches are handled in the order they arrive.
        Me.BeginInvoke(New MethodInvoker(Sub()
                                              For i As Integer = 0 To Anzahl - 1
                                                  ' Timer1 sees only the value left here at its next
                                                  ' tick, but during a measurement every byte reaches
                                                  ' the sheet.
                                                  SerialData = abyte(i)
                                                  If MessungLaeuft = True Then
                                                      WarteMessungAbgeschlossen()
                                                  End If
                                              Next
                                          End Sub))
    End Sub

    ''' <summary>
    ''' A code stays in SerialData until another byte arrives, so its state method runs again on
    ''' every tick; the methods that write bytes send them again each time.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        TextBox2.Text = x
        ' FF and FD lead to no action; FE and FA both lead to WarteAufEinstellungen.
        If SerialData <> &HFF Then 'Stop
            If SerialData = &HFE Then 'Einstellungen senden 
                WarteAufEinstellungen()
            ElseIf SerialData <> &HFD Then
                If (SerialData = &HFC) Then 'Verbinden
                    Verbindungsaufbau()
                ElseIf (SerialData = &HFB) Then 'Verbunden
                    Verbunden()
                ElseIf (SerialData = &HFA) Then 'Warte auf Einstellungen
                    WarteAufEinstellungen()
                ElseIf (SerialData = &HF9) Then 'erhaltene Einstellungen
                    EinstellungenUebernommen()
                ElseIf (SerialData = &HF8) Then 'fertig zum Abgleich
                    FertigZumAbgleich()
                ElseIf (SerialData = &HF7) Then 'Warte auf Ende des Abgleichs
                    ' Passing 0 selects the waiting text; the flag is set afterwards so later
                    ' value bytes count as temperatures.
                    WarteAbgleichAbgeschlossen(0)
                    AbgleichLaeuft = True
                ElseIf (SerialData = &HF6) Then 'Abgleich abgeschlossen
                    AbgleichAbgeschlossen()
                ElseIf (SerialData = &HF5) Then 'Fertig zur Messung
                    FertigZurMessung()
                ElseIf (SerialData = &HF4) Then 'Warte auf Start der Messung
                    WarteMessungStart()
                ElseIf (SerialData > &H1) Then
                    If (AbgleichLaeuft = True) Then
                        WarteAbgleichAbgeschlossen(SerialData)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' The Byte is concatenated as a decimal number, so 37 shows as "37 °C".
        TextBox3.Text = SerialData & " °C"
    End Sub

    ''' <summary>
    ''' Verbindungsaufbau enables Connect and locks the COM menu, so the port cannot be changed once
    ''' the device has been detected.
    ''' </summary>
    Private Sub Verbindungsaufbau()
        Abbruch.Visible = False
        Abgleich.Visible = False
        Connect.Visible = True
        Messung.Visible = False
        Optionen.Visible = False
        ButStop.Visible = False

        Abbruch.Enabled = False
        Abgleich.Enabled = False
        Connect.Enabled = True
        Messung.Enabled = False
        Optionen.Enabled = False
        ButStop.Enabled = False

        TextBox1.Text = "Messgerät erkannt, noch nicht verbunden"
        COMPortToolStripMenuItem.Enabled = False

    End Sub

    ''' <summary>
    ''' Verbunden sets Verbindung, which makes closing the form send FF.
    ''' </summary>
    Private Sub Verbunden()
        Abbruch.Visible = False
        Abgleich.Visible = True
        Connect.Visible = False
        Messung.Visible = False
        Optionen.Visible = True
        ButStop.Visible = False

        Abbruch.Enabled = False
        Abgleich.Enabled = False
        Connect.Enabled = True
        Messung.Enabled = False
        Optionen.Enabled = True
        ButStop.Enabled = False
        Verbindung = True

        TextBox1.Text = "Verbindung zum Messgerät hergestellt"
    End Sub

    ''' <summary>
    ''' WarteAufEinstellungen frames the settings byte with F9 on both sides. Before Optionen is
    ''' confirmed, the byte sent is 0.
    ''' </summary>
    Private Sub WarteAufEinstellungen()
        Abbruch.Visible = False
        Abgleich.Visible = True
        Connect.Visible = False
        Messung.Visible = False
        Optionen.Visible = True
        ButStop.Visible = False

        Abbruch.Enabled = False
        Abgleich.Enabled = False
        Connect.Enabled = False
        Messung.Enabled = False
        Optionen.Enabled = True
        ButStop.Enabled = False

        SerialPort1.Write(New Byte() {&HF9}, 0, 1)
        SerialPort1.Write(New Byte() {Einstellungen}, 0, 1)
        SerialPort1.Write(New Byte() {&HF9}, 0, 1)


        TextBox1.Text = "Messgerät übernimmt Einstellungen"

    End Sub

    Private Sub EinstellungenUebernommen()
        Abbruch.Visible = False
        Abgleich.Visible = True
        Connect.Visible = False
        Messung.Visible = False
        Optionen.Visible = True
        ButStop.Visible = False

        Abbruch.Enabled = False
        Abgleich.Enabled = False
        Connect.Enabled = False
        Messung.Enabled = False
        Optionen.Enabled = True
        ButStop.Enabled = False

        ' F8 answers the device's F9 confirmation.
        SerialPort1.Write(New Byte() {&HF8}, 0, 1)
        TextBox1.Text = "Einstellungen übernommen. Nicht bereit zum Abgleich"
    End Sub

    Private Sub FertigZumAbgleich()
        Abbruch.Visible = False
        Abgleich.Visible = True
        Connect.Visible = False
        Messung.Visible = False
        Optionen.Visible = True
        ButStop.Visible = False

        Abbruch.Enabled = False
        Abgleich.Enabled = True
        Connect.Enabled = True
        Messung.Enabled = False
        Optionen.Enabled = True
        ButStop.Enabled = False

        TextBox1.Text = "Messgerät fertig zum Abgleich"
    End Sub

    ''' <summary>
    ''' Temp is untyped; 0 selects the waiting text, and any other value shows SerialData, which is
    ''' the same value when called from the calibration branch of Timer1.
    ''' </summary>
    Private Sub WarteAbgleichAbgeschlossen(ByVal Temp)
        Abbruch.Visible = True
        Abgleich.Visible = True
        Connect.Visible = False
        Messung.Visible = False
        Optionen.Visible = False
        ButStop.Visible = False

        Abbruch.Enabled = True
        Abgleich.Enabled = False
        Connect.Enabled = False
        Messung.Enabled = False
        Optionen.Enabled = False
        ButStop.Enabled = False

        If (Temp = 0) Then
            TextBox1.Text = "Warte auf Werte vom Messgerät"
        Else
            TextBox1.Text = "Abgleich läuft.    " & "Temperatur: " & SerialData & "°C"
        End If

    End Sub

    ''' <summary>
    ''' Clearing AbgleichLaeuft stops later value bytes from being shown as calibration
    ''' temperatures; F5 is the answer sent to the device.
    ''' </summary>
    Private Sub AbgleichAbgeschlossen()
        Abbruch.Visible = False
        Abgleich.Visible = False
        Connect.Visible = False
        Messung.Visible = True
        Optionen.Visible = False
        ButStop.Visible = False

        Abbruch.Enabled = False
        Abgleich.Enabled = False
        Connect.Enabled = False
        Messung.Enabled = False
        Optionen.Enabled = False
        ButStop.Enabled = False

        AbgleichLaeuft = False
        SerialPort1.Write(New Byte() {&HF5}, 0, 1)
        TextBox1.Text = "Abgleich abgeschlossen. Nicht bereit zur Messung"

    End Sub

    ''' <summary>
    ''' F4 is sent back to the device.
    ''' </summary>
    Private Sub FertigZurMessung()
        Abbruch.Visible = False
        Abgleich.Visible = False
        Connect.Visible = False
        Messung.Visible = True
        Optionen.Visible = False
        ButStop.Visible = False

        Abbruch.Enabled = False
        Abgleich.Enabled = False
        Connect.Enabled = False
        Messung.Enabled = False
        Optionen.Enabled = False
        ButStop.Enabled = False

        AbgleichLaeuft = False
        SerialPort1.Write(New Byte() {&HF4}, 0, 1)
        TextBox1.Text = "Fertig zur Messung"
    End Sub

    ''' <summary>
    ''' WarteMessungStart is the only state that enables Messung.
    ''' </summary>
    Private Sub WarteMessungStart()
        Abbruch.Visible = False
        Abgleich.Visible = False
        Connect.Visible = False
        Messung.Visible = True
        Optionen.Visible = False
        ButStop.Visible = False

        Abbruch.Enabled = False
        Abgleich.Enabled = False
        Connect.Enabled = False
        Messung.Enabled = True
        Optionen.Enabled = False
        ButStop.Enabled = False

        AbgleichLaeuft = False

        TextBox1.Text = "Warte auf Start"
    End Sub

    ''' <summary>
    ''' The check runs before the increment. At y = 64999 the reading goes to row 65015 and y
    ''' becomes 65000; the next byte stops the measurement instead of being written.
    ''' </summary>
    Private Sub WarteMessungAbgeschlossen()
        If y >= 65000 Then
            SerialPort1.Write(New Byte() {&HFE}, 0, 1)
            MessageBox.Show("Excel-Speicherplatz voll!", "Messung gestoppt", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            MessungAbgeschlossen()
        Else
            y = y + 1
            Tabelle.Cells(y + 15, 2).Value = SerialData
        End If
    End Sub

    ''' <summary>
    ''' MessungAbgeschlossen is reached from ButStop or when the sheet is full, and it builds the
    ''' result from the y readings in column B.
    ''' </summary>
    Private Sub MessungAbgeschlossen()
        Dim z As Integer = 1

        SerialPort1.Write(New Byte() {&HFE}, 0, 1)

        MessungLaeuft = False
        ButStop.Enabled = False
        TextBox1.Text = "Messung beendet"
        ' With both timers stopped, no further byte changes the screen state.
        Timer1.Stop()
        Timer2.Stop()


        MessageBox.Show("Die Messung wurde abgeschlossen." & vbCrLf & "Excel bereitet die Daten auf, dies kann einen Moment dauern", "Moment", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Tabelle.Cells(15, 1).Value = "Messwert"
        Tabelle.Cells(15, 2).Value = "Temperatur[°C]"
        ' Column A numbers the readings 1 to y in rows 16 to y + 15; when y = 0 the loop does not
        ' run.
        Do While (z <= y)
            Tabelle.Cells(z + 15, 1).Value = z
            z = z + 1
        Loop
        ' The source range is B16 to B(y+15). For example, y = 3 gives B16:B18. With y = 0 there
        ' is no reading, so no chart is drawn.
        If y > 0 Then
            ' The four numbers are the chart's left, top, width and height in points on the sheet.
            Graph = Tabelle.ChartObjects.add(150, 40, 800, 400).chart
            Graph.ChartType = Excel.XlChartType.xlLine
            Graph.SetSourceData(Tabelle.Range("b16", Tabelle.Cells(y + 15, 2)))
            Graph.HasLegend = False
            Graph.HasTitle = True
            Graph.ChartTitle.Text = "Sperrschichttemperatur"
        End If


        MessageBox.Show("Excel hat die Daten aufbereitet und wir jetzt eingeblendet", "Daten aufbereitet", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        ' Maximizing brings forward the Excel window that was minimized while the data was being
        ' written.
        Exl.WindowState = Excel.XlWindowState.xlMaximized
    End Sub

    Private Sub Fehler()
        TextBox1.Text = "FEHLER!"
        Timer1.Stop()
        Timer2.Stop()


    End Sub

    Private Sub InfoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoToolStripMenuItem.Click
        MessageBox.Show("Einstellung des COM Port:" & SerialPort1.PortName & " 115200 8N1", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub AnleitungToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnleitungToolStripMenuItem.Click
        MessageBox.Show("1. Unter COM Port > Einstellungen den Port wählen, an dem das Messgerät hängt." & vbCrLf & _
                        "2. Sobald das Messgerät erkannt ist, auf Connect klicken." & vbCrLf & _
                        "3. Unter Optionen den Einstellungswert (0 bis 255) eingeben und mit OK bestätigen." & vbCrLf & _
                        "4. Abgleich starten. Abbruch bricht den Abgleich ab." & vbCrLf & _
                        "5. Nach dem Abgleich die Messung starten; die Messwerte werden in Excel geschrieben." & vbCrLf & _
                        "6. Stop beendet die Messung. Excel zeigt danach die Messwerte und das Diagramm.", "Anleitung", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    Private Sub COM1ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COM1ToolStripMenuItem.Click
        ComEinstellen("COM1")
    End Sub

    Private Sub COM2ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COM2ToolStripMenuItem.Click
        ComEinstellen("COM2")
    End Sub

    Private Sub COM3ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COM3ToolStripMenuItem.Click
        ComEinstellen("COM3")
    End Sub

    Private Sub COM4ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COM4ToolStripMenuItem.Click
        ComEinstellen("COM4")
    End Sub

    Private Sub COM8ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COM8ToolStripMenuItem.Click
        ComEinstellen("COM8")
    End Sub

    ''' <summary>
    ''' ComEinstellen closes the port first because SerialPort does not allow PortName to change
    ''' while it is open. On Error catches a failure in any of the three steps and shows the
    ''' message, leaving the port closed.
    ''' </summary>
    Private Sub ComEinstellen(ByVal COMPort)
        On Error GoTo NichtVerfuegbar
        SerialPort1.Close()
        SerialPort1.PortName = COMPort
        SerialPort1.Open()
        Exit Sub
NichtVerfuegbar:
        MessageBox.Show(COMPort + " nicht verfügbar", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    End Sub
End Class
End Namespace
