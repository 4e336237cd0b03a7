Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.analyzer.variablescreen
Imports com.sap.bi.et.selector.BExSelectorDialog

''' <summary>
''' The check, the server's messages in the error dialog, OK with wrong values and a lost
''' connection.
''' </summary>
Public Class CheckTests

    ''' <summary>
    ''' Answers the next error dialog, collecting the messages it lists.
    ''' </summary>
    Private Sub CollectErrors(ByVal eMessages As List(Of String), Optional ByVal iAction As Action(Of BExServerError) = Nothing)
        ' Runs against the next BExServerError to appear; each row's fourth column is read as the
        ' message text, in list order.
        Answer(Of BExServerError)(Sub(iErrors)
                                      For Each lItem As ListViewItem In iErrors.lstErrors.Items
                                          eMessages.Add(lItem.SubItems(3).Text)
                                      Next
                                      ' The optional action sees the dialog after the messages are
                                      ' collected and before it is dismissed, so it can still
                                      ' select and act on rows.
                                      If iAction IsNot Nothing Then iAction(iErrors)
                                      ' Confirming the error dialog lets the screen's button click
                                      ' return, so the test body can go on.
                                      iErrors.cmdOk.PerformClick()
                                  End Sub)
    End Sub

    <Fact>
    Public Sub CheckWithAnEmptyMandatoryVariableShowsOneErrorAndTheScreenStays()
        Dim lMessages As New List(Of String)
        ' Read inside the callback while the screen is still shown, since afterwards the screen
        ' has closed.
        Dim lStays As Boolean
        ShowScreen(example.Program.CreateContainer(), Sub(iScreen)
                                                          ' An empty entry leaves ZSALESORG with no non-blank
                                                          ' key; the expected "needs a value" error relies on
                                                          ' it being a "(*)" variable, so rule 001 fires.
                                                          Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "")
                                                          CollectErrors(lMessages)
                                                          iScreen.cmdCheck.PerformClick()
                                                          ' The screen must still be open and still show the
                                                          ' row after a failed check.
                                                          lStays = iScreen.Visible AndAlso Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG") IsNot Nothing
                                                          iScreen.cmdCancel.PerformClick()
                                                      End Sub)
        Assert.Equal(New String() {"Variable 'Sales organization' needs a value"}, lMessages)
        Assert.True(lStays)
    End Sub

    <Fact>
    Public Sub OkWithAWrongValueStaysAndOkAfterCorrectingItAnswersOk()
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        Dim lMessages As New List(Of String)
        ' OK only counts on the second click, once the check passes; the first click is answered
        ' by the error dialog.
        Assert.Equal(DialogResult.OK, ShowScreen(lVariables, Sub(iScreen)
                                                                 ' Rule 002 fires for 9999 because it is missing from
                                                                 ' the master data of the sales organization's
                                                                 ' InfoObject.
                                                                 Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "9999")
                                                                 CollectErrors(lMessages)
                                                                 iScreen.cmdOk.PerformClick()
                                                                 ' A failed check leaves DialogResult at None,
                                                                 ' keeping the screen open, and SubmitVariables
                                                                 ' stores Check's False in Submitted.
                                                                 Assert.Equal(DialogResult.None, iScreen.DialogResult)
                                                                 Assert.False(lVariables.Submitted)
                                                                 Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "3000")
                                                                 iScreen.cmdOk.PerformClick()
                                                             End Sub))
        Assert.Equal(New String() {"Value '9999' does not exist for variable 'Sales organization'"}, lMessages)
        Assert.True(lVariables.Submitted)
        ' The stored value is read back as sign, operator and key: one included single value 3000.
        Assert.Equal("I EQ 3000", Values(lVariables, "ZSALESORG"))
    End Sub

    ''' <summary>
    ''' A key missing from the master data, a range's high key missing, a formula value that is
    ''' no number: one error each; once corrected the check passes with no message.
    ''' </summary>
    <Fact>
    Public Sub EachCheckRuleGivesOneErrorAndAPassingCheckNone()
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        Dim lMessages As New List(Of String)
        ShowScreen(lVariables, Sub(iScreen)
                                   ' Two single values: C100 passes, C900 is missing, so Check
                                   ' records C900 as the one wrong value of ZCUSTOMER.
                                   Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZCUSTOMER"), "C100;C900")
                                   ' A range with operator BT: M01 passes, so the high key M09 is
                                   ' the one tested and reported.
                                   Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZMATERIAL"), "M01 - M09")
                                   ' ZRATE is a formula variable with a plain text box, so "abc"
                                   ' fails IsNumeric and gives error 003.
                                   Row(Of TextBox)(iScreen.pnlAreaMiddle, "ZRATE").Text = "abc"
                                   CollectErrors(lMessages)
                                   iScreen.cmdCheck.PerformClick()
                                   ' Every message Check added here must be of the error type.
                                   Assert.All(lVariables.Messages.Cast(Of BExMessage), Sub(iMessage) Assert.Equal(BExMessage.MessageType.Error, iMessage.MsgTy))
                                   Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZCUSTOMER"), "C100")
                                   Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZMATERIAL"), "M01 - M02")
                                   Row(Of TextBox)(iScreen.pnlAreaMiddle, "ZRATE").Text = "2.5"
                                   ' With every value corrected, Check clears the old messages and
                                   ' adds none.
                                   iScreen.cmdCheck.PerformClick()
                                   Assert.Equal(0, lVariables.Messages.Count)
                                   iScreen.cmdCancel.PerformClick()
                               End Sub)
        ' Messages come in the order Check walks the variables by VarKey; sorting keeps the
        ' comparison independent of it.
        lMessages.Sort()
        Assert.Equal(New String() {"Value 'abc' of variable 'Exchange rate' is not a number", _
                                   "Value 'C900' does not exist for variable 'Customers of the sales organization in the selected business period'", _
                                   "Value 'M09' does not exist for variable 'Material range'"}, lMessages)
    End Sub

    <Fact>
    Public Sub DoubleClickingAMessageWritesItsLongTextToTemp()
        Dim lMessages As New List(Of String)
        ' Files left by earlier runs are noted first, so only the file this test writes is
        ' counted.
        Dim lBefore As New List(Of String)(IO.Directory.GetFiles(Environment.GetEnvironmentVariable("TEMP"), "BExError_*.html"))
        ShowScreen(example.Program.CreateContainer(), Sub(iScreen)
                                                          Row(Of TextBox)(iScreen.pnlAreaMiddle, "ZRATE").Text = "abc"
                                                          CollectErrors(lMessages, Sub(iErrors)
                                                                                       iErrors.lstErrors.Items(0).Selected = True
                                                                                       Try
                                                                                           ' The protected double-click handler is invoked
                                                                                           ' through reflection, which wraps any exception it
                                                                                           ' throws in TargetInvocationException.
                                                                                           Raise(iErrors.lstErrors, "OnDoubleClick")
                                                                                       Catch lException As Reflection.TargetInvocationException When TypeOf lException.InnerException Is ComponentModel.Win32Exception
                                                                                           ' Mono cannot open a document with its associated program.
                                                                                       End Try
                                                                                   End Sub)
                                                          iScreen.cmdCheck.PerformClick()
                                                          iScreen.cmdCancel.PerformClick()
                                                      End Sub)
        Dim lNew As New List(Of String)(IO.Directory.GetFiles(Environment.GetEnvironmentVariable("TEMP"), "BExError_*.html"))
        ' Whatever remains after removing the earlier files is what this run wrote.
        lNew.RemoveAll(Function(iFile) lBefore.Contains(iFile))
        Assert.Single(lNew)
        Dim lLongText As String = IO.File.ReadAllText(lNew(0))
        ' The long text carries the message as a heading, with its apostrophes HTML-encoded.
        Assert.Contains("<h1>Value &#39;abc&#39; of variable &#39;Exchange rate&#39; is not a number</h1>", lLongText)
        ' Number 003 and class BEXVAR come from AddError for a formula value that is not a number.
        Assert.Contains("Message 003 of class BEXVAR", lLongText)
    End Sub

    <Fact>
    Public Sub ALostConnectionAnswersAbortWithTheExceptionInTag()
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        Dim lScreen As New BExVarScreen(lVariables)
        ' Registered before Show, so it runs once the screen is up; disconnecting there makes the
        ' next server call throw.
        Answer(Of BExVarScreen)(Sub(iScreen)
                                    lVariables.Disconnect()
                                    ' Check calls CheckVariables, whose EnsureConnected throws
                                    ' BExConnectionLostException after Disconnect.
                                    iScreen.cmdCheck.PerformClick()
                                End Sub)
        ' A lost connection ends the screen with Abort, not by letting the exception escape Show.
        Assert.Equal(DialogResult.Abort, Show(lScreen))
        ' The caught exception itself is handed back in Tag for the host to inspect.
        Assert.IsType(Of BExApplication.BExConnectionLostException)(lScreen.Tag)
    End Sub

End Class
