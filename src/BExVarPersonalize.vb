' A dialog for choosing which query variables are personalized and which values each one keeps.
' Variables start in two lists: non-personalized ones on the left, tagged with the selections
' passed in from the variable screen, and personalized ones on the right, tagged with selections
' built from their current values. Every list item's Tag holds a VariableSelections pair, so
' moving an item between lists carries its selections with it. Values are changed either through
' the selector dialog or, for Date and Interval variables, by typing into the txtValue box placed
' over the cell. Nothing is written to the container until OK, which personalizes the right-hand
' list, removes personalization from variables moved back to the left, and hands the resulting
' container to the variable screen.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.selector.api
Imports com.sap.bi.et.selector.BExSelectorDialog
Imports com.sap.bi.et.Communication

Public NotInheritable Class BExVarPersonalize
    Inherits Form

    ''' <summary>
    ''' Variable container that is read on load and written on OK; it is replaced by the container
    ''' that PersonalizeVariable and DeletePersonalizeVariable return.
    ''' </summary>
    Private pVariables As BExVariables
    Private pTechnicalNames As Boolean
    ''' <summary>
    ''' Keyed by BExVariable; each value is a VariableSelections holding that variable's selections
    ''' from the variable screen, used as the Tag of items in the available list.
    ''' </summary>
    Private pSelections As Hashtable
    Private pVarScreen As BExVarScreen
    ''' <summary>
    ''' Chooses how SetDisplayStyles builds the first column; it changes only through the
    ''' DisplayModeChanged event.
    ''' </summary>
    Private pDisplayMode As BExTechTextDisplay.DisplayMode
    ''' <summary>
    ''' Item under the cursor at the last MouseDown; DoubleClick and CommitValue both work on it, so
    ''' it must stay the same item from the click until the edit is committed.
    ''' </summary>
    Private pSelectedItem As ListViewItem
    ''' <summary>
    ''' X of the last MouseDown in list coordinates, used by DoubleClick to find the clicked column.
    ''' </summary>
    Private pX As Integer
    Private pY As Integer
    ''' <summary>
    ''' Column index found by DoubleClick; CommitValue writes the edited text into this sub-item.
    ''' </summary>
    Private pSubItemSelected As Integer
    Private pSubItemText As String
    ''' <summary>
    ''' Form width recorded at the end of Init; ResizeControls scales the panels by its ratio to the
    ''' current width.
    ''' </summary>
    Private pWidth As Integer

    ''' <summary>
    ''' Builds the form without a container, so Init is not run and the Load handler finds
    ''' pVariables empty and fills nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Sub New(ByVal iVariableContainer As BExVariables, ByVal iVarSelections As Hashtable, ByVal iVarScreen As BExVarScreen)
        'This call is required by the Windows Form Designer.
        MyBase.New()
        InitializeComponent()
        pVariables = iVariableContainer
        pSelections = iVarSelections
        pTechnicalNames = True
        pVarScreen = iVarScreen
        ' Init reads pVariables.Application and sets control texts, so it has to run after
        ' InitializeComponent and after pVariables is assigned.
        Init()
    End Sub

    ''' <summary>
    ''' Fills both lists on first display: each variable goes into exactly one list, chosen by its
    ''' Personalized state, with its description in column 0 and its value text in column 1.
    ''' </summary>
    Private Sub BExVarPersonalize_Load(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles MyBase.Load

        Dim lVariable As BExVariable
        Dim lItem As ListViewItem

        If Not pVariables Is Nothing Then
            For Each lVariable In pVariables
                If lVariable.Personalized = BExVariable.VariablePersonalization.NonPersonalized Then
                    lItem = New ListViewItem(New String() {lVariable.Text, GetSelectedValues(lVariable)})
                    ' The Tag comes straight from the screen's selections, so a variable with no
                    ' entry gets Nothing here.
                    lItem.Tag = pSelections(lVariable)
                    ltvAvailableVariables.Items.AddRange(New ListViewItem() {lItem})
                Else
                    lItem = New ListViewItem(New String() {lVariable.Text, GetValues(lVariable)})
                    ' Personalized variables have no screen selections, so their Tag is built from
                    ' the values the variable already holds.
                    lItem.Tag = SetNewTag(lVariable)
                    ltvPersonalizedVariables.Items.AddRange(New ListViewItem() {lItem})
                End If
            Next

            ' Rewrites column 0 of every item according to pDisplayMode, replacing the plain Text
            ' set just above.
            SetTechnicalNames()

        End If

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click

        Try
            ' Opens the documentation address with the shell's default handler; any failure is
            ' only traced and the dialog stays open.
            System.Diagnostics.Process.Start(BExURLServices.GetDocuUrl(BExURLServices.BExTopic.BExHelp, String.Empty, Nothing))
        Catch exc As Exception
            System.Diagnostics.Trace.WriteLine("Failed in invoking the help")
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the selector for the first selected personalized variable and, if the user returns
    ''' values, replaces its Tag and value cell with them.
    ''' </summary>
    Private Sub cmdModifySelections_Click(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles cmdModifySelections.Click

        Dim lVariable As BExVariable
        Dim lSelections As ISelFullSelectedValues
        Dim lVariableSelections As VariableSelections
        Dim lSelectedValue As ISelFullSelectedValue
        Dim lNewText As String = ""

        If ltvPersonalizedVariables.SelectedItems.Count > 0 Then
            lVariable = CType(ltvPersonalizedVariables.SelectedItems(0).Tag, VariableSelections).Variable
            ' Date and Interval variables are skipped here because they are edited inline through
            ' the double-click editor instead.
            If Not lVariable.VarType = BExVariable.VariableType.[Date] And Not lVariable.VarType = BExVariable.VariableType.[Interval] Then
                lSelections = InvokeSelector(lVariable)
                ' InvokeSelector gives Nothing on cancel, on an empty choice or on connection
                ' loss, and in each case the item is left unchanged.
                If Not lSelections Is Nothing Then
                    lVariableSelections = New VariableSelections
                    lVariableSelections.Variable = lVariable
                    lVariableSelections.Selections = lSelections
                    ' A new VariableSelections is stored, rather than changing the old one,
                    ' because the structure read from a Tag is only a copy.
                    ltvPersonalizedVariables.SelectedItems(0).Tag = lVariableSelections
                    For Each lSelectedValue In lSelections
                        ' "BT" marks a range, shown as "low - high"; any other operator shows the
                        ' low text, or the low key when there is no text.
                        If lSelectedValue.ValueOperator = "BT" Then
                            lNewText = lNewText & ";" & lSelectedValue.ValueLowText & " - " & lSelectedValue.ValueHighText
                        Else
                            If lSelectedValue.ValueLowText Is Nothing OrElse lSelectedValue.ValueLowText = "" Then
                                lNewText = lNewText & ";" & CStr(lSelectedValue.ValueLowInt)
                            Else
                                lNewText = lNewText & ";" & lSelectedValue.ValueLowText
                            End If
                        End If
                    Next
                    ' Every entry is prefixed with ";", so the first character is dropped; for
                    ' example a value A and a range B to C give ";A;B - C" and the cell shows "A;B
                    ' - C". With no entries the old cell text stays.
                    If lNewText.Length > 1 Then ltvPersonalizedVariables.SelectedItems(0).SubItems(1).Text = lNewText.Substring(1)
                End If
            End If
        End If


    End Sub

    Private Sub cmdMoveLeft_Click(ByVal iSender As Object, ByVal iEventargs As EventArgs) Handles cmdMoveLeft.Click
        MoveLeft()
    End Sub

    Private Sub cmdMoveRight_Click(ByVal iSender As Object, ByVal iEventargs As EventArgs) Handles cmdMoveRight.Click
        MoveRight()
    End Sub

    ''' <summary>
    ''' Saves in a fixed order: first the values and personalization of every right-hand item, then
    ''' the restored values and removed personalization of every previously personalized variable
    ''' now on the left, then the container is handed to the variable screen.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles cmdOk.Click

        Dim lItem As ListViewItem
        Dim lVariable As BExVariable
        Dim lSelections As ISelFullSelectedValues
        Dim lSelectedValue As ISelFullSelectedValue
        Dim lVariableValue As BExValues.VariableValue
        Dim lVarNames As New ArrayList

        ' The check box setting is stored on the application properties before anything is sent,
        ' so it is kept even if the later personalization aborts.
        pVariables.Application.Properties.ShowPersVariables = chkShowInVarScreen.Checked

        For Each lItem In ltvPersonalizedVariables.Items
            ' Items whose value cell is blank are not saved, even if they were moved into the
            ' personalized list.
            If Not Trim(lItem.SubItems(1).Text) = "" Then
                lVariable = CType(lItem.Tag, VariableSelections).Variable
                lSelections = CType(lItem.Tag, VariableSelections).Selections
                If Not lSelections Is Nothing AndAlso lSelections.Count > 0 Then
                    ' The variable's values are cleared and rebuilt from its selections, so the
                    ' saved values are exactly the selections in the Tag.
                    lVariable.VariableValues.RemoveAll()
                    For Each lSelectedValue In lSelections
                        lVariableValue = Nothing
                        lVariableValue.HighInt = lSelectedValue.ValueHighIntNC
                        lVariableValue.LowInt = lSelectedValue.ValueLowIntNC
                        lVariableValue.VarLowText = lSelectedValue.ValueLowText
                        lVariableValue.VarHighText = lSelectedValue.ValueHighText
                        lVariableValue.Operator = lSelectedValue.ValueOperator
                        ' For these two parameter kinds the key fields keep the internal values
                        ' and only the ext fields receive the external values; for every other
                        ' kind the external values overwrite the keys as well.
                        If lVariable.ParameterSelection = BExVariable.VariableParameterSelection.NoExtPossible Or lVariable.ParameterSelection = BExVariable.VariableParameterSelection.ParametersPossible Then
                            lVariableValue.VarHighExt = lSelectedValue.ValueHighExtNC
                            lVariableValue.VarLowExt = lSelectedValue.ValueLowExtNC
                        Else
                            lVariableValue.HighInt = lSelectedValue.ValueHighExtNC
                            lVariableValue.LowInt = lSelectedValue.ValueLowExtNC
                            lVariableValue.VarHighExt = lSelectedValue.ValueHighExtNC
                            lVariableValue.VarLowExt = lSelectedValue.ValueLowExtNC
                        End If
                        lVariableValue.Sign = lSelectedValue.ValueSign
                        lVariableValue.VarID = lVariable.Name
                        lVariableValue.VarHandle = lVariable.Handle
                        ' A hierarchy value carries the node's InfoObject name in HighInt, the
                        ' same field InvokeSelector reads back into NodeIObjName.
                        If lVariable.VarType = BExVariable.VariableType.Hierarchy Then lVariableValue.HighInt = lSelectedValue.NodeIObjName
                        ' For Date and Interval variables the key comes from the low text, which
                        ' is where CommitValue puts the typed text; typing 12 saves LowInt as
                        ' "12".
                        If lVariable.VarType = BExVariable.VariableType.[Date] Or lVariable.VarType = BExVariable.VariableType.[Interval] Then lVariableValue.LowInt = lSelectedValue.ValueLowText
                        lVariable.VariableValues.AddValue(lVariableValue)
                        ' The name is added once per value, so a variable with three values
                        ' appears three times in the list passed to PersonalizeVariable.
                        lVarNames.Add(lVariable.Name)
                    Next
                End If
            End If
        Next

        If lVarNames.Count > 0 Then
            Try
                ' Every collected name is personalized in one call, and the returned container
                ' replaces pVariables for the steps below.
                pVariables = pVariables.PersonalizeVariable(lVarNames)
            Catch lBExConnectionLostException As BExApplication.BExConnectionLostException
                ' On connection loss, the exception is kept in Tag for the caller to inspect, and
                ' the dialog ends with Abort before any delete is sent.
                Me.DialogResult = DialogResult.Abort
                Me.Tag = lBExConnectionLostException
                Exit Sub
            End Try
        End If

        ' Left-hand items that are still marked personalized were moved back by the user; their
        ' values are restored from the Tag and their personalization is removed one by one.
        For Each lItem In ltvAvailableVariables.Items
            If Not Trim(lItem.SubItems(1).Text) = "" Then
                lVariable = CType(lItem.Tag, VariableSelections).Variable
                lSelections = CType(lItem.Tag, VariableSelections).Selections
                ' Variables that were never personalized are skipped, so moving an item right and
                ' back left sends nothing.
                If Not lVariable.Personalized = BExVariable.VariablePersonalization.NonPersonalized Then
                    If Not lSelections Is Nothing AndAlso lSelections.Count > 0 Then
                        lVariable.VariableValues.RemoveAll()
                        For Each lSelectedValue In lSelections
                            lVariableValue = Nothing
                            lVariableValue.HighInt = lSelectedValue.ValueHighIntNC
                            lVariableValue.LowInt = lSelectedValue.ValueLowIntNC
                            lVariableValue.VarLowText = lSelectedValue.ValueLowText
                            lVariableValue.Operator = lSelectedValue.ValueOperator
                            If lVariable.ParameterSelection = BExVariable.VariableParameterSelection.NoExtPossible Or lVariable.ParameterSelection = BExVariable.VariableParameterSelection.ParametersPossible Then
                                lVariableValue.VarHighExt = lSelectedValue.ValueHighExtNC
                                lVariableValue.VarLowExt = lSelectedValue.ValueLowExtNC
                            Else
                                lVariableValue.HighInt = lSelectedValue.ValueHighExtNC
                                lVariableValue.LowInt = lSelectedValue.ValueLowExtNC
                                lVariableValue.VarHighExt = lSelectedValue.ValueHighExtNC
                                lVariableValue.VarLowExt = lSelectedValue.ValueLowExtNC
                            End If
                            lVariableValue.Sign = lSelectedValue.ValueSign
                            lVariableValue.VarID = lVariable.Name
                            lVariableValue.VarHandle = lVariable.Handle
                            If lVariable.VarType = BExVariable.VariableType.Hierarchy Then lVariableValue.HighInt = lSelectedValue.NodeIObjName
                            If lVariable.VarType = BExVariable.VariableType.[Date] Or lVariable.VarType = BExVariable.VariableType.[Interval] Then lVariableValue.LowInt = lSelectedValue.ValueLowText
                            lVariable.VariableValues.AddValue(lVariableValue)
                        Next
                    End If
                    ' The container returned by each delete replaces pVariables, so the next
                    ' delete and the final hand-over use the latest one.
                    If Not lVariable Is Nothing Then pVariables = pVariables.DeletePersonalizeVariable(lVariable.Name)
                End If
            End If
        Next

        ' The variable screen receives the container from the last personalize or delete call, or
        ' the original one if nothing was sent.
        pVarScreen.VariableContainer = pVariables

        ' OK is reported only after every save step has run; a connection loss above leaves the
        ' dialog with Abort instead.
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub cmdTechnicalNames_Click(ByVal sender As Object, ByVal e As EventArgs)
        SetTechnicalNames()
    End Sub


    ''' <summary>
    ''' Builds the value text for an available-list item from the screen's selections, joining
    ''' entries with ";". A missing Hashtable entry casts to an empty VariableSelections, so the
    ''' check below fails and the function returns Nothing.
    ''' </summary>
    Private Function GetSelectedValues(ByVal iVariable As BExVariable) As String

        Dim lSelectedValue As ISelFullSelectedValue
        Dim lNewText As String = ""
        Dim lSelections As ISelFullSelectedValues

        ' Looks up the selections by the variable object itself, so the key must be the same
        ' instance the variable screen stored.
        lSelections = CType(pSelections(iVariable), VariableSelections).Selections
        If Not lSelections Is Nothing AndAlso lSelections.Count > 0 Then
            For Each lSelectedValue In lSelections
                If lSelectedValue.ValueOperator = "BT" Then
                    ' A range without both texts falls back to its keys: external keys for the two
                    ' ext-capable parameter kinds, internal keys otherwise. For example low key 10
                    ' and high key 20 give "10 - 20".
                    If lSelectedValue.ValueLowText = "" Or lSelectedValue.ValueHighText = "" Then
                        If iVariable.ParameterSelection = BExVariable.VariableParameterSelection.NoExtPossible Or iVariable.ParameterSelection = BExVariable.VariableParameterSelection.ParametersPossible Then
                            lNewText = lNewText & ";" & lSelectedValue.ValueLowExtNC & " - " & lSelectedValue.ValueHighExtNC
                        Else
                            lNewText = lNewText & ";" & lSelectedValue.ValueLowInt & " - " & lSelectedValue.ValueHighInt
                        End If
                    Else
                        lNewText = lNewText & ";" & lSelectedValue.ValueLowText & " - " & lSelectedValue.ValueHighText
                    End If
                Else
                    If lSelectedValue.ValueLowText = "" Then
                        lNewText = lNewText & ";" & CStr(lSelectedValue.ValueLowInt)
                    Else
                        lNewText = lNewText & ";" & lSelectedValue.ValueLowText
                    End If
                End If
            Next
            ' The leading ";" is removed; a single value A gives ";A" and returns "A".
            If lNewText.Length > 1 Then
                Return lNewText.Substring(1)
            Else
                Return ""
            End If
        End If

    End Function

    ''' <summary>
    ''' Single values are joined with "," here, ranges with ";" as in the other display builders.
    ''' For example, A and B give ",A,B", which displays as "A,B".
    ''' </summary>
    Private Function GetValues(ByVal iVariable As BExVariable) As String

        Dim lValue As BExValue
        Dim lNewText As String = ""

        For Each lValue In iVariable.VariableValues
            If lValue.GetValue.[Operator] = "BT" Then
                lNewText = lNewText & ";" & lValue.GetValue.VarLowText & " - " & lValue.GetValue.VarHighText
            Else
                If lValue.GetValue.VarLowText Is Nothing OrElse lValue.GetValue.VarLowText = "" Then
                    lNewText = lNewText & "," & CStr(lValue.GetValue.LowInt)
                Else
                    lNewText = lNewText & "," & lValue.GetValue.VarLowText
                End If
            End If
        Next
        ' A result of one character is only a leading separator left by a single empty value, so
        ' it returns "" instead.
        If lNewText.Length > 1 Then
            Return lNewText.Substring(1)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Sets every caption from the text table, disables Modify until a suitable variable is
    ''' selected, and loads the check box state from the application properties.
    ''' </summary>
    Private Sub Init()

        lblAvailableVariables.Text = BExVariableTexts.AvailableVariables
        lblPersonalizedVariables.Text = BExVariableTexts.PersonalizedVariables
        cmdOk.Text = BExVariableTexts.Ok
        cmdCancel.Text = BExVariableTexts.Cancel
        cmdHelp.Text = BExVariableTexts.Help
        lblPersonalize.Text = BExVariableTexts.YouCanPersonalizeSingleVariablesWithASpecificSelection & ". " & BExVariableTexts.PersonalizedVariablesDoNotAppearOnAnyVariableScreensAnymore & ". "
        cmdModifySelections.Text = BExVariableTexts.ModifySelections
        Me.Text = BExVariableTexts.PersonalizeVariables
        clhAvailSelections.Text = BExVariableTexts.Selections
        clhAvailVarDesc.Text = BExVariableTexts.Description
        clhPersSelections.Text = BExVariableTexts.Selections
        clhPersVarDesc.Text = BExVariableTexts.Description
        cmdModifySelections.Enabled = False
        chkShowInVarScreen.Text = BExVariableTexts.ShowPersonalizedVariablesInVariableScreen
        ' pVariables must already be set here, which only the container constructor guarantees.
        chkShowInVarScreen.Checked = pVariables.Application.Properties.ShowPersVariables

        Me.SetToolTip()
        ' Taken after all captions are set, so it is the reference width that ResizeControls
        ' compares against.
        pWidth = Me.Width

        ' Arrow pictures come from fixed slots of the shared image list; the right arrow uses slot
        ' 20 and the left arrow slot 19.
        pcbMoveRight.Image = BExSharedImageList.SmallImageList.Images(20)
        pcbMoveLeft.Image = BExSharedImageList.SmallImageList.Images(19)

    End Sub

    ''' <summary>
    ''' Configures a selector context for the variable's type and parameter kind, pre-fills it with
    ''' the variable's current values, shows the selector and returns its selections. It returns
    ''' Nothing when the user cancels, chooses nothing, or the connection is lost; in the last case
    ''' the form's DialogResult becomes Abort and the exception is kept in Tag.
    ''' </summary>
    Private Function InvokeSelector(ByVal iVariable As BExVariable) As ISelFullSelectedValues

        Dim lSelectedValues As ISelFullSelectedValues = New SelSelectedValues("dummy")
        Dim lSelectedValue As ISelFullSelectedValue
        Dim lContext As SelContext
        Dim lValue As BExValue
        Dim lBExSelUIDialog As SelUIDialog

        Try
            lContext = SELContextFactory.GetDefaultContext(SELTCaller.BExSelectorVariableScreen, iVariable.ObjectName, "")

            ' For characteristics the parameter kind picks the multiplicities: Single allows one
            ' value and no ranges, NoExtPossible one range and no single values,
            ' ParametersPossible many values and ranges with exclusion, and
            ' NoExtAndNoExcludePossible and all others many values without ranges.
            If iVariable.VarType = BExVariable.VariableType.Characteristic Then
                Select Case iVariable.ParameterSelection
                    Case BExVariable.VariableParameterSelection.Single 'no ext - no
                        lContext.SelectorType = SELTSelectorType.Attribute
                        lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.Single
                        lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.None
                        lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.None
                    Case BExVariable.VariableParameterSelection.NoExtPossible '  ext  - no
                        lContext.SelectorType = SELTSelectorType.NoMultiProperty
                        lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.None
                        lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.None
                        lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.Single
                    Case BExVariable.VariableParameterSelection.ParametersPossible 'ext yes
                        lContext.SelectorType = SELTSelectorType.NoMultiProperty
                        lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.Multiple
                        lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.None
                        lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.Multiple
                        CType(lContext.SelectionObject, ISelAttribute).AllowExcludeOption = True
                    Case BExVariable.VariableParameterSelection.NoExtAndNoExcludePossible ' ext - no - no
                        lContext.SelectorType = SELTSelectorType.NoMultiProperty
                        lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.Multiple
                        lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.None
                        lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.None
                        CType(lContext.SelectionObject, ISelAttribute).AllowExcludeOption = False
                    Case Else
                        lContext.SelectorType = SELTSelectorType.NoMultiProperty
                        lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.Multiple
                        lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.None
                        lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.None
                End Select
            ElseIf iVariable.VarType = BExVariable.VariableType.Hierarchy Then
                ' For hierarchies only two parameter kinds set the node multiplicity; with any
                ' other kind it stays as the default context set it.
                Select Case iVariable.ParameterSelection
                    Case BExVariable.VariableParameterSelection.NoExtAndNoExcludePossible '  hierarchy - no
                        lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.Multiple
                        lContext.SelectorType = SELTSelectorType.NoMultiProperty
                        CType(lContext.SelectionObject, ISelAttribute).AllowExcludeOption = False
                    Case BExVariable.VariableParameterSelection.Single ' hierarchy - yes
                        lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.Single
                End Select
                ' Hierarchy variables select nodes only, so single values and ranges are switched
                ' off whatever the parameter kind.
                lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.None
                lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.None
            ElseIf iVariable.VarType = BExVariable.VariableType.Formula Then
                ' Formula variables get a single value from a metadata value source, with
                ' favourites, history, restrictions and settings all turned off.
                lContext.SelectorType = SELTSelectorType.Attribute
                lContext.ValueSource = New SelHierMetaData
                lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.Single
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.None
                lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.None
                lContext.SelectionObject.AllowFavourites = False
                lContext.SelectionObject.AllowHistory = False
                lContext.SelectionObject.AllowRestrictions = False
                lContext.SelectionObject.AllowSettings = False
            End If

            'BEx selection needs the session handle to get all info (e.g. for still locked variables)
            lContext.SelectionObject.SessionHandle = iVariable.Handle
            lContext.SelectionObject.ReadMode = SELTReadMode.OnlyAuto
            'add the values
            lBExSelUIDialog = New SelUIDialog
            lBExSelUIDialog.SelectorContext = lContext
            CType(lBExSelUIDialog.SelectorContext.SelectionObject, ISelAttribute).MetaDataLoaded = False
            lBExSelUIDialog.Selections = New SelSelectedValues("dummy")
            ' Each current value becomes a pre-selected entry, marked as included, so the selector
            ' opens showing what the variable holds now.
            For Each lValue In iVariable.VariableValues
                lSelectedValue = lContext.Selections.CreateSelectedValue()
                lSelectedValue.LowFlag = SELTLowHighFlag.Included
                lSelectedValue.ValueHighInt = lValue.GetValue.HighInt
                lSelectedValue.ValueLowInt = lValue.GetValue.LowInt
                lSelectedValue.ValueHighIntNC = lValue.GetValue.HighInt
                lSelectedValue.ValueLowIntNC = lValue.GetValue.LowInt
                lSelectedValue.ValueLowText = lValue.GetValue.VarLowText
                lSelectedValue.ValueHighText = lValue.GetValue.VarHighText
                lSelectedValue.ValueHighExt = lValue.GetValue.VarHighExt
                lSelectedValue.ValueLowExt = lValue.GetValue.VarLowExt
                If iVariable.ParameterSelection = BExVariable.VariableParameterSelection.NoExtPossible Or iVariable.ParameterSelection = BExVariable.VariableParameterSelection.ParametersPossible Then
                    lSelectedValue.ValueHighExtNC = lValue.GetValue.VarHighExt
                    lSelectedValue.ValueLowExtNC = lValue.GetValue.VarLowExt
                Else
                    lSelectedValue.ValueHighExtNC = lValue.GetValue.VarHighExt
                    lSelectedValue.ValueLowExtNC = lValue.GetValue.VarLowExt
                End If
                ' Mirrors the OK handler, where the node name is stored in HighInt, so hierarchy
                ' values round-trip through the selector.
                If iVariable.VarType = BExVariable.VariableType.Hierarchy Then
                    lSelectedValue.NodeIObjName = lValue.GetValue.HighInt
                    lSelectedValue.HierNameFlag = SELTLowHighFlag.Included
                End If
                lSelectedValue.InfoObjectName = iVariable.ObjectName
                lSelectedValue.ValueSign = lValue.GetValue.Sign
                lSelectedValue.ValueOperator = lValue.GetValue.[Operator]
                ' Ranges need both bounds included; single values only set the low flag above.
                If lSelectedValue.ValueOperator.Equals("BT") Then
                    lSelectedValue.HighFlag = SELTLowHighFlag.Included
                End If
                lSelectedValues.Add(lSelectedValue)
            Next
            lBExSelUIDialog.Selections = lSelectedValues
            ' ShowSelector returning False falls through to the end of the function, which then
            ' returns Nothing.
            If lBExSelUIDialog.ShowSelector() Then
                If Not lBExSelUIDialog.Selections Is Nothing AndAlso lBExSelUIDialog.Selections.Count > 0 Then
                    Return lBExSelUIDialog.Selections
                Else
                    Return Nothing
                End If
            End If

        Catch exc As BExApplication.BExConnectionLostException
            ' Setting DialogResult closes the form when it was shown with ShowDialog, and the
            ' exception stays in Tag for the caller.
            Me.DialogResult = DialogResult.Abort
            Me.Tag = exc
        End Try

    End Function

    ''' <summary>
    ''' This is bound to the list's DoubleClick, and it relies on pSelectedItem and pX recorded by
    ''' the list's MouseDown.
    ''' </summary>
    Private Sub ltvPersonalizedVariables_DoubleClick(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles ltvPersonalizedVariables.DoubleClick

        ' Column bounds are accumulated from left to right: llb is the left edge and lub the right
        ' edge of the column being tested.
        Dim lX As Integer = pX
        Dim llb As Integer = 0
        Dim lub As Integer = ltvPersonalizedVariables.Columns(0).Width
        Dim lColumn As Integer
        Dim lVariable As BExVariable

        lVariable = CType(pSelectedItem.Tag, VariableSelections).Variable
        ' Only Date and Interval variables get the inline editor; other types use the selector
        ' through the Modify button.
        If lVariable.VarType = BExVariable.VariableType.[Date] Or lVariable.VarType = BExVariable.VariableType.Interval Then
            ' For example, with column widths 150 and 200 and a click at X 220, column 0 spans 0
            ' to 150 and fails, then column 1 spans 150 to 350 and matches, so pSubItemSelected
            ' becomes 1 and llb is 150.
            For lColumn = 0 To ltvPersonalizedVariables.Columns.Count - 1
                If lX > llb AndAlso lX < lub Then
                    pSubItemSelected = lColumn
                    pSubItemText = pSelectedItem.SubItems(pSubItemSelected).Text
                    Exit For
                End If
                llb = lub
                If lColumn + 1 < ltvPersonalizedVariables.Columns.Count Then lub = lub + ltvPersonalizedVariables.Columns(lColumn + 1).Width
            Next
            ' Column 0 holds the description and is never edited; if no column matched,
            ' pSubItemSelected keeps the value from the previous double-click.
            If Not pSubItemSelected = 0 Then
                ' The editor takes the column's width and the row's height so it covers exactly
                ' the clicked cell.
                txtValue.Size = New Size(ltvPersonalizedVariables.Columns(pSubItemSelected).Width, pSelectedItem.Bounds.Bottom - pSelectedItem.Bounds.Top)
                ' The editor is placed over the clicked cell, offset by the list's position in
                ' its panel, the panel's position on the form and the item's row.
                txtValue.Location = New Point(pnlRight.Location.X + ltvPersonalizedVariables.Location.X + llb, pnlRight.Location.Y + ltvPersonalizedVariables.Location.Y + pSelectedItem.Bounds.Y)
                txtValue.Show()
                txtValue.Text = pSubItemText
                txtValue.SelectAll()
                txtValue.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Records the item and point for DoubleClick, which receives no mouse coordinates itself.
    ''' </summary>
    Private Sub ltvPersonalizedVariables_MouseDown(ByVal iSender As Object, ByVal iEventArgs As System.Windows.Forms.MouseEventArgs) Handles ltvPersonalizedVariables.MouseDown
        pSelectedItem = ltvPersonalizedVariables.GetItemAt(iEventArgs.X, iEventArgs.Y)
        pX = iEventArgs.X
        pY = iEventArgs.Y
    End Sub

    ''' <summary>
    ''' Modify is enabled only when an item is selected and its variable is neither Date nor
    ''' Interval, matching the check in cmdModifySelections_Click.
    ''' </summary>
    Private Sub ltvPersonalizedVariables_SelectedIndexChanged(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles ltvPersonalizedVariables.SelectedIndexChanged
        Dim lVariable As BExVariable

        If ltvPersonalizedVariables.SelectedItems.Count > 0 Then
            lVariable = CType(ltvPersonalizedVariables.SelectedItems(0).Tag, VariableSelections).Variable
            If Not lVariable.VarType = BExVariable.VariableType.[Date] And Not lVariable.VarType = BExVariable.VariableType.[Interval] Then
                cmdModifySelections.Enabled = True
            Else
                cmdModifySelections.Enabled = False
            End If
        Else
            cmdModifySelections.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Moves only the first selected personalized item back to the available list; nothing is sent
    ''' until OK.
    ''' </summary>
    Private Sub MoveLeft()
        Dim lItem As ListViewItem

        If ltvPersonalizedVariables.SelectedItems.Count = 0 Then Exit Sub
        ' A new item is built from the two cell texts and the same Tag, so the selections and
        ' value text travel with it.
        lItem = New ListViewItem(New String() {ltvPersonalizedVariables.SelectedItems(0).SubItems(0).Text, ltvPersonalizedVariables.SelectedItems(0).SubItems(1).Text})
        lItem.Tag = ltvPersonalizedVariables.SelectedItems(0).Tag
        ltvAvailableVariables.Items.AddRange(New ListViewItem() {lItem})
        ltvPersonalizedVariables.SelectedItems(0).Remove()

    End Sub

    ''' <summary>
    ''' Moves only the first selected available item into the personalized list, keeping its texts
    ''' and Tag.
    ''' </summary>
    Private Sub MoveRight()
        Dim lItem As ListViewItem

        If ltvAvailableVariables.SelectedItems.Count = 0 Then Exit Sub
        lItem = New ListViewItem(New String() {ltvAvailableVariables.SelectedItems(0).SubItems(0).Text, ltvAvailableVariables.SelectedItems(0).SubItems(1).Text})
        lItem.Tag = ltvAvailableVariables.SelectedItems(0).Tag
        ltvPersonalizedVariables.Items.AddRange(New ListViewItem() {lItem})
        ltvAvailableVariables.SelectedItems(0).Remove()

    End Sub

    ''' <summary>
    ''' Only the left mouse button moves the item, so other buttons on the arrow picture do nothing.
    ''' </summary>
    Private Sub pcbMoveLeft_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pcbMoveLeft.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MoveLeft()
        End If
    End Sub

    Private Sub pcbMoveRight_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pcbMoveRight.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MoveRight()
        End If
    End Sub

    Private Sub pcbTechnicalNames_Click(ByVal sender As Object, ByVal e As EventArgs)
        SetTechnicalNames()
    End Sub

    ''' <summary>
    ''' Handles the display control's mode change, storing the mode before SetTechnicalNames uses it
    ''' to relabel both lists.
    ''' </summary>
    Private Sub SetDisplayMode(ByVal iMode As BExTechTextDisplay.DisplayMode) Handles BExTechTextDisplay1.DisplayModeChanged
        pDisplayMode = iMode
        SetTechnicalNames()
    End Sub

    ''' <summary>
    ''' Formats a description and key by pDisplayMode; for example with text Region and key ZREG,
    ''' KeyText gives "[ZREG] Region" and TextKey gives "Region [ZREG]".
    ''' </summary>
    Private Function SetDisplayStyles(ByVal iText As String, ByVal iKey As String) As String
        Select Case pDisplayMode
            Case BExTechTextDisplay.DisplayMode.Key
                Return iKey
            Case BExTechTextDisplay.DisplayMode.KeyText
                Return "[" & iKey & "] " & iText
            Case BExTechTextDisplay.DisplayMode.Text
                Return iText
            Case BExTechTextDisplay.DisplayMode.TextKey
                Return iText & " [" & iKey & "]"
        End Select
    End Function

    ''' <summary>
    ''' Converts the variable's current values into a selections collection so a personalized item's
    ''' Tag has the same shape as the screen's selections.
    ''' </summary>
    Private Function SetNewTag(ByVal iVariable As BExVariable) As VariableSelections

        Dim lSelectedValue As ISelFullSelectedValue
        Dim lSelections As ISelFullSelectedValues
        Dim lValue As BExValue
        Dim lVariableSelections As VariableSelections
        
        lSelections = New SelSelectedValues("dummy")
        ' Both the plain and the NC fields get the same keys, so the OK handler, which reads the
        ' NC fields, saves the values unchanged.
        For Each lValue In iVariable.VariableValues
            lSelectedValue = New SelSelectedValue
            lSelectedValue.ValueLowInt = lValue.GetValue.LowInt
            lSelectedValue.ValueHighInt = lValue.GetValue.HighInt
            lSelectedValue.ValueLowText = lValue.GetValue.VarLowText
            lSelectedValue.ValueHighText = lValue.GetValue.VarHighText
            lSelectedValue.ValueHighExtNC = lValue.GetValue.VarHighExt
            lSelectedValue.ValueHighIntNC = lValue.GetValue.HighInt
            lSelectedValue.ValueLowExtNC = lValue.GetValue.VarLowExt
            lSelectedValue.ValueLowIntNC = lValue.GetValue.LowInt
            lSelectedValue.ValueOperator = lValue.GetValue.[Operator]
            lSelectedValue.ValueSign = lValue.GetValue.Sign
            lSelections.Add(lSelectedValue)
        Next

        ' lVariableSelections is a structure, so its fields can be set without New.
        lVariableSelections.Variable = iVariable
        lVariableSelections.Selections = lSelections

        Return lVariableSelections

    End Function

    ''' <summary>
    ''' The third tooltip is attached to the form itself rather than to a button.
    ''' </summary>
    Private Sub SetToolTip()
        ttpPersonalizeVariables.SetToolTip(Me.cmdMoveLeft, BExVariableTexts.MovePersonalizedVariableToAvailableVariableCollection)
        ttpPersonalizeVariables.SetToolTip(Me.cmdMoveRight, BExVariableTexts.MoveSelectedVariableToPersonalizedVariableCollection)
        ttpPersonalizeVariables.SetToolTip(Me, BExVariableTexts.DisplayTechnicalNamesAndDescriptions)
    End Sub

    ''' <summary>
    ''' Relabels column 0 of both lists from each item's variable, using pDisplayMode, and then
    ''' refreshes the tooltips.
    ''' </summary>
    Private Sub SetTechnicalNames()
        Dim lVariable As BExVariable
        Dim lItem As ListViewItem

        pTechnicalNames = Not pTechnicalNames

        For Each lItem In ltvAvailableVariables.Items
            lVariable = CType(lItem.Tag, VariableSelections).Variable
            lItem.SubItems(0).Text = SetDisplayStyles(lVariable.Text, lVariable.Name)
        Next

        For Each lItem In ltvPersonalizedVariables.Items
            lVariable = CType(lItem.Tag, VariableSelections).Variable
            ' A Tag of Nothing casts to an empty VariableSelections whose Variable is Nothing, and
            ' such items keep their label.
            If Not lVariable Is Nothing Then lItem.SubItems(0).Text = SetDisplayStyles(lVariable.Text, lVariable.Name)
        Next

        SetToolTip()

    End Sub

    Private Sub txtValue_KeyPress(ByVal iSender As Object, ByVal iEventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtValue.KeyPress
        ' Keys.Enter and Keys.Escape have the same codes as the carriage-return and escape
        ' characters, 13 and 27, so they can be compared with KeyChar. Enter commits the edit;
        ' Escape hides the box without writing to the cell or Tag.
        If iEventArgs.KeyChar = Chr(Keys.Enter) Then
            CommitValue()
        End If
        If iEventArgs.KeyChar = Chr(Keys.Escape) Then
            txtValue.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box, for example by clicking elsewhere, commits the text just as Enter does.
    ''' </summary>
    Private Sub txtValue_LostFocus(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles txtValue.LostFocus
        CommitValue()
    End Sub

    ''' <summary>
    ''' Puts the edited text into the cell and, as value and text, into a new selection on the
    ''' item's Tag, which cmdOk_Click saves; the screen's selections stay as they are until then.
    ''' </summary>
    Private Sub CommitValue()
        Dim lVariableSelections As VariableSelections = CType(pSelectedItem.Tag, VariableSelections)
        Dim lSelectedValue As ISelFullSelectedValue = New SelSelectedValue

        ' Writes to the column DoubleClick found, on the item MouseDown recorded.
        pSelectedItem.SubItems(pSubItemSelected).Text = txtValue.Text
        lSelectedValue.ValueSign = "I"
        lSelectedValue.ValueOperator = "EQ"
        lSelectedValue.ValueLowInt = txtValue.Text
        lSelectedValue.ValueLowText = txtValue.Text
        ' The previous selections are replaced, so an inline-edited variable always holds exactly
        ' one include EQ value; typing 12 gives one entry with key and text "12".
        lVariableSelections.Selections = New SelSelectedValues("dummy")
        lVariableSelections.Selections.Add(lSelectedValue)
        ' VariableSelections is a structure, so the changed copy has to be stored back into the
        ' Tag for the change to be seen.
        pSelectedItem.Tag = lVariableSelections
        txtValue.Hide()
    End Sub

    ''' <summary>
    ''' Scales both panels by the ratio of the reference width to the current width; with a
    ''' reference width of 600 and a current width of 600 the ratio is 1 and nothing changes.
    ''' </summary>
    Private Sub ResizeControls()

        Dim lWidthRatio As Double

        lWidthRatio = pWidth / Me.Width


        ' While pWidth is still 0, as with the parameterless constructor or before Init runs, the
        ' ratio is 0 and the panels are left alone.
        If lWidthRatio <> 0 Then
            pnlLeft.Width = CInt(pnlLeft.Width * lWidthRatio)
            pnlRight.Width = CInt(pnlRight.Width * lWidthRatio)
        End If

    End Sub
    Private Sub HRealignFromNewLeftWidth(ByVal iNewLeftWidth As Integer, ByVal iNewLeftHeight As Integer)

    End Sub

    ''' <summary>
    ''' Every form resize recomputes the panel widths through ResizeControls.
    ''' </summary>
    Private Sub BExVarPersonalize_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeControls()
    End Sub

    Private Sub ltvAvailableVariables_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ltvAvailableVariables.Resize

    End Sub

    ''' <summary>
    ''' Pairs a variable with its selections and is used as the Tag of every list item; as a
    ''' structure it is copied whenever a Tag is cast to it.
    ''' </summary>
    Friend Structure VariableSelections
		Friend Variable As BExVariable
		Friend Selections As ISelFullSelectedValues
	End Structure
End Class
