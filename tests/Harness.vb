Imports System.Diagnostics
Imports Microsoft.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A copy of the built program in a temporary folder with its own database, run as a user runs it:
''' mono CostRateBatch.exe [mode] on the display the test run has (Xvfb), keys pressed with xdotool.
''' </summary>
Public Class Harness
    Implements IDisposable

    Public ReadOnly Dir As String
    Public Output As String = ""
    Private mproc As Process
    Private mstdout As Text.StringBuilder

    Public Sub New()
        Dim strBuilt As String = AppContext.BaseDirectory
        Do Until IO.Directory.Exists(Path.Combine(strBuilt, "src", "bin", "Debug", "net48"))
            strBuilt = IO.Path.GetDirectoryName(strBuilt.TrimEnd("/"c))
        Loop
        strBuilt = Path.Combine(strBuilt, "src", "bin", "Debug", "net48")
        Dir = Path.Combine(Path.GetTempPath(), "crb_" & Guid.NewGuid().ToString("N"))
        For Each f As String In IO.Directory.GetFiles(strBuilt, "*", SearchOption.AllDirectories)
            Dim strTo As String = Path.Combine(Dir, Path.GetRelativePath(strBuilt, f))
            IO.Directory.CreateDirectory(Path.GetDirectoryName(strTo))
            File.Copy(f, strTo)
        Next
        Exec(File.ReadAllText(Path.Combine(Dir, "DB", "schema.sql")))
    End Sub

    ''' <summary>Runs SQL; aryPara alternates a parameter name (without the colon) and its value.</summary>
    Public Function Exec(ByVal strSQL As String, ByVal ParamArray aryPara() As Object) As Integer
        Using cnn As New SqliteConnection("Data Source=" & Path.Combine(Dir, "mate.db") & ";Pooling=False")
            cnn.Open()
            Using cmd As SqliteCommand = cnn.CreateCommand()
                cmd.CommandText = strSQL
                For i As Integer = 0 To aryPara.Length - 2 Step 2
                    cmd.Parameters.AddWithValue(":" & CStr(aryPara(i)), aryPara(i + 1))
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    ''' <summary>The first column of every row, as text ("" for NULL).</summary>
    Public Function Rows(ByVal strSQL As String) As List(Of String)
        Dim lst As New List(Of String)
        Using cnn As New SqliteConnection("Data Source=" & Path.Combine(Dir, "mate.db") & ";Pooling=False")
            cnn.Open()
            Using cmd As SqliteCommand = cnn.CreateCommand()
                cmd.CommandText = strSQL
                Using rdr = cmd.ExecuteReader()
                    While rdr.Read()
                        lst.Add(If(rdr.IsDBNull(0), "", Convert.ToString(rdr.GetValue(0), Globalization.CultureInfo.InvariantCulture)))
                    End While
                End Using
            End Using
        End Using
        Return lst
    End Function

    Public Function Value(ByVal strSQL As String) As String
        Return Rows(strSQL).FirstOrDefault()
    End Function

    Public Function Log() As String
        Dim strFile As String = Path.Combine(Dir, "LOG", "H9707MK.log")
        Return If(File.Exists(strFile), File.ReadAllText(strFile), "")
    End Function

    Public ReadOnly Property IniFile As String
        Get
            Return Path.Combine(Dir, "INI", "H9707MK_初期設定.xml")
        End Get
    End Property

    ''' <summary>Sets one setting of the INI file.</summary>
    Public Sub SetIni(ByVal strName As String, ByVal strValue As String)
        Dim strText As String = File.ReadAllText(IniFile)
        strText = Text.RegularExpressions.Regex.Replace(strText, "<" & strName & "\s*/>|<" & strName & ">[^<]*</" & strName & ">", "<" & strName & ">" & strValue & "</" & strName & ">")
        File.WriteAllText(IniFile, strText)
    End Sub

    Public Sub SName(ByVal intSub As Integer, ByVal decValue1 As Decimal, Optional ByVal decValue2 As Decimal = 0)
        Exec("INSERT OR REPLACE INTO SNAME VALUES (1, 999, :SUB, :VALUE1, :VALUE2)", "SUB", intSub, "VALUE1", decValue1, "VALUE2", decValue2)
    End Sub

    ''' <summary>Starts the program; mode "" is the interactive start.</summary>
    Public Sub Start(ByVal strMode As String)
        Dim psi As New ProcessStartInfo("mono", "CostRateBatch.exe " & strMode) With {
            .WorkingDirectory = Dir, .RedirectStandardOutput = True, .RedirectStandardError = True, .UseShellExecute = False}
        psi.Environment("MONO_IOMAP") = "all"
        mstdout = New Text.StringBuilder
        mproc = Process.Start(psi)
        AddHandler mproc.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock mstdout : mstdout.AppendLine(e.Data) : End SyncLock
        mproc.BeginOutputReadLine()
        mproc.BeginErrorReadLine()
    End Sub

    ''' <summary>Waits for the program to end; False when it is still running after the time limit.</summary>
    Public Function WaitExit(Optional ByVal intSeconds As Integer = 60) As Boolean
        Dim blnEnded As Boolean = mproc.WaitForExit(intSeconds * 1000)
        If blnEnded Then mproc.WaitForExit() Else mproc.Kill(True)
        SyncLock mstdout : Output = mstdout.ToString() : End SyncLock
        Return blnEnded
    End Function

    ''' <summary>Runs a batch mode (1, 2, 3) to its end.</summary>
    Public Sub Run(ByVal strMode As String)
        Start(strMode)
        Assert.True(WaitExit(), "the program did not end by itself")
    End Sub

    ''' <summary>Waits until a window with this name is on the display.</summary>
    Public Sub WaitWindow(ByVal strName As String)
        For i As Integer = 1 To 100
            If Xdotool("search --onlyvisible --name " & strName).Trim() <> "" Then Threading.Thread.Sleep(500) : Exit Sub
            Threading.Thread.Sleep(200)
        Next
        Throw New TimeoutException(strName)
    End Sub

    ''' <summary>Presses keys (xdotool key names, or "type:text"), with a pause after each.</summary>
    Public Sub Keys(ParamArray aryKeys() As String)
        For Each strKey As String In aryKeys
            If strKey.StartsWith("type:") Then
                Xdotool("type " & strKey.Substring(5))
            ElseIf strKey.StartsWith("click:") Then
                Xdotool("mousemove " & strKey.Substring(6).Replace(",", " ") & " click 1")
            Else
                Xdotool("key " & strKey)
            End If
            Threading.Thread.Sleep(700)
        Next
    End Sub

    ''' <summary>Waits until the log holds the text.</summary>
    Public Sub WaitLog(ByVal strText As String)
        For i As Integer = 1 To 100
            If Log().Contains(strText) Then Exit Sub
            Threading.Thread.Sleep(200)
        Next
        Throw New TimeoutException(strText)
    End Sub

    Public ReadOnly Property Running As Boolean
        Get
            Return Not mproc.HasExited
        End Get
    End Property

    ''' <summary>Clicks into a box of the range dialog (x, y from its header's program id), as a user takes the keyboard back.</summary>
    Public Sub ClickDialog(ByVal intX As Integer, ByVal intY As Integer)
        Dim strWin As String = Xdotool("search --onlyvisible --name H9707MK").Split(vbLf)(0).Trim()
        Xdotool($"mousemove --window {strWin} {intX} {intY} click 1")
        Threading.Thread.Sleep(500)
    End Sub

    Private Function Xdotool(ByVal strArgs As String) As String
        Dim psi As New ProcessStartInfo("xdotool", strArgs) With {.RedirectStandardOutput = True, .RedirectStandardError = True, .UseShellExecute = False}
        Using p As Process = Process.Start(psi)
            Dim strOut As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return strOut
        End Using
    End Function

    Public Shared Function Ymd(ByVal dtm As Date) As String
        Return dtm.ToString("yyyyMMdd")
    End Function

    ''' <summary>The run date of modes 1 to 3 for the steps that run on the next day: mode 3 follows the clock at noon.</summary>
    Public Shared Function Mode3Next() As Date
        Return If(Now.Hour < 12, Today, Today.AddDays(1))
    End Function

    ''' <summary>The run date of mode 3 for the steps that run on the day before.</summary>
    Public Shared Function Mode3Prev() As Date
        Return If(Now.Hour < 12, Today.AddDays(-1), Today)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If mproc IsNot Nothing AndAlso Not mproc.HasExited Then mproc.Kill(True)
        Try
            IO.Directory.Delete(Dir, True)
        Catch
        End Try
    End Sub

End Class
