' Stand-ins for the host's input controls (Easy.Win.Input): a combo box of text/value items and a
' group of radio buttons with a numeric value.
Imports Easy.Win.DB

Namespace Easy.Win.Input
    Public Class ValueChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property NewValue As Object

        Public Sub New(ByVal NewValue As Object)
            Me.NewValue = NewValue
        End Sub
    End Class

    Public Class ComboBox
        Inherits System.Windows.Forms.ComboBox

        Public Property Connection As EasyDBConnection
        Public Property SourceString As String

        Private Class Item
            Public Text As String
            Public Value As Object

            Public Overrides Function ToString() As String
                Return Text
            End Function
        End Class

        Public Sub AddItem(ByVal Text As String, ByVal Value As Object)
            Items.Add(New Item With {.Text = Text, .Value = Value})
        End Sub

        Public Sub Clear()
            Items.Clear()
        End Sub

        ' The value of item Index.
        Public Function ItemValue(ByVal Index As Integer) As Object
            Return CType(Items(Index), Item).Value
        End Function

        ' The value of the selected item; Nothing when none is selected.
        Public Shadows ReadOnly Property SelectedValue As Object
            Get
                ' Shadows, not Overrides: code holding this control as a
                ' System.Windows.Forms.ComboBox gets the base SelectedValue, which stays Nothing
                ' here because no DataSource is bound.
                If SelectedIndex < 0 Then Return Nothing
                Return ItemValue(SelectedIndex)
            End Get
        End Property
    End Class

    ' One radio button per RadioButtonInfo entry: "Name:..;Text:..;Value:n" entries split by tabs.
    Public Class EasyRadioButton
        Inherits UserControl

        Public Property DB_AutoPostBack As Boolean
        ''' <summary>
        ''' Unlike Component.DesignMode, which is read-only and set from the control's site, this is
        ''' a plain settable flag, seen only through this type.
        ''' </summary>
        Public Shadows Property DesignMode As Boolean
        Public Property LabelText As String
        Public Property OriginalValue As Double
        Private _RadioButtonInfo As String
        Private _Value As Double

        Public Event ValueChanged(ByVal sender As Object, ByVal e As ValueChangedEventArgs)

        Public Property RadioButtonInfo As String
            Get
                Return _RadioButtonInfo
            End Get
            Set(ByVal value As String)
                _RadioButtonInfo = value
                Controls.Clear()
                Dim x As Integer = 0
                For Each entry As String In Split(value, vbTab)
                    Dim rdo As New RadioButton With {.AutoSize = True, .Left = x}
                    For Each part As String In Split(entry, ";")
                        Dim i As Integer = InStr(part, ":")
                        Select Case Strings.Left(part, i - 1)
                            Case "Name" : rdo.Name = Mid(part, i + 1)
                            Case "Text" : rdo.Text = Mid(part, i + 1)
                            Case "Value" : rdo.Tag = Val(Mid(part, i + 1))
                        End Select
                    Next
                    rdo.Checked = rdo.Tag = _Value
                    AddHandler rdo.CheckedChanged, AddressOf Radio_CheckedChanged
                    Controls.Add(rdo)
                    x += 100
                Next
            End Set
        End Property

        Public Property Value As Double
            Get
                Return _Value
            End Get
            Set(ByVal value As Double)
                If value = _Value Then Return
                _Value = value
                For Each rdo As RadioButton In Controls
                    rdo.Checked = rdo.Tag = value
                Next
                RaiseEvent ValueChanged(Me, New ValueChangedEventArgs(value))
            End Set
        End Property

        Private Sub Radio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            If sender.Checked Then Value = sender.Tag
        End Sub
    End Class
End Namespace
