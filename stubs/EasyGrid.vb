' Stand-in for the host's data grid (Easy.Win.EasyGrid.EasyGrid), a DataGridView: columns come
' from ColumnInfo ("{Name:"..";Caption:"..";Width:n;Visible:False;}" per column), rows from
' SourceString run on Connection by Retrieve.
Imports System.Text.RegularExpressions
Imports C1.Win.C1FlexGrid
Imports Easy.Win.DB

Namespace Easy.Win.EasyGrid
    Public Class EasyGrid
        Inherits DataGridView

        Public Enum ModificationEnum
            None
            UpdateAll
        End Enum

        Public Property AllowDragging As AllowDraggingEnum
        Public Property DataOrderColumn As String
        Public Property FooterFont As Font
        Public Property FootStyleInfo As String
        Public Property StyleInfo As String
        Public Property SourceString As String
        Public Property UpdateTableName As String
        Public Property Modification As ModificationEnum
        Public Property Connection As EasyDBConnection
        Public Shadows ReadOnly Property Rows As RowCollection
        Public ReadOnly Property Cols As ColCollection
        Private _ColumnInfo As String
        Private _SelectionMode As SelectionModeEnum
        Private _ShowFilterRow As Boolean
        Private ReadOnly FilterBoxes As New List(Of TextBox)

        Public Sub New()
            Rows = New RowCollection(Me)
            Cols = New ColCollection(Me)
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            [ReadOnly] = True
            MyBase.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            MultiSelect = False
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        End Sub

        Public Property AllowEditing As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(ByVal value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        Public Property ShowRowNumber As Boolean
            Get
                Return RowHeadersVisible
            End Get
            Set(ByVal value As Boolean)
                RowHeadersVisible = value
            End Set
        End Property

        Public Property RowNumberWidth As Integer
            Get
                Return RowHeadersWidth
            End Get
            Set(ByVal value As Integer)
                RowHeadersWidth = Math.Max(value, 4)
            End Set
        End Property

        ' ListBox lets several rows be selected.
        Public Shadows Property SelectionMode As SelectionModeEnum
            Get
                Return _SelectionMode
            End Get
            Set(ByVal value As SelectionModeEnum)
                _SelectionMode = value
                MultiSelect = value = SelectionModeEnum.ListBox
            End Set
        End Property

        Public Property ColumnInfo As String
            Get
                Return _ColumnInfo
            End Get
            Set(ByVal value As String)
                _ColumnInfo = value
                Columns.Clear()
                For Each col As Match In Regex.Matches(value & "", "\{([^{}]*)\}")
                    Dim attrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    For Each attr As Match In Regex.Matches(col.Groups(1).Value, "(\w+):(""[^""]*""|[^;]*);")
                        attrs(attr.Groups(1).Value) = attr.Groups(2).Value.Trim(""""c)
                    Next
                    If attrs.ContainsKey("Name") Then
                        Dim i As Integer = Columns.Add(attrs("Name"), If(attrs.ContainsKey("Caption"), attrs("Caption"), attrs("Name")))
                        If attrs.ContainsKey("Width") Then Columns(i).Width = CInt(attrs("Width"))
                        If attrs.ContainsKey("Visible") Then Columns(i).Visible = CBool(attrs("Visible"))
                    End If
                Next
            End Set
        End Property

        Default Public Shadows Property Item(ByVal Row As Integer, ByVal ColName As String) As Object
            Get
                Return MyBase.Rows(Row).Cells(ColName).Value
            End Get
            Set(ByVal value As Object)
                MyBase.Rows(Row).Cells(ColName).Value = value
            End Set
        End Property

        Default Public Shadows Property Item(ByVal Row As Integer, ByVal Col As Integer) As Object
            Get
                Return MyBase.Rows(Row).Cells(Col).Value
            End Get
            Set(ByVal value As Object)
                MyBase.Rows(Row).Cells(Col).Value = value
            End Set
        End Property

        ' The first row from Start whose ColName cell equals Value as text; -1 when none.
        Public Function FindRow(ByVal Value As Object, ByVal Start As Integer, ByVal ColName As String) As Integer
            For i As Integer = Start To MyBase.Rows.Count - 1
                If CStr(Item(i, ColName) & "") = CStr(Value & "") Then Return i
            Next
            Return -1
        End Function

        Public Sub Reset()
            MyBase.Rows.Clear()
        End Sub

        ' Each "@" of SourceString takes the next argument: a quoted '@' as a parameter value, a
        ' bare @ as a condition written into the statement.
        Public Sub Retrieve(ByVal ParamArray Args() As Object)
            Dim sql As New System.Text.StringBuilder
            Dim values As New List(Of Object)
            Dim k As Integer = 0
            Dim src As String = SourceString
            Dim i As Integer = 0
            While i < src.Length
                If String.CompareOrdinal(src, i, "'@'", 0, 3) = 0 Then
                    sql.Append("@p" & values.Count)
                    values.Add(Args(k))
                    k += 1
                    i += 3
                ElseIf src(i) = "@"c Then
                    sql.Append(Args(k))
                    k += 1
                    i += 1
                Else
                    sql.Append(src(i))
                    i += 1
                End If
            End While
            Dim dt As DataTable = Connection.GetDataTable(sql.ToString(), values.ToArray())
            If Columns.Count = 0 Then
                For Each c As DataColumn In dt.Columns
                    Columns.Add(c.ColumnName, c.ColumnName)
                Next
            End If
            Reset()
            For Each dr As DataRow In dt.Rows
                Dim r As Integer = MyBase.Rows.Add()
                For Each c As DataColumn In dt.Columns
                    If Columns.Contains(c.ColumnName) AndAlso Not IsDBNull(dr(c)) Then Item(r, c.ColumnName) = dr(c)
                Next
            Next
            ClearSelection()
            ApplyFilter()
        End Sub

        ' The filter row: a text box under each column header; rows lacking any typed text are hidden.
        Public Property ShowFilterRow As Boolean
            Get
                Return _ShowFilterRow
            End Get
            Set(ByVal value As Boolean)
                _ShowFilterRow = value
                If value AndAlso FilterBoxes.Count = 0 Then
                    ColumnHeadersHeight *= 2
                    For Each c As DataGridViewColumn In Columns
                        Dim box As New TextBox With {.Tag = c.Name}
                        AddHandler box.TextChanged, Sub() ApplyFilter()
                        FilterBoxes.Add(box)
                        Controls.Add(box)
                    Next
                ElseIf Not value AndAlso FilterBoxes.Count > 0 Then
                    ColumnHeadersHeight \= 2
                    For Each box As TextBox In FilterBoxes
                        Controls.Remove(box)
                    Next
                    FilterBoxes.Clear()
                End If
                ColumnHeadersDefaultCellStyle.Alignment = If(value, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.MiddleLeft)
                PlaceFilterBoxes()
                ApplyFilter()
            End Set
        End Property

        Private Sub PlaceFilterBoxes()
            ' DataGridView lays itself out before this class's fields are set.
            If FilterBoxes Is Nothing Then Return
            For Each box As TextBox In FilterBoxes
                Dim r As Rectangle = GetColumnDisplayRectangle(Columns(box.Tag).Index, False)
                box.Bounds = New Rectangle(r.X, ColumnHeadersHeight \ 2, r.Width, ColumnHeadersHeight \ 2)
                box.Visible = Columns(box.Tag).Visible AndAlso r.Width > 0
            Next
        End Sub

        Private Sub ApplyFilter()
            For Each row As DataGridViewRow In MyBase.Rows
                Dim show As Boolean = True
                For Each box As TextBox In FilterBoxes
                    If box.Text <> "" AndAlso InStr(CStr(row.Cells(box.Tag).Value & ""), box.Text, CompareMethod.Text) = 0 Then show = False
                Next
                row.Visible = show
            Next
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            PlaceFilterBoxes()
        End Sub

        Protected Overrides Sub OnScroll(ByVal e As ScrollEventArgs)
            MyBase.OnScroll(e)
            PlaceFilterBoxes()
        End Sub

        Protected Overrides Sub OnColumnWidthChanged(ByVal e As DataGridViewColumnEventArgs)
            MyBase.OnColumnWidthChanged(e)
            PlaceFilterBoxes()
        End Sub

        Public Class ColCollection
            Private ReadOnly Grid As EasyGrid

            Friend Sub New(ByVal Grid As EasyGrid)
                Me.Grid = Grid
            End Sub

            ' The index of the column named Name; -1 when none.
            Public Function IndexOf(ByVal Name As String, ByVal CaseSensitive As Boolean) As Integer
                For Each c As DataGridViewColumn In Grid.Columns
                    If String.Compare(c.Name, Name, Not CaseSensitive) = 0 Then Return c.Index
                Next
                Return -1
            End Function
        End Class

        Public Class RowCollection
            Private ReadOnly Grid As EasyGrid

            Friend Sub New(ByVal Grid As EasyGrid)
                Me.Grid = Grid
            End Sub

            Public ReadOnly Property Count As Integer
                Get
                    Return Grid.BaseRows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal Index As Integer) As Row
                Get
                    Return New Row(Grid.BaseRows(Index))
                End Get
            End Property

            Public Function Add() As Row
                Return Item(Grid.BaseRows.Add())
            End Function

            ' Removes the current row.
            Public Sub Delete()
                If Grid.CurrentRow IsNot Nothing Then Grid.BaseRows.Remove(Grid.CurrentRow)
            End Sub

            Public Class Row
                Private ReadOnly GridRow As DataGridViewRow

                Friend Sub New(ByVal GridRow As DataGridViewRow)
                    Me.GridRow = GridRow
                End Sub

                Default Public Property Item(ByVal ColName As String) As Object
                    Get
                        Return GridRow.Cells(ColName).Value
                    End Get
                    Set(ByVal value As Object)
                        GridRow.Cells(ColName).Value = value
                    End Set
                End Property

                Public Property Selected As Boolean
                    Get
                        Return GridRow.Selected
                    End Get
                    Set(ByVal value As Boolean)
                        GridRow.Selected = value
                    End Set
                End Property
            End Class
        End Class

        Friend ReadOnly Property BaseRows As DataGridViewRowCollection
            Get
                Return MyBase.Rows
            End Get
        End Property
    End Class
End Namespace
