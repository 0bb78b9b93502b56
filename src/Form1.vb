' Runs a desktop alarm clock whose alarm items are stored one per '.AlarmInfo' text file in the
' user's application-data folder. LoadAlarmInfo reads these files into the alarmInfo list and the
' list box; the edit boxes, buttons and per-field dirty flags let the user change items, and
' SaveAlarmInfoToFile writes them back. Most file-changing actions then clear the non-snooze
' entries and call LoadAlarmInfo again, so the list, the list box and the files agree. A 100 ms
' timer drives MainLoop, which once per minute tests enabled items in list order and shows the
' AlarmMessage form, with sound, for the first one that is due. Snooze items made by SetSnooze
' exist only in memory and survive reloads. The nested InitFile class keeps key=value settings
' such as auto-close and snooze time.
Imports System.Text
Imports System.IO
Imports System.ComponentModel


''' <summary>
''' Main window. Setting SelectedItem or Text from code raises the same events a user edit does, so
''' the Boolean flags below let the event handlers tell programmatic changes from user actions.
''' </summary>
Public Class Form1
    Public APP_VER As String
    ''' <summary>
    ''' Holds every loaded alarm item plus any snooze items added by SetSnooze. LoadAlarmInfo
    ''' appends without clearing, so callers first remove the non-snooze entries with RemoveAll;
    ''' snooze entries therefore survive reloads and live only in memory.
    ''' </summary>
    Public alarmInfo As List(Of alarmInfoItem) = New List(Of alarmInfoItem)

    ''' <summary>
    ''' Program folder with a trailing backslash, used to locate the help RTF file.
    ''' </summary>
    Public strExePath As String
    ''' <summary>
    ''' Starting folder for the sound-file picker; the form exits at load if it is missing.
    ''' </summary>
    Public strSoundPath As String
    ''' <summary>
    ''' Folder scanned for '*.AlarmInfo' files; every item is read from and written to this folder
    ''' as its name plus '.AlarmInfo'.
    ''' </summary>
    Public strInfoPath As String

    ''' <summary>
    ''' A WinForms timer, so MainLoop runs on the UI thread and may touch controls directly.
    ''' </summary>
    Public mainTimer As Timer = New Timer()

    ''' <summary>
    ''' Path of the settings file and its in-memory store; values reach the disk only when
    ''' SaveToFile is called, which happens on closing and after a snooze is set.
    ''' </summary>
    Public strInitPath As String
    Public initInfo As InitFile

    ' 現在の設定
    Public Structure alarmInfoItem
        ''' <summary>
        ''' All fields hold text as read from the file. The List fields are reference types, so
        ''' copying the structure shares the same list objects rather than duplicating them.
        ''' </summary>
        Public alarmEnabled As Boolean         ' アラームを鳴らすかどうか
        Public alarmItemName As String         ' アラーム 設定の名前
        ''' <summary>
        ''' Each entry is an 8-digit yyyyMMdd string, or '今日', which matches every day.
        ''' </summary>
        Public day As List(Of String)          ' 日付
        ''' <summary>
        ''' A run of weekday characters from 日月火水木金土; each character stands for one weekday.
        ''' </summary>
        Public dayOfWeek As String             ' 毎週〇曜日
        ''' <summary>
        ''' Day numbers 1 to 32 as strings, where 32 stands for the last day of the month.
        ''' </summary>
        Public dayOfMonth As List(Of String)   ' 毎月
        ''' <summary>
        ''' 4-digit MMdd strings; a 3-digit entry in the file is padded with a leading zero.
        ''' </summary>
        Public dayOfYear As List(Of String)    ' 毎年
        ''' <summary>
        ''' 4-digit HHmm strings, padded the same way and compared with the current time formatted
        ''' as HHmm.
        ''' </summary>
        Public alarmAt As List(Of String)      ' 時刻
        ''' <summary>
        ''' Full path of the sound file played through the media player; an empty string means no
        ''' sound.
        ''' </summary>
        Public alarmSound As String            ' 鳴らせる音
        ''' <summary>
        ''' Each '&lt;br&gt;' in this text becomes a line break when the alarm is shown.
        ''' </summary>
        Public alarmMessage As String          ' 表示する文字
    End Structure
    ''' <summary>
    ''' Snapshot of the item last put on screen by DisplayAlarmInfoToGUI. The TextChanged handlers
    ''' compare the text boxes with it to set the dirty flags, and the cancel button redisplays it.
    ''' </summary>
    Public curAlarmItem As alarmInfoItem
    ''' <summary>
    ''' Time of the last minute check. MainLoop compares its mm:ss with the current time, so the 00
    ''' second, which spans about ten 100 ms ticks, triggers one check.
    ''' </summary>
    Public prevTime As Date

    ''' <summary>
    ''' Prefix shown in the list box for paused items. Names beginning with it are refused, and
    ''' lookups strip it to get the file name.
    ''' </summary>
    Public Const PAUSED_CHAR As String = "×"
    Public Const SNOOZE_PREFIX As String = "★再通知: "   ' SetSnooze の再通知項目の名前の先頭（再読込でも消さない）
    Public numLoadedInfo As Integer = 0       ' 読み込んだ有効な設定の数
    Public numPausedInfo As Integer = 0       ' 読み込んだ無効な設定の数
    Public bListBoxProcessing As Boolean      ' 現在リストボックスの処理中かどうか(SelectedIndex の値変更を無視するため)
    Public prevItemName As String             ' 前回選択されていたアイテム名
    Public curItemName As String              ' 今回選択されたアイテム名
    Public bComeFromNew As Boolean            ' 現在新規ボタン押下の処理中である
    Public bComeFromFormClosing As Boolean    ' フォームクローズの処理中である
    Public Const NAME_MAX_LENGTH = 100        ' 項目名の最大長
    ''' <summary>
    ''' One player instance is shared by all alarm displays; setting URL replaces whatever was
    ''' loaded before.
    ''' </summary>
    Public mediaPLayer1 As WMPLib.WindowsMediaPlayer = New WMPLib.WindowsMediaPlayerClass
    ''' <summary>
    ''' bDirtyAll is the OR of the per-field flags and is recomputed by DetermineDirty; the prompts
    ''' that offer to save unsaved changes test only bDirtyAll.
    ''' </summary>
    Public bDirtyAll As Boolean = False
    Public bDirtyDay As Boolean = False
    Public bDirtyDayOfWeek As Boolean = False
    Public bDirtyDayOfMonth As Boolean = False
    Public bDirtyDayOfYear As Boolean = False
    Public bDirtyAlarmAt As Boolean = False
    Public bDirtyAlarmSound As Boolean = False
    Public bDirtyAlarmMessage As Boolean = False

    ''' <summary>
    ''' Set when an alarm message is shown. MainLoop's auto-close branch hides the message only
    ''' while this is True, then clears it.
    ''' </summary>
    Public bAlarmDisplayed As Boolean = False

    ''' <summary>
    ''' Win32 SetWindowPos arguments: -1 places the window above non-topmost windows, and the flags
    ''' show it without moving, resizing or activating it and without sending WM_WINDOWPOSCHANGING.
    ''' </summary>
    Private Const HWND_TOPMOST As Integer = -1
    Private Const SWP_SHOWWINDOW As Integer = &H40
    Private Const SWP_NOACTIVATE As Integer = &H10
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOSENDCHANGING As Integer = &H400
    ''' <summary>
    ''' The parameters are declared as Int64, which is why DisplayAlarm passes the window handle
    ''' through ToInt64.
    ''' </summary>
    Private Declare Sub SetWindowPos Lib "user32" _
    (ByVal hWnd As Int64, ByVal hWndInsertAfter As Int64, ByVal x As Int64, ByVal y As Int64, ByVal cx As Int64, ByVal cy As Int64, ByVal wFlags As Int64)


    '----------------------------------------------------------------------
    '   フォームロード
    '----------------------------------------------------------------------
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' exe ファイルの実行フォルダー
        strExePath = Application.StartupPath
        ' Load order matters: the folders are checked first, InitFile is created before anything
        ' reads settings, the timer starts, LoadAlarmInfo fills the list, and only then is the
        ' first active item selected. A trailing backslash is added so later paths can be built by
        ' plain concatenation.
        If Strings.Right(strExePath, 1) <> "\" Then
            strExePath = strExePath & "\"  ' フォルダーパスの末尾に "\" をつける
        End If

        ' ユーザーのデータフォルダー、 サウンドフォルダ、設定ファイル情報フォルダー
        Dim strDataFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        If Strings.Right(strDataFolder, 1) <> "\" Then
            strDataFolder = strDataFolder & "\"  ' フォルダーパスの末尾に "\" をつける
        End If

        ' If a folder is missing, a message is shown and End stops the process at once, before the
        ' timer or any settings exist.
        strSoundPath = strDataFolder & "ValmeZo\TnAlarm\AlarmSound\"
        If Not Directory.Exists(strSoundPath) Then
            MsgBox("ユーザーのデータフォルダー内に 'AlarmSound' フォルダーがありません", MsgBoxStyle.OkOnly, "TnAlarm")
            End
        End If
        strInfoPath = strDataFolder & "ValmeZo\TnAlarm\AlarmInfo\"
        If Not Directory.Exists(strInfoPath) Then
            MsgBox("ユーザーのデータフォルダー内に 'AlarmInfo' フォルダーがありません", MsgBoxStyle.OkOnly, "TnAlarm")
            End
        End If

        ' TnAlarm の ini ファイル
        strInitPath = strDataFolder & "ValmeZo\TnAlarm\TnAlarm.ini"

        ' アプリケーションのバージョンを取得
        APP_VER = My.Application.Info.Version.ToString()
        ' バージョン番号の末尾（ビルド番号）は削除
        Dim pos As Integer = APP_VER.LastIndexOf(".")
        ' A version string without a dot is left unchanged.
        If pos >= 0 Then
            APP_VER = APP_VER.Substring(0, pos)
        End If

        ' ini ファイル処理インスタンス
        initInfo = New InitFile(strInitPath)

        ' メインタイマー
        AddHandler mainTimer.Tick, AddressOf MainLoop
        ' The timer ticks every 100 ms so the clock label updates smoothly; the alarm check inside
        ' MainLoop is limited to once per minute.
        mainTimer.Interval = 100
        mainTimer.Start()

        ' 前回チェック時刻
        prevTime = Now()

        ' アラーム設定をすべて読む
        LoadAlarmInfo()

        ' 最初の項目を選択
        Dim i As Integer
        ' Picks the first list entry whose text does not begin with PAUSED_CHAR; if every item is
        ' paused, or there are none, nothing is selected. LoadAlarmInfo has already cleared
        ' bListBoxProcessing, so this selection raises SelectedIndexChanged, which fills the edit
        ' boxes with that item.
        For i = 0 To LBoxInfoItemName.Items.Count - 1
            If Strings.Left(CStr(LBoxInfoItemName.Items(i)), 1) <> PAUSED_CHAR Then
                ' フォーカスのある最初の項目を選択する
                LBoxInfoItemName.SelectedIndex = i
                Exit For
            End If
        Next

        ' リストボックスの選択変更を行っている最中ではない
        bListBoxProcessing = False
        ' 新規項目の処理ではない
        bComeFromNew = False
        ' 前回選択されていたアイテム名は現在の選択項目とする
        prevItemName = CStr(LBoxInfoItemName.SelectedItem)

        ' 自動的にアラームメッセージを閉じるか
        If initInfo.GetValue("AutoClose", "No") = "Yes" Then
            ' Only the exact value 'Yes' turns auto-close on; a missing key or any other text
            ' selects manual closing.
            rbAutoClose.Checked = True
        Else
            ' CDec in the next step raises an exception if the stored AutoCloseTime text is not
            ' numeric; the default when the key is absent is 30.
            rbManualClose.Checked = True
        End If

        ' 何秒後に閉じるか
        nudAutoCloseTime.Value = CDec(initInfo.GetValue("AutoCloseTime", "30"))

        ' バージョン情報をタイトルに情報表示
        Me.Text = Me.Text & " - Version " & APP_VER
    End Sub

    '----------------------------------------------------------------------
    '   メインループ
    '----------------------------------------------------------------------
    Public Sub MainLoop(sender As Object, e As EventArgs)
        ' Called on each timer tick. It refreshes the clock label, handles the auto-close of a
        ' shown alarm, and at the top of each minute scans alarmInfo for an item that is due now.
        Dim nowTime As Date = Now()
        ' The '(ddd)' part is the current culture's abbreviated weekday name, the same form the
        ' weekly rule is matched against.
        lblCurDateTime.Text = nowTime.ToString("yyyy/MM/dd(ddd) HH:mm:ss")

        ' 自動的に閉じる を選択し、メッセージ表示されている状態で一定時間経過した
        If rbAutoClose.Checked Then
            If nowTime.ToString("ss") = nudAutoCloseTime.Value Then
                If (bAlarmDisplayed) Then
                    ' アラームメッセージを閉じる
                    AlarmMessage.Hide()
                    bAlarmDisplayed = False
                    Exit Sub
                End If
            End If
        End If

        ' 秒が "00" かつ、 分・秒が前回チェック時点と異なる場合
        If (nowTime.ToString("ss") = "00") AndAlso (prevTime.ToString("mm:ss") <> nowTime.ToString("mm:ss")) Then
            ' Updated before the scan, so the early Exit Sub below still blocks a second scan in
            ' this minute.
            prevTime = Now()
            ' Items are tried in the order they were added. After a reload, the surviving snooze
            ' items come before the file items that LoadAlarmInfo appended.
            For Each alarmItem As alarmInfoItem In alarmInfo
                ' Paused items stay in the list but are skipped here.
                If alarmItem.alarmEnabled Then
                    ' The four day rules are ORed: any one of them matching today is enough, and
                    ' the time check comes afterwards.
                    Dim toAlarm As Boolean = False
                    ' すべての日付チェック項目を当たってみて、あてはまるなら鳴らす:
                    If (alarmItem.day.Count > 0) Then
                        For Each dateitem As String In alarmItem.day
                            If (nowTime.ToString("yyyyMMdd") = dateitem) Then
                                toAlarm = True
                            ElseIf (dateitem = "今日") Then
                                ' 「今日」なら必ず鳴らす
                                toAlarm = True
                            End If
                        Next
                    End If
                    ' Matches when the culture's abbreviated name for today is contained in the
                    ' rule text; for example, the rule '月水金' matches when 'ddd' yields '水'. An
                    ' empty rule is skipped.
                    If (alarmItem.dayOfWeek <> "") AndAlso (alarmItem.dayOfWeek.Contains(nowTime.ToString("ddd"))) Then
                        toAlarm = True
                    End If
                    If (alarmItem.dayOfMonth.Count > 0) Then
                        For Each dayOfMonthItem As String In alarmItem.dayOfMonth
                            ' Val reads the leading digits, so '05' and '5' both give 5.
                            Dim dayOfMonth As Integer = Val(dayOfMonthItem)
                            ' 32 is replaced by this month's day count, so in a 30-day month the
                            ' rule fires on day 30, and in February on day 28 or 29.
                            If (dayOfMonth = 32) Then
                                ' 末日を表す「32」なら、今月の末日をセット
                                dayOfMonth = DateTime.DaysInMonth(Val(nowTime.ToString("yyyy")), Val(nowTime.ToString("MM")))
                            End If
                            If (Val(nowTime.ToString("dd")) = dayOfMonth) Then
                                toAlarm = True
                            End If
                        Next
                    End If
                    If (alarmItem.dayOfYear.Count > 0) Then
                        ' An exact string match against today's MMdd. This is why LoadAlarmInfo
                        ' pads 3-digit entries: file text '101' becomes '0101'.
                        If (alarmItem.dayOfYear.Contains(nowTime.ToString("MMdd"))) Then
                            toAlarm = True
                        End If
                    End If

                    ' 日付があっている場合
                    If toAlarm Then
                        ' 現在時刻が設定時刻（分単位まで）と一致する場合
                        If alarmItem.alarmAt.Contains(nowTime.ToString("HHmm")) Then
                            ' アラームを鳴らす
                            DisplayAlarm(alarmItem)
                            ' Leaves after the first item that fires, so other items due in the
                            ' same minute are not shown in that minute.
                            Exit Sub
                        End If
                    End If
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Shows the alarm window for one item; both MainLoop and the preview button use it. It plays
    ''' the sound, puts AlarmMessage on top without taking focus, fills its labels, applies any
    ''' saved position, and records the sound so that a snooze can reuse it.
    ''' </summary>
    Public Sub DisplayAlarm(info As alarmInfoItem)

        Dim strMessage As String

        If info.alarmSound <> "" Then
            ' Any error from the media player, such as a missing file, is caught and ignored, so
            ' the message still appears, silently.
            Try
                mediaPLayer1.URL = info.alarmSound
                ' サウンドを鳴らす
                CObj(mediaPLayer1).Ctlcontrols.play()
            Catch ex As Exception
            End Try
        End If
        ' 最前面に表示してアラームメッセージを出す
        SetWindowPos(AlarmMessage.Handle.ToInt64, HWND_TOPMOST, 0, 0, 0, 0, SWP_SHOWWINDOW + SWP_NOSIZE + SWP_NOMOVE + SWP_NOSENDCHANGING + SWP_NOACTIVATE)
        AlarmMessage.Visible = True

        ' 現在の時刻を出す
        AlarmMessage.lblDateTime.Text = Now.ToString("yyyy/MM/dd(ddd) HH:mm:ss")

        ' 表示するメッセージ
        strMessage = info.alarmMessage
        ' Only the lower-case literal '<br>' is converted; the file stores each message on one
        ' line, so this is how multi-line text is written.
        strMessage = strMessage.Replace("<br>", vbCrLf)    ' "<br>"は改行に変換
        AlarmMessage.lblMessage.Text = strMessage

        ' なぜ今アラームを鳴らしたか
        AlarmMessage.lblOrigin.Text = "【" & info.alarmItemName & "】"

        ' アラーム表示位置
        Dim posLeft As Integer = -1
        ' -1 means no saved position, which leaves the form where it already is.
        Dim posTop As Integer = -1
        ' AlarmPos is expected as 'left,top', for example '200,150'; Val turns each part into a
        ' number.
        Dim posStr As String = initInfo.GetValue("AlarmPos", "")
        If posStr <> "" Then
            Dim strarray() As String = posStr.Split(",")
            posLeft = Val(strarray(0))
            posTop = Val(strarray(1))
            ' A negative left value keeps the current location; the top value is not checked.
            If posLeft >= 0 Then
                AlarmMessage.Location = New Point(posLeft, posTop)
            End If
        End If


        ' 再通知間隔
        AlarmMessage.nudReinformTime.Value = CDec(initInfo.GetValue("SnoozeTime", "5"))
        ' Kept on the alarm form so that SetSnooze can give the snooze item the same sound.
        AlarmMessage.strUsedSound = info.alarmSound
        ' Enables the auto-close check in MainLoop for this display.
        bAlarmDisplayed = True
    End Sub

    '----------------------------------------------------------------------
    '   設定ファイルのアラーム情報をすべて読む
    '----------------------------------------------------------------------
    Public Function LoadAlarmInfo() As Boolean
        ' Rebuilds the list box and appends one alarmInfoItem per '.AlarmInfo' file. Each line has
        ' the form 'name = value', with names matched case-insensitively; blank lines and lines
        ' starting with '*' are skipped. Values that fail validation are still stored and shown;
        ' the problems are collected in errors, shown in TextBox1, and make the function return
        ' False. Callers must remove the non-snooze entries of alarmInfo first, since nothing is
        ' removed here.
        Dim infoList As List(Of String) = New List(Of String)
        Dim errors As List(Of String) = New List(Of String)

        ' アラーム設定ファイルをすべて集めて、
        Dim alarmFiles() As String = Directory.GetFiles(strInfoPath, "*.AlarmInfo")
        ' 読み込む前に一度クリア
        LBoxInfoItemName.Items.Clear()
        ' The counters are reset here and summed per file below for the status text.
        numLoadedInfo = 0
        numPausedInfo = 0
        ' Suppresses SelectedIndexChanged while DisplayAlarmInfoToGUI adds and selects each item;
        ' otherwise the handler would ask about unsaved edits and redisplay items in the middle of
        ' the load.
        bListBoxProcessing = True
        ' Each file's item is displayed in turn, so when the loop ends the edit boxes and the
        ' selection show the last file read.
        For Each alarmFile As String In alarmFiles
            Dim fileName As String = Path.GetFileName(alarmFile)
            Dim alarmEnabled As Boolean = True
            Dim alarmItemName As String = ""
            Dim alarmDay As List(Of String) = New List(Of String)
            Dim alarmDayOfWeek As String = ""
            Dim alarmDayOfMonth As List(Of String) = New List(Of String)
            Dim alarmDayOfYear As List(Of String) = New List(Of String)
            Dim alarmAlarmAt As List(Of String) = New List(Of String)
            Dim alarmAlarmSound As String = ""
            Dim alarmAlarmMessage As String = ""
            Dim strErr As String

            ' ファイル名から拡張子を除いて、アラーム設定の名前を得る
            alarmItemName = Path.GetFileNameWithoutExtension(fileName)

            ' Registering the code-pages provider makes encodings such as Shift_JIS, used by
            ' GetByteLength, available on runtimes that don't include them.
            System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
            ' Files are read as UTF-8, the encoding that SaveAlarmInfoToFile writes.
            Dim sr As StreamReader = New StreamReader(alarmFile, System.Text.Encoding.UTF8)

            While (sr.EndOfStream = False)
                Dim strLine As String = sr.ReadLine
                ' Strings.Left returns an empty string for an empty line rather than failing, so
                ' both tests are safe on blank input.
                If (strLine = "") OrElse (Strings.Left(strLine, 1) = "*") Then
                    ' 空白行・先頭が "*" のコメント行は無視
                    Continue While
                End If
                Dim param As String = ""
                Dim paramvalue As String = ""
                ' Splits at the first '=', so a value may itself contain '='. Both sides are
                ' trimmed. A line without '=' becomes a parameter with an empty value, and it is
                ' reported as unknown unless its whole text matches a case below.
                Dim pos As Integer = strLine.IndexOf("=")
                If pos >= 0 Then
                    ' パラメーターと値に分割
                    param = strLine.Substring(0, pos).Trim()
                    paramvalue = strLine.Substring(pos + 1).Trim()
                Else
                    ' 異常データ
                    param = strLine
                    paramvalue = ""
                End If

                ' A repeated name overwrites the scalar fields but appends to the list fields.
                Select Case param.ToLower()
                    Case "enabled"
                        ' 有効かどうか
                        If paramvalue.ToLower() = "true" Then
                            alarmEnabled = True
                        ElseIf paramvalue.ToLower() = "false" Then
                            alarmEnabled = False
                        Else
                            ' 異常データ
                            strErr = alarmItemName & ": Enabled パラメーターの指定が無効です: " & paramvalue
                            errors.Add(strErr)
                            ' Skips to the next line with alarmEnabled unchanged, so an unreadable
                            ' value leaves the item enabled.
                            Continue While
                        End If
                    Case "day"
                        ' 日付
                        ' 「,」で分割
                        Dim strDayArray() As String = paramvalue.Split(",")
                        ' Empty pieces from doubled or trailing commas are dropped.
                        For Each ts In strDayArray
                            ' 前後の空白を削除
                            ts = ts.Trim
                            If ts <> "" Then
                                ' Added before validation, so an invalid date is kept in the item
                                ' and simply never equals today's yyyyMMdd.
                                alarmDay.Add(ts)

                                '8桁の数字なら year/mon/day であるかチェック
                                Dim reg As New System.Text.RegularExpressions.Regex("^[0-9]{8}$", System.Text.RegularExpressions.RegexOptions.Compiled)
                                ' '今日' is accepted as is; any other entry must be eight digits and
                                ' must form a real calendar date.
                                If ts <> "今日" Then
                                    If Not reg.IsMatch(ts) Then
                                        strErr = alarmItemName & ": 「日付」の指定はyyyymmddである必要があります: " & paramvalue
                                        errors.Add(strErr)
                                    Else
                                        Dim testDate As Date
                                        ' Rebuilds the digits as yyyy/MM/dd for parsing; for
                                        ' example, day 31 in a 30-day month is rejected.
                                        Dim bValDate As Boolean = Date.TryParse(ts.Substring(0, 4) & "/" & ts.Substring(4, 2) & "/" & ts.Substring(6, 2), testDate)
                                        If Not bValDate Then
                                            strErr = alarmItemName & ": 「日付」の指定が日付として無効です: " & paramvalue
                                            errors.Add(strErr)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Case "dayofweek"
                        ' 毎週（〇曜日）
                        alarmDayOfWeek = paramvalue
                        ' 有効な曜日かをチェック
                        Dim validdayofWeek = "日月火水木金土"
                        ' An empty value produces no error here. Every character must be one of
                        ' 日月火水木金土, so separators such as commas or spaces are reported; the text
                        ' is kept as written either way.
                        For Each dys In alarmDayOfWeek
                            If Not (validdayofWeek.Contains(dys)) Then
                                strErr = alarmItemName & ": 「毎週」の指定に無効な曜日があります: " & dys
                                errors.Add(strErr)
                            End If
                        Next
                    Case "dayofmonth"
                        ' 毎月
                        ' 「,」で分割
                        Dim strDayOfMonthArray() As String = paramvalue.Split(",")
                        For Each tdm In strDayOfMonthArray
                            ' 前後の空白を削除
                            tdm = tdm.Trim
                            If tdm <> "" Then
                                ' Kept before validation, like the other list fields.
                                alarmDayOfMonth.Add(tdm)
                                Dim iDayOfMonth As Integer = Val(tdm)
                                ' The pattern admits one or two digits whose first digit is at
                                ' most 3 (0 to 39), and the range test then narrows this to 1 to
                                ' 32. Example: '35' passes the pattern but fails the range, while
                                ' '7' and '07' both pass.
                                Dim reg As New System.Text.RegularExpressions.Regex("^[0-3]?[0-9]$", System.Text.RegularExpressions.RegexOptions.Compiled)
                                If Not reg.IsMatch(tdm) Then
                                    strErr = alarmItemName & ": 「毎月」の指定は2桁以下の数字でなければなりません: " & tdm
                                    errors.Add(strErr)
                                ElseIf iDayOfMonth < 1 Or iDayOfMonth > 32 Then
                                    strErr = alarmItemName & ": 「毎月」の指定は1～32の数字（32=末日）でなければなりません: " & tdm
                                    errors.Add(strErr)
                                End If
                            End If
                        Next
                    Case "dayofyear"
                        ' 毎年
                        ' 「,」で分割
                        Dim strDayOfYearArray() As String = paramvalue.Split(",")
                        For Each td In strDayOfYearArray
                            ' 前後の空白を削除
                            td = td.Trim
                            If td <> "" Then
                                ' A 3-digit entry gets a leading zero, so '101' becomes '0101' and
                                ' can equal MMdd later; 1- or 2-digit entries stay short and fail
                                ' the pattern below.
                                If td.Length = 3 Then
                                    ' 3桁の指定は前にゼロをつける
                                    td = "0" & td
                                End If
                                alarmDayOfYear.Add(td)
                                ' 有効な月日を形成するかチェック
                                Dim reg As New System.Text.RegularExpressions.Regex("^[0-9]{4}$", System.Text.RegularExpressions.RegexOptions.Compiled)
                                If Not reg.IsMatch(td) Then
                                    strErr = alarmItemName & ": 「毎年」の指定は3～4桁の数字でなければなりません: " & td
                                    errors.Add(strErr)
                                Else
                                    Dim testDate As Date
                                    ' Parses 'MM/dd' with no year, which the parser fills with the
                                    ' current year. So '0229' is accepted only in a leap year, and
                                    ' '1332' is rejected.
                                    Dim bValDate As Boolean = Date.TryParse(td.Substring(0, 2) & "/" & td.Substring(2, 2), testDate)
                                    If Not bValDate Then
                                        strErr = alarmItemName & ": 「毎年」の指定が日付として無効です: " & td
                                        errors.Add(strErr)
                                    End If
                                End If
                            End If
                        Next
                    Case "alarmat"
                        ' 時刻指定
                        ' 「,」で分割
                        Dim strAlarmAtArray() As String = paramvalue.Split(",")
                        For Each tl In strAlarmAtArray
                            ' 前後の空白を削除
                            tl = tl.Trim
                            If tl <> "" Then
                                ' Same padding as the yearly rule: '930' becomes '0930', matching
                                ' the HHmm form MainLoop uses.
                                If tl.Length = 3 Then
                                    ' 3桁の指定は前にゼロをつける
                                    tl = "0" & tl
                                End If
                                alarmAlarmAt.Add(tl)
                                ' 有効な時刻を形成するかチェック
                                Dim reg As New System.Text.RegularExpressions.Regex("^[0-9]{4}$", System.Text.RegularExpressions.RegexOptions.Compiled)
                                If Not reg.IsMatch(tl) Then
                                    strErr = alarmItemName & ": 「時刻」の指定はhhmmである必要があります: " & tl
                                    errors.Add(strErr)
                                Else
                                    ' After the pattern test only digits remain, so the hour must
                                    ' be 00 to 23 and the minute 00 to 59; '2460' is reported.
                                    Dim iHour As Integer = Val(tl.Substring(0, 2))
                                    Dim iMin As Integer = Val(tl.Substring(2, 2))
                                    If iHour < 0 Or iHour > 23 Or iMin < 0 Or iMin > 59 Then
                                        strErr = alarmItemName & ": 「時刻」の指定に無効な時刻があります: " & tl
                                        errors.Add(strErr)
                                    End If
                                End If
                            End If
                        Next
                    Case "alarmsound"
                        ' サウンドファイルのパス名
                        alarmAlarmSound = paramvalue
                        ' A longer path is reported but still kept.
                        If (alarmAlarmSound.Length > 240) Then
                            strErr = alarmItemName & ": サウンドファイルのパス名が240文字を超えています: " & paramvalue
                            errors.Add(strErr)
                        End If
                        ' ファイルが存在するかをチェック
                        If alarmAlarmSound <> "" Then
                            ' An empty path is allowed and means no sound; otherwise the file must
                            ' exist at load time.
                            If Not File.Exists(paramvalue) Then
                                strErr = alarmItemName & ": 「サウンド」として指定されたファイルが見つかりません: " & paramvalue
                                errors.Add(strErr)
                            End If
                        End If
                    Case "alarmmessage"
                        ' 表示するメッセージ
                        alarmAlarmMessage = paramvalue
                        ' A message over 300 characters is reported but kept in full.
                        If alarmAlarmMessage.Length > 300 Then
                            strErr = alarmItemName & ": アラームメッセージの長さが300文字を超えています: " & paramvalue
                            errors.Add(strErr)

                        End If
                    ' Any unrecognised name, including a line with no '=', is reported, and the
                    ' line is otherwise ignored.
                    Case Else
                        ' 異常データ（不明な分類）
                        strErr = alarmItemName & ": 不明なパラメーターです: " & param
                        errors.Add(strErr)
                End Select
            End While
            sr.Close()
            ' ファイルをすべて読み込んだ後、最終チェック
            ' 「日付」と「毎週」と「毎月」と「毎年」のすべての設定がブランクならエラー
            If alarmDay.Count = 0 And alarmDayOfWeek = "" And alarmDayOfMonth.Count = 0 And alarmDayOfYear.Count = 0 Then
                strErr = alarmItemName & ": アラームを鳴らす日にちが指定されていません。"
                errors.Add(strErr)
            End If

            ' 「時刻」に1つでも有効な時刻を指定があるか
            If alarmAlarmAt.Count = 0 Then
                strErr = alarmItemName & ": アラームを鳴らす時刻が指定されていません。"
                errors.Add(strErr)
            End If

            ' アラーム設定をまとめる
            Dim info As alarmInfoItem
            ' A structure variable declared without New starts with every field at its default, so
            ' each field is assigned here.
            info.alarmEnabled = alarmEnabled
            info.alarmItemName = alarmItemName
            info.day = alarmDay
            info.dayOfWeek = alarmDayOfWeek
            info.dayOfMonth = alarmDayOfMonth
            info.dayOfYear = alarmDayOfYear
            info.alarmAt = alarmAlarmAt
            info.alarmSound = alarmAlarmSound
            info.alarmMessage = alarmAlarmMessage

            ' アラームをリストに保存しておく
            alarmInfo.Add(info)

            ' 有効・無効に関係なく、ファイルに書かれた情報をすべて一覧に追加する
            infoList.Add("Loaded: " & fileName)
            If alarmDay.Count > 0 Then
                infoList.Add("  日付: " & ValueListToTextForDisplay(alarmDay))
            End If
            If (alarmDayOfWeek <> "") Then
                infoList.Add("  毎週: " & alarmDayOfWeek)
            End If
            If alarmDayOfMonth.Count > 0 Then
                infoList.Add("  毎月: " & ValueListToTextForDisplay(alarmDayOfMonth))
            End If
            If alarmDayOfYear.Count > 0 Then
                infoList.Add("  毎年: " & ValueListToTextForDisplay(alarmDayOfYear))
            End If
            If alarmAlarmAt.Count > 0 Then
                infoList.Add("  時刻: " & ValueListToTextForDisplay(alarmAlarmAt))
            End If
            If alarmAlarmSound <> "" Then
                infoList.Add("  サウンド: " & alarmAlarmSound)
            End If
            If alarmAlarmMessage <> "" Then
                infoList.Add("  メッセージ: " & alarmAlarmMessage)
            End If

            ' アラーム情報を一覧に表示してGUI上にセット
            DisplayAlarmInfoToGUI(info)

            ' 有効な設定の場合は件数を加算
            If (alarmEnabled) Then
                ' Paused and enabled items are counted separately for the status line; items with
                ' errors are counted too.
                numLoadedInfo += 1
            Else
                numPausedInfo += 1
            End If

            ' エラーがあれば一覧に追加
            If errors.Count > 0 Then
                infoList.Add("Error: " & fileName)
            End If
        Next

        ' Releases the list-box guard before reporting, so later user selections are handled
        ' again.
        bListBoxProcessing = False
        ' errors is shared by all files, so one bad file makes the whole load return False, and
        ' TextBox1 lists every problem, one per line, through ListToText.
        If errors.Count > 0 Then
            MsgBox("アラーム情報の指定にエラーがあります。", vbOKOnly)
            Dim errStr As String = ListToText(errors)
            errStr = errStr & "アラーム情報を修正してから、もう一度お試しください。" & vbCrLf
            TextBox1.Text = errStr
            LoadAlarmInfo = False
        Else
            TextBox1.Text = "アラーム設定を正常に読み込みました。有効な設定: " & numLoadedInfo.ToString & "  休止中: " & numPausedInfo.ToString
            LoadAlarmInfo = True
        End If
    End Function

    '----------------------------------------------------------------------
    '   渡された alarmInfoItem を GUI に反映する
    '----------------------------------------------------------------------
    Public Sub DisplayAlarmInfoToGUI(info As alarmInfoItem)

        ' リストボックスに設定の名前を追加
        Dim itemName As String = info.alarmItemName
        ' Puts one item on screen: adds its name to the list box if needed, fills the edit boxes
        ' in their compact form, selects it, copies it into curAlarmItem, resets all dirty flags
        ' and refreshes the button states. The pause and restart buttons are toggled so that only
        ' the action fitting the item's state is enabled.
        If Not info.alarmEnabled Then
            ' 無効な設定は先頭に "×" をつける
            itemName = PAUSED_CHAR & itemName
            ' 休止ボタンは無効
            btnPause.Enabled = False
            ' 再開ボタンは有効
            btnRestart.Enabled = True
        Else
            ' 休止ボタンは有効
            btnPause.Enabled = True
            ' 再開ボタンは無効
            btnRestart.Enabled = False
        End If

        ' Paused items are listed as '×' plus the name, so the enabled and paused forms of the
        ' same name count as different entries here.
        If (Not LBoxInfoItemName.Items.Contains(itemName)) Then
            LBoxInfoItemName.Items.Add(itemName)
        End If

        ' Filling the text boxes raises their TextChanged handlers. These compare against
        ' curAlarmItem, which still holds the previous item at this point, and the flags are reset
        ' a few lines below anyway.
        TBoxDay.Text = ValueListToTextForGUI(info.day)
        TBoxDayOfWeek.Text = info.dayOfWeek
        TBoxDayOfMonth.Text = ValueListToTextForGUI(info.dayOfMonth)
        TBoxDayOfYear.Text = ValueListToTextForGUI(info.dayOfYear)
        TBoxAlarmAt.Text = ValueListToTextForGUI(info.alarmAt)
        TBoxAlarmSound.Text = info.alarmSound
        TBoxAlarmMessage.Text = info.alarmMessage

        ' 今表示している設定の名前を選択状態にする
        LBoxInfoItemName.SelectedItem = itemName

        ' 現在表示している設定情報を保存
        curAlarmItem.alarmEnabled = info.alarmEnabled
        ' Copied field by field; the lists are shared with the item passed in, not duplicated.
        curAlarmItem.alarmItemName = info.alarmItemName
        curAlarmItem.day = info.day
        curAlarmItem.dayOfWeek = info.dayOfWeek
        curAlarmItem.dayOfMonth = info.dayOfMonth
        curAlarmItem.dayOfYear = info.dayOfYear
        curAlarmItem.alarmAt = info.alarmAt
        curAlarmItem.alarmSound = info.alarmSound
        curAlarmItem.alarmMessage = info.alarmMessage

        ' dirty フラグをクリア
        bDirtyAll = False
        ' Cleared after the boxes are filled, so the programmatic edits above don't leave the item
        ' marked as changed.
        bDirtyDay = False
        bDirtyDayOfWeek = False
        bDirtyDayOfMonth = False
        bDirtyDayOfYear = False
        bDirtyAlarmAt = False
        bDirtyAlarmSound = False
        bDirtyAlarmMessage = False

        ' アラーム表示中であるフラグをセット
        bAlarmDisplayed = True

        ' dirty フラグに応じた画面項目のイネーブル状況
        DetermineDirty()

        ' リストボックスにフォーカスを当てる
        LBoxInfoItemName.Select()
    End Sub

    '----------------------------------------------------------------------
    '   valueList の中身を GUI 用に表示
    '----------------------------------------------------------------------
    Public Function ValueListToTextForGUI(valueList As List(Of String)) As String
        ' Joins the values with single spaces for the edit boxes, dropping one leading zero from
        ' each. Example: alarmAt {'0930','1200'} becomes '930 1200', and a day-of-month '05'
        ' becomes '5'. An empty list gives an empty string.
        Dim ret As String = ""
        For Each s As String In valueList
            ' Only one zero is removed: '0005' would become '005'.
            If Strings.Left(s, 1) = "0" Then
                ' 先頭がゼロなら削除
                s = s.Substring(1)
            End If
            If (ret <> "") Then
                ret = ret & " " & s
            Else
                ret = s
            End If
        Next
        ValueListToTextForGUI = ret
    End Function

    '----------------------------------------------------------------------
    '   valueList の中身を GUI 用に表示 （3桁の時刻・日付の先頭ゼロを除く）
    '----------------------------------------------------------------------
    Public Function ValueListToTextForDisplay(valueList As List(Of String)) As String
        ' Gives the same output as ValueListToTextForGUI but tolerates a Nothing list. The
        ' TextChanged handlers use it to rebuild what a box showed when the item was loaded, so
        ' equal text means no change.
        If valueList Is Nothing Then
            ValueListToTextForDisplay = ""
        Else
            Dim ret As String = ""
            For Each s As String In valueList
                If Strings.Left(s, 1) = "0" Then
                    ' 先頭がゼロなら削除
                    s = s.Substring(1)
                End If
                If (ret <> "") Then
                    ret = ret & " " & s
                Else
                    ret = s
                End If
            Next
            ValueListToTextForDisplay = ret
        End If
    End Function

    '----------------------------------------------------------------------
    '   GUI の中身を文字列リストにする(間がいくつの半角スペース・全角スペース・カンマのどれであっても, に統一する)
    '----------------------------------------------------------------------
    Public Function GuiToValueList(guiText As String) As List(Of String)
        Dim ret As List(Of String) = New List(Of String)
        Dim strArray() As String = System.Text.RegularExpressions.Regex.Replace(guiText, "[ 　,，]+", ",").Split(",")
        For Each s As String In strArray
            ret.Add(s)
        Next
        Return ret
    End Function

    '----------------------------------------------------------------------
    '   valueList の中身を、保存用に表示 （3桁の時刻・日付の先頭ゼロを除く）
    '----------------------------------------------------------------------
    Public Function ValueListToTextForSave(valueList As List(Of String)) As String
        ' Produces the file form of a list: values separated by a comma and a space, with one
        ' leading zero removed from each, so {'0930','1800'} becomes '930, 1800'. On reload,
        ' LoadAlarmInfo pads 3-digit time and yearly entries back to 4 digits and reads
        ' day-of-month with Val, so the dropped zero is either restored or does not matter.
        Dim ret As String = ""
        For Each s As String In valueList
            If Strings.Left(s, 1) = "0" Then
                ' 先頭がゼロなら削除
                s = s.Substring(1)
            End If
            If ret <> "" Then
                ret = ret & ", " & s
            Else
                ret = s
            End If
        Next
        ValueListToTextForSave = ret
    End Function

    '----------------------------------------------------------------------
    '   DayOfWeek の中身を保存用に表示 （空白・半角空白・，を消す）
    '----------------------------------------------------------------------
    Function TrimDayOfWeek(strDayOfWeek As String) As String
        TrimDayOfWeek = System.Text.RegularExpressions.Regex.Replace(strDayOfWeek, "[ 　,，]+", "")
    End Function


    '--------------------------------------------------------------------
    '  文字列のリストを、1行ずつ "\r\n" をつけて改行付きTextにする
    '--------------------------------------------------------------------
    Public Function ListToText(strList As List(Of String)) As String
        ' Each string is followed by CRLF, including the last, so a non-empty result ends with a
        ' line break.
        Dim ret As String = ""
        For Each s In strList
            ret = ret & s & vbCrLf
        Next
        ListToText = ret
    End Function

    '----------------------------------------------------------------------
    '   閉じるために呼ばれた場合
    '----------------------------------------------------------------------
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Writes the auto-close settings to the ini file first, on every close attempt, even one
        ' that ends up cancelled. For a user close it then offers to save unsaved edits and asks
        ' whether to exit, minimize or stay; closes started by code or by Windows skip both
        ' questions.
        If rbAutoClose.Checked Then
            initInfo.SetValue("AutoClose", "Yes")
        Else
            initInfo.SetValue("AutoClose", "No")
        End If
        initInfo.SetValue("AutoCloseTime", CStr(nudAutoCloseTime.Value))
        initInfo.SaveToFile()

        ' ユーザーの操作で閉じようとした場合
        ' （コードからこのフォームを閉じていないなら）
        If e.CloseReason = CloseReason.UserClosing Then
            ' Yes saves through the Save button's handler, which writes the file and reloads
            ' before the exit question is asked.
            If bDirtyAll Then
                Select Case (MsgBox("現在のアラーム設定項目【" & LBoxInfoItemName.SelectedItem & "】に変更が加えられています。" & vbCrLf _
                            & "上書き保存しますか?", MsgBoxStyle.YesNoCancel, "TnAlarm"))
                    Case vbYes
                        ' 保存してからフォームを閉じる
                        btnSave.PerformClick()
                    Case vbCancel
                        ' フォームを閉じることをキャンセルする
                        e.Cancel = True
                        Exit Sub
                    Case vbNo
                        ' 何もしない（保存せず、そのままフォームを閉じる）
                End Select
            End If
            ' Set before the exit question so that Form1_Resize, raised by the minimize below,
            ' does not ask about unsaved changes a second time. Form1_Resize clears it, and so does
            ' the Cancel answer, after which no minimize follows.
            bComeFromFormClosing = True
            ' Yes falls through, and the form closes.
            Dim rc = MsgBox("指定した時刻にアラームを鳴らすには、TnAlarm を起動したままにしてください。" & vbCrLf _
                         & vbCrLf _
                         & "TnAlarm を終了してよろしいですか?" & vbCrLf _
                         & "　　終了する => [はい]" & vbCrLf _
                         & "　　最小化する => [いいえ]" & vbCrLf _
                         & "　　今のまま => [キャンセル]", MsgBoxStyle.YesNoCancel, "TnAlarm")
            ' Minimizing raises Form1_Resize, which sees bComeFromFormClosing, clears it and skips
            ' its own save question.
            If rc = vbNo Then
                ' 最小化する
                Me.WindowState = FormWindowState.Minimized
                ' フォームを閉じることをキャンセル
                e.Cancel = True
                Exit Sub
            ElseIf rc = vbCancel Then
                ' フォームを閉じることをキャンセル
                bComeFromFormClosing = False
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    '-------------------------------------------------------------------
    '   スヌーズ設定を保存
    '-------------------------------------------------------------------
    Public Sub SetSnooze(orgMessage As String, orgOrigin As String)
        ' Adds an in-memory one-shot alarm a number of minutes from now, taken from the alarm
        ' form's spinner, and saves that interval as SnoozeTime for the next DisplayAlarm.
        ' Example: at 23:58 with 5 minutes, the day becomes the next day's yyyyMMdd and the time
        ' '0003', because both parts come from the same computed moment. SetSnooze does not write
        ' the item to a file; its SNOOZE_PREFIX name keeps it through reloads.
        Dim snoozetime As Date = Now().AddMinutes(Val(AlarmMessage.nudReinformTime.Value))
        Dim strDate As String = snoozetime.ToString("yyyyMMdd")
        Dim strTime As String = snoozetime.ToString("HHmm")
        Dim snoozeInfo As alarmInfoItem
        Dim dayList As List(Of String) = New List(Of String)
        Dim alarmAtList As List(Of String) = New List(Of String)
        Dim dayOfMonthList = New List(Of String)
        Dim dayOfYearList = New List(Of String)

        dayList.Add(strDate)
        alarmAtList.Add(strTime)

        ' orgOrigin is the alarm form's origin label, in the form '【name】'; dropping its first and
        ' last characters recovers the name, so '【朝会】' yields SNOOZE_PREFIX followed by '朝会'.
        ' dayOfWeek is left as Nothing, which MainLoop's test treats as empty because VB string
        ' comparison equates Nothing with "".
        snoozeInfo.alarmItemName = SNOOZE_PREFIX & orgOrigin.Substring(1, orgOrigin.Length - 2)
        snoozeInfo.alarmEnabled = True
        snoozeInfo.day = dayList
        snoozeInfo.dayOfMonth = dayOfMonthList
        snoozeInfo.dayOfYear = dayOfYearList
        snoozeInfo.alarmAt = alarmAtList
        snoozeInfo.alarmSound = AlarmMessage.strUsedSound
        snoozeInfo.alarmMessage = orgMessage
        ' Appended last, so the new snooze is tried after the items already in the list.
        alarmInfo.Add(snoozeInfo)

        ' Saved at once, so the chosen interval becomes the default of the next alarm display.
        initInfo.SetValue("SnoozeTime", CStr(AlarmMessage.nudReinformTime.Value))
        initInfo.SaveToFile()

    End Sub

    '-------------------------------------------------------------------
    '   現在の内容のテスト表示ボタン押下
    '-------------------------------------------------------------------
    Private Sub btnPreview_Click(sender As Object, e As EventArgs) Handles btnPreview.Click
        ' Shows the selected item as a real alarm would look. Unsaved edits are offered for saving
        ' first; on No, the preview uses the stored item, not the text boxes.
        Dim info As alarmInfoItem

        If (bDirtyAll) Then
            Select Case (MsgBox("現在のアラーム設定項目【" & LBoxInfoItemName.SelectedItem & "】に変更が加えられています。" & vbCrLf _
                            & "上書き保存しますか?", MsgBoxStyle.YesNoCancel, "TnAlarm"))
                Case vbYes
                    ' 保存してから表示する
                    btnSave.PerformClick()
                Case vbCancel
                    Exit Sub
                Case vbNo
                    ' 何もしない（保存せず、そのまま表示する）
            End Select
        End If
        ' GetNamedInfoItem strips the '×', so paused items can be previewed too.
        info = GetNamedInfoItem(LBoxInfoItemName.SelectedItem)          ' 現在選択中の設定を alarmItem に読み込む
        DisplayAlarm(info)
    End Sub

    '-------------------------------------------------------------------
    '   設定選択変更された場合
    '-------------------------------------------------------------------
    Private Sub LBoxInfoItemName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBoxInfoItemName.SelectedIndexChanged
        ' Loads the newly selected item into the edit boxes. If the previous item has unsaved
        ' edits, it asks first: Yes reselects the old item under the guard, saves it, then
        ' reselects the new one; Cancel puts the old selection back; No discards the edits. Items
        ' whose name starts with '×' get read-only edit boxes.
        Dim itemStr As String
        Dim info As alarmInfoItem
        ' Code that changes the selection itself sets this guard, so only user changes, and
        ' reselections made with the guard cleared, reach the logic below.
        If bListBoxProcessing Then
            ' リストボックスの選択項目変更処理中なら無視
            Exit Sub
        End If

        ' 選択項目が存在しないなら無視
        If (LBoxInfoItemName.SelectedItem Is Nothing) Then
            Exit Sub
        End If

        ' bComeFromNew skips the question while btnNew_Click selects its new item; that handler
        ' has already asked about unsaved edits.
        If Not bComeFromNew AndAlso bDirtyAll Then
            curItemName = CStr(LBoxInfoItemName.SelectedItem)      ' 今回選択されたアイテム名セット
            ' 前回の設定 prevItemName の GUI 上の内容が変更されている
            Select Case (MsgBox("アラーム設定項目【" & prevItemName & "】の内容が変更されています。" _
                      & vbCrLf & "上書き保存しますか?", MsgBoxStyle.YesNoCancel, "TnAlarm"))
                Case vbYes
                    ' 保存してから元の設定に戻り、その後もとの選択に戻る
                    bListBoxProcessing = True
                    ' With the guard on, moving the selection back does not re-enter this handler,
                    ' and btnSave_Click then reads the old item's name from the selection.
                    LBoxInfoItemName.SelectedItem = prevItemName        ' いったん変更前の設定に戻して
                    btnSave.PerformClick()                              ' 保存し、
                    bListBoxProcessing = False
                    ' The guard is off, so this assignment re-enters the handler. bDirtyAll is
                    ' False after the save's reload, so the inner call displays the new item and
                    ' sets prevItemName before this outer call continues.
                    LBoxInfoItemName.SelectedItem = curItemName         ' 選択されていた項目にもどる
                Case vbNo
                    ' 何もしない（保存せず、そのままリストの選択項目が切り替わる）
                Case vbCancel
                    ' リスト選択変更をキャンセルする（現在の選択項目に戻す）
                    bListBoxProcessing = True
                    ' Restores the previous highlight under the guard and leaves without touching
                    ' the edit boxes, which still hold the unsaved edits.
                    LBoxInfoItemName.SelectedItem = prevItemName        ' 変更前の設定に戻す
                    bListBoxProcessing = False
                    Exit Sub
            End Select
        End If

        ' Read again, because the Yes branch may have changed and restored the selection in
        ' between.
        itemStr = LBoxInfoItemName.SelectedItem
        info = GetNamedInfoItem(itemStr)        ' 現在選択されたアラーム設定を info に読み込んで
        DisplayAlarmInfoToGUI(info)              ' GUIに反映

        ' 無効・有効に応じて、GUIコントロールのイネーブル設定
        If Strings.Left(itemStr, 1) = PAUSED_CHAR Then
            ' Paused items cannot be edited in place; btnRestart_Click re-enables the boxes.
            SetAlarmInfoGuiDisabled()
        Else
            SetAlarmInfoGuiEnabled()
        End If

        ' 前回選択されていたアイテムは、現在選択されているこのアイテムとする
        prevItemName = LBoxInfoItemName.SelectedItem
    End Sub

    '---------------------------------------------------------------------
    ' 指定された設定名を持つ alarmInfoItem を返す
    '---------------------------------------------------------------------
    Private Function GetNamedInfoItem(name As String) As alarmInfoItem
        ' Finds an item in alarmInfo by name, accepting the list-box form with a leading '×'; the
        ' first match in list order wins. When nothing matches, it returns an enabled item with an
        ' empty name, empty lists and empty strings, so the fallback never carries Nothing lists.
        Dim findName As String = name
        If Strings.Left(findName, 1) = PAUSED_CHAR Then
            ' 無効・有効なチェックを付与された名前の場合、名前のみを残す
            findName = findName.Substring(1)
        End If

        ' すべての info の名前とマッチするなら、それを選択
        For Each info As alarmInfoItem In alarmInfo
            If (info.alarmItemName = findName) Then
                Return info
            End If
        Next

        ' ヒットしなかった場合は、空のAlarmInfoを返す
        GetNamedInfoItem = New alarmInfoItem With {.alarmEnabled = True,
                                                 .alarmItemName = "",
                                                 .day = New List(Of String),
                                                 .dayOfWeek = "",
                                                 .dayOfMonth = New List(Of String),
                                                 .dayOfYear = New List(Of String),
                                                 .alarmAt = New List(Of String),
                                                 .alarmSound = "",
                                                 .alarmMessage = ""}
    End Function

    '---------------------------------------------------------------------
    '   新しい項目名をつくる
    '---------------------------------------------------------------------
    Private Function MakeNewItemName(baseName As String) As String
        ' Returns the first of baseName(1) through baseName(99) that is not already in the list
        ' box: '新規項目(1)' if it is free, or '新規項目(3)' when (1) and (2) are taken. If all 99 are
        ' taken it returns an empty string, which btnNew_Click uses as an empty InputBox default.
        Dim newName As String = ""
        For i = 1 To 99
            newName = baseName & "(" & i.ToString & ")"
            If Not IsItemExist(newName) Then
                Return newName
            End If
        Next
        Return ""
    End Function

    '-------------------------------------------------------------------
    '   新規ボタン押下
    '-------------------------------------------------------------------
    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        ' Creates an item. It offers to save current edits, asks for a name until the name passes
        ' the character, '×', duplicate and length checks, then adds an enabled empty item to
        ' alarmInfo, shows it and writes its file. There is no reload, so the empty item's missing
        ' day and time are not reported until the next load.
        Dim newName As String
        Dim strDefault As String
        Dim strNewName As String
        Dim strInvalidChar As String
        If (bDirtyAll) Then
            Select Case MsgBox("現在のアラーム設定項目【" & LBoxInfoItemName.SelectedItem & "】に変更が加えられています。" & vbCrLf _
                            & "上書き保存しますか?", MsgBoxStyle.YesNoCancel, "TnAlarm")
                Case vbYes
                    ' 保存してから新規アイテム追加
                    btnSave.PerformClick()
                Case vbCancel
                    Return
                Case vbNo
                    ' 何もしない（保存せず、新規アイテム追加）
            End Select
        End If

        strDefault = MakeNewItemName("新規項目")

        ' Each rejected name is offered again as the default so the user can correct it; an empty
        ' answer, from Cancel or a cleared box, ends the handler with nothing created.
        Do
            ' InputBox を出して新しいアラーム名を指定
            newName = InputBox("新しいアラーム設定の名前を指定してください", "TnAlarm - 新規アラーム項目の追加", strDefault)

            If (newName = "") Then
                ' キャンセルされた
                Exit Sub
            End If
            strNewName = newName

            ' アラーム名に使用できる文字かをチェック
            strInvalidChar = InvalidCharInFileName(newName)
            ' Checked first because the name becomes a file name under strInfoPath.
            If (strInvalidChar <> "") Then
                MsgBox("「" & newName & "」という名前には無効な文字 " & strInvalidChar & " が含まれています。別の名前を指定してください。", MsgBoxStyle.Exclamation, "TnAlarm - 新規項目の追加")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' 先頭が PAUSED_CHAR は NG
            If Strings.Left(newName, 1) = PAUSED_CHAR Then
                MsgBox("項目名の先頭に " & PAUSED_CHAR & " は使用できません。別の名前を指定してください。", MsgBoxStyle.Exclamation, "TnAlarm - 新規項目の追加")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' 既存の設定と重複していないかチェック
            If IsItemExist(newName) Then
                MsgBox("「" & newName & "」という名前の設定は既に存在します。別の名前を指定してください。", MsgBoxStyle.Exclamation, "TnAlarm - 新規項目の追加")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' 現在の最大長以上なら NG
            If newName.Length > NAME_MAX_LENGTH Then
                MsgBox("「" & newName & "」という名前は長すぎます。最大 " & NAME_MAX_LENGTH.ToString & " 文字までにしてください。", MsgBoxStyle.Exclamation, "TnAlarm - 新規項目の追加")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' ここまで来たらOK
            Exit Do
        Loop

        ' 新しいアイテムを作成
        Dim info As alarmInfoItem
        info.alarmItemName = newName
        info.alarmEnabled = True            ' 新しい設定は必ず有効
        info.day = New List(Of String)     ' 空のリストを生成
        info.dayOfWeek = ""
        info.dayOfMonth = New List(Of String)
        info.dayOfYear = New List(Of String)
        info.alarmAt = New List(Of String)
        info.alarmSound = ""
        info.alarmMessage = ""

        ' 新しいアラームをリストに追加
        alarmInfo.Add(info)

        ' Set around the display so that SelectedIndexChanged, raised when DisplayAlarmInfoToGUI
        ' selects the new name, skips the unsaved-changes question and finds the item just added
        ' to alarmInfo.
        bComeFromNew = True                                ' アラーム新規追加の処理中である

        DisplayAlarmInfoToGUI(info)

        ' 新しいアラームをファイル保存
        SaveAlarmInfoToFile(info)

        bComeFromNew = False                               ' アラーム新規追加の処理終了
    End Sub
    '-------------------------------------------------------------------
    '   保存ボタン押下
    '-------------------------------------------------------------------
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Writes the edit boxes for the selected item to its file, rebuilds alarmInfo and the list
        ' box from disk while keeping snooze items, and reselects the item. Other handlers call it
        ' through PerformClick to reuse this save-and-reload. The name is captured first because
        ' the reload leaves the last file selected.
        Dim curName As String = LBoxInfoItemName.SelectedItem

        ' GUI の内容をファイルに書く
        Dim info As alarmInfoItem
        ' Fills info from the controls; the item's name comes from the list-box selection.
        LoadAlarmInfoFromGUI(info)
        SaveAlarmInfoToFile(info)

        ' それで一旦リセット
        alarmInfo.RemoveAll(Function(item) Not item.alarmItemName.StartsWith(SNOOZE_PREFIX))
        ' RemoveAll keeps only entries whose name starts with SNOOZE_PREFIX, so pending snoozes
        ' survive and the file items are not duplicated by the reload.
        LoadAlarmInfo()

        ' 保存直前に選択されていたアイテムを選択する
        LBoxInfoItemName.SelectedItem = curName
    End Sub

    '-------------------------------------------------------------------
    '   現在の内容を保存時に変名するボタン押下
    '-------------------------------------------------------------------
    Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click
        ' Saves the current edit boxes under a new name. The list entry is renamed in place under
        ' the guard, then btnSave_Click writes a file with the new name. The file under the old
        ' name is not touched, so after the reload both names are listed, the old one with its
        ' last saved content.
        Dim newName As String
        Dim strDefault As String
        Dim strNewName As String
        Dim strInvalidChar As String

        ' Starts from the name of the item on screen, which never carries the '×'.
        strDefault = curAlarmItem.alarmItemName

        Do
            ' InputBox を出して新しいアラーム名を指定
            newName = InputBox("このアラーム設定の変更後の名前を指定してください", "TnAlarm - アラーム項目の別名保管", strDefault)

            If (newName = "") Then
                ' キャンセルされた
                Exit Sub
            End If
            strNewName = newName

            ' アラーム名に使用できる文字かをチェック
            strInvalidChar = InvalidCharInFileName(newName)
            If (strInvalidChar <> "") Then
                MsgBox("「" & newName & "」という名前には無効な文字 " & strInvalidChar & " が含まれています。別の名前を指定してください。", MsgBoxStyle.Exclamation, "TnAlarm - アラーム項目の別名保管")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' 先頭が PAUSED_CHAR は NG
            If Strings.Left(newName, 1) = PAUSED_CHAR Then
                MsgBox("項目名の先頭に " & PAUSED_CHAR & " は使用できません。別の名前を指定してください。", MsgBoxStyle.Exclamation, "TnAlarm - アラーム項目の別名保管")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' 既存の設定と重複していないかチェック
            If IsItemExist(newName) Then
                MsgBox("「" & newName & "」という名前の設定は既に存在します。別の名前を指定してください。", MsgBoxStyle.Exclamation, "TnAlarm - アラーム項目の別名保管")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' 現在の最大長以上なら NG
            If newName.Length > NAME_MAX_LENGTH Then
                MsgBox("「" & newName & "」という名前は長すぎます。最大 " & NAME_MAX_LENGTH.ToString & " 文字までにしてください。", MsgBoxStyle.Exclamation, "TnAlarm - アラーム項目の別名保管")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' ここまで来たらOK
            Exit Do
        Loop

        ' リストの項目名を新しい名前に置き換える
        bListBoxProcessing = True                   ' リスト項目の変名処理中
        ' Replacing the text at the selected index raises SelectedIndexChanged; the guard keeps
        ' the handler from prompting or reloading the old item.
        LBoxInfoItemName.Items(LBoxInfoItemName.SelectedIndex) = newName
        LBoxInfoItemName.SelectedItem = newName     ' 並べ替えで選択位置がずれても、変名した項目を選択する
        bListBoxProcessing = False                  ' リスト項目の変名処理中フラグをクリア
        btnSave.PerformClick()                      ' 内容を保存
    End Sub

    '-------------------------------------------------------------------
    '   名前変更押下
    '-------------------------------------------------------------------
    Private Sub btnRename_Click(sender As Object, e As EventArgs) Handles btnRename.Click
        ' Renames the selected item's file on disk and reloads. Unsaved edits are offered for
        ' saving first; on No, the reload drops them. A failed rename shows the error and changes
        ' nothing.
        Dim newName As String
        Dim strDefault As String
        Dim strNewName As String
        Dim strInvalidChar As String

        If (bDirtyAll) Then
            Select Case MsgBox("現在のアラーム設定項目に変更が加えられています。" & vbCrLf _
                         & "上書き保存しますか?", MsgBoxStyle.YesNoCancel, "TnAlarm")
                Case vbYes
                    ' 保存してから名前変更
                    btnSave.PerformClick()
                Case vbCancel
                    Return
                Case vbNo
                    ' 何もしない（保存せず、名前変更）
            End Select
        End If

        strDefault = curAlarmItem.alarmItemName

        Do
            ' InputBox を出して新しいアラーム名を指定
            newName = InputBox("このアラーム設定の変更後の名前を指定してください", "TnAlarm - アラーム項目の名前変更", strDefault)

            If (newName = "") Then
                ' キャンセルされた
                Exit Sub
            End If
            strNewName = newName

            ' アラーム名に使用できる文字かをチェック
            strInvalidChar = InvalidCharInFileName(newName)
            If (strInvalidChar <> "") Then
                MsgBox("「" & newName & "」という名前には無効な文字 " & strInvalidChar & " が含まれています。別の名前を指定してください。", MsgBoxStyle.Exclamation, "TnAlarm - アラーム項目の名前変更")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' 先頭が PAUSED_CHAR は NG
            If Strings.Left(newName, 1) = PAUSED_CHAR Then
                MsgBox("項目名の先頭に " & PAUSED_CHAR & " は使用できません。別の名前を指定してください。", MsgBoxStyle.Exclamation, "TnAlarm - アラーム項目の名前変更")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' 既存の設定と重複していないかチェック
            If IsItemExist(newName) Then
                MsgBox("「" & newName & "」という名前の設定は既に存在します。別の名前を指定してください。", MsgBoxStyle.Exclamation, "TnAlarm - アラーム項目の名前変更")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' 現在の最大長以上なら NG
            If newName.Length > NAME_MAX_LENGTH Then
                MsgBox("「" & newName & "」という名前は長すぎます。最大 " & NAME_MAX_LENGTH.ToString & " 文字までにしてください。", MsgBoxStyle.Exclamation, "TnAlarm - アラーム項目の別名保管")
                strDefault = strNewName     ' 書き換え前に指定した名前を次回の InputBox の初期値に設定する
                Continue Do
            End If

            ' ここまで来たらOK
            Exit Do
        Loop

        ' Uses the list-box text, with any '×' removed, to find the current file name.
        Dim curName As String = CStr(LBoxInfoItemName.SelectedItem)
        ' 休止中なら、先頭の "×" を取り除いてファイル名とする
        If Strings.Left(curName, 1) = PAUSED_CHAR Then
            curName = curName.Substring(1)
        End If

        ' ファイル名を変更
        Try
            ' RenameFile takes only the new file name, so the file stays in strInfoPath; it throws
            ' if the source is missing or the target name already exists.
            My.Computer.FileSystem.RenameFile(strInfoPath & curName & ".AlarmInfo", newName & ".AlarmInfo")
        Catch ex As Exception
            MsgBox("アラーム設定項目のファイル名を変更しようとして、エラーが発生しました。" & vbCrLf & "詳細：" & ex.Message, vbExclamation, "TnAlarm")
            Exit Sub
        End Try

        ' それで一旦リセット
        alarmInfo.RemoveAll(Function(item) Not item.alarmItemName.StartsWith(SNOOZE_PREFIX))
        ' After the reload, as with any load, the selection ends on the last file read.
        LoadAlarmInfo()

    End Sub

    '-------------------------------------------------------------------
    '   削除押下
    '-------------------------------------------------------------------
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Deletes the selected item's file after confirmation and reloads; snooze items made from
        ' it stay pending.
        Dim curName As String = LBoxInfoItemName.SelectedItem
        Select Case (MsgBox("アラーム設定項目【" & curName & "】を削除しますか?", MsgBoxStyle.YesNo, "TnAlarm - アラーム設定の削除"))
            Case vbYes
                ' もしデータが無効なら、先頭の "×" を取り除く
                If Strings.Left(curName, 1) = PAUSED_CHAR Then
                    curName = curName.Substring(1)
                End If
                ' 削除
                Try
                    ' The reload below runs even when deletion fails and the message is shown.
                    My.Computer.FileSystem.DeleteFile(strInfoPath & curName & ".AlarmInfo")
                Catch ex As Exception
                    MsgBox("アラーム設定項目のファイルを削除しようとして、エラーが発生しました。" & vbCrLf & "詳細：" & ex.Message, vbExclamation, "TnAlarm")
                End Try

                ' それで一旦リセット
                alarmInfo.RemoveAll(Function(item) Not item.alarmItemName.StartsWith(SNOOZE_PREFIX))
                LoadAlarmInfo()
            Case vbNo
                Exit Sub
        End Select
    End Sub

    '-------------------------------------------------------------------
    '   再開押下
    '-------------------------------------------------------------------
    Private Sub btnRestart_Click(sender As Object, e As EventArgs) Handles btnRestart.Click
        ' Re-enables a paused item by rewriting its file with Enabled = True and reloading, then
        ' selects the item under its name without the '×'.
        Dim curName As String = LBoxInfoItemName.SelectedItem

        ' 休止状態のアラームを有効にする
        Dim info As alarmInfoItem
        ' Takes the current box contents; a paused item's edit boxes are disabled, so these
        ' normally hold its stored values.
        LoadAlarmInfoFromGUI(info)              ' いったん現在の GUI 状況を info に保存

        ' LoadAlarmInfoFromGUI keeps the '×' on a paused name, so dropping the first character
        ' here gives the file name.
        info.alarmItemName = info.alarmItemName.Substring(1)
        info.alarmEnabled = True

        ' Overwrites the same file the item was loaded from.
        SaveAlarmInfoToFile(info)               ' 保存
        alarmInfo.RemoveAll(Function(item) Not item.alarmItemName.StartsWith(SNOOZE_PREFIX))
        LoadAlarmInfo()                         ' 再読込

        ' 一旦先頭の "×" を除いた状態で選択状態にする
        curName = curName.Substring(1)
        ' With the guard clear, this selection raises SelectedIndexChanged, which redisplays the
        ' item from the reloaded list.
        LBoxInfoItemName.SelectedItem = curName

        ' GUI を有効状態にする
        SetAlarmInfoGuiEnabled()
    End Sub

    '-------------------------------------------------------------------
    '   休止押下
    '-------------------------------------------------------------------
    Private Sub btnPause_Click(sender As Object, e As EventArgs) Handles btnPause.Click
        ' Pauses the selected item: rewrites its file with Enabled = False from the stored item,
        ' reloads, and selects the '×' form of its name.
        Dim curName As String

        If (bDirtyAll) Then
            Select Case (MsgBox("現在のアラーム設定項目【" & LBoxInfoItemName.SelectedItem & "】に変更が加えられています。" & vbCrLf _
                            & "上書き保存しますか?", MsgBoxStyle.YesNoCancel, "TnAlarm"))
                Case vbYes
                    ' 保存してから休止する
                    btnSave.PerformClick()
                Case vbCancel
                    Exit Sub
                Case vbNo
                    ' 何もしない（保存せず、そのまま休止する）
            End Select
        End If

        ' アラーム項目は無効にする
        curName = LBoxInfoItemName.SelectedItem

        ' アラームを休止状態にする
        Dim info As alarmInfoItem
        info = GetNamedInfoItem(curName)        ' 保存済みの設定を info に読む（[いいえ] の変更は書かない）

        info.alarmEnabled = False

        SaveAlarmInfoToFile(info)               ' 保存
        alarmInfo.RemoveAll(Function(item) Not item.alarmItemName.StartsWith(SNOOZE_PREFIX))
        LoadAlarmInfo()                         ' 再読込

        ' 一旦先頭の "×" を加えた状態で選択状態にする
        curName = PAUSED_CHAR & curName
        ' The '×' form is the text LoadAlarmInfo put in the list for a disabled item, so this
        ' selects it and raises SelectedIndexChanged.
        LBoxInfoItemName.SelectedItem = curName

        ' GUI を無効状態にする
        SetAlarmInfoGuiDisabled()
    End Sub

    '-------------------------------------------------------------------
    '   「サウンド」テキストボックス横「…」ボタン（サウンドファイル選択用）
    '-------------------------------------------------------------------
    Private Sub btnBrowseSound_Click(sender As Object, e As EventArgs) Handles btnBrowseSound.Click
        ' 開くフォーム
        Dim dialog As OpenFileDialog = New OpenFileDialog
        ' はじめのファイル名を指定する
        dialog.FileName = ""
        ' はじめに表示されるフォルダーを指定する
        dialog.InitialDirectory = strSoundPath
        ' タイトル
        dialog.Title = "サウンドファイルを選択してください"
        ' ダイアログを閉じる前に現在のディレクトリを復元するようにする (デフォルトとは異なる場合、デフォルトに戻る)
        dialog.RestoreDirectory = True
        ' 存在するファイル名以外が入力された場合、警告メッセージを表示する
        dialog.CheckFileExists = True
        ' 存在するパスでないファイル名が入力された場合、警告メッセージを表示する
        dialog.CheckPathExists = True
        ' Only an OK result changes the sound box; the dialog's file checks mean the chosen path
        ' existed when it was picked.
        If dialog.ShowDialog() = DialogResult.OK Then
            TBoxAlarmSound.Text = dialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' Writes one item as eight 'Name = value' lines in the format LoadAlarmInfo reads, overwriting
    ''' its name plus '.AlarmInfo' in strInfoPath. Lists go through ValueListToTextForSave and the
    ''' weekday text through TrimDayOfWeek. A write error is reported in a message box and not
    ''' passed to the caller.
    ''' </summary>
    Private Sub SaveAlarmInfoToFile(info As alarmInfoItem)
        Dim strData As String = ""
        ' Boolean.ToString gives 'True' or 'False'; the loader compares them in lower case.
        strData = "Enabled = " & info.alarmEnabled.ToString() & vbCrLf
        strData = strData & "Day = " & ValueListToTextForSave(info.day) & vbCrLf
        strData = strData & "DayOfWeek = " & TrimDayOfWeek(info.dayOfWeek) & vbCrLf
        strData = strData & "DayOfMonth = " & ValueListToTextForSave(info.dayOfMonth) & vbCrLf
        strData = strData & "DayOfYear = " & ValueListToTextForSave(info.dayOfYear) & vbCrLf
        strData = strData & "AlarmAt = " & ValueListToTextForSave(info.alarmAt) & vbCrLf
        ' The sound path and the message are written as stored; LoadAlarmInfoFromGUI has already
        ' removed CRLF from both, so each stays on one line.
        strData = strData & "AlarmSound = " & info.alarmSound & vbCrLf
        strData = strData & "AlarmMessage = " & info.alarmMessage & vbCrLf
        Dim sw As StreamWriter = Nothing
        Try
            sw = New StreamWriter(strInfoPath & info.alarmItemName & ".AlarmInfo", False, System.Text.Encoding.UTF8)
            sw.Write(strData)
        Catch e As Exception
            MsgBox("アラーム設定【" & info.alarmItemName & "】をファイルに書き込めませんでした:" & vbCrLf & e.Message, vbExclamation, "TnAlarm")
            Exit Sub
        Finally
            ' Closing in Finally flushes the buffered text and releases the file on both the
            ' success and error paths.
            If sw IsNot Nothing Then
                sw.Close()
            End If
        End Try
    End Sub


    '-------------------------------------------------------------------
    '   GUI から情報を読む
    '-------------------------------------------------------------------
    Private Sub LoadAlarmInfoFromGUI(ByRef infoItem As alarmInfoItem)

        ' 設定の名前がもし先頭に "×" がついていたら状態を休止にする
        If Strings.Left(CStr(LBoxInfoItemName.SelectedItem), 1) = PAUSED_CHAR Then
            ' Mid from position 1 returns the whole string, so a paused name keeps its '×' here;
            ' btnRestart_Click removes it afterwards.
            infoItem.alarmItemName = Mid(CStr(LBoxInfoItemName.SelectedItem), 1)
            ' 状態
            infoItem.alarmEnabled = False
        Else
            ' 名前はそのまま
            infoItem.alarmItemName = LBoxInfoItemName.SelectedItem
            ' 状態を有効に設定
            infoItem.alarmEnabled = True
        End If

        ' 日付
        infoItem.day = GuiToValueList(TBoxDay.Text)

        ' 毎週曜日x（月火水木金土日）
        infoItem.dayOfWeek = TBoxDayOfWeek.Text

        ' 毎月○日
        infoItem.dayOfMonth = GuiToValueList(TBoxDayOfMonth.Text)

        ' 毎年○月○日
        infoItem.dayOfYear = GuiToValueList(TBoxDayOfYear.Text)

        ' ○時○分
        infoItem.alarmAt = GuiToValueList(TBoxAlarmAt.Text)

        ' サウンドファイルのパス
        infoItem.alarmSound = TrimCrLf(TBoxAlarmSound.Text)

        ' 表示する文字
        infoItem.alarmMessage = TrimCrLf(TBoxAlarmMessage.Text)
    End Sub

    '-------------------------------------------------------------------
    '   項目名にファイル名として使えない文字があればその文字を返す
    '-------------------------------------------------------------------
    Public Function InvalidCharInFileName(name As String) As String
        ' まず、非許可文字が名前に含まれていないかをチェック
        Dim invalidchars As String = "\/:*?""<>|"
        ' Returns the first forbidden character in the order listed, so 'a/b?c' reports '/'; the
        ' double quote is written doubled inside the VB string literal.
        For Each s In invalidchars
            If name.Contains(s) Then
                Return CStr(s)
            End If
        Next
        Return ""
    End Function

    '-------------------------------------------------------------------
    '   項目がすでに存在するかを返す
    '-------------------------------------------------------------------
    Public Function IsItemExist(name As String) As Boolean
        ' 指定された名前は既に存在しているかをチェック
        For Each s In LBoxInfoItemName.Items
            ' Compares against the list-box entries rather than alarmInfo, stripping the '×' from
            ' paused ones, so a name counts as taken whether its item is enabled or paused.
            If Strings.Left(CStr(s), 1) = PAUSED_CHAR Then
                ' 休止中の場合は、先頭の PAUSED_CHAR を無視して一致するかをみる
                If s.Substring(1) = name Then
                    Return True
                End If
            Else
                ' （休止中ではない場合）
                If s = name Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    '-------------------------------------------------------------------
    '   dirty フラグを bDirtyAll に反映して dirty フラグに応じた画面項目のイネーブル状況を設定する
    '-------------------------------------------------------------------
    Private Sub DetermineDirty()
        ' Recomputes bDirtyAll from the seven field flags and switches the buttons to match; each
        ' TextChanged handler calls it after updating its own flag.
        If (bDirtyDay Or bDirtyDayOfMonth Or bDirtyDayOfWeek Or bDirtyDayOfYear _
            Or bDirtyAlarmAt Or bDirtyAlarmSound Or bDirtyAlarmMessage) Then
            bDirtyAll = True
            SetDirtyOn()
        Else
            bDirtyAll = False
            SetDirtyOff()
        End If
    End Sub

    '-------------------------------------------------------------------
    '   内容が変更された時の画面項目のイネーブル状況
    '-------------------------------------------------------------------
    Private Sub SetDirtyOn()
        ' With unsaved edits, the cancel, save and save-as buttons become available.
        btnCancelChange.Enabled = True
        btnDelete.Enabled = True     ' これは常にイネーブル
        btnNew.Enabled = True        ' これは常にイネーブル
        btnRename.Enabled = True     ' 変更中の場合、名前変更は保存してから
        btnSave.Enabled = True
        btnSaveAs.Enabled = True
    End Sub
    '-------------------------------------------------------------------
    '   内容が保存された時の画面項目のイネーブル状況
    '-------------------------------------------------------------------
    Private Sub SetDirtyOff()
        ' With no unsaved edits, cancel, save and save-as are disabled; delete, new and rename
        ' stay enabled in both states.
        btnCancelChange.Enabled = False
        btnDelete.Enabled = True     ' これは常にイネーブル
        btnNew.Enabled = True        ' これは常にイネーブル
        btnRename.Enabled = True     ' 変更中の場合、名前変更は保存してから
        btnSave.Enabled = False
        btnSaveAs.Enabled = False
    End Sub

    ''' <summary>
    ''' Makes the item's edit boxes and the sound browse button editable; it is called for active
    ''' items.
    ''' </summary>
    Private Sub SetAlarmInfoGuiEnabled()
        TBoxDay.Enabled = True
        TBoxDayOfWeek.Enabled = True
        TBoxDayOfMonth.Enabled = True
        TBoxDayOfYear.Enabled = True
        TBoxAlarmAt.Enabled = True
        TBoxAlarmSound.Enabled = True
        TBoxAlarmMessage.Enabled = True
        btnBrowseSound.Enabled = True
    End Sub
    ''' <summary>
    ''' Locks the same controls for paused items.
    ''' </summary>
    Private Sub SetAlarmInfoGuiDisabled()
        TBoxDay.Enabled = False
        TBoxDayOfWeek.Enabled = False
        TBoxDayOfMonth.Enabled = False
        TBoxDayOfYear.Enabled = False
        TBoxAlarmAt.Enabled = False
        TBoxAlarmSound.Enabled = False
        TBoxAlarmMessage.Enabled = False
        btnBrowseSound.Enabled = False
    End Sub

    '-------------------------------------------------------------------
    '   テキストに含まれる改行をとる
    '-------------------------------------------------------------------
    Public Function TrimCrLf(str As String) As String
        ' Removes only CRLF pairs; a lone CR or LF stays. This keeps multi-line box text from
        ' breaking the file's one-line-per-field format.
        TrimCrLf = str.Replace(vbCrLf, "")
    End Function

    '-------------------------------------------------------------------
    '   文字列のバイト数を返す
    '-------------------------------------------------------------------
    Public Function GetByteLength(str As String) As Integer
        ' Byte count in Shift_JIS, where ASCII characters take one byte and most Japanese
        ' characters two. It relies on the code-page provider registered in LoadAlarmInfo on
        ' runtimes that don't include Shift_JIS.
        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(str)
    End Function

    '-------------------------------------------------------------------
    '   日付欄
    '-------------------------------------------------------------------
    Private Sub TBoxDay_TextChanged(sender As Object, e As EventArgs) Handles TBoxDay.TextChanged
        ' Compares with the same space-joined, zero-stripped text that DisplayAlarmInfoToGUI put
        ' in the box, so retyping the original text clears the flag again.
        If TBoxDay.Text <> ValueListToTextForDisplay(curAlarmItem.day) Then
            bDirtyDay = True
        Else
            bDirtyDay = False
        End If
        DetermineDirty()
    End Sub

    '-------------------------------------------------------------------
    '   毎週曜日欄
    '-------------------------------------------------------------------
    Private Sub TBoxDayOfWeek_TextChanged(sender As Object, e As EventArgs) Handles TBoxDayOfWeek.TextChanged
        ' Compared with the raw stored text, matching how DisplayAlarmInfoToGUI fills this box
        ' without formatting.
        If TBoxDayOfWeek.Text <> curAlarmItem.dayOfWeek Then
            bDirtyDayOfWeek = True
        Else
            bDirtyDayOfWeek = False
        End If
        DetermineDirty()
    End Sub

    '-------------------------------------------------------------------
    '   毎月○日欄
    '-------------------------------------------------------------------
    Private Sub TBoxDayOfMonth_TextChanged(sender As Object, e As EventArgs) Handles TBoxDayOfMonth.TextChanged
        ' Example: stored {'05'} is shown as '5', so typing '5' back after an edit counts as
        ' unchanged, while '05' counts as a change.
        If TBoxDayOfMonth.Text <> ValueListToTextForDisplay(curAlarmItem.dayOfMonth) Then
            bDirtyDayOfMonth = True
        Else
            bDirtyDayOfMonth = False
        End If
        DetermineDirty()
    End Sub

    '-------------------------------------------------------------------
    '   毎年○月○日欄
    '-------------------------------------------------------------------
    Private Sub TBoxDayOfYear_TextChanged(sender As Object, e As EventArgs) Handles TBoxDayOfYear.TextChanged
        If TBoxDayOfYear.Text <> ValueListToTextForDisplay(curAlarmItem.dayOfYear) Then
            bDirtyDayOfYear = True
        Else
            bDirtyDayOfYear = False
        End If
        DetermineDirty()
    End Sub

    '-------------------------------------------------------------------
    '   時刻欄
    '-------------------------------------------------------------------
    Private Sub TBoxAlarmAt_TextChanged(sender As Object, e As EventArgs) Handles TBoxAlarmAt.TextChanged
        ' Example: stored {'0930'} is shown as '930', so typing '930' back after an edit clears
        ' the flag, while '0930' sets it.
        If TBoxAlarmAt.Text <> ValueListToTextForDisplay(curAlarmItem.alarmAt) Then
            bDirtyAlarmAt = True
        Else
            bDirtyAlarmAt = False
        End If
        DetermineDirty()
    End Sub

    '-------------------------------------------------------------------
    '   音の種類欄
    '-------------------------------------------------------------------
    Private Sub TBoxAlarmSound_TextChanged(sender As Object, e As EventArgs) Handles TBoxAlarmSound.TextChanged
        ' The path is compared as raw text; even a change in letter case marks it dirty.
        If TBoxAlarmSound.Text <> curAlarmItem.alarmSound Then
            bDirtyAlarmSound = True
        Else
            bDirtyAlarmSound = False
        End If
        DetermineDirty()
    End Sub
    Private Sub TBoxAlarmMessage_TextChanged(sender As Object, e As EventArgs) Handles TBoxAlarmMessage.TextChanged
        ' Compared as raw text, so even whitespace-only edits mark the message dirty.
        If TBoxAlarmMessage.Text <> curAlarmItem.alarmMessage Then
            bDirtyAlarmMessage = True
        Else
            bDirtyAlarmMessage = False
        End If
        DetermineDirty()
    End Sub

    Private Sub btnCancelChange_Click(sender As Object, e As EventArgs) Handles btnCancelChange.Click
        ' Redisplays the snapshot taken when the item was shown; this rewrites the boxes and
        ' clears every dirty flag.
        DisplayAlarmInfoToGUI(curAlarmItem)
    End Sub


    ''' <summary>
    ''' When the user minimizes the window, asks whether to save unsaved edits; there is no Cancel,
    ''' and the window minimizes either way.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If bComeFromFormClosing Then
            bComeFromFormClosing = False
            Exit Sub
        End If
        ' Any other resize, such as restoring or maximizing, is ignored.
        If (Me.WindowState = FormWindowState.Minimized) Then
            If (bDirtyAll) Then
                Select Case MsgBox("現在のアラーム設定項目【" & LBoxInfoItemName.SelectedItem & "】に変更が加えられています。" & vbCrLf _
                            & "上書き保存しますか?", MsgBoxStyle.YesNo, "TnAlarm")
                    Case vbYes
                        ' 保存してから最小化
                        btnSave.PerformClick()
                    Case vbNo
                        ' 保存せず、そのまま最小化
                End Select
            End If
        End If
    End Sub

    '----------------------------------------------------------------------
    '   アラームが自動的に閉じるラジオボタンの選択が変わった時
    '----------------------------------------------------------------------
    Private Sub rbManualClose_CheckedChanged(sender As Object, e As EventArgs) Handles rbManualClose.CheckedChanged
        ' Both radio handlers run the same test, so the spinner is enabled exactly when auto-close
        ' is selected, whichever button raised the event.
        If rbAutoClose.Checked Then
            nudAutoCloseTime.Enabled = True
        Else
            nudAutoCloseTime.Enabled = False
        End If
    End Sub

    Private Sub rbAutoClose_CheckedChanged(sender As Object, e As EventArgs) Handles rbAutoClose.CheckedChanged
        If rbAutoClose.Checked Then
            nudAutoCloseTime.Enabled = True
        Else
            nudAutoCloseTime.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the RTF guide from the program folder into Form2's text box. If loading fails, the
    ''' message is shown, and Form2 still opens with whatever it held before.
    ''' </summary>
    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Try
            Form2.RichTextBox1.LoadFile(strExePath & "TnAlarm 使用ガイド.rtf")
        Catch ex As Exception
            MsgBox("ヘルプファイルの読み込みでエラーが発生しました: " & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "TnAlarm")
        End Try
        Form2.Show()
    End Sub

    '-------------------------------------------------------------------
    '   ini ファイルの管理
    '-------------------------------------------------------------------
    Public Class InitFile
        ''' <summary>
        ''' Keeps the ini settings as a dictionary from key to value. The constructor reads
        ''' 'key=value' lines once, GetValue and SetValue work only in memory, and SaveToFile
        ''' rewrites the whole file from the dictionary. Keys are case-sensitive because the
        ''' dictionary uses the default string comparer.
        ''' </summary>
        Private m_initInfo As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Private m_initFilePath As String
        Public ReadOnly Property initFilePath As String
            Get
                Return m_initFilePath
            End Get
        End Property

        ''' <summary>
        ''' A missing file leaves the dictionary empty, so every GetValue returns its default until
        ''' SaveToFile creates the file.
        ''' </summary>
        Public Sub New(filePath As String)
            m_initFilePath = filePath
            If File.Exists(filePath) Then
                Dim readText As StreamReader = Nothing
                Dim allText As String = ""
                Dim strErr As String
                Try
                    ' Read with StreamReader's default encoding detection, which accepts the UTF-8
                    ' that SaveToFile writes.
                    readText = New StreamReader(filePath)
                    allText = readText.ReadToEnd()
                Catch ex As Exception
                    strErr = "initファイル " & filePath & " の読み込みでエラーが発生しました: " & vbCrLf & ex.Message
                    MsgBox(strErr, MsgBoxStyle.Exclamation, "TnAlarm")
                Finally
                    If readText IsNot Nothing Then
                        readText.Close()
                    End If
                End Try
                Dim strLines() As String = allText.Split(vbCrLf)
                For Each strLine In strLines
                    Dim pos As Integer
                    Dim param As String = ""
                    Dim paramvalue As String = ""
                    pos = strLine.IndexOf("=")
                    ' Lines without '=' are ignored. Text after the first '=' is the value,
                    ' trimmed, so 'AutoCloseTime = 30' gives the key 'AutoCloseTime' and the value
                    ' '30'.
                    If pos >= 0 Then
                        ' パラメーターと値に分割
                        param = strLine.Substring(0, pos).Trim()
                        paramvalue = strLine.Substring(pos + 1).Trim()
                        m_initInfo.Add(param, paramvalue)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns def only when the key is absent; a key present with an empty value returns the
        ''' empty string.
        ''' </summary>
        Public Function GetValue(name As String, def As String) As String
            Dim ret As String = ""
            If m_initInfo.TryGetValue(name, ret) Then
                Return ret
            End If
            Return def
        End Function

        ''' <summary>
        ''' Adds or replaces, so repeated calls for the same key keep a single entry.
        ''' </summary>
        Public Sub SetValue(name As String, value As String)
            If m_initInfo.ContainsKey(name) Then
                m_initInfo.Item(name) = value
            Else
                m_initInfo.Add(name, value)
            End If
        End Sub


        ''' <summary>
        ''' Writes every pair as 'key=value' plus CRLF, in the dictionary's enumeration order,
        ''' replacing the whole file in UTF-8. Errors are shown in a message box and not rethrown.
        ''' </summary>
        Public Sub SaveToFile()
            Dim sw As StreamWriter = Nothing
            Try
                sw = New StreamWriter(m_initFilePath, False, System.Text.Encoding.UTF8)
                For Each item As KeyValuePair(Of String, String) In m_initInfo
                    sw.Write(item.Key & "=" & item.Value & vbCrLf)
                Next
            Catch e As Exception
                MsgBox("initファイル " & m_initFilePath & " の書き込みでエラーが発生しました: " & vbCrLf & e.Message, vbExclamation, "TnAlarm")
            Finally
                If sw IsNot Nothing Then
                    sw.Close()
                End If
            End Try

        End Sub


    End Class
End Class
