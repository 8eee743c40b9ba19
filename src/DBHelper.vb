''' <summary>
''' The program's database layer, on the host's PostgreSQL database (Schema.sql holds the tables it
''' reads): the schema version, the help page, this school's check-ins of today and their dismissal.
''' </summary>
Module DBHelper
    Private _connectionString As String = Nothing
    Private _checkIns As New List(Of CheckIn)

    ''' <summary>True after a GetCheckins that returned a check-in the call before did not have.</summary>
    Public HasNew As Boolean

    ''' <summary>
    ''' Keeps only a value that parses as a PostgreSQL connection string, an empty one included, and
    ''' reads back Nothing after any other.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return _connectionString
        End Get
        Set(value As String)
            Try
                _connectionString = New NpgsqlConnectionStringBuilder(value).ConnectionString
            Catch
                _connectionString = Nothing
            End Try
        End Set
    End Property

    Private Function Open() As NpgsqlConnection
        Dim connection As New NpgsqlConnection(ConnectionString)
        connection.Open()
        Return connection
    End Function

    ''' <summary>The schema version the database holds; Nothing where there is none or it can't be read.</summary>
    Public Function RetrieveDatabaseVersion() As Version
        Try
            Using connection As NpgsqlConnection = Open(), command As New NpgsqlCommand("SELECT version FROM app_info", connection)
                Return New Version(CStr(command.ExecuteScalar()))
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The check-ins of today at SettingsHelper.SchoolId that SettingsHelper.Userid has not dismissed,
    ''' newest first. Dismiss takes a check-in out of the list this returns.
    ''' </summary>
    Public Function GetCheckins() As IList(Of CheckIn)
        Dim checkIns As New List(Of CheckIn)
        Using connection As NpgsqlConnection = Open(), command As New NpgsqlCommand(
            "SELECT c.id, p.full_name, p.photo, b.full_name, b.photo, w.name, c.check_in_date, c.check_in_minutes,
                    c.check_in_type, c.check_in_source
             FROM check_in c
             JOIN person p ON p.id = c.person_id
             LEFT JOIN person b ON b.id = c.checked_in_by_id
             LEFT JOIN work_area w ON w.id = c.work_area_id
             WHERE c.school_id = @school AND c.check_in_date = CURRENT_DATE
               AND NOT EXISTS (SELECT 1 FROM dismissed_check_in d WHERE d.check_in_id = c.id AND d.user_id = @user)
             ORDER BY c.check_in_minutes DESC, c.id DESC", connection)
            command.Parameters.AddWithValue("school", SettingsHelper.SchoolId)
            command.Parameters.AddWithValue("user", SettingsHelper.Userid)
            Using reader As NpgsqlDataReader = command.ExecuteReader()
                While reader.Read()
                    checkIns.Add(New CheckIn With {
                        .Id = reader.GetInt32(0),
                        .CheckedIn = ReadPerson(reader, 1),
                        .CheckedInBy = ReadPerson(reader, 3),
                        .WorkAreaName = TryCast(reader(5), String),
                        .CheckInDate = reader.GetDateTime(6),
                        .CheckInMinutes = reader.GetInt32(7),
                        .CheckInType = CType(reader.GetInt32(8), CheckInType),
                        .CheckInSource = CType(reader.GetInt32(9), CheckInSource)})
                End While
            End Using
        End Using

        HasNew = checkIns.Any(Function(c) Not _checkIns.Any(Function(p) p.Id = c.Id))
        _checkIns = checkIns
        Return checkIns
    End Function

    ''' <summary>A person from their name's column and the photo's column after it; Nothing for no one.</summary>
    Private Function ReadPerson(reader As NpgsqlDataReader, column As Integer) As Person
        If reader.IsDBNull(column) Then Return Nothing
        Return New Person With {.FullName = reader.GetString(column), .PhotoData = TryCast(reader(column + 1), Byte())}
    End Function

    ''' <summary>Records that this user dismissed the check-in and takes it out of the list.</summary>
    Public Sub Dismiss(checkIn As CheckIn)
        Using connection As NpgsqlConnection = Open(), command As New NpgsqlCommand(
            "INSERT INTO dismissed_check_in (check_in_id, user_id) VALUES (@checkIn, @user) ON CONFLICT DO NOTHING", connection)
            command.Parameters.AddWithValue("checkIn", checkIn.Id)
            command.Parameters.AddWithValue("user", SettingsHelper.Userid)
            command.ExecuteNonQuery()
        End Using
        _checkIns.Remove(checkIn)
    End Sub

    ''' <summary>
    ''' Opens the help page, whose address the database keeps, in the user's browser. Mono's shell execute
    ''' does not hand an address on to the desktop's opener, so on Unix xdg-open gets it.
    ''' </summary>
    Public Sub LaunchHelpLink()
        Using connection As NpgsqlConnection = Open(), command As New NpgsqlCommand("SELECT help_url FROM app_info", connection)
            Dim address As String = CStr(command.ExecuteScalar())
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Process.Start("xdg-open", """" & address & """")
            Else
                Process.Start(address)
            End If
        End Using
    End Sub
End Module
