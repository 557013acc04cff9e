' Builds a SharePoint CAML Where clause from a tree view that users grow one condition at a time.
' InitializeControl must run first: it stores the request manager, site URL and list GUID, fills
' the operator list and adds the root Where node. LoadFields asks the manager for the list's
' fields, and OnCollect adds each one to the field combo. The And and Or buttons pass the chosen
' field, operator and value to CreateNode, which makes a relational node, and
' ArrangeLogicalOperator places that node. GetSPQueryString then walks the tree into XML.
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting.UI
''' <summary>
''' Implements IFieldCollectRequest so the control itself can be passed to the request manager as
''' the receiver of field results.
''' </summary>
Public Class SPQueryControl
    Implements IFieldCollectRequest

#Region "Declarations"
    ''' <summary>
    ''' Time zone and locale are only stored and returned by their properties here; the URL and list
    ''' GUID are set by InitializeControl and read back through the interface properties.
    ''' </summary>
    Private m_TimeZoneID As Integer
    Private m_LocaleID As Integer
    Private m_ListGuid As Guid
    Private m_Url As String

    ''' <summary>
    ''' Set by InitializeControl and used by LoadFields, so calling LoadFields before
    ''' InitializeControl hits a null reference.
    ''' </summary>
    Private manager As HttpRequestManager

    ''' <summary>
    ''' True only while LoadFields is inside its request call.
    ''' </summary>
    Private isfieldLoaded As Boolean = False
#End Region

#Region "Constructor"
    Public Sub New()
        Me.InitializeComponent()
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' The root Where node ends up selected, so the first And or Or click attaches under it.
    ''' GetSPQueryString always reads Nodes(0) as this root.
    ''' </summary>
    Public Sub InitializeControl(ByVal manager As HttpRequestManager, ByVal webUrl As String, ByVal listGuid As Guid)
        Me.manager = manager
        m_Url = webUrl
        m_ListGuid = listGuid
        InitialiseOperators()

        ' Add a new node
        QueryView.Nodes.Add(New SPQueryNode("Where", "<Where>"))
        QueryView.Nodes(0).Expand()
        QueryView.SelectedNode = QueryView.Nodes(0)
    End Sub

    ''' <summary>
    ''' Returns an empty string when the root has no conditions; otherwise it returns the outer XML
    ''' of a Where element, such as &lt;Where&gt;&lt;Eq&gt;...&lt;/Eq&gt;&lt;/Where&gt; for a single
    ''' condition.
    ''' </summary>
    Public Function GetSPQueryString() As String
        Dim ret As String = String.Empty
        Dim strXml As String = String.Empty
        Dim objXmlDom As XmlDocument = New XmlDocument

        Dim FNode As SPQueryNode
        ' The Where element is created but never attached to the document. LoopSubNodes reloads
        ' that same document with each condition's XML, and a detached element survives LoadXml.
        Dim objLoadNode As XmlNode = objXmlDom.CreateElement("Where")
        ' Nodes(0) throws if InitializeControl never ran.
        FNode = CType(Me.QueryView.Nodes(0), SPQueryNode)
        If (FNode.Nodes.Count > 0) Then
            Dim mySPQueryNode As SPQueryNode
            For Each mySPQueryNode In FNode.Nodes
                LoopSubNodes(mySPQueryNode, CType(objLoadNode, XmlElement))
            Next
            Return objLoadNode.OuterXml
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Recursively appends the XML for one tree node under parentElement. Nodes tagged neither
    ''' Relational nor Logical are skipped, along with their children.
    ''' </summary>
    Private Sub LoopSubNodes(ByVal myParent As SPQueryNode, ByVal parentElement As System.Xml.XmlElement)
        Dim outerXml As String = String.Empty
        If (myParent.Tag = "Relational") Then

            Dim currenctDoc As XmlDocument = parentElement.OwnerDocument
            ' LoadXml replaces the document's content with this node's stored XML. FirstChild then
            ' becomes its comparison element, which belongs to the same document and so can be
            ' appended to parentElement.
            currenctDoc.LoadXml(myParent.QueryString)

            ' Keeps each element binary. The first two conditions are appended directly, and each
            ' later one is paired with the current last child inside a new element named like the
            ' parent. For And children A, B, C, D this yields And(A, And(And(B, C), D)).
            If (parentElement.ChildNodes.Count < 2) Then
                parentElement.AppendChild(currenctDoc.FirstChild)
            Else
                ' The last child is cloned before it is removed, so the new wrapper holds a copy
                ' while the original is detached.
                Dim lastNode As XmlElement = CType(parentElement.LastChild.Clone, XmlElement)
                Dim orNode As XmlElement = parentElement.OwnerDocument.CreateElement(parentElement.Name)

                orNode.AppendChild(lastNode)
                orNode.AppendChild(currenctDoc.FirstChild)

                'Remove last child
                parentElement.RemoveChild(parentElement.LastChild)

                parentElement.AppendChild(orNode)
            End If

        ElseIf myParent.Tag = "Logical" Then
            Dim mySPQueryNode As SPQueryNode
            ' Logical nodes become an element named by their text (And or Or), and their children
            ' are written into it recursively.
            Dim tempNode As XmlElement = parentElement.OwnerDocument.CreateElement(myParent.Text)
            parentElement.AppendChild(tempNode)
            For Each mySPQueryNode In myParent.Nodes
                LoopSubNodes(mySPQueryNode, tempNode)
            Next
        End If


        Return
    End Sub

