' Writes one signal record into a LINQ to XML tree, where signals are Meldung elements inside
' Gleis elements inside Gleissystem elements. _Was picks the action: 1 updates an existing
' Meldung's attributes and child tables, 2 removes it, and 3 appends a new one. The target is
' found by position alone, through DS.GleisSystem, DS.GLIndex and DS.SGIndex. The flags
' DS.Loeschen and DS.BereitsGespeichert must fit the action, or nothing is written. Decimal values
' are always written with "." whatever the system culture, and each failure inside a write is
' caught and returned as -1 rather than thrown.
Option Explicit On
Option Infer Off
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class Tracks


  ''' <summary> 
  ''' Module for writing the signals to an XmlDoc 
  ''' </summary> 
  ''' <param name="_XE">Level for accessing Data in XMLDoc</param> 
  ''' <param name="_Was">
  ''' (1.8.2013) 
  ''' =1 Insert or Change the Qualifyers of a <paramref name="DS"/> 
  ''' =2 Delete Signals with Qualifyers of a <paramref name="DS"/> 
  ''' =3 Insert a new Signal with Qualifyers of a <paramref name="DS"/> 
  ''' </param> 
  ''' <param name="DS">Single signal to be insert, change, delete or inserted to a track.</param> 
  ''' <returns>1, 2 or 3 for the action done, 0 if nothing was done or -1 if an error occured</returns> 
  ''' <remarks>Replace(CStr(DS.Position), Replacer, ".", ...
  ''' depending on the region settings the decimal separator of the system
  ''' is replaced by a "." because this is the separator used inside the XmlDoc 
  ''' </remarks> 
  Public Function SG_Schreiben(_XE As XElement, DS As Daten_Signal, _Was As Integer) As Integer
    '26.7.2013
    Dim c As String = String.Format("{0:0.0}", 0)
    ' Zero formatted as "0.0" under the current culture gives "0,0" under a German culture and
    ' "0.0" under an English one, so character 1 is the system decimal separator. Where that
    ' separator is already ".", the Replace calls below change nothing.
    Dim Replacer As Char = c(1)
    ' A _Was other than 1, 2 or 3 skips every branch and returns this -1.
    SG_Schreiben = -1
    ' Elements(...)(n) counts from zero, so a GleisSystem of 1 addresses the first Gleissystem
    ' element. The value is raised again at the end of the function.
    DS.GleisSystem -= 1

    ' Result 0 means the flags did not allow an update: the signal is marked for deletion or has
    ' never been stored.
    If _Was = 1 Then ' sollen die Eigenschaften eingefügt oder geändert werden
      SG_Schreiben = 0
      If DS.Loeschen = False And DS.BereitsGespeichert = True Then
        Try

          ' Position 12.5 becomes "12,5" through CStr under a German culture, then "12.5" after
          ' the Replace.
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).@Position = _
            Replace(CStr(DS.Position), Replacer, ".", 1)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).@ParaOderAnti = CStr(DS.ParaOderAnti)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).@fireOnPara = CStr(DS.fireOnPara)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).@fireOnAnti = CStr(DS.fireOnAnti)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).@clsid = DS.clsid
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).@name = DS.name
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).@Key_Id = CStr(DS.Key_ID)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).@Hofs = CStr(DS.Hofs)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).@Vofs = CStr(DS.Vofs)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).@Routes = CStr(DS.Routes)
          ' Value and the @ axis on a sequence act on its first element. So KontaktZiel and the
          ' Signal attributes below go to the first such child of the Meldung.
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("KontaktZiel").Value = CStr(DS.KontaktZiel)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Signal").@stellung = CStr(DS.stellung)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Signal").@wirkungsdistanz = _
            Replace(CStr(DS.wirkungsdistanz), Replacer, ".", 1)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
              Elements("Meldung")(DS.SGIndex).Elements("Signal").@StopAt = CStr(DS.StopAt)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Signal").@Delay = CStr(DS.Delay)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Signal").@ActDelay = CStr(DS.ActDelay)
          _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
          Elements("Meldung")(DS.SGIndex).Elements("Signal").@SignalData = DS.SignalData

          ' ---------- save the attributes of the Function Array Fn --------------- 

          Dim i As Integer = CInt(_XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Signal")(0).@Count)
          ' Equal lengths overwrite in place through Attribute(...).Value, which needs every FnNN
          ' attribute to exist already. A missing one throws, and the call returns -1. A missing
          ' Count attribute reads as 0.
          If DS.Fn.Count = i Then ' overwrite existing elements
            For i = 1 To DS.Count
              ' Names are two-digit and one-based: i = 3 gives "Fn03" and i = 12 gives "Fn12". The
              ' first list entry, Fn(0), is stored as Fn01.
              Dim _Fn As String = "Fn" & CStr(Format(i, "00"))
              _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
                Elements("Meldung")(DS.SGIndex).Elements("Signal")(0).Attribute(_Fn).Value = DS.Fn(i - 1)
            Next
          Else ' the Fn() lengths differ
            ' Count is rewritten first, then SetAttributeValue creates or replaces each FnNN. When
            ' the list has shrunk from 5 to 3, Fn04 and Fn05 are not removed and stay beside Count
            ' = 3.
            _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Signal")(0).SetAttributeValue("Count", DS.Fn.Count)
            For i = 1 To DS.Fn.Count
              Dim _Fn As String = "Fn" & CStr(Format(i, "00"))
              _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
                Elements("Meldung")(DS.SGIndex).Elements("Signal")(0).SetAttributeValue(_Fn, DS.Fn(i - 1))
            Next
          End If

          ' ------ save the attributes of the Routes(j) ------------ 

          Dim j As Integer = DS.Route.Count
          ' Route elements beyond DS.Route.Count are left as they are, and an empty route list
          ' skips the loop.
          For u As Integer = 0 To j - 1
            ' Each pass writes route u into the u-th Route element of the signal, which must exist.
            Dim DSR As Daten_SG_Routen = DS.Route(u)
            _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Route")(u).@Target = CStr(DSR.Target)

            ' As for the other values, the system separator becomes the document's ".". Under a
            ' German culture, "1,5" becomes "1.5".
            _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Route")(u).@Start = Replace(CStr(DSR.Start), Replacer, ".", 1)

            _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Route")(u).@Stop = Replace(CStr(DSR.StopS), Replacer, ".", 1)

            _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Route")(u).@Color = Replace(CStr(DSR.Color), Replacer, ".", 1)

            ' Table entries are attributes e0 to e(Count-1); SetAttributeValue creates missing ones.
            ' ------------- save the Table for Tracks ------------------ 

            Dim v As Integer = DSR.Tracks.Count
            ' Count is written before the entries and needs a Table child under Tracks. With three
            ' tracks the result is Count="3", e0, e1 and e2. Entries above the new Count from an
            ' earlier, longer list stay in place.
            _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("Tracks").Elements("Table")(0).@Count = CStr(v)
            For w As Integer = 0 To v - 1
              Dim s As String = "e" & CStr(w)
              _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
              Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("Tracks").Elements("Table")(0).SetAttributeValue(s, DSR.Tracks(w))
            Next


            ' ------------- save the Table for Tracks Direction ------------------ 

            v = DSR.TracksDir.Count
            ' TracksDir uses its own Table and Count, and nothing here checks that its length
            ' matches Tracks.
            _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("TracksDir").Elements("Table")(0).@Count = CStr(v)
            For w As Integer = 0 To v - 1
              Dim s As String = "e" & CStr(w)
              _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
              Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("TracksDir").Elements("Table")(0).SetAttributeValue(s, DSR.TracksDir(w))
            Next

            ' ------------- save the Table for OpenSignal ------------------ 

            v = DSR.OpenSignal.Count
            ' OpenSignal, OpenSignalStat, CloseSignal and CloseSignalStat repeat the Tracks
            ' scheme. Each needs its own child element holding a Table under the Route.
            _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("OpenSignal").Elements("Table")(0).@Count = CStr(v)
            For w As Integer = 0 To v - 1
              Dim s As String = "e" & CStr(w)
              _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
              Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("OpenSignal").Elements("Table")(0).SetAttributeValue(s, DSR.OpenSignal(w))
            Next

            ' ------------- save the Table for OpenSignalStat ------------------ 

            v = DSR.OpenSignalStat.Count
            _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("OpenSignalStat").Elements("Table")(0).@Count = CStr(v)
            For w As Integer = 0 To v - 1
              Dim s As String = "e" & CStr(w)
              _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
              Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("OpenSignalStat").Elements("Table")(0).SetAttributeValue(s, DSR.OpenSignalStat(w))
            Next

            ' ------------- save the Table for CloseSignal ------------------ 

            v = DSR.CloseSignal.Count
            _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("CloseSignal").Elements("Table")(0).@Count = CStr(v)
            For w As Integer = 0 To v - 1
              Dim s As String = "e" & CStr(w)
              _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
              Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("CloseSignal").Elements("Table")(0).SetAttributeValue(s, DSR.CloseSignal(w))
            Next

            ' ------------- save the Table for CloseSignalStat ------------------ 

            v = DSR.CloseSignalStat.Count
            _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("CloseSignalStat").Elements("Table")(0).@Count = CStr(v)
            For w As Integer = 0 To v - 1
              Dim s As String = "e" & CStr(w)
              _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
              Elements("Meldung")(DS.SGIndex).Elements("Route")(u).Elements("CloseSignalStat").Elements("Table")(0).SetAttributeValue(s, DSR.CloseSignalStat(w))
            Next
          Next

          ' 1 is set only after every attribute, Fn entry and route table has been written.
          SG_Schreiben = 1

        Catch ex As Exception
          ' Writes made before the exception stay in the document, so a failed update can leave
          ' the Meldung partly changed.
          SG_Schreiben = -1
        End Try
      End If
    End If

    If _Was = 2 Then ' Löschen eines Signales vom Gleis
      ' Unlike branches 1 and 3, this one starts at -1. A signal that is not marked for deletion,
      ' or was never stored, also returns -1.
      SG_Schreiben = -1
      If DS.Loeschen = True And DS.BereitsGespeichert = True Then
        Try
          Dim _XC As XElement
          _XC = _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
             Elements("Meldung")(DS.SGIndex)
          ' Remove detaches the element from its Gleis. Each later Meldung of that track moves
          ' down one position, so an SGIndex held for one of them now points one element further.
          _XC.Remove()
          SG_Schreiben = 2
        Catch ex As Exception
          SG_Schreiben = -1
        End Try
      End If
    End If

    If _Was = 3 Then ' neu einfügen
      SG_Schreiben = 0
      ' Only a signal that is neither marked for deletion nor already stored is appended.
      ' Otherwise the result is 0.
      If DS.Loeschen = False And DS.BereitsGespeichert = False Then
        Try
          Dim _X As XElement
          _X = _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex)
          ' Add appends the new Meldung as the last child of the track. Numbers and Booleans
          ' handed to XAttribute are formatted by LINQ to XML independently of culture, so this
          ' path needs no separator replacement. Only these attributes plus KontaktZiel and Signal
          ' are created; Hofs, Vofs, Routes, the Fn attributes and the Route elements are not
          ' written here.
          _X.Add(New XElement("Meldung", New XAttribute("Position", DS.Position), _
                                  New XAttribute("ParaOderAnti", DS.ParaOderAnti), _
                                  New XAttribute("fireOnPara", DS.fireOnPara), _
                                  New XAttribute("fireOnAnti", DS.fireOnAnti), _
                                  New XAttribute("clsid", DS.clsid), _
                                  New XAttribute("name", DS.name), New XAttribute("Key_Id", DS.Key_ID)))
          ' Later children are added to the element just created, the track's last Meldung.
          _X = _XE.Elements("Gleissystem")(DS.GleisSystem).Elements("Gleis")(DS.GLIndex). _
            Elements("Meldung").Last()
          ' KontaktZiel is added empty and then filled through Value on the sequence, which sets
          ' the first KontaktZiel child.
          _X.Add(New XElement("KontaktZiel"))
          _X.Elements("KontaktZiel").Value = CStr(DS.KontaktZiel)
          ' The new Signal child gets only stellung and wirkungsdistanz.
          _X.Add(New XElement("Signal", New XAttribute("stellung", DS.stellung), _
                                  New XAttribute("wirkungsdistanz", DS.wirkungsdistanz)))
          SG_Schreiben = 3
        Catch ex As Exception
          SG_Schreiben = -1
        End Try
      End If
    End If
    ' Every path reaches this line, because each write sits inside a Try block. The index the
    ' caller set is restored here.
    DS.GleisSystem += 1
  End Function


End Class
