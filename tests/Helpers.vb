Imports System.Reflection
Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.analyzer.variablescreen

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the dialogs as a user would: answers a modal form when it shows, finds a variable's row
''' and raises the events a mouse or keyboard would.
''' </summary>
Friend Module Helpers

    Private pFailure As Exception

    ''' <summary>
    ''' Runs iAction once on the first shown form of type T (that iWhere takes), from a timer of
    ''' the UI thread, so a modal dialog can be answered. A failure closes the form and is thrown
    ''' by Show.
    ''' </summary>
    Friend Sub Answer(Of T As Form)(ByVal iAction As Action(Of T), Optional ByVal iWhere As Func(Of Form, Boolean) = Nothing)
        Dim lTimer As New Timer
        lTimer.Interval = 50
        AddHandler lTimer.Tick, Sub()
                                    For Each lForm As Form In Application.OpenForms
                                        If TypeOf lForm Is T AndAlso lForm.Visible AndAlso (iWhere Is Nothing OrElse iWhere(lForm)) Then
                                            lTimer.Stop()
                                            lTimer.Dispose()
                                            Try
                                                iAction(CType(lForm, T))
                                            Catch lException As Exception
                                                pFailure = lException
                                                lForm.Close()
                                            End Try
                                            Exit For
                                        End If
                                    Next
                                End Sub
        lTimer.Start()
    End Sub

    ''' <summary>
    ''' Answers Mono's message box, keeping its text.
    ''' </summary>
    Friend Sub AnswerMessageBox(ByVal iAnswer As DialogResult, ByVal eText As Text.StringBuilder)
        Answer(Of Form)(Sub(iForm)
                            eText.Append(iForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(iForm))
                            iForm.DialogResult = iAnswer
                        End Sub, Function(iForm) iForm.GetType().Name = "MessageBoxForm")
    End Sub

    ''' <summary>
    ''' Shows a form modally, as the host does, and returns its answer; throws what failed in
    ''' an answer, and closes every form left open after 10 seconds.
    ''' </summary>
    Friend Function Show(ByVal iForm As Form) As DialogResult
        Dim lWatchdog As New Timer
        lWatchdog.Interval = 10000
        AddHandler lWatchdog.Tick, Sub()
                                       lWatchdog.Stop()
                                       pFailure = New TimeoutException("a dialog stayed open")
                                       For Each lForm As Form In New ArrayList(Application.OpenForms)
                                           lForm.Close()
                                       Next
                                   End Sub
        lWatchdog.Start()
        pFailure = Nothing
        Dim lResult As DialogResult = iForm.ShowDialog()
        lWatchdog.Dispose()
        If pFailure IsNot Nothing Then Throw New Exception("answering a dialog failed", pFailure)
        Return lResult
    End Function

    ''' <summary>
    ''' Shows the screen on the variables as the host does, runs iAction on it once it shows and
    ''' returns its answer; iAction, or the screen itself, closes it.
    ''' </summary>
    Friend Function ShowScreen(ByVal iVariables As BExVariables, ByVal iAction As Action(Of BExVarScreen)) As DialogResult
        Answer(Of BExVarScreen)(iAction)
        Return Show(New BExVarScreen(iVariables))
    End Function

    ''' <summary>
    ''' The control of type T whose Tag is the variable with that name.
    ''' </summary>
    Friend Function Row(Of T As Control)(ByVal iParent As Control, ByVal iName As String) As T
        For Each lControl As Control In iParent.Controls
            If TypeOf lControl Is T AndAlso TypeOf lControl.Tag Is BExVariable AndAlso CType(lControl.Tag, BExVariable).Name = iName Then Return CType(lControl, T)
        Next
        Return Nothing
    End Function

    Friend Function Variable(ByVal iVariables As BExVariables, ByVal iName As String) As BExVariable
        For Each lVariable As BExVariable In iVariables
            If lVariable.Name = iName Then Return lVariable
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The values of a variable as "sign op low high", joined by "|".
    ''' </summary>
    Friend Function Values(ByVal iVariables As BExVariables, ByVal iName As String) As String
        Dim lLines As New List(Of String)
        For Each lValue As BExValue In Variable(iVariables, iName).VariableValues
            lLines.Add(Trim(lValue.GetValue.Sign & " " & lValue.GetValue.Operator & " " & lValue.GetValue.LowInt & " " & lValue.GetValue.HighInt))
        Next
        Return String.Join("|", lLines)
    End Function

    ''' <summary>
    ''' Calls a protected On... method, as the control does on a click, key or focus change.
    ''' </summary>
    Friend Sub Raise(ByVal iTarget As Object, ByVal iMethod As String, Optional ByVal iEventArgs As EventArgs = Nothing)
        Dim lMethod As MethodInfo = Nothing
        Dim lType As Type = iTarget.GetType()
        Do While lMethod Is Nothing
            lMethod = lType.GetMethod(iMethod, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            lType = lType.BaseType
        Loop
        lMethod.Invoke(iTarget, New Object() {If(iEventArgs, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' Presses a character key as the keyboard does: on the control that has the focus.
    ''' </summary>
    Friend Sub Press(ByVal iParent As Control, ByVal iKey As Char)
        For Each lControl As Control In iParent.Controls
            If lControl.Focused Then Raise(lControl, "OnKeyPress", New KeyPressEventArgs(iKey))
            Press(lControl, iKey)
        Next
    End Sub

    ''' <summary>
    ''' Opens a dropdown's list and returns it.
    ''' </summary>
    Friend Function OpenList(ByVal iDropDown As Control) As ComboBox
        Dim lComboBox As ComboBox = CType(iDropDown.Controls(0), ComboBox)
        Raise(lComboBox, "OnDropDown")
        Return lComboBox
    End Function

    ''' <summary>
    ''' Opens a dropdown's list and picks the entry that starts with that text.
    ''' </summary>
    Friend Sub Pick(ByVal iDropDown As Control, ByVal iText As String)
        Dim lComboBox As ComboBox = OpenList(iDropDown)
        For lIdx As Integer = 0 To lComboBox.Items.Count - 1
            If lComboBox.Items(lIdx).ToString().StartsWith(iText) Then lComboBox.SelectedIndex = lIdx
        Next
        Raise(lComboBox, "OnSelectionChangeCommitted")
    End Sub

    ''' <summary>
    ''' Enters a dropdown, types entries into it and leaves it.
    ''' </summary>
    Friend Sub Type(ByVal iDropDown As Control, ByVal iText As String)
        Dim lComboBox As ComboBox = CType(iDropDown.Controls(0), ComboBox)
        Raise(lComboBox, "OnEnter")
        lComboBox.Text = iText
        Raise(lComboBox, "OnValidated")
    End Sub

    Friend Function Shown(ByVal iDropDown As Control) As String
        Return iDropDown.Controls(0).Text
    End Function

    ''' <summary>
    ''' Chooses the combo box entry shown as that text.
    ''' </summary>
    Friend Sub Choose(ByVal iComboBox As ComboBox, ByVal iText As String)
        iComboBox.SelectedIndex = Entries(iComboBox).IndexOf(iText)
    End Sub

    Friend Function Entries(ByVal iComboBox As ComboBox) As List(Of String)
        Dim lEntries As New List(Of String)
        For Each lItem As Object In iComboBox.Items
            lEntries.Add(lItem.ToString())
        Next
        Return lEntries
    End Function

End Module
