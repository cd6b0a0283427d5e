''' <summary>
''' Defines three small records: a Name with a gsbName; an axis with a name, a number and fmax/fmin
''' limits; and four Boolean effect flags.
''' </summary>
Public Class Daten_Stile

    Public Name As String
    Public gsbName As String

End Class

Public Class AktuelleAchse
    Public Name As String
    Public AchsNr As Integer
    Public fmax As Single
    Public fmin As Single

End Class

Public Class ModellStatus
    Public IsLight As Boolean
    Public IsDust As Boolean
    Public IsFire As Boolean
    Public IsSmoke As Boolean
End Class
