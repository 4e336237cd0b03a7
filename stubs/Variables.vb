' Stand-in for the analyzer's variable API (com.sap.bi.et.analyzer.api.variables), an outside
' assembly that can't be had. The container also stands in for the reporting server: it keeps the
' variables and their values, checks and submits them, and keeps master data, hierarchies, variants
' and personalization in memory. Only the members the dialogs and the host call are here.

Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.selector.api

Namespace com.sap.bi.et.analyzer.api.variables

    ''' <summary>
    ''' The variables of the open queries, keyed by VarKey, and the server calls on them.
    ''' </summary>
    Public Class BExVariables
        Implements IEnumerable

        ''' <summary>
        ''' The reporting server's master data, one per process: InfoObject to a SortedList of key
        ''' and text; InfoObject to its ActiveHierarchy list; hierarchy name to its nodes.
        ''' </summary>
        Private Shared pMasterData As New Hashtable
        Private Shared pHierarchies As New Hashtable
        Private Shared pHierarchyNodes As New Hashtable

        Private pVariables As New SortedList
        Private pApplication As BExApplication
        Private pMessages As New BExMessages
        Private pSubmitted As Boolean
        Private pVariants As Hashtable
        Private pStoredVariants As New Hashtable
        Private pVariantCount As Integer
        Private pConnected As Boolean = True

        ''' <summary>
        ''' A hierarchy of an InfoObject; GetF4Parameters fills the one it is given.
        ''' </summary>
        Public Class ActiveHierarchy
            Public Name As String
            Public Version As String
            ''' <summary>
            ''' The hierarchy's date as yyyyMMdd.
            ''' </summary>
            Public HierDate As String
            Public HierSID As Integer
        End Class

        ''' <summary>
        ''' A stored variant: its description and, per VarKey, the values saved.
        ''' </summary>
        Private Class StoredVariant
            Public Description As String
            Public Values As New Hashtable
        End Class

        Public Sub New(ByVal iApplication As BExApplication)
            pApplication = iApplication
        End Sub

#Region " the host's side "

        Public Sub Add(ByVal iVariable As BExVariable)
            pVariables.Add(iVariable.VarKey, iVariable)
        End Sub

        Public Shared Sub AddMasterData(ByVal iInfoObject As String, ByVal iKey As String, ByVal iText As String)
            MasterData(iInfoObject)(iKey) = iText
        End Sub

        Public Shared Sub AddHierarchy(ByVal iInfoObject As String, ByVal iHierarchy As ActiveHierarchy)
            If pHierarchies(iInfoObject) Is Nothing Then pHierarchies(iInfoObject) = New ArrayList
            CType(pHierarchies(iInfoObject), ArrayList).Add(iHierarchy)
        End Sub

        Public Shared Sub AddHierarchyNode(ByVal iHierarchyName As String, ByVal iKey As String, ByVal iText As String)
            HierarchyNodes(iHierarchyName)(iKey) = iText
        End Sub

        ''' <summary>
        ''' Ends the connection to the reporting server: every server call throws from now on.
        ''' </summary>
        Public Sub Disconnect()
            pConnected = False
        End Sub

        Friend Shared Function MasterData(ByVal iInfoObject As String) As SortedList
            If pMasterData(iInfoObject) Is Nothing Then pMasterData(iInfoObject) = New SortedList
            Return CType(pMasterData(iInfoObject), SortedList)
        End Function

        Friend Shared Function Hierarchies(ByVal iInfoObject As String) As ArrayList
            If pHierarchies(iInfoObject) Is Nothing Then Return New ArrayList
            Return CType(pHierarchies(iInfoObject), ArrayList)
        End Function

        Friend Shared Function HierarchyNodes(ByVal iHierarchyName As String) As SortedList
            If pHierarchyNodes(iHierarchyName) Is Nothing Then pHierarchyNodes(iHierarchyName) = New SortedList
            Return CType(pHierarchyNodes(iHierarchyName), SortedList)
        End Function

#End Region

        Public ReadOnly Property Count() As Integer
            Get
                Return pVariables.Count
            End Get
        End Property

        Public ReadOnly Property SingleVariables() As IDictionary
            Get
                Return pVariables
            End Get
        End Property

        Public ReadOnly Property Application() As BExApplication
            Get
                Return pApplication
            End Get
        End Property

        Public ReadOnly Property Messages() As BExMessages
            Get
                Return pMessages
            End Get
        End Property

        Public ReadOnly Property Submitted() As Boolean
            Get
                Return pSubmitted
            End Get
        End Property

        ''' <summary>
        ''' Variant key to description, as of the last LoadVariants; Nothing before it.
        ''' </summary>
        Public ReadOnly Property Variants() As Hashtable
            Get
                Return pVariants
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pVariables.Values.GetEnumerator()
        End Function

