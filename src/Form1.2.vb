' Loads two kinds of semicolon-separated files into DataGridView1: PLU files of seven fields per
' line and recipe files of fourteen. Each record also becomes a framed transmit string, kept in
' strWriterP or strWriterR. Each reader sizes and styles the grid, sets localized headers from
' settingLanguage, then reads every line into a local matrix whose row 0 is the file's first line.
' A second pass starts at row 1 and builds strings that start with '<K080K' or '<K081K', join
' fields with ';' and end with '>'. Both readers share fileTrueOrFalse, which gates the first-line
' field check, and strWriterMaxIndex, which holds the line count of the file read last.
Imports System.IO
Imports System.IO.Ports.SerialPort
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads a PLU file whose first line is a header and each later line one record. On success,
    ''' strWriterP(1) onward hold the framed records and the grid shows them. Errors while sizing
    ''' the grid, colouring rows or reading the file are swallowed, so the method can return with
    ''' the grid only partly updated.
    ''' </summary>
    Private Sub readPlu(ByVal filePlu As String)
        'Déclaration des variables
        Dim intElementCount As Integer ' Le nombre des élements
        Dim MaxIndex As Integer
        ' Rows 0 to 105 take the file's lines in order; columns 0 to 6 take the seven fields of
        ' each line.
        Dim strArray(105, 6) As String
        Dim strLine As String
        ' Last field index of a PLU line; every line is padded to it before being copied.
        Dim MaxCol As Integer = 6
        Dim i As Integer = 0
        ' Every field that is sent has its commas replaced by points, so a weight written as 12,5
        ' in the file is sent as 12.5.
        Dim c As String = ","
        Dim p As String = "."
        Dim j As Integer = 1
        Dim z As Integer = 0
        Dim y As Integer = 0
        ' Holds the split fields of one line and is reused for every line without being cleared;
        ' the padding step below refreshes indices up to MaxCol.
        Dim strArrayTemp(102) As String

        CheckedListBox1.Visible = False
        'Modifie la propriété Columncount avec le nombre de colonnes du tableau
        Try
            ' Seven grid columns match the seven fields of a PLU line. Record j is shown in grid
            ' row j-1, so the 100 rows cover records 1 to 100.
            DataGridView1.ColumnCount = 7
            DataGridView1.RowCount = 100
        Catch ex As Exception

        End Try


        ' The default style applies to every cell; the code and designation columns get their own
        ' colours further down.
        DataGridView1.DefaultCellStyle.Font = New Font("Arial", 12, FontStyle.Bold)
        DataGridView1.DefaultCellStyle.ForeColor = Color.Black
        DataGridView1.DefaultCellStyle.BackColor = Color.Ivory
        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.LightGray
        DataGridView1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.EnableHeadersVisualStyles = False
        DataGridView1.ColumnHeadersDefaultCellStyle.Font = New Font("Arial", 14, FontStyle.Bold)
        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.Gainsboro
        DataGridView1.ColumnHeadersDefaultCellStyle.ForeColor = Color.Black
        ' Localized headers are set only when allowHeader is True. settingLanguage chooses English
        ' (0), German (1) or French (2), and unitsConvert chooses g (1), kg (2) or lb (3) for the
        ' weight columns. Any other value leaves the headers as they were.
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
                    DataGridView1.Columns(4).HeaderText = "Poids nominal      (lb | pièce)"
                    DataGridView1.Columns(5).HeaderText = "Tolérence plus     (lb | pièce)"
                    DataGridView1.Columns(6).HeaderText = "Tolérence moins    (lb | pièce)"
                End If
            End If
        End If

        'Lignes de gridview de couleur différente
        Try
            ' Colours the code and designation cells of all 100 rows; an error here stops the
            ' colouring only, and loading continues.
            For i = 0 To 99 Step 1
                DataGridView1.Rows(i).Cells(0).Style.BackColor = Color.LemonChiffon
                DataGridView1.Rows(i).Cells(0).Style.ForeColor = Color.Black

                DataGridView1.Rows(i).Cells(1).Style.BackColor = Color.LightYellow
                DataGridView1.Rows(i).Cells(1).Style.ForeColor = Color.Black
            Next
        Catch ex As Exception

        End Try


        ' Column 0 cannot be edited in the grid; the other columns stay editable.
        DataGridView1.Columns(0).ReadOnly = True
        ' The colouring loop above leaves i past the last row; the file is read into strArray from 0.
        i = 0

        'Lire le fichier csv pour pouvoir écrire dans le matrice strArray
        Try
            ' ReadLine returns each line as a whole, so the fields are split on semicolons by hand
            ' below rather than by the parser's delimiter setting.
            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(filePlu) ' A utiliser en remplacement de streamreader
                'Defines Delimeter
                With MyReader
                    .TextFieldType = FileIO.FieldType.Delimited 'type delimeter; fieldwidths à utiliser si longueur de caractère est constante
                    .Delimiters = New String() {filePlu} 'quelles sont les caractères se trouvent entre les valeurs?
                    .TrimWhiteSpace = True 'enlever les espace
                End With

                Do Until MyReader.EndOfData
                    'lecture du fichier avec la méthode ReadLine

                    strLine = MyReader.ReadLine()
                    ' Split keeps empty fields, so 'a;;b' gives three elements with an empty
                    ' middle one, and a line without ';' gives a single element.
                    Dim strArrayTransmit As String() = strLine.Split(";")

                    intElementCount = UBound(strArrayTransmit) 'Pour obtenir le nombre absolu d'un tableau il faut ajouter 1
                    ' A line is rejected only when its last index is not 6 and fileTrueOrFalse is
                    ' still True, which can only be the first line. Leaving here keeps
                    ' strWriterMaxIndex from the previous load and fills no grid data.
                    If intElementCount <> 6 Then
                        If fileTrueOrFalse = True Then
                            If settingLanguage = 0 Then

                                MsgBox("Wrong File", MsgBoxStyle.Information, "COMPACT SCALE")
                                Exit Sub
                            ElseIf settingLanguage = 1 Then
                                MsgBox("Falsche Datei", MsgBoxStyle.Information)
                                Exit Sub
                            ElseIf settingLanguage = 2 Then
                                MsgBox("Mauvais fichier", MsgBoxStyle.Information, "BALANCE COMPACTE")
                                Exit Sub
                            End If

                        End If

                    End If
                    ' Cleared after every line, so later lines with another field count are padded
                    ' rather than rejected. The caller must set the flag to True again before each
                    ' file that should be checked.
                    fileTrueOrFalse = False

                    'Ecrire dans la matrice strArrayTemp sans la dernière information <CR><LF>
                    While z <= intElementCount
                        ' Copies every split field, including any beyond MaxCol; only indices 0 to
                        ' MaxCol are used afterwards.
                        strArrayTemp(z) = strArrayTransmit(z)
                        z = z + 1
                    End While

                    z = 0
                    ' Pads short lines with empty strings so that values left from a longer
                    ' earlier line never reach strArray. For example, 'A;B;C' has last index 2, so
                    ' indices 3 to 6 become empty.
                    If intElementCount < MaxCol Then
                        While intElementCount <> MaxCol
                            intElementCount = intElementCount + 1
                            strArrayTemp(intElementCount) = ""
                        End While
                    End If

                    ' Row i of strArray receives the seven padded fields; row 0 is the file's
                    ' first line.
                    For y = 0 To MaxCol Step 1
                        If strArrayTemp(y) = "" Then
                            If noZeroFill = True Then
                                strArray(i, y) = ""
                            Else
                                strArray(i, y) = ""
                            End If
                        Else
                            strArray(i, y) = strArrayTemp(y)
                        End If

                    Next
                    ' i counts the lines read so far, the first line included, and is the next
                    ' free row of strArray.
                    i = i + 1

                Loop
            End Using

            ' strWriterMaxIndex is the total line count, first line included. More than 103 lines
            ' rejects the file before anything is shown or converted.
            strWriterMaxIndex = i
            If strWriterMaxIndex > 103 Then
                If settingLanguage = 0 Then
                    MsgBox("Error in PLU file", MsgBoxStyle.Critical, "COMPACT SCALE")
                    Exit Sub
                ElseIf settingLanguage = 1 Then
                    MsgBox("Fehler in der PLU Datei", MsgBoxStyle.Critical)
                    Exit Sub
                ElseIf settingLanguage = 2 Then
                    MsgBox("Erreur au niveau du fichier PLU", MsgBoxStyle.Critical, "BALANCE COMPACTE")
                    Exit Sub
                End If
            End If
            i = 0

        Catch ex As Exception

        End Try

        ' Unless dontShow is set, the file's first line becomes the column headers, replacing the
        ' localized text even when allowHeader set it.
        If dontShow = False Then
            For i = 0 To 6 Step 1
                DataGridView1.Columns(i).HeaderText = strArray(0, i)
            Next
        End If


        ' Records are rows 1 to strWriterMaxIndex of strArray. The last j is one past the final
        ' record; that row was never filled, its code compares equal to an empty string, and the
        ' blank-code exit ends the method there.
        Try

            'Ecrire dans le Gridview
            For j = 1 To strWriterMaxIndex Step 1
                ' Each PLU string starts with '<K080K'; fields follow separated by ';' and the
                ' string closes with '>'.
                Dim strBuffer As String = "<K080K"
                'Ajouter le PLU
                For col As Integer = 0 To MaxCol Step 1
                    ' Val reads the leading number of the code and Format pads it to three digits.
                    ' For example, '5' becomes '005', '12abc' becomes '012', and a non-numeric
                    ' code becomes '000'.
                    If col = 0 And strArray(j, col) <> "" Then
                        If dontShow = False Then

                            DataGridView1.Rows(j - 1).Cells(col).Value = Format(Val(strArray(j, col)), "000")
                        End If
                        Dim Result As String = Format(Val(strArray(j, col)), "000") 'rempli une chaine de 0 à gauche par exemple codePlu 5 devient 005 pour ecriture "Compterunit

                        If settingLanguage = 0 Then

                            Result = Result.Replace(c, p)

                        ElseIf settingLanguage = 1 Then
                            Result = Result.Replace(c, p)
                        ElseIf settingLanguage = 2 Then

                            Result = Result.Replace(c, p)

                        End If


                        strBuffer = strBuffer + Result + ";"
                    ElseIf col < MaxCol Then
                        ' A blank code ends the whole method, not just this record. Later records
                        ' are neither shown nor converted, and their strWriterP entries keep
                        ' whatever they held before.
                        If col = 0 And strArray(j, col) = "" Then
                            Exit Sub
                        End If
                        If dontShow = False Then
                            DataGridView1.Rows(j - 1).Cells(col).Value = strArray(j, col)

                        End If
                        ' Middle fields are sent as read, apart from the comma-to-point change;
                        ' for example, '12,5' is sent as '12.5'.
                        Dim Result As String = strArray(j, col)
                        Result = Result.Replace(c, p)
                        strBuffer = strBuffer + Result + ";"
                    ElseIf col = MaxCol Then
                        If dontShow = False Then
                            DataGridView1.Rows(j - 1).Cells(col).Value = strArray(j, col)
                        End If

                        Dim Result As String = strArray(j, col)
                        Result = Result.Replace(c, p)
                        ' The last field closes the frame, and the string is stored at index j, so
                        ' strWriterP(1) is the first record. For example, '5;Apple;12,5;0;100;2;1'
                        ' gives '<K080K005;Apple;12.5;0;100;2;1>'.
                        strBuffer = strBuffer + Result + ">"
                        strWriterP(j) = strBuffer

                    End If

                Next
            Next

        Catch ex As Exception
            ' Any error while filling the grid or building strings shows a conversion message in
            ' the chosen language. Strings stored before the error stay in strWriterP.
            If settingLanguage = 0 Then
                MsgBox("Error at conversion of transmitting format", MsgBoxStyle.Critical, "COMPACT SCALE")
            ElseIf settingLanguage = 1 Then
                MsgBox("Umwandlungsfehler des Sendeformats", MsgBoxStyle.Critical)
            ElseIf settingLanguage = 2 Then
                MsgBox("Erreur de transcription de format de transfert", MsgBoxStyle.Critical, "BALANCE COMPACTE")
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Recipe counterpart of readPlu: fourteen fields per line (number, designation and K1 to K12),
    ''' at most 23 lines, and strings starting with '&lt;K081K' stored in strWriterR. Unlike
    ''' readPlu, it sets headers without checking allowHeader and never takes headers from the file.
    ''' </summary>
    Private Sub readRecipe(ByVal fileRecipe As String)
        'Déclaration des variables
        Dim intElementCount As Integer ' Le nombre des élements
        Dim MaxIndex As Integer
        ' Rows 0 to 102 take the file's lines; columns 0 to 13 take the fourteen fields.
        Dim strArray(102, 13) As String
        Dim strLine As String
        Dim MaxCol As Integer = 13
        Dim i As Integer = 0
        Dim c As String = ","
        Dim p As String = "."
        Dim z As Integer = 0
        ' Holds one split line and is reused across lines; padding refreshes indices up to MaxCol.
        Dim strArrayTemp(103) As String
        CheckedListBox1.Visible = False
        'Modifie la propriété Columncount avec le nombre de colonnes du tableau
        Try
            ' Fourteen grid columns match a recipe line; the 20 rows hold records 1 to 20 in rows
            ' 0 to 19.
            DataGridView1.ColumnCount = 14
            DataGridView1.RowCount = 20
        Catch ex As Exception

        End Try

        DataGridView1.DefaultCellStyle.Font = New Font("Arial", 12, FontStyle.Bold)
        DataGridView1.DefaultCellStyle.ForeColor = Color.Black
        DataGridView1.DefaultCellStyle.BackColor = Color.Ivory
        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.LightGray
        DataGridView1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.EnableHeadersVisualStyles = False

        DataGridView1.ColumnHeadersDefaultCellStyle.Font = New Font("Arial", 14, FontStyle.Bold)
        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.Gainsboro
        ' Headers depend only on settingLanguage, and K1 to K12 read the same in every language.
        If settingLanguage = 0 Then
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


        ElseIf settingLanguage = 1 Then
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

        ElseIf settingLanguage = 2 Then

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
        'Lignes de gridview de couleur différente
        For i = 1 To 20 Step 1
            ' The loop index runs from 1 to 20, so i - 1 addresses grid rows 0 to 19.
            DataGridView1.Rows(i - 1).Cells(0).Style.BackColor = Color.LemonChiffon
            DataGridView1.Rows(i - 1).Cells(0).Style.ForeColor = Color.Black

            DataGridView1.Rows(i - 1).Cells(1).Style.BackColor = Color.LightYellow
            DataGridView1.Rows(i - 1).Cells(1).Style.ForeColor = Color.Black
        Next
        DataGridView1.Columns(0).ReadOnly = True
        ' The colouring loop above leaves i past the last row; the file is read into strArray from 0.
        i = 0

        'Lire le fichier csv pour pouvoir écrire dans le matrice strArray
        Try
            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(fileRecipe) ' A utiliser en remplacement de streamreader
                'Defines Delimeter
                With MyReader
                    .TextFieldType = FileIO.FieldType.Delimited 'type delimeter; fieldwidths à utiliser si longueur de caractère est constante
                    .Delimiters = New String() {fileRecipe} 'quelles sont les caractères se trouvent entre les valeurs?
                    .TrimWhiteSpace = True 'enlever les espaces
                End With

                Do Until MyReader.EndOfData
                    'lecture du fichier avec la méthode ReadLine


                    Dim strField As String
                    ' The line is taken whole and split on ';' here; the parser's delimiter
                    ' setting plays no part.
                    strField = MyReader.ReadLine()
                    Dim strArrayTransmit As String() = strField.Split(";")

                    intElementCount = UBound(strArrayTransmit) '13

                    ' Same first-line check as for PLU files, here for a last index of 13
                    ' (fourteen fields).
                    If intElementCount <> 13 Then
                        If fileTrueOrFalse = True Then
                            If settingLanguage = 0 Then

                                MsgBox("Wrong File", MsgBoxStyle.Information, "COMPACT SCALE")
                                Exit Sub
                            ElseIf settingLanguage = 1 Then
                                MsgBox("Falsche Datei", MsgBoxStyle.Information)
                                Exit Sub
                            ElseIf settingLanguage = 2 Then
                                MsgBox("Mauvais fichier", MsgBoxStyle.Information, "BALANCE COMPACTE")
                                Exit Sub
                            End If

                        End If

                    End If
                    ' Cleared after every line, so only the first line of a file can be rejected
                    ' for its field count.
                    fileTrueOrFalse = False

                    'Ecrire dans la matrice strArrayTemp sans la dernière information <CR><LF>

                    While z <= intElementCount
                        strArrayTemp(z) = strArrayTransmit(z)
                        z = z + 1
                    End While

                    z = 0
                    ' Short lines are padded to index 13. For example, '1;Cake' has last index 1,
                    ' so indices 2 to 13 become empty.
                    If intElementCount < MaxCol Then
                        While intElementCount <> MaxCol
                            intElementCount = intElementCount + 1
                            strArrayTemp(intElementCount) = ""
                        End While
                    End If

                    For y = 0 To MaxCol Step 1
                        If strArrayTemp(y) = "" Then
                            If noZeroFill = True Then
                                strArray(i, y) = ""
                            Else
                                strArray(i, y) = ""
                            End If
                        Else
                            strArray(i, y) = strArrayTemp(y)
                        End If

                    Next
                    ' i ends as the total line count, first line included.
                    i = i + 1

                Loop
            End Using

            ' More than 23 lines, first line included, rejects the file before anything is shown
            ' or converted.
            strWriterMaxIndex = i
            If strWriterMaxIndex > 23 Then
                If settingLanguage = 0 Then
                    MsgBox("Error in recipe file", MsgBoxStyle.Critical, "COMPACT SCALE")
                    Exit Sub
                ElseIf settingLanguage = 1 Then
                    MsgBox("Fehler in der Rezept Datei", MsgBoxStyle.Critical)
                    Exit Sub
                ElseIf settingLanguage = 2 Then
                    MsgBox("Erreur au niveau du fichier recette", MsgBoxStyle.Critical, "BALANCE COMPACTE")
                    Exit Sub
                End If
            End If
            i = 0

        Catch ex As Exception

        End Try


        ' Same conversion pass as for PLU files, but the file's first line is neither shown nor
        ' used as headers. Errors here are swallowed without a message, and strings built so far
        ' stay in strWriterR.
        Try

            'Ecrire dans le Gridview
            For j = 1 To strWriterMaxIndex Step 1


                ' Each recipe string starts with '<K081K'; fields follow separated by ';' and the
                ' string closes with '>'.
                Dim strBuffer As String = "<K081K"
                'Ajouter le PLU
                For col As Integer = 0 To MaxCol Step 1
                    ' The recipe number is padded to three digits the same way as a PLU code; for
                    ' example, '7' becomes '007'.
                    If col = 0 And strArray(j, col) <> "" Then
                        If dontShow = False Then

                            DataGridView1.Rows(j - 1).Cells(col).Value = Format(Val(strArray(j, col)), "000")
                        End If
                        Dim Result As String = Format(Val(strArray(j, col)), "000") 'rempli une chaine de 0 à gauche par exemple codePlu 5 devient 005 pour ecriture "Compterunit

                        Result = Result.Replace(c, p)
                        strBuffer = strBuffer + Result + ";"
                    ElseIf col < MaxCol Then
                        ' A blank recipe number ends the method. This includes the unfilled row
                        ' just past the last record, which is how the loop normally stops.
                        If col = 0 And strArray(j, col) = "" Then
                            Exit Sub
                        End If
                        If dontShow = False Then
                            DataGridView1.Rows(j - 1).Cells(col).Value = strArray(j, col)

                        End If
                        Dim Result As String = strArray(j, col)
                        Result = Result.Replace(c, p)
                        strBuffer = strBuffer + Result + ";"
                    ElseIf col = MaxCol Then
                        If dontShow = False Then
                            DataGridView1.Rows(j - 1).Cells(col).Value = strArray(j, col)
                        End If

                        Dim Result As String = strArray(j, col)
                        Result = Result.Replace(c, p)
                        strBuffer = strBuffer + Result + ">"
                        ' The string is stored at index j, so strWriterR(1) is the first record
                        ' after the file's first line.
                        strWriterR(j) = strBuffer

                    End If

                Next
            Next

        Catch ex As Exception

        End Try

    End Sub

End Class
