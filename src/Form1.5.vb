' Prepares and runs the transfer of PLU and recipe records to a scale over SerialPort1, or probes
' a list of serial ports for one. The first Select, on writeandDelete, either checks that data is
' loaded or fills strWriterP and strWriterR with blank slot records for deletion. Checking loaded
' PLU data may include an export round trip to unit setting 1 and compacting strWriterP. The
' second Select, on choosePort, either sends the single record at countR and reports completion
' once countR passes strWriterMaxIndex, or opens the port at portListCount in PortNameList2 and
' writes a probe command. Neither counter is advanced here, so a run needs repeated calls with
' countR or portListCount moved between them, and each call reopens the port and restarts Timer1.
Imports System.Data.OleDb
Imports System.IO
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Exits early when it finds no data, when the plausibility check rejects the data while
    ''' sending, or when the saved port will not open. Otherwise it performs one step of the
    ''' transfer or the port search and returns.
    ''' </summary>
    Private Sub connectionRoutine()
        CheckedListBox1.Visible = False

        ' writeandDelete 0 checks and prepares the loaded data, and 1 overwrites the buffers with
        ' blank records when deleteStatus is set. Any other value skips both.
        Select Case writeandDelete
            Case 0
                '####### START OF TEST #######
                If allowTest = False Then
                    ' In Visual Basic a String compared with = Nothing is also True for "", so an
                    ' empty pufferFile counts as no file, just as a null one does.
                    If pufferFile = Nothing Then
                        ' For a settingLanguage other than 0, 1 or 2, no message is shown and no
                        ' Exit Sub runs, so the routine carries on past this check; the same holds
                        ' for every language switch below.
                        If settingLanguage = 0 Then
                            MsgBox("No data", MsgBoxStyle.Information, "COMPACT SCALE")
                            ' Re-enabling transferTest lets the user try again once a file has
                            ' been opened.
                            transferTest.Enabled = True
                            Exit Sub
                        ElseIf settingLanguage = 1 Then
                            MsgBox("Keine Daten", MsgBoxStyle.Information)
                            transferTest.Enabled = True
                            Exit Sub
                        ElseIf settingLanguage = 2 Then
                            MsgBox("Pas de données", MsgBoxStyle.Information, "BALANCE COMPACTE")
                            transferTest.Enabled = True
                            Exit Sub
                        End If
                    End If
                End If

                ' The check runs only while connectionTestStatus is True, which the completion,
                ' no-data and no-scale branches further down set back.
                If connectionTestStatus = True Then
                    WriterPlausibilityCheck()
                    ' A rejection (allowStatus) ends a send here, leaving the list of rejected
                    ' entries in view.
                    If allowStatus = True And choosePort = 0 Then Exit Sub
                End If
                '######## Umrechnung der Werte in kg ########

                If generalSendStatus = True Then
                    ' Unit conversion applies only to PLU data being sent; recipe data goes
                    ' straight to its own checks below.
                    If pufferFile = "\plu.csv" Then
                        ' The port search comes here before any SaveCsv has set folder.
                        folder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
                        ' The current unit settings are saved first, because the export below runs
                        ' with them overridden and they are put back afterwards.
                        kgOrlbPuffer = kgOrlb
                        unitsConvertPuffer = unitsConvert
                        ' With unitsConvert 1 these two assignments restore the values just saved,
                        ' so nothing changes.
                        If unitsConvert = 1 Then
                            kgOrlb = kgOrlbPuffer
                            unitsConvert = unitsConvertPuffer
                        ElseIf unitsConvert = 2 Then
                            unitsConvert = 1
                            kgOrlb = 2
                            allowHeader = False
                            ' The grid is written, without a header, to a temporary oriplu.csv
                            ' while kgOrlb holds the source setting 2 and unitsConvert is 1.
                            ' SaveCsv then runs under those same settings.
                            Export(dataGridTab1, folder + "\oriplu.csv", ";")
                            SaveCsv()
                            ' The temporary file is copied over folder + pufferFile, that is the
                            ' plu.csv in the documents folder, and then removed.
                            FileCopy(folder + "\oriplu.csv", folder + pufferFile)
                            System.IO.File.Delete(folder + "\oriplu.csv")

                            kgOrlb = kgOrlbPuffer
                            unitsConvert = unitsConvertPuffer


                            ' countArray is the next free slot during compaction, starting at slot
                            ' 1.
                            countArray = 1

                            ' Copies elements 0 to 101, so both arrays must hold at least 102
                            ' elements or Array.Copy throws.
                            Array.Copy(strWriterP, strWriterPPuffer, 102)

                            Dim u As Integer
                            ' Clears every record whose second semicolon-separated field is empty.
                            ' "<K080K003;;;;;;>" splits into "<K080K003", "", and further fields,
                            ' so field 1 has length 0 and slot 3 becomes Nothing.
                            For u = 1 To 100
                                Try
                                    strWriterLength = strWriterPPuffer(u)
                                    strWriterLengthPuffer = strWriterLength.Split(";")
                                    strWriterLength = strWriterLengthPuffer(1)
                                    strWriterLength = strWriterLength.Length

                                    If strWriterLength = 0 Then
                                        Array.Clear(strWriterPPuffer, u, 1)
                                    End If
                                Catch ex As Exception
                                    ' A Nothing entry, or one without a semicolon, throws. Setting
                                    ' the counter to 100 ends the loop after this pass, so later
                                    ' slots are not examined.
                                    u = 100
                                End Try
                            Next

                            Dim v As Integer
                            ' Empties slots 1 to 100 so that no stale record stays past the new
                            ' end of the list; slot 0 is left as it was.
                            For v = 1 To 100
                                Array.Clear(strWriterP, v, 1)
                            Next

                            ' Moves surviving records into consecutive slots from 1. With records
                            ' in slots 1, 2 and 4 and slot 3 cleared, they land in 1, 2 and 3 and
                            ' strWriterMaxIndex becomes 3. A cleared slot is Nothing, which <>
                            ' treats as equal to "", so it is skipped.
                            Dim s As Integer
                            For s = 1 To 100
                                If strWriterPPuffer(s) <> "" Then
                                    strWriterMaxIndex = countArray
                                    strWriterP(countArray) = strWriterPPuffer(s)
                                    countArray = countArray + 1
                                End If
                            Next

                            ' The header flag is restored only after Export has run with it False.
                            allowHeader = True
                        ElseIf unitsConvert = 3 Then
                            ' Same round trip as the setting 2 branch, with kgOrlb set to 3 for
                            ' the export.
                            unitsConvert = 1
                            kgOrlb = 3
                            allowHeader = False
                            Export(dataGridTab1, folder + "\oriplu.csv", ";")
                            SaveCsv()
                            FileCopy(folder + "\oriplu.csv", folder + pufferFile)
                            System.IO.File.Delete(folder + "\oriplu.csv")

                            kgOrlb = kgOrlbPuffer
                            unitsConvert = unitsConvertPuffer

                            countArray = 1

                            ' As above, both arrays need at least 102 elements. The loops below
                            ' drop records with an empty second field and close the gaps.
                            Array.Copy(strWriterP, strWriterPPuffer, 102)

                            Dim m As Integer
                            For m = 1 To 100
                                Try
                                    strWriterLength = strWriterPPuffer(m)
                                    strWriterLengthPuffer = strWriterLength.Split(";")
                                    strWriterLength = strWriterLengthPuffer(1)
                                    strWriterLength = strWriterLength.Length

                                    If strWriterLength = 0 Then
                                        Array.Clear(strWriterPPuffer, m, 1)
                                    End If
                                Catch ex As Exception
                                    ' Stops the scan at the first entry that cannot be split into
                                    ' two fields.
                                    m = 100
                                End Try
                            Next

                            Dim n As Integer
                            For n = 1 To 100
                                Array.Clear(strWriterP, n, 1)
                            Next

                            Dim r As Integer
                            For r = 1 To 100
                                If strWriterPPuffer(r) <> "" Then
                                    strWriterMaxIndex = countArray
                                    strWriterP(countArray) = strWriterPPuffer(r)
                                    countArray = countArray + 1
                                End If
                            Next
                            allowHeader = True
                        End If
                    End If
                End If

                '######## Test ob globale Werte kg1 (kg oder lb) verfügbar sind
                If pufferFile = "\plu.csv" Then
                    ' Slot 1 is Nothing when no PLU data was loaded or when compaction left no
                    ' record, so the send is refused. Unlike the first check, transferTest is not
                    ' re-enabled here.
                    If strWriterP(1) Is Nothing Then
                        If settingLanguage = 0 Then
                            MsgBox("No data", MsgBoxStyle.Information, "COMPACT SCALE")
                            Exit Sub
                        ElseIf settingLanguage = 1 Then
                            MsgBox("Keine Daten", MsgBoxStyle.Information)
                            Exit Sub
                        ElseIf settingLanguage = 2 Then
                            MsgBox("Pas de données", MsgBoxStyle.Information, "BALANCE COMPACTE")
                            Exit Sub
                        End If
                    End If
                End If

                ' Recipe data gets the plausibility check on every send, not only while
                ' connectionTestStatus is True. A rejection with choosePort 0 stops the send, as
                ' it does for PLU data.
                If pufferFile = "\rezept.csv" Then
                    WriterPlausibilityCheck()
                    If allowStatus = True And choosePort = 0 Then Exit Sub
                    ' An empty first recipe slot means there is nothing to send, and dataWriter is
                    ' disabled instead of transferTest being re-enabled.
                    If strWriterR(1) Is Nothing Then
                        If settingLanguage = 0 Then
                            MsgBox("No data", MsgBoxStyle.Information, "COMPACT SCALE")
                            dataWriter.Enabled = False
                            Exit Sub
                        ElseIf settingLanguage = 1 Then
                            MsgBox("Keine Daten", MsgBoxStyle.Information)
                            dataWriter.Enabled = False
                            Exit Sub
                        ElseIf settingLanguage = 2 Then
                            MsgBox("Pas de données", MsgBoxStyle.Information, "BALANCE COMPACTE")
                            dataWriter.Enabled = False
                            Exit Sub
                        End If
                    End If
                End If

                '####### END OF PRELIMINARY TEST #######

            Case 1

                ' Deletion replaces the loaded contents of these arrays with blank records for
                ' every slot, and those records are then sent by the normal record loop.
                If deleteStatus = True Then
                    If plu = True Then
                        Dim c As Integer
                        ' Clears slots 0 to 100, so strWriterP needs at least 101 elements.
                        For c = 0 To 100
                            Array.Clear(strWriterP, c, 1)
                        Next
                        Dim Ende, Start As String
                        Ende = ";;;;;;>"
                        Start = "<K080K"

                        Dim Index As String
                        Dim i As Integer
                        For i = 1 To 100
                            ' Builds the three-digit slot number: i = 7 gives "007", so slot 7
                            ' becomes "<K080K007;;;;;;>".
                            Index = Format(i, "000")
                            strWriterP(i) = Start & Index & Ende
                        Next

                        ' All 100 PLU slots are sent, so the run completes on the call where
                        ' countR is 101.
                        strWriterMaxIndex = 100
                    End If
                    ' If plu and recipe are both True, both buffers are filled and
                    ' strWriterMaxIndex ends at 20, set by this later block.
                    If recipe = True Then
                        Dim c As Integer
                        For c = 0 To 20
                            Array.Clear(strWriterR, c, 1)
                        Next
                        Dim Ende, Start As String
                        ' A blank recipe record has two empty fields followed by twelve fields of
                        ' 255, for example "<K081K003;;255;…;255>" for slot 3.
                        Ende = ";;255;255;255;255;255;255;255;255;255;255;255;255>"
                        Start = "<K081K"

                        Dim Index As String
                        Dim i As Integer
                        For i = 1 To 20
                            Index = Format(i, "000")
                            strWriterR(i) = Start & Index & Ende
                        Next

                        ' Clearing covers slots 0 to 20, so strWriterR needs at least 21 elements.
                        strWriterMaxIndex = 20
                    End If
                End If

        End Select

        ' The grid stays read-only during a transfer or search. The completion, no-data and
        ' no-scale branches below set it back to False.
        DataGridView1.ReadOnly = True
        GroupBox1.Visible = False
        deleteData.Visible = False

        ' choosePort 0 sends records to the saved port, 2 tests candidate ports one at a time, and
        ' 1 does nothing in this routine.
        Select Case choosePort
            Case 0
                treatStatus = 1
                ' The port is closed first because SerialPort refuses a new PortName while it is
                ' open. As a result, each call reopens the port before sending its record.
                If SerialPort1.IsOpen = True Then
                    SerialPort1.Close()
                End If

                SerialPort1.PortName = SavePort
                SerialPort1.BaudRate = 9600
                If SerialPort1.IsOpen = False Then
                    Try
                        SerialPort1.Open()
                    Catch ex As Exception
                        ' If the saved port cannot be opened, the send stops with dataWriter
                        ' disabled. The other buttons stay as they were because they are only
                        ' disabled further down.
                        If settingLanguage = 0 Then
                            MsgBox("Interface not available", MsgBoxStyle.Information, "COMPACT SCALE")
                            dataWriter.Enabled = False
                        ElseIf settingLanguage = 1 Then
                            MsgBox("Schnittstelle nicht verfügbar", MsgBoxStyle.Information)
                            dataWriter.Enabled = False
                        ElseIf settingLanguage = 2 Then
                            MsgBox("Interface non disponible", MsgBoxStyle.Information, "BALANCE COMPACTE")
                            dataWriter.Enabled = False
                        End If
                        Exit Sub
                    End Try
                End If
                ' Timer1 runs at one-second intervals while sending, compared with 300 ms during
                ' the port search.
                Timer1.Interval = 1000
                Timer1.Start()
                pluOpen.Enabled = False
                rezeptOpen.Enabled = False
                dataWriter.Enabled = False
                transferTest.Enabled = False
                McomportSearch.Enabled = False
                AcomportSearch.Enabled = False
                ProgressBar1.Visible = True
                Label1.Visible = True
                ' deleteStatus only chooses the label wording; real and blank records go through
                ' the same send path.
                If deleteStatus = False Then
                    If settingLanguage = 0 Then
                        Label1.Text = "Broadcast Data......."
                    ElseIf settingLanguage = 1 Then
                        Label1.Text = "Daten übertragen......."
                    ElseIf settingLanguage = 2 Then
                        Label1.Text = "Données transférées......"
                    End If
                Else
                    If settingLanguage = 0 Then
                        Label1.Text = "Delete data......."
                    ElseIf settingLanguage = 1 Then
                        Label1.Text = "Daten löschen......."
                    ElseIf settingLanguage = 2 Then
                        Label1.Text = "Effacer les données......"
                    End If

                End If

                If pluOrReceipeStatus = 0 Then
                    ' Completion test: with strWriterMaxIndex 100, the run ends on the call where
                    ' countR is 101, after records 1 to 100 went out on earlier calls.
                    If countR = strWriterMaxIndex + 1 Then
                        ProgressBar1.Value = 100
                        ProgressBar1.Visible = False
                        Label1.Visible = False

                        ' The bar is reset after being hidden so that the next run starts from
                        ' zero.
                        ProgressBar1.Value = 0
                        Try
                            ' The port that completed the transfer is stored in the ComPort
                            ' setting. An exception in this Try skips the remaining messages but
                            ' not the button re-enabling that follows the empty Catch.
                            SaveSetting("Fensavel", "Save Status", "ComPort", SavePort)
                            If settingLanguage = 0 Then
                                connectionTestStatus = True
                                generalSendStatus = False
                                If deleteStatus = False Then
                                    Timer1.Stop()
                                    MsgBox("Writing of PLU file completed", MsgBoxStyle.Information, "COMPACT SCALE")
                                    transferTest.Enabled = False
                                    DataGridView1.ReadOnly = False
                                Else
                                    Timer1.Stop()
                                    MsgBox("Deleting PLU was successful", MsgBoxStyle.Information, "COMPACT SCALE")
                                    writeandDelete = 0
                                    deleteStatus = False
                                    transferTest.Enabled = False
                                    DataGridView1.ReadOnly = False
                                End If
                            ElseIf settingLanguage = 1 Then
                                connectionTestStatus = True
                                generalSendStatus = False
                                If deleteStatus = False Then
                                    Timer1.Stop()
                                    MsgBox("Die PLU Datei wurde erfolgreich geschrieben", MsgBoxStyle.Information)
                                    transferTest.Enabled = False
                                    DataGridView1.ReadOnly = False
                                Else
                                    Timer1.Stop()
                                    MsgBox("PLU Löschen war erfolgreich", MsgBoxStyle.Information)
                                    writeandDelete = 0
                                    deleteStatus = False
                                    transferTest.Enabled = False
                                    DataGridView1.ReadOnly = False
                                End If
                            ElseIf settingLanguage = 2 Then
                                connectionTestStatus = True
                                generalSendStatus = False
                                If deleteStatus = False Then
                                    Timer1.Stop()
                                    MsgBox("Création du fichier PLU accomplie", MsgBoxStyle.Information, "BALANCE COMPACTE")
                                    transferTest.Enabled = False
                                    DataGridView1.ReadOnly = False
                                Else
                                    Timer1.Stop()
                                    MsgBox("Suppression du code PLU accomplie", MsgBoxStyle.Information, "BALANCE COMPACTE")
                                    writeandDelete = 0
                                    deleteStatus = False
                                    transferTest.Enabled = False
                                    DataGridView1.ReadOnly = False
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                        pluOpen.Enabled = True
                        rezeptOpen.Enabled = True
                        dataWriter.Enabled = True
                        McomportSearch.Enabled = True
                        AcomportSearch.Enabled = True
                        ' Disabling Timer1 also covers a settingLanguage outside 0 to 2, where
                        ' none of the Timer1.Stop calls above was reached.
                        Timer1.Enabled = False
                        dataWriter.Enabled = True

                        Exit Select
                    End If
                    ' strWriterMaxIndex 0 means no record was counted, so nothing is sent, the
                    ' status flags are reset and the user is asked to open a file.
                    If strWriterMaxIndex = 0 Then
                        If settingLanguage = 0 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("First open PLU file", MsgBoxStyle.Exclamation, "COMPACT SCALE")
                            transferTest.Enabled = False
                            DataGridView1.ReadOnly = False
                            Exit Select
                        ElseIf settingLanguage = 1 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("Sie müssen zuerst die PLU Datei öffnen", MsgBoxStyle.Exclamation)
                            transferTest.Enabled = False
                            DataGridView1.ReadOnly = False
                            Exit Select
                        ElseIf settingLanguage = 2 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("Vous devez d'abord ouvrir le fichier PLU", MsgBoxStyle.Exclamation, "BALANCE COMPACTE")
                            transferTest.Enabled = False
                            DataGridView1.ReadOnly = False
                            Exit Select
                        End If
                    Else
                        Try
                            ' Progress uses floating division before being stored in the Integer
                            ' Value: countR 1 of 3 gives 33.33, stored as 33. A value outside 0 to
                            ' 100 throws before TryComWrite, so that record is not written on this
                            ' call.
                            ProgressBar1.Value = (countR / (strWriterMaxIndex) * 100)
                            TryComWrite(strWriterP(countR))
                        Catch ex As Exception
                        End Try
                    End If

                End If

                ' This is a separate If rather than ElseIf. The PLU block leaves
                ' pluOrReceipeStatus unchanged, so only one of the two blocks acts on a given
                ' call.
                If pluOrReceipeStatus = 1 Then
                    If countR = strWriterMaxIndex + 1 Then
                        ProgressBar1.Value = 100
                        ProgressBar1.Visible = False
                        Label1.Text = False
                        ProgressBar1.Value = 0
                        ' Recipe completion mirrors the PLU case: it stores the port, resets the
                        ' status flags, and clears writeandDelete and deleteStatus after a delete.
                        SaveSetting("Fensavel", "Save Status", "ComPort", SavePort)
                        If settingLanguage = 0 Then
                            Label1.Visible = False
                            connectionTestStatus = True
                            generalSendStatus = False
                            If deleteStatus = False Then
                                Timer1.Stop()
                                MsgBox("Writing of recipe successful", MsgBoxStyle.Information, "COMPACT SCALE")
                                transferTest.Enabled = False
                                DataGridView1.ReadOnly = False
                            Else
                                Timer1.Stop()
                                MsgBox("Deleting recipe was successful", MsgBoxStyle.Information, "COMPACT SCALE")
                                writeandDelete = 0
                                deleteStatus = False
                                transferTest.Enabled = False
                                DataGridView1.ReadOnly = False
                            End If
                        ElseIf settingLanguage = 1 Then
                            Label1.Visible = False
                            connectionTestStatus = True
                            generalSendStatus = False
                            If deleteStatus = False Then
                                Timer1.Stop()
                                MsgBox("Das Rezept wurde erfolgreich geschrieben", MsgBoxStyle.Information)
                                transferTest.Enabled = False
                                DataGridView1.ReadOnly = False
                            Else
                                Timer1.Stop()
                                MsgBox("Rezept Löschen war erfolgreich", MsgBoxStyle.Information)
                                writeandDelete = 0
                                deleteStatus = False
                                transferTest.Enabled = False
                                DataGridView1.ReadOnly = False
                            End If
                        ElseIf settingLanguage = 2 Then
                            Label1.Visible = False
                            connectionTestStatus = True
                            generalSendStatus = False
                            If deleteStatus = False Then
                                Timer1.Stop()
                                MsgBox("Création de la recette accomplie", MsgBoxStyle.Information, "BALANCE COMPACTE")
                                transferTest.Enabled = False
                                DataGridView1.ReadOnly = False
                            Else
                                Timer1.Stop()
                                MsgBox("Suppression de la recette accomplie", MsgBoxStyle.Information, "BALANCE COMPACTE")
                                writeandDelete = 0
                                deleteStatus = False
                                transferTest.Enabled = False
                                DataGridView1.ReadOnly = False
                            End If
                        End If
                        pluOpen.Enabled = True
                        rezeptOpen.Enabled = True
                        dataWriter.Enabled = True
                        McomportSearch.Enabled = True
                        AcomportSearch.Enabled = True
                        Timer1.Enabled = False
                        dataWriter.Enabled = True
                        DataGridView1.ReadOnly = False
                        Exit Select
                    End If

                    ' Same no-data guard as for PLU: nothing is written and the flags are reset.
                    If strWriterMaxIndex = 0 Then
                        If settingLanguage = 0 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("First open recipe file", MsgBoxStyle.Exclamation, "COMPACT SCALE")
                            transferTest.Enabled = False
                            DataGridView1.ReadOnly = False
                            Exit Select
                        ElseIf settingLanguage = 1 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("Sie müssen zuerst die Rezept Datei öffnen", MsgBoxStyle.Exclamation)
                            transferTest.Enabled = False
                            DataGridView1.ReadOnly = False
                            Exit Select
                        ElseIf settingLanguage = 2 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("Vous devez d'abord ouvrir le fichier recette", MsgBoxStyle.Exclamation, "BALANCE COMPACTE")
                            transferTest.Enabled = False
                            DataGridView1.ReadOnly = False
                            Exit Select
                        End If
                    Else
                        Try
                            ' Same progress calculation as for PLU: countR 5 of 20 gives 25.
                            ProgressBar1.Value = (countR / (strWriterMaxIndex) * 100)
                            TryComWrite(strWriterR(countR))
                        Catch ex As Exception
                        End Try
                    End If
                Else
                End If
            ' choosePort 1 has no action in this routine.
            Case 1

            Case 2

                treatStatus = 0

                pluOpen.Enabled = False
                rezeptOpen.Enabled = False
                dataWriter.Enabled = False
                transferTest.Enabled = False
                McomportSearch.Enabled = False
                AcomportSearch.Enabled = False

                ProgressBar1.Visible = True
                Label1.Visible = True

                Try
                    ' Shows progress through the port list: portListCount 1 with portIndex 4 gives
                    ' 25. A portIndex of 0 makes the division infinite or NaN, and the conversion
                    ' error that follows is ignored.
                    ProgressBar1.Value = portListCount / portIndex * 100
                Catch ex As Exception

                End Try

                If settingLanguage = 0 Then
                    Label1.Text = "Test connection........"
                ElseIf settingLanguage = 1 Then
                    Label1.Text = "Verbindungstest........"
                ElseIf settingLanguage = 2 Then
                    Label1.Text = "Tester la connexion......"
                End If

                Dim TestImpuls As String
                ' The probe is written to each candidate port; any reply is not read in this
                ' routine.
                TestImpuls = "<K015K>"

                ' The previous candidate is closed before PortName changes, because SerialPort
                ' refuses a new name while the port is open.
                If SerialPort1.IsOpen = True Then
                    SerialPort1.Close()
                End If

                ' Every candidate has been tried once portListCount passes portIndex: with
                ' portIndex 3, the call with portListCount 4 ends the search.
                If portListCount > portIndex Then
                    ' ReceivedData is cleared so that no earlier reply is left over after a failed
                    ' search.
                    ReceivedData = ""
                    ProgressBar1.Visible = False
                    Label1.Visible = False
                    Timer1.Enabled = False
                    transferTest.Enabled = True
                    If settingLanguage = 0 Then
                        connectionTestStatus = True
                        generalSendStatus = False
                        MsgBox("No scale", MsgBoxStyle.Critical, "COMPACT SCALE")
                        DataGridView1.ReadOnly = False
                    ElseIf settingLanguage = 1 Then
                        connectionTestStatus = True
                        generalSendStatus = False
                        MsgBox("Keine Waage angeschlossen", MsgBoxStyle.Critical)
                        DataGridView1.ReadOnly = False
                    ElseIf settingLanguage = 2 Then
                        connectionTestStatus = True
                        generalSendStatus = False
                        MsgBox("Pas de balance connectée", MsgBoxStyle.Critical, "BALANCE COMPACTE")
                        DataGridView1.ReadOnly = False
                    End If
                    ' After a failed search the file buttons and both search buttons come back,
                    ' while dataWriter and transferTest end up disabled.
                    pluOpen.Enabled = True
                    rezeptOpen.Enabled = True
                    dataWriter.Enabled = False
                    transferTest.Enabled = False
                    McomportSearch.Enabled = True
                    AcomportSearch.Enabled = True

                    Exit Select
                End If

                ' An index past the end of PortNameList2, or a name SerialPort rejects, is ignored
                ' and the previous PortName stays in place.
                Try
                    SerialPort1.PortName = PortNameList2(portListCount)
                    SerialPort1.BaudRate = 9600
                Catch ex As Exception

                End Try

                ' Open failures are ignored, so the probe below is still passed to TryComWrite
                ' even if this port did not open.
                If SerialPort1.IsOpen = False Then
                    Try
                        SerialPort1.Open()
                    Catch ex As Exception
                    End Try
                End If

                ' Timer1 is restarted at 300 ms for each candidate port.
                Timer1.Interval = 300
                Timer1.Start()
                ProgressBar1.Visible = True

                TryComWrite(TestImpuls)

        End Select
    End Sub
End Class
