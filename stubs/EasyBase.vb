' Stand-in for the host's base-data parts (Easy.Win.EasyBase): a tree of the item classes, groups
' and items of BasicTableName (t_item), read through the host's session connection.
Imports Easy.Win.DB

Namespace Easy.Win.EasyBase
    Public Class EasyBase
    End Class

    Public Class BasicTreeView
        Inherits TreeView

        Public Property AutoSetChecked As Boolean
        Public Property BasicTableName As String = "t_item"
        Public Property OrderByFields As String
        Public Property SelectedItemClassID As Integer
        Public Property SelectedGroupID As Integer
        Public Property SelectedGroupNodeKey As String = ""
        Public Property SelectedItemID As Integer
        Private _AttachFilter As String

        ' What a node stands for: its item class, and its group or item.
        Private Class NodeInfo
            Public ClassID, GroupID, ItemID As Integer
            Public NodeKey As String
        End Class

        ' Setting the condition on BasicTableName loads the root node Nodes(0) with the classes,
        ' groups and items that meet it.
        Public Property AttachFilter As String
            Get
                Return _AttachFilter
            End Get
            Set(ByVal value As String)
                _AttachFilter = value
                Nodes.Clear()
                If value Is Nothing Then Return
                Dim cnn As EasyDBConnection = EasyDBConnection.Current
                Dim root As TreeNode = Nodes.Add("Root", "全部")
                Dim classes As DataTable = cnn.GetDataTable("Select FItemClassID,FName from t_itemclass Where FItemClassID In (Select FItemClassID from " & BasicTableName & " Where " & value & ") Order By FItemClassID")
                For Each c As DataRow In classes.Rows
                    Dim classNode As TreeNode = root.Nodes.Add("C" & c("FItemClassID"), c("FName"))
                    classNode.Tag = New NodeInfo With {.ClassID = c("FItemClassID")}
                    Dim added As New Dictionary(Of Integer, TreeNode)
                    Dim items As DataTable = cnn.GetDataTable("Select FItemID,FNumber,FName,FParentID,FDetail,FNodeKey from " & BasicTableName & " Where FItemClassID=@p0 And (" & value & ") Order By " & If(OrderByFields, "FNumber"), c("FItemClassID"))
                    For Each r As DataRow In items.Rows
                        Dim parent As TreeNode = If(added.ContainsKey(CInt(r("FParentID"))), added(CInt(r("FParentID"))), classNode)
                        Dim n As TreeNode = parent.Nodes.Add("I" & r("FItemID"), r("FNumber") & " " & r("FName"))
                        Dim info As New NodeInfo With {.ClassID = c("FItemClassID"), .NodeKey = r("FNodeKey") & ""}
                        If CInt(r("FDetail")) = 0 Then info.GroupID = r("FItemID") Else info.ItemID = r("FItemID")
                        n.Tag = info
                        added(CInt(r("FItemID"))) = n
                    Next
                Next
                root.Expand()
            End Set
        End Property

        Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
            Dim info As NodeInfo = If(TryCast(e.Node.Tag, NodeInfo), New NodeInfo With {.NodeKey = ""})
            SelectedItemClassID = info.ClassID
            SelectedGroupID = info.GroupID
            SelectedItemID = info.ItemID
            SelectedGroupNodeKey = info.NodeKey
            MyBase.OnAfterSelect(e)
        End Sub
    End Class
End Namespace
