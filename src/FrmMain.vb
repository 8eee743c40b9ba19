' Main window that lists check-ins from the database and lets the user dismiss them. The
' constructor loads saved window settings and validates the command-line arguments, recording any
' failure in _closeOnError, which FrmMain_Load turns into a message before closing. LoadCheckIns
' rebuilds one CheckInDetail row per check-in; it runs on the refresh timer, on double-click and
' after a dismiss. Window bounds are tracked while the form is in the normal state and saved on
' close. Two custom window messages move the other open forms away behind a modal LockSplash and
' later restore them.
Imports DevExpress.XtraEditors
Imports LockScreenHelper

''' <summary>
''' Carries the check-in a CheckInDetail row asks to dismiss; the parameterless constructor leaves
''' CheckIn as Nothing, which btnDismiss_Click ignores.
''' </summary>
Class DismissCheckInEventArgs : Inherits EventArgs
    Private _checkIn As CheckIn = Nothing

    Public ReadOnly Property CheckIn() As CheckIn
        Get
            Return _checkIn
        End Get
    End Property

    Public Sub New()
        'do nothing...
    End Sub

    Public Sub New(ByVal checkIn As CheckIn)
        MyClass.New()
        _checkIn = checkIn
    End Sub
End Class

Public Class FrmMain
    ''' <summary>
    ''' Field order must match the Win32 structure that FlashWindowEx reads, because it is passed by
    ''' reference to unmanaged code.
    ''' </summary>
    Private Structure FLASHWINFO
        Public cbSize As Integer
        Public hwnd As IntPtr
        Public dwFlags As Integer
        Public uCount As Integer
        Public dwTimeout As Integer
    End Structure

    <Runtime.InteropServices.DllImport("user32.dll", CharSet:=Runtime.InteropServices.CharSet.Auto, ExactSpelling:=True)>
    Public Shared Function GetForegroundWindow() As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("user32.dll", CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function FlashWindowEx(ByRef pfwi As FLASHWINFO) As Integer
    End Function

#Region " Display-Related Members "
    Private _windowInitialized As Boolean = False
    Private _formSettingsLoaded As Boolean = False
    Private _windowBounds As Drawing.Rectangle = Drawing.Rectangle.Empty
#End Region

    Private Const FLASHW_STOP As Integer = 0 'Stop flashing. The system restores the window to its original state.
    Private Const FLASHW_CAPTION As Integer = &H1 'Flash the window caption.
    Private Const FLASHW_TRAY As Integer = &H2 'Flash the taskbar button.
    Private Const FLASHW_ALL As Integer = &H3 'Flash both the window caption and taskbar button.
    Private Const FLASHW_TIMER As Integer = &H4 'Flash continuously, until the FLASHW_STOP flag is set.
    Private Const FLASHW_TIMERNOFG As Integer = &HC ' Flash continuously until the window comes to the foreground.

    ''' <summary>
    ''' Last list read from the database; a refresh-only reload reuses it without querying again.
    ''' </summary>
    Private _checkIns As IList(Of CheckIn) = Nothing
    ''' <summary>
    ''' 0 means startup succeeded; 1 means no arguments, 2 a missing connection string, 3 a bad user
    ''' ID, 4 a bad school ID, and 5 a database version that is not newer than _minVersion.
    ''' </summary>
    Private _closeOnError As Integer
    Private _minVersion As New Version("10.2.4611")
    Private _dbVersion As Version
    Private _waitMessage As New WaitingForActivity
    Private isLocked As Boolean
    Private maxSize As New Drawing.Size
    Private lockScreen As LockSplash = Nothing
    Private _formLoop As FormIterate

    ''' <summary>
    ''' Adding WS_EX_COMPOSITED double-buffers the form and its child controls, which reduces
    ''' flicker while rows are torn down and rebuilt.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or &H2000000 'WS_EX_COMPOSITED
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' If the foreground check throws, the form is treated as active, so RefreshView does not flash
    ''' it.
    ''' </summary>
    Friend ReadOnly Property IsActive As Boolean
        Get
            Try
                Return GetForegroundWindow() = Handle
            Catch
                Return True
            End Try
        End Get
    End Property

    ''' <summary>
    ''' ApplyUserSettings runs before argument checks, so saved bounds and the timer interval are
    ''' applied even when startup later fails.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Check Settings
        ApplyUserSettings()

        'Initialize the database connection
        Dim args As String() = Environment.GetCommandLineArgs
        If args Is Nothing OrElse args.Length = 1 Then
            _closeOnError = 1
        Else
            For n As Integer = 0 To args.Length - 1
                DBHelper.ConnectionString = args(n)
                If DBHelper.ConnectionString IsNot Nothing Then
                    Exit For
                End If
            Next n

            ' The user ID is read from the second-to-last argument and the school ID from the
            ' last, so both must follow the connection string.
            If DBHelper.ConnectionString Is Nothing OrElse DBHelper.ConnectionString.Trim.Length = 0 Then
                _closeOnError = 2
                Return
            End If

            'Check for valid User ID
            If Integer.TryParse(args(args.Length - 2), SettingsHelper.Userid) = False Then
                _closeOnError = 3
                Return
            End If

            'Check for valid School ID
            If Integer.TryParse(args(args.Length - 1), SettingsHelper.SchoolId) = False Then
                _closeOnError = 4
                Return
            End If

            _dbVersion = DBHelper.RetrieveDatabaseVersion
            ' A version equal to _minVersion also fails, so the database must be strictly newer.
            If _dbVersion Is Nothing OrElse _dbVersion <= _minVersion Then
                _closeOnError = 5
            End If
        End If
    End Sub

    Private Sub FrmMain_GotFocus(sender As Object, e As EventArgs) Handles MyBase.GotFocus
        FlashIcon(Handle, FLASHW_STOP)
    End Sub

    Private Sub FrmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        'Catch Help Request
        If e.KeyCode = Keys.F1 Then
            DBHelper.LaunchHelpLink()
        End If
    End Sub

    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Error code 1 has no Case of its own, so it falls to Case Else and shows the launch
        ' message.
        If _closeOnError > 0 Then
            ' GetSettings started the refresh timer; a failed start must not query behind its message.
            DataRefreshTimer.Enabled = False
            Select Case _closeOnError
                Case 2
                    MessageBox.Show(Me, "Invalid Connection String.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 3
                    MessageBox.Show(Me, "Invalid User ID.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 4
                    MessageBox.Show(Me, "Invalid School ID.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 5
                    MessageBox.Show(Me, $"Invalid database version: {If(_dbVersion Is Nothing, "", _dbVersion.ToString)}{System.Environment.NewLine}Database must be greater than: {_minVersion.ToString}",
                                    "Error",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                Case Else
                    MessageBox.Show(Me, "This program is intended to be launched from Zalnevel.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Select

            Me.Close()
            Return
        End If

        ' Centers the waiting message horizontally, 50 pixels from the top, shifted 20 pixels
        ' left.
        _waitMessage.Top = 50
        _waitMessage.Left = (Me.Width / 2) - (_waitMessage.Width / 2) - 20
        Me.Controls.Add(_waitMessage)
        _waitMessage.BringToFront()

        LoadCheckIns()
        DataRefreshTimer.Enabled = True
    End Sub

    Private Sub Form_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        'Setting scrollbars every timer interval seems to correct the wrong-sized bug
        ResizeScrollbars()
        TrackWindowState()
    End Sub

    Private Sub Form_OnMove(sender As Object, e As System.EventArgs) _
          Handles Me.Move
        TrackWindowState()
    End Sub

    ''' <summary>
    ''' Runs on every close, including the error path, so _windowBounds is persisted even when no
    ''' check-ins were shown.
    ''' </summary>
    Protected Overridable Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
       Handles Me.FormClosing

        'End of the road. Save dimensions.
        SettingsHelper.Bounds = _windowBounds
        SettingsHelper.SaveSettings()
    End Sub

    Private Sub XtraScrollableControl1_DoubleClick(sender As Object, e As EventArgs) Handles XtraScrollableControl1.DoubleClick
        LoadCheckIns()
    End Sub

    ''' <summary>
    ''' Also attached to each row's KeyDown, so arrow and page keys scroll the list whichever row
    ''' has focus. KeyData includes modifier keys, so Shift+Down matches no Case and is left
    ''' unhandled. For example, with Value 100, LargeChange 50 and Maximum 120, PageDown sets Value
    ''' to 120.
    ''' </summary>
    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
         Handles Me.KeyDown, XtraScrollableControl1.KeyDown
        Dim target As Integer = XtraScrollableControl1.VerticalScroll.Value

        Select Case e.KeyData
            Case Keys.PageDown, Keys.Next
                target = Math.Min(XtraScrollableControl1.VerticalScroll.Value + XtraScrollableControl1.VerticalScroll.LargeChange, XtraScrollableControl1.VerticalScroll.Maximum)
            Case Keys.Down, Keys.Right
                target = Math.Min(XtraScrollableControl1.VerticalScroll.Value + XtraScrollableControl1.VerticalScroll.SmallChange, XtraScrollableControl1.VerticalScroll.Maximum)
            Case Keys.PageUp, Keys.Prior
                target = Math.Max(XtraScrollableControl1.VerticalScroll.Value - XtraScrollableControl1.VerticalScroll.LargeChange, 0)
            Case Keys.Up, Keys.Left
                target = Math.Max(XtraScrollableControl1.VerticalScroll.Value - XtraScrollableControl1.VerticalScroll.SmallChange, 0)
            Case Else
                Return
        End Select

        XtraScrollableControl1.VerticalScroll.Value = target
        e.Handled = True

    End Sub
    Private Sub DataRefreshTimer_Tick(sender As Object, e As EventArgs) Handles DataRefreshTimer.Tick
        LoadCheckIns()
    End Sub

    ''' <summary>
    ''' After the database dismiss, the rows are rebuilt from the cached list rather than by
    ''' querying again.
    ''' </summary>
    Private Sub btnDismiss_Click(sender As Object, e As DismissCheckInEventArgs)
        If e.CheckIn IsNot Nothing Then
            DBHelper.Dismiss(e.CheckIn)
            LoadCheckIns(True)
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer during the rebuild so a tick cannot re-enter. The Finally block restarts it
    ''' and restores the cursor even if the query or layout throws.
    ''' </summary>
    Private Sub LoadCheckIns(Optional ByVal refreshOnly As Boolean = False)
        Dim rowTop As Integer = 0
        Try
            UseWaitCursor = True
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            DataRefreshTimer.Enabled = False

            If Not refreshOnly Then
                _checkIns = DBHelper.GetCheckins
            End If

            SuspendLayout()
            ' The old rows are disposed, which takes them out of the list, so their window handles are freed.
            XtraScrollableControl1.Controls.OfType(Of Control).ToList.ForEach(Sub(row) row.Dispose())
            XtraScrollableControl1.Controls.Clear()
            XtraScrollableControl1.VerticalScroll.Enabled = False

            If _checkIns IsNot Nothing AndAlso _checkIns.Count > 0 Then
                XtraScrollableControl1.VerticalScroll.Enabled = True
                For Each ci As CheckIn In _checkIns
                    ' Check-ins with no CheckedIn value get no row. Rows are stacked with a
                    ' 1-pixel gap; for example, rows 40 pixels high get tops of 0, 41 and 82.
                    If ci.CheckedIn IsNot Nothing Then
                        Dim cid As New CheckInDetail(ci)

                        cid.Top = rowTop
                        ' Leaves room for the vertical scrollbar so rows are not covered by it.
                        cid.Width = XtraScrollableControl1.Width - SystemInformation.VerticalScrollBarWidth
                        cid.TabStop = False
                        rowTop += cid.Height + 1

                        AddHandler cid.Dismiss, AddressOf btnDismiss_Click
                        AddHandler cid.KeyDown, AddressOf Form_KeyDown
                        XtraScrollableControl1.Controls.Add(cid)

                    End If
                Next ci
            End If
            ResumeLayout()

            'Setting scrollbars every timer interval seems to correct the wrong-sized bug
            ResizeScrollbars()
            RefreshView()
        Finally
            UseWaitCursor = False
            Cursor = System.Windows.Forms.Cursors.Default
            DataRefreshTimer.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Puts focus on the first row so keys reach the list. The taskbar button flashes until the
    ''' window comes to the foreground, but only when DBHelper reports new entries and this window
    ''' is not already in front. An empty list shows the waiting message instead and stops any
    ''' flashing.
    ''' </summary>
    Private Sub RefreshView()

        If _checkIns IsNot Nothing AndAlso _checkIns.Count > 0 Then
            _waitMessage.Visible = False
            XtraScrollableControl1.SelectNextControl(XtraScrollableControl1, True, False, True, True)
            If DBHelper.HasNew AndAlso Not IsActive Then
                FlashIcon(Handle, FLASHW_TRAY Or FLASHW_TIMERNOFG)
            End If
        Else
            _waitMessage.Visible = True
            FlashIcon(Handle, FLASHW_STOP)
        End If
    End Sub
    ''' <summary>
    ''' The minimum scroll size is reset to the control's own height, and the scrollbar is enabled
    ''' only when the scroll range is larger than the visible height.
    ''' </summary>
    Private Sub ResizeScrollbars()
        XtraScrollableControl1.VerticalScroll.Enabled = False
        XtraScrollableControl1.AutoScrollMinSize = New System.Drawing.Size(0, XtraScrollableControl1.Height)

        If XtraScrollableControl1.VerticalScroll.Maximum > XtraScrollableControl1.Height Then
            XtraScrollableControl1.VerticalScroll.Enabled = True
        End If
    End Sub

#Region "Settings and Saving State"

    ''' <summary>
    ''' The _formSettingsLoaded flag makes this run only once. The Finally block marks settings as
    ''' loaded and starts the timer even if InitializeSettings throws. The interval is given in
    ''' seconds, so 30 becomes 30000 ms.
    ''' </summary>
    Protected Sub GetSettings()
        If Not _formSettingsLoaded Then
            Try
                SettingsHelper.InitializeSettings()

                ' Rectangle.Empty means no saved bounds, and _windowBounds then stays empty.
                If SettingsHelper.Bounds <> Rectangle.Empty Then
                    _windowBounds = SettingsHelper.Bounds
                End If

                DataRefreshTimer.Interval = SettingsHelper.RefreshSeconds * 1000

            Finally
                _formSettingsLoaded = True
                DataRefreshTimer.Enabled = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Saved bounds that intersect the working area of any screen are restored exactly. Otherwise
    ''' only their size is kept and the window opens centered, so a window saved on a screen that is
    ''' now disconnected still appears on screen.
    ''' </summary>
    Protected Overridable Sub ApplyUserSettings()
        GetSettings()
        WindowState = FormWindowState.Normal
        StartPosition = FormStartPosition.CenterScreen

        Try
            If _windowBounds <> Rectangle.Empty AndAlso IsVisibleOnAnyScreen(_windowBounds) Then
                StartPosition = FormStartPosition.Manual
                DesktopBounds = _windowBounds
            ElseIf _windowBounds <> Rectangle.Empty Then
                Size = _windowBounds.Size
            End If
        Catch
            'do nothing...
        End Try

        ' Set last, so Resize and Move events raised while bounds are applied above are not
        ' recorded by TrackWindowState.
        _windowInitialized = True
    End Sub

    ''' <summary>
    ''' Only normal-state bounds are kept, so closing while maximized or minimized saves the last
    ''' normal size and position.
    ''' </summary>
    Protected Overridable Sub TrackWindowState()
        If _windowInitialized AndAlso Me.WindowState = FormWindowState.Normal Then
            _windowBounds = DesktopBounds
        End If
    End Sub

    Protected Overridable Function IsVisibleOnAnyScreen(ByVal rect As Drawing.Rectangle) As Boolean
        For Each currentScreen As Screen In Screen.AllScreens
            If currentScreen.WorkingArea.IntersectsWith(rect) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Any exception from the native call is swallowed, so a failure to flash never interrupts a
    ''' refresh.
    ''' </summary>
    Private Sub FlashIcon(Handle As IntPtr, Flags As Integer)
        Try
            'Make a FLASHWINFO to use with FlashWindowEx
            Dim fInfo As New FLASHWINFO
            fInfo.cbSize = Runtime.InteropServices.Marshal.SizeOf(fInfo)
            fInfo.hwnd = Handle
            fInfo.dwFlags = Flags
            FlashWindowEx(fInfo)
        Catch
        End Try
    End Sub
#End Region

#Region "Hide/Show Lockscreen"

    ''' <summary>
    ''' Both custom messages are consumed here and are not passed to the base WndProc.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const HideLaserCircle As Long = &H8250
        Const ShowLaserCircle As Long = &H8750

        If m.Msg = HideLaserCircle Then   'Hide all forms
            ' Created once and reused, so the restore call acts on the same instance that recorded
            ' the form positions.
            If _formLoop Is Nothing Then
                _formLoop = New FormIterate(Name)
            End If
            maxSize = _formLoop.RepositionOpenForms
            ' ShowDialog runs a nested message loop inside this handler, which is how the show
            ' message can still arrive and close the splash.
            Invoke(New MethodInvoker(AddressOf LockExtra))
        ElseIf m.Msg = ShowLaserCircle Then   'show all forms
            If lockScreen IsNot Nothing Then
                lockScreen.Close()
                lockScreen.Dispose()
                lockScreen = Nothing
                isLocked = False
            End If
            ' Does nothing if a hide message was never received.
            _formLoop?.RestoreOpenFormPositions()
        Else
            MyBase.WndProc(m)
        End If

    End Sub
    ''' <summary>
    ''' The isLocked flag stops a repeated hide message from opening a second splash; it is cleared
    ''' only when the show message closes the splash. The splash receives the size returned by
    ''' RepositionOpenForms.
    ''' </summary>
    Private Sub LockExtra()
        If Not isLocked Then
            isLocked = True
            lockScreen = New LockSplash(Me, maxSize)
            lockScreen.ShowDialog(Me)
        End If
    End Sub
#End Region


End Class
