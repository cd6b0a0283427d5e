' Looks up an installation's settings in the Windows registry for a requested major version and
' returns them as one string, with the fields joined by "--##--". StartNeu splits that string into
' a Daten_Start. Starten opens the local-machine hive, picking the 32- or 64-bit view from the
' version and the OS, and for 11, 12 and 100 it also opens HKEY_USERS. It then runs a fixed
' sequence of Try blocks, and each block probes one key location. A block that reads every value
' it needs rebuilds the result, so the last location to succeed wins. A missing key or value
' throws inside its block and is swallowed, which leaves the earlier result (or Nothing) in place.
Imports Microsoft.Win32
Imports System.IO

Partial Public Class EepInstallLocator

    ''' <summary>
    ''' Starten's result split into its fields; all stay "" when no install was found.
    ''' </summary>
    Public Function StartNeu(ByVal Version As Integer) As Daten_Start
        ' Neu is returned as constructed whenever the split below does not produce exactly six
        ' parts.
        Dim Neu As New Daten_Start
        ' VB's Split treats a Nothing result from Starten like an empty string and yields a single
        ' empty element, so a failed lookup ends up failing the length check instead of throwing.
        Dim Teile() As String = Split(Starten(Version), "--##--")
        ' Only six-field strings are unpacked, for example
        ' "D:\App--##--D:\App\Res--##--3--##--True--##--1--##--x". Versions 7, 8 and 9 build five
        ' fields, so for them Neu stays unfilled.
        If Teile.Length = 6 Then
            Neu.Directory = Teile(0) : Neu.ResBase = Teile(1) : Neu.Version = Teile(2)
            Neu.CtrlWindow = Teile(3) : Neu.Scan = Teile(4) : Neu.LastAnl = Teile(5)
        End If
        ' Callers get an object either way and must inspect its fields to tell whether anything
        ' was found.
        Return Neu
    End Function

    ''' <summary>
    ''' Version selects the branch: 7, 8, 9, 10, 11, 12 or 100. Any other number matches no block,
    ''' and the function returns Nothing.
    ''' </summary>
    Public Function Starten(ByVal Version As Integer) As String

        ' Holds the HKEY_LOCAL_MACHINE base key in the view chosen below. Despite its name, this
        ' is the 64-bit view on a 64-bit OS for every version except 8.
        Dim Reg_32 As RegistryKey = Nothing
        ' HKEY_USERS base key, opened only for 11, 12 and 100. Only the 11 and 12 branches
        ' actually enumerate it.
        Dim Reg_64 As RegistryKey = Nothing
        Dim TrendMPath As String = ""
        Dim TrendMDir As String = ""
        Dim TrendMRes As String = ""
        Dim TrendMTable As Boolean = False
        ' Receives the stored Version value minus major times 65536, so it holds the part below
        ' the major number, or 0 when nothing is stored.
        Dim TrendMTVersion As Integer
        Dim TrendMScan As String = ""
        ' Becomes True when CtrlWindow converts to a nonzero number. When concatenated into the
        ' result it appears as the text "True" or "False".
        Dim AutoScan As Boolean = False
        Dim LastAnl As String = ""

        ' Stays Nothing until some probe runs to its end, and is returned unchanged if none does.
        Dim TrendMString As String = Nothing

        Dim Reg_32Sub As RegistryKey = Nothing
        Dim Reg_64Sub As RegistryKey = Nothing

        ' Version 8 is the only case that reads the 32-bit registry view, whatever the OS.
        If Version = 8 Then
            Reg_32 = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
        Else
            ' On 64-bit Windows the 64-bit view lets SOFTWARE\... and SOFTWARE\Wow6432Node\... be
            ' reached as separate keys. On a 32-bit OS the Wow6432Node probes find no key, throw,
            ' and are ignored.
            If Environment.Is64BitOperatingSystem = True Then
                Reg_32 = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
            Else
                Reg_32 = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
            End If
        End If
        ' 11 and 100 share the user-hive setup with 12 below. Either condition opening the same
        ' key is harmless.
        If Version = 11 Or Version = 100 Then
            Reg_64 = RegistryKey.OpenBaseKey(RegistryHive.Users, RegistryView.Registry64)
        End If
        If Version = 12 Then
            Reg_64 = RegistryKey.OpenBaseKey(RegistryHive.Users, RegistryView.Registry64)
        End If

        ' Two probes follow, and the Wow6432Node one comes second, so its result overrides the
        ' first if both succeed.
        If Version = 100 Then   '100 steht für Mess++ 1.00

            ' When the key is absent, OpenSubKey returns Nothing and the GetValue on the next line
            ' throws NullReferenceException. The empty Catch then skips the rest of this probe.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Trend\EEP 10.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                LastAnl = Reg_32Sub.GetValue("LastAnl").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                ' This location has no ResBase read; the resource folder is derived instead, so a
                ' Directory of "D:\App" gives "D:\App\Resourcen".
                TrendMRes = TrendMDir & "\Resourcen"
                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                ' The default 0 covers a missing Version value. A stored DWORD with its top bit
                ' set arrives as a negative Integer, and CType to UInteger then throws, abandoning
                ' the probe.
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                ' Worked example: a stored 655363 gives 655363 - 10*65536 = 655363 - 655360 = 3.
                ' Zero is kept as 0 rather than being allowed to go negative.
                If TrendMEEPVersion > 0 Then
                    TrendMTVersion = TrendMEEPVersion - 10 * 65536
                Else
                    TrendMTVersion = 0
                End If

                ' CtrlWindow and Scan are not read at this location, so fields four and five carry
                ' their initial values, "False" and "".
                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan & "--##--" & LastAnl

            Catch
            End Try
            ' Runs even after the first probe succeeded. If it completes, its string replaces the
            ' previous one, so the Wow6432Node key takes precedence.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Wow6432Node\Trend\EEP 10.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                LastAnl = Reg_32Sub.GetValue("LastAnl").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                ' CtrlWindow is read as text and then converted. A missing value throws at
                ' ToString, and non-numeric text throws at CType; either way TrendMString is not
                ' rebuilt, even though LastAnl and TrendMRes were already overwritten.
                CR_WO_32 = CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger)
                ' Converting UInteger to Boolean maps 0 to False and any other value to True.
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    TrendMTVersion = TrendMEEPVersion - 10 * 65536
                Else
                    TrendMTVersion = 0
                End If

                ' This six-field layout is what StartNeu expects: directory, resource base, minor
                ' version, AutoScan, Scan, LastAnl.
                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan & "--##--" & LastAnl
            Catch
            End Try

        End If
        '++++++++++++++++++++++++  Suche Mess+ ende  ++++++++++++++++++++++++



        '++++++++++++++++++++++++  Suche Mess+ 7 ++++++++++++++++++++++++
        If Version = 7 Then 'Nach Messplus Suchen

            ' Same two-location pattern as the other versions, but ResBase is read directly and
            ' LastAnl is not read at all.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Trend\EEP 7.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString

                Dim TrendMEEPVersion As New UInteger

                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    ' 7*65536 = 458752, so a stored 458754 yields 2.
                    TrendMTVersion = TrendMEEPVersion - 7 * 65536
                Else
                    TrendMTVersion = 0
                End If


                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                CR_WO_32 = CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger)
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString

                ' Only five fields are built here, with no LastAnl, so StartNeu leaves its result
                ' unfilled for version 7.
                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan

            Catch
            End Try
            ' Overrides the plain-path result when this probe completes.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Wow6432Node\Trend\EEP 7.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    TrendMTVersion = TrendMEEPVersion - 7 * 65536

                Else
                    TrendMTVersion = 0
                End If

                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                CR_WO_32 = CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger)
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString

                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan

            Catch

            End Try

        End If

        '++++++++++++++++++++++++  Suche Mess+ 8 ++++++++++++++++++++++++

        If Version = 8 Then  'Nach Messplus Suchen

            ' Both probes for version 8 go through the 32-bit view opened above.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Trend\EEP 8.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    ' 8*65536 = 524288, so a stored 524289 yields 1.
                    TrendMTVersion = TrendMEEPVersion - 8 * 65536
                Else
                    TrendMTVersion = 0
                End If

                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                CR_WO_32 = CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger)
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString

                ' Five fields, like version 7.
                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan
            Catch
            End Try
            ' Completing this probe replaces whatever the first probe built.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Wow6432Node\Trend\EEP 8.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    TrendMTVersion = TrendMEEPVersion - 8 * 65536
                Else
                    TrendMTVersion = 0
                End If
                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                CR_WO_32 = CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger)
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString

                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan

            Catch
            End Try

        End If



        '++++++++++++++++++++++++  Suche Mess+ 9 ++++++++++++++++++++++++

        If Version = 9 Then 'Nach Messplus Suchen
            ' Same structure as version 8, but through the view chosen for the other versions.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Trend\EEP 9.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    ' 9*65536 = 589824.
                    TrendMTVersion = TrendMEEPVersion - 9 * 65536
                Else
                    TrendMTVersion = 0
                End If


                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                CR_WO_32 = CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger)
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString

                ' Five fields; LastAnl is not part of the version 9 result.
                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan
            Catch
            End Try
            ' Second probe, so its completed result wins over the first.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Wow6432Node\Trend\EEP 9.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString


                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    TrendMTVersion = TrendMEEPVersion - 9 * 65536
                Else
                    TrendMTVersion = 0
                End If


                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                CR_WO_32 = CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger)
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString

                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan

            Catch
            End Try

        End If


        '++++++++++++++++++++++++  Suche Mess+ 10 ++++++++++++++++++++++++
        If Version = 10 Then   'Nach Messplus Suchen

            ' Unlike 100, both locations read ResBase, CtrlWindow and Scan, and both build the
            ' six-field string.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Trend\EEP 10.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                LastAnl = Reg_32Sub.GetValue("LastAnl").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                CR_WO_32 = (CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger))
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    ' 10*65536 = 655360; a stored 655370 yields 10.
                    TrendMTVersion = TrendMEEPVersion - 10 * 65536
                Else
                    TrendMTVersion = 0
                End If

                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan & "--##--" & LastAnl
            Catch
            End Try
            ' The Wow6432Node location is tried last and therefore has priority.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Wow6432Node\Trend\EEP 10.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                LastAnl = Reg_32Sub.GetValue("LastAnl").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                CR_WO_32 = CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger)
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    TrendMTVersion = TrendMEEPVersion - 10 * 65536
                Else
                    TrendMTVersion = 0
                End If

                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan & "--##--" & LastAnl

            Catch
            End Try

        End If


        '------------------------------------------------------------------------
        '------------------------------------------------------------ MEss++ 11
        '------------------------------------------------------------------------

        If Version = 11 Then
            ' First probe reads everything from the machine key under SOFTWARE in the chosen view.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Trend\EEP 11.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                LastAnl = Reg_32Sub.GetValue("LastAnl").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                CR_WO_32 = (CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger))
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    ' 11*65536 = 720896.
                    TrendMTVersion = TrendMEEPVersion - 11 * 65536
                Else
                    TrendMTVersion = 0
                End If

                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan & "--##--" & LastAnl
            Catch
            End Try


            ' Combines Directory from the machine key with the remaining settings from a user
            ' hive. When it completes, it overrides the first probe's result.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Trend\EEP 11.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString

                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim UserKeyName As String = ""
                ' Walks the HKEY_USERS subkeys in the order GetSubKeyNames returns them and stops
                ' at the first one that has the key. For a user without it, OpenSubKey returns
                ' Nothing, .Name throws, and the inner Catch moves on to the next name.
                For Each User_RN As String In Reg_64.GetSubKeyNames()
                    Try
                        Reg_64Sub = Reg_64.OpenSubKey(User_RN & "\Software\Trend\EEP 11.00\EEXP", False)
                        UserKeyName = Reg_64Sub.Name
                        Exit For
                    Catch ex As Exception
                    End Try
                Next

                ' If no user had the key, Reg_64Sub is still Nothing and this line throws, so the
                ' probe is dropped and the earlier result stands.
                LastAnl = Reg_64Sub.GetValue("LastAnl").ToString
                ' Resource path is derived from the machine Directory rather than read from
                ' ResBase.
                TrendMRes = TrendMDir & "\Resourcen"
                Dim CR_WO_64 As New UInteger
                CR_WO_64 = 0
                CR_WO_64 = (CType(Reg_64Sub.GetValue("CtrlWindow").ToString(), UInteger))
                AutoScan = CR_WO_64
                TrendMScan = Reg_64Sub.GetValue("Scan").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                ' The version number is taken from the user key, not from the machine key.
                TrendMEEPVersion = (CType(Reg_64Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    TrendMTVersion = TrendMEEPVersion - 11 * 65536
                Else
                    TrendMTVersion = 0
                End If
                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan & "--##--" & LastAnl
            Catch
            End Try

        End If
        '------------------------------------------------------------------------
        '------------------------------------------------------------ MEss++ 12
        '------------------------------------------------------------------------
        If Version = 12 Then

            ' Three probes run in the order Wow6432Node, plain SOFTWARE, then user hive. Since
            ' each completed probe overwrites the string, priority runs the other way: user hive
            ' first, then plain, then Wow6432Node.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Wow6432Node\Trend\EEP 12.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                LastAnl = Reg_32Sub.GetValue("LastAnl").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                CR_WO_32 = (CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger))
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    ' 12*65536 = 786432; a stored 786433 yields 1.
                    TrendMTVersion = TrendMEEPVersion - 12 * 65536
                Else
                    TrendMTVersion = 0
                End If

                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan & "--##--" & LastAnl

            Catch
            End Try
            ' Plain SOFTWARE path; replaces the Wow6432Node result if both are present.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Trend\EEP 12.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString
                LastAnl = Reg_32Sub.GetValue("LastAnl").ToString
                TrendMRes = Reg_32Sub.GetValue("ResBase").ToString
                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim CR_WO_32 As New UInteger
                CR_WO_32 = 0
                CR_WO_32 = (CType(Reg_32Sub.GetValue("CtrlWindow").ToString(), UInteger))
                AutoScan = CR_WO_32
                TrendMScan = Reg_32Sub.GetValue("Scan").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_32Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    TrendMTVersion = TrendMEEPVersion - 12 * 65536
                Else
                    TrendMTVersion = 0
                End If

                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan & "--##--" & LastAnl

            Catch
            End Try

            ' Final probe: machine Directory combined with user-hive settings, with the same
            ' fallthrough rules as version 11.
            Try
                Reg_32Sub = Reg_32.OpenSubKey("SOFTWARE\Trend\EEP 12.00\EEXP", False)
                TrendMPath = Reg_32Sub.GetValue("Directory").ToString

                TrendMDir = Reg_32Sub.GetValue("Directory").ToString
                Dim UserKeyName As String = ""
                ' The first user whose hive contains the key supplies LastAnl, CtrlWindow, Scan
                ' and Version.
                For Each User_RN As String In Reg_64.GetSubKeyNames()
                    Try
                        Reg_64Sub = Reg_64.OpenSubKey(User_RN & "\Software\Trend\EEP 12.00\EEXP", False)
                        UserKeyName = Reg_64Sub.Name
                        Exit For
                    Catch ex As Exception
                    End Try
                Next

                ' Throws when the loop found no user key, which leaves the result of the two
                ' machine-key probes in place.
                LastAnl = Reg_64Sub.GetValue("LastAnl").ToString
                TrendMRes = TrendMDir & "\Resourcen"
                Dim CR_WO_64 As New UInteger
                CR_WO_64 = 0
                CR_WO_64 = (CType(Reg_64Sub.GetValue("CtrlWindow").ToString(), UInteger))
                AutoScan = CR_WO_64
                TrendMScan = Reg_64Sub.GetValue("Scan").ToString
                Dim TrendMEEPVersion As New UInteger
                TrendMEEPVersion = 0
                TrendMEEPVersion = (CType(Reg_64Sub.GetValue("Version", 0), UInteger))
                If TrendMEEPVersion > 0 Then
                    TrendMTVersion = TrendMEEPVersion - 12 * 65536
                Else
                    TrendMTVersion = 0
                End If
                ' Six fields in the same order as every other six-field result.
                TrendMString = TrendMDir & "--##--" & TrendMRes & "--##--" & TrendMTVersion & "--##--" & AutoScan & "--##--" & TrendMScan & "--##--" & LastAnl
            Catch
            End Try

        End If


        ' Nothing when the version is unknown or when no probe for it ran to completion.
        Return TrendMString

    End Function

End Class
