' Stand-in for the XML diff library (XmlDiff, XmlDiffOptions, XmlDiffView) that the test fixtures
' call to compare their XML output with the expected files. No registry here serves that library,
' so this small replacement holds only the members the tests call.
Imports System.IO
Imports System.Xml

Namespace Global.Microsoft.XmlDiffPatch

    ''' <summary>
    ''' How two documents are compared.
    ''' </summary>
    <Flags()> Public Enum XmlDiffOptions
        None = 0
        IgnoreWhitespace = 1
    End Enum

    ''' <summary>
    ''' Compares two XML files node by node and writes each difference as a change element of a
    ''' diffgram: its path, the expected and the actual text.
    ''' </summary>
    Public Class XmlDiff

        Private mOptions As XmlDiffOptions

        Public Sub New(ByVal options As XmlDiffOptions)
            mOptions = options
        End Sub

        ''' <summary>
        ''' Returns True when the files match. The differences go to diffgramWriter, which is
        ''' flushed but left open.
        ''' </summary>
        Public Function Compare(ByVal sourceFile As String, ByVal changedFile As String, ByVal fragments As Boolean, ByVal diffgramWriter As XmlWriter) As Boolean
            Dim count As Integer = 0
            diffgramWriter.WriteStartElement("diffgram")
            CompareNodes(LoadDocument(sourceFile), LoadDocument(changedFile), "", diffgramWriter, count)
            diffgramWriter.WriteEndElement()
            diffgramWriter.Flush()
            Return count = 0
        End Function

        Private Function LoadDocument(ByVal file As String) As XmlDocument
            Dim document As New XmlDocument
            document.PreserveWhitespace = (mOptions And XmlDiffOptions.IgnoreWhitespace) = 0
            document.Load(file)
            Return document
        End Function

        Private Sub CompareNodes(ByVal expected As XmlNode, ByVal actual As XmlNode, ByVal path As String, ByVal writer As XmlWriter, ByRef count As Integer)
            If expected Is Nothing OrElse actual Is Nothing OrElse expected.Name <> actual.Name _
                    OrElse Text(expected) <> Text(actual) OrElse Attributes(expected) <> Attributes(actual) Then
                count += 1
                writer.WriteStartElement("change")
                writer.WriteAttributeString("path", path)
                writer.WriteElementString("expected", Describe(expected))
                writer.WriteElementString("actual", Describe(actual))
                writer.WriteEndElement()
                If expected Is Nothing OrElse actual Is Nothing OrElse expected.Name <> actual.Name Then Return
            End If
            Dim total As Integer = Math.Max(expected.ChildNodes.Count, actual.ChildNodes.Count)
            For index As Integer = 0 To total - 1
                CompareNodes(expected.ChildNodes(index), actual.ChildNodes(index), path & "/" & (index + 1).ToString(), writer, count)
            Next
        End Sub

        Private Shared Function Text(ByVal node As XmlNode) As String
            If node.HasChildNodes Then Return ""
            Return node.Value
        End Function

        Private Shared Function Attributes(ByVal node As XmlNode) As String
            If node.Attributes Is Nothing Then Return ""
            Dim result As String = ""
            For Each attribute As XmlAttribute In node.Attributes
                result &= attribute.Name & "=" & attribute.Value & " "
            Next
            Return result
        End Function

        Private Shared Function Describe(ByVal node As XmlNode) As String
            If node Is Nothing Then Return "(none)"
            Return node.Name & " " & Attributes(node) & Text(node)
        End Function

    End Class

    ''' <summary>
    ''' Reads a diffgram written by XmlDiff back and writes its changes as HTML table rows.
    ''' </summary>
    Public Class XmlDiffView

        Private mChanges As New ArrayList

        Public Sub Load(ByVal sourceReader As XmlTextReader, ByVal diffgram As XmlTextReader)
            Dim document As New XmlDocument
            document.Load(diffgram)
            For Each change As XmlElement In document.SelectNodes("/diffgram/change")
                mChanges.Add(New String() {change.GetAttribute("path"), change("expected").InnerText, change("actual").InnerText})
            Next
        End Sub

        Public Sub GetHtml(ByVal writer As TextWriter)
            For Each change As String() In mChanges
                writer.WriteLine("<tr><td colspan=2>" & Net.WebUtility.HtmlEncode(change(0)) & "</td></tr>")
                writer.WriteLine("<tr><td>" & Net.WebUtility.HtmlEncode(change(1)) & "</td><td>" & Net.WebUtility.HtmlEncode(change(2)) & "</td></tr>")
            Next
        End Sub

    End Class

End Namespace
