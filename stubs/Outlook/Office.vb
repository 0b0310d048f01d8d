' Stand-in for Office's command bars (Microsoft.Office.Core): only the members the add-in calls,
' backed by Windows Forms menu items so that the menu the add-in builds is the menu one clicks.
Imports System.Windows.Forms

Namespace Microsoft.Office.Core
    Public Enum MsoControlType
        msoControlButton = 1
        msoControlPopup = 10
    End Enum

    Public Class CommandBars
        Private ReadOnly mBars As New Dictionary(Of String, CommandBar)
        Friend Sub Add(ByVal name As String, ByVal strip As ToolStrip)
            mBars(name) = New CommandBar(strip.Items)
        End Sub
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBar
            Get
                ' Bars are looked up by name only; Office also accepts a 1-based index here, which
                ' this stub would treat as a name and not find.
                Return mBars(CStr(Index))
            End Get
        End Property
    End Class

    Public Class CommandBar
        Private ReadOnly mControls As CommandBarControls
        Friend Sub New(ByVal items As ToolStripItemCollection)
            mControls = New CommandBarControls(items)
        End Sub
        Public ReadOnly Property Controls() As CommandBarControls
            Get
                Return mControls
            End Get
        End Property
    End Class

    Public Class CommandBarControls
        Private ReadOnly mItems As ToolStripItemCollection
        Friend Sub New(ByVal items As ToolStripItemCollection)
            mItems = items
        End Sub
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBarControl
            Get
                ' This property takes only a 1-based number, unlike Office, which also accepts a
                ' control's caption.
                Return CType(mItems(CInt(Index) - 1).Tag, CommandBarControl)
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return mItems.Count
            End Get
        End Property
        ''' <summary>
        ''' Id, Parameter, Before and Temporary are ignored, and every new control goes to the end,
        ''' unlike Office, where Before sets the position.
        ''' </summary>
        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim c As CommandBarControl
            If CInt(Type) = MsoControlType.msoControlPopup Then
                c = New CommandBarPopup
            Else
                c = New CommandBarButton
            End If
            mItems.Add(c.MenuItem)
            Return c
        End Function
    End Class

    Public Class CommandBarControl
        Public ReadOnly MenuItem As New ToolStripMenuItem
        Public Sub New()
            MenuItem.Tag = Me
        End Sub
        Public Property Caption() As String
            Get
                Return MenuItem.Text
            End Get
            Set(ByVal value As String)
                MenuItem.Text = value
            End Set
        End Property
        Public Property Visible() As Boolean
            Get
                Return MenuItem.Available
            End Get
            Set(ByVal value As Boolean)
                MenuItem.Available = value
            End Set
        End Property
        Public Property Enabled() As Boolean
            Get
                Return MenuItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                MenuItem.Enabled = value
            End Set
        End Property
        Public Sub Delete()
            MenuItem.Owner.Items.Remove(MenuItem)
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Private ReadOnly mControls As New CommandBarControls(MenuItem.DropDownItems)
        Public ReadOnly Property Controls() As CommandBarControls
            Get
                Return mControls
            End Get
        End Property
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Public Sub New()
            AddHandler MenuItem.Click, AddressOf OnMenuClick
        End Sub
        Private Sub OnMenuClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim cancel As Boolean = False
            RaiseEvent Click(Me, cancel)
        End Sub
    End Class
End Namespace
