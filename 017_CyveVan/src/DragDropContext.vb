' A context menu that also carries a drag-and-drop payload: the collection of dropped file paths
' and the tree node they were dropped on. Code handling the menu can read both values after it
' opens.
Imports System.Windows.Forms

Public Class DragDropContext
    Inherits ContextMenuStrip

    Private tSC As Specialized.StringCollection
    Private destNode As System.Windows.Forms.TreeNode

    Public Property destinationNode() As System.Windows.Forms.TreeNode
        Get
            Return destNode
        End Get
        Set(ByVal value As System.Windows.Forms.TreeNode)
            destNode = value
        End Set
    End Property

    Public Property files() As System.Collections.Specialized.StringCollection
        Get
            Return tSC
        End Get
        Set(ByVal value As System.Collections.Specialized.StringCollection)
            tSC = value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores both values through the public properties. The parameterless constructor leaves them
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal strColParam As System.Collections.Specialized.StringCollection, ByVal treeNodeParam As System.Windows.Forms.TreeNode)
        files = strColParam
        destinationNode = treeNodeParam
    End Sub


End Class
