' Form1 handlers that save the grid to a semicolon-separated file, set up an empty 20-row recipe
' grid, apply the unit and edition picked on a setup screen, and check the grid before its rows
' are taken over for sending. pufferFile selects the mode: "\rezept.csv" means recipes (columns 1
' to 13), and any other value means PLU data (columns 1 to 6). WriterPlausibilityCheck first calls
' plausibilityCheck, which empties rejected cells and records their values in deleteDataArrayRec
' or deleteDataArrayPlu. It then writes those values into the deleteData list. Only when nothing
' was rejected does it call SaveCsv, set generalSendStatus and rebuild strWriterR or strWriterP
' without gaps; otherwise it clears the reject arrays and shows the list with a message.
Imports System.IO
Imports System.IO.Ports
Imports System.IO.File
Imports System.Runtime.Serialization.Formatters.Binary
Imports System
Imports System.ComponentModel
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub SpeichernToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SpeichernToolStripMenuItem.Click
        'Speichern unter:
        If saveCsvStatus = True Then
            SaveCsv()
            lastsaveCsvStatus = saveCsvStatus
            saveCsvStatus = False
        ElseIf lastsaveCsvStatus = True Then
            SaveCsv()
        End If

        ' Only the name part of the last path is offered. When strFile1 is Nothing, as right after
        ' a recipe grid is created, Path.GetFileName returns Nothing and the dialog opens without
        ' a name.
        SaveFileDialog1.FileName = System.IO.Path.GetFileName(strFile1)

        ' The export itself runs in the FileOk handler, which fires only when the user confirms.
        ' Cancel keeps strFile1 and the prompt on close as they were.
        If SaveFileDialog1.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        ' By this point FileOk has already written the file, so strFile1 and SaveYesNo are updated
        ' to match the file just exported.
        strFile1 = SaveFileDialog1.FileName
        SaveYesNo = False
    End Sub

    Private Sub SaveFileDialog1_FileOk(sender As Object, e As CancelEventArgs) Handles SaveFileDialog1.FileOk
        ' Writes dataGridTab1 to the chosen path with ";" between fields. This runs while the
        ' dialog is still open, before ShowDialog returns.
        Export(dataGridTab1, SaveFileDialog1.FileName, ";")
    End Sub

    Private Sub RezepterstellenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RezepterstellenToolStripMenuItem.Click
        Dim counterCol As Integer
        Dim counterRow As Integer

        ' This value switches plausibilityCheck and WriterPlausibilityCheck into recipe mode; any
        ' other value is handled as PLU data.
        pufferFile = "\rezept.csv"
        autoSave.Enabled = True
        SpeichernToolStripMenuItem.Enabled = True
        dataWriter.Enabled = True

        ' Cleared so the next Save offers no file name and the export goes to a newly chosen path.
        strFile1 = Nothing
        pluOrReceipeStatus = 1
        ' The 14 columns hold the recipe number, the designation and K1 to K12. In recipe mode
        ' plausibilityCheck reads columns 1 to 13, so the count must stay at least 14.
        DataGridView1.ColumnCount = 14
        DataGridView1.RowCount = 20

        ' Makes the next Save call SaveCsv before showing the dialog.
        saveCsvStatus = True

        DataGridView1.Rows(0).ReadOnly = False
        DataGridView1.CurrentCell = DataGridView1(0, 0)
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        'Gitter mit Zahlen füllen:
        For counterCol = 0 To 13
            For counterRow = 0 To 19
                DataGridView1.Rows(counterRow).Cells(counterCol).Value = ""
            Next
        Next
        For counterRow = 0 To 19
            ' Column 0 gets a fixed three-digit recipe number, e.g. row 0 gets "001" and row 19
            ' gets "020". plausibilityCheck never reads this column.
            DataGridView1.Rows(counterRow).Cells(0).Value = Format(counterRow + 1, "000")
            DataGridView1.Rows(counterRow).Cells(0).Style.BackColor = Color.LemonChiffon
            DataGridView1.Rows(counterRow).Cells(0).Style.ForeColor = Color.Black
            DataGridView1.Rows(counterRow).Cells(1).Style.BackColor = Color.LightYellow
            DataGridView1.Rows(counterRow).Cells(1).Style.ForeColor = Color.Black

        Next
        DataGridView1.DefaultCellStyle.Font = New Font("Arial", 12, FontStyle.Bold)
        DataGridView1.DefaultCellStyle.ForeColor = Color.Black
        DataGridView1.DefaultCellStyle.BackColor = Color.Ivory
        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.LightGray
        DataGridView1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.EnableHeadersVisualStyles = False
        DataGridView1.ColumnHeadersDefaultCellStyle.Font = New Font("Arial", 14, FontStyle.Bold)
        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.Gainsboro
        DataGridView1.ColumnHeadersDefaultCellStyle.ForeColor = Color.Black
        'Grid Überschriften titel
        If settingLanguage = 0 Then 'English
            DataGridView1.Columns(0).HeaderText = "Recipe number"
            DataGridView1.Columns(1).HeaderText = "Designation"
            DataGridView1.Columns(2).HeaderText = "K1"
            DataGridView1.Columns(3).HeaderText = "K2"
            DataGridView1.Columns(4).HeaderText = "K3"
            DataGridView1.Columns(5).HeaderText = "K4"
            DataGridView1.Columns(6).HeaderText = "K5"
            DataGridView1.Columns(7).HeaderText = "K6"
            DataGridView1.Columns(8).HeaderText = "K7"
            DataGridView1.Columns(9).HeaderText = "K8"
            DataGridView1.Columns(10).HeaderText = "K9"
            DataGridView1.Columns(11).HeaderText = "K10"
            DataGridView1.Columns(12).HeaderText = "K11"
            DataGridView1.Columns(13).HeaderText = "K12"

        ElseIf settingLanguage = 1 Then 'Deutsch
            DataGridView1.Columns(0).HeaderText = "Rezept Nummer"
            DataGridView1.Columns(1).HeaderText = "Bezeichnung"
            DataGridView1.Columns(2).HeaderText = "K1"
            DataGridView1.Columns(3).HeaderText = "K2"
            DataGridView1.Columns(4).HeaderText = "K3"
            DataGridView1.Columns(5).HeaderText = "K4"
            DataGridView1.Columns(6).HeaderText = "K5"
            DataGridView1.Columns(7).HeaderText = "K6"
            DataGridView1.Columns(8).HeaderText = "K7"
            DataGridView1.Columns(9).HeaderText = "K8"
            DataGridView1.Columns(10).HeaderText = "K9"
            DataGridView1.Columns(11).HeaderText = "K10"
            DataGridView1.Columns(12).HeaderText = "K11"
            DataGridView1.Columns(13).HeaderText = "K12"

        ElseIf settingLanguage = 2 Then 'Français
            DataGridView1.Columns(0).HeaderText = "Numéro de recette"
            DataGridView1.Columns(1).HeaderText = "Désignation"
            DataGridView1.Columns(2).HeaderText = "K1"
            DataGridView1.Columns(3).HeaderText = "K2"
            DataGridView1.Columns(4).HeaderText = "K3"
            DataGridView1.Columns(5).HeaderText = "K4"
            DataGridView1.Columns(6).HeaderText = "K5"
            DataGridView1.Columns(7).HeaderText = "K6"
            DataGridView1.Columns(8).HeaderText = "K7"
            DataGridView1.Columns(9).HeaderText = "K8"
            DataGridView1.Columns(10).HeaderText = "K9"
            DataGridView1.Columns(11).HeaderText = "K10"
            DataGridView1.Columns(12).HeaderText = "K11"
            DataGridView1.Columns(13).HeaderText = "K12"
        End If

        DataGridView1.AutoResizeColumns()
        ' Set after the numbers are written, so the recipe numbers in column 0 cannot be edited by
        ' the user.
        DataGridView1.Columns(0).ReadOnly = True
        pluOrReceipeStatus = 1

    End Sub

    Private Sub symbolActivate(ByVal activateStatus As Integer)
        ' 1 shows only the unit choice in GroupBox2 and hides the menus, the grid and the reject
        ' list. 2 restores the menus and grid and hides the setup groups and Button2. Any other
        ' value changes nothing. Mode 2 does not show GroupBox1 or deleteData again;
        ' WriterPlausibilityCheck shows them when it finds rejects.
        If activateStatus = 1 Then 'User settings OK-Press
            file.Visible = False
            edit.Visible = False
            connection.Visible = False
            help.Visible = False
            DataGridView1.Visible = False
            GroupBox1.Visible = False
            deleteData.Visible = False
            GroupBox2.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
            RadioButton3.Visible = True
        ElseIf activateStatus = 2 Then ' Work with Form1
            file.Visible = True
            edit.Visible = True
            connection.Visible = True
            help.Visible = True
            DataGridView1.Visible = True
            GroupBox3.Visible = False
            RadioButton4.Visible = False
            RadioButton5.Visible = False
            GroupBox2.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton3.Visible = False
            Button2.Visible = False
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' unitsConvert and kgOrlb always get the same value, 1 to 3 for RadioButton1 to
        ' RadioButton3. With none of them checked, both keep their earlier value.
        If RadioButton1.Checked = True Then
            unitsConvert = 1 '1 = Kg; 2= lb
            kgOrlb = 1
        ElseIf RadioButton2.Checked = True Then
            unitsConvert = 2 '1 = Kg; 2= lb
            kgOrlb = 2
        ElseIf RadioButton3.Checked = True Then
            unitsConvert = 3 '1 = mg; 2= lb
            kgOrlb = 3
        End If
        'titel of width hight
        If settingLanguage = 0 Then
            If RadioButton4.Checked = True Then
                Me.Text = "COMPACT SCALE STANDARD"
                rezeptOpen.Enabled = False
                rezeptOpen.Visible = False
                deleteRecipe.Enabled = False
                deleteRecipe.Visible = False
                RezepterstellenToolStripMenuItem.Enabled = False
                RezepterstellenToolStripMenuItem.Visible = False
            Else
                Me.Text = "COMPACT SCALE PROFESSIONAL"
            End If
        ElseIf settingLanguage = 1 Then
            If RadioButton4.Checked = True Then
                Me.Text = "KOMPAKTWAAGE STANDARD"
                rezeptOpen.Enabled = False
                rezeptOpen.Visible = False
                deleteRecipe.Enabled = False
                deleteRecipe.Visible = False
                RezepterstellenToolStripMenuItem.Enabled = False
                RezepterstellenToolStripMenuItem.Visible = False
            Else
                Me.Text = "KOMPAKTWAAGE PROFESSIONAL"
            End If
        ElseIf settingLanguage = 2 Then
            If RadioButton4.Checked = True Then
                Me.Text = "BALANCE COMPACTE STANDARD"
                rezeptOpen.Enabled = False
                rezeptOpen.Visible = False
                deleteRecipe.Enabled = False
                deleteRecipe.Visible = False
                RezepterstellenToolStripMenuItem.Enabled = False
                RezepterstellenToolStripMenuItem.Visible = False
            Else
                Me.Text = "BALANCE COMPACTE PROFESSIONAL"
            End If

        End If

        ' Switches to the working screen and fixes the form size only after the choices above have
        ' been applied.
        symbolActivate(2)
        Me.Size = New Size(1000, 600)
    End Sub

    Private Sub WriterPlausibilityCheck()
        ' deleteDataArray1 holds one report line per recipe row (indices 0 to 21) and
        ' deleteDataArray2 one per PLU row (0 to 102). Both are local, so every call starts with
        ' empty lines.
        Dim deleteDataArray1(21) As String
        Dim deleteDataArray2(102) As String
        Dim dataRowStr As String
        Dim dataRowPlu As String
        Dim counterRec As Integer
        Dim dataMessage As String
        Dim returnMessageStatus As Boolean
        Dim counterPlausibil As Integer
        Dim Index As Integer
        Dim counterGrid As Integer
        Dim counterRow As Integer
        Dim counterCol As Integer
        Dim counterPlu As Integer
        Dim counterRowPlu As Integer
        Dim counterColPlu As Integer
        Dim counterReset1 As Integer
        Dim counterReset2 As Integer
        Dim counterReset3 As Integer


        ' Programm Speicher löschen
        dataMessage = ""
        dataRowStr = ""
        dataRowPlu = ""
        returnMessageStatus = False ' Ob eine Message ausgegeben werden muss
        generalSendStatus = False
        ' countArray is the next index written when strWriterR or strWriterP is rebuilt; starting
        ' at 1 leaves index 0 untouched.
        countArray = 1 ' Anzahl array Einträge feststellen

        ' The reject list is rebuilt from scratch on every check.
        deleteData.Items.Clear()
        'Plausibilitäts Abfragen, ob im richtigen Format:
        If pufferFile = "\rezept.csv" Then
            ' counterPlausibil serves twice: as the last row index reported, and as a countdown
            ' that reaches -1 only when all 21 report lines (0 to 20) are empty.
            counterPlausibil = 20 'Maximum bei Rezepten = 20
            allowStatus = False
            plausibilityCheck()

            If settingLanguage = 0 Then 'English
                For Index = 0 To counterPlausibil
                    ' Only columns 1 to 12 are reported. The first hit in a row starts its line
                    ' with the row number, and later hits are appended after " | ". Example: row
                    ' index 2 with designation "a;b" and column 4 holding "x" gives "Row 3 =>
                    ' Designation = a;b | K4 = x".
                    For counterGrid = 1 To 12
                        If deleteDataArrayRec(Index, counterGrid) <> "" Then
                            If counterGrid > 1 Then
                                dataMessage = "K" & counterGrid & " = " & deleteDataArrayRec(Index, counterGrid)
                            ElseIf counterGrid = 1 Then
                                dataMessage = "Designation = " & deleteDataArrayRec(Index, counterGrid)
                            End If
                            If returnMessageStatus = True Then
                                deleteDataArray1(Index) = deleteDataArray1(Index) & " | " & dataMessage
                            End If
                            If returnMessageStatus = False Then
                                deleteDataArray1(Index) = "Row " & Index + 1 & " => " & deleteDataArray1(Index) & dataMessage
                                returnMessageStatus = True
                            End If
                        End If
                    Next
                    ' Reset so the next row starts a new line.
                    returnMessageStatus = False
                Next
            ElseIf settingLanguage = 1 Then 'German
                For Index = 0 To counterPlausibil
                    For counterGrid = 1 To 12
                        If deleteDataArrayRec(Index, counterGrid) <> "" Then
                            If counterGrid > 1 Then
                                dataMessage = "K" & counterGrid & " = " & deleteDataArrayRec(Index, counterGrid)
                            ElseIf counterGrid = 1 Then
                                dataMessage = "Bezeichung = " & deleteDataArrayRec(Index, counterGrid)
                            End If
                            If returnMessageStatus = True Then
                                deleteDataArray1(Index) = deleteDataArray1(Index) & " | " & dataMessage
                            End If
                            If returnMessageStatus = False Then
                                deleteDataArray1(Index) = "Zeile " & Index + 1 & " => " & deleteDataArray1(Index) & dataMessage
                                returnMessageStatus = True
                            End If
                        End If
                    Next
                    returnMessageStatus = False
                Next
            ElseIf settingLanguage = 2 Then 'French
                For Index = 0 To counterPlausibil
                    For counterGrid = 1 To 12
                        If deleteDataArrayRec(Index, counterGrid) <> "" Then
                            If counterGrid > 1 Then
                                dataMessage = "K" & counterGrid & " = " & deleteDataArrayRec(Index, counterGrid)
                            ElseIf counterGrid = 1 Then
                                dataMessage = "Désignation = " & deleteDataArrayRec(Index, counterGrid)
                            End If
                            If returnMessageStatus = True Then
                                deleteDataArray1(Index) = deleteDataArray1(Index) & " | " & dataMessage
                            End If
                            If returnMessageStatus = False Then
                                deleteDataArray1(Index) = "Ligne " & Index + 1 & " => " & deleteDataArray1(Index) & dataMessage
                                returnMessageStatus = True
                            End If
                        End If
                    Next
                    returnMessageStatus = False
                Next
            End If
            ' Only rows with at least one reject appear in the list, in row order.
            For counterRec = 0 To 20
                If deleteDataArray1(counterRec) <> "" Then
                    deleteData.Items.Add(deleteDataArray1(counterRec))
                End If
            Next
            ' Each empty line lowers the count by one. 21 empty lines take it from 20 to -1, while
            ' a single row with rejects leaves it at 0, which selects the error branch.
            For Index = 0 To 20
                If deleteDataArray1(Index) = "" Then
                    counterPlausibil = counterPlausibil - 1
                End If
            Next

            If counterPlausibil = -1 Then 'Entry OK Reset
                SaveCsv()
                generalSendStatus = True
                connectionTestStatus = False
                ' The sending array is copied into its buffer (30 elements), which is filtered and
                ' then written back into strWriterR without gaps.
                Array.Copy(strWriterR, strWriterRPuffer, 30)
                For counterPlu = 1 To 20
                    Try
                        ' Each entry is split on ";" and its second field checked; an entry whose
                        ' second field is empty is cleared from the buffer. If an entry cannot be
                        ' split into two fields, an exception is raised, and the catch sets the
                        ' counter to 20 so the loop ends after this pass.
                        strWriterLength = strWriterRPuffer(counterPlu)
                        strWriterLengthPuffer = strWriterLength.Split(";")
                        strWriterLength = strWriterLengthPuffer(1)
                        strWriterLength = strWriterLength.Length
                        If strWriterLength = 0 Then
                            Array.Clear(strWriterRPuffer, counterPlu, 1) ' Management der Speicherung
                        End If
                    Catch ex As Exception
                        counterPlu = 20
                    End Try
                Next

                ' strWriterR is emptied at indices 1 to 50 and then refilled from the buffer, so
                ' it needs at least 51 elements.
                For counterReset1 = 1 To 50
                    Array.Clear(strWriterR, counterReset1, 1)
                Next
                ' Kept entries are packed from index 1 upward. Example: if buffer entries 1 and 3
                ' are kept and 2 was cleared, they land in strWriterR(1) and strWriterR(2), and
                ' strWriterMaxIndex ends as 2, the last index written.
                For counterReset2 = 1 To 50
                    If strWriterRPuffer(counterReset2) <> "" Then
                        strWriterMaxIndex = countArray
                        strWriterR(countArray) = strWriterRPuffer(counterReset2)
                        countArray = countArray + 1
                    End If
                Next

            ElseIf counterPlausibil >= 0 Then
                ' plausibilityCheck only writes rejected values and never clears this array, so it
                ' is emptied here; otherwise old rejects would show up again in the next check.
                For counterRow = 0 To 21
                    For counterCol = 0 To 14
                        deleteDataArrayRec(counterRow, counterCol) = ""
                    Next
                Next
                For counterReset3 = 0 To 21
                    deleteDataArray1(counterReset3) = ""
                Next
                ' On rejects, the writer control is enabled again and the reject list is shown
                ' with a message. generalSendStatus ends False, so nothing is marked for sending.
                dataWriter.Enabled = True
                If settingLanguage = 0 Then 'English
                    MsgBox("The entries were not correct, please check the deleted entries", MsgBoxStyle.Information, "COMPACT SCALE")
                    GroupBox1.Visible = True
                    deleteData.Visible = True
                    allowStatus = True
                ElseIf settingLanguage = 1 Then 'Deutsch
                    MsgBox("Die Einträge waren nicht in Ordnung, bitte prüfen Sie die gelöschten Einträge", MsgBoxStyle.Information)
                    GroupBox1.Visible = True
                    deleteData.Visible = True
                    allowStatus = True
                ElseIf settingLanguage = 2 Then 'Français
                    MsgBox("La saisie n'était pas correcte. Veuillez vérifier les données supprimées", MsgBoxStyle.Information, "BALANCE COMPACTE")
                    GroupBox1.Visible = True
                    deleteData.Visible = True
                    allowStatus = True

                End If
                generalSendStatus = False
            End If

        Else
            ' PLU mode reports rows 0 to 100 and columns 1 to 6. The same countdown starts at 100
            ' and reaches -1 only when all 101 lines are empty.
            counterPlausibil = 100 'Max artikkel nummer 
            allowStatus = False
            plausibilityCheck()

            If settingLanguage = 0 Then 'English
                For counterRowPlu = 0 To 100
                    ' Here returnMessageStatus True means there is no hit yet in this row. Every
                    ' part already starts with " | ", and the column shown is counterColPlu + 2.
                    ' Example: a rejected "-3" in column 2 of row index 0 gives "Row 1 =>  |
                    ' Column 4 = -3".
                    returnMessageStatus = True
                    For counterColPlu = 1 To 6
                        If deleteDataArrayPlu(counterRowPlu, counterColPlu) <> "" Then
                            dataMessage = " | Column " & counterColPlu + 2 & " = " & deleteDataArrayPlu(counterRowPlu, counterColPlu)
                            If returnMessageStatus = True Then
                                deleteDataArray2(counterRowPlu) = "Row " & counterRowPlu + 1 & " => " & deleteDataArray2(counterRowPlu) & dataMessage
                                returnMessageStatus = False
                            Else
                                deleteDataArray2(counterRowPlu) = deleteDataArray2(counterRowPlu) & dataMessage
                            End If
                        End If
                    Next
                Next
            ElseIf settingLanguage = 1 Then 'Deutsch
                For counterRowPlu = 0 To 100
                    returnMessageStatus = True
                    For counterColPlu = 1 To 6
                        If deleteDataArrayPlu(counterRowPlu, counterColPlu) <> "" Then
                            dataMessage = " | Spalte " & counterColPlu + 2 & " = " & deleteDataArrayPlu(counterRowPlu, counterColPlu)
                            If returnMessageStatus = True Then
                                deleteDataArray2(counterRowPlu) = "Zeile " & counterRowPlu + 1 & " => " & deleteDataArray2(counterRowPlu) & dataMessage
                                returnMessageStatus = False
                            Else
                                deleteDataArray2(counterRowPlu) = deleteDataArray2(counterRowPlu) & dataMessage
                            End If
                        End If
                    Next
                Next
            ElseIf settingLanguage = 2 Then 'French
                For counterRowPlu = 0 To 100
                    returnMessageStatus = True
                    For counterColPlu = 1 To 6
                        If deleteDataArrayPlu(counterRowPlu, counterColPlu) <> "" Then
                            dataMessage = " | Colonne " & counterColPlu + 2 & " = " & deleteDataArrayPlu(counterRowPlu, counterColPlu)
                            If returnMessageStatus = True Then
                                deleteDataArray2(counterRowPlu) = "Ligne " & counterRowPlu + 1 & " => " & deleteDataArray2(counterRowPlu) & dataMessage
                                returnMessageStatus = False
                            Else
                                deleteDataArray2(counterRowPlu) = deleteDataArray2(counterRowPlu) & dataMessage
                            End If
                        End If
                    Next
                Next
            End If

            ' Adds one list entry per PLU row that has rejects.
            For counterPlu = 0 To 100
                If deleteDataArray2(counterPlu) <> "" Then
                    deleteData.Items.Add(deleteDataArray2(counterPlu))
                End If
            Next
            For Index = 0 To 100
                If deleteDataArray2(Index) = "" Then
                    counterPlausibil = counterPlausibil - 1
                End If
            Next

            ' The success branch works as in recipe mode, over strWriterP: 102 elements go to the
            ' buffer, and entries 1 to 100 are filtered, cleared and packed from index 1.
            If counterPlausibil = -1 Then 'Entry OK Reset
                SaveCsv()
                generalSendStatus = True
                connectionTestStatus = False
                Array.Copy(strWriterP, strWriterPPuffer, 102)
                For counterPlu = 1 To 100
                    Try
                        strWriterLength = strWriterPPuffer(counterPlu)
                        strWriterLengthPuffer = strWriterLength.Split(";")
                        strWriterLength = strWriterLengthPuffer(1)
                        strWriterLength = strWriterLength.Length
                        If strWriterLength = 0 Then
                            Array.Clear(strWriterPPuffer, counterPlu, 1) ' Management der Speicherung
                        End If
                    Catch ex As Exception
                        counterPlu = 100
                    End Try
                Next

                For counterReset1 = 1 To 100
                    Array.Clear(strWriterP, counterReset1, 1)
                Next
                For counterReset2 = 1 To 100
                    If strWriterPPuffer(counterReset2) <> "" Then
                        strWriterMaxIndex = countArray
                        strWriterP(countArray) = strWriterPPuffer(counterReset2)
                        countArray = countArray + 1
                    End If
                Next


            ElseIf counterPlausibil >= 0 Then
                ' Clears rows 0 to 102 and columns 0 to 8 of the PLU rejects, so that array needs
                ' at least these bounds and the next check starts empty.
                For counterRowPlu = 0 To 102
                    For counterColPlu = 0 To 8
                        deleteDataArrayPlu(counterRowPlu, counterColPlu) = ""
                    Next
                Next
                For counterReset3 = 0 To 8
                    deleteDataArray2(counterReset3) = ""
                Next
                dataWriter.Enabled = True
                If settingLanguage = 0 Then 'English
                    MsgBox("The entries were not correct, please check the deleted entries", MsgBoxStyle.Information, "COMPACT SCALE")
                    GroupBox1.Visible = True
                    deleteData.Visible = True
                    allowStatus = True
                ElseIf settingLanguage = 1 Then 'Deutsch
                    MsgBox("Die Einträge waren nicht in Ordnung, bitte prüfen Sie die gelöschten Einträge", MsgBoxStyle.Information)
                    GroupBox1.Visible = True
                    deleteData.Visible = True
                    allowStatus = True
                ElseIf settingLanguage = 2 Then 'Français
                    MsgBox("La saisie n'était pas correcte. Veuillez vérifier les données supprimées", MsgBoxStyle.Information, "BALANCE COMPACTE")
                    GroupBox1.Visible = True
                    deleteData.Visible = True
                    allowStatus = True
                End If
                generalSendStatus = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Empties each grid cell that the scale can't take and keeps its value in
    ''' deleteDataArrayRec or deleteDataArrayPlu at the cell's row and column. A designation must
    ''' hold none of ";", "<", ">", which frame the record sent to the scale. PLU columns 2 to 6
    ''' hold nothing or a number of at least 0, with a decimal comma or point; recipe columns 2
    ''' to 13 (K1 to K12) hold nothing or a PLU code, a whole number from 1 to 100.
    ''' </summary>
    Private Sub plausibilityCheck()
        ' The mode comes from pufferFile, as in WriterPlausibilityCheck. Column 0 is never read,
        ' and every row of DataGridView1 is checked, so the reject array for the mode needs a row
        ' for each grid row.
        Dim isRecipe As Boolean = (pufferFile = "\rezept.csv")
        Dim lastCol As Integer = If(isRecipe, 13, 6)
        Dim value As String
        Dim number As Double
        Dim code As Integer
        Dim accepted As Boolean
        For row = 0 To DataGridView1.RowCount - 1
            For col = 1 To lastCol
                ' Convert.ToString turns a Nothing cell into "", so untouched cells count as
                ' empty. The value is trimmed, and the trimmed text is what gets stored for a
                ' reject.
                value = Convert.ToString(DataGridView1.Rows(row).Cells(col).Value).Trim()
                If value = "" Then
                    accepted = True
                ElseIf col = 1 Then
                    accepted = value.IndexOfAny(";<>".ToCharArray()) < 0
                ElseIf isRecipe Then
                    ' NumberStyles.None allows digits only: "7" and "007" pass, while "+7", "-1"
                    ' and "7.0" fail, and 0 or 101 fail the range check.
                    accepted = Integer.TryParse(value, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, code) AndAlso code >= 1 AndAlso code <= 100
                Else
                    ' Commas become points first, so "1,5" parses as 1.5. AllowDecimalPoint with
                    ' no sign or thousands style rejects "-2", and "1.000,5" fails because it
                    ' becomes "1.000.5".
                    accepted = Double.TryParse(value.Replace(",", "."), Globalization.NumberStyles.AllowDecimalPoint, Globalization.CultureInfo.InvariantCulture, number)
                End If
                If Not accepted Then
                    If isRecipe Then
                        deleteDataArrayRec(row, col) = value
                    Else
                        deleteDataArrayPlu(row, col) = value
                    End If
                    ' The cell is emptied only after its value is recorded, so the grid keeps only
                    ' accepted values.
                    DataGridView1.Rows(row).Cells(col).Value = ""
                End If
            Next
        Next
    End Sub

End Class
