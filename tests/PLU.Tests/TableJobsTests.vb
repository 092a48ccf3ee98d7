''' <summary>Jobs 1-7 and 14: the start view and the table jobs of the File and Help menus.</summary>
Public Class TableJobsTests

    <Fact>
    Public Sub StartChoosesScaleAndUnitInTheUserLanguage()
        Ui.Run(Sub()
                   Using german As New Session("de-DE")
                       Assert.Equal("Datei", german.Item("file").Text)
                       Assert.Equal("Speichern unter", german.Item("SpeichernToolStripMenuItem").Text)
                       Assert.False(german.Item("file").Available)
                       ' In German, choosing RadioButton5 with RadioButton2 gives the PROFESSIONAL
                       ' title, makes the File menu available, shows the grid and offers the
                       ' recipe menu.
                       german.Choose("RadioButton5", "RadioButton2")
                       Assert.Equal("KOMPAKTWAAGE PROFESSIONAL", german.Form.Text)
                       Assert.True(german.Item("file").Available)
                       Assert.True(german.Grid.Visible)
                       Assert.True(german.Item("rezeptOpen").Available)
                       Assert.Equal(2, german.Item("unitsConvert"))
                   End Using
                   Using english As New Session("en-US")
                       Assert.Equal("File", english.Item("file").Text)
                       ' The English session uses the other pair, RadioButton4 with RadioButton1,
                       ' which gives the STANDARD title.
                       english.Choose("RadioButton4", "RadioButton1")
                       Assert.Equal("COMPACT SCALE STANDARD", english.Form.Text)
                       ' With this pair, every recipe menu item and GroupBox3 is hidden, so the
                       ' recipe jobs in the later tests all choose RadioButton5 first.
                       Assert.False(english.Item("rezeptOpen").Available)
                       Assert.False(english.Item("RezepterstellenToolStripMenuItem").Available)
                       Assert.False(english.Item("deleteRecipe").Available)
                       Assert.False(english.Item("GroupBox3").Visible)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub InfoShowsTheVersion()
        Ui.Run(Sub()
                   Using session As New Session()
                       session.Choose("RadioButton4", "RadioButton1")
                       session.Click("InfoToolStripMenuItem1")
                       ' The only message recorded is the version text, and it is compared as a
                       ' whole array, so any extra message box would fail the test.
                       Assert.Equal({"Version 1.2"}, session.Texts)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub CreatePluMakesAnEmptyNumberedTable()
        Ui.Run(Sub()
                   Using session As New Session()
                       session.Choose("RadioButton4", "RadioButton2")
                       session.Click("PLUErstellenToolStripMenuItem")
                       ' A new table has a fixed 100 rows and 7 columns, and the codes are
                       ' zero-padded to three digits: row 0 shows "001" and row 99 shows "100".
                       Assert.Equal(7, session.Grid.ColumnCount)
                       Assert.Equal(100, session.Grid.RowCount)
                       Assert.Equal("001", session.Cell(0, 0))
                       Assert.Equal("100", session.Cell(99, 0))
                       Assert.Equal("", session.Cell(50, 1))
                       Assert.Equal("Reference weight (kg)", session.Grid.Columns(2).HeaderText)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenPluLoadsTheFileAndRefusesAWrongOne()
        ' The good file has the seven header fields. Its codes "1" and "2" are expected back as
        ' "001" and "002", and decimal commas such as "0,25" are kept as text. The wrong file has
        ' only three columns.
        Dim good = TempFile("open.csv", "Code;Name;Ref;Tare;Nominal;Upper;Lower", "1;Apple;0,25;0,1;;;", "2;Pear;;;3;0,5;0,5")
        Dim wrong = TempFile("wrong.csv", "Code;Name;Ref", "1;Apple;0,25")
        Ui.Run(Sub()
                   Using session As New Session()
                       session.Choose("RadioButton4", "RadioButton1")
                       session.Answer(good)
                       session.Click("pluOpen")
                       ' The title is the product name, two spaces, then the path of the opened
                       ' file.
                       Assert.Equal("COMPACT SCALE STANDARD  " & good, session.Form.Text)
                       Assert.Equal("001", session.Cell(0, 0))
                       Assert.Equal("Apple", session.Cell(0, 1))
                       Assert.Equal("0,25", session.Cell(0, 2))
                       ' Row 1 holds the second data line, and column 6 is its last field, the
                       ' lower tolerance "0,5".
                       Assert.Equal("0,5", session.Cell(1, 6))
                       Assert.Equal("Tara (g)", session.Grid.Columns(3).HeaderText)
                       Assert.Empty(session.Texts)

                       session.Answer(wrong)
                       session.Click("pluOpen")
                       ' A file with the wrong column count yields exactly one "Wrong File"
                       ' message. The table is left without the Apple row loaded earlier, not kept
                       ' as it was.
                       Assert.Equal({"Wrong File"}, session.Texts)
                       Assert.Equal("", session.Cell(0, 1))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub CreateRecipeMakesTwentyRowsOfFourteenColumns()
        Ui.Run(Sub()
                   Using session As New Session()
                       session.Choose("RadioButton5", "RadioButton1")
                       session.Click("RezepterstellenToolStripMenuItem")
                       Assert.Equal(14, session.Grid.ColumnCount)
                       Assert.Equal(20, session.Grid.RowCount)
                       Assert.Equal("020", session.Cell(19, 0))
                       Assert.Equal("Recipe number", session.Grid.Columns(0).HeaderText)
                       Assert.Equal("K12", session.Grid.Columns(13).HeaderText)
                       ' The header width is measured with the grid's own header font, so the
                       ' check holds whatever font the system supplies.
                       Dim header = TextRenderer.MeasureText("Recipe number", session.Grid.ColumnHeadersDefaultCellStyle.Font)
                       ' Column 0 must be at least as wide as its header text, so "Recipe number"
                       ' is not clipped.
                       Assert.True(session.Grid.Columns(0).Width >= header.Width, $"column 0 is {session.Grid.Columns(0).Width} px")
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenRecipeLoadsFourteenFieldsALine()
        ' The data line leaves K3 to K11 empty. The expected values "7" at column 3 and "12" at
        ' column 13 show that empty fields keep their positions rather than being collapsed.
        Dim recipe = TempFile("recipe.csv", "Nr;Name;K1;K2;K3;K4;K5;K6;K7;K8;K9;K10;K11;K12", "1;Cake;3;7;;;;;;;;;;12")
        Ui.Run(Sub()
                   Using session As New Session()
                       session.Choose("RadioButton5", "RadioButton1")
                       session.Answer(recipe)
                       session.Click("rezeptOpen")
                       ' Only one data line is loaded, yet the table still has its 20 rows.
                       Assert.Equal(20, session.Grid.RowCount)
                       Assert.Equal("001", session.Cell(0, 0))
                       Assert.Equal("Cake", session.Cell(0, 1))
                       Assert.Equal("7", session.Cell(0, 3))
                       Assert.Equal("12", session.Cell(0, 13))
                       Assert.EndsWith(recipe, session.Form.Text)
                       Assert.Empty(session.Texts)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAndSaveAsWriteTheTableAsShown()
        ' The created and copy files start without lines and serve only as targets for the save
        ' dialog answers.
        Dim created = TempFile("created.csv")
        Dim opened = TempFile("opened.csv", "Code;Name;Ref;Tare;Nominal;Upper;Lower", "1;Apple;250;;;;")
        Dim copy = TempFile("copy.csv")
        Ui.Run(Sub()
                   Using session As New Session()
                       session.Choose("RadioButton4", "RadioButton1")
                       session.Click("PLUErstellenToolStripMenuItem")
                       session.Grid.Rows(2).Cells(1).Value = "Plum"
                       session.Answer(created)
                       session.Click("autoSave")
                       Dim lines = File.ReadAllLines(created)
                       Assert.Equal(101, lines.Length)
                       Assert.Equal("PLU Code;Designation;Reference weight (g);Tara (g);Nominal value   (g | piece);Upper tolerance (g | piece);Lower tolerance (g | piece)", lines(0))
                       Assert.Equal("003;Plum;;;;;", lines(3))

                       session.Answer(opened)
                       session.Click("pluOpen")
                       session.Grid.Rows(0).Cells(1).Value = "Quince"
                       session.Click("autoSave")
                       ' The code "1" read from the file is written back padded as "001".
                       Assert.Equal("001;Quince;250;;;;", File.ReadAllLines(opened)(1))

                       session.Grid.Rows(0).Cells(3).Value = "5"
                       session.Answer(copy)
                       session.Click("SpeichernToolStripMenuItem")
                       lines = File.ReadAllLines(copy)
                       Assert.Equal("001;Quince;250;5;;;", lines(1))
                       ' Empty rows are written as seven empty fields, which is six semicolons.
                       Assert.Equal(";;;;;;", lines(2))
                       Assert.Empty(session.Unanswered)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveAChangedTableAndRemovesTheWorkingCopy()
        ' The working copy is plu.csv in the user's Documents folder. It only exists once the data
        ' has been written.
        Dim workingCopy = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "plu.csv")
        Ui.Run(Sub()
                   Using session As New Session()
                       session.Choose("RadioButton4", "RadioButton1")
                       session.Click("PLUErstellenToolStripMenuItem")
                       session.Grid.Rows(0).Cells(1).Value = "Apple"
                       session.Answer("Yes")
                       ' Answering "Yes" to the write prompt creates the working copy and is
                       ' followed by the "Interface not available" message.
                       session.Click("dataWriter")
                       Assert.True(File.Exists(workingCopy))
                       Assert.Equal({"Do you want to write the data?", "Interface not available"}, session.Texts)

                       session.Answer("No")
                       ' Declining the save prompt on exit still deletes the working copy and
                       ' closes or hides the form. Since Texts accumulates over the session, only
                       ' its last entry is checked.
                       session.Click("appEnd")
                       Assert.Equal("Do you want to save the data?", session.Texts.Last())
                       Assert.False(File.Exists(workingCopy))
                       Assert.True(session.Form.IsDisposed OrElse Not session.Form.Visible)
                   End Using

                   ' A table that was neither written nor saved has no working copy yet.
                   Using session As New Session()
                       session.Choose("RadioButton4", "RadioButton1")
                       session.Click("PLUErstellenToolStripMenuItem")
                       session.Grid.Rows(0).Cells(1).Value = "Apple"
                       session.Answer("No")
                       session.Click("appEnd")
                       ' Exactly one message appears here, because without a working copy exit
                       ' only asks about saving.
                       Assert.Equal({"Do you want to save the data?"}, session.Texts)
                   End Using
               End Sub)
    End Sub
End Class
