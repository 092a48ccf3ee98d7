' Writes the \plu.csv or \rezept.csv grid of the form to a semicolon-separated file in the user's
' Documents folder, then reads that file back. SaveCsv picks the layout from pufferFile and fixes
' the grid's shape. It builds a DataTable whose column names are the grid's header texts and whose
' rows are the cell values; for \plu.csv it may first scale weights by 1000 or 453.59237. It
' passes the table to Export, then calls readPlu or readRecipe on the same path, so writing must
' finish before the read-back starts. Along the way it sets form-level state that other code
' shares: saveCsvStatus, dontShow, pluOrReceipeStatus, lastFile, dataGridTab1 and folder.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub SaveCsv()

        Dim newarrayD(102) As Double
        ' save is the one table that gets exported and kept in dataGridTab1. Its columns are added
        ' only inside whichever of the two blocks below runs.
        Dim save As New DataTable
        Dim exactValue As Double
        ' Holds the text of each \plu.csv cell before any row goes into save. Its bounds are
        ' larger than needed: only rows 0–99 and columns 0–6 are filled or read.
        Dim newarray(102, 8) As String
        Dim stringX As String

        ' Both flags are set before any work starts. dontShow goes back to False only in the last
        ' step of this method. saveCsvStatus is not reset anywhere in this method.
        saveCsvStatus = True
        dontShow = True

            ' Styling is applied on every save, before the table is read. It changes only how the
            ' grid looks, not its cell values.
            DataGridView1.DefaultCellStyle.Font = New Font("Arial", 12, FontStyle.Bold)
            DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            DataGridView1.DefaultCellStyle.BackColor = Color.Ivory
            DataGridView1.DefaultCellStyle.SelectionBackColor = Color.LightGray
            DataGridView1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.EnableHeadersVisualStyles = False

            DataGridView1.ColumnHeadersDefaultCellStyle.Font = New Font("Arial", 14, FontStyle.Bold)
            DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.Gainsboro
            DataGridView1.ColumnHeadersDefaultCellStyle.ForeColor = Color.Black

        ' Any exception in this block, such as Double.Parse failing on a non-numeric cell, ends
        ' the block with no message. The rows are then not added and lastFile keeps its old value,
        ' but Export below still runs with whatever the table holds.
        Try
            ' The test is exact and case-sensitive. The leading backslash lets pufferFile be
            ' appended straight to the Documents path at the export step. Any other value skips
            ' this whole block.
            If pufferFile = "\plu.csv" Then
                ' Setting ColumnCount and RowCount adds or removes grid columns and rows. This
                ' matches the grid to the fixed loops below (columns 0–6, rows 0–99), which would
                ' otherwise index past its end.
                DataGridView1.ColumnCount = 7
                DataGridView1.RowCount = 100
                ' Set here and set again just before readPlu, so it is 0 both while the table is
                ' built and during the read-back.
                pluOrReceipeStatus = 0

                'write the Header 
                If allowHeader = True Then
                    ' Headers are rewritten only when allowHeader is True; otherwise the current
                    ' header texts stay and become the CSV column names. unitsConvert selects the
                    ' unit shown: 1 grams, 2 kilograms, 3 pounds. A settingLanguage or
                    ' unitsConvert value outside these cases leaves the headers as they were.
                    If settingLanguage = 0 Then 'English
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


                    ElseIf settingLanguage = 1 Then 'German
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

                    ElseIf settingLanguage = 2 Then 'French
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

                Dim i As Integer
                Dim head As String
                ' Each header text becomes a DataTable column name, so the first line of the file
                ' is in the chosen language and unit. If two headers are equal, Add throws
                ' DuplicateNameException and the Catch below ends the block.
                For i = 0 To 6
                    head = DataGridView1.Columns(i).HeaderText
                    save.Columns.Add(head)
                Next

                ' All 100 rows are read into newarray before any row is added to save.
                For i = 0 To 99
                    ' Only unitsConvert = 1 scales values to grams; with 2 or 3 every cell is
                    ' copied as typed. Inside it, kgOrlb chooses the factor: 1 copies unchanged, 2
                    ' multiplies by 1000, 3 multiplies by 453.59237.
                    If unitsConvert = 1 Then
                        If kgOrlb = 1 Then
                            ' Cell values go into a String array, so VB converts each one to text
                            ' implicitly. A cell with no value stays Nothing and is later written
                            ' as an empty field.
                            newarray(i, 0) = DataGridView1.Rows(i).Cells(0).Value
                            newarray(i, 1) = DataGridView1.Rows(i).Cells(1).Value
                            newarray(i, 2) = DataGridView1.Rows(i).Cells(2).Value
                            newarray(i, 3) = DataGridView1.Rows(i).Cells(3).Value
                            newarray(i, 4) = DataGridView1.Rows(i).Cells(4).Value
                            newarray(i, 5) = DataGridView1.Rows(i).Cells(5).Value
                            newarray(i, 6) = DataGridView1.Rows(i).Cells(6).Value
                        ElseIf kgOrlb = 2 Then
                            ' Comparing with = Nothing is late-bound in VB, so both a cell with no
                            ' value and an empty string count as empty. When column 2 holds a
                            ' value, columns 4–6 are copied as typed; only when column 2 is empty
                            ' are they scaled.
                            If Not DataGridView1.Rows(i).Cells(2).Value = Nothing Then
                                newarray(i, 4) = DataGridView1.Rows(i).Cells(4).Value
                                newarray(i, 5) = DataGridView1.Rows(i).Cells(5).Value
                                newarray(i, 6) = DataGridView1.Rows(i).Cells(6).Value

                            Else
                                ' Input may use a comma or a dot as the decimal mark, in every
                                ' language. The comma is replaced and the number read without the
                                ' machine's culture, so "1,5" and "1.5" become 1.5 and are stored as
                                ' "1500".
                                If settingLanguage = 0 Then
                                    If Not DataGridView1.Rows(i).Cells(4).Value = Nothing Then
                                        stringX = DataGridView1.Rows(i).Cells(4).Value
                                        stringX = stringX.Replace(",", ".")
                                        exactValue = Double.Parse(stringX, Globalization.CultureInfo.InvariantCulture)
                                        ' CStr formats the product using the current culture, just
                                        ' as the implicit Double-to-String conversion in the
                                        ' German and French branches does.
                                        newarray(i, 4) = CStr(exactValue * 1000)
                                    End If

                                    If Not DataGridView1.Rows(i).Cells(5).Value = Nothing Then
                                        stringX = DataGridView1.Rows(i).Cells(5).Value
                                        stringX = stringX.Replace(",", ".")
                                        exactValue = Double.Parse(stringX, Globalization.CultureInfo.InvariantCulture)
                                        newarray(i, 5) = CStr(exactValue * 1000)
                                    End If

                                    If Not DataGridView1.Rows(i).Cells(6).Value = Nothing Then
                                        stringX = DataGridView1.Rows(i).Cells(6).Value
                                        stringX = stringX.Replace(",", ".")
                                        exactValue = Double.Parse(stringX, Globalization.CultureInfo.InvariantCulture)
                                        newarray(i, 6) = CStr(exactValue * 1000)
                                    End If


                                ElseIf settingLanguage = 1 Then
                                    ' German and French cells are read in the same way as English
                                    ' ones, in one line each.
                                    If Not DataGridView1.Rows(i).Cells(4).Value = Nothing Then
                                        ' The Double result turns into text when stored in the
                                        ' String array. For example, "2,5" in column 4 is stored
                                        ' as 2500.
                                        newarray(i, 4) = Double.Parse(DataGridView1.Rows(i).Cells(4).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * 1000
                                    End If
                                    If Not DataGridView1.Rows(i).Cells(5).Value = Nothing Then
                                        newarray(i, 5) = Double.Parse(DataGridView1.Rows(i).Cells(5).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * 1000
                                    End If
                                    If Not DataGridView1.Rows(i).Cells(6).Value = Nothing Then
                                        newarray(i, 6) = Double.Parse(DataGridView1.Rows(i).Cells(6).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * 1000
                                    End If

                                ElseIf settingLanguage = 2 Then
                                    If Not DataGridView1.Rows(i).Cells(4).Value = Nothing Then
                                        newarray(i, 4) = Double.Parse(DataGridView1.Rows(i).Cells(4).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * 1000
                                    End If
                                    If Not DataGridView1.Rows(i).Cells(5).Value = Nothing Then
                                        newarray(i, 5) = Double.Parse(DataGridView1.Rows(i).Cells(5).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * 1000
                                    End If
                                    If Not DataGridView1.Rows(i).Cells(6).Value = Nothing Then
                                        newarray(i, 6) = Double.Parse(DataGridView1.Rows(i).Cells(6).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * 1000
                                    End If
                                End If
                            End If

                            ' Columns 2 and 3 are scaled whenever they hold a value, whatever the
                            ' column-2 test above decided for columns 4–6. For example, column 2
                            ' "0,012" gives 12 and column 3 "0.5" gives 500.
                            If settingLanguage = 0 Then
                                If Not DataGridView1.Rows(i).Cells(2).Value = Nothing Then
                                    stringX = DataGridView1.Rows(i).Cells(2).Value
                                    stringX = stringX.Replace(",", ".")
                                    exactValue = Double.Parse(stringX, Globalization.CultureInfo.InvariantCulture)
                                    newarray(i, 2) = CStr(exactValue * 1000)
                                End If

                                If Not DataGridView1.Rows(i).Cells(3).Value = Nothing Then
                                    stringX = DataGridView1.Rows(i).Cells(3).Value
                                    stringX = stringX.Replace(",", ".")
                                    exactValue = Double.Parse(stringX, Globalization.CultureInfo.InvariantCulture)
                                    newarray(i, 3) = CStr(exactValue * 1000)
                                End If

                            ElseIf settingLanguage = 1 Then
                                If Not DataGridView1.Rows(i).Cells(2).Value = Nothing Then
                                    newarray(i, 2) = Double.Parse(DataGridView1.Rows(i).Cells(2).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * 1000
                                End If

                                If Not DataGridView1.Rows(i).Cells(3).Value = Nothing Then
                                    newarray(i, 3) = Double.Parse(DataGridView1.Rows(i).Cells(3).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * 1000
                                End If

                            ElseIf settingLanguage = 2 Then
                                If Not DataGridView1.Rows(i).Cells(2).Value = Nothing Then
                                    newarray(i, 2) = Double.Parse(DataGridView1.Rows(i).Cells(2).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * 1000
                                End If

                                If Not DataGridView1.Rows(i).Cells(3).Value = Nothing Then
                                    newarray(i, 3) = Double.Parse(DataGridView1.Rows(i).Cells(3).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * 1000
                                End If
                            End If

                            ' Columns 0 and 1 are never scaled. They are copied last, after the
                            ' numeric columns have been parsed.
                            newarray(i, 0) = DataGridView1.Rows(i).Cells(0).Value
                            newarray(i, 1) = DataGridView1.Rows(i).Cells(1).Value


                        ElseIf kgOrlb = 3 Then
                            ' Same structure as the kgOrlb = 2 branch, but the factor is
                            ' 453.59237, the number of grams in one pound.
                            If Not DataGridView1.Rows(i).Cells(2).Value = Nothing Then
                                newarray(i, 4) = DataGridView1.Rows(i).Cells(4).Value
                                newarray(i, 5) = DataGridView1.Rows(i).Cells(5).Value
                                newarray(i, 6) = DataGridView1.Rows(i).Cells(6).Value
                            Else
                                If settingLanguage = 0 Then
                                    If Not DataGridView1.Rows(i).Cells(4).Value = Nothing Then
                                        stringX = DataGridView1.Rows(i).Cells(4).Value
                                        stringX = stringX.Replace(",", ".")
                                        exactValue = Double.Parse(stringX, Globalization.CultureInfo.InvariantCulture)
                                        ' For example, "2" gives 2 × 453.59237 = 907.18474.
                                        ' Nothing is rounded, so the file can hold long decimal
                                        ' fractions.
                                        newarray(i, 4) = CStr(exactValue * (453.59237))
                                    End If

                                    If Not DataGridView1.Rows(i).Cells(5).Value = Nothing Then
                                        stringX = DataGridView1.Rows(i).Cells(5).Value
                                        stringX = stringX.Replace(",", ".")
                                        exactValue = Double.Parse(stringX, Globalization.CultureInfo.InvariantCulture)
                                        newarray(i, 5) = CStr(exactValue * (453.59237))
                                    End If

                                    If Not DataGridView1.Rows(i).Cells(6).Value = Nothing Then
                                        stringX = DataGridView1.Rows(i).Cells(6).Value
                                        stringX = stringX.Replace(",", ".")
                                        exactValue = Double.Parse(stringX, Globalization.CultureInfo.InvariantCulture)
                                        newarray(i, 6) = CStr(exactValue * (453.59237))
                                    End If
                                ElseIf settingLanguage = 1 Then
                                    If Not DataGridView1.Rows(i).Cells(4).Value = Nothing Then
                                        newarray(i, 4) = Double.Parse(DataGridView1.Rows(i).Cells(4).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * (453.59237)
                                    End If
                                    If Not DataGridView1.Rows(i).Cells(5).Value = Nothing Then
                                        newarray(i, 5) = Double.Parse(DataGridView1.Rows(i).Cells(5).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * (453.59237)
                                    End If
                                    If Not DataGridView1.Rows(i).Cells(6).Value = Nothing Then
                                        newarray(i, 6) = Double.Parse(DataGridView1.Rows(i).Cells(6).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * (453.59237)
                                    End If
                                ElseIf settingLanguage = 2 Then
                                    If Not DataGridView1.Rows(i).Cells(4).Value = Nothing Then
                                        newarray(i, 4) = Double.Parse(DataGridView1.Rows(i).Cells(4).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * (453.59237)
                                    End If
                                    If Not DataGridView1.Rows(i).Cells(5).Value = Nothing Then
                                        newarray(i, 5) = Double.Parse(DataGridView1.Rows(i).Cells(5).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * (453.59237)
                                    End If
                                    If Not DataGridView1.Rows(i).Cells(6).Value = Nothing Then
                                        newarray(i, 6) = Double.Parse(DataGridView1.Rows(i).Cells(6).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * (453.59237)
                                    End If
                                End If

                            End If

                            ' As in the kgOrlb = 2 branch, columns 2 and 3 are scaled whenever
                            ' they hold a value, apart from the test that governs columns 4–6.
                            If settingLanguage = 0 Then
                                If Not DataGridView1.Rows(i).Cells(2).Value = Nothing Then
                                    stringX = DataGridView1.Rows(i).Cells(2).Value
                                    stringX = stringX.Replace(",", ".")
                                    exactValue = Double.Parse(stringX, Globalization.CultureInfo.InvariantCulture)
                                    newarray(i, 2) = CStr(exactValue * (453.59237))
                                End If

                                If Not DataGridView1.Rows(i).Cells(3).Value = Nothing Then
                                    stringX = DataGridView1.Rows(i).Cells(3).Value
                                    stringX = stringX.Replace(",", ".")
                                    exactValue = Double.Parse(stringX, Globalization.CultureInfo.InvariantCulture)
                                    newarray(i, 3) = CStr(exactValue * (453.59237))
                                End If
                            ElseIf settingLanguage = 1 Then
                                If Not DataGridView1.Rows(i).Cells(2).Value = Nothing Then
                                    newarray(i, 2) = Double.Parse(DataGridView1.Rows(i).Cells(2).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * (453.59237)
                                End If
                                If Not DataGridView1.Rows(i).Cells(3).Value = Nothing Then
                                    newarray(i, 3) = Double.Parse(DataGridView1.Rows(i).Cells(3).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * (453.59237)
                                End If
                            ElseIf settingLanguage = 2 Then
                                If Not DataGridView1.Rows(i).Cells(2).Value = Nothing Then
                                    newarray(i, 2) = Double.Parse(DataGridView1.Rows(i).Cells(2).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * (453.59237)
                                End If
                                If Not DataGridView1.Rows(i).Cells(3).Value = Nothing Then
                                    newarray(i, 3) = Double.Parse(DataGridView1.Rows(i).Cells(3).Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) * (453.59237)
                                End If
                            End If

                            newarray(i, 0) = DataGridView1.Rows(i).Cells(0).Value
                            newarray(i, 1) = DataGridView1.Rows(i).Cells(1).Value
                        End If

                    ElseIf unitsConvert = 2 Then
                        ' With unitsConvert 2 or 3 the grid text goes out unchanged. Any
                        ' unitsConvert outside 1–3 leaves every column of the row as Nothing,
                        ' which is written as a line of delimiters only.
                        newarray(i, 0) = DataGridView1.Rows(i).Cells(0).Value
                        newarray(i, 1) = DataGridView1.Rows(i).Cells(1).Value
                        newarray(i, 2) = DataGridView1.Rows(i).Cells(2).Value
                        newarray(i, 3) = DataGridView1.Rows(i).Cells(3).Value
                        newarray(i, 4) = DataGridView1.Rows(i).Cells(4).Value
                        newarray(i, 5) = DataGridView1.Rows(i).Cells(5).Value
                        newarray(i, 6) = DataGridView1.Rows(i).Cells(6).Value
                    ElseIf unitsConvert = 3 Then
                        newarray(i, 0) = DataGridView1.Rows(i).Cells(0).Value
                        newarray(i, 1) = DataGridView1.Rows(i).Cells(1).Value
                        newarray(i, 2) = DataGridView1.Rows(i).Cells(2).Value
                        newarray(i, 3) = DataGridView1.Rows(i).Cells(3).Value
                        newarray(i, 4) = DataGridView1.Rows(i).Cells(4).Value
                        newarray(i, 5) = DataGridView1.Rows(i).Cells(5).Value
                        newarray(i, 6) = DataGridView1.Rows(i).Cells(6).Value
                    End If

                Next

                ' Empty rows are added too. So when this block completes, the file has exactly 100
                ' data lines after the header.
                For i = 0 To 99
                    save.Rows.Add(newarray(i, 0), newarray(i, 1), newarray(i, 2), newarray(i, 3), newarray(i, 4), newarray(i, 5), newarray(i, 6))
                Next
                ' Set only after every row is in save, so lastFile names \plu.csv only for a table
                ' that was fully built.
                lastFile = "\plu.csv"
            End If
        Catch ex As Exception

        End Try

        ' This is a separate Try, so an exception in the \plu.csv block does not stop it. Still,
        ' at most one block does any work, because pufferFile matches at most one name.
        Try
            If pufferFile = "\rezept.csv" Then
                ' 14 columns and 20 rows fit the grid to the loops below. Headers are not set in
                ' this method, so the grid's current header texts become the column names, with
                ' the same DuplicateNameException rule as above.
                DataGridView1.ColumnCount = 14
                DataGridView1.RowCount = 20
                pluOrReceipeStatus = 1

                Dim i As Integer
                Dim head As String
                For i = 0 To 13
                    head = DataGridView1.Columns(i).HeaderText
                    save.Columns.Add(head)
                Next

                For i = 0 To 19
                    ' Each row supplies all 14 cells in column order. No unit conversion is done
                    ' in this layout.
                    save.Rows.Add(DataGridView1.Rows(i).Cells(0).Value, DataGridView1.Rows(i).Cells(1).Value, DataGridView1.Rows(i).Cells(2).Value, DataGridView1.Rows(i).Cells(3).Value, DataGridView1.Rows(i).Cells(4).Value, DataGridView1.Rows(i).Cells(5).Value, DataGridView1.Rows(i).Cells(6).Value, DataGridView1.Rows(i).Cells(7).Value, DataGridView1.Rows(i).Cells(8).Value, DataGridView1.Rows(i).Cells(9).Value, DataGridView1.Rows(i).Cells(10).Value, DataGridView1.Rows(i).Cells(11).Value, DataGridView1.Rows(i).Cells(12).Value, DataGridView1.Rows(i).Cells(13).Value)
                Next
                ' Set only after all 20 rows have been added.
                lastFile = "\rezept.csv"
            End If
        Catch ex As Exception

        End Try

        ' dataGridTab1 points to the same DataTable object as save, not a copy. It therefore holds
        ' exactly what is exported, even a table with no rows or no columns.
        dataGridTab1 = save

        ' folder is a form-level field and is reassigned on every save.
        folder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        ' Export runs whatever the blocks above managed to do. If pufferFile matches neither name,
        ' save has no columns and the file gets a single empty line. An exception from Export is
        ' not caught in this method, so it ends SaveCsv with dontShow still True.
        Export(save, folder & pufferFile, ";")

        ' The file is read back from the full path just written. Export's Using block has already
        ' closed the writer, so all lines are on disk before readPlu opens the file.
        If pufferFile = "\plu.csv" Then
            pluOrReceipeStatus = 0
            readPlu(folder & pufferFile)
        End If

        ' Same read-back for the \rezept.csv layout, with pluOrReceipeStatus set to 1 first.
        If pufferFile = "\rezept.csv" Then
            pluOrReceipeStatus = 1
            readRecipe(folder & pufferFile)
        End If

        Try
            ' Column 0 is made read-only after the reload. dontShow returns to False only if this
            ' line succeeds; an exception here, such as a grid with no columns, leaves it True.
            DataGridView1.Columns(0).ReadOnly = True
            dontShow = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the table as text: the column names on the first line, then one line a row, the
    ''' fields joined by delimiter. readPlu and readRecipe read such a file back.
    ''' </summary>
    Private Sub Export(ByVal table As DataTable, ByVal path As String, ByVal delimiter As String)
        ' False means any existing file is overwritten, not appended to. The Using block closes
        ' and flushes the writer even when an exception occurs.
        Using writer As New System.IO.StreamWriter(path, False)
            Dim names As New List(Of String)
            ' Names are gathered in table column order, so the header line matches the field order
            ' of every row.
            For Each column As DataColumn In table.Columns
                names.Add(column.ColumnName)
            Next
            ' For example, columns "PLU Code" and "Designation" with ";" give the first line "PLU
            ' Code;Designation".
            writer.WriteLine(String.Join(delimiter, names))
            For Each row As DataRow In table.Rows
                ' String.Join over ItemArray writes each value's ToString text, and DBNull becomes
                ' an empty field. For example, a row of 12, empty and 250 is written as "12;;250".
                ' Fields are not quoted, so a value that itself contains the delimiter reads back
                ' as two fields.
                writer.WriteLine(String.Join(delimiter, row.ItemArray))
            Next
        End Using
    End Sub

End Class
