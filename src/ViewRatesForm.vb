' Lets the user choose a rate set, narrow its rates by minor cause, gender, race, age and calendar
' period, view the matching rows in a grid, and export them as comma-separated text. The
' constructor fills the rate set list and records the starting control sizes. Choosing a rate set
' fills the five filter lists, and changing any filter rebuilds the query and reloads the grid.
' Filter events run a query only after mInitialized is set, and a rate set must be chosen before
' UpdateRates can reach a database.
Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Data.SqlClient


Public Class ViewRatesForm
	''' <summary>
	''' Capture original dimensions of the screen used to proportionally scale
	''' when the screen is resized.
	''' </summary>
	Private mOriginalHeight As Integer
	Private mOriginalWidth As Integer
	''' <summary>
	''' These are the starting sizes of the grid and filter lists. The resize handler always adds
	''' the form's total growth to these values, not to the current sizes, so repeated resizes don't
	''' build up rounding drift.
	''' </summary>
	Private mOriginalRatesHeight As Integer
	Private mOriginalMinorWidth As Integer
	Private mOriginalGenderWidth As Integer
	Private mOriginalRaceWidth As Integer
	Private mOriginalAgeWidth As Integer
	Private mOriginalCalPdWidth As Integer
	''' <summary>
	''' Avoid doing sizing on the form before its initialization is complete
	''' </summary>
	Private mInitialized As Boolean

    ''' <summary>
    ''' Holds the rate set chosen in ctlRateFile. Its DatabaseName selects the database that
    ''' UpdateRates opens, and it stays Nothing until a choice is made.
    ''' </summary>
    Private mRateSet As Objects.RateSet
    ''' <summary>
    ''' Kept so causes can be loaded from the system database each time a rate set is chosen.
    ''' </summary>
    Private mSystemConnection As SqlConnection

    Public Sub New(ByVal SystemConnection As SqlConnection)

        InitializeComponent()

        Me.mSystemConnection = SystemConnection
        Dim Rates As New Objects.RateSetCollection()
        Rates.Load(SystemConnection)
        ' The RateSet objects themselves are stored as items, so the selection handler can cast
        ' SelectedItem straight back to RateSet.
        For Each rate As Objects.RateSet In Rates.Values
            ctlRateFile.Items.Add(rate)
        Next

        'Set the form's original size for scaling
        mOriginalHeight = Me.Height
        mOriginalWidth = Me.Width
        mOriginalRatesHeight = ctlRates.Height
        mOriginalMinorWidth = ctlMinor.Width
        mOriginalGenderWidth = ctlGender.Width
        mOriginalRaceWidth = ctlRace.Width
        mOriginalAgeWidth = ctlAge.Width
        mOriginalCalPdWidth = ctlCalPd.Width

        ' Set last, so selection events raised while the form is being built don't query.
        Me.mInitialized = True
    End Sub

	''' <summary>
	''' Resize controls as the screen is resized
	''' </summary>
	Private Sub ViewRatesForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
		' A zero height means the constructor hasn't recorded sizes yet, since Resize can fire
		' during InitializeComponent.
		If mOriginalHeight <> 0 Then
			Dim heightDelta As Integer = Me.Height - mOriginalHeight
			Dim widthDelta As Integer = Me.Width - mOriginalWidth
			ctlRates.Height = mOriginalRatesHeight + heightDelta
			' A sixth of the width change goes to each of the five lists and the rest is left for
			' the label. For example, widening by 120 gives each list 20 more pixels, and
			' narrowing gives a negative delta that shrinks them. Each list then starts one pixel
			' past the previous one's right edge.
			ctlMinor.Width = CInt(mOriginalMinorWidth + (widthDelta / 6))
			ctlGender.Left = ctlMinor.Left + ctlMinor.Width + 1
			ctlGender.Width = CInt(mOriginalGenderWidth + (widthDelta / 6))
			ctlRace.Left = ctlGender.Left + ctlGender.Width + 1
			ctlRace.Width = CInt(mOriginalRaceWidth + (widthDelta / 6))
			ctlAge.Left = ctlRace.Left + ctlRace.Width + 1
			ctlAge.Width = CInt(mOriginalAgeWidth + (widthDelta / 6))
			ctlCalPd.Left = ctlAge.Left + ctlAge.Width + 1
			ctlCalPd.Width = CInt(mOriginalCalPdWidth + (widthDelta / 6))
            ' The rate label follows the last list, so it moves by the combined growth.
            lblRate.Left = ctlCalPd.Left + ctlCalPd.Width + 1
		End If
	End Sub

    Private Sub ctlMinor_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlMinor.SelectedIndexChanged
        If mInitialized Then UpdateRates()
    End Sub

    ''' <summary>
    ''' Adds one equality condition for each filter that isn't on its "All" entry, runs the query
    ''' against the chosen rate set's database and binds the rows to the grid. The reader and
    ''' connection are closed in Finally even when the query throws, and the exception still reaches
    ''' the calling event handler.
    ''' </summary>
    Private Sub UpdateRates()
        Dim rateSetConnection As SqlClient.SqlConnection = Nothing
        Dim selectCommand As SqlClient.SqlCommand = Nothing
        Dim reader As SqlClient.SqlDataReader = Nothing
        Dim filters As Boolean = False

        Try
            rateSetConnection = Database.DatabaseEngine.OpenRateSetConnection(mRateSet.DatabaseName)
            selectCommand = rateSetConnection.CreateCommand()

            selectCommand.CommandText = "select GenCatID, RaceCatID, AgeCatID, CalPdID, MinorCauseID, Rate from Rate where "
            ' Empty for the first condition and " And" after it. For example, gender 2 with age 5
            ' gives "... where  GenCatID = 2 And AgeCatID = 5".
            Dim whereClause As String = ""
            ' Index 0 is the "All" entry. Otherwise the chosen entry's id is sent: a minor entry
            ' begins with its minor number, the other combos hold the category objects.
            If ctlMinor.SelectedIndex > 0 Then
                selectCommand.CommandText &= whereClause
                ' A minor entry such as "12 - description" splits at spaces to "12", and CInt
                ' turns that into 12. The resulting number is written straight into the SQL text.
                selectCommand.CommandText &= " MinorCauseID = " & CInt(ctlMinor.SelectedItem.ToString().Split(" "c)(0))
                whereClause = " And"
                filters = True
            End If
            If ctlGender.SelectedIndex > 0 Then
                selectCommand.CommandText &= whereClause
                selectCommand.CommandText &= " GenCatID = " & CType(ctlGender.SelectedItem, Objects.Gender).Id
                whereClause = " And"
                filters = True
            End If
            If ctlRace.SelectedIndex > 0 Then
                selectCommand.CommandText &= whereClause
                selectCommand.CommandText &= " RaceCatID = " & CType(ctlRace.SelectedItem, Objects.Race).Id
                whereClause = " And"
                filters = True
            End If
            If ctlAge.SelectedIndex > 0 Then
                selectCommand.CommandText &= whereClause
                selectCommand.CommandText &= " AgeCatID = " & CType(ctlAge.SelectedItem, Objects.Age).Id
                whereClause = " And"
                filters = True
            End If
            If ctlCalPd.SelectedIndex > 0 Then
                selectCommand.CommandText &= whereClause
                selectCommand.CommandText &= " CalPdID = " & CType(ctlCalPd.SelectedItem, Objects.CalendarPeriod).Id
                whereClause = " And"
                filters = True
            End If

            ' With no filter chosen the text would end in a bare "where", so it isn't run, and the
            ' grid is cleared instead.
            If filters Then
                reader = selectCommand.ExecuteReader()
                Dim dt As New DataTable()
                ' All matching rows are read into memory. The export reads them back from the
                ' grid's DataSource.
                dt.Load(reader)
                ctlRates.DataSource = dt

                btnExport.Enabled = True
            Else
                ctlRates.DataSource = Nothing

                btnExport.Enabled = False
            End If
        Finally
            If Not reader Is Nothing Then
                reader.Close()
            End If
            If Not rateSetConnection Is Nothing Then
                rateSetConnection.Close()
            End If
        End Try
    End Sub

    Private Sub ctlRateFile_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlRateFile.SelectedIndexChanged
        ' The categories are loaded first because the Genders, Races, Ages and CalendarPeriods
        ' lists are read from the rate set below.
        mRateSet = CType(ctlRateFile.SelectedItem, Objects.RateSet)
        mRateSet.LoadCategories()

        Dim causes As New Objects.CauseCollection()
        causes.Load(mSystemConnection, mRateSet.CauseMapSetId)

        ctlMinor.Items.Clear()
        ' The "All" entry sits at index 0, which UpdateRates treats as no filter for that list.
        ctlMinor.Items.Add("All Minors")
        For Each cause As Objects.Cause In causes.Minors.Values
            ctlMinor.Items.Add(String.Format("{0} - {1}", cause.Minor, cause.Description))
        Next
        ' Setting the index raises the change handler. Because mInitialized is already true, the
        ' grid is requeried as each list is reset.
        ctlMinor.SelectedIndex = 0
        ctlMinor.Enabled = True

        ctlGender.Items.Clear()
        ctlGender.Items.Add("All Genders")
        For Each gender As Objects.Gender In mRateSet.Genders
            ctlGender.Items.Add(gender)
        Next
        ctlGender.SelectedIndex = 0
        ctlGender.Enabled = True

        ctlRace.Items.Clear()
        ctlRace.Items.Add("All Races")
        For Each race As Objects.Race In mRateSet.Races
            ctlRace.Items.Add(race)
        Next
        ctlRace.SelectedIndex = 0
        ctlRace.Enabled = True

        ctlAge.Items.Clear()
        ctlAge.Items.Add("All Ages")
        For Each age As Objects.Age In mRateSet.Ages
            ctlAge.Items.Add(age)
        Next
        ctlAge.SelectedIndex = 0
        ctlAge.Enabled = True

        ctlCalPd.Items.Clear()
        ctlCalPd.Items.Add("All Calendar Periods")
        For Each calendarPeriod As Objects.CalendarPeriod In mRateSet.CalendarPeriods
            ctlCalPd.Items.Add(calendarPeriod)
        Next
        ctlCalPd.SelectedIndex = 0
        ctlCalPd.Enabled = True
    End Sub

    Private Sub ctlCalPd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlCalPd.SelectedIndexChanged
        If mInitialized Then UpdateRates()
    End Sub

    Private Sub ctlAge_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlAge.SelectedIndexChanged
        If mInitialized Then UpdateRates()
    End Sub

    Private Sub ctlRace_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlRace.SelectedIndexChanged
        If mInitialized Then UpdateRates()
    End Sub

    Private Sub ctlGender_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlGender.SelectedIndexChanged
        If mInitialized Then UpdateRates()
    End Sub

    ''' <summary>
    ''' Writes a header and then one line per grid row. Values come in the select's column order,
    ''' which matches the header: gender, race, age and period ids, then the minor id and the rate.
    ''' Ids are written as they are, not as names.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim output As TextWriter = Nothing
        Dim result As DialogResult = ctlSaveFileDialog.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            Try
                output = New StreamWriter(ctlSaveFileDialog.FileName)
                output.WriteLine("Gender,Race,Age,Calendar Period,Minor,Rate")
                Dim dt As DataTable = CType(ctlRates.DataSource, DataTable)
                ' DataSource is Nothing when no filter is chosen, and then only the header is
                ' written.
                If dt IsNot Nothing Then
                    For Each row As DataRow In dt.Rows
                        Dim rowValues As Object() = row.ItemArray
                        ' Starts empty so each line has no leading comma, and becomes a comma
                        ' after the first value. Values are written unquoted.
                        Dim delimeter As String = ""
                        For Each rowValue As Object In rowValues
                            output.Write(delimeter)
                            output.Write(rowValue.ToString())
                            delimeter = ","
                        Next
                        output.WriteLine()
                    Next
                End If
            Catch ex As IOException
                ' Only IOException is caught and shown here; any other exception still passes out
                ' of the handler.
                MessageBox.Show(ex.Message, "Export Failed")
            Finally
                If output IsNot Nothing Then
                    ' Closing flushes what was written, and the file is released even after a
                    ' failed write.
                    output.Close()
                End If
            End Try
        End If

    End Sub
End Class
