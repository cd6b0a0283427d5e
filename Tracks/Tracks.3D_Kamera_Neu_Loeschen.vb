' Adds and removes camera entries in an XML track document and counts the message elements of one
' track. The add method takes a camera record from a list and writes it as a new "Kammera" element
' under the first "Kamera3D" element. It then gives that element four child elements that hold two
' track locations, a look point and a direction. It finds the new element again by index, using
' the count of "Kammera" elements taken before the append. The add and remove methods report
' success as a Boolean and catch any exception instead of passing it on.
Imports System.Xml.Serialization
Imports System.Collections.Generic

Partial Public Class Tracks

    Public Function _3D_Kamera_Neu(ByVal _XE As XElement, ByVal _Liste As Object, ByVal _Index As Integer)

        Dim _Result As Boolean = False

        Try

            Dim _Daten As New Daten_3DKamera

            ' The list is typed Object, so this index and the conversion to Daten_3DKamera are
            ' resolved at run time; an item of another type throws and ends in False.
            _Daten = _Liste(_Index)

            ' Counted before the append, so with one "Kamera3D" element this is the new element's
            ' zero-based index: with 3 cameras present it is 3, and the next lookup finds the
            ' fourth.
            Dim _KamAnzahl As Integer = _XE.Elements("Kamera3D").Elements("Kammera").Count
            Dim _XEK As XElement

            '*****Add with atributes 1
            _XEK = _XE.Elements("Kamera3D").ElementAtOrDefault(0)

            '*****Add Element
            _XEK.Add(New XElement("Kammera"))

            '*****Add with atributes 1
            _XEK = _XE.Elements("Kamera3D").ElementAtOrDefault(0).Elements("Kammera").ElementAtOrDefault(_KamAnzahl)

            '*****Add attributes
            _XEK.Add(New XAttribute("Geschwindigkeit", _Daten.Geschwindigkeit))
            ' XAttribute turns each value into its string form; an exception partway leaves the
            ' already added "Kammera" element and its attributes in the document.
            _XEK.Add(New XAttribute("Duration", _Daten.Duration))
            _XEK.Add(New XAttribute("NextID", _Daten.NextID))
            _XEK.Add(New XAttribute("id", _Daten.id))
            _XEK.Add(New XAttribute("name", _Daten.name))
            _XEK.Add(New XAttribute("DOF", _Daten.DOF))
            _XEK.Add(New XAttribute("Dynamic", _Daten.Dynamic))
            _XEK.Add(New XAttribute("FocalIdx", _Daten.FocalIdx))
            _XEK.Add(New XAttribute("FStopIdx", _Daten.FStopIdx))
            _XEK.Add(New XAttribute("TakeSwitch", _Daten.TakeSwitch))
            _XEK.Add(New XAttribute("TrainID", _Daten.TrainID))
            _XEK.Add(New XAttribute("SubDist", _Daten.SubDist))
            _XEK.Add(New XAttribute("DOFSubDist", _Daten.DOFSubDist))
            _XEK.Add(New XAttribute("DOFShiftNear", _Daten.DOFShiftNear))
            _XEK.Add(New XAttribute("DOFShiftFar", _Daten.DOFShiftFar))
            _XEK.Add(New XAttribute("MarkedZOfs", _Daten.MarkedZOfs))
            _XEK.Add(New XAttribute("Gyroscope", _Daten.Gyroscope))
            ' The property Select_ is written under the attribute name "Select".
            _XEK.Add(New XAttribute("Select", _Daten.Select_))
            _XEK.Add(New XAttribute("Interpolate", _Daten.Interpolate))
            _XEK.Add(New XAttribute("FOV", _Daten.FOV))
            _XEK.Add(New XAttribute("SleepB", _Daten.SleepB))
            _XEK.Add(New XAttribute("SleepE", _Daten.SleepE))
            _XEK.Add(New XAttribute("ITScale", _Daten.ITScale))
            _XEK.Add(New XAttribute("ITSpeed", _Daten.ITSpeed))
            _XEK.Add(New XAttribute("ITMode", _Daten.ITMode))
            _XEK.Add(New XAttribute("ITTime", _Daten.ITTime))
            _XEK.Add(New XAttribute("ITRepeat", _Daten.ITRepeat))
            _XEK.Add(New XAttribute("ITColor", _Daten.ITColor))
            _XEK.Add(New XAttribute("Beschreibung", _Daten.Beschreibung))

            '*****Add with atributes 2
            _XEK = _XE.Elements("Kamera3D").ElementAtOrDefault(0).Elements("Kammera").ElementAtOrDefault(_KamAnzahl)

            '*****Add Element
            _XEK.Add(New XElement("Gleisort"))

            '*****Add with atributes
            _XEK = _XE.Elements("Kamera3D").ElementAtOrDefault(0).Elements("Kammera").ElementAtOrDefault(_KamAnzahl).Elements("Gleisort").ElementAtOrDefault(0)

            '*****Add attributes
            _XEK.Add(New XAttribute("gleissystemID", _Daten.Gleisort_GleissystemID))
            ' The first track location is stored as four attributes on the "Gleisort" child.
            _XEK.Add(New XAttribute("gleisID", _Daten.Gleisort_gleisID))
            _XEK.Add(New XAttribute("parameter", _Daten.Gleisort_parameter))
            _XEK.Add(New XAttribute("ausrichtung", _Daten.Gleisort_ausrichtung))

            '*****Add with atributes 2
            _XEK = _XE.Elements("Kamera3D").ElementAtOrDefault(0).Elements("Kammera").ElementAtOrDefault(_KamAnzahl)

            '*****Add Element
            _XEK.Add(New XElement("Gleisort2"))

            '*****Add with atributes
            _XEK = _XE.Elements("Kamera3D").ElementAtOrDefault(0).Elements("Kammera").ElementAtOrDefault(_KamAnzahl).Elements("Gleisort2").ElementAtOrDefault(0)
            '*****Add attributes
            _XEK.Add(New XAttribute("gleissystemID", _Daten.Gleisort2_GleissystemID))
            ' The second track location uses the same four attribute names inside "Gleisort2".
            _XEK.Add(New XAttribute("gleisID", _Daten.Gleisort2_gleisID))
            _XEK.Add(New XAttribute("parameter", _Daten.Gleisort2_parameter))
            _XEK.Add(New XAttribute("ausrichtung", _Daten.Gleisort2_ausrichtung))

            '*****Add with atributes 1
            _XEK = _XE.Elements("Kamera3D").ElementAtOrDefault(0).Elements("Kammera").ElementAtOrDefault(_KamAnzahl)

            '*****Add Element
            _XEK.Add(New XElement("Look1"))

            '*****Add with atributes
            _XEK = _XE.Elements("Kamera3D").ElementAtOrDefault(0).Elements("Kammera").ElementAtOrDefault(_KamAnzahl).Elements("Look1").ElementAtOrDefault(0)

            '*****Add attributes
            _XEK.Add(New XAttribute("x", _Daten.Look1_x))
            ' The look point is written as x, y and z on "Look1".
            _XEK.Add(New XAttribute("y", _Daten.Look1_y))
            _XEK.Add(New XAttribute("z", _Daten.Look1_z))

            '*****Add with atributes 2
            _XEK = _XE.Elements("Kamera3D").ElementAtOrDefault(0).Elements("Kammera").ElementAtOrDefault(_KamAnzahl)

            '*****Add Element
            _XEK.Add(New XElement("Dir"))

            '*****Add with atributes 1
            _XEK = _XE.Elements("Kamera3D").ElementAtOrDefault(0).Elements("Kammera").ElementAtOrDefault(_KamAnzahl).Elements("Dir").ElementAtOrDefault(0)
            '*****Add attributes
            _XEK.Add(New XAttribute("x", _Daten.Dir_x))
            ' The direction vector is written as x, y and z on "Dir".
            _XEK.Add(New XAttribute("y", _Daten.Dir_y))
            _XEK.Add(New XAttribute("z", _Daten.Dir_z))

            ' Reached only when every lookup found an element, because ElementAtOrDefault returns
            ' Nothing past the end and calling Add on Nothing throws.
            _Result = True

        Catch ex As Exception

            _Result = False

        End Try

        Return _Result

    End Function

    Public Function _3D_Kamera_Loeschen(ByVal _XE As XElement, ByVal _Index As Integer) As Boolean

        Dim _Result As Boolean = False

        Try

            Dim _Element As XElement

            ' The index counts "Kammera" elements across every "Kamera3D" element. With 2 cameras,
            ' index 2 gives Nothing, Remove throws, and the result is False with nothing removed.
            _Element = _XE.Elements("Kamera3D").Elements("Kammera").ElementAtOrDefault(_Index)
            _Element.Remove()

            _Result = True

        Catch ex As Exception

            _Result = False

        End Try

        Return _Result

    End Function

    Public Function SG_Zaehlen(ByVal _XE As XElement, ByVal _GleisSystemID As Integer, ByVal _Index As Integer)


        ' Both arguments are positions, not matched against any ID attribute. There is no Try
        ' here, so an out-of-range position yields Nothing and the following Elements call throws
        ' to the caller.
        Dim _Anzahl As Integer = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystemID).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").Count
        Return _Anzahl
    End Function


End Class
