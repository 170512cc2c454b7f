Namespace Objects

    ''' <summary>
    ''' Calendar periods keyed by Id. Because the list is sorted by key, Values and GetByIndex run
    ''' in Id order, not in BeginDate order.
    ''' </summary>
    Public Class CalendarPeriodCollection
        Inherits SortedList

        'constructor
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>read database for calendar periods and load them into collection</summary>
        ''' <param name="connection">active connection to the database</param>
        Public Sub Load(ByVal connection As SqlClient.SqlConnection)

            'declare command
            Dim command As SqlClient.SqlCommand
            Dim reader As SqlClient.SqlDataReader


            If (connection Is Nothing) Then
                Throw (New ArgumentNullException("connection"))
            End If

            command = connection.CreateCommand
            command.CommandText = "SELECT CalPdID, Description, BeginDate, EndDate FROM CalendarPeriod ORDER BY BeginDate"
            command.CommandType = CommandType.Text

            reader = command.ExecuteReader()
            Try

            While reader.Read()

                Dim period As New CalendarPeriod(reader)
                ' A duplicate CalPdID makes SortedList.Add throw; the reader is still closed.
                Add(period.Id, period)

            End While

            Finally
            reader.Close()
            End Try
            reader = Nothing
            command = Nothing

        End Sub

        ''' <summary>
        ''' Returns the id of the calendar period in which the reference date falls.
        ''' </summary>
        ''' <param name="referenceDate">Date for which to look up a calendar period.</param>
        ''' <returns>Calendar period id into which the reference date falls.</returns>
        ''' <remarks>Date ranges for calendar periods do not overlap. If the reference date falls outside
        ''' the range of calendar periods, the oldest or most recent calendar period is returned.</remarks>
        Public Function Lookup(ByVal referenceDate As Date) As Integer

            Dim cp As CalendarPeriod

            'check if incoming date lies within the date range of any calendar period
            For Each cp In Values
                ' Both bounds are inclusive. A date equal to one period's EndDate and the next
                ' period's BeginDate matches the lower Id first.
                If (referenceDate >= cp.BeginDate And referenceDate <= cp.EndDate) Then

                    Return cp.Id

                End If
            Next

            'date falls outside the date range of the calendar periods, so find out if it is
            'before the first or after the last calendar period and use that value
            Dim oldest As CalendarPeriod = CType(GetByIndex(0), CalendarPeriod)
            Dim latest As CalendarPeriod = oldest
            For Each cp In Values
                If (cp.BeginDate < oldest.BeginDate) Then oldest = cp
                If (cp.EndDate > latest.EndDate) Then latest = cp
            Next

            If (referenceDate > latest.EndDate) Then
                Return (latest.Id)
            End If

            ' A date after the latest EndDate returns the most recent period's Id. Any other unmatched
            ' date, including one before the earliest BeginDate, falls through to the oldest period's Id.
            Return (oldest.Id)

        End Function

    End Class

End Namespace
