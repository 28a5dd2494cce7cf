' Appends text lines to a log file in the directory given by GetPaths.LogDirectory. On the first
' WriteLog call in the process, two separator lines are written before the message. Each write
' first trims the file once it passes 64000 bytes, keeping only the lines read from about its last
' 32000 bytes. WriteLogStamped adds a separator and the current date and time, then goes through
' WriteLog.
Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Class LogWriter

    Public Shared Sub WriteLog(ByVal S As String)
        ' A Static local in a Shared method lives for the whole process, so initialization runs
        ' once.
        Static DidInit As Boolean
        If (DidInit = False) Then
            WriteLogInitialize()
            DidInit = True
        End If
        WriteLog0(S)
    End Sub
    Private Shared Sub WriteLog0(ByVal S As String)
        Dim Lines As Integer
        Dim i As Integer
        Dim Li As Integer
        Dim fil As Integer
        Dim vafName As String
        Dim L As Long
        Dim LineText As String
        Dim C As Collection

        vafName = GetPaths.LogDirectory + "zenrara.log"
        Li = Len(S)

        fil = FreeFile()
        FileOpen(fil, vafName, OpenMode.Append)
        L = LOF(fil)
        ' For example, a 70000-byte file is read from byte 38000 onward, and only those lines are
        ' kept.
        If (L > 64000) Then
            ' too big - truncate it 
            ' to its last 32000 bytes
            FileClose(fil)
            FileOpen(fil, vafName, OpenMode.Input)
            Seek(fil, L - 32000)
            C = New Collection
            Do While (EOF(fil) = 0)
                LineText = LineInput(fil)
                C.Add(LineText)
            Loop
            FileClose(fil)
            ' Output mode recreates the file, so only the kept lines remain. The handle stays open
            ' for the new message written below.
            FileOpen(fil, vafName, OpenMode.Output)
            Lines = C.Count
            For i = 1 To Lines
                PrintLine(fil, C.Item(i))
            Next
        End If

        PrintLine(fil, S) ' <----- real work done here.

        ' On Error covers only the close; failures before this point propagate to the caller.
        On Error GoTo Dropit
        FileClose(fil)
Dropit:

    End Sub
    Public Sub WriteLogStamped(ByVal S As String)
        ' Any error here, including one from WriteLog, is swallowed, so stamped logging never
        ' raises to the caller.
        On Error GoTo Happy
        Dim Big As String

        Big = "-----------------------------"
        Big = Big + vbCrLf + "Date: " + DateString + " " + TimeString
        Big = Big + vbCrLf + S
        WriteLog(Big)
Happy:
    End Sub

    Private Shared Sub WriteLogInitialize()
        WriteLog0("---------------------------")
        WriteLog0("---------------------------")
    End Sub
End Class
End Namespace
