Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.analyzer.variablescreen
Imports com.sap.bi.et.selector.BExSelectorDialog

''' <summary>
''' The screen's dropdowns: value help, typed entries, the key/text display.
''' </summary>
Public Class SelectorTests

    ''' <summary>
    ''' Runs iAction on the example's screen, then presses OK; returns the container.
    ''' </summary>
    Private Function OkAfter(ByVal iAction As Action(Of BExVarScreen)) As BExVariables
        ' Each call takes a new container from the example program, so tests do not share variable
        ' values. It is returned only after the screen has closed, so the assertions read what OK
        ' wrote back.
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        ' The OK click runs inside the same callback, right after iAction. The assertion requires
        ' the screen to end with DialogResult.OK, so an action that closes or cancels the screen
        ' itself makes the test fail here.
        Assert.Equal(DialogResult.OK, ShowScreen(lVariables, Sub(iScreen)
                                                                 iAction(iScreen)
                                                                 iScreen.cmdOk.PerformClick()
                                                             End Sub))
        Return lVariables
    End Function

    <Fact>
    Public Sub PickingFromTheValueHelpWritesTheValueOnOk()
        ' The entries are collected before anything is picked and in display order, so the
        ' assertion checks both the content and the ordering Germany, France, Spain.
        Dim lListed As New List(Of String)
        Dim lVariables As BExVariables = OkAfter(Sub(iScreen)
                                                     For Each lItem As Object In OpenList(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG")).Items
                                                         lListed.Add(lItem.ToString())
                                                     Next
                                                     ' Picking by the text "France" must store that
                                                     ' entry's key, not its text: the variable afterwards
                                                     ' reads "I EQ 2000".
                                                     Pick(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "France")
                                                 End Sub)
        Assert.Equal(New String() {"Germany", "France", "Spain"}, lListed)
        Assert.Equal("I EQ 2000", Values(lVariables, "ZSALESORG"))
    End Sub

    ''' <summary>
    ''' Typed values and ranges reach the variable as far as it takes them: Single the first
    ''' value, Range the first range, MultiInclude values only, Multiple all.
    ''' </summary>
    <Fact>
    Public Sub TypedValuesAndRangesReachTheVariableAsFarAsItTakesThem()
        ' Captured inside the callback, because the row's display can only be read while the
        ' screen is open.
        Dim lShown As String = Nothing
        Dim lVariables As BExVariables = OkAfter(Sub(iScreen)
                                                     ' One value and one range, separated by a semicolon;
                                                     ' both are kept, as "I EQ C100|I BT C100 C200".
                                                     Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZCUSTOMER"), "C100;C100 - C200")
                                                     ' A text, not a key, is typed here, and it resolves
                                                     ' to the key CC_ADMIN.
                                                     Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZCCNODE"), "Administration")
                                                     ' Of the two typed values, only the first, 3000, is
                                                     ' written, and the box is then read back showing
                                                     ' "Spain".
                                                     Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "3000;1000")
                                                     lShown = Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"))
                                                     ' A value, then two ranges; the result "I BT M01
                                                     ' M02" keeps only the first range and drops the
                                                     ' value before it and the range after it.
                                                     Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZMATERIAL"), "M02;M01 - M02;M01 - M03")
                                                     ' A range, then two values; only the values P200 and
                                                     ' P100 are kept, in typed order, and the range is
                                                     ' dropped.
                                                     Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZPLANT"), "P100 - P200;P200;P100")
                                                 End Sub)
        Assert.Equal("I EQ C100|I BT C100 C200", Values(lVariables, "ZCUSTOMER"))
        Assert.Equal("I EQ CC_ADMIN", Values(lVariables, "ZCCNODE"))
        Assert.Equal("I EQ 3000", Values(lVariables, "ZSALESORG"))
        Assert.Equal("Spain", lShown)
        Assert.Equal("I BT M01 M02", Values(lVariables, "ZMATERIAL"))
        Assert.Equal("I EQ P200|I EQ P100", Values(lVariables, "ZPLANT"))
    End Sub

    ''' <summary>
    ''' Entering the box reports the selection it holds, so a typed change to a chosen variant
    ''' enables Save variant, which keeps it.
    ''' </summary>
    <Fact>
    Public Sub ATypedChangeToAVariantEnablesSaveVariant()
        Dim lEnabled As Boolean
        Dim lShown As String = Nothing
        OkAfter(Sub(iScreen)
                    ' Choosing the variant first sets the values that the typed 3000 is compared
                    ' against, so the typing counts as a change.
                    Choose(iScreen.cmbVariantList, "Quarter 1")
                    Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "3000")
                    ' Captured before the click, since the click saves the variant.
                    lEnabled = iScreen.cmdSaveVariant.Enabled
                    iScreen.cmdSaveVariant.PerformClick()
                    ' Clearing the variant and typing 1000 puts a different value on the screen.
                    ' Reloading "Quarter 1" below can therefore show Spain only if the save kept
                    ' 3000.
                    Choose(iScreen.cmbVariantList, "")
                    Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "1000")
                    Choose(iScreen.cmbVariantList, "Quarter 1")
                    lShown = Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"))
                End Sub)
        Assert.True(lEnabled)
        Assert.Equal("Spain", lShown)
    End Sub

    ''' <summary>
    ''' An entry is a key, a shown "[key] text" or "text [key]", or a text; texts come from the
    ''' master data; a dropdown that is not editable keeps its selection.
    ''' </summary>
    <Fact>
    Public Sub TypedEntriesAreReadAsKeysShownFormsOrTexts()
        Dim lShown As String = Nothing
        Dim lVariables As BExVariables = OkAfter(Sub(iScreen)
                                                     Dim lCustomer As SelUICtrlDDBox = Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZCUSTOMER")
                                                     ' Three forms in one entry: "[key] text", "text
                                                     ' [key]" with spaces around it, and a lower-case
                                                     ' text. All three resolve to keys, the last one to
                                                     ' C200, so text lookup ignores case and surrounding
                                                     ' spaces.
                                                     Type(lCustomer, "[C100] Miller Ltd.; Baker Inc. [C200];baker inc.")
                                                     ' Read back, each entry is shown as its master-data
                                                     ' text, joined by semicolons without spaces: "Miller
                                                     ' Ltd.;Baker Inc.;Baker Inc.".
                                                     lShown = Shown(lCustomer)
                                                     ' ZKEYDATE's dropdown is not editable, so the typed
                                                     ' date is ignored and the variable keeps I EQ
                                                     ' 20261215.
                                                     Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZKEYDATE"), "20270101")
                                                 End Sub)
        Assert.Equal("I EQ C100|I EQ C200|I EQ C200", Values(lVariables, "ZCUSTOMER"))
        Assert.Equal("Miller Ltd.;Baker Inc.;Baker Inc.", lShown)
        Assert.Equal("I EQ 20261215", Values(lVariables, "ZKEYDATE"))
    End Sub

    <Fact>
    Public Sub TheKeyTextSwitchChangesEveryDropdown()
        Dim lShown As New List(Of String)
        OkAfter(Sub(iScreen)
                    ' Menu items are addressed by index. From the assertion, item 3 shows "[key]
                    ' text", item 1 shows the key only, and item 2 shows "text [key]".
                    iScreen.BExTechTextDisplay1.tblTechButton.DropDownMenu.MenuItems(3).PerformClick()
                    lShown.Add(Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG")))
                    ' A range shows each bound in the current mode, joined by " - ", as in "[M01]
                    ' Bolts - [M03] Screws".
                    lShown.Add(Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZMATERIAL")))
                    iScreen.BExTechTextDisplay1.tblTechButton.DropDownMenu.MenuItems(1).PerformClick()
                    lShown.Add(Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG")))
                    iScreen.BExTechTextDisplay1.tblTechButton.DropDownMenu.MenuItems(2).PerformClick()
                    ' ZCCNODE is read only after the last switch, which shows that the setting
                    ' reaches every dropdown and not just the one read before.
                    lShown.Add(Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZCCNODE")))
                End Sub)
        Assert.Equal(New String() {"[1000] Germany", "[M01] Bolts - [M03] Screws", "1000", "Sales [CC_SALES]"}, lShown)
    End Sub

    <Fact>
    Public Sub TheValueHelpListsAtMost100Values()
        Dim lCount As Integer
        OkAfter(Sub(iScreen)
                    For lIdx As Integer = 1 To 150
                        ' Adds 150 master-data entries, K001 to K150; the format "000" pads each
                        ' index to three digits. AddMasterData is called through the class name,
                        ' so it is a Shared member and these rows are not tied to this container.
                        BExVariables.AddMasterData("0CUSTOMER", "K" & lIdx.ToString("000"), "Customer " & lIdx)
                    Next
                    ' The list is opened after the additions, and its count stays at 100 even
                    ' though at least 150 customers exist.
                    lCount = OpenList(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZCUSTOMER")).Items.Count
                End Sub)
        Assert.Equal(100, lCount)
    End Sub

    ''' <summary>
    ''' The menu sets the mode; the button face steps Text, Key [Text], Text [Key], Key, Text.
    ''' </summary>
    <Fact>
    Public Sub TheKeyTextControlRaisesEveryModeFromMenuAndFace()
        ' Built on its own, outside any screen, so only this control's events are recorded.
        Dim lControl As New BExTechTextDisplay
        Dim lModes As New List(Of String)
        ' Each mode is recorded by name as it is raised, so the list shows both the modes and
        ' their order.
        AddHandler lControl.DisplayModeChanged, Sub(iMode) lModes.Add(iMode.ToString())
        lControl.tblTechButton.DropDownMenu.MenuItems(1).PerformClick()
        For lIdx As Integer = 1 To 4
            ' Raises the toolbar's OnButtonClick with the key/text button as argument, standing
            ' for a click on the button face. Starting from Key, four clicks step through Text,
            ' KeyText, TextKey and back to Key.
            Raise(lControl.tlbTechName, "OnButtonClick", New ToolBarButtonClickEventArgs(lControl.tblTechButton))
        Next
        Assert.Equal(New String() {"Key", "Text", "KeyText", "TextKey", "Key"}, lModes)
    End Sub

End Class
