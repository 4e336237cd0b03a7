' Stand-in for the communication layer (com.sap.bi.et.Communication), an outside assembly that
' can't be had: the server's text pool and message long texts, and the documentation addresses.
' There are no server texts here: the text pool gives the wording passed in.

Namespace com.sap.bi.et.Communication

    Public NotInheritable Class BExTextPool

        ''' <summary>
        ''' The text of a pool entry: here the wording passed in.
        ''' </summary>
        Public Shared Function BWTextReport(ByVal iPool As String, ByVal iId As String, ByVal iWording As String, ByVal ParamArray iParameters() As String) As String
            Return iWording
        End Function

        ''' <summary>
        ''' The long text of a server message as an HTML page: its text, class and number, and
        ''' its variables.
        ''' </summary>
        Public Shared Function BWMessageLongText(ByVal iMessageClass As String, ByVal iNumber As String, ByVal iText As String, ByVal iVariables() As String) As String
            Dim lHtml As New System.Text.StringBuilder
            lHtml.Append("<html><head><title>" & Net.WebUtility.HtmlEncode(iText) & "</title></head><body>")
            lHtml.Append("<h1>" & Net.WebUtility.HtmlEncode(iText) & "</h1>")
            lHtml.Append("<p>Message " & Net.WebUtility.HtmlEncode(iNumber) & " of class " & Net.WebUtility.HtmlEncode(iMessageClass) & ".</p><ul>")
            For lIdx As Integer = 0 To iVariables.Length - 1
                If iVariables(lIdx) <> "" Then lHtml.Append("<li>&amp;" & (lIdx + 1) & ": " & Net.WebUtility.HtmlEncode(iVariables(lIdx)) & "</li>")
            Next
            lHtml.Append("</ul></body></html>")
            Return lHtml.ToString()
        End Function
    End Class

    ''' <summary>
    ''' The messages a documentation request may return.
    ''' </summary>
    Public Class RSR_XLS_RFC
        Public Structure BICS_PROV_T_MESSAGE
            Public Messages As ArrayList
        End Structure
    End Class

    Public NotInheritable Class BExURLServices
        Public Enum BExTopic
            VariableScreen
            BExHelp
        End Enum

        ''' <summary>
        ''' The documentation address of a topic, on this machine's documentation server.
        ''' </summary>
        Public Shared Function GetDocuUrl(ByVal iTopic As BExTopic, ByVal iLanguage As String, ByRef eMessages As RSR_XLS_RFC.BICS_PROV_T_MESSAGE) As String
            Return "http://localhost/docu/" & iTopic.ToString() & ".html?language=" & iLanguage
        End Function
    End Class

End Namespace
