' A modal dialog that shows the variables of a BEx variable container, one row per variable and
' grouped by query, each with a selector dropdown or a text box for its values. The user can
' check, submit, save, delete and personalize value sets that are stored as variants.
' BuildScreenControls lays the rows out from the container. SetVariableContainer copies what the
' controls hold back into the container before every check, submit, save, personalization or
' value-help call. The variant combo box drives SetValuesFromVariant, which replaces the container
' and rebuilds the rows; connection loss and unhandled exceptions end the dialog with Abort and
' leave the exception in Tag.
Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.selector.api
Imports com.sap.bi.et.Communication
Imports System.ComponentModel

''' <summary>
''' The Class BExVarScreen.
''' </summary>
Partial Public NotInheritable Class BExVarScreen

    ''' <summary>
    ''' Each of these four fields refers only to the most recently created control of its kind.
    ''' Earlier rows stay reachable only through pnlAreaMiddle.Controls, where SetVariableContainer
    ''' and the other walks find them by type and read the variable from Tag.
    ''' </summary>
    Private WithEvents plblVariableDescription As System.Windows.Forms.Label
    Private WithEvents pgrpVariables As System.Windows.Forms.GroupBox
    Private WithEvents pSelDropDown As selector.BExSelectorDialog.SelUICtrlDDBox
    Private WithEvents ptxtVariable As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Layout cursor for the next row. X stays at the left margin, and Y grows by cIncrementValue
    ''' per rendered variable plus 18 for each group caption after the first; InitSizes resets both.
    ''' </summary>
    Private pLocX, pLocY As Integer
    ''' <summary>
    ''' Variable count taken from the container at each build.
    ''' </summary>
    Private pCount As Integer
    Private pVariables As com.sap.bi.et.analyzer.api.variables.BExVariables
    Private pQueryTitle As String
    Private pCheckErrors As BExServerError
    Private pSelectedVariant As String
    Private pSelChanged As Boolean
    ''' <summary>
    ''' Shared by every instance of the dialog in the process, so a variable's chosen display format
    ''' survives closing and reopening the dialog; keys come from GetPresentationKey and values are
    ''' written by SetVariableContainer.
    ''' </summary>
    Private Shared pSessionValues As New System.Collections.Hashtable()
    ''' <summary>
    ''' Display format applied to every newly rendered dropdown; it starts at 0 and follows the last
    ''' mode chosen in BExTechTextDisplay1.
    ''' </summary>
    Private pDisplayMode As SELTPresentation = 0
    Private pTechnicalNames As Boolean
    ''' <summary>
    ''' Window message that stops the form from repainting when sent with wParam 0 and allows
    ''' repainting again with 1; BuildScreenControls brackets its work with this pair.
    ''' </summary>
    Private Const WM_SETREDRAW As Int32 = &HB
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As System.IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
    ''' <summary>
    ''' Form, panel and footer geometry captured in Load before the first build, so that InitSizes
    ''' can return to the empty layout before a rebuild.
    ''' </summary>
    Private pMySize As New Size
    Private pAreaMiddleSize, pGrpVariablesSize As Size
    Private pFooterLocation As New Point
    ''' <summary>
    ''' Number of personalized, hidden variables in the last build; a change forces the
    ''' hide-and-show rearrangement in BuildScreenControls.
    ''' </summary>
    Private pPersVarCount As Integer
    ''' <summary>
    ''' Hierarchy name reported by the last value-help request. SetSelectorContext stamps it on the
    ''' values of hierarchy variables and ContextNeed on every selection, where Nothing means a flat
    ''' list.
    ''' </summary>
    Private pActiveHierName As String

    ''' <summary>
    ''' Baseline for detecting edits while a variant is selected: the last values one selector
    ''' reported, and that selector's technical name. The combo box handler resets both.
    ''' </summary>
    Private pSelectionPrev As ISelFullSelectedValues = New SelSelectedValues("dummy")
    Private pSenderTechNamePrev As String = ""

    Private Const cIncrementValue As Integer = 30 'height of the textbox and dropdown
    Private Const cMaximumSize As Integer = 600 'maximum size of the screen
    Private Const cVariableDescWidth As Integer = 200
    Private Const cVariableDescHeight As Integer = 24
    Private Const cVariableDDWidth As Integer = 280
    Private Const cVariableDDHeight As Integer = 21
    Private Const cInitialLocationX As Integer = 8
    Private Const cInitialLocationY As Integer = 16
    ''' <summary>
    ''' Gap between the description label and the value control: the 200-pixel label width plus 20
    ''' pixels.
    ''' </summary>
    Private Const cLocDiffBetweenDescAndDD As Integer = 220
    ''' <summary>
    ''' Suffix appended to a variable name to form its key in the shared session table.
    ''' </summary>
    Private Const cVarPresentationFormat As String = "PRES_FORMAT"

    ''' <summary>
    ''' Designer constructor. It leaves the container and the layout cursor unset, and
    ''' BuildScreenControls only renders rows when a container is present.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Same field that SetValuesFromVariant and SaveVariant replace with the container returned by
    ''' the server calls, so callers reading it after the dialog see the latest one.
    ''' </summary>
    Friend Property VariableContainer() As com.sap.bi.et.analyzer.api.variables.BExVariables
        Get
            Return pVariables
        End Get
        Set(ByVal Value As com.sap.bi.et.analyzer.api.variables.BExVariables)
            pVariables = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds a variant description, not its key; LoadVariants compares it against variant
    ''' descriptions to reselect an entry.
    ''' </summary>
    Friend Property SelectedVariant() As String
        Get
            Return pSelectedVariant
        End Get
        Set(ByVal Value As String)
            pSelectedVariant = Value
        End Set
    End Property

    ''' <summary>
    ''' Registered in the constructor for the whole AppDomain. An exception object that is not a
    ''' System.Exception is wrapped in one whose message is the sender's text.
    ''' </summary>
    Private Sub AppDomainUnhandledException(ByVal iSender As Object, ByVal iEventArgs As UnhandledExceptionEventArgs)
        If TypeOf (iEventArgs.ExceptionObject) Is System.Exception Then
            HandleUnhandledException(CType(iEventArgs.ExceptionObject, System.Exception))
        Else
            HandleUnhandledException(New System.Exception(iSender.ToString()))
        End If
    End Sub

    ''' <summary>
    ''' The baseline sizes must be captured before BuildScreenControls grows the form, because
    ''' InitSizes restores exactly these values on every rebuild.
    ''' </summary>
    Private Sub BExVarScreen_Load(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles MyBase.Load
        pMySize = Me.Size
        pAreaMiddleSize = pnlAreaMiddle.Size
        pGrpVariablesSize = grpVariables.Size
        pFooterLocation = pnlFooter.Location
        BuildScreenControls()
        LoadVariants()
    End Sub

    ''' <summary>
    ''' Renders one label and one value control per visible variable from pVariables, inside group
    ''' boxes that start whenever the variable handle changes. With iClearAndBuild the panel is
    ''' emptied and the geometry reset first; without it, rows are appended at the current cursor.
    ''' If no variable is visible, the values are submitted and the dialog ends with OK without
    ''' being shown.
    ''' </summary>
    Private Sub BuildScreenControls(Optional ByVal iClearAndBuild As Boolean = False)
        Dim lIdx As Integer
        Dim lIdx2 As Integer
        Dim lCntPersVar As Integer = 0
        Dim lGrpVarTop As Integer = 0
        Dim lSortedList As System.Collections.SortedList
        Dim lVariable As BExVariable
        Dim lAllPersonalized As Boolean = True
        Dim lRearrangement As Boolean = False
        ' A rebuild means the rows show the container's values again, so no unsaved edit is
        ' pending.
        pSelChanged = False
        Me.Cursor = Cursors.WaitCursor
        SendMessage(Me.Handle, WM_SETREDRAW, 0, 0)
        Dim lQueryTitle As String
        If pVariables IsNot Nothing Then
            pCount = pVariables.Count()
            If iClearAndBuild Then
                InitSizes() 'reset the counters, sizes and positions after clearing the controls collection
            End If

            ' The copy keeps the container's keys. The loop below only moves values between slots,
            ' so reading by index afterwards yields ascending Rank.
            lSortedList = New System.Collections.SortedList(pVariables.SingleVariables)
            Dim lTempVariable As BExVariable
            ' Bubble sort on Rank: each pass moves the largest remaining Rank to the end, and
            ' equal ranks are never swapped, so they keep their key order. Example with ranks 3,
            ' 1, 2: the first pass gives 1, 2, 3 and the second changes nothing.
            For lIdx = 0 To lSortedList.Count - 2
                For lIdx2 = 0 To lSortedList.Count - 2 - lIdx
                    lVariable = CType(lSortedList.GetByIndex(lIdx2), BExVariable)
                    If CType(lSortedList.GetByIndex(lIdx2 + 1), BExVariable).Rank < lVariable.Rank Then
                        lTempVariable = CType(lSortedList.GetByIndex(lIdx2), BExVariable)
                        lSortedList.SetByIndex(lIdx2, lSortedList.GetByIndex(lIdx2 + 1))
                        lSortedList.SetByIndex(lIdx2 + 1, lTempVariable)
                    End If
                Next
            Next

            For lIdx = 0 To lSortedList.Count - 1
                lVariable = CType(lSortedList.GetByIndex(lIdx), BExVariable)
                ' A variable is shown when it is not personalized, or when the application is set
                ' to show personalized variables; otherwise it is only counted in lCntPersVar.
                If lVariable.Personalized = BExVariable.VariablePersonalization.NotPersonalized Or _
                   pVariables.Application.Properties.ShowPersVariables Then
                    lAllPersonalized = False

                    ' A new group box starts when this variable's handle differs from that of the
                    ' previously shown one. Variables sorted by rank but alternating between
                    ' handles therefore each get a separate box.
                    If lQueryTitle <> lVariable.Handle Then
                        lQueryTitle = lVariable.Handle
                        pgrpVariables = New System.Windows.Forms.GroupBox
                        pgrpVariables.FlatStyle = FlatStyle.System
                        ' Only groups after the first are offset: the box starts 2 pixels below
                        ' the last row, and the cursor moves 18 down for the caption. Example:
                        ' with pLocY at 76 the box top is 78 and the next row is at 94; after that
                        ' row the box height is 124 - 78 = 46.
                        If pLocY > cIncrementValue Then

                            pgrpVariables.Location = New System.Drawing.Point(0, pLocY + 2)
                            lGrpVarTop = pLocY + 2
                            pLocY += 18

                        Else

                            pgrpVariables.Location = New System.Drawing.Point(0, 0)
                        End If
                        pnlAreaMiddle.Controls.Add(pgrpVariables)
                    End If

                    RenderDescription(lVariable)

                    ' Text and formula variables get a plain text box; all other types get a
                    ' selector dropdown.
                    If lVariable.VarType <> com.sap.bi.et.analyzer.api.variables.BExVariable.VariableType.Text AndAlso _
                       lVariable.VarType <> com.sap.bi.et.analyzer.api.variables.BExVariable.VariableType.Formula Then
                        RenderDropdown(lVariable)
                    Else
                        RenderTextBox(lVariable)
                    End If

                    ' After each row the form grows until the cursor reaches cMaximumSize. Beyond
                    ' that point only the group box keeps growing, and the panel keeps its size.
                    pLocY += cIncrementValue
                    If pLocY < cMaximumSize Then
                        ResizeScreen()
                        pgrpVariables.Size = New Size((pnlAreaMiddle.Width - 9), pLocY - lGrpVarTop)
                        Trace.WriteLine(pgrpVariables.Top & "-------" & pgrpVariables.Left & "-------")
                    Else
                        pgrpVariables.Size = New Size((pnlAreaMiddle.Width - 9), pLocY - lGrpVarTop)
                    End If

                    ' Each new box is sent behind the labels and dropdowns, which are added
                    ' directly to the same panel rather than into the box.
                    pgrpVariables.SendToBack()
                    ' Variables with no query title are grouped under the common-variables
                    ' caption. Others show the query title and, when a data provider owns the
                    ' handle, that provider's name in parentheses.
                    If lVariable.QueryTitle = "" Then
                        pgrpVariables.Text = BExVariableTexts.CommonVariables
                    Else
                        Dim lDPName As String = GetDPName(lVariable.Handle)
                        If lDPName <> "" Then
                            pgrpVariables.Text = lVariable.QueryTitle & " (" & lDPName & ")"
                        Else
                            pgrpVariables.Text = lVariable.QueryTitle
                        End If
                    End If
                Else
                    lCntPersVar += 1
                End If
            Next

            ' Once the rows exceed the maximum height, the panel is widened by 10 pixels and the
            ' form by 15.
            If pLocY > cMaximumSize Then
                pnlAreaMiddle.Width += 10
                Me.Size = New Size(Me.Width + 15, Me.Height)
            End If

            ' Centre check, for example: a 1080-pixel-high screen and a 500-pixel form give a
            ' centred Top of 290. Any mismatch, or a change in the hidden-variable count, triggers
            ' the hide-and-show below.
            If lCntPersVar <> pPersVarCount Or (Me.Top <> CInt((Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2)) _
              Or (Me.Left <> CInt((Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2)) Then

                lRearrangement = True
                pPersVarCount = lCntPersVar
            End If

            ' lAllPersonalized is still True only when no variable was rendered, that is all are
            ' personalized and hidden. Then the values are submitted and the dialog answers OK
            ' without being shown.
            If lAllPersonalized = True Then   ' if all variables are personalized return OK
                pVariables.SubmitVariables(True, True)
                Me.DialogResult = DialogResult.OK
                Exit Sub
            Else
                ' At this point lVariable is the last variable in rank order, so pQueryTitle takes
                ' its title; the designer's grpVariables is hidden once real rows exist.
                pQueryTitle = lVariable.QueryTitle
                grpVariables.Visible = False
            End If
        End If

        ' Centres the form on the primary screen after every build, since the height may have
        ' changed.
        Me.Top = (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2
        Me.Left = (Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2

        ' Painting is re-enabled before the visibility toggle and Refresh, so the new layout is
        ' drawn in one pass.
        SendMessage(Me.Handle, WM_SETREDRAW, 1, 0)
        If lRearrangement = True Then
            lRearrangement = False
            Me.Visible = False
            Me.Visible = True
        End If
        ' The form takes the focus after every build, also without the hide-and-show, so the
        ' control that had it (the variant list after a save dialog) takes keys again.
        Me.Focus()
        Me.Refresh()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Enables or disables the three main buttons together; the variant buttons are managed by
    ''' EnableDisablePics.
    ''' </summary>
    Private Sub ButtonsEnabled(ByVal iEnabled As Boolean)
        cmdCancel.Enabled = iEnabled
        cmdOk.Enabled = iEnabled
        cmdCheck.Enabled = iEnabled
        SetToolTip()
    End Sub


    ''' <summary>
    ''' Copies the control values into the container, has the server check them, shows any messages,
    ''' and rebuilds the rows and the variant list so that values adjusted by the check are
    ''' displayed. Returns Cancel when the check fails and otherwise DialogResult.None, the default
    ''' value.
    ''' </summary>
    Private Function CheckVariables() As DialogResult
        Dim lResult As Boolean
        Dim lReturn As DialogResult

        SetVariableContainer()

        lResult = pVariables.CheckVariables(True)
        DisplayErrors()
        ' Rebuilds with clearing, since the check may change values and visibility.
        BuildScreenControls(True)

        LoadVariants()

        If Not lResult Then
            lReturn = DialogResult.Cancel
        End If

        Return lReturn
    End Function

    ''' <summary>
    ''' Finds the entry flagged Changed, starting with the selected one, and replaces it with an
    ''' unflagged copy whose text has the trailing marker cut off. Example: "Monthly (Changed)"
    ''' becomes "Monthly ", keeping the space. The copy is appended at the end of the list.
    ''' </summary>
    Private Sub SetChangedFalse()
        Dim lCboEntry As ComboBoxEntry
        Dim lIEnum As System.Collections.IEnumerator
        lCboEntry = CType(cmbVariantList.SelectedItem, ComboBoxEntry)
        ' If the selected entry is flagged, it is rebuilt directly; otherwise the scan stops at
        ' the first flagged entry.
        If Not lCboEntry.Changed Then
            lIEnum = cmbVariantList.Items.GetEnumerator()
            While lIEnum.MoveNext()
                lCboEntry = CType(lIEnum.Current, ComboBoxEntry)
                If lCboEntry.Changed Then
                    Exit While
                End If
            End While

            Dim lVarName As String = lCboEntry.Key
            Dim lVarDesc As String = lCboEntry.ToString()
            cmbVariantList.Items.Remove(lCboEntry)
            Dim lLastPosChanged As Integer = lVarDesc.LastIndexOf("(Changed)")
            ' The marker must come after at least one character; text that starts with the marker
            ' is kept whole.
            If lLastPosChanged > 0 Then
                lVarDesc = lVarDesc.Substring(0, lLastPosChanged)
            End If
            lCboEntry = New ComboBoxEntry(lVarName, lVarDesc)
            lCboEntry.Text = lVarDesc
            lCboEntry.Changed = False
            cmbVariantList.Items.Add(lCboEntry)
        End If
    End Sub

    Private Sub cmbVariantList_SelectedValueChanged(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles cmbVariantList.SelectedValueChanged
        ' Mono raises this with no entry selected when the selected entry is removed.
        If cmbVariantList.SelectedItem Is Nothing Then Exit Sub
        ' A new selection invalidates the edit baseline of SelSelectionChanged, so tracking starts
        ' fresh for the values the variant loads.
        pSelectionPrev = New SelSelectedValues("dummy")
        pSenderTechNamePrev = ""
        pSelChanged = False

        SetValuesFromVariant()
        EnableDisablePics()

    End Sub

    Private Sub cmdCancel_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles cmdCancel.Click

        ' Any open message window is closed before the form itself closes.
        If pCheckErrors IsNot Nothing AndAlso pCheckErrors.Visible Then
            pCheckErrors.Close()
            pCheckErrors = Nothing
        End If
        Me.Close()

    End Sub

    Private Sub cmdCheck_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles cmdCheck.Click

        Try
            ' The check result is not used here, because the screen has already been rebuilt. A
            ' lost connection ends the dialog with Abort and puts the exception in Tag.
            CheckVariables()
        Catch ex As BExApplication.BExConnectionLostException
            Me.Tag = ex
            Me.DialogResult = DialogResult.Abort
        End Try

    End Sub

    Private Sub cmdDeleteVariant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteVariant.Click

        DeleteVariant()

    End Sub

    Private Sub cmdPersonalizeVariables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        PersonalizeVariables()

    End Sub

    ''' <summary>
    ''' Submits the control values. The dialog closes with OK only when no error-class message came
    ''' back and the container reports itself submitted; otherwise the rows and variants are rebuilt
    ''' from the container so the user sees the server's state.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles cmdOk.Click
        Try
            SetVariableContainer()

            pVariables.SubmitVariables(True, True)

            If DisplayErrors() AndAlso VariableContainer.Submitted Then
                Me.Close()
                Me.DialogResult = DialogResult.OK
            Else
                BuildScreenControls(True)
                LoadVariants()
            End If
        Catch ex As BExApplication.BExConnectionLostException
            Me.Tag = ex
            Me.DialogResult = DialogResult.Abort
        End Try

    End Sub

    Private Sub cmdSaveVariant_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles cmdSaveVariant.Click

        SaveVariant()

    End Sub

    Public Sub New(ByVal iVariableContainer As BExVariables)

        InitializeComponent()

        ' Sets the layout cursor to its start before Init, then takes the container whose
        ' variables Load will render.
        pLocX = cInitialLocationX
        pLocY = cInitialLocationY

        Init()

        pVariables = iVariableContainer

        ' These handlers are process-wide. While they are registered, any unhandled exception
        ' in the application is routed to this form, which sets Abort and rethrows. Dispose
        ' removes them.
        AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf AppDomainUnhandledException
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf OnGuiUnhandledException

    End Sub


    ''' <summary>
    ''' Handler for the ContextNeeded event of each dropdown. The current control values are written
    ''' back first, so the F4 parameters returned by the server reflect them. The server also fills
    ''' lBExHierarchy, whose name, version, date and SID go into a new default context. Any
    ''' exception ends the dialog with Abort and puts the exception in Tag.
    ''' </summary>
    Private Sub ContextNeed(ByVal iSender As Object)
        Dim lVHParameters As SelVHParameters
        Dim lSelector As selector.BExSelectorDialog.SelUICtrlDDBox
        Dim lVariable As BExVariable
        Dim lContext As SelContext
        Dim lBExHierarchy As BExVariables.ActiveHierarchy
        lBExHierarchy = New BExVariables.ActiveHierarchy
        Try
            SetVariableContainer()
            lSelector = CType(iSender, selector.BExSelectorDialog.SelUICtrlDDBox)
            lVariable = CType(lSelector.Tag, BExVariable)
            lVHParameters = pVariables.GetF4Parameters(lVariable.VarKey _
                                                            , lBExHierarchy _
                                                            , True)
            pActiveHierName = lBExHierarchy.Name
            Dim lDTFInfo As New Globalization.DateTimeFormatInfo
            lDTFInfo.ShortDatePattern = "yyyyMMdd"
            Dim lHierDate As DateTime
            ' HierDate is parsed as yyyyMMdd, because the "d" format uses the ShortDatePattern
            ' set above. With no date, lHierDate keeps its default value.
            If Not lBExHierarchy.HierDate Is Nothing AndAlso lBExHierarchy.HierDate <> "" Then
                lHierDate = DateTime.ParseExact(lBExHierarchy.HierDate, "d", lDTFInfo)
            End If
            lContext = SELContextFactory.GetDefaultContext(lSelector.SelectorContext.SelectionObject, _
                                                                       lVHParameters, lBExHierarchy.Name, lBExHierarchy.Version, lHierDate, "", lBExHierarchy.HierSID.ToString)

            ' Hierarchy node variables browse a flat list from hierarchy metadata instead of
            ' characteristic values, matching the setup in SetSelectorContext.
            If lVariable.VarType = BExVariable.VariableType.HierarchyNode Then
                lContext.SelectorType = SELTSelectorType.SelFlat
                lContext.ValueSource = New SelHierMetaData
            End If
            ' The selection object's row limit is set to 100.
            lContext.SelectionObject.MaxRows = 100
            ' Uses the format stored for this variable in the shared session table, or 0 when none
            ' was stored.
            lContext.DisplayFormat = GetPresentationFormat(lVariable.Name)


            ' Every current selection gets the hierarchy: the "!FLATLIST" name with the default
            ' flag when the server reported no hierarchy, otherwise the active name flagged as
            ' set.
            For lIdx As Integer = 0 To lSelector.Selections.Count - 1
                If pActiveHierName Is Nothing Then
                    lSelector.Selections(lIdx).HierName = "!FLATLIST"
                    lSelector.Selections(lIdx).HierNameFlag = SELTLowHighFlag.FLAG_DEFAULT
                Else
                    lSelector.Selections(lIdx).HierName = pActiveHierName
                    lSelector.Selections(lIdx).HierNameFlag = SELTLowHighFlag.FLAG_NOT_INITIAL
                End If
            Next

            ' The existing selections move into the new context before it replaces the dropdown's
            ' context, so values already chosen survive the swap.
            lContext.Selections = lSelector.Selections

            lSelector.SelectorContext = lContext

            CType(lSelector.SelectorContext.SelectionObject, ISelAttribute).MetaDataLoaded = False
        Catch ex As Exception
            Me.DialogResult = DialogResult.Abort
            Me.Tag = ex
        End Try
    End Sub

    ''' <summary>
    ''' Replaces any open message window with a modal one listing all messages of the container.
    ''' Returns False when at least one message is an error, abort or exception, and True otherwise,
    ''' including when there are only warnings or no messages.
    ''' </summary>
    Private Function DisplayErrors() As Boolean
        Dim lMessage As com.sap.bi.et.analyzer.api.BExMessage
        Dim lResult As Boolean = True

        If pCheckErrors IsNot Nothing AndAlso pCheckErrors.Visible Then
            pCheckErrors.Close()
            pCheckErrors = Nothing
        End If

        If VariableContainer.Messages.Count > 0 Then
            pCheckErrors = New BExServerError(pVariables.Messages)
            pCheckErrors.ShowDialog()
        End If

        For Each lMessage In pVariables.Messages
            If lMessage.MsgTy = com.sap.bi.et.analyzer.api.BExMessage.MessageType.BICS_PROV_MSG_ERROR Or _
               lMessage.MsgTy = com.sap.bi.et.analyzer.api.BExMessage.MessageType.BICS_PROV_MSG_ABORT Or _
               lMessage.MsgTy = com.sap.bi.et.analyzer.api.BExMessage.MessageType.BICS_PROV_MSG_EXCEPTION Then
                lResult = False
            End If
        Next
        Return lResult
    End Function

    ''' <summary>
    ''' Asks for confirmation, deletes the selected variant on the server by its key, and removes it
    ''' from the list. In Finally the buttons are re-enabled and the variant buttons refreshed, also
    ''' when the user answers No.
    ''' </summary>
    Private Sub DeleteVariant()
        Dim lCboEntry As ComboBoxEntry
        If Not cmbVariantList.SelectedItem Is Nothing Then
            Try
                lCboEntry = CType(cmbVariantList.SelectedItem, ComboBoxEntry)
                Dim lName As String = lCboEntry.Key

                If MsgBoxResult.Yes = MsgBox(BExVariableTexts.DoYouWantToDeleteV1Variant(cmbVariantList.Text), MsgBoxStyle.YesNo, BExVariableTexts.DeleteVariant) Then
                    ButtonsEnabled(False)
                    pVariables.DeleteVariant(lName)
                    cmbVariantList.Items.Remove(lCboEntry)
                    ' make availaible variants empty
                    pSelectedVariant = ""
                    cmbVariantList.Text = ""
                End If
            Catch ex As BExApplication.BExConnectionLostException
                Me.DialogResult = DialogResult.Abort
                Me.Tag = ex
            Finally
                ButtonsEnabled(True)
                EnableDisablePics()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Save is always disabled here; only SelSelectionChanged turns it on, once values differ from
    ''' those of a selected variant. Properties and Delete need a selected entry whose text is not
    ''' empty, so the blank first item counts as no variant.
    ''' </summary>
    Private Sub EnableDisablePics()

        If (cmbVariantList.SelectedItem IsNot Nothing) AndAlso (cmbVariantList.SelectedItem.ToString() <> "") Then
            cmdSaveVariant.Enabled = False
            cmdProperties.Enabled = True
            cmdDeleteVariant.Enabled = True
        Else
            cmdSaveVariant.Enabled = False
            cmdProperties.Enabled = False
            cmdDeleteVariant.Enabled = False

        End If
        SetToolTip()

    End Sub

    ''' <summary>
    ''' Returns the name of the first data provider whose request handle equals the given handle, or
    ''' an empty string when none matches or the enumeration throws.
    ''' </summary>
    Private Function GetDPName(ByVal iVariableHandle As String) As String
        Dim lDTPR As com.sap.bi.et.analyzer.api.BExDataProvider
        Dim lIENUM As System.Collections.IEnumerator
        Try
            lIENUM = pVariables.Application.DataProviders.GetEnumerator
            While lIENUM.MoveNext()
                lDTPR = CType(lIENUM.Current, com.sap.bi.et.analyzer.api.BExDataProvider)
                If lDTPR.Request.Handle = iVariableHandle Then
                    Return lDTPR.Name
                End If
            End While
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Called once per row while below cMaximumSize. The panel height follows the cursor plus 1,
    ''' the footer sits 5 pixels under the panel, and the form height is the sum of footer, variants
    ''' area and panel plus 40. Example: footer 40, variants 50 and panel 137 give a form height of
    ''' 267. At or above the maximum, footer and form move down 35 pixels instead.
    ''' </summary>
    Private Sub ResizeScreen()
        pnlAreaMiddle.Size = New Size(pnlAreaMiddle.Width, pLocY + 1)
        If pLocY < cMaximumSize Then
            pnlFooter.Location = New Point(pnlFooter.Location.X, pnlAreaMiddle.Location.Y + pnlAreaMiddle.Height + 5)
            Dim lHeight As Integer = pnlFooter.Height + pnlAreaVariants.Height + pnlAreaMiddle.Height
            Me.Size = New Size(Me.Width, lHeight + cIncrementValue + 10)
        Else
            pnlFooter.Location = New Point(pnlFooter.Location.X, pnlFooter.Location.Y + cIncrementValue + 5)
            Me.Size = New Size(Me.Width, Me.Height + cIncrementValue + 5)
        End If
    End Sub

    ''' <summary>
    ''' Sets the localized captions, tool tips, accessible names and help text, and gives the
    ''' variant actions their images. The picture-box twin of each action is hidden, so only the
    ''' buttons are used.
    ''' </summary>
    Private Sub Init()

        lblAvailableVariants.Text = BExVariableTexts.AvailableVariants
        cmdOk.Text = BExVariableTexts.Ok
        cmdCancel.Text = BExVariableTexts.Cancel
        cmdCheck.Text = BExVariableTexts.Check
        cmdHelp.Text = BExVariableTexts.Help
        Me.Text = BExVariableTexts.SelectValuesForVariables
        SetToolTip()
        SetAccessibleNames()
        hlpVarScreen.SetHelpString(cmbVariantList, BExVariableTexts.TheListOfVariantsForTheUser)
        hlpVarScreen.SetShowHelp(cmbVariantList, True)

        'Save Variant
        cmdSaveVariant.Image = common.BExSharedImageList.SmallImageList.Images(25)
        cmdSaveVariant.Enabled = False
        pcbSaveVariant.Visible = False

        'Delete Variant
        cmdDeleteVariant.Image = common.BExSharedImageList.SmallImageList.Images(10)
        cmdDeleteVariant.Enabled = False
        pcbDeleteVariant.Visible = False

        'Personalized variables 
        cmdPersonalize.Image = common.BExSharedImageList.SmallImageList.Images(11)
        cmdPersonalize.Enabled = True
        pcbPersonalized.Visible = False

        'Properties
        cmdProperties.Image = common.BExSharedImageList.SmallImageList.Images(29)
        cmdProperties.Enabled = False
        pcbProperties.Visible = False

        'Save As
        cmdSaveAs.Image = common.BExSharedImageList.SmallImageList.Images(26)
        cmdSaveAs.Enabled = True
        pcbSaveAs.Visible = False

    End Sub

    ''' <summary>
    ''' Brings the panel and form back to the geometry captured in Load, so a rebuild starts from an
    ''' empty layout.
    ''' </summary>
    Private Sub InitSizes()
        ' Clearing also removes the designer's grpVariables from the panel; the controls of the
        ' last build are disposed.
        For Each lControl As Control In New ArrayList(pnlAreaMiddle.Controls)
            If lControl IsNot grpVariables Then lControl.Dispose()
        Next
        pnlAreaMiddle.Controls.Clear()
        ' Moves the cursor back to the first row position; in a clearing build this must happen
        ' before any row is rendered.
        pLocX = cInitialLocationX
        pLocY = cInitialLocationY
        pnlFooter.Location = pFooterLocation
        Me.Size = pMySize
        pnlAreaMiddle.Size = pAreaMiddleSize
        grpVariables.Visible = False
    End Sub

    ''' <summary>
    ''' Only characteristic variables get a typeable dropdown; SetSelectorContext later turns this
    ''' on for hierarchy node variables as well. Nothing returns False.
    ''' </summary>
    Private Function IsSelectorEditable(ByVal iVariable As com.sap.bi.et.analyzer.api.variables.BExVariable) As Boolean
        Dim lResult As Boolean = False

        If iVariable IsNot Nothing Then
            If iVariable.VarType = com.sap.bi.et.analyzer.api.variables.BExVariable.VariableType.Characteristic Then
                lResult = True
            End If
        End If

        Return lResult
    End Function


    ''' <summary>
    ''' Example: "VAR1" gives "VAR1PRES_FORMAT", while Nothing gives the bare suffix.
    ''' </summary>
    Private Function GetPresentationKey(ByVal iVarId As String) As String
        Dim lPresKey As String = cVarPresentationFormat
        If Not iVarId Is Nothing Then
            lPresKey = iVarId & lPresKey
        End If
        Return lPresKey
    End Function

    ''' <summary>
    ''' Looks up the stored format for a variable name; a missing or blank name, or one with nothing
    ''' stored, yields 0.
    ''' </summary>
    Private Function GetPresentationFormat(ByVal iVarId As String) As SELTPresentation
        Dim lPresFormat As SELTPresentation = 0
        If iVarId Is Nothing OrElse Trim(iVarId) = String.Empty Then
            Return lPresFormat
        End If

        Dim lPresKey = GetPresentationKey(iVarId)

        If SessionValues.Item(lPresKey) IsNot Nothing Then
            lPresFormat = CInt(SessionValues.Item(lPresKey))
        End If

        Return lPresFormat

    End Function

    ''' <summary>
    ''' Shared by both global handlers. The exception goes into Tag, the dialog result becomes
    ''' Abort, and a new exception wrapping the original is thrown, so the failure still propagates.
    ''' </summary>
    Private Sub HandleUnhandledException(ByVal iException As System.Exception)
        Me.Tag = iException
        Me.DialogResult = Windows.Forms.DialogResult.Abort
        Throw New Exception("CriticalProgramError", iException)
    End Sub

    ''' <summary>
    ''' Reloads the variants from the server and refills the list with a blank first item, followed
    ''' by one entry per variant key and description. Hashtable enumeration order is unspecified, so
    ''' the list order may differ between loads.
    ''' </summary>
    Private Sub LoadVariants()

        Dim lVariable As String
        Dim lVariants As System.Collections.Hashtable
        Dim lCboEntry As ComboBoxEntry
        Dim lIENUM As System.Collections.IEnumerator
        Try
            pVariables.LoadVariants()

            If pVariables.Variants IsNot Nothing Then
                lVariants = pVariables.Variants
                cmbVariantList.Items.Clear()
                ' The blank item is a plain String, not a ComboBoxEntry; handlers check for its
                ' empty text before casting.
                cmbVariantList.Items.Add("")
                lIENUM = lVariants.Keys.GetEnumerator()
                While lIENUM.MoveNext()
                    lVariable = CType(lIENUM.Current, String)
                    lCboEntry = New ComboBoxEntry(lVariable, CType(lVariants.Item(lVariable), String))
                    cmbVariantList.Items.Add(lCboEntry)
                    ' Reselection is by description, since pSelectedVariant holds descriptions.
                    ' Setting SelectedItem raises SelectedValueChanged, whose handler applies the
                    ' variant's values again.
                    If pSelectedVariant IsNot Nothing AndAlso pSelectedVariant <> "" Then
                        If pSelectedVariant = CType(lVariants.Item(lVariable), String) Then
                            cmbVariantList.SelectedItem = lCboEntry
                        End If
                    End If
                End While
            End If
        Catch ex As BExApplication.BExConnectionLostException
            Me.DialogResult = DialogResult.Abort
            Me.Tag = ex
        End Try
    End Sub

    ''' <summary>
    ''' Registered for Windows Forms thread exceptions; it forwards to the same handling as the
    ''' AppDomain handler.
    ''' </summary>
    Private Sub OnGuiUnhandledException(ByVal iSender As Object, ByVal iEventArgs As Threading.ThreadExceptionEventArgs)
        HandleUnhandledException(iEventArgs.Exception)
    End Sub

    Private Sub pcbDeleteVariant_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles pcbDeleteVariant.Click

        DeleteVariant()

    End Sub


    Private Sub pcbSaveVariant_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles pcbSaveVariant.Click

        SaveVariant()

    End Sub

    ''' <summary>
    ''' Adds the description label of one row at the cursor, where "(*)" marks variables that are
    ''' not saved or are saved with a default. The label text may be shortened, while the accessible
    ''' name and the tool tip keep the full description.
    ''' </summary>
    Private Sub RenderDescription(ByVal iVariable As com.sap.bi.et.analyzer.api.variables.BExVariable)
        Dim lDescription As String
        ' The field must be assigned before AdjustTextForDisplay runs, because that function reads
        ' this label's width.
        plblVariableDescription = New System.Windows.Forms.Label()

        ' Label which displays the description of the Variable

        lDescription = iVariable.Text
        plblVariableDescription.Location = New Point(pLocX, pLocY)
        plblVariableDescription.Size = New System.Drawing.Size(cVariableDescWidth, cVariableDescHeight)

        If iVariable.EntryType = BExVariable.VariableEntryType.NotSaved Or iVariable.EntryType = BExVariable.VariableEntryType.SavedWithDefault Then
            lDescription += "(*)"
        End If
        plblVariableDescription.Text = AdjustTextForDisplay(lDescription)
        plblVariableDescription.AccessibleName = lDescription
        plblVariableDescription.AccessibleRole = AccessibleRole.StaticText
        plblVariableDescription.Tag = iVariable

        ttpVariableScreen.SetToolTip(plblVariableDescription, lDescription)

        pnlAreaMiddle.Controls.Add(plblVariableDescription)
    End Sub

    Private Sub GetWidthFromText(ByVal iText As String, ByVal iFontName As String, ByVal iFontSize As Single, _
                                 ByRef eWidth As Integer, ByRef eHeight As Integer)

        ' Measures the text on a throwaway 1x1 bitmap used as the drawing surface; CInt rounds the
        ' float sizes to whole pixels.
        Dim lFont As New Font(iFontName, iFontSize)
        Dim lBitmap As New Bitmap(1, 1, Imaging.PixelFormat.Format32bppArgb)
        Dim lGraphic As Graphics = Graphics.FromImage(lBitmap)
        Dim lSizeF As SizeF = lGraphic.MeasureString(iText, lFont)
        eWidth = CInt(lSizeF.Width)
        eHeight = CInt(lSizeF.Height)
        lGraphic.Dispose()
        lBitmap.Dispose()
        lFont.Dispose()

    End Sub

    ''' <summary>
    ''' Shortens text that is wider than the current label when measured in 10-point Arial. The
    ''' excess width is converted to characters using the average character width, and two more
    ''' characters are dropped before "...". Example: a 26-character text 260 pixels wide in a
    ''' 200-pixel label gives 10 pixels per character and 6 extra characters, so the result is the
    ''' first 18 characters plus "...".
    ''' </summary>
    Function AdjustTextForDisplay(ByVal iText As String) As String
        Dim lFontName As String = "Arial"
        Dim lFontSize As Integer = 10
        Dim lVariableDescWidth As Integer = plblVariableDescription.Width
        Dim lTextWidth, lTextHeight As Integer
        GetWidthFromText(iText, lFontName, lFontSize, lTextWidth, lTextHeight)
        If lTextWidth > lVariableDescWidth Then
            Dim lExtraWidth As Integer = lTextWidth - lVariableDescWidth
            Dim lCharWidth As Integer = CInt(lTextWidth / (iText.Length))
            Dim lExtraChars As Integer = CInt(lExtraWidth / lCharWidth)
            Return (iText.Substring(0, iText.Length - (lExtraChars + 2)) & "...")
            'for an extra buffer - 2
        Else
            Return iText
        End If
    End Function


    ''' <summary>
    ''' Adds the selector dropdown of one row, 220 pixels to the right of its label. The dropdown
    ''' starts with an empty selection set, which SetSelectorContext fills with the variable's
    ''' current values, so the field must hold the new dropdown before that call.
    ''' </summary>
    Private Sub RenderDropdown(ByVal iVariable As com.sap.bi.et.analyzer.api.variables.BExVariable)

        'Dropdown with the F4 values
        Dim lDescription As String = iVariable.Text

        pSelDropDown = New selector.BExSelectorDialog.SelUICtrlDDBox()

        pSelDropDown.Location = New System.Drawing.Point(pLocX + cLocDiffBetweenDescAndDD, pLocY)
        pSelDropDown.Size = New System.Drawing.Size(cVariableDDWidth, cVariableDDHeight)
        If iVariable.EntryType = BExVariable.VariableEntryType.NotSaved Or iVariable.EntryType = BExVariable.VariableEntryType.SavedWithDefault Then
            lDescription += "(*)"
        End If

        pSelDropDown.Tag = iVariable
        pSelDropDown.AccessibleName = lDescription
        pSelDropDown.IsEditable = IsSelectorEditable(iVariable)

        ' if there is nothing assign an empty selection object
        pSelDropDown.Selections = New SelSelectedValues("dummy")

        ' Handlers are attached per dropdown: ContextNeed builds the value-help context on demand,
        ' and SelSelectionChanged tracks edits against a loaded variant.
        AddHandler pSelDropDown.ContextNeeded, AddressOf ContextNeed
        AddHandler pSelDropDown.SelectionChanged, AddressOf SelSelectionChanged

        SetSelectorContext(iVariable)
        ' Overrides the per-variable format that SetSelectorContext just set, so the form-wide
        ' mode wins for new rows.
        pSelDropDown.SelectorContext.DisplayFormat = pDisplayMode
        pnlAreaMiddle.Controls.Add(pSelDropDown)

    End Sub

    ''' <summary>
    ''' Adds a text box for a text or formula variable. It shows the trimmed low value of the
    ''' variable's last value, or stays empty when there is none.
    ''' </summary>
    Private Sub RenderTextBox(ByVal iVariable As com.sap.bi.et.analyzer.api.variables.BExVariable)
        ' textbox for capturing the value
        ptxtVariable = New System.Windows.Forms.TextBox()
        ptxtVariable.Location = New System.Drawing.Point(pLocX + cLocDiffBetweenDescAndDD, pLocY)
        ptxtVariable.Size = New System.Drawing.Size(257, cVariableDDHeight)
        ptxtVariable.Tag = iVariable
        For Each lVariableValue As BExValue In iVariable.VariableValues
            ptxtVariable.Text = Trim(lVariableValue.GetValue.LowInt)
        Next

        pnlAreaMiddle.Controls.Add(ptxtVariable)
    End Sub

    ''' <summary>
    ''' After a successful server check, overwrites the selected variant with the current values;
    ''' with no entry selected, it opens the Save As dialog. When the check fails, messages are
    ''' shown and nothing is saved. The early Return still passes through Finally, so the buttons
    ''' are re-enabled.
    ''' </summary>
    Private Sub SaveVariant()
        Dim lDlgSaveAs As BExSaveVariant

        Dim lcheckVariables As Boolean
        Try
            ButtonsEnabled(False)
            SetVariableContainer()
            lcheckVariables = pVariables.CheckVariables(True)
            If Not lcheckVariables Then
                If Not DisplayErrors() Then
                    Return
                End If
            Else
                ' With a variant selected, the stored variant is deleted on the server under
                ' its key, the values are saved again under its description and the list is
                ' reloaded, re-selecting by description. Without one, the Save As dialog is shown.
                If Not cmbVariantList.SelectedItem Is Nothing Then
                    pVariables.DeleteVariant(CType(cmbVariantList.SelectedItem, ComboBoxEntry).Key)
                    SelectedVariant = CType(cmbVariantList.SelectedItem, ComboBoxEntry).ToString
                    ' The server returns the container to use from now on, which replaces
                    ' pVariables.
                    pVariables = pVariables.SaveVariant(SelectedVariant)

                    LoadVariants()
                Else
                    lDlgSaveAs = New BExSaveVariant(pVariables, Me)
                    If lDlgSaveAs.ShowDialog() = DialogResult.OK Then
                        pSelChanged = False
                        LoadVariants()
                    End If
                End If
            End If
        Catch ex As BExApplication.BExConnectionLostException
            Me.DialogResult = DialogResult.Abort
            Me.Tag = ex
        Finally
            ButtonsEnabled(True)
        End Try
    End Sub

    ''' <summary>
    ''' The result depends entirely on the Equals implementation of the selection collection type.
    ''' </summary>
    Private Function IsSelectionSame(ByVal selectionA As ISelFullSelectedValues, ByVal selectionB As ISelFullSelectedValues) As Boolean

        If selectionA.Equals(selectionB) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Handler for SelectionChanged of every dropdown. Edit tracking runs only while a variant is
    ''' selected and no edit has been found yet. The first event from a selector stores its values
    ''' as the baseline, and a later event from the same selector is compared against it. Example:
    ''' two events from one selector with different values set pSelChanged and enable Save, and
    ''' tracking then pauses until another variant is chosen.
    ''' </summary>
    Private Sub SelSelectionChanged(ByVal iSender As Object)

        Dim lTechName As String = CType(CType(iSender, ISelSelector).SelectorContext.SelectionObject, ISelAttribute).TechName
        Try

            If SelectedVariant <> "" AndAlso pSelChanged = False Then
                Dim lSelector As ISelSelector = CType(iSender, ISelSelector)
                Dim lSelections As ISelFullSelectedValues

                If Not pSelectionPrev Is Nothing Then

                    ' An event from another selector discards the baseline, so values are only
                    ' compared within one selector.
                    If pSenderTechNamePrev <> lTechName Then
                        pSelectionPrev = New SelSelectedValues("dummy")
                    End If

                End If

                If lSelector.Selections IsNot Nothing Then
                    lSelections = lSelector.Selections

                    ' An empty baseline means this is the first event of a selector, so nothing is
                    ' compared yet.
                    If pSelectionPrev.Count > 0 Then
                        If pSenderTechNamePrev = lTechName Then
                            If Not IsSelectionSame(lSelections, pSelectionPrev) Then
                                pSelChanged = True
                                cmdSaveVariant.Enabled = True
                            Else
                                pSelChanged = False
                                cmdSaveVariant.Enabled = False
                            End If
                        End If
                    End If

                    ' The baseline is replaced by this event's values.
                    pSelectionPrev = New SelSelectedValues("dummy")
                    For Each lVal As ISelFullSelectedValue In lSelections
                        pSelectionPrev.Add(lVal)
                    Next

                    pSenderTechNamePrev = lTechName
                End If
            End If

        Catch Ex As Exception
            ' Failures in tracking are only traced, so the metadata reset below still runs.
            Trace.WriteLine("I got an exception ---- " & Ex.StackTrace)
        End Try

        Dim lControl As System.Windows.Forms.Control
        ' Every dropdown's metadata is marked as not loaded after any change, not just the
        ' sender's.
        For Each lControl In pnlAreaMiddle.Controls
            If TypeOf (lControl) Is selector.BExSelectorDialog.SelUICtrlDDBox Then
                Dim lSelector As selector.BExSelectorDialog.SelUICtrlDDBox = CType(lControl, selector.BExSelectorDialog.SelUICtrlDDBox)
                If lSelector.SelectorContext IsNot Nothing AndAlso lSelector.SelectorContext.SelectionObject IsNot Nothing Then
                    CType(lSelector.SelectorContext.SelectionObject, ISelAttribute).MetaDataLoaded = False
                End If

            End If
        Next
    End Sub

    Private Shared ReadOnly Property SessionValues() As Collections.Hashtable
        Get
            Return pSessionValues
        End Get
    End Property

    ''' <summary>
    ''' Gives the image buttons push-button roles and localized names for accessibility tools.
    ''' </summary>
    Private Sub SetAccessibleNames()

        cmdDeleteVariant.AccessibleRole = AccessibleRole.PushButton
        cmdSaveVariant.AccessibleRole = AccessibleRole.PushButton
        cmdSaveAs.AccessibleRole = AccessibleRole.PushButton
        cmdProperties.AccessibleRole = AccessibleRole.PushButton
        cmdPersonalize.AccessibleRole = AccessibleRole.PushButton

        cmdDeleteVariant.AccessibleName = BExVariableTexts.DeleteVariant
        cmdSaveVariant.AccessibleName = BExVariableTexts.SaveVariant
        cmdSaveAs.AccessibleName = BExVariableTexts.SaveAsNewVariant
        cmdProperties.AccessibleName = BExVariableTexts.Properties
        cmdPersonalize.AccessibleName = BExVariableTexts.PersonalizeVariables

    End Sub

    ''' <summary>
    ''' Builds the selector context for a new dropdown from the variable's type and parameter
    ''' selection, then copies the variable's values into pSelDropDown's selection set. The
    ''' multiplicities decide what the selector accepts. For characteristics, Single allows one
    ''' value, Range one range, Multiple many values and ranges with exclusion, and MultiInclude
    ''' many values without exclusion. Hierarchy variables take only hierarchies, and node variables
    ''' take one node from hierarchy metadata.
    ''' </summary>
    Private Sub SetSelectorContext(ByVal iVariable As com.sap.bi.et.analyzer.api.variables.BExVariable)

        Dim lSelections As ISelFullSelectedValues
        Dim lContext As SelContext
        Dim lVarValue As BExValue

        ' lSelections is the dropdown's own set, so values added in the loop below land in it
        ' directly; it is assigned back at the end.
        lSelections = pSelDropDown.Selections

        ' The context starts without a hierarchy.
        lContext = SELContextFactory.GetDefaultContext(SELTCaller.OlapVariables, iVariable.ObjectName, "")

        If iVariable.VarType = com.sap.bi.et.analyzer.api.variables.BExVariable.VariableType.Characteristic Then
            If iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Single Then
                lContext.SelectorType = SELTSelectorType.SelFlat
                lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SelZeroToOne
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SelZero
                lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SelZero
            ElseIf iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Range Then
                lContext.SelectorType = SELTSelectorType.SelInternalFilter
                lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SelZero
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SelZero
                lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SelZeroToOne
            ElseIf iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Multiple Then
                lContext.SelectorType = SELTSelectorType.SelInternalFilter
                lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SelZeroToN
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SelZero
                lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SelZeroToN
                CType(lContext.SelectionObject, ISelAttribute).AllowExcludeOption = True
            ElseIf iVariable.ParameterSelection = BExVariable.VariableParameterSelection.MultiInclude Then
                lContext.SelectorType = SELTSelectorType.SelInternalFilter
                lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SelZeroToN
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SelZero
                lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SelZero
                CType(lContext.SelectionObject, ISelAttribute).AllowExcludeOption = False
            Else
                ' Any other parameter selection falls back to many values, with no ranges and no
                ' hierarchies.
                lContext.SelectorType = SELTSelectorType.SelInternalFilter
                lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SelZeroToN
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SelZero
                lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SelZero
            End If
        ElseIf iVariable.VarType = com.sap.bi.et.analyzer.api.variables.BExVariable.VariableType.Hierarchy Then
            ' Hierarchy variables keep the default selector type unless they are MultiInclude;
            ' values and ranges are disabled for every hierarchy variable.
            If iVariable.ParameterSelection = BExVariable.VariableParameterSelection.MultiInclude Then
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SelZeroToN
                lContext.SelectorType = SELTSelectorType.SelInternalFilter
                CType(lContext.SelectionObject, ISelAttribute).AllowExcludeOption = False
            ElseIf iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Single Then
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SelZeroToOne
            End If
            lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SelZero
            lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SelZero
        ElseIf iVariable.VarType = com.sap.bi.et.analyzer.api.variables.BExVariable.VariableType.HierarchyNode Then
            lContext.SelectorType = SELTSelectorType.SelFlat
            lContext.ValueSource = New SelHierMetaData
            lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SelZeroToOne
            lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SelZero
            lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SelZero
            lContext.SelectionObject.AllowFavourites = False
            lContext.SelectionObject.AllowHistory = False
            lContext.SelectionObject.AllowRestrictions = False
            lContext.SelectionObject.AllowSettings = False
            pSelDropDown.IsEditable = True
        End If

        lContext.SelectionObject.SessionHandle = iVariable.Handle
        lContext.SelectionObject.ReadMode = SELTReadMode.ReadAllTexts
        CType(lContext.SelectionObject, ISelAttribute).PresentationType = pDisplayMode
        lContext.DisplayFormat = GetPresentationFormat(iVariable.Name) 'set display format for selector context 

        ' Each stored value becomes one selection entry, and the NC fields get the same values as
        ' the plain ones.
        For Each lVarValue In iVariable.VariableValues
            Dim lVHAttribute As ISelFullSelectedValue
            lVHAttribute = lContext.Selections.CreateSelectedValue
            lVHAttribute.LowFlag = SELTLowHighFlag.FLAG_NOT_INITIAL
            lVHAttribute.ValueHighInt = lVarValue.GetValue.HighInt
            lVHAttribute.ValueLowInt = lVarValue.GetValue.LowInt
            lVHAttribute.ValueHighIntNC = lVarValue.GetValue.HighInt
            lVHAttribute.ValueLowIntNC = lVarValue.GetValue.LowInt
            lVHAttribute.ValueLowText = lVarValue.GetValue.VarLowText
            lVHAttribute.ValueHighText = lVarValue.GetValue.VarHighText
            lVHAttribute.ValueHighExt = lVarValue.GetValue.VarHighExt
            lVHAttribute.ValueLowExt = lVarValue.GetValue.VarLowExt
            'SAP Note [1642937] - Checking variable value returns an exception in MDB.
            'Issue: While saving, populating external values with internal value when not personalized. On Checking, exception is thrown.
            'Solution: While saving, populating external values with internal value only when personalized, else populate 
            'with original external value.
            If iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Range Or _
               iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Multiple Then
                lVHAttribute.ValueHighExtNC = lVarValue.GetValue.VarHighExt
                lVHAttribute.ValueLowExtNC = lVarValue.GetValue.VarLowExt
            Else
                lVHAttribute.ValueHighExtNC = lVarValue.GetValue.VarHighExt
                lVHAttribute.ValueLowExtNC = lVarValue.GetValue.VarLowExt
            End If
            ' For hierarchy variables, the node name comes from the high internal value, and the
            ' hierarchy name from the last value-help request, which is Nothing before the first
            ' request.
            If iVariable.VarType = com.sap.bi.et.analyzer.api.variables.BExVariable.VariableType.Hierarchy Then
                lVHAttribute.NodeIObjName = lVarValue.GetValue.HighInt
                lVHAttribute.HierName = pActiveHierName
                lVHAttribute.HierNameFlag = SELTLowHighFlag.FLAG_NOT_INITIAL
            End If

            lVHAttribute.InfoObjectName = iVariable.ObjectName
            lVHAttribute.ValueSign = lVarValue.GetValue.Sign
            lVHAttribute.ValueOperator = lVarValue.GetValue.Operator
            ' A between operator uses both bounds, so the high flag is set as well.
            If lVHAttribute.ValueOperator.Equals("BT") Then
                lVHAttribute.HighFlag = SELTLowHighFlag.FLAG_NOT_INITIAL
            End If
            lSelections.Add(lVHAttribute)
        Next

        pSelDropDown.SelectorContext = lContext
        pSelDropDown.Selections = lSelections
        CType(pSelDropDown.SelectorContext.SelectionObject, ISelAttribute).MetaDataLoaded = False

    End Sub

    ''' <summary>
    ''' Reapplied after every change in enabled state, so the tool tips follow the buttons.
    ''' </summary>
    Private Sub SetToolTip()
        ttpVariableScreen.SetToolTip(cmdDeleteVariant, BExVariableTexts.DeleteVariant)
        ttpVariableScreen.SetToolTip(cmdSaveVariant, BExVariableTexts.SaveVariant)
        ttpVariableScreen.SetToolTip(cmdSaveAs, BExVariableTexts.SaveAsNewVariant)
        ttpVariableScreen.SetToolTip(cmdProperties, BExVariableTexts.Properties)
        ttpVariableScreen.SetToolTip(cmdPersonalize, BExVariableTexts.PersonalizeVariables)
        ttpVariableScreen.SetToolTip(BExTechTextDisplay1, BExVariableTexts.DisplayKeyText)
    End Sub

    ''' <summary>
    ''' Applies the selected variant. The server returns a container filled with the variant's
    ''' values, which replaces pVariables, and the rows are rebuilt from it. Personalized variables
    ''' are switched to visible on the application properties, so they appear in this rebuild and in
    ''' later builds. The blank item and empty keys load nothing.
    ''' </summary>
    Private Sub SetValuesFromVariant()

        Dim lvariant As String
        Try
            ButtonsEnabled(False)

            pSelectedVariant = ""
            If cmbVariantList.SelectedItem.ToString() <> "" Then
                lvariant = CType(cmbVariantList.SelectedItem, ComboBoxEntry).Key
                If lvariant <> "" Then
                    pVariables = pVariables.SetVariantValues(lvariant)
                    pVariables.Application.Properties.ShowPersVariables = True
                    BuildScreenControls(True)
                End If
            End If
        Catch ex As BExApplication.BExConnectionLostException
            Me.DialogResult = DialogResult.Abort
            Me.Tag = ex
        Finally
            ButtonsEnabled(True)
            ' The description is restored only for a non-blank entry, so choosing the blank item
            ' leaves pSelectedVariant empty and turns off edit tracking.
            If cmbVariantList.SelectedItem.ToString() <> "" Then
                pSelectedVariant = CType(cmbVariantList.SelectedItem, ComboBoxEntry).ToString
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Writes what each row's control holds into its variable, replacing the previous values; this
    ''' must run before every server check, submit, save or value-help request. Labels are skipped,
    ''' while dropdowns and text boxes find their variable in Tag.
    ''' </summary>
    Private Sub SetVariableContainer()
        Dim lVariable As com.sap.bi.et.analyzer.api.variables.BExVariable
        Dim lcontrolToBeAttached As Control
        Dim ltxtVariable As TextBox
        Dim lSelector As selector.BExSelectorDialog.SelUICtrlDDBox
        Dim lSelection As ISelFullSelectedValue
        Dim lSelections As ISelFullSelectedValues
        Dim lVariableValue As BExValues.VariableValue
        Dim lPresKey As String

        Dim lIENUM As System.Collections.IEnumerator

        For Each lcontrolToBeAttached In pnlAreaMiddle.Controls
            If TypeOf (lcontrolToBeAttached) Is selector.BExSelectorDialog.SelUICtrlDDBox Then
                lSelector = CType(lcontrolToBeAttached, selector.BExSelectorDialog.SelUICtrlDDBox)
                lVariable = CType(lSelector.Tag, com.sap.bi.et.analyzer.api.variables.BExVariable)

                lVariable.VariableValues.RemoveAll()
                lPresKey = GetPresentationKey(lVariable.Name)
                ' Remove followed by Add overwrites the variable's stored display format in the
                ' shared table.
                If SessionValues.ContainsKey(lPresKey) Then
                    SessionValues.Remove(lPresKey)
                End If
                SessionValues.Add(lPresKey, lSelector.SelectorContext.DisplayFormat)
                If lSelector.Selections IsNot Nothing AndAlso lSelector.Selections.Count > 0 Then

                    lSelections = lSelector.Selections
                    lIENUM = lSelections.GetEnumerator
                    While lIENUM.MoveNext()
                        lSelection = CType(lIENUM.Current, ISelFullSelectedValue)
                        lVariableValue = New BExValues.VariableValue
                        lVariableValue.HighInt = lSelection.ValueHighIntNC

                        lVariableValue.LowInt = lSelection.ValueLowIntNC

                        lVariableValue.VarLowText = lSelection.ValueLowText
                        lVariableValue.VarHighText = lSelection.ValueHighText
                        lVariableValue.Operator = lSelection.ValueOperator

                        'SAP Note [1642937] - Checking variable value returns an exception in MDB.
                        'Issue: While saving, populating external values with internal value when not personalized. On Checking, exception is thrown.
                        'Solution: While saving, populating external values with internal value only when personalized, else populate 
                        'with original external value.
                        If lVariable.ParameterSelection = BExVariable.VariableParameterSelection.Range Or _
                         lVariable.ParameterSelection = BExVariable.VariableParameterSelection.Multiple Then
                            ' Range and Multiple keep the internal values read above and take
                            ' their external values from the NC fields.
                            lVariableValue.VarHighExt = lSelection.ValueHighExtNC
                            lVariableValue.VarLowExt = lSelection.ValueLowExtNC

                        Else
                            ' For every other parameter selection, the internal values are also
                            ' overwritten with the external NC values.
                            lVariableValue.HighInt = lSelection.ValueHighExtNC
                            lVariableValue.LowInt = lSelection.ValueLowExtNC
                            lVariableValue.VarHighExt = lSelection.ValueHighExtNC
                            lVariableValue.VarLowExt = lSelection.ValueLowExtNC
                        End If
                        lVariableValue.Sign = lSelection.ValueSign
                        lVariableValue.VarID = lVariable.Name
                        lVariableValue.VarHandle = lVariable.Handle
                        If lVariable.VarType = com.sap.bi.et.analyzer.api.variables.BExVariable.VariableType.Hierarchy Then
                            ' Hierarchy variables store the node name as the high value,
                            ' overriding the value set above.
                            lVariableValue.HighInt = lSelection.NodeIObjName
                        End If
                        lVariable.VariableValues.AddValue(lVariableValue)

                    End While

                Else
                    ' An empty dropdown still yields one value: an including equals entry with
                    ' empty bounds.
                    lVariableValue = New BExValues.VariableValue
                    lVariableValue.HighInt = ""
                    lVariableValue.LowInt = ""
                    lVariableValue.Operator = "EQ"
                    lVariableValue.VarHighExt = ""
                    lVariableValue.VarLowExt = ""
                    lVariableValue.Sign = "I"
                    lVariableValue.VarID = lVariable.Name
                    lVariableValue.VarHandle = lVariable.Handle
                    lVariableValue.HighInt = ""

                    lVariable.VariableValues.AddValue(lVariableValue)
                End If
            ElseIf TypeOf (lcontrolToBeAttached) Is TextBox Then
                ' A text box row stores its raw text as both the low internal and the low external
                ' value.
                ltxtVariable = CType(lcontrolToBeAttached, TextBox)
                lVariable = CType(ltxtVariable.Tag, com.sap.bi.et.analyzer.api.variables.BExVariable)
                lVariable.VariableValues.RemoveAll()
                lVariableValue = New BExValues.VariableValue
                lVariableValue.VarID = lVariable.Name
                lVariableValue.VarHandle = lVariable.Handle
                lVariableValue.LowInt = ltxtVariable.Text
                lVariableValue.VarLowExt = ltxtVariable.Text
                lVariable.VariableValues.AddValue(lVariableValue)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Opens the documentation for this screen through the shell; any failure is only traced.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            Dim lTopID As BExURLServices.BExTopic = BExURLServices.BExTopic.VariableScreen
            Dim lLanguage As String = ""
            Dim lErrorMessageT As RSR_XLS_RFC.BICS_PROV_T_MESSAGE = Nothing
            Dim lDocuUrl As String = BExURLServices.GetDocuUrl(lTopID, lLanguage, lErrorMessageT)
            System.Diagnostics.Process.Start(lDocuUrl)

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine("Failed in invoking the help")
        End Try
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSaveAs.Click
        SaveAsVariant()
    End Sub

    Private Sub cmdPersonalize_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles cmdPersonalize.Click
        PersonalizeVariables()
    End Sub

    Private Sub cmdProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProperties.Click
        InvokeProperties()
    End Sub

    Private Sub pcbPersonalized_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles pcbPersonalized.Click
        PersonalizeVariables()
    End Sub

    Private Sub pcbProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcbProperties.Click
        InvokeProperties()
    End Sub

    Private Sub pcbSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcbSaveAs.Click
        ' Save As Variant
        SaveAsVariant()
    End Sub

    ''' <summary>
    ''' Personalize Variables
    ''' </summary>
    Private Sub PersonalizeVariables()

        Dim lvariable As com.sap.bi.et.analyzer.api.variables.BExVariable
        Dim lcontrolToBeAttached As Control
        Dim ltxtVariable As TextBox
        Dim lSelector As selector.BExSelectorDialog.SelUICtrlDDBox
        Dim lSelection As ISelFullSelectedValue
        Dim lSelections As ISelFullSelectedValues
        Dim lDlgBExVarPers As BExVarPersonalize
        Dim lVariableSelections As BExVarPersonalize.VariableSelections
        Dim lNewSelections As ISelFullSelectedValues
        Dim lPersonalizeValues As Collections.Hashtable
        Try

            ' The check runs first and rebuilds the rows, so the controls collected below are the
            ' fresh ones. A lost connection sets Abort, but the method still continues to the
            ' message test.
            Call CheckVariables()
        Catch ex As BExApplication.BExConnectionLostException
            Me.Tag = ex
            Me.DialogResult = DialogResult.Abort
        End Try
        Dim lIENUM As System.Collections.IEnumerator
        ' Personalization proceeds only when the check produced no messages at all, warnings
        ' included.
        If VariableContainer.Messages.Count <= 0 Then
            Try
                lPersonalizeValues = New System.Collections.Hashtable
                ' Each row's variable maps to its current selection set in the table that is
                ' passed to the personalization dialog.
                lIENUM = pnlAreaMiddle.Controls.GetEnumerator
                While lIENUM.MoveNext()
                    lcontrolToBeAttached = CType(lIENUM.Current, System.Windows.Forms.Control)
                    If TypeOf (lcontrolToBeAttached) Is selector.BExSelectorDialog.SelUICtrlDDBox Then
                        lSelector = CType(lcontrolToBeAttached, selector.BExSelectorDialog.SelUICtrlDDBox)
                        lvariable = CType(lSelector.Tag, com.sap.bi.et.analyzer.api.variables.BExVariable)
                        lSelections = lSelector.Selections()
                        lVariableSelections = New BExVarPersonalize.VariableSelections
                        lVariableSelections.Variable = lvariable
                        lVariableSelections.Selections = lSelections
                        lPersonalizeValues.Add(lvariable, lVariableSelections)
                    ElseIf TypeOf (lcontrolToBeAttached) Is TextBox Then
                        ' A text box's text becomes a single selection, with the text as both low
                        ' text and low internal value.
                        ltxtVariable = CType(lcontrolToBeAttached, TextBox)
                        lvariable = CType(ltxtVariable.Tag, com.sap.bi.et.analyzer.api.variables.BExVariable)
                        lNewSelections = New SelSelectedValues("dummy")

                        lSelection = New SelSelectedValue()
                        lSelection.ValueLowText = ltxtVariable.Text

                        lSelection.ValueLowInt = ltxtVariable.Text
                        lNewSelections.Add(lSelection)
                        lVariableSelections = New BExVarPersonalize.VariableSelections
                        lVariableSelections.Variable = lvariable
                        lVariableSelections.Selections = lNewSelections
                        lPersonalizeValues.Add(lvariable, lVariableSelections)
                    End If
                End While

                lDlgBExVarPers = New BExVarPersonalize(pVariables, lPersonalizeValues, Me)
                ' After the dialog succeeds, personalized variables may now be hidden, so the rows
                ' and variants are rebuilt.
                If lDlgBExVarPers.ShowDialog() = DialogResult.OK Then
                    BuildScreenControls(True)
                    LoadVariants()
                End If

            Catch ex As Exception
                ' Any failure here, including Hashtable.Add rejecting a variable already in the
                ' table, ends the dialog with Abort.
                Me.DialogResult = DialogResult.Abort
                Me.Tag = ex
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Invoke Properties dialog
    ''' </summary>
    Private Sub InvokeProperties()

        ' Needs a selected variant entry; the dialog opens with that entry's description and key
        ' so it can edit the variant.
        If cmbVariantList.SelectedItem Is Nothing Then
            Exit Sub
        End If

        Try
            ButtonsEnabled(False)

            SetVariableContainer()
            ' Any message, even a warning, stops the method after being shown; Exit Sub still runs
            ' Finally.
            pVariables.CheckVariables(True)
            If pVariables.Messages.Count > 0 Then
                DisplayErrors()
                Exit Sub
            End If

            Dim lCboBox As ComboBoxEntry = CType(cmbVariantList.SelectedItem, ComboBoxEntry)
            Dim lVariableText As String = lCboBox.ToString()
            Dim lVariable As String = lCboBox.Key

            Dim lDlgSaveAs As New BExSaveVariant(pVariables, Me, lVariableText, lVariable)
            If lDlgSaveAs.ShowDialog() = DialogResult.OK Then
                LoadVariants()
            End If
        Catch ex As BExApplication.BExConnectionLostException
            Me.DialogResult = DialogResult.Abort
            Me.Tag = ex
        Finally
            ButtonsEnabled(True)
        End Try

    End Sub

    ''' <summary>
    ''' Checks the current values, then opens the Save As dialog to store them under a new variant.
    ''' When the check leaves messages, these are shown and the screen is rebuilt instead. A
    ''' client-side exception is traced and any messages are shown; the buttons are re-enabled in
    ''' every case.
    ''' </summary>
    Private Sub SaveAsVariant()

        Dim lDlgSaveAs As BExSaveVariant

        Try
            Call ButtonsEnabled(False)

            SetVariableContainer()
            Try
                pVariables.CheckVariables(True)
                If pVariables.Messages.Count > 0 Then
                    pSelChanged = False
                    DisplayErrors()
                    BuildScreenControls(True)
                    LoadVariants()
                Else

                    lDlgSaveAs = New BExSaveVariant(pVariables, Me)
                    If lDlgSaveAs.ShowDialog() = DialogResult.OK Then
                        pSelChanged = False
                        LoadVariants()
                    End If
                End If

            Catch ex As BExApplication.BExConnectionLostException
                Me.DialogResult = DialogResult.Abort
                Me.Tag = ex
            Catch ex As BExApplication.BExClientSideException
                Trace.WriteLine("BExVarScreen.SaveAsVariant: " & ex.Message)
                If pVariables.Messages.Count > 0 Then
                    pSelChanged = False
                    DisplayErrors()
                End If
            End Try

        Finally
            Call ButtonsEnabled(True)
        End Try


    End Sub

    ''' <summary>
    ''' Maps the chosen display mode to a selector format and applies it to every dropdown.
    ''' pDisplayMode takes the format of the last dropdown handled, so rows built later use the same
    ''' mode; with no dropdown it stays as it was.
    ''' </summary>
    Private Sub BExTechTextDisplay1_DisplayModeChanged(ByVal iMode As _
             BExTechTextDisplay.DisplayMode) Handles BExTechTextDisplay1.DisplayModeChanged
        Dim lControl As Control
        Dim lIENUM As System.Collections.IEnumerator
        Dim lSelector As selector.BExSelectorDialog.SelUICtrlDDBox
        lIENUM = pnlAreaMiddle.Controls.GetEnumerator
        While lIENUM.MoveNext()
            lControl = CType(lIENUM.Current, System.Windows.Forms.Control)
            If TypeOf (lControl) Is selector.BExSelectorDialog.SelUICtrlDDBox Then
                lSelector = CType(lControl, selector.BExSelectorDialog.SelUICtrlDDBox)
                Select Case iMode
                    Case BExTechTextDisplay.DisplayMode.Key
                        lSelector.ChangeDisplayFormat(SELTPresentation.SELPresKey)
                    Case BExTechTextDisplay.DisplayMode.Text
                        lSelector.ChangeDisplayFormat(SELTPresentation.SELPresTxt)
                    Case BExTechTextDisplay.DisplayMode.KeyText
                        lSelector.ChangeDisplayFormat(SELTPresentation.SELPresKeyTxt)
                    Case BExTechTextDisplay.DisplayMode.TextKey
                        lSelector.ChangeDisplayFormat(SELTPresentation.SELPresTxtKey)
                End Select
                pDisplayMode = lSelector.SelectorContext.DisplayFormat
            End If
        End While
    End Sub

    ''' <summary>
    ''' List item of the variant combo box. Key is the variant's key used in server calls, and Text
    ''' is its description, which the combo box shows because it displays ToString. Changed marks
    ''' the entry that SetChangedFalse looks for and clears.
    ''' </summary>
    Private Class ComboBoxEntry
        Private pKey As String
        Private pText As String
        Private pChanged As Boolean

        Public ReadOnly Property Key() As String
            Get
                Return pKey
            End Get
        End Property

        Public Property Changed() As Boolean
            Get
                Return pChanged
            End Get
            Set(ByVal Value As Boolean)
                pChanged = Value
            End Set
        End Property

        ''' <summary>
        ''' Combobox Entry
        ''' </summary>
        Public Sub New(ByVal iKey As String, ByVal iText As String)
            MyBase.New()
            pKey = iKey
            pText = iText
        End Sub

        Public Property Text() As String
            Get
                Return pText
            End Get
            Set(ByVal Value As String)
                pText = Value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return pText
        End Function

    End Class

End Class
