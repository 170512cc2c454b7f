' Holds one column's layout for an import: name, label, type text, position, width, number and a
' stratify flag. Columns sort by label through CompareTo, and ToString shows the label with colons
' turned into spaces. The four-argument constructor sets the type to "INT"; the empty constructor
' leaves every field at its default.
Namespace Import

<Serializable()> _
Public Class ImportColumn
  Implements IComparable

  Private mName As String
  Private mType As String
  Private mStratify As Boolean
  Private mWidth As Integer
  Private mPosition As Integer
  Private mLabel As String
  ''' <summary>
  ''' Neither constructor sets this, so it stays 0 until the Number property is assigned.
  ''' </summary>
  Private mNumber As Integer

  Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    If TypeOf (obj) Is ImportColumn Then
      Dim other As ImportColumn = CType(obj, ImportColumn)
      ' Labels are compared with culture-sensitive string ordering; a column whose own label is
      ' Nothing throws here.
      Return mLabel.CompareTo(other.mLabel)
    Else
      ' Passing Nothing also lands here, because TypeOf Nothing is never an ImportColumn.
      Throw New ArgumentException("object is not an ImportColumn")
    End If

  End Function

  Public Sub New(ByVal name As String, ByVal label As String, ByVal position As Integer, ByVal width As Integer)
    mName = name
    mLabel = label
    mType = "INT"
    mWidth = width
    mPosition = position
  End Sub

  Public Sub New()

  End Sub


  Public Property Name() As String
    Get
      Return mName
    End Get
    Set(ByVal Value As String)
      mName = Value
    End Set
  End Property


  Public Property Type() As String
    Get
      Return mType
    End Get
    Set(ByVal Value As String)
      mType = Value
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

  Public Property Number() As Integer
    Get
      Return mNumber
    End Get
    Set(ByVal Value As Integer)
      mNumber = Value
    End Set
  End Property

  Public Property Width() As Integer
    Get
      Return mWidth
    End Get
    Set(ByVal Value As Integer)
      mWidth = Value
    End Set
  End Property

  Public Property Position() As Integer
    Get
      Return mPosition
    End Get
    Set(ByVal Value As Integer)
      mPosition = Value
    End Set
  End Property

  Public Property Stratify() As Boolean
    Get
      Return mStratify
    End Get
    Set(ByVal Value As Boolean)
      mStratify = Value
    End Set
  End Property

  Public Overrides Function ToString() As String
    ' For example, "Age:Group" displays as "Age Group"; a Nothing label throws.
    Return mLabel.Replace(":", " ")
  End Function

  ''' <summary>
  ''' Kinds of import column.
  ''' </summary>
  Public Enum ColumnType
    ExposureHistory
  End Enum

End Class

End Namespace
