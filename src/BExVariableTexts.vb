Imports com.sap.bi.et.Communication

''' <summary>
''' Localized captions for the variable screen. Each property asks BExTextPool.BWTextReport for one
''' entry of the RSR_BEXANALYZER_TEXT pool by id and passes the English wording along. Nothing is
''' cached here, so every read calls it again.
''' </summary>
Friend NotInheritable Class BExVariableTexts

    ''' <summary>
    ''' Each property here is Shared and ReadOnly, so callers read it straight off the class, for
    ''' example BExVariableTexts.AvailableVariants, with no instance. The class is Friend and
    ''' NotInheritable, so neither the captions nor their ids can be changed through a subclass.
    ''' </summary>
    Friend Shared ReadOnly Property AvailableVariants() As String
        Get
            ' Ids are strings, and each one names a single entry. Reusing or changing an id
            ' changes which text appears. Ids run from 117 to 163 without 156 to 159, and
            ' CommonVariables uses 184.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "117", "Available Variants")
        End Get
    End Property

    Friend Shared ReadOnly Property PersonalizeVariables() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "118", "Personalize Variables ...")
        End Get
    End Property

    Friend Shared ReadOnly Property Ok() As String
        Get
            ' The property is spelled Ok, but the wording passed is "OK" in capitals. Id 119 is a
            ' separate entry from Cancel's 124 and Help's 125.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "119", "OK")
        End Get
    End Property

    Friend Shared ReadOnly Property AvailableVariables() As String
        Get
            ' AvailableVariables (120) and PersonalizedVariables (121) name the two collections.
            ' The move captions at ids 129 and 130 name the same two collections, once in each
            ' direction.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "120", "Available Variables")
        End Get
    End Property

    Friend Shared ReadOnly Property PersonalizedVariables() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "121", "Personalized Variables")
        End Get
    End Property

    Friend Shared ReadOnly Property ModifySelections() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "122", "Modify Selections ...")
        End Get
    End Property

    Friend Shared ReadOnly Property Check() As String
        Get
            ' Check (123) and CheckErrors (150) are separate ids, so changing one leaves the other
            ' caption as it is.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "123", "Check")
        End Get
    End Property

    Friend Shared ReadOnly Property Cancel() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "124", "Cancel")
        End Get
    End Property

    Friend Shared ReadOnly Property Help() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "125", "Help")
        End Get
    End Property

    Friend Shared ReadOnly Property StartWithTheseValuesNextTime() As String
        Get
            ' Id 126 is a separate entry from the longer sentence at id 140. Editing the wording
            ' for one id leaves the other unchanged.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "126", "Start With These Values Next Time")
        End Get
    End Property

    Friend Shared ReadOnly Property DeleteVariant() As String
        Get
            ' DeleteVariant (127) and SaveVariant (128) are plain captions with no variant name.
            ' The name only appears in the text of the two parameterised properties further down.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "127", "Delete Variant")
        End Get
    End Property

    Friend Shared ReadOnly Property SaveVariant() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "128", "Save Variant")
        End Get
    End Property

    Friend Shared ReadOnly Property MovePersonalizedVariableToAvailableVariableCollection() As String
        Get
            ' The wording is passed as one sentence, word for word. The order of the two
            ' collection names is what tells this caption apart from id 130.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "129", "Move Personalized Variable to Available Variable Collection")
        End Get
    End Property

    Friend Shared ReadOnly Property MoveSelectedVariableToPersonalizedVariableCollection() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "130", "Move Selected Variable to Personalized Variable Collection")
        End Get
    End Property

    Friend Shared ReadOnly Property YouCanPersonalizeSingleVariablesWithASpecificSelection() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "131", "You can Personalize Single Variables With a Specific Selection")
        End Get
    End Property

    Friend Shared ReadOnly Property PersonalizedVariablesDoNotAppearOnAnyVariableScreensAnymore() As String
        Get
            ' The wording is a full sentence, not a short label. The same pool call carries both
            ' short captions and longer explanatory texts.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "132", "Personalized Variables do not Appear on any Variable Screens Anymore")
        End Get
    End Property

    Friend Shared ReadOnly Property SelectValuesForVariables() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "133", "Select Values for Variables")
        End Get
    End Property

    Friend Shared ReadOnly Property Selections() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "134", "Selections")
        End Get
    End Property

    Friend Shared ReadOnly Property Description() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "135", "Description")
        End Get
    End Property

    Friend Shared ReadOnly Property TechnicalName() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "136", "Technical Name")
        End Get
    End Property

    Friend Shared ReadOnly Property DoNotDisplayTechnicalNames() As String
        Get
            ' DoNotDisplayTechnicalNames (137) and DisplayTechnicalNamesAndDescriptions (138) use
            ' adjacent ids. Each still reads its own entry on every access.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "137", "Do Not Display Technical Names")
        End Get
    End Property

    Friend Shared ReadOnly Property DisplayTechnicalNamesAndDescriptions() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "138", "Display Technical Names and Desciptions")
        End Get
    End Property

    Friend Shared ReadOnly Property TheListOfVariantsForTheUser() As String
        Get
            ' Ids 139, 140 and 141 return sentences rather than short labels. The wording passed
            ' here is shown only as whatever BWTextReport returns for id 139.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "139", "The List of Variants for the User")
        End Get
    End Property

    Friend Shared ReadOnly Property IfThisIsCheckedWhenOkIsPressedThenTheValuesAreTakenAsTheDefaultVariantsForTheUser() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "140", "If this is Checked When OK is Pressed Then the Values are Taken as the Default Variants for the User")
        End Get
    End Property

    Friend Shared ReadOnly Property ShowPersonalizedVariablesInVariableScreen() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "141", "Show Personalized Variables in Variable Screen")
        End Get
    End Property

    ''' <summary>
    ''' The brackets are required because Default is a Visual Basic keyword.
    ''' </summary>
    Friend Shared ReadOnly Property [Default]() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "142", "Default")
        End Get
    End Property

    ''' <summary>
    ''' Key, Text, TextAndKey and KeyAndText are the four captions of the BExTechTextDisplay mode
    ''' menu, so changing them changes that menu.
    ''' </summary>
    Friend Shared ReadOnly Property Key() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "143", "Key")
        End Get
    End Property

    Friend Shared ReadOnly Property Text() As String
        Get
            ' The property is named Text but still reads id 144. Its wording is the single word
            ' "Text", the same word used inside the brackets of ids 145 and 146.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "144", "Text")
        End Get
    End Property

    ''' <summary>
    ''' The bracketed part is shown second: TextAndKey captions the TextKey mode, and KeyAndText
    ''' captions the KeyText mode.
    ''' </summary>
    Friend Shared ReadOnly Property TextAndKey() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "145", "Text [Key]")
        End Get
    End Property

    Friend Shared ReadOnly Property KeyAndText() As String
        Get
            ' Ids 145 and 146 differ only in which word comes first, so their wording must not be
            ' swapped.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "146", "Key [Text]")
        End Get
    End Property

    Friend Shared ReadOnly Property Type() As String
        Get
            ' Type (147), MessageClass (148) and MessageNumber (149) are consecutive ids. The pool
            ' call has the same form as the other plain captions.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "147", "Type")
        End Get
    End Property

    Friend Shared ReadOnly Property MessageClass() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "148", "Message Class")
        End Get
    End Property

    Friend Shared ReadOnly Property MessageNumber() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "149", "Message Number")
        End Get
    End Property

    Friend Shared ReadOnly Property CheckErrors() As String
        Get
            ' CheckErrors (150) and VariableValueErrors (151) are two separate entries. Reusing
            ' either id for a new caption would change the text wherever these properties are
            ' read.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "150", "Check Errors")
        End Get
    End Property

    Friend Shared ReadOnly Property VariableValueErrors() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "151", "Variable Value Errors")
        End Get
    End Property

    Friend Shared ReadOnly Property Name() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "152", "Name")
        End Get
    End Property

    Friend Shared ReadOnly Property SaveAsNewVariant() As String
        Get
            ' SaveAsNewVariant (153) and OverwriteExistingVariant (154) come right before the
            ' delete question at 155. Only 155 and 160 take a variant name.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "153", "Save as New Variant...")
        End Get
    End Property

    Friend Shared ReadOnly Property OverwriteExistingVariant() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "154", "Overwrite Existing Variant")
        End Get
    End Property

     ''' <summary>
     ''' The name is built into the English wording and also passed as a fourth argument. For "Q1"
     ''' the wording is "Do you want to delete the variant 'Q1'?".
     ''' </summary>
     Friend Shared ReadOnly Property DoYouWantToDeleteV1Variant(ByVal iVariantName As String) As String
        Get
            ' The name is joined into the wording with the & operator, which treats Nothing as an
            ' empty string. With Nothing, the wording becomes "Do you want to delete the variant
            ' ''?", and Nothing is still passed as the fourth argument. Because this property
            ' takes a parameter, every read needs a name, as in DoYouWantToDeleteV1Variant("Q1").
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "155", "Do you want to delete the variant '" & iVariantName & "'?", iVariantName)
        End Get
    End Property

     ''' <summary>
     ''' The English wording keeps its trailing space, e.g. "Variant 'Q1' already exists. " for
     ''' "Q1".
     ''' </summary>
     Friend Shared ReadOnly Property VariantAlreadyExists(ByVal iVariantName As String) As String
        Get
            ' The name is joined with & in the same way as at id 155. With an empty name the
            ' wording is "Variant '' already exists. ", and the trailing space stays because the
            ' text is passed unchanged.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "160", "Variant '" & iVariantName & "' already exists. ", iVariantName)
        End Get
    End Property

    Friend Shared ReadOnly Property DoYouWanttoOverwriteThisVariantWithTheCurrentSettings() As String
        Get
            ' Unlike ids 155 and 160, this question takes no variant name, so its wording does not
            ' say which variant it means. Its id, 161, comes right after 160.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "161", "Do you want to overwrite this variant with the current settings?")
        End Get
    End Property

    Friend Shared ReadOnly Property Properties() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "162", "Properties...")
        End Get
    End Property

    Friend Shared ReadOnly Property DisplayKeyText() As String
        Get
            ' Id 163 is the last id in the run that starts at 117. The slash in "Key/Text" is part
            ' of the wording passed in.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "163", "Display Key/Text")
        End Get
    End Property

    Friend Shared ReadOnly Property CommonVariables() As String
        Get
            ' The id is passed as the string "184" like every other id, not as a number. A new
            ' caption here needs an id that this class does not already use, so that it reads its
            ' own entry.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "184", "Common Variables")
        End Get
    End Property
End Class
