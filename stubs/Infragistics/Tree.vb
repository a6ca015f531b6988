' Stand-in for the Infragistics tree (Infragistics.Win.UltraWinTree), written from PelmeLin's
' callers: an UltraTree is a Windows Forms TreeView whose nodes are UltraTreeNodes.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinTree
    Public Class UltraTree
        Inherits TreeView
        Implements ISupportInitialize
        Private ReadOnly _nodes As TreeNodesCollection

        Public Sub New()
            _nodes = New TreeNodesCollection(MyBase.Nodes)
        End Sub

        Public Shadows ReadOnly Property Nodes As TreeNodesCollection
            Get
                Return _nodes
            End Get
        End Property

        ''' <summary>The selected node.</summary>
        Public Property ActiveNode As UltraTreeNode
            Get
                ' Infragistics keeps the active node apart from the selected nodes; here both are
                ' the one TreeView selection.
                Return TryCast(SelectedNode, UltraTreeNode)
            End Get
            Set(value As UltraTreeNode)
                SelectedNode = value
            End Set
        End Property

        ' A right click selects the node under the mouse, so ActiveNode is the clicked one.
        Protected Overrides Sub OnNodeMouseClick(e As TreeNodeMouseClickEventArgs)
            SelectedNode = e.Node
            MyBase.OnNodeMouseClick(e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraTreeNode
        Inherits TreeNode
        Private ReadOnly _nodes As TreeNodesCollection
        Private ReadOnly _leftImages As New LeftImagesCollection(Me)

        Public Sub New(text As String)
            MyBase.New(text)
            _nodes = New TreeNodesCollection(MyBase.Nodes)
        End Sub

        Public Shadows ReadOnly Property Nodes As TreeNodesCollection
            Get
                Return _nodes
            End Get
        End Property

        ''' <summary>Image-list slots drawn left of the text; the first one is shown.</summary>
        Public ReadOnly Property LeftImages As LeftImagesCollection
            Get
                Return _leftImages
            End Get
        End Property
    End Class

    Public Class LeftImagesCollection
        Inherits System.Collections.ObjectModel.Collection(Of Object)
        Private ReadOnly _owner As UltraTreeNode
        Friend Sub New(owner As UltraTreeNode)
            _owner = owner
        End Sub
        Public Shadows Function Add(image As Object) As Integer
            MyBase.Add(image)
            ' Only a first entry that is an Integer image-list index sets the icon; Image objects
            ' and later entries are stored but never drawn, unlike Infragistics, which draws every
            ' left image.
            If Count = 1 AndAlso TypeOf image Is Integer Then
                _owner.ImageIndex = CInt(image)
                _owner.SelectedImageIndex = CInt(image)
            End If
            Return Count - 1
        End Function
    End Class

    Public Class TreeNodesCollection
        Implements IEnumerable
        Private ReadOnly _inner As TreeNodeCollection
        Friend Sub New(inner As TreeNodeCollection)
            _inner = inner
        End Sub
        Public Function Add(text As String) As UltraTreeNode
            Dim node As New UltraTreeNode(text)
            _inner.Add(node)
            Return node
        End Function
        Public Sub Clear()
            _inner.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _inner.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As UltraTreeNode
            Get
                Return CType(_inner(index), UltraTreeNode)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _inner.GetEnumerator()
        End Function
    End Class
End Namespace
