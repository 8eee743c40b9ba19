' What the tests share: a fresh database from src/Schema.sql on the server that tests/run starts, and the
' host's part: the command line it starts the program with, and the keys and window messages it sends.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Harness
    Public ReadOnly SourceFolder As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src"))

    ' Under Mono, Environment.GetCommandLineArgs reads the runtime's main arguments, which this sets.
    <Runtime.InteropServices.DllImport("__Internal")>
    Private Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
    End Function

    Public Function NewDatabase() As String
        Dim server As String = Environment.GetEnvironmentVariable("CHECKIN_TEST_SERVER")
        Dim name As String = "t" & Guid.NewGuid().ToString("N")
        Execute(server & ";Database=postgres", "CREATE DATABASE " & name)
        Dim connectionString As String = server & ";Database=" & name
        Execute(connectionString, IO.File.ReadAllText(IO.Path.Combine(SourceFolder, "Schema.sql")))
        Return connectionString
    End Function

    Public Function Execute(connectionString As String, sql As String, ParamArray values As Object()) As Object
        Using connection As New NpgsqlConnection(connectionString), command As New NpgsqlCommand(sql, connection)
            connection.Open()
            For n As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & n, values(n))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Adds a check-in of today, minutesAgo before now, with a new person and work area; one with a
    ''' checkedBy is a child's.
    ''' </summary>
    Public Function AddCheckIn(connectionString As String, name As String, minutesAgo As Integer, Optional school As Integer = 1,
                               Optional type As Integer = 0, Optional photo As Byte() = Nothing, Optional checkedBy As String = Nothing) As Integer
        Const AddPerson As String = "INSERT INTO person (full_name, photo) VALUES (@p0, @p1) RETURNING id"
        Return CInt(Execute(connectionString,
            "INSERT INTO check_in (school_id, person_id, checked_in_by_id, work_area_id, check_in_minutes, check_in_type, check_in_source)
             VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6) RETURNING id",
            school, Execute(connectionString, AddPerson, name, If(CObj(photo), DBNull.Value)),
            If(checkedBy Is Nothing, DBNull.Value, Execute(connectionString, AddPerson, checkedBy, DBNull.Value)),
            Execute(connectionString, "INSERT INTO work_area (name) VALUES ('Room 4') RETURNING id"),
            CInt(Math.Floor(Now.TimeOfDay.TotalMinutes)) - minutesAgo, type, If(checkedBy Is Nothing, 0, 1)))
    End Function

    ''' <summary>Starts the main window as the host does, and lets it load.</summary>
    Public Function OpenMonitor(ParamArray args As String()) As FrmMain
        mono_runtime_set_main_args(args.Length + 1, {"CheckInMonitor.exe"}.Concat(args).ToArray())
        Dim form As New FrmMain
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Writes the user's settings file, as a user may by hand.</summary>
    Public Sub WriteSettings(text As String)
        Dim folder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CheckInMonitor")
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "settings.txt"), text)
    End Sub

    Public Function Cards(form As FrmMain) As List(Of CheckInDetail)
        Return form.XtraScrollableControl1.Controls.OfType(Of CheckInDetail).OrderBy(Function(c) c.Top).ToList()
    End Function

    ''' <summary>Calls a protected member of a control, as the window system would.</summary>
    Public Sub CallProtected(target As Control, name As String, argument As Object)
        target.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {argument})
    End Sub

    Public Sub PumpUntil(condition As Func(Of Boolean), Optional seconds As Integer = 10)
        Dim deadline As Date = Now.AddSeconds(seconds)
        While Not condition() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Module
