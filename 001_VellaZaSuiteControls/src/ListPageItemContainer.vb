' Declares an empty UserControl that ToolboxItem(False) keeps off the Toolbox.
Imports System.ComponentModel
Imports System.Windows.Forms

<ToolboxItem(False)> _
Public Class ListPageItemContainer
    Inherits UserControl

End Class
