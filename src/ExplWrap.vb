Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core

''' <summary>
''' Wraps one explorer window: builds the add-in's toolbar in it, addressed to the add-in through
''' g_strProgID, and leaves g_colExplWrap when the window closes.
''' </summary>
Public Class ExplWrap
    Private WithEvents m_objExpl As Outlook.Explorer
    Private ReadOnly m_strKey As String

    Public Sub New(ByVal Explorer As Outlook.Explorer, ByVal Key As String)
        m_objExpl = Explorer
        m_strKey = Key

        Dim oMaker As New CommandBarsMaker
        Dim strAction As String = "<!" & g_strProgID & ">"
        Dim oBar As Office.CommandBar = oMaker.NewBar(Explorer.CommandBars, "VB Addin Template", True, True)
        If oBar IsNot Nothing Then
            oMaker.NewMenu(oBar, "VB Menu", "VBMenu", True, strAction, False, "VB Menu", True)
            oMaker.NewButton(oBar, "VB Button", "VBButton", True, strAction, _
                Office.MsoButtonStyle.msoButtonCaption, True, "VB Button", True)
            ' NewComboBox wraps the ProgID itself.
            oMaker.NewComboBox(oBar, "VB Combo", "VBCombo", True, g_strProgID, _
                Office.MsoComboStyle.msoComboNormal, True, "VB Combo", True)
        End If
    End Sub

    Private Sub m_objExpl_Close() Handles m_objExpl.Close
        ' After a teardown the collection is gone or new, and this wrapper no longer in it.
        If g_colExplWrap IsNot Nothing AndAlso g_colExplWrap.Contains(m_strKey) Then g_colExplWrap.Remove(m_strKey)
        m_objExpl = Nothing
    End Sub
End Class
