''' <summary>
''' No members are declared here for this ToolTip class.
''' </summary>
Public Class ToolTip

End Class
