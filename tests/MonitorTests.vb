''' <summary>
''' Tests that run the monitor against a fresh database from Harness.NewDatabase, filled through
''' Harness.AddCheckIn. StartProgram runs the built program in its own Mono process and reads its
''' trace, so start-up checks and message boxes can be seen. The other tests open FrmMain in this
''' process through OpenMonitor and read its cards, timer, scroll bar and window bounds directly.
''' Those in-process tests share the module state of DBHelper and SettingsHelper and the user's
''' settings file, which WriteSettings overwrites, so they depend on Harness running tests one at a
''' time.
''' </summary>
Public Class MonitorTests
    ''' <summary>How long StartProgram watches behind a message box for a refresh that must not come.</summary>
    Private _watchMilliseconds As Integer

    ''' <summary>
    ''' Runs the program as the host does and returns the first message box's text, or "listed" once the
    ''' window has listed the check-ins; Mono's trace shows both, and a refresh behind the message box.
    ''' </summary>
    Private Function StartProgram(ParamArray args As String()) As String
        ' Mono's --trace writes a line each time one of the named methods is entered. Each
        ' argument is quoted, so an empty one such as "" still reaches the program as an argument
        ' of its own.
        Dim info As New ProcessStartInfo("mono", "--trace=M:System.Windows.Forms.MessageBox:Show,M:CheckInMonitor.FrmMain:RefreshView,M:CheckInMonitor.FrmMain:LoadCheckIns """ &
            IO.Path.Combine(SourceFolder, "bin", "Debug", "net48", "CheckInMonitor.exe") & """ " &
            String.Join(" ", args.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using program As Process = Process.Start(info)
            Try
                Do
                    Dim line As String = program.StandardOutput.ReadLine()
                    ' ReadLine gives Nothing once the program's output closes, that is, when it
                    ' ended without listing anything and without a message box.
                    If line Is Nothing Then Return "exited"
                    If line.Contains("FrmMain:RefreshView") Then Return "listed"
                    If line.Contains("MessageBox:Show") Then
                        ' The next trace line is awaited for at most _watchMilliseconds. Only a
                        ' LoadCheckIns line arriving in that time adds "refreshed: ". At its
                        ' default of 0 the wait does not block, so a refresh is seen only if its
                        ' line is already there.
                        Dim refresh As Task(Of String) = program.StandardOutput.ReadLineAsync()
                        ' The message is whatever follows the first colon after "[STRING:". Split
                        ' with a count of 2 keeps any colons inside the message text itself.
                        Return If(refresh.Wait(_watchMilliseconds) AndAlso If(refresh.Result, "").Contains("FrmMain:LoadCheckIns"), "refreshed: ", "") &
                            line.Split({"[STRING:"}, StringSplitOptions.None)(1).Split({":"c}, 2)(1)
                    End If
                Loop
            Finally
                ' Finally runs after every Return, so a program that is still waiting at a message
                ' box or still listing is killed.
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
    End Function

    <Fact>
    Public Sub StartsFromTheHostOrSaysWhatIsWrong()
        Dim connectionString As String = NewDatabase()
        ' The host passes the connection string, the user id and the school id, in that order.
        Assert.Equal("listed", StartProgram(connectionString, "1", "1"))
        Assert.StartsWith("This program is intended to be launched from", StartProgram())
        Assert.StartsWith("Invalid Connection String.", StartProgram("abc", "1", "1"))
        Assert.StartsWith("Invalid User ID.", StartProgram(connectionString, "x", "1"))
        Assert.StartsWith("Invalid School ID.", StartProgram(connectionString, "1", "x"))
        Execute(connectionString, "UPDATE app_info SET version = '10.2.4611'")
        Assert.StartsWith("Invalid database version: 10.2.4611", StartProgram(connectionString, "1", "1"))
        Execute(connectionString, "DELETE FROM app_info")
        ' With app_info empty, no version can be read, and nothing at all follows the colon;
        ' Assert.Equal checks that exactly.
        Assert.Equal("Invalid database version: ", StartProgram(connectionString, "1", "1"))
        WriteSettings("RefreshSeconds=1")
        _watchMilliseconds = 2500
        ' An empty connection string parses, so it gets past the ConnectionString setter yet still
        ' fails. With refreshes due every second and a 2.5 s watch, a LoadCheckIns behind the box
        ' would add the "refreshed: " prefix and break StartsWith.
        Assert.StartsWith("Invalid Connection String.", StartProgram("", "1", "1"))
    End Sub

    <Fact>
    Public Sub ShowsTheSchoolsUndismissedCheckInsOfTodayNewestFirst()
        Dim connectionString As String = NewDatabase()
        Dim photo As New IO.MemoryStream
        Using image As New Bitmap(4, 4)
            image.Save(photo, Imaging.ImageFormat.Png)
        End Using
        AddCheckIn(connectionString, "Ann Lee", 3)
        ' A checkedBy makes the source 1 (Child), and type 1 is a check-out. The photo is a real
        ' 4×4 PNG.
        AddCheckIn(connectionString, "Bob Lee", 1, type:=1, photo:=photo.ToArray(), checkedBy:="Cy Lee")
        ' Three bytes that are no image: the check on shown(2) expects such a photo to give no
        ' picture rather than a failure.
        Dim dismissedByOther As Integer = AddCheckIn(connectionString, "Dee Lee", 10, photo:={1, 2, 3})
        ' The INSERT has no column list, so each pair is check_in_id then user_id. Dee Lee is
        ' dismissed only by user 2 and stays listed for user 1; "Dismissed" is dismissed by user 1
        ' and is hidden.
        Execute(connectionString, "INSERT INTO dismissed_check_in VALUES (@p0, 2), (@p1, 1)", dismissedByOther, AddCheckIn(connectionString, "Dismissed", 5))
        AddCheckIn(connectionString, "Other School", 2, school:=2)
        Execute(connectionString, "UPDATE check_in SET check_in_date = CURRENT_DATE - 1 WHERE id = @p0", AddCheckIn(connectionString, "Yesterday", 0))

        Using form As FrmMain = OpenMonitor(connectionString, "1", "1")
            Dim shown As List(Of CheckInDetail) = Cards(form)
            ' Newest first by minutes: Bob 1 minute ago, Ann 3, Dee 10. The other school's
            ' check-in and yesterday's are left out.
            Assert.Equal({"Bob Lee", "Ann Lee", "Dee Lee"}, shown.Select(Function(c) c.lblCheckedIn.Text))
            Assert.False(form.Controls.OfType(Of WaitingForActivity).Single().Visible)
            ' Refresh paints each card now, so the caption handler has run before the caption's
            ' text and colours are checked.
            shown.ForEach(Sub(c) c.GroupControl1.Refresh())

            Dim child As CheckInDetail = shown(0)
            ' Minutes are floored, so the clock can move on a minute between adding and painting.
            ' For example, added at 10:05:59 with minutesAgo 1 gives minute 604; painted at
            ' 10:06:01, that reads 2m.
            Assert.Matches("^Checked Out [12]m ago$", child.GroupControl1.Text)
            Assert.Equal(Color.Tomato, child.GroupControl1.AppearanceCaption.BackColor)
            Assert.Equal("Room 4", child.lblWorkArea.Text)
            Assert.NotNull(child.picCheckedIn.Image)
            Assert.Equal("Cy Lee", child.lblCheckedBy.Text)
            Assert.True(child.lblCheckedBy.Visible AndAlso child.picCheckedBy.Visible)

            Dim self As CheckInDetail = shown(1)
            Assert.Matches("^Checked In [34]m ago$", self.GroupControl1.Text)
            Assert.Equal(Color.LimeGreen, self.GroupControl1.AppearanceCaption.BackColor)
            Assert.Null(self.picCheckedIn.Image)
            Assert.False(self.lblCheckedBy.Visible OrElse self.picCheckedBy.Visible)
            ' A self check-in hides the checked-by row and is 17 pixels shorter than a child's
            ' card.
            Assert.Equal(child.Height - 17, self.Height)
            Assert.Null(shown(2).picCheckedIn.Image)
        End Using
    End Sub

    <Fact>
    Public Sub RefreshesOnTheSettingsIntervalAndOnDoubleClick()
        Dim connectionString As String = NewDatabase()
        WriteSettings("RefreshSeconds=1")
        Using form As FrmMain = OpenMonitor(connectionString, "1", "1")
            ' RefreshSeconds=1 from the settings file becomes a 1000 ms interval.
            Assert.Equal(1000, form.DataRefreshTimer.Interval)
            Assert.True(form.Controls.OfType(Of WaitingForActivity).Single().Visible)

            AddCheckIn(connectionString, "Ann Lee", 0)
            PumpUntil(Function() Cards(form).Count = 1)
            Assert.Single(Cards(form))
            Assert.True(DBHelper.HasNew)

            Dim shown As CheckInDetail = Cards(form).Single()
            ' A double-click reloads the list: the old card is disposed, and with no new id HasNew
            ' turns False; Bob's check-in then makes it True again.
            CallProtected(form.XtraScrollableControl1, "OnDoubleClick", EventArgs.Empty)
            Assert.True(shown.IsDisposed)
            Assert.False(DBHelper.HasNew)
            AddCheckIn(connectionString, "Bob Lee", 0)
            CallProtected(form.XtraScrollableControl1, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal(2, Cards(form).Count)
            Assert.True(DBHelper.HasNew)
        End Using
    End Sub

    <Fact>
    Public Sub DismissTakesTheCardAwayForThisUserOnly()
        Dim connectionString As String = NewDatabase()
        AddCheckIn(connectionString, "Ann Lee", 2)
        AddCheckIn(connectionString, "Bob Lee", 1)
        Using form As FrmMain = OpenMonitor(connectionString, "1", "1")
            ' The first card is Bob, the newest.
            Cards(form)(0).btnDismiss.PerformClick()
            Assert.Equal({"Ann Lee"}, Cards(form).Select(Function(c) c.lblCheckedIn.Text))
            CallProtected(form.XtraScrollableControl1, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal({"Ann Lee"}, Cards(form).Select(Function(c) c.lblCheckedIn.Text))
        End Using
        SettingsHelper.Userid = 2
        ' Another user id, in this same process, still gets both check-ins, because a dismissal is
        ' stored per user.
        Assert.Equal(2, DBHelper.GetCheckins().Count)
    End Sub

    <Fact>
    Public Sub PageAndArrowKeysScrollTheList()
        Dim connectionString As String = NewDatabase()
        For n As Integer = 1 To 8
            AddCheckIn(connectionString, "Person " & n, n)
        Next
        Using form As FrmMain = OpenMonitor(connectionString, "1", "1")
            Dim scroll As VScrollProperties = form.XtraScrollableControl1.VerticalScroll
            CallProtected(form, "OnKeyDown", New KeyEventArgs(Keys.PageDown))
            ' PageDown on the window scrolls by one LargeChange, and Up on a card takes one
            ' SmallChange back off it.
            Assert.Equal(scroll.LargeChange, scroll.Value)
            CallProtected(Cards(form)(0), "ProcessDialogKey", Keys.Up)
            Assert.Equal(scroll.LargeChange - scroll.SmallChange, scroll.Value)
        End Using
    End Sub

    <Fact>
    Public Sub F1OpensTheStoredHelpPage()
        Dim connectionString As String = NewDatabase()
        Execute(connectionString, "UPDATE app_info SET help_url = 'https://help.test/monitor'")
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim opened As String = IO.Path.Combine(folder, "opened")
        IO.Directory.CreateDirectory(folder)
        ' A fake xdg-open, put first on PATH, writes its first argument to the file.
        ' LaunchHelpLink quotes the address, so $1 is the whole address, and Trim drops echo's
        ' newline.
        IO.File.WriteAllText(IO.Path.Combine(folder, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & opened & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(folder, "xdg-open")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", folder & ":" & Environment.GetEnvironmentVariable("PATH"))
        Using form As FrmMain = OpenMonitor(connectionString, "1", "1")
            CallProtected(form, "OnKeyDown", New KeyEventArgs(Keys.F1))
            PumpUntil(Function() IO.File.Exists(opened) AndAlso IO.File.ReadAllText(opened) <> "")
            Assert.Equal("https://help.test/monitor", IO.File.ReadAllText(opened).Trim())
        End Using
    End Sub

    <Fact>
    Public Sub KeepsTheWindowsPlaceWhereAScreenShowsIt()
        Dim connectionString As String = NewDatabase()
        WriteSettings("Bounds=40, 50, 300, 600")
        Dim form As FrmMain = OpenMonitor(connectionString, "1", "1")
        Assert.Equal(New Rectangle(40, 50, 300, 600), form.DesktopBounds)
        form.DesktopBounds = New Rectangle(60, 70, 310, 620)
        ' Closing the window saves its bounds, and the next window opens in them.
        form.Close()
        form = OpenMonitor(connectionString, "1", "1")
        Assert.Equal(New Rectangle(60, 70, 310, 620), form.DesktopBounds)
        form.Close()

        WriteSettings("Bounds=5000, 5000, 300, 600")
        form = OpenMonitor(connectionString, "1", "1")
        Assert.Equal(New Size(300, 600), form.Size)
        ' Saved bounds that lie off the screen keep their size, but the window is moved into the
        ' primary screen's working area.
        Assert.True(Screen.PrimaryScreen.WorkingArea.Contains(form.DesktopBounds))
        form.Close()
    End Sub

    <Fact>
    Public Sub LockMessagesHideTheWindowsBehindALockScreenAndBringThemBack()
        Using form As FrmMain = OpenMonitor(NewDatabase(), "1", "1"), other As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(30, 40)}
            other.Show()
            Dim send = Sub(code As Integer) CallProtected(form, "WndProc", Message.Create(form.Handle, code, IntPtr.Zero, IntPtr.Zero))
            Dim lockScreens As Integer, covered As Boolean, hidden As Boolean
            ' Each send calls the window procedure directly, as the host's window messages would
            ' arrive.
            send(&H8750)
            ' Runs in the lock screen's message loop, as the host's next messages would.
            form.BeginInvoke(Sub()
                                 Try
                                     send(&H8250)
                                     ' This runs after the first 8250 message, so sending it again
                                     ' and still finding exactly one lock screen shows that a
                                     ' repeat does not open another.
                                     Dim shown As List(Of LockScreenHelper.LockSplash) = Application.OpenForms.OfType(Of LockScreenHelper.LockSplash).ToList()
                                     lockScreens = shown.Count
                                     covered = shown.All(Function(lockScreen) lockScreen.Visible AndAlso lockScreen.Bounds.Contains(form.Bounds))
                                     ' The other form counts as hidden once it lies wholly outside
                                     ' the primary screen.
                                     hidden = Not Screen.PrimaryScreen.Bounds.IntersectsWith(other.Bounds)
                                 Finally
                                     send(&H8750)
                                 End Try
                             End Sub)
            ' Values are stored in the delegate and checked only after this send returns.
            send(&H8250)
            Assert.Equal(1, lockScreens)
            Assert.True(covered AndAlso hidden)
            Assert.Empty(Application.OpenForms.OfType(Of LockScreenHelper.LockSplash))
            ' Once the lock ends, the lock screen is gone and the other form is back at the place
            ' it had before.
            Assert.Equal(New Point(30, 40), other.Location)
        End Using
    End Sub
End Class
