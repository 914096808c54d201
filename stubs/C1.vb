' Stand-ins for the ComponentOne controls (C1.Win.C1Command, C1.Win.C1FlexGrid enums): plain
' WinForms tabs, a toolbar and a context menu built from command links.
Imports System.ComponentModel

Namespace C1.Win.C1FlexGrid
    Public Enum AllowDraggingEnum
        None
        Columns
        Rows
        Both
    End Enum

    Public Enum SelectionModeEnum
        [Default]
        Cell
        CellRange
        Row
        RowRange
        Column
        ColumnRange
        ListBox
    End Enum
End Namespace

Namespace C1.Win.C1Command
    Public Enum ButtonLookFlags
        [Default] = 0
        Text = 1
        Image = 2
        TextAndImage = 3
    End Enum

    Public Class ClickEventArgs
        Inherits EventArgs
    End Class

    Public Class C1DockingTab
        Inherits TabControl
        Implements ISupportInitialize

        Public Property TabsSpacing As Integer

        ' An index past the pages is ignored, as the designer may set one.
        Public Shadows Property SelectedIndex As Integer
            Get
                Return MyBase.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                If value < TabCount Then MyBase.SelectedIndex = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1DockingTabPage
        Inherits TabPage

        Private Owner As TabControl
        Private _TabVisible As Boolean = True

        ' A hidden page is taken out of its tab control and put back when shown again.
        Public Property TabVisible As Boolean
            Get
                Return _TabVisible
            End Get
            Set(ByVal value As Boolean)
                ' Unlike ComponentOne, where a page with TabVisible False stays in its tab control
                ' and only its tab is hidden, this stub removes the page from the TabPages and
                ' adds it back at the end when it is shown again.
                If value = _TabVisible Then Return
                _TabVisible = value
                If value Then
                    Owner.TabPages.Add(Me)
                Else
                    Owner = CType(Parent, TabControl)
                    Owner.TabPages.Remove(Me)
                End If
            End Set
        End Property
    End Class

    Public Class C1CommandDock
        Inherits Panel
        Implements ISupportInitialize

        Public Property Id As Integer

        Public Sub New()
            Dock = DockStyle.Top
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1Command
        Inherits Component

        Public Property Name As String
        Public Property Text As String
        Public Property ImageIndex As Integer = -1
        Friend Holder As C1CommandHolder
        Private _Pressed As Boolean

        Public Event Click(ByVal sender As Object, ByVal e As ClickEventArgs)
        Friend Event PressedChanged()

        ' A pressed command shows as a checked button.
        Public Property Pressed As Boolean
            Get
                Return _Pressed
            End Get
            Set(ByVal value As Boolean)
                _Pressed = value
                RaiseEvent PressedChanged()
            End Set
        End Property

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, New ClickEventArgs)
        End Sub

        Friend ReadOnly Property Image As Image
            Get
                If Holder Is Nothing OrElse Holder.ImageList Is Nothing OrElse ImageIndex < 0 OrElse ImageIndex >= Holder.ImageList.Images.Count Then Return Nothing
                Return Holder.ImageList.Images(ImageIndex)
            End Get
        End Property
    End Class

    Public Class C1CommandLink
        Inherits Component

        Public Property Command As C1Command
        ' A separator stands before a link with Delimiter set.
        Public Property Delimiter As Boolean
        Public Property SortOrder As Integer

        Friend Function CreateItems(ByVal Look As ButtonLookFlags, ByVal Menu As Boolean) As ToolStripItem()
            Dim item As ToolStripItem
            If Menu Then item = New ToolStripMenuItem Else item = New ToolStripButton
            item.Text = Command.Text
            item.Image = Command.Image
            If Not Menu Then item.DisplayStyle = If(Look = ButtonLookFlags.Image, ToolStripItemDisplayStyle.Image, If(Look = ButtonLookFlags.Text, ToolStripItemDisplayStyle.Text, ToolStripItemDisplayStyle.ImageAndText))
            Dim cmd As C1Command = Command
            AddHandler item.Click, Sub() cmd.RaiseClick()
            If TypeOf item Is ToolStripButton Then AddHandler cmd.PressedChanged, Sub() CType(item, ToolStripButton).Checked = cmd.Pressed
            If Delimiter Then Return New ToolStripItem() {New ToolStripSeparator, item}
            Return New ToolStripItem() {item}
        End Function
    End Class

    Public Class C1CommandLinks
        Inherits List(Of C1CommandLink)

        Friend Function CreateItems(ByVal Look As ButtonLookFlags, ByVal Menu As Boolean) As ToolStripItem()
            Dim items As New List(Of ToolStripItem)
            For Each link As C1CommandLink In Me.OrderBy(Function(l) l.SortOrder)
                items.AddRange(link.CreateItems(Look, Menu))
            Next
            Return items.ToArray()
        End Function
    End Class

    Public Class C1CommandHolder
        Inherits Component
        Implements ISupportInitialize

        Public ReadOnly Property Commands As New CommandCollection(Me)
        Public Property ImageList As ImageList
        Public Property Owner As Form

        Public Class CommandCollection
            Inherits List(Of C1Command)
            Private ReadOnly Holder As C1CommandHolder

            Friend Sub New(ByVal Holder As C1CommandHolder)
                Me.Holder = Holder
            End Sub

            Public Shadows Sub Add(ByVal Command As C1Command)
                Command.Holder = Holder
                MyBase.Add(Command)
            End Sub
        End Class

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ' The toolbar's buttons are built from its command links when it is first shown.
    Public Class C1ToolBar
        Inherits ToolStrip

        Public Property ButtonLookHorz As ButtonLookFlags = ButtonLookFlags.Default
        Public Property ButtonLookVert As ButtonLookFlags = ButtonLookFlags.Default
        Public Property CommandHolder As C1CommandHolder
        Public ReadOnly Property CommandLinks As New C1CommandLinks

        Public Sub New()
            MyBase.New()
            GripStyle = ToolStripGripStyle.Hidden
            Dock = DockStyle.None
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            Items.Clear()
            Items.AddRange(CommandLinks.CreateItems(ButtonLookHorz, False))
        End Sub
    End Class

    Public Class C1ContextMenu
        Inherits C1Command

        Public ReadOnly Property CommandLinks As New C1CommandLinks

        Public Sub ShowContextMenu(ByVal Control As Control, ByVal Location As Point)
            Dim menu As New ContextMenuStrip
            menu.Items.AddRange(CommandLinks.CreateItems(ButtonLookFlags.TextAndImage, True))
            menu.Show(Control, Location)
        End Sub
    End Class
End Namespace
