' Stand-in for the shared types of Crystal Reports (CrystalDecisions.Shared), which can't be had
' here: only the members ReportForm calls.

Namespace Global.CrystalDecisions.Shared

    ''' <summary>
    ''' The logon of a report table: the database it is read from.
    ''' </summary>
    Public Class TableLogOnInfo
        Public ReadOnly Property ConnectionInfo As New ConnectionInfo
    End Class

    ''' <summary>
    ''' The server and database a table is read from. The server is not used: the program's own
    ''' client opens the database on its one instance.
    ''' </summary>
    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
    End Class

    Public Enum PaperOrientation
        Portrait
        Landscape
    End Enum

    ''' <summary>
    ''' The export formats ReportForm offers. The stand-in writes text for each of them.
    ''' </summary>
    Public Enum ExportFormatType
        PortableDocFormat
        Excel
        WordForWindows
        RichText
    End Enum

    Public Enum ReportObjectKind
        FieldObject
        SubreportObject
    End Enum

    ''' <summary>
    ''' A group of a report page: the value of its group column (GroupName) and the row it was
    ''' picked at (GroupPath).
    ''' </summary>
    Public Class TotallerNodeID
        Public GroupLevel As Integer
        Public GroupName As String
        Public GroupNamePath As String
        Public GroupPath As Integer()
    End Class

End Namespace
