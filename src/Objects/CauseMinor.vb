' Holds one minor cause within a cause map set, with its major cause value, description and label,
' and writes it as a new row of the Cause table; ToString returns the description for display.
Namespace Objects
<Serializable()> Public Class CauseMinor

   Private mCauseMapSetId, mMinor As Integer
   Private mMajor As Decimal
   Private mDescription As String
   Private mLabel As String

   Public Sub New()
   End Sub

   Public Property CauseMapSetId() As Integer
      Get
         Return mCauseMapSetId
      End Get
      Set(ByVal Value As Integer)
         mCauseMapSetId = Value
      End Set
   End Property

   Public Property Minor() As Integer
      Get
         Return mMinor
      End Get
      Set(ByVal Value As Integer)
         mMinor = Value
      End Set
   End Property

   Public Property Major() As Decimal
      Get
         Return mMajor
      End Get
      Set(ByVal Value As Decimal)
         mMajor = Value
      End Set
   End Property

   Public Property Description() As String
      Get
         Return mDescription
      End Get
      Set(ByVal Value As String)
         mDescription = Value
      End Set
   End Property

   Public Property Label() As String
      Get
         Return mLabel
      End Get
      Set(ByVal Value As String)
         mLabel = Value
      End Set
   End Property

   ''' <summary>
   ''' Connection is dereferenced without a null check, so Nothing raises NullReferenceException
   ''' rather than ArgumentNullException. The row is only written, never read back.
   ''' </summary>
   Public Sub Insert(ByVal Connection As SqlClient.SqlConnection)
      Dim cmd As SqlClient.SqlCommand = Connection.CreateCommand()

      cmd.CommandText = "INSERT INTO Cause(CauseMapSetId,MinorCauseId,MajorCauseId,Description,Label) VALUES(@CauseMapSetId, @Minor, @Major, @Description, @Label)"
      cmd.CommandType = CommandType.Text
      cmd.Parameters.Add("@CauseMapSetId", SqlDbType.Int)
      cmd.Parameters.Add("@Minor", SqlDbType.Int)
      ' Precision 6 with scale 1 declares at most five digits before the decimal point and one
      ' after, so the largest value this parameter describes is 99999.9.
      Dim p As SqlClient.SqlParameter = cmd.Parameters.Add("@Major", SqlDbType.Decimal)
      p.Scale = 1
      p.Precision = 6
      cmd.Parameters.Add("@Description", SqlDbType.VarChar, 80)
      cmd.Parameters.Add("@Label", SqlDbType.VarChar, 50)
      cmd.Parameters("@CauseMapSetId").Value = mCauseMapSetId
      cmd.Parameters("@Minor").Value = mMinor
      cmd.Parameters("@Major").Value = mMajor
      cmd.Parameters("@Description").Value = mDescription
      cmd.Parameters("@Label").Value = mLabel
      cmd.ExecuteNonQuery()
   End Sub

   Public Overrides Function ToString() As String
      Return mDescription
   End Function

End Class
End Namespace
