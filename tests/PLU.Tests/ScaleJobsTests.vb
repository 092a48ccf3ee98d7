''' <summary>
''' Jobs 8-13: the scale jobs, with the scale stand-in on a pseudo-terminal and the stand-ins of
''' stubs/ for the serial port, WMI and Explorer compiled into or beside the program.
''' </summary>
Public Class ScaleJobsTests

    ''' <summary>
    ''' The scale stand-in (stubs/Scale) behind a pseudo-terminal that socat links at /dev/ttyUSB9,
    ''' where the program finds it among the serial devices. Its memory is read from the file it
    ''' writes.
    ''' </summary>
    Private Class ScaleOnPort
        Implements IDisposable

        ''' <summary>
        ''' The session is handed this path as its saved port, so the jobs reach the scale without a
        ''' search.
        ''' </summary>
        Public Const Port = "/dev/ttyUSB9"
        ''' <summary>
        ''' GetTempFileName creates the file, so it is deleted at once. The scale writes it only
        ''' after a change, which makes "no file" mean "empty memory".
        ''' </summary>
        Private ReadOnly memoryFile As String = Path.GetTempFileName()
        Private ReadOnly relay As Process

        Public Sub New()
            Dim scale = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Scale.exe")
            File.Delete(memoryFile)
            ' The pseudo-terminal is raw and echo is off, so the program's bytes are not echoed
            ' back to it. The scale gets the memory file as its argument.
            relay = Process.Start("socat", $"pty,raw,echo=0,link={Port} EXEC:""mono {scale} {memoryFile}""")
            ' Waits up to 10 s for socat to create the link, pumping messages meanwhile.
            PumpUntil(Function() File.Exists(Port), 10)
        End Sub

        ''' <summary>
        ''' One line per stored record, PLU slots before recipe slots, each in slot order.
        ''' </summary>
        Public Function Memory() As String()
            Return If(File.Exists(memoryFile), File.ReadAllLines(memoryFile), {})
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' After socat exits, the link is removed in case it remains, so the next test's
            ' File.Exists wait is not met by a stale path.
            Process.Start("kill", relay.Id.ToString()).WaitForExit()
            relay.WaitForExit(5000)
            File.Delete(Port)
            File.Delete(memoryFile)
        End Sub
    End Class

    <Fact>
    Public Sub WriteDataSendsNothingAfterARejectionThenTheCorrectedRowsInGrams()
        Ui.Run(Sub()
                   Using scale As New ScaleOnPort(), session As New Session(port:=ScaleOnPort.Port)
                       session.Choose("RadioButton4", "RadioButton2")
                       session.Click("PLUErstellenToolStripMenuItem")
                       session.Fill(0, "Apple", "0,25", "0.1", "", "", "")
                       session.Fill(2, "Plum", "-3")
                       session.Fill(4, "Pear", "", "", "2", "0,5", "0.1")
                       session.Answer("Yes")
                       session.Click("dataWriter")
                       session.AwaitText("The entries were not correct, please check the deleted entries")
                       Dim sent = DateTime.Now.AddSeconds(3)
                       PumpUntil(Function() DateTime.Now > sent)
                       Assert.Empty(scale.Memory())
                       Dim listed = CType(session.Item("deleteData"), ListBox)
                       Assert.True(listed.Visible)
                       ' The listing names Column 4 for the "-3" typed into the second cell.
                       Assert.Equal({"Row 3 =>  | Column 4 = -3"}, listed.Items.Cast(Of String))
                       Assert.True(session.Item("dataWriter").Enabled)

                       ' The second click sends Plum with the rejected cell now empty. Kilograms
                       ' become grams: "0,25" becomes 250 and "2" becomes 2000. Row indices 0, 2
                       ' and 4 become codes 001, 003 and 005.
                       session.Answer("Yes")
                       session.Click("dataWriter")
                       session.AwaitText("Writing of PLU file completed")
                       Assert.Equal({"<K080K001;Apple;250;100;;;>", "<K080K003;Plum;;;;;>", "<K080K005;Pear;;;2000;500;100>"}, scale.Memory())
                       ' The grid keeps the typed "0,25"; the conversion changes only the frame.
                       Assert.Equal("0,25", session.Cell(0, 2))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub WriteDataReadsKilogramsWithADecimalPointOrCommaInEveryLanguage()
        Ui.Run(Sub()
                   ' The culture is restored in Finally because later tests share the same UI
                   ' thread.
                   Dim regional = Threading.Thread.CurrentThread.CurrentCulture
                   Try
                       Using scale As New ScaleOnPort()
                           ' nl-NL writes decimals with a comma and gets the English texts.
                           Dim cultures = {"nl-NL", "de-DE", "fr-FR"}
                           For row = 0 To cultures.Length - 1
                               Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(cultures(row))
                               Using session As New Session(cultures(row), ScaleOnPort.Port)
                                   session.Choose("RadioButton4", "RadioButton2")
                                   session.Click("PLUErstellenToolStripMenuItem")
                                   session.Fill(row, "Apple", "0.5", "1,5")
                                   session.Answer("Yes")
                                   session.Click("dataWriter")
                                   ' Two texts are expected: the confirmation question and the
                                   ' closing box.
                                   PumpUntil(Function() session.Texts.Count = 2, 60)
                               End Using
                           Next
                           Assert.Equal({"<K080K001;Apple;500;1500;;;>", "<K080K002;Apple;500;1500;;;>", "<K080K003;Apple;500;1500;;;>"}, scale.Memory())
                       End Using
                   Finally
                       Threading.Thread.CurrentThread.CurrentCulture = regional
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub WriteDataSendsTheRecipeThenDeleteRecipeMemoryClearsIt()
        Ui.Run(Sub()
                   Using scale As New ScaleOnPort(), session As New Session(port:=ScaleOnPort.Port)
                       session.Choose("RadioButton5", "RadioButton1")
                       session.Click("RezepterstellenToolStripMenuItem")
                       session.Fill(0, "Bread", "4", "", "17")
                       session.Fill(2, "Cake", "1")
                       session.Answer("Yes")
                       session.Click("dataWriter")
                       session.AwaitText("Writing of recipe successful")
                       Assert.Equal({"<K081K001;Bread;4;;17;;;;;;;;;>", "<K081K003;Cake;1;;;;;;;;;;;>"}, scale.Memory())

                       session.Answer("Yes")
                       session.Click("deleteRecipe")
                       session.AwaitText("Deleting recipe was successful")
                       Assert.Empty(scale.Memory())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub DeletePluMemorySendsHundredBlankRecords()
        Ui.Run(Sub()
                   Using scale As New ScaleOnPort(), session As New Session(port:=ScaleOnPort.Port)
                       session.Choose("RadioButton4", "RadioButton1")
                       session.Click("PLUErstellenToolStripMenuItem")
                       session.Fill(99, "Lemon", "30")
                       session.Answer("Yes")
                       session.Click("dataWriter")
                       session.AwaitText("Writing of PLU file completed")
                       Assert.Equal({"<K080K100;Lemon;30;;;;>"}, scale.Memory())

                       session.Answer("Yes")
                       session.Click("deletePLU")
                       session.AwaitText("Deleting PLU was successful", 150)
                       Assert.Empty(scale.Memory())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ANakEndsTheTransferAtItsRow()
        ' The table is written before the UI run, with a header and three rows. Code 150 lies
        ' above the scale's last PLU slot, 100, so the scale answers NAK.
        Dim table = TempFile("nak.csv", "Code;Name;Ref;Tare;Nominal;Upper;Lower", "1;Apple;250;;;;", "150;Pear;300;;;;", "3;Plum;20;;;;")
        Ui.Run(Sub()
                   Using scale As New ScaleOnPort(), session As New Session(port:=ScaleOnPort.Port)
                       session.Choose("RadioButton4", "RadioButton1")
                       ' The queued path answers the open-file dialog.
                       session.Answer(table)
                       session.Click("pluOpen")
                       session.Answer("Yes")
                       session.Click("dataWriter")
                       session.AwaitText("Error at row 2")
                       ' Only row 1 is stored, so the NAK at row 2 stops the transfer before Plum
                       ' is sent.
                       Assert.Equal({"<K080K001;Apple;250;;;;>"}, scale.Memory())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchAutomaticPortFindsAndKeepsTheScale()
        Ui.Run(Sub()
                   Using scale As New ScaleOnPort(), session As New Session()
                       session.Choose("RadioButton4", "RadioButton2")
                       session.Click("PLUErstellenToolStripMenuItem")
                       session.Fill(0, "Apple", "0,5")
                       session.Click("AcomportSearch")
                       ' The box names the device "Serial Port (/dev/ttyUSB9)", while the setting
                       ' and SavePort keep only the bare path.
                       session.AwaitText("Automatic search was successful, scale is connected to Serial Port (" & ScaleOnPort.Port & ")")
                       Assert.Equal(ScaleOnPort.Port, Interaction.GetSetting("Fensavel", "Save Status", "ComPort"))
                       Assert.Equal(ScaleOnPort.Port, session.Item("SavePort"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchManualPortThenTestConnection()
        Ui.Run(Sub()
                   Using scale As New ScaleOnPort(), session As New Session()
                       session.Choose("RadioButton4", "RadioButton1")
                       session.Click("McomportSearch")
                       Dim ports = CType(session.Item("CheckedListBox1"), CheckedListBox)
                       Assert.True(ports.Visible)
                       ports.SelectedIndex = ports.Items.IndexOf("Serial Port (" & ScaleOnPort.Port & ")")
                       Assert.True(session.Item("transferTest").Enabled)
                       session.Click("transferTest")
                       session.AwaitText("Connection test was successful, scale is connected to Serial Port (" & ScaleOnPort.Port & ")")
                       Assert.Equal(ScaleOnPort.Port, session.Item("SavePort"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchWithNoScaleOnAnyPortSaysNoScale()
        Ui.Run(Sub()
                   Using session As New Session()
                       session.Choose("RadioButton4", "RadioButton1")
                       session.Click("AcomportSearch")
                       session.AwaitText("No scale")
                       Assert.Equal("COM0", Interaction.GetSetting("Fensavel", "Save Status", "ComPort"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub UserManualAsksExplorerForTheManualOfTheLanguage()
        Dim log = Path.GetTempFileName()
        Dim searchPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("EXPLORER_LOG", log)
        Environment.SetEnvironmentVariable("PATH", AppDomain.CurrentDomain.BaseDirectory & Path.PathSeparator & searchPath)
        Try
            Ui.Run(Sub()
                       Using session As New Session("fr-FR")
                           session.Choose("RadioButton4", "RadioButton1")
                           session.Click("userManual")
                           PumpUntil(Function() File.ReadAllText(log) <> "", 20)
                       End Using
                   End Sub)
            ' Under fr-FR, the French manual under the fixed install path is asked for.
            Assert.Equal("/e,/select, C:\Program Files\PLU\User Manual\French\Manuel d'utilisation.pdf", File.ReadAllText(log).TrimEnd())
        Finally
            ' PATH and EXPLORER_LOG belong to the whole process, so they are set outside the UI
            ' run and restored in Finally.
            Environment.SetEnvironmentVariable("PATH", searchPath)
            Environment.SetEnvironmentVariable("EXPLORER_LOG", Nothing)
            File.Delete(log)
        End Try
    End Sub
End Class
