''' <summary>
''' Holds two lists of Pos and Inhalt pairs, Funktionen and Zeilen, both starting empty.
''' </summary>
Public Class Daten_LUA
    Public Anzeigen

    Public Funktionen As New List(Of Daten_LUA_Details)
    Public Zeilen As New List(Of Daten_LUA_Details)


End Class

Public Class Daten_LUA_Details

    Public Pos As Integer
    Public Inhalt As String


End Class
