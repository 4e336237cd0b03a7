' Shows a dialog that lists server messages, one row per message with a type icon, message class,
' number and text. The constructor builds the designer controls, and then Init stores the
' messages, sets the localized captions and fills the list. Double-clicking a row looks up that
' message's long text, writes it to an HTML file in the TEMP folder and opens the file. The OK
' button closes the form.
Imports com.sap.bi.et.analyzer
Imports com.sap.bi.et.common

Public Class BExServerError
    Inherits System.Windows.Forms.Form

#Region " member variable "
    Private pMessages As com.sap.bi.et.analyzer.api.BExMessages
#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Init must run after InitializeComponent, because it sets captions on the controls that the
    ''' designer code creates.
    ''' </summary>
    Public Sub New(ByVal iMessages As com.sap.bi.et.analyzer.api.BExMessages)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Init(iMessages)
    End Sub

#End Region

#Region " ListBox entry class "

    ''' <summary>
    ''' ToString returns the display text, so a list control showing this entry shows the text while
    ''' Key keeps the value behind it.
    ''' </summary>
    Private Class ListBoxEntry
        Private pKey As Object
        Private pText As String

        Public ReadOnly Property Key() As Object
            Get
                Return pKey
            End Get
        End Property

        Public Sub New(ByVal iKey As Object, ByVal iText As String)
            pKey = iKey
            pText = iText
        End Sub

        Public Overrides Function ToString() As String
            Return pText
        End Function
    End Class

#End Region

#Region " private methods "
    ''' <summary>
    ''' Critical_Error and Error share image 0, and Information and Info share image 1. The Type
    ''' column text is empty, so only the icon shows the type.
    ''' </summary>
    Private Sub AddMessageToList()
        For Each lMessage As com.sap.bi.et.analyzer.api.BExMessage In pMessages
            ' In VB a local declared inside a loop without an initializer keeps its value between
            ' iterations, so a type not listed below reuses the previous row's icon index, or 0 on
            ' the first row.
            Dim lImgIndex As Integer
            Select Case lMessage.MsgTy
                Case com.sap.bi.et.analyzer.api.BExMessage.MessageType.Critical_Error
                    lImgIndex = 0
                Case com.sap.bi.et.analyzer.api.BExMessage.MessageType.Error
                    lImgIndex = 0
                Case com.sap.bi.et.analyzer.api.BExMessage.MessageType.Information
                    lImgIndex = 1
                Case com.sap.bi.et.analyzer.api.BExMessage.MessageType.Info
                    lImgIndex = 1
                Case com.sap.bi.et.analyzer.api.BExMessage.MessageType.Warning
                    lImgIndex = 3
                Case com.sap.bi.et.analyzer.api.BExMessage.MessageType.Success
                    lImgIndex = 2
            End Select
            Dim lItem As New System.Windows.Forms.ListViewItem(New String() {"", lMessage.Arbgb, lMessage.TextNR, lMessage.Text}, lImgIndex)
            ' Keeping the message on the row lets the double-click handler get the full message
            ' back for the long-text lookup.
            lItem.Tag = lMessage
            lstErrors.Items.AddRange(New System.Windows.Forms.ListViewItem() {lItem})
        Next
    End Sub

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.Close()
    End Sub

    Private Shared Function GetLongText(ByVal iMessage As com.sap.bi.et.analyzer.api.BExMessage) As String
        ' An empty return tells the double-click handler to open nothing; without a message class
        ' there is nothing to look up.
        If iMessage.Arbgb = "" Then Return ""
        Dim lMessage As String = com.sap.bi.et.Communication.BExTextPool.BWMessageLongText(iMessage.Arbgb, iMessage.TextNR, iMessage.Text, New String() {iMessage.MSGV1, iMessage.MSGV2, iMessage.MSGV3, iMessage.MSGV4})
        ' A result equal to the short text means there is no separate long text, so no file is
        ' written.
        If lMessage = iMessage.Text Then Return ""
        ' The GUID gives each call its own file name, so every double-click writes a new file;
        ' nothing here deletes them.
        Dim lTempFile As String = System.Environment.GetEnvironmentVariable("TEMP") & "\BExError_" & BExGUID.GetGuid25 & ".html"
        Dim lFileStream As New System.IO.StreamWriter(lTempFile)
        lFileStream.Write(lMessage)
        lFileStream.Close()
        Return lTempFile
    End Function

    Private Sub Init(ByVal iMessages As com.sap.bi.et.analyzer.api.BExMessages)
        pMessages = iMessages

        lblCheckError.Text = BExVariableTexts.CheckErrors
        cmdOk.Text = BExVariableTexts.Ok
        clhType.Text = BExVariableTexts.Type
        clhMsgClass.Text = BExVariableTexts.MessageClass
        clhNumber.Text = BExVariableTexts.MessageNumber
        clhDescription.Text = BExVariableTexts.Description
        Me.Text = BExVariableTexts.VariableValueErrors

        If pMessages.Count > 0 Then
            AddMessageToList()
        End If
    End Sub

    Private Sub lstErrors_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstErrors.DoubleClick
        ' Only the first selected row is used.
        If lstErrors.SelectedItems.Count > 0 AndAlso Not lstErrors.SelectedItems.Item(0) Is Nothing Then
            Dim lFileName As String = GetLongText(CType(lstErrors.SelectedItems.Item(0).Tag, com.sap.bi.et.analyzer.api.BExMessage))
            If lFileName <> "" Then
                ' Starting a process on an .html path opens it with the program associated with
                ' that file type.
                System.Diagnostics.Process.Start(lFileName)
            End If
        End If
    End Sub

    Private Function StringToBytes(ByVal iString As String) As Byte()
        Dim lByteArray() As Byte
        ' The array grows by one byte per character, each byte taken from Asc of that character;
        ' an empty string skips the loop and returns Nothing.
        For i As Integer = 0 To Len(iString) - 1
            ReDim Preserve lByteArray(i)
            lByteArray(i) = CByte(Asc(Mid(iString, i + 1, 1)))
        Next
        Return lByteArray
    End Function

#End Region

End Class
