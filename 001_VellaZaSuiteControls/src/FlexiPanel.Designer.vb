<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FlexiPanel
    Inherits Panel

    '''<summary> 
    ''' Required designer variable.
    '''</summary> 
    Private components As System.ComponentModel.IContainer

    '''<summary> 
    ''' Required method for Designer support - do not modify 
    ''' the contents of this method with the code editor.
    '''</summary> 
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'FlexiPanel
        '
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResumeLayout(False)

    End Sub

    '''<summary> 
    ''' Clean up any resources being used.
    '''</summary> 
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()

                ' button
                For Each itm In Me._buttons
                    If itm._isEventsHooked Then
                        RemoveHandler itm.Button.Click, AddressOf ButtonClicked
                        itm._isEventsHooked = False
                    End If
                Next
                RemoveHandler _buttons.CollectionChanged, AddressOf ButtonCollectionChanged
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
