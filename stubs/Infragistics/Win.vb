' Stand-in for the appearance types of the Infragistics WinForms library (Infragistics.Win):
' only the members TorteFen sets.
Namespace Infragistics.Win

    Public Enum UIElementBorderStyle
        [Default]
        RaisedSoft
    End Enum

    Public Enum ToolTipImage
        [Default]
        Info
        Warning
    End Enum

    Public Class FontData
        Public Property SizeInPoints As Single
    End Class

    Public Class Appearance
        Public Property BackColor As Color
        Public ReadOnly Property FontData As New FontData
    End Class

End Namespace
