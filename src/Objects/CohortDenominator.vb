' CohortDenominator.vb

' Imports

Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Ltas.Stratify
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Collections.Generic

' Namespace

Namespace Objects

''' <summary>
''' One row of the CohortDenominator table: category ids for gender, race, age and calendar period,
''' the derived temporal and fixed stratifier categories, and a person-days count.
''' CohortDenominatorList builds instances row by row and serializes each one through ExportXml.
''' </summary>
<Serializable()> _
Public Class CohortDenominator

#Region "Private Fields"

Private mId As Integer
Private mGenderCategory As Integer
Private mRaceCategory As Integer
Private mAgeCategory As Integer
Private mCalendarPeriod As Integer
Private mTemporalCategories As ArrayList
Private mFixedCategories As ArrayList
''' <summary>
''' Stored as Integer although PersonDays is exposed as Double; see the PersonDays setter.
''' </summary>
Private mPersonDays As Integer

#End Region


   Public Sub New()

   End Sub 'New

    ''' <summary>
    ''' Fills the object from the reader's current row through Load. CohortDenominatorList loads the
    ''' stratifier collections and category tables once and passes the same instances for every row.
    ''' </summary>
    Public Sub New(ByVal Reader As SqlDataReader, _
                    ByVal TemporalStratifiers As TemporalStratifierCollection, _
                    ByVal TemporalCategories As Hashtable, _
                    ByVal FixedStratifiers As FixedStratifierCollection, _
                    ByVal FixedCategories As Hashtable)
        Load(Reader, TemporalStratifiers, TemporalCategories, FixedStratifiers, FixedCategories)
    End Sub 'New

#Region "Public Properties"

   <XmlElement(ElementName:="ID")> _
   Public Property Id() As Integer
      Get
         Return mId
      End Get
      Set(ByVal Value As Integer)
         mId = Value
      End Set
   End Property 'Id

   ''' <summary>
   ''' Items are serialized as TemporalCategory elements, so each item DeriveCategory produces must
   ''' be of that type for ExportXml to succeed.
   ''' </summary>
   <XmlArrayItem(Type:=GetType(TemporalCategory))> _
   Public Property TemporalCategories() As ArrayList
      Get
         Return mTemporalCategories
      End Get
      Set(ByVal Value As ArrayList)
         mTemporalCategories = Value
      End Set
   End Property 'TemporalCategories

   <XmlArrayItem(Type:=GetType(FixedCategory))> _
   Public Property FixedCategories() As ArrayList
      Get
         Return mFixedCategories
      End Get
      Set(ByVal Value As ArrayList)
         mFixedCategories = Value
      End Set
   End Property 'FixedCategories

   Public Property GenderCategory() As Integer
      Get
         Return mGenderCategory
      End Get
      Set(ByVal Value As Integer)
         mGenderCategory = Value
      End Set
   End Property 'GenderCategory

   Public Property RaceCategory() As Integer
      Get
         Return mRaceCategory
      End Get
      Set(ByVal Value As Integer)
         mRaceCategory = Value
      End Set
   End Property 'RaceCategory

   Public Property AgeCategory() As Integer
      Get
         Return mAgeCategory
      End Get
      Set(ByVal Value As Integer)
         mAgeCategory = Value
      End Set
   End Property 'AgeCategory

   Public Property CalendarPeriod() As Integer
      Get
         Return mCalendarPeriod
      End Get
      Set(ByVal Value As Integer)
         mCalendarPeriod = Value
      End Set
   End Property 'CalendarPeriod


   Public Property PersonDays() As Double
      Get
         Return mPersonDays
      End Get
      Set(ByVal Value As Double)
         ' CInt rounds to the nearest integer, sending halves to the even neighbour: 10.6 is
         ' stored as 11 and 2.5 as 2. Values outside the Int32 range throw OverflowException.
         mPersonDays = CInt(Value)
      End Set
   End Property 'PersonDays

#End Region

   Public Function ExportXml() As String
      Dim ser As XmlSerializer = New XmlSerializer(Me.GetType())
      Dim writer As StringWriter = New StringWriter()
      ser.Serialize(writer, Me)
      Return writer.ToString()
   End Function 'ExportXml

   ''' <summary>
   ''' Reads columns by ordinal, matching the SELECT in CohortDenominatorList: 0 is the id; 1 to 4
   ''' are gender, race, age and calendar period; 5 and 6 are the temporal and fixed group ids as
   ''' bigint; 7 is person days. All four lookup arguments are required.
   ''' </summary>
   Public Sub Load(ByVal reader As SqlDataReader, _
                    ByVal temporalStratifiers As TemporalStratifierCollection, _
                    ByVal temporalCategories As Hashtable, _
                    ByVal fixedStratifiers As FixedStratifierCollection, _
                    ByVal fixedCategories As Hashtable)
      Dim GroupId As Long

      If reader Is Nothing Then Throw New ArgumentNullException("reader")
      If temporalStratifiers Is Nothing Then Throw New ArgumentNullException("temporalStratifiers")
      If temporalCategories Is Nothing Then Throw New ArgumentNullException("temporalCategories")
      If fixedStratifiers Is Nothing Then Throw New ArgumentNullException("fixedStratifiers")
      If fixedCategories Is Nothing Then Throw New ArgumentNullException("fixedCategories")

      mId = reader.GetInt32(0)
      mGenderCategory = reader.GetInt32(1)
      mRaceCategory = reader.GetInt32(2)
      mAgeCategory = reader.GetInt32(3)
      mCalendarPeriod = reader.GetInt32(4)

      ' A NULL group id is passed on as 0 rather than skipped, so DeriveCategory is still called
      ' for each stratifier that has categories.
      If (reader.IsDBNull(5)) Then
         GroupId = 0
      Else
         GroupId = reader.GetInt64(5)
      End If

      mTemporalCategories = LookupCategories(GroupId, temporalStratifiers, temporalCategories)

      If (reader.IsDBNull(6)) Then
         GroupId = 0
      Else
         GroupId = reader.GetInt64(6)
      End If

      mFixedCategories = LookupCategories(GroupId, fixedStratifiers, fixedCategories)

      mPersonDays = reader.GetInt32(7)
   End Sub 'Load

   ''' <summary>
   ''' Builds one category per stratifier in the key order of the stratifier SortedList, the same
   ''' order ExportCsv uses for its header columns. Stratifiers with no entry in Categories are
   ''' skipped, so the result can be shorter than the stratifier list.
   ''' </summary>
   Private Shared Function LookupCategories(ByVal GroupId As Long, _
                                            ByVal Stratifiers As SortedList, _
                                            ByVal Categories As Hashtable) As ArrayList
      Dim returnMe As New ArrayList
      For Each stratifier As IStratifier In Stratifiers.Values
         Dim stratCats As SortedList = CType(Categories(stratifier.Id), SortedList)
         If (stratCats IsNot Nothing) Then
            Dim category As ICategory = CType(StratifyEngine.DeriveCategory(stratifier.Id, Categories, GroupId), ICategory)
            returnMe.Add(category)
         End If
      Next
      Return returnMe
   End Function 'LookupCategories

End Class 'CohortDenominator

End Namespace 'Ltas.Objects
