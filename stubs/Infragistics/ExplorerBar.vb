' Stand-in for the Infragistics explorer bar (Infragistics.Win.UltraWinExplorerBar), written from
' PelmeLin's callers: a stack of groups, each a header button over its container control and
' items; clicking a header makes the group active and expands it.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinExplorerBar
    Public Class GroupEventArgs
        Inherits EventArgs
        Public ReadOnly Property Group As UltraExplorerBarGroup
        Public Sub New(group As UltraExplorerBarGroup)
            Me.Group = group
        End Sub
    End Class

    Public Class CancelableGroupEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property Group As UltraExplorerBarGroup
        Public Sub New(group As UltraExplorerBarGroup)
            Me.Group = group
        End Sub
    End Class

    Public Class ItemEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As UltraExplorerBarItem
        Public Sub New(item As UltraExplorerBarItem)
            Me.Item = item
        End Sub
    End Class

    ''' <summary>The panel that holds a group's own controls.</summary>
    Public Class UltraExplorerBarContainerControl
        Inherits Panel
    End Class

    Public Class UltraExplorerBarItem
        Friend Bar As UltraExplorerBar
        Friend ReadOnly Link As New LinkLabel With {.Dock = DockStyle.Top, .AutoSize = False, .Height = 20}
        Public Property Key As String = ""
        Public Property Tag As Object
        Public Sub New()
            AddHandler Link.LinkClicked, Sub() If Bar IsNot Nothing Then Bar.RaiseItemClick(Me)
        End Sub
        Public Property Text As String
            Get
                Return Link.Text
            End Get
            Set(value As String)
                Link.Text = value
            End Set
        End Property
    End Class

    Public Class UltraExplorerBarGroup
        Friend Bar As UltraExplorerBar
        Friend ReadOnly Header As New Button With {.Dock = DockStyle.Top, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft}
        Friend ReadOnly Body As New Panel With {.Dock = DockStyle.Top, .AutoSize = True}
        Private _container As UltraExplorerBarContainerControl
        Private _expanded As Boolean = True
        Public Property Key As String = ""
        Public Property Tag As Object
        Public ReadOnly Property Items As New ItemsCollection(Me)

        Public Sub New()
            AddHandler Header.Click, Sub() If Bar IsNot Nothing Then Bar.OnHeaderClick(Me)
        End Sub

        Public Sub New(text As String)
            Me.New()
            Me.Text = text
        End Sub

        Public Property Text As String
            Get
                Return Header.Text
            End Get
            Set(value As String)
                Header.Text = value
            End Set
        End Property

        Public Property Container As UltraExplorerBarContainerControl
            Get
                Return _container
            End Get
            Set(value As UltraExplorerBarContainerControl)
                If _container IsNot Nothing Then Body.Controls.Remove(_container)
                _container = value
                If value IsNot Nothing Then
                    value.Dock = DockStyle.Top
                    Body.Controls.Add(value)
                End If
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                _expanded = value
                Body.Visible = value
            End Set
        End Property
    End Class

    Public Class ItemsCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraExplorerBarItem)
        Private ReadOnly _group As UltraExplorerBarGroup
        Friend Sub New(group As UltraExplorerBarGroup)
            _group = group
        End Sub
        Public Overloads Function Add(key As String, text As String) As UltraExplorerBarItem
            Dim item As New UltraExplorerBarItem With {.Key = key, .Text = text}
            Add(item)
            Return item
        End Function
        Protected Overrides Sub InsertItem(index As Integer, item As UltraExplorerBarItem)
            MyBase.InsertItem(index, item)
            item.Bar = _group.Bar
            _group.Body.Controls.Add(item.Link)
            item.Link.BringToFront()
        End Sub
    End Class

    Public Class GroupsCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraExplorerBarGroup)
        Private ReadOnly _bar As UltraExplorerBar
        Friend Sub New(bar As UltraExplorerBar)
            _bar = bar
        End Sub
        Public Overloads Function Add(key As String, text As String) As UltraExplorerBarGroup
            Dim group As New UltraExplorerBarGroup(text) With {.Key = key}
            Add(group)
            Return group
        End Function
        Public Sub AddRange(groups As UltraExplorerBarGroup())
            For Each g In groups
                Add(g)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, group As UltraExplorerBarGroup)
            MyBase.InsertItem(index, group)
            group.Bar = _bar
            For Each groupItem As UltraExplorerBarItem In group.Items
                groupItem.Bar = _bar
            Next
            _bar.ArrangeGroups()
        End Sub
    End Class

    Public Class UltraExplorerBar
        Inherits Panel
        Implements ISupportInitialize
        Private _activeGroup As UltraExplorerBarGroup
        Public ReadOnly Property Groups As GroupsCollection

        Public Event ActiveGroupChanged(sender As Object, e As GroupEventArgs)
        Public Event GroupExpanding(sender As Object, e As CancelableGroupEventArgs)
        Public Event ItemClick(sender As Object, e As ItemEventArgs)

        Public Sub New()
            Groups = New GroupsCollection(Me)
            AutoScroll = True
        End Sub

        Public Property ActiveGroup As UltraExplorerBarGroup
            Get
                Return _activeGroup
            End Get
            Set(value As UltraExplorerBarGroup)
                If value Is _activeGroup Then Return
                _activeGroup = value
                RaiseEvent ActiveGroupChanged(Me, New GroupEventArgs(value))
            End Set
        End Property

        ' Headers and bodies are docked to the top in group order.
        Friend Sub ArrangeGroups()
            SuspendLayout()
            For i As Integer = Groups.Count - 1 To 0 Step -1
                Dim g = Groups(i)
                If Not Controls.Contains(g.Body) Then Controls.Add(g.Body)
                If Not Controls.Contains(g.Header) Then Controls.Add(g.Header)
                g.Body.SendToBack()
                g.Header.SendToBack()
            Next
            ResumeLayout()
        End Sub

        Friend Sub OnHeaderClick(group As UltraExplorerBarGroup)
            ActiveGroup = group
            ' A click on an expanded header collapses it without raising any event, whereas the
            ' Infragistics bar has GroupCollapsing and GroupCollapsed events for this; here only
            ' expanding can be cancelled, through GroupExpanding.
            If group.Expanded Then
                group.Expanded = False
                Return
            End If
            Dim e As New CancelableGroupEventArgs(group)
            RaiseEvent GroupExpanding(Me, e)
            If Not e.Cancel Then group.Expanded = True
        End Sub

        Friend Sub RaiseItemClick(item As UltraExplorerBarItem)
            RaiseEvent ItemClick(Me, New ItemEventArgs(item))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
