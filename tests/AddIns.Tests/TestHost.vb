Imports System.Reflection
Imports MySqlConnector

''' <summary>
''' What every add-in test shares: a test database built from stubs/db/schema.sql (its name from
''' RS_TEST_DB, default rs_test), SoldeTec.Application set up through the host stand-in's own
''' setup code, and modal dialogs closed from a timer.
''' </summary>
Public Module TestHost
    Public ReadOnly DatabaseName As String = If(Environment.GetEnvironmentVariable("RS_TEST_DB"), "rs_test")
    Public ReadOnly ConnectionString As String = "Server=127.0.0.1;Port=3306;Database=" & DatabaseName & ";User ID=rs;Password=rs;Allow User Variables=true"
    Private schemaLoaded As Boolean

    ''' <summary>The settings the host reads from its .config file, pointed at the test database.</summary>
    Public Function NewSettings(Optional loginName As String = "Admin", Optional isManager As Boolean = True) As RSHost.HostSettings
        Return New RSHost.HostSettings With {.LoginName = loginName, .ShortUser = loginName.Substring(0, Math.Min(3, loginName.Length)).ToUpper,
            .IsManager = isManager, .AllowExportToClipboard = False, .QueryOnClose = True, .ShowAvailability = True,
            .ConnectionString = ConnectionString, .FileStore = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FileStore")}
    End Function

    ''' <summary>Empties the test database: built from schema.sql on first use, emptied after that.</summary>
    Public Sub ResetDatabase()
        If Not schemaLoaded Then
            Using connection As New MySqlConnection(ConnectionString.Replace("Database=" & DatabaseName & ";", ""))
                connection.Open()
                Call New MySqlCommand("DROP DATABASE IF EXISTS " & DatabaseName & "; CREATE DATABASE " & DatabaseName & "; USE " & DatabaseName & ";" &
                    File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")), connection).ExecuteNonQuery()
            End Using
            schemaLoaded = True
        Else
            For Each row As DataRow In Query("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = @p0", DatabaseName).Rows
                Exec("TRUNCATE TABLE `" & row(0).ToString & "`")
            Next
        End If
    End Sub

    ''' <summary>Sets the host up on the test database as it is now (Users, Teams and Settings included).</summary>
    Public Sub Start(settings As RSHost.HostSettings)
        RSHost.Host.Setup(settings)
    End Sub

    Public Sub Exec(sql As String, ParamArray values() As Object)
        Using connection As New MySqlConnection(ConnectionString)
            connection.Open()
            Command(sql, connection, values).ExecuteNonQuery()
        End Using
    End Sub

    Public Function Query(sql As String, ParamArray values() As Object) As DataTable
        Dim table As New DataTable
        Using connection As New MySqlConnection(ConnectionString)
            connection.Open()
            Using reader = Command(sql, connection, values).ExecuteReader()
                table.Load(reader)
            End Using
        End Using
        Return table
    End Function

    Private Function Command(sql As String, connection As MySqlConnection, values() As Object) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, connection)
        For i = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Runs an action that may show modal dialogs, closing each one from a timer with the answer
    ''' that <paramref name="answer"/> gives it (OK when none); returns the text of each dialog
    ''' (a message box's message, else the form's caption).
    ''' </summary>
    Public Function CloseDialogs(action As Action, Optional answer As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible AndAlso Not handled.Contains(x)).ToList()
                    handled.Add(f)
                    Dim field = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    seen.Add(If(field Is Nothing, f.Text, CStr(field.GetValue(f))))
                    f.DialogResult = If(answer Is Nothing, DialogResult.OK, answer(f))
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return seen
    End Function
End Module
