' Stand-in for the selector API (com.sap.bi.et.selector.api), an outside assembly that can't be
' had: selections, selection objects and the contexts that feed the value help from the reporting
' server's master data. Only the members the dialogs call are here.

Imports com.sap.bi.et.analyzer.api.variables

Namespace com.sap.bi.et.selector.api

    ''' <summary>
    ''' How a value is shown: key, text, "[key] text" or "text [key]".
    ''' </summary>
    Public Enum SELTPresentation
        SELPresTxt
        SELPresKey
        SELPresTxtKey
        SELPresKeyTxt
    End Enum

    ''' <summary>
    ''' How many values, ranges or hierarchies a selection takes; the personalize dialog uses the
    ''' second names.
    ''' </summary>
    Public Enum SELTMultiplicity
        SelZero
        None = SelZero
        SelZeroToOne
        [Single] = SelZeroToOne
        SelZeroToN
        Multiple = SelZeroToN
    End Enum

    Public Enum SELTSelectorType
        SelFlat
        Attribute = SelFlat
        SelInternalFilter
        NoMultiProperty = SelInternalFilter
    End Enum

    Public Enum SELTLowHighFlag
        FLAG_DEFAULT
        FLAG_NOT_INITIAL
        Included = FLAG_NOT_INITIAL
    End Enum

    Public Enum SELTReadMode
        OnlyAuto
        ReadAllTexts
    End Enum

    Public Enum SELTCaller
        OlapVariables
        BExSelectorVariableScreen
    End Enum

    Public Interface ISelFullSelectedValue
        Property ValueSign() As String
        Property ValueOperator() As String
        Property ValueLowInt() As String
        Property ValueHighInt() As String
        Property ValueLowIntNC() As String
        Property ValueHighIntNC() As String
        Property ValueLowExt() As String
        Property ValueHighExt() As String
        Property ValueLowExtNC() As String
        Property ValueHighExtNC() As String
        Property ValueLowText() As String
        Property ValueHighText() As String
        Property LowFlag() As SELTLowHighFlag
        Property HighFlag() As SELTLowHighFlag
        Property HierName() As String
        Property HierNameFlag() As SELTLowHighFlag
        Property NodeIObjName() As String
        Property InfoObjectName() As String
    End Interface

    Public Class SelSelectedValue
        Implements ISelFullSelectedValue

        Public Property ValueSign As String Implements ISelFullSelectedValue.ValueSign
        Public Property ValueOperator As String Implements ISelFullSelectedValue.ValueOperator
        Private pValueLowInt As String
        Private pValueHighInt As String

        ''' <summary>
        ''' There is no conversion here: an internal value set is also the NC and external value,
        ''' until those are set themselves.
        ''' </summary>
        Public Property ValueLowInt As String Implements ISelFullSelectedValue.ValueLowInt
            Get
                Return pValueLowInt
            End Get
            Set(ByVal Value As String)
                pValueLowInt = Value
                ValueLowIntNC = Value
                ValueLowExt = Value
                ValueLowExtNC = Value
            End Set
        End Property

        Public Property ValueHighInt As String Implements ISelFullSelectedValue.ValueHighInt
            Get
                Return pValueHighInt
            End Get
            Set(ByVal Value As String)
                pValueHighInt = Value
                ValueHighIntNC = Value
                ValueHighExt = Value
                ValueHighExtNC = Value
            End Set
        End Property
        Public Property ValueLowIntNC As String Implements ISelFullSelectedValue.ValueLowIntNC
        Public Property ValueHighIntNC As String Implements ISelFullSelectedValue.ValueHighIntNC
        Public Property ValueLowExt As String Implements ISelFullSelectedValue.ValueLowExt
        Public Property ValueHighExt As String Implements ISelFullSelectedValue.ValueHighExt
        Public Property ValueLowExtNC As String Implements ISelFullSelectedValue.ValueLowExtNC
        Public Property ValueHighExtNC As String Implements ISelFullSelectedValue.ValueHighExtNC
        Public Property ValueLowText As String Implements ISelFullSelectedValue.ValueLowText
        Public Property ValueHighText As String Implements ISelFullSelectedValue.ValueHighText
        Public Property LowFlag As SELTLowHighFlag Implements ISelFullSelectedValue.LowFlag
        Public Property HighFlag As SELTLowHighFlag Implements ISelFullSelectedValue.HighFlag
        Public Property HierName As String Implements ISelFullSelectedValue.HierName
        Public Property HierNameFlag As SELTLowHighFlag Implements ISelFullSelectedValue.HierNameFlag
        Public Property NodeIObjName As String Implements ISelFullSelectedValue.NodeIObjName
        Public Property InfoObjectName As String Implements ISelFullSelectedValue.InfoObjectName

        ''' <summary>
        ''' Same sign, operator, and low and high values; a blank field equals Nothing.
        ''' </summary>
        Public Overrides Function Equals(ByVal iOther As Object) As Boolean
            Dim lOther As ISelFullSelectedValue = TryCast(iOther, ISelFullSelectedValue)
            Return lOther IsNot Nothing AndAlso ValueSign = lOther.ValueSign AndAlso ValueOperator = lOther.ValueOperator AndAlso _
                ValueLowIntNC = lOther.ValueLowIntNC AndAlso ValueHighIntNC = lOther.ValueHighIntNC AndAlso _
                ValueLowExtNC = lOther.ValueLowExtNC AndAlso ValueHighExtNC = lOther.ValueHighExtNC
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return (ValueLowIntNC & "").GetHashCode()
        End Function
    End Class

    Public Interface ISelFullSelectedValues
        Inherits IEnumerable
        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal iIndex As Integer) As ISelFullSelectedValue
        Sub Add(ByVal iValue As ISelFullSelectedValue)
        Function CreateSelectedValue() As ISelFullSelectedValue
    End Interface

    Public Class SelSelectedValues
        Implements ISelFullSelectedValues

        Private pName As String
        Private pValues As New ArrayList

        Public Sub New(ByVal iName As String)
            pName = iName
        End Sub

        Public ReadOnly Property Count() As Integer Implements ISelFullSelectedValues.Count
            Get
                Return pValues.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As ISelFullSelectedValue Implements ISelFullSelectedValues.Item
            Get
                Return CType(pValues(iIndex), ISelFullSelectedValue)
            End Get
        End Property

        Public Sub Add(ByVal iValue As ISelFullSelectedValue) Implements ISelFullSelectedValues.Add
            pValues.Add(iValue)
        End Sub

        Public Function CreateSelectedValue() As ISelFullSelectedValue Implements ISelFullSelectedValues.CreateSelectedValue
            Return New SelSelectedValue
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pValues.GetEnumerator()
        End Function

        ''' <summary>
        ''' The same values in the same order.
        ''' </summary>
        Public Overrides Function Equals(ByVal iOther As Object) As Boolean
            Dim lOther As ISelFullSelectedValues = TryCast(iOther, ISelFullSelectedValues)
            If lOther Is Nothing OrElse lOther.Count <> Count Then Return False
            For lIdx As Integer = 0 To Count - 1
                If Not Item(lIdx).Equals(lOther(lIdx)) Then Return False
            Next
            Return True
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Count
        End Function
    End Class

    Public Interface ISelAttribute
        Property TechName() As String
        Property MetaDataLoaded() As Boolean
        Property AllowExcludeOption() As Boolean
        Property PresentationType() As SELTPresentation
    End Interface

    ''' <summary>
    ''' The selection object of a context: the InfoObject (TechName) and what may be selected.
    ''' </summary>
    Public Class SelAttribute
        Implements ISelAttribute

        Public Property TechName As String Implements ISelAttribute.TechName
        Public Property MetaDataLoaded As Boolean Implements ISelAttribute.MetaDataLoaded
        Public Property AllowExcludeOption As Boolean Implements ISelAttribute.AllowExcludeOption
        Public Property PresentationType As SELTPresentation Implements ISelAttribute.PresentationType
        Public ValueMultiplicity As SELTMultiplicity = SELTMultiplicity.SelZeroToN
        Public HierMultiplicity As SELTMultiplicity = SELTMultiplicity.SelZero
        Public RangeMultiplicity As SELTMultiplicity = SELTMultiplicity.SelZeroToN
        Public AllowFavourites As Boolean = True
        Public AllowHistory As Boolean = True
        Public AllowRestrictions As Boolean = True
        Public AllowSettings As Boolean = True
        Public SessionHandle As String
        Public ReadMode As SELTReadMode
        ''' <summary>
        ''' The most values a list shows; 0 shows all.
        ''' </summary>
        Public MaxRows As Integer
    End Class

    Public Interface ISelSelector
        Property SelectorContext() As SelContext
        Property Selections() As ISelFullSelectedValues
    End Interface

    ''' <summary>
    ''' The value help the variable screen gets from the server for one InfoObject.
    ''' </summary>
    Public Class SelVHParameters
        Friend InfoObject As String
        Friend Values As SortedList

        Friend Sub New(ByVal iInfoObject As String, ByVal iValues As SortedList)
            InfoObject = iInfoObject
            Values = iValues
        End Sub
    End Class

    ''' <summary>
    ''' As a context's ValueSource: the values are the nodes of the context's hierarchy.
    ''' </summary>
    Public Class SelHierMetaData
    End Class

    ''' <summary>
    ''' What a selector works on: the selection object, the values it offers and how they show.
    ''' </summary>
    Public Class SelContext
        Public SelectionObject As SelAttribute
        Public SelectorType As SELTSelectorType
        Public ValueSource As Object
        Public DisplayFormat As SELTPresentation
        Public Selections As ISelFullSelectedValues = New SelSelectedValues("context")
        Friend VHParameters As SelVHParameters
        Friend HierName As String

        ''' <summary>
        ''' Key to text of what may be picked, at most MaxRows: the hierarchy's nodes for
        ''' SelHierMetaData, the hierarchies where neither values nor ranges may be picked, else
        ''' the InfoObject's values.
        ''' </summary>
        Friend Function GetValues(Optional ByVal iAll As Boolean = False) As SortedList
            Dim lValues As New SortedList
            If TypeOf ValueSource Is SelHierMetaData Then
                For Each lHierarchy As BExVariables.ActiveHierarchy In BExVariables.Hierarchies(SelectionObject.TechName)
                    If HierName = "" OrElse HierName = lHierarchy.Name Then
                        For Each lNode As DictionaryEntry In BExVariables.HierarchyNodes(lHierarchy.Name)
                            lValues(lNode.Key) = lNode.Value
                        Next
                    End If
                Next
            ElseIf SelectionObject.ValueMultiplicity = SELTMultiplicity.SelZero AndAlso SelectionObject.RangeMultiplicity = SELTMultiplicity.SelZero Then
                For Each lHierarchy As BExVariables.ActiveHierarchy In BExVariables.Hierarchies(SelectionObject.TechName)
                    lValues(lHierarchy.Name) = lHierarchy.Name & " " & lHierarchy.Version
                Next
            ElseIf VHParameters IsNot Nothing Then
                lValues = CType(VHParameters.Values.Clone(), SortedList)
            Else
                lValues = CType(BExVariables.MasterData(SelectionObject.TechName).Clone(), SortedList)
            End If
            Do While Not iAll AndAlso SelectionObject.MaxRows > 0 AndAlso lValues.Count > SelectionObject.MaxRows
                lValues.RemoveAt(lValues.Count - 1)
            Loop
            Return lValues
        End Function

        ''' <summary>
        ''' One value (EQ) or range (BT), sign I, the keys in the internal and external fields and
        ''' their NC twins, the texts from the values where they have them.
        ''' </summary>
        Friend Function CreateValue(ByVal iLow As String, Optional ByVal iHigh As String = Nothing) As ISelFullSelectedValue
            Dim lValues As SortedList = GetValues(True)
            Dim lValue As ISelFullSelectedValue = Selections.CreateSelectedValue()
            lValue.ValueSign = "I"
            lValue.ValueOperator = If(iHigh Is Nothing, "EQ", "BT")
            lValue.ValueLowInt = iLow
            lValue.ValueLowText = CStr(lValues(iLow))
            lValue.LowFlag = SELTLowHighFlag.FLAG_NOT_INITIAL
            If iHigh IsNot Nothing Then
                lValue.ValueHighInt = iHigh
                lValue.ValueHighText = CStr(lValues(iHigh))
                lValue.HighFlag = SELTLowHighFlag.FLAG_NOT_INITIAL
            End If
            lValue.InfoObjectName = SelectionObject.TechName
            Return lValue
        End Function

        ''' <summary>
        ''' Reads typed entries: separated by ";", "a - b" for a range; an entry is a key, a
        ''' shown "[key] text" or "text [key]", or a text of the values.
        ''' </summary>
        Friend Function ParseEntries(ByVal iText As String) As ISelFullSelectedValues
            Dim lSelections As New SelSelectedValues(SelectionObject.TechName)
            For Each lEntry As String In iText.Split(";"c)
                Dim lBounds() As String = lEntry.Split(New String() {" - "}, StringSplitOptions.None)
                If lBounds.Length = 2 Then
                    lSelections.Add(CreateValue(KeyOf(lBounds(0)), KeyOf(lBounds(1))))
                ElseIf Trim(lEntry) <> "" Then
                    lSelections.Add(CreateValue(KeyOf(lEntry)))
                End If
            Next
            Return lSelections
        End Function

        ''' <summary>
        ''' The values and the ranges as far as ValueMultiplicity and RangeMultiplicity allow:
        ''' SelZero none, SelZeroToOne the first, SelZeroToN all.
        ''' </summary>
        Friend Function Allowed(ByVal iSelections As ISelFullSelectedValues) As ISelFullSelectedValues
            Dim lSelections As New SelSelectedValues(SelectionObject.TechName)
            Dim lValues As Integer
            Dim lRanges As Integer
            For Each lValue As ISelFullSelectedValue In iSelections
                If lValue.ValueOperator = "BT" Then
                    lRanges += 1
                    If Takes(SelectionObject.RangeMultiplicity, lRanges) Then lSelections.Add(lValue)
                Else
                    lValues += 1
                    If Takes(SelectionObject.ValueMultiplicity, lValues) Then lSelections.Add(lValue)
                End If
            Next
            Return lSelections
        End Function

        Private Shared Function Takes(ByVal iMultiplicity As SELTMultiplicity, ByVal iCount As Integer) As Boolean
            Return iMultiplicity = SELTMultiplicity.SelZeroToN OrElse (iMultiplicity = SELTMultiplicity.SelZeroToOne AndAlso iCount = 1)
        End Function

        Private Function KeyOf(ByVal iEntry As String) As String
            Dim lEntry As String = Trim(iEntry)
            Dim lValues As SortedList = GetValues(True)
            If lEntry.IndexOf("["c) >= 0 AndAlso lEntry.IndexOf("]"c) > lEntry.IndexOf("["c) Then
                Return lEntry.Substring(lEntry.IndexOf("["c) + 1, lEntry.IndexOf("]"c) - lEntry.IndexOf("["c) - 1)
            End If
            If Not lValues.Contains(lEntry) Then
                For Each lValue As DictionaryEntry In lValues
                    If String.Equals(CStr(lValue.Value), lEntry, StringComparison.OrdinalIgnoreCase) Then Return CStr(lValue.Key)
                Next
            End If
            Return lEntry
        End Function

        ''' <summary>
        ''' The selections in DisplayFormat, joined by ";", ranges as "low - high"; with
        ''' ReadAllTexts a value without text takes the text of the values.
        ''' </summary>
        Friend Function FormatSelections(ByVal iSelections As ISelFullSelectedValues) As String
            Dim lTexts As New ArrayList
            Dim lValues As SortedList = If(SelectionObject.ReadMode = SELTReadMode.ReadAllTexts, GetValues(True), New SortedList)
            If iSelections IsNot Nothing Then
                For Each lValue As ISelFullSelectedValue In iSelections
                    Dim lLow As String = If(lValue.ValueLowExtNC, lValue.ValueLowInt)
                    Dim lHigh As String = If(lValue.ValueHighExtNC, lValue.ValueHighInt)
                    Dim lText As String = FormatValue(lLow, If(lValue.ValueLowText <> "", lValue.ValueLowText, CStr(lValues(lLow & ""))))
                    If lValue.ValueOperator = "BT" Then lText &= " - " & FormatValue(lHigh, If(lValue.ValueHighText <> "", lValue.ValueHighText, CStr(lValues(lHigh & ""))))
                    lTexts.Add(lText)
                Next
            End If
            Return String.Join(";", CType(lTexts.ToArray(GetType(String)), String()))
        End Function

        Friend Function FormatValue(ByVal iKey As String, ByVal iText As String) As String
            If iText = "" Then Return iKey
            Select Case DisplayFormat
                Case SELTPresentation.SELPresKey
                    Return iKey
                Case SELTPresentation.SELPresKeyTxt
                    Return "[" & iKey & "] " & iText
                Case SELTPresentation.SELPresTxtKey
                    Return iText & " [" & iKey & "]"
                Case Else
                    Return iText
            End Select
        End Function
    End Class

    Public NotInheritable Class SELContextFactory

        ''' <summary>
        ''' A context for the InfoObject over the server's master data.
        ''' </summary>
        Public Shared Function GetDefaultContext(ByVal iCaller As SELTCaller, ByVal iInfoObject As String, ByVal iHierName As String) As SelContext
            Dim lContext As New SelContext
            lContext.SelectionObject = New SelAttribute
            lContext.SelectionObject.TechName = iInfoObject
            lContext.HierName = iHierName
            Return lContext
        End Function

        ''' <summary>
        ''' A context on the given selection object whose values come from the value help and
        ''' whose hierarchy is the one named.
        ''' </summary>
        Public Shared Function GetDefaultContext(ByVal iSelectionObject As SelAttribute, ByVal iVHParameters As SelVHParameters, _
                                                 ByVal iHierName As String, ByVal iHierVersion As String, ByVal iHierDate As DateTime, _
                                                 ByVal iNodeName As String, ByVal iHierSID As String) As SelContext
            Dim lContext As New SelContext
            lContext.SelectionObject = iSelectionObject
            lContext.VHParameters = iVHParameters
            lContext.HierName = iHierName
            Return lContext
        End Function
    End Class

End Namespace
