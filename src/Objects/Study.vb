' Holds one study's identity and settings: its database name, file value and modification date,
' its import and stratify options, its saved analysis reports, and the categories of its chosen
' rate set. Load(reader) fills only the identity columns and drops the options and reports, so the
' property getters fetch them later from the study database. Load(SystemConnection, ...) reads the
' options at once, finds the rate set named in the import options through the system database, and
' fills the age, period, gender and race categories from that rate set's own database. ExportXml
' and ImportXml round-trip the public properties that are not marked XmlIgnore.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.IO
Imports System.Security.Permissions

Namespace Objects
Public Class Study

  Public Sub New()
  End Sub

  Public Sub New(ByVal Reader As SqlDataReader)
    Load(Reader)
  End Sub

  Private mDatabaseName As String
  Private mDatabaseFile As String
  Private mLastModifiedDate As Date
  ''' <summary>
  ''' These start as new objects, so the lazy getters never touch a database on a Study built with
  ''' the parameterless constructor; Load(reader) sets all three to Nothing to start lazy loading.
  ''' </summary>
  Private mImportOptions As New ImportOptions
  Private mStratifyOptions As New StratifyOptions
  Private mAnalyzeReports As New ArrayList
  Private mRateSet As RateSet
  Private mFirstRateAge As Age
  Private mFirstRatePeriod As CalendarPeriod
  Private mAgeCategories As AgeCollection
  Private mGenderCategories As GenderCollection
  Private mRaceCategories As RaceCollection
  Private mCalendarPeriods As CalendarPeriodCollection

  Public Property DatabaseName() As String
    Get
      Return mDatabaseName
    End Get
    Set(ByVal Value As String)
      mDatabaseName = Value
    End Set
  End Property

  ''' <summary>
  ''' Written under the element name Description, so ExportXml puts the file value there and
  ''' ImportXml reads it back from that element.
  ''' </summary>
  <XmlElement(ElementName:="Description")> _
    Public Property DatabaseFile() As String
    Get
      Return mDatabaseFile
    End Get
    Set(ByVal Value As String)
      mDatabaseFile = Value
    End Set
  End Property

  Public Property LastModifiedDate() As Date
    Get
      Return mLastModifiedDate
    End Get
    Set(ByVal Value As Date)
      mLastModifiedDate = Value
    End Set
  End Property

  Public Property ImportOptions() As ImportOptions
    Get
      ' Runs only after a Load has set the field to Nothing. It needs mDatabaseName, because that
      ' picks the study database, and the connection is closed even if loading throws.
      If mImportOptions Is Nothing Then
        Dim Connection As SqlConnection = Nothing
        Try
          Connection = Database.DatabaseEngine.OpenStudyConnection(mDatabaseName)
          mImportOptions = Objects.ImportOptions.Load(Connection)
        Finally
          If Not Connection Is Nothing Then
            Connection.Close()
          End If
        End Try
      End If
      Return mImportOptions
    End Get
    Set(ByVal Value As ImportOptions)
      mImportOptions = Value
    End Set
  End Property

  Public Property StratifyOptions() As StratifyOptions
    Get
      If mStratifyOptions Is Nothing Then
        Dim Connection As SqlConnection = Nothing
        Try
          Connection = Database.DatabaseEngine.OpenStudyConnection(mDatabaseName)
          mStratifyOptions = Objects.StratifyOptions.Load(Connection)
        Finally
          If Not Connection Is Nothing Then
            Connection.Close()
          End If
        End Try
      End If
      Return mStratifyOptions
    End Get
    Set(ByVal Value As StratifyOptions)
      mStratifyOptions = Value
    End Set
  End Property

  <XmlArrayItem(Type:=GetType(Report))>
  Public Property AnalyzeReports() As ArrayList
    Get
      ' Reports go into a local list and are stored only when all have loaded, so an exception
      ' part way leaves the field Nothing and the next read starts again.
      If mAnalyzeReports Is Nothing Then
        Dim LoadedReports As New ArrayList
        Dim Connection As SqlConnection = Nothing
        Try
          Connection = Database.DatabaseEngine.OpenStudyConnection(mDatabaseName)
          Dim Reports As New ReportList
          Reports.Load(Connection)
          Dim ReportName As String
          For Each ReportName In Reports
            Dim Report As Report = Objects.Report.Load(Connection, ReportName)
            LoadedReports.Add(Report)
          Next
          mAnalyzeReports = LoadedReports
        Finally
          If Not Connection Is Nothing Then
            Connection.Close()
          End If
        End Try
      End If
      Return mAnalyzeReports
    End Get
    Set(ByVal Value As ArrayList)
      mAnalyzeReports = Value
    End Set
  End Property

  <XmlIgnore()>
  Public Property RateSet() As RateSet
    Get
      Return mRateSet
    End Get
    Set(ByVal Value As RateSet)
      mRateSet = Value
    End Set
  End Property

  <XmlIgnore()>
  Public Property FirstRateAge() As Age
    Get
      Return mFirstRateAge
    End Get
    Set(ByVal Value As Age)
      mFirstRateAge = Value
    End Set
  End Property

  <XmlIgnore()>
  Public Property FirstRatePeriod() As CalendarPeriod
    Get
      Return mFirstRatePeriod
    End Get
    Set(ByVal Value As CalendarPeriod)
      mFirstRatePeriod = Value
    End Set
  End Property

  <XmlIgnore()>
  Public Property AgeCategories() As AgeCollection
    Get
      Return mAgeCategories
    End Get
    Set(ByVal Value As AgeCollection)
      mAgeCategories = Value
    End Set
  End Property

  <XmlIgnore()>
  Public Property CalendarPeriods() As CalendarPeriodCollection
    Get
      Return mCalendarPeriods
    End Get
    Set(ByVal Value As CalendarPeriodCollection)
      mCalendarPeriods = Value
    End Set
  End Property

  <XmlIgnore()>
  Public Property GenderCategories() As GenderCollection
    Get
      Return mGenderCategories
    End Get
    Set(ByVal Value As GenderCollection)
      mGenderCategories = Value
    End Set
  End Property

  <XmlIgnore()>
  Public Property RaceCategories() As RaceCollection
    Get
      Return mRaceCategories
    End Get
    Set(ByVal Value As RaceCollection)
      mRaceCategories = Value
    End Set
  End Property

  ''' <summary>
  ''' Column 0 is the database name and column 1 the file. A missing third column, or a null in it,
  ''' sets LastModifiedDate to the current time.
  ''' </summary>
  Public Sub Load(ByVal Reader As SqlDataReader)
    mDatabaseName = Reader.GetString(0)
    mDatabaseFile = Reader.GetString(1)
    If Reader.FieldCount = 2 Then
      mLastModifiedDate = Date.Now
    Else
      If Reader.IsDBNull(2) Then
        mLastModifiedDate = Date.Now
      Else
        mLastModifiedDate = Reader.GetDateTime(2)
      End If
    End If
    mImportOptions = Nothing
    mStratifyOptions = Nothing
    mAnalyzeReports = Nothing
  End Sub

  ''' <summary>
  ''' Reads both option sets from the study database, then checks the rate set named in
  ''' ImportOptions against the system database's list, using the lower-cased name as the key.
  ''' </summary>
  Public Sub Load(ByVal SystemConnection As SqlConnection, ByVal DatabaseName As String, ByVal DatabaseFile As String)
    mDatabaseName = DatabaseName
    mDatabaseFile = DatabaseFile
    Dim Connection As SqlConnection = Nothing
    Dim RateSetConnection As SqlConnection = Nothing
    Try
      Connection = Ltas.Database.DatabaseEngine.OpenStudyConnection(DatabaseName)
      mAnalyzeReports = Nothing
      mImportOptions = Objects.ImportOptions.Load(Connection)
      mStratifyOptions = Objects.StratifyOptions.Load(Connection)
      Dim RateSets As New RateSetCollection
      RateSets.Load(SystemConnection)
      If Not (mImportOptions.RateSet Is Nothing) Then
        ' If the named rate set is not in the list, both option sets are marked incomplete and the
        ' rate set is not loaded.
        If RateSets.ContainsKey(mImportOptions.RateSet.ToLower) = False Then
          mImportOptions.Completed = False
          mStratifyOptions.Completed = False
        Else
          mRateSet = New RateSet
          mRateSet.Load(SystemConnection, mImportOptions.RateSet)
        End If
      End If
      ' Resets the categories before reading, so an absent or failed rate set leaves empty
      ' collections rather than ones from an earlier load.
      ClearRateSetCategories()
      If Not (mRateSet Is Nothing) Then
        Try
          RateSetConnection = Ltas.Database.DatabaseEngine.OpenRateSetConnection(mRateSet.DatabaseName)
          mFirstRateAge.LoadFirst(RateSetConnection)
          mFirstRatePeriod.LoadFirst(RateSetConnection)
          mAgeCategories.Load(RateSetConnection)
          mCalendarPeriods.Load(RateSetConnection)
          ' Trims the last calendar period to the study: if it begins after StudyEndDate it is
          ' removed, otherwise it ends at StudyEndDate and {StudyEndDate} in its description is
          ' filled in. A study ending 31 December 2005 gives "2005"; a mid-year end gives the
          ' short date string.
          Dim Period As CalendarPeriod = DirectCast(mCalendarPeriods.GetByIndex(mCalendarPeriods.Count - 1), CalendarPeriod)
          If Period.BeginDate > mImportOptions.StudyEndDate Then
            mCalendarPeriods.RemoveAt(mCalendarPeriods.Count - 1)
          Else
            Period.EndDate = mImportOptions.StudyEndDate
            If mImportOptions.StudyEndDate.Month = 12 And mImportOptions.StudyEndDate.Day = 31 Then
              Period.Description = Period.Description.Replace("{StudyEndDate}", mImportOptions.StudyEndDate.Year.ToString)
            Else
              Period.Description = Period.Description.Replace("{StudyEndDate}", mImportOptions.StudyEndDate.ToShortDateString)
            End If
          End If
          mGenderCategories.Load(RateSetConnection)
          mRaceCategories.Load(RateSetConnection)
        Catch ex As SqlException
          mRateSet = Nothing
          mImportOptions.Completed = False
          mStratifyOptions.Completed = False
          ClearRateSetCategories()
        End Try
      End If
    Finally
      ' Both connections are closed whether or not the loads succeeded; RateSetConnection is still
      ' Nothing when no rate set was opened.
      If Not Connection Is Nothing Then
        Connection.Close()
      End If
      If Not RateSetConnection Is Nothing Then
        RateSetConnection.Close()
      End If
    End Try
  End Sub

  ''' <summary>
  ''' The rate-set categories, emptied: a new Age, CalendarPeriod and empty collections.
  ''' </summary>
  Private Sub ClearRateSetCategories()
    mFirstRateAge = New Age
    mFirstRatePeriod = New CalendarPeriod
    mAgeCategories = New AgeCollection
    mGenderCategories = New GenderCollection
    mRaceCategories = New RaceCollection
    mCalendarPeriods = New CalendarPeriodCollection
  End Sub

  Public Overrides Function ToString() As String
    Return mDatabaseFile
  End Function

  ''' <summary>
  ''' XmlSerializer reads each public property through its getter, so exporting a Study after
  ''' Load(reader) first fetches its options and reports from the study database. The XmlIgnore
  ''' members, such as the rate set and its categories, are left out.
  ''' </summary>
  Public Function ExportXml() As String
    'create serializer
    Dim Serializer As New XmlSerializer(Me.GetType)
    Dim StringWriter As New StringWriter

    'serialize following options
    Serializer.Serialize(StringWriter, Me)

    Return StringWriter.ToString
  End Function

  ''' <summary>
  ''' Declared without a return type, so it returns Object and the caller casts it to Study.
  ''' </summary>
  Public Shared Function ImportXml(ByVal xml As String)
    'create serializer
    Dim Serializer As New XmlSerializer(GetType(Study))
    Dim StringReader As New StringReader(xml)

    Return Serializer.Deserialize(StringReader)
  End Function

End Class
End Namespace
