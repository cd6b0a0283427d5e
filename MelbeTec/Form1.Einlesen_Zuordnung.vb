Imports Tracks

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Anlage einlesen"

    ''' <summary>
    ''' The layout EEP last opened, loaded in Form1_Load and read by the four passes.
    ''' </summary>
    Private xlDatei As XElement

    Public Sub RasterNeuBerechnen()
        GleissystemEinlesen(0)
    End Sub

    Public Sub SignalNeuBerechnen()
        GleissystemEinlesen(1)
    End Sub

    Public Sub KameraNeuBerechnen()
        GleissystemEinlesen(2)
    End Sub

    Public Sub Weichen3DNeuBerechnen()
        GleissystemEinlesen(3)
    End Sub

    ''' <summary>
    ''' Reads the connections, tracks and signals of the Gleissystem at zero-based position
    ''' _SystemID into Liste_Verbindungen, Liste_Gleise and ListeSignale.
    ''' </summary>
    Private Sub GleissystemEinlesen(ByVal _SystemID As Integer)
        For i As Integer = 0 To MT.GL_Verbindung_Zaehlen(xlDatei, _SystemID) - 1
            Liste_Verbindungen.Add(MT.GL_Verbindung_Lesen(xlDatei, _SystemID, i))
        Next
        For i As Integer = 0 To MT.GL_Zaehlen(xlDatei, _SystemID) - 1
            Liste_Gleise.Add(MT.GL_Lesen(_SystemID, i, xlDatei, 0, 0, 0, Liste_Alle_Modelle, Liste_Verbindungen, False))
            For s As Integer = 0 To MT.SG_Zaehlen(xlDatei, _SystemID, i) - 1
                ListeSignale.Add(MT.SG_Lesen(xlDatei, _SystemID, i, s, 0, 0, 0))
            Next
        Next
    End Sub

    Public Sub VerbindungSuchenParallel(ByVal _SystemID As Integer)
        Dim Zuordnung As New VerbindungsZuordnung With {.SystemID = _SystemID}
        Zuordnung.ZuordnenVerbindungen()
    End Sub

#End Region

#Region "Zuordnung"

    ''' <summary>
    ''' Shows the five layer images and the assigned IDs of the tile in frm_Info.
    ''' </summary>
    Public Sub InfoAnzeigeEinstellen(ByVal _Kachel As Object)
        Dim T = _Kachel.Tag
        With frm_Info
            .E1_0.BackgroundImage = T.IMG_1
            .E2_0.BackgroundImage = T.IMG_2
            .E3_0.BackgroundImage = T.IMG_3
            .E4_0.BackgroundImage = T.IMG_4
            .E5_0.BackgroundImage = T.IMG_5
            .lbl_E1.Text = T.TRACK_A & "/" & T.TRACK_B & "/" & T.TRACK_C & "/" & T.TRACK_D & vbCrLf & "W " & T.Switch
            .lbl_E2.Text = T.ID_2
            .lbl_E3.Text = T.ID_3
            .lbl_E4.Text = T.ID_4
            .lbl_Kamera_Name.Text = If(T.ICON_5 >= 1000, CStr(T.ID_2), T.KameraName)
        End With
    End Sub

    ''' <summary>
    ''' Fills frm_Gleisvergabe for slot _Was of the tile: tracks and switch (1), a signal (2 to 4),
    ''' a camera or, for end-of-track tiles, a signal ID (5). Only objects of the panel's track
    ''' system (LayerWas) are offered.
    ''' </summary>
    Public Sub EingabeInitialisieren(ByVal _Kachel As Object, ByVal _Was As Integer)
        Dim T = _Kachel.Tag
        Dim Gleise = (From g In Liste_Gleise Where g.GleisSystemID = LayerWas).ToList
        Dim Auswahl As New List(Of String) From {"0"}
        Dim Vorgabe As String = "0"
        With frm_Gleisvergabe
            .Was = _Was
            For Each Feld In {.cbo_A, .cbo_B, .cbo_C, .cbo_D}
                Feld.Items.Clear()
                Feld.Items.Add("0")
                For Each g In Gleise
                    Feld.Items.Add(g.GleisID & " " & g.StilName)
                Next
                Feld.Enabled = (_Was = 1)
            Next
            .cbo_A.Text = T.TRACK_A
            .cbo_B.Text = T.TRACK_B
            .cbo_C.Text = T.TRACK_C
            .cbo_D.Text = T.TRACK_D
            If _Was = 1 Then
                Auswahl.AddRange(From g In Gleise Where g.Key_ID > 0 Select g.Key_ID & " (" & g.GleisID & ")")
                Vorgabe = T.Switch
            ElseIf _Was < 5 Or T.ICON_5 >= 1000 Then
                Auswahl.AddRange(From s In ListeSignale Where s.GleisSystem = LayerWas Select s.Key_ID & " " & s.name)
                Vorgabe = If(_Was < 5, CallByName(T, "ID_" & _Was, CallType.Get), T.ID_2)
            Else
                Auswahl = (From k In ListeKamera Select k.name).ToList
                Vorgabe = T.KameraName
            End If
            .cbo_Auswahl.Items.Clear()
            .cbo_Auswahl.Items.AddRange(Auswahl.ToArray)
            .cbo_Auswahl.Text = Vorgabe
            .lbl_Auswahl.Text = ListeTexte(If(_Was = 1, 66, If(_Was < 5 Or T.ICON_5 >= 1000, 68, 69)))
        End With
        ' Stays True unless the dialog is left with OK.
        Abgebrochen = True
    End Sub

    ''' <summary>
    ''' Whether slot _Nr of the tile is fully assigned: 0 the track icon (all its connections, and
    ''' the switch for icons of the switch tab), 1 to 3 the signal icons, 4 the camera or
    ''' end-of-track icon. A slot without an icon has nothing assigned and gives False.
    ''' </summary>
    Public Function Komplett_Zugeordnet(ByVal _Tag As Object, ByVal _GleisLayer As Boolean, ByVal _Nr As Integer) As Boolean
        If _GleisLayer Then
            If _Tag.ICON_1 = 0 Then Return False
            Dim Icon As List(Of String) = BU.IconIDfestlegen("_" & _Tag.ICON_1 & "_0", ListeTexte)
            Dim Gleise() As Integer = {_Tag.TRACK_A, _Tag.TRACK_B, _Tag.TRACK_C, _Tag.TRACK_D}
            If Gleise.Take(CInt(Icon(2))).Contains(0) Then Return False
            Return Icon(1) <> 2 Or _Tag.Switch <> 0
        End If
        If _Nr = 4 Then
            If _Tag.ICON_5 = 0 Then Return False
            If _Tag.ICON_5 >= 1000 Then Return _Tag.ID_2 <> 0
            Return _Tag.KameraName <> ""
        End If
        If CallByName(_Tag, "ICON_" & _Nr + 1, CallType.Get) = 0 Then Return False
        Return CallByName(_Tag, "ID_" & _Nr + 1, CallType.Get) <> 0
    End Function

#End Region

End Class
