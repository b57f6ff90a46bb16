' Each test runs Form1 as the program does, on a UI thread of its own, with the device and Excel
' stand-ins; a timer answers the modal dialogs: Form2 with Einstellung, a message box by noting it.
Public Class Form1Tests
    Private ReadOnly Ausgabe As New IO.StringWriter
    ''' <summary>
    ''' Message boxes noted by Antworten_Tick as caption and text, for example "Fehler: COM2 nicht
    ''' verfügbar", in the order they appeared.
    ''' </summary>
    Private ReadOnly Meldungen As New List(Of String)
    Private Form As MESLIB.Form1
    ''' <summary>
    ''' Nothing makes the timer cancel Form2 instead of confirming it.
    ''' </summary>
    Private Einstellung As String = "10"

    ''' <summary>
    ''' Runs the steps on a fresh STA thread and blocks in Join until they end; a failure is
    ''' rethrown on the test thread together with the captured output, so the report shows what the
    ''' device and Excel received.
    ''' </summary>
    Private Sub Starten(ByVal Schritte As Action)
        Dim Fehler As Exception = Nothing
        Control.CheckForIllegalCrossThreadCalls = True
        Dim Ui As New Threading.Thread(
            Sub()
                ' A Windows Forms timer created on this thread also ticks inside modal loops and
                ' during DoEvents, so it can answer dialogs that would otherwise block the steps.
                Dim Antworten As New Timer With {.Interval = 50}
                AddHandler Antworten.Tick, AddressOf Antworten_Tick
                Try
                    ' Redirected before Form1 is created, so output caused by creating and showing
                    ' the window is captured as well.
                    Console.SetOut(Ausgabe)
                    Antworten.Start()
                    Form = New MESLIB.Form1
                    Form.Show()
                    Schritte()
                Catch ex As Exception
                    Fehler = ex
                Finally
                    ' Closing here matters beyond this test: the stub counts a port as busy for
                    ' every port object in the process, so a window left open would keep its port
                    ' taken for later tests.
                    If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Close()
                    Antworten.Dispose()
                End Try
            End Sub)
        ' Windows Forms and its modal dialogs need a single-threaded apartment.
        Ui.SetApartmentState(Threading.ApartmentState.STA)
        Ui.Start()
        Ui.Join()
        If Fehler IsNot Nothing Then Throw New Exception(Fehler.ToString() & vbCrLf & Ausgabe.ToString())
    End Sub

    Private Sub Antworten_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' ToList takes a snapshot, because closing a window changes OpenForms while it is being
        ' walked.
        For Each Fenster As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf Fenster Is MESLIB.Form2 AndAlso Fenster.Visible Then
                CType(Fenster, MESLIB.Form2).TextBox1.Text = Einstellung
                ' Setting DialogResult on a form shown modally closes it and ends ShowDialog with
                ' that result.
                Fenster.DialogResult = If(Einstellung Is Nothing, DialogResult.Cancel, DialogResult.OK)
            ElseIf Fenster.GetType().Name = "MessageBoxForm" Then
                ' The message box window is recognised by its type name and its text read from a
                ' private field by reflection.
                Dim Text = Fenster.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Meldungen.Add(Fenster.Text & ": " & CStr(Text.GetValue(Fenster)))
                Fenster.Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Polls every 10 ms while pumping messages, so port events handed to the UI thread and timer
    ''' ticks keep running; after 15 seconds it fails with the current status text.
    ''' </summary>
    Private Sub Warte(ByVal Bedingung As Func(Of Boolean), ByVal Was As String)
        Dim Ende As Date = Now.AddSeconds(15)
        Do Until Bedingung()
            If Now > Ende Then Throw New TimeoutException(Was & " kam nicht; Status: " & Form.TextBox1.Text)
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Sub WarteAufStatus(ByVal Status As String)
        ' Needs the exact status text; a status that differs in any character keeps the wait going
        ' until the timeout.
        Warte(Function() Form.TextBox1.Text = Status, Status)
    End Sub

    Private Function Zeilen() As String()
        ' Splits on both CRLF and LF; each call reads the whole output since the test began, so
        ' counts include every earlier line.
        Return Ausgabe.ToString().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Sub Verbinden()
        Form.COM3ToolStripMenuItem.PerformClick()
        WarteAufStatus("Messgerät erkannt, noch nicht verbunden")
        Form.Connect.PerformClick()
        WarteAufStatus("Verbindung zum Messgerät hergestellt")
    End Sub

    Private Sub Einstellen()
        Verbinden()
        ' Optionen opens Form2, which the timer fills with Einstellung, so the device receives the
        ' F9, setting, F9 frame.
        Form.Optionen.PerformClick()
        WarteAufStatus("Messgerät fertig zum Abgleich")
    End Sub

    Private Sub Abgleichen()
        Einstellen()
        Form.Abgleich.PerformClick()
        ' Only the start is compared, because the temperature behind it changes with each reading.
        Warte(Function() Form.TextBox1.Text.StartsWith("Abgleich läuft.    Temperatur: "), "Abgleich läuft")
        WarteAufStatus("Warte auf Start")
    End Sub

    Private Sub Messen()
        Abgleichen()
        Form.Messung.PerformClick()
        ' The first reading goes to B16, so a B18 line means three readings have been written.
        Warte(Function() Zeilen().Any(Function(z) z.StartsWith("B18 = ")), "dritter Messwert")
    End Sub

    <Fact>
    Public Sub Programmstart()
        Starten(Sub()
                    ' COM1 is opened at start but nothing answers on it, so no device is found.
                    Assert.Equal("Kein Messgerät angeschlossen", Form.TextBox1.Text)
                    Assert.True(Form.Connect.Visible)
                    Assert.False(Form.Connect.Enabled)
                End Sub)
    End Sub

    <Fact>
    Public Sub ComPortWahlUndErkennung()
        Starten(Sub()
                    Form.COM2ToolStripMenuItem.PerformClick()
                    Warte(Function() Meldungen.Count > 0, "Meldung")
                    Assert.Equal("Fehler: COM2 nicht verfügbar", Meldungen(0))
                    Assert.Equal("Kein Messgerät angeschlossen", Form.TextBox1.Text)
                    Form.COM3ToolStripMenuItem.PerformClick()
                    WarteAufStatus("Messgerät erkannt, noch nicht verbunden")
                    Assert.True(Form.Connect.Enabled)
                    Assert.False(Form.COMPortToolStripMenuItem.Enabled)
                End Sub)
    End Sub

    <Fact>
    Public Sub StartMitBelegtemComPort()
        Starten(Sub()
                    ' The second window tries COM1, which the first still holds; the message is
                    ' already recorded when Show returns, because the message box is modal and
                    ' only the timer's tick ends it.
                    Dim Zweites As New MESLIB.Form1
                    Zweites.Show() ' COM1 is held by the first window
                    Assert.Equal("Fehler: COM1 nicht verfügbar", Meldungen.Single())
                    Zweites.COM3ToolStripMenuItem.PerformClick()
                    Warte(Function() Zweites.TextBox1.Text = "Messgerät erkannt, noch nicht verbunden", "Erkennung")
                    Zweites.Close()
                    ' Closing the second window quits its Excel instance last.
                    Assert.Equal("Excel beendet", Zeilen().Last())
                End Sub)
    End Sub

    <Fact>
    Public Sub Connect()
        Starten(Sub()
                    Verbinden()
                    Assert.True(Form.Optionen.Enabled)
                End Sub)
    End Sub

    <Fact>
    Public Sub OptionenSendetEinstellung()
        Starten(Sub()
                    Einstellen()
                    Assert.Contains("Messgerät übernimmt Einstellung 10", Zeilen())
                    Assert.True(Form.Abgleich.Enabled)
                End Sub)
    End Sub

    <Fact>
    Public Sub OptionenAbgebrochenSendetNichts()
        Einstellung = Nothing
        Starten(Sub()
                    Verbinden()
                    Form.Optionen.PerformClick()
                    ' With the dialog cancelled, nothing follows the FB sent when connecting.
                    Assert.Equal("Messgerät erhält FB", Zeilen().Last())
                    Assert.False(Form.Abgleich.Enabled)
                End Sub)
    End Sub

    <Fact>
    Public Sub AbgleichBisWarteAufStart()
        Starten(Sub()
                    Abgleichen()
                    Assert.True(Form.Messung.Enabled)
                End Sub)
    End Sub

    <Fact>
    Public Sub AbbruchStopptAbgleich()
        Starten(Sub()
                    Einstellen()
                    Form.Abgleich.PerformClick()
                    Warte(Function() Form.Abbruch.Enabled, "Abbruch")
                    Form.Abbruch.PerformClick()
                    Assert.False(Form.Timer1.Enabled)
                    Assert.Equal("Messgerät erhält FF", Zeilen().Last())
                End Sub)
    End Sub

    <Fact>
    Public Sub MessungSchreibtInExcel()
        Starten(Sub()
                    Messen()
                    ' B15 is only written on Stop, so before that every B1 line is a reading,
                    ' starting at B16.
                    Dim Werte = Zeilen().Where(Function(z) z.StartsWith("B1")).ToList()
                    Assert.StartsWith("B16 = ", Werte(0))
                    Assert.StartsWith("B17 = ", Werte(1))
                    Warte(Function() Form.TextBox3.Text.EndsWith(" °C"), "Anzeige")
                End Sub)
    End Sub

    <Fact>
    Public Sub StopNummeriertUndZeichnet()
        Starten(Sub()
                    Messen()
                    Form.ButStop.PerformClick()
                    Dim Ausgang = Zeilen()
                    ' Number of readings: every B line except the B15 header; with three readings
                    ' y is 3, so A18 = 3 and the chart source B16:B18 are expected.
                    Dim y As Integer = Ausgang.Count(Function(z) z.StartsWith("B") AndAlso Not z.StartsWith("B15 "))
                    Assert.Contains("Messgerät erhält FE", Ausgang)
                    Assert.Contains("A15 = Messwert", Ausgang)
                    Assert.Contains("B15 = Temperatur[°C]", Ausgang)
                    Assert.Contains("A" & (y + 15) & " = " & y, Ausgang)
                    Assert.Contains("Diagramm Typ = xlLine", Ausgang)
                    Assert.Contains("Diagramm Quelle = B16:B" & (y + 15), Ausgang)
                    Assert.Contains("Diagramm Titel = Sperrschichttemperatur", Ausgang)
                    ' Maximizing Excel is the last step after drawing the chart.
                    Assert.Equal("Excel WindowState = xlMaximized", Ausgang.Last())
                    Assert.Equal("Messung beendet", Form.TextBox1.Text)
                End Sub)
    End Sub

    <Fact>
    Public Sub VollesBlattStopptMessung()
        Starten(Sub()
                    Messen()
                    ' Readings go to row 15 + y, so y = 65000 makes the next reading hit the
                    ' sheet's limit; the chart source B16:B65015 is expected from 15 + 65000.
                    GetType(MESLIB.Form1).GetField("y", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Form, 65000)
                    WarteAufStatus("Messung beendet")
                    Warte(Function() Meldungen.Count = 3, "Meldungen")
                    Assert.Equal("Messung gestoppt: Excel-Speicherplatz voll!", Meldungen(0))
                    Assert.Contains("Diagramm Quelle = B16:B65015", Zeilen())
                End Sub)
    End Sub

    <Fact>
    Public Sub BeendenTrenntVerbindung()
        Starten(Sub()
                    Verbinden()
                    Form.BeendenToolStripMenuItem.PerformClick()
                    ' Order checked: FF to the device, then COM3 closed, then Excel quit.
                    Assert.Equal({"Messgerät erhält FF", "COM3 geschlossen", "Excel beendet"}, Zeilen().Skip(Zeilen().Length - 3))
                    Assert.Equal("Wird beendet: Die Verbindung zum Messgerät wird beendet", Meldungen.Single())
                    Assert.True(Form.IsDisposed)
                End Sub)
    End Sub

    <Fact>
    Public Sub InfoZeigtPort()
        Starten(Sub()
                    Form.InfoToolStripMenuItem.PerformClick()
                    ' COM1 is the port opened at start.
                    Assert.Equal("Info: Einstellung des COM Port:COM1 115200 8N1", Meldungen.Single())
                End Sub)
    End Sub

    <Fact>
    Public Sub AnleitungZeigtSchritte()
        Starten(Sub()
                    Form.AnleitungToolStripMenuItem.PerformClick()
                    Assert.StartsWith("Anleitung: 1. Unter COM Port > Einstellungen", Meldungen.Single())
                    Assert.Contains("Stop beendet die Messung", Meldungen.Single())
                End Sub)
    End Sub

    <Fact>
    Public Sub AboutZeigtNameUndVersion()
        Starten(Sub()
                    Form.AboutToolStripMenuItem.PerformClick()
                    Dim About = Application.OpenForms.OfType(Of MESLIB.AboutBox1)().Single()
                    ' The values come from My.Application.Info, so they follow the application
                    ' assembly's name and version attributes.
                    Assert.Equal("App", About.LabelProductName.Text)
                    Assert.Equal("Version 1.0.0.0", About.LabelVersion.Text)
                    About.OKButton.PerformClick()
                    ' The box is shown without a modal loop, since the test goes on after the
                    ' click, and closing such a form disposes it.
                    Assert.True(About.IsDisposed)
                End Sub)
    End Sub
End Class
