Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs each test body on one long-lived UI thread: WinForms under Mono wants all its windows on
''' one thread, and the form's timers and modal boxes need that thread's message loop.
''' </summary>
Public Module Ui
    Private ReadOnly work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private uiThread As Thread
    Private hung As Boolean

    Public Sub Run(body As Action)
        SyncLock work
            If uiThread Is Nothing Then
                uiThread = New Thread(Sub()
                                          For Each item In work.GetConsumingEnumerable()
                                              item()
                                          Next
                                      End Sub)
                uiThread.SetApartmentState(ApartmentState.STA)
                uiThread.IsBackground = True
                uiThread.Start()
            End If
        End SyncLock
        If hung Then Throw New TimeoutException("the UI thread hangs since an earlier test")
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        work.Add(Sub()
                     Try
                         body()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        If Not done.Wait(TimeSpan.FromMinutes(4)) Then
            hung = True
            Throw New TimeoutException("the UI thread did not finish")
        End If
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>Lets the message loop run until the condition holds.</summary>
    Public Sub PumpUntil(condition As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        While Not condition()
            If DateTime.Now > deadline Then Throw New TimeoutException("condition not met in " & seconds & " s")
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>A file of the tests' own folder holding these lines; with none, no file.</summary>
    Public Function TempFile(name As String, ParamArray lines() As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "plu-tests")
        Directory.CreateDirectory(dir)
        Dim target = Path.Combine(dir, name)
        If lines.Length > 0 Then File.WriteAllLines(target, lines) Else File.Delete(target)
        Return target
    End Function

    Public Function Member(target As Object, name As String) As Object
        Const flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim type = target.GetType()
        While type IsNot Nothing
            Dim field = type.GetField(name, flags Or BindingFlags.DeclaredOnly)
            If field IsNot Nothing Then Return field.GetValue(target)
            Dim prop = type.GetProperty(name, flags Or BindingFlags.DeclaredOnly)
            If prop IsNot Nothing Then Return prop.GetValue(target)
            type = type.BaseType
        End While
        Throw New MissingMemberException(target.GetType().Name, name)
    End Function

    Public Function Invoke(target As Object, name As String, ParamArray args() As Object) As Object
        Dim type = target.GetType()
        While type IsNot Nothing
            Dim method = type.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
            If method IsNot Nothing Then
                Try
                    Return method.Invoke(target, args)
                Catch ex As TargetInvocationException
                    Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                End Try
            End If
            type = type.BaseType
        End While
        Throw New MissingMethodException(target.GetType().Name, name)
    End Function
End Module

''' <summary>
''' The real Form1, shown as the program shows it, with a timer that answers its modal boxes: a
''' message box with OK alone is confirmed, any other box or file dialog takes the next queued
''' answer ("Yes", "No", a file path, or "" to cancel a file dialog).
''' </summary>
Public Class Session
    Implements IDisposable

    Public ReadOnly Form As PLU.Form1
    Public ReadOnly Texts As New List(Of String)
    Public ReadOnly Unanswered As New List(Of String)
    Private ReadOnly replies As New Queue(Of String)
    Private WithEvents answerer As New System.Windows.Forms.Timer With {.Interval = 50}
    Private ReadOnly answered As New HashSet(Of Form)

    ''' <param name="port">the port the program keeps from an earlier search</param>
    Public Sub New(Optional culture As String = "en-US", Optional port As String = "COM0")
        Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(culture)
        Interaction.SaveSetting("Fensavel", "Save Status", "ComPort", port)
        Form = New PLU.Form1()
        answerer.Start()
        Form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Answer(ParamArray answers() As String)
        For Each reply In answers
            replies.Enqueue(reply)
        Next
    End Sub

    Public Function Item(name As String) As Object
        Return Member(Form, name)
    End Function

    Public ReadOnly Property Grid As DataGridView
        Get
            Return Item("DataGridView1")
        End Get
    End Property

    ''' <summary>Clicks a menu item or button, as the user does.</summary>
    Public Sub Click(name As String)
        Dim target = Item(name)
        If TypeOf target Is ToolStripItem Then
            CType(target, ToolStripItem).PerformClick()
        Else
            CType(target, Button).PerformClick()
        End If
        Application.DoEvents()
        ' Every box the click opened is closed now; a dialog shown again is a new question.
        answered.Clear()
    End Sub

    ''' <summary>The start view: picks the scale and the unit by their radio buttons, then OK.</summary>
    Public Sub Choose(scaleButton As String, unitButton As String)
        CType(Item(scaleButton), RadioButton).Checked = True
        CType(Item(unitButton), RadioButton).Checked = True
        Click("Button2")
    End Sub

    ''' <summary>Pumps messages until a box with this text has been answered.</summary>
    Public Sub AwaitText(text As String, Optional seconds As Integer = 60)
        Try
            PumpUntil(Function() Texts.Contains(text), seconds)
        Catch ex As TimeoutException
            Throw New TimeoutException("no box said """ & text & """; they said: " & String.Join(" / ", Texts), ex)
        End Try
    End Sub

    ''' <summary>Types values into a row, from the designation (column 1) on.</summary>
    Public Sub Fill(row As Integer, ParamArray values() As String)
        For col = 0 To values.Length - 1
            Grid.Rows(row).Cells(col + 1).Value = values(col)
        Next
    End Sub

    Public Function Cell(row As Integer, col As Integer) As String
        Return Convert.ToString(Grid.Rows(row).Cells(col).Value)
    End Function

    Private Sub Tick(sender As Object, e As EventArgs) Handles answerer.Tick
        answered.RemoveWhere(Function(done) done.IsDisposed OrElse Not done.Visible)
        For Each open In Application.OpenForms.Cast(Of Form).ToArray()
            If open.GetType().Name = "MessageBoxForm" AndAlso open.Visible AndAlso answered.Add(open) Then
                Dim text = CStr(Member(open, "msgbox_text"))
                Texts.Add(text)
                Dim reply = "Ok"
                If CType(Member(open, "msgbox_buttons"), MessageBoxButtons) <> MessageBoxButtons.OK Then
                    reply = NextReply(text, "No")
                End If
                Invoke(open, reply & "Click", Nothing, EventArgs.Empty)
                Return
            End If
        Next
        For Each name In {"OpenFileDialog1", "SaveFileDialog1"}
            Dim dialog = Item(name)
            Dim shown As Form = Member(dialog, "form")
            If shown IsNot Nothing AndAlso shown.Visible AndAlso answered.Add(shown) Then
                Dim path = NextReply(name, "")
                ' Posted, not run here: FileOk runs inside the click, and a box it opens must find
                ' this timer free to tick again.
                Form.BeginInvoke(Sub()
                                     If path = "" Then
                                         Invoke(dialog, "OnClickCancelButton", Nothing, EventArgs.Empty)
                                     Else
                                         CType(Member(dialog, "fileNameComboBox"), ComboBox).Text = path
                                         Invoke(dialog, "OnClickOpenSaveButton", Nothing, EventArgs.Empty)
                                     End If
                                 End Sub)
                Return
            End If
        Next
    End Sub

    Private Function NextReply(asked As String, fallback As String) As String
        If replies.Count > 0 Then Return replies.Dequeue()
        Unanswered.Add(asked)
        Return fallback
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then
            Form.Hide()
            Form.Dispose()
        End If
        answerer.Stop()
        answerer.Dispose()
        Application.DoEvents()
        Dim documents = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        For Each workingCopy In {"plu.csv", "rezept.csv", "oriplu.csv"}
            File.Delete(Path.Combine(documents, workingCopy))
        Next
    End Sub
End Class