#End Region

#Region "Utility Functions"

    ''' <summary>
    ''' Arranges two nodes in the tree view
    ''' </summary>
    ''' <param name="Parent"></param>
    ''' <param name="Child"></param>
    ''' <param name="NodeAction">Action to be taken for two nodes</param>
    ''' <remarks></remarks>
    Private Sub ArrangeLogicalOperator(ByVal Parent As SPQueryNode, ByVal Child As SPQueryNode, ByVal NodeAction As String)
        ' Does nothing when no node is selected or CreateNode returned Nothing. The selected node
        ' decides where the new condition goes.
        If Parent IsNot Nothing AndAlso Child IsNot Nothing Then
            ' Under the root, the first condition goes in directly. A lone relational first child
            ' is wrapped together with the new condition in a new logical node. A first child with
            ' the same operator takes the new condition at its front.
            If Parent.Text = "Where" Then ''If parent node is 'Where' then child can be added
                If Parent.Nodes.Count = 0 Then
                    Parent.Nodes.Insert(0, Child)
                Else
                    Dim LogicalNode As SPQueryNode = CType(Parent.FirstNode, SPQueryNode)
                    If LogicalNode.Tag = "Relational" Then
                        Dim _newLogicalNode As SPQueryNode = New SPQueryNode(NodeAction, "<" & NodeAction & ">")
                        _newLogicalNode.Tag = "Logical"
                        LogicalNode.Remove()
                        _newLogicalNode.Nodes.Insert(0, Child)
                        _newLogicalNode.Nodes.Insert(1, LogicalNode)
                        Parent.Nodes.Insert(0, _newLogicalNode)
                    ElseIf LogicalNode.Text = NodeAction Then
                        LogicalNode.Nodes.Insert(0, Child)
                    Else
                        ' The first child is a logical node of the other operator. The condition
                        ' goes into the next sibling if one exists, whatever its operator;
                        ' otherwise it goes into a new logical node inserted ahead of the first
                        ' child.
                        Dim TempNode As SPQueryNode = Nothing
                        TempNode = CType(LogicalNode.NextNode, SPQueryNode)
                        If TempNode IsNot Nothing Then
                            TempNode.Nodes.Insert(0, Child)
                        Else
                            Dim _newLogicalNode As SPQueryNode = New SPQueryNode(NodeAction, "<" & NodeAction & ">")
                            _newLogicalNode.Tag = "Logical"
                            _newLogicalNode.Nodes.Insert(0, Child)
                            Parent.Nodes.Insert(0, _newLogicalNode)
                        End If
                    End If
                End If
            Else
                ' A selected logical node is replaced in its parent by a new logical node that
                ' holds the new condition first and the old subtree second. For example, selecting
                ' And(A, B) and pressing Or gives Or(C, And(A, B)).
                If Parent.Tag = "Logical" Then
                    Dim sibling As SPQueryNode = CType(Parent.Parent, SPQueryNode)
                    Dim _newLogicalNode As SPQueryNode = New SPQueryNode(NodeAction, "<" & NodeAction & ">")
                    _newLogicalNode.Tag = "Logical"
                    Parent.Remove()
                    _newLogicalNode.Nodes.Insert(0, Child)
                    _newLogicalNode.Nodes.Insert(1, Parent)
                    sibling.Nodes.Insert(0, _newLogicalNode)
                Else
                    ' A selected condition and the new condition become the two children of a new
                    ' logical node, inserted at index 0 of the condition's parent. The message
                    ' appears only for a parentless node whose text is not Where.
                    Dim parentNode As SPQueryNode = Nothing
                    parentNode = CType(Parent.Parent, SPQueryNode)
                    If parentNode IsNot Nothing Then
                        Dim _newLogicalNode As SPQueryNode = New SPQueryNode(NodeAction, "<" & NodeAction & ">")
                        _newLogicalNode.Tag = "Logical"
                        Parent.Remove()
                        _newLogicalNode.Nodes.Insert(0, Parent)
                        _newLogicalNode.Nodes.Insert(1, Child)
                        parentNode.Nodes.Insert(0, _newLogicalNode)
                    Else
                        MessageBox.Show("Not possible expression")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Initailse operators
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitialiseOperators()
        ' Add the equality operators
        ' These operators can be applied to value or computed field & value
        cboOperator.Items.Add(New QueryItem("=", "Eq", "Operator"))
        ' The second argument is the CAML element name that CreateNode uses as the wrapping tag,
        ' so Neq gives <Neq>...</Neq>. The first argument is what the combo shows through
        ' ToString.
        cboOperator.Items.Add(New QueryItem("<>", "Neq", "Operator"))
        cboOperator.Items.Add(New QueryItem("<", "Lt", "Operator"))
        cboOperator.Items.Add(New QueryItem("<=", "Leq", "Operator"))
        cboOperator.Items.Add(New QueryItem(">", "Gt", "Operator"))
        cboOperator.Items.Add(New QueryItem(">=", "Geq", "Operator"))

        ' Applied to computed field
        cboOperator.Items.Add(New QueryItem("Begins With", "BeginsWith", "Operator"))
        cboOperator.Items.Add(New QueryItem("Contains", "Contains", "Operator"))

        ' Add the null operators
        ' These operators applied to only Computed Field
        cboOperator.Items.Add(New QueryItem("Is Null", "IsNull", "Operator-NoValue"))
        ' The Operator-NoValue type makes the operator handler disable the value panel, and it
        ' makes CreateNode leave out the Value element.
        cboOperator.Items.Add(New QueryItem("Is Not Null", "IsNotNull", "Operator-NoValue"))
    End Sub
#End Region

#Region "Control Event Handlers"

    ''' <summary>
    ''' Builds a condition from the current selections and joins it to the selected tree node with
    ''' And.
    ''' </summary>
    Private Sub cmdAnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnd.Click
        Dim SelectedParentNode As SPQueryNode = Nothing
        Dim SubNode As SPQueryNode = Nothing
        SelectedParentNode = CType(QueryView.SelectedNode, SPQueryNode)
        SubNode = CreateNode()
        Me.ArrangeLogicalOperator(SelectedParentNode, SubNode, "And")
    End Sub

    ''' <summary>
    ''' Same as the And button, but joins with Or.
    ''' </summary>
    Private Sub cmdOr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOr.Click
        Dim SelectedParentNode As SPQueryNode = Nothing
        Dim SubNode As SPQueryNode = Nothing
        SelectedParentNode = CType(QueryView.SelectedNode, SPQueryNode)
        SubNode = CreateNode()
        Me.ArrangeLogicalOperator(SelectedParentNode, SubNode, "Or")
    End Sub

    ''' <summary>
    ''' Shows one value editor at a time to match the field's type; CreateNode branches on the same
    ''' type to read the value.
    ''' </summary>
    Private Sub cboField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField.SelectionChangeCommitted
        Dim Field As QueryItem
        If Not cboField.SelectedItem Is Nothing Then
            Field = CType(cboField.SelectedItem, QueryItem)

            If Field.Type = "DateTime" Then
                'Change the value control to DateTimePicker
                txtValue.Visible = False
                dtValue.Visible = True
                cmbBoolean.Visible = False

            ElseIf Field.Type = "Boolean" Then
                'Change the value control to ComboBox
                dtValue.Visible = False
                txtValue.Visible = False
                cmbBoolean.Visible = True
            Else
                'Change the value control back to TextBox
                dtValue.Visible = False
                txtValue.Visible = True
                cmbBoolean.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only plain Operator items enable the value panel. CreateNode reads this Enabled flag to
    ''' decide whether to collect a value at all.
    ''' </summary>
    Private Sub cboOperator_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOperator.SelectionChangeCommitted
        Dim [Operator] As QueryItem
        If Not cboOperator.SelectedItem Is Nothing Then
            [Operator] = CType(cboOperator.SelectedItem, QueryItem)

            If [Operator].Type = "Operator" Then
                Me.ValuePanel.Enabled = True
            Else
                Me.ValuePanel.Enabled = False
            End If
        End If
    End Sub
