' Finds the serial ports whose Plug and Play device names end in a port name such as "(COM3)",
' lists them in CheckedListBox1, and either leaves the user to pick one or connects at once.
' Portsearch fills PortNameList1 with full device names and PortNameList2 with the matching port
' names at the same index. The automatic path (AcomportSearch_Click) and the manual path
' (comportSearch_Click, then a check in the list, then transferTest_Click) both end by setting
' choosePort to 2, connectionTestStatus off and generalSendStatus on before calling
' connectionRoutine. The same form also resets DataGridView1 for a recipe (14 columns by 20 rows)
' or a PLU table (7 columns by 100 rows), with pufferFile recording which layout is loaded.
Imports System.IO.Ports
Imports System.ComponentModel
Imports System.Management


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the port list from two sources. The first is the names returned by
    ''' SerialPort.GetPortNames. The second is the Name of every Win32_PnPEntity, which is split on
    ''' spaces. A device is kept when its last word equals a port name wrapped in parentheses. For
    ''' example, "USB Serial Port (COM4)" matches when COM4 is among the port names.
    ''' </summary>
    Private Sub Portsearch()
        Dim portDescription As String() = SerialPort.GetPortNames
        ' Copy of the port names with 201 slots (indexes 0 to 200), so it only holds up to 201
        ' ports.
        Dim portDescription1(200) As String 'ports (port name Ex: COM1, COM3)
        Dim PortSum As Integer 'port number
        Dim PortMaxIndex As Integer 'highest port index
        Dim Indexcount As Integer 'loop number

        PortSum = 0
        Try 'try(1)--------------

            Dim str As String 'port device name (ex. Prolific USB - Serial Controller)
            CheckedListBox1.Items.Clear() 'clear checklist1
            Dim Port_objekt As ManagementObject
            Dim Port_check As String()
            Dim Port_nummeric As Integer
            ' UBound of an empty array is -1, so with no ports both loops over 0 To PortMaxIndex
            ' do nothing, and the empty-list message appears further down.
            PortMaxIndex = UBound(portDescription)
            portIndex = PortMaxIndex

            ProgressBar1.Visible = True
            Label1.Visible = True
            If settingLanguage = 0 Then
                Label1.Text = "Search Port.................."
            ElseIf settingLanguage = 1 Then
                Label1.Text = "Port suchen.................."
            ElseIf settingLanguage = 2 Then
                Label1.Text = "Recherche port.................."
            End If
            For Indexcount = 0 To PortMaxIndex
                portDescription1(Indexcount) = portDescription(Indexcount)
            Next
            'search port description
            Dim index = 0 'for port counts
            ' WMI query over all Plug and Play devices, not only serial ones; the name matching
            ' below does the filtering.
            Dim moSearch = New ManagementObjectSearcher("Select * from Win32_PnPEntity")
            Dim LoadingTime As Integer 'ladezeit
            For Each Port_objekt In moSearch.Get
                str = Port_objekt("Name")
                Port_check = Split(str, " ")
                Port_nummeric = UBound(Port_check)
                ' Step size for the progress bar. With PortMaxIndex = 4 it is CInt(100 / 4 - 1) =
                ' 24. With three or fewer ports it is a fixed 20.
                If PortMaxIndex > 2 Then
                    LoadingTime = CInt((100 / PortMaxIndex) - 1) 'progress bar count
                Else
                    LoadingTime = 20
                End If
                For i As Integer = 0 To PortMaxIndex
                    ' The last space-separated word of the device name must match exactly,
                    ' including the parentheses. Names that carry the port elsewhere in the text
                    ' are not matched.
                    If Port_check(Port_nummeric) = "(" & portDescription1(i) & ")" Then 'search port with port description
                        ' PortNameList1 and PortNameList2 stay index-aligned: the same index gives
                        ' the displayed device name and its bare port name.
                        PortNameList1(index) = str
                        PortNameList2(index) = portDescription1(i)
                        CheckedListBox1.Items.Add(PortNameList1(index))
                        index = index + 1 'increase for next(loop)
                        ' Once the bar reaches 85 it drops back to 50 instead of growing, so it
                        ' keeps moving however many matches are found.
                        If ProgressBar1.Value < 85 Then
                            ProgressBar1.Value += LoadingTime
                        Else
                            ProgressBar1.Value = 50
                        End If
                    End If
                Next
            Next
        Catch mo As ManagementException 'catch(1)-----------------
            If settingLanguage = 0 Then
                MsgBox("Error when reading driver name", MsgBoxStyle.Critical, "COMPACT SCALE")
            ElseIf settingLanguage = 1 Then
                MsgBox("Fehler beim Einlesen der Treibername", MsgBoxStyle.Critical)
            ElseIf settingLanguage = 2 Then
                MsgBox("Erreur au niveau de la lecture du pilote", MsgBoxStyle.Critical, "BALANCE COMPACTE")
            End If
        End Try

        ' Also true when the WMI query failed before any device was added.
        If CheckedListBox1.Items.Count = 0 Then
            If settingLanguage = 0 Then
                MsgBox("No serial ports", MsgBoxStyle.Critical, "COMPACT SCALE")
            ElseIf settingLanguage = 1 Then
                MsgBox("Keine seriellen Ports vorhanden", MsgBoxStyle.Critical)
            ElseIf settingLanguage = 2 Then
                MsgBox("Pas de port série", MsgBoxStyle.Critical, "BALANCE COMPACTE")
            End If
        End If

        ' The bar is set to 100 and then reset to 0 while hidden, so the next search starts from
        ' an empty bar.
        ProgressBar1.Value = 100
        ProgressBar1.Visible = False
        Label1.Visible = False
        ProgressBar1.Value = 0
        If CheckedListOnOff = True Then
            CheckedListBox1.Visible = True
        Else
            CheckedListBox1.Visible = False
        End If


        ' Automatic mode, set by AcomportSearch_Click. It skips manual selection and goes straight
        ' to connectionRoutine with the state that TestChosenPort also sets.
        If choosePortA = True Then
            CheckedListBox1.Visible = False
            choosePort = 2
            GroupBox1.Visible = False
            deleteData.Visible = False
            connectionTestStatus = False
            generalSendStatus = True
            connectionRoutine()
        End If
    End Sub

    ''' <summary>
    ''' Entry point that runs the search with whatever choosePortA and CheckedListOnOff are
    ''' currently set.
    ''' </summary>
    Sub AportSearch()
        Portsearch()

    End Sub

    ''' <summary>
    ''' Prepares the grid and the flags for loading a recipe file, then shows the open dialog.
    ''' </summary>
    Private Sub RezeptÖffnenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles rezeptOpen.Click
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        dontShow = False
        autoSave.Enabled = True
        SpeichernToolStripMenuItem.Enabled = True
        dataWriter.Enabled = True
        Try
            ' In VB a string compared with Nothing equals it when empty, so an unset or empty
            ' pufferFile only records the recipe name and clears nothing.
            If pufferFile = Nothing Then
                pufferFile = "\rezept.csv"

            ElseIf pufferFile = "\rezept.csv" Then
                ' Recipe layout: 14 columns by 20 rows.
                For a = 0 To 13
                    For b = 0 To 19
                        DataGridView1.Rows(b).Cells(a).Value = ""
                    Next
                Next
            Else
                ' Any other file (the PLU layout) is cleared as 7 columns by 100 rows, matching
                ' the grid built in PLUErstellenToolStripMenuItem_Click.
                For c = 0 To 6
                    For d = 0 To 99
                        DataGridView1.Rows(d).Cells(c).Value = ""
                    Next
                Next
            End If

        Catch ex As Exception

        End Try

        If settingLanguage = 0 Then
            OpenFileDialog1.Title = "Open recipe"
            OpenFileDialog1.InitialDirectory = Nothing
        ElseIf settingLanguage = 1 Then
            OpenFileDialog1.Title = "Rezept öffnen"
            OpenFileDialog1.InitialDirectory = Nothing
        ElseIf settingLanguage = 2 Then
            OpenFileDialog1.Title = "Ouvrir une recette"
            OpenFileDialog1.InitialDirectory = Nothing
        End If

        DataGridView1.EnableHeadersVisualStyles = False
        DataGridView1.ColumnHeadersDefaultCellStyle.Font = New Font("Arial", 14, FontStyle.Bold)
        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.Gainsboro
        DataGridView1.ColumnHeadersDefaultCellStyle.ForeColor = Color.Black
        letAllowStatus = True
        ' Set again after the clearing step, so the next call always takes the 14 by 20 clearing
        ' branch.
        pufferFile = "\rezept.csv"
        connectionTestStatus = True
        ' The dialog result is not examined in this method.
        OpenFileDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Manual search: CheckedListOnOff shows the list afterwards, and choosePortA False stops
    ''' Portsearch from connecting by itself.
    ''' </summary>
    Private Sub comportSearch_Click(sender As Object, e As EventArgs) Handles McomportSearch.Click
        deleteData.Visible = False
        GroupBox1.Visible = False
        choosePortA = False
        choosePort = 0
        CheckedListOnOff = True
        Portsearch()
    End Sub

    ''' <summary>
    ''' Makes the checked list act as a single choice. Every item is unchecked, then only the
    ''' selected one is checked.
    ''' </summary>
    Private Sub CheckedListBox1_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        'Eine Checkbox auswählen
        newcheck = CheckedListBox1.SelectedIndex
        For i As Integer = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemCheckState(i, CheckState.Unchecked)
        Next
        CheckedListBox1.SetItemCheckState(newcheck, CheckState.Checked)
        ' Stores the full displayed device name. TestChosenPort later takes the port name out of
        ' it.
        portNameCheck = CheckedListBox1.SelectedItem
        CheckedListBox1.Visible = False
        transferTest.Enabled = True
    End Sub

    ''' <summary>
    ''' Manual connection test for the port chosen in the list.
    ''' </summary>
    Private Sub transferTest_Click(sender As Object, e As EventArgs) Handles transferTest.Click
        allowTest = True
        TestChosenPort()
    End Sub

    ''' <summary>
    ''' Puts the chosen port alone into PortNameList2 and starts connectionRoutine with it.
    ''' </summary>
    Private Sub TestChosenPort() 'Test mit bestimmter Com-port
        Dim readyForTest() As String
        Dim realTransfer As String
        Dim transferNumeric As Integer
        CheckedListBox1.Items.Clear()

        CheckedListBox1.Visible = False
        ' Clears slots 0 to 200 one at a time, so no port names from an earlier search are left.
        For i As Integer = 0 To 200
            Array.Clear(PortNameList2, i, 1)
        Next

        ' Takes the last word of the device name and strips the parentheses. For example, "USB
        ' Serial Port (COM4)" becomes "(COM4)" and then "COM4".
        readyForTest = Split(portNameCheck, " ")
        transferNumeric = UBound(readyForTest)
        PortNameList2(0) = readyForTest(transferNumeric).Replace("(", "")
        PortNameList2(0) = PortNameList2(0).Replace(")", "")
        ReceivedData = ""
        treatStatus = 0
        choosePort = 2
        portListCount = 0
        transferTest.Enabled = False
        ' The 0 and 1 here convert to False and True. This is the same state as the automatic path
        ' in Portsearch.
        connectionTestStatus = 0
        generalSendStatus = 1
        connectionRoutine()
    End Sub

    ''' <summary>
    ''' Automatic search: keeps the list hidden and sets choosePortA, so Portsearch ends by calling
    ''' connectionRoutine itself.
    ''' </summary>
    Private Sub AcomportSearch_Click(sender As Object, e As EventArgs) Handles AcomportSearch.Click
        allowTest = True
        CheckedListBox1.Visible = 0
        CheckedListOnOff = 0
        choosePortA = True
        choosePort = 0
        Portsearch()
    End Sub

    ''' <summary>
    ''' Builds an empty 7 by 100 PLU table with codes in column 0 and column headers chosen by
    ''' language and unit, and makes it the file to save as plu.csv.
    ''' </summary>
    Private Sub PLUErstellenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PLUErstellenToolStripMenuItem.Click
        Dim x As Integer
        Dim y As Integer
        Dim g As Integer
        pufferFile = "\plu.csv"
        autoSave.Enabled = True
        SpeichernToolStripMenuItem.Enabled = True
        dataWriter.Enabled = True
        pluOrReceipeStatus = 0
        strFile1 = Nothing

        DataGridView1.ColumnCount = 7
        DataGridView1.RowCount = 100
        saveCsvStatus = True
        ' Column 0 is editable while the grid is filled and locked again at the end, so users
        ' cannot change the codes.
        DataGridView1.Columns(0).ReadOnly = False
        DataGridView1.CurrentCell = DataGridView1.Item(0, 0)
        DataGridView1.AutoResizeColumns()
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ' All 700 cells are blanked before the codes are written, removing values left from any
        ' earlier file.
        For y = 0 To 6
            For x = 0 To 99
                DataGridView1.Rows(x).Cells(y).Value = ""
            Next
        Next

        For x = 0 To 99
            ' Three-digit codes: row 0 gets "001", row 99 gets "100".
            DataGridView1.Rows(x).Cells(0).Value = Format(x + 1, "000")
            DataGridView1.Rows(x).Cells(0).Style.BackColor = Color.LemonChiffon
            DataGridView1.Rows(x).Cells(0).Style.ForeColor = Color.Black

            DataGridView1.Rows(x).Cells(1).Style.BackColor = Color.LightYellow
            DataGridView1.Rows(x).Cells(1).Style.ForeColor = Color.Black
        Next

        ' Styles only row 20, columns 2 to 6, with the same colours as the default cell style set
        ' below.
        For g = 2 To 6
            DataGridView1.Rows(20).Cells(g).Style.BackColor = Color.Ivory
            DataGridView1.Rows(20).Cells(g).Style.ForeColor = Color.Black
        Next

        DataGridView1.DefaultCellStyle.Font = New Font("Arial", 12, FontStyle.Bold)
        DataGridView1.DefaultCellStyle.ForeColor = Color.Black
        DataGridView1.DefaultCellStyle.BackColor = Color.Ivory
        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.LightGray
        DataGridView1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        'Vista
        DataGridView1.EnableHeadersVisualStyles = False
        DataGridView1.ColumnHeadersDefaultCellStyle.Font = New Font("Arial", 14, FontStyle.Bold)
        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.Gainsboro
        DataGridView1.ColumnHeadersDefaultCellStyle.ForeColor = Color.Black

        ' Headers change only when allowHeader is set. The unitsConvert values 1, 2 and 3 select
        ' g, kg and lb. Any other value leaves the existing headers unchanged.
        If allowHeader = True Then
            If settingLanguage = 0 Then
                If unitsConvert = 1 Then
                    DataGridView1.Columns(0).HeaderText = "PLU Code"
                    DataGridView1.Columns(1).HeaderText = "Designation"
                    DataGridView1.Columns(2).HeaderText = "Reference weight (g)"
                    DataGridView1.Columns(3).HeaderText = "Tara (g)"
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
                    DataGridView1.Columns(2).HeaderText = "Poids référence (g)"
                    DataGridView1.Columns(3).HeaderText = "Tare (g)"
                    DataGridView1.Columns(4).HeaderText = "Poids nominal      (g | pièce)"
                    DataGridView1.Columns(5).HeaderText = "Tolérence plus     (g | pièce)"
                    DataGridView1.Columns(6).HeaderText = "Tolérence moins    (g | pièce)"
                ElseIf unitsConvert = 2 Then
                    DataGridView1.Columns(0).HeaderText = "Code PLU"
                    DataGridView1.Columns(1).HeaderText = "Désignation"
                    DataGridView1.Columns(2).HeaderText = "Poids référence (kg)"
                    DataGridView1.Columns(3).HeaderText = "Tare (kg)"
                    DataGridView1.Columns(4).HeaderText = "Poids nominal      (kg | pièce)"
                    DataGridView1.Columns(5).HeaderText = "Tolérence plus     (kg | pièce)"
                    DataGridView1.Columns(6).HeaderText = "Tolérence moins    (kg | pièce)"
                ElseIf unitsConvert = 3 Then
                    DataGridView1.Columns(0).HeaderText = "Code PLU"
                    DataGridView1.Columns(1).HeaderText = "Désignation"
                    DataGridView1.Columns(2).HeaderText = "Poids référence (lb)"
                    DataGridView1.Columns(3).HeaderText = "Tare (lb)"
                    DataGridView1.Columns(4).HeaderText = "Poids nominal       (lb | pièce)"
                    DataGridView1.Columns(5).HeaderText = "Tolérence plus      (lb | pièce)"
                    DataGridView1.Columns(6).HeaderText = "Tolérence moins     (lb | pièce)"
                End If
            End If
        End If

        ' Locks the generated codes. pluOrReceipeStatus is set to 0 again, the same value set at
        ' the start.
        DataGridView1.Columns(0).ReadOnly = True
        pluOrReceipeStatus = 0
    End Sub

End Class
