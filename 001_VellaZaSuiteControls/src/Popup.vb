' Positions and shows a container as a floating popup next to a Windows Forms control or a tool
' strip item. The constructors store the anchor and the container. Show converts the anchor's
' location to screen coordinates, applies the chosen PopupPosition, Offset and optional padding,
' and clamps the result to the anchor's screen. It then opens a Forms.Popup wrapping the
' container, either modelessly or as a dialog. The shared helpers build a KeyValueContainer or
' ProcessesContainer and send it through the same Show path, the processes helper modally so it
' can return the selected processes.
Imports VellaZa.Suite.Controls.Forms
Imports VellaZa.Suite.Controls.Forms.Controls.PopupContainers

Public Class Popup
  ''' <summary>
  ''' Typed as Object so it can hold either a Control or a ToolStripItem; Show reads Height, Width
  ''' and Location from it through late binding, which both types provide.
  ''' </summary>
  Public Property ParentControl As Object
  Public Property Container As BaseContainer
  ''' <summary>
  ''' Show places the popup by its own position argument, so this default is not consulted there.
  ''' </summary>
  Public Property Position As PopupPosition = PopupPosition.Bottom
  ''' <summary>
  ''' Added to the computed coordinates in Show; the constructors set it to (-1, 0), which the
  ''' Bottom case's +1 cancels so the popup's left edge lines up with the anchor.
  ''' </summary>
  Public Property Offset As Point
  Public Property ShowWithoutActivation As Boolean
  Public Property CloseOnDeactivation As Boolean = True
  Public Property StayOpen As Boolean
  ''' <summary>
  ''' Both constructors reject Nothing for either argument before storing them, so a Popup built
  ''' this way always starts with an anchor and a container.
  ''' </summary>
  Public Sub New(ByVal parentControl As Control, ByVal container As BaseContainer)
    If (parentControl Is Nothing) Then
      Throw New ArgumentNullException("The ParentControl property cannot be null (Nothing in Visual Basic).", "ParentControl")
    End If

    If (container Is Nothing) Then
      Throw New ArgumentNullException("The Container property cannot be null (Nothing in Visual Basic).", "Container")
    End If

    Me.Offset = New Point(-1, 0)
    Me.ParentControl = parentControl
    Me.Container = container
  End Sub

  Public Sub New(ByVal parentControl As ToolStripItem, ByVal container As BaseContainer)
    If (parentControl Is Nothing) Then
      Throw New ArgumentNullException("The ParentControl property cannot be null (Nothing in Visual Basic).", "ParentControl")
    End If

    If (container Is Nothing) Then
      Throw New ArgumentNullException("The Container property cannot be null (Nothing in Visual Basic).", "Container")
    End If

    Me.Offset = New Point(-1, 0)
    Me.ParentControl = parentControl
    Me.Container = container
  End Sub

  Public Function Show(ByVal parentForm As Form, ByVal position As PopupPosition, Optional modal As Boolean = False, Optional padding As Rectangle = Nothing) As DialogResult
    If (Me.ParentControl Is Nothing) Then
      Throw New ArgumentNullException("ParentControl", "The ParentControl property cannot be null (Nothing in Visual Basic).")
    End If

    If (Me.Container Is Nothing) Then
      Throw New ArgumentNullException("ParentControl", "The Container property cannot be null (Nothing in Visual Basic).")
    End If

    ' The popup window takes the container's current size; the BottomSameWidth and Overlayed cases
    ' resize the window and the container together so they stay equal.
    Dim popupCandidate = New VellaZa.Suite.Controls.Forms.Popup(Me, Me.ShowWithoutActivation) With {.Size = Me.Container.Size, .PopupContainer = Me.Container}
    Dim screenLocation As Point
    ' Control locations are relative to the parent, so the parent converts them to screen
    ' coordinates; any other object in ParentControl leaves screenLocation at (0, 0).
    If TypeOf ParentControl Is Control Then
      screenLocation = CType(Me.ParentControl, Control).Parent.PointToScreen(If(Me.ParentControl.Location, New Point))
    ElseIf TypeOf ParentControl Is ToolStripItem Then
      Dim t = CType(Me.ParentControl, ToolStripItem)
      ' For a tool strip item the anchor is one pixel left of the item and Bottom minus the
      ' strip's height plus 4 pixels down, converted through the strip that currently hosts the
      ' item.
      screenLocation = t.GetCurrentParent.PointToScreen(New Point(t.Bounds.Left - 1, t.Bounds.Bottom - t.GetCurrentParent.Height + 4))
    End If

    ' The screen that contains the anchor point is the one whose bounds the popup is clamped to
    ' below.
    Dim currentScreen = Screen.FromPoint(screenLocation)
    Dim x As Integer
    Dim y As Integer
    Select Case position
      ' Example with the default Offset (-1, 0): an anchor at screen (100, 200) with height 20
      ' gives x = 100 - 1 + 1 = 100 and y = 200 + 20 + 0 - 1 = 219, so the popup overlaps the
      ' anchor's last pixel row.
      Case PopupPosition.Bottom
        x = screenLocation.X + Me.Offset.X + 1
        y = screenLocation.Y + Me.ParentControl.Height + Me.Offset.Y - 1
      Case PopupPosition.BottomShiftedDownRightOne
        x = screenLocation.X + Me.Offset.X + 2
        y = screenLocation.Y + Me.ParentControl.Height + Me.Offset.Y
      Case PopupPosition.BottomSameWidth
        x = screenLocation.X + Me.Offset.X + 1
        y = screenLocation.Y + Me.ParentControl.Height + Me.Offset.Y - 1
        popupCandidate.Width = Me.ParentControl.width
        Me.Container.Width = popupCandidate.Width
      Case PopupPosition.Top
        x = screenLocation.X + Me.Offset.X
        ' Top places the popup's bottom edge at the anchor's top; Offset.Y is subtracted, so a
        ' positive value raises the popup further.
        y = screenLocation.Y - popupCandidate.Height - Me.Offset.Y
      Case PopupPosition.TopLeft
        ' TopLeft puts the popup's top-left corner at the anchor's top-left, moved up by Offset.Y.
        x = screenLocation.X + Me.Offset.X
        y = screenLocation.Y - Me.Offset.Y
      ' Overlayed covers the anchor exactly by giving both the window and the container the
      ' anchor's size.
      Case PopupPosition.Overlayed
        x = screenLocation.X + Me.Offset.X
        y = screenLocation.Y + Me.Offset.Y
        popupCandidate.Width = Me.ParentControl.Width
        popupCandidate.Height = Me.ParentControl.Height
        Me.Container.Width = popupCandidate.Width
        Me.Container.Height = popupCandidate.Height
    End Select

    ' Only Left and Top of padding are used, as extra shifts; the default Nothing equals
    ' Rectangle.Empty and means no shift.
    If Not padding.Equals(Rectangle.Empty) Then
      x += padding.Left
      y += padding.Top
    End If

    ' The left and top edges are pulled onto the screen first, then the right and bottom edges
    ' pull the popup back inside using the container's size.
    If x < currentScreen.Bounds.Left Then
      x = currentScreen.Bounds.Left
    End If

    If x + popupCandidate.Width > currentScreen.Bounds.Right Then
      x = currentScreen.Bounds.Right - Container.Width
    End If

    If y < currentScreen.Bounds.Top Then
      y = currentScreen.Bounds.Top
    End If
    If y + popupCandidate.Height > currentScreen.Bounds.Bottom Then
      y = currentScreen.Bounds.Bottom - Container.Height
    End If

    popupCandidate.Location = New Point(x, y)
    ' Stays at its default, DialogResult.None, when shown modelessly, so only modal callers get a
    ' meaningful result.
    Dim result As DialogResult
    If Not modal Then
      ' Show(owner) returns at once, while ShowDialog blocks until the popup closes.
      popupCandidate.Show(parentForm)
    Else
      result = popupCandidate.ShowDialog(parentForm)
    End If

    Return result
  End Function

  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
  Public Enum PopupPosition
    Top
    TopLeft
    Bottom
    BottomSameWidth
    BottomShiftedDownRightOne
    Overlayed
  End Enum

  ''' <summary>
  ''' Opens a modeless key/description list anchored to parentControl and owned by its form; this
  ''' overload ties the container to a TextBox, the next one to a ComboBox.
  ''' </summary>
  Public Shared Sub ShowKeyDescriptionPopup(keyValues As List(Of KeyValueContainer.KeyDescription), parentControl As Control, parentTextBox As TextBox, position As PopupPosition, Optional options As KeyDescriptionOptions = KeyDescriptionOptions.None)
    Dim keyContainer = New KeyValueContainer(keyValues, parentTextBox, options)
    Dim keyPopup As New Popup(parentControl, keyContainer)
    keyPopup.Show(parentControl.FindForm, position)
  End Sub

  Public Shared Sub ShowKeyDescriptionPopup(keyValues As List(Of KeyValueContainer.KeyDescription), parentControl As Control, parentComboBox As ComboBox, position As PopupPosition, Optional options As KeyDescriptionOptions = KeyDescriptionOptions.None)
    Dim keyContainer = New KeyValueContainer(keyValues, parentComboBox, options)
    Dim keyPopup As New Popup(parentControl, keyContainer)
    keyPopup.Show(parentControl.FindForm, position)
  End Sub

  <FlagsAttribute()>
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
  Public Enum KeyDescriptionOptions
    ''' <summary>
    ''' Flags enum, so values combine bitwise; None is the empty set.
    ''' </summary>
    None = 0
    Unique = 1
  End Enum

  Public Shared Function ShowProcessesPopup(parentControl As Control, position As PopupPosition, Optional options As ProcessesOptions = ProcessesOptions.All, Optional ignoreProcesses As List(Of String) = Nothing) As List(Of Process)
    ' A Nothing list is replaced with a fixed set of process names to hide; passing any list, even
    ' an empty one, replaces that set entirely.
    If ignoreProcesses Is Nothing Then
      ignoreProcesses = New List(Of String)
      ignoreProcesses.AddRange({"svchost", "conhost", "csrss", "nvvsvc", "searchfilterhost", "presentationfontcache", "msmpeng",
"searchprotocolhost", "livecomm", "wuauclt", "runtimebroker", "smss", "dopusrt", "dashost", "searchindexer", "lsass", "spoolsv",
"dwm", "winlogon", "wininit", "osppsvc", "system", "nvxdsync", "idle"})
    End If

    ' The same list instance is handed to the container and later returned, so the result holds
    ' whatever the container put into it.
    Dim selectedItems As New List(Of Process)
    Dim processesContainer = New ProcessesContainer(parentControl, selectedItems, options, ignoreProcesses)
    Dim processesPopup = New VellaZa.Suite.Controls.Popup(parentControl, processesContainer)
    ' Shown modally so the call waits for the user; only an OK result returns the list, and any
    ' other result returns Nothing.
    Dim result = processesPopup.Show(parentControl.FindForm, position, True)
    If result = DialogResult.OK Then
      Return selectedItems
    End If
    Return Nothing
  End Function

  <FlagsAttribute()>
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
  Public Enum ProcessesOptions
    Applications = 1
    BackgroundProcesses = 2
    AllowMultiSelect = 4
    ''' <summary>
    ''' All is 3, Applications (1) Or BackgroundProcesses (2), so it leaves out AllowMultiSelect
    ''' (4); All Or AllowMultiSelect (7) gives both kinds with multi-select.
    ''' </summary>
    All = 3
  End Enum

End Class
