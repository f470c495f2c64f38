' Gives the ListPage control its design-time behaviour on top of ParentControlDesigner. It offers
' one designer verb, draws a dashed outline around the control, and lets mouse clicks over tree
' nodes reach the control. Controls dropped from the Toolbox are moved onto the selected page's
' panel. The Controls change is then announced to the designer host. Only the verb collection is
' kept between calls.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design

Namespace Design
    ' ListPageDesigner customizes design-time behavior of the ListPage control.
    Public Class ListPageDesigner
        Inherits ParentControlDesigner

        ''' <summary>
        ''' Built on the first read of Verbs and reused afterwards, so the verb is added only once.
        ''' </summary>
        Private VerbsCollection As DesignerVerbCollection

        Public Overrides ReadOnly Property Verbs() As DesignerVerbCollection
            Get
                If Me.VerbsCollection Is Nothing Then
                    Me.VerbsCollection = New DesignerVerbCollection()
                    Dim verb1 As DesignerVerb = New DesignerVerb("Add Page", New EventHandler(AddressOf OnBlueVerb))
                    Me.VerbsCollection.Add(verb1)
                End If
                Return Me.VerbsCollection
            End Get
        End Property

        Protected Overloads Overrides Sub PostFilterProperties(ByVal properties As IDictionary)
            MyBase.PostFilterProperties(properties)
        End Sub

        Protected Overrides Sub OnPaintAdornments(ByVal pe As PaintEventArgs)
            MyBase.OnPaintAdornments(pe)

            Dim pen As Pen = New Pen(System.Drawing.SystemColors.ControlDark, 1)
            pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            ' DrawRectangle draws Width + 1 pixels. For a 100-pixel-wide control, width 99 keeps the
            ' right and bottom edges inside the rectangle.
            pe.Graphics.DrawRectangle(pen, 0, 0, Control.ClientSize.Width - 1, Control.ClientSize.Height - 1)
            ' A new pen is created on every paint, so it is disposed once the rectangle is drawn.
            pen.Dispose()
        End Sub

        Protected Overrides Function GetHitTest(ByVal point As Point) As Boolean

            ' The designer supplies screen coordinates. They are converted to client coordinates
            ' before ListPage.HitTest, which returns the page tagged on the tree node under the
            ' point, or Nothing.
            point = Control.PointToClient(point)
            Dim ctrl As ListPage = DirectCast(Component, ListPage)
            Dim page As ListPageItem = Nothing
            ' True only over a node, so clicks there reach the control while the designer keeps
            ' normal selection and dragging elsewhere.
            Return Not (ctrl.HitTest(point) Is Nothing)
        End Function

        Private Sub OnBlueVerb(ByVal sender As Object, ByVal e As EventArgs)
            MessageBox.Show("Hello!", "Verb", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Protected Overrides Function CreateToolCore(ByVal tool As ToolboxItem, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal hasLocation As Boolean, ByVal hasSize As Boolean) As System.ComponentModel.IComponent()
            ' The base call creates the components. Each Control among them is then moved onto the
            ' selected page's panel and brought to the front.
            Dim components As IComponent() = MyBase.CreateToolCore(tool, x, y, width, height, hasLocation, hasSize)
            ' Stays True only when no Control was created, and then the change notification below
            ' is skipped.
            Dim flag As Boolean = True
            For Each component1 As IComponent In components
                If TypeOf component1 Is Control Then
                    Dim control1 As Control = DirectCast(component1, Control)
                    control1.Parent = DirectCast(Control, ListPage).SelectedPage.Panel
                    control1.BringToFront()
                    flag = False
                End If
            Next
            If Not flag AndAlso Component.Site.DesignMode Then
                Dim member As PropertyDescriptor = TypeDescriptor.GetProperties(Me)("Controls")
                Dim old(Control.Controls.Count - 1) As Control
                Dim controlCollection As Control.ControlCollection = Control.Controls
                Control.Controls.CopyTo(old, 0)
                Dim new1 As Control.ControlCollection = New Control.ControlCollection(Control)
                new1.AddRange(old)
                ' Passes the current Controls collection as the old value and a second collection
                ' holding the same controls as the new value.
                MyBase.RaiseComponentChanged(member, controlCollection, new1)
            End If
            Return components
        End Function

        Private Enum VerbEnum
            Red
            Green
            Blue
        End Enum
    End Class
End Namespace
