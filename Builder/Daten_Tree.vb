''' <summary>
''' One entry of a category file listed in index.ini: the file, its section and the section's
''' Name_GER value.
''' </summary>
Public Class Daten_Tree
    Public Datei As String
    Public Abschnitt As String
    Public Name As String
End Class
