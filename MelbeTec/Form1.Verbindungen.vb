' Links the tracks of one system together by turning each stored connection record into neighbour
' IDs on the track objects. VerbindungsZuordnung reads the shared lists Module1.Liste_Verbindungen
' and Module1.Liste_Gleise, and writes Anfang, Fahrt, Abzweig or KoAbzweig on the matching tracks
' in place. Its SystemID field selects which tracks are changed, so it must be set before
' ZuordnenVerbindungen runs. Daten_Z1 is a separate record with fields only.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Data.OleDb
Imports System.Data.Sql
Imports System
Imports System.Convert
Imports System.Data.SQLite

Partial Public Class Form1
    Inherits Form

    Partial Friend Class VerbindungsZuordnung
        ''' <summary>
        ''' If this is never assigned it stays 0, and then only tracks whose SystemID is 0 are
        ''' updated.
        ''' </summary>
        Public SystemID As Integer

        ''' <summary>
        ''' Each connection is applied from both ends, so one record can update two tracks. For
        ''' example, GleisID1=5, Anschluss1="Ende", GleisID2=9 and Anschluss2="Anfang" give track 5
        ''' Fahrt=9 and track 9 Anfang=5. A later connection that targets the same slot overwrites
        ''' an earlier one. Connector names other than the four tested are ignored. The nested scans
        ''' make the cost grow with the number of connections times the square of the number of
        ''' tracks.
        ''' </summary>
        Public Sub ZuordnenVerbindungen()
            For Each Verbindung As Tracks.Daten_Verbindung In Module1.Liste_Verbindungen
                Dim GleisID1 As Integer = Verbindung.GleisID1
                Dim Anschluss1 As String = Verbindung.Anschluss1
                Dim GleisID2 As Integer = Verbindung.GleisID2
                Dim Anschluss2 As String = Verbindung.Anschluss2

                ' The outer scan does not stop at the first hit, so every track in the system that
                ' shares the ID receives the same assignment.
                For Each Gleis As Tracks.Daten_Gleis In Module1.Liste_Gleise
                    If Gleis.GleisID = GleisID1 And Anschluss1 = "Anfang" And Gleis.SystemID = SystemID Then
                        ' This scan only confirms that some track with GleisID2 exists, and the
                        ' stored value is that ID. A track with that ID meets the condition
                        ' whatever its own SystemID is. If no such track exists, the slot keeps
                        ' its previous value.
                        For Each ZielGleis As Tracks.Daten_Gleis In Module1.Liste_Gleise
                            If ZielGleis.GleisID = GleisID2 And Gleis.SystemID = SystemID Then
                                Gleis.Anfang = ZielGleis.GleisID
                                Exit For
                            End If
                        Next
                    End If

                    ' The connector name "Ende" fills the Fahrt slot.
                    If Gleis.GleisID = GleisID1 And Anschluss1 = "Ende" And Gleis.SystemID = SystemID Then
                        For Each ZielGleis As Tracks.Daten_Gleis In Module1.Liste_Gleise
                            If ZielGleis.GleisID = GleisID2 And Gleis.SystemID = SystemID Then
                                Gleis.Fahrt = ZielGleis.GleisID
                                Exit For
                            End If
                        Next
                    End If

                    If Gleis.GleisID = GleisID1 And Anschluss1 = "EndeAbzweig" And Gleis.SystemID = SystemID Then
                        For Each ZielGleis As Tracks.Daten_Gleis In Module1.Liste_Gleise
                            If ZielGleis.GleisID = GleisID2 And Gleis.SystemID = SystemID Then
                                Gleis.Abzweig = ZielGleis.GleisID
                                Exit For
                            End If
                        Next
                    End If

                    If Gleis.GleisID = GleisID1 And Anschluss1 = "EndeKoAbzweig" And Gleis.SystemID = SystemID Then
                        For Each ZielGleis As Tracks.Daten_Gleis In Module1.Liste_Gleise
                            If ZielGleis.GleisID = GleisID2 And Gleis.SystemID = SystemID Then
                                Gleis.KoAbzweig = ZielGleis.GleisID
                                Exit For
                            End If
                        Next
                    End If

                    ' These four checks mirror the ones above for the second end. The track named
                    ' by GleisID2 is pointed back at GleisID1, and Anschluss2 picks which slot is
                    ' set.
                    If Gleis.GleisID = GleisID2 And Anschluss2 = "Anfang" And Gleis.SystemID = SystemID Then
                        For Each ZielGleis As Tracks.Daten_Gleis In Module1.Liste_Gleise
                            If ZielGleis.GleisID = GleisID1 And Gleis.SystemID = SystemID Then
                                Gleis.Anfang = ZielGleis.GleisID
                                Exit For
                            End If
                        Next
                    End If

                    If Gleis.GleisID = GleisID2 And Anschluss2 = "Ende" And Gleis.SystemID = SystemID Then
                        For Each ZielGleis As Tracks.Daten_Gleis In Module1.Liste_Gleise
                            If ZielGleis.GleisID = GleisID1 And Gleis.SystemID = SystemID Then
                                Gleis.Fahrt = ZielGleis.GleisID
                                Exit For
                            End If
                        Next
                    End If

                    If Gleis.GleisID = GleisID2 And Anschluss2 = "EndeAbzweig" And Gleis.SystemID = SystemID Then
                        For Each ZielGleis As Tracks.Daten_Gleis In Module1.Liste_Gleise
                            If ZielGleis.GleisID = GleisID1 And Gleis.SystemID = SystemID Then
                                Gleis.Abzweig = ZielGleis.GleisID
                                Exit For
                            End If
                        Next
                    End If

                    If Gleis.GleisID = GleisID2 And Anschluss2 = "EndeKoAbzweig" And Gleis.SystemID = SystemID Then
                        For Each ZielGleis As Tracks.Daten_Gleis In Module1.Liste_Gleise
                            If ZielGleis.GleisID = GleisID1 And Gleis.SystemID = SystemID Then
                                Gleis.KoAbzweig = ZielGleis.GleisID
                                Exit For
                            End If
                        Next
                    End If
                Next
            Next
        End Sub
    End Class

End Class

''' <summary>
''' Carries a radius, a text value and a track ID together, with no logic of its own.
''' </summary>
Public Class Daten_Z1
    Public Radius As Double
    Public ZuordnungAusGleis As String
    Public GleisID As Integer
End Class
