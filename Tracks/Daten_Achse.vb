''' <summary>
''' Pairs a Parameter value with a Velocity value, both Single, with no behaviour.
''' </summary>
Public Class Daten_Achse
    Public Parameter As Single
    Public Velocity As Single


End Class
