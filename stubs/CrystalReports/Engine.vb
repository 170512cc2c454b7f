' Stand-in for the report engine of Crystal Reports (CrystalDecisions.CrystalReports.Engine), which
' can't be had here. It holds only the members ReportForm calls. A report is a plain-text
' definition, Reports\<name>.rpt, of "Key: value" lines:
'   Title: <report title>
'   Table: <name>     a page of the report: the DataSet's table of that name, or else the database
'                     table at its Location, read from the database the applied logon info names
'   Select: <SQL>     read this SELECT instead of the whole table named on the line above
'   Group: <column>   the column of the table above whose values form its groups (drill-down)
' Other lines are comments. The definitions hold no sections or subreports.
Imports System.Data.SqlClient
Imports System.IO
Imports CrystalDecisions.Shared

Namespace Global.CrystalDecisions.CrystalReports.Engine

    ''' <summary>
    ''' A loaded report: its title, tables, parameter values and data source.
    ''' </summary>
    Public Class ReportDocument
        Private mDataSet As DataSet
        Private mPrintOptions As New PrintOptions
        Private mDatabase As New Database
        Private mDefinition As New ReportDefinition
        Friend Title As String = ""
        ''' <summary>"Name: value" for each parameter set, in the order set.</summary>
        Friend ReadOnly Parameters As New List(Of String)

        ''' <summary>
        ''' Reads the definition file. A relative path is read against the current folder.
        ''' </summary>
        Public Sub Load(ByVal filename As String)
            For Each line As String In File.ReadAllLines(filename)
                Dim colon As Integer = line.IndexOf(":")
                If colon < 0 Then Continue For
                Dim value As String = line.Substring(colon + 1).Trim
                Select Case line.Substring(0, colon).Trim
                    Case "Title" : Title = value
                    Case "Table" : mDatabase.Tables.Add(New Table(value))
                    Case "Select" : mDatabase.Tables(mDatabase.Tables.Count - 1).SelectText = value
                    Case "Group" : mDatabase.Tables(mDatabase.Tables.Count - 1).Group = value
                End Select
            Next
        End Sub

        Public Sub SetDataSource(ByVal dataSet As DataSet)
            mDataSet = dataSet
        End Sub

        Public Sub SetParameterValue(ByVal name As String, ByVal value As Object)
            Parameters.Add(name & ": " & CStr(value))
        End Sub

        Public ReadOnly Property PrintOptions() As PrintOptions
            Get
                Return mPrintOptions
            End Get
        End Property

        Public ReadOnly Property Database() As Database
            Get
                Return mDatabase
            End Get
        End Property

        Public ReadOnly Property ReportDefinition() As ReportDefinition
            Get
                Return mDefinition
            End Get
        End Property

        ''' <summary>
        ''' Reads the data of every table not read yet.
        ''' </summary>
        Friend Sub Fill()
            For Each item As Table In mDatabase.Tables
                If item.Data Is Nothing Then item.Data = item.Read(mDataSet)
            Next
        End Sub

        ''' <summary>
        ''' The report as text: title, parameters, then each table with a line of column names and a
        ''' line a row, the fields separated by tabs.
        ''' </summary>
        Friend Function ToText() As String
            Dim writer As New StringWriter
            Fill()
            writer.WriteLine(Title)
            For Each parameter As String In Parameters
                writer.WriteLine(parameter)
            Next
            For Each item As Table In mDatabase.Tables
                writer.WriteLine()
                writer.WriteLine(item.Name)
                Dim fields As New List(Of String)
                For Each column As DataColumn In item.Data.Columns
                    fields.Add(column.ColumnName)
                Next
                writer.WriteLine(String.Join(vbTab, fields.ToArray))
                For Each row As DataRow In item.Data.Rows
                    fields.Clear()
                    For Each field As Object In row.ItemArray
                        fields.Add(field.ToString)
                    Next
                    writer.WriteLine(String.Join(vbTab, fields.ToArray))
                Next
            Next
            Return writer.ToString
        End Function

        ''' <summary>
        ''' Writes the report as text (see ToText) in the file, whatever the format.
        ''' </summary>
        Public Sub ExportToDisk(ByVal formatType As ExportFormatType, ByVal fileName As String)
            File.WriteAllText(fileName, ToText())
        End Sub
    End Class

    Public Class PrintOptions
        Public Property PaperOrientation As PaperOrientation
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class Tables
        Inherits List(Of Table)
    End Class

    ''' <summary>
    ''' A table of the report, shown as one page.
    ''' </summary>
    Public Class Table
        Private mLogOnInfo As New TableLogOnInfo
        Friend Name As String
        Friend SelectText As String
        Friend Group As String = ""
        ''' <summary>The rows shown, once read.</summary>
        Friend Data As DataTable

        Friend Sub New(ByVal name As String)
            Me.Name = name
            Location = name
        End Sub

        ''' <summary>The database table read when the definition gives no SELECT.</summary>
        Public Property Location As String

        Public ReadOnly Property LogOnInfo() As TableLogOnInfo
            Get
                Return mLogOnInfo
            End Get
        End Property

        Public Sub ApplyLogOnInfo(ByVal logOnInfo As TableLogOnInfo)
            mLogOnInfo = logOnInfo
        End Sub

        ''' <summary>
        ''' The DataSet's table of this name, or else the rows read from the database that the logon
        ''' info names, through the program's own client.
        ''' </summary>
        Friend Function Read(ByVal dataSet As DataSet) As DataTable
            If Not dataSet Is Nothing AndAlso dataSet.Tables.Contains(Name) Then Return dataSet.Tables(Name)
            Dim result As New DataTable(Name)
            Dim text As String = SelectText
            If text Is Nothing Then text = "SELECT * FROM " & Location
            Dim connection As SqlConnection = Global.Ltas.Database.DatabaseEngine.OpenStudyConnection(mLogOnInfo.ConnectionInfo.DatabaseName)
            Try
                Dim reader As SqlDataReader = New SqlCommand(text, connection).ExecuteReader()
                For i As Integer = 0 To reader.FieldCount - 1
                    result.Columns.Add(reader.GetName(i), GetType(Object))
                Next
                While reader.Read
                    Dim row As DataRow = result.NewRow
                    For i As Integer = 0 To reader.FieldCount - 1
                        row(i) = reader.GetValue(i)
                    Next
                    result.Rows.Add(row)
                End While
                reader.Close()
            Finally
                connection.Close()
            End Try
            Return result
        End Function
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Sections As New Sections
    End Class

    Public Class Sections
        Inherits List(Of Section)
    End Class

    Public Class Section
        Public ReadOnly Property ReportObjects As New ReportObjects
    End Class

    Public Class ReportObjects
        Inherits List(Of ReportObject)
    End Class

    Public Class ReportObject
        Public Property Kind As ReportObjectKind
    End Class

    ''' <summary>
    ''' A subreport placed in a section. The plain definitions hold none, so none is ever made.
    ''' </summary>
    Public Class SubreportObject
        Inherits ReportObject
        Public Property SubreportName As String

        Public Function OpenSubreport(ByVal subreportName As String) As ReportDocument
            Throw New NotSupportedException(subreportName)
        End Function
    End Class

End Namespace
