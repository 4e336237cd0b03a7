Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.analyzer.variablescreen
Imports com.sap.bi.et.selector.BExSelectorDialog

''' <summary>
''' The personalize dialog as the screen opens it, and the screen's hidden variables.
''' </summary>
Public Class PersonalizeTests

    ''' <summary>
    ''' Opens the personalize dialog from the example's screen, runs iAction on it, then cancels
    ''' the screen; iCheck sees the rebuilt screen first. Returns the container.
    ''' </summary>
    Private Function Personalize(ByVal iAction As Action(Of BExVarPersonalize), Optional ByVal iCheck As Action(Of BExVarScreen) = Nothing, _
                                 Optional ByVal iVariables As BExVariables = Nothing) As BExVariables
        ' When a caller passes a container, that same object is used, so the caller can act on it
        ' from inside the answer; otherwise each call builds a fresh example container, and tests
        ' share no variables.
        Dim lVariables As BExVariables = If(iVariables, example.Program.CreateContainer())
        ' ShowScreen runs this lambda from a UI-thread timer once the screen is visible, so every
        ' step below runs inside the screen's modal loop.
        ShowScreen(lVariables, Sub(iScreen)
                                   ' The answer has to be registered before the click, because
                                   ' PerformClick opens the personalize dialog modally and returns
                                   ' only after iAction has closed it.
                                   Answer(Of BExVarPersonalize)(iAction)
                                   iScreen.cmdPersonalize.PerformClick()
                                   ' iCheck runs after the dialog has closed and before the screen
                                   ' does, so it sees the screen rebuilt from the dialog's answer.
                                   If iCheck IsNot Nothing Then iCheck(iScreen)
                                   ' Cancel ends Show's ShowDialog; what the dialog's OK saved
                                   ' stays in the container, and the tests assert on it after this
                                   ' returns.
                                   iScreen.cmdCancel.PerformClick()
                               End Sub)
        Return lVariables
    End Function

    ''' <summary>
    ''' Selects the variable's item in the list.
    ''' </summary>
    Private Function Item(ByVal iList As ListView, ByVal iName As String) As ListViewItem
        ' Each item's Tag must be a BExVarPersonalize.VariableSelections, since it is cast without
        ' a type check.
        For Each lItem As ListViewItem In iList.Items
            If CType(lItem.Tag, BExVarPersonalize.VariableSelections).Variable.Name = iName Then
                ' The item is selected as well as returned, because callers then press a move or
                ' modify button that works on the list's selection.
                lItem.Selected = True
                Return lItem
            End If
        Next
        ' When no item carries the name, the result is Nothing, and callers that read its SubItems
        ' would get a NullReferenceException.
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves the variable to the personalized side, double-clicks its selection cell, types into
    ''' the box that opens over the cell and presses Enter; returns the item.
    ''' </summary>
    Private Function EditCell(ByVal iDialog As BExVarPersonalize, ByVal iName As String, ByVal iText As String) As ListViewItem
        ' The variable must start on the available side; Item selects it there so the move-right
        ' click takes it across.
        Item(iDialog.ltvAvailableVariables, iName)
        iDialog.cmdMoveRight.PerformClick()
        ' The item is looked up again in the personalized list, where the move puts it, to get its
        ' row bounds there.
        Dim lItem As ListViewItem = Item(iDialog.ltvPersonalizedVariables, iName)
        ' The point is 5 pixels past the first column's width and 2 pixels below the row's top,
        ' which lands inside this row's second (selection) cell; for example, a first column 150
        ' wide and a row whose top is 40 give (155, 42).
        Dim lCell As New Drawing.Point(iDialog.ltvPersonalizedVariables.Columns(0).Width + 5, lItem.Bounds.Top + 2)
        ' The double-click event carries no position, so a mouse-down with a click count of 2 at
        ' the cell point is raised first; the assertions below check that the box opened at that
        ' point.
        Raise(iDialog.ltvPersonalizedVariables, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 2, lCell.X, lCell.Y, 0))
        Raise(iDialog.ltvPersonalizedVariables, "OnDoubleClick")
        Assert.True(iDialog.txtValue.Visible)
        ' The cell point is converted from list coordinates to screen coordinates and then to the
        ' dialog's client coordinates, the space of txtValue's Bounds, so this checks that the box
        ' covers that very cell.
        Assert.True(iDialog.txtValue.Bounds.Contains(iDialog.PointToClient(iDialog.ltvPersonalizedVariables.PointToScreen(lCell))))
        iDialog.txtValue.Text = iText
        ' Enter is sent as a KeyPress of character 13, which is Chr(Keys.Enter), not as a
        ' key-down; the cell is read only after this.
        Raise(iDialog.txtValue, "OnKeyPress", New KeyPressEventArgs(Chr(Keys.Enter)))
        Return lItem
    End Function

    <Fact>
    Public Sub PersonalizingAVariableHidesItAndKeepsItsValues()
        ' It starts as True, so the assertion fails if iCheck never runs.
        Dim lShown As Boolean = True
        Dim lVariables As BExVariables = Personalize(Sub(iDialog)
                                                         Item(iDialog.ltvAvailableVariables, "ZSALESORG")
                                                         iDialog.cmdMoveRight.PerformClick()
                                                         iDialog.cmdOk.PerformClick()
                                                     End Sub, Sub(iScreen) lShown = Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG") IsNot Nothing)
        ' The rebuilt screen has no dropdown row tagged ZSALESORG, because ShowPersVariables is
        ' still off and the variable is now personalized.
        Assert.False(lShown)
        Assert.Equal(BExVariable.VariablePersonalization.Personalized, Variable(lVariables, "ZSALESORG").Personalized)
        ' This is the same value the variable had before the move;
        ' OkWritesTheShownValuesAndAnswersOk asserts the same "I EQ 1000".
        Assert.Equal("I EQ 1000", Values(lVariables, "ZSALESORG"))
    End Sub

    ''' <summary>
    ''' With the connection lost on OK, the dialog answers Abort with the exception in Tag and
    ''' sends no delete.
    ''' </summary>
    <Fact>
    Public Sub ALostConnectionOnOkAnswersAbortWithTheExceptionInTag()
        ' The result and the Tag are captured inside the answer, because the dialog object can be
        ' reached only there.
        Dim lResult As DialogResult
        Dim lTag As Object = Nothing
        ' The container is built here and passed in so that the answer can disconnect it between
        ' the moves and OK.
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        Personalize(Sub(iDialog)
                        Item(iDialog.ltvAvailableVariables, "ZSALESORG")
                        iDialog.cmdMoveRight.PerformClick()
                        ' ZDIVISION starts on the personalized side in the example, so OK has both
                        ' an addition and a removal to send.
                        Item(iDialog.ltvPersonalizedVariables, "ZDIVISION")
                        iDialog.cmdMoveLeft.PerformClick()
                        ' The disconnect comes after both moves, so only OK's save meets the lost
                        ' connection.
                        lVariables.Disconnect()
                        iDialog.cmdOk.PerformClick()
                        ' These are read right after the click, while the closing dialog still
                        ' holds its DialogResult and Tag.
                        lResult = iDialog.DialogResult
                        lTag = iDialog.Tag
                    End Sub, Nothing, lVariables)
        Assert.Equal(DialogResult.Abort, lResult)
        Assert.IsType(Of BExApplication.BExConnectionLostException)(lTag)
    End Sub

    ''' <summary>
    ''' Neither a move, the check box nor a cell edited in place reaches the screen.
    ''' </summary>
    <Fact>
    Public Sub CancelChangesNothing()
        Dim lShown As String = Nothing
        Dim lVariables As BExVariables = Personalize(Sub(iDialog)
                                                         Item(iDialog.ltvAvailableVariables, "ZSALESORG")
                                                         iDialog.cmdMoveRight.PerformClick()
                                                         ' EditCell also moves ZKEYDATE to the personalized
                                                         ' side before editing its cell, so Cancel has to
                                                         ' discard two moves, an edited cell and the check
                                                         ' box.
                                                         EditCell(iDialog, "ZKEYDATE", "19990101")
                                                         iDialog.chkShowInVarScreen.Checked = True
                                                         iDialog.cmdCancel.PerformClick()
                                                     End Sub, Sub(iScreen)
                                                                  ' Check is pressed before the row is read, so a
                                                                  ' discarded edit would show in the row if it had
                                                                  ' reached the screen.
                                                                  iScreen.cmdCheck.PerformClick()
                                                                  ' A ZKEYDATE row still exists only because Cancel
                                                                  ' left it unpersonalized; otherwise Row would return
                                                                  ' Nothing and Shown would throw.
                                                                  lShown = Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZKEYDATE"))
                                                              End Sub)
        Assert.Equal(BExVariable.VariablePersonalization.NotPersonalized, Variable(lVariables, "ZSALESORG").Personalized)
        Assert.False(lVariables.Application.Properties.ShowPersVariables)
        ' 20261215 is the example's key date, untouched by the discarded 19990101.
        Assert.Equal("20261215", lShown)
        Assert.Equal("I EQ 20261215", Values(lVariables, "ZKEYDATE"))
    End Sub

    <Fact>
    Public Sub TheKeyTextControlRelabelsTheDescriptions()
        Dim lLabels As New List(Of String)
        Personalize(Sub(iDialog)
                        ' The menu entries are clicked in the order 1, 2, 3, 0, and ZDIVISION's
                        ' first column is read after each. The expected values below show entry 1
                        ' gives the key only, 2 gives text then key, 3 gives key then text, and 0
                        ' gives the text only.
                        For Each lIdx As Integer In New Integer() {1, 2, 3, 0}
                            iDialog.BExTechTextDisplay1.tblTechButton.DropDownMenu.MenuItems(lIdx).PerformClick()
                            lLabels.Add(Item(iDialog.ltvPersonalizedVariables, "ZDIVISION").SubItems(0).Text)
                        Next
                        ' This is read after entry 0, on the other list, which shows the setting
                        ' relabels the available side too.
                        lLabels.Add(Item(iDialog.ltvAvailableVariables, "ZSALESORG").SubItems(0).Text)
                        iDialog.cmdCancel.PerformClick()
                    End Sub)
        Assert.Equal(New String() {"ZDIVISION", "Division [ZDIVISION]", "[ZDIVISION] Division", "Division", "Sales organization"}, lLabels)
    End Sub

    <Fact>
    Public Sub MovingAVariableBackUnpersonalizesIt()
        Dim lShown As Boolean
        Dim lToolTips As New List(Of String)
        Dim lVariables As BExVariables = Personalize(Sub(iDialog)
                                                         ' The tooltips are read before any move, left button
                                                         ' first, matching the order of the expected array.
                                                         lToolTips.Add(iDialog.ttpPersonalizeVariables.GetToolTip(iDialog.cmdMoveLeft))
                                                         lToolTips.Add(iDialog.ttpPersonalizeVariables.GetToolTip(iDialog.cmdMoveRight))
                                                         Item(iDialog.ltvPersonalizedVariables, "ZDIVISION")
                                                         ' The move is made with a mouse-up on the picture
                                                         ' box pcbMoveLeft rather than the button, so this
                                                         ' checks that the picture box also moves the
                                                         ' selected item back.
                                                         Raise(iDialog.pcbMoveLeft, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                                                         iDialog.cmdOk.PerformClick()
                                                     End Sub, Sub(iScreen) lShown = Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZDIVISION") IsNot Nothing)
        ' ZDIVISION gets a dropdown row again once it is no longer personalized.
        Assert.True(lShown)
        Assert.Equal(BExVariable.VariablePersonalization.NotPersonalized, Variable(lVariables, "ZDIVISION").Personalized)
        Assert.Equal(New String() {"Move Personalized Variable to Available Variable Collection", "Move Selected Variable to Personalized Variable Collection"}, lToolTips)
    End Sub

    <Fact>
    Public Sub TheCheckBoxShowsPersonalizedVariables()
        Dim lShown As Boolean
        Dim lVariables As BExVariables = Personalize(Sub(iDialog)
                                                         ' No variable is moved; ZDIVISION, already
                                                         ' personalized in the example, appears on the
                                                         ' rebuilt screen only because of the check box.
                                                         iDialog.chkShowInVarScreen.Checked = True
                                                         iDialog.cmdOk.PerformClick()
                                                     End Sub, Sub(iScreen) lShown = Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZDIVISION") IsNot Nothing)
        Assert.True(lShown)
        Assert.True(lVariables.Application.Properties.ShowPersVariables)
        Assert.Equal(BExVariable.VariablePersonalization.Personalized, Variable(lVariables, "ZDIVISION").Personalized)
    End Sub

    ''' <summary>
    ''' The selector dialog lists the InfoObject's values; OK replaces the selection shown and
    ''' saved, a value followed by a range showing as "value;low - high"; Cancel changes nothing.
    ''' </summary>
    <Fact>
    Public Sub ModifySelectionsReplacesTheSelectionOnOkOnly()
        Dim lTexts As New List(Of String)
        Dim lListed As Integer
        Dim lVariables As BExVariables = Personalize(Sub(iDialog)
                                                         ' The item is kept so that its second column can be
                                                         ' read after each selector dialog closes.
                                                         Dim lItem As ListViewItem = Item(iDialog.ltvPersonalizedVariables, "ZDIVISION")
                                                         ' The button must be enabled once the item is
                                                         ' selected, since PerformClick on a disabled button
                                                         ' does nothing.
                                                         Assert.True(iDialog.cmdModifySelections.Enabled)
                                                         ' The value count is taken before anything is typed,
                                                         ' and the assertion below expects 2.
                                                         Answer(Of SelUIDialog)(Sub(iSelector)
                                                                                    lListed = CType(iSelector.Controls("lstValues"), ListBox).Items.Count
                                                                                    ' One value and then a range: it is saved as "I EQ
                                                                                    ' D2" plus "I BT D1 D2" and shown by description as
                                                                                    ' "Wholesale;Retail - Wholesale".
                                                                                    iSelector.Controls("txtEntries").Text = "D2;D1 - D2"
                                                                                    CType(iSelector.Controls("cmdOk"), Button).PerformClick()
                                                                                End Sub)
                                                         iDialog.cmdModifySelections.PerformClick()
                                                         lTexts.Add(lItem.SubItems(1).Text)
                                                         ' The second selector types D1 and cancels, so the
                                                         ' cell and the saved selection keep the first OK's
                                                         ' text.
                                                         Answer(Of SelUIDialog)(Sub(iSelector)
                                                                                    iSelector.Controls("txtEntries").Text = "D1"
                                                                                    CType(iSelector.Controls("cmdCancel"), Button).PerformClick()
                                                                                End Sub)
                                                         iDialog.cmdModifySelections.PerformClick()
                                                         lTexts.Add(lItem.SubItems(1).Text)
                                                         ' The personalize dialog's OK is what stores the
                                                         ' selection that is checked in the container below.
                                                         iDialog.cmdOk.PerformClick()
                                                     End Sub)
        Assert.Equal(2, lListed)
        Assert.Equal(New String() {"Wholesale;Retail - Wholesale", "Wholesale;Retail - Wholesale"}, lTexts)
        Assert.Equal("I EQ D2|I BT D1 D2", Values(lVariables, "ZDIVISION"))
    End Sub

    ''' <summary>
    ''' The screen's selection of a value followed by a range reads "value;low - high" on the left
    ''' and, once personalized, on the right.
    ''' </summary>
    <Fact>
    Public Sub AValueFollowedByARangeShowsBehindItsSeparator()
        Dim lTexts As New List(Of String)
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        ShowScreen(lVariables, Sub(iScreen)
                                   ' The selection is typed into the screen's own row before the
                                   ' dialog opens, so the dialog first lists it on the available
                                   ' side.
                                   Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZCUSTOMER"), "C100;C100 - C200")
                                   Answer(Of BExVarPersonalize)(Sub(iDialog)
                                                                    lTexts.Add(Item(iDialog.ltvAvailableVariables, "ZCUSTOMER").SubItems(1).Text)
                                                                    iDialog.cmdMoveRight.PerformClick()
                                                                    iDialog.cmdOk.PerformClick()
                                                                End Sub)
                                   iScreen.cmdPersonalize.PerformClick()
                                   ' The second opening reads the same variable, now on the
                                   ' personalized side, then cancels, so the two readings can be
                                   ' compared.
                                   Answer(Of BExVarPersonalize)(Sub(iDialog)
                                                                    lTexts.Add(Item(iDialog.ltvPersonalizedVariables, "ZCUSTOMER").SubItems(1).Text)
                                                                    iDialog.cmdCancel.PerformClick()
                                                                End Sub)
                                   iScreen.cmdPersonalize.PerformClick()
                                   iScreen.cmdCancel.PerformClick()
                               End Sub)
        ' The keys C100 and C200 appear as their descriptions in both readings.
        Assert.Equal(New String() {"Miller Ltd.;Miller Ltd. - Baker Inc.", "Miller Ltd.;Miller Ltd. - Baker Inc."}, lTexts)
    End Sub

    ''' <summary>
    ''' Double-clicking the selection cell of a personalized date or interval variable opens the
    ''' box over that cell; Enter puts its text into the cell and OK saves it as the value, also
    ''' for an interval variable that had none, and as the value the screen submits when it
    ''' shows personalized variables.
    ''' </summary>
    <Fact>
    Public Sub DateAndIntervalCellsEditedInPlaceAreSavedOnOk()
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        ' This interval variable starts with no value, so the second edit covers a cell that
        ' creates the variable's first value; VarKey is Handle followed by Name.
        Dim lInterval As New BExVariable
        lInterval.Name = "ZPERIOD"
        lInterval.Text = "Period"
        lInterval.Handle = "H2"
        lInterval.QueryTitle = "Cost Analysis"
        lInterval.Rank = 11
        lInterval.VarKey = "H2ZPERIOD"
        lInterval.ObjectName = "0CALMONTH"
        lInterval.VarType = BExVariable.VariableType.Interval
        lVariables.Add(lInterval)
        Dim lCells As New List(Of String)
        Personalize(Sub(iDialog)
                        ' Each cell is read right after Enter, before OK saves anything.
                        lCells.Add(EditCell(iDialog, "ZKEYDATE", "20270101").SubItems(1).Text)
                        lCells.Add(EditCell(iDialog, "ZPERIOD", "202701 - 202703").SubItems(1).Text)
                        ' The check box makes the rebuilt screen show personalized variables, so
                        ' iCheck's Check reaches both edited rows.
                        iDialog.chkShowInVarScreen.Checked = True
                        iDialog.cmdOk.PerformClick()
                    End Sub, Sub(iScreen) iScreen.cmdCheck.PerformClick(), lVariables)
        Assert.Equal(New String() {"20270101", "202701 - 202703"}, lCells)
        Assert.Equal("I EQ 20270101", Values(lVariables, "ZKEYDATE"))
        ' The interval text is saved as one EQ value holding the whole "202701 - 202703", not as a
        ' BT range.
        Assert.Equal("I EQ 202701 - 202703", Values(lVariables, "ZPERIOD"))
        Assert.Equal(BExVariable.VariablePersonalization.Personalized, Variable(lVariables, "ZPERIOD").Personalized)
    End Sub

    ''' <summary>
    ''' With a value in every variable, personalizing them all keeps every value, texts and
    ''' formulas, dates and hierarchies included, and the screen answers OK by itself.
    ''' </summary>
    <Fact>
    Public Sub PersonalizingEveryVariableKeepsEveryValueAndAnswersOk()
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        Dim lResult As DialogResult = ShowScreen(lVariables, Sub(iScreen)
                                                                 ' ZCUSTOMER gets a value by typing and ZCCHIER by
                                                                 ' picking the CC_STANDARD entry, so every variable
                                                                 ' has a value before the moves.
                                                                 Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZCUSTOMER"), "C100")
                                                                 Pick(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZCCHIER"), "CC_STANDARD")
                                                                 Answer(Of BExVarPersonalize)(Sub(iDialog)
                                                                                                  ' The first item is moved until the list is empty,
                                                                                                  ' which works for any number of items, none
                                                                                                  ' included.
                                                                                                  Do While iDialog.ltvAvailableVariables.Items.Count > 0
                                                                                                      iDialog.ltvAvailableVariables.Items(0).Selected = True
                                                                                                      iDialog.cmdMoveRight.PerformClick()
                                                                                                  Loop
                                                                                                  iDialog.cmdOk.PerformClick()
                                                                                              End Sub)
                                                                 ' No Cancel follows; the screen must close with OK
                                                                 ' by itself, or Show's watchdog closes it after 10
                                                                 ' seconds and Show throws.
                                                                 iScreen.cmdPersonalize.PerformClick()
                                                             End Sub)
        Assert.Equal(DialogResult.OK, lResult)
        Assert.True(lVariables.Submitted)
        Dim lValues As New List(Of String)
        For Each lVariable As BExVariable In lVariables
            Assert.Equal(BExVariable.VariablePersonalization.Personalized, lVariable.Personalized)
            lValues.Add(lVariable.Name & " " & Values(lVariables, lVariable.Name))
        Next
        ' Values joins sign, operator, low and high with spaces and trims the result, so when the
        ' sign, operator and high are empty, as here for ZRATE and ZREPORT, only the bare value is
        ' left, as in "1.5".
        Assert.Equal(New String() {"ZRATE 1.5", "ZCUSTOMER I EQ C100", "ZDIVISION I EQ D1", "ZMATERIAL I BT M01 M03", "ZPLANT I EQ P100", _
                                   "ZSALESORG I EQ 1000", "ZCCHIER I EQ CC_STANDARD", "ZCCNODE I EQ CC_SALES", "ZKEYDATE I EQ 20261215", "ZREPORT Plan"}, lValues)
    End Sub

    <Fact>
    Public Sub AllVariablesPersonalizedAnswersOkUnseen()
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        For Each lVariable As BExVariable In lVariables
            ' Every variable is personalized before the screen opens, so it has no row to show.
            lVariable.Personalized = BExVariable.VariablePersonalization.Personalized
        Next
        ' No answer is registered, so Show returns only if the screen closes itself; otherwise the
        ' watchdog closes it and Show throws.
        Assert.Equal(DialogResult.OK, Show(New BExVarScreen(lVariables)))
        Assert.True(lVariables.Submitted)
    End Sub

End Class
