' Holds one cause row, either a major or a minor cause, read from a reader whose columns follow
' the union query in CauseCollection.Load, and copies it into the CauseMajor or CauseMinor shape
' for a given cause map set. Nullable numeric columns are stored as -1. In rows from that query,
' Minor = -1 therefore marks a major row and Major = -1 marks a minor row. Id and ParentId are
' never read from the reader; CauseCollection assigns them after Load, as positions in its list.
Imports System.Data.SqlClient
Namespace Objects
    <Serializable()>
    Public Class Cause
        Implements ICategory
        ''' <summary>
        ''' Position given by CauseCollection.Load, starting at 1 in read order, not a database key.
        ''' </summary>
        Private mId As Integer
        Private mMinor As Integer
        Private mMajor As Decimal
        Private mDescription As String
        Private mLabel As String
        ''' <summary>
        ''' Value of the Parent column. For a minor row this is the id of its own major cause; for a
        ''' major row it is the major it nests under, or -1 when the column is null.
        ''' </summary>
        Private mParentMajor As Decimal
        ''' <summary>
        ''' Collection position of the parent major row, or 0 when CauseCollection finds none.
        ''' </summary>
        Private mParentId As Integer
        Private mLevel As Integer

        Public Sub New()
        End Sub
        Public Property Id() As Integer Implements ICategory.Id
            Get
                Return mId
            End Get
            Set(ByVal value As Integer)
                mId = value

            End Set
        End Property

        Public Property Minor() As Integer
            Get
                Return mMinor
            End Get
            Set(ByVal value As Integer)
                mMinor = value
            End Set
        End Property

        Public Property Major() As Decimal
            Get
                Return mMajor
            End Get
            Set(ByVal value As Decimal)
                mMajor = value
            End Set
        End Property

        Public Sub New(ByVal reader As SqlDataReader)
            If (reader Is Nothing) Then
                Throw (New ArgumentNullException("reader"))
            End If

            Load(reader)
        End Sub

        Public Property Description() As String Implements ICategory.Description
            Get
                Return mDescription
            End Get
            Set(ByVal value As String)
                mDescription = value
            End Set
        End Property

        Public Property Level() As Integer
            Get
                Return mLevel
            End Get
            Set(ByVal value As Integer)
                mLevel = value
            End Set
        End Property

        Public Property ParentId() As Integer
            Get
                Return mParentId
            End Get
            Set(ByVal value As Integer)
                mParentId = value
            End Set
        End Property
        Public Property ParentMajor() As Decimal
            Get
                Return mParentMajor
            End Get
            Set(ByVal value As Decimal)
                mParentMajor = value
            End Set
        End Property
        Public Property Label() As String
            Get
                Return mLabel
            End Get
            Set(ByVal value As String)
                mLabel = value
            End Set
        End Property
        ''' <summary>
        ''' Columns are read by position: 0 major id, 1 minor id, 2 description, 3 label, 4 parent
        ''' major, 5 nest level.
        ''' </summary>
        Public Sub Load(ByVal reader As SqlDataReader)
            If (reader Is Nothing) Then
                Throw (New ArgumentNullException("reader"))
            End If
            If reader.IsDBNull(0) Then
                mMajor = -1
            Else
                mMajor = reader.GetDecimal(0)
            End If
            If reader.IsDBNull(1) Then
                mMinor = -1
            Else
                mMinor = reader.GetInt32(1)
            End If
            ' Description, label and level are read without null checks, so columns 2, 3 and 5
            ' must be non-null or the Get call throws. Column 6, the sort sequence, is never read.
            mDescription = reader.GetString(2)

            mLabel = reader.GetString(3)
            If reader.IsDBNull(4) Then
                mParentMajor = -1
            Else
                mParentMajor = reader.GetDecimal(4)
            End If
            mLevel = reader.GetInt32(5)
        End Sub

        Public Overrides Function ToString() As String
            Return mDescription
        End Function

        ''' <summary>
        ''' Id, Minor and ParentId have no counterpart in CauseMajor and are dropped. A top-level
        ''' major keeps ParentMajor = -1, which CauseMajor.Insert writes as NULL.
        ''' </summary>
        Public Function ToMajor(ByVal causeMapSetId As Integer) As CauseMajor
            Dim majorCause As New CauseMajor
            majorCause.CauseMapSetId = causeMapSetId
            majorCause.Description = mDescription
            majorCause.Label = mLabel
            majorCause.Level = mLevel
            majorCause.Major = mMajor
            majorCause.ParentMajor = mParentMajor
            Return majorCause
        End Function

        ''' <summary>
        ''' For a minor row mParentMajor holds its major cause id, so that value becomes the minor's
        ''' Major. The row's own Major (-1) and Level are not carried over.
        ''' </summary>
        Public Function ToMinor(ByVal causeMapSetId As Integer) As CauseMinor
            Dim minorCause As New CauseMinor
            minorCause.CauseMapSetId = causeMapSetId
            minorCause.Description = mDescription
            minorCause.Label = mLabel
            minorCause.Minor = mMinor
            minorCause.Major = mParentMajor
            Return minorCause

        End Function

    End Class
End Namespace
