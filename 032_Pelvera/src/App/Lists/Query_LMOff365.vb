' Lets a user build a nested And/Or filter tree over a list's fields and turn it into an XML query
' string. SetupListQuery must run first: it stores the connection, list URL and GUID, loads the
' operator combo and adds the root node that ConstructQuery and ToCamlString rely on. Collect
' passes this control to the connection as an IFieldCollector, and OnCollect fills the field
' combo. The And and Or buttons build one condition node with GenerateExpression and place it in
' QueryView through ConstructQuery. ToCamlString then walks the tree recursively with
' IterateFilterView.
Imports System.Xml
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Text

Namespace App.Lists
Partial Public Class Query_LMOff365
    Inherits UserControl
    Implements IFieldCollector

    Private _writeCount As Integer
    Private _readCount As Integer
    ''' <summary>
    ''' Set only by SetupListQuery and exposed through the IFieldCollector properties Url and
    ''' ListGuid.
    ''' </summary>
    Private _listGuid As Guid
    Private _url As String
    Private _o365listcmds As SharePointConnection
    ''' <summary>
    ''' Initialization.
    ''' </summary>
    Public Sub SetupListQuery(ByVal o365listcmds As SharePointConnection, ByVal url As String, ByVal listGuid As Guid)
        Me._o365listcmds = o365listcmds
        Me._url = url
        Me._listGuid = listGuid

        ' Nothing is cleared first, so each call appends another ten operators and another root
        ' node.
        AssignOperators()

        ' The root's Text is ResourceStrings.frg(), which ConstructQuery compares against to
        ' recognise it. Selecting it means the first And/Or click attaches there.
        Me.QueryView.Nodes.Add(New FilterNode(ResourceStrings.frg(), ResourceStrings.fsi()))
        Me.QueryView.Nodes(0).Expand()
        Me.QueryView.SelectedNode = Me.QueryView.Nodes(0)
    End Sub

    ''' <summary>
    ''' Write count
    ''' </summary>
    Public Property WriteCount() As Integer
        Get
            Return _writeCount
        End Get
        Set(ByVal value As Integer)
            _writeCount = value
        End Set
    End Property

    ''' <summary>
    ''' Read count
    ''' </summary>
    Public Property ReadCount() As Integer
        Get
            Return _readCount
        End Get
        Set(ByVal value As Integer)
            _readCount = value
        End Set
    End Property

    Private collect_pending As Boolean = False
    ''' <summary>
    ''' Collect fields.
    ''' </summary>
    Public Sub Collect()
        collect_pending = True
        ' The cursor is reset as soon as DispatchCollectRequest returns. Fields arrive through
        ' OnCollect because Me is passed as the collector.
        Cursor.Current = Cursors.WaitCursor
        _o365listcmds.DispatchCollectRequest(RequestType.CollectField, Me, False, "")
        Cursor.Current = Cursors.Default
        collect_pending = False
    End Sub

    Private Sub AssignOperators()

        ' The first argument becomes the combo text through ToString. Operators of type frd enable
        ' the value panel and add a value to the condition; the last two, of type fsf, take no
        ' value.
        cboOperator.Items.Add(New OperatorLabel(ResourceStrings.dym(), ResourceStrings.frr(), ResourceStrings.frd()))
        cboOperator.Items.Add(New OperatorLabel(ResourceStrings.frs(), ResourceStrings.frt(), ResourceStrings.frd()))
        cboOperator.Items.Add(New OperatorLabel(ResourceStrings.frh(), ResourceStrings.fru(), ResourceStrings.frd()))
        cboOperator.Items.Add(New OperatorLabel(ResourceStrings.frv(), ResourceStrings.frw(), ResourceStrings.frd()))
        cboOperator.Items.Add(New OperatorLabel(ResourceStrings.fiy(), ResourceStrings.frx(), ResourceStrings.frd()))
        cboOperator.Items.Add(New OperatorLabel(ResourceStrings.fry(), ResourceStrings.frz(), ResourceStrings.frd()))
        cboOperator.Items.Add(New OperatorLabel(ResourceStrings.fsa(), ResourceStrings.fsb(), ResourceStrings.frd()))
        cboOperator.Items.Add(New OperatorLabel(ResourceStrings.fsc(), ResourceStrings.fsc(), ResourceStrings.frd()))
        cboOperator.Items.Add(New OperatorLabel(ResourceStrings.fsd(), ResourceStrings.fse(), ResourceStrings.fsf()))
        cboOperator.Items.Add(New OperatorLabel(ResourceStrings.fsg(), ResourceStrings.fsh(), ResourceStrings.fsf()))

    End Sub

    Private Sub cmdAnd_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmdAnd.Click
        Dim frmExp As FilterNode = Nothing
        Dim frmExpParam As FilterNode = Nothing

        ' The selected node decides where the condition goes. If nothing is selected, or
        ' GenerateExpression returns Nothing, ConstructQuery leaves the tree unchanged.
        frmExp = QueryView.SelectedNode
        frmExpParam = GenerateExpression()
        ConstructQuery(frmExp, frmExpParam, ResourceStrings.frq())

    End Sub

    Private Sub cmdOr_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmdOr.Click
        Dim frmExp As FilterNode = Nothing
        Dim frmExpParam As FilterNode = Nothing

        frmExp = QueryView.SelectedNode
        frmExpParam = GenerateExpression()
        ' Same as cmdAnd_Click, except the group name comes from ResourceStrings.frp().
        ConstructQuery(frmExp, frmExpParam, ResourceStrings.frp())

    End Sub

    ''' <summary>
    ''' Create where element with operator,field and value.
    ''' </summary>
    Private Function GenerateExpression() As FilterNode

        Dim sCAMLCaption As String
        Dim sCAMLExpression As String
        Dim frmExpParam As FilterNode = Nothing

        Dim sValue As String = String.Empty
        Dim sColName As String = String.Empty
        Dim sDispColName As String = String.Empty
        Dim sOperator As String = String.Empty

        ' Both a field and an operator must be chosen, or no node is built.
        If cboField.SelectedItem Is Nothing OrElse cboOperator.SelectedItem Is Nothing Then Return Nothing
        Dim fldCaption As OperatorLabel = cboField.SelectedItem
        Dim opCaption As OperatorLabel = cboOperator.SelectedItem

        ' For fields, Label holds the InternalName set in OnCollect, with frj stripped. The
        ' operator's Label becomes the element name that wraps the whole condition.
        sColName = fldCaption.Label.Replace(ResourceStrings.frj(), "")
        sDispColName = opCaption.Label

        Dim dt As DateTime
        ' ValuePanel.Enabled is set by cboOperator_SelectedIndexChanged only for frd operators.
        ' Otherwise the value is empty.
        If ValuePanel.Enabled = True Then
            ' OpType of a field is its DataType. The eta and jwi checks match
            ' cboField_SelectedIndexChanged, so the value is read from whichever control is
            ' visible.
            If fldCaption.OpType = ResourceStrings.eta() Then
                sValue = dtValue.Value.Date
                dt = dtValue.Value.Date
                ' Year, month and day are joined with month and day zero-padded, so month 3 appears
                ' as "03". The caption uses sValue, the date converted to text by VB, instead.
                sOperator = dt.Year & ResourceStrings.fgd() & dt.Month.ToString("00") & ResourceStrings.fgd() & dt.Day.ToString("00")
            ElseIf fldCaption.OpType = ResourceStrings.jwi() Then
                sValue = cmbBoolean.Text
                sOperator = sValue
            Else
                sValue = txtValue.Text
                sOperator = sValue
            End If
        Else
            sValue = String.Empty
            sOperator = String.Empty
        End If

        ' The caption joins the field text and operator text. The quoted value is added only when
        ' the operator takes one.
        If opCaption.OpType = ResourceStrings.frd() Then
            sCAMLCaption = ResourceStrings.efi() & fldCaption.CamlOperator & ResourceStrings.egb() & opCaption.CamlOperator & ResourceStrings.Π() & StringFormat.Quotes(sValue)
        Else
            sCAMLCaption = ResourceStrings.efi() & fldCaption.CamlOperator & ResourceStrings.egb() & opCaption.CamlOperator
        End If

        sCAMLExpression = ResourceStrings.frk() & StringFormat.Quotes(sColName) & ResourceStrings.frl()

        If opCaption.OpType = ResourceStrings.frd() Then
            ' Escaping keeps the text parseable by LoadXml in IterateFilterView; for example, a
            ' typed value "a&b" is stored as "a&amp;b".
            sCAMLExpression &= ResourceStrings.frm() & System.Security.SecurityElement.Escape(sOperator) & ResourceStrings.frn()
        End If

        sCAMLExpression = ResourceStrings.frh() & sDispColName & ResourceStrings.fiy() & sCAMLExpression & ResourceStrings.fro() & sDispColName & ResourceStrings.fiy()

        frmExpParam = New FilterNode(sCAMLCaption, sCAMLExpression)
        ' The fre tag marks a leaf condition; ConstructQuery and IterateFilterView both branch on
        ' it.
        frmExpParam.Tag = ResourceStrings.fre()

        Return frmExpParam

    End Function

    Private Sub ConstructQuery(ByVal frmExp As FilterNode, ByVal frmExpParam As FilterNode, ByVal andorNode As String)

        Dim grpNode As FilterNode
        Dim notgrpNode As FilterNode

        ' Either argument can be Nothing when no node is selected or no field/operator is chosen.
        If frmExp Is Nothing OrElse frmExpParam Is Nothing Then Return

        If frmExp.Text = ResourceStrings.frg() Then

            If frmExp.Nodes.Count = 0 Then

                ' Case 1: First condition
                frmExp.Nodes.Insert(0, frmExpParam)

            Else

                Dim firstNode As FilterNode
                firstNode = frmExp.FirstNode

                ' The existing leaf and the new condition move into a new group named after the
                ' button, new condition first. Example: root > A, And with B gives root > And(B,
                ' A).
                If firstNode.Tag = ResourceStrings.fre() Then   ' Case 2: 1 Existing condition

                    Dim newGroup As FilterNode
                    newGroup = New FilterNode(andorNode, ResourceStrings.frh() & andorNode & ResourceStrings.fiy())
                    newGroup.Tag = ResourceStrings.frf()
                    firstNode.Remove()

                    ' Attach condititons to thier respective places and
                    ' attach the andor Node to the Tree.
                    newGroup.Nodes.Insert(0, frmExpParam)
                    newGroup.Nodes.Insert(1, firstNode)
                    frmExp.Nodes.Insert(0, newGroup)

                ElseIf firstNode.Text = andorNode Then
                    ' Same group name as the button, so the condition is added at the top of that
                    ' group. Example: And(B, A), And with C gives And(C, B, A).
                    firstNode.Nodes.Insert(0, frmExpParam)

                Else

                    Dim sibling As FilterNode = Nothing
                    sibling = firstNode.NextNode

                    ' A new group holding only the new condition goes before the existing group.
                    ' Example: root > And(B, A), Or with C gives root > Or(C), And(B, A).
                    If sibling Is Nothing Then   ' This condition will come when there are more than 1 condition and there was no AND/OR condition

                        Dim newGroup As FilterNode
                        newGroup = New FilterNode(andorNode, ResourceStrings.frh() & andorNode & ResourceStrings.fiy())
                        newGroup.Tag = ResourceStrings.frf()

                        ' Attach condititons to thier respective places and
                        ' attach the andor Node to the Tree.
                        newGroup.Nodes.Insert(0, frmExpParam)
                        frmExp.Nodes.Insert(0, newGroup)

                    Else
                        ' Once the root has two children, a click whose name differs from the
                        ' first group's name adds into the second child, whatever that child's
                        ' name is.
                        sibling.Nodes.Insert(0, frmExpParam)
                    End If

                End If
            End If

        ElseIf frmExp.Tag = ResourceStrings.frf() Then

            ' The selected group is nested as the second child of a new group, at the front of its
            ' former parent. Example: root > And(B, A) with that And selected, then Or with C,
            ' gives root > Or(C, And(B, A)).
            grpNode = frmExp.Parent
            notgrpNode = New FilterNode(andorNode, ResourceStrings.frh() & andorNode & ResourceStrings.fiy())
            notgrpNode.Tag = ResourceStrings.frf()
            frmExp.Remove()

            ' Attach condititons to thier respective places and
            ' attach the andor Node to the Tree.
            notgrpNode.Nodes.Insert(0, frmExpParam)
            notgrpNode.Nodes.Insert(1, frmExp)
            grpNode.Nodes.Insert(0, notgrpNode)

        Else

            Dim parentNode As FilterNode
            ' A selected leaf is replaced at the front of its parent by a group holding the leaf,
            ' then the new condition. Example: And(B, A) with A selected, then Or with C, gives
            ' And(Or(A, C), B).
            parentNode = frmExp.Parent

            If parentNode Is Nothing Then ' Error Condition
                ' The tree is left unchanged and only message fri is shown.
                MessageBox.Show(ResourceStrings.fri())
            Else
                Dim frmGroup As FilterNode
                frmGroup = New FilterNode(andorNode, ResourceStrings.frh() & andorNode & ResourceStrings.fiy())
                frmGroup.Tag = ResourceStrings.frf()
                frmExp.Remove()
                ' Attach condititons to thier respective places and
                ' attach the andor Node to the Tree.
                frmGroup.Nodes.Insert(0, frmExp)
                frmGroup.Nodes.Insert(1, frmExpParam)
                parentNode.Nodes.Insert(0, frmGroup)
            End If
        End If
    End Sub

    ''' <summary>
    ''' camlstring for query preview
    ''' </summary>
    Public Function ToCamlString() As String
        Dim xmlDoc As XmlDocument
        xmlDoc = New XmlDocument()
        Dim rootNode As FilterNode
        Dim rootElement As XmlNode = xmlDoc.CreateElement(ResourceStrings.frg())
        ' Nodes(0) exists only after SetupListQuery has run; an empty root returns an empty
        ' string.
        rootNode = QueryView.Nodes(0)
        Dim childNode As FilterNode
        If rootNode.Nodes.Count > 0 Then
            For Each childNode In rootNode.Nodes
                ' rootElement is never attached to xmlDoc, so IterateFilterView's LoadXml calls
                ' replace the document's content without touching the tree being built.
                IterateFilterView(childNode, CType(rootElement, XmlElement))
            Next
            MessageBox.Show(rootElement.OuterXml)
            Return rootElement.OuterXml
        End If
        Return String.Empty
    End Function

    Private Sub IterateFilterView(ByVal childNode As FilterNode, ByVal parentElement As XmlElement)
        Dim xmlDoc As XmlDocument
        Dim lastElement As XmlElement
        Dim groupElement As XmlElement
        Dim andorElement As XmlElement
        Dim andorName As String
        Dim subNode As FilterNode

        If childNode.Tag = ResourceStrings.fre() Then
            xmlDoc = parentElement.OwnerDocument
            ' The parsed condition belongs to the same document, so it can be appended to
            ' parentElement without importing.
            xmlDoc.LoadXml(childNode.Expression)
            ' This keeps every element at two children or fewer. Example: leaves C, B, A under one
            ' group give And(C, And(B, A)), because A's arrival clones B and wraps the clone with
            ' A in a new element of the parent's name.
            If parentElement.ChildNodes.Count < 2 Then
                parentElement.AppendChild(xmlDoc.FirstChild)
            Else
                lastElement = CType(parentElement.LastChild.Clone(), XmlElement)
                groupElement = parentElement.OwnerDocument.CreateElement(parentElement.Name)
                groupElement.AppendChild(lastElement)
                groupElement.AppendChild(xmlDoc.FirstChild)
                parentElement.RemoveChild(parentElement.LastChild)
                parentElement.AppendChild(groupElement)
            End If
        ElseIf childNode.Tag = ResourceStrings.frf() Then
            ' A group becomes an element named by its Text, which is the button's group name.
            ' Nodes with neither tag add nothing.
            andorName = childNode.Text
            andorElement = parentElement.OwnerDocument.CreateElement(andorName)
            parentElement.AppendChild(andorElement)
            For Each subNode In childNode.Nodes
                IterateFilterView(subNode, andorElement)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Update fields to field combobox.
    ''' </summary>
    Public Sub OnCollect(ByVal result As CollectResult2) Implements IFieldCollector.OnCollect
        ' Text becomes the displayed CamlOperator, InternalName becomes Label (the column name in
        ' the expression), and DataType becomes OpType (the choice of value control).
        Dim field As Office365FieldResult = result
        cboField.Items.Add(New OperatorLabel(field.Text, field.InternalName, field.DataType))
    End Sub

    ''' <summary>
    ''' Current list url.
    ''' </summary>
    Public ReadOnly Property Url() As String Implements IFieldCollector.Url
        Get
            Return _url
        End Get
    End Property

    ''' <summary>
    ''' Current list guid.
    ''' </summary>
    Public ReadOnly Property ListGuid() As System.Guid Implements IFieldCollector.ListGuid
        Get
            Return _listGuid
        End Get
    End Property

    ''' <summary>
    ''' This callback and OnEndCollect do nothing; only OnCollect changes the control.
    ''' </summary>
    Public Sub OnPrepareCollect(ByVal total As Integer) Implements IFieldCollector.OnPrepareCollect
    End Sub

    Public Sub OnEndCollect() Implements IFieldCollector.OnEndCollect
    End Sub

    ''' <summary>
    ''' It is wired to SelectionChangeCommitted, so it runs only when the user picks an item, not
    ''' when code changes the selection. It shows exactly one of the three value controls.
    ''' </summary>
    Private Sub cboField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles cboField.SelectionChangeCommitted

        Dim oltmp As OperatorLabel

        If cboField.SelectedItem IsNot Nothing Then
            oltmp = CType(cboField.SelectedItem, OperatorLabel)

            If oltmp.OpType = ResourceStrings.eta() Then
                txtValue.Visible = False
                dtValue.Visible = True
                cmbBoolean.Visible = False

            ElseIf oltmp.OpType = ResourceStrings.jwi() Then
                dtValue.Visible = False
                txtValue.Visible = False
                cmbBoolean.Visible = True

            Else
                dtValue.Visible = False
                txtValue.Visible = True
                cmbBoolean.Visible = False

            End If

        End If


    End Sub

    Private Sub cboOperator_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOperator.SelectionChangeCommitted
        Dim oltmp As OperatorLabel
        If cboOperator.SelectedItem IsNot Nothing Then
            oltmp = CType(cboOperator.SelectedItem, OperatorLabel)
            ' GenerateExpression tests the same frd type again to decide whether the caption and
            ' expression include a value.
            If oltmp.OpType = ResourceStrings.frd() Then
                ValuePanel.Enabled = True
            Else
                ValuePanel.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' It is shared by the field and operator combos. ToString returns CamlOperator, so the combos
    ''' display the first constructor argument.
    ''' </summary>
    Private Structure OperatorLabel
        Public CamlOperator As String
        Public Label As String
        Public OpType As String

        Public Sub New(ByVal _CamlOperator As String, ByVal _Label As String, ByVal _Type As String)
            CamlOperator = _CamlOperator
            Label = _Label
            OpType = _Type
        End Sub

        Public Overrides Function ToString() As String
            Return CamlOperator
        End Function
    End Structure

End Class
End Namespace
