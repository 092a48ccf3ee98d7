' Stand-in for the compact scale (a device). It reads the serial line on standard input and
' answers ACK (06h) or NAK (15h) on standard output, in the protocol that Form1 writes; socat puts
' it behind a pseudo-terminal:
'   socat pty,raw,echo=0,link=/dev/ttyUSB9 EXEC:"mono Scale.exe memory.txt"
' It keeps 100 PLU slots and 20 recipe slots and, after each change, writes them to the file named
' by its argument, one line a stored record.
Imports System.Globalization
Imports System.IO
Imports System.Linq

Module Scale
    Private ReadOnly pluMemory(100) As String
    Private ReadOnly recipeMemory(20) As String

    Sub Main(args As String())
        Dim input = Console.OpenStandardInput()
        Dim output = Console.OpenStandardOutput()
        Dim frame As New Text.StringBuilder()
        Dim inFrame = False
        Dim buffer(255) As Byte
        Do
            Dim count = input.Read(buffer, 0, buffer.Length)
            If count <= 0 Then Exit Do
            For i = 0 To count - 1
                Dim c = ChrW(buffer(i))
                If c = "<"c Then
                    frame.Clear()
                    inFrame = True
                ElseIf c = ">"c AndAlso inFrame Then
                    inFrame = False
                    Dim changed = False
                    Dim accepted = Take(frame.ToString(), changed)
                    If changed AndAlso args.Length > 0 Then
                        File.WriteAllLines(args(0), pluMemory.Concat(recipeMemory).Where(Function(record) record IsNot Nothing))
                    End If
                    output.WriteByte(If(accepted, CByte(6), CByte(&H15)))
                    output.Flush()
                ElseIf inFrame Then
                    frame.Append(c)
                End If
            Next
        Loop
    End Sub

    ''' <summary>
    ''' Takes one frame without its brackets: the test "K015K", a PLU record "K080K" + code + six
    ''' fields, or a recipe record "K081K" + number + thirteen fields. The value fields hold nothing
    ''' or a number; a blank record (no designation, PLU values empty, recipe K fields 255) clears
    ''' its slot.
    ''' </summary>
    Private Function Take(body As String, ByRef changed As Boolean) As Boolean
        If body = "K015K" Then Return True
        Dim memory As String()
        Dim fieldCount As Integer
        Dim blank As String
        If body.StartsWith("K080K") Then
            memory = pluMemory
            fieldCount = 7
            blank = ""
        ElseIf body.StartsWith("K081K") Then
            memory = recipeMemory
            fieldCount = 14
            blank = "255"
        Else
            Return False
        End If
        Dim fields = body.Substring(5).Split(";"c)
        Dim slot As Integer
        If fields.Length <> fieldCount OrElse fields(0).Length <> 3 Then Return False
        If Not Integer.TryParse(fields(0), NumberStyles.None, CultureInfo.InvariantCulture, slot) Then Return False
        If slot < 1 OrElse slot >= memory.Length Then Return False
        Dim number As Double
        For Each value In fields.Skip(2)
            If value <> "" AndAlso Not Double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Return False
        Next
        If fields(1) = "" AndAlso fields.Skip(2).All(Function(value) value = blank) Then
            memory(slot) = Nothing
        Else
            memory(slot) = "<" & body & ">"
        End If
        changed = True
        Return True
    End Function
End Module
