' Imports rate sets and cause maps from XML files into SQL Server, reports progress through
' OnProgress, and stops when Cancel sets a flag that the import loops check. ImportRateSet stores
' the rate set record on the main connection and creates a separate rate database. It fills that
' database's category tables, passes the comma-separated rate text to LoadRates, and then copies
' the last period's rates into an added overflow period. ImportCauseMap stores the map record and
' walks the cause tree through the recursive InsertMajor, which fills mMinors. It then inserts
' each mapping line after checking its minor against mMinors. mCancel, mMinors and mLastMajor are
' instance fields, so imports running at the same time on one instance would share them.
Imports System.IO
Imports System.Xml
Imports Ltas.Objects
Imports System.Data.SqlClient
Imports Ltas.Database

Public Class RatesEngine

    ''' <summary>
    ''' Set by Cancel and cleared at the start of each import on this instance.
    ''' </summary>
    Private mCancel As Boolean
    ''' <summary>
    ''' Raised once per import with a Nothing description and a total count, then with a description
    ''' and a running count. Handlers run synchronously on the importing thread.
    ''' </summary>
    Public Event OnProgress(ByVal progressDescription As String, ByVal progressValue As Integer)

    ''' <summary>
    ''' Maps minor cause ids to CauseMinor objects for the cause map being imported. ImportCauseMap
    ''' rebuilds it and InsertMajor fills it, so each mapping line can be checked against the minors
    ''' defined in the same file.
    ''' </summary>
    Private mMinors As Hashtable
    ''' <summary>
    ''' Number of the most recently inserted major in InsertMajor's depth-first walk. A Cancers
    ''' element is numbered from it.
    ''' </summary>
    Private mLastMajor As Decimal

    ''' <summary>
    ''' Only sets the flag. The running import throws at its next check, which happens once per rate
    ''' line in LoadRates and once per major, minor or mapping line in the cause map code.
    ''' </summary>
    Public Sub Cancel()
        mCancel = True
    End Sub

    ''' <summary>
    ''' Runs in order: parse and validate the XML, insert or replace the RateSet record, create the
    ''' rate database, insert categories and periods, load rates, then copy overflow rates. Any
    ''' exception after the database creation starts drops that database and its RateSet record
    ''' before being rethrown.
    ''' </summary>
    Public Sub ImportRateSet(ByVal importFile As String, ByVal conn As SqlConnection, ByVal silentMode As Boolean)

        Dim sr As StreamReader = Nothing
        Dim newRateSet As RateSet = Nothing
        Dim rateConn As SqlConnection = Nothing
        Dim rateDatabaseStarted As Boolean = False
        mCancel = False
        Try
            sr = New StreamReader(importFile)
            newRateSet = CType(Objects.RateSet.ImportXml(sr), Objects.RateSet)
            ' Basic validation
            If Not newRateSet.Validate(conn) Then
                ' Nothing has been written yet, so this early exit needs no cleanup.
                MsgBox(newRateSet.BrokenRules)
                Exit Sub
            End If
            ' Dont overwrite existing rate sets without prompting
            '    unless in silent mode
            Dim existingRateSet As New Objects.RateSet()
            existingRateSet.Load(conn, newRateSet.DatabaseName)
            ' A rate set counts as existing when the record loaded by database name carries that
            ' same name. In silent mode it is replaced without asking.
            If existingRateSet.DatabaseName = newRateSet.DatabaseName Then
                If Not silentMode Then
                    Dim result As MsgBoxResult = MsgBox( _
                        "Rate set already exists named " & newRateSet.Name & ". Would " & _
                        "you like to replace it?", _
                        MsgBoxStyle.Question Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel)
                    If result <> MsgBoxResult.Yes Then Return
                End If
                newRateSet.Update(conn)
            Else
                newRateSet.Insert(conn)
            End If
            ' Load the cause map for the label 
            'minor lookup.
            Dim causes As Objects.CauseCollection = New Objects.CauseCollection
            ' The cause map named by the rate set supplies the valid minor causes used by
            ' LoadRates, both for validation and for filling in zero rates.
            causes.Load(conn, newRateSet.CauseMapSetId)

            ' Period count is taken before the overflow period is added. For example, 2 genders, 3
            ' races, 4 ages, 5 periods and 10 minors give 2*3*4*5*10 + 2 = 1202.
            RaiseEvent OnProgress(Nothing, _
                newRateSet.Genders.Count * newRateSet.Races.Count * newRateSet.Ages.Count * _
                    newRateSet.CalendarPeriods.Count * causes.Minors.Count + 2)
            RaiseEvent OnProgress("Initializing Rate Set Database ...", 0)

            ' Set before the create call, so a failure during creation also triggers the drop in
            ' the catch block.
            rateDatabaseStarted = True
            If Not DatabaseEngine.CreateNewRateDatabase(conn, newRateSet.DatabaseName) Then
                Throw New ApplicationException("Unable to create Rate database")
            End If

            ' Category and rate rows go to the rate set's own database, while conn keeps only the
            ' RateSet record.
            rateConn = DatabaseEngine.OpenRateSetConnection(newRateSet.DatabaseName)
            RaiseEvent OnProgress("Importing Rate Categories ...", 0)
            ' Each Prepare call builds one command, and the following Insert calls reuse it for
            ' every item.
            Dim com As SqlCommand = Objects.Gender.PrepareInsertCommand(rateConn)
            For Each genderItem As Gender In newRateSet.Genders
                genderItem.Insert(com)
            Next

            com = Objects.Race.PrepareInsertCommand(rateConn)
            For Each raceItem As Race In newRateSet.Races
                raceItem.Insert(com)
            Next

            com = Objects.Age.PrepareInsertCommand(rateConn)
            For Each ageItem As Age In newRateSet.Ages
                ageItem.Insert(com)
            Next

            ' The last period is taken by position, so an empty CalendarPeriods collection throws
            ' here and the catch block removes what was created.
            Dim lastCalendarPeriod As CalendarPeriod = CType(newRateSet.CalendarPeriods(newRateSet.CalendarPeriods.Count - 1), CalendarPeriod)
            Dim overflowCalendarPeriod As CalendarPeriod = New CalendarPeriod
            overflowCalendarPeriod.Id = lastCalendarPeriod.Id + 1
            ' The overflow starts the day after the last period ends and runs to five years after
            ' that end. If the last period ends on 31 December, the overflow begins on 1 January
            ' and its description uses only the year.
            overflowCalendarPeriod.BeginDate = lastCalendarPeriod.EndDate.AddDays(1)
            overflowCalendarPeriod.EndDate = lastCalendarPeriod.EndDate.AddYears(5)
            If overflowCalendarPeriod.BeginDate.Month = 1 And overflowCalendarPeriod.BeginDate.Day = 1 Then
                overflowCalendarPeriod.Description = overflowCalendarPeriod.BeginDate.Year.ToString & " - {StudyEndDate}"
            Else
                overflowCalendarPeriod.Description = overflowCalendarPeriod.BeginDate.ToShortDateString & " - {StudyEndDate}"
            End If

            ' Added before the periods are inserted and before LoadRates runs. This way the
            ' overflow row is stored, and LoadRates' period check sees the larger count.
            newRateSet.CalendarPeriods.Add(overflowCalendarPeriod)
            com = Objects.CalendarPeriod.PrepareInsertCommand(rateConn)
            For Each calPd As CalendarPeriod In newRateSet.CalendarPeriods
                calPd.Insert(com)
            Next

            RaiseEvent OnProgress("Importing Rate Data ...", 0)
            ' The parameters are left empty here. LoadRates sets all six for each row it executes.
            com = New SqlClient.SqlCommand( _
                "insert into Rate(GenCatId,RaceCatId,AgeCatId,CalPdId,MinorCauseId,Rate) " & _
                "Values(@GenCatId,@RaceCatId,@AgeCatId,@CalPdId,@MinorCauseId,@Rate)", rateConn)
            com.Parameters.Add("@GenCatId", SqlDbType.Int)
            com.Parameters.Add("@RaceCatId", SqlDbType.Int)
            com.Parameters.Add("@AgeCatId", SqlDbType.Int)
            com.Parameters.Add("@CalPdId", SqlDbType.Int)
            com.Parameters.Add("@MinorCauseId", SqlDbType.Int)
            com.Parameters.Add("@Rate", SqlDbType.Float)
            Dim rates As New StringReader(newRateSet.RateData)
            LoadRates(newRateSet, causes, rates, com)

            ' With N periods read from the file, the count is now N+1, so this copies every rate
            ' of period N into period N+1.
            com = New SqlClient.SqlCommand( _
                "insert into Rate(GenCatId,RaceCatId,AgeCatId,CalPdId,MinorCauseId,Rate) " & _
                "select GenCatId, RaceCatId, AgeCatId, @OverflowCalPdId, MinorCauseId, Rate from Rate where CalPdId = @CalPdId", rateConn)
            com.Parameters.Add("@OverflowCalPdId", SqlDbType.Int).Value = newRateSet.CalendarPeriods.Count
            com.Parameters.Add("@CalPdId", SqlDbType.Int).Value = newRateSet.CalendarPeriods.Count - 1
            com.ExecuteNonQuery()

        Catch ex As Exception
            ' An empty inner Catch swallows cleanup failures, so the Finally always rethrows the
            ' original exception.
            Try
                If Not rateConn Is Nothing Then
                    rateConn.Close()
                End If
                ' Only runs once database creation has started. A failure before that leaves any
                ' inserted or updated RateSet record in place.
                If Not newRateSet Is Nothing AndAlso rateDatabaseStarted Then
                    Dim deleteCommand As New SqlCommand("DELETE FROM RateSet WHERE DatabaseName = @DatabaseName", conn)
                    deleteCommand.Parameters.Add("@DatabaseName", SqlDbType.VarChar, 255).Value = newRateSet.DatabaseName
                    deleteCommand.ExecuteNonQuery()
                    DatabaseEngine.DeleteDatabase(newRateSet.DatabaseName)
                End If
            Catch
            Finally
                Throw ex
            End Try
        Finally
            ' Also runs after the catch block. Calling Close on an already closed SqlConnection
            ' again is allowed.
            If Not rateConn Is Nothing Then rateConn.Close()
            If Not sr Is Nothing Then sr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads lines of gender, race, age, period, minor cause and rate, inserting one Rate row per
    ''' line. Consecutive lines that share the first four values form a group. When a group ends, a
    ''' zero-rate row is inserted for each minor in causes that the group lacked.
    ''' </summary>
    Private Sub LoadRates(ByVal targetRateSet As Objects.RateSet, ByVal causes As CauseCollection, ByVal reader As TextReader, ByVal command As SqlCommand)
        Dim lineCount As Integer = 1
        Dim line As String = reader.ReadLine
        Dim values() As String
        Dim currKey As String = ""
        Dim key As String

        ' duplicate rates
        Dim dups As New Hashtable()

        ' Rates are parsed with "." as the decimal separator whatever the current culture, so
        ' "0.25" reads as 0.25 everywhere.
        Dim formatter As New System.Globalization.NumberFormatInfo()
        formatter.NumberDecimalSeparator = "."
        formatter.NumberGroupSeparator = ","
        formatter.NumberGroupSizes = New Integer() {3}

        ' Counts inserted rows plus read lines, matching the total sent in ImportRateSet's first
        ' progress event.
        Dim currCause As Integer = 0

        Dim minorCause As Objects.Cause

        While Not line Is Nothing

            values = line.Split(CType(",", Char))
            ' Lines with four or fewer fields are skipped entirely, though they still advance the
            ' line count and progress.
            If values.Length > 4 Then
                ' Fields pass through Integer, so "01" and "1" give the same key. A non-numeric
                ' field throws here.
                key = CType(CType(values(0), Integer), String) & "," & _
                    CType(CType(values(1), Integer), String) & "," & _
                    CType(CType(values(2), Integer), String) & "," & _
                    CType(CType(values(3), Integer), String)
                If Not key = currKey Then

                    ' Fill in zero rates for any minor causes not in the rate table yet.
                    '   This should only happen for the final (a.k.a. 'final 5-year')
                    '   calendar period in the study date range.
                    If Not currKey = "" Then
                        ' This runs before the new line's values are set, so the command still
                        ' holds the previous group's gender, race, age and period, and only the
                        ' minor and rate change.
                        For Each minorCause In causes.Minors.Values()
                            If Not dups.ContainsKey(minorCause.Minor) Then
                                command.Parameters("@MinorCauseId").Value = minorCause.Minor
                                command.Parameters("@Rate").Value = 0.0
                                command.ExecuteNonQuery()
                                currCause = currCause + 1
                                RaiseEvent OnProgress("Importing Rate Data ...", currCause)
                            End If
                        Next
                        ' Duplicates are tracked only within a contiguous group, because the set
                        ' is cleared whenever the key changes.
                        dups.Clear()
                    End If
                    currKey = key
                End If

                ' The group change above is handled before this check, so a five-field line still
                ' closes the previous group before throwing.
                If values.Length <> 6 Then
                    Throw New InvalidOperationException( _
                        String.Format("One or more values missing on line {0} of RateData.", lineCount))
                End If

                command.Parameters("@GenCatId").Value = CType(values(0), Integer)
                command.Parameters("@RaceCatId").Value = CType(values(1), Integer)
                command.Parameters("@AgeCatId").Value = CType(values(2), Integer)
                command.Parameters("@CalPdId").Value = CType(values(3), Integer)
                command.Parameters("@MinorCauseId").Value = CType(values(4), Integer)
                command.Parameters("@Rate").Value = Convert.ToDouble(values(5), formatter)

                ' The parameters are already set, but nothing is executed before this check and
                ' the range checks below.
                If dups.ContainsKey(CType(values(4), Integer)) Then
                    Throw New InvalidOperationException( _
                        String.Format("Duplicate rates found for Minor Cause {0} and Gender,Race,Age,Calendar period combination {1} on line {2} of RateData.", _
                            CType(values(4), Integer), currKey, lineCount))
                End If
                dups.Add(CType(values(4), Integer), Nothing)

                ' Category ids must lie in 1 through the collection count. With 2 genders, only 1
                ' and 2 pass.
                If command.Parameters("@GenCatId").Value < 1 Or command.Parameters("@GenCatId").Value > targetRateSet.Genders.Count Then
                    Throw New InvalidOperationException( _
                    String.Format("Invalid Gender ID {0} found on line {1} of RateData.", _
                            command.Parameters("@GenCatId").Value, lineCount))
                End If
                If command.Parameters("@RaceCatId").Value < 1 Or command.Parameters("@RaceCatId").Value > targetRateSet.Races.Count Then
                    Throw New InvalidOperationException( _
                    String.Format("Invalid Race ID {0} found on line {1} of RateData.", _
                            command.Parameters("@RaceCatId").Value, lineCount))
                End If
                If command.Parameters("@AgeCatId").Value < 1 Or command.Parameters("@AgeCatId").Value > targetRateSet.Ages.Count Then
                    Throw New InvalidOperationException( _
                    String.Format("Invalid Age ID {0} found on line {1} of RateData.", _
                            command.Parameters("@AgeCatId").Value, lineCount))
                End If
                ' The upper bound is exclusive because the overflow period is already in the
                ' collection. With N file periods, ids 1 through N are accepted.
                If command.Parameters("@CalPdId").Value < 1 Or command.Parameters("@CalPdId").Value >= targetRateSet.CalendarPeriods.Count Then
                    Throw New InvalidOperationException( _
                    String.Format("Invalid Calendar Period {0} found on line {1} of RateData.", _
                            command.Parameters("@CalPdId").Value, lineCount))
                End If
                ' The minor must be a key of causes.Minors. The id is boxed from the parameter
                ' value, so the lookup depends on matching key types.
                If command.Parameters("@MinorCauseId").Value < 1 Or Not causes.Minors.ContainsKey(command.Parameters("@MinorCauseId").Value) Then
                    Throw New InvalidOperationException( _
                    String.Format("Invalid Minor Cause {0} found on line {1} of RateData.", _
                            command.Parameters("@MinorCauseId").Value, lineCount))
                End If

                command.ExecuteNonQuery()

            End If

            line = reader.ReadLine
            lineCount = lineCount + 1
            ' Progress advances once per line read, including skipped lines.
            currCause = currCause + 1
            RaiseEvent OnProgress("Importing Rate Data ...", currCause)
            ' Checked once per line. The exception propagates to ImportRateSet, which drops the
            ' rate database and its rate set record.
            If mCancel Then
                ' Thrown after the current line is inserted, so a canceled import leaves partial
                ' rows until the caller's catch block drops the database.
                Throw New ApplicationException("Import Canceled")
            End If

        End While
        ' Closes the final group, which no key change ends, using the parameters left by the last
        ' data line.
        For Each minorCause In causes.Minors.Values()
            If Not dups.ContainsKey(minorCause.Minor) Then
                command.Parameters("@MinorCauseId").Value = minorCause.Minor
                command.Parameters("@Rate").Value = 0.0
                command.ExecuteNonQuery()
                currCause = currCause + 1
                RaiseEvent OnProgress("Importing Rate Data ...", currCause)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Parses and validates the XML, inserts or replaces the CauseMapSet record, clears old child
    ''' rows on replace, inserts the cause tree through InsertMajor, then inserts one CauseMap row
    ''' per data line. Unlike ImportRateSet, it has no cleanup on failure.
    ''' </summary>
    Public Sub ImportCauseMap(ByVal importFile As String, ByVal conn As SqlConnection, ByVal silentMode As Boolean)

        Dim sr As StreamReader = Nothing
        Dim causeMap As CauseMapSet = Nothing
        mCancel = False

        Try
            sr = New StreamReader(importFile)
            causeMap = CType(CauseMapSet.ImportXml(sr), CauseMapSet)
            ' Basic validation
            If Not causeMap.Validate(conn) Then
                MsgBox(causeMap.BrokenRules)
                Exit Sub
            End If

            ' Estimated from the character length of the mapping text. For example, 1400
            ' characters give 100. Progress below is capped at this value.
            Dim totalCauseMapRows As Integer = CInt(causeMap.CauseMapData.Length / 14)
            RaiseEvent OnProgress(Nothing, totalCauseMapRows)
            RaiseEvent OnProgress("Initializing Cause Map ...", 0)

            ' Dont overwrite existing cause maps without prompting
            '    unless in slient mode
            Dim existingCauseMap As CauseMapSet = New CauseMapSet
            existingCauseMap.Load(conn, causeMap.Name)
            Dim com As SqlClient.SqlCommand
            ' An existing map is recognized when the record loaded by name has the same name.
            If existingCauseMap.Name = causeMap.Name Then
                If Not silentMode Then
                    Dim result As MsgBoxResult = MsgBox( _
                        "Cause map set already exists named " & causeMap.Name & ". Would " & _
                        "you like to replace it?", _
                    MsgBoxStyle.Question Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel)
                    If result <> MsgBoxResult.Yes Then Return
                End If
                ' The existing Id is reused, so the old child rows can be deleted by that Id and
                ' the new rows stored under it.
                causeMap.Id = existingCauseMap.Id
                causeMap.Update(conn)
                ' CauseMap, Cause and CauseMajor rows are deleted in that order, each with a
                ' 2400-second timeout.
                com = New SqlClient.SqlCommand("delete from CauseMap where CauseMapSetId = @CauseMapSetId", conn)
                com.Parameters.Add("@CauseMapSetId", SqlDbType.Int).Value = causeMap.Id
                com.CommandTimeout = 2400
                com.ExecuteNonQuery()
                com = New SqlClient.SqlCommand("delete from Cause where CauseMapSetId = @CauseMapSetId", conn)
                com.Parameters.Add("@CauseMapSetId", SqlDbType.Int).Value = causeMap.Id
                com.CommandTimeout = 2400
                com.ExecuteNonQuery()
                com = New SqlClient.SqlCommand("delete from CauseMajor where CauseMapSetId = @CauseMapSetId", conn)
                com.Parameters.Add("@CauseMapSetId", SqlDbType.Int).Value = causeMap.Id
                com.CommandTimeout = 2400
                com.ExecuteNonQuery()
            Else
                causeMap.Insert(conn)
                ' Reloaded by name after insert, before its Id is used for the child rows.
                causeMap.Load(conn, causeMap.Name)
            End If

            If mCancel Then
                Throw New ApplicationException("Import Canceled")
            End If

            ' Reset on each import, so minors from an earlier map on this instance are never
            ' accepted.
            mMinors = New Hashtable
            RaiseEvent OnProgress("Importing Majors and Minors ...", CInt(totalCauseMapRows * 0.02))
            ' The first entry of Causes is the root element. It is inserted at level 0 with parent
            ' -1.
            Dim majorNode As XmlElement = CType(causeMap.Causes(0), XmlElement)
            InsertMajor(conn, majorNode, causeMap, 0, -1)

            RaiseEvent OnProgress("Importing Cause Map Data ...", CInt(totalCauseMapRows * 0.04))
            ' Starts at 4 percent of the total, so the remaining progress is spread over the
            ' mapping lines.
            Dim currCauseMapRow As Integer = CInt(totalCauseMapRows * 0.04)

            com = New SqlClient.SqlCommand( _
                "insert into CauseMap(Code,MinorCauseId,IcdRevisionId,CauseMapSetId) " & _
                "Values(@Code,@MinorCauseId,@IcdRevisionId,@CauseMapSetId)", conn)
            com.Parameters.Add("@Code", SqlDbType.VarChar, 10)
            com.Parameters.Add("@MinorCauseId", SqlDbType.Int)
            com.Parameters.Add("@IcdRevisionId", SqlDbType.Int)
            com.Parameters.Add("@CauseMapSetId", SqlDbType.Int)

            com.Parameters("@CauseMapSetId").Value = causeMap.Id

            Dim maps As New StringReader(causeMap.CauseMapData)
            Dim line As String = maps.ReadLine
            Dim values() As String


            While Not line Is Nothing
                values = line.Split(CType(",", Char))
                ' Needs at least revision, code and minor. Shorter lines are skipped but still
                ' advance progress.
                If values.Length > 2 Then
                    com.Parameters("@IcdRevisionId").Value = CType(values(0), Integer)
                    values(1) = values(1).Trim
                    ' One trailing dot is removed after trimming, so " 123. " is stored as "123".
                    If values(1).EndsWith(".") Then
                        com.Parameters("@Code").Value = values(1).Substring(0, Len(values(1)) - 1)
                    Else
                        com.Parameters("@Code").Value = values(1)
                    End If
                    com.Parameters("@MinorCauseId").Value = CType(values(2), Integer)

                    ' Minors come from the XML tree inserted above, so a mapping can only point at
                    ' a minor defined in this file.
                    If Not mMinors.ContainsKey(CType(values(2), Integer)) Then
                        Throw New ApplicationException("ICD " & values(1) & " revision " & values(0) & " mapped to undefined minor " & values(2))
                    End If
                    Try
                        com.ExecuteNonQuery()
                    Catch ex As SqlException
                        ' 2627 is the SQL Server unique key violation. Either error is rethrown
                        ' after the message, and rows inserted before it stay.
                        If ex.Number = 2627 Then
                            MsgBox("Cause Map contains a duplicate mapping for ICD " & values(1) & " revision " & values(0), MsgBoxStyle.Critical)
                        Else
                            MsgBox(ex.Message)
                        End If
                        Throw
                    End Try
                End If

                ' Stops at the estimated total, so extra lines do not push progress past it.
                If currCauseMapRow < totalCauseMapRows Then
                    currCauseMapRow = currCauseMapRow + 1
                    RaiseEvent OnProgress("Importing Cause Map Data ...", currCauseMapRow)
                End If
                line = maps.ReadLine
                If mCancel Then
                    Throw New ApplicationException("Import Canceled")
                End If

            End While

        Finally
            If Not sr Is Nothing Then sr.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Inserts one major, then its Minor children, then recurses into child Major and Cancers
    ''' elements at level+1, giving a depth-first insert where every parent precedes its children.
    ''' Each minor goes into mMinors, and mLastMajor tracks the last major inserted.
    ''' </summary>
    Private Sub InsertMajor(ByVal conn As SqlConnection, ByVal majorNode As XmlElement, ByVal mapSet As CauseMapSet, ByVal level As Integer, ByVal parentMajor As Decimal)

        If mCancel Then
            Throw New ApplicationException("Import Canceled")
        End If

        Dim major As New CauseMajor
        major.CauseMapSetId = mapSet.Id
        major.Level = level

        Dim desc As String
        ' The root always gets major number 0, whatever Id it carries.
        If level = 0 Then
            major.Major = 0
            desc = "Causes"
        ElseIf majorNode.LocalName = "Cancers" Then
            ' Numbered half a step after the last inserted major in the walk. For example, if
            ' major 12 was inserted last, this becomes 12.5.
            major.Major = CType(mLastMajor + 0.5, Decimal)
            desc = "Cancers"
        Else
            Dim node As XmlNode = majorNode.SelectSingleNode("Id")
            If node Is Nothing Then Throw New ApplicationException("Missing Id tag for Major cause.")
            major.Major = Convert.ToDecimal(node.InnerText)
            desc = "Major cause " & major.Major.ToString
        End If
        Dim desNode As XmlNode = majorNode.SelectSingleNode("Description")
        If desNode Is Nothing Then Throw New ApplicationException("Missing Description tag for " & desc & ".")
        major.Description = desNode.InnerText
        ' Descriptions are limited to 75 characters and labels to 35, for both majors and minors.
        If major.Description.Length > 75 Then Throw New ApplicationException("Description for Major " & CType(major.Major, String) & " exceeds the 75 characters in length")
        Dim labelNode As XmlNode = majorNode.SelectSingleNode("Label")
        If labelNode Is Nothing Then Throw New ApplicationException("Missing Label tag for " & desc & ".")
        major.Label = labelNode.InnerText
        If major.Label.Length > 35 Then Throw New ApplicationException("Label for Major " & CType(major.Major, String) & " exceeds the 35 characters in length")

        major.ParentMajor = parentMajor

        major.Insert(conn)

        ' Updated before the minors and children are processed, so a Cancers child placed first
        ' under this major is numbered from it.
        mLastMajor = major.Major

        ' We load the minors first to make sure they are 
        '   commited to database first.
        Dim nodes As XmlNodeList = majorNode.SelectNodes("Minor")
        For Each node As XmlNode In nodes

            If mCancel Then
                Throw New ApplicationException("Import Canceled")
            End If

            Dim minor As New CauseMinor
            minor.CauseMapSetId = major.CauseMapSetId
            minor.Major = major.Major
            Dim idNode As XmlNode = node.SelectSingleNode("Id")
            If idNode Is Nothing Then Throw New ApplicationException("Missing Id tag for Minor cause.")
            ' The Id is read as a decimal and rounded by CInt, so "3.0" becomes 3 and "2.5"
            ' becomes 2.
            minor.Minor = CInt(Convert.ToDecimal(idNode.InnerText))

            Dim descNode As XmlNode = node.SelectSingleNode("Description")
            If descNode Is Nothing Then Throw New ApplicationException("Missing Description tag for Minor cause " & minor.Minor.ToString & ".")
            minor.Description = descNode.InnerText
            If minor.Description.Length > 75 Then Throw New ApplicationException("Description for Minor " & CType(minor.Minor, String) & " exceeds the 75 characters in length")

            Dim minorLabelNode As XmlNode = node.SelectSingleNode("Label")
            If minorLabelNode Is Nothing Then Throw New ApplicationException("Missing Label tag for Minor cause " & minor.Minor.ToString & ".")
            minor.Label = minorLabelNode.InnerText
            If minor.Label.Length > 35 Then Throw New ApplicationException("Label for minor " & CType(minor.Minor, String) & " exceeds the 35 characters in length")

            minor.Insert(conn)
            ' Hashtable.Add throws on a repeated key, so a minor id used twice anywhere in the map
            ' stops the import after its row is inserted.
            mMinors.Add(minor.Minor, minor)
        Next

        ' Now load all the majors that are children of this major
        nodes = majorNode.SelectNodes("*")
        ' Only elements named Major or Cancers are recursed into, in document order. Other
        ' elements such as Id, Label and Minor are ignored here.
        For Each node As XmlNode In nodes
            If node.LocalName = "Major" Or node.LocalName = "Cancers" Then
                InsertMajor(conn, CType(node, XmlElement), mapSet, level + 1, major.Major)
            End If
        Next
    End Sub

End Class
