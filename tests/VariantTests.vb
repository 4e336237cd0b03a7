Imports System.Xml.Serialization
Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.analyzer.variablescreen
Imports com.sap.bi.et.selector.BExSelectorDialog

''' <summary>
''' Variants on the screen and in the save dialog, and the variant catalog class.
''' </summary>
Public Class VariantTests

    ''' <summary>
    ''' Runs iAction on the example's screen, then cancels it; returns the container.
    ''' </summary>
    Private Function Screen(ByVal iAction As Action(Of BExVarScreen)) As BExVariables
        ' A new example container for each call. Because the screen ends with Cancel, anything the
        ' tests later find stored got there through the variant buttons, not through OK.
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        ' The dialog result is not checked here, since the action always ends with Cancel.
        ShowScreen(lVariables, Sub(iScreen)
                                   iAction(iScreen)
                                   iScreen.cmdCancel.PerformClick()
                               End Sub)
        Return lVariables
    End Function

    ''' <summary>
    ''' Calls LoadVariants before reading Variants, whose values are descriptions and whose keys
    ''' serve as identifiers.
    ''' </summary>
    Private Function StoredVariants(ByVal iVariables As BExVariables) As List(Of String)
        iVariables.LoadVariants()
        Dim lDescriptions As New List(Of String)(iVariables.Variants.Values.Cast(Of String))
        ' Sorted so that assertions do not depend on the order of the Variants dictionary.
        lDescriptions.Sort()
        Return lDescriptions
    End Function

    <Fact>
    Public Sub ChoosingAVariantFillsTheScreenWithItsValues()
        Dim lShown As New List(Of String)
        Screen(Sub(iScreen)
                   ' Choosing the variant fills the rows with its values, France and Retail.
                   Choose(iScreen.cmbVariantList, "Quarter 1")
                   lShown.Add(Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG")))
                   lShown.Add(Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZDIVISION")))
                   ' With a variant chosen and nothing changed yet, Delete and Properties are
                   ' enabled but Save variant is not.
                   Assert.True(iScreen.cmdDeleteVariant.Enabled AndAlso iScreen.cmdProperties.Enabled)
                   Assert.False(iScreen.cmdSaveVariant.Enabled)
                   ' Spain is typed and the choice is then cleared. The screen keeps the typed
                   ' Spain rather than reverting, and Delete and Properties are disabled with no
                   ' variant chosen.
                   Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "3000")
                   Choose(iScreen.cmbVariantList, "")
                   lShown.Add(Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG")))
                   Assert.False(iScreen.cmdDeleteVariant.Enabled OrElse iScreen.cmdProperties.Enabled)
               End Sub)
        Assert.Equal(New String() {"France", "Retail", "Spain"}, lShown)
    End Sub

    <Fact>
    Public Sub SaveVariantIsEnabledByAChangedValueAndSavesIt()
        Dim lEnabled As New List(Of Boolean)
        Dim lShown As String = Nothing
        Screen(Sub(iScreen)
                   Choose(iScreen.cmbVariantList, "Quarter 1")
                   ' France is the variant's own value, so picking it leaves Save variant
                   ' disabled. Picking Spain then enables it, which shows the button compares
                   ' against the variant's values rather than reacting to any pick.
                   Pick(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "France")
                   lEnabled.Add(iScreen.cmdSaveVariant.Enabled)
                   Pick(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "Spain")
                   lEnabled.Add(iScreen.cmdSaveVariant.Enabled)
                   ' After saving, the variant stays selected. Switching to the empty entry and
                   ' back reloads it, and it now shows Spain.
                   iScreen.cmdSaveVariant.PerformClick()
                   Assert.Equal("Quarter 1", iScreen.cmbVariantList.Text)
                   Choose(iScreen.cmbVariantList, "")
                   Choose(iScreen.cmbVariantList, "Quarter 1")
                   lShown = Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"))
               End Sub)
        Assert.Equal(New Boolean() {False, True}, lEnabled)
        Assert.Equal("Spain", lShown)
    End Sub

    ''' <summary>
    ''' Save as saves a new variant and selects it; after overwriting a variant, the variant list
    ''' takes a typed letter.
    ''' </summary>
    <Fact>
    Public Sub SaveAsSavesANewVariantAndSelectsIt()
        Dim lShown As New List(Of String)
        Dim lVariables As BExVariables = Screen(Sub(iScreen)
                                                    ' Each answer is registered before the click that
                                                    ' opens the dialog. This first Save as is cancelled
                                                    ' and adds nothing, which is why storage ends with
                                                    ' only two variants.
                                                    Answer(Of BExSaveVariant)(Sub(iDialog) iDialog.cmdCancel.PerformClick())
                                                    iScreen.cmdSaveAs.PerformClick()
                                                    ' Typed before saving, so the new variant captures
                                                    ' Spain.
                                                    Type(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG"), "3000")
                                                    Answer(Of BExSaveVariant)(Sub(iDialog)
                                                                                  iDialog.txtVariantName.Text = "Spain only"
                                                                                  iDialog.cmdOk.PerformClick()
                                                                              End Sub)
                                                    iScreen.cmdSaveAs.PerformClick()
                                                    Assert.Equal("Spain only", iScreen.cmbVariantList.Text)
                                                    ' Sorted for comparison. The empty entry, the choice
                                                    ' of no variant, is listed along with the variants.
                                                    Assert.Equal(New String() {"", "Quarter 1", "Spain only"}, Entries(iScreen.cmbVariantList).OrderBy(Function(iText) iText).ToArray())

                                                    ' Lyon is picked, then "Quarter 1" is overwritten
                                                    ' through Save as. Quarter 1 later shows Spain and
                                                    ' Lyon, so it takes all current values, not only the
                                                    ' changed one.
                                                    Pick(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZPLANT"), "Lyon")
                                                    Answer(Of BExSaveVariant)(Sub(iDialog)
                                                                                  iDialog.rdbOverwrite.Checked = True
                                                                                  Choose(iDialog.cbxVariants, "Quarter 1")
                                                                                  iDialog.cmdOk.PerformClick()
                                                                              End Sub)
                                                    iScreen.cmdSaveAs.PerformClick()
                                                    ' Focuses the variant list so the presses reach it:
                                                    ' "s" selects "Spain only" and "q" selects "Quarter
                                                    ' 1", and each selection loads that variant's
                                                    ' values.
                                                    iScreen.cmbVariantList.Select()
                                                    For Each lKey As Char In "sq"
                                                        Press(iScreen, lKey)
                                                        lShown.Add(iScreen.cmbVariantList.Text & ": " & Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZSALESORG")) & ", " & Shown(Row(Of SelUICtrlDDBox)(iScreen.pnlAreaMiddle, "ZPLANT")))
                                                    Next
                                                End Sub)
        ' "Spain only" still shows Hamburg, the plant before Lyon was picked, so overwriting
        ' Quarter 1 left the new variant untouched.
        Assert.Equal(New String() {"Spain only: Spain, Hamburg", "Quarter 1: Spain, Lyon"}, lShown)
        Assert.Equal(New String() {"Quarter 1", "Spain only"}, StoredVariants(lVariables))
        ' Finds the key whose description is "Spain only" and applies it to the container.
        ' ZSALESORG then reads 3000, which shows that the saved value was kept.
        lVariables.SetVariantValues(lVariables.Variants.Keys.Cast(Of String).First(Function(iKey) CStr(lVariables.Variants(iKey)) = "Spain only"))
        Assert.Equal("I EQ 3000", Values(lVariables, "ZSALESORG"))
    End Sub

    <Fact>
    Public Sub DeleteAsksAndDeletesOnlyOnYes()
        Dim lQuestions As New Text.StringBuilder
        Dim lVariables As BExVariables = Screen(Sub(iScreen)
                                                    Choose(iScreen.cmbVariantList, "Quarter 1")
                                                    ' The answer is set before each click. The
                                                    ' StringBuilder collects the text of both prompts,
                                                    ' so the final assertion sees the question twice,
                                                    ' joined with no separator.
                                                    AnswerMessageBox(DialogResult.No, lQuestions)
                                                    ' Answering No leaves the variant in the list.
                                                    iScreen.cmdDeleteVariant.PerformClick()
                                                    Assert.Contains("Quarter 1", Entries(iScreen.cmbVariantList))
                                                    AnswerMessageBox(DialogResult.Yes, lQuestions)
                                                    iScreen.cmdDeleteVariant.PerformClick()
                                                    Assert.DoesNotContain("Quarter 1", Entries(iScreen.cmbVariantList))
                                                End Sub)
        Assert.Equal("Do you want to delete the variant 'Quarter 1'?Do you want to delete the variant 'Quarter 1'?", lQuestions.ToString())
        ' After the Yes, nothing remains stored, so Quarter 1 was the example's only variant.
        Assert.Empty(StoredVariants(lVariables))
    End Sub

    <Fact>
    Public Sub PropertiesOpenTheSaveDialogOnTheChosenVariant()
        Dim lVariables As BExVariables = Screen(Sub(iScreen)
                                                    Choose(iScreen.cmbVariantList, "Quarter 1")
                                                    ' The dialog that Properties opens is filled from
                                                    ' the chosen variant: its name, overwrite selected,
                                                    ' and Quarter 1 as the target. Switching to New with
                                                    ' "Q2 copy" adds a copy, and Quarter 1 stays stored
                                                    ' beside it.
                                                    Answer(Of BExSaveVariant)(Sub(iDialog)
                                                                                  Assert.Equal("Quarter 1", iDialog.txtVariantName.Text)
                                                                                  Assert.True(iDialog.rdbOverwrite.Checked)
                                                                                  Assert.Equal("Quarter 1", iDialog.cbxVariants.Text)
                                                                                  iDialog.rdbNew.Checked = True
                                                                                  iDialog.txtVariantName.Text = "Q2 copy"
                                                                                  iDialog.cmdOk.PerformClick()
                                                                              End Sub)
                                                    iScreen.cmdProperties.PerformClick()
                                                End Sub)
        Assert.Equal(New String() {"Q2 copy", "Quarter 1"}, StoredVariants(lVariables))
    End Sub

    ''' <summary>
    ''' OK needs a name, or a chosen variant when overwriting; overwrite is off without variants;
    ''' overwriting replaces the chosen variant.
    ''' </summary>
    <Fact>
    Public Sub TheSaveDialogEnablesOkAndOverwritesAsItShould()
        Dim lVariables As BExVariables = example.Program.CreateContainer()
        ' The dialog is built directly on a screen that is never shown, so only the dialog's own
        ' enabling and saving are exercised.
        Dim lDialog As New BExSaveVariant(lVariables, New BExVarScreen(lVariables))
        Answer(Of BExSaveVariant)(Sub(iDialog)
                                      Assert.False(iDialog.cmdOk.Enabled)
                                      ' A name made only of spaces keeps OK disabled, just like an
                                      ' empty one.
                                      iDialog.txtVariantName.Text = "  "
                                      Assert.False(iDialog.cmdOk.Enabled)
                                      iDialog.txtVariantName.Text = "Q3"
                                      Assert.True(iDialog.cmdOk.Enabled)
                                      ' With overwrite selected, a name is not enough: OK stays
                                      ' disabled until a target variant is chosen.
                                      iDialog.rdbOverwrite.Checked = True
                                      Assert.False(iDialog.cmdOk.Enabled)
                                      Choose(iDialog.cbxVariants, "Quarter 1")
                                      Assert.True(iDialog.cmdOk.Enabled)
                                      iDialog.cmdOk.PerformClick()
                                  End Sub)
        Assert.Equal(DialogResult.OK, Show(lDialog))
        ' Overwriting replaces the chosen variant, so only "Quarter 1" is stored and no "Q3" is
        ' added.
        Assert.Equal(New String() {"Quarter 1"}, StoredVariants(lVariables))

        ' A container built on a new BExApplication instead of the example, so it has no variants
        ' for the dialog to list.
        Dim lEmpty As New BExVariables(New BExApplication)
        ' Starts True so that the assertion fails if the handler never runs.
        Dim lOverwrite As Boolean = True
        Answer(Of BExSaveVariant)(Sub(iDialog)
                                      lOverwrite = iDialog.rdbOverwrite.Enabled
                                      iDialog.cmdCancel.PerformClick()
                                  End Sub)
        Show(New BExSaveVariant(lEmpty, New BExVarScreen(lEmpty)))
        Assert.False(lOverwrite)
    End Sub

    <Fact>
    Public Sub TheVariantCatalogReadsAVariantsDocument()
        ' Two catalog entries: one with PARAMNM, TXTLG and PERSONAL, and one with PARAMNM only.
        Dim lDocument As String = "<VARIANTS><T_CATALOG>" & _
            "<RSR_S_PARA_CATALOG><PARAMNM>V1</PARAMNM><TXTLG>Quarter 1</TXTLG><PERSONAL>X</PERSONAL></RSR_S_PARA_CATALOG>" & _
            "<RSR_S_PARA_CATALOG><PARAMNM>V2</PARAMNM></RSR_S_PARA_CATALOG>" & _
            "</T_CATALOG></VARIANTS>"
        ' Deserialized with XmlSerializer directly, so the test covers the class's XML mapping:
        ' each RSR_S_PARA_CATALOG element under T_CATALOG becomes one item of Variants, in
        ' document order.
        Dim lCatalog As BExVarDeSer.BExDeSer_VariantCatalog = CType(New XmlSerializer(GetType(BExVarDeSer.BExDeSer_VariantCatalog)).Deserialize(New IO.StringReader(lDocument)), BExVarDeSer.BExDeSer_VariantCatalog)
        Assert.Equal(2, lCatalog.Variants.Length)
        Assert.Equal("V1", lCatalog.Variants(0).Paramnm)
        Assert.Equal("Quarter 1", lCatalog.Variants(0).TxtLg)
        Assert.Equal("X", lCatalog.Variants(0).Personal)
        Assert.Equal("V2", lCatalog.Variants(1).Paramnm)
        ' A missing TXTLG element leaves TxtLg as Nothing, not an empty string.
        Assert.Null(lCatalog.Variants(1).TxtLg)
    End Sub

End Class
