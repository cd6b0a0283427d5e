''' <summary>
''' Holds two String fields, LUAS and LUAPath, with no behaviour.
''' </summary>
Public Class Daten_EEPLua
    Public LUAS As String
    Public LUAPath As String
End Class
