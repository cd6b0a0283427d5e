''' <summary>
''' Holds leistung and gang together with a list of Daten_Motor and a list of Daten_Getriebe. Each
''' Getriebe owns its own list of Daten_Gang, and each Gang holds a single Single uebersezung.
''' </summary>
Public Class Daten_Zugmaschine
    Public leistung As Integer
    Public gang As Integer
    Public Motor As New List(Of Daten_Motor)
    Public Getriebe As New List(Of Daten_Getriebe)

End Class

Public Class Daten_Motor

    Public leistung As Integer
    Public u1 As Integer
    Public u2 As Integer
    Public u3 As Integer

End Class


Public Class Daten_Getriebe

    Public treibsatzradius As Integer
    Public gang As New List(Of Daten_Gang)


End Class

Public Class Daten_Gang

    Public uebersezung As Single

End Class
