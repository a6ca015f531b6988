' Stand-in for the Infragistics Windows Forms editors and misc controls (Infragistics.Win.Misc,
' Infragistics.Win.UltraWinEditors, Infragistics.Win.FormattedLinkLabel, Infragistics.Shared).
' Written from PelmeLin's callers only; each control is the plain Windows Forms control it acts as.
Imports System.ComponentModel

Namespace Infragistics.Shared
    ''' <summary>An object with a string Key, as the program reads ToolB.ActivePane.Key.</summary>
    Public Class KeyedSubObjectBase
        Public Property Key As String = ""
        Public Property Tag As Object
    End Class
End Namespace

Namespace Infragistics.Win.Misc
    Public Class UltraLabel
        Inherits Label
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraButton
        Inherits Button
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinEditors
    Public Class UltraCheckEditor
        Inherits CheckBox
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraTextEditor
        Inherits TextBox
        Implements ISupportInitialize
        ''' <summary>Raised whenever the text changes.</summary>
        Public Event ValueChanged(sender As Object, e As EventArgs)
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent ValueChanged(Me, e)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A track bar whose range is MinValue..MaxValue; Value is clamped into it.</summary>
    Public Class UltraTrackBar
        Inherits TrackBar
        Implements ISupportInitialize
        Public Property MinValue As Integer
            Get
                Return Minimum
            End Get
            Set(value As Integer)
                Minimum = value
            End Set
        End Property
        Public Property MaxValue As Integer
            Get
                Return Maximum
            End Get
            Set(value As Integer)
                Maximum = value
            End Set
        End Property
        Public Shadows Property Value As Integer
            Get
                Return MyBase.Value
            End Get
            Set(v As Integer)
                ' Code that holds this control as a TrackBar reaches TrackBar.Value instead of
                ' this Shadows property, and there Windows Forms throws
                ' ArgumentOutOfRangeException for a value outside Minimum..Maximum rather than
                ' clamping it.
                MyBase.Value = Math.Max(Minimum, Math.Min(Maximum, v))
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A drop-down of the installed font family names.</summary>
    Public Class UltraFontNameEditor
        Inherits ComboBox
        Implements ISupportInitialize
        Public Sub New()
            For Each f As FontFamily In FontFamily.Families
                Items.Add(f.Name)
            Next
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace Infragistics.Win.FormattedLinkLabel
    Public Class UltraFormattedTextEditor
        Inherits RichTextBox
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
