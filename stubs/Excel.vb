' Stand-in for Microsoft Excel, a host program these machines lack: it keeps what the program
' writes and prints each cell, the chart, WindowState and Quit to standard output.
Namespace Excel
    Public Enum XlWindowState
        xlMaximized = -4137
        xlMinimized = -4140
    End Enum

    Public Enum XlChartType
        xlLine = 4
    End Enum

    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks
        ''' <summary>
        ''' Setting Visible shows no window in this stub, unlike Excel, where it shows or hides the
        ''' application.
        ''' </summary>
        Public Property Visible As Boolean

        Private Fenster As XlWindowState
        Public Property WindowState As XlWindowState
            Get
                Return Fenster
            End Get
            Set(ByVal value As XlWindowState)
                Fenster = value
                Console.WriteLine("Excel WindowState = " & value.ToString())
            End Set
        End Property

        Public Sub Quit()
            Console.WriteLine("Excel beendet")
        End Sub
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            Return New Workbook
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property ActiveSheet As New Worksheet
    End Class

    Public Class Worksheet
        Friend ReadOnly Werte As New Dictionary(Of String, Object)
        Public ReadOnly Property ChartObjects As New ChartObjects

        Public ReadOnly Property Cells(ByVal Zeile As Integer, ByVal Spalte As Integer) As Range
            Get
                ' Only columns 1 to 26 turn into a letter here, while Excel itself goes on with AA
                ' and beyond.
                Return New Range(Me, Chr(64 + Spalte) & Zeile)
            End Get
        End Property

        Public ReadOnly Property Range(ByVal Cell1 As Object, ByVal Cell2 As Object) As Range
            Get
                Return New Range(Me, Adresse(Cell1) & ":" & Adresse(Cell2))
            End Get
        End Property

        Private Shared Function Adresse(ByVal Zelle As Object) As String
            If TypeOf Zelle Is Range Then Return CType(Zelle, Range).Address
            Return CStr(Zelle).ToUpper()
        End Function
    End Class

    Public Class Range
        Private ReadOnly Blatt As Worksheet
        Public ReadOnly Property Address As String

        Friend Sub New(ByVal Blatt As Worksheet, ByVal Address As String)
            Me.Blatt = Blatt
            Me.Address = Address
        End Sub

        Public Property Value As Object
            Get
                Dim Wert As Object = Nothing
                Blatt.Werte.TryGetValue(Address, Wert)
                Return Wert
            End Get
            Set(ByVal Wert As Object)
                Blatt.Werte(Address) = Wert
                Console.WriteLine(Address & " = " & Wert)
            End Set
        End Property
    End Class

    Public Class ChartObjects
        ''' <summary>
        ''' Position and size are ignored in this stub, while Excel places and sizes the new chart
        ''' with them.
        ''' </summary>
        Public Function Add(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double) As ChartObject
            Return New ChartObject
        End Function
    End Class

    Public Class ChartObject
        Public ReadOnly Property Chart As New Chart
    End Class

    Public Class Chart
        Public Property HasLegend As Boolean
        Public Property HasTitle As Boolean
        Public ReadOnly Property ChartTitle As New ChartTitle

        Private Typ As XlChartType
        Public Property ChartType As XlChartType
            Get
                Return Typ
            End Get
            Set(ByVal value As XlChartType)
                Typ = value
                Console.WriteLine("Diagramm Typ = " & value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' This stub only prints the address, while Excel plots the range's values in the chart.
        ''' </summary>
        Public Sub SetSourceData(ByVal Source As Range)
            Console.WriteLine("Diagramm Quelle = " & Source.Address)
        End Sub
    End Class

    Public Class ChartTitle
        Private Titel As String
        Public Property Text As String
            Get
                Return Titel
            End Get
            Set(ByVal value As String)
                Titel = value
                Console.WriteLine("Diagramm Titel = " & value)
            End Set
        End Property
    End Class
End Namespace
