' Lets the user build one coverage rule string at a time and hand it to AddLinkToCell for the
' worksheet recorded by Activated. RuleSyntax picks one of two rule vocabularies. The type box
' then decides which of seven labeled combo boxes are shown, what each lists, and which token
' array turns each box's selected index into rule text. Lists of tests, DUs, instances and
' attributes are read line by line from files under the link directory of the active sheet's test
' plan. Activated reloads them whenever the active sheet changes. Names given through the Set
' methods before Load decide the first rule type and prefill the matching boxes.
Imports Microsoft.VisualBasic.ControlChars
Imports System
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

''' <summary>
''' Kept out of COM type export whatever the assembly-wide default is.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class UCDBRuleForm
    Inherits CustomizedForm


    ''' <summary>
    ''' Name of the worksheet whose test plan data the boxes were last filled for. Activated
    ''' compares it with the active sheet to decide whether to reload. AddButton_Click writes rules
    ''' to this name rather than rereading the active sheet.
    ''' </summary>
    Private SheetName As String
    ''' <summary>
    ''' Path of the file listing one test name per line, set by Activated. Until the first
    ''' activation it is Nothing, so File.Exists returns False and every test-based box stays empty.
    ''' </summary>
    Private TestFile As String
    ''' <summary>
    ''' Link record for the current test plan. Its LinkDirectory is the root of every name-list file
    ''' this form reads, and Activated loads or adds it per sheet.
    ''' </summary>
    Private UCDBLinkData As UCDBLinkRecord = New UCDBLinkRecord()

    ''' <summary>
    ''' Each ComboBoxValuesN holds the rule tokens for box N's items in display order, so AddToRule
    ''' can turn SelectedIndex into a token. Nothing means the box's own text goes into the rule
    ''' unchanged. Whatever lays out a box must also reset its array, or an array left from the
    ''' previous layout would translate a free-text box.
    ''' </summary>
    Private ComboBoxValues1() As String = Nothing
    Private ComboBoxValues2() As String = Nothing
    Private ComboBoxValues3() As String = Nothing
    Private ComboBoxValues4() As String = Nothing
    Private ComboBoxValues5() As String = Nothing
    Private ComboBoxValues6() As String = Nothing
    Private ComboBoxValues7() As String = Nothing

    ''' <summary>
    ''' Names supplied through the Set methods. Besides steering Load's choice of rule type, they
    ''' are written into the matching box each time a layout that uses them is built. A Nothing or
    ''' empty value leaves the box as filled.
    ''' </summary>
    Private ObjectPath As String = Nothing
    Private TestName As String = Nothing
    Private DUName As String = Nothing
    Private InstanceName As String = Nothing

    Private CustomCovTypesIndex As Integer = 9

    'Syntax 1:
    Private Delegate Sub CustomizeCovTypeDelegate(ByRef Box As ComboBox)
    ''' <summary>
    ''' Rule type tokens for RuleSyntax 0, looked up by TypeComboBox.SelectedIndex in GetRuleType.
    ''' Their order must match the type box items, and every index check in the form assumes it: 0
    ''' is OBJ_COVERED_BY_NUMTESTS and 7 is GLOBAL_ATTR_HAS_VALUE.
    ''' </summary>
    Private Rules1() As String = New String() {"OBJ_COVERED_BY_NUMTESTS", "TEST_HAS_ATTR", "TESTS_HAVE_ATTR", "RECR_COV_DU_REACHED_GOAL", _
                                               "RECR_COV_INST_REACHED_GOAL", "RECR_COV_DU", "RECR_COV_INST", "GLOBAL_ATTR_HAS_VALUE", _
                                               "TEST_ATTR_VALUE", "GLOBAL_ATTR_VALUE", "RECR_COV_DU_PERCENT_GOAL", "RECR_COV_INST_PERCENT_GOAL"}

    'Syntax 2:
    Private Rules2() As String = New String() {"TEST_ATTRIBUTE", "GLOBAL_ATTRIBUTE", "OBJECT_ATTRIBUTE", "OBJECT_COVERED", "COVERAGE"}
    ''' <summary>
    ''' Tokens for the Test Rule Type box of syntax 1, paired with FillTestAttrRulesComboBox: Number
    ''' of Tests (index 0) gives IN_NUM_TESTS and Specific Test (index 1) gives SPECIFIC_TESTS.
    ''' </summary>
    Private TestAttrRules() As String = New String() {"IN_NUM_TESTS", "SPECIFIC_TESTS"}
    'Syntax 2 combo boxes:
    '1. Test_Attribute: TestRule,AttributeName,OpFunc,AttributeVaule
    '2. Global_Attribute: AttributeName,OpFunc,AttributeVaule
    '3. Object_Attribute: ObjectPath,AttributeName,OpFunc,AttributeVaule
    '4. Object_Covered: ObjectPath,Op,NoOfTests
    '5. Coverage:Type,DUInst,Measurement,DU/InstName

    Private Op() As String = New String() {"LT", "GT", "EQ", "LE", "GE", "NE"}
    ''' <summary>
    ''' OpFunc extends the six Op tokens with PERCENTOF and ENUMERATE. Both arrays pair by index
    ''' with the labels in FillOpComboBox and FillOpFuncComboBox, so picking Less Than or Equal
    ''' (index 3) yields LE.
    ''' </summary>
    Private OpFunc() As String = New String() {"LT", "GT", "EQ", "LE", "GE", "NE", "PERCENTOF", "ENUMERATE"}

    ''' <summary>
    ''' Coverage type letters, paired by index with FillCovTypeComboBox's nine labels; for example
    ''' index 5, Toggle Coverage, yields t. Adding a label without its letter at the same index
    ''' would shift every later type.
    ''' </summary>
    Private CovType() As String = New String() {"s", "b", "e", "c", "f", "t", "a", "d", "g"}
    ''' <summary>
    ''' Paired with FillCovCalcTypeComboBox: Recursive gives RECURSIVE and Local gives LOCAL.
    ''' </summary>
    Private CovCalcType() As String = New String() {"RECURSIVE", "LOCAL"}
    ''' <summary>
    ''' Paired with FillDuInstComboBox. ComboBox2_SelectedIndexChanged reads the same index, 0 or 1,
    ''' to switch box 4 between DU names and instance paths.
    ''' </summary>
    Private DuInst() As String = New String() {"DU", "INSTANCE"}
    ''' <summary>
    ''' Paired with FillCovSpecialTypeComboBox. ComboBox3_SelectedIndexChanged and AddButton_Click
    ''' both branch on this index (0, 1 or 2) to choose which of boxes 5 to 7 are used.
    ''' </summary>
    Private CovSpecialType() As String = New String() {"TOTAL", "REACHED_GOAL", "PERCENT_OF_GOAL"}

    ' Creates a new form of this type.
    Public Sub New()

        ' Only the controls are built here. No list is filled until a type is selected in Load and
        ' the link directory is set in Activated.
        MyBase.New()

        ' This call is required by the Win Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each Fill method clears the box, adds display labels in the order of its token array, and
    ''' selects index 0. Selecting raises the box's SelectedIndexChanged, which for boxes 1 to 3 can
    ''' rebuild later boxes.
    ''' </summary>
    Private Sub FillCovCalcTypeComboBox(ByRef Box As ComboBox)
        Box.Items.Clear()
        Box.Items.Add("Recursive")
        Box.Items.Add("Local")
        Box.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' When this runs on ComboBox2 in the syntax 1 coverage layout, selecting index 0 runs
    ''' ComboBox2_SelectedIndexChanged, which loads DU names into box 4.
    ''' </summary>
    Private Sub FillDuInstComboBox(ByRef Box As ComboBox)
        Box.Items.Clear()
        Box.Items.Add("DU")
        Box.Items.Add("Instance")
        Box.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Called on ComboBox3 in the coverage layout. Selecting index 0 lays out boxes 5 to 7 for
    ''' Total through ComboBox3_SelectedIndexChanged.
    ''' </summary>
    Private Sub FillCovSpecialTypeComboBox(ByRef Box As ComboBox)
        Box.Items.Clear()
        Box.Items.Add("Total")
        Box.Items.Add("Reached Goal")
        Box.Items.Add("Percent of Goal")
        Box.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Selecting index 0 runs ComboBox1_SelectedIndexChanged, which lays out the remaining boxes
    ''' for Number of Tests.
    ''' </summary>
    Private Sub FillTestAttrRulesComboBox(ByRef Box As ComboBox)
        Box.Items.Clear()
        Box.Items.Add("Number of Tests")
        Box.Items.Add("Specific Test")
        Box.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Eight labels paired with OpFunc. The first six match FillOpComboBox, so both kinds of box
    ''' give the same token for the same index.
    ''' </summary>
    Private Sub FillOpFuncComboBox(ByRef Box As ComboBox)
        Box.Items.Clear()
        Box.Items.Add("Less Than")
        Box.Items.Add("Greater Than")
        Box.Items.Add("Equal")
        Box.Items.Add("Less Than or Equal")
        Box.Items.Add("Greater Than or Equal")
        Box.Items.Add("Not Equal")
        Box.Items.Add("Percent Of")
        Box.Items.Add("Enumerate")
        Box.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Six labels paired with Op.
    ''' </summary>
    Private Sub FillOpComboBox(ByRef Box As ComboBox)
        Box.Items.Clear()
        Box.Items.Add("Less Than")
        Box.Items.Add("Greater Than")
        Box.Items.Add("Equal")
        Box.Items.Add("Less Than or Equal")
        Box.Items.Add("Greater Than or Equal")
        Box.Items.Add("Not Equal")
        Box.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Nine labels paired with CovType; any addition must keep that array aligned.
    ''' </summary>
    Private Sub FillCovTypeComboBox(ByRef Box As ComboBox)
        Box.Items.Clear()
        Box.Items.Add("Statement Coverage")
        Box.Items.Add("Branch Coverage")
        Box.Items.Add("Condition Coverage")
        Box.Items.Add("Expression Coverage")
        Box.Items.Add("FSM Coverage")
        Box.Items.Add("Toggle Coverage")
        Box.Items.Add("Assertion Coverage")
        Box.Items.Add("Directive Coverage")
        Box.Items.Add("Covergroup Coverage")

        Box.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Adds one item per non-empty line of FilePath and selects the first. A missing file, or a
    ''' Nothing path as before Activated sets TestFile, leaves the box with no items and blank text.
    ''' Selecting the first item fires the box's SelectedIndexChanged, so filling box 1 or 2 can
    ''' cascade into refilling later boxes.
    ''' </summary>
    Private Sub FillComboBoxFromFile(ByRef Box As ComboBox, ByVal FilePath As String)
        Dim Line As String = Nothing

        Box.Items.Clear()
        If System.IO.File.Exists(FilePath) Then
            Dim Reader As New System.IO.StreamReader(FilePath)

            Do Until Reader.EndOfStream
                Line = Reader.ReadLine()
                ' Lines go in as read, untrimmed. A line of spaces becomes an item, and a
                ' duplicated line shows twice.
                If String.IsNullOrEmpty(Line) = False Then
                    Box.Items.Add(Line)
                End If
            Loop
            Reader.Close()

            ' A file with no names leaves the box as a missing file does.
            If Box.Items.Count > 0 Then Box.SelectedIndex = 0 Else Box.Text = Nothing
        Else
            Box.Text = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Offers the numbers 0 through N, where N is the count of non-empty lines in TestFile; three
    ''' tests give items 0, 1, 2 and 3. The items are Integers, but AddToRule reads Box.Text, so the
    ''' rule receives the digits.
    ''' </summary>
    Private Sub FillTestNumComboBox(ByRef Box As ComboBox)
        Dim TestCount As Integer = 0
        Dim Line As String = Nothing

        Box.Items.Clear()
        If System.IO.File.Exists(TestFile) Then
            Dim Reader As New System.IO.StreamReader(TestFile)
            ' 0 goes in first, so index i always shows the number i.
            Box.Items.Add(0)
            Do Until Reader.EndOfStream
                Line = Reader.ReadLine()
                If String.IsNullOrEmpty(Line) = False Then
                    TestCount = TestCount + 1
                    Box.Items.Add(TestCount)
                End If
            Loop
            Reader.Close()

            Box.SelectedIndex = 0
        Else
            ' Without the file the box has no items and blank text. AddToRule then refuses the
            ' rule until a number is typed.
            Box.Text = Nothing
        End If
    End Sub

    Private Sub FillDivEnumComboBox(ByRef Box As ComboBox)
        Box.Items.Clear()
        Box.Items.Add("Divide")
        Box.Items.Add("Enumerate")
        Box.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Each ParaN sets label N and then either hides box N when ParaName is Nothing or empty, or
    ''' shows it emptied. AddToRule skips hidden boxes, so hiding is how a layout drops a parameter
    ''' from the rule. The token array is not touched here, so callers set ComboBoxValuesN
    ''' alongside.
    ''' </summary>
    Private Sub Para1(ByRef ParaName As String)
        ParaLabel1.Text = ParaName
        If String.IsNullOrEmpty(ParaName) Then
            ' Hiding keeps the old items and text; only visibility marks the box as unused.
            ComboBox1.Visible = False
        Else
            ' Items are cleared before showing, so a box reused by a new layout never offers the
            ' previous layout's list.
            ComboBox1.Items.Clear()
            ComboBox1.Text = Nothing
            ComboBox1.Visible = True
        End If
    End Sub

    Private Sub Para2(ByRef ParaName As String)
        ParaLabel2.Text = ParaName
        If String.IsNullOrEmpty(ParaName) Then
            ComboBox2.Visible = False
        Else
            ComboBox2.Items.Clear()
            ComboBox2.Text = Nothing
            ComboBox2.Visible = True
        End If
    End Sub

    Private Sub Para3(ByRef ParaName As String)
        ParaLabel3.Text = ParaName
        If String.IsNullOrEmpty(ParaName) Then
            ComboBox3.Visible = False
        Else
            ComboBox3.Items.Clear()
            ComboBox3.Text = Nothing
            ComboBox3.Visible = True
        End If
    End Sub

    Private Sub Para4(ByRef ParaName As String)
        ParaLabel4.Text = ParaName
        If String.IsNullOrEmpty(ParaName) Then
            ComboBox4.Visible = False
        Else
            ComboBox4.Items.Clear()
            ComboBox4.Text = Nothing
            ComboBox4.Visible = True
        End If
    End Sub

    Private Sub Para5(ByRef ParaName As String)
        ParaLabel5.Text = ParaName
        If String.IsNullOrEmpty(ParaName) Then
            ComboBox5.Visible = False
        Else
            ComboBox5.Items.Clear()
            ComboBox5.Text = Nothing
            ComboBox5.Visible = True
        End If
    End Sub

    Private Sub Para6(ByRef ParaName As String)
        ParaLabel6.Text = ParaName
        If String.IsNullOrEmpty(ParaName) Then
            ComboBox6.Visible = False
        Else
            ComboBox6.Items.Clear()
            ComboBox6.Text = Nothing
            ComboBox6.Visible = True
        End If
    End Sub

    Private Sub Para7(ByRef ParaName As String)
        ParaLabel7.Text = ParaName
        If String.IsNullOrEmpty(ParaName) Then
            ComboBox7.Visible = False
        Else
            ComboBox7.Items.Clear()
            ComboBox7.Text = Nothing
            ComboBox7.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the rule's leading token from Rules1 when RuleSyntax is 0, and from Rules2 for any
    ''' other value. With no type selected, SelectedIndex is -1 and the array access throws;
    ''' AddButton_Click's Try catches that.
    ''' </summary>
    Private Function GetRuleType() As String

        If (RuleSyntax = 0) Then
            Return Rules1(TypeComboBox.SelectedIndex)
        Else
            Return Rules2(TypeComboBox.SelectedIndex)
        End If
    End Function

    ''' <summary>
    ''' Appends a colon and one parameter to Rule in place. It returns False only when a visible box
    ''' is empty, after telling the user which label is missing. A hidden box adds nothing and
    ''' returns True. Example: OBJ_COVERED_BY_NUMTESTS, then box text 3, then operator index 4, then
    ''' path /top/a gives OBJ_COVERED_BY_NUMTESTS:3:GE:/top/a.
    ''' </summary>
    Private Function AddToRule(ByRef Rule As String, ByRef Box As ComboBox, ByRef Parameter As String, ByRef Values() As String) As Boolean
        AddToRule = True
        If Box.Visible = True Then
            If String.IsNullOrEmpty(Box.Text) Then
                MsgBox("Fill in the value of " + Chr(34) + Parameter + Chr(34), MsgBoxStyle.Critical, "Rule Error")
                AddToRule = False
            ElseIf Values IsNot Nothing AndAlso Box.SelectedIndex >= LBound(Values) AndAlso Box.SelectedIndex <= UBound(Values) Then
                Rule = Rule + ":" + Values(Box.SelectedIndex)
            Else
                Rule = Rule + ":" + Box.Text
            End If
        End If

    End Function

    ''' <summary>
    ''' Closes the dialog. Rules already added stay, since each Add writes at once.
    ''' </summary>
    Private Sub DoneButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DoneButton.Click
        Try
            Me.Close()
        Catch Exp As Exception
            HandleException(Exp, GetErrorMsg(ErrorMsgEnum.rule_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the parameter boxes for the chosen rule type. For each box it sets the label
    ''' through ParaN, fills the list and sets the matching token array, and it hides unused boxes
    ''' with ParaN(Nothing). Names from the Set methods are written into the box text after filling,
    ''' replacing the item the Fill method selected. In syntax 1, types 0 and 4 set up only some
    ''' boxes here; the SelectedIndexChanged events of boxes 1 to 3, fired by their Fill calls, lay
    ''' out the rest.
    ''' </summary>
    Private Sub TypeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeComboBox.SelectedIndexChanged
        Try

            ' RuleSyntax chooses the vocabulary. Any value other than 0 or 1 leaves the current
            ' layout unchanged.
            If (RuleSyntax = 0) Then
                ' An object path has no list source. Box 1 is shown empty for typing unless
                ' ObjectPath was given.
                If TypeComboBox.SelectedIndex = 0 Then                        'OBJ_COVERED_BY_NUMTESTS
                    Para1("Object Path")
                    ComboBoxValues1 = Nothing
                    If String.IsNullOrEmpty(ObjectPath) = False Then
                        ComboBox1.Text = ObjectPath
                    End If
                    Para2("Num of Tests")
                    FillTestNumComboBox(ComboBox2)
                    ComboBoxValues2 = Nothing
                    Para3("Operator")
                    FillOpComboBox(ComboBox3)
                    ComboBoxValues3 = Op
                    Para4(Nothing)
                    ComboBoxValues4 = Nothing
                    Para5(Nothing)
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf TypeComboBox.SelectedIndex = 1 Then                    'TEST_HAS_ATTR
                    Para1("Test Name")
                    ' Test names come from TestFile. Once a name is in box 1, its attributes are
                    ' read from the file Test_ plus that name under the link directory; for
                    ' example, test t1 reads LinkDirectory\Test_t1.
                    FillComboBoxFromFile(ComboBox1, TestFile)
                    ComboBoxValues1 = Nothing
                    If String.IsNullOrEmpty(TestName) = False Then
                        ComboBox1.Text = TestName
                    End If

                    Para2("Attribute Name")
                    ' With no test name, box 2 was already emptied by Para2 and stays empty until
                    ' a test is picked in box 1.
                    If String.IsNullOrEmpty(ComboBox1.Text) = False Then
                        FillComboBoxFromFile(ComboBox2, UCDBLinkData.LinkDirectory + "\Test_" + ComboBox1.Text)
                    End If
                    ComboBoxValues2 = Nothing
                    Para3("Operator")
                    FillOpComboBox(ComboBox3)
                    ComboBoxValues3 = Op
                    Para4("Attribute Value")
                    ComboBoxValues4 = Nothing
                    Para5(Nothing)
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf TypeComboBox.SelectedIndex = 2 Then                    'TESTS_HAVE_ATTR
                    Para1("Operator")
                    FillOpComboBox(ComboBox1)
                    ComboBoxValues1 = Op
                    Para2("Num of Tests")
                    FillTestNumComboBox(ComboBox2)
                    ComboBoxValues2 = Nothing
                    Para3("Attribute Name")
                    ' Attribute names here come from the shared AllTestAttr file rather than a
                    ' per-test file, since this layout has no test box.
                    FillComboBoxFromFile(ComboBox3, UCDBLinkData.LinkDirectory + "\AllTestAttr")
                    ComboBoxValues3 = Nothing
                    Para4("Operator")
                    FillOpComboBox(ComboBox4)
                    ComboBoxValues4 = Op
                    Para5("Attribute Value")
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf TypeComboBox.SelectedIndex = 3 Then                    'RECR_COV_DU_REACHED_GOAL
                    Para1("DU Name")
                    ' DU names come from the DU file, and a DUName given earlier replaces the
                    ' first listed name.
                    FillComboBoxFromFile(ComboBox1, UCDBLinkData.LinkDirectory + "\DU")
                    ComboBoxValues1 = Nothing
                    If String.IsNullOrEmpty(DUName) = False Then
                        ComboBox1.Text = DUName
                    End If
                    ' The coverage goal has no list and no token array, so the typed number goes
                    ' into the rule as is.
                    Para2("Coverage Goal")
                    ComboBoxValues2 = Nothing
                    Para3("Operator")
                    FillOpComboBox(ComboBox3)
                    ComboBoxValues3 = Op
                    Para4("Coverage Type")
                    FillCovTypeComboBox(ComboBox4)
                    ComboBoxValues4 = CovType
                    Para5(Nothing)
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf TypeComboBox.SelectedIndex = 4 Then                    'RECR_COV_INST_REACHED_GOAL
                    Para1("Instance Name")
                    FillComboBoxFromFile(ComboBox1, UCDBLinkData.LinkDirectory + "\Instance")
                    ComboBoxValues1 = Nothing
                    If String.IsNullOrEmpty(InstanceName) = False Then
                        ComboBox1.Text = InstanceName
                    End If
                    Para2("Coverage Goal")
                    ComboBoxValues2 = Nothing
                    Para3("Operator")
                    FillOpComboBox(ComboBox3)
                    ComboBoxValues3 = Op
                    Para4("Coverage Type")
                    FillCovTypeComboBox(ComboBox4)
                    ComboBoxValues4 = CovType
                    Para5(Nothing)
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf TypeComboBox.SelectedIndex = 5 Then                    'RECR_COV_DU
                    Para1("DU Name")
                    FillComboBoxFromFile(ComboBox1, UCDBLinkData.LinkDirectory + "\DU")
                    ComboBoxValues1 = Nothing
                    If String.IsNullOrEmpty(DUName) = False Then
                        ComboBox1.Text = DUName
                    End If
                    ' Only two parameters are used; boxes 3 to 7 are hidden, so AddToRule skips
                    ' them.
                    Para2("Coverage Type")
                    FillCovTypeComboBox(ComboBox2)
                    ComboBoxValues2 = CovType
                    Para3(Nothing)
                    ComboBoxValues3 = Nothing
                    Para4(Nothing)
                    ComboBoxValues4 = Nothing
                    Para5(Nothing)
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf TypeComboBox.SelectedIndex = 6 Then                    'RECR_COV_INST
                    Para1("Instance Name")
                    FillComboBoxFromFile(ComboBox1, UCDBLinkData.LinkDirectory + "\Instance")
                    ComboBoxValues1 = Nothing
                    If String.IsNullOrEmpty(InstanceName) = False Then
                        ComboBox1.Text = InstanceName
                    End If
                    Para2("Coverage Type")
                    FillCovTypeComboBox(ComboBox2)
                    ComboBoxValues2 = CovType
                    Para3(Nothing)
                    ComboBoxValues3 = Nothing
                    Para4(Nothing)
                    ComboBoxValues4 = Nothing
                    Para5(Nothing)
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf TypeComboBox.SelectedIndex = 7 Then                    'GLOBAL_ATTR_HAS_VALUE
                    Para1("Attribute Name")
                    ' Global attribute names come from the GlobalAttr file. The value box is free
                    ' text.
                    FillComboBoxFromFile(ComboBox1, UCDBLinkData.LinkDirectory + "\GlobalAttr")
                    ComboBoxValues1 = Nothing
                    Para2("Operator")
                    FillOpComboBox(ComboBox2)
                    ComboBoxValues2 = Op
                    Para3("Attribute Value")
                    ComboBoxValues3 = Nothing
                    Para4(Nothing)
                    ComboBoxValues4 = Nothing
                    Para5(Nothing)
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                End If
            ElseIf (RuleSyntax = 1) Then
                ' Only box 1 is set up here. Its Fill call selects index 0, firing
                ' ComboBox1_SelectedIndexChanged, which lays out boxes 2 to 7 for IN_NUM_TESTS.
                If TypeComboBox.SelectedIndex = 0 Then
                    Para1("Test Rule Type")
                    FillTestAttrRulesComboBox(ComboBox1)
                    ComboBoxValues1 = TestAttrRules
                ElseIf TypeComboBox.SelectedIndex = 1 Then
                    Para1("Attribute Name")
                    FillComboBoxFromFile(ComboBox1, UCDBLinkData.LinkDirectory + "\GlobalAttr")
                    ComboBoxValues1 = Nothing
                    Para2("Op/Func")
                    FillOpFuncComboBox(ComboBox2)
                    ComboBoxValues2 = OpFunc
                    Para3("Attribute Value")
                    ComboBoxValues3 = Nothing
                    Para4(Nothing)
                    ComboBoxValues4 = Nothing
                    Para5(Nothing)
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf TypeComboBox.SelectedIndex = 2 Then
                    ' Object attribute names have no list source, so both the path box and the
                    ' name box are free text.
                    Para1("Object Path")
                    ComboBoxValues1 = Nothing
                    If String.IsNullOrEmpty(ObjectPath) = False Then
                        ComboBox1.Text = ObjectPath
                    End If
                    Para2("Attribute Name")
                    ComboBoxValues2 = Nothing
                    Para3("Op/Func")
                    FillOpFuncComboBox(ComboBox3)
                    ComboBoxValues3 = OpFunc
                    Para4("Attribute Value")
                    ComboBoxValues4 = Nothing
                    Para5(Nothing)
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf TypeComboBox.SelectedIndex = 3 Then
                    Para1("Object Path")
                    ComboBoxValues1 = Nothing
                    If String.IsNullOrEmpty(ObjectPath) = False Then
                        ComboBox1.Text = ObjectPath
                    End If
                    Para2("Operator")
                    FillOpComboBox(ComboBox2)
                    ComboBoxValues2 = Op
                    Para3("Num of Tests")
                    FillTestNumComboBox(ComboBox3)
                    ComboBoxValues3 = Nothing
                    Para4(Nothing)
                    ComboBoxValues4 = Nothing
                    Para5(Nothing)
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf TypeComboBox.SelectedIndex = 4 Then
                    ' Order matters here. Filling box 2 fires ComboBox2_SelectedIndexChanged,
                    ' which fills box 4 with DU names. Filling box 3 fires
                    ' ComboBox3_SelectedIndexChanged, which lays out boxes 5 to 7 for Total. Para4
                    ' then empties box 4, and this branch refills it from DU, matching box 2's
                    ' default.
                    Para1("Type")
                    FillCovCalcTypeComboBox(ComboBox1)
                    ComboBoxValues1 = CovCalcType
                    Para2("DU/Instance")
                    FillDuInstComboBox(ComboBox2)
                    ComboBoxValues2 = DuInst
                    Para3("Measurement")
                    FillCovSpecialTypeComboBox(ComboBox3)
                    ComboBoxValues3 = CovSpecialType
                    Para4("DU Name")
                    FillComboBoxFromFile(ComboBox4, UCDBLinkData.LinkDirectory + "\DU")
                    ComboBoxValues4 = Nothing
                    If String.IsNullOrEmpty(DUName) = False Then
                        ComboBox4.Text = DUName
                    End If
                End If
            End If
        Catch Exp As Exception
            HandleException(Exp, GetErrorMsg(ErrorMsgEnum.rule_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    ''' <summary>
    ''' Handles changes in the first box, where that box decides later boxes. In syntax 0
    ''' TEST_HAS_ATTR it reloads box 2 with the picked test's attributes. In syntax 1 TEST_ATTRIBUTE
    ''' it rebuilds boxes 2 to 7 for Number of Tests or Specific Test.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If (RuleSyntax = 0) Then
            If TypeComboBox.SelectedIndex = 1 Then
                ' Runs on every index change, including the one raised when FillComboBoxFromFile
                ' fills box 1, and reads ComboBox1.Text as it stands then. A missing Test_ file
                ' for that name leaves box 2 empty.
                FillComboBoxFromFile(ComboBox2, UCDBLinkData.LinkDirectory + "\Test_" + ComboBox1.Text)
            End If
        ElseIf (RuleSyntax = 1) Then
            If TypeComboBox.SelectedIndex = 0 Then
                ' Index 0 is Number of Tests: count, operator, attribute, operator, value. Index 1
                ' is Specific Test: test, attribute, op/func, value.
                If ComboBox1.SelectedIndex = 0 Then
                    Para2("Num of Tests")
                    FillTestNumComboBox(ComboBox2)
                    ComboBoxValues2 = Nothing
                    Para3("Operator")
                    FillOpComboBox(ComboBox3)
                    ComboBoxValues3 = Op
                    Para4("Attribute Name")
                    FillComboBoxFromFile(ComboBox4, UCDBLinkData.LinkDirectory & "\AllTestAttr")
                    ComboBoxValues4 = Nothing
                    Para5("Operator")
                    FillOpComboBox(ComboBox5)
                    ComboBoxValues5 = Op
                    Para6("Attribute Value")
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf ComboBox1.SelectedIndex = 1 Then
                    Para2("Test Name")
                    FillComboBoxFromFile(ComboBox2, TestFile)
                    ComboBoxValues2 = Nothing
                    If String.IsNullOrEmpty(TestName) = False Then
                        ComboBox2.Text = TestName
                    End If

                    Para3("Attribute Name")
                    ' Box 3's attributes depend on the test in box 2.
                    ' ComboBox2_SelectedIndexChanged refreshes them when another test is picked.
                    If String.IsNullOrEmpty(ComboBox2.Text) = False Then
                        FillComboBoxFromFile(ComboBox3, UCDBLinkData.LinkDirectory + "\Test_" + ComboBox2.Text)
                    End If
                    ComboBoxValues3 = Nothing
                    Para4("Op/Func")
                    FillOpFuncComboBox(ComboBox4)
                    ComboBoxValues4 = OpFunc
                    Para5("Attribute Value")
                    ComboBoxValues5 = Nothing
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' In syntax 1 it keeps box 3 in step with the test picked in box 2 for Specific Test. For
    ''' COVERAGE it switches box 4 between DU names and instance paths, following box 2's
    ''' DU/Instance choice. Only box 4's label, list and token array change here; its visibility
    ''' stays as the layout set it.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        If (RuleSyntax = 1) Then
            If TypeComboBox.SelectedIndex = 0 Then
                If ComboBox1.SelectedIndex = 1 Then
                    ' The refill is skipped while box 2 is empty, so box 3 keeps its previous
                    ' list.
                    If String.IsNullOrEmpty(ComboBox2.Text) = False Then
                        FillComboBoxFromFile(ComboBox3, UCDBLinkData.LinkDirectory + "\Test_" + ComboBox2.Text)
                    End If
                End If
            ElseIf TypeComboBox.SelectedIndex = 4 Then
                If ComboBox2.SelectedIndex = 0 Then
                    ' The label is set directly rather than through Para4, so the box is not
                    ' hidden or emptied before its items are replaced.
                    ParaLabel4.Text = "DU Name"
                    FillComboBoxFromFile(ComboBox4, UCDBLinkData.LinkDirectory + "\DU")
                    ComboBoxValues4 = Nothing
                    If String.IsNullOrEmpty(DUName) = False Then
                        ComboBox4.Text = DUName
                    End If
                ElseIf ComboBox2.SelectedIndex = 1 Then
                    ParaLabel4.Text = "Instance Path"
                    FillComboBoxFromFile(ComboBox4, UCDBLinkData.LinkDirectory + "\Instance")
                    ComboBoxValues4 = Nothing
                    If String.IsNullOrEmpty(InstanceName) = False Then
                        ComboBox4.Text = InstanceName
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' For syntax 1 COVERAGE only, lays out boxes 5 to 7 for the chosen measurement. Total takes a
    ''' coverage type. Reached Goal takes a goal, an operator and a coverage type. Percent of Goal
    ''' takes a goal and a coverage type. AddButton_Click reads the boxes in an order that must
    ''' match these layouts.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        If (RuleSyntax = 1) Then
            If TypeComboBox.SelectedIndex = 4 Then

                If ComboBox3.SelectedIndex = 0 Then         ' Total
                    Para5("Coverage Type")
                    FillCovTypeComboBox(ComboBox5)
                    ComboBoxValues5 = CovType
                    Para6(Nothing)
                    ComboBoxValues6 = Nothing
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                ElseIf ComboBox3.SelectedIndex = 1 Then     ' Reached Goal
                    Para5("Coverage Goal")
                    ComboBoxValues5 = Nothing
                    Para6("Operator")
                    FillOpComboBox(ComboBox6)
                    ComboBoxValues6 = Op
                    Para7("Coverage Type")
                    FillCovTypeComboBox(ComboBox7)
                    ComboBoxValues7 = CovType
                ElseIf ComboBox3.SelectedIndex = 2 Then    ' PercentOfGoal
                    Para5("Goal")
                    ComboBoxValues5 = Nothing
                    Para6("Coverage Type")
                    FillCovTypeComboBox(ComboBox6)
                    ComboBoxValues6 = CovType
                    Para7(Nothing)
                    ComboBoxValues7 = Nothing
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the rule string from GetRuleType, appending each visible box through AddToRule in the
    ''' order the rule syntax expects, which often differs from the on-screen order. The first empty
    ''' visible box stops the chain, and then nothing is written. A complete rule goes to
    ''' AddLinkToCell for SheetName, and the dialog stays open for more rules.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim Rule As String
        Dim ToAdd As Boolean

        Try
            Rule = GetRuleType()
            ToAdd = False

            If (RuleSyntax = 0) Then
                ' Count, operator, then path: 2, Equal and top.u1 give
                ' OBJ_COVERED_BY_NUMTESTS:2:EQ:top.u1.
                If TypeComboBox.SelectedIndex = 0 Then                        'OBJ_COVERED_BY_NUMTESTS
                    ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                    If ToAdd = True Then
                        ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                        End If
                    End If
                ElseIf TypeComboBox.SelectedIndex = 2 Then                    'TESTS_HAVE_ATTR
                    ' Box 2's count comes before box 1's operator, followed by attribute name,
                    ' operator and value, e.g. TESTS_HAVE_ATTR:4:GE:status:EQ:pass.
                    ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                    If ToAdd = True Then
                        ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                            If ToAdd = True Then
                                ToAdd = AddToRule(Rule, ComboBox4, ParaLabel4.Text, ComboBoxValues4)
                                If ToAdd = True Then
                                    ToAdd = AddToRule(Rule, ComboBox5, ParaLabel5.Text, ComboBoxValues5)
                                End If
                            End If
                        End If
                    End If
                ElseIf TypeComboBox.SelectedIndex = 3 OrElse TypeComboBox.SelectedIndex = 4 Then 'RECR_COV_DU_REACHED_GOAL | RECR_COV_INST_REACHED_GOAL
                    ' Goal, operator, coverage type, then name: goal 90, Greater Than or Equal,
                    ' Branch Coverage and DU top give RECR_COV_DU_REACHED_GOAL:90:GE:b:top.
                    ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                    If ToAdd = True Then
                        ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox4, ParaLabel4.Text, ComboBoxValues4)
                            If ToAdd = True Then
                                ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                            End If
                        End If
                    End If
                ElseIf TypeComboBox.SelectedIndex = 5 OrElse TypeComboBox.SelectedIndex = 6 Then 'RECR_COV_DU | RECR_COV_INST
                    ' Coverage type first, then name: Toggle Coverage and instance /top/u1 give
                    ' RECR_COV_INST:t:/top/u1.
                    ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                    If ToAdd = True Then
                        ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                    End If
                Else
                    ' Covers TEST_HAS_ATTR and GLOBAL_ATTR_HAS_VALUE in on-screen order. Boxes
                    ' hidden by the layout are skipped, so chaining through box 5 adds nothing for
                    ' the three-parameter type.
                    ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                    If ToAdd = True Then
                        ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                            If ToAdd = True Then
                                ToAdd = AddToRule(Rule, ComboBox4, ParaLabel4.Text, ComboBoxValues4)
                                If ToAdd = True Then
                                    ToAdd = AddToRule(Rule, ComboBox5, ParaLabel5.Text, ComboBoxValues5)
                                End If
                            End If
                        End If
                    End If
                End If

            ElseIf (RuleSyntax = 1) Then
                If TypeComboBox.SelectedIndex = 0 Then
                    ' Box 1's own token comes first here, so the rule reads
                    ' TEST_ATTRIBUTE:IN_NUM_TESTS followed by count, operator, attribute, operator
                    ' and value.
                    If ComboBox1.SelectedIndex = 0 Then         'IN_NUM_TESTS
                        ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                            If ToAdd = True Then
                                ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                                If ToAdd = True Then
                                    ToAdd = AddToRule(Rule, ComboBox4, ParaLabel4.Text, ComboBoxValues4)
                                    If ToAdd = True Then
                                        ToAdd = AddToRule(Rule, ComboBox5, ParaLabel5.Text, ComboBoxValues5)
                                        If ToAdd = True Then
                                            ToAdd = AddToRule(Rule, ComboBox6, ParaLabel6.Text, ComboBoxValues6)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else                                        'SPECIFIC_TESTS
                        ' Same chain, but box 6 is hidden in this layout, so five parameters are
                        ' appended, e.g. TEST_ATTRIBUTE:SPECIFIC_TESTS:t1:status:EQ:pass.
                        ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                            If ToAdd = True Then
                                ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                                If ToAdd = True Then
                                    ToAdd = AddToRule(Rule, ComboBox4, ParaLabel4.Text, ComboBoxValues4)
                                    If ToAdd = True Then
                                        ToAdd = AddToRule(Rule, ComboBox5, ParaLabel5.Text, ComboBoxValues5)
                                        If ToAdd = True Then
                                            ToAdd = AddToRule(Rule, ComboBox6, ParaLabel6.Text, ComboBoxValues6)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                ElseIf TypeComboBox.SelectedIndex = 1 Then  'GLOBAL_ATTRIBUTE
                    ' Attribute name, op/func token, then value: picking Percent Of (index 6) with
                    ' value 50 gives GLOBAL_ATTRIBUTE:mode:PERCENTOF:50.
                    ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                    If ToAdd = True Then
                        ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                        End If
                    End If

                ElseIf TypeComboBox.SelectedIndex = 2 Then  'OBJECT_ATTRIBUTE
                    ' The path goes last although it sits in box 1: attribute name, op/func,
                    ' value, then path.
                    ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                    If ToAdd = True Then
                        ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox4, ParaLabel4.Text, ComboBoxValues4)
                            If ToAdd = True Then
                                ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                            End If
                        End If
                    End If

                ElseIf TypeComboBox.SelectedIndex = 3 Then  'OBJECT_COVERED
                    ' Number of tests from box 3, operator from box 2, path last: 2 tests, Less
                    ' Than and /top/a give OBJECT_COVERED:2:LT:/top/a.
                    ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                    If ToAdd = True Then
                        ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                        End If
                    End If

                ElseIf TypeComboBox.SelectedIndex = 4 Then  'COVERAGE
                    ' For every measurement, the DU or instance name from box 4 is appended last,
                    ' after the measurement-specific boxes. Total example: Recursive, DU, Total,
                    ' Statement Coverage and DU top give COVERAGE:RECURSIVE:DU:TOTAL:s:top.
                    If ComboBox3.SelectedIndex = 0 Then         ' Total
                        ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                            If ToAdd = True Then
                                ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                                If ToAdd = True Then
                                    ToAdd = AddToRule(Rule, ComboBox5, ParaLabel5.Text, ComboBoxValues5)
                                    If ToAdd = True Then
                                        ToAdd = AddToRule(Rule, ComboBox4, ParaLabel4.Text, ComboBoxValues4)
                                    End If
                                End If
                            End If
                        End If
                    ElseIf ComboBox3.SelectedIndex = 1 Then     ' Reached Goal
                        ' Reached Goal example: Local, Instance, goal 80, Greater Than, Branch
                        ' Coverage and /top/u1 give
                        ' COVERAGE:LOCAL:INSTANCE:REACHED_GOAL:80:GT:b:/top/u1.
                        ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                            If ToAdd = True Then
                                ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                                If ToAdd = True Then
                                    ToAdd = AddToRule(Rule, ComboBox5, ParaLabel5.Text, ComboBoxValues5)
                                    If ToAdd = True Then
                                        ToAdd = AddToRule(Rule, ComboBox6, ParaLabel6.Text, ComboBoxValues6)
                                        If ToAdd = True Then
                                            ToAdd = AddToRule(Rule, ComboBox7, ParaLabel7.Text, ComboBoxValues7)
                                            If ToAdd = True Then
                                                ToAdd = AddToRule(Rule, ComboBox4, ParaLabel4.Text, ComboBoxValues4)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ElseIf ComboBox3.SelectedIndex = 2 Then    ' PercentOfGoal
                        ' Goal from box 5 and coverage type from box 6, with no operator, e.g.
                        ' COVERAGE:RECURSIVE:DU:PERCENT_OF_GOAL:75:t:top.
                        ToAdd = AddToRule(Rule, ComboBox1, ParaLabel1.Text, ComboBoxValues1)
                        If ToAdd = True Then
                            ToAdd = AddToRule(Rule, ComboBox2, ParaLabel2.Text, ComboBoxValues2)
                            If ToAdd = True Then
                                ToAdd = AddToRule(Rule, ComboBox3, ParaLabel3.Text, ComboBoxValues3)
                                If ToAdd = True Then
                                    ToAdd = AddToRule(Rule, ComboBox5, ParaLabel5.Text, ComboBoxValues5)
                                    If ToAdd = True Then
                                        ToAdd = AddToRule(Rule, ComboBox6, ParaLabel6.Text, ComboBoxValues6)
                                        If ToAdd = True Then
                                            ToAdd = AddToRule(Rule, ComboBox4, ParaLabel4.Text, ComboBoxValues4)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' ToAdd stays False when a visible box was empty or no branch above matched, so
            ' nothing is passed on.
            If ToAdd = True Then
                Dim myStrArr() As String = Nothing

                ' myStrArr starts as Nothing and is given the rule through AddToStrDynamicArray
                ' before it is passed to AddLinkToCell with the link kind Rule.
                AddToStrDynamicArray(Rule, myStrArr)

                AddLinkToCell(SheetName, myStrArr, "Rule")
            End If


        Catch Exp As Exception
            HandleException(Exp, GetErrorMsg(ErrorMsgEnum.rule_dialog_exception, Nothing, Nothing, Nothing))

        End Try
    End Sub

    ''' <summary>
    ''' Runs on every activation but reloads only when the active worksheet differs from SheetName.
    ''' Switching sheets while the dialog is open therefore points every list at the new sheet's
    ''' test plan. It loads or adds the plan's link record, resets TestFile, and refills only the
    ''' file-backed boxes of the current layout, leaving typed values and operator choices alone.
    ''' </summary>
    Private Sub UCDBRuleForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim TestPlanName As String
        Try
            ' Load runs before the first Activated, so the layout built during Load had no
            ' TestFile; this first pass fills those lists.
            If SheetName <> GetActiveSheetName() Then
                SheetName = GetActiveSheetName()

                ' The tab details of the sheet give the test plan name whose link record supplies
                ' LinkDirectory.
                Dim TabInfo As TabDataT = GetTabDetails(SheetName)

                TestPlanName = TabInfo.TPName

                If UCDBLinkData.GetUCDBLinkRecord(TestPlanName) = False Then
                    UCDBLinkData.AddUCDBLinkRecord(TestPlanName)
                End If
                ' Every test-based list in the form reads this path, and this is the only place it
                ' is set.
                TestFile = UCDBLinkData.LinkDirectory + "\Test"

                If RuleSyntax = 0 Then
                    ' The indexes mirror the TypeComboBox layouts: 0 and 2 count tests in box 2, 1
                    ' lists tests in box 1, 3 and 5 list DUs, 4 and 6 list instances, and 7 lists
                    ' global attributes.
                    If TypeComboBox.SelectedIndex = 0 OrElse TypeComboBox.SelectedIndex = 2 Then
                        FillTestNumComboBox(ComboBox2)
                    ElseIf TypeComboBox.SelectedIndex = 1 Then
                        FillComboBoxFromFile(ComboBox1, TestFile)
                        If String.IsNullOrEmpty(TestName) = False Then
                            ComboBox1.Text = TestName
                        End If
                    ElseIf TypeComboBox.SelectedIndex = 3 OrElse TypeComboBox.SelectedIndex = 5 Then
                        FillComboBoxFromFile(ComboBox1, UCDBLinkData.LinkDirectory + "\DU")
                        If String.IsNullOrEmpty(DUName) = False Then
                            ComboBox1.Text = DUName
                        End If
                    ElseIf TypeComboBox.SelectedIndex = 4 OrElse TypeComboBox.SelectedIndex = 6 Then
                        FillComboBoxFromFile(ComboBox1, UCDBLinkData.LinkDirectory + "\Instance")
                        If String.IsNullOrEmpty(InstanceName) = False Then
                            ComboBox1.Text = InstanceName
                        End If
                    ElseIf TypeComboBox.SelectedIndex = 7 Then
                        FillComboBoxFromFile(ComboBox1, UCDBLinkData.LinkDirectory + "\GlobalAttr")
                    End If
                ElseIf RuleSyntax = 1 Then
                    If TypeComboBox.SelectedIndex = 0 Then
                        If ComboBox1.SelectedIndex = 0 Then
                            FillTestNumComboBox(ComboBox2)
                            FillComboBoxFromFile(ComboBox4, UCDBLinkData.LinkDirectory + "\AllTestAttr")
                        ElseIf ComboBox1.SelectedIndex = 1 Then
                            FillComboBoxFromFile(ComboBox2, TestFile)
                            If String.IsNullOrEmpty(TestName) = False Then
                                ComboBox2.Text = TestName
                            End If
                            If String.IsNullOrEmpty(ComboBox2.Text) = False Then
                                FillComboBoxFromFile(ComboBox3, UCDBLinkData.LinkDirectory + "\Test_" + ComboBox2.Text)
                            End If
                        End If
                    ElseIf TypeComboBox.SelectedIndex = 1 Then  'GLOBAL_ATTRIBUTE
                        FillComboBoxFromFile(ComboBox1, UCDBLinkData.LinkDirectory + "\GlobalAttr")
                    ElseIf TypeComboBox.SelectedIndex = 3 Then  'OBJECT_COVERED
                        FillTestNumComboBox(ComboBox3)
                    ElseIf TypeComboBox.SelectedIndex = 4 Then  'COVERAGE
                        ' ComboBox2 chooses whether box 4 lists DU or instance names.
                        FillComboBoxFromFile(ComboBox4, UCDBLinkData.LinkDirectory + If(ComboBox2.SelectedIndex = 1, "\Instance", "\DU"))
                        ' The saved name follows the same choice, so an instance name is written
                        ' only over an instance list and a DU name only over a DU list.
                        Dim PickedName As String = If(ComboBox2.SelectedIndex = 1, InstanceName, DUName)
                        If String.IsNullOrEmpty(PickedName) = False Then
                            ComboBox4.Text = PickedName
                        End If
                    End If
                End If
            End If


        Catch Exp As Exception
            HandleException(Exp, GetErrorMsg(ErrorMsgEnum.rule_dialog_exception, Nothing, Nothing, Nothing))

        End Try
    End Sub

    ''' <summary>
    ''' Chooses the first rule type from the names given through the Set methods. It checks DUName,
    ''' then InstanceName, then TestName, then ObjectPath (syntax 1 only); when several are set, the
    ''' earliest in that order wins. Setting SelectedIndex raises the handlers that build the
    ''' layout, so no layout code runs here directly.
    ''' </summary>
    Private Sub UCDBRuleForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If RuleSyntax = 0 Then
                If (String.IsNullOrEmpty(DUName) = False) Then
                    TypeComboBox.SelectedIndex = 3 'RECR_COV_DU_REACHED_GOAL
                ElseIf (String.IsNullOrEmpty(InstanceName) = False) Then
                    TypeComboBox.SelectedIndex = 4 'RECR_COV_INST_REACHED_GOAL
                ElseIf (String.IsNullOrEmpty(TestName) = False) Then
                    TypeComboBox.SelectedIndex = 1 'TEST_HAS_ATTR
                Else
                    TypeComboBox.SelectedIndex = 0 'OBJ_COVERED_BY_NUMTESTS
                End If
            ElseIf RuleSyntax = 1 Then
                If (String.IsNullOrEmpty(DUName) = False) Then           'Coverage          RECR_COV_DU
                    TypeComboBox.SelectedIndex = 4
                    ComboBox2.SelectedIndex = 0
                ElseIf (String.IsNullOrEmpty(InstanceName) = False) Then   'Coverage          RECR_COV_INST
                    TypeComboBox.SelectedIndex = 4
                    ' Index 1 raises ComboBox2_SelectedIndexChanged, which relabels box 4 and
                    ' loads instance paths with InstanceName prefilled.
                    ComboBox2.SelectedIndex = 1
                ElseIf (String.IsNullOrEmpty(TestName) = False) Then     'Test Attribute
                    TypeComboBox.SelectedIndex = 0
                    ' Index 1 runs ComboBox1_SelectedIndexChanged for Specific Test, which writes
                    ' TestName into box 2.
                    ComboBox1.SelectedIndex = 1
                ElseIf (String.IsNullOrEmpty(ObjectPath) = False) Then
                    TypeComboBox.SelectedIndex = 2
                Else
                    TypeComboBox.SelectedIndex = 0
                    ComboBox1.SelectedIndex = 0
                End If
            End If

        Catch Exp As Exception
            HandleException(Exp, GetErrorMsg(ErrorMsgEnum.rule_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    ''' <summary>
    ''' Only stores the name. It takes effect at Load and whenever a layout that uses it is built,
    ''' not on a box already shown.
    ''' </summary>
    Public Sub SetObjectPath(ByVal NewLink As String)
        ObjectPath = NewLink
    End Sub

    Public Sub SetTestName(ByVal NewLink As String)
        TestName = NewLink
    End Sub

    Public Sub SetDUName(ByVal NewLink As String)
        DUName = NewLink
    End Sub

    Public Sub SetInstanceName(ByVal NewLink As String)
        InstanceName = NewLink
    End Sub

End Class
