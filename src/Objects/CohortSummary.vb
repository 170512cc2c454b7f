' Holds one row of the cohort summary query: the reference cohort ids, a minor cause, temporal and
' fixed categories derived from two group ids, the observed count, person days, the expected count
' and the rate. Load fills the fields by column position 0 to 10, matching the SELECT list used by
' CohortSummaryList. It turns each group id into a list of categories through LookupCategories and
' StratifyEngine.DeriveCategory. ExportXml serializes the public properties with XmlSerializer, so
' this property set is also the XML shape.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Collections
Imports Ltas.Stratify

Namespace Objects

  <Serializable()>
  Public Class CohortSummary

#Region " Public Constructors "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds a summary straight from the reader's current row, so the reader must already have
    ''' been advanced by Read.
    ''' </summary>
    Public Sub New(Reader As SqlDataReader, TemporalStratifiers As TemporalStratifierCollection, TemporalCategories As Hashtable, FixedStratifiers As FixedStratifierCollection, FixedCategories As Hashtable)
      Me.Load(Reader, TemporalStratifiers, TemporalCategories, FixedStratifiers, FixedCategories)
    End Sub

#End Region

#Region " Public Properties "

    <XmlElement(ElementName:="ID")> _
    Public Property Id As Integer
      Get
        Return mId
      End Get
      Set(Value As Integer)
        mId = Value
      End Set
    End Property

    ''' <summary>
    ''' ArrayList is untyped, so this attribute tells XmlSerializer which element type to expect for
    ''' each item; FixedCategories does the same for its own type below.
    ''' </summary>
    <XmlArrayItem(Type:=GetType(TemporalCategory))> _
    Public Property TemporalCategories As ArrayList
      Get
        Return mTemporalCategories
      End Get
      Set(Value As ArrayList)
        mTemporalCategories = Value
      End Set
    End Property

    <XmlArrayItem(Type:=GetType(FixedCategory))> _
    Public Property FixedCategories As ArrayList
      Get
        Return mFixedCategories
      End Get
      Set(Value As ArrayList)
        mFixedCategories = Value
      End Set
    End Property

    Public Property GenderCategory As Integer
      Get
        Return mGenderCategory
      End Get
      Set(Value As Integer)
        mGenderCategory = Value
      End Set
    End Property

    Public Property RaceCategory As Integer
      Get
        Return mRaceCategory
      End Get
      Set(Value As Integer)
        mRaceCategory = Value
      End Set
    End Property

    Public Property AgeCategory As Integer
      Get
        Return mAgeCategory
      End Get
      Set(Value As Integer)
        mAgeCategory = Value
      End Set
    End Property

    Public Property CalendarPeriod As Integer
      Get
        Return mCalendarPeriod
      End Get
      Set(Value As Integer)
        mCalendarPeriod = Value
      End Set
    End Property

    ''' <summary>
    ''' The backing field is an Integer, so a set value is rounded by CInt with ties going to even:
    ''' 10.5 stores 10 and 11.5 stores 12. The getter widens the stored value back to Double.
    ''' </summary>
    Public Property PersonDays As Double
      Set(Value As Double)
        mPersonDays = CInt(Value)
      End Set
      Get
        Return mPersonDays
      End Get
    End Property

    Public Property Observations As Integer
      Get
        Return mObservations
      End Get
      Set(Value As Integer)
        mObservations = Value
      End Set
    End Property

    Public Property MinorCause As Integer
      Get
        Return mMinorCause
      End Get
      Set(Value As Integer)
        mMinorCause = Value
      End Set
    End Property

    Public Property Expected As Double
      Get
        Return mExpected
      End Get
      Set(Value As Double)
        mExpected = Value
      End Set
    End Property

    Public Property Rate As Double
      Get
        Return mRate
      End Get
      Set(Value As Double)
        mRate = Value
      End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' XmlSerializer writing to a StringWriter emits an XML declaration first, which the list
    ''' exporters cut off before joining elements.
    ''' </summary>
    Function ExportXml() As String

      ' instantiate XmlSerializer for this type
      Dim serializer As New XmlSerializer(Me.GetType)
      Dim writer As New StringWriter

      ' serialize this cohort summary
      serializer.Serialize(writer, Me)
      Return writer.ToString

    End Function

    ''' <summary>
    ''' Load cohort summary from supplied SqlDataReader
    ''' </summary>
    ''' <param name="Reader">SqlDataReader from which to load cohort summary</param>
    Sub Load(Reader As SqlDataReader, TemporalStratifiers As TemporalStratifierCollection, TemporalCategories As Hashtable, FixedStratifiers As FixedStratifierCollection, FixedCategories As Hashtable)

      '* reference cohort
      mGenderCategory = Reader.GetInt32(0)
      mRaceCategory = Reader.GetInt32(1)
      mAgeCategory = Reader.GetInt32(2)
      mCalendarPeriod = Reader.GetInt32(3)

      '* minor cause
      mMinorCause = Reader.GetInt32(4)

      '* temporal categories
      Dim temporalGroupId As Long = Nothing
      ' A NULL group id becomes 0 and is still passed to LookupCategories rather than skipped.
      ' GetInt64 requires the column to arrive as a 64-bit integer.
      If Reader.IsDBNull(5) Then
        temporalGroupId = 0
      Else
        temporalGroupId = Reader.GetInt64(5)
      End If
      mTemporalCategories = LookupCategories(temporalGroupId, TemporalStratifiers, TemporalCategories)

      '* fixed categories
      Dim fixedGroupId As Long = Nothing
      If Reader.IsDBNull(6) Then
        fixedGroupId = 0
      Else
        fixedGroupId = Reader.GetInt64(6)
      End If
      mFixedCategories = LookupCategories(fixedGroupId, FixedStratifiers, FixedCategories)

      '* observations
      If Reader.IsDBNull(7) Then
        ' When no numerator row matches, the left join leaves N NULL, and that case is counted
        ' here as zero observations.
        mObservations = 0
      Else
        mObservations = Reader.GetInt32(7)
      End If

      '* population
      mPersonDays = Reader.GetInt32(8)

      '* expected
      mExpected = Reader.GetDouble(9)

      '* rate
      mRate = Reader.GetDouble(10)

    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Walks the stratifiers in the SortedList's key order and adds one derived category for each
    ''' stratifier that has a group table in Categories. Stratifiers without a table are skipped, so
    ''' the result can hold fewer items than there are stratifiers, and an empty stratifier list
    ''' yields an empty ArrayList rather than Nothing.
    ''' </summary>
    Private Shared Function LookupCategories(GroupId As Long, Stratifiers As SortedList, Categories As Hashtable) As ArrayList

      ' collection of return object
      Dim coll As New ArrayList

      ' iterate over stratifiers
      For Each stratifier As IStratifier In Stratifiers.Values

        '* lookup group
        Dim categoryGroups As SortedList = CType(Categories(stratifier.Id), SortedList)

        If categoryGroups IsNot Nothing Then

          '* derive category
          Dim category As ICategory = CType(StratifyEngine.DeriveCategory(stratifier.Id, Categories, GroupId), ICategory)
          coll.Add(category)

        End If

      Next

      Return coll
    End Function

#End Region

#Region " Private Variables "

    ''' <summary>
    ''' Load never sets this field, so it stays 0 unless it is assigned through Id.
    ''' </summary>
    Dim mId As Integer

    ' reference cohort
    Dim mGenderCategory As Integer
    Dim mRaceCategory As Integer
    Dim mAgeCategory As Integer
    Dim mCalendarPeriod As Integer

    ' temporal categories
    Dim mTemporalCategories As ArrayList

    ' fixed categories
    Dim mFixedCategories As ArrayList

    ' population
    Dim mPersonDays As Integer

    ' observations
    Dim mObservations As Integer

    ' minor cause
    Dim mMinorCause As Integer

    ' expected
    Dim mExpected As Double

    ' rate
    Dim mRate As Double

#End Region

  End Class

End Namespace
