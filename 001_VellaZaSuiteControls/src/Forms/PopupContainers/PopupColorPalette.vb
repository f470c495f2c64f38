Imports Microsoft.Win32
Imports System.ComponentModel
Imports VellaZa.Suite.Tools

Namespace Forms.PopupContainers
''' <summary>
''' Drop-down palette owned by one SimpleLabel; picking a standard or recent swatch copies its
''' colour to that label, raises its change event, then closes.
''' </summary>
Friend Class PopupColorPalette
    Inherits PopupContainer


#Region "Initialize Reflection"
    ''' <summary>
    ''' <para>
    ''' When a PopupColorPalette is displayed, a user can select a color
    ''' swatch from the color palette to change the SwatchColor
    ''' property of the SimpleLabel object that dropped it down.
    ''' </para>
    ''' </summary>
    ''' <remarks>
    ''' The reference is assigned by the constructor, so the handlers
    ''' of this class can always reach the SimpleLabel that owns
    ''' this popup container.
    ''' </remarks>
    Friend Property ParentSimpleLabel As SimpleLabel

    ''' <remarks>
    ''' I use a List(Of T) because it is faster than an ArrayList. For more info see:
    ''' http://forums.microsoft.com/MSDN/ShowPost.aspx?PostID=2882004&SiteID=1
    ''' </remarks>
    Friend MRU As List(Of Color)

    ''' <summary>
    ''' The Constructor is responsible for assigning a reference of a
    ''' SimpleLabel object to the ParentSimpleLabel property, so that
    ''' methods of this Class can access and modify the behavior of
    ''' the SimpleLabel object.
    ''' </summary>
    ''' <param name="parentSimpleLabel">
    ''' A SimpleLabel instance which owns this instance of the
    ''' PopupColorPalette.
    ''' </param>
    Public Sub New(ByVal parentSimpleLabel As SimpleLabel)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Store reference of the SimpleLabel which dropped down
        ' this instance of the PopupColorPalette.
        Me.ParentSimpleLabel = parentSimpleLabel

        ' Create an empty list of the most recently used colors.
        Me.MRU = New List(Of Color)(9)

        ' Add any initialization after the InitializeComponent() method.

    End Sub ' New

    Private Sub PopupColorPalette_Load(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) _
                                       Handles Me.Load
        ' Display the most recently used colors
        DisplayMRU()

    End Sub ' PopupColorPalette_Load

#End Region


