#Region " Imported Namespaces "

Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports Ltas.Validation
Imports Ltas.Transformation

#End Region

Namespace Objects

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Contains details of an outcome as defined by the Outcome table. 
	''' </summary>
	''' 
	''' <remarks>
	''' Typically this object represents a single DLC (or a diagnosis in the case of multiple cause data).  
	''' </remarks>
	''' 
	''' <history>
	''' 	[005]	21 Apr 2004	Renamed Validate to GetFailedValidations
	'''                     Added GetTransforms
	'''                     Removed IncludeForStudyOptions
	''' 
	''' 	[005]	22 Apr 2004	Renamed DiagnosisCode to DiseaseCode
	''' </history>
	''' -----------------------------------------------------------------------------
	<Serializable()> _
	Public Class Outcome
		Private mId As Integer
		Private mPersonId As String
		Private mOccurrenceDate As DateTime
		Private mDiseaseCode As Integer
		Private mTerminalFlag As Boolean
		Private mUnderlyingFlag As Boolean
		Private mLine As Integer
		Private mCellId As Integer

#Region " Constructors "

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Constructs a new instance of the Outcome class. 
		''' </summary>
		''' 
		''' <remarks>
		''' Used by a caller to create a new Outcome object in memory.  This constructor is used when the object is
		''' to be persisted to the database (i.e. new information).
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Sub New()
			MyBase.New()
		End Sub

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Constructs a new instance of the Outcome class.  
		''' </summary>
		''' 
		''' <param name="reader">
		''' An open reader (SqlDataReader object) on the Outcome table, with the cursor
		''' positioned at the record to be loaded into this Outcome object.
		''' </param>
		''' <remarks>
		''' Used by a caller to create a new Outcome object in memory from a database record.  
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created. This specific constructor was not included in
		'''                     the original list of proposed constructors.  This
		'''                     constructor was added as an efficiency measure (so that
		'''                     existing records could be instantiated as objects using
		'''                     a single database pass, not two).
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Sub New(ByVal reader As SqlDataReader)
			MyBase.New()
			If (reader Is Nothing) Then
				Throw New ArgumentNullException("reader")
			End If
			' Load reads the current row and never advances the reader. The caller must already
			' have called Read and received True.
			Load(reader)
		End Sub

#End Region

#Region " Public Properties "

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Gets and sets the PersonId property. 
		''' </summary>
		''' 
		''' <remarks>
		''' Gets and sets the person identifier for the individual who experienced this outcome.
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		<XmlElement("PersonID")> _
		Public Property PersonId() As String
			Get
				Return mPersonId
			End Get
			Set(ByVal Value As String)
				mPersonId = Value
			End Set
		End Property

		<XmlElement("CellID")>
		Public Property CellId() As Integer
			Get
				Return mCellId
			End Get
			Set(ByVal value As Integer)
				mCellId = value
			End Set
		End Property

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Gets and sets the Line property.
		''' </summary>
		''' 
		''' <remarks>
		''' Gets and sets the line number of this outcome, as read in from the input file.
		''' </remarks>
		''' 
		''' <history>
		''' 	[005]	21 Apr 2004	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Property Line() As Integer
			Get
				Return mLine
			End Get
			Set(ByVal value As Integer)
				mLine = value
			End Set
		End Property

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Gets and sets the OccurrenceDate field.  This is the date on which the outcome
		''' occurred (death date, disease date, etc.).
		''' </summary>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Property OccurrenceDate() As DateTime
			Get
				Return mOccurrenceDate
			End Get
			Set(ByVal Value As DateTime)
				mOccurrenceDate = Value
			End Set
		End Property

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Gets and sets the DiseaseCode property. 
		''' </summary>
		''' 
		''' <remarks>
		''' Gets and sets the disease code (idiom) for this outcome.
		''' </remarks>
		''' 
		''' <history>
		'''		[005]	22 Apr 2004	Renamed DiagnosisCode to DiseaseCode
		'''     [004]   06 Apr 2004 Renamed
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Property DiseaseCode() As Integer
			Get
				Return mDiseaseCode
			End Get
			Set(ByVal Value As Integer)
				mDiseaseCode = Value
			End Set
		End Property

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Gets and sets the TerminalFlag property. 
		''' </summary>
		''' 
		''' <remarks>
		''' If the field is set to True then this is a terminal outcome.  For the vast bulk
		''' of studies this value will be False.  One place in which this field gets set to
		''' True is in a specialized extract, in which a DLC variable or gets filled with a
		''' disease code when the study id ends in a death (i.e. the study participants have
		''' and endpoint of chronic disease).
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Property TerminalFlag() As Boolean
			Get
				Return mTerminalFlag
			End Get
			Set(ByVal Value As Boolean)
				mTerminalFlag = Value
			End Set
		End Property

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Gets and sets the UnderlyingFlag property. 
		''' </summary>
		''' 
		''' <remarks>
		''' If the field is set to True then the Outcome is a multiple cause disease being used
		''' as the underlying cause.  It is also used with single causes (death or chronic 
		''' disease).
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Property UnderlyingFlag() As Boolean
			Get
				Return mUnderlyingFlag
			End Get
			Set(ByVal Value As Boolean)
				mUnderlyingFlag = Value
			End Set
		End Property

