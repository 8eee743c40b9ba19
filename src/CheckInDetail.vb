Friend Class CheckInDetail
    Inherits UserControl
    Public Event Dismiss(sender As Object, e As DismissCheckInEventArgs)
    Public Shadows Event KeyDown(sender As Object, e As KeyEventArgs)

#Region "Member Variables"
    Private _checkIn As CheckIn = Nothing
#End Region

#Region "Constructors and Init"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The check-in and its checked-in person must be set, because setup reads them straight away.
    ''' </summary>
    Public Sub New(checkIn As CheckIn)
        Me.New()

        _checkIn = checkIn

        SetupControls()
    End Sub

    Private Sub SetupControls()
        'Show the checked in name and the photo
        lblCheckedIn.Text = _checkIn.CheckedIn.FullName
        lblWorkArea.Text = _checkIn.WorkAreaName
        picCheckedIn.Image = ImageFromBytes(_checkIn.CheckedIn.PhotoData)

        GroupControl1.Text = GetCaption()

        If _checkIn.CheckInSource = CheckInSource.Child Then
            'Show the checked in by name and photo
            lblCheckedBy.Text = _checkIn.CheckedInBy.FullName
            picCheckedBy.Image = ImageFromBytes(_checkIn.CheckedInBy.PhotoData)
        Else
            'Hide the checked in by Label and Pic so we don't show the wrong information
            lblCheckedBy.Visible = False
            picCheckedBy.Visible = False
            LabelControl1.Visible = False

            Me.Height = Me.Height - 17
        End If
    End Sub

#End Region

    Private Function GetCaption() As String
        Dim caption As String = String.Empty
        ' The check-in moment is the date plus the minutes offset. The header painting works it
        ' out the same way, so keep the two in step.
        Dim timeIn As DateTime = _checkIn.CheckInDate.AddMinutes(_checkIn.CheckInMinutes)

        Select Case _checkIn.CheckInType
            Case CheckInType.CheckIn
                caption = "In"
            Case Else
                caption = "Out"
        End Select

        Dim minutesAgo As String = ""
        ' Floored whole minutes, e.g. 90 seconds ago gives 1, so "Checked In 1m ago". Under a
        ' minute, or a time in the future, leaves out the "ago" part.
        Dim minutes As Integer = CInt(Math.Floor(DateTime.Now.Subtract(timeIn).TotalMinutes))
        If minutes > 0 Then minutesAgo = " " & minutes.ToString & "m ago"

        caption = "Checked " & caption & minutesAgo

        Return caption
    End Function

#Region "Control Events"

    Private Function ImageFromBytes(bytes As Byte()) As Image
        Dim image As Image = Nothing

        Try
            ' Needs at least two bytes, so null, empty and one-byte arrays all leave the picture
            ' empty and it shows its "No Photo" text.
            If bytes IsNot Nothing AndAlso bytes.GetUpperBound(0) > 0 Then
                image = Image.FromStream(New System.IO.MemoryStream(bytes))
            End If
        Catch ex As Exception
            ' Photo data that cannot be decoded is also shown as no photo instead of failing the
            ' card.
            image = Nothing
        End Try

        Return image
    End Function

    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        If (keyData = Keys.Down Or keyData = Keys.Up Or keyData = Keys.Left Or keyData = Keys.Right) Then
            ' Create Your KeyEventArg  
            Dim k As New KeyEventArgs(keyData)
            ' Raise down arrow key and If done then donot process  
            RaiseEvent KeyDown(Me, k)

            If (k.Handled) Then
                Return True
            End If
        End If

        Return MyBase.IsInputKey(keyData)
    End Function
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Arrow keys go to KeyDown so the container can move between cards. A handled key stops
        ' here.
        If (keyData = Keys.Down Or keyData = Keys.Up Or keyData = Keys.Left Or keyData = Keys.Right) Then
            ' Create Your KeyEventArg  
            Dim k As New KeyEventArgs(keyData)
            ' Raise down arrow key and If done then donot process  
            RaiseEvent KeyDown(Me, k)

            If (k.Handled) Then
                Return True
            End If
        End If

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub GroupControl1_CustomDrawCaption(sender As Object, e As DevExpress.XtraEditors.GroupCaptionCustomDrawEventArgs) Handles GroupControl1.CustomDrawCaption
        ' The parameterless constructor leaves no check-in, and then the header is drawn as the
        ' default.
        If _checkIn IsNot Nothing Then
            Dim r As Rectangle = e.CaptionBounds
            Dim timeIn As DateTime = _checkIn.CheckInDate.AddMinutes(_checkIn.CheckInMinutes)

            Select Case _checkIn.CheckInType
                Case CheckInType.CheckIn
                    e.Info.AppearanceCaption.BackColor = Color.LimeGreen
                    e.Info.AppearanceCaption.BackColor2 = Color.DarkGreen
                Case Else
                    e.Info.AppearanceCaption.BackColor = Color.Tomato
                    e.Info.AppearanceCaption.BackColor2 = Color.DarkRed
            End Select
            r.Inflate(-2, -4)

            'Push the indicator to the left so we dont write on the dismiss button
            r.Offset(New Point(CInt(btnDismiss.Left - 4 - e.Graphics.MeasureString(timeIn.ToString("hh:mm tt"), e.Info.AppearanceCaption.Font).Width), 0))
            ' This must use the same format that was measured above, or the time can run into the
            ' dismiss button.
            e.Info.AppearanceCaption.DrawString(e.Cache, timeIn.ToString("hh:mm tt"), r)

            'Repaint the dismiss button - in case it wasn't dirty
            btnDismiss.Invalidate()
        End If
    End Sub

    Private Sub btnDismiss_Click(sender As Object, e As EventArgs) Handles btnDismiss.Click
        ' The check-in is passed along so the handler knows which card was dismissed.
        RaiseEvent Dismiss(Me, New DismissCheckInEventArgs(_checkIn))
    End Sub

    Private Sub btnDismiss_MouseLeave(sender As Object, e As EventArgs) Handles btnDismiss.MouseLeave
        btnDismiss.ImageIndex = 0
    End Sub

    Private Sub btnDismiss_MouseMove(sender As Object, e As MouseEventArgs) Handles btnDismiss.MouseMove
        btnDismiss.ImageIndex = 1
    End Sub

#End Region

    Private Sub CheckInDetail_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        'Set focus on this controls first control - because when a user navigates away -  before we get focus the first control highlights wtih a selected color
        'when we get focus we will set focus on child
        picCheckedIn.Focus()
    End Sub

    Private Sub picCheckedBy_GotFocus(sender As Object, e As EventArgs) Handles picCheckedBy.GotFocus, picCheckedIn.GotFocus
        ' The pictures pass focus on to the group, so focus on this card ends on the group.
        GroupControl1.Focus()
    End Sub

End Class
