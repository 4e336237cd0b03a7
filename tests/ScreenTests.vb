Imports System.Reflection
Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.analyzer.variablescreen
Imports com.sap.bi.et.selector.BExSelectorDialog

''' <summary>
''' The variable screen's own jobs: open, OK, Cancel.
''' </summary>
Public Class ScreenTests

    <Fact>
    Public Sub OpenShowsOneRowPerShownVariableInCaptionedBoxes()
        Dim lCaptions As New List(Of String)
        Dim lLabels As New List(Of String)
        Dim lDropDowns, lTextBoxes As Integer
        ' Only the panel's direct children are counted, so group boxes, labels, dropdowns and text
        ' boxes all sit directly on pnlAreaMiddle.
        ShowScreen(example.Program.CreateContainer(), Sub(iScreen)
                                                          For Each lControl As Control In iScreen.pnlAreaMiddle.Controls
                                                              If TypeOf lControl Is GroupBox AndAlso lControl.Visible Then lCaptions.Add(lControl.Text)
                                                              If TypeOf lControl Is Label Then lLabels.Add(lControl.Text)
                                                              If TypeOf lControl Is SelUICtrlDDBox Then lDropDowns += 1
                                                              If TypeOf lControl Is TextBox Then lTextBoxes += 1
                                                          Next
                                                          iScreen.cmdCancel.PerformClick()
                                                      End Sub)

        ' The list is sorted because only the set of captions is asserted, not their order on the
        ' panel.
        lCaptions.Sort()
        Assert.Equal(New String() {"Common Variables", "Cost Analysis", "Sales Overview (DP_SALES)"}, lCaptions.ToArray())
        ' 9 labels matches 7 dropdowns plus 2 text boxes, one label per shown variable; Division,
        ' personalized in the example, has none.
        Assert.Equal(9, lLabels.Count)
        Assert.Contains("Sales organization(*)", lLabels)
        Assert.Contains("Key date(*)", lLabels)
        Assert.DoesNotContain("Division", lLabels)
        ' One label starts with "Customers of" and ends in an ellipsis.
        Assert.Contains(lLabels, Function(iText) iText.StartsWith("Customers of") AndAlso iText.EndsWith("..."))
        Assert.Equal(7, lDropDowns)
        Assert.Equal(2, lTextBoxes)
    End Sub

    <Fact>
    Public Sub OkWritesTheShownValuesAndAnswersOk()
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        Assert.Equal(DialogResult.OK, ShowScreen(lVariables, Sub(iScreen)
                                                                 ' ZREPORT's row is a TextBox, not a dropdown, so Row
                                                                 ' is asked for that type.
                                                                 Row(Of TextBox)(iScreen.pnlAreaMiddle, "ZREPORT").Text = "Actual"
                                                                 iScreen.cmdOk.PerformClick()
                                                             End Sub))
        Assert.True(lVariables.Submitted)
        Assert.Equal("Actual", Values(lVariables, "ZREPORT").Trim())
        ' The untouched rows are written back with the values they showed.
        Assert.Equal("I EQ 1000", Values(lVariables, "ZSALESORG"))
        Assert.Equal("I BT M01 M03", Values(lVariables, "ZMATERIAL"))
    End Sub

    <Fact>
    Public Sub CancelAnswersCancelAndChangesNothing()
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        Assert.Equal(DialogResult.Cancel, ShowScreen(lVariables, Sub(iScreen)
                                                                     Row(Of TextBox)(iScreen.pnlAreaMiddle, "ZREPORT").Text = "Actual"
                                                                     ' Two edits are left pending when Cancel is pressed:
                                                                     ' ZSALESORG's typed value and ZPLANT's box, entered
                                                                     ' but not left.
                                                                     Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "2000")
                                                                     Raise(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZPLANT").Controls(0), "OnEnter")
                                                                     iScreen.cmdCancel.PerformClick()
                                                                 End Sub))
        Assert.False(lVariables.Submitted)
        ' The container keeps ZREPORT's original value, with its sign and operator.
        Assert.Equal("I EQ Plan", Values(lVariables, "ZREPORT"))
        Assert.Equal("I EQ 1000", Values(lVariables, "ZSALESORG"))
    End Sub

    ''' <summary>
    ''' The screen takes the process's unhandled exceptions until the host disposes it.
    ''' </summary>
    <Fact>
    Public Sub ADisposedScreenTakesNoMoreUnhandledExceptions()
        ' The screen is created here, not inside ShowScreen, so the test can still reach it after
        ' Show returns and can dispose it.
        Dim lScreen As New BExVarScreen(example.Program.CreateContainer())
        Answer(Of BExVarScreen)(Sub(iScreen) iScreen.cmdCancel.PerformClick())
        Show(lScreen)
        ' Two handlers are expected, and ExceptionHandlers reads one event each, so there is one
        ' handler on each event.
        Assert.Equal(2, ExceptionHandlers().Where(Function(iHandler) iHandler.Target Is lScreen).Count())
        lScreen.Dispose()
        ' A handler counts as the screen's when its Target is this instance.
        Assert.DoesNotContain(ExceptionHandlers(), Function(iHandler) iHandler.Target Is lScreen)
    End Sub

    ''' <summary>
    ''' The handlers of Mono's Application.ThreadException and AppDomain.UnhandledException.
    ''' </summary>
    Private Function ExceptionHandlers() As List(Of [Delegate])
        Dim lHandlers As New List(Of [Delegate])
        ' The events' private delegate fields are read by reflection: Application's field is
        ' static, so GetValue takes Nothing, and AppDomain's belongs to an instance, read from the
        ' current domain.
        For Each lEvent As [Delegate] In New [Delegate]() {CType(GetType(Application).GetField("ThreadException", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), [Delegate]), _
                                                           CType(GetType(AppDomain).GetField("UnhandledException", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(AppDomain.CurrentDomain), [Delegate])}
            ' A null field means the event has no handlers, so it adds nothing.
            If lEvent IsNot Nothing Then lHandlers.AddRange(lEvent.GetInvocationList())
        Next
        Return lHandlers
    End Function

    ''' <summary>
    ''' The help button is hidden; its click asks for the documentation address, and failing to
    ''' open it leaves the screen as it was.
    ''' </summary>
    <Fact>
    Public Sub HelpIsHiddenAndAFailureToOpenItKeepsTheScreen()
        Dim lKept As Boolean
        ShowScreen(example.Program.CreateContainer(), Sub(iScreen)
                                                          Assert.False(iScreen.cmdHelp.Visible)
                                                          ' OnClick is called directly, which reaches the
                                                          ' click handler even though the button is hidden.
                                                          Raise(iScreen.cmdHelp, "OnClick")
                                                          ' The screen counts as kept only if it is still
                                                          ' visible and has no DialogResult set.
                                                          lKept = iScreen.Visible AndAlso iScreen.DialogResult = DialogResult.None
                                                          iScreen.cmdCancel.PerformClick()
                                                      End Sub)
        Assert.True(lKept)
    End Sub

End Class
