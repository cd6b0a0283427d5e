' Copies one 3D camera record from a list back into its XML element, turning each field into an
' attribute string with the current culture's decimal separator replaced by a dot. The caller
' passes the root element, the list and an index. The same index picks both the list entry and the
' matching Kammera element under Kamera3D, so list order and element order must match. The method
' returns True when every write succeeds and False once any step throws.
Partial Public Class Tracks

#Region "Eigenschaften"

#Region "Kamera3D"
    ''' <summary>
    ''' Returns a Boolean typed as Object. Any failure, such as an index out of range, a wrong item
    ''' type or a missing child element, ends in the Catch and gives False instead of an exception.
    ''' </summary>
    Public Function _3D_Kamera_Schreiben(_XE As XElement, _Liste As Object, _Index As Integer) As Object
        Dim _bolOKAY As Boolean = False
        ' Formats zero with one decimal place and takes the character at position 1, which is the
        ' current culture's decimal separator. For example, a German culture gives "0,0" and so a
        ' comma, while an invariant culture gives "0.0" and so a dot.
        Dim _chrTC As Char = String.Format("{0:0.0}", 0)(1)

        Try
            Dim _Daten As New Daten_3DKamera
            ' The item is late-bound from the Object list and converted to Daten_3DKamera, so an
            ' item of another type throws and the method returns False.
            _Daten = _Liste(_Index)

            ' Each write looks up the Kammera element again by position across all Kamera3D
            ' children. Replacing the separator keeps numbers in dot form in every culture, so a
            ' value 12,5 under a German culture is stored as "12.5". Writes are not rolled back,
            ' so a failure partway leaves the earlier attributes already changed.
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@Geschwindigkeit = Replace(_Daten.Geschwindigkeit, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@Duration = Replace(_Daten.Duration, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@NextID = Replace(_Daten.NextID, _chrTC, ".")

            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@id = Replace(_Daten.id, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@name = Replace(_Daten.name, _chrTC, ".")

            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@DOF = Replace(_Daten.DOF, _chrTC, ".")

            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@Dynamic = Replace(_Daten.Dynamic, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@FocalIdx = Replace(_Daten.FocalIdx, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@FStopIdx = Replace(_Daten.FStopIdx, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@TakeSwitch = Replace(_Daten.TakeSwitch, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@TrainID = Replace(_Daten.TrainID, _chrTC, ".")

            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@SubDist = Replace(_Daten.SubDist, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@DOFSubDist = Replace(_Daten.DOFSubDist, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@DOFShiftNear = Replace(_Daten.DOFShiftNear, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@DOFShiftFar = Replace(_Daten.DOFShiftFar, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@MarkedZOfs = Replace(_Daten.MarkedZOfs, _chrTC, ".")

            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@Gyroscope = Replace(_Daten.Gyroscope, _chrTC, ".")

            ' The data field is Select_ because Select is a reserved word in Visual Basic, but the
            ' attribute is still written as Select.
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@Select = Replace(_Daten.Select_, _chrTC, ".")

            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@Interpolate = Replace(_Daten.Interpolate, _chrTC, ".")

            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@FOV = Replace(_Daten.FOV, _chrTC, ".")

            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@SleepB = Replace(_Daten.SleepB, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@SleepE = Replace(_Daten.SleepE, _chrTC, ".")

            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@ITScale = Replace(_Daten.ITScale, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@ITSpeed = Replace(_Daten.ITSpeed, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@ITMode = Replace(_Daten.ITMode, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@ITTime = Replace(_Daten.ITTime, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@ITRepeat = Replace(_Daten.ITRepeat, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@ITColor = Replace(_Daten.ITColor, _chrTC, ".")

            ' The separator replacement also applies to free-text and name fields, so under a
            ' comma culture any comma in the description is written as a dot.
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).@Beschreibung = Replace(_Daten.Beschreibung, _chrTC, ".")

            ' Only the first Gleisort child is updated. It must already exist, because this code
            ' only sets attributes and never creates the child element.
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Gleisort")(0).@gleissystemID = Replace(_Daten.Gleisort_GleissystemID, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Gleisort")(0).@gleisID = Replace(_Daten.Gleisort_gleisID, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Gleisort")(0).@parameter = Replace(_Daten.Gleisort_parameter, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Gleisort")(0).@ausrichtung = Replace(_Daten.Gleisort_ausrichtung, _chrTC, ".")

            ' Gleisort2 is a second, separate track position, filled with the same four attributes
            ' from its own fields.
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Gleisort2")(0).@gleissystemID = Replace(_Daten.Gleisort2_GleissystemID, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Gleisort2")(0).@gleisID = Replace(_Daten.Gleisort2_gleisID, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Gleisort2")(0).@parameter = Replace(_Daten.Gleisort2_parameter, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Gleisort2")(0).@ausrichtung = Replace(_Daten.Gleisort2_ausrichtung, _chrTC, ".")

            ' The Look1 and Dir children each take x, y and z components. As with Gleisort, each
            ' child must already be present.
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Look1")(0).@x = Replace(_Daten.Look1_x, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Look1")(0).@y = Replace(_Daten.Look1_y, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Look1")(0).@z = Replace(_Daten.Look1_z, _chrTC, ".")

            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Dir")(0).@x = Replace(_Daten.Dir_x, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Dir")(0).@y = Replace(_Daten.Dir_y, _chrTC, ".")
            _XE.Elements("Kamera3D").Elements("Kammera")(_Index).Elements("Dir")(0).@z = Replace(_Daten.Dir_z, _chrTC, ".")

            ' This line is reached only when every attribute above has been written.
            _bolOKAY = True
        Catch ex As Exception
            _bolOKAY = False
        End Try

        Return _bolOKAY

    End Function
#End Region

#End Region


End Class