#Region "Event Methods"

    ''' <summary>
    ''' The old colour is read before the assignment so the event can report both values; the MRU is
    ''' updated before listeners are notified.
    ''' </summary>
    Private Sub labSwatch_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles _
      SimpleLabel1.Click, _
      SimpleLabel2.Click, _
      SimpleLabel3.Click, _
      SimpleLabel4.Click, _
      SimpleLabel5.Click, _
      SimpleLabel6.Click, _
      SimpleLabel7.Click, _
      SimpleLabel8.Click, _
      SimpleLabel9.Click, _
      SimpleLabel10.Click, _
      SimpleLabel11.Click, _
      SimpleLabel12.Click, _
      SimpleLabel13.Click, _
      SimpleLabel14.Click, _
      SimpleLabel15.Click, _
      SimpleLabel16.Click, _
      SimpleLabel17.Click, _
      SimpleLabel18.Click, _
      SimpleLabel19.Click, _
      SimpleLabel20.Click

        ' Capture the current SwatchColor
        Dim oldColor As Color = ParentSimpleLabel.SwatchColor

        ' Set the ParentSimpleLabel Swatch Color to the Color value of the Swatch selected by the user
        ParentSimpleLabel.SwatchColor = CType(sender, SimpleLabel).SwatchColor

        ' Add the Most Recently Used (MRU) Swatch Color value to the MRU list of Colors
        AddRecentlyUsedColor(ParentSimpleLabel.SwatchColor)

        ' Notify any interested listeners that the Parent SimpleLabel color was changed
        ParentSimpleLabel.RaiseEvent_SwatchColorChanged(ParentSimpleLabel.SwatchColor, oldColor)

        ' Close this PopupColorPalette drop down.
        Me.Close()

    End Sub ' labSwatch_Click

    ''' <summary>
    ''' A recent pick leaves the MRU order as it is; only standard swatches are added or moved.
    ''' </summary>
    Private Sub labRecent_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles _
      labRecent1.Click, _
      labRecent10.Click, _
      labRecent2.Click, _
      labRecent3.Click, _
      labRecent4.Click, _
      labRecent5.Click, _
      labRecent6.Click, _
      labRecent7.Click, _
      labRecent8.Click, _
      labRecent9.Click

        ' Capture the current SwatchColor
        Dim oldColor As Color = ParentSimpleLabel.SwatchColor

        ' Set the ParentSimpleLabel Swatch Color to the Color value of the Swatch selected by the user
        ParentSimpleLabel.SwatchColor = CType(sender, SimpleLabel).SwatchColor

        ' Notify any interested listeners that the Parent SimpleLabel color was changed
        ParentSimpleLabel.RaiseEvent_SwatchColorChanged(ParentSimpleLabel.SwatchColor, oldColor)

        ' Close this PopupColorPalette drop down.
        Me.Close()

    End Sub ' labRecent_Click

    Private Sub graMoreColours_MouseEnter(ByVal sender As Object, _
                                          ByVal e As System.EventArgs) _
                                          Handles graMoreColours.MouseEnter
        ' Set the Orientation of the Gradient to vertical
        graMoreColours.GradientDirection = Drawing2D.LinearGradientMode.Vertical

        ' Show the Goldenrod border
        ' Set the Start and End points of the Gradient
        graMoreColours.BorderStyle = GradientPanel.BorderFlags.SingleSolid
        graMoreColours.StartColor = Color.FloralWhite
        graMoreColours.EndColor = Color.Gold

    End Sub

    ''' <summary>
    ''' This undoes every property MouseEnter changes; keep the two handlers in step.
    ''' </summary>
    Private Sub graMoreColours_MouseLeave(ByVal sender As Object, _
                                          ByVal e As System.EventArgs) _
                                          Handles graMoreColours.MouseLeave
        ' Set the Orientation of the Gradient back to backward diagonal
        graMoreColours.GradientDirection = Drawing2D.LinearGradientMode.BackwardDiagonal

        ' Set the border to invisible and set the
        ' start and end colors of the gradient
        graMoreColours.BorderStyle = GradientPanel.BorderFlags.None
        ' The designer sets no StartColor for this panel, so White here is what the panel returns
        ' to after the first hover.
        graMoreColours.StartColor = Color.White
        graMoreColours.EndColor = Color.Gainsboro

    End Sub

    Private Sub graMoreColours_Click(ByVal sender As Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles graMoreColours.Click
        ' Display color picker window
        Dim picker As ColorPicker
        ' The picker opens on the current colour, so OK without a change reapplies the same value.
        picker = New ColorPicker With {.Color = ParentSimpleLabel.SwatchColor}

        ' Owning the dialog by the label's form keeps it modal to that form; any result other than
        ' OK leaves the colour untouched.
        If picker.ShowDialog(ParentSimpleLabel.FindForm) = DialogResult.OK Then
            Dim oldColor As Color = ParentSimpleLabel.SwatchColor
            ParentSimpleLabel.SwatchColor = picker.Color
            AddRecentlyUsedColor(ParentSimpleLabel.SwatchColor)
            ParentSimpleLabel.RaiseEvent_SwatchColorChanged(ParentSimpleLabel.SwatchColor, oldColor)
            Me.Close()
        End If
    End Sub

#End Region


#Region "Methods"

    ''' <summary>
    ''' Moves a color that is already in the Most Recently used list of color
    ''' swatches to the 1st element (item zero); a new color is inserted there too.
    ''' </summary>
    Friend Sub AddRecentlyUsedColor(ByVal color As Color)
        ' If a match is found, then move it to the top of the List
        For indexOfColor As Integer = MRU.Count - 1 To 0 Step -1
            ' Color.Equals also compares the known-colour name, so Color.Red and FromArgb(255, 0,
            ' 0) count as different entries.
            If MRU(indexOfColor).Equals(color) Then
                MRU.RemoveAt(indexOfColor)
                ' Example: [Red, Blue, Green] with Green picked becomes [Green, Red, Blue]; a new
                ' Black instead gives [Black, Green, Red, Blue].
                MRU.Insert(index:=0, item:=color)
                ' A match leaves the count unchanged, so a repeated colour never grows the list.
                Return
            End If
        Next indexOfColor

        ' No duplicate item was found, so insert the color at the top of the List.
        MRU.Insert(index:=0, item:=color)

    End Sub ' AddRecentlyUsedColor

    ''' <summary>
    ''' Only the first ten entries have a slot; later entries stay in MRU but are not shown. Slots
    ''' past Count keep their previous colour (White from the designer), and changes made to MRU
    ''' after this runs show only when it runs again.
    ''' </summary>
    Private Sub DisplayMRU()
        If MRU.Count >= 1 Then labRecent1.SwatchColor = MRU(0)
        If MRU.Count >= 2 Then labRecent2.SwatchColor = MRU(1)
        If MRU.Count >= 3 Then labRecent3.SwatchColor = MRU(2)
        If MRU.Count >= 4 Then labRecent4.SwatchColor = MRU(3)
        If MRU.Count >= 5 Then labRecent5.SwatchColor = MRU(4)
        If MRU.Count >= 6 Then labRecent6.SwatchColor = MRU(5)
        If MRU.Count >= 7 Then labRecent7.SwatchColor = MRU(6)
        If MRU.Count >= 8 Then labRecent8.SwatchColor = MRU(7)
        If MRU.Count >= 9 Then labRecent9.SwatchColor = MRU(8)
        If MRU.Count >= 10 Then labRecent10.SwatchColor = MRU(9)
    End Sub

#End Region

End Class ' PopupColorPalette
End Namespace
