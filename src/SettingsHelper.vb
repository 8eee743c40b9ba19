''' <summary>
''' The ids the host passes, and the user's settings: kept as Name=Value lines in settings.txt under
''' the user's application-data folder, where a user can also edit them by hand.
''' </summary>
Module SettingsHelper
    Public Userid As Integer
    Public SchoolId As Integer

    ''' <summary>The window's last normal bounds; Rectangle.Empty where none is saved.</summary>
    Public Bounds As Rectangle = Rectangle.Empty
    Public RefreshSeconds As Integer = 30

    Private ReadOnly Property SettingsFile As String
        Get
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CheckInMonitor", "settings.txt")
        End Get
    End Property

    Public Sub InitializeSettings()
        If Not IO.File.Exists(SettingsFile) Then Return
        For Each line As String In IO.File.ReadAllLines(SettingsFile)
            Dim setting As String() = line.Split("="c)
            Select Case setting(0).Trim
                Case "Bounds"
                    Bounds = CType(New RectangleConverter().ConvertFromInvariantString(setting(1)), Rectangle)
                Case "RefreshSeconds"
                    RefreshSeconds = Integer.Parse(setting(1))
            End Select
        Next
    End Sub

    Public Sub SaveSettings()
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(SettingsFile))
        IO.File.WriteAllLines(SettingsFile, {
            "Bounds=" & New RectangleConverter().ConvertToInvariantString(Bounds),
            "RefreshSeconds=" & RefreshSeconds})
    End Sub
End Module
