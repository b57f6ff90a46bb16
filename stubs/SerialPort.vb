' Stand-in for the temperature measuring device on its COM port. Mono's SerialPort never raises
' DataReceived and no device is here, so this class takes System.IO.Ports.SerialPort's place in the
' program and plays the device: COM1 is there with nothing on it, the device sits on COM3, and a
' port that another port object holds open is busy.
Namespace System.IO.Ports
    Public Class SerialDataReceivedEventArgs
        Inherits EventArgs
    End Class

    Public Class SerialPort
        Inherits System.ComponentModel.Component

        Public Event DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs)
        Public Property BaudRate As Integer = 9600
        Public Property PortName As String = "COM1"

        Private ReadOnly Ausgang As New Queue(Of Byte) ' answers of the device, not yet sent
        Private ReadOnly Eingang As New Queue(Of Byte) ' sent, not yet read by the program
        Private Offen As Boolean
        Private Sitzung As Integer ' counts Open and Close, so that a closed port's thread ends
        Private Geraet As Boolean ' the device is on this port
        Private Verbunden As Boolean
        Private Rahmen As Integer ' place in the settings frame F9, byte, F9
        Private Einstellung As Byte
        Private Bereit As Boolean ' F4 answered, the next F4 starts the measurement
        Private Messen As Boolean
        Private Abgleichwerte As Integer ' readings left in the running calibration
        Private Temperatur As Integer = 21
        Private Shared ReadOnly Belegt As New List(Of String) ' ports open in this process

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Public Sub Open()
            If PortName <> "COM1" AndAlso PortName <> "COM3" Then
                Throw New IOException("Der Port '" & PortName & "' existiert nicht.")
            End If
            SyncLock Belegt
                If Belegt.Contains(PortName) Then Throw New UnauthorizedAccessException("Zugriff auf den Port '" & PortName & "' verweigert.")
                Belegt.Add(PortName)
            End SyncLock
            Dim Nummer As Integer
            SyncLock Ausgang
                Offen = True
                Sitzung += 1
                Nummer = Sitzung
                Geraet = (PortName = "COM3")
                If Geraet Then Ausgang.Enqueue(&HFC) ' the device announces itself
            End SyncLock
            Dim Sender As New System.Threading.Thread(Sub() Senden(Nummer))
            Sender.IsBackground = True
            Sender.Start()
        End Sub

        Public Sub Close()
            SyncLock Ausgang
                If Offen Then
                    Console.WriteLine(PortName & " geschlossen")
                    SyncLock Belegt
                        Belegt.Remove(PortName)
                    End SyncLock
                End If
                Offen = False
                Sitzung += 1
                Geraet = False
                Verbunden = False
                Messen = False
                Abgleichwerte = 0
                Ausgang.Clear()
                Eingang.Clear()
                System.Threading.Monitor.PulseAll(Ausgang)
            End SyncLock
        End Sub

        Public Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            If Not Offen Then Throw New InvalidOperationException("Der Port ist geschlossen.")
            SyncLock Ausgang
                For i As Integer = offset To offset + count - 1
                    If Geraet Then Empfangen(buffer(i))
                Next
                System.Threading.Monitor.PulseAll(Ausgang)
            End SyncLock
        End Sub

        Public ReadOnly Property BytesToRead As Integer
            Get
                SyncLock Ausgang
                    Return Eingang.Count
                End SyncLock
            End Get
        End Property

        Public Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
            SyncLock Ausgang
                Dim Anzahl As Integer = 0
                Do While Anzahl < count AndAlso Eingang.Count > 0
                    buffer(offset + Anzahl) = Eingang.Dequeue()
                    Anzahl += 1
                Loop
                Return Anzahl
            End SyncLock
        End Function

        ' The device's side of the protocol, one byte from the program at a time.
        Private Sub Empfangen(ByVal Wert As Byte)
            Console.WriteLine("Messgerät erhält {0:X2}", Wert)
            If Rahmen = 1 Then
                Einstellung = Wert
                Rahmen = 2
            ElseIf Rahmen = 2 Then
                Rahmen = 0
                If Wert = &HF9 Then
                    Console.WriteLine("Messgerät übernimmt Einstellung " & Einstellung)
                    Ausgang.Enqueue(&HF9)
                End If
            ElseIf Wert = &HFB Then
                Verbunden = True
                Ausgang.Enqueue(Wert)
            ElseIf Not Verbunden Then
                Return
            ElseIf Wert = &HF9 Then
                Rahmen = 1
            ElseIf Wert = &HFA OrElse Wert = &HF8 OrElse Wert = &HF5 Then
                Ausgang.Enqueue(Wert)
            ElseIf Wert = &HF7 Then
                Ausgang.Enqueue(Wert)
                Abgleichwerte = 5
            ElseIf Wert = &HF4 Then
                If Bereit Then Messen = True Else Ausgang.Enqueue(Wert)
                Bereit = True
            ElseIf Wert = &HFE OrElse Wert = &HFF Then
                Messen = False
                Bereit = False
                Abgleichwerte = 0
                If Wert = &HFF Then Verbunden = False
            End If
        End Sub

        ' Sends the device's answers, and while it calibrates or measures a reading every 300 ms,
        ' raising DataReceived on this worker thread once for all bytes sent together, as the real
        ' port does.
        Private Sub Senden(ByVal Nummer As Integer)
            Do
                SyncLock Ausgang
                    Do While Sitzung = Nummer AndAlso Ausgang.Count = 0 AndAlso Not Messen AndAlso Abgleichwerte = 0
                        System.Threading.Monitor.Wait(Ausgang)
                    Loop
                    If Ausgang.Count = 0 Then System.Threading.Monitor.Wait(Ausgang, 300)
                    If Sitzung <> Nummer Then Return
                    If Ausgang.Count = 0 AndAlso (Messen OrElse Abgleichwerte > 0) Then
                        ' The junction warms from room temperature towards 90 °C.
                        Temperatur = Math.Min(Temperatur + (90 - Temperatur) \ 8 + 1, 90)
                        Ausgang.Enqueue(CByte(Temperatur))
                        If Abgleichwerte > 0 Then
                            Abgleichwerte -= 1
                            If Abgleichwerte = 0 Then Ausgang.Enqueue(&HF6)
                        End If
                    End If
                    If Ausgang.Count = 0 Then Continue Do
                    Do While Ausgang.Count > 0
                        Eingang.Enqueue(Ausgang.Dequeue())
                    Loop
                End SyncLock
                RaiseEvent DataReceived(Me, New SerialDataReceivedEventArgs)
            Loop
        End Sub
    End Class
End Namespace
