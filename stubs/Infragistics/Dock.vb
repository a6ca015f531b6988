' Stand-in for the Infragistics dock manager (Infragistics.Win.UltraWinDock), written from
' PelmeLin's callers. Each dock area is a panel docked to one edge of the host form; each control
' pane is a captioned window in it holding its control, with a close button. The layout is read
' from and written to a plain XML file of its own:
'   <DockLayout><DockArea key location size text><Pane key control text closed pinned/>...
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports Infragistics.Shared

Namespace Infragistics.Win.UltraWinDock
    Public Enum DockedLocation
        Floating
        DockedLeft
        DockedRight
        DockedTop
        DockedBottom
    End Enum

    Public Enum PaneButton
        Close
        Pin
        Maximize
        Menu
    End Enum

    Public Class PaneButtonEventArgs
        Inherits EventArgs
        Public ReadOnly Property Pane As DockablePaneBase
        Public ReadOnly Property Button As PaneButton
        Public Sub New(pane As DockablePaneBase, button As PaneButton)
            Me.Pane = pane
            Me.Button = button
        End Sub
    End Class

    Public Class CancelablePaneButtonEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property Pane As DockablePaneBase
        Public ReadOnly Property Button As PaneButton
        Public Sub New(pane As DockablePaneBase, button As PaneButton)
            Me.Pane = pane
            Me.Button = button
        End Sub
    End Class

    Public Class BeforeDockChangeEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property Pane As DockablePaneBase
        Public Sub New(pane As DockablePaneBase)
            Me.Pane = pane
        End Sub
    End Class

    Public MustInherit Class DockablePaneBase
        Inherits KeyedSubObjectBase
        Friend Manager As UltraDockManager
        Private _closed As Boolean
        Private _text As String = ""
        ''' <summary>
        ''' Only stored: setting it to False leaves the pane shown where it is, whereas Infragistics
        ''' auto-hides an unpinned pane behind a tab.
        ''' </summary>
        Public Property Pinned As Boolean = True

        Public Overridable Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Manager?.Refresh()
            End Set
        End Property

        Public Property Closed As Boolean
            Get
                Return _closed
            End Get
            Set(value As Boolean)
                _closed = value
                Manager?.Refresh()
            End Set
        End Property
    End Class

    ''' <summary>A pane that shows one control.</summary>
    Public Class DockableControlPane
        Inherits DockablePaneBase
        Public Property Control As Control
        Private _window As DockableWindow

        ''' <summary>The window that shows the pane: the DockableWindow its control sits in, else one of its own.</summary>
        Friend ReadOnly Property Window As DockableWindow
            Get
                If TypeOf Control?.Parent Is DockableWindow Then _window = CType(Control.Parent, DockableWindow)
                If _window Is Nothing Then _window = New DockableWindow
                _window.Pane = Me
                Return _window
            End Get
        End Property

        Public Sub New()
        End Sub

        Public Sub New(control As Control)
            Me.Control = control
        End Sub

        Public Sub New(key As String, control As Control)
            Me.Key = key
            Me.Control = control
        End Sub
    End Class

    Public Class DockablePanesCollection
        Inherits System.Collections.ObjectModel.Collection(Of DockablePaneBase)
        Public Sub AddRange(panes As DockablePaneBase())
            For Each p In panes
                Add(p)
            Next
        End Sub
    End Class

    ''' <summary>A pane that holds other panes.</summary>
    Public Class DockableGroupPane
        Inherits DockablePaneBase
        Public ReadOnly Property Panes As New DockablePanesCollection
    End Class

    ''' <summary>A group of panes docked to one edge of the host.</summary>
    Public Class DockAreaPane
        Inherits DockableGroupPane
        Public Property DockedLocation As DockedLocation
        ''' <summary>Width or height of the area; 0 leaves it as it is.</summary>
        Public Property Size As Integer
        Private _area As WindowDockingArea

        ''' <summary>The area panel: the WindowDockingArea a pane's window sits in, else one of its own.</summary>
        Friend ReadOnly Property Area As WindowDockingArea
            Get
                If _area Is Nothing Then
                    Dim panes As New List(Of DockableControlPane)
                    UltraDockManager.Collect(Me, panes)
                    For Each p In panes
                        If TypeOf p.Window.Parent Is WindowDockingArea Then _area = CType(p.Window.Parent, WindowDockingArea)
                    Next
                End If
                If _area Is Nothing Then _area = New WindowDockingArea
                Return _area
            End Get
        End Property

        Public Sub New()
            Me.New(DockedLocation.DockedLeft)
        End Sub

        Public Sub New(location As DockedLocation)
            DockedLocation = location
        End Sub
    End Class

    Public Class DockAreasCollection
        Inherits System.Collections.ObjectModel.Collection(Of DockAreaPane)
        Private ReadOnly _manager As UltraDockManager
        Friend Sub New(manager As UltraDockManager)
            _manager = manager
        End Sub
        Public Sub AddRange(areas As DockAreaPane())
            For Each a In areas
                Add(a)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As DockAreaPane)
            MyBase.InsertItem(index, item)
            _manager.Refresh()
        End Sub
    End Class

    ''' <summary>All control panes of the manager, found by index or by the control they hold.</summary>
    Public Class ControlPanesCollection
        Implements IEnumerable
        Private ReadOnly _manager As UltraDockManager
        Friend Sub New(manager As UltraDockManager)
            _manager = manager
        End Sub
        Private Function All() As List(Of DockableControlPane)
            Dim list As New List(Of DockableControlPane)
            For Each area In _manager.DockAreas
                UltraDockManager.Collect(area, list)
            Next
            Return list
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return All().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As DockableControlPane
            Get
                Return All()(index)
            End Get
        End Property
        Default Public ReadOnly Property Item(control As Control) As DockableControlPane
            Get
                For Each p In All()
                    If p.Control Is control Then Return p
                Next
                Throw New ArgumentException("The control is not in a pane of this dock manager.")
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return All().GetEnumerator()
        End Function
    End Class

    ''' <summary>The captioned window that shows a control pane.</summary>
    Public Class DockableWindow
        Inherits Panel
        Friend Pane As DockableControlPane
        Friend ReadOnly Caption As New Label With {.Dock = DockStyle.Top, .Height = 20, .BackColor = SystemColors.ActiveCaption, .ForeColor = SystemColors.ActiveCaptionText, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly _close As New Label With {.Dock = DockStyle.Right, .Width = 18, .Text = "X", .TextAlign = ContentAlignment.MiddleCenter, .BackColor = SystemColors.Control, .ForeColor = SystemColors.ControlText}

        Public Sub New()
            Caption.Controls.Add(_close)
            Controls.Add(Caption)
            AddHandler _close.Click, Sub() If Pane?.Manager IsNot Nothing Then Pane.Manager.OnPaneButton(Pane, PaneButton.Close)
            AddHandler Caption.MouseDown, Sub() If Pane?.Manager IsNot Nothing Then Pane.Manager.ActivePane = Pane
        End Sub

        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            If Pane?.Manager IsNot Nothing Then Pane.Manager.ActivePane = Pane
        End Sub
    End Class

    Public Class WindowDockingArea
        Inherits Panel
    End Class

    ''' <summary>Panes are never unpinned here, so these tab areas stay empty.</summary>
    Public Class UnpinnedTabArea
        Inherits Panel
    End Class

    Public Class AutoHideControl
        Inherits Panel
    End Class

    Public Class UltraDockManager
        Inherits Component
        Implements ISupportInitialize
        Private _host As Control
        Private _visible As Boolean = True
        Private _initializing As Boolean
        Public ReadOnly Property DockAreas As DockAreasCollection
        Public ReadOnly Property ControlPanes As ControlPanesCollection
        Public Property ActivePane As DockablePaneBase
        ''' <summary>
        ''' Only stored: this stub builds no context menus, whereas Infragistics shows its default
        ''' pane menus when this is True.
        ''' </summary>
        Public Property UseDefaultContextMenus As Boolean = True

        Public Event AfterPaneButtonClick(sender As Object, e As PaneButtonEventArgs)
        Public Event BeforePaneButtonClick(sender As Object, e As CancelablePaneButtonEventArgs)
        Public Event BeforeDockChange(sender As Object, e As BeforeDockChangeEventArgs)

        Public Sub New()
            DockAreas = New DockAreasCollection(Me)
            ControlPanes = New ControlPanesCollection(Me)
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            container?.Add(Me)
        End Sub

        Public Property HostControl As Control
            Get
                Return _host
            End Get
            Set(value As Control)
                _host = value
                Refresh()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Refresh()
            End Set
        End Property

        Public Sub PinAll()
            For Each p As DockableControlPane In ControlPanes
                p.Pinned = True
            Next
            Refresh()
        End Sub

        Friend Shared Sub Collect(group As DockableGroupPane, list As List(Of DockableControlPane))
            For Each p In group.Panes
                If TypeOf p Is DockableControlPane Then list.Add(CType(p, DockableControlPane))
                If TypeOf p Is DockableGroupPane Then Collect(CType(p, DockableGroupPane), list)
            Next
        End Sub

        ''' <summary>
        ''' The only caller is the caption's close label, so Pin, Maximize and Menu never arrive
        ''' here, although Infragistics reports those buttons through the same events.
        ''' BeforeDockChange is raised only on close; Infragistics also raises it when a pane is
        ''' dragged to a new place.
        ''' </summary>
        Friend Sub OnPaneButton(pane As DockableControlPane, button As PaneButton)
            ActivePane = pane
            Dim before As New CancelablePaneButtonEventArgs(pane, button)
            RaiseEvent BeforePaneButtonClick(Me, before)
            If before.Cancel Then Return
            If button = PaneButton.Close Then
                Dim change As New BeforeDockChangeEventArgs(pane)
                RaiseEvent BeforeDockChange(Me, change)
                If change.Cancel Then Return
                pane.Closed = True
            End If
            RaiseEvent AfterPaneButtonClick(Me, New PaneButtonEventArgs(pane, button))
        End Sub

        ''' <summary>Puts each area on its edge of the host and each open pane's window in it.</summary>
        Public Sub Refresh()
            If _host Is Nothing OrElse _initializing Then Return
            _host.SuspendLayout()
            For Each area In DockAreas
                Dim panes As New List(Of DockableControlPane)
                Collect(area, panes)
                Dim shown As New List(Of DockableControlPane)
                For Each p In panes
                    p.Manager = Me
                    If Not p.Closed AndAlso p.Control IsNot Nothing Then shown.Add(p)
                Next
                For Each p In panes
                    Dim w = p.Window
                    If p.Control IsNot Nothing AndAlso p.Control.Parent IsNot w Then
                        p.Control.Dock = DockStyle.Fill
                        w.Controls.Add(p.Control)
                    End If
                    p.Control?.BringToFront()
                    w.Caption.Text = p.Text
                    w.Visible = shown.Contains(p)
                    If w.Parent IsNot area.Area Then area.Area.Controls.Add(w)
                Next
                Select Case area.DockedLocation
                    Case DockedLocation.DockedRight : area.Area.Dock = DockStyle.Right
                    Case DockedLocation.DockedTop : area.Area.Dock = DockStyle.Top
                    Case DockedLocation.DockedBottom : area.Area.Dock = DockStyle.Bottom
                    ' Floating falls here and is docked to the left edge, whereas Infragistics
                    ' shows such a pane in a floating window of its own.
                    Case Else : area.Area.Dock = DockStyle.Left
                End Select
                If area.Size > 0 Then
                    If area.Area.Dock = DockStyle.Left OrElse area.Area.Dock = DockStyle.Right Then area.Area.Width = area.Size Else area.Area.Height = area.Size
                End If
                ' Open windows share the area: each but the last takes an equal part, the last fills.
                Dim vertical As Boolean = area.Area.Dock = DockStyle.Left OrElse area.Area.Dock = DockStyle.Right
                For i As Integer = shown.Count - 1 To 0 Step -1
                    Dim w = shown(i).Window
                    If i = shown.Count - 1 Then
                        w.Dock = DockStyle.Fill
                    ElseIf vertical Then
                        w.Dock = DockStyle.Top : w.Height = Math.Max(60, _host.ClientSize.Height \ shown.Count)
                    Else
                        w.Dock = DockStyle.Left : w.Width = Math.Max(60, _host.ClientSize.Width \ shown.Count)
                    End If
                    w.BringToFront()
                Next
                area.Area.Visible = _visible AndAlso shown.Count > 0
                If area.Area.Parent IsNot _host Then
                    _host.Controls.Add(area.Area)
                    ' Inside menus and tool strips.
                    area.Area.BringToFront()
                End If
            Next
            ' Whatever fills the host (the MDI client) takes the room the areas leave.
            For Each c As Control In _host.Controls.Cast(Of Control).ToArray()
                If c.Dock = DockStyle.Fill Then c.BringToFront()
            Next
            _host.ResumeLayout()
        End Sub

        Public Sub SaveAsXML(fileName As String)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                SaveAsXML(fs)
            End Using
        End Sub

        Public Sub SaveAsXML(stream As Stream)
            Dim root As New XElement("DockLayout")
            For Each area In DockAreas
                Dim size = If(area.Area.Dock = DockStyle.Left OrElse area.Area.Dock = DockStyle.Right, area.Area.Width, area.Area.Height)
                Dim a As New XElement("DockArea", New XAttribute("key", area.Key), New XAttribute("location", area.DockedLocation.ToString()),
                                      New XAttribute("size", size), New XAttribute("text", If(area.Text, "")))
                Dim panes As New List(Of DockableControlPane)
                Collect(area, panes)
                For Each p In panes
                    a.Add(New XElement("Pane", New XAttribute("key", p.Key), New XAttribute("control", ControlName(p.Control)),
                                       New XAttribute("text", If(p.Text, "")), New XAttribute("closed", p.Closed), New XAttribute("pinned", p.Pinned)))
                Next
                root.Add(a)
            Next
            root.Save(stream)
        End Sub

        Public Sub LoadFromXML(fileName As String)
            Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                LoadFromXML(fs)
            End Using
        End Sub

        ''' <summary>Rebuilds the areas and panes as the layout lists them; panes are matched to the
        ''' existing ones by key, else by their control, else made for the host's control of that name.</summary>
        Public Sub LoadFromXML(stream As Stream)
            Dim root = XElement.Load(stream)
            Dim known As New List(Of DockableControlPane)
            For Each p As DockableControlPane In ControlPanes
                known.Add(p)
            Next
            _initializing = True
            Dim index As Integer = 0
            For Each a In root.Elements("DockArea")
                If index >= DockAreas.Count Then DockAreas.Add(New DockAreaPane())
                Dim area = DockAreas(index)
                area.Key = CStr(a.Attribute("key"))
                area.DockedLocation = CType([Enum].Parse(GetType(DockedLocation), CStr(a.Attribute("location"))), DockedLocation)
                area.Size = CInt(a.Attribute("size"))
                If a.Attribute("text") IsNot Nothing Then area.Text = CStr(a.Attribute("text"))
                area.Panes.Clear()
                For Each e In a.Elements("Pane")
                    Dim key = CStr(e.Attribute("key"))
                    Dim name = CStr(e.Attribute("control"))
                    Dim control = FindHostControl(name)
                    Dim pane = known.FirstOrDefault(Function(p) p.Key = key AndAlso key <> "")
                    If pane Is Nothing Then pane = known.FirstOrDefault(Function(p) p.Control IsNot Nothing AndAlso (p.Control Is control OrElse p.Control.Name = name))
                    If pane Is Nothing Then pane = New DockableControlPane(key, control)
                    pane.Key = key
                    If CStr(e.Attribute("text")) <> "" Then pane.Text = CStr(e.Attribute("text"))
                    pane.Closed = CBool(e.Attribute("closed"))
                    pane.Pinned = CBool(e.Attribute("pinned"))
                    area.Panes.Add(pane)
                Next
                index += 1
            Next
            _initializing = False
            Refresh()
        End Sub

        ' The control's Name, else the name of the host's member that holds it.
        Private Function ControlName(control As Control) As String
            If control Is Nothing Then Return ""
            If control.Name <> "" OrElse _host Is Nothing Then Return control.Name
            For Each prop In _host.GetType().GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                If GetType(Control).IsAssignableFrom(prop.PropertyType) AndAlso prop.GetIndexParameters().Length = 0 AndAlso prop.GetValue(_host) Is control Then Return prop.Name
            Next
            Return ""
        End Function

        ' A control of the host by its Name, or by the name of the host's member that holds it.
        Private Function FindHostControl(name As String) As Control
            If _host Is Nothing OrElse String.IsNullOrEmpty(name) Then Return Nothing
            Dim found = _host.Controls.Find(name, True)
            If found.Length > 0 Then Return found(0)
            Const flags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
            Dim prop = _host.GetType().GetProperty(name, flags)
            If prop IsNot Nothing AndAlso GetType(Control).IsAssignableFrom(prop.PropertyType) Then
                Dim c = CType(prop.GetValue(_host), Control)
                If c IsNot Nothing AndAlso c.Name = "" Then c.Name = name
                Return c
            End If
            Return Nothing
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Refresh()
        End Sub
    End Class
End Namespace
