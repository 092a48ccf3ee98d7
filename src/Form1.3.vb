' Loads PLU and recipe CSV files into the grid, sets up the window at startup, and handles the
' serial link to the scale and the write-to-scale command. Opening a file takes two steps: the
' menu handler clears the grid and sets pufferFile, then the dialog's FileOk handler loads the
' file and sets the title and column headers. Replies from the scale arrive in
' SerialPort1_DataReceived, are kept in ReceivedData, and are judged by Timer1_Tick. Timer1_Tick
' reads treatStatus to decide whether the reply belongs to a port search or connection test (0) or
' to a row-by-row data transfer (1). settingLanguage (0 English, 1 German, 2 French) picks every
' visible text, and the chosen COM port is kept in the registry under "Fensavel".
Imports System.Math
Imports System.IO.Ports
Imports System.Threading
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs only after the user confirms a file in OpenFileDialog1. Only the values "\plu.csv" and
    ''' "\rezept.csv" of pufferFile load anything; for any other value, including an empty one, the
    ''' only change is saveCsvStatus.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' pufferFile decides the table type. The open-menu handlers set it just before showing the
        ' dialog.
        ' As after Create, the next Save or Write data first refreshes the table it exports.
        saveCsvStatus = True
        If pufferFile = "\plu.csv" Then

            allowStatus = False
            fileTrueOrFalse = True
            ' pluOrReceipeStatus records the type of table now loaded: 0 for a PLU file here, 1 in
            ' the recipe branch below.
            pluOrReceipeStatus = 0

            ' The path and its size in bytes are recorded before loading. GetFileInfo reads the
            ' file the dialog has just confirmed, so it exists at this point.
            strFile1 = OpenFileDialog1.FileName
            fileSize1 = My.Computer.FileSystem.GetFileInfo(strFile1).Length
            ' The title is the product name in the current language plus the full path.
            ' RadioButton4 gives STANDARD and RadioButton5 gives PROFESSIONAL. If neither is
            ' checked, or settingLanguage is outside 0–2, the previous title stays.
            If settingLanguage = 0 Then
                If RadioButton4.Checked = True Then
                    Text = "COMPACT SCALE STANDARD  " & strFile1
                ElseIf RadioButton5.Checked = True Then
                    Text = "COMPACT SCALE PROFESSIONAL  " & strFile1
                End If
            ElseIf settingLanguage = 1 Then
                If RadioButton4.Checked = True Then
                    Text = "KOMPAKTWAAGE STANDARD  " & strFile1
                ElseIf RadioButton5.Checked = True Then
                    Text = "KOMPAKTWAAGE PROFESSIONAL  " & strFile1
                End If
            ElseIf settingLanguage = 2 Then
                If RadioButton4.Checked = True Then
                    Text = "BALANCE COMPACTE STANDARD  " & strFile1
                ElseIf RadioButton5.Checked = True Then
                    Text = "BALANCE COMPACTE PROFESSIONAL  " & strFile1
                End If
            End If

            readPlu(OpenFileDialog1.FileName)
            ' Clearing FileName means the next open dialog starts without a preselected name.
            OpenFileDialog1.FileName = Nothing

            ' Headers are rewritten after each PLU load. unitsConvert picks the unit in the
            ' captions: 1 gives g, 2 gives kg, 3 gives lb. Any other value leaves the current
            ' headers unchanged. Only columns 0–6 are named, which are the same seven columns the
            ' open handler clears for a PLU table.
            If allowHeader = True Then
                If settingLanguage = 0 Then
                    If unitsConvert = 1 Then
                        DataGridView1.Columns(0).HeaderText = "PLU Code"
                        DataGridView1.Columns(1).HeaderText = "Designation"
                        DataGridView1.Columns(2).HeaderText = "Reference weight (g)"
                        DataGridView1.Columns(3).HeaderText = "Tara (g)"
                        ' Columns 4–6 hold either a weight or a piece count, so their captions
                        ' show both units.
                        DataGridView1.Columns(4).HeaderText = "Nominal value   (g | piece)"
                        DataGridView1.Columns(5).HeaderText = "Upper tolerance (g | piece)"
                        DataGridView1.Columns(6).HeaderText = "Lower tolerance (g | piece)"
                    ElseIf unitsConvert = 2 Then
                        DataGridView1.Columns(0).HeaderText = "PLU Code"
                        DataGridView1.Columns(1).HeaderText = "Designation"
                        DataGridView1.Columns(2).HeaderText = "Reference weight (kg)"
                        DataGridView1.Columns(3).HeaderText = "Tara (kg)"
                        DataGridView1.Columns(4).HeaderText = "Nominal value   (kg | piece)"
                        DataGridView1.Columns(5).HeaderText = "Upper tolerance (kg | piece)"
                        DataGridView1.Columns(6).HeaderText = "Lower tolerance (kg | piece)"
                    ElseIf unitsConvert = 3 Then
                        DataGridView1.Columns(0).HeaderText = "PLU Code"
                        DataGridView1.Columns(1).HeaderText = "Designation"
                        DataGridView1.Columns(2).HeaderText = "Reference weight(lb)"
                        DataGridView1.Columns(3).HeaderText = "Tara (lb)"
                        DataGridView1.Columns(4).HeaderText = "Nominal value   (lb | piece)"
                        DataGridView1.Columns(5).HeaderText = "Upper tolerance (lb | piece)"
                        DataGridView1.Columns(6).HeaderText = "Lower tolerance (lb | piece)"
                    End If
                ElseIf settingLanguage = 1 Then
                    If unitsConvert = 1 Then
                        DataGridView1.Columns(0).HeaderText = "PLU Nummer"
                        DataGridView1.Columns(1).HeaderText = "Bezeichnung"
                        DataGridView1.Columns(2).HeaderText = "Stückgewicht (g)"
                        DataGridView1.Columns(3).HeaderText = "Tara (g)"
                        DataGridView1.Columns(4).HeaderText = "Sollwert      (g | Stück)"
                        DataGridView1.Columns(5).HeaderText = "Plustoleranz  (g | Stück)"
                        DataGridView1.Columns(6).HeaderText = "Minustoleranz (g | Stück)"
                    ElseIf unitsConvert = 2 Then
                        DataGridView1.Columns(0).HeaderText = "PLU Nummer"
                        DataGridView1.Columns(1).HeaderText = "Bezeichnung"
                        DataGridView1.Columns(2).HeaderText = "Stückgewicht (kg)"
                        DataGridView1.Columns(3).HeaderText = "Tara (kg)"
                        DataGridView1.Columns(4).HeaderText = "Sollwert      (kg | Stück)"
                        DataGridView1.Columns(5).HeaderText = "Plustoleranz  (kg | Stück)"
                        DataGridView1.Columns(6).HeaderText = "Minustoleranz (kg | Stück)"
                    ElseIf unitsConvert = 3 Then
                        DataGridView1.Columns(0).HeaderText = "PLU Nummer"
                        DataGridView1.Columns(1).HeaderText = "Bezeichnung"
                        DataGridView1.Columns(2).HeaderText = "Stückgewicht (lb)"
                        DataGridView1.Columns(3).HeaderText = "Tara (lb)"
                        DataGridView1.Columns(4).HeaderText = "Sollwert      (lb | Stück)"
                        DataGridView1.Columns(5).HeaderText = "Plustoleranz  (lb | Stück)"
                        DataGridView1.Columns(6).HeaderText = "Minustoleranz (lb | Stück)"
                    End If
                ElseIf settingLanguage = 2 Then
                    If unitsConvert = 1 Then
                        DataGridView1.Columns(0).HeaderText = "Code PLU"
                        DataGridView1.Columns(1).HeaderText = "Désignation"
                        DataGridView1.Columns(2).HeaderText = "Poids référence  (g)"
                        DataGridView1.Columns(3).HeaderText = "Tare (g)"
                        DataGridView1.Columns(4).HeaderText = "Poids nominal      (g | pièce)"
                        DataGridView1.Columns(5).HeaderText = "Tolérence plus     (g | pièce)"
                        DataGridView1.Columns(6).HeaderText = "Tolérence moins    (g | pièce)"
                    ElseIf unitsConvert = 2 Then
                        DataGridView1.Columns(0).HeaderText = "Code PLU"
                        DataGridView1.Columns(1).HeaderText = "Désignation"
                        DataGridView1.Columns(2).HeaderText = "Poids référence  (kg)"
                        DataGridView1.Columns(3).HeaderText = "Tare (kg)"
                        DataGridView1.Columns(4).HeaderText = "Poids nominal      (kg | pièce)"
                        DataGridView1.Columns(5).HeaderText = "Tolérence plus     (kg | pièce)"
                        DataGridView1.Columns(6).HeaderText = "Tolérence moins    (kg | pièce)"
                    ElseIf unitsConvert = 3 Then
                        DataGridView1.Columns(0).HeaderText = "Code PLU"
                        DataGridView1.Columns(1).HeaderText = "Désignation"
                        DataGridView1.Columns(2).HeaderText = "Poids référence  (lb)"
                        DataGridView1.Columns(3).HeaderText = "Tare (lb)"
                        DataGridView1.Columns(4).HeaderText = "Poids nominal      (lb | pièce)"
                        DataGridView1.Columns(5).HeaderText = "Tolérence plus     (lb | pièce)"
                        DataGridView1.Columns(6).HeaderText = "Tolérence moins    (lb | pièce)"
                    End If
                End If
            End If
        ElseIf pufferFile = "\rezept.csv" Then

            allowStatus = False
            fileTrueOrFalse = True
            pluOrReceipeStatus = 1

            ' Unlike the PLU branch, readRecipe runs before the path and size are recorded, and no
            ' column headers are set for a recipe table.
            readRecipe(OpenFileDialog1.FileName)
            strFile1 = OpenFileDialog1.FileName
            fileSize1 = My.Computer.FileSystem.GetFileInfo(strFile1).Length
            If settingLanguage = 0 Then
                If RadioButton4.Checked = True Then
                    Text = "COMPACT SCALE STANDARD  " & strFile1
                ElseIf RadioButton5.Checked = True Then
                    Text = "COMPACT SCALE PROFESSIONAL  " & strFile1
                End If
            ElseIf settingLanguage = 1 Then
                If RadioButton4.Checked = True Then
                    Text = "KOMPAKTWAAGE STANDARD  " & strFile1
                ElseIf RadioButton5.Checked = True Then
                    Text = "KOMPAKTWAAGE PROFESSIONAL  " & strFile1
                End If
            ElseIf settingLanguage = 2 Then
                If RadioButton4.Checked = True Then
                    Text = "BALANCE COMPACTE STANDARD  " & strFile1
                ElseIf RadioButton5.Checked = True Then
                    Text = "BALANCE COMPACTE PROFESSIONAL  " & strFile1
                End If
            End If

            OpenFileDialog1.FileName = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handles the open-PLU menu item. Save, auto-save and Write data are enabled before the dialog
    ''' is shown, so they stay enabled even if the user cancels.
    ''' </summary>
    Private Sub ÖffnenToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pluOpen.Click
        dontShow = False
        autoSave.Enabled = True
        SpeichernToolStripMenuItem.Enabled = True
        dataWriter.Enabled = True
        ' Clears whatever table was open last. Nothing is cleared when pufferFile is empty or
        ' Nothing, since VB string comparison treats both as equal. A PLU table is cleared over
        ' 100 rows × 7 columns and a recipe table over 20 rows × 14 columns. Any exception, such
        ' as a row index beyond the grid's last row, ends the clearing at that point and is
        ' dropped without a message.
        Try
            If pufferFile = vbNullString Then
                pufferFile = "\plu.csv"
            ElseIf pufferFile = "\plu.csv" Then
                For iTaraCounter = 0 To 6
                    For itaraIndexCounter = 0 To 99
                        DataGridView1.Rows(itaraIndexCounter).Cells(iTaraCounter).Value = ""
                    Next itaraIndexCounter
                Next iTaraCounter
                ' Gives columns 2–6 of row 20 back their Ivory background and black text.
                For iTaraCounter = 2 To 6
                    DataGridView1.Rows(20).Cells(iTaraCounter).Style.BackColor = Color.Ivory
                    DataGridView1.Rows(20).Cells(iTaraCounter).Style.ForeColor = Color.Black
                Next iTaraCounter
            Else
                For i = 0 To 13
                    For h3 = 0 To 19
                        DataGridView1.Rows(h3).Cells(i).Value = ""
                    Next h3
                Next i
            End If
        Catch ex As Exception
        End Try
        If settingLanguage = 0 Then
            OpenFileDialog1.Title = "Open PLU"
            OpenFileDialog1.InitialDirectory = Nothing
        ElseIf settingLanguage = 1 Then
            OpenFileDialog1.Title = "PLU Öffnen"
            OpenFileDialog1.InitialDirectory = Nothing
        ElseIf settingLanguage = 2 Then
            OpenFileDialog1.Title = "Ouvrir un produit"
            OpenFileDialog1.InitialDirectory = Nothing
        End If
        ' pufferFile must be set before ShowDialog. FileOk is raised while the modal dialog is
        ' still open, and it reads this value to choose the PLU branch.
        letAllowStatus = True
        pufferFile = "\plu.csv"
        connectionTestStatus = True
        ' ShowDialog blocks until the dialog closes. FileOk fires only on a confirmed file, so
        ' Cancel leaves the grid cleared and nothing loaded.
        OpenFileDialog1.ShowDialog()

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim command_str, cmd_str(), first_ele As String
        Dim str_delim As String = " "
        Dim port As String
        ' Command() returns the command-line arguments as a single string. With no arguments,
        ' Split still returns one empty element, so cmd_str(0) always exists.
        command_str = Command()
        cmd_str = command_str.Split(str_delim.ToCharArray)
        first_ele = cmd_str(0)

        ' The timer starts stopped because it exists only to time replies from the scale.
        Timer1.Enabled = False

        CheckedListBox1.Visible = False
        GroupBox1.Visible = False
        deleteData.Visible = False
        dontShow = False
        faultStatus = False
        noZeroFill = False
        ' Saving, auto-save and writing stay disabled until a file is opened; the open handler
        ' enables them.
        autoSave.Enabled = False
        SpeichernToolStripMenuItem.Enabled = False
        dataWriter.Enabled = False
        connectionTestStatus = True
        transferTest.Enabled = False
        manualsearch = False
        allowTest = False
        deleteStatus = False
        plu = False
        recipe = False
        SaveYesNo = True
        writeandDelete = 0
        ' allowHeader True lets FileOk rewrite the column captions after a PLU load.
        allowHeader = True

        ' The language is chosen by an exact match on the UI culture's English name. For example,
        ' "German (Austria)" or "French (Canada)" match none of the cases and fall to the Else,
        ' which selects English.
        currentLangSetting = System.Threading.Thread.CurrentThread.CurrentUICulture.EnglishName
        If currentLangSetting = "English (United Kingdom)" Then
            settingLanguage = 0
            LanguageSetting()
        ElseIf currentLangSetting = "English (United States)" Then
            settingLanguage = 0
            LanguageSetting()
        ElseIf currentLangSetting = "German (Germany)" Then
            settingLanguage = 1
            LanguageSetting()
        ElseIf currentLangSetting = "French (France)" Then
            settingLanguage = 2
            LanguageSetting()
        Else
            settingLanguage = 0
            LanguageSetting()
        End If
        ' GetSetting and SaveSetting use the VB per-user registry store. On first run the key is
        ' empty, so "COM0" is written.
        port = GetSetting("Fensavel", "Save Status", "ComPort")
        If port <> "" Then
            GetSetting("Fensavel", "Save Status", "ComPort", "COM0")
        Else
            SaveSetting("Fensavel", "Save Status", "ComPort", "COM0")
        End If
        ' SavePort therefore holds either the stored port name or "COM0", never an empty string.
        SavePort = GetSetting("Fensavel", "Save Status", "ComPort")
        ' choosePortA True makes the next ACK in Timer1_Tick report an automatic search rather
        ' than a manual connection test.
        choosePortA = True
        symbolActivate(1)

    End Sub

    ''' <summary>
    ''' SerialPort raises DataReceived on a worker thread, not the UI thread. ReadExisting returns
    ''' whatever is buffered now. Because the value is assigned rather than appended, ReceivedData
    ''' keeps only the latest chunk, and that is what Timer1_Tick inspects.
    ''' </summary>
    Private Sub SerialPort1_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived

        ReceivedData = SerialPort1.ReadExisting()

        If Len(ReceivedData) > 32000 Then
            MsgBox("ReceivedData > 32000")
        End If

    End Sub

    ''' <summary>
    ''' Fires after a send to judge the scale's reply. The timer is stopped first so each reply is
    ''' judged once. A treatStatus other than 0 or 1 matches no case, so nothing is done and the
    ''' timer stays stopped.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        Select Case treatStatus

            Case 0
                ' ACK: the scale on the current port answered, so that port is kept.
                If InStr(ReceivedData, Chr(ack)) > 0 Then
                    ReceivedData = ""
                    Timer1.Enabled = False
                    ProgressBar1.Visible = False
                    Label1.Visible = False
                    ' PortNameList1 and PortNameList2 are read at the same index, portListCount.
                    ' The PortNameList2 entry is stored in the registry, while the PortNameList1
                    ' entry is shown in the messages.
                    SavePort = PortNameList2(portListCount)
                    SaveSetting("Fensavel", "Save Status", "ComPort", SavePort)
                    ' choosePortA False means a manual connection test; True, as set in
                    ' Form1_Load, means an automatic port search.
                    If choosePortA = False Then
                        If settingLanguage = 0 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            ' When allowTest is True, the message names the port held in
                            ' portNameCheck instead of the list entry.
                            If allowTest = False Then
                                MsgBox("Connection test was successful, scale is connected to " & PortNameList1(portListCount), MsgBoxStyle.Information, "COMPACT SCALE")
                                DataGridView1.ReadOnly = False
                            Else
                                MsgBox("Connection test was successful, scale is connected to " & portNameCheck, MsgBoxStyle.Information, "COMPACT SCALE")
                                DataGridView1.ReadOnly = False
                            End If
                            transferTest.Enabled = False
                            manualsearch = True
                            allowTest = False
                            ' After the registry write above, the in-memory SavePort is set to the
                            ' first list entry, while the registry keeps the port that answered.
                            SavePort = PortNameList2(0)
                        ElseIf settingLanguage = 1 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            If allowTest = False Then
                                MsgBox("Verbindungstest war erfolgreich, die Waage ist an " & PortNameList1(portListCount) & " angeschlossen", MsgBoxStyle.Information)
                                DataGridView1.ReadOnly = False
                            Else
                                MsgBox("Verbindungstest war erfolgreich, die Waage ist an " & portNameCheck & " angeschlossen", MsgBoxStyle.Information)
                                DataGridView1.ReadOnly = False
                            End If
                            transferTest.Enabled = False
                            manualsearch = True
                            allowTest = False
                            SavePort = PortNameList2(0)
                        ElseIf settingLanguage = 2 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            If allowTest = False Then
                                MsgBox("Essai de connexion effectué, la balance est connectée au " & PortNameList1(portListCount), MsgBoxStyle.Information, "BALANCE COMPACTE")
                                DataGridView1.ReadOnly = False
                            Else
                                MsgBox("Essai de connexion effectué, la balance est connectée au " & portNameCheck, MsgBoxStyle.Information, "BALANCE COMPACTE")
                                DataGridView1.ReadOnly = False
                            End If
                            transferTest.Enabled = False
                            manualsearch = True
                            allowTest = False
                            SavePort = PortNameList2(0)
                        End If
                    Else
                        If settingLanguage = 0 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("Automatic search was successful, scale is connected to " & PortNameList1(portListCount), MsgBoxStyle.Information, "COMPACT SCALE")
                            allowTest = False
                            manualsearch = False
                            connectionTestStatus = True
                            DataGridView1.ReadOnly = False
                            ' Only the automatic-search branch closes the serial port after
                            ' success.
                            If SerialPort1.IsOpen = True Then
                                SerialPort1.Close()
                            End If
                        ElseIf settingLanguage = 1 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("Die automatische Suche war erfolgreich, die Waage ist an " & PortNameList1(portListCount) & " angeschlossen", MsgBoxStyle.Information)
                            allowTest = False
                            manualsearch = False
                            connectionTestStatus = True
                            DataGridView1.ReadOnly = False
                            If SerialPort1.IsOpen = True Then
                                SerialPort1.Close()
                            End If
                        ElseIf settingLanguage = 2 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("Détection de port automatique accomplie, la balance est connectée au " & PortNameList1(portListCount), MsgBoxStyle.Information, "BALANCE COMPACTE")
                            allowTest = False
                            manualsearch = False
                            connectionTestStatus = True
                            DataGridView1.ReadOnly = False
                            If SerialPort1.IsOpen = True Then
                                SerialPort1.Close()
                            End If
                        End If
                    End If
                    pluOpen.Enabled = True
                    rezeptOpen.Enabled = True
                    dataWriter.Enabled = True
                ElseIf InStr(ReceivedData, Chr(nack)) > 0 Then
                    ReceivedData = ""
                    transferTest.Enabled = True
                    ProgressBar1.Visible = False
                    Label1.Visible = False
                    Timer1.Enabled = False
                    If settingLanguage = 0 Then
                        connectionTestStatus = True
                        generalSendStatus = False
                        MsgBox("No scale connected", MsgBoxStyle.Critical, "COMPACTE SCALE")
                        allowTest = False
                        writeandDelete = 0
                        deleteStatus = False
                        DataGridView1.ReadOnly = False
                    ElseIf settingLanguage = 1 Then
                        connectionTestStatus = True
                        generalSendStatus = False
                        MsgBox("Keine Waage angeschlossen", MsgBoxStyle.Critical)
                        allowTest = False
                        writeandDelete = 0
                        deleteStatus = False
                        DataGridView1.ReadOnly = False
                    ElseIf settingLanguage = 2 Then
                        connectionTestStatus = True
                        generalSendStatus = False
                        MsgBox("Pas de balance connectée", MsgBoxStyle.Critical, "BALANCE COMPACTE")
                        allowTest = False
                        writeandDelete = 0
                        deleteStatus = False
                        DataGridView1.ReadOnly = False
                    End If
                    pluOpen.Enabled = True
                    rezeptOpen.Enabled = True
                    dataWriter.Enabled = True
                    transferTest.Enabled = True
                    McomportSearch.Enabled = True
                    AcomportSearch.Enabled = True
                Else
                    ' If neither ACK nor NACK arrived, the search moves on to the next index in
                    ' the port lists and calls connectionRoutine again.
                    portListCount = portListCount + 1

                    connectionRoutine()

                End If

            ' In transfer mode, an ACK means the scale accepted a row. countR counts accepted
            ' rows, and connectionRoutine is called to continue.
            Case 1
                If InStr(ReceivedData, Chr(ack)) > 0 Then
                    ReceivedData = ""
                    Timer1.Enabled = False
                    countR += 1
                    connectionRoutine()
                    Exit Select
                ElseIf InStr(ReceivedData, Chr(nack)) > 0 Then
                    ReceivedData = ""
                    transferTest.Enabled = True
                    ProgressBar1.Visible = False
                    Label1.Visible = False
                    Timer1.Enabled = False
                    If settingLanguage = 0 Then
                        connectionTestStatus = True
                        generalSendStatus = False
                        ' countR is the number of rows acknowledged before the NACK. For example,
                        ' after four ACKs the message shows 4.
                        MsgBox("Error at row " & countR, MsgBoxStyle.Information, "COMPACT SCALE")
                        DataGridView1.ReadOnly = False
                    ElseIf settingLanguage = 1 Then
                        connectionTestStatus = True
                        generalSendStatus = False
                        MsgBox("Fehler in der Zeile " & countR, MsgBoxStyle.Information)
                        DataGridView1.ReadOnly = False
                    ElseIf settingLanguage = 2 Then
                        connectionTestStatus = True
                        generalSendStatus = False
                        MsgBox("Erreur de transmission en ligne 2 du fichier PLU " & countR, MsgBoxStyle.Information, "BALANCE COMPACTE")
                        DataGridView1.ReadOnly = False
                    End If
                    Exit Select
                End If

                ' This point is reached only when the reply held neither ACK nor NACK. If countR
                ' has reached strWriterMaxIndex, the missing reply ends the transfer without any
                ' message.
                If countR = strWriterMaxIndex Then
                    Exit Select
                End If

                ' Both InStr results are 0 here, so this condition always holds. A silent reply
                ' before the last row is treated as a lost connection. The message appears only
                ' when strWriterMaxIndex is above 0.
                If InStr(ReceivedData, Chr(ack)) <= 0 Or InStr(ReceivedData, Chr(nack)) <= 0 Then
                    ReceivedData = ""
                    transferTest.Enabled = True
                    ProgressBar1.Visible = False
                    Label1.Visible = False
                    Timer1.Enabled = False
                    If strWriterMaxIndex > 0 Then
                        If settingLanguage = 0 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("No connection to scale, false port", MsgBoxStyle.Critical, "COMPACT SCALE")
                            writeandDelete = 0
                            deleteStatus = False
                            DataGridView1.ReadOnly = False
                        ElseIf settingLanguage = 1 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("Keine Verbindung zur Waage, falscher Port", MsgBoxStyle.Critical)
                            writeandDelete = 0
                            deleteStatus = False
                            DataGridView1.ReadOnly = False
                        ElseIf settingLanguage = 2 Then
                            connectionTestStatus = True
                            generalSendStatus = False
                            MsgBox("Pas de connexion à la balance, faux port", MsgBoxStyle.Critical, "BALANCE COMPACTE")
                            writeandDelete = 0
                            deleteStatus = False
                            DataGridView1.ReadOnly = False
                        End If
                    End If
                    pluOpen.Enabled = True
                    rezeptOpen.Enabled = True
                    ' After a timeout, Write data and the transfer test are disabled, while
                    ' opening files and both port searches are enabled again.
                    dataWriter.Enabled = False
                    transferTest.Enabled = False
                    McomportSearch.Enabled = True
                    AcomportSearch.Enabled = True
                End If

        End Select

    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' The grid is resized on every size change of the form.
        GridViewRize()

    End Sub


    Private Sub GridViewRize()
        ' The grid stretches from its own top-left position to the client area's bottom-right
        ' corner. For example, with a client area of 800×600 and the grid at Left 12, Top 40, the
        ' grid becomes 788×560.
        DataGridView1.Size = New Size(ClientSize.Width - DataGridView1.Left, ClientSize.Height - DataGridView1.Top)
    End Sub

    Private Sub InfoToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoToolStripMenuItem1.Click
        MsgBox("Version 1.2")
    End Sub

    Private Sub EndeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles appEnd.Click
        ' Close raises FormClosing, where a handler can still cancel the exit.
        Close()
    End Sub

    ''' <summary>
    ''' Connection > Write data. After a Yes, it saves the CSV if needed and sends the grid to the
    ''' scale.
    ''' </summary>
    Private Sub dataWriter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dataWriter.Click

        ' All three language branches do the same steps and differ only in the prompt text. A
        ' settingLanguage outside 0–2 does nothing.
        Dim ANTWORT2 As MsgBoxResult
        If settingLanguage = 0 Then
            ANTWORT2 = MsgBox("Do you want to write the data?", MsgBoxStyle.YesNo, "COMPACT SCALE")
            If ANTWORT2 = MsgBoxResult.Yes Then
                ' Saves first when the table changed since it was opened. saveCsvStatus is copied
                ' into lastsaveCsvStatus, so once that copy holds True, later writes also save
                ' through the ElseIf even when saveCsvStatus is False.
                If saveCsvStatus = True Then
                    SaveCsv()
                    lastsaveCsvStatus = saveCsvStatus
                    saveCsvStatus = False
                ElseIf lastsaveCsvStatus = True Then
                    SaveCsv()
                End If
                ' The button is disabled during sending to prevent a second send. Timer1_Tick
                ' enables it again after a connection-test reply and disables it after a transfer
                ' timeout.
                dataWriter.Enabled = False
                CheckedListBox1.Visible = False
                SendData()
            Else
                ' No, or closing the prompt, leaves the data unsaved and unsent.
                Exit Sub
            End If
        ElseIf settingLanguage = 1 Then
            ANTWORT2 = MsgBox("Wollen Sie die Daten schreiben?", MsgBoxStyle.YesNo)
            If ANTWORT2 = MsgBoxResult.Yes Then
                If saveCsvStatus = True Then
                    SaveCsv()
                    lastsaveCsvStatus = saveCsvStatus
                    saveCsvStatus = False
                ElseIf lastsaveCsvStatus = True Then
                    SaveCsv()
                End If
                dataWriter.Enabled = False
                CheckedListBox1.Visible = False
                SendData()
            Else
                Exit Sub
            End If
        ElseIf settingLanguage = 2 Then
            ANTWORT2 = MsgBox("Voulez-vous saisir les données?", MsgBoxStyle.YesNo, "BALANCE COMPACTE")
            If ANTWORT2 = MsgBoxResult.Yes Then
                If saveCsvStatus = True Then
                    SaveCsv()
                    lastsaveCsvStatus = saveCsvStatus
                    saveCsvStatus = False
                ElseIf lastsaveCsvStatus = True Then
                    SaveCsv()
                End If
                dataWriter.Enabled = False
                CheckedListBox1.Visible = False
                SendData()
            Else
                Exit Sub
            End If
        End If
    End Sub

End Class
