' Holds one person in a study import: demographic codes, birth, risk begin and last observation
' dates, and the person's outcomes, histories and stratifiers, and moves that data between the
' Person table, XML text and the import pipeline. GetTransforms supplies the field parsers that
' fill a person from an input file. GetFailedValidations checks the filled person against the
' study and its own outcomes and histories, trimming them and settling the final risk begin and
' last observation dates. FillHistoryGaps reads those settled dates to normalise temporal
' stratifier values and insert filler histories. The shared Prepare* methods build parameterised
' commands that Insert, Update and the command overload of Load fill and run for each person.
#Region "Compiler Options"
Option Explicit On
#End Region

#Region "Imports"
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports Ltas.Transformation
Imports Ltas.Validation
Imports System.Xml.Serialization
Imports System.IO
Imports Ltas.Objects
#End Region

Namespace Objects

#Region "Person"

    ''' <summary>
    ''' Serializable allows runtime serialization of the whole graph. ExportXml and ImportXml use
    ''' XmlSerializer instead, which reads and writes only the public read/write properties declared
    ''' below.
    ''' </summary>
    <Serializable()> _
    Public Class Person

#Region "Private Member Variables"

        '*** PERSON TABLE MEMBER VARIABLES ***
        Private mName As String                     ' MAPPED TO Person.Name
        Private mId As String                       ' MAPPED TO Person.PersonID
        Private mGenderCode As Integer              ' MAPPED TO Person.GenderCode
        Private mRaceCode As Integer                ' MAPPED TO Person.RaceCode
        Private mDeceasedFlag As Boolean            ' MAPPED TO Person.Deceased
        ''' <summary>
        ''' The three dates keep Date's default (Nothing) until loaded or parsed.
        ''' GetFailedValidations treats a LastObservationDate equal to Nothing as missing.
        ''' </summary>
        Private mBirthDate As Date                  ' MAPPED TO Person.DOB
        Private mLastObservationDate As Date        ' MAPPED TO Person.DLO
        Private mRiskBeginDate As Date              ' MAPPED TO Person.PyBeg
        ''' <summary>
        ''' Zero stands for "no group". Insert and Update write it as NULL, and both Load overloads
        ''' turn NULL back into 0, so the value round-trips.
        ''' </summary>
        Private mGroupId As Long                    ' MAPPED TO Person.GroupID
        ''' <summary>
        ''' Nothing is written as NULL and read back as Nothing, so an unrejected person keeps no
        ''' text in the column.
        ''' </summary>
        Private mRejectReason As String             ' MAPPED TO Person.RejectReason

        '*** RELATED COLLECTIONS ***        
        Private mOutcomes As New ArrayList
        ''' <summary>
        ''' The lists are untyped ArrayLists. Outcomes hold Outcome, Histories hold History, and
        ''' Stratifiers hold PersonStratifier; the For Each loops below cast each item to that type.
        ''' </summary>
        Private mHistories As New ArrayList
        Private mStratifiers As New ArrayList

        '*** OTHER MEMBER VARIABLES ***
        Private mLine As Integer                    ' NOT A PROPERTY, a line cursor cursor for person file
        
#End Region

#Region "Constructors"

        ''' <summary>
        ''' XmlSerializer needs this public parameterless constructor for ImportXml. Name starts as
        ''' an empty string, while Id and RejectReason stay Nothing.
        ''' </summary>
        Public Sub New()
            mName = ""
        End Sub

        ''' <summary>
        ''' The reader must already be positioned on a row; Load reads the columns by ordinal.
        ''' </summary>
        Public Sub New(ByVal reader As SqlDataReader)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            Load(reader)
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' XmlArrayItem tells XmlSerializer which element type the untyped ArrayList holds, so the
        ''' items can be written and read back.
        ''' </summary>
        <XmlArrayItem(GetType(PersonStratifier))> _
        Public Property Stratifiers() As ArrayList
            Get
                Return mStratifiers
            End Get
            Set(ByVal value As ArrayList)
                mStratifiers = value
            End Set
        End Property

        <XmlArrayItem(GetType(Outcome))> _
        Public Property Outcomes() As ArrayList
            Get
                Return mOutcomes
            End Get
            Set(ByVal value As ArrayList)
                mOutcomes = value
            End Set
        End Property

        <XmlArrayItem(GetType(History))> _
        Public Property Histories() As ArrayList
            Get
                Return mHistories
            End Get
            Set(ByVal Value As ArrayList)
                mHistories = Value
            End Set
        End Property

        ''' <summary>
        ''' Line is the input-file line of the person record. Every person-level validation reports
        ''' it; outcome and history validations report their own lines.
        ''' </summary>
        Public Property Line() As Integer
            Get
                Return mLine
            End Get
            Set(ByVal Value As Integer)
                mLine = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal Value As String)
                mName = Value
            End Set
        End Property

        ''' <summary>
        ''' XmlElement renames the element to "ID" in exported XML, so ImportXml expects that name.
        ''' </summary>
        <XmlElement("ID")> _
        Public Property Id() As String
            Get
                Return mId
            End Get
            Set(ByVal value As String)
                mId = value
            End Set
        End Property

        Public Property RaceCode() As Integer
            Get
                Return mRaceCode
            End Get
            Set(ByVal Value As Integer)
                mRaceCode = Value
            End Set
        End Property

        Public Property GenderCode() As Integer
            Get
                Return mGenderCode
            End Get
            Set(ByVal Value As Integer)
                mGenderCode = Value
            End Set
        End Property

        Public Property DeceasedFlag() As Boolean
            Get
                Return mDeceasedFlag
            End Get
            Set(ByVal Value As Boolean)
                mDeceasedFlag = Value
            End Set
        End Property

        Public Property BirthDate() As Date
            Get
                Return mBirthDate
            End Get
            Set(ByVal Value As Date)
                mBirthDate = Value
            End Set
        End Property

        Public Property LastObservationDate() As Date
            Get
                Return mLastObservationDate
            End Get
            Set(ByVal Value As Date)
                mLastObservationDate = Value
            End Set
        End Property

        Public Property RiskBeginDate() As Date
            Get
                Return mRiskBeginDate
            End Get
            Set(ByVal Value As Date)
                mRiskBeginDate = Value
            End Set
        End Property

        <XmlElement("GroupID")> _
        Public Property GroupId() As Long
            Get
                Return mGroupId
            End Get
            Set(ByVal Value As Long)
                mGroupId = Value
            End Set
        End Property

        Public Property RejectReason() As String
            Get
                Return mRejectReason
            End Get
            Set(ByVal Value As String)
                mRejectReason = Value
            End Set
        End Property

#End Region

#Region "Methods"

        '''<summary>Perform data validation</summary>
        ''' <remarks>
        ''' It is required that date errors (such as a value of MaxValue) be checked first and circuit
        ''' the other edit logic by returning the errors to the user immediately.  This is important
        ''' because this class makes use of various date functions in subsequent editing and improper or
        ''' out of range dates supplied by the user would otherwise cause an exception within the
        ''' various date functions which is not user friendly.
        ''' </remarks>
        Public Function GetFailedValidations(ByVal SystemConnection As SqlConnection, _
                                             ByVal FixedStratifiers As FixedStratifierCollection, _
                                             ByVal TemporalStratifiers As Hashtable, _
                                             ByVal Study As Study) As FailedValidations
            ' Besides reporting, this method changes the person. It clamps the DLO and drops
            ' failing outcomes and histories. It may cut histories and the DLO back to the
            ' earliest outcome, and it sets the final risk begin date. A Termination from an outcome
            ' or history returns at once and leaves those steps undone.
            If SystemConnection Is Nothing Then Throw New ArgumentNullException("SystemConnection")
            If FixedStratifiers Is Nothing Then Throw New ArgumentNullException("FixedStratifiers")
            If TemporalStratifiers Is Nothing Then Throw New ArgumentNullException("TemporalStratifiers")
            ' All four arguments are required; a null one throws before any field of the person is
            ' changed.
            If Study Is Nothing Then Throw New ArgumentNullException("Study")

            '*** DESIGN NOTES ***
            ' Lack of cast problem with For Each construct: '.NET Enhancement: For Each should automatically cast do make
            ' it work like For and If'

            Dim failedValidations As New FailedValidations
            Dim outcomeValidations As FailedValidations
            Dim historyValidations As FailedValidations
            ' The earliest outcome date. It stays at DateTime.MaxValue when no outcome survives,
            ' which keeps the Diagnosis truncation below from firing.
            Dim earliestDeath As DateTime
            Dim outcomes As ArrayList
            Dim histories As ArrayList
            Dim studyEndDate As Date
            Dim studyBeginDate As Date
            Dim hasOutcome As Boolean
            ' True only when the DOB > DLO rejection fires; it suppresses the later "Rates not
            ' available" warning for the same person.
            Dim inRates As Boolean
            ' Set once a "Risk Begin < Birth Date" or "Risk Begin Age < 1st Rate Age" warning has
            ' been issued, so the same warning is not added twice.
            Dim riskBeforeRates As Boolean
            Dim terminalCount As Integer
            Dim underlyingCount As Integer
            Dim dateDifference As TimeSpan

            '*** SINGLE FIELD VALIDATIONS ***

            studyEndDate = Study.ImportOptions.StudyEndDate
            ' Both study bounds come from the import options and are used as the window for DLO
            ' clamping, history acceptance and risk begin.
            studyBeginDate = Study.ImportOptions.StudyBeginDate

            ' *** GENDER_NOT_IN_RATES, REJECTION ***
            failedValidations.Assert("Person", _
                                    ValidationAction.Rejection, _
                                    "Gender not in rates", _
                                    mGenderCode, _
                                    "Gender", _
                                    mLine, _
                                    Study.GenderCategories.Contains(mGenderCode))

            ' *** RACE_NOT_IN_RATES, REJECTION ***
            failedValidations.Assert("Person", _
                                    ValidationAction.Rejection, _
                                    "Race not in rates", _
                                    mRaceCode, _
                                    "Race", _
                                    mLine, _
                                    Study.RaceCategories.Contains(mRaceCode))

            ' *** MISSING_DATA_IN_PERSON, REJECTION ***
            ' *** ALLOW SOMETIMES ***
            If Not Study.ImportOptions.EndRiskAtDlo Then
                ' When risk does not end at DLO, a deceased person still needs a DLO. A living
                ' person's DLO is replaced by the study end date whatever the input held.
                If DeceasedFlag Then
                    failedValidations.Assert("Person", _
                                             ValidationAction.Rejection, _
                                             "Missing data", _
                                             "", _
                                             "DLO", _
                                             mLine, _
                                             LastObservationDate <> Nothing)
                Else
                    LastObservationDate = studyEndDate
                End If
            End If

            ' *** AGE_OVER_100_IDENTIFIED, WARNING ***
            dateDifference = LastObservationDate.Subtract(BirthDate)
            ' Age uses 365.25-day years. For example, DOB 1900-01-01 and DLO 2001-01-01 give about
            ' 101 years, so the check is false and a warning is added. The person is kept.
            failedValidations.Assert("Person", _
                                     ValidationAction.Warning, _
                                     "Age over 100", _
                                     BirthDate.ToShortDateString & ", " & LastObservationDate.ToShortDateString, _
                                     "DOB, DLO", _
                                     mLine, _
                                     dateDifference.TotalDays / 365.25 < 100)

            ' *** DOB > DLO, REJECTION ***
            inRates = False
            ' The DOB/DLO check only runs when the DLO came from input: either risk ends at DLO or
            ' the person is deceased. A living person's DLO has already been set to the study end.
            If Study.ImportOptions.EndRiskAtDlo Or DeceasedFlag Then
                inRates = BirthDate >= LastObservationDate
                failedValidations.Assert("Person", _
                                        ValidationAction.Rejection, _
                                        "DOB > DLO", _
                                        BirthDate.ToShortDateString & ", " & LastObservationDate.ToShortDateString, _
                                        "DOB, DLO", _
                                        mLine, _
                                        BirthDate < LastObservationDate)
            End If

            ' *** DLO > STUDY_END, REDEMPTION ***
            If Not failedValidations.Assert("Person", _
                                            ValidationAction.Redemption, _
                                            "DLO > Study End", _
                                            LastObservationDate.ToShortDateString, _
                                            "DLO", _
                                            mLine, _
                                            LastObservationDate <= studyEndDate) Then

                ' Clamping to the study end also clears the deceased flag, so a death after the
                ' study end counts as alive at study end. This feeds the underlying and terminal
                ' count checks further down.
                LastObservationDate = studyEndDate
                DeceasedFlag = False
            End If

            ' *** RISK_BEGIN_GREATER_THAN_DLO, REJECTION ***
            ' It is important that this edit check be performed after all date checks.  Failure to do so
            ' will lead to an exception from the date functions in the Offset and Exit functions
            ' in the RISK_BEGIN_GREATER_THAN_DLO and RISK_BEGIN_GREATER_THAN_STUDY_END edit checks.
            ' By performing this edit now, other data editing may be skipped.
            riskBeforeRates = False
            If Study.ImportOptions.IncludeRiskBegin And Study.ImportOptions.BeginRiskFromPersonFile Then

                '*** RISK_BEGIN_GREATER_THAN_DLO, REJECTION ***             
                If LastObservationDate <> studyEndDate Then
                    failedValidations.Assert("Person", _
                                    ValidationAction.Rejection, _
                                    "Risk Begin > DLO", _
                                    RiskBeginDate.ToShortDateString & ", " & LastObservationDate.ToShortDateString, _
                                    "Risk Begin, DLO", _
                                    mLine, _
                                    RiskBeginDate < LastObservationDate)
                End If

                '*** RISK_BEGIN_GREATER_THAN_STUDY_END, EXCLUSION ***
                failedValidations.Assert("Person", _
                                         ValidationAction.Exclusion, _
                                         "Risk Begin >= Study End", _
                                         RiskBeginDate.ToShortDateString, _
                                         "Risk Begin", _
                                         mLine, _
                                         mRiskBeginDate < studyEndDate)

                '*** BIRTH_DATE_GREATER_THAN_RISK_BEGIN, WARNING ***
                riskBeforeRates = mRiskBeginDate <= mBirthDate
                ' riskBeforeRates is set above from the reverse comparison. It is True exactly
                ' when this warning fails, and it blocks the later age-based warning.
                failedValidations.Assert("Person", _
                                        ValidationAction.Warning, _
                                        "Risk Begin < Birth Date", _
                                        RiskBeginDate.ToShortDateString & ", " & BirthDate.ToShortDateString, _
                                        "Risk Begin, Birth Date", _
                                        mLine, _
                                        mBirthDate < mRiskBeginDate)
            Else
                ' Without a person-file risk begin, the date is cleared to Date's default. The
                ' first rate period, study begin, global date, first exposure or entry age below
                ' then supply it.
                mRiskBeginDate = Nothing
            End If

            ' *** GENDER_NOT_MAPPED, EXCLUSION ***
            Dim index As Integer
            ' Each gender category is matched to its options slot by description, falling back to
            ' Id - 1. For example, a category with Id 2 whose description is not listed uses slot
            ' 1. If that slot is unselected, a person with that gender code gets an exclusion.
            For Each gender As Gender In Study.GenderCategories.Values
                index = Study.ImportOptions.Genders.IndexOf(gender.Description)
                If index = -1 Then index = gender.Id - 1

                If Not Study.ImportOptions.GenderSelects(index) Then
                    failedValidations.Assert("Person", _
                                         ValidationAction.Exclusion, _
                                         "Unselected", _
                                         GenderCode, _
                                         "Gender", _
                                         mLine, _
                                         GenderCode <> gender.Id)
                End If
            Next

            ' *** RACE_NOT_MAPPED, EXCLUSION ***
            For Each race As Race In Study.RaceCategories.Values

                ' Same lookup as for genders: slot by description or Id - 1. An unselected race
                ' excludes any person coded with it.
                index = Study.ImportOptions.Races.IndexOf(race.Description)
                If index = -1 Then index = race.Id - 1

                If Not Study.ImportOptions.RaceSelects(index) Then
                    failedValidations.Assert("Person", _
                                             ValidationAction.Exclusion, _
                                             "Unselected", _
                                             RaceCode, _
                                             "Race", _
                                             mLine, _
                                             RaceCode <> race.Id)
                End If
            Next

            ' *** DECEASED_FLAG_MUST_BE_FALSE, EXCLUSION***
            If Study.RateSet.Proportions Then failedValidations.Assert("Person", _
                                ValidationAction.Exclusion, _
                                "Vital status conflicts with PMR study", _
                                mDeceasedFlag, _
                                "Vital Status", _
                                mLine, _
                                mDeceasedFlag)

            ' *** RATES_NOT_AVAILABLE, WARNING ***
            If Not inRates Then failedValidations.Assert("Person", _
                                                         ValidationAction.Warning, _
                                                         "Rates not available", _
                                                         LastObservationDate.ToShortDateString, _
                                                         "DLO", _
                                                         mLine, _
                                                         Study.FirstRatePeriod.BeginDate < LastObservationDate)

            ' *** STRATIFIER_IS_BLANK ***
            For Each stratifier As PersonStratifier In mStratifiers
                ' A blank stratifier value is a rejection. The report names the column by looking
                ' the stratifier's id up in FixedStratifiers, so every StratifierId on the person
                ' must exist there.
                failedValidations.Assert("Person", _
                                         ValidationAction.Rejection, _
                                         "Stratifier is blank", _
                                         "", _
                                         DirectCast(FixedStratifiers(stratifier.StratifierId), FixedStratifier).Name, _
                                         mLine, _
                                         stratifier.Value <> "")
            Next

            '*** OUTCOME EDITS ***
            ' Process each outcome
            outcomes = New ArrayList
            ' An outcome with an Exclusion or Rejection is dropped, while Redemption and Warning
            ' keep it. A Termination returns at once, leaving mOutcomes and mHistories as they were.
            For Each outcome As Outcome In mOutcomes

                ' Assume pass
                hasOutcome = True

                ' Call the Outcome class to process validations
                outcomeValidations = outcome.GetFailedValidations(SystemConnection, Study, Me)

                ' Processing failed validations...
                For Each validation As Validation.FailedValidation In outcomeValidations

                    ' Assign the line number for the person object
                    validation.Line = outcome.Line

                    ' Add the validation to the object collection
                    failedValidations.Add(validation)

                    ' Handle the validation action
                    Select Case validation.Action

                        ' In the case of these actions, do not preserve outcome
                        Case ValidationAction.Exclusion, ValidationAction.Rejection
                            ' Exclusion or Rejection only drops this outcome. The person's own
                            ' validations already collected are kept, and the loop goes on to the
                            ' next outcome.
                            hasOutcome = False

                            ' For redemption or warning, do nothing  to the outcome
                        Case ValidationAction.Redemption, ValidationAction.Warning

                            ' For rejection -
                        Case ValidationAction.Termination
                            ' Termination returns before mOutcomes is replaced. Outcomes,
                            ' histories, the DLO and the risk begin date are left as they were at
                            ' this point.
                            Return failedValidations

                    End Select
                Next

                ' For any non-rejected outcome, save it
                If hasOutcome Then outcomes.Add(outcome)
            Next

            ' Set the outcome collection to the valid list
            mOutcomes = outcomes

            ' Find the earliest date of death among outcomes
            earliestDeath = DateTime.MaxValue
            ' The minimum is taken over the surviving outcomes only, because mOutcomes was
            ' replaced just above.
            For Each outcome As Outcome In Outcomes
                If earliestDeath > outcome.OccurrenceDate Then earliestDeath = outcome.OccurrenceDate
            Next

            ' In multicause rate sets, every outcome after the earliest one is rejected and
            ' removed. For example, outcomes dated 3/1 and 5/1 keep only 3/1. All outcomes that
            ' share the earliest date are kept.
            If Study.RateSet.Multicause Then

                ' The list is walked backwards so that RemoveAt does not shift items that have not
                ' been visited yet.
                For index = mOutcomes.Count - 1 To 0 Step -1
                    Dim outcome As Outcome = DirectCast(mOutcomes(index), Outcome)

                    hasOutcome = failedValidations.Assert("Outcome", _
                                                              ValidationAction.Rejection, _
                                                              "Outcome occurs after date of first", _
                                                              outcome.OccurrenceDate.ToShortDateString, _
                                                              "OccurrenceDate", _
                                                              outcome.Line, _
                                                              outcome.OccurrenceDate = earliestDeath)

                    If Not hasOutcome Then mOutcomes.RemoveAt(index)
                Next
            End If

            '*** HISTORY EDITS ***
            ' Process each history
            histories = New ArrayList
            ' Histories go through the same keep/drop/terminate handling as outcomes. hasOutcome
            ' is reused as the keep flag for each history.
            For Each history As History In mHistories

                ' Assume pass
                hasOutcome = True

                ' Call the History class to process validations
                historyValidations = history.GetFailedValidations(SystemConnection, Study, Me)

                ' Processing failed validations...
                For Each validation As Validation.FailedValidation In historyValidations

                    ' Assign the line number for the history object
                    validation.Line = history.Line

                    ' Add the validation to the object collection
                    failedValidations.Add(validation)

                    ' Handle the validation action
                    Select Case validation.Action

                        ' In the case of these actions, do not preserve outcome
                        Case ValidationAction.Exclusion, ValidationAction.Rejection
                            hasOutcome = False

                            ' For redemption or warning, do nothing  to the outcome
                        Case ValidationAction.Redemption, ValidationAction.Warning

                            ' For rejection -
                        Case ValidationAction.Termination
                            ' A Termination here returns with mOutcomes already filtered, but
                            ' mHistories still holds the unfiltered list.
                            Return failedValidations

                    End Select
                Next

                ' For any non-rejected outcome, save it
                If hasOutcome Then histories.Add(history)
            Next

            ' *** HISTORY_SEQUENCE, REJECTION
            ' I added the sequence check in to the person class because I thought it would be easier,
            ' But now it just seems wrong.  It should go back into the history class, but I don't know
            ' how to incorporate the sequence check in to the OK.  It can't compare dates until it has
            ' compared it against the person.
            mHistories = histories
            ' Histories are compared in list order, each against the one before it. A failure is
            ' recorded as a rejection, but the history stays in the list.
            If mHistories.Count > 1 Then
                ' Each begin must be strictly after the previous end. For example, a previous end
                ' of 6/30 with a next begin of 6/30 fails, while 7/1 passes.
                For index = 1 To mHistories.Count - 1
                    failedValidations.Assert("History", _
                                             ValidationAction.Rejection, _
                                             "History sequence", _
                                             mHistories(index).BeginDate, _
                                             "BeginDate", _
                                             mHistories(index).Line, _
                                             mHistories(index - 1).EndDate < mHistories(index).BeginDate)
                Next
            End If

            ' *** NO_HISTORY_ACCEPTED, REJECTION R15
            If TemporalStratifiers.Count > 0 Then

                ' Only when temporal stratifiers exist must at least one surviving history touch
                ' the study window. With no histories, accepted stays False and the person is
                ' rejected.
                Dim accepted As Boolean = False
                For Each history As History In mHistories
                    ' The first test accepts any history overlapping the study window. The second
                    ' accepts a history whose end date lies inside the window.
                    If history.BeginDate <= studyEndDate And history.EndDate >= studyBeginDate Then
                        accepted = True
                        Exit For
                    End If
                    If history.EndDate >= studyBeginDate And history.EndDate <= studyEndDate Then
                        accepted = True
                        Exit For
                    End If
                Next

                failedValidations.Assert("Person", _
                                         ValidationAction.Rejection, _
                                         "No history accepted", _
                                         "", _
                                         "", _
                                         mLine, _
                                         accepted)

            End If

            '*** OUTCOME EDITS ***

            '*** INCONSISTENT_UNDERLYING_COUNT, REJECTION ***
            terminalCount = 0
            underlyingCount = 0

            ' Both counts use the outcomes left after the multicause pruning above.
            For Each outcome As Outcome In Me.Outcomes

                If outcome.TerminalFlag Then terminalCount += 1
                If outcome.UnderlyingFlag Then underlyingCount += 1
            Next

            ' Multicause rate sets allow no underlying outcome, and Diagnosis sets allow at most
            ' one.
            If Study.RateSet.Multicause Then

                failedValidations.Assert("Person", _
                                         ValidationAction.Rejection, _
                                         "Inconsistent underlying count", _
                                          underlyingCount, _
                                          "Underlying Count", _
                                          mLine, _
                                          underlyingCount = 0)
            ElseIf Study.RateSet.Diagnosis Then
                failedValidations.Assert("Person", _
                                         ValidationAction.Rejection, _
                                         "Inconsistent underlying count", _
                                          underlyingCount, _
                                         "Underlying Count", _
                                         mLine, _
                                         underlyingCount = 1 Or underlyingCount = 0)
            Else
                ' Other rate sets tie the underlying count to vital status: a deceased person
                ' needs exactly one underlying outcome, and a living person needs none.
                failedValidations.Assert("Person", _
                                         ValidationAction.Rejection, _
                                         "Inconsistent underlying count", _
                                          underlyingCount, _
                                         "Underlying Count", _
                                         mLine, _
                                         (DeceasedFlag And underlyingCount = 1) Or _
                                             (Not DeceasedFlag And underlyingCount = 0))
            End If

            ' *** INCONSISTENT_TERMINAL_COUNT ***
            If Study.RateSet.Diagnosis Then
                ' Diagnosis rate sets allow no terminal outcome, whatever the vital status.
                failedValidations.Assert("Person", _
                                         ValidationAction.Rejection, _
                                         "Inconsistent terminal count", _
                                          terminalCount, _
                                         "Terminal Count", _
                                         mLine, _
                                         terminalCount = 0)

                ' Follow-up ends at the earliest outcome. Any history that spans that date and
                ' ends after it, but not after the DLO, is cut to end on it. The DLO then moves
                ' back to it. For example, a history from 1/1 to 12/31 with an outcome on 6/15 and
                ' a DLO of 12/31 ends on 6/15.
                If earliestDeath < LastObservationDate Then

                    For Each history As History In mHistories
                        If history.EndDate <= LastObservationDate And history.EndDate > earliestDeath And history.BeginDate <= earliestDeath Then
                            history.EndDate = earliestDeath
                        End If
                    Next
                    LastObservationDate = earliestDeath
                End If
            Else

                ' Outside Diagnosis, a deceased person needs at least one terminal outcome and a
                ' living person must have none. The DLO clamp above may already have cleared the
                ' flag.
                failedValidations.Assert("Person", _
                                         ValidationAction.Rejection, _
                                         "Inconsistent terminal count", _
                                          terminalCount, _
                                         "Terminal Count", _
                                         mLine, _
                                         (DeceasedFlag And terminalCount > 0) Or _
                                             (Not DeceasedFlag And terminalCount = 0))
            End If

            Dim firstRateDate As DateTime

            ' From here on, the risk begin date only moves later. Each rule below raises it to its
            ' own bound when that bound is later, so the result is the latest of all the bounds
            ' that apply.
            If Study.FirstRatePeriod.BeginDate > mRiskBeginDate Then mRiskBeginDate = Study.FirstRatePeriod.BeginDate

            ' firstRateDate is the date the person reaches the youngest age covered by the rates.
            firstRateDate = mBirthDate.AddYears(Study.FirstRateAge.EntryPointYears)

            'If the birth date is Feb 29th and year is non leap year, entry point should be March 1st (next day).
            If mBirthDate.Day = 29 And mBirthDate.Month = 2 And firstRateDate.Day <> 29 Then
                ' DateTime.AddYears maps Feb 29 to Feb 28 in a non-leap year, so one day is added.
                ' For example, born 2000-02-29 with an entry age of 15 gives 2015-02-28, then
                ' 2015-03-01.
                firstRateDate = firstRateDate.AddDays(1)
            End If

            ' This warning is checked against the person-file risk begin before the study-begin,
            ' global and exposure rules can raise it. Setting riskBeforeRates stops the later
            ' check from repeating it.
            If riskBeforeRates = False And Study.ImportOptions.BeginRiskFromPersonFile = True Then
                riskBeforeRates = mRiskBeginDate < firstRateDate
                failedValidations.Assert("Person", _
                                         ValidationAction.Warning, _
                                         "Risk Begin Age < 1st Rate Age", _
                                         mBirthDate.ToShortDateString, _
                                         "Birth Date", _
                                         mLine, _
                                         mRiskBeginDate >= firstRateDate)
            End If

            ' This rule, the global-date rule and the first-exposure rule can each apply together;
            ' the latest resulting date wins.
            If Study.ImportOptions.BeginRiskAtStudyBegin = True Then
                If studyBeginDate > mRiskBeginDate Then mRiskBeginDate = studyBeginDate
            End If

            If Study.ImportOptions.BeginRiskUsingGlobal = True Then
                Dim tempRiskBeginDate As DateTime = Study.ImportOptions.BeginRiskGlobalDate
                If tempRiskBeginDate > mRiskBeginDate Then mRiskBeginDate = tempRiskBeginDate
            End If

            ' The first history in list order with any numeric stratifier value above zero counts
            ' as first exposure. A history whose values are not Double is never treated as
            ' exposed.
            If Study.ImportOptions.BeginRiskAtFirstExposed = True Then
                For Each checkHistory As History In mHistories
                    Dim foundExposure As Boolean = False
                    For Each historyStratifier As HistoryStratifier In checkHistory.Stratifiers
                        If TypeOf historyStratifier.Value Is Double Then
                            If historyStratifier.DoubleValue > 0 Then
                                foundExposure = True
                                Exit For
                            End If
                        End If
                    Next
                    If foundExposure = True Then
                        If checkHistory.BeginDate > mRiskBeginDate Then mRiskBeginDate = checkHistory.BeginDate
                        Exit For
                    End If
                Next
            End If

            ' For a person who did not get the earlier warning, the check runs again on the risk
            ' begin as raised by the study options.
            If riskBeforeRates = False Then failedValidations.Assert("Person", _
                                                             ValidationAction.Warning, _
                                                             "Risk Begin Age < 1st Rate Age", _
                                                             mBirthDate.ToShortDateString, _
                                                             "Birth Date", _
                                                             mLine, _
                                                             mRiskBeginDate >= firstRateDate)

            Dim BirthdayEntryDate As DateTime
            ' This is the same entry-age date as firstRateDate, with the same Feb 29 adjustment.
            BirthdayEntryDate = mBirthDate.AddYears(Study.FirstRateAge.EntryPointYears)

            'If the birth date is Feb 29th and year is non leap year, entry point should be March 1st (next day).
            If mBirthDate.Day = 29 And mBirthDate.Month = 2 And BirthdayEntryDate.Day <> 29 Then
                BirthdayEntryDate = BirthdayEntryDate.AddDays(1)
            End If


            ' Last step: risk can never begin before the person reaches the first rate age. For
            ' example, with an entry age of 15 and a birth on 1980-05-10, any earlier risk begin
            ' becomes 1995-05-10.
            If BirthdayEntryDate > mRiskBeginDate Then mRiskBeginDate = BirthdayEntryDate


            ' Return the validations
            Return failedValidations
        End Function

        ''' <summary>
        ''' Builds one parser per input field, keyed by the property name it fills. Optional fields
        ''' such as Name are only added when the study includes them.
        ''' </summary>
        Public Shared Function GetTransforms(ByVal SystemConnection As SqlConnection, ByVal Study As Study) As Hashtable
            If SystemConnection Is Nothing Then Throw New ArgumentNullException("SystemConnection")
            If Study Is Nothing Then Throw New ArgumentNullException("Study")

            Dim trueValues As String
            Dim falseValues As String
            Dim transforms As New Hashtable
            Dim transformer As DataTransformer

            ' *** ID ***
            transformer = New StringTransformer("ID", 15)
            ' The 15-character limit matches the VarChar(15) @PersonID parameter used by Insert,
            ' Update and Load.
            transforms.Add("ID", transformer)
            transformer = Nothing

            ' *** NAME ***
            If Study.ImportOptions.IncludeName Then
                ' Name is optional and limited to 45 characters, matching the @Name parameter
                ' size.
                transformer = New StringTransformer("Name", 45)
                transformer.Required = False
                transforms.Add("Name", transformer)
                transformer = Nothing
            End If

            ' *** Deceased Flag ***
            trueValues = CStr(Study.ImportOptions.VitalStatusMappings.Item(Study.ImportOptions.VitalStatus.IndexOf("alive")))
            ' trueValues holds the input codes mapped to "alive" and falseValues those mapped to
            ' "deceased". Both are passed to BooleanTransformer with falseValues first, and an
            ' unmatched value is handled as a Redemption.
            falseValues = CStr(Study.ImportOptions.VitalStatusMappings.Item(Study.ImportOptions.VitalStatus.IndexOf("deceased")))
            transformer = New BooleanTransformer("DeceasedFlag", falseValues, trueValues, ValidationAction.Redemption)

            transforms.Add("DeceasedFlag", transformer)
            transformer = Nothing

            ' *** GENDER CODE ***
            Dim genders As New Hashtable
            Dim values As String
            Dim index As Integer
            ' Each gender's mapping string is comma-separated raw input codes, and each code
            ' becomes a key pointing at the gender's Id. The options slot is found the same way as
            ' in GetFailedValidations.
            For Each gender As Gender In Study.GenderCategories.Values
                index = Study.ImportOptions.Genders.IndexOf(gender.Description)
                If index = -1 Then index = gender.Id - 1
                values = CStr(Study.ImportOptions.GenderMappings(index))

                ' Split does not trim, so the mapping "M, 1" yields the keys "M" and " 1".
                ' Hashtable.Add throws ArgumentException if the same raw code is mapped twice.
                For Each value As String In values.Split(CChar(","))
                    genders.Add(value, gender.Id)
                Next
            Next
            transformer = New CodeTransformer("GenderCode", genders)
            transforms.Add("GenderCode", transformer)
            transformer = Nothing

            ' *** RACE CODE ***
            Dim races As New Hashtable
            Dim raceValues As String
            ' Race codes are mapped in the same way as genders, with the same duplicate-key and
            ' whitespace behaviour.
            For Each race As Race In Study.RaceCategories.Values
                index = Study.ImportOptions.Races.IndexOf(race.Description)
                If index = -1 Then index = race.Id - 1
                raceValues = CStr(Study.ImportOptions.RaceMappings(index))

                For Each value As String In raceValues.Split(CChar(","))
                    races.Add(value, race.Id)
                Next
            Next
            transformer = New CodeTransformer("RaceCode", races)
            transforms.Add("RaceCode", transformer)
            transformer = Nothing

            ' *** BIRTH_DATE ***
            transformer = New DateTransformer("BirthDate")
            ' Birth date is always parsed, with the transformer's default Required setting.
            transforms.Add("BirthDate", transformer)
            transformer = Nothing

            ' *** LAST_OBSERVATION_DATE ***
            transformer = New DateTransformer("LastObservationDate")
            ' When risk does not end at DLO, the DLO may be blank in input; GetFailedValidations
            ' then supplies the study end for living people and requires a DLO only for the
            ' deceased.
            If Not Study.ImportOptions.EndRiskAtDlo Then
                transformer.Required = False
            End If
            transforms.Add("LastObservationDate", transformer)
            transformer = Nothing

            ' *** RISK_BEGIN ***
            transformer = New DateTransformer("RiskBeginDate")
            ' RiskBeginDate is always parsed, but GetFailedValidations clears it unless the study
            ' includes a risk begin taken from the person file.
            transforms.Add("RiskBeginDate", transformer)
            transformer = Nothing

            Return transforms
        End Function

        ''' <summary>
        ''' Builds the INSERT command once, with typed and sized parameters. Insert then only sets
        ''' values and executes it for each person.
        ''' </summary>
        Public Shared Function PrepareInsertCommand(ByVal Connection As SqlConnection) As SqlCommand
            If Connection Is Nothing Then Throw New ArgumentNullException("Connection")

            Dim command As SqlCommand = Connection.CreateCommand
            ' No column list is given, so the ten values must match the Person table's column
            ' order exactly.
            command.CommandText = "INSERT INTO Person " & _
                                "VALUES(@PersonID, @Name, @GenCatID, @RaceCatID, @DOB, @PyBeg, @DLO, @Deceased, @GroupID, @RejectReason)"
            command.CommandType = CommandType.Text

            command.Parameters.Add("@PersonID", SqlDbType.VarChar, 15)
            command.Parameters.Add("@Name", SqlDbType.VarChar, 45)
            command.Parameters.Add("@GenCatID", SqlDbType.Int)
            command.Parameters.Add("@RaceCatID", SqlDbType.Int)
            command.Parameters.Add("@DOB", SqlDbType.DateTime)
            command.Parameters.Add("@PyBeg", SqlDbType.DateTime)
            command.Parameters.Add("@DLO", SqlDbType.DateTime)
            command.Parameters.Add("@Deceased", SqlDbType.Bit)
            command.Parameters.Add("@GroupID", SqlDbType.BigInt)
            ' 80 characters is the limit for RejectReason; a longer value fails when the command
            ' runs.
            command.Parameters.Add("@RejectReason", SqlDbType.VarChar, 80)

            Return command
        End Function

        ''' <summary>
        ''' Requires a command from PrepareInsertCommand with an open connection. A failed insert
        ''' surfaces as the SqlException from ExecuteNonQuery.
        ''' </summary>
        Public Overloads Sub Insert(ByVal Command As SqlCommand)
            If Command Is Nothing Then Throw New ArgumentNullException("Command")

            Command.Parameters.Item("@PersonID").Value = mId
            Command.Parameters.Item("@Name").Value = mName
            Command.Parameters.Item("@GenCatID").Value = mGenderCode
            Command.Parameters.Item("@RaceCatID").Value = mRaceCode
            Command.Parameters.Item("@DOB").Value = mBirthDate
            Command.Parameters.Item("@PyBeg").Value = mRiskBeginDate
            Command.Parameters.Item("@DLO").Value = mLastObservationDate
            Command.Parameters.Item("@Deceased").Value = mDeceasedFlag

            ' 0 is sent as NULL so "no group" is stored as NULL rather than as group 0.
            If mGroupId = 0 Then
                Command.Parameters.Item("@GroupID").Value = DBNull.Value
            Else
                Command.Parameters.Item("@GroupID").Value = mGroupId
            End If

            If mRejectReason Is Nothing Then
                Command.Parameters.Item("@RejectReason").Value = DBNull.Value
            Else
                Command.Parameters.Item("@RejectReason").Value = mRejectReason
            End If

            Command.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' The SELECT lists columns in the ordinal order that both Load overloads read: 0 to 7
        ''' required, 8 GroupID, 9 RejectReason.
        ''' </summary>
        Public Shared Function PrepareLoadCommand(ByVal Connection As SqlConnection) As SqlCommand
            If Connection Is Nothing Then Throw New ArgumentNullException("Connection")

            Dim command As SqlCommand = Connection.CreateCommand
            command.CommandText = "SELECT PersonID, Name, GenCatID, RaceCatID, DOB, PYBeg, " & _
                                  "DLO, Deceased, GroupID, RejectReason FROM Person " & _
                                  "WHERE PersonID = @PersonID"
            command.CommandType = CommandType.Text

            command.Parameters.Add("@PersonID", SqlDbType.VarChar, 15)

            Return command
        End Function

        ''' <summary>
        ''' Returns False and leaves every field untouched when no row has that id. Otherwise all
        ''' fields are overwritten from the row.
        ''' </summary>
        Public Overloads Function Load(ByVal Command As SqlCommand, ByVal PersonId As String) As Boolean
            If Command Is Nothing Then Throw New ArgumentNullException("Command")

            Dim reader As SqlDataReader
            ' The key differs in case from "@PersonID" as declared; the lookup relies on
            ' SqlParameterCollection matching names case-insensitively.
            Command.Parameters.Item("@PersonId").Value = PersonId
            reader = Command.ExecuteReader

            If reader.Read Then
                mId = reader.GetString(0)
                mName = reader.GetString(1)
                mGenderCode = reader.GetInt32(2)
                mRaceCode = reader.GetInt32(3)
                mBirthDate = reader.GetDateTime(4)
                mRiskBeginDate = reader.GetDateTime(5)
                mLastObservationDate = reader.GetDateTime(6)
                mDeceasedFlag = reader.GetBoolean(7)

                If reader.IsDBNull(8) Then
                    mGroupId = 0
                Else
                    mGroupId = reader.GetInt64(8)
                End If

                ' The fixed SELECT always returns ten columns, so this test only guards readers
                ' built from other queries.
                If reader.FieldCount > 9 Then
                    If reader.IsDBNull(9) Then
                        mRejectReason = Nothing
                    Else
                        mRejectReason = reader.GetString(9)
                    End If
                End If
                ' The reader is closed on both paths, so the same connection can run the next
                ' command.
                reader.Close()
                Return True
            Else
                reader.Close()
                Return False
            End If
        End Function

        ''' <summary>
        ''' The UPDATE matches on PersonID, so a person's id cannot be changed through Update; every
        ''' other column is overwritten.
        ''' </summary>
        Public Shared Function PrepareUpdateCommand(ByVal Connection As SqlConnection) As SqlCommand
            If Connection Is Nothing Then Throw New ArgumentNullException("Connection")

            Dim command As SqlCommand = Connection.CreateCommand
            command.CommandText = "UPDATE Person SET " & _
                                  "Name = @Name, GenCatID = @GenCatID, RaceCatID = @RaceCatID, DOB = @DOB, " & _
                                  "PyBeg = @PyBeg, DLO = @DLO, Deceased = @Deceased, " & _
                                  "GroupID = @GroupID, RejectReason = @RejectReason " & _
                                  "WHERE PersonID = @PersonID"
            command.CommandType = CommandType.Text

            command.Parameters.Add("@PersonID", SqlDbType.VarChar, 15)
            command.Parameters.Add("@Name", SqlDbType.VarChar, 45)
            command.Parameters.Add("@GenCatID", SqlDbType.Int)
            command.Parameters.Add("@RaceCatID", SqlDbType.Int)
            command.Parameters.Add("@DOB", SqlDbType.DateTime)
            command.Parameters.Add("@PyBeg", SqlDbType.DateTime)
            command.Parameters.Add("@DLO", SqlDbType.DateTime)
            command.Parameters.Add("@Deceased", SqlDbType.Bit)
            command.Parameters.Add("@GroupID", SqlDbType.BigInt)
            command.Parameters.Add("@RejectReason", SqlDbType.VarChar, 80)

            Return command
        End Function

        ''' <summary>
        ''' Parameter values follow the same rules as Insert: GroupId 0 becomes NULL, and a
        ''' RejectReason of Nothing becomes NULL.
        ''' </summary>
        Public Overloads Sub Update(ByVal Command As SqlCommand)
            If Command Is Nothing Then Throw New ArgumentNullException("Command")

            Command.Parameters.Item("@PersonID").Value = mId
            Command.Parameters.Item("@Name").Value = mName
            Command.Parameters.Item("@GenCatID").Value = mGenderCode
            Command.Parameters.Item("@RaceCatID").Value = mRaceCode
            Command.Parameters.Item("@DOB").Value = mBirthDate
            Command.Parameters.Item("@PyBeg").Value = mRiskBeginDate
            Command.Parameters.Item("@DLO").Value = mLastObservationDate
            Command.Parameters.Item("@Deceased").Value = mDeceasedFlag

            If mGroupId = 0 Then
                Command.Parameters.Item("@GroupID").Value = DBNull.Value
            Else
                Command.Parameters.Item("@GroupID").Value = mGroupId
            End If

            If mRejectReason Is Nothing Then
                Command.Parameters.Item("@RejectReason").Value = DBNull.Value
            Else
                Command.Parameters.Item("@RejectReason").Value = mRejectReason
            End If

            Command.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Reads the current row by ordinal, without advancing the reader. GroupID and RejectReason
        ''' are read only when the row has those columns; a missing GroupID column sets 0, while a
        ''' missing RejectReason column leaves the field unchanged.
        ''' </summary>
        Public Overloads Sub Load(ByVal reader As SqlDataReader)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            mId = reader.GetString(0)
            mName = reader.GetString(1)
            mGenderCode = reader.GetInt32(2)
            mRaceCode = reader.GetInt32(3)
            mBirthDate = reader.GetDateTime(4)
            mRiskBeginDate = reader.GetDateTime(5)
            mLastObservationDate = reader.GetDateTime(6)
            mDeceasedFlag = reader.GetBoolean(7)

            If reader.FieldCount > 8 Then
                If reader.IsDBNull(8) Then
                    mGroupId = 0
                Else
                    mGroupId = reader.GetInt64(8)
                End If
            Else
                mGroupId = 0
            End If

            If reader.FieldCount > 9 Then
                If reader.IsDBNull(9) Then
                    mRejectReason = Nothing
                Else
                    mRejectReason = reader.GetString(9)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Serializes the public properties, including Line and the three lists, to an XML string.
        ''' Items are written as the types named by the XmlArrayItem attributes.
        ''' </summary>
        Public Function ExportXml() As String
            Dim serializer As New XmlSerializer(Me.GetType)
            Dim writer As New StringWriter
            serializer.Serialize(writer, Me)

            Return writer.ToString
        End Function

        ''' <summary>
        ''' Returns the deserialized object typed as Object, so callers must cast it to Person.
        ''' Malformed XML makes Deserialize throw.
        ''' </summary>
        Public Shared Function ImportXml(ByVal xml As String) As Object
            If xml Is Nothing Then Throw New ArgumentNullException("xml")

            Dim serializer As New XmlSerializer(GetType(Person))
            Dim reader As New StringReader(xml)

            Return serializer.Deserialize(reader)
        End Function

        ''' <summary>
        ''' Builds a filler history covering BeginDate to EndDate, with one stratifier value per
        ''' temporal stratifier. Each stratifier's slot in PriorHistory is found at position Id - 1,
        ''' so histories must keep their stratifiers ordered by id starting at 1.
        ''' </summary>
        Private Function GenerateGapHistory(ByVal Stratifiers As Hashtable, _
                                            ByVal BeginDate As Date, _
                                            ByVal EndDate As Date, _
                                            ByVal PriorHistory As History, _
                                            ByVal LastHistory As Boolean, _
                                            ByVal NoExposure As Boolean(), _
                                            ByVal NextHistoryId As Integer) As History

            Dim history As New History
            history.Id = NextHistoryId
            history.PersonId = mId
            history.BeginDate = BeginDate
            history.EndDate = EndDate

            Dim historyStratifier As HistoryStratifier
            ' Hashtable order is unspecified, so the order of stratifiers in the new history
            ' follows the table rather than the ids.
            For Each stratifier As TemporalStratifier In Stratifiers.Values
                historyStratifier = New HistoryStratifier
                historyStratifier.HistoryId = history.Id
                historyStratifier.StratifierId = stratifier.Id

                Select Case stratifier.StratifierType
                    ' Exposure-type stratifiers XL and XD are zero for a gap: no exposure is
                    ' recorded in it.
                    Case "XL"
                        historyStratifier.DoubleValue = 0

                    Case "XD"
                        historyStratifier.DoubleValue = 0

                    ' TSFE carries the prior history's already normalised 0 or 1 forward, since
                    ' exposure once started stays counted.
                    Case "TSFE"
                        If PriorHistory Is Nothing Then
                            historyStratifier.DoubleValue = 0
                        Else
                            historyStratifier.DoubleValue = DirectCast(PriorHistory.Stratifiers(stratifier.Id - 1), HistoryStratifier).DoubleValue
                        End If

                    Case "TSLE"
                        If PriorHistory Is Nothing Then
                            historyStratifier.DoubleValue = 0
                        Else
                            ' For the gap after the final history, TSLE becomes 1 unless the
                            ' person was never exposed. Earlier gaps copy the prior history's
                            ' value.
                            If LastHistory Then
                                If NoExposure(stratifier.Id - 1) Then
                                    historyStratifier.DoubleValue = 0
                                Else
                                    historyStratifier.DoubleValue = 1
                                End If
                            Else
                                historyStratifier.DoubleValue = DirectCast(PriorHistory.Stratifiers(stratifier.Id - 1), HistoryStratifier).DoubleValue
                            End If
                        End If

                    ' A gap is never active, whatever the prior history held.
                    Case "STAT"
                        historyStratifier.StringValue = "Inactive"
                    ' Any other stratifier type gets no entry at all: the jump skips the Add
                    ' below.
                    Case Else
                        ' EXIT LOOP for other variables
                        GoTo ExitLoop
                End Select

                history.Stratifiers.Add(historyStratifier)
ExitLoop:
            Next

            Return history
        End Function

        ''' <summary>
        ''' First rewrites every history's temporal stratifier values into their normalised form.
        ''' Then it renumbers the histories from NextHistoryId, inserting a gap history wherever
        ''' coverage is missing. Returns the next unused id so the caller can carry it to the next
        ''' person.
        ''' </summary>
        Public Function FillHistoryGaps(ByVal Options As ImportOptions, ByVal Stratifiers As Hashtable, ByVal NextHistoryId As Integer) As Integer
            If Options Is Nothing Then Throw New ArgumentNullException("Options")
            If Stratifiers Is Nothing Then Throw New ArgumentNullException("Stratifiers")
            ' The Histories setter can assign Nothing, so the list is checked before use.
            If mHistories Is Nothing Then Throw New InvalidOperationException("Histories property not set")

            Dim stratifier As TemporalStratifier
            Dim gapEndDate As Date
            Dim updatedHistories As New ArrayList
            Dim expectStatus As Boolean
            ' Indexed by stratifier Id - 1. This records, for each TSLE stratifier, that no
            ' history had exposure; GenerateGapHistory reads it.
            Dim noExposure(Stratifiers.Count) As Boolean

            ' Each stratifier only rewrites its own Id - 1 slot, so the unspecified Hashtable
            ' order does not change the result.
            For Each stratifier In stratifiers.Values

                Select Case stratifier.StratifierType
                    ' TSFE becomes 0 until the first nonzero value in list order, then 1 for that
                    ' and every later history. For example, 0, 2, 0 becomes 0, 1, 1.
                    Case "TSFE"
                        Dim isExposed As Boolean = False
                        For Each history As History In mHistories
                            Dim tempHistoryStratifier As HistoryStratifier = _
                            DirectCast(history.Stratifiers(stratifier.Id - 1), HistoryStratifier)
                            If tempHistoryStratifier.DoubleValue <> 0 Then isExposed = True
                            If isExposed = True Then
                                tempHistoryStratifier.DoubleValue = 1
                            Else
                                tempHistoryStratifier.DoubleValue = 0
                            End If
                        Next

                    Case "TSLE"
                        Dim isExposed As Boolean = False
                        'We don't do last exposed in gap history.  Only historical exposure.
                        For index As Integer = mHistories.Count - 1 To 0 Step -1
                            Dim history As History = DirectCast(mHistories(index), History)
                            Dim tempHistoryStratifier As HistoryStratifier = _
                            DirectCast(history.Stratifiers(stratifier.Id - 1), HistoryStratifier)
                            If tempHistoryStratifier.DoubleValue <> 0 Then isExposed = True
                            If isExposed = True Then
                                tempHistoryStratifier.DoubleValue = 0
                            Else
                                tempHistoryStratifier.DoubleValue = 1
                            End If
                        Next

                        ' With no exposure at all, the backward scan set every history to 1, so
                        ' they are reset to 0 and the flag is set for gap generation.
                        If isExposed = False Then
                            noExposure(stratifier.Id - 1) = True
                            For Each history As History In mHistories
                                DirectCast(history.Stratifiers(stratifier.Id - 1), HistoryStratifier).DoubleValue = 0
                            Next
                        End If

                    ' STAT is derived from the numeric value: 0 gives "Inactive" and anything else
                    ' gives "Active".
                    Case "STAT"
                        For Each history As History In mHistories
                            Dim tempHistoryStratifier As HistoryStratifier = _
                            DirectCast(history.Stratifiers(stratifier.Id - 1), HistoryStratifier)
                            If tempHistoryStratifier.DoubleValue = 0 Then
                                tempHistoryStratifier.StringValue = "Inactive"
                            Else
                                tempHistoryStratifier.StringValue = "Active"
                            End If
                        Next

                    ' XD keeps 0 and turns any other value into 1; negative values also become 1.
                    Case "XD"
                        For Each history As History In mHistories
                            Dim tempHistoryStratifier As HistoryStratifier = _
                            DirectCast(history.Stratifiers(stratifier.Id - 1), HistoryStratifier)
                            If tempHistoryStratifier.DoubleValue <> 0 Then
                                tempHistoryStratifier.DoubleValue = 1
                            End If
                        Next

                End Select
            Next

            ' Determine what type of temporals are in use
            gapEndDate = Date.MaxValue
            ' Gap histories between and after existing histories are only needed when a STAT, TSFE
            ' or TSLE stratifier is present.
            expectStatus = False

            For Each stratifier In stratifiers.Values

                ' Determine of the stratifier is a date or is status
                Select Case stratifier.StratifierType
                    Case "STAT", "TSFE", "TSLE"
                        expectStatus = True
                        Exit For
                End Select
            Next

            ' Assumes mHistories is sorted by begin date, since each gap runs up to the next
            ' history's begin.
            For index As Integer = 1 To mHistories.Count

                ' Get the current history
                Dim history As History = DirectCast(mHistories(index - 1), History)
                ' Every history, kept or new, gets a fresh sequential id. Its stratifiers are
                ' repointed to it so the rows stay linked.
                history.Id = NextHistoryId
                NextHistoryId += 1
                For Each tempHistoryStratifier As HistoryStratifier In history.Stratifiers
                    tempHistoryStratifier.HistoryId = history.Id
                Next

                updatedHistories.Add(history)

                ' The last history's gap runs to the DLO. Earlier ones run to the day before the
                ' next history begins.
                If index = mHistories.Count Then
                    gapEndDate = LastObservationDate
                Else
                    ' For example, a history ending 3/31 followed by one beginning 6/1 leaves a
                    ' gap from 4/1 to 5/31.
                    gapEndDate = CType(mHistories(index), History).BeginDate.AddDays(-1)
                End If

                ' See if the historical end date is before the next history's start date minus one day
                If expectStatus And history.EndDate < gapEndDate Then
                    ' Created only when the history ends before the gap end date. The flag passed
                    ' tells GenerateGapHistory whether this is the gap after the final history.
                    Dim gapHistory As History = _
                        GenerateGapHistory(stratifiers, _
                                           history.EndDate.AddDays(1), _
                                           gapEndDate, _
                                           history, _
                                           index = mHistories.Count, _
                                           noExposure, _
                                           NextHistoryId)

                    ' The gap took the current NextHistoryId, so the counter moves past it before
                    ' the next real history is numbered.
                    NextHistoryId = gapHistory.Id + 1
                    updatedHistories.Add(gapHistory)
                End If
            Next

            
            ' Determine if there aren't any histories.  If not a full gap history should be placed
            ' in the histories collection.
            If mHistories.Count = 0 Then
                ' A person with no histories gets one gap spanning risk begin to DLO, even when no
                ' status stratifier is in use. It has no prior history, so every carried value
                ' starts at zero.
                Dim gapHistory As History = _
                    GenerateGapHistory(stratifiers, _
                                       mRiskBeginDate, _
                                       mLastObservationDate, _
                                       Nothing, _
                                       False, _
                                       noExposure, _
                                       NextHistoryId)

                NextHistoryId = gapHistory.Id + 1
                updatedHistories.Add(gapHistory)
                
            End If

            ' The renumbered list, with gaps placed after the history they follow, replaces the
            ' original.
            mHistories = updatedHistories
            
            ' The caller passes this value into the next person's call so that history ids stay
            ' unique across persons.
            Return NextHistoryId
        End Function

#End Region

    End Class

#End Region

End Namespace
