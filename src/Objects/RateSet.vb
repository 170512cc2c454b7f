' Represents a rate set stored as a row in the RateSet table, whose key is a database name made by
' putting "LTAS_" in front of the user-visible name. Rows are read through one column order shared
' by both SELECTs and the reader-based Load. Validate must run before Insert or Update, because it
' also resolves the cause map set name into the numeric id that gets written. LoadCategories fills
' the gender, race, age and calendar period lists separately from the rate set's own database.
' RateSetCollection loads every row into a hashtable keyed by lowercased database name.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.IO

Namespace Objects
  <Serializable()> _
  Public Class RateSet

    ''' <summary>
    ''' Fills the object from the reader's current row, so the caller must already have called Read
    ''' and must select columns in the order that Load(reader) expects.
    ''' </summary>
    Public Sub New(ByVal reader As SqlDataReader)
      If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
      Me.Load(reader)
    End Sub

    ''' <summary>
    ''' The parameterless constructor is what XmlSerializer uses in ImportXml to create the object.
    ''' </summary>
    Public Sub New()
    End Sub

    Private mDescription As String
    Private mMulticause As Boolean
    Private mProportions As Boolean
    Private mDiagnosis As Boolean
    Private mDatabaseName As String
    Private mName As String
    ''' <summary>
    ''' Numeric id written to the database; Validate overwrites it with the id it looks up from the
    ''' mCauseMapSet name.
    ''' </summary>
    Private mCauseMapSetId As Integer

    Private mGenders As ArrayList
    Private mRaces As ArrayList
    Private mAges As ArrayList
    Private mCalendarPeriods As ArrayList

    Private mRateData As String

    ''' <summary>
    ''' Holds the message for the first rule that failed in the last Validate call, or Nothing after
    ''' a successful one.
    ''' </summary>
    Private mBrokenRules As String
    Private mCauseMapSet As String

    ''' <summary>
    ''' Read-only, so XmlSerializer neither writes nor reads it; it is rebuilt during
    ''' deserialization when the Name setter runs.
    ''' </summary>
    ReadOnly Property DatabaseName() As String
      Get
        Return mDatabaseName
      End Get
    End Property

    Property Name() As String
      Get
        Return mName
      End Get
      Set(ByVal Value As String)
        ' Setting the name also derives the database key, so "Foo" gives a DatabaseName of
        ' "LTAS_Foo", and that key is what Insert and Update use.
        mName = Value
        mDatabaseName = "LTAS_" & Value
      End Set
    End Property

    Property Description() As String
      Get
        Return mDescription
      End Get
      Set(ByVal Value As String)
        mDescription = Value
      End Set
    End Property

    Property Proportions() As Boolean
      Get
        Return mProportions
      End Get
      Set(ByVal Value As Boolean)
        mProportions = Value
      End Set
    End Property

    Property Multicause() As Boolean
      Get
        Return mMulticause
      End Get
      Set(ByVal Value As Boolean)
        mMulticause = Value
      End Set
    End Property

    Property Diagnosis() As Boolean
      Get
        Return mDiagnosis
      End Get
      Set(ByVal Value As Boolean)
        mDiagnosis = Value
      End Set
    End Property

    Property CauseMapSetId() As Integer
      Get
        Return mCauseMapSetId
      End Get
      Set(ByVal Value As Integer)
        mCauseMapSetId = Value
      End Set
    End Property

    Property CauseMapSet() As String
      Get
        Return mCauseMapSet
      End Get
      Set(ByVal Value As String)
        mCauseMapSet = Value
      End Set
    End Property


    ''' <summary>
    ''' XmlArrayItem tells XmlSerializer which element type the untyped ArrayList holds, so the
    ''' items round-trip as Gender objects.
    ''' </summary>
    <XmlArrayItem(GetType(Gender))> _
    Property Genders() As ArrayList
      Get
        Return mGenders
      End Get
      Set(ByVal value As ArrayList)
        mGenders = value
      End Set
    End Property

    <XmlArrayItem(GetType(Race))> _
    Property Races() As ArrayList
      Get
        Return mRaces
      End Get
      Set(ByVal value As ArrayList)
        mRaces = value
      End Set
    End Property

    <XmlArrayItem(GetType(Age))> _
    Property Ages() As ArrayList
      Get
        Return mAges
      End Get
      Set(ByVal value As ArrayList)
        mAges = value
      End Set
    End Property

    <XmlArrayItem(GetType(CalendarPeriod))> _
    Property CalendarPeriods() As ArrayList
      Get
        Return mCalendarPeriods
      End Get
      Set(ByVal value As ArrayList)
        mCalendarPeriods = value
      End Set
    End Property


    Property RateData() As String
      Get
        Return mRateData
      End Get
      Set(ByVal Value As String)
        mRateData = Value
      End Set
    End Property


    ReadOnly Property BrokenRules() As String
      Get
        Return mBrokenRules
      End Get
    End Property

    ''' <summary>
    ''' Checks the rules in a fixed order and stops at the first failure, so BrokenRules only ever
    ''' reports one problem. A successful run also changes state by setting mCauseMapSetId.
    ''' </summary>
    Public Function Validate(ByVal connection As SqlConnection) As Boolean
      Dim mapSet As CauseMapSet

      mBrokenRules = Nothing

      'first validate the name
      If (mName Is Nothing OrElse mName.Length = 0) Then
        mBrokenRules = "Name of Rate Set must be specified."
        Return False
      ElseIf (mName.ToLower() = "system" Or mName.ToLower() = "study") Then
        mBrokenRules = "Rate set name is reserved. Please choose a different name."
        Return False
      ElseIf (mName.Length > 50) Then
        mBrokenRules = "Rate set name too long. Name must be 50 characters or less."
        Return False
      End If

      'now validate the description
      If (mDescription Is Nothing OrElse mDescription.Length = 0) Then
        mBrokenRules = "Description of Rate Set must be specified."
        Return False
      ElseIf (mDescription.Length > 80) Then
        mBrokenRules = "Rate set description too long. Description must be 80 characters or less."
        Return False
      End If

      'now validate the rest of the properties...

      'validate genders
      If ((mGenders Is Nothing) OrElse (mGenders.Count = 0)) Then
        mBrokenRules = "Missing genders. At least one gender must be specified."
        Return False
      End If

      'validate races
      If ((mRaces Is Nothing) OrElse (mRaces.Count = 0)) Then
        mBrokenRules = "Missing races. At least one race must be specified."
        Return False
      End If

      'validate ages
      If ((mAges Is Nothing) OrElse (mAges.Count = 0)) Then
        mBrokenRules = "Missing ages. At least one age must be specified."
        Return False
      End If

      'validate calendarPeriods
      If ((mCalendarPeriods Is Nothing) OrElse (mCalendarPeriods.Count = 0)) Then
        mBrokenRules = "Missing calendar periods. At least one calendar period must be specified."
        Return False
      End If

      'validate causeMapSetId
      If (mCauseMapSet Is Nothing OrElse mCauseMapSet.Length = 0) Then
        mBrokenRules = "Cause Map Set must be specified."
        Return False
      End If
      ' Looks up the cause map set by name over the given connection, and treats an Id of 0 as
      ' meaning no such set was found.
      mapSet = New CauseMapSet
      mapSet.Load(connection, mCauseMapSet)
      If (mapSet.Id = 0) Then
        mBrokenRules = ("Cause map set " & mCauseMapSet & " has not yet been defined.")
        Return False
      End If
      mCauseMapSetId = mapSet.Id

      'yes, validated
      Return True
    End Function

    ''' <summary>
    ''' Reads columns by position, so the order DatabaseName, Description, Multicause, Proportions,
    ''' Diagnosis, CauseMapSetID must match every SELECT that feeds it. CauseMapSet and the category
    ''' lists are left untouched.
    ''' </summary>
    Sub Load(ByVal reader As SqlDataReader)
      If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

      ' DatabaseName, Description, Multicause, Proportions, Diagnosis, CauseMapSetID
      mDatabaseName = reader.GetString(0)
      ' Drops the first five characters, the length of the "LTAS_" prefix, so "LTAS_Foo" becomes
      ' "Foo". A stored name shorter than five characters makes Substring throw.
      mName = mDatabaseName.Substring(5)
      mDescription = reader.GetString(1)
      mMulticause = reader.GetBoolean(2)
      mProportions = reader.GetBoolean(3)
      mDiagnosis = reader.GetBoolean(4)
      mCauseMapSetId = reader.GetInt32(5)
    End Sub

    Public Sub Load(ByVal connection As SqlConnection, ByVal databaseName As String)
      If connection Is Nothing Then Throw New ArgumentNullException("connection")
      If databaseName Is Nothing Then Throw New ArgumentNullException("databaseName")

      Dim cmd As SqlCommand
      Dim reader As SqlDataReader

      cmd = connection.CreateCommand()
      cmd.CommandText = "SELECT DatabaseName, Description, Multicause, " & _
       "Proportions, Diagnosis, CauseMapSetID FROM RateSet " & _
       "WHERE DatabaseName = @DatabaseName"
      cmd.CommandType = CommandType.Text
      cmd.Parameters.Add("@DatabaseName", SqlDbType.VarChar, 255)
      cmd.Parameters("@DatabaseName").Value = databaseName
      reader = cmd.ExecuteReader()
      ' When no row matches, the object keeps its previous values and no error is raised, and only
      ' the first matching row is used.
      If (reader.Read()) Then Load(reader)
      reader.Close()
      reader = Nothing
      cmd = Nothing
    End Sub

    Public Sub LoadCategories()
      ' Returns without doing anything when no database name is set, for example on a freshly
      ' constructed object.
      If (DatabaseName Is Nothing OrElse DatabaseName.Length <= 0) Then Return

      Dim ageList As New AgeCollection()
      Dim rateSetConnection As SqlConnection
      Dim genderList As New GenderCollection()
      Dim raceList As New RaceCollection()
      Dim periods As New CalendarPeriodCollection()

      ' The categories live in the rate set's own database, so they are read over a separate
      ' connection that is always closed in the Finally block.
      rateSetConnection = Database.DatabaseEngine.OpenRateSetConnection(DatabaseName)
      Try
        ageList.Load(rateSetConnection)
        periods.Load(rateSetConnection)
        genderList.Load(rateSetConnection)
        raceList.Load(rateSetConnection)
      Finally
        rateSetConnection.Close()
      End Try

      ' The fields are replaced only after all four loads succeed; if any load throws, the old
      ' lists stay in place.
      mAges = New ArrayList(ageList.Values)
      mGenders = New ArrayList(genderList.Values)
      mRaces = New ArrayList(raceList.Values)
      mCalendarPeriods = New ArrayList(periods.Values)

    End Sub

    ''' <summary>
    ''' Writes only the scalar columns; the category lists and RateData are not stored here. Call
    ''' Validate first so that mCauseMapSetId matches CauseMapSet.
    ''' </summary>
    Public Sub Insert(ByVal connection As SqlConnection)
      If connection Is Nothing Then Throw New ArgumentNullException("connection")

      Dim cmd As SqlCommand

      cmd = connection.CreateCommand()
      cmd.CommandText = "INSERT INTO RateSet(DatabaseName,Description," & _
       "Multicause,Proportions,Diagnosis,CauseMapSetID) VALUES(" & _
       "@DatabaseName, @Description, @Multicause, @Proportions" & _
       ", @Diagnosis, @CauseMapSetId)"
      cmd.CommandType = CommandType.Text
      cmd.Parameters.Add("@DatabaseName", SqlDbType.VarChar, 255)
      cmd.Parameters.Add("@Description", SqlDbType.VarChar, 80)
      cmd.Parameters.Add("@Multicause", SqlDbType.Bit)
      cmd.Parameters.Add("@Proportions", SqlDbType.Bit)
      cmd.Parameters.Add("@Diagnosis", SqlDbType.Bit)
      cmd.Parameters.Add("@CauseMapSetId", SqlDbType.Int)
      cmd.Parameters("@DatabaseName").Value = mDatabaseName
      cmd.Parameters("@Description").Value = mDescription
      cmd.Parameters("@Multicause").Value = mMulticause
      cmd.Parameters("@Proportions").Value = mProportions
      cmd.Parameters("@Diagnosis").Value = mDiagnosis
      cmd.Parameters("@CauseMapSetId").Value = mCauseMapSetId
      cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Matches the row by DatabaseName, so that key itself cannot be changed here; if no row
    ''' matches, nothing is updated and no error is raised.
    ''' </summary>
    Public Sub Update(ByVal connection As SqlConnection)
      If connection Is Nothing Then Throw New ArgumentNullException("connection")

      Dim cmd As SqlCommand

      cmd = connection.CreateCommand()
      cmd.CommandText = "UPDATE RateSet SET" & _
       " Description = @Description" & _
       ", Multicause = @Multicause" & _
       ", Proportions = @Proportions" & _
       ", Diagnosis = @Diagnosis" & _
       ", CauseMapSetID = @CauseMapSetId" & _
       " WHERE DatabaseName = @DatabaseName"
      cmd.CommandType = CommandType.Text
      cmd.Parameters.Add("@DatabaseName", SqlDbType.VarChar, 255)
      cmd.Parameters.Add("@Description", SqlDbType.VarChar, 80)
      cmd.Parameters.Add("@Multicause", SqlDbType.Bit)
      cmd.Parameters.Add("@Proportions", SqlDbType.Bit)
      cmd.Parameters.Add("@Diagnosis", SqlDbType.Bit)
      cmd.Parameters.Add("@CauseMapSetId", SqlDbType.Int)
      cmd.Parameters("@DatabaseName").Value = mDatabaseName
      cmd.Parameters("@Description").Value = mDescription
      cmd.Parameters("@Multicause").Value = mMulticause
      cmd.Parameters("@Proportions").Value = mProportions
      cmd.Parameters("@Diagnosis").Value = mDiagnosis
      cmd.Parameters("@CauseMapSetId").Value = mCauseMapSetId
      cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Returns the deserialized RateSet as Object, so callers must cast it; the read-only
    ''' DatabaseName and BrokenRules are not read from the XML.
    ''' </summary>
    Shared Function ImportXml(ByVal reader As TextReader) As Object
      Dim xmls As XmlSerializer = New XmlSerializer(GetType(RateSet))
      Return xmls.Deserialize(reader)
    End Function

    ''' <summary>
    ''' Returns the description rather than the name, or Nothing if no description has been set.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return mDescription
    End Function

  End Class

  ''' <summary>
  ''' Hashtable of RateSet objects keyed by lowercased DatabaseName, which makes lookups by key
  ''' case-insensitive.
  ''' </summary>
  Public Class RateSetCollection
    Inherits Hashtable

    Public Sub Load(ByVal connection As SqlConnection)
      If (connection Is Nothing) Then Throw New ArgumentNullException()

      Dim cmd As SqlCommand
      Dim rs As SqlDataReader

      cmd = connection.CreateCommand()
      cmd.CommandText = "SELECT DatabaseName, Description, Multicause, " & _
          "Proportions, Diagnosis, CauseMapSetID FROM RateSet " & _
          "ORDER BY DatabaseName"
      cmd.CommandType = CommandType.Text

      rs = cmd.ExecuteReader()
      ' Hashtable enumeration does not keep insertion order, so the ORDER BY does not determine
      ' the order in which the collection is iterated.
      While (rs.Read())
        Dim newRateSet As RateSet

        newRateSet = New RateSet(rs)
        ' Two database names that differ only in case produce the same key, and Hashtable.Add
        ' throws on the second one.
        Me.Add(newRateSet.DatabaseName.ToLower(), newRateSet)
      End While
      rs.Close()
      rs = Nothing
      cmd = Nothing
    End Sub

  End Class

End Namespace
