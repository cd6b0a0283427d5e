Public Class Daten_TELLAVEL_Object

    ' _ID entspricht der systemID
    ' erneut wird die Nummer des GleisTyps im Web genannt
    Public _Width As Integer
    Public _Height As Integer
    Public _ID As Integer
    Public _GleissystemID As Integer
    Public _ITRadius As Integer
    ''' <summary>
    ''' _Elemente is created with the object, so it starts empty and is never Nothing.
    ''' </summary>
    Public _Elemente As New List(Of Daten_TELLAVEL_Element)


End Class

''' <summary>
''' All six table lists are created empty with each element and are never Nothing.
''' </summary>
Public Class Daten_TELLAVEL_Element
    ' Position auf den Gebäude.swb
    Public _X As Integer
    Public _Y As Integer

    ' Jede Position läßt sich durch ein eigenes Gebäude bezeichnen
    Public _Modell As New List(Of Daten_TELLAVEL_Table)


    ' Jede Position läßt sich mit 4 Arten (Track1,2,3,4) belegen.
    Public _Track1 As New List(Of Daten_TELLAVEL_Table)

    Public _Track2 As New List(Of Daten_TELLAVEL_Table)

    Public _Track3 As New List(Of Daten_TELLAVEL_Table)

    Public _Track4 As New List(Of Daten_TELLAVEL_Table)


    ' Jede Position läßt sich mit einem Signal ausrüsten
    Public _Signal As New List(Of Daten_TELLAVEL_Table)


End Class

''' <summary>
''' _Count is a separate field; this class does not keep it equal to the number of entries in _e.
''' </summary>
Public Class Daten_TELLAVEL_Table


    ' einzelnes Element
    ' Tabelle der Zahlenwerte (1..?) wobei "?" die Anzahl der Spalten darstellt,
    ' die vor der aktuellen Zeile passen könnten.
    ' Diese Spalten entsprechen der Anzahl der Gleissysteme. Z.B. Modern (1), realModern (2), etc.
    ' Zeilen stellen die Basisgebäude in der Reihenfolge dar.
    ' Die erste Zeile entspricht dem Basisgebäude 1. usw.
    Public _Count As Integer
    Public _e As New List(Of Integer)


End Class
