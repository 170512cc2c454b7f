' CohortNumerator.vb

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
''' One row of cause observations: category ids for gender, race, age and calendar period, plus a
''' minor cause id, the derived temporal and fixed stratifier categories and an observation count.
''' Loading and category lookup follow the same pattern as CohortDenominator, with every later
''' column shifted one place by MinorCause.
''' </summary>
<Serializable()> _
Public Class CohortNumerator

#Region "Private Fields"
Private mId As Integer
Private mGenderCategory As Integer
Private mRaceCategory As Integer
Private mAgeCategory As Integer
Private mCalendarPeriod As Integer
Private mMinorCause As Integer
Private mTemporalCategories As ArrayList
Private mFixedCategories As ArrayList
Private mObservations As Integer

#End Region

    Public Sub New()
    End Sub 'New

    ''' <summary>
    ''' Fills the object from the reader's current row through Load; all four lookup arguments must
    ''' be non-null or Load throws ArgumentNullException.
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

   Public Property MinorCause() As Integer
      Get
         Return mMinorCause
      End Get
      Set(ByVal Value As Integer)
         mMinorCause = Value
      End Set
   End Property 'MinorCause

   ''' <summary>
   ''' Unlike CohortDenominator.PersonDays, this is a plain Integer with no conversion.
   ''' </summary>
   Public Property Observations() As Integer
      Get
         Return mObservations
      End Get
      Set(ByVal Value As Integer)
         mObservations = Value
      End Set
   End Property 'Observations

#End Region

   ''' <summary>
   ''' The returned string starts with an XML declaration; a caller combining several results must
   ''' strip it, as CohortDenominatorList does for denominators.
   ''' </summary>
   Public Function ExportXml() As String
      Dim ser As XmlSerializer = New XmlSerializer(Me.GetType())
      Dim writer As StringWriter = New StringWriter()
      ser.Serialize(writer, Me)
      Return writer.ToString()
   End Function 'ExportXml

    ''' <summary>
    ''' Reads nine columns by ordinal: 0 is the id; 1 to 4 are gender, race, age and calendar
    ''' period; 5 is the minor cause; 6 and 7 are the temporal and fixed group ids as bigint; 8 is
    ''' the observation count. Any query feeding it must return them in this order. Columns 0 to 5
    ''' and 8 must not be NULL, because GetInt32 throws on NULL.
    ''' </summary>
    Public Sub Load(ByVal Reader As SqlDataReader, _
                    ByVal TemporalStratifiers As TemporalStratifierCollection, _
                    ByVal TemporalCategories As Hashtable, _
                    ByVal FixedStratifiers As FixedStratifierCollection, _
                    ByVal FixedCategories As Hashtable)
        Dim GroupId As Long

        If Reader Is Nothing Then Throw New ArgumentNullException("reader")
        If TemporalStratifiers Is Nothing Then Throw New ArgumentNullException("temporalStratifiers")
      If TemporalCategories Is Nothing Then Throw New ArgumentNullException("temporalCategories")
      If FixedStratifiers Is Nothing Then Throw New ArgumentNullException("fixedStratifiers")
      If FixedCategories Is Nothing Then Throw New ArgumentNullException("fixedCategories")

      mId = Reader.GetInt32(0)
      mGenderCategory = Reader.GetInt32(1)
      mRaceCategory = Reader.GetInt32(2)
      mAgeCategory = Reader.GetInt32(3)
      mCalendarPeriod = Reader.GetInt32(4)
      mMinorCause = Reader.GetInt32(5)

      ' A NULL group id becomes 0 and is still passed to the lookup.
      If Reader.IsDBNull(6) Then
         GroupId = 0
      Else
         GroupId = Reader.GetInt64(6)
      End If

      mTemporalCategories = LookupCategories(GroupId, TemporalStratifiers, TemporalCategories)

      If Reader.IsDBNull(7) Then
         GroupId = 0
      Else
         GroupId = Reader.GetInt64(7)
      End If

      mFixedCategories = LookupCategories(GroupId, FixedStratifiers, FixedCategories)

      mObservations = Reader.GetInt32(8)
   End Sub 'Load

   ''' <summary>
   ''' Same steps as CohortDenominator.LookupCategories: for each stratifier in SortedList key order
   ''' that has an entry in Categories, StratifyEngine.DeriveCategory resolves the group id to one
   ''' category. Example: with three stratifiers of which only two have category lists, the result
   ''' holds two items.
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

End Class 'CohortNumerator

End Namespace 'Ltas.Objects
