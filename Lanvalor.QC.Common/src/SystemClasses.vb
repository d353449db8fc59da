''' <summary>
''' Shared helpers for list, tree and menu items that carry an integer ID, plus the image cache.
''' </summary>
Public Module SystemClasses

#Region "ListViewItem"
    Public Class ListViewItemID
        Inherits ListViewItem
        Public ID As Integer
        ''' <summary>
        ''' Returns the caption, so the item shows its Text wherever it is turned into a string.
        ''' </summary>
        Public Overrides Function toString() As String
            Return Text
        End Function
    End Class
#End Region

#Region "clsImages"
    Public Class clsImages

        Private rm As Resources.ResourceManager = My.Resources.Icons.ResourceManager
        ''' <summary>
        ''' Both fields are Shared, so every clsImages instance reads and fills one cache.
        ''' </summary>
        Private Shared _lockObject As New Object
        Private Shared _allImages As New Dictionary(Of String, Object)

        ''' <summary>
        ''' This routine checks to see if we have already loaded an Icon object and if we haven't, it does.
        ''' Its purpose is so that we don't read from the Resx file in the Bin folder every time we need to 
        ''' load an image. 
        ''' </summary>
        ''' <param name="ResName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function LoadImage(ByVal ResName As String) As Object
            ' Stays Nothing when the lookup fails, so callers must allow for a Nothing image.
            Dim ret As Object = Nothing
            Try
                SyncLock _lockObject
                    If _allImages.ContainsKey(ResName) Then
                        ret = _allImages(ResName)
                    Else
                        ' A name the resource file lacks still gets cached as Nothing, and later
                        ' calls return that Nothing without looking again.
                        Dim newOne As Object = rm.GetObject(ResName)
                        _allImages.Add(ResName, newOne)
                        ret = newOne
                    End If
                End SyncLock
            Catch ex As Exception
                ' Failures are logged at Low level and swallowed rather than passed to the caller.
                ErrLog.WriteToErrLog(ex, "clsImages LoadImage", eErrorLevel.Low, "", False, 0)
            End Try
            Return ret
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
        ''' This will clear all of the child nodes, not unlike the TreeNode.Nodes.Clear method, but it also
        ''' sets the IDs to 0 and Checked to False for each node
        ''' </summary>
        Public Sub ClearChildNodes()
            ' Child nodes are not removed; only ID and Checked are reset on this node and all its
            ' descendants.
            ClearChildNodes(Me)
        End Sub

        Private Sub ClearChildNodes(ByVal n As TreeNodeID)
            n.ID = 0
            n.Checked = False
            If n.Nodes.Count > 0 Then
                ' Every child must be a TreeNodeID, or the loop throws an InvalidCastException.
                For Each nn As TreeNodeID In n.Nodes
                    nn.ID = 0
                    nn.Checked = False
                    ClearChildNodes(nn)
                Next
            End If
        End Sub

        ''' <summary>
        ''' This will loop through all of the child nodes, including the children of its children
        ''' </summary>
        ''' <param name="pChecked"></param>
        Public Sub CheckChildNodes(ByVal pChecked As Boolean)
            CheckChildNodes(Me, pChecked)
        End Sub

        ''' <summary>
        ''' Sets the state on descendants only; node n itself keeps its Checked value.
        ''' </summary>
        Public Sub CheckChildNodes(ByVal n As TreeNodeID, ByVal pChecked As Boolean)
            If n.Nodes.Count > 0 Then
                For Each nn As TreeNodeID In n.Nodes
                    nn.Checked = pChecked
                    CheckChildNodes(nn, pChecked)
                Next
            End If
        End Sub

        ''' <summary>
        ''' This will loop through all of the parent nodes of the current node, changing the Checked status for
        ''' each of them
        ''' </summary>
        ''' <param name="pChecked"></param>
        Public Sub CheckParentNodes(ByVal pChecked As Boolean)
            CheckParentNodes(Me, pChecked)
        End Sub

        ''' <summary>
        ''' Walks up to the root and gives every ancestor the same state, without looking at their
        ''' other children.
        ''' </summary>
        Private Sub CheckParentNodes(ByVal n As TreeNodeID, ByVal pChecked As Boolean)
            If n.Parent IsNot Nothing Then
                With n.Parent
                    .Checked = pChecked
                    ' Every ancestor must be a TreeNodeID for this cast to succeed.
                    CheckParentNodes(CType(n.Parent, TreeNodeID), pChecked)
                End With
            End If
        End Sub
    End Class
#End Region

End Module
