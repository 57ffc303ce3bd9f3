' Watches one folder on a timer and copies each file that newly appears in it into a destination
' folder, logging each step to Log.txt in the application's startup folder. Button1_Click checks
' the three inputs, stores a first snapshot from GetFileList in oldfPath and starts Timer1. Each
' tick takes a new snapshot, sends every path missing from oldfPath to FileCopier, then makes the
' new snapshot the baseline. GetFileList and FileCopier retry by sleeping 500 ms and calling
' themselves, and 120 attempts either ends the program or skips a file; LogWriter retries the same
' way up to 5 times. Button2_Click stops the timer and undoes the UI changes, and minimising hides
' the window behind the tray icon.
Imports System.IO
Imports System.Reflection

Public Class Form1

    ''' <summary>
    ''' Full paths of the files found by the previous scan. Starts empty, with UBound -1, and
    ''' Button1_Click replaces it with a real snapshot before the first tick.
    ''' </summary>
    Dim oldfPath() As String = {}
    ''' <summary>
    ''' Shared retry count for GetFileList and FileCopier. Each of them resets it to 0 after a
    ''' success. LogWriter keeps its own count in LogRetryCounter.
    ''' </summary>
    Dim RetryCounter As Integer = 0
    ''' <summary>
    ''' Counts consecutive LogWriter attempts. It is reset to 0 after a successful write and when
    ''' the limit of 5 is reached.
    ''' </summary>
    Dim LogRetryCounter As Integer = 0
    Dim rnd = New Random
    ''' <summary>
    ''' Drawn once per run. Random.Next excludes its upper bound, so the value lies between 1000000
    ''' and 9999998. It is shown in Label7 and put in front of every log line, so lines from
    ''' different runs in the shared Log.txt can be told apart.
    ''' </summary>
    Dim RunID = rnd.Next(1000000, 9999999)

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '共通初期化
        Label5.Text = ""
        NotifyIcon1.Text = "フォルダ監視プログラム：停止"
        Label7.Text = "ID" & RunID.ToString
        Label6.Text = ""
        ' The tray icon stays hidden until the form is minimised. Form1_Resize uses its visibility
        ' as the sign that the window is already hidden.
        NotifyIcon1.Visible = False

        'アイコン読込
        Dim myIcon As New Icon(Assembly.GetExecutingAssembly().GetManifestResourceStream("WindowsApplication1.icon1.ico"))
        ' The form and the tray share this one Icon object. The start and stop buttons later
        ' replace both of them before disposing the old one.
        Me.Icon = myIcon
        NotifyIcon1.Icon = myIcon

        'ログ書込
        LogWriter(Date.Now & vbTab & "正常" & vbTab & "フォルダ監視プログラムが起動しました。")

        'プログラム終了する際に，ログ書込
        AddHandler Application.ApplicationExit, AddressOf Application_ApplicationExit

        '監視終了ボタン無効
        Button2.Enabled = False

    End Sub

    ''' <summary>
    ''' Each check shows a 3-second tooltip beside the offending control and exits before anything
    ''' changes, so a failed check leaves the timer stopped and the inputs enabled.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        '入力チェック
        '「監視するフォルダ」が空
        If TextBox1.Text = "" Then
            ToolTip1.Show("監視するフォルダを指定してください。", TextBox1, 10, -10, 3000)

            Exit Sub
        End If

        '存在しない「監視するフォルダ」が指定された場合
        If Not Directory.Exists(TextBox1.Text) Then
            ToolTip1.Show("指定したフォルダは存在しません。", TextBox1, 10, -10, 3000)

            Exit Sub
        End If

        '「監視する間隔」が数値ではない
        Dim dbInterval As Double
        ' Only intervals strictly between 0.01 and 10800 seconds get past the next two checks,
        ' which compare the text through VB's string-to-number conversion. Timer1.Interval is then
        ' the seconds times 1000: for example, 0.5 gives 500 ms.
        If Double.TryParse(TextBox2.Text, dbInterval) = False Then
            ToolTip1.Show("監視する間隔を入力してください（単位は「秒」）。", TextBox2, 10, -10, 3000)

            Exit Sub
        End If

        '「監視する間隔」が短すぎる場合
        If TextBox2.Text <= 0.01 Then
            ToolTip1.Show("監視する間隔を入力してください（単位は「秒」）。", TextBox2, 10, -10, 3000)

            Exit Sub
        End If

        '「監視する間隔」が長すぎる場合
        If TextBox2.Text >= 10800 Then
            ToolTip1.Show("監視する間隔を入力してください（単位は「秒」）。", TextBox2, 10, -10, 3000)

            Exit Sub
        End If

        '「コピー先フォルダ」が空
        If TextBox3.Text = "" Then
            ToolTip1.Show("コピー先フォルダを指定してください。", TextBox3, 10, -10, 3000)

            Exit Sub
        End If

        '存在しない「コピー先フォルダ」が指定された場合
        If Not Directory.Exists(TextBox3.Text) Then
            ToolTip1.Show("指定したフォルダは存在しません。", TextBox3, 10, -10, 3000)

            Exit Sub
        End If

        '「監視するフォルダ」と「コピー先フォルダ」に同じフォルダを指定された場合
        If TextBox1.Text = TextBox3.Text Then
            ToolTip1.Show("監視するフォルダとコピー先フォルダに同じフォルダを指定することはできません。", Button1, 10, -10, 3000)

            Exit Sub
        End If

        'プログレスバーに反映- スタイル:無限ループ
        ProgressBar1.Style = ProgressBarStyle.Marquee

        'プログレスバーに反映- 速度:2秒に1周で回転
        ProgressBar1.MarqueeAnimationSpeed = 20

        'プログレスバーを表示
        ProgressBar1.Visible = True

        'タイマー設定
        Timer1.Interval = TextBox2.Text * 1000

        'フォルダ取得
        oldfPath = GetFileList(TextBox1.Text)

        '監視開始
        Timer1.Start()

        'ラベル1設定
        Label5.Text = "監視中"

        'アイコン2設定
        NotifyIcon1.Text = "フォルダ監視プログラム：監視中"
        ' The new icon is read from an embedded resource. The old tray icon is disposed only after
        ' both the form and the tray point to the new one.
        Dim myIcon As New Icon(Assembly.GetExecutingAssembly().GetManifestResourceStream("WindowsApplication1.icon2.ico"))
        Dim oldIcon As Icon = NotifyIcon1.Icon
        Me.Icon = myIcon
        NotifyIcon1.Icon = myIcon
        oldIcon.Dispose()

        '入力項目無効
        TextBox1.Enabled = False
        TextBox2.Enabled = False
        TextBox3.Enabled = False
        ' Keeping the inputs disabled while watching fixes TextBox1 and TextBox3, which
        ' Timer1_Tick and FileCopier read again on every tick.
        Button1.Enabled = False
        Button3.Enabled = False
        Button4.Enabled = False

        'メッセージラベルクリア
        Label6.Text = ""

        '監視終了ボタン有効、フォーカス
        Button2.Enabled = True

        LogWriter(Date.Now & vbTab & "正常" & vbTab & "「" & TextBox1.Text & "」の監視を開始しました。監視間隔は「" & TextBox2.Text & "秒」，コピー先フォルダは「" & TextBox3.Text & "」です。")

        Button2.Focus()

    End Sub

    ''' <summary>
    ''' Reverses Button1_Click. oldfPath is left as it is, because the next start replaces it with a
    ''' fresh snapshot.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        '監視停止
        Timer1.Stop()

        'スタイルを1度処理した後に、無限ループへ変更（セクションとしての描画をクリア）
        ProgressBar1.Style = ProgressBarStyle.Blocks
        ProgressBar1.Style = ProgressBarStyle.Marquee

        'プログレスバーの回転速度を0に設定
        ProgressBar1.MarqueeAnimationSpeed = 0

        'ラベル1クリア
        Label5.Text = ""

        'アイコン1設定
        NotifyIcon1.Text = "フォルダ監視プログラム：停止"
        Dim myIcon As New Icon(Assembly.GetExecutingAssembly().GetManifestResourceStream("WindowsApplication1.icon1.ico"))
        Dim oldIcon As Icon = NotifyIcon1.Icon
        Me.Icon = myIcon
        NotifyIcon1.Icon = myIcon
        oldIcon.Dispose()

        '入力項目有効
        TextBox1.Enabled = True
        TextBox2.Enabled = True
        TextBox3.Enabled = True
        Button1.Enabled = True
        Button3.Enabled = True
        Button4.Enabled = True

        '監視終了ボタン無効
        Button2.Enabled = False

        LogWriter(Date.Now & vbTab & "正常" & vbTab & "「" & TextBox1.Text & "」の監視を終了しました。")

        Button1.Focus()

    End Sub

    ''' <summary>
    ''' Disabling the timer for the whole scan stops ticks from piling up while GetFileList or
    ''' FileCopier sleep and retry. Because it is re-enabled only at the end, each interval counts
    ''' from the end of the previous scan.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim cnt As Integer
        Dim cnt2 As Integer
        Dim fflag As Boolean

        '一旦、タイマーを止める
        Timer1.Enabled = False

        'フォルダ取得
        Dim newfPath() As String
        newfPath = GetFileList(TextBox1.Text)

        '比較する
        For cnt = 0 To UBound(newfPath)
            ' A path counts as new when it exactly equals no entry in oldfPath. With old {a, b}
            ' and new {a, b, c}, only c is copied. A file overwritten in place keeps its path, so
            ' it is not copied again.
            fflag = True
            For cnt2 = 0 To UBound(oldfPath)
                If newfPath(cnt) = oldfPath(cnt2) Then
                    fflag = False
                    Exit For
                End If
            Next

            If fflag = True Then
                LogWriter(Date.Now & vbTab & "正常" & vbTab & "「" & newfPath(cnt) & "」を検出しました。")
                FileCopier(newfPath(cnt))
            End If
        Next

        '新しい配列を元に配列上書き
        oldfPath = newfPath

        ' Any copy failure has already been logged or retried inside FileCopier, so watching
        ' continues with the new baseline.
        Timer1.Enabled = True

    End Sub

    Private Sub TextBox1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragEnter
        'ドラッグされているデータがファイルの場合、戻り値をコピーにする
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            ' The Copy effect is what lets the drop go ahead. Any other kind of data shows the
            ' no-drop cursor.
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Only the first dropped item is looked at. A dropped file, or a folder that is not first,
    ''' leaves TextBox1 unchanged.
    ''' </summary>
    Private Sub TextBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragDrop
        'ドラッグ＆ドロップされたものを文字列配列として取得
        Dim sFileName As String() = e.Data.GetData(DataFormats.FileDrop, False)

        'ドラッグされたのがフォルダの場合
        If Directory.Exists(sFileName(0)) Then
            TextBox1.Text = sFileName(0)
        End If
    End Sub

    Private Sub TextBox3_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox3.DragEnter
        'ドラッグされているデータがファイルの場合、戻り値をコピーにする
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Same as the TextBox1 handler, but it fills the destination folder box.
    ''' </summary>
    Private Sub TextBox3_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox3.DragDrop
        'ドラッグ＆ドロップされたものを文字列配列として取得
        Dim sFileName As String() = e.Data.GetData(DataFormats.FileDrop, False)

        'ドラッグされたのがフォルダの場合
        If Directory.Exists(sFileName(0)) Then
            TextBox3.Text = sFileName(0)
        End If
    End Sub

    ''' <summary>
    ''' Opens a folder picker rooted at the desktop that starts at C:\. Cancelling leaves TextBox1
    ''' unchanged.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim fdb As FolderBrowserDialog = New FolderBrowserDialog

        'ダイアログボックスに表示するキャプションを指定する
        fdb.Description = "監視するフォルダを指定してください。"

        'ダイアログのルートフォルダを指定する
        'デスクトップにする
        fdb.RootFolder = Environment.SpecialFolder.Desktop

        '初期表示するフォルダを指定する
        'c:\にする
        fdb.SelectedPath = "C:\"

        '新しいフォルダを作成するボタンボタンを表示するかどうかを指定する
        fdb.ShowNewFolderButton = False

        If fdb.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            TextBox1.Text = fdb.SelectedPath
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        ' Same picker as Button3, but the selection goes to the destination folder box.
        Dim fdb As FolderBrowserDialog = New FolderBrowserDialog

        'ダイアログボックスに表示するキャプションを指定する
        fdb.Description = "コピー先フォルダを指定してください。"

        'ダイアログのルートフォルダを指定する
        'デスクトップにする
        fdb.RootFolder = Environment.SpecialFolder.Desktop

        '初期表示するフォルダを指定する
        'c:\にする
        fdb.SelectedPath = "C:\"

        '新しいフォルダを作成するボタンボタンを表示するかどうかを指定する
        fdb.ShowNewFolderButton = False

        If fdb.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            TextBox3.Text = fdb.SelectedPath
        End If

    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        '最小化されたときはウィンドウを非表示とする
        ' While the tray icon shows, the window is already hidden: Mono raises Resize, still
        ' minimised, when a restore shows the window again.
        If Me.WindowState = FormWindowState.Minimized And Not NotifyIcon1.Visible Then
            '非表示とする
            Me.Visible = False
            '通知アイコンの表示
            NotifyIcon1.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The window is always made visible. Only when it is still minimised is it restored and
    ''' activated and the tray icon hidden, which lets Form1_Resize hide it again on the next
    ''' minimise.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        'フォームを表示する
        Me.Visible = True
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal

            'アクティブにする
            Me.Activate()

            '通知アイコン非表示
            NotifyIcon1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Tray menu item that does exactly what the tray double-click does.
    ''' </summary>
    Private Sub ウィンドウを表示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ウィンドウを表示ToolStripMenuItem.Click
        'フォームを表示する
        Me.Visible = True
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal

            'アクティブにする
            Me.Activate()

            '通知アイコン非表示
            NotifyIcon1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Attached in Form1_Load. It writes the exit line and then detaches itself, so it runs once
    ''' per exit.
    ''' </summary>
    Private Sub Application_ApplicationExit(sender As Object, e As EventArgs)

        LogWriter(Date.Now & vbTab & "正常" & vbTab & "フォルダ監視プログラムが終了しました。")

        RemoveHandler Application.ApplicationExit, AddressOf Application_ApplicationExit

    End Sub

    '-----------------------------------------------
    'key    :ファイル一覧取得
    'in     :ディレクトリパス
    'out    :zPaths()
    '-----------------------------------------------
    Public Function GetFileList(ByVal ipath As String) As String()
        Dim di As DirectoryInfo
        Dim cnt As Integer
        Dim zPaths() As String = {}
        Dim files() As FileInfo

        '引数をディレクトリオブジェクトに設定
        di = New DirectoryInfo(ipath)

        Try

            ' The counter is checked before each listing attempt. The first call raises it from 0
            ' to 1, and each DirectoryNotFoundException sleeps 500 ms and recurses, adding one
            ' more. When a call starts with the count at 120, the monitored folder is treated as
            ' lost and the program ends. The count is shared with FileCopier, so copy retries add
            ' to it.
            If RetryCounter = 120 Then
                '一旦、タイマーを止める
                Timer1.Stop()

                'プログレスバーの回転速度を0に設定
                ProgressBar1.MarqueeAnimationSpeed = 0

                ' The timer is stopped and the marquee frozen before this blocking message box.
                ' Close and End then terminate the process.
                MessageBox.Show("監視フォルダを見失いました。" & vbCrLf & _
                                "監視フォルダを確認してください。プログラムを終了します。", _
                                "フォルダ監視プログラム", _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                LogWriter(Date.Now & vbTab & "異常" & vbTab & "監視フォルダを見失いました。監視フォルダを確認してください。")
                LogWriter(Date.Now & vbTab & "異常" & vbTab & "監視の続行が不可能であるため，プログラムを終了します。")

                RetryCounter = 0

                'プログラムを終了
                Me.Close()
                End

            Else
                RetryCounter = RetryCounter + 1
            End If

            ' GetFiles returns only the files directly in the folder, so files in subfolders are
            ' never detected or copied.
            files = di.GetFiles()

            For cnt = 0 To UBound(files)
                ' The array grows by one slot per file. For an empty folder UBound(files) is -1,
                ' so the loop is skipped and an empty array is returned.
                ReDim Preserve zPaths(UBound(zPaths) + 1)
                zPaths(UBound(zPaths)) = files(cnt).FullName
            Next

            ' Reset after a successful listing, so a later failure again gets the full 120
            ' attempts.
            RetryCounter = 0

        Catch ex As DirectoryNotFoundException
            Threading.Thread.Sleep(500)
            ' The nested call's result replaces the empty array. Each retry adds one level of
            ' recursion.
            zPaths = GetFileList(ipath)
        End Try

        Return zPaths

    End Function

    '-----------------------------------------------
    'key    :ファイルコピー
    'in     :コピー元ファイルパス
    'out    :なし
    '-----------------------------------------------
    Public Sub FileCopier(ByVal cPath As String)
        'コピー先ファイルが存在するか？
        If Directory.Exists(TextBox3.Text) Then

            'コピー先ファイル名が存在するか？
            If Directory.Exists(TextBox3.Text & "\" & Path.GetFileName(cPath)) Then
                ' A folder with the same name blocks the copy. This is logged once with no retry,
                ' and the file stays in the new baseline, so it is not tried again.
                LogWriter(Date.Now & vbTab & "異常" & vbTab & "「" & cPath & "」をコピーできませんでした。コピー先フォルダに同名のフォルダが存在している可能性があります。")

            Else
                Try

                    ' Each IOException, such as a destination file that is in use, sleeps 500 ms
                    ' and recurses. At 120 attempts the file is logged as not copied and skipped,
                    ' and the count is reset.
                    If RetryCounter = 120 Then
                        LogWriter(Date.Now & vbTab & "異常" & vbTab & "「" & cPath & "」をコピーできませんでした。コピー先フォルダの同名ファイルが使用中の可能性があります。")
                        RetryCounter = 0
                        Exit Sub

                    Else
                        RetryCounter = RetryCounter + 1
                    End If

                    ' The file goes directly into the destination folder under its own name, and
                    ' an existing file with that name is overwritten.
                    File.Copy(cPath, TextBox3.Text & "\" & Path.GetFileName(cPath), True)

                    LogWriter(Date.Now & vbTab & "正常" & vbTab & "「" & cPath & "」をコピーしました。")

                    RetryCounter = 0

                Catch ex As IOException
                    Threading.Thread.Sleep(500)
                    FileCopier(cPath)
                End Try


            End If

        Else
            ' A missing destination folder is retried every 500 ms through recursion. At 120
            ' attempts it is treated as lost and the program ends.
            If RetryCounter = 120 Then
                'プログレスバーの回転速度を0に設定
                ProgressBar1.MarqueeAnimationSpeed = 0

                MessageBox.Show("コピー先フォルダを見失いました。" & vbCrLf & _
                                "コピー先フォルダを確認してください。プログラムを終了します。", _
                                "フォルダ監視プログラム", _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                LogWriter(Date.Now & vbTab & "異常" & vbTab & "コピー先フォルダを見失いました。コピー先フォルダを確認してください。")
                LogWriter(Date.Now & vbTab & "異常" & vbTab & "監視の続行が不可能であるため，プログラムを終了します。")

                RetryCounter = 0

                'プログラムを終了
                Me.Close()
                End
            Else
                ' The count keeps rising across both branches. For example, IO retries that came
                ' before the folder vanished already count toward the 120.
                RetryCounter = RetryCounter + 1
                Threading.Thread.Sleep(500)
                FileCopier(cPath)
            End If

        End If
    End Sub

    '-----------------------------------------------
    'key    :ログ書込
    'in     :ログ文字列
    'out    :なし
    '-----------------------------------------------
    Public Sub LogWriter(ByVal wLog As String)
        Dim appPath As String
        Dim logPath As String
        Dim Filewriter As System.IO.StreamWriter

        appPath = Application.StartupPath

        ' A directory named Log.txt means no write can succeed, so the method gives up at once
        ' without retrying.
        If Directory.Exists(Path.Combine(appPath, "Log.txt")) Then
            Label6.Text = "Logファイルへの書き込みができません。"
            Exit Sub
        End If

        Try

            ' First attempt raises the count from 0 to 1. Each IOException sleeps 500 ms and
            ' recurses, and when a call starts with the count at 5, five attempts have failed. The
            ' message is then left in Label6 and the line is dropped.
            If LogRetryCounter = 5 Then
                Label6.Text = "Logファイルへの書き込みができません。"
                LogRetryCounter = 0
                Exit Sub
            Else
                ' Clearing the label on every attempt removes an earlier failure message once
                ' logging is tried again.
                Label6.Text = ""
                LogRetryCounter = LogRetryCounter + 1
            End If

            logPath = Path.Combine(appPath, "Log.txt")
            ' The second argument appends to Log.txt, and the file is created if it does not
            ' exist.
            Filewriter = New System.IO.StreamWriter(logPath, True, System.Text.Encoding.GetEncoding("utf-8"))

            Try
                ' Callers pass date, status and message separated by tabs, so each line reads
                ' "ID<RunID>", a tab, then the caller's text.
                Filewriter.Write("ID" & RunID.ToString & vbTab & wLog & vbCrLf)
            Finally
                ' Closing in Finally releases the file even when Write throws, so the retry can
                ' open it again.
                Filewriter.Close()
            End Try

            LogRetryCounter = 0

        Catch ex As IOException
            Threading.Thread.Sleep(500)
            LogWriter(wLog)

        Catch ex As UnauthorizedAccessException
            Label6.Text = "Logファイルへの書き込みができません。"
        End Try
    End Sub


End Class
