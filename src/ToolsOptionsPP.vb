''' <summary>
''' The add-in's page in Tools > Options. Outlook reads the Caption that Connect sets by DispId -518.
''' </summary>
Public Class ToolsOptionsPP
    Inherits System.Windows.Forms.UserControl
    Implements Microsoft.Office.Interop.Outlook.PropertyPage

    <System.Runtime.InteropServices.DispId(-518)> _
    Public Property Caption As String
End Class