#Region " server calls "

        Public Function CheckVariables(ByVal iShowMessages As Boolean) As Boolean
            EnsureConnected()
            Return Check()
        End Function

        ''' <summary>
        ''' Checks the values and submits them when no rule is broken.
        ''' </summary>
        Public Sub SubmitVariables(ByVal iShowMessages As Boolean, ByVal iRefresh As Boolean)
            EnsureConnected()
            pSubmitted = Check()
        End Sub

        ''' <summary>
        ''' The value help of the variable's InfoObject; the given hierarchy gets the InfoObject's
        ''' first hierarchy where it has one.
        ''' </summary>
        Public Function GetF4Parameters(ByVal iVarKey As String, ByVal iHierarchy As ActiveHierarchy, ByVal iWithTexts As Boolean) As SelVHParameters
            EnsureConnected()
            Dim lInfoObject As String = CType(pVariables(iVarKey), BExVariable).ObjectName
            If Hierarchies(lInfoObject).Count > 0 Then
                Dim lHierarchy As ActiveHierarchy = CType(Hierarchies(lInfoObject)(0), ActiveHierarchy)
                iHierarchy.Name = lHierarchy.Name
                iHierarchy.Version = lHierarchy.Version
                iHierarchy.HierDate = lHierarchy.HierDate
                iHierarchy.HierSID = lHierarchy.HierSID
            End If
            Return New SelVHParameters(lInfoObject, MasterData(lInfoObject))
        End Function

        Public Sub LoadVariants()
            EnsureConnected()
            pVariants = New Hashtable
            For Each lKey As String In pStoredVariants.Keys
                pVariants.Add(lKey, CType(pStoredVariants(lKey), StoredVariant).Description)
            Next
        End Sub

        ''' <summary>
        ''' Stores every variable's current values as a new variant with that description.
        ''' </summary>
        Public Function SaveVariant(ByVal iDescription As String) As BExVariables
            EnsureConnected()
            Dim lVariant As New StoredVariant
            lVariant.Description = iDescription
            For Each lVariable As BExVariable In pVariables.Values
                Dim lValues As New ArrayList
                For Each lValue As BExValue In lVariable.VariableValues
                    lValues.Add(lValue.GetValue)
                Next
                lVariant.Values(lVariable.VarKey) = lValues
            Next
            pVariantCount += 1
            pStoredVariants("VARIANT" & pVariantCount) = lVariant
            Return Me
        End Function

        Public Function SetVariantValues(ByVal iVariantKey As String) As BExVariables
            EnsureConnected()
            Dim lVariant As StoredVariant = CType(pStoredVariants(iVariantKey), StoredVariant)
            For Each lVarKey As String In lVariant.Values.Keys
                Dim lVariable As BExVariable = CType(pVariables(lVarKey), BExVariable)
                lVariable.VariableValues.RemoveAll()
                For Each lValue As BExValues.VariableValue In CType(lVariant.Values(lVarKey), ArrayList)
                    lVariable.VariableValues.AddValue(lValue)
                Next
            Next
            Return Me
        End Function

        Public Sub DeleteVariant(ByVal iVariantKey As String)
            EnsureConnected()
            pStoredVariants.Remove(iVariantKey)
        End Sub

        ''' <summary>
        ''' Personalizes the named variables with the values they hold. A name may come more
        ''' than once.
        ''' </summary>
        Public Function PersonalizeVariable(ByVal iNames As ArrayList) As BExVariables
            EnsureConnected()
            For Each lVariable As BExVariable In pVariables.Values
                If iNames.Contains(lVariable.Name) Then
                    lVariable.Personalized = BExVariable.VariablePersonalization.Personalized
                End If
            Next
            Return Me
        End Function

        Public Function DeletePersonalizeVariable(ByVal iName As String) As BExVariables
            EnsureConnected()
            For Each lVariable As BExVariable In pVariables.Values
                If lVariable.Name = iName Then
                    lVariable.Personalized = BExVariable.VariablePersonalization.NotPersonalized
                End If
            Next
            Return Me
        End Function

#End Region

