Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.analyzer.variablescreen

''' <summary>
''' The host's part: builds a variable container for two queries and their common variables,
''' shows the variable screen and prints the dialog result and every variable's values.
''' </summary>
Public Module Program

    ''' <summary>
    ''' The master data of the InfoObjects: InfoObject, key and text.
    ''' </summary>
    Private ReadOnly pMasterData As String()() = { _
        New String() {"0SALESORG", "1000", "Germany"}, New String() {"0SALESORG", "2000", "France"}, New String() {"0SALESORG", "3000", "Spain"}, _
        New String() {"0MATERIAL", "M01", "Bolts"}, New String() {"0MATERIAL", "M02", "Nuts"}, New String() {"0MATERIAL", "M03", "Screws"}, _
        New String() {"0CUSTOMER", "C100", "Miller Ltd."}, New String() {"0CUSTOMER", "C200", "Baker Inc."}, _
        New String() {"0PLANT", "P100", "Hamburg"}, New String() {"0PLANT", "P200", "Lyon"}, _
        New String() {"0DIVISION", "D1", "Retail"}, New String() {"0DIVISION", "D2", "Wholesale"}}

    ''' <summary>
    ''' The nodes of the cost center hierarchy: key and text.
    ''' </summary>
    Private ReadOnly pNodes As String()() = { _
        New String() {"CC_ALL", "All cost centers"}, New String() {"CC_ADMIN", "Administration"}, New String() {"CC_SALES", "Sales"}}

    ''' <summary>
    ''' CreateContainer fills the container and BExVarScreen gets that same object, so after the
    ''' modal dialog closes the loop reads back whatever the screen left in each variable's
    ''' VariableValues. It prints one line per value with the name, sign, operator and low and high
    ''' keys, and a variable without values, such as ZCUSTOMER at the start, prints nothing.
    ''' </summary>
    Public Sub Main()
        Dim lVariables As BExVariables = CreateContainer()
        Dim lScreen As New BExVarScreen(lVariables)
        Dim lResult As DialogResult = lScreen.ShowDialog()
        Console.WriteLine(lResult.ToString())
        For Each lVariable As BExVariable In lVariables
            For Each lValue As BExValue In lVariable.VariableValues
                With lValue.GetValue
                    Console.WriteLine(lVariable.Name & " " & .Sign & " " & .Operator & " " & .LowInt & " " & .HighInt)
                End With
            Next
        Next
    End Sub

    ''' <summary>
    ''' The reporting server's data: the queries' variables with their current values, the
    ''' master data of their InfoObjects and one stored variant.
    ''' </summary>
    Public Function CreateContainer() As BExVariables
        ' The only data provider carries handle H1, the handle of the Sales Overview variables; no
        ' provider is added for H2 or H0.
        Dim lApplication As New BExApplication
        lApplication.DataProviders.Add(New BExDataProvider("DP_SALES", "H1"))
        Dim lVariables As New BExVariables(lApplication)

        ' The arguments after the entry type are the optional initial keys: one key gives an EQ
        ' value, two give a BT range, as for ZMATERIAL from M01 to M03.
        AddVariable(lVariables, "ZSALESORG", "Sales organization", "H1", "Sales Overview", 1, "0SALESORG", BExVariable.VariableType.Characteristic, BExVariable.VariableParameterSelection.Single, BExVariable.VariableEntryType.NotSaved, "1000")
        AddVariable(lVariables, "ZMATERIAL", "Material range", "H1", "Sales Overview", 2, "0MATERIAL", BExVariable.VariableType.Characteristic, BExVariable.VariableParameterSelection.Range, BExVariable.VariableEntryType.Optional, "M01", "M03")
        AddVariable(lVariables, "ZCUSTOMER", "Customers of the sales organization in the selected business period", "H1", "Sales Overview", 3, "0CUSTOMER", BExVariable.VariableType.Characteristic, BExVariable.VariableParameterSelection.Multiple, BExVariable.VariableEntryType.Optional)
        AddVariable(lVariables, "ZPLANT", "Plants", "H1", "Sales Overview", 4, "0PLANT", BExVariable.VariableType.Characteristic, BExVariable.VariableParameterSelection.MultiInclude, BExVariable.VariableEntryType.Optional, "P100")
        ' AddVariable returns the new variable, so Personalized can be set in the same statement.
        AddVariable(lVariables, "ZDIVISION", "Division", "H1", "Sales Overview", 5, "0DIVISION", BExVariable.VariableType.Characteristic, BExVariable.VariableParameterSelection.Single, BExVariable.VariableEntryType.Optional, "D1").Personalized = BExVariable.VariablePersonalization.Personalized
        ' ZCCHIER and ZCCNODE share 0COSTCENTER; only ZCCNODE, typed HierarchyNode, takes its text
        ' from pNodes, so CC_SALES gets the text Sales.
        AddVariable(lVariables, "ZCCHIER", "Cost center hierarchy", "H2", "Cost Analysis", 6, "0COSTCENTER", BExVariable.VariableType.Hierarchy, BExVariable.VariableParameterSelection.Single, BExVariable.VariableEntryType.Optional)
        AddVariable(lVariables, "ZCCNODE", "Cost center node", "H2", "Cost Analysis", 7, "0COSTCENTER", BExVariable.VariableType.HierarchyNode, BExVariable.VariableParameterSelection.Single, BExVariable.VariableEntryType.Optional, "CC_SALES")
        AddVariable(lVariables, "ZKEYDATE", "Key date", "H2", "Cost Analysis", 8, "0CALDAY", BExVariable.VariableType.Date, BExVariable.VariableParameterSelection.Single, BExVariable.VariableEntryType.SavedWithDefault, "20261215")
        ' With an empty ObjectName, TextOf finds no master data, so Plan and 1.5 keep their keys
        ' as their texts.
        AddVariable(lVariables, "ZREPORT", "Report title", "H2", "Cost Analysis", 9, "", BExVariable.VariableType.Text, BExVariable.VariableParameterSelection.Single, BExVariable.VariableEntryType.Optional, "Plan")
        AddVariable(lVariables, "ZRATE", "Exchange rate", "H0", "", 10, "", BExVariable.VariableType.Formula, BExVariable.VariableParameterSelection.Single, BExVariable.VariableEntryType.Optional, "1.5")

        ' Master data is handed to shared members of BExVariables after the values were set; the
        ' value texts already came from pMasterData through TextOf, not from this registration.
        For Each lEntry As String() In pMasterData
            BExVariables.AddMasterData(lEntry(0), lEntry(1), lEntry(2))
        Next
        ' The hierarchy is registered under 0COSTCENTER, and its nodes are filed under its Name,
        ' so the name passed to AddHierarchyNode must equal lHierarchy.Name.
        Dim lHierarchy As New BExVariables.ActiveHierarchy
        lHierarchy.Name = "CC_STANDARD"
        lHierarchy.Version = "A"
        lHierarchy.HierDate = "20260101"
        lHierarchy.HierSID = 17
        BExVariables.AddHierarchy("0COSTCENTER", lHierarchy)
        For Each lEntry As String() In pNodes
            BExVariables.AddHierarchyNode("CC_STANDARD", lEntry(0), lEntry(1))
        Next

        ' The stored variant holds France; the current value is Germany again.
        SetValue(lVariables, "ZSALESORG", "2000")
        ' The order matters: the variant is saved while ZSALESORG holds 2000, and the next call
        ' puts 1000 back; saving after that call would store 1000.
        lVariables.SaveVariant("Quarter 1")
        SetValue(lVariables, "ZSALESORG", "1000")
        Return lVariables
    End Function

    ''' <summary>
    ''' Builds a variable and adds it to the container before setting values, because SetValue finds
    ''' the variable by searching the container by name. With no keys, nothing is set and the
    ''' variable starts without values.
    ''' </summary>
    Private Function AddVariable(ByVal iVariables As BExVariables, ByVal iName As String, ByVal iText As String, ByVal iHandle As String, _
                                 ByVal iQueryTitle As String, ByVal iRank As Integer, ByVal iObjectName As String, _
                                 ByVal iType As BExVariable.VariableType, ByVal iSelection As BExVariable.VariableParameterSelection, _
                                 ByVal iEntryType As BExVariable.VariableEntryType, ByVal ParamArray iValue() As String) As BExVariable
        Dim lVariable As New BExVariable
        lVariable.Name = iName
        lVariable.Text = iText
        lVariable.Handle = iHandle
        lVariable.QueryTitle = iQueryTitle
        lVariable.Rank = iRank
        ' VarKey joins handle and name, for example H1 and ZSALESORG give H1ZSALESORG.
        lVariable.VarKey = iHandle & iName
        lVariable.ObjectName = iObjectName
        lVariable.VarType = iType
        lVariable.ParameterSelection = iSelection
        lVariable.EntryType = iEntryType
        iVariables.Add(lVariable)
        If iValue.Length > 0 Then SetValue(iVariables, iName, iValue)
        Return lVariable
    End Function

    ''' <summary>
    ''' One value, or a range where a high key is given, with the texts the server gives them.
    ''' </summary>
    Private Sub SetValue(ByVal iVariables As BExVariables, ByVal iName As String, ByVal ParamArray iKeys() As String)
        ' Every variable with a matching name is given the value; when no name matches, the
        ' container stays unchanged.
        For Each lVariable As BExVariable In iVariables
            If lVariable.Name = iName Then
                Dim lValue As New BExValues.VariableValue
                lValue.VarID = iName
                lValue.VarHandle = lVariable.Handle
                lValue.Sign = "I"
                ' Two or more keys give a BT range from the first to the second key, and any
                ' further keys are ignored; one key gives EQ.
                lValue.Operator = If(iKeys.Length > 1, "BT", "EQ")
                lValue.LowInt = iKeys(0)
                ' The external value is the key itself, with no conversion between internal and
                ' external form.
                lValue.VarLowExt = iKeys(0)
                lValue.VarLowText = TextOf(lVariable, iKeys(0))
                If iKeys.Length > 1 Then
                    lValue.HighInt = iKeys(1)
                    lValue.VarHighExt = iKeys(1)
                    lValue.VarHighText = TextOf(lVariable, iKeys(1))
                End If
                ' Clearing first leaves exactly one value, which is why the second SetValue for
                ' ZSALESORG replaces 2000 rather than adding 1000 beside it.
                lVariable.VariableValues.RemoveAll()
                lVariable.VariableValues.AddValue(lValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The master data or node text of a key; a date, a text or a number is its own text.
    ''' </summary>
    Private Function TextOf(ByVal iVariable As BExVariable, ByVal iKey As String) As String
        ' The first entry matching both the InfoObject and the key wins, for example 0SALESORG
        ' with 2000 gives France.
        For Each lEntry As String() In pMasterData
            If lEntry(0) = iVariable.ObjectName AndAlso lEntry(1) = iKey Then Return lEntry(2)
        Next
        ' Nodes are matched by key alone, and only for HierarchyNode variables, whichever
        ' hierarchy they belong to.
        For Each lEntry As String() In pNodes
            If iVariable.VarType = BExVariable.VariableType.HierarchyNode AndAlso lEntry(0) = iKey Then Return lEntry(1)
        Next
        ' No master data or node matched, so the key serves as its own text, as with the ZKEYDATE,
        ' ZREPORT and ZRATE values.
        Return iKey
    End Function

End Module
