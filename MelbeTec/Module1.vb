' Holds the program-wide state that Form1, frm_Info and frm_Gleisvergabe read and write: mouse and
' selection flags, zoom and panel sizes, paths, and lists of icons, signals, cameras, tracks and
' styles. Each control on Form1.Panel2 carries a Daten_Tag in its Tag, and the routines here reach
' those tags through late binding. Zuordnen finds the control at
' AktuellePositionX/AktuellePositionY and opens frm_Gleisvergabe modally. It then copies the ids
' left in ListeTracks, SignalWeichenID and KamName into that tag, rebuilds the used-id lists with
' ListeZuordnungenVerarbeiten and recolours the cell by completeness. The two kernel32
' declarations read and write INI files, and Properties_einlesen copies style names onto
' Liste_Gleise from ListeStile.
Imports Builder
Imports Tracks
Imports MyFunc

Module Module1

    Public LastPanel2_X_Wert As Integer
    Public LastPanel2_Y_Wert As Integer
    Public Liste_Alle_Modelle As New List(Of Daten_Alle_Modelle)

    ''' <summary>
    ''' Camera name that Zuordnen reads after frm_Gleisvergabe closes, for slot 5 on layer 4.
    ''' </summary>
    Public KamName As String = ""
    Public LayerWas As Integer = 1

    Public EEPVersion As Integer = 0

    ''' <summary>
    ''' Passed by Zuordnen to Form1.SwitchSetZuordnen together with the four dialog tracks.
    ''' </summary>
    Public Verdreht As Boolean = False
    Public Startmodus As Boolean = True
    ''' <summary>
    ''' Used by Zuordnen to read the port order for an icon from Switch.ini.
    ''' </summary>
    Private BU As New Funktionen

    Public ZuSuchendeSwitch As Integer = 0

    Public ID_Vergeben As Boolean = True
    ''' <summary>
    ''' Four slots, indices 0 to 3, because VB array bounds are inclusive; Zuordnen zeroes all four
    ''' before each dialog.
    ''' </summary>
    Public Temp_GLID(3) As Integer

    ''' <summary>
    ''' Set by Zuordnen from Form1.Komplett_Zugeordnet for the track slot, the three signal slots
    ''' and the camera slot; each keeps the result of the last assignment that ran its check.
    ''' </summary>
    Public _GL_Komplett As Boolean = False
    Public _SG_1_komplett As Boolean = False
    Public _SG_2_komplett As Boolean = False
    Public _SG_3_komplett As Boolean = False
    Public _KM_1_komplett As Boolean = False

    Public _AlleZuordnen As Boolean = False
    Public _WeicheSuchen As Boolean = False
    ''' <summary>
    ''' Layer given to Zuordnen; it is raised to 3 there when the tag's Icon_5 is 1000 or more, and
    ''' slot 5 compares it with 3 and 4.
    ''' </summary>
    Public _LayerZuordnung As Integer = 0

    Public Knoten As Double

    Public ListeTexte As New List(Of String)




    Public _Bearbeiten_LEE As Boolean = False
    Public _Bearbeiten_NZU As Boolean = False
    Public _Bearbeiten_ZUG As Boolean = False
    Public _KomplettZuordnen As Boolean = False
    Public _Sonstiges As Boolean = False
    Public _ElementeEingeblendet As Boolean = True

    Public _StartPhase As Boolean = True

    Public _Feld_1 As Boolean = False ' Bestimmt später das hinzufügen vom unteren Eigenschaftsfenster


    ''' <summary>
    ''' Zeroed by Zuordnen before each dialog.
    ''' </summary>
    Public Temp_SGID As Integer
    Public _AlteFarbe As Color
    Public _ShiftGedrueckt As Boolean = False
    Public _LetzterReiter As Integer = 0
    Public _Info_Was As Integer = 1 ' STANDARD IST 1 bei weiche. Bei Gleis ist normal = 2
    Public _Info_Was_Sig As Integer = 1
    Public _PosSigInPuzzle As Integer = 0

    Public StatusDerBearbeitung As Boolean = False

    Public BreitePanel2 As Integer
    Public HoehePanel2 As Integer
    Public NeuVonElemente As Boolean = False

    Public OriginalBreitePanel2 As Integer = 0
    Public OriginalHoehePanel2 As Integer = 0
    Public ReziseAusfuehren As Boolean = False

    Public Zoom As Boolean
    Public StartXVerschieben As Boolean
    Public NurLegen As Boolean = True

    ''' <summary>
    ''' Grid position that Zuordnen matches against each tag's Position_X and Position_Y.
    ''' </summary>
    Public AktuellePositionX As Integer = 1
    Public AktuellePositionY As Integer = 1
    Public EtwasKopiert As Boolean = False

    Public RechtsH As Integer                   'X-Positionen für Rechteck aufziehen
    Public RechtsV As Integer
    Public RechtsX As Integer
    Public RechtsY As Integer
    Public Welche_Maustaste As String           ' gibt an, ob beim Zeichnen von Rechtecken die rechte Maustaste gerückt ist
    Public PunktX_beiMausRECHTSgedrueckt As Integer
    Public PunktY_beiMausRECHTSgedrueckt As Integer

    Public LinksDiff As Integer

    Public PunktX_beiMausLINKSgedrueckt As Integer
    Public PunktY_beiMausLINKSgedrueckt As Integer
    Public LinksStart As Integer

    Public PunktX_beiMausLINKSlosgelassen As Integer
    Public PunktY_beiMausLINKSlosgelassen As Integer

    Public RechtsDiff As Integer
    Public RechtsDiff1 As Integer
    Public TextZumVerschiebenMarkiert As Boolean    ' Bei True gerade markierten Text verschieben
    Public TE_PosX As Integer
    Public TE_PosY As Integer
    Public VerbindungGefunden As Boolean
    Public ElementGefunden As Boolean
    Public RechteckAufziehen As Boolean
    Public RechtsVerschoben As Boolean
    Public LinksKpVerschieben As Boolean
    Public KP_Wird_Verschoben As Boolean

    ' TELLAVEL Rechte Maustaste verschieben *****************

    Public AusgewaehltesGleis As Integer
    Public WizzardGestartetFahrweg As Boolean

    Public AusgewaehltesSignal As Integer
    Public WizzardGestartetSignal As Boolean

    ' Tellavel Rechte Maustaste verschieben *******************
    Public PtStart As Point
    Public PtEnd As Point
    Public PtStart1 As Point
    Public PtEnd1 As Point
    Public MausXStart As Integer
    Public MausYStart As Integer
    Public MausXEnde As Integer
    Public MausYEnde As Integer
    Public Maus_X As Integer
    Public Maus_Y As Integer
    Public EndeX As Integer
    Public EndeXTemp As Integer
    Public EndeY As Integer
    Public EndeYTemp As Integer
    Public Panel2_Breite_Temp As Integer
    Public Panel2_Verhaeltnis_X As Integer
    Public Panel2_Verhaeltnis_Y As Integer
    Public StartXTemp As Integer
    Public StartYTemp As Integer
    Public GedruecktShift As Boolean

    Public HilfslinienSchalter As Boolean

    ''' <summary>
    ''' ANSI variants of the kernel32 INI functions; the LPStr attributes pass the strings as
    ''' single-byte text in the system code page.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpSchlüsselName As String, _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, _
        ByVal lpReturnedString As String, _
        ByVal nSize As Integer, _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer              ' lesen aus INI-Dateien

    ''' <summary>
    ''' Writes one key under one section of the given INI file; the return value is nonzero on
    ''' success.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" ( _
            <MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, _
            <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, _
            <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, _
            <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer              ' schreiben in INI-Dateien

    Public ZoomStufe As Single = 1

    Public AnzahlSpalten As Integer = 0
    Public AnzahlZeilen As Integer = 0
    Public ErsterStartGleisbild As Integer = 0

    Public Vorhanden As New List(Of String)

    Public FaktorPixelX As Double = 1
    Public FaktorPixelY As Double = 1
    Public Ska_Faktor_Breite As Double = 1
    Public Ska_Faktor_Hoehe As Double = 1

    Public ICON_ID As Integer
    ''' <summary>
    ''' Zeroed before each dialog in Zuordnen and read afterwards as the switch or signal id to
    ''' store.
    ''' </summary>
    Public SignalWeichenID As Integer

    Public IMG As Image
    Public Layer As Integer = 0
    Public KorrektZugeordnet As Boolean = False
    Public KP_Suchen As Boolean = False
    Public GewaehltesObjekt As Integer = 0
#Region "Variablen"
    Public BauModus As Boolean = True
    Public GroesseX As Integer = 40
    Public GroesseY As Integer = 40

    Public StartX As Integer = 0
    Public StartY As Integer = 0
    Public OffsetX As Integer = 0
    Public OffsetY As Integer = 0
    Public ZielX As Integer = 0
    Public ZielY As Integer = 0
    Public BereichX As Integer = 0
    Public BereichY As Integer = 0
    Public NeuesX As Integer = 0
    Public NeuesY As Integer = 0
    Public ausgeschnitten As Boolean = False
    Public eingefuegt As Boolean = False

    Public Ausgewaehlter_Kontaktpunkt As Integer = 0
    Public LinksErsterDurchlauf As Boolean = False
    Public LinksX As Integer = 0
    Public LinksY As Integer = 0

    Public Maus_Gedrueckt As Boolean = False
    Public RechtsGedrueckt As Boolean = False
    Public STRG_gedruckt As Boolean = False
    Public FahrwegeVerschieben As Boolean = False
    Public Shift_Gedrueckt As Boolean = False
    Public GedrueckteRechteMaustaste As Boolean = False
    Public GedrueckteLinkeMaustaste As Boolean = False
    Public FahrwegeVerschieben_X_Start As Boolean = False
    Public FahrwegeVerschieben_Y_Start As Boolean = False
    Public ListeBilder As New List(Of Daten_Bilder)
    Public ListeBilderBeleuchtung As New List(Of Daten_Bilder)
    Public ListeBilderSignale As New List(Of Daten_Bilder)

    Public ListeKamera3D As New List(Of Daten_3DKamera)
    Public ListeKamera As New List(Of Daten_Kamera)
    Public ListeSignale As New List(Of Daten_Signal)
    Public ListeSignaleH As New List(Of Daten_Signal)
    ''' <summary>
    ''' Per-cell record kept in the Tag of each control on Form1.Panel2. ListeZuordnungenVerarbeiten
    ''' and Zuordnen reach its members by late binding, so member names there are matched at run
    ''' time without regard to case (Track_A, TRACK_A, id_2).
    ''' </summary>
    Public Class Daten_Tag
        Public Name As String
        Public Position_X As Integer
        Public Position_Y As Integer
        Public Gleis_ID As Integer
        Public Key_ID As Integer
        Public KontaktZiel As Integer
        Public stellung As Integer
        Public clsid As String
        Public DKWType As Integer
        ''' <summary>
        ''' Created with each tag.
        ''' </summary>
        Public ListeDKWGleise As New List(Of Integer)
        Public Layer As Integer
        Public IMG_1 As Bitmap
        Public IMG_2 As Bitmap
        Public IMG_3 As Bitmap
        Public IMG_4 As Bitmap
        Public IMG_5 As Bitmap
        ''' <summary>
        ''' Zuordnen writes ID_2 to ID_4 for info slots 2 to 4, and writes ID_2 again for slot 5 on
        ''' layer 3.
        ''' </summary>
        Public ID_1 As Integer
        Public ID_2 As Integer
        Public ID_3 As Integer
        Public ID_4 As Integer
        Public ID_5 As Integer
        ''' <summary>
        ''' Four track ids that Zuordnen fills for slot 1, in the port order read from Switch.ini.
        ''' </summary>
        Public TRACK_A As Integer
        Public TRACK_B As Integer
        Public TRACK_C As Integer
        Public TRACK_D As Integer
        Public ICON_1 As Integer
        Public ICON_2 As Integer
        Public ICON_3 As Integer
        Public ICON_4 As Integer
        Public ICON_5 As Integer
        ''' <summary>
        ''' Set to SignalWeichenID when slot 1 is assigned.
        ''' </summary>
        Public Switch As Integer
        ''' <summary>
        ''' Filled from the four entries returned by Form1.SwitchSetZuordnen.
        ''' </summary>
        Public SwitchSet_A As String
        Public SwitchSet_B As String
        Public SwitchSet_C As String
        Public SwitchSet_D As String
        Public Markiert As Boolean
        Public Veraendert As Boolean
        Public FertigBearbeitet As Boolean
        Public ZuLoeschen As Boolean
        Public GleisFertig As Boolean
        Public SignalFertig As Boolean
        Public BackgroundIMG As Bitmap
        ''' <summary>
        ''' Silver when Komplett_Zugeordnet reports the cell complete, LightPink otherwise.
        ''' </summary>
        Public FarbeHintergrund As Color
        ''' <summary>
        ''' Written by Zuordnen for slot 5 on layer 4.
        ''' </summary>
        Public KameraName As String

        Public TRACK_A_V As Boolean
        Public TRACK_B_V As Boolean
        Public TRACK_C_V As Boolean
        Public TRACK_D_V As Boolean
        Public Switch_V As Boolean
        Public ID_1_V As Boolean
        Public ID_2_V As Boolean
        Public ID_3_V As Boolean
        Public ID_4_V As Boolean
        Public ID_5_V As Boolean

        ''' <summary>
        ''' A copy of this tag; the DKW track list is shared with the original.
        ''' </summary>
        Public Function Kopie() As Daten_Tag
            ' The Bitmap fields of the copy also refer to the same images as the original, so
            ' disposing an image through one of them affects both.
            Return DirectCast(MemberwiseClone(), Daten_Tag)
        End Function
    End Class

    ''' <summary>
    ''' Holds a subset of Daten_Tag's fields. It has no Gleis_ID, Key_ID, KontaktZiel, stellung,
    ''' clsid, DKWType, DKW track list or _V flags.
    ''' </summary>
    Public Class Daten_Tag_TEMP
        Public Name As String
        Public Position_X As Integer
        Public Position_Y As Integer
        Public Layer As Integer
        Public IMG_1 As Bitmap
        Public IMG_2 As Bitmap
        Public IMG_3 As Bitmap
        Public IMG_4 As Bitmap
        Public IMG_5 As Bitmap
        Public ID_1 As Integer
        Public ID_2 As Integer
        Public ID_3 As Integer
        Public ID_4 As Integer
        Public ID_5 As Integer
        Public TRACK_A As Integer
        Public TRACK_B As Integer
        Public TRACK_C As Integer
        Public TRACK_D As Integer
        Public ICON_1 As Integer
        Public ICON_2 As Integer
        Public ICON_3 As Integer
        Public ICON_4 As Integer
        Public ICON_5 As Integer
        Public Switch As Integer
        Public SwitchSet_A As String
        Public SwitchSet_B As String
        Public SwitchSet_C As String
        Public SwitchSet_D As String
        Public Markiert As Boolean
        Public BackgroundIMG As Bitmap
        Public Veraendert As Boolean

        Public FertigBearbeitet As Boolean
        Public ZuLoeschen As Boolean
        Public GleisFertig As Boolean
        Public SignalFertig As Boolean
        Public FarbeHintergrund As Color
        Public KameraName As String
    End Class

    ''' <summary>
    ''' One icon of the palette, read from the resources by Form1_Load.
    ''' </summary>
    Public Class Daten_Bilder
        Public Bild As Bitmap
        Public Name As String
        Public IconID As Integer
        Public Layer As Integer
        Public Gruppe As Integer
        Public Position As Integer
        Public ToolTip As String
        Public AnzahlBeleuchtung As Integer
    End Class

    Public ListeZuKopieren As New List(Of Object)
    Public ListezuLoeschen As New List(Of Object)
    Public Class Daten_Verarbeitet
        Public ID As Integer
        Public SystemID As Integer
    End Class

    ''' <summary>
    ''' Rebuilds ListeVerarbeitet with every distinct TRACK_A to TRACK_D value, and
    ''' ListeVerarbeitetID with every distinct id_2 to id_4 value, across all controls on
    ''' Form1.Panel2 in first-seen order. Every control on the panel must carry a tag with these
    ''' members, or the late-bound access throws. Contains on a List is a linear scan, so the work
    ''' grows with the square of the number of distinct values.
    ''' </summary>
    Public Sub ListeZuordnungenVerarbeiten()
        ' Clearing first makes ids that no control uses any more drop out of both lists.
        ListeVerarbeitet.Clear()
        ListeVerarbeitetID.Clear()

        For Each x As Object In Form1.Panel2.Controls
            ' Track_A Elemente *****************************
            If ListeVerarbeitet.Contains(x.tag.TRACK_A) = False Then
                ListeVerarbeitet.Add(x.tag.TRACK_A)
            End If

            ' Track_B Elemente ***************************
            If ListeVerarbeitet.Contains(x.tag.TRACK_B) = False Then
                ListeVerarbeitet.Add(x.tag.TRACK_B)
            End If

            ' Track_C Elemente *******************************
            If ListeVerarbeitet.Contains(x.tag.TRACK_C) = False Then
                ListeVerarbeitet.Add(x.tag.TRACK_C)
            End If

            ' Track_D Elemente *************************
            If ListeVerarbeitet.Contains(x.tag.TRACK_D) = False Then
                ListeVerarbeitet.Add(x.tag.TRACK_D)
            End If

            ' Only slots 2 to 4 are gathered here; ID_1 and ID_5 are not collected.
            If ListeVerarbeitetID.Contains(x.tag.id_2) = False Then
                ListeVerarbeitetID.Add(x.tag.id_2)
            End If

            If ListeVerarbeitetID.Contains(x.tag.id_3) = False Then
                ListeVerarbeitetID.Add(x.tag.id_3)
            End If

            If ListeVerarbeitetID.Contains(x.tag.id_4) = False Then
                ListeVerarbeitetID.Add(x.tag.id_4)
            End If


        Next
    End Sub
    Public ListeVerarbeitetNeu As New List(Of Daten_Verarbeitet)

    Public AnzahlGleiseZuObjekt As Integer = 0
    Public Liste_Weichen As New List(Of Daten_Gleis)
    Public Liste_Gleise As New List(Of Daten_Gleis)
    Public Liste_Verbindungen As New List(Of Daten_Verbindung)
    Public ListeFuerTELLAVELVerwendet As New List(Of Integer)
    Public ListeStile As New List(Of Daten_Stile)
    Public AnzahlGleiseZuObjektTEMP As Integer = 0
    Public WeicheMarkieren As Boolean = False
    Public AllesErledigt As Boolean = False
    Public Abgebrochen As Boolean = False
    Public Zoomfaktor As Integer = 1
    Public Breite As Integer = 1
    Public Laenge As Integer = 1

    Public Anlage_geladen As Boolean = True
    Public EEPResPfad As String = ""
    Public ListeTracks As New List(Of Integer)

    Public ProgrammUeberschrift As String = ""
    Public PuzzleVeraendert As Boolean = False

    Public RueckgabeSignalID As Integer = 0
    Public EEPPfad As String = ""
    Public EEPAnlagenPfad As String = ""
    Public AnlagenNameInklPfad As String = ""
    Public EEPGBSPfad As String = ""

    ''' <summary>
    ''' Enables or disables copy, cut, paste and delete together on the toolbar, the main menu and
    ''' the context menu, so the three entry points always agree.
    ''' </summary>
    Public Sub BereichCopyPastFreigeben(ByVal _Freigabe As Boolean)
        Form1.IC_Kopieren.Enabled = _Freigabe
        Form1.mnu_Kopieren.Enabled = _Freigabe
        Form1.ctx_Kopieren.Enabled = _Freigabe

        Form1.IC_Ausschneiden.Enabled = _Freigabe
        Form1.mnu_Ausschneiden.Enabled = _Freigabe
        Form1.ctx_Ausschneiden.Enabled = _Freigabe

        Form1.Ic_Einfuegen.Enabled = _Freigabe
        Form1.mnu_Einfügen.Enabled = _Freigabe
        Form1.ctx_Einfuegen.Enabled = _Freigabe

        Form1.IC_Loeschen.Enabled = _Freigabe
        Form1.mnu_Loeschen.Enabled = _Freigabe
        Form1.ctx_Loeschen.Enabled = _Freigabe
    End Sub

    ''' <summary>
    ''' Assigns ids to the cell at the current grid position for info slot _Was, 1 to 5, through the
    ''' modal frm_Gleisvergabe dialog. The dialog reports back through shared fields: ListeTracks,
    ''' SignalWeichenID, KamName, Verdreht and Abgebrochen. frm_Info is hidden during the dialog and
    ''' shown again at the end.
    ''' </summary>
    Public Sub Zuordnen(ByVal _Layer As Integer, ByVal _Was As Integer)
        _LayerZuordnung = _Layer

        Dim _Info As Bitmap = Nothing

        ' _Was picks the frm_Info picture box, E1_0 to E5_0, whose background image must be
        ' present for the assignment to go ahead.
        If _Was = 1 Then _Info = frm_Info.E1_0.BackgroundImage
        If _Was = 2 Then _Info = frm_Info.E2_0.BackgroundImage
        If _Was = 3 Then _Info = frm_Info.E3_0.BackgroundImage
        If _Was = 4 Then _Info = frm_Info.E4_0.BackgroundImage
        If _Was = 5 Then _Info = frm_Info.E5_0.BackgroundImage

        ' This exits only when _Was is outside 1 to 5 or the chosen picture is empty. Nothing is
        ' hidden or changed in that case.
        If _Info Is Nothing Then
            Exit Sub
        End If

        frm_Info.Hide()

        For Each _x As Object In Form1.Panel2.Controls
            ' Only the first control at the current grid position is handled; the Exit For below
            ' stops the search.
            If _x.tag.Position_X = AktuellePositionX And _x.tag.Position_Y = AktuellePositionY Then
                Form1.InfoAnzeigeEinstellen(_x)
                Form1.EingabeInitialisieren(_x, _Was)
                ' Four zero entries let the dialog and the code below index 0 to 3; any id the
                ' dialog leaves at 0 is stored as 0.
                ListeTracks.Clear()
                ListeTracks.Add(0)
                ListeTracks.Add(0)
                ListeTracks.Add(0)
                ListeTracks.Add(0)

                Temp_GLID(0) = 0
                Temp_GLID(1) = 0
                Temp_GLID(2) = 0
                Temp_GLID(3) = 0
                Temp_SGID = 0
                SignalWeichenID = 0
                frm_Gleisvergabe.chk_Verdreht.CheckState = CheckState.Unchecked

                ' A fifth icon of 1000 or more forces layer 3, which the slot 5 branch below
                ' treats as a signal id instead of a camera name.
                If _x.tag.Icon_5 >= 1000 Then _LayerZuordnung = 3
                frm_Gleisvergabe.ShowDialog()

                ' After a cancel the tag keeps all its old values and no colour is changed.
                If Abgebrochen = False Then


                    ' Slot 1 first stores the tracks in dialog order, then lets Switch.ini reorder
                    ' them for this icon.
                    If _Was = 1 Then
                        _x.tag.Track_A = ListeTracks(0)
                        _x.tag.Track_B = ListeTracks(1)
                        _x.tag.Track_C = ListeTracks(2)
                        _x.tag.Track_D = ListeTracks(3)

                        ' Item(0) to Item(3) are read, so the list must hold at least four
                        ' entries. Each entry is a dialog position from 1 to 4 naming the
                        ' ListeTracks item that the port takes. For example, entries 3,1,2,4 give
                        ' Track_A = ListeTracks(2), Track_B = ListeTracks(0), Track_C =
                        ' ListeTracks(1) and Track_D = ListeTracks(3). An entry outside 1 to 4
                        ' keeps the dialog-order value set above. Every case reads ListeTracks and
                        ' not the tag, so the order of the four Select blocks does not matter.
                        Dim _Welcher As List(Of String) = BU.Switch_Datei_Lesen(Application.StartupPath & "\Switch.ini", _x.tag.icon_1)
                        Select Case _Welcher.Item(0)
                            Case 1
                                _x.tag.Track_A = ListeTracks(0)
                            Case 2
                                _x.tag.Track_A = ListeTracks(1)
                            Case 3
                                _x.tag.Track_A = ListeTracks(2)
                            Case 4
                                _x.tag.Track_A = ListeTracks(3)
                        End Select

                        Select Case _Welcher.Item(1)
                            Case 1
                                _x.tag.Track_B = ListeTracks(0)
                            Case 2
                                _x.tag.Track_B = ListeTracks(1)
                            Case 3
                                _x.tag.Track_B = ListeTracks(2)
                            Case 4
                                _x.tag.Track_B = ListeTracks(3)
                        End Select

                        Select Case _Welcher.Item(2)
                            Case 1
                                _x.tag.Track_C = ListeTracks(0)
                            Case 2
                                _x.tag.Track_C = ListeTracks(1)
                            Case 3
                                _x.tag.Track_C = ListeTracks(2)
                            Case 4
                                _x.tag.Track_C = ListeTracks(3)
                        End Select

                        Select Case _Welcher.Item(3)
                            Case 1
                                _x.tag.Track_D = ListeTracks(0)
                            Case 2
                                _x.tag.Track_D = ListeTracks(1)
                            Case 3
                                _x.tag.Track_D = ListeTracks(2)
                            Case 4
                                _x.tag.Track_D = ListeTracks(3)
                        End Select

                        _x.tag.switch = SignalWeichenID

                        ' SwitchSetZuordnen gets the tracks in dialog order, not the reordered
                        ' ones, plus Verdreht.
                        Dim _SwSet As Object = Form1.SwitchSetZuordnen(_x.tag.icon_1, Verdreht, SignalWeichenID, ListeTracks(0), ListeTracks(1), ListeTracks(2), ListeTracks(3))
                        ' An exception while reading the four entries is swallowed. Fields set
                        ' before it keep their new value, and the rest keep their old one.
                        Try
                            _x.tag.SwitchSet_A = _SwSet(0)
                            _x.tag.SwitchSet_B = _SwSet(1)
                            _x.tag.SwitchSet_C = _SwSet(2)
                            _x.tag.SwitchSet_D = _SwSet(3)
                        Catch

                        End Try

                    End If

                    If _Was = 2 Then
                        _x.Tag.ID_2 = SignalWeichenID
                    End If
                    If _Was = 3 Then
                        _x.Tag.ID_3 = SignalWeichenID
                    End If
                    If _Was = 4 Then
                        _x.Tag.ID_4 = SignalWeichenID
                    End If

                    ' Slot 5 acts as a camera assignment on layer 4 and as a signal id stored in
                    ' ID_2 on layer 3; on any other layer nothing is written.
                    If _Was = 5 And _LayerZuordnung = 4 Then
                        _x.Tag.KameraName = KamName
                        frm_Info.lbl_Kamera_Name.Text = KamName
                    End If

                    If _Was = 5 And _LayerZuordnung = 3 Then
                        _x.Tag.ID_2 = SignalWeichenID
                        frm_Info.lbl_Kamera_Name.Text = CType(SignalWeichenID, String)
                    End If

                    ' Rebuilt here so ListeVerarbeitet and ListeVerarbeitetID include the ids just
                    ' written.
                    ListeZuordnungenVerarbeiten()

                    ' Each present slot picture runs its own completeness check and overwrites the
                    ' colour, so the highest-numbered present slot decides it. For example, slot 1
                    ' complete but slot 2 incomplete gives LightPink.
                    If frm_Info.E1_0.BackgroundImage Is Nothing = False Then

                        _GL_Komplett = Form1.Komplett_Zugeordnet(_x.tag, True, 0)

                        If _GL_Komplett = True Then
                            _x.tag.farbeHintergrund = Color.Silver
                        Else
                            _x.tag.farbeHintergrund = Color.LightPink
                        End If

                    End If

                    If frm_Info.E2_0.BackgroundImage Is Nothing = False Then

                        _SG_1_komplett = Form1.Komplett_Zugeordnet(_x.tag, False, 1)

                        If _SG_1_komplett = True Then
                            _x.tag.farbeHintergrund = Color.Silver
                        Else
                            _x.tag.farbeHintergrund = Color.LightPink
                        End If

                    End If

                    If frm_Info.E3_0.BackgroundImage Is Nothing = False Then

                        _SG_2_komplett = Form1.Komplett_Zugeordnet(_x.tag, False, 2)

                        If _SG_2_komplett = True Then
                            _x.tag.farbeHintergrund = Color.Silver
                        Else
                            _x.tag.farbeHintergrund = Color.LightPink
                        End If

                    End If

                    If frm_Info.E4_0.BackgroundImage Is Nothing = False Then

                        _SG_3_komplett = Form1.Komplett_Zugeordnet(_x.tag, False, 3)

                        If _SG_3_komplett = True Then
                            _x.tag.farbeHintergrund = Color.Silver
                        Else
                            _x.tag.farbeHintergrund = Color.LightPink
                        End If

                    End If

                    If frm_Info.E5_0.BackgroundImage Is Nothing = False Then

                        _KM_1_komplett = Form1.Komplett_Zugeordnet(_x.tag, False, 4)

                        If _KM_1_komplett = True Then
                            _x.tag.farbeHintergrund = Color.Silver
                        Else
                            _x.tag.farbeHintergrund = Color.LightPink
                        End If

                    End If

                    ' Called a second time so frm_Info shows the values just assigned.
                    Form1.InfoAnzeigeEinstellen(_x)

                End If
                ' Reset even after a cancel so that the next call starts from False.
                Abgebrochen = False
                Exit For

            End If
        Next

        ' Runs even when no control matched the current position.
        Form1.PuzzleAktualisieren(False, False, False)
        frm_Info.Show()
        Form1.Focus()
    End Sub


    ''' <summary>
    ''' Gives each track of Liste_Gleise the name of its track style, found in ListeStile by the
    ''' track's gsbname.
    ''' </summary>
    Public Sub Properties_einlesen()
        For Each Gleis In Liste_Gleise
            For Each Stil In ListeStile
                ' Only the track side is upper-cased, so a match needs gsbName stored in upper
                ' case. When several styles match, the last one wins; a track with no match keeps
                ' its StilName.
                If Stil.gsbName = UCase(Gleis.gsbname) Then Gleis.StilName = Stil.Name
            Next
        Next
    End Sub

    ''' <summary>
    ''' Filled only by ListeZuordnungenVerarbeiten. Integer fields of Daten_Tag start at 0, so 0 is
    ''' in these lists whenever any cell still has an unset track or id.
    ''' </summary>
    Public ListeVerarbeitet As New List(Of Integer)
    Public ListeVerarbeitetID As New List(Of Integer)
#End Region
End Module
