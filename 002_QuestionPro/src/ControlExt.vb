''' <summary>
''' Wraps child controls into reusable composite controls that pass their events on to the hosting
''' form. In the radio composite, checking the radio enables and highlights its label and button.
''' Both of its events are raised with the composite as sender. The combo composite keeps its label
''' and combo side by side, and reports selection changes only after its Load has run. It can select
''' an entry by an integer or string key held in each list item. Those items must be ComboExItem
''' objects, whose Text is what the combo shows.
''' </summary>
Public Class RadioButtonEx

    ''' <SUMMARY>
    ''' Cliccato pulsantino
    ''' </SUMMARY>
    Public Event RadChecked(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <SUMMARY>
    ''' Cliccato pulsantino
    ''' </SUMMARY>
    Public Event ButClicked(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub Rad_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rad.CheckedChanged
        Dim Rd As RadioButton = CType(sender, RadioButton)
        Lab.Enabled = Rd.Checked
        But.Enabled = Rd.Checked
        ' RadChecked fires only when the radio becomes checked, never on uncheck, so handlers see
        ' just the newly chosen option.
        If Rd.Checked Then
            Lab.BackColor = Color.FromKnownColor(KnownColor.GradientActiveCaption)
            RaiseEvent RadChecked(Me, e)
        Else
            Lab.BackColor = Color.FromKnownColor(KnownColor.Control)
        End If
    End Sub

    Private Sub But_Click(sender As Object, e As EventArgs) Handles But.Click
        RaiseEvent ButClicked(Me, e)
    End Sub

End Class
''' <SUMMARY>
''' Combo box con etichetta
''' </SUMMARY>
Public Class ComboBoxEx

    ''' <SUMMARY>
    ''' Cambio riga selezionata
    ''' </SUMMARY>
    Public Event CboSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Stays False until Load, so selections made while the host fills or presets the list raise no
    ''' CboSelectedIndexChanged.
    ''' </summary>
    Private Loaded As Boolean = False

    Public Property LabText As String
        Set(value As String)
            Lab.Text = value
        End Set
        Get
            Return Lab.Text
        End Get
    End Property
    Public Property LabWidth As Integer
        Set(value As Integer)
            Lab.Width = value
            ' Puts the combo one pixel right of the label and stretches it to the remaining width:
            ' with client width 300, label at 0 and width 100, the combo gets Left 101 and Width
            ' 199.
            Cbo.Left = Lab.Left + Lab.Width + 1
            Cbo.Width = Me.ClientSize.Width - Lab.Width - 1
        End Set
        Get
            Return Lab.Width
        End Get
    End Property
    Public Property LabBorderStyle As BorderStyle
        Set(value As BorderStyle)
            Lab.BorderStyle = value
        End Set
        Get
            Return Lab.BorderStyle
        End Get
    End Property

    Public Property CboText As String
        Set(value As String)
            Cbo.Text = value
        End Set
        Get
            Return Cbo.Text
        End Get
    End Property
    Public Property CboWidth As Integer
        Set(value As Integer)
            ' Moves nothing, and a later LabWidth set overwrites this width.
            Cbo.Width = value
        End Set
        Get
            Return Cbo.Width
        End Get
    End Property

    Private Sub ComboBoxEx_Load(sender As Object, e As EventArgs) Handles Me.Load
        Loaded = True
    End Sub
    Private Sub Cbo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo.SelectedIndexChanged
        If Loaded Then
            ' Unlike RadioButtonEx, this passes the inner combo as sender, not the composite.
            RaiseEvent CboSelectedIndexChanged(sender, e)
        End If
    End Sub
    ''' <SUMMARY>
    ''' Combo box forzando l'item selezionato in base alla proprietà ItemData di ComboExItem
    ''' </SUMMARY>
    ''' <PARAM name="Arg"></PARAM>
    Public Sub SelectedIndexFromItemData(ByVal Arg As Integer)
        ' N starts at 0, so with no match the first item is selected; the first of duplicate keys
        ' wins. An empty list leaves the selection unchanged.
        Dim I As Integer, N As Integer
        If Cbo.Items.Count > 0 Then
            For I = 0 To Cbo.Items.Count - 1
                ' Any item that is not a ComboExItem throws InvalidCastException.
                Dim X As ComboExItem = DirectCast(Cbo.Items.Item(I), ComboExItem)
                If X.ItemData = Arg Then
                    N = I
                    Exit For
                End If
            Next
            Cbo.SelectedIndex = N
        End If
    End Sub
    ''' <SUMMARY>
    ''' Combo box forzando l'item selezionato in base alla proprietà Tag di ComboExItem
    ''' </SUMMARY>
    ''' <PARAM name="Arg"></PARAM>
    Public Sub SelectedIndexFromTag(ByVal Arg As String)
        Dim I As Integer, N As Integer
        If Cbo.Items.Count > 0 Then
            For I = 0 To Cbo.Items.Count - 1
                Dim X As ComboExItem = DirectCast(Cbo.Items.Item(I), ComboExItem)
                ' VB string equality treats a Nothing Tag as equal to an empty Arg.
                If X.Tag = Arg Then
                    N = I
                    Exit For
                End If
            Next
            Cbo.SelectedIndex = N
        End If
    End Sub
End Class
''' <SUMMARY>
''' Combo box con proprietà
''' </SUMMARY>
Public Class ComboExItem
    Public Property Text As String
    Public Property ItemData As Integer
    Public Property Tag As String
    Public Property ImageKey As String

    Public Sub New()
        ' Gives ToString a non-Nothing result for the combo's display, while the other properties
        ' keep their defaults.
        Text = String.Empty
    End Sub
    Public Sub New(ByVal Text As String)
        Me.Text = Text
    End Sub
    Public Sub New(ByVal Text As String, ByVal ItemData As Integer, ByVal Tag As String, Optional ImageKey As String = "")
        Me.Text = Text
        Me.ItemData = ItemData
        Me.Tag = Tag
        Me.ImageKey = ImageKey
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
