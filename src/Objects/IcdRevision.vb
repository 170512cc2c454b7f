Imports System.Data.SqlClient
Namespace Objects

#Region "IcdRevision.vb"
    ''' <summary>
    ''' Represents a disease-code revision with its start and end dates. This class only loads rows
    ''' and has no insert or update.
    ''' </summary>
    Public Class IcdRevision

#Region "Private-Variables"

        Private mId As Integer
        Private mDescription As String
        ''' <summary>
        ''' Date is DateTime. The default constructor leaves both dates at DateTime.MinValue until
        ''' they are set.
        ''' </summary>
        Private mStartDate As Date
        Private mEndDate As Date

#End Region

        ''' <remarks>
        ''' Initialize a new IcdRevision object from the states of the current
        ''' data record of the specified reader.
        ''' </remarks>
        Public Sub New(ByVal reader As SqlDataReader)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            Me.Load(reader)

        End Sub

        ''' <remarks>Default constructor</remarks>
        Public Sub New()

        End Sub

        Public Property Id() As Integer
            Get
                Return Me.mId
            End Get
            Set(ByVal Value As Integer)
                Me.mId = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.mDescription
            End Get
            Set(ByVal Value As String)
                Me.mDescription = Value
            End Set
        End Property

        Public Property StartDate() As Date
            Get
                Return Me.mStartDate
            End Get
            Set(ByVal Value As Date)
                Me.mStartDate = Value
            End Set
        End Property

        Public Property EndDate() As Date
            Get
                Return Me.mEndDate
            End Get
            Set(ByVal Value As Date)
                Me.mEndDate = Value
            End Set
        End Property

        ''' <remarks>
        ''' Initialize a new IcdRevision object from the states of the current
        ''' data record of the specified reader.
        ''' </remarks>
        Public Sub Load(ByVal reader As SqlClient.SqlDataReader)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            ' Reads by column position: id, description, start date, end date. GetString and
            ' GetDateTime throw on NULL, so every column must hold a value.
            Me.mId = reader.GetInt32(0)
            Me.mDescription = reader.GetString(1)
            Me.mStartDate = reader.GetDateTime(2)
            Me.mEndDate = reader.GetDateTime(3)
        End Sub

        ''' <returns>String representation of the Icd</returns>
        Public Overrides Function ToString() As String
            ' This is the display text. It is Nothing for an object built with the default
            ' constructor and never given a description.
            Return Me.mDescription
        End Function
    End Class
#End Region

End Namespace