#End Region

#Region " Public Methods "

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Return a collection of validations defining the criteria under which this
		''' outcome may be included in a study.
		''' </summary>
		''' 
		''' <param name="systemConnection">
		''' Reference to an open system database connection (to which the user has ro rights).
		''' </param>
		''' <param name="study"></param>
		''' <param name="person"></param>
		''' <remarks>
		''' This method returns a collection of FailedValidations.  If this collection contians any 
		''' validations then the outcome cannot be included in the study.
		''' </remarks>
		''' 
		''' <history>
		'''		[005]	21 Apr 2004	Renamed Validate to GetFailedValidations
		'''     [003]   09 Oct 2003 Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Function GetFailedValidations(ByVal systemConnection As SqlConnection, ByVal study As Study, ByVal person As Person) As FailedValidations
			If (systemConnection Is Nothing) Then
				Throw New ArgumentNullException("systemConnection")
			End If
			If (study Is Nothing) Then
				Throw New ArgumentNullException("study")
			End If
			If person Is Nothing Then
				Throw New ArgumentNullException("person")
			End If

			' An empty collection means the outcome may be included. Exclusions and warnings are
			' both added to this one collection.
			Dim failures As New FailedValidations
			' The study end date is the upper bound for the warning below and the reference for
			' deciding whether the DLO checks apply.
			Dim lastDate As DateTime = study.ImportOptions.StudyEndDate

			'Set flags if information extracted is presumed using file formats
			If Not study.ImportOptions.IncludeTerminal Then
				' When the import file carries no terminal column, the flag is not read from the
				' file but taken from the person's deceased flag. This changes the object's state,
				' so calling this method more than once, or under different study options, can
				' change TerminalFlag for later Insert or Update calls.
				mTerminalFlag = person.DeceasedFlag
			End If
			If Not study.ImportOptions.IncludeUnderlying Then
				' When the file carries no underlying column, every outcome is treated as the
				' underlying cause, so the single-cause check below always passes for such files.
				' This also overwrites the stored flag.
				mUnderlyingFlag = True
			End If

			'Validate single or multiple cause study data
			If study.RateSet.Multicause = False Then
				' In a single-cause rate set, the test here is that the outcome is underlying. In
				' a multicause rate set (below), the test is the reverse, that it is not
				' underlying. The same flag value therefore passes one kind of rate set and fails
				' the other.
				failures.Assert("Outcome", ValidationAction.Exclusion, "Not underlying cause", UnderlyingFlag, "Underlying", UnderlyingFlag)
			Else
				failures.Assert("Outcome", ValidationAction.Exclusion, "Not multiple cause", UnderlyingFlag, "Underlying", Not UnderlyingFlag)
			End If
			If study.RateSet.Diagnosis = False Then
				' Without diagnosis rates, the test is that the outcome is terminal. With
				' diagnosis rates (below), the test is that it is not terminal.
				failures.Assert("Outcome", ValidationAction.Exclusion, "Not terminal cause", TerminalFlag, "Terminal", TerminalFlag)
			Else
				failures.Assert("Outcome", ValidationAction.Exclusion, "Not a diagnosis", TerminalFlag, "Terminal", Not TerminalFlag)
			End If

			' This is only a warning, not an exclusion, so an outcome after the study end date
			' stays eligible. An occurrence on the study end date itself passes.
			failures.Assert("Outcome", ValidationAction.Warning, "Occurrence Date > Study End", OccurrenceDate.ToShortDateString(), "OccurrenceDate", OccurrenceDate <= lastDate)
			' The occurrence must be on or after the begin date of the study's first rate period.
			' Earlier outcomes have no rates to apply and are excluded.
			failures.Assert("Outcome", ValidationAction.Exclusion, "Occurrence Date not in rates", OccurrenceDate.ToShortDateString(), "OccurrenceDate", study.FirstRatePeriod.BeginDate <= mOccurrenceDate)
			' This is a strict comparison. An outcome on the person's birth date fails the same as
			' one before it.
			failures.Assert("Outcome", ValidationAction.Exclusion, "DOB > Occurrence Date", OccurrenceDate.ToShortDateString(), "OccurrenceDate", person.BirthDate < OccurrenceDate)

			' The DLO checks only run when the person's last observation date differs from the
			' study end date. A person observed right up to the study end gets no DLO check, and
			' only the warning above applies.
			If person.LastObservationDate <> lastDate Then
				If TerminalFlag Then
					' A terminal outcome must fall on exactly the last observation date. The two
					' values are compared as whole DateTime values, so a time-of-day part on
					' either one makes them unequal.
					failures.Assert("Outcome", ValidationAction.Exclusion, "Occurrence Date <> DLO", OccurrenceDate.ToShortDateString(), "OccurrenceDate", OccurrenceDate = person.LastObservationDate)
				Else
					' A non-terminal outcome may fall on or before the last observation date.
					' Equality passes, so a diagnosis made on the DLO is kept.
					failures.Assert("Outcome", ValidationAction.Exclusion, "Occurrence Date > DLO", OccurrenceDate.ToShortDateString(), "OccurrenceDate", OccurrenceDate <= person.LastObservationDate)
				End If

			End If

			Return failures
		End Function

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Return a collection of transforms for this object. It is intended that these 
		''' transforms be used to translate the information extracted from an export file,
		''' for subsequent import into a database (as an object of this type).
		''' </summary>
		''' 
		''' <param name="systemConnection">
		''' Reference to an open system database connection (to which the user has ro rights).
		''' </param>
		''' <param name="study"></param>
		''' 
		''' <remarks>
		''' This method returns a collection of key/value pairs where the 'key' (of type <c>System.String</c>)
		''' is the name of the field in the database to which a transform will be applied and the 
		''' 'value' (of type <c>Ltas.Transformation.DataTransformer</c>) is the transform to apply.
		''' </remarks>
		''' 
		''' <history>
		'''		[005]	21 Apr 2004	Renamed Validate to GetFailedValidations
		'''                     	Added GetTransforms
		'''                     	Removed IncludeForStudyOptions
		'''     [003]   09 Oct 2003 Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Shared Function GetTransforms(ByVal systemConnection As SqlConnection, ByVal study As Study) As Hashtable
			If (systemConnection Is Nothing) Then
				Throw New ArgumentNullException("systemConnection")
			End If
			If (study Is Nothing) Then
				Throw New ArgumentNullException("study")
			End If
			Dim transformer As DataTransformer
			Dim transforms As New Hashtable

            'PersonID
			transformer = New StringTransformer("PersonID", 15)
            transforms.Add("PersonID", transformer)
            transformer = Nothing

			'DiseaseCode	***03APR2004
			transformer = New DiseaseCodeTransformer("DiseaseCode", systemConnection, study)
            transforms.Add("DiseaseCode", transformer)
            transformer = Nothing

            'Terminal flag
            If (study.ImportOptions.IncludeTerminal) Then
                ' The file text "T" maps to True and "F" to False.
                transformer = New BooleanTransformer("TerminalFlag", "T", "F")
                transforms.Add("TerminalFlag", transformer)
                transformer = Nothing
            End If

			'Underlying flag
			If (study.ImportOptions.IncludeUnderlying) Then
				transformer = New BooleanTransformer("UnderlyingFlag", "T", "F")
				transforms.Add("UnderlyingFlag", transformer)
				transformer = Nothing
			End If

			'Occurance date
			transformer = New DateTransformer("OccurrenceDate")
			transforms.Add("OccurrenceDate", transformer)
			transformer = Nothing

            'IcdRevision
            If study.ImportOptions.IcdRevisionFromFile Then
                transformer = New IcdRevisionTransformer("ICDRev", systemConnection, study)
                transforms.Add("ICDRev", transformer)
                transformer = Nothing
            End If

            Return transforms
        End Function

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Return an XML serialization of the current Outcome object.
		''' </summary>
		''' 
		''' <remarks>
		''' This method is used to create a XML serialization of the current Outcome
		''' object, for output to a XML file.
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Function ExportXml() As String
			Dim outcomeSerial As XmlSerializer
			Dim outcomeWriter As StringWriter

			' The serializer is built from the runtime type, so a derived class is serialized with
			' its own members. Only public read/write properties are written, so the record id in
			' mId is not exported, while Line is.
			outcomeSerial = New XmlSerializer(Me.GetType())
			outcomeWriter = New StringWriter()

			' The text includes an XML declaration, which OutcomeList.ExportXml relies on to strip
			' each fragment.
			outcomeSerial.Serialize(outcomeWriter, Me)

			Return outcomeWriter.ToString()
		End Function

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Create a <c>SqlCommand</c> object suitable for use in inserting new <c>Outcome</c>
		''' objects into the database.
		''' </summary>
		''' 
		''' <param name="connection">
		''' Reference to a valid, open database connection (to which the user has rw rights).
		''' </param>
		''' 
		''' <remarks>
		''' This method returns a command object that has been prepared for use in repeated 
		''' INSERT operations.  Typical use would be to create a new instance of this object 
		''' (the current instance), set properties (field values), then call the <c>Insert(SqlClient.SqlCommand)</c>
		''' overload with a reference to an insert command created using this method.
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Shared Function PrepareInsertCommand(ByVal connection As SqlConnection) As SqlCommand
			Dim command As SqlCommand

			If (connection Is Nothing) Then
				Throw New ArgumentNullException("connection")
			End If

			command = connection.CreateCommand()

			' DiseaseCode is stored in the MinorCauseID column. OutcomeID is not supplied, so the
			' database must supply it.
			command.CommandText = "INSERT INTO Outcome" & _
								"(PersonID, MinorCauseID,OccurrenceDate,Terminal," & _
								"Underlying,CellID) VALUES(@PersonId, @MinorCauseId, @OccurrenceDate, @Terminal, @Underlying, @CellId)"
			command.CommandType = CommandType.Text

			' The length 15 matches the StringTransformer length given to PersonID in
			' GetTransforms.
			command.Parameters.Add("@PersonId", SqlDbType.VarChar, 15)
			command.Parameters.Add("@MinorCauseId", SqlDbType.Int)
			command.Parameters.Add("@OccurrenceDate", SqlDbType.DateTime)
			command.Parameters.Add("@Terminal", SqlDbType.Bit)
			command.Parameters.Add("@Underlying", SqlDbType.Bit)
			command.Parameters.Add("@CellId", SqlDbType.Int)

			Return command
		End Function

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Insert this <c>Outcome</c> object into the database.
		''' </summary>
		''' 
		''' <param name="command">
		''' Reference to a database command object (<c>SqlClient.SqlCommand</c>) suitable
		''' for insert operations, possibly created using the data access <c>Prepare</c> 
		''' methods of this class.
		''' </param>
		''' 
		''' <remarks>
		''' This method inserts this <c>Outcome</c> object into the database, using the
		''' property field values of this object to populate the databse fields.  Note
		''' that the inserted record will have NULL values for any fields not present
		''' in this object (and for which there are no defaults defined in the database
		''' schema).
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Sub Insert(ByVal command As SqlCommand)
			If (command Is Nothing) Then
				Throw New ArgumentNullException("command")
			End If

			' The parameter names here must match those added in PrepareInsertCommand. A missing
			' name throws when the parameter is looked up. mId is not written and is not updated
			' after the insert, and Line is not persisted.
			command.Parameters("@PersonId").Value = mPersonId
			command.Parameters("@MinorCauseId").Value = mDiseaseCode
			command.Parameters("@OccurrenceDate").Value = mOccurrenceDate
			command.Parameters("@Terminal").Value = mTerminalFlag
			command.Parameters("@Underlying").Value = mUnderlyingFlag
			' A CellId of 0 means "no cell" and is stored as NULL. A real cell with id 0 cannot be
			' stored.
			If (mCellId = 0) Then
				command.Parameters("@CellId").Value = System.DBNull.Value
			Else
				command.Parameters("@CellId").Value = mCellId
			End If

			command.ExecuteNonQuery()
		End Sub

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Create a <c>SqlCommand</c> object suitable for use in updating existing <c>Outcome</c>
		''' objects in the database.
		''' </summary>
		''' 
		''' <param name="connection">
		''' Reference to a valid, open database connection (to which the user has rw rights).
		''' </param>
		''' 
		''' <remarks>
		''' This method returns a command object that has been prepared for use in repeated 
		''' UPDATE operations.  Typical use would be to create a new instance of this object 
		''' (the current instance), set properties (field values), then call the <c>Update(SqlClient.SqlCommand)</c>
		''' overload with a reference to an update command created using this method.
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Shared Function PrepareUpdateCommand(ByVal connection As SqlConnection) As SqlCommand
			Dim command As SqlCommand

			If (connection Is Nothing) Then
				Throw New ArgumentNullException("connection")
			End If

			command = connection.CreateCommand()

			' The parameter set must match what Update fills in. @Id selects the row, and every
			' other column is overwritten.
			command.CommandText = "UPDATE Outcome" & _
								" SET PersonID = @PersonId, MinorCauseID = @MinorCauseId, OccurrenceDate = @OccurrenceDate," & _
								"Terminal = @Terminal, Underlying = @Underlying, CellID = @CellId WHERE OutcomeID = @Id"
			command.CommandType = CommandType.Text

			command.Parameters.Add("@Id", SqlDbType.Int)
			command.Parameters.Add("@PersonId", SqlDbType.VarChar, 15)
			command.Parameters.Add("@MinorCauseId", SqlDbType.Int)
			command.Parameters.Add("@OccurrenceDate", SqlDbType.DateTime)
			command.Parameters.Add("@Terminal", SqlDbType.Bit)
			command.Parameters.Add("@Underlying", SqlDbType.Bit)
			command.Parameters.Add("@CellId", SqlDbType.Int)

			Return command
		End Function

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Update a record in the database with the contents of this <c>Outcome</c> object.
		''' </summary>
		''' 
		''' <param name="command">
		''' Reference to a database command object (<c>SqlClient.SqlCommand</c>) suitable
		''' for update operations, possibly created using the data access <c>Prepare</c>
		''' methods of this class.
		''' </param>
		''' 
		''' <remarks>
		''' This method updates a database record, setting field values from this <c>Outcome</c> object.
		''' Only the fields in the database record present in this object will be updated,
		''' other fields will remain unchanged.
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Sub Update(ByVal command As SqlCommand)
			If (command Is Nothing) Then
				Throw New ArgumentNullException("command")
			End If

			' mId is only set by Load, so the object must have been loaded from the database
			' first. A new, never-loaded object has mId = 0.
			command.Parameters("@Id").Value = mId
			command.Parameters("@PersonId").Value = mPersonId
			command.Parameters("@MinorCauseId").Value = mDiseaseCode
			command.Parameters("@OccurrenceDate").Value = mOccurrenceDate
			command.Parameters("@Terminal").Value = mTerminalFlag
			command.Parameters("@Underlying").Value = mUnderlyingFlag
			' The same rule as Insert applies: 0 is written as NULL.
			If (mCellId = 0) Then
				command.Parameters("@CellId").Value = System.DBNull.Value
			Else
				command.Parameters("@CellId").Value = mCellId
			End If

			command.ExecuteNonQuery()
		End Sub

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Create a <c>SqlCommand</c> object suitable for use in loading <c>Outcome</c>
		''' objects into memory.
		''' </summary>
		''' 
		''' <param name="connection">
		''' Reference to a valid, open database connection (to which the user has rw rights).
		''' </param>
		''' 
		''' <remarks>
		''' This method returns a command object that has been prepared for use in repeated 
		''' SELECT operations.  Typical use would be to create a new instance of this object 
		''' (the current instance), call the instance <c>Load(SqlClient.SqlCommand, Integer)</c>
		''' method with a reference to a load command created using this method and an ID
		''' indicating which record to select.
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Shared Function PrepareLoadCommand(ByVal connection As SqlConnection) As SqlCommand
			Dim command As SqlCommand

			If (connection Is Nothing) Then
				Throw New ArgumentNullException("connection")
			End If

			command = connection.CreateCommand()

			command.CommandText = "SELECT OutcomeID, PersonID, OccurrenceDate, " & _
								"MinorCauseID, Terminal, Underlying, CellID FROM Outcome " & _
								"WHERE OutcomeID = @Id"
			command.CommandType = CommandType.Text

			command.Parameters.Add("@Id", SqlDbType.Int)

			Return command
		End Function

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Load this <c>Outcome</c> object from the database.
		''' </summary>
		''' 
		''' <param name="command">
		''' Reference to a database command object (<c>SqlClient.SqlCommand</c>) suitable
		''' for select operations, possibly created using the data access <c>Prepare</c>
		''' methods of this class.
		''' </param>
		''' <param name="id">
		''' Integer value containing the record ID of the record to be loaded.
		''' </param>
		''' 
		''' <remarks>
		''' This method loads a database record (referenced by the id), setting field values 
		''' from this <c>Outcome</c> object.  Only the fields in this object will be set, 
		''' other field values in this object will remain unchanged.
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Function Load(ByVal command As SqlCommand, ByVal id As Integer) As Boolean
			Dim reader As SqlDataReader
			If (command Is Nothing) Then
				Throw New ArgumentNullException("command")
			End If

			' Only @Id is set here, so the command must come from PrepareLoadCommand or have the
			' same column list.
			command.Parameters("@Id").Value = id
			reader = command.ExecuteReader()
			If (reader.Read()) Then
				' The reader is closed on both branches before returning. On False, the object's
				' fields stay unchanged.
				Load(reader)
				reader.Close()
				Return True
			Else
				reader.Close()
				Return False
			End If
		End Function

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Load this <c>Outcome</c> object using the values in the specified data reader.
		''' </summary>
		''' 
		''' <param name="reader">
		''' Reference to a data reader (<c>SqlClient.SqlDataReader</c>) suitable
		''' for select operations, with the cursor currently positioned at the desired
		''' record.
		''' </param>
		''' <remarks>
		''' This method loads this <c>Outcome</c> objects with the values from
		''' a database record. 
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Sub Load(ByVal reader As SqlDataReader)
			If (reader Is Nothing) Then
				Throw New ArgumentNullException("reader")
			End If
			' The ordinals 0 to 6 must match the column order of every SELECT feeding this method:
			' PrepareLoadCommand, the shared Load and OutcomeList.ExportXml. Reordering a SELECT
			' silently mismatches fields or raises a cast error.
			mId = reader.GetInt32(0)
			mPersonId = reader.GetString(1)
			mOccurrenceDate = reader.GetDateTime(2)
			mDiseaseCode = reader.GetInt32(3)
			mTerminalFlag = reader.GetBoolean(4)
			mUnderlyingFlag = reader.GetBoolean(5)
			' Only CellID may be NULL. A NULL in any other column makes its typed getter throw.
			' NULL maps to 0 here, which Insert and Update write back as NULL, so the value
			' round-trips.
			If (reader.IsDBNull(6)) Then
				mCellId = 0
			Else
				mCellId = reader.GetInt32(6)
			End If
		End Sub

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Load all Outcome objects for the specified person and underlying flag.
		''' </summary>
		''' 
		''' <param name="connection">
		''' Reference to a valid, open database connection (to which the user has ro rights).
		''' </param>
		''' <param name="personId">
		''' String identifier for the individual to which the outcomes are assamed.
		''' </param>
		''' 
		''' <param name="underlying"></param>
		''' <remarks>
		''' This method is used to create a list of Outcomes objects assumed to an 
		''' individual.  Outcome objects are scoped to an individual, so when the 
		''' individual and the underlying flag are known, this method can be used to 
		''' create the set of all Outcome objects associated to the individual.
		''' </remarks>
		''' 
		''' <history>
		''' 	[002]	09 Oct 2003	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Shared Function Load(ByVal connection As SqlConnection, ByVal personId As String, ByVal underlying As Boolean) As ArrayList
			Dim command As SqlCommand
			Dim reader As SqlDataReader
			Dim outcomes As ArrayList
			Dim toLoad As Outcome

			If (connection Is Nothing) Then
				Throw New ArgumentNullException("connection")
			End If

			command = connection.CreateCommand()

			command.CommandText = "SELECT OutcomeID, PersonID, OccurrenceDate, " & _
								"MinorCauseID, Terminal, Underlying, CellID FROM Outcome " & _
								"WHERE PersonID = @PersonId AND Underlying = @Underlying"
			command.CommandType = CommandType.Text

			' No size is given, so the parameter length follows the value supplied. With no
			' matching rows, an empty list is returned.
			command.Parameters.Add("@PersonId", SqlDbType.VarChar)
			command.Parameters.Add("@Underlying", SqlDbType.Bit)
			command.Parameters("@PersonId").Value = personId
			command.Parameters("@Underlying").Value = underlying

			outcomes = New ArrayList
			reader = command.ExecuteReader()
			Do While (reader.Read())
				toLoad = New Outcome()
				toLoad.Load(reader)
				outcomes.Add(toLoad)
			Loop
			reader.Close()

			Return outcomes
		End Function

#End Region

	End Class

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Contains a collection of <c>Outcome</c> objects. 
	''' </summary>
	''' 
	''' <history>
	''' 	[005]	02 Mar 2004	Renamed (was OutcomeListing)
	''' 	[002]	09 Oct 2003	Created
	''' </history>
	''' -----------------------------------------------------------------------------
	Public Class OutcomeList
		Inherits ArrayList

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Write an XML serialization of the entire contents of the <c>Outcome</c> table
		''' to the specified output.
		''' </summary>
		''' 
		''' <param name="connection">
		''' Reference to a valid, open database connection (to which the user has ro rights).
		''' </param>
		''' 
		''' <param name="writer">
		''' Reference to a <c>Textwriter</c> object to which the XML serialization will be output.
		''' </param>
		''' 
		''' <remarks>
		'''	Each <c>Outcome</c> object is seralized into a separate XML document, which 
		'''	are then concatented (with a root element named "OutcomeList") and output.
		''' </remarks>
		''' 
		''' <history>
		'''		[002]   09 Oct 2003 Created
		''' </history>
		''' -----------------------------------------------------------------------------
		Public Shared Sub ExportXml(ByVal connection As SqlConnection, ByVal writer As TextWriter)
			Dim command As SqlCommand
			Dim reader As SqlDataReader
			Dim toExport As Outcome
			Dim xml As String

			If (connection Is Nothing) Then
				Throw New ArgumentNullException("connection")
			End If
			If (writer Is Nothing) Then
				Throw New ArgumentNullException("writer")
			End If

			command = connection.CreateCommand()

			' This exports the whole table, ordered by OutcomeID, with no filter by person or
			' study.
			command.CommandText = "SELECT OutcomeID, PersonID, OccurrenceDate, " & _
								"MinorCauseID, Terminal, Underlying, CellID FROM Outcome " & _
								"ORDER BY OutcomeID"
			command.CommandType = CommandType.Text

			reader = command.ExecuteReader()
			' The root element is written by hand around the per-record fragments. It is not
			' produced by the serializer.
			writer.Write("<OutcomeList>")
			Do While (reader.Read())
				' This constructor loads the current row without moving the reader, so the loop's
				' Read advances one record at a time.
				toExport = New Outcome(reader)
				xml = toExport.ExportXml()
				' This strips the XML declaration that each ExportXml call emits, so the fragments
				' can sit under one root. If a fragment had no "?>", IndexOf would return -1, and
				' the +2 would then cut off the first character instead.
				writer.Write(xml.Substring(xml.IndexOf("?>") + 2))
			Loop
			' The line break goes before the closing tag. The records themselves are written with
			' no separators between them.
			writer.WriteLine("")
			writer.WriteLine("</OutcomeList>")
			reader.Close()

			reader = Nothing
			command = Nothing
		End Sub
	End Class
End Namespace