#End Region

#Region "Tree View Query Functions"
    ''' <summary>
    ''' Produces a Relational node whose text is for display and whose query string is one CAML
    ''' comparison. For example, field ows_Title, operator Eq and value a&amp;b give
    ''' &lt;Eq&gt;&lt;FieldRef Name=.../&gt;&lt;Value
    ''' Type='Text'&gt;a&amp;amp;b&lt;/Value&gt;&lt;/Eq&gt;.
    ''' </summary>
    Private Function CreateNode() As SPQueryNode
        Dim DisplayText As String
        Dim XmlElements As String
        Dim Node As SPQueryNode = Nothing
        Dim Field As QueryItem
        Dim FieldName As String = String.Empty
        Dim valueString As String
        Dim XmlValue As String
        Dim [Operator] As QueryItem
        Dim OperatorName As String = String.Empty
        Dim ValueType As String = "Text"
        valueString = String.Empty
        XmlValue = String.Empty

        Field = CType(Me.cboField.SelectedItem, QueryItem)
        [Operator] = CType(Me.cboOperator.SelectedItem, QueryItem)
        ' With nothing selected, casting a null SelectedItem to the QueryItem structure yields its
        ' default value, whose InternalName is Nothing. The method then returns Nothing.
        If Field.InternalName Is Nothing OrElse [Operator].InternalName Is Nothing Then
            Return Nothing
        End If
        ' Strips the ows_ prefix, so ows_Title becomes Title. Replace removes every occurrence,
        ' not only a leading one.
        FieldName = Field.InternalName.Replace("ows_", "")
        OperatorName = [Operator].InternalName

        ' The value panel state, not the operator type, decides whether a value is read.
        If Me.ValuePanel.Enabled Then
            If Field.Type = "DateTime" Then
                ' The display value uses the current culture's date format, while the XML value
                ' below does not depend on culture.
                valueString = CStr(Me.dtValue.Value.Date)
                Dim selectedDate As DateTime = Me.dtValue.Value.Date
                ' Month and day are zero-padded; month 3 and day 5 end the value with "-03-05".
                XmlValue = selectedDate.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
                ValueType = "DateTime"
            ElseIf Field.Type = "Boolean" Then
                ' Boolean values pass through as the combo's text and are still typed as Text in
                ' the Value element.
                valueString = Me.cmbBoolean.Text
                XmlValue = valueString
            Else
                valueString = Me.txtValue.Text
                XmlValue = valueString
            End If
        Else
            valueString = String.Empty
            XmlValue = String.Empty
        End If

        If [Operator].Type = "Operator" Then
            DisplayText = "[" & Field.DisplayName & "] " & [Operator].DisplayName & " " & Pelvera.Windows.Application.Text.StringFormat.Quotes(valueString)
        Else
            DisplayText = "[" & Field.DisplayName & "] " & [Operator].DisplayName
        End If

        XmlElements = "<FieldRef Name=" & Pelvera.Windows.Application.Text.StringFormat.Quotes(FieldName) & "/>"

        If [Operator].Type = "Operator" Then
            ' The value is sent as DateTime for date fields and as Text otherwise. It is escaped here, while
            ' the display text keeps the raw input.
            XmlElements = XmlElements & "<Value Type='" & ValueType & "'>" & System.Security.SecurityElement.Escape(XmlValue) & "</Value>"
        End If

        ' The operator's internal name wraps the field reference and the value.
        XmlElements = "<" & OperatorName & ">" & XmlElements & "</" & OperatorName & ">"

        Node = New SPQueryNode(DisplayText, XmlElements)
        ' ArrangeLogicalOperator and LoopSubNodes test for this tag to treat the node as a leaf
        ' condition.
        Node.Tag = "Relational"

        Return Node
    End Function
