' Removes one named entry from a category INI file and renumbers the entries after it, so that
' their numbered section names have no gaps. Datensaetze is the shared state. The entry is first
' removed from it. The later entries of the same file then get their ID, full name and
' FilterSection lowered by one. After that the file is deleted and written again from the list
' through INF_Schreiben_Einzeln_Wert. Last, the renamed sections are carried into Models.db in the
' category folder, so the list must be changed before both the file and the database.
Imports System.IO
Imports System.Security.Cryptography

Imports System.Security.AccessControl
Imports System.Exception

Imports System.Net.Sockets
Imports Microsoft.Win32
Imports System.Data.SQLite

Partial Public Class EepInstallLocator

    ''' <summary>
    ''' Only the mode "L" is handled; any other value of Was returns without touching the list, the
    ''' file or the database. Datensaetze is late-bound, so it must be an indexable list with
    ''' RemoveAt whose items carry the fields used here.
    ''' </summary>
    Sub INI_Neu_Schreiben(ByVal INIDatei As String, ByVal Was As String, ByVal EEP_Kategorie_Pfad As String, ByVal NameDelete As String, ByVal Datensaetze As Object)

        If Was = "L" Then

            'Namen löschen
            'Namen lücken auffüllen

            Dim Index_Delete As Integer = 0
            Dim Index As Integer = 0

            ' Index counts the list position of the match so it can be removed, while Index_Delete
            ' keeps its ID as the threshold for renumbering. Only the first entry of this file
            ' with the German name NameDelete is taken.
            For Each Datensatz_Delete In Datensaetze
                If Datensatz_Delete.A_INF_Path = INIDatei Then
                    If Datensatz_Delete.D_Name_GER = NameDelete Then
                        Index_Delete = Datensatz_Delete.D_ID
                        Exit For
                    End If
                End If
                Index = Index + 1
            Next

            Datensaetze.RemoveAt(Index)

            Index = 0

            Dim Datensatz_NEU As New Datensatz

            Dim Name_NEU1 As String
            Dim Name_NEU2 As String
            Dim FilterSection_OLD As String = ""
            Dim FilterSection_NEW As String = ""


            Dim Liste_ID As New List(Of Integer)
            ' Old and new FilterSection of every renumbered entry, for the database below.
            Dim Umbenannt As New List(Of String())

            ' Positions are gathered after the removal, so they point into the shifted list. Only
            ' entries of the same file with a higher ID are renumbered; entries of other files
            ' keep theirs.
            For Each Eintrag In Datensaetze
                If Eintrag.A_INF_Path = INIDatei Then
                    If Eintrag.D_ID > Index_Delete Then
                        Liste_ID.Add(Index)
                    End If
                End If
                Index = Index + 1
            Next

            'Namen Zurücksetzen

            For Each ID In Liste_ID

                Datensatz_NEU = Datensaetze(ID)

                Name_NEU1 = Format(Datensatz_NEU.D_ID, "00")
                Name_NEU2 = Format(Datensatz_NEU.D_ID - 1, "00")

                FilterSection_OLD = Datensatz_NEU.D_FilterSection

                ' Example: an entry with ID 5 becomes ID 4, and its full name and FilterSection
                ' become D_Name followed by "04", since the format pads to two digits.
                Datensatz_NEU.D_ID = Datensatz_NEU.D_ID - 1
                Datensatz_NEU.D_Kompletter_Name = Datensatz_NEU.D_Name & Name_NEU2
                Datensatz_NEU.D_FilterSection = Datensatz_NEU.D_Name & Name_NEU2

                FilterSection_NEW = Datensatz_NEU.D_FilterSection
                Umbenannt.Add({FilterSection_OLD, FilterSection_NEW})


                ' Writes the changed record back into the list at the same position.
                Datensaetze(ID) = Datensatz_NEU

            Next

            ' The file is rebuilt from scratch, so every key it ends up with comes from the list.
            File.Delete(INIDatei)

            Dim Anzahl As Integer = 0

            For Each Eintrag In Datensaetze
                If Eintrag.A_INF_Path = INIDatei Then
                    Anzahl = Anzahl + 1
                End If
            Next

            ' Entries are written in ascending ID from 1 up to the number of this file's entries,
            ' so the IDs are expected to run without gaps from 1; an entry whose ID lies outside
            ' that range is not written.
            For i = 1 To Anzahl

                For Each Eintrag In Datensaetze
                    If Eintrag.A_INF_Path = INIDatei And Eintrag.D_ID = i Then

                        ' Each entry first writes its header section (H_Kompletter_Name) with only
                        ' the German name and the icon filled, then its own section; the English,
                        ' French and Polish names are written empty.
                        INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.H_Kompletter_Name, "Name_ENG", "", False)
                        INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.H_Kompletter_Name, "Name_GER", Eintrag.H_Name_GER, False)
                        INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.H_Kompletter_Name, "Name_FRA", "", False)
                        INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.H_Kompletter_Name, "Name_POL", "", False)
                        INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.H_Kompletter_Name, "Icon", Eintrag.H_IconID, True)

                        INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.D_Kompletter_Name, "Name_ENG", "", False)
                        INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.D_Kompletter_Name, "Name_GER", Eintrag.D_Name_GER, False)
                        INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.D_Kompletter_Name, "Name_FRA", "", False)
                        INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.D_Kompletter_Name, "Name_POL", "", False)
                        INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.D_Kompletter_Name, "FilterSection", Eintrag.D_FilterSection, False)

                        ' ScanPath keys are numbered from 1, e.g. three paths give ScanPath1 to
                        ' ScanPath3.
                        Dim zähler As Integer = 1

                        For Each s In Eintrag.D_ScanPath
                            INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.D_Kompletter_Name, "ScanPath" & zähler, s, False)
                            zähler = zähler + 1
                        Next

                        ' Joins the types with commas, the first one without a leading comma:
                        ' {"a","b"} gives "a,b". Types is written even when empty.
                        Dim T As String = ""
                        zähler = 0
                        For Each s In Eintrag.D_Types

                            If zähler > 0 Then
                                T = T + "," & s
                            Else
                                T = s
                                zähler = 1
                            End If

                        Next

                        INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.D_Kompletter_Name, "Types", T, True)

                        T = ""
                        zähler = 0

                        For Each s In Eintrag.D_Icons

                            If zähler > 0 Then
                                T = T + "," & s
                            Else
                                T = s
                                zähler = 1
                            End If

                        Next

                        ' Unlike Types, an empty Icons value is left out of the section.
                        If T <> "" Then
                            INF_Schreiben_Einzeln_Wert(Eintrag.A_INF_Path, Eintrag.D_Kompletter_Name, "Icons", T, True)
                        End If


                    End If
                Next

            Next


            Using mySQLConnection As New SQLiteConnection
                Dim mySQLcmd As New SQLiteCommand

                ' The database is opened with UTF-16 text encoding; the Using block closes it
                ' after the loop.
                mySQLConnection.ConnectionString = "Data Source=" & EEP_Kategorie_Pfad & "/Models.db;useutf16encoding = True"
                mySQLConnection.Open()

                ' Each renumbered entry in turn; names are compared exactly, as "_" is common in them.
                For Each Paar In Umbenannt
                    mySQLcmd = mySQLConnection.CreateCommand()

                    ' Rows in DB_KAT and in Models whose sPath equals the old section name get the
                    ' new one. A fresh command per statement keeps the two parameters from being
                    ' added again to an earlier command.
                    mySQLcmd.CommandText = "UPDATE DB_KAT SET sSection = @SectionNeu WHERE sPath = @SectionAlt;"
                    mySQLcmd.Parameters.AddWithValue("@SectionNeu", Paar(1))
                    mySQLcmd.Parameters.AddWithValue("@SectionAlt", Paar(0))
                    mySQLcmd.ExecuteNonQuery()

                    mySQLcmd = mySQLConnection.CreateCommand()

                    mySQLcmd.CommandText = "UPDATE Models SET sSection = @SectionNeu WHERE sPath = @SectionAlt;"
                    mySQLcmd.Parameters.AddWithValue("@SectionNeu", Paar(1))
                    mySQLcmd.Parameters.AddWithValue("@SectionAlt", Paar(0))
                    mySQLcmd.ExecuteNonQuery()
                Next
            End Using

        End If

    End Sub


End Class
