' Provides two lookups on an XElement tree. IM_Nr_holen finds which of the first six
' "Gebaeudesammlung" children has a GebaudesammlungID equal to the wanted value and returns that
' position as a string. KP_Zaehlen counts the "Kontakt" elements under one "Gleis" of one
' "Gleissystem". The two methods share no state.
Imports System
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Management
Imports System.Drawing.Design
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.IO.Ports
Imports System.Xml.Linq

Partial Public Class Tracks

#Region "   IM"
    ''' <summary>
    ''' Checks positions 0 to 5 in turn, each in its own Try, so a missing element or a non-numeric
    ''' ID is skipped silently. A later match overwrites Nr, so the last match wins. For example,
    ''' IDs 7, 3, 3 with ZuSuchen 3 give "2". With no match the result is Nothing.
    ''' </summary>
    Public Function IM_Nr_holen(ByVal XE As XElement, ByVal ZuSuchen As Integer) As String
        Dim Nr As String = Nothing
        Dim T_Wert As Integer
        Dim Gefunden As Boolean

        Try
            T_Wert = XE.Elements("Gebaeudesammlung")(0).@GebaudesammlungID
            Gefunden = (T_Wert = ZuSuchen)
            If Gefunden Then Nr = CStr(0)
        Catch
        End Try

        Try
            T_Wert = XE.Elements("Gebaeudesammlung")(1).@GebaudesammlungID
            Gefunden = (T_Wert = ZuSuchen)
            If Gefunden Then Nr = CStr(1)
        Catch
        End Try

        Try
            T_Wert = XE.Elements("Gebaeudesammlung")(2).@GebaudesammlungID
            Gefunden = (T_Wert = ZuSuchen)
            If Gefunden Then Nr = CStr(2)
        Catch
        End Try

        Try
            T_Wert = XE.Elements("Gebaeudesammlung")(3).@GebaudesammlungID
            Gefunden = (T_Wert = ZuSuchen)
            If Gefunden Then Nr = CStr(3)
        Catch
        End Try

        Try
            T_Wert = XE.Elements("Gebaeudesammlung")(4).@GebaudesammlungID
            Gefunden = (T_Wert = ZuSuchen)
            If Gefunden Then Nr = CStr(4)
        Catch
        End Try

        Try
            T_Wert = XE.Elements("Gebaeudesammlung")(5).@GebaudesammlungID
            Gefunden = (T_Wert = ZuSuchen)
            If Gefunden Then Nr = CStr(5)
        Catch
        End Try

        Return Nr
    End Function

    ''' <summary>
    ''' With no declared return type, the count comes back boxed as Object. Both indices are
    ''' zero-based positions. A missing system or track throws to the caller, while a track with no
    ''' contacts gives 0.
    ''' </summary>
    Public Function KP_Zaehlen(ByVal XE As XElement, ByVal GleisSystem As Integer, ByVal Index_1 As Integer)

        Dim KP_Max As Integer
        KP_Max = XE.Elements("Gleissystem")(GleisSystem).Elements("Gleis")(Index_1).Elements("Kontakt").Count

        Return KP_Max
    End Function

#End Region

End Class
