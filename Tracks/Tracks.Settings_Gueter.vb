' Reads global settings and goods records out of an XML element into Daten_Settings and
' Daten_Gueter objects. Settings_Lesen copies one attribute per field from the Settings child
' element. _Gueter_Zaehlen returns the number of Good entries, which bounds the zero-based indexes
' that _Gueter_Lesen accepts. _Gueter_Lesen builds one good from its four Dreibein vectors and
' turns their text into culture-dependent numbers.
Imports System.Math
Imports System.Threading.Thread


Partial Public Class Tracks

#Region "Settings"
    ''' <summary>
    ''' Globale Einstellungen.
    ''' </summary>
    ''' <param name="XE">Quelle</param>
    Public Function Settings_Lesen(ByVal XE As System.Xml.Linq.XElement)
        ' On a sequence, the attribute axis reads only the first Settings element; a missing
        ' element or attribute yields Nothing, which is then converted implicitly to each field's
        ' type.
        Dim Settings As New Daten_Settings
        Settings.TrainElect = XE.Elements("Settings").@TrainElect
        Settings.AutoSwitch = XE.Elements("Settings").@AutoSwitch
        Settings.ActCamera_POSX = XE.Elements("Settings").@ActCamera_POSX
        Settings.ActCamera_POSY = XE.Elements("Settings").@ActCamera_POSY
        Settings.ActCamera_POSZ = XE.Elements("Settings").@ActCamera_POSZ
        Settings.ActCamera_DIRX = XE.Elements("Settings").@ActCamera_DIRX
        Settings.ActCamera_DIRY = XE.Elements("Settings").@ActCamera_DIRY
        Settings.ActCamera_DIRZ = XE.Elements("Settings").@ActCamera_DIRZ
        Settings.ActCamera_BINX = XE.Elements("Settings").@ActCamera_BINX
        Settings.ActCamera_BINY = XE.Elements("Settings").@ActCamera_BINY
        Settings.ActCamera_BINZ = XE.Elements("Settings").@ActCamera_BINZ
        Settings.ActCamera_NORX = XE.Elements("Settings").@ActCamera_NORX
        Settings.ActCamera_NORY = XE.Elements("Settings").@ActCamera_NORY
        Settings.ActCamera_NORZ = XE.Elements("Settings").@ActCamera_NORZ
        Settings.ActCamera_Mode = XE.Elements("Settings").@ActCamera_Mode
        Settings.ActCamera_No = XE.Elements("Settings").@ActCamera_No
        Settings.ActCamera_Persp = XE.Elements("Settings").@ActCamera_Persp
        Settings.ActCamera_Timer = XE.Elements("Settings").@ActCamera_Timer
        Settings.ActZugId = XE.Elements("Settings").@ActZugId
        Settings.ActRollIdx = XE.Elements("Settings").@ActRollIdx
        Settings.Plan2DZoom = XE.Elements("Settings").@Plan2DZoom
        Settings.Plan2DPosX = XE.Elements("Settings").@Plan2DPosX
        Settings.Plan2DPosY = XE.Elements("Settings").@Plan2DPosY
        Settings.GREAT_CL = XE.Elements("Settings").@GREAT_CL
        Settings.THotKey_A = XE.Elements("Settings").@THotKey_A
        Settings.THotKey_B = XE.Elements("Settings").@THotKey_B
        Settings.THotKey_C = XE.Elements("Settings").@THotKey_C
        Settings.THotKey_D = XE.Elements("Settings").@THotKey_D
        Settings.THotKey_E = XE.Elements("Settings").@THotKey_E
        Settings.THotKey_F = XE.Elements("Settings").@THotKey_F
        Settings.THotKey_G = XE.Elements("Settings").@THotKey_G
        Settings.THotKey_H = XE.Elements("Settings").@THotKey_H
        Settings.THotKey_I = XE.Elements("Settings").@THotKey_I
        Settings.THotKey_J = XE.Elements("Settings").@THotKey_J
        Settings.THotKey_K = XE.Elements("Settings").@THotKey_K
        Settings.THotKey_L = XE.Elements("Settings").@THotKey_L
        Settings.THotKey_M = XE.Elements("Settings").@THotKey_M
        Settings.THotKey_N = XE.Elements("Settings").@THotKey_N
        Settings.THotKey_O = XE.Elements("Settings").@THotKey_O
        Settings.THotKey_P = XE.Elements("Settings").@THotKey_P
        Settings.THotKey_Q = XE.Elements("Settings").@THotKey_Q
        Settings.THotKey_R = XE.Elements("Settings").@THotKey_R
        Settings.THotKey_S = XE.Elements("Settings").@THotKey_S
        Settings.THotKey_T = XE.Elements("Settings").@THotKey_T
        Settings.THotKey_U = XE.Elements("Settings").@THotKey_U
        Settings.THotKey_V = XE.Elements("Settings").@THotKey_V
        Settings.THotKey_W = XE.Elements("Settings").@THotKey_W
        Settings.THotKey_X = XE.Elements("Settings").@THotKey_X
        Settings.THotKey_Y = XE.Elements("Settings").@THotKey_Y
        Settings.THotKey_Z = XE.Elements("Settings").@THotKey_Z
        ' The function declares no return type, so callers receive the object typed as Object.
        Return Settings
    End Function
