Imports Ltas.Database
Imports System.Data.SqlClient
Imports System.ServiceProcess
Imports System.Text
Imports System.IO
Imports System.Threading

Namespace Database
Public Class DatabaseEngine

    Public Shared Function CheckAndStartMsde() As Boolean
        Try
            ' /C Check for database service
            Dim service As New ServiceProcess.ServiceController()
            service.ServiceName = "MSSQL$LTASSERVER"
            ' Only a Stopped service is started. Any other state, including a pending start,
            ' returns True at once without the connection check.
            If service.Status = ServiceControllerStatus.Stopped Then
                service.Start()
                ' Running only means the service started. The loop below waits until a connection
                ' to master actually opens. It allows six attempts, each bounded by the 60-second
                ' connect timeout, and rethrows on the sixth failure.
                service.WaitForStatus(ServiceControllerStatus.Running)
                ' /C Wait until TCP/IP port is actually available
                Dim count As Integer = 0
                While 1 = 1
                    Try
                        Dim connection As SqlConnection = OpenDatabase("master")
                        connection.Close()
                        Exit While
                    Catch ex As SqlException
                        Application.DoEvents()
                        count += 1
                        If count > 5 Then Throw ex
                    End Try
                End While
                ' The extra three-second pause applies only after a fresh start.
                Thread.Sleep(3000)
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show("Unable to start database service.", _
              Application.ProductName, MessageBoxButtons.OK, _
              MessageBoxIcon.Hand)
            Return False
        End Try
    End Function

    Public Shared Function StopMsde() As Boolean
        Dim service As New ServiceProcess.ServiceController()
        service.ServiceName = "MSSQL$LTASSERVER"
        If service.Status <> ServiceControllerStatus.Stopped Then
            Try
                service.Stop()
                service.WaitForStatus(ServiceControllerStatus.Stopped)
            Catch ex As Exception
                MessageBox.Show("Unable to stop database service.", _
                  Application.ProductName, MessageBoxButtons.OK, _
                  MessageBoxIcon.Hand)
                Return False
            End Try
        End If
        Return True
    End Function

    Public Shared Function OpenSystemConnection() As SqlConnection
        ' /C We need to be sure we can actually open a database NOW and make any 
        ' /C corrective actions before we actually get to the point where we need
        ' /C this connection to be working!
        Dim count As Integer = 1
        ' Count starts at 1, so master gets at most five attempts. A failure to open LTAS_System
        ' itself is not retried.
        While 1 = 1
            Try
                Dim connection As SqlConnection = OpenDatabase("master")
                connection.Close()
                Exit While
            Catch ex As SqlException
                count += 1
                If count > 5 Then Throw ex
            End Try
        End While

        Return OpenDatabase("LTAS_System")

    End Function

    Public Shared Sub DetachDatabase(ByVal database As String)

        Dim path As String = System.Windows.Forms.Application.StartupPath
        Dim connection As SqlConnection = OpenDatabase("master")
        Try
            Dim command As SqlCommand = connection.CreateCommand
            command.CommandText = "EXEC sp_detach_db @database"
            command.Parameters.AddWithValue("@database", database)
            command.ExecuteNonQuery()
        Catch ex As Exception
        End Try
        connection.Close()

        ' The Data folder is a sibling of the startup folder, e.g. startup "C:\App\Bin" gives
        ' "C:\App\Data\<name>_log.LDF". The log is deleted even when the detach above failed, and
        ' File.Delete throws if the file is still in use.
        path = path.Substring(0, path.LastIndexOf("\") + 1) & "Data\" + database + "_log.LDF"
        File.Delete(path)


    End Sub

    Public Shared Sub GrantServerAccess(ByVal logOn As String)
        Dim connection As SqlConnection = OpenDatabase("master")
        Try
            Dim command As SqlCommand = connection.CreateCommand

            ' try for SQL Server 2000 way
            command.Parameters.AddWithValue("@logOn", logOn)
            ' The parameter is added once and reused by both commands. Any failure, including the
            ' first, silently skips the remaining steps.
            command.CommandText = "EXEC sp_grantlogin @logOn"
            command.ExecuteNonQuery()
            command.CommandText = "EXEC sp_addsrvrolemember @logOn,'sysadmin'"
            command.ExecuteNonQuery()
        Catch ex As Exception
        End Try
        connection.Close()
    End Sub

    Public Shared Sub GrantDatabaseAccess(ByVal database As String, ByVal logOn As String)
        Dim connection As SqlConnection = OpenDatabase(database)
        Try
            Dim command As SqlCommand = connection.CreateCommand
            ' try for SQL Server 2000 way
            command.Parameters.AddWithValue("@logOn", logOn)
            ' The read and write roles are granted only after the user has been added. Any failure
            ' silently skips the remaining steps.
            command.CommandText = "EXEC sp_grantdbaccess @logOn"
            command.ExecuteNonQuery()
            command.CommandText = "EXEC sp_addrolemember 'db_datareader',@logOn"
            command.ExecuteNonQuery()
            command.CommandText = "EXEC sp_addrolemember 'db_datawriter',@logOn"
            command.ExecuteNonQuery()
        Catch ex As Exception
        End Try

        connection.Close()

    End Sub

    Public Shared Sub AttachDatabase(ByVal database As String, ByVal dbpath As String)

        ' /C Restrict network drives

        If Not IsOnNetworkDrive(dbpath) Then

            Dim connection As SqlConnection = OpenDatabase("master")
            Try
                Dim command As SqlCommand = connection.CreateCommand

                command.CommandText = "EXEC sp_attach_single_file_db @dbname = @database, @physname = @path"
                command.Parameters.AddWithValue("@database", database)
                command.Parameters.AddWithValue("@path", dbpath)
                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
        Else
            ' A network path shows a message and returns normally. Callers learn that nothing was
            ' attached only when a later command fails.
            MsgBox("LTAS project can not be opened on a network drive. Please copy the project to your local drive before opening.")
        End If

    End Sub


    ' /C Since tools are all run from the project database
    ' /C disallow opening projects across a network connection to protect ourselves
    ' /C from the inevitable networking problems.

    Public Shared Function IsOnNetworkDrive(ByVal path As String) As Boolean
        Dim file As FileInfo = New FileInfo(path)

        ' /C If we can't figure out what we are doing, then assume the worst!
        If file Is Nothing Then
            Return True
        End If

        Dim di As DirectoryInfo = file.Directory
        ' /C If we can't figure out what we are doing, then assume the worst!
        If di Is Nothing Then
            Return True
        End If


        If di.FullName Is Nothing Then
            Return True
        End If

        ' /C If we weren't using an absolute path with a drive letter, then assume the worst!
        If di.FullName.StartsWith("\\") Then
            Return True
        End If

        ' /C If we couldn't get the path, there is something going on ..
        If di.FullName.Length = 0 Then
            Return True
        End If

        ' /C Create a new DriveInfo object using the first character of the filename
        Dim drive As DriveInfo = New DriveInfo(di.FullName.Substring(0, 1))

        ' /C Again, panic when we don't know what we are looking at
        If drive Is Nothing Then
            Return True
        End If

        ' /C We don't generally create LTAS databases on network drives.
        ' /C This is a ok decision except in a few odd cases. But for those
        ' /C corner case not permitting it, it keeps us out of big trouble
        If drive.DriveType = DriveType.Network Then
            Return True
        End If

        Return False
    End Function

    Public Shared Sub CopyDatabase(ByVal fromDatabase As String, ByVal toDatabase As String)
        Dim path As String = System.Windows.Forms.Application.StartupPath
        Dim sourcePath As String = path.Substring(0, path.LastIndexOf("\") + 1) & _
            "Setup\" + fromDatabase + "_Data.MDF"

        ' File.Delete ignores a missing target but throws IOException when the target is still
        ' attached. CreateNewStudyDatabase and CreateNewRateDatabase catch that exception to drop
        ' the database and retry. File.Copy does not overwrite, so the delete must come first.
        ' Under Mono, File.Delete does not map "\" (MONO_IOMAP); "/" serves on Windows as well.
        File.Delete(toDatabase.Replace("\", "/"))
        File.Copy(sourcePath, toDatabase)
        ' Normal clears any read-only attribute copied from the template so the server can write
        ' to the attached file.
        File.SetAttributes(toDatabase, FileAttributes.Normal)

    End Sub


    Public Shared Function OpenStudyConnection(ByVal studyDatabase As String) As SqlConnection
        Return OpenDatabase(studyDatabase)
    End Function


    Public Shared Function OpenStudyDatabase(ByVal databaseFile As String) As SqlConnection
        Dim onNetworkDrive As Boolean = IsOnNetworkDrive(databaseFile)
        If onNetworkDrive Then
            Throw New InvalidOperationException("LTAS projects can not be opened from a network drive. Please copy the project to your local drive before opening.")
        End If

        Dim databaseFileInfo As FileInfo = New FileInfo(databaseFile)

        ' The database name is the file name without its extension, e.g. "Plant.mdf" gives
        ' "Plant", and the log is then expected as "Plant_log.ldf".
        Dim databaseName As String = databaseFileInfo.Name.Substring(0, databaseFileInfo.Name.Length - databaseFileInfo.Extension.Length)
        Dim logFile As String = databaseFileInfo.DirectoryName & "\" & databaseName & "_log.ldf"

        Dim connection As SqlConnection = Nothing
        Dim command As SqlCommand = Nothing

        Dim reader As SqlDataReader = Nothing

        Try
            Try
                connection = OpenDatabase("master")
                command = connection.CreateCommand
                ' CREATE DATABASE takes neither the name nor the path as a parameter, so the name
                ' is bracketed with ] doubled and the path is quoted with ' doubled.
                command.CommandText = "CREATE DATABASE [" & Replace(databaseName, "]", "]]") & "] ON " & _
                    "(FILENAME = '" & databaseFile.Replace("'", "''") & "') FOR ATTACH;"

                command.ExecuteNonQuery()
                connection.Close()
            Catch ex As SqlException
                ' An attach failure with a connection open is taken to mean a database of the same
                ' name is still registered. It is detached and the whole open starts over. If the
                ' detach also fails, that error is ignored and the version check below runs
                ' against whatever is attached under that name.
                If connection IsNot Nothing Then
                    Try
                        If connection.State = ConnectionState.Closed Then
                            connection = OpenDatabase("master")
                        End If
                        command = connection.CreateCommand
                        command.CommandText = "EXEC sp_detach_db @database"
                        command.Parameters.AddWithValue("@database", databaseName)
                        command.ExecuteNonQuery()
                        Return OpenStudyDatabase(databaseFile)
                    Catch ex2 As SqlException

                    End Try
                End If
            End Try

            Try
                ' /C If the system is interrupted and that seems to happen
                ' /C a disturbing amount in our work, then the back-up, old format .mdf file
                ' /C will corrupt.
                ' /C This try..catch section will at least get us to the point of detecting
                ' /C that the file is corrupt garbage or something on that line.
                connection = OpenDatabase(databaseName)
                command = connection.CreateCommand()
                Try
                    ' Revision-2 databases keep their revision in the Version table. Older ones
                    ' answer only through the LTAS_GetDatabaseVersion procedure, so a missing
                    ' table falls back to it. Revision 1 is upgraded, above 2 is refused, and any
                    ' other value passes unchanged; an empty result is treated as an invalid
                    ' project.
                    command.CommandText = "SELECT Revision FROM [Version]"
                    reader = command.ExecuteReader()
                Catch ex As SqlException
                    command.CommandText = "EXEC LTAS_GetDatabaseVersion"
                    reader = command.ExecuteReader()
                End Try
                If reader.Read Then
                    If reader.GetInt32(0) = 1 Then
                        ' from 1.2 to latest
                        reader.Close()
                        UpgradeStudyDatabaseToRevision2(connection)
                    ElseIf reader.GetInt32(0) > 2 Then
                        Throw New InvalidOperationException("The project was created with a newer version of LTAS. You must upgrade your LTAS.NET software to the latest version before you can open this project.")
                    End If
                Else
                    Throw New InvalidOperationException("The file does not appear to be a valid LTAS project.")
                End If
            Catch ex3 As SqlException
                ' Only SqlException is turned into the invalid-project message. The
                ' InvalidOperationException from a failed upgrade or a newer revision passes
                ' through with its own text.
                Throw New InvalidOperationException("The file does not appear to be a valid LTAS project.")
            End Try

        Finally
            If reader IsNot Nothing Then reader.Close()
            If connection IsNot Nothing Then connection.Close()
        End Try

        connection = OpenDatabase(databaseName)

        ' When no log file sits beside the data file as <name>_log.ldf, the database is closed and
        ' opened again through CloseStudyDatabase, which deletes the log file that sysfiles
        ' reports. The connection from the previous line is returned only when the log is found.
        If Not File.Exists(logFile) Then

            connection.Close()
            CloseStudyDatabase(databaseName)
            Return OpenStudyDatabase(databaseFile)
        Else
            Return connection
        End If
    End Function


    Public Shared Sub CloseStudyDatabase(ByVal databaseName As String)

        Dim connection As SqlConnection = Nothing
        Dim command As SqlCommand = Nothing
        Dim reader As SqlDataReader = Nothing

        Try

            ' open database
            connection = OpenDatabase(databaseName)
            command = connection.CreateCommand

            ' get log file name
            command.CommandText = "SELECT filename FROM sysfiles WHERE name = 'LTAS_Study_log'"
            reader = command.ExecuteReader

            ' Only a log with the logical name LTAS_Study_log is found. With no such row,
            ' GetString throws InvalidOperationException, which the SqlException handler does not
            ' catch.
            reader.Read()
            Dim logFile As String = reader.GetString(0).Trim()
            reader.Close()
            reader = Nothing

            ' close database
            connection.Close()

            ' detach database
            connection = OpenDatabase("master")
            command = connection.CreateCommand

            ' The study connection was closed above because sp_detach_db fails while any session
            ' still uses the database.
            command.CommandText = "EXEC sp_detach_db @database"
            command.Parameters.AddWithValue("@database", databaseName)
            command.ExecuteNonQuery()

            ' The log file can be deleted only after the detach releases it. A SqlException
            ' anywhere above skips the delete and is ignored.
            File.Delete(logFile)

        Catch ex As SqlException
        Finally


            If reader IsNot Nothing Then
                reader.Close()
            End If

            If connection IsNot Nothing Then
                connection.Close()
            End If
        End Try

    End Sub

    Public Shared Function OpenRateSetConnection(ByVal rateSetDatabase As String) As SqlConnection
        Return OpenDatabase(rateSetDatabase)
    End Function


    Private Shared Function OpenDatabase(ByVal database As String) As SqlConnection

        ' Pooling=False makes Close end the server session at once. The detach and drop commands
        ' in this class fail while any session still uses the database, so every close before them
        ' depends on this. The instance named here must match the service that CheckAndStartMsde
        ' and StopMsde control.
        Dim builder As New SqlConnectionStringBuilder("Pooling=False;Integrated Security=SSPI;Persist Security Info=True;Data Source=" + Environment.MachineName + "\LTASserver;Application Name=LTAS.NET;Connect Timeout=60")
        builder.InitialCatalog = database
        Dim connectionString As String = builder.ConnectionString

        Dim Connection As SqlConnection = New SqlConnection(connectionString)
        Connection.Open()
        Return Connection

    End Function

    Public Shared Function CreateNewStudyDatabase(ByVal systemConnection As SqlConnection, _
    ByVal studyDatabase As String, ByVal databaseFile As String, ByVal copySystemReports As Boolean) As Boolean
        Dim Command As SqlCommand = systemConnection.CreateCommand()
        Try

            Try
                CopyDatabase("LTAS_EmptyStudy", databaseFile)
                AttachDatabase(studyDatabase, databaseFile)

                If copySystemReports Then
                    ' insert options 
                    Command.CommandText = "Insert into [" & Replace(studyDatabase, "]", "]]") & "]..[Option] Select * from LTAS_System.dbo.[Option]"
                    Command.ExecuteNonQuery()
                End If

                ' insert exception groups
                Command.CommandText = "Insert into [" & Replace(studyDatabase, "]", "]]") & "]..[ExceptionGroup] Select * from LTAS_System.dbo.[ExceptionGroup]"
                Command.ExecuteNonQuery()
                Return True

            Catch ex As IOException
                ' file exists, delete database and try again
                Try
                    ' The IOException normally comes from copying over a file that is still
                    ' attached. The drop releases it, then the copy and the whole create run
                    ' again. Each retry recurses and stops only on success or on an error outside
                    ' these handlers.
                    Command.CommandText = "DROP DATABASE [" & Replace(studyDatabase, "]", "]]") & "]"
                    Command.ExecuteNonQuery()

                    CopyDatabase("LTAS_EmptyStudy", databaseFile)
                    Return CreateNewStudyDatabase(systemConnection, studyDatabase, databaseFile, copySystemReports)
                Catch ex2 As IOException
                    MsgBox(ex2.Message)
                    Return False
                Catch ex2 As SqlException
                    MsgBox(ex2.Message)
                    Return False
                End Try
            Catch ex As SqlException
                ' Error 1801 means the database name already exists. The registration is dropped
                ' and the whole create is retried. Other SQL errors are shown and return False.
                If ex.Number = 1801 Then
                    ' database exists, delete it and try again
                    Try
                        Command.CommandText = "DROP DATABASE [" & Replace(studyDatabase, "]", "]]") & "]"
                        Command.ExecuteNonQuery()

                        Return CreateNewStudyDatabase(systemConnection, studyDatabase, databaseFile, copySystemReports)
                    Catch ex2 As SqlException
                        MsgBox(ex2.Message)
                        Return False
                    End Try

                End If

                MsgBox(ex.Message)
                Return False

            End Try

        Finally
            Command = Nothing
        End Try

    End Function

    Public Shared Function CreateNewRateDatabase(ByVal systemConnection As SqlConnection, _
    ByVal rateDatabase As String) As Boolean
        ' /C Fixed problems with previous relative pathing
        Dim path As String = System.Windows.Forms.Application.StartupPath
        ' Rate databases always live in the Data folder beside the startup folder as <name>.MDF.
        ' The retry rules below match CreateNewStudyDatabase.
        Dim databaseFile As String = path.Substring(0, path.LastIndexOf("\") + 1) & _
            "Data\" & rateDatabase & ".MDF"

        Dim Command As SqlCommand = systemConnection.CreateCommand()

        Try

            CopyDatabase("LTAS_EmptyRates", databaseFile)
            AttachDatabase(rateDatabase, databaseFile)

            Return True

        Catch ex As IOException
            ' file exists, delete database and try again
            Try
                Command.CommandText = "DROP DATABASE [" & Replace(rateDatabase, "]", "]]") & "]"
                Command.ExecuteNonQuery()
                CopyDatabase("LTAS_EmptyRates", databaseFile)

                Return CreateNewRateDatabase(systemConnection, rateDatabase)
            Catch ex2 As IOException
                MsgBox(ex2.Message)
                Return False
            Catch ex2 As SqlException
                MsgBox(ex2.Message)
                Return False
            End Try
        Catch ex As SqlException
            If ex.Number = 1801 Then
                ' database exists, delete it and try again
                Try
                    Command.CommandText = "DROP DATABASE [" & Replace(rateDatabase, "]", "]]") & "]"
                    Command.ExecuteNonQuery()

                    Return CreateNewRateDatabase(systemConnection, rateDatabase)
                Catch ex2 As SqlException
                    MsgBox(ex2.Message)
                    Return False
                End Try

            End If

            MsgBox(ex.Message)
            Return False

        Finally
            Command = Nothing
        End Try

    End Function

    Private Shared Sub DeleteStudyDatabase(ByVal systemConnection As SqlConnection, _
        ByVal studyDatabase As String)
        Dim Command As SqlCommand = systemConnection.CreateCommand()

        Command.CommandText = "Drop DATABASE [" & Replace(studyDatabase, "]", "]]") & "]"
        Command.ExecuteNonQuery()
        Command = Nothing

    End Sub

    Public Shared Sub DeleteDatabase(ByVal database As String)
        Dim systemConnection As SqlConnection = OpenDatabase("master")

        Try
            Dim Command As SqlCommand = systemConnection.CreateCommand()

            ' DROP DATABASE also deletes the files of an attached database. A missing database or
            ' one still in use is ignored silently.
            Command.CommandText = "Drop DATABASE [" & Replace(database, "]", "]]") & "]"
            Command.ExecuteNonQuery()
            Command = Nothing

        Catch ex As SqlException

        Finally
            systemConnection.Close()
            systemConnection = Nothing
        End Try

    End Sub


    Public Shared Sub ClearTable(ByVal connection As SqlConnection, _
        ByVal table As String, ByVal useTruncate As Boolean, _
        ByVal resetIdentity As Boolean)

        Dim Command As SqlCommand
        If useTruncate Then
            ' TRUNCATE fails on a table referenced by a foreign key. DELETE works there but logs
            ' every row.
            Command = New SqlCommand("Truncate table [" & Replace(table, "]", "]]") & "]", connection)
        Else
            Command = New SqlCommand("Delete from [" & Replace(table, "]", "]]") & "]", connection)
        End If
        ' This allows 120 seconds instead of the 30-second default, so long deletes on large
        ' tables can finish.
        Command.CommandTimeout = 120
        Command.ExecuteNonQuery()

        If resetIdentity Then

            ' /C When the Outcome table had its identity table reset
            ' /C to 1 in the DBCC command, that caused a stat record for and outcome with
            ' /C outcome_id = 1 be ignored because it is interpreted the following way:
            ' /C   The outcome with id = 0 does not need a stat record, but every other
            ' /C   outcome does.
            ' /C This occurs because the other tables happen to have a starting value of
            ' /C 0 for their primary key columns, where as the Outcome table has a starting
            ' /C value of 1 for outcome_id. I'm not 100% sure this is the reason why they
            ' /C are different - but it certainly looks like it.
            ' /C
            ' /C This change MUST be tested on a release/fresh installation of LTAS. The
            ' /C starting values for identities may have been explicitly set somewhere!!

            Dim newIdentityValue As Integer = 1

            ' This is an exact, case-sensitive match; any other spelling reseeds to 1.
            If table = "Outcome" Then
                newIdentityValue = 0
            End If

            ' The name sits inside a quoted string, so both ] and ' are doubled. After RESEED n on
            ' a table that has held rows, the next row gets n plus the increment. For example, 0
            ' gives outcome_id 1 when the increment is 1.
            Command = New SqlCommand("DBCC CHECKIdENT('[" & Replace(Replace(table, "]", "]]"), "'", "''") & "]',RESEED," & newIdentityValue & ")", connection)
            Command.ExecuteNonQuery()
        End If
    End Sub

    Public Shared Sub UpgradeStudyDatabaseToRevision2(ByVal connection As SqlConnection)
        Dim Command As SqlCommand = connection.CreateCommand()
        ' All drops and the Version table share one transaction, so any failure rolls back and
        ' leaves the database at revision 1. DROP fails on a missing object, so one absent
        ' procedure or view aborts the whole upgrade.
        Command.Transaction = connection.BeginTransaction()
        Try
            For Each procedure As String In New String() {"DeleteOption", "GenerateCohortDenominator", _
                "GenerateCohortNumerator", "GenerateProportionalDenominator", _
                "GetDatabaseVersion", "InsertAgent", "InsertException", "InsertFixedCategory", _
                "InsertFixedGroup", "InsertFixedStratifier", "InsertHistory", "InsertHistoryCell", _
                "InsertHistoryStratifier", "InsertImportStat", "InsertOption", "InsertOutcome", _
                "InsertPerson", "InsertPersonStratifier", "InsertTemporalCategory", "InsertTemporalGroup", _
                "InsertTemporalStratifier", "LoadAgents", "LoadCohortDenominators", "LoadCohortNumerators", _
                "LoadCohortSummary", "LoadDistinctFixedStratifierValues", "LoadDistinctTemporalStratifierValues", _
                "LoadExceptions", "LoadFixedCategories", "LoadFixedCategoriesByStratifier", "LoadFixedStratifiers", _
                "LoadHistories", "LoadHistoryStratifiers", "LoadOption", "LoadOptions", "LoadOutcome", "LoadOutcomes", _
                "LoadPerson", "LoadPersons", "LoadRejects", "LoadTemporalCategories", "LoadTemporalCategoriesByStratifier", _
                "LoadTemporalStratifiers", "RenameOption", "UpdateAgent", "UpdateFixedStratifier", "UpdateOption", _
                "UpdateOutcome", "UpdatePerson", "UpdateTemporalStratifier"}

                Command.CommandText = String.Format("DROP PROCEDURE [dbo].[LTAS_{0}]", procedure)
                Command.ExecuteNonQuery()
            Next


            For Each view As String In New String() {"CohortDemographicsView", "ObservedDeathView", _
                "PersonalCumulativeView", "PersonYearDistView", "StratifyOptionsView", "StratifyRejects"}

                Command.CommandText = String.Format("DROP VIEW [dbo].[{0}]", view)
                Command.ExecuteNonQuery()
            Next

            Command.CommandText = "CREATE TABLE [dbo].[Version] ([Revision] [int] NOT NULL) ON [PRIMARY]"
            Command.ExecuteNonQuery()
            ' Writing 2 makes the next open read the revision from the Version table, since
            ' LTAS_GetDatabaseVersion is among the procedures dropped above.
            Command.CommandText = "INSERT INTO [Version] VALUES(2)"
            Command.ExecuteNonQuery()
            Command.Transaction.Commit()
        Catch ex As SqlException
            Command.Transaction.Rollback()
            Throw New InvalidOperationException("Unable to upgrade project database as required for this release of LTAS.NET", ex)
        End Try

    End Sub

End Class
End Namespace
