''' <summary>
''' Defines plain record classes with public fields and no methods: a model catalogue entry, open-
''' and closed-list entries keyed by GleisID with predecessor IDs and cost values, a track list
''' entry with a length and four linked IDs, a placed text label, and per-model axis limits. These
''' classes relate to each other only through the integer IDs they share, and nothing here checks
''' that those IDs match.
''' </summary>
Public Class Daten_Alle_Modelle
    Public ID As Integer
    Public Gruppe As Integer
    Public Name_GER As String
    Public Name_ENG As String
    Public gsbName As String
    Public GleisID As Integer
    Public IsRauch As Boolean
    Public IsStaub As Boolean
    Public IsFeuer As Boolean
    Public Islicht As Boolean
    Public AchsenVorhanden As Boolean
    Public Veraltet As Boolean
    Public Konstrukteur As String
    Public Bemerkung As String
    Public EEPStandardModell As Boolean
    Public ModellTyp As String
    Public Shopset As String
    Public ShopWert As String
    Public Dateiname As String
    Public Bildname As String
    Public breite As Integer
    Public hoehe As Integer
End Class

Public Class Daten_CloseList

    Public GleisID As Integer
    ''' <summary>
    ''' _Vorgaenger is an Integer, like Vorgaenger in Daten_OpenList, but the two fields have
    ''' different names.
    ''' </summary>
    Public _Vorgaenger As Integer


End Class

Public Class Daten_OpenList

    Public Kosten_Bis_Hier As Single
    Public Kosten_Bis_Vorgaenger As Single
    Public GleisID As Integer
    Public Kosten As Single
    Public Luftlinie As Single
    Public g As Single
    Public f As Single
    Public h As Single
    Public Vorgaenger As Integer
    Public geloescht As Boolean

End Class

Public Class Daten_GleisListe

    Public GleisID As Integer
    Public Laenge As Single
    Public IDAnfang As Integer
    Public IDFahrt As Integer
    Public IDAbzweig As Integer
    Public IDKoAbzweig As Integer
    ''' <summary>
    ''' This field is spelled Luftline, while Daten_OpenList uses Luftlinie, so code copying between
    ''' the two classes must map the names by hand.
    ''' </summary>
    Public Luftline As Single


End Class

Public Class Daten_Texte

    Public ID As Integer
    Public Anzeigen As Boolean
    Public BereitsGespeichert As Boolean
    Public BereitsGeloescht As Boolean
    Public Loeschen As Boolean
    Public Inhalt As String
    Public Pos_X As Single
    Public Pos_Y As Single
    Public Markiert As Boolean

End Class

Public Class Daten_Alle_Modelle_Achsen
    Public ID As Integer
    Public Achse As String
    Public AchsNummer As Integer
    ''' <summary>
    ''' fmax and fmin are set independently; nothing here keeps fmin at or below fmax.
    ''' </summary>
    Public fmax As Single
    Public fmin As Single
End Class
