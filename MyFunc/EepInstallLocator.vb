' Loads a model file into the late-bound object Woher and returns a list of string values
' describing it. Which values are read depends on keywords found in Was, such as "Lod", "Sound" or
' "Achsen". Several keywords can be combined; each matching block appends its values in the order
' it appears in the code, so a caller must know which keywords it passed to read the positions
' correctly. Paths containing \GLEISOBJEKTE\SYSTEM return an empty list. For "Achsen", names come
' from two indexed enumerations of up to 51 calls each, and each entry is encoded as a
' "-#-"-separated string.
Partial Public Class EepInstallLocator
    Public Function Achsen_Lesen(ByVal Woher As Object, ByVal Dateiname As String, ByVal Was As String, ByVal Pruefen As Boolean) As List(Of String)
        Dim Ergebnis As String = ""
        Dim t As New List(Of String)
        Dim tmp As String
        ' Setting filename on Woher loads the model. The code disables auto-rotate and then pauses
        ' for one second before making any query.
        Woher.filename = Dateiname
        Woher.EnableAutoRotate(0)
        System.Threading.Thread.Sleep(1000)
        ' The path is upper-cased so the test ignores case. For example,
        ' "c:\x\gleisobjekte\system\a.3dm" matches and returns the empty list.
        tmp = UCase(Dateiname)
        If tmp.Contains("\GLEISOBJEKTE\SYSTEM") Then Return t

        If Was.Contains("Lod") Then
            Dim Nummer As Integer
            Dim P1, P0, P2, P3, P1P, P0P As Integer
            Dim Result As Boolean
            Dim N, N1, N2, N3, Rest As Integer
            ' GetLODInfo fills the six integers by reference. Only P0, P2, P3, P0P and P1P are
            ' used afterwards.
            Result = Woher.GetLODInfo(P1, P0, P2, P3, P0P, P1P)
            N1 = P2
            N2 = P3
            N3 = P0P
            N = P1P
            Rest = 0
            Nummer = 0
            ' Nummer counts successive levels that differ from the previous one; the first equal
            ' pair clears that level and every later one. Example: P0=100, P2=0, P3=40, P0P=20,
            ' P1P=20 gives N1=100, N2=40, N3=20, N=0, Nummer=2 and Rest=0. Rest is computed only
            ' when all three comparisons differ.
            If P2 = 0 Then N1 = P0
            If N1 <> N2 And N2 <> 0 Then
                Nummer += 1
            Else
                N2 = 0
                N3 = 0
                N = 0
            End If
            If N2 <> N3 Then
                Nummer += 1
            Else
                N3 = 0
                N = 0
            End If
            If N3 <> N Then
                Nummer += 1
                Rest = P0 - N1 - N2 - N3 - N
            Else
                N = 0
            End If

            Ergebnis = Nummer & "-#-" & N1 & "-#-" & N2 & "-#-" & N3 & "-#-" & N & "-#-" & Rest
            ' t holds strings, so each integer or boolean is converted on Add; a boolean becomes
            ' "True" or "False". This block always appends exactly six entries.
            t.Add(Nummer)
            t.Add(N1)
            t.Add(N2)
            t.Add(N3)
            t.Add(N)
            t.Add(Rest)
        End If

        If Was.Contains("UserTextur") Then
            Dim UT, UT2, UT3, Result2 As Boolean
            ' The three flags are filled by reference, and the call's own return value does not
            ' affect the list.
            Result2 = Woher.GetUserTextureInfo(UT, UT2, UT3)
            Ergebnis = UT & "-#-" & UT2 & "-#-" & UT3
            t.Add(UT)
            t.Add(UT2)
            t.Add(UT3)
        End If

        If Was.Contains("Kabine") Then
            Dim Kabine As Boolean
            Kabine = Woher.IsCabin
            t.Add(Kabine)
        End If

        If Was.Contains("Rauch") Then
            Dim Rauch As Boolean
            Rauch = Woher.IsSmoke
            Ergebnis = Rauch
            t.Add(Rauch)
        End If

        If Was.Contains("Staub") Then
            Dim Staub As Boolean
            Staub = Woher.IsDust
            Ergebnis = Staub
            t.Add(Staub)
        End If

        If Was.Contains("Feuer") Then
            Dim Feuer As Boolean
            Feuer = Woher.IsFire
            Ergebnis = Feuer
            t.Add(Feuer)
        End If

        If Was.Contains("Sound") Then
            Dim S1, S2, S3, S4, Result2 As Boolean
            Result2 = Woher.IsSound(S1, S2, S3, S4)
            Ergebnis = S1 & "-#-" & S2 & "-#-" & S3 & "-#-" & S4
            t.Add(S1)
            t.Add(S2)
            t.Add(S3)
            t.Add(S4)
        End If

        If Was.Contains("Unbekannt") Then
            Dim u1, u2, Result2 As Boolean
            ' The "Unbekannt" keyword reads the values returned by IsWind and appends two flags.
            Result2 = Woher.IsWind(u1, u2)
            t.Add(u1)
            t.Add(u2)
        End If

        If Was.Contains("Güter") Then
            Dim u1, u2, Result2 As Boolean
            Result2 = Woher.IsVehicleLoad(u1, u2)
            t.Add(u1)
            t.Add(u2)
        End If

        If Was.Contains("GleisID") Then
            Dim TrackID As Integer
            Dim Result2 As Boolean
            Dim S As Integer
            Result2 = Woher.GetTrackId(TrackID)
            ' A zero TrackID falls back to half of GetModelInfo. The Double quotient is rounded
            ' when stored in an Integer, with halves going to even: 5/2 gives 2 and 7/2 gives 4.
            If TrackID = 0 Then
                S = Woher.GetModelInfo / 2
                t.Add(S)
            Else
                t.Add(TrackID)
            End If
        End If

        If Was.Contains("Rollmaterial") Then
            Dim Height, WheelDiameter, CargoCenter, Length, VehicleInfo5 As Single
            Dim Result2 As Boolean

            Dim Axle, TransData, Differential, TransRatio As Single
            Dim Clutch, Final, Fluid As Single
            Dim TransInfo9, TransInfo10, TransInfo11, TransInfo12 As Single
            Dim MaxPower, MaxPowerRPM, MaxTorque, MaxTorqueRPM As Single
            Dim Gears As Integer
            Dim DriveType As Integer


            Result2 = Woher.GetVehicleInfo(Height, WheelDiameter, CargoCenter, Length, VehicleInfo5)
            Result2 = Woher.GetVehicleEngineInfo(MaxPower, MaxPowerRPM, MaxTorque, MaxTorqueRPM, DriveType)
            Dim Max_VPH As Single
            Max_VPH = Woher.GetMaxSpeed
            ' This block appends 23 values in a fixed order: the five vehicle values, then the
            ' five engine values, the maximum speed, and the twelve transmission values.
            Result2 = Woher.GetVehicleTransmissionInfo(Gears, Clutch, Final, Fluid, Differential, TransRatio, TransData, Axle, TransInfo9, TransInfo10, TransInfo11, TransInfo12)
            t.Add(Height)
            t.Add(WheelDiameter)
            t.Add(CargoCenter)
            t.Add(Length)
            t.Add(VehicleInfo5)
            t.Add(MaxPower)
            t.Add(MaxPowerRPM)
            t.Add(MaxTorque)
            t.Add(MaxTorqueRPM)
            t.Add(DriveType)
            t.Add(Max_VPH)
            t.Add(Gears)
            t.Add(Clutch)
            t.Add(Final)
            t.Add(Fluid)
            t.Add(Differential)
            t.Add(TransRatio)
            t.Add(TransData)
            t.Add(Axle)
            t.Add(TransInfo9)
            t.Add(TransInfo10)
            t.Add(TransInfo11)
            t.Add(TransInfo12)
        End If


        If Was.Contains("Achsen") Then
            Dim Result2 As Boolean
            Dim tk As String
            Dim Staffel As Single
            Dim Value As Single

            Dim F1, F2, F3 As Integer
            Dim FF As String
            F1 = Nothing
            F2 = 0

            Do
                ' A fresh buffer of 116 '#' characters is passed by reference for each index. A
                ' returned buffer starting with a null character ends the enumeration.
                tk = New String("#"c, 116)

                F3 = 0
                Result2 = Woher.GetEEPAxisInfo(F2, tk, F3)
                If tk.StartsWith(vbNullChar, StringComparison.Ordinal) Then Exit Do
                ' The null character and the '#' after it are removed first, then any remaining
                ' '#' padding. For example, "Rad" + null + "###…" becomes "Rad".
                tk = tk.Replace(vbNullChar & "#", "") : tk = tk.Replace("#", "")

                If Pruefen = False Then
                    ' Staffel and Value have not been assigned at this point, so these entries end
                    ' in "-#-0-#-0".
                    t.Add(F3 & "-#-" & tk & "-#-" & Staffel & "-#-" & Value)
                Else
                    t.Add(F3 & "-#-" & tk)
                End If

                F1 = Nothing
                F2 += 1
            Loop Until F2 > 50


            ' F1 is only ever set to Nothing, so this second enumeration runs every time after the
            ' first.
            If F1 = Nothing Then
                F2 = Nothing
                Do
                    FF = New String("#"c, 58)
                    ' F3 records the index before it is incremented. Names skipped for starting
                    ' with "_" or "Basis" still use up an index, so the numbers written into
                    ' entries match the indices that were queried.
                    F3 = F2
                    Staffel = Nothing
                    Value = Nothing
                    Try
                        ' An exception from GetAxisInfo ends the loop quietly, and the entries
                        ' collected so far are kept.
                        Result2 = Woher.GetAxisInfo(F2, FF, Staffel, Value)
                    Catch
                        Exit Do
                    End Try

                    If FF.StartsWith(vbNullChar, StringComparison.Ordinal) Then Exit Do
                    FF = FF.Replace(vbNullChar & "#", "") : FF = FF.Replace("#", "")
                    If FF.StartsWith("_") = False Then
                        If FF.StartsWith("Basis") = False Then
                            If Pruefen = False Then
                                t.Add(F3 & "-#-" & FF & "-#-" & Staffel & "-#-" & Value)
                            Else
                                t.Add(F3 & "-#-" & FF)
                            End If

                        End If
                    End If
                    F2 += 1
                Loop Until F2 > 50
            End If
        End If
        Return t
    End Function

End Class
