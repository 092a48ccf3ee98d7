''' <summary>
''' The rules of plausibilityCheck, reached as Write data reaches them: through
''' WriterPlausibilityCheck, which lists the rejected entries in deleteData.
''' </summary>
Public Class PlausibilityTests

    ''' <summary>
    ''' Reads the rejected entries as text. The tests expect one line per rejected row, opening with
    ''' "Row n =&gt;" where n is the grid index plus one, and then listing every rejected cell of
    ''' that row.
    ''' </summary>
    Private Shared Function Listed(session As Session) As String()
        Return CType(session.Item("deleteData"), ListBox).Items.Cast(Of String).ToArray()
    End Function

    <Fact>
    Public Sub PluRejectsMarkupNegativeAndTextAndKeepsNumbers()
        Ui.Run(Sub()
                   Using session As New Session()
                       session.Choose("RadioButton4", "RadioButton1")
                       session.Click("PLUErstellenToolStripMenuItem")
                       session.Fill(0, "Apple", "1,5", "0.25", "", "10", "2")
                       session.Fill(3, "A<b>", "-1", "abc", "3", "1,2,3", "")
                       ' Invoke comes from the Ui module and reaches the non-public method by
                       ' reflection.
                       Invoke(session.Form, "WriterPlausibilityCheck")

                       Assert.Equal({"The entries were not correct, please check the deleted entries"}, session.Texts)
                       Dim lines = Listed(session)
                       Assert.Single(lines)
                       Assert.StartsWith("Row 4 =>", lines(0))
                       For Each rejected In {"A<b>", "-1", "abc", "1,2,3"}
                           Assert.Contains("= " & rejected, lines(0))
                       Next
                       Assert.Equal({"", "", "", "3", "", ""}, Enumerable.Range(1, 6).Select(Function(col) session.Cell(3, col)))
                       Assert.Equal({"Apple", "1,5", "0.25", "", "10", "2"}, Enumerable.Range(1, 6).Select(Function(col) session.Cell(0, col)))
                       Assert.False(session.Item("generalSendStatus"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub RecipeTakesOnlyPluCodesFromOneToHundred()
        Ui.Run(Sub()
                   Using session As New Session()
                       session.Choose("RadioButton5", "RadioButton1")
                       session.Click("RezepterstellenToolStripMenuItem")
                       session.Fill(1, "Cake;", "1", "100", "0", "101", "2.5", "x")
                       Invoke(session.Form, "WriterPlausibilityCheck")

                       Dim lines = Listed(session)
                       Assert.Single(lines)
                       Assert.StartsWith("Row 2 =>", lines(0))
                       For Each rejected In {"Cake;", "0", "101", "2.5", "x"}
                           Assert.Contains("= " & rejected, lines(0))
                       Next
                       Assert.Equal({"", "1", "100", "", "", "", ""}, Enumerable.Range(1, 7).Select(Function(col) session.Cell(1, col)))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AValidTableIsPassedForSending()
        Ui.Run(Sub()
                   Using session As New Session()
                       session.Choose("RadioButton5", "RadioButton1")
                       session.Click("RezepterstellenToolStripMenuItem")
                       session.Fill(0, "Bread", "4", "", "17")
                       Invoke(session.Form, "WriterPlausibilityCheck")

                       Assert.Empty(session.Texts)
                       Assert.Empty(Listed(session))
                       Assert.True(session.Item("generalSendStatus"))
                       ' In the expected frame, row 0 becomes code 001 and the designation is
                       ' followed by twelve value fields, empty ones left empty. That makes
                       ' fourteen fields, the count the scale's recipe check requires.
                       Assert.Equal("<K081K001;Bread;4;;17;;;;;;;;;>", CType(session.Item("strWriterR"), String())(1))
                   End Using
               End Sub)
    End Sub
End Class
