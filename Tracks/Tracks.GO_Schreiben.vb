Imports System.Math
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.Xml.Linq
Imports System.Xml.XPath



Partial Public Class Tracks

    'Versucht eine Neue Immobilie zu schreiben... Sollte ID = -1 Rückgabe folgen, Datei anweisen aufzulösen
    Public Function GO_Schreiben(ByVal _XE As XElement, ByVal _IM As Daten_GO_Immobilie, ByVal _Was As Integer)
        ' Stays -1 unless _Was is 2 and removal succeeds.
        Dim Result As Integer = -1

        'Eins zurück, da wenn es nicht geklappt hat .Add eine neue Gebaeudesammlung angefügt haben könnte...
        _IM.GebaudesammlungID = _IM.GebaudesammlungID - 1

        'Was = 2 -> Modify, also hier entfernen
        If _Was = 2 Then
            Try
                ' A missing group or entry throws here; the catch then returns -1.
                Dim ImmobilienElement As XElement = _XE.Elements("Gebaeudesammlung")(_IM.GebaudesammlungID).Elements("Immobile")(_IM.IM_Index)
                'Dann löschen...
                ImmobilienElement.Remove()
                Result = 2
            Catch ex As Exception
                Result = -1
            End Try
        End If


        ' Undoes the decrement above, so the caller's ID ends unchanged either way.
        _IM.GebaudesammlungID = _IM.GebaudesammlungID + 1
        Return Result
    End Function


    Public Function _3D_Kamera_Zaehlen(ByVal XE As XElement)
        ' Sums "Kammera" entries under every direct "Kamera3D" element.
        Dim RV As Integer = XE.Elements("Kamera3D").Elements("Kammera").Count

        Return RV
    End Function


End Class
