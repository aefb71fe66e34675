Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core

''' <summary>
''' Wraps one item window: its task pane, form region and the ribbon, and for a mail item the
''' HTML/PT/RTF flags that follow its BodyFormat. Leaves g_colInspWrap when the window closes.
''' </summary>
Public Class InspWrap
    Private WithEvents m_objInsp As Outlook.Inspector
    ''' <summary>
    ''' This is Nothing for any item that is not a mail, so no PropertyChange is handled and the
    ''' three flags stay False.
    ''' </summary>
    Private WithEvents m_objMail As Outlook.MailItem
    Private ReadOnly m_strKey As String
    Public TaskPane As Office.CustomTaskPane
    Public Region As TimeTravelFormRegionWrapper
    Public Ribbon As Office.IRibbonUI
    ''' <summary>
    ''' At most one of these is True; all three stay False for any other body format.
    ''' </summary>
    Public HTML As Boolean
    Public PT As Boolean
    Public RTF As Boolean

    Public Sub New(ByVal Inspector As Outlook.Inspector, ByVal TaskPane As Office.CustomTaskPane, _
                   ByVal Region As TimeTravelFormRegionWrapper, ByVal Ribbon As Office.IRibbonUI, ByVal Key As String)
        m_objInsp = Inspector
        m_objMail = TryCast(Inspector.CurrentItem, Outlook.MailItem)
        Me.TaskPane = TaskPane
        Me.Region = Region
        Me.Ribbon = Ribbon
        m_strKey = Key
        If m_objMail IsNot Nothing Then SetFlags()
    End Sub

    Public ReadOnly Property Inspector() As Outlook.Inspector
        Get
            Return m_objInsp
        End Get
    End Property

    Public ReadOnly Property MailItem() As Outlook.MailItem
        Get
            Return m_objMail
        End Get
    End Property

    Private Sub SetFlags()
        HTML = (m_objMail.BodyFormat = Outlook.OlBodyFormat.olFormatHTML)
        PT = (m_objMail.BodyFormat = Outlook.OlBodyFormat.olFormatPlain)
        RTF = (m_objMail.BodyFormat = Outlook.OlBodyFormat.olFormatRichText)
    End Sub

    Private Sub m_objMail_PropertyChange(ByVal Name As String) Handles m_objMail.PropertyChange
        If Name = "BodyFormat" Then
            SetFlags()
            ' Until a ribbon is handed in, the flags still follow the mail but no control is
            ' redrawn.
            If Ribbon IsNot Nothing Then
                ' Invalidating makes the host ask these toggles' getPressed again, and that
                ' callback reads the flags just set.
                Ribbon.InvalidateControl("VB1")
                Ribbon.InvalidateControl("VB2")
                Ribbon.InvalidateControl("VB3")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The check comes first because Collection.Remove throws on an unknown key, and g_colInspWrap
    ''' may be Nothing after a teardown.
    ''' </summary>
    Private Sub m_objInsp_Close() Handles m_objInsp.Close
        If g_colInspWrap IsNot Nothing AndAlso g_colInspWrap.Contains(m_strKey) Then g_colInspWrap.Remove(m_strKey)
        ' Dropping both references also stops their events from reaching this wrapper.
        m_objInsp = Nothing
        m_objMail = Nothing
    End Sub
End Class