#End Region

#Region "Property Collection Backing Field"

    ''' <summary>
    ''' TimeZoneID and LocaleID are only stored and returned in this class.
    ''' </summary>
    Public Property TimeZoneID() As Integer
        Get
            Return Me.m_TimeZoneID
        End Get
        Set(ByVal value As Integer)
            Me.m_TimeZoneID = value
        End Set
    End Property

    Public Property LocaleID() As Integer
        Get
            Return Me.m_LocaleID
        End Get
        Set(ByVal value As Integer)
            Me.m_LocaleID = value
        End Set
    End Property

#End Region

#Region "Field Collect Request Handlers"
    ''' <summary>
    ''' Clears the field list, then sends a CollectField request with this control as the receiver;
    ''' fields come back through OnCollect. The wait cursor is set before the call and reset after
    ''' it.
    ''' </summary>
    Public Sub LoadFields()
        isfieldLoaded = True
        Cursor.Current = Cursors.WaitCursor
        ' Gather the field from the SharePoint
        cboField.Items.Clear()
        Me.manager.SendRequest(RequestType.CollectField, Me, False, "")
        Cursor.Current = Cursors.Default
        isfieldLoaded = False
    End Sub


    ''' <summary>
    ''' Adds one combo item per field result. The cast throws if a result is not a
    ''' FieldRequestResult. The field's type string becomes the QueryItem Type that the field
    ''' handler and CreateNode branch on.
    ''' </summary>
    Public Sub OnCollect(ByVal result As RequestResult) Implements IFieldCollectRequest.OnCollect
        Dim Field As RequestManagement.FieldRequestResult
        Field = CType(result, RequestManagement.FieldRequestResult)

        ' Items are cleared in LoadFields before each request, so each field is listed once.
        cboField.Items.Add(New QueryItem(Field.DisplayName, Field.InternalName, Field.Type))
    End Sub

    ''' <summary>
    ''' Url and ListGuid return the values given to InitializeControl and expose them to the request
    ''' manager through IFieldCollectRequest.
    ''' </summary>
    Public ReadOnly Property Url() As String Implements IFieldCollectRequest.Url
        Get
            Return Me.m_Url
        End Get
    End Property

    Public ReadOnly Property ListGuid() As Guid Implements IFieldCollectRequest.ListGuid
        Get
            Return Me.m_ListGuid
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Serves both fields and operators. For fields, Type holds the field type; for operators, it
    ''' holds Operator or Operator-NoValue. ToString returns DisplayName, so the combos list display
    ''' names while the code reads InternalName.
    ''' </summary>
    Private Structure QueryItem

        Public DisplayName As String
        Public InternalName As String
        Public [Type] As String

        Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal [type] As String)
            Me.DisplayName = displayName
            Me.InternalName = internalName
            Me.Type = [type]
        End Sub

        Public Overrides Function ToString() As String
            Return Me.DisplayName
        End Function
    End Structure

End Class
End Namespace
