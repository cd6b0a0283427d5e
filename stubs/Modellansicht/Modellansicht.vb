''' <summary>
''' Stand-in for EEP's model viewer control, which callers hand to Modell_Auswerten, Achsen_Lesen
''' and ZV_Lesen as Woher. It renders nothing: setting filename reads the model file as a small
''' description of Key=Value lines (TrackId, ModelInfo, Cabin, Smoke, Dust, Fire, ImmoLight,
''' VehicleLoad, Wind, LOD, UserTexture, Sound, VehicleInfo, EngineInfo, MaxSpeed,
''' Transmission with comma-separated values, and one Achse=Name,Min,Max line per axis), and
''' the calls answer from it the way the control fills its arguments.
''' </summary>
Public Class Modellansicht

    Private Werte As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private Achsen As New List(Of String())

    Public Property filename As String
        Get
            Return _filename
        End Get
        Set(value As String)
            _filename = value
            Werte.Clear()
            Achsen.Clear()
            For Each Zeile In File.ReadAllLines(value)
                Dim Teile = Zeile.Split({"="c}, 2)
                If Teile.Length < 2 Then Continue For
                If Teile(0).Trim().Equals("Achse", StringComparison.OrdinalIgnoreCase) Then
                    Achsen.Add(Teile(1).Split(","c))
                Else
                    Werte(Teile(0).Trim()) = Teile(1).Trim()
                End If
            Next
        End Set
    End Property
    Private _filename As String

    Public Sub EnableAutoRotate(ByVal _An As Integer)
    End Sub

    Private Function Liste(Schluessel As String) As String()
        Return If(Werte.ContainsKey(Schluessel), Werte(Schluessel).Split(","c), New String() {})
    End Function

    Private Function Wert(Schluessel As String, Nr As Integer) As Double
        Dim Teile = Liste(Schluessel)
        Return If(Nr < Teile.Length, Val(Teile(Nr)), 0)
    End Function

    Private Function Ja(Schluessel As String, Optional Nr As Integer = 0) As Boolean
        Return Wert(Schluessel, Nr) <> 0
    End Function

    Public Function GetTrackId(ByRef TrackId As Integer) As Boolean
        TrackId = Wert("TrackId", 0)
        Return Werte.ContainsKey("TrackId")
    End Function

    Public Function GetModelInfo() As Integer
        Return Wert("ModelInfo", 0)
    End Function

    Public ReadOnly Property IsCabin As Boolean
        Get
            Return Ja("Cabin")
        End Get
    End Property

    Public ReadOnly Property IsSmoke As Boolean
        Get
            Return Ja("Smoke")
        End Get
    End Property

    Public ReadOnly Property IsDust As Boolean
        Get
            Return Ja("Dust")
        End Get
    End Property

    Public ReadOnly Property IsFire As Boolean
        Get
            Return Ja("Fire")
        End Get
    End Property

    Public ReadOnly Property IsImmoLight As Boolean
        Get
            Return Ja("ImmoLight")
        End Get
    End Property

    Public Function IsVehicleLoad(ByRef Beladbar As Boolean, ByRef Befahrbar As Boolean) As Boolean
        Beladbar = Ja("VehicleLoad", 0) : Befahrbar = Ja("VehicleLoad", 1)
        Return True
    End Function

    Public Function IsWind(ByRef Wind As Boolean, ByRef Zug As Boolean) As Boolean
        Wind = Ja("Wind", 0) : Zug = Ja("Wind", 1)
        Return True
    End Function

    Public Function GetLODInfo(ByRef L0 As Integer, ByRef L1 As Integer, ByRef L2 As Integer, ByRef L3 As Integer, ByRef L4 As Integer, ByRef L5 As Integer) As Boolean
        L0 = Wert("LOD", 0) : L1 = Wert("LOD", 1) : L2 = Wert("LOD", 2) : L3 = Wert("LOD", 3) : L4 = Wert("LOD", 4) : L5 = Wert("LOD", 5)
        Return True
    End Function

    Public Function GetUserTextureInfo(ByRef T1 As Boolean, ByRef T2 As Boolean, ByRef T3 As Boolean) As Boolean
        T1 = Ja("UserTexture", 0) : T2 = Ja("UserTexture", 1) : T3 = Ja("UserTexture", 2)
        Return True
    End Function

    Public Function IsSound(ByRef S1 As Boolean, ByRef S2 As Boolean, ByRef S3 As Boolean, ByRef S4 As Boolean) As Boolean
        S1 = Ja("Sound", 0) : S2 = Ja("Sound", 1) : S3 = Ja("Sound", 2) : S4 = Ja("Sound", 3)
        Return True
    End Function

    Public Function GetVehicleInfo(ByRef V1 As Single, ByRef V2 As Single, ByRef V3 As Single, ByRef V4 As Single, ByRef V5 As Single) As Boolean
        V1 = Wert("VehicleInfo", 0) : V2 = Wert("VehicleInfo", 1) : V3 = Wert("VehicleInfo", 2) : V4 = Wert("VehicleInfo", 3) : V5 = Wert("VehicleInfo", 4)
        Return True
    End Function

    Public Function GetVehicleEngineInfo(ByRef E1 As Single, ByRef E2 As Single, ByRef E3 As Single, ByRef E4 As Single, ByRef E5 As Integer) As Boolean
        E1 = Wert("EngineInfo", 0) : E2 = Wert("EngineInfo", 1) : E3 = Wert("EngineInfo", 2) : E4 = Wert("EngineInfo", 3) : E5 = Wert("EngineInfo", 4)
        Return True
    End Function

    Public Function GetMaxSpeed() As Single
        Return Wert("MaxSpeed", 0)
    End Function

    Public Function GetVehicleTransmissionInfo(ByRef Gaenge As Integer, ByRef T1 As Single, ByRef T2 As Single, ByRef T3 As Single, ByRef T4 As Single, ByRef T5 As Single,
                                               ByRef T6 As Single, ByRef T7 As Single, ByRef T8 As Single, ByRef T9 As Single, ByRef T10 As Single, ByRef T11 As Single) As Boolean
        Gaenge = Wert("Transmission", 0)
        T1 = Wert("Transmission", 1) : T2 = Wert("Transmission", 2) : T3 = Wert("Transmission", 3) : T4 = Wert("Transmission", 4) : T5 = Wert("Transmission", 5)
        T6 = Wert("Transmission", 6) : T7 = Wert("Transmission", 7) : T8 = Wert("Transmission", 8) : T9 = Wert("Transmission", 9) : T10 = Wert("Transmission", 10)
        T11 = Wert("Transmission", 11)
        Return True
    End Function

    ''' <summary>
    ''' The caller's buffer Alt after the control wrote Name into it: the name, a NUL and the
    ''' rest of the buffer; past the last axis the name is empty and the buffer starts with a NUL.
    ''' </summary>
    Private Shared Function Puffer(Name As String, Alt As String) As String
        Dim Neu = Name & vbNullChar
        Return If(Neu.Length >= Alt.Length, Neu, Neu & Alt.Substring(Neu.Length))
    End Function

    Public Function GetEEPAxisInfo(ByVal _Index As Integer, ByRef Name As String, ByRef AchsenID As Integer) As Boolean
        If _Index >= Achsen.Count Then
            Name = Puffer("", Name)
            Return False
        End If
        Name = Puffer(Achsen(_Index)(0), Name)
        AchsenID = _Index
        Return True
    End Function

    Public Function GetAxisInfo(ByVal AchsenID As Integer, ByRef Name As String, ByRef Min As Single, ByRef Max As Single) As Boolean
        If AchsenID < 0 Or AchsenID >= Achsen.Count Then
            Name = Puffer("", Name)
            Return False
        End If
        Name = Puffer(Achsen(AchsenID)(0), Name)
        Min = Val(Achsen(AchsenID)(1))
        Max = Val(Achsen(AchsenID)(2))
        Return True
    End Function

End Class
