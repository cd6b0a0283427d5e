' Builds a delimited key string from values kept under two HKLM registry branches, seeding any
' missing value with a fixed default the first time it is read. The same sequence runs twice:
' first on _RegZweig_1 opened writable, then on _RegZweig_2 opened read-only. Each pass that
' reaches its final concatenation sets Key, and the second replaces the first. Both passes share
' the k, n1 and trial locals, so a trial flag set in the first pass is still set in the second.
' Every error is swallowed, so the method returns Nothing when neither pass completes.
Partial Public Class EepInstallLocator


    ''' <summary>
    ''' Function zur Generierung des Registrierungcodes, der zur Freischaltung des Programms verwendet wird!
    ''' </summary>
    ''' <param name="Version">Version des Programms</param>
    ''' <param name="_RegZweig_1">Registrierungszweig1</param>
    ''' <param name="_RegZweig_2">Registrierungszweig2</param>
    ''' <param name="BereitsRegistriert">Freischaltschlüssel vorhanden?</param>
    Public Function Wizzard_Pruefen(ByVal Version As Integer, ByVal _RegZweig_1 As String, ByVal _RegZweig_2 As String, ByVal BereitsRegistriert As Boolean) As String
        ' RegofView is the HKLM base key in the view that matches the OS bitness. Both passes open
        ' their branches below it, so they land in the same view whatever the bitness of the
        ' running process.
        Dim RegofView As Microsoft.Win32.RegistryKey = Nothing 'RegistrierungsView
        Dim Registry1 As Microsoft.Win32.RegistryKey = Nothing
        Dim Registry2 As Microsoft.Win32.RegistryKey = Nothing
        ' On a 64-bit OS the 64-bit view is requested explicitly, so a 32-bit process is not
        ' redirected into the WOW6432Node part of HKLM. On a 32-bit OS only the 32-bit view
        ' exists.
        If Environment.Is64BitOperatingSystem = True Then
            RegofView = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
        Else
            RegofView = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
        End If

        ' k1 to k10, n1 and trial are shared by both passes. The second pass overwrites the k and
        ' n1 values it reaches but never resets trial.
        Dim k1 As String = ""
        Dim k10 As String
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim k5 As String = ""
        Dim k6 As String = ""
        Dim k7 As String = ""
        Dim k8 As String = ""
        Dim k9 As String = ""
        k10 = ""
        Dim n1 As String = ""
        ' Nx_1 is only a scratch value for the presence check of whichever N_1 entry belongs to
        ' the selected slot.
        Dim Nx_1 As String = ""
        ' Key stays Nothing unless a pass runs through to its final concatenation, and Key is what
        ' the method returns.
        Dim Key As String = Nothing
        ' trial can only move from False to True. It is set when the selected slot's _2 value
        ' equals one fixed literal, and nothing in the method sets it back.
        Dim trial As Boolean = False
        ' preTrialCode records which pass built Key: "1" for the first branch and "2" for the
        ' second.
        Dim preTrialCode As String = ""

        ' N2_2 to N10_2 take the raw Object from GetValue through implicit conversion. A missing
        ' value becomes Nothing, which compares unequal to the literal, so trial is left unchanged
        ' in that case.
        Dim N2_2 As String
        Dim N3_2 As String
        Dim N4_2 As String
        Dim N5_2 As String
        Dim N6_2 As String
        Dim N7_2 As String
        Dim N8_2 As String
        Dim N9_2 As String
        Dim N10_2 As String

        ' Any exception in this pass jumps to the empty Catch, for example missing write rights on
        ' HKLM, a null key handle or a stored value that is not numeric. Key then keeps its
        ' earlier value (Nothing at this point), and the second pass still runs.
        Try
            ' CreateSubKey opens the branch if it already exists and creates it otherwise, so
            ' OpenSubKey below finds it. The handle is opened writable because the seeding
            ' SetValue calls need write access.
            RegofView.CreateSubKey(_RegZweig_1)
            Registry1 = RegofView.OpenSubKey(_RegZweig_1, True)

            ' A missing value returns the default 0, whose text is "0". The comparison below
            ' converts the string to a number, so seeding happens only for a missing value or a
            ' stored zero, and a non-numeric string throws into the Catch.
            k1 = Registry1.GetValue("K1", 0).ToString 'K1 ist fest! --> wird nicht gelöscht!!!
            If k1 = 0 Then
                ' The number is stored as its decimal text (written as a string, which Mono's registry
                ' also takes), and Mid below reads it character by character.
                Registry1.SetValue("K1", "5897192658459", Microsoft.Win32.RegistryValueKind.String)
                ' Reading the value back after writing it makes k1 the stored text on both paths.
                k1 = Registry1.GetValue("K1", 0).ToString
            End If

            ' Mid is 1-based, so this keeps only the fifth character; for a stored 1234567 the
            ' result is "5". A value shorter than five characters gives an empty string rather
            ' than an error.
            k1 = Mid(k1, 5, 1)

            ' K2 follows the same seed-if-missing rule as K1 before its slot-specific handling.
            k2 = Registry1.GetValue("K2", 0).ToString ' K2 ist fest! --> wird nicht gelöscht!!!!
            If k2 = 0 Then
                Registry1.SetValue("K2", "1789842384725", Microsoft.Win32.RegistryValueKind.String)
                k2 = Registry1.GetValue("K2", 0).ToString
            End If

            ' The slot whose number equals Version is treated differently from the rest. It may be
            ' rewritten, is re-read, and supplies n1 and the trial flag. Every other slot only has
            ' its fifth character taken in the Else branch.
            If Version = 2 Then
                ' When BereitsRegistriert is True, K2 is overwritten with a value that differs
                ' from the seed only in the fifth character, the one Mid extracts, so the key's
                ' second field changes. The write happens on every such call, not only the first.
                If BereitsRegistriert = True Then
                    Registry1.SetValue("K2", "1789242384725", Microsoft.Win32.RegistryValueKind.String)
                End If

                ' K2 is re-read so that k2 reflects the value just written, or the stored value if
                ' nothing was written.
                k2 = Registry1.GetValue("K2", 0).ToString
                k2 = Mid(k2, 5, 1)

                ' N2_1 and N2_2 are seeded together, and only when N2_1 is missing. If N2_1 is
                ' present, N2_2 keeps whatever it holds, even if it is absent.
                Nx_1 = Registry1.GetValue("N2_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry1.SetValue("N2_1", "1286451651782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry1.SetValue("N2_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                ' GetValue has no default here because N2_1 exists by this point. Substring(6, 4)
                ' takes four characters from zero-based index 6, so "ABCDEFGHIJ" gives "GHIJ". A
                ' stored text shorter than ten characters throws and ends the pass.
                n1 = Registry1.GetValue("N2_1").ToString
                n1 = n1.Substring(6, 4)

                ' The seeded N2_2 differs from the literal compared here, so a freshly seeded
                ' branch leaves trial False. Only an N2_2 holding exactly this text sets it True.
                N2_2 = Registry1.GetValue("N2_2")
                If N2_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                ' For a non-selected slot no write happens and no N values are touched; only the
                ' fifth character is kept.
                k2 = Mid(k2, 5, 1)
            End If

            k3 = Registry1.GetValue("K3", 0).ToString
            If k3 = 0 Then
                Registry1.SetValue("K3", "4546976713458", Microsoft.Win32.RegistryValueKind.String)
                k3 = Registry1.GetValue("K3", 0).ToString
            End If

            ' Slots 3 to 9 repeat the slot 2 logic under their own K and N names. n1 is assigned
            ' only in the matching slot, so it stays empty when Version is 1 or greater than 10.
            If Version = 3 Then
                If BereitsRegistriert = True Then
                    Registry1.SetValue("K3", "4546376713458", Microsoft.Win32.RegistryValueKind.String)
                End If

                k3 = Registry1.GetValue("K3", 0).ToString
                k3 = Mid(k3, 5, 1)
                Nx_1 = Registry1.GetValue("N3_1", 0).ToString
                If Nx_1 = 0 Then
                    ' Every slot seeds the same N_2 text, but the N_1 seeds differ within the
                    ' characters that Substring(6, 4) keeps, so n1 varies with the selected slot.
                    Registry1.SetValue("N3_1", "1286451652782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry1.SetValue("N3_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)

                End If
                n1 = Registry1.GetValue("N3_1").ToString
                n1 = n1.Substring(6, 4)

                N3_2 = Registry1.GetValue("N3_2")
                ' Every slot compares against the same literal, so the trial result depends only
                ' on what that slot's _2 value holds.
                If N3_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k3 = Mid(k3, 5, 1)
            End If

            k4 = Registry1.GetValue("K4", 0).ToString
            If k4 = 0 Then
                Registry1.SetValue("K4", "6451765113574", Microsoft.Win32.RegistryValueKind.String)
                k4 = Registry1.GetValue("K4", 0).ToString
            End If

            ' As in the other slots, the BereitsRegistriert rewrite changes only the character
            ' that Mid reads afterwards.
            If Version = 4 Then
                If BereitsRegistriert = True Then
                    Registry1.SetValue("K4", "6451465113574", Microsoft.Win32.RegistryValueKind.String)
                End If

                k4 = Registry1.GetValue("K4", 0).ToString
                k4 = Mid(k4, 5, 1)
                Nx_1 = Registry1.GetValue("N4_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry1.SetValue("N4_1", "1286451653782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry1.SetValue("N4_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry1.GetValue("N4_1").ToString
                n1 = n1.Substring(6, 4)

                N4_2 = Registry1.GetValue("N4_2")
                ' As in the earlier slots, this check can only set trial to True; it never sets it
                ' to False.
                If N4_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k4 = Mid(k4, 5, 1)
            End If

            k5 = Registry1.GetValue("K5", 0).ToString
            If k5 = 0 Then
                Registry1.SetValue("K5", "8412321412452", Microsoft.Win32.RegistryValueKind.String)
                k5 = Registry1.GetValue("K5", 0).ToString
            End If

            ' Only one of these Version blocks can match per call, so at most one K value is
            ' rewritten and one N pair seeded.
            If Version = 5 Then
                If BereitsRegistriert = True Then
                    Registry1.SetValue("K5", "8412521412452", Microsoft.Win32.RegistryValueKind.String)
                End If

                k5 = Registry1.GetValue("K5", 0).ToString
                k5 = Mid(k5, 5, 1)
                Nx_1 = Registry1.GetValue("N5_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry1.SetValue("N5_1", "1286451654782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry1.SetValue("N5_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry1.GetValue("N5_1").ToString
                n1 = n1.Substring(6, 4)

                N5_2 = Registry1.GetValue("N5_2")
                If N5_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k5 = Mid(k5, 5, 1)
            End If

            k6 = Registry1.GetValue("K6", 0).ToString
            If k6 = 0 Then
                Registry1.SetValue("K6", "4512445195135", Microsoft.Win32.RegistryValueKind.String)
                k6 = Registry1.GetValue("K6", 0).ToString
            End If

            ' A Version of 6 makes this the active slot; all other slots fall to their Else
            ' branch.
            If Version = 6 Then
                If BereitsRegistriert = True Then
                    Registry1.SetValue("K6", "4512645195135", Microsoft.Win32.RegistryValueKind.String)
                End If

                k6 = Registry1.GetValue("K6", 0).ToString
                k6 = Mid(k6, 5, 1)
                Nx_1 = Registry1.GetValue("N6_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry1.SetValue("N6_1", "1286451655782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry1.SetValue("N6_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry1.GetValue("N6_1").ToString
                n1 = n1.Substring(6, 4)

                N6_2 = Registry1.GetValue("N6_2")
                If N6_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k6 = Mid(k6, 5, 1)
            End If

            k7 = Registry1.GetValue("K7", 0).ToString
            If k7 = 0 Then
                Registry1.SetValue("K7", "1942165742313", Microsoft.Win32.RegistryValueKind.String)
                k7 = Registry1.GetValue("K7", 0).ToString
            End If

            ' Slot 7 repeats the same rewrite, re-read and N handling as the slots before it.
            If Version = 7 Then
                If BereitsRegistriert = True Then
                    Registry1.SetValue("K7", "1942765742313", Microsoft.Win32.RegistryValueKind.String)
                End If

                k7 = Registry1.GetValue("K7", 0).ToString
                k7 = Mid(k7, 5, 1)
                Nx_1 = Registry1.GetValue("N7_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry1.SetValue("N7_1", "1286451656782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry1.SetValue("N7_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry1.GetValue("N7_1").ToString
                n1 = n1.Substring(6, 4)

                N7_2 = Registry1.GetValue("N7_2")
                If N7_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k7 = Mid(k7, 5, 1)
            End If

            k8 = Registry1.GetValue("K8", 0).ToString
            If k8 = 0 Then
                Registry1.SetValue("K8", "94522154621090", Microsoft.Win32.RegistryValueKind.String)
                k8 = Registry1.GetValue("K8", 0).ToString
            End If

            ' The K8 and K9 seeds are one character longer than the earlier ones, but Mid still
            ' reads position 5, so the extra length does not change which character is kept.
            If Version = 8 Then
                If BereitsRegistriert = True Then
                    Registry1.SetValue("K8", "94528154621090", Microsoft.Win32.RegistryValueKind.String)
                End If

                k8 = Registry1.GetValue("K8", 0).ToString
                k8 = Mid(k8, 5, 1)
                Nx_1 = Registry1.GetValue("N8_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry1.SetValue("N8_1", "1286451657782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry1.SetValue("N8_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry1.GetValue("N8_1").ToString
                n1 = n1.Substring(6, 4)

                N8_2 = Registry1.GetValue("N8_2")
                If N8_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k8 = Mid(k8, 5, 1)
            End If

            k9 = Registry1.GetValue("K9", 0).ToString
            If k9 = 0 Then
                Registry1.SetValue("K9", "65842154154534", Microsoft.Win32.RegistryValueKind.String)
                k9 = Registry1.GetValue("K9", 0).ToString
            End If

            ' Slot 9 is the last slot with an Else branch; slot 10 handles its extraction
            ' differently.
            If Version = 9 Then
                If BereitsRegistriert = True Then
                    Registry1.SetValue("K9", "65849154154534", Microsoft.Win32.RegistryValueKind.String)
                End If

                k9 = Registry1.GetValue("K9", 0).ToString
                k9 = Mid(k9, 5, 1)
                Nx_1 = Registry1.GetValue("N9_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry1.SetValue("N9_1", "1286451658782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry1.SetValue("N9_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry1.GetValue("N9_1").ToString
                n1 = n1.Substring(6, 4)

                N9_2 = Registry1.GetValue("N9_2")
                If N9_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k9 = Mid(k9, 5, 1)
            End If

            ' K10 has no Else branch; its extraction happens after the If for every Version.
            k10 = Registry1.GetValue("K10", 0).ToString
            If k10 = 0 Then
                Registry1.SetValue("K10", "98520216543521", Microsoft.Win32.RegistryValueKind.String)
                k10 = Registry1.GetValue("K10", 0).ToString
            End If

            If Version = 10 Then
                If BereitsRegistriert = True Then
                    Registry1.SetValue("K10", "98521016543521", Microsoft.Win32.RegistryValueKind.String)
                End If

                k10 = Registry1.GetValue("K10", 0).ToString
                k10 = Mid(k10, 5, 1)
                Nx_1 = Registry1.GetValue("N10_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry1.SetValue("N10_1", "1286451659782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry1.SetValue("N10_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry1.GetValue("N10_1").ToString
                n1 = n1.Substring(6, 4)

                N10_2 = Registry1.GetValue("N10_2")
                If N10_2 = "1286451985782694" Then
                    trial = True
                End If
            End If
            ' This takes two characters from the fifth onward, so k10 adds two characters where
            ' every other slot adds one. When Version is not 10, a stored 1234567 yields "56".
            k10 = Mid(k10, 5, 2)

            ' preTrialCode is set only after every read and write above has succeeded, so "1"
            ' appears only in a key from a completed first pass.
            preTrialCode = "1"

            ' Key has thirteen fields joined by "--##--": the ten k values, n1, trial rendered as
            ' True or False, and the pass marker. For example, a key with trial set ends in
            ' "--##--True--##--1".
            Key = k1 & "--##--" & k2 & "--##--" & k3 & "--##--" & k4 & "--##--" & k5 & "--##--" & k6 & "--##--" & k7 & "--##--" & k8 & "--##--" & k9 & "--##--" & k10 & "--##--" & n1 & "--##--" & trial & "--##--" & preTrialCode

        Catch
        End Try

        ' The second pass repeats the first against _RegZweig_2 and replaces Key only if it
        ' finishes. Because this branch is opened read-only, any SetValue it reaches throws, and
        ' the Catch keeps the Key built by the first pass.
        Try
            RegofView.CreateSubKey(_RegZweig_2)
            ' With writable False, SetValue throws UnauthorizedAccessException. This pass
            ' therefore completes only when every value it reads already exists and no rewrite is
            ' requested, meaning BereitsRegistriert is False or Version selects no slot.
            Registry2 = RegofView.OpenSubKey(_RegZweig_2, False)

            ' The seeding check is the same as in the first pass, but on this read-only handle a
            ' missing K1 ends the pass at the SetValue call.
            k1 = Registry2.GetValue("K1", 0).ToString
            If k1 = 0 Then
                Registry2.SetValue("K1", "5897192658459", Microsoft.Win32.RegistryValueKind.String)
                k1 = Registry2.GetValue("K1", 0).ToString
            End If

            k1 = Mid(k1, 5, 1)

            k2 = Registry2.GetValue("K2", 0).ToString
            If k2 = 0 Then
                Registry2.SetValue("K2", "1789842384725", Microsoft.Win32.RegistryValueKind.String)
                k2 = Registry2.GetValue("K2", 0).ToString
            End If

            ' Here trial still holds any True set by the first pass, because it is never reset
            ' before this point.
            If Version = 2 Then
                If BereitsRegistriert = True Then
                    Registry2.SetValue("K2", "1789242384725", Microsoft.Win32.RegistryValueKind.String)
                End If

                k2 = Registry2.GetValue("K2", 0).ToString
                k2 = Mid(k2, 5, 1)
                Nx_1 = Registry2.GetValue("N2_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry2.SetValue("N2_1", "1286451651782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry2.SetValue("N2_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                ' n1 is overwritten only when this pass reaches the matching slot; otherwise it
                ' keeps the first pass's value.
                n1 = Registry2.GetValue("N2_1").ToString
                n1 = n1.Substring(6, 4)

                N2_2 = Registry2.GetValue("N2_2")
                ' A True set here combines with a True from the first pass, so either branch
                ' holding the literal marks the key as trial.
                If N2_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k2 = Mid(k2, 5, 1)
            End If

            k3 = Registry2.GetValue("K3", 0).ToString
            If k3 = 0 Then
                Registry2.SetValue("K3", "4546976713458", Microsoft.Win32.RegistryValueKind.String)
                k3 = Registry2.GetValue("K3", 0).ToString
            End If

            If Version = 3 Then
                If BereitsRegistriert = True Then
                    Registry2.SetValue("K3", "4546376713458", Microsoft.Win32.RegistryValueKind.String)
                End If

                k3 = Registry2.GetValue("K3", 0).ToString
                k3 = Mid(k3, 5, 1)
                Nx_1 = Registry2.GetValue("N3_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry2.SetValue("N3_1", "1286451652782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry2.SetValue("N3_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry2.GetValue("N3_1").ToString
                n1 = n1.Substring(6, 4)

                N3_2 = Registry2.GetValue("N3_2")
                If N3_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                ' Non-selected slots read without writing, so they cannot make this read-only pass
                ' fail unless their value is missing.
                k3 = Mid(k3, 5, 1)
            End If

            k4 = Registry2.GetValue("K4", 0).ToString
            If k4 = 0 Then
                Registry2.SetValue("K4", "6451765113574", Microsoft.Win32.RegistryValueKind.String)
                k4 = Registry2.GetValue("K4", 0).ToString
            End If

            If Version = 4 Then
                If BereitsRegistriert = True Then
                    Registry2.SetValue("K4", "6451465113574", Microsoft.Win32.RegistryValueKind.String)
                End If

                k4 = Registry2.GetValue("K4", 0).ToString
                k4 = Mid(k4, 5, 1)
                Nx_1 = Registry2.GetValue("N4_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry2.SetValue("N4_1", "1286451653782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry2.SetValue("N4_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry2.GetValue("N4_1").ToString
                n1 = n1.Substring(6, 4)

                N4_2 = Registry2.GetValue("N4_2")
                If N4_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k4 = Mid(k4, 5, 1)
            End If

            k5 = Registry2.GetValue("K5", 0).ToString
            If k5 = 0 Then
                Registry2.SetValue("K5", "8412321412452", Microsoft.Win32.RegistryValueKind.String)
                k5 = Registry2.GetValue("K5", 0).ToString
            End If

            ' Slot 5 of the second branch mirrors slot 5 of the first, including the write that
            ' throws on this handle.
            If Version = 5 Then
                If BereitsRegistriert = True Then
                    Registry2.SetValue("K5", "8412521412452", Microsoft.Win32.RegistryValueKind.String)
                End If

                k5 = Registry2.GetValue("K5", 0).ToString
                k5 = Mid(k5, 5, 1)
                Nx_1 = Registry2.GetValue("N5_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry2.SetValue("N5_1", "1286451654782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry2.SetValue("N5_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry2.GetValue("N5_1").ToString
                n1 = n1.Substring(6, 4)

                N5_2 = Registry2.GetValue("N5_2")
                If N5_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k5 = Mid(k5, 5, 1)
            End If

            k6 = Registry2.GetValue("K6", 0).ToString
            If k6 = 0 Then
                Registry2.SetValue("K6", "4512445195135", Microsoft.Win32.RegistryValueKind.String)
                k6 = Registry2.GetValue("K6", 0).ToString
            End If

            If Version = 6 Then
                If BereitsRegistriert = True Then
                    Registry2.SetValue("K6", "4512645195135", Microsoft.Win32.RegistryValueKind.String)
                End If

                k6 = Registry2.GetValue("K6", 0).ToString
                k6 = Mid(k6, 5, 1)
                Nx_1 = Registry2.GetValue("N6_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry2.SetValue("N6_1", "1286451655782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry2.SetValue("N6_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry2.GetValue("N6_1").ToString
                n1 = n1.Substring(6, 4)

                N6_2 = Registry2.GetValue("N6_2")
                If N6_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k6 = Mid(k6, 5, 1)
            End If

            k7 = Registry2.GetValue("K7", 0).ToString
            If k7 = 0 Then
                Registry2.SetValue("K7", "1942165742313", Microsoft.Win32.RegistryValueKind.String)
                k7 = Registry2.GetValue("K7", 0).ToString
            End If

            If Version = 7 Then
                If BereitsRegistriert = True Then
                    Registry2.SetValue("K7", "1942765742313", Microsoft.Win32.RegistryValueKind.String)
                End If

                k7 = Registry2.GetValue("K7", 0).ToString
                k7 = Mid(k7, 5, 1)
                Nx_1 = Registry2.GetValue("N7_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry2.SetValue("N7_1", "1286451656782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry2.SetValue("N7_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry2.GetValue("N7_1").ToString
                n1 = n1.Substring(6, 4)

                N7_2 = Registry2.GetValue("N7_2")
                If N7_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k7 = Mid(k7, 5, 1)
            End If

            k8 = Registry2.GetValue("K8", 0).ToString
            If k8 = 0 Then
                Registry2.SetValue("K8", "94522154621090", Microsoft.Win32.RegistryValueKind.String)
                k8 = Registry2.GetValue("K8", 0).ToString
            End If

            ' If this write is reached with BereitsRegistriert True, the pass stops here and the
            ' earlier Key stands.
            If Version = 8 Then
                If BereitsRegistriert = True Then
                    Registry2.SetValue("K8", "94528154621090", Microsoft.Win32.RegistryValueKind.String)
                End If

                k8 = Registry2.GetValue("K8", 0).ToString
                k8 = Mid(k8, 5, 1)
                Nx_1 = Registry2.GetValue("N8_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry2.SetValue("N8_1", "1286451657782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry2.SetValue("N8_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry2.GetValue("N8_1").ToString
                n1 = n1.Substring(6, 4)

                N8_2 = Registry2.GetValue("N8_2")
                If N8_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k8 = Mid(k8, 5, 1)
            End If

            k9 = Registry2.GetValue("K9", 0).ToString
            If k9 = 0 Then
                Registry2.SetValue("K9", "65842154154534", Microsoft.Win32.RegistryValueKind.String)
                k9 = Registry2.GetValue("K9", 0).ToString
            End If

            If Version = 9 Then
                If BereitsRegistriert = True Then
                    Registry2.SetValue("K9", "65849154154534", Microsoft.Win32.RegistryValueKind.String)
                End If

                k9 = Registry2.GetValue("K9", 0).ToString
                k9 = Mid(k9, 5, 1)
                Nx_1 = Registry2.GetValue("N9_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry2.SetValue("N9_1", "1286451658782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry2.SetValue("N9_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry2.GetValue("N9_1").ToString
                n1 = n1.Substring(6, 4)

                N9_2 = Registry2.GetValue("N9_2")
                If N9_2 = "1286451985782694" Then
                    trial = True
                End If
            Else
                k9 = Mid(k9, 5, 1)
            End If

            ' K10 is read and, if missing, seeded the same way as in the first pass, with the same
            ' read-only restriction.
            k10 = Registry2.GetValue("K10", 0).ToString
            If k10 = 0 Then
                Registry2.SetValue("K10", "98520216543521", Microsoft.Win32.RegistryValueKind.String)
                k10 = Registry2.GetValue("K10", 0).ToString
            End If

            If Version = 10 Then
                If BereitsRegistriert = True Then
                    Registry2.SetValue("K10", "98521016543521", Microsoft.Win32.RegistryValueKind.String)
                End If

                k10 = Registry2.GetValue("K10", 0).ToString
                k10 = Mid(k10, 5, 1)
                Nx_1 = Registry2.GetValue("N10_1", 0).ToString
                If Nx_1 = 0 Then
                    Registry2.SetValue("N10_1", "1286451659782694", Microsoft.Win32.RegistryValueKind.String)
                    Registry2.SetValue("N10_2", "1286450985782694", Microsoft.Win32.RegistryValueKind.String)
                End If
                n1 = Registry2.GetValue("N10_1").ToString
                n1 = n1.Substring(6, 4)

                N10_2 = Registry2.GetValue("N10_2")
                If N10_2 = "1286451985782694" Then
                    trial = True
                End If
            End If
            ' This is the same two-character extraction as in the first pass, taken after the If
            ' regardless of Version.
            k10 = Mid(k10, 5, 2)

            ' "2" marks a Key that came from a fully completed second pass.
            preTrialCode = "2"

            ' The format is identical to the first pass, so callers can tell the two sources apart
            ' only by the last field.
            Key = k1 & "--##--" & k2 & "--##--" & k3 & "--##--" & k4 & "--##--" & k5 & "--##--" & k6 & "--##--" & k7 & "--##--" & k8 & "--##--" & k9 & "--##--" & k10 & "--##--" & n1 & "--##--" & trial & "--##--" & preTrialCode

        Catch
        End Try
        ' The result is the second pass's key if that pass finished, otherwise the first pass's
        ' key, otherwise Nothing.
        Return Key
    End Function
End Class
