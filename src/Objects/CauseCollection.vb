' Loads all major and minor causes of one cause map set into a list keyed by load position, and
' links each cause to its parent major row. The query sorts rows by a sequence column, which is
' the major id for majors and the major id plus .1 for minors, and then by minor id. Add also
' indexes each minor row by its minor id in Minors, so both lists fill together as long as entries
' go through Add.
Namespace Objects
    Public Class CauseCollection
        Inherits SortedList
        ''' <summary>
        ''' Second index over the same Cause objects, keyed by Minor; a repeated minor id makes
        ''' SortedList.Add throw.
        ''' </summary>
        Private mMinors As New SortedList()

        Public ReadOnly Property Minors() As SortedList
            Get
                Return mMinors
            End Get
        End Property

        Public Sub Load(ByVal connection As SqlClient.SqlConnection, ByVal causeMapSetId As Integer)

            Dim index As Integer
            Dim command As SqlClient.SqlCommand
            Dim reader As SqlClient.SqlDataReader
            Dim cause As Cause
            Dim i As Integer


            If (connection Is Nothing) Then
                Throw (New ArgumentNullException())
            End If
            ' Keys start at 1 and follow read order, so after n rows they run 1 to n with no gaps.
            index = 0
            command = connection.CreateCommand

            command.CommandText = "SELECT MajorCauseID, NULL AS minor, Description, Label, Parent, NestLevel, " _
                & "MajorCauseID AS sequence FROM CauseMajor " _
                & "WHERE CauseMapSetID = @CauseMapSetId " _
                & "UNION " _
                & "SELECT NULL, C.MinorCauseID AS minor, C.Description, C.Label, C.MajorCauseID AS Parent, " _
                & "(m.NestLevel + 1) AS NestLevel, (C.MajorCauseID + .1) AS sequence " _
                & "FROM Cause C " _
                & "LEFT JOIN CauseMajor M ON C.CauseMapSetID = M.CauseMapSetID " _
                & "AND c.MajorCauseID = m.MajorCauseID " _
                & "WHERE (C.CauseMapSetID = @CauseMapSetId) " _
                & "ORDER BY sequence, minor"

            command.CommandType = CommandType.Text
            command.Parameters.Add("@CauseMapSetId", SqlDbType.Int)
            command.Parameters("@CauseMapSetId").Value = causeMapSetId


            reader = command.ExecuteReader()

            Try
            While reader.Read

                index += 1

                cause = New Cause(reader)

                cause.Id = index
                Add(cause.Id, cause)
                ' The first major cause whose Major equals this ParentMajor becomes the parent. The
                ' search includes the cause just added. If nothing matches, ParentId stays 0.
                For i = 1 To Count
                    Dim candidate As Cause

                    'get parent major id(sortedListindex)
                    candidate = CType(Me.Item(i), Cause)

                    ' Because keys are contiguous, Item(i) finds the i-th loaded cause by key.
                    ' Minor = -1 limits matches to major rows. A top-level major has ParentMajor
                    ' -1, and no major row from this query has Major -1, so its ParentId stays 0.
                    If candidate.Minor = -1 AndAlso candidate.Major = cause.ParentMajor Then
                        cause.ParentId = i
                        Exit For
                    End If
                Next i

            End While
            Finally
                ' Closes the reader even when Add throws on a duplicate key, so the connection
                ' stays usable.
                reader.Close()
            End Try
            reader = Nothing
            command = Nothing


        End Sub

        ''' <summary>
        ''' Any added cause, whether from Load or from a caller, also lands in Minors when it is a
        ''' minor row. The value must be a Cause or the cast throws. The base Add runs first, so a
        ''' duplicate key throws before Minors is touched.
        ''' </summary>
        Public Overrides Sub Add(ByVal key As Object, ByVal value As Object)
            MyBase.Add(key, value)
            If Not (CType(value, Cause).Minor = -1) Then
                mMinors.Add(CType(value, Cause).Minor, value)
            End If
        End Sub

    End Class

End Namespace