#End Region

#Region "Gueter"

    ''' <summary>
    ''' Anzahl Güter.
    ''' </summary>
    ''' <param name="XE">Quelle</param>
    Function _Gueter_Zaehlen(ByVal XE As System.Xml.Linq.XElement)
        ' Stays 0 when there are no Good entries.
        Dim AnzGues As Integer = 0
        ' Any exception, such as XE being Nothing, is swallowed and the count is reported as 0.
        Try
            AnzGues = XE.Elements("Goods").Elements("Good").Count
        Catch ex As Exception
        End Try
        Return AnzGues
    End Function

    ''' <summary>
    ''' Güter lesen.
    ''' </summary>
    ''' <param name="XE">Quelle</param>
    ''' <param name="Index_1">Index</param>
    Function _Gueter_Lesen(ByVal XE As System.Xml.Linq.XElement, ByVal Index_1 As Integer, ByVal _Rot As Integer, ByVal _Gruen As Integer, ByVal _Blau As Integer)
        ' Formatting zero as "0.0" under the current culture puts the culture's decimal separator
        ' at position 1, for example ',' under a German culture.
        Dim Z As String = String.Format("{0:0.0}", 0)
        Dim Tp As Char = Z(1)
        Dim Gut As New Daten_Gueter
        ' Every good read in one call gets the colour passed in by the caller rather than a colour
        ' from the XML.
        Gut.Rot = _Rot : Gut.Gruen = _Gruen : Gut.Blau = _Blau
        ' A freshly read good starts unmarked, not flagged for deletion, and visible.
        Gut.Markiert = False : Gut.Loesch_Markierung = False : Gut.Anzeigen = True
        ' Index_1 is zero-based, so its valid range is 0 to _Gueter_Zaehlen(XE) - 1.
        Gut.gsbname = XE.Elements("Goods").Elements("Good")(Index_1).@gsbname
        ' The XML writes numbers with '.', which is swapped for the current separator before the
        ' implicit, culture-aware conversion; under a German culture "12.5" becomes "12,5" and
        ' parses as 12.5.
        Gut.PosX = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(0).@x, ".", Tp)
        Gut.PosY = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(0).@y, ".", Tp)
        Gut.PosZ = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(0).@z, ".", Tp)
        ' Vector 1 holds the direction. Vector 2 holds the normal and vector 3 the binormal, so
        ' Nor is read before Bin.
        Gut.DirX = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(1).@x, ".", Tp)
        Gut.DirY = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(1).@y, ".", Tp)
        Gut.DirZ = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(1).@z, ".", Tp)
        Gut.NorX = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(2).@x, ".", Tp)
        Gut.NorY = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(2).@y, ".", Tp)
        Gut.NorZ = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(2).@z, ".", Tp)
        Gut.BinX = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(3).@x, ".", Tp)
        Gut.BinY = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(3).@y, ".", Tp)
        Gut.BinZ = Replace(XE.Elements("Goods").Elements("Good")(Index_1).Elements("Dreibein").Elements("Vektor")(3).@z, ".", Tp)
        ' SX and SY are PosX and PosY divided by 100, and Y is negated, so PosX 250 and PosY 400
        ' give SX 2.5 and SY -4.
        Gut.SX = Gut.PosX / 100
        Gut.SY = Gut.PosY / 100 * -1
        Return Gut
    End Function

#End Region

End Class
