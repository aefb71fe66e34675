Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core

''' <summary>
''' State shared by Connect and the window wrappers, and the helpers that wrap a window.
''' </summary>
Public Module Globals
    Public Enum OutlookVersion
        Unknown
        Out2000
        XP
        Out2003
        Out2007
    End Enum

    Public g_strProgID As String
    Public g_objOL As Outlook.Application
    Public g_objNS As Outlook.NameSpace
    Public g_OutlookVersion As OutlookVersion
    ' Keyed by a running number, so that a wrapper can remove itself when its window closes.
    Public g_colExplWrap As New Collection
    Public g_colInspWrap As New Collection
    Private m_intKey As Integer

    Public Sub AddExpl(ByVal Explorer As Outlook.Explorer)
        ' TearDown sets the collection to Nothing; a reconnect starts a new one.
        If g_colExplWrap Is Nothing Then g_colExplWrap = New Collection
        m_intKey += 1
        g_colExplWrap.Add(New ExplWrap(Explorer, CStr(m_intKey)), CStr(m_intKey))
    End Sub

    Public Sub AddInsp(ByVal Inspector As Outlook.Inspector, ByVal TaskPane As Office.CustomTaskPane, _
                       ByVal Region As TimeTravelFormRegionWrapper, ByVal Ribbon As Office.IRibbonUI)
        If g_colInspWrap Is Nothing Then g_colInspWrap = New Collection
        m_intKey += 1
        g_colInspWrap.Add(New InspWrap(Inspector, TaskPane, Region, Ribbon, CStr(m_intKey)), CStr(m_intKey))
    End Sub
End Module
