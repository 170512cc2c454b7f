' Imports three sorted text files (persons, their outcomes and their histories) into a study
' database. One thread parses and validates while a second thread writes. Execute reads the person
' file line by line and, for each person, consumes the matching run of outcome and history lines,
' builds one XML document, turns it into a Person and queues it. DatabaseTask dequeues each Person
' on its own connection and inserts it with all its children in one transaction. Failures go to
' the Exceptions table through GenerateException, and totals and eliminations per demographic go
' to ImportStats at the end; one shared flag stops both loops.
Imports System.IO
Imports System.Xml
Imports Ltas.Objects
Imports Ltas.Validation
Imports Ltas.Database
Imports Ltas.Transformation
Imports System.Threading
Imports System.Data.SqlClient

Namespace Import
    
    ''' <summary>
    ''' Execute starts the worker thread itself and joins it before saving stats, so
    ''' EliminationStats, TotalStats and GapFills are complete once Execute returns normally.
    ''' </summary>
    Public Class ImportEngine
        'Events
        Public Event OnProgress(ByVal inFile As String, ByVal progressDescription As String, ByVal percentComplete As Integer)

        'Members
        Private mDelimiter As String
        ''' <summary>
        ''' Shared with the worker thread: set by Cancel, by DatabaseTask on a terminating write
        ''' error and by Execute's failure handler; both loops check it and stop.
        ''' </summary>
        Private mCancel As Boolean
        ''' <summary>
        ''' Demographic texts of the person being processed, set by MapDemographics; they form the
        ''' stats keys and the demographic columns of each exception row, so outcome and history
        ''' exceptions carry their person's values.
        ''' </summary>
        Private mRaceText As String
        Private mGenderText As String
        Private mVitalStatusText As String
        ''' <summary>
        ''' Runs RunDatabaseTask; Execute joins it before saving stats.
        ''' </summary>
        Private mDatabaseThread As Thread
        ''' <summary>
        ''' Holds Person objects: Execute enqueues, DatabaseTask dequeues, and Execute pauses while
        ''' more than 200 are waiting.
        ''' </summary>
        Private mDatabaseQueue As Queue
        ''' <summary>
        ''' Set only after all input files are read and closed; until then the worker treats an
        ''' empty queue as a reason to wait rather than to stop.
        ''' </summary>
        Private mFinish As Boolean
        ''' <summary>
        ''' The history output loop reads this table by integer keys 1 through Count, so it must
        ''' hold consecutive keys starting at 1.
        ''' </summary>
        Private mTemporalStratifiers As Hashtable
        ''' <summary>
        ''' Owned by the worker thread and opened separately, so the two threads never use one
        ''' SqlConnection; DatabaseTask closes it on every exit path.
        ''' </summary>
        Private mStudyConnection As SqlConnection
        Private mGenders As GenderCollection
        Private mRaces As RaceCollection
        ''' <summary>
        ''' Return value of Execute; it starts True and only GenerateException turns it False, when
        ''' it logs a Termination.
        ''' </summary>
        Private mResult As Boolean = True
        'Stats
        Private mEliminationStats As New Hashtable
        ''' <summary>
        ''' Counts records seen per key "VitalStatus:Gender:Race:InFile", the same key format as the
        ''' elimination table above; only Execute's thread writes here, while eliminations are also
        ''' added by the worker.
        ''' </summary>
        Private mTotalStats As New Hashtable
        ''' <summary>
        ''' Number of histories added by FillHistoryGaps over all persons.
        ''' </summary>
        Private mGapFills As Integer = 0

        ''' <summary>
        ''' This is also true after the writer stops the import on an SQL or other write error.
        ''' </summary>
        Public ReadOnly Property IsCanceled() As Boolean
            Get
                Return mCancel
            End Get
        End Property

        ''' <summary>
        ''' Thread entry point: ThreadStart takes no arguments, so this passes the connection that
        ''' Execute stored.
        ''' </summary>
        Public Sub RunDatabaseTask()
            DatabaseTask(mStudyConnection)
        End Sub

        ''' <summary>
        ''' Prepares the five insert commands once, then repeatedly waits for a queued Person and
        ''' writes it. It polls every 100 ms and ends when mCancel is set, or when mFinish is set
        ''' and the queue is empty. A duplicate key rejects that one person and the loop goes on.
        ''' Any other error logs a Termination, sets mCancel so Execute stops reading, and returns.
        ''' </summary>
        Public Sub DatabaseTask(ByVal studyConnection As SqlConnection)
            Dim personInsertCommand As SqlCommand
            Dim outcomeInsertCommand As SqlCommand
            Dim historyInsertCommand As SqlCommand
            Dim personStratifierInsertCommand As SqlCommand
            Dim historyStratifierInsertCommand As SqlCommand

            ' Commands are reused for every person; only their Transaction is reset per person,
            ' and each object's Insert fills the parameters.
            personInsertCommand = Person.PrepareInsertCommand(studyConnection)
            outcomeInsertCommand = Outcome.PrepareInsertCommand(studyConnection)
            historyInsertCommand = History.PrepareInsertCommand(studyConnection)
            personStratifierInsertCommand = PersonStratifier.PrepareInsertCommand(studyConnection)
            historyStratifierInsertCommand = HistoryStratifier.PrepareInsertCommand(studyConnection)

            While Not mCancel
                ' The wait ends on new work, a cancel or finish; the check below tells which.
                While mDatabaseQueue.Count = 0 And Not mCancel And Not mFinish
                    Thread.Sleep(100)
                End While

                ' The queue can only be empty here when mFinish is set, which means the import is
                ' done; on cancel, any persons still queued are left unwritten.
                If mCancel Or mDatabaseQueue.Count = 0 Then
                    studyConnection.Close()
                    Return
                End If

                Dim queuedPerson As Person = DirectCast(mDatabaseQueue.Dequeue(), Person)

                ' One transaction per person, so a person and its stratifiers, outcomes and
                ' histories are committed or rolled back together.
                Dim transaction As SqlTransaction = studyConnection.BeginTransaction()
                Try
                    personInsertCommand.Transaction = transaction
                    queuedPerson.Insert(personInsertCommand)

                    personStratifierInsertCommand.Transaction = transaction
                    For Each stratifier As PersonStratifier In queuedPerson.Stratifiers
                        stratifier.Insert(personStratifierInsertCommand)
                    Next

                    outcomeInsertCommand.Transaction = transaction
                    For Each currentOutcome As Outcome In queuedPerson.Outcomes
                        currentOutcome.Insert(outcomeInsertCommand)
                    Next

                    historyInsertCommand.Transaction = transaction
                    historyStratifierInsertCommand.Transaction = transaction

                    ' Each history's stratifiers are inserted right after that history, within the
                    ' same transaction.
                    For Each currentHistory As History In queuedPerson.Histories
                        currentHistory.Insert(historyInsertCommand)

                        For Each stratifier As HistoryStratifier In currentHistory.Stratifiers
                            stratifier.Insert(historyStratifierInsertCommand)
                        Next

                    Next

                    transaction.Commit()

                Catch ex As Exception
                    ' The failure record is filled below and written only after the rollback.
                    Dim validationFailure As FailedValidation = New FailedValidation
                    ' 2627 is the SQL Server error for a primary or unique key violation. It is
                    ' treated as a duplicate person ID: the person is rejected and the import goes
                    ' on. Any other error ends the import.
                    If TypeOf ex Is SqlException AndAlso DirectCast(ex, SqlException).Number = 2627 Then
                        validationFailure.BadData = queuedPerson.Id ' primary key violation
                        validationFailure.Fields = "Person ID"
                        validationFailure.Action = ValidationAction.Rejection
                        validationFailure.Message = "ID not unique"
                    ElseIf TypeOf ex Is SqlException Then
                        validationFailure.BadData = "?"
                        validationFailure.Fields = "?"
                        validationFailure.Action = ValidationAction.Termination
                        validationFailure.Message = "SQL Error # " & DirectCast(ex, SqlException).Number
                    Else
                        validationFailure.BadData = queuedPerson.Id
                        validationFailure.Fields = "?"
                        validationFailure.Action = ValidationAction.Termination
                        validationFailure.Message = ex.Message
                        Console.Out.WriteLine(ex.Message)
                    End If
                    ' Rollback comes first, and the exception row is then written with no
                    ' transaction so it survives the rollback. The empty Catch keeps a failure
                    ' here from leaving the loop before the Termination check below.
                    Try
                        transaction.Rollback()
                        GenerateException(queuedPerson.Id, "Person", validationFailure, studyConnection, Nothing, 0)
                    Catch ex2 As Exception

                    End Try
                    ' A Termination closes this connection and raises mCancel, which also stops
                    ' Execute's reading loop and its wait on the queue.
                    If validationFailure.Action = ValidationAction.Termination Then
                        studyConnection.Close()
                        mCancel = True
                        Return
                    Else
                        ' A duplicate counts only the person as eliminated; its outcomes and
                        ' histories are not added to the elimination stats.
                        UpdateEliminationStats("Person")
                    End If
                End Try

            End While
            studyConnection.Close()
        End Sub

        ''' <summary>
        ''' Keys each item by its Name, read late-bound, so every item must expose Name; a repeated
        ''' name makes Hashtable.Add throw.
        ''' </summary>
        Private Shared Function HashtableFromArrayList(ByVal list As ArrayList) As Hashtable
            Dim table As New Hashtable
            For Each obj As Object In list
                table.Add(obj.Name, obj)
            Next
            Return table
        End Function

        ''' <summary>
        ''' Returns False if any Termination was logged. The worker starts first, then tables are
        ''' cleared, lookups and fixed stratifiers are built, and the three files are merged person
        ''' by person. When the person file ends or a Termination exits the loop, the files close,
        ''' mFinish lets the worker drain and stop, and Join waits for it. Only then are stats
        ''' saved. Any exception sets mCancel, closes the readers and is rethrown.
        ''' </summary>
        Public Function Execute(ByVal systemConnection As SqlConnection, ByVal studyConnection As SqlConnection, ByVal study As Study) As Boolean

            ' Enqueue, Dequeue and Count are called from two threads, so the queue is wrapped. The
            ' 100 is only a starting capacity; the working bound is the 200-item wait further
            ' down.
            mDatabaseQueue = Queue.Synchronized(New Queue(100))
            ' The worker gets its own connection to the same database, while the caller's
            ' studyConnection stays with this thread for clearing, stratifiers and exception rows.
            mStudyConnection = DatabaseEngine.OpenStudyConnection(studyConnection.Database)
            mDatabaseThread = New Thread(AddressOf RunDatabaseTask)
            ' The worker starts before any person exists and polls until the first Person is
            ' queued.
            mDatabaseThread.Start()
            'new fixed stratifiers
            Dim fixedStratifiers As FixedStratifierCollection
            'lines
            Dim outcomeLine As String
            Dim historyLine As String
            'line numbers
            Dim personLineNo As Integer
            Dim outcomeLineNo As Integer
            Dim historyLineNo As Integer
            'fields
            Dim personFields() As String
            Dim outcomeFields() As String
            Dim historyFields() As String
            'ids
            Dim personId As String
            Dim outcomeId As String
            'files
            Dim personsIn As StreamReader = Nothing
            Dim outcomesIn As StreamReader = Nothing
            Dim historiesIn As StreamReader = Nothing
            ' transformers
            Dim personTransformers As Hashtable
            Dim outcomeTransformers As Hashtable
            Dim historyTransformers As Hashtable
            ' columns
            Dim personColumns As Hashtable
            Dim outcomeColumns As Hashtable
            Dim historyColumns As Hashtable
            ' person file stats
            Dim fileLine As String
            Dim lineLength As Long
            Dim lineTotal As Long
            Dim info As FileInfo

            'event
            RaiseEvent OnProgress("Person", "Preparing database for import", 0)

            'clear the database
            DatabaseEngine.ClearTable(studyConnection, "HistoryCell", True, False)
            ' Each run starts from empty tables: the data, exceptions and stats of an earlier
            ' import are all removed, with history-level tables cleared before Person.
            DatabaseEngine.ClearTable(studyConnection, "HistoryStratifier", True, False)
            DatabaseEngine.ClearTable(studyConnection, "TemporalGroup", True, False)
            DatabaseEngine.ClearTable(studyConnection, "TemporalCategory", False, False)
            DatabaseEngine.ClearTable(studyConnection, "TemporalStratifier", False, False)
            DatabaseEngine.ClearTable(studyConnection, "Agent", False, False)
            DatabaseEngine.ClearTable(studyConnection, "History", False, False)
            DatabaseEngine.ClearTable(studyConnection, "Outcome", False, True)
            DatabaseEngine.ClearTable(studyConnection, "PersonStratifier", True, False)
            DatabaseEngine.ClearTable(studyConnection, "FixedGroup", True, False)
            DatabaseEngine.ClearTable(studyConnection, "FixedCategory", False, False)
            DatabaseEngine.ClearTable(studyConnection, "FixedStratifier", False, False)
            DatabaseEngine.ClearTable(studyConnection, "Person", False, False)
            DatabaseEngine.ClearTable(studyConnection, "Exceptions", True, True)
            DatabaseEngine.ClearTable(studyConnection, "ImportStats", True, False)

            'load columns hash tables
            personColumns = HashtableFromArrayList(study.ImportOptions.PersonColumns)
            ' Column tables are keyed by column name; each column's Number is its 1-based index
            ' into the split fields.
            outcomeColumns = HashtableFromArrayList(study.ImportOptions.OutcomeColumns)
            historyColumns = HashtableFromArrayList(study.ImportOptions.HistoryColumns)
            'load transforms hash tables
            personTransformers = Person.GetTransforms(systemConnection, study)
            outcomeTransformers = Outcome.GetTransforms(systemConnection, study)
            historyTransformers = History.GetTransforms(systemConnection, study)
            'compute counters for file
            info = New FileInfo(ImportOptions.FullyQualifyFile(study.ImportOptions.PersonFile))
            ' The file length in bytes is the denominator of the progress percentage.
            lineTotal = info.Length
            Try
            'open files
            personsIn = New StreamReader(ImportOptions.FullyQualifyFile(study.ImportOptions.PersonFile))
            ' All three readers stay open for the whole merge.
            outcomesIn = New StreamReader(ImportOptions.FullyQualifyFile(study.ImportOptions.OutcomeFile))
            historiesIn = New StreamReader(ImportOptions.FullyQualifyFile(study.ImportOptions.HistoryFile))
            'initialize line numbers
            personLineNo = 1
            outcomeLineNo = 1
            historyLineNo = 1
            'set delimiter
            If study.ImportOptions.FileFormat = "Delimited" Then
                mDelimiter = study.ImportOptions.Delimiter
            Else
                ' Nothing compares equal to an empty string in VB, so SplitLine takes its
                ' fixed-width branch.
                mDelimiter = Nothing
            End If
            'initialize cancel flag
            mCancel = False
            'initialize import id
            Dim importId As Integer = 1
            'get genders
            mGenders = study.GenderCategories
            'get races
            mRaces = study.RaceCategories
            'load temporal stratifiers
            mTemporalStratifiers = History.GetStratifiers(studyConnection, study.ImportOptions)

            ' Fixed stratifiers come from person columns flagged Stratify, with IDs 1, 2, 3
            ' assigned in the Values order of personColumns. The person stratifier XML below
            ' numbers the same columns in the same order, so its StratifierID matches the ID
            ' stored here as long as personColumns is unchanged in between.
            fixedStratifiers = New FixedStratifierCollection
            Dim fixedStratifierInsertCommand As SqlCommand = FixedStratifier.PrepareInsertCommand(studyConnection)

            Dim id As Integer = 1
            For Each coreColumn As ImportColumn In personColumns.Values
                If coreColumn.Stratify Then
                    Dim newStratifier As New FixedStratifier
                    newStratifier.Id = id
                    newStratifier.Name = coreColumn.Name
                    newStratifier.Description = coreColumn.Label
                    newStratifier.Insert(fixedStratifierInsertCommand)
                    fixedStratifiers.Add(newStratifier.Id, newStratifier)
                    id = id + 1
                End If
            Next
            fixedStratifierInsertCommand = Nothing

            ' The following code has been rewritten to optimize the import of people.  It removes the need
            ' to read the whole outcome and history files into memory.  It has been modified to take advantage
            ' of the organization and sort orders of the input files.  In essence, it demands the input files
            ' be sorted as follows:

            ' Person:   ascending ID
            ' Outcome:  ascending ID, then descending date, then ascending code
            ' History:  ascending ID, then ascending entry date, then ascending revision date 

            ' For each possible person record, all matching outcome records and matching history records are found,
            ' processed, and the three records are written to the database together.  No record is preserved in
            ' memory once the person record is imported. 


            'read first line of each file
            fileLine = personsIn.ReadLine()
            ' Each reader is primed with one line of lookahead; the loops below read further only
            ' after that line is used or discarded.
            outcomeLine = outcomesIn.ReadLine
            historyLine = historiesIn.ReadLine
            'initialize length of person file read
            lineLength = 0
            'loop til we read all lines of person file
            Dim lastPersonId As String = ""
            ' These hold the last person ID matched in each child file; a child ID below it means
            ' that file is out of order.
            Dim lastHistoryPersonId As String = ""
            Dim lastOutcomePersonId As String = ""

            ' The worker also raises mCancel on a fatal write error, so the merge stops after the
            ' current person.
            While Not fileLine Is Nothing And Not mCancel
                'increment amount of person file read
                lineLength += Len(fileLine) + 2
                'establish an xml stream for the person record
                Dim personText As New StringWriter
                ' The length added above counts two terminator characters per line, so the total
                ' tracks bytes read: with 500 bytes of a 2,000-byte file read, progress shows 25
                ' percent. Each person gets a fresh XML document holding its fields, stratifiers
                ' and matched children; Person.ImportXml parses it after both child loops finish.
                Dim personXml As New XmlTextWriter(personText)
                personXml.WriteStartDocument()
                personXml.WriteStartElement("Person")
                'process the person
                personFields = SplitLine(personColumns, fileLine, mDelimiter)
                Dim idColumn As ImportColumn = personColumns.Item("ID")
                ' The ID column is required; because Number is 1-based, Number 1 reads fields(0).
                personId = personFields(idColumn.Number - 1)

                'assume person will pass initial validation
                Dim processPerson As Boolean = True

                'person record sort test
                If personId < lastPersonId And Not lastPersonId = "" Then
                    ' IDs are compared as strings, so the files must be sorted as text: "10" sorts
                    ' before "9", and a numeric order that puts 9 before 10 ends the import here.
                    ' The first person is not tested because lastPersonId starts empty.
                    Dim validationFailure As New FailedValidation
                    validationFailure.Action = ValidationAction.Termination
                    validationFailure.Message = "Person records not sorted"
                    validationFailure.Fields = "PersonID"
                    validationFailure.BadData = personId
                    GenerateException(CType(personTransformers.Item("ID"), DataTransformer).TransformedValue, "Person", validationFailure, studyConnection, Nothing, personLineNo)
                    ' Exit While leaves the person loop, so the import stops without queuing this
                    ' person or any later one.
                    Exit While
                Else
                    lastPersonId = personId
                End If

                'transform fields
                For Each column As ImportColumn In personColumns.Values
                    ' Stratify columns are never transformed; their raw trimmed text is written as
                    ' the person stratifier values.
                    If Not column.Stratify Then
                        Dim transformer As DataTransformer = DirectCast(personTransformers.Item(column.Name), DataTransformer)
                        ' Each transformer object is reused for every line and keeps its last
                        ' TransformedValue, IsValid and Action. Transform also receives all the
                        ' columns and fields, so a rule can consult other fields of the same line.
                        transformer.Transform(personFields(column.Number - 1), systemConnection, personColumns, personFields)
                    End If
                Next

                'map demographics
                MapDemographics(DirectCast(personTransformers.Item("DeceasedFlag"), DataTransformer).TransformedValue, DirectCast(personTransformers.Item("RaceCode"), DataTransformer).TransformedValue, DirectCast(personTransformers.Item("GenderCode"), DataTransformer).TransformedValue)


                ' test validity of fields
                Dim transformer1 As DataTransformer

                ' Demographics were mapped just above, before any exception is written, so this
                ' person's exception rows and stats carry its own vital status, race and gender.
                For Each column As ImportColumn In personColumns.Values
                    If Not column.Stratify Then
                        transformer1 = DirectCast(personTransformers.Item(column.Name), DataTransformer)
                        If Not transformer1.IsValid Then
                            GenerateException(CType(personTransformers.Item("ID"), DataTransformer).TransformedValue, "Person", transformer1, studyConnection, Nothing, personLineNo)
                            ' A rejection or exclusion still lets the loop log every other invalid
                            ' field. The outcome and history lines for this ID are still read and
                            ' consumed below, so the merge stays aligned.
                            Select Case transformer1.Action
                                Case ValidationAction.Rejection, ValidationAction.Exclusion
                                    processPerson = False
                                Case ValidationAction.Termination
                                    ' Exit While here, and in the child loops, leaves the outer
                                    ' person loop, not just the inner For or Do.
                                    Exit While
                            End Select
                        End If
                    End If
                Next

                'write person data to xml
                If processPerson Then
                    'write coreColumns
                    personXml.WriteStartElement("Line")
                    personXml.WriteString(personLineNo)
                    personXml.WriteEndElement()

                    For Each column As ImportColumn In personColumns.Values
                        If Not column.Stratify Then
                            Dim transformer As DataTransformer = DirectCast(personTransformers.Item(column.Name), DataTransformer)
                            ' At this point every invalid field has only a Warning or Redemption
                            ' action. An invalid field with an empty value is left out of the XML
                            ' entirely, while one with any value is written as transformed.
                            If transformer.IsValid Or transformer.TransformedValue <> "" Then
                                personXml.WriteStartElement(column.Name)
                                personXml.WriteString(transformer.TransformedValue)
                                personXml.WriteEndElement()
                            End If
                        End If
                    Next
                    'write stratifiers
                    personXml.WriteStartElement("Stratifiers")
                    ' Numbered 1 upward in the same order as the fixed stratifier IDs created
                    ' before the loop.
                    Dim stratifierId As Integer = 1
                    For Each column As ImportColumn In personColumns.Values
                        If column.Stratify Then
                            personXml.WriteStartElement("PersonStratifier")
                            personXml.WriteStartElement("PersonID")
                            personXml.WriteString(personId)
                            personXml.WriteEndElement()
                            personXml.WriteStartElement("StratifierID")
                            personXml.WriteString(stratifierId)
                            personXml.WriteEndElement()
                            personXml.WriteStartElement("Value")
                            personXml.WriteString(personFields(column.Number - 1).Trim)
                            personXml.WriteEndElement()
                            personXml.WriteEndElement()
                            stratifierId += 1
                        End If
                    Next
                    personXml.WriteEndElement()
                Else 'Failed validation
                    ' This person's outcomes and histories are still read below, and with
                    ' processPerson False each is counted as eliminated there.
                    UpdateEliminationStats("Person")
                End If
                'process the outcomes
                personXml.WriteStartElement("Outcomes")
                'read until outcome has a higher id
                Do While Not outcomeLine Is Nothing
                    ' An outcome whose ID equals the current person's is processed. An ID below
                    ' the last matched outcome ID ends the import. A blank ID, or one below the
                    ' current person, is logged as a rejection and skipped. A higher ID stays
                    ' buffered for a later person. Example: with persons 100 and 102 and outcomes
                    ' 100, 101 and 102, outcome 101 is rejected as "No matching person" while 102
                    ' is current.
                    Dim processOutcome As Boolean = True
                    outcomeFields = SplitLine(outcomeColumns, outcomeLine, mDelimiter)
                    Dim outcomeIdColumn As ImportColumn = outcomeColumns.Item("PersonID")
                    outcomeId = outcomeFields(outcomeIdColumn.Number - 1)
                    'check if outcome matches person
                    If outcomeId <> personId Then
                        'test whether it is an earlier outcome or a later outcome
                        If outcomeId < lastOutcomePersonId Then
                            Dim validationFailure As New FailedValidation
                            validationFailure.Action = ValidationAction.Termination
                            validationFailure.Message = "Outcome records not sorted"
                            validationFailure.Fields = "PersonID"
                            validationFailure.BadData = outcomeFields(outcomeIdColumn.Number - 1)
                            ' we want the person id, not the outcome id here.
                            GenerateException(DirectCast(personTransformers.Item("ID"), DataTransformer).TransformedValue, "Outcome", validationFailure, studyConnection, Nothing, outcomeLineNo)
                            Exit While
                        ElseIf outcomeId = "" Then
                            Dim validationFailure As New FailedValidation
                            validationFailure.Action = ValidationAction.Rejection
                            validationFailure.Message = "Missing required field"
                            validationFailure.Fields = "PersonID"
                            validationFailure.BadData = outcomeFields(outcomeIdColumn.Number - 1)

                            ' we want the person id, not the outcome id here.
                            GenerateException(DirectCast(personTransformers.Item("ID"), DataTransformer).TransformedValue, "Outcome", validationFailure, studyConnection, Nothing, outcomeLineNo)
                            outcomeLine = outcomesIn.ReadLine
                            outcomeLineNo += 1
                        ElseIf outcomeId < personId Then
                            Dim validationFailure As New FailedValidation
                            validationFailure.Action = ValidationAction.Rejection
                            validationFailure.Message = "No matching person"
                            validationFailure.Fields = "PersonID"
                            validationFailure.BadData = outcomeFields(outcomeIdColumn.Number - 1)

                            ' we want the person id, not the outcome id here.
                            GenerateException(DirectCast(personTransformers.Item("ID"), DataTransformer).TransformedValue, "Outcome", validationFailure, studyConnection, Nothing, outcomeLineNo)
                            outcomeLine = outcomesIn.ReadLine
                            outcomeLineNo += 1
                        Else
                            ' A higher ID is left unread so it can be matched against a later person.
                            Exit Do
                        End If
                        ' Continue Do re-examines the newly read line; the Exit Do branch leaves
                        ' the loop without reading.
                        Continue Do
                    End If
                    'outcome matches person - save the outcome id and process
                    lastOutcomePersonId = outcomeId

                    'process the outcome
                    For Each column As ImportColumn In outcomeColumns.Values

                        ' Every outcome column is transformed, including Stratify ones, unlike
                        ' person and history columns.
                        transformer1 = DirectCast(outcomeTransformers.Item(column.Name), DataTransformer)

                        'allow null occurrence dates for when personFile and outcomeFile are the same

                        transformer1.Transform(outcomeFields(column.Number - 1), systemConnection, outcomeColumns, outcomeFields)

                        ' When the person and outcome files are the same, the outcome reader reads
                        ' the person lines too. A missing OccurrenceDate then drops that outcome
                        ' without an exception row, but it is still counted as eliminated.
                        If study.ImportOptions.PersonFile = study.ImportOptions.OutcomeFile And _
                        column.Name = "OccurrenceDate" And _
                        transformer1.Message = "Missing value" And _
                        Not transformer1.IsValid Then
                            processOutcome = False
                        ElseIf Not transformer1.IsValid Then
                            GenerateException(CType(personTransformers.Item("ID"), DataTransformer).TransformedValue, "Outcome", transformer1, studyConnection, Nothing, outcomeLineNo)
                            Select Case transformer1.Action
                                Case ValidationAction.Exclusion, ValidationAction.Rejection
                                    processOutcome = False
                                Case ValidationAction.Termination
                                    Exit While
                            End Select
                        End If

                    Next

                    ' Every matched outcome line is counted in the totals, whether it is written
                    ' or dropped; drops are added to eliminations separately.
                    UpdateTotalStats("Outcome")
                    'write outcome data to xml
                    If processPerson And processOutcome Then

                        ' Outcomes of a rejected person are never written; the Else branch counts
                        ' them as eliminated.
                        personXml.WriteStartElement("Outcome")
                        'write coreColumns
                        personXml.WriteStartElement("Line")
                        personXml.WriteString(outcomeLineNo)
                        personXml.WriteEndElement()
                        For Each column As ImportColumn In outcomeColumns.Values
                            personXml.WriteStartElement(column.Name)
                            Dim transformer As DataTransformer = DirectCast(outcomeTransformers.Item(column.Name), DataTransformer)
                            personXml.WriteString(transformer.TransformedValue)
                            personXml.WriteEndElement()
                        Next

                        personXml.WriteEndElement()
                    Else
                        UpdateEliminationStats("Outcome")
                    End If

                    'read next outcome
                    outcomeLine = outcomesIn.ReadLine()
                    outcomeLineNo += 1
                Loop

                personXml.WriteEndElement()
                ' write the histories
                Dim historyExceptions As Integer = 0
                ' Counts this person's history lines that were not written, for the
                ' multiple-exception warning after the loop.
                personXml.WriteStartElement("Histories")

                Do While Not historyLine Is Nothing
                    ' The same merge rules as for outcomes apply here, checked against the history
                    ' file's own last matched ID.
                    Dim processHistory As Boolean = True
                    historyFields = SplitLine(historyColumns, historyLine, mDelimiter)
                    Dim historyIdColumn As ImportColumn = historyColumns.Item("PersonID")

                    ' As with outcomes, blank and orphaned history lines fall through to the next
                    ' read. Every one of them before the next higher ID is consumed while this
                    ' person is current.
                    If historyFields(historyIdColumn.Number - 1) <> personId Then
                        If historyFields(historyIdColumn.Number - 1) < lastHistoryPersonId Then
                            Dim validationFailure As New FailedValidation
                            validationFailure.Action = ValidationAction.Termination
                            validationFailure.Message = "History records not sorted"
                            validationFailure.Fields = "PersonID"
                            validationFailure.BadData = historyFields(historyIdColumn.Number - 1)
                            ' we want the person id, not the history id here.
                            GenerateException(CType(personTransformers.Item("ID"), DataTransformer).TransformedValue, "History", validationFailure, studyConnection, Nothing, historyLineNo)
                            Exit While
                        ElseIf historyFields(historyIdColumn.Number - 1) = "" Then
                            Dim validationFailure As New FailedValidation

                            validationFailure.Action = ValidationAction.Rejection
                            validationFailure.Message = "Missing required field"
                            validationFailure.Fields = "PersonID"
                            validationFailure.BadData = historyFields(historyIdColumn.Number - 1)
                            ' we want the person id, not the history id here.
                            GenerateException(CType(personTransformers.Item("ID"), Transformation.DataTransformer).TransformedValue, "History", validationFailure, studyConnection, Nothing, historyLineNo)

                        ElseIf historyFields(historyIdColumn.Number - 1) < personId Then
                            Dim validationFailure As New FailedValidation
                            validationFailure.Action = ValidationAction.Rejection
                            validationFailure.Message = "No matching person"
                            validationFailure.Fields = "PersonID"
                            validationFailure.BadData = historyFields(historyIdColumn.Number - 1)
                            ' we want the person id, not the history id here.
                            GenerateException(CType(personTransformers.Item("ID"), Transformation.DataTransformer).TransformedValue, "History", validationFailure, studyConnection, Nothing, historyLineNo)
                        Else
                            ' Will leave the loop if person not found
                            Exit Do
                        End If
                    Else
                        ' Person found using default order

                        ' Save last person id processed
                        lastHistoryPersonId = personId

                        Dim transformer2 As DataTransformer

                        ' Stratify history columns are not transformed; temporal stratifier values
                        ' are read from the raw split fields.
                        For Each column As ImportColumn In historyColumns.Values
                            If Not column.Stratify Then
                                transformer2 = DirectCast(historyTransformers.Item(column.Name), DataTransformer)
                                transformer2.Transform(historyFields(column.Number - 1), systemConnection, historyColumns, historyFields)
                                If Not transformer2.IsValid Then
                                    GenerateException(CType(personTransformers.Item("ID"), Transformation.DataTransformer).TransformedValue, "History", transformer2, studyConnection, Nothing, historyLineNo)
                                    Select Case transformer2.Action
                                        Case ValidationAction.Rejection, ValidationAction.Exclusion
                                            processHistory = False
                                        Case ValidationAction.Termination
                                            ' Exit While leaves the person loop.
                                            Exit While
                                    End Select
                                End If
                            End If
                        Next

                        'validate required temporal stratifiers
                        UpdateTotalStats("History")

                        ' Stratifier checks run only on histories that passed field validation.
                        ' One FailedValidation object is reused, and its Message, BadData and
                        ' Fields are overwritten for each failing stratifier.
                        If processHistory Then

                            Dim validationFailure As New FailedValidation
                            validationFailure.Action = ValidationAction.Rejection

                            For Each stratifier As TemporalStratifier In mTemporalStratifiers.Values
                                ' Each stratifier's Column names the history column whose raw
                                ' field is checked.
                                Dim stratifierColumn As ImportColumn = CType(historyColumns.Item(stratifier.Column), ImportColumn)

                                ' "XL" values must convert to a non-negative number. "2.5" passes;
                                ' "abc" fails conversion, becomes -1 and gives "Invalid value", as
                                ' does "-3"; a blank field gives "Stratifier is blank".
                                If stratifier.StratifierType = "XL" Then
                                    Dim valueIndex As Single
                                    Try
                                        ' Assigning the string to a Single converts it at run
                                        ' time, and a non-numeric or blank string throws one of
                                        ' the two exceptions caught below.
                                        valueIndex = historyFields(stratifierColumn.Number - 1)
                                    Catch ex As InvalidCastException
                                        valueIndex = -1
                                    Catch ex2 As FormatException
                                        valueIndex = -1
                                    End Try
                                    If valueIndex < 0 Then
                                        If (historyFields(stratifierColumn.Number - 1).Trim = "") Then
                                            validationFailure.Message = "Stratifier is blank"
                                        Else
                                            validationFailure.Message = "Invalid value"
                                        End If
                                        validationFailure.BadData = historyFields(stratifierColumn.Number - 1)
                                        validationFailure.Fields = stratifier.Name
                                        GenerateException(CType(personTransformers.Item("ID"), Transformation.DataTransformer).TransformedValue, "History", validationFailure, studyConnection, Nothing, historyLineNo)
                                        processHistory = False
                                    End If
                                ElseIf stratifier.StratifierType = "CAT" Then
                                    ' "CAT" stratifiers only need a non-blank value; other types
                                    ' besides "XL" are not checked here.
                                    If (historyFields(stratifierColumn.Number - 1).Trim = "") Then
                                        validationFailure.Message = "Stratifier is blank"
                                        validationFailure.BadData = historyFields(stratifierColumn.Number - 1)
                                        validationFailure.Fields = stratifier.Name
                                        GenerateException(CType(personTransformers.Item("ID"), Transformation.DataTransformer).TransformedValue, "History", validationFailure, studyConnection, Nothing, historyLineNo)
                                        processHistory = False
                                    End If
                                End If
                            Next
                        End If
                        'write history data to xml
                        If processPerson And processHistory Then
                            ' save the matched history
                            personXml.WriteStartElement("History")
                            'write coreColumns
                            personXml.WriteStartElement("Line")
                            personXml.WriteString(historyLineNo)
                            personXml.WriteEndElement()
                            For Each column As ImportColumn In historyColumns.Values
                                If Not column.Stratify Then
                                    personXml.WriteStartElement(column.Name)
                                    Dim transformer As DataTransformer = DirectCast(historyTransformers.Item(column.Name), DataTransformer)
                                    personXml.WriteString(transformer.TransformedValue)
                                    personXml.WriteEndElement()
                                End If
                            Next

                            ' now add all the temporal stratifiers
                            personXml.WriteStartElement("Stratifiers")

                            ' Reads stratifiers by integer keys 1 to Count, so the table must hold
                            ' exactly those keys; "GCAT" entries are skipped and not written.
                            For i As Integer = 1 To mTemporalStratifiers.Count
                                Dim stratifier As TemporalStratifier = DirectCast(mTemporalStratifiers(i), TemporalStratifier)
                                Dim column As ImportColumn = DirectCast(historyColumns.Item(stratifier.Column), ImportColumn)

                                ' Do not write the group stratifiers to the database
                                If stratifier.StratifierType <> "GCAT" Then
                                    personXml.WriteStartElement("HistoryStratifier")
                                    personXml.WriteStartElement("StratifierID")
                                    personXml.WriteString(stratifier.Id)
                                    personXml.WriteEndElement()

                                    Select Case stratifier.StratifierType
                                        ' "CAT" values are written as text; every other type is
                                        ' written as a double, with 1 for a column whose Number is
                                        ' -1.
                                        Case "CAT"
                                            personXml.WriteStartElement("StringValue")
                                            personXml.WriteString(historyFields(column.Number - 1))
                                            personXml.WriteEndElement()
                                        Case Else
                                            personXml.WriteStartElement("DoubleValue")
                                            ' Write 1 if group
                                            If column.Number = -1 Then
                                                personXml.WriteString("1")
                                            Else
                                                personXml.WriteString(historyFields(column.Number - 1))
                                            End If
                                            personXml.WriteEndElement()
                                    End Select
                                    personXml.WriteEndElement()

                                End If
                            Next
                            ' Closes Stratifiers and then the History element.
                            personXml.WriteEndElement()
                            personXml.WriteEndElement()
                        Else
                            ' Counted whenever the history is not written, including the histories
                            ' of a rejected person.
                            historyExceptions += 1
                            UpdateEliminationStats("History")
                        End If

                    End If

                    'read next history
                    historyLine = historiesIn.ReadLine()
                    historyLineNo += 1
                Loop

                'check for multiple history exceptions for this person
                If historyExceptions > 1 Then
                    ' A person with two or more unwritten histories gets a single Warning row,
                    ' logged with the history line number where the loop stopped.
                    Dim validationFailure As New FailedValidation
                    validationFailure.Action = ValidationAction.Warning
                    validationFailure.Message = "> 1 history exception"
                    validationFailure.BadData = ""
                    validationFailure.Fields = ""
                    GenerateException(CType(personTransformers.Item("ID"), Transformation.DataTransformer).TransformedValue, "History", validationFailure, studyConnection, Nothing, historyLineNo)
                End If

                ' Closes Histories and then Person before the document ends.
                personXml.WriteEndElement()
                personXml.WriteEndElement()
                personXml.WriteEndDocument()
                personXml.Close()
                ' The writer is closed before ToString, so the XML text is complete.
                personText.Close()
                'import person
                If processPerson Then
                    'import person from xml
                    Dim newPerson As Person = DirectCast(Person.ImportXml(personText.ToString()), Person)
                    ' The counts taken before validation let the stats below record any histories
                    ' and outcomes that validation removes.
                    Dim histories As Integer = newPerson.Histories.Count
                    Dim outcomes As Integer = newPerson.Outcomes.Count
                    'validate person
                    For Each validation As FailedValidation In newPerson.GetFailedValidations(systemConnection, fixedStratifiers, mTemporalStratifiers, study)
                        ' Each failure names its own file and line. Only a Person-level rejection
                        ' or exclusion drops the whole person; child-level ones do not change
                        ' processPerson here.
                        GenerateException(newPerson.Id, validation.InFile, validation, studyConnection, Nothing, validation.Line)
                        Select Case validation.Action
                            Case ValidationAction.Rejection, ValidationAction.Exclusion
                                'toss out related occurrences and redemptions
                                'toss out related and histories
                                'toss out entire person
                                If (validation.InFile = "Person") Then
                                    processPerson = False
                                End If
                            Case ValidationAction.Termination
                                ' Exits the person loop.
                                Exit While
                        End Select
                    Next

                    'update stats
                    If newPerson.Histories.Count < histories Then UpdateEliminationStats("History", histories - newPerson.Histories.Count)
                    ' Example: 5 histories parsed and 3 left after validation adds 2 to the
                    ' History eliminations; outcomes are counted the same way.
                    If newPerson.Outcomes.Count < outcomes Then UpdateEliminationStats("Outcome", outcomes - newPerson.Outcomes.Count)

                    If processPerson Then
                        ' impute the histories
                        Dim priorHistoryCount As Integer = newPerson.Histories.Count
                        ' importId is replaced by FillHistoryGaps' return value and passed to the
                        ' next person's call, so numbering continues across persons.
                        importId = newPerson.FillHistoryGaps(study.ImportOptions, mTemporalStratifiers, importId)

                        ' Gap fills are counted as growth in the history list: 4 histories before
                        ' and 7 after adds 3.
                        updateGapFills(newPerson.Histories.Count - priorHistoryCount)

                        ' Reading pauses while more than 200 persons are waiting, which bounds
                        ' memory; a cancel from either thread ends the wait.
                        While mDatabaseQueue.Count > 200 And Not mCancel
                            Thread.Sleep(100)
                        End While

                        ' After a cancel the person is dropped rather than queued.
                        If Not mCancel Then
                            mDatabaseQueue.Enqueue(newPerson)
                        End If

                        ' Deceased is changed to Alive when the parsed person's flag is false, so
                        ' the Person total below uses that status.
                        If (mVitalStatusText = "Deceased") And (Not newPerson.DeceasedFlag) Then
                            mVitalStatusText = "Alive"
                        End If

                    Else
                        ' A person dropped by validation is counted as eliminated together with
                        ' all its remaining histories and outcomes.
                        UpdateEliminationStats("Person")
                        UpdateEliminationStats("History", newPerson.Histories.Count)
                        UpdateEliminationStats("Outcome", newPerson.Outcomes.Count)
                    End If
                End If
                ' Every person line that reaches here is counted, including persons dropped
                ' earlier; a Termination skips this count for its line.
                UpdateTotalStats("Person")
                fileLine = personsIn.ReadLine()
                personLineNo = personLineNo + 1
                ' fire off progress event every 10 lines
                If personLineNo Mod 10 = 1 Then
                    ' personLineNo has already been incremented, so this fires when it reaches 11,
                    ' 21, 31 and so on, that is after every ten person lines.
                    RaiseEvent OnProgress("Person", (personLineNo + outcomeLineNo + historyLineNo) & " records processed", CInt(((lineLength * 100) / lineTotal)))
                End If
            End While

            'final event
            RaiseEvent OnProgress("Person", (personLineNo + outcomeLineNo + historyLineNo) & " records processed", CInt(((lineLength * 100) / lineTotal)))

            'close files
            personsIn.Close()
            outcomesIn.Close()
            historiesIn.Close()
            'finish
            mFinish = True
            ' With mFinish set, the worker stops once the queue is empty. This loop only waits and
            ' reports progress, and a cancel ends it early.
            While mDatabaseQueue.Count > 0 And Not mCancel
                Thread.Sleep(100)
                RaiseEvent OnProgress("Person", "Finalizing database operations ...", 100)

            End While
            ' Join waits until the worker has closed its connection, so every queued person is
            ' either written or abandoned before stats are saved.
            mDatabaseThread.Join()

            ' Save the import stats
            SaveImportStats(studyConnection)
            'signal return value
            Return mResult
            Catch
                ' Raising mCancel makes the worker stop and close its connection. Readers still
                ' open are closed before the exception is rethrown; the worker is not joined here.
                mCancel = True
                If Not personsIn Is Nothing Then personsIn.Close()
                If Not outcomesIn Is Nothing Then outcomesIn.Close()
                If Not historiesIn Is Nothing Then historiesIn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Stops both loops at their next check; persons still queued are not written, and Execute
        ''' still joins the worker and saves the stats gathered so far.
        ''' </summary>
        Public Sub Cancel()
            mCancel = True
        End Sub

        ''' <summary>
        ''' Returns fields indexed by column Number - 1. Delimited mode splits on the named
        ''' delimiter, trims each field and strips one leading and one trailing double quote, so
        ''' "Smith" becomes Smith; a quoted "a,b" still splits into a and b. Fixed-width mode cuts
        ''' each column from its 1-based Position and Width.
        ''' </summary>
        Public Shared Function SplitLine(ByVal columns As Hashtable, ByVal line As String, ByVal delimiter As String) As String()

            Dim fields() As String
            Dim i As Integer
            Dim fieldList As String()

            ' Both Nothing and "" select the fixed-width branch.
            If delimiter <> "" Then
                'delimited file   comma, semicolon, tab
                Select Case delimiter
                    Case "Comma"
                        fields = line.Split(CType(",", Char))
                    Case "Semicolon"
                        fields = line.Split(CType(";", Char))
                    Case "Tab"
                        fields = line.Split(CType(vbTab, Char))
                    Case Else
                        fields = Nothing
                End Select

                For col As Integer = LBound(fields) To UBound(fields)
                    fields(col) = fields(col).Trim
                    If Len(fields(col)) > 0 Then
                        If fields(col).Substring(0, 1) = Chr(34) Then
                            fields(col) = fields(col).Substring(1)
                        End If
                        If fields(col).Substring(fields(col).Length - 1) = Chr(34) Then
                            fields(col) = fields(col).Substring(0, fields(col).Length - 1)
                        End If
                    End If
                Next col

                'handle lines with missing trailing columns
                If fields.Length < columns.Count Then
                    ' New String(n) {} has upper bound n, so this array holds columns.Count + 1
                    ' elements, and fields past the line's end are filled with "". Example: 3
                    ' fields for 5 columns gives six slots, with indices 3 and 4 set to "".
                    fieldList = New String(columns.Count) {}
                    fields.CopyTo(fieldList, 0)
                    For i = fields.Length To columns.Count - 1
                        fieldList(i) = ""
                    Next
                    Return fieldList
                Else
                    Return fields
                End If
            Else
                'non-delimited file 
                fieldList = New String(columns.Count) {}
                ' Sized the same way as above; stratifier columns with Position -1 are left as
                ' Nothing.
                For Each column As ImportColumn In columns.Values
                    If column.Position = -1 Then
                        'column is a stratifier - do nothing
                    ElseIf column.Position = 0 Or column.Position > Len(line) Then
                        'column is missing
                        fieldList(column.Number - 1) = ""
                    ElseIf column.Position + column.Width > Len(line) Then
                        'column is present but overran the end of the line
                        fieldList(column.Number - 1) = Mid(line, column.Position).Trim
                    Else
                        ' Example: Position 5 with Width 3 takes characters 5 to 7. On a
                        ' 20-character line, Position 15 with Width 10 overruns, so the branch
                        ' above takes characters 15 to 20 instead.
                        fieldList(column.Number - 1) = Mid(line, column.Position, column.Width).Trim
                    End If
                Next
                Return fieldList
            End If
        End Function

        ''' <summary>
        ''' Sets the current demographic texts from transformed values; the deceased flag must be
        ''' exactly "true" or "false", otherwise the status is "Unknown". Codes are looked up as
        ''' integers with "0" prefixed, so "3" checks key 3 and a blank code checks key 0; a code
        ''' not in the collection gives "Unknown".
        ''' </summary>
        Private Sub MapDemographics(ByVal deceasedFlag As String, ByVal raceCode As String, ByVal genderCode As String)
            If deceasedFlag = "true" Then
                mVitalStatusText = "Deceased"
            ElseIf deceasedFlag = "false" Then
                mVitalStatusText = "Alive"
            Else
                mVitalStatusText = "Unknown"
            End If

            If mRaces.ContainsKey(CInt("0" & raceCode)) Then
                mRaceText = DirectCast(mRaces.Item(CInt(raceCode)), Race).Description
            Else
                mRaceText = "Unknown"
            End If

            If mGenders.ContainsKey(CInt("0" & genderCode)) Then
                mGenderText = DirectCast(mGenders.Item(CInt(genderCode)), Gender).Description
            Else
                mGenderText = "Unknown"
            End If
        End Sub

        ''' <summary>
        ''' Writes one row to Exceptions, tagged with the current demographic texts. A new insert
        ''' command is prepared on each call and given the transaction passed in, which every caller
        ''' here passes as Nothing. Colons in Fields become spaces. A Termination also sets mResult
        ''' False, so Execute returns False. An SqlException from the insert is printed and ignored.
        ''' </summary>
        Protected Sub GenerateException(ByVal personId As String, ByVal inFile As String, ByVal validator As DataValidator, ByVal connection As SqlConnection, ByVal transaction As SqlTransaction, ByVal lineNo As Integer)

            Dim exceptionRecord As New ImportException
            Dim insertCommand As SqlCommand

            insertCommand = ImportException.PrepareInsertCommand(connection)
            insertCommand.Transaction = transaction
            With exceptionRecord
                .Person = personId
                .InFile = inFile
                .VitalStatus = mVitalStatusText
                .Race = mRaceText
                .Gender = mGenderText
                .Message = validator.Message
                .Fields = validator.Fields.Replace(":", " ")
                .Line = lineNo
                .BadData = validator.BadData

                Select Case validator.Action
                    Case ValidationAction.Exclusion
                        .Action = "Exclude"
                    Case ValidationAction.Redemption
                        .Action = "Redeem"
                    Case ValidationAction.Rejection
                        .Action = "Reject"
                    Case ValidationAction.Warning
                        .Action = "Warn"
                    Case ValidationAction.Termination
                        .Action = "Terminate"
                        mResult = False
                End Select

                Try
                    .Insert(insertCommand)
                Catch sqlEx As SqlException
                    Console.WriteLine(sqlEx.Message)
                    'ignore return
                End Try

            End With 'exceptionRecord
        End Sub


        Public ReadOnly Property EliminationStats() As Hashtable
            Get
                Return mEliminationStats
            End Get
        End Property

        Protected Sub UpdateEliminationStats(ByVal inFile As String)
            UpdateEliminationStats(inFile, 1)
        End Sub

        ''' <summary>
        ''' Key example: "Alive:Unknown:Unknown:History". A missing key reads as Nothing, which CInt
        ''' turns into 0. The lock is needed because DatabaseTask also calls this when it rejects a
        ''' duplicate ID.
        ''' </summary>
        Protected Sub UpdateEliminationStats(ByVal inFile As String, ByVal count As Integer)
            Dim key As String = mVitalStatusText & ":" & mGenderText & ":" & mRaceText & ":" & inFile
            SyncLock mEliminationStats
                Dim value As Integer = CInt(mEliminationStats(key))
                value = value + count
                mEliminationStats(key) = value
            End SyncLock
        End Sub
        Public ReadOnly Property TotalStats() As Hashtable
            Get
                Return mTotalStats
            End Get
        End Property

        ''' <summary>
        ''' Called only from Execute's thread, so unlike the elimination update it takes no lock; it
        ''' uses the same key format, and a missing key starts at 0.
        ''' </summary>
        Protected Sub UpdateTotalStats(ByVal inFile As String)
            Dim key As String = mVitalStatusText & ":" & mGenderText & ":" & mRaceText & ":" & inFile
            Dim value As Integer = CInt(mTotalStats(key))
            value += 1
            mTotalStats(key) = value
        End Sub
        Public ReadOnly Property GapFills() As Integer
            Get
                Return mGapFills
            End Get
        End Property

        ''' <summary>
        ''' Called once per imported person with the number of histories that FillHistoryGaps added.
        ''' </summary>
        Protected Sub updateGapFills(ByVal count As Integer)
            mGapFills += count
        End Sub

        ''' <summary>
        ''' Writes one ImportStats row per total-stats key, reusing one command whose parameters are
        ''' overwritten each time; keys that appear only in eliminations are not written.
        ''' </summary>
        Protected Sub SaveImportStats(ByVal connection As SqlConnection)

            Dim insertCommand As SqlCommand = ImportStat.PrepareInsertCommand(connection)

            ' Loop through the total stats and write to the ImportStats table
            For Each key As String In mTotalStats.Keys

                ' The split needs exactly four parts, so demographic texts and file names must not
                ' contain a colon.
                Dim tuple As String() = key.Split(CType(":", Char))

                insertCommand.Parameters("@VitalStatus").Value = tuple(0)
                insertCommand.Parameters("@Gender").Value = tuple(1)
                insertCommand.Parameters("@Race").Value = tuple(2)
                insertCommand.Parameters("@InFile").Value = tuple(3)
                insertCommand.Parameters("@Total").Value = (mTotalStats(key))
                If mEliminationStats.Contains(key) Then
                    insertCommand.Parameters("@Eliminated").Value = (mEliminationStats(key))
                Else
                    ' A key with totals but no eliminations records 0 eliminated.
                    insertCommand.Parameters("@Eliminated").Value = 0
                End If
                ' Example: Total 120 and Eliminated 7 store Available 113; the parameter values
                ' are late-bound Objects holding Integers.
                insertCommand.Parameters("@Available").Value = insertCommand.Parameters("@Total").Value - insertCommand.Parameters("@Eliminated").Value

                Try
                    ' A failed row is printed and skipped, and later keys are still written.
                    insertCommand.ExecuteNonQuery()
                Catch sqlEx As SqlException
                    Console.WriteLine(sqlEx.Message)
                    'ignore return
                End Try

            Next
        End Sub
    End Class

End Namespace
