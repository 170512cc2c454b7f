' Holds the settings that drive importing person, outcome and history files into a study database:
' file locations, column layouts, code recodings, the ICD revision choice and time-at-risk rules.
' Two shared factories fill a fresh object with one of two preset layouts. The public read/write
' properties are what XmlSerializer writes and reads, so the XML text is the stored form of the
' settings. That text lives in an [Option] row keyed by the fixed name "Import Options" and type
' "Import": the Prepare functions build parameterized commands, Insert and Update fill them from
' ExportXml, and Load reads the row back through ImportXml and takes LastModifiedDate from the
' database column. GenerateReportDataSet flattens the same settings into report rows, and several
' of those rows rely on parallel lists staying index-aligned.
Imports System.Text
Imports System.Data.SqlClient
Imports System.Xml
Imports Ltas.Data
Imports Ltas.Utility.Data
Imports Ltas.Utility
Imports Ltas.Utility.Sql
Imports Ltas.Utility.Reporting
Imports Ltas.Import
Imports System.Xml.Serialization
Imports System.IO

Namespace Objects

#Region " ImportOptions Object "

    ''' <summary>
    ''' Serializable marks the class for binary formatting, but persistence here goes through
    ''' XmlSerializer. That needs the public parameterless constructor below and handles only public
    ''' read/write properties, so private fields such as mDatabaseName never reach the stored XML.
    ''' </summary>
    <Serializable()> _
    Public Class ImportOptions

        ''' <summary>Create a new object.</summary>
        Public Sub New()
        End Sub

        ''' <summary>Create a new object with default project values.</summary>
        Public Shared Function SystemDefaults() As ImportOptions

            ' Setup options to reflect the defaults of the system
            Dim newOptions As New ImportOptions
            Dim col As ImportColumn

            ' General Options
            newOptions.mIncludeTerminal = True
            ' Terminal and underlying flags are both kept in this preset, matching the
            ' TerminalFlag and UnderlyingFlag columns mapped in the outcome layout below.
            ' PCLtasDefaults turns both off and maps neither column.
            newOptions.mIncludeUnderlying = True
            newOptions.mIncludeName = True
            newOptions.mIncludeRiskBegin = True

            ' Global Options Defaults
            newOptions.mStudyBeginDate = #1/1/1900#
            ' VB date literals are month/day/year, so the study window runs from the first day of
            ' 1900 through the last day of 1999. Both factories set the same window.
            newOptions.mStudyEndDate = #12/31/1999#
            ' Fixed is equivalent to common data format
            newOptions.mFileFormat = "Fixed"
            ' Only this factory sets a rate set. PCLtasDefaults leaves RateSet as Nothing, which
            ' the report prints as empty parentheses after the study's rate description.
            newOptions.mRateSet = "LTAS_Us92ur"

            ' Set the Person Field Mapping defaults
            col = New ImportColumn("ID", "ID", 1, 9)
            ' Number is the column's ordinal, which ReportColumns prints as "Column n" whenever
            ' FileFormat is not "Fixed". Numbering restarts at 1 for each of the three files.
            col.Number = 1
            newOptions.mPersonColumns.Add(col)
            ' Taking each number pair as start column and width, this layout leaves one blank
            ' column between fields: ID fills 1 to 9, column 10 is empty, Name runs 11 to 30,
            ' column 31 is empty, and Gender starts at 32.
            col = New ImportColumn("Name", "Name", 11, 20)
            col.Number = 2
            newOptions.mPersonColumns.Add(col)
            col = New ImportColumn("GenderCode", "Gender", 32, 1)
            col.Number = 3
            newOptions.mPersonColumns.Add(col)
            col = New ImportColumn("RaceCode", "Race", 34, 1)
            col.Number = 4
            newOptions.mPersonColumns.Add(col)
            ' ReportColumns replaces the colon in a label with a space, so "Vital:Status" is
            ' reported as "Vital Status".
            col = New ImportColumn("DeceasedFlag", "Vital:Status", 36, 1)
            col.Number = 5
            newOptions.mPersonColumns.Add(col)
            ' Dates take ten characters in this preset. A field starting at 38 ends at 47, leaving
            ' 48 blank before RiskBeginDate at 49. PCLtasDefaults gives dates eight characters
            ' instead.
            col = New ImportColumn("BirthDate", "Date:of Birth", 38, 10)
            col.Number = 6
            newOptions.mPersonColumns.Add(col)
            col = New ImportColumn("RiskBeginDate", "Risk:Begin Date", 49, 10)
            col.Number = 7
            newOptions.mPersonColumns.Add(col)
            ' LastObservationDate closes the person layout: 60 plus width 10 ends at column 69.
            col = New ImportColumn("LastObservationDate", "Date Last:Observed", 60, 10)
            col.Number = 8
            newOptions.mPersonColumns.Add(col)

            ' Set the Outcome Field Mapping defaults
            col = New ImportColumn("PersonID", "Person ID", 1, 9)
            ' The outcome and history layouts start again at column 1 and Number 1, because each
            ' list describes its own input file.
            col.Number = 1
            newOptions.mOutcomeColumns.Add(col)
            col = New ImportColumn("OccurrenceDate", "Occurrence:Date", 11, 10)
            col.Number = 2
            newOptions.mOutcomeColumns.Add(col)
            col = New ImportColumn("DiseaseCode", "Disease:Code", 22, 5)
            col.Number = 3
            newOptions.mOutcomeColumns.Add(col)
            col = New ImportColumn("TerminalFlag", "Terminal", 28, 1)
            col.Number = 4
            newOptions.mOutcomeColumns.Add(col)
            col = New ImportColumn("UnderlyingFlag", "Underlying", 30, 1)
            col.Number = 5
            newOptions.mOutcomeColumns.Add(col)

            ' Set the History Field Mapping defaults
            col = New ImportColumn("PersonID", "Person ID", 1, 9)
            col.Number = 1
            newOptions.mHistoryColumns.Add(col)
            col = New ImportColumn("BeginDate", "Begin:Date", 11, 10)
            col.Number = 2
            newOptions.mHistoryColumns.Add(col)
            col = New ImportColumn("EndDate", "End:Date", 22, 10)
            col.Number = 3
            newOptions.mHistoryColumns.Add(col)

            ' Set the vital status Mapping defaults
            newOptions.mVitalStatus.Add("alive")
            ' Vital status values and their codes are two parallel lists. Entry i of VitalStatus
            ' is coded as entry i of VitalStatusMappings, so "alive" is "A" and "deceased" is "D",
            ' and both lists must grow together.
            newOptions.mVitalStatusMappings.Add("A")
            newOptions.mVitalStatus.Add("deceased")
            newOptions.mVitalStatusMappings.Add("D")

            ' Set the Gender Mapping defaults
            newOptions.mGenders.Add("Male")
            newOptions.mGenderMappings.Add("M")
            ' Gender and race each use three parallel lists: value, code and a Boolean select
            ' flag. Both factories start every entry selected. GenerateReportDataSet indexes the
            ' code and flag lists by the value list's index, so they must be at least as long as
            ' the value list.
            newOptions.mGenderSelects.Add(True)
            newOptions.mGenders.Add("Female")
            newOptions.mGenderMappings.Add("F")
            newOptions.mGenderSelects.Add(True)

            ' Set the Race Mapping defaults
            newOptions.mRaces.Add("White")
            newOptions.mRaceMappings.Add("W")
            newOptions.mRaceSelects.Add(True)
            newOptions.mRaces.Add("All Other Races")
            newOptions.mRaceMappings.Add("N")
            newOptions.mRaceSelects.Add(True)

            ' ICD Revison Options
            newOptions.mIcdRevisionAtTimeOfDeath = True

            ' Every other ICD revision flag, every time-at-risk flag, Delimiter and the global
            ' risk date keep their type defaults (False, Nothing, Date.MinValue).
            Return newOptions

        End Function

        ''' <summary>Create a new object with the PCLtas default values.</summary>
        Public Shared Function PCLtasDefaults() As ImportOptions

            ' Setup options to reflect the defaults of the system
            Dim newOptions As New ImportOptions
            Dim col As ImportColumn

            ' General Options
            newOptions.mIncludeTerminal = False
            ' Both outcome flags are off here, and the outcome layout below maps no TerminalFlag
            ' or UnderlyingFlag column.
            newOptions.mIncludeUnderlying = False
            newOptions.mIncludeName = True
            newOptions.mIncludeRiskBegin = True

            ' Global Options Defaults
            newOptions.mStudyBeginDate = #1/1/1900#
            newOptions.mStudyEndDate = #12/31/1999#
            ' Fixed is equivalent to common data format
            newOptions.mFileFormat = "Fixed"

            ' Set the Person Field Mapping defaults
            col = New ImportColumn("ID", "ID", 1, 9)
            ' Fields here are packed with no gaps and no Number is assigned, so each column keeps
            ' ImportColumn's own initial Number. ID fills 1 to 9, Name starts at 10 and ends at
            ' 29, then Gender is at 30, Race at 31 and vital status at 32. Eight-character dates
            ' follow at 33, 41 and 49, ending at 56.
            newOptions.mPersonColumns.Add(col)
            col = New ImportColumn("Name", "Name", 10, 20)
            newOptions.mPersonColumns.Add(col)
            col = New ImportColumn("GenderCode", "Gender", 30, 1)
            newOptions.mPersonColumns.Add(col)
            col = New ImportColumn("RaceCode", "Race", 31, 1)
            newOptions.mPersonColumns.Add(col)
            col = New ImportColumn("DeceasedFlag", "Vital:Status", 32, 1)
            newOptions.mPersonColumns.Add(col)
            col = New ImportColumn("BirthDate", "Date:of Birth", 33, 8)
            newOptions.mPersonColumns.Add(col)
            col = New ImportColumn("RiskBeginDate", "Risk:Begin Date", 41, 8)
            newOptions.mPersonColumns.Add(col)
            col = New ImportColumn("LastObservationDate", "Date Last:Observed", 49, 8)
            newOptions.mPersonColumns.Add(col)

            ' Set the Outcome Field Mapping defaults
            col = New ImportColumn("PersonID", "Person ID", 1, 9)
            newOptions.mOutcomeColumns.Add(col)
            ' The occurrence date starts at 57, the column just past the last person field. The
            ' disease code is four characters wide here instead of five.
            col = New ImportColumn("OccurrenceDate", "Occurrence:Date", 57, 8)
            newOptions.mOutcomeColumns.Add(col)
            col = New ImportColumn("DiseaseCode", "Disease:Code", 65, 4)
            newOptions.mOutcomeColumns.Add(col)

            ' Set the History Field Mapping defaults
            col = New ImportColumn("PersonID", "Person ID", 27, 9)
            ' The history layout puts the dates first, at 1 to 8 and 9 to 16, and the person ID at
            ' 27 to 35. Columns 17 to 26 are not mapped.
            newOptions.mHistoryColumns.Add(col)
            col = New ImportColumn("BeginDate", "Begin:Date", 1, 8)
            newOptions.mHistoryColumns.Add(col)
            col = New ImportColumn("EndDate", "End:Date", 9, 8)
            newOptions.mHistoryColumns.Add(col)

            ' Set the vital status Mapping defaults
            newOptions.mVitalStatus.Add("alive")
            ' Vital status, gender and race use the codes "1" and "2" here rather than letters,
            ' with the same parallel-list pairing as SystemDefaults.
            newOptions.mVitalStatusMappings.Add("1")
            newOptions.mVitalStatus.Add("deceased")
            newOptions.mVitalStatusMappings.Add("2")

            ' Set the Gender Mapping defaults
            newOptions.mGenders.Add("Male")
            newOptions.mGenderMappings.Add("1")
            newOptions.mGenderSelects.Add(True)
            newOptions.mGenders.Add("Female")
            newOptions.mGenderMappings.Add("2")
            newOptions.mGenderSelects.Add(True)

            ' Set the Race Mapping defaults
            newOptions.mRaces.Add("White")
            newOptions.mRaceMappings.Add("1")
            newOptions.mRaceSelects.Add(True)
            newOptions.mRaces.Add("All Other Races")
            newOptions.mRaceMappings.Add("2")
            newOptions.mRaceSelects.Add(True)

            ' ICD Revison Options
            newOptions.mIcdRevisionAtTimeOfDeath = True

            ' RateSet, Delimiter and every column Number are left unset in this preset.
            Return newOptions

        End Function

        ''' <summary>The person-global categorical variables in effect.</summary>
        <XmlArrayItem(GetType(String))> _
        Public Property Globals() As ArrayList
            Get
                ' The getter hands out the live list, so a caller that adds or removes items
                ' changes these options directly. The setter swaps in a whole new list.
                ' XmlArrayItem declares String items so XmlSerializer can write and read the
                ' untyped ArrayList.
                Return mGlobals
            End Get
            Set(ByVal Value As ArrayList)
                mGlobals = Value
            End Set
        End Property
        ''' <summary>
        ''' Globals and GlobalLabels are parallel. The report pairs entry i of one with entry i of
        ''' the other, so GlobalLabels needs at least as many entries as Globals.
        ''' </summary>
        Private mGlobals As New ArrayList

        ''' <summary>The labels for each of the <see cref="Globals">global variables</see> in effect.</summary>
        <XmlArrayItem(GetType(String))> _
        Public Property GlobalLabels() As ArrayList
            Get
                Return mGlobalLabels
            End Get
            Set(ByVal Value As ArrayList)
                mGlobalLabels = Value
            End Set
        End Property
        Private mGlobalLabels As New ArrayList

        ''' <summary>Identifies whether or not this report has been completed.</summary>
        Public Property Completed() As Boolean
            Get
                ' Completed is a public read/write property, so it is stored in the XML along with
                ' the import settings.
                Return mCompleted
            End Get
            Set(ByVal Value As Boolean)
                mCompleted = Value
            End Set
        End Property
        Private mCompleted As Boolean

        ''' <summary>
        ''' Filled by Load from the connection's database name, and only when a row was found. As a
        ''' private field with no property, it never appears in the serialized XML.
        ''' </summary>
        Private mDatabaseName As String

#Region " General Options "

        ''' <summary>The input file format selected.</summary>
        Public Property FileFormat() As String
            Get
                Return mFileFormat
            End Get
            Set(ByVal Value As String)
                mFileFormat = Value
            End Set
        End Property
        ''' <summary>
        ''' Both factories set "Fixed". ReportColumns compares against that exact string to choose
        ''' position-and-width output, so any other value is reported by column number.
        ''' </summary>
        Private mFileFormat As String

        ''' <summary>The delimiter character.</summary>
        Public Property Delimiter() As String
            Get
                Return mDelimiter
            End Get
            Set(ByVal Value As String)
                mDelimiter = Value
            End Set
        End Property
        ''' <summary>
        ''' Left Nothing by both factories. It is stored in the XML like any other public property.
        ''' </summary>
        Private mDelimiter As String

        ''' <summary>The date the study begins.</summary>
        Public Property StudyBeginDate() As Date
            Get
                ' Both accessors drop the time part, so a value set at 14:30 on some day reads
                ' back as midnight of that day. The factories assign the field directly with
                ' time-free literals.
                Return mStudyBeginDate.Date
            End Get
            Set(ByVal Value As Date)
                mStudyBeginDate = Value.Date
            End Set
        End Property
        Private mStudyBeginDate As Date

        ''' <summary>The date the study ends.</summary>
        Public Property StudyEndDate() As Date
            Get
                Return mStudyEndDate.Date
            End Get
            Set(ByVal Value As Date)
                mStudyEndDate = Value.Date
            End Set
        End Property
        Private mStudyEndDate As Date

        '''<summary>Rate set to be used for calculation of SIRs.</summary>
        Public Property RateSet() As String
            Get
                ' The report prints this name in parentheses after Study.RateSet.Description.
                Return mRateSet
            End Get
            Set(ByVal Value As String)
                mRateSet = Value
            End Set
        End Property
        Private mRateSet As String

        ''' <summary>
        ''' XmlIgnore keeps this out of the serialized definition. Load fills it from the
        ''' LastModifiedDate column, which Insert and Update stamp with the server's GETDATE().
        ''' </summary>
        <XmlIgnore()> _
        Public Property LastModifiedDate() As DateTime
            Get
                Return mLastModifiedDate
            End Get
            Set(ByVal Value As DateTime)
                mLastModifiedDate = Value
            End Set
        End Property
        Private mLastModifiedDate As DateTime

#End Region

#Region " Person Field Options "

        ''' <summary>
        ''' Items are declared as ImportColumn for XmlSerializer. GenerateReportDataSet and
        ''' ReportColumns cast each item to ImportColumn, and ReportColumns sorts this same list in
        ''' place.
        ''' </summary>
        <XmlArrayItem(GetType(ImportColumn))> _
        Public Property PersonColumns() As ArrayList
            Get
                Return mPersonColumns
            End Get
            Set(ByVal Value As ArrayList)
                mPersonColumns = Value
            End Set
        End Property
        Private mPersonColumns As New ArrayList

        ''' <summary>Name of person input file.</summary>
        Public Property PersonFile() As String
            Get
                Return mPersonFile
            End Get
            Set(ByVal Value As String)
                ' SetFile shortens a name under the application's parent folder to a ".\" relative
                ' form before storing it, and FullyQualifyFile expands it again. The value must
                ' not be Nothing, because SetFile calls StartsWith on it.
                mPersonFile = SetFile(Value)
            End Set
        End Property
        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so an unset file is reported as blank.
        ''' </summary>
        Private mPersonFile As String = ""

        ''' <summary>
        ''' Names beginning with ".\" are resolved against the parent folder of
        ''' Application.StartupPath. Any other name comes back unchanged.
        ''' </summary>
        Public Shared Function FullyQualifyFile(ByVal File As String) As String
            ' Converts a file name to absolute path, if it is specified relative to the application directory
            If File.StartsWith(".\") Then
                ' Assumes that the LTAS installation location has not changed since this was set
                Dim root As String = Application.StartupPath
                ' Cutting just after the last backslash keeps the separator. A startup path of
                ' C:\Apps\Ltas\bin gives the root C:\Apps\Ltas\, so the remainder can be appended
                ' directly.
                root = root.Substring(0, root.LastIndexOf("\") + 1)
                ' Mid(File, 3) drops the leading ".\", so ".\Data\p.txt" becomes
                ' C:\Apps\Ltas\Data\p.txt with the root above.
                Return root & Mid(File, 3)
            Else
                Return File
            End If
        End Function

        ''' <summary>
        ''' The inverse of FullyQualifyFile: a name that starts with the same root is stored as "."
        ''' plus the rest. The match uses String.StartsWith, which is case-sensitive, so a path with
        ''' different casing stays absolute.
        ''' </summary>
        Private Shared Function SetFile(ByVal File As String) As String
            ' Converts a file name to relative path, if it is specified inside the application directory
            Dim root As String = Application.StartupPath
            root = root.Substring(0, root.LastIndexOf("\") + 1)

            ' An empty root (no "\" in the startup path, as under Mono) leaves every name as given.
            If root <> "" AndAlso File.StartsWith(root) Then
                ' Mid is 1-based, so starting at Len(root) keeps the root's final backslash. With
                ' the 13-character root C:\Apps\Ltas\ and the file C:\Apps\Ltas\Data\p.txt, Mid
                ' from 13 gives "\Data\p.txt", and the result is ".\Data\p.txt", which
                ' FullyQualifyFile maps back.
                Return "." & Mid(File, Len(root))
            Else
                Return File
            End If

        End Function

        ''' <summary>True to include person name in database versus discarding after import.</summary>
        Public Property IncludeName() As Boolean
            Get
                Return mIncludeName
            End Get
            Set(ByVal Value As Boolean)
                mIncludeName = Value
            End Set
        End Property
        Private mIncludeName As Boolean

        ''' <summary>True to include risk begin date in database versus discarding after import.</summary>
        Public Property IncludeRiskBegin() As Boolean
            Get
                Return mIncludeRiskBegin
            End Get
            Set(ByVal Value As Boolean)
                mIncludeRiskBegin = Value
            End Set
        End Property
        Private mIncludeRiskBegin As Boolean

#Region " Category Mapping "

        ''' <summary>List of distinct gender values.</summary>
        <XmlArrayItem(GetType(String))> _
        Public Property Genders() As ArrayList
            Get
                Return mGenders
            End Get
            Set(ByVal Value As ArrayList)
                mGenders = Value
            End Set
        End Property
        ''' <summary>
        ''' Genders, GenderMappings and GenderSelects are index-aligned, so entry i of each
        ''' describes one gender value. Edit them together.
        ''' </summary>
        Private mGenders As New ArrayList

        ''' <summary>How distinct gender values are mapped to categories.</summary>
        <XmlArrayItem(GetType(String))> _
        Public Property GenderMappings() As ArrayList
            Get
                Return mGenderMappings
            End Get
            Set(ByVal Value As ArrayList)
                mGenderMappings = Value
            End Set
        End Property
        ''' <summary>
        ''' Each entry is the code found in the input file for the gender at the same index of
        ''' Genders, such as "M" for "Male" in SystemDefaults.
        ''' </summary>
        Private mGenderMappings As New ArrayList

        ''' <summary>Which gender values to select.</summary>
        <XmlArrayItem(GetType(Boolean))> _
        Public Property GenderSelects() As ArrayList
            Get
                Return mGenderSelects
            End Get
            Set(ByVal Value As ArrayList)
                mGenderSelects = Value
            End Set
        End Property
        ''' <summary>
        ''' Holds Booleans. The report converts each one with CBool and prints "Included" or "Not
        ''' Included" beside the gender at the same index.
        ''' </summary>
        Private mGenderSelects As New ArrayList

        ''' <summary>List of distinct race values.</summary>
        <XmlArrayItem(GetType(String))> _
        Public Property Races() As ArrayList
            Get
                Return mRaces
            End Get
            Set(ByVal Value As ArrayList)
                mRaces = Value
            End Set
        End Property
        ''' <summary>
        ''' Races, RaceMappings and RaceSelects follow the same index-aligned rule as the gender
        ''' lists.
        ''' </summary>
        Private mRaces As New ArrayList

        ''' <summary>How distinct race values are mapped to categories.</summary>
        <XmlArrayItem(GetType(String))> _
        Public Property RaceMappings() As ArrayList
            Get
                Return mRaceMappings
            End Get
            Set(ByVal Value As ArrayList)
                mRaceMappings = Value
            End Set
        End Property
        Private mRaceMappings As New ArrayList

        ''' <summary>Which race categories to select.</summary>
        <XmlArrayItem(GetType(Boolean))> _
        Public Property RaceSelects() As ArrayList
            Get
                Return mRaceSelects
            End Get
            Set(ByVal Value As ArrayList)
                mRaceSelects = Value
            End Set
        End Property
        Private mRaceSelects As New ArrayList

        ''' <summary>List of distinct vital status values.</summary>
        <XmlArrayItem(GetType(String))> _
        Public Property VitalStatus() As ArrayList
            Get
                Return mVitalStatus
            End Get
            Set(ByVal Value As ArrayList)
                mVitalStatus = Value
            End Set
        End Property
        ''' <summary>
        ''' VitalStatus and VitalStatusMappings pair by index. There is no select list for vital
        ''' status, and the report prints only the code.
        ''' </summary>
        Private mVitalStatus As New ArrayList

        ''' <summary>How distinct vital status values are mapped to categories.</summary>
        <XmlArrayItem(GetType(String))> _
        Public Property VitalStatusMappings() As ArrayList
            Get
                Return mVitalStatusMappings
            End Get
            Set(ByVal Value As ArrayList)
                mVitalStatusMappings = Value
            End Set
        End Property
        Private mVitalStatusMappings As New ArrayList

#End Region

#End Region

        ''' <summary>
        ''' This list is also sorted in place by ReportColumns whenever a report is generated.
        ''' </summary>
        <XmlArrayItem(GetType(ImportColumn))> _
        Public Property OutcomeColumns() As ArrayList
            Get
                Return mOutcomeColumns
            End Get
            Set(ByVal Value As ArrayList)
                mOutcomeColumns = Value
            End Set
        End Property
        Private mOutcomeColumns As New ArrayList

        ''' <summary>Name of outcome input file.</summary>
        Public Property OutcomeFile() As String
            Get
                Return mOutcomeFile
            End Get
            Set(ByVal Value As String)
                ' Stored through SetFile, like PersonFile, so names under the application's parent
                ' folder are kept in ".\" form.
                mOutcomeFile = SetFile(Value)
            End Set
        End Property
        Private mOutcomeFile As String = ""

        ''' <summary>True to include terminal outcomes in database versus discarding after import.</summary>
        Public Property IncludeTerminal() As Boolean
            Get
                Return mIncludeTerminal
            End Get
            Set(ByVal Value As Boolean)
                mIncludeTerminal = Value
            End Set
        End Property
        Private mIncludeTerminal As Boolean

        ''' <summary>True to include underlying outcomes in database versus discarding after import.</summary>
        Public Property IncludeUnderlying() As Boolean
            Get
                Return mIncludeUnderlying
            End Get
            Set(ByVal Value As Boolean)
                mIncludeUnderlying = Value
            End Set
        End Property
        Private mIncludeUnderlying As Boolean

        ' ICD Revision Options

        ''' <summary>True to import ICD revision from the outcome file.</summary>
        <XmlElement(ElementName:="ICDRevFromFile")> _
        Public Property IcdRevisionFromFile() As Boolean
            Get
                Return mIcdRevisionFromFile
            End Get
            Set(ByVal Value As Boolean)
                mIcdRevisionFromFile = Value
            End Set
        End Property
        ''' <summary>
        ''' XmlElement renames this property to ICDRevFromFile in the stored XML, and XmlSerializer
        ''' matches elements by that name when loading. The three ICD revision flags are independent
        ''' Booleans, and the report ranks IcdRevisionAtTimeOfDeath first, then this flag, then the
        ''' global revision.
        ''' </summary>
        Private mIcdRevisionFromFile As Boolean

        ''' <summary>True to determine the ICD revision on the fly, using the date of diagnosis.</summary>
        <XmlElement(ElementName:="ICDRevAtTOD")> _
        Public Property IcdRevisionAtTimeOfDeath() As Boolean
            Get
                Return mIcdRevisionAtTimeOfDeath
            End Get
            Set(ByVal Value As Boolean)
                mIcdRevisionAtTimeOfDeath = Value
            End Set
        End Property
        Private mIcdRevisionAtTimeOfDeath As Boolean

        ''' <summary>True to use a global ICD revision for all diagnoses imported in this session.</summary>
        <XmlElement(ElementName:="ICDRevUsingGlobal")> _
        Public Property IcdRevisionUsingGlobal() As Boolean
            Get
                Return mIcdRevisionUsingGlobal
            End Get
            Set(ByVal Value As Boolean)
                mIcdRevisionUsingGlobal = Value
            End Set
        End Property
        Private mIcdRevisionUsingGlobal As Boolean

        ''' <summary>The global ICD revision to apply to all diagnoses imported in the session.</summary>
        <XmlElement(ElementName:="ICDRevGlobalRev")> _
        Public Property IcdRevisionGlobalRev() As Integer
            Get
                Return mIcdRevisionGlobalRev
            End Get
            Set(ByVal Value As Integer)
                mIcdRevisionGlobalRev = Value
            End Set
        End Property
        ''' <summary>
        ''' The report prints this only when neither IcdRevisionAtTimeOfDeath nor
        ''' IcdRevisionFromFile is set. It is 0 unless assigned.
        ''' </summary>
        Private mIcdRevisionGlobalRev As Integer

        <XmlArrayItem(GetType(ImportColumn))> _
        Public Property HistoryColumns() As ArrayList
            Get
                Return mHistoryColumns
            End Get
            Set(ByVal Value As ArrayList)
                mHistoryColumns = Value
            End Set
        End Property
        ''' <summary>
        ''' In the report, a history column whose Name matches an agent's Name is listed under the
        ''' agents. Any other history column with Stratify set is listed as a temporal stratifier.
        ''' </summary>
        Private mHistoryColumns As New ArrayList

        ''' <summary>Name of history input file.</summary>
        Public Property HistoryFile() As String
            Get
                Return mHistoryFile
            End Get
            Set(ByVal Value As String)
                mHistoryFile = SetFile(Value)
            End Set
        End Property
        Private mHistoryFile As String = ""

        ''' <summary>
        ''' Items are Agent objects. The report adds each Name to a Hashtable with Add, which throws
        ''' on a duplicate key, so agent names must be distinct.
        ''' </summary>
        <XmlArrayItem(GetType(Agent))> _
        Public Property Agents() As ArrayList
            Get
                Return mAgents
            End Get
            Set(ByVal Value As ArrayList)
                mAgents = Value
            End Set
        End Property
        Private mAgents As New ArrayList

#Region " Time at Risk Options "

        ''' <summary>Determines whether the end of risk for each person defaults to that person's date last observed, or the end of the study if no observation is available.</summary>
        <XmlElement(ElementName:="EndRiskAtDLO")> _
        Public Property EndRiskAtDlo() As Boolean
            Get
                Return mEndRiskAtDLO
            End Get
            Set(ByVal Value As Boolean)
                mEndRiskAtDLO = Value
            End Set
        End Property
        ''' <summary>
        ''' Stored as EndRiskAtDLO in the XML. The report prints "Date Last Observed" when it is set
        ''' and "End of Study" otherwise.
        ''' </summary>
        Private mEndRiskAtDLO As Boolean

        ' Begin date options for risk times

        ''' <summary>Determines whether all person's risk calculations begin at a single, specified date.</summary>
        Public Property BeginRiskUsingGlobal() As Boolean
            Get
                Return mBeginRiskUsingGlobal
            End Get
            Set(ByVal Value As Boolean)
                mBeginRiskUsingGlobal = Value
            End Set
        End Property
        ''' <summary>
        ''' The report prints a separate Yes/No row for each of the four begin-risk flags. Neither
        ''' factory sets any of them, and no code in the class ties them together.
        ''' </summary>
        Private mBeginRiskUsingGlobal As Boolean

        ''' <summary>Date to use when <c>mBeginRiskUsingGlobal</c> is true; in effect for all risk calculations.</summary>
        Public Property BeginRiskGlobalDate() As Date
            Get
                Return mBeginRiskGlobalDate.Date
            End Get
            Set(ByVal Value As Date)
                mBeginRiskGlobalDate = Value.Date
            End Set
        End Property
        ''' <summary>
        ''' Printed only when BeginRiskUsingGlobal is True. It is Date.MinValue unless assigned.
        ''' </summary>
        Private mBeginRiskGlobalDate As Date

        ''' <summary>Determines whether a person's first recorded history determines the beginning of thier at risk time.</summary>
        Public Property BeginRiskAtFirstExposed() As Boolean
            Get
                Return mBeginRiskAtFirstExposed
            End Get
            Set(ByVal Value As Boolean)
                mBeginRiskAtFirstExposed = Value
            End Set
        End Property
        Private mBeginRiskAtFirstExposed As Boolean

        ''' <summary>Determines whether risk for individuals begins at study begin.</summary>
        Public Property BeginRiskAtStudyBegin() As Boolean
            Get
                Return mBeginRiskAtStudyBegin
            End Get
            Set(ByVal Value As Boolean)
                mBeginRiskAtStudyBegin = Value
            End Set
        End Property
        Private mBeginRiskAtStudyBegin As Boolean

        ''' <summary>Determines whether risk for individuals begins at the date from person data.</summary>
        Public Property BeginRiskFromPersonFile() As Boolean
            Get
                Return mBeginRiskFromPersonFile
            End Get
            Set(ByVal Value As Boolean)
                mBeginRiskFromPersonFile = Value
            End Set
        End Property
        Private mBeginRiskFromPersonFile As Boolean

#End Region

        ''' <summary>Returns a dataset with the setup of the option set for reporting</summary>
        Public Function GenerateReportDataSet(ByVal Study As Study) As DataSet

            ' Each row fills up to five columns of the first table: section heading, item and
            ' value, then a sub-item and its detail. Rows that use the last two columns put an
            ' empty string in the value column.
            Dim ds As New OptionReportDataSet
            Dim mainTable As DataTable = ds.Tables(0)
            Dim mainRow As DataRow

            'Set the project with relative path for shorter file name
            Dim File As String = Study.DatabaseFile
            ' A database file under the project root is shown relative to it, and the +1 also
            ' skips the separator after the root. For example, the root D:\Projects and the file
            ' D:\Projects\S1.mdf give S1.mdf. A file elsewhere keeps its full path.
            Dim Root As String = MainForm.GetLtasProjectRoot()
            Dim InLtasPath As Boolean = File.StartsWith(Root)
            If InLtasPath Then
                File = File.Substring(Root.Length + 1)
            End If

            ' Setup Header items
            mainRow = mainTable.NewRow
            mainRow(0) = "Project Options"
            mainRow(1) = "Project File"
            mainRow(2) = File
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Project Options"
            mainRow(1) = "References Rates"
            ' Combines the study's rate-set description with this object's rate-set name. Both
            ' must be available, because Study.RateSet is dereferenced directly.
            mainRow(2) = Study.RateSet.Description & " (" & Me.mRateSet & ")"
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Project Options"
            mainRow(1) = "Study Begin Date"
            ' ToShortDateString follows the current culture, so the same options can print in a
            ' different date order on another machine.
            mainRow(2) = mStudyBeginDate.ToShortDateString()
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Project Options"
            mainRow(1) = "Study End Date"
            mainRow(2) = mStudyEndDate.ToShortDateString()
            mainTable.Rows.Add(mainRow)

            ' Writes one row per global variable, with its label taken from the same index of
            ' mGlobalLabels.
            For i As Integer = 0 To Me.mGlobals.Count - 1
                mainRow = mainTable.NewRow
                mainRow(0) = "Project Options"
                mainRow(1) = "Global Categoricals"
                mainRow(2) = ""
                mainRow(3) = mGlobals(i)
                mainRow(4) = mGlobalLabels(i)
                mainTable.Rows.Add(mainRow)
            Next

            ' Setup Import Options
            mainRow = mainTable.NewRow
            mainRow(0) = "Import File Locations & Format"
            mainRow(1) = "Person Import File"
            ' File names are printed as stored, so files under the application folder appear in
            ' their ".\" relative form.
            mainRow(2) = mPersonFile
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Import File Locations & Format"
            mainRow(1) = "Outcome Import File"
            mainRow(2) = mOutcomeFile
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Import File Locations & Format"
            mainRow(1) = "History Import File"
            mainRow(2) = mHistoryFile
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Import File Locations & Format"
            mainRow(1) = "File Type"
            mainRow(2) = mFileFormat
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Optional Person File Fields"
            mainRow(1) = "Include Name?"
            mainRow(2) = ReportBoolean(mIncludeName)
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Optional Person File Fields"
            mainRow(1) = "Include Risk Begin Date?"
            mainRow(2) = ReportBoolean(mIncludeRiskBegin)
            mainTable.Rows.Add(mainRow)

            ' Only person columns with Stratify set are listed as fixed stratifiers, by name and
            ' label.
            For Each ic As ImportColumn In mPersonColumns
                If ic.Stratify Then
                    mainRow = mainTable.NewRow
                    mainRow(0) = "Optional Person File Fields"
                    mainRow(1) = "Fixed Stratifiers"
                    mainRow(2) = ""
                    mainRow(3) = ic.Name
                    mainRow(4) = ic.Label
                    mainTable.Rows.Add(mainRow)
                End If
            Next

            ' Writes one row per gender. For the SystemDefaults "Male" entry, the detail reads
            ' "Coded As M, Included".
            For i As Integer = 0 To Me.mGenders.Count - 1
                mainRow = mainTable.NewRow
                mainRow(0) = "Recoding of Person File Fields"
                mainRow(1) = "Genders"
                mainRow(2) = ""
                mainRow(3) = mGenders(i)
                mainRow(4) = "Coded As " & mGenderMappings(i)
                If CBool(mGenderSelects(i)) Then
                    mainRow(4) = mainRow(4) & ", Included"
                Else
                    mainRow(4) = mainRow(4) & ", Not Included"
                End If
                mainTable.Rows.Add(mainRow)
            Next

            ' Races follow the same pattern, for example "All Other Races" with "Coded As N,
            ' Included".
            For i As Integer = 0 To Me.mRaces.Count - 1
                mainRow = mainTable.NewRow
                mainRow(0) = "Recoding of Person File Fields"
                mainRow(1) = "Races"
                mainRow(2) = ""
                mainRow(3) = mRaces(i)
                mainRow(4) = "Coded As " & mRaceMappings(i)
                If CBool(mRaceSelects(i)) Then
                    mainRow(4) = mainRow(4) & ", Included"
                Else
                    mainRow(4) = mainRow(4) & ", Not Included"
                End If
                mainTable.Rows.Add(mainRow)
            Next

            ' Vital status rows show only the code, because there is no select list to report.
            For i As Integer = 0 To Me.mVitalStatus.Count - 1
                mainRow = mainTable.NewRow
                mainRow(0) = "Recoding of Person File Fields"
                mainRow(1) = "Vital Status"
                mainRow(2) = ""
                mainRow(3) = mVitalStatus(i)
                mainRow(4) = "Coded As " & mVitalStatusMappings(i)
                mainTable.Rows.Add(mainRow)
            Next

            ' The four begin-risk rows are written unconditionally, one per flag, whatever
            ' combination is set.
            mainRow = mainTable.NewRow
            mainRow(0) = "Time At Risk Options"
            mainRow(1) = "Begin Risk Accumulation"
            mainRow(2) = ""
            mainRow(3) = "1st Exposed Date?"
            mainRow(4) = ReportBoolean(mBeginRiskAtFirstExposed)
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Time At Risk Options"
            mainRow(1) = "Begin Risk Accumulation"
            mainRow(2) = ""
            mainRow(3) = "Study Begin Date?"
            mainRow(4) = ReportBoolean(mBeginRiskAtStudyBegin)
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Time At Risk Options"
            mainRow(1) = "Begin Risk Accumulation"
            mainRow(2) = ""
            mainRow(3) = "From Person Data?"
            mainRow(4) = ReportBoolean(mBeginRiskFromPersonFile)
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Time At Risk Options"
            mainRow(1) = "Begin Risk Accumulation"
            mainRow(2) = ""
            mainRow(3) = "Global Date?"
            mainRow(4) = ReportBoolean(mBeginRiskUsingGlobal)
            ' CStr of a date with no time part prints only the date, and the setter strips any
            ' time part.
            If mBeginRiskUsingGlobal Then
                mainRow(4) = mainRow(4) & ", Date = " & CStr(mBeginRiskGlobalDate)
            End If
            mainTable.Rows.Add(mainRow)

            ' end of risk
            mainRow = mainTable.NewRow
            mainRow(0) = "Time At Risk Options"
            mainRow(1) = "End Risk Accumulation"
            ' End of risk has only two outcomes: the date last observed or the end of the study.
            If mEndRiskAtDLO Then
                mainRow(2) = "Date Last Observed"
            Else
                mainRow(2) = "End of Study"
            End If
            mainTable.Rows.Add(mainRow)

            ' do colum mapping for person file
            ReportColumns(mainTable, "Mapping of Person Fields", mPersonColumns)

            ' Builds the comma-joined list of stratifications for each agent in the loop below.
            Dim separator As String

            ' Outcome options
            mainRow = mainTable.NewRow
            mainRow(0) = "Outcome File Options"
            mainRow(1) = "Include Terminal?"
            mainRow(2) = ReportBoolean(mIncludeTerminal)
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Outcome File Options"
            mainRow(1) = "Include Underlying?"
            mainRow(2) = ReportBoolean(mIncludeUnderlying)
            mainTable.Rows.Add(mainRow)
            mainRow = mainTable.NewRow
            mainRow(0) = "Outcome File Options"
            mainRow(1) = "Use ICD Revision"
            ' The branches set a precedence. The global revision is printed whenever the first two
            ' flags are False, whatever IcdRevisionUsingGlobal holds.
            If mIcdRevisionAtTimeOfDeath Then
                mainRow(2) = "In Effect at Time of Death"
            ElseIf mIcdRevisionFromFile Then
                mainRow(2) = "From Outcome File"
            Else
                mainRow(2) = "Global: " & mIcdRevisionGlobalRev
            End If
            mainTable.Rows.Add(mainRow)

            ' do column mapping for outcome file
            ReportColumns(mainTable, "Mapping of Outcome Fields", mOutcomeColumns)

            ' History options

            Dim keys As New Hashtable
            ' keys remembers the agent names so the history loop can skip columns already reported
            ' as agents. A repeated agent name makes Hashtable.Add throw.
            For Each ag As Agent In mAgents
                keys.Add(ag.Name, ag)
                mainRow = mainTable.NewRow
                mainRow(0) = "Optional History Fields - Exposure Agents"
                mainRow(1) = ag.Name
                mainRow(2) = ""
                ' separator starts empty and becomes "," after the first flag. An agent stratified
                ' by level and TSFE shows "Level,TSFE", and an agent with no flags shows an empty
                ' value.
                separator = ""
                If ag.StratifyLevel Then
                    mainRow(2) = mainRow(2) & separator & "Level"
                    separator = ","
                End If
                If ag.StratifyDuration Then
                    mainRow(2) = mainRow(2) & separator & "Duration"
                    separator = ","
                End If
                If ag.StratifyTsfe Then
                    mainRow(2) = mainRow(2) & separator & "TSFE"
                    separator = ","
                End If
                If ag.StratifyTsle Then
                    mainRow(2) = mainRow(2) & separator & "TSLE"
                    separator = ","
                End If
                If ag.StratifyStatus Then
                    mainRow(2) = mainRow(2) & separator & "Exposure Status"
                    separator = ","
                End If
                mainTable.Rows.Add(mainRow)
            Next

            For Each ic As ImportColumn In mHistoryColumns
                ' And evaluates both operands. Columns whose names are agent names are excluded
                ' here because the agent rows above already cover them.
                If ic.Stratify And Not keys.Contains(ic.Name) Then
                    mainRow = mainTable.NewRow
                    mainRow(0) = "Optional History Fields - Temporal Stratifiers"
                    mainRow(1) = ic.Name
                    mainRow(2) = ic.Label
                    mainTable.Rows.Add(mainRow)
                End If
            Next

            ' do colum mapping for history file
            ReportColumns(mainTable, "Mapping of History Fields", mHistoryColumns)

            ' By the time this returns, the three ReportColumns calls have reordered
            ' PersonColumns, OutcomeColumns and HistoryColumns in place.
            Return ds

        End Function

        Private Sub ReportColumns(ByVal table As DataTable, ByVal group As String, ByVal cols As ArrayList)

            ' ArrayList.Sort reorders the caller's list in place using the items' own comparison.
            ' The option's column lists keep the new order afterward and are serialized in it.
            cols.Sort()
            For Each ic As ImportColumn In cols
                Dim mainRow As DataRow = table.NewRow
                mainRow(0) = group
                ' Colons become spaces, so "Date:of Birth" is reported as "Date of Birth".
                mainRow(1) = ic.Label.Replace(":", " ")
                ' A Number of -1 marks the duration column. Its row describes an accumulated value
                ' instead of a location in the file.
                If ic.Number = -1 Then ' special duration column
                    mainRow(2) = "Duration accumulated for each record"
                Else
                    ' Fixed layouts show start and width, for example "Column 38, width 10" for
                    ' the SystemDefaults birth date. Any other format shows Number, for example
                    ' "Column 6" for the same field.
                    If mFileFormat = "Fixed" Then
                        mainRow(2) = "Column " & ic.Position & ", width " & ic.Width
                    Else
                        mainRow(2) = "Column " & ic.Number
                    End If
                End If
                table.Rows.Add(mainRow)
            Next

        End Sub

        Private Shared Function ReportBoolean(ByVal flag As Boolean) As String
            If flag Then Return "Yes" Else Return "No"
        End Function

#Region " Serialization "

        ''' <summary>Exports this object's contents to XML</summary>
        ''' <returns>If successful, returns the object serialized as a string.  If not successful the return value is an empty string.</returns>
        Public Function ExportXml() As String

            ' The serializer is built for the runtime type, so an instance of a derived type is
            ' written with its own public members.
            Dim serializer As New XmlSerializer(Me.GetType())
            Dim writer As New StringWriter
            Try
                ' Errors are written to the console and not rethrown. The caller receives an empty
                ' string on failure and never sees an exception.
                serializer.Serialize(writer, Me)
            Catch e As Exception
                Console.WriteLine(e.Message)
                Return ""
            End Try
            ' Reached only on success, and returns the whole XML document as text.
            Return writer.ToString()

        End Function

        ''' <summary>Imports the specified XML into this object's properties.</summary>
        Public Shared Function ImportXml(ByVal xml As String) As Object

            ' Being Shared, this returns a new object rather than filling an existing one, typed
            ' as Object, so callers cast it as Load does. Deserialize throws on malformed or
            ' mismatched XML, and the exception is not caught here.
            Dim serializer As New XmlSerializer(GetType(ImportOptions))
            Dim reader As New StringReader(xml)
            Return serializer.Deserialize(reader)

        End Function

#End Region

        ''' <summary>Prepare a SQL command for loading the import options setup</summary>
        Public Shared Function PrepareLoadCommand(ByVal Connection As SqlConnection) As SqlCommand

            ' Parameters are added without values. Callers set @Name and @Type before executing,
            ' as Exists does.
            Dim command As SqlCommand
            command = Connection.CreateCommand
            command.CommandText = _
            "SELECT Name, Type, Definition, LastModifiedDate " & _
            "FROM [Option] " & _
            "WHERE Name = @Name And Type = @Type"
            command.CommandType = CommandType.Text
            ' All three Prepare functions declare @Name and @Type the same way, so Insert and
            ' Update can fill either command with the same code.
            command.Parameters.Add("@Name", SqlDbType.VarChar, 50)
            command.Parameters.Add("@Type", SqlDbType.VarChar, 20)
            Return command

        End Function

        ''' <summary>Prepare a SQL command for inserting a new import options setup</summary>
        Public Shared Function PrepareInsertCommand(ByVal Connection As SqlConnection) As SqlCommand

            ' Perform an insert command if this is a new datasource
            Dim command As SqlCommand
            command = Connection.CreateCommand
            ' GETDATE() stamps the row with the database server's clock, not this machine's. The
            ' stamp is read back only through Load.
            command.CommandText = _
            "INSERT INTO [Option](Name, Type, Definition, LastModifiedDate) " & _
            "VALUES(@Name,@Type,@Definition,GETDATE())"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@Name", SqlDbType.VarChar, 50)
            command.Parameters.Add("@Type", SqlDbType.VarChar, 20)
            ' Text holds the full XML definition, which is not bound by the 50- and 20-character
            ' sizes of the key parameters.
            command.Parameters.Add("@Definition", SqlDbType.Text)
            Return command

        End Function

        ''' <summary>Prepare a SQL command to update an existing import datasource</summary>
        Public Shared Function PrepareUpdateCommand(ByVal Connection As SqlConnection) As SqlCommand

            ' Perform an update command if this is an existing datasource
            Dim command As SqlCommand
            command = Connection.CreateCommand
            ' Matches on the same fixed Name and Type as Load. The row count from ExecuteNonQuery
            ' is ignored, so an Update before any Insert changes nothing and raises no error.
            ' Exists can tell which of the two applies.
            command.CommandText = _
            "UPDATE [Option] SET " & _
            "Definition = @Definition, LastModifiedDate = GETDATE() " & _
            "WHERE Name = @Name And Type = @Type"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@Name", SqlDbType.VarChar, 50)
            command.Parameters.Add("@Type", SqlDbType.VarChar, 20)
            command.Parameters.Add("@Definition", SqlDbType.Text)
            Return command

        End Function

        ''' <summary>Insert a row containing this datasource's definition</summary>
        Public Sub Insert(ByVal Command As SqlCommand)

            ' Setup parameters and insert the options data
            Command.Parameters("@Name").Value = "Import Options"
            ' Name and Type are constants here and in Update, Load and Exists, so every
            ' ImportOptions reads and writes the same key.
            Command.Parameters("@Type").Value = "Import"
            ' ExportXml returns an empty string when serialization fails, and that string is
            ' written as the definition.
            Command.Parameters("@Definition").Value = ExportXml()
            ' Runs at once on the command's connection, which the caller must already have opened.
            Command.ExecuteNonQuery()

        End Sub

        ''' <summary>Inserts a new import datasource</summary>
        Public Sub Insert(ByVal Connection As SqlConnection)
            ' Builds a fresh command on each call. The SqlCommand overload lets a caller prepare
            ' one command and reuse it.
            Dim command As SqlCommand = PrepareInsertCommand(Connection)
            Insert(command)
        End Sub

        ''' <summary>Updates this datasource's definition</summary>
        Public Sub Update(ByVal Command As SqlCommand)

            ' Setup parameters and update the options data
            Command.Parameters("@Name").Value = "Import Options"
            Command.Parameters("@Type").Value = "Import"
            ' Uses the same key and the same XML as Insert; only the SQL statement differs.
            Command.Parameters("@Definition").Value = ExportXml()
            Command.ExecuteNonQuery()

        End Sub

        ''' <summary>Updates this datasource's definition</summary>
        Public Sub Update(ByVal Connection As SqlConnection)
            Dim command As SqlCommand = PrepareUpdateCommand(Connection)
            Update(command)
        End Sub

        ''' <summary>Loads an import definition from a reader</summary>
        Public Shared Function Load(ByVal Reader As SqlDataReader) As ImportOptions

            ' Load the options data
            Dim options As ImportOptions
            ' Ordinals 2 and 3 follow the SELECT order Name, Type, Definition, LastModifiedDate,
            ' so any reader passed here must return its columns in that order.
            options = CType(ImportOptions.ImportXml(Reader.GetString(2)), ImportOptions)
            ' LastModifiedDate is excluded from the XML by XmlIgnore, so it is taken from the row
            ' instead.
            options.LastModifiedDate = Reader.GetDateTime(3)
            Return options

        End Function

        ''' <summary>Loads the import options</summary>
        Public Shared Function Load(ByVal Connection As SqlConnection) As ImportOptions

            ' The command comes from Report.PrepareLoadCommand. It must carry @Name and @Type
            ' parameters and return Definition and LastModifiedDate at ordinals 2 and 3 for
            ' Load(reader) to work.
            Dim command As SqlCommand = Report.PrepareLoadCommand(Connection)
            command.Parameters("@Name").Value = "Import Options"
            command.Parameters("@Type").Value = "Import"

            ' Query the import options
            Dim o As ImportOptions
            Dim reader As SqlDataReader = command.ExecuteReader()
            ' When no row matches, the caller gets an empty ImportOptions rather than a preset:
            ' empty lists, False flags, Date.MinValue dates and no database name.
            o = New ImportOptions
            Try
            ' Only the first matching row is read.
            If reader.Read Then
                o = Load(reader)
                o.mDatabaseName = Connection.Database
            End If
            Finally
            ' Closing in Finally releases the reader even when deserialization throws, so the
            ' connection is free for later commands.
            reader.Close()
            End Try

            Return o

        End Function

        ''' <summary>Check to see if import options exist in this database.</summary>
        Public Shared Function Exists(ByVal Connection As SqlConnection) As Boolean

            ' Uses this class's own load command with the same fixed key as Insert, Update and
            ' Load.
            Dim command As SqlCommand = PrepareLoadCommand(Connection)
            command.Parameters("@Name").Value = "Import Options"
            command.Parameters("@Type").Value = "Import"

            ' Query the import options
            Dim reader As SqlDataReader = command.ExecuteReader()
            ' True when at least one matching row exists. The stored XML is neither read nor
            ' checked.
            Exists = reader.Read
            reader.Close()

        End Function

    End Class

#End Region

End Namespace