#Region " the server's check "

        ''' <summary>
        ''' Clears the messages and adds one error per broken rule and variable: a "(*)" variable
        ''' needs a non-blank key; a characteristic key must be in its InfoObject's master data,
        ''' where there is some; a formula value must be a number.
        ''' </summary>
        Private Function Check() As Boolean
            pMessages.Clear()
            For Each lVariable As BExVariable In pVariables.Values
                Dim lHasKey As Boolean = False
                Dim lWrongValue As String = Nothing
                For Each lValue As BExValue In lVariable.VariableValues
                    Dim lVariableValue As BExValues.VariableValue = lValue.GetValue
                    If Trim(lVariableValue.LowInt) <> "" Then lHasKey = True
                    If lVariable.VarType = BExVariable.VariableType.Characteristic AndAlso lWrongValue Is Nothing Then
                        Dim lMasterData As SortedList = MasterData(lVariable.ObjectName)
                        If lMasterData.Count > 0 Then
                            If Trim(lVariableValue.LowInt) <> "" AndAlso Not lMasterData.Contains(lVariableValue.LowInt) Then
                                lWrongValue = lVariableValue.LowInt
                            ElseIf lVariableValue.Operator = "BT" AndAlso Not lMasterData.Contains(lVariableValue.HighInt) Then
                                lWrongValue = lVariableValue.HighInt
                            End If
                        End If
                    ElseIf lVariable.VarType = BExVariable.VariableType.Formula AndAlso lWrongValue Is Nothing Then
                        If Trim(lVariableValue.LowInt) <> "" AndAlso Not IsNumeric(lVariableValue.LowInt) Then
                            lWrongValue = lVariableValue.LowInt
                        End If
                    End If
                Next
                If Not lHasKey AndAlso (lVariable.EntryType = BExVariable.VariableEntryType.NotSaved Or _
                                        lVariable.EntryType = BExVariable.VariableEntryType.SavedWithDefault) Then
                    AddError(lVariable, "001", "Variable '" & lVariable.Text & "' needs a value", "")
                End If
                If lWrongValue IsNot Nothing Then
                    If lVariable.VarType = BExVariable.VariableType.Formula Then
                        AddError(lVariable, "003", "Value '" & lWrongValue & "' of variable '" & lVariable.Text & "' is not a number", lWrongValue)
                    Else
                        AddError(lVariable, "002", "Value '" & lWrongValue & "' does not exist for variable '" & lVariable.Text & "'", lWrongValue)
                    End If
                End If
            Next
            Return pMessages.Count = 0
        End Function

        Private Sub AddError(ByVal iVariable As BExVariable, ByVal iNumber As String, ByVal iText As String, ByVal iValue As String)
            Dim lMessage As New BExMessage
            lMessage.MsgTy = BExMessage.MessageType.BICS_PROV_MSG_ERROR
            lMessage.Arbgb = "BEXVAR"
            lMessage.TextNR = iNumber
            lMessage.Text = iText
            lMessage.MSGV1 = iVariable.Name
            lMessage.MSGV2 = iVariable.Text
            lMessage.MSGV3 = iValue
            lMessage.MSGV4 = ""
            pMessages.Add(lMessage)
        End Sub

        Private Sub EnsureConnected()
            If Not pConnected Then
                Throw New BExApplication.BExConnectionLostException("The connection to the reporting server is lost")
            End If
        End Sub

#End Region

    End Class

    Public Class BExVariable
        Public Enum VariableType
            Characteristic
            Hierarchy
            HierarchyNode
            [Date]
            Interval
            Text
            Formula
        End Enum

        ''' <summary>
        ''' How many values and ranges a variable takes; the personalize dialog uses the second
        ''' names: Range allows one range, Multiple values and ranges, MultiInclude values only.
        ''' </summary>
        Public Enum VariableParameterSelection
            [Single]
            Range
            NoExtPossible = Range
            Multiple
            ParametersPossible = Multiple
            MultiInclude
            NoExtAndNoExcludePossible = MultiInclude
        End Enum

        ''' <summary>
        ''' NotSaved and SavedWithDefault variables need a value; the screen marks them "(*)".
        ''' </summary>
        Public Enum VariableEntryType
            [Optional]
            NotSaved
            SavedWithDefault
        End Enum

        ''' <summary>
        ''' NotPersonalized and NonPersonalized are one state under two names.
        ''' </summary>
        Public Enum VariablePersonalization
            NotPersonalized
            NonPersonalized = NotPersonalized
            Personalized
        End Enum

        Public Name As String
        Public Text As String
        Public Handle As String
        Public QueryTitle As String
        Public Rank As Integer
        Public VarKey As String
        Public ObjectName As String
        Public VarType As VariableType
        Public ParameterSelection As VariableParameterSelection
        Public EntryType As VariableEntryType
        Public Personalized As VariablePersonalization
        Private pValues As New BExValues

        Public ReadOnly Property VariableValues() As BExValues
            Get
                Return pValues
            End Get
        End Property
    End Class

    Public Class BExValues
        Implements IEnumerable

        Private pValues As New ArrayList

        Public Structure VariableValue
            Public VarID As String
            Public VarHandle As String
            Public Sign As String
            Public [Operator] As String
            Public LowInt As String
            Public HighInt As String
            Public VarLowExt As String
            Public VarHighExt As String
            Public VarLowText As String
            Public VarHighText As String
        End Structure

        Public Sub AddValue(ByVal iValue As VariableValue)
            pValues.Add(New BExValue(iValue))
        End Sub

        Public Sub RemoveAll()
            pValues.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pValues.GetEnumerator()
        End Function
    End Class

    Public Class BExValue
        Private pValue As BExValues.VariableValue

        Public Sub New(ByVal iValue As BExValues.VariableValue)
            pValue = iValue
        End Sub

        Public Function GetValue() As BExValues.VariableValue
            Return pValue
        End Function
    End Class

End Namespace
