''' <summary>
''' List, tree, menu and combo items that carry the integer ID of the row they show.
''' </summary>
Public Module SystemClasses

#Region "ListViewItem"
    Public Class ListViewItemID
        Inherits ListViewItem
        Public ID As Integer
        ''' <summary>
        ''' Returns the caption, so a list box that holds the item shows its Text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class
#End Region

#Region "ComboBoxItem"
    Public Class ComboBoxItem
        Public Text As String
        Public ID As Integer

        Public Sub New(ByVal pText As String, ByVal pID As Integer)
            Text = pText
            ID = pID
        End Sub

        ''' <summary>
        ''' A ComboBox shows what ToString returns.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class
#End Region

#Region "ToolStripDropDownButtonID"
    Public Class ToolStripDropDownButtonID
        Inherits ToolStripDropDownButton
        Public ID As Integer
    End Class
#End Region

#Region "ToolStripMenuItemID"
    Public Class ToolStripMenuItemID
        Inherits ToolStripMenuItem
        Public ID As Integer
    End Class
#End Region

#Region "TreeNodeID"
    Public Class TreeNodeID
        Inherits TreeNode
        Public ID As Integer

        ''' <summary>
        ''' Unlike Nodes.Clear, the child nodes stay: this node and all below it get ID 0 and are
        ''' unchecked.
        ''' </summary>
        Public Sub ClearChildNodes()
            ClearChildNodes(Me)
        End Sub

        Private Sub ClearChildNodes(ByVal n As TreeNodeID)
            n.ID = 0
            n.Checked = False
            For Each nn As TreeNode In n.Nodes
                If TypeOf nn Is TreeNodeID Then ClearChildNodes(CType(nn, TreeNodeID))
            Next
        End Sub
    End Class
#End Region

End Module
