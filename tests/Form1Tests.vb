''' <summary>
''' One test a job of the folder watcher, driving Form1 as a user would. The tests share the
''' one Log.txt beside the test host, so they stay in this one class, whose tests xunit runs one
''' at a time. Minimising needs a window manager on the display (the README's test command starts one).
''' </summary>
Public Class Form1Tests

    ''' <summary>
    ''' Every test reads this one shared log, so the file can hold lines from earlier runs and from
    ''' other forms; LogLines filters them by ID.
    ''' </summary>
    Private Shared ReadOnly LogPath As String = Path.Combine(Application.StartupPath, "Log.txt")

    ''' <summary>
    ''' The form is shown and its pending messages are pumped once, so its start-up work (the ID in
    ''' Label7 and the start log line) is done before the caller's asserts run. The caller disposes
    ''' the form.
    ''' </summary>
    Private Shared Function Shown() As Form1
        Dim f As New Form1
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' The message loop is pumped for at most 10 seconds so that form events and timer work can run
    ''' on this thread. A timeout does not fail the test by itself; the asserts after the call do.
    ''' </summary>
    Private Shared Sub PumpUntil(done As Func(Of Boolean))
        Dim limit = Date.Now.AddSeconds(10)
        Do Until done() OrElse Date.Now > limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Shared Function LogLines(f As Form1) As String()
        ' Only lines beginning with this form's ID and a tab are kept. For example, "ID1234567"
        ' matches "ID1234567<tab>…" but not a line from another form's ID.
        Return File.ReadAllLines(LogPath).Where(Function(l) l.StartsWith(f.Label7.Text & vbTab)).ToArray()
    End Function

    Private Shared Function NewFolder() As String
        ' The "N" format gives 32 hex digits with no dashes, so each call makes a new, empty
        ' folder under the temp path. The folders are never removed.
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
    End Function

    Private Shared Sub StartWatching(f As Form1, watched As String, destination As String)
        f.TextBox1.Text = watched
        ' A 0.1 second interval keeps the polling fast. The same "0.1" text reappears in the start
        ' message asserted in WatchingCopiesEachNewFile.
        f.TextBox2.Text = "0.1"
        f.TextBox3.Text = destination
        f.Button1.PerformClick()
    End Sub

    <Fact>
    Public Sub StartShowsIdAndLogsStart()
        Using f = Shown()
            ' "ID" must be followed by exactly seven digits.
            Assert.Matches("^ID\d{7}$", f.Label7.Text)
            Assert.Single(LogLines(f), Function(l) l.EndsWith("正常" & vbTab & "フォルダ監視プログラムが起動しました。"))
        End Using
    End Sub

    <Fact>
    Public Sub BadInputDoesNotStartWatching()
        Dim watched = NewFolder(), destination = NewFolder()
        Using f = Shown()
            ' Each triple is watched folder, interval and destination. They cover an empty watched
            ' folder, a missing one, a non-numeric interval, 0.01 and 10800, an empty destination,
            ' a missing one, and a destination equal to the watched folder.
            For Each c In {({"", "1", destination}), ({watched & "x", "1", destination}), ({watched, "abc", destination}),
                           ({watched, "0.01", destination}), ({watched, "10800", destination}), ({watched, "1", ""}),
                           ({watched, "1", destination & "x"}), ({watched, "1", watched})}
                f.TextBox1.Text = c(0)
                f.TextBox2.Text = c(1)
                f.TextBox3.Text = c(2)
                f.Button1.PerformClick()
                Assert.False(f.Timer1.Enabled, String.Join("|", c))
                Assert.True(f.TextBox1.Enabled)
            Next
            ' The rejected clicks add nothing to the log, so only the start-up line is left for
            ' this ID.
            Assert.Equal(1, LogLines(f).Length)
        End Using
    End Sub

    <Fact>
    Public Sub WatchingCopiesEachNewFile()
        Dim watched = NewFolder(), destination = NewFolder()
        File.WriteAllText(Path.Combine(watched, "before.txt"), "old")
        ' A folder named taken.txt in the destination makes the copy of that file fail. The folder
        ' must also stay empty.
        Directory.CreateDirectory(Path.Combine(destination, "taken.txt"))
        ' The stale a.txt must be overwritten by the new one.
        File.WriteAllText(Path.Combine(destination, "a.txt"), "stale")
        Using f = Shown()
            StartWatching(f, watched, destination)
            Assert.Equal("監視中", f.Label5.Text)
            Assert.False(f.TextBox1.Enabled)
            Assert.True(f.Button2.Enabled)
            Assert.Contains(LogLines(f), Function(l) l.EndsWith("「" & watched & "」の監視を開始しました。監視間隔は「0.1秒」，コピー先フォルダは「" & destination & "」です。"))

            For Each name In {"a.txt", "b.txt", "taken.txt"}
                File.WriteAllText(Path.Combine(watched, name), name)
            Next
            ' Up to 10 seconds are allowed for this ID to reach eight log lines. If fewer arrive,
            ' the asserts below report the failure.
            PumpUntil(Function() LogLines(f).Length >= 8)

            Dim lines = LogLines(f)
            For Each name In {"a.txt", "b.txt"}
                Assert.Equal(name, File.ReadAllText(Path.Combine(destination, name)))
                Assert.Contains(lines, Function(l) l.EndsWith("「" & Path.Combine(watched, name) & "」を検出しました。"))
                Assert.Contains(lines, Function(l) l.EndsWith("「" & Path.Combine(watched, name) & "」をコピーしました。"))
            Next
            Assert.False(File.Exists(Path.Combine(destination, "before.txt")))
            Assert.Contains(lines, Function(l) l.Contains("異常" & vbTab & "「" & Path.Combine(watched, "taken.txt") & "」をコピーできませんでした。"))
            Assert.Empty(Directory.GetFiles(Path.Combine(destination, "taken.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub StopWatchingEnablesInputAgain()
        Dim watched = NewFolder()
        Using f = Shown()
            StartWatching(f, watched, NewFolder())
            ' Stopping must turn the timer off, re-enable every input, disable Stop, clear the
            ' status label and log the end of watching last.
            f.Button2.PerformClick()
            Assert.False(f.Timer1.Enabled)
            Assert.True(f.TextBox1.Enabled AndAlso f.TextBox2.Enabled AndAlso f.TextBox3.Enabled AndAlso f.Button1.Enabled)
            Assert.False(f.Button2.Enabled)
            Assert.Equal("", f.Label5.Text)
            Assert.EndsWith("「" & watched & "」の監視を終了しました。", LogLines(f).Last())
        End Using
    End Sub

    <Fact>
    Public Sub DroppedFolderFillsField()
        Dim folder = NewFolder(), plain = Path.Combine(folder, "f.txt")
        File.WriteAllText(plain, "")
        ' Each event carries one path in FileDrop format, with every effect allowed and none
        ' chosen yet.
        Dim dropped = Function(p As String) New DragEventArgs(New DataObject(DataFormats.FileDrop, {p}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        Using f = Shown()
            For Each box In {f.TextBox1, f.TextBox3}
                ' Going through IDropTarget raises the control's drag events directly, without a
                ' real drag.
                Dim target As IDropTarget = box
                Dim enter = dropped(folder)
                target.OnDragEnter(enter)
                Assert.Equal(DragDropEffects.Copy, enter.Effect)
                target.OnDragDrop(dropped(folder))
                Assert.Equal(folder, box.Text)
                ' A dropped file, as opposed to a folder, must leave the field unchanged.
                target.OnDragDrop(dropped(plain))
                Assert.Equal(folder, box.Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub MinimiseHidesToTrayAndMenuRestores()
        Using f = Shown()
            ' The summary's window-manager requirement applies here: without one, the form may
            ' never become hidden.
            f.WindowState = FormWindowState.Minimized
            PumpUntil(Function() Not f.Visible)
            Assert.False(f.Visible)
            Assert.True(f.NotifyIcon1.Visible)
            ' The tray menu item must bring the form back to normal size and hide the tray icon
            ' again.
            f.ウィンドウを表示ToolStripMenuItem.PerformClick()
            PumpUntil(Function() f.WindowState = FormWindowState.Normal)
            Assert.True(f.Visible)
            Assert.Equal(FormWindowState.Normal, f.WindowState)
            Assert.False(f.NotifyIcon1.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub UnwritableLogIsReported()
        File.Delete(LogPath)
        ' A folder with the log's name makes every log write fail, so the form must report this at
        ' start-up. The finally block removes the folder so later tests can log.
        Directory.CreateDirectory(LogPath)
        Try
            Using f = Shown()
                Assert.Equal("Logファイルへの書き込みができません。", f.Label6.Text)
            End Using
        Finally
            Directory.Delete(LogPath)
        End Try

        ' A log held by another process after copy retries is still given up after 5 tries.
        Dim watched = NewFolder(), destination = NewFolder()
        ' With the destination a.txt locked and shared with no one, the early copy attempts fail.
        ' After 4 seconds the thread takes the log exclusively, releases a.txt, and holds the log
        ' for 5 seconds.
        Dim target = File.Open(Path.Combine(destination, "a.txt"), FileMode.Create, FileAccess.ReadWrite, FileShare.None)
        Dim holder As New Threading.Thread(Sub()
                                               Threading.Thread.Sleep(4000)
                                               Using File.Open(LogPath, FileMode.Append, FileAccess.Write, FileShare.None)
                                                   target.Dispose()
                                                   Threading.Thread.Sleep(5000)
                                               End Using
                                           End Sub)
        Using f = Shown()
            StartWatching(f, watched, destination)
            File.WriteAllText(Path.Combine(watched, "a.txt"), "a")
            holder.Start()
            ' The thread ends after about 9 seconds, which is inside PumpUntil's 10-second limit.
            PumpUntil(Function() Not holder.IsAlive)
            Assert.Equal("a", File.ReadAllText(Path.Combine(destination, "a.txt")))
            Assert.Equal("Logファイルへの書き込みができません。", f.Label6.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExitIsLoggedOnce()
        Dim f As New Form1
        AddHandler f.Shown, Sub() f.Close()
        ' Application.Run returns once the form closes itself on Shown.
        Application.Run(f)
        Dim other As New Form
        AddHandler other.Shown, Sub() other.Close()
        ' A second, unrelated message loop runs and ends. The end line must still appear only once
        ' for this ID.
        Application.Run(other)
        Assert.Single(LogLines(f), Function(l) l.EndsWith("フォルダ監視プログラムが終了しました。"))
    End Sub

End Class
